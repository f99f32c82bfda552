<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ResponseBox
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ResponseBox))
        Me.StartButton = New System.Windows.Forms.Button
        Me.CanCantHear = New System.Windows.Forms.Button
        Me.IncreasingLabel = New System.Windows.Forms.Label
        Me.DecreasingLabel = New System.Windows.Forms.Label
        Me.StopButton = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'StartButton
        '
        Me.StartButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.StartButton.Location = New System.Drawing.Point(12, 12)
        Me.StartButton.Name = "StartButton"
        Me.StartButton.Size = New System.Drawing.Size(490, 88)
        Me.StartButton.TabIndex = 0
        Me.StartButton.Text = "Start"
        Me.StartButton.UseVisualStyleBackColor = True
        '
        'CanCantHear
        '
        Me.CanCantHear.Enabled = False
        Me.CanCantHear.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!)
        Me.CanCantHear.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CanCantHear.Location = New System.Drawing.Point(12, 136)
        Me.CanCantHear.Name = "CanCantHear"
        Me.CanCantHear.Size = New System.Drawing.Size(490, 160)
        Me.CanCantHear.TabIndex = 1
        Me.CanCantHear.UseVisualStyleBackColor = True
        '
        'IncreasingLabel
        '
        Me.IncreasingLabel.AutoSize = True
        Me.IncreasingLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.IncreasingLabel.Location = New System.Drawing.Point(173, 117)
        Me.IncreasingLabel.Name = "IncreasingLabel"
        Me.IncreasingLabel.Size = New System.Drawing.Size(150, 16)
        Me.IncreasingLabel.TabIndex = 2
        Me.IncreasingLabel.Text = "Increasing noise level ..."
        Me.IncreasingLabel.Visible = False
        '
        'DecreasingLabel
        '
        Me.DecreasingLabel.AutoSize = True
        Me.DecreasingLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.DecreasingLabel.Location = New System.Drawing.Point(182, 301)
        Me.DecreasingLabel.Name = "DecreasingLabel"
        Me.DecreasingLabel.Size = New System.Drawing.Size(158, 16)
        Me.DecreasingLabel.TabIndex = 3
        Me.DecreasingLabel.Text = "Decreasing noise level ..."
        Me.DecreasingLabel.Visible = False
        '
        'StopButton
        '
        Me.StopButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.StopButton.Location = New System.Drawing.Point(11, 11)
        Me.StopButton.Name = "StopButton"
        Me.StopButton.Size = New System.Drawing.Size(490, 88)
        Me.StopButton.TabIndex = 4
        Me.StopButton.Text = "Stop"
        Me.StopButton.UseVisualStyleBackColor = True
        Me.StopButton.Visible = False
        '
        'ResponseBox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(517, 332)
        Me.ControlBox = False
        Me.Controls.Add(Me.StartButton)
        Me.Controls.Add(Me.StopButton)
        Me.Controls.Add(Me.DecreasingLabel)
        Me.Controls.Add(Me.IncreasingLabel)
        Me.Controls.Add(Me.CanCantHear)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(50, 50)
        Me.Name = "ResponseBox"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "PRISAREN:  Response box"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents StartButton As System.Windows.Forms.Button
    Friend WithEvents CanCantHear As System.Windows.Forms.Button
    Friend WithEvents IncreasingLabel As System.Windows.Forms.Label
    Friend WithEvents DecreasingLabel As System.Windows.Forms.Label
    Friend WithEvents StopButton As System.Windows.Forms.Button
End Class
