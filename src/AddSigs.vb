''' <summary>
''' The additional (contralateral) signal of a run: its parameters and its generation.
''' </summary>
Public Class AddSigs

    Public Shared LowCutoffFrequencyOfBandOfPinkNoise As Double
    Public Shared HighCutoffFrequencyOfBandOPinkfNoise As Double
    Public Shared LowCutoffFrequencyOfBandOfNoise As Double
    Public Shared HighCutoffFrequencyOfBandOfNoise As Double
    Public Shared FrequencyOfAddedTone As Double
    Public Shared ModulationRateOfAddedSignal As Double
    Public Shared ModulationDepthOfAddedSignal As Double
    Public Shared LevelOfBandOfNoise As Double
    Public Shared LevelOfPinkNoise As Double
    Public Shared LevelOfAddedTone As Double
    Public Shared RMS_OfAddedSignal As Double

    ''' <summary>
    ''' Makes the chosen signal (SelectiononOfAdditionalSignals) as long as the noise of the run and
    ''' saves it as AdditionalSignals\_AdditionalSignal.wav under the application root, in the ear
    ''' opposite Ear. ResponseBox sets its level from RMS_OfAddedSignal.
    ''' </summary>
    Public Shared Sub AdditionalSignalGeneration()
        Dim Generator As New NoiseGeneration()
        Dim SamplingRate As Integer = PRISAREN_MAIN.SamplingRate
        Dim NumberOfSamples As Integer = CInt(PRISAREN_MAIN.NoiseDuration * SamplingRate)
        Dim Signal() As Double
        Dim Kind As String = PRISAREN_MAIN.SelectiononOfAdditionalSignals

        Select Case Kind
            Case "Band of Noise", "AM Band of Noise"
                Signal = Generator.GenerateLongDurationBandOfNoise(SamplingRate, LowCutoffFrequencyOfBandOfNoise, HighCutoffFrequencyOfBandOfNoise, NumberOfSamples)
            Case "Pink Noise (band)"
                Signal = Generator.GenerateLongDurationPinkNoise(NumberOfSamples)
            Case Else
                ' Tone, AM Tone and FM Tone: a sine of 0.99 peak, as the signal of the run, with 20 ms
                ' ramps. The FM tone's frequency swings by the depth times the frequency around it.
                ReDim Signal(NumberOfSamples)
                For t As Integer = 0 To NumberOfSamples
                    Dim Phase As Double = 2 * Math.PI * FrequencyOfAddedTone * t / SamplingRate
                    If Kind = "FM Tone" Then Phase = Phase + ModulationDepthOfAddedSignal * FrequencyOfAddedTone / ModulationRateOfAddedSignal * Math.Sin(2 * Math.PI * ModulationRateOfAddedSignal * t / SamplingRate)
                    Signal(t) = 0.99 * Math.Sin(Phase)
                Next
                Signal = OlFun.Hanning(SamplingRate, Signal, CInt(0.04 * SamplingRate))
        End Select

        ' Amplitude modulation keeps the peak: the envelope (1 + depth * sin) is divided by (1 + depth).
        If Kind = "AM Band of Noise" Or Kind = "AM Tone" Then
            For t As Integer = 0 To Signal.Length - 1
                Signal(t) = Signal(t) * (1 + ModulationDepthOfAddedSignal * Math.Sin(2 * Math.PI * ModulationRateOfAddedSignal * t / SamplingRate)) / (1 + ModulationDepthOfAddedSignal)
            Next
        End If

        RMS_OfAddedSignal = OlFun.RMS(Signal)

        ' The wave savers send this exact full name to the opposite ear.
        IO.Directory.SetCurrentDirectory(PRISAREN_MAIN.ApplicationRootDirectory)
        If Not IO.Directory.Exists("AdditionalSignals") Then IO.Directory.CreateDirectory("AdditionalSignals")
        Dim FileName As String = IO.Directory.GetCurrentDirectory() & "\AdditionalSignals\_AdditionalSignal.wav"
        If PRISAREN_MAIN.SoundCardResolution = 16 Then Generator.SaveSignalToWaveFile(Signal, Signal, FileName, SamplingRate)
        If PRISAREN_MAIN.SoundCardResolution = 24 Then : Dim Saver As New OlFun : Saver.SaveSignalTo24BIT_WaveFile(Signal, Signal, FileName, SamplingRate) : End If
    End Sub

End Class
