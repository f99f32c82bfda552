Imports System.Math

''' <summary>
''' The window that plots the run's track while the measurement goes on: the masker level
''' against the masker centre frequency, on the axes of the PTC window. The drawing is kept in a
''' bitmap shown by PlotPictureBox, so a repaint keeps it.
''' </summary>
Public Class PRISARENDrawInRealTime

    Private PlotBitmap As Bitmap
    Private Axes As PTCAxes

    ''' <summary>
    ''' The window only shows the track. On Windows, Show then leaves the response box active, and
    ''' its button keeps the space bar; Mono under X11 was seen to ignore this property.
    ''' </summary>
    Protected Overrides ReadOnly Property ShowWithoutActivation() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' The window sits at the right edge of the screen, 50 pixels from the top; ResponseBox puts
    ''' the response box at (50, 50), on the left.
    ''' </summary>
    Private Sub PRISARENDrawInRealTime_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Location = New Point(Max(0, Screen.PrimaryScreen.WorkingArea.Right - Width - 10), 50)
    End Sub

    ''' <summary>
    ''' Draws the empty frame: masker centre frequency on a log axis from LFrequency to HFrequency,
    ''' and masker level over the levels a run can reach, from the level at volume -10000 to the
    ''' level at volume 0 by ResponseBox's formula L = -(V / (-100) + 12 - 20 * Log10(MeasuredVoltage
    ''' / UZero)), in whole tens of dB. Without a usable MeasuredVoltage and UZero that range is
    ''' 0 to 100 dB. ResponseBox calls this on every turn of its loop: when the frame for these
    ''' values is already drawn it returns at once and keeps the track.
    ''' </summary>
    Public Sub RealTimePlot()

        Dim DBOfFullOutput As Double = 20 * Log10(PRISAREN_MAIN.MeasuredVoltage / PRISAREN_MAIN.UZero)
        Dim LowestL As Double = (-1) * (-10000 / (-100) + 12 - DBOfFullOutput)
        Dim HighestL As Double = (-1) * (0 / (-100) + 12 - DBOfFullOutput)
        If Double.IsNaN(DBOfFullOutput) Or Double.IsInfinity(DBOfFullOutput) Then
            LowestL = 0
            HighestL = 100
        End If
        LowestL = Floor(LowestL / 10) * 10
        HighestL = Ceiling(HighestL / 10) * 10

        If Axes IsNot Nothing AndAlso Axes.FLow = PRISAREN_MAIN.LFrequency AndAlso Axes.FHigh = PRISAREN_MAIN.HFrequency AndAlso Axes.LLow = LowestL AndAlso Axes.LHigh = HighestL Then Return

        Dim W As Integer = PlotPictureBox.ClientSize.Width
        Dim H As Integer = PlotPictureBox.ClientSize.Height
        If W < 300 Or H < 250 Then
            W = 640
            H = 480
        End If
        ' The top strip leaves room for GoToFinalPlotButton.
        Dim Top As Integer = Max(55, GoToFinalPlotButton.Bottom + 12)
        Axes = New PTCAxes(New Rectangle(70, Top, W - 90, H - Top - 55), PRISAREN_MAIN.LFrequency, PRISAREN_MAIN.HFrequency, LowestL, HighestL)

        Dim NewBitmap As New Bitmap(W, H)
        Using g As Graphics = Graphics.FromImage(NewBitmap)
            g.Clear(Color.White)
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            Axes.DrawFrame(g)
            Using TitleFont As New Font("Microsoft Sans Serif", 10.0!, FontStyle.Bold)
                g.DrawString("Masker level during the run", TitleFont, Brushes.Black, GoToFinalPlotButton.Right + 15, 18)
            End Using
        End Using

        PlotPictureBox.Image = NewBitmap
        If PlotBitmap IsNot Nothing Then PlotBitmap.Dispose()
        PlotBitmap = NewBitmap

    End Sub

    ''' <summary>
    ''' Draws the segment from the previous point (f1 Hz, L1 dB SPL) to the new point (f2, L2),
    ''' with a small mark at the new point. A point whose frequency is not above 0 or whose
    ''' values are not numbers is left out.
    ''' </summary>
    Public Sub DrawEllipse1(ByVal f1 As Double, ByVal L1 As Double, ByVal f2 As Double, ByVal L2 As Double)

        If Axes Is Nothing Then RealTimePlot()

        Using g As Graphics = Graphics.FromImage(PlotBitmap)
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            g.SetClip(Axes.Area)
            If IsPlottable(f2, L2) Then
                Dim P2 As PointF = Axes.PointOf(f2, L2)
                If IsPlottable(f1, L1) Then
                    g.DrawLine(Pens.Red, Axes.PointOf(f1, L1), P2)
                End If
                g.FillEllipse(Brushes.DarkRed, P2.X - 1.5!, P2.Y - 1.5!, 3, 3)
            End If
        End Using
        PlotPictureBox.Invalidate()

    End Sub

    Private Shared Function IsPlottable(ByVal f As Double, ByVal L As Double) As Boolean
        Return f > 0 And Not Double.IsInfinity(f) And Not Double.IsNaN(L) And Not Double.IsInfinity(L)
    End Function

    ''' <summary>
    ''' ResponseBox enables the button when the run ends. Setting CloseRealPlot ends its wait, and
    ''' it goes on to save the results and open the PTC window.
    ''' </summary>
    Private Sub GoToFinalPlotButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GoToFinalPlotButton.Click
        PRISAREN_MAIN.CloseRealPlot = True
        Me.Hide()
    End Sub

End Class
