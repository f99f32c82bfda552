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
        Me.SuspendLayout()
        '
        'GoToFinalPlotButton
        '
        Me.GoToFinalPlotButton.Location = New System.Drawing.Point(12, 12)
        Me.GoToFinalPlotButton.Name = "GoToFinalPlotButton"
        Me.GoToFinalPlotButton.Size = New System.Drawing.Size(142, 30)
        Me.GoToFinalPlotButton.TabIndex = 0
        Me.GoToFinalPlotButton.Text = "Go to final plot"
        Me.GoToFinalPlotButton.UseVisualStyleBackColor = True
        '
        'PRISARENDrawInRealTime
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 600)
        Me.Controls.Add(Me.GoToFinalPlotButton)
        Me.Name = "PRISARENDrawInRealTime"
        Me.Text = "PRISAREN: real-time plot"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GoToFinalPlotButton As System.Windows.Forms.Button

End Class
