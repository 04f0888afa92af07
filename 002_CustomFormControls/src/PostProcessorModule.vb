' Gathers per-corner S- or W-parameter matrices into one combined .citi file for each extension.
' For S-parameter extensions it also writes each corner's matrix to its own file under a
' Touchstone option line. CreateCITI builds the file names and frequency strings and calls
' InitializeCITI on the combined file. It then fills one string array per parameter with
' "real,imag" lines, grouped corner by corner, and appends each array between BEGIN and END lines.
' InitializeCITI has to run first, because every later write only appends to that file. ToArray
' wraps a result matrix in an object array.
Imports Complex_Number_Class
Imports alglib.complex
Imports Agilent.SA.Vsa
Imports Agilent.SA.Vsa.Interfaces

Partial Public Module PostProcessorModule
#Region "Suporting methods"

    ''' <summary>
    ''' Data holds one matrix per corner: rows are frequency points, and the parameters sit in
    ''' columns 2 onward as real/imaginary pairs. Only the Count argument that matches Extension is
    ''' used, and Data needs at least that many entries. The combined name takes the text after the
    ''' first dot, so ".s2p" gives "\s2p.citi"; an Extension with no dot makes Split(...)(1) throw.
    ''' Names start with a backslash, so myADSPath should not end with one.
    ''' </summary>
    Private Sub CreateCITI(ByRef Data() As RealMatrix, ByRef frequency As RealMatrix, ByVal Extension As String, ByVal myADSPath As String, ByVal Count_s1p As Integer, ByVal Count_s2p As Integer, ByVal Count_s4p As Integer, ByVal Count_w1p As Integer, ByVal Count_w2p As Integer)
        'Modification for Corner Streaming... but extra parsing must be avoided
        Dim cornerfile As String = "\" & Extension.Split(".")(1) & ".citi"
        ' There is one per-corner file name for every entry in Data. For example, three entries
        ' and ".s4p" give \MUF2ADS0.s4p, \MUF2ADS1.s4p and \MUF2ADS2.s4p. Only the S-parameter
        ' cases write these files.
        Dim ADS_Names(Data.Count - 1) As String
        ' This is the only header line handed to RealMatrix.Write: a Touchstone option line for
        ' GHz, S-parameters, real/imaginary format and a 50 ohm reference.
        Dim Columnheader() As String = {"# GHz S RI R 50"}
        ' The range is Data.Count rather than a per-extension count, so a name exists for every
        ' entry even when the chosen case uses fewer.
        For Idx_Corner = 0 To Data.Count - 1 Step 1
            ADS_Names(Idx_Corner) = "\MUF2ADS" & Idx_Corner.ToString & Extension
        Next
        ' Holds one string per frequency row. The upper bound NRows - 1 gives exactly NRows slots.
        Dim Frequency_String((frequency.NRows - 1)) As String
        ' RealMatrix.Element is indexed from 1, so matrix row Idx_Row fills array slot Idx_Row -
        ' 1, and column 1 is taken as the frequency value.
        For Idx_Row = 1 To Frequency_String.Length Step 1
            ' ToString follows the current culture, so the decimal separator in the file depends
            ' on the machine's settings.
            Frequency_String(Idx_Row - 1) = frequency.Element(Idx_Row, 1).ToString
        Next
        ' Only these five extensions produce output. Any other Extension matches no case, so
        ' InitializeCITI is never called and no file is written.
        Select Case Extension
            Case ".s1p"
                ' Sized as corners times rows. The entry for corner c (counted from 0) and row r
                ' (counted from 1) sits at c * NRows + r - 1, so each corner fills one unbroken
                ' block.
                Dim Output(((Count_s1p * frequency.NRows) - 1)) As String
                ' The port names are just index strings, "0" up to Count_s1p - 1, and go to
                ' InitializeCITI with the frequency strings.
                Dim ports_name(Count_s1p - 1) As String
                ' With a count of 0, these arrays get upper bound -1 and stay empty. The loops
                ' then skip, but the BEGIN and END lines are still appended.
                For Idx = 0 To Count_s1p - 1 Step 1
                    ports_name(Idx) = Idx.ToString
                Next
                'Initialization
                InitializeCITI(myADSPath & cornerfile, Extension, ports_name, Frequency_String)
                ' Corners are counted from 1 here, so Data and ADS_Names are reached at Idx - 1.
                For Idx = 1 To Count_s1p Step 1
                    ' Each corner's full matrix is written to its own file before its lines are
                    ' formatted. This happens inside the loop, so every corner used gets a file.
                    Data(Idx - 1).Write(myADSPath & ADS_Names(Idx - 1), Columnheader)
                    ' Rows run from 1 to NRows to match Element's 1-based indexing.
                    For Idx_Frequency = 1 To frequency.NRows Step 1
                        ' Example: with NRows = 3, the second corner (Idx = 2) at row 3 lands in
                        ' slot (1 * 3) + 2 = 5, the last of six. Columns 2 and 3 become the
                        ' "real,imag" pair.
                        Output(((Idx - 1) * (frequency.NRows)) + (Idx_Frequency - 1)) = String.Join(",", New String() {Data(Idx - 1).Element(Idx_Frequency, 2).ToString, Data(Idx - 1).Element(Idx_Frequency, 3).ToString})
                    Next
                Next
                ' AppendAllText creates the file if it does not exist yet. AppendAllLines ends
                ' every entry with a line break, so END starts on its own line.
                System.IO.File.AppendAllText(myADSPath & cornerfile, "BEGIN" & Chr(13) & Chr(10))
                ' Every corner's lines come out in one block, corner 0 first, because of the slot
                ' layout above.
                System.IO.File.AppendAllLines(myADSPath & cornerfile, Output)
                System.IO.File.AppendAllText(myADSPath & cornerfile, "END" & Chr(13) & Chr(10))
            ' Two-port data uses columns 2 to 9. The pairs are read as S11, S21, S12, S22, but the
            ' blocks are appended as S11, S12, S21, S22.
            Case ".s2p"
                ' Each of the four arrays holds Count_s2p * NRows lines and uses the same
                ' corner-major slot layout as the one-port case.
                Dim Output_S11(((Count_s2p * frequency.NRows) - 1)) As String
                Dim Output_S12(((Count_s2p * frequency.NRows) - 1)) As String
                Dim Output_S21(((Count_s2p * frequency.NRows) - 1)) As String
                Dim Output_S22(((Count_s2p * frequency.NRows) - 1)) As String
                Dim ports_name(Count_s2p - 1) As String
                For Idx = 0 To Count_s2p - 1 Step 1
                    ports_name(Idx) = Idx.ToString
                Next
                'Initialization
                InitializeCITI(myADSPath & cornerfile, Extension, ports_name, Frequency_String)

                For Idx = 1 To Count_s2p Step 1
                    ' The per-corner file holds the whole two-port matrix, frequency column
                    ' included, under the single option line.
                    Data(Idx - 1).Write(myADSPath & ADS_Names(Idx - 1), Columnheader)

                    For Idx_Frequency = 1 To frequency.NRows Step 1
                        ' Column pairs map to arrays as S11 from columns 2-3, S21 from 4-5, S12
                        ' from 6-7 and S22 from 8-9. Moving a pair changes which block it ends up
                        ' in.
                        Output_S11(((Idx - 1) * (frequency.NRows)) + (Idx_Frequency - 1)) = String.Join(",", New String() {Data(Idx - 1).Element(Idx_Frequency, 2).ToString, Data(Idx - 1).Element(Idx_Frequency, 3).ToString})
                        Output_S21(((Idx - 1) * (frequency.NRows)) + (Idx_Frequency - 1)) = String.Join(",", New String() {Data(Idx - 1).Element(Idx_Frequency, 4).ToString, Data(Idx - 1).Element(Idx_Frequency, 5).ToString})
                        Output_S12(((Idx - 1) * (frequency.NRows)) + (Idx_Frequency - 1)) = String.Join(",", New String() {Data(Idx - 1).Element(Idx_Frequency, 6).ToString, Data(Idx - 1).Element(Idx_Frequency, 7).ToString})
                        Output_S22(((Idx - 1) * (frequency.NRows)) + (Idx_Frequency - 1)) = String.Join(",", New String() {Data(Idx - 1).Element(Idx_Frequency, 8).ToString, Data(Idx - 1).Element(Idx_Frequency, 9).ToString})
                    Next
                Next
                ' The blocks are appended in the order S11, S12, S21, S22, not in column order.
                ' Anything that reads this file depends on that order.
                System.IO.File.AppendAllText(myADSPath & cornerfile, "BEGIN" & Chr(13) & Chr(10))
                System.IO.File.AppendAllLines(myADSPath & cornerfile, Output_S11)
                System.IO.File.AppendAllText(myADSPath & cornerfile, "END" & Chr(13) & Chr(10))
                System.IO.File.AppendAllText(myADSPath & cornerfile, "BEGIN" & Chr(13) & Chr(10))
                System.IO.File.AppendAllLines(myADSPath & cornerfile, Output_S12)
                System.IO.File.AppendAllText(myADSPath & cornerfile, "END" & Chr(13) & Chr(10))
                System.IO.File.AppendAllText(myADSPath & cornerfile, "BEGIN" & Chr(13) & Chr(10))
                System.IO.File.AppendAllLines(myADSPath & cornerfile, Output_S21)
                System.IO.File.AppendAllText(myADSPath & cornerfile, "END" & Chr(13) & Chr(10))
                System.IO.File.AppendAllText(myADSPath & cornerfile, "BEGIN" & Chr(13) & Chr(10))
                System.IO.File.AppendAllLines(myADSPath & cornerfile, Output_S22)
                System.IO.File.AppendAllText(myADSPath & cornerfile, "END" & Chr(13) & Chr(10))
            ' Four-port data uses columns 2 to 33: sixteen real/imaginary pairs in row order, S11,
            ' S12, S13, S14, S21 and on to S44. Pair k (counted from 1) sits in columns 2k and 2k
            ' + 1, so S44 (k = 16) is columns 32 and 33.
            Case ".s4p"
                Dim Output_S11(((Count_s4p * frequency.NRows) - 1)) As String
                Dim Output_S12(((Count_s4p * frequency.NRows) - 1)) As String
                Dim Output_S13(((Count_s4p * frequency.NRows) - 1)) As String
                Dim Output_S14(((Count_s4p * frequency.NRows) - 1)) As String
                Dim Output_S21(((Count_s4p * frequency.NRows) - 1)) As String
                Dim Output_S22(((Count_s4p * frequency.NRows) - 1)) As String
                Dim Output_S23(((Count_s4p * frequency.NRows) - 1)) As String
                Dim Output_S24(((Count_s4p * frequency.NRows) - 1)) As String
                Dim Output_S31(((Count_s4p * frequency.NRows) - 1)) As String
                Dim Output_S32(((Count_s4p * frequency.NRows) - 1)) As String
                Dim Output_S33(((Count_s4p * frequency.NRows) - 1)) As String
                Dim Output_S34(((Count_s4p * frequency.NRows) - 1)) As String
                Dim Output_S41(((Count_s4p * frequency.NRows) - 1)) As String
                Dim Output_S42(((Count_s4p * frequency.NRows) - 1)) As String
                Dim Output_S43(((Count_s4p * frequency.NRows) - 1)) As String
                Dim Output_S44(((Count_s4p * frequency.NRows) - 1)) As String
                ' Port names again count corners, "0" to Count_s4p - 1.
                Dim ports_name(Count_s4p - 1) As String
                For Idx = 0 To Count_s4p - 1 Step 1
                    ports_name(Idx) = Idx.ToString
                Next
                'Initialization
                InitializeCITI(myADSPath & cornerfile, Extension, ports_name, Frequency_String)

                For Idx = 1 To Count_s4p Step 1
                    ' As in the other S-parameter cases, each corner also gets its own MUF2ADS
                    ' file.
                    Data(Idx - 1).Write(myADSPath & ADS_Names(Idx - 1), Columnheader)

                    For Idx_Frequency = 1 To frequency.NRows Step 1
                        ' These four lines fill row 1 of the matrix (S11 to S14) from columns 2 to
                        ' 9.
                        Output_S11(((Idx - 1) * (frequency.NRows)) + (Idx_Frequency - 1)) = String.Join(",", New String() {Data(Idx - 1).Element(Idx_Frequency, 2).ToString, Data(Idx - 1).Element(Idx_Frequency, 3).ToString})
                        Output_S12(((Idx - 1) * (frequency.NRows)) + (Idx_Frequency - 1)) = String.Join(",", New String() {Data(Idx - 1).Element(Idx_Frequency, 4).ToString, Data(Idx - 1).Element(Idx_Frequency, 5).ToString})
                        Output_S13(((Idx - 1) * (frequency.NRows)) + (Idx_Frequency - 1)) = String.Join(",", New String() {Data(Idx - 1).Element(Idx_Frequency, 6).ToString, Data(Idx - 1).Element(Idx_Frequency, 7).ToString})
                        Output_S14(((Idx - 1) * (frequency.NRows)) + (Idx_Frequency - 1)) = String.Join(",", New String() {Data(Idx - 1).Element(Idx_Frequency, 8).ToString, Data(Idx - 1).Element(Idx_Frequency, 9).ToString})

                        ' Row 2 (S21 to S24) comes from columns 10 to 17.
                        Output_S21(((Idx - 1) * (frequency.NRows)) + (Idx_Frequency - 1)) = String.Join(",", New String() {Data(Idx - 1).Element(Idx_Frequency, 10).ToString, Data(Idx - 1).Element(Idx_Frequency, 11).ToString})
                        Output_S22(((Idx - 1) * (frequency.NRows)) + (Idx_Frequency - 1)) = String.Join(",", New String() {Data(Idx - 1).Element(Idx_Frequency, 12).ToString, Data(Idx - 1).Element(Idx_Frequency, 13).ToString})
                        Output_S23(((Idx - 1) * (frequency.NRows)) + (Idx_Frequency - 1)) = String.Join(",", New String() {Data(Idx - 1).Element(Idx_Frequency, 14).ToString, Data(Idx - 1).Element(Idx_Frequency, 15).ToString})
                        Output_S24(((Idx - 1) * (frequency.NRows)) + (Idx_Frequency - 1)) = String.Join(",", New String() {Data(Idx - 1).Element(Idx_Frequency, 16).ToString, Data(Idx - 1).Element(Idx_Frequency, 17).ToString})

                        ' Row 3 (S31 to S34) comes from columns 18 to 25.
                        Output_S31(((Idx - 1) * (frequency.NRows)) + (Idx_Frequency - 1)) = String.Join(",", New String() {Data(Idx - 1).Element(Idx_Frequency, 18).ToString, Data(Idx - 1).Element(Idx_Frequency, 19).ToString})
                        Output_S32(((Idx - 1) * (frequency.NRows)) + (Idx_Frequency - 1)) = String.Join(",", New String() {Data(Idx - 1).Element(Idx_Frequency, 20).ToString, Data(Idx - 1).Element(Idx_Frequency, 21).ToString})
                        Output_S33(((Idx - 1) * (frequency.NRows)) + (Idx_Frequency - 1)) = String.Join(",", New String() {Data(Idx - 1).Element(Idx_Frequency, 22).ToString, Data(Idx - 1).Element(Idx_Frequency, 23).ToString})
                        Output_S34(((Idx - 1) * (frequency.NRows)) + (Idx_Frequency - 1)) = String.Join(",", New String() {Data(Idx - 1).Element(Idx_Frequency, 24).ToString, Data(Idx - 1).Element(Idx_Frequency, 25).ToString})

                        ' Row 4 (S41 to S44) comes from columns 26 to 33.
                        Output_S41(((Idx - 1) * (frequency.NRows)) + (Idx_Frequency - 1)) = String.Join(",", New String() {Data(Idx - 1).Element(Idx_Frequency, 26).ToString, Data(Idx - 1).Element(Idx_Frequency, 27).ToString})
                        Output_S42(((Idx - 1) * (frequency.NRows)) + (Idx_Frequency - 1)) = String.Join(",", New String() {Data(Idx - 1).Element(Idx_Frequency, 28).ToString, Data(Idx - 1).Element(Idx_Frequency, 29).ToString})
                        Output_S43(((Idx - 1) * (frequency.NRows)) + (Idx_Frequency - 1)) = String.Join(",", New String() {Data(Idx - 1).Element(Idx_Frequency, 30).ToString, Data(Idx - 1).Element(Idx_Frequency, 31).ToString})
                        Output_S44(((Idx - 1) * (frequency.NRows)) + (Idx_Frequency - 1)) = String.Join(",", New String() {Data(Idx - 1).Element(Idx_Frequency, 32).ToString, Data(Idx - 1).Element(Idx_Frequency, 33).ToString})
                    Next
                Next
                ' Sixteen blocks follow in the same row order as the columns, each framed by its
                ' own BEGIN and END lines.
                System.IO.File.AppendAllText(myADSPath & cornerfile, "BEGIN" & Chr(13) & Chr(10))
                System.IO.File.AppendAllLines(myADSPath & cornerfile, Output_S11)
                System.IO.File.AppendAllText(myADSPath & cornerfile, "END" & Chr(13) & Chr(10))
                System.IO.File.AppendAllText(myADSPath & cornerfile, "BEGIN" & Chr(13) & Chr(10))
                System.IO.File.AppendAllLines(myADSPath & cornerfile, Output_S12)
                System.IO.File.AppendAllText(myADSPath & cornerfile, "END" & Chr(13) & Chr(10))
                System.IO.File.AppendAllText(myADSPath & cornerfile, "BEGIN" & Chr(13) & Chr(10))
                System.IO.File.AppendAllLines(myADSPath & cornerfile, Output_S13)
                System.IO.File.AppendAllText(myADSPath & cornerfile, "END" & Chr(13) & Chr(10))
                System.IO.File.AppendAllText(myADSPath & cornerfile, "BEGIN" & Chr(13) & Chr(10))
                System.IO.File.AppendAllLines(myADSPath & cornerfile, Output_S14)
                System.IO.File.AppendAllText(myADSPath & cornerfile, "END" & Chr(13) & Chr(10))
                System.IO.File.AppendAllText(myADSPath & cornerfile, "BEGIN" & Chr(13) & Chr(10))
                System.IO.File.AppendAllLines(myADSPath & cornerfile, Output_S21)
                System.IO.File.AppendAllText(myADSPath & cornerfile, "END" & Chr(13) & Chr(10))
                System.IO.File.AppendAllText(myADSPath & cornerfile, "BEGIN" & Chr(13) & Chr(10))
                System.IO.File.AppendAllLines(myADSPath & cornerfile, Output_S22)
                System.IO.File.AppendAllText(myADSPath & cornerfile, "END" & Chr(13) & Chr(10))
                System.IO.File.AppendAllText(myADSPath & cornerfile, "BEGIN" & Chr(13) & Chr(10))
                System.IO.File.AppendAllLines(myADSPath & cornerfile, Output_S23)
                System.IO.File.AppendAllText(myADSPath & cornerfile, "END" & Chr(13) & Chr(10))
                System.IO.File.AppendAllText(myADSPath & cornerfile, "BEGIN" & Chr(13) & Chr(10))
                System.IO.File.AppendAllLines(myADSPath & cornerfile, Output_S24)
                System.IO.File.AppendAllText(myADSPath & cornerfile, "END" & Chr(13) & Chr(10))
                System.IO.File.AppendAllText(myADSPath & cornerfile, "BEGIN" & Chr(13) & Chr(10))
                System.IO.File.AppendAllLines(myADSPath & cornerfile, Output_S31)
                System.IO.File.AppendAllText(myADSPath & cornerfile, "END" & Chr(13) & Chr(10))
                System.IO.File.AppendAllText(myADSPath & cornerfile, "BEGIN" & Chr(13) & Chr(10))
                System.IO.File.AppendAllLines(myADSPath & cornerfile, Output_S32)
                System.IO.File.AppendAllText(myADSPath & cornerfile, "END" & Chr(13) & Chr(10))
                System.IO.File.AppendAllText(myADSPath & cornerfile, "BEGIN" & Chr(13) & Chr(10))
                System.IO.File.AppendAllLines(myADSPath & cornerfile, Output_S33)
                System.IO.File.AppendAllText(myADSPath & cornerfile, "END" & Chr(13) & Chr(10))
                System.IO.File.AppendAllText(myADSPath & cornerfile, "BEGIN" & Chr(13) & Chr(10))
                System.IO.File.AppendAllLines(myADSPath & cornerfile, Output_S34)
                System.IO.File.AppendAllText(myADSPath & cornerfile, "END" & Chr(13) & Chr(10))
                System.IO.File.AppendAllText(myADSPath & cornerfile, "BEGIN" & Chr(13) & Chr(10))
                System.IO.File.AppendAllLines(myADSPath & cornerfile, Output_S41)
                System.IO.File.AppendAllText(myADSPath & cornerfile, "END" & Chr(13) & Chr(10))
                System.IO.File.AppendAllText(myADSPath & cornerfile, "BEGIN" & Chr(13) & Chr(10))
                System.IO.File.AppendAllLines(myADSPath & cornerfile, Output_S42)
                System.IO.File.AppendAllText(myADSPath & cornerfile, "END" & Chr(13) & Chr(10))
                System.IO.File.AppendAllText(myADSPath & cornerfile, "BEGIN" & Chr(13) & Chr(10))
                System.IO.File.AppendAllLines(myADSPath & cornerfile, Output_S43)
                System.IO.File.AppendAllText(myADSPath & cornerfile, "END" & Chr(13) & Chr(10))
                System.IO.File.AppendAllText(myADSPath & cornerfile, "BEGIN" & Chr(13) & Chr(10))
                System.IO.File.AppendAllLines(myADSPath & cornerfile, Output_S44)
                System.IO.File.AppendAllText(myADSPath & cornerfile, "END" & Chr(13) & Chr(10))
            ' ".w1p" reads two pairs: columns 2-3 as W11 and 4-5 as W21. Unlike the S-parameter
            ' cases, it writes no per-corner MUF2ADS file, so only the .citi file results.
            Case ".w1p"
                Dim Output_W11(((Count_w1p * frequency.NRows) - 1)) As String
                Dim Output_W21(((Count_w1p * frequency.NRows) - 1)) As String
                Dim ports_name(Count_w1p - 1) As String
                For Idx = 0 To Count_w1p - 1 Step 1
                    ports_name(Idx) = Idx.ToString
                Next
                'Initialization
                InitializeCITI(myADSPath & cornerfile, Extension, ports_name, Frequency_String)

                ' Only the formatted lines are built here. Nothing is written until the whole loop
                ' has finished.
                For Idx = 1 To Count_w1p Step 1

                    For Idx_Frequency = 1 To frequency.NRows Step 1
                        Output_W11(((Idx - 1) * (frequency.NRows)) + (Idx_Frequency - 1)) = String.Join(",", New String() {Data(Idx - 1).Element(Idx_Frequency, 2).ToString, Data(Idx - 1).Element(Idx_Frequency, 3).ToString})
                        Output_W21(((Idx - 1) * (frequency.NRows)) + (Idx_Frequency - 1)) = String.Join(",", New String() {Data(Idx - 1).Element(Idx_Frequency, 4).ToString, Data(Idx - 1).Element(Idx_Frequency, 5).ToString})
                    Next
                Next
                ' Two blocks follow, W11 then W21, each Count_w1p * NRows lines long.
                System.IO.File.AppendAllText(myADSPath & cornerfile, "BEGIN" & Chr(13) & Chr(10))
                System.IO.File.AppendAllLines(myADSPath & cornerfile, Output_W11)
                System.IO.File.AppendAllText(myADSPath & cornerfile, "END" & Chr(13) & Chr(10))
                System.IO.File.AppendAllText(myADSPath & cornerfile, "BEGIN" & Chr(13) & Chr(10))
                System.IO.File.AppendAllLines(myADSPath & cornerfile, Output_W21)
                System.IO.File.AppendAllText(myADSPath & cornerfile, "END" & Chr(13) & Chr(10))
            ' ".w2p" reads columns 2 to 9 as W11, W21, W12, W22 and appends the blocks in that
            ' same order. The ".s2p" case instead reorders its blocks to S11, S12, S21, S22.
            Case ".w2p"
                Dim Output_W11(((Count_w2p * frequency.NRows) - 1)) As String
                Dim Output_W12(((Count_w2p * frequency.NRows) - 1)) As String
                Dim Output_W21(((Count_w2p * frequency.NRows) - 1)) As String
                Dim Output_W22(((Count_w2p * frequency.NRows) - 1)) As String
                Dim ports_name(Count_w2p - 1) As String
                For Idx = 0 To Count_w2p - 1 Step 1
                    ports_name(Idx) = Idx.ToString
                Next
                'Initialization
                InitializeCITI(myADSPath & cornerfile, Extension, ports_name, Frequency_String)

                ' As in ".w1p", corners are only formatted here and no per-corner file is written.
                For Idx = 1 To Count_w2p Step 1

                    For Idx_Frequency = 1 To frequency.NRows Step 1
                        ' W11 and W21 come from columns 2-5, W12 from 6-7 and W22 from 8-9. A
                        ' corner whose matrix has fewer than nine columns fails here.
                        Output_W11(((Idx - 1) * (frequency.NRows)) + (Idx_Frequency - 1)) = String.Join(",", New String() {Data(Idx - 1).Element(Idx_Frequency, 2).ToString, Data(Idx - 1).Element(Idx_Frequency, 3).ToString})
                        Output_W21(((Idx - 1) * (frequency.NRows)) + (Idx_Frequency - 1)) = String.Join(",", New String() {Data(Idx - 1).Element(Idx_Frequency, 4).ToString, Data(Idx - 1).Element(Idx_Frequency, 5).ToString})
                        Output_W12(((Idx - 1) * (frequency.NRows)) + (Idx_Frequency - 1)) = String.Join(",", New String() {Data(Idx - 1).Element(Idx_Frequency, 6).ToString, Data(Idx - 1).Element(Idx_Frequency, 7).ToString})
                        Output_W22(((Idx - 1) * (frequency.NRows)) + (Idx_Frequency - 1)) = String.Join(",", New String() {Data(Idx - 1).Element(Idx_Frequency, 8).ToString, Data(Idx - 1).Element(Idx_Frequency, 9).ToString})
                    Next
                Next
                ' Blocks are appended in column order: W11, W21, W12, W22.
                System.IO.File.AppendAllText(myADSPath & cornerfile, "BEGIN" & Chr(13) & Chr(10))
                System.IO.File.AppendAllLines(myADSPath & cornerfile, Output_W11)
                System.IO.File.AppendAllText(myADSPath & cornerfile, "END" & Chr(13) & Chr(10))
                System.IO.File.AppendAllText(myADSPath & cornerfile, "BEGIN" & Chr(13) & Chr(10))
                System.IO.File.AppendAllLines(myADSPath & cornerfile, Output_W21)
                System.IO.File.AppendAllText(myADSPath & cornerfile, "END" & Chr(13) & Chr(10))
                System.IO.File.AppendAllText(myADSPath & cornerfile, "BEGIN" & Chr(13) & Chr(10))
                System.IO.File.AppendAllLines(myADSPath & cornerfile, Output_W12)
                System.IO.File.AppendAllText(myADSPath & cornerfile, "END" & Chr(13) & Chr(10))
                System.IO.File.AppendAllText(myADSPath & cornerfile, "BEGIN" & Chr(13) & Chr(10))
                System.IO.File.AppendAllLines(myADSPath & cornerfile, Output_W22)
                System.IO.File.AppendAllText(myADSPath & cornerfile, "END" & Chr(13) & Chr(10))
        End Select
    End Sub

    ''' <summary>
    ''' A result matrix handed back as the post-processors' object array, written as a member call
    ''' (Results.ToArray); the same as ToArray(Results).
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ToArray(ByVal Results As RealMatrix) As Object()
        ' The result is always a one-element array holding the matrix itself as that element, not
        ' its individual values.
        Return New Object() {Results}
    End Function

#End Region

End Module
