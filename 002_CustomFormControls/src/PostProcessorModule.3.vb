' Provides signal generation, MATLAB hand-off and S-parameter column shuffling for the
' post-processor module, plus the fixed option set of one post processor class.
' GenerateQAMTestSignal places pulse-shaped I/Q symbols on a carrier over a caller's time grid and
' can add uniform noise scaled to the signal's mean power. PRBS produces a pseudo-random bit
' sequence of length 2^N−1 from a rotating shift register. MatLabInit must run before
' StoreParametersForMatLab, because it creates the FileExchange folder that it returns through
' myMatLabPath and that folder receives the parameter file. S2PintoS4P scatters two two-port
' tables into a four-port table, and S4PintoS2P gathers them back with mirror-image column maps
' for each selection.
Imports Complex_Number_Class
Imports vb = Microsoft.VisualBasic
Imports System.ComponentModel
Imports System.Threading
Imports Agilent.SA.Vsa
Imports CustomFormControls.CryptoPlusNameSpace
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Math

Partial Public Module PostProcessorModule
    ''' <summary>
    ''' Returns a one-column matrix with one row per row of Times. Times must have at least two
    ''' rows, and only the first interval sets the filter's sample step, so the grid is taken as
    ''' evenly spaced. Each symbol's pulse is centred at sample 1+(j−1)·kStep, which makes kStep the
    ''' symbol spacing in samples. Pulses that run past the last row wrap back to the start.
    ''' </summary>
    Private Function GenerateQAMTestSignal(ByRef Times As RealMatrix, _
                                           ByVal Fc As Double, _
                                           ByVal Tsym As Double, _
                                           ByVal NSymbols As Double, _
                                           ByVal kStep As Integer, _
                                           ByVal Measured As Boolean, _
                                           Optional ByVal ConstellationType As Integer = 2, _
                                           Optional ByVal Seed As Integer = 10, _
                                           Optional ByVal NoiseType As Integer = 0, _
                                           Optional ByVal SymbolRandomizationType As Integer = 0) As RealMatrix

        Dim TestPRBS = PRBS(4)

        Dim SymbolsI As New RealMatrix(1, 1)
        Dim SymbolsQ As New RealMatrix(1, 1)
        ' Types −1 and 0 build symbols from a bit stream. Any other value is offset by 9 before it
        ' is passed on, so type 1 passes 10.
        Select Case SymbolRandomizationType
            Case -1, 0
                GenerateSymbolsFromPRBSBitStream(SymbolsI, SymbolsQ, NSymbols, ConstellationType)
            Case Else
                GenerateSymbols(SymbolsI, SymbolsQ, NSymbols, ConstellationType, SymbolRandomizationType + 9)
        End Select

        ' The last argument is the sample spacing, taken from the first two time points. The
        ' result is read below as a single column of filter taps.
        Dim Filter = sqrtRaisedCosine(Tsym, 21, 0.35, Times.Element(2, 1) - Times.Element(1, 1))

        Dim NewTimes As New RealMatrix(Times.NRows, 1)
        ' Half-width of the tap column. With 21 taps, (21−1)/2 = 10, so k runs from −10 to 10 and
        ' k+DeltaT+1 indexes taps 1 to 21. The tap count must be odd for that index to cover
        ' exactly rows 1 to NRows.
        Dim DeltaT As Integer = (Filter.NRows - 1) / 2
        Dim k As Integer, j As Integer
        Dim PhaseShift As Double
        PhaseShift = 0.0
        ' Measured adds a fixed carrier phase offset and also forces the noise block below to run.
        If Measured Then PhaseShift = 0.68
        For j = 1 To NSymbols
            For k = -DeltaT To DeltaT
                ' Example: with 100 rows, kStep 10, j=1 and k=−3 give Loc −2, which the loops
                ' below wrap to 98. j=11 and k=0 give 101, which wraps to 1.
                Dim Loc As Integer : Loc = 1 + k + (j - 1) * kStep
                While Loc > Times.NRows : Loc -= Times.NRows : End While
                While Loc < 1 : Loc += Times.NRows : End While 'This isn't quite what you want, but it at least keeps the pulse from processing over.
                ' Upconversion: each tap adds I·h·cos(2πFc·t+φ) and subtracts Q·h·sin(2πFc·t+φ) at
                ' that sample. Using += lets neighbouring symbols' pulses overlap and sum.
                NewTimes.Element(Loc, 1) += SymbolsI.Element(j, 1) * Filter.Element(k + DeltaT + 1, 1) * Cos(2 * pi * Fc * Times.Element(Loc, 1) + PhaseShift)
                NewTimes.Element(Loc, 1) -= SymbolsQ.Element(j, 1) * Filter.Element(k + DeltaT + 1, 1) * Sin(2 * pi * Fc * Times.Element(Loc, 1) + PhaseShift)
            Next
        Next

        If Measured Or NoiseType > 0 Then
            ' Seeded from the randomization type, so a given type always produces the same noise
            ' sequence.
            Dim ObjGenerator As New Random(SymbolRandomizationType + 20)
            Dim Energy As Double = 0
            ' Mean power of the noiseless signal: the sum of squares divided by the row count.
            For j = 1 To Times.NRows
                Energy += NewTimes.Element(j, 1) * NewTimes.Element(j, 1)
            Next
            Energy /= Times.NRows
            Dim AmpScale As Double = 0
            ' AmpScale is the square root of a power ratio times Energy. The added noise is
            ' AmpScale·(U−0.5) with U uniform on [0,1), whose variance is AmpScale²/12. Example:
            ' Energy 0.04 with type 2 gives AmpScale 0.2 and noise within ±0.1. Types outside 0 to
            ' 7 leave AmpScale at 0.
            Select Case NoiseType
                Case 0
                    AmpScale = 0
                Case 1 '10Énoise  --- Does not correpsond to a specific time
                    AmpScale = Sqrt(10 * Energy)
                Case 2 'noise     --- Does not correpsond to a specific time
                    AmpScale = Sqrt(Energy)
                Case 3 '0.1ÉNoise --- at 6000 times  (-10 dB)
                    AmpScale = Sqrt(0.1 * Energy)
                Case 4 '0.01ÉNoise --- at 60000 times (-20 dB)
                    AmpScale = Sqrt(0.01 * Energy)     'This corresponds to 40 dB signal/noise
                Case 5 '0.001ÉNoise --- at 600000 times (-30dB)
                    AmpScale = Sqrt(0.001 * Energy)     'This corresponds to 50 dB signal/noise
                Case 6 '0.0001ÉNoise --- at 6000000 times (-40dB)
                    AmpScale = Sqrt(0.0001 * Energy)     'This corresponds to 60 dB signal/noise
                Case 7 '0.00001ÉNoise --- at 60000000 times (-50dB)
                    AmpScale = Sqrt(0.00001 * Energy)     'This corresponds to 70 dB signal/noise
            End Select
            ' This loop still runs when AmpScale is 0 (Measured with type 0) and then adds zero to
            ' every sample.
            For j = 1 To Times.NRows
                NewTimes.Element(j, 1) += AmpScale * (ObjGenerator.NextDouble() - 0.5)
            Next
        End If

        Return NewTimes
    End Function

    ''' <summary>
    ''' Returns 2^N−1 bits from an N-cell register that starts all True. Instead of shifting cells,
    ''' it moves two indices downward around the array: Go, the output and feedback cell, and
    ''' Terminate, the cell just below it. Each step outputs the Go cell and overwrites it with
    ''' Terminate XOR Go. N must be at least 2, or Terminate starts at −1 and the first read fails.
    ''' </summary>
    Private Function PRBS(ByVal N As Integer) As Boolean()
        Dim i As Integer, j As Integer, kstar As Integer
        Dim Terminate As Integer = N - 2
        Dim Go = N - 1

        Dim ShiftRegister(N - 1) As Boolean

        ' 2^N is a Double converted to Integer; N=4 gives 15 bits.
        Dim GenLength As Integer = 2 ^ N - 1
        Dim Sequence(GenLength - 1) As Boolean

        For i = 0 To N - 1 'Initialize register
            ShiftRegister(i) = True
        Next
        ' For N=4 the first five outputs are True, True, True, True, False. Cells 3, 2 and 1 each
        ' output True and become False. Cell 0 outputs True and becomes cell 3 XOR cell 0 = True.
        ' Then cell 3 outputs its new False.
        For i = 0 To GenLength - 1
            Sequence(i) = ShiftRegister(Go)
            ShiftRegister(Go) = ShiftRegister(Terminate) Xor ShiftRegister(Go)
            ' Both indices wrap from 0 to N−1 together, which keeps Terminate one cell below Go
            ' modulo N.
            Terminate -= 1 : If Terminate < 0 Then Terminate = N - 1
            Go -= 1 : If Go < 0 Then Go = N - 1
        Next
        Return Sequence
        'False = 0 and True = 1

    End Function

#Region " Mechanism Subroutines"

    ''' <summary>
    ''' Prepares a folder for a MATLAB run: it writes the three program files, the text-box input
    ''' and the frequency and time lists, then starts MATLAB once to run the initialization script.
    ''' Results return through ByRef arguments. MatLabDir and myMatLabFileName are set before any
    ''' early exit, but myMatLabPath is set only after the program files are written. A missing
    ''' built-in module or a MATLAB failure is reported through FatalError and ErrorReport on
    ''' MechanismList1 and ends the method.
    ''' </summary>
    Private Sub MatLabInit( _
        ByRef MechanismList1 As MechanismList, _
        ByRef MechValues() As Object, _
        ByVal myMatLabInit As String, _
        ByVal myMatLabMain As String, _
        ByVal myMatLabSubs As String, _
        ByVal myPullDownSelection As Integer, _
        ByVal myTextBoxContents As String, _
        ByRef myMatLabFileName As String, _
        ByRef myMatLabPath As String, ByRef MatLabDir As String)

        'Call this directly to check to make sure MatLab Works.
        '....
        'Check for prescence of MatLab file. If it's not there, add it.
        MatLabDir = MechanismList1.SaveDirectory
        ' When the save directory is Nothing or empty, a MUF_MatLab folder under the temp folder
        ' is used instead. Only the parent path of the generated temp name is kept.
        Dim myFlag As Boolean = False
        myFlag = IsNothing(MatLabDir)
        If Not myFlag Then myFlag = MatLabDir = ""
        If myFlag Then MatLabDir = My.Computer.FileSystem.GetParentPath(My.Computer.FileSystem.GetTempFileName) & "\MUF_MatLab"
        If Not My.Computer.FileSystem.DirectoryExists(MatLabDir) Then My.Computer.FileSystem.CreateDirectory(MatLabDir)
        myMatLabFileName = MatLabDir & "\MatLabProgram.m"
        Dim myMatLabIFileName = MatLabDir & "\MatLabProgram_Initialize.m"
        Dim ZipFileName = MatLabDir & "\MatLabProgram_Subroutines.zip"
        ' Selection 0 or below writes the Base64 payloads passed in. Any positive selection writes
        ' bytes held by the first three MechValues entries.
        If myPullDownSelection <= 0 Then 'Generate new file from preprogrammed values
            'Add Binary .m to Directory
            If myMatLabInit = "" Then
                MechanismList1.ErrorReport = "Default MatLab module not yet defined!"
                MechanismList1.FatalError = True
                Exit Sub
            End If
            ' FromBase64String throws FormatException on malformed text, and nothing here catches
            ' it.
            Dim MatLabIBytes = Convert.FromBase64String(myMatLabInit)
            Dim myMatLabMainBytes = Convert.FromBase64String(myMatLabMain)
            Dim myMatLabSubsBytes = Convert.FromBase64String(myMatLabSubs)
            IO.File.WriteAllBytes(myMatLabIFileName, MatLabIBytes)   'This is overwritten every time
            IO.File.WriteAllBytes(myMatLabFileName, myMatLabMainBytes)   'This is overwritten every time
            IO.File.WriteAllBytes(ZipFileName, myMatLabSubsBytes) 'Information is stored in vb code.
        Else 'Generate new file from stored custom values
            ' These are late-bound calls, so MechValues(0) to MechValues(2) must expose getBytes.
            ' They must also follow the same init, main, subroutines order as the built-in branch.
            Dim IBytes = MechValues(0).getBytes
            Dim MainBytes = MechValues(1).getBytes
            Dim SubsBytes = MechValues(2).getBytes
            IO.File.WriteAllBytes(myMatLabIFileName, IBytes)   'This is overwritten every time
            IO.File.WriteAllBytes(myMatLabFileName, MainBytes)   'This is overwritten every time
            IO.File.WriteAllBytes(ZipFileName, SubsBytes) 'Information is stored in vb code.
        End If

        '....
        'Write text file to input data to MatLab.
        myMatLabPath = MatLabDir & "\FileExchange"
        If Not My.Computer.FileSystem.DirectoryExists(myMatLabPath) Then My.Computer.FileSystem.CreateDirectory(myMatLabPath)
        ' Passing False overwrites any earlier TextInput.txt rather than appending to it.
        My.Computer.FileSystem.WriteAllText(myMatLabPath & "\TextInput.txt", myTextBoxContents, False)

        'Write Frequency and Time Data calculated by MUF to MatLab.  This ignores the possibility of changing step size.
        Dim myFrequencyList = New RealMatrix(MechanismList1.FrequencyList.NRows, 2, ".variables")
        For i = 1 To MechanismList1.FrequencyList.NRows
            myFrequencyList.Element(i, 1) = i
            myFrequencyList.Element(i, 2) = MechanismList1.FrequencyList.Element(i, 1)
        Next
        myFrequencyList.Write(myMatLabPath & "\InputList.variables_binary")

        ' Uses the same index/value layout for the time list, under a different file name.
        Dim myTimeList = New RealMatrix(MechanismList1.TimeList.NRows, 2, ".variables")
        For i = 1 To MechanismList1.TimeList.NRows
            myTimeList.Element(i, 1) = i
            myTimeList.Element(i, 2) = MechanismList1.TimeList.Element(i, 1)
        Next
        myTimeList.Write(myMatLabPath & "\SuggestedOutputList.variables_binary")
        '....
        'Initialize and test MatLab 
        Try
            ' COM automation of MATLAB. Any exception here, from creating the server to running
            ' the script, is caught and reported.
            Dim myMatLabApp As New MLApp.MLApp
            ' Single quotes are doubled because MATLAB ends a quoted string at a lone quote. A
            ' folder name containing an apostrophe therefore still gives a valid cd command.
            myMatLabApp.Execute("cd('" & MatLabDir.Replace("'", "''") & "')")
            ' Runs MatLabProgram_Initialize, built from the main file's name plus _Initialize,
            ' which is the initialize file written above. The preceding cd puts that file in
            ' MATLAB's current folder.
            myMatLabApp.Execute(Path.GetFileNameWithoutExtension(myMatLabFileName) & "_Initialize")
            myMatLabApp.Quit()
        Catch ex As Exception
            MechanismList1.FatalError = True
            MechanismList1.ErrorReport = "MatLab Error: Check license."
            Exit Sub
        End Try

        ' Reached only after MATLAB quits without error; it blocks the calling thread for one
        ' second.
        System.Threading.Thread.Sleep(1000)

    End Sub

    ''' <summary>
    ''' Writes one row per MechValues entry to MatLabParameters.variables_binary in myMatLabPath, so
    ''' MatLabInit must have created that folder first. Column 1 holds the 1-based index. Column 2
    ''' is filled only from index 4 onward, past the three entries MatLabInit reads as file bytes,
    ''' and only for entries without typed S-parameters.
    ''' </summary>
    Public Sub StoreParametersForMatLab(ByRef MechanismList1 As MechanismList, ByRef MechValues() As Object, ByVal myMatLabPath As String)

        Dim myMatLabParameters = New RealMatrix(MechValues.Count, 2, ".variables")
        For i = 1 To MechValues.Count
            myMatLabParameters.Element(i, 1) = i
            ' Example: with five entries, rows 4 and 5 may receive MechanismValue. Rows 1 to 3
            ' keep whatever the new matrix held in column 2.
            If i >= 4 Then
                Dim mySParams As RealMatrix = MechValues(i - 1).getSParams(MechanismList1)
                ' OrElse stops before DataType is read when getSParams returned Nothing. Entries
                ' that return typed S-parameters get nothing written to column 2.
                If IsNothing(mySParams) OrElse IsNothing(mySParams.DataType) Then
                    myMatLabParameters.Element(i, 2) = MechValues(i - 1).MechanismValue(MechanismList1)
                End If
            End If
        Next
        myMatLabParameters.Write(myMatLabPath & "\MatLabParameters.variables_binary")

    End Sub

#End Region

#Region " Similar Programs"

    ''' <summary>
    ''' Scatters columns 2 to 9 of two two-port tables into a four-port result, row by row over the
    ''' rows of myRealMatrix0. The result needs at least 33 columns, and myRealMatrix1 needs at
    ''' least as many rows as myRealMatrix0. Column 1 of the result is never written. Index −1 or 0
    ''' uses the base map, 1 swaps the first input's destinations, 2 the second's and 3 both; any
    ''' other value writes nothing.
    ''' </summary>
    Private Sub S2PintoS4P(ByRef myRealMatrixResult As RealMatrix, ByRef myRealMatrix0 As RealMatrix, ByRef myRealMatrix1 As RealMatrix, ByVal SelectedIndex As Integer)
        Select Case SelectedIndex
            Case -1, 0
                ' Base map for myRealMatrix0: columns 2,3→2,3; 4,5→18,19; 6,7→6,7; 8,9→22,23.
                ' Adjacent pairs always move together.
                For i = 1 To myRealMatrix0.NRows
                    myRealMatrixResult.Element(i, 2) = myRealMatrix0.Element(i, 2)
                    myRealMatrixResult.Element(i, 3) = myRealMatrix0.Element(i, 3)
                    myRealMatrixResult.Element(i, 18) = myRealMatrix0.Element(i, 4)
                    myRealMatrixResult.Element(i, 19) = myRealMatrix0.Element(i, 5)
                    myRealMatrixResult.Element(i, 6) = myRealMatrix0.Element(i, 6)
                    myRealMatrixResult.Element(i, 7) = myRealMatrix0.Element(i, 7)
                    myRealMatrixResult.Element(i, 22) = myRealMatrix0.Element(i, 8)
                    myRealMatrixResult.Element(i, 23) = myRealMatrix0.Element(i, 9)

                    ' Base map for myRealMatrix1: columns 2,3→12,13; 4,5→28,29; 6,7→16,17;
                    ' 8,9→32,33.
                    myRealMatrixResult.Element(i, 12) = myRealMatrix1.Element(i, 2)
                    myRealMatrixResult.Element(i, 13) = myRealMatrix1.Element(i, 3)
                    myRealMatrixResult.Element(i, 28) = myRealMatrix1.Element(i, 4)
                    myRealMatrixResult.Element(i, 29) = myRealMatrix1.Element(i, 5)
                    myRealMatrixResult.Element(i, 16) = myRealMatrix1.Element(i, 6)
                    myRealMatrixResult.Element(i, 17) = myRealMatrix1.Element(i, 7)
                    myRealMatrixResult.Element(i, 32) = myRealMatrix1.Element(i, 8)
                    myRealMatrixResult.Element(i, 33) = myRealMatrix1.Element(i, 9)
                Next
            Case 1
                For i = 1 To myRealMatrix0.NRows
                    ' Compared with the base map, the first input's 2,3 and 8,9 trade destinations
                    ' (to 22,23 and 2,3), and so do 4,5 and 6,7 (to 6,7 and 18,19). The second
                    ' input keeps the base map.
                    myRealMatrixResult.Element(i, 22) = myRealMatrix0.Element(i, 2)
                    myRealMatrixResult.Element(i, 23) = myRealMatrix0.Element(i, 3)
                    myRealMatrixResult.Element(i, 6) = myRealMatrix0.Element(i, 4)
                    myRealMatrixResult.Element(i, 7) = myRealMatrix0.Element(i, 5)
                    myRealMatrixResult.Element(i, 18) = myRealMatrix0.Element(i, 6)
                    myRealMatrixResult.Element(i, 19) = myRealMatrix0.Element(i, 7)
                    myRealMatrixResult.Element(i, 2) = myRealMatrix0.Element(i, 8)
                    myRealMatrixResult.Element(i, 3) = myRealMatrix0.Element(i, 9)

                    myRealMatrixResult.Element(i, 12) = myRealMatrix1.Element(i, 2)
                    myRealMatrixResult.Element(i, 13) = myRealMatrix1.Element(i, 3)
                    myRealMatrixResult.Element(i, 28) = myRealMatrix1.Element(i, 4)
                    myRealMatrixResult.Element(i, 29) = myRealMatrix1.Element(i, 5)
                    myRealMatrixResult.Element(i, 16) = myRealMatrix1.Element(i, 6)
                    myRealMatrixResult.Element(i, 17) = myRealMatrix1.Element(i, 7)
                    myRealMatrixResult.Element(i, 32) = myRealMatrix1.Element(i, 8)
                    myRealMatrixResult.Element(i, 33) = myRealMatrix1.Element(i, 9)
                Next

            Case 2
                For i = 1 To myRealMatrix0.NRows
                    myRealMatrixResult.Element(i, 2) = myRealMatrix0.Element(i, 2)
                    myRealMatrixResult.Element(i, 3) = myRealMatrix0.Element(i, 3)
                    myRealMatrixResult.Element(i, 18) = myRealMatrix0.Element(i, 4)
                    myRealMatrixResult.Element(i, 19) = myRealMatrix0.Element(i, 5)
                    myRealMatrixResult.Element(i, 6) = myRealMatrix0.Element(i, 6)
                    myRealMatrixResult.Element(i, 7) = myRealMatrix0.Element(i, 7)
                    myRealMatrixResult.Element(i, 22) = myRealMatrix0.Element(i, 8)
                    myRealMatrixResult.Element(i, 23) = myRealMatrix0.Element(i, 9)

                    ' The same trade is applied to the second input: 2,3 now go to 32,33, 8,9 to
                    ' 12,13, 4,5 to 16,17 and 6,7 to 28,29.
                    myRealMatrixResult.Element(i, 32) = myRealMatrix1.Element(i, 2)
                    myRealMatrixResult.Element(i, 33) = myRealMatrix1.Element(i, 3)
                    myRealMatrixResult.Element(i, 16) = myRealMatrix1.Element(i, 4)
                    myRealMatrixResult.Element(i, 17) = myRealMatrix1.Element(i, 5)
                    myRealMatrixResult.Element(i, 28) = myRealMatrix1.Element(i, 6)
                    myRealMatrixResult.Element(i, 29) = myRealMatrix1.Element(i, 7)
                    myRealMatrixResult.Element(i, 12) = myRealMatrix1.Element(i, 8)
                    myRealMatrixResult.Element(i, 13) = myRealMatrix1.Element(i, 9)
                Next
            Case 3
                For i = 1 To myRealMatrix0.NRows
                    ' Both inputs use their swapped maps.
                    myRealMatrixResult.Element(i, 22) = myRealMatrix0.Element(i, 2)
                    myRealMatrixResult.Element(i, 23) = myRealMatrix0.Element(i, 3)
                    myRealMatrixResult.Element(i, 6) = myRealMatrix0.Element(i, 4)
                    myRealMatrixResult.Element(i, 7) = myRealMatrix0.Element(i, 5)
                    myRealMatrixResult.Element(i, 18) = myRealMatrix0.Element(i, 6)
                    myRealMatrixResult.Element(i, 19) = myRealMatrix0.Element(i, 7)
                    myRealMatrixResult.Element(i, 2) = myRealMatrix0.Element(i, 8)
                    myRealMatrixResult.Element(i, 3) = myRealMatrix0.Element(i, 9)

                    myRealMatrixResult.Element(i, 32) = myRealMatrix1.Element(i, 2)
                    myRealMatrixResult.Element(i, 33) = myRealMatrix1.Element(i, 3)
                    myRealMatrixResult.Element(i, 16) = myRealMatrix1.Element(i, 4)
                    myRealMatrixResult.Element(i, 17) = myRealMatrix1.Element(i, 5)
                    myRealMatrixResult.Element(i, 28) = myRealMatrix1.Element(i, 6)
                    myRealMatrixResult.Element(i, 29) = myRealMatrix1.Element(i, 7)
                    myRealMatrixResult.Element(i, 12) = myRealMatrix1.Element(i, 8)
                    myRealMatrixResult.Element(i, 13) = myRealMatrix1.Element(i, 9)
                Next
        End Select
    End Sub

    ''' <summary>
    ''' Inverse of S2PintoS4P for the same SelectedIndex: each case reads back exactly the columns
    ''' that case wrote. Running this after S2PintoS4P with the same index therefore restores
    ''' columns 2 to 9 of both inputs. Only 16 of the four-port columns are read, and others such as
    ''' 4,5 or 10,11 are dropped. Column 1 of the outputs is not set, and both outputs need at least
    ''' nine columns.
    ''' </summary>
    Private Sub S4PintoS2P(ByRef myRealMatrix0 As RealMatrix, ByRef myRealMatrix0L As RealMatrix, ByRef myRealMatrix0R As RealMatrix, ByVal SelectedIndex As Integer)
        Select Case SelectedIndex
            Case -1, 0
                For i = 1 To myRealMatrix0.NRows
                    myRealMatrix0L.Element(i, 2) = myRealMatrix0.Element(i, 2)   'These coorepsond to opposite dividioin
                    myRealMatrix0L.Element(i, 3) = myRealMatrix0.Element(i, 3)
                    myRealMatrix0L.Element(i, 4) = myRealMatrix0.Element(i, 18)
                    myRealMatrix0L.Element(i, 5) = myRealMatrix0.Element(i, 19)
                    myRealMatrix0L.Element(i, 6) = myRealMatrix0.Element(i, 6)
                    myRealMatrix0L.Element(i, 7) = myRealMatrix0.Element(i, 7)
                    myRealMatrix0L.Element(i, 8) = myRealMatrix0.Element(i, 22)
                    myRealMatrix0L.Element(i, 9) = myRealMatrix0.Element(i, 23)

                    myRealMatrix0R.Element(i, 2) = myRealMatrix0.Element(i, 12)
                    myRealMatrix0R.Element(i, 3) = myRealMatrix0.Element(i, 13)
                    myRealMatrix0R.Element(i, 4) = myRealMatrix0.Element(i, 28)
                    myRealMatrix0R.Element(i, 5) = myRealMatrix0.Element(i, 29)
                    myRealMatrix0R.Element(i, 6) = myRealMatrix0.Element(i, 16)
                    myRealMatrix0R.Element(i, 7) = myRealMatrix0.Element(i, 17)
                    myRealMatrix0R.Element(i, 8) = myRealMatrix0.Element(i, 32)
                    myRealMatrix0R.Element(i, 9) = myRealMatrix0.Element(i, 33)
                Next
            Case 1
                For i = 1 To myRealMatrix0.NRows
                    ' Example of the inversion: case 1 of S2PintoS4P sent column 2 to column 22,
                    ' so here column 22 returns to column 2.
                    myRealMatrix0L.Element(i, 2) = myRealMatrix0.Element(i, 22)
                    myRealMatrix0L.Element(i, 3) = myRealMatrix0.Element(i, 23)
                    myRealMatrix0L.Element(i, 4) = myRealMatrix0.Element(i, 6)
                    myRealMatrix0L.Element(i, 5) = myRealMatrix0.Element(i, 7)
                    myRealMatrix0L.Element(i, 6) = myRealMatrix0.Element(i, 18)
                    myRealMatrix0L.Element(i, 7) = myRealMatrix0.Element(i, 19)
                    myRealMatrix0L.Element(i, 8) = myRealMatrix0.Element(i, 2)
                    myRealMatrix0L.Element(i, 9) = myRealMatrix0.Element(i, 3)

                    myRealMatrix0R.Element(i, 2) = myRealMatrix0.Element(i, 12)
                    myRealMatrix0R.Element(i, 3) = myRealMatrix0.Element(i, 13)
                    myRealMatrix0R.Element(i, 4) = myRealMatrix0.Element(i, 28)
                    myRealMatrix0R.Element(i, 5) = myRealMatrix0.Element(i, 29)
                    myRealMatrix0R.Element(i, 6) = myRealMatrix0.Element(i, 16)
                    myRealMatrix0R.Element(i, 7) = myRealMatrix0.Element(i, 17)
                    myRealMatrix0R.Element(i, 8) = myRealMatrix0.Element(i, 32)
                    myRealMatrix0R.Element(i, 9) = myRealMatrix0.Element(i, 33)
                Next
            Case 2
                For i = 1 To myRealMatrix0.NRows
                    myRealMatrix0L.Element(i, 2) = myRealMatrix0.Element(i, 2)
                    myRealMatrix0L.Element(i, 3) = myRealMatrix0.Element(i, 3)
                    myRealMatrix0L.Element(i, 4) = myRealMatrix0.Element(i, 18)
                    myRealMatrix0L.Element(i, 5) = myRealMatrix0.Element(i, 19)
                    myRealMatrix0L.Element(i, 6) = myRealMatrix0.Element(i, 6)
                    myRealMatrix0L.Element(i, 7) = myRealMatrix0.Element(i, 7)
                    myRealMatrix0L.Element(i, 8) = myRealMatrix0.Element(i, 22)
                    myRealMatrix0L.Element(i, 9) = myRealMatrix0.Element(i, 23)

                    ' The second output reads the swapped positions, for example column 32 back to
                    ' 2 and column 12 back to 8.
                    myRealMatrix0R.Element(i, 2) = myRealMatrix0.Element(i, 32)
                    myRealMatrix0R.Element(i, 3) = myRealMatrix0.Element(i, 33)
                    myRealMatrix0R.Element(i, 4) = myRealMatrix0.Element(i, 16)
                    myRealMatrix0R.Element(i, 5) = myRealMatrix0.Element(i, 17)
                    myRealMatrix0R.Element(i, 6) = myRealMatrix0.Element(i, 28)
                    myRealMatrix0R.Element(i, 7) = myRealMatrix0.Element(i, 29)
                    myRealMatrix0R.Element(i, 8) = myRealMatrix0.Element(i, 12)
                    myRealMatrix0R.Element(i, 9) = myRealMatrix0.Element(i, 13)
                Next
            Case 3
                For i = 1 To myRealMatrix0.NRows
                    myRealMatrix0L.Element(i, 2) = myRealMatrix0.Element(i, 22)
                    myRealMatrix0L.Element(i, 3) = myRealMatrix0.Element(i, 23)
                    myRealMatrix0L.Element(i, 4) = myRealMatrix0.Element(i, 6)
                    myRealMatrix0L.Element(i, 5) = myRealMatrix0.Element(i, 7)
                    myRealMatrix0L.Element(i, 6) = myRealMatrix0.Element(i, 18)
                    myRealMatrix0L.Element(i, 7) = myRealMatrix0.Element(i, 19)
                    myRealMatrix0L.Element(i, 8) = myRealMatrix0.Element(i, 2)
                    myRealMatrix0L.Element(i, 9) = myRealMatrix0.Element(i, 3)

                    myRealMatrix0R.Element(i, 2) = myRealMatrix0.Element(i, 32)
                    myRealMatrix0R.Element(i, 3) = myRealMatrix0.Element(i, 33)
                    myRealMatrix0R.Element(i, 4) = myRealMatrix0.Element(i, 16)
                    myRealMatrix0R.Element(i, 5) = myRealMatrix0.Element(i, 17)
                    myRealMatrix0R.Element(i, 6) = myRealMatrix0.Element(i, 28)
                    myRealMatrix0R.Element(i, 7) = myRealMatrix0.Element(i, 29)
                    myRealMatrix0R.Element(i, 8) = myRealMatrix0.Element(i, 12)
                    myRealMatrix0R.Element(i, 9) = myRealMatrix0.Element(i, 13)
                Next
        End Select
    End Sub

#End Region

    <Serializable()> _
    Partial Public Class Post_TektronixFit
        Implements ICloneable
        ''' <summary>
        ''' Normalizes the magnitude and removes a fitted linear phase from a response function
        ''' (getRealMatrix in PostProcessorModule.4.vb).
        ''' </summary>
        Private myPullDownSelection1 As Integer = -1
        Private myPullDownSelection2 As Integer = -1
        Private myPullDownSelection3 As Integer = -1
        Private myTextBoxContents As String = ""
        Private myDistributionLimits() As Double
        Private myAllowForceNewValues() As Boolean
        Private myForceNewValues() As Boolean
        Private myNewValues() As Double
        Private myModel As Object
        Private myFirstTime As Boolean = True
        Private myMechanismListModel As MechanismList
        Private myForcedValuesCount As Integer = 0
        Private myX() As Double
        Private myXDistLimit() As Double
        Private myScales() As Double
        Private myRealMatrix0 As RealMatrix
        Private mMax As Integer
        Private mMin As Integer
        ''' <summary>
        ''' Makes a deep copy by round-tripping the object through BinaryFormatter. Every object
        ''' reachable from the fields, including myModel, the MechanismList and the matrices, must
        ''' be serializable, or Serialize throws.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim memStream As New System.IO.MemoryStream()
            Dim binarySerializer As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()

            binarySerializer.Serialize(memStream, Me)
            ' Rewinds so that Deserialize reads from the start of what was just written.
            memStream.Seek(0, System.IO.SeekOrigin.Begin)
            Return binarySerializer.Deserialize(memStream)
        End Function

        Public ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                getAllMultipleMeasurementsAtOnce = False
            End Get
        End Property
        Public ReadOnly Property getMultipleMeasurements() As String
            Get
                getMultipleMeasurements = ""
            End Get
        End Property
        ''' <summary>
        ''' One flag per pull-down list, in list order.
        ''' </summary>
        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                getResetOnPullDownSelect = {False, False, False}
            End Get
        End Property
        Public ReadOnly Property getNameList() As String()
            Get
                ' Three inputs, in order: two .parameter values, then a .complex response. The
                ' suffix in parentheses names each input's extension.
                getNameList = {"Center frequency for fit (GHz, .parameter)", _
                               "Bandwidth for fit (GHz, .parameter)", _
                               "Response function (.complex)"}
            End Get
        End Property
        Public ReadOnly Property SetFileExtensions() As String()
            Get
                SetFileExtensions = {".complex", ".meas", ".meas_archive", ".parameter", ".sumofparameters"}
            End Get
        End Property
        Public ReadOnly Property setFrequencyList() As Integer
            Get
                setFrequencyList = 2
            End Get
        End Property
        Public ReadOnly Property setTimeList() As Integer
            Get
                setTimeList = -1
            End Get
        End Property
        Public ReadOnly Property getPullDownList1() As String()
            Get
                ' The position of the chosen entry in this list (0 to 2) is what
                ' setPullDownSelections stores in myPullDownSelection1.
                getPullDownList1 = {"Normalize magnitude at center frequency", _
                                    "Normalize power over fit bandwidth", _
                                    "Normalize magnitude over fit bandwidth"}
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
        ''' <summary>
        ''' Value must hold at least three elements; entries 0 to 2 go to the three selection fields
        ''' in order.
        ''' </summary>
        Public WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal Value As Integer())
                myPullDownSelection1 = Value(0)
                myPullDownSelection2 = Value(1)
                myPullDownSelection3 = Value(2)
            End Set
        End Property
        Public ReadOnly Property getTextBoxDescription() As String
            Get
                getTextBoxDescription = ""
            End Get
        End Property
        Public WriteOnly Property setTextBoxContents() As String
            Set(ByVal Value As String)
                myTextBoxContents = Value
            End Set
        End Property
        Public ReadOnly Property getDescription() As String()
            Get
                ' Five entries, two of them Nothing, so any caller that indexes this array must
                ' handle Nothing.
                getDescription = {"This post processor fits a line to the phase of a response function over the fit bandwidth about the center frequency, removes it, and normalizes the magnitude as the pull-down list selects.", _
                                  Nothing, _
                                 "The result is a .complex response function at the frequencies of the input.", _
                                  Nothing, _
                                  ""}
            End Get
        End Property
        Public ReadOnly Property getResultExtension() As String
            Get
                Return ".complex"
            End Get
        End Property
        Public ReadOnly Property getTitle() As String
            Get
                getTitle = "Normalize magnitude and phase using Tektronix algorithm"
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

    End Class

End Module
