' Runs a MATLAB program as a post-processing step and exchanges data with it through binary files.
' The first call picks and prepares a working folder, writes two helper scripts and the frequency
' and time lists into FileExchange\Input, and starts a MATLAB automation session. Every call then
' writes the current parameter values and matrices to the input folder, runs the program by name,
' and reads back the binary files it left in FileExchange\Output. The pull-down selections and
' text box contents must be set through the write-only properties before the first call, because
' the folder choice is made only once. The session, folder paths and found output names are kept
' in fields, so later calls and the descriptive properties depend on the first run.
Imports System.IO
Imports System.Collections.ObjectModel
Imports Complex_Number_Class
Partial Public Module PostProcessorModule

    Partial Public Class Post_MatLab_Improved
        Implements ICloneable
        ' A shallow copy: the copies share the MATLAB session and the file names found on the first run.
        Public Function Clone() As Object Implements ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function
        ''' <summary>
        ''' Returns one RealMatrix per recognised MATLAB output file, or a single 1x1 placeholder
        ''' when setup fails, nothing is found or debug mode is chosen; failures are reported
        ''' through MechanismList1.FatalError and ErrorReport rather than exceptions.
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As Complex_Number_Class.MechanismList, ByVal MultipleModelInput() As Object) As Object()

            ' This 1x1 placeholder is what every early return hands back, so callers must check
            ' FatalError instead of the array contents.
            Dim myReturn As New RealMatrix(1, 1, "")

            If myFirst Then
                myFirst = False

                Dim myPath As String = ""
                ' Folder of the user's .m file; it is the source of every copy and the working
                ' folder for selections -1, 0 and 3.
                Dim myOldPath As String = Path.GetDirectoryName(myTextBoxContents)

                Select Case myPullDownSelection3
                    ' Selections -1, 0 and 3 run the user's program where it is, with no copying.
                    Case -1, 0, 3
                        myPath = myOldPath
                        myMatLabFileName = myTextBoxContents
                    Case 1
                        ' A case-insensitive match means the user's file already lives in the
                        ' project's MatLab folder, so copying it onto itself is skipped.
                        If String.Concat(MechanismList1.SaveDirectory, "\MatLab").ToLower() = myOldPath.ToLower() Then
                            myPath = myOldPath
                            myMatLabFileName = myTextBoxContents
                        Else
                            myPath = MechanismList1.SaveDirectory
                            ' A missing project folder stops setup before any file or folder is
                            ' written.
                            If Not My.Computer.FileSystem.DirectoryExists(myPath) Then
                                MechanismList1.FatalError = True
                                MechanismList1.ErrorReport = "Project directory does not exist!"

                                Return ToArray(myReturn)
                            End If

                            myPath += ("\MatLab")

                            If Not My.Computer.FileSystem.DirectoryExists(myPath) Then
                                My.Computer.FileSystem.CreateDirectory(myPath)
                            End If

                            ' The whole source tree is copied, subfolders included, so any other
                            ' scripts or data the program uses sit next to the copy.
                            DirectoryCopy(myOldPath, myPath, True, MechanismList1)

                            myMatLabFileName = String.Concat(myPath, "\MatLabProgram.m")

                            ' MechValues(0) carries the program's bytes, which is why the
                            ' parameter loop below fills data only from index 1 onward.
                            Dim byteArray() As Byte = MechValues(0).getBytes ()

                            File.WriteAllBytes(myMatLabFileName, byteArray)
                        End If
                    Case 2
                        ' GetTempFileName creates an empty temp file; only its folder is used,
                        ' giving a MatLab subfolder beneath the temp directory.
                        myPath = String.Concat(Path.GetDirectoryName(My.Computer.FileSystem.GetTempFileName()), "\MatLab")

                        DirectoryCopy(myOldPath, myPath, True, MechanismList1)

                        myMatLabFileName = String.Concat(myPath, "\MatLabProgram.m")
                        Dim byteArray() As Byte = MechValues(0).getBytes ()

                        File.WriteAllBytes(myMatLabFileName, byteArray)
                End Select

                ' Both helper scripts are decoded from the Base64 fields and written into the
                ' working folder on every first run, overwriting older copies.
                Dim byteArray2() As Byte = Convert.FromBase64String (myMatLabReadSub)

                File.WriteAllBytes(String.Concat (myPath, "\Read_MUF_Binary.m"), byteArray2)

                byteArray2 = Convert.FromBase64String (myMatLabWriteSub)

                File.WriteAllBytes(String.Concat (myPath, "\Write_MUF_Binary.m"), byteArray2)

                ' Cached here so the output scan on the first successful run can recognise result
                ' files.
                FileExtensions = GetMatLabOutputExtensions()

                ' The program and this code share data only through these two subfolders, which
                ' sit under the working folder.
                myMatLabPath = (myPath & "\FileExchange")
                myMatLabPathInput = (myMatLabPath & "\Input")
                myMatLabPathOutput = (myMatLabPath & "\Output")

                If Not My.Computer.FileSystem.DirectoryExists(myMatLabPath) Then
                    My.Computer.FileSystem.CreateDirectory(myMatLabPath)
                End If

                If Not My.Computer.FileSystem.DirectoryExists(myMatLabPathInput) Then
                    My.Computer.FileSystem.CreateDirectory(myMatLabPathInput)
                End If

                If Not My.Computer.FileSystem.DirectoryExists(myMatLabPathOutput) Then
                    My.Computer.FileSystem.CreateDirectory(myMatLabPathOutput)
                End If

                ' Both exchange folders are emptied so files from an earlier run cannot be
                ' mistaken for new inputs or outputs. Files are deleted permanently.
                For Each foundFile As String In My.Computer.FileSystem.GetFiles (myMatLabPathInput, _
                                             FileIO.SearchOption.SearchAllSubDirectories, "*.*")
                    Call My.Computer.FileSystem.DeleteFile(foundFile)
                Next


                For Each foundFile As String In My.Computer.FileSystem.GetFiles (myMatLabPathOutput, _
                                           FileIO.SearchOption.SearchAllSubDirectories, "*.*")
                    Call My.Computer.FileSystem.DeleteFile(foundFile)
                Next

                ' Each list is rewritten as two columns, index then value; frequencies 1e9 and 2e9
                ' become rows (1, 1e9) and (2, 2e9).
                Dim m1 As RealMatrix = MechanismList1.FrequencyList
                Dim m2 As New RealMatrix(m1.NRows, 2, ".variables")

                m1 = MechanismList1.FrequencyList
                For k As Integer = (1) To m1.NRows
                    m2(k, 1) = k
                    m2(k, 2) = m1(k, 1)
                Next

                m2.Write(String.Concat(myMatLabPathInput, "\InputList.variables_binary"), Nothing)

                m1 = MechanismList1.TimeList
                Dim m3 As New RealMatrix(m1.NRows, 2, ".variables")

                m1 = MechanismList1.TimeList
                For k As Integer = (1) To m1.NRows
                    m3(k, 1) = k
                    m3(k, 2) = m1(k, 1)
                Next

                ' The time list goes into a file named SuggestedOutputList, while the frequency
                ' list is InputList.
                m3.Write(String.Concat(myMatLabPathInput, "\SuggestedOutputList.variables_binary"), Nothing)

                ' Debug mode never starts MATLAB. Otherwise one session is reused, and the cd
                ' command doubles any single quote so a folder name containing ' still forms a
                ' valid MATLAB string literal.
                If myPullDownSelection3 <> 3 Then
                    'Prepare MATLAB system
                    If IsNothing(myMatLab) Then
                        myMatLab = New MLApp.MLApp
                    End If

                    'change directory to current directory
                    myMatLab.Execute("cd('" & myPath.Replace("'", "''") & "')")

                End If
            End If

            ' The count includes element 0, the program itself, so row 1 of the parameter list
            ' gets an index but its second column is never assigned here.
            Dim NMeasuredVectors As Integer = MechValues.Count()
            Dim myMechValuesList As New RealMatrix(NMeasuredVectors, 2, ".variables")

            If NMeasuredVectors > 1 Then
                For n As Integer = (1) To NMeasuredVectors
                    myMechValuesList(n, 1) = n

                    If (n >= 2) Then
                        ' A parameter with no DataType is a scalar stored in column 2; otherwise
                        ' its matrix is written to its own file, e.g. n = 3 with DataType
                        ' ".s2p_binary" gives MatLabMatrix3.s2p_binary.
                        Dim myModularTypeSParam As RealMatrix = MechValues(n - 1).getSParams(MechanismList1)
                        If IsNothing(myModularTypeSParam.DataType) Then
                            myMechValuesList(n, 2) = MechValues(n - 1).MechanismValue(MechanismList1)
                        Else
                            Dim DataTypeText As String = myModularTypeSParam.DataType.Replace("_binary", "")
                            myModularTypeSParam.Write(String.Concat(myMatLabPathInput, "\MatLabMatrix", n.ToString(), DataTypeText, "_binary"), Nothing)
                        End If
                    End If
                Next
            End If

            myMechValuesList.Write(String.Concat(myMatLabPathInput, "\MatLabParameters.variables_binary"), Nothing)

            ' Each multiple-input item is always written as a file, MatLabMultipleInputMatrix1, 2
            ' and so on, so each needs a DataType.
            Dim NMultipleInput = MultipleModelInput.Count

            If NMultipleInput > 0 Then
                For n As Integer = (1) To NMultipleInput
                    Dim myModularTypeSParam As RealMatrix = MultipleModelInput(n - 1).getSParams(MechanismList1)
                    Dim DataTypeText As String = myModularTypeSParam.DataType.Replace("_binary", "")
                    myModularTypeSParam.Write(String.Concat(myMatLabPathInput, "\MatLabMultipleInputMatrix", n.ToString(), DataTypeText, "_binary"), Nothing)
                Next
            End If

            ' Debug mode writes all inputs but runs nothing; setting FatalError keeps the caller
            ' from treating the placeholder as a result.
            If myPullDownSelection3 = 3 Then
                MechanismList1.ErrorReport = "MatLab files created for debugging."
                MechanismList1.ErrorReport = String.Concat("MatLab file created in ", Path.GetDirectoryName(myMatLabFileName), ".")

                Call MsgBox(String.Concat("MatLab file created for testing in ", Path.GetDirectoryName(myMatLabFileName), "."), MsgBoxStyle.Information, "MatLab Post Processor")

                MechanismList1.FatalError = True

                Return ToArray(myReturn)

            Else

                'run the program
                myMatLab.Execute(Path.GetFileNameWithoutExtension(myMatLabFileName))

                ' Output files are looked up only after the first successful run; later calls read
                ' the same paths, and the output folder is not emptied again.
                If myFirst2 Then
                    myFirst2 = False

                    Dim ADSNames As ReadOnlyCollection(Of String) = My.Computer.FileSystem.GetFiles (myMatLabPathOutput, _
                                                                         FileIO.SearchOption.SearchTopLevelOnly, "*.*")

                    ' Sized for every top-level file found, but only files with a recognised
                    ' extension are stored, counted by NFiles.
                    ReDim myADSFileNames(ADSNames.Count - 1)

                    Dim k As Integer = 0
                    For Each foundFile As String In ADSNames
                        myADSFileNames(k) = ""
                        k = (k + 1)
                        For j As Integer = (0) To (FileExtensions.Count - 1)
                            ' A file matches when its lower-cased extension equals a known output
                            ' extension plus "_binary", e.g. result.s2p_binary matches ".s2p".
                            If Path.GetExtension(foundFile).ToLower() = FileExtensions(j) & "_binary" Then
                                myADSFileNames(NFiles) = foundFile
                                NFiles = (NFiles + 1)
                            End If
                        Next
                    Next

                    ' With no recognised output the run is fatal; since myFirst2 is already False,
                    ' later calls do not scan again.
                    If NFiles <= 0 Then
                        MechanismList1.ErrorReport = "Could not find any files created by MATLAB"
                        MechanismList1.FatalError = True
                        Return ToArray(myReturn)
                    End If
                End If

                ' One entry per recognised file, in the order the file system listed them.
                Dim myVariableMatrixList(NFiles - 1) As Object

                For k As Integer = (0) To (NFiles - 1)
                    myVariableMatrixList(k) = New RealMatrix(1, 1, "")

                    Dim FileName As String = myADSFileNames(k)

                    ' A missing file leaves the 1x1 placeholder in its slot and flags a fatal
                    ' error, but the loop goes on reading the remaining files.
                    If My.Computer.FileSystem.FileExists(FileName) Then
                        myVariableMatrixList(k).Read(FileName)
                    Else
                        MechanismList1.ErrorReport = String.Concat("Could not find MATLAB output file ", FileName)
                        MechanismList1.FatalError = True
                    End If
                Next

                Return myVariableMatrixList
            End If

        End Function


        ''' <summary>
        ''' Recursively copies a folder tree into destDirName, creating folders as needed and
        ''' overwriting files of the same name.
        ''' </summary>
        Private Shared Sub DirectoryCopy(ByVal sourceDirName As String, ByVal destDirName As String, ByVal copySubDirs As Boolean, ByRef MechanismList1 As Complex_Number_Class.MechanismList)
            ' Get the subdirectories for the specified directory.
            Dim dir As DirectoryInfo = New DirectoryInfo(sourceDirName)

            ' A missing source folder makes the copy a silent no-op, so the caller sees no error.
            If Not dir.Exists Then
                Return
            End If

            Dim dirs As DirectoryInfo() = dir.GetDirectories()

            ' If the destination directory doesn't exist, create it.
            If Not Directory.Exists(destDirName) Then
                Directory.CreateDirectory(destDirName)
            End If

            ' Get the files in the directory and copy them to the new location.
            Dim files As FileInfo() = dir.GetFiles()
            For Each file As FileInfo In files
                Dim temppath As String = Path.Combine(destDirName, file.Name)
                ' Overwrite is allowed, so files from an earlier copy are replaced each first run.
                file.CopyTo(temppath, True)
            Next file

            ' If copying subdirectories, copy them and their contents to new location.
            If copySubDirs Then
                For Each subdir As DirectoryInfo In dirs
                    Dim temppath As String = Path.Combine(destDirName, subdir.Name)
                    ' Recurses depth-first into each subfolder with the same flag, so the full
                    ' tree is copied.
                    DirectoryCopy(subdir.FullName, temppath, copySubDirs, MechanismList1)
                Next subdir
            End If
        End Sub


    End Class


    Partial Public Class Post_MatLab_Improved

        'Private Members

        Private myPullDownSelection1 As Integer = -1
        ''' <summary>
        ''' Stored from the second pull-down, which this post-processor does not populate.
        ''' </summary>
        Private myPullDownSelection2 As Integer = -1
        ''' <summary>
        ''' Chooses where MATLAB runs: -1 or 0 the user folder, 1 the project folder, 2 the temp
        ''' folder, 3 files for debugging only.
        ''' </summary>
        Private myPullDownSelection3 As Integer = -1
        Private myTextBoxContents As String = ""

        ''' <summary>
        ''' Filled on the first call from GetMatLabOutputExtensions.
        ''' </summary>
        Private FileExtensions() As String

        ''' <summary>
        ''' Full path of the .m file actually run; its name without extension is the command sent to
        ''' MATLAB.
        ''' </summary>
        Private myMatLabFileName As String = ""
        Private myMatLabPath As String = ""
        Private myMatLabPathInput As String = ""
        Private myMatLabPathOutput As String = ""

        ''' <summary>
        ''' True until the first call completes folder setup.
        ''' </summary>
        Private myFirst As Boolean = True
        ''' <summary>
        ''' A single automation session is created lazily and reused for every run.
        ''' </summary>
        Private myMatLab As MLApp.MLApp = Nothing
        ''' <summary>
        ''' True until output file names are collected after the first run.
        ''' </summary>
        Private myFirst2 As Boolean = True

        ''' <summary>
        ''' Holds ".complex" until the first successful run, so getResultExtension has a value
        ''' beforehand.
        ''' </summary>
        Private myADSFileNames(0) As String

        ''' <summary>
        ''' Number of recognised output files; it sizes the array returned by getRealMatrix.
        ''' </summary>
        Private NFiles As Integer = 0

        ''' <summary>
        ''' Set once from the constructor and reported through getAllMultipleMeasurementsAtOnce and
        ''' getTitle.
        ''' </summary>
        Private mygetAllMultipleMeasurementsAtOnce As Boolean = True

        ''' <summary>
        ''' Base64 text decoded and written as the reader helper script.
        ''' </summary>
        Private myMatLabReadSub As String = "ZnVuY3Rpb24gWyBCYXJyYXkgXSA9IFJlYWRfTVVGX0JpbmFyeSggRmlsZU5hbWUgKQ0KJVJlYWRzIGEgYmluYXJ5IGZpbGUgY3JlYXRlZCBieSB0aGUgTVVGDQolICAgRmlsZW5hbWUgaXMgdGhlIG5hbWUgb2YgdGhlIGZpbGUgdG8gYmUgcmVhZC4NCiUgICB0aGUgZGlyZWN0cm95IHdoZXJlIHRoZSBmaWxlIHJlc2lkZXMgc2hvdWxkIGhhdmUgYmVlbm1hZCBldGhlIGN1cnJlbnQNCiUgICBmb2xkZXIgd2l0aCB0aGUgY2QgY29tbWFuZA0KDQogICAgJSUgcmVhZCBpbiBzaXplIG9mIGFycmF5DQogICAgZmlkPWZvcGVuKEZpbGVOYW1lLCdyJyk7DQogICAgQT1mcmVhZChmaWQsWzEsMl0sJ2ludDMyJyk7DQogICAgbnJvd3M9QSgxKTsNCiAgICBuY29scz1BKDIpOw0KICAgICUlIG5vdyByZWFkIGluIHRoZSBhcnJheSBpdHNlbGYgYW5kIGNsb3NlIHRoZSBmaWxlIA0KICAgIFtCLGNvdW50XT1mcmVhZChmaWQsJ2Zsb2F0NjQnKTsNCiAgICBmY2xvc2UoZmlkKTsNCg0KICAgICUlIGRhdGEgaXMgc3RvcmVkIGFzIGEgdmVjdG9yIGFuZCBuZWVkcyB0byBiZSBwYXJzZWQgb3V0IGludG8gdGhlIGFycmF5DQogICAgZm9yIG49MTpuY29scw0KICAgICAgICBjPVtuOm5jb2xzOihucm93cykqbmNvbHNdOw0KICAgICAgICBCYXJyYXkoOixuKT1CKGMpOw0KICAgIGVuZA0KDQplbmQNCg0K"
        ''' <summary>
        ''' Base64 text decoded and written as the writer helper script.
        ''' </summary>
        Private myMatLabWriteSub As String = "ZnVuY3Rpb24gWyB2YXJhcmdvdXQgXSA9IFdyaXRlX01VRl9CaW5hcnkoICBGaWxlTiwgQmFycmF5ICkNCiVXcml0ZXMgYSBiaW5hcnkgZmlsZSB0byBiZSByZWFkIGJ5IHRoZSBNVUYNCiUgICBGaWxlbmFtZSBpcyB0aGUgbmFtZSBvZiB0aGUgZmlsZSB0byBiZSByZWFkLg0KJSAgIHRoZSBkaXJlY3Ryb3kgd2hlcmUgdGhlIGZpbGUgcmVzaWRlcyBzaG91bGQgaGF2ZSBiZWVubWFkIGV0aGUgY3VycmVudA0KJSAgIGZvbGRlciB3aXRoIHRoZSBjZCBjb21tYW5kDQpbbnJvd3MsIG5jb2xzXT1zaXplKEJhcnJheSk7DQogICAgQSgxKT1ucm93czsNCiAgICBBKDIpPW5jb2xzOw0KZmlkPWZvcGVuKEZpbGVOLCd3Jyk7DQogICAgW2NvdW50MV09ZndyaXRlKGZpZCxBLCdpbnQzMicpOw0KDQogICAgICAgICUlIGRhdGEgaXMgc3RvcmVkIGFzIGEgdmVjdG9yIGFuZCBuZWVkcyB0byBiZSBwYXJzZWQgb3V0IGZyb20gdGhlIGFycmF5DQogICAgZm9yIG49MTpuY29scw0KICAgICAgICBjPVtuOm5jb2xzOihucm93cykqbmNvbHNdOw0KICAgICAgICBCKGMpPUJhcnJheSg6LG4pOw0KICAgIGVuZA0KDQogICAgDQogICAgJSUgbm93IHdyaXRlIHRoZSB2ZWN0b3IgYW5kIGNsb3NlIHRoZSBmaWxlIA0KICAgIFtjb3VudDJdPWZ3cml0ZShmaWQsQiwnZmxvYXQ2NCcpOw0KICAgIGZjbG9zZShmaWQpOw0KDQp2YXJhcmdvdXR7MX09Y291bnQxOw0KdmFyYXJnb3V0ezJ9PWNvdW50MjsNCg0KZW5kDQoNCg=="

        ''' <summary>
        ''' AllAtOnce chooses whether all multiple-input items are handled in one run; it only
        ''' changes the flag and title shown here.
        ''' </summary>
        Public Sub New(Optional ByVal AllAtOnce As Boolean = True)
            myADSFileNames(0) = ".complex"
            mygetAllMultipleMeasurementsAtOnce = AllAtOnce
        End Sub

        ''' <summary>
        ''' Reports the constructor's choice.
        ''' </summary>
        Public ReadOnly Property getAllMultipleMeasurementsAtOnce As Boolean
            Get
                Return mygetAllMultipleMeasurementsAtOnce
            End Get
        End Property

        ''' <summary>
        ''' Label for the multiple-input file list.
        ''' </summary>
        Public ReadOnly Property getMultipleMeasurements As String
            Get
                Return "Multiple-input file list"
            End Get
        End Property

        'First Input text box: get description
        Public ReadOnly Property getTextBoxDescription() As String
            Get
                Return "User's MatLab File"
            End Get
        End Property

        'First Input text box: set text
        Public WriteOnly Property setTextBoxContents() As String
            Set(value As String)
                ' Path of the user's .m file; its folder is where the program runs or is copied
                ' from.
                myTextBoxContents = value
            End Set
        End Property

        'Get whether reset when pull-down selected
        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                ' One flag per pull-down; none of the three resets anything when changed.
                Return New Boolean() {False, False, False}
            End Get
        End Property

        'Get the list that goes along with the getTextBoxDescription
        Public ReadOnly Property getNameList() As String()
            Get
                ' One entry, matching the single text box.
                Return New String() {"MatLab program (.m)"}
            End Get
        End Property

        'Return the list of file extensions that may be input
        Public ReadOnly Property SetFileExtensions() As String()
            Get
                ' Fifteen fixed extensions plus 32 generated ones fill indices 0 to 46 exactly.
                Dim myExts(46) As String
                myExts(0) = (".parameter")
                myExts(1) = (".meas")
                myExts(2) = (".model")
                myExts(3) = (".cascade")
                myExts(4) = (".sumofparameters")
                myExts(5) = (".waveform")
                myExts(6) = (".power")
                myExts(7) = (".voltage")
                myExts(8) = (".current")
                myExts(9) = (".sumofparameters_archive")
                myExts(10) = (".waveform_archive")
                myExts(11) = (".variables")
                myExts(12) = (".variables_archive")
                myExts(13) = (".complex")
                myExts(14) = (".m")

                ' k = 1 fills 15 and 16 with ".s1p" and ".w1p"; k = 16 fills 45 and 46 with
                ' ".s16p" and ".w16p".
                For k As Integer = (1) To 16
                    myExts((15 + 2 * (k - 1))) = (".s" & k.ToString() & "p")
                    myExts((16 + 2 * (k - 1))) = (".w" & k.ToString() & "p")
                Next

                Return myExts
            End Get
        End Property


        'Get the frequency list.  -1 to set list equal to output list.   -2 to use default frequency list.
        Public ReadOnly Property setFrequencyList() As Integer
            Get
                'Set myReturn to -1 if the input list should be set equal to the output list.
                Dim myReturn As Integer = -1
                ' Items 0 and the unset -1 give -2 for the default list, item 1 gives -1 for the
                ' output list, and items 2 and 3 give 1 and 2, matching the second and third
                ' inputs named in getPullDownList1.
                Select Case myPullDownSelection1
                    Case -1, 0
                        myReturn = -2
                    Case 1
                        myReturn = -1
                    Case 2
                        myReturn = 1
                    Case 3
                        myReturn = 2
                End Select

                Return myReturn
            End Get
        End Property

        'Get the time list.  -1 to set list equal to output list.
        Public ReadOnly Property setTimeList() As Integer
            Get
                ' The time list always follows the output list.
                Return -1
            End Get
        End Property


        'Pull down list
        Public ReadOnly Property getPullDownList1() As String()
            Get
                ' Index order matches the cases in setFrequencyList.
                Return New String() {"Multiple-input list sets default input frequencies or times", _
                                     "Run>Set frequencies pull-down sets default input frequencies or times", _
                                     "Second post-processor input sets default input frequencies or times", _
                                     "Third post-processor input sets default input frequencies or times"}
            End Get
        End Property

        'Pull down list
        Public ReadOnly Property getPullDownList2() As String()
            Get
                ' No second pull-down is shown.
                Return Nothing
            End Get
        End Property

        'Return the list of file extensions that MatLab may write as output
        Private Function GetMatLabOutputExtensions() As String()
            ' Six fixed extensions plus 32 generated ones fill indices 0 to 37 exactly.
            Dim myExts(37) As String
            myExts(0) = (".waveform")
            myExts(1) = (".variables")
            myExts(2) = (".complex")
            myExts(3) = (".power")
            myExts(4) = (".voltage")
            myExts(5) = (".current")
            ' k = 16 fills 36 and 37 with ".s16p" and ".w16p".
            For k As Integer = (1) To 16
                myExts((6 + 2 * (k - 1))) = (".s" & k.ToString() & "p")
                myExts((7 + 2 * (k - 1))) = (".w" & k.ToString() & "p")
            Next

            Return myExts
        End Function


        'Get the list of pull-down menu items
        Public ReadOnly Property getPullDownList3() As String()
            Get

                ' Index order matches the cases handled for myPullDownSelection3 in getRealMatrix.
                Return New String() {"Run MatLab in user MatLab directory", _
                                     "Run MatLab from copy in MUF project directory", _
                                     "Run MatLab from copy in temp directory", _
                                     "Create files for debugging MatLab in user MatLab directory"}
            End Get
        End Property

        'Set the pull-down menu selections
        Public WriteOnly Property setPullDownSelections() As Integer()
            Set(value As Integer())
                ' Needs at least three elements, one per pull-down, or indexing throws.
                myPullDownSelection1 = value(0)
                myPullDownSelection2 = value(1)
                myPullDownSelection3 = value(2)
            End Set
        End Property

        'Get description
        Public ReadOnly Property getDescription() As String()
            Get
                ' Four lines of text, with index 2 left as Nothing.
                Dim myString(4 - 1) As String

                myString(0) = ("This post processor runs a MatLab calculation. " & "Use the special 'MatLab' pull-down menu at the top of the GUI to get started.")

                myString(1) = ("The default frequency list selected in the pull-down menu item can be over-ridden" & " by checking the upper pull-down menu Run>Set input frequencies (or times).")

                myString(2) = Nothing
                myString(3) = ("Written by Welvera Zalrano.")

                Return myString
            End Get
        End Property

        'Get result file extension
        Public ReadOnly Property getResultExtension() As String
            Get
                ' Extension of the first recognised output minus "_binary", e.g. out.s2p_binary
                ' gives ".s2p"; before any run it is ".complex".
                Dim myResultExtension As String = Path.GetExtension(myADSFileNames (0)).Replace ("_binary" , "")

                Return myResultExtension
            End Get
        End Property

        'Get the title of the post-processor
        Public ReadOnly Property getTitle() As String
            Get
                ' Wording follows the constructor flag.
                Dim myTitle As String = If(mygetAllMultipleMeasurementsAtOnce, "Run a MatLab program using all multiple-input items at once", "Run a MatLab program using one multiple-input item at a time")

                Return myTitle
            End Get
        End Property


        'Get the names of the output models, one for each file written by MatLab
        Public ReadOnly Property GetOutputNames() As String()
            Get
                ' One name per slot of myADSFileNames, including slots left empty when a file did
                ' not match.
                Dim myOutputNames(myADSFileNames.Count - 1) As String

                For k As Integer = (0) To (myADSFileNames.Count - 1)
                    myOutputNames(k) = ""
                    If myADSFileNames(k) <> "" Then
                        ' The name joins a backslash, the file name and the cleaned extension with
                        ' its dot turned into an underscore, e.g. C:\x\out.s2p_binary gives
                        ' \out_s2p.
                        myOutputNames(k) = (String.Concat("\", Path.GetFileNameWithoutExtension(myADSFileNames(k)), Path.GetExtension(myADSFileNames(k)).Replace("_binary", "").Replace(".", "_")))
                    End If
                Next

                Return myOutputNames
            End Get
        End Property

        'No condition locations are set by this post-processor
        Public ReadOnly Property setConditionLocations() As Integer()
            Get
                ' Nothing signals that no condition locations apply.
                Return Nothing
            End Get
        End Property

        'No condition names are set by this post-processor
        Public ReadOnly Property setConditionNameList() As String()
            Get
                ' Nothing signals that no condition names apply.
                Return Nothing
            End Get
        End Property

    End Class

End Module
