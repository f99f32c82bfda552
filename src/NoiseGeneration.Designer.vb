<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NoiseGeneration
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(NoiseGeneration))
        Me.NoiseCalculation = New System.Windows.Forms.ProgressBar
        Me.SuspendLayout()
        '
        'NoiseCalculation
        '
        Me.NoiseCalculation.Location = New System.Drawing.Point(0, 0)
        Me.NoiseCalculation.Name = "NoiseCalculation"
        Me.NoiseCalculation.Size = New System.Drawing.Size(504, 23)
        Me.NoiseCalculation.TabIndex = 2
        '
        'NoiseGeneration
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(503, 24)
        Me.ControlBox = False
        Me.Controls.Add(Me.NoiseCalculation)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(100, 100)
        Me.Name = "NoiseGeneration"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Noise  calculation and saving  noise   file  in   progress.  Please  wait  . . ." & _
            ""
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents NoiseCalculation As System.Windows.Forms.ProgressBar
End Class
