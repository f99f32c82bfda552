''' <summary>
''' The code that the measurement rests on: the transform behind every noise, the noise
''' makers, the wave file writer and where the tone sits in its burst.
''' </summary>
Public Class GenerationTests

    <Fact>
    Public Sub FftMatchesTransformWorkedByHand()
        ' x = 1, 2, 3, 4 as 1-based (real, imaginary) pairs. Worked by hand, X(k) = sum x(j) e^(isign 2 pi i jk / 4):
        ' isign = 1 gives 10, -2 - 2i, -2, -2 + 2i; isign = -1 the conjugates 10, -2 + 2i, -2, -2 - 2i.
        Dim Noise As New PRISAREN.NoiseGeneration()
        Dim Forward = Noise.fft({0, 1, 0, 2, 0, 3, 0, 4, 0}, 4, 1)
        Assert.Equal({0.0, 10, 0, -2, -2, -2, 0, -2, 2}, Forward.Select(Function(v) Math.Round(v, 9)).ToArray())
        Dim Backward = Noise.fft({0, 1, 0, 2, 0, 3, 0, 4, 0}, 4, -1)
        Assert.Equal({0.0, 10, 0, -2, 2, -2, 0, -2, -2}, Backward.Select(Function(v) Math.Round(v, 9)).ToArray())
    End Sub

    <Fact>
    Public Sub BonOf2048SamplesIsARealSignalFromA64PointTransform()
        ' 2048 samples: exponent 11, Frequency 2^5 = 32 and a 64-point inverse transform (0..128). The
        ' band's bins (5000 to 7000 Hz) are mirrored with negated phases, so every imaginary part is 0.
        Dim Y = New PRISAREN.NoiseGeneration().BON(48000, 6000, 2000, 2048)
        Assert.Equal(129, Y.Length)
        Assert.True(Enumerable.Range(1, 64).All(Function(k) Math.Abs(Y(2 * k)) < 0.000000001))
    End Sub

    <Fact>
    Public Sub LongDurationTENNoiseHasTheTENSpectrum()
        ' The TEN from 10 Hz to 11 kHz has 12 % of its power between 450 and 1050 Hz, a band swept
        ' from 500 to 1000 Hz (100 Hz wide) nearly all of it. The share is read from the first 32768
        ' samples' transform (bins of 48000/32768 Hz).
        Dim Noise As New PRISAREN.NoiseGeneration()
        Dim TEN As Double() = Noise.GenerateLongDurationTENNoise(48000, 500, 1000, 1, 100, True)
        Dim Data(2 * 32768) As Double
        For i = 1 To 32768
            Data(2 * i - 1) = TEN(i)
        Next
        Data = Noise.fft(Data, 32768, 1)
        Dim Power = Enumerable.Range(1, 16383).Select(Function(k) Data(2 * k + 1) ^ 2 + Data(2 * k + 2) ^ 2).ToArray()
        Dim Share = Power.Skip(307 - 1).Take(717 - 307 + 1).Sum() / Power.Sum()
        Assert.InRange(Share, 0.05, 0.25)
    End Sub

    <Fact>
    Public Sub HalasSavesASweepBesideItsInfoFile()
        Dim Folder = StartPRISAREN(1)
        PRISAREN.PRISAREN_MAIN.Ear = "L"
        Call New PRISAREN.NoiseGeneration().halas(48000, 500, 1000, 1, 100, True)
        Dim Info = Directory.GetFiles(Path.Combine(Folder, "PRISAREN/Noise"), "SwNoise_*.inf").Single()
        Assert.True(File.Exists(Info.Substring(0, Info.Length - 4) + ".wav"), Info)
    End Sub

    <Theory>
    <InlineData("L", 0)>
    <InlineData("R", 1)>
    Public Sub WaveFileHeaderAndEarChannel(ByVal Ear As String, ByVal Channel As Integer)
        NewWorkFolder()
        PRISAREN.PRISAREN_MAIN.Ear = Ear
        Dim Noise As New PRISAREN.NoiseGeneration()
        Noise.SaveSignalToWaveFile({0.5, -0.25, 1}, {0, 0, 0}, "x.wav", 48000)
        Using Reader As New BinaryReader(File.OpenRead("x.wav"))
            Assert.Equal("RIFF", New String(Reader.ReadChars(4)))
            Assert.Equal(2 * 4 + 36, Reader.ReadInt32())
            Assert.Equal("WAVEfmt ", New String(Reader.ReadChars(8)))
            Assert.Equal({16, 131073}, {Reader.ReadInt32(), Reader.ReadInt32()})
            Assert.Equal({48000, 192000}, {Reader.ReadInt32(), Reader.ReadInt32()})
            Assert.Equal({4S, 16S}, {Reader.ReadInt16(), Reader.ReadInt16()})
            Assert.Equal("data", New String(Reader.ReadChars(4)))
            Assert.Equal(8, Reader.ReadInt32())
            Dim Frames(3) As Short
            For i = 0 To 3
                Frames(i) = Reader.ReadInt16()
            Next
            ' Two frames (the last sample is not written); the signal is in the ear's channel only.
            Assert.Equal({16384S, -8192S}, {Frames(Channel), Frames(2 + Channel)})
            Assert.Equal({0S, 0S}, {Frames(1 - Channel), Frames(3 - Channel)})
            Assert.Equal(Reader.BaseStream.Length, Reader.BaseStream.Position)
        End Using
    End Sub

    <Fact>
    Public Sub ToneSitsHalfTheGapIntoItsBurst()
        Main.SamplingRate = 48000 : Main.SignalDuration = 0.1 : Main.isi = 0.2 : Main.SignalFrequency = 1000
        Dim Signal = New PRISAREN.SignalGeneration().CalculateSignal()
        Assert.Equal(14401, Signal.Length)
        ' The tone fills samples 4801 to 9600: silence before and after, full level once past the ramp
        ' (sample 2412 of the tone is a sine peak of 1000 Hz at 48 kHz).
        Assert.True(Signal.Take(4801).All(Function(v) v = 0))
        Assert.True(Signal.Skip(9601).All(Function(v) v = 0))
        Assert.Equal(0.99, Signal(4800 + 2412), 9)
        Assert.True(Math.Abs(Signal(4801)) < 0.001)
    End Sub

End Class
