Imports System.Reflection
Imports Complex_Number_Class

Public Class ModelTests
    Implements IDisposable
    Private Const Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
    ' Not under the temporary folder: the program asks before saving a menu there.
    Private ReadOnly Dir As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MD" & Guid.NewGuid().ToString("N"))
    Private ReadOnly Form As New Global.Model.Model

    Public Sub New()
        Directory.CreateDirectory(Dir)
        Form.Show()
        Ctl(Of FileDialog)("OpenFileDialog1").InitialDirectory = Dir
        Ctl(Of FileDialog)("SaveFileDialog1").InitialDirectory = Dir
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f In Application.OpenForms.Cast(Of Form).ToArray()
            f.Close()
        Next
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

    <Fact>
    Public Sub SavedSParametersOfATransmissionLine()
        ' Generic transmission line: 0.6671 pF/cm (50 ohm in air) and 1.5 cm long, 1 to 3 GHz.
        Ctl(Of ComboBox)("ModelType").SelectedIndex = 9
        Dim List = Form.GetType().GetField("flvHorizFiles", Flags).GetValue(Form)
        List.AddToList(ParameterFile("C", "0.6671282", 9), 0)
        List.AddToList(ParameterFile("L", "1.5", 1), 1)
        Ctl(Of ToolStripTextBox)("StopFrequency").Text = "3"
        Answer({Path.Combine(Dir, "line.model")}, Sub() Ctl(Of ToolStripMenuItem)("SaveToolStripMenuItem").PerformClick())
        Assert.True(Ctl(Of ToolStripMenuItem)("SaveToolStripMenuItem3").Enabled, Ctl(Of ToolStripStatusLabel)("ToolStripStatusLabel1").Text)
        Answer({Dir}, Sub() Ctl(Of ToolStripMenuItem)("SaveToolStripMenuItem3").PerformClick())
        ' 50 ohm line: no reflection, S21 = exp(-j 2 pi f L / c).
        Dim S As New RealMatrix(1, 1, ".s2p")
        S.Read(Path.Combine(Dir, "ModelSParams.s2p"), Nothing)
        Assert.Equal(3, S.NRows)
        For f = 1 To 3
            Dim Phase = -2 * Math.PI * f * 1000000000.0 * 0.015 / 299792458.0
            Assert.Equal(Math.Cos(Phase), S(f, 4), 6)
            Assert.Equal(Math.Sin(Phase), S(f, 5), 6)
            Assert.Equal(0, S(f, 2), 6)
        Next
        Assert.True(File.Exists(Path.Combine(Dir, "PhasePlot.png")) And File.Exists(Path.Combine(Dir, "MagnitudePlot.png")))
        ' Plot shows the phase and magnitude plots.
        Dim Before = Application.OpenForms.Count
        Ctl(Of ToolStripMenuItem)("PlotToolStripMenuItem").PerformClick()
        Assert.Equal({"Plot", "Plot"}, Application.OpenForms.Cast(Of Form).Skip(Before).Select(Function(p) p.GetType().Name))
    End Sub

    <Fact>
    Public Sub SectionOfWaveguideLosesAsTheTE10Formula()
        ' Copper WR-90, 1 m of line at 8 GHz.
        Ctl(Of ComboBox)("ModelGroup").SelectedIndex = 2
        Ctl(Of ComboBox)("ModelType").SelectedIndex = 6
        Dim List = Form.GetType().GetField("flvHorizFiles", Flags).GetValue(Form)
        List.AddToList(ParameterFile("a", "22.86", 2), 0)
        List.AddToList(ParameterFile("b", "10.16", 2), 1)
        List.AddToList(ParameterFile("L", "1000", 2), 2)
        List.AddToList(ParameterFile("Cu", "1", 0), 3)
        Ctl(Of ToolStripTextBox)("StartFrequency").Text = "8"
        Ctl(Of ToolStripTextBox)("StopFrequency").Text = "9"
        Answer({Path.Combine(Dir, "wr90.model")}, Sub() Ctl(Of ToolStripMenuItem)("SaveToolStripMenuItem").PerformClick())
        Answer({Dir}, Sub() Ctl(Of ToolStripMenuItem)("SaveToolStripMenuItem3").PerformClick())
        Dim S As New RealMatrix(1, 1, ".s2p")
        S.Read(Path.Combine(Dir, "ModelSParams.s2p"), Nothing)
        ' TE10 conductor loss: Rs / (b eta sqrt(1 - (fc/f)^2)) * (1 + 2b/a (fc/f)^2).
        Dim Mu = 4.0E-7 * Math.PI, c = 299792458.0, a = 0.02286, b = 0.01016, f = 8.0E+9
        Dim Ratio = (c / (2 * a) / f) ^ 2, Rs = Math.Sqrt(Math.PI * f * Mu / 58000000.0)
        Dim Alpha = Rs / (b * Mu * c * Math.Sqrt(1 - Ratio)) * (1 + 2 * b / a * Ratio)
        Assert.Equal(Alpha * 20 / Math.Log(10), -20 * Math.Log10(Math.Sqrt(S(1, 4) ^ 2 + S(1, 5) ^ 2)), 5)
    End Sub
End Class
