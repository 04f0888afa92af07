Option Explicit On
Imports System.IO
Imports Complex_Number_Class

Partial Public Module PostProcessorModule

    Partial Public Class Post_Run_ICCAP

        ''' <summary>
        ''' Returns an array for MUF. On a fatal path or file error it returns the 1x1 MyMatrix and
        ''' sets ErrorReport and FatalError. When myPullDownSelection1 is 2 it returns only the
        ''' ICCAP variables. Otherwise it returns the NFiles ADS results followed by the ICCAP
        ''' variables.
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As MechanismList, ByVal MultipleModelInput() As Object) As Object()

            Dim MyMatrix As New RealMatrix(1, 1, "")
            Dim NewRealMatrix1 As RealMatrix
            Dim NewRealMatrix2 As RealMatrix
            Dim NewRealMatrix3 As RealMatrix
            Dim NewRealMatrix4 As RealMatrix
            Dim NewRealMatrix5 As RealMatrix
            Dim NewRealMatrix6 As RealMatrix
            Dim ADSoutputExtensions() As String

            'First determine the model'sADS S-Params
            NewRealMatrix1 = MultipleModelInput(0).getSParams(MechanismList1)
            ADSoutputExtensions = GetADSOutputExtensions()

            ' Path parsing, the directory cleanup and the grouping of inputs by type run only on
            ' the first call. Later calls reuse the stored paths, Count_* values and Inputs_*
            ' index arrays, so they must see the same MultipleModelInput layout.
            If myFirst Then
                myFirst = False

                'Interpret the paths of the ADS and ICCAP models on each line of the POST-PROCESSOR field. The path for ADS is required; the path of ICCAP is optional.
                'If only the ADS path is present, then the ICCAP path is automatically set to blank.
                'If both paths are present and separated by a semicolon on the first line of the form, then the ICCAP path is set to the second path (after the semicolon.)
                'If both paths are present on separate lines in the form, then the ICCAP path is set to the second line of the form.

                Dim strpaths() As String
                ' Only semicolons separate the paths.
                strpaths = myTextBoxContents.Split(CChar(";"))
                ' A first part shorter than 5 characters counts as no file name.
                If strpaths(0).Length < 5 Then
                    MechanismList1.ErrorReport = "Could not find filename in definition string"
                    MechanismList1.FatalError = True
                    Return ToArray(MyMatrix)
                End If

                ' Example with one path "C:\Sim\run.cmd": the ADS exchange folder is
                ' C:\Sim\data\FileExchange, the ICCAP script is C:\Sim\ICCAP\RunICCAP.cmd and the
                ' MDIF file is C:\Sim\ICCAP\HBT_Modeling.mdif. A second part replaces the ICCAP
                ' script path, and a third part replaces the MDIF path. More than three parts is
                ' fatal.
                Select Case strpaths.Length
                    Case 1
                        myADSFileName = myTextBoxContents.Trim
                        myADSPath = Path.GetDirectoryName(myADSFileName) & "\data\FileExchange"
                        myICCAPPath = Path.GetDirectoryName(myADSFileName) & "\ICCAP"
                        myICCAPFileName = myICCAPPath & "\RunICCAP.cmd"
                        myMDIFFileName = myICCAPPath & "\HBT_Modeling.mdif"
                    Case 2
                        myADSFileName = strpaths(0).Trim
                        myADSPath = Path.GetDirectoryName(myADSFileName) & "\data\FileExchange"
                        myICCAPFileName = strpaths(1).Trim
                        myICCAPPath = Path.GetDirectoryName(myICCAPFileName)
                        myMDIFFileName = myICCAPPath & "\HBT_Modeling.mdif"
                    Case 3
                        myADSFileName = strpaths(0).Trim
                        myADSPath = Path.GetDirectoryName(myADSFileName) & "\data\FileExchange"
                        myICCAPFileName = strpaths(1).Trim
                        myICCAPPath = Path.GetDirectoryName(myICCAPFileName)
                        myMDIFFileName = strpaths(2).Trim
                    Case Else
                        MechanismList1.ErrorReport = "String with post processor paths incorrect!"
                        MechanismList1.FatalError = True
                        Return ToArray(MyMatrix)
                End Select

                If Not My.Computer.FileSystem.FileExists(myADSPath) Then
                    My.Computer.FileSystem.CreateDirectory(myADSPath)
                End If

                If myPullDownSelection1 < 2 Then
                    'myPulldownSelection1 indicates the type of file that ICCAP should return: 
                    'Value 0, 1, and 2 == ICCAP returns parameters in a .variables file to the current instance of ADS. 
                    'It is important to carefully distinguish file formats. In particular; Don't overwrite the .complex and .variables files used as input (which may also be done by multiple effects.)

                    'First delete ADS files in the EM\data directory
                    Dim Files As collections.ObjectModel.ReadOnlyCollection(Of String)
                    Files = My.Computer.FileSystem.GetFiles(myADSPath, FileIO.SearchOption.SearchTopLevelOnly, "*.*")
                    If Files.Count > 0 Then
                        For Each filname As String In Files
                            For i As Integer = 0 To ADSoutputExtensions.Count - 1
                                ' The "_binary" suffix is stripped, so ".s2p_binary" matches
                                ' ".s2p". Because the extension is lowercased, only lowercase
                                ' entries with a leading dot in ADSoutputExtensions can match.
                                If Path.GetExtension(filname).ToLower.Replace("_binary", "") = ADSoutputExtensions(i) Then
                                    If My.Computer.FileSystem.FileExists(filname) Then
                                        ' Matching files are deleted permanently, as in the
                                        ' cleanup before the ADS run.
                                        My.Computer.FileSystem.DeleteFile(filname)
                                    End If
                                End If
                            Next
                        Next
                    End If

                    'OK. We've made it this far. Now initialize the counting variables so we know what types of files to transfer from ADS to ICCAP.
                    Count_w1p = 0
                    Count_complex = 0
                    Count_s1p = 0
                    Count_w2p = 0
                    Count_s2p = 0
                    Count_s4p = 0
                    Count_variables = 0
                    Count_all = MultipleModelInput.Count

                    ' Inputs_* arrays hold positions in MultipleModelInput, not matrices.
                    ' getSParams is called again on every pass further down, so each run exports
                    ' the current data for the same inputs.
                    For i As Integer = 0 To Count_all - 1
                        NewRealMatrix1 = MultipleModelInput(i).getSParams(MechanismList1)
                        ' Inputs with no DataType, or with a type not listed below, belong to no
                        ' group and are never exported.
                        If Not IsNothing(NewRealMatrix1.DataType) Then
                            Select Case NewRealMatrix1.DataType.Replace("_binary", "").ToLower
                                Case ".s1p"
                                    Count_s1p += 1
                                    ReDim Preserve Inputs_s1p(0 To Count_s1p - 1)
                                    Inputs_s1p(Count_s1p - 1) = i
                                Case ".s2p"
                                    Count_s2p += 1
                                    ReDim Preserve Inputs_s2p(0 To Count_s2p - 1)
                                    Inputs_s2p(Count_s2p - 1) = i
                                Case ".s4p"
                                    Count_s4p += 1
                                    ReDim Preserve Inputs_s4p(0 To Count_s4p - 1)
                                    Inputs_s4p(Count_s4p - 1) = i
                                Case ".w1p"
                                    Count_w1p += 1
                                    ReDim Preserve Inputs_w1p(0 To Count_w1p - 1)
                                    Inputs_w1p(Count_w1p - 1) = i
                                Case ".complex"
                                    Count_complex += 1
                                    ReDim Preserve Inputs_complex(0 To Count_complex - 1)
                                    Inputs_complex(Count_complex - 1) = i
                                Case ".w2p"
                                    Count_w2p += 1
                                    ReDim Preserve Inputs_w2p(0 To Count_w2p - 1)
                                    Inputs_w2p(Count_w2p - 1) = i
                                Case ".variables"
                                    Count_variables += 1
                                    ReDim Preserve Inputs_variables(0 To Count_variables - 1)
                                    Inputs_variables(Count_variables - 1) = i
                            End Select
                        End If
                    Next
                End If
            End If

            'Find the real Part of the ADS S-Params
            NewRealMatrix1 = MechValues(0).getSParams(MechanismList1)
            NewRealMatrix2 = MechValues(1).getSParams(MechanismList1)
            NewRealMatrix3 = MechValues(2).getSParams(MechanismList1)
            NewRealMatrix4 = MechValues(3).getSParams(MechanismList1)
            NewRealMatrix5 = MechValues(4).getSParams(MechanismList1)

            'Get the ICCAP modeling file names 

            Dim Files2 As collections.ObjectModel.ReadOnlyCollection(Of String)
            Files2 = My.Computer.FileSystem.GetFiles(myICCAPPath, FileIO.SearchOption.SearchAllSubDirectories, "*.mdm")
            For Each FileName As String In Files2
                Dim ParentPath As String = Path.GetDirectoryName(FileName)
                Dim Base As String = Path.GetFileNameWithoutExtension(FileName)
                Dim Extension As String = Path.GetExtension(FileName)

                ' Files directly in the ICCAP folder and files already named "_calibrated" are
                ' skipped. This keeps a rerun from producing "_calibrated_calibrated" copies. The
                ' "_calibrated" test is case-sensitive.
                If ParentPath.ToLower <> myICCAPPath.ToLower And InStr(Base, "_calibrated") = 0 And Extension.ToLower = ".mdm" Then
                    Dim NewMDM As String = ParentPath & "\" & Base & "_calibrated" & Extension
                    ' Folders whose path contains "_temp2\" get matrices 4 and 5; all others get 2
                    ' and 3. ParentPath has no trailing backslash, so a folder named "..._temp2"
                    ' matches only for files in its subfolders.
                    If InStr(ParentPath.ToLower, "_temp2" & "\") > 0 Then
                        UpdateMDM(FileName, NewMDM, NewRealMatrix4, NewRealMatrix5, MechanismList1)
                    Else
                        UpdateMDM(FileName, NewMDM, NewRealMatrix2, NewRealMatrix3, MechanismList1)
                    End If
                End If
            Next

            ' A measured row with no matching calibration frequency refuses the run before ICCAP.
            If MechanismList1.FatalError Then Return ToArray(MyMatrix)

            'now run ICCAP
            If System.IO.File.Exists(myICCAPPath & "\iccap_out.variables") Then
                System.IO.File.Delete(myICCAPPath & "\iccap_out.variables")
            End If

            If System.IO.File.Exists(myICCAPPath & "\iccap_done.txt") Then
                System.IO.File.Delete(myICCAPPath & "\iccap_done.txt")
            End If

            ' Shell blocks until the command exits or 1000000 ms (about 16.7 minutes) pass. The
            ' loops below then wait for the result files in either case.
            Shell(myICCAPFileName, AppWinStyle.MinimizedNoFocus, True, 1000000)

            Dim ICCAP_Done As Boolean = False

            ' Each wait loop ends when its file appears; without both files after 1000 s the run
            ' stops with an error. The output file is awaited first, then the done marker, then a
            ' further 500 ms.
            Dim ICCAPWaitEnd As Date = Now.AddMilliseconds(1000000)
            While ICCAP_Done = False And Now < ICCAPWaitEnd
                ICCAP_Done = System.IO.File.Exists(myICCAPPath & "\iccap_out.variables")
                System.Threading.Thread.Sleep(100)
            End While

            ICCAP_Done = False

            While ICCAP_Done = False And Now < ICCAPWaitEnd
                ICCAP_Done = System.IO.File.Exists(myICCAPPath & "\iccap_done.txt")
                System.Threading.Thread.Sleep(100)
            End While
            If ICCAP_Done = False Then
                MechanismList1.ErrorReport = "IC-CAP wrote no iccap_done.txt within 1000 s"
                MechanismList1.FatalError = True
                Return ToArray(MyMatrix)
            End If

            System.Threading.Thread.Sleep(500)

            'Now import the variables from the iccap output file
            NewRealMatrix1 = New RealMatrix(5, 2, ".variables")

            NewRealMatrix1.Read(myICCAPPath & "\iccap_out.variables", Nothing)

            Dim myText As String

            If My.Computer.FileSystem.FileExists(myMDIFFileName) Then
                myText = My.Computer.FileSystem.ReadAllText(myMDIFFileName)

                'Remove the "hbt." prefix from variable names in the mdif file, if it exists. 

                myText = myText.Replace("hbt.", "")
                My.Computer.FileSystem.WriteAllText(myMDIFFileName, myText, False)

                'Modify the content of the mdif file, which primarily includes the variables parameter that is read by ADS (dependent on number of iterations)
                Dim nextline As Integer = 0
                Dim Text1 As String
                Dim Text2 As String
                Dim NewMdifName As String = Path.GetDirectoryName(myMDIFFileName) & "\" & Path.GetFileNameWithoutExtension(myMDIFFileName) & "_Complete" & Path.GetExtension(myMDIFFileName)

                'Find the end of the Rem line, which is the end of line 1
                If InStr(myText, "REM Model") = 1 Then
                    nextline = InStr(myText, vbCrLf)
                End If

                'Copy the first line to Text1 and the remainder of the mdif file to Text2

                Text1 = Left(myText, nextline)
                Text2 = Mid(myText, nextline + 1)

                ' On initialization the _Complete file is written only if it does not exist yet;
                ' an existing one is left unchanged. On later passes only Text2 is appended, after
                ' an index header: MCindx takes Pointer for Monte Carlo runs, and CVindx takes it
                ' otherwise.
                If MechanismList1.InitializeFlag Then
                    'The file 'HBT_modeling_Complete' is created new and the Text1 and Text2 parts of the file are written.
                    If Not FileIO.FileSystem.FileExists(NewMdifName) Then
                        My.Computer.FileSystem.WriteAllText(NewMdifName, Text1 & vbCrLf & vbCrLf & "VAR MCindx(1) = 0" & vbCrLf & "VAR CVindx(1) = 0" & vbCrLf & vbCrLf, False)
                        My.Computer.FileSystem.WriteAllText(NewMdifName, Text2, True)
                    End If
                ElseIf MechanismList1.IsMonteCarloSimulation Then
                    'The file 'HBT_modeling_Complete' already exists. The Text1 part of the file is appended to it and the assignment of the MC indext (variable list index) is written to it.
                    My.Computer.FileSystem.WriteAllText(NewMdifName, vbCrLf & vbCrLf & "VAR MCindx(1) = " & MechanismList1.Pointer.ToString & vbCrLf & "VAR CVindx(1) = 0" & vbCrLf & vbCrLf, True)
                    My.Computer.FileSystem.WriteAllText(NewMdifName, Text2, True)
                Else
                    My.Computer.FileSystem.WriteAllText(NewMdifName, vbCrLf & vbCrLf & "VAR MCindx(1) = 0" & vbCrLf & "VAR CVindx(1) = " & MechanismList1.Pointer.ToString & vbCrLf & vbCrLf, True)
                    My.Computer.FileSystem.WriteAllText(NewMdifName, Text2, True)
                End If

            End If
            ' With selection 2 the ADS job is never run, and the exported S-parameter groups are
            ' not needed.
            If myPullDownSelection1 = 2 Then

                'Now return the RealMatrix 'NewRealMatrix1'; it contains the variables to be passed back to MUF
                Return ToArray(NewRealMatrix1)

            Else

                ' The next set of operations involves transferring S-Params from 
                ' ADS, to the EM directory. The operations are necessary because, 
                ' in ADS writing an output file with the same name as an input file 
                ' will incorrectly cause ADS to read the output file as incoming.
                ' To solve this problem, in this simulation, a directory with two sets of files 
                ' must be used.

                'The first task, though, is to delete the target files, first deleting the older ones with 
                'the extension used by ADS for this data type, and then deleting the old ICCAP input file.

                'If no ICCAP read-in file is obtained with this execution of ADS, then look for and delete an older one.

                Dim Files5 As collections.ObjectModel.ReadOnlyCollection(Of String)
                ' Every top-level file in the exchange folder is deleted permanently, including
                ' earlier ADS results and dummy.txt. After this, the folder holds only what is
                ' written below.
                Files5 = My.Computer.FileSystem.GetFiles(myADSPath, FileIO.SearchOption.SearchTopLevelOnly, "*.*")
                For Each Filename As String In Files5
                    My.Computer.FileSystem.DeleteFile(Filename)
                Next


                If Count_s1p > 0 Then
                    'Put all the s1p objects into a one-dimensional array and then give the array to CreateCITI

                    Dim Objectmatrix() As RealMatrix
                    ReDim Objectmatrix(0 To Count_s1p - 1)
                    For i As Integer = 0 To Count_s1p - 1
                        NewRealMatrix6 = MultipleModelInput(Inputs_s1p(i)).getSParams(MechanismList1)
                        Objectmatrix(i) = NewRealMatrix6
                    Next
                    ' Every CreateCITI call receives all group counts and the ICCAP variables in
                    ' NewRealMatrix1, whichever group it writes.
                    CreateCITI(Objectmatrix, NewRealMatrix1, ".s1p", myADSPath, Count_s1p, Count_s2p, Count_s4p, Count_w1p, Count_w2p)
                End If

                If Count_s2p > 0 Then
                    'Put all the s2p objects into a one-dimensional matrix and then give the array to CreateCITI
                    'The AddDC subroutine remomves the offset, if any, for each 4-port and 2-port s-parameter file when we are dealing
                    ' with differential amplifier circuits.


                    Dim Objectmatrix() As RealMatrix
                    ReDim Objectmatrix(0 To Count_s2p - 1)
                    For i As Integer = 0 To Count_s2p - 1
                        NewRealMatrix6 = MultipleModelInput(Inputs_s2p(i)).getSParams(MechanismList1)
                        ' AddDC is applied only to the .s2p, .w1p and .w2p groups, not to .s1p or
                        ' .s4p.
                        AddDC(NewRealMatrix6, MultipleModelInput(Inputs_s2p(i)), MechanismList1)
                        Objectmatrix(i) = NewRealMatrix6
                    Next
                    CreateCITI(Objectmatrix, NewRealMatrix1, ".s2p", myADSPath, Count_s1p, Count_s2p, Count_s4p, Count_w1p, Count_w2p)
                End If

                If Count_s4p > 0 Then
                    'Put all the s4p objects into a one-dimensional matrix and then give the array to CreateCITI
                    Dim Objectmatrix() As RealMatrix
                    ReDim Objectmatrix(0 To Count_s4p - 1)
                    For i As Integer = 0 To Count_s4p - 1
                        NewRealMatrix6 = MultipleModelInput(Inputs_s4p(i)).getSParams(MechanismList1)
                        Objectmatrix(i) = NewRealMatrix6
                    Next
                    CreateCITI(Objectmatrix, NewRealMatrix1, ".s4p", myADSPath, Count_s1p, Count_s2p, Count_s4p, Count_w1p, Count_w2p)

                End If

                If Count_complex > 0 Then
                    'Create the .complex file using a matrix of s2p-type objects
                    Dim Objectmatrix() As RealMatrix
                    ReDim Objectmatrix(0 To Count_complex - 1)
                    For i As Integer = 0 To Count_complex - 1
                        NewRealMatrix6 = MultipleModelInput(Inputs_complex(i)).getSParams(MechanismList1)
                        Objectmatrix(i) = NewRealMatrix6
                    Next
                    CreateCITIforComplex(Objectmatrix, NewRealMatrix1, ".complex", myADSPath, Count_complex)
                End If

                If Count_w1p > 0 Then
                    'Create the .w1p file using a matrix of s1p-type objects
                    Dim Objectmatrix() As RealMatrix
                    ReDim Objectmatrix(0 To Count_w1p - 1)
                    For i As Integer = 0 To Count_w1p - 1
                        NewRealMatrix6 = MultipleModelInput(Inputs_w1p(i)).getSParams(MechanismList1)
                        'The AddDC subroutine adds a grouund node for each 1-port s-parameter file when we are dealing
                        'with differential amplifier circuits.
                        AddDC(NewRealMatrix6, MultipleModelInput(Inputs_w1p(i)), MechanismList1)
                        Objectmatrix(i) = NewRealMatrix6
                    Next
                    CreateCITI(Objectmatrix, NewRealMatrix1, ".w1p", myADSPath, Count_s1p, Count_s2p, Count_s4p, Count_w1p, Count_w2p)
                End If

                If Count_w2p > 0 Then
                    'Create the .w2p file using a matrix of s2p-type objects
                    Dim Objectmatrix() As RealMatrix
                    ReDim Objectmatrix(0 To Count_w2p - 1)
                    For i As Integer = 0 To Count_w2p - 1
                        NewRealMatrix6 = MultipleModelInput(Inputs_w2p(i)).getSParams(MechanismList1)
                        'The AddDC subroutine adds a grouund node for each 1-port s-parameter file when we are dealing
                        'with differential amplifier circuits.
                        AddDC(NewRealMatrix6, MultipleModelInput(Inputs_w2p(i)), MechanismList1)
                        Objectmatrix(i) = NewRealMatrix6
                    Next
                    CreateCITI(Objectmatrix, NewRealMatrix1, ".w2p", myADSPath, Count_s1p, Count_s2p, Count_s4p, Count_w1p, Count_w2p)
                End If

                If Count_variables > 0 Then
                    'Create the .variables file using a matrix of single row variables. 
                    Dim nvariables As Integer
                    Dim Objectmatrix() As RealMatrix
                    ReDim Objectmatrix(0 To Count_variables - 1)
                    For i As Integer = 0 To Count_variables - 1
                        NewRealMatrix6 = MultipleModelInput(Inputs_variables(i)).getSParams(MechanismList1)
                        Objectmatrix(i) = NewRealMatrix6
                    Next

                    ' The row count of the first list is passed to CreateCITIfromVAR for all
                    ' lists.
                    nvariables = Objectmatrix(0).NRows
                    'Now check that the number of rows is the same in all the variables files. If not, quit. 
                    If Count_variables > 1 Then
                        For i As Integer = 0 To Count_variables - 1
                            If nvariables <> Objectmatrix(i).NRows Then
                                MsgBox("Error: All variable lists must be of the same length!", MsgBoxStyle.Critical, "Run ADS Improved")
                            End If
                        Next
                    End If
                    CreateCITIfromVAR(Objectmatrix, nvariables, ".variables", myADSPath, Count_variables)
                End If

                'Delete the file with the extension used by this type of data

                If System.IO.File.Exists(myADSPath & "\" & "dummy.txt") Then
                    System.IO.File.Delete(myADSPath & "\" & "dummy.txt")
                End If

                'Execute ADS
                Dim ADS_Done As Boolean = False

                ' Shell waits at most 10000 ms. The loop below then waits for dummy.txt for at most
                ' 1000 s, after which the run stops with an error.
                Shell(myADSFileName, AppWinStyle.MinimizedNoFocus, True, 10000)

                'Delay further operations until the ADS job is done writing the files back to the EM directory
                Dim ADSWaitEnd As Date = Now.AddMilliseconds(1000000)
                While ADS_Done = False And Now < ADSWaitEnd
                    ADS_Done = System.IO.File.Exists(myADSPath & "\" & "dummy.txt")
                    System.Threading.Thread.Sleep(100)
                End While
                If ADS_Done = False Then
                    MechanismList1.ErrorReport = "ADS wrote no dummy.txt within 1000 s"
                    MechanismList1.FatalError = True
                    Return ToArray(MyMatrix)
                End If

                ' With selection 0 or less, ADS is closed through CloseADS.cmd in the ADS script
                ' folder; with selection 1 it is left running.
                If myPullDownSelection1 <= 0 Then
                    ' If we are not keeping the ADS op sim running with the completed sim file
                    ' then close the ADS cmd procedure.
                    Dim filCloseADS As String = Path.GetDirectoryName(myADSFileName) & "\" & "CloseADS.cmd"

                    System.Threading.Thread.Sleep(100)

                    Shell(filCloseADS, AppWinStyle.MinimizedNoFocus, True, 10000)
                End If

                'Delay subsequent operations to be safe
                System.Threading.Thread.Sleep(50)

                System.GC.Collect()
                'Delay subsequent operations to be safe
                System.Threading.Thread.Sleep(50)


                ' The list of ADS result files is built only once, and NFiles keeps its value
                ' across calls. Later runs must produce files with the same names. Names
                ' containing "muf2ads" are skipped. Entries past NFiles stay empty strings.
                If myFirst2 Then
                    myFirst2 = False
                    ' Because it is possible to have multiple files in the EM directory with the same extension in the myADSFileNames extension, 
                    ' we need to select for the file with the ADS type extensuion that is most recent 'NFiles' and read only the files with the NFiles extension.

                    Dim Files4 As collections.ObjectModel.ReadOnlyCollection(Of String)
                    Files4 = My.Computer.FileSystem.GetFiles(myADSPath, FileIO.SearchOption.SearchTopLevelOnly, "*.*")
                    ReDim myADSFileNames(0 To Files4.Count - 1)
                    Dim count As Integer = 0
                    For Each filename As String In Files4
                        myADSFileNames(count) = ""
                        count += 1
                        For i As Integer = 0 To ADSoutputExtensions.Count - 1
                            If Path.GetExtension(filename).ToLower.Replace("_binary", "") = ADSoutputExtensions(i) Then
                                If InStr(Path.GetFileNameWithoutExtension(filename).ToLower, "muf2ads") = 0 Then
                                    myADSFileNames(NFiles) = filename
                                    NFiles += 1
                                End If
                            End If
                        Next
                    Next
                    If NFiles <= 0 Then
                        MechanismList1.ErrorReport = "Could not find any files created by ADS"
                        MechanismList1.FatalError = True
                        Return ToArray(MyMatrix)
                    End If

                End If

                ' Initialize the M-matrix. Each element of the M-matrix will be a real S-Param matrix in ADS polar format. 
                Dim MyMatrix2(0 To NFiles) As Object

                'Place the ICCAP S-Params matrix 'NewRealMatrix1' in the last position of the MyMatrix M-matrix;
                MyMatrix2(NFiles) = NewRealMatrix1

                'Now read the ADS file associated with this instance of the circuit. This is done in a loop since several ADS sim outputs
                'could be read back each pass through the loop. All of the S-Params are put into the 'MyMatrix' M-matrix. 

                For Index As Integer = 0 To NFiles - 1
                    MyMatrix2(Index) = New RealMatrix(1, 1, "")
                    Dim File As String = myADSFileNames(Index)
                    ' A missing file sets FatalError but the loop goes on; that element stays an
                    ' empty 1x1 matrix.
                    If My.Computer.FileSystem.FileExists(File) Then
                        MyMatrix2(Index).Read(File)
                    Else
                        MechanismList1.ErrorReport = "Could not find the ADS file " & File
                        MechanismList1.FatalError = True
                    End If
                Next
                'Return the M-Matrix to MUF
                Return MyMatrix2

            End If

        End Function

    End Class


End Module
