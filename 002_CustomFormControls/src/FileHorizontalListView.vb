Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Drawing
Imports System.IO
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Xml
Imports <xmlns:ns="outputfilename">


Public Class FileHorizontalListView

    'Private Variables
    Private myTargetIndex As Integer = -1
    Private myobjDelegate As MakeDelegate = Nothing
    Private MouseDropOK As Boolean = True
    Private myNameList As String() = Nothing
    Private myFileExtensions As String() = Nothing
    Private myMeasurementFileExtensions As String() = Nothing
    Private myAllowDuplicates As Boolean = False
    Private myForceList As Boolean = False
    Private myHScrollWidth As Integer = 0
    Private myToolTipText As String = ""
    Private myUpdateToolTipText As Boolean = False
    Private myLimitTo2Catagories As Boolean = False

    'Class constructor.
    'If a list of measurement file extensions is present then those files are copied into the list name, folder name, extracted value, and measurement entry.
    'LimitTo2Catagories if MeasurementFile extensions are given will limit yhe list to just file name and path.
    'if no list of measurement file extensions is given then we add 3 catagories names, folder names and values.
    Public Sub New(Optional ByVal MeasurementFileExtensions As String() = Nothing, Optional ByVal LimitTo2Catagories As Boolean = False)
        MyBase.New()

        'This call is required by the designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        Me.ContextMenuStrip = ContextMenuStrip1
        myNameList = Nothing
        myMeasurementFileExtensions = MeasurementFileExtensions
        myLimitTo2Catagories = LimitTo2Catagories
        myFileExtensions = Nothing
        ' Duplicates are allowed by default, overriding the field's initial False.
        myAllowDuplicates = True
        MouseDropOK = True
        myTargetIndex = -1
        myobjDelegate = Nothing
        Me.Tag = "MenuItem"

        Me.Dock = DockStyle.Fill
        Me.Scrollable = True
        Me.Alignment = ListViewAlignment.SnapToGrid
        Me.AllowDrop = True
        Me.MultiSelect = False
        ' Comparing by current index keeps the display order equal to the Items order, so inserted
        ' and moved rows stay where they were put.
        Me.ListViewItemSorter = New ListViewIndexComparer()
        Me.View = View.LargeIcon

        Dim objColHeader As ListView.ColumnHeaderCollection = Me.Columns
        objColHeader.Add("Name", 100, HorizontalAlignment.Left)
        objColHeader.Add("Location", 100, HorizontalAlignment.Left)
        ' A third column exists only when LimitTo2Catagories is False. It holds a value without
        ' measurement extensions and a measurement file path with them.
        If Not myLimitTo2Catagories Then
            If myMeasurementFileExtensions Is Nothing Then
                objColHeader.Add("Value", 100, HorizontalAlignment.Left)
            Else
                objColHeader.Add("Measurement", 100, HorizontalAlignment.Left)
            End If
        End If
        objColHeader = Nothing
        AddImages()
    End Sub

    Public WriteOnly Property HScrollWidth() As Integer
        Set(ByVal value As Integer)
            myHScrollWidth = value
        End Set
    End Property

    Public Property AllowDuplicates() As Boolean
        Get
            Return myAllowDuplicates
        End Get
        Set(ByVal value As Boolean)
            myAllowDuplicates = value
        End Set
    End Property

    Public Property CallbackDelegate() As MakeDelegate
        Get
            Return myobjDelegate
        End Get

        Set(ByVal value As MakeDelegate)
            myobjDelegate = value
        End Set
    End Property

    Public Property FileExtensions() As String()
        Get
            Return myFileExtensions
        End Get

        Set(ByVal value As String())
            myFileExtensions = value
        End Set
    End Property


    Public Property NameList() As String()
        Get
            Return myNameList
        End Get

        Set(ByVal value As String())
            ' Switches to Details and sizes the name column at 20 pixels plus 7 per character of
            ' the longest name, kept between 100 and Width-100. If Width-100 is below 100, half
            ' the width is used. Example: Width 600 and a 20-character name give 160, leaving 436.
            ' The path column then gets 218 with measurement extensions, or 327 without, with 109
            ' for the value.
            Dim i As Integer

            myNameList = value
            Me.View = View.Details
            Dim LargestText As Integer = 100
            If Not myNameList Is Nothing Then
                For i = 0 To myNameList.Count - 1
                    If LargestText < 20 + myNameList(i).Length * 7 Then LargestText = 20 + myNameList(i).Length * 7
                Next
            End If
            If LargestText > Me.Width - 100 Then LargestText = Me.Width - 100
            If LargestText < 100 Then LargestText = Me.Width / 2
            Me.Columns(0).Width = LargestText
            Dim LongPathWidth As Integer = Me.Width - LargestText - 4
            Dim ShortPathWidth As Integer = (LongPathWidth / 2)
            If myMeasurementFileExtensions Is Nothing Then ShortPathWidth = 3 * LongPathWidth / 4
            Dim ValueWidth As Integer = LongPathWidth - ShortPathWidth
            If myLimitTo2Catagories Then
                Me.Columns(1).Width = LongPathWidth
            Else
                Me.Columns(1).Width = ShortPathWidth
                Me.Columns(2).Width = ValueWidth
            End If

            'If force list is set then we automatically create an entry for each name
            'If Names are not predefined then we are just creating a name list
            'If the names are defined then we create the initial list of names
            If myForceList Then
                Me.View = View.Details
                ' Items(3) is ToolStripItemDelete because the designer adds Edit, separator, Paste
                ' and Delete in that order. Reordering the menu changes what these lookups reach.
                CType(Me.ContextMenuStrip1.Items(3), ToolStripMenuItem).Text = "Delete"
                While Me.Items.Count > 0
                    Me.Items.RemoveAt(Me.Items.Count - 1)
                End While
            ElseIf myNameList Is Nothing Then
                Me.View = View.LargeIcon
                CType(Me.ContextMenuStrip1.Items(3), ToolStripMenuItem).Text = "Delete"
                While Me.Items.Count > 0
                    Me.Items.RemoveAt(Me.Items.Count - 1)
                End While
            Else
                Me.View = View.Details
                CType(Me.ContextMenuStrip1.Items(3), ToolStripMenuItem).Text = "Clear"
                Me.Items.Clear()
                For i = 0 To myNameList.Count - 1
                    Me.Items.Add(myNameList(i))
                    Me.Items(i).SubItems.Add("")
                    If Not myLimitTo2Catagories Then Me.Items(i).SubItems.Add("")
                Next i
            End If
            AddImages()
        End Set
    End Property

    'The foecelist command specifies if we force a name list even if myNameList is not set
    'If defore list is changed after the control is generated then the list is reset
    Public WriteOnly Property ForceList() As Boolean
        Set(ByVal value As Boolean)
            myForceList = value
            Me.View = View.Details

            Dim LargestText As Integer = 150
            If LargestText > Me.Width - 150 Then LargestText = Me.Width - 150
            If LargestText < 150 Then LargestText = Me.Width / 2

            Me.Columns(0).Width = LargestText
            Dim LongPathWidth As Integer = Me.Width - LargestText - 4
            Dim ShortPathWidth As Integer = (LongPathWidth / 2)
            Dim ValueWidth As Integer = LongPathWidth - ShortPathWidth
            If myLimitTo2Catagories Then
                Me.Columns(1).Width = LongPathWidth
            Else
                Me.Columns(1).Width = ShortPathWidth
                Me.Columns(2).Width = ValueWidth
            End If

            If myNameList Is Nothing Then
                CType(Me.ContextMenuStrip1.Items(3), ToolStripMenuItem).Text = "Delete"
                While Me.Items.Count > 0
                    Me.Items.RemoveAt(Me.Items.Count - 1)
                End While
            End If
            AddImages()
        End Set
    End Property

    'Return all files exist in list if there are files in the list and the files exist
    Public Function AllFilesExist() As Boolean
        If Me.Items.Count <> 0 Then
            Dim AllExist As Boolean = True
            For k As Integer = 0 To Me.Items.Count - 1
                Dim FileName As String = Me.Items(k).SubItems(1).Text
                If Not (My.Computer.FileSystem.FileExists(FileName)) Then AllExist = False
                If Not myMeasurementFileExtensions Is Nothing And Not myLimitTo2Catagories Then
                    Dim FileName2 As String = Me.Items(k).SubItems(2).Text
                    If Not (My.Computer.FileSystem.FileExists(FileName2)) Then AllExist = False
                End If
            Next
            Return AllExist
        End If
        Return True
    End Function

    'Caller sets the general tooltip text
    Public WriteOnly Property ToolTipText() As String
        Set(ByVal value As String)
            myToolTipText = value
            Me.ToolTip1.SetToolTip(Me, myToolTipText)
        End Set
    End Property

    'Allows caller to update list of files can be expanded
    Public Sub RefreshNameList()
        ' Rebuilds the name list from the row texts in their current order, keeping it aligned
        ' with Items for AddImages. An empty list yields an empty array. Does nothing when no name
        ' list is set.
        If Not myNameList Is Nothing Then
            ReDim myNameList(Me.Items.Count - 1)
            For indx As Integer = 0 To Me.Items.Count - 1
                myNameList(indx) = Me.Items(indx).Text
            Next
        End If
        AddImages()
    End Sub

    'Here we add a couple of special drag and drop events. 
    'When items are dropped into the active control area, we remove them from
    'their original listbox, and insert them into the target listbox's Items
    'collection. 
    '
    'We use a FileDrop event for drop data sources, not just listview items.
    'Item is added into the appropriate column if it is a part of the initial set of filenames.
    'Item is added  if it is a new item to the list of files.
    '
    'When a ListViewItem is dragged out of the control, a MouseDrop event is fired which       
    'removes the ListViewItem from the control. An improvement that you could make is to 
    'only remove the item if the item is actually dropped in a location that supports it.   
    'The custom handler for drop will set MouseDropOK to false if an item cannot be removed.

    'We overload OnItemActivate for a lsit view and we use this to to
    'Launch the file associated with the active ListViewItem with the default app for the file type
    Protected Overrides Sub OnItemActivate(ByVal ea As System.EventArgs)
        ' Opens each selected row's file, when it exists, with the shell's default program for its type.
        MyBase.OnItemActivate(ea)
        For Each item As ListViewItem In Me.SelectedItems
            If My.Computer.FileSystem.FileExists(item.SubItems(1).Text) Then System.Diagnostics.Process.Start(item.SubItems(1).Text)
        Next
    End Sub

    ''' <summary>
    ''' Adds a row, inserts one or fills a slot. An empty FileToAdd clears the slot at lbTargetIndex
    ''' and skips the existence and extension checks. A missing file is dropped silently, unless an
    ''' extension filter is set, in which case a message is shown. KeepGoing means the file matches
    ''' FileExtensions or none is set. ValidFile means it matches the measurement extensions, and it
    ''' stays True when none are set.
    ''' </summary>
    Public Sub AddToList(ByVal FileToAdd As String, Optional ByVal lbTargetIndex As Integer = -1)
        If Not My.Computer.FileSystem.FileExists(FileToAdd) And FileToAdd <> "" Then
            If Not myFileExtensions Is Nothing Then
                MsgBox("File does not exist!", MsgBoxStyle.Exclamation, "PELSALIO Uncertainty Calculator")
            End If
            Exit Sub
        End If
        'Pull this out as a soparate function
        Dim KeepGoing As Boolean = True
        Dim ValidFile As Boolean = True

        'If myFileExtensions is given we only add a file of this extension to the file list.
        'else any file can be dragged and dropped into the file list.
        If Not myFileExtensions Is Nothing And FileToAdd <> "" Then
            KeepGoing = False
            For j As Integer = 0 To myFileExtensions.Count - 1
                If myFileExtensions(j).ToLower = Path.GetExtension(FileToAdd).ToLower Then
                    KeepGoing = True
                End If
            Next
        End If
        'If myMeasurementFileExtensions is given we only add a file of this extension to the file list.
        'else any file can be dragged and dropped into the file list.
        If Not myMeasurementFileExtensions Is Nothing Then
            ValidFile = False
            For j As Integer = 0 To myMeasurementFileExtensions.Count - 1
                If myMeasurementFileExtensions(j).ToLower = Path.GetExtension(FileToAdd).ToLower Then
                    ValidFile = True
                End If
            Next
        End If

        If KeepGoing Or (ValidFile And Not myMeasurementFileExtensions Is Nothing) Then

            ' Only files outside the measurement extensions are checked, comparing paths without
            ' regard to case.
            If Me.Items.Count > 0 And FileToAdd <> "" And Not myAllowDuplicates And Not ValidFile Then
                Dim MatchFound As Boolean = False
                For j As Integer = 0 To Me.Items.Count - 1
                    If Me.Items(j).SubItems(1).Text.ToLower = FileToAdd.ToLower Then
                        MatchFound = True
                    End If
                Next
                If MatchFound Then Exit Sub
            End If

            If myNameList Is Nothing Then
                If FileToAdd = "" Then Exit Sub
                If KeepGoing Then
                    Dim lvitem As New ListViewItem(System.IO.Path.GetFileNameWithoutExtension(FileToAdd))
                    lvitem.SubItems.Add(FileToAdd)
                    If Not myMeasurementFileExtensions Is Nothing And Not myLimitTo2Catagories Then
                        lvitem.SubItems.Add("")
                    End If
                    If lbTargetIndex >= 0 And Me.Items.Count > lbTargetIndex Then
                        Me.Items.Insert(lbTargetIndex, lvitem)
                    Else
                        Me.Items.Add(lvitem)
                    End If
                ElseIf lbTargetIndex >= 0 And Me.Items.Count > lbTargetIndex Then
                    If Not myLimitTo2Catagories Then Me.Items(lbTargetIndex).SubItems(2).Text = FileToAdd
                End If
            Else
                ' Named slots are only filled in place; without an index nothing happens.
                If lbTargetIndex < 0 Then Exit Sub
                If KeepGoing Then
                    Me.Items(lbTargetIndex).SubItems(1).Text = FileToAdd
                    If Not myLimitTo2Catagories Then
                        If myMeasurementFileExtensions Is Nothing Then
                            Dim FileValue As String = ""
                            ' The value is read only from existing .parameter files. Otherwise the
                            ' column is cleared, so a replaced file leaves no old value behind.
                            If My.Computer.FileSystem.FileExists(FileToAdd) AndAlso System.IO.Path.GetExtension(FileToAdd).ToLower = ".parameter" Then
                                FileValue = GoGetValues(FileToAdd, False)
                            End If
                            Me.Items(lbTargetIndex).SubItems(2).Text = FileValue
                        End If
                    End If
                ElseIf Not myLimitTo2Catagories Then
                    Me.Items(lbTargetIndex).SubItems(2).Text = FileToAdd
                End If
            End If
            AddImages()

            Dim myxmlFile As System.Xml.XmlElement = Nothing
            ' Runs only for a non-empty path to an existing file, after the row and icons are
            ' updated, and passes Nothing for the XML element.
            If FileToAdd <> "" And myobjDelegate IsNot Nothing Then
                If My.Computer.FileSystem.FileExists(FileToAdd) Then
                    myobjDelegate.Invoke(FileToAdd, myxmlFile)
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Image lists are rebuilt from scratch, with image i belonging to item i, so any add, insert
    ''' or clear has to call this again. With no items it exits early and leaves the previous lists
    ''' in place.
    ''' </summary>
    Private Sub AddImages()
        If Me.Items.Count = 0 Then Exit Sub
        Dim ImageListSmall As New ImageList
        Dim ImageListLarge As New ImageList
        ImageListSmall.ImageSize = New Size(16, 16)
        ImageListLarge.ImageSize = New Size(32, 32)
        Me.BeginUpdate()
        For i As Integer = 0 To Me.Items.Count - 1
            Dim strFileName As String = Me.Items(i).SubItems(1).Text
            ImageListSmall.Images.Add(GetShellIconAsImage(strFileName, False))
            ImageListLarge.Images.Add(GetShellIconAsImage(strFileName, True))
            Me.Items(i).ImageIndex = i
            ' myNameList(i) is read for every item, so a name list that is set must have at least
            ' as many entries as Items.
            If Not myNameList Is Nothing Then Me.Items(i).Name = myNameList(i)
        Next i
        Dim OldImageListSmall As ImageList = Me.SmallImageList
        Dim OldImageListLarge As ImageList = Me.LargeImageList
        Me.SmallImageList = ImageListSmall
        Me.LargeImageList = ImageListLarge
        If OldImageListSmall IsNot Nothing Then OldImageListSmall.Dispose()
        If OldImageListLarge IsNot Nothing Then OldImageListLarge.Dispose()
        AdjustWidth()
        Me.EndUpdate()
    End Sub

    Public WriteOnly Property UpdateToolTipText() As Boolean
        Set(ByVal value As Boolean)
            myUpdateToolTipText = value
        End Set
    End Property

    ''' <summary>
    ''' Width is 95 pixels per item, 95 for an empty list, and never below HScrollWidth. Example: 3
    ''' items with HScrollWidth 200 give 285. Does nothing while HScrollWidth is 0.
    ''' </summary>
    Public Sub AdjustWidth()
        If myHScrollWidth > 0 Then
            Dim TotalWidth As Integer = Me.Items.Count * 95
            If TotalWidth = 0 Then TotalWidth = 95
            If TotalWidth < myHScrollWidth Then TotalWidth = myHScrollWidth
            Me.Width = TotalWidth
        End If
    End Sub

    ''' <summary>
    ''' Free and forced lists move rows; named-slot lists copy, so the source slot keeps its file.
    ''' The ListViewItem itself is the drag data read back in DragDrop.
    ''' </summary>
    Private Sub myListView_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles Me.ItemDrag
        'Set the drag source to the the file location
        If myNameList Is Nothing Or myForceList Then
            Me.DoDragDrop(e.Item, DragDropEffects.Move)
        Else
            Me.DoDragDrop(e.Item, DragDropEffects.Copy)
        End If
    End Sub

    ''' <summary>
    ''' The verdict is kept in MouseDropOK for DragOver, which reads it only when a name list is
    ''' set. Each Exit Sub returns before e.Effect is set. Non-file data, such as a row dragged
    ''' within the list, gets AllowedEffect.
    ''' </summary>
    Private Sub myListView_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter
        ' Check whether the data can be rendered by the drop target
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then

            'First examine the file information to determine if it is suitable
            MouseDropOK = True
            ' Filtering runs only when FileExtensions is set and is empty or its first entry is not
            ' blank.
            If myFileExtensions IsNot Nothing AndAlso (myFileExtensions.Length = 0 OrElse myFileExtensions(0) <> "") Then
                Dim FilesDropped As String() = e.Data.GetData(DataFormats.FileDrop)
                ' A named slot takes exactly one file per drop.
                If Not myNameList Is Nothing And FilesDropped.Count <> 1 Then
                    MouseDropOK = False
                    Exit Sub
                End If
                If FilesDropped.Count > 0 Then
                    For i As Integer = 0 To FilesDropped.Count - 1
                        Dim MatchFound As Boolean = False
                        For j As Integer = 0 To myFileExtensions.Count - 1
                            If myFileExtensions(j).ToLower = Path.GetExtension(FilesDropped(i)).ToLower Then
                                MatchFound = True
                            End If
                        Next

                        If Not myMeasurementFileExtensions Is Nothing Then
                            For Each Ext As String In myMeasurementFileExtensions
                                ' A file passes if it matches either the general or the
                                ' measurement extensions.
                                If Ext.ToLower = Path.GetExtension(FilesDropped(i)).ToLower Then MatchFound = True
                            Next
                        End If


                        'if mismatch found then suppress the paste function
                        If Not MatchFound Then
                            MouseDropOK = False
                            Exit Sub
                        End If

                        MatchFound = False
                        If Not myAllowDuplicates Then
                            For Each Entry As System.Windows.Forms.ListViewItem In Me.Items
                                If Entry.SubItems(1).Text.ToLower = FilesDropped(i).ToLower Then MatchFound = True
                            Next
                        End If
                        If MatchFound Then
                            MouseDropOK = False
                            Exit Sub
                        End If
                    Next
                End If
            End If

            MouseDropOK = True
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = e.AllowedEffect
        End If
    End Sub

    Private Sub myListView_DragOver(ByVal sender As Object, ByVal e As DragEventArgs) Handles Me.DragOver
        ' Resolve the client coordinates of the drag point by converting the
        ' screen coordinates to client coordinates.  This is necessary
        ' because the sender is the ListView and not the form.
        Dim p As Point = Me.PointToClient(New Point(e.X, e.Y))


        'If name list has been set then we do not add drape marker but allow drop as long as the mouse is over a filename
        'Other wise we show the insertion mark
        If Not myNameList Is Nothing Then
            'If the target  will accept the drop, show the copy cursor.
            If GetItemIndexUnderMouse() >= 0 And MouseDropOK Then
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.None
            End If
        Else
            ' The target listbox can receive the drop; determine the appropriate position and index 
            ' within the listview to place the insert mark.
            Dim MyIndex As Integer = Me.InsertionMark.NearestIndex(p)
            If MyIndex > -1 Then
                ' Determines whether the insert mark should appear before or after the given index
                Dim r As Rectangle = Me.GetItemRect(MyIndex)
                ' The mark goes after the item when the cursor is right of its midpoint; an item
                ' at Left 100 with Width 80 flips at X=140.
                If p.X > r.Left + (r.Width / 2) Then
                    Me.InsertionMark.AppearsAfterItem = True
                Else
                    Me.InsertionMark.AppearsAfterItem = False
                End If

            End If
            ' Specifies where to draw the insertion mark; the value -1 specifies that the insertion mark 
            ' should not be drawn
            Me.InsertionMark.Index = MyIndex
        End If
    End Sub

    Private Sub myListView_DragLeave(ByVal sender As Object, ByVal e As EventArgs) Handles Me.DragLeave
        ' Resetting MouseDropOK stops a rejected drag from blocking the next one.
        Me.InsertionMark.Index = -1
        MouseDropOK = True
    End Sub

    Private Sub myListView_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
        MouseDropOK = True

        ' Determine whether string data exists in the drop data. If not, then
        ' the drop effect reflects that the drop cannot occur.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then

            'If insertion mask is shown then we insert the new item at that location
            Dim targetindex As Integer
            ' With an insertion mark shown, the target is the marked item, or the next index when
            ' the mark appears after it.
            targetindex = Me.InsertionMark.Index
            If targetindex >= 0 AndAlso Me.InsertionMark.AppearsAfterItem Then targetindex += 1
            Me.InsertionMark.Index = -1
            'if myNameList Is not set then we insert at the marker location
            'if myNameList is set then we replace the item at that location
            'Only the first file drop is read if myNameList is set.


            Dim FilesDropped As String() = e.Data.GetData(DataFormats.FileDrop)
            Dim FirstFile As Integer = 0
            ' Only the first dropped file is tested against the measurement extensions.
            If Not myMeasurementFileExtensions Is Nothing Then
                Dim MatchFound As Boolean = False
                For Each Ext As String In myMeasurementFileExtensions
                    If Ext.ToLower = Path.GetExtension(FilesDropped(0)).ToLower Then MatchFound = True
                Next
                If MatchFound Then
                    'If dropped in the insertion mask we add it there, else we add it where the cursor is
                    If targetindex >= 0 Then
                        AddToList(FilesDropped(0), targetindex)
                    Else
                        Dim myMouseTargetIndex As Integer = GetItemIndexUnderMouse()
                        If myMouseTargetIndex < 0 Or FilesDropped.Length <> 1 Then Exit Sub
                        AddToList(FilesDropped(0), myMouseTargetIndex)
                    End If
                    FirstFile = 1
                End If
            End If

            'If force list is set then we automatically create an entry for each name
            'If Names are not predefined then we are just creating a name list
            'If the names are defined then we create the initial list of names
            If myNameList Is Nothing Or myForceList Then
                'If we have a marked insertion location then we add at that location
                'Else we add to the end of the list.
                If Me.Items.Count > 0 And targetindex >= 0 Then
                    For i As Integer = FirstFile To FilesDropped.Length - 1
                        AddToList(FilesDropped(i), targetindex)
                    Next
                Else
                    For i As Integer = FirstFile To FilesDropped.Length - 1
                        AddToList(FilesDropped(i))
                    Next
                End If
                'Otherwise we are simply replacing an entry in the file list at the drop location
            Else
                Dim myMouseTargetIndex As Integer = GetItemIndexUnderMouse()
                If myMouseTargetIndex >= 0 And FilesDropped.Length = 1 Then
                    AddToList(FilesDropped(0), myMouseTargetIndex)
                End If
            End If
        Else
            ' Code added to handle ListViewItem where e.Data.GetDataPresent(DataFormats.FileDrop) is flase
            'Called when we drag and drop a row within the list
            'We find the new row and change the insertion mark
            If myNameList Is Nothing Or myForceList Then
                ' This local hides the field of the same name, so the index saved when the context
                ' menu opened is left alone.
                Dim myTargetIndex As Integer = Me.InsertionMark.Index
                If myTargetIndex <> -1 Then
                    If Me.InsertionMark.AppearsAfterItem Then
                        myTargetIndex += 1
                    End If

                    Dim draggedItem As ListViewItem = DirectCast(e.Data.GetData(GetType(ListViewItem)), ListViewItem)
                    If draggedItem Is Nothing Then Exit Sub

                    ' Insert the item in the specified location.
                    Me.Items.Insert(myTargetIndex, CType(draggedItem.Clone, ListViewItem))

                    ' Removes the item from the list
                    Me.Items.Remove(draggedItem)

                End If
            Else
                ' Add the files into the list at the drop location
                Dim myMouseTargetIndex As Integer = GetItemIndexUnderMouse()
                ' Copies the dragged row's path into the slot under the cursor; the source slot is
                ' not cleared.
                If myMouseTargetIndex >= 0 Then
                    Dim draggedItem As ListViewItem = DirectCast(e.Data.GetData(GetType(ListViewItem)), ListViewItem)
                    If draggedItem Is Nothing Then Exit Sub
                    AddToList(draggedItem.SubItems(1).Text, myMouseTargetIndex)
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Uses the live cursor position rather than event coordinates. When nothing is directly under
    ''' it, it probes leftward in 90-pixel steps for up to one control width, to catch the empty
    ''' space beside an icon. It then falls back to a sub-item hit test for Details view. Example:
    ''' X=250 in a 300-wide control tries 160, 70, -20 and -110. Returns -1 when nothing is found.
    ''' </summary>
    Public Function GetItemIndexUnderMouse() As Integer
        Dim Pos As Point = Me.PointToClient(Control.MousePosition)
        Dim myIndex As Integer = -1
        Dim TargetItem As ListViewItem = Me.GetItemAt(Pos.X, Pos.Y)
        If TargetItem Is Nothing Then
            Dim ItemIndx As Integer = Pos.X - 90
            While Me.GetItemAt(ItemIndx, Pos.Y) Is Nothing And ItemIndx > Pos.X - Me.Width
                ItemIndx = ItemIndx - 90
            End While
            If Not Me.GetItemAt(ItemIndx, Pos.Y) Is Nothing Then
                myIndex = Me.GetItemAt(ItemIndx, Pos.Y).Index
            Else
                For Each lvi As ListViewItem In Me.Items
                    If Not lvi.GetSubItemAt(Pos.X, Pos.Y) Is Nothing Then
                        myIndex = lvi.Index
                    End If
                Next
            End If
        Else
            myIndex = TargetItem.Index
        End If
        Return myIndex
    End Function

    ''' <summary>
    ''' The index stored here is what Paste, Delete and Edit act on. Delete is enabled for any row
    ''' in a free list, but only for filled slots otherwise. Edit is enabled only when the file
    ''' exists.
    ''' </summary>
    Private Sub ContextMenuStrip1_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) _
    Handles ContextMenuStrip1.Opening

        'Get the current index the mouse is over
        'Disable "edit" if the file does not exist
        myTargetIndex = GetItemIndexUnderMouse()
        CType(Me.ContextMenuStrip1.Items(0), ToolStripMenuItem).Enabled = False
        CType(Me.ContextMenuStrip1.Items(3), ToolStripMenuItem).Enabled = False
        If myTargetIndex >= 0 Then
            CType(Me.ContextMenuStrip1.Items(3), ToolStripMenuItem).Enabled = Me.Items(myTargetIndex).SubItems(1).Text <> "" Or myNameList Is Nothing
            CType(Me.ContextMenuStrip1.Items(0), ToolStripMenuItem).Enabled = My.Computer.FileSystem.FileExists(Me.Items(myTargetIndex).SubItems(1).Text)
        End If

    End Sub

    ''' <summary>
    ''' In slot mode the row is cleared rather than removed, so the slot name stays.
    ''' </summary>
    Private Sub ToolStripItemDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripItemDelete.Click
        If myNameList Is Nothing Then
            If Not myTargetIndex < 0 Then Me.Items(myTargetIndex).Remove()
        Else
            AddToList("", myTargetIndex)
        End If
        AdjustWidth()
    End Sub

    ''' <summary>
    ''' Slot lists keep their rows and have each path cleared.
    ''' </summary>
    Public Sub ClearItems()
        If myNameList Is Nothing Then
            While Me.Items.Count > 0
                Me.Items(0).Remove()
            End While
        Else
            For i As Integer = 0 To myNameList.Count - 1
                AddToList("", i)
            Next
        End If
        AdjustWidth()
    End Sub

    ''' <summary>
    ''' Uses the index saved when the menu opened: -1 appends in a free list and is ignored for
    ''' named slots. Clipboard text is treated as one path and goes through the same existence and
    ''' extension checks.
    ''' </summary>
    Private Sub ToolStripItemPaste_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripItemPaste.Click
        Dim WorkingString As String

        Dim col As New System.Collections.Specialized.StringCollection

        'Add support for pasting files into the list. Names then go into the filename column 
        'Only files with the first matching extension are added to the list.
        'Pasted files into a particular index replace a file in that position
        'pasted files into the body of the list are inserted there
        If My.Computer.Clipboard.ContainsFileDropList Then

            col = My.Computer.Clipboard.GetFileDropList()
            For Each WorkingString In col
                AddToList(WorkingString, myTargetIndex)
            Next
        ElseIf My.Computer.Clipboard.ContainsText Then

            ' Insert text data into the selected item  
            'the listtext column gets the value, while the file text column gets the file name, path, type
            WorkingString = My.Computer.Clipboard.GetText()
            AddToList(WorkingString, myTargetIndex)
        End If
        AdjustWidth()
    End Sub

    Private Sub ToolStripItemEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripItemEdit.Click
        If Not myTargetIndex < 0 And My.Computer.FileSystem.FileExists(Me.Items(myTargetIndex).SubItems(1).Text) Then
            OpenFileWithProgram(Me.Items(myTargetIndex).SubItems(1).Text)
        End If
    End Sub

    ' Sorts the ListViewItems by their index
    Private Class ListViewIndexComparer
        Implements System.Collections.IComparer
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            ' Indices are non-negative and bounded by the item count, so the subtraction cannot
            ' overflow.
            Return DirectCast(x, ListViewItem).Index - DirectCast(y, ListViewItem).Index
        End Function
    End Class

    ''' <summary>
    ''' Handles MouseMove despite its name, and only when UpdateToolTipText is set. One tooltip
    ''' covers the whole control and its text is swapped per row. Each move over a .parameter row
    ''' loads and parses that file again.
    ''' </summary>
    Private Sub FileHorizontalListView_MouseHover(sender As Object, e As EventArgs) Handles Me.MouseMove
        If Not myUpdateToolTipText Then Exit Sub
        Dim ItemIndex As Integer = GetItemIndexUnderMouse()
        If ItemIndex < 0 Then
            Me.ToolTip1.SetToolTip(Me, myToolTipText)
        Else
            Dim FileName As String = Me.Items(ItemIndex).SubItems(1).Text
            If My.Computer.FileSystem.FileExists(FileName) Then
                Dim FileExtension As String = Path.GetExtension(FileName).ToLower
                If FileExtension = ".parameter" Then
                    Try
                        Dim tooltext As String = GoGetValues(FileName)
                        Me.ToolTip1.SetToolTip(Me, tooltext)
                    Catch ex As Exception
                        Me.ToolTip1.SetToolTip(Me, myToolTipText)
                    End Try
                Else
                    Me.ToolTip1.SetToolTip(Me, myToolTipText)
                End If
            Else
                Me.ToolTip1.SetToolTip(Me, myToolTipText)
            End If
        End If
    End Sub

    ''' <summary>
    ''' FullValues True returns BaseValues for tooltips; False returns BaseValue for the value
    ''' column. XmlDocument.Load throws on a malformed or unreadable file, and nothing here catches
    ''' it.
    ''' </summary>
    Private Function GoGetValues(ByVal FileName As String, Optional ByVal FullValues As Boolean = True) As String
        Dim PowerList As New Complex_Number_Class.RealMatrix(2, 1)
        PowerList.Element(1, 1) = 1
        PowerList.Element(2, 1) = 2
        Dim LimitValues As Complex_Number_Class.MechanismList = _
                New Complex_Number_Class.MechanismList(PowerList, 6.95, -0.01, False)
        Dim myxmlFile As XmlDocument = New XmlDocument()
        myxmlFile.Load(FileName)
        Dim myobjSupport As CustomFormControls.MechanismSuppport = _
                             New CustomFormControls.MechanismSuppport(myxmlFile)
        myobjSupport.MechanismValue(LimitValues)
        If FullValues Then
            Return myobjSupport.BaseValues
        Else
            Return myobjSupport.BaseValue
        End If
    End Function

End Class
