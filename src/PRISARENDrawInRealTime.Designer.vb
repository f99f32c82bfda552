<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PRISARENDrawInRealTime
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GoToFinalPlotButton = New System.Windows.Forms.Button
        Me.PlotPictureBox = New System.Windows.Forms.PictureBox
        CType(Me.PlotPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GoToFinalPlotButton
        '
        Me.GoToFinalPlotButton.Enabled = False
        Me.GoToFinalPlotButton.Location = New System.Drawing.Point(12, 12)
        Me.GoToFinalPlotButton.Name = "GoToFinalPlotButton"
        Me.GoToFinalPlotButton.Size = New System.Drawing.Size(142, 30)
        Me.GoToFinalPlotButton.TabIndex = 0
        Me.GoToFinalPlotButton.Text = "Go to final plot"
        Me.GoToFinalPlotButton.UseVisualStyleBackColor = True
        Me.GoToFinalPlotButton.Visible = False
        '
        'PlotPictureBox
        '
        Me.PlotPictureBox.BackColor = System.Drawing.Color.White
        Me.PlotPictureBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PlotPictureBox.Location = New System.Drawing.Point(0, 0)
        Me.PlotPictureBox.Name = "PlotPictureBox"
        Me.PlotPictureBox.Size = New System.Drawing.Size(640, 480)
        Me.PlotPictureBox.TabIndex = 1
        Me.PlotPictureBox.TabStop = False
        '
        'PRISARENDrawInRealTime
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(640, 480)
        Me.ControlBox = False
        Me.Controls.Add(Me.GoToFinalPlotButton)
        Me.Controls.Add(Me.PlotPictureBox)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PRISARENDrawInRealTime"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "PRISAREN: real-time plot"
        CType(Me.PlotPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GoToFinalPlotButton As System.Windows.Forms.Button
    Friend WithEvents PlotPictureBox As System.Windows.Forms.PictureBox

End Class
