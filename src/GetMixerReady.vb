''' <summary>
''' Prepares the system mixer (winmm, through MixerControl) for a run: the mixer's lines and their
''' control types are listed in PRISAREN_MAIN.NNGG, each line's gain and mute are kept there, and the
''' experiment's volume settings are set.
''' </summary>
Public Class GetMixerReady

    ' The destination and source lines of a mixer (MIXERLINE_COMPONENTTYPE_* values) and their names.
    Private Shared ReadOnly LineTypes() As Integer = {0, 1, 2, 3, 4, 5, 6, 7, 8, 4096, 4097, 4098, 4099, 4100, 4101, 4102, 4103, 4104, 4105, 4106}
    Private Shared ReadOnly LineNames() As String = {"DST_UNDEFINED", "DST_DIGITAL", "DST_LINE", "DST_MONITOR", "DST_SPEAKERS", "DST_HEADPHONES", "DST_TELEPHONE", "DST_WAVEIN", "DST_VOICEIN", _
        "SRC_UNDEFINED", "SRC_DIGITAL", "SRC_LINE", "SRC_MICROPHONE", "SRC_SYNTHESIZER", "SRC_COMPACTDISC", "SRC_TELEPHONE", "SRC_PCSPEAKER", "SRC_WAVEOUT", "SRC_AUXILIARY", "SRC_ANALOG"}

    Public Sub InitializeMixerSection()
        For i As Integer = 0 To LineTypes.Length - 1
            PRISAREN_MAIN.NNGG(i).Name = LineNames(i)
            PRISAREN_MAIN.NNGG(i).Value = LineTypes(i)
            PRISAREN_MAIN.NNGG(i).ControlType = MixerControl.MIXERCONTROL_CONTROLTYPE_VOLUME
        Next
    End Sub

    ' A line that the mixer does not have keeps the -1 that GetOutVolume gives for it.
    Public Sub CheckGainsAndSaveThem()
        For i As Integer = 0 To LineTypes.Length - 1
            PRISAREN_MAIN.NNGG(i).Gain = MixerControl.GetOutVolume(PRISAREN_MAIN.MixerNumber, PRISAREN_MAIN.NNGG(i).Value)
        Next
    End Sub

    Public Sub CheckMutesAndSaveThem()
        For i As Integer = 0 To LineTypes.Length - 1
            PRISAREN_MAIN.NNGG(i).Mute = MixerControl.IsOutLineMute(PRISAREN_MAIN.MixerNumber, PRISAREN_MAIN.NNGG(i).Value)
        Next
    End Sub

    ''' <summary>
    ''' The Windows XP set-up: the stored sliders (VOL_SLIDERS.TXT) applied, speakers and wave out
    ''' unmuted and every other source muted, so that only PRISAREN's sounds reach the headphones.
    ''' False when the sliders could not be restored.
    ''' </summary>
    Public Shared Function SetMixerForExperiment() As Boolean
        If Not PRISAREN_MAIN.RestoreVolumeSettings_LimitedForWin7() Then Return False
        MixerControl.SetOutLineUnMute(PRISAREN_MAIN.MixerNumber, MixerControl.MIXERLINE_COMPONENTTYPE_SRC_WAVEOUT)
        For Each LineType As Integer In LineTypes
            If LineType >= MixerControl.MIXERLINE_COMPONENTTYPE_SRC_FIRST And LineType <> MixerControl.MIXERLINE_COMPONENTTYPE_SRC_WAVEOUT Then
                MixerControl.SetOutLineMute(PRISAREN_MAIN.MixerNumber, LineType)
            End If
        Next
        Return True
    End Function

    Public Sub SetMixerForExperiment_LimitedForWIN7()
        PRISAREN_MAIN.RestoreVolumeSettings_LimitedForWin7()
    End Sub

End Class
