''' <summary>
''' Prepares the system mixer (winmm) for a run: the lines and their controls are read into
''' PRISAREN_MAIN.NNGG, their gains and mutes are kept there, and the experiment's settings are set.
''' </summary>
Public Class GetMixerReady

    Public Sub InitializeMixerSection()
        Throw New NotImplementedException("Start PRISAREN from the PSYCHOACOUSTICS launcher: main window, Trial setup, Options, New Trial, About")
    End Sub

    Public Sub CheckGainsAndSaveThem()
        Throw New NotImplementedException("Start PRISAREN from the PSYCHOACOUSTICS launcher: main window, Trial setup, Options, New Trial, About")
    End Sub

    Public Sub CheckMutesAndSaveThem()
        Throw New NotImplementedException("Start PRISAREN from the PSYCHOACOUSTICS launcher: main window, Trial setup, Options, New Trial, About")
    End Sub

    Public Shared Function SetMixerForExperiment() As Boolean
        Throw New NotImplementedException("Start PRISAREN from the PSYCHOACOUSTICS launcher: main window, Trial setup, Options, New Trial, About")
    End Function

    Public Sub SetMixerForExperiment_LimitedForWIN7()
        Throw New NotImplementedException("Start PRISAREN from the PSYCHOACOUSTICS launcher: main window, Trial setup, Options, New Trial, About")
    End Sub

End Class
