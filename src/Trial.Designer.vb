<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Trial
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.SubjectLabel = New System.Windows.Forms.Label()
        Me.SubjectTextBox = New System.Windows.Forms.TextBox()
        Me.EarLabel = New System.Windows.Forms.Label()
        Me.EarTextBox = New System.Windows.Forms.TextBox()
        Me.ThresholdMeasurementLabel = New System.Windows.Forms.Label()
        Me.SignalGroupBox = New System.Windows.Forms.GroupBox()
        Me.LoadSignalButton = New System.Windows.Forms.Button()
        Me.SignalNameLabel = New System.Windows.Forms.Label()
        Me.SignalFrequencyLabel = New System.Windows.Forms.Label()
        Me.SignalFrequencyTextBox = New System.Windows.Forms.TextBox()
        Me.HzLabel1 = New System.Windows.Forms.Label()
        Me.SignalDurationLabel = New System.Windows.Forms.Label()
        Me.SignalDurationTextBox = New System.Windows.Forms.TextBox()
        Me.SLabel1 = New System.Windows.Forms.Label()
        Me.ISILabel = New System.Windows.Forms.Label()
        Me.ISITextBox = New System.Windows.Forms.TextBox()
        Me.SLabel2 = New System.Windows.Forms.Label()
        Me.SignalLevelLabel = New System.Windows.Forms.Label()
        Me.SignalLevelTextBox = New System.Windows.Forms.TextBox()
        Me.dBSPLLabel1 = New System.Windows.Forms.Label()
        Me.NoiseGroupBox = New System.Windows.Forms.GroupBox()
        Me.LoadNoiseButton = New System.Windows.Forms.Button()
        Me.NoiseNameLabel = New System.Windows.Forms.Label()
        Me.LFMaskerLabel = New System.Windows.Forms.Label()
        Me.LowestMaskerFrequencyTextBox = New System.Windows.Forms.TextBox()
        Me.HzLabel3 = New System.Windows.Forms.Label()
        Me.HFMaskerLabel = New System.Windows.Forms.Label()
        Me.HighestMaskerFrequencyTextBox = New System.Windows.Forms.TextBox()
        Me.HzLabel4 = New System.Windows.Forms.Label()
        Me.NoiseDurationLabel = New System.Windows.Forms.Label()
        Me.NoiseDurationTextBox = New System.Windows.Forms.TextBox()
        Me.SLabel3 = New System.Windows.Forms.Label()
        Me.BandwidthLabel = New System.Windows.Forms.Label()
        Me.BandwidthTextBox = New System.Windows.Forms.TextBox()
        Me.HzLabel5 = New System.Windows.Forms.Label()
        Me.SweepDirectionLabel = New System.Windows.Forms.Label()
        Me.SweepDirectionComboBox = New System.Windows.Forms.ComboBox()
        Me.RateNoiseLabel = New System.Windows.Forms.Label()
        Me.NoiseRateTextBox = New System.Windows.Forms.TextBox()
        Me.dBSLabel = New System.Windows.Forms.Label()
        Me.InitialNoiseLevelLabel = New System.Windows.Forms.Label()
        Me.InitialNoiseLevelTextBox = New System.Windows.Forms.TextBox()
        Me.dBSPLLabel2 = New System.Windows.Forms.Label()
        Me.LowPassNoisePresentCheckBox = New System.Windows.Forms.CheckBox()
        Me.TENSPLNoiseCheckBox = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.LBNCutOffFrequencyLabel = New System.Windows.Forms.Label()
        Me.LBNCutOffFrequencyTextBox = New System.Windows.Forms.TextBox()
        Me.LBNHzLabel = New System.Windows.Forms.Label()
        Me.LBNTotalLevelLabel = New System.Windows.Forms.Label()
        Me.LBNTotalLevelTextBox = New System.Windows.Forms.TextBox()
        Me.LBNdBSPLLabel = New System.Windows.Forms.Label()
        Me.TENSPLNoiseParametersGroupBox = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TENLevelTextBox = New System.Windows.Forms.TextBox()
        Me.RichTextBox1 = New System.Windows.Forms.RichTextBox()
        Me.HelpGroupBox = New System.Windows.Forms.GroupBox()
        Me.HelpLabel = New System.Windows.Forms.Label()
        Me.ControlButtonGroupBox = New System.Windows.Forms.GroupBox()
        Me.StartButton = New System.Windows.Forms.Button()
        Me.PrevieWButton = New System.Windows.Forms.Button()
        Me.BACKButton = New System.Windows.Forms.Button()
        Me.SaveInDtataButton = New System.Windows.Forms.Button()
        Me.SaveAsButton = New System.Windows.Forms.Button()
        Me.LoadInDataButton = New System.Windows.Forms.Button()
        Me.SaveConfirmationLabel = New System.Windows.Forms.Label()
        Me.WicherCheckBox = New System.Windows.Forms.CheckBox()
        Me.ValnoroCheckBox = New System.Windows.Forms.CheckBox()
        Me.AdditionalSignalsInOppisiteEarGroupBox = New System.Windows.Forms.GroupBox()
        Me.WicherComboBox = New System.Windows.Forms.ComboBox()
        Me.AddSigsLabel1 = New System.Windows.Forms.Label()
        Me.AddSigSTextBox1 = New System.Windows.Forms.TextBox()
        Me.AddSigsLabel2 = New System.Windows.Forms.Label()
        Me.AddSigsTextBox2 = New System.Windows.Forms.TextBox()
        Me.AddSigsLabel3 = New System.Windows.Forms.Label()
        Me.AddsigsTextBox3 = New System.Windows.Forms.TextBox()
        Me.AddSigsLabel4 = New System.Windows.Forms.Label()
        Me.AddSigsTextBox4 = New System.Windows.Forms.TextBox()
        Me.AddSigsLabel5 = New System.Windows.Forms.Label()
        Me.AddsigsTextBox5 = New System.Windows.Forms.TextBox()
        Me.AddSigsLabel6 = New System.Windows.Forms.Label()
        Me.AddsigsTextBox6 = New System.Windows.Forms.TextBox()
        Me.AddSigsLabel7 = New System.Windows.Forms.Label()
        Me.AddSigsTextBox7 = New System.Windows.Forms.TextBox()
        Me.AWLoadButton = New System.Windows.Forms.Button()
        Me.AWSaveButton = New System.Windows.Forms.Button()
        Me.AWSaveAsButton = New System.Windows.Forms.Button()
        Me.DummyTextBox = New System.Windows.Forms.TextBox()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.GroupBox1.SuspendLayout()
        Me.SignalGroupBox.SuspendLayout()
        Me.NoiseGroupBox.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.TENSPLNoiseParametersGroupBox.SuspendLayout()
        Me.HelpGroupBox.SuspendLayout()
        Me.ControlButtonGroupBox.SuspendLayout()
        Me.AdditionalSignalsInOppisiteEarGroupBox.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.ThresholdMeasurementLabel)
        Me.GroupBox1.Controls.Add(Me.EarTextBox)
        Me.GroupBox1.Controls.Add(Me.EarLabel)
        Me.GroupBox1.Controls.Add(Me.SubjectTextBox)
        Me.GroupBox1.Controls.Add(Me.SubjectLabel)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 32)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(560, 56)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.Text = "Subject"
        '
        'SubjectLabel
        '
        Me.SubjectLabel.AutoSize = True
        Me.SubjectLabel.Location = New System.Drawing.Point(12, 25)
        Me.SubjectLabel.Name = "SubjectLabel"
        Me.SubjectLabel.Size = New System.Drawing.Size(43, 13)
        Me.SubjectLabel.TabIndex = 0
        Me.SubjectLabel.Text = "Subject"
        '
        'SubjectTextBox
        '
        Me.SubjectTextBox.Location = New System.Drawing.Point(80, 22)
        Me.SubjectTextBox.Name = "SubjectTextBox"
        Me.SubjectTextBox.Size = New System.Drawing.Size(200, 20)
        Me.SubjectTextBox.TabIndex = 1
        '
        'EarLabel
        '
        Me.EarLabel.AutoSize = True
        Me.EarLabel.Location = New System.Drawing.Point(300, 25)
        Me.EarLabel.Name = "EarLabel"
        Me.EarLabel.Size = New System.Drawing.Size(77, 13)
        Me.EarLabel.TabIndex = 2
        Me.EarLabel.Text = "Test ear (L/R)"
        '
        'EarTextBox
        '
        Me.EarTextBox.Location = New System.Drawing.Point(410, 22)
        Me.EarTextBox.Name = "EarTextBox"
        Me.EarTextBox.Size = New System.Drawing.Size(40, 20)
        Me.EarTextBox.TabIndex = 3
        '
        'ThresholdMeasurementLabel
        '
        Me.ThresholdMeasurementLabel.AutoSize = True
        Me.ThresholdMeasurementLabel.Location = New System.Drawing.Point(462, 25)
        Me.ThresholdMeasurementLabel.Name = "ThresholdMeasurementLabel"
        Me.ThresholdMeasurementLabel.Size = New System.Drawing.Size(0, 13)
        Me.ThresholdMeasurementLabel.TabIndex = 4
        '
        'SignalGroupBox
        '
        Me.SignalGroupBox.Controls.Add(Me.dBSPLLabel1)
        Me.SignalGroupBox.Controls.Add(Me.SignalLevelTextBox)
        Me.SignalGroupBox.Controls.Add(Me.SignalLevelLabel)
        Me.SignalGroupBox.Controls.Add(Me.SLabel2)
        Me.SignalGroupBox.Controls.Add(Me.ISITextBox)
        Me.SignalGroupBox.Controls.Add(Me.ISILabel)
        Me.SignalGroupBox.Controls.Add(Me.SLabel1)
        Me.SignalGroupBox.Controls.Add(Me.SignalDurationTextBox)
        Me.SignalGroupBox.Controls.Add(Me.SignalDurationLabel)
        Me.SignalGroupBox.Controls.Add(Me.HzLabel1)
        Me.SignalGroupBox.Controls.Add(Me.SignalFrequencyTextBox)
        Me.SignalGroupBox.Controls.Add(Me.SignalFrequencyLabel)
        Me.SignalGroupBox.Controls.Add(Me.SignalNameLabel)
        Me.SignalGroupBox.Controls.Add(Me.LoadSignalButton)
        Me.SignalGroupBox.Location = New System.Drawing.Point(12, 96)
        Me.SignalGroupBox.Name = "SignalGroupBox"
        Me.SignalGroupBox.Size = New System.Drawing.Size(560, 196)
        Me.SignalGroupBox.TabIndex = 1
        Me.SignalGroupBox.Text = "Signal"
        '
        'LoadSignalButton
        '
        Me.LoadSignalButton.Location = New System.Drawing.Point(12, 20)
        Me.LoadSignalButton.Name = "LoadSignalButton"
        Me.LoadSignalButton.Size = New System.Drawing.Size(150, 28)
        Me.LoadSignalButton.TabIndex = 0
        Me.LoadSignalButton.Text = "Load signal"
        Me.LoadSignalButton.UseVisualStyleBackColor = True
        '
        'SignalNameLabel
        '
        Me.SignalNameLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SignalNameLabel.Location = New System.Drawing.Point(175, 24)
        Me.SignalNameLabel.Name = "SignalNameLabel"
        Me.SignalNameLabel.Size = New System.Drawing.Size(370, 22)
        Me.SignalNameLabel.TabIndex = 1
        '
        'SignalFrequencyLabel
        '
        Me.SignalFrequencyLabel.AutoSize = True
        Me.SignalFrequencyLabel.Location = New System.Drawing.Point(12, 65)
        Me.SignalFrequencyLabel.Name = "SignalFrequencyLabel"
        Me.SignalFrequencyLabel.Size = New System.Drawing.Size(100, 13)
        Me.SignalFrequencyLabel.TabIndex = 2
        Me.SignalFrequencyLabel.Text = "Signal frequency"
        '
        'SignalFrequencyTextBox
        '
        Me.SignalFrequencyTextBox.Location = New System.Drawing.Point(290, 62)
        Me.SignalFrequencyTextBox.Name = "SignalFrequencyTextBox"
        Me.SignalFrequencyTextBox.Size = New System.Drawing.Size(90, 20)
        Me.SignalFrequencyTextBox.TabIndex = 3
        '
        'HzLabel1
        '
        Me.HzLabel1.AutoSize = True
        Me.HzLabel1.Location = New System.Drawing.Point(386, 65)
        Me.HzLabel1.Name = "HzLabel1"
        Me.HzLabel1.Size = New System.Drawing.Size(16, 13)
        Me.HzLabel1.TabIndex = 4
        Me.HzLabel1.Text = "Hz"
        '
        'SignalDurationLabel
        '
        Me.SignalDurationLabel.AutoSize = True
        Me.SignalDurationLabel.Location = New System.Drawing.Point(12, 97)
        Me.SignalDurationLabel.Name = "SignalDurationLabel"
        Me.SignalDurationLabel.Size = New System.Drawing.Size(94, 13)
        Me.SignalDurationLabel.TabIndex = 5
        Me.SignalDurationLabel.Text = "Signal duration"
        '
        'SignalDurationTextBox
        '
        Me.SignalDurationTextBox.Location = New System.Drawing.Point(290, 94)
        Me.SignalDurationTextBox.Name = "SignalDurationTextBox"
        Me.SignalDurationTextBox.Size = New System.Drawing.Size(90, 20)
        Me.SignalDurationTextBox.TabIndex = 6
        '
        'SLabel1
        '
        Me.SLabel1.AutoSize = True
        Me.SLabel1.Location = New System.Drawing.Point(386, 97)
        Me.SLabel1.Name = "SLabel1"
        Me.SLabel1.Size = New System.Drawing.Size(10, 13)
        Me.SLabel1.TabIndex = 7
        Me.SLabel1.Text = "s"
        '
        'ISILabel
        '
        Me.ISILabel.AutoSize = True
        Me.ISILabel.Location = New System.Drawing.Point(12, 129)
        Me.ISILabel.Name = "ISILabel"
        Me.ISILabel.Size = New System.Drawing.Size(22, 13)
        Me.ISILabel.TabIndex = 8
        Me.ISILabel.Text = "ISI"
        '
        'ISITextBox
        '
        Me.ISITextBox.Location = New System.Drawing.Point(290, 126)
        Me.ISITextBox.Name = "ISITextBox"
        Me.ISITextBox.Size = New System.Drawing.Size(90, 20)
        Me.ISITextBox.TabIndex = 9
        '
        'SLabel2
        '
        Me.SLabel2.AutoSize = True
        Me.SLabel2.Location = New System.Drawing.Point(386, 129)
        Me.SLabel2.Name = "SLabel2"
        Me.SLabel2.Size = New System.Drawing.Size(10, 13)
        Me.SLabel2.TabIndex = 10
        Me.SLabel2.Text = "s"
        '
        'SignalLevelLabel
        '
        Me.SignalLevelLabel.AutoSize = True
        Me.SignalLevelLabel.Location = New System.Drawing.Point(12, 161)
        Me.SignalLevelLabel.Name = "SignalLevelLabel"
        Me.SignalLevelLabel.Size = New System.Drawing.Size(76, 13)
        Me.SignalLevelLabel.TabIndex = 11
        Me.SignalLevelLabel.Text = "Signal level"
        '
        'SignalLevelTextBox
        '
        Me.SignalLevelTextBox.Location = New System.Drawing.Point(290, 158)
        Me.SignalLevelTextBox.Name = "SignalLevelTextBox"
        Me.SignalLevelTextBox.Size = New System.Drawing.Size(90, 20)
        Me.SignalLevelTextBox.TabIndex = 12
        '
        'dBSPLLabel1
        '
        Me.dBSPLLabel1.AutoSize = True
        Me.dBSPLLabel1.Location = New System.Drawing.Point(386, 161)
        Me.dBSPLLabel1.Name = "dBSPLLabel1"
        Me.dBSPLLabel1.Size = New System.Drawing.Size(40, 13)
        Me.dBSPLLabel1.TabIndex = 13
        Me.dBSPLLabel1.Text = "dB SPL"
        '
        'NoiseGroupBox
        '
        Me.NoiseGroupBox.Controls.Add(Me.dBSPLLabel2)
        Me.NoiseGroupBox.Controls.Add(Me.InitialNoiseLevelTextBox)
        Me.NoiseGroupBox.Controls.Add(Me.InitialNoiseLevelLabel)
        Me.NoiseGroupBox.Controls.Add(Me.dBSLabel)
        Me.NoiseGroupBox.Controls.Add(Me.NoiseRateTextBox)
        Me.NoiseGroupBox.Controls.Add(Me.RateNoiseLabel)
        Me.NoiseGroupBox.Controls.Add(Me.SweepDirectionComboBox)
        Me.NoiseGroupBox.Controls.Add(Me.SweepDirectionLabel)
        Me.NoiseGroupBox.Controls.Add(Me.HzLabel5)
        Me.NoiseGroupBox.Controls.Add(Me.BandwidthTextBox)
        Me.NoiseGroupBox.Controls.Add(Me.BandwidthLabel)
        Me.NoiseGroupBox.Controls.Add(Me.SLabel3)
        Me.NoiseGroupBox.Controls.Add(Me.NoiseDurationTextBox)
        Me.NoiseGroupBox.Controls.Add(Me.NoiseDurationLabel)
        Me.NoiseGroupBox.Controls.Add(Me.HzLabel4)
        Me.NoiseGroupBox.Controls.Add(Me.HighestMaskerFrequencyTextBox)
        Me.NoiseGroupBox.Controls.Add(Me.HFMaskerLabel)
        Me.NoiseGroupBox.Controls.Add(Me.HzLabel3)
        Me.NoiseGroupBox.Controls.Add(Me.LowestMaskerFrequencyTextBox)
        Me.NoiseGroupBox.Controls.Add(Me.LFMaskerLabel)
        Me.NoiseGroupBox.Controls.Add(Me.NoiseNameLabel)
        Me.NoiseGroupBox.Controls.Add(Me.LoadNoiseButton)
        Me.NoiseGroupBox.Location = New System.Drawing.Point(12, 300)
        Me.NoiseGroupBox.Name = "NoiseGroupBox"
        Me.NoiseGroupBox.Size = New System.Drawing.Size(560, 292)
        Me.NoiseGroupBox.TabIndex = 2
        Me.NoiseGroupBox.Text = "Masker"
        '
        'LoadNoiseButton
        '
        Me.LoadNoiseButton.Location = New System.Drawing.Point(12, 20)
        Me.LoadNoiseButton.Name = "LoadNoiseButton"
        Me.LoadNoiseButton.Size = New System.Drawing.Size(150, 28)
        Me.LoadNoiseButton.TabIndex = 0
        Me.LoadNoiseButton.Text = "Load noise"
        Me.LoadNoiseButton.UseVisualStyleBackColor = True
        '
        'NoiseNameLabel
        '
        Me.NoiseNameLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.NoiseNameLabel.Location = New System.Drawing.Point(175, 24)
        Me.NoiseNameLabel.Name = "NoiseNameLabel"
        Me.NoiseNameLabel.Size = New System.Drawing.Size(370, 22)
        Me.NoiseNameLabel.TabIndex = 1
        '
        'LFMaskerLabel
        '
        Me.LFMaskerLabel.AutoSize = True
        Me.LFMaskerLabel.Location = New System.Drawing.Point(12, 65)
        Me.LFMaskerLabel.Name = "LFMaskerLabel"
        Me.LFMaskerLabel.Size = New System.Drawing.Size(226, 13)
        Me.LFMaskerLabel.TabIndex = 2
        Me.LFMaskerLabel.Text = "Lowest centre frequency of the masker"
        '
        'LowestMaskerFrequencyTextBox
        '
        Me.LowestMaskerFrequencyTextBox.Location = New System.Drawing.Point(290, 62)
        Me.LowestMaskerFrequencyTextBox.Name = "LowestMaskerFrequencyTextBox"
        Me.LowestMaskerFrequencyTextBox.Size = New System.Drawing.Size(90, 20)
        Me.LowestMaskerFrequencyTextBox.TabIndex = 3
        '
        'HzLabel3
        '
        Me.HzLabel3.AutoSize = True
        Me.HzLabel3.Location = New System.Drawing.Point(386, 65)
        Me.HzLabel3.Name = "HzLabel3"
        Me.HzLabel3.Size = New System.Drawing.Size(16, 13)
        Me.HzLabel3.TabIndex = 4
        Me.HzLabel3.Text = "Hz"
        '
        'HFMaskerLabel
        '
        Me.HFMaskerLabel.AutoSize = True
        Me.HFMaskerLabel.Location = New System.Drawing.Point(12, 97)
        Me.HFMaskerLabel.Name = "HFMaskerLabel"
        Me.HFMaskerLabel.Size = New System.Drawing.Size(232, 13)
        Me.HFMaskerLabel.TabIndex = 5
        Me.HFMaskerLabel.Text = "Highest centre frequency of the masker"
        '
        'HighestMaskerFrequencyTextBox
        '
        Me.HighestMaskerFrequencyTextBox.Location = New System.Drawing.Point(290, 94)
        Me.HighestMaskerFrequencyTextBox.Name = "HighestMaskerFrequencyTextBox"
        Me.HighestMaskerFrequencyTextBox.Size = New System.Drawing.Size(90, 20)
        Me.HighestMaskerFrequencyTextBox.TabIndex = 6
        '
        'HzLabel4
        '
        Me.HzLabel4.AutoSize = True
        Me.HzLabel4.Location = New System.Drawing.Point(386, 97)
        Me.HzLabel4.Name = "HzLabel4"
        Me.HzLabel4.Size = New System.Drawing.Size(16, 13)
        Me.HzLabel4.TabIndex = 7
        Me.HzLabel4.Text = "Hz"
        '
        'NoiseDurationLabel
        '
        Me.NoiseDurationLabel.AutoSize = True
        Me.NoiseDurationLabel.Location = New System.Drawing.Point(12, 129)
        Me.NoiseDurationLabel.Name = "NoiseDurationLabel"
        Me.NoiseDurationLabel.Size = New System.Drawing.Size(88, 13)
        Me.NoiseDurationLabel.TabIndex = 8
        Me.NoiseDurationLabel.Text = "Noise duration"
        '
        'NoiseDurationTextBox
        '
        Me.NoiseDurationTextBox.Location = New System.Drawing.Point(290, 126)
        Me.NoiseDurationTextBox.Name = "NoiseDurationTextBox"
        Me.NoiseDurationTextBox.Size = New System.Drawing.Size(90, 20)
        Me.NoiseDurationTextBox.TabIndex = 9
        '
        'SLabel3
        '
        Me.SLabel3.AutoSize = True
        Me.SLabel3.Location = New System.Drawing.Point(386, 129)
        Me.SLabel3.Name = "SLabel3"
        Me.SLabel3.Size = New System.Drawing.Size(10, 13)
        Me.SLabel3.TabIndex = 10
        Me.SLabel3.Text = "s"
        '
        'BandwidthLabel
        '
        Me.BandwidthLabel.AutoSize = True
        Me.BandwidthLabel.Location = New System.Drawing.Point(12, 161)
        Me.BandwidthLabel.Name = "BandwidthLabel"
        Me.BandwidthLabel.Size = New System.Drawing.Size(58, 13)
        Me.BandwidthLabel.TabIndex = 11
        Me.BandwidthLabel.Text = "Bandwidth"
        '
        'BandwidthTextBox
        '
        Me.BandwidthTextBox.Location = New System.Drawing.Point(290, 158)
        Me.BandwidthTextBox.Name = "BandwidthTextBox"
        Me.BandwidthTextBox.Size = New System.Drawing.Size(90, 20)
        Me.BandwidthTextBox.TabIndex = 12
        '
        'HzLabel5
        '
        Me.HzLabel5.AutoSize = True
        Me.HzLabel5.Location = New System.Drawing.Point(386, 161)
        Me.HzLabel5.Name = "HzLabel5"
        Me.HzLabel5.Size = New System.Drawing.Size(16, 13)
        Me.HzLabel5.TabIndex = 13
        Me.HzLabel5.Text = "Hz"
        '
        'SweepDirectionLabel
        '
        Me.SweepDirectionLabel.AutoSize = True
        Me.SweepDirectionLabel.Location = New System.Drawing.Point(12, 193)
        Me.SweepDirectionLabel.Name = "SweepDirectionLabel"
        Me.SweepDirectionLabel.Size = New System.Drawing.Size(94, 13)
        Me.SweepDirectionLabel.TabIndex = 14
        Me.SweepDirectionLabel.Text = "Sweep direction"
        '
        'SweepDirectionComboBox
        '
        Me.SweepDirectionComboBox.Items.AddRange(New Object() {"Upward", "Downward"})
        Me.SweepDirectionComboBox.FormattingEnabled = True
        Me.SweepDirectionComboBox.Location = New System.Drawing.Point(290, 190)
        Me.SweepDirectionComboBox.Name = "SweepDirectionComboBox"
        Me.SweepDirectionComboBox.Size = New System.Drawing.Size(120, 21)
        Me.SweepDirectionComboBox.TabIndex = 15
        '
        'RateNoiseLabel
        '
        Me.RateNoiseLabel.AutoSize = True
        Me.RateNoiseLabel.Location = New System.Drawing.Point(12, 225)
        Me.RateNoiseLabel.Name = "RateNoiseLabel"
        Me.RateNoiseLabel.Size = New System.Drawing.Size(160, 13)
        Me.RateNoiseLabel.TabIndex = 16
        Me.RateNoiseLabel.Text = "Rate of noise level change"
        '
        'NoiseRateTextBox
        '
        Me.NoiseRateTextBox.Location = New System.Drawing.Point(290, 222)
        Me.NoiseRateTextBox.Name = "NoiseRateTextBox"
        Me.NoiseRateTextBox.Size = New System.Drawing.Size(90, 20)
        Me.NoiseRateTextBox.TabIndex = 17
        '
        'dBSLabel
        '
        Me.dBSLabel.AutoSize = True
        Me.dBSLabel.Location = New System.Drawing.Point(386, 225)
        Me.dBSLabel.Name = "dBSLabel"
        Me.dBSLabel.Size = New System.Drawing.Size(28, 13)
        Me.dBSLabel.TabIndex = 18
        Me.dBSLabel.Text = "dB/s"
        '
        'InitialNoiseLevelLabel
        '
        Me.InitialNoiseLevelLabel.AutoSize = True
        Me.InitialNoiseLevelLabel.Location = New System.Drawing.Point(12, 257)
        Me.InitialNoiseLevelLabel.Name = "InitialNoiseLevelLabel"
        Me.InitialNoiseLevelLabel.Size = New System.Drawing.Size(118, 13)
        Me.InitialNoiseLevelLabel.TabIndex = 19
        Me.InitialNoiseLevelLabel.Text = "Initial noise level"
        '
        'InitialNoiseLevelTextBox
        '
        Me.InitialNoiseLevelTextBox.Location = New System.Drawing.Point(290, 254)
        Me.InitialNoiseLevelTextBox.Name = "InitialNoiseLevelTextBox"
        Me.InitialNoiseLevelTextBox.Size = New System.Drawing.Size(90, 20)
        Me.InitialNoiseLevelTextBox.TabIndex = 20
        '
        'dBSPLLabel2
        '
        Me.dBSPLLabel2.AutoSize = True
        Me.dBSPLLabel2.Location = New System.Drawing.Point(386, 257)
        Me.dBSPLLabel2.Name = "dBSPLLabel2"
        Me.dBSPLLabel2.Size = New System.Drawing.Size(40, 13)
        Me.dBSPLLabel2.TabIndex = 21
        Me.dBSPLLabel2.Text = "dB SPL"
        '
        'LowPassNoisePresentCheckBox
        '
        Me.LowPassNoisePresentCheckBox.AutoSize = True
        Me.LowPassNoisePresentCheckBox.Location = New System.Drawing.Point(20, 600)
        Me.LowPassNoisePresentCheckBox.Name = "LowPassNoisePresentCheckBox"
        Me.LowPassNoisePresentCheckBox.Size = New System.Drawing.Size(97, 17)
        Me.LowPassNoisePresentCheckBox.TabIndex = 3
        Me.LowPassNoisePresentCheckBox.Text = "Low-pass noise"
        Me.LowPassNoisePresentCheckBox.UseVisualStyleBackColor = True
        Me.LowPassNoisePresentCheckBox.Visible = False
        '
        'TENSPLNoiseCheckBox
        '
        Me.TENSPLNoiseCheckBox.AutoSize = True
        Me.TENSPLNoiseCheckBox.Location = New System.Drawing.Point(200, 600)
        Me.TENSPLNoiseCheckBox.Name = "TENSPLNoiseCheckBox"
        Me.TENSPLNoiseCheckBox.Size = New System.Drawing.Size(48, 17)
        Me.TENSPLNoiseCheckBox.TabIndex = 4
        Me.TENSPLNoiseCheckBox.Text = "TEN"
        Me.TENSPLNoiseCheckBox.UseVisualStyleBackColor = True
        Me.TENSPLNoiseCheckBox.Visible = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.LBNdBSPLLabel)
        Me.GroupBox2.Controls.Add(Me.LBNTotalLevelTextBox)
        Me.GroupBox2.Controls.Add(Me.LBNTotalLevelLabel)
        Me.GroupBox2.Controls.Add(Me.LBNHzLabel)
        Me.GroupBox2.Controls.Add(Me.LBNCutOffFrequencyTextBox)
        Me.GroupBox2.Controls.Add(Me.LBNCutOffFrequencyLabel)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 626)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(560, 92)
        Me.GroupBox2.TabIndex = 5
        Me.GroupBox2.Text = "Low-pass noise parameters"
        Me.GroupBox2.Visible = False
        '
        'LBNCutOffFrequencyLabel
        '
        Me.LBNCutOffFrequencyLabel.AutoSize = True
        Me.LBNCutOffFrequencyLabel.Location = New System.Drawing.Point(12, 27)
        Me.LBNCutOffFrequencyLabel.Name = "LBNCutOffFrequencyLabel"
        Me.LBNCutOffFrequencyLabel.Size = New System.Drawing.Size(166, 13)
        Me.LBNCutOffFrequencyLabel.TabIndex = 0
        Me.LBNCutOffFrequencyLabel.Text = "Low-pass noise cut-off frequency"
        '
        'LBNCutOffFrequencyTextBox
        '
        Me.LBNCutOffFrequencyTextBox.Location = New System.Drawing.Point(290, 24)
        Me.LBNCutOffFrequencyTextBox.Name = "LBNCutOffFrequencyTextBox"
        Me.LBNCutOffFrequencyTextBox.Size = New System.Drawing.Size(90, 20)
        Me.LBNCutOffFrequencyTextBox.TabIndex = 1
        Me.LBNCutOffFrequencyTextBox.Text = "200"
        '
        'LBNHzLabel
        '
        Me.LBNHzLabel.AutoSize = True
        Me.LBNHzLabel.Location = New System.Drawing.Point(386, 27)
        Me.LBNHzLabel.Name = "LBNHzLabel"
        Me.LBNHzLabel.Size = New System.Drawing.Size(20, 13)
        Me.LBNHzLabel.TabIndex = 2
        Me.LBNHzLabel.Text = "Hz"
        '
        'LBNTotalLevelLabel
        '
        Me.LBNTotalLevelLabel.AutoSize = True
        Me.LBNTotalLevelLabel.Location = New System.Drawing.Point(12, 59)
        Me.LBNTotalLevelLabel.Name = "LBNTotalLevelLabel"
        Me.LBNTotalLevelLabel.Size = New System.Drawing.Size(133, 13)
        Me.LBNTotalLevelLabel.TabIndex = 3
        Me.LBNTotalLevelLabel.Text = "Low-pass noise total level"
        '
        'LBNTotalLevelTextBox
        '
        Me.LBNTotalLevelTextBox.Location = New System.Drawing.Point(290, 56)
        Me.LBNTotalLevelTextBox.Name = "LBNTotalLevelTextBox"
        Me.LBNTotalLevelTextBox.Size = New System.Drawing.Size(90, 20)
        Me.LBNTotalLevelTextBox.TabIndex = 4
        Me.LBNTotalLevelTextBox.Text = "30"
        '
        'LBNdBSPLLabel
        '
        Me.LBNdBSPLLabel.AutoSize = True
        Me.LBNdBSPLLabel.Location = New System.Drawing.Point(386, 59)
        Me.LBNdBSPLLabel.Name = "LBNdBSPLLabel"
        Me.LBNdBSPLLabel.Size = New System.Drawing.Size(40, 13)
        Me.LBNdBSPLLabel.TabIndex = 5
        Me.LBNdBSPLLabel.Text = "dB SPL"
        '
        'TENSPLNoiseParametersGroupBox
        '
        Me.TENSPLNoiseParametersGroupBox.Controls.Add(Me.RichTextBox1)
        Me.TENSPLNoiseParametersGroupBox.Controls.Add(Me.TENLevelTextBox)
        Me.TENSPLNoiseParametersGroupBox.Controls.Add(Me.Label1)
        Me.TENSPLNoiseParametersGroupBox.Location = New System.Drawing.Point(12, 726)
        Me.TENSPLNoiseParametersGroupBox.Name = "TENSPLNoiseParametersGroupBox"
        Me.TENSPLNoiseParametersGroupBox.Size = New System.Drawing.Size(560, 150)
        Me.TENSPLNoiseParametersGroupBox.TabIndex = 6
        Me.TENSPLNoiseParametersGroupBox.Text = "TEN parameters"
        Me.TENSPLNoiseParametersGroupBox.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 27)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(128, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "TEN level (dB SPL/ERBN)"
        '
        'TENLevelTextBox
        '
        Me.TENLevelTextBox.Location = New System.Drawing.Point(290, 24)
        Me.TENLevelTextBox.Name = "TENLevelTextBox"
        Me.TENLevelTextBox.ReadOnly = True
        Me.TENLevelTextBox.Size = New System.Drawing.Size(90, 20)
        Me.TENLevelTextBox.TabIndex = 1
        Me.TENLevelTextBox.Text = "33"
        '
        'RichTextBox1
        '
        Me.RichTextBox1.Location = New System.Drawing.Point(12, 54)
        Me.RichTextBox1.Name = "RichTextBox1"
        Me.RichTextBox1.ReadOnly = True
        Me.RichTextBox1.Size = New System.Drawing.Size(536, 84)
        Me.RichTextBox1.TabIndex = 2
        '
        'HelpGroupBox
        '
        Me.HelpGroupBox.Controls.Add(Me.HelpLabel)
        Me.HelpGroupBox.Location = New System.Drawing.Point(590, 32)
        Me.HelpGroupBox.Name = "HelpGroupBox"
        Me.HelpGroupBox.Size = New System.Drawing.Size(398, 120)
        Me.HelpGroupBox.TabIndex = 7
        Me.HelpGroupBox.Text = "Help"
        '
        'HelpLabel
        '
        Me.HelpLabel.Location = New System.Drawing.Point(10, 18)
        Me.HelpLabel.Name = "HelpLabel"
        Me.HelpLabel.Size = New System.Drawing.Size(378, 94)
        Me.HelpLabel.TabIndex = 0
        '
        'ControlButtonGroupBox
        '
        Me.ControlButtonGroupBox.Controls.Add(Me.SaveConfirmationLabel)
        Me.ControlButtonGroupBox.Controls.Add(Me.LoadInDataButton)
        Me.ControlButtonGroupBox.Controls.Add(Me.SaveAsButton)
        Me.ControlButtonGroupBox.Controls.Add(Me.SaveInDtataButton)
        Me.ControlButtonGroupBox.Controls.Add(Me.BACKButton)
        Me.ControlButtonGroupBox.Controls.Add(Me.PrevieWButton)
        Me.ControlButtonGroupBox.Controls.Add(Me.StartButton)
        Me.ControlButtonGroupBox.Location = New System.Drawing.Point(590, 160)
        Me.ControlButtonGroupBox.Name = "ControlButtonGroupBox"
        Me.ControlButtonGroupBox.Size = New System.Drawing.Size(398, 130)
        Me.ControlButtonGroupBox.TabIndex = 8
        '
        'StartButton
        '
        Me.StartButton.Location = New System.Drawing.Point(12, 20)
        Me.StartButton.Name = "StartButton"
        Me.StartButton.Size = New System.Drawing.Size(118, 30)
        Me.StartButton.TabIndex = 0
        Me.StartButton.Text = "Start"
        Me.StartButton.UseVisualStyleBackColor = True
        '
        'PrevieWButton
        '
        Me.PrevieWButton.Location = New System.Drawing.Point(140, 20)
        Me.PrevieWButton.Name = "PrevieWButton"
        Me.PrevieWButton.Size = New System.Drawing.Size(118, 30)
        Me.PrevieWButton.TabIndex = 1
        Me.PrevieWButton.Text = "Preview"
        Me.PrevieWButton.UseVisualStyleBackColor = True
        '
        'BACKButton
        '
        Me.BACKButton.Location = New System.Drawing.Point(268, 20)
        Me.BACKButton.Name = "BACKButton"
        Me.BACKButton.Size = New System.Drawing.Size(118, 30)
        Me.BACKButton.TabIndex = 2
        Me.BACKButton.Text = "BACK"
        Me.BACKButton.UseVisualStyleBackColor = True
        '
        'SaveInDtataButton
        '
        Me.SaveInDtataButton.Location = New System.Drawing.Point(12, 58)
        Me.SaveInDtataButton.Name = "SaveInDtataButton"
        Me.SaveInDtataButton.Size = New System.Drawing.Size(118, 30)
        Me.SaveInDtataButton.TabIndex = 3
        Me.SaveInDtataButton.Text = "Save"
        Me.SaveInDtataButton.UseVisualStyleBackColor = True
        '
        'SaveAsButton
        '
        Me.SaveAsButton.Location = New System.Drawing.Point(140, 58)
        Me.SaveAsButton.Name = "SaveAsButton"
        Me.SaveAsButton.Size = New System.Drawing.Size(118, 30)
        Me.SaveAsButton.TabIndex = 4
        Me.SaveAsButton.Text = "Save As"
        Me.SaveAsButton.UseVisualStyleBackColor = True
        '
        'LoadInDataButton
        '
        Me.LoadInDataButton.Location = New System.Drawing.Point(268, 58)
        Me.LoadInDataButton.Name = "LoadInDataButton"
        Me.LoadInDataButton.Size = New System.Drawing.Size(118, 30)
        Me.LoadInDataButton.TabIndex = 5
        Me.LoadInDataButton.Text = "Load"
        Me.LoadInDataButton.UseVisualStyleBackColor = True
        '
        'SaveConfirmationLabel
        '
        Me.SaveConfirmationLabel.AutoSize = True
        Me.SaveConfirmationLabel.Location = New System.Drawing.Point(12, 100)
        Me.SaveConfirmationLabel.Name = "SaveConfirmationLabel"
        Me.SaveConfirmationLabel.Size = New System.Drawing.Size(0, 13)
        Me.SaveConfirmationLabel.TabIndex = 6
        Me.SaveConfirmationLabel.Visible = False
        '
        'WicherCheckBox
        '
        Me.WicherCheckBox.AutoSize = True
        Me.WicherCheckBox.Location = New System.Drawing.Point(598, 300)
        Me.WicherCheckBox.Name = "WicherCheckBox"
        Me.WicherCheckBox.Size = New System.Drawing.Size(148, 17)
        Me.WicherCheckBox.TabIndex = 9
        Me.WicherCheckBox.Text = "Contralateral stimulation"
        Me.WicherCheckBox.UseVisualStyleBackColor = True
        Me.WicherCheckBox.Visible = False
        '
        'ValnoroCheckBox
        '
        Me.ValnoroCheckBox.AutoSize = True
        Me.ValnoroCheckBox.Location = New System.Drawing.Point(598, 300)
        Me.ValnoroCheckBox.Name = "ValnoroCheckBox"
        Me.ValnoroCheckBox.Size = New System.Drawing.Size(148, 17)
        Me.ValnoroCheckBox.TabIndex = 10
        Me.ValnoroCheckBox.Text = "Contralateral stimulation"
        Me.ValnoroCheckBox.UseVisualStyleBackColor = True
        Me.ValnoroCheckBox.Visible = False
        '
        'AdditionalSignalsInOppisiteEarGroupBox
        '
        Me.AdditionalSignalsInOppisiteEarGroupBox.Controls.Add(Me.AWSaveAsButton)
        Me.AdditionalSignalsInOppisiteEarGroupBox.Controls.Add(Me.AWSaveButton)
        Me.AdditionalSignalsInOppisiteEarGroupBox.Controls.Add(Me.AWLoadButton)
        Me.AdditionalSignalsInOppisiteEarGroupBox.Controls.Add(Me.AddSigsTextBox7)
        Me.AdditionalSignalsInOppisiteEarGroupBox.Controls.Add(Me.AddSigsLabel7)
        Me.AdditionalSignalsInOppisiteEarGroupBox.Controls.Add(Me.AddsigsTextBox6)
        Me.AdditionalSignalsInOppisiteEarGroupBox.Controls.Add(Me.AddSigsLabel6)
        Me.AdditionalSignalsInOppisiteEarGroupBox.Controls.Add(Me.AddsigsTextBox5)
        Me.AdditionalSignalsInOppisiteEarGroupBox.Controls.Add(Me.AddSigsLabel5)
        Me.AdditionalSignalsInOppisiteEarGroupBox.Controls.Add(Me.AddSigsTextBox4)
        Me.AdditionalSignalsInOppisiteEarGroupBox.Controls.Add(Me.AddSigsLabel4)
        Me.AdditionalSignalsInOppisiteEarGroupBox.Controls.Add(Me.AddsigsTextBox3)
        Me.AdditionalSignalsInOppisiteEarGroupBox.Controls.Add(Me.AddSigsLabel3)
        Me.AdditionalSignalsInOppisiteEarGroupBox.Controls.Add(Me.AddSigsTextBox2)
        Me.AdditionalSignalsInOppisiteEarGroupBox.Controls.Add(Me.AddSigsLabel2)
        Me.AdditionalSignalsInOppisiteEarGroupBox.Controls.Add(Me.AddSigSTextBox1)
        Me.AdditionalSignalsInOppisiteEarGroupBox.Controls.Add(Me.AddSigsLabel1)
        Me.AdditionalSignalsInOppisiteEarGroupBox.Controls.Add(Me.WicherComboBox)
        Me.AdditionalSignalsInOppisiteEarGroupBox.Location = New System.Drawing.Point(590, 326)
        Me.AdditionalSignalsInOppisiteEarGroupBox.Name = "AdditionalSignalsInOppisiteEarGroupBox"
        Me.AdditionalSignalsInOppisiteEarGroupBox.Size = New System.Drawing.Size(398, 326)
        Me.AdditionalSignalsInOppisiteEarGroupBox.TabIndex = 11
        Me.AdditionalSignalsInOppisiteEarGroupBox.Text = "Additional signal in the opposite ear"
        Me.AdditionalSignalsInOppisiteEarGroupBox.Visible = False
        '
        'WicherComboBox
        '
        Me.WicherComboBox.Items.AddRange(New Object() {"Band of Noise", "AM Band of Noise", "Pink Noise (band)", "Tone", "AM Tone", "FM Tone"})
        Me.WicherComboBox.FormattingEnabled = True
        Me.WicherComboBox.Location = New System.Drawing.Point(12, 22)
        Me.WicherComboBox.Name = "WicherComboBox"
        Me.WicherComboBox.Size = New System.Drawing.Size(220, 21)
        Me.WicherComboBox.TabIndex = 0
        '
        'AddSigsLabel1
        '
        Me.AddSigsLabel1.AutoSize = True
        Me.AddSigsLabel1.Location = New System.Drawing.Point(12, 61)
        Me.AddSigsLabel1.Name = "AddSigsLabel1"
        Me.AddSigsLabel1.Size = New System.Drawing.Size(64, 13)
        Me.AddSigsLabel1.TabIndex = 1
        Me.AddSigsLabel1.Text = "Parameter 1"
        '
        'AddSigSTextBox1
        '
        Me.AddSigSTextBox1.Location = New System.Drawing.Point(200, 58)
        Me.AddSigSTextBox1.Name = "AddSigSTextBox1"
        Me.AddSigSTextBox1.Size = New System.Drawing.Size(90, 20)
        Me.AddSigSTextBox1.TabIndex = 2
        '
        'AddSigsLabel2
        '
        Me.AddSigsLabel2.AutoSize = True
        Me.AddSigsLabel2.Location = New System.Drawing.Point(12, 93)
        Me.AddSigsLabel2.Name = "AddSigsLabel2"
        Me.AddSigsLabel2.Size = New System.Drawing.Size(64, 13)
        Me.AddSigsLabel2.TabIndex = 3
        Me.AddSigsLabel2.Text = "Parameter 2"
        '
        'AddSigsTextBox2
        '
        Me.AddSigsTextBox2.Location = New System.Drawing.Point(200, 90)
        Me.AddSigsTextBox2.Name = "AddSigsTextBox2"
        Me.AddSigsTextBox2.Size = New System.Drawing.Size(90, 20)
        Me.AddSigsTextBox2.TabIndex = 4
        '
        'AddSigsLabel3
        '
        Me.AddSigsLabel3.AutoSize = True
        Me.AddSigsLabel3.Location = New System.Drawing.Point(12, 125)
        Me.AddSigsLabel3.Name = "AddSigsLabel3"
        Me.AddSigsLabel3.Size = New System.Drawing.Size(64, 13)
        Me.AddSigsLabel3.TabIndex = 5
        Me.AddSigsLabel3.Text = "Parameter 3"
        '
        'AddsigsTextBox3
        '
        Me.AddsigsTextBox3.Location = New System.Drawing.Point(200, 122)
        Me.AddsigsTextBox3.Name = "AddsigsTextBox3"
        Me.AddsigsTextBox3.Size = New System.Drawing.Size(90, 20)
        Me.AddsigsTextBox3.TabIndex = 6
        '
        'AddSigsLabel4
        '
        Me.AddSigsLabel4.AutoSize = True
        Me.AddSigsLabel4.Location = New System.Drawing.Point(12, 157)
        Me.AddSigsLabel4.Name = "AddSigsLabel4"
        Me.AddSigsLabel4.Size = New System.Drawing.Size(64, 13)
        Me.AddSigsLabel4.TabIndex = 7
        Me.AddSigsLabel4.Text = "Parameter 4"
        '
        'AddSigsTextBox4
        '
        Me.AddSigsTextBox4.Location = New System.Drawing.Point(200, 154)
        Me.AddSigsTextBox4.Name = "AddSigsTextBox4"
        Me.AddSigsTextBox4.Size = New System.Drawing.Size(90, 20)
        Me.AddSigsTextBox4.TabIndex = 8
        '
        'AddSigsLabel5
        '
        Me.AddSigsLabel5.AutoSize = True
        Me.AddSigsLabel5.Location = New System.Drawing.Point(12, 189)
        Me.AddSigsLabel5.Name = "AddSigsLabel5"
        Me.AddSigsLabel5.Size = New System.Drawing.Size(64, 13)
        Me.AddSigsLabel5.TabIndex = 9
        Me.AddSigsLabel5.Text = "Parameter 5"
        '
        'AddsigsTextBox5
        '
        Me.AddsigsTextBox5.Location = New System.Drawing.Point(200, 186)
        Me.AddsigsTextBox5.Name = "AddsigsTextBox5"
        Me.AddsigsTextBox5.Size = New System.Drawing.Size(90, 20)
        Me.AddsigsTextBox5.TabIndex = 10
        '
        'AddSigsLabel6
        '
        Me.AddSigsLabel6.AutoSize = True
        Me.AddSigsLabel6.Location = New System.Drawing.Point(12, 221)
        Me.AddSigsLabel6.Name = "AddSigsLabel6"
        Me.AddSigsLabel6.Size = New System.Drawing.Size(64, 13)
        Me.AddSigsLabel6.TabIndex = 11
        Me.AddSigsLabel6.Text = "Parameter 6"
        '
        'AddsigsTextBox6
        '
        Me.AddsigsTextBox6.Location = New System.Drawing.Point(200, 218)
        Me.AddsigsTextBox6.Name = "AddsigsTextBox6"
        Me.AddsigsTextBox6.Size = New System.Drawing.Size(90, 20)
        Me.AddsigsTextBox6.TabIndex = 12
        '
        'AddSigsLabel7
        '
        Me.AddSigsLabel7.AutoSize = True
        Me.AddSigsLabel7.Location = New System.Drawing.Point(12, 253)
        Me.AddSigsLabel7.Name = "AddSigsLabel7"
        Me.AddSigsLabel7.Size = New System.Drawing.Size(64, 13)
        Me.AddSigsLabel7.TabIndex = 13
        Me.AddSigsLabel7.Text = "Parameter 7"
        '
        'AddSigsTextBox7
        '
        Me.AddSigsTextBox7.Location = New System.Drawing.Point(200, 250)
        Me.AddSigsTextBox7.Name = "AddSigsTextBox7"
        Me.AddSigsTextBox7.Size = New System.Drawing.Size(90, 20)
        Me.AddSigsTextBox7.TabIndex = 14
        '
        'AWLoadButton
        '
        Me.AWLoadButton.Location = New System.Drawing.Point(12, 284)
        Me.AWLoadButton.Name = "AWLoadButton"
        Me.AWLoadButton.Size = New System.Drawing.Size(118, 30)
        Me.AWLoadButton.TabIndex = 15
        Me.AWLoadButton.Text = "Load"
        Me.AWLoadButton.UseVisualStyleBackColor = True
        '
        'AWSaveButton
        '
        Me.AWSaveButton.Location = New System.Drawing.Point(140, 284)
        Me.AWSaveButton.Name = "AWSaveButton"
        Me.AWSaveButton.Size = New System.Drawing.Size(118, 30)
        Me.AWSaveButton.TabIndex = 16
        Me.AWSaveButton.Text = "Save"
        Me.AWSaveButton.UseVisualStyleBackColor = True
        '
        'AWSaveAsButton
        '
        Me.AWSaveAsButton.Location = New System.Drawing.Point(268, 284)
        Me.AWSaveAsButton.Name = "AWSaveAsButton"
        Me.AWSaveAsButton.Size = New System.Drawing.Size(118, 30)
        Me.AWSaveAsButton.TabIndex = 17
        Me.AWSaveAsButton.Text = "Save As"
        Me.AWSaveAsButton.UseVisualStyleBackColor = True
        '
        'DummyTextBox
        '
        Me.DummyTextBox.Location = New System.Drawing.Point(590, 660)
        Me.DummyTextBox.Name = "DummyTextBox"
        Me.DummyTextBox.Size = New System.Drawing.Size(20, 20)
        Me.DummyTextBox.TabIndex = 12
        Me.DummyTextBox.Visible = False
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1000, 24)
        Me.MenuStrip1.TabIndex = 13
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpToolStripMenuItem.Text = "Help"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'Trial
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1000, 888)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.DummyTextBox)
        Me.Controls.Add(Me.AdditionalSignalsInOppisiteEarGroupBox)
        Me.Controls.Add(Me.ValnoroCheckBox)
        Me.Controls.Add(Me.WicherCheckBox)
        Me.Controls.Add(Me.ControlButtonGroupBox)
        Me.Controls.Add(Me.HelpGroupBox)
        Me.Controls.Add(Me.TENSPLNoiseParametersGroupBox)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.TENSPLNoiseCheckBox)
        Me.Controls.Add(Me.LowPassNoisePresentCheckBox)
        Me.Controls.Add(Me.NoiseGroupBox)
        Me.Controls.Add(Me.SignalGroupBox)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.Name = "Trial"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "PRISAREN: Trial setup"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.SignalGroupBox.ResumeLayout(False)
        Me.SignalGroupBox.PerformLayout()
        Me.NoiseGroupBox.ResumeLayout(False)
        Me.NoiseGroupBox.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.TENSPLNoiseParametersGroupBox.ResumeLayout(False)
        Me.TENSPLNoiseParametersGroupBox.PerformLayout()
        Me.HelpGroupBox.ResumeLayout(False)
        Me.HelpGroupBox.PerformLayout()
        Me.ControlButtonGroupBox.ResumeLayout(False)
        Me.ControlButtonGroupBox.PerformLayout()
        Me.AdditionalSignalsInOppisiteEarGroupBox.ResumeLayout(False)
        Me.AdditionalSignalsInOppisiteEarGroupBox.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents PrevieWButton As System.Windows.Forms.Button
    Friend WithEvents HelpLabel As System.Windows.Forms.Label
    Friend WithEvents HelpGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents SaveInDtataButton As System.Windows.Forms.Button
    Friend WithEvents LoadInDataButton As System.Windows.Forms.Button
    Friend WithEvents SaveConfirmationLabel As System.Windows.Forms.Label
    Friend WithEvents LowPassNoisePresentCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents LBNTotalLevelLabel As System.Windows.Forms.Label
    Friend WithEvents LBNCutOffFrequencyLabel As System.Windows.Forms.Label
    Friend WithEvents LBNdBSPLLabel As System.Windows.Forms.Label
    Friend WithEvents LBNTotalLevelTextBox As System.Windows.Forms.TextBox
    Friend WithEvents LBNHzLabel As System.Windows.Forms.Label
    Friend WithEvents LBNCutOffFrequencyTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DummyTextBox As System.Windows.Forms.TextBox
    Friend WithEvents WicherCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents WicherComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents AdditionalSignalsInOppisiteEarGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents AddSigSTextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents AddsigsTextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents AddSigsTextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents AddsigsTextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents AddSigsTextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents AddsigsTextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents AddSigsTextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents AddSigsLabel7 As System.Windows.Forms.Label
    Friend WithEvents AddSigsLabel6 As System.Windows.Forms.Label
    Friend WithEvents AddSigsLabel5 As System.Windows.Forms.Label
    Friend WithEvents AddSigsLabel4 As System.Windows.Forms.Label
    Friend WithEvents AddSigsLabel3 As System.Windows.Forms.Label
    Friend WithEvents AddSigsLabel2 As System.Windows.Forms.Label
    Friend WithEvents AWLoadButton As System.Windows.Forms.Button
    Friend WithEvents AddSigsLabel1 As System.Windows.Forms.Label
    Friend WithEvents AWSaveButton As System.Windows.Forms.Button
    Friend WithEvents SaveAsButton As System.Windows.Forms.Button
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents AWSaveAsButton As System.Windows.Forms.Button
    Friend WithEvents TENSPLNoiseParametersGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents RichTextBox1 As System.Windows.Forms.RichTextBox
    Friend WithEvents TENSPLNoiseCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TENLevelTextBox As System.Windows.Forms.TextBox
    Friend WithEvents BACKButton As System.Windows.Forms.Button
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip

End Class
