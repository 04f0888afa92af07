' A file-list control shows files as a row of icons. Each item shows the file name without its
' extension and keeps the full path in its second subitem. Files come in through AddToList from
' drag-and-drop, the Paste menu or other callers. AddToList filters by extension, existence and
' duplicates, inserts the item at a position, refreshes icons and width through AddImages and
' AdjustWidth, and then notifies the callback delegate. When the context menu opens, the item
' under the mouse is stored in myTargetIndex, which Delete, Paste and Edit then use; dragging an
' item inside the list moves it to the insertion mark.
Imports System.Xml
Imports System.ComponentModel
''' <summary>
''' Invoked with the path and a Nothing element after a file is added. It is invoked with an empty
''' path and the XmlElement held in the path subitem's Tag when a tagged item is activated or
''' edited.
''' </summary>
Public Delegate Sub MakeDelegate(ByVal FileName As String, ByVal Elem As XmlElement)

Public Class FLV_VariableIconList

    ''' <summary>
    ''' Index of the item under the mouse when the context menu opened, or -1 when there was none;
    ''' the Delete, Paste and Edit handlers read it.
    ''' </summary>
    Private myTargetIndex As Integer = -1
    Private myobjDelegate As MakeDelegate = Nothing
    ''' <summary>
    ''' Set False by DragEnter when a dragged file is disallowed or already listed; DragLeave and
    ''' DragDrop set it back to True.
    ''' </summary>
    Private MouseDropOK As Boolean = True
    Private myFileExtensions() As String = Nothing   'these are the possible file extensions, that is, the file types allowed
    Private myAllowDuplicates As Boolean = False
    Private myToolTipText As String = ""
    Private myUpdateToolTipText As Boolean = False
    Private myHScrollWidth As Integer = 0
    Private myAcceptOnlyOne As Boolean = False
    ''' <summary>
    ''' Starts at -2 so the first mouse move counts as a change, even over blank space where the
    ''' index is -1, and sets the tooltip.
    ''' </summary>
    Private myHoverIndex As Integer = -2

    ''' <summary>
    ''' Both image lists are keyed by lowercase extension, so each extension's icon is fetched once
    ''' and shared by every item with that extension.
    ''' </summary>
    Private img_small As New System.Windows.Forms.ImageList
    Private img_large As New System.Windows.Forms.ImageList

    ''' <summary>
    ''' Orders items by their current index, so sorting keeps whatever order insertions and moves
    ''' have produced.
    ''' </summary>
    Private Class ListViewIndexComparer
        Implements System.Collections.IComparer

        Public Function Compare(ByVal x As Object, _
            ByVal y As Object) As Integer _
            Implements IComparer.Compare

            ' Indexes are never negative, so the subtraction cannot overflow, and its sign gives
            ' the order IComparer expects.
            Return CType(x, ListViewItem).Index - _
              CType(y, ListViewItem).Index
        End Function

    End Class

    ''' <summary>
    ''' Passing Nothing for FileExtensions turns off the extension filter and the missing-file
    ''' message in AddToList. Duplicates are allowed by default here, although the field starts
    ''' False.
    ''' </summary>
    Public Sub New(ByVal FileExtensions() As String)
        MyBase.new()
        Me.InitializeComponent()
        Me.ContextMenuStrip = Me.ContextMenuStrip1

        img_small.ImageSize = New Size(16, 16)
        img_large.ImageSize = New Size(32, 32)
        SmallImageList = img_small
        LargeImageList = img_large

        Me.myFileExtensions = FileExtensions
        Me.myAllowDuplicates = True
        Me.MouseDropOK = True
        Me.myTargetIndex = -1
        Me.myobjDelegate = Nothing
        Me.Tag = "MenuItem"
        Me.Dock = DockStyle.Fill
        ' The list does not scroll itself; instead, AdjustWidth widens the control to fit the
        ' icons.
        Me.Scrollable = False
        Me.Alignment = ListViewAlignment.SnapToGrid
        Me.AllowDrop = True
        Me.MultiSelect = False
        Me.ListViewItemSorter = New ListViewIndexComparer()
        Me.View = View.LargeIcon

        Me.AddImages()

    End Sub


    ''' <summary>
    ''' Minimum width used by AdjustWidth; a new value takes effect on the next AdjustWidth call.
    ''' </summary>
    Public WriteOnly Property HScrollWidth() As Integer
        Set(ByVal MinimumWidth As Integer)
            Me.myHScrollWidth = MinimumWidth
        End Set
    End Property

    Public Property AllowDuplicates() As Boolean
        Set(ByVal value As Boolean)
            Me.myAllowDuplicates = value
        End Set
        Get
            Return Me.myAllowDuplicates
        End Get
    End Property

    Public Property CallbackDelegate() As MakeDelegate
        Get
            Return Me.myobjDelegate
        End Get
        Set(ByVal value As MakeDelegate)
            Me.myobjDelegate = value
        End Set
    End Property

    ''' <summary>
    ''' Relabels menu item 3, which Opening enables as delete, and empties the list from the end.
    ''' AddImages then returns at once because no items are left.
    ''' </summary>
    Public Sub SetUpList()

        Me.View = View.LargeIcon

        Me.ContextMenuStrip1.Items.Item(3).Text = "Delete"

        Do Until Me.Items.Count = 0 'if something did get in the list, empty it, both gui and data members
            Me.Items.RemoveAt(Me.Items.Count - 1)
        Loop

        Call AddImages()

    End Sub

    ''' <summary>
    ''' Only items whose path subitem has no Tag are checked on disk; tagged items count as present,
    ''' and an empty list gives True.
    ''' </summary>
    Public Function AllFilesExist() As Boolean

        If Me.Items.Count = 0 Then Return True

        Dim flag As Boolean = True
        For i As Integer = 0 To Me.Items.Count - 1
            Dim fname As String = Me.Items.Item(i).SubItems.Item(1).Text
            If Me.Items.Item(i).SubItems.Item(1).Tag Is Nothing Then
                If Not My.Computer.FileSystem.FileExists(fname) Then
                    flag = False
                End If
            End If
        Next
        Return flag
    End Function


    ''' <summary>
    ''' Also serves as the fallback tooltip that hover handling restores when no per-item text
    ''' applies.
    ''' </summary>
    Public WriteOnly Property ToolTipText() As String
        Set(ByVal value As String)
            myToolTipText = value
            ToolTip1.SetToolTip(Me, myToolTipText)
        End Set
    End Property

    ''' <summary>
    ''' When True, AddToList clears the list before each accepted add, so at most one item remains.
    ''' </summary>
    Public WriteOnly Property AcceptOnlyOne() As Boolean
        Set(ByVal value As Boolean)
            myAcceptOnlyOne = value
        End Set
    End Property
    Public Sub RefreshNameList()

        Call AddImages() 'then do the adding

    End Sub
    ''' <summary>
    ''' Untagged items open with the shell when their file exists; tagged items go to the callback
    ''' delegate instead.
    ''' </summary>
    Protected Overrides Sub OnItemActivate(ByVal ea As System.EventArgs)
        MyBase.OnItemActivate(ea)
        'This code occurs on a double click event or end key press
        Dim theitem As ListViewItem
        For Each theitem In Me.SelectedItems
            Dim fname As String = theitem.SubItems.Item(1).Text  'get path name
            If theitem.SubItems.Item(1).Tag Is Nothing Then
                If My.Computer.FileSystem.FileExists(fname) Then
                    System.Diagnostics.Process.Start(fname)
                End If
            Else
                ' The empty file name lets the delegate tell an activation apart from the call
                ' made after an add.
                Me.myobjDelegate.Invoke("", CType(theitem.SubItems.Item(1).Tag, XmlElement))

            End If

        Next
        Return
    End Sub


    ''' <summary>
    ''' An empty FileToAdd passes every check but adds nothing, because each later step requires a
    ''' non-empty name. When lbTargetIndex is -1, or not below the item count, the item is appended.
    ''' </summary>
    Public Sub AddToList(ByVal FileToAdd As String, Optional ByVal lbTargetIndex As Integer = -1)
        'first check if the file exists
        If Not My.Computer.FileSystem.FileExists(FileToAdd) And FileToAdd <> "" Then
            If Not myFileExtensions Is Nothing Then
                MsgBox("File does not exist!", MsgBoxStyle.Exclamation, "PELSALIO Uncertainty Calculator")
            End If
            Exit Sub

        End If

        Dim flag As Boolean = True
        ' With no extension list, flag stays True and any existing file is accepted.
        If (Not myFileExtensions Is Nothing) And FileToAdd <> "" Then
            flag = False
            For i As Integer = 0 To myFileExtensions.Count() - 1
                ' Suffixes are stripped before comparing. With allowed {".s2p"}, "x.s2p_binary"
                ' becomes ".s2p" and matches; "y.model_archive" becomes ".model" and is accepted
                ' by the next rule.
                If myFileExtensions(i).ToLower() = IO.Path.GetExtension(FileToAdd).ToLower.Replace("_binary", "").Replace("_archive", "") Then flag = True
                If myFileExtensions(i).ToLower() = ".s2p" And IO.Path.GetExtension(FileToAdd).ToLower.Replace("_archive", "") = ".model" Then flag = True
                If myFileExtensions(i).ToLower() = ".s2p" And IO.Path.GetExtension(FileToAdd).ToLower.Replace("_archive", "") = ".cascade" Then flag = True
            Next

        End If


        If flag = False Then
            Exit Sub
        End If

        'at this point, check if the entry already exists
        If Me.Items.Count > 0 And FileToAdd <> "" And Me.myAllowDuplicates = False Then
            Dim bFound As Boolean = False
            For i As Integer = 0 To Me.Items.Count() - 1
                If Me.Items.Item(i).SubItems.Item(1).Text.ToLower = FileToAdd.ToLower() Then

                    bFound = True
                End If
            Next i
            If bFound Then Exit Sub
        End If

        If FileToAdd <> "" Then

            ' After clearing, any lbTargetIndex is out of range, so the new item falls through to
            ' Add.
            If Me.myAcceptOnlyOne Then Me.Items.Clear()

            Dim itm As New ListViewItem(System.IO.Path.GetFileNameWithoutExtension(FileToAdd))
            itm.SubItems.Add(FileToAdd) 'store file name for later use

            ' Example: with 3 items, target 1 inserts before the second item, while target 3 or -1
            ' appends.
            If lbTargetIndex >= 0 And Me.Items.Count > lbTargetIndex Then
                Me.Items.Insert(lbTargetIndex, itm)
            Else
                Me.Items.Add(itm)
            End If

            ' Runs over every item, so the icon and the control width are refreshed together.
            AddImages()

            ' elem is never filled here, so the delegate always receives Nothing as the element on
            ' the add path.
            Dim elem As XmlElement = Nothing
            If FileToAdd <> "" And Not myobjDelegate Is Nothing _
                                            AndAlso My.Computer.FileSystem.FileExists(FileToAdd) Then 'call a subroutine to fill in Value and Base Unit
                Me.myobjDelegate.Invoke(FileToAdd, elem)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Assigns each item the icon for its extension and then resizes the control. It returns before
    ''' AdjustWidth when the list is empty, which is why ClearItems and Delete call AdjustWidth
    ''' themselves.
    ''' </summary>
    Public Sub AddImages()
        If Me.Items.Count = 0 Then Exit Sub

        Me.BeginUpdate()

        For i As Integer = 0 To Me.Items.Count - 1

            Dim FileToAdd As String = Me.Items.Item(i).SubItems.Item(1).Text  'get file name

            ' Items with an empty path are skipped and get no image key.
            If FileToAdd = "" Then GoTo Proceed

            If True Then
                Dim ext As String = System.IO.Path.GetExtension(FileToAdd).ToLower

                ' The first file seen with an extension supplies the icon for all later files with
                ' that extension.
                If Not img_small.Images.Keys.Contains(ext) Then
                    img_small.Images.Add(ext, GetFileIconModule.GetShellIconAsImage(FileToAdd, False))
                    img_large.Images.Add(ext, GetFileIconModule.GetShellIconAsImage(FileToAdd, True))
                End If
                Me.Items.Item(i).ImageKey = ext

            End If

Proceed:
        Next

        Call AdjustWidth() 'the width has to be the maximum of the icons (100*Count) and the hscrollbar width
        Me.EndUpdate()
    End Sub

    ''' <summary>
    ''' Example: 4 items give 380 pixels, which becomes 500 if HScrollWidth is 500; an empty list
    ''' still gets 95.
    ''' </summary>
    Public Sub AdjustWidth()
        'set the width to enlarge the horizontal scroll bar
        Dim iWidth As Integer = Me.Items.Count * 95

        If iWidth = 0 Then iWidth = 95

        If iWidth < Me.myHScrollWidth Then iWidth = Me.myHScrollWidth

        Me.Width = iWidth
    End Sub


    ''' <summary>
    ''' Passes the ListViewItem itself as drag data; DragDrop recognises it when no FileDrop format
    ''' is present.
    ''' </summary>
    Private Sub myListView_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles MyBase.ItemDrag
        DoDragDrop(e.Item, DragDropEffects.Move)
    End Sub

    Private Sub myListView_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles MyBase.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then  'This event handler enables your application to determine if the 
            Me.MouseDropOK = True
            ' An empty first extension turns off validation, so any files are accepted; an empty
            ' list accepts none, as in AddToList.
            If Me.myFileExtensions IsNot Nothing AndAlso (Me.myFileExtensions.Length = 0 OrElse Me.myFileExtensions(0) <> "") Then
                ' Every dropped file must pass the same extension test as AddToList. One bad or
                ' duplicate file refuses the whole drop by returning before e.Effect is set to
                ' Copy.
                Dim files() As String = CType(e.Data.GetData(DataFormats.FileDrop), String())
                If files.Count > 0 Then
                    For iv As Integer = 0 To files.Count() - 1
                        Dim bValid As Boolean = False
                        For i As Integer = 0 To Me.myFileExtensions.Count() - 1

                            If myFileExtensions(i).ToLower() = IO.Path.GetExtension(files(iv)).ToLower.Replace("_binary", "").Replace("_archive", "") Then bValid = True
                            If myFileExtensions(i).ToLower() = ".s2p" And IO.Path.GetExtension(files(iv)).ToLower.Replace("_archive", "") = ".model" Then bValid = True
                            If myFileExtensions(i).ToLower() = ".s2p" And IO.Path.GetExtension(files(iv)).ToLower.Replace("_archive", "") = ".cascade" Then bValid = True

                        Next
                        If Not bValid Then
                            Me.MouseDropOK = False
                            Exit Sub
                        End If

                        'now make sure there is no duplicate
                        bValid = False
                        If Not myAllowDuplicates Then
                            For Each lvi As ListViewItem In Me.Items

                                Dim cot As String = lvi.SubItems.Item(1).Text
                                If cot.ToLower = files(iv).ToLower Then
                                    bValid = True
                                End If
                            Next
                        End If
                        If bValid Then
                            Me.MouseDropOK = False
                            Exit Sub
                        End If
                    Next



                End If
            End If

            Me.MouseDropOK = True
            e.Effect = DragDropEffects.Copy  'this code is executed when the pointer is dragged into the control, allowing 
            'it to determine whether to allow a drop.
        Else
            ' Non-file data, such as an item dragged within the list, takes whatever effect the
            ' source allows, which is Move for ItemDrag.
            e.Effect = e.AllowedEffect
        End If
    End Sub

    ''' <summary>
    ''' Places the insertion mark at the nearest item, after it when the pointer is past its
    ''' midpoint. Example: bounds left 100, width 90 give a midpoint of 145, so x = 150 puts the
    ''' mark after.
    ''' </summary>
    Private Sub myListView_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles MyBase.DragOver
        Dim pt As Point = Me.PointToClient(New Point(e.X, e.Y))
        Dim targetIndex As Integer = InsertionMark.NearestIndex(pt)
        If targetIndex > -1 Then
            Dim itemBounds As Rectangle = Me.GetItemRect(targetIndex)
            If pt.X > itemBounds.Left + itemBounds.Width / 2 Then
                InsertionMark.AppearsAfterItem = True
            Else
                InsertionMark.AppearsAfterItem = False
            End If
        End If
        ' -1 hides the mark when no item is near.
        InsertionMark.Index = targetIndex
    End Sub


    Private Sub myListView_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DragLeave
        InsertionMark.Index = -1
        Me.MouseDropOK = True
    End Sub

    Private Sub myListView_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles MyBase.DragDrop
        Me.MouseDropOK = True
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Dim targetIndex As Integer = InsertionMark.Index
            ' A mark shown after the item shifts the target one place right; a target equal to the
            ' item count makes AddToList append.
            If targetIndex >= 0 AndAlso InsertionMark.AppearsAfterItem Then targetIndex += 1
            InsertionMark.Index = -1


            Dim files() As String = CType(e.Data.GetData(DataFormats.FileDrop), String())
            ' Every file is inserted at the same index, so several files end up in reverse order.
            ' Example: dropping A then B at 1 leaves B at 1 and A at 2.
            If Me.Items.Count > 0 And targetIndex >= 0 Then
                For i As Integer = 0 To files.Length - 1

                    AddToList(files(i), targetIndex)



                Next
            Else
                For i As Integer = 0 To files.Length - 1

                    AddToList(files(i))

                Next
            End If
            Exit Sub
        End If


        ' Item reorder: this path is reached only when the dropped data is not a file list.
        Dim InsertBeforeIndex As Integer = InsertionMark.Index
        If InsertBeforeIndex = -1 Then
            Exit Sub
        End If
        If InsertionMark.AppearsAfterItem Then InsertBeforeIndex += 1
        Dim LBI As ListViewItem = CType(e.Data.GetData(GetType(ListViewItem)), ListViewItem)
        If LBI Is Nothing Then Exit Sub

        Dim insertitem As ListViewItem = LBI

        ' The clone is inserted before the original is removed, so the index computed against the
        ' unchanged list applies. Example: moving item 0 to after item 2 inserts at 3, removes
        ' index 0, and the clone ends up at 2.
        Me.Items.Insert(InsertBeforeIndex, CType(insertitem.Clone, ListViewItem))
        Me.Items.Remove(LBI)


    End Sub


    ''' <summary>
    ''' Converts the screen mouse position to client coordinates. If no item is at that point, it
    ''' probes leftwards at the same height in 90-pixel steps, then tests each item's subitems. It
    ''' returns -1 when nothing is found.
    ''' </summary>
    Public Function GetItemIndexUnderMouse() As Integer ' when the click does happen inside the control, you need to
        'get the index of the item that was selected... get that index
        Dim pos As Point = Me.PointToClient(Windows.Forms.Control.MousePosition)
        Dim bResult As Integer = -1

        Dim lvi As ListViewItem = Me.GetItemAt(pos.X, pos.Y)
        If lvi IsNot Nothing Then
            bResult = lvi.Index()
        Else
            'here the user probably clicked on a non-visible image
            Dim x As Integer = pos.X - 90

            ' The probe stops at the first item found or once it has moved a full control width to
            ' the left.
            Do Until (Me.GetItemAt(x, pos.Y)) IsNot Nothing Or x <= pos.X - Me.Width
                x -= 90

            Loop
            If Me.GetItemAt(x, pos.Y) IsNot Nothing Then
                bResult = Me.GetItemAt(x, pos.Y).Index
            Else 'at this point the target is really blank
                For Each lvsi As ListViewItem In Me.Items
                    Dim lvsti As ListViewItem.ListViewSubItem = lvsi.GetSubItemAt(pos.X, pos.Y)
                    If lvsti IsNot Nothing Then
                        bResult = lvsi.Index
                    End If
                Next
            End If
        End If
        Return bResult

    End Function

    ''' <summary>
    ''' Item 0 (Edit) and item 3 (Delete) start disabled. Delete is enabled for any item under the
    ''' mouse, and Edit only when that item's path exists on disk.
    ''' </summary>
    Private Sub ContextMenuStrip1_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening
        Me.myTargetIndex = Me.GetItemIndexUnderMouse

        Me.ContextMenuStrip1.Items.Item(0).Enabled = False
        Me.ContextMenuStrip1.Items.Item(3).Enabled = False
        If Me.myTargetIndex >= 0 Then
            Me.ContextMenuStrip1.Items.Item(3).Enabled = True  'always can delete if something is highlighted
            If My.Computer.FileSystem.FileExists(Me.Items(Me.myTargetIndex).SubItems(1).Text) Then
                Me.ContextMenuStrip1.Items.Item(0).Enabled = True 'but can only edit if the file exists
            Else

            End If

        End If


    End Sub

    Private Sub ToolStripItemDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripItemDelete.Click
        ' The count check guards against the list having changed between the menu opening and the
        ' click.
        If Me.myTargetIndex >= 0 And Me.Items.Count > Me.myTargetIndex Then
            Me.Items.Item(Me.myTargetIndex).Remove()
        End If
        Me.AdjustWidth()
    End Sub

    ''' <summary>
    ''' Removes items from the front, then calls AdjustWidth, which shrinks the control to 95 or
    ''' HScrollWidth, whichever is larger.
    ''' </summary>
    Public Sub ClearItems()
        Do Until Me.Items.Count = 0
            Me.Items.Item(0).Remove()
        Loop
        Me.AdjustWidth()
    End Sub

    Private Sub ToolStripItemPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripItemPaste.Click
        If My.Computer.Clipboard.ContainsFileDropList Then
            Dim scoll As New Specialized.StringCollection

            ' Each file goes through AddToList at the menu target; with a target of -1 the files
            ' are appended.
            For Each str As String In My.Computer.Clipboard.GetFileDropList
                AddToList(str, Me.myTargetIndex)
            Next
        ElseIf My.Computer.Clipboard.ContainsText Then
            ' Clipboard text is treated as a single path and must pass the same checks as any
            ' other file.
            Dim fname As String = My.Computer.Clipboard.GetText
            AddToList(fname, Me.myTargetIndex)
        End If

        AdjustWidth()
    End Sub

    ''' <summary>
    ''' Does for the context-menu target what activation does for the selected items.
    ''' </summary>
    Private Sub ToolStripItemEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripItemEdit.Click
        If Me.myTargetIndex >= 0 Then
            Dim fname As String = Me.Items.Item(Me.myTargetIndex).SubItems.Item(1).Text
            If Me.Items.Item(Me.myTargetIndex).SubItems.Item(1).Tag Is Nothing Then
                If My.Computer.FileSystem.FileExists(fname) Then
                    System.Diagnostics.Process.Start(fname)
                End If
            Else
                Me.myobjDelegate.Invoke("", CType(Me.Items.Item(Me.myTargetIndex).SubItems.Item(1).Tag, XmlElement))

            End If
        End If
    End Sub

    ''' <summary>
    ''' When True, the mouse-move handler replaces the tooltip with per-item text.
    ''' </summary>
    Public WriteOnly Property UpdateToolTipText() As Boolean
        Set(ByVal value As Boolean)
            Me.myUpdateToolTipText = value
        End Set
    End Property

    ''' <summary>
    ''' Despite its name, this handler runs on MouseMove. It exits while the hovered index is
    ''' unchanged, so the file is read only when the pointer reaches a different item.
    ''' </summary>
    Private Sub FileHorizontalListView_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseMove
        If myUpdateToolTipText = False Then Exit Sub
        Dim indx As Integer = Me.GetItemIndexUnderMouse()
        If myHoverIndex = indx Then Exit Sub
        myHoverIndex = indx ' at this point a new index has been found, update it after processing tooltip
        If indx < 0 Then
            ToolTip1.SetToolTip(Me, myToolTipText)
            Exit Sub
        End If
        Dim FileToAdd As String = Me.Items.Item(indx).SubItems.Item(1).Text  'get file name

        If My.Computer.FileSystem.FileExists(FileToAdd) Then

            Dim xmlfileXtn As String = IO.Path.GetExtension(FileToAdd).ToLower()

            ' Only ".parameter" files get content-based tooltips; others, and missing files, fall
            ' back to the default text.
            If xmlfileXtn = ".parameter" Then
                Dim tt As String = GoGetValues(FileToAdd)
                ToolTip1.SetToolTip(Me, tt)
            Else
                ToolTip1.SetToolTip(Me, myToolTipText)
            End If
        Else
            ToolTip1.SetToolTip(Me, myToolTipText)
        End If

    End Sub

    ''' <summary>
    ''' Loads the file as XML and hands it to MechanismSuppport. FullValues chooses BaseValues over
    ''' BaseValue, and any exception while loading or reading yields the default tooltip text.
    ''' </summary>
    Private Function GoGetValues(ByVal FileName As String, Optional ByVal FullValues As Boolean = True) As String

        Try
            ' at this point, it is assumed to be a parameter file
            Dim myXMLDoc As New XmlDocument
            myXMLDoc.Load(FileName)
            Dim MechanismHelper As New MechanismSuppport(myXMLDoc)
            MechanismHelper.MechanismValue(Nothing)
            If FullValues Then Return MechanismHelper.BaseValues Else Return MechanismHelper.BaseValue
        Catch ex As Exception
            Return myToolTipText
        End Try

    End Function


End Class
