Partial Class Trial
    Inherits System.Windows.Forms.Form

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
