Imports System.Windows.Forms

''' <summary>
''' The measurement: Start with its noise and tone files, Preview with its three labels and BACK, the
''' response box run with the space bar and Stop, and ConvertLandF's mapping of the reversals.
''' </summary>
Public Class MeasurementTests

    ''' <summary>Starts PRISAREN and fills Trial as a user does, with a 1 s sweep from 500 to 2000 Hz.</summary>
    Private Function StartWithShortInput(ByVal ExperimentType As Integer, ByVal ParamArray args() As String) As String
        ' Arguments after the experiment type go on to PRISAREN's command line, as the LPN and ERB
        ' preview test uses them; the returned path is the PRISAREN folder under the work folder,
        ' which the tests use as the root for Noise, Signals, LPNoise and Output_data.
        Dim Folder = StartPRISAREN(ExperimentType, args)
        PRISAREN.PRISAREN_MAIN.PlotInRealTime = False
        Dim T = TrialForm
        ' These values fix the file names the tests expect: sweep 500 to 2000 Hz, band 100 Hz, 1
        ' s, ear L give the SwNoise file; 1000 Hz, 0.1 s and ISI 0.1 s give the SineWave file;
        ' cut-off 200 gives the LowPassNoise file; subject Tester names the output folder.
        Dim Input As New Dictionary(Of TextBox, String) From {{T.SubjectTextBox, "Tester"}, {T.EarTextBox, "L"}, {T.SignalFrequencyTextBox, "1000"}, {T.SignalDurationTextBox, "0.1"},
            {T.ISITextBox, "0.1"}, {T.SignalLevelTextBox, "60"}, {T.LowestMaskerFrequencyTextBox, "500"}, {T.HighestMaskerFrequencyTextBox, "2000"}, {T.NoiseDurationTextBox, "1"},
            {T.BandwidthTextBox, "100"}, {T.NoiseRateTextBox, "4"}, {T.InitialNoiseLevelTextBox, "50"}, {T.LBNCutOffFrequencyTextBox, "200"}, {T.LBNTotalLevelTextBox, "41"}, {T.TENLevelTextBox, "33"}}
        For Each Entry In Input
            Entry.Key.Text = Entry.Value
        Next
        ' Upward makes the reversal frequencies rise through the run, which
        ' RunWithSpaceBarSavesItsReversals checks pair by pair.
        T.SweepDirectionComboBox.Text = "Upward"
        Return Path.Combine(Folder, "PRISAREN")
    End Function

    Private Function OpenResponseBox() As PRISAREN.ResponseBox
        ' OpenForms may still hold earlier boxes that are hidden, so the last visible one is
        ' taken; Last throws if no box is visible.
        Return Application.OpenForms.OfType(Of PRISAREN.ResponseBox)().Last(Function(f) f.Visible)
    End Function

    Private Function MenuEnabled() As Boolean()
        ' The order is fixed so tests can compare with literal arrays; after a run only the first
        ' four are checked.
        Return {Main.SettingsToolStripMenuItem.Enabled, Main.ThresholdToolStripMenuItem.Enabled, Main.NewTrialToolStripMenuItem.Enabled, Main.ReadOutFileToolStripMenuItem.Enabled, Main.OptionsToolStripMenu.Enabled}
    End Function

    ''' <summary>
    ''' Runs the response box's Start; while the noise plays, Space is pressed and released Presses
    ''' times and then Stop is clicked if Stop is True. Returns the message boxes shown.
    ''' </summary>
    Private Function Run(ByVal Box As PRISAREN.ResponseBox, ByVal Presses As Integer, ByVal [Stop] As Boolean) As List(Of String)
        Dim KeyEvents As Integer = 0
        ' Every 60 ms tick sends at most one key event, so Presses presses take at least 2 ×
        ' Presses ticks of the playing noise.
        Dim Keys As New Timer With {.Interval = 60}
        AddHandler Keys.Tick, Sub()
                                  ' Ticks before the noise buffer exists or after it stops do
                                  ' nothing, so no key event or Stop lands outside playback.
                                  If Box.NoiseBuffer Is Nothing OrElse Not Box.NoiseBuffer.Status.Playing Then Exit Sub
                                  If KeyEvents < 2 * Presses Then
                                      ' OnKeyDown and OnKeyUp are protected, so they are called
                                      ' through reflection on CanCantHear; even counts press Space
                                      ' and odd counts release it.
                                      GetType(Control).GetMethod(If(KeyEvents Mod 2 = 0, "OnKeyDown", "OnKeyUp"), Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Box.CanCantHear, {New KeyEventArgs(Windows.Forms.Keys.Space)})
                                      KeyEvents += 1
                                  ElseIf [Stop] Then
                                      Keys.Stop()
                                      ' Stop is clicked only after every key event has been sent,
                                      ' and the timer is stopped first so the click happens once.
                                      Box.StopButton.PerformClick()
                                  End If
                              End Sub
        Keys.Start()
        Try
            Return AnswerMessageBoxes(Sub() Box.StartButton.PerformClick())
        Finally
            ' The timer is stopped even when the click throws, so no ticks reach a later test.
            Keys.Stop()
        End Try
    End Function

    <Theory>
    <InlineData(1, "Noise", "SwNoise_500_Hz_2000_Hz_Band=100_Hz_SR=48000_Hz_Dur=1s_FOR_Ear=L_16B.wav")>
    <InlineData(2, "LPNoise", "LowPassNoise_from_50_Hz_to_CutOff=200_Hz_SR=48000_Hz_Dur=1s_Ear=L_16B.wav")>
    <InlineData(3, "TENSPLNoise", "TENSPLNoise_Dur=1s_Ear=L_16B.wav")>
    Public Sub StartMakesMissingFilesAndOpensResponseBox(ByVal ExperimentType As Integer, ByVal NoiseFolder As String, ByVal NoiseFile As String)
        Dim Root = StartWithShortInput(ExperimentType)
        ' Only the noise box of this type is ticked; for type 1 the third file is the sweep noise
        ' itself.
        TrialForm.LowPassNoisePresentCheckBox.Checked = (ExperimentType = 2)
        TrialForm.TENSPLNoiseCheckBox.Checked = (ExperimentType = 3)
        Dim Files = {Path.Combine(Root, "Noise", "SwNoise_500_Hz_2000_Hz_Band=100_Hz_SR=48000_Hz_Dur=1s_FOR_Ear=L_16B.wav"),
                     Path.Combine(Root, "Signals", "SineWave_1000_Hz_Dur=0.1_s_ISI=0.1_s_SR=48000_Hz__Ear=L_16B.wav"), Path.Combine(Root, NoiseFolder, NoiseFile)}
        Dim Times As New List(Of Date)
        ' Each write time is recorded on both attempts; equal times show the second Start reused
        ' all three files.
        For Each Attempt In {1, 2}
            Assert.Empty(AnswerMessageBoxes(Sub() TrialForm.StartButton.PerformClick()))
            ' A second Start finds the files and makes none of them again.
            Assert.True(Files.All(Function(f) File.Exists(f)))
            Times.AddRange(Files.Select(Function(f) File.GetLastWriteTimeUtc(f)))
            Dim Box = OpenResponseBox()
            ' NF and SF are written with backslashes, so they are turned into this platform's full
            ' paths before comparing.
            Assert.Equal({Files(0), Files(1)}, {Box.NF, Box.SF}.Select(Function(f) Path.GetFullPath(f.Replace("\", "/"))).ToArray())
            Assert.False(TrialForm.Visible)
            Assert.True(Main.MainMeasuremet)
            Assert.Equal({False, False, False, False, False}, MenuEnabled())
            Box.Close()
            ' Closing the box does not show Trial again, so it is shown by hand before the second
            ' attempt.
            TrialForm.Show()
        Next
        Assert.Equal(Times.Take(3), Times.Skip(3))
    End Sub

    <Fact>
    Public Sub InvalidInputStartsNeitherRunNorPreview()
        StartWithShortInput(1)
        ' An empty subject alone makes both Start and Preview refuse with the same message.
        TrialForm.SubjectTextBox.Text = ""
        For Each Button In {TrialForm.StartButton, TrialForm.PrevieWButton}
            Assert.Equal({"Update your input data !"}, AnswerMessageBoxes(Sub() Button.PerformClick()))
        Next
        ' No response box and no Preview form may be visible, and preview mode must stay off.
        Assert.False(Application.OpenForms.OfType(Of PRISAREN.ResponseBox)().Any(Function(f) f.Visible) Or PRISAREN.My.MyProject.Forms.Preview.Visible)
        Assert.True(TrialForm.Visible)
        Assert.False(Main.PreviewMode)
        Assert.Equal({True, True, True, True, True}, MenuEnabled())
    End Sub

    <Fact>
    Public Sub RunWithSpaceBarSavesItsReversals()
        Dim Root = StartWithShortInput(1)
        TrialForm.StartButton.PerformClick()
        ' Six presses give twelve key events; no message box means ten or more reversals were
        ' found.
        Assert.Empty(Run(OpenResponseBox(), 6, False))
        ' Twelve key events, each one reversal: its cursor position and noise volume, turned into Hz and dB.
        Dim Out = File.ReadAllLines(Main.OutTextFileName)
        Assert.StartsWith(Path.Combine(Root, "Output_data", "Tester"), Main.OutTextFileName.Replace("\", "/"))
        Assert.Equal("12", Out(27))
        Dim Reversals = Out.Skip(29).Take(12).Select(Function(l) l.Split(vbTab(0)).Select(Function(v) Double.Parse(v, Globalization.CultureInfo.InvariantCulture)).ToArray()).ToArray()
        Assert.Equal("End of Output file", Out(41))
        For i = 0 To 11
            Assert.InRange(Reversals(i)(0), 500, 2000)
            ' Frequencies only rise because the sweep is Upward.
            If i > 0 Then Assert.True(Reversals(i)(0) > Reversals(i - 1)(0))
            ' Pressing the space bar lowers the noise and releasing it raises it: the level falls
            ' from each release to the next press and rises from each press to the next release.
            If i > 0 Then Assert.Equal(i Mod 2 = 1, Reversals(i)(1) > Reversals(i - 1)(1))
        Next
        ' The first reversal lies below the 50 dB initial noise level set in StartWithShortInput.
        Assert.True(Reversals(0)(1) < 50)
        Assert.True(Application.OpenForms.OfType(Of PRISAREN.SWPTCCDraw)().Any(Function(f) f.Visible))
        ' After a finished run the first four menu items are enabled again; the options menu is
        ' not checked here.
        Assert.Equal({True, True, True, True}, MenuEnabled().Take(4))
    End Sub

    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub FewerThanTenReversalsGiveTheMessageAfterTheEndOrStop(ByVal [Stop] As Boolean)
        Dim Root = StartWithShortInput(1)
        TrialForm.StartButton.PerformClick()
        Dim Box = OpenResponseBox()
        Dim Started = Date.Now
        ' Four presses give eight reversals, fewer than ten; the message has two spaces after the
        ' run ends by itself and one after Stop, and CRLF is folded to LF before comparing.
        Assert.Equal({"Less than 10" & If([Stop], " ", "  ") & "reversals were determined." & vbLf & "It is impossible to estimate the PTC and its minimum." & vbLf & "Press OK button and try again."},
                     Run(Box, 4, [Stop]).Select(Function(t) t.Replace(vbCrLf, vbLf)))
        ' Stop ends the run before the 1 s noise has played through.
        If [Stop] Then Assert.True(Not Box.NoiseBuffer.Status.Playing And Box.StopPressed)
        Assert.False(Box.Visible)
        Assert.True(TrialForm.Visible)
        Assert.Equal({True, True, True, True}, MenuEnabled().Take(4))
        ' A failed run writes no output, so not even the Output_data folder exists.
        Assert.False(Directory.Exists(Path.Combine(Root, "Output_data")))
    End Sub

    <Theory>
    <InlineData("LPN")>
    <InlineData("ERB")>
    Public Sub PreviewLabelsPlayTheirPreviewsAndBackReturnsToTrial(ByVal Argument As String)
        Dim Root = StartWithShortInput(2, Argument)
        TrialForm.LowPassNoisePresentCheckBox.Checked = True
        Raise(TrialForm.PrevieWButton, "MouseHover")
        Assert.Contains("listen to the signal with the", TrialForm.HelpLabel.Text)
        Dim Preview = PRISAREN.My.MyProject.Forms.Preview
        ' Each preview plays a 1 s masker, so a Run with no presses ends after about 1 s.
        Preview.PrevievDuration = 1
        For Each Label In {Preview.PreviewLabel1, Preview.PreviewLabel2, Preview.PreviewLabel3}
            TrialForm.PrevieWButton.PerformClick()
            Assert.True(Main.PreviewMode)
            Assert.True(Preview.Visible And Not TrialForm.Visible)
            Assert.Equal({False, False, False, False, False}, MenuEnabled())
            Raise(Label, "Click")
            Dim Box = OpenResponseBox()
            Assert.False(Preview.Visible)
            Assert.True(File.Exists(Path.Combine(Root, "LPNoise", Main.LowPassNoiseFileName)))
            Assert.Empty(Run(Box, 0, False))
            ' The preview played through its 1 s masker and the tone (both files found), then
            ' returned to Trial; the next run is a measurement again.
            Assert.True(File.Exists(Box.NF.Replace("\", "/")) And File.Exists(Box.SF.Replace("\", "/")))
            Assert.Equal(Path.Combine(Root, "Signals"), Path.GetDirectoryName(Box.SF.Replace("\", "/")))
            Assert.True(Box.NoiseBuffer.Status.Playing = False And Not Box.Visible)
            Assert.True(TrialForm.Visible)
            Assert.False(Main.PreviewMode)
        Next
        ' Names are cut at _Band and sorted as strings, which puts 500 Hz last; each of the three
        ' labels left one fixed-frequency noise in PrevNoise.
        Assert.Equal({"SwNoise_1000_Hz_1000_Hz", "SwNoise_2000_Hz_2000_Hz", "SwNoise_500_Hz_500_Hz"},
                     Directory.GetFiles(Path.Combine(Root, "PrevNoise"), "SwNoise_*.wav").Select(Function(f) Path.GetFileName(f).Split({"_Band"}, StringSplitOptions.None)(0)).OrderBy(Function(f) f).ToArray())
        TrialForm.PrevieWButton.PerformClick()
        Preview.PreviewBackButton.PerformClick()
        Assert.True(TrialForm.Visible And Not Preview.Visible)
        Assert.False(Main.PreviewMode)
        Assert.Equal({True, True, True, True, True}, MenuEnabled())
        ' The flag is shared state and is cleared here so later tests do not start with it set.
        PRISAREN.PRISAREN_MAIN.ERBAsBandwidth = False
    End Sub

    <Theory>
    <InlineData(True, 500, 1000, 2000)>
    <InlineData(False, 2000, 1000, 500)>
    Public Sub ConvertLandFMapsCursorToFrequencyAndVolumeToLevel(ByVal Upward As Boolean, ByVal F1 As Double, ByVal F2 As Double, ByVal F3 As Double)
        Main.SamplingRate = 48000 : Main.NoiseDuration = 1 : Main.LFrequency = 500 : Main.HFrequency = 2000 : Main.CentreFDirection = Upward
        PRISAREN.PRISAREN_MAIN.MeasuredVoltage = 1 : PRISAREN.PRISAREN_MAIN.UZero = 0.00001
        ' The cursor spans SamplingRate * NoiseDuration + npts = 50048 sample positions; full output is 100 dB.
        Main.OutDataFFFF = {0, 0, 25024, 50048}
        ' Volumes are in hundredths of a decibel: 0, -3800 and -10000 give 88, 50 and -12 dB, that
        ' is 88 plus volume / 100.
        Main.OutDataLLLL = {0, -3800, -10000, 0}
        Call New PRISAREN.OlFun().ConvertLandF()
        ' The mapping is logarithmic: the midpoint gives 500 × (2000 / 500)^0.5 = 1000 Hz, and a
        ' downward sweep runs the same scale from 2000 to 500.
        Assert.Equal({F1, F2, F3}, Main.OutDataF.Skip(1).Select(Function(v) Math.Round(v, 6)).ToArray())
        Assert.Equal({50.0, -12, 88}, Main.OutDataL.Skip(1).Select(Function(v) Math.Round(v, 6)).ToArray())
    End Sub

End Class
