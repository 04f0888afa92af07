' A details-view list whose rows pair a name in column 0 with a file path in subitem 1 and, unless
' limited to two columns, a value read from .parameter files in subitem 2. NameList and
' AddSingleName create rows with empty path cells. Drag-and-drop, clipboard paste, the create,
' clear and delete menu items, and item activation all pass through AddToList, which checks the
' path, writes it into a row, refreshes icons through AddImages and notifies CallbackDelegate. A
' path cell whose Tag is set marks its row as backed by the delegate rather than by a file.
' GetItemIndexUnderMouse picks the target row for drops, the context menu (kept in myTargetIndex
' from Opening until a menu item runs) and hover tooltips.
Option Infer On
Imports System.IO
Imports System.Collections.Specialized
Imports Microsoft.VisualBasic.FileIO

Public Class FLV_FixedDetailsList : Inherits ListView
    ''' <summary>
    ''' Row chosen when the context menu opened; every menu handler reads it, and -1 means no row
    ''' was under the mouse.
    ''' </summary>
    Dim myTargetIndex As Integer = -1
    ''' <summary>
    ''' Called with a path after AddToList assigns an existing file, or with an empty path and the
    ''' row's path-cell Tag when a Tag-backed row is activated or edited.
    ''' </summary>
    Dim myobjDelegate As MakeDelegate = Nothing
    ''' <summary>
    ''' Result of the checks in DragEnter, read by DragOver to decide whether Copy is shown.
    ''' </summary>
    Dim MouseDropOK As Boolean = True
    ''' <summary>
    ''' Accepted extensions, compared in lowercase against each file's extension; Nothing turns off
    ''' the existence message and the extension filter in AddToList.
    ''' </summary>
    Dim myFileExtensions() As String = Nothing
    Dim myAllowDuplicates As Boolean = False
    Dim myToolTipText As String = ""
    Dim myUpdateToolTipText As Boolean = False
    Dim myLimitTo2Catagories As Boolean = False
    ''' <summary>
    ''' Row the tooltip was last built for; -2 differs from the -1 of empty space, so the first
    ''' mouse move anywhere sets a tooltip.
    ''' </summary>
    Dim myHoverIndex As Integer = -2
    ''' <summary>
    ''' Icon caches keyed by lowercase extension, shared by every row with the same extension.
    ''' </summary>
    Dim img_small As New ImageList()
    Dim img_large As New ImageList()
    ''' <summary>
    ''' Only read by the Delete menu handler, where it allows removal of a whole row.
    ''' </summary>
    Dim myIsMatLabProcessor As Boolean = False

    Public Sub New(ByVal FileExtenstions() As String, Optional ByVal LimitTo2Catagories As Boolean = False)
        InitializeComponent()

        Me.ContextMenuStrip = ContextMenuStrip1
        img_small.ImageSize = New Size(16, 16)
        img_large.ImageSize = New Size(32, 32)
        Me.SmallImageList = img_small
        Me.LargeImageList = img_large
        myLimitTo2Catagories = LimitTo2Catagories
        myFileExtensions = FileExtenstions
        ' Duplicates are allowed after construction even though the field starts False; set
        ' AllowDuplicates to turn the duplicate checks on.
        myAllowDuplicates = True
        MouseDropOK = True
        myTargetIndex = -1
        myobjDelegate = Nothing

        Me.Tag = "MenuItem"

        Me.Dock = DockStyle.Fill
        Me.Scrollable = True

        Me.Alignment = System.Windows.Forms.ListViewAlignment.SnapToGrid
        Me.AllowDrop = True
        Me.MultiSelect = False
        ' Rows compare by their current index, so any sort leaves them in insertion order.
        Me.ListViewItemSorter = New ListViewIndexComparer()
        Me.View = View.Details


        With Me.Columns
            .Add("Name", 100, HorizontalAlignment.Left)
            .Add("Location", 100, HorizontalAlignment.Left)
            ' In two-column mode there is no column 2 and no subitem 2, so every write to
            ' SubItems(2) elsewhere is guarded by myLimitTo2Catagories.
            If myLimitTo2Catagories = False Then
                .Add("Value", 100, HorizontalAlignment.Left)
            End If

        End With

        AddImages()
    End Sub

    Public WriteOnly Property IsMatLabPostProcessor() As Boolean
        Set(value As Boolean)
            myIsMatLabProcessor = value
        End Set
    End Property

    Public Property NameList() As String()
        Get
            ' An empty list gives a zero-length array, since the upper bound is -1.
            Dim retval(Me.Items.Count - 1) As String
            For j = 0 To Me.Items.Count - 1
                retval(j) = Me.Items(j).Text
            Next
            Return retval
        End Get
        Set(value As String())
            Dim ParamList() As String = value
            Me.View = View.Details
            Dim ColW0 As Integer = 100

            Dim ColW1 As Integer
            Dim ColW2 As Integer

            If ParamList IsNot Nothing Then
                For j = 0 To ParamList.Count - 1
                    ' Column 0 gets 20 px plus 7 px per character of the longest name, with 100 as
                    ' the minimum; a 30-character name gives 20 + 210 = 230.
                    If ColW0 < (20 + ParamList(j).Length * 7) Then
                        ColW0 = (20 + ParamList(j).Length * 7)
                    End If
                Next
            End If

            ' The name column leaves at least 100 px for the rest; if that cap drops it below 100
            ' (a 150 px wide control gives 50), half the width is used instead, here 75.
            If ColW0 > Me.Width - 100 Then ColW0 = Me.Width - 100
            If ColW0 < 100 Then ColW0 = CInt(Me.Width / 2)

            Me.Columns(0).Width = ColW0

            ' The remaining width less 4 px is split 3:1; with Width 600 and ColW0 230, avail is
            ' 366, ColW1 is CInt(274.5) = 274 under banker's rounding, and ColW2 is 92.
            Dim avail As Integer = Me.Width - ColW0 - 4
            ColW1 = CInt(3 * avail / 4)
            ColW2 = avail - ColW1
            If myLimitTo2Catagories = True Then
                Me.Columns(1).Width = avail
            Else
                Me.Columns(1).Width = ColW1
                Me.Columns(2).Width = ColW2
            End If
            Me.View = View.Details

            ' Setting replaces every row, and each new row gets empty path (and value) subitems so
            ' that SubItems(1) and SubItems(2) can be indexed everywhere else.
            Me.Items.Clear()
            If (ParamList IsNot Nothing) Then
                For j = 0 To ParamList.Count - 1
                    Me.Items.Add(ParamList(j))
                    Me.Items(j).SubItems.Add("")
                    If myLimitTo2Catagories = False Then Me.Items(j).SubItems.Add("")
                Next
            End If
            ' AddImages skips empty paths, so new rows stay without an icon until a path is
            ' assigned.
            AddImages()
        End Set
    End Property

    ''' <summary>
    ''' Appends one row of the same shape as the NameList setter builds, with an empty path.
    ''' </summary>
    Public Sub AddSingleName(ByVal NewName As String)
        Me.Items.Add(NewName)
        Me.Items(Me.Items.Count - 1).SubItems.Add("")
        If myLimitTo2Catagories = False Then
            Me.Items(Me.Items.Count - 1).SubItems.Add("")
        End If
        AddImages()
    End Sub

    Public WriteOnly Property SetFileExtentions() As String()
        Set(ByVal value As String())
            ' The values are copied into a new array, so later changes to the caller's array do
            ' not change the filter.
            ReDim myFileExtensions(value.GetLength(0) - 1)
            For j = 0 To value.GetLength(0) - 1
                myFileExtensions(j) = value(j)
            Next
        End Set
    End Property


    Public Property AllowDuplicates() As Boolean
        Get
            AllowDuplicates = myAllowDuplicates
        End Get
        Set(ByVal value As Boolean)
            myAllowDuplicates = value
        End Set
    End Property

    Public Property CallbackDelegate() As MakeDelegate
        Get
            CallbackDelegate = myobjDelegate
        End Get
        Set(ByVal value As MakeDelegate)
            myobjDelegate = value
        End Set
    End Property


    ''' <summary>
    ''' Returns the path text of a row, or "" when index is at or beyond Items.Count.
    ''' </summary>
    Public ReadOnly Property getItemFileName(ByVal index As Integer) As String
        Get
            getItemFileName = ""
            If index < Me.Items.Count Then
                getItemFileName = Me.Items.Item(index).SubItems(1).Text
            End If
        End Get
    End Property

    ''' <summary>
    ''' True when every file-backed row holds an existing file of an allowed extension; rows whose
    ''' path Tag is set are skipped, and an empty list returns True unless RequireCount is set.
    ''' </summary>
    Public Function AllFilesExist(Optional ByVal ExtensionList() As String = Nothing, Optional ByVal RequireCount As Boolean = False) As Boolean
        If Me.Items.Count = 0 Then Return Not (RequireCount)

        Dim retval As Boolean = True
        For j = 0 To Me.Items.Count - 1
            Dim fname As String = Me.Items.Item(j).SubItems(1).Text
            If Me.Items.Item(j).SubItems(1).Tag Is Nothing Then
                If My.Computer.FileSystem.FileExists(fname) Then
                    If ExtensionList IsNot Nothing Then
                        Dim extensionExists As Boolean = False
                        For Each ext In ExtensionList
                            ' Extensions are lowercased and the suffixes stripped, so
                            ' "data.S2P_binary" matches ".s2p"; list entries are not lowercased,
                            ' so they must be given in lowercase.
                            If ext = (Path.GetExtension(fname)).ToLower.Replace("_binary", "").Replace("_archive", "") Then extensionExists = True
                            ' A .model or .cascade file (also with _archive) is accepted wherever
                            ' .s2p is in the list.
                            If ext = ".s2p" And (Path.GetExtension(fname)).ToLower.Replace("_archive", "") = ".model" Then extensionExists = True
                            If ext = ".s2p" And (Path.GetExtension(fname)).ToLower.Replace("_archive", "") = ".cascade" Then extensionExists = True
                        Next
                        If extensionExists = False Then retval = False
                    End If
                Else
                    ' An empty path also ends up here, because no file exists for it, so an
                    ' unfilled row makes the result False.
                    retval = False
                End If
            End If
        Next j
        Return retval
    End Function

    ''' <summary>
    ''' Besides setting the control's tooltip now, this text is the fallback restored by the hover
    ''' handler.
    ''' </summary>
    Public WriteOnly Property ToolTipText() As String
        Set(ByVal value As String)
            myToolTipText = value
            ToolTip1.SetToolTip(Me, myToolTipText)
        End Set
    End Property

    ''' <summary>
    ''' Opens the selected row's file or, when its path is missing or empty, offers to create or
    ''' choose one; Tag-backed rows go to the delegate.
    ''' </summary>
    Protected Overrides Sub OnItemActivate(ByVal ea As EventArgs)
        MyBase.OnItemActivate(ea)

        For Each MySelectedItem As ListViewItem In Me.SelectedItems

            Dim fname As String = MySelectedItem.SubItems(1).Text

            If MySelectedItem.SubItems(1).Tag Is Nothing Then
                If My.Computer.FileSystem.FileExists(fname) Then
                    ' The control's Name chooses the viewer: some names open text-like files in
                    ' Notepad, others open with the file's associated program.
                    Select Case Me.Name
                        Case "MeasSParams"
                            Process.Start(("notepad.exe"), """" & fname & """")
                        Case "MeasurementConditionsList"
                            Dim fileExt As String = (Path.GetExtension(fname)).ToLower
                            If (fileExt = ".dcw1p") Or (fileExt = ".dcw2p") Or
                               (fileExt = ".txt") Or (fileExt = ".raw") Or
                               (fileExt = ".nrm") Then
                                Process.Start(("notepad.exe"), """" & fname & """")
                            Else
                                Process.Start(fname)
                            End If
                        Case Else
                            Process.Start(fname)
                    End Select
                Else
                    ' The path is empty or no longer exists, so the dialog lets the user create a
                    ' new file or pick an existing one.
                    SaveFileDialog1.Title = "Create file name for a new parameter, model, or cascade, or select existing file."
                    SaveFileDialog1.OverwritePrompt = False
                    SaveFileDialog1.CreatePrompt = False
                    SaveFileDialog1.AddExtension = True
                    SaveFileDialog1.ValidateNames = True
                    Me.SaveFileDialog1.Filter =
                    "Create New Parameter|*.parameter|" +
                    "Create New Model|*.model|" +
                    "Create New Cascade|*.cascade|" +
                    "Select Existing File|*.*"
                    SaveFileDialog1.FilterIndex = 1
                    ' The filter is preselected from the row's name text; ".cascade" is tested
                    ' last, so it wins if the name contains both.
                    If InStr(MySelectedItem.SubItems(0).Text, ".model") > 0 Then SaveFileDialog1.FilterIndex = 2
                    If InStr(MySelectedItem.SubItems(0).Text, ".cascade") > 0 Then SaveFileDialog1.FilterIndex = 3
                    ' Continue For skips to the next selected item; with MultiSelect off there is
                    ' at most one.
                    If SaveFileDialog1.ShowDialog = DialogResult.Cancel Then Continue For

                    If My.Computer.FileSystem.FileExists(SaveFileDialog1.FileName) Then
                        AddToList(SaveFileDialog1.FileName, MySelectedItem.Index)
                    Else
                        Select Case (Path.GetExtension(SaveFileDialog1.FileName)).ToLower
                            ' A new file of a known type is created by CreateBlankParameterMenu,
                            ' assigned to the row and opened; other extensions do nothing.
                            Case ".parameter", ".model", ".cascade"
                                CreateBlankParameterMenu(SaveFileDialog1.FileName)
                                AddToList(SaveFileDialog1.FileName, MySelectedItem.Index)
                                Process.Start(SaveFileDialog1.FileName)
                            Case Else

                        End Select
                    End If
                End If
            Else
                ' Tag-backed rows pass an empty path and the Tag to the callback.
                myobjDelegate("", MySelectedItem.SubItems(1).Tag)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Assigns FileToAdd to row lbTargetIndex; only an index of 0 or more writes anything. An empty
    ''' FileToAdd skips the existence, extension and duplicate checks and clears the row. A missing
    ''' file shows a message when a filter is set and is silently ignored when it is Nothing.
    ''' </summary>
    Public Sub AddToList(ByVal FileToAdd As String, Optional ByVal lbTargetIndex As Integer = -1)

        If My.Computer.FileSystem.FileExists(FileToAdd) = False And FileToAdd <> "" Then
            If myFileExtensions IsNot Nothing Then
                MsgBox("File does not exist!", vbExclamation, "PELSALIO Uncertainty Calculator")
                Return
            End If
        Else

            Dim Match As Boolean = True

            If myFileExtensions IsNot Nothing And FileToAdd <> "" Then
                Match = False
                For j = 0 To myFileExtensions.Count - 1
                    ' The same extension rules as AllFilesExist: lowercased, _binary and _archive
                    ' stripped, and .model or .cascade accepted in place of .s2p.
                    If myFileExtensions(j).ToLower = (Path.GetExtension(FileToAdd)).ToLower.Replace("_binary", "").Replace("_archive", "") Then
                        Match = True
                    End If
                    If (myFileExtensions(j).ToLower = ".s2p") And (Path.GetExtension(FileToAdd)).ToLower.Replace("_archive", "") = ".model" Then Match = True
                    If (myFileExtensions(j).ToLower = ".s2p") And (Path.GetExtension(FileToAdd)).ToLower.Replace("_archive", "") = ".cascade" Then Match = True
                Next
            End If
            If Match = True Then

                If Me.Items.Count > 0 And FileToAdd <> "" And myAllowDuplicates = False Then
                    Dim Dup As Boolean = False
                    For j = 0 To Me.Items.Count - 1
                        ' Compared case-insensitively against every row, the target row too, so
                        ' reassigning a row its own path is also rejected.
                        If Me.Items(j).SubItems(1).Text.ToLower = FileToAdd.ToLower Then
                            Dup = True
                        End If

                    Next
                    If Dup = True Then Return
                End If

                If lbTargetIndex >= 0 Then
                    Me.Items.Item(lbTargetIndex).SubItems(1).Text = FileToAdd
                    ' Clearing the Tag turns a Tag-backed row into a file-backed one.
                    Me.Items.Item(lbTargetIndex).SubItems(1).Tag = Nothing

                    If myLimitTo2Catagories = False Then
                        Dim val As String = ""
                        If My.Computer.FileSystem.FileExists(FileToAdd) AndAlso (Path.GetExtension(FileToAdd)).ToLower = ".parameter" Then
                            ' Only existing .parameter files get a value; anything else, clearing
                            ' included, leaves the value cell empty.
                            val = GoGetValues(FileToAdd, False)
                        End If
                        Me.Items.Item(lbTargetIndex).SubItems(2).Text = val
                        Me.Items.Item(lbTargetIndex).SubItems(2).Tag = Nothing
                    End If
                    AddImages()
                    ' The callback gets Nothing as its second argument and runs only for a
                    ' non-empty path that exists.
                    Dim aNode As System.Xml.XmlElement = Nothing
                    If FileToAdd <> "" And myobjDelegate IsNot Nothing Then
                        If My.Computer.FileSystem.FileExists(FileToAdd) Then myobjDelegate(FileToAdd, aNode)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each extension's icon is fetched from the shell once, using the first file seen with that
    ''' extension, then reused through ImageKey; files without an extension share the key "".
    ''' </summary>
    Public Sub AddImages()

        If Me.Items.Count = 0 Then
            Return
        End If
        ' BeginUpdate and EndUpdate hold off redrawing while keys change, so the list repaints
        ' once.
        BeginUpdate()
        For Each File As ListViewItem In Me.Items
            Dim fname As String = File.SubItems(1).Text
            If fname = "" Then
            Else

                Dim ext As String = (IO.Path.GetExtension(fname)).ToLower


                ' Put the file icons in the image list.
                If img_small.Images.Keys.Contains(ext) = False Then
                    img_small.Images.Add(ext, GetFileIconModule.GetShellIconAsImage(fname, False))
                    img_large.Images.Add(ext, GetFileIconModule.GetShellIconAsImage(fname, True))
                End If

                File.ImageKey = ext
            End If
        Next
        EndUpdate()
    End Sub
    ''' <summary>
    ''' Re-reads the value cell of each row holding an existing .parameter file; other rows keep
    ''' their current value text.
    ''' </summary>
    Public Sub RefreshParameterList()
        If myLimitTo2Catagories = True Then Return

        For Each File As ListViewItem In Me.Items
            Dim fname As String = File.SubItems(1).Text
            If fname = "" Then
            Else
                If My.Computer.FileSystem.FileExists(fname) Then
                    Dim val As String = ""
                    If (Path.GetExtension(fname)).ToLower = ".parameter" Then
                        val = GoGetValues(fname, False)
                        File.SubItems(2).Text = val
                    End If
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Starts a file drag of the selected rows: Tag-backed rows are first written out by
    ''' MakeFileFromXMLFragement, file-backed rows give their path.
    ''' </summary>
    Private Sub myListView_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles Me.ItemDrag
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            If SelectedItems.Count > 0 Then

                Dim MyStringArray(SelectedItems.Count - 1) As String

                Dim FoundTag As Boolean = False
                Dim myIndex As Integer = -1


                For Each selectedItem As System.Windows.Forms.ListViewItem In SelectedItems

                    Dim MyString As String = selectedItem.SubItems(1).Text

                    If Not (selectedItem.SubItems(1).Tag Is Nothing) Then
                        MyString = MakeFileFromXMLFragement(selectedItem.SubItems(1).Tag, "")
                    Else
                        ' A file-backed row with an empty or missing path sets FoundTag, and then
                        ' no drag is started.
                        If My.Computer.FileSystem.FileExists(MyString) = False Then FoundTag = True
                    End If

                    myIndex = myIndex + 1
                    MyStringArray(myIndex) = MyString
                Next

                If Not (FoundTag) Then

                    Dim dragData As New DataObject(DataFormats.FileDrop, MyStringArray)

                    'Start Drag-and-Drop operation on items selected in listView.
                    Me.DoDragDrop(dragData, DragDropEffects.Copy)
                End If
            End If
        End If
    End Sub

    Private Class ListViewIndexComparer
        Implements System.Collections.IComparer
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            ' The difference of the two indexes orders rows by position: negative, zero or
            ' positive.
            Return (DirectCast(x, ListViewItem)).Index - (DirectCast(y, ListViewItem)).Index
        End Function
    End Class


    ''' <summary>
    ''' Checks a file drag on entry and stores the result in MouseDropOK for DragOver, so the checks
    ''' run once per drag.
    ''' </summary>
    Private Sub myListView_DragEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter


        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            MouseDropOK = True
            ' No extension list (Nothing) or an empty first extension accepts any file type; an
            ' empty list accepts none, as in AddToList.
            If myFileExtensions IsNot Nothing AndAlso (myFileExtensions.Length = 0 OrElse myFileExtensions(0) <> "") Then
                Dim MyStringArray() As String = CType(e.Data.GetData(DataFormats.FileDrop), String())
                ' A drop fills one row, so with a filter active only a single file is accepted,
                ' and the loop below runs once.
                If MyStringArray.Count <> 1 Then
                    MouseDropOK = False
                    Return
                End If
                If MyStringArray.Count > 0 Then


                    For j As Integer = 0 To MyStringArray.Count - 1
                        Dim FileMatch As Boolean = False
                        For i = 0 To myFileExtensions.Count - 1
                            If myFileExtensions(i).ToLower = (Path.GetExtension(MyStringArray(j))).ToLower.Replace("_binary", "").Replace("_archive", "") Then
                                FileMatch = True
                            End If
                            If (myFileExtensions(i).ToLower = ".s2p") And (Path.GetExtension(MyStringArray(j))).ToLower.Replace("_archive", "") = ".model" Then FileMatch = True
                            If (myFileExtensions(i).ToLower = ".s2p") And (Path.GetExtension(MyStringArray(j))).ToLower.Replace("_archive", "") = ".cascade" Then FileMatch = True

                        Next
                        ' Returning here keeps MouseDropOK False, so DragOver shows no drop
                        ' effect.
                        If FileMatch <> True Then
                            MouseDropOK = False
                            Return
                        Else
                            Dim Dup As Boolean = False
                            If myAllowDuplicates = False Then
                                For Each tileMatch As ListViewItem In Me.Items
                                    If (tileMatch.SubItems(1).Text.ToLower = MyStringArray(j).ToLower) Then
                                        Dup = True
                                    End If
                                Next
                            End If
                            If Dup = True Then
                                MouseDropOK = False
                                Return
                            End If

                        End If
                    Next

                End If
            End If

            MouseDropOK = True
            e.Effect = System.Windows.Forms.DragDropEffects.Copy
        Else
            ' Other data, such as a dragged ListViewItem, gets whatever effect the source allows.
            e.Effect = e.AllowedEffect
        End If

    End Sub

    Private Sub myListView_DragOver(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragOver


        ' if you wanted to scroll the listview or otherwise
        ' visually notify the user, you would set that up here.
        Dim p As Point = Me.PointToClient(New Point(e.X, e.Y))


        ' Copy is shown only over a row and only when DragEnter accepted the data.
        Dim ItemNdx As Integer = Me.GetItemIndexUnderMouse()

        If ItemNdx >= 0 And MouseDropOK = True Then
            e.Effect = System.Windows.Forms.DragDropEffects.Copy
        Else
            e.Effect = System.Windows.Forms.DragDropEffects.None
        End If

    End Sub 'myListView_DragOver

    Private Sub myListView_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DragLeave
        'reset insertion mark pos since we know we're
        'leaving the control
        Me.InsertionMark.Index = -1
        ' Resetting here means the next drag starts from the accepted state until DragEnter checks
        ' it.
        MouseDropOK = True
    End Sub 'myListView_DragLeave

    Private Sub myListView_DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop


        MouseDropOK = True

        If e.Data.GetDataPresent(DataFormats.FileDrop) Then


            ' Assign the files to an array. 
            Dim MyStringArray() As String = CType(e.Data.GetData(DataFormats.FileDrop), String())
            ' Only a single dropped file is used, replacing the path of the row under the mouse;
            ' several files are ignored.
            If MyStringArray.Length = 1 Then

                ' Return if the index is not valid. 
                Dim tgtIndex As Integer = Me.GetItemIndexUnderMouse()
                If (tgtIndex < 0) Or (tgtIndex >= Me.Items.Count) Then Return

                AddToList(MyStringArray(0), tgtIndex)
            End If

        Else
            ' Retrieve the index of the drop target.
            Dim tgtIndex As Integer = Me.GetItemIndexUnderMouse()

            ' If the tgtIndex exists, the user is inserting.
            If (tgtIndex >= 0) Then

                Dim insertedItem As ListViewItem
                ' Non-file data is read as a ListViewItem, and its path is copied into the target
                ' row.
                insertedItem = CType(e.Data.GetData(GetType(ListViewItem)), ListViewItem)

                If Not (IsNothing(insertedItem)) Then
                    AddToList(insertedItem.SubItems(1).Text, tgtIndex)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the index of the row under the cursor, or -1. A direct hit test comes first; on a
    ''' miss it steps left 90 px at a time, for at most the control's width, until a row is hit.
    ''' Otherwise it scans every row's subitems, and the last match wins.
    ''' </summary>
    Public Function GetItemIndexUnderMouse() As Integer
        Dim myScreenPt As Point
        myScreenPt = Me.PointToClient(MousePosition)

        Dim ItemNdx As Integer = -1


        Dim aLVItem As ListViewItem = MyBase.GetItemAt(myScreenPt.X, myScreenPt.Y)


        If (Not (aLVItem Is Nothing)) Then

            ItemNdx = aLVItem.Index  ' Get index under the mouse.

        Else

            ' Example: at X 450 beyond the first column the tests run at 360, 270, 180 and so on
            ' until one falls within a row, which gives that row's index for the same Y.
            Dim X As Integer = myScreenPt.X - 90

            While (MyBase.GetItemAt(X, myScreenPt.Y) Is Nothing) And (X > myScreenPt.X - Me.Width)
                X -= 90
            End While

            If (Not (MyBase.GetItemAt(X, myScreenPt.Y) Is Nothing)) Then

                ' NOTE: This happens when the mouse is not on the highlighted area of the ListViewItem
                ItemNdx = MyBase.GetItemAt(X, myScreenPt.Y).Index  ' Get index under the mouse.

            Else
                For Each aLVItem2 As ListViewItem In Me.Items
                    If Not (aLVItem2.GetSubItemAt(myScreenPt.X, myScreenPt.Y) Is Nothing) Then
                        ItemNdx = aLVItem2.Index
                    End If
                Next


            End If

        End If

        Return (ItemNdx)

    End Function

    Private Sub ContextMenuStrip1_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening
        myTargetIndex = GetItemIndexUnderMouse()
        ' Item 0 is enabled only when the clicked row's path is an existing file.
        ContextMenuStrip1.Items(0).Enabled = False
        If myTargetIndex >= 0 Then
            ContextMenuStrip1.Items(0).Enabled = My.Computer.FileSystem.FileExists(Me.Items(myTargetIndex).SubItems(1).Text)
        End If
    End Sub

    Private Sub ToolStripItemClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemClear.Click
        ' An empty path makes AddToList clear the row's path and value.
        AddToList("", myTargetIndex)
    End Sub

    Private Sub ToolStripItemDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripItemDelete.Click
        ' Removal happens only in post-processor mode and for rows after the first, so row 0 is
        ' cleared instead, like any other row in the default mode.
        If myIsMatLabProcessor = True And myTargetIndex > 0 And Me.Items.Count > myTargetIndex Then
            Me.Items(myTargetIndex).Remove()
            Return
        End If
        AddToList("", myTargetIndex)
    End Sub

    ''' <summary>
    ''' Works like the no-file branch of OnItemActivate, with no filter preselected and
    ''' myTargetIndex as the target; with no row under the mouse nothing is assigned, but a new file
    ''' is still created and opened.
    ''' </summary>
    Private Sub ToolStripItemCreate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripItemCreate.Click
        SaveFileDialog1.Title = "Create file name for a new parameter, model, or cascade, or select existing file."
        SaveFileDialog1.OverwritePrompt = False
        SaveFileDialog1.CreatePrompt = False
        SaveFileDialog1.AddExtension = True
        SaveFileDialog1.ValidateNames = True
        Me.SaveFileDialog1.Filter =
        "Create New Parameter|*.parameter|" +
        "Create New Model|*.model|" +
        "Create New Cascade|*.cascade|" +
        "Select Existing File|*.*"
        SaveFileDialog1.FilterIndex = 1
        If SaveFileDialog1.ShowDialog = DialogResult.Cancel Then Return

        If My.Computer.FileSystem.FileExists(SaveFileDialog1.FileName) Then
            AddToList(SaveFileDialog1.FileName, myTargetIndex)
        Else
            Select Case (Path.GetExtension(SaveFileDialog1.FileName)).ToLower
                Case ".parameter", ".model", ".cascade"
                    CreateBlankParameterMenu(SaveFileDialog1.FileName)
                    AddToList(SaveFileDialog1.FileName, myTargetIndex)
                    Process.Start(SaveFileDialog1.FileName)
                Case Else

            End Select
        End If


    End Sub


    Private Sub ToolStripItemPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripItemPaste.Click

        If My.Computer.Clipboard.ContainsFileDropList Then
            Dim FileCollection As New StringCollection
            ' Every file goes to the same row, so the last one AddToList accepts remains; with
            ' duplicates disallowed, later files matching the row are skipped.
            For Each FileToAdd As String In My.Computer.Clipboard.GetFileDropList
                AddToList(FileToAdd, myTargetIndex)
            Next FileToAdd
        Else
            If My.Computer.Clipboard.ContainsText Then
                ' Clipboard text is taken as a path and goes through the same checks.
                Dim FileToAdd As String = My.Computer.Clipboard.GetText
                AddToList(FileToAdd, myTargetIndex)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Opens the target row's existing file with its associated program, or passes a Tag-backed
    ''' row's Tag to the delegate.
    ''' </summary>
    Private Sub ToolStripItemEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripItemEdit.Click
        If myTargetIndex >= 0 Then

            Dim fname As String = Me.Items.Item(myTargetIndex).SubItems(1).Text
            If Me.Items.Item(myTargetIndex).SubItems(1).Tag Is Nothing Then
                If My.Computer.FileSystem.FileExists(fname) Then
                    Process.Start(fname)
                End If
            Else
                myobjDelegate("", Me.Items.Item(myTargetIndex).SubItems(1).Tag)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Turns on the per-row tooltips built in the MouseMove handler.
    ''' </summary>
    Public WriteOnly Property UpdateToolTipText() As Boolean
        Set(ByVal value As Boolean)
            myUpdateToolTipText = value
        End Set
    End Property

    ''' <summary>
    ''' Runs on every mouse move, but rebuilds the tooltip only when the row under the mouse
    ''' changes, so a .parameter file is not re-read on each move.
    ''' </summary>
    Private Sub FileHorizontalListView_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseMove
        If myUpdateToolTipText = True Then

            Dim ItemIndex As Integer = GetItemIndexUnderMouse()


            If Not (myHoverIndex = ItemIndex) Then
                myHoverIndex = ItemIndex
                If ItemIndex < 0 Then
                    ToolTip1.SetToolTip(Me, myToolTipText)
                    Return
                End If
                Dim filename As String = Me.Items(ItemIndex).SubItems(1).Text
                If My.Computer.FileSystem.FileExists(filename) Then
                    Dim myExtension As String = IO.Path.GetExtension(filename).ToLower
                    If myExtension = ".parameter" Then
                        Dim aTIP As String = IO.Path.GetFileNameWithoutExtension(filename)
                        ' A .parameter file shows its name without extension followed by its full
                        ' values.
                        aTIP = aTIP & ": " & GoGetValues(filename, True)
                        ToolTip1.SetToolTip(Me, aTIP)
                    Else
                        Dim aTIP As String = IO.Path.GetFileName(filename)
                        ToolTip1.SetToolTip(Me, aTIP)
                    End If
                Else
                    ToolTip1.SetToolTip(Me, myToolTipText)
                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' Loads the file as XML and reads its value through MechanismSuppport; FullValues picks
    ''' BaseValues (used for tooltips) over BaseValue (used for the value column).
    ''' </summary>
    Private Function GoGetValues(ByVal FileName As String, Optional ByVal FullValues As Boolean = True) As String
        Dim xmlDoc As New Xml.XmlDocument()
        ' With no resolver, Load does not fetch external DTDs or entities named in the file.
        xmlDoc.XmlResolver = Nothing

        ' Retries for up to 5 seconds until Load succeeds, for example while another process still
        ' holds the file. Between tries it spins 100 square roots and pumps messages so the window
        ' keeps responding. A file that is not XML, or that still cannot be read, gives no values.
        Dim LoadTime As Stopwatch = Stopwatch.StartNew()
        Do
            Try
                xmlDoc.Load(FileName)
                Exit Do
            Catch ex As Xml.XmlException
                ' Malformed XML gives up at once and returns "" instead of retrying.
                Return ""
            Catch ex As Exception
                If LoadTime.ElapsedMilliseconds >= 5000 Then Return ""
                Dim x As Double = 1.1
                For i = 1 To 100
                    x = Math.Sqrt(x)
                    Application.DoEvents()
                Next
            End Try
        Loop

        ' The values are read only after MechanismValue(Nothing) has run on the loaded document.
        Dim aMechanism As New CustomFormControls.MechanismSuppport(xmlDoc)

        aMechanism.MechanismValue(Nothing)
        If FullValues = True Then
            GoGetValues = aMechanism.BaseValues
        Else
            GoGetValues = aMechanism.BaseValue
        End If
    End Function

End Class
