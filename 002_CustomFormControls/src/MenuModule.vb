Imports System.Xml
Imports System.IO
Imports System.Windows.Forms
Imports Complex_Number_Class

''' <summary>
''' Menu files: the state of a form saved as XML and read back. The root element is the form's
''' Text without spaces and without a " - file" suffix (Parameter, SumofParameters, Model, ...).
''' Under it, Controls/&lt;Name&gt; holds ControlText (text boxes), SelectedIndex (combo boxes) or
''' Checked (check boxes); MenuStripTextBoxes/&lt;Name&gt; @Text, MenuStripComboBoxes/&lt;Name&gt;
''' @SelectedIndex and MenuStripItems/&lt;Name&gt; @Checked hold the menu strip; a file list is
''' Controls/&lt;List&gt; @Count with Item @Index @Text / SubItem @Index @Text. Only controls whose
''' Tag starts with the Tag given take part ("MenuItem", lists "MenuItemNew").
''' ExpandXMLMenu embeds every file a menu names under its SubItem; an _archive file is a menu so
''' expanded.
''' </summary>
Public Module MenuModule

#Region "Controls of a form"
    Private Function IsTagged(ByVal TagObject As Object, ByVal Tag As String) As Boolean
        If Not TypeOf TagObject Is String Then Return False
        Return CStr(TagObject).StartsWith(Tag)
    End Function

    Private Function AllControls(ByVal Parent As Control) As List(Of Control)
        Dim Result As New List(Of Control)
        For Each c As Control In Parent.Controls
            Result.Add(c)
            Result.AddRange(AllControls(c))
        Next
        Return Result
    End Function

    Private Function AllMenuItems(ByVal Items As ToolStripItemCollection) As List(Of ToolStripItem)
        Dim Result As New List(Of ToolStripItem)
        If Items Is Nothing Then Return Result
        For Each Item As ToolStripItem In Items
            Result.Add(Item)
            If TypeOf Item Is ToolStripDropDownItem Then Result.AddRange(AllMenuItems(CType(Item, ToolStripDropDownItem).DropDownItems))
        Next
        Return Result
    End Function

    ''' <summary>
    ''' The root element name of a form's menu: its Text up to " - ", without spaces.
    ''' </summary>
    Private Function RootNameOf(ByVal Form1 As Form) As String
        Dim Name As String = Form1.Text
        Dim Dash As Integer = Name.IndexOf(" - ")
        If Dash >= 0 Then Name = Name.Substring(0, Dash)
        Return XmlConvert.EncodeLocalName(Name.Replace(" ", ""))
    End Function
#End Region

#Region "Save"
    ''' <summary>
    ''' Writes the form's menu. With a FileName it is saved there; Doc (when not Nothing, or when no
    ''' file is named) receives the document. A list row that came from an archive keeps its
    ''' embedded file: from the row's Tag, or else from the same row of ArchiveDoc. Version and
    ''' ArchiveFile are recorded on the root element.
    ''' </summary>
    Public Sub SaveMenu(ByVal Form1 As Form, ByVal MenuStrip1 As MenuStrip, Optional ByVal FileName As String = Nothing, Optional ByVal Tag As String = "MenuItem",
                        Optional ByRef Doc As XmlDocument = Nothing, Optional ByVal RootName As String = Nothing, Optional ByRef ArchiveDoc As XmlDocument = Nothing,
                        Optional ByVal Version As String = Nothing, Optional ByVal ArchiveFile As String = Nothing)
        If String.IsNullOrEmpty(Tag) Then Tag = "MenuItem"
        If Doc Is Nothing Then Doc = New XmlDocument
        Doc.RemoveAll()
        Doc.AppendChild(Doc.CreateXmlDeclaration("1.0", Nothing, Nothing))
        If String.IsNullOrEmpty(RootName) Then RootName = RootNameOf(Form1)
        Dim Root As XmlElement = Doc.CreateElement(RootName)
        Doc.AppendChild(Root)
        If Not String.IsNullOrEmpty(ArchiveFile) Then
            Root.SetAttribute("FileName", ArchiveFile)
        ElseIf Not String.IsNullOrEmpty(FileName) Then
            Root.SetAttribute("FileName", FileName)
        End If
        Root.SetAttribute("CreationTime", DateTime.Now.ToString)
        If Not String.IsNullOrEmpty(Version) Then Root.SetAttribute("AssemblyVersion", Version)
        Root.SetAttribute("UserName", Environment.UserName)

        Dim TextBoxes As XmlElement = Doc.CreateElement("MenuStripTextBoxes")
        Dim ComboBoxes As XmlElement = Doc.CreateElement("MenuStripComboBoxes")
        Dim MenuItems As XmlElement = Doc.CreateElement("MenuStripItems")
        If MenuStrip1 IsNot Nothing Then
            For Each Item As ToolStripItem In AllMenuItems(MenuStrip1.Items)
                If Not IsTagged(Item.Tag, Tag) OrElse Item.Name = "" Then Continue For
                Dim Elem As XmlElement = Doc.CreateElement(XmlConvert.EncodeLocalName(Item.Name))
                Elem.SetAttribute("Enabled", Item.Enabled.ToString)
                If TypeOf Item Is ToolStripComboBox Then
                    Elem.SetAttribute("SelectedIndex", CType(Item, ToolStripComboBox).SelectedIndex.ToString)
                    Elem.SetAttribute("Text", Item.Text)
                    ComboBoxes.AppendChild(Elem)
                ElseIf TypeOf Item Is ToolStripMenuItem Then
                    Elem.SetAttribute("Checked", CType(Item, ToolStripMenuItem).Checked.ToString)
                    MenuItems.AppendChild(Elem)
                Else
                    Elem.SetAttribute("Text", Item.Text)
                    TextBoxes.AppendChild(Elem)
                End If
            Next
        End If
        Root.AppendChild(TextBoxes)
        Root.AppendChild(ComboBoxes)
        Root.AppendChild(MenuItems)

        Dim ControlsElem As XmlElement = Doc.CreateElement("Controls")
        Root.AppendChild(ControlsElem)
        For Each c As Control In AllControls(Form1)
            If Not IsTagged(c.Tag, Tag) OrElse c.Name = "" Then Continue For
            Dim Elem As XmlElement = Doc.CreateElement(XmlConvert.EncodeLocalName(c.Name))
            Elem.SetAttribute("ControlType", c.GetType.FullName)
            If TypeOf c Is ListView Then
                Dim List As ListView = CType(c, ListView)
                Elem.SetAttribute("Count", List.Items.Count.ToString)
                For i As Integer = 0 To List.Items.Count - 1
                    Dim Item As ListViewItem = List.Items(i)
                    Dim ItemElem As XmlElement = Doc.CreateElement("Item")
                    ItemElem.SetAttribute("Index", i.ToString)
                    ItemElem.SetAttribute("Text", Item.Text)
                    ItemElem.SetAttribute("Count", Item.SubItems.Count.ToString)
                    For j As Integer = 0 To Item.SubItems.Count - 1
                        Dim SubElem As XmlElement = Doc.CreateElement("SubItem")
                        SubElem.SetAttribute("Index", j.ToString)
                        SubElem.SetAttribute("Text", Item.SubItems(j).Text)
                        Dim Embedded As XmlElement = TryCast(Item.SubItems(j).Tag, XmlElement)
                        If Embedded Is Nothing AndAlso ArchiveDoc IsNot Nothing AndAlso ArchiveDoc.DocumentElement IsNot Nothing _
                            AndAlso Not File.Exists(Item.SubItems(j).Text) Then
                            Embedded = ArchivedFile(ArchiveDoc, c.Name, Item.SubItems(j).Text)
                        End If
                        If Embedded IsNot Nothing Then SubElem.AppendChild(Doc.ImportNode(Embedded, True))
                        ItemElem.AppendChild(SubElem)
                    Next
                    Elem.AppendChild(ItemElem)
                Next
            ElseIf TypeOf c Is ListBox Then
                Dim List As ListBox = CType(c, ListBox)
                Elem.SetAttribute("Count", List.Items.Count.ToString)
                For i As Integer = 0 To List.Items.Count - 1
                    Dim ItemElem As XmlElement = Doc.CreateElement("Item")
                    ItemElem.SetAttribute("Index", i.ToString)
                    ItemElem.SetAttribute("Text", List.Items(i).ToString)
                    Elem.AppendChild(ItemElem)
                Next
            ElseIf TypeOf c Is ComboBox Then
                Elem.SetAttribute("SelectedIndex", CType(c, ComboBox).SelectedIndex.ToString)
                Elem.SetAttribute("ControlText", c.Text)
            ElseIf TypeOf c Is CheckBox Then
                Elem.SetAttribute("Checked", CType(c, CheckBox).Checked.ToString)
            ElseIf TypeOf c Is RadioButton Then
                Elem.SetAttribute("Checked", CType(c, RadioButton).Checked.ToString)
            ElseIf TypeOf c Is NumericUpDown Then
                Elem.SetAttribute("ControlText", CType(c, NumericUpDown).Value.ToString)
            Else
                Elem.SetAttribute("ControlText", c.Text)
            End If
            Elem.SetAttribute("Enabled", c.Enabled.ToString)
            Elem.SetAttribute("Visible", c.Visible.ToString)
            ControlsElem.AppendChild(Elem)
        Next
        If Not String.IsNullOrEmpty(FileName) Then Doc.Save(FileName)
    End Sub

    ''' <summary>
    ''' The file embedded in an archive under the row of list ListName whose SubItem names FileText.
    ''' </summary>
    Private Function ArchivedFile(ByVal ArchiveDoc As XmlDocument, ByVal ListName As String, ByVal FileText As String) As XmlElement
        For Each SubElem As XmlElement In ArchiveDoc.DocumentElement.SelectNodes("Controls/" & XmlConvert.EncodeLocalName(ListName) & "/Item/SubItem")
            If SubElem.GetAttribute("Text") = FileText AndAlso TypeOf SubElem.FirstChild Is XmlElement Then Return CType(SubElem.FirstChild, XmlElement)
        Next
        Return Nothing
    End Function
#End Region

#Region "Open"
    ''' <summary>
    ''' Reads a menu file into the form (see OpenMenuReturnArchive).
    ''' </summary>
    Public Sub OpenMenu(ByVal Form1 As Form, ByVal MenuStrip1 As MenuStrip, ByRef FileName As String, Optional ByVal ShowErrors As Boolean = True,
                        Optional ByVal Tag As String = "MenuItem", Optional ByVal KeepLists As Boolean = False, Optional ByVal Doc As XmlDocument = Nothing)
        OpenMenuReturnArchive(Form1, MenuStrip1, FileName, ShowErrors, Tag, KeepLists, Doc)
    End Sub

    ''' <summary>
    ''' Reads a menu (from Doc, or else from FileName) into the form's tagged controls and returns
    ''' the document read. List rows that carry an embedded file (an archive) get that element as
    ''' the SubItem's Tag. With KeepLists, lists missing from the menu keep their rows. A file that
    ''' cannot be read shows a message (ShowErrors) and leaves FileName "" and the form unchanged.
    ''' </summary>
    Public Function OpenMenuReturnArchive(ByVal Form1 As Form, ByVal MenuStrip1 As MenuStrip, ByRef FileName As String, Optional ByVal ShowErrors As Boolean = True,
                                          Optional ByVal Tag As String = "MenuItem", Optional ByVal KeepLists As Boolean = False, Optional ByVal Doc As XmlDocument = Nothing) As XmlDocument
        If String.IsNullOrEmpty(Tag) Then Tag = "MenuItem"
        If Doc Is Nothing Then
            Doc = New XmlDocument
            Try
                Doc.Load(FileName)
            Catch ex As Exception
                If ShowErrors Then MsgBox("Could not read menu " & FileName & ": " & ex.Message, MsgBoxStyle.Exclamation, "OpenMenu")
                FileName = ""
                Return Nothing
            End Try
        End If
        Dim Root As XmlElement = Doc.DocumentElement

        If MenuStrip1 IsNot Nothing Then
            For Each Item As ToolStripItem In AllMenuItems(MenuStrip1.Items)
                If Not IsTagged(Item.Tag, Tag) OrElse Item.Name = "" Then Continue For
                Dim Name As String = XmlConvert.EncodeLocalName(Item.Name)
                If TypeOf Item Is ToolStripComboBox Then
                    Dim Elem As XmlElement = CType(Root.SelectSingleNode("MenuStripComboBoxes/" & Name), XmlElement)
                    If Elem IsNot Nothing Then SetComboBox(CType(Item, ToolStripComboBox).ComboBox, Elem)
                ElseIf TypeOf Item Is ToolStripMenuItem Then
                    Dim Elem As XmlElement = CType(Root.SelectSingleNode("MenuStripItems/" & Name), XmlElement)
                    If Elem IsNot Nothing AndAlso Elem.HasAttribute("Checked") Then CType(Item, ToolStripMenuItem).Checked = (Elem.GetAttribute("Checked") = "True")
                Else
                    Dim Elem As XmlElement = CType(Root.SelectSingleNode("MenuStripTextBoxes/" & Name), XmlElement)
                    If Elem IsNot Nothing AndAlso Elem.HasAttribute("Text") Then Item.Text = Elem.GetAttribute("Text")
                End If
            Next
        End If

        For Each c As Control In AllControls(Form1)
            If Not IsTagged(c.Tag, Tag) OrElse c.Name = "" Then Continue For
            Dim Elem As XmlElement = CType(Root.SelectSingleNode("Controls/" & XmlConvert.EncodeLocalName(c.Name)), XmlElement)
            If TypeOf c Is ListView Then
                Dim List As ListView = CType(c, ListView)
                If Elem Is Nothing AndAlso KeepLists Then Continue For
                List.Items.Clear()
                If Elem Is Nothing Then Continue For
                Dim Count As Integer = CInt(Val(Elem.GetAttribute("Count")))
                For i As Integer = 0 To Count - 1
                    Dim ItemElem As XmlElement = CType(Elem.SelectSingleNode("Item[@Index='" & i.ToString & "']"), XmlElement)
                    If ItemElem Is Nothing Then Continue For
                    Dim Item As New ListViewItem(ItemElem.GetAttribute("Text"))
                    Dim SubCount As Integer = CInt(Val(ItemElem.GetAttribute("Count")))
                    For j As Integer = 0 To SubCount - 1
                        Dim SubElem As XmlElement = CType(ItemElem.SelectSingleNode("SubItem[@Index='" & j.ToString & "']"), XmlElement)
                        Dim SubText As String = ""
                        If SubElem IsNot Nothing Then SubText = SubElem.GetAttribute("Text")
                        Dim SubItem As ListViewItem.ListViewSubItem
                        If j = 0 Then
                            SubItem = Item.SubItems(0)
                            SubItem.Text = SubText
                        Else
                            SubItem = Item.SubItems.Add(SubText)
                        End If
                        If SubElem IsNot Nothing AndAlso TypeOf SubElem.FirstChild Is XmlElement Then SubItem.Tag = SubElem.FirstChild
                    Next
                    List.Items.Add(Item)
                Next
            ElseIf Elem Is Nothing Then
                Continue For
            ElseIf TypeOf c Is ListBox Then
                Dim List As ListBox = CType(c, ListBox)
                List.Items.Clear()
                For Each ItemElem As XmlElement In Elem.SelectNodes("Item")
                    List.Items.Add(ItemElem.GetAttribute("Text"))
                Next
            ElseIf TypeOf c Is ComboBox Then
                SetComboBox(CType(c, ComboBox), Elem)
            ElseIf TypeOf c Is CheckBox Then
                If Elem.HasAttribute("Checked") Then CType(c, CheckBox).Checked = (Elem.GetAttribute("Checked") = "True")
            ElseIf TypeOf c Is RadioButton Then
                If Elem.HasAttribute("Checked") Then CType(c, RadioButton).Checked = (Elem.GetAttribute("Checked") = "True")
            ElseIf TypeOf c Is NumericUpDown Then
                If IsNumeric(Elem.GetAttribute("ControlText")) Then CType(c, NumericUpDown).Value = CDec(Elem.GetAttribute("ControlText"))
            ElseIf Elem.HasAttribute("ControlText") Then
                c.Text = Elem.GetAttribute("ControlText")
            End If
        Next
        Return Doc
    End Function

    Private Sub SetComboBox(ByVal Box As ComboBox, ByVal Elem As XmlElement)
        Dim Index As Integer = -2
        If Elem.HasAttribute("SelectedIndex") Then Index = CInt(Val(Elem.GetAttribute("SelectedIndex")))
        ' Mono keeps the old index when only the Text is set, so a saved -1 is set as the index too.
        If Index = -1 Then Box.SelectedIndex = -1
        If Index >= 0 AndAlso Index < Box.Items.Count Then
            Box.SelectedIndex = Index
        ElseIf Box.DropDownStyle <> ComboBoxStyle.DropDownList Then
            If Elem.HasAttribute("ControlText") Then Box.Text = Elem.GetAttribute("ControlText")
            If Elem.HasAttribute("Text") Then Box.Text = Elem.GetAttribute("Text")
        End If
    End Sub
#End Region

#Region "New"
    ''' <summary>
    ''' Starts a new menu: the tagged controls go back to the values a newly made form of the same
    ''' kind has (with FromNewForm False, or when no such form can be made, text is cleared and
    ''' boxes unchecked); tagged lists are emptied.
    ''' </summary>
    Public Sub NewMenu(ByVal Form1 As Form, ByVal MenuStrip1 As MenuStrip, Optional ByVal FromNewForm As Boolean = True, Optional ByVal Tag As String = "MenuItem")
        If String.IsNullOrEmpty(Tag) Then Tag = "MenuItem"
        Dim Fresh As Form = Nothing
        If FromNewForm Then
            Try
                Fresh = CType(Activator.CreateInstance(Form1.GetType()), Form)
            Catch ex As Exception
                Fresh = Nothing
            End Try
        End If
        If Fresh IsNot Nothing Then
            Dim FreshMenu As MenuStrip = Nothing
            If MenuStrip1 IsNot Nothing Then
                For Each c As Control In AllControls(Fresh)
                    If TypeOf c Is MenuStrip AndAlso c.Name = MenuStrip1.Name Then FreshMenu = CType(c, MenuStrip)
                Next
            End If
            Fresh.Text = Form1.Text
            Dim Doc As New XmlDocument
            SaveMenu(Fresh, FreshMenu, Nothing, Tag, Doc, Nothing, Nothing, Nothing, Nothing)
            Fresh.Dispose()
            OpenMenuReturnArchive(Form1, MenuStrip1, "", False, Tag, False, Doc)
        Else
            If MenuStrip1 IsNot Nothing Then
                For Each Item As ToolStripItem In AllMenuItems(MenuStrip1.Items)
                    If Not IsTagged(Item.Tag, Tag) Then Continue For
                    If TypeOf Item Is ToolStripMenuItem Then
                        CType(Item, ToolStripMenuItem).Checked = False
                    ElseIf TypeOf Item Is ToolStripTextBox Then
                        Item.Text = ""
                    End If
                Next
            End If
            For Each c As Control In AllControls(Form1)
                If Not IsTagged(c.Tag, Tag) Then Continue For
                If TypeOf c Is ListView Then
                    CType(c, ListView).Items.Clear()
                ElseIf TypeOf c Is ListBox Then
                    CType(c, ListBox).Items.Clear()
                ElseIf TypeOf c Is CheckBox Then
                    CType(c, CheckBox).Checked = False
                ElseIf TypeOf c Is TextBoxBase Then
                    c.Text = ""
                End If
            Next
        End If
    End Sub
#End Region

#Region "Expand"
    ''' <summary>
    ''' Embeds under its SubItem every existing file the menu's lists name (and, inside those, the
    ''' files they name): a menu file as its expanded root element, a data file as a FileMeasurement
    ''' element (Base64 for an archive, else one Item per row). SubItems that already carry an
    ''' element are left as they are.
    ''' </summary>
    Public Sub ExpandXMLMenu(ByRef Doc As XmlDocument, Optional ByVal Archive As Boolean = False)
        If Doc Is Nothing OrElse Doc.DocumentElement Is Nothing Then Return
        ' The rows are listed before any element is added under them.
        Dim SubItems As New List(Of XmlElement)
        For Each SubElem As XmlElement In Doc.DocumentElement.SelectNodes("//Item/SubItem")
            SubItems.Add(SubElem)
        Next
        For Each SubElem As XmlElement In SubItems
            If TypeOf SubElem.FirstChild Is XmlElement Then Continue For
            Dim FileName As String = SubElem.GetAttribute("Text")
            If FileName = "" OrElse Not File.Exists(FileName) Then Continue For
            Dim Embedded As XmlElement = FileElement(Doc, FileName, Archive)
            If Embedded IsNot Nothing Then SubElem.AppendChild(Embedded)
        Next
    End Sub

    Private Function IsDataFile(ByVal FileName As String) As Boolean
        Dim Ext As String = Path.GetExtension(FileName).ToLower.Replace("_binary", "")
        Select Case Ext
            Case ".raw", ".nrm", ".switch", ".txt", ".waveform", ".power", ".voltage", ".current", ".variables",
                 ".m", ".zip", ".mdif", ".mdf", ".xnp", ".csv"
                Return True
        End Select
        If Ext.Length >= 4 AndAlso (Ext.StartsWith(".s") OrElse Ext.StartsWith(".w")) AndAlso Ext.EndsWith("p") AndAlso IsNumeric(Ext.Substring(2, Ext.Length - 3)) Then Return True
        Return False
    End Function

    ''' <summary>
    ''' The element standing for one file, made in Doc.
    ''' </summary>
    Private Function FileElement(ByVal Doc As XmlDocument, ByVal FileName As String, ByVal Archive As Boolean) As XmlElement
        If Not IsDataFile(FileName) Then
            Dim Menu As New XmlDocument
            Try
                Menu.Load(FileName)
            Catch ex As XmlException
                Menu = Nothing
            End Try
            If Menu IsNot Nothing AndAlso Menu.DocumentElement IsNot Nothing Then
                ExpandXMLMenu(Menu, Archive)
                Return CType(Doc.ImportNode(Menu.DocumentElement, True), XmlElement)
            End If
        End If
        Dim Elem As XmlElement = Doc.CreateElement("FileMeasurement")
        Elem.SetAttribute("FileName", FileName)
        Dim Ext As String = Path.GetExtension(FileName).ToLower.Replace("_binary", "")
        Select Case Ext
            Case ".m", ".zip", ".mdif", ".mdf", ".xnp"
                Elem.SetAttribute("Format", "Base64")
                Elem.InnerText = Convert.ToBase64String(File.ReadAllBytes(FileName))
                Return Elem
        End Select
        Dim Data As New RealMatrix(1, 1, "")
        Data.Read(FileName, Nothing)
        Elem.SetAttribute("Count", Data.NRows.ToString)
        Elem.SetAttribute("NCols", Data.NCols.ToString)
        Elem.SetAttribute("NPorts", Data.NPorts.ToString)
        If Archive Then
            Elem.SetAttribute("Format", "Base64")
            Dim Bytes As New List(Of Byte)
            For i As Integer = 1 To Data.NRows
                For j As Integer = 1 To Data.NCols
                    Bytes.AddRange(BitConverter.GetBytes(Data.Element(i, j)))
                Next
            Next
            Elem.InnerText = Convert.ToBase64String(Bytes.ToArray)
        Else
            Elem.SetAttribute("Format", "Text")
            For i As Integer = 1 To Data.NRows
                Dim Row As XmlElement = Doc.CreateElement("Item")
                Row.SetAttribute("Row", (i - 1).ToString)
                For j As Integer = 1 To Data.NCols
                    Row.SetAttribute("Col" & (j - 1).ToString, Data.Element(i, j).ToString("R"))
                Next
                Elem.AppendChild(Row)
            Next
        End If
        Return Elem
    End Function
#End Region

#Region "Helpers"
    ''' <summary>
    ''' Frequencies from Start to Stop in steps of Step (Stop included when it falls on the grid),
    ''' as a one-column matrix.
    ''' </summary>
    Public Function FrequencyList(ByVal StartFrequency As Double, ByVal StopFrequency As Double, ByVal StepFrequency As Double) As RealMatrix
        Dim N As Integer = 1
        If StepFrequency > 0 AndAlso StopFrequency > StartFrequency Then N = CInt(Math.Floor((StopFrequency - StartFrequency) / StepFrequency + 0.000001)) + 1
        Dim List As New RealMatrix(N, 1, "")
        For i As Integer = 1 To N
            List(i, 1) = StartFrequency + (i - 1) * StepFrequency
        Next
        Return List
    End Function

    ''' <summary>
    ''' A new object of the named type from the user DLL (e.g. UserDLL.UserDLLList), or Nothing.
    ''' </summary>
    Public Function GetObjectInDLL(ByVal TypeName As String, ByVal DLLPath As String) As Object
        Try
            Dim Assembly1 As Reflection.Assembly = Reflection.Assembly.LoadFrom(DLLPath)
            Dim Type1 As Type = Assembly1.GetType(TypeName, False, True)
            If Type1 Is Nothing Then Return Nothing
            Return Activator.CreateInstance(Type1)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Points the file names of a menu's lists that no longer exist at the file of the same name in
    ''' the menu's own folder, when there is one. Returns the number of names changed.
    ''' </summary>
    Public Function CorrectPaths(ByRef Doc As XmlDocument, ByVal MenuFile As String) As Integer
        If Doc Is Nothing OrElse Doc.DocumentElement Is Nothing OrElse String.IsNullOrEmpty(MenuFile) Then Return 0
        Dim Folder As String = Path.GetDirectoryName(MenuFile)
        Dim Changed As Integer = 0
        For Each SubElem As XmlElement In Doc.DocumentElement.SelectNodes("//Item/SubItem")
            Dim FileName As String = SubElem.GetAttribute("Text")
            If FileName = "" OrElse File.Exists(FileName) OrElse FileName.IndexOfAny(Path.GetInvalidPathChars) >= 0 Then Continue For
            Dim Local As String = Path.Combine(Folder, Path.GetFileName(FileName.Replace("\", "/")))
            If Path.GetFileName(FileName) <> "" AndAlso File.Exists(Local) Then
                SubElem.SetAttribute("Text", Local)
                Changed += 1
            End If
        Next
        Return Changed
    End Function

    ''' <summary>
    ''' Writes a parameter menu with one mechanism of value 0, uncertainty 0, named after the file.
    ''' </summary>
    Public Sub CreateBlankParameterMenu(ByVal FileName As String)
        Dim Name As String = Path.GetFileNameWithoutExtension(FileName)
        Dim Doc As New XmlDocument
        Doc.AppendChild(Doc.CreateXmlDeclaration("1.0", Nothing, Nothing))
        Dim Root As XmlElement = Doc.CreateElement("Parameter")
        Doc.AppendChild(Root)
        Root.SetAttribute("FileName", FileName)
        Dim Strip As XmlElement = Doc.CreateElement("MenuStripTextBoxes")
        Root.AppendChild(Strip)
        For Each Limit As String In {"UpperGaussianLimit", "LowerGaussianLimit"}
            Dim E As XmlElement = Doc.CreateElement(Limit)
            E.SetAttribute("Text", "")
            Strip.AppendChild(E)
        Next
        Dim E2 As XmlElement = Doc.CreateElement("SensitivityAnalysisScaleFactor")
        E2.SetAttribute("Text", "1")
        Strip.AppendChild(E2)
        Dim Items As XmlElement = Doc.CreateElement("MenuStripItems")
        Root.AppendChild(Items)
        Dim O As XmlElement = Doc.CreateElement("OverrideUniqueName")
        O.SetAttribute("Checked", "False")
        Items.AppendChild(O)
        Dim ControlsElem As XmlElement = Doc.CreateElement("Controls")
        Root.AppendChild(ControlsElem)
        Dim Values As New List(Of String())
        Values.Add({"MechanismName", "ControlText", Name})
        Values.Add({"DescriptiveName", "ControlText", Name})
        Values.Add({"MechanismValue", "ControlText", "0"})
        Values.Add({"Units", "SelectedIndex", "0"})
        Values.Add({"DistributionType", "SelectedIndex", "3"})
        Values.Add({"DistributionLimits", "ControlText", "0"})
        Values.Add({"dof", "ControlText", "Infinite"})
        Values.Add({"MakeMeRandom", "Checked", "False"})
        Values.Add({"AllowCalAlgToVary", "Checked", "False"})
        For Each V As String() In Values
            Dim E As XmlElement = Doc.CreateElement(V(0))
            E.SetAttribute(V(1), V(2))
            ControlsElem.AppendChild(E)
        Next
        Doc.Save(FileName)
    End Sub
#End Region

#Region "Check on click"
    ''' <summary>
    ''' Lets a click tick and untick every CheckOnClick item of the form's menus that has a sub-menu
    ''' of its own: Mono's ToolStripMenuItem raises Click for such an item but leaves Checked as it was.
    ''' Where the runtime ticks such an item itself (a test item with a sub-menu is ticked by a click)
    ''' nothing is added, so the click does not toggle twice.
    ''' </summary>
    Public Sub CheckOnClickWithSubMenus(ByVal Form1 As Form)
        Dim Probe As New ToolStripMenuItem("", Nothing, New ToolStripMenuItem)
        Probe.CheckOnClick = True
        Probe.PerformClick()
        If Probe.Checked Then Return
        For Each Strip As Control In AllControls(Form1)
            If Not TypeOf Strip Is ToolStrip Then Continue For
            For Each Item As ToolStripItem In AllMenuItems(CType(Strip, ToolStrip).Items)
                Dim MenuItem As ToolStripMenuItem = TryCast(Item, ToolStripMenuItem)
                If MenuItem IsNot Nothing AndAlso MenuItem.CheckOnClick AndAlso MenuItem.HasDropDownItems Then AddHandler MenuItem.Click, AddressOf ToggleChecked
            Next
        Next
    End Sub

    Private Sub ToggleChecked(ByVal sender As Object, ByVal e As EventArgs)
        CType(sender, ToolStripMenuItem).Checked = Not CType(sender, ToolStripMenuItem).Checked
    End Sub
#End Region
End Module
