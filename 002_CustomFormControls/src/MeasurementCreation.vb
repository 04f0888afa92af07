''' <summary>
''' Collects the file names, conditions and documentation text of one corrected measurement, then
''' writes them out as an XML description. Documentation is escaped by its setter; file names,
''' condition names, fill values and mechanism names are escaped as they are written.
''' </summary>
Public Class MeasurementCreation
    ''' <summary>
    ''' Path of the unperturbed measurement. Only StuffMainFile sets it, and StartNewMenu resets it
    ''' to "". The saves write it into the single MeasSParams entry, so if it was never set they
    ''' write an empty SubItem rather than leaving the element out.
    ''' </summary>
    Private myMainFileName As String = ""
    ''' <summary>
    ''' Path passed to the most recent save call. Every save method sets it before writing anything,
    ''' and Run and MeasurementFileName read it.
    ''' </summary>
    Private myFileName As String = ""
    ''' <summary>
    ''' The CV file names, mechanism names and degrees of freedom form three parallel lists.
    ''' StuffCVFile is the only method that adds to them, one entry to each per call, so position i
    ''' in all three describes the same perturbed file.
    ''' </summary>
    Private myCVFileNames As New List(Of String)
    Private myMechanismNames As New List(Of String)
    ''' <summary>
    ''' Degrees of freedom are stored as text already converted by CStr. The save methods write this
    ''' text as it is, with no escaping or further formatting.
    ''' </summary>
    Private myMechanismdofs As New List(Of String)
    ''' <summary>
    ''' Tracks the length of the three CV lists. The save loops read positions 0 through this count
    ''' minus one, so the counter and the lists must change together, which happens only in
    ''' StuffCVFile and StartNewMenu.
    ''' </summary>
    Private myCVCount As Integer = 0
    ''' <summary>
    ''' Monte Carlo file paths, appended by StuffMCFile. They pair with myMCCount the same way the
    ''' CV lists pair with myCVCount.
    ''' </summary>
    Private myMCFileNames As New List(Of String)
    ''' <summary>
    ''' Sets the Count attribute of the Monte Carlo element and, in three of the four save methods,
    ''' the loop bound over myMCFileNames. Zero or less writes a self-closing element with no items.
    ''' </summary>
    Private myMCCount As Integer = 0
    ''' <summary>
    ''' Holds the text after the Documentation setter has converted it, not the caller's original
    ''' string. While it is empty, every save method leaves the documentation element out entirely.
    ''' </summary>
    Private MeasurementDocumentation As String = ""
    ''' <summary>
    ''' Nothing means no conditions were supplied, and the saves then write no
    ''' MeasurementConditionsList at all. An empty array instead produces a self-closing list with
    ''' Count="0".
    ''' </summary>
    Private myNameList As String() = Nothing
    ''' <summary>
    ''' Paired by index with myNameList: entry i is written as the second SubItem of condition i.
    ''' </summary>
    Private myFillList As String() = Nothing
    ''' <summary>
    ''' These three stay Nothing until StartNewMenu runs. VB's &amp; operator treats Nothing as an
    ''' empty string, so a save before then writes empty Text attributes instead of throwing.
    ''' </summary>
    Private myProgramType As String
    Private myVersion As String
    Private myCreatedByFileName As String
    ''' <summary>
    ''' Starts as "" and is reset to the optional StartNewMenu argument, which itself defaults to
    ''' "". It feeds both CreatedFrom elements.
    ''' </summary>
    Private myCreatedFromFileName As String = ""

    ''' <summary>
    ''' Keeps references to the caller's arrays rather than copies, so element changes the caller
    ''' makes afterwards show up in the next save. Each call replaces both arrays. FillList needs at
    ''' least as many entries as NameList, because the saves read it at every name position; extra
    ''' fill entries are never written.
    ''' </summary>
    Public Sub AddMeasurementConditions(ByVal NameList() As String, ByVal FillList() As String)
        myNameList = NameList
        myFillList = FillList
    End Sub

    ''' <summary>
    ''' Returns the path given to the latest save call. It is "" if no save has happened since
    ''' construction or since the last StartNewMenu.
    ''' </summary>
    Public ReadOnly Property MeasurementFileName() As String
        Get
            Return myFileName
        End Get
    End Property

    ''' <summary>
    ''' Process.Start opens the saved file with the program the shell associates with its extension.
    ''' Before any save the path is "", so nothing is started.
    ''' </summary>
    Public Sub Run()
        If myFileName <> "" Then System.Diagnostics.Process.Start(myFileName)
    End Sub

    ''' <summary>
    ''' Empty body: calling it releases nothing and changes no state.
    ''' </summary>
    Public Sub close()
        'don't worry about this one.
    End Sub

    ''' <summary>
    ''' Empty body: no window appears and no field changes.
    ''' </summary>
    Public Sub Show()
        'another one to ignore
    End Sub
    ''' <summary>
    ''' Empty body: the optional argument is accepted and discarded.
    ''' </summary>
    Public Sub SaveIQHere(Optional ByVal t1 As String = "")
        'ignore this one too
    End Sub
    ''' <summary>
    ''' Resets every list, counter, array and text field before storing the four creation details,
    ''' so nothing from the previous measurement is carried over. Call it before the Stuff and Add
    ''' methods for a new measurement, because calling it afterwards discards what they added.
    ''' </summary>
    Public Sub StartNewMenu(ByVal ProgramType As String, ByVal Version As String, ByVal CreatedByFileName As String, Optional ByVal CreatedFromFileName As String = "")
        'there were some? tests somewhere that cause a problem if this one isn't here.
        myCVCount = 0
        ' Both counters return to zero in the same call that clears their lists below, which keeps
        ' each counter equal to its list's length.
        myMCCount = 0
        myCVFileNames.Clear()
        myMechanismNames.Clear()
        myMechanismdofs.Clear()
        myMCFileNames.Clear()
        ' Setting the arrays to Nothing rather than to empty arrays makes the next save skip the
        ' conditions element until AddMeasurementConditions is called again.
        myNameList = Nothing
        myFillList = Nothing
        myMainFileName = ""
        myFileName = ""
        ' Cleared through the backing field, not the property. An empty string needs no
        ' conversion, and it makes the next save leave documentation out.
        MeasurementDocumentation = ""
        ' These replace the creation details of any earlier measurement. They are later written
        ' into the MenuStripTextBoxes block of every save.
        myProgramType = ProgramType
        myVersion = Version
        myCreatedByFileName = CreatedByFileName
        myCreatedFromFileName = CreatedFromFileName
    End Sub

    ''' <summary>
    ''' Builds the whole XML document in one string with repeated &amp;= and then writes it in a
    ''' single WriteAllText call. The False argument overwrites any existing file. Each &amp;=
    ''' copies the growing string, so the work grows roughly with the square of the number of items.
    ''' The elements, attributes and their order match the other three save methods.
    ''' </summary>
    Public Sub SaveMenuHere_old(ByVal FileName As String)
        ' Recorded before writing, so MeasurementFileName and Run report this path even if the
        ' write below throws.
        myFileName = FileName
        '
        Dim mytext As String = "<?xml version=""1.0""?>" & vbCrLf
        ' SecurityElement.Escape replaces &, <, >, " and ' with entities, so a path containing a
        ' quote cannot end the attribute early. CreationTime comes from DateTime.Now.ToString,
        ' whose format follows the current culture.
        mytext &= "<CorrectedMeasurement FileName=""" & System.Security.SecurityElement.Escape(FileName) & """" &
            " CreationTime=""" & System.DateTime.Now.ToString &
            """ AssemblyVersion=""" &
            My.Application.Info.Version.ToString &
            """ UserName=""" & System.Environment.UserName &
            """>" & vbCrLf
        '
        mytext &= "  <MenuStripTextBoxes>" & vbCrLf
        ' The user name is read from Environment.UserName at save time, not from anything
        ' StartNewMenu stored. It is the same value as the UserName attribute above.
        mytext &= "    <CreatedByUserName Enabled = ""True"" Text=""" & System.Environment.UserName & """ />" & vbCrLf
        mytext &= "    <CreatedByProgram Enabled = ""True"" Text=""" & myProgramType & """ />" & vbCrLf
        mytext &= "    <CreatedByVersion Enabled = ""True"" Text=""" & myVersion & """ />" & vbCrLf
        ' DateTime.Now is read again here, so this date can differ slightly from the CreationTime
        ' attribute written a few lines earlier.
        mytext &= "    <CreatedByDate Enabled = ""True"" Text=""" & System.DateTime.Now.ToString & """ />" & vbCrLf
        ' The First and Updated elements both take myCreatedByFileName, so they always hold
        ' identical text. The two CreatedFrom elements below pair up the same way on
        ' myCreatedFromFileName.
        mytext &= "    <CreatedByFirstFileName Enabled = ""True"" Text=""" & System.Security.SecurityElement.Escape(myCreatedByFileName) & """ />" & vbCrLf
        mytext &= "    <CreatedByUpdatedFileName Enabled = ""True"" Text=""" & System.Security.SecurityElement.Escape(myCreatedByFileName) & """ />" & vbCrLf
        mytext &= "    <CreatedFromFirstFileName Enabled = ""True"" Text=""" & System.Security.SecurityElement.Escape(myCreatedFromFileName) & """ />" & vbCrLf
        mytext &= "    <CreatedFromUpdatedFileName Enabled = ""True"" Text=""" & System.Security.SecurityElement.Escape(myCreatedFromFileName) & """ />" & vbCrLf
        ' This element and the AssemblyVersion attribute both come from
        ' My.Application.Info.Version, the running assembly's version. CreatedByVersion above
        ' carries the caller-supplied myVersion instead.
        mytext &= "    <MyVersion Enabled = ""True"" Text=""" & My.Application.Info.Version.ToString & """ />" & vbCrLf
        mytext &= "  </MenuStripTextBoxes>" & vbCrLf
        ' The first control, MeasurementName, takes the saved file's name without folder or
        ' extension, so saving to a path ending in run1.xml writes ControlText="run1".
        mytext &= "  <Controls>" & vbCrLf
        '
        'Measurement Name
        mytext &= "    <MeasurementName ControlType = ""System.Windows.Forms.TextBox"" ControlText=""" + System.Security.SecurityElement.Escape(System.IO.Path.GetFileNameWithoutExtension(FileName)) & """ FullName=""Me_SplitContainer2__MeasurementName"" Enabled=""True"" Visible=""True"" />" & vbCrLf
        '
        'Measurement Documentation
        If MeasurementDocumentation <> "" Then
            ' The documentation goes in exactly as stored, with no Escape call. The setter has
            ' already turned & into &amp;, and escaping again here would turn each &amp; into
            ' &amp;amp;.
            mytext &= "    <MeasurementDocumentation ControlType=""System.Windows.Forms.TextBox"" ControlText=""" & MeasurementDocumentation & """ FullName=""Me_SplitContainer2__GroupBox5_MeasurementDocumentation"" />" & vbCrLf
        End If
        '
        'Measurement Conditions
        If Not IsNothing(myNameList) Then
            ' Nothing was excluded just above. Here a non-empty array gets a full item list, and
            ' an empty one gets a self-closing element.
            If myNameList.Count > 0 Then
                mytext &= "<MeasurementConditionsList ControlType=""CustomFormControls.FLV_FixedDetailsList"" FullName=""Me_SplitContainer2__GroupBox4_Panel4_MeasurementConditionsList""  Count=""" & myNameList.Count.ToString & """" & ">" & vbCrLf
                ' The loop runs from 1 to Count and reads index i - 1, so Index attributes run
                ' from 0 to Count - 1. Example: NameList {"Temp"} and FillList {"25"} give one
                ' Item with Index="0" and Text="Temp", whose SubItem 0 is "Temp" and SubItem 1 is
                ' "25".
                For i As Integer = 1 To myNameList.Count
                    ' The condition name is written twice, as the item Text and again as SubItem
                    ' 0, which fills the two columns declared by Count="2".
                    mytext &= "      <Item Index=""" & (i - 1).ToString & """ Text=""" & System.Security.SecurityElement.Escape(myNameList(i - 1)) & """ Count=""2"">" & vbCrLf
                    mytext &= "        <SubItem Index=""0"" Text=""" & System.Security.SecurityElement.Escape(myNameList(i - 1)) & """ />" & vbCrLf
                    mytext &= "        <SubItem Index=""1"" Text=""" & System.Security.SecurityElement.Escape(myFillList(i - 1)) & """ />" & vbCrLf
                    mytext &= "      </Item>" & vbCrLf
                Next
                mytext &= "    </MeasurementConditionsList>" & vbCrLf
                '
            Else
                ' On this branch the array has no elements, so the attribute always reads
                ' Count="0".
                mytext &= "<MeasurementConditionsList ControlType=""CustomFormControls.FLV_FixedDetailsList"" FullName=""Me_SplitContainer2__GroupBox4_Panel4_MeasurementConditionsList""  Count=""" & myNameList.Count.ToString & """" & " />" & vbCrLf
            End If
        End If
        '
        'myMCCount=1--perturbation has been set, but no MC runs were actually done
        'myMCCount=3-->we did a perturbation set and 2 MC runs...
        'myMCCount=-3-->we did 3 measurements (perturbation set and 2 MC runs) did the corrections, and then saved the corrected
        'measurements to files. The data to be saved to the file are here.... 
        '
        'Monte Carlo Perturbed S-parameters
        'myMCCount will be bigger than 0 if it has been done... If if hasn't, skip this part...
        If myMCCount > 0 Then
            ' Count comes from myMCCount, not from the list, so the attribute and the items agree
            ' only while StuffMCFile is the sole place that grows either.
            mytext &= "    <MonteCarloPerturbedSParams ControlType=""CustomFormControls.FLV_VariableDetailsList"" FullName=""Me_SplitContainer2__GroupBox3_Panel2_MonteCarloPerturbedSParams"" Count=""" & myMCCount.ToString & """" & ">" & vbCrLf
            For i As Integer = 1 To myMCCount
                ' Text and SubItem 0 hold the bare file name without folder or extension; SubItem
                ' 1 holds the full path. Example: after StuffMCFile("D:\m\mc1.s2p") the item reads
                ' Text="mc1", and SubItem 1 reads Text="D:\m\mc1.s2p".
                mytext &= "      <Item Index=""" & (i - 1).ToString & """ Text=""" & System.Security.SecurityElement.Escape(System.IO.Path.GetFileNameWithoutExtension(myMCFileNames(i - 1))) & """ Count=""2"">" & vbCrLf
                mytext &= "        <SubItem Index=""0"" Text=""" & System.Security.SecurityElement.Escape(System.IO.Path.GetFileNameWithoutExtension(myMCFileNames(i - 1))) & """ />" & vbCrLf
                mytext &= "        <SubItem Index=""1"" Text=""" & System.Security.SecurityElement.Escape(myMCFileNames(i - 1)) & """ />" & vbCrLf
                mytext &= "      </Item>" & vbCrLf
            Next
            mytext &= "    </MonteCarloPerturbedSParams>" & vbCrLf
        Else
            ' Reached when the count is zero or negative. The count is written as it stands, so
            ' the empty element still carries its Count value.
            mytext &= "    <MonteCarloPerturbedSParams ControlType=""CustomFormControls.FLV_VariableDetailsList"" FullName=""Me_SplitContainer2__GroupBox3_Panel2_MonteCarloPerturbedSParams"" Count=""" & myMCCount.ToString & """" & " />" & vbCrLf
        End If
        '
        'Measured sparams... switch to know IF we did Perturbation or not.....
        'just write it out--we always have these...
        mytext &= "    <MeasSParams ControlType=""CustomFormControls.FLV_FixedDetailsList""  FullName=""Me_SplitContainer2__GroupBox2_Panel3_MeasSParams""  Count=""1"">" & vbCrLf
        ' One fixed "Unperturbed" item is always written, whether or not StuffMainFile was called.
        mytext &= "      <Item Index=""0"" Text=""Unperturbed"" Count=""2"">" & vbCrLf
        mytext &= "        <SubItem Index=""0"" Text=""Unperturbed"" />" & vbCrLf
        mytext &= "        <SubItem Index=""1"" Text=""" & System.Security.SecurityElement.Escape(myMainFileName) & """ />" & vbCrLf
        mytext &= "      </Item>" & vbCrLf
        mytext &= "    </MeasSParams>" & vbCrLf
        'Perturbed S-parameters
        If myCVCount > 0 Then
            ' Each CV item has four SubItems: the bare name, the full path, the mechanism name and
            ' the degrees of freedom, all read from position i - 1 of the parallel lists.
            mytext &= "    <PerturbedSParams ControlType=""CustomFormControls.FLV_VariableDetailsListMeas"" FullName=""Me_SplitContainer2__GroupBox1_Panel1_PerturbedSParams"" Count=""" & myCVCount.ToString & """" & " > " & vbCrLf
            For i = 1 To myCVCount
                mytext &= "      <Item Index=""" & (i - 1).ToString & """ Text=""" & System.Security.SecurityElement.Escape(System.IO.Path.GetFileNameWithoutExtension(myCVFileNames(i - 1))) & """ Count=""4"">" & vbCrLf
                mytext &= "        <SubItem Index=""0"" Text=""" & System.Security.SecurityElement.Escape(System.IO.Path.GetFileNameWithoutExtension(myCVFileNames(i - 1))) & """ />" & vbCrLf
                mytext &= "        <SubItem Index=""1"" Text=""" & System.Security.SecurityElement.Escape(myCVFileNames(i - 1)) & """ />" & vbCrLf
                ' Mechanism names pass through Escape, so a mechanism named A&B is written as
                ' A&amp;B.
                mytext &= "        <SubItem Index=""2"" Text=""" & System.Security.SecurityElement.Escape(myMechanismNames(i - 1)) & """ /> " & vbCrLf
                ' The dof text is written exactly as CStr produced it in StuffCVFile, so its
                ' decimal separator follows the culture that was active then: 0.5 may appear as
                ' "0.5" or "0,5".
                mytext &= "        <SubItem Index=""3"" Text=""" & myMechanismdofs(i - 1) & """ /> " & vbCrLf
                mytext &= "      </Item>" & vbCrLf
            Next
            mytext &= "    </PerturbedSParams>" & vbCrLf
        Else
            ' Written when no CV file has been added since StartNewMenu; the Count attribute then
            ' shows myCVCount, which is 0 in that case.
            mytext &= "    <PerturbedSParams ControlType=""CustomFormControls.FLV_VariableDetailsListMeas"" FullName=""Me_SplitContainer2__GroupBox1_Panel1_PerturbedSParams"" Count=""" & myCVCount.ToString & """" & " /> " & vbCrLf
        End If
        mytext &= "  </Controls>" & vbCrLf
        mytext &= "</CorrectedMeasurement>" & vbCrLf
        '
        My.Computer.FileSystem.WriteAllText(FileName, mytext, False)
    End Sub
    ''' <summary>
    ''' Produces the same document as SaveMenuHere_old, but appends each fragment to a
    ''' StringBuilder, which grows in place without copying the whole text each time. It then
    ''' converts the builder to one string for a single overwriting WriteAllText call.
    ''' </summary>
    Public Sub SaveMenuHere_stringBuilder(ByVal FileName As String)
        ' Recorded before any text is built, as in the other save methods.
        myFileName = FileName
        '
        Dim mytext As New System.Text.StringBuilder
        '
        mytext.Append("<?xml version=""1.0""?>" & vbCrLf)
        mytext.Append("<CorrectedMeasurement FileName=""" & System.Security.SecurityElement.Escape(FileName) & """" &
            " CreationTime=""" & System.DateTime.Now.ToString &
            """ AssemblyVersion=""" &
            My.Application.Info.Version.ToString &
            """ UserName=""" & System.Environment.UserName &
            """>" & vbCrLf)
        '
        mytext.Append("  <MenuStripTextBoxes>" & vbCrLf)
        mytext.Append("    <CreatedByUserName Enabled = ""True"" Text=""" & System.Environment.UserName & """ />" & vbCrLf)
        mytext.Append("    <CreatedByProgram Enabled = ""True"" Text=""" & myProgramType & """ />" & vbCrLf)
        mytext.Append("    <CreatedByVersion Enabled = ""True"" Text=""" & myVersion & """ />" & vbCrLf)
        ' CreatedByDate again reads the clock separately from CreationTime, so the two timestamps
        ' need not match exactly.
        mytext.Append("    <CreatedByDate Enabled = ""True"" Text=""" & System.DateTime.Now.ToString & """ />" & vbCrLf)
        mytext.Append("    <CreatedByFirstFileName Enabled = ""True"" Text=""" & System.Security.SecurityElement.Escape(myCreatedByFileName) & """ />" & vbCrLf)
        mytext.Append("    <CreatedByUpdatedFileName Enabled = ""True"" Text=""" & System.Security.SecurityElement.Escape(myCreatedByFileName) & """ />" & vbCrLf)
        mytext.Append("    <CreatedFromFirstFileName Enabled = ""True"" Text=""" & System.Security.SecurityElement.Escape(myCreatedFromFileName) & """ />" & vbCrLf)
        mytext.Append("    <CreatedFromUpdatedFileName Enabled = ""True"" Text=""" & System.Security.SecurityElement.Escape(myCreatedFromFileName) & """ />" & vbCrLf)
        mytext.Append("    <MyVersion Enabled = ""True"" Text=""" & My.Application.Info.Version.ToString & """ />" & vbCrLf)
        mytext.Append("  </MenuStripTextBoxes>" & vbCrLf)
        mytext.Append("  <Controls>" & vbCrLf)
        '
        'Measurement Name
        mytext.Append("    <MeasurementName ControlType = ""System.Windows.Forms.TextBox"" ControlText=""" + System.Security.SecurityElement.Escape(System.IO.Path.GetFileNameWithoutExtension(FileName)) & """ FullName=""Me_SplitContainer2__MeasurementName"" Enabled=""True"" Visible=""True"" />" & vbCrLf)
        '
        'Measurement Documentation
        If MeasurementDocumentation <> "" Then
            ' The stored documentation text is appended unchanged, relying on the conversion the
            ' Documentation setter already applied.
            mytext.Append("    <MeasurementDocumentation ControlType=""System.Windows.Forms.TextBox"" ControlText=""" & MeasurementDocumentation & """ FullName=""Me_SplitContainer2__GroupBox5_MeasurementDocumentation"" />" & vbCrLf)
        End If
        '
        'Measurement Conditions
        If Not IsNothing(myNameList) Then
            If myNameList.Count > 0 Then
                mytext.Append("<MeasurementConditionsList ControlType=""CustomFormControls.FLV_FixedDetailsList"" FullName=""Me_SplitContainer2__GroupBox4_Panel4_MeasurementConditionsList""  Count=""" & myNameList.Count.ToString & """" & ">" & vbCrLf)
                For i As Integer = 1 To myNameList.Count
                    mytext.Append("      <Item Index=""" & (i - 1).ToString & """ Text=""" & System.Security.SecurityElement.Escape(myNameList(i - 1)) & """ Count=""2"">" & vbCrLf)
                    mytext.Append("        <SubItem Index=""0"" Text=""" & System.Security.SecurityElement.Escape(myNameList(i - 1)) & """ />" & vbCrLf)
                    ' myFillList is read at every name position. If it is shorter than myNameList
                    ' this throws IndexOutOfRangeException while the builder is still in memory,
                    ' so the file on disk is left untouched.
                    mytext.Append("        <SubItem Index=""1"" Text=""" & System.Security.SecurityElement.Escape(myFillList(i - 1)) & """ />" & vbCrLf)
                    mytext.Append("      </Item>" & vbCrLf)
                Next
                mytext.Append("    </MeasurementConditionsList>" & vbCrLf)
                '
            Else
                ' Self-closing form for an empty but non-Nothing array, always with Count="0".
                mytext.Append("<MeasurementConditionsList ControlType=""CustomFormControls.FLV_FixedDetailsList"" FullName=""Me_SplitContainer2__GroupBox4_Panel4_MeasurementConditionsList""  Count=""" & myNameList.Count.ToString & """" & " />" & vbCrLf)
            End If
        End If
        '
        'myMCCount=1--perturbation has been set, but no MC runs were actually done
        'myMCCount=3-->we did a perturbation set and 2 MC runs...
        'myMCCount=-3-->we did 3 measurements (perturbation set and 2 MC runs) did the corrections, and then saved the corrected
        'measurements to files. The data to be saved to the file are here.... 
        '
        'Monte Carlo Perturbed S-parameters
        'myMCCount will be bigger than 0 if it has been done... If if hasn't, skip this part...
        If myMCCount > 0 Then
            ' The opening tag takes its Count from myMCCount before any item is appended.
            mytext.Append("    <MonteCarloPerturbedSParams ControlType=""CustomFormControls.FLV_VariableDetailsList"" FullName=""Me_SplitContainer2__GroupBox3_Panel2_MonteCarloPerturbedSParams"" Count=""" & myMCCount.ToString & """" & ">" & vbCrLf)
            ' The loop bound is myMCCount, so each index from 0 to myMCCount - 1 must exist in
            ' myMCFileNames.
            For i As Integer = 1 To myMCCount
                mytext.Append("      <Item Index=""" & (i - 1).ToString & """ Text=""" & System.Security.SecurityElement.Escape(System.IO.Path.GetFileNameWithoutExtension(myMCFileNames(i - 1))) & """ Count=""2"">" & vbCrLf)
                mytext.Append("        <SubItem Index=""0"" Text=""" & System.Security.SecurityElement.Escape(System.IO.Path.GetFileNameWithoutExtension(myMCFileNames(i - 1))) & """ />" & vbCrLf)
                mytext.Append("        <SubItem Index=""1"" Text=""" & System.Security.SecurityElement.Escape(myMCFileNames(i - 1)) & """ />" & vbCrLf)
                mytext.Append("      </Item>" & vbCrLf)
            Next
            mytext.Append("    </MonteCarloPerturbedSParams>" & vbCrLf)
        Else
            mytext.Append("    <MonteCarloPerturbedSParams ControlType=""CustomFormControls.FLV_VariableDetailsList"" FullName=""Me_SplitContainer2__GroupBox3_Panel2_MonteCarloPerturbedSParams"" Count=""" & myMCCount.ToString & """" & " />" & vbCrLf)
        End If
        '
        'Measured sparams... switch to know IF we did Perturbation or not.....
        'just write it out--we always have these...
        mytext.Append("    <MeasSParams ControlType=""CustomFormControls.FLV_FixedDetailsList""  FullName=""Me_SplitContainer2__GroupBox2_Panel3_MeasSParams""  Count=""1"">" & vbCrLf)
        mytext.Append("      <Item Index=""0"" Text=""Unperturbed"" Count=""2"">" & vbCrLf)
        mytext.Append("        <SubItem Index=""0"" Text=""Unperturbed"" />" & vbCrLf)
        ' Escape leaves an empty myMainFileName as an empty attribute value, so the Unperturbed
        ' entry keeps its shape even without a main file.
        mytext.Append("        <SubItem Index=""1"" Text=""" & System.Security.SecurityElement.Escape(myMainFileName) & """ />" & vbCrLf)
        mytext.Append("      </Item>" & vbCrLf)
        mytext.Append("    </MeasSParams>" & vbCrLf)
        'Perturbed S-parameters
        If myCVCount > 0 Then
            mytext.Append("    <PerturbedSParams ControlType=""CustomFormControls.FLV_VariableDetailsListMeas"" FullName=""Me_SplitContainer2__GroupBox1_Panel1_PerturbedSParams"" Count=""" & myCVCount.ToString & """" & " > " & vbCrLf)
            ' CV entries are read by position from all three parallel lists at once, so
            ' StuffCVFile must have filled them in step.
            For i = 1 To myCVCount
                mytext.Append("      <Item Index=""" & (i - 1).ToString & """ Text=""" & System.Security.SecurityElement.Escape(System.IO.Path.GetFileNameWithoutExtension(myCVFileNames(i - 1))) & """ Count=""4"">" & vbCrLf)
                mytext.Append("        <SubItem Index=""0"" Text=""" & System.Security.SecurityElement.Escape(System.IO.Path.GetFileNameWithoutExtension(myCVFileNames(i - 1))) & """ />" & vbCrLf)
                mytext.Append("        <SubItem Index=""1"" Text=""" & System.Security.SecurityElement.Escape(myCVFileNames(i - 1)) & """ />" & vbCrLf)
                ' Escaped like the file names, unlike the dof text on the next line.
                mytext.Append("        <SubItem Index=""2"" Text=""" & System.Security.SecurityElement.Escape(myMechanismNames(i - 1)) & """ /> " & vbCrLf)
                mytext.Append("        <SubItem Index=""3"" Text=""" & myMechanismdofs(i - 1) & """ /> " & vbCrLf)
                mytext.Append("      </Item>" & vbCrLf)
            Next
            mytext.Append("    </PerturbedSParams>" & vbCrLf)
        Else
            mytext.Append("    <PerturbedSParams ControlType=""CustomFormControls.FLV_VariableDetailsListMeas"" FullName=""Me_SplitContainer2__GroupBox1_Panel1_PerturbedSParams"" Count=""" & myCVCount.ToString & """" & " /> " & vbCrLf)
        End If
        ' Closing tags follow the same order as in the other save methods, so readers of the file
        ' see no difference between them.
        mytext.Append("  </Controls>" & vbCrLf)
        mytext.Append("</CorrectedMeasurement>" & vbCrLf)
        '
        My.Computer.FileSystem.WriteAllText(FileName, mytext.ToString, False)
    End Sub
    ''' <summary>
    ''' Streams each line straight to the file through a StreamWriter opened in overwrite mode with
    ''' UTF-8 encoding and a 10 MB buffer, so a typical document stays in memory until Close flushes
    ''' it. WriteLine appends the writer's NewLine after each fragment, which takes the place of the
    ''' explicit vbCrLf used by the other variants.
    ''' </summary>
    Public Sub SaveMenuHere(ByVal FileName As String)
        ' Recorded before the file is opened, so a failure to open still leaves
        ' MeasurementFileName pointing at this path.
        myFileName = FileName
        '
        Dim mywriter As New System.IO.StreamWriter(FileName, False, System.Text.Encoding.UTF8, 10485760) '10 MB write buffer
        '
        mywriter.WriteLine("<?xml version=""1.0""?>")
        ' The root element's attributes match the other save methods: the escaped path, the
        ' culture-formatted creation time, the assembly version and the current user name.
        mywriter.WriteLine("<CorrectedMeasurement FileName=""" & System.Security.SecurityElement.Escape(FileName) & """" &
            " CreationTime=""" & System.DateTime.Now.ToString &
            """ AssemblyVersion=""" &
            My.Application.Info.Version.ToString &
            """ UserName=""" & System.Environment.UserName &
            """>")
        '
        mywriter.WriteLine("  <MenuStripTextBoxes>")
        mywriter.WriteLine("    <CreatedByUserName Enabled = ""True"" Text=""" & System.Environment.UserName & """ />")
        mywriter.WriteLine("    <CreatedByProgram Enabled = ""True"" Text=""" & myProgramType & """ />")
        mywriter.WriteLine("    <CreatedByVersion Enabled = ""True"" Text=""" & myVersion & """ />")
        ' Another separate read of DateTime.Now, independent of the CreationTime attribute.
        mywriter.WriteLine("    <CreatedByDate Enabled = ""True"" Text=""" & System.DateTime.Now.ToString & """ />")
        mywriter.WriteLine("    <CreatedByFirstFileName Enabled = ""True"" Text=""" & System.Security.SecurityElement.Escape(myCreatedByFileName) & """ />")
        mywriter.WriteLine("    <CreatedByUpdatedFileName Enabled = ""True"" Text=""" & System.Security.SecurityElement.Escape(myCreatedByFileName) & """ />")
        mywriter.WriteLine("    <CreatedFromFirstFileName Enabled = ""True"" Text=""" & System.Security.SecurityElement.Escape(myCreatedFromFileName) & """ />")
        mywriter.WriteLine("    <CreatedFromUpdatedFileName Enabled = ""True"" Text=""" & System.Security.SecurityElement.Escape(myCreatedFromFileName) & """ />")
        mywriter.WriteLine("    <MyVersion Enabled = ""True"" Text=""" & My.Application.Info.Version.ToString & """ />")
        mywriter.WriteLine("  </MenuStripTextBoxes>")
        mywriter.WriteLine("  <Controls>")
        '
        'Measurement Name
        mywriter.WriteLine("    <MeasurementName ControlType = ""System.Windows.Forms.TextBox"" ControlText=""" + System.Security.SecurityElement.Escape(System.IO.Path.GetFileNameWithoutExtension(FileName)) & """ FullName=""Me_SplitContainer2__MeasurementName"" Enabled=""True"" Visible=""True"" />")
        '
        'Measurement Documentation
        If MeasurementDocumentation <> "" Then
            ' The documentation is written as stored, already converted by the setter.
            mywriter.WriteLine("    <MeasurementDocumentation ControlType=""System.Windows.Forms.TextBox"" ControlText=""" & MeasurementDocumentation & """ FullName=""Me_SplitContainer2__GroupBox5_MeasurementDocumentation"" />")
        End If
        '
        'Measurement Conditions
        If Not IsNothing(myNameList) Then
            ' Same three-way split as the other methods: Nothing writes nothing, an empty array
            ' writes a self-closing list, and a non-empty array writes items.
            If myNameList.Count > 0 Then
                mywriter.WriteLine("<MeasurementConditionsList ControlType=""CustomFormControls.FLV_FixedDetailsList"" FullName=""Me_SplitContainer2__GroupBox4_Panel4_MeasurementConditionsList""  Count=""" & myNameList.Count.ToString & """" & ">")
                For i As Integer = 1 To myNameList.Count
                    mywriter.WriteLine("      <Item Index=""" & (i - 1).ToString & """ Text=""" & System.Security.SecurityElement.Escape(myNameList(i - 1)) & """ Count=""2"">")
                    mywriter.WriteLine("        <SubItem Index=""0"" Text=""" & System.Security.SecurityElement.Escape(myNameList(i - 1)) & """ />")
                    ' The fill value at the same position as the name becomes SubItem 1. A shorter
                    ' fill array throws here, after earlier lines have already entered the
                    ' writer's buffer.
                    mywriter.WriteLine("        <SubItem Index=""1"" Text=""" & System.Security.SecurityElement.Escape(myFillList(i - 1)) & """ />")
                    mywriter.WriteLine("      </Item>")
                Next
                mywriter.WriteLine("    </MeasurementConditionsList>")
                '
            Else
                mywriter.WriteLine("<MeasurementConditionsList ControlType=""CustomFormControls.FLV_FixedDetailsList"" FullName=""Me_SplitContainer2__GroupBox4_Panel4_MeasurementConditionsList""  Count=""" & myNameList.Count.ToString & """" & " />")
            End If
        End If
        '
        'myMCCount=1--perturbation has been set, but no MC runs were actually done
        'myMCCount=3-->we did a perturbation set and 2 MC runs...
        'myMCCount=-3-->we did 3 measurements (perturbation set and 2 MC runs) did the corrections, and then saved the corrected
        'measurements to files. The data to be saved to the file are here.... 
        '
        'Monte Carlo Perturbed S-parameters
        'myMCCount will be bigger than 0 if it has been done... If if hasn't, skip this part...
        If myMCCount > 0 Then
            ' The Count attribute still comes from myMCCount, even though the loop below walks the
            ' list itself.
            mywriter.WriteLine("    <MonteCarloPerturbedSParams ControlType=""CustomFormControls.FLV_VariableDetailsList"" FullName=""Me_SplitContainer2__GroupBox3_Panel2_MonteCarloPerturbedSParams"" Count=""" & myMCCount.ToString & """" & ">")
            ' myindex numbers the items because this variant walks the list with For Each instead
            ' of indexing it. Index values still run 0, 1, 2 and so on, but the number of items
            ' follows the list length while the Count attribute above follows myMCCount.
            Dim myindex As Integer = 0
            Dim myItemName As String
            For Each i As String In myMCFileNames
                ' The escaped bare name is computed once per file and reused for both Text and
                ' SubItem 0.
                myItemName = System.Security.SecurityElement.Escape(System.IO.Path.GetFileNameWithoutExtension(i))
                mywriter.WriteLine("      <Item Index=""" & myindex.ToString & """ Text=""" & myItemName & """ Count=""2"">")
                mywriter.WriteLine("        <SubItem Index=""0"" Text=""" & myItemName & """ />")
                ' SubItem 1 holds the full path, escaped separately from the bare name.
                mywriter.WriteLine("        <SubItem Index=""1"" Text=""" & System.Security.SecurityElement.Escape(i) & """ />")
                mywriter.WriteLine("      </Item>")
                myindex += 1
            Next
            mywriter.WriteLine("    </MonteCarloPerturbedSParams>")
        Else
            mywriter.WriteLine("    <MonteCarloPerturbedSParams ControlType=""CustomFormControls.FLV_VariableDetailsList"" FullName=""Me_SplitContainer2__GroupBox3_Panel2_MonteCarloPerturbedSParams"" Count=""" & myMCCount.ToString & """" & " />")
        End If
        '
        'Measured sparams... switch to know IF we did Perturbation or not.....
        'just write it out--we always have these...
        mywriter.WriteLine("    <MeasSParams ControlType=""CustomFormControls.FLV_FixedDetailsList""  FullName=""Me_SplitContainer2__GroupBox2_Panel3_MeasSParams""  Count=""1"">")
        mywriter.WriteLine("      <Item Index=""0"" Text=""Unperturbed"" Count=""2"">")
        mywriter.WriteLine("        <SubItem Index=""0"" Text=""Unperturbed"" />")
        ' The main file path fills the second column of the single Unperturbed item; it is empty
        ' until StuffMainFile is called.
        mywriter.WriteLine("        <SubItem Index=""1"" Text=""" & System.Security.SecurityElement.Escape(myMainFileName) & """ />")
        mywriter.WriteLine("      </Item>")
        mywriter.WriteLine("    </MeasSParams>")
        'Perturbed S-parameters
        If myCVCount > 0 Then
            mywriter.WriteLine("    <PerturbedSParams ControlType=""CustomFormControls.FLV_VariableDetailsListMeas"" FullName=""Me_SplitContainer2__GroupBox1_Panel1_PerturbedSParams"" Count=""" & myCVCount.ToString & """" & " > ")
            ' The CV section still indexes the lists by myCVCount, unlike the Monte Carlo loop
            ' above.
            For i = 1 To myCVCount
                mywriter.WriteLine("      <Item Index=""" & (i - 1).ToString & """ Text=""" & System.Security.SecurityElement.Escape(System.IO.Path.GetFileNameWithoutExtension(myCVFileNames(i - 1))) & """ Count=""4"">")
                mywriter.WriteLine("        <SubItem Index=""0"" Text=""" & System.Security.SecurityElement.Escape(System.IO.Path.GetFileNameWithoutExtension(myCVFileNames(i - 1))) & """ />")
                mywriter.WriteLine("        <SubItem Index=""1"" Text=""" & System.Security.SecurityElement.Escape(myCVFileNames(i - 1)) & """ />")
                mywriter.WriteLine("        <SubItem Index=""2"" Text=""" & System.Security.SecurityElement.Escape(myMechanismNames(i - 1)) & """ /> ")
                ' The degrees of freedom are written as the culture-formatted text stored by
                ' StuffCVFile.
                mywriter.WriteLine("        <SubItem Index=""3"" Text=""" & myMechanismdofs(i - 1) & """ /> ")
                mywriter.WriteLine("      </Item>")
            Next
            mywriter.WriteLine("    </PerturbedSParams>")
        Else
            mywriter.WriteLine("    <PerturbedSParams ControlType=""CustomFormControls.FLV_VariableDetailsListMeas"" FullName=""Me_SplitContainer2__GroupBox1_Panel1_PerturbedSParams"" Count=""" & myCVCount.ToString & """" & " /> ")
        End If
        mywriter.WriteLine("  </Controls>")
        mywriter.WriteLine("</CorrectedMeasurement>")
        ' Close flushes the buffered text to disk and releases the file, so until this call
        ' returns the content is not known to be on disk.
        mywriter.Close()
    End Sub

    ''' <summary>
    ''' Writes every fragment with its own WriteAllText call, and each call opens the file, writes
    ''' to it and closes it. Only the first call passes False, which truncates the file; every later
    ''' call passes True to append after it. An exception partway through leaves the file holding
    ''' the fragments written so far.
    ''' </summary>
    Public Sub SaveMenuHere_older(ByVal FileName As String)
        ' Recorded before the first write, as in the other save methods.
        myFileName = FileName
        '
        My.Computer.FileSystem.WriteAllText(FileName, "<?xml version=""1.0""?>" & vbCrLf, False)
        '
        My.Computer.FileSystem.WriteAllText(FileName, "<CorrectedMeasurement FileName=""" & System.Security.SecurityElement.Escape(FileName) & """" &
            " CreationTime=""" & System.DateTime.Now.ToString &
            """ AssemblyVersion=""" &
            My.Application.Info.Version.ToString &
            """ UserName=""" & System.Environment.UserName &
            """>" & vbCrLf, True)
        '
        My.Computer.FileSystem.WriteAllText(FileName, "  <MenuStripTextBoxes>" & vbCrLf, True)
        ' From here on every call appends, so the fragments land on disk in exactly the order of
        ' these statements.
        My.Computer.FileSystem.WriteAllText(FileName, "    <CreatedByUserName Enabled = ""True"" Text=""" & System.Environment.UserName & """ />" & vbCrLf, True)
        My.Computer.FileSystem.WriteAllText(FileName, "    <CreatedByProgram Enabled = ""True"" Text=""" & myProgramType & """ />" & vbCrLf, True)
        My.Computer.FileSystem.WriteAllText(FileName, "    <CreatedByVersion Enabled = ""True"" Text=""" & myVersion & """ />" & vbCrLf, True)
        ' The clock is read separately here, as in the other methods.
        My.Computer.FileSystem.WriteAllText(FileName, "    <CreatedByDate Enabled = ""True"" Text=""" & System.DateTime.Now.ToString & """ />" & vbCrLf, True)
        My.Computer.FileSystem.WriteAllText(FileName, "    <CreatedByFirstFileName Enabled = ""True"" Text=""" & System.Security.SecurityElement.Escape(myCreatedByFileName) & """ />" & vbCrLf, True)
        My.Computer.FileSystem.WriteAllText(FileName, "    <CreatedByUpdatedFileName Enabled = ""True"" Text=""" & System.Security.SecurityElement.Escape(myCreatedByFileName) & """ />" & vbCrLf, True)
        My.Computer.FileSystem.WriteAllText(FileName, "    <CreatedFromFirstFileName Enabled = ""True"" Text=""" & System.Security.SecurityElement.Escape(myCreatedFromFileName) & """ />" & vbCrLf, True)
        My.Computer.FileSystem.WriteAllText(FileName, "    <CreatedFromUpdatedFileName Enabled = ""True"" Text=""" & System.Security.SecurityElement.Escape(myCreatedFromFileName) & """ />" & vbCrLf, True)
        My.Computer.FileSystem.WriteAllText(FileName, "    <MyVersion Enabled = ""True"" Text=""" & My.Application.Info.Version.ToString & """ />" & vbCrLf, True)
        My.Computer.FileSystem.WriteAllText(FileName, "  </MenuStripTextBoxes>" & vbCrLf, True)
        My.Computer.FileSystem.WriteAllText(FileName, "  <Controls>" & vbCrLf, True)
        '
        'Measurement Name
        My.Computer.FileSystem.WriteAllText(FileName, "    <MeasurementName ControlType = ""System.Windows.Forms.TextBox"" ControlText=""" + System.Security.SecurityElement.Escape(System.IO.Path.GetFileNameWithoutExtension(FileName)) & """ FullName=""Me_SplitContainer2__MeasurementName"" Enabled=""True"" Visible=""True"" />" & vbCrLf, True)
        '
        'Measurement Documentation
        If MeasurementDocumentation <> "" Then
            ' The converted documentation text is appended unchanged, with no Escape call.
            My.Computer.FileSystem.WriteAllText(FileName, "    <MeasurementDocumentation ControlType=""System.Windows.Forms.TextBox"" ControlText=""" & MeasurementDocumentation & """ FullName=""Me_SplitContainer2__GroupBox5_MeasurementDocumentation"" />" & vbCrLf, True)
        End If
        '
        'Measurement Conditions
        If Not IsNothing(myNameList) Then
            If myNameList.Count > 0 Then
                ' The opening tag is written before any item, so a later failure in the loop
                ' leaves an unclosed list in the file.
                My.Computer.FileSystem.WriteAllText(FileName, "<MeasurementConditionsList ControlType=""CustomFormControls.FLV_FixedDetailsList"" FullName=""Me_SplitContainer2__GroupBox4_Panel4_MeasurementConditionsList""  Count=""" & myNameList.Count.ToString & """" & ">" & vbCrLf, True)
                For i As Integer = 1 To myNameList.Count
                    My.Computer.FileSystem.WriteAllText(FileName, "      <Item Index=""" & (i - 1).ToString & """ Text=""" & System.Security.SecurityElement.Escape(myNameList(i - 1)) & """ Count=""2"">" & vbCrLf, True)
                    My.Computer.FileSystem.WriteAllText(FileName, "        <SubItem Index=""0"" Text=""" & System.Security.SecurityElement.Escape(myNameList(i - 1)) & """ />" & vbCrLf, True)
                    ' A fill array shorter than the name array throws here, and the fragments
                    ' already appended stay in the file.
                    My.Computer.FileSystem.WriteAllText(FileName, "        <SubItem Index=""1"" Text=""" & System.Security.SecurityElement.Escape(myFillList(i - 1)) & """ />" & vbCrLf, True)
                    My.Computer.FileSystem.WriteAllText(FileName, "      </Item>" & vbCrLf, True)
                Next
                My.Computer.FileSystem.WriteAllText(FileName, "    </MeasurementConditionsList>" & vbCrLf, True)
                '
            Else
                My.Computer.FileSystem.WriteAllText(FileName, "<MeasurementConditionsList ControlType=""CustomFormControls.FLV_FixedDetailsList"" FullName=""Me_SplitContainer2__GroupBox4_Panel4_MeasurementConditionsList""  Count=""" & myNameList.Count.ToString & """" & " />" & vbCrLf, True)
            End If
        End If
        '
        'myMCCount=1--perturbation has been set, but no MC runs were actually done
        'myMCCount=3-->we did a perturbation set and 2 MC runs...
        'myMCCount=-3-->we did 3 measurements (perturbation set and 2 MC runs) did the corrections, and then saved the corrected
        'measurements to files. The data to be saved to the file are here.... 
        '
        'Monte Carlo Perturbed S-parameters
        'myMCCount will be bigger than 0 if it has been done... If if hasn't, skip this part...
        If myMCCount > 0 Then
            ' Count comes from myMCCount, as in the other save methods.
            My.Computer.FileSystem.WriteAllText(FileName, "    <MonteCarloPerturbedSParams ControlType=""CustomFormControls.FLV_VariableDetailsList"" FullName=""Me_SplitContainer2__GroupBox3_Panel2_MonteCarloPerturbedSParams"" Count=""" & myMCCount.ToString & """" & ">" & vbCrLf, True)
            For i As Integer = 1 To myMCCount
                ' The bare name, without folder or extension, becomes the item Text and SubItem 0.
                My.Computer.FileSystem.WriteAllText(FileName, "      <Item Index=""" & (i - 1).ToString & """ Text=""" & System.Security.SecurityElement.Escape(System.IO.Path.GetFileNameWithoutExtension(myMCFileNames(i - 1))) & """ Count=""2"">" & vbCrLf, True)
                My.Computer.FileSystem.WriteAllText(FileName, "        <SubItem Index=""0"" Text=""" & System.Security.SecurityElement.Escape(System.IO.Path.GetFileNameWithoutExtension(myMCFileNames(i - 1))) & """ />" & vbCrLf, True)
                My.Computer.FileSystem.WriteAllText(FileName, "        <SubItem Index=""1"" Text=""" & System.Security.SecurityElement.Escape(myMCFileNames(i - 1)) & """ />" & vbCrLf, True)
                My.Computer.FileSystem.WriteAllText(FileName, "      </Item>" & vbCrLf, True)
            Next
            My.Computer.FileSystem.WriteAllText(FileName, "    </MonteCarloPerturbedSParams>" & vbCrLf, True)
        Else
            ' Written for a zero or negative count.
            My.Computer.FileSystem.WriteAllText(FileName, "    <MonteCarloPerturbedSParams ControlType=""CustomFormControls.FLV_VariableDetailsList"" FullName=""Me_SplitContainer2__GroupBox3_Panel2_MonteCarloPerturbedSParams"" Count=""" & myMCCount.ToString & """" & " />" & vbCrLf, True)
        End If
        '
        'Measured sparams... switch to know IF we did Perturbation or not.....
        'just write it out--we always have these...
        My.Computer.FileSystem.WriteAllText(FileName, "    <MeasSParams ControlType=""CustomFormControls.FLV_FixedDetailsList""  FullName=""Me_SplitContainer2__GroupBox2_Panel3_MeasSParams""  Count=""1"">" & vbCrLf, True)
        My.Computer.FileSystem.WriteAllText(FileName, "      <Item Index=""0"" Text=""Unperturbed"" Count=""2"">" & vbCrLf, True)
        My.Computer.FileSystem.WriteAllText(FileName, "        <SubItem Index=""0"" Text=""Unperturbed"" />" & vbCrLf, True)
        ' The main file path goes into the single Unperturbed item's second column.
        My.Computer.FileSystem.WriteAllText(FileName, "        <SubItem Index=""1"" Text=""" & System.Security.SecurityElement.Escape(myMainFileName) & """ />" & vbCrLf, True)
        My.Computer.FileSystem.WriteAllText(FileName, "      </Item>" & vbCrLf, True)
        My.Computer.FileSystem.WriteAllText(FileName, "    </MeasSParams>" & vbCrLf, True)
        'Perturbed S-parameters
        If myCVCount > 0 Then
            ' The opening tag carries myCVCount, and the loop below writes that many items from
            ' the parallel lists.
            My.Computer.FileSystem.WriteAllText(FileName, "    <PerturbedSParams ControlType=""CustomFormControls.FLV_VariableDetailsListMeas"" FullName=""Me_SplitContainer2__GroupBox1_Panel1_PerturbedSParams"" Count=""" & myCVCount.ToString & """" & " > " & vbCrLf, True)
            For i = 1 To myCVCount
                My.Computer.FileSystem.WriteAllText(FileName, "      <Item Index=""" & (i - 1).ToString & """ Text=""" & System.Security.SecurityElement.Escape(System.IO.Path.GetFileNameWithoutExtension(myCVFileNames(i - 1))) & """ Count=""4"">" & vbCrLf, True)
                My.Computer.FileSystem.WriteAllText(FileName, "        <SubItem Index=""0"" Text=""" & System.Security.SecurityElement.Escape(System.IO.Path.GetFileNameWithoutExtension(myCVFileNames(i - 1))) & """ />" & vbCrLf, True)
                My.Computer.FileSystem.WriteAllText(FileName, "        <SubItem Index=""1"" Text=""" & System.Security.SecurityElement.Escape(myCVFileNames(i - 1)) & """ />" & vbCrLf, True)
                My.Computer.FileSystem.WriteAllText(FileName, "        <SubItem Index=""2"" Text=""" & System.Security.SecurityElement.Escape(myMechanismNames(i - 1)) & """ /> " & vbCrLf, True)
                ' The dof text is written as stored, formatted by CStr when StuffCVFile ran.
                My.Computer.FileSystem.WriteAllText(FileName, "        <SubItem Index=""3"" Text=""" & myMechanismdofs(i - 1) & """ /> " & vbCrLf, True)
                My.Computer.FileSystem.WriteAllText(FileName, "      </Item>" & vbCrLf, True)
            Next
            My.Computer.FileSystem.WriteAllText(FileName, "    </PerturbedSParams>" & vbCrLf, True)
        Else
            My.Computer.FileSystem.WriteAllText(FileName, "    <PerturbedSParams ControlType=""CustomFormControls.FLV_VariableDetailsListMeas"" FullName=""Me_SplitContainer2__GroupBox1_Panel1_PerturbedSParams"" Count=""" & myCVCount.ToString & """" & " /> " & vbCrLf, True)
        End If
        My.Computer.FileSystem.WriteAllText(FileName, "  </Controls>" & vbCrLf, True)
        ' The closing root tag is the last append; the file is well formed only once this call
        ' completes.
        My.Computer.FileSystem.WriteAllText(FileName, "</CorrectedMeasurement>" & vbCrLf, True)
    End Sub

    ''' <summary>
    ''' The path is written into the single unperturbed entry. The last call before saving
    ''' wins.
    ''' </summary>
    Public Sub StuffMainFile(ByVal MainFileName As String)
        ' Not escaped here; every save method escapes the path when it writes it.
        myMainFileName = MainFileName
    End Sub

    ''' <summary>
    ''' Each call appends one entry to each of the three parallel lists and raises the counter by
    ''' one, so all four stay the same length. Duplicate paths are not checked and are written as
    ''' separate items.
    ''' </summary>
    Public Sub StuffCVFile(ByVal CVFileName As String, ByVal MechanismName As String, ByVal Mechanismdof As Double)
        myCVCount += 1
        myCVFileNames.Add(CVFileName)
        myMechanismNames.Add(MechanismName)
        ' CStr formats the Double with the current culture. The text is fixed at this moment, not
        ' at save time.
        myMechanismdofs.Add(CStr(Mechanismdof))
    End Sub
    ''' <summary>
    ''' Each call appends one path and raises myMCCount by one. Duplicates are kept, and each
    ''' becomes its own item with consecutive Index values.
    ''' </summary>
    Public Sub StuffMCFile(ByVal MCFileName As String)
        myMCCount += 1
        myMCFileNames.Add(MCFileName)
    End Sub
    'I'm going to assume that UTF format supports all the crazy symbols people will
    'want to put into the documentation.
    Public Property Documentation() As String
        Get
            ' Returns the converted form, not the text that was assigned: setting "a<b" makes the
            ' getter return "a^ltb".
            Return MeasurementDocumentation
        End Get
        Set(ByVal value As String)
            'convert "&" to "&amp;"
            'convert "<" to "^lt"
            'convert ">" to "^gt"
            'convert (char)34 to "^quot"
            'convert "'" to "^apos"
            'convert cr/lf etc to ""&#13;&#10;" etc.
            Dim tValue As String = value.Replace("&", "&amp;")
            ' Ampersands are replaced first so the & characters brought in by the line-break
            ' entities below are not turned into &amp;; in the other order a CR would become
            ' "&amp;#13;". A Nothing value fails on the first Replace with a
            ' NullReferenceException.
            tValue = tValue.Replace("<", "^lt")
            tValue = tValue.Replace(">", "^gt")
            ' Chr(34) is the double quote. Once it is replaced, the text can sit inside the
            ' double-quoted ControlText attribute without ending it.
            tValue = tValue.Replace(Chr(34), "^quot")
            tValue = tValue.Replace("'", "^apos")
            ' A CR LF pair becomes one two-entity sequence, so "a" & vbCrLf & "b" is stored as
            ' "a&#13;&#10;b". Any CR or LF left on its own afterwards is converted separately
            ' below.
            tValue = tValue.Replace(vbCrLf, "&#13;&#10;")
            ' A CR with no LF after it becomes a single entity: "a" & vbCr & "b" is stored as
            ' "a&#13;b".
            tValue = tValue.Replace(vbCr, "&#13;")
            tValue = tValue.Replace(vbLf, "&#10;")
            ' This is the only place the field takes converted text. The save methods read the
            ' field directly and write it without further escaping.
            MeasurementDocumentation = tValue
        End Set
    End Property

End Class
