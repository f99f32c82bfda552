' Moves the trial's input data between this form's controls, the shared settings on PRISAREN_MAIN
' and per-subject .in files. InputDataValidation reads three calibration text files and every
' field into PRISAREN_MAIN, then checks ranges and noise-band edges. SaveInputData writes the
' checked values as 23 entries to Input_data\<Subject>\<Subject>.in, along with a picture of the
' form; LoadInputData parses such a file back into PRISAREN_MAIN and the controls by entry
' position. The methods change the process working directory and set it back to
' ApplicationRootDirectory, because the relative file and folder names depend on it. The hover and
' leave handlers share one table of hints and limits, so text-box entries are cleared against the
' same limits the validation applies.
Imports System.Math
Imports System.IO
Imports System.Threading
Imports System.Media
Partial Public Class Trial
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True only when every field parses and passes the checks below. Each value is written
    ''' into PRISAREN_MAIN as soon as it is parsed, so a failure part way through leaves the earlier
    ''' values stored and the later ones as they were.
    ''' </summary>
    Public Function InputDataValidation() As Boolean

        ' Every failure below, whether a parse error or a failed check, ends in the Catch block,
        ' which picks a message and returns False.
        Try
            ' The calibration file names below are relative, so they resolve in the application
            ' root.
            Directory.SetCurrentDirectory(My.Forms.PRISAREN_MAIN.ApplicationRootDirectory)
            Dim Voltagea As String
            ' Each file is optional: a missing file keeps the value PRISAREN_MAIN already holds,
            ' and a zero or unset value is then rejected by the zero check further down.
            If IO.File.Exists("calib.txt") Then
                Voltagea = IO.File.ReadAllText("calib.txt")
                PRISAREN_MAIN.MeasuredVoltage = CDbl(Voltagea)
            End If

            Dim VoltageB As String
            If IO.File.Exists("voltage.txt") Then
                VoltageB = IO.File.ReadAllText("voltage.txt")
                My.Forms.PRISAREN_MAIN.Voltage = CDbl(VoltageB)
            End If

            Dim Voltagec As String
            If IO.File.Exists("Headphones.txt") Then
                Voltagec = IO.File.ReadAllText("Headphones.txt")
                My.Forms.PRISAREN_MAIN.HeadphonesEmits = CDbl(Voltagec)
            End If
            ' This runs after the three calibration files have been read.
            Dim We As New OlFun
            We.CalcUZero()


            My.Forms.PRISAREN_MAIN.HeadphonesEmits = Convert.ToDouble(My.Forms.PRISAREN_MAIN.HeadphonesEmits)

            My.Forms.PRISAREN_MAIN.Voltage = Convert.ToDouble(My.Forms.PRISAREN_MAIN.Voltage)
            PRISAREN_MAIN.MeasuredVoltage = Convert.ToDouble(PRISAREN_MAIN.MeasuredVoltage)
            ' SamplingRate is taken from PRISAREN_MAIN, not from a field on this form; it is
            ' passed through Double to Integer.
            My.Forms.PRISAREN_MAIN.SamplingRate = CInt(Convert.ToDouble(My.Forms.PRISAREN_MAIN.SamplingRate))
            My.Forms.PRISAREN_MAIN.Subject = SubjectTextBox.Text
            ' Upper-casing makes "l" and "L" the same ear, both here and in the saved file.
            PRISAREN_MAIN.Ear = EarTextBox.Text.ToUpper
            My.Forms.PRISAREN_MAIN.SignalFrequency = Convert.ToDouble(SignalFrequencyTextBox.Text)
            My.Forms.PRISAREN_MAIN.SignalDuration = Convert.ToDouble(SignalDurationTextBox.Text)
            My.Forms.PRISAREN_MAIN.isi = Convert.ToDouble(ISITextBox.Text)
            PRISAREN_MAIN.SignalLevel = Convert.ToDouble(SignalLevelTextBox.Text)
            My.Forms.PRISAREN_MAIN.LFrequency = Convert.ToDouble(LowestMaskerFrequencyTextBox.Text)
            My.Forms.PRISAREN_MAIN.HFrequency = Convert.ToDouble(HighestMaskerFrequencyTextBox.Text)
            My.Forms.PRISAREN_MAIN.NoiseDuration = Convert.ToDouble(NoiseDurationTextBox.Text)

            ' In ERB mode the bandwidth box holds the text ERB and is not parsed. Bandwidth then
            ' keeps its earlier value, which still takes part in the zero check and in the two
            ' band-edge checks.
            If PRISAREN_MAIN.ERBAsBandwidth = True Then

            Else : My.Forms.PRISAREN_MAIN.Bandwidth = Convert.ToDouble(BandwidthTextBox.Text)
            End If
            My.Forms.PRISAREN_MAIN.NoiseRate = Convert.ToDouble(NoiseRateTextBox.Text)
            My.Forms.PRISAREN_MAIN.InitialNoiseLevel = Convert.ToDouble(InitialNoiseLevelTextBox.Text)


            My.Forms.PRISAREN_MAIN.LBNCutOffFrequency = Convert.ToDouble(LBNCutOffFrequencyTextBox.Text)
            My.Forms.PRISAREN_MAIN.LBNTotalLevel = Convert.ToDouble(LBNTotalLevelTextBox.Text)
            ' The low-pass and TEN fields are parsed whatever noise is selected, so a non-numeric
            ' entry in any of them fails validation.
            PRISAREN_MAIN.TENSPLLevel = Convert.ToDouble(TENLevelTextBox.Text)

            ' Any text other than exactly "Upward" counts as downward, including an empty combo
            ' box.
            If SweepDirectionComboBox.Text = "Upward" Then
                My.Forms.PRISAREN_MAIN.CentreFDirection = True
            Else
                My.Forms.PRISAREN_MAIN.CentreFDirection = False
            End If

            ' Any zero or empty required value fails; a subject name of spaces only counts as
            ' empty, as it cannot name the subject's folder. The low-pass level must lie in
            ' MaxlevelForNoise-90 to MaxlevelForNoise-1; with MaxlevelForNoise = 100 that is 10 to
            ' 99. The signal level must lie in MinLevelForSine to MaxlevelForSine. The low-pass
            ' checks run even when no low-pass noise is selected.
            If My.Forms.PRISAREN_MAIN.HeadphonesEmits = 0 Or My.Forms.PRISAREN_MAIN.Voltage = 0 Or PRISAREN_MAIN.MeasuredVoltage = 0 Or My.Forms.PRISAREN_MAIN.Subject.Trim() = "" Or PRISAREN_MAIN.Ear = "" Or My.Forms.PRISAREN_MAIN.SignalFrequency = 0 Or My.Forms.PRISAREN_MAIN.SignalDuration = 0 Or My.Forms.PRISAREN_MAIN.isi = 0 Or My.Forms.PRISAREN_MAIN.LFrequency = 0 Or My.Forms.PRISAREN_MAIN.HFrequency = 0 Or My.Forms.PRISAREN_MAIN.NoiseDuration = 0 Or My.Forms.PRISAREN_MAIN.Bandwidth = 0 Or My.Forms.PRISAREN_MAIN.NoiseRate = 0 Or My.Forms.PRISAREN_MAIN.LBNCutOffFrequency = 0 Or My.Forms.PRISAREN_MAIN.LBNTotalLevel < (My.Forms.PRISAREN_MAIN.MaxlevelForNoise - 90) Or My.Forms.PRISAREN_MAIN.LBNTotalLevel > My.Forms.PRISAREN_MAIN.MaxlevelForNoise - 1 Or PRISAREN_MAIN.SignalLevel > My.Forms.PRISAREN_MAIN.MaxlevelForSine Or PRISAREN_MAIN.SignalLevel < My.Forms.PRISAREN_MAIN.MinLevelForSine Then
                ' Converting an empty string throws a FormatException, which sends control into
                ' the Catch block; the same jump is used for each rule below.
                Convert.ToDouble("")
            End If
            ' The lowest centre frequency must not exceed the highest; a downward sweep is chosen
            ' with the direction field, not by swapping the two frequencies.
            If My.Forms.PRISAREN_MAIN.LFrequency > My.Forms.PRISAREN_MAIN.HFrequency Then
                Convert.ToDouble("")

            End If

            ' The lower edge of the lowest band must stay above 0 Hz. For example, LFrequency 100
            ' with Bandwidth 200 gives 100 - 100 = 0, which fails; Bandwidth 150 gives 25, which
            ' passes.
            If My.Forms.PRISAREN_MAIN.LFrequency - 0.5 * My.Forms.PRISAREN_MAIN.Bandwidth <= 0 Then
                Convert.ToDouble("")
            End If

            ' The upper edge of the highest band must stay below half the sampling rate. At 44100
            ' Hz the limit is 22050; HFrequency 20000 with Bandwidth 5000 gives 22500, which
            ' fails.
            If My.Forms.PRISAREN_MAIN.HFrequency + 0.5 * My.Forms.PRISAREN_MAIN.Bandwidth >= 0.5 * My.Forms.PRISAREN_MAIN.SamplingRate Then
                Convert.ToDouble("")
            End If

            Return True
        Catch ex As Exception
            ' The Catch tests the three frequency rules again, in the same order, against whatever
            ' values are stored at that point. A parse error in a later field can therefore still
            ' bring up one of these three messages if the values stored so far break a rule;
            ' otherwise the general message appears.
            If My.Forms.PRISAREN_MAIN.LFrequency > My.Forms.PRISAREN_MAIN.HFrequency Then
                MsgBox("The lowest centre frequency in the noise must not be higher than the highest one !" + vbCrLf + "Use Downward in Sweep direction field instead.", MsgBoxStyle.OkOnly, " PRISAREN warning message")
                HelpLabel.Text = ""
            ElseIf My.Forms.PRISAREN_MAIN.LFrequency - 0.5 * My.Forms.PRISAREN_MAIN.Bandwidth <= 0 Then
                MsgBox("It is impossible to generate a band of noise at a centre frequency of " + Convert.ToString(My.Forms.PRISAREN_MAIN.LFrequency) + " Hz" + vbCrLf + "with a bandwidth of " + Convert.ToString(My.Forms.PRISAREN_MAIN.Bandwidth) + " Hz. Correct your input data.")
                HelpLabel.Text = ""
            ElseIf My.Forms.PRISAREN_MAIN.HFrequency + 0.5 * My.Forms.PRISAREN_MAIN.Bandwidth >= 0.5 * My.Forms.PRISAREN_MAIN.SamplingRate Then
                MsgBox("The frequency of the highest component in the noise exeeds the Nyquist frequency." + vbCrLf + "Correct your input data and try again.", MsgBoxStyle.OkOnly, " PRISAREN warning message")
            Else : HelpLabel.Text = "Some fields have inappropriate entrace." + vbCrLf + "You have to fill in all the fields to continue." + vbCrLf + "Correct your input data and try again."
                MsgBox("Update your input data !", MsgBoxStyle.OkOnly, " PRISAREN warning message")
                HelpLabel.Text = ""
            End If

            Return False
        End Try

    End Function


    ''' <summary>
    ''' Saving happens only through SaveInputData, which validates first.
    ''' </summary>
    Private Sub SaveInDtataButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveInDtataButton.Click
        SaveInputData()
    End Sub
    ''' <summary>
    ''' Thin shared wrappers over the directory access-control calls; SaveInputData uses the getter
    ''' to read the owner of the subject's folder.
    ''' </summary>
    Public Shared Function GetAccessControl(ByVal path As String) As System.Security.AccessControl.DirectorySecurity
        Return IO.Directory.GetAccessControl(path)
    End Function

    Public Shared Sub SetAccessControl(ByVal path As String, ByVal directorySecurity As System.Security.AccessControl.DirectorySecurity)
        IO.Directory.SetAccessControl(path, directorySecurity)
    End Sub
    Private Sub SaveInputData()

        ' When validation fails, nothing is written, and only the working directory is reset at
        ' the end.
        If InputDataValidation() Then


            ' Entries 0 to 22: a title; headphone, voltage, sampling-rate and measured-voltage
            ' values; subject and ear; the signal settings; the masker settings; direction; rate
            ' and initial level; a four-entry noise section; and an end marker. LoadInputData
            ' reads them back by position.
            Dim InputDataFormated(22) As String
            Directory.SetCurrentDirectory(My.Forms.PRISAREN_MAIN.ApplicationRootDirectory)
            Dim CurrentDirectory As String = Directory.GetCurrentDirectory
            If Not Directory.Exists("Input_data") Then Directory.CreateDirectory("Input_data")

            ' The folder for the subject is created under Input_data, and the .in file and the
            ' picture are written there as relative names.
            Directory.SetCurrentDirectory("Input_data")
            If Not Directory.Exists(My.Forms.PRISAREN_MAIN.Subject) Then Directory.CreateDirectory(My.Forms.PRISAREN_MAIN.Subject)
            Directory.SetCurrentDirectory(My.Forms.PRISAREN_MAIN.Subject)
            InputDataFormated(0) = "Input data to PRISAREN software"

            InputDataFormated(1) = CStr(My.Forms.PRISAREN_MAIN.HeadphonesEmits)
            InputDataFormated(2) = CStr(My.Forms.PRISAREN_MAIN.Voltage)
            InputDataFormated(3) = CStr(My.Forms.PRISAREN_MAIN.SamplingRate)
            InputDataFormated(4) = CStr(PRISAREN_MAIN.MeasuredVoltage)
            InputDataFormated(5) = My.Forms.PRISAREN_MAIN.Subject
            InputDataFormated(6) = PRISAREN_MAIN.Ear

            InputDataFormated(7) = CStr(My.Forms.PRISAREN_MAIN.SignalFrequency)
            InputDataFormated(8) = CStr(My.Forms.PRISAREN_MAIN.SignalDuration)
            InputDataFormated(9) = CStr(My.Forms.PRISAREN_MAIN.isi)
            InputDataFormated(10) = CStr(PRISAREN_MAIN.SignalLevel)
            InputDataFormated(11) = CStr(My.Forms.PRISAREN_MAIN.LFrequency)
            InputDataFormated(12) = CStr(My.Forms.PRISAREN_MAIN.HFrequency)
            InputDataFormated(13) = CStr(My.Forms.PRISAREN_MAIN.NoiseDuration)
            InputDataFormated(14) = CStr(My.Forms.PRISAREN_MAIN.Bandwidth)
            ' In ERB mode the word ERB replaces the number, and LoadInputData checks for that word
            ' to restore the mode.
            If PRISAREN_MAIN.ERBAsBandwidth = True Then InputDataFormated(14) = "ERB"
            If My.Forms.PRISAREN_MAIN.CentreFDirection = True Then InputDataFormated(15) = "Upward"
            If My.Forms.PRISAREN_MAIN.CentreFDirection = False Then InputDataFormated(15) = "Downward"
            InputDataFormated(16) = CStr(My.Forms.PRISAREN_MAIN.NoiseRate)
            InputDataFormated(17) = CStr(My.Forms.PRISAREN_MAIN.InitialNoiseLevel)
            ' The first word of entry 18, "Low" or "TEN", is what LoadInputData uses to tell the
            ' noise sections apart.
            InputDataFormated(18) = "Low Pass Noise Parameters Section"
            If My.Forms.PRISAREN_MAIN.LowPassNoisePresent = True Then
                InputDataFormated(19) = "True"
                InputDataFormated(20) = CStr(My.Forms.PRISAREN_MAIN.LBNCutOffFrequency)
                InputDataFormated(21) = CStr(My.Forms.PRISAREN_MAIN.LBNTotalLevel)
            End If
            ' With no low-pass noise, fixed values 100 and -10 fill entries 20 and 21;
            ' LoadInputData reads them back into LBNCutOffFrequency and LBNTotalLevel.
            If My.Forms.PRISAREN_MAIN.LowPassNoisePresent = False Then
                InputDataFormated(19) = "False"
                InputDataFormated(20) = "100"
                InputDataFormated(21) = "-10"
            End If
            ' The TEN section is written after the low-pass block and overwrites entries 18 to 21,
            ' so it wins if both flags are set. Its level goes in entry 20, and entry 21 holds the
            ' text TEN SPL.
            If My.Forms.PRISAREN_MAIN.TENSPLNoisePresent = True Then
                InputDataFormated(18) = "TEN (SPL) Noise Section"
                InputDataFormated(19) = "True"
                InputDataFormated(20) = CStr(PRISAREN_MAIN.TENSPLLevel)
                InputDataFormated(21) = "TEN SPL"
            End If
            InputDataFormated(22) = "End of Input file"
            Dim FileName As String = My.Forms.PRISAREN_MAIN.Subject + ".in"
            ' Where the owner cannot be read (Mono has no access control lists), the save goes on
            ' and the file system's permissions decide.
            Dim ownerAccount As System.Security.Principal.IdentityReference = Nothing
            Try
                Dim dirInfo As System.Security.AccessControl.DirectorySecurity = GetAccessControl(IO.Directory.GetCurrentDirectory)
                ownerAccount = dirInfo.GetOwner(GetType(System.Security.Principal.NTAccount))
            Catch ex As PlatformNotSupportedException
            End Try
            ' The file is written only when the folder owner could not be read or matches the
            ' current user. Otherwise a warning is shown, StartButton is enabled and
            ' SaveInputDataMark is cleared.
            If ownerAccount Is Nothing OrElse ownerAccount.Value = My.User.Name Then
                File.WriteAllLines(FileName, InputDataFormated)
                SaveConfirmationLabel.Text = "saved in ..\in_data\" + My.Forms.PRISAREN_MAIN.Subject + " directory"
                SaveConfirmationLabel.Visible = True

                Dim zapiszform As OlFun = New OlFun
                ' The picture is named after the .in file: "S1.in" loses its last two characters
                ' to give "S1.", and adding "jpg" gives "S1.jpg".
                zapiszform.SavePresentFormAreaOnly(Me.Location.X, Me.Location.Y, Me.Size, (FileName.Substring(0, FileName.Length - 2) + "jpg"))
                My.Forms.PRISAREN_MAIN.SaveInputDataMark = True
            Else
                MsgBox("Input file <" + FileName + ">  in <" + My.Forms.PRISAREN_MAIN.Subject + "> directory was created" + vbCrLf + "by user <" + ownerAccount.Value + ">. Threfore you will not be able to overwrire it." + vbCrLf + vbCrLf + "Change 'Subject name' to be able to save the input file in another directory.", MsgBoxStyle.OkOnly, "PRISAREN warning message")
                StartButton.Enabled = True
                My.Forms.PRISAREN_MAIN.SaveInputDataMark = False
            End If
        End If

        ' This resets the directory whether or not the file was saved, so that later relative
        ' paths start from the root again.
        Directory.SetCurrentDirectory(My.Forms.PRISAREN_MAIN.ApplicationRootDirectory)


    End Sub

    Private Sub LoadInDataButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoadInDataButton.Click
        ' Input_data is created if needed and made current before the dialog opens; LoadInputData
        ' restores the root when it finishes.
        Directory.SetCurrentDirectory(My.Forms.PRISAREN_MAIN.ApplicationRootDirectory)

        If Not Directory.Exists("Input_data") Then Directory.CreateDirectory("Input_data")
        Directory.SetCurrentDirectory("Input_data")
        Dim LoadDialog As New OpenFileDialog


        ''''' LOADING/ READING / RESTORING INPUT DATA from .in DATA file ''''''''''''
        LoadDialog.Filter = "Files|*.in"
        ' Experiment types 1 to 4 each open their own sub-folder of Input_data; any other value
        ' leaves the dialog's default start folder.
        If PRISAREN_MAIN.PRISAREN_TYPE_EXPERIMENT_TYPE = 1 Then LoadDialog.InitialDirectory = My.Forms.PRISAREN_MAIN.ApplicationRootDirectory + "\Input_data\PRISAREN"
        If PRISAREN_MAIN.PRISAREN_TYPE_EXPERIMENT_TYPE = 2 Then LoadDialog.InitialDirectory = My.Forms.PRISAREN_MAIN.ApplicationRootDirectory + "\Input_data\PRISAREN_LPN"
        If PRISAREN_MAIN.PRISAREN_TYPE_EXPERIMENT_TYPE = 3 Then LoadDialog.InitialDirectory = My.Forms.PRISAREN_MAIN.ApplicationRootDirectory + "\Input_data\PRISAREN_TEN"
        If PRISAREN_MAIN.PRISAREN_TYPE_EXPERIMENT_TYPE = 4 Then LoadDialog.InitialDirectory = My.Forms.PRISAREN_MAIN.ApplicationRootDirectory + "\Input_data\PRISAREN_ERB"
        LoadDialog.Title = "Loading input data form .in file"
        ' Cancelling leaves the working directory at Input_data.
        If LoadDialog.ShowDialog = Windows.Forms.DialogResult.OK Then LoadInputData(LoadDialog.FileName)
        ''''' End of input data Loading / reading / restoring     ''''''''''''

    End Sub

    ''' <summary>
    ''' The reading of the .in file chosen in LoadInDataButton_Click.
    ''' </summary>
    Friend Sub LoadInputData(ByVal FileName As String)
        ' The file is split into chunks of printable characters. Because the chunk count starts at
        ' 1, file entry k lands at index k+1: Subject (entry 5) at index 6, bandwidth (entry 14)
        ' at 15, and the noise section (entries 18 to 21) at 19 to 22.
        Dim chunkRead As String
        Dim NoOfChunk As Integer, chunk As String
        Dim InputDataFormated(25) As String

        chunkRead = My.Computer.FileSystem.ReadAllText(FileName)
        chunk = ""
        NoOfChunk = 1
        ' The scan starts at the second character, so the first character of the file is not part
        ' of any chunk; the title entry still forms chunk 1 from its remaining characters. A chunk
        ' is stored only when a control character follows it, which the line breaks written by
        ' WriteAllLines provide.
        For z As Integer = 1 To chunkRead.Length - 1
            ' Converting a Char to Int16 gives its character code. Codes below 32, such as CR, LF
            ' and tab, end a chunk. Runs of them never store an empty chunk, so blank lines do not
            ' shift the positions of later entries.
            If Convert.ToInt16(chunkRead.Chars(z)) >= 32 Then
                chunk = chunk & chunkRead.Chars(z)

            ElseIf chunk <> "" Then
                InputDataFormated(NoOfChunk) = chunk
                NoOfChunk += 1
                chunk = ""
            End If
        Next
        ' Indexes 2 to 5, which hold the headphone, voltage, sampling-rate and measured-voltage
        ' values, are not read back; those settings keep their current values.
        My.Forms.PRISAREN_MAIN.Subject = InputDataFormated(6)
        PRISAREN_MAIN.Ear = InputDataFormated(7)
        My.Forms.PRISAREN_MAIN.SignalFrequency = CDbl(InputDataFormated(8))
        My.Forms.PRISAREN_MAIN.SignalDuration = CDbl(InputDataFormated(9))
        My.Forms.PRISAREN_MAIN.isi = CDbl(InputDataFormated(10))
        PRISAREN_MAIN.SignalLevel = CDbl(InputDataFormated(11))

        My.Forms.PRISAREN_MAIN.LFrequency = CDbl(InputDataFormated(12))
        My.Forms.PRISAREN_MAIN.HFrequency = CDbl(InputDataFormated(13))
        My.Forms.PRISAREN_MAIN.NoiseDuration = CDbl(InputDataFormated(14))
        ' The word ERB turns ERB mode on and leaves Bandwidth as it was; any other text must parse
        ' as a number.
        If InputDataFormated(15) = "ERB" Then
            PRISAREN_MAIN.ERBAsBandwidth = True
        Else
            PRISAREN_MAIN.ERBAsBandwidth = False
            My.Forms.PRISAREN_MAIN.Bandwidth = CDbl(InputDataFormated(15))
        End If
        ' Any other text in entry 16 leaves CentreFDirection as it was.
        If InputDataFormated(16) = "Upward" Then My.Forms.PRISAREN_MAIN.CentreFDirection = True
        If InputDataFormated(16) = "Downward" Then My.Forms.PRISAREN_MAIN.CentreFDirection = False
        My.Forms.PRISAREN_MAIN.NoiseRate = CDbl(InputDataFormated(17))
        My.Forms.PRISAREN_MAIN.InitialNoiseLevel = CDbl(InputDataFormated(18))
        ' Splitting the section header on spaces gives "Low" for "Low Pass Noise Parameters
        ' Section" and "TEN" for "TEN (SPL) Noise Section".
        Dim chunkNoise As String = InputDataFormated(19)
        Dim separ() As Char = {Chr(32)}
        Dim wytnij() As String = chunkNoise.Split(separ)
        ' CBool turns the stored "True" or "False" into the flag. For a TEN file it is set True
        ' here and then set back to False in the TEN branch.
        My.Forms.PRISAREN_MAIN.LowPassNoisePresent = CBool(InputDataFormated(20))
        If InputDataFormated(20) = "True" Then
            ' Both "LOW" and "Low" are accepted as the low-pass header. A "True" entry with any
            ' other first word changes only LowPassNoisePresent.
            If wytnij(0) = "LOW" Or wytnij(0) = "Low" Then

                My.Forms.PRISAREN_MAIN.LowPassNoisePresent = True
                My.Forms.PRISAREN_MAIN.TENSPLNoisePresent = False
                ' Setting Checked raises LowPassNoisePresentCheckBox_CheckedChanged when the state
                ' changes; that handler sets the same flags and group-box visibility again.
                LowPassNoisePresentCheckBox.Checked = True
                TENSPLNoiseCheckBox.Checked = False
                LowPassNoisePresentCheckBox.Visible = True
                TENSPLNoiseCheckBox.Visible = False

                GroupBox2.Visible = True
                TENSPLNoiseParametersGroupBox.Visible = False

                My.Forms.PRISAREN_MAIN.LBNCutOffFrequency = CDbl(InputDataFormated(21))
                LBNCutOffFrequencyTextBox.Text = InputDataFormated(21)

                My.Forms.PRISAREN_MAIN.LBNTotalLevel = CDbl(InputDataFormated(22))
                LBNTotalLevelTextBox.Text = InputDataFormated(22)

            End If
            ' For TEN, index 21 holds the level, because the file stores it in entry 20.
            If wytnij(0) = "TEN" Then

                My.Forms.PRISAREN_MAIN.TENSPLNoisePresent = True
                My.Forms.PRISAREN_MAIN.LowPassNoisePresent = False

                TENSPLNoiseCheckBox.Checked = True


                ' Unchecking the low-pass box runs the handler's Else branch when the state
                ' changes, which clears LowPassNoisePresent and hides GroupBox2 again.
                LowPassNoisePresentCheckBox.Checked = False
                TENSPLNoiseCheckBox.Visible = True
                LowPassNoisePresentCheckBox.Visible = False

                GroupBox2.Visible = False
                TENSPLNoiseParametersGroupBox.Visible = True
                PRISAREN_MAIN.TENSPLLevel = CDbl(InputDataFormated(21))
                TENLevelTextBox.Text = InputDataFormated(21)
            End If
        End If
        ' With no extra noise, the placeholder cut-off and level are still parsed into
        ' PRISAREN_MAIN, but their text boxes are not updated.
        If InputDataFormated(20) = "False" Then

            My.Forms.PRISAREN_MAIN.LowPassNoisePresent = False
            My.Forms.PRISAREN_MAIN.TENSPLNoisePresent = False

            LowPassNoisePresentCheckBox.Checked = False
            TENSPLNoiseCheckBox.Checked = False


            TENSPLNoiseCheckBox.Visible = False
            LowPassNoisePresentCheckBox.Visible = False
            TENSPLNoiseParametersGroupBox.Visible = False
            GroupBox2.Visible = False
            My.Forms.PRISAREN_MAIN.LBNCutOffFrequency = CDbl(InputDataFormated(21))
            My.Forms.PRISAREN_MAIN.LBNTotalLevel = CDbl(InputDataFormated(22))
        End If
        '''' writing read input data to appropriate form fields:
        SubjectTextBox.Text = My.Forms.PRISAREN_MAIN.Subject
        EarTextBox.Text = PRISAREN_MAIN.Ear
        SignalFrequencyTextBox.Text = CStr(My.Forms.PRISAREN_MAIN.SignalFrequency)
        SignalDurationTextBox.Text = CStr(My.Forms.PRISAREN_MAIN.SignalDuration)
        ISITextBox.Text = CStr(My.Forms.PRISAREN_MAIN.isi)
        SignalLevelTextBox.Text = CStr(PRISAREN_MAIN.SignalLevel)
        LowestMaskerFrequencyTextBox.Text = CStr(My.Forms.PRISAREN_MAIN.LFrequency)
        HighestMaskerFrequencyTextBox.Text = CStr(My.Forms.PRISAREN_MAIN.HFrequency)
        NoiseDurationTextBox.Text = CStr(My.Forms.PRISAREN_MAIN.NoiseDuration)
        If PRISAREN_MAIN.ERBAsBandwidth = True Then
            BandwidthTextBox.Text = "ERB"
        Else : BandwidthTextBox.Text = CStr(My.Forms.PRISAREN_MAIN.Bandwidth)
        End If
        ' The combo box is updated only for the two known words, so the direction restored earlier
        ' and the combo box stay in step.
        If InputDataFormated(16) = "Upward" Then SweepDirectionComboBox.Text = "Upward" : My.Forms.PRISAREN_MAIN.CentreFDirection = True
        If InputDataFormated(16) = "Downward" Then SweepDirectionComboBox.Text = "Downward" : My.Forms.PRISAREN_MAIN.CentreFDirection = False
        NoiseRateTextBox.Text = CStr(My.Forms.PRISAREN_MAIN.NoiseRate)
        InitialNoiseLevelTextBox.Text = CStr(My.Forms.PRISAREN_MAIN.InitialNoiseLevel)

        Directory.SetCurrentDirectory(My.Forms.PRISAREN_MAIN.ApplicationRootDirectory)
    End Sub

    ''' <summary>
    ''' SaveInputDataMark is set before any check runs. When AdditionalSignalsPresent is set,
    ''' sprawdzenie runs only if AWInputDataValidation returns True; otherwise it runs directly.
    ''' </summary>
    Private Sub StartButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartButton.Click
        My.Forms.PRISAREN_MAIN.SaveInputDataMark = True

        If My.Forms.PRISAREN_MAIN.AdditionalSignalsPresent Then
            If AWInputDataValidation() Then sprawdzenie()
        Else : sprawdzenie()
        End If

    End Sub

    ''' <summary>
    ''' The hint of each control that shows one in HelpLabel, followed, for a text box, by the limits
    ''' that InputDataValidation puts on it: {hint, lowest, highest}. A lowest of 0 with no highest
    ''' means any number but 0; no limits means the text is not checked on leaving (Subject and Ear
    ''' have their own TextChanged checks, and ERB in the bandwidth box is not a number).
    ''' </summary>
    Private Function HintAndLimits(ByVal HintedControl As Object) As Object()
        ' The table is built afresh on each call, so it reflects the current ERB mode, the current
        ' level limits and the current state of the low-pass checkbox. Rows for non-text controls
        ' hold only a hint. Looking up a control that is not in the table throws; every control
        ' the handlers below are wired to has a row.
        Dim Rows As New Dictionary(Of Object, Object()) From {
            {SubjectTextBox, {"Enter the name of the subject. It is used in" + vbNewLine + "the names of the saved files.", Nothing, Nothing}},
            {EarTextBox, {"Enter the test ear: L (left) or R (right).", Nothing, Nothing}},
            {SignalFrequencyTextBox, {"Enter the frequency of the signal in Hz", 0, Nothing}},
            {SignalDurationTextBox, {"Enter the duration of the signal in s", 0, Nothing}},
            {ISITextBox, {"Enter the gap between the signal pulses (ISI) in s", 0, Nothing}},
            {SignalLevelTextBox, {"Enter the level of the signal in dB SPL", PRISAREN_MAIN.MinLevelForSine, PRISAREN_MAIN.MaxlevelForSine}},
            {LowestMaskerFrequencyTextBox, {"Enter the lowest centre frequency of the masker in Hz", 0, Nothing}},
            {HighestMaskerFrequencyTextBox, {"Enter the highest centre frequency of the masker in Hz", 0, Nothing}},
            {NoiseDurationTextBox, {"Enter the duration of the noise (the sweep) in s", 0, Nothing}},
            {BandwidthTextBox, If(PRISAREN_MAIN.ERBAsBandwidth, {"The bandwidth of the masker is one ERBN" + vbNewLine + "at each centre frequency.", Nothing, Nothing}, {"Enter the bandwidth of the masker in Hz", 0, Nothing})},
            {NoiseRateTextBox, {"Enter the rate of noise level change in dB/s", 0, Nothing}},
            {InitialNoiseLevelTextBox, {"Enter the initial level of the noise in dB SPL", Double.NegativeInfinity, Double.PositiveInfinity}},
            {LBNCutOffFrequencyTextBox, {"Enter the cut-off frequency of the low-pass noise in Hz", 0, Nothing}},
            {LBNTotalLevelTextBox, {"Enter the total level of the low-pass noise in dB SPL", PRISAREN_MAIN.MaxlevelForNoise - 90, PRISAREN_MAIN.MaxlevelForNoise - 1}},
            {SweepDirectionComboBox, {"Choose the direction of the sweep of the centre" + vbNewLine + "frequency of the masker: Upward or Downward."}},
            {LoadInDataButton, {"Press this button to load input data from an .in file."}},
            {LoadSignalButton, {"Press this button to load a signal (wav file)" + vbNewLine + "made earlier by PRISAREN."}},
            {LoadNoiseButton, {"Press this button to load a noise (wav file)" + vbNewLine + "made earlier by PRISAREN."}},
            {SaveInDtataButton, {"Press this button to save input data in the" + vbNewLine + "Input_data directory of the subject. Note that" + vbNewLine + "all fields must be correctly filled in."}},
            {StartButton, {"Press this button to start the measurement."}},
            {PrevieWButton, {"Press this button to listen to the signal with the" + vbNewLine + "masker at the lowest centre frequency, at the signal" + vbNewLine + "frequency and at the highest centre frequency."}},
            {LowPassNoisePresentCheckBox, {If(LowPassNoisePresentCheckBox.Checked, "Untick the box if you do not want to add a low-pass noise.", "Tick the box if you want to add " + vbNewLine + "a low-pass noise to the sweeping masker")}}}
        Return Rows(HintedControl)
    End Function

    ''' <summary>
    ''' Shared by every hinted control: it shows the first element of the control's row as help
    ''' text.
    ''' </summary>
    Private Sub HintedControl_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SubjectTextBox.MouseHover, EarTextBox.MouseHover, SignalFrequencyTextBox.MouseHover, SignalDurationTextBox.MouseHover, ISITextBox.MouseHover, SignalLevelTextBox.MouseHover, LowestMaskerFrequencyTextBox.MouseHover, HighestMaskerFrequencyTextBox.MouseHover, NoiseDurationTextBox.MouseHover, BandwidthTextBox.MouseHover, NoiseRateTextBox.MouseHover, InitialNoiseLevelTextBox.MouseHover, LBNCutOffFrequencyTextBox.MouseHover, LBNTotalLevelTextBox.MouseHover, SweepDirectionComboBox.MouseHover, LoadInDataButton.MouseHover, LoadSignalButton.MouseHover, LoadNoiseButton.MouseHover, SaveInDtataButton.MouseHover, StartButton.MouseHover, PrevieWButton.MouseHover, LowPassNoisePresentCheckBox.MouseHover
        HelpLabel.Text = HintAndLimits(sender)(0)
        ' As with the TEN level box, a text box can be edited only while the pointer is over it; in
        ' ERB mode the bandwidth box stays read-only.
        If TypeOf sender Is TextBox Then sender.ReadOnly = (sender Is BandwidthTextBox And PRISAREN_MAIN.ERBAsBandwidth)
    End Sub

    ''' <summary>
    ''' Clears the hint and makes a text box read-only again, then checks its entry against the
    ''' limits in its row; controls that are not text boxes stop after clearing the hint.
    ''' </summary>
    Private Sub HintedControl_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SubjectTextBox.MouseLeave, EarTextBox.MouseLeave, SignalFrequencyTextBox.MouseLeave, SignalDurationTextBox.MouseLeave, ISITextBox.MouseLeave, SignalLevelTextBox.MouseLeave, LowestMaskerFrequencyTextBox.MouseLeave, HighestMaskerFrequencyTextBox.MouseLeave, NoiseDurationTextBox.MouseLeave, BandwidthTextBox.MouseLeave, NoiseRateTextBox.MouseLeave, InitialNoiseLevelTextBox.MouseLeave, LBNCutOffFrequencyTextBox.MouseLeave, LBNTotalLevelTextBox.MouseLeave, SweepDirectionComboBox.MouseLeave, LoadInDataButton.MouseLeave, LoadSignalButton.MouseLeave, LoadNoiseButton.MouseLeave, SaveInDtataButton.MouseLeave, StartButton.MouseLeave, PrevieWButton.MouseLeave, LowPassNoisePresentCheckBox.MouseLeave
        HelpLabel.Text = ("")
        If Not TypeOf sender Is TextBox Then Exit Sub
        sender.ReadOnly = True
        Dim Row() As Object = HintAndLimits(sender)
        ' A row without a lowest limit means the box is not checked here, for example Subject,
        ' Ear, or the bandwidth box in ERB mode.
        If Row(1) Is Nothing Then Exit Sub
        ' A value that is not a number, or is outside the limits, is cleared.
        Try
            Dim Value As Double = Convert.ToDouble(sender.Text)
            ' With no highest limit, only 0 is rejected; otherwise the value must lie in the
            ' range. For example, with MaxlevelForNoise at 100 the low-pass level must be 10 to
            ' 99, so 5 is cleared. InitialNoiseLevel has infinite limits, so any number passes and
            ' only text that is not a number is cleared.
            If If(Row(2) Is Nothing, Value = 0, Value < Row(1) Or Value > Row(2)) Then
                MsgBox(If(Row(2) Is Nothing, "Number other than 0 expected!", "Number >= " & Row(1) & " and <= " & Row(2) & " expected!"), , "PRISAREN warning message")
                sender.Text = ""
            End If
        Catch
            sender.Text = ""
        End Try
    End Sub

    ''' <summary>
    ''' Low-pass noise and TEN are mutually exclusive, as in TENSPLNoiseCheckBox_CheckedChanged.
    ''' </summary>
    Private Sub LowPassNoisePresentCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LowPassNoisePresentCheckBox.CheckedChanged
        ' Ticking this box unticks the TEN box, which raises that box's own CheckedChanged when it
        ' was ticked. Unticking it hides the low-pass group and leaves the TEN settings as they
        ' are.
        If LowPassNoisePresentCheckBox.Checked Then
            PRISAREN_MAIN.LowPassNoisePresent = True
            GroupBox2.Visible = True
            PRISAREN_MAIN.TENSPLNoisePresent = False
            TENSPLNoiseParametersGroupBox.Visible = False
            TENSPLNoiseCheckBox.Checked = False
        Else
            PRISAREN_MAIN.LowPassNoisePresent = False
            GroupBox2.Visible = False
        End If
    End Sub

    Private Sub SaveConfirmationLabel_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveConfirmationLabel.MouseHover
        ' The confirmation has been seen, so it goes until the next save.
        SaveConfirmationLabel.Visible = False
    End Sub

End Class
