' Several post-processor classes hand measured data to MATLAB scripts through binary files and
' read the results back; one further class only describes its inputs and clones itself. Each
' MATLAB-driven getRealMatrix follows the same order. On the first call it runs MatLabInit to get
' the script name and exchange folder. It then fetches inputs with getSParams, writes them into
' that folder, and adds further parameters through StoreParametersForMatLab. Next it runs the
' script in a cached MLApp session and reads the expected output files into RealMatrix objects
' sized by the frequency count. MATLAB failures and missing output files don't throw: they set
' FatalError and ErrorReport on the MechanismList, and the method still returns its matrices. The
' setter properties store menu and text-box choices in fields that getRealMatrix later passes to
' MatLabInit.
Option Strict Off
Option Explicit On
Imports Complex_Number_Class
Imports Agilent.SA.Vsa
Imports Agilent.SA.Vsa.GraphOutputFormat
Imports Agilent.SA.Vsa.AnalysisLines
Imports Agilent.SA.Vsa.GeneralUtilities
Imports System.Math
Imports System.IO
Imports System
Partial Public Module PostProcessorModule

    Partial Public Class Post_PairGainMatLab
        Implements ICloneable
        ' A shallow copy: the copies share the host session (MATLAB) and the file names found on the first run.
        Public Function Clone() As Object Implements ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function
        ''' <summary>
        ''' MATLAB automation session, created only when a run first reaches the execute step and
        ''' then reused by later calls.
        ''' </summary>
        Private myMatLab As MLApp.MLApp


        ''' <summary>
        ''' Extracts two antenna one-port files and two two-port error boxes from the inputs, writes
        ''' them for MATLAB, runs the script, and returns {GPparts, GP} read from
        ''' ExtrapFit.complex_binary and PairGain.s2p_binary.
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As MechanismList, ByVal MultipleModelInput() As Object) As Object()

            ' One-by-one placeholder, returned through ToArray only when initialization raises
            ' FatalError.
            Dim ErrorReport As RealMatrix = New RealMatrix(1, 1, "")
            ' Passed to MatLabInit, and later used as the folder for the MATLAB cd command.
            Dim MatLabPath1 As String = ""
            Dim SP1, SP1temp As RealMatrix
            Dim SP2temp As RealMatrix
            Dim ADSParsSP1, ADSParsSP2 As RealMatrix
            Dim GP As RealMatrix
            Dim GPparts As RealMatrix
            Dim MatLabTempStr As String
            '***********************************************************
            ' Get Matlab Filename, path & init & main

            If myFirst = True Then
                ' Runs only while myFirst is True; this class passes myPullDownSelection3 in the
                ' slot where the other classes pass myPullDownSelection1.
                Call MatLabInit(MechanismList1, MechValues, myMatLabInit, myMatLabMain, myMatLabSubs, myPullDownSelection3, myTextBoxContents, _
                                myMatLabFileName, myMatLabPath, MatLabPath1)
                ' Returning here keeps the method from writing files before an exchange folder is
                ' known.
                If MechanismList1.FatalError Then
                    Return ToArray(ErrorReport)
                End If
            End If

            '*************************************************************************************
            ' Determine 2-port S parasm for Port 1 using all measured data 
            ' for standard #1 & for the specified frequencies
            Dim frequencyList1 As RealMatrix = MechanismList1.FrequencyList()
            ' One-port container with one row per frequency and three columns: frequency plus the
            ' two value columns. It is reused for both antenna files, so only columns 2 and 3 are
            ' overwritten for the second one.
            SP1 = New RealMatrix(frequencyList1.NRows(), 3, ".s1p")
            SP1.Vector(1) = MechanismList1.FrequencyList

            ' Get 2-port S-parameters for open standard in port 1.
            SP1temp = CType(MechValues(3).getSParams(MechanismList1), RealMatrix)
            ' Put S-parameters for standard #1 in Device-In-Fixture Matrix.
            SP1.Vector(2) = SP1temp.Vector(2) ' S11 arg
            SP1.Vector(3) = SP1temp.Vector(3) ' S11 mag
            ' Worked choice: selection 1 takes S22 for both antennas, 2 takes S11 for antenna 1
            ' and S22 for antenna 2, 3 takes S22 for antenna 1 and S11 for antenna 2, and any
            ' other value, including the default -1, keeps S11 for both.
            If myPullDownSelection1 = 1 Or myPullDownSelection1 = 3 Then
                SP1.Vector(2) = SP1temp.Vector(8) ' S22 arg
                SP1.Vector(3) = SP1temp.Vector(9) ' S22 mag
            End If
            ' Must be written before the port 2 data replaces columns 2 and 3 of the shared SP1.
            SP1.Write(myMatLabPath & "\Antenna1.s1p_binary")

            ' ****************
            '  Port 2 first calibration mech value scattering matrix (short number 1)
            ' Get 2-port S-parameters for open standard in port 2.
            SP2temp = CType(MechValues(4).getSParams(MechanismList1), RealMatrix)
            ' Put S-parameters for standard #1 in Device-In-Fixture Matrix.
            SP1.Vector(2) = SP2temp.Vector(2) ' S11 arg
            SP1.Vector(3) = SP2temp.Vector(3) ' S11 mag
            If myPullDownSelection1 = 1 Or myPullDownSelection1 = 2 Then
                SP1.Vector(2) = SP2temp.Vector(8) ' S22 arg
                SP1.Vector(3) = SP2temp.Vector(9) ' S22 mag
            End If
            ' Keeps the frequency column set for antenna 1, so both files have identical frequency
            ' rows.
            SP1.Write(myMatLabPath & "\Antenna2.s1p_binary")


            ' Remember S-parameters for standard #1.
            GP = CType(MechValues(5).getSParams(MechanismList1), RealMatrix)
            ' Nine columns hold the frequency plus eight value columns of a two-port, matching the
            ' S11 columns 2–3 and S22 columns 8–9 used above.
            ADSParsSP1 = New RealMatrix(MechanismList1.FrequencyList.NRows(), 9, ".s2p")
            ADSParsSP2 = New RealMatrix(MechanismList1.FrequencyList.NRows(), 9, ".s2p")
            ' Copying the four-port's frequency column keeps the rows of both error boxes aligned
            ' with it.
            ADSParsSP1.Vector(1) = GP.Vector(1)
            ADSParsSP2.Vector(1) = GP.Vector(1)

            ' Frequency rows are indexed from 1, so the loop runs 1 to NRows inclusive.
            For x1 As Integer = 1 To MechanismList1.FrequencyList.NRows()
                Dim ADSM1 As ComplexMatrix = GP.SMatrix(x1)
                Dim ADSMparts As ComplexMatrix = New ComplexMatrix(2, 2)
                ' First error box from ports 1 and 3 of the four-port: S11←S11, S21←S31, S12←S13,
                ' S22←S33.
                ADSMparts.Element(1, 1) = ADSM1.Element(1, 1)
                ADSMparts.Element(2, 1) = ADSM1.Element(3, 1)
                ADSMparts.Element(1, 2) = ADSM1.Element(1, 3)
                ADSMparts.Element(2, 2) = ADSM1.Element(3, 3)
                ADSParsSP1.SMatrix(x1) = ADSMparts

                ' Second error box takes port 4 as its first port and port 2 as its second:
                ' S11←S44, S21←S24, S12←S42, S22←S22.
                ADSMparts.Element(1, 1) = ADSM1.Element(4, 4)
                ADSMparts.Element(2, 1) = ADSM1.Element(2, 4)
                ADSMparts.Element(1, 2) = ADSM1.Element(4, 2)
                ADSMparts.Element(2, 2) = ADSM1.Element(2, 2)
                ADSParsSP2.SMatrix(x1) = ADSMparts
            Next
            ' On the first call the baseline matrices are allocated and filled here, before the
            ' Invert calls below. myFirst is cleared here rather than right after MatLabInit, so a
            ' fatal init leaves it True and init runs again on the next call.
            If myFirst Then
                myFirst = False
                mySP1init = New RealMatrix(MechanismList1.FrequencyList.NRows(), 9, ".s2p")
                Call mySP1init.Fill(ADSParsSP1)
                mySP2init = New RealMatrix(MechanismList1.FrequencyList.NRows(), 9, ".s2p")
                Call mySP2init.Fill(ADSParsSP2)
            End If
            ' The results aren't assigned, so Invert works on the two matrices themselves before
            ' they are cascaded or written.
            Call ADSParsSP1.Invert()
            Call ADSParsSP2.Invert()
            ' With selection 0 or the default -1, each inverted box is cascaded with the first-run
            ' baseline; a positive selection writes the inverse alone. On the very first call the
            ' baseline comes from the same run's data.
            If myPullDownSelection2 <= 0 Then
                ADSParsSP1 = ADSParsSP1.CascadeSParameters(mySP1init)
                ADSParsSP2 = ADSParsSP2.CascadeSParameters(mySP2init)
            End If
            Call ADSParsSP1.Write(myMatLabPath & "\SP1.s2p_binary")
            Call ADSParsSP2.Write(myMatLabPath & "\SP2.s2p_binary")


            '1. Write parameters for MatLab in directory
            Call StoreParametersForMatLab(MechanismList1, MechValues, myMatLabPath)

            '2. Run MatLab code
            Try
                ' Created lazily, so a missing MATLAB license only shows up once the first run
                ' gets this far.
                If IsNothing(myMatLab) Then       ' Create the MatLab automation object, if necc.
                    myMatLab = New MLApp.MLApp
                End If
                ' Single quotes are doubled because MATLAB escapes a quote that way inside a
                ' quoted char literal.
                myMatLab.Execute("cd('" & MatLabPath1.Replace("'", "''") & "')")
                ' MATLAB runs a script by its bare name, so the extension is stripped from the
                ' stored file name.
                myMatLab.Execute(Path.GetFileNameWithoutExtension(myMatLabFileName))
            Catch ex As Exception

                ' Any exception from creating the session or running the script lands here;
                ' execution still goes on to read whatever output files exist in the folder.
                MechanismList1.FatalError = True
                MechanismList1.ErrorReport = "MatLab Error: Check license."
            End Try
            '3. Read back in the MatLab results
            GPparts = New RealMatrix(MechanismList1.FrequencyList.NRows(), 9, ".complex")
            MatLabTempStr = myMatLabPath & "\ExtrapFit" & ".complex_binary"
            ' When a file is missing, the error is flagged and the matrix keeps its initial
            ' contents. If several files are missing, only the last message stays in ErrorReport.
            If My.Computer.FileSystem.FileExists(MatLabTempStr) Then
                Call GPparts.Read(MatLabTempStr)
            Else
                MechanismList1.ErrorReport = "Could not find the MATLAB file " & MatLabTempStr
                MechanismList1.FatalError = True
            End If
            ' GP is reallocated for the MATLAB pair-gain result rather than reusing the four-port
            ' read earlier.
            GP = New RealMatrix(MechanismList1.FrequencyList.NRows(), 9, ".s2p")
            MatLabTempStr = myMatLabPath & "\PairGain" & ".s2p_binary"
            If My.Computer.FileSystem.FileExists(MatLabTempStr) Then
                Call GP.Read(MatLabTempStr)
            Else
                MechanismList1.ErrorReport = "Could not find the MATLAB file " & MatLabTempStr
                MechanismList1.FatalError = True
            End If


            '***********************************************************************************
            Return New Object() {GPparts, GP}

        End Function   'getRealMatrix()


    End Class       ' class Post_PairGainMatLab
    ''' <summary>
    ''' Plug-in that hands two error boxes and an effective dielectric constant to MATLAB and
    ''' returns three per-frequency result matrices. Its host-facing properties describe the inputs,
    ''' menus and outputs, and its setters store user choices in the fields declared further down.
    ''' </summary>
    Public Class Post_MUT_Taltaren
        Implements ICloneable
        ' A shallow copy: the copies share the host session (MATLAB) and the file names found on the first run.
        Public Function Clone() As Object Implements ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function
        ' Add Property that returns an empty string.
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
            Set(ByVal newValue As String)
                ' Stored for MatLabInit, which receives it on the first getRealMatrix call.
                myTextBoxContents = newValue

            End Set
        End Property


        Public ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return False
            End Get
        End Property

        ' Add Property that returns a list of strings of length 3.
        'Only include True if extension has to be deleted.

        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                ' One entry per pull-down menu; False for all three means no menu change resets
                ' any input.
                Return New Boolean() {False, False, False}
            End Get
        End Property


        ' Add Property that returns a list of strings of length getParameterCounter.
        Public ReadOnly Property getNameList() As String()
            Get
                ' Six inputs. Counted from zero, positions 3, 4 and 5 are the two error boxes and
                ' the dielectric constant that getRealMatrix reads as MechValues(3) to (5).
                Return New String() {"MatLab initialization program (.m)", "MatLab main program (.m)", "MatLab subroutines (.zip)", _
                                     "Port 1 error box (.s2p)", "Port 2 error box (.s2p)", "Effective dielectric constant of line and fluid (.complex)"}
            End Get
        End Property


        Public ReadOnly Property SetFileExtensions() As String()
            Get
                ' Extensions this processor accepts; .zip is included for the MATLAB subroutine
                ' bundle named in getNameList.
                Return New String() {".parameter", ".meas", ".m", ".complex", _
                                     ".s2p", ".sumofparameters", ".model", ".cascade", ".zip"}
            End Get
        End Property

        Public ReadOnly Property setFrequencyList() As Integer
            Get
                ' The value 5 is the zero-based position of the effective-dielectric-constant
                ' entry in getNameList.
                Return 5 '-1 for time list 5 for Garbage FreqList
            End Get
        End Property

        Public ReadOnly Property setTimeList() As Integer
            Get
                Return -1
            End Get
        End Property

        Public ReadOnly Property getPullDownList1() As String()
            Get
                ' The index chosen here is stored as myPullDownSelection1, which getRealMatrix
                ' passes to MatLabInit.
                Return New String() {"Use stored MatLab code", "Use passed MatLab code"}
            End Get
        End Property


        Public ReadOnly Property getPullDownList2() As String()
            Get
                ' Nothing means no second menu; its slot still arrives in setPullDownSelections.
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property getPullDownList3() As String()
            Get
                Return Nothing
            End Get
        End Property


        ' Save the selection (1st line menu, 2nd line menu, 3rd line menu, etc.)
        Public WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal newValue As Integer())
                ' Assumes an array of at least three elements, one per menu slot even when a menu
                ' is absent; a shorter array raises an index error.
                myPullDownSelection1 = newValue(0)
                myPullDownSelection2 = newValue(1)
                myPullDownSelection3 = newValue(2)

            End Set
        End Property


        Public ReadOnly Property getDescription() As String()
            Get
                Return New String() {"This post processor runs calculates the efffective dielectric constant of fluid in a channel from the scattering parameters of the error boxes mapping a reference calibration with air in the channel to a calibration with fluid in the channel and the effective dielectric constant of the channel filled with fluid.", _
                        "The default frequency list is determined from the scattering-parameters of the fluid in the channel, but can be over-ridden by checking the upper pull-down menu Run>Set input frequencies (or times).", Nothing, "Interface written by Jordan Reyes."}

            End Get
        End Property

        Public ReadOnly Property getResultExtension() As String
            Get
                Return ".complex"
            End Get
        End Property

        Public ReadOnly Property getTitle() As String
            Get
                Return "Estimate RLGC of fluid in a channel"
            End Get
        End Property

        ' list of output names for multiple measurements sti file (in real matrix object)
        Public ReadOnly Property GetOutputNames() As String()
            Get
                ' Names for the three returned matrices, in the same order as the array
                ' getRealMatrix returns.
                Return New String() {"\EpsEff", "\Z0", "\RLGC"}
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

        ' Declare local workspace variables 


        Private myPullDownSelection1 As Integer = -1
        ''' <summary>
        ''' Menu selections start at -1 until setPullDownSelections stores the user's choice.
        ''' </summary>
        Private myPullDownSelection2 As Integer = -1
        Private myPullDownSelection3 As Integer = -1
        Private myTextBoxContents As String = ""
        Private FileExtensions() As String  ' Starts as Nothing
        ''' <summary>
        ''' Script name and exchange folder, both set on the first call through MatLabInit and
        ''' shared with clones.
        ''' </summary>
        Private myMatLabFileName As String = ""
        Private myMatLabPath As String = ""
        ''' <summary>
        ''' Gates the MatLabInit call in getRealMatrix.
        ''' </summary>
        Private myFirst As Boolean = True
        Private myMatLab As MLApp.MLApp = Nothing
        Private myFirst2 As Boolean = True
        Private NFiles As Integer = 0
        Private mySP1init, mySP2init As RealMatrix
        Private myMatLabInit As String = ""
        Private myMatLabMain As String = ""
        Private myMatLabSubs As String = ""

        ''' <summary>
        ''' Writes the two error boxes and the fluid-line dielectric constant unchanged into the
        ''' exchange folder, runs the script, and returns {EpsEff, Z0, RLGC_result}.
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As MechanismList, ByVal MultipleModelInput() As Object) As Object()

            Dim ErrorReport As RealMatrix = New RealMatrix(1, 1, "")
            Dim MatLabPath1 As String = ""
            Dim SP1 As RealMatrix
            Dim SP2 As RealMatrix
            Dim Z0 As RealMatrix
            Dim EpsEff As RealMatrix
            Dim MatLabTempStr As String
            '***********************************************************
            ' Get Matlab Filename, path & init & main

            If myFirst = True Then
                Call MatLabInit(MechanismList1, MechValues, myMatLabInit, myMatLabMain, myMatLabSubs, myPullDownSelection1, myTextBoxContents, _
                                myMatLabFileName, myMatLabPath, MatLabPath1)
                If MechanismList1.FatalError Then
                    Return ToArray(ErrorReport)
                End If
            End If


            ' The inputs are written without change; any processing of them happens in the MATLAB
            ' script.
            SP1 = MechValues(3).getSParams(MechanismList1)
            SP1.Write(myMatLabPath & "\SP1.s2p_binary")
            SP2 = MechValues(4).getSParams(MechanismList1)
            SP2.Write(myMatLabPath & "\SP2.s2p_binary")
            EpsEff = MechValues(5).getSParams(MechanismList1)
            EpsEff.Write(myMatLabPath & "\EPSEffFluid.complex_binary")

            '1. Write parameters for MatLab in directory
            Call StoreParametersForMatLab(MechanismList1, MechValues, myMatLabPath)
            '2. Run MatLab code
            Try
                If IsNothing(myMatLab) Then       ' Create the MatLab automation object, if necc.
                    myMatLab = New MLApp.MLApp
                End If
                ' The folder path is quote-escaped for the MATLAB literal, and the script is then
                ' run by its name without extension.
                myMatLab.Execute("cd('" & MatLabPath1.Replace("'", "''") & "')")
                myMatLab.Execute(Path.GetFileNameWithoutExtension(myMatLabFileName))
            Catch ex As Exception

                MechanismList1.FatalError = True
                MechanismList1.ErrorReport = "MatLab Error: Check license."
            End Try
            '3. Read back in the MatLab results
            EpsEff = New RealMatrix(MechanismList1.FrequencyList.NRows(), 3, ".complex")
            MatLabTempStr = myMatLabPath & "\FluidEpsEff" & ".complex_binary"
            If My.Computer.FileSystem.FileExists(MatLabTempStr) Then
                Call EpsEff.Read(MatLabTempStr)
            Else
                MechanismList1.ErrorReport = "Could not find the MATLAB file " & MatLabTempStr
                MechanismList1.FatalError = True
            End If
            Z0 = New RealMatrix(MechanismList1.FrequencyList.NRows(), 3, ".complex")
            MatLabTempStr = myMatLabPath & "\FluidZ0" & ".complex_binary"
            If My.Computer.FileSystem.FileExists(MatLabTempStr) Then
                Call Z0.Read(MatLabTempStr)
            Else
                MechanismList1.ErrorReport = "Could not find the MATLAB file " & MatLabTempStr
                MechanismList1.FatalError = True
            End If
            Dim RLGC_result As RealMatrix
            ' Sized by frequency rows and five columns; a missing RLGC file leaves this allocation
            ' in the result and flags a fatal error.
            RLGC_result = New RealMatrix(MechanismList1.FrequencyList.NRows(), 5, ".complex")
            MatLabTempStr = myMatLabPath & "\RLGC" & ".complex_binary"
            If My.Computer.FileSystem.FileExists(MatLabTempStr) Then
                Call RLGC_result.Read(MatLabTempStr)
            Else
                MechanismList1.ErrorReport = "Could not find the MATLAB file " & MatLabTempStr
                MechanismList1.FatalError = True
            End If


            '***********************************************************************************
            Return New Object() {EpsEff, Z0, RLGC_result}

        End Function   'getRealMatrix()


    End Class       ' class Post_MUT_Taltaren

    ''' <summary>
    ''' Plug-in that passes fluid-filled and air-filled channel S-parameters, the air-line
    ''' dielectric constant and a line R and L file to MATLAB, and returns one matrix read from
    ''' FluidEpsEff.complex_binary.
    ''' </summary>
    Public Class Post_MUT_Song
        Implements ICloneable
        ' A shallow copy: the copies share the host session (MATLAB) and the file names found on the first run.
        Public Function Clone() As Object Implements ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function
        ' Add Property that returns an empty string.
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
            Set(ByVal newValue As String)
                myTextBoxContents = newValue

            End Set
        End Property


        Public ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return False
            End Get
        End Property

        ' Add Property that returns a list of strings of length 3.
        'Only include True if extension has to be deleted.

        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Return New Boolean() {False, False, False}
            End Get
        End Property


        ' Add Property that returns a list of strings of length getParameterCounter.
        Public ReadOnly Property getNameList() As String()
            Get
                ' Twelve inputs. Counted from zero, getRealMatrix reads positions 3, 4, 6 and 7
                ' directly; the length and polymer parameter entries are not read in this method.
                Return New String() {"MatLab initialization program (.m)", "MatLab main program (.m)", "MatLab subroutines (.zip)", _
                                        "Fluid-filled channel scattering parameters (.s2p)", "Air-filled channel scattering parameters (.s2p)", "Channel length (.parameter)", _
                                        "Effective dielectric constant of air line (.complex)", "R and L of the line (.complex)", "Length of air line 1 (.parameter)", "Length of air line 2 (.parameter)", _
                                        "Length of polymer 1 (.parameter)", "Length of polymer 2 (.parameter)"}
            End Get
        End Property


        Public ReadOnly Property SetFileExtensions() As String()
            Get
                Return New String() {".parameter", ".meas", ".m", ".complex", _
                                     ".s2p", ".sumofparameters", ".model", ".cascade", ".zip"}
            End Get
        End Property

        Public ReadOnly Property setFrequencyList() As Integer
            Get
                ' The value 3 is the zero-based position of the fluid-filled channel S-parameters,
                ' which the description names as the default frequency source.
                Return 3
            End Get
        End Property

        Public ReadOnly Property setTimeList() As Integer
            Get
                Return -1
            End Get
        End Property

        Public ReadOnly Property getPullDownList1() As String()
            Get
                Return New String() {"Use stored MatLab code", "Use passed MatLab code"}
            End Get
        End Property


        Public ReadOnly Property getPullDownList2() As String()
            Get
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property getPullDownList3() As String()
            Get
                Return Nothing
            End Get
        End Property


        ' Save the selection (1st line menu, 2nd line menu, 3rd line menu, etc.)
        Public WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal newValue As Integer())
                ' Needs at least three elements, even though only the first menu exists here.
                myPullDownSelection1 = newValue(0)
                myPullDownSelection2 = newValue(1)
                myPullDownSelection3 = newValue(2)

            End Set
        End Property


        Public ReadOnly Property getDescription() As String()
            Get
                Return New String() {"This post processor runs calculates the efffective dielectric constant of fluid in a channel from the scattering parameters of the channel filled with fluid and air, and the effective dielectric constant of the line with no channel.", _
                        "The default frequency list is determined from the scattering-parameters of the fluid in the channel, but can be over-ridden by checking the upper pull-down menu Run>Set input frequencies (or times).", Nothing, "Interface written by Jordan Reyes."}

            End Get
        End Property

        Public ReadOnly Property getResultExtension() As String
            Get
                Return ".complex"
            End Get
        End Property

        Public ReadOnly Property getTitle() As String
            Get
                Return "Estimate the dielectric constant of fluid in a channel"
            End Get
        End Property

        ' list of output names for multiple measurements sti file (in real matrix object)
        Public ReadOnly Property GetOutputNames() As String()
            Get
                ' Nothing, because only a single result matrix is returned.
                Return Nothing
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

        ' Declare local workspace variables 


        Private myPullDownSelection1 As Integer = -1
        Private myPullDownSelection2 As Integer = -1
        Private myPullDownSelection3 As Integer = -1
        Private myTextBoxContents As String = ""
        Private FileExtensions() As String  ' Starts as Nothing
        Private myMatLabFileName As String = ""
        Private myMatLabPath As String = ""
        Private myFirst As Boolean = True
        Private myMatLab As MLApp.MLApp = Nothing
        Private myFirst2 As Boolean = True
        Private NFiles As Integer = 0
        Private mySP1init, mySP2init As RealMatrix
        Private myMatLabInit As String = ""
        Private myMatLabMain As String = ""
        Private myMatLabSubs As String = ""

        ''' <summary>
        ''' Writes four inputs to FluidChanSP, AirChanSP, EPSEffAir and RLLine binary files, runs
        ''' the script, and returns a one-element array holding the fluid dielectric result.
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As MechanismList, ByVal MultipleModelInput() As Object) As Object()

            Dim ErrorReport As RealMatrix = New RealMatrix(1, 1, "")
            Dim MatLabPath1 As String = ""
            Dim FluidChanSP As RealMatrix
            Dim AirChanSP As RealMatrix
            Dim EpsEffAir As RealMatrix
            Dim RLLine As RealMatrix
            Dim MatLabTempStr As String
            '***********************************************************
            ' Get Matlab Filename, path & init & main

            If myFirst = True Then
                Call MatLabInit(MechanismList1, MechValues, myMatLabInit, myMatLabMain, myMatLabSubs, myPullDownSelection1, myTextBoxContents, _
                                myMatLabFileName, myMatLabPath, MatLabPath1)
                If MechanismList1.FatalError Then
                    Return ToArray(ErrorReport)
                End If
            End If


            FluidChanSP = MechValues(3).getSParams(MechanismList1)
            FluidChanSP.Write(myMatLabPath & "\FluidChanSP.s2p_binary")
            AirChanSP = MechValues(4).getSParams(MechanismList1)
            AirChanSP.Write(myMatLabPath & "\AirChanSP.s2p_binary")
            ' Index 5, the channel length entry, is skipped here; 6 and 7 are the air-line
            ' dielectric constant and R and L files.
            EpsEffAir = MechValues(6).getSParams(MechanismList1)
            EpsEffAir.Write(myMatLabPath & "\EPSEffAir.complex_binary")
            RLLine = MechValues(7).getSParams(MechanismList1)
            RLLine.Write(myMatLabPath & "\RLLine.complex_binary")
            '1. Write parameters for MatLab in directory
            Call StoreParametersForMatLab(MechanismList1, MechValues, myMatLabPath)
            '2. Run MatLab code
            Try
                If IsNothing(myMatLab) Then       ' Create the MatLab automation object, if necc.
                    myMatLab = New MLApp.MLApp
                End If
                myMatLab.Execute("cd('" & MatLabPath1.Replace("'", "''") & "')")
                myMatLab.Execute(Path.GetFileNameWithoutExtension(myMatLabFileName))
            Catch ex As Exception

                MechanismList1.FatalError = True
                MechanismList1.ErrorReport = "MatLab Error: Check license."
            End Try
            '3. Read back in the MatLab results
            Dim EpsEffFluid As RealMatrix
            ' Frequency rows by nine columns; if FluidEpsEff.complex_binary is missing, this
            ' allocation is returned with FatalError set.
            EpsEffFluid = New RealMatrix(MechanismList1.FrequencyList.NRows(), 9, ".complex")
            MatLabTempStr = myMatLabPath & "\FluidEpsEff" & ".complex_binary"
            If My.Computer.FileSystem.FileExists(MatLabTempStr) Then
                Call EpsEffFluid.Read(MatLabTempStr)
            Else
                MechanismList1.ErrorReport = "Could not find the MATLAB file " & MatLabTempStr
                MechanismList1.FatalError = True
            End If


            '***********************************************************************************
            Return New Object() {EpsEffFluid}

        End Function   'getRealMatrix()


    End Class       ' class Post_MUT_Song
    <Serializable()> Partial Public Class Post_TxLineParams_from_CPW
        Implements System.ICloneable
        '*********************************
        Private myPullDownSelection1 As Integer = -1
        ''' <summary>
        ''' Menu selections start at -1 until set; the text box starts empty.
        ''' </summary>
        Private myPullDownSelection2 As Integer = -1
        Private myPullDownSelection3 As Integer = -1
        Private myTextBoxContents As String = ""
        '*********************************

        ' Deep copy through serialization
        Public Function Clone() As Object Implements System.ICloneable.Clone
            ' Deep copy: the object is serialized into memory and read back as a new instance, so
            ' the copy shares no serialized state with the original. Every field reached must be
            ' serializable, or Serialize throws.
            Dim ms As New System.IO.MemoryStream()
            Dim bf As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()
            bf.Serialize(ms, Me)
            ' Serialize leaves the stream at its end, so it must be rewound before Deserialize can
            ' read the object back.
            ms.Seek(0, System.IO.SeekOrigin.Begin)
            Return bf.Deserialize(ms)
        End Function

        Public ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property setFrequencyList() As Integer
            Get
                ' The value 8 is the zero-based position of the Frequencies entry in getNameList.
                Return 8
            End Get
        End Property

        Public ReadOnly Property setTimeList() As Integer
            Get
                Return -1
            End Get
        End Property

        ' Add Property that returns an empty string.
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
            Set(ByVal newValue As String)
                myTextBoxContents = newValue
            End Set
        End Property

        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Return New Boolean() {False, False, False}
            End Get
        End Property

        ' Add Property that returns a list of strings of length getParameterCounter.
        Public ReadOnly Property getNameList() As String()
            Get
                ' Nine inputs: eight geometry and material values, then the frequency source,
                ' which accepts several file types. Conductivity is given in S/m.
                Return New String() {"Center-conductor width", "Slot width", "Metal thickness", "Ground-plane width", _
                                     "Substrate thickness", "Substrate relative dielectric constant", "Metal conductivity (S/M) [Cu~6.e7]", _
                                     "Substrate loss tangent", "Frequencies (.s1p,.s2p,.meas,.complex)"}
            End Get
        End Property
    End Class       ' class Post_TxLineParams_from_CPW
    End Module
