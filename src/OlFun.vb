Imports System.IO
Imports System.Math

''' <summary>
''' General functions of PRISAREN: start-up checks, levels, signal helpers, and the saving, reading
''' and analysis of the measured reversals.
''' </summary>
Partial Public Class OlFun

    ''' <summary>
    ''' Names the Windows version in PRISAREN_MAIN.OSName, as the sound card and mixer code expects
    ''' it. Any platform other than Windows NT, and any later Windows, is taken as WINDOWS 11.
    ''' </summary>
    Public Sub OperatingSystemDetection()
        Dim OSVer As Version = Environment.OSVersion.Version

        PRISAREN_MAIN.OperatingSystemFullName = My.Computer.Info.OSFullName
        PRISAREN_MAIN.OperatingSystemPlatform = My.Computer.Info.OSPlatform
        PRISAREN_MAIN.OperatingSystemVersion = My.Computer.Info.OSVersion

        If Environment.OSVersion.Platform <> PlatformID.Win32NT Then
            PRISAREN_MAIN.OSName = "WINDOWS 11"
        ElseIf OSVer.Major = 5 And OSVer.Minor = 0 Then
            PRISAREN_MAIN.OSName = "WIN2000"
        ElseIf OSVer.Major = 5 Then
            PRISAREN_MAIN.OSName = "WINXP"
        ElseIf OSVer.Major = 6 And OSVer.Minor = 0 Then
            PRISAREN_MAIN.OSName = "WIN-VISTA"
        ElseIf OSVer.Major = 6 And OSVer.Minor = 1 Then
            PRISAREN_MAIN.OSName = "WIN7"
        ElseIf OSVer.Major = 6 And OSVer.Minor = 2 Then
            PRISAREN_MAIN.OSName = "WINDOWS 8"
        ElseIf OSVer.Major = 6 And OSVer.Minor = 3 Then
            PRISAREN_MAIN.OSName = "WIN8.1"
        ElseIf OSVer.Major = 10 And OSVer.Build < 22000 Then
            PRISAREN_MAIN.OSName = "WINDOWS 10"
        Else
            PRISAREN_MAIN.OSName = "WINDOWS 11"
        End If
    End Sub

    ' Selects the "No Sounds" scheme of the current user, so that system sounds do not mix with the
    ' stimuli during a run.
    Public Shared Sub TurnOffSystemSounds()
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\AppEvents\Schemes", "", ".None")
    End Sub

    ' UZero is the voltage that gives 0 dB SPL: the headphones emit HeadphonesEmits dB SPL at Voltage.
    Public Sub CalcUZero()
        PRISAREN_MAIN.UZero = PRISAREN_MAIN.Voltage * 10 ^ (-PRISAREN_MAIN.HeadphonesEmits / 20)
    End Sub

    ' The level in dB SPL that the voltage U gives.
    Public Function LevelCalc(ByVal U As Double) As Double
        Return 20 * Log10(U / PRISAREN_MAIN.UZero)
    End Function

    ''' <summary>
    ''' Raised-cosine ramps at the two ends of the signal, each NN / 2 samples long; the rest is kept.
    ''' The signal is changed in place and returned.
    ''' </summary>
    Public Shared Function Hanning(ByVal SamplingRate As Double, ByVal Signal() As Double, ByVal NN As Integer) As Double()
        Dim HalfNN As Integer = Math.Min(NN \ 2, Signal.Length \ 2)
        Dim Ramp As Double
        For LCV As Integer = 0 To HalfNN - 1
            Ramp = 0.5 * (1 - Cos(PI * LCV / HalfNN))
            Signal(LCV) = Signal(LCV) * Ramp
            Signal(Signal.Length - 1 - LCV) = Signal(Signal.Length - 1 - LCV) * Ramp
        Next
        Return Signal
    End Function

    ' A normally distributed random number (Box-Muller), drawn with Rnd, which PRISAREN_MAIN_Load seeds.
    Public Shared Function Normal_Gauss(ByVal sigma As Double, ByVal mean As Double) As Double
        Return mean + sigma * Sqrt(-2 * Log(1 - Rnd())) * Cos(2 * PI * Rnd())
    End Function

    Public Shared Function RMS(ByVal Signal() As Double) As Double
        Dim Sum As Double = 0
        For Each Sample As Double In Signal
            Sum = Sum + Sample * Sample
        Next
        Return Sqrt(Sum / Signal.Length)
    End Function

    ''' <summary>
    ''' The TEN's amplitude for FFT bins 1 to 1024 (index 0 unused), one number a line in Resource1's
    ''' TEN_SPECTRUM: equal noise power per ERBN from 10 Hz to 11020 Hz.
    ''' </summary>
    Public Shared Function ReadTENSPLSpectrumFile() As Double()
        Dim Lines() As String = System.Text.Encoding.ASCII.GetString(My.Resources.Resource1.TEN_SPECTRUM).Split(New Char() {ChrW(13), ChrW(10)}, StringSplitOptions.RemoveEmptyEntries)
        Dim TENAmplitudes(Lines.Length) As Double
        For LCV As Integer = 1 To Lines.Length
            TENAmplitudes(LCV) = Double.Parse(Lines(LCV - 1), Globalization.CultureInfo.InvariantCulture)
        Next
        Return TENAmplitudes
    End Function

    ''' <summary>
    ''' The 24-bit twin of NoiseGeneration.SaveSignalToWaveFile: the same header fields for 3 bytes a
    ''' sample, and the same channel rules (the additional signal goes to the ear opposite Ear, the
    ''' calibration tone takes SSSS and TTTT, anything else goes to Ear; another Ear writes the header only).
    ''' </summary>
    Public Function SaveSignalTo24BIT_WaveFile(ByVal SSSS() As Double, ByVal TTTT() As Double, ByVal filename As String, ByVal SamplingRate As Integer) As Boolean
        Dim filew As New IO.FileStream(filename, IO.FileMode.Create)
        Dim writer1 As New IO.BinaryWriter(filew)
        Dim NumberOfFrames As Integer = SSSS.Length - 1
        Dim Silence(NumberOfFrames) As Double
        Dim FirstChannel() As Double = Nothing, SecondChannel() As Double = Nothing
        Dim OppositeEar As Boolean = (filename = Directory.GetCurrentDirectory() & "\AdditionalSignals\_AdditionalSignal.wav")
        Dim EarL As Boolean = (PRISAREN_MAIN.Ear = "l" Or PRISAREN_MAIN.Ear = "L")
        Dim EarR As Boolean = (PRISAREN_MAIN.Ear = "r" Or PRISAREN_MAIN.Ear = "R")

        writer1.Write("RIFF".ToCharArray()) : writer1.Write(NumberOfFrames * 6 + 44 - 8)
        writer1.Write("WAVEfmt ".ToCharArray()) : writer1.Write(16) : writer1.Write(131073) 'PCM format, 2 channels
        writer1.Write(SamplingRate) : writer1.Write(SamplingRate * 6) : writer1.Write(CShort(6)) : writer1.Write(CShort(24))
        writer1.Write("data".ToCharArray()) : writer1.Write(NumberOfFrames * 6)

        If filename = Directory.GetCurrentDirectory() & "\Calibration_Tone_24B.wav" Then
            FirstChannel = SSSS : SecondChannel = TTTT
        ElseIf (EarL And Not OppositeEar) Or (EarR And OppositeEar) Then
            FirstChannel = SSSS : SecondChannel = Silence
        ElseIf (EarR And Not OppositeEar) Or (EarL And OppositeEar) Then
            FirstChannel = Silence : SecondChannel = SSSS
        End If
        Try
            If FirstChannel IsNot Nothing Then
                For LCV As Integer = 0 To NumberOfFrames - 1
                    Write24BitSample(writer1, FirstChannel(LCV)) : Write24BitSample(writer1, SecondChannel(LCV))
                Next
            End If
            writer1.Close()
            filew.Close()
        Catch
            MsgBox("Level you requested cannot be acheived without increasing" & vbCrLf _
            & "the maximum output voltage from your system", , "PRISAREN warning message")
        End Try
        Return True
    End Function

    ' Like CShort in the 16-bit writer, a sample past full scale throws OverflowException.
    Private Sub Write24BitSample(ByVal writer1 As IO.BinaryWriter, ByVal Sample As Double)
        Dim Value As Integer = CInt(8388607 * Sample)
        If Value > 8388607 Or Value < -8388608 Then Throw New OverflowException()
        writer1.Write(CByte(Value And &HFF)) : writer1.Write(CByte((Value >> 8) And &HFF)) : writer1.Write(CByte((Value >> 16) And &HFF))
    End Sub

    Public Function Log2(ByVal x As Double) As Double
        Return Log(x) / Log(2.0#)
    End Function

    ' Waits for duration milliseconds.
    Public Function pause(ByVal duration As Long) As Boolean
        Threading.Thread.Sleep(CInt(duration))
        Return True
    End Function

    ' Saves the screen area of a form, at (X, Y) and of FormSize, as a JPEG file.
    Public Sub SavePresentFormAreaOnly(ByVal X As Integer, ByVal Y As Integer, ByVal FormSize As Size, ByVal FileName As String)
        Using FormImage As New Bitmap(FormSize.Width, FormSize.Height)
            Using gr As Graphics = Graphics.FromImage(FormImage)
                gr.CopyFromScreen(X, Y, 0, 0, FormSize)
            End Using
            FormImage.Save(FileName, Imaging.ImageFormat.Jpeg)
        End Using
    End Sub

End Class
