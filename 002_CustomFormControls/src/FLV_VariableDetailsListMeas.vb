' A ListView-based control that lists files by name and full path, takes new entries from paste,
' drag-drop or AddToList, and opens an entry when it is activated or chosen from the context menu.
' An item whose location subitem carries a Tag stands for XML content rather than a file on disk.
' For such items the existence checks are skipped, and CallbackDelegate receives an empty path
' plus the Tag. The menu's Opening handler stores the item under the pointer in myTargetIndex, and
' the Delete, Paste and Edit handlers then act on that index.
Imports System.ComponentModel
Imports System.Xml

Public Class FLV_VariableDetailsListMeas

    ''' <summary>
    ''' FileExtensionsDUT becomes the extension filter that DragEnter applies to dropped files;
    ''' passing Nothing turns that filter off.
    ''' </summary>
    Sub New(ByVal FileExtensionsDUT() As String)
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' The designer-built menu is addressed by position elsewhere: item 0 is cast to a
        ' ToolStripComboBox, item 2 is enabled by file existence, and item 3 is relabelled, so
        ' reordering the menu breaks those handlers.
        Me.ContextMenuStrip = ContextMenuStrip1
        img_small.ImageSize = New System.Drawing.Size(16, 16)
        img_large.ImageSize = New System.Drawing.Size(32, 32)
        SmallImageList = img_small
        LargeImageList = img_large

        ' Add any initialization after the InitializeComponent() call.
        Me.myAllowDuplicates = True
        Me.MouseDropOK = True
        myTargetIndex = -1
        myobjDelegate = Nothing

        Me.Tag = "MenuItem"
        Me.Dock = DockStyle.Fill
        Me.Scrollable = True
        Me.Alignment = ListViewAlignment.SnapToGrid
        Me.AllowDrop = False
        Me.MultiSelect = False
        ' Comparing by current index keeps items in the order they were added or inserted rather
        ' than sorting them by text.
        Me.ListViewItemSorter = New ListViewIndexComparer()
        View = View.Details
        myFileExtensions = FileExtensionsDUT
        With Columns
            .Add("Name", 100, HorizontalAlignment.Left)
            ' Each item also gets subitems 2 and 3 (mechanism name and dof) from AddToList, but
            ' only these two columns exist, so those values are carried without a column of their
            ' own.
            .Add("Location", 100, HorizontalAlignment.Left)
        End With
        Me.AddImages()
    End Sub

    Private myTargetIndex As Integer = -1
    Private myobjDelegate As MakeDelegate = Nothing
#Region "Properties and Functions for this control"
    Private MouseDropOK As Boolean = True
    Private myAllowDuplicates As Boolean = False
    Public Property AllowDuplicates() As Boolean
        Get
            Return Me.myAllowDuplicates
        End Get
        Set(ByVal value As Boolean)
            Me.myAllowDuplicates = value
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
    ''' Resizes the two columns to fit the current control width, relabels the fourth menu item, and
    ''' empties the list. With Width 300 the name column stays 100 and location gets 196; with Width
    ''' 150 the first check drops it to 50, the second sets it to 75, and location gets 71.
    ''' </summary>
    Public Sub SetUpList()
        View = View.Details

        Dim maxImageWidth As Integer = 100
        If maxImageWidth > (Me.Width - 100) Then maxImageWidth = (Me.Width - 100)
        If maxImageWidth < 100 Then maxImageWidth = Me.Width / 2

        Columns(0).Width = maxImageWidth

        Dim newWidth As Integer = Me.Width - maxImageWidth - 4
        Columns(1).Width = newWidth
        ContextMenuStrip1.Items(3).Text = "Delete"    ' note the new text for this menu item.

        ' Removing from the end avoids shifting the remaining items on each removal.
        While (Me.Items.Count > 0)
            Items.RemoveAt(Items.Count - 1)
        End While
        Me.AddImages()
    End Sub
    ''' <summary>
    ''' Returns Not RequireCount for an empty list, so an empty list passes unless a count is
    ''' demanded. Tagged items are not checked. Every other item must exist on disk and, when
    ''' ExtensionList is given, must match one of its entries.
    ''' </summary>
    Public Function AllFilesExist(Optional ByVal ExtensionList() As String = Nothing, Optional ByVal RequireCount As Boolean = False) As Boolean
        If Items.Count = 0 Then
            AllFilesExist = (Not RequireCount)
            Exit Function
        End If
        Dim FilesExist As Boolean = True
        For i = 0 To Items.Count - 1
            Dim FilePath As String = Items(i).SubItems(1).Text
            If Items(i).SubItems(1).Tag Is Nothing Then
                If My.Computer.FileSystem.FileExists(FilePath) Then
                    If ExtensionList IsNot Nothing Then
                        Dim ExtensionExists As Boolean = False
                        For Each s As String In ExtensionList
                            ' Extensions are lowered and stripped of "_binary" and "_archive", so
                            ' "a.S2P_binary" yields ".s2p"; list entries are not lowered, so they
                            ' must already be lowercase to match.
                            If s = IO.Path.GetExtension(FilePath).ToLower.Replace("_binary", "").Replace("_archive", "") Then ExtensionExists = True
                            ' A ".model" or ".cascade" file, archived or not, is accepted wherever
                            ' ".s2p" is listed.
                            If s = ".s2p" And IO.Path.GetExtension(FilePath).ToLower.Replace("_archive", "") = ".model" Then ExtensionExists = True
                            If s = ".s2p" And IO.Path.GetExtension(FilePath).ToLower.Replace("_archive", "") = ".cascade" Then ExtensionExists = True
                        Next
                        If Not ExtensionExists Then
                            FilesExist = False
                        End If
                    End If
                Else
                    FilesExist = False
                End If
            End If
        Next
        AllFilesExist = FilesExist
    End Function
    Public WriteOnly Property ToolTipText() As String
        Set(ByVal value As String)
            myToolTipText = value
            ToolTip1.SetToolTip(Me, myToolTipText)
        End Set
    End Property
    Private myToolTipText As String = ""
    Public WriteOnly Property SetLengthsNeeded() As Boolean()
        Set(ByVal value As Boolean())
            myLengthsNeeded = value
        End Set
    End Property
    Private myLengthsNeeded() As Boolean
    ''' <summary>
    ''' Stores the strings and also refills the combo box that is the first context-menu item,
    ''' replacing its old entries.
    ''' </summary>
    Public WriteOnly Property SetPullDownList() As String()
        Set(ByVal value As String())
            myPullDownList = value
            Dim myComboBox As ToolStripComboBox
            myComboBox = ContextMenuStrip1.Items(0)
            myComboBox.Items.Clear()
            For Each s As String In value
                myComboBox.Items.Add(s)
            Next
        End Set
    End Property
    Private myPullDownList() As String
#End Region


    Private Sub ContextMenuStrip1_Opening(ByVal sender As Object, ByVal e As CancelEventArgs) Handles ContextMenuStrip1.Opening
        ' The index is captured when the menu opens, because the pointer will have moved onto the
        ' menu by the time an item is clicked; -1 means no row was found.
        myTargetIndex = GetItemIndexUnderMouse()
        ContextMenuStrip1.Items(0).Enabled = False
        ContextMenuStrip1.Items(3).Enabled = False
        ContextMenuStrip1.Items(3).Enabled = True
        If myTargetIndex >= 0 Then
            ' Item 2 keeps its previous enabled state when the pointer is not over a row.
            ContextMenuStrip1.Items(2).Enabled = My.Computer.FileSystem.FileExists(Items(myTargetIndex).SubItems(1).Text)
        End If
    End Sub

    Private Sub ToolStripItemDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripItemDelete.Click
        ' The count check guards against the list having shrunk since the menu opened.
        If myTargetIndex >= 0 And Items.Count > myTargetIndex Then
            Items(myTargetIndex).Remove()
        End If
    End Sub
    Private Sub ToolStripItemPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripItemPaste.Click
        ' A file drop list wins over text. Each path goes through AddToList, so missing files
        ' raise a message and duplicates are skipped. Inserting every path at the same index
        ' leaves them in reverse order.
        If My.Computer.Clipboard.ContainsFileDropList() Then
            Dim FileDropList As New Specialized.StringCollection
            FileDropList = My.Computer.Clipboard.GetFileDropList
            For Each s As String In FileDropList
                AddToList(s, s, 0, Me.myTargetIndex, False)
            Next
            Exit Sub
        End If
        If My.Computer.Clipboard.ContainsText() Then
            Dim ss As String = My.Computer.Clipboard.GetText()
            ' Clipboard text is taken as a single path as it stands.
            AddToList(ss, ss, 0, Me.myTargetIndex, False)
        End If
    End Sub
    ''' <summary>
    ''' Opens the targeted file with its associated application, or, for a tagged item, hands the
    ''' Tag to the callback with an empty path.
    ''' </summary>
    Private Sub ToolStripItemEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripItemEdit.Click
        If myTargetIndex >= 0 Then
            Dim s As String = Items(myTargetIndex).SubItems(1).Text
            If Items(myTargetIndex).SubItems(1).Tag Is Nothing Then
                If My.Computer.FileSystem.FileExists(s) Then
                    System.Diagnostics.Process.Start(s)
                End If
            Else
                myobjDelegate.Invoke("", Items(myTargetIndex).SubItems(1).Tag)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Activation follows the same open-or-callback rule as Edit, over all selected items. The one
    ''' exception is a control named "PerturbedSParams", which opens its files in Notepad instead.
    ''' </summary>
    Protected Overrides Sub OnItemActivate(ByVal ea As System.EventArgs)
        MyBase.OnItemActivate(ea)
        For Each lvi As ListViewItem In SelectedItems
            Dim s As String = lvi.SubItems(1).Text
            If lvi.SubItems(1).Tag Is Nothing Then
                If My.Computer.FileSystem.FileExists(s) Then
                    If Me.Name = "PerturbedSParams" Then
                        System.Diagnostics.Process.Start("notepad.exe", s)
                    Else
                        System.Diagnostics.Process.Start(s)
                    End If
                End If
            Else
                myobjDelegate.Invoke("", lvi.SubItems(1).Tag)
            End If
        Next lvi
    End Sub
    ''' <summary>
    ''' Refuses a missing file with a message box, and, when duplicates are disallowed, silently
    ''' skips a path already listed (case-insensitive). Otherwise it inserts at lbTargetIndex when
    ''' that index is inside the list and appends when it is not. Callers adding many files pass
    ''' SuppressAddImages True and call AddImages once afterwards.
    ''' </summary>
    Public Sub AddToList(ByVal FileToAdd As String, ByVal MechanismName As String, ByVal Mechanismdof As Double, Optional ByVal lbTargetIndex As Integer = -1, Optional ByVal SuppressAddImages As Boolean = False)
        If Not My.Computer.FileSystem.FileExists(FileToAdd) Then
            MsgBox("File does not exist!", MsgBoxStyle.Exclamation, Title:="PELSALIO Uncertainty Calculator")
            Exit Sub
        End If
        If Items.Count > 0 And FileToAdd <> "" And myAllowDuplicates = False Then
            Dim FileAlreadyInList As Boolean = False
            For i As Integer = 0 To Items.Count - 1
                If Items(i).SubItems(1).Text.ToLower = FileToAdd.ToLower Then FileAlreadyInList = True
            Next
            If FileAlreadyInList Then Exit Sub
        End If

        If FileToAdd <> "" Then
            Dim lvi As ListViewItem = New ListViewItem(IO.Path.GetFileNameWithoutExtension(FileToAdd))
            lvi.SubItems.Add(FileToAdd)
            lvi.SubItems.Add(MechanismName)
            ' The Double is stored as the subitem's text.
            lvi.SubItems.Add(Mechanismdof)

            If lbTargetIndex >= 0 And Items.Count > lbTargetIndex Then
                Me.Items.Insert(lbTargetIndex, lvi)
            Else
                Me.Items.Add(lvi)
            End If
            If Not SuppressAddImages Then Me.AddImages()
            Dim s As System.Xml.XmlElement = Nothing
            If FileToAdd <> "" And myobjDelegate IsNot Nothing Then
                ' New files reach the callback as their path plus a Nothing element; this is the
                ' opposite pairing from the tagged-item case, where the path is empty and the Tag
                ' is passed.
                If My.Computer.FileSystem.FileExists(FileToAdd) Then myobjDelegate.Invoke(FileToAdd, s)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Icons are cached once per lowercase extension, under the same key in both lists, so every
    ''' ".s2p" row shares one image. Items with an empty path get no image key.
    ''' </summary>
    Sub AddImages()
        If Items.Count = 0 Then Exit Sub
        ' BeginUpdate and EndUpdate stop the control repainting once per item while keys are
        ' assigned.
        BeginUpdate()
        Dim k As String
        For i As Integer = 0 To Items.Count - 1
            Dim s As String = Items(i).SubItems(1).Text
            If s <> "" Then
                k = IO.Path.GetExtension(s).ToLower
                If Not img_small.Images.Keys.Contains(k) Then
                    img_small.Images.Add(k, GetFileIconModule.GetShellIconAsImage(s, False))
                    img_large.Images.Add(k, GetFileIconModule.GetShellIconAsImage(s, True))
                End If
                Items(i).ImageKey = k
            End If
        Next
        EndUpdate()
    End Sub
    ''' <summary>
    ''' Returns the index of the row under the pointer, or -1. A direct hit wins.
    ''' </summary>
    Function GetItemIndexUnderMouse() As Integer
        Dim mousePos As Drawing.Point
        mousePos = PointToClient(Windows.Forms.Control.MousePosition)
        GetItemIndexUnderMouse = -1
        Dim lvi As ListViewItem = GetItemAt(mousePos.X, mousePos.Y)
        If lvi IsNot Nothing Then
            GetItemIndexUnderMouse = lvi.Index
        Else
            ' When the pointer is right of the row's hit area, this steps left 90 pixels at a time
            ' until a row is hit or the step passes one control width to the left. From x=250 it
            ' tries 160, 70, -20 and so on.
            Dim tempX As Integer = mousePos.X - 90
            Do While GetItemAt(tempX, mousePos.Y) Is Nothing And tempX > mousePos.X - Width
                tempX = tempX - 90
            Loop
            If GetItemAt(tempX, mousePos.Y) Is Nothing = False Then
                GetItemIndexUnderMouse = GetItemAt(tempX, mousePos.Y).Index
            Else
                ' As a last resort, every row is asked for a subitem at the point; the last row
                ' that answers is kept.
                For Each lvi In Items
                    If lvi.GetSubItemAt(mousePos.X, mousePos.Y) IsNot Nothing Then
                        GetItemIndexUnderMouse = lvi.Index
                    End If
                Next lvi
            End If
        End If
    End Function
    ''' <summary>
    ''' Removes items one at a time from the front, without resizing columns or touching images as
    ''' SetUpList does.
    ''' </summary>
    Sub ClearItems()
        While Items.Count > 0
            Items(0).Remove()
        End While
    End Sub

#Region "DragDrop Code"
    Private Sub myListView_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles Me.ItemDrag
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If Me.SelectedItems.Count > 0 Then
                ' One slot per selected item; kNoFile starts at -1 and is advanced before each
                ' store, so it fills slots 0 upward.
                Dim filez(Me.SelectedItems.Count - 1) As String
                Dim NoFile As Boolean = False, kNoFile As Integer = -1
                Dim item As ListViewItem
                For Each item In Me.SelectedItems
                    Dim s As String = item.SubItems(1).Text
                    If item.SubItems(1).Tag Is Nothing Then
                        If My.Computer.FileSystem.FileExists(s) = False Then NoFile = True
                    Else
                        ' Tagged items are turned into a file first, and the path returned is what
                        ' gets dragged.
                        s = CallSubordinates.MakeFileFromXMLFragement(item.SubItems(1).Tag, "")
                    End If
                    kNoFile = kNoFile + 1
                    filez(kNoFile) = s
                Next
                ' If any untagged item's file is missing, no drag starts at all.
                If Not NoFile Then
                    Dim dataObj As New DataObject(DataFormats.FileDrop, filez)
                    Me.DoDragDrop(dataObj, DragDropEffects.Copy)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' For file drops, any file whose extension fails the same normalised match as AllFilesExist,
    ''' or any path already listed while duplicates are barred, makes the handler return before
    ''' Effect is set to Copy. Other data keeps whatever effect the source allows.
    ''' </summary>
    Private Sub myListView_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            MouseDropOK = True
            If Me.myFileExtensions IsNot Nothing Then
                Dim filez() As String
                filez = CType(e.Data.GetData(DataFormats.FileDrop), String())
                If filez.Count > 0 Then
                    For i As Integer = 0 To filez.Count - 1
                        Dim AnExtensionMatchesExactly As Boolean = False
                        For t As Integer = 0 To myFileExtensions.Count - 1
                            If myFileExtensions(t).ToLower = IO.Path.GetExtension(filez(i)).ToLower.Replace("_binary", "").Replace("_archive", "") Then AnExtensionMatchesExactly = True
                            If myFileExtensions(t).ToLower = ".s2p" And IO.Path.GetExtension(filez(i)).ToLower.Replace("_archive", "") = ".model" Then AnExtensionMatchesExactly = True
                            If myFileExtensions(t).ToLower = ".s2p" And IO.Path.GetExtension(filez(i)).ToLower.Replace("_archive", "") = ".cascade" Then AnExtensionMatchesExactly = True
                        Next t
                        If Not AnExtensionMatchesExactly Then
                            MouseDropOK = False
                            Exit Sub
                        End If
                        AnExtensionMatchesExactly = False
                        If Me.myAllowDuplicates = False Then
                            For Each lvi As ListViewItem In Items
                                If lvi.SubItems(1).Text.ToLower = filez(i).ToLower Then
                                    AnExtensionMatchesExactly = True
                                End If
                            Next lvi
                        End If
                        If AnExtensionMatchesExactly Then
                            MouseDropOK = False
                            Exit Sub
                        End If
                    Next i
                End If
            End If
            MouseDropOK = True
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = e.AllowedEffect
        End If
    End Sub
    Private Sub myListView_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragOver
        Dim pt As Point = Me.PointToClient(New Point(e.X, e.Y))
        ' Keeps the insertion mark at the gap nearest the pointer so the drop handler can read the
        ' target position from it.
        Dim index As Integer = Me.InsertionMark.NearestIndex(pt)
        Me.InsertionMark.Index = index
    End Sub
    Private Sub myListView_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DragLeave
        Me.InsertionMark.Index = -1
        MouseDropOK = True
    End Sub
    ''' <summary>
    ''' File drops go through AddToList at the insertion mark's index. When the pointer is not over
    ''' a row that index is raised by one, so a mark of -1 becomes 0 and the files land at the top.
    ''' An empty list, or an index still negative, appends instead. Icons are refreshed once at the
    ''' end.
    ''' </summary>
    Private Sub myListView_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
        MouseDropOK = True
        Dim targetIndex As Integer
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            targetIndex = Me.InsertionMark.Index
            If Me.GetItemIndexUnderMouse < 0 Then

                targetIndex = targetIndex + 1
            End If
            Dim filez() As String
            filez = CType(e.Data.GetData(DataFormats.FileDrop), String())
            If items.count > 0 And targetIndex >= 0 Then
                For i As Integer = 0 To filez.Length - 1
                    Me.AddToList(filez(i), filez(i), 0, targetIndex, True)
                Next
            Else
                For i As Integer = 0 To filez.Length - 1
                    Me.AddToList(filez(i), filez(i), 0, -1, True)
                Next
            End If
            Me.AddImages()
        Else
            ' For a dragged ListViewItem, a clone is inserted at the mark and the original is then
            ' removed. Inserting first keeps moveIndex valid against the list as it stood when the
            ' mark was placed.
            Dim moveIndex As Integer
            'The target index is the index where we want to insert the dragged objects.
            moveIndex = Me.InsertionMark.Index

            'If the index is valid, insert the item in the specified loxation.
            If moveIndex <> -1 Then
                Dim draggedItem As ListViewItem
                draggedItem = CType(e.Data.GetData(GetType(ListViewItem)), _
                    ListViewItem)

                'The objects are actually copied at the target index, and
                'then removed from their origial index.
                If draggedItem IsNot Nothing Then
                    Me.Items.Insert(moveIndex, CType(draggedItem.Clone, ListViewItem))
                    Me.Items.Remove(draggedItem)
                End If
            End If
        End If
        ' Clears the mark whichever branch ran, so no stale gap stays drawn after the drop.
        Me.InsertionMark.Index = -1
    End Sub
    Private Class ListViewIndexComparer
        Implements IComparer
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
        Implements IComparer.Compare
            Return CType(x, ListViewItem).Index - CType(y, ListViewItem).Index
        End Function
    End Class
    Private img_small As ImageList = New ImageList
    Private img_large As ImageList = New ImageList
    Private myFileExtensions() As String
#End Region

End Class
