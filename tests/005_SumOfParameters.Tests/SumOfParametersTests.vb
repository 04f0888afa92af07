Imports System.Reflection

Public Class SumOfParametersTests
    Implements IDisposable
    Private Const Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
    ' Not under the temporary folder: the program asks before saving a menu there.
    Private ReadOnly Dir As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SP" & Guid.NewGuid().ToString("N"))
    Private ReadOnly Form As New Global.SumOfParameters.SumOfParameters

    ''' <summary>The form with a.parameter (2.5 mm) and b.parameter (4 cm) added through File ▸ Add files.</summary>
    Public Sub New()
        Directory.CreateDirectory(Dir)
        Form.Show()
        ' The dialogs start in the test folder (Mono's remembered folder may be gone).
        Ctl(Of FileDialog)("OpenFileDialog1").InitialDirectory = Dir
        Ctl(Of FileDialog)("SaveFileDialog1").InitialDirectory = Dir
        For Each p In {ParameterFile("a", "2.5", 2), ParameterFile("b", "4", 1)}
            Answer({p}, Sub() Item("AddFilesToolStripMenuItem").PerformClick())
        Next
        Ctl(Of TextBox)("TextExpression").Text = "{a}+2*{b}"
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Form.Close()
        Directory.Delete(Dir, True)
    End Sub

    Private Function ParameterFile(Name As String, Value As String, UnitsIndex As Integer) As String
        Dim FileName = Path.Combine(Dir, Name & ".parameter")
        File.WriteAllText(FileName, "<Parameter><MenuStripTextBoxes><UpperGaussianLimit Text=""3.0""/><LowerGaussianLimit Text=""3.0""/></MenuStripTextBoxes>" &
            "<MenuStripItems><OverrideUniqueName Checked=""True""/></MenuStripItems><Controls>" &
            "<MechanismValue ControlText=""" & Value & """/><Units SelectedIndex=""" & UnitsIndex & """/>" &
            "<MechanismName ControlText=""" & Name & """/><DescriptiveName ControlText=""" & Name & """/>" &
            "<MakeMeRandom Checked=""False""/><AllowCalAlgToVary Checked=""False""/><dof ControlText=""Infinite""/>" &
            "<DistributionType SelectedIndex=""0""/><DistributionLimits ControlText=""0.1""/></Controls></Parameter>")
        Return FileName
    End Function

    Private Function Ctl(Of T)(Name As String) As T
        Return CType(Form.GetType().GetProperty(Name, Flags).GetValue(Form), T)
    End Function

    Private Function Item(Name As String) As ToolStripMenuItem
        Return Ctl(Of ToolStripMenuItem)(Name)
    End Function

    <Fact>
    Public Sub TestExpressionShowsTheNominalValue()
        Dim Messages As New List(Of String)
        Answer({}, Sub() Item("TestExpressionToolStripMenuItem").PerformClick(), messages:=Messages)
        ' 2.5 mm + 2 * 4 cm in metres.
        Assert.Equal({"Nominal value of the expression is " & (0.0025 + 2 * 0.04).ToString}, Messages)
    End Sub

    <Fact>
    Public Sub CreateResultWritesTheNominalAndSensitivityFiles()
        Ctl(Of ToolStripTextBox)("NumberMonteCarloSimulations").Text = "3"
        Dim Messages As New List(Of String)
        Answer({Path.Combine(Dir, "sum.sumofparameters")},
            Sub()
                Try
                    Item("CreateResultWithUncertaintiesToolStripMenuItem").PerformClick()
                Catch ex As ComponentModel.Win32Exception
                    ' The run ends by opening the .meas with the program the desktop associates with
                    ' it, which a headless Mono has not got.
                End Try
            End Sub, messages:=Messages)
        Assert.Empty(Messages)
        ' Nominal {a}+2*{b}, then each parameter moved by its rectangular limit over sqrt(3).
        Dim Results = Path.Combine(Dir, "sum_sumofparameters_Results")
        Dim Value = Function(f As String) Double.Parse(File.ReadAllLines(Path.Combine(Results, f))(0).Split(ControlChars.Tab)(1), Globalization.CultureInfo.InvariantCulture)
        Assert.Equal(0.0825, Value("sum_0.variables"), 12)
        Assert.Equal(0.0825 + 0.0001 / Math.Sqrt(3), Value("Covariance/sum_1.variables"), 12)
        Assert.Equal(0.0825 + 2 * 0.001 / Math.Sqrt(3), Value("Covariance/sum_2.variables"), 12)
        Assert.Equal(3, Directory.GetFiles(Path.Combine(Results, "MonteCarlo")).Length)
    End Sub
End Class
