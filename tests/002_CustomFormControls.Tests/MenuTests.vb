''' <summary>
''' Exercises MenuModule's save, open, expand and reset routines and MeasurementCreation's save
''' routines, each test building its own forms, controls or XML and checking what comes back. Each
''' test instance gets a fresh folder under the temp path, created in the constructor and deleted
''' with its contents in Dispose, so files written by one test never meet another's. ParameterXml
''' and TwoPort produce input files. ExpandXMLMenu then embeds those files into a menu document.
''' Embedded lifts the embedded element out so MechanismSuppport and FileMeasurementSupport can read
''' it, and CascadeSupport reads the whole expanded document. The results are compared with the
''' values that went into the files.
''' </summary>
Public Class MenuTests
    Implements IDisposable

    ''' <summary>
    ''' A fresh GUID in "N" form (32 hex digits, no dashes) names the folder; xUnit builds a new
    ''' instance for every test, so each test gets its own.
    ''' </summary>
    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "cfc_tests_" & Guid.NewGuid.ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(Folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The True flag removes every file a test wrote along with the folder.
        Directory.Delete(Folder, True)
    End Sub

    ''' <summary>
    ''' A parameter menu as the Parameter program saves it.
    ''' </summary>
    Friend Shared Function ParameterXml(Name As String, Value As String, UnitsIndex As Integer, Limit As String) As String
        ' Values are concatenated without escaping, so callers must pass text free of quotes,
        ' ampersands and angle brackets. Name fills both MechanismName and DescriptiveName; for
        ' example ("Length", "2.5", 2, "0.1") gives MechanismValue 2.5 with Units index 2.
        Return "<Parameter><MenuStripTextBoxes><UpperGaussianLimit Text=""""/><LowerGaussianLimit Text=""""/></MenuStripTextBoxes>" &
            "<MenuStripItems><OverrideUniqueName Checked=""False""/></MenuStripItems><Controls>" &
            "<MechanismValue ControlText=""" & Value & """/><Units SelectedIndex=""" & UnitsIndex & """/>" &
            "<MechanismName ControlText=""" & Name & """/><DescriptiveName ControlText=""" & Name & """/>" &
            "<MakeMeRandom Checked=""False""/><AllowCalAlgToVary Checked=""False""/>" &
            "<DistributionType SelectedIndex=""0""/><DistributionLimits ControlText=""" & Limit & """/></Controls></Parameter>"
    End Function

    Private Shared Function Load(Xml As String) As XmlDocument
        Dim Doc As New XmlDocument
        Doc.LoadXml(Xml)
        Return Doc
    End Function

    ''' <summary>
    ''' The first element under list row Index of a menu, as a document of its own.
    ''' </summary>
    Private Shared Function Embedded(Doc As XmlDocument, List As String, Index As Integer) As XmlDocument
        ' Finds the row whose Index matches, takes its SubItem 1 (the file-path column), and
        ' returns that SubItem's first child, which ExpandXMLMenu should have inserted; if no row
        ' matches, the FirstChild access throws.
        Dim Elem = CType(Doc.DocumentElement.SelectSingleNode("Controls/" & List & "/Item[@Index='" & Index & "']/SubItem[@Index='1']").FirstChild, XmlElement)
        Dim Result As New XmlDocument
        ' A node belongs to the document that created it, so it is deep-copied with ImportNode
        ' before it can become the new document's root.
        Result.AppendChild(Result.ImportNode(Elem, True))
        Return Result
    End Function

    ''' <summary>
    ''' Builds Freqs.Length rows of nine columns: the frequency in column 1, then eight values
    ''' derived from the row and column numbers and scaled by a.
    ''' </summary>
    Friend Shared Function TwoPort(Freqs As Double(), a As Double) As RealMatrix
        Dim S As New RealMatrix(Freqs.Length, 9, ".s2p")
        For i = 1 To Freqs.Length
            S(i, 1) = Freqs(i - 1)
            For j = 2 To 9
                ' For a = 0.1 and i = 1, column 2 gets 0.1·sin(5) ≈ -0.0959 and column 4 gets
                ' 0.1·sin(7) + 0.8 ≈ 0.8657; with |a| at most 0.2 here, columns 4 and 6 stay
                ' between 0.6 and 1.0.
                S(i, j) = a * Math.Sin(j + 3 * i) + If(j = 4 Or j = 6, 0.8, 0.0)
            Next
        Next
        Return S
    End Function

    <Fact>
    Public Sub SaveMenuThenOpenMenuRestoresTheTaggedControls()
        Using F As New Form()
            F.Text = "Sum of Parameters - a.sumofparameters"
            Dim Box As New TextBox With {.Name = "TextExpression", .Tag = "MenuItem", .Text = "{A}+1"}
            Dim Combo As New ComboBox With {.Name = "Units", .Tag = "MenuItem", .DropDownStyle = ComboBoxStyle.DropDownList}
            Combo.Items.AddRange({"m", "cm", "mm"})
            Combo.SelectedIndex = 2
            Dim Check As New CheckBox With {.Name = "MakeMeRandom", .Tag = "MenuItem", .Checked = True}
            ' Untagged: the checks below expect it to be neither written (no Scratch element) nor
            ' overwritten on open.
            Dim Untagged As New TextBox With {.Name = "Scratch", .Text = "kept"}
            ' Tagged MenuItemNew rather than the MenuItem tag passed to SaveMenu and
            ' OpenMenuReturnArchive, yet both rows, with their second column, are expected back
            ' after opening.
            Dim List As New ListView With {.Name = "ParameterList", .Tag = "MenuItemNew"}
            List.Items.Add(New ListViewItem({"A", "C:\data\a.parameter"}))
            List.Items.Add(New ListViewItem({"B", "C:\data\b.parameter"}))
            Dim Strip As New MenuStrip With {.Name = "MenuStrip1"}
            Dim Options As New ToolStripMenuItem("Options") With {.Name = "OptionsToolStripMenuItem"}
            ' Tagged items in the strip's drop-down are expected in their own sections: text boxes
            ' under MenuStripTextBoxes with a Text attribute, menu items under MenuStripItems with
            ' Checked.
            Dim Limit As New ToolStripTextBox With {.Name = "UpperGaussianLimit", .Tag = "MenuItem", .Text = "3"}
            Dim Override As New ToolStripMenuItem("Override") With {.Name = "OverrideUniqueName", .Tag = "MenuItem", .Checked = True}
            Options.DropDownItems.AddRange({Limit, Override})
            Strip.Items.Add(Options)
            Dim Panel As New Panel
            Panel.Controls.AddRange({Box, Combo, Check, Untagged, List})
            F.Controls.AddRange({Panel, Strip})

            Dim MenuFile As String = Path.Combine(Folder, "a.sumofparameters")
            MenuModule.SaveMenu(F, Strip, MenuFile, "MenuItem", Nothing, Nothing, Nothing, "1.0", Nothing)
            Dim Saved = Load(File.ReadAllText(MenuFile))
            Assert.Equal("SumofParameters", Saved.DocumentElement.Name)
            ' Controls are stored under Controls by Name: text boxes as ControlText, combo boxes
            ' as SelectedIndex, with index 2 written as the string "2".
            Assert.Equal("{A}+1", Saved.SelectSingleNode("/SumofParameters/Controls/TextExpression/@ControlText").Value)
            Assert.Equal("2", Saved.SelectSingleNode("/SumofParameters/Controls/Units/@SelectedIndex").Value)
            Assert.Equal("3", Saved.SelectSingleNode("/SumofParameters/MenuStripTextBoxes/UpperGaussianLimit/@Text").Value)
            Assert.Equal("True", Saved.SelectSingleNode("/SumofParameters/MenuStripItems/OverrideUniqueName/@Checked").Value)
            Assert.Null(Saved.SelectSingleNode("//Scratch"))

            ' Every tagged value is moved off its saved state and the untagged box is changed, so
            ' the open must restore the tagged values and leave the untagged box alone.
            Box.Text = "" : Combo.SelectedIndex = 0 : Check.Checked = False : Limit.Text = "" : Override.Checked = False
            Untagged.Text = "changed" : List.Items.Clear()
            Dim Doc = MenuModule.OpenMenuReturnArchive(F, Strip, MenuFile, True, "MenuItem", False, Nothing)
            Assert.NotNull(Doc)
            Assert.Equal("{A}+1", Box.Text)
            Assert.Equal(2, Combo.SelectedIndex)
            Assert.True(Check.Checked)
            Assert.Equal("3", Limit.Text)
            Assert.True(Override.Checked)
            Assert.Equal("changed", Untagged.Text)
            Assert.Equal(2, List.Items.Count)
            Assert.Equal("B", List.Items(1).Text)
            Assert.Equal("C:\data\b.parameter", List.Items(1).SubItems(1).Text)
        End Using
    End Sub

    ''' <summary>
    ''' Runs with Archive False and True; both must leave documents that the readers below decode to
    ''' the same values.
    ''' </summary>
    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub ExpandXMLMenuEmbedsTheFilesTheReadersUse(Archive As Boolean)
        Dim ParameterFile As String = Path.Combine(Folder, "length.parameter")
        ' The expected mechanism value of 0.0025 means units index 2 scales by 1/1000: 2.5 × 0.001
        ' = 0.0025.
        File.WriteAllText(ParameterFile, ParameterXml("Length", "2.5", 2, "0.1"))
        Dim DataFile As String = Path.Combine(Folder, "thru.s2p")
        Dim Data As RealMatrix = TwoPort({1.0, 2.0, 3.0}, 0.1)
        Data.Write(DataFile, Nothing)
        ' Each row's SubItem 1 holds a file path, the column Embedded reads after expansion: row 0
        ' points at the parameter file and row 1 at the .s2p file.
        Dim Doc = Load("<Model><Controls><ModelMechanisms Count=""2"">" &
            "<Item Index=""0"" Text=""length"" Count=""2""><SubItem Index=""0"" Text=""length""/><SubItem Index=""1"" Text=""" & ParameterFile & """/></Item>" &
            "<Item Index=""1"" Text=""thru"" Count=""2""><SubItem Index=""0"" Text=""thru""/><SubItem Index=""1"" Text=""" & DataFile & """/></Item>" &
            "</ModelMechanisms></Controls></Model>")

        MenuModule.ExpandXMLMenu(Doc, Archive)

        Dim Mechanism As New MechanismSuppport(Embedded(Doc, "ModelMechanisms", 0))
        Assert.Equal(0.0025, Mechanism.MechanismValue(Nothing), 12)
        Dim Measurement As New FileMeasurementSupport(Embedded(Doc, "ModelMechanisms", 1), Nothing)
        Dim Read As RealMatrix = Measurement.getSParams()
        Assert.Equal(".s2p", Read.DataType)
        Assert.Equal(Data.NRows, Read.NRows)
        For i = 1 To Data.NRows
            For j = 1 To 9
                ' Nine decimal places allow for the values passing through the written text file.
                Assert.Equal(Data(i, j), Read(i, j), 9)
            Next
        Next
    End Sub

    <Fact>
    Public Sub CascadeSupportCascadesTheListedFilesInOrder()
        Dim Freqs = {1.0, 2.0}
        Dim First As RealMatrix = TwoPort(Freqs, 0.1)
        ' A different amplitude and sign make the blocks differ, so reversing their order would
        ' change the cascade and fail the comparison.
        Dim Second As RealMatrix = TwoPort(Freqs, -0.2)
        Dim FirstFile As String = Path.Combine(Folder, "first.s2p")
        Dim SecondFile As String = Path.Combine(Folder, "second.s2p")
        First.Write(FirstFile, Nothing)
        Second.Write(SecondFile, Nothing)
        Dim Doc = Load("<Cascade><Controls><CascadeElements Count=""2"">" &
            "<Item Index=""0"" Text=""first"" Count=""2""><SubItem Index=""0"" Text=""first""/><SubItem Index=""1"" Text=""" & FirstFile & """/></Item>" &
            "<Item Index=""1"" Text=""second"" Count=""2""><SubItem Index=""0"" Text=""second""/><SubItem Index=""1"" Text=""" & SecondFile & """/></Item>" &
            "</CascadeElements></Controls></Cascade>")
        MenuModule.ExpandXMLMenu(Doc, False)
        ' The requested frequencies, 1 and 2, are exactly those written to both files.
        Dim FreqList As New RealMatrix(2, 1, "")
        FreqList(1, 1) = 1 : FreqList(2, 1) = 2

        Dim Result As RealMatrix = New CascadeSupport(Doc, "", -1).getSParams(New MechanismList(FreqList, 1, 0))

        ' The expected result is First cascaded with Second, the same order as the rows in
        ' CascadeElements.
        Dim Expected As RealMatrix = First.CascadeSParameters(Second)
        For i = 1 To 2
            For j = 1 To 9
                Assert.Equal(Expected(i, j), Result(i, j), 9)
            Next
        Next
    End Sub
    ''' <summary>
    ''' Its field initializers are the design values, StartFrequency "1.0" and an empty Files list,
    ''' which NewMenu is expected to bring back after the test changes them.
    ''' </summary>
    Public Class StartFrequencyForm
        Inherits Form
        Public StartFrequency As New TextBox With {.Name = "StartFrequency", .Tag = "MenuItem", .Text = "1.0"}
        Public Files As New ListView With {.Name = "Files", .Tag = "MenuItemNew"}
        Public Sub New()
            Text = "Cascade"
            Controls.AddRange({StartFrequency, Files})
        End Sub
    End Class

    <Fact>
    Public Sub NewMenuRestoresTheDesignValuesAndEmptiesTheLists()
        Using F As New StartFrequencyForm
            F.StartFrequency.Text = "7"
            F.Files.Items.Add(New ListViewItem({"a", "C:\a.s2p"}))
            MenuModule.NewMenu(F, Nothing, True, "MenuItem")
            Assert.Equal("1.0", F.StartFrequency.Text)
            Assert.Equal(0, F.Files.Items.Count)
        End Using
    End Sub

    ''' <summary>
    ''' Each of the four save routines is invoked by name. The paths and texts below contain &amp;,
    ''' &lt;, &gt;, quotes and apostrophes, so the file parses only if every one is escaped, and
    ''' each must read back unchanged.
    ''' </summary>
    <Theory>
    <InlineData("SaveMenuHere")>
    <InlineData("SaveMenuHere_old")>
    <InlineData("SaveMenuHere_stringBuilder")>
    <InlineData("SaveMenuHere_older")>
    Public Sub SavedMeasurementReadsBackNamesAndPathsWithXmlCharacters(Save As String)
        Dim M As New MeasurementCreation
        M.StartNewMenu("Tests", "1.0", "R&D <1>.post")
        M.AddMeasurementConditions({"Bias & ""temp"""}, {"<5 V>"})
        M.StuffMainFile("R&D's\dut.s2p")
        M.StuffCVFile("R&D's\cv.s2p", "Length & width", 1)
        M.StuffMCFile("R&D\m&c.s2p")
        Dim MeasFile As String = Path.Combine(Folder, "a&b.meas")
        ' CallByName resolves the method at run time; a name with no matching method throws
        ' MissingMemberException.
        CallByName(M, Save, CallType.Method, MeasFile)
        Dim Doc = Load(File.ReadAllText(MeasFile))
        Assert.Equal(MeasFile, Doc.DocumentElement.GetAttribute("FileName"))
        Assert.Equal("R&D <1>.post", Doc.SelectSingleNode("//CreatedByFirstFileName/@Text").Value)
        Assert.Equal("Bias & ""temp""", Doc.SelectSingleNode("//MeasurementConditionsList/Item/SubItem[@Index='0']/@Text").Value)
        Assert.Equal("<5 V>", Doc.SelectSingleNode("//MeasurementConditionsList/Item/SubItem[@Index='1']/@Text").Value)
        Assert.Equal("R&D's\dut.s2p", Doc.SelectSingleNode("//MeasSParams/Item/SubItem[@Index='1']/@Text").Value)
        Assert.Equal("Length & width", Doc.SelectSingleNode("//PerturbedSParams/Item/SubItem[@Index='2']/@Text").Value)
        ' The Monte Carlo row's Text is the bare file name: "R&D\m&c.s2p" gives "m&c", with folder
        ' and extension dropped.
        Assert.Equal("m&c", Doc.SelectSingleNode("//MonteCarloPerturbedSParams/Item/@Text").Value)
    End Sub
End Class
