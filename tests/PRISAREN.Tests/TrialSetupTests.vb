''' <summary>
''' Trial setup: typing into the fields and their checks, the hints, the low-pass noise option, loading
''' and saving the input data, the tone and noise files that Load signal and Load noise read, and the
''' checks of InputDataValidation.
''' </summary>
Public Class TrialSetupTests

    ''' <summary>Starts PRISAREN and fills the fields from the example input file, as Load does.</summary>
    Private Shared Function StartWithExample(ByVal Example As String) As String
        ' Start-up writes the example input files under PRISAREN/Input_data, so an example can be
        ' loaded straight from there.
        Dim Folder = StartPRISAREN(1)
        TrialForm.LoadInputData(Path.Combine(Folder, "PRISAREN/Input_data", Example))
        Return Folder
    End Function

    ''' <summary>Types Text into Box as a user does (hover, type, leave); returns the messages shown.</summary>
    Private Shared Function TypeInto(ByVal Box As TextBox, ByVal Text As String) As List(Of String)
        ' The boxes stay read-only until they are hovered, so hovering comes before typing.
        Raise(Box, "MouseHover")
        Assert.False(Box.ReadOnly)
        Box.Text = Text
        ' Leaving the box runs its check, and any message box shown is closed and collected.
        Dim Messages = AnswerMessageBoxes(Sub() Raise(Box, "MouseLeave"))
        ' Leaving makes the box read-only again and clears the hint.
        Assert.True(Box.ReadOnly)
        Assert.Equal("", TrialForm.HelpLabel.Text)
        Return Messages
    End Function

    <Fact>
    Public Sub BoxesAreTypedIntoWhileHoveredAndCheckedOnLeaving()
        StartPRISAREN(1)
        Dim T = TrialForm
        Assert.True(T.SignalLevelTextBox.ReadOnly)
        Raise(T.SignalLevelTextBox, "MouseHover")
        Assert.Equal("Enter the level of the signal in dB SPL", T.HelpLabel.Text)
        ' The signal level lies in MinLevelForSine to MaxlevelForSine (10 to 100 dB SPL here).
        Assert.Equal({"Number >= 10 and <= 100 expected!"}, TypeInto(T.SignalLevelTextBox, "100.5"))
        Assert.Equal("", T.SignalLevelTextBox.Text)
        Assert.Empty(TypeInto(T.SignalLevelTextBox, "100"))
        Assert.Equal("100", T.SignalLevelTextBox.Text)
        ' The low-pass level lies in MaxlevelForNoise - 90 to MaxlevelForNoise - 1 (-2 to 87).
        Assert.Equal({"Number >= -2 and <= 87 expected!"}, TypeInto(T.LBNTotalLevelTextBox, "88"))
        ' The other numbers must not be 0; the initial noise level may be any number.
        Assert.Equal({"Number other than 0 expected!"}, TypeInto(T.NoiseRateTextBox, "0"))
        ' A rejected number is removed from the box.
        Assert.Equal("", T.NoiseRateTextBox.Text)
        Assert.Empty(TypeInto(T.InitialNoiseLevelTextBox, "0"))
        Assert.Equal("0", T.InitialNoiseLevelTextBox.Text)
        ' Text that is not a number is cleared without a message.
        Assert.Empty(TypeInto(T.SignalFrequencyTextBox, "1k"))
        Assert.Equal("", T.SignalFrequencyTextBox.Text)
        ' Subject and Ear have their own checks as they are typed.
        Assert.Empty(TypeInto(T.SubjectTextBox, "Ann"))
        Assert.Equal("Ann", T.SubjectTextBox.Text)
        ' In ERB mode the bandwidth box shows ERB and cannot be typed into.
        PRISAREN.PRISAREN_MAIN.ERBAsBandwidth = True
        Try
            T.BandwidthTextBox.Text = "ERB"
            Raise(T.BandwidthTextBox, "MouseHover")
            ' In ERB mode, hovering leaves the box read-only instead of opening it for typing.
            Assert.True(T.BandwidthTextBox.ReadOnly)
            Assert.StartsWith("The bandwidth of the masker is one ERBN", T.HelpLabel.Text)
            Assert.Empty(AnswerMessageBoxes(Sub() Raise(T.BandwidthTextBox, "MouseLeave")))
            Assert.Equal("ERB", T.BandwidthTextBox.Text)
        Finally
            PRISAREN.PRISAREN_MAIN.ERBAsBandwidth = False
        End Try
    End Sub

    <Fact>
    Public Sub ButtonsAndSweepDirectionShowAHintWhileHovered()
        StartPRISAREN(1)
        Dim T = TrialForm
        ' The hover hint of every button starts with "Press this button to", and that of the
        ' sweep-direction box with "Choose the direction".
        For Each Item As Control In {T.LoadInDataButton, T.LoadSignalButton, T.LoadNoiseButton, T.SaveInDtataButton, T.StartButton, T.SweepDirectionComboBox}
            Raise(Item, "MouseHover")
            Assert.Matches("^(Press this button to|Choose the direction)", T.HelpLabel.Text)
            Raise(Item, "MouseLeave")
            Assert.Equal("", T.HelpLabel.Text)
        Next
    End Sub

    <Fact>
    Public Sub LowPassNoiseShowsItsParametersAndClearsTEN()
        ' Experiment type 2 shows the low-pass option.
        StartPRISAREN(2)
        Dim T = TrialForm
        T.TENSPLNoiseCheckBox.Checked = True
        ' Ticking low-pass noise unticks TEN, hides the TEN parameters and shows GroupBox2, which
        ' holds the low-pass parameters.
        T.LowPassNoisePresentCheckBox.Checked = True
        Assert.True(Main.LowPassNoisePresent)
        Assert.True(T.GroupBox2.Visible)
        Assert.False(Main.TENSPLNoisePresent Or T.TENSPLNoiseCheckBox.Checked Or T.TENSPLNoiseParametersGroupBox.Visible)
        Raise(T.LowPassNoisePresentCheckBox, "MouseHover")
        ' The hint follows the state of the box: untick when ticked, tick when not.
        Assert.StartsWith("Untick the box", T.HelpLabel.Text)
        T.LowPassNoisePresentCheckBox.Checked = False
        Assert.False(Main.LowPassNoisePresent Or T.GroupBox2.Visible)
        Raise(T.LowPassNoisePresentCheckBox, "MouseHover")
        Assert.StartsWith("Tick the box", T.HelpLabel.Text)
        Raise(T.LowPassNoisePresentCheckBox, "MouseLeave")
        Assert.Equal("", T.HelpLabel.Text)
    End Sub

    <Theory>
    <InlineData("PRISAREN/Example/Example.in", "Example", False, False)>
    <InlineData("PRISAREN_LPN/ExampleLPN/ExampleLPN.in", "ExampleLPN", True, False)>
    <InlineData("PRISAREN_TEN/ExampleTEN/ExampleTEN.in", "ExampleTEN", False, True)>
    <InlineData("PRISAREN_ERB/ExampleERB/ExampleERB.in", "ExampleERB", False, False)>
    Public Sub LoadFillsTheFieldsFromEachExample(ByVal Example As String, ByVal Subject As String, ByVal LowPass As Boolean, ByVal TEN As Boolean)
        Try
            StartWithExample(Example)
            Dim T = TrialForm
            ' Only the ERB example uses ERB as the bandwidth; the others give 100 Hz.
            Dim ERB As Boolean = Subject = "ExampleERB"
            ' The four examples differ only in subject, bandwidth and noise options; all their
            ' other fields are the same.
            Assert.Equal({Subject, "L", "500", "0.3", "0.2", "67", "250", "750", "40", If(ERB, "ERB", "100"), "Upward", "4", "50"},
                         {T.SubjectTextBox.Text, T.EarTextBox.Text, T.SignalFrequencyTextBox.Text, T.SignalDurationTextBox.Text, T.ISITextBox.Text, T.SignalLevelTextBox.Text, T.LowestMaskerFrequencyTextBox.Text, T.HighestMaskerFrequencyTextBox.Text, T.NoiseDurationTextBox.Text, T.BandwidthTextBox.Text, T.SweepDirectionComboBox.Text, T.NoiseRateTextBox.Text, T.InitialNoiseLevelTextBox.Text})
            Assert.Equal(ERB, PRISAREN.PRISAREN_MAIN.ERBAsBandwidth)
            Assert.Equal({LowPass, LowPass, LowPass, TEN, TEN, TEN}, {Main.LowPassNoisePresent, T.LowPassNoisePresentCheckBox.Checked, T.GroupBox2.Visible, Main.TENSPLNoisePresent, T.TENSPLNoiseCheckBox.Checked, T.TENSPLNoiseParametersGroupBox.Visible})
            ' The low-pass level 41 lies inside the range of -2 to 87 checked above.
            If LowPass Then Assert.Equal({"203", "41"}, {T.LBNCutOffFrequencyTextBox.Text, T.LBNTotalLevelTextBox.Text})
            If TEN Then Assert.Equal("33", T.TENLevelTextBox.Text)
            ' What is loaded passes the checks that Save and Start make.
            Dim Valid As Boolean
            ' InputDataValidation reports each problem in a message box and returns False; no
            ' message and True mean the loaded data are accepted.
            Assert.Empty(AnswerMessageBoxes(Sub() Valid = T.InputDataValidation()))
            Assert.True(Valid)
        Finally
            PRISAREN.PRISAREN_MAIN.ERBAsBandwidth = False
        End Try
    End Sub

    <Theory>
    <InlineData("PRISAREN/Example/Example.in")>
    <InlineData("PRISAREN_TEN/ExampleTEN/ExampleTEN.in")>
    <InlineData("PRISAREN_ERB/ExampleERB/ExampleERB.in")>
    Public Sub SaveWritesTheSubjectsInputFileAndPictureThatLoadReadsBack(ByVal Example As String)
        Try
            Dim Folder = StartWithExample(Example)
            Dim T = TrialForm
            ' Whether TEN or ERB applies is taken from the example's path.
            Dim TEN As Boolean = Example.Contains("TEN"), ERB As Boolean = Example.Contains("ERB")
            T.SubjectTextBox.Text = "Ann"
            T.SignalFrequencyTextBox.Text = "1200"
            T.SweepDirectionComboBox.Text = "Downward"
            ' A TEN level is typed even when TEN is off; it comes back after loading only when TEN
            ' was ticked.
            T.TENLevelTextBox.Text = "25"
            Assert.Empty(AnswerMessageBoxes(Sub() T.SaveInDtataButton.PerformClick()))
            ' Save writes the files to Input_data under a folder named after the subject, with the
            ' subject as file name.
            Dim Saved = Path.Combine(Folder, "PRISAREN/Input_data/Ann/Ann")
            ' Only some lines of the .in file are checked, by index: the header, subject, ear,
            ' signal frequency, bandwidth, sweep direction, TEN flag and end marker.
            Assert.Equal({"Input data to PRISAREN software", "Ann", "L", "1200", If(ERB, "ERB", "100"), "Downward", CStr(TEN), "End of Input file"},
                         File.ReadAllLines(Saved & ".in").Where(Function(Line, i) {0, 5, 6, 7, 14, 15, 19, 22}.Contains(i)).ToArray())
            ' The bytes FF D8 begin every JPEG file, so the picture is written as a JPEG.
            Assert.Equal({&HFF, &HD8}, File.ReadAllBytes(Saved & ".jpg").Take(2).Select(Function(b) CInt(b)).ToArray())
            Assert.True(T.SaveConfirmationLabel.Visible)
            Assert.Equal("saved in ..\in_data\Ann directory", T.SaveConfirmationLabel.Text)
            Assert.True(Main.SaveInputDataMark)
            ' Hovering over the confirmation hides it.
            Raise(T.SaveConfirmationLabel, "MouseHover")
            Assert.False(T.SaveConfirmationLabel.Visible)
            ' Other data, then the saved file again: the same fields come back.
            T.LoadInputData(Path.Combine(Folder, "PRISAREN/Input_data/PRISAREN_LPN/ExampleLPN/ExampleLPN.in"))
            T.TENLevelTextBox.Text = ""
            T.LoadInputData(Saved & ".in")
            ' Low-pass comes back unticked, as it was when the file was saved.
            Assert.Equal({"Ann", "1200", "Downward", If(ERB, "ERB", "100"), "False", CStr(TEN), If(TEN, "25", "")},
                         {T.SubjectTextBox.Text, T.SignalFrequencyTextBox.Text, T.SweepDirectionComboBox.Text, T.BandwidthTextBox.Text, CStr(T.LowPassNoisePresentCheckBox.Checked), CStr(T.TENSPLNoiseCheckBox.Checked), T.TENLevelTextBox.Text})
            Assert.Equal(ERB, PRISAREN.PRISAREN_MAIN.ERBAsBandwidth)
        Finally
            PRISAREN.PRISAREN_MAIN.ERBAsBandwidth = False
        End Try
    End Sub

    <Fact>
    Public Sub ProgramMadeToneAndNoiseHaveTheirInfoFileBeside()
        Dim Folder = StartPRISAREN(1)
        ' The tone generator uses the ear and signal values set directly on the main window.
        PRISAREN.PRISAREN_MAIN.Ear = "L"
        Main.SignalFrequency = 1000 : Main.SignalDuration = 0.2 : Main.isi = 0.2
        Dim Tone As New PRISAREN.SignalGeneration()
        Tone.MakeSignal()
        For Each Sweep In {True, False}
            Dim Noise As New PRISAREN.NoiseGeneration()
            ' One noise is made for each sweep direction.
            Noise.MakeBekesyNoise(48000, 250, 750, 2, 100, Sweep)
        Next
        ' The loaders open the .inf named as the chosen .wav.
        Dim Waves = Directory.GetFiles(Path.Combine(Folder, "PRISAREN/Signals"), "*.wav").Concat(Directory.GetFiles(Path.Combine(Folder, "PRISAREN/Noise"), "*.wav")).ToArray()
        ' One tone and two noises make three .wav files, so the two sweeps are saved as separate
        ' files.
        Assert.Equal(3, Waves.Length)
        For Each Wave In Waves
            ' The .inf name is the .wav path with its four-character extension replaced.
            Assert.True(File.Exists(Wave.Substring(0, Wave.Length - 4) + ".inf"), Wave)
        Next
    End Sub

    <Fact>
    Public Sub SubjectAndEarAreCheckedAsTyped()
        StartPRISAREN(1)
        Dim T = TrialForm
        ' The message names the bad character, and both the box and Main.Subject keep the name
        ' without it.
        Assert.Equal({"@  -  invalid character in the name"}, AnswerMessageBoxes(Sub() T.SubjectTextBox.Text = "Ann@"))
        Assert.Equal({"Ann", "Ann"}, {T.SubjectTextBox.Text, Main.Subject})
        ' Letters outside ASCII and a space are accepted in a subject.
        Assert.Empty(AnswerMessageBoxes(Sub() T.SubjectTextBox.Text = "Łucja Ślęzak"))
        Assert.Equal("Łucja Ślęzak", Main.Subject)
        ' The ear is kept upper-case, and a new ear forgets the signal and noise files loaded.
        T.SignalNameLabel.Text = "tone.wav" : T.NoiseNameLabel.Text = "noise.wav"
        ' A lower-case r becomes R, and changing the ear empties both file-name labels.
        T.EarTextBox.Text = "r"
        Assert.Equal({"R", "R", "", ""}, {T.EarTextBox.Text, PRISAREN.PRISAREN_MAIN.Ear, T.SignalNameLabel.Text, T.NoiseNameLabel.Text})
        ' An ear other than L or R empties both the box and Ear.
        T.EarTextBox.Text = "x"
        Assert.Equal({"", ""}, {T.EarTextBox.Text, PRISAREN.PRISAREN_MAIN.Ear})
    End Sub

    <Theory>
    <InlineData(0, "", "Update your input data !")>
    <InlineData(0, "   ", "Update your input data !")>
    <InlineData(1, "800", "The lowest centre frequency in the noise must not be higher than the highest one !" & vbCrLf & "Use Downward in Sweep direction field instead.")>
    <InlineData(1, "50", "It is impossible to generate a band of noise at a centre frequency of 50 Hz" & vbCrLf & "with a bandwidth of 100 Hz. Correct your input data.")>
    <InlineData(2, "23950", "The frequency of the highest component in the noise exeeds the Nyquist frequency." & vbCrLf & "Correct your input data and try again.")>
    Public Sub ValidationNamesWhatIsWrong(ByVal Field As Integer, ByVal Text As String, ByVal Message As String)
        StartWithExample("PRISAREN/Example/Example.in")
        Dim T = TrialForm
        ' An empty subject, or one of spaces only (no folder can bear that name); a lowest centre
        ' frequency above the highest; a band reaching 0 Hz (50 - 100 / 2); a band reaching Nyquist
        ' (23950 + 100 / 2 = 48000 / 2).
        Dim Box As TextBox = {T.SubjectTextBox, T.LowestMaskerFrequencyTextBox, T.HighestMaskerFrequencyTextBox}(Field)
        Box.Text = Text
        Dim Valid As Boolean = True
        ' Each case shows exactly one message, so validation reports only this fault.
        Assert.Equal({Message}, AnswerMessageBoxes(Sub() Valid = T.InputDataValidation()))
        Assert.False(Valid)
        ' Validation leaves the hint label empty.
        Assert.Equal("", T.HelpLabel.Text)
    End Sub

End Class
