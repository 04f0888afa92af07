Imports System.Windows.Forms
Imports System.Diagnostics
Imports CustomFormControls.CallSubordinates
Imports System.IO
Imports System.Runtime.InteropServices


''' <summary>
''' One row per parameter file. SubItems(1) holds the path; when its Tag is set it holds an
''' XmlElement instead, and that row goes to the callback delegate rather than being opened from
''' disk. Columns 0 to 8 match the headers below; later sub-items have no header and only carry
''' data.
''' </summary>
Public Class FLV_VariableDetailsList_Parameter : Inherits ListView
    Private myTargetIndex As Integer = -1
    Private myobjDelegate As MakeDelegate = Nothing
    Private MouseDropOK As Boolean = True
    Private myFileExtensions As String() = Nothing
    Private myAllowDuplicates As Boolean = False
    Private myToolTipText As String = ""
    Private myUpdateToolTipText As Boolean = False
    ''' <summary>
    ''' Starts at -2 so the first mouse move always sets a tooltip, since -1 is a real result
    ''' meaning off the list.
    ''' </summary>
    Private myHoverIndex As Integer = -2
    Private img_small As New ImageList
    Private img_large As New ImageList
    ''' <summary>
    '''  Constructs the list box
    ''' </summary>
    Public Sub New(ByVal FileExtensions() As String)
        MyBase.New()

        'set up the component - contains the context MenuStrip
        InitializeComponent()
        Me.ContextMenuStrip = Me.ContextMenuStrip1

        'set up the image list
        img_small.ImageSize = New Size(16, 16)
        img_large.ImageSize = New Size(32, 32)
        MyBase.SmallImageList = img_small
        MyBase.LargeImageList = img_large


        myFileExtensions = FileExtensions
        ' Duplicates are allowed from construction on, whatever the field default says; set
        ' AllowDuplicates to False to reject them.
        myAllowDuplicates = True


        'set Data listbox stuff
        MouseDropOK = True
        myTargetIndex = -1
        myobjDelegate = Nothing
        Dim LBFont As New System.Drawing.Font("Microsoft Sans Serif", CSng(9))
        MyBase.Font = LBFont
        MyBase.Tag = "MenuItem"
        MyBase.Dock = DockStyle.Fill
        MyBase.Scrollable = True
        MyBase.Alignment = ListViewAlignment.SnapToGrid
        MyBase.AllowDrop = True
        MyBase.MultiSelect = True
        ' Sorting by current index keeps rows in the order they were added or inserted.
        MyBase.ListViewItemSorter = New ListViewIndexComparer
        MyBase.View = View.Details
        With MyBase.Columns
            .Add("Name", 150, HorizontalAlignment.Left)
            .Add("Location", 100, HorizontalAlignment.Left)
            .Add("Mean value", 150, HorizontalAlignment.Left)
            .Add("Dist. Limits", 150, HorizontalAlignment.Left)
            .Add("Dist. Type", 100, HorizontalAlignment.Left)
            .Add("Deg. of Freedom", 100, HorizontalAlignment.Left)
            .Add("Random", 70, HorizontalAlignment.Left)
            .Add("Optimize", 80, HorizontalAlignment.Left)
            .Add("Description", 400, HorizontalAlignment.Left)
        End With
        Me.AddImages()
    End Sub
    ''' <summary>
    '''  Allow duplicates when adding files to the list
    ''' </summary>
    Public Property AllowDuplicates() As Boolean
        Get
            Return myAllowDuplicates
        End Get
        Set(ByVal value As Boolean)
            myAllowDuplicates = value
        End Set
    End Property
    ''' <summary>
    '''   Delegate to call back when someone clicks on a parameter
    ''' </summary>
    Public Property CallbackDelegate() As MakeDelegate
        Get
            Return myobjDelegate
        End Get
        Set(ByVal value As MakeDelegate)
            myobjDelegate = value
        End Set
    End Property
    ''' <summary>
    ''' Clears the rows; the image lists keep their cached icons.
    ''' </summary>
    Public Sub SetUpList()
        'set the View of the box to Detail etc
        MyBase.View = View.Details

        'Now start removing items
        While MyBase.Items.Count > 0
            MyBase.Items.RemoveAt(MyBase.Items.Count - 1)
        End While

        'Now add the images
        AddImages()
    End Sub
    ''' <summary>
    '''  Check to see if all the entries in the list Exist
    '''   And that they have the correct Extension
    '''
    '''   ExtensionList is optional array of extensions the files have to have
    '''   RequireCount is optional flag that insists that something has to be in the list
    ''' </summary>
    Public Function AllFilesExist(Optional ByVal ExtensionList As String() = Nothing, Optional ByVal RequireCount As Boolean = False) As Boolean
        Dim tempFileName As String
        If Items.Count = 0 Then
            ' An empty list passes unless RequireCount is set.
            Return Not RequireCount
        End If
        Dim bOK As Boolean = True
        For I As Integer = 0 To Items.Count - 1
            tempFileName = Items(I).SubItems(1).Text
            ' Tagged rows are not checked against the disk and never make the result False.
            If IsNothing(Items(I).SubItems(1).Tag) Then
                If My.Computer.FileSystem.FileExists(tempFileName) Then
                    'make sure that the extension is OK
                    If ExtensionList IsNot Nothing Then
                        Dim bFound As Boolean = False
                        For Each ext As String In ExtensionList
                            ' Case is folded and the "_binary" and "_archive" suffixes are cut
                            ' before comparing, so "a.par_binary" matches ".par". The list entries
                            ' themselves are not lowered here, so they must be lowercase with the
                            ' leading dot.
                            If ext = Path.GetExtension(tempFileName).ToLower.Replace("_binary", "").Replace("_archive", "") Then
                                bFound = True
                            End If
                            ' Wherever ".s2p" is allowed, ".model" and ".cascade" are accepted
                            ' too, with or without "_archive". Only "_archive" is cut for these,
                            ' so ".model_binary" does not pass this rule.
                            If ext = ".s2p" And Path.GetExtension(tempFileName).ToLower.Replace("_archive", "") = ".model" Then
                                bFound = True
                            End If
                            If ext = ".s2p" And Path.GetExtension(tempFileName).ToLower.Replace("_archive", "") = ".cascade" Then
                                bFound = True
                            End If
                        Next
                        If bFound = False Then bOK = False
                    End If
                Else
                    bOK = False
                End If
            End If
        Next I
        Return bOK
    End Function
    ''' <summary>
    '''  allow users to write test to the tool tip
    ''' </summary>
    Public WriteOnly Property ToolTipText() As String
        Set(ByVal value As String)
            ' This text is also shown when the pointer is off the rows.
            myToolTipText = value
            Me.ToolTip1.SetToolTip(Me, myToolTipText)
        End Set
    End Property
    ''' <summary>
    ''' Override for the method that is called when the user presses enter while an item in the list that has focus
    ''' </summary>
    Protected Overrides Sub OnItemActivate(ByVal ea As EventArgs)
        MyBase.OnItemActivate(ea)
        ' Acts on every selected row, not only the focused one. Plain rows open in the registered
        ' application if the file exists; tagged rows go to the delegate with an empty file name.
        For Each FocusedListViewItem As ListViewItem In MyBase.SelectedItems
            Dim tempFileName As String = FocusedListViewItem.SubItems(1).Text
            If IsNothing(FocusedListViewItem.SubItems(1).Tag) Then
                If My.Computer.FileSystem.FileExists(tempFileName) Then
                    ' If so, open the file in the registered application
                    Process.Start(tempFileName)
                End If
            Else
                myobjDelegate("", CType(FocusedListViewItem.SubItems(1).Tag, System.Xml.XmlElement))
            End If
        Next FocusedListViewItem

    End Sub
    ''' <summary>
    ''' Add in file name to list, allowing duplicates
    ''' Warning: FileToAdd = "" when changing the view
    ''' </summary>
    Public Sub AddToList(ByVal FileToAdd As String, Optional ByVal lbTargetIndex As Integer = -1)
        'exit with warning if file does not exist
        If My.Computer.FileSystem.FileExists(FileToAdd) = False And FileToAdd <> "" Then
            If myFileExtensions IsNot Nothing Then
                MsgBox("File does not exist!", MsgBoxStyle.Exclamation, "PELSALIO Uncertainty Calculator")
                Exit Sub
            End If
        Else
            'make sure its one of the right file extensions
            Dim bOK As Boolean = True
            ' With no filter, or an empty name, bOK stays True.
            If myFileExtensions IsNot Nothing And FileToAdd <> "" Then
                bOK = False
                For I As Integer = 0 To myFileExtensions.Count - 1
                    If myFileExtensions(I).ToLower = Path.GetExtension(FileToAdd).ToLower.Replace("_binary", "").Replace("_archive", "") Then
                        bOK = True
                    End If
                    If myFileExtensions(I).ToLower = ".s2p" And Path.GetExtension(FileToAdd).ToLower.Replace("_archive", "") = ".model" Then
                        bOK = True
                    End If
                    If myFileExtensions(I).ToLower = ".s2p" And Path.GetExtension(FileToAdd).ToLower.Replace("_archive", "") = ".cascade" Then
                        bOK = True
                    End If
                Next I
            End If
            'do nothing is already in the list
            If bOK = True Then
                ' Full paths are compared case-insensitively, and only when duplicates are
                ' disallowed.
                If MyBase.Items.Count > 0 And FileToAdd <> "" And Not myAllowDuplicates Then
                    For I As Integer = 0 To MyBase.Items.Count - 1
                        If MyBase.Items(I).SubItems(1).Text.ToLower = FileToAdd.ToLower Then
                            Exit Sub ' exit because already in the list
                        End If
                    Next
                End If

                Dim v As ListViewItem
                Dim doc As Xml.XmlDocument
                Dim x() As String
                If FileToAdd <> "" Then
                    ' Add the new item to the ListView.
                    v = New ListViewItem(Path.GetFileNameWithoutExtension(FileToAdd)) 'name

                    v.SubItems.Add(FileToAdd) 'path
                    doc = New System.Xml.XmlDocument
                    Dim loadTime As Stopwatch = Stopwatch.StartNew()
                    Do
                        Try
                            doc.Load(FileToAdd)
                            Exit Do
                        Catch ex As System.Exception
                            ' A file that still does not load after 5 seconds is unreadable, not still
                            ' being written.
                            If loadTime.ElapsedMilliseconds >= 5000 Then
                                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "PELSALIO Uncertainty Calculator")
                                Exit Sub
                            End If
                            'XML document was already open, so it may not have been done writing by the time we got to reading.
                            'Delay a little, giving the file system some time to finish writing to the file...
                            Dim d As Double = 1.1
                            For i As Integer = 1 To 100
                                d = Math.Sqrt(d)
                                Application.DoEvents()
                            Next
                        End Try
                    Loop

                    'now see what we have in the mechanisum
                    Dim MechSupport As New MechanismSuppport(doc)
                    MechSupport.MechanismValue(Nothing)
                    x = MechSupport.ListOfValues
                    ' Sub-items must follow the column order set in the constructor, which is why
                    ' x(16) is taken before x(5). ListOfValues therefore needs at least 17
                    ' entries. Everything from x(8) on lands in SubItems(9) onward, which have no
                    ' column.
                    v.SubItems.Add(x(2)) 'mean value
                    v.SubItems.Add(x(3)) 'Dist. Limits
                    v.SubItems.Add(x(4)) 'Dist. Type
                    v.SubItems.Add(x(16)) 'Deg. of Freedom
                    v.SubItems.Add(x(5)) 'Random
                    v.SubItems.Add(x(6)) 'Optimize
                    v.SubItems.Add(x(7)) 'desc
                    v.SubItems.Add(x(8)) 'disabled
                    v.SubItems.Add(x(9)) 'listing
                    v.SubItems.Add(x(10)) 'default selected
                    v.SubItems.Add(x(11)) 'slider minimum
                    v.SubItems.Add(x(12)) 'slider max
                    v.SubItems.Add(x(13)) ' dist. max
                    v.SubItems.Add(x(14)) 'dist. min
                    v.SubItems.Add(x(15)) 'random 2
                    ' The insert position is used only inside the current range; otherwise the row
                    ' is appended.
                    If lbTargetIndex >= 0 And MyBase.Items.Count > lbTargetIndex Then
                        MyBase.Items.Insert(lbTargetIndex, v)
                    Else
                        MyBase.Items.Add(v)
                    End If
                    'add the images
                    AddImages()
                    Dim elem As System.Xml.XmlElement = Nothing
                    ' The delegate gets the new path with a Nothing element, and only if the file
                    ' still exists.
                    If FileToAdd <> "" And Not (myobjDelegate Is Nothing) Then
                        If My.Computer.FileSystem.FileExists(FileToAdd) Then
                            myobjDelegate(FileToAdd, elem)
                        End If

                    End If

                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Add icons to list if not already there 
    ''' </summary>
    Public Sub AddImages()
        'add the icons
        If MyBase.Items.Count = 0 Then Exit Sub

        MyBase.BeginUpdate()
        For I As Integer = 0 To MyBase.Items.Count - 1
            Dim FileName As String = MyBase.Items(I).SubItems(1).Text

            ' Rows with no path get no icon.
            If FileName = "" Then Continue For

            ' Icons are cached per extension, so every file of one extension shows the icon of the
            ' first one seen. Both image lists use the same key so switching View keeps them in
            ' step.
            Dim key As String = Path.GetExtension(FileName).ToLower
            If Not img_small.Images.Keys.Contains(key) Then
                img_small.Images.Add(key, GetFileIconModule.GetShellIconAsImage(FileName, False))
                img_large.Images.Add(key, GetFileIconModule.GetShellIconAsImage(FileName, True))
            End If
            MyBase.Items(I).ImageKey = key
        Next
        MyBase.EndUpdate()
    End Sub
    Private Sub myListView_ItemDrag(ByVal sender As Object, _
     ByVal e As System.Windows.Forms.ItemDragEventArgs) _
     Handles MyBase.ItemDrag
        'in this case lets add all the files in the list-even if selected

        If e.Button = MouseButtons.Left Then
            ' Only initiate a drag on the left mouse button
            If MyBase.SelectedItems.Count > 0 Then
                ' Build the file list from selected items on the list
                Dim filearray(MyBase.SelectedItems.Count - 1) As String
                Dim isError As Boolean = False
                Dim i As Integer = -1
                For Each lvitem As ListViewItem In MyBase.SelectedItems
                    Dim filename As String = lvitem.SubItems(1).Text
                    If IsNothing(lvitem.SubItems(1).Tag) Then
                        If My.Computer.FileSystem.FileExists(filename) Then
                            'all y'all system file items
                        Else
                            'not yet a system file
                            isError = True
                        End If
                    Else
                        'must be a file with a varible in it
                        filename = MakeFileFromXMLFragement(CType(lvitem.SubItems(1).Tag, Xml.XmlElement), "")
                    End If
                    i = i + 1
                    filearray(i) = filename
                Next lvitem
                ' If any plain row's file is missing, no drag starts at all.
                If Not isError Then
                    ' Create a data object for the drag
                    Dim dObj As New DataObject(DataFormats.FileDrop, filearray)
                    ' Start the drag
                    DoDragDrop(dObj, DragDropEffects.Copy)
                End If

            End If
        End If
    End Sub
    Private Sub myListView_DragEnter(ByVal sender As Object, _
     ByVal e As System.Windows.Forms.DragEventArgs) _
     Handles MyBase.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            'check that it's the rigth type of file
            MouseDropOK = True
            If myFileExtensions IsNot Nothing Then
                Dim filename() As String = CType(e.Data.GetData(DataFormats.FileDrop), String())
                If filename.Count > 0 Then
                    For I As Integer = 0 To filename.Count - 1
                        Dim bOK As Boolean = False
                        For J As Integer = 0 To myFileExtensions.Count - 1
                            If myFileExtensions(J).ToLower = Path.GetExtension(filename(I)).ToLower.Replace("_binary", "").Replace("_archive", "") Then
                                bOK = True
                            End If
                            If myFileExtensions(J).ToLower = ".s2p" And Path.GetExtension(filename(I)).ToLower.Replace("_archive", "") = ".model" Then
                                bOK = True
                            End If
                            If myFileExtensions(J).ToLower = ".s2p" And Path.GetExtension(filename(I)).ToLower.Replace("_archive", "") = ".cascade" Then
                                bOK = True
                            End If
                        Next
                        ' Every dropped file must pass the extension check and, when duplicates
                        ' are not allowed, must not already be listed. One failure leaves Effect
                        ' unset for the whole drop, so Copy is not offered.
                        If Not bOK Then
                            MouseDropOK = False
                            Exit Sub
                        End If
                        'see if its already in the list
                        bOK = False 'flip the sense of the flag

                        'if its already in list-exit sub with false
                        If Not myAllowDuplicates Then
                            For Each item As ListViewItem In MyBase.Items
                                If item.SubItems(1).Text.ToLower = filename(I).ToLower Then
                                    bOK = True 'remember-flip the flag!
                                End If
                            Next item
                        End If
                        If bOK Then
                            MouseDropOK = False
                            Exit Sub
                        End If
                    Next I
                End If
            End If
            MouseDropOK = True
            e.Effect = DragDropEffects.Copy
        Else
            ' Non-file data gets whatever the source allows; this lets the ListViewItem move
            ' branch in DragDrop run.
            e.Effect = e.AllowedEffect
        End If
    End Sub
    Private Sub myListView_DragOver(ByVal sender As Object, _
      ByVal e As System.Windows.Forms.DragEventArgs) _
      Handles MyBase.DragOver
        Dim index As Integer

        Dim p As Point = Me.PointToClient(New Point(e.X, e.Y))
        index = Me.InsertionMark.NearestIndex(p)
        ' DragDrop reads this mark to pick the insert position.
        Me.InsertionMark.Index = index
    End Sub

    Private Sub myListView_DragLeave(ByVal sender As Object, _
     ByVal e As System.EventArgs) _
     Handles MyBase.DragLeave

        ' Cleared so a later drop does not use a stale position.
        Me.InsertionMark.Index = -1
        MouseDropOK = True
    End Sub
    Private Sub myListView_DragDrop(ByVal sender As Object, _
     ByVal e As System.Windows.Forms.DragEventArgs) _
     Handles MyBase.DragDrop
        MouseDropOK = True
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            ' InsertionMark.Index is the nearest item. When the pointer is in blank space rather
            ' than on an item, the files go after it: nearest 2 gives 3, and with three rows
            ' AddToList then appends.
            Dim lbTargetIndex As Integer = Me.InsertionMark.Index
            Me.InsertionMark.Index = -1
            If GetItemIndexUnderMouse() < 0 Then
                lbTargetIndex += 1
            End If
            Dim filename() As String = CType(e.Data.GetData(DataFormats.FileDrop), String())

            ' On an empty list or with no mark (-1) the files are appended.
            If MyBase.Items.Count > 0 And lbTargetIndex >= 0 Then
                For I = 0 To filename.Length - 1
                    ' Every file goes to the same index, so a later file ends up in front of an
                    ' earlier one.
                    Me.AddToList(filename(I), lbTargetIndex)
                Next
            Else
                For I = 0 To filename.Length - 1
                    Me.AddToList(filename(I))
                Next
            End If
        Else
            Dim targetIndex As Integer = Me.InsertionMark.Index
            If targetIndex <> -1 AndAlso e.Data.GetDataPresent(GetType(ListViewItem)) Then
                Dim sourceItem As ListViewItem = CType(e.Data.GetData(GetType(ListViewItem)), ListViewItem)
                ' The clone is inserted before the original goes; Remove works on the object, so
                ' the index shift from the insert does not matter.
                Me.Items.Insert(targetIndex, CType(sourceItem.Clone(), ListViewItem))
                Me.Items.Remove(sourceItem)
            End If

        End If
    End Sub
    ''' <summary>
    '''  get the index of the item under the mouse or the items beside it - empty space at end...
    ''' </summary>
    Public Function GetItemIndexUnderMouse() As Integer
        ' Uses the cursor position at the time of the call. When GetItemAt finds nothing, the
        ' fallbacks below look to the left and then at every sub-item.
        Dim p As Point = PointToClient(MousePosition)
        Dim myIndex As Integer = -1
        Dim info As ListViewItem = Me.GetItemAt(p.X, p.Y)
        'deal with multiple columns non-vertical listing
        If info IsNot Nothing Then
            myIndex = info.Index
        Else
            'one way to do it
            Dim newX As Integer = p.X - 90
            While GetItemAt(newX, p.Y) Is Nothing And newX > p.X - Me.Width
                newX -= 90
            End While

            If GetItemAt(newX, p.Y) IsNot Nothing Then
                myIndex = GetItemAt(newX, p.Y).Index
            Else
                'another way just because we know that the list box is not too long
                For Each item As ListViewItem In Me.Items
                    If item.GetSubItemAt(p.X, p.Y) IsNot Nothing Then
                        myIndex = item.Index
                    End If
                Next item
            End If
        End If

        Return myIndex
    End Function
    ''' <summary>
    ''' remember the item under the mouse and enable the menu items that apply to it
    ''' </summary>
    Private Sub ContextMenuStrip1_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening
        ' The index is taken when the menu opens and used later by Edit, Delete and Paste. Menu
        ' indexes follow InitializeComponent: 0 Edit, 1 Delete, 2 separator, 3 Paste.
        Me.myTargetIndex = GetItemIndexUnderMouse()
        Me.ContextMenuStrip1.Items(0).Enabled = False 'edit
        Me.ContextMenuStrip1.Items(1).Enabled = True 'Delete
        Me.ContextMenuStrip1.Items(3).Enabled = True 'past
        If myTargetIndex >= 0 Then
            ' Edit is only enabled for a row whose path is an existing file.
            Me.ContextMenuStrip1.Items().Item(0).Enabled = My.Computer.FileSystem.FileExists(MyBase.Items(myTargetIndex).SubItems(1).Text)
        End If
    End Sub
    ''' <summary>
    ''' Allow you to paste a file that has been copied
    ''' </summary>
    Private Sub ToolStripItemPaste_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripPaste.Click
        If My.Computer.Clipboard.ContainsFileDropList Then
            Dim myFiles As New Collections.Specialized.StringCollection
            myFiles = My.Computer.Clipboard.GetFileDropList()

            For Each element As String In myFiles
                ' A myTargetIndex of -1 or past the end makes AddToList append.
                Me.AddToList(element, myTargetIndex)
            Next
        Else
            If My.Computer.Clipboard.ContainsText() Then
                ' Clipboard text is taken whole as a single path.
                Dim tempFileName As String = My.Computer.Clipboard.GetText
                Me.AddToList(tempFileName, myTargetIndex)
            End If
        End If
    End Sub
    Private Sub ToolStripItemDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuDelete.Click
        'delete the entry at the index that had been right clicked on
        If myTargetIndex >= 0 And MyBase.Items.Count > myTargetIndex Then
            ' Acts on the row recorded when the menu last opened, not on the selected rows.
            MyBase.Items(myTargetIndex).Remove()
        End If
    End Sub
    ''' <summary>
    '''    Remove All the items from the list
    ''' </summary>
    Public Sub ClearItems()
        While Me.Items.Count > 0
            Me.Items(0).Remove()
        End While
    End Sub
    ''' <summary>
    '''   Edit a file
    ''' </summary>
    Private Sub ToolStripItemEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripItemEdit.Click
        If (myTargetIndex >= 0) Then
            Dim tempFileName As String = MyBase.Items(myTargetIndex).SubItems(1).Text
            If IsNothing(MyBase.Items(myTargetIndex).SubItems(1).Tag) Then
                If (My.Computer.FileSystem.FileExists(tempFileName)) Then
                    ' If so, open the file in the registered application
                    Process.Start(tempFileName)
                End If
            Else
                myobjDelegate("", CType(Me.Items(myTargetIndex).SubItems(1).Tag, System.Xml.XmlElement))
            End If
        End If
    End Sub

    ''' <summary>
    ''' True is we need to produce tool tips
    ''' </summary>
    Public WriteOnly Property UpdateToolTipText() As Boolean
        Set(ByVal value As Boolean)
            myUpdateToolTipText = value
        End Set
    End Property
    Private Sub FileHorizontalListView_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseMove
        Dim I As Integer
        If myUpdateToolTipText Then
            I = GetItemIndexUnderMouse()
            ' The tooltip is only reset when the hovered row changes, not on every move.
            If myHoverIndex <> I Then
                myHoverIndex = I
                If I < 0 Then 'off the list
                    Me.ToolTip1.SetToolTip(Me, myToolTipText)
                Else
                    'Get the value of the file being dealt with
                    Dim FileName As String = Me.Items.Item(I).SubItems(1).Text
                    Dim Value As String = Me.Items.Item(I).SubItems(1).Text
                    If My.Computer.FileSystem.FileExists(FileName) = True Then
                        Me.ToolTip1.SetToolTip(Me, Value)
                    Else
                        Me.ToolTip1.SetToolTip(Me, "File not found!")
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Load the values from the input parameter configuration file
    ''' </summary>
    Private Function GoGetValues(ByVal FileName As String, Optional ByVal FullValues As Boolean = True) As String
        Dim doc As New Xml.XmlDocument

        doc.Load(FileName)
        Dim MechSupport As New MechanismSuppport(doc)
        MechSupport.MechanismValue(Nothing)
        If FullValues Then
            Return MechSupport.BaseValues
        Else
            Return MechSupport.BaseValue
        End If
    End Function

    Private Class ListViewIndexComparer
        Implements IComparer
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Return (CType(x, ListViewItem).Index - CType(y, ListViewItem).Index)
        End Function
    End Class
End Class
