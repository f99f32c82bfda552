''' <summary>
''' The additional (contralateral) signal of a run: its parameters and its generation.
''' </summary>
Public Class AddSigs

    Public Shared LowCutoffFrequencyOfBandOfPinkNoise As Double
    Public Shared HighCutoffFrequencyOfBandOPinkfNoise As Double
    Public Shared LevelOfBandOfNoise As Double
    Public Shared LevelOfPinkNoise As Double
    Public Shared LevelOfAddedTone As Double
    Public Shared RMS_OfAddedSignal As Double

    Public Shared Sub AdditionalSignalGeneration()
        Throw New NotImplementedException("Contralateral additional signals")
    End Sub

End Class
