Partial Public Class Trial
    Inherits System.Windows.Forms.Form

    Public Sub sprawdzenie()
        Throw New NotImplementedException("Measurement: Start, Preview and the response box")
    End Sub

    Public Sub DoesTheLowPassNoiseExist()
        Throw New NotImplementedException("Measurement: Start, Preview and the response box")
    End Sub

    Public Sub DoesTheTENSPLNoiseExist()
        Throw New NotImplementedException("Measurement: Start, Preview and the response box")
    End Sub

End Class
