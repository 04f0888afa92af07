' Declares the fields of a Windows Forms form that is split across partial declarations: menu,
' dialog, status-strip and tab-page controls, plus private state for calibration and result lists.
' Each control field is declared WithEvents, so any method with a Handles clause naming it
' receives that control's events. The remaining fields are plain references that hold Nothing
' until assigned, so code reading them must run after they are set. Before-calibration and
' after-calibration lists are declared as parallel sets with matching suffixes.
Imports Microsoft.Win32
Imports VNAUncertainty.VNAUncertaintySupportModule
Imports CustomFormControls
Imports System.Windows.Forms
Imports System.Xml
Imports PostProcessor
Imports System.Object


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class VNAUncertainty
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents means that assigning a new object to one of these fields moves every
    ''' Handles-bound handler from the old object to the new one.
    ''' </summary>
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents ToolStripProgressBar1 As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolStripSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SaveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveAsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContentsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' The save, open and folder dialogs are kept as fields, so one instance is reused between
    ''' calls and keeps its last settings.
    ''' </summary>
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ContextMenuStrip2 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' A Process held WithEvents can have its Exited or output events bound with Handles; those
    ''' events arrive on a worker thread unless SynchronizingObject is set to a control.
    ''' </summary>
    Friend WithEvents Process1 As System.Diagnostics.Process
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents ContextMenuStrip3 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem9 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OptionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InitializeCalibrationEngineToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CalibrateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SelectResultsDirectoryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' ResultsDirectory is a text box hosted inside a tool strip, so its Text lives in the menu
    ''' rather than on a tab page.
    ''' </summary>
    Friend WithEvents ResultsDirectory As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ReInitializeCalibrationEngineToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' ErrorReportTextBox is a standard TextBox, so its contents are available through its Text
    ''' property.
    ''' </summary>
    Friend WithEvents ErrorReportTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents CalibrationEngine As System.Windows.Forms.ComboBox
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    ''' <summary>
    ''' VNANumberOfPorts is a ComboBox, so its chosen entry is read through SelectedItem or
    ''' SelectedIndex, and SelectedIndex is -1 when nothing is selected.
    ''' </summary>
    Friend WithEvents VNANumberOfPorts As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBoxPort2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBoxPort1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents PanelTP2 As System.Windows.Forms.Panel
    Friend WithEvents PanelTP1 As System.Windows.Forms.Panel
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents GroupBox11 As System.Windows.Forms.GroupBox
    Friend WithEvents OptionsToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' OutsideDLLPath is Public and can be set by callers outside the form, unlike the Private
    ''' DLLPath further down; the two are separate strings.
    ''' </summary>
    Public OutsideDLLPath As String
    ''' <summary>
    ''' These list fields are only declared here and stay Nothing until assigned.
    ''' </summary>
    Private flvDUT As FLV_VariableDetailsList
    Private flvPost As FLV_VariableDetailsList

    Private flvBeforeCalibration As FLV_VariableDetailsList
    Private flvAfterCalibration As FLV_VariableDetailsList
    ''' <summary>
    ''' flvCapacitance is the only field typed FLV_FixedDetailsList; its neighbours use
    ''' FLV_VariableDetailsList.
    ''' </summary>
    Private flvCapacitance As FLV_FixedDetailsList

    ' Before Calibration
    Private flvBeforePMMeasurement As FLV_VariableIconList
    ''' <summary>
    ''' Each field in this block has an after-calibration twin with the same suffix, so adding or
    ''' renaming one means doing the same to its twin.
    ''' </summary>
    Private flvBeforePMEfficiency As FLV_VariableIconList
    Private flvBeforePMAdapter As FLV_VariableIconList
    Private flvBeforePMMismatch As FLV_VariableIconList
    Private flvBeforePM As FLV_VariableIconList
    Private flvBeforeHPRMeasurement As FLV_VariableIconList
    Private flvBeforeHPRAdapter As FLV_VariableIconList
    Private flvBeforeHPRMismatch As FLV_VariableIconList
    Private flvBeforeHPR As FLV_VariableIconList

    ' After Calibration
    Private flvAfterPMMeasurement As FLV_VariableIconList
    ''' <summary>
    ''' These fields mirror the before-calibration block one for one, from Measurement through HPR.
    ''' </summary>
    Private flvAfterPMEfficiency As FLV_VariableIconList
    Private flvAfterPMAdapter As FLV_VariableIconList
    Private flvAfterPMMismatch As FLV_VariableIconList
    Private flvAfterPM As FLV_VariableIconList
    Private flvAfterHPRMeasurement As FLV_VariableIconList
    Private flvAfterHPRAdapter As FLV_VariableIconList
    Private flvAfterHPRMismatch As FLV_VariableIconList
    Private flvAfterHPR As FLV_VariableIconList

    ''' <summary>
    ''' mivChecked is a single MenuItemView reference, so it can point to only one view at a time.
    ''' </summary>
    Private mivChecked As MenuItemView
    Private mySubElements As Object()
    ''' <summary>
    ''' Typed Object, so calling members on it needs late binding or a cast to a concrete type.
    ''' </summary>
    Private myCurrentCalibrationEngine As Object
    ''' <summary>
    ''' Both arrays are declared without bounds and stay Nothing until ReDim or assignment, so
    ''' reading Length before then throws NullReferenceException.
    ''' </summary>
    Private myLengthsNeeded() As Boolean
    Private myPullDownList() As String
    Private DLLPath As String
    ''' <summary>
    ''' ArchiveDoc starts as Nothing, so it must be created or loaded before its nodes are read.
    ''' </summary>
    Private ArchiveDoc As XmlDocument
End Class
