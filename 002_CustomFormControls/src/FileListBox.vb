' Extends a ListBox into a list of file paths filled by drag and drop, clipboard paste or direct
' calls to AddToList. Every one of these routes goes through AddToList, which checks that the file
' exists, matches the extension and is not a duplicate, and then passes each accepted path to
' CallbackDelegate. FixedCount picks the mode: zero lets items be inserted and removed freely,
' while a positive count keeps that many slots and only overwrites or blanks them. WhereIsMouse
' maps the cursor to an item, so drops, double-clicks and the context menu act on the item under
' the pointer.
Imports System.ComponentModel
Imports System.IO
Partial Public Class FileListBox
    Inherits ListBox
    Private myobjDelegate As MakeDelegate = Nothing

    ''' <summary>
    ''' Nothing converts to 0 here, so the list starts in free insert/remove mode until FixedCount
    ''' is set.
    ''' </summary>
    Private myFixedCount As Integer = Nothing

    ''' <summary>
    ''' An empty value turns off extension filtering in AddToList and DragEnter, and with it the
    ''' "does not exist" message.
    ''' </summary>
    Private myFileExtension As String = ""


    Private myToolTipText As String = ""
    Public Property ToolTipText() As String
        Get
            Return myToolTipText
        End Get
        Set(ByVal Value As String)
            myToolTipText = Value
            ' The tooltip is applied on every set, so assigning the same text again still
            ' refreshes it.
            ToolTip1.SetToolTip(Me, myToolTipText)
        End Set
    End Property

    Private myAllowDuplicates As Boolean = False
    Public Property AllowDuplicates() As Boolean
        Get
            Return myAllowDuplicates
        End Get
        Set(ByVal Value As Boolean)
            myAllowDuplicates = Value
        End Set
    End Property

    Public Property FileExtension() As String
        Get
            Return myFileExtension
        End Get
        Set(ByVal Value As String)
            myFileExtension = Value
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
    ''' <summary>
    ''' Untyped, so it is Object; the value is converted to Integer on store.
    ''' </summary>
    Public Property FixedCount()
        Get
            Return myFixedCount
        End Get
        Set(ByVal value)
            myFixedCount = value
            ' A positive count rebuilds the list as that many empty slots and drops the current
            ' items. Zero or less leaves the items as they are and only switches the mode.
            If myFixedCount > 0 Then
                Items.Clear()
                For i As Integer = 0 To myFixedCount - 1
                    Items.Add("")
                Next
            End If
        End Set
    End Property

    Public Sub AddToList(ByVal FileToAdd As String,
                         Optional ByVal lbTargetIndex As Integer = -1)
        ' A missing file is rejected. The message box appears only when an extension filter is
        ' set; otherwise the path is ignored without a message.
        If Not My.Computer.FileSystem.FileExists(FileToAdd) Then
            If myFileExtension <> "" Then
                MsgBox("File does not exist!", MsgBoxStyle.Exclamation,
                       "PELSALIO Rectangular-Waveguide Monte-Carlo Engine")
            End If
            Exit Sub
        ElseIf myFileExtension = "" OrElse myFileExtension.ToLower = Path.GetExtension(FileToAdd).ToLower Then
            Dim blnAlreadyAdded As Boolean = False
            If Items.Count > 0 Then


                ' Duplicates are compared case-insensitively against the text of every item, so
                ' "C:\A.txt" and "c:\a.txt" count as the same file.
                For counter As Integer = 0 To Items.Count - 1
                    If Items.Item(counter).ToString.ToLower = FileToAdd.ToLower Then
                        blnAlreadyAdded = True
                    End If
                Next

                If blnAlreadyAdded And Not myAllowDuplicates Then Exit Sub
            End If

            If myFixedCount = 0 Then
                ' Inserts before lbTargetIndex by appending a copy of the last item and shifting
                ' the others down one place. For example, [a,b,c] with target 1 becomes [a,b,c,c],
                ' then [a,b,b,c], then [a,new,b,c]. A target past the end appends instead.
                If lbTargetIndex >= 0 And Items.Count > lbTargetIndex Then
                    Items.Add(Items.Item(Items.Count - 1))
                    If Items.Count - lbTargetIndex > 2 Then
                        For i As Integer = Items.Count - 2 To lbTargetIndex + 1 Step -1
                            Items.Item(i) = Items.Item(i - 1)
                        Next
                    End If
                    Items.Item(lbTargetIndex) = FileToAdd
                    Me.SelectedIndex = lbTargetIndex
                Else
                    Items.Add(FileToAdd)
                    Me.SelectedIndex = Items.Count - 1
                End If
            Else
                ' In fixed mode nothing is inserted. The target slot is overwritten, or else the
                ' selected slot, or else slot 0, so the item count never changes.
                If lbTargetIndex >= 0 Then
                    Items.Item(lbTargetIndex) = FileToAdd
                ElseIf Me.SelectedIndex >= 0 Then
                    Items.Item(Me.SelectedIndex) = FileToAdd
                Else
                    Items.Item(0) = FileToAdd
                End If
            End If



            Dim parentAgilentNode As System.Xml.XmlElement = Nothing


            ' The callback runs only for a non-empty path that still exists, and always receives
            ' Nothing as its second argument.
            If FileToAdd <> "" And Not myobjDelegate Is Nothing AndAlso My.Computer.FileSystem.FileExists(FileToAdd) Then
                Call myobjDelegate(FileToAdd, parentAgilentNode)
            End If

        End If
    End Sub
    Private Sub FileListBox_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DoubleClick
        ' Moves the selection to the item under the pointer first, so a double-click opens that
        ' item and not an earlier selection.
        If WhereIsMouse() >= 0 Then Me.SelectedIndex = WhereIsMouse()
        If SelectedIndex >= 0 Then
            OpenFileWithProgram(Me.Items(Me.SelectedIndex).ToString)
        End If
    End Sub
    Public Sub FileListBox_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Dim mySource() As String
            If myFileExtension <> "" Then
                mySource = e.Data.GetData(DataFormats.FileDrop)
                If mySource.Count > 0 Then
                    For counter As Integer = 0 To mySource.Count - 1

                        ' With an extension filter set, a single dropped file of another type
                        ' leaves Effect unset, and the whole drop is refused.
                        If myFileExtension.ToLower <> Path.GetExtension(mySource(counter)).ToLower Then Exit Sub
                    Next
                End If
            End If
            e.Effect = DragDropEffects.All
        End If
    End Sub


    Private Sub FileListBox_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Me.BeginUpdate()
            Dim myDroppedfiles() As String = e.Data.GetData(DataFormats.FileDrop)
            Dim lbTargetIndex As Integer = -1
            If Items.Count > 0 Then
                ' Dropping onto an item inserts there. Each file goes to the same index, so later
                ' files land before earlier ones and the dropped order is reversed. In fixed mode
                ' only the first file fills the slot.
                lbTargetIndex = WhereIsMouse()
                If lbTargetIndex >= 0 Then
                    If myFixedCount = 0 Then
                        For counter As Integer = 0 To (myDroppedfiles.Length - 1)
                            AddToList(myDroppedfiles(counter), lbTargetIndex)
                        Next
                    Else
                        AddToList(myDroppedfiles(0), lbTargetIndex)
                    End If
                    Me.EndUpdate()
                    Exit Sub
                End If
            End If
            ' Dropping on empty space, or onto an empty list, appends every file in order.
            For counter As Integer = 0 To (myDroppedfiles.Length - 1)
                AddToList(myDroppedfiles(counter))
            Next
        End If
        Me.EndUpdate()
    End Sub
    ''' <summary>
    ''' Converts the screen cursor position to client coordinates and tests each item rectangle. The
    ''' last item that matches wins, and -1 means the pointer is over no item.
    ''' </summary>
    Private Function WhereIsMouse() As Integer
        'which item the mouse is hovering above
        Dim intCursorIndex As Integer = -1
        Dim myMousePosition = Me.PointToClient(Control.MousePosition)
        For counter As Integer = 0 To Items.Count - 1
            If GetItemRectangle(counter).Contains(myMousePosition) Then
                intCursorIndex = counter
            End If
        Next
        WhereIsMouse = intCursorIndex
    End Function
    Public Sub DeleteItem(ByVal lbIndex As Integer)
        ' Fixed mode blanks the slot so the slot count stays at FixedCount.
        If myFixedCount = 0 Then
            Items.RemoveAt(lbIndex)
        Else
            Items.Item(lbIndex) = ""
        End If
    End Sub
    Public Sub ClearItems()
        If myFixedCount = 0 Then
            Items.Clear()
        Else
            For counter As Integer = 0 To myFixedCount - 1
                Items.Item(counter) = ""
            Next
        End If
    End Sub
    ''' <summary>
    ''' Fields are set before InitializeComponent. The context menu is attached after it because
    ''' ContextMenuStrip1 exists only once the designer code has run.
    ''' </summary>
    Public Sub New()
        myobjDelegate = Nothing
        Me.AllowDrop = True
        myFixedCount = 0
        myFileExtension = Nothing
        myAllowDuplicates = False
        myToolTipText = ""
        InitializeComponent()
        ContextMenuStrip = ContextMenuStrip1
        Me.Tag = "MenuItem"
    End Sub
    Private Sub ContextMenuStrip1_Opening(sender As Object, e As CancelEventArgs) _
        Handles ContextMenuStrip1.Opening
        ' Selects the item under the pointer so that Delete and Edit act on the item that was
        ' right-clicked.
        If WhereIsMouse() >= 0 Then Me.SelectedIndex = WhereIsMouse()

        ContextMenuStrip1.Items.Item(0).Enabled = False 'edit
        ContextMenuStrip1.Items.Item(2).Enabled = False 'create new
        ContextMenuStrip1.Items.Item(4).Enabled = False 'delete

        ' Create New is offered only for these three extensions; Edit also needs the selected path
        ' to exist on disk.
        If myFileExtension = ".scm" Or myFileExtension = ".wgm" Or myFileExtension = ".cdp" Then
            ContextMenuStrip1.Items.Item(2).Enabled = True
        End If
        If SelectedIndex >= 0 Then
            ContextMenuStrip1.Items.Item(4).Enabled = True
            ContextMenuStrip1.Items.Item(0).Enabled = My.Computer.FileSystem.FileExists(Me.SelectedItem.ToString)
        End If
    End Sub

    Private Sub ToolStripItemDelete_Click(sender As Object, e As EventArgs) _
        Handles ToolStripItemDelete.Click
        If SelectedIndex >= 0 Then DeleteItem(SelectedIndex)
    End Sub

    Private Sub ToolStripItemPaste_Click(sender As Object, e As EventArgs) _
        Handles ToolStripItemPaste.Click
        If My.Computer.Clipboard.ContainsFileDropList Then
            Dim clpDroppedFiles As New Specialized.StringCollection
            clpDroppedFiles = My.Computer.Clipboard.GetFileDropList()
            ' SelectedIndex is read again for each file, and AddToList moves the selection to the
            ' item it just added, so each pasted file lands at the new selection.
            For Each myDroppedfiles As String In clpDroppedFiles

                AddToList(myDroppedfiles, SelectedIndex)
            Next
        ElseIf My.Computer.Clipboard.ContainsText Then
            ' Clipboard text is treated as one path and goes through the same existence and
            ' extension checks.
            Dim myDroppedfiles As String = My.Computer.Clipboard.GetText
            AddToList(myDroppedfiles, SelectedIndex)
        End If

    End Sub

    Private Sub ToolStripItemCreateNew_Click(sender As Object, e As EventArgs) _
        Handles ToolStripItemCreateNew.Click
        OpenProgram(myFileExtension)
    End Sub

    Private Sub ToolStripItemEdit_Click(sender As Object, e As EventArgs) _
        Handles ToolStripItemEdit.Click
        If SelectedIndex >= 0 Then
            OpenFileWithProgram(Me.Items(SelectedIndex).ToString)
        End If
    End Sub
End Class
