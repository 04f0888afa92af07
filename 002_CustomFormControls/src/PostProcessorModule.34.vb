' Defines two post processors that hand wave measurements to an ADS project and read the results
' back. Each getRealMatrix takes the wave-file count from its first input and pulls a RealMatrix
' of wave data from each following input. It writes the A11, B11, A21 and B21 columns into
' data\Waves.citi under the directory held in myTextBoxContents. It then clears old marker and
' result files, runs RunADS.cmd, polls for data\dummy.txt, runs CloseADS.cmd and reads a result
' file into a RealMatrix. Errors are reported through MechanismList1.ErrorReport with FatalError
' set, and a 1-by-2 RealMatrix is returned instead of data.
Imports Complex_Number_Class
Imports Complex_Number_Class.modDeembed
Imports Complex_Number_Class.modComplexFunctions
Imports System.IO.File
Imports Complex_Number_Class.modMathFunctions
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary

Partial Public Module PostProcessorModule

#Region "Da_Li"

    Partial Public Class Post_Run_ADS
        Implements ICloneable

        ''' <summary>
        ''' Builds the CITI file, runs ADS and returns data\Model_variables.txt as a ".variables"
        ''' matrix with one row per line. MechValues(0) supplies the count, and MechValues(1) to
        ''' MechValues(count) supply the wave data through late-bound calls, so the array must hold
        ''' at least count + 1 entries.
        ''' </summary>
        Public Function getRealMatrix(MechValues As Object(), MechanismList1 As MechanismList, MultipleModelInput() As Object) As Object()

            Dim path As String
            Dim wFilesNumber As Integer = MechValues(0).MechanismValue(MechanismList1)
            ' Both sides of the Or are evaluated, and the test is true whenever the count is
            ' outside 1 to 20. For example, 0 and 21 both fail, while 1 and 20 pass.
            If Not wFilesNumber >= 1 Or Not wFilesNumber <= 20 Then
                MechanismList1.ErrorReport = "The number of wave files must be between 1 and 20!"
                MechanismList1.FatalError = True
                ' The returned 1-by-2 matrix carries no data; the failure itself is recorded on
                ' MechanismList1.
                Return ToArray(New RealMatrix(1, 2))
            End If
            path = myTextBoxContents.Trim

            ' Makes sure the path ends in a backslash so that "data\" and the .cmd names can be
            ' appended directly. For example, "C:\proj" becomes "C:\proj\". The path must be
            ' non-empty, because its last character is read.
            If path(path.Length - 1) <> "\" Then path = path & "\"

            Dim CiTiFileName As String = "Waves.citi"
            ' This frequency list is the reference grid. It supplies nfreq and the FREQ values,
            ' and every wave input is checked against its row count and first value.
            Dim myFrequencyList As RealMatrix = MechanismList1.FrequencyList
            Dim nwaves As Integer = wFilesNumber
            Dim nfreq As Integer = myFrequencyList.NRows
            Dim wFilesAux(wFilesNumber - 1) As String
            Dim fAux(myFrequencyList.NRows - 1) As String

            ' Wave indices are written as text starting at 0. For example, a count of 2 gives "0"
            ' and "1" for the NWaves variable list.
            For i = 0 To wFilesNumber - 1
                wFilesAux(i) = i.ToString
            Next

            For i = 1 To fAux.Length
                fAux(i - 1) = myFrequencyList.Element(i, 1).ToString
            Next

            ' Each array holds one "re,im" string per pair of wave and frequency, so its length is
            ' count * nfreq.
            Dim A11parameter(wFilesNumber * myFrequencyList.NRows - 1) As String
            Dim B11parameter(wFilesNumber * myFrequencyList.NRows - 1) As String
            Dim A21parameter(wFilesNumber * myFrequencyList.NRows - 1) As String
            Dim B21parameter(wFilesNumber * myFrequencyList.NRows - 1) As String
            Dim C11parameter(wFilesNumber * myFrequencyList.NRows - 1) As String
            Dim D11parameter(wFilesNumber * myFrequencyList.NRows - 1) As String
            Dim C21parameter(wFilesNumber * myFrequencyList.NRows - 1) As String
            Dim D21parameter(wFilesNumber * myFrequencyList.NRows - 1) As String

            ' WriteAllText creates or overwrites the file, so nothing from an earlier run
            ' survives. All later writes append in this order: header, DATA declarations, the
            ' NWaves list, the FREQ list, then one BEGIN/END block per DATA line.
            WriteAllText(path & "data\" & CiTiFileName, "CITIFILE A.01.01" & vbNewLine)
            AppendAllText(path & "data\" & CiTiFileName, "NAME WAVE" & vbNewLine)
            AppendAllText(path & "data\" & CiTiFileName, "VAR NWaves MAG " & nwaves.ToString & vbNewLine)
            AppendAllText(path & "data\" & CiTiFileName, "VAR FREQ MAG " & nfreq.ToString & vbNewLine)
            AppendAllText(path & "data\" & CiTiFileName, "DATA A11 RI" & vbNewLine)
            AppendAllText(path & "data\" & CiTiFileName, "DATA B11 RI" & vbNewLine)
            AppendAllText(path & "data\" & CiTiFileName, "DATA A21 RI" & vbNewLine)
            AppendAllText(path & "data\" & CiTiFileName, "DATA B21 RI" & vbNewLine)
            AppendAllText(path & "data\" & CiTiFileName, "VAR_LIST_BEGIN" & vbNewLine)
            AppendAllLines(path & "data\" & CiTiFileName, wFilesAux)
            AppendAllText(path & "data\" & CiTiFileName, "VAR_LIST_END" & vbNewLine)
            AppendAllText(path & "data\" & CiTiFileName, "VAR_LIST_BEGIN" & vbNewLine)
            AppendAllLines(path & "data\" & CiTiFileName, fAux)
            AppendAllText(path & "data\" & CiTiFileName, "VAR_LIST_END" & vbNewLine)

            For i = 1 To wFilesNumber
                Dim mydata As RealMatrix = MechValues(i).getSParams(MechanismList1)
                ' Only the row count and the first frequency are compared. A return here leaves
                ' Waves.citi holding only the header and the variable lists.
                If myFrequencyList.NRows <> mydata.NRows Or myFrequencyList.Element(1, 1) <> mydata.Element(1, 1) Then
                    MechanismList1.ErrorReport = "The frequencies do not match"
                    MechanismList1.FatalError = True
                    Return ToArray(New RealMatrix(1, 2))
                End If

                ' The input's type must be ".w2p" in any letter case, and it must have 17 columns,
                ' which are read below as column 1 followed by eight real and imaginary pairs in
                ' columns 2 to 17.
                If mydata.DataType.ToLower <> ".w2p" Or Not mydata.NCols = 17 Then
                    MechanismList1.ErrorReport = "The input was not a wave file"
                    MechanismList1.FatalError = True
                    Return ToArray(New RealMatrix(1, 2))
                End If

                For ii = 1 To myFrequencyList.NRows
                    ' The index is wave-major, with frequency varying fastest. For example, with
                    ' nfreq 3, wave i = 2 and row ii = 1 give (2-1)*3 + 0 = 3. Each value pair is
                    ' joined as "re,im", so 0.5 and -0.1 become "0.5,-0.1".
                    A11parameter((i - 1) * myFrequencyList.NRows + (ii - 1)) = String.Join(",", {mydata.Element(ii, 2).ToString, mydata.Element(ii, 3).ToString})
                    B11parameter((i - 1) * myFrequencyList.NRows + (ii - 1)) = String.Join(",", {mydata.Element(ii, 4).ToString, mydata.Element(ii, 5).ToString})
                    A21parameter((i - 1) * myFrequencyList.NRows + (ii - 1)) = String.Join(",", {mydata.Element(ii, 6).ToString, mydata.Element(ii, 7).ToString})
                    B21parameter((i - 1) * myFrequencyList.NRows + (ii - 1)) = String.Join(",", {mydata.Element(ii, 8).ToString, mydata.Element(ii, 9).ToString})
                    C11parameter((i - 1) * myFrequencyList.NRows + (ii - 1)) = String.Join(",", {mydata.Element(ii, 10).ToString, mydata.Element(ii, 11).ToString})
                    D11parameter((i - 1) * myFrequencyList.NRows + (ii - 1)) = String.Join(",", {mydata.Element(ii, 12).ToString, mydata.Element(ii, 13).ToString})
                    C21parameter((i - 1) * myFrequencyList.NRows + (ii - 1)) = String.Join(",", {mydata.Element(ii, 14).ToString, mydata.Element(ii, 15).ToString})
                    D21parameter((i - 1) * myFrequencyList.NRows + (ii - 1)) = String.Join(",", {mydata.Element(ii, 16).ToString, mydata.Element(ii, 17).ToString})
                Next

            Next

            ' The four data blocks are appended in the same order as the DATA lines in the header,
            ' each wrapped in BEGIN and END.
            AppendAllText(path & "data\" & CiTiFileName, "BEGIN" & vbNewLine)
            AppendAllLines(path & "data\" & CiTiFileName, A11parameter)
            AppendAllText(path & "data\" & CiTiFileName, "END" & vbNewLine)
            AppendAllText(path & "data\" & CiTiFileName, "BEGIN" & vbNewLine)
            AppendAllLines(path & "data\" & CiTiFileName, B11parameter)
            AppendAllText(path & "data\" & CiTiFileName, "END" & vbNewLine)
            AppendAllText(path & "data\" & CiTiFileName, "BEGIN" & vbNewLine)
            AppendAllLines(path & "data\" & CiTiFileName, A21parameter)
            AppendAllText(path & "data\" & CiTiFileName, "END" & vbNewLine)
            AppendAllText(path & "data\" & CiTiFileName, "BEGIN" & vbNewLine)
            AppendAllLines(path & "data\" & CiTiFileName, B21parameter)
            AppendAllText(path & "data\" & CiTiFileName, "END" & vbNewLine)

            Dim CleanADS As Boolean = False
            ' Old copies of dummy.txt and Model_variables.txt are removed before ADS starts.
            ' Otherwise the wait loop could end at once on an old marker, and the final read could
            ' return old values. If ADS then writes no Model_variables.txt, ReadAllLines throws
            ' rather than reading stale data.
            If My.Computer.FileSystem.FileExists(path & "data\" & "dummy.txt") Then
                Delete(path & "data\" & "dummy.txt")
            End If

            If My.Computer.FileSystem.FileExists(path & "data\" & "Model_variables.txt") Then
                Delete(path & "data\" & "Model_variables.txt")
            End If
            ' With Wait set to True and a 10000 ms timeout, Shell blocks for up to 10 s while
            ' RunADS.cmd runs. It returns either way, and the polling below decides when ADS has
            ' finished.
            Shell(path & "RunADS.cmd", AppWinStyle.MinimizedNoFocus, True, 10000)


            ' This loop ends when dummy.txt exists, and DoEvents keeps the form responsive while it
            ' waits. Without the file after 1000 s the run stops with an error.
            Dim ADSWaitEnd As Date = Now.AddMilliseconds(1000000)
            Do While Not CleanADS And Now < ADSWaitEnd
                CleanADS = Exists(path & "data\" & "dummy.txt")
                Windows.Forms.Application.DoEvents()
            Loop
            If Not CleanADS Then
                MechanismList1.ErrorReport = "ADS wrote no dummy.txt within 1000 s"
                MechanismList1.FatalError = True
                Return ToArray(New RealMatrix(1, 2))
            End If
            ' CloseADS.cmd runs only after the marker has appeared. The marker is then deleted so
            ' that the next run starts without it.
            Shell(path & "CloseADS.cmd", AppWinStyle.MinimizedNoFocus, True, 10000)
            Delete(path & "data\" & "dummy.txt")


            Dim myOUtput As String() = ReadAllLines(path & "data\" & "Model_variables.txt")
            ' Each output line becomes one row, with its 1-based line number in column 1 and its
            ' text in column 2. For example, a three-line file gives the rows (1, first line), (2,
            ' second line) and (3, third line).
            Dim myCurrentValues As New RealMatrix(myOUtput.Length, 2, ".variables")
            For i = 1 To myOUtput.Length
                myCurrentValues.Element(i, 1) = i
                myCurrentValues.Element(i, 2) = myOUtput(i - 1)
            Next
            Return ToArray(myCurrentValues)

        End Function

    End Class

    ''' <summary>
    ''' Clone serializes the whole object, which needs this attribute on the class and serializable
    ''' field types.
    ''' </summary>
    <Serializable()>
    Public Class Post_Run_ADS_Deembed
        Implements ICloneable
        ''' <summary>
        ''' Holds the ADS working directory given through setTextBoxContents. getRealMatrix reads
        ''' it, and Clone carries it along.
        ''' </summary>
        Dim myTextBoxContents As String = ""

#Region "Input/Output"

        ''' <summary>
        ''' Makes a deep copy by round-tripping the object through a MemoryStream with
        ''' BinaryFormatter. The Seek back to the start is required; without it, Deserialize would
        ''' begin reading at the end of what was just written.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim stream As New MemoryStream()
            Dim formatter As New BinaryFormatter()
            formatter.Serialize(stream, Me)
            stream.Seek(0, SeekOrigin.Begin)
            Return formatter.Deserialize(stream)
        End Function


        Public ReadOnly Property getAllMultipleMeasurementsAtOnce As Boolean
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property getMultipleMeasurements As String
            Get
                Return ""
            End Get
        End Property

        Public ReadOnly Property getTextBoxDescription As String
            Get
                Return "ADS working directory"
            End Get
        End Property

        Public WriteOnly Property setTextBoxContents As String
            Set(ByVal Value As String)
                myTextBoxContents = Value
            End Set
        End Property

        ''' <summary>
        ''' Holds three flags, one for each pull-down slot, none of which is set.
        ''' </summary>
        Public ReadOnly Property getResetOnPullDownSelect As Boolean()
            Get
                Return {False, False, False}
            End Get
        End Property

        ''' <summary>
        ''' Input labels: slot 0 is the wave-file count, and slots 1 and 2 are wave files. This
        ''' matches MechValues(0) and MechValues(1..count) in getRealMatrix.
        ''' </summary>
        Public ReadOnly Property getNameList As String()
            Get
                Dim nameList(2) As String
                nameList(0) = "Number of active wave files (.parameter)"
                For i = 1 To 2
                    nameList(i) = "Wave file " + i.ToString + " (.meas)"
                Next
                Return nameList
            End Get
        End Property

        ''' <summary>
        ''' Lists the input file extensions this post processor accepts.
        ''' </summary>
        Public ReadOnly Property SetFileExtensions As String()
            Get
                Return {".meas", ".meas_archive", ".parameter", ".w2p"}
            End Get
        End Property

        Public ReadOnly Property setFrequencyList As Integer
            Get
                Return 1
            End Get
        End Property

        Public ReadOnly Property setTimeList As Integer
            Get
                Return -1
            End Get
        End Property

        ''' <summary>
        ''' All three pull-down lists are Nothing, so no choices are offered.
        ''' </summary>
        Public ReadOnly Property getPullDownList1 As String()
            Get
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property getPullDownList2 As String()
            Get
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property getPullDownList3 As String()
            Get
                Return Nothing
            End Get
        End Property

        Private myPullDownSelection1 As Integer = -1
        Private myPullDownSelection2 As Integer = -1
        Private myPullDownSelection3 As Integer = -1

        ''' <summary>
        ''' Value must have at least three elements, because indices 0 to 2 are read. The selections
        ''' are stored but not used by the code in this class.
        ''' </summary>
        Public WriteOnly Property setPullDownSelections As Integer()
            Set(ByVal Value As Integer())
                myPullDownSelection1 = Value(0)
                myPullDownSelection2 = Value(1)
                myPullDownSelection3 = Value(2)
            End Set
        End Property


        Public ReadOnly Property getDescription As String()
            Get
                Dim description As String() = {
                "This post processor calls ADS with the input wave file, perform nonlinear deembedding and save data to disk.", Nothing,
                "The default frequency list is determined from the first wavefile input to the post processor.", Nothing,
                "Set the path of the ADS project folder, e.g. C:\...\adsproject_wrk\", Nothing,
                "See the Help for applying the right settings.", Nothing,
                "Written by Alex Morgan."}
                Return description
            End Get
        End Property

        ''' <summary>
        ''' Matches the ".complex" type given to the matrix built from currents.txt.
        ''' </summary>
        Public ReadOnly Property getResultExtension As String
            Get
                Return ".complex"
            End Get
        End Property

        Public ReadOnly Property getTitle As String
            Get
                Return "Use ADS to perform nonlinear de-embedding"
            End Get
        End Property

        Public ReadOnly Property setConditionLocations As Integer()
            Get
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property setConditionNameList As String()
            Get
                Return Nothing
            End Get
        End Property

#End Region


        ''' <summary>
        ''' Writes the same Waves.citi as Post_Run_ADS and runs ADS the same way. It reads columns 2
        ''' to 17 of any input whose frequencies match. It returns data\currents.txt as a ".complex"
        ''' matrix with one row per frequency, then deletes currents.txt and Waves.citi.
        ''' </summary>
        Public Function getRealMatrix(MechValues As Object(), MechanismList1 As MechanismList, MultipleModelInput() As Object) As Object()

            Dim path As String
            Dim wFilesNumber As Integer = MechValues(0).MechanismValue(MechanismList1)
            If Not wFilesNumber >= 1 Or Not wFilesNumber <= 20 Then
                MechanismList1.ErrorReport = "The number of wave files must be between 1 and 20!"
                MechanismList1.FatalError = True
                Return ToArray(New RealMatrix(1, 2))
            End If
            ' The inputs after index 0 must cover the count. For example, a count of 2 with
            ' MechValues.Length 3 passes, while a count of 3 with the same length fails.
            If wFilesNumber > MechValues.Length - 1 Then
                MechanismList1.ErrorReport = "The number of wave files exceeds the number of wave file inputs!"
                MechanismList1.FatalError = True
                Return ToArray(New RealMatrix(1, 2))
            End If
            path = myTextBoxContents.Trim

            If path(path.Length - 1) <> "\" Then path = path & "\"

            Dim CiTiFileName As String = "Waves.citi"
            Dim myFrequencyList As RealMatrix = MechanismList1.FrequencyList
            Dim nwaves As Integer = wFilesNumber
            Dim nfreq As Integer = myFrequencyList.NRows
            Dim wFilesAux(wFilesNumber - 1) As String
            Dim fAux(myFrequencyList.NRows - 1) As String

            For i = 0 To wFilesNumber - 1
                wFilesAux(i) = i.ToString
            Next

            For i = 1 To fAux.Length
                fAux(i - 1) = myFrequencyList.Element(i, 1).ToString
            Next

            Dim A11parameter(wFilesNumber * myFrequencyList.NRows - 1) As String
            Dim B11parameter(wFilesNumber * myFrequencyList.NRows - 1) As String
            Dim A21parameter(wFilesNumber * myFrequencyList.NRows - 1) As String
            Dim B21parameter(wFilesNumber * myFrequencyList.NRows - 1) As String
            Dim C11parameter(wFilesNumber * myFrequencyList.NRows - 1) As String
            Dim D11parameter(wFilesNumber * myFrequencyList.NRows - 1) As String
            Dim C21parameter(wFilesNumber * myFrequencyList.NRows - 1) As String
            Dim D21parameter(wFilesNumber * myFrequencyList.NRows - 1) As String

            WriteAllText(path & "data\" & CiTiFileName, "CITIFILE A.01.01" & vbNewLine)
            AppendAllText(path & "data\" & CiTiFileName, "NAME WAVE" & vbNewLine)
            AppendAllText(path & "data\" & CiTiFileName, "VAR NWaves MAG " & nwaves.ToString & vbNewLine)
            AppendAllText(path & "data\" & CiTiFileName, "VAR FREQ MAG " & nfreq.ToString & vbNewLine)
            AppendAllText(path & "data\" & CiTiFileName, "DATA A11 RI" & vbNewLine)
            AppendAllText(path & "data\" & CiTiFileName, "DATA B11 RI" & vbNewLine)
            AppendAllText(path & "data\" & CiTiFileName, "DATA A21 RI" & vbNewLine)
            AppendAllText(path & "data\" & CiTiFileName, "DATA B21 RI" & vbNewLine)
            AppendAllText(path & "data\" & CiTiFileName, "VAR_LIST_BEGIN" & vbNewLine)
            AppendAllLines(path & "data\" & CiTiFileName, wFilesAux)
            AppendAllText(path & "data\" & CiTiFileName, "VAR_LIST_END" & vbNewLine)
            AppendAllText(path & "data\" & CiTiFileName, "VAR_LIST_BEGIN" & vbNewLine)
            AppendAllLines(path & "data\" & CiTiFileName, fAux)
            AppendAllText(path & "data\" & CiTiFileName, "VAR_LIST_END" & vbNewLine)

            For i = 1 To wFilesNumber
                Dim mydata As RealMatrix = MechValues(i).getSParams(MechanismList1)
                ' Only the row count and the first frequency are compared. Returning here leaves a
                ' partly written Waves.citi in place.
                If myFrequencyList.NRows <> mydata.NRows Or myFrequencyList.Element(1, 1) <> mydata.Element(1, 1) Then
                    MechanismList1.ErrorReport = "The frequencies do not match"
                    MechanismList1.FatalError = True
                    Return ToArray(New RealMatrix(1, 2))
                End If
                For ii = 1 To myFrequencyList.NRows
                    ' Uses the same wave-major index and "re,im" pairing as above: with nfreq 4,
                    ' wave 2 and row 1 give index 4.
                    A11parameter((i - 1) * myFrequencyList.NRows + (ii - 1)) = String.Join(",", {mydata.Element(ii, 2).ToString, mydata.Element(ii, 3).ToString})
                    B11parameter((i - 1) * myFrequencyList.NRows + (ii - 1)) = String.Join(",", {mydata.Element(ii, 4).ToString, mydata.Element(ii, 5).ToString})
                    A21parameter((i - 1) * myFrequencyList.NRows + (ii - 1)) = String.Join(",", {mydata.Element(ii, 6).ToString, mydata.Element(ii, 7).ToString})
                    B21parameter((i - 1) * myFrequencyList.NRows + (ii - 1)) = String.Join(",", {mydata.Element(ii, 8).ToString, mydata.Element(ii, 9).ToString})
                    C11parameter((i - 1) * myFrequencyList.NRows + (ii - 1)) = String.Join(",", {mydata.Element(ii, 10).ToString, mydata.Element(ii, 11).ToString})
                    D11parameter((i - 1) * myFrequencyList.NRows + (ii - 1)) = String.Join(",", {mydata.Element(ii, 12).ToString, mydata.Element(ii, 13).ToString})
                    C21parameter((i - 1) * myFrequencyList.NRows + (ii - 1)) = String.Join(",", {mydata.Element(ii, 14).ToString, mydata.Element(ii, 15).ToString})
                    D21parameter((i - 1) * myFrequencyList.NRows + (ii - 1)) = String.Join(",", {mydata.Element(ii, 16).ToString, mydata.Element(ii, 17).ToString})

                Next
            Next

            AppendAllText(path & "data\" & CiTiFileName, "BEGIN" & vbNewLine)
            AppendAllLines(path & "data\" & CiTiFileName, A11parameter)
            AppendAllText(path & "data\" & CiTiFileName, "END" & vbNewLine)
            AppendAllText(path & "data\" & CiTiFileName, "BEGIN" & vbNewLine)
            AppendAllLines(path & "data\" & CiTiFileName, B11parameter)
            AppendAllText(path & "data\" & CiTiFileName, "END" & vbNewLine)
            AppendAllText(path & "data\" & CiTiFileName, "BEGIN" & vbNewLine)
            AppendAllLines(path & "data\" & CiTiFileName, A21parameter)
            AppendAllText(path & "data\" & CiTiFileName, "END" & vbNewLine)
            AppendAllText(path & "data\" & CiTiFileName, "BEGIN" & vbNewLine)
            AppendAllLines(path & "data\" & CiTiFileName, B21parameter)
            AppendAllText(path & "data\" & CiTiFileName, "END" & vbNewLine)


            ' Checks for old currents.txt and dummy.txt and deletes them before launch. This way
            ' the wait loop waits for a new marker, and the result read comes from this run.
            Dim currentsExists As Boolean = My.Computer.FileSystem.FileExists(path & "data\" & "currents.txt")
            Dim CleanADS As Boolean = My.Computer.FileSystem.FileExists(path & "data\" & "dummy.txt")
            If currentsExists Then
                Delete(path & "data\" & "currents.txt")
            End If
            If CleanADS Then
                Delete(path & "data\" & "dummy.txt")
            End If


            ' CleanADS was reused to record whether an old marker existed, so it must be reset
            ' here. Otherwise the wait loop would be skipped when an old dummy.txt had been found.
            CleanADS = False
            Shell(path & "RunADS.cmd", AppWinStyle.MinimizedNoFocus, True, 10000)
            ' This loop spins without DoEvents. The calling thread stays busy until dummy.txt
            ' appears, or for 1000 s, after which the run stops with an error.
            Dim ADSWaitEnd As Date = Now.AddMilliseconds(1000000)
            Do While Not CleanADS And Now < ADSWaitEnd
                CleanADS = Exists(path & "data\" & "dummy.txt")
            Loop
            If Not CleanADS Then
                MechanismList1.ErrorReport = "ADS wrote no dummy.txt within 1000 s"
                MechanismList1.FatalError = True
                Return ToArray(New RealMatrix(1, 2))
            End If
            Shell(path & "CloseADS.cmd", AppWinStyle.MinimizedNoFocus, True, 10000)
            Delete(path & "data\" & "dummy.txt")
            ' currents.txt must have at least nfreq lines, because one line is read per frequency.
            Dim myOUtput As String() = ReadAllLines(path & "data\" & "currents.txt")
            ' The column count comes from the first line split on single spaces. Consecutive
            ' spaces produce empty tokens that still count as columns, and no later line may have
            ' more tokens than the first.
            Dim myAuxVector As String() = myOUtput(0).Split(" ")
            Dim myCurrentValues As New RealMatrix(fAux.Length, myAuxVector.Length, ".complex")
            For i = 1 To fAux.Length
                Dim myAuxVector2 As String() = myOUtput(i - 1).Split(" ")
                ' Token 0 of each line is not copied; column 1 instead takes the frequency text
                ' from fAux passed through ValInternational. For example, with a first line "1 0.3
                ' 0.4", the matrix has 3 columns and row 1 becomes (f1, 0.3, 0.4).
                myCurrentValues.Element(i, 1) = ValInternational(fAux(i - 1))
                For ii = 2 To myAuxVector2.Length
                    ' Each token is assigned as text, so its conversion depends on how
                    ' RealMatrix.Element accepts a String.
                    myCurrentValues.Element(i, ii) = myAuxVector2(ii - 1)
                Next
            Next

            ' The result file and the CITI file are removed after reading. The next call creates
            ' Waves.citi again with WriteAllText.
            Delete(path & "data\" & "currents.txt")
            Delete(path & "data\" & CiTiFileName)
            Return ToArray(myCurrentValues)

        End Function

    End Class

#End Region
#Region "Tekronix_fit"
    ' Post_TektronixFit is PostProcessorModule.3.vb (metadata, Clone) and .4.vb (getRealMatrix).

#End Region

End Module
