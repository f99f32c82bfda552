Partial Public Class Trial
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Start: after InputDataValidation the swept noise (in Noise) and the tone (in Signals) are
    ''' made only when their files are not there yet, then the low-pass noise, the TEN and the
    ''' additional signal when they are chosen. The response box opens with the noise and tone files
    ''' while this form hides.
    ''' </summary>
    Public Sub sprawdzenie()
        Dim Noise As NoiseGeneration
        Dim ResponseDialogBox As ResponseBox
        Dim Direction, Band As String
        Dim MakeSineWave As SignalGeneration

        If InputDataValidation() Then
            If PRISAREN_MAIN.CentreFDirection = True Then
                Direction = "FOR"
            Else
                Direction = "REV"
            End If
            ' The names are those that NoiseGeneration.SaveNoiseFile_BekedyNoise and SignalGeneration
            ' give their files, with the folders they write into.
            If PRISAREN_MAIN.ERBAsBandwidth = True Then
                Band = "ONE_ERB_SR="
            Else
                Band = Convert.ToString(PRISAREN_MAIN.Bandwidth) & "_Hz_SR="
            End If
            PRISAREN_MAIN.NoiseFileName = PRISAREN_MAIN.ApplicationRootDirectory & "\Noise\SwNoise_" & Convert.ToString(PRISAREN_MAIN.LFrequency) & "_Hz_" & Convert.ToString(PRISAREN_MAIN.HFrequency) & "_Hz_Band=" & Band & Convert.ToString(PRISAREN_MAIN.SamplingRate) & "_Hz_Dur=" & Convert.ToString(PRISAREN_MAIN.NoiseDuration) & "s_" & Direction & "_Ear=" & PRISAREN_MAIN.Ear & "_" & Convert.ToString(PRISAREN_MAIN.SoundCardResolution) & "B.wav"
            If Not System.IO.File.Exists(PRISAREN_MAIN.NoiseFileName) Then
                ' NoiseGeneration copies the validated values when it is created.
                Noise = New NoiseGeneration()
                Noise.MakeBekesyNoise(PRISAREN_MAIN.SamplingRate, PRISAREN_MAIN.LFrequency, PRISAREN_MAIN.HFrequency, PRISAREN_MAIN.NoiseDuration, PRISAREN_MAIN.Bandwidth, PRISAREN_MAIN.CentreFDirection)
            End If

            PRISAREN_MAIN.SignalFileName = PRISAREN_MAIN.ApplicationRootDirectory & "\Signals\SineWave_" & Convert.ToString(PRISAREN_MAIN.SignalFrequency) & "_Hz_Dur=" & Convert.ToString(PRISAREN_MAIN.SignalDuration) & "_s_ISI=" & Convert.ToString(PRISAREN_MAIN.isi) & "_s_SR=" & Convert.ToString(PRISAREN_MAIN.SamplingRate) & "_Hz__Ear=" & PRISAREN_MAIN.Ear & "_" & Convert.ToString(PRISAREN_MAIN.SoundCardResolution) & "B.wav"
            If Not System.IO.File.Exists(PRISAREN_MAIN.SignalFileName) Then
                MakeSineWave = New SignalGeneration()
                MakeSineWave.MakeSignal()
            End If

            If PRISAREN_MAIN.LowPassNoisePresent = True Then
                DoesTheLowPassNoiseExist()
            End If
            If PRISAREN_MAIN.TENSPLNoisePresent = True Then
                DoesTheTENSPLNoiseExist()
            End If
            If PRISAREN_MAIN.AdditionalSignalsPresent = True Then
                AddSigs.AdditionalSignalGeneration()
            End If
            System.IO.Directory.SetCurrentDirectory(PRISAREN_MAIN.ApplicationRootDirectory)

            DisableMainMenu()
            ' The space bar stores reversals only while MainMeasuremet is set.
            PRISAREN_MAIN.MainMeasuremet = True
            ResponseDialogBox = New ResponseBox()
            ResponseDialogBox.NF = PRISAREN_MAIN.NoiseFileName
            ResponseDialogBox.SF = PRISAREN_MAIN.SignalFileName
            ResponseDialogBox.Show()
            Me.Hide()
        End If
    End Sub

    ''' <summary>
    ''' Sets LowPassNoiseFileName, the name that ResponseBox opens in LPNoise, and makes that noise,
    ''' from LowesFrqLowPassNoise to LBNCutOffFrequency, when the file is not there yet.
    ''' </summary>
    Public Sub DoesTheLowPassNoiseExist()
        Dim Noise As NoiseGeneration
        PRISAREN_MAIN.LowPassNoiseFileName = "LowPassNoise_from_" & Convert.ToString(PRISAREN_MAIN.LowesFrqLowPassNoise) & "_Hz_to_CutOff=" & Convert.ToString(PRISAREN_MAIN.LBNCutOffFrequency) & "_Hz_SR=" & Convert.ToString(PRISAREN_MAIN.SamplingRate) & "_Hz_Dur=" & Convert.ToString(PRISAREN_MAIN.NoiseDuration) & "s_Ear=" & PRISAREN_MAIN.Ear & "_" & Convert.ToString(PRISAREN_MAIN.SoundCardResolution) & "B.wav"
        If Not System.IO.File.Exists(PRISAREN_MAIN.ApplicationRootDirectory & "\LPNoise\" & PRISAREN_MAIN.LowPassNoiseFileName) Then
            Noise = New NoiseGeneration()
            ' BekNoise_LowPass centres the band halfway between the two frequencies, so the band
            ' reaches from one to the other when it is as wide as their difference.
            Noise.LowPassNoiseGeneration(PRISAREN_MAIN.SamplingRate, PRISAREN_MAIN.LowesFrqLowPassNoise, PRISAREN_MAIN.LBNCutOffFrequency, PRISAREN_MAIN.NoiseDuration, PRISAREN_MAIN.LBNCutOffFrequency - PRISAREN_MAIN.LowesFrqLowPassNoise, PRISAREN_MAIN.CentreFDirection)
        End If
    End Sub

    ''' <summary>
    ''' Sets TENSPLNoiseFileName, the name that ResponseBox opens in TENSPLNoise, and makes the TEN
    ''' when the file is not there yet.
    ''' </summary>
    Public Sub DoesTheTENSPLNoiseExist()
        Dim Noise As NoiseGeneration
        PRISAREN_MAIN.TENSPLNoiseFileName = "TENSPLNoise_Dur=" & Convert.ToString(PRISAREN_MAIN.NoiseDuration) & "s_Ear=" & PRISAREN_MAIN.Ear & "_" & Convert.ToString(PRISAREN_MAIN.SoundCardResolution) & "B.wav"
        If Not System.IO.File.Exists(PRISAREN_MAIN.ApplicationRootDirectory & "\TENSPLNoise\" & PRISAREN_MAIN.TENSPLNoiseFileName) Then
            Noise = New NoiseGeneration()
            Noise.TENSPLNoiseGeneration(PRISAREN_MAIN.SamplingRate, PRISAREN_MAIN.LFrequency, PRISAREN_MAIN.HFrequency, PRISAREN_MAIN.NoiseDuration, PRISAREN_MAIN.Bandwidth, PRISAREN_MAIN.CentreFDirection)
        End If
    End Sub

    ''' <summary>
    ''' Preview: after InputDataValidation the preview mode goes on and the Preview window shows in
    ''' place of this form.
    ''' </summary>
    Private Sub PrevieWButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrevieWButton.Click
        If InputDataValidation() Then
            PRISAREN_MAIN.PreviewMode = True
            DisableMainMenu()
            Preview.Show()
            Me.Hide()
        End If
    End Sub

    ' The menu entries that Preview's BACK (and the end of a run) enable again.
    Private Sub DisableMainMenu()
        PRISAREN_MAIN.SettingsToolStripMenuItem.Enabled = False
        PRISAREN_MAIN.ThresholdToolStripMenuItem.Enabled = False
        PRISAREN_MAIN.NewTrialToolStripMenuItem.Enabled = False
        PRISAREN_MAIN.ReadOutFileToolStripMenuItem.Enabled = False
        PRISAREN_MAIN.OptionsToolStripMenu.Enabled = False
    End Sub

End Class
