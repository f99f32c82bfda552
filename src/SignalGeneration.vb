' Computes a sine tone burst from settings copied off PRISAREN_MAIN, places it inside a buffer
' padded with silence, and writes it to disk. MakeSignal runs the sequence: CalculateSignal builds
' the samples, CreateSignalInfoFile writes a text description, and SaveSignalFile writes the wave
' data. Both writers build the same parameter-based file name, differing only in the .inf or .wav
' extension. Both also switch the process-wide current directory into Signals and back to the
' application root.
Imports System
Imports System.IO
Imports System.Math

''' <summary>
''' Form that builds a tone burst from the PRISAREN_MAIN settings and saves it as a .wav file with a
''' matching .inf file under Signals in the application root.
''' </summary>
Public Class SignalGeneration

    ''' <summary>
    ''' These fields copy PRISAREN_MAIN when the form is created, so later changes there are not picked
    ''' up by this instance.
    ''' </summary>
    Dim SamplingRate As Double = PRISAREN_MAIN.SamplingRate
    Dim SignalDuration As Double = PRISAREN_MAIN.SignalDuration
    Dim SignalFrequency As Double = PRISAREN_MAIN.SignalFrequency
    Dim SignalLevel As Double = PRISAREN_MAIN.SignalLevel

    Dim Ear As String = PRISAREN_MAIN.Ear
    Dim ApplicationRootDirectory = PRISAREN_MAIN.ApplicationRootDirectory ' This is the primary directory of the program
    Dim isi As Double = PRISAREN_MAIN.isi

    ''' <summary>
    ''' Runs the three steps in order and returns the sample array as an untyped Object. The .inf
    ''' file is written before the wave file, so it exists even if saving the wave fails.
    ''' </summary>
    Public Function MakeSignal()


        Dim Siganal = CalculateSignal()
        CreateSignalInfoFile()
        SaveSignalFile(Siganal)
        Return Siganal

    End Function

    Public Sub SignalGeneration_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Public Function CalculateSignal() As Double() ' We calculate the required signal
        Dim t As Integer

        ' Sample counts round to the nearest integer. For example, 0.5 s at 44100 Hz gives 22050
        ' tone samples, and with isi = 1 s the whole buffer holds 66150 samples. Each array is
        ' declared by its upper bound, so it has one extra element.
        Dim LengthOfSignal As Integer = CInt(SignalDuration * SamplingRate)
        Dim TotalLengthOfSignal As Integer = CInt((SignalDuration + isi) * SamplingRate)
        Dim SignalC(LengthOfSignal) As Double
        Dim SignalTotal(TotalLengthOfSignal) As Double
        Dim RampSignal(LengthOfSignal) As Double
        Dim RiseDelayTime As Double = 0.02 ' 20 ms

        ' Index 0 stays at zero and the tone fills indices 1 to LengthOfSignal, peaking at 0.99 so
        ' it stays just below full scale.
        For t = 1 To LengthOfSignal Step 1
            SignalC(t) = 0.99 * System.Math.Sin((((2 * System.Math.PI) * SignalFrequency) * t) / SamplingRate)
        Next
        ' The ramp length passed is twice the 20 ms rise time in samples; for example, Int(0.02 *
        ' 2 * 44100) = 1764.
        SignalC = OlFun.Hanning(SamplingRate, SignalC, CInt(Int(RiseDelayTime * 2 * SamplingRate)))

        ' Shifts the tone by half the gap so that silence sits both before and after it. With isi
        ' = 1 s at 44100 Hz, the tone lands at indices 22051 to 44100 of the buffer.
        For t = 1 To LengthOfSignal Step 1
            SignalTotal(CInt(t + Int(0.5 * isi * SamplingRate))) = SignalC(t)

        Next

        Return SignalTotal
    End Function

    Private Sub CreateSignalInfoFile()
        Dim InfoToAddLines() As String
        Dim SignalDirectoryName As String = "Signals"

        ' Convert.ToString formats with the current culture, so decimal separators in the name
        ' follow the machine's regional settings. SaveSignalFile must build the identical name for
        ' the .inf and .wav files to pair up.
        Dim FileName As String = "SineWave_" & System.Convert.ToString(SignalFrequency) & "_Hz_Dur=" & System.Convert.ToString(SignalDuration) & "_s_ISI=" & System.Convert.ToString(isi) & "_s_SR=" & System.Convert.ToString(SamplingRate) & "_Hz__Ear=" & System.Convert.ToString(Ear) & "_" & System.Convert.ToString(PRISAREN_MAIN.SoundCardResolution) & "B.inf"

        ' Creates Signals under the root on first use. The relative paths below resolve against
        ' the current directory set here.
        Directory.SetCurrentDirectory(ApplicationRootDirectory)
        If Directory.Exists(SignalDirectoryName) = False Then
            Directory.CreateDirectory(SignalDirectoryName)
        End If
        Directory.SetCurrentDirectory(SignalDirectoryName)

        ReDim InfoToAddLines(9)
        InfoToAddLines(0) = "Basic paremeters of the signal:"
        InfoToAddLines(1) = "The frequency of the signal = " & System.Convert.ToString(SignalFrequency) & " Hz"
        InfoToAddLines(2) = "Signal duration = " & System.Convert.ToString(SignalDuration) & " s"
        InfoToAddLines(3) = "Gap between signal pulses = " & System.Convert.ToString(isi) & " s"


        InfoToAddLines(4) = "Sampling rate = " & System.Convert.ToString(SamplingRate) & " Hz"
        InfoToAddLines(5) = "Channel = " & System.Convert.ToString(Ear)
        InfoToAddLines(6) = "Bits per sample = " & CStr(PRISAREN_MAIN.SoundCardResolution)
        InfoToAddLines(7) = "Created on : " & CStr(Date.Now) & " by (computer\user) : " & My.User.Name.TrimEnd()
        InfoToAddLines(8) = Application.ProductName & "   ver. " & Application.ProductVersion
        InfoToAddLines(9) = My.Computer.Info.OSFullName & "  " & My.Computer.Info.OSPlatform

        File.WriteAllLines(FileName, InfoToAddLines)
        Directory.SetCurrentDirectory(ApplicationRootDirectory)
    End Sub


    Private Sub SaveSignalFile(ByVal SignalTotal As Object)
        Dim SignalDirectoryName As String = "Signals"
        Dim FileName As String = "SineWave_" & System.Convert.ToString(SignalFrequency) & "_Hz_Dur=" & System.Convert.ToString(SignalDuration) & "_s_ISI=" & System.Convert.ToString(isi) & "_s_SR=" & System.Convert.ToString(SamplingRate) & "_Hz__Ear=" & System.Convert.ToString(Ear) & "_" & System.Convert.ToString(PRISAREN_MAIN.SoundCardResolution) & "B.wav"

        Directory.SetCurrentDirectory(ApplicationRootDirectory)
        If Directory.Exists(SignalDirectoryName) = False Then Directory.CreateDirectory(SignalDirectoryName)

        Directory.SetCurrentDirectory(SignalDirectoryName)

        ' The same array is passed as both of the first two arguments. Only resolutions of 16 or
        ' 24 bits produce a .wav file; any other value writes nothing.
        If PRISAREN_MAIN.SoundCardResolution = 16 Then PRISAREN.NoiseGeneration.SaveSignalToWaveFile(CType(SignalTotal, Double()), CType(SignalTotal, Double()), FileName, CInt(SamplingRate))
        If PRISAREN_MAIN.SoundCardResolution = 24 Then
            Dim OlFun As New OlFun
            OlFun.SaveSignalTo24BIT_WaveFile(CType(SignalTotal, Double()), CType(SignalTotal, Double()), FileName, CInt(SamplingRate))
        End If

        Directory.SetCurrentDirectory(ApplicationRootDirectory)

    End Sub

End Class
