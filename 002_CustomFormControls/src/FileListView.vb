''' <summary>
'''     File like listview.
''' </summary>
''' <remarks>
''' </remarks>
Public Class FileListView
    Inherits ListView
    ''' <summary>
    ''' Set only by ShowFiles and only for a directory that exists. Dragged and activated items are
    ''' joined to this path.
    ''' </summary>
    Private strDirectory As String

    Public Sub New()
        View = View.Details

        With Columns
            ' Columns are added in the same order that ShowFilesNoUpdatestrDirectory adds
            ' subitems: name, size, modified time, attributes.
            .Add("Name", 100, HorizontalAlignment.Left)
            'column 1
            .Add("Size", 100, HorizontalAlignment.Right)
            'column 2
            .Add("Modified", 100, HorizontalAlignment.Left)
            'column 3
            .Add("Attribute", 100, HorizontalAlignment.Left)
            'column 4
        End With
        InitializeComponent()

    End Sub

    Private Sub myItemDrag(sender As Object, e As ItemDragEventArgs) Handles Me.ItemDrag
        ' Only a left-button drag with a selection starts a drag. It offers full paths as a
        ' FileDrop with the Copy effect, the format FileListBox accepts.
        If e.Button = MouseButtons.Left AndAlso _
            Me.SelectedItems.Count > 0 Then
            Dim strArray(Me.SelectedItems.Count - 1) As String
            ' Starts at -1 and is incremented before each store, so the first path goes into index
            ' 0 and the array is filled exactly.
            Dim count As Integer = -1
            For Each lvItem As ListViewItem In Me.SelectedItems
                ' Return the file name for the selected node
                ' Path.Combine adds no doubled separator when strDirectory ends in a
                ' backslash. For example, "C:\data\" and "a.txt" give "C:\data\a.txt".
                Dim FileName As String = System.IO.Path.Combine(strDirectory, lvItem.Text)
                ' Create an array of the filename
                count += 1
                strArray(count) = FileName
            Next
            ' Create a DataObject and store the strArray data in
            ' the DataFormats.FileDrop format
            Dim Obj As New DataObject(DataFormats.FileDrop, strArray)
            ' Start the drag and drop
            Me.DoDragDrop(Obj, DragDropEffects.Copy)
        End If
    End Sub

    Protected Overrides Sub OnItemActivate(ByVal ea As EventArgs)
        ' The base is called first so ItemActivate handlers run, then each selected file is
        ' started by its full path.
        MyBase.OnItemActivate(ea)

        For Each lvItem As ListViewItem In Me.SelectedItems
            Process.Start(System.IO.Path.Combine(strDirectory, lvItem.Text))
        Next
    End Sub
    Public Sub ShowFiles(strDirectory1 As String)
        ' A directory that does not exist is ignored, and the previous listing and directory stay
        ' as they were.
        If My.Computer.FileSystem.DirectoryExists(strDirectory1) Then
            strDirectory = strDirectory1
            Call ShowFilesNoUpdatestrDirectory()
        End If
    End Sub
    Private Sub ShowFilesNoUpdatestrDirectory()
        Dim myDirectory As String = strDirectory
        If My.Computer.FileSystem.DirectoryExists(myDirectory) Then FileSystemWatcher1.Path = myDirectory
        ' Items are cleared before GetFiles. If listing fails, the view is left empty and the new
        ' image lists are discarded. BeginUpdate has not yet been called at that point, so the
        ' early Return leaves no unmatched EndUpdate.
        Items.Clear()
        Dim lSmall As ImageList = New ImageList
        Dim lLarge As ImageList = New ImageList

        lSmall.ImageSize = New Size(16, 16)
        lLarge.ImageSize = New Size(32, 32)

        Dim DirInfo As New System.IO.DirectoryInfo(strDirectory)
        Dim FileInfos() As System.IO.FileInfo

        Try
            FileInfos = DirInfo.GetFiles()
        Catch
            Return
        End Try

        MyBase.BeginUpdate()

        For Each FileInfo As System.IO.FileInfo In FileInfos
            Dim ThisItem As New ListViewItem(FileInfo.Name)
            lSmall.Images.Add(GetShellIconAsImage(FileInfo.FullName, False))
            lLarge.Images.Add(GetShellIconAsImage(FileInfo.FullName, True))
            ' Small and large icons are added together, so one index is valid for both image
            ' lists.
            ThisItem.ImageIndex = lSmall.Images.Count - 1

            ' N0 formats with group separators and no decimals, for example 1234567 shows as
            ' "1,234,567" under a culture that uses commas.
            ThisItem.SubItems.Add(FileInfo.Length.ToString("N0"))
            ThisItem.SubItems.Add(FileInfo.LastWriteTime.ToString)

            ' Letters are appended in the fixed order A, H, R, S, so an archived read-only file
            ' shows "AR".
            Dim ThisAttr As String = ""
            If (FileInfo.Attributes And IO.FileAttributes.Archive) <> 0 _
                Then ThisAttr &= "A"
            If (FileInfo.Attributes And IO.FileAttributes.Hidden) <> 0 _
                Then ThisAttr &= "H"
            If (FileInfo.Attributes And IO.FileAttributes.ReadOnly) <> 0 _
                Then ThisAttr &= "R"
            If (FileInfo.Attributes And IO.FileAttributes.System) <> 0 _
                Then ThisAttr &= "S"
            ThisItem.SubItems.Add(ThisAttr)

            Items.Add(ThisItem)
        Next

        ' Each refresh replaces both image lists with new ones and disposes the old ones.
        Dim oldSmall As ImageList = SmallImageList
        Dim oldLarge As ImageList = LargeImageList
        SmallImageList = lSmall
        LargeImageList = lLarge
        ' The old lists are disposed only after the new ones are assigned, so the control never
        ' holds a disposed image list.
        If oldSmall IsNot Nothing Then oldSmall.Dispose()
        If oldLarge IsNot Nothing Then oldLarge.Dispose()

        MyBase.EndUpdate()
    End Sub

End Class
