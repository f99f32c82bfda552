Imports PRISAREN

''' <summary>
''' Contralateral stimulation: Trial's controls of the additional signal, AWInputDataValidation and
''' AddSigs.AdditionalSignalGeneration.
''' </summary>
Public Class AdditionalSignalTests

    <Fact>
    Public Sub TickingShowsTheSignalAndLoadingEachFileRestoresItsTypeAndBoxes()
        Dim Folder = StartPRISAREN(1, "AW")
        Dim T = TrialForm
        Dim Labels = {T.AddSigsLabel1, T.AddSigsLabel2, T.AddSigsLabel3, T.AddSigsLabel4, T.AddSigsLabel5, T.AddSigsLabel6, T.AddSigsLabel7}
        Dim Boxes = {T.AddSigSTextBox1, T.AddSigsTextBox2, T.AddsigsTextBox3, T.AddSigsTextBox4, T.AddsigsTextBox5, T.AddsigsTextBox6, T.AddSigsTextBox7}
        Dim Rows = Function() String.Join(", ", Enumerable.Range(0, 7).Where(Function(i) Labels(i).Visible).Select(Function(i) Labels(i).Text & "=" & Boxes(i).Text))
        T.WicherCheckBox.Checked = True
        Assert.True(Main.AdditionalSignalsPresent)
        Assert.True(T.AdditionalSignalsInOppisiteEarGroupBox.Visible)
        ' No type chosen yet: no parameter rows.
        Assert.Equal("", Rows())

        ' The four files written at start, and Tone as Save As writes it (three empty lines at the end).
        Dim AddSigsPar = Path.Combine(Folder, "PRISAREN", "Input_data", "AddSigsPar")
        File.WriteAllLines(Path.Combine(AddSigsPar, "Tone.in"), {"Input data", "Tone", "1000", "60", "", "", ""})
        For Each Expected In New String()() {
            New String() {"Band of Noise.in", "Band of Noise", "Low cut-off frequency [Hz]=555, High cut-off frequency [Hz]=5555, Level [dB SPL]=55"},
            New String() {"AM Band of Noise.in", "AM Band of Noise", "Low cut-off frequency [Hz]=200, High cut-off frequency [Hz]=400, Level [dB SPL]=44, Modulation rate [Hz]=7, Modulation depth (0 - 1)=0.5"},
            New String() {"Pink Noise.in", "Pink Noise (band)", "Low cut-off frequency [Hz]=222, High cut-off frequency [Hz]=4444, Level [dB SPL]=55"},
            New String() {"AM Tone.in", "AM Tone", "Frequency [Hz]=555, Level [dB SPL]=55, Modulation rate [Hz]=5, Modulation depth (0 - 1)=0.1"},
            New String() {"Tone.in", "Tone", "Frequency [Hz]=1000, Level [dB SPL]=60"}}
            T.LoadAdditionalSignalParameters(Path.Combine(AddSigsPar, Expected(0)))
            Assert.Equal({Expected(1), Expected(1)}, {T.WicherComboBox.Text, Main.SelectiononOfAdditionalSignals})
            Assert.Equal(Expected(2), Rows())
        Next

        ' A choice in the list lays the rows out at once; a box is editable only while pointed at.
        T.WicherComboBox.SelectedItem = "FM Tone"
        Assert.Equal("FM Tone", Main.SelectiononOfAdditionalSignals)
        Assert.Equal("Frequency [Hz]=1000, Level [dB SPL]=60, Modulation rate [Hz]=, Modulation depth (0 - 1)=", Rows())
        Raise(T.AddSigsTextBox4, "MouseHover")
        Assert.False(T.AddSigsTextBox4.ReadOnly)
        Raise(T.AddSigsTextBox4, "MouseLeave")
        Assert.True(T.AddSigsTextBox4.ReadOnly)

        T.WicherCheckBox.Checked = False
        Assert.False(Main.AdditionalSignalsPresent)
        Assert.False(T.AdditionalSignalsInOppisiteEarGroupBox.Visible)
    End Sub

    <Theory>
    <InlineData("Band of Noise", "555 5555 55", "")>
    <InlineData("AM Band of Noise", "200 400 44 7 0.5", "")>
    <InlineData("Pink Noise (band)", "222 4444 55", "")>
    <InlineData("AM Tone", "1000 60 5 0.1", "")>
    <InlineData("", "555 5555 55", "Choose the additional signal from the list.")>
    <InlineData("Tone", "1000 x", "Fill in all the parameters of the additional signal.")>
    <InlineData("Band of Noise", "1 5555 55", "Frequencies must be higher than 1 Hz and lower than the Nyquist frequency (24000 Hz).")>
    <InlineData("Pink Noise (band)", "222 24000 55", "Frequencies must be higher than 1 Hz and lower than the Nyquist frequency (24000 Hz).")>
    <InlineData("FM Tone", "1000 60 1 0.5", "Frequencies must be higher than 1 Hz and lower than the Nyquist frequency (24000 Hz).")>
    <InlineData("Band of Noise", "600 500 55", "The low cut-off frequency must be lower than the high cut-off frequency.")>
    <InlineData("AM Band of Noise", "200 400 89 7 0.5", "The level of the noise must be from -2 to 88 dB SPL.")>
    <InlineData("Tone", "1000 9", "The level of the tone must be from 10 to 100 dB SPL.")>
    <InlineData("AM Tone", "1000 60 5 1.5", "The modulation depth must be from 0 to 1.")>
    Public Sub ValidationReadsTheTypesBoxesAndWarnsOnEachFault(ByVal Kind As String, ByVal Values As String, ByVal Warning As String)
        ' The limits that the start computes from the suite's calibration (1 V gives 100 dB SPL).
        Main.SamplingRate = 48000 : Main.MaxlevelForSine = 100 : Main.MinLevelForSine = 10 : Main.MaxlevelForNoise = 88
        Dim T = TrialForm
        Dim Boxes = {T.AddSigSTextBox1, T.AddSigsTextBox2, T.AddsigsTextBox3, T.AddSigsTextBox4, T.AddsigsTextBox5}
        T.WicherComboBox.Text = Kind
        Raise(T.WicherComboBox, "MouseLeave")
        Dim Value = Values.Split(" "c)
        For i = 0 To Value.Length - 1
            Boxes(i).Text = Value(i)
        Next
        Dim Valid As Boolean
        Dim Messages = AnswerMessageBoxes(Sub() Valid = T.AWInputDataValidation())
        Assert.Equal(Warning = "", Valid)
        Assert.Equal(If(Warning = "", {}, {Warning}), Messages.ToArray())
        If Not Valid Then Return
        ' Each value lands in the AddSigs field of its type (the pink noise has its own cut-offs).
        Dim Fields() As Double
        If Kind = "Pink Noise (band)" Then
            Fields = {AddSigs.LowCutoffFrequencyOfBandOfPinkNoise, AddSigs.HighCutoffFrequencyOfBandOPinkfNoise, AddSigs.LevelOfPinkNoise}
        ElseIf Kind.EndsWith("Noise") Then
            Fields = {AddSigs.LowCutoffFrequencyOfBandOfNoise, AddSigs.HighCutoffFrequencyOfBandOfNoise, AddSigs.LevelOfBandOfNoise, AddSigs.ModulationRateOfAddedSignal, AddSigs.ModulationDepthOfAddedSignal}
        Else
            Fields = {AddSigs.FrequencyOfAddedTone, AddSigs.LevelOfAddedTone, AddSigs.ModulationRateOfAddedSignal, AddSigs.ModulationDepthOfAddedSignal}
        End If
        Assert.Equal(Values, String.Join(" ", Fields.Take(Value.Length)))
    End Sub

    ''' <summary>
    ''' Generates Kind (500 to 2000 Hz, 1000 Hz, modulated at 4 Hz) for a 1 s run at 48 kHz, from the
    ''' Signals folder as Preview calls it, and returns the channels of the file.
    ''' </summary>
    Private Function Generate(ByVal Kind As String, ByVal Ear As String, ByVal Bits As Integer, Optional ByVal Depth As Double = 1) As Double()()
        Dim Folder = NewWorkFolder()
        Main.ApplicationRootDirectory = Path.Combine(Folder, "PRISAREN")
        Main.SamplingRate = 48000 : Main.NoiseDuration = 1 : Main.SoundCardResolution = Bits
        PRISAREN_MAIN.Ear = Ear
        Main.SelectiononOfAdditionalSignals = Kind
        AddSigs.LowCutoffFrequencyOfBandOfNoise = 500 : AddSigs.HighCutoffFrequencyOfBandOfNoise = 2000
        AddSigs.LowCutoffFrequencyOfBandOfPinkNoise = 500 : AddSigs.HighCutoffFrequencyOfBandOPinkfNoise = 2000
        AddSigs.FrequencyOfAddedTone = 1000 : AddSigs.ModulationRateOfAddedSignal = 4 : AddSigs.ModulationDepthOfAddedSignal = Depth
        Directory.CreateDirectory(Path.Combine(Folder, "PRISAREN", "Signals"))
        Directory.SetCurrentDirectory(Path.Combine(Folder, "PRISAREN", "Signals"))
        AddSigs.AdditionalSignalGeneration()
        Return ReadAddedSignal(Folder, Bits)
    End Function

    ''' <summary>The channels of AdditionalSignals\_AdditionalSignal.wav under the application root, in full scale.</summary>
    Private Function ReadAddedSignal(ByVal Folder As String, ByVal Bits As Integer) As Double()()
        Dim Bytes = File.ReadAllBytes(Path.Combine(Folder, "PRISAREN", "AdditionalSignals", "_AdditionalSignal.wav"))
        Assert.Equal({Bits, 48000 * 2 * Bits \ 8}, {CInt(BitConverter.ToInt16(Bytes, 34)), BitConverter.ToInt32(Bytes, 40)})
        Dim Channels = {New Double(47999) {}, New Double(47999) {}}
        For Frame = 0 To 47999
            For Channel = 0 To 1
                Dim At = 44 + (2 * Frame + Channel) * Bits \ 8
                Channels(Channel)(Frame) = If(Bits = 16, BitConverter.ToInt16(Bytes, At) / 32767, (BitConverter.ToInt32(Bytes, At - 1) >> 8) / 8388607)
            Next
        Next
        Return Channels
    End Function

    <Theory>
    <InlineData("Band of Noise", "L", 16)>
    <InlineData("AM Band of Noise", "R", 16)>
    <InlineData("Pink Noise (band)", "L", 24)>
    <InlineData("Tone", "R", 24)>
    <InlineData("AM Tone", "L", 16)>
    <InlineData("FM Tone", "R", 16)>
    Public Sub GenerationFillsTheRunInTheOppositeEarAndSetsItsRMS(ByVal Kind As String, ByVal Ear As String, ByVal Bits As Integer)
        Dim Channels = Generate(Kind, Ear, Bits)
        ' Ear L plays in the first channel, so the additional signal is in the second, and for R the reverse.
        Dim Added = Channels(If(Ear = "L", 1, 0)), Other = Channels(If(Ear = "L", 0, 1))
        Assert.True(Other.All(Function(v) v = 0))
        Assert.InRange(OlFun.RMS(Added), 0.05, 0.8)
        Assert.InRange(OlFun.RMS(Added) / AddSigs.RMS_OfAddedSignal, 0.99, 1.01)
        ' The signal lasts the whole run: it is still there from 0.85 to 0.9 s.
        Assert.InRange(OlFun.RMS(Added.Skip(40800).Take(2400).ToArray()), 0.02, 1)
    End Sub

    <Fact>
    Public Sub AmplitudeAndFrequencyFollowTheModulation()
        ' RMS over 5 ms and zero crossings over 20 ms, around a time in seconds.
        Dim Window = Function(Signal() As Double, Time As Double, Length As Double) Signal.Skip(CInt((Time - Length / 2) * 48000)).Take(CInt(Length * 48000)).ToArray()
        Dim Crossings = Function(Signal() As Double) Enumerable.Range(1, Signal.Length - 1).Count(Function(i) Math.Sign(Signal(i)) <> Math.Sign(Signal(i - 1)))
        ' At 4 Hz and depth 1 the envelope peaks at 1/16 s and vanishes at 3/16 s.
        For Each Kind In {"AM Tone", "AM Band of Noise"}
            Dim Added = Generate(Kind, "R", 16)(0)
            Dim Crest = OlFun.RMS(Window(Added, 1 / 16, 0.005)), Trough = OlFun.RMS(Window(Added, 3 / 16, 0.005))
            Assert.True(Crest > 0.05 And Trough < Crest / 20, Kind & ": " & Crest & " " & Trough)
        Next
        ' At depth 0.5 the FM tone's frequency swings to 1500 Hz at 1/4 s and to 500 Hz at 1/8 s: 60 and
        ' 20 zero crossings in 20 ms.
        Dim FM = Generate("FM Tone", "R", 16, 0.5)(0)
        Assert.InRange(Crossings(Window(FM, 0.25, 0.02)), 57, 62)
        Assert.InRange(Crossings(Window(FM, 0.125, 0.02)), 18, 22)
    End Sub

    <Theory>
    <InlineData("Band of Noise", "500 2000 50", "")>
    <InlineData("Pink Noise (band)", "500 2000 45", "")>
    <InlineData("FM Tone", "1000 60 4 0.5", "")>
    <InlineData("Tone", "1000 100", "The level of the added signal is too high")>
    Public Sub ResponseBoxPlaysTheAddedSignalAtItsLevel(ByVal Kind As String, ByVal Values As String, ByVal Warning As String)
        ' As Start does: the choice is checked and the signal made for the run (1 s); then a preview
        ' run of a silent 0.3 s noise and a 20 ms tone plays it. A tone at the full output of 100 dB
        ' SPL leaves no attenuation: the run ends at the warning and the signal is never raised.
        Dim Folder = StartPRISAREN(1)
        Dim T = TrialForm
        T.WicherCheckBox.Checked = True
        T.WicherComboBox.SelectedItem = Kind
        Dim Boxes = {T.AddSigSTextBox1, T.AddSigsTextBox2, T.AddsigsTextBox3, T.AddSigsTextBox4}
        Dim Value = Values.Split(" "c)
        For i = 0 To Value.Length - 1
            Boxes(i).Text = Value(i)
        Next
        Assert.True(T.AWInputDataValidation())
        Main.NoiseDuration = 1
        AddSigs.AdditionalSignalGeneration()
        Dim Writer As New NoiseGeneration()
        Writer.SaveSignalToWaveFile(New Double(14400) {}, Nothing, Path.Combine(Folder, "n.wav"), 48000)
        Writer.SaveSignalToWaveFile(New Double(960) {}, Nothing, Path.Combine(Folder, "s.wav"), 48000)
        Main.PreviewMode = True
        Dim Box As New ResponseBox With {.NF = Path.Combine(Folder, "n.wav"), .SF = Path.Combine(Folder, "s.wav")}
        Assert.Equal(If(Warning = "", {}, {Warning}), AnswerMessageBoxes(Sub() Box.StartButton_Click(Nothing, EventArgs.Empty)).ToArray())
        Main.PreviewMode = False
        If Warning <> "" Then
            Assert.Equal(-10000, Box.AddSigsBuffer.Volume)
            Return
        End If
        ' What plays: the level of a full-scale sine, plus the file's RMS re that sine, plus the attenuation.
        Dim Added = ReadAddedSignal(Folder, Main.SoundCardResolution).Max(Function(c) OlFun.RMS(c))
        Dim Played = 20 * Math.Log10(PRISAREN_MAIN.MeasuredVoltage / PRISAREN_MAIN.UZero) + 20 * Math.Log10(Added / 0.707) + Box.AddSigsBuffer.Volume / 100
        Dim Level = CDbl(Value(If(Kind.EndsWith("Tone"), 1, 2)))
        Assert.InRange(Played, Level - 0.15, Level + 0.05)
    End Sub

End Class
