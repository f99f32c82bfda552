Imports System.Collections.Generic
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Linq
Imports System.Math

''' <summary>
''' The window that shows a measured psychophysical tuning curve: masker level against masker
''' centre frequency, the reversals joined in order, their two-point moving average, the signal,
''' the tip and Q10. The plot is drawn into a bitmap shown by PlotPictureBox, so a repaint keeps
''' it.
''' </summary>
Public Class SWPTCCDraw

    Private PlotBitmap As Bitmap

    ''' <summary>
    ''' A run disables these menu items of the main window; they are enabled again each time a PTC
    ''' window shows. TrialSetupPresent is cleared so that New Trial in the main menu opens the
    ''' Trial setup again.
    ''' </summary>
    Private Sub SWPTCCDraw_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Visible Then
            PRISAREN_MAIN.SettingsToolStripMenuItem.Enabled = True
            PRISAREN_MAIN.ThresholdToolStripMenuItem.Enabled = True
            PRISAREN_MAIN.NewTrialToolStripMenuItem.Enabled = True
            PRISAREN_MAIN.ReadOutFileToolStripMenuItem.Enabled = True
            PRISAREN_MAIN.OptionsToolStripMenu.Enabled = True
            PRISAREN_MAIN.TrialSetupPresent = False
        End If
    End Sub

    ''' <summary>
    ''' Closing the window while it shows brings the Trial setup back. A window that code hides
    ''' before closing it, as DoubleRegressionToolStripMenuItem_Click does, does not.
    ''' </summary>
    Private Sub SWPTCCDraw_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing And Visible Then
            Trial.Show()
        End If
    End Sub

    ''' <summary>
    ''' Draws the PTC from PRISAREN_MAIN.OutDataF and OutDataL (indexes 1 to N).
    ''' </summary>
    Public Sub FirstPlot()
        DrawPTC(False)
    End Sub

    ''' <summary>
    ''' Draws the PTC as FirstPlot does, with the two lines of OlFun.DoubleRegressionFit and their
    ''' crossing over it. Call it after DoubleRegressionFit.
    ''' </summary>
    Public Sub RegressionPlot()
        DrawPTC(True)
    End Sub

    Private Sub DrawPTC(ByVal WithRegression As Boolean)

        Dim Tip As OlFun.TPMATip = New OlFun().TwoPointMovingAverage()
        Dim N As Integer = Min(UBound(PRISAREN_MAIN.OutDataF), UBound(PRISAREN_MAIN.OutDataL))
        Dim W As Integer = PlotPictureBox.ClientSize.Width
        Dim H As Integer = PlotPictureBox.ClientSize.Height
        If W < 300 Or H < 250 Then
            W = 800
            H = 600
        End If

        ' The level axis covers the reversals and the signal with at least 5 dB to spare, in whole
        ' tens; the moving average lies within the reversals' levels.
        Dim LowestL As Double = PRISAREN_MAIN.SignalLevel
        Dim HighestL As Double = PRISAREN_MAIN.SignalLevel
        For i As Integer = 1 To N
            LowestL = Min(LowestL, PRISAREN_MAIN.OutDataL(i))
            HighestL = Max(HighestL, PRISAREN_MAIN.OutDataL(i))
        Next
        Dim Axes As New PTCAxes(New Rectangle(75, 110, W - 100, H - 165), PRISAREN_MAIN.LFrequency, PRISAREN_MAIN.HFrequency, Floor((LowestL - 5) / 10) * 10, Ceiling((HighestL + 5) / 10) * 10)

        Dim NewBitmap As New Bitmap(W, H)
        Using g As Graphics = Graphics.FromImage(NewBitmap)
            g.Clear(Color.White)
            g.SmoothingMode = SmoothingMode.AntiAlias
            Axes.DrawFrame(g)

            g.SetClip(Axes.Area)

            ' The reversals, joined in the order they were measured.
            Using ReversalPen As New Pen(Color.Gray, 1)
                For i As Integer = 2 To N
                    g.DrawLine(ReversalPen, Axes.PointOf(PRISAREN_MAIN.OutDataF(i - 1), PRISAREN_MAIN.OutDataL(i - 1)), Axes.PointOf(PRISAREN_MAIN.OutDataF(i), PRISAREN_MAIN.OutDataL(i)))
                Next
                For i As Integer = 1 To N
                    Dim P As PointF = Axes.PointOf(PRISAREN_MAIN.OutDataF(i), PRISAREN_MAIN.OutDataL(i))
                    g.DrawEllipse(ReversalPen, P.X - 2.5!, P.Y - 2.5!, 5, 5)
                Next
            End Using

            ' The two-point moving average over them.
            Using TPMAPen As New Pen(Color.Red, 2)
                For i As Integer = 2 To Tip.Points
                    g.DrawLine(TPMAPen, Axes.PointOf(PRISAREN_MAIN.OutDataFTPMA(i - 1), PRISAREN_MAIN.OutDataLTPMA(i - 1)), Axes.PointOf(PRISAREN_MAIN.OutDataFTPMA(i), PRISAREN_MAIN.OutDataLTPMA(i)))
                Next
            End Using

            ' The width at tip + 10 dB that Q10 is computed from.
            If Tip.Q10Available Then
                Using Q10Pen As New Pen(Color.Blue, 1)
                    Q10Pen.DashStyle = DashStyle.Dash
                    g.DrawLine(Q10Pen, Axes.PointOf(Tip.Q10LowF, Tip.TipL + 10), Axes.PointOf(Tip.Q10HighF, Tip.TipL + 10))
                End Using
            End If

            If WithRegression Then DrawRegressionLines(g, Axes)

            DrawSignalMark(g, Axes.PointOf(PRISAREN_MAIN.SignalFrequency, PRISAREN_MAIN.SignalLevel))
            If Tip.Points > 0 Then DrawTipMark(g, Axes.PointOf(Tip.TipF, Tip.TipL))

            g.ResetClip()

            ' Text above the plot.
            Using TitleFont As New Font("Microsoft Sans Serif", 10.0!, FontStyle.Bold), TextFont As New Font("Microsoft Sans Serif", 9.0!)
                g.DrawString("Subject: " & PRISAREN_MAIN.Subject & "     Ear: " & PRISAREN_MAIN.Ear & "     Signal: " & Format(PRISAREN_MAIN.SignalFrequency, "0.#") & " Hz, " & Format(PRISAREN_MAIN.SignalLevel, "0.#") & " dB SPL", TitleFont, Brushes.Black, 10, 8)
                Dim Q10Text As String
                If Tip.Q10Available Then
                    Q10Text = "Q10 = " & Format(PRISAREN_MAIN.Q10TPMA, "0.00")
                Else
                    Q10Text = "Q10 = not available"
                End If
                If Tip.Points > 0 Then
                    g.DrawString("Tip: " & Format(Tip.TipF, "0.0") & " Hz, " & Format(Tip.TipL, "0.0") & " dB SPL     " & Q10Text, TitleFont, Brushes.Black, 10, 30)
                Else
                    g.DrawString("Fewer than two reversals: no moving average, tip or Q10", TitleFont, Brushes.Black, 10, 30)
                End If
                If WithRegression Then
                    g.DrawString(RegressionText(), TextFont, Brushes.DarkGreen, 10, 52)
                End If
            End Using
        End Using

        PlotPictureBox.Image = NewBitmap
        If PlotBitmap IsNot Nothing Then PlotBitmap.Dispose()
        PlotBitmap = NewBitmap

        ' A PTC read from a file is titled with the file's name, a measured one with the name of
        ' the file it was saved to.
        If PRISAREN_MAIN.ReadDataFileActive And PRISAREN_MAIN.NameOfReadOutFile <> "" Then
            Text = "PRISAREN: PTC     " & Path.GetFileName(PRISAREN_MAIN.NameOfReadOutFile)
        ElseIf Not PRISAREN_MAIN.ReadDataFileActive And PRISAREN_MAIN.OutTextFileName <> "" Then
            Text = "PRISAREN: PTC     " & Path.GetFileName(PRISAREN_MAIN.OutTextFileName)
        Else
            Text = "PRISAREN: PTC"
        End If

    End Sub

    ''' <summary>
    ''' Each regression line is drawn over the frequencies of its own points, extended to the
    ''' crossing when there is one. A side that DoubleRegressionFit could not fit (fewer than two
    ''' points, or all at one frequency) gets no line.
    ''' </summary>
    Private Sub DrawRegressionLines(ByVal g As Graphics, ByVal Axes As PTCAxes)

        Dim Crossing As Boolean = PRISAREN_MAIN.MainInterceptF > 0
        Using RegressionPen As New Pen(Color.Green, 2)
            If PRISAREN_MAIN.LowerF IsNot Nothing AndAlso PRISAREN_MAIN.LowerF.Length >= 2 Then
                Dim F1 As Double = PRISAREN_MAIN.LowerF.Min
                Dim F2 As Double = PRISAREN_MAIN.LowerF.Max
                If Crossing Then F2 = PRISAREN_MAIN.MainInterceptF
                If PRISAREN_MAIN.LowerF.Min < PRISAREN_MAIN.LowerF.Max Then g.DrawLine(RegressionPen, Axes.PointOf(F1, PRISAREN_MAIN.LSlope * Log10(F1) + PRISAREN_MAIN.LIntercept), Axes.PointOf(F2, PRISAREN_MAIN.LSlope * Log10(F2) + PRISAREN_MAIN.LIntercept))
            End If
            If PRISAREN_MAIN.UpperF IsNot Nothing AndAlso PRISAREN_MAIN.UpperF.Length >= 2 Then
                Dim F1 As Double = PRISAREN_MAIN.UpperF.Min
                Dim F2 As Double = PRISAREN_MAIN.UpperF.Max
                If Crossing Then F1 = PRISAREN_MAIN.MainInterceptF
                If PRISAREN_MAIN.UpperF.Min < PRISAREN_MAIN.UpperF.Max Then g.DrawLine(RegressionPen, Axes.PointOf(F1, PRISAREN_MAIN.RSlope * Log10(F1) + PRISAREN_MAIN.RIntercept), Axes.PointOf(F2, PRISAREN_MAIN.RSlope * Log10(F2) + PRISAREN_MAIN.RIntercept))
            End If
        End Using
        If Crossing Then
            Dim P As PointF = Axes.PointOf(PRISAREN_MAIN.MainInterceptF, PRISAREN_MAIN.MainInterceptL)
            g.FillEllipse(Brushes.Green, P.X - 4, P.Y - 4, 8, 8)
        End If

    End Sub

    Private Function RegressionText() As String

        Dim Result As String = "Lower side: L = " & Format(PRISAREN_MAIN.LSlope, "0.0") & " log10(f) + " & Format(PRISAREN_MAIN.LIntercept, "0.0") & ", r = " & Format(PRISAREN_MAIN.LrPearson, "0.000") & vbCrLf &
            "Upper side: L = " & Format(PRISAREN_MAIN.RSlope, "0.0") & " log10(f) + " & Format(PRISAREN_MAIN.RIntercept, "0.0") & ", r = " & Format(PRISAREN_MAIN.RrPearson, "0.000") & vbCrLf
        If PRISAREN_MAIN.MainInterceptF > 0 Then
            Result = Result & "Crossing: " & Format(PRISAREN_MAIN.MainInterceptF, "0.0") & " Hz, " & Format(PRISAREN_MAIN.MainInterceptL, "0.0") & " dB SPL"
        Else
            Result = Result & "Crossing: not available"
        End If
        Return Result

    End Function

    ''' <summary>
    ''' The signal: a black diamond.
    ''' </summary>
    Private Shared Sub DrawSignalMark(ByVal g As Graphics, ByVal P As PointF)
        g.FillPolygon(Brushes.Black, New PointF() {New PointF(P.X, P.Y - 6), New PointF(P.X + 6, P.Y), New PointF(P.X, P.Y + 6), New PointF(P.X - 6, P.Y)})
    End Sub

    ''' <summary>
    ''' The tip: a blue ring.
    ''' </summary>
    Private Shared Sub DrawTipMark(ByVal g As Graphics, ByVal P As PointF)
        Using TipPen As New Pen(Color.Blue, 2)
            g.DrawEllipse(TipPen, P.X - 6, P.Y - 6, 12, 12)
        End Using
    End Sub

End Class

''' <summary>
''' The axes of the PTC window and of the real-time plot: masker centre frequency on a log axis
''' from FLow to FHigh (Hz), masker level on a linear axis from LLow to LHigh (dB SPL), inside
''' Area of the bitmap.
''' </summary>
Friend Class PTCAxes

    Public ReadOnly Area As Rectangle
    Public ReadOnly FLow, FHigh, LLow, LHigh As Double

    ''' <summary>
    ''' The finer steps between 1 and 2 keep a narrow frequency range numbered.
    ''' </summary>
    Private Shared ReadOnly TickMultipliers() As Double = {1, 1.2, 1.4, 1.6, 1.8, 2, 2.5, 3, 4, 5, 6, 7, 8, 9}
    Private Shared ReadOnly LabelPriority() As Double = {1, 5, 2, 3, 4, 1.2, 1.4, 1.6, 1.8, 2.5, 6, 7, 8, 9}

    ''' <summary>
    ''' A frequency range that is not positive and rising becomes FLow to 2 * FLow (FLow at least 1
    ''' Hz), and a level range that is not rising becomes LLow to LLow + 10.
    ''' </summary>
    Public Sub New(ByVal Area As Rectangle, ByVal FLow As Double, ByVal FHigh As Double, ByVal LLow As Double, ByVal LHigh As Double)
        Me.Area = Area
        If Not FLow > 0 Then FLow = 1
        If Not FHigh > FLow Then FHigh = 2 * FLow
        If Not LHigh > LLow Then LHigh = LLow + 10
        Me.FLow = FLow
        Me.FHigh = FHigh
        Me.LLow = LLow
        Me.LHigh = LHigh
    End Sub

    ''' <summary>
    ''' Position of frequency F (Hz) and level L (dB SPL) in the bitmap. Values far outside the
    ''' axes are held a few thousand pixels away, where the clip hides them.
    ''' </summary>
    Public Function PointOf(ByVal F As Double, ByVal L As Double) As PointF
        Dim X As Double = Area.Left + (Log10(Max(F, 0.000001)) - Log10(FLow)) / (Log10(FHigh) - Log10(FLow)) * Area.Width
        Dim Y As Double = Area.Bottom - (L - LLow) / (LHigh - LLow) * Area.Height
        If Double.IsNaN(X) Then X = Area.Left
        If Double.IsNaN(Y) Then Y = Area.Bottom
        Return New PointF(CSng(Max(-5000, Min(10000, X))), CSng(Max(-5000, Min(10000, Y))))
    End Function

    ''' <summary>
    ''' The frame, grid, ticks, numbers and axis titles. Frequency ticks are at the multipliers in
    ''' TickMultipliers times a power of ten; FLow, FHigh and then the ticks in the order of
    ''' LabelPriority are numbered, each only where its number does not crowd one already written.
    ''' Level ticks are every 10 dB, or every 5 dB on an axis of 50 dB or less.
    ''' </summary>
    Public Sub DrawFrame(ByVal g As Graphics)

        Using AxisFont As New Font("Microsoft Sans Serif", 8.25!), TitleFont As New Font("Microsoft Sans Serif", 9.0!), GridPen As New Pen(Color.Gainsboro, 1)

            Dim Centred As New StringFormat
            Centred.Alignment = StringAlignment.Center

            ' Frequency ticks.
            Dim Numbered As New List(Of Single)
            Dim Labels As New List(Of Double)
            Labels.Add(FLow)
            Labels.Add(FHigh)
            For Each M As Double In LabelPriority
                For K As Integer = CInt(Floor(Log10(FLow))) To CInt(Ceiling(Log10(FHigh)))
                    Dim F As Double = M * 10 ^ K
                    If F > FLow * 1.000001 And F < FHigh / 1.000001 Then Labels.Add(F)
                Next
            Next
            For K As Integer = CInt(Floor(Log10(FLow))) To CInt(Ceiling(Log10(FHigh)))
                For Each M As Double In TickMultipliers
                    Dim F As Double = M * 10 ^ K
                    If F >= FLow / 1.000001 And F <= FHigh * 1.000001 Then
                        Dim X As Single = PointOf(F, LLow).X
                        g.DrawLine(Pens.Black, X, Area.Bottom, X, Area.Bottom + 4)
                    End If
                Next
            Next
            For Each F As Double In Labels
                Dim X As Single = PointOf(F, LLow).X
                Dim Crowded As Boolean = False
                For Each Other As Single In Numbered
                    If Abs(Other - X) < 45 Then Crowded = True
                Next
                If Not Crowded Then
                    Numbered.Add(X)
                    g.DrawLine(GridPen, X, Area.Top, X, Area.Bottom)
                    g.DrawLine(Pens.Black, X, Area.Bottom, X, Area.Bottom + 7)
                    g.DrawString(Format(F, "0.#"), AxisFont, Brushes.Black, X, Area.Bottom + 9, Centred)
                End If
            Next

            ' Level ticks.
            Dim LStep As Double = 10
            If LHigh - LLow <= 50 Then LStep = 5
            Dim Right As New StringFormat
            Right.Alignment = StringAlignment.Far
            Right.LineAlignment = StringAlignment.Center
            For L As Double = Ceiling(LLow / LStep) * LStep To LHigh + 0.000001 Step LStep
                Dim Y As Single = PointOf(FLow, L).Y
                g.DrawLine(GridPen, Area.Left, Y, Area.Right, Y)
                g.DrawLine(Pens.Black, Area.Left - 6, Y, Area.Left, Y)
                g.DrawString(Format(L, "0"), AxisFont, Brushes.Black, Area.Left - 8, Y, Right)
            Next

            g.DrawRectangle(Pens.Black, Area)

            g.DrawString("Masker centre frequency (Hz)", TitleFont, Brushes.Black, Area.Left + Area.Width / 2.0!, Area.Bottom + 27, Centred)
            Dim State As GraphicsState = g.Save()
            g.TranslateTransform(Area.Left - 55, Area.Top + Area.Height / 2.0!)
            g.RotateTransform(-90)
            g.DrawString("Masker level (dB SPL)", TitleFont, Brushes.Black, 0, 0, Centred)
            g.Restore(State)

        End Using

    End Sub

End Class
