' Stand-in for the PSYCHOACOUSTICS suite's host program Psychoacoustics_Main: it writes the
' suite's shared files and the experiment type, then runs PRISAREN under mono and waits for it,
' staying alive as the process "Psychoacoustics_Main" meanwhile.
' Usage: Psychoacoustics_Main Psychoacoustics_Main.exe TYPE [ARGS...]   (TYPE 1 PRISAREN, 2 LPN, 3 TEN, 4 ERB)
' where Psychoacoustics_Main is the copy of the mono runtime that the build puts beside the exe.
Imports System.Collections.Generic
Imports System.Diagnostics
Imports System.IO

Module Launcher

    Function Main(args As String()) As Integer
        If args.Length = 0 Then
            Console.Error.WriteLine("usage: Psychoacoustics_Main.exe TYPE [ARGS...]")
            Return 2
        End If
        Dim publicDir = Environment.GetEnvironmentVariable("PUBLIC")
        If String.IsNullOrEmpty(publicDir) Then
            Console.Error.WriteLine("Psychoacoustics_Main: the environment variable PUBLIC is not set")
            Return 2
        End If

        Dim exeDir = AppDomain.CurrentDomain.BaseDirectory
        Dim settings = ReadSettings(Path.Combine(exeDir, "launcher.settings"))

        ' The suite's shared folder, which PRISAREN names TempDirectory.
        Dim sharedDir = Path.Combine(publicDir, "PSYCHOACOUSTICS")
        Directory.CreateDirectory(sharedDir)
        File.WriteAllText(Path.Combine(sharedDir, "calib.txt"), settings("MeasuredVoltage"))
        File.WriteAllText(Path.Combine(sharedDir, "voltage.txt"), settings("Voltage"))
        File.WriteAllText(Path.Combine(sharedDir, "Headphones.txt"), settings("HeadphonesEmits"))
        File.WriteAllText(Path.Combine(sharedDir, "SoundCardFilename.txt"), settings("SoundCardName"))
        File.WriteAllLines(Path.Combine(sharedDir, "Win7MixerVolume.txt"), settings("Win7MixerVolume").Split(","c))
        File.WriteAllLines(Path.Combine(sharedDir, "VOL_SLIDERS.TXT"), {settings("SpeakersVolume"), settings("WaveOutVolume")})

        Directory.CreateDirectory("PRISAREN")
        File.WriteAllText(Path.Combine("PRISAREN", "Exp_type.txt"), args(0))

        Dim prisaren = settings("Prisaren")
        If prisaren = "" Then prisaren = Path.Combine(exeDir, "PRISAREN.exe")
        Dim arguments = Quote(prisaren)
        For i = 1 To args.Length - 1
            arguments &= " " & Quote(args(i))
        Next
        Dim start As New ProcessStartInfo("mono", arguments)
        start.UseShellExecute = False
        Using p = Process.Start(start)
            p.WaitForExit()
            Return p.ExitCode
        End Using
    End Function

    ' key=value lines; lines starting with # and lines without = are skipped.
    Function ReadSettings(fileName As String) As Dictionary(Of String, String)
        Dim settings As New Dictionary(Of String, String)
        For Each line In File.ReadAllLines(fileName)
            Dim eq = line.IndexOf("="c)
            If line.StartsWith("#") OrElse eq < 0 Then Continue For
            settings(line.Substring(0, eq).Trim()) = line.Substring(eq + 1).Trim()
        Next
        Return settings
    End Function

    ' One argument for Mono's command-line splitting, which follows shell double-quote rules.
    Function Quote(s As String) As String
        Return """" & s.Replace("\", "\\").Replace("""", "\""") & """"
    End Function

End Module
