
''' <summary>The start from the launcher: main window, Trial setup, Options, New Trial and About.</summary>
Public Class StartTests

    <Fact>
    Public Sub StartOpensMainWindowAndTrialSetup()
        ' StartPRISAREN clears both default forms, writes the experiment type to Exp_type.txt in a
        ' new working folder and shows the main window, whose Load opens Trial; the folder it
        ' returns is where the input examples are checked below.
        Dim Folder = StartPRISAREN(1)
        ' The title joins the sound-card name that NewWorkFolder writes to SoundCardFilename.txt
        ' with the sampling rate in effect right after start; after a rate is picked from the menu
        ' the title takes another form, with "Hz;" (see the rate loop below).
        Assert.Equal("PRISAREN    run via  Stand-in Sound Card     FS = 48000", Main.Text)
        Assert.True(TrialForm.Visible)
        Assert.StartsWith("PRISAREN: Trial setup ", TrialForm.Text)
        ' The title ends with today's date written by Date.Now.ToString("D") in en-US form, which
        ' is a long date such as a weekday, month name, day and year.
        Assert.EndsWith(Date.Now.ToString("D", New Globalization.CultureInfo("en-US")), TrialForm.Text)
        Assert.True(Main.TrialSetupPresent)
        ' NewWorkFolder creates only an empty PRISAREN folder and Exp_type.txt, so each of these
        ' example input files must have been written by the start-up itself.
        For Each Example In {"PRISAREN/Example/Example.in", "PRISAREN_LPN/ExampleLPN/ExampleLPN.in", "PRISAREN_TEN/ExampleTEN/ExampleTEN.in", "PRISAREN_ERB/ExampleERB/ExampleERB.in", "AddSigsPar/AM Tone.in"}
            Assert.True(File.Exists(Path.Combine(Folder, "PRISAREN/Input_data", Example)), Example)
        Next
        ' Levels from the suite's calibration: 1 V gives 100 dB SPL.
        Assert.Equal(0.00001, PRISAREN.PRISAREN_MAIN.UZero, 12)
        ' Both maximum levels follow from the calibration files that NewWorkFolder writes:
        ' calib.txt and voltage.txt hold 1 and Headphones.txt holds 100.
        Assert.Equal({100.0, 88}, {Main.MaxlevelForSine, Main.MaxlevelForNoise})
        Assert.Equal("WINDOWS 11", Main.OSName)
        ' The mixer: lines listed with their gains, and only wave out left unmuted among the sources.
        Assert.Equal("DST_SPEAKERS", PRISAREN.PRISAREN_MAIN.NNGG(4).Name)
        ' 65535 is the largest unsigned 16-bit value, the full gain of a line.
        Assert.Equal(65535, PRISAREN.PRISAREN_MAIN.NNGG(4).Gain)
        ' The mixer is addressed by index 0 and a component type; the microphone source must read
        ' as muted.
        Assert.True(PRISAREN.My.MyProject.Forms.MixerControl.IsOutLineMute(0, PRISAREN.MixerControl.MIXERLINE_COMPONENTTYPE_SRC_MICROPHONE))
        Assert.False(PRISAREN.My.MyProject.Forms.MixerControl.IsOutLineMute(0, PRISAREN.MixerControl.MIXERLINE_COMPONENTTYPE_SRC_WAVEOUT))
        ' The analog source has no mute control: muting it changes no other control, and no mute state is read for it.
        Assert.Equal(65535, PRISAREN.My.MyProject.Forms.MixerControl.GetOutVolume(0, PRISAREN.MixerControl.MIXERLINE_COMPONENTTYPE_DST_UNDEFINED))
        ' GetOutAnyVolume returns -1 for a line that has no control of the requested type, here
        ' the mute control of the analog source.
        Assert.Equal(-1, PRISAREN.My.MyProject.Forms.MixerControl.GetOutAnyVolume(0, PRISAREN.MixerControl.MIXERLINE_COMPONENTTYPE_SRC_ANALOG, PRISAREN.MixerControl.MIXERCONTROL_CONTROLTYPE_MUTE))
    End Sub

    <Fact>
    Public Sub Win7MixerRestoresTheSavedVolumesOfTheActiveEndpoints()
        Dim Folder = StartPRISAREN(1)
        Dim Mixer = PRISAREN.My.MyProject.Forms.Win7Mixer
        ' The enumeration takes endpoints in every state, so index 1 is present even while that
        ' line is unplugged.
        Dim Endpoints = New CoreAudioApi.MMDeviceEnumerator().EnumerateAudioEndPoints(CoreAudioApi.EDataFlow.eAll, CoreAudioApi.EDeviceState.DEVICE_STATEMASK_ALL)
        ' Two volumes saved while two endpoints were active; one is active now.
        File.WriteAllLines(Path.Combine(Folder, "PSYCHOACOUSTICS", "Win7MixerVolume.txt"), {"-6", "-12"})
        ' Only endpoint 0 is active, so it takes the first saved value, -6 dB.
        Assert.True(Mixer.SetWin7MixerForExperiment())
        Assert.Equal(-6.0F, Endpoints(0).AudioEndpointVolume.MasterVolumeLevel)
        ' The line in is plugged in again: both volumes are restored.
        Endpoints(1).State = CoreAudioApi.EDeviceState.DEVICE_STATE_ACTIVE
        Try
            Assert.True(Mixer.SetWin7MixerForExperiment())
            Assert.Equal({-6.0F, -12.0F}, {Endpoints(0).AudioEndpointVolume.MasterVolumeLevel, Endpoints(1).AudioEndpointVolume.MasterVolumeLevel})
        Finally
            ' Endpoint 1 is put back to unplugged even when an assertion fails, so the tests that
            ' follow see one active endpoint again.
            Endpoints(1).State = CoreAudioApi.EDeviceState.DEVICE_STATE_UNPLUGGED
        End Try
    End Sub

    ''' <summary>
    ''' Types 2 and 3 each show exactly one of the two noise options; type 1 shows neither.
    ''' </summary>
    <Theory>
    <InlineData(2, "PRISAREN: Trial setup (LPN)", True, False)>
    <InlineData(3, "PRISAREN: Trial setup (TEN)", False, True)>
    Public Sub ExperimentTypeSetsTitleAndNoiseOption(ByVal ExperimentType As Integer, ByVal Title As String, ByVal LowPass As Boolean, ByVal TEN As Boolean)
        StartPRISAREN(ExperimentType)
        ' The title text is followed by a space and then the date.
        Assert.StartsWith(Title & " ", TrialForm.Text)
        Assert.Equal({LowPass, TEN}, {TrialForm.LowPassNoisePresentCheckBox.Visible, TrialForm.TENSPLNoiseCheckBox.Visible})
    End Sub

    <Fact>
    Public Sub ArgumentsShowTheirOptions()
        ' The arguments are read in order, so a later argument can undo what an earlier one set.
        StartPRISAREN(1, "TEN", "LPN", "ERB", "AW")
        ' LPN is read after TEN, so the low-pass option wins.
        Assert.True(TrialForm.LowPassNoisePresentCheckBox.Visible)
        Assert.False(TrialForm.TENSPLNoiseCheckBox.Visible)
        Assert.True(PRISAREN.PRISAREN_MAIN.ERBAsBandwidth)
        Assert.Equal("ERB", TrialForm.BandwidthTextBox.Text)
        Assert.True(TrialForm.BandwidthTextBox.ReadOnly)
        Assert.True(TrialForm.WicherCheckBox.Visible)
        ' ERBAsBandwidth is shared, so it would carry ERB mode into the next test if it were not
        ' reset here.
        PRISAREN.PRISAREN_MAIN.ERBAsBandwidth = False
    End Sub

    <Fact>
    Public Sub OptionsItemsChangeTitleFlagsAndCheckBoxes()
        StartPRISAREN(1)
        ' Clicking RTP turns on the real-time plot and adds its tag to the title.
        Main.RTPToolStripMenuItem.PerformClick()
        Assert.True(PRISAREN.PRISAREN_MAIN.PlotInRealTime)
        Assert.EndsWith("Real Time Plot;", Main.Text)
        ' The AW item toggles the contralateral check box, so the test compares against whatever
        ' state it finds at this point.
        Dim WasShown As Boolean = TrialForm.WicherCheckBox.Visible
        Main.AWToolStripMenuItem.PerformClick()
        Assert.Equal(Not WasShown, TrialForm.WicherCheckBox.Visible)
        Assert.Equal(Not WasShown, Main.Text.Contains("Contralateral Stimulation;"))
        ' TEN and low-pass noise exclude each other: ticking one hides the other, and a second
        ' click on low-pass hides it too.
        Main.TENToolStripMenuItem.PerformClick()
        Assert.Equal({True, False}, {TrialForm.TENSPLNoiseCheckBox.Visible, TrialForm.LowPassNoisePresentCheckBox.Visible})
        Main.LowPassNoiseToolStripMenuItem.PerformClick()
        Assert.Equal({False, True}, {TrialForm.TENSPLNoiseCheckBox.Visible, TrialForm.LowPassNoisePresentCheckBox.Visible})
        Main.LowPassNoiseToolStripMenuItem.PerformClick()
        Assert.False(TrialForm.LowPassNoisePresentCheckBox.Visible)
        ' Every sampling-rate item is tried, each paired with the rate it must set.
        Dim Rates As New Dictionary(Of ToolStripMenuItem, Integer) From {{Main.NonToolStripMenuItem, 22050}, {Main.ToolStripMenuItem3, 44100}, {Main.FS96000HzToolStripMenuItem, 96000}, {Main.FS48000ToolStripMenuItem, 48000}}
        For Each Item In Rates
            ' Each pass clicks the three option items again before the new rate, which must leave
            ' all three off.
            Main.TENToolStripMenuItem.PerformClick()
            Main.AWToolStripMenuItem.PerformClick()
            Main.RTPToolStripMenuItem.PerformClick()
            ' Hovering over a rate item warns that a rate change cancels other options; leaving
            ' clears the hint.
            Raise(Item.Key, "MouseHover")
            Assert.Contains("Changes in the Samplig Rate cancels", TrialForm.HelpLabel.Text)
            Item.Key.PerformClick()
            Raise(Item.Key, "MouseLeave")
            Assert.Equal("", TrialForm.HelpLabel.Text)
            ' A new rate cancels the TEN, contralateral stimulation and the real-time plot.
            Assert.Equal(Item.Value, Main.SamplingRate)
            ' After a rate change the title shows only the card and the rate, with no option tags.
            Assert.Equal("PRISAREN    run via  Stand-in Sound Card;   FS = " & Item.Value & " Hz;", Main.Text)
            Assert.False(TrialForm.TENSPLNoiseCheckBox.Visible Or TrialForm.WicherCheckBox.Visible Or PRISAREN.PRISAREN_MAIN.PlotInRealTime)
        Next
    End Sub

    <Fact>
    Public Sub NewTrialOpensTrialSetupOnceBackHasClosedIt()
        StartPRISAREN(1)
        Dim FirstTrial = TrialForm
        ' While Trial is present, New Trial keeps the same instance open instead of making another
        ' one.
        Main.NewTrialToolStripMenuItem.PerformClick()
        Assert.Same(FirstTrial, TrialForm)
        ' BACK disposes Trial and clears TrialSetupPresent.
        FirstTrial.BACKButton.PerformClick()
        Assert.True(FirstTrial.IsDisposed)
        Assert.False(Main.TrialSetupPresent)
        Main.NewTrialToolStripMenuItem.PerformClick()
        ' Once the old instance is disposed, the default-form accessor hands out a new Trial;
        ' DoEvents lets its showing finish before the checks.
        Application.DoEvents()
        Assert.NotSame(FirstTrial, TrialForm)
        Assert.True(TrialForm.Visible)
        Assert.True(Main.TrialSetupPresent)
    End Sub

    <Fact>
    Public Sub AboutOpensFilledIn()
        StartPRISAREN(1)
        Main.AboutToolStripMenuItem.PerformClick()
        Dim About = PRISAREN.My.MyProject.Forms.AboutBox1
        Assert.True(About.Visible)
        ' The version label joins the program name and version; OK disposes the box.
        Assert.Equal("PRISAREN   ver. 1.0.0", About.LabelVersion.Text)
        Assert.Equal("Copyright by LORRATO and GARMENIX", About.LabelCopyright.Text)
        Assert.StartsWith("This is version 1.0.0 of the PRISAREN program", About.TextBoxDescription.Text)
        About.OKButton.PerformClick()
        Assert.True(About.IsDisposed)
    End Sub

    <Fact>
    Public Sub WithoutTheSuiteSaysRunPsychoacousticsFirst()
        ' Clearing the default instance makes the next access to TrialForm build a new Trial.
        PRISAREN.My.MyProject.Forms.Trial = Nothing
        ' Only a new folder is made: the main window is not shown, so Trial is shown directly.
        NewWorkFolder()
        ' calrelin false stands for the suite not running, and Trial refuses to set up a trial.
        PRISAREN.Trial.calrelin = False
        ' Trial's check runs when it is shown, and its message box is closed and recorded by
        ' AnswerMessageBoxes.
        Dim Messages = AnswerMessageBoxes(Sub() TrialForm.Show())
        Assert.Equal({"Run PSYCHOACOUSTICS first"}, Messages)
        Assert.False(Main.TrialSetupPresent)
    End Sub

End Class
