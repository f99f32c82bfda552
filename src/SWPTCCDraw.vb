''' <summary>
''' The window that shows a measured psychophysical tuning curve.
''' </summary>
Public Class SWPTCCDraw

    Public Sub FirstPlot()
        Throw New NotImplementedException("The PTC window and Read Out File")
    End Sub

End Class
