''' <summary>
''' Trial's Help menu item opens the file that PRISAREN_MAIN.helpfile names: the build must put it there.
''' </summary>
Public Class HelpTests

    <Fact>
    Public Sub BuildPutsTheHelpFileWhereHelpfilePoints()
        ' helpfile is written with a backslash; MONO_IOMAP=all reads it as the platform's separator.
        Dim HelpPath As String = Main.helpfile.Replace("\"c, Path.DirectorySeparatorChar)
        Assert.True(File.Exists(HelpPath), HelpPath)
        ' A compiled HTML help file starts with "ITSF".
        Assert.Equal("ITSF", Text.Encoding.ASCII.GetString(File.ReadAllBytes(HelpPath), 0, 4))
    End Sub

End Class
