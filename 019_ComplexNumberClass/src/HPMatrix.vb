''' <summary>
''' This holds one named block of columns. MatrixNames and MatrixTypes have one entry per
''' variable. The Extended arrays have one entry per stored numeric column, with each complex
''' variable listed twice for its real and imaginary parts.
''' </summary>
<Serializable()> _
Public Class HPMatrix
    Implements ICloneable

    Private HPListName As String = ""
    Private myDataType As String = ""
    ''' <summary>
    ''' Name lines seen so far. StoreMatrixLines needs this many value lines to complete one
    ''' row.
    ''' </summary>
    Private NumberMatrixLines As Integer = 0
    ''' <summary>
    ''' Value lines received for the row being built. It is reset to 0 when the row is stored.
    ''' </summary>
    Private IndexMatrixLines As Integer = 0
    Private MatrixNamesLine As String = ""
    Private MatrixValueLine As String = ""
    ''' <summary>
    ''' Stored columns, where a complex name counts twice.
    ''' </summary>
    Private NumberMatrixCols As Integer = 0

    Private MatrixNames() As String = Nothing
    Private MatrixTypes() As String = Nothing

    Private MatrixNamesExtended() As String = Nothing
    Private MatrixTypesExtended() As String = Nothing 'For complex data,
    'sweep variables or any other direct support variable (the index in
    'an MDIF) does not appear extended

    Public MatrixRArray()() As Double = Nothing 'The data can be numeric
    ''' <summary>
    ''' Text rows, one per numeric row that contained a string value. Numeric slots in these
    ''' rows stay Nothing.
    ''' </summary>
    Public MatrixSArray()() As String = Nothing 'or Numeric

    '**************************************************************************
    Public Sub New(ByVal str As String)
        'this sub new is used by the HPList add functions to create new matrices before adding new values
        HPListName = str
    End Sub
    '**************************************************************************
    Public Function Clone() As Object Implements ICloneable.Clone
        'the arrays are copied so that the clone shares no data with the original
        Dim copy As HPMatrix = DirectCast(MemberwiseClone(), HPMatrix)
        ' Array Clone copies only one level, so each row of the jagged arrays is cloned
        ' separately below. Strings need no copy.
        If MatrixNames IsNot Nothing Then copy.MatrixNames = DirectCast(MatrixNames.Clone(), String())
        If MatrixTypes IsNot Nothing Then copy.MatrixTypes = DirectCast(MatrixTypes.Clone(), String())
        If MatrixNamesExtended IsNot Nothing Then copy.MatrixNamesExtended = DirectCast(MatrixNamesExtended.Clone(), String())
        If MatrixTypesExtended IsNot Nothing Then copy.MatrixTypesExtended = DirectCast(MatrixTypesExtended.Clone(), String())
        If MatrixRArray IsNot Nothing Then
            copy.MatrixRArray = New Double(MatrixRArray.Length - 1)() {}
            For i As Integer = 0 To MatrixRArray.Length - 1
                If MatrixRArray(i) IsNot Nothing Then copy.MatrixRArray(i) = DirectCast(MatrixRArray(i).Clone(), Double())
            Next
        End If
        If MatrixSArray IsNot Nothing Then
            copy.MatrixSArray = New String(MatrixSArray.Length - 1)() {}
            For i As Integer = 0 To MatrixSArray.Length - 1
                If MatrixSArray(i) IsNot Nothing Then copy.MatrixSArray(i) = DirectCast(MatrixSArray(i).Clone(), String())
            Next
        End If
        Return copy
    End Function
    '**************************************************************************
    Public Sub ImportRealMatrix(ByRef Matrix As RealMatrix)
        'Imports the data from any RealMatrix into this HPMatrix .. similar to the
        'RealMatrix constuctor from HPMatrix
        'This sets the data type a and the lead row names from knowledge about
        'data types in my common name pace
        'The trailing names are not set

        'In RFTools, typically used to import the output of a matrix to a data side file

        myDataType = Matrix.DataType.ToLower
        Dim numcols As Integer = Matrix.NCols

        'It may not be advantageous to create this limited support for everything here.
        'It might be better just to
        'hook it up to a common name array and spit it out. The error checking, if needed would reside in the import
        'of the common names

        Select Case myDataType
            Case ".s1p"
                ReDim MatrixNames(1), MatrixTypes(1) 'set the lead names for this data type
                MatrixNames(0) = "freq" : MatrixNames(1) = "S11"
                MatrixTypes(0) = "real" : MatrixTypes(1) = "complex"

                ReDim MatrixNamesExtended(2), MatrixTypesExtended(2) 'set the lead names for this data type
                MatrixNamesExtended(0) = "freq" : MatrixNamesExtended(1) = "S11" : MatrixNamesExtended(2) = "S11"
                MatrixTypesExtended(0) = "real" : MatrixTypesExtended(1) = "complex" : MatrixTypesExtended(2) = "complex"

            Case ".s2p"
                ' Two-port names follow the order S11, S21, S12, S22, unlike the row-major
                ' order SNPNames builds.
                ReDim MatrixNames(4), MatrixTypes(4) 'set the lead names for this data type
                MatrixNames(0) = "freq"
                MatrixNames(1) = "S11"
                MatrixNames(2) = "S21"
                MatrixNames(3) = "S12"
                MatrixNames(4) = "S22"
                MatrixTypes(0) = "real"
                MatrixTypes(1) = "complex"
                MatrixTypes(2) = "complex"
                MatrixTypes(3) = "complex"
                MatrixTypes(4) = "complex"

                ReDim MatrixNamesExtended(8), MatrixTypesExtended(8) 'set the lead names for this data type
                MatrixNamesExtended(0) = "freq"
                MatrixNamesExtended(1) = "S11"
                MatrixNamesExtended(2) = "S11"
                MatrixNamesExtended(3) = "S21"
                MatrixNamesExtended(4) = "S21"
                MatrixNamesExtended(5) = "S12"
                MatrixNamesExtended(6) = "S12"
                MatrixNamesExtended(7) = "S22"
                MatrixNamesExtended(8) = "S22"
                MatrixTypesExtended(0) = "real"
                MatrixTypesExtended(1) = "complex"
                MatrixTypesExtended(2) = "complex"
                MatrixTypesExtended(3) = "complex"
                MatrixTypesExtended(4) = "complex"
                MatrixTypesExtended(5) = "complex"
                MatrixTypesExtended(6) = "complex"
                MatrixTypesExtended(7) = "complex"
                MatrixTypesExtended(8) = "complex"
            Case ".s3p"
                SNPNames(3)
            Case ".s4p"
                SNPNames(4)
            Case ".s5p"
                SNPNames(5)
            Case ".s6p"
                SNPNames(6)
            Case ".s7p"
                SNPNames(7)
            Case ".s8p"
                SNPNames(8)
            Case ".s10p"
                SNPNames(10)
            Case ".s12p"
                SNPNames(12)
            Case ".s14p"
                SNPNames(14)
            Case ".s16p"
                SNPNames(16)
            Case ".waveform"
                ' This drops the extra trailing column that CreateRealMatrix adds for this
                ' type, so only time and value are copied back.
                numcols -= 1
                ReDim MatrixNames(1), MatrixTypes(1) 'set the lead names for this data type
                MatrixNames(0) = "time" : MatrixNames(1) = "value"
                MatrixTypes(0) = "real" : MatrixTypes(1) = "real"

                'there are no imaginary numbers in a waveform so the extened arrays are the same as the normal arrays
                ReDim MatrixNamesExtended(1), MatrixTypesExtended(1) 'set the lead names for this data type
                MatrixNamesExtended(0) = "time" : MatrixNamesExtended(1) = "value"
                MatrixTypesExtended(0) = "real" : MatrixTypesExtended(1) = "real"

            Case ".power", ".voltage", ".current"
                ' Same trailing-column drop as for a waveform. It matches the extra column
                ' CreateRealMatrix adds for these types.
                numcols -= 1
                ReDim MatrixNames(1), MatrixTypes(1) 'set the lead names for this data type
                ' Mid strips the leading dot, so ".power" becomes "power", the name
                ' MatrixDataType looks for.
                MatrixNames(0) = "freq" : MatrixNames(1) = Mid(myDataType, 2)
                MatrixTypes(0) = "real" : MatrixTypes(1) = "real"

                'there are no imaginary numbers here so the extened arrays are the same as the normal arrays
                ReDim MatrixNamesExtended(1), MatrixTypesExtended(1) 'set the lead names for this data type
                MatrixNamesExtended(0) = "freq" : MatrixNamesExtended(1) = Mid(myDataType, 2)
                MatrixTypesExtended(0) = "real" : MatrixTypesExtended(1) = "real"

            Case ".variables" 'index variables
                ' Same trailing-column drop as for the other single-value real types.
                numcols -= 1
                ReDim MatrixNames(1), MatrixTypes(1) 'set the lead names for this data type
                MatrixNames(0) = "index" : MatrixNames(1) = Mid(myDataType, 2)
                MatrixTypes(0) = "real" : MatrixTypes(1) = "real"

                'there are no imaginary numbers here so the extened arrays are the same as the normal arrays
                ReDim MatrixNamesExtended(1), MatrixTypesExtended(1) 'set the lead names for this data type
                MatrixNamesExtended(0) = "index" : MatrixNamesExtended(1) = Mid(myDataType, 2)
                MatrixTypesExtended(0) = "real" : MatrixTypesExtended(1) = "real"

                'when the datatype is ".complex" then the name copying is difficult
            Case ".complex"
                ' For example, NCols = 7 gives names freq, ComplexValue1 to ComplexValue3 (4
                ' entries) and 7 extended entries.
                ReDim MatrixNames((Matrix.NCols - 1) \ 2) : ReDim MatrixTypes((Matrix.NCols - 1) \ 2)
                MatrixNames(0) = "freq" 'this is a first guess and should be replaced
                MatrixTypes(0) = "real" 'this is a first guess and should be replaced

                ReDim MatrixNamesExtended(2 * ((Matrix.NCols - 1) \ 2)) : ReDim MatrixTypesExtended(2 * ((Matrix.NCols - 1) \ 2))
                MatrixNamesExtended(0) = "freq" 'this is a first guess and should be replaced
                MatrixTypesExtended(0) = "real" 'this is a first guess and should be replaced
                For i As Integer = 1 To (Matrix.NCols - 1) \ 2
                    MatrixNames(i) = "ComplexValue" & i.ToString
                    MatrixTypes(i) = "complex"
                    MatrixNamesExtended(1 + 2 * (i - 1)) = "ComplexValue" & i.ToString
                    MatrixTypesExtended(1 + 2 * (i - 1)) = "complex"
                    MatrixNamesExtended(2 + 2 * (i - 1)) = "ComplexValue" & i.ToString
                    MatrixTypesExtended(2 + 2 * (i - 1)) = "complex"
                Next i

            Case Else
                ' This matches types of the form ".w<number>p"; for example, ".w4p" gives a
                ' middle part of "4". Any other unknown type leaves the name arrays as they
                ' were, and the data is still copied below.
                If InStr(myDataType, ".w") = 1 AndAlso InStrRev(myDataType, "p") = myDataType.Length AndAlso IsNumeric(Mid(myDataType, 3, myDataType.Length - 3)) Then
                    WNPNames(Matrix)
                End If
        End Select

        ' The source is 1-based in rows and columns, while MatrixRArray is 0-based.
        ReDim MatrixRArray(Matrix.NRows - 1) 'dimension the arrays

        For xindex As Integer = 1 To Matrix.NRows
            Dim temprow(numcols - 1) As Double
            For yindex As Integer = 1 To numcols
                temprow(yindex - 1) = Matrix(xindex, yindex)
            Next
            MatrixRArray(xindex - 1) = temprow
        Next

    End Sub
    '**************************************************************************
    Private Sub WNPNames(ByRef Matrix As RealMatrix)
        'This imports the data from a WDIF file into this matrix

        'breaks up the multiple macro matrix into the prefference
        '1 Name (macroed) Z) plots, one row
        '2 names (drive any column) Z) plots, one line per macro column
        '3 for each physical port S) plots

        Dim NPorts As Integer = Matrix.NPorts
        ' A single drive switches to macroed names A<port> and B<port>. Otherwise names carry
        ' the drive number as a<port>_<drive>.
        Dim NDrive As Integer = Matrix.NDrive
        Dim Macro As Boolean = False
        If NDrive = 1 Then Macro = True

        ' There is one a and one b per port and drive, plus freq. Each is complex, so the
        ' extended arrays hold twice as many plus freq. For example, 2 ports and 2 drives give
        ' 9 names and 17 extended entries.
        ReDim MatrixNames(2 * NPorts * NDrive)
        MatrixNames(0) = "freq"
        ReDim MatrixTypes(2 * NPorts * NDrive)
        MatrixTypes(0) = "real"

        ReDim MatrixNamesExtended(4 * NPorts * NDrive)
        MatrixNamesExtended(0) = "freq"
        ReDim MatrixTypesExtended(4 * NPorts * NDrive)
        MatrixTypesExtended(0) = "real"
        Dim index As Integer = 1 'main array re
        Dim indexE As Integer = 1 'extended array re
        For macrocol As Integer = 1 To NDrive
            For port As Integer = 1 To NPorts
                MatrixNames(index) = "a" & port.ToString & "_" & macrocol.ToString
                MatrixTypes(index) = "complex"
                MatrixNamesExtended(indexE) = "a" & port.ToString & "_" & macrocol.ToString
                MatrixTypesExtended(indexE) = "complex"
                MatrixNamesExtended(indexE + 1) = "a" & port.ToString & "_" & macrocol.ToString
                MatrixTypesExtended(indexE + 1) = "complex"

                If Macro Then
                    MatrixNames(index) = "A" & port.ToString
                    MatrixNamesExtended(indexE) = "A" & port.ToString
                    MatrixNamesExtended(indexE + 1) = "A" & port.ToString
                End If

                index += 1
                indexE += 2

                MatrixNames(index) = "b" & port.ToString & "_" & macrocol.ToString
                MatrixTypes(index) = "complex"
                MatrixNamesExtended(indexE) = "b" & port.ToString & "_" & macrocol.ToString
                MatrixTypesExtended(indexE) = "complex"
                MatrixNamesExtended(indexE + 1) = "b" & port.ToString & "_" & macrocol.ToString
                MatrixTypesExtended(indexE + 1) = "complex"

                If Macro Then
                    MatrixNames(index) = "B" & port.ToString
                    MatrixNamesExtended(indexE) = "B" & port.ToString
                    MatrixNamesExtended(indexE + 1) = "B" & port.ToString
                End If

                index += 1
                indexE += 2
            Next port

        Next macrocol


    End Sub
    '**************************************************************************
    ReadOnly Property getMatrixNames() As String()
        'just returns the names of the matrix should be limited to lead and trailing names
        Get
            Return MatrixNames
        End Get
    End Property
    '**************************************************************************
    Private Function MatrixDataType() As String
        'Some check are made and if all the tests pass return one of the following
        '".power", ".voltage", ".current", ".s1p", ".s2p"

        'The following tables have a lot of overlap.
        'For a waveform there are two types of lines, steady state and dynamic, the number of base variables is the same but the
        'values are 0. and set of discrete frequencies or the interger id. for a set of discrete times, instances or increment id.
        ' freq voltage   
        ' ...  .......    minimum size 2 by rows >= 1These could be filtered by a max table size. Should probably be <= 100
        Dim MatrixType As String = ""
        ' This needs at least one stored row; with MatrixRArray Nothing or empty, it throws.
        Dim NumCol As Integer = MatrixRArray(0).Length

        ' A table of one column or fewer is never classified.
        If NumCol <= 1 Then Return MatrixType
        'The name filtering is only sample. There is a strict assumption that the independent variable is first in the name list
        'but that we have the freedom to name the freq. in multple ways, S11, Vg, base, emitter or dc i. The frequency space
        'does not necessarily need to be labeled freq.
        'the ordering of variables is important though. 
        '2 or more Independent variables with power law dependenc. 
        'If one goes to less independence a set of distinct types can be counted. So the path one choses is a bias.
        'Using brute force wit a lookup table seems prefferable. But then broad sweep reanalysis is slowed.
        '1 is prefferred or matrix addressing and nested categories is bifercating again 

        Dim IsComplex As Boolean = True
        ' IsComplex is true only if every stored column after the first is typed complex.
        For i As Integer = 1 To NumCol - 1 'determine if the data is all consistent with a .complex
            If MatrixTypesExtended(i) <> "complex" Then IsComplex = False
        Next
        If (NumCol >= 5) And MatrixNames(0) = "freq" And MatrixTypes(0) = "real" And IsComplex Then 'change to FDIF here
            'tests to see if the data is properly arranged for the WPIF format
            Dim WPIF As Boolean = True
            ' This is the unmacroed layout, a<port>_<drive> then b<port>_<drive>. The port and
            ' drive counts are read from the last name. For example, 2 ports and 2 drives need
            ' 9 names and 17 stored columns, since 1 + 4*2*2 = 17.
            If (MatrixNames(1).ToLower = "a1_1") Then 'The lead complex s-parameter variable is not macroed
                WPIF = WPIF And (MatrixNames(2).ToLower = "b1_1") ' b1_1 (some a b pair) is required as the next variable
                If ((Not WPIF)) Then GoTo NotWPIF
                Dim Trail As String = MatrixNames(MatrixNames.Length - 1) 'Now inspect the ending name
                ' "b1_1" is the shortest trailing name that can parse here, hence the length
                ' of at least 4.
                If (Not (Left(Trail, 1) = "b" And Trail.Length >= 4)) Then GoTo NotWPIF
                Trail = Mid(Trail, 2)
                Dim ParamSeg() As String = Split(Trail, "_")
                If (Not ((ParamSeg.Length = 2) AndAlso (IsNumeric(ParamSeg(0))) AndAlso (IsNumeric(ParamSeg(1))))) Then GoTo NotWPIF
                Dim NPort As Integer = Val(ParamSeg(0))
                Dim NDrive As Integer = Val(ParamSeg(1))
                If (Not ((NumCol = 1 + 4 * NPort * NDrive) And (MatrixNames.Length = 1 + 2 * NPort * NDrive))) Then GoTo NotWPIF
                Dim indx As Integer = 1

                For i1 As Integer = 1 To NDrive
                    For i2 As Integer = 1 To NPort
                        ' These names are compared case-sensitively against lowercase a and b,
                        ' although the first name was tested in lowercase.
                        If (Not (MatrixNames(indx) = "a" & i2.ToString & "_" & i1.ToString)) Then WPIF = False
                        indx += 1
                        If (Not (MatrixNames(indx) = "b" & i2.ToString & "_" & i1.ToString)) Then WPIF = False
                        indx += 1
                    Next i2
                Next i1
                If (Not WPIF) Then GoTo NotWPIF
                ' Only the port count goes into the type string; the drive count is not kept.
                MatrixType = ".w" & NPort.ToString & "p"
                Return MatrixType

            ElseIf (MatrixNames(1).ToLower = "a1") Then 'The lead complex s-parameter variable is macroed
                WPIF = WPIF And (MatrixNames(2).ToLower = "b1")
                If WPIF Then
                    Dim Trail As String = MatrixNames(MatrixNames.Length - 1)
                    If (Left(Trail, 1).ToLower = "b" And Trail.Length >= 2) Then
                        Trail = Mid(Trail, 2)
                        If IsNumeric(Trail) Then
                            Dim NDrive As Integer = Val(Trail)
                            If (NumCol = 1 + 4 * NDrive) And (MatrixNames.Length = 1 + 2 * NDrive) Then

                                Dim indx As Integer = 1
                                For i2 As Integer = 1 To NDrive
                                    If (Not (MatrixNames(indx).ToLower = "a" & i2.ToString)) Then WPIF = False
                                    indx += 1
                                    If (Not (MatrixNames(indx).ToLower = "b" & i2.ToString)) Then WPIF = False
                                    indx += 1
                                Next

                                If WPIF Then
                                    MatrixType = ".w" & NDrive.ToString & "p"
                                    Return MatrixType
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
' Any failed WDIF test lands here, and the simpler types are tried next.
NotWPIF:
        If NumCol = 2 Then
            If MatrixNames(0) = "freq" And MatrixTypes(0) = "real" And MatrixNames(1).ToLower = "power" And MatrixTypes(1) = "real" Then
                MatrixType = ".power"
                Return MatrixType
            End If
            ' Any real second column under "time" counts as a waveform, whatever its name.
            If MatrixNames(0) = "time" And MatrixTypes(0) = "real" And MatrixTypes(1) = "real" Then
                MatrixType = ".waveform" 'this is just a first guess without depth of the data
                Return MatrixType
            End If
            If MatrixNames(0) = "freq" And MatrixTypes(0) = "real" And MatrixNames(1).ToLower = "voltage" And MatrixTypes(1) = "real" Then
                MatrixType = ".voltage"
                Return MatrixType
            End If
            If MatrixNames(0) = "freq" And MatrixTypes(0) = "real" And MatrixNames(1).ToLower = "current" And MatrixTypes(1) = "real" Then
                MatrixType = ".current"
                Return MatrixType
            End If
            If MatrixNames(0) = "index" And MatrixTypes(0) = "real" And MatrixNames(1).ToLower = "variables" And MatrixTypes(1) = "real" Then
                MatrixType = ".variables" 'too generic for a single sweep variables
                Return MatrixType
            End If
        End If

        If NumCol = 3 Then
            If (MatrixNames(0) = "freq") And (MatrixTypes(0) = "real") And IsComplex And (MatrixNames(1).ToLower() = "s11") And (MatrixTypes(1) = "complex") Then
                MatrixType = ".s1p"
                Return MatrixType
            End If
        End If

        ' The two-port type needs the order S11, S21, S12, S22. This differs from the
        ' row-major order checked below for three or more ports.
        If (NumCol = 9) And (MatrixNames(0) = "freq") And (MatrixTypes(0) = "real") And IsComplex Then 'Handles a real two port
            If ((1 And (MatrixNames(1).ToLower() = "s11") And (MatrixNames(2).ToLower() = "s21") And (MatrixNames(3).ToLower() = "s12") And (MatrixNames(4).ToLower() = "s22"))) Then
                MatrixType = ".s2p"
                Return MatrixType
            End If
        End If

        ' Port counts from 3 to 16 are tried, with names in row-major order. For example, 3
        ' ports need 1 + 2*9 = 19 columns, named s11, s12, s13, s21 and so on. The i = 2 pass
        ' cannot match, because 9 columns are not more than 9.
        If (NumCol > 9) And (MatrixNames(0) = "freq") And (MatrixTypes(0) = "real") And IsComplex Then
            For i As Integer = 2 To 16
                If (NumCol = 1 + 2 * i * i) Then 'if not NDrive == NPort then the data is jsut arranged as an S matrix
                    Dim PossibleNPF As Boolean = True
                    Dim index As Integer = 1
                    For i1 As Integer = 1 To i
                        For i2 As Integer = 1 To i
                            PossibleNPF = PossibleNPF And (MatrixNames(index).ToLower = "s" & i1.ToString & i2.ToString)
                            index += 1
                        Next i2
                    Next i1
                    If PossibleNPF Then
                        MatrixType = ".s" & i.ToString & "p"
                        Return MatrixType
                    End If
                End If
            Next
        End If
        ' This is the fallback for any freq table that is entirely complex. Other layouts
        ' return an empty string.
        If (MatrixType = "") AndAlso (MatrixNames(0) = "freq") And (MatrixTypes(0) = "real") And IsComplex Then
            MatrixType = ".complex"
        End If

        Return MatrixType

    End Function
    '**************************************************************************
    Private Sub SNPNames(ByVal NPorts As Integer)
        'set the lead names and trailer name for this data type
        ReDim MatrixNames(NPorts * NPorts)
        MatrixNames(0) = "freq"
        ReDim MatrixTypes(NPorts * NPorts)
        MatrixTypes(0) = "real"
        ReDim MatrixNamesExtended(2 * NPorts * NPorts)
        MatrixNamesExtended(0) = "freq"
        ReDim MatrixTypesExtended(2 * NPorts * NPorts)
        MatrixTypesExtended(0) = "real"
        Dim index As Integer = 1
        Dim indexE As Integer = 1
        For ind1 As Integer = 1 To NPorts
            For ind2 As Integer = 1 To NPorts
                MatrixNames(index) = "S" & ind1.ToString & ind2.ToString
                MatrixTypes(index) = "complex"

                MatrixNamesExtended(indexE) = "S" & ind1.ToString & ind2.ToString
                MatrixTypesExtended(indexE) = "complex"
                MatrixNamesExtended(indexE + 1) = "S" & ind1.ToString & ind2.ToString
                MatrixTypesExtended(indexE + 1) = "complex"

                index += 1
                indexE += 2
            Next
        Next
    End Sub
    '**************************************************************************
    Public Function CreateRealMatrix(Optional ByVal PadToCreateComplex As Boolean = False) As RealMatrix
        'This returns a RealMatrix from its internal values
        myDataType = MatrixDataType()
        ' This padded path is taken only when the names match no known type and padding was
        ' asked for.
        If (myDataType = "") And (PadToCreateComplex) Then 'The data type has an imaginary component but is not specified
            'The type complex has an extre name for every complex
            Dim numcolsE As Integer = 2 * (MatrixNames.Length - 1) + 1
            Dim RMatrix As New RealMatrix(MatrixRArray.GetLength(0), numcolsE, ".complex")
            Dim indxE As Integer = 0
            ' Each name is walked once per stored column. After every non-complex column
            ' except the first, indxE skips one slot, so a real value is followed by an
            ' unwritten imaginary slot. For example, freq(real), v(real), S(complex) are
            ' stored as 4 columns (freq, v, S re, S im) and go to 5: freq 1, v 2, slot 3
            ' skipped, S 4 and 5.
            For i As Integer = 1 To MatrixRArray(0).Length 'the number of lines in this data set
                indxE += 1 'for the base name
                For j As Integer = 1 To RMatrix.NRows
                    RMatrix(j, indxE) = MatrixRArray(j - 1)(i - 1)
                Next j

                If (i > 1) Then
                    If (Not (MatrixTypesExtended(i - 1).ToLower = "complex" Or MatrixTypesExtended(i - 1).ToLower = "3")) Then
                        indxE += 1
                    End If
                End If
            Next
            CreateRealMatrix = RMatrix
        Else
            ' This needs at least one stored row.
            Dim numcols As Integer = MatrixRArray(0).Length 'the number of lines in this data set
            ' These single-value types get one column more than is stored. ImportRealMatrix
            ' drops that trailing column again for the same types, so the two must change
            ' together to keep a round trip the same width.
            If myDataType.ToLower = ".power" Or myDataType.ToLower = ".voltage" Or myDataType.ToLower = ".current" Or myDataType.ToLower = ".variables" Or myDataType.ToLower = ".waveform" Then
                numcols += 1 'the third value should be imaginary: THis needs to be reconclied
            End If

            Dim RMatrix As New RealMatrix(MatrixRArray.GetLength(0), numcols, myDataType)
            For xindex As Integer = 1 To RMatrix.NRows
                For Yindex As Integer = 1 To MatrixRArray(0).Length
                    RMatrix(xindex, Yindex) = MatrixRArray(xindex - 1)(Yindex - 1)
                Next
            Next
            CreateRealMatrix = RMatrix
        End If

    End Function
    '**************************************************************************
    Default ReadOnly Property GetHPName(ByVal Index As Integer) As String
        Get
            Return MatrixNames(Index)
        End Get
    End Property
    '**************************************************************************
    Public Function NameCount() As Integer
        'Returns the number of macroed names in a file within this matrix
        Return MatrixNames.Length
    End Function
    '**************************************************************************
    Public Function MatrixRows() As Integer
        'Returns the number of data elements in the first dimension of this Macro matrix
        If (IsNothing(MatrixRArray)) Then
            ' No rows stored yet counts as zero rows rather than an error.
            Return 0
        Else
            Return MatrixRArray.GetLength(0)
        End If
    End Function
    '**************************************************************************
    ReadOnly Property GetIndex(ByVal Name As String) As Integer
        'look up a name within the macroed names and return an index
        Get
            Return HPList.NameIndex(MatrixNames, Name)
        End Get
    End Property
    '**************************************************************************
    ReadOnly Property GetHPType(ByVal Indx As Integer) As String
        Get
            Return MatrixTypes(Indx)
        End Get
    End Property
    '**************************************************************************
    ReadOnly Property GetHPType(ByVal Name As String) As String
        Get
            Return GetHPType(HPList.NameIndex(MatrixNames, Name))
        End Get
    End Property
    '**************************************************************************
    Public Sub AddNamesToMatrix(ByVal str As String)
        'A line of variable names being read from a string is about to be added to a macro matrix
        NumberMatrixLines += 1
        ' Name lines accumulate, so a header that spans several lines is re-split as a whole
        ' each time. The leading space keeps the last token of one line from joining the first
        ' of the next.
        MatrixNamesLine &= " " & str.Replace("%", " ")
        Dim delimstr() As String = {" ", "(", ")", vbTab, """"}
        Dim nameparts() As String = MatrixNamesLine.Split(delimstr, StringSplitOptions.RemoveEmptyEntries)
        ' Names arrive as name/type pairs. For example, "freq(real) S11(complex)" splits into
        ' 4 parts, which gives 2 names.
        Dim numnames As Integer = nameparts.Length / 2
        NumberMatrixCols = numnames
        ReDim MatrixNames(numnames - 1)
        ReDim MatrixTypes(numnames - 1)
        For i As Integer = 0 To numnames - 1
            MatrixNames(i) = nameparts(2 * i)
            MatrixTypes(i) = HPList.HPType(nameparts(2 * i + 1))
            ' NumberMatrixCols counts stored columns, so each complex name adds one. With
            ' freq(real) S11(complex) that is 2 names and 3 columns.
            If (MatrixTypes(i) = "complex") Then NumberMatrixCols += 1
        Next
        ReDim MatrixNamesExtended(NumberMatrixCols - 1)
        ReDim MatrixTypesExtended(NumberMatrixCols - 1)
        Dim j As Integer = 0
        For i As Integer = 0 To MatrixNames.Length - 1
            MatrixNamesExtended(j) = MatrixNames(i)
            MatrixTypesExtended(j) = MatrixTypes(i)
            j += 1
            If (MatrixTypes(i) = "complex") Then
                MatrixNamesExtended(j) = MatrixNames(i) 'The complex is carried twice
                MatrixTypesExtended(j) = MatrixTypes(i)
                j += 1
            End If
        Next

    End Sub
    '**************************************************************************
    Public Sub StoreMatrixLines(ByVal str As String)
        'Convert the string into numeric with the proper prepared imbedded strings and add a single line to the data

        'using a single variable a1_1 b1_1 a1_2 b1_2 a2_1 b2_1 a2_2 b2_2, the first dimension is constant with respect to
        'with the introduction of a second port. The Union of the two S parameter sets has ~ 4 times the data
        'but only the diagonal elements S11 and S22 are values continouous with the previous ordering. And f
        'only one new frequency is added in 4 lines. On average only 1/4'th of the original data is overlaped in one
        'dimension. 

        'A second dimension which give a new value of a single paramter would more distincly seperate the two S-parameter sets
        'but the dimension would not be continuous, but has stability and the real to complex expanision is constant if
        'a1_1 Real (2n-1) Imaginary (2n) a1_2 Real (2n-1) Imaginary (2n) a2_1 Real (2n-1) Imaginary (2n) a2_2 Real (2n-1) Imaginary (2n) 
        'is used as a basic pattern.
        'earlier I though names would be numbers and values would be the index but that made me realize that there is a trailing block with an
        'associated variable name so there can be no index dimension right after this one
        'Say there are more than 2 port for example 4 port then it s impossible to use a SNN scheme. The repetition of the data is not constant.
        'only for 2 ports and even the simplest 1x1 drive impedance and the 1'st port of a grid the structure does not hold.
        'In the past I had plenty of trouble explaining the concept but with out question it appears quite posible to do this in MDIF files

        IndexMatrixLines += 1
        str = HPList.PreparedEmbeddedStrings(str)
        ' The leading space keeps tokens from adjacent value lines apart.
        MatrixValueLine &= " " & str
        Dim ComplexAdded As Boolean = False 'has a string value been added to the row

        ' A row is parsed only after as many value lines have arrived as there were name
        ' lines. Until then the text just accumulates in MatrixValueLine. Both counters and
        ' the buffer are reset once the row is stored.
        If (IndexMatrixLines = NumberMatrixLines) Then 'Assignt the value array when the value string is ready
            Dim delimstr() As String = {" ", vbTab, "(", ")", """"}
            Dim valueparts() As String = MatrixValueLine.Split(delimstr, StringSplitOptions.RemoveEmptyEntries)
            Dim numvalues As Integer = valueparts.Length
            Dim ValuesR(numvalues - 1) As Double 'space for adding the next row worth of numeric values
            Dim ValuesS(numvalues - 1) As String 'space for adding the next row worth of text values

            For i As Integer = 0 To numvalues - 1
                ' Value position i is matched to MatrixTypesExtended(i), so a complex value
                ' must arrive as two tokens (real, then imaginary). A row with more tokens
                ' than extended columns runs past the end of the type array.
                Select Case MatrixTypesExtended(i).ToLower
                    ' Each type is accepted either by name or by its numeric code.
                    Case "0", "int", "integer"
                        ValuesR(i) = HPList.CalculateValueDouble(valueparts(i), MatrixNamesExtended(i), "int")
                    Case "1", "real"
                        ValuesR(i) = HPList.CalculateValueDouble(valueparts(i), MatrixNamesExtended(i), "real")
                    Case "2", "string"
                        ' This turns %20, %21 and %22 back into a space, "(" and ")", so the
                        ' embedded text keeps those characters.
                        ValuesS(i) = valueparts(i).Replace("%20", " ").Replace("%21", "(").Replace("%22", ")")
                        ' Despite its name, this flag marks that the row held a string value.
                        ComplexAdded = True
                    Case "3", "complex"
                        ValuesR(i) = HPList.CalculateValueDouble(valueparts(i), MatrixNamesExtended(i), "complex")
                    Case "4", "boolean"
                        ' Types coded 4 to 8 stop the whole read with an ArgumentException; no
                        ' partial row is stored.
                        Throw New System.ArgumentException("HPList:HPMatrix:StoreMatrixLines: Cannot handle boolean in an MDIF file yet.")
                    Case "5", "binary"
                        Throw New System.ArgumentException("HPList:HPMatrix:StoreMatrixLines: Cannot handle binary in an MDIF file yet.")
                    Case "6", "octal"
                        Throw New System.ArgumentException("HPList:HPMatrix:StoreMatrixLines: Cannot handle octal in an MDIF file yet.")
                    Case "7", "hexadecimal"
                        Throw New System.ArgumentException("HPList:HPMatrix:StoreMatrixLines: Cannot handle hexadecimal in an MDIF file yet.")
                    Case "8", "byte16"
                        Throw New System.ArgumentException("HPList:HPMatrix:StoreMatrixLines: Cannot handle byte16 in an MDIF file yet.")
                End Select
            Next

            'Simply add one more array element to the end of each to store
            If (IsNothing(MatrixRArray)) Then
                ReDim MatrixRArray(0)
            Else
                ' ReDim Preserve keeps the earlier rows and adds one empty slot at the end.
                ReDim Preserve MatrixRArray(MatrixRArray.Length) 'Just tack one more line on the end (one extra array to the array)
            End If
            MatrixRArray(MatrixRArray.Length - 1) = ValuesR
            ' A text row is stored only when the row held a string. So MatrixSArray can have
            ' fewer rows than MatrixRArray, and its row index need not match.
            If (ComplexAdded) Then
                If (IsNothing(MatrixSArray)) Then
                    ReDim MatrixSArray(0)
                Else
                    ReDim Preserve MatrixSArray(MatrixSArray.Length) 'Just tack one more line on the end
                End If
                MatrixSArray(MatrixSArray.Length - 1) = ValuesS
            End If
            IndexMatrixLines = 0
            MatrixValueLine = ""

        End If

    End Sub
    '**************************************************************************
    Public Function BlockName() As String
        'returns the HPList name, the Macro Matrix does not own a data name
        Return HPListName
    End Function
    '**************************************************************************

End Class
