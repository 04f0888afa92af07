Imports System
Imports Microsoft.Win32
Imports System.ComponentModel
Imports System.IO
Imports System.Math
Imports Complex_Number_Class
Imports System.Windows.Forms
Imports System.Drawing
Imports CC = ZedGraph.Chart
Imports CustomFormControls
Imports System.Xml
Imports System.Diagnostics

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Measurement
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' The components container is Nothing when the designer added no components. When
            ' disposing is False the call comes from finalization, so other managed objects must
            ' not be touched.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' This sits in Finally so the base form still releases its window handle and controls
            ' even if disposing the component container throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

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
    Friend WithEvents Process1 As System.Diagnostics.Process
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents ContextMenuStrip3 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem9 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MeasurementName As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents CalculateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PlotToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveAllToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents NPortsTextBox As TextBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents PlotTypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents SParamSelectComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ZedGraphControl1 As ZedGraph.ZedGraphControl
    Friend WithEvents SaveAsVNADefinitionsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SelectCurvesComboBox As ComboBox
    Friend WithEvents MonteCarloOptionsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ConfidenceToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ConfidenceLimit As ToolStripTextBox

#Region " -------------------------- Global Declarations ------------------------------ "

    ''' <summary>
    ''' This starts True, so any handler that checks it does nothing until it is set to False.
    ''' </summary>
    Private SuspendChangeHandler As Boolean = True
    Dim CurrentSaveDirectory As String = ""
    Dim MenuFile As String = ""
    Dim mySuspendPlotting As Boolean = False            ' used to temporarily stop plotting after edits.
    Dim flvPerturbedSParams As FLV_VariableDetailsListMeas   ' instance of FastListView class
    Dim flvMonteCarloPerturbedSParams As FLV_VariableDetailsList   ' instance of FastListView class
    Dim flvMeasSParams As FLV_FixedDetailsList   ' instance of FastListView class
    Dim flvMeasurementConditions As FLV_FixedDetailsList   ' instance of FastListView class
    ''' <summary>
    ''' VB array bounds are inclusive, so this holds 44 entries, indexed 0 to 43.
    ''' </summary>
    Dim FileExtensionsDUT(43) As String  ' array with the file extensions

    Dim myComplexNCols As Integer = 0 ' Tells us whether we have VNA definitions available
    ''' <summary>
    ''' This is Nothing until an archive document is loaded, so searches in it must check for
    ''' Nothing first.
    ''' </summary>
    Dim ArchiveDoc As XmlDocument = Nothing ' to help us search the Archive for the .s2p file at ProvenanceStrings(16)
    Dim SmallValues As Boolean = False  ' If the data are very small, we will ask the user
    ''' <summary>
    ''' This starts with a single slot at index 0. It must be resized before more than one file name
    ''' can be stored.
    ''' </summary>
    Dim myTempFileName(0) As String    ' Temporarily saves the filenames in the xml file in order to sort in ascending order and reassign them to the array properly after sorting in ascending order
    ''' <summary>
    ''' This starts with a single slot at index 0, like myTempFileName. The two arrays are sorted
    ''' and reassigned together, so they must stay the same length.
    ''' </summary>
    Dim myTempFileElement(0) As XmlNode   ' Temporarily saves the MeasSparam elemnts in order to re-assign them to the xml file after sorting the fileNames in ascending order.
    Dim FirstSaveIndividualIndices As Boolean = True ' Set this first time we save all files, and then make them identical, so they all have identical index files when we duplicate the same ports or change the port, but wish to save files with the same frequency index sets.
    ''' <summary>
    ''' This stays Nothing until a template is assigned, so code that reads it must check for
    ''' Nothing first.
    ''' </summary>
    Dim myMDIFtemplate As MDIF = Nothing

    Dim SplitContainer2_SplitterDistance As Integer = 0, GroupBox2Width As Integer = 246 ' Keeping track of these so we can restore same dimensions after reopening.

#End Region

#Region " ------------------------------------ Event Parameters -------------------------------------------- "

    Private _ShowSymbols As Boolean = False
    Private NColors As Integer = -1, NTypes As Integer = -1 ' for keeping track, so we don't duplicate.  Set to -1 so zeroth array value is "used."

    Private SmithChartPlot As Boolean = False
    Private Frequencies As RealMatrix ' Used to determine which plot points to display as red diamonds as a function of frequency.
    Private IFreq As Integer = 1  ' the desired starting frequency for the sensitivity plots.  Updated from the cursor location in a smith chart display.

#End Region

#Region " --------------------------  Confidence Limit and Number of Resamples ------------------------ "

    Dim myConfidenceLimit As String = ""
    Dim SupressPlotting As Boolean = False

#End Region

    ''' <summary>
    ''' The label repeats the unit text in X_Axis_Units. Changing one without the other leaves the
    ''' axis title and the unit string out of step.
    ''' </summary>
    Private X_Axis_Label As String = "Frequency (GHz)"
    Private X_Axis_Units As String = "GHz"

    ''' <summary>
    ''' InitializeComponent creates every control declared above. Any code added here that touches a
    ''' control must come after this call, or it will meet a Nothing reference.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
