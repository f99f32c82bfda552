' Part of the Trial form that saves the main experiment settings and the parameters of an extra
' signal for the opposite ear, checks those parameters, and shows help text while the pointer is
' over a control. Choosing a signal type in WicherComboBox stores it in
' PRISAREN_MAIN.SelectiononOfAdditionalSignals and lays out the parameter rows in the order that
' AWSaveAsButton_Click writes them and LoadAdditionalSignalParameters reads them back.
' AWInputDataValidation parses those rows, copies the values into AddSigs and must return True
' before any save dialog opens. All settings live in shared fields of PRISAREN_MAIN, and the save
' and load handlers change the process-wide current directory and then set it back to the
' application root. Parameter boxes can be edited only while the pointer is over them, and each
' leave handler clears HelpLabel and locks its box again.
Partial Public Class Trial
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes the run settings held in PRISAREN_MAIN to a 23-line .in text file, one value per
    ''' line, with a fixed header on the first line and a fixed end marker on the last. Nothing is
    ''' written unless InputDataValidation returns True and the user confirms the dialog.
    ''' </summary>
    Private Sub SaveAsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAsButton.Click

        Dim fileNametoSave As String
        Dim sfdSignaltoSave As New SaveFileDialog
        sfdSignaltoSave.Filter = "Input Files|*.in"
        ' Input_data is the default folder; experiment types 1 to 4 each swap in their own
        ' subfolder below, and any other type keeps this default.
        sfdSignaltoSave.InitialDirectory = PRISAREN_MAIN.ApplicationRootDirectory + "\Input_data"

        If PRISAREN_MAIN.PRISAREN_TYPE_EXPERIMENT_TYPE = 1 Then
            sfdSignaltoSave.InitialDirectory = PRISAREN_MAIN.ApplicationRootDirectory + "\Input_data\PRISAREN"
        End If

        If PRISAREN_MAIN.PRISAREN_TYPE_EXPERIMENT_TYPE = 2 Then
            sfdSignaltoSave.InitialDirectory = PRISAREN_MAIN.ApplicationRootDirectory + "\Input_data\PRISAREN_LPN"
        End If

        If PRISAREN_MAIN.PRISAREN_TYPE_EXPERIMENT_TYPE = 3 Then
            sfdSignaltoSave.InitialDirectory = PRISAREN_MAIN.ApplicationRootDirectory + "\Input_data\PRISAREN_TEN"
        End If

        If PRISAREN_MAIN.PRISAREN_TYPE_EXPERIMENT_TYPE = 4 Then
            sfdSignaltoSave.InitialDirectory = PRISAREN_MAIN.ApplicationRootDirectory + "\Input_data\PRISAREN_ERB"
        End If

        sfdSignaltoSave.Title = "Saving input data in  .in file"
        ' The suggested file name is the subject name plus ".in"; the user may change it in the
        ' dialog.
        fileNametoSave = PRISAREN_MAIN.Subject & ".in"
        sfdSignaltoSave.FileName = fileNametoSave

        If InputDataValidation() Then

            If sfdSignaltoSave.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' An upper bound of 22 gives 23 slots, indices 0 to 22, so each setting has a
                ' fixed line position that a reader of the file can rely on.
                Dim InputDataList(22) As String

                InputDataList(0) = "Input data to PRISAREN software"
                InputDataList(1) = PRISAREN_MAIN.HeadphonesEmits
                InputDataList(2) = PRISAREN_MAIN.Voltage
                InputDataList(3) = PRISAREN_MAIN.SamplingRate
                InputDataList(4) = PRISAREN_MAIN.MeasuredVoltage
                InputDataList(5) = PRISAREN_MAIN.Subject
                InputDataList(6) = PRISAREN_MAIN.Ear
                InputDataList(7) = PRISAREN_MAIN.SignalFrequency
                InputDataList(8) = PRISAREN_MAIN.SignalDuration
                InputDataList(9) = PRISAREN_MAIN.isi
                InputDataList(10) = PRISAREN_MAIN.SignalLevel
                InputDataList(11) = PRISAREN_MAIN.LFrequency
                InputDataList(12) = PRISAREN_MAIN.HFrequency
                InputDataList(13) = PRISAREN_MAIN.NoiseDuration
                InputDataList(14) = PRISAREN_MAIN.Bandwidth
                If PRISAREN_MAIN.ERBAsBandwidth Then InputDataList(14) = "ERB"
                If PRISAREN_MAIN.CentreFDirection Then
                    InputDataList(15) = "Upward"
                End If
                If Not PRISAREN_MAIN.CentreFDirection Then
                    InputDataList(15) = "Downward"
                End If
                InputDataList(16) = PRISAREN_MAIN.NoiseRate
                InputDataList(17) = PRISAREN_MAIN.InitialNoiseLevel
                If PRISAREN_MAIN.LowPassNoisePresent = True Then
                    InputDataList(18) = "LOW Pass Noise Parameters Section"
                    InputDataList(19) = "True"
                    InputDataList(20) = PRISAREN_MAIN.LBNCutOffFrequency
                    InputDataList(21) = PRISAREN_MAIN.LBNTotalLevel
                End If

                If PRISAREN_MAIN.TENSPLNoisePresent = True Then
                    InputDataList(18) = "TEN (SPL) Noise Section"
                    InputDataList(19) = "True"
                    InputDataList(20) = PRISAREN_MAIN.TENSPLLevel
                    InputDataList(21) = "TEN SPL"
                End If

                If Not PRISAREN_MAIN.LowPassNoisePresent And Not PRISAREN_MAIN.TENSPLNoisePresent Then
                    InputDataList(18) = "Noise Section: No additional noise"
                    InputDataList(19) = "False"
                    InputDataList(20) = "0"
                    InputDataList(21) = "0"
                End If

                InputDataList(22) = "End of Input file"

                fileNametoSave = sfdSignaltoSave.FileName
                sfdSignaltoSave.FileName = fileNametoSave
                ' WriteAllLines replaces any file already at that path, and the dialog returns a
                ' full path, so the current directory does not affect where the file goes.
                System.IO.File.WriteAllLines(fileNametoSave, InputDataList)

            End If
        End If
    End Sub

    Private Sub AWSaveAsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AWSaveAsButton.Click

        Me.Refresh()
        Dim sfdSignaltoSaveSecondaryFile As New SaveFileDialog

        ' Creates the folders Input_data and Input_data\AddSigsPar under the application root if
        ' they are missing, and moves the current directory into the second one.
        IO.Directory.SetCurrentDirectory(PRISAREN_MAIN.ApplicationRootDirectory)
        If Not IO.Directory.Exists("Input_data") Then
            IO.Directory.CreateDirectory("Input_data")
        End If

        IO.Directory.SetCurrentDirectory("Input_data")
        If Not IO.Directory.Exists("AddSigsPar") Then
            IO.Directory.CreateDirectory("AddSigsPar")
        End If

        IO.Directory.SetCurrentDirectory("AddSigsPar")

        sfdSignaltoSaveSecondaryFile.Filter = "Additional signal parameters|*.in"


        sfdSignaltoSaveSecondaryFile.InitialDirectory = PRISAREN_MAIN.ApplicationRootDirectory + "\AddSigsPar"
        sfdSignaltoSaveSecondaryFile.Title = "Saving additional input data in  .in file"
        Dim fileNametoSave As String

        ' SelectiononOfAdditionalSignals is set by WicherComboBox_MouseLeave. Every branch calls
        ' AWInputDataValidation before showing the dialog, and that call also copies the parsed
        ' values into AddSigs.
        Select Case PRISAREN_MAIN.SelectiononOfAdditionalSignals
            Case "Band of Noise"
                fileNametoSave = "Band of Noise.in"
                sfdSignaltoSaveSecondaryFile.FileName = fileNametoSave
                ' If validation fails, the dialog is never shown and nothing is written.
                If AWInputDataValidation() Then
                    If sfdSignaltoSaveSecondaryFile.ShowDialog = Windows.Forms.DialogResult.OK Then
                        ' Input data to PRISAREN software
                        Dim InAWDataList(5) As String
                        IO.Directory.SetCurrentDirectory(PRISAREN_MAIN.ApplicationRootDirectory)
                        If Not IO.Directory.Exists("AddSigsPar") Then
                            IO.Directory.CreateDirectory("AddSigsPar")
                        End If

                        IO.Directory.SetCurrentDirectory("AddSigsPar")
                        InAWDataList(0) = "Input data to PRISAREN software: The Data concerned with EXTRA signal in the opposite ear"
                        InAWDataList(1) = "Band of Noise"
                        ' The three rows for a band of noise are low cut-off, high cut-off and
                        ' level, matching the labels WicherComboBox_MouseLeave gives rows 1 to 3.
                        InAWDataList(2) = AddSigSTextBox1.Text
                        InAWDataList(3) = AddSigsTextBox2.Text
                        InAWDataList(4) = AddsigsTextBox3.Text
                        fileNametoSave = sfdSignaltoSaveSecondaryFile.FileName
                        System.IO.File.WriteAllLines(fileNametoSave, InAWDataList)
                        ' The current directory is put back to the application root, as the load
                        ' handler also does, so later relative paths start from there.
                        IO.Directory.SetCurrentDirectory(PRISAREN_MAIN.ApplicationRootDirectory)
                    End If
                End If
            Case "AM Band of Noise"
                fileNametoSave = "AM Band of Noise.in"
                sfdSignaltoSaveSecondaryFile.FileName = fileNametoSave
                If AWInputDataValidation() Then
                    If sfdSignaltoSaveSecondaryFile.ShowDialog = Windows.Forms.DialogResult.OK Then
                        ' Input data to PRISAREN software
                        Dim InAWDataList(6) As String
                        IO.Directory.SetCurrentDirectory(PRISAREN_MAIN.ApplicationRootDirectory)
                        If Not IO.Directory.Exists("AddSigsPar") Then
                            IO.Directory.CreateDirectory("AddSigsPar")
                        End If
                        IO.Directory.SetCurrentDirectory("AddSigsPar")
                        InAWDataList(0) = "Input data to PRISAREN software: The Data concerned with EXTRA signal in the opposite ear"
                        InAWDataList(1) = "AM Band of Noise"
                        InAWDataList(2) = AddSigSTextBox1.Text
                        InAWDataList(3) = AddSigsTextBox2.Text
                        InAWDataList(4) = AddsigsTextBox3.Text
                        ' The AM band of noise adds modulation rate on row 4 and depth on row 5,
                        ' the same rows AWInputDataValidation reads for this type.
                        InAWDataList(5) = AddSigsTextBox4.Text
                        InAWDataList(6) = AddsigsTextBox5.Text
                        fileNametoSave = sfdSignaltoSaveSecondaryFile.FileName
                        System.IO.File.WriteAllLines(fileNametoSave, InAWDataList)
                        IO.Directory.SetCurrentDirectory(PRISAREN_MAIN.ApplicationRootDirectory)
                    End If
                End If
            Case "Pink Noise (band)"
                fileNametoSave = "Pink Noise.in"
                sfdSignaltoSaveSecondaryFile.FileName = fileNametoSave
                If AWInputDataValidation() Then
                    ' Only this branch moves to Input_data\AddSigsPar and starts the dialog there
                    ' before showing it.
                    IO.Directory.SetCurrentDirectory(PRISAREN_MAIN.ApplicationRootDirectory + "\" + "Input_data" + "\" + "AddSigsPar")
                    sfdSignaltoSaveSecondaryFile.InitialDirectory = PRISAREN_MAIN.ApplicationRootDirectory + "\Input_data\AddSigsPar"
                    If sfdSignaltoSaveSecondaryFile.ShowDialog = Windows.Forms.DialogResult.OK Then
                        ' Input data to PRISAREN software
                        Dim InAWDataList(5) As String
                        IO.Directory.SetCurrentDirectory(PRISAREN_MAIN.ApplicationRootDirectory)
                        If Not IO.Directory.Exists("AddSigsPar") Then
                            IO.Directory.CreateDirectory("AddSigsPar")
                        End If
                        IO.Directory.SetCurrentDirectory("AddSigsPar")
                        InAWDataList(0) = "Input data to PRISAREN software: The Data concerned with EXTRA signal in the opposite ear"
                        InAWDataList(1) = "Pink Noise (band)"
                        InAWDataList(2) = AddSigSTextBox1.Text
                        InAWDataList(3) = AddSigsTextBox2.Text
                        InAWDataList(4) = AddsigsTextBox3.Text
                        fileNametoSave = sfdSignaltoSaveSecondaryFile.FileName
                        System.IO.File.WriteAllLines(fileNametoSave, InAWDataList)
                        IO.Directory.SetCurrentDirectory(PRISAREN_MAIN.ApplicationRootDirectory)
                    End If
                End If

            Case "Tone"
                fileNametoSave = "Tone.in"
                sfdSignaltoSaveSecondaryFile.FileName = fileNametoSave
                If AWInputDataValidation() Then
                    If sfdSignaltoSaveSecondaryFile.ShowDialog = Windows.Forms.DialogResult.OK Then
                        ' Input data to PRISAREN software
                        Dim InAWDataList(6) As String
                        IO.Directory.SetCurrentDirectory(PRISAREN_MAIN.ApplicationRootDirectory)
                        If Not IO.Directory.Exists("AddSigsPar") Then
                            IO.Directory.CreateDirectory("AddSigsPar")
                        End If
                        IO.Directory.SetCurrentDirectory("AddSigsPar")
                        InAWDataList(0) = "Input data to PRISAREN software: The Data concerned with EXTRA signal in the opposite ear"
                        InAWDataList(1) = "Tone"
                        ' A tone has two rows: frequency, then level.
                        InAWDataList(2) = AddSigSTextBox1.Text
                        InAWDataList(3) = AddSigsTextBox2.Text
                        fileNametoSave = sfdSignaltoSaveSecondaryFile.FileName
                        System.IO.File.WriteAllLines(fileNametoSave, InAWDataList)
                        IO.Directory.SetCurrentDirectory(PRISAREN_MAIN.ApplicationRootDirectory)
                    End If
                End If
            Case "AM Tone"
                fileNametoSave = "AM Tone.in"
                sfdSignaltoSaveSecondaryFile.FileName = fileNametoSave
                If AWInputDataValidation() Then
                    If sfdSignaltoSaveSecondaryFile.ShowDialog = Windows.Forms.DialogResult.OK Then
                        ' Input data to PRISAREN software
                        Dim InAWDataList(6) As String
                        IO.Directory.SetCurrentDirectory(PRISAREN_MAIN.ApplicationRootDirectory)
                        If Not IO.Directory.Exists("AddSigsPar") Then
                            IO.Directory.CreateDirectory("AddSigsPar")
                        End If
                        IO.Directory.SetCurrentDirectory("AddSigsPar")
                        InAWDataList(0) = "Input data to PRISAREN software: The Data concerned with EXTRA signal in the opposite ear"
                        InAWDataList(1) = "AM Tone"
                        InAWDataList(2) = AddSigSTextBox1.Text
                        InAWDataList(3) = AddSigsTextBox2.Text
                        ' AM and FM tones keep the tone's frequency and level on rows 1 and 2,
                        ' then rate and depth on rows 3 and 4.
                        InAWDataList(4) = AddsigsTextBox3.Text
                        InAWDataList(5) = AddSigsTextBox4.Text
                        fileNametoSave = sfdSignaltoSaveSecondaryFile.FileName
                        System.IO.File.WriteAllLines(fileNametoSave, InAWDataList)
                        IO.Directory.SetCurrentDirectory(PRISAREN_MAIN.ApplicationRootDirectory)
                    End If
                End If
            Case "FM Tone"
                fileNametoSave = "FM Tone.in"
                sfdSignaltoSaveSecondaryFile.FileName = fileNametoSave
                If AWInputDataValidation() Then
                    If sfdSignaltoSaveSecondaryFile.ShowDialog = Windows.Forms.DialogResult.OK Then
                        ' Input data to PRISAREN software
                        Dim InAWDataList(6) As String
                        IO.Directory.SetCurrentDirectory(PRISAREN_MAIN.ApplicationRootDirectory)
                        If Not IO.Directory.Exists("AddSigsPar") Then
                            IO.Directory.CreateDirectory("AddSigsPar")
                        End If
                        IO.Directory.SetCurrentDirectory("AddSigsPar")
                        InAWDataList(0) = "Input data to PRISAREN software: The Data concerned with EXTRA signal in the opposite ear"
                        InAWDataList(1) = "FM Tone"
                        InAWDataList(2) = AddSigSTextBox1.Text
                        InAWDataList(3) = AddSigsTextBox2.Text
                        InAWDataList(4) = AddsigsTextBox3.Text
                        InAWDataList(5) = AddSigsTextBox4.Text
                        fileNametoSave = sfdSignaltoSaveSecondaryFile.FileName
                        System.IO.File.WriteAllLines(fileNametoSave, InAWDataList)
                        IO.Directory.SetCurrentDirectory(PRISAREN_MAIN.ApplicationRootDirectory)
                    End If
                End If
            ' Any text that is not one of the types above falls through without a dialog, so no
            ' file is written.
            Case "Any other"

        End Select
    End Sub

    Private Sub SaveAsButton_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAsButton.MouseHover
        HelpLabel.Text = "Press this button to save input data. Note that all" + vbNewLine + _
                     "fields must be correctly filed in. Initial name of the" + vbNewLine + _
                     "file will be  composed automatically based on the" + vbNewLine + _
                     "subject name. However it may be changed."
    End Sub

    Private Sub SaveAsButton_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAsButton.MouseLeave
        HelpLabel.Text = ("")
    End Sub

    Private Sub AWSaveAsButton_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AWSaveAsButton.MouseHover
        HelpLabel.Text = "Press this button to save the parameters of the" + vbNewLine + _
                         "contralateral stimulus. When the start button" + vbNewLine + _
                         "is pressed, the contralateral stimulus is saved" + vbNewLine + _
                         "as a wav file."
    End Sub

    ''' <summary>
    ''' One handler clears the help text for four controls: both save buttons, the load button and
    ''' the contralateral check box.
    ''' </summary>
    Private Sub AWSaveAsButton_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AWSaveAsButton.MouseLeave, AWSaveButton.MouseLeave, AWLoadButton.MouseLeave, WicherCheckBox.MouseLeave
        HelpLabel.Text = ("")
    End Sub

    ''' <summary>
    ''' The TEN and low-pass noise options exclude each other: ticking TEN clears the low-pass flag,
    ''' hides its parameter group and unticks its box. Unticking TEN touches only its own flag and
    ''' group.
    ''' </summary>
    Private Sub TENSPLNoiseCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TENSPLNoiseCheckBox.CheckedChanged
        If TENSPLNoiseCheckBox.Checked Then
            PRISAREN_MAIN.TENSPLNoisePresent = True
            TENSPLNoiseParametersGroupBox.Visible = True
            PRISAREN_MAIN.LowPassNoisePresent = False
            GroupBox2.Visible = False
            LowPassNoisePresentCheckBox.Checked = False
        Else
            PRISAREN_MAIN.TENSPLNoisePresent = False
            TENSPLNoiseParametersGroupBox.Visible = False
        End If
    End Sub

    Private Sub TENSPLNoiseCheckBox_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TENSPLNoiseCheckBox.MouseHover
        If Not TENSPLNoiseCheckBox.Checked Then HelpLabel.Text = ("Tick the box if you want to add " + vbNewLine + _
                                                              "a TEN to the sweeping masker")
        If TENSPLNoiseCheckBox.Checked Then HelpLabel.Text = ("Untick the box if you do not want to add a TEN.")
    End Sub

    Private Sub TENSPLNoiseCheckBox_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TENSPLNoiseCheckBox.MouseLeave
        HelpLabel.Text = ("")
    End Sub

    ''' <summary>
    ''' The TEN level box can be edited only while the pointer is over it; the leave handler locks
    ''' it again and checks the value.
    ''' </summary>
    Private Sub TENLevelTextBox_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TENLevelTextBox.MouseHover
        TENLevelTextBox.ReadOnly = False
        HelpLabel.Text = "Enter the required level of the TEN in dB SPL/ERBN"
    End Sub

    Private Sub TENLevelTextBox_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TENLevelTextBox.MouseLeave
        HelpLabel.Text = ("")
        TENLevelTextBox.ReadOnly = True
        Try
            PRISAREN_MAIN.TENSPLLevel = Convert.ToDouble(TENLevelTextBox.Text)
            ' The accepted range runs from -10 up to MaxlevelForNoise minus 20, both ends
            ' included. For example, with MaxlevelForNoise = 100, a value of 85 is above 80, so a
            ' warning is shown and the box is emptied.
            If PRISAREN_MAIN.TENSPLLevel < (-10) Or PRISAREN_MAIN.TENSPLLevel > PRISAREN_MAIN.MaxlevelForNoise - 20 Then
                MsgBox("Number >= " + "-10" + " " + "and" + " " & "<" & (PRISAREN_MAIN.MaxlevelForNoise - 20).ToString() & " expected!", , "PRISAREN warning message")
                TENLevelTextBox.Text = ""
            End If
        Catch
            TENLevelTextBox.Text = ""
        End Try
    End Sub

    Private Sub BACKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BACKButton.Click
        ' Closing the form raises FormClosed, which clears TrialSetupPresent.
        Me.Close()
    End Sub

    ' A closed Trial setup is no longer present, so New Trial can open another.
    Private Sub Trial_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        PRISAREN_MAIN.TrialSetupPresent = False
    End Sub

    Private Sub HELP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub HelpToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpToolStripMenuItem.Click
        ' Opens the help file named in PRISAREN_MAIN.helpfile, with this form as the parent.
        Help.ShowHelp(Me, PRISAREN_MAIN.helpfile)
    End Sub

    Private Sub HelpGroupBox_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpGroupBox.Enter

    End Sub

    ''' <summary>
    ''' Contralateral stimulation: the ticked box adds the additional signal to the run and shows
    ''' its parameters; unticking takes it out of the run and hides them.
    ''' </summary>
    Private Sub WicherCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles WicherCheckBox.CheckedChanged
        PRISAREN_MAIN.AdditionalSignalsPresent = WicherCheckBox.Checked
        AdditionalSignalsInOppisiteEarGroupBox.Visible = WicherCheckBox.Checked
        ' Lays out the parameter rows again for whatever type the combo box currently shows.
        WicherComboBox_MouseLeave(sender, e)
    End Sub

    Private Sub WicherCheckBox_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WicherCheckBox.MouseHover
        If Not WicherCheckBox.Checked Then HelpLabel.Text = ("Tick the box if you want an additional signal" + vbNewLine + _
                                                         "in the opposite ear during the run")
        If WicherCheckBox.Checked Then HelpLabel.Text = ("Untick the box if you do not want an additional signal.")
    End Sub

    ''' <summary>
    ''' The type in the list becomes SelectiononOfAdditionalSignals, and the rows show the
    ''' parameters of that type in the order AWSaveAsButton_Click writes them; the other rows are
    ''' hidden, and all of them for a text that is no type. A choice made in the drop-down list
    ''' leaves the pointer off the box, so the choice itself also lays the rows out.
    ''' </summary>
    Private Sub WicherComboBox_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WicherComboBox.MouseLeave, WicherComboBox.SelectedIndexChanged
        ' The row captions are shared between types, so a change made here renames that parameter
        ' everywhere it appears.
        Dim LowCut As String = "Low cut-off frequency [Hz]", HighCut As String = "High cut-off frequency [Hz]"
        Dim Frequency As String = "Frequency [Hz]", Level As String = "Level [dB SPL]"
        Dim Rate As String = "Modulation rate [Hz]", Depth As String = "Modulation depth (0 - 1)"
        ' Starts empty, so a text that matches no Case hides every row.
        Dim Parameters() As String = {}
        Dim Labels() As Label = {AddSigsLabel1, AddSigsLabel2, AddSigsLabel3, AddSigsLabel4, AddSigsLabel5, AddSigsLabel6, AddSigsLabel7}
        Dim Boxes() As TextBox = {AddSigSTextBox1, AddSigsTextBox2, AddsigsTextBox3, AddSigsTextBox4, AddsigsTextBox5, AddsigsTextBox6, AddSigsTextBox7}

        HelpLabel.Text = ("")
        PRISAREN_MAIN.SelectiononOfAdditionalSignals = WicherComboBox.Text
        ' Worked example: "AM Tone" gives four parameters. Rows 0 to 3 show Frequency, Level, Rate
        ' and Depth, and rows 4 to 6 are hidden. No type uses more than five rows, so labels and
        ' boxes 6 and 7 are hidden for every choice.
        Select Case WicherComboBox.Text
            Case "Band of Noise", "Pink Noise (band)" : Parameters = {LowCut, HighCut, Level}
            Case "AM Band of Noise" : Parameters = {LowCut, HighCut, Level, Rate, Depth}
            Case "Tone" : Parameters = {Frequency, Level}
            Case "AM Tone", "FM Tone" : Parameters = {Frequency, Level, Rate, Depth}
        End Select
        For Row As Integer = 0 To Labels.Length - 1
            Labels(Row).Visible = Row < Parameters.Length
            Boxes(Row).Visible = Row < Parameters.Length
            ' Every box is locked here, and only the hover handler for boxes 1 to 5 unlocks one.
            Boxes(Row).ReadOnly = True
            If Row < Parameters.Length Then Labels(Row).Text = Parameters(Row)
        Next
    End Sub

    Private Sub WicherComboBox_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WicherComboBox.MouseHover
        ' The layout call clears HelpLabel, so the help text has to be set after it.
        WicherComboBox_MouseLeave(sender, e)
        HelpLabel.Text = "Choose the signal to be played in the opposite ear." + vbNewLine + _
                         "Its parameters are shown below the list."
    End Sub

    ''' <summary>
    ''' Handles boxes 1 to 5 only, because these are the only rows any signal type shows.
    ''' </summary>
    Private Sub AddSigSTextBox1_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddSigSTextBox1.MouseHover, AddSigsTextBox2.MouseHover, AddsigsTextBox3.MouseHover, AddSigsTextBox4.MouseHover, AddsigsTextBox5.MouseHover
        ' As the other boxes, a parameter box can be edited only while the pointer is over it.
        CType(sender, TextBox).ReadOnly = False
        HelpLabel.Text = "Enter the parameter of the additional signal" + vbNewLine + _
                         "named on the left."
    End Sub

    Private Sub AddSigSTextBox1_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddSigSTextBox1.MouseLeave, AddSigsTextBox2.MouseLeave, AddsigsTextBox3.MouseLeave, AddSigsTextBox4.MouseLeave, AddsigsTextBox5.MouseLeave
        HelpLabel.Text = ("")
        CType(sender, TextBox).ReadOnly = True
    End Sub

    Private Sub AWLoadButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AWLoadButton.Click
        Dim LoadDialog As New OpenFileDialog
        LoadDialog.Filter = "Additional signal parameters|*.in"
        LoadDialog.InitialDirectory = PRISAREN_MAIN.ApplicationRootDirectory + "\Input_data\AddSigsPar"
        LoadDialog.Title = "Loading additional input data from .in file"
        ' The file is read only when the user confirms the dialog. The directory reset below runs
        ' in both cases.
        If LoadDialog.ShowDialog = Windows.Forms.DialogResult.OK Then LoadAdditionalSignalParameters(LoadDialog.FileName)
        IO.Directory.SetCurrentDirectory(PRISAREN_MAIN.ApplicationRootDirectory)
    End Sub

    ''' <summary>
    ''' Restores the type and the boxes from an .in file as AWSaveAsButton_Click and
    ''' InputFileCreation write it: the type on the second line, the values of boxes 1 to 5 on the
    ''' lines after it (a missing line empties its box).
    ''' </summary>
    Public Sub LoadAdditionalSignalParameters(ByVal FileName As String)
        Dim InAWDataList() As String = IO.File.ReadAllLines(FileName)
        Dim Boxes() As TextBox = {AddSigSTextBox1, AddSigsTextBox2, AddsigsTextBox3, AddSigsTextBox4, AddsigsTextBox5}
        WicherComboBox.Text = InAWDataList(1)
        ' Calling the layout handler directly stores the loaded type in
        ' SelectiononOfAdditionalSignals and shows the matching rows, whether or not setting Text
        ' raised SelectedIndexChanged.
        WicherComboBox_MouseLeave(WicherComboBox, EventArgs.Empty)
        For Row As Integer = 0 To Boxes.Length - 1
            If Row + 2 < InAWDataList.Length Then Boxes(Row).Text = InAWDataList(Row + 2) Else Boxes(Row).Text = ""
        Next
    End Sub

    Private Sub AWLoadButton_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AWLoadButton.MouseHover
        HelpLabel.Text = "Press this button to load the parameters of the" + vbNewLine + _
                         "contralateral stimulus from an .in file."
    End Sub

    ''' <summary>
    ''' Reads the boxes of the chosen type into AddSigs and checks them: every frequency (and the
    ''' modulation rate) above 1 Hz and below the Nyquist frequency, the low cut-off below the high
    ''' one, the level from MaxlevelForNoise - 90 to MaxlevelForNoise for a noise and from
    ''' MinLevelForSine to MaxlevelForSine for a tone, the depth from 0 to 1. On a failure it warns
    ''' and returns False.
    ''' </summary>
    Public Function AWInputDataValidation() As Boolean
        ' Concatenating an empty string turns a Nothing value into "", so the EndsWith and
        ' StartsWith calls below cannot fail on it.
        Dim Kind As String = PRISAREN_MAIN.SelectiononOfAdditionalSignals & ""
        ' "Tone", "AM Tone" and "FM Tone" end with "Tone". "AM Band of Noise" and "AM Tone" start
        ' with "AM", so together with "FM Tone" these three count as modulated.
        Dim IsTone As Boolean = Kind.EndsWith("Tone")
        Dim Modulated As Boolean = Kind.StartsWith("AM") Or Kind = "FM Tone"
        ' For example, a sampling rate of 44100 gives a limit of 22050 Hz.
        Dim Nyquist As Double = 0.5 * PRISAREN_MAIN.SamplingRate
        Dim LowCut, HighCut, Level, Rate, Depth As Double
        Dim Warning As String = ""

        ' A type typed into the combo box that is not one of its items is refused before any box
        ' is read.
        If Not WicherComboBox.Items.Contains(Kind) Then
            Warning = "Choose the additional signal from the list."
        Else
            Try
                ' A tone's frequency is taken as both cut-offs, so that the range check below serves both.
                If IsTone Then
                    LowCut = Convert.ToDouble(AddSigSTextBox1.Text) : HighCut = LowCut
                    Level = Convert.ToDouble(AddSigsTextBox2.Text)
                    ' In a single-line If, both statements after the colon belong to the Then
                    ' part, so Rate and Depth are read only for modulated types. Otherwise they
                    ' keep the Double default of 0.
                    If Modulated Then Rate = Convert.ToDouble(AddsigsTextBox3.Text) : Depth = Convert.ToDouble(AddSigsTextBox4.Text)
                    AddSigs.FrequencyOfAddedTone = LowCut : AddSigs.LevelOfAddedTone = Level
                Else
                    LowCut = Convert.ToDouble(AddSigSTextBox1.Text)
                    HighCut = Convert.ToDouble(AddSigsTextBox2.Text)
                    Level = Convert.ToDouble(AddsigsTextBox3.Text)
                    ' For a noise, rate and depth sit on rows 4 and 5, after the two cut-offs and
                    ' the level.
                    If Modulated Then Rate = Convert.ToDouble(AddSigsTextBox4.Text) : Depth = Convert.ToDouble(AddsigsTextBox5.Text)
                    ' Pink noise and a plain or AM band of noise fill separate fields in AddSigs.
                    If Kind = "Pink Noise (band)" Then
                        AddSigs.LowCutoffFrequencyOfBandOfPinkNoise = LowCut : AddSigs.HighCutoffFrequencyOfBandOPinkfNoise = HighCut : AddSigs.LevelOfPinkNoise = Level
                    Else
                        AddSigs.LowCutoffFrequencyOfBandOfNoise = LowCut : AddSigs.HighCutoffFrequencyOfBandOfNoise = HighCut : AddSigs.LevelOfBandOfNoise = Level
                    End If
                End If
                ' For unmodulated types this stores zeros for rate and depth.
                AddSigs.ModulationRateOfAddedSignal = Rate : AddSigs.ModulationDepthOfAddedSignal = Depth
            Catch
                Warning = "Fill in all the parameters of the additional signal."
            End Try
        End If

        ' The empty first branch keeps a warning already set, so none of the range checks below
        ' replaces it.
        If Warning <> "" Then
        ElseIf LowCut <= 1 Or HighCut >= Nyquist Or (Modulated And (Rate <= 1 Or Rate >= Nyquist)) Then
            Warning = "Frequencies must be higher than 1 Hz and lower than the Nyquist frequency (" & Nyquist & " Hz)."
        ElseIf LowCut >= HighCut And Not IsTone Then
            Warning = "The low cut-off frequency must be lower than the high cut-off frequency."
        ElseIf Not IsTone And (Level < PRISAREN_MAIN.MaxlevelForNoise - 90 Or Level > PRISAREN_MAIN.MaxlevelForNoise) Then
            Warning = "The level of the noise must be from " & (PRISAREN_MAIN.MaxlevelForNoise - 90) & " to " & PRISAREN_MAIN.MaxlevelForNoise & " dB SPL."
        ElseIf IsTone And (Level < PRISAREN_MAIN.MinLevelForSine Or Level > PRISAREN_MAIN.MaxlevelForSine) Then
            Warning = "The level of the tone must be from " & PRISAREN_MAIN.MinLevelForSine & " to " & PRISAREN_MAIN.MaxlevelForSine & " dB SPL."
        ElseIf Depth < 0 Or Depth > 1 Then
            Warning = "The modulation depth must be from 0 to 1."
        End If

        ' Only the first failing check is reported, in a single message box.
        If Warning = "" Then Return True
        MsgBox(Warning, MsgBoxStyle.OkOnly, " PRISAREN warning message")
        Return False
    End Function
End Class
