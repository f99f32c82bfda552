' Sets up a trial form that runs only when a process named Psychoacoustics_Main is running or the
' shared calrelin flag is set, and only when the form fits the primary screen's height. The load
' handler reads the physical desktop resolution through GDI to get scale factors. It then sets the
' experiment type from command-line words and from Exp_type.txt, chooses which noise options show,
' and copies shared values from PRISAREN_MAIN into mostly read-only boxes. The two load buttons
' each pick a wav file and read its companion .inf file, whose space-separated fields fill the
' signal or noise boxes. The ear and subject handlers check typed text and store it in
' PRISAREN_MAIN; changing the ear clears both loaded file names, so the signal loader saves and
' restores them around its own ear write.
#Region " Imports "

Imports System.Runtime.InteropServices
Imports System.IO
Imports System
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Drawing.Graphics

#End Region


Partial Public Class Trial
    Inherits System.Windows.Forms.Form

    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' Set by the load handler: True when the form's height fits the primary screen. It decides
    ''' whether setup goes on or the application exits.
    ''' </summary>
    Public YouCanGo As Boolean

    Public Shared calrelin As Boolean = False

    ''' <summary>
    ''' Physical desktop size in pixels as GDI reports it. This can differ from Screen bounds when
    ''' display scaling is in effect.
    ''' </summary>
    Public Shared TrueScreenSize As System.Drawing.Size
    ' declare constants from the win api that will be needed to call the GDI32 API
    Public Const DESKTOPVERTRES As Integer = 117
    Public Const DESKTOPHORZRES As Integer = 118
    ' declare the api signature for the api function that returns device capabilities - in this case vertical and horizontal resolution
    <DllImportAttribute("gdi32.dll")> _
    Public Shared Function GetDeviceCaps(ByVal hdc As IntPtr, ByVal nIndex As Integer) As Integer
    End Function

    ''' <summary>
    ''' Device context taken from a desktop Graphics object; it is valid only between GetHdc and
    ''' ReleaseHdc in the load handler.
    ''' </summary>
    Public Shared hdc As IntPtr

    ''' <summary>
    ''' Ratio of physical to reported screen width, rounded to two places; for example 1920 / 1536
    ''' gives 1.25.
    ''' </summary>
    Public Shared sclX As Single

    ''' <summary>
    ''' The same ratio for height, for example 1080 / 864 gives 1.25.
    ''' </summary>
    Public Shared sclY As Single

    Friend WithEvents ValnoroCheckBox As System.Windows.Forms.CheckBox


    ''' <summary>
    ''' The gate checks come first: if the host process is missing or the form is too tall, the
    ''' application ends before any setup. Command-line words are scanned twice, once before POCZ to
    ''' pick a type and again after setup, so the later passes override the checkbox visibility
    ''' chosen from Exp_type.txt.
    ''' </summary>
    Public Sub Trial_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim proc As Process() = Process.GetProcesses
        Dim i As Integer

        ' This local shadows the shared flag, so the shared Trial.calrelin is only read and never
        ' set here.
        Dim calrelin As Boolean = False

        ' Exact, case-sensitive name match against every running process; one match is enough.
        For i = 0 To proc.Length - 1
            If proc(i).ProcessName = "Psychoacoustics_Main" Then calrelin = True
        Next
        If calrelin Or Trial.calrelin Then

            ' A Graphics on the zero window handle covers the whole desktop, and its device
            ' context feeds GetDeviceCaps.
            Dim bok As System.Drawing.Graphics = Graphics.FromHwnd(IntPtr.Zero)
            Try

                hdc = bok.GetHdc()

                ' format the output of te vertical and horizontal resolution using integers and declared constants
                TrueScreenSize.Width = GetDeviceCaps(hdc, DESKTOPHORZRES)
                TrueScreenSize.Height = GetDeviceCaps(hdc, DESKTOPVERTRES)

                ' Screen bounds may report scaled pixels, so the ratio goes above 1 under display
                ' scaling and is 1 when both sizes agree.
                sclX = Math.Round(TrueScreenSize.Width / Screen.PrimaryScreen.Bounds.Width, 2)
                sclY = Math.Round(TrueScreenSize.Height / Screen.PrimaryScreen.Bounds.Height, 2)

                ' The device context is handed back before Finally disposes the Graphics object
                ' that lent it.
                bok.ReleaseHdc(hdc)


                ' A form taller than the screen stops setup: a height of 900 on an 864-pixel
                ' screen gives about 1.04, which is above 1. Width is not checked.
                If Size.Height / Screen.PrimaryScreen.Bounds.Height > 1 Then


                    YouCanGo = False

                Else

                    YouCanGo = True

                End If
            Finally
                If Not bok Is Nothing Then
                    bok.Dispose()
                End If
            End Try


            If Not YouCanGo Then

                Dim mess As MsgBoxResult

                ' A plain MsgBox offers only OK, so dismissing it leads to Application.Exit below.
                mess = MsgBox("Reduce the size of the text, apps, and other items." + Chr(10) + _
                        "Go to 'Settings' > 'Display' >'Reduce the 'size of the text," + Chr(10) + _
                        "apps and other items' in system display section." + Chr(10) + _
                        "This application will be closed now. Restart it after changes.")

                If mess = MsgBoxResult.Ok Then

                    Application.Exit()

                End If

            Else  ' YouCanGO

                Dim El As String

                ' Each recognised word sets experiment type 1 to 4, compared in upper case, so lpn
                ' also matches. When several appear, the last one in the argument list wins.
                For Each El In My.Application.CommandLineArgs


                    If El.ToUpper = "1" Then
                        PRISAREN_MAIN.PRISAREN_TYPE_EXPERIMENT_TYPE = 1
                    End If

                    If El.ToUpper = "LPN" Then
                        PRISAREN_MAIN.PRISAREN_TYPE_EXPERIMENT_TYPE = 2
                    End If

                    If El.ToUpper = "TEN" Then
                        PRISAREN_MAIN.PRISAREN_TYPE_EXPERIMENT_TYPE = 3
                    End If

                    If El.ToUpper = "ERB" Then
                        PRISAREN_MAIN.PRISAREN_TYPE_EXPERIMENT_TYPE = 4
                    End If

                Next


                ' POCZ runs before the type file is read. The file's text then overwrites whatever
                ' type the arguments chose.
                PRISAREN_MAIN.POCZ()

                ' Read relative to the current directory, not the executable's folder.
                PRISAREN_MAIN.PRISAREN_TYPE_EXPERIMENT_TYPE = File.ReadAllText("Exp_type.txt")

                ' Types 1 to 3 set their own title, and type 4 keeps the designer's title. Type 2
                ' shows the low-pass noise option and type 3 the TEN option.
                If PRISAREN_MAIN.PRISAREN_TYPE_EXPERIMENT_TYPE = 1 Then
                    Me.Text = "PRISAREN: Trial setup"
                End If

                If PRISAREN_MAIN.PRISAREN_TYPE_EXPERIMENT_TYPE = 2 Then
                    Me.Text = "PRISAREN: Trial setup (LPN)"
                    LowPassNoisePresentCheckBox.Visible = True
                    TENSPLNoiseCheckBox.Visible = False
                    PRISAREN_MAIN.ContralateralOptionsPrestent = True

                End If

                If PRISAREN_MAIN.PRISAREN_TYPE_EXPERIMENT_TYPE = 3 Then
                    Me.Text = "PRISAREN: Trial setup (TEN)"
                    TENSPLNoiseCheckBox.Visible = True
                    LowPassNoisePresentCheckBox.Visible = False
                    PRISAREN_MAIN.ContralateralOptionsPrestent = True

                End If

                PRISAREN_MAIN.ContralateralOptionsPrestent = True
                Me.WicherCheckBox.Visible = True
                If PRISAREN_MAIN.ContralateralOptionsPrestent Then
                    Me.WicherCheckBox.Visible = True
                Else
                    Me.WicherCheckBox.Visible = False
                End If


                ' Fixed en-US formatting makes the long date use English names whatever the system
                ' culture.
                Dim provider As System.IFormatProvider = New System.Globalization.CultureInfo("en-US", False).DateTimeFormat
                Dim Dt As Date = DateTime.Now()

                ' Loaded from the executable's folder, unlike Exp_type.txt above.
                RichTextBox1.LoadFile(My.Application.Info.DirectoryPath + "\ERBN.RTF")

                ' The low-pass settings group is shown and filled only when low-pass noise is
                ' already switched on.
                If PRISAREN_MAIN.LowPassNoisePresent Then

                    LowPassNoisePresentCheckBox.Checked = True
                    GroupBox2.Visible = True
                    LBNCutOffFrequencyTextBox.Text = Convert.ToString(PRISAREN_MAIN.LBNCutOffFrequency)
                    LBNTotalLevelTextBox.Text = Convert.ToString(PRISAREN_MAIN.LBNTotalLevel)


                End If

                ' Both load buttons warn when an info file's sampling rate differs from this
                ' value.
                PRISAREN_MAIN.SamplingRate = 48000

                PRISAREN_MAIN.TrialSetupPresent = True

                Dim TrialLabel As String = Me.Text

                ' Pads the title with spaces so that title plus date total 130 characters. For
                ' example, a 27-character title and a 25-character date get 78 spaces; if the two
                ' already reach 130, no spaces are added.
                For i = 1 To 130 - Len(TrialLabel) - Len(Dt.ToString("D", provider))
                    TrialLabel = TrialLabel + " "

                Next
                TrialLabel = TrialLabel + Dt.ToString("D", provider)

                Me.Text = TrialLabel

                SignalDurationTextBox.Text = Convert.ToString(PRISAREN_MAIN.SignalDuration)

                ISITextBox.Text = Convert.ToString(PRISAREN_MAIN.isi)

                NoiseRateTextBox.Text = Convert.ToString(PRISAREN_MAIN.NoiseRate)
                NoiseDurationTextBox.Text = Convert.ToString(PRISAREN_MAIN.NoiseDuration)

                If PRISAREN_MAIN.CentreFDirection Then
                    SweepDirectionComboBox.Text = "Upward"
                Else
                    SweepDirectionComboBox.Text = "Downward"
                End If


                ' Every value box is made read-only, since values come from PRISAREN_MAIN or the
                ' info files. Only the bandwidth box can become editable again below.
                SubjectTextBox.ReadOnly = True
                EarTextBox.ReadOnly = True

                SignalFrequencyTextBox.ReadOnly = True
                SignalDurationTextBox.ReadOnly = True
                ISITextBox.ReadOnly = True
                SignalLevelTextBox.ReadOnly = True

                LowestMaskerFrequencyTextBox.ReadOnly = True
                HighestMaskerFrequencyTextBox.ReadOnly = True
                NoiseDurationTextBox.ReadOnly = True
                BandwidthTextBox.ReadOnly = True
                NoiseRateTextBox.ReadOnly = True
                InitialNoiseLevelTextBox.ReadOnly = True

                LBNCutOffFrequencyTextBox.ReadOnly = True
                LBNTotalLevelTextBox.ReadOnly = True


                ' AW turns the contralateral option on and shows its checkbox.
                For Each Ell As String In My.Application.CommandLineArgs

                    If Ell.ToUpper = "AW" Then
                        PRISAREN_MAIN.ContralateralOptionsPrestent = True
                        Me.WicherCheckBox.Visible = True
                    End If
                Next

                ' The TEN and LPN passes override the visibility set from Exp_type.txt. The LPN
                ' pass runs later, so if both words are given, the low-pass option is the one
                ' shown.
                For Each Ell As String In My.Application.CommandLineArgs
                    If Ell.ToUpper = "TEN" Then
                        TENSPLNoiseCheckBox.Visible = True
                        LowPassNoisePresentCheckBox.Visible = False


                    End If
                Next

                For Each Ell As String In My.Application.CommandLineArgs

                Next

                For Each Ell As String In My.Application.CommandLineArgs
                    If Ell.ToUpper = "ERB" Then
                        PRISAREN_MAIN.ERBAsBandwidth = True
                    End If
                Next

                For Each Ell As String In My.Application.CommandLineArgs
                    If Ell.ToUpper = "LPN" Then
                        TENSPLNoiseCheckBox.Visible = False
                        LowPassNoisePresentCheckBox.Visible = True
                    End If
                Next

                ' With ERB the bandwidth box shows ERB and stays read-only; otherwise the user may
                ' type a bandwidth.
                If PRISAREN_MAIN.ERBAsBandwidth Then
                    BandwidthTextBox.Text = "ERB"
                    BandwidthTextBox.ReadOnly = True
                Else
                    BandwidthTextBox.ReadOnly = False
                End If

            End If

        Else

            ' Reached when the host process is not found and the shared flag is off.
            MsgBox("Run PSYCHOACOUSTICS first")
            Application.Exit()
        End If
    End Sub


    ''' <summary>
    ''' Reads a signal wav's companion info file and copies frequency, duration and ISI into the
    ''' form, warning on a sampling-rate mismatch. The test ear is taken from the file if none is
    ''' set; if an ear is already set and differs, the loaded values are cleared.
    ''' </summary>
    Private Sub LoadSignalButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoadSignalButton.Click
        Dim i, j As Integer
        Dim LoadSignal As New OpenFileDialog
        Dim SignalWAVFilename As String
        Dim SignalINFFilename As String
        ' Index(j) holds the position of the j-th space in the info file, and slot 0 is never
        ' written. More than 150 spaces overflow the array and end in the Catch.
        Dim Index(150) As Integer
        Dim InfFile As String
        Dim Earren As String
        Dim NoiseEarren As String
        Dim SignalFileName As String

        LoadSignal.Filter = "Files|*.wav"
        LoadSignal.InitialDirectory = PRISAREN_MAIN.ApplicationRootDirectory + "\Signals"
        LoadSignal.Title = "Loading existing signal form wav file"

        If (LoadSignal.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
            SignalNameLabel.Text = LoadSignal.SafeFileName
            SignalFileName = LoadSignal.SafeFileName()
            SignalWAVFilename = LoadSignal.FileName
            ' Drops the four-character extension and adds .inf, so Signals\s1.wav is paired with
            ' Signals\s1.inf.
            SignalINFFilename = SignalWAVFilename.Substring(0, SignalWAVFilename.Length - 4) + ".inf"
            Try
                InfFile = My.Computer.FileSystem.ReadAllText(SignalINFFilename)
                j = 0

                ' Convert.ToByte throws for characters above 255, which also sends the file to the
                ' Catch.
                For i = 0 To InfFile.Length - 1
                    If Convert.ToByte(InfFile(i)) = 32 Then
                        j = j + 1
                        Index(j) = i
                    End If
                Next
                ' Field n lies after space n: each substring starts just after space n and runs
                ' through space n+1. For example, spaces at 40 and 45 give Substring(41, 5).
                SignalFrequencyTextBox.Text = InfFile.Substring(Index(10) + 1, Index(11) - Index(10))
                SignalDurationTextBox.Text = InfFile.Substring(Index(14) + 1, Index(15) - Index(14))
                ISITextBox.Text = InfFile.Substring(Index(20) + 1, Index(21) - Index(20))
                If Convert.ToDouble(InfFile.Substring(Index(24) + 1, Index(25) - Index(24))) <> PRISAREN_MAIN.SamplingRate Then
                    MsgBox("Sampling rate of the signal is not equal to " & PRISAREN_MAIN.SamplingRate & " Hz.", , "PRISAREN warning message")
                End If

                ' Only the first character after space 27 is read; l or L means left, and any
                ' other character is taken as right.
                Earren = InfFile.Substring(Index(27) + 1, 1)

                SignalNameLabel.Text = SignalFileName

                If Earren = "l" Or Earren = "L" Then
                    Earren = "L"
                Else
                    Earren = "R"
                End If

                ' Saved because setting EarTextBox.Text below runs EarTextBox_TextChanged, which
                ' blanks both name labels; the next lines restore them.
                NoiseEarren = NoiseNameLabel.Text

                If EarTextBox.Text = "" Then

                    EarTextBox.Text = Earren
                    SignalNameLabel.Text = SignalFileName
                    NoiseNameLabel.Text = NoiseEarren

                Else

                    If EarTextBox.Text <> Earren Then

                        MsgBox("The Test Ear that you have entered earlier is different than that specified in the signal." + vbCrLf + _
                                "In the present version of the PRISAREN software it is not allowed.  Try again.", , _
                                "PRISAREN warning message")

                        ' Clearing EarTextBox.Text also runs EarTextBox_TextChanged, which blanks the
                        ' noise name too. The rejected signal's values are cleared with its name.
                        PRISAREN_MAIN.Ear = ""

                        EarTextBox.Text = ""
                        SignalWAVFilename = ""
                        SignalNameLabel.Text = ""
                        SignalFrequencyTextBox.Text = ""
                        SignalDurationTextBox.Text = ""
                        ISITextBox.Text = ""
                    End If

                End If
            Catch
                ' No info file beside the wav, or one with fewer fields, cannot be read: the signal
                ' is not loaded.
                MsgBox("The info file " + Path.GetFileName(SignalINFFilename) + " is missing or incomplete.", , "PRISAREN warning message")
                SignalNameLabel.Text = ""
            End Try

        End If

        ' The open dialog can change the current directory, so it is reset here to keep relative
        ' paths pointing at the application root.
        Directory.SetCurrentDirectory(PRISAREN_MAIN.ApplicationRootDirectory)

    End Sub

    ''' <summary>
    ''' Works like the signal loader on a noise wav's info file, filling the masker frequencies,
    ''' bandwidth, duration and sweep direction. It never sets the ear; it only compares the file's
    ''' ear letter with the one already chosen.
    ''' </summary>
    Private Sub LoadNoiseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoadNoiseButton.Click
        Dim i, j As Integer
        Dim LoadNoise As New OpenFileDialog
        Dim NoiseWAVFilename As String
        Dim NoiseINFFilename As String
        Dim NoiseFilename As String
        Dim Index(150) As Integer
        Dim InfFile As String
        Dim result As MsgBoxResult

        LoadNoise.Filter = "Files|*.wav"

        LoadNoise.InitialDirectory = PRISAREN_MAIN.ApplicationRootDirectory + "\Noise"

        LoadNoise.Title = "Loading existing noise form wav file"

        If (LoadNoise.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
            NoiseNameLabel.Text = LoadNoise.SafeFileName
            NoiseFilename = LoadNoise.SafeFileName()
            NoiseWAVFilename = LoadNoise.FileName
            NoiseINFFilename = NoiseWAVFilename.Substring(0, NoiseWAVFilename.Length - 4) + ".inf"
            Try
                InfFile = My.Computer.FileSystem.ReadAllText(NoiseINFFilename)
                j = 0

                For i = 0 To InfFile.Length - 1

                    If Convert.ToByte(InfFile(i)) = 32 Then
                        j = j + 1
                        Index(j) = i
                    End If
                Next

                ' Noise fields lie after spaces 12, 21, 28, 32 (sampling rate), 36, 42 (direction)
                ' and 44 (ear).
                LowestMaskerFrequencyTextBox.Text = InfFile.Substring(Index(12) + 1, Index(13) - Index(12))
                HighestMaskerFrequencyTextBox.Text = InfFile.Substring(Index(21) + 1, Index(22) - Index(21))
                BandwidthTextBox.Text = InfFile.Substring(Index(28) + 1, Index(29) - Index(28))
                If Convert.ToDouble(InfFile.Substring(Index(32) + 1, Index(33) - Index(32))) <> PRISAREN_MAIN.SamplingRate Then
                    MsgBox("Sampling rate of the noise is not equal to " & PRISAREN_MAIN.SamplingRate & " Hz.", , "PRISAREN warning message")
                End If
                NoiseDurationTextBox.Text = InfFile.Substring(Index(36) + 1, Index(37) - Index(36))

                ' The info file gives the direction as Upward or Downward; only U or D selects one. Any
                ' other letter leaves the combo box as it was.
                If InfFile.Substring(Index(42) + 1, 1) = "U" Then SweepDirectionComboBox.Text = SweepDirectionComboBox.Items(0)
                If InfFile.Substring(Index(42) + 1, 1) = "D" Then SweepDirectionComboBox.Text = SweepDirectionComboBox.Items(1)

                NoiseNameLabel.Text = NoiseFilename

                ' With no ear chosen yet, the ear check is skipped, so the noise loads for either
                ' ear.
                If EarTextBox.Text = "" Or PRISAREN_MAIN.Ear = "" Then
                Else
                    ' The comparison is case-sensitive. The ear handler stores upper case, so a
                    ' lower-case letter in the file counts as a mismatch.
                    If EarTextBox.Text <> InfFile.Substring(Index(44) + 1, 1) Or PRISAREN_MAIN.Ear <> InfFile.Substring(Index(44) + 1, 1) Then
                        MsgBox("In the present version of the PRISAREN software the signal and the noise" + vbCrLf + _
                                "must be played to the same ear. Correct your input and try again", , _
                                "PRISAREN warning message")

                        NoiseNameLabel.Text = "                                 "

                        LowestMaskerFrequencyTextBox.Text = ""
                        HighestMaskerFrequencyTextBox.Text = ""
                        BandwidthTextBox.Text = ""
                        NoiseDurationTextBox.Text = ""
                        SweepDirectionComboBox.Text = ""
                        If result = MsgBoxResult.No Then
                            MsgBox("Make your choice once more.", , _
                             "PRISAREN warning message")

                            SignalNameLabel.Text = "                                 "
                            SignalFrequencyTextBox.Text = ""
                            SignalDurationTextBox.Text = ""
                            ISITextBox.Text = ""

                            NoiseNameLabel.Text = "                                 "

                            LowestMaskerFrequencyTextBox.Text = ""
                            HighestMaskerFrequencyTextBox.Text = ""
                            BandwidthTextBox.Text = ""
                            NoiseDurationTextBox.Text = ""
                            SweepDirectionComboBox.Text = ""
                        End If
                    End If
                End If
            Catch
                ' As in the signal loader: the noise is not loaded.
                MsgBox("The info file " + Path.GetFileName(NoiseINFFilename) + " is missing or incomplete.", , "PRISAREN warning message")
                NoiseNameLabel.Text = ""
            End Try
        End If

        Directory.SetCurrentDirectory(PRISAREN_MAIN.ApplicationRootDirectory)

    End Sub

    ''' <summary>
    ''' Removes the first character outside the allowed code ranges and keeps PRISAREN_MAIN.Subject
    ''' in step with the box.
    ''' </summary>
    Private Sub SubjectTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SubjectTextBox.TextChanged
        Dim s As String
        Dim i As Integer

        Try
            s = SubjectTextBox.Text

            For i = 0 To s.Length - 1
                ' Allowed are digits 48-57, upper-case letters 65-90, codes 97-123, space 32 and
                ' the further code points listed. For example, '#' (35) falls in none of these and
                ' is removed. Convert.ToInt16 throws for codes above 32767, and the Catch then
                ' empties the box.
                If (Convert.ToInt16(s(i)) < 48 Or Convert.ToInt16(s(i)) > 57) And _
                   (Convert.ToInt16(s(i)) < 65 Or Convert.ToInt16(s(i)) > 90) And _
                   (Convert.ToInt16(s(i)) < 97 Or Convert.ToInt16(s(i)) > 123) And _
                   (Convert.ToInt16(s(i)) < 280 Or Convert.ToInt16(s(i)) > 281) And _
                   (Convert.ToInt16(s(i)) < 260 Or Convert.ToInt16(s(i)) > 263) And _
                   (Convert.ToInt16(s(i)) < 321 Or Convert.ToInt16(s(i)) > 324) And _
                   (Convert.ToInt16(s(i)) < 377 Or Convert.ToInt16(s(i)) > 380) And _
                   (Convert.ToInt16(s(i)) < 321 Or Convert.ToInt16(s(i)) > 324) And _
                   (Convert.ToInt16(s(i)) < 346 Or Convert.ToInt16(s(i)) > 347) And _
                   (Convert.ToInt16(s(i)) < 243 Or Convert.ToInt16(s(i)) > 243) And _
                   (Convert.ToInt16(s(i)) < 211 Or Convert.ToInt16(s(i)) > 211) And _
                   Convert.ToInt16(s(i)) <> 32 Then
                    MsgBox(s(i) & "  -  invalid character in the name", , "FRD_TH warning message")

                    ' Drops the bad character. Setting Text runs this handler again, so the shorter
                    ' name is checked anew there, and this pass stops.
                    SubjectTextBox.Text = s.Remove(i, 1)
                    Exit For

                Else


                    ' Written for every accepted character, so the whole text is stored even
                    ' partway through the loop.
                    PRISAREN_MAIN.Subject = s


                End If

            Next i
        Catch
            SubjectTextBox.Text = ""
        End Try
        ' An empty box leaves the stored subject as it was.
        If SubjectTextBox.Text <> "" Then PRISAREN_MAIN.Subject = SubjectTextBox.Text


    End Sub

    ''' <summary>
    ''' Accepts exactly one of R, r, L or l; anything else, such as RL or a space, empties the box.
    ''' The value is stored in upper case and written back, which runs this handler once more with
    ''' the upper-case letter. Each run clears both file name labels, so changing the ear drops the
    ''' loaded signal and noise names.
    ''' </summary>
    Private Sub EarTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EarTextBox.TextChanged
        Dim Ear As String

        Try
            Ear = EarTextBox.Text

            If Ear <> "R" And Ear <> "r" And Ear <> "L" And Ear <> "l" Then

                EarTextBox.Text = ""

            Else

                PRISAREN_MAIN.Ear = Ear

            End If
        Catch
            EarTextBox.Text = ""
        End Try

        ' Runs on both paths, so an invalid entry stores an empty ear.
        PRISAREN_MAIN.Ear = EarTextBox.Text

        If PRISAREN_MAIN.Ear = "l" Then PRISAREN_MAIN.Ear = "L"
        If PRISAREN_MAIN.Ear = "r" Then PRISAREN_MAIN.Ear = "R"

        EarTextBox.Text = PRISAREN_MAIN.Ear

        SignalNameLabel.Text = ""
        NoiseNameLabel.Text = ""


    End Sub

    ''' <summary>
    ''' This and the following text-changed handlers are empty, so text set by the load buttons is
    ''' taken without any check.
    ''' </summary>
    Private Sub SignalFrequencyTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SignalFrequencyTextBox.TextChanged

    End Sub

    Private Sub SignalDurationTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SignalDurationTextBox.TextChanged

    End Sub

    Private Sub ISITextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ISITextBox.TextChanged

    End Sub

    Private Sub SignalLevelTextBox_TextChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SignalLevelTextBox.TextChanged

    End Sub

    Private Sub LowestMaskerFrequencyTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LowestMaskerFrequencyTextBox.TextChanged

    End Sub

    Private Sub HighestMaskerFrequencyTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HighestMaskerFrequencyTextBox.TextChanged

    End Sub

    Private Sub NoiseDurationTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NoiseDurationTextBox.TextChanged

    End Sub

    Private Sub BandwidthTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BandwidthTextBox.TextChanged

    End Sub

    Private Sub NoiseRateTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NoiseRateTextBox.TextChanged

    End Sub

    Private Sub InitialNoiseLevelTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InitialNoiseLevelTextBox.TextChanged

    End Sub
End Class
