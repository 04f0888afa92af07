' Holds the window's state as fields, each starting at zero, False, Nothing, an empty string or a
' 1-by-1 matrix, and a constructor that builds the designer-defined controls.
Imports Complex_Number_Class
Imports Measurement.ErrorIdentification
Imports Measurement.MeasurementProcesses
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Public CurrentSaveDirectory As String = ""
    Dim MenuFile As String = ""
    Dim DUTName As String
    ''' <summary>
    ''' A new MechanismRepository is made for each DUT that Calculate runs.
    ''' </summary>
    Dim myMechanismRepository As New MechanismRepository
    Public NFreq As Integer = 0
    Public Freq As RealMatrix = New RealMatrix(1, 1, "")
    ''' <summary>
    ''' These three matrices start as Nothing, so any read before they are assigned must check for
    ''' Nothing first.
    ''' </summary>
    Dim ST_Covariances_Embed As RealMatrix = Nothing
    Dim JSigma_Total As RealMatrix = Nothing
    Dim JSigmaBD_Total As RealMatrix = Nothing
    Dim PictureEmbedBlink As Boolean = False
    Dim PictureTransBlink As Boolean = False
    Dim PictureTrans_EmbedBlink As Boolean = False
    Dim PictureShowNow As Boolean = False
    Dim EmbedGo As Boolean = False
    Dim TotalGo As Boolean = False
    Dim SwitchGo As Boolean = False
    Dim STotal() As ComplexMatrix
    Dim PictureCalculate As Boolean = False
    ''' <summary>
    ''' Evaluates to 2.0, since 0.02 times 100 is 2.
    ''' </summary>
    Dim k95 As Double = 0.020000000000000000 * 100
    Dim ST_JSigma_Store() As RealMatrix
    Dim ST_Solution As RealMatrix
    Dim XMAx As Double = 0
    Dim XStep As Double = 0
    Dim FileNameProposal As String = ""

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' InitializeComponent creates the designer's controls, which stay Nothing until this call
    ''' returns.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
