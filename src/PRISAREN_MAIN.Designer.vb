<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PRISAREN_MAIN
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PRISAREN_MAIN))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.SettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NewTrialToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ThresholdToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.QUITToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReadOutFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OptionsToolStripMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.AWToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RTPToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TENToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LowPassNoiseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NonToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.FS48000ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FS96000HzToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SettingsToolStripMenuItem, Me.NewTrialToolStripMenuItem, Me.ThresholdToolStripMenuItem, Me.AboutToolStripMenuItem, Me.HelpToolStripMenuItem, Me.QUITToolStripMenuItem, Me.ReadOutFileToolStripMenuItem, Me.OptionsToolStripMenu})
        resources.ApplyResources(Me.MenuStrip1, "MenuStrip1")
        Me.MenuStrip1.Name = "MenuStrip1"
        '
        'SettingsToolStripMenuItem
        '
        Me.SettingsToolStripMenuItem.Name = "SettingsToolStripMenuItem"
        resources.ApplyResources(Me.SettingsToolStripMenuItem, "SettingsToolStripMenuItem")
        '
        'NewTrialToolStripMenuItem
        '
        Me.NewTrialToolStripMenuItem.Name = "NewTrialToolStripMenuItem"
        resources.ApplyResources(Me.NewTrialToolStripMenuItem, "NewTrialToolStripMenuItem")
        '
        'ThresholdToolStripMenuItem
        '
        Me.ThresholdToolStripMenuItem.Name = "ThresholdToolStripMenuItem"
        resources.ApplyResources(Me.ThresholdToolStripMenuItem, "ThresholdToolStripMenuItem")
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        resources.ApplyResources(Me.AboutToolStripMenuItem, "AboutToolStripMenuItem")
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        resources.ApplyResources(Me.HelpToolStripMenuItem, "HelpToolStripMenuItem")
        '
        'QUITToolStripMenuItem
        '
        Me.QUITToolStripMenuItem.Name = "QUITToolStripMenuItem"
        resources.ApplyResources(Me.QUITToolStripMenuItem, "QUITToolStripMenuItem")
        '
        'ReadOutFileToolStripMenuItem
        '
        Me.ReadOutFileToolStripMenuItem.Name = "ReadOutFileToolStripMenuItem"
        resources.ApplyResources(Me.ReadOutFileToolStripMenuItem, "ReadOutFileToolStripMenuItem")
        '
        'OptionsToolStripMenu
        '
        Me.OptionsToolStripMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AWToolStripMenuItem, Me.RTPToolStripMenuItem, Me.TENToolStripMenuItem, Me.LowPassNoiseToolStripMenuItem, Me.NonToolStripMenuItem, Me.ToolStripMenuItem3, Me.FS48000ToolStripMenuItem, Me.FS96000HzToolStripMenuItem})
        Me.OptionsToolStripMenu.Name = "OptionsToolStripMenu"
        resources.ApplyResources(Me.OptionsToolStripMenu, "OptionsToolStripMenu")
        '
        'AWToolStripMenuItem
        '
        Me.AWToolStripMenuItem.Name = "AWToolStripMenuItem"
        resources.ApplyResources(Me.AWToolStripMenuItem, "AWToolStripMenuItem")
        '
        'RTPToolStripMenuItem
        '
        Me.RTPToolStripMenuItem.Name = "RTPToolStripMenuItem"
        resources.ApplyResources(Me.RTPToolStripMenuItem, "RTPToolStripMenuItem")
        '
        'TENToolStripMenuItem
        '
        Me.TENToolStripMenuItem.Name = "TENToolStripMenuItem"
        resources.ApplyResources(Me.TENToolStripMenuItem, "TENToolStripMenuItem")
        '
        'LowPassNoiseToolStripMenuItem
        '
        Me.LowPassNoiseToolStripMenuItem.Name = "LowPassNoiseToolStripMenuItem"
        resources.ApplyResources(Me.LowPassNoiseToolStripMenuItem, "LowPassNoiseToolStripMenuItem")
        '
        'NonToolStripMenuItem
        '
        Me.NonToolStripMenuItem.Name = "NonToolStripMenuItem"
        resources.ApplyResources(Me.NonToolStripMenuItem, "NonToolStripMenuItem")
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        resources.ApplyResources(Me.ToolStripMenuItem3, "ToolStripMenuItem3")
        '
        'FS48000ToolStripMenuItem
        '
        Me.FS48000ToolStripMenuItem.Name = "FS48000ToolStripMenuItem"
        resources.ApplyResources(Me.FS48000ToolStripMenuItem, "FS48000ToolStripMenuItem")
        '
        'FS96000HzToolStripMenuItem
        '
        Me.FS96000HzToolStripMenuItem.Name = "FS96000HzToolStripMenuItem"
        resources.ApplyResources(Me.FS96000HzToolStripMenuItem, "FS96000HzToolStripMenuItem")
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.InactiveCaption
        Me.Panel1.BackgroundImage = My.Resources.Resources.PICT0040
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'PRISAREN_MAIN
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ControlBox = False
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MinimizeBox = False
        Me.Name = "PRISAREN_MAIN"
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents SettingsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ThresholdToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents QUITToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NewTrialToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ReadOutFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OptionsToolStripMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NonToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AWToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RTPToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TENToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FS48000ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FS96000HzToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LowPassNoiseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
