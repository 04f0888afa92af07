' A .postlist saved by the Post-Processor List form, listed in a second list and run from there:
' the nested list is opened and runs its .post and .combine, whose result files appear.
Public Class RunListTests
    Private Shared Function WriteMatrix(ByVal FileName As String, ByVal NCols As Integer, ByVal Value As Func(Of Integer, Integer, Double)) As String
        Dim M As New RealMatrix(2, NCols, Path.GetExtension(FileName))
        For r As Integer = 1 To 2
            M(r, 1) = r
            For c As Integer = 2 To NCols
                M(r, c) = Value(r, c)
            Next
        Next
        M.Write(FileName, Nothing)
        Return FileName
    End Function

    ' A menu row naming one file, as the programs' file lists save it.
    Private Shared Sub AddRow(ByVal List As XmlElement, ByVal Index As Integer, ByVal FileName As String)
        Dim Item As XmlElement = List.OwnerDocument.CreateElement("Item")
        Item.SetAttribute("Index", Index.ToString)
        Item.SetAttribute("Text", Path.GetFileNameWithoutExtension(FileName))
        Item.SetAttribute("Count", "2")
        For j As Integer = 0 To 1
            Dim SubItem As XmlElement = List.OwnerDocument.CreateElement("SubItem")
            SubItem.SetAttribute("Index", j.ToString)
            SubItem.SetAttribute("Text", If(j = 0, Path.GetFileNameWithoutExtension(FileName), FileName))
            Item.AppendChild(SubItem)
        Next
        List.AppendChild(Item)
        List.SetAttribute("Count", (Index + 1).ToString)
    End Sub

    <Fact>
    Public Sub NestedListOfAPostAndACombineRunsBoth()
        Dim d As String = Path.Combine(Path.GetTempPath(), "plist_" & Guid.NewGuid.ToString("N").Substring(0, 6))
        Directory.CreateDirectory(d)
        Dim S11 As String = WriteMatrix(Path.Combine(d, "a.s1p"), 3, Function(r, c) 0.1 * r + 0.01 * c)
        Dim S22 As String = WriteMatrix(Path.Combine(d, "b.s1p"), 3, Function(r, c) -0.2 * r + 0.03 * c)

        ' .post: VNA measurements (group 0), "Merge two .s1p files into a .s2p" (type 28), saved
        ' by the Post Processor form; the measurement viewer is closed after the run.
        Dim Post As String = Path.Combine(d, "merge.post")
        Dim P As New PostProcessor.PostProcessor
        P.Show()
        P.StartNewMenu(0, 28)
        P.StuffMainFile(S11, 0)
        P.StuffMainFile(S22, 1)
        P.SaveMenuHere(Post)
        P.Close()
        Dim Doc As New XmlDocument
        Doc.Load(Post)
        CType(Doc.SelectSingleNode("//MenuStripItems/CloseCalculators"), XmlElement).SetAttribute("Checked", "True")
        Doc.Save(Post)

        ' .combine: the mean of two one-ports.
        Dim Combine As String = Path.Combine(d, "two.combine")
        Doc.LoadXml("<Combine><MenuStripTextBoxes><ResultsName Text=""two""/><NumberMonteCarloSimulations Text=""0""/></MenuStripTextBoxes>" &
                    "<Controls><CombineSParams/><FormMeanOfPowers Checked=""False""/><UncertInMean Checked=""True""/></Controls></Combine>")
        Dim Measurements As XmlElement = CType(Doc.SelectSingleNode("//CombineSParams"), XmlElement)
        AddRow(Measurements, 0, S11)
        AddRow(Measurements, 1, S22)
        Doc.Save(Combine)

        Dim Inner As New PostProcessorList.PostProcessorListForm
        Inner.Show()
        Inner.StuffMainFile(Post)
        Inner.StuffMainFile(Combine)
        Inner.SaveMenuHere(Path.Combine(d, "inner.postlist"))
        Inner.Close()

        Dim Outer As New PostProcessorList.PostProcessorListForm
        Outer.Show()
        Outer.StuffMainFile(Path.Combine(d, "inner.postlist"))
        Outer.RunAllProcessors()
        Outer.Close()

        ' Without MONO_IOMAP the programs' backslash paths name entries beside d: both kinds count.
        Dim Files As String() = Directory.GetFileSystemEntries(Path.GetTempPath()).Where(Function(e) e.StartsWith(d)).ToArray
        Dim Found As String() = Files.SelectMany(Function(e) If(Directory.Exists(e), Directory.GetFiles(e, "*", SearchOption.AllDirectories), {e})).Select(Function(e) e.Replace("\", "/")).ToArray
        For Each e As String In Files
            If Directory.Exists(e) Then Directory.Delete(e, True) Else File.Delete(e)
        Next
        Assert.Contains(d & "/merge_post_Results/merge_0.s2p", Found)
        Assert.Contains(d & "/two_combine_Results/two_Mean.s1p", Found)
    End Sub

    ' A .pnagrabber job: the grabber opens the menu and measures its slot (the analyser is the VISA
    ' stand-in).
    <Fact>
    Public Sub PnaGrabberJobMeasuresItsSlot()
        Dim d As String = Path.Combine(Path.GetTempPath(), "plist_" & Guid.NewGuid.ToString("N").Substring(0, 6))
        Directory.CreateDirectory(d)
        Dim G As New PNAGrabber.PNAGrabber
        G.Show()
        G.SetDefDir = d
        G("1", 0) = "thru.s2p"
        CustomFormControls.MenuModule.SaveMenu(G, G.Controls.OfType(Of MenuStrip).First, Path.Combine(d, "thru.pnagrabber"))
        G.Close()

        Dim L As New PostProcessorList.PostProcessorListForm
        L.Show()
        L.StuffMainFile(Path.Combine(d, "thru.pnagrabber"))
        L.RunAllProcessors()
        L.Close()
        Dim Found As Boolean = File.Exists(Path.Combine(d, "thru.s2p")) Or File.Exists(d & "\thru.s2p")
        For Each e As String In Directory.GetFileSystemEntries(Path.GetTempPath()).Where(Function(f) f.StartsWith(d))
            If Directory.Exists(e) Then Directory.Delete(e, True) Else File.Delete(e)
        Next
        Assert.True(Found)
    End Sub
End Class
