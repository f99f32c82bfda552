''' <summary>
''' Previews a trial at one of three noise centre frequencies before a real run. Each label handler
''' builds file names from the shared settings on PRISAREN_MAIN, generates only the noise or
''' sine-wave files not already on disk, then hands both absolute paths to a new ResponseBox and
''' hides this form. Noise goes under PrevNoise and signals under Signals, both below
''' ApplicationRootDirectory, so a file name works as a cache key for the settings in it. Each
''' handler moves the process working directory and leaves it at the root before showing the
''' response box.
''' </summary>
Public Class Preview
    ''' <summary>
    ''' Preview noise length in seconds. It appears in both the noise file name and the halas call,
    ''' so a new value produces a separate cached file instead of reusing one made with another
    ''' length.
    ''' </summary>
    Public PrevievDuration As Double = 60

    Public Sub Preview_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Marks on the main form that a preview window exists. Nothing in this class clears the
        ' flag, including the back button.
        PRISAREN_MAIN.PreveiewPresent = True
    End Sub


    ''' <summary>
    ''' Previews with noise centred on LFrequency, which is passed as both frequency arguments to
    ''' halas and written twice in the name. The sine wave still uses SignalFrequency, so only the
    ''' noise differs between the three labels.
    ''' </summary>
    Public Sub PreviewLabel1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PreviewLabel1.Click
        Dim Noise As New NoiseGeneration()
        Dim ResponseDialogBox As ResponseBox
        Dim Direction As String
        Dim MakeSineWave As SignalGeneration
        ' Direction only tags the file name. halas receives CentreFDirection itself, and the tag
        ' keeps forward and reverse noise from sharing one cached file.
        If PRISAREN_MAIN.CentreFDirection = True Then
            Direction = "FOR"
        Else
            Direction = "REV"
        End If

        ' Every setting passed to halas is part of the name, so changing any one of them misses
        ' the cache. For example, LFrequency 1000, Bandwidth 200 without ERB, SR 44100, duration
        ' 60, forward, Ear R and resolution 16 give
        ' SwNoise_1000_Hz_1000_Hz_Band=200_Hz_SR=44100_Hz_Dur=60s_FOR_Ear=R_16B.wav. With
        ' ERBAsBandwidth set, the name shows ONE_ERB but Bandwidth is still passed.
        PRISAREN_MAIN.NoiseFileNamePreview = "SwNoise_" & Convert.ToString(PRISAREN_MAIN.LFrequency) & "_Hz_" & Convert.ToString(PRISAREN_MAIN.LFrequency) & "_Hz_Band=" & If(PRISAREN_MAIN.ERBAsBandwidth, "ONE_ERB", Convert.ToString(PRISAREN_MAIN.Bandwidth) & "_Hz") & "_SR=" & Convert.ToString(PRISAREN_MAIN.SamplingRate) & "_Hz_Dur=" & Convert.ToString(PrevievDuration) & "s_" & Direction & "_Ear=" & PRISAREN_MAIN.Ear & "_" & Convert.ToString(PRISAREN_MAIN.SoundCardResolution) & "B.wav"
        If Not (System.IO.Directory.Exists(PRISAREN_MAIN.ApplicationRootDirectory & "\PrevNoise")) Then
            System.IO.Directory.CreateDirectory(PRISAREN_MAIN.ApplicationRootDirectory & "\PrevNoise")
        End If

        System.IO.Directory.SetCurrentDirectory(PRISAREN_MAIN.ApplicationRootDirectory & "\PrevNoise")
        ' The name is made absolute here, so ResponseBox gets a path that still resolves after the
        ' working directory is reset to the root.
        PRISAREN_MAIN.NoiseFileNamePreview = (System.IO.Directory.GetCurrentDirectory() & "\" & PRISAREN_MAIN.NoiseFileNamePreview)

        ' Generation is skipped when a file with the same settings already exists from an earlier
        ' preview.
        If Not System.IO.File.Exists(PRISAREN_MAIN.NoiseFileNamePreview) Then
            Noise.halas(PRISAREN_MAIN.SamplingRate, PRISAREN_MAIN.LFrequency, PRISAREN_MAIN.LFrequency, PrevievDuration, PRISAREN_MAIN.Bandwidth, PRISAREN_MAIN.CentreFDirection)
        End If


        'signal generation
        PRISAREN_MAIN.SignalFileNamePreview = "SineWave_" & Convert.ToString(PRISAREN_MAIN.SignalFrequency) & "_Hz_Dur=" & Convert.ToString(PRISAREN_MAIN.SignalDuration) & "_s_ISI=" & Convert.ToString(PRISAREN_MAIN.isi) & "_s_SR=" & Convert.ToString(PRISAREN_MAIN.SamplingRate) & "_Hz__Ear=" & PRISAREN_MAIN.Ear & "_" & Convert.ToString(PRISAREN_MAIN.SoundCardResolution) & "B.wav"
        ' The Exists and CreateDirectory calls below use the relative name Signals, so they depend
        ' on this reset to the root first.
        System.IO.Directory.SetCurrentDirectory(PRISAREN_MAIN.ApplicationRootDirectory)
        If (Not System.IO.Directory.Exists("Signals")) Then
            System.IO.Directory.CreateDirectory("Signals")
        End If
        ' MakeSignal takes no path, and the working directory is Signals while it runs.
        System.IO.Directory.SetCurrentDirectory(PRISAREN_MAIN.ApplicationRootDirectory & "\Signals")
        PRISAREN_MAIN.SignalFileNamePreview = (System.IO.Directory.GetCurrentDirectory() & "\" & PRISAREN_MAIN.SignalFileNamePreview)

        If Not System.IO.File.Exists(PRISAREN_MAIN.SignalFileNamePreview) Then
            MakeSineWave = New SignalGeneration()
            MakeSineWave.MakeSignal()
            ' Repaints the form after MakeSignal returns.
            Me.Refresh()
        End If
        ' Extra noises and signals are checked only when enabled in PRISAREN_MAIN.
        If PRISAREN_MAIN.LowPassNoisePresent = True Then
            Trial.DoesTheLowPassNoiseExist()
        End If
        If PRISAREN_MAIN.TENSPLNoisePresent = True Then
            Trial.DoesTheTENSPLNoiseExist()
        End If
        If PRISAREN_MAIN.AdditionalSignalsPresent = True Then
            AddSigs.AdditionalSignalGeneration()
        End If
        ' Returns to the root directory so the process is not left in Signals after generation.
        System.IO.Directory.SetCurrentDirectory(PRISAREN_MAIN.ApplicationRootDirectory)
        ' NF and SF receive the absolute paths built above. The preview files themselves are
        ' neither read nor checked here.
        ResponseDialogBox = New ResponseBox()
        ResponseDialogBox.NF = PRISAREN_MAIN.NoiseFileNamePreview
        ResponseDialogBox.SF = PRISAREN_MAIN.SignalFileNamePreview
        ResponseDialogBox.Show()
        ' Hiding instead of closing keeps this instance and its PrevievDuration value for the next
        ' preview.
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Follows the same steps as PreviewLabel1, but the noise is centred on SignalFrequency, the
    ''' same frequency as the tone.
    ''' </summary>
    Private Sub PreviewLabel2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PreviewLabel2.Click
        Dim Noise As New NoiseGeneration()
        Dim ResponseDialogBox As ResponseBox
        Dim Direction As String
        Dim MakeSineWave As SignalGeneration
        If PRISAREN_MAIN.CentreFDirection = True Then
            Direction = "FOR"
        Else
            Direction = "REV"
        End If
        ' This differs from the other two names only in the frequency used. Noise files for
        ' different labels therefore coexist in PrevNoise, unless two of the frequencies are
        ' equal, in which case they share one file.
        PRISAREN_MAIN.NoiseFileNamePreview = "SwNoise_" & Convert.ToString(PRISAREN_MAIN.SignalFrequency) & "_Hz_" & Convert.ToString(PRISAREN_MAIN.SignalFrequency) & "_Hz_Band=" & If(PRISAREN_MAIN.ERBAsBandwidth, "ONE_ERB", Convert.ToString(PRISAREN_MAIN.Bandwidth) & "_Hz") & "_SR=" & Convert.ToString(PRISAREN_MAIN.SamplingRate) & "_Hz_Dur=" & Convert.ToString(PrevievDuration) & "s_" & Direction & "_Ear=" & PRISAREN_MAIN.Ear & "_" & Convert.ToString(PRISAREN_MAIN.SoundCardResolution) & "B.wav"

        If Not (System.IO.Directory.Exists(PRISAREN_MAIN.ApplicationRootDirectory & "\PrevNoise")) Then
            System.IO.Directory.CreateDirectory(PRISAREN_MAIN.ApplicationRootDirectory & "\PrevNoise")
        End If

        System.IO.Directory.SetCurrentDirectory(PRISAREN_MAIN.ApplicationRootDirectory & "\PrevNoise")
        PRISAREN_MAIN.NoiseFileNamePreview = (System.IO.Directory.GetCurrentDirectory() & "\" & PRISAREN_MAIN.NoiseFileNamePreview)

        If Not System.IO.File.Exists(PRISAREN_MAIN.NoiseFileNamePreview) Then
            Noise.halas(PRISAREN_MAIN.SamplingRate, PRISAREN_MAIN.SignalFrequency, PRISAREN_MAIN.SignalFrequency, PrevievDuration, PRISAREN_MAIN.Bandwidth, PRISAREN_MAIN.CentreFDirection)
        End If


        'signal generation
        PRISAREN_MAIN.SignalFileNamePreview = "SineWave_" & Convert.ToString(PRISAREN_MAIN.SignalFrequency) & "_Hz_Dur=" & Convert.ToString(PRISAREN_MAIN.SignalDuration) & "_s_ISI=" & Convert.ToString(PRISAREN_MAIN.isi) & "_s_SR=" & Convert.ToString(PRISAREN_MAIN.SamplingRate) & "_Hz__Ear=" & PRISAREN_MAIN.Ear & "_" & Convert.ToString(PRISAREN_MAIN.SoundCardResolution) & "B.wav"
        System.IO.Directory.SetCurrentDirectory(PRISAREN_MAIN.ApplicationRootDirectory)
        If (Not System.IO.Directory.Exists("Signals")) Then
            System.IO.Directory.CreateDirectory("Signals")
        End If
        System.IO.Directory.SetCurrentDirectory(PRISAREN_MAIN.ApplicationRootDirectory & "\Signals")
        PRISAREN_MAIN.SignalFileNamePreview = (System.IO.Directory.GetCurrentDirectory() & "\" & PRISAREN_MAIN.SignalFileNamePreview)

        If Not System.IO.File.Exists(PRISAREN_MAIN.SignalFileNamePreview) Then
            MakeSineWave = New SignalGeneration()
            MakeSineWave.MakeSignal()
            Me.Refresh()
        End If
        If PRISAREN_MAIN.LowPassNoisePresent = True Then
            Trial.DoesTheLowPassNoiseExist()
        End If
        If PRISAREN_MAIN.TENSPLNoisePresent = True Then
            Trial.DoesTheTENSPLNoiseExist()
        End If
        If PRISAREN_MAIN.AdditionalSignalsPresent = True Then
            AddSigs.AdditionalSignalGeneration()
        End If
        System.IO.Directory.SetCurrentDirectory(PRISAREN_MAIN.ApplicationRootDirectory)
        ResponseDialogBox = New ResponseBox()
        ResponseDialogBox.NF = PRISAREN_MAIN.NoiseFileNamePreview
        ResponseDialogBox.SF = PRISAREN_MAIN.SignalFileNamePreview
        ResponseDialogBox.Show()
        Me.Hide()
    End Sub
    ''' <summary>
    ''' Follows the same steps as PreviewLabel1, but the noise is centred on HFrequency.
    ''' </summary>
    Private Sub PreviewLabel3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PreviewLabel3.Click
        Dim Noise As New NoiseGeneration()
        Dim ResponseDialogBox As ResponseBox
        Dim Direction As String
        Dim MakeSineWave As SignalGeneration
        If PRISAREN_MAIN.CentreFDirection = True Then
            Direction = "FOR"
        Else
            Direction = "REV"
        End If

        ' HFrequency appears twice here, matching the two HFrequency arguments given to halas
        ' below.
        PRISAREN_MAIN.NoiseFileNamePreview = "SwNoise_" & Convert.ToString(PRISAREN_MAIN.HFrequency) & "_Hz_" & Convert.ToString(PRISAREN_MAIN.HFrequency) & "_Hz_Band=" & If(PRISAREN_MAIN.ERBAsBandwidth, "ONE_ERB", Convert.ToString(PRISAREN_MAIN.Bandwidth) & "_Hz") & "_SR=" & Convert.ToString(PRISAREN_MAIN.SamplingRate) & "_Hz_Dur=" & Convert.ToString(PrevievDuration) & "s_" & Direction & "_Ear=" & PRISAREN_MAIN.Ear & "_" & Convert.ToString(PRISAREN_MAIN.SoundCardResolution) & "B.wav"

        If Not (System.IO.Directory.Exists(PRISAREN_MAIN.ApplicationRootDirectory & "\PrevNoise")) Then
            System.IO.Directory.CreateDirectory(PRISAREN_MAIN.ApplicationRootDirectory & "\PrevNoise")
        End If

        System.IO.Directory.SetCurrentDirectory(PRISAREN_MAIN.ApplicationRootDirectory & "\PrevNoise")
        PRISAREN_MAIN.NoiseFileNamePreview = (System.IO.Directory.GetCurrentDirectory() & "\" & PRISAREN_MAIN.NoiseFileNamePreview)

        If Not System.IO.File.Exists(PRISAREN_MAIN.NoiseFileNamePreview) Then
            Noise.halas(PRISAREN_MAIN.SamplingRate, PRISAREN_MAIN.HFrequency, PRISAREN_MAIN.HFrequency, PrevievDuration, PRISAREN_MAIN.Bandwidth, PRISAREN_MAIN.CentreFDirection)
        End If

        'signal generation
        PRISAREN_MAIN.SignalFileNamePreview = "SineWave_" & Convert.ToString(PRISAREN_MAIN.SignalFrequency) & "_Hz_Dur=" & Convert.ToString(PRISAREN_MAIN.SignalDuration) & "_s_ISI=" & Convert.ToString(PRISAREN_MAIN.isi) & "_s_SR=" & Convert.ToString(PRISAREN_MAIN.SamplingRate) & "_Hz__Ear=" & PRISAREN_MAIN.Ear & "_" & Convert.ToString(PRISAREN_MAIN.SoundCardResolution) & "B.wav"
        System.IO.Directory.SetCurrentDirectory(PRISAREN_MAIN.ApplicationRootDirectory)
        If (Not System.IO.Directory.Exists("Signals")) Then
            System.IO.Directory.CreateDirectory("Signals")
        End If
        System.IO.Directory.SetCurrentDirectory(PRISAREN_MAIN.ApplicationRootDirectory & "\Signals")
        PRISAREN_MAIN.SignalFileNamePreview = (System.IO.Directory.GetCurrentDirectory() & "\" & PRISAREN_MAIN.SignalFileNamePreview)
        If Not System.IO.File.Exists(PRISAREN_MAIN.SignalFileNamePreview) Then
            MakeSineWave = New SignalGeneration()
            MakeSineWave.MakeSignal()
            Me.Refresh()
        End If
        If PRISAREN_MAIN.LowPassNoisePresent = True Then
            Trial.DoesTheLowPassNoiseExist()
        End If
        If PRISAREN_MAIN.TENSPLNoisePresent = True Then
            Trial.DoesTheTENSPLNoiseExist()
        End If
        If PRISAREN_MAIN.AdditionalSignalsPresent = True Then
            AddSigs.AdditionalSignalGeneration()
        End If
        System.IO.Directory.SetCurrentDirectory(PRISAREN_MAIN.ApplicationRootDirectory)
        ResponseDialogBox = New ResponseBox()
        ResponseDialogBox.NF = PRISAREN_MAIN.NoiseFileNamePreview
        ResponseDialogBox.SF = PRISAREN_MAIN.SignalFileNamePreview
        ResponseDialogBox.Show()
        Me.Hide()
    End Sub


    ''' <summary>
    ''' Leaves preview mode: it clears PreviewMode, enables five menu items on the main form and
    ''' shows Trial. Generated preview files are left on disk for reuse.
    ''' </summary>
    Private Sub PreviewBackButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PreviewBackButton.Click
        PRISAREN_MAIN.PreviewMode = False
        PRISAREN_MAIN.SettingsToolStripMenuItem.Enabled = True
        PRISAREN_MAIN.ThresholdToolStripMenuItem.Enabled = True
        PRISAREN_MAIN.NewTrialToolStripMenuItem.Enabled = True
        PRISAREN_MAIN.ReadOutFileToolStripMenuItem.Enabled = True
        PRISAREN_MAIN.OptionsToolStripMenu.Enabled = True
        Trial.Show()
        Me.Hide()
    End Sub
End Class
