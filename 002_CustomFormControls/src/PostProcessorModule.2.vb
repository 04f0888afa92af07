' Writes CITI-format text files from model and measurement matrices, rewrites the data rows of a
' multiport text file through a calibration step, and generates a square-root raised cosine pulse
' and symbol level sequences. InitializeCITI writes the header and variable lists, and
' CreateCITIfromVAR then follows them with a single data block. CreateCITIforComplex builds its
' own header and writes one block per complex variable. UpdateMDM streams an input file to an
' output file and hands each data row inside an S-parameter block to UpdatedLine. UpdatedLine
' finds the calibration row with the same frequency and formats the calibrated values back into
' the row's original column order. AddDC merges a 0 Hz row into a matrix when the condition
' support reports a bias point, while the pulse and symbol generators stand apart from the file
' routines.
Imports Complex_Number_Class
Imports Complex_Number_Class.modComplexFunctions
Imports System.IO

Imports Agilent.SA.Vsa

Partial Public Module PostProcessorModule


#Region "Dynamic Model"

    'Required tags to create a CITI file
    Private Sub InitializeCITI(ByVal Path As String, ByVal Extension As String, ByVal NExp() As String, ByVal FreqList() As String)
        ' Each case first calls WriteAllText, which creates or truncates the file, and every later
        ' call appends, so calling this discards any earlier content at Path. An extension
        ' matching no case writes nothing and leaves the file as it was. The header declares two
        ' VARs whose counts are the lengths of the two lists, then one DATA line per data block
        ' the caller must later append between BEGIN and END, then the two value lists in the same
        ' order as the VAR lines.
        Select Case Extension
            Case ".s1p"
                System.IO.File.WriteAllText(Path, "CITIFILE A.01.01" + vbCrLf)
                System.IO.File.AppendAllText(Path, "NAME Spar" + vbCrLf)
                System.IO.File.AppendAllText(Path, "VAR NExp MAG " + NExp.Length.ToString + vbCrLf)
                System.IO.File.AppendAllText(Path, "VAR FREQ MAG " + FreqList.Length.ToString + vbCrLf)
                System.IO.File.AppendAllText(Path, "DATA S11 RI" + vbCrLf)
                System.IO.File.AppendAllText(Path, "VAR_LIST_BEGIN" + vbCrLf)
                ' AppendAllLines puts each entry on its own line, so NExp {"0","1","2"} follows a
                ' "VAR NExp MAG 3" line as three lines.
                System.IO.File.AppendAllLines(Path, NExp)
                System.IO.File.AppendAllText(Path, "VAR_LIST_END" + vbCrLf)
                System.IO.File.AppendAllText(Path, "VAR_LIST_BEGIN" + vbCrLf)
                System.IO.File.AppendAllLines(Path, FreqList)
                System.IO.File.AppendAllText(Path, "VAR_LIST_END" + vbCrLf)

            ' Four DATA lines are declared here, so four BEGIN/END blocks are expected afterwards,
            ' in S11, S12, S21, S22 order.
            Case ".s2p"
                System.IO.File.WriteAllText(Path, "CITIFILE A.01.01" + vbCrLf)
                System.IO.File.AppendAllText(Path, "NAME Spar" + vbCrLf)
                System.IO.File.AppendAllText(Path, "VAR NExp MAG " + NExp.Length.ToString + vbCrLf)
                System.IO.File.AppendAllText(Path, "VAR FREQ MAG " + FreqList.Length.ToString + vbCrLf)
                System.IO.File.AppendAllText(Path, "DATA S11 RI" + vbCrLf)
                System.IO.File.AppendAllText(Path, "DATA S12 RI" + vbCrLf)
                System.IO.File.AppendAllText(Path, "DATA S21 RI" + vbCrLf)
                System.IO.File.AppendAllText(Path, "DATA S22 RI" + vbCrLf)

                System.IO.File.AppendAllText(Path, "VAR_LIST_BEGIN" + vbCrLf)
                System.IO.File.AppendAllLines(Path, NExp)
                System.IO.File.AppendAllText(Path, "VAR_LIST_END" + vbCrLf)

                System.IO.File.AppendAllText(Path, "VAR_LIST_BEGIN" + vbCrLf)
                System.IO.File.AppendAllLines(Path, FreqList)
                System.IO.File.AppendAllText(Path, "VAR_LIST_END" + vbCrLf)


            ' Sixteen DATA lines in row-major order, S11 through S44, each expecting its own
            ' block.
            Case ".s4p"
                System.IO.File.WriteAllText(Path, "CITIFILE A.01.01" + vbCrLf)
                System.IO.File.AppendAllText(Path, "NAME Spar" + vbCrLf)

                System.IO.File.AppendAllText(Path, "VAR NExp MAG " + NExp.Length.ToString + vbCrLf)
                System.IO.File.AppendAllText(Path, "VAR FREQ MAG " + FreqList.Length.ToString + vbCrLf)

                System.IO.File.AppendAllText(Path, "DATA S11 RI" + vbCrLf)
                System.IO.File.AppendAllText(Path, "DATA S12 RI" + vbCrLf)
                System.IO.File.AppendAllText(Path, "DATA S13 RI" + vbCrLf)
                System.IO.File.AppendAllText(Path, "DATA S14 RI" + vbCrLf)
                System.IO.File.AppendAllText(Path, "DATA S21 RI" + vbCrLf)
                System.IO.File.AppendAllText(Path, "DATA S22 RI" + vbCrLf)
                System.IO.File.AppendAllText(Path, "DATA S23 RI" + vbCrLf)
                System.IO.File.AppendAllText(Path, "DATA S24 RI" + vbCrLf)
                System.IO.File.AppendAllText(Path, "DATA S31 RI" + vbCrLf)
                System.IO.File.AppendAllText(Path, "DATA S32 RI" + vbCrLf)
                System.IO.File.AppendAllText(Path, "DATA S33 RI" + vbCrLf)
                System.IO.File.AppendAllText(Path, "DATA S34 RI" + vbCrLf)
                System.IO.File.AppendAllText(Path, "DATA S41 RI" + vbCrLf)
                System.IO.File.AppendAllText(Path, "DATA S42 RI" + vbCrLf)
                System.IO.File.AppendAllText(Path, "DATA S43 RI" + vbCrLf)
                System.IO.File.AppendAllText(Path, "DATA S44 RI" + vbCrLf)

                System.IO.File.AppendAllText(Path, "VAR_LIST_BEGIN" + vbCrLf)
                System.IO.File.AppendAllLines(Path, NExp)
                System.IO.File.AppendAllText(Path, "VAR_LIST_END" + vbCrLf)

                System.IO.File.AppendAllText(Path, "VAR_LIST_BEGIN" + vbCrLf)
                System.IO.File.AppendAllLines(Path, FreqList)
                System.IO.File.AppendAllText(Path, "VAR_LIST_END" + vbCrLf)

            ' The one-port wave header declares two data entries, A11 and B11, so two blocks
            ' follow.
            Case ".w1p"

                'Create a WAVE file
                System.IO.File.WriteAllText(Path, "CITIFILE A.01.01" + vbCrLf)
                System.IO.File.AppendAllText(Path, "NAME Wave" + vbCrLf)
                System.IO.File.AppendAllText(Path, "VAR NExp MAG " + NExp.Length.ToString + vbCrLf)
                System.IO.File.AppendAllText(Path, "VAR FREQ MAG " + FreqList.Length.ToString + vbCrLf)
                System.IO.File.AppendAllText(Path, "DATA A11 RI" + vbCrLf)
                System.IO.File.AppendAllText(Path, "DATA B11 RI" + vbCrLf)

                System.IO.File.AppendAllText(Path, "VAR_LIST_BEGIN" + vbCrLf)
                System.IO.File.AppendAllLines(Path, NExp)
                System.IO.File.AppendAllText(Path, "VAR_LIST_END" + vbCrLf)

                System.IO.File.AppendAllText(Path, "VAR_LIST_BEGIN" + vbCrLf)
                System.IO.File.AppendAllLines(Path, FreqList)
                System.IO.File.AppendAllText(Path, "VAR_LIST_END" + vbCrLf)

            Case ".w2p"

                'Create a WAVE file
                System.IO.File.WriteAllText(Path, "CITIFILE A.01.01" + vbCrLf)
                System.IO.File.AppendAllText(Path, "NAME Wave" + vbCrLf)
                System.IO.File.AppendAllText(Path, "VAR NExp MAG " + NExp.Length.ToString + vbCrLf)
                System.IO.File.AppendAllText(Path, "VAR FREQ MAG " + FreqList.Length.ToString + vbCrLf)
                System.IO.File.AppendAllText(Path, "DATA A11 RI" + vbCrLf)
                System.IO.File.AppendAllText(Path, "DATA B11 RI" + vbCrLf)
                System.IO.File.AppendAllText(Path, "DATA A21 RI" + vbCrLf)
                System.IO.File.AppendAllText(Path, "DATA B21 RI" + vbCrLf)

                System.IO.File.AppendAllText(Path, "VAR_LIST_BEGIN" + vbCrLf)
                System.IO.File.AppendAllLines(Path, NExp)
                System.IO.File.AppendAllText(Path, "VAR_LIST_END" + vbCrLf)

                System.IO.File.AppendAllText(Path, "VAR_LIST_BEGIN" + vbCrLf)
                System.IO.File.AppendAllLines(Path, FreqList)
                System.IO.File.AppendAllText(Path, "VAR_LIST_END" + vbCrLf)

            ' The second VAR is named NVAR instead of FREQ, and its list holds whatever values the
            ' caller passes in FreqList; one DATA line means one block.
            Case ".variables"
                'Create a Variable file
                System.IO.File.WriteAllText(Path, "CITIFILE A.01.01" + vbCrLf)
                System.IO.File.AppendAllText(Path, "NAME Variables" + vbCrLf)
                System.IO.File.AppendAllText(Path, "VAR NExp MAG " + NExp.Length.ToString + vbCrLf)
                System.IO.File.AppendAllText(Path, "VAR NVAR MAG " + FreqList.Length.ToString + vbCrLf)
                System.IO.File.AppendAllText(Path, "DATA VAR MAG" + vbCrLf)

                System.IO.File.AppendAllText(Path, "VAR_LIST_BEGIN" + vbCrLf)
                System.IO.File.AppendAllLines(Path, NExp)
                System.IO.File.AppendAllText(Path, "VAR_LIST_END" + vbCrLf)

                System.IO.File.AppendAllText(Path, "VAR_LIST_BEGIN" + vbCrLf)
                System.IO.File.AppendAllLines(Path, FreqList)
                System.IO.File.AppendAllText(Path, "VAR_LIST_END" + vbCrLf)

        End Select
    End Sub

    'if frequency is at 0 Hz, then updates matrix by replacing s21 with  DC coupling complex matrix
    Private Sub AddDC(ByRef ADSMatrix As RealMatrix, ByRef MultipleModelInput As Object, ByRef MechanismList1 As MechanismList)
        ' ADSMatrix is changed in place only when every check below passes; otherwise it is left
        ' untouched. MultipleModelInput is typed Object, so getConditionSupport is resolved at run
        ' time and a missing member fails only then.
        Dim DCSupport As ConditionSupport
        Dim NameList() As String
        Dim MagAng As RealMatrix
        Dim Stacked As RealMatrix
        Dim i As Integer

        'proceeds only if no dynamic model is present
        DCSupport = MultipleModelInput.getConditionSupport
        ' A null condition support or a null name list ends the method with nothing changed.
        If Not IsNothing(DCSupport) Then
            NameList = DCSupport.getNameList
            If Not IsNothing(NameList) Then
                For i = 0 To NameList.Count - 1
                    ' Only the entry named exactly "Bias" is considered, and only when DCSupport
                    ' reports it as set through its default indexed member.
                    If NameList(i) = "Bias" Then
                        If DCSupport(NameList(i)) Then
                            MagAng = DCSupport.getSParams(NameList(i), MechanismList1)
                            'Only if the size is consistent, few safety checks (to make sure that we are in DC & the frequency is 0Hz)
                            If (MagAng.NCols = ADSMatrix.NCols And MagAng.NRows = 1) _
                                AndAlso InStr(MagAng.DataType.ToLower, "dc") > 0 _
                                AndAlso (ADSMatrix.Element(1, 1) > 0 And MagAng.Element(1, 1) = 0#) Then
                                ' Reached only if all of these hold. MagAng must be a single row
                                ' with the same column count as ADSMatrix, and its DataType must
                                ' contain "dc" in any letter case. Its first column must be
                                ' exactly 0 while the first column of ADSMatrix is above 0, so a
                                ' matrix already starting at or below 0 is not given the DC row.
                                Stacked = modComplexFunctions.Stack(MagAng, ADSMatrix)
                                ' The stacked result keeps ADSMatrix's DataType, so the caller
                                ' sees the same data type after the merge.
                                Stacked.DataType = ADSMatrix.DataType
                                ADSMatrix.Fill(Stacked)
                            End If
                        End If
                    End If
                Next i
            End If
        End If
    End Sub

    'Creates a CITI file for any harmonic except the first harmonic.
    Private Sub CreateCITIforComplex(ByVal Data As Array, ByVal frequency As RealMatrix, ByVal Extension As String, ByVal myADSPath As String, ByVal Count_complex As Integer)
        'Create a CITI file for multiple model static files
        Dim ADSmodelname() As String = Extension.Split("."c)
        ' Only the text after the first dot names the file: ".w2p" splits into {"", "w2p"} and
        ' gives "\w2p.citi" under myADSPath. An Extension with no dot makes ADSmodelname(1) out of
        ' range.
        Dim tempADSPath As String = String.Concat("\", ADSmodelname(1), ".citi")
        Dim ADSPath As String = myADSPath & tempADSPath
        ' Column 1 of frequency supplies the FREQ list, one entry per row, so the real sweep
        ' values are written.
        Dim Freq_List(frequency.NRows - 1) As String
        Dim FirstMagAng As RealMatrix

        For ii As Integer = 1 To Freq_List.Length
            Freq_List(ii - 1) = frequency.Element(ii, 1).ToString
        Next

        ' The experiment axis is labelled simply 0 to Count_complex - 1.
        Dim Index(Count_complex - 1) As String

        For ii As Integer = 0 To Count_complex - 1
            Index(ii) = ii.ToString
        Next

        ' The column count of the first matrix sets the number of complex variables for all of
        ' them: column 1 is skipped and each following pair holds a real and an imaginary part.
        ' With 9 columns, (9 - 1) / 2 gives 4 variables read from columns 2-3, 4-5, 6-7 and 8-9.
        ' Every matrix in Data must have that many columns and frequency.NRows rows.
        FirstMagAng = Data(0)
        Dim ActualNumVarVAR As Double = FirstMagAng.NCols

        ' VARS holds one block of Count_complex * NRows lines, all frequencies of the first
        ' experiment first. With 3 experiments and 5 frequencies there are 15 lines, and
        ' experiment 2 at frequency 4 lands at index (2 - 1) * 5 + 3 = 8.
        Dim VARS(Count_complex * frequency.NRows - 1) As String

        'Create a WAVE file
        System.IO.File.WriteAllText(ADSPath, "CITIFILE A.01.01" + vbCrLf)
        System.IO.File.AppendAllText(ADSPath, "NAME Wave" + vbCrLf)
        System.IO.File.AppendAllText(ADSPath, "VAR NExp MAG " + Index.Length.ToString + vbCrLf)
        System.IO.File.AppendAllText(ADSPath, "VAR FREQ MAG " + Freq_List.Length.ToString + vbCrLf)

        ' One DATA line per complex variable, named Var1, Var2 and so on; the loop below produces
        ' the same number of blocks in the same order.
        For ii As Integer = 1 To (ActualNumVarVAR - 1) / 2
            System.IO.File.AppendAllText(ADSPath, "DATA Var" & ii.ToString & " RI" + vbCrLf)
        Next

        System.IO.File.AppendAllText(ADSPath, "VAR_LIST_BEGIN" + vbCrLf)
        System.IO.File.AppendAllLines(ADSPath, Index)
        System.IO.File.AppendAllText(ADSPath, "VAR_LIST_END" + vbCrLf)

        System.IO.File.AppendAllText(ADSPath, "VAR_LIST_BEGIN" + vbCrLf)
        System.IO.File.AppendAllLines(ADSPath, Freq_List)
        System.IO.File.AppendAllText(ADSPath, "VAR_LIST_END" + vbCrLf)

        ' Each pass rewrites every slot of VARS, so reusing the array leaves nothing from the
        ' previous variable; each value is written as real and imaginary separated by a comma.
        For ComplexCount As Integer = 1 To (ActualNumVarVAR - 1) / 2
            System.IO.File.AppendAllText(ADSPath, "BEGIN" + vbCrLf)
            For i As Integer = 1 To Count_complex
                Dim DataLine As RealMatrix = Data(i - 1)
                For j As Integer = 1 To frequency.NRows
                    VARS((i - 1) * frequency.NRows + (j - 1)) = String.Join(",",
                                {
                                        DataLine.Element(j, 2 * ComplexCount).ToString,
                                        DataLine.Element(j, 2 * ComplexCount + 1).ToString
                                    }
                                )    'these are the rows for frequency number j, column ComplexCount.
                Next
            Next
            System.IO.File.AppendAllLines(ADSPath, VARS)
            System.IO.File.AppendAllText(ADSPath, "END" + vbCrLf)
        Next
    End Sub

    'Creates a CITI file for the first harmonic.
    Private Sub CreateCITIfromVAR(ByVal Data() As RealMatrix, ByVal Index As Integer, ByVal Extension As String, ByVal myADSPath As String, ByVal Count_variables As Integer)

        'Create a CITI file for multiple model static files
        Dim ADSmodelname() As String = Extension.Split("."c)

        Dim tempADSPath As String = String.Concat("\", ADSmodelname(1), ".citi")

        ' Index is the number of rows read from each matrix and Count_variables the number of
        ' matrices. VARS therefore holds Count_variables * Index lines, with all rows of the first
        ' matrix first.
        Dim VARS(Count_variables * Index - 1) As String
        Dim ExpN(Count_variables - 1) As String
        Dim freq(Index - 1) As String

        For i As Integer = 0 To Count_variables - 1
            ExpN(i) = i.ToString
        Next

        ' The second list is filled with row positions 0 to Index - 1, not frequency values.
        For ii As Integer = 0 To Index - 1
            freq(ii) = ii.ToString
        Next

        ' InitializeCITI must run before the appends below because it truncates the file, and
        ' Extension chooses the header. Only one BEGIN/END block follows, which matches the
        ' headers declaring a single DATA line (.s1p and .variables).
        InitializeCITI(myADSPath & tempADSPath, Extension, ExpN, freq)

        For i As Integer = 1 To Count_variables

            'This is the matix for variable number i which corresponds to experiment number i
            Dim DataLine As RealMatrix = Data(i - 1)
            For j As Integer = 1 To Index

                ' Only column 2 of each row is written, one number per line. With Count_variables
                ' = 2 and Index = 3, row 3 of the second matrix lands at (2 - 1) * 3 + 2 = 5, the
                ' last slot.
                VARS((i - 1) * Index + (j - 1)) = DataLine.Element(j, 2).ToString
            Next
        Next
        System.IO.File.AppendAllText(myADSPath & tempADSPath, "BEGIN" + vbCrLf)
        System.IO.File.AppendAllLines(myADSPath & tempADSPath, VARS)
        System.IO.File.AppendAllText(myADSPath & tempADSPath, "END" + vbCrLf)
    End Sub

    'This subroutine replaces the Calibration sections of a multiport file with new values  
    Private Sub UpdateMDM(ByVal FileNameIn As String, ByVal FileNameOut As String, ByRef Calibration_S4P As RealMatrix, ByRef SwitchTerms As RealMatrix, ByVal MechanismList1 As MechanismList)
        ' Lines are copied from FileNameIn to FileNameOut one by one. Only the data rows are
        ' rewritten, inside a block that opens at a line containing both "#" and "R:s(1,1)" and
        ' closes at a line containing "END_DB". The opening line, the END_DB line and every line
        ' outside a block are copied as read.
        Using StrReader As New IO.StreamReader(FileNameIn)
        Dim FirstLine As Boolean = True
        Dim StringLine As String
        Dim Frequency As Double = 0
        Dim InSwitchTermsBlock As Boolean = False

        While StrReader.EndOfStream = False

            StringLine = StrReader.ReadLine
            Dim QLine As String = StringLine
            Dim Comment As String = ""
            ' Text from the first "!" onward is set aside as Comment, so only QLine is searched
            ' and parsed; the comment is appended back unchanged to whatever line is written.
            If InStr(StringLine, "!") > 0 Then
                'Store the comments
                QLine = Left(StringLine, InStr(StringLine, "!") - 1)
                Comment = Mid(StringLine, InStr(StringLine, "!"))
            End If

            ' The first line goes through WriteAllText, which creates or truncates FileNameOut,
            ' and every later line is appended, so an existing output file is replaced rather than
            ' extended.
            If FirstLine = True Then
                'Add the first line that was skipped.
                IO.File.WriteAllText(FileNameOut, QLine + Comment + vbCrLf)
                FirstLine = False

            Else

                ' Both words must be on the same line. The number after "freq" is read with blanks
                ' and tabs removed: "ICCAP_VAR freq 2E9" leaves "2E9" and Val gives 2000000000.
                ' The value stays in effect for later blocks until the next such line.
                If InStr(QLine, "ICCAP_VAR") > 0 And InStr(QLine, "freq") > 0 Then
                    'A memory of the current frequency will be stored! 
                    Frequency = Val(Mid(QLine, InStr(QLine, "freq") + 4).Replace(" ", "").Replace(vbTab, ""))

                End If

                If InStr(QLine, "#") > 0 And InStr(QLine, "R:s(1,1)") > 0 Then
                    'Switch the SwitchTerms
                    InSwitchTermsBlock = True
                    IO.File.AppendAllText(FileNameOut, QLine + Comment + vbCrLf)
                ElseIf InSwitchTermsBlock = True Then
                    If InStr(QLine, "END_DB") > 0 Then
                        InSwitchTermsBlock = False
                        IO.File.AppendAllText(FileNameOut, QLine + Comment + vbCrLf)
                    Else
                        ' The row is normalised before splitting: tabs become spaces, runs of
                        ' spaces collapse to one and the ends are trimmed, so Split(" ") yields
                        ' one field per value.
                        Dim NewLine As String = QLine
                        'For s2P component
                        'Switch the SwitchTerms
                        'Replace Tabs by Spaces
                        Do While InStr(NewLine, vbTab) <> 0
                            NewLine = NewLine.Replace(vbTab, " ")
                        Loop

                        Do While InStr(NewLine, "  ") <> 0
                            NewLine = NewLine.Replace("  ", " ")
                        Loop
                        NewLine = NewLine.Trim
                        'We have the S2P part

                        Dim Parts() As String = NewLine.Split(" ")
                        'Convert to s4p
                        Dim QS2P As New RealMatrix(1, 9, ".s2p")

                        ' Field 0 is the sweep value and fields 1 to 8 are four real/imaginary
                        ' pairs. Fields 3-4 go to columns 6-7 and fields 5-6 to columns 4-5, and
                        ' UpdatedLine reverses that swap when writing. A row with fewer than nine
                        ' fields throws an index exception.
                        QS2P.Element(1, 2) = Val(Parts(1))
                        QS2P.Element(1, 3) = Val(Parts(2))
                        QS2P.Element(1, 4) = Val(Parts(5))
                        QS2P.Element(1, 5) = Val(Parts(6))
                        QS2P.Element(1, 6) = Val(Parts(3))
                        QS2P.Element(1, 7) = Val(Parts(4))
                        QS2P.Element(1, 8) = Val(Parts(7))
                        QS2P.Element(1, 9) = Val(Parts(8))

                        ' While no frequency has been stored (still 0), the row's own field 0 is
                        ' taken as Hz and converted to GHz, so "1.5E9" becomes 1.5. Otherwise the
                        ' stored frequency is used for every row, whatever field 0 holds. Column 1
                        ' in GHz is what UpdatedLine compares with the calibration table.
                        If Frequency = 0 Then
                            QS2P.Element(1, 1) = Val(Parts(0)) / 1000000000.0
                            IO.File.AppendAllText(FileNameOut, UpdatedLine(QS2P, Parts, Calibration_S4P, SwitchTerms, MechanismList1) + Comment + vbCrLf)

                        Else
                            QS2P.Element(1, 1) = Frequency / 1000000000.0
                            IO.File.AppendAllText(FileNameOut, UpdatedLine(QS2P, Parts, Calibration_S4P, SwitchTerms, MechanismList1) + Comment + vbCrLf)

                        End If

                    End If

                Else
                    IO.File.AppendAllText(FileNameOut, QLine + Comment + vbCrLf)

                End If

            End If
        End While
        End Using

    End Sub

    'Once the update of the s2P is done, this creates a string that represents a new line that will be then replaced in the original file.
    'Note that this is supposed to be "almost" transparent to the user. The conversion should match the primary input file.
    Private Function UpdatedLine(ByRef NewS As RealMatrix, ByRef Parts() As String, ByRef Calibration_S4P As RealMatrix, ByRef SwitchTerms As RealMatrix, ByVal MechanismList1 As MechanismList) As String
        ' This one-by-one matrix carries only the frequency in GHz and is what the MechanismList
        ' constructor below receives.
        Dim ForMechanismsOnlyDefaultMatrix As RealMatrix = New RealMatrix(1, 1, "")
        ForMechanismsOnlyDefaultMatrix.Element(1, 1) = NewS.Element(1, 1)

        ' These take one row of the calibration tables: 33 columns of four-port data and 9 columns
        ' of switch terms, the widths copied into them below.
        Dim PreCalibrationMatrix As New RealMatrix(1, 33, ".s4p")
        Dim SwitchTermsMatrix As New RealMatrix(1, 9, ".s2p")

        'looks for the line with equal frequency first.
        Dim goodfrequencies As Integer = 0

        ' A row matches when its column 1 is within 0.00001 of the row's frequency, both in GHz.
        ' The switch terms come from the same row number i, so SwitchTerms must be row-aligned
        ' with Calibration_S4P and have at least as many rows.
        For i As Integer = 1 To Calibration_S4P.NRows

            'There is a matching reference according to the frequency
            If Math.Abs(Calibration_S4P.Element(i, 1) - NewS.Element(1, 1)) < 0.00001 Then
                goodfrequencies += 1
                For kk As Integer = 1 To 33
                    PreCalibrationMatrix.Element(1, kk) = Calibration_S4P.Element(i, kk)
                Next
                For kk As Integer = 1 To 9
                    SwitchTermsMatrix.Element(1, kk) = SwitchTerms.Element(i, kk)
                Next

            End If
        Next

        ' With several matches the last matching row has been copied and execution goes on after
        ' the notice. With none there is no calibration: the run is refused and the row is not
        ' calibrated.
        If goodfrequencies = 0 Then
            MechanismList1.ErrorReport = "Could not find a matching calibration frequency for " & NewS.Element(1, 1).ToString & " GHz."
            MechanismList1.FatalError = True
        ElseIf goodfrequencies <> 1 Then
            'Displays a notice to the user.
            MsgBox("Fatal Error: Could not find a unique matching calibration frequency", MsgBoxStyle.Exclamation, "UpdatedLine")
        End If

        ' The constructor arguments after the matrix are fixed, and only SwitchTerms and
        ' PreSolution come from the matched row.
        Dim PrecalibrationMechanism = New MechanismList(ForMechanismsOnlyDefaultMatrix, 1.0, 0.0, False, "", 0, False, 0.0, False, 0.0, 0.0, 0.0, 5, 0.001)
        PrecalibrationMechanism.SwitchTerms = SwitchTermsMatrix
        PrecalibrationMechanism.PreSolution = PreCalibrationMatrix

        ' Calibrate runs only after a match, and NewS is read afterwards, so the written values
        ' are the calibrated ones. With no match the values parsed from the file are written as
        ' they were.
        If goodfrequencies > 0 Then NewS.Calibrate(PrecalibrationMechanism, True)

        Dim Line As String = " "

        ' The line starts as one space and each field adds another, so it opens with two spaces;
        ' field 0 keeps its original text rather than the GHz value.
        Line = Line + " " + Parts(0)

        Line = Line + " " + NewS.Element(1, 2).ToString
        Line = Line + " " + NewS.Element(1, 3).ToString
        ' Columns 6-7 are written before 4-5, undoing the swap made in UpdateMDM so each pair
        ' returns to its position in the input line.
        Line = Line + " " + NewS.Element(1, 6).ToString
        Line = Line + " " + NewS.Element(1, 7).ToString
        Line = Line + " " + NewS.Element(1, 4).ToString
        Line = Line + " " + NewS.Element(1, 5).ToString
        Line = Line + " " + NewS.Element(1, 8).ToString
        Line = Line + " " + NewS.Element(1, 9).ToString

        ' Fields after the ninth are copied through as read, so extra columns in the input
        ' survive.
        If Parts.Length > 9 Then
            For ii As Integer = 9 To Parts.Length - 1
                Line = Line + " " + Parts(ii)
            Next
        End If

        UpdatedLine = (Line)


    End Function

#End Region


#Region "Create CITI Files"

    ''' <summary>
    ''' Samples a square-root raised cosine pulse with symbol period Tsym and roll-off alpha at
    ''' spacing deltaT, over delay symbols on each side of zero, and returns it as an Nimpulse-by-1
    ''' column.
    ''' </summary>
    Private Function sqrtRaisedCosine(ByVal Tsym As Double, ByVal delay As Double, ByVal alpha As Double, ByVal deltaT As Double) As RealMatrix

        ' Narray is the number of samples on each side. With Tsym = 1, delay = 4 and deltaT =
        ' 0.125 it is 32, giving 65 taps at times -4 to 4 with the centre tap in row 33.
        Dim Narray As Integer = CInt(delay * Tsym / deltaT)
        Dim Nimpulse As Integer = 1 + 2 * Narray
        Dim HTime As New RealMatrix(Nimpulse, 1, "")

        Dim Count As Integer = 0
        Dim Sum As Double = 0
        Dim T As Double

        For ii As Integer = -Narray To Narray
            Dim TimeValue As Double = ii * deltaT

            Count += 1
            T = TimeValue
            ' At t = 0 and t = ±Tsym/(4*alpha) the general formula divides by zero, so those
            ' points take their limit values. Select Case compares exactly, so only sample times
            ' equal to those values reach these cases.
            Select Case T
                Case 0
                    HTime.Element(Count, 1) = (1 - alpha + (4 * alpha / System.Math.PI)) / Math.Sqrt(Tsym)
                Case -Tsym / (4 * alpha)
                    HTime.Element(Count, 1) = (alpha / (Math.Sqrt(2 * Tsym))) * ((1 + 2 / System.Math.PI) * Math.Sin(System.Math.PI / (4 * alpha)) + (1 - 2 / Math.PI) * Math.Cos(System.Math.PI / (4 * alpha)))
                Case Tsym / (4 * alpha)
                    HTime.Element(Count, 1) = (alpha / (Math.Sqrt(2 * Tsym))) * ((1 + 2 / Math.PI) * Math.Sin(Math.PI / (4 * alpha)) + (1 - 2 / Math.PI) * Math.Cos(System.Math.PI / (4 * alpha)))
                Case Else
                    HTime.Element(Count, 1) = (1 / Math.Sqrt(Tsym)) * ((Math.Sin(System.Math.PI * (TimeValue / Tsym) * (1 - alpha))) + (4 * alpha * (TimeValue / Tsym) * Math.Cos(Math.PI * (TimeValue / Tsym) * (1 + alpha)))) / (Math.PI * (TimeValue / Tsym) * (1 - (4 * alpha * TimeValue / Tsym) ^ 2))
            End Select

            ' Sum collects the energy of the raw taps for the scaling that follows the loop.
            Sum += HTime.Element(Count, 1) ^ 2

        Next

        'Normalize
        HTime = (1 / (Math.Sqrt(Sum) * Math.Sqrt(Tsym / deltaT))) * HTime

        ' The factor 1 / (sqrt(Sum) * sqrt(Tsym/deltaT)) leaves the squared taps summing to
        ' deltaT/Tsym, which is 0.125 with the figures above.
        Return HTime

    End Function

    ''' <summary>
    ''' Levels come from a Random seeded with Seed, so the same Seed and arguments give the same
    ''' sequence on every call.
    ''' </summary>
    Private Sub GenerateSymbols(ByRef Symbols1 As RealMatrix, ByRef Symbols2 As RealMatrix, ByVal NSymbols As Integer, Optional ByVal ConstellationType As Integer = 2, Optional Seed As Integer = 10)
        'If ConstellationType is 0 or -1, then only Symbols1 is returned
        'If ConstellationType < 4 then random integers modulo M are generated for both Symbols1 and Symbols2
        'where M is equal to 2^(ConstellationType).
        '"ConstellationType" = 3 corresponds to a 8-QAM mapping

        'Randomizes the input symbols
        Dim SymbolsI As New RealMatrix(NSymbols, 1, "")
        Dim SymbolsQ As New RealMatrix(NSymbols, 1, "")

        'Randomize
        Dim Randomizer As New Random(Seed)

        ' Next(-Shift, Shift) returns -Shift to Shift - 1, and adding 0.5 centres the range, so
        ' Shift = 2 gives -1.5, -0.5, 0.5 and 1.5. A ConstellationType outside -1 to 5 leaves
        ' Shift at 0, where Next(0, 0) returns 0 and every level is 0.5.
        Dim Shift As Integer = 0
        Select Case ConstellationType
            Case -1, 0
                Shift = 1
            Case 1
                Shift = 1
            Case 2
                Shift = 2
            Case 3
                Shift = 4
            Case 4
                Shift = 8
            Case 5
                Shift = 16
        End Select

        'Creates random symbols  
        For ii As Integer = 1 To NSymbols

            SymbolsI.Element(ii, 1) = Randomizer.Next(-Shift, Shift) + 0.5
            If ConstellationType > 0 Then
                SymbolsQ.Element(ii, 1) = Randomizer.Next(-Shift, Shift) + 0.5

            End If
        Next

        Symbols1 = SymbolsI
        Symbols2 = SymbolsQ

    End Sub

    Private Sub GenerateSymbolsFromPRBSBitStream(ByRef Symbols1 As RealMatrix, ByRef Symbols2 As RealMatrix, ByVal NSymbols As Integer, ByVal ConstellationType As Integer)
        'This function adopts the bitstream of a 11,9,7,10 PRBS to reduce TX Phase  & PA Thermal Memory Effect
        'This function ensures at least 10 zeros are provided in the sequence
        'First calculate the number of bits needed:
        'Second generate the random bitstream of size NSymbols
        'Truncate the unused bits
        'Then make symbols from the bitstreams  
        Dim SymbolsI As New RealMatrix(NSymbols, 1, "")
        Dim SymbolsQ As New RealMatrix(NSymbols, 1, "")

        Dim Shift As Integer = 0
        Dim BitsPerSymbols As Integer = 0
        Dim SymbolsToBits As Integer = 0
        ' BitsPerSymbols is the number of bits read per level and Shift is half the number of
        ' levels. A b-bit value from 0 to 2^b - 1, minus Shift plus 0.5, is centred on zero, so
        ' with 2 bits 0..3 becomes -1.5..1.5. SymbolsToBits only sizes the PRBS, and an unlisted
        ' type leaves all three at 0, making every level 0.5.
        Select Case ConstellationType
            Case -1, 0
                Shift = 1
                BitsPerSymbols = 1
                SymbolsToBits = NSymbols
            Case 1
                Shift = 1
                BitsPerSymbols = 1
                SymbolsToBits = 2 * NSymbols
            Case 2
                Shift = 2
                BitsPerSymbols = 2
                SymbolsToBits = 16 * NSymbols
            Case 3
                Shift = 4
                BitsPerSymbols = 3
                SymbolsToBits = 64 * NSymbols
            Case 4
                Shift = 8
                BitsPerSymbols = 4
                SymbolsToBits = 256 * NSymbols
            Case 5
                Shift = 16
                BitsPerSymbols = 5
                SymbolsToBits = 1024 * NSymbols

        End Select

        'Calculates the PRBS order
        Dim PRBSOrder As Integer = 3
        ' The order is raised from 3 until 2^order - 1 reaches SymbolsToBits. NSymbols = 100 with
        ' ConstellationType 2 needs 1600, giving order 11 because 2^11 - 1 = 2047.
        Do While SymbolsToBits > (2 ^ PRBSOrder) - 1
            PRBSOrder += 1
        Loop

        Dim BitStream() As Boolean = PRBS(PRBSOrder)

        'Creates random symbols  
        Dim index As Integer = 0
        For ii As Integer = 1 To NSymbols

            Dim I_Val As Integer = 0
            For kk As Integer = 0 To BitsPerSymbols - 1
                I_Val *= 2
                If BitStream(index + kk) Then
                    I_Val += 1
                End If
            Next
            index += BitsPerSymbols
            SymbolsI.Element(ii, 1) = (I_Val - Shift) + 0.5


            If ConstellationType > 0 Then
                Dim Q_Val As Integer = 0
                For kk As Integer = 0 To BitsPerSymbols - 1
                    Q_Val *= 2
                    If BitStream(index + kk) Then
                        Q_Val += 1
                    End If
                Next
                index += BitsPerSymbols

                SymbolsQ.Element(ii, 1) = (Q_Val - Shift) + 0.5
            End If
        Next

        Symbols1 = SymbolsI
        Symbols2 = SymbolsQ

    End Sub


#End Region


End Module
