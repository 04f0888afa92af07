' A details-view ListView that shows literature references, one row per reference, across seven
' columns. The last column has zero width and holds the full citation. AddToList builds a row from
' a string array and sets a status column from whether a DOI is present. When the context menu
' opens, it stores the row under the mouse in myTargetIndex, and each menu handler then copies,
' toggles or opens that row. OpenInBrowser launches the browser chosen through BrowserIndex, or
' copies the DOI link to the clipboard instead.
#Region "Imports"
Imports System.ComponentModel
Imports System.Windows.Forms
#End Region

Public Class FLV_References

    ''' <summary>
    ''' Row captured when the context menu opens; -1 means no row, and every menu handler requires
    ''' it to be non-negative before reading Items.
    ''' </summary>
    Private myTargetIndex As Integer = -1
    ''' <summary>
    ''' Called by ToolStripItemEdit_Click with an empty string and the title subitem's XmlElement
    ''' tag; the constructor leaves it Nothing.
    ''' </summary>
    Private myobjDelegate As MakeDelegate = Nothing
    Private myToolTipText As String = ""

    Private myUpdateToolTipText As Boolean = False

    Private myMeasurementLocation As String = ""

    ''' <summary>
    ''' Starts at -2 so the first index found by the MouseMove handler, which is -1 or more, always
    ''' counts as a change.
    ''' </summary>
    Private myHoverIndex As Integer = -2

    ''' <summary>
    ''' In OpenInBrowser, 0 starts Internet Explorer, 1 starts Firefox, and any other value copies
    ''' the link to the clipboard.
    ''' </summary>
    Private myBrowserIndex As Integer = 0

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        Me.ContextMenuStrip = ContextMenuStrip1
        myTargetIndex = -1
        myobjDelegate = Nothing

        '' set basic properties
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9)
        Me.Tag = "MenuItem"
        Me.Dock = DockStyle.Fill

        Me.Scrollable = True

        Me.Alignment = ListViewAlignment.SnapToGrid
        Me.AllowDrop = False

        Me.MultiSelect = False
        ' Sorting compares current Index values, so rows keep the order they were added or
        ' inserted in.
        Me.ListViewItemSorter = New ListViewIndexComparer

        Me.View = View.Details

        With Me.Columns
            .Add("First Author", 200, HorizontalAlignment.Left)
            .Add("Paper Title", 200, HorizontalAlignment.Left)
            .Add("Journal", 200, HorizontalAlignment.Left)
            .Add("Year", 100, HorizontalAlignment.Left)
            .Add("DOI", 200, HorizontalAlignment.Left)
            .Add("Status", 100, HorizontalAlignment.Left)
            ' Zero width hides the full reference while keeping it readable as SubItems(6) for
            ' ToolStripCopy.
            .Add("Full Reference", 0, HorizontalAlignment.Left)
        End With

    End Sub


    Public Sub SetUpList()
        ' Removing from the end avoids shifting the remaining items on each removal.
        While Me.Items.Count > 0
            Me.Items.RemoveAt(Me.Items.Count - 1)
        End While
    End Sub
    Public WriteOnly Property BrowserIndex() As Integer
        Set(ByVal value As Integer)
            myBrowserIndex = value
        End Set
    End Property

    Public WriteOnly Property ToolTipText() As String
        Set(ByVal value As String)
            myToolTipText = value
            ToolTip1.SetToolTip(Me, myToolTipText)
        End Set
    End Property

    ''' <summary>
    ''' Opens the DOI of each selected row; with MultiSelect off, that is at most one row.
    ''' </summary>
    Protected Overrides Sub OnItemActivate(ByVal ea As System.EventArgs)
        MyBase.OnItemActivate(ea)
        For Each LVI As ListViewItem In Me.SelectedItems
            OpenInBrowser(LVI.SubItems(4).Text)
        Next
    End Sub

    ''' <summary>
    ''' Needs at least six strings: author, title, journal, year, DOI, full reference. A status is
    ''' inserted before the last one, so {"A","T","J","2001","10.1/x","R"} gives subitems A, T, J,
    ''' 2001, 10.1/x, enabled, R, and an empty DOI gives "unresolved".
    ''' </summary>
    Public Sub AddToList(ByVal StringsToAdd() As String, Optional ByVal lbTargetIndex As Integer = -1, Optional ByVal SuppressAddImages As Boolean = False)
        Dim tempItem As New ListViewItem(StringsToAdd(0))
        tempItem.SubItems.Add(StringsToAdd(1))
        tempItem.SubItems.Add(StringsToAdd(2))
        tempItem.SubItems.Add(StringsToAdd(3))
        tempItem.SubItems.Add(StringsToAdd(4))
        If StringsToAdd(4) <> "" Then
            tempItem.SubItems.Add("enabled")
        Else
            tempItem.SubItems.Add("unresolved")
        End If
        tempItem.SubItems.Add(StringsToAdd(5))

        ' Inserts only at an existing row position; -1, or any index at or past Count, appends
        ' instead.
        If lbTargetIndex >= 0 And Me.Items.Count > lbTargetIndex Then
            Me.Items.Insert(lbTargetIndex, tempItem)
        Else
            Me.Items.Add(tempItem)
        End If
    End Sub

    ''' <summary>
    ''' Tries a direct hit first, then probes leftward along the same row height, then asks each
    ''' item for a subitem at the point; returns -1 if all three fail.
    ''' </summary>
    Public Function GetItemIndexUnderMouse() As Integer
        Dim MousePoint As System.Drawing.Point = Me.PointToClient(Control.MousePosition)
        Dim ItemIndex As Integer = -1
        Dim HitItem As ListViewItem = Me.GetItemAt(MousePoint.X, MousePoint.Y)
        Dim XPos As Integer

        If HitItem IsNot Nothing Then
            ItemIndex = HitItem.Index
        Else
            XPos = MousePoint.X - 90
            ' Steps left 90 pixels at a time while still within one control width of the pointer.
            ' For example, X=500 with Width=300 probes 410, 320, 230 and 140, then stops because
            ' 140 is not above 200.
            While Me.GetItemAt(XPos, MousePoint.Y) Is Nothing And XPos > MousePoint.X - Me.Width
                XPos = XPos - 90
            End While
            If Me.GetItemAt(XPos, MousePoint.Y) IsNot Nothing Then
                ItemIndex = Me.GetItemAt(XPos, MousePoint.Y).Index
            Else
                ' No Exit For, so if several items match, the last one wins.
                For Each LVI As ListViewItem In Me.Items
                    If LVI.GetSubItemAt(MousePoint.X, MousePoint.Y) IsNot Nothing Then
                        ItemIndex = LVI.Index
                    End If
                Next
            End If
        End If
        Return ItemIndex
    End Function

    Private Sub ContextMenuStrip1_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening
        ' Fixing the target at opening keeps the chosen row stable while the user moves to a menu
        ' item.
        myTargetIndex = GetItemIndexUnderMouse()
    End Sub

    ' Handle all of the common events
    Private Sub ToolStripCopyDOI_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripCopyDOI.Click
        If myTargetIndex >= 0 Then
            Clipboard.Clear()
            Clipboard.SetText(Me.Items(myTargetIndex).SubItems(4).Text)
        End If
    End Sub
    Private Sub ToolStripURL_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripURL.Click
        If myTargetIndex >= 0 Then
            Clipboard.Clear()
            ' Builds a resolver link by prefixing the DOI text from the fifth column.
            Clipboard.SetText("http://dx.doi.org/" & Me.Items(myTargetIndex).SubItems(4).Text)
        End If
    End Sub
    Private Sub ToolStripCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripCopy.Click
        If myTargetIndex >= 0 AndAlso myTargetIndex < Me.Items.Count Then
            Clipboard.Clear()
            Clipboard.SetText(Me.Items(myTargetIndex).SubItems(6).Text)
        End If
    End Sub

    Private Sub ToolStripItemEnable_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripItemEnable.Click
        If myTargetIndex >= 0 Then
            ' Toggles only between enabled and disabled; an "unresolved" row stays as it is.
            If Me.Items(myTargetIndex).SubItems(5).Text = "enabled" Then
                Me.Items(myTargetIndex).SubItems(5).Text = "disabled"
            ElseIf Me.Items(myTargetIndex).SubItems(5).Text = "disabled" Then
                Me.Items(myTargetIndex).SubItems(5).Text = "enabled"
            End If
        End If
    End Sub

    Private Sub ToolStripItemOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripItemOpen.Click
        If myTargetIndex >= 0 AndAlso myTargetIndex < Me.Items.Count Then
            Dim DOI As String = Me.Items(myTargetIndex).SubItems(4).Text
            OpenInBrowser(DOI)
        End If
    End Sub

    Private Sub OpenInBrowser(ByVal DOI As String)
        ' An empty DOI does nothing, so rows without a DOI never launch a browser or touch the
        ' clipboard.
        If DOI <> "" Then
            Select Case myBrowserIndex
                Case 0, 1
                    If myBrowserIndex = 0 Then
                        System.Diagnostics.Process.Start("IExplore.exe", "http://dx.doi.org/" & DOI)
                    ElseIf myBrowserIndex = 1 Then
                        System.Diagnostics.Process.Start("firefox.exe", "http://dx.doi.org/" & DOI)
                    End If
                Case Else
                    Clipboard.Clear()
                    Clipboard.SetText("http://dx.doi.org/" & DOI)
            End Select
        End If

    End Sub

    Public Sub ClearItems()
        While Me.Items.Count > 0
            ' Removes the first item each time until the collection is empty.
            Me.Items(0).Remove()
        End While
    End Sub


    Private Sub ToolStripItemEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim tempString As String
        If myTargetIndex >= 0 Then
            tempString = Me.Items(myTargetIndex).SubItems(1).Text

            ' With no Tag, the title text is treated as a file path and opened if the file exists;
            ' otherwise the Tag is passed as an XmlElement to the delegate.
            If Me.Items(myTargetIndex).SubItems(1).Tag Is Nothing Then
                If My.Computer.FileSystem.FileExists(tempString) Then
                    System.Diagnostics.Process.Start(tempString)
                End If
            Else
                myobjDelegate("", CType(Items(myTargetIndex).SubItems(1).Tag, Xml.XmlElement))
            End If
        End If
    End Sub

#Region "Private functions"

    Private Class ListViewIndexComparer
        Implements System.Collections.IComparer
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            ' The sign of the index difference gives the order: negative when x comes before y.
            Return CType(x, ListViewItem).Index - CType(y, ListViewItem).Index
        End Function
    End Class

    Public WriteOnly Property UpdateToolTipText() As Boolean
        Set(ByVal value As Boolean)
            myUpdateToolTipText = value
        End Set
    End Property


    Private Sub FLV_References_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
    End Sub

    Private Sub FileHorizontalListView_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseMove

        ' Records the hovered row only while UpdateToolTipText is True, and stores it only when it
        ' differs from the last one seen.
        If myUpdateToolTipText = True Then
            Dim myHoverIndexLocal As Integer = GetItemIndexUnderMouse()

            If myHoverIndex <> myHoverIndexLocal Then
                myHoverIndex = myHoverIndexLocal
            End If
        End If
    End Sub

    Private Function GoGetValues(ByVal FileName As String, Optional ByVal FullValues As Boolean = True) As String

        Return ""
    End Function


#End Region
End Class
