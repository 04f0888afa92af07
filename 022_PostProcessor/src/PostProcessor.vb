' Declares a Windows Forms window and the fields behind it: a menu strip, a status strip with a
' progress bar, open, save and folder dialogs, a Process, combo boxes, text boxes, and many
' menu-hosted text boxes whose names suggest frequency, time and convergence settings. The
' constructor calls InitializeComponent, and Dispose releases the designer's component container
' before the base form tears itself down. Every control field is declared WithEvents, so any
' Handles clause on a field follows the new object whenever that field is reassigned. The private
' fields at the end hold window state such as flags, folder and file strings, an XML document and
' one-slot arrays, all starting empty, False or Nothing.
Option Explicit On

Imports System.ComponentModel
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class PostProcessor
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code"

    ''' <summary>
    ''' Calls InitializeComponent, the designer's setup routine, so the controls are in place by the
    ''' time the constructor returns; code that reads a control field should not run before this
    ''' call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes sure MyBase.Dispose still runs even if disposing the component
        ' container throws, so the form's own window handle is always released.
        Try
            ' When disposing is False the call comes from the finalizer, and other managed objects
            ' must not be touched then; components can also be Nothing if no component was ever
            ' added to it.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base class releases the form's own resources last, after the child component
            ' container.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each WithEvents field makes Visual Basic wrap the field in a property, which unhooks
    ''' Handles-bound handlers from the old object and hooks them onto the new one on every
    ''' assignment.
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
    Friend WithEvents toolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContentsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ContextMenuStrip2 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' A System.Diagnostics.Process declared WithEvents; its Exited event is raised only when
    ''' EnableRaisingEvents is True on the instance.
    ''' </summary>
    Friend WithEvents Process1 As System.Diagnostics.Process
    Friend WithEvents ContextMenuStrip3 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem9 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents ModelName As System.Windows.Forms.TextBox
    Friend WithEvents ModelGroup As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ModelType As System.Windows.Forms.ComboBox
    Friend WithEvents CalculateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SelectResultsDirectory As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents ModelDescription As System.Windows.Forms.TextBox
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CalibrateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FrequenciesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StartGHzToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' ToolStripTextBox.Text is a plain string, so any numeric value typed here must be parsed by
    ''' whatever reads it, and text that is empty or not a number has to be handled there.
    ''' </summary>
    Friend WithEvents StartFrequency As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents StopGHzToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StopFrequency As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents StepGHzToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StepFrequency As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ModelOrigin As System.Windows.Forms.ComboBox
    Friend WithEvents ResultsDirectory As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents SelectNumberOfMonteCarloSimulationsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Like the other ToolStripTextBox fields, this holds text rather than a number, so a count
    ''' entered here is only a string until something parses it.
    ''' </summary>
    Friend WithEvents NumberMonteCarloSimulations As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ErrorReportTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ViewErrorListToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents SetEpsEffEstimateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RealPartToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EpsEffR As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ImagPartToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EpsEffI As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents UserTextInput As System.Windows.Forms.TextBox
    Friend WithEvents UserTextInputLabel As System.Windows.Forms.Label
    Friend WithEvents MultipleMeasurements As System.Windows.Forms.GroupBox
    Friend WithEvents SetTimesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StartnsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StartTime As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents StopnsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StopTime As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents StepnsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StepTime As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Binary As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents InterpolationMethodToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' A ToolStripComboBox hosted in a menu; its selected item is read the same way as a normal
    ''' ComboBox.
    ''' </summary>
    Friend WithEvents MagnitudePhaseInterpolationMethod As System.Windows.Forms.ToolStripComboBox
    ''' <summary>
    ''' A plain CheckBox; its Checked value is separate from any checked state on a
    ''' ToolStripMenuItem.
    ''' </summary>
    Friend WithEvents getAllMultipleMeasurementsAtOnceCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents DescriptionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SavemeasFilesInSubdirectories As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SupressSensitivityAnalysis As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MatLabToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CreateMatLabTemplateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddToInputListToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveFileDialog2 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents MatLabHelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RunMatLabPostProcessor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CloseCalculators As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DoNotRecalculateExistingResultsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CurrentMatLabVersionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripTextBox2 As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents SelectMatLabPostProcessorToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OneMultipleinputItemAtATimeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AllMultipleinputItemsAtOnceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RunCalculationsInParallel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ResidualsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GaussianLimitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GaussianLimit As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ConvergenceCriteriaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GradientStoppingConditionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GradientStoppingCondition As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents NormStoppingConditionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NormStoppingCondition As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents DeltaXStoppingConditionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeltaxStoppingCondition As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ExperimentNameToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExperimentName As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents MaximumNumberOfIterationsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents maxits As System.Windows.Forms.ToolStripTextBox
    ''' <summary>
    ''' A ToolStripMenuItem's Checked state toggles on click only when CheckOnClick is set;
    ''' otherwise a handler has to set it.
    ''' </summary>
    Friend WithEvents EstimateUncertaintyFromResiduals As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' Starts True, so this flag is already set while the form is being built, before any code
    ''' clears it.
    ''' </summary>
    Private SuspendChangeHandler As Boolean = True
    ''' <summary>
    ''' Starts as an empty string rather than Nothing, so a string comparison or a Length check on
    ''' it works before anything is assigned.
    ''' </summary>
    Private CurrentSaveDirectory As String = ""
    Private MenuFile As String = ""
    Private MatLabInstructions As String = ""
    ''' <summary>
    ''' Starts True, while the matching instruction string starts empty.
    ''' </summary>
    Private MatLabInstructionsShow As Boolean = True

    ''' <summary>
    ''' These three custom control fields are not declared WithEvents, so no Handles clause can bind
    ''' to them, and they stay Nothing until assigned.
    ''' </summary>
    Private flvHorizFiles As CustomFormControls.FLV_FixedDetailsList
    Private flvMultipleMeasurements As CustomFormControls.FLV_VariableDetailsList
    Private mivChecked As CustomFormControls.MenuItemView
    ''' <summary>
    ''' A Dim at class level is Private by default in a class; this starts as Nothing, not as an
    ''' empty string, so string methods called on it before assignment would throw.
    ''' </summary>
    Dim DLLPath As String = Nothing
    ''' <summary>
    ''' Typed as Object, so the members it is used through are resolved at run time and not checked
    ''' by the compiler.
    ''' </summary>
    Private MyModel1 As Object = Nothing
    ''' <summary>
    ''' Dim at class scope, so this is a private field; it starts True while the flag below starts
    ''' False.
    ''' </summary>
    Dim myAskIfNotComplete As Boolean = True
    Dim mySuppressFurtherErrors As Boolean = False
    ''' <summary>
    ''' No XmlDocument exists until one is assigned here; any use before then sees Nothing.
    ''' </summary>
    Private ArchiveDoc As Xml.XmlDocument = Nothing
    ''' <summary>
    ''' In Visual Basic the number in parentheses is the upper bound, so this array has one element,
    ''' index 0, which starts as Nothing.
    ''' </summary>
    Private myTempFileName(0) As String
    ''' <summary>
    ''' Declared with the same upper bound 0 as myTempFileName, giving one element at index 0,
    ''' initially Nothing; a ReDim Preserve is needed to grow either array without losing contents.
    ''' </summary>
    Private myTempFileElement(0) As Xml.XmlNode
    ''' <summary>
    ''' Starts False, so this flag stays cleared until some code sets it.
    ''' </summary>
    Private OKtoRun As Boolean = False
    ''' <summary>
    ''' Also starts False; like the fields above it, this is per-instance state reset each time a
    ''' new form is constructed.
    ''' </summary>
    Private runAndClose As Boolean = False

#End Region

End Class
