' Runs an external simulation from a command script and gathers its output files as real matrices.
' On the first call, getRealMatrix clears old output from a data\FileExchange folder beside the
' script and sorts the model inputs by data type. On every call, it writes each group of inputs
' through the CreateCITI helpers and runs the script. It then waits for a dummy.txt marker and
' reads each output file, using a list of file names that is built once and reused. Post_Run_ICCAP
' holds the run state and the constant menus, extensions and descriptions that a host reads
' through properties.
Imports System.Threading
Imports Agilent.SA.Vsa.Interfaces
Imports VB = Microsoft.VisualBasic
Imports System.IO

Partial Public Module PostProcessorModule
    Partial Public Class Post_Run_ADS_Improved
        Implements ICloneable
        ' A shallow copy: the copies share the host session (MATLAB) and the file names found on the first run.
        Public Function Clone() As Object Implements ICloneable.Clone
            ' MemberwiseClone copies value fields such as myFirst and myFirst2 at their current
            ' state, so a clone made after the first run skips the setup and reuses the arrays it
            ' shares with the original.
            Return Me.MemberwiseClone()
        End Function

        ''' <summary>
        ''' Returns one matrix per simulator output file, in the order of myADSFileNames. On any
        ''' fatal error it sets MechanismList1.ErrorReport and FatalError and returns a one-element
        ''' array holding the placeholder m1Matrix. MultipleModelInput must keep the same order and
        ''' count on every call, because the Inputs_* index arrays are built only on the first call.
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As Complex_Number_Class.MechanismList, ByVal MultipleModelInput() As Object) As Object()
            ' m1Matrix is a 1x1 matrix holding two double-quote characters, and it is the single
            ' result returned on every early error exit.
            Dim myRealMatrixList() As Object,
            m1Matrix As New Complex_Number_Class.RealMatrix(1, 1, Chr(34) & Chr(34)),
            myFrequencyList As Complex_Number_Class.RealMatrix = MechanismList1.FrequencyList

            ' Output extensions are compared after lower-casing and removing "_binary", so
            ' "run.S2P_binary" matches ".s2p".
            Dim myADSExtensionList() As String = GetADSOutputExtensions()

            Dim IsQuerying As Boolean

            ' Setup runs once per instance: the script name and folder are fixed here, and later
            ' calls reuse the counts and indices computed below.
            If myFirst Then
                myFirst = False
                myADSFileName = myTextBoxContents
                ' Any text shorter than five characters is rejected before a directory name is
                ' derived from it.
                If myADSFileName.Length < 5 Then
                    MechanismList1.ErrorReport = "Could not find filename in definition string"
                    MechanismList1.FatalError = True
                    Return ToArray(m1Matrix)
                End If
                ' For example, "C:\w\run.cmd" gives the exchange folder "C:\w\data\FileExchange".
                myADSPath = System.IO.Path.GetDirectoryName(myADSFileName) & "\data\FileExchange" 'make sure all files in .\data\FileExchange are deleted

                'Delete all files in "FileExchange", start clean
                If Not My.Computer.FileSystem.FileExists(myADSPath) Then
                    My.Computer.FileSystem.CreateDirectory(myADSPath) ' Create directory if it does not exists
                End If
                ' Only top-level files whose extension matches the output list are removed, so
                ' input files with other extensions survive.
                Dim ADSTempFiles As System.Collections.ObjectModel.ReadOnlyCollection(Of String) = My.Computer.FileSystem.GetFiles(myADSPath, Microsoft.VisualBasic.FileIO.SearchOption.SearchTopLevelOnly, "*.*")
                If ADSTempFiles.Count > 0 Then
                    For Each currentFile As String In ADSTempFiles 'Remove all previous temp files
                        For jtestADSExtension = 0 To myADSExtensionList.Count - 1
                            If System.IO.Path.GetExtension(currentFile).ToLower.Replace("_binary", "") = myADSExtensionList(jtestADSExtension) Then
                                If My.Computer.FileSystem.FileExists(currentFile) Then
                                    ' Files are deleted permanently (Mono's DeleteFile with options fails on them).
                                    My.Computer.FileSystem.DeleteFile(currentFile)
                                End If
                            End If
                        Next
                    Next
                End If
                ' The counters are reset before classifying, so each Inputs_* array ends up
                ' exactly Count_* long.
                Count_w1p = 0
                Count_complex = 0
                Count_s1p = 0
                Count_w2p = 0
                Count_s2p = 0
                Count_s4p = 0
                Count_variables = 0
                ' Each input is sorted by its DataType with "_binary" stripped. An input whose
                ' DataType is Nothing or unlisted joins no group. For example, DataTypes ".s2p",
                ' ".w1p", ".s2p" give Inputs_s2p = {0, 2} and Inputs_w1p = {1}.
                Count_all = MultipleModelInput.Count
                For i = 0 To Count_all - 1
                    Dim Mat1 As Complex_Number_Class.RealMatrix = MultipleModelInput(i).getSParams(MechanismList1)
                    If Not IsNothing(Mat1.DataType) Then
                        Select Case Mat1.DataType.Replace("_binary", "").ToLower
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
                Next i
            End If

            ' From here the code runs on every call: fresh parameters are fetched for each stored
            ' index, and each group is handed to its writer in one call.
            If Count_s1p > 0 Then
                Dim Mat1_s1p(0 To Count_s1p - 1) As Complex_Number_Class.RealMatrix
                For i = 0 To Count_s1p - 1
                    Dim Mat1 As Complex_Number_Class.RealMatrix = MultipleModelInput(Inputs_s1p(i)).getSParams(MechanismList1)
                    Mat1_s1p(i) = Mat1
                Next
                ' Every count is passed along with the .s1p group, so the writer can see how many
                ' inputs of each port type exist.
                CreateCITI(Mat1_s1p, myFrequencyList, ".s1p", myADSPath, Count_s1p, Count_s2p, Count_s4p, Count_w1p, Count_w2p)
            End If

            If Count_s2p > 0 Then
                Dim Mat1_s2p(0 To Count_s2p - 1) As Complex_Number_Class.RealMatrix
                For i = 0 To Count_s2p - 1
                    Dim Mat1 As Complex_Number_Class.RealMatrix = MultipleModelInput(Inputs_s2p(i)).getSParams(MechanismList1)
                    ' AddDC is applied only to the .s2p, .w1p and .w2p groups, before the matrix
                    ' is stored for writing.
                    AddDC(Mat1, MultipleModelInput(Inputs_s2p(i)), MechanismList1)
                    Mat1_s2p(i) = Mat1
                Next
                CreateCITI(Mat1_s2p, myFrequencyList, ".s2p", myADSPath, Count_s1p, Count_s2p, Count_s4p, Count_w1p, Count_w2p)
            End If

            If Count_s4p > 0 Then
                Dim Mat1_s4p(0 To Count_s4p - 1) As Complex_Number_Class.RealMatrix
                For i = 0 To Count_s4p - 1
                    Dim Mat1 As Complex_Number_Class.RealMatrix = MultipleModelInput(Inputs_s4p(i)).getSParams(MechanismList1)
                    Mat1_s4p(i) = Mat1
                Next
                CreateCITI(Mat1_s4p, myFrequencyList, ".s4p", myADSPath, Count_s1p, Count_s2p, Count_s4p, Count_w1p, Count_w2p)
            End If

            If Count_complex > 0 Then
                Dim Mat1_complex(0 To Count_complex - 1) As Complex_Number_Class.RealMatrix
                For i = 0 To Count_complex - 1
                    Dim Mat1 As Complex_Number_Class.RealMatrix = MultipleModelInput(Inputs_complex(i)).getSParams(MechanismList1)
                    Mat1_complex(i) = Mat1
                Next
                CreateCITIforComplex(Mat1_complex, myFrequencyList, ".complex", myADSPath, Count_complex)
            End If

            If Count_w1p > 0 Then
                Dim Mat1_w1p(0 To Count_w1p - 1) As Complex_Number_Class.RealMatrix
                For i = 0 To Count_w1p - 1
                    Dim Mat1 As Complex_Number_Class.RealMatrix = MultipleModelInput(Inputs_w1p(i)).getSParams(MechanismList1)
                    AddDC(Mat1, MultipleModelInput(Inputs_w1p(i)), MechanismList1)
                    Mat1_w1p(i) = Mat1
                Next
                CreateCITI(Mat1_w1p, myFrequencyList, ".w1p", myADSPath, Count_s1p, Count_s2p, Count_s4p, Count_w1p, Count_w2p)
            End If

            If Count_w2p > 0 Then
                Dim Mat1_w2p(0 To Count_w2p - 1) As Complex_Number_Class.RealMatrix
                For i = 0 To Count_w2p - 1
                    Dim Mat1 As Complex_Number_Class.RealMatrix = MultipleModelInput(Inputs_w2p(i)).getSParams(MechanismList1)
                    AddDC(Mat1, MultipleModelInput(Inputs_w2p(i)), MechanismList1)
                    Mat1_w2p(i) = Mat1
                Next
                CreateCITI(Mat1_w2p, myFrequencyList, ".w2p", myADSPath, Count_s1p, Count_s2p, Count_s4p, Count_w1p, Count_w2p)
            End If

            If Count_variables > 0 Then
                Dim Mat1_variables(0 To Count_variables - 1) As Complex_Number_Class.RealMatrix
                For i = 0 To Count_variables - 1
                    Dim Mat1 As Complex_Number_Class.RealMatrix = MultipleModelInput(Inputs_variables(i)).getSParams(MechanismList1)
                    Mat1_variables(i) = Mat1
                Next
                ' The first list's row count is the reference. A mismatch shows a message box and
                ' ends the run before any .variables file is written.
                Dim Mat1_variables_NRows As Integer = Mat1_variables(0).NRows
                If Count_variables > 1 Then
                    For i = 0 To Count_variables - 1
                        If Mat1_variables_NRows <> Mat1_variables(i).NRows Then
                            MsgBox("Error: All variable lists must be of the same length!", MsgBoxStyle.Critical, "Run ADS Improved")
                            MechanismList1.ErrorReport = "All variable lists must be of the same length"
                            MechanismList1.FatalError = True
                            Return ToArray(m1Matrix)
                        End If
                    Next
                End If
                CreateCITIfromVAR(Mat1_variables, Mat1_variables_NRows, ".variables", myADSPath, Count_variables)
            End If

            ' A marker left by an earlier run is removed first, so the wait below only succeeds
            ' once this run writes a new one.
            If System.IO.File.Exists(myADSPath & "\dummy.txt") Then
                System.IO.File.Delete(myADSPath & "\dummy.txt")
            End If

            IsQuerying = False
            ' The script named in the text box is launched minimized without focus.
            Shell(myTextBoxContents, AppWinStyle.MinimizedNoFocus, True, 10000)
            ' Shell waits at most 10 s for the script to exit. After that, the dummy.txt marker,
            ' checked every 100 ms, is what shows that the simulator's output is ready to read.
            ' Without the marker after 1000 s the run stops with an error.
            Dim ADSWaitEnd As Date = Now.AddMilliseconds(1000000)
            ' The loop leaves as soon as the marker appears or the deadline passes, so a run can
            ' end up to 100 ms after the marker is written.
            Do While IsQuerying = False And Now < ADSWaitEnd
                IsQuerying = System.IO.File.Exists(myADSPath & "\dummy.txt")
                Thread.Sleep(100)
            Loop 'Now we have run ADS, and it wrote a dummy file to the FileExchange directory
            If IsQuerying = False Then
                MechanismList1.ErrorReport = "ADS wrote no dummy.txt within 1000 s"
                MechanismList1.FatalError = True
                Return ToArray(m1Matrix)
            End If

            ' Only pull-down values 0 or -1 (the default before setPullDownSelections) run
            ' CloseADS.cmd. It lives in the script's folder, for example "C:\w\CloseADS.cmd".
            If (myPullDownSelection1 <= 0) Then
                Dim myADSCloseCommand As String = System.IO.Path.GetDirectoryName(myTextBoxContents) & "\CloseADS.cmd"
                Thread.Sleep(100)
                Shell(myADSCloseCommand, AppWinStyle.MinimizedNoFocus, True, 10000)
            End If

            ' Short pauses with a forced collection separate the simulator run from listing and
            ' reading its output.
            Thread.Sleep(50)
            GC.Collect()
            Thread.Sleep(50)

            ' The list of output files is built only on the first call. Later calls re-read the
            ' same names, so files that appear afterwards are not picked up.
            If myFirst2 Then
                myFirst2 = False
                Dim ADSFiles As System.Collections.ObjectModel.ReadOnlyCollection(Of String) = My.Computer.FileSystem.GetFiles(myADSPath, Microsoft.VisualBasic.FileIO.SearchOption.SearchTopLevelOnly, "*.*")
                ' The array is sized for every file in the folder, but matches are packed from
                ' index 0 by NFiles. Slots past NFiles stay empty and are never read.
                ReDim myADSFileNames(ADSFiles.Count - 1)
                Dim j As Integer = 0
                For Each currentFile As String In ADSFiles
                    myADSFileNames(j) = ""
                    j += 1

                    For jtestADSExtension = 0 To myADSExtensionList.Count - 1 'Find out if this file is an ADS output
                        If System.IO.Path.GetExtension(currentFile).ToLower.Replace("_binary", "") = myADSExtensionList(jtestADSExtension) Then
                            ' Files whose base name contains "muf2ads" in any letter case are left
                            ' out of the result list even when their extension matches.
                            If InStr(System.IO.Path.GetFileNameWithoutExtension(currentFile).ToLower, "muf2ads") = 0 Then
                                myADSFileNames(NFiles) = currentFile
                                NFiles += 1
                            End If
                        End If
                    Next
                Next
                If NFiles <= 0 Then
                    MechanismList1.ErrorReport = "Could not find any files created by ADS"
                    MechanismList1.FatalError = True
                    Return ToArray(m1Matrix)
                End If
            End If

            ' NFiles is positive here, because the first call returns early when no file was
            ' found.
            ReDim myRealMatrixList(0 To NFiles - 1)

            For i = 0 To NFiles - 1
                myRealMatrixList(i) = New Complex_Number_Class.RealMatrix(1, 1, Chr(34) & Chr(34))
                Dim mycurrentFile As String = myADSFileNames(i)
                ' A missing file sets a fatal error but does not stop the loop, so its slot keeps
                ' the 1x1 placeholder and the other files are still read.
                If My.Computer.FileSystem.FileExists(mycurrentFile) Then
                    myRealMatrixList(i).Read(mycurrentFile)
                Else
                    MechanismList1.ErrorReport = "Could not find the ADS file " & mycurrentFile
                    MechanismList1.FatalError = True
                End If
            Next
            Return myRealMatrixList
        End Function

    End Class 'Post_Run_ADS_Improved


    Partial Public Class Post_Run_ICCAP

        ''' <summary>
        ''' Pull-down selections stay at -1 until setPullDownSelections assigns them.
        ''' </summary>
        Private myPullDownSelection1 As Integer = -1
        Private myPullDownSelection2 As Integer = -1
        Private myPullDownSelection3 As Integer = -1
        Private myTextBoxContents As String = ""
        Private myExtension As String = ""
        Private myADSFileName As String = ""
        Private myADSPath As String = ""
        Private myICCAPPath As String = ""
        Private myICCAPFileName As String = ""
        Private myMDIFFileName As String = ""
        ''' <summary>
        ''' Both flags start True and are turned off the first time their setup block runs.
        ''' </summary>
        Private myFirst As Boolean = True
        Private myFirst2 As Boolean = True
        ''' <summary>
        ''' myADSFileNames is filled from index 0, and NFiles counts how many of its entries are
        ''' valid.
        ''' </summary>
        Private myADSFileNames() As String 'Index: how many files, string: the files
        Private NFiles As Integer = 0
        ''' <summary>
        ''' Each Count_* holds how many inputs of one data type were found, and it is also the
        ''' length of the matching Inputs_* array.
        ''' </summary>
        Private Count_w1p As Integer = 0
        Private Count_complex As Integer = 0
        Private Count_s1p As Integer = 0
        Private Count_w2p As Integer = 0
        Private Count_s2p As Integer = 0
        Private Count_s4p As Integer = 0
        Private Count_variables As Integer = 0
        Private Count_all As Integer = 0
        ''' <summary>
        ''' Each entry is a position in the MultipleModelInput array, not in a folder.
        ''' </summary>
        Private Inputs_w1p() As Integer 'Index: how many files, integer value for where in directory
        Private Inputs_complex() As Integer 'Index: how many files, integer value for where in directory
        Private Inputs_s1p() As Integer 'Index: how many files, integer value for where in directory
        Private Inputs_w2p() As Integer 'Index: how many files, integer value for where in directory
        Private Inputs_s2p() As Integer 'Index: how many files, integer value for where in directory
        Private Inputs_s4p() As Integer 'Index: how many files, integer value for where in directory
        Private Inputs_variables() As Integer 'Index: how many files, integer value for where in directory

        ''' <summary>
        ''' A True value here means every measurement is delivered together in a single call.
        ''' </summary>
        Public ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return True
            End Get
        End Property

        Public ReadOnly Property getMultipleMeasurements() As String
            Get
                Return ("Drop all of the data files that ADS will use here")
            End Get
        End Property

        Public ReadOnly Property getTextBoxDescription() As String
            Get
                ' The semicolon-separated labels match the three parts the text box expects: a
                ' simulator command file, a second command file and an MDIF file name.
                Return ("ADS file;ICCAP file;MDIF file") 'separate different output options by ";"
            End Get
        End Property

        Public WriteOnly Property setTextBoxContents As String
            Set(ByVal value As String)
                myTextBoxContents = value
            End Set
        End Property

        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                ' There is one flag per pull-down menu, and none of the three asks for a reset.
                Return {False, False, False}
            End Get
        End Property

        ''' <summary>
        ''' Five entries: one wave-parameter matrix, plus a calibration matrix and switch terms for
        ''' each of the two temperatures.
        ''' </summary>
        Public ReadOnly Property getNameList() As String()
            Get
                Dim NewNameList(0 To 4) As String
                NewNameList(0) = "ICCAP wave-parameter calibration matrix (.s4p)"
                NewNameList(1) = "ICCAP S-parameter calibration matrix T=25C (.s4p)"
                NewNameList(2) = "ICCAP S-parameter switch terms T=25C (.s2p)"
                NewNameList(3) = "ICCAP S-parameter calibration matrix T=85C (.s4p)"
                NewNameList(4) = "ICCAP S-parameter switch terms T=85C (.s2p)"
                Return NewNameList
            End Get
        End Property

        ''' <summary>
        ''' Thirteen accepted input extensions. This list is separate from GetADSOutputExtensions,
        ''' which lists the output files.
        ''' </summary>
        Public ReadOnly Property SetFileExtensions() As String()
            Get
                Dim NewNameList(0 To 12) As String
                NewNameList(0) = ".meas"
                NewNameList(1) = ".model"
                NewNameList(2) = ".cascade"
                NewNameList(3) = ".meas_archive"
                NewNameList(4) = ".complex"
                NewNameList(5) = ".switch"
                NewNameList(6) = ".w1p"
                NewNameList(7) = ".w2p"
                NewNameList(8) = ".s1p"
                NewNameList(9) = ".s2p"
                NewNameList(10) = ".variables"
                NewNameList(11) = ".s4p"
                NewNameList(12) = ".parameter"
                Return NewNameList
            End Get
        End Property

        Public ReadOnly Property setFrequencyList() As Integer
            Get
                Return 1
            End Get
        End Property

        Public ReadOnly Property setTimeList() As Integer
            Get
                Return (-1)
            End Get
        End Property

        ''' <summary>
        ''' Index 0 is the only option that closes the simulator after each run. Indices 1 and 2
        ''' both skip the close step in getRealMatrix.
        ''' </summary>
        Public ReadOnly Property getPullDownList1() As String()
            Get
                Dim myPullDownList1(0 To 2) As String
                myPullDownList1(0) = "Call CloseADS.cmd after each iteration (Slow, run full ADS program, Dummy.txt created in ADS)"
                myPullDownList1(1) = "Don't call CloseADS.cmd (Fast, run netlist.log, Dummy.txt created in ADS.cmd)"
                myPullDownList1(2) = "Don't call ADS at all."
                Return myPullDownList1
            End Get
        End Property

        ''' <summary>
        ''' Returns seven fixed output category names.
        ''' </summary>
        Private Function GetADSOutputFileNames() As String()
            Return New String() {"Current", "Voltage", "Wave", "Power", "Model", "Measurement", "Transistor"}
        End Function

        Public ReadOnly Property getPullDownList2() As String()
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' The loop fills the last four slots in pairs. i = 1 sets index 6 to ".s1p" and index 7 to
        ''' ".w1p", and i = 2 sets index 8 to ".s2p" and index 9 to ".w2p".
        ''' </summary>
        Private Function GetADSOutputExtensions() As String()
            Dim myExtensionList(0 To 9) As String
            myExtensionList(0) = ".waveform"
            myExtensionList(1) = ".variables"
            myExtensionList(2) = ".complex"
            myExtensionList(3) = ".power"
            myExtensionList(4) = ".voltage"
            myExtensionList(5) = ".current"
            For i As Integer = 1 To 2
                myExtensionList(6 + 2 * (i - 1)) = ".s" & i.ToString & "p"
                myExtensionList(7 + 2 * (i - 1)) = ".w" & i.ToString & "p"
            Next
            Return myExtensionList
        End Function

        Public ReadOnly Property getPullDownList3() As String()
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' The array must hold at least three values, because indices 0 to 2 are read without a
        ''' length check.
        ''' </summary>
        Public WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal value As Integer())
                myPullDownSelection1 = value(0)
                myPullDownSelection2 = value(1)
                myPullDownSelection3 = value(2)
            End Set
        End Property

        ''' <summary>
        ''' There are eight lines, and index 6 is left as Nothing.
        ''' </summary>
        Public ReadOnly Property getDescription() As String()
            Get
                Dim myDescription(0 To 7) As String
                myDescription(0) = "This post processor first calls ICCAP to develop a model and save it to disk, then calls ADS to evaluate the model."
                myDescription(1) = "The post processor puts the ADS results in .citi files for ADS to read. The post processor also creates copies of .snp files that ADS can read in directly."
                myDescription(2) = "The default frequency list is determined from scattering-parameter calibration. You may want to suppress interpolation to allow different simulations to be run on different grids. This requires care as running calculations on different frequency grids may cause the program to crash."
                myDescription(3) = "ADS and ICCAP should not be loaded before you start the post processor. "
                myDescription(4) = "In the text box enter ADS .cmd file in the ADS _wrk directory, a semicolon, the ICCAP .cmd file in the ICCAP directory, a semicolon, and the file name of the .MDIF file that ICCAP will create. "
                myDescription(5) = "The .mdm files should be placed in subdirectories of _wrk/ICCAP. The .mdm files at T=85C should have _Temp2 in the path so that they are corrected with the calibration coefficients taken at T=85C. "
                myDescription(6) = Nothing
                myDescription(7) = "Written by Jane Doe and John Roe."
                Return myDescription
            End Get
        End Property

        ''' <summary>
        ''' Results are reported with the ".variables" extension.
        ''' </summary>
        Public ReadOnly Property getResultExtension() As String
            Get
                Return (".variables")
            End Get
        End Property

        Public ReadOnly Property getTitle() As String
            Get
                Return "ICCAP postprocessor"
            End Get
        End Property

        Public ReadOnly Property setConditionLocations() As Integer()
            Get
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property setConditionNameList() As String()
            Get
                Return Nothing
            End Get
        End Property

    End Class 'Post_Run_ICCAP


End Module
