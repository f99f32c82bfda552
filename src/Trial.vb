' Declares the controls of a Windows Forms window as fields of this partial class: group boxes,
' labels, text boxes, buttons, a combo box and a file dialog. Every field is WithEvents, so a
' method of this class that names a field in a Handles clause is wired to that control's events.
' Assigning a new control to the field moves that wiring to the new control. Each field stays
' Nothing until some code assigns a control to it.
Option Explicit On
Option Strict On

Imports CoreAudioApi
Imports Microsoft.VisualBasic.FileIO
Imports System
Imports System.Drawing
Imports System.Windows.Forms

Partial Public Class Trial
    Inherits System.Windows.Forms.Form

#Region " Member Variables "
    ''' <summary>
    ''' Friend fields like this one can be reached from any code in the same assembly, not only from
    ''' this form.
    ''' </summary>
    Friend WithEvents NoiseGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents ControlButtonGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents ISILabel As System.Windows.Forms.Label
    Friend WithEvents SignalDurationLabel As System.Windows.Forms.Label
    ''' <summary>
    ''' Under Option Strict On, the Text of this and every other text box is a String and must be
    ''' converted explicitly, for example with CDbl, before arithmetic.
    ''' </summary>
    Friend WithEvents SignalLevelTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ISITextBox As System.Windows.Forms.TextBox
    Friend WithEvents SignalDurationTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SignalFrequencyTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SignalLevelLabel As System.Windows.Forms.Label
    Friend WithEvents HzLabel1 As System.Windows.Forms.Label
    Friend WithEvents dBSPLLabel1 As System.Windows.Forms.Label
    Friend WithEvents SLabel2 As System.Windows.Forms.Label
    Friend WithEvents SLabel1 As System.Windows.Forms.Label
    Friend WithEvents ThresholdMeasurementLabel As System.Windows.Forms.Label
    ''' <summary>
    ''' The dialog shows nothing until ShowDialog is called, after which the chosen path is read
    ''' from FileName.
    ''' </summary>
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    ''' <summary>
    ''' Unlike its neighbours, this group box is Public, so code outside the assembly can reach it
    ''' through a Trial instance.
    ''' </summary>
    Public WithEvents SignalGroupBox As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Private, so only code inside Trial can reach this label.
    ''' </summary>
    Private WithEvents SignalFrequencyLabel As System.Windows.Forms.Label
    Friend WithEvents LoadSignalButton As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox

    Friend WithEvents SubjectLabel As System.Windows.Forms.Label
    Friend WithEvents SubjectTextBox As System.Windows.Forms.TextBox
    Friend WithEvents EarLabel As System.Windows.Forms.Label
    Friend WithEvents EarTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SignalNameLabel As System.Windows.Forms.Label
    Friend WithEvents LoadNoiseButton As System.Windows.Forms.Button
    Friend WithEvents SweepDirectionLabel As System.Windows.Forms.Label
    Friend WithEvents BandwidthLabel As System.Windows.Forms.Label
    Friend WithEvents NoiseDurationLabel As System.Windows.Forms.Label
    Friend WithEvents HFMaskerLabel As System.Windows.Forms.Label
    Friend WithEvents LFMaskerLabel As System.Windows.Forms.Label
    Friend WithEvents InitialNoiseLevelLabel As System.Windows.Forms.Label
    Friend WithEvents RateNoiseLabel As System.Windows.Forms.Label
    Friend WithEvents dBSLabel As System.Windows.Forms.Label
    Friend WithEvents dBSPLLabel2 As System.Windows.Forms.Label
    Friend WithEvents SLabel3 As System.Windows.Forms.Label
    Friend WithEvents HzLabel5 As System.Windows.Forms.Label
    Friend WithEvents HzLabel4 As System.Windows.Forms.Label
    Friend WithEvents HzLabel3 As System.Windows.Forms.Label
    Friend WithEvents InitialNoiseLevelTextBox As System.Windows.Forms.TextBox
    Friend WithEvents NoiseRateTextBox As System.Windows.Forms.TextBox
    Friend WithEvents BandwidthTextBox As System.Windows.Forms.TextBox
    Friend WithEvents NoiseDurationTextBox As System.Windows.Forms.TextBox
    Friend WithEvents HighestMaskerFrequencyTextBox As System.Windows.Forms.TextBox
    Friend WithEvents LowestMaskerFrequencyTextBox As System.Windows.Forms.TextBox
    ''' <summary>
    ''' SelectedItem returns an Object, so Option Strict requires a cast before the selection is
    ''' used as text.
    ''' </summary>
    Friend WithEvents SweepDirectionComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents NoiseNameLabel As System.Windows.Forms.Label
    Friend WithEvents StartButton As System.Windows.Forms.Button

#End Region


End Class
