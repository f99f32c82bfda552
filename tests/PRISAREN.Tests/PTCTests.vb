''' <summary>
''' The PTC window, the moving average with its tip and Q10, the regression, Read Out File and the
''' real-time plot, on reversals worked by hand.
''' </summary>
Public Class PTCTests

    ' Six reversals whose two-point moving average is (100 Hz, 80 dB), (1000, 60), (2000, 20),
    ' (10000, 60), (100000, 80): the tip is at 2000 Hz and 20 dB; 30 dB is crossed at 1750 Hz
    ' (2000 - 10 / 40 * 1000) and 4000 Hz (2000 + 10 / 40 * 8000), so Q10 = 2000 / 2250. Below the tip
    ' L = 120 - 20 log10 f, above it L = 20 log10 f - 20: they cross at 10 ^ 3.5 Hz and 50 dB.
    Private Shared Sub SetReversals()
        Main.OutDataF = {0, 100, 100, 1900, 2100, 17900, 182100}
        Main.OutDataL = {0, 80, 80, 40, 0, 120, 40}
    End Sub

    <Fact>
    Public Sub MovingAverageTipAndQ10()
        SetReversals()
        Dim Tip = New PRISAREN.OlFun().TwoPointMovingAverage()
        Assert.Equal({0.0, 100, 1000, 2000, 10000, 100000}, Main.OutDataFTPMA)
        Assert.Equal({0.0, 80, 60, 20, 60, 80}, Main.OutDataLTPMA)
        Assert.Equal({2000.0, 20, 1750, 4000}, {Tip.TipF, Tip.TipL, Tip.Q10LowF, Tip.Q10HighF})
        Assert.Equal(2000 / 2250, Main.Q10TPMA, 12)
    End Sub

    <Fact>
    Public Sub Q10NotAvailableWhereTheCurveDoesNotRise10dBOnBothSides()
        ' Moving average 39, 30, 40, 70 dB: the high side rises past 40 dB, the low side only 9 dB.
        Main.OutDataF = {0, 100, 300, 500, 700, 900}
        Main.OutDataL = {0, 39, 39, 21, 59, 81}
        Dim Tip = New PRISAREN.OlFun().TwoPointMovingAverage()
        Assert.Equal(30.0, Tip.TipL)
        Assert.False(Tip.Q10Available)
        Assert.Equal(0.0, Main.Q10TPMA)
    End Sub

    <Fact>
    Public Sub DoubleRegressionFitsBothSidesAndFindsTheirCrossing()
        SetReversals()
        Assert.True(New PRISAREN.OlFun().DoubleRegressionFit())
        Assert.Equal({-20.0, 120, -1, 20, -20, 1}, {Main.LSlope, Main.LIntercept, Main.LrPearson, Main.RSlope, Main.RIntercept, Main.RrPearson}.Select(Function(v) Math.Round(v, 9)).ToArray())
        Assert.Equal(10 ^ 3.5, Main.MainInterceptF, 6)
        Assert.Equal(50.0, Main.MainInterceptL, 9)
    End Sub

    <Fact>
    Public Sub SavedRunIsReadBackWithTheSameTipAndQ10()
        Dim Folder = NewWorkFolder()
        Main.ApplicationRootDirectory = Folder
        Main.Subject = "Ann" : PRISAREN.PRISAREN_MAIN.Ear = "L" : Main.SignalFrequency = 2000
        SetReversals()
        Dim Fun As New PRISAREN.OlFun()
        Fun.SavePRISARENResults()
        Assert.StartsWith(Path.Combine(Folder, "Output_data", "Ann", "Ann_L_2000Hz_"), Main.OutTextFileName)
        Dim Lines = File.ReadAllLines(Main.OutTextFileName)
        Assert.Equal({"2000", "20", CStr(2000 / 2250), "6"}, Lines.Skip(24).Take(4).Select(Function(s) CDbl(s).ToString()).ToArray())
        Main.OutDataF = {0} : Main.OutDataL = {0} : Main.Subject = ""
        Fun.ReadOutFileData(Main.OutTextFileName)
        Assert.Equal("Ann", Main.Subject)
        Assert.Equal(Main.OutTextFileName, Main.NameOfReadOutFile)
        Assert.Equal({0.0, 100, 100, 1900, 2100, 17900, 182100}, Main.OutDataF)
        Fun.TwoPointMovingAverage()
        Assert.Equal(2000 / 2250, Main.Q10TPMA, 12)
    End Sub

    <Fact>
    Public Sub PTCWindowShowsTheCurveAndGivesTheMenusBack()
        StartPRISAREN(1)
        Main.LFrequency = 100 : Main.HFrequency = 100000
        Main.NewTrialToolStripMenuItem.Enabled = False
        SetReversals()
        Dim PTC As New PRISAREN.SWPTCCDraw()
        PTC.Show()
        PTC.FirstPlot()
        Assert.True(Main.NewTrialToolStripMenuItem.Enabled)
        Assert.False(Main.TrialSetupPresent)
        Dim Plot = CType(PTC.PlotPictureBox.Image, Bitmap)
        Assert.NotNull(Plot)
        ' The reversals and their moving average are drawn in colour over the black-and-white frame.
        Dim Coloured As Integer = 0
        For x = 0 To Plot.Width - 1 Step 2
            For y = 0 To Plot.Height - 1 Step 2
                Dim c = Plot.GetPixel(x, y)
                If c.R <> c.G Or c.G <> c.B Then Coloured += 1
            Next
        Next
        Assert.True(Coloured > 100)
        PTC.Close()
        Assert.True(TrialForm.Visible)
    End Sub

    <Fact>
    Public Sub RealTimePlotDrawsTheTrackAndItsButtonLeadsOn()
        Main.LFrequency = 500 : Main.HFrequency = 2000
        Dim RealPlot As New PRISAREN.PRISARENDrawInRealTime()
        RealPlot.Show()
        RealPlot.RealTimePlot()
        Dim Frame = CType(RealPlot.PlotPictureBox.Image, Bitmap)
        RealPlot.RealTimePlot()
        Assert.Same(Frame, RealPlot.PlotPictureBox.Image)
        Dim Before = Frame.Clone(New Rectangle(0, 0, Frame.Width, Frame.Height), Frame.PixelFormat)
        RealPlot.DrawEllipse1(600, 40, 1500, 60)
        Dim Changed As Integer = 0
        For x = 0 To Frame.Width - 1
            For y = 0 To Frame.Height - 1
                If Frame.GetPixel(x, y) <> Before.GetPixel(x, y) Then Changed += 1
            Next
        Next
        Assert.True(Changed > 50)
        PRISAREN.PRISAREN_MAIN.CloseRealPlot = False
        RealPlot.GoToFinalPlotButton.Enabled = True
        RealPlot.GoToFinalPlotButton.Visible = True
        RealPlot.GoToFinalPlotButton.PerformClick()
        Assert.True(PRISAREN.PRISAREN_MAIN.CloseRealPlot)
        Assert.False(RealPlot.Visible)
    End Sub

End Class
