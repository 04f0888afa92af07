''' <summary>
''' A list control that holds rows of files, shown either as two columns (name and path) or as nine
''' columns describing one standard: a definition file, a type chosen from a pull-down list, a
''' length file, a measurement file and two port numbers. Files arrive by drag-and-drop, paste, a
''' save-file dialog, or calls to AddToList and AddAllToList. AddToList checks each path against up
''' to three extension lists, then either inserts a new row or fills the length or measurement cells
''' of an existing row. When the context menu opens, it stores the row under the mouse in
''' myTargetIndex, and the menu handlers then edit or delete that row. A row whose path cell carries
''' a Tag is passed to the caller's delegate instead of being opened as a file. SetPullDownList must
''' be called before files are added in nine-column mode, because each new row takes its first
''' entry.
''' </summary>
Public Class FLV_VariableDetailsList

    ''' <summary>
    ''' Row index captured by GetItemIndexUnderMouse when the context menu opens; -1 means no row.
    ''' The Delete, Paste, Create, Edit and combo handlers all act on whatever index this holds, so
    ''' it can be stale if rows change while the menu is open.
    ''' </summary>
    Private myTargetIndex As Integer = -1 'set in context menu section, used in handler
    ''' <summary>
    ''' Called with (path, Nothing) after AddToList adds an existing file, and with ("", Tag) when a
    ''' tagged row is activated or edited. The Tag paths call it without checking for Nothing, so a
    ''' caller that tags rows must set it first.
    ''' </summary>
    Private myobjDelegate As MakeDelegate = Nothing 'set in caller and assigned to handler
    ''' <summary>
    ''' Set False by DragEnter when a dropped file has an unexpected extension or is a disallowed
    ''' duplicate; DragLeave, DragDrop and the start of DragEnter reset it to True.
    ''' </summary>
    Dim MouseDropOK As Boolean = True
    ''' <summary>
    ''' Extensions for definition files, the ones that create new rows; Nothing turns off the
    ''' extension checks in AddToList and DragEnter, and makes AddToList ignore missing files
    ''' without a message.
    ''' </summary>
    Private myFileExtensions() As String = Nothing
    ''' <summary>
    ''' Measurement-file extensions. When this is not Nothing, new nine-column rows get all nine
    ''' cells, and AllFilesExist requires each row's measurement file to exist.
    ''' </summary>
    Private myMeasurementFileExtensions() As String = Nothing
    ''' <summary>
    ''' Length-file extensions; a match makes AddToList fill cells 3 and 4 of an existing row
    ''' instead of adding one.
    ''' </summary>
    Private myMechanismFileExtensions() As String = Nothing
    Private myAllowDuplicates As Boolean = False
    Private myToolTipText As String = ""
    Private myUpdateToolTipText As Boolean = False
    ''' <summary>
    ''' True selects the two-column layout (name and path); most code that touches cells beyond
    ''' column 1 is skipped in that mode.
    ''' </summary>
    Private myLimitTo2Catagories As Boolean = False
    ''' <summary>
    ''' Parallel to myPullDownList: entry h says whether the standard type myPullDownList(h) needs a
    ''' length file. It is consulted only when both arrays are non-empty and the same length.
    ''' </summary>
    Private myLengthsNeeded() As Boolean
    ''' <summary>
    ''' Standard types offered in the type combo; entry 0 becomes the default type of every new
    ''' nine-column row.
    ''' </summary>
    Private myPullDownList() As String
    Private myMeasurementLocation As String = ""
    ''' <summary>
    ''' Number of entries offered in each port combo when the context menu opens.
    ''' </summary>
    Private myNumberOfPorts As Integer = 2
    Private myIsWaveRepresentation As Boolean = False
    ''' <summary>
    ''' Row the tooltip was last built for. The starting value -2 differs from every row index and
    ''' from the -1 blank-area result, so the first mouse move always builds a tooltip.
    ''' </summary>
    Private myHoverIndex As Integer = -2
    ''' <summary>
    ''' Client-coordinate mouse position stored by each GetItemIndexUnderMouse call. AddToList reads
    ''' the X value to decide whether a dropped file is a standard or a measurement; -1 means no hit
    ''' test has run yet.
    ''' </summary>
    Private myLastMouseX As Integer = -1
    Private myLastMouseY As Integer = -1

    ''' <summary>
    ''' Icon lists keyed by lowercase file extension, filled as needed by AddImages; the small one
    ''' feeds the Details view.
    ''' </summary>
    Private img_small As New ImageList
    Private img_large As New ImageList

    ''' <summary>
    ''' The constructor builds the columns once. The nine-column layout is created whenever
    ''' LimitTo2Catagories is False, even if no measurement extensions are given.
    ''' </summary>
    Public Sub New(ByVal FileExtensions() As String, Optional ByVal MeasurementFileExtensions() As String = Nothing, _
                   Optional ByVal MechanismFileExtensions() As String = Nothing, Optional LimitTo2Catagories As Boolean = False)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.ContextMenuStrip = Me.ContextMenuStrip1
        img_small.ImageSize = New Size(16, 16)
        img_large.ImageSize = New Size(32, 32)
        Me.SmallImageList = img_small
        Me.LargeImageList = img_large

        myMeasurementFileExtensions = MeasurementFileExtensions
        myMechanismFileExtensions = MechanismFileExtensions
        myFileExtensions = FileExtensions
        myLimitTo2Catagories = LimitTo2Catagories


        'Make some things easier directly in our initialization sub
        myAllowDuplicates = True
        MouseDropOK = True
        myTargetIndex = -1
        myobjDelegate = Nothing

        Dim NewFont As New Font("Microsoft Sans Serif", 9.0!)
        Font = NewFont
        Me.Tag = "MenuItem"
        Me.Dock = DockStyle.Fill
        Scrollable = True
        Me.Alignment = ListViewAlignment.SnapToGrid
        Me.AllowDrop = True
        Me.MultiSelect = False
        ' The comparer orders rows by their current index, so sorting never reorders the list.
        ListViewItemSorter = New ListViewIndexComparer
        View = View.Details

        With Me.Columns
            If myLimitTo2Catagories Then
                .Add("Name", 100, HorizontalAlignment.Left)
                .Add("Location", 100, HorizontalAlignment.Left)
            Else
                ' The nine columns match the cell indices used throughout: 0 definition name, 1
                ' definition path, 2 standard type, 3 length name, 4 length path, 5 measurement
                ' name, 6 measurement path, 7 port 1, 8 port 2. Path columns start 1 pixel wide so
                ' only the names show.
                .Add("Definition", 100, HorizontalAlignment.Left)
                .Add("Location", 1, HorizontalAlignment.Left)
                .Add("Standard type", 100, HorizontalAlignment.Left)
                .Add("Length", 100, HorizontalAlignment.Left)
                .Add("Location", 1, HorizontalAlignment.Left)
                .Add("Measurement", 100, HorizontalAlignment.Left)
                .Add("Location", 1, HorizontalAlignment.Left)
                .Add("P1", 100, HorizontalAlignment.Left)
                .Add("P2", 100, HorizontalAlignment.Left)
            End If
        End With

        ' There are no rows yet, so AddImages returns immediately here.
        AddImages()
    End Sub

    Property AllowDuplicates() As Boolean
        Set(ByVal newValue As Boolean)
            myAllowDuplicates = newValue
        End Set
        Get
            Return myAllowDuplicates
        End Get
    End Property

    Property CallbackDelegate() As MakeDelegate
        Set(ByVal newValue As MakeDelegate)
            myobjDelegate = newValue
        End Set
        Get
            Return myobjDelegate
        End Get
    End Property

    ''' <summary>
    ''' Copies each element, so later changes to the caller's array do not change the accepted
    ''' extensions.
    ''' </summary>
    WriteOnly Property SetFileExtentions() As String()
        Set(ByVal newValue As String())
            ReDim myFileExtensions(newValue.GetLength(0) - 1)
            For i As Integer = 0 To newValue.GetLength(0) - 1
                myFileExtensions(i) = newValue(i)
            Next
        End Set
    End Property

    ''' <summary>
    ''' Resets the control for reuse: it resizes the columns, relabels menu item 3, and removes rows
    ''' from last to first. AddImages then returns early because the list is empty.
    ''' </summary>
    Public Sub SetUpList()
        SetUpColumns()
        ' Menu item 3 is the entry whose text becomes "Delete".
        Me.ContextMenuStrip1.Items(3).Text = "Delete"

        For i As Integer = Me.Items.Count - 1 To 0 Step -1
            Me.Items.RemoveAt(i)
        Next

        AddImages()
    End Sub

    ''' <summary>
    ''' Fits the columns to the current control width. It writes to columns 2-8 unless two-column
    ''' mode is on, so it relies on the nine columns built by the constructor.
    ''' </summary>
    Private Sub SetUpColumns()
        Me.View = View.Details
        ' The name column is 200 pixels unless the control is narrow. For Width 300: 200 is
        ' greater than 100, so it becomes 100; 100 is under 200, so it becomes 300/2 = 150. For
        ' Width 800 it stays 200.
        Dim Name As Integer = 200
        If Name > (Me.Width - 200) Then Name = Me.Width - 200
        If Name < 200 Then Name = Me.Width / 2
        Me.Columns(0).Width = Name

        ' Ten pixels are held back. For Width 800: 800 - 200 - 10 = 590.
        Dim TotalRemaining As Integer = Me.Width - Name - 10
        Dim File As Integer = 0
        Dim Type As Integer = 200
        Dim Length As Integer = 200
        Dim LocationLength As Integer = 0
        Dim MeasurementSpace As Integer = 100
        Dim LocationMeasurement As Integer = 0
        Dim Port1 As Integer = 32
        Dim Port2 As Integer = 32

        ' Port columns show only in wave representation; otherwise they collapse to zero width.
        If Not myIsWaveRepresentation Then
            Port1 = 0
            Port2 = 0
        End If

        ' The measurement-name column takes the leftover width. For Width 800 without ports: 590 -
        ' (200 + 200) = 190. With two 32-pixel port columns: 190 - 64 = 126.
        MeasurementSpace = TotalRemaining - (File + Type + Length + LocationLength + LocationMeasurement + Port1 + Port2)

        If myLimitTo2Catagories Then
            ' In two-column mode the path column gets all the remaining width.
            Me.Columns(1).Width = TotalRemaining
        Else
            ' The three path columns (1, 4, 6) get zero width here, so only the names are visible.
            Me.Columns(1).Width = File
            Me.Columns(2).Width = Type
            Me.Columns(3).Width = Length
            Me.Columns(4).Width = LocationLength
            Me.Columns(5).Width = MeasurementSpace
            Me.Columns(6).Width = LocationMeasurement
            Me.Columns(7).Width = Port1
            Me.Columns(8).Width = Port2
        End If
    End Sub

    ''' <summary>
    ''' Returns False as soon as any checked row fails; it does not stop early, but keeps scanning
    ''' every row. ExtensionList limits the definition extensions for this call only.
    ''' </summary>
    Public Function AllFilesExist(Optional ByVal ExtensionList() As String = Nothing, Optional ByVal RequireCount As Boolean = False) As Boolean
        Dim ItemFileName As String
        Dim ItemMeasurementFileName As String
        Dim ItemMechanismFileName As String

        If Me.Items.Count = 0 Then
            ' An empty list passes unless RequireCount asks for at least one row.
            Return Not RequireCount
        End If

        Dim AllFilesFound As Boolean = True

        For i As Integer = 0 To Me.Items.Count - 1
            ItemFileName = Me.Items(i).SubItems(1).Text

            ' Tagged rows stand for XML content rather than files and are skipped completely.
            If Me.Items(i).SubItems(1).Tag Is Nothing Then
                If My.Computer.FileSystem.FileExists(ItemFileName) Then
                    If Not (ExtensionList Is Nothing) Then
                        Dim ExtensionFound As Boolean = False
                        For Each t As String In ExtensionList
                            ' The extension is lowercased and "_binary" or "_archive" is removed
                            ' before comparing, so "a.xyz_archive" matches ".xyz". List entries
                            ' are compared exactly as given, so an upper-case entry never matches.
                            If (t = System.IO.Path.GetExtension(ItemFileName).ToLower.Replace("_binary", "").Replace("_archive", "")) Then ExtensionFound = True
                        Next
                        If Not ExtensionFound Then AllFilesFound = False
                    End If
                Else
                    AllFilesFound = False
                End If

                If Not myLimitTo2Catagories Then
                    If Not myMeasurementFileExtensions Is Nothing Then
                        ' Once measurement extensions are configured, every untagged nine-column
                        ' row must have an existing measurement file, even if cell 6 is still
                        ' empty.
                        ItemMeasurementFileName = Me.Items(i).SubItems(6).Text
                        If Not My.Computer.FileSystem.FileExists(ItemMeasurementFileName) Then
                            AllFilesFound = False
                        End If
                    End If

                    ' The row's type is looked up in myPullDownList. A type that is not found
                    ' keeps RequireMechanismLength True, and the last match wins. Example: types
                    ' {"A","B"} with lengths {True,False} and a row of type "B" means no length
                    ' file is needed.
                    If Not myMechanismFileExtensions Is Nothing And Not myLengthsNeeded Is Nothing Then
                        ItemMechanismFileName = Me.Items(i).SubItems(4).Text
                        If Not myLengthsNeeded Is Nothing And Not myPullDownList Is Nothing Then
                            If myLengthsNeeded.Count > 0 And myPullDownList.Count > 0 Then
                                If myLengthsNeeded.Count = myPullDownList.Count Then
                                    Dim RequireMechanismLength As Boolean = True
                                    For h As Integer = 0 To myLengthsNeeded.Count - 1
                                        If Me.Items(i).SubItems(2).Text = myPullDownList(h) Then
                                            RequireMechanismLength = myLengthsNeeded(h)
                                        End If
                                    Next
                                    If RequireMechanismLength Then
                                        If Not My.Computer.FileSystem.FileExists(ItemMechanismFileName) Then AllFilesFound = False
                                    End If
                                End If
                            End If
                        End If
                        ' Inside this length-check block, a row with no standard type fails
                        ' regardless of its files.
                        If (Me.Items(i).SubItems(2).Text = "") Then 'no definition standard type specified
                            AllFilesFound = False
                        End If
                    End If
                End If
            End If
        Next

        Return AllFilesFound
    End Function

    ''' <summary>
    ''' Also the fallback tooltip, used when the mouse is over blank space or over a row with
    ''' neither a name nor a type.
    ''' </summary>
    WriteOnly Property ToolTipText() As String
        Set(ByVal newValue As String)
            myToolTipText = newValue
            ToolTip1.SetToolTip(Me, myToolTipText)
        End Set
    End Property

    WriteOnly Property MeasurementLocation() As String
        Set(ByVal newValue As String)
            myMeasurementLocation = newValue
        End Set
    End Property

    ''' <summary>
    ''' Stored as given, not copied. It must match myPullDownList in length for the length checks in
    ''' AllFilesExist and the tooltip to apply.
    ''' </summary>
    WriteOnly Property SetLengthsNeeded() As Boolean()
        Set(ByVal newValue As Boolean())
            myLengthsNeeded = newValue
        End Set
    End Property

    ''' <summary>
    ''' Stores the list and refills the combo at menu item 0, which ChangeStdType reads when a type
    ''' is picked.
    ''' </summary>
    WriteOnly Property SetPullDownList() As String()
        Set(ByVal newValue As String())
            myPullDownList = newValue
            Dim h As ToolStripComboBox = ContextMenuStrip1.Items(0)
            With h
                .Items.Clear()
                For Each s As String In newValue
                    .Items.Add(s)
                Next
            End With
        End Set
    End Property

    WriteOnly Property NumberOfPorts() As Integer
        Set(ByVal newvalue As Integer)
            myNumberOfPorts = newvalue
        End Set
    End Property

    ''' <summary>
    ''' Reflows the columns immediately, because the port column widths depend on this flag.
    ''' </summary>
    WriteOnly Property IsWaveRepresentation() As Boolean
        Set(ByVal newvalue As Boolean)
            myIsWaveRepresentation = newvalue
            SetUpColumns()
        End Set
    End Property

    ''' <summary>
    ''' Each selected row is either opened or passed to the delegate, after the base event has been
    ''' raised.
    ''' </summary>
    Protected Overrides Sub OnItemActivate(ByVal ea As EventArgs)

        ' Invoke delegate if logged to an event contained in another class
        MyBase.OnItemActivate(ea)

        Dim objlsvFileToBeStarted As ListViewItem
        For Each objlsvFileToBeStarted In SelectedItems
            Dim strFileToBeStarted As String = objlsvFileToBeStarted.SubItems(1).Text
            If objlsvFileToBeStarted.SubItems(1).Tag Is Nothing Then
                If My.Computer.FileSystem.FileExists(strFileToBeStarted) Then
                    ' One control, identified by its Name, opens the file in a text editor; the
                    ' others use Process.Start with the path alone.
                    If Me.Name = "MonteCarloPerturbedSParams" Then
                        Process.Start("notepad.exe", strFileToBeStarted)
                    Else
                        Process.Start(strFileToBeStarted)
                    End If
                End If
            Else
                ' For a tagged row the delegate receives an empty path and the tag itself.
                myobjDelegate("", objlsvFileToBeStarted.SubItems(1).Tag)
            End If
        Next objlsvFileToBeStarted

    End Sub


    ''' <summary>
    ''' Routes one path to a new row, to the measurement cells, or to the length cells of row
    ''' lbTargetIndex. SuppressAddImages lets batch callers refresh the icons once at the end.
    ''' </summary>
    Public Sub AddToList(ByVal FileToAdd As String, Optional ByVal lbTargetIndex As Integer = -1, Optional ByVal SuppressAddImages As Boolean = False)

        ' A missing, nonempty path is rejected with a message only when definition extensions are
        ' set; with no extension list it is silently ignored. An empty path goes to the Else
        ' branch, but nothing is added there.
        If Not My.Computer.FileSystem.FileExists(FileToAdd) And FileToAdd <> "" Then
            If Not myFileExtensions Is Nothing Then
                MsgBox("File does not exist!", MsgBoxStyle.Exclamation, "PELSALIO Uncertainty Calculator")
                Exit Sub
            End If
        Else

            'Ignore trying to add a file name with an invalid extension, the user might just be trying to 
            'find where to drag a file onto the panel. We are interested in part that was attempted to be
            'dragged since it has the behavior of the whole (e.g., can't have a standard with a length and no defintion)
            ' specified the whole. Need to check that a file was included. 

            Dim ExtensionOK As Boolean = True 'default in in case we are never checking extensions
            Dim MeasurementExtensionOK As Boolean = True
            Dim MechanismExtensionOK As Boolean = True

            'Check extensions if supplied
            If Not myFileExtensions Is Nothing And FileToAdd <> "" Then
                ' Definition extensions are checked only when a list exists and the path is
                ' nonempty; otherwise ExtensionOK stays True.
                ExtensionOK = False 'default is false if we are have extensions to check
                For i As Integer = 0 To myFileExtensions.Count - 1
                    If myFileExtensions(i).ToLower = System.IO.Path.GetExtension(FileToAdd).ToLower.Replace("_binary", "").Replace("_archive", "") Then ExtensionOK = True 'if we find a match then it is OK
                Next i
            End If

            If Not myMeasurementFileExtensions Is Nothing Then
                MeasurementExtensionOK = False 'default is false since we are checking extensions
                For i As Integer = 0 To myMeasurementFileExtensions.Count - 1
                    If myMeasurementFileExtensions(i).ToLower = System.IO.Path.GetExtension(FileToAdd).ToLower.Replace("_binary", "").Replace("_archive", "") Then MeasurementExtensionOK = True 'if we find a match then it is OK
                Next i
                ' When a file matches both the definition and the measurement extensions, the drop
                ' position picks its role.
                If MeasurementExtensionOK And ExtensionOK Then 'valid measurement file and standard so ask
                    If lbTargetIndex >= 0 And Me.Items.Count > lbTargetIndex Then 'actual item being asked about
                        ' Uses the X stored by the last hit test. For Width 900: X from 1 to 300
                        ' treats the file as a standard (new row), X of 600 or more treats it as a
                        ' measurement for the target row, and anything else asks the user; Cancel
                        ' abandons the add.
                        If myLastMouseX > 0 And myLastMouseX <= Me.Width / 3 Then 'dropped in first third (more likely going to add standard)
                            MeasurementExtensionOK = False
                        ElseIf myLastMouseX >= 2 * Me.Width / 3 Then
                            ExtensionOK = False
                        Else
                            Dim UserResponse As MsgBoxResult = MsgBox("Is this a standard definition? (Answer no if this is a measurement.)", MsgBoxStyle.YesNoCancel, "Drop standard definition or measurement into menu.")
                            If UserResponse = MsgBoxResult.Cancel Then Exit Sub
                            If UserResponse = MsgBoxResult.Yes Then
                                MeasurementExtensionOK = False
                            Else
                                ExtensionOK = False
                            End If

                        End If
                    Else 'new file being asked about
                        ' Without a valid target row, the file can only become a new definition
                        ' row.
                        MeasurementExtensionOK = False 'This is an added file which can't be a measurement
                    End If
                End If
            End If

            ' Checked independently of the two tests above, so a file can match several lists; the
            ' branch at 377 then gives definitions priority, then measurements, then length files.
            If Not myMechanismFileExtensions Is Nothing Then
                MechanismExtensionOK = False 'default is false if we have something to check
                For i As Integer = 0 To myMechanismFileExtensions.Count - 1
                    If myMechanismFileExtensions(i).ToLower = System.IO.Path.GetExtension(FileToAdd).ToLower.Replace("_binary", "").Replace("_archive", "") Then MechanismExtensionOK = True 'if we find a match then it is OK
                Next i
            End If


            If ExtensionOK Or MeasurementExtensionOK Or MechanismExtensionOK Then
                'no extensions specified
                'extensions specified and this is a valid extension
                'a filename was dropped into an area which is not accepting it - so stop moving forward
                'With the above logic the last follow on case is a filename that is being treated as a measurement

                'Check for duplicate in list first before adding item
                'Note: For 2 catagory files we latter check whether a file was actually specified since we can add a "blank" line.
                'Adding a blank line is needed to show the user where to add their files. This file is actually a file being added (next test)
                'and thus the below test is applied. For standards that test is not applied since we are adding items that are missing some 
                'components. Simular to items in our 2 catagory people may want to drag something else into a particular location
                'and this is done in the 4 catagory case. For example, a user may replace the defintion location by dropping a new definition
                'in that location. That is, the catgeory they want to specify and if a file is already there it is deleted or replaced. 
                ' Thus, this check on duplicate files in menu should only be applied to wholely specified menu selections.


                If Me.Items.Count > 0 And FileToAdd <> "" And Not myAllowDuplicates And Not MeasurementExtensionOK And Not MechanismExtensionOK Then
                    ' Checked only when the file will be treated as a definition (no measurement
                    ' or length match) and duplicates are off; the comparison with cell 1 ignores
                    ' case.
                    Dim DuplicateFound As Boolean = False
                    For i As Integer = 0 To Me.Items.Count - 1
                        If ((Me.Items(i).SubItems(1).Text.ToLower = FileToAdd.ToLower)) Then DuplicateFound = True
                    Next
                    If DuplicateFound Then
                        Exit Sub 'don't add a duplicate file
                    End If
                End If

                ' An empty path stops here: no row, no icon refresh, no delegate call.
                If FileToAdd <> "" Then
                    If ExtensionOK Then
                        Dim objlsvFile As New ListViewItem(System.IO.Path.GetFileNameWithoutExtension(FileToAdd))
                        objlsvFile.SubItems.Add(FileToAdd)
                        ' Nine-column rows get defaults: type myPullDownList(0), empty length and
                        ' measurement cells, and ports "1" and "2".
                        If Not myMeasurementFileExtensions Is Nothing Then
                            If Not myLimitTo2Catagories Then
                                objlsvFile.SubItems.Add(myPullDownList(0))
                                objlsvFile.SubItems.Add("")
                                objlsvFile.SubItems.Add("")
                                objlsvFile.SubItems.Add("")
                                objlsvFile.SubItems.Add("")
                                objlsvFile.SubItems.Add("1")
                                objlsvFile.SubItems.Add("2")
                            End If
                        End If

                        ' Inserting at a valid index pushes the current row down; -1 or an index
                        ' past the end appends.
                        If lbTargetIndex >= 0 And Me.Items.Count > lbTargetIndex Then
                            Me.Items.Insert(lbTargetIndex, objlsvFile)
                        Else
                            Me.Items.Add(objlsvFile)
                        End If


                    ElseIf MeasurementExtensionOK Then
                        ' A measurement fills cells 5 and 6 of the target row and clears their
                        ' tags. With no valid target nothing changes, but the icons and the
                        ' delegate still run below.
                        If lbTargetIndex >= 0 And Me.Items.Count > lbTargetIndex Then
                            If Not myLimitTo2Catagories Then
                                Me.Items(lbTargetIndex).SubItems(5).Text = System.IO.Path.GetFileNameWithoutExtension(FileToAdd)
                                Me.Items(lbTargetIndex).SubItems(5).Tag = Nothing
                                Me.Items(lbTargetIndex).SubItems(6).Text = FileToAdd
                                Me.Items(lbTargetIndex).SubItems(6).Tag = Nothing
                            End If
                        End If
                    Else
                        ' A length file replaces cells 3 and 4 of the target row and clears their
                        ' tags.
                        If lbTargetIndex >= 0 And Me.Items.Count > lbTargetIndex Then
                            If Not myLimitTo2Catagories Then
                                Me.Items(lbTargetIndex).SubItems(3).Text = System.IO.Path.GetFileNameWithoutExtension(FileToAdd)
                                Me.Items(lbTargetIndex).SubItems(3).Tag = Nothing
                            End If
                            If Not myLimitTo2Catagories Then
                                Me.Items(lbTargetIndex).SubItems(4).Text = FileToAdd
                                Me.Items(lbTargetIndex).SubItems(4).Tag = Nothing
                            End If
                        End If
                    End If
                    If Not SuppressAddImages Then AddImages()
                    Dim tmp As System.Xml.XmlElement = Nothing
                    ' The delegate is notified only for files that exist; the element argument is
                    ' always Nothing here.
                    If FileToAdd <> "" And Not myobjDelegate Is Nothing AndAlso My.Computer.FileSystem.FileExists(FileToAdd) Then myobjDelegate(FileToAdd, tmp)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Bulk add with no existence, extension or duplicate checks, no icon refresh and no delegate
    ''' call. Rows get the same nine-cell defaults as in AddToList, so myPullDownList must already
    ''' be set in that mode.
    ''' </summary>
    Public Sub AddAllToList(ByVal FilesToAdd() As String)
        For i As Integer = 0 To FilesToAdd.Length - 1
            Dim objlsvFile As New ListViewItem(System.IO.Path.GetFileNameWithoutExtension(FilesToAdd(i)))
            objlsvFile.SubItems.Add(FilesToAdd(i))
            If Not myMeasurementFileExtensions Is Nothing Then
                If Not myLimitTo2Catagories Then
                    objlsvFile.SubItems.Add(myPullDownList(0))
                    objlsvFile.SubItems.Add("")
                    objlsvFile.SubItems.Add("")
                    objlsvFile.SubItems.Add("")
                    objlsvFile.SubItems.Add("")
                    objlsvFile.SubItems.Add("1")
                    objlsvFile.SubItems.Add("2")
                End If
            End If
            Me.Items.Add(objlsvFile)
        Next
    End Sub

    ''' <summary>
    ''' Assigns every row an icon keyed by its path's extension, with redrawing suspended between
    ''' BeginUpdate and EndUpdate.
    ''' </summary>
    Public Sub AddImages()

        If Me.Items.Count = 0 Then Exit Sub

        Me.BeginUpdate()
        For i As Integer = 0 To Me.Items.Count - 1
            Dim s As String = Me.Items(i).SubItems(1).Text
            If s <> "" Then
                Dim ext As String = IO.Path.GetExtension(s).ToLower()
                ' One icon per extension: the first file seen with a new extension supplies the
                ' small and large icons for all later files with that extension.
                If Not img_small.Images.Keys.Contains(ext) Then
                    img_small.Images.Add(ext, GetFileIconModule.GetShellIconAsImage(s, False))
                    img_large.Images.Add(ext, GetFileIconModule.GetShellIconAsImage(s, True))
                End If
                ' Rows with an empty path are skipped and keep their previous image key.
                Me.Items(i).ImageKey = ext
            End If
        Next
        Me.EndUpdate()
    End Sub


    ''' <summary>
    ''' Starts a file drag of the selected rows with the left button only. An untagged row whose
    ''' file is missing cancels the whole drag.
    ''' </summary>
    Private Sub myListView_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles Me.ItemDrag
        Dim AllFilesPresent As Boolean
        Dim FilesAre() As String
        Dim strSubItem As String
        Dim ItemCount As Integer

        If e.Button = Windows.Forms.MouseButtons.Left Then
            If Me.SelectedItems.Count > 0 Then
                ReDim FilesAre(Me.SelectedItems.Count - 1)
                AllFilesPresent = True
                ItemCount = -1

                Dim lvItem As ListViewItem
                For Each lvItem In Me.SelectedItems
                    strSubItem = lvItem.SubItems(1).Text
                    If lvItem.SubItems(1).Tag Is Nothing Then
                        If Not My.Computer.FileSystem.FileExists(strSubItem) Then AllFilesPresent = False
                    Else
                        ' A tagged row contributes the path string returned by
                        ' CallSubordinates.MakeFileFromXMLFragement for its tag.
                        strSubItem = CallSubordinates.MakeFileFromXMLFragement(lvItem.SubItems(1).Tag, "")
                    End If
                    ItemCount += 1
                    FilesAre(ItemCount) = strSubItem
                Next
                If AllFilesPresent Then
                    Dim data As New DataObject(DataFormats.FileDrop, FilesAre)
                    DoDragDrop(data, DragDropEffects.Copy)
                End If
            End If
        End If
    End Sub

    Private Sub myListView_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter
        'This is a file being drop on control over an item in the ListView
        ' The test below only does the pop up test for files dragged from FROM the TC File browser
        ' PLUS files dragged from outside the ListView.
        ' If it was dragged from noncap file browser then may need to check for collision after
        '(but order of operations may make this an issue - it may already be stopped by the filebrowser)
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            ' Only file drops are vetted; any one failing file rejects the whole drop.
            MouseDropOK = True

            ' With no definition extension list, any file list is accepted with Copy.
            If Not myFileExtensions Is Nothing Then
                Dim files() As String = CType(e.Data.GetData(DataFormats.FileDrop), String())
                If files.Count > 0 Then
                    For n As Integer = 0 To files.Count - 1

                        ' A file passes if its normalised extension is in any of the three lists.
                        Dim FileExtensionFound As Boolean = False
                        For i As Integer = 0 To myFileExtensions.Count - 1
                            If myFileExtensions(i).ToLower = System.IO.Path.GetExtension(files(n)).ToLower.Replace("_binary", "").Replace("_archive", "") Then FileExtensionFound = True 'if we find a match then it is OK
                        Next

                        If Not (myMeasurementFileExtensions Is Nothing) Then
                            For Each ts As String In myMeasurementFileExtensions
                                If (ts.ToLower = System.IO.Path.GetExtension(files(n)).ToLower.Replace("_binary", "").Replace("_archive", "")) Then FileExtensionFound = True
                            Next
                        End If

                        If Not (myMechanismFileExtensions Is Nothing) Then
                            For Each ts As String In myMechanismFileExtensions
                                If (ts.ToLower = System.IO.Path.GetExtension(files(n)).ToLower.Replace("_binary", "").Replace("_archive", "")) Then FileExtensionFound = True
                            Next
                        End If

                        If Not FileExtensionFound Then 'File not what we expected. Check to see if we are doing specific
                            ' Returning here skips the Copy assignment at the end, so the drop is
                            ' not offered Copy.
                            MouseDropOK = False 'Wrong file type so can't drop it here (if the MouseDropOK then return in 4 catagory case.
                            Exit Sub
                        End If

                        Dim DuplicateFound As Boolean = False
                        ' Duplicates are compared with cell 1, ignoring case, and only when
                        ' duplicates are off.
                        If Not myAllowDuplicates Then
                            For Each litem As ListViewItem In Me.Items
                                If litem.SubItems(1).Text.ToLower = files(n).ToLower Then DuplicateFound = True
                            Next
                        End If
                        If DuplicateFound Then
                            MouseDropOK = False
                            Exit Sub 'don't add a duplicate file
                        End If


                    Next
                End If
            End If

        Else
            ' Non-file data, such as a row moved within the list, gets whatever effects the source
            ' allows.
            e.Effect = e.AllowedEffect
            Exit Sub
        End If

        MouseDropOK = True
        e.Effect = DragDropEffects.Copy
    End Sub

    Private Sub myListView_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragOver
        'Find an index if one is nearby and set the insertion bar at the right spot
        Dim mousepos As Point = Me.PointToClient(New Point(e.X, e.Y))
        ' Keeps the insertion mark at the nearest row; DragDrop reads the drop index from it.
        Dim tempindex As Integer = Me.InsertionMark.NearestIndex(mousepos)
        Me.InsertionMark.Index = tempindex
    End Sub

    Private Sub myListView_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DragLeave
        ' Clears the mark so that a later drop does not reuse a stale index.
        Me.InsertionMark.Index = -1
        MouseDropOK = True
    End Sub

    ''' <summary>
    ''' Files go through AddToList; anything else is treated as a row being moved to the insertion
    ''' mark.
    ''' </summary>
    Private Sub myListView_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
        MouseDropOK = True

        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            'This is a file being dropped on control over an item in the ListView
            Dim targetIndex As Integer = Me.InsertionMark.Index
            Me.InsertionMark.Index = -1
            ' When the mouse is not over a row, the drop goes after the marked row: no mark (-1)
            ' gives 0, and mark 3 gives 4. This call also stores the mouse X that AddToList uses
            ' to split standard and measurement drops.
            If Me.GetItemIndexUnderMouse() < 0 Then targetIndex += 1
            Dim files() As String = CType(e.Data.GetData(DataFormats.FileDrop), String())

            ' Only the first dropped file's extension decides whether the drop fills cells of an
            ' existing row.
            If Not myMeasurementFileExtensions Is Nothing Then
                Dim MeasurementsInList As Boolean = False
                For Each ts As String In myMeasurementFileExtensions
                    If (ts.ToLower = System.IO.Path.GetExtension(files(0)).ToLower.Replace("_binary", "").Replace("_archive", "")) Then MeasurementsInList = True
                Next
                If Not (myMechanismFileExtensions Is Nothing) Then
                    For Each ts As String In myMechanismFileExtensions
                        If (ts.ToLower = System.IO.Path.GetExtension(files(0)).ToLower.Replace("_binary", "").Replace("_archive", "")) Then MeasurementsInList = True
                    Next
                End If

                If MeasurementsInList Then
                    If targetIndex >= 0 Then
                        AddToList(files(0), targetIndex, False) 'existing tsmfile - just fill it in
                        Exit Sub
                    Else
                        targetIndex = Me.GetItemIndexUnderMouse()
                        ' Without a drop index, only a single file dropped onto a row is placed;
                        ' otherwise the drop is ignored.
                        If targetIndex >= 0 And files.Length = 1 Then
                            AddToList(files(0), targetIndex, False)
                        End If
                        Exit Sub
                    End If
                End If

            End If
            ' This section follows if caluation file(s) are dropped

            If Me.Items.Count > 0 And targetIndex >= 0 Then 'This is a behavior of the QIST's - this behavior should have been turned off at the form level - because for
                'multiple files you really want do them in all cases
                For x As Integer = 0 To files.Length - 1
                    ' Every file is inserted at the same index, so later files land above earlier
                    ' ones: A then B at index 2 leaves B at 2 and A at 3. If the index is past the
                    ' end, each file is appended.
                    AddToList(files(x), targetIndex, True)
                Next
            Else
                For x As Integer = 0 To files.Length - 1
                    AddToList(files(x), -1, True) 'lbTargetIndex sent as -1 here 
                Next
            End If
            ' One icon refresh for the whole batch.
            AddImages()
        Else
            'Else if the data is only an item that is in the listview moving it to a new location
            Dim targetIndex As Integer = Me.InsertionMark.Index
            ' The clone is inserted before the original is removed, so the target index is still
            ' valid at insertion time.
            If targetIndex <> -1 Then
                Dim objlsvItem As ListViewItem = CType(e.Data.GetData(GetType(ListViewItem)), ListViewItem)
                If objlsvItem Is Nothing Then Exit Sub
                Me.Items.Insert(targetIndex, CType(objlsvItem.Clone(), ListViewItem))

                Me.Items.Remove(objlsvItem)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the row under the mouse, or -1, and stores the mouse position for AddToList.
    ''' </summary>
    Function GetItemIndexUnderMouse() As Integer
        Dim myMouseLocation As Point = Me.PointToClient(Control.MousePosition)
        myLastMouseX = myMouseLocation.X
        myLastMouseY = myMouseLocation.Y
        Dim ReturnIndex As Integer = -1
        Dim hi As ListViewItem = Me.GetItemAt(myMouseLocation.X, myMouseLocation.Y)
        If Not hi Is Nothing Then
            ReturnIndex = hi.Index
        Else
            Dim ColumnMoves As Integer
            ' Scans left in 90-pixel steps until a row is hit or the scan passes one control width
            ' left of the mouse. Example: X = 500 on a 400-wide control tests 410, 320, 230, 140
            ' and 50, then stops.
            ColumnMoves = myMouseLocation.X - 90
            While (Me.GetItemAt(ColumnMoves, myMouseLocation.Y) Is Nothing And ColumnMoves > myMouseLocation.X - Me.Width)
                ColumnMoves = ColumnMoves - 90
            End While
            If Not Me.GetItemAt(ColumnMoves, myMouseLocation.Y) Is Nothing Then
                Return Me.GetItemAt(ColumnMoves, myMouseLocation.Y).Index
            End If

            ' As a last resort, each row's sub-items are hit-tested; the last row that matches
            ' wins.
            For Each oLVI As ListViewItem In Me.Items
                Dim lviSub As ListViewItem.ListViewSubItem = oLVI.GetSubItemAt(myMouseLocation.X, myMouseLocation.Y)
                If Not lviSub Is Nothing Then ReturnIndex = oLVI.Index
            Next
        End If
        Return ReturnIndex
    End Function

    ''' <summary>
    ''' Captures the target row first, then sets which menu entries are visible.
    ''' </summary>
    Private Sub ContextMenuStrip1_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening
        myTargetIndex = GetItemIndexUnderMouse()

        ' Resets the item texts and hides the combos every time, so nothing carries over from the
        ' previous opening.
        Me.ContextMenuStrip1.Items(0).Visible = False
        Me.ContextMenuStrip1.Items(0).Text = "Select Std Type"
        Me.ContextMenuStrip1.Items(1).Text = "Port 1 Connection"
        Me.ContextMenuStrip1.Items(1).Visible = False
        Me.ContextMenuStrip1.Items(2).Text = "Port 2 Connection"
        Me.ContextMenuStrip1.Items(2).Visible = False

        'hide the measure stuff at a minimum - show later it if needed
        Me.ContextMenuStrip1.Items(4).Visible = False
        Me.ContextMenuStrip1.Items(7).Visible = False

        ' Two-column mode shows only item 7, plus item 4 when the row's file exists.
        If myLimitTo2Catagories Then
            Me.ContextMenuStrip1.Items(7).Visible = True
            Me.ContextMenuStrip1.Items(0).Visible = False
            Me.ContextMenuStrip1.Items(1).Visible = False
            Me.ContextMenuStrip1.Items(2).Visible = False
            If myTargetIndex >= 0 Then Me.ContextMenuStrip1.Items(4).Visible = My.Computer.FileSystem.FileExists(Me.Items(myTargetIndex).SubItems(1).Text)

        Else
            ' In nine-column mode nothing extra shows unless a row is under the mouse.
            If myTargetIndex >= 0 Then
                Me.ContextMenuStrip1.Items(7).Visible = True
                Me.ContextMenuStrip1.Items(0).Visible = True
                If myIsWaveRepresentation Then
                    Me.ContextMenuStrip1.Items(1).Visible = True
                    Me.ContextMenuStrip1.Items(2).Visible = True
                    With Me.ContextMenuStrip1.Items(1)
                        CType(Me.ContextMenuStrip1.Items(1), ToolStripComboBox).Items.Clear()
                        CType(Me.ContextMenuStrip1.Items(2), ToolStripComboBox).Items.Clear()
                        ' Each port combo is rebuilt from myNumberOfPorts. With 2 ports, port 1
                        ' offers {"1","2"} and port 2 offers {"0","2"}, because its first entry is
                        ' replaced by "0".
                        For h As Integer = 0 To myNumberOfPorts - 1
                            CType(Me.ContextMenuStrip1.Items(1), ToolStripComboBox).Items.Add((h + 1).ToString)
                            CType(Me.ContextMenuStrip1.Items(2), ToolStripComboBox).Items.Add((h + 1).ToString)
                        Next
                        CType(Me.ContextMenuStrip1.Items(2), ToolStripComboBox).Items(0) = "0"
                    End With
                Else
                    Me.ContextMenuStrip1.Items(1).Visible = False
                    Me.ContextMenuStrip1.Items(2).Visible = False
                End If
                ' Item 4 appears only when the row's path cell names an existing file.
                Me.ContextMenuStrip1.Items(4).Visible = My.Computer.FileSystem.FileExists(Me.Items(myTargetIndex).SubItems(1).Text)
            End If
        End If
    End Sub


    Private Sub ToolStripItemDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripItemDelete.Click
        ' Bounds are checked because rows may have changed since the menu opened.
        If myTargetIndex >= 0 And Me.Items.Count > myTargetIndex Then Me.Items(myTargetIndex).Remove()
    End Sub

    ''' <summary>
    ''' Removes the first row repeatedly. The For bound is evaluated once, as Count, and the loop
    ''' runs Count + 1 times, which is enough to remove every row.
    ''' </summary>
    Public Sub ClearItems()
        For i As Integer = 0 To Me.Items.Count
            If Me.Items.Count > 0 Then Me.Items(0).Remove()
        Next
    End Sub

    Private Sub ToolStripItemPaste_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripItemPaste.Click
        ' Each clipboard file goes to AddToList at the target row, so several files end up in
        ' reverse order, as with a drop. Clipboard text is treated as a single path.
        If My.Computer.Clipboard.ContainsFileDropList Then
            Dim FileList As New System.Collections.Specialized.StringCollection
            Dim e2 As System.Collections.Specialized.StringEnumerator = My.Computer.Clipboard.GetFileDropList.GetEnumerator
            While e2.MoveNext
                Dim s2 As String = e2.Current
                AddToList(s2, myTargetIndex, False)
            End While
        ElseIf My.Computer.Clipboard.ContainsText Then
            Dim s As String = My.Computer.Clipboard.GetText
            AddToList(s, myTargetIndex, False)
        End If
    End Sub

    Private Sub ChangeStdType_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangeStdType.TextChanged
        ' Runs on every text change of the type combo; text containing the prompt is ignored, and
        ' rows with two or fewer cells are not touched.
        If myTargetIndex >= 0 And ChangeStdType.SelectedIndex >= 0 Then
            If Me.Items(myTargetIndex).SubItems.Count > 2 Then
                If InStr(ChangeStdType.Text, "Select Std Type") = 0 Then
                    Me.Items(myTargetIndex).SubItems(2).Text = ChangeStdType.Text
                End If
            End If
        End If
    End Sub
    Private Sub Port1Connection_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Port1Connection.SelectedIndexChanged
        If myTargetIndex >= 0 And Port1Connection.SelectedIndex >= 0 Then
            If Me.Items(myTargetIndex).SubItems.Count > 2 Then
                ' The stored port number is the selected index + 1, which matches the combo entry
                ' text.
                Me.Items(myTargetIndex).SubItems(7).Text = (Port1Connection.SelectedIndex + 1).ToString
            End If
        End If
    End Sub
    Private Sub Port2Connection_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Port2Connection.SelectedIndexChanged
        If myTargetIndex >= 0 And Port2Connection.SelectedIndex >= 0 Then
            If Me.Items(myTargetIndex).SubItems.Count > 2 Then
                ' Index 0 is the "0" entry; other indices store index + 1. For example, index 1
                ' stores "2".
                If Port2Connection.SelectedIndex > 0 Then
                    Me.Items(myTargetIndex).SubItems(8).Text = (Port2Connection.SelectedIndex + 1).ToString
                Else
                    Me.Items(myTargetIndex).SubItems(8).Text = "0"
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Lets the user pick an existing file or name a new one with the dialog; only three extensions
    ''' can be created.
    ''' </summary>
    Private Sub ToolStripItemCreate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripItemCreate.Click
        'Use save file dialog in case user wants to supply a specific file name
        SaveFileDialog1.Title = "Create file name for a new parameter, model, or cascade, or select existing file."
        SaveFileDialog1.OverwritePrompt = False
        SaveFileDialog1.CreatePrompt = False
        SaveFileDialog1.AddExtension = True
        SaveFileDialog1.ValidateNames = True

        SaveFileDialog1.Filter = "Create New Parameter|*.parameter|Create New Model|*.model|Create New Cascade|*.cascade|Select Existing File|*.*"
        SaveFileDialog1.FilterIndex = 1
        'This drive around tagged pieces is a mess, but may only be short term.
        If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
        ' With OverwritePrompt off, choosing an existing file simply adds it.
        If My.Computer.FileSystem.FileExists(SaveFileDialog1.FileName) Then
            AddToList(SaveFileDialog1.FileName, myTargetIndex, False)
            Exit Sub
        End If

        Dim FileE As String = System.IO.Path.GetExtension(SaveFileDialog1.FileName).ToLower
        ' A new file with one of the three extensions is first created by
        ' MenuModule.CreateBlankParameterMenu, then added, then opened with Process.Start. Any
        ' other nonexistent name does nothing.
        If FileE = ".parameter" Or FileE = ".model" Or FileE = ".cascade" Then
            MenuModule.CreateBlankParameterMenu(SaveFileDialog1.FileName)
            AddToList(SaveFileDialog1.FileName, myTargetIndex, False)
            Process.Start(SaveFileDialog1.FileName)
        End If
    End Sub

    Private Sub ToolStripItemEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripItemEdit.Click
        ' Opens the row's file, or passes a tagged row's tag to the delegate, in the same way as
        ' item activation.
        If myTargetIndex >= 0 Then
            Dim ItemFileName As String = Me.Items(myTargetIndex).SubItems(1).Text
            If Me.Items(myTargetIndex).SubItems(1).Tag Is Nothing Then
                If My.Computer.FileSystem.FileExists(ItemFileName) Then
                    Process.Start(ItemFileName)
                End If
            Else
                myobjDelegate("", Me.Items(myTargetIndex).SubItems(1).Tag)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sorting by the current index keeps rows in their present order: indices 5 and 2 give 3,
    ''' which places index 2 first.
    ''' </summary>
    Private Class ListViewIndexComparer
        Implements System.Collections.IComparer

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Return CType(x, ListViewItem).Index - CType(y, ListViewItem).Index
        End Function

    End Class

    ''' <summary>
    ''' Turns on the per-row tooltips built by the MouseMove handler.
    ''' </summary>
    Public WriteOnly Property UpdateToolTipText() As Boolean
        Set(ByVal newValue As Boolean)
            myUpdateToolTipText = newValue
        End Set
    End Property

    ''' <summary>
    ''' Runs on every mouse move. The tooltip text is rebuilt only when the row under the mouse
    ''' changes.
    ''' </summary>
    Private Sub FileHorizontalListView_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseMove
        If Not myUpdateToolTipText Then Exit Sub
        Dim ItemIndex As Integer = GetItemIndexUnderMouse()
        If myHoverIndex = ItemIndex Then Exit Sub
        myHoverIndex = ItemIndex

        If ItemIndex < 0 Then ' the mouse just moved in the blank area
            ToolTip1.SetToolTip(Me, myToolTipText)
            Exit Sub
        End If

        ' Reads cells 0, 1, 2, 4 and 6, so the hovered row must have the nine-cell layout.
        Dim MechanismFullPath As String = Me.Items(ItemIndex).SubItems(4).Text
        Dim DefinitionType As String = Me.Items(ItemIndex).SubItems(2).Text
        Dim AdditonalText As String = Me.Items(ItemIndex).SubItems(0).Text

        Dim LocationStrings As String = ""
        LocationStrings += vbCrLf + "Model location: " + Me.Items(ItemIndex).SubItems(1).Text
        LocationStrings += vbCrLf + "Length location: " + Me.Items(ItemIndex).SubItems(4).Text
        LocationStrings += vbCrLf + "Measurement location: " + Me.Items(ItemIndex).SubItems(6).Text

        ' Same lookup as in AllFilesExist: the default is True, and the row's type selects the
        ' entry in myLengthsNeeded.
        Dim LengthNeeded As Boolean = True
        If Not myMechanismFileExtensions Is Nothing And Not myLengthsNeeded Is Nothing Then
            If Not myLengthsNeeded Is Nothing And Not myPullDownList Is Nothing Then
                If myLengthsNeeded.Count > 0 And myPullDownList.Count > 0 Then
                    If myLengthsNeeded.Count = myPullDownList.Count Then
                        For h As Integer = 0 To myLengthsNeeded.Count - 1
                            If Me.Items(ItemIndex).SubItems(2).Text = myPullDownList(h) Then
                                LengthNeeded = myLengthsNeeded(h)
                            End If
                        Next
                    End If
                End If
            End If
        End If

        ' Four cases: an existing ".parameter" length file shows its values, any other existing
        ' length file shows the type, a missing but required length shows a warning, and otherwise
        ' only the type shows.
        If My.Computer.FileSystem.FileExists(MechanismFullPath) Then
            Dim FileE As String = System.IO.Path.GetExtension(MechanismFullPath).ToLower
            If FileE = ".parameter" Then
                Dim OutputString As String
                ' Example: name "A", type "T" and values "v" give "A (T: v)", followed by the
                ' three location lines.
                OutputString = GoGetValues(MechanismFullPath)
                If DefinitionType <> "" Then OutputString = DefinitionType + ": " + OutputString
                If AdditonalText <> "" Then OutputString = AdditonalText + " (" + OutputString + ")"
                OutputString += LocationStrings
                ToolTip1.SetToolTip(Me, OutputString)
            Else
                Dim OutputString As String = ""
                If DefinitionType <> "" Then OutputString = DefinitionType
                If AdditonalText <> "" Then OutputString = AdditonalText + " (" + OutputString + ")"
                ' Falls back to the control's base tooltip when the row has neither a name nor a
                ' type.
                If OutputString = "" Then OutputString = myToolTipText
                OutputString += LocationStrings
                ToolTip1.SetToolTip(Me, OutputString)
            End If
        ElseIf LengthNeeded Then
            ' length is not zero, but user has not specified a mechanism yet.
            Dim OutputString As String = "Need to define length for this standard!"
            If DefinitionType <> "" Then OutputString = DefinitionType + ": " + OutputString
            If AdditonalText <> "" Then OutputString = AdditonalText + " (" + OutputString + ")"
            OutputString += LocationStrings
            ToolTip1.SetToolTip(Me, OutputString)
        Else 'length is zero so just show the pulldown selection - the length is zero
            Dim OutputString As String = ""
            If DefinitionType <> "" Then OutputString = DefinitionType
            If AdditonalText <> "" Then OutputString = AdditonalText + " (" + OutputString + ")"
            If OutputString = "" Then OutputString = myToolTipText
            OutputString += LocationStrings
            ToolTip1.SetToolTip(Me, OutputString)
        End If

    End Sub

    ''' <summary>
    ''' Reads a length file as XML and returns the values text; FullValues chooses between
    ''' BaseValues and BaseValue.
    ''' </summary>
    Private Function GoGetValues(ByVal FileName As String, Optional ByVal FullValues As Boolean = True) As String
        Dim doc As New System.Xml.XmlDocument
        Dim LoadTime As Stopwatch = Stopwatch.StartNew()

' The load is retried for up to 5 seconds, and an empty string is returned if it never
' succeeds. Between attempts, 100 Application.DoEvents calls let the window process messages. A file that is not XML gives no values.
Tryagain:
        Try
            doc.Load(FileName)
        Catch ex As System.Xml.XmlException
            Return ""
        Catch ex As System.Exception 'probably an IO failure where the log file is, so try again
            If LoadTime.ElapsedMilliseconds >= 5000 Then Return ""
            Dim s As Double = 1.1
            For i = 1 To 100
                s = Math.Sqrt(s) 'just wasting time in hope that the hardware will clear up (hack from long ago)
                Application.DoEvents()
            Next
            GoTo Tryagain
        End Try

        ' MechanismValue(Nothing) is called on the loaded document before either property is read.
        Dim mov2 As New MechanismSuppport(doc)
        mov2.MechanismValue(Nothing)
        If FullValues Then Return mov2.BaseValues Else Return mov2.BaseValue
    End Function

End Class
