' Main window of the program. It prepares the working folders and calibration values, finds one
' sound output through DirectSound, probes its bit depth, readies the mixer, and lets menu items
' change the sampling rate and which masking options appear on the Trial form. POCZ does the
' start-up work: it moves the current directory into a PRISAREN subfolder, picks TempDirectory,
' and forces en-US number parsing before reading the calibration text files with CDbl. It then
' writes example input files and derives the level limits from MeasuredVoltage. The Load handler
' reads command-line switches, seeds Rnd, picks the help file and shows the Trial form. State is
' kept in public fields, many of them Shared, and several methods change the process-wide current
' directory, so relative paths depend on the order these calls run.
Imports System.Math
Imports System.IO
Imports System.Threading
Imports System.Reflection

Public Class PRISAREN_MAIN

    ''' <summary>
    ''' Shared, so every PRISAREN_MAIN instance sees one value; nothing in this class assigns it.
    ''' </summary>
    Public Shared PRISAREN_TYPE_EXPERIMENT_TYPE As Integer

    Public SaveInputDataMark As Boolean = False
    ''' <summary>
    ''' Windows line break (carriage return plus line feed), used to build multi-line texts such as
    ''' the sampling-rate hover message.
    ''' </summary>
    Public Const CR As String = vbCrLf
    ''' <summary>
    ''' 2π built at compile time from System.Math.PI, about 6.2832.
    ''' </summary>
    Public Const TwoPi As Double = 2 * PI

    Public SamplingRate As Integer = 48000
    ''' <summary>
    ''' Computed once, when the form object is built, from the initial SamplingRate: Int(0.7 ×
    ''' (48000 / 2)) = 16800. Later changes to SamplingRate, such as the 22050 or 96000 menu items,
    ''' do not recompute it.
    ''' </summary>
    Public MaxSignalFrequency As Integer = Int(0.7 * (SamplingRate / 2))
    ''' <summary>
    ''' Value of 1/√2, which POCZ multiplies into UZeroDigital.
    ''' </summary>
    Public Shared OneOverSqrtTwo As Double = 0.707106781186547
    ''' <summary>
    ''' Assigned with two meanings: POCZ stores the full path of the PRISAREN working folder, and
    ''' PRISAREN_MAIN_Load stores the executable's startup folder. InputFileCreation, the About box
    ''' and the New Trial handler use whichever value was written last.
    ''' </summary>
    Public ApplicationRootDirectory As String
    ''' <summary>
    ''' Assigned only in POCZ. Sound_Card_Resolution_Check_Up and
    ''' RestoreVolumeSettings_LimitedForWin7 read and write under it, so POCZ must set it before
    ''' they are called.
    ''' </summary>
    Public TempDirectory As String

    Public LFrequency As Double = 200
    Public HFrequency As Double = 800
    Public NoiseDuration As Double = 180.0
    Public NoiseRate As Double = 2.0
    Public Bandwidth As Double = 100.0

    Public CentreFDirection As Boolean = True
    Public SignalDuration As Double = 0.2
    Public isi As Double = 0.2
    Public SignalFrequency As Double = 1000.0
    Public InitialNoiseLevel As Double = 50.0
    Public Threshold As Double
    Public ThresholdWasRun As Boolean = False

    Public Shared Ear As String = "L"
    Public Shared SignalLevel As Double = 60.0
    Public Shared UZero As Double
    ''' <summary>
    ''' Computed in POCZ as OneOverSqrtTwo × 10^(−MaxlevelForSine/20) from the floored maximum. For
    ''' a maximum of 100 this gives 0.7071 × 10^−5 ≈ 7.07e−6.
    ''' </summary>
    Public Shared UZeroDigital As Double
    ''' <summary>
    ''' Parsed with CDbl from Headphones.txt in TempDirectory by POCZ; it stays 0 when the file is
    ''' absent.
    ''' </summary>
    Public HeadphonesEmits As Double
    ''' <summary>
    ''' Parsed from voltage.txt in TempDirectory by POCZ; it stays 0 when the file is absent.
    ''' </summary>
    Public Voltage As Double
    ''' <summary>
    ''' Parsed from calib.txt by POCZ and passed to LevelCalc to get MaxlevelForSine. When calib.txt
    ''' is absent it keeps its earlier value, which is 0 at start.
    ''' </summary>
    Public Shared MeasuredVoltage As Double

    Public Subject As String
    Public SignalFileName As String
    Public SignalFileNamePreview As String
    Public NoiseFileName As String
    Public NoiseFileNamePreview As String

    ''' <summary>
    ''' Both are filled by SoundCardFinding from DirectSound device entry 1: its Description, and
    ''' its driver GUID as text.
    ''' </summary>
    Public Shared SoundCardName As String = ""
    Public Shared SoundCardSecretCode As String = ""
    Public PreviewMode As Boolean = False
    Public TrialSetupPresent As Boolean = False
    Public SettingsPresent As Boolean = False
    Public PreveiewPresent As Boolean = True
    ''' <summary>
    ''' 1001 integers (indices 0 to 1000); not touched in this class.
    ''' </summary>
    Public BufferPossition(1000) As Integer
    Public MainMeasuremet As Boolean = False

    ''' <summary>
    ''' The seven L arrays from here on are each declared with two elements (indices 0 and 1);
    ''' nothing in this class fills them.
    ''' </summary>
    Public OutDataLLLL(1) As Double
    Public OutDataL(1) As Double
    Public OutDataLTPMA(1) As Double
    Public OutDataL4PMA(1) As Double
    Public OutDataLSQ(1) As Double
    Public OutDataRoexpL(1) As Double
    Public OutDataRoexpLRaw(1) As Double

    Public RealPlotDataLLLL(1) As Double

    ''' <summary>
    ''' The matching F arrays, with the same two-element declaration.
    ''' </summary>
    Public OutDataFFFF(1) As Double
    Public OutDataF(1) As Double
    Public OutDataFTPMA(1) As Double
    Public OutDataF4PMA(1) As Double
    Public OutDataFSQ(1) As Double
    Public OutDataRoexpF(1) As Double
    Public OutDataRoexpFRaw(1) As Double

    Public RealPlotDataFFFF(1) As Double

    Public SelectedDataF(1) As Double
    Public SelectedDataL(1) As Double
    Public TPMASelectedDataF(1) As Double
    Public TPMASelectedDataL(1) As Double
    Public FourPMASelectedDataF(1) As Double
    Public FourPMASelectedDataL(1) As Double

    ''' <summary>
    ''' Declared without bounds, so they are Nothing until assigned.
    ''' </summary>
    Public OutDataOriginalF() As Double
    Public OutDataOriginalL() As Double

    Public SuccesfullyFinished As Boolean = False
    ''' <summary>
    ''' Built when the form object is created, from the executable's folder. PRISAREN_MAIN_Load
    ''' swaps in the PRISAREN_PL.chm file when the Windows UI language name is PLK.
    ''' </summary>
    Public helpfile As String = My.Application.Info.DirectoryPath + "\PRISAREN help.chm"

    ''' <summary>
    ''' Level limits set in POCZ from MeasuredVoltage; their offsets depend on SoundCardResolution.
    ''' </summary>
    Public MaxlevelForSine As Double
    Public MinLevelForSine As Double
    Public MinLevelForSine_TRUE As Double
    Public MaxlevelForNoise As Double

    Public LowPassNoisePresent As Boolean = False
    Public TENSPLNoisePresent As Boolean = False

    Public LBNCutOffFrequency As Double = 200
    Public LowesFrqLowPassNoise As Double = 50.0 'cegula hidden as for the LPN of that type (SWPT) masker is not permited to be off the signal band
    Public LBNTotalLevel As Double = 30
    Public LowPassNoiseFileName As String
    Public OutTextFileName As String
    Public ReadDataFileActive As Boolean

    ''' <summary>
    ''' Five coefficients (indices 0 to 4).
    ''' </summary>
    Public RangeCoeffs(4) As Double
    ' for linear regressions
    Public LrPearson As Double
    Public LSlope As Double
    Public LIntercept As Double

    Public RrPearson As Double
    Public RSlope As Double
    Public RIntercept As Double

    Public MainInterceptF As Double
    Public MainInterceptL As Double
    Public LowerF() As Double
    Public LowerL() As Double
    Public UpperF() As Double
    Public UpperL() As Double

    'for Double Regression output
    Public DLF25Out(), DLF20Out(), DLF15Out(), DLF10Out(), SQRegOut(3) As Double
    Public ShouldIPlot As Boolean = False
    Public SelectionHasBeenDone As Boolean = False
    Public NameOfReadOutFile As String = ""

    ''' <summary>
    ''' Five elements, indices 0 to 4.
    ''' </summary>
    Public RoexPOut(4) As Double


    'for Q10 outputs
    Public Q10TPMA As Double
    Public Q10FPMA As Double
    Public Q10DLR As Double
    Public Q10SQF As Double
    Public Q10DLF15 As Double
    Public Q10DLF20 As Double
    Public Q10DLF25 As Double
    Public Q10RoexP As Double

    ' for values from selected data point only
    Public Q10TPMASel As Double
    Public Q10FPMASel As Double
    Public Q10DLRSel As Double
    Public Q10SQFSel As Double
    Public Q10DLF15Sel As Double
    Public Q10DLF20Sel As Double
    Public Q10DLF25Sel As Double
    Public Q10RoexPSel As Double


    ''' <summary>
    ''' Set to 16 or 24 by Sound_Card_Resolution_Check_Up, and replaced in PRISAREN_MAIN_Load when
    ''' Resolution.txt exists in ApplicationRootDirectory. POCZ uses it to choose the level-range
    ''' offsets.
    ''' </summary>
    Public SoundCardResolution As Integer

    Public PlotID As String = "NONE"
    Public AdditionalSignalsPresent As Boolean
    Public SelectiononOfAdditionalSignals As String
    Public SystemMixer As String
    ''' <summary>
    ''' Process object created together with the form; this class never starts it.
    ''' </summary>
    Public MixerProcess As New Process()

    ''' <summary>
    ''' Shared; set to 0 whenever a mixer device exists, and passed as the mixer index to the
    ''' MixerControl calls in RestoreVolumeSettings_LimitedForWin7.
    ''' </summary>
    Public Shared MixerNumber As Integer
    Public MixerPresent As Boolean = False
    Public PlayingCalib As Boolean = False

    ' SoundCardLine - OutLine
    Public OSName As String = ""
    Public OperatingSystemFullName As String = ""
    Public OperatingSystemPlatform As String = ""
    Public OperatingSystemVersion As String = ""

    ''' <summary>
    ''' Record for one mixer control: name, control type, value, gain and mute flag.
    ''' </summary>
    Public Structure NamesAndGainsInMixer
        Public Name As String
        Public ControlType As Integer
        Public Value As Integer
        Public Gain As Integer
        Public Mute As Boolean
    End Structure
    ''' <summary>
    ''' Shared table of 26 such records (indices 0 to 25).
    ''' </summary>
    Public Shared NNGG(25) As NamesAndGainsInMixer

    ''' <summary>
    ''' Turned on by command-line argument 1 or by the AW menu item; every sampling-rate menu item
    ''' turns it off.
    ''' </summary>
    Public Shared ContralateralOptionsPrestent As Boolean = False

    ''' <summary>
    ''' Three-letter Windows language name of the installed UI culture, read in PRISAREN_MAIN_Load.
    ''' </summary>
    Public Shared Language As String
    Public Shared TENSPLNoiseFileName As String

    Public Shared TENSPLLevel As Double = 33
    ''' <summary>
    ''' Set only by the RTP menu item; every sampling-rate menu item clears it.
    ''' </summary>
    Public Shared PlotInRealTime As Boolean = False
    Public Shared CloseRealPlot As Boolean = False
    Public Shared KeyboardActive As Boolean = False
    ''' <summary>
    ''' Turned on by the ERB command-line argument and never cleared in this class.
    ''' </summary>
    Public Shared ERBAsBandwidth As Boolean = False

    ''' <summary>
    ''' Start-up work runs in this order: working folder, TempDirectory, number format,
    ''' operating-system detection, sound card and resolution checks, calibration files, example
    ''' inputs, mixer, then level limits. If SoundCardFinding returns False, only Application.Exit
    ''' runs and all later steps are skipped.
    ''' </summary>
    Public Sub POCZ()

        ' Directory current on entry; the PRISAREN folder is created inside it, and this value is
        ' replaced once the directory has been changed.
        ApplicationRootDirectory = IO.Directory.GetCurrentDirectory()
        Dim OlFunStartVar As OlFun

        'creation of the PRISAREN working directory and moving there
        If Not Directory.Exists("PRISAREN") Then
            Directory.CreateDirectory("PRISAREN")
        End If
        ' From here on, relative paths resolve inside the PRISAREN folder created under the directory
        ' that was current at start. ApplicationRootDirectory is then re-read to hold its full
        ' path.
        Directory.SetCurrentDirectory("PRISAREN")

        ApplicationRootDirectory = Directory.GetCurrentDirectory()

        ' TempDirectory holds calib.txt, voltage.txt, Headphones.txt, Resolution.txt and
        ' VOL_SLIDERS.TXT. It depends on the computer name and the current directory: under
        ' C:\Users\Calrelin it is a developer's build folder, elsewhere the shared public folder.
        If My.Computer.Name.ToUpper = "LAPTOP64" Or My.Computer.Name.ToUpper = "LAP10" Then
            ' Case-insensitive prefix test: the current directory is upper-cased and its first 17
            ' characters are compared.
            If Strings.Left(IO.Directory.GetCurrentDirectory().ToUpper, 17) = "C:\USERS\CALRELIN" Then
                TempDirectory = "C:\Users\Zenlenix\Documents\Visual Studio 2010\Projects\Psychoacoustics\PSYCHO\Psycho\bin\Debug"
            Else
                ' The PUBLIC environment variable names the shared public profile folder, and
                ' PSYCHOACOUSTICS is appended to it; both computer-name branches use the same
                ' fallback.
                TempDirectory = Environment.GetEnvironmentVariable("PUBLIC") & "\PSYCHOACOUSTICS"
            End If
        Else
            If Strings.Left(IO.Directory.GetCurrentDirectory().ToUpper, 17) = "C:\USERS\CALRELIN" Then
                TempDirectory = "C:\Users\Calrelin\Documents\Visual Studio 2010\Projects\PSYCHOACOUSTICS_LORRATO\Psychoacoustics\PSYCHOACOUSTICS\Psycho\bin\Debug"
            Else
                TempDirectory = Environment.GetEnvironmentVariable("PUBLIC") & "\PSYCHOACOUSTICS"
            End If
        End If

        'determining the amount of decimal points used in windows regional settings. it shoud be dot not comma.
        DecimalPointShapeChange()

        'getting info about the OF version and 
        OlFunStartVar = New OlFun
        ' A single OlFun object is created here and reused below for CalcUZero and LevelCalc.
        OlFunStartVar.OperatingSystemDetection()

        OlFun.TurnOffSystemSounds()

        ' A False result (no usable device, or several devices on a newer Windows) skips
        ' everything up to the level limits and exits.
        If SoundCardFinding() Then

            ' Runs before the level limits are computed, because their offsets depend on
            ' SoundCardResolution.
            Sound_Card_Resolution_Check_Up()

            If MixerControl.mixerGetNumDevs > 0 Then MixerPresent = True

            'Pre Run Sections
            ' check if calib file is missing ... if OK use it
            Dim CalibString As String
            If File.Exists(TempDirectory + "\calib.txt") Then
                CalibString = File.ReadAllText(TempDirectory + "\calib.txt")
                ' CDbl follows the thread culture, which DecimalPointShapeChange has already set
                ' to en-US, so a dot is the decimal separator: 0.775 becomes 0.775. Text that is
                ' not a number throws an InvalidCastException here.
                MeasuredVoltage = CDbl(CalibString)
            End If


            ' check if voltage file is missing ... if OK use it
            Dim VoltageRaw As String
            If File.Exists(TempDirectory + "\voltage.txt") Then
                VoltageRaw = File.ReadAllText(TempDirectory + "\voltage.txt")
                Voltage = CDbl(VoltageRaw)
            End If

            ' check if headphones file is missing ... if OK use it
            Dim HeadPhonesRaw As String
            If File.Exists(TempDirectory + "\Headphones.txt") Then
                HeadPhonesRaw = File.ReadAllText(TempDirectory + "\Headphones.txt")
                HeadphonesEmits = CDbl(HeadPhonesRaw)
            End If

            ' The current directory is still the PRISAREN folder at this point, so Input_data is
            ' created inside it.
            InputFileCreation()

            ' MixerNumber 0 selects the first mixer device.
            If MixerControl.mixerGetNumDevs > 0 Then
                MixerNumber = 0
                MixerPresent = True

                Dim GetMixerReadyInitialyVariable As New GetMixerReady
                GetMixerReadyInitialyVariable.InitializeMixerSection()
                GetMixerReadyInitialyVariable.CheckGainsAndSaveThem()
                GetMixerReadyInitialyVariable.CheckMutesAndSaveThem()
            Else
                MsgBox("It seems that there is no sound card in this computer.  " & vbCrLf & _
                            "Application will be terminated")

                ' Application.Exit returns to its caller, so the lines after this If still
                ' execute.
                Application.Exit()
            End If

            If Not GetMixerReady.SetMixerForExperiment() Then
            End If

            OlFunStartVar.CalcUZero()
            ' Floored level. For example, a LevelCalc result of 103.6 gives 103; for 24-bit this
            ' yields MinLevelForSine 3, MinLevelForSine_TRUE −35 and MaxlevelForNoise 91, and for
            ' 16-bit the first two are 13 and 7.
            MaxlevelForSine = System.Math.Floor(OlFunStartVar.LevelCalc(MeasuredVoltage))
            If SoundCardResolution = 24 Then
                MinLevelForSine = MaxlevelForSine - 100
                MinLevelForSine_TRUE = MaxlevelForSine - 138
            Else
                MinLevelForSine = MaxlevelForSine - 90
                MinLevelForSine_TRUE = MaxlevelForSine - 96
            End If
            MaxlevelForNoise = MaxlevelForSine - 12
            ' Uses the floored maximum, before the next line replaces it.
            UZeroDigital = OneOverSqrtTwo * 10 ^ (-MaxlevelForSine / 20)
            ' Replaced by the rounded level, so after POCZ MaxlevelForSine can be one above the
            ' value the minimums and UZeroDigital came from: 103.6 rounds to 104.
            MaxlevelForSine = Round(OlFunStartVar.LevelCalc(MeasuredVoltage), 0)

        Else
            Application.Exit()
        End If


    End Sub
    ''' <summary>
    ''' Form Load handler. It reads command-line switches, seeds Rnd, chooses the help file, checks
    ''' the sound card again and shows the Trial form. Options are first reset to off, so only
    ''' arguments given on this run enable them.
    ''' </summary>
    Public Sub PRISAREN_MAIN_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ContralateralOptionsPrestent = False
        Trial.TENSPLNoiseCheckBox.Visible = False
        Trial.LowPassNoisePresentCheckBox.Visible = False
        SamplingRate = 48000

        ' Argument 1 enables contralateral options; ToUpper has no effect on a digit.
        For Each MyCommandArgument As String In My.Application.CommandLineArgs
            If MyCommandArgument.ToUpper = "1" Then ContralateralOptionsPrestent = True
        Next


        For Each MyCommandArgument As String In My.Application.CommandLineArgs
            If MyCommandArgument = "48000" Then SamplingRate = 48000
        Next

        ' Compared after ToUpper, so ten, Ten and TEN all show the checkbox.
        For Each MyCommandArgument As String In My.Application.CommandLineArgs
            If MyCommandArgument.ToUpper = "TEN" Then Trial.TENSPLNoiseCheckBox.Visible = True
        Next

        For Each MyCommandArgument As String In My.Application.CommandLineArgs
        Next

        For Each MyCommandArgument As String In My.Application.CommandLineArgs
            If MyCommandArgument.ToUpper = "ERB" Then ERBAsBandwidth = True
        Next

        ' Overrides any value POCZ set; the Resolution.txt lookup below and the About box use this
        ' startup folder.
        ApplicationRootDirectory = System.Windows.Forms.Application.StartupPath
        'this instructin repairs the the problem of the same numbers being generated in each computer

        Dim MyRandomInt, MyRandomDouble As Double
        ' Seed taken from the clock. For example, month 3, day 10, hour 14, minute 20 and second 8
        ' give 3×10×14×20/8 = 1050; at 500 ms the seed becomes 525000.
        MyRandomInt = (Now.Month * Now.Day * Now.Hour * Now.Minute) / (Now.Second)
        MyRandomDouble = MyRandomInt * Now.Millisecond
        ' Randomize reseeds VB's Rnd generator from this Double.
        Randomize(MyRandomDouble)

        'setup of the default language in PRISAREN
        Language = My.Computer.Info.InstalledUICulture.ThreeLetterWindowsLanguageName

        If Language = "PLK" Then helpfile = My.Application.Info.DirectoryPath + "\PRISAREN_PL.chm"

        ' Repeats the device check that POCZ does; a False result closes the form and exits.
        If SoundCardFinding() Then
            Sound_Card_Resolution_Check_Up()

            Dim TrialSetupVariable As New Trial
            ' Shows the default Trial instance, which is the one every Trial.x reference in this
            ' class changes; the New Trial object above is not the one displayed.
            Trial.Show()
            ' LowPassNoisePresent is False when the form is created, so this block runs only if it
            ' was set before Load.
            If LowPassNoisePresent Then
                Trial.LowPassNoisePresentCheckBox.Checked = True
                Trial.GroupBox2.Visible = True
                Trial.LBNCutOffFrequencyTextBox.Text = Convert.ToString(LBNCutOffFrequency)
                Trial.LBNTotalLevelTextBox.Text = Convert.ToString(LBNTotalLevel)
            End If

            Me.SelectNextControl(Me, True, True, True, True)

            ' Read from ApplicationRootDirectory, while Sound_Card_Resolution_Check_Up writes into
            ' TempDirectory; when a file exists here, its value replaces the one just probed.
            If File.Exists(ApplicationRootDirectory + "\Resolution.txt") Then
                SoundCardResolution = Convert.ToInt16((File.ReadAllText(ApplicationRootDirectory + "\Resolution.txt")))
            End If
            ' Initial title; PlotMessageInTheTopLine later rebuilds it with semicolons and the
            ' option suffixes.
            Me.Text = "PRISAREN    run via  " + SoundCardName + "     FS = " + Convert.ToString(SamplingRate)

            If MixerControl.mixerGetNumDevs > 0 Then
                MixerNumber = 0
                MixerPresent = True

                Dim GetMixerReadyInitialyVariable As New GetMixerReady

                ' Unlike in POCZ, mutes are not checked or saved here.
                GetMixerReadyInitialyVariable.InitializeMixerSection()
                GetMixerReadyInitialyVariable.CheckGainsAndSaveThem()

            Else
                MsgBox("It seems that there is no sound card in this computer.  " & vbCrLf & _
                            "Application will be terminated")

                Application.Exit()
            End If

            Me.Invalidate()

        Else
            Me.Close()
            Application.Exit()
        End If
    End Sub

    'creation of general routine to access dir content 
    'For Example      "get array of files from the directory
    Shared Function GetAccessControl(ByVal path As String) As System.Security.AccessControl.DirectorySecurity
        ' Returns the directory's access-control security object, not a list of its files;
        ' SetAccessControl below writes such an object back.
        Dim directorySecurity As System.Security.AccessControl.DirectorySecurity = System.IO.Directory.GetAccessControl(path)
        Return directorySecurity
    End Function

    Public Shared Sub SetAccessControl(ByVal path As String, ByVal directorySecurity As System.Security.AccessControl.DirectorySecurity)
        System.IO.Directory.SetAccessControl(path, directorySecurity)
    End Sub

    ''' <summary>
    ''' Opens the Trial form only while TrialSetupPresent is False, and resets both extra-noise
    ''' options to unchecked and hidden; the TEN and low-pass menu items can show them again.
    ''' </summary>
    Private Sub NewTrialToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewTrialToolStripMenuItem.Click
        If TrialSetupPresent = False Then
            SWPTCCDraw.Hide()
            ' Trial_Load finds the PRISAREN folder and Exp_type.txt from the folder PRISAREN started in.
            Directory.SetCurrentDirectory(Directory.GetParent(ApplicationRootDirectory).FullName)
            Dim newtrial As New Trial
            ' As in Load, this shows the default Trial instance rather than newtrial.
            Trial.Show()
            LowPassNoisePresent = False
            Trial.LowPassNoisePresentCheckBox.Visible = False
            Trial.LowPassNoisePresentCheckBox.Checked = False
            Trial.GroupBox2.Visible = False
            TENSPLNoisePresent = False
            Trial.TENSPLNoiseCheckBox.Visible = False
            Trial.TENSPLNoiseCheckBox.Checked = False
            Trial.TENSPLNoiseParametersGroupBox.Visible = False
        End If
    End Sub

    Private Sub NewTrialToolStripMenuItem_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewTrialToolStripMenuItem.MouseHover
        ' Help text appears only while a Trial setup is present; the MouseLeave handler clears it.
        If TrialSetupPresent Then Trial.HelpLabel.Text = "Close the existing Trial Setup Form" + vbCrLf + "to open a new one"

    End Sub

    Private Sub NewTrialToolStripMenuItem_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewTrialToolStripMenuItem.MouseLeave
        Trial.HelpLabel.Text = ""

    End Sub
    ''' <summary>
    ''' Fills the About box; it changes the current directory to ApplicationRootDirectory and leaves
    ''' it there.
    ''' </summary>
    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        AboutBox1.Visible = True
        AboutBox1.LabelVersion.Text = Application.ProductName + "   ver. " + Application.ProductVersion

        Directory.SetCurrentDirectory(ApplicationRootDirectory)
        ' #DATE.txt is looked up relative to the directory just set; its whole text goes into the
        ' company label, which stays blank when the file is missing.
        If File.Exists("#DATE.txt") Then
            Dim CompileDateString As String
            CompileDateString = My.Computer.FileSystem.ReadAllText("#DATE.txt")
            AboutBox1.LabelCompanyName.Text = CompileDateString
        Else
            AboutBox1.LabelCompanyName.Text = ""
        End If

        AboutBox1.LabelCopyright.Text = "Copyright by LORRATO and GARMENIX"

        AboutBox1.TextBoxDescription.Text = "This is version " + Application.ProductVersion + " of the PRISAREN program for measuring psychophysical tuning curves (PTCs). This copyright to this software is owned by Brisanix C.J. Pelsavia and Priratro P. Privolia."
    End Sub

    Private Sub ThresholdToolStripMenuItem_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ThresholdToolStripMenuItem.MouseHover
        Trial.HelpLabel.Text = "Press this button if you want to measure" + vbCrLf + "the absolute threshold." + vbCrLf + "However, make sure that Subject field is not empty."
    End Sub
    Private Sub ThresholdToolStripMenuItem_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ThresholdToolStripMenuItem.MouseLeave
        Trial.HelpLabel.Text = ""
    End Sub

    Private Sub SettingsToolStripMenuItem_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SettingsToolStripMenuItem.MouseHover
        Trial.HelpLabel.Text = "Press this button to enter headphones parameters" + vbCrLf + "and output voltage produced by your audio system."
    End Sub
    Private Sub SettingsToolStripMenuItem_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SettingsToolStripMenuItem.MouseLeave
        Trial.HelpLabel.Text = ""
    End Sub

    Private Sub HelpToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpToolStripMenuItem.Click
    End Sub

    ''' <summary>
    ''' Switches the current thread's culture and UI culture to en-US, so CDbl, Convert and
    ''' number-to-text conversions use a dot as the decimal separator; only the calling thread is
    ''' affected.
    ''' </summary>
    Sub DecimalPointShapeChange()
        'Checking if regional settings are: English USA - decimal point is not a comma
        Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
        Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("en-US")

        ' Application.CurrentCulture reads the thread culture just set, so these lines report
        ' en-US values, and they only reach the debug output.
        Dim LocalDecimalSeparator As String = Application.CurrentCulture.NumberFormat.CurrencyDecimalSeparator
        Debug.WriteLine(Application.CurrentCulture.EnglishName)
        Debug.WriteLine(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)


    End Sub

    Private Sub ReadOutFileToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReadOutFileToolStripMenuItem.Click

        Trial.Hide() 'closing of the Trial section window. 
        ReadDataFileActive = True 'this flag will set the special regime of program activation below 

        ' ReadDataFileActive is already True by the time ReadOutputFile runs.
        Dim ReadOutFileStartVariable As New OlFun
        ReadOutFileStartVariable.ReadOutputFile()

    End Sub

    ''' <summary>
    ''' Has no Handles clause; it disables, hides and closes SWPTCCDraw before DoubleRegression
    ''' runs.
    ''' </summary>
    Private Sub DoubleRegressionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SWPTCCDraw.Enabled = False
        SWPTCCDraw.Visible = False
        SWPTCCDraw.Close()
        Dim DoubleRegressionStartVariable1 As New OlFun
        DoubleRegressionStartVariable1.DoubleRegression()
    End Sub

    ''' <summary>
    ''' Probes bit depth by loading a 24-bit WAV into a DirectSound buffer. Success stores 24 and
    ''' any exception stores 16; in both cases the number is written to Resolution.txt in
    ''' TempDirectory.
    ''' </summary>
    Sub Sound_Card_Resolution_Check_Up()

        Dim SoundCardDevice As New Microsoft.DirectX.DirectSound.Device
        ' Priority level on this form's window handle; DirectSound needs a cooperative level
        ' before buffers are created.
        SoundCardDevice.SetCooperativeLevel(Me.Handle, Microsoft.DirectX.DirectSound.CooperativeLevel.Priority)
        Dim BufferDescription As New Microsoft.DirectX.DirectSound.BufferDescription
        BufferDescription.ControlPositionNotify = True
        BufferDescription.ControlVolume = True
        BufferDescription.CanGetCurrentPosition = True
        Dim SoundBuffer As Microsoft.DirectX.DirectSound.SecondaryBuffer

        Try 'if the 24 bit file below can be played then the sound card gives 24 bit resolution, otherwise at least 16 bit resolution is assumed
            ' Throws if sound_24bit.wav is missing or the device cannot take its format; both
            ' cases land in the Catch.
            SoundBuffer = New Microsoft.DirectX.DirectSound.SecondaryBuffer(TempDirectory + "\sound_24bit.wav", BufferDescription, SoundCardDevice)
            ' DirectSound volume is in hundredths of a decibel, with −10000 as silence, so −9999
            ' plays the test sound almost inaudibly.
            SoundBuffer.Volume = -9999
            If SoundBuffer IsNot Nothing Then
                SoundBuffer.Play(0, Microsoft.DirectX.DirectSound.BufferPlayFlags.Default)
            End If
            ' Two-element array with only index 0 set, so the file holds the number followed by an
            ' empty line.
            Dim Resolution(1) As String
            Resolution(0) = "24"
            SoundCardResolution = 24
            ' >> crating a resolution file called "resolution.txt" which is 24 bits formated
            System.IO.File.WriteAllLines(TempDirectory + "\Resolution.txt", Resolution)
            SoundBuffer.Dispose()
        Catch ex As Exception 'the 24 bit file cannot be played by PRISAREN 
            Dim Resolution(1) As String
            Resolution(0) = "16"
            SoundCardResolution = 16
            ' >> crating a resolution file called "resolution.txt" which is 16 bits formated
            System.IO.File.WriteAllLines(TempDirectory + "\Resolution.txt", Resolution)

        End Try
        SoundCardDevice.Dispose()
    End Sub
    ''' <summary>
    ''' Returns True, storing the device name and driver GUID, only when exactly one device besides
    ''' entry 0 exists, or when several exist on WINXP or WIN2000, where entry 1 is taken. Several
    ''' devices on the listed newer systems, only entry 0, or no entries give False. Several devices
    ''' with an OSName in neither list also give False, with no message.
    ''' </summary>
    Private Function SoundCardFinding() As Boolean
        Dim SoundCardCollection As New Microsoft.DirectX.DirectSound.DevicesCollection
        Dim SoundCardNameList As String = ""
        If SoundCardCollection.Count > 2 Then

            ' Entry 0 is skipped here and in every pick below.
            For SoundCardIndicator = 1 To SoundCardCollection.Count - 1
                SoundCardNameList = SoundCardNameList & SoundCardCollection(SoundCardIndicator).Description & vbCrLf
            Next SoundCardIndicator
            ' OSName is compared as an exact string; an empty or unlisted value falls through both
            ' branches.
            If OSName = "WIN7" Or OSName = "WIN-VISTA" Or OSName = "WIN8.1" Or OSName = "WINDOWS 8" Or OSName = "WINDOWS 10" Or OSName = "WINDOWS 11" Then
                MsgBox("There is more than one active sound adapter (or output line) in this system." + vbCrLf + "To use PRISAREN only one sound card output should be active in your computer." + vbCrLf + "Go to Control panel > Sounds > Playback  and turn off all unused devices." + vbCrLf + "This application will be closed now.")
                Return False
            ElseIf OSName = "WINXP" Or OSName = "WIN2000" Then
                MsgBox("There are " + (SoundCardCollection.Count - 1).ToString + " sound cards in the system" + vbCrLf + "The " + SoundCardCollection(1).Description + " will be used")
                SoundCardName = SoundCardCollection(1).Description
                SoundCardSecretCode = SoundCardCollection(1).DriverGuid.ToString
                Return True
            End If
        ElseIf SoundCardCollection.Count = 1 Then
            MsgBox("The mixer of your sound card has not been detected," + vbCrLf + "or, in case of an internal sound card, headphones" + vbCrLf + "are not plugged in. Connect headphones and try again. ")
            Return False
        ElseIf SoundCardCollection.Count = 2 Then
            SoundCardName = SoundCardCollection(1).Description
            SoundCardSecretCode = SoundCardCollection(1).DriverGuid.ToString
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Restores two saved volume levels from VOL_SLIDERS.TXT in TempDirectory and unmutes the
    ''' speaker line. Returns True only when the file exists and a mixer device is present;
    ''' otherwise MixerPresent is set False and False is returned, with a message only in the
    ''' no-mixer case.
    ''' </summary>
    Public Function RestoreVolumeSettings_LimitedForWin7() As Boolean
        'it isnot done to set up the volume settigns in Win 7 as this is done by enactment of Mixer

        Dim VolInfoStoringDirAndFile As String = TempDirectory + "\VOL_SLIDERS.TXT"
        Dim VolSlidersStoredList() As String


        If File.Exists(VolInfoStoringDirAndFile) Then


            ' The file needs at least two integer lines: the first is the speaker volume, the
            ' second the wave-out volume, for example 40000 and 30000. Fewer lines throw
            ' IndexOutOfRangeException, and non-numbers throw FormatException.
            VolSlidersStoredList = System.IO.File.ReadAllLines(VolInfoStoringDirAndFile)
            If MixerControl.mixerGetNumDevs > 0 Then
                MixerPresent = True
                ' Uses MixerNumber, so it must already be set; POCZ and Load set it to 0.
                MixerControl.SetOutVolume(MixerNumber, MixerControl.MIXERLINE_COMPONENTTYPE_DST_SPEAKERS, Convert.ToInt32(VolSlidersStoredList(0)))
                MixerControl.SetOutVolume(MixerNumber, MixerControl.MIXERLINE_COMPONENTTYPE_SRC_WAVEOUT, Convert.ToInt32(VolSlidersStoredList(1)))
                MixerControl.SetOutLineUnMute(MixerNumber, MixerControl.MIXERLINE_COMPONENTTYPE_DST_SPEAKERS)
                MixerPresent = True
                Return True
            Else
                MsgBox("It seems that there is no sound card in this computer.  " & vbCrLf & _
                            "Application will be terminated")
                MixerPresent = False
                Return False
            End If

        Else
            MixerPresent = False
            Return False
        End If

    End Function

    ''' <summary>
    ''' Toggles the TEN checkbox; hiding it also unchecks it and hides its parameters. The low-pass
    ''' option is hidden in both cases, so at most one of the two noise options is visible.
    ''' </summary>
    Private Sub TENToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TENToolStripMenuItem.Click

        If Trial.TENSPLNoiseCheckBox.Visible Then
            Trial.TENSPLNoiseCheckBox.Visible = False
            Trial.TENSPLNoiseCheckBox.Checked = False
            Trial.TENSPLNoiseParametersGroupBox.Visible = False
        Else
            Trial.TENSPLNoiseCheckBox.Visible = True
        End If
        Trial.LowPassNoisePresentCheckBox.Visible = False
        Trial.GroupBox2.Visible = False

    End Sub

    ''' <summary>
    ''' Mirror of the TEN handler: it toggles the low-pass checkbox, always leaving it unchecked,
    ''' and hides the TEN checkbox and its parameters.
    ''' </summary>
    Private Sub LowPassNoiseToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LowPassNoiseToolStripMenuItem.Click

        If Trial.LowPassNoisePresentCheckBox.Visible Then
            Trial.LowPassNoisePresentCheckBox.Visible = False
            Trial.LowPassNoisePresentCheckBox.Checked = False
            Trial.GroupBox2.Visible = False
        Else
            Trial.LowPassNoisePresentCheckBox.Visible = True

            Trial.LowPassNoisePresentCheckBox.Checked = False
        End If

        Trial.TENSPLNoiseCheckBox.Visible = False
        Trial.TENSPLNoiseParametersGroupBox.Visible = False

    End Sub

    ''' <summary>
    ''' Sets 22050 Hz and clears the TEN, contralateral and real-time plot options. Because both
    ''' flags are now False, the title written here matches what PlotMessageInTheTopLine would
    ''' produce.
    ''' </summary>
    Private Sub NonToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NonToolStripMenuItem.Click

        SamplingRate = 22050
        Trial.TENSPLNoiseCheckBox.Visible = False
        ContralateralOptionsPrestent = False
        Trial.WicherCheckBox.Visible = False
        PlotInRealTime = False ' for lower sr (below 44.1 kHz) real time plot should not be done
        Me.Text = "PRISAREN    run via  " + SoundCardName + ";" + "   FS = " + Convert.ToString(SamplingRate) + " Hz;"
        Me.Refresh()
        Trial.Refresh()


    End Sub

    ''' <summary>
    ''' Only turns real-time plotting on; any sampling-rate item turns it off again.
    ''' </summary>
    Private Sub RTPToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RTPToolStripMenuItem.Click
        PlotInRealTime = True
        PlotMessageInTheTopLine()
        Me.Refresh()
        Trial.Refresh()

    End Sub

    ''' <summary>
    ''' Toggles the contralateral options together with the visibility and enabled state of
    ''' WicherCheckBox; the checkbox is left unchecked either way.
    ''' </summary>
    Private Sub AWToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AWToolStripMenuItem.Click

        If ContralateralOptionsPrestent Then
            ContralateralOptionsPrestent = False
            Trial.WicherCheckBox.Visible = False

            Trial.WicherCheckBox.Enabled = False
            Trial.WicherCheckBox.Checked = False
        Else
            ContralateralOptionsPrestent = True
            Trial.WicherCheckBox.Visible = True

            Trial.WicherCheckBox.Enabled = True
            Trial.WicherCheckBox.Checked = False
        End If

        PlotMessageInTheTopLine()

        Me.Refresh()
        Trial.Refresh()

    End Sub

    ''' <summary>
    ''' 44100 Hz, with the same clearing of options as the other rate items.
    ''' </summary>
    Private Sub ToolStripMenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem3.Click
        SamplingRate = 44100
        Trial.TENSPLNoiseCheckBox.Visible = False
        ContralateralOptionsPrestent = False
        Trial.WicherCheckBox.Visible = False
        PlotInRealTime = False ' for lower sr (below 44.1 kHz) real time plot should not be done
        PlotMessageInTheTopLine()
        Me.Refresh()
        Trial.Refresh()
    End Sub

    ''' <summary>
    ''' 48000 Hz, with the same clearing of options as the other rate items.
    ''' </summary>
    Private Sub FS48000ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FS48000ToolStripMenuItem.Click
        SamplingRate = 48000
        Trial.TENSPLNoiseCheckBox.Visible = False
        ContralateralOptionsPrestent = False
        Trial.WicherCheckBox.Visible = False
        PlotInRealTime = False ' for lower sr (below 44.1 kHz) real time plot should not be done
        PlotMessageInTheTopLine()
        Me.Refresh()
        Trial.Refresh()
    End Sub

    ''' <summary>
    ''' 96000 Hz; the same clearing applies, so real-time plotting is off even at this rate.
    ''' </summary>
    Private Sub FS96000HzToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FS96000HzToolStripMenuItem.Click
        SamplingRate = 96000
        Trial.TENSPLNoiseCheckBox.Visible = False
        ContralateralOptionsPrestent = False
        Trial.WicherCheckBox.Visible = False
        PlotInRealTime = False ' for lower sr (below 44.1 kHz) real time plot should not be done
        PlotMessageInTheTopLine()
        Me.Refresh()
        Trial.Refresh()
    End Sub
    ''' <summary>
    ''' Builds the title from SoundCardName, SamplingRate and the two flags. For example, card X at
    ''' 48000 Hz with both flags on gives "PRISAREN    run via  X;   FS = 48000 Hz;  Contralateral
    ''' Stimulation;   Real Time Plot;".
    ''' </summary>
    Private Sub PlotMessageInTheTopLine()
        Me.Text = "PRISAREN    run via  " + SoundCardName + ";" + "   FS = " + Convert.ToString(SamplingRate) + " Hz;"
        If ContralateralOptionsPrestent Then Me.Text = Me.Text + "  Contralateral Stimulation;"
        If PlotInRealTime Then Me.Text = Me.Text + "   Real Time Plot;"
    End Sub

    Private Sub NonToolStripMenuItem_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NonToolStripMenuItem.MouseHover
        ExtraMessageOnSampligRateChange()
    End Sub

    Private Sub ToolStripMenuItem3_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem3.MouseHover
        ExtraMessageOnSampligRateChange()
    End Sub

    Private Sub FS48000ToolStripMenuItem_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FS48000ToolStripMenuItem.MouseHover
        ExtraMessageOnSampligRateChange()
    End Sub

    Private Sub FS96000HzToolStripMenuItem_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FS96000HzToolStripMenuItem.MouseHover
        ExtraMessageOnSampligRateChange()
    End Sub

    ''' <summary>
    ''' Shared hover text for all four rate items; their MouseLeave handlers clear it.
    ''' </summary>
    Private Sub ExtraMessageOnSampligRateChange()
        Trial.HelpLabel.Text = "   Changes in the Samplig Rate cancels:" + CR +
            "                - Contralteral Stimulation " + CR +
            "- Real Time Plot" + CR +
            "       - TEN SPL masking"
    End Sub

    Private Sub NonToolStripMenuItem_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NonToolStripMenuItem.MouseLeave
        Trial.HelpLabel.Text = ""

    End Sub

    Private Sub ToolStripMenuItem3_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem3.MouseLeave
        Trial.HelpLabel.Text = ""

    End Sub

    Private Sub FS48000ToolStripMenuItem_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FS48000ToolStripMenuItem.MouseLeave
        Trial.HelpLabel.Text = ""
    End Sub

    Private Sub FS96000HzToolStripMenuItem_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FS96000HzToolStripMenuItem.MouseLeave
        Trial.HelpLabel.Text = ""
    End Sub


    ''' <summary>
    ''' Writes four example experiment input files and four AddSigsPar files under Input_data,
    ''' relative to ApplicationRootDirectory, creating folders as needed. Each block starts from
    ''' ApplicationRootDirectory, and the method leaves the current directory there.
    ''' </summary>
    Public Sub InputFileCreation()
        Directory.SetCurrentDirectory(ApplicationRootDirectory)

        ' ADDED IN VERSION 1P40Beta -> DEFINITION OF EXAMPLE OF LOW PASS NOISE PARAMETERES
        If Not Directory.Exists("Input_data") Then
            Directory.CreateDirectory("Input_data")
        End If
        Directory.SetCurrentDirectory("Input_data")

        If Not Directory.Exists("PRISAREN_LPN") Then
            Directory.CreateDirectory("PRISAREN_LPN")
        End If
        Directory.SetCurrentDirectory("PRISAREN_LPN")

        If Not Directory.Exists("ExampleLPN") Then
            Directory.CreateDirectory("ExampleLPN")
        End If
        Directory.SetCurrentDirectory("ExampleLPN")


        ' 32 slots (0 to 31), of which 0 to 22 are filled; File.WriteAllLines writes each unset
        ' slot as an empty line, so the file ends with nine blank lines.
        Dim FirsAndLPNText(31) As String
        FirsAndLPNText(0) = "Input data to PRISAREN software with LPN"
        ' Array entries 1–4, 6–13, 15–17 and 22 are identical in all four example files; only the
        ' title, the name, entry 14 and the noise section in entries 18–21 differ.
        FirsAndLPNText(1) = "95"
        FirsAndLPNText(2) = "1"
        FirsAndLPNText(3) = "48000"
        FirsAndLPNText(4) = "1"
        FirsAndLPNText(5) = "ExampleLPN"

        FirsAndLPNText(6) = "L"
        FirsAndLPNText(7) = "500"
        FirsAndLPNText(8) = "0.3"
        FirsAndLPNText(9) = "0.2"
        FirsAndLPNText(10) = "67"
        FirsAndLPNText(11) = "250"
        FirsAndLPNText(12) = "750"
        FirsAndLPNText(13) = "40"
        FirsAndLPNText(14) = "100"
        FirsAndLPNText(15) = "Upward"
        FirsAndLPNText(16) = "4"
        FirsAndLPNText(17) = "50"
        FirsAndLPNText(18) = "LOW Pass Noise Parameters Section"
        FirsAndLPNText(19) = "True"
        FirsAndLPNText(20) = "203"
        FirsAndLPNText(21) = "41"
        FirsAndLPNText(22) = "End of Input file"

        ' WriteAllLines fails on a read-only file, so the attribute is cleared first and set again
        ' after writing; each start-up overwrites the example.
        If File.Exists("ExampleLPN.in") Then File.SetAttributes("ExampleLPN.in", FileAttributes.Normal)
        System.IO.File.WriteAllLines("ExampleLPN.in", FirsAndLPNText)
        File.SetAttributes("ExampleLPN.in", FileAttributes.ReadOnly)


        Directory.SetCurrentDirectory(ApplicationRootDirectory)
        ' END OF ADDITION IN VERSION 1P40Beta

        Directory.SetCurrentDirectory(ApplicationRootDirectory)

        If Not Directory.Exists("Input_data") Then
            Directory.CreateDirectory("Input_data")
        End If
        Directory.SetCurrentDirectory("Input_data")

        If Not Directory.Exists("PRISAREN_TEN") Then
            Directory.CreateDirectory("PRISAREN_TEN")
        End If
        Directory.SetCurrentDirectory("PRISAREN_TEN")

        If Not Directory.Exists("ExampleTEN") Then
            Directory.CreateDirectory("ExampleTEN")
        End If
        Directory.SetCurrentDirectory("ExampleTEN")

        ' Same layout as ExampleLPN.in, with the TEN section in entries 18–21.
        Dim FirstAndTENText(31) As String

        FirstAndTENText(0) = "Input data to PRISAREN software with TEN noise"
        FirstAndTENText(1) = "95"
        FirstAndTENText(2) = "1"
        FirstAndTENText(3) = "48000"
        FirstAndTENText(4) = "1"
        FirstAndTENText(5) = "ExampleTEN"

        FirstAndTENText(6) = "L"
        FirstAndTENText(7) = "500"
        FirstAndTENText(8) = "0.3"
        FirstAndTENText(9) = "0.2"
        FirstAndTENText(10) = "67"
        FirstAndTENText(11) = "250"
        FirstAndTENText(12) = "750"
        FirstAndTENText(13) = "40"
        FirstAndTENText(14) = "100"
        FirstAndTENText(15) = "Upward"
        FirstAndTENText(16) = "4"
        FirstAndTENText(17) = "50"
        FirstAndTENText(18) = "TEN (SPL) Noise Parameters Section"
        FirstAndTENText(19) = "True"
        FirstAndTENText(20) = "33"
        FirstAndTENText(21) = "41"
        FirstAndTENText(22) = "End of Input file"

        If File.Exists("ExampleTEN.in") Then File.SetAttributes("ExampleTEN.in", FileAttributes.Normal)
        System.IO.File.WriteAllLines("ExampleTEN.in", FirstAndTENText)
        File.SetAttributes("ExampleTEN.in", FileAttributes.ReadOnly)

        Directory.SetCurrentDirectory(ApplicationRootDirectory)


        Directory.SetCurrentDirectory(ApplicationRootDirectory)

        If Not Directory.Exists("Input_data") Then
            Directory.CreateDirectory("Input_data")
        End If
        Directory.SetCurrentDirectory("Input_data")

        If Not Directory.Exists("PRISAREN_ERB") Then
            Directory.CreateDirectory("PRISAREN_ERB")
        End If
        Directory.SetCurrentDirectory("PRISAREN_ERB")

        If Not Directory.Exists("ExampleERB") Then
            Directory.CreateDirectory("ExampleERB")
        End If
        Directory.SetCurrentDirectory("ExampleERB")

        Dim FirstAndERBText(31) As String

        FirstAndERBText(0) = "Input data to PRISAREN software with ERB bandwidth"
        FirstAndERBText(1) = "95"
        FirstAndERBText(2) = "1"
        FirstAndERBText(3) = "48000"
        FirstAndERBText(4) = "1"
        FirstAndERBText(5) = "ExampleERB"

        FirstAndERBText(6) = "L"
        FirstAndERBText(7) = "500"
        FirstAndERBText(8) = "0.3"
        FirstAndERBText(9) = "0.2"
        FirstAndERBText(10) = "67"
        FirstAndERBText(11) = "250"
        FirstAndERBText(12) = "750"
        FirstAndERBText(13) = "40"
        ' The text ERB sits where the other three example files hold the number 100.
        FirstAndERBText(14) = "ERB"
        FirstAndERBText(15) = "Upward"
        FirstAndERBText(16) = "4"
        FirstAndERBText(17) = "50"
        FirstAndERBText(18) = "Noise Section: No additional noise"
        FirstAndERBText(19) = "False"
        FirstAndERBText(20) = "0"
        FirstAndERBText(21) = "0"
        FirstAndERBText(22) = "End of Input file"

        If File.Exists("ExampleERB.in") Then File.SetAttributes("ExampleERB.in", FileAttributes.Normal)
        System.IO.File.WriteAllLines("ExampleERB.in", FirstAndERBText)
        File.SetAttributes("ExampleERB.in", FileAttributes.ReadOnly)


        Directory.SetCurrentDirectory(ApplicationRootDirectory)


        Directory.SetCurrentDirectory(ApplicationRootDirectory)

        If Not Directory.Exists("Input_data") Then
            Directory.CreateDirectory("Input_data")
        End If
        Directory.SetCurrentDirectory("Input_data")

        If Not Directory.Exists("PRISAREN") Then
            Directory.CreateDirectory("PRISAREN")
        End If
        Directory.SetCurrentDirectory("PRISAREN")

        If Not Directory.Exists("Example") Then
            Directory.CreateDirectory("Example")
        End If
        Directory.SetCurrentDirectory("Example")

        Dim FirstAndAllText(31) As String

        FirstAndAllText(0) = "Input data to PRISAREN software"
        FirstAndAllText(1) = "95"
        FirstAndAllText(2) = "1"
        FirstAndAllText(3) = "48000"
        FirstAndAllText(4) = "1"
        FirstAndAllText(5) = "Example"

        FirstAndAllText(6) = "L"
        FirstAndAllText(7) = "500"
        FirstAndAllText(8) = "0.3"
        FirstAndAllText(9) = "0.2"
        FirstAndAllText(10) = "67"
        FirstAndAllText(11) = "250"
        FirstAndAllText(12) = "750"
        FirstAndAllText(13) = "40"
        FirstAndAllText(14) = "100"
        FirstAndAllText(15) = "Upward"
        FirstAndAllText(16) = "4"
        FirstAndAllText(17) = "50"
        FirstAndAllText(18) = "Noise Section: No additional noise"
        FirstAndAllText(19) = "False"
        FirstAndAllText(20) = "0"
        FirstAndAllText(21) = "0"
        FirstAndAllText(22) = "End of Input file"

        If File.Exists("Example.in") Then File.SetAttributes("Example.in", FileAttributes.Normal)
        System.IO.File.WriteAllLines("Example.in", FirstAndAllText)
        File.SetAttributes("Example.in", FileAttributes.ReadOnly)


        Directory.SetCurrentDirectory(ApplicationRootDirectory)

        Directory.SetCurrentDirectory(ApplicationRootDirectory)
        If Not Directory.Exists("Input_data") Then
            Directory.CreateDirectory("Input_data")
        End If
        Directory.SetCurrentDirectory("Input_data")

        If Not Directory.Exists("AddSigsPar") Then
            Directory.CreateDirectory("AddSigsPar")
        End If
        Directory.SetCurrentDirectory("AddSigsPar")

        ' These arrays are sized exactly, so no blank lines follow, and the files are written
        ' without any attribute handling.
        Dim AdditionalText(4) As String
        AdditionalText(0) = "Input data to PRISAREN software: The Data concerned with EXTRA signal in the opposite ear"
        AdditionalText(1) = "Band of Noise"
        AdditionalText(2) = "555"
        AdditionalText(3) = "5555"
        AdditionalText(4) = "55"
        System.IO.File.WriteAllLines("Band of Noise.in", AdditionalText)

        Dim AdditionalText1(5) As String
        AdditionalText1(0) = "Input data to PRISAREN software: The Data concerned with EXTRA signal in the opposite ear"
        AdditionalText1(1) = "AM Tone"
        AdditionalText1(2) = "555"
        AdditionalText1(3) = "55"
        AdditionalText1(4) = "5"
        AdditionalText1(5) = "0.1"

        System.IO.File.WriteAllLines("AM Tone.in", AdditionalText1)

        Dim AdditionalText2(4) As String
        AdditionalText2(0) = "Input data to PRISAREN software: The Data concerned with EXTRA signal in the opposite ear"
        AdditionalText2(1) = "Pink Noise (band)"
        AdditionalText2(2) = "222"
        AdditionalText2(3) = "4444"
        AdditionalText2(4) = "55"
        System.IO.File.WriteAllLines("Pink Noise.in", AdditionalText2)

        Dim AdditionalText3(6) As String
        AdditionalText3(0) = "Input data to PRISAREN software: The Data concerned with EXTRA signal in the opposite ear"
        AdditionalText3(1) = "AM Band of Noise"
        AdditionalText3(2) = "200"
        AdditionalText3(3) = "400"
        AdditionalText3(4) = "44"
        AdditionalText3(5) = "7"
        AdditionalText3(6) = "0.5"
        System.IO.File.WriteAllLines("AM Band of Noise.in", AdditionalText3)

        Directory.SetCurrentDirectory(ApplicationRootDirectory)

    End Sub
End Class
