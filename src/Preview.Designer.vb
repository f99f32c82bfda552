<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Preview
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Preview))
        Me.PreviewBackButton = New System.Windows.Forms.Button
        Me.PreviewLabel1 = New System.Windows.Forms.Label
        Me.PreviewLabel2 = New System.Windows.Forms.Label
        Me.PreviewLabel3 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'PreviewBackButton
        '
        Me.PreviewBackButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.PreviewBackButton.Location = New System.Drawing.Point(184, 108)
        Me.PreviewBackButton.Name = "PreviewBackButton"
        Me.PreviewBackButton.Size = New System.Drawing.Size(142, 30)
        Me.PreviewBackButton.TabIndex = 2
        Me.PreviewBackButton.Text = "BACK"
        Me.PreviewBackButton.UseVisualStyleBackColor = True
        '
        'PreviewLabel1
        '
        Me.PreviewLabel1.AutoSize = True
        Me.PreviewLabel1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.PreviewLabel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PreviewLabel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.PreviewLabel1.Location = New System.Drawing.Point(12, 10)
        Me.PreviewLabel1.MaximumSize = New System.Drawing.Size(485, 22)
        Me.PreviewLabel1.MinimumSize = New System.Drawing.Size(485, 22)
        Me.PreviewLabel1.Name = "PreviewLabel1"
        Me.PreviewLabel1.Size = New System.Drawing.Size(485, 22)
        Me.PreviewLabel1.TabIndex = 3
        Me.PreviewLabel1.Text = "Listen to the signal with the masker at the lowest centre frequency  "
        '
        'PreviewLabel2
        '
        Me.PreviewLabel2.AutoSize = True
        Me.PreviewLabel2.BackColor = System.Drawing.Color.WhiteSmoke
        Me.PreviewLabel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PreviewLabel2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.PreviewLabel2.Location = New System.Drawing.Point(12, 43)
        Me.PreviewLabel2.Name = "PreviewLabel2"
        Me.PreviewLabel2.Size = New System.Drawing.Size(485, 22)
        Me.PreviewLabel2.TabIndex = 4
        Me.PreviewLabel2.Text = "Listen to the signal with the masker centred at the signal frequency "
        '
        'PreviewLabel3
        '
        Me.PreviewLabel3.AutoSize = True
        Me.PreviewLabel3.BackColor = System.Drawing.Color.WhiteSmoke
        Me.PreviewLabel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PreviewLabel3.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.PreviewLabel3.Location = New System.Drawing.Point(12, 74)
        Me.PreviewLabel3.MaximumSize = New System.Drawing.Size(485, 22)
        Me.PreviewLabel3.MinimumSize = New System.Drawing.Size(485, 22)
        Me.PreviewLabel3.Name = "PreviewLabel3"
        Me.PreviewLabel3.Size = New System.Drawing.Size(485, 22)
        Me.PreviewLabel3.TabIndex = 5
        Me.PreviewLabel3.Text = "Listen to the signal with the masker at the highest centre frequency"
        '
        'Preview
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(514, 150)
        Me.ControlBox = False
        Me.Controls.Add(Me.PreviewLabel3)
        Me.Controls.Add(Me.PreviewLabel2)
        Me.Controls.Add(Me.PreviewLabel1)
        Me.Controls.Add(Me.PreviewBackButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Preview"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "PRISAREN:  Preview"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PreviewBackButton As System.Windows.Forms.Button
    Friend WithEvents PreviewLabel2 As System.Windows.Forms.Label
    Friend WithEvents PreviewLabel3 As System.Windows.Forms.Label
    Protected Friend WithEvents PreviewLabel1 As System.Windows.Forms.Label

End Class
