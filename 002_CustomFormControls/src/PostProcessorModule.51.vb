' Holds post-processor classes that each describe their inputs, pull-down options and output to a
' host program, and two of them also compute a power-meter correction factor in getRealMatrix. In
' those two, the third pull-down selection picks the route. Indices 0 and 1 write the inputs as
' binary files into a working path, run a MATLAB script through an MLApp session and read back one
' output file. Index 2 or higher computes the factor row by row in VB. Each instance keeps its own
' first-pass flag, path and MATLAB session, so setPullDownSelections and setTextBoxContents must
' be called before getRealMatrix, because they feed the branch choice and the one-time MatLabInit
' call.
Imports Complex_Number_Class
Imports Microsoft.VisualBasic.Information

Partial Public Module PostProcessorModule


    ''' <summary>
    ''' Type N correction factor: it reads adapter scattering parameters, eb, k1 and a power
    ''' reading, and returns a three-column .complex matrix whose second column is the factor for
    ''' each row.
    ''' </summary>
    Public Class Post_PowerNType
        Implements ICloneable
        ' A shallow copy: the copies share the host session (MATLAB) and the file names found on the first run.
        Public Function Clone() As Object Implements ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function
        ''' <summary>
        ''' All three selections stay -1 until setPullDownSelections runs; a -1 in selection 3
        ''' passes the "&lt;= 1" test in getRealMatrix and so takes the MATLAB route.
        ''' </summary>
        Private myPullDownSelection1 As Integer = -1
        Private myPullDownSelection2 As Integer = -1
        Private myPullDownSelection3 As Integer = -1
        ''' <summary>
        ''' Not read here directly; it is handed to MatLabInit on the first MATLAB pass.
        ''' </summary>
        Private myTextBoxContents As String = ""
        Private myNoiseMechanismName As String = ""
        Private myMechanismList2 As MechanismList 'for incoming information from Noise mechanism

        ''' <summary>
        ''' Cleared only after MatLabInit returns without FatalError, so a failed initialization is
        ''' attempted again on the next call.
        ''' </summary>
        Private myFirstPass As Boolean = True 'only ask for Matlab path once
        Private myMatLabFileName As String = "" 'eventually look up name of main program
        Private myMatLabPath As String = ""     'and path to copy files
        ''' <summary>
        ''' Created on first use inside getRealMatrix and then reused by later calls of the same
        ''' instance.
        ''' </summary>
        Private myMatLab As MLApp.MLApp = Nothing 'MatLabNET Object

        ''' <summary>
        ''' These three strings are passed to MatLabInit together with the selection and text box
        ''' contents on the first MATLAB pass.
        ''' </summary>
        Private myMatLabInit As String = "" 'input code to initialize MatLab VB Object
        Private myMatLabMain As String = "" 'input code for main Matlab function
        Private myMatLabSubs As String = "" 'input code for Matlab subroutines

        ' Enter the information specific to this noise calibration 
        ' processor here: 

        Public ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return False
            End Get
        End Property
        Public ReadOnly Property setFrequencyList() As Integer
            Get
                ' 3 is the position in getNameList of the first data input, which getRealMatrix
                ' reads as MechValues(3).
                Return 3 'first input
            End Get
        End Property
        Public ReadOnly Property setTimeList() As Integer
            Get
                Return -1 'no such list
            End Get
        End Property
        Public ReadOnly Property getMultipleMeasurements() As String
            Get
                Return ""
            End Get
        End Property
        Public ReadOnly Property getTextBoxDescription() As String
            Get
                Return ""
            End Get
        End Property
        Public WriteOnly Property setTextBoxContents() As String
            Set(ByVal Value As String)
                myTextBoxContents = Value
            End Set
        End Property
        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                ' One flag per pull-down list, all False, in the same order as getPullDownList1 to
                ' 3.
                Return New Boolean() {False, False, False}
            End Get
        End Property
        Public ReadOnly Property getNameList() As String()
            Get
                ' Entries 0 to 2 name the MATLAB code inputs; entries 3 to 6 are read positionally
                ' by getRealMatrix as MechValues(3) to MechValues(6), so reordering here means
                ' reordering there too.
                Dim Names(6) As String
                Names(0) = "MatLab initialization program (.m)"
                Names(1) = "MatLab main program (.m)" 'enter file names
                Names(2) = "MatLab subroutines (.zip)" 'that would hold the
                Names(3) = "Adapter scattering parameters (.s2p)"
                Names(4) = "eb (.complex)"
                Names(5) = "k1 (.complex)"
                Names(6) = "Prf (.wnp, .power)"
                Return Names
            End Get
        End Property
        Public ReadOnly Property SetFileExtensions() As String()
            Get
                ' Eight accepted input extensions; the code inputs use .m and .zip, and the power
                ' input may be .power.
                Dim Extension(7) As String
                Extension(0) = ".meas"
                Extension(1) = ".complex"
                Extension(2) = ".parameter"
                Extension(3) = ".sumofparameters"
                Extension(4) = ".s2p"
                Extension(5) = ".m"
                Extension(6) = ".zip"
                Extension(7) = ".power"
                Return Extension
            End Get
        End Property
        Public ReadOnly Property getPullDownList1() As String()
            Get

                Return Nothing
            End Get
        End Property

        Public ReadOnly Property getPullDownList2() As String()
            Get

                Return Nothing
            End Get
        End Property
        Public ReadOnly Property getPullDownList3() As String()
            Get
                ' Index 0 or 1 sends the calculation to MATLAB; index 2 runs the VB loop in
                ' getRealMatrix.
                Dim PullDownList(2) As String
                PullDownList(0) = "Use stored MatLab code"
                PullDownList(1) = "Use passed MatLab code"
                PullDownList(2) = "Use simplified VB code"
                Return PullDownList
            End Get
        End Property
        Public WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal Value() As Integer)
                ' The array must hold at least three elements, or indexing Value(2) throws.
                myPullDownSelection1 = Value(0)
                myPullDownSelection2 = Value(1)
                myPullDownSelection3 = Value(2)
            End Set
        End Property
        Public ReadOnly Property getDescription() As String()        'description
            Get
                ' Slots 1 and 3 are left Nothing, giving blank lines between the filled ones.
                Dim Str(4) As String
                Str(0) = "This post processor calculates the correction factor g for the Type N power meter."
                Str(2) = "The default frequency list is determined from eb. Here the real parts correspond to the on voltages and the imaginary parts (i.e. 5 columns total)."
                Str(4) = "Written by Jordan Pike."
                Return Str
            End Get
        End Property
        Public ReadOnly Property getResultExtension() As String
            Get
                Return ".complex"
            End Get
        End Property
        Public ReadOnly Property getTitle() As String
            Get
                Return "Calculate the correction factor g of the type N power meter"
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
        ''' <summary>
        ''' Returns the correction-factor matrix wrapped by ToArray; on a MATLAB initialization
        ''' failure it returns the 1x1 error matrix instead and leaves the message in
        ''' MechanismList1.
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As MechanismList, ByVal MultipleModelInput() As Object) As Object()
            Dim Vincident As RealMatrix = MechValues(3).getSParams(MechanismList1)
            Dim eb As RealMatrix = MechValues(4).getSParams(MechanismList1)
            Dim k1 As RealMatrix = MechValues(5).getSParams(MechanismList1)
            Dim Watts As RealMatrix = MechValues(6).getSParams(MechanismList1)

            ' Place code here that returns the array of matrices
            ' to be stored for future reading.  Typically, there
            ' is only one matrix stored.  Let me know if you need
            ' to return an s-parameter instead.

            Dim Eff As New RealMatrix(eb.NRows, 3, ".complex")
            Eff.Vector(1) = eb.Vector(1)

            ' WattsM holds the power input in Watts in column 2, with column 3 zeroed so the value
            ' is purely real.
            Dim WattsM As New RealMatrix(Watts.NRows, 3, ".complex") ' go from my power format to their format
            For iFreq As Integer = 1 To Watts.NRows
                ' A .power input is scaled by 1/1000, so 250 becomes 0.25. Any other type is taken
                ' as a complex pair whose squared magnitude is divided by 100, so columns 3 and 4
                ' give (9 + 16) / 100 = 0.25.
                If Watts.DataType = ".power" Then ' go from dBm to Watts
                    WattsM.Element(iFreq, 2) = (1.0 / 1000.0) * Watts.Element(iFreq, 2)
                Else ' go from mag^2+ang^2 to Watts
                    WattsM.Element(iFreq, 2) = (1.0 / 100.0) * (Watts.Element(iFreq, 2) * Watts.Element(iFreq, 2) + Watts.Element(iFreq, 3) * Watts.Element(iFreq, 3))
                End If
                WattsM.Element(iFreq, 1) = Watts.Element(iFreq, 1)
                WattsM.Element(iFreq, 3) = 0
            Next

            ' A placeholder 1x1 matrix returned only when MatLabInit reports a fatal error.
            Dim ErrorReportRealMatrix As New RealMatrix(1, 1, "")
            Dim MatLabDir As String
            MatLabDir = "" 'empty so far
            ' Selections 0 and 1 (and the unset -1) use MATLAB; 2 uses the VB formula below.
            If myPullDownSelection3 <= 1 Then 'send to or call from Matlab

                If myFirstPass Then 'run initialization routine
                    ' Runs only on the first MATLAB pass; it receives the code strings, the
                    ' selection and the text box, and supplies the file name, path and directory
                    ' used below.
                    MatLabInit(MechanismList1, MechValues, myMatLabInit, myMatLabMain, _
                    myMatLabSubs, myPullDownSelection3, myTextBoxContents, myMatLabFileName, myMatLabPath, MatLabDir)
                    ' Returns before anything is written, leaving myFirstPass True so the next
                    ' call tries again.
                    If MechanismList1.FatalError Then Return ToArray(ErrorReportRealMatrix)
                    myFirstPass = False
                End If

                'Matlab write files to read
                Vincident.Write(myMatLabPath & "\AdapterSParams.s2p_binary") 'scattering parameters
                eb.Write(myMatLabPath & "\eb.complex_binary") 'power measurement
                k1.Write(myMatLabPath & "\k1.complex_binary") 'power measurement
                WattsM.Write(myMatLabPath & "\PrfWatts.complex_binary") 'power measurement

                'Matlab parameters
                StoreParametersForMatLab(MechanismList1, MechValues, myMatLabPath)

                'call Matlab routine to calculate frequency response
                Try
                    If IsNothing(myMatLab) Then
                        myMatLab = New MLApp.MLApp
                    End If
                    ' MatLabDir starts empty on every call, and MatLabInit is the only call shown
                    ' that receives it. Doubling single quotes keeps the path inside the MATLAB
                    ' string literal, so a path such as C:\a'b becomes cd('C:\a''b').
                    myMatLab.Execute("cd('" & Replace(MatLabDir, "'", "''") & "')")
                    ' The script is invoked by name alone, so a main file called calc.m runs as
                    ' calc.
                    myMatLab.Execute(System.IO.Path.GetFileNameWithoutExtension(myMatLabFileName))
                Catch ex As Exception
                    MechanismList1.FatalError = True
                    MechanismList1.ErrorReport = "MatLab Error: Check license."
                End Try

                ' The script must write Eff.complex_binary into myMatLabPath; Read then loads it
                ' into Eff.
                Dim OutputFileName As String = myMatLabPath & "\Eff.complex_binary"
                If My.Computer.FileSystem.FileExists(OutputFileName) Then
                    Eff.Read(OutputFileName)
                Else
                    MechanismList1.ErrorReport = "Could not find the MATLAB file " & OutputFileName
                    MechanismList1.FatalError = True
                End If

            Else

                ' Loops over eb's rows and indexes Vincident, k1 and WattsM by the same row, so
                ' those inputs need at least as many rows as eb.
                For iFreq As Integer = 1 To eb.NRows

                    ' Half of (1 plus half the sum of squares of columns 4 to 7 of the adapter
                    ' matrix). With all four at 0 this gives 0.5, and with each at 0.5 it gives
                    ' 0.5 * (1 + 0.5) = 0.75.
                    Dim m As Double = 0.5 * (1 + 0.5 * (Vincident.Element(iFreq, 4) * Vincident.Element(iFreq, 4) + _
                        Vincident.Element(iFreq, 5) * Vincident.Element(iFreq, 5) + _
                        Vincident.Element(iFreq, 6) * Vincident.Element(iFreq, 6) + _
                        Vincident.Element(iFreq, 7) * Vincident.Element(iFreq, 7)))
                    ' Adds eb divided by k1 times the power in Watts: with eb 2, k1 4 and 0.25 W
                    ' the term is 2, so m goes from 0.5 to 2.5.
                    m += eb.Element(iFreq, 2) / (k1.Element(iFreq, 2) * WattsM.Element(iFreq, 2))
                    Eff.Element(iFreq, 2) = m

                Next

            End If

            Dim Result(0) As Object ' now read resulting file
            ' Result is replaced by the array ToArray builds from Eff, and that array is what the
            ' caller stores.
            Result = ToArray(Eff)
            Return Result

        End Function
    End Class
    '------------------------------------------------------------------------------


'------------------------------------------------------------------------------------------
    Public Class Post_PowerEffRWG
        Implements ICloneable
        ' A shallow copy: the copies share the host session (MATLAB) and the file names found on the first run.
        Public Function Clone() As Object Implements ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function
        Private myPullDownSelection1 As Integer = -1
        Private myPullDownSelection2 As Integer = -1
        Private myPullDownSelection3 As Integer = -1
        Private myTextBoxContents As String = ""
        Private myNoiseMechanismName As String = ""
        Private myMechanismList2 As MechanismList 'for incoming information from Noise mechanism

        Private myFirstPass As Boolean = True 'only ask for Matlab path once
        Private myMatLabFileName As String = "" 'eventually look up name of main program
        Private myMatLabPath As String = ""     'and path to copy files
        Private myFirst As Boolean = True 'extract dst_ccce and set up k_complex on first pass only
        Private myMatLab As MLApp.MLApp = Nothing 'MatLabNET Object

        Private myMatLabInit As String = "" 'input code to initialize Matlab VB Object
        Private myMatLabMain As String = "" 'input code for main Matlab function
        Private myMatLabSubs As String = "" 'input code for Matlab subroutines

        ' Enter the information specific to this noise calibration 
        ' processor here: 

        Public ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return False
            End Get
        End Property
        Public ReadOnly Property setFrequencyList() As Integer
            Get
                Return 3 'first input
            End Get
        End Property
        Public ReadOnly Property setTimeList() As Integer
            Get
                Return -1 'no such list
            End Get
        End Property
        Public ReadOnly Property getMultipleMeasurements() As String
            Get
                Return ""
            End Get
        End Property
        Public ReadOnly Property getTextBoxDescription() As String
            Get
                Return ""
            End Get
        End Property
        Public WriteOnly Property setTextBoxContents() As String
            Set(ByVal Value As String)
                myTextBoxContents = Value
            End Set
        End Property
        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Return New Boolean() {False, False, False}
            End Get
        End Property
        Public ReadOnly Property getNameList() As String()
            Get
                ' Entries 3 to 7 are read positionally by getRealMatrix as MechValues(3) to
                ' MechValues(7); the last is a single scalar rather than a matrix.
                Dim Names(7) As String
                Names(0) = "MatLab initialization program (.m)"
                Names(1) = "MatLab main program (.m)" 'enter file names
                Names(2) = "MatLab subroutines (.zip)" 'that would hold the
                Names(3) = "VbiasON/OFF VpileON/OFF (.complex)"
                Names(4) = "Reflection coefficient of the short or open (.s1p or .s2p)"
                Names(5) = "Reflection coefficient of the power meter (.s1p or .s2p)"
                Names(6) = "Power incident on short (.wnp, .power)"
                Names(7) = "R bias or k (.parameter)"
                Return Names
            End Get
        End Property
        Public ReadOnly Property SetFileExtensions() As String()
            Get
                Dim Extension(8) As String
                Extension(0) = ".meas"
                Extension(1) = ".complex"
                Extension(2) = ".parameter"
                Extension(3) = ".sumofparameters"
                Extension(4) = ".s1p"
                Extension(5) = ".s2p"
                Extension(6) = ".m"
                Extension(7) = ".zip"
                Extension(8) = ".power"
                Return Extension
            End Get
        End Property
        Public ReadOnly Property getPullDownList1() As String()
            Get
                ' Selects which port's columns hold each reflection coefficient. Index 1 or 3
                ' moves the short to columns 8 and 9, and index 1 or 2 moves the power meter to
                ' columns 8 and 9.
                Dim PullDownList(3) As String
                PullDownList(0) = "Short and power-meter reflection coefficient on port 1"
                PullDownList(1) = "Short and power-meter reflection coefficient on port 2"
                PullDownList(2) = "Short gamma on port 1, power-meter gamma on port 2"
                PullDownList(3) = "Short gamma on port 2, power-meter gamma on port 1"
                Return PullDownList
            End Get
        End Property

        Public ReadOnly Property getPullDownList2() As String()
            Get

                Return Nothing
            End Get
        End Property
        Public ReadOnly Property getPullDownList3() As String()
            Get
                ' Indices 0 and 1 use MATLAB. Index 2 derives k from the bias value and the
                ' voltages, and index 3 uses the bias value directly as k.
                Dim PullDownList(3) As String
                PullDownList(0) = "Use stored MatLab code"
                PullDownList(1) = "Use passed MatLab code"
                PullDownList(2) = "Simplified VB code, R bias calcuates k"
                PullDownList(3) = "Simplified VB code, k from front panel"
                Return PullDownList
            End Get
        End Property
        Public WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal Value() As Integer)
                myPullDownSelection1 = Value(0)
                myPullDownSelection2 = Value(1)
                myPullDownSelection3 = Value(2)
            End Set
        End Property
        Public ReadOnly Property getDescription() As String()        'description
            Get
                Dim Str(4) As String
                Str(0) = "This post processor calculates correction factor for RWG."
                Str(2) = "The default frequency list is determined from the voltage measurements passed as the first parameter. Here the real parts correspond to the on voltages and the imaginary parts (i.e. 5 columns total)."
                Str(4) = "Written by Jordan Pike."
                Return Str
            End Get
        End Property
        Public ReadOnly Property getResultExtension() As String
            Get
                Return ".complex"
            End Get
        End Property
        Public ReadOnly Property getTitle() As String
            Get
                Return "Calculate the correction factor for RWG"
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
        ''' <summary>
        ''' Same flow as the Type N class: it reduces both reflection inputs to one-port matrices,
        ''' converts the power to Watts, then either runs MATLAB or the VB formula and returns G
        ''' wrapped by ToArray.
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As MechanismList, _
        ByVal MultipleModelInput() As Object) As Object()

            Dim Voltages As RealMatrix = MechValues(3).getSParams(MechanismList1)
            Dim Shortgamma As RealMatrix = MechValues(4).getSParams(MechanismList1)
            Dim PMgamma As RealMatrix = MechValues(5).getSParams(MechanismList1)
            Dim PM_Watts As RealMatrix = MechValues(6).getSParams(MechanismList1)
            ' A scalar, used as a bias resistance or as k depending on the third selection.
            Dim k_bias As Double = MechValues(7).MechanismValue(MechanismList1)

            ' Place code here that returns the array of matrices
            ' to be stored for future reading.  Typically, there
            ' is only one matrix stored.  Let me know if you need
            ' to return an s-parameter instead.

            'Copy S-parameters to S1P_binary file with only two ports
            Dim ShortgammaS1 As New RealMatrix(Shortgamma.NRows, 3, ".s1p") 'Short gamma on port 1, VPILE on port 2
            Dim PMgammaS1 As New RealMatrix(Shortgamma.NRows, 3, ".s1p") 'PM gamma on port 1, VPILE on port 2

            ' Converts the power values in place inside PM_Watts with the same two rules as the
            ' Type N class, and zeroes column 3.
            For iFreq As Integer = 1 To PM_Watts.NRows

                If PM_Watts.DataType = ".power" Then ' go from dBm to Watts
                    PM_Watts.Element(iFreq, 2) = (1.0 / 1000.0) * PM_Watts.Element(iFreq, 2)
                Else ' go from mag^2+ang^2 to Watts
                    PM_Watts.Element(iFreq, 2) = (1.0 / 100.0) * (PM_Watts.Element(iFreq, 2) * PM_Watts.Element(iFreq, 2) + PM_Watts.Element(iFreq, 3) * PM_Watts.Element(iFreq, 3))
                End If
                PM_Watts.Element(iFreq, 3) = 0

                ' Columns 2 and 3 are the default port-1 pair, overwritten below when the short
                ' sits on port 2.
                ShortgammaS1.Element(iFreq, 1) = Shortgamma.Element(iFreq, 1)
                ShortgammaS1.Element(iFreq, 2) = Shortgamma.Element(iFreq, 2)
                ShortgammaS1.Element(iFreq, 3) = Shortgamma.Element(iFreq, 3)
                'for short_gammaon1_p2vpileon type measurement
                If (myPullDownSelection1 = 1) Or (myPullDownSelection1 = 3) Then
                    ShortgammaS1.Element(iFreq, 2) = Shortgamma.Element(iFreq, 8)
                    ShortgammaS1.Element(iFreq, 3) = Shortgamma.Element(iFreq, 9)
                    'for short_gammaon1_p1vpileon type measurement
                End If

                PMgammaS1.Element(iFreq, 1) = PMgamma.Element(iFreq, 1)
                PMgammaS1.Element(iFreq, 2) = PMgamma.Element(iFreq, 2)
                PMgammaS1.Element(iFreq, 3) = PMgamma.Element(iFreq, 3)
                'for short_gammaon1_p2vpileon type measurement
                If (myPullDownSelection1 = 1) Or (myPullDownSelection1 = 2) Then
                    PMgammaS1.Element(iFreq, 2) = PMgamma.Element(iFreq, 8)
                    PMgammaS1.Element(iFreq, 3) = PMgamma.Element(iFreq, 9)
                    'for short_gammaon1_p1vpileon type measurement
                End If

            Next

            ' G takes the row count and first column of the voltage input, as the description
            ' states for the frequency list.
            Dim G As New RealMatrix(Voltages.NRows, 3, ".complex")
            G.Vector(1) = Voltages.Vector(1)

            Dim ErrorReportRealMatrix As New RealMatrix(1, 1, "")
            Dim MatLabDir As String
            MatLabDir = "" 'empty so far
            If myPullDownSelection3 <= 1 Then 'send to or call from Matlab

                If myFirstPass Then 'run initialization routine
                    MatLabInit(MechanismList1, MechValues, myMatLabInit, myMatLabMain, _
                    myMatLabSubs, myPullDownSelection3, myTextBoxContents, myMatLabFileName, myMatLabPath, MatLabDir)
                    If MechanismList1.FatalError Then Return ToArray(ErrorReportRealMatrix)
                    myFirstPass = False
                End If

                'Matlab write files to read
                Voltages.Write(myMatLabPath & "\Voltages.complex_binary") 'voltage measurement from calibration file
                ShortgammaS1.Write(myMatLabPath & "\Short_Gamma.s1p_binary") 'scattering parameters
                PMgammaS1.Write(myMatLabPath & "\PM_Gamma.s1p_binary") 'scattering parameters
                PM_Watts.Write(myMatLabPath & "\PM_reading_Watts.complex_binary") 'power measurement

                'Matlab parameters
                StoreParametersForMatLab(MechanismList1, MechValues, myMatLabPath)

                'call Matlab routine to calculate frequency response
                Try
                    If IsNothing(myMatLab) Then
                        myMatLab = New MLApp.MLApp
                    End If
                    myMatLab.Execute("cd('" & Replace(MatLabDir, "'", "''") & "')")
                    myMatLab.Execute(System.IO.Path.GetFileNameWithoutExtension(myMatLabFileName))
                Catch ex As Exception
                    MechanismList1.FatalError = True
                    MechanismList1.ErrorReport = "MatLab Error: Check license."
                End Try

                ' The script must write G.complex_binary into myMatLabPath for the result to be
                ' loaded.
                Dim OutputFileName As String = myMatLabPath & "\G.complex_binary"
                If My.Computer.FileSystem.FileExists(OutputFileName) Then
                    G.Read(OutputFileName)
                Else
                    MechanismList1.ErrorReport = "Could not find the MATLAB file " & OutputFileName
                    MechanismList1.FatalError = True
                End If

            Else
                ' Loops over the voltage rows and indexes the reflection and power matrices by the
                ' same row.
                For iFreq As Integer = 1 To Voltages.NRows

                    Dim V1V3 As Double = Voltages.Element(iFreq, 2) / Voltages.Element(iFreq, 3)
                    Dim V2V3 As Double = Voltages.Element(iFreq, 4) / Voltages.Element(iFreq, 5)

                    ' With selection 3, k is the bias value as entered.
                    Dim k As Double = k_bias
                    If myPullDownSelection3 = 2 Then ' Calculate bias based on the bias resistor
                        ' With selection 2, k = V5 * bias / V3 squared, so column 5 = 2, bias 100
                        ' and column 3 = 10 give k = 2.
                        k = Voltages.Element(iFreq, 5) * k_bias / (Voltages.Element(iFreq, 3) * Voltages.Element(iFreq, 3))
                    End If

                    ' The difference of columns 4 and 5 divided by k: with 3 and 1 and k = 2, G12
                    ' is 1.
                    Dim G12 As Double = (Voltages.Element(iFreq, 4) - Voltages.Element(iFreq, 5)) / k

                    ' Squared magnitude of the selected short coefficient, used in every term
                    ' below.
                    Dim Gammaon1_ThruMag2 As Double = ShortgammaS1.Element(iFreq, 2) * ShortgammaS1.Element(iFreq, 2) + ShortgammaS1.Element(iFreq, 3) * ShortgammaS1.Element(iFreq, 3)
                    Dim P1_Re As Double = PMgammaS1.Element(iFreq, 2)
                    Dim P2_Re As Double = PMgammaS1.Element(iFreq, 2)
                    Dim P1_Im As Double = PMgammaS1.Element(iFreq, 3)
                    Dim P2_Im As Double = PMgammaS1.Element(iFreq, 3)

                    ' With a squared magnitude of 0, x reduces to G12 / P - 1, so G12 1 and P 0.5
                    ' give x = 1.
                    Dim x As Double = (G12 / PM_Watts.Element(iFreq, 2)) * (1 / (1 + Gammaon1_ThruMag2)) - ((1 - Gammaon1_ThruMag2) / (1 + Gammaon1_ThruMag2))
                    ' With a squared magnitude of 0 this gives G = 1 + x = 2, which equals G12 /
                    ' P. A squared magnitude of exactly 1 makes the divisor zero, which in Double
                    ' arithmetic yields infinity or NaN rather than an exception.
                    G.Element(iFreq, 2) = 1 + (x * (1 + Gammaon1_ThruMag2) / (1 - Gammaon1_ThruMag2))

                Next

            End If

            Dim Result(0) As Object ' now read resulting file
            Result = ToArray(G)
            Return Result

        End Function
    End Class

#Region ".NET100713"
    <System.Serializable()> _
 Partial Public Class Post_PairGain_old
        Implements ICloneable
        Private myPullDownSelection1 As Integer = -1
        Private myPullDownSelection2 As Integer = -1
        Private myPullDownSelection3 As Integer = -1
        Private myTextBoxContents As String = ""
        Private FileExtensions As String() 'contains extensions for the file
        Private myFirst As Boolean = True 'set up FileExtensions on first pass
        Private myFirst2 As Boolean = True 'extract S parameters and antenna positions
        Private NMeasurementSets As Integer = 0 'measurements set
        Private NFrequencies As Integer = 0 'number of frequencies

        Private SParameters As RealMatrix()  'Amplifier measurement
        Private SParametersE As RealMatrix() 'VNA correction error terms
        Private AntennaPositions As RealMatrix() 'the Real part is the x coordinate, the imaginary is the y and z is dropped
        Private Weights As RealMatrix()
        Private mySP1init As New RealMatrix
        Private mySP2init As New RealMatrix


        ' Implements for binary serialization
        Public Function Clone() As Object Implements System.ICloneable.Clone
            '    ' Construct a temporary memory stream and formatter.
            Dim m As New System.IO.MemoryStream()
            Dim b As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()

            '    ' Serialize the object into the memory stream.
            b.Serialize(m, Me)

            '    ' Return to beginning.
            m.Seek(0, System.IO.SeekOrigin.Begin)

            '    ' Return the deserialized data.
            Return b.Deserialize(m)
        End Function

        Sub New()

        End Sub
        ' Enter the information specific to this noise calibration / remember to lower the version number of the dll from whatever to 1.0.0.0
        'processor here:
        Public ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return True
            End Get
        End Property
        Public ReadOnly Property getMultipleMeasurements() As String
            Get
                Return ""
            End Get
        End Property
        Public ReadOnly Property getTextBoxDescription() As String  'You only want one of these at the top
            Get
                ' Label for the text box whose value setTextBoxContents stores.
                Return "File or directory with antenna measurements"
            End Get
        End Property
        Public WriteOnly Property setTextBoxContents() As String
            Set(ByVal Value As String)
                myTextBoxContents = Value
            End Set
        End Property
        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Return New Boolean() {False, False, False}
            End Get
        End Property
        Public ReadOnly Property getNameList() As String()
            Get
                ' Seven input names; entry 3, the VNA error box, is the one setFrequencyList
                ' points to.
                Dim Names(6) As String
                Names(0) = "Theta (.parameter)" 'enter file names
                Names(1) = "Phi (.parameter)" 'that would hold the
                Names(2) = "Psi (.parameter)" 'antenna distance
                Names(3) = "VNA calibration error box (solution.meas, .s4p)"
                Names(4) = "Reversible systematic drift due to cable flex [phase/mm] (.parameter)"
                Names(5) = "Systematic position correction factor (.parameter)" 'used to correct for logitudial offset
                Names(6) = "Other systematic errors..."
                Return Names
            End Get
        End Property
        Public ReadOnly Property SetFileExtensions() As String()
            Get
                Dim Extension(7) As String
                Extension(0) = ".parameter"
                Extension(1) = ".meas"
                Extension(2) = ".s4p"
                Extension(3) = ".s1p"
                Extension(4) = ".s2p"
                Extension(5) = ".sumofparameters"
                Extension(6) = ".model"
                Extension(7) = ".cascade"

                Return Extension
            End Get
        End Property
        Public ReadOnly Property setFrequencyList() As Integer
            Get
                Return 3 'VNA calibration error box
            End Get
        End Property
        Public ReadOnly Property setTimeList() As Integer
            Get
                Return -1 'no such list
            End Get
        End Property
        Public ReadOnly Property getPullDownList1() As String()
            Get
                ' Six fit choices: the first three fit magnitude and angle, the last three
                ' magnitude only, each over a growing set of variables.
                Dim PullDownList(5) As String
                PullDownList(0) = "Fit Mag/Ang, r only"
                PullDownList(1) = "Fit Mag/Ang, r, theta, phi"
                PullDownList(2) = "Fit Mag/Ang,  r, theta, phi, psi"
                PullDownList(3) = "Fit Mag, r only"
                PullDownList(4) = "Fit Mag, r, theta, phi"
                PullDownList(5) = "Fit Mag, r, theta, phi, psi"
                Return PullDownList
            End Get
        End Property
        Public ReadOnly Property getPullDownList2() As String()
            Get
                ' Two options for handling scattering-parameter errors.
                Dim PullDownList(1) As String
                PullDownList(0) = "Add scattering-parameter errors"
                PullDownList(1) = "Re-calibrate and add scattering-parameter errors"
                Return PullDownList
            End Get
        End Property
        Public ReadOnly Property getPullDownList3() As String()
            Get
                Return Nothing
            End Get
        End Property
        Public WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal Value() As Integer)
                ' The array must hold at least three elements, or indexing Value(2) throws.
                myPullDownSelection1 = Value(0)
                myPullDownSelection2 = Value(1)
                myPullDownSelection3 = Value(2)
            End Set

        End Property
        Public ReadOnly Property getDescription() As String()  'description
            Get
                ' Slot 2 is left Nothing, giving a blank line before the last entry.
                Dim Str(3) As String
                Str(0) = "This post processor runs calculates the gain of antenna pairs in direction theta and phi with offset orientation of second antenna of psi."
                Str(1) = "The default frequency list is determined from the VNA calibration errors, but can be over-ridden by checking the upper pull-down menu Run>Set input frequencies (or times)."
                Str(3) = "Written by Sam Ortega and Jordan Pike."
                Return Str
            End Get
        End Property
        Public ReadOnly Property getResultExtension() As String
            Get
                Return ".complex"
            End Get
        End Property
        Public ReadOnly Property getTitle() As String
            Get
                Return "Calculate the pair-gain of two antennas"
            End Get
        End Property
        Public ReadOnly Property GetOutputNames() As String()
            Get
                ' Each name begins with a backslash, the same form as the file names appended to
                ' myMatLabPath in the classes above.
                Dim OutputNames(1) As String
                OutputNames(0) = "\FitCoef"
                OutputNames(1) = "\PairGain"
                Return OutputNames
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


    End Class

#End Region

End Module
