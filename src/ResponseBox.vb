' Runs one sweep measurement. StartButton_Click loads the tone and noise wave files into
' DirectSound buffers and plays the tone five times on its own. It then plays the looping tone
' against noise that sweeps in frequency, stepping the noise attenuation down or up about every 10
' ms of playback. The space-bar handlers flip the shared VolumeDirection and, at each reversal,
' append a frame index and a volume to PRISAREN_MAIN.OutDataFFFF and OutDataLLLL, with Counter
' holding the last used index. StopButton_Click runs re-entrantly from the DoEvents calls inside
' StartButton_Click, and StopPressed tells the sweep loop to end. Each branch that ends
' StartButton_Click after the buffers exist calls ClearSignalBuffers.
Imports Microsoft.DirectX
Imports Microsoft.DirectX.DirectSound
Imports System.IO
Imports System.Drawing.Drawing2D

''' <summary>
''' Response window for one sweep run. It plays the tone and the sweeping noise through
''' DirectSound, moves the noise level with the space bar, and stores each reversal in
''' PRISAREN_MAIN.OutDataFFFF and OutDataLLLL.
''' </summary>
Public Class ResponseBox

    ''' <summary>
    ''' File paths passed to the SecondaryBuffer constructors for the noise (NF) and the tone (SF);
    ''' both must be set before StartButton_Click runs.
    ''' </summary>
    Public NF, SF As String
    ''' <summary>
    ''' NewX and OldX are play-cursor byte offsets in NoiseBuffer. The sweep loop changes the noise
    ''' level only once NewX has moved far enough past OldX, and Y receives the write cursor.
    ''' </summary>
    Public NewX, OldX, Y As Integer
    Public SoundDevice As Microsoft.DirectX.DirectSound.Device
    Public NoiseBuffer As Microsoft.DirectX.DirectSound.SecondaryBuffer
    Public LPNoiseBuffer As Microsoft.DirectX.DirectSound.SecondaryBuffer
    Public TENSPLNoiseBuffer As Microsoft.DirectX.DirectSound.SecondaryBuffer
    Public SignalBuffer As Microsoft.DirectX.DirectSound.SecondaryBuffer
    Public AddSigsBuffer As Microsoft.DirectX.DirectSound.SecondaryBuffer
    Public xx As BufferCaps
    ''' <summary>
    ''' Only the strings "Down" and "Up" are compared. The key handlers set it and the sweep loop
    ''' reads it at each step, so the noise falls until the first space-bar press.
    ''' </summary>
    Public VolumeDirection As String = "Down"
    Public ClickNumber As Integer = 0
    Public VolumeDirectionNumber As Integer
    Public VolumeStep As Integer = 10
    ''' <summary>
    ''' Second cursor read taken after the level step, used only for the real-time plot point.
    ''' </summary>
    Public PlotPosition As Integer
    ''' <summary>
    ''' Last index written in the OutData arrays. Entries sit at 1..Counter, slot 0 is never written
    ''' here, and this class never resets it. A run needs at least 10 entries to be saved.
    ''' </summary>
    Public Counter As Integer = 0
    ''' <summary>
    ''' Latch that allows one full-volume entry per climb; 1 blocks further entries until
    ''' CanCantHear_KeyUp sets it back to 0.
    ''' </summary>
    Public CounterMAX As Integer = 0
    ''' <summary>
    ''' Set by StopButton_Click; StartButton_Click checks it after its DoEvents calls to skip or
    ''' leave the sweep.
    ''' </summary>
    Public StopPressed As Boolean = False
    Public RealPlot As New PRISARENDrawInRealTime

    Private Sub ResponseBox_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' With the real-time plot in use the form is pinned at (50, 50), apparently to keep it
        ' beside the plot window; otherwise it is centred.
        If PRISAREN_MAIN.PlotInRealTime = True And PRISAREN_MAIN.PreviewMode = False Then
            StartPosition = System.Windows.Forms.FormStartPosition.Manual
            Location = New System.Drawing.Point(50, 50)
        Else
            Me.StartPosition = FormStartPosition.CenterScreen
            Dim ScreenPos As System.Drawing.Point
            ' Centring example: on a 1920-wide screen a 400-wide form gets X = 960 - 200 = 760.
            ScreenPos.X = (My.Computer.Screen.Bounds.Width / 2) - (Me.Size.Width / 2)
            ScreenPos.Y = (My.Computer.Screen.Bounds.Height / 2) - (Me.Size.Height / 2)
            Me.Location = ScreenPos
        End If

        ' The final-plot button stays hidden until the sweep starts and is enabled only when a run
        ' ends with enough entries.
        RealPlot.GoToFinalPlotButton.Visible = False
        RealPlot.GoToFinalPlotButton.Enabled = False

    End Sub

    ''' <summary>
    ''' Drives a whole run: mixer setup, buffer creation and levels, five tone presentations, the
    ''' sweep loop, then cleanup and either saving or returning to Trial. It blocks in DoEvents
    ''' loops, so the key handlers and StopButton_Click run inside it.
    ''' </summary>
    Public Sub StartButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartButton.Click

        '****************************************************************
        'increase or decrease the volume (intensity)
        '****************************************************************

        Dim MainMeaStartPosition, PauseBeetwenTwoMeasurements, VolumeLevelForSNoise, VolumeLevelForNoise2, VolumeLevelForNoise10, VolumeLevelForNoise100, BytesPerFrame As Integer
        Dim First_A_L_Value, VolumeLevelForSNoise_Reversal, VolumeLevelForNoise_Reversal, VolumeLevelForNoise2_Reversal, VolumeLevelForNoise10_Reversal, VolumeLevelForNoise100_Reversal As Integer
        Dim First_A_L_Voltage_Value, Second_A_L_Voltage_Value As Integer
        Dim VolumeAddSigs As Integer
        Dim WasThereFirstMainMeaGeneratorVolumeChange As Boolean
        Dim MainMeasuremet As Boolean
        Dim BITQUANT As Integer
        Dim OL1 As New OlFun
        ' Two samples of SoundCardResolution bits each: a resolution of 16 gives 4 bytes per
        ' frame.
        BytesPerFrame = 2 * PRISAREN_MAIN.SoundCardResolution / 8
        ' Sweep length in frames, used as the denominator of the sweep fraction below:
        ' SamplingRate * NoiseDuration plus NoiseGeneration.npts.
        Dim PositionOfLongestSignal As Integer = PRISAREN_MAIN.SamplingRate * PRISAREN_MAIN.NoiseDuration + NoiseGeneration.npts
        ' Start frequency in octaves, and the span in octaves; for example, 500 Hz to 4000 Hz
        ' gives a span of 3.
        Dim LOGLMAX As Double = OL1.Log2(PRISAREN_MAIN.LFrequency)    'frequency at the beginning
        Dim LOGHMIN As Double = OL1.Log2(PRISAREN_MAIN.HFrequency / PRISAREN_MAIN.LFrequency)   'increase or decrease of frequency
        Dim LgFr As Double
        Dim LgFr_Status As Double
        Dim LOGHMINMIDDLE As Double

        '****************************************************************
        'INITIALIZE MIXER
        '****************************************************************

        Dim SetupMixer As New GetMixerReady
        Dim WinXPwasInitializedForTrainingSessions As Boolean
        Dim WinXPWasInitializedForExperimentPart As Boolean
        Dim First_dB_Amplitude_Value, Second_dB_Amplitude_Value, Corretion As Double

        ' If OSName matches neither list, MainMeasuremet stays False and control goes to the final
        ' Else, which returns to Trial.
        If PRISAREN_MAIN.OSName = "WINXP" Or PRISAREN_MAIN.OSName = "WIN2000" Then
            WinXPWasInitializedForExperimentPart = False
            If (PRISAREN_MAIN.OSName = "WINXP" Or PRISAREN_MAIN.OSName = "WIN2000") And SetupMixer.SetMixerForExperiment() Then
                MainMeasuremet = True
                WinXPwasInitializedForTrainingSessions = True
            Else
                MainMeasuremet = False
                WinXPwasInitializedForTrainingSessions = False
            End If
        End If
        If PRISAREN_MAIN.OSName = "WIN7" Or PRISAREN_MAIN.OSName = "WIN-VISTA" Or PRISAREN_MAIN.OSName = "WIN8.1" Or PRISAREN_MAIN.OSName = "WINDOWS 8" Or PRISAREN_MAIN.OSName = "WINDOWS 10" Or PRISAREN_MAIN.OSName = "WINDOWS 11" Then
            WinXPWasInitializedForExperimentPart = False
            If (PRISAREN_MAIN.OSName = "WIN7" Or PRISAREN_MAIN.OSName = "WIN-VISTA" Or PRISAREN_MAIN.OSName = "WIN8.1" Or PRISAREN_MAIN.OSName = "WINDOWS 8" Or PRISAREN_MAIN.OSName = "WINDOWS 10" Or PRISAREN_MAIN.OSName = "WINDOWS 11") And Win7Mixer.SetWin7MixerForExperiment() Then
                MainMeasuremet = True
                WinXPwasInitializedForTrainingSessions = True
            Else
                MainMeasuremet = False
                WinXPwasInitializedForTrainingSessions = False
            End If
            ' The limited setup runs on the newer systems whether or not SetWin7MixerForExperiment
            ' succeeded.
            SetupMixer.SetMixerForExperiment_LimitedForWIN7()
        End If

        If MainMeasuremet Then

            ' Trial.sclX and sclY are the physical desktop size from GetDeviceCaps divided by the
            ' size WinForms reports, rounded to two places; for example, 2880 / 1920 = 1.5. The DC
            ' is released before the Using block disposes gr.
            Using gr As Graphics = Graphics.FromHwnd(IntPtr.Zero)
                Trial.hdc = gr.GetHdc()
                Trial.TrueScreenSize.Width = Trial.GetDeviceCaps(Trial.hdc, Trial.DESKTOPHORZRES)
                Trial.TrueScreenSize.Height = Trial.GetDeviceCaps(Trial.hdc, Trial.DESKTOPVERTRES)
                Trial.sclX = CSng(Math.Round(Trial.TrueScreenSize.Width / System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width, 2))
                Trial.sclY = CSng(Math.Round(Trial.TrueScreenSize.Height / System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height, 2))
                gr.ReleaseHdc(Trial.hdc)
            End Using

            Refresh()

            ' Same value as BytesPerFrame; byte cursor positions are divided by it to give frame
            ' indices.
            BITQUANT = 2 * PRISAREN_MAIN.SoundCardResolution / 8
            ' Focus must be on CanCantHear, or the space-bar KeyDown and KeyUp handlers never
            ' fire.
            CanCantHear.Select()
            CanCantHear.Focus()
            StartButton.Visible = False
            StartButton.Enabled = False
            StopButton.Visible = True
            StopButton.Enabled = True
            Refresh()
            SoundDevice = New Microsoft.DirectX.DirectSound.Device
            ' Priority level needs a window handle; the form's own handle is used.
            SoundDevice.SetCooperativeLevel(Me.Handle, CooperativeLevel.Priority)

            Dim BufferDescS As New Microsoft.DirectX.DirectSound.BufferDescription
            ' Volume control and cursor reads are both used later, and these flags must be set
            ' before the buffer is built from the description.
            BufferDescS.ControlPositionNotify = True
            BufferDescS.ControlVolume = True
            BufferDescS.CanGetCurrentPosition = True

            Dim BufferDescN As New Microsoft.DirectX.DirectSound.BufferDescription
            BufferDescN.ControlPositionNotify = True
            BufferDescN.ControlVolume = True
            BufferDescN.CanGetCurrentPosition = True

            NoiseBuffer = New Microsoft.DirectX.DirectSound.SecondaryBuffer(NF, BufferDescN, SoundDevice)
            BufferDescN.Dispose()
            SignalBuffer = New Microsoft.DirectX.DirectSound.SecondaryBuffer(SF, BufferDescS, SoundDevice)
            BufferDescS.Dispose()

            If PRISAREN_MAIN.LowPassNoisePresent Then

                Dim BufferDescLPN As New Microsoft.DirectX.DirectSound.BufferDescription
                BufferDescLPN.ControlPositionNotify = True
                BufferDescLPN.ControlVolume = True
                BufferDescLPN.CanGetCurrentPosition = True
                ' Changes the process-wide current directory so the bare file name resolves inside
                ' LPNoise. It is not set back, so later relative paths resolve from the last
                ' directory set in this method.
                Directory.SetCurrentDirectory(PRISAREN_MAIN.ApplicationRootDirectory & "\LPNoise")
                LPNoiseBuffer = New Microsoft.DirectX.DirectSound.SecondaryBuffer(PRISAREN_MAIN.LowPassNoiseFileName, BufferDescLPN, SoundDevice)
                LPNoiseBuffer.SetCurrentPosition(0)

            End If

            If PRISAREN_MAIN.TENSPLNoisePresent Then
                Dim BufferDescTNOISE As New Microsoft.DirectX.DirectSound.BufferDescription
                BufferDescTNOISE.ControlPositionNotify = True
                BufferDescTNOISE.ControlVolume = True
                BufferDescTNOISE.CanGetCurrentPosition = True
                Directory.SetCurrentDirectory(PRISAREN_MAIN.ApplicationRootDirectory & "\TENSPLNoise")
                TENSPLNoiseBuffer = New Microsoft.DirectX.DirectSound.SecondaryBuffer(PRISAREN_MAIN.TENSPLNoiseFileName, BufferDescTNOISE, SoundDevice)
                TENSPLNoiseBuffer.SetCurrentPosition(0)
            End If

            If PRISAREN_MAIN.AdditionalSignalsPresent Then

                '_AdditionalSignal.wav

                Dim BufferDescAddSigs As New Microsoft.DirectX.DirectSound.BufferDescription
                BufferDescAddSigs.ControlPositionNotify = True
                BufferDescAddSigs.ControlVolume = True
                BufferDescAddSigs.CanGetCurrentPosition = True
                ' The additional-signal path is relative, so the current directory is moved back
                ' to the root first.
                Directory.SetCurrentDirectory(PRISAREN_MAIN.ApplicationRootDirectory)
                AddSigsBuffer = New Microsoft.DirectX.DirectSound.SecondaryBuffer("AdditionalSignals\_AdditionalSignal.wav", BufferDescAddSigs, SoundDevice)
                AddSigsBuffer.SetCurrentPosition(0)

            End If


            NoiseBuffer.SetCurrentPosition(0)
            SignalBuffer.SetCurrentPosition(0)

            ' DirectSound volume is in hundredths of a dB with 0 as full output and -10000 as
            ' silence. Every buffer stays silent until its level is set or ramped.
            SignalBuffer.Volume = -10000

            If PRISAREN_MAIN.LowPassNoisePresent Then
                LPNoiseBuffer.Volume = -10000
            End If

            If PRISAREN_MAIN.TENSPLNoisePresent Then
                TENSPLNoiseBuffer.Volume = -10000
            End If

            If PRISAREN_MAIN.AdditionalSignalsPresent Then
                AddSigsBuffer.Volume = -10000
            End If


            If PRISAREN_MAIN.AdditionalSignalsPresent Then

                Dim VolumeAdjustedDBLevel As Double
                ' Correction for the file's RMS against 0.707, the RMS of a sine of amplitude 1;
                ' an RMS of 0.3535 gives about -6 dB.
                VolumeAdjustedDBLevel = 20 * Math.Log10(AddSigs.RMS_OfAddedSignal / 0.707)

                ' Each case computes the level of MeasuredVoltage over UZero in dB, minus the
                ' wanted level, plus the file correction, times -100. For example, (100 - 70 - 6)
                ' * -100 = -2400. "None", or any unmatched text, leaves VolumeAddSigs at 0, so the
                ' check below ends the run.
                Select Case PRISAREN_MAIN.SelectiononOfAdditionalSignals

                    Case "None"
                    Case "Band of Noise"
                        VolumeAddSigs = (20 * Math.Log10(PRISAREN_MAIN.MeasuredVoltage / PRISAREN_MAIN.UZero) - AddSigs.LevelOfBandOfNoise + VolumeAdjustedDBLevel) * (-100)
                    Case "AM Band of Noise"
                        VolumeAddSigs = (20 * Math.Log10(PRISAREN_MAIN.MeasuredVoltage / PRISAREN_MAIN.UZero) - AddSigs.LevelOfBandOfNoise + VolumeAdjustedDBLevel) * (-100)
                    Case "Pink Noise (band)"
                        VolumeAddSigs = (20 * Math.Log10(PRISAREN_MAIN.MeasuredVoltage / PRISAREN_MAIN.UZero) - AddSigs.LevelOfPinkNoise + VolumeAdjustedDBLevel) * (-100)

                        ' Console output only; it changes no state.
                        Console.WriteLine("PRISAREN_MAIN.MeasuredVoltage = " & PRISAREN_MAIN.MeasuredVoltage)
                        Console.WriteLine("PRISAREN_MAIN.UZero = " & PRISAREN_MAIN.UZero)
                        Console.WriteLine("20 * Math.Log10(PRISAREN_MAIN.MeasuredVoltage / PRISAREN_MAIN.UZero) = " & 20 * Math.Log10(PRISAREN_MAIN.MeasuredVoltage / PRISAREN_MAIN.UZero))
                        Console.WriteLine("AddSigs.LevelOfPinkNoise = " & AddSigs.LevelOfPinkNoise)
                        Console.WriteLine("poprawka = " & VolumeAdjustedDBLevel)
                        Console.WriteLine("VolumeAddSigs = " & VolumeAddSigs)

                    Case "Tone"
                        VolumeAddSigs = (20 * Math.Log10(PRISAREN_MAIN.MeasuredVoltage / PRISAREN_MAIN.UZero) - AddSigs.LevelOfAddedTone + VolumeAdjustedDBLevel) * (-100)
                    Case "AM Tone"
                        VolumeAddSigs = (20 * Math.Log10(PRISAREN_MAIN.MeasuredVoltage / PRISAREN_MAIN.UZero) - AddSigs.LevelOfAddedTone + VolumeAdjustedDBLevel) * (-100)
                    Case "FM Tone"
                        VolumeAddSigs = (20 * Math.Log10(PRISAREN_MAIN.MeasuredVoltage / PRISAREN_MAIN.UZero) - AddSigs.LevelOfAddedTone + VolumeAdjustedDBLevel) * (-100)
                End Select

                ' A value of 0 or more means the wanted level is at or above full output, and
                ' DirectSound volume cannot go above 0. Nothing has played yet: the run ends here,
                ' as after too few reversals, and the next run is a normal measurement.
                If VolumeAddSigs >= 0 Then
                    MsgBox("The level of the added signal is too high")
                    Me.Hide()
                    Trial.Show()
                    ClearSignalBuffers()
                    PRISAREN_MAIN.PreviewMode = False
                    PRISAREN_MAIN.SettingsToolStripMenuItem.Enabled = True
                    PRISAREN_MAIN.ThresholdToolStripMenuItem.Enabled = True
                    PRISAREN_MAIN.NewTrialToolStripMenuItem.Enabled = True
                    PRISAREN_MAIN.ReadOutFileToolStripMenuItem.Enabled = True
                    Exit Sub
                End If

            End If

            Dim VolumeForSignal As Integer
            NoiseBuffer.Volume = -10000
            ' Same formula for the tone without a file correction: (100 - 40) * -100 = -6000.
            VolumeForSignal = (20 * Math.Log10(PRISAREN_MAIN.MeasuredVoltage / PRISAREN_MAIN.UZero) - PRISAREN_MAIN.SignalLevel) * (-100)
            ' The starting noise level has a 12 dB offset: (100 - 60 - 12) * -100 = -2800.
            ' LgFr_Status and the plot level undo it with the same 12, so all three must change
            ' together.
            VolumeLevelForSNoise = (20 * Math.Log10(PRISAREN_MAIN.MeasuredVoltage / PRISAREN_MAIN.UZero) - PRISAREN_MAIN.InitialNoiseLevel - 12) * (-100)
            If PRISAREN_MAIN.LowPassNoisePresent Then
                ' The low-pass noise uses the same 12 dB offset.
                VolumeLevelForNoise2 = (20 * Math.Log10(PRISAREN_MAIN.MeasuredVoltage / PRISAREN_MAIN.UZero) - (PRISAREN_MAIN.LBNTotalLevel) - 12) * (-100)
            End If
            If PRISAREN_MAIN.TENSPLNoisePresent Then
                ' Two 14 dB terms, 28 dB in total: (100 - 50 - 28) * -100 = -2200.
                VolumeLevelForNoise10 = (20 * Math.Log10(PRISAREN_MAIN.MeasuredVoltage / PRISAREN_MAIN.UZero) - PRISAREN_MAIN.TENSPLLevel - 14 - 14) * (-100)
            End If

            SignalBuffer.Volume = VolumeForSignal

            ' The tone is played once per pass and waited on with DoEvents, five times, so the
            ' window and the Stop button stay responsive between presentations.
            For i = 1 To 5
                If Not SignalBuffer Is Nothing Then
                    SignalBuffer.Play(0, BufferPlayFlags.Default)
                End If
                Do While SignalBuffer.Status.Playing = True
                    System.Windows.Forms.Application.DoEvents()
                Loop
            Next i

            If PRISAREN_MAIN.PlotInRealTime = True And PRISAREN_MAIN.PreviewMode = False Then

                PRISAREN_MAIN.ReadDataFileActive = False

                RealPlot.GoToFinalPlotButton.Visible = True

                RealPlot.Show()
                RealPlot.RealTimePlot()

            End If

            CanCantHear.Enabled = True
            CanCantHear.Select()
            CanCantHear.Focus()

            CanCantHear.PerformClick()
            CanCantHear.Text = "Press and hold down the space bar when you can hear the tone" & vbNewLine & "Release the space bar when you stop hearing the tone"
            DecreasingLabel.Visible = True

            ' Skipped when Stop was pressed during the five presentations; control then falls
            ' through to the cleanup below.
            If StopPressed = False Then

                If Not SignalBuffer Is Nothing Then
                    ' Only the tone loops. The noise plays once, so the end of NoiseBuffer is what
                    ' ends the sweep loop.
                    SignalBuffer.Play(0, BufferPlayFlags.Looping)
                End If

                If Not NoiseBuffer Is Nothing Then
                    NoiseBuffer.Play(0, BufferPlayFlags.Default)
                End If

                If PRISAREN_MAIN.LowPassNoisePresent Then
                    If Not LPNoiseBuffer Is Nothing Then
                        LPNoiseBuffer.Play(0, BufferPlayFlags.Default)
                    End If
                End If

                If PRISAREN_MAIN.TENSPLNoisePresent Then
                    If Not TENSPLNoiseBuffer Is Nothing Then
                        TENSPLNoiseBuffer.Play(0, BufferPlayFlags.Default)
                    End If
                End If

                If PRISAREN_MAIN.AdditionalSignalsPresent Then
                    If Not AddSigsBuffer Is Nothing Then
                        AddSigsBuffer.Play(0, BufferPlayFlags.Default)
                    End If
                End If

                ' A tight ramp in steps of 10 with no pause. The last value set is the largest
                ' -10000 + 10k not above the target, so a target of -2805 ends at -2810. A target
                ' below -10000 skips the loop and leaves silence.
                For i As Integer = -10000 To VolumeLevelForSNoise Step 10
                    NoiseBuffer.Volume = i
                Next

                If PRISAREN_MAIN.LowPassNoisePresent Then
                    For i As Integer = -10000 To VolumeLevelForNoise2 Step 10
                        LPNoiseBuffer.Volume = i
                    Next
                End If

                If PRISAREN_MAIN.TENSPLNoisePresent Then
                    For i As Integer = -10000 To VolumeLevelForNoise10 Step 10
                        TENSPLNoiseBuffer.Volume = i
                    Next
                End If
                If PRISAREN_MAIN.AdditionalSignalsPresent Then
                    For i As Integer = -10000 To VolumeAddSigs Step 10
                        AddSigsBuffer.Volume = i
                    Next
                End If

                ' Turns the starting volume back into dB: -2800 gives -(28 + 12 - 100) = 60, the
                ' initial noise level. It is the first "previous" level for the plot.
                LgFr_Status = (-1) * (VolumeLevelForSNoise / (-100) + 12 - 20 * Math.Log10(PRISAREN_MAIN.MeasuredVoltage / PRISAREN_MAIN.UZero))
                ' Ends when NoiseBuffer stops, either at its end or through StopButton_Click,
                ' which sets StopPressed while this loop sits in DoEvents.
                Do While NoiseBuffer.Status.Playing = True And StopPressed = False

                    If StopPressed Then
                        SignalBuffer.Stop()
                        NoiseBuffer.Stop()
                        LPNoiseBuffer.Stop()
                        TENSPLNoiseBuffer.Stop()
                        AddSigsBuffer.Stop()
                        Exit Do
                    End If

                    ' Maps the frame to a frequency: f = L * (H/L)^(frame/N) upward when
                    ' CentreFDirection is True, and with N - frame downward. With 500 Hz to 4000
                    ' Hz at frame N/4, that is about 841 Hz upward or 2378 Hz downward.
                    NoiseBuffer.GetCurrentPosition(NewX, Y)
                    LgFr = (Int(NewX / BITQUANT))
                    If PRISAREN_MAIN.CentreFDirection = True Then
                        LOGHMINMIDDLE = LOGLMAX + LgFr / PositionOfLongestSignal * LOGHMIN
                        LgFr = 2 ^ LOGHMINMIDDLE

                    Else
                        LOGHMINMIDDLE = LOGLMAX + (PositionOfLongestSignal - LgFr) / PositionOfLongestSignal * LOGHMIN
                        LgFr = 2 ^ LOGHMINMIDDLE

                    End If

                    ' Lets the key handlers and Stop run, so VolumeDirection, Counter and
                    ' StopPressed can change between steps.
                    System.Windows.Forms.Application.DoEvents()

                    If PRISAREN_MAIN.PlotInRealTime = True And PRISAREN_MAIN.PreviewMode = False Then RealPlot.RealTimePlot()

                    ' The red background marks that the noise is at full output.
                    If NoiseBuffer.Volume = 0 Then
                        BackColor = Color.Red
                    Else
                        BackColor = Color.WhiteSmoke
                    End If

                    ' The byte advance is divided by a fixed 4, not BITQUANT, and compared with 1%
                    ' of the sampling rate. At 44100 Hz a step needs more than 1764 bytes, about
                    ' 10 ms at 4 bytes per frame, and OldX moves only here.
                    If (NewX - OldX) / 4.0 > 0.01 * PRISAREN_MAIN.SamplingRate Then

                        Dim V As Integer = NoiseBuffer.Volume

                        If VolumeDirection = "Down" Then

                            ' NoiseRate is in hundredths of a dB per step; a rate of 2 gives 0.02
                            ' dB per ~10 ms, about 2 dB/s. The level is held at -10000.
                            V = NoiseBuffer.Volume - (Int(1 * PRISAREN_MAIN.NoiseRate))

                            If V > -10000 Then

                                NoiseBuffer.Volume = V

                            Else

                                NoiseBuffer.Volume = -10000

                            End If

                        End If

                        If VolumeDirection = "Up" Then

                            ' Held at 0 because DirectSound volume cannot go above full output.
                            V = NoiseBuffer.Volume + (Int(1 * PRISAREN_MAIN.NoiseRate))

                            If V <= 0 Then

                                NoiseBuffer.Volume = V

                            Else

                                NoiseBuffer.Volume = 0

                                ' At the cap, one entry is written with volume 0 at the current
                                ' frame, without checking PRISAREN_MAIN.MainMeasuremet and without
                                ' changing direction. CounterMAX blocks repeats until KeyUp clears
                                ' it, which it does only when PlotInRealTime is on.
                                If CounterMAX = 0 Then

                                    Counter = Counter + 1
                                    ReDim Preserve PRISAREN_MAIN.OutDataFFFF(Counter)
                                    ReDim Preserve PRISAREN_MAIN.OutDataLLLL(Counter)
                                    PRISAREN_MAIN.OutDataFFFF(Counter) = Int(NewX / BITQUANT)
                                    PRISAREN_MAIN.OutDataLLLL(Counter) = NoiseBuffer.Volume
                                    CounterMAX = 1
                                End If
                            End If

                        End If

                        OldX = NewX

                        NoiseBuffer.GetCurrentPosition(PlotPosition, Y)
                        If PRISAREN_MAIN.PlotInRealTime = True And PRISAREN_MAIN.PreviewMode = False Then

                            Dim t As Double = Int(PlotPosition / BITQUANT)
                            ' The same inversion as LgFr_Status, applied to V, gives the level in
                            ' dB.
                            Dim L As Double = (-1) * (V / (-100) + 12 - 20 * Math.Log10(PRISAREN_MAIN.MeasuredVoltage / PRISAREN_MAIN.UZero))

                            If PRISAREN_MAIN.CentreFDirection = True Then
                                LOGHMINMIDDLE = LOGLMAX + t / PositionOfLongestSignal * LOGHMIN
                                t = 2 ^ LOGHMINMIDDLE

                            Else
                                LOGHMINMIDDLE = LOGLMAX + (PositionOfLongestSignal - t) / PositionOfLongestSignal * LOGHMIN
                                t = 2 ^ LOGHMINMIDDLE

                            End If

                            ' Passes the previous point (LgFr, LgFr_Status) and the new point (t,
                            ' L), then carries the new point forward; LgFr is recomputed from NewX
                            ' at the top of the next pass.
                            RealPlot.DrawEllipse1(LgFr, LgFr_Status, t, L)
                            LgFr_Status = L
                            LgFr = t


                        End If
                    End If

                    ' Stop Sample 

                    NoiseBuffer.GetCurrentPosition(First_A_L_Value, Second_A_L_Voltage_Value)
                    ' The noise plays once, and the loop runs only while it is playing.
                    ' Stopping it within 1000 bytes of the end of the buffer (its size in Caps) ends
                    ' the loop. The looping tone has to be stopped with it.
                    If First_A_L_Value + 1000 > NoiseBuffer.Caps.BufferBytes Then
                        NoiseBuffer.Stop()
                        SignalBuffer.Stop()
                    End If

                Loop

                System.Windows.Forms.Application.DoEvents()
            End If

            ' Preview ends by releasing everything, and no results are saved.
            If PRISAREN_MAIN.PreviewMode = True Then

                SignalBuffer.Stop()
                NoiseBuffer.Stop()
                If PRISAREN_MAIN.LowPassNoisePresent Then LPNoiseBuffer.Stop()
                If PRISAREN_MAIN.TENSPLNoisePresent Then TENSPLNoiseBuffer.Stop()
                If PRISAREN_MAIN.AdditionalSignalsPresent Then AddSigsBuffer.Stop()
                ClearSignalBuffers()

                ' As after Stop, the next run is a normal measurement.
                PRISAREN_MAIN.PreviewMode = False
                Me.Hide()
                Trial.Show()
                PRISAREN_MAIN.ReadOutFileToolStripMenuItem.Enabled = True

            Else

                If StopPressed = False Then

                    NoiseBuffer.Stop()

                    SignalBuffer.Stop()

                    If PRISAREN_MAIN.LowPassNoisePresent Then
                        LPNoiseBuffer.Stop()
                        ' Set to Nothing here, so ClearSignalBuffers' Nothing check skips
                        ' disposing it a second time.
                        LPNoiseBuffer.Dispose()
                        LPNoiseBuffer = Nothing
                    End If

                    If PRISAREN_MAIN.TENSPLNoisePresent Then
                        TENSPLNoiseBuffer.Stop()
                    End If

                    If PRISAREN_MAIN.AdditionalSignalsPresent Then
                        AddSigsBuffer.Stop()
                    End If
                    ClearSignalBuffers()

                    ' The count includes full-volume entries from the sweep loop as well as key
                    ' reversals.
                    If Counter < 10 Then

                        Me.Hide()
                        If PRISAREN_MAIN.PlotInRealTime = True Then
                            RealPlot.Hide()
                        End If
                        Trial.Show()
                        MsgBox("Less than 10  reversals were determined." & vbNewLine & "It is impossible to estimate the PTC and its minimum." & vbNewLine & "Press OK button and try again.", MsgBoxStyle.OkOnly, "PRISAREN warning message")
                        PRISAREN_MAIN.SettingsToolStripMenuItem.Enabled = True
                        PRISAREN_MAIN.ThresholdToolStripMenuItem.Enabled = True
                        PRISAREN_MAIN.NewTrialToolStripMenuItem.Enabled = True
                        PRISAREN_MAIN.ReadOutFileToolStripMenuItem.Enabled = True

                    Else

                        If PRISAREN_MAIN.PlotInRealTime = True Then

                            Me.Hide()
                            RealPlot.GoToFinalPlotButton.Visible = True
                            RealPlot.GoToFinalPlotButton.Enabled = True

                            PRISAREN_MAIN.CloseRealPlot = False
                            ' CloseRealPlot is set outside this class. The loop polls it every 100
                            ' ms with DoEvents, and nothing is saved until it turns True.
                            Do While PRISAREN_MAIN.CloseRealPlot = False
                                System.Windows.Forms.Application.DoEvents()
                                OL1.pause(100)
                            Loop

                        End If

                        ' ConvertLandF runs on the stored frame and volume arrays before
                        ' SavePRISARENResults writes them.
                        PRISAREN_MAIN.SuccesfullyFinished = True
                        OL1.ConvertLandF()
                        OL1.SavePRISARENResults()
                        Dim CurveDrawing As New SWPTCCDraw
                        Me.Hide()
                        PRISAREN_MAIN.ReadDataFileActive = False
                        CurveDrawing.Show()
                        ' The short pause after Show comes before FirstPlot draws into the new
                        ' form.
                        OL1.pause(200)
                        CurveDrawing.FirstPlot()
                        CurveDrawing.Refresh()
                        Dim ScreenPos As System.Drawing.Point
                        ScreenPos.X = (My.Computer.Screen.Bounds.Width / 2) - (CurveDrawing.Size.Width / 2)
                        ScreenPos.Y = (My.Computer.Screen.Bounds.Height / 2) - (CurveDrawing.Size.Height / 2)
                        CurveDrawing.Location = ScreenPos
                        PRISAREN_MAIN.SelectionHasBeenDone = False
                    End If
                Else
                    ' After a stop, the results were already handled in StopButton_Click, so
                    ' only the buffers and the device are released here.
                    ClearSignalBuffers()
                End If
            End If

        Else

            ' The mixer setup failed or the OS name was not recognised, so no buffers were
            ' created; the form just hands back to Trial.
            Me.Hide()
            Trial.Show()
            PRISAREN_MAIN.SettingsToolStripMenuItem.Enabled = True
            PRISAREN_MAIN.ThresholdToolStripMenuItem.Enabled = True
            PRISAREN_MAIN.NewTrialToolStripMenuItem.Enabled = True

        End If

    End Sub

    ''' <summary>
    ''' Runs from DoEvents inside StartButton_Click, which resumes afterwards and, seeing
    ''' StopPressed, calls ClearSignalBuffers. That is why this handler stops the buffers but does
    ''' not release them.
    ''' </summary>
    Public Sub StopButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StopButton.Click
        Me.Hide()
        StopPressed = True
        Dim ol As New OlFun
        PRISAREN_MAIN.SuccesfullyFinished = False
        ol.pause(5)

        ' Clearing the shared flag stops the key handlers from recording any more entries.
        PRISAREN_MAIN.MainMeasuremet = False

        Dim i As Integer

        ' Fades from the current volume in steps of 50 with no pause. From -2800 the fade reaches
        ' -10000 exactly, while from -2805 it ends at -9955; Stop follows either way.
        For i = SignalBuffer.Volume To -10000 Step -50
            SignalBuffer.Volume = i
        Next

        For i = NoiseBuffer.Volume To -10000 Step -50
            NoiseBuffer.Volume = i
        Next

        If PRISAREN_MAIN.LowPassNoisePresent Then
            For i = LPNoiseBuffer.Volume To -10000 Step -50
                LPNoiseBuffer.Volume = i
            Next
        End If

        If PRISAREN_MAIN.TENSPLNoisePresent Then
            For i = TENSPLNoiseBuffer.Volume To -10000 Step -50
                TENSPLNoiseBuffer.Volume = i
            Next
        End If

        If PRISAREN_MAIN.AdditionalSignalsPresent Then
            For i = AddSigsBuffer.Volume To -10000 Step -50
                AddSigsBuffer.Volume = i
            Next
        End If

        NoiseBuffer.Stop()

        SignalBuffer.Stop()

        If PRISAREN_MAIN.LowPassNoisePresent Then
            LPNoiseBuffer.Stop()
        End If

        If PRISAREN_MAIN.TENSPLNoisePresent Then
            TENSPLNoiseBuffer.Stop()
        End If

        If PRISAREN_MAIN.AdditionalSignalsPresent Then
            AddSigsBuffer.Stop()
        End If

        ' Outside preview, the same 10-entry rule and save sequence as the natural end of
        ' StartButton_Click apply.
        If PRISAREN_MAIN.PreviewMode = False Then

            If Counter < 10 Then

                NoiseBuffer.Stop()
                SignalBuffer.Stop()

                If PRISAREN_MAIN.LowPassNoisePresent Then
                    LPNoiseBuffer.Stop()
                End If

                If PRISAREN_MAIN.TENSPLNoisePresent Then
                    TENSPLNoiseBuffer.Stop()
                End If

                If PRISAREN_MAIN.AdditionalSignalsPresent Then
                    AddSigsBuffer.Stop()
                End If

                Me.Hide()

                If PRISAREN_MAIN.PlotInRealTime = True Then
                    RealPlot.Hide()
                End If

                Trial.Show()

                MsgBox("Less than 10 reversals were determined." & vbNewLine & "It is impossible to estimate the PTC and its minimum." & vbNewLine & "Press OK button and try again.", MsgBoxStyle.OkOnly, "PRISAREN warning message")
                PRISAREN_MAIN.SettingsToolStripMenuItem.Enabled = True
                PRISAREN_MAIN.ThresholdToolStripMenuItem.Enabled = True
                PRISAREN_MAIN.NewTrialToolStripMenuItem.Enabled = True
                PRISAREN_MAIN.ReadOutFileToolStripMenuItem.Enabled = True

            Else

                If PRISAREN_MAIN.PlotInRealTime = True Then

                    Me.Hide()
                    RealPlot.GoToFinalPlotButton.Visible = True
                    RealPlot.GoToFinalPlotButton.Enabled = True

                    ' Waits for the real-time plot to be closed before saving, as in
                    ' StartButton_Click.
                    PRISAREN_MAIN.CloseRealPlot = False
                    Do While PRISAREN_MAIN.CloseRealPlot = False
                        System.Windows.Forms.Application.DoEvents()
                        ol.pause(100)
                    Loop

                End If

                ' Same order as the natural end: flag, ConvertLandF, save, then the curve plot.
                PRISAREN_MAIN.SuccesfullyFinished = True
                ol.ConvertLandF()
                ol.SavePRISARENResults()
                Dim CurveDrawing As New SWPTCCDraw
                Me.Hide()
                PRISAREN_MAIN.ReadDataFileActive = False
                CurveDrawing.Show()
                ol.pause(200)
                CurveDrawing.FirstPlot()
                Dim ScreenPos As System.Drawing.Point
                ScreenPos.X = (My.Computer.Screen.Bounds.Width / 2) - (CurveDrawing.Size.Width / 2)
                ScreenPos.Y = (My.Computer.Screen.Bounds.Height / 2) - (CurveDrawing.Size.Height / 2)
                CurveDrawing.Location = ScreenPos
                PRISAREN_MAIN.SelectionHasBeenDone = False

            End If

        Else

            ' Preview is cleared so the next run is a normal measurement.
            PRISAREN_MAIN.PreviewMode = False
            Me.Hide()
            Trial.Show()
            PRISAREN_MAIN.SettingsToolStripMenuItem.Enabled = True
            PRISAREN_MAIN.ThresholdToolStripMenuItem.Enabled = True
            PRISAREN_MAIN.NewTrialToolStripMenuItem.Enabled = True
            PRISAREN_MAIN.ReadOutFileToolStripMenuItem.Enabled = True


        End If

    End Sub

    ''' <summary>
    ''' Marks the moment the listener starts hearing the tone. Key auto-repeat raises KeyDown again,
    ''' but VolumeDirection is already "Up" by then, so a held key writes only one entry.
    ''' </summary>
    Private Sub CanCantHear_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CanCantHear.KeyDown
        Dim X, Y As Integer
        Dim BytesPerFrame As Integer = 2 * PRISAREN_MAIN.SoundCardResolution / 8

        If e.KeyCode = Keys.Space Then

            ' The shared PRISAREN_MAIN.MainMeasuremet gates recording, not the local flag in
            ' StartButton_Click.
            If PRISAREN_MAIN.MainMeasuremet = True Then

                ' Only a Down-to-Up change is a reversal; the position is converted to a frame and
                ' stored with the volume at the moment of the press.
                If VolumeDirection = "Down" Then

                    Dim V As Integer = NoiseBuffer.Volume

                    NoiseBuffer.GetCurrentPosition(X, Y)
                    Counter = Counter + 1
                    ReDim Preserve PRISAREN_MAIN.OutDataFFFF(Counter)
                    ReDim Preserve PRISAREN_MAIN.OutDataLLLL(Counter)
                    ' BytesPerFrame has the same value as BITQUANT, so positions stored here
                    ' use the same units as those stored in the sweep loop.
                    PRISAREN_MAIN.OutDataFFFF(Counter) = Int(X / BytesPerFrame)
                    PRISAREN_MAIN.OutDataLLLL(Counter) = V
                    VolumeDirection = "Up"

                End If

            End If

            ' Direction is set even when recording is off, so the noise still rises during preview
            ' or after Stop.
            VolumeDirection = "Up"
            IncreasingLabel.Visible = True
            DecreasingLabel.Visible = False

        End If

    End Sub

    ''' <summary>
    ''' Marks the moment the listener stops hearing the tone, the Up-to-Down reversal.
    ''' </summary>
    Private Sub CanCantHear_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CanCantHear.KeyUp

        Dim X, Y As Integer
        Dim BytesPerFrame As Integer = 2 * PRISAREN_MAIN.SoundCardResolution / 8
        Dim V As Integer

        If e.KeyCode = Keys.Space Then

            ' Allows one more full-volume entry on the next climb; this happens only with the
            ' real-time plot on.
            If PRISAREN_MAIN.PlotInRealTime = True Then CounterMAX = 0

            ' A release without a matching recorded press writes nothing, because direction is
            ' still "Down".
            If VolumeDirection = "Up" Then

                If PRISAREN_MAIN.MainMeasuremet = True Then

                    V = NoiseBuffer.Volume

                    NoiseBuffer.GetCurrentPosition(X, Y)
                    Counter = Counter + 1
                    ReDim Preserve PRISAREN_MAIN.OutDataFFFF(Counter)
                    ReDim Preserve PRISAREN_MAIN.OutDataLLLL(Counter)
                    PRISAREN_MAIN.OutDataFFFF(Counter) = Int(X / BytesPerFrame)
                    PRISAREN_MAIN.OutDataLLLL(Counter) = V
                    VolumeDirection = "Down"

                End If


            End If

            ' Direction is reset even when recording is off, so the noise falls again after
            ' release.
            VolumeDirection = "Down"

            IncreasingLabel.Visible = False
            DecreasingLabel.Visible = True

        End If

    End Sub


    ''' <summary>
    ''' Releases the buffers and the sound device of a run. NoiseBuffer, SignalBuffer and
    ''' SoundDevice are disposed without a Nothing check, so this must run only after
    ''' StartButton_Click has created them.
    ''' </summary>
    Public Sub ClearSignalBuffers()

        NoiseBuffer.Dispose()
        SignalBuffer.Dispose()
        If Not LPNoiseBuffer Is Nothing Then LPNoiseBuffer.Dispose()
        If Not TENSPLNoiseBuffer Is Nothing Then TENSPLNoiseBuffer.Dispose()
        If Not AddSigsBuffer Is Nothing Then AddSigsBuffer.Dispose()
        ' The device is disposed after all the buffers made from it.
        SoundDevice.Dispose()

    End Sub


End Class
