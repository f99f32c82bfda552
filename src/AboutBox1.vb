''' <summary>
''' The About window; PRISAREN_MAIN's About item fills its four fields each time it opens.
''' </summary>
Public Class AboutBox1

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        Me.Close()
    End Sub

End Class
