''' <summary>
''' The window that plots the run's track while the measurement goes on.
''' </summary>
Public Class PRISARENDrawInRealTime

    Public Sub RealTimePlot()
        Throw New NotImplementedException("Real-time plot during a measurement")
    End Sub

    Public Sub DrawEllipse1(ByVal f1 As Double, ByVal L1 As Double, ByVal f2 As Double, ByVal L2 As Double)
        Throw New NotImplementedException("Real-time plot during a measurement")
    End Sub

End Class
