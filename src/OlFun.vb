Imports System.IO
Imports System.Math

''' <summary>
''' General functions of PRISAREN: start-up checks, levels, signal helpers, and the saving, reading
''' and analysis of the measured reversals.
''' </summary>
Public Class OlFun

    Public Sub OperatingSystemDetection()
        Throw New NotImplementedException("Start PRISAREN from the PSYCHOACOUSTICS launcher: main window, Trial setup, Options, New Trial, About")
    End Sub

    Public Shared Sub TurnOffSystemSounds()
        Throw New NotImplementedException("Start PRISAREN from the PSYCHOACOUSTICS launcher: main window, Trial setup, Options, New Trial, About")
    End Sub

    Public Sub CalcUZero()
        Throw New NotImplementedException("Start PRISAREN from the PSYCHOACOUSTICS launcher: main window, Trial setup, Options, New Trial, About")
    End Sub

    Public Function LevelCalc(ByVal U As Double) As Double
        Throw New NotImplementedException("Start PRISAREN from the PSYCHOACOUSTICS launcher: main window, Trial setup, Options, New Trial, About")
    End Function

    Public Shared Function Hanning(ByVal SamplingRate As Double, ByVal Signal() As Double, ByVal NN As Integer) As Double()
        Throw New NotImplementedException("Measurement: Start, Preview and the response box")
    End Function

    Public Shared Function Normal_Gauss(ByVal sigma As Double, ByVal mean As Double) As Double
        Throw New NotImplementedException("Measurement: Start, Preview and the response box")
    End Function

    Public Shared Function RMS(ByVal Signal() As Double) As Double
        Throw New NotImplementedException("Measurement: Start, Preview and the response box")
    End Function

    Public Shared Function ReadTENSPLSpectrumFile() As Double()
        Throw New NotImplementedException("Measurement: Start, Preview and the response box")
    End Function

    Public Function SaveSignalTo24BIT_WaveFile(ByVal SSSS() As Double, ByVal TTTT() As Double, ByVal filename As String, ByVal SamplingRate As Integer) As Boolean
        Throw New NotImplementedException("Measurement: Start, Preview and the response box")
    End Function

    Public Function Log2(ByVal x As Double) As Double
        Throw New NotImplementedException("Measurement: Start, Preview and the response box")
    End Function

    Public Function pause(ByVal duration As Long) As Boolean
        Throw New NotImplementedException("Measurement: Start, Preview and the response box")
    End Function

    Public Sub ConvertLandF()
        Throw New NotImplementedException("Measurement: Start, Preview and the response box")
    End Sub

    Public Sub SavePRISARENResults()
        Throw New NotImplementedException("Measurement: Start, Preview and the response box")
    End Sub

    Public Sub SavePresentFormAreaOnly(ByVal X As Integer, ByVal Y As Integer, ByVal FormSize As Size, ByVal FileName As String)
        Throw New NotImplementedException("Trial setup: editing, loading and saving the trial's parameters")
    End Sub

    Public Sub ReadOutputFile()
        Throw New NotImplementedException("The PTC window and Read Out File")
    End Sub

    Public Sub DoubleRegression()
        Throw New NotImplementedException("The PTC window and Read Out File")
    End Sub

End Class
