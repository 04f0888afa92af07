Imports System.Reflection
Imports Complex_Number_Class

Public Class CascadeTests
    Implements IDisposable
    Private Const Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
    ' Not under the temporary folder: the program asks before saving a menu there.
    Private ReadOnly Dir As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CA" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' A new form for each test, since xUnit creates the class once per test.
    ''' </summary>
    Private ReadOnly Form As New Global.Cascade.Cascade

    Public Sub New()
        Directory.CreateDirectory(Dir)
        Form.Show()
        ' Both file dialogs start in the test folder.
        Ctl(Of FileDialog)("OpenFileDialog1").InitialDirectory = Dir
        Ctl(Of FileDialog)("SaveFileDialog1").InitialDirectory = Dir
    End Sub

    ''' <summary>
    ''' Closes every open form, copying the collection first because closing changes it, then
    ''' deletes the folder.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f In Application.OpenForms.Cast(Of Form).ToArray()
            f.Close()
        Next
        Directory.Delete(Dir, True)
    End Sub

    Private Function Ctl(Of T)(Name As String) As T
        Return CType(Form.GetType().GetProperty(Name, Flags).GetValue(Form), T)
    End Function

    <Fact>
    Public Sub SavedCascadeOfAnS2pAndAShortModel()
        ' A two-port (S11 = 0.1, S21 = S12 = 0.9 j, S22 = 0.2 at 1 to 3 GHz) ended by the Short model.
        Dim Thru As New RealMatrix(3, 9, ".s2p")
        For f = 1 To 3
            Thru(f, 1) = f : Thru(f, 2) = 0.1 : Thru(f, 5) = 0.9 : Thru(f, 7) = 0.9 : Thru(f, 8) = 0.2
        Next
        Thru.Write(Path.Combine(Dir, "dut.s2p"), Nothing)
        File.WriteAllText(Path.Combine(Dir, "short.model"), "<Model><Controls><ModelGroup SelectedIndex=""0""/><ModelOrigin SelectedIndex=""0""/>" &
            "<ModelType SelectedIndex=""0""/><ModelName ControlText=""Short""/><ModelMechanisms Count=""0""/></Controls></Model>")
        Dim List = Form.GetType().GetField("flvHorizFiles", Flags).GetValue(Form)
        ' The DUT goes first, then the short that closes port 2, both with -1 as the second
        ' argument.
        List.AddToList(Path.Combine(Dir, "dut.s2p"), -1)
        List.AddToList(Path.Combine(Dir, "short.model"), -1)
        Ctl(Of Control)("CascadeName").Text = "dut with short"
        Ctl(Of ToolStripTextBox)("StopFrequency").Text = "3"
        Answer({Path.Combine(Dir, "dut.cascade")}, Sub() Ctl(Of ToolStripMenuItem)("SaveToolStripMenuItem").PerformClick())
        ' On failure the status bar text becomes the assertion message.
        Assert.True(Ctl(Of ToolStripMenuItem)("SaveSPToolStripMenuItem").Enabled, Ctl(Of ToolStripStatusLabel)("ToolStripStatusLabel1").Text)
        ' The definitions are saved with the test folder as the chosen location.
        Answer({Dir}, Sub() Ctl(Of ToolStripMenuItem)("SaveAsDefinitionsToolStripMenuItem").PerformClick())
        ' S11 = 0.1 + S21 S12 (-1) / (1 + S22) = 0.775; the short closes port 2.
        Dim Read = Function(Name As String, Ext As String)
                       Dim M As New RealMatrix(1, 1, Ext)
                       M.Read(Path.Combine(Dir, Name), Nothing)
                       Return M
                   End Function
        Dim S = Read("ModelSParams.s2p", ".s2p")
        Dim RS = Read("ModelSParams_Definition_RS.s1p", ".s1p")
        Dim WinCal = Read("ModelSParams_Definition_WinCal.s4p", ".s4p")
        For f = 1 To 3
            ' S21·S12 = (0.9j)² = -0.81, so S11 = 0.1 + 0.81/1.2 = 0.1 + 0.675 = 0.775; rounding
            ' to 12 places absorbs floating error, and S22 reads the short's -1.
            Assert.Equal({0.775, 0, 0, 0, 0, 0, -1, 0}, Enumerable.Range(2, 8).Select(Function(c) Math.Round(S(f, c), 12)))
            Assert.Equal({f, 0.775, 0}, Enumerable.Range(1, 3).Select(Function(c) Math.Round(RS(f, c), 12)))
            ' The matched error box of the definition: S11 = Gamma, S31 = sqrt(1 - Gamma^2), S33 = -Gamma.
            Assert.Equal(Math.Sqrt(1 - 0.775 ^ 2), WinCal(f, 18), 12)
            Assert.Equal({0.775, -0.775}, {WinCal(f, 2), WinCal(f, 22)})
        Next
        ' One line per frequency, written with 8 decimals.
        Assert.Equal(3, File.ReadAllLines(Path.Combine(Dir, "ModelSParams_Definition_PNA.dat")).Count(Function(l) l = "0.77500000,0.00000000"))
        Assert.True(File.Exists(Path.Combine(Dir, "PhasePlot.png")) And File.Exists(Path.Combine(Dir, "MagnitudePlot.png")))
    End Sub
End Class
