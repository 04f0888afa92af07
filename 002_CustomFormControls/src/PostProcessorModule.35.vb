Imports System.Collections.ObjectModel

Partial Public Module PostProcessorModule

    Partial Public Class Post_MatLab
        Implements ICloneable
        ' A shallow copy: the copies share the host session (MATLAB) and the file names found on the first run.
        Public Function Clone() As Object Implements ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function
        ' Post processor user does not need to modify the Dictionary starting the class
        'Dictionary's used to keep track of the mechanisms after having been send to excitation and measurement output modules
        'These have to be outside the class and not in the class to survive through the FOR loop

        'Variables local to this post processor.  Beware of variable name collisions.
        Dim myPullDownSelection1 As Integer
        Dim myPullDownSelection2 As Integer
        Dim myPullDownSelection3 As Integer
        Dim myTextBoxContents As String
        ''' <summary>
        ''' These extensions are used to recognize result files after a MATLAB run. The list is
        ''' filled during getRealMatrix setup.
        ''' </summary>
        Dim FileExtensions As String()   'Extensions to watch for when running MatLab
        Dim myMatLabFileName As String
        Dim myMatLabPath As String
        ''' <summary>
        ''' While this is True, the next getRealMatrix call writes the programs and input lists and
        ''' runs the initialization script, then clears it.
        ''' </summary>
        Private myFirst As Boolean = True
        ''' <summary>
        ''' The automation session is created once and kept in this field. Every call sends its
        ''' Execute commands to the same MATLAB session that ran the initialization script.
        ''' </summary>
        Dim myMatLab As MLApp.MLApp
        ''' <summary>
        ''' While this is True, the next getRealMatrix call scans for MATLAB output files and caches
        ''' them, then clears it.
        ''' </summary>
        Dim myFirst2 As Boolean = True
        Dim myADSFileNames As String()
        ''' <summary>
        ''' This counts the recognized result files and is also the next free slot in
        ''' myADSFileNames. It sets how many results getRealMatrix returns.
        ''' </summary>
        Dim NFiles As Integer

        ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                ' Each call hands MATLAB one item of the multiple-input list (MatLabMatrix0).
                Return False
            End Get
        End Property
        ReadOnly Property getMultipleMeasurements() As String
            Get
                Return "Multiple-input file list"
            End Get
        End Property
        ReadOnly Property getTextBoxDescription() As String
            Get
                ' The programs come in through the first two inputs; the text box is not read.
                Return ""
            End Get
        End Property

        WriteOnly Property setTextBoxContents() As String
            Set(ByVal Value As String)
                'The text inside the current textbox is returned as a string.  The return
                'is equal to an empty string "" if the textbox is empty
                myTextBoxContents = Value
            End Set
        End Property

        ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                ' There is one flag per pull-down menu, always three.
                Return {False, False, False}
                'Returns a vector of booleans of dimension three.  For each pull down menu,
                'if the post processor wants to clear the text inside the text box after 
                'the pull down selection is changed return true, otherwise return false.
                '(My Post Processor returns false for all pull down menus.)
            End Get
        End Property

        ReadOnly Property getNameList() As String()
            Get
                ' The port order fixes the MechValues indexes used in getRealMatrix. Index 0 is
                ' the initialization program, index 1 is the main program, and indexes 2 to 11 are
                ' inputs 1 to 10.
                Return {"MatLab initialization program (.m)", "MatLab program (.m)", "MatLab input 1", "MatLab input 2", "MatLab input 3", "MatLab input 4", "MatLab input 5", "MatLab input 6", "MatLab input 7", "MatLab input 8", "MatLab input 9", "MatLab input 10"}
                'getNameList returns a vector of strings of size max(#input ports, #output ports).  These
                'entries are used to name the input and output ports on the diagram form on the module.
                'They should be the same as the port names in the .net file (or in the comment lines in 
                'the subnetwork .ckt file -- see the WireCutter for an example).
            End Get
        End Property
        ReadOnly Property SetFileExtensions() As String()
            Get
                Dim i As Integer
                ' The upper bound 14 + 2 * 16 = 46 gives 47 slots. Slots 0 to 14 hold the fixed
                ' extensions and slots 15 to 46 hold the 16 pairs filled below.
                Dim myExtensions(14 + 2 * 16) As String
                myExtensions(0) = ".parameter"
                myExtensions(1) = ".meas"
                myExtensions(2) = ".model"
                myExtensions(3) = ".cascade"
                myExtensions(4) = ".sumofparameters"
                myExtensions(5) = ".waveform"
                myExtensions(6) = ".meas_archive"
                myExtensions(7) = ".model_archive"
                myExtensions(8) = ".cascade_archive"
                myExtensions(9) = ".sumofparameters_archive"
                myExtensions(10) = ".waveform_archive"
                myExtensions(11) = ".variables"
                myExtensions(12) = ".variables_archive"
                myExtensions(13) = ".complex"
                myExtensions(14) = ".m"
                ' Each i fills one pair of slots. For example, i = 1 gives slot 15 = ".s1p" and
                ' slot 16 = ".w1p", and i = 16 gives slot 45 = ".s16p" and slot 46 = ".w16p".
                For i = 1 To 16
                    myExtensions(15 + 2 * (i - 1)) = ".s" & i.ToString & "p"
                    myExtensions(16 + 2 * (i - 1)) = ".w" & i.ToString & "p"
                Next
                Return myExtensions
            End Get
        End Property
        ReadOnly Property setFrequencyList() As Integer
            Get
                ' This maps the pull-down index onto the request code. Selection 0 gives -2 and
                ' selection 1 gives -1. From selection 2 ("MatLab input 1") on, the code is the
                ' input's index in getNameList, so "MatLab input 1" gives 2. Any selection below
                ' 0 is clamped to -2.
                Dim result As Integer = myPullDownSelection1
                If result < 2 Then result = result - 2
                If result < -2 Then result = -2
                Return result
                'This post processor will ask Excitation and Output modules for a frequency list
                'selected by the integer result.
                ' _frequencyList == 0 means the post processor is asking for the first frequency list given
                'to the post processor in the multiple input list.
                ' _frequencyList == 1 means the post processor is asking for a default frequency list given
                'by the first wave file that is sent to the optimizer.
                ' _frequencyList > 1 means the post processor is asking for default the frequency list of
                ' the corresponding .bbl or .is2 file given to the optimizer.
                'My post processor will default to asking for the multiple input list
                'since the post processor returns false in the following function *** getResetOnPullDownSelect ***
            End Get
        End Property
        'This post processor will ask the Excitation and Output modules for a time list,
        'which the Excitation and Output modules will loop over to produce their output
        'objects (e.g., .w1p arrays).
        'Returning -1 in the following function instructs the Excitation and Output modules
        'to loop over the multiple input list.
        'Returning >=0 instructs the modules to loop over a list of default frequency lists or
        'default time lists returned in the next few functions.
        'My post processor will default to asking for the multiple input list
        'since the post processor returns false in the preceding function.
        ReadOnly Property setTimeList() As Integer
            Get
                ' -1 makes the Excitation and Output modules loop over the multiple input list.
                Return -1
            End Get
        End Property
        ReadOnly Property getPullDownList1() As String()
            Get
                ' The position of each entry is the pull-down index that setFrequencyList shifts
                ' by 2.
                Return {"Multiple-input list sets default frequencies", "Run>Set frequencies pull-down sets default frequencies", "MatLab input 1 sets default frequencies", "MatLab input 2 sets default frequencies", "MatLab input 3 sets default frequencies", "MatLab input 4 sets default frequencies", "MatLab input 5 sets default frequencies", "MatLab input 6 sets default frequencies", "MatLab input 7 sets default frequencies", "MatLab input 8 sets default frequencies", "MatLab input 9 sets default frequencies", "MatLab input 10 sets default frequencies"}
                'There are three pull down menus.  This function returns a vector of three
                'vectors, one for each string to put in each pull down menu.  If a vector
                'is of dimension zero, i.e., {}, no pull down menu is shown.
            End Get
        End Property
        ReadOnly Property getPullDownList2() As String()
            Get
                Return Nothing
            End Get
        End Property
        Private Function GetMatLabOutputExtensions() As String()
            'This function should not be over-ridden by child classes.
            Dim i As Integer
            'Returns a vector of tokens enumerating the spaces of possible outputs of this module
            Dim myExtensions(2 + 2 * 16) As String
            myExtensions(0) = ".waveform"
            myExtensions(1) = ".variables"
            myExtensions(2) = ".complex"
            ' The array bound is 2 + 2 * 16 = 34, so there are 35 slots. For example, i = 1 fills
            ' slots 3 and 4 with ".s1p" and ".w1p", and i = 16 fills slots 33 and 34 with ".s16p"
            ' and ".w16p".
            For i = 1 To 16
                myExtensions(3 + 2 * (i - 1)) = ".s" & i.ToString & "p"
                myExtensions(4 + 2 * (i - 1)) = ".w" & i.ToString & "p"
            Next
            Return myExtensions
        End Function
        ReadOnly Property GetOutputNames() As String()
            Get
                Dim i As Integer
                ' myADSFileNames must already be assigned. In this class that only happens during
                ' the output scan in getRealMatrix, so this property cannot be read before the
                ' first getRealMatrix call.
                Dim OutputNames(myADSFileNames.Count - 1) As String
                For i = 0 To myADSFileNames.Count - 1
                    OutputNames(i) = ""
                    If myADSFileNames(i) <> "" Then
                        ' The extension's dot becomes an underscore after a leading backslash. For
                        ' example, C:\x\MatLabMatrixOutput1.s2p_binary becomes
                        ' \MatLabMatrixOutput1_s2p_binary.
                        OutputNames(i) = "\" & IO.Path.GetFileNameWithoutExtension(myADSFileNames(i)) & IO.Path.GetExtension(myADSFileNames(i)).Replace(".", "_")
                    End If
                Next
                Return OutputNames
            End Get
        End Property
        ReadOnly Property getPullDownList3() As String()
            Get
                Return Nothing
            End Get
        End Property
        WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal Value As Integer())

                ' Value must hold at least three elements, one per pull-down menu. A shorter array
                ' or Nothing throws here.
                myPullDownSelection1 = Value(0)
                myPullDownSelection2 = Value(1)
                myPullDownSelection3 = Value(2)
                'The integers in the vector Value represent the zero-based
                'selected strings in each of the pull down menus.
                'for example, myPullDownSelection1 1 means string #2 of three selected
                'strings is being selected.

            End Set
        End Property

        ReadOnly Property getDescription() As String()
            Get
                Return {"This post processor runs the MatLab file specified by the text input string.", "The default frequency list is determined from the multiple input list, but can be over-ridden by checking the upper pull-down menu Run>Set input frequencies (or times).", Nothing, "Written by Alex Morgan."}
            End Get
            'Returns a vector of strings to be printed when ProMenu>Help>Selected Modules Help is
            'clicked when the current module is selected.
        End Property

        ReadOnly Property getResultExtension() As String
            Get
                Return ".s2p"
            End Get
        End Property

        'Functions interact with the Graphical user interface (not the user, unless they click something or change the text in the input box).
        ReadOnly Property getTitle() As String
            Get
                Dim Title As String = "Run a MatLab program"
                'This is the largest string that can fit into the allocated window space on the form listing post
                'processor modules. The window is supposed to scroll right if the string is larger than the about
                '12 to 15 characters the window can display at one time, but it does not scroll right (a bug).
                Return Title
            End Get
        End Property

        ReadOnly Property setConditionLocations() As Integer()
            Get
                Return Nothing
                'This post processor does not group the input data into condition sets.
            End Get
        End Property
        ReadOnly Property setConditionNameList() As String()
            Get
                Return Nothing
                'This post processor does not name any condition sets.
            End Get
        End Property

        ''' <summary>
        ''' Runs one MATLAB evaluation per call. The setup block runs while myFirst is True; the
        ''' output-file scan runs while myFirst2 is True. Every call rewrites the parameter and
        ''' matrix files, runs the main program and reads back the cached list of result files.
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As Complex_Number_Class.MechanismList, ByVal MultipleModelInput() As Object) As Object()
            'Defines the function of this post processor.
            Dim EmptyResult As New Complex_Number_Class.RealMatrix(1, 1, "")
            Dim FrequencyList As Complex_Number_Class.RealMatrix
            Dim TimeList As Complex_Number_Class.RealMatrix
            Dim OutSMatrix1 As Complex_Number_Class.RealMatrix
            Dim OutWMatrix1 As Complex_Number_Class.RealMatrix
            Dim SaveDirectory As String
            Dim init As Boolean
            Dim DataDescriptor As String

            Dim Outvariables As Complex_Number_Class.RealMatrix
            Dim Inputvariables As Complex_Number_Class.RealMatrix

            Dim i, ifreq, iinput As Integer
            Dim ParameterList As Complex_Number_Class.RealMatrix
            Dim retvar() As Object
            Dim ADSFileNames As String

            'Mechanism values and multiple model input is used to allocate a matrix OutSMatrix1 of size m x 2.
            'The m rows should go down the page in order of increasing frequency.
            'Always use Mechanism values if calling the pre-processor(s).
            'Multiple model input (which always gets larger rows down the page for increasing frequency)
            'should be fed through just the first pre-processor that exists that replaces the
            'multiple model input with a real matrix.

            'Make sure these values are reset.
            If myFirst Then
                myFirst = False

                SaveDirectory = MechanismList1.SaveDirectory
                'SaveDirectory = "" means that the GUI did not set this particular mechanism with a save directory.
                'This would happen if the previous (i.e., parent) subnetwork, optimization module, or some pre processor
                'did not set a save directory.

                init = False
                ' Both Nothing and "" mean no save directory was handed down. In that case a
                ' MUF_MatLab folder inside the temp directory is used. GetTempFileName also
                ' creates an empty temporary file, and only its folder name is kept.
                init = IsNothing(SaveDirectory)
                If Not init Then init = (SaveDirectory = "")
                If init Then
                    'There are a few ways to get a .txt file.
                    'One way is to call SaveFileDialog() or OpenFileDialog() and let the user find the file.
                    'These two commands give the user more node on where they want to save the .txt file, but bother the user, so they should not be called repeatedly.

                    'Save a text file
                    'In general, if a pre processor (which gets processed before this preprocessor) or another post processor (that gets processed after this
                    'post processor) is not making a directory, then the directory should get created.
                    SaveDirectory = IO.Path.GetDirectoryName(My.Computer.FileSystem.GetTempFileName) & _
                        "\MUF_MatLab"
                End If
                If Not My.Computer.FileSystem.DirectoryExists(SaveDirectory) Then My.Computer.FileSystem.CreateDirectory(SaveDirectory)

                ' The main program is MatLabProgram.m in SaveDirectory. It is run by name after
                ' the cd, so the file name must be a valid MATLAB identifier.
                myMatLabFileName = SaveDirectory & "\MatLabProgram.m"

                'Write out the MatLab programs found in the first two mechanism values sent to this module
                Dim MatLabInitializeFileName As String = SaveDirectory & "\MatLabProgram_Initialize.m"
                ' The first two mechanism values carry the program text as bytes: index 0 is the
                ' initialization program and index 1 is the main program. This matches the first
                ' two entries of getNameList.
                Dim bMatLabInitialize() As Byte = MechValues(0).getBytes
                Dim bMatLab() As Byte = MechValues(1).getBytes
                IO.File.WriteAllBytes(MatLabInitializeFileName, bMatLabInitialize)
                IO.File.WriteAllBytes(myMatLabFileName, bMatLab)
                ' Output files are matched against the output-extension list, not against
                ' SetFileExtensions. Only .waveform, .variables, .complex, .s1p to .s16p and .w1p
                ' to .w16p results are read back.
                FileExtensions = GetMatLabOutputExtensions()

                ' The FileExchange folder holds every file passed between this class and MATLAB.
                ' Because it sits under SaveDirectory, MATLAB can reach it by a relative path.
                myMatLabPath = SaveDirectory & "\FileExchange"
                If Not My.Computer.FileSystem.DirectoryExists(myMatLabPath) Then
                    My.Computer.FileSystem.CreateDirectory(myMatLabPath)
                End If

                'Write out the input data
                FrequencyList = MechanismList1.FrequencyList
                Inputvariables = New Complex_Number_Class.RealMatrix(FrequencyList.NRows, 2, ".variables")
                FrequencyList = MechanismList1.FrequencyList
                ' Column 1 holds the 1-based row index MATLAB uses and column 2 holds the
                ' frequency. For example, three frequencies give the rows (1, f1), (2, f2) and (3,
                ' f3).
                For ifreq = 1 To FrequencyList.NRows
                    'MatLab indexing starts from 1 to N
                    Inputvariables.Element(ifreq, 1) = ifreq
                    Inputvariables.Element(ifreq, 2) = MechanismList1.FrequencyList.Element(ifreq, 1)
                Next
                Inputvariables.Write(myMatLabPath & "\InputList.variables_binary")

                'Write out the output data
                TimeList = MechanismList1.TimeList
                Outvariables = New Complex_Number_Class.RealMatrix(TimeList.NRows, 2, ".variables")
                TimeList = MechanismList1.TimeList
                ' This file has the same layout as InputList, but its column 2 holds the time list
                ' values.
                For ifreq = 1 To TimeList.NRows
                    'MatLab indexing starts from 1 to N
                    Outvariables.Element(ifreq, 1) = ifreq
                    Outvariables.Element(ifreq, 2) = MechanismList1.TimeList.Element(ifreq, 1)
                Next
                Outvariables.Write(myMatLabPath & "\SuggestedOutputList.variables_binary")

                'Call the MatLab initialization program 
                If IsNothing(myMatLab) Then myMatLab = New MLApp.MLApp()
                ' MATLAB escapes a quote inside a char literal by doubling it. For example, the
                ' folder C:\a'b becomes cd('C:\a''b'). Without the Replace the command would end
                ' early at the quote.
                myMatLab.Execute("cd('" & SaveDirectory.Replace("'", "''") & "')")
                ' MATLAB runs a script by name from its current folder, so the cd above must come
                ' first. The name is built from myMatLabFileName plus "_Initialize" and resolves
                ' to MatLabProgram_Initialize, so it must stay in step with
                ' MatLabInitializeFileName.
                myMatLab.Execute(System.IO.Path.GetFileNameWithoutExtension(myMatLabFileName) & "_Initialize")
            End If

            'Write out the input data
            ParameterList = New Complex_Number_Class.RealMatrix(10, 2, ".variables")

            For ifreq = 1 To 10
                'MatLab indexing starts from 1 to N
                ParameterList.Element(ifreq, 1) = ifreq
                If ifreq >= 1 Then
                    ' Row n takes MechValues(n + 1). For example, row 3 reads MechValues(4), which
                    ' is the port named "MatLab input 3" in getNameList. Every row from 1 to 10
                    ' reads its input.
                    OutWMatrix1 = MechValues(ifreq + 1).getSParams(MechanismList1)
                    ' With no DataType the input is a scalar, stored in column 2 of its row.
                    ' Otherwise the whole matrix is written to its own file, and that row's column
                    ' 2 is not set here.
                    If IsNothing(OutWMatrix1.DataType) Then
                        ParameterList.Element(ifreq, 2) = MechValues(ifreq + 1).MechanismValue(MechanismList1)
                    Else
                        ' Stripping "_binary" before appending it makes the suffix appear exactly
                        ' once. For example, row 5 with DataType ".s2p" or ".s2p_binary" writes
                        ' MatLabMatrix5.s2p_binary.
                        DataDescriptor = OutWMatrix1.DataType.Replace("_binary", "")
                        OutWMatrix1.Write(myMatLabPath & "\MatLabMatrix" & ifreq.ToString() & DataDescriptor & "_binary")
                    End If
                End If
            Next
            ' The MATLAB program reads the parameters from this fixed file name. Relative to
            ' MATLAB's current folder the path is FileExchange\MatLabParameters.variables_binary,
            ' because the cd above points at SaveDirectory.
            ParameterList.Write(myMatLabPath & "\MatLabParameters.variables_binary")

            ' All exchange files must be written before the main program runs below, so MATLAB
            ' reads the data for this call. MultipleModelInput(0) always goes to MatLabMatrix0,
            ' for example MatLabMatrix0.w2p_binary.
            OutSMatrix1 = MultipleModelInput(0).getSParams(MechanismList1)
            DataDescriptor = OutSMatrix1.DataType.Replace("_binary", "")
            OutSMatrix1.Write(myMatLabPath & "\MatLabMatrix0" & DataDescriptor & "_binary")

            'Run MatLab program using saved data

            myMatLab.Execute(System.IO.Path.GetFileNameWithoutExtension(myMatLabFileName))

            'Read in the result output file

            If myFirst2 Then
                myFirst2 = False
                ' Output files are found only on the pass where myFirst2 is True. Later calls
                ' reread the same cached paths, so the MATLAB program must produce the same set of
                ' MatLabMatrixOutput files with the same names on every run.
                Dim MatLabOutputFiles As ReadOnlyCollection(Of String) = My.Computer.FileSystem.GetFiles( _
                    myMatLabPath, _
                    FileIO.SearchOption.SearchTopLevelOnly, _
                    {"MatLabMatrixOutput*.*"})
                ' The array is sized for every file matching the pattern, recognized or not. With
                ' no matching files this is an empty array, and the NFiles check below reports the
                ' failure.
                ReDim myADSFileNames(MatLabOutputFiles.Count - 1)
                i = 0
                For Each NewFile As String In MatLabOutputFiles
                    myADSFileNames(i) = ""
                    i = i + 1
                    For iinput = 0 To FileExtensions.Count - 1
                        ' The extension is lowercased and compared with each allowed output
                        ' extension plus "_binary". For example, MatLabMatrixOutput1.S2P_binary
                        ' gives ".s2p_binary", which matches ".s2p". Files that match the search
                        ' pattern but have an unlisted extension are skipped.
                        If IO.Path.GetExtension(NewFile).ToLower = FileExtensions(iinput) & "_binary" Then
                            ' Recognized files are packed at the front of the array by NFiles. Any
                            ' unused slots at the end keep the "" set above, and GetOutputNames
                            ' turns those into "".
                            myADSFileNames(NFiles) = NewFile
                            NFiles = NFiles + 1
                        End If
                    Next
                Next
                ' With no recognized output the call is flagged fatal and returns only the 1 x 1
                ' empty matrix.
                If NFiles <= 0 Then
                    MechanismList1.ErrorReport = "Could not find any files created by MATLAB"
                    MechanismList1.FatalError = True
                    Return ToArray(EmptyResult)
                End If
            End If
            ' There is one result per recognized file, in the order they were packed. A file
            ' missing on a later call is reported as fatal, but its slot still holds the empty 1 x
            ' 1 matrix and the loop continues.
            ReDim retvar(NFiles - 1)
            'Defines the output object(s).
            For iinput = 0 To NFiles - 1
                retvar(iinput) = New Complex_Number_Class.RealMatrix(1, 1, "")
                ADSFileNames = myADSFileNames(iinput)
                If My.Computer.FileSystem.FileExists(ADSFileNames) Then
                    retvar(iinput).Read(ADSFileNames)
                Else
                    MechanismList1.ErrorReport = "Could not find the MATLAB file " & ADSFileNames
                    MechanismList1.FatalError = True
                End If
            Next
            'copy all disk files to volatile memory
            Return retvar
        End Function

    End Class
    Partial Public Class Post_Run_ADS_Improved
        ' Post processor user does not need to modify the Dictionary starting the class
        'Dictionary's used to keep track of the mechanisms after having been send to excitation and measurement output modules
        'These have to be outside the class and not in the class to survive through the FOR loop

        'Variables local to this post processor.  Beware of variable name collisions.
        Dim myPullDownSelection1 As Integer = -1
        Dim myPullDownSelection2 As Integer = -1
        Dim myPullDownSelection3 As Integer = -1
        Dim myTextBoxContents As String = ""
        Dim myExtension As String = ""
        Dim myADSFileName As String = ""
        Dim myADSPath As String = ""
        Private myFirst As Boolean = True
        Dim myFirst2 As Boolean = True
        Dim myADSFileNames As String()
        Dim NFiles As Integer = 0
        Dim Count_w1p As Integer = 0
        Dim Count_complex As Integer = 0
        Dim Count_s1p As Integer = 0
        Dim Count_w2p As Integer = 0
        Dim Count_s2p As Integer = 0
        Dim Count_s4p As Integer = 0
        Dim Count_variables As Integer = 0
        Dim Count_all As Integer = 0
        Dim Inputs_w1p As Integer()
        Dim Inputs_complex As Integer()
        Dim Inputs_s1p As Integer()
        Dim Inputs_w2p As Integer()
        Dim Inputs_s2p As Integer()
        Dim Inputs_s4p As Integer()
        Dim Inputs_variables As Integer()

        ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            'If True, the user defined a sub before defining getMultipleMeasurements and the GUI
            'calls this sub once.
            'If False, the user defined a function before defining getMultipleMeasurements
            'and the GUI calls this function once for each model.
            Get
                Return True
            End Get
        End Property
        ReadOnly Property getMultipleMeasurements() As String
            Get
                Return "Drop all of the data files that ADS will use here"
                'The return value is displayed in a column label of the MultipleInputs ListView
                'to let the GUI user know to put into this column an ADS data file save directory.
                'Even though ADS's .cdf file (or a specally written file named for example 
                '.wiring, .options, ...) must be written in the ADS program directory, the actual
                'dynamic link libraries are stored in the IC-CAP installation directory which the user
                'might not want to write into.
                '
                'Newer versions on ADS (the older versions worked, not sure about newer ones) do not
                'allow an ADS user to pass through the save directory to the .cdf file.  Instead, the
                'user passes this save directory through a file called .wiring in the ADS directory.
                'There does not seem to be a way to disable the file .wiring and pass the save 
                'directory through the .cdf input file instead of the .wiring file.  If somehow the
                '.wiring file is incorrect, (or the latest run, then the previous run (which had the
                'save directory written in the .wiring file) is used when ADS runs.
                '
                'The previous hack used to get around the above problems is to require the user to 
                'first drop a file into the ADS directory.  But, this would cause heartache for the 
                'GUI user to have to drop files into the protected ADS program directory.
                '
                'The solution, without changing the installation, is to allow the user to drop files
                'into a new directory, but have the __wrk directory contain a 1 line file that points
                'to the new ADS file save directory (that the GUI user has dropped files into).
            End Get
        End Property
        'getresetonpulldownselect is the same as in PostProcessor Template

        ReadOnly Property getTextBoxDescription() As String
            Get
                'This is the label above the single text box on the form letting the GUI user know what kind of input is
                'permitted in the unique text box.
                Return "ADS .cmd file in _wrk folder"
            End Get
        End Property
        WriteOnly Property setTextBoxContents() As String
            Set(ByVal Value As String)
                'The text inside the current textbox is returned as a string.  The return
                'is equal to an empty string "" if the textbox is empty
                myTextBoxContents = Value
            End Set
        End Property
        Private Function GetADSOutputFileNames() As String()
            Return {"Current", "Voltage", "Wave", "Power", "Model", "Measurement", "Transistor"}
        End Function
        ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Return {False, False, False}
                'Returns a vector of booleans of dimension three.  For each pull down menu,
                'if the post processor wants to clear the text inside the text box after 
                'the pull down selection is changed return true, otherwise return false.
                '(My Post Processor returns false for all pull down menus.)
            End Get
        End Property

        ReadOnly Property getNameList() As String()
            Get
                Return Nothing
                'getNameList returns a vector of strings of size max(#input ports, #output ports).  These
                'entries are used to name the input and output ports on the diagram form on the module.
                'They should be the same as the port names in the .net file (or in the comment lines in 
                'the subnetwork .ckt file -- see the WireCutter for an example).
            End Get
        End Property
        ReadOnly Property SetFileExtensions() As String()
            Get
                Return {".meas", ".model", ".cascade", ".meas_archive", ".complex", ".cascade_archive", ".w1p", ".w2p", ".s1p", ".s2p", ".variables", ".s4p"}
                'The file extensions of the input types are returned by the function *** SetFileExtensions ***.
            End Get
        End Property
        ReadOnly Property setFrequencyList() As Integer
            Get
                ' This is a fixed return value, unlike the MatLab post processor, where -2
                ' corresponds only to pull-down selection 0.
                Return -2
                'This post processor will ask Excitation and Output modules for a frequency list
                'selected by the integer result.
                ' _frequencyList == 0 means the post processor is asking for the first frequency list given
                'to the post processor in the multiple input list.
                ' _frequencyList == 1 means the post processor is asking for a default frequency list given
                'by the first wave file that is sent to the optimizer.
                ' _frequencyList > 1 means the post processor is asking for default the frequency list of
                ' the corresponding .bbl or .is2 file given to the optimizer.
                'My post processor will default to asking for the multiple input list
                'since the post processor returns false in the following function *** getResetOnPullDownSelect ***
            End Get
        End Property
        'This post processor will ask the Excitation and Output modules for a time list,
        'which the Excitation and Output modules will loop over to produce their output
        'objects (e.g., .w1p arrays).
        'Returning -1 in the following function instructs the Excitation and Output modules
        'to loop over the multiple input list.
        'Returning >=0 instructs the modules to loop over a list of default frequency lists or
        'default time lists returned in the next few functions.
        'My post processor will default to asking for the multiple input list
        'since the post processor returns false in the preceding function.
        ReadOnly Property setTimeList() As Integer
            Get
                Return -1
            End Get
        End Property
        ReadOnly Property getPullDownList1() As String()
            Get
                Return {"Call CloseADS.cmd after each iteration (Slow, run full ADS program, Dummy.txt created in ADS)", "Don't call CloseADS.cmd (Fast, run netlist.log, Dummy.txt created in ADS.cmd)"}
                'There are three pull down menus.  This function returns a vector of three
                'vectors, one for each string to put in each pull down menu.  If a vector
                'is of dimension zero, i.e., {}, no pull down menu is shown.
            End Get
        End Property
        Private Function GetADSOutputExtensions() As String()
            'Returns a vector of tokens enumerating the spaces of possible outputs of this module
            Dim myExtensions(5 + 2 * 2) As String
            myExtensions(0) = ".waveform"
            myExtensions(1) = ".variables"
            myExtensions(2) = ".complex"
            myExtensions(3) = ".power"
            myExtensions(4) = ".voltage"
            myExtensions(5) = ".current"
            ' The array bound is 5 + 2 * 2 = 9, so there are 10 slots. Slots 6 to 9 receive
            ' ".s1p", ".w1p", ".s2p" and ".w2p".
            For i As Integer = 1 To 2
                myExtensions(6 + 2 * (i - 1)) = ".s" & i.ToString() & "p"
                myExtensions(7 + 2 * (i - 1)) = ".w" & i.ToString() & "p"
            Next
            Return myExtensions
        End Function
        ReadOnly Property getPullDownList2() As String()
            Get
                Return Nothing
            End Get
        End Property

        ReadOnly Property getPullDownList3() As String()
            Get
                Return Nothing
            End Get
        End Property
        WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal Value As Integer())
                'The integers in the vector Value represent the zero-based
                'selected strings in each of the pull down menus.
                'for example, myPullDownSelection1 1 means string #2 of three selected
                'strings is being selected.
                myPullDownSelection1 = Value(0)
                myPullDownSelection2 = Value(1)
                myPullDownSelection3 = Value(2)
            End Set
        End Property

        ReadOnly Property getDescription() As String()
            Get
                Return {"This post processor calls ADS with the input .w1p, .w2p, .s1p, .s2p or .s4p files and instructs ADS to find a model, and then saves the model to disk.", "The post processor puts the results in .citi files for ADS to read. The post processor also creates copies of .snp files that ADS can read in directly.", "The default frequency list is determined from the first wavefile input to the post processor in the lower multiple-input list.", "ADS must be loaded and ready to run the model extraction proceedure before you start the post processor. See the help file on how to set up ADS to preform the model extraction and communicate the result back to this post processor.", Nothing, "Written by Sam Porter."}
            End Get
            'Returns a vector of strings to be printed when ProMenu>Help>Selected Modules Help is
            'clicked when the current module is selected.
        End Property

        ReadOnly Property getResultExtension() As String
            Get
                Return ".s2p"
            End Get
        End Property

        'Functions interact with the Graphical user interface (not the user, unless they click something or change the text in the input box).
        ReadOnly Property getTitle() As String
            Get
                Dim Title As String = "Improved ADS postprocessor"
                'This is the largest string that can fit into the allocated window space on the form listing post
                'processor modules. The window is supposed to scroll right if the string is larger than the about
                '12 to 15 characters the window can display at one time, but it does not scroll right (a bug).
                Return Title
            End Get
        End Property
        ReadOnly Property setConditionLocations() As Integer()
            Get
                Return Nothing
                'Condition locations refer to sets of input .s2p files in the multiple input list that
                'are to be distinguished when creating output .amp(and .pha) files for input to ADS which
                'are color coded.
                'This post processor returns a vector of upper integers one for each set of different color.
                'For example, if one is performing a temperature de-embedding of data, a condition location
                'would be the most lower integer above a string of the same color in the multiple
                'input list.  If the imput list consists of M = 10 lines of which the first four lines
                'contain the same temperature, the next four contain one temperature, and the last two
                'lines contain the same temperature, then one should return a vector of two integers.
                'The first integer in the vector should be 3 since if the post processor makes an output
                'file one needs a placeholder (that contains nothing) to replace the 0-based input line
                'number three (a temperature of some variety), so the output file knows that the next line
                'beginning with white space is the line number four .S2P file color coded as the first 
                'set of colors.  The second integer in the vector should be 7 since if the post processor
                'makes an output file one needs a placeholder (that contains nothing) to replace the 0-based
                'input line number 7 (also a temperature of some variety), so the output file knows that the
                'next line beginning with white space is the line number eight .S2P file color coded as the
                'second set (but last set in this example) of colors.
                'Note: there is no need to set a placeholder for the final set of colors but should pass the
                'index of the next set.  In this example, this would be input line reference number eight,
                'but the index of the next set is not larger than M - 1 = 9, so it is unnecessary. 
                'If the index of the next set is larger than M - 1, then don't put the upper index of
                'the next set in the list(or the code would break).
            End Get
        End Property
        ReadOnly Property setConditionNameList() As String()
            Get
                Return Nothing
                'Condition names appear in the Unterminated properties and contain a string to be printed before
                'the condition number.  The string you are reading about in this paragraph also appears in the
                'the number of ports column of the MultipleInputs listview depending on the corresponing entry in
                'setConditionLocations array.
                'The condition names correspond to the sets of colors by which the input data are grouped.
                'If the sets of colors correspond to different temperatures the name might be "TEMP" (short
                'for temperature) resulting in output file names like "YYYY--Model_Slot1_TEMP_-40.amt", etc.
                'or "ZZZZ--RAW_Data0_TEMP_25.amt," etc. where the "--" is separated out using an identical
                'number of minus signs, and the "YYYY" is replaced by coherent (to this post processor) data
                'from the parent input(s), and y is replaced by 0if the original input data is not colored.
            End Get
        End Property
        ReadOnly Property GetOutputNames() As String()
            Get
                Dim i As Integer
                ' myADSFileNames must already be assigned. Blank entries produce "" at the same
                ' position, so the output names stay aligned with the file list.
                Dim OutputNames(myADSFileNames.Count - 1) As String
                For i = 0 To myADSFileNames.Count - 1
                    OutputNames(i) = ""
                    If myADSFileNames(i) <> "" Then
                        OutputNames(i) = "\" & IO.Path.GetFileNameWithoutExtension(myADSFileNames(i)) & IO.Path.GetExtension(myADSFileNames(i)).Replace(".", "_")
                    End If
                Next
                Return OutputNames
            End Get
        End Property

    End Class

End Module
