' Stores a two-dimensional table of doubles behind 1-based accessors, together with a lowercase
' file-type tag, and uses the tag and the column count to read each row as one frequency point:
' column 1 is frequency and the later columns are real/imaginary pairs. Port and drive-state
' counts are derived on demand from the tag and the width, and many members check the port count
' before they slice a row into complex S-matrices or wave vectors. Files come in through Read and
' go out through Write or the definition writers. Resampling, switch-term correction, calibration
' and port operations rewrite the table in place, usually by building a scratch table and then
' calling Fill. Arithmetic operators and the block split/join helpers supply the per-frequency
' matrix algebra that calibration needs.
Imports System.IO


''' <summary>
''' Value type: assigning or passing a RealMatrix copies the Rarray reference, not the numbers, so
''' two copies share one array until one of them is re-dimensioned. Clone is the way to get
''' independent storage.
''' </summary>
<Serializable()> Public Structure RealMatrix
    Implements ICloneable
    ' Arrays overcome the limitations of structures and variables
    ' In this structure we do not want the array to have a lower bound not equal to zero.
    ' That is, Dim A (1 To 2, 1 to 2) As Double is not allowed.
    Public Rarray(,) As Double
    ''' <summary>
    ''' Lowercase type tag such as ".s2p" or ".w2p". NPorts, NDrive, Write and the calibration
    ''' methods branch on it, so the same columns are read differently under a different tag.
    ''' </summary>
    Private myDataType As String

    ''' <summary>
    ''' NCols defaults to 1 for column vectors. The tag is only lowercased here, whereas the
    ''' DataType setter also strips "_binary", so a tag set through this constructor can still carry
    ''' that suffix.
    ''' </summary>
    Public Sub New(ByVal NRows As Integer, Optional ByVal NCols As Integer = 1, Optional ByVal DataType As String = "")
        ReDim Rarray(NRows - 1, NCols - 1)
        myDataType = DataType.ToLower
    End Sub

    Public Property DataType() As String
        Get
            Return myDataType
        End Get
        Set(value As String)
            ' Example: ".S2P_binary" becomes ".s2p", so binary and text files of one kind get the
            ' same tag and share the port logic.
            myDataType = value.ToLower.Replace("_binary", "")
        End Set
    End Property

    ''' <summary>
    ''' Replaces the array with a new zero-filled one of the given size, so existing values are not
    ''' kept. Unlike the constructor, it throws for sizes below 1.
    ''' </summary>
    Public Sub ReDimension(ByVal NRows As Integer, Optional ByVal NCols As Integer = 1)
        If NRows < 1 Or NCols < 1 Then
            Throw New System.ApplicationException("Invalid dimension for a complex matrix.")
        Else
            ReDim Rarray(NRows - 1, NCols - 1)
        End If
    End Sub

    ''' <summary>
    ''' Sets every element of an inclusive 1-based rectangle to R. A maximum of -1 (the default)
    ''' stands for the last row or column.
    ''' </summary>
    Public Sub Fill(ByVal R As Double, Optional ByVal NRowMin As Integer = 1, Optional ByVal NRowMax As Integer = -1, Optional ByVal NColMin As Integer = 1, Optional ByVal NColMax As Integer = -1)
        Dim NRowMaxInt As Integer = NRowMax
        Dim NColMaxInt As Integer = NColMax
        If NRowMin < 1 Or NColMin < 1 Then
            Throw New System.ApplicationException("Cannot access rows or cols < 1.")
        ElseIf NRowMin > Rarray.GetLength(0) Or NColMin > Rarray.GetLength(1) Then
            Throw New System.ApplicationException("Minimum dimension specified larger than array dimension.")
        ElseIf NRowMaxInt > Rarray.GetLength(0) Or NColMaxInt > Rarray.GetLength(1) Then
            Throw New System.ApplicationException("Maximum dimension specified larger than array dimension.")
        Else
            ' A negative column maximum is resolved only inside this branch, that is, when the row
            ' maximum is negative as well. With an explicit row maximum and the default column
            ' maximum, NColMaxInt stays -1 and the check below throws, so callers who fill a row
            ' range give both maxima.
            If NRowMaxInt < 0 Then
                NRowMaxInt = Rarray.GetLength(0)
                If NColMaxInt < 0 Then
                    NColMaxInt = Rarray.GetLength(1)
                End If
            End If
            If NRowMaxInt < NRowMin Or NColMaxInt < NColMin Then
                Throw New System.ApplicationException("Maximum dimension specified less than maximum dimension specified.")
            Else
                ' Example: on a 3x4 matrix, Fill(7, 2) leaves row 1 untouched and sets rows 2 and
                ' 3 across all four columns.
                For j = NRowMin To NRowMaxInt
                    For k = NColMin To NColMaxInt
                        Rarray(j - 1, k - 1) = R
                    Next k
                Next j
            End If
        End If
    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' Copying Me copies the tag and the array reference. Cloning Rarray then gives the copy
        ' its own numbers, so later writes to either matrix do not show in the other.
        Dim Retur As RealMatrix = Me
        If Rarray IsNot Nothing Then Retur.Rarray = CType(Rarray.Clone, Double(,))
        Return Retur
    End Function

    ''' <summary>
    ''' Makes this matrix an element-by-element copy of C, tag included. C arrives as a value copy,
    ''' so copying from an alias of this matrix still works: ReDim gives Me a new array while
    ''' C.Rarray keeps pointing at the old one. Array.Copy walks both same-shaped arrays in
    ''' row-major order, so C.NRows * C.NCols covers every element.
    ''' </summary>
    Public Sub Fill(ByVal C As RealMatrix)
        ReDim Rarray(C.NRows - 1, C.NCols - 1)
        myDataType = C.DataType
        Array.Copy(C.Rarray, Rarray, C.NRows * C.NCols)
    End Sub

    ''' <summary>
    ''' Sets the diagonal elements IndexMin..IndexMax to R. The default maximum is the shorter side,
    ''' for example 2 on a 2x5 matrix.
    ''' </summary>
    Public Sub FillDiagonal(ByVal R As Double, Optional ByVal IndexMin As Integer = 1, Optional ByVal IndexMax As Integer = -1)
        Dim IndexMaxInt As Integer = IndexMax
        If IndexMin < 1 Then
            Throw New System.ApplicationException("Cannot access rows or cols < 1.")
        ElseIf IndexMin > Rarray.GetLength(0) Or IndexMin > Rarray.GetLength(1) Then
            Throw New System.ApplicationException("Minimum dimension specified larger than array dimension.")
        ElseIf IndexMaxInt > Rarray.GetLength(0) Or IndexMaxInt > Rarray.GetLength(1) Then
            Throw New System.ApplicationException("Maximum dimension specified larger than array dimension.")
        Else
            If IndexMaxInt < 0 Then
                IndexMaxInt = Rarray.GetLength(0)
            End If
            ' Clamps the maximum for tall matrices: on a 5x3 matrix the default first becomes 5
            ' and then 3.
            If IndexMaxInt > Rarray.GetLength(1) Then
                IndexMaxInt = Rarray.GetLength(1)
            End If
            If IndexMaxInt < IndexMin Then
                Throw New System.ApplicationException("Minimum dimension specified larger than maximum dimension specified.")
            Else
                For j = IndexMin To IndexMaxInt
                    Rarray(j - 1, j - 1) = R
                Next j
            End If
        End If
    End Sub

    ''' <summary>
    ''' Default property, so M(j, k) reads or writes one bounds-checked 1-based element. col
    ''' defaults to 1, so a column vector can be indexed as M(j).
    ''' </summary>
    Default Public Property Element(ByVal row As Integer, Optional ByVal col As Integer = 1) As Double
        Get
            If row < 1 Or row > Rarray.GetLength(0) Then
                Throw New System.ApplicationException("Row is out of bounds in get element.")
            ElseIf col < 1 Or col > Rarray.GetLength(1) Then
                Throw New System.ApplicationException("Column is out of bounds in get element.")
            Else
                Return Rarray(row - 1, col - 1)
            End If
        End Get
        Set(ByVal value As Double)
            If row < 1 Or row > Rarray.GetLength(0) Then
                Throw New System.ApplicationException("Row is out of bounds in set element.")
            ElseIf col < 1 Or col > Rarray.GetLength(1) Then
                Throw New System.ApplicationException("Column is out of bounds in set element.")
            Else
                Rarray(row - 1, col - 1) = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns element (1, 2), the first value after the frequency column in the first row. The
    ''' array needs at least one row and two columns.
    ''' </summary>
    Public Function MechanismValue(Optional ByVal MechanismList1 As MechanismList = Nothing) As Double
        If Rarray.GetLength(0) < 1 Then
            Throw New System.ApplicationException("RealMatrix: Row is out of bounds in get MechanismValue.")
        ElseIf Rarray.GetLength(1) < 2 Then
            Throw New System.ApplicationException("RealMatrix: Column is out of bounds in get MechanismValue.")
        Else
            Return Rarray(0, 1)
        End If
    End Function

    ''' <summary>
    ''' Reads or writes one whole column as an NRows x 1 matrix. The setter copies column 1 of value
    ''' row by row, so value needs at least NRows rows; any extra rows are ignored.
    ''' </summary>
    Public Property Vector(ByVal col As Integer) As RealMatrix
        Get
            If col < 1 Or col > Rarray.GetLength(1) Then
                Throw New System.ApplicationException("Error in number of columns in call to ColumnVector.")
            Else
                Dim Retur As New RealMatrix(Rarray.GetLength(0), 1)
                For j = 1 To Rarray.GetLength(0)
                    Retur(j, 1) = Rarray(j - 1, col - 1)
                Next
                Return Retur
            End If
        End Get
        Set(ByVal value As RealMatrix)
            If col < 1 Or col > Rarray.GetLength(1) Then
                Throw New System.ApplicationException("Error in number of columns in call to ColumnVector.")
            Else
                For j = 1 To Rarray.GetLength(0)
                    Rarray(j - 1, col - 1) = value(j, 1)
                Next
            End If
        End Set
    End Property

    ''' <summary>
    ''' Treats columns col and col + 1 as the real and imaginary parts of one complex column, which
    ''' is why col can go no higher than NCols - 1. For example, col 2 of a 2-port table yields S11.
    ''' </summary>
    Public Property ComplexVector(ByVal col As Integer) As ComplexMatrix
        Get
            If col < 1 Or col > (Rarray.GetLength(1) - 1) Then
                Throw New System.ApplicationException("Error in number of columns in call to ColumnVector.")
            Else
                Dim Retur As New ComplexMatrix(Rarray.GetLength(0), 1)
                Dim ImaginaryJ As New Complex(0.0#, 1.0#)
                For j = 1 To Rarray.GetLength(0)
                    Retur(j, 1) = Rarray(j - 1, col - 1) + ImaginaryJ * Rarray(j - 1, col)
                Next
                Return Retur
            End If
        End Get
        Set(ByVal value As ComplexMatrix)
            If col < 1 Or col > (Rarray.GetLength(1) - 1) Then
                Throw New System.ApplicationException("Error in number of columns in call to ColumnVector.")
            Else
                For j = 1 To Rarray.GetLength(0)
                    Rarray(j - 1, col - 1) = value.Re(j, 1)
                    Rarray(j - 1, col) = value.Im(j, 1)
                Next
            End If
        End Set
    End Property

    Public ReadOnly Property NRows() As Integer
        Get
            Return Rarray.GetLength(0)
        End Get
    End Property

    Public ReadOnly Property NCols() As Integer
        Get
            Return Rarray.GetLength(1)
        End Get
    End Property

    ''' <summary>
    ''' Port count implied by the tag and the width together. A result of 0 means the two disagree
    ''' or the tag names no port-based type, and callers treat 0 as "not S or wave data".
    ''' </summary>
    Public ReadOnly Property NPorts() As Integer
        Get
            Return NumberOfPorts(NCols)
        End Get
    End Property

    ''' <summary>
    ''' Number of drive states in a wave table, where each drive state takes 4 columns per port (two
    ''' complex waves per port). Example: tag ".w2p" with 17 columns gives 2 ports and (17 - 1) / 8
    ''' = 2 drive states; with 15 columns the port count is 0 and so is the result.
    ''' </summary>
    Public ReadOnly Property NDrive() As Integer
        Get
            Dim NDriveInt As Integer = 0
            If (myDataType.Length >= 3) AndAlso (Left(myDataType, 2) = ".w") AndAlso (Right(myDataType, 1) = "p") AndAlso IsNumeric(Mid(myDataType, 3, myDataType.Length - 3)) Then
                Dim NPort = NumberOfPorts(NCols)
                If NPort > 0 Then
                    ' The division is done in Double and rounded when it is stored into an
                    ' Integer, so the equality test below is what rejects widths that are not
                    ' exact multiples.
                    NDriveInt = (NCols - 1) / (4 * NPort)
                End If
                If NCols <> 1 + 4 * NPort * NDriveInt Then
                    NDriveInt = 0
                End If
            End If
            Return NDriveInt
        End Get
    End Property

    ''' <summary>
    ''' Derives a port count from this instance's tag and the width passed in. CascadeSParameters
    ''' therefore judges another matrix's width against this matrix's tag.
    ''' </summary>
    Private Function NumberOfPorts(ByVal NCols As Integer) As Integer
        Dim PortsInt As Integer = 0
        If myDataType.Length >= 4 Then
            If (Left(myDataType, 2) = ".s") And (Right(myDataType, 1) = "p") And IsNumeric(Mid(myDataType, 3, myDataType.Length - 3)) Then
                ' Finds the smallest n with 2n^2 + 1 >= NCols, because an n-port S table has one
                ' frequency column plus n^2 complex entries. Example: 33 columns gives n = 4 (2*16
                ' + 1 = 33); 20 columns also stops at n = 4, but 33 differs from 20, so the result
                ' is 0.
                While (2 * PortsInt * PortsInt + 1 < NCols)
                    PortsInt = PortsInt + 1
                End While
                If (2 * PortsInt * PortsInt + 1 <> NCols) Then
                    PortsInt = 0
                End If
                ' The count must also equal the digits in the tag, so ".s4p" with 9 columns gives
                ' 0, not 2.
                If (PortsInt <> Val(Mid(myDataType, 3, myDataType.Length - 3))) Then
                    PortsInt = 0
                End If
            ElseIf (myDataType.ToLower = ".nrm" Or myDataType.ToLower = ".switch" Or myDataType.ToLower = ".raw" Or myDataType.ToLower = ".txt") Then
                PortsInt = 2
                If NCols <> 9 Then
                    PortsInt = 0
                End If
            ElseIf (Left(myDataType, 2) = ".w") And (Right(myDataType, 1) = "p") And IsNumeric(Mid(myDataType, 3, myDataType.Length - 3)) Then
                ' For wave data the port count comes from the tag and is only checked against the
                ' width: NCols must be 1 + 4 * ports * drives for a whole number of drives.
                PortsInt = (Val(Mid(myDataType, 3, myDataType.Length - 3)))
                Dim NDriveInt As Integer = (NCols - 1) / (4 * PortsInt)
                If NCols <> 1 + 4 * PortsInt * NDriveInt Then
                    PortsInt = 0
                End If
            End If
        End If
        Return PortsInt
    End Function

    ''' <summary>
    ''' Gets or sets the complex n x n S-matrix stored in one row. A 2-port keeps its pairs in
    ''' column order S11, S21, S12, S22 (columns 2-9); other port counts keep them in row order S11,
    ''' S12, ..., S1n, S21, and so on. Example for a 3-port: S23 has position (2-1)*3 + (3-1) = 5,
    ''' so its real part is at 1-based column 2 + 2*5 = 12 and its imaginary part at 13.
    ''' </summary>
    Public Property SMatrix(ByVal row As Integer) As ComplexMatrix
        Get
            If row < 1 Or row > Rarray.GetLength(0) Then
                Throw New System.ApplicationException("Error in number of columns in call to SMatrix.")
            Else
                If NPorts = 0 Then
                    Throw New System.ApplicationException("Number of columns in matrix (" & Rarray.GetLength(1).ToString & ") not equal to 2n+1, as needed to extract nxn S-matrix")
                ElseIf NPorts = 2 Then
                    Dim Retur As New ComplexMatrix(2, 2)
                    Retur.Re(1, 1) = Rarray(row - 1, 1)
                    Retur.Im(1, 1) = Rarray(row - 1, 2)
                    Retur.Re(2, 1) = Rarray(row - 1, 3)
                    Retur.Im(2, 1) = Rarray(row - 1, 4)
                    Retur.Re(1, 2) = Rarray(row - 1, 5)
                    Retur.Im(1, 2) = Rarray(row - 1, 6)
                    Retur.Re(2, 2) = Rarray(row - 1, 7)
                    Retur.Im(2, 2) = Rarray(row - 1, 8)
                    Return Retur
                Else
                    Dim Retur As New ComplexMatrix(NPorts, NPorts)
                    ' k is the zero-based column of the next real part and advances by 2 per
                    ' element, so it covers zero-based columns 1 to 2n^2.
                    Dim k As Integer = 1
                    For j = 1 To NPorts
                        For i = 1 To NPorts
                            Retur.Re(j, i) = Rarray(row - 1, k)
                            Retur.Im(j, i) = Rarray(row - 1, k + 1)
                            k = k + 2
                        Next
                    Next
                    Return Retur
                End If
            End If
        End Get
        Set(ByVal value As ComplexMatrix)
            ' The setter checks the width against the size of value rather than against NPorts. It
            ' therefore also writes into a table whose tag gives no port count, as long as the
            ' table has 2n^2 + 1 columns.
            If value.NRows <> value.NCols Then
                Throw New System.ApplicationException("Error in size of SMatrix (must be nxn).")
            ElseIf row < 1 Or row > NRows Then
                Throw New System.ApplicationException("Error in number of columns in call to SMatrix.")
            ElseIf Rarray.GetLength(1) <> 2 * value.NRows * value.NRows + 1 Then
                Throw New System.ApplicationException("Number of columns in real matrix not equal to 2*n*n+1")
            Else
                ' Must mirror the getter's layouts: column order for n = 2 and row order
                ' otherwise. In the loop below, the variable named col is the matrix row index.
                Select Case value.NRows
                    Case 1
                        Rarray(row - 1, 1) = value.Re(1, 1)
                        Rarray(row - 1, 2) = value.Im(1, 1)
                    Case 2
                        Rarray(row - 1, 1) = value.Re(1, 1)
                        Rarray(row - 1, 2) = value.Im(1, 1)
                        Rarray(row - 1, 3) = value.Re(2, 1)
                        Rarray(row - 1, 4) = value.Im(2, 1)
                        Rarray(row - 1, 5) = value.Re(1, 2)
                        Rarray(row - 1, 6) = value.Im(1, 2)
                        Rarray(row - 1, 7) = value.Re(2, 2)
                        Rarray(row - 1, 8) = value.Im(2, 2)
                    Case Else
                        Dim k As Integer = 1
                        For col = 1 To value.NRows
                            For r As Integer = 1 To value.NRows
                                Rarray(row - 1, k) = value.Re(col, r)
                                Rarray(row - 1, k + 1) = value.Im(col, r)
                                k = k + 2
                            Next
                        Next
                End Select
            End If
        End Set
    End Property



    ''' <summary>
    ''' Cascades this 2-port with InputSParams one frequency at a time and returns a new .s2p table
    ''' on InputSParams' frequencies. Both port counts come from this matrix's tag, and only 2-port
    ''' with 2-port is accepted.
    ''' </summary>
    Public Function CascadeSParameters(ByVal InputSParams As RealMatrix) As RealMatrix
        Dim NPortsInt2 As Integer = NumberOfPorts(InputSParams.NCols)
        If NPorts = 0 Or NPortsInt2 = 0 Then
            Throw New System.ApplicationException("Wrong number of columns in RealMatrix.CascadeSParameters")
        Else
            Dim DummySParams As New RealMatrix(InputSParams.NRows, InputSParams.NCols)
            DummySParams.Vector(1) = InputSParams.Vector(1)
            If NPorts = 2 And NPortsInt2 = 2 Then
                InterpolationFrequencyList(0) = InputSParams.Vector(1)
                DummySParams.DataType = ".s2p"
                ' NRows now equals InputSParams.NRows because of the resampling above.
                For I = 1 To NRows
                    DummySParams.SMatrix(I) = CascadeSParams(SMatrix(I), InputSParams.SMatrix(I))
                Next
                Return DummySParams
            Else
                Throw New System.ApplicationException("Wrong matrix types in RealMatrix.CascadeSParameters")
            End If
        End If
    End Function

    ''' <summary>
    ''' Write-only: assigning a frequency column resamples every other column onto it and replaces
    ''' the table. Selector 3 leaves the table untouched, and selector 2 picks magnitude/phase
    ''' interpolation for any odd width. Selector 1 picks it only for the listed S, wave and 2-port
    ''' tags. Other selectors, and the waveform-style tags in every case, interpolate column by
    ''' column with Linterp.
    ''' </summary>
    Public WriteOnly Property InterpolationFrequencyList(Optional ByVal MagPhaseInterpolationSelectedIndex As Integer = 0) As RealMatrix
        Set(ByVal value As RealMatrix)
            If Not (MagPhaseInterpolationSelectedIndex = 3) Then
                ' Skips the work when the new column has the same length and the same values as
                ' the current frequency column. A difference in length alone forces resampling.
                Dim DifferentVector As Boolean = True
                If value.NRows = NRows Then
                    DifferentVector = False
                    For item = 1 To value.NRows
                        If value.Element(item) <> Rarray(item - 1, 0) Then
                            DifferentVector = True
                        End If
                    Next
                End If
                If DifferentVector Then
                    ' The result has value's row count and this matrix's width and tag, and column
                    ' 1 becomes the new frequencies.
                    Dim Retur As New RealMatrix(value.NRows, NCols, DataType)
                    Retur.Vector(1) = value.Vector(1)
                    ' Example: 9 columns gives NSParam 4 and 9 = 2*4 + 1, so the pairwise path is
                    ' possible. 10 columns gives 4.5, which CInt rounds to 4, and 9 differs from
                    ' 10, so the columns do not split into Re/Im pairs and that path is ruled out.
                    Dim NSParam = CInt((NCols - 1) / 2)
                    Dim SimpleInterpolation = False
                    If NCols = 2 * NSParam + 1 And NSParam > 0 Then
                        If (DataType.ToLower = ".raw") And (MagPhaseInterpolationSelectedIndex = 1) Then
                            SimpleInterpolation = True
                        End If
                        If (DataType.ToLower = ".switch") And (MagPhaseInterpolationSelectedIndex = 1) Then
                            SimpleInterpolation = True
                        ElseIf (DataType.ToLower = ".nrm") And (MagPhaseInterpolationSelectedIndex = 1) Then
                            SimpleInterpolation = True
                        ElseIf (DataType.ToLower = (".s" & NPorts.ToString & "p")) And (MagPhaseInterpolationSelectedIndex = 1) Then
                            SimpleInterpolation = True
                        ElseIf (DataType.ToLower = (".w" & NPorts.ToString & "p")) And (MagPhaseInterpolationSelectedIndex = 1) Then
                            SimpleInterpolation = True
                        End If
                        If MagPhaseInterpolationSelectedIndex = 2 Then
                            SimpleInterpolation = True
                        End If
                    End If
                    If DataType.ToLower = ".waveform" Then
                        SimpleInterpolation = False
                    ElseIf DataType.ToLower = ".variables" Then
                        SimpleInterpolation = False
                    ElseIf DataType.ToLower = ".power" Then
                        SimpleInterpolation = False
                    ElseIf DataType.ToLower = ".voltage" Then
                        SimpleInterpolation = False
                    ElseIf DataType.ToLower = ".current" Then
                        SimpleInterpolation = False
                    End If
                    If SimpleInterpolation Then
                        ' Pointer is the 1-based old row at the left end of the bracketing
                        ' interval and only moves forward. Both the old and the new frequency
                        ' columns therefore need to be ascending for each point to find its
                        ' interval. The old table needs at least two rows, since row Pointer + 1
                        ' is always read.
                        Dim Pointer = 1
                        For j = 1 To value.NRows
                            ' Incremements the pointer.
                            While (value.Element(j) > Element(Pointer + 1, 1)) And (Pointer < NRows - 1)
                                Pointer = Pointer + 1
                            End While
                            ' An exact hit on either end of the interval copies that old row
                            ' unchanged and avoids the division below.
                            If value.Element(j) = Element(Pointer + 1, 1) Then
                                For item = 2 To NCols
                                    Retur.Element(j, item) = Element(Pointer + 1, item)
                                Next
                            ElseIf value.Element(j) = Element(Pointer, 1) Then
                                For item = 2 To NCols
                                    Retur.Element(j, item) = Element(Pointer, item)
                                Next
                            Else
                                ' Each Re/Im pair is interpolated as one complex value. Its
                                ' magnitude is interpolated linearly, and its phase is the phase
                                ' of Z1 plus a fraction of the argument of Z2/Z1, so the phase
                                ' step is taken directly between the two values. Example: Z1 = 1
                                ' at frequency 1, Z2 = i at frequency 2, target 1.5: the magnitude
                                ' is 1 and the phase is 0 + 0.5 * 90 = 45 degrees, giving about
                                ' 0.707 + 0.707i, where plain Re/Im interpolation would give 0.5 +
                                ' 0.5i.
                                For item = 2 To NCols - 1 Step 2
                                    Dim Z1 As New Complex(Element(Pointer, item), Element(Pointer, item + 1))
                                    Dim Z2 As New Complex(Element(Pointer + 1, item), Element(Pointer + 1, item + 1))
                                    Dim a1 As Double = Abs(Z1)
                                    Dim a2 As Double = Abs(Z2)
                                    Dim astar As Double = a1 + (value.Element(j) - Element(Pointer, 1)) * (a2 - a1) / (Element(Pointer + 1, 1) - Element(Pointer, 1))
                                    Dim Phase2 As Double = 0.0#
                                    Dim Phasestar As Double = 0.0#
                                    ' A zero magnitude has no defined phase, so such a pair falls
                                    ' back to separate linear interpolation of its real and
                                    ' imaginary parts.
                                    If (Abs(Z1) > 0.0#) And (Abs(Z2) > 0.0#) Then
                                        Phase2 = Arg(Z2 / Z1)
                                        Phasestar = Arg(Z1) + (value.Element(j) - Element(Pointer, 1)) * Phase2 / (Element(Pointer + 1, 1) - Element(Pointer, 1))
                                        Dim ZStar As New Complex(0.0#, 0.0#)
                                        ZStar = astar * toComplex(Math.Cos(Phasestar), Math.Sin(Phasestar))
                                        Retur.Element(j, item) = ZStar.Re
                                        Retur.Element(j, item + 1) = ZStar.Im
                                    Else
                                        Retur.Element(j, item) = Element(Pointer, item) + (value.Element(j) - Element(Pointer, 1)) * (Element(Pointer + 1, item) - Element(Pointer, item)) / (Element(Pointer + 1, 1) - Element(Pointer, 1))
                                        Retur.Element(j, item + 1) = Element(Pointer, item + 1) + (value.Element(j) - Element(Pointer, 1)) * (Element(Pointer + 1, item + 1) - Element(Pointer, item + 1)) / (Element(Pointer + 1, 1) - Element(Pointer, 1))
                                    End If
                                Next
                            End If
                        Next
                    Else
                        ' Column-by-column path: each column from 2 on is passed to Linterp
                        ' together with the new and the old frequency columns.
                        For col = 2 To NCols
                            Retur.Vector(col) = modComplexFunctions.Linterp(value.Vector(1), Vector(col), Vector(1), False)
                        Next
                    End If
                    ' Redimensions the result rarray if this is not the first point read.
                    ReDimension(Retur.NRows, Retur.NCols)
                    ' Fill copies Retur's values and its tag, which was taken from this matrix, so
                    ' the type is kept while the row count changes to that of value.
                    Fill(Retur)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Writes a starting pattern into the existing rows without clearing other columns. For a
    ''' 1-port it sets Re(S11) = 0, and for a 2-port Re(S21) = Re(S12) = 1. For a 4-port in row
    ''' order it sets Re(S13), Re(S24), Re(S31) and Re(S42) to 1 (columns 6, 16, 18 and 28). Other
    ''' port counts throw.
    ''' </summary>
    Public Sub InitializeAsSParams()
        If NPorts = 0 Then
            Throw New System.ApplicationException("Wrong number of columns in RealMatrix.InitializeAsSParams")
        Else
            For index = 1 To NRows
                If NPorts = 1 Then
                    Element(index, 2) = 0.0#
                ElseIf NPorts = 2 Then
                    Element(index, 4) = 1.0#
                    Element(index, 6) = 1.0#
                ElseIf NPorts = 4 Then
                    Element(index, 6) = 1.0#
                    Element(index, 16) = 1.0#
                    Element(index, 18) = 1.0#
                    Element(index, 28) = 1.0#
                Else
                    Throw New System.ApplicationException("Have not yet decided how to initialize these scattering parameters in RealMatrix.InitializeAsSParams")
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Builds a 33-column 4-port table from this 2-port's S11, written Γ. With ρ = sqrt(1 - Γ^2) at
    ''' each frequency, and in the row order that SMatrix uses beyond two ports, the columns set
    ''' below hold S11 = S22 = Γ, S13 = S31 = S24 = S42 = ρ and S33 = S44 = -Γ. All other entries
    ''' stay 0.
    ''' </summary>
    Public Sub SaveWinCalDefinition(ByVal FileName As String)
        If NPorts <> 2 Then
            Throw New System.ApplicationException("Only 2-ports supported in RealMatrix.SaveWinCalDefinition")
        Else
            Dim Retur As New RealMatrix(NRows, 33)
            Dim GammaMatchA As New RealMatrix(NRows, 2)
            Dim i As Complex
            Dim j As Complex
            Dim RootOneMinusIGammaMatchAISquared As New RealMatrix(NRows, 2)
            GammaMatchA.Vector(1) = Vector(2)
            GammaMatchA.Vector(2) = Vector(3)

            For index = 1 To NRows
                ' i and j are complex scratch values here, not loop indices: i is Γ at this
                ' frequency and j ends up as sqrt(1 - Γ^2).
                i = New Complex(GammaMatchA(index, 1), GammaMatchA(index, 2))
                j = New Complex(1.0#, 0.0#)
                j = modComplexFunctions.Sqrt(j - i * i)
                RootOneMinusIGammaMatchAISquared(index, 1) = j.Re
                RootOneMinusIGammaMatchAISquared(index, 2) = j.Im
            Next

            Retur.Vector(1) = Vector(1)
            Retur.Vector(2) = GammaMatchA.Vector(1)
            Retur.Vector(3) = GammaMatchA.Vector(2)

            Retur.Vector(6) = RootOneMinusIGammaMatchAISquared.Vector(1)
            Retur.Vector(7) = RootOneMinusIGammaMatchAISquared.Vector(2)

            Retur.Vector(12) = GammaMatchA.Vector(1)
            Retur.Vector(13) = GammaMatchA.Vector(2)
            Retur.Vector(16) = RootOneMinusIGammaMatchAISquared.Vector(1)
            Retur.Vector(17) = RootOneMinusIGammaMatchAISquared.Vector(2)
            Retur.Vector(18) = RootOneMinusIGammaMatchAISquared.Vector(1)
            Retur.Vector(19) = RootOneMinusIGammaMatchAISquared.Vector(2)
            Retur.Vector(22) = -GammaMatchA.Vector(1)
            Retur.Vector(23) = -GammaMatchA.Vector(2)

            Retur.Vector(28) = RootOneMinusIGammaMatchAISquared.Vector(1)
            Retur.Vector(29) = RootOneMinusIGammaMatchAISquared.Vector(2)
            Retur.Vector(32) = -GammaMatchA.Vector(1)
            Retur.Vector(33) = -GammaMatchA.Vector(2)
            ' Written as a 4-port with a fixed option line: GHz, S-parameters in real/imaginary
            ' form, 50-ohm reference.
            modComplexFunctions.Write4Port(Retur, FileName, New String() {"# GHz S RI R 50"})
        End If
    End Sub

    Public Sub SaveRSDefinition(ByVal FileName As String)
        If NPorts <> 2 Then
            Throw New System.ApplicationException("Only 2-ports supported in RealMatrix.SaveRSDefinition")
        Else
            ' Keeps only the frequency and S11 columns of this 2-port, written with the same
            ' option line.
            Dim Retur As New RealMatrix(NRows, 3)
            Retur.Vector(1) = Vector(1)
            Retur.Vector(2) = Vector(2)
            Retur.Vector(3) = Vector(3)
            modComplexFunctions.Write(Retur, FileName, New String() {"# GHz S RI R 50"})
        End If
    End Sub

    Public Sub SavePNADefinition(ByVal FileName As String)
        If NPorts <> 2 Then
            Throw New System.ApplicationException("Only 2-ports supported in RealMatrix.SavePNADefinition")
        Else
            ' Writes the header lines for the definition file.
            Dim writer As New StreamWriter(FileName)
            writer.WriteLine("CITIFILE A.01.01")
            writer.WriteLine("COMMENT Cal Std DATA-BASED Model Data File")
            writer.WriteLine("COMMENT Definition file generated for file")
            writer.WriteLine("COMMENT " & FileName)
            writer.WriteLine("")
            writer.WriteLine("Name DATA")
            writer.WriteLine("COMMENT This section describes the s parameter data and weighting")
            writer.WriteLine("COMMENT factor for the calibration standard")
            writer.WriteLine("COMMENT COVERAGEFACTOR is used to scale the weighting factor")
            writer.WriteLine("COMMENT S[i,j] is sij for the standard. Supported formats: RI")
            writer.WriteLine("COMMENT U[i,j] is the weighting factor for sij.")
            writer.WriteLine("COMMENT Supported U[i,j] formats: RI, MAG")
            writer.WriteLine("COMMENT note number of points XXX is MAG XXX below")
            ' The point count written here must match the number of lines in each block that
            ' follows, and all of those blocks loop over NRows.
            writer.WriteLine("VAR Freq MAG " & NRows.ToString)
            writer.WriteLine("DATA S[1,1] RI")
            writer.WriteLine("DATA U[1,1] MAG")
            writer.WriteLine("VAR_LIST_BEGIN")
            For j = 1 To NRows
                writer.WriteLine((Me.Element(j, 1) * 1.0E+09).ToString)
            Next
            writer.WriteLine("VAR_LIST_END")
            writer.WriteLine("BEGIN")
            For item = 1 To NRows
                writer.WriteLine(Me.Element(item, 2).ToString("F8") & "," & Me.Element(item, 3).ToString("F8"))
            Next
            writer.WriteLine("END")
            writer.WriteLine("BEGIN")
            For item = 1 To NRows
                writer.WriteLine("0.015")
            Next
            writer.WriteLine("END")
            writer.Close()
            writer.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Loads a table from FileName, replacing the current contents and setting the tag. Extensions
    ''' containing "_binary" are read directly; all others go through the text readers in
    ''' modComplexFunctions into a scratch matrix, which is then copied in.
    ''' </summary>
    Public Sub Read(ByVal FileName As String, Optional ByVal DataType As String = Nothing)
        ' This throws an exception if the file cFileName (file to be opened) does not exist.
        If Not My.Computer.FileSystem.FileExists(FileName) Then
            Throw New System.ApplicationException("File " & FileName & " did not exist and could not be read.")
            ' This code checks to see if the file is busy and throws an exception if it is.
        ElseIf modComplexFunctions.FileIsBusy(FileName) Then
            Throw New System.ApplicationException("File " & FileName & " was busy and could not be freed.")
        Else
            Dim Extension As String = IO.Path.GetExtension(FileName).ToLower
            Dim NColsInt As Integer = -1
            Dim InsertDrive As Boolean = False
            Dim NPortsInt As Integer = 0
            ' Port-type detection uses the extension without "_binary", so ".s4p_binary" is
            ' examined as ".s4p".
            Dim RealDataType As String = Extension.Replace("_binary", "")

            If RealDataType.Length >= 4 Then
                ' Checks to see if the datatype is a number of ports.
                If (Left(RealDataType, 2) = ".s") And (Right(RealDataType, 1) = "p") And IsNumeric(Mid(RealDataType, 3, RealDataType.Length - 3)) Then
                    NPortsInt = (Val(Mid(RealDataType, 3, RealDataType.Length - 3)))
                    ' InsertDrive marks S-parameter files; those with more than 2 ports are read
                    ' by ReadNPort below.
                    InsertDrive = True
                End If
                ' Checks to see if the Datatype is a Wave data type.
                If (Left(RealDataType, 2) = ".w") And (Right(RealDataType, 1) = "p") And IsNumeric(Mid(RealDataType, 3, RealDataType.Length - 3)) Then
                    NPortsInt = (Val(Mid(RealDataType, 3, RealDataType.Length - 3)))
                End If
            End If
            ' The binary branch is chosen when "_binary" appears anywhere in the extension.
            If InStr(Extension, "_binary") > 0 Then
                Dim Reader As BinaryReader
                ' Size and header errors, and a missing or denied file, are rethrown at once. Any other
                ' exception, such as a sharing violation, waits 100 ms and retries the whole read, with
                ' no limit on retries.
                While (True)
                    Try
                        ' Binary layout: two Int32 values (rows, then columns) followed by rows x
                        ' columns doubles in row order, 8 bytes each. A complete file therefore
                        ' has at least 8 + 8 * rows * cols bytes.
                        Dim FileS As New FileStream(FileName, FileMode.Open, FileAccess.Read)
                        Reader = New BinaryReader(FileS)
                        If FileS.Length < 8 Then
                            Reader.Close()
                            Throw New System.ApplicationException("File " & FileName & " is too short to hold a matrix header.")
                        End If
                        Dim NRows As Integer = Reader.ReadInt32
                        Dim NCols As Integer = Reader.ReadInt32
                        ' The product is formed in Long, so a large header does not wrap around
                        ' Integer before the comparison. Example: 10 rows x 3 columns needs 30
                        ' doubles, but a 200-byte file has room for (200 - 8) \ 8 = 24, so it is
                        ' rejected.
                        If NRows < 1 OrElse NCols < 1 OrElse CLng(NRows) * CLng(NCols) > (FileS.Length - 8) \ 8 Then
                            Reader.Close()
                            Throw New System.ApplicationException("File " & FileName & " has matrix dimensions that do not match its size.")
                        End If
                        ReDim Rarray(NRows - 1, NCols - 1)
                        ' Waveform-style binary files with 2 columns get a third, zero-filled
                        ' column, the same shape the text path produces. Write drops it again by
                        ' writing only the first two columns.
                        If ((InStr(Extension, ".waveform") + InStr(Extension, ".power") + InStr(Extension, ".voltage") + InStr(Extension, ".current") + InStr(Extension, ".variables")) > 0) And (NCols = 2) Then
                            ReDim Rarray(NRows - 1, NCols)
                        End If
                        For I As Integer = 1 To NRows
                            For J As Integer = 1 To NCols
                                Rarray(I - 1, J - 1) = Reader.ReadDouble
                            Next
                        Next
                        Exit While
                    Catch ex As System.ApplicationException
                        Throw
                    Catch ex As FileNotFoundException
                        Throw
                    Catch ex As DirectoryNotFoundException
                        Throw
                    Catch ex As UnauthorizedAccessException
                        Throw
                    Catch ex As Exception
                        System.Threading.Thread.Sleep(100)
                    End Try
                End While
                Reader.Close()
                ' The tag is built from the full extension; the DataType setter strips "_binary"
                ' and lowercases it.
                Me.DataType = IO.Path.GetExtension(FileName).ToLower
            Else
                ' The scratch matrix is tagged with the file's extension before it is handed to
                ' the readers in modComplexFunctions.
                Dim DummyMatrix As New RealMatrix(1, 1, IO.Path.GetExtension(FileName).ToLower)
                ' Read an n port then the S-parameters are slotted in.
                If NPortsInt > 2 And InsertDrive Then
                    modComplexFunctions.ReadNPort(DummyMatrix, FileName, Nothing, True)
                Else
                    ' Read a 2-port
                    modComplexFunctions.Read(DummyMatrix, FileName, Nothing, True)
                End If
                ' For text files, an explicit DataType argument takes precedence over the
                ' extension as the tag.
                If Not (DataType Is Nothing) Then
                    Me.DataType = DataType
                Else
                    Me.DataType = IO.Path.GetExtension(FileName).ToLower
                End If
                If (Me.DataType.Replace("_binary", "") = ".waveform") Or (Me.DataType.Replace("_binary", "") = ".power") Or (Me.DataType.Replace("_binary", "") = ".voltage") Or (Me.DataType.Replace("_binary", "") = ".current") Or (Me.DataType.Replace("_binary", "") = ".variables") Or (Me.DataType.Replace("_binary", "") = ".complex") Then
                    ' Two-column files of these types are widened to three columns with the third
                    ' left at zero. ReDimension zero-fills the array, and only the first two
                    ' columns are copied.
                    If DummyMatrix.NCols = 2 Then
                        ReDimension(DummyMatrix.NRows, 3)
                        For j = 1 To DummyMatrix.NRows
                            For i = 1 To 2
                                Rarray(j - 1, i - 1) = DummyMatrix(j, i)
                            Next
                        Next
                    Else
                        ReDimension(DummyMatrix.NRows, DummyMatrix.NCols)
                        Fill(DummyMatrix)
                    End If
                Else
                    ' Other types are copied exactly as read, width included.
                    ReDimension(DummyMatrix.NRows, DummyMatrix.NCols)
                    Fill(DummyMatrix)
                End If
            End If
            If (NColsInt > 0) Then
                If NumberOfPorts(NCols) <> NColsInt Then
                    Throw New System.ApplicationException("RealMatrix Read: Read of file " & FileName & " failed because number of columns did not match number of ports.")
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes the reflection S(iPort, iPort) of an .sNp table as a 1-port file next to FileName,
    ''' with the port digits in the extension replaced by 1 (".s4p" becomes ".s1p"). Out-of-range
    ''' ports and other tags write nothing. Example: a 4-port with iPort 3 gives column 2 + 2*2*4 +
    ''' 2*2 = 22, the real part of S33. A 2-port with iPort 2 gives column 8, which is S22, because
    ''' diagonal entries sit at the same place in both layouts.
    ''' </summary>
    Public Sub Write1P(ByVal FileName As String, ByVal iPort As Integer, Optional ByVal Header As String() = Nothing)
        If (iPort >= 1) And (iPort <= NPorts) And (NPorts >= 1) Then
            If DataType = (".s" & NPorts.ToString & "p") Then
                ' Replace acts on every occurrence of the port digits in the extension, and the
                ' directory and the name are joined with a backslash.
                Dim OnePortFileName = Path.GetDirectoryName(FileName) & "\" & Path.GetFileNameWithoutExtension(FileName) & Path.GetExtension(FileName).Replace(NPorts.ToString, "1")
                Dim NewSMatrix As New RealMatrix(NRows, 3, ".s1p")
                Dim Col As Integer = 2 + 2 * (iPort - 1) * NPorts + 2 * (iPort - 1)
                NewSMatrix.Vector(1) = Vector(1)
                NewSMatrix.Vector(2) = Vector(Col)
                NewSMatrix.Vector(3) = Vector(Col + 1)
                NewSMatrix.Write(OnePortFileName, Header)
            End If
        End If
    End Sub

    ''' <summary>
    ''' An extension containing "_binary" goes to WriteBinary, with no header. Otherwise a header
    ''' line may be appended, and the table goes to WriteNPort (.sNp with more than 2 ports), to
    ''' Write with only two columns (waveform-style tags) or to Write unchanged.
    ''' </summary>
    Public Sub Write(ByVal FileName As String, Optional ByVal Header As String() = Nothing)
        If InStr(IO.Path.GetExtension(FileName).ToLower, "_binary") <> 0 Then
            modComplexFunctions.WriteBinary(Me, FileName)
        Else
            Dim ExtraHeader As String = ""
            Dim NHeader As Integer = 0
            Dim HzDimSpecified As Boolean = False
            If Not (IsNothing(Header)) Then NHeader = Header.GetLength(0)
            ' If the datatype is .s2p or .s4p, then the correct format line is added to the header if not specified by the user.
            If (NPorts > 0) And (DataType.ToLower = (".s" & NPorts.ToString & "p")) Then
                If Not (IsNothing(Header)) Then
                    For icount2 = 0 To NHeader - 1
                        ' Any header line containing # counts as a caller-supplied option line, so
                        ' the default one is not added as well.
                        If InStr(Header(icount2), "#") > 0 Then HzDimSpecified = True
                    Next
                End If
                If Not HzDimSpecified Then
                    ExtraHeader = "# GHZ S RI R 50"
                End If
            ElseIf (NPorts > 0) And (DataType.ToLower = (".w" & NPorts.ToString & "p")) Then
                ' Column labels exist for 1 to 4 ports only, and each set lists as many drive
                ' states as ports; for example, 2 ports label 8 complex columns, which is 17
                ' columns in all.
                If NPorts = 1 Then
                    ExtraHeader = "!Freq(GHz) a1_1 b1_1   (real/imaginary)"
                ElseIf NPorts = 2 Then
                    ExtraHeader = "!Freq(GHz) a1_1 b1_1 a2_1 b2_1 a1_2 b1_2 a2_2 b2_2   (real/imaginary)"
                ElseIf NPorts = 3 Then
                    ExtraHeader = "!Freq(GHz) a1_1 b1_1 a2_1 b2_1 a3_1 b3_1 a1_2 b1_2 a2_2 b2_2 a3_2 b3_2 a1_3 b1_3 a2_3 b2_3 a3_3 b3_3   (real/imaginary)"
                ElseIf NPorts = 4 Then
                    ExtraHeader = "!Freq(GHz) a1_1 b1_1 a2_1 b2_1 a3_1 b3_1 a4_1 b4_1 a1_2 b1_2 a2_2 b2_2 a3_2 b3_2 a4_2 b4_2 a1_3 b1_3 a2_3 b2_3 a3_3 b3_3 a4_3 b4_3 a1_4 b1_4 a2_4 b2_4 a3_4 b3_4 a4_4 b4_4   (real/imaginary)"
                End If
            End If
            If ExtraHeader <> "" Then
                If IsNothing(Header) Then
                    Header = {ExtraHeader}
                Else
                    ' ReDim Preserve builds a one-slot-larger array for the local Header, so the
                    ' generated line comes after the caller's lines and the caller's own array
                    ' keeps its size.
                    ReDim Preserve Header(NHeader)
                    Header(NHeader) = ExtraHeader
                End If
            End If

            If (NPorts > 2) And (DataType.ToLower = (".s" & NPorts.ToString & "p")) Then
                modComplexFunctions.WriteNPort(Me, FileName, Header)
            ElseIf (DataType.ToLower = ".waveform") Or (DataType.ToLower = ".power") Or (DataType.ToLower = ".voltage") Or (DataType.ToLower = ".current") Or (DataType.ToLower = ".variables") Then
                ' Only the first two columns are written, which drops the padding column that Read
                ' adds for these tags.
                Dim DummyMatrix As New RealMatrix(NRows, 2)
                DummyMatrix.DataType = DataType
                For j = 1 To NRows
                    For i = 1 To 2
                        DummyMatrix(j, i) = Rarray(j - 1, i - 1)
                    Next
                Next
                modComplexFunctions.Write(DummyMatrix, FileName, Header)
            Else
                ' Writes the file to the disk.
                modComplexFunctions.Write(Me, FileName, Header)
            End If
        End If
    End Sub

    ' Type conversions
    Public Shared Widening Operator CType(ByVal C As Double) As RealMatrix
        ' Widening, so a Double can be used wherever a RealMatrix is expected. It becomes a 1x1
        ' matrix, which the * operator then treats as a scalar.
        Dim Retur As New RealMatrix(1, 1)
        Retur(1, 1) = C
        Return Retur
    End Operator

    ''' <summary>
    ''' Widening conversion to ComplexMatrix with zero imaginary parts; the plotting code uses it to
    ''' combine a real column with i times the next column.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal R As RealMatrix) As ComplexMatrix
        Dim Retur As New ComplexMatrix(R.NRows, R.NCols)
        For j = 1 To R.NRows
            For k = 1 To R.NCols
                Retur.Re(j, k) = R(j, k)
                Retur.Im(j, k) = 0
            Next
        Next
        Return Retur
    End Operator

    Public Shared Operator +(ByVal C1 As RealMatrix, ByVal C2 As RealMatrix) As RealMatrix
        ' The result takes C1's tag, or C2's when C1's is empty. The sizes are checked after the
        ' result is allocated.
        Dim Retur As New RealMatrix(C1.NRows, C1.NCols, C1.DataType)
        If C1.DataType = "" Then Retur.DataType = C2.DataType
        If C1.NRows <> C2.NRows Or C1.NCols <> C2.NCols Then
            Throw New System.ApplicationException("Number of rows and columns of a real array must be equal when adding")
        Else
            For j = 1 To C1.NRows
                For k = 1 To C1.NCols
                    Retur(j, k) = C1(j, k) + C2(j, k)
                Next k
            Next j
        End If
        Return Retur
    End Operator

    Public Shared Operator -(ByVal C1 As RealMatrix, ByVal C2 As RealMatrix) As RealMatrix
        Dim Retur As New RealMatrix(C1.NRows, C1.NCols, C1.DataType)
        If C1.DataType = "" Then Retur.DataType = C2.DataType
        If C1.NRows <> C2.NRows Or C1.NCols <> C2.NCols Then
            Throw New System.ApplicationException("Number of rows and columns of a real array must be equal when subtracting")
        Else
            For j = 1 To C1.NRows
                For k = 1 To C1.NCols
                    Retur(j, k) = C1(j, k) - C2(j, k)
                Next k
            Next j
        End If
        Return Retur
    End Operator

    Public Shared Operator -(ByVal C1 As RealMatrix) As RealMatrix
        Dim Retur As New RealMatrix(C1.NRows, C1.NCols, C1.DataType)
        For j = 1 To C1.NRows
            For k = 1 To C1.NCols
                Retur(j, k) = -C1(j, k)
            Next k
        Next j
        Return Retur
    End Operator

    Public Shared Operator *(ByVal C1 As RealMatrix, ByVal C2 As RealMatrix) As RealMatrix
        If (C1.NRows = 1 And C1.NCols = 1) Then
            Dim DummyMatrix As New RealMatrix(C2.NRows, C2.NCols, C2.DataType)
            For j = 1 To C2.NRows
                For k = 1 To C2.NCols
                    DummyMatrix(j, k) = C1(1, 1) * C2(j, k)
                Next k
            Next j
            Return DummyMatrix
        ElseIf (C2.NRows = 1 And C2.NCols = 1) Then
            Dim DummyMatrix As New RealMatrix(C1.NRows, C1.NCols, C1.DataType)
            For j = 1 To C1.NRows
                For k = 1 To C1.NCols
                    DummyMatrix(j, k) = C1(j, k) * C2(1, 1)
                Next k
            Next j
            Return DummyMatrix
        ElseIf C1.NCols <> C2.NRows Then
            Dim DummyMatrix As New RealMatrix(C1.NRows, C1.NCols, C1.DataType)
            Throw New System.ApplicationException("Number of columns of first complex array must be equal number of rows of second complex array when multiplying")
        Else
            Dim Retur As New RealMatrix(C1.NRows, C2.NCols, C1.DataType)
            If C1.DataType = "" Then Retur.DataType = C2.DataType
            Dim I As Double
            For j = 1 To C1.NRows
                For k = 1 To C2.NCols
                    I = 0.0#
                    For t = 1 To C1.NCols
                        I = I + C1(j, t) * C2(t, k)
                    Next t
                    Retur(j, k) = I
                Next k
            Next j
            Return Retur
        End If
    End Operator

    Public Shared Operator *(ByVal C1 As Double, ByVal C2 As RealMatrix) As RealMatrix
        Dim Retur As New RealMatrix(C2.NRows, C2.NCols, C2.DataType)
        For j = 1 To C2.NRows
            For k = 1 To C2.NCols
                Retur(j, k) = C1 * C2(j, k)
            Next k
        Next j
        Return Retur
    End Operator

    Public Shared Operator *(ByVal C2 As RealMatrix, ByVal C1 As Double) As RealMatrix
        Dim Retur As New RealMatrix(C2.NRows, C2.NCols, C2.DataType)
        For j = 1 To C2.NRows
            For k = 1 To C2.NCols
                Retur(j, k) = C1 * C2(j, k)
            Next k
        Next j
        Return Retur
    End Operator

    ''' <summary>
    ''' Scaling by a complex number produces a ComplexMatrix, and no tag is carried over.
    ''' </summary>
    Public Shared Operator *(ByVal C1 As Complex, ByVal C2 As RealMatrix) As ComplexMatrix
        Dim Retur As New ComplexMatrix(C2.NRows, C2.NCols)
        For j = 1 To C2.NRows
            For k = 1 To C2.NCols
                Retur(j, k) = C1 * C2(j, k)
            Next k
        Next j
        Return Retur
    End Operator

    Public Shared Operator *(ByVal C2 As RealMatrix, ByVal C1 As Complex) As ComplexMatrix
        Dim Retur As New ComplexMatrix(C2.NRows, C2.NCols)
        For j = 1 To C2.NRows
            For k = 1 To C2.NCols
                Retur(j, k) = C1 * C2(j, k)
            Next k
        Next j
        Return Retur
    End Operator


    ' Gets powers of the complex matrix.
    Public Shared Operator ^(ByVal C As RealMatrix, ByVal Power As Integer) As RealMatrix
        ' Power 0 gives the identity and Power 1 a copy. Negative powers first invert C (closed
        ' form for 1x1 and 2x2, LU decomposition otherwise) and then multiply that inverse by
        ' itself; powers above 1 multiply C by itself. Example: Power = -2 puts C^-1 in Retur,
        ' copies it into DummyMatrix and runs the loop once, giving C^-1 * C^-1.
        Dim Retur As New RealMatrix(C.NRows, C.NCols, C.DataType)
        Dim DummyMatrix As New RealMatrix(C.NRows, C.NCols, C.DataType)
        Dim NPower As Integer = Power

        ' Check number of rows and columns.
        If C.NRows <> C.NCols Then
            Throw New System.ApplicationException("Number of rows and columns of a complex array must be equal when taking a power")
        Else

            If Power = 0 Then
                For j = 1 To C.NRows
                    For k = 1 To C.NCols
                        Retur(j, k) = 0.0#
                        If j = k Then Retur(j, k) = 1.0#
                    Next k
                Next j
                Return Retur
            ElseIf Power = 1 Then
                Retur.Fill(C)
                Return Retur
            Else
                ' Positive powers start from a copy of C, and negative powers from the inverse
                ' built below.
                If Power > 1 Then
                    Retur.Fill(C)
                Else
                    Dim det As Double
                    NPower = -Power
                    If C.NRows = 1 Then
                        Retur(1, 1) = 1.0# / C(1, 1)
                    ElseIf C.NRows = 2 Then
                        ' 2x2 inverse: swap the diagonal entries, negate the off-diagonal ones and
                        ' divide all four by the determinant.
                        det = C(1, 1) * C(2, 2) - C(1, 2) * C(2, 1)
                        Retur(1, 1) = C(2, 2) / det
                        Retur(2, 2) = C(1, 1) / det
                        Retur(1, 2) = -C(1, 2) / det
                        Retur(2, 1) = -C(2, 1) / det
                    Else
                        Dim ComplexCopy As New RealMatrix(C.NRows, 1)
                        ' Index array for the row permutation recorded by LuDecomposeReal. It and
                        ' the factored DummyMatrix are reused for every column of the inverse.
                        Dim indx(0 To C.NRows) As Integer
                        DummyMatrix.Fill(C)
                        LuDecomposeReal(DummyMatrix, indx, det)
                        For j = 1 To C.NRows
                            ' Each pass passes the unit vector e_j through the back-substitution
                            ' and stores what ComplexCopy then holds as column j of the inverse.
                            ' ComplexCopy is zeroed first because it still holds the previous
                            ' pass's contents.
                            ComplexCopy.Fill(0.0#)
                            ComplexCopy(j, 1) = 1.0#
                            LuBackSubstituteReal(DummyMatrix, indx, ComplexCopy)
                            Retur.Vector(j) = ComplexCopy
                        Next j
                    End If
                End If
                If Power = -1 Then
                    Return Retur
                Else
                    ' For powers other than -1, 0 and 1, the base (C or its inverse) is kept in
                    ' DummyMatrix and multiplied in NPower - 1 more times; Power = 3 gives C * C *
                    ' C.
                    DummyMatrix.Fill(Retur)

                    For j = 2 To NPower
                        Retur = DummyMatrix * Retur
                    Next j
                    Return Retur
                End If
            End If
        End If

    End Operator

    Public Shared Operator /(ByVal C2 As RealMatrix, ByVal C1 As Double) As RealMatrix
        Dim Retur As New RealMatrix(C2.NRows, C2.NCols, C2.DataType)
        For j = 1 To C2.NRows
            For k = 1 To C2.NCols
                Retur(j, k) = C2(j, k) / C1
            Next k
        Next j
        Return Retur
    End Operator

    Public Sub ReversePorts()
        ' Reverses ports in a two-port matrix.
        If Me.NPorts <> 2 Then
            Throw New System.ApplicationException("Only 2-ports supported in RealMatrix.ReversePorts")
        Else
            ' Swaps ports 1 and 2 in the 2-port column layout: S11 (columns 2-3) trades places
            ' with S22 (8-9), and S21 (4-5) with S12 (6-7). Frequency and tag are kept.
            Dim DummyMatrix As New RealMatrix(NRows, 9)
            DummyMatrix.Vector(1) = Vector(1)
            DummyMatrix.Vector(2 + 6) = Vector(2)
            DummyMatrix.Vector(3 + 6) = Vector(3)
            DummyMatrix.Vector(4 + 2) = Vector(4)
            DummyMatrix.Vector(5 + 2) = Vector(5)
            DummyMatrix.Vector(6 - 2) = Vector(6)
            DummyMatrix.Vector(7 - 2) = Vector(7)
            DummyMatrix.Vector(8 - 6) = Vector(8)
            DummyMatrix.Vector(9 - 6) = Vector(9)
            DummyMatrix.DataType = myDataType
            Fill(DummyMatrix)
        End If
    End Sub

    Public Sub Invert()
        If Me.NPorts < 2 Then
            Throw New System.ApplicationException("Only 2-ports, 3-ports, etc. supported in RealMatrix.InvertPorts")
        Else
            ' For each frequency, the S-matrix is converted with TFromS, raised to -1 and
            ' converted back with SFromT. The scratch tag ends in an upper-case P, which the
            ' constructor lowercases, and it is replaced by this matrix's tag before Fill.
            Dim DummyMatrix As New RealMatrix(NRows, 1 + 2 * NPorts * NPorts, ".s" & NPorts.ToString & "P")
            DummyMatrix.Vector(1) = Vector(1)
            For item = 1 To NRows
                DummyMatrix.SMatrix(item) = SFromT((TFromS(SMatrix(item)) ^ -1))
            Next
            DummyMatrix.DataType = myDataType
            Fill(DummyMatrix)
        End If
    End Sub

    ''' <summary>
    ''' Reverse of Calibrate: takes corrected data and the error model in MechanismList1 and
    ''' rebuilds the raw values. Frequencies must match one to one, and no interpolation is done.
    ''' S-type data go through ExtractSrawInt or ExtractSraw row by row, wave data through
    ''' CalibrateWnP in reverse mode, and any other tag sets the error fields of MechanismList1
    ''' instead of throwing.
    ''' </summary>
    Public Sub UnCalibrate(ByVal MechanismList1 As MechanismList, Optional ByVal TwoTier As Boolean = True)
        If NPorts = 0 Then
            Throw New System.ApplicationException("Only scattering and wave parameters supported in RealMatrix.UnCalibrate")
        Else
            Dim FrequencyList = MechanismList1.FrequencyList
            If (FrequencyList.NRows <> NRows) Then
                Throw New System.ApplicationException("S-parameters could not be calibrated by SParameter as frequencies did not match")
            Else
                If (myDataType.ToLower = (".s" & NPorts.ToString & "p")) Or ((NPorts = 2) And ((myDataType.ToLower = ".raw") Or (myDataType.ToLower = ".nrm") Or (myDataType.ToLower = ".txt"))) Then
                    Dim SwitchTerms = MechanismList1.SwitchTerms
                    Dim IsolationTerms = MechanismList1.IsolationTerms
                    Dim DummyMatrix As New RealMatrix(NRows, 1 + 2 * NPorts * NPorts, ".s" & NPorts.ToString & "P")
                    DummyMatrix.Vector(1) = Vector(1)
                    For item = 1 To NRows
                        Dim OriginalSParam As New ComplexMatrix(NPorts, NPorts)
                        Dim NewSParam As New ComplexMatrix(NPorts, NPorts)
                        NewSParam.Fill(SMatrix(item))
                        Dim RawSParams As New ComplexMatrix(2 * NPorts, 2 * NPorts)

                        ' Each row of PreSolution holds a 2n x 2n error matrix, read through
                        ' SMatrix; the FrequencyList variable is reused to hold that table.
                        FrequencyList = MechanismList1.PreSolution
                        RawSParams.Fill(FrequencyList.SMatrix(item))
                        If TwoTier Then
                            NewSParam = ExtractSrawInt(RawSParams, NewSParam)
                        Else
                            NewSParam = ExtractSraw(RawSParams, NewSParam)
                        End If
                        ' For a 2-port, the switch terms and leakage are put back, which undoes
                        ' SwitchTermCorrection. S12 is divided by 1 - ΓF·S11 and S21 by 1 -
                        ' ΓR·S22, and each reflection gets the matching mismatch term. The leakage
                        ' terms are added last because SwitchTermCorrection subtracts them first.
                        If NPorts = 2 Then
                            Dim GammaMatchF As Complex = New Complex(SwitchTerms(item, 2), SwitchTerms(item, 3))
                            Dim GammaMatchR As Complex = New Complex(SwitchTerms(item, 4), SwitchTerms(item, 5))
                            Dim DirectivityF As Complex = New Complex(IsolationTerms(item, 4), IsolationTerms(item, 5))
                            Dim DirectivityR As Complex = New Complex(IsolationTerms(item, 6), IsolationTerms(item, 7))
                            OriginalSParam(1, 1) = NewSParam(1, 1) - NewSParam(1, 2) * NewSParam(2, 1) * GammaMatchR / ((GammaMatchR * NewSParam(2, 2)) - toComplex(1.0#, 0.0#))
                            OriginalSParam(2, 2) = NewSParam(2, 2) - NewSParam(1, 2) * NewSParam(2, 1) * GammaMatchF / (GammaMatchF * NewSParam(1, 1) - toComplex(1.0#, 0.0#))
                            OriginalSParam(1, 2) = NewSParam(1, 2) / (toComplex(1.0#, 0.0#) - GammaMatchF * NewSParam(1, 1))
                            OriginalSParam(2, 1) = NewSParam(2, 1) / (toComplex(1.0#, 0.0#) - GammaMatchR * NewSParam(2, 2))
                            OriginalSParam(2, 1) = OriginalSParam(2, 1) + DirectivityF
                            OriginalSParam(1, 2) = OriginalSParam(1, 2) + DirectivityR
                            DummyMatrix.SMatrix(item) = OriginalSParam
                        Else
                            DummyMatrix.SMatrix(item) = NewSParam
                        End If
                    Next
                    DummyMatrix.DataType = myDataType
                    Fill(DummyMatrix)
                ElseIf myDataType.ToLower = (".w" & NPorts.ToString & "p") Then
                    CalibrateWnP(MechanismList1.PreSolution, False)
                Else
                    MechanismList1.ErrorReport = "RealMatrix:Calibrate: Cannot calibrate type " & myDataType
                    MechanismList1.FatalError = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies the error model in MechanismList2 to this table in place. If the model has more
    ''' frequencies than this table, a clone of it is interpolated onto this table's frequency
    ''' column; if it has fewer, the method throws. 2-port S-type data are switch-term corrected
    ''' first, and each row is then corrected with ExtractSInt (two tiers) or ExtractS. Wave data go
    ''' to CalibrateWnP.
    ''' </summary>
    Public Sub Calibrate(ByVal MechanismList2 As MechanismList, Optional ByVal TwoTier As Boolean = True)
        If NPorts = 0 Then
            Throw New System.ApplicationException("Only scattering parameters and wave parameters are supported in RealMatrix.Calibrate")
        Else
            Dim MechanismList1 As MechanismList
            Dim FrequencyList = MechanismList2.FrequencyList
            If (FrequencyList.NRows < NRows) Then
                Throw New System.ApplicationException("S-parameters could not be calibrated by SParameter as frequencies did not match")
            Else
                If FrequencyList.NRows = NRows Then
                    MechanismList1 = MechanismList2
                Else
                    MechanismList1 = MechanismList2.Clone
                    MechanismList1.InterpolateCalibration(Vector(1))
                End If
                If (myDataType.ToLower = (".s" & NPorts.ToString & "p")) Or ((NPorts = 2) And ((myDataType.ToLower = ".raw") Or (myDataType.ToLower = ".nrm") Or (myDataType.ToLower = ".txt"))) Then
                    Dim DummyMatrix As New RealMatrix(NRows, 1 + 2 * NPorts * NPorts, ".s" & NPorts.ToString & "P")
                    If NPorts = 2 Then
                        ' SwitchTermCorrection returns a new .s2p table that replaces the one just
                        ' allocated; other port counts work on a plain copy of this table.
                        DummyMatrix = SwitchTermCorrection(Me, MechanismList1)
                    Else
                        DummyMatrix.Fill(Me)
                    End If
                    For item = 1 To NRows
                        Dim DUTSParam As New ComplexMatrix(2 * NPorts, 2 * NPorts)
                        FrequencyList = MechanismList1.PreSolution
                        ' DUTSParam receives this row's 2n x 2n error matrix from PreSolution.
                        DUTSParam.Fill(FrequencyList.SMatrix(item))
                        Dim NewSParam As New ComplexMatrix(NPorts, NPorts)
                        NewSParam = DummyMatrix.SMatrix(item)
                        If TwoTier Then
                            ' Results go straight into this table's rows, so its tag and frequency
                            ' column are kept.
                            SMatrix(item) = ExtractSInt(DUTSParam, NewSParam)
                        Else
                            SMatrix(item) = ExtractS(DUTSParam, NewSParam)
                        End If
                    Next
                ElseIf myDataType.ToLower = (".w" & NPorts.ToString & "p") Then
                    CalibrateWnP(MechanismList1.PreSolution)
                Else
                    MechanismList1.ErrorReport = "RealMatrix:Calibrate: Cannot calibrate type " & myDataType
                    MechanismList1.FatalError = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Removes leakage and switch-term effects from a 9-column 2-port table. Switch-term columns
    ''' 2-3 and 4-5 hold the forward and reverse Γ, and isolation columns 4-5 and 6-7 hold the
    ''' forward and reverse leakage. Example: with both Γ zero, the denominator is 1 and the result
    ''' is the raw data with leakage subtracted from S21 and S12. On a size mismatch it shows a
    ''' message box and returns the input unchanged, so the caller carries on with uncorrected
    ''' values.
    ''' </summary>
    Public Function SwitchTermCorrection(ByVal Base1RawSParams As RealMatrix, ByVal MechanismList1 As MechanismList) As RealMatrix
        If MechanismList1.FrequencyList.NRows <> Base1RawSParams.NRows Or Base1RawSParams.NCols <> 9 Then
            MsgBox("S-parameters could not be calibrated by SParameter as frequencies did not match", vbExclamation, "SParameter")
            Return Base1RawSParams
        Else
            Dim NewSParam As New RealMatrix(Base1RawSParams.NRows, 9, ".s2p")
            NewSParam.Vector(1) = Base1RawSParams.Vector(1)
            Dim SwitchTerms = MechanismList1.SwitchTerms
            Dim IsolationTerms = MechanismList1.IsolationTerms
            For item = 1 To Base1RawSParams.NRows
                Dim GammaMatchF As Complex = New Complex(SwitchTerms(item, 2), SwitchTerms(item, 3))
                Dim GammaMatchR As Complex = New Complex(SwitchTerms(item, 4), SwitchTerms(item, 5))
                Dim DirectivityF As Complex = New Complex(IsolationTerms(item, 4), IsolationTerms(item, 5))
                Dim DirectivityR As Complex = New Complex(IsolationTerms(item, 6), IsolationTerms(item, 7))
                Dim SParam As New ComplexMatrix(2, 2)
                Dim CorrectedSParam As New ComplexMatrix(2, 2)
                SParam.Fill(Base1RawSParams.SMatrix(item))
                ' Leakage is subtracted before the switch-term step, so the corrections below work
                ' on transmission terms that no longer contain leakage.
                SParam(2, 1) = SParam(2, 1) - DirectivityF
                SParam(1, 2) = SParam(1, 2) - DirectivityR
                Dim Denominator As New Complex(0.0#, 0.0#)
                Denominator = 1.0# - SParam(2, 1) * SParam(1, 2) * GammaMatchR * GammaMatchF
                ' All four terms share the denominator D = 1 - S21·S12·ΓR·ΓF. The S11 and S21
                ' numerators use ΓR, and the S12 and S22 numerators use ΓF.
                CorrectedSParam(1, 1) = (SParam(1, 1) - SParam(1, 2) * SParam(2, 1) * GammaMatchR) / Denominator
                CorrectedSParam(2, 1) = (SParam(2, 1) - SParam(2, 1) * SParam(2, 2) * GammaMatchR) / Denominator
                CorrectedSParam(1, 2) = (SParam(1, 2) - SParam(1, 2) * SParam(1, 1) * GammaMatchF) / Denominator
                CorrectedSParam(2, 2) = (SParam(2, 2) - SParam(1, 2) * SParam(2, 1) * GammaMatchF) / Denominator 'By symmetry this should be GammaMatchF
                NewSParam.SMatrix(item) = CorrectedSParam
            Next
            Return NewSParam
        End If
    End Function

    ''' <summary>
    ''' Builds a 4-port error table from a solution file with at least 41 columns. Each row gives a
    ''' frequency, then complex values placed symmetrically; for example, columns 6-7 fill both
    ''' (1,3) and (3,1). Entries (2,4) and (4,2) are the product and the quotient of two file
    ''' values, so their product is the square of the value in columns 12-13. This matrix must
    ''' already count as a 4-port before the call, and it is resized to 33 columns with its tag
    ''' kept.
    ''' </summary>
    Public Sub Read4x4SEfromSolutionVector(ByVal FileName As String)
        If Me.NPorts <> 4 Then
            Throw New System.ApplicationException("Cannot read solution vector for 2 ports")
        Else
            Dim Base1CoefMatrix As New RealMatrix(1, 1) ' Warning - indexes start from 1 to NRows, 1 to NCols.
            Base1CoefMatrix.Read(FileName)
            Me.ReDimension(Base1CoefMatrix.NRows, 33)

            Dim SE44 As New ComplexMatrix(4, 4)

            ' All 16 entries of SE44 are assigned on every pass, so nothing carries over from the
            ' previous row.
            For I = 1 To Base1CoefMatrix.NRows
                Element(I, 1) = Base1CoefMatrix(I, 1)
                SE44(1, 1) = toComplex(Base1CoefMatrix(I, 2), Base1CoefMatrix(I, 3))
                SE44(1, 3) = toComplex(Base1CoefMatrix(I, 6), Base1CoefMatrix(I, 7))
                SE44(3, 1) = toComplex(Base1CoefMatrix(I, 6), Base1CoefMatrix(I, 7))
                SE44(3, 3) = toComplex(Base1CoefMatrix(I, 4), Base1CoefMatrix(I, 5))

                Dim SE22 As New Complex(Base1CoefMatrix(I, 12), Base1CoefMatrix(I, 13))
                Dim SFL As New Complex(Base1CoefMatrix(I, 14), Base1CoefMatrix(I, 15))

                SE44(2, 2) = toComplex(Base1CoefMatrix(I, 10), Base1CoefMatrix(I, 11))
                SE44(2, 4) = SE22 * SFL
                SE44(4, 2) = SE22 / SFL
                SE44(4, 4) = toComplex(Base1CoefMatrix(I, 8), Base1CoefMatrix(I, 9))
                SE44(1, 2) = toComplex(Base1CoefMatrix(I, 34), Base1CoefMatrix(I, 35))
                SE44(2, 1) = toComplex(Base1CoefMatrix(I, 34), Base1CoefMatrix(I, 35))
                SE44(1, 4) = toComplex(Base1CoefMatrix(I, 36), Base1CoefMatrix(I, 37))
                SE44(4, 1) = toComplex(Base1CoefMatrix(I, 36), Base1CoefMatrix(I, 37))
                SE44(3, 2) = toComplex(Base1CoefMatrix(I, 38), Base1CoefMatrix(I, 39))
                SE44(2, 3) = toComplex(Base1CoefMatrix(I, 38), Base1CoefMatrix(I, 39))
                SE44(3, 4) = toComplex(Base1CoefMatrix(I, 40), Base1CoefMatrix(I, 41))
                SE44(4, 3) = toComplex(Base1CoefMatrix(I, 40), Base1CoefMatrix(I, 41))

                SMatrix(I) = SE44
            Next
        End If
    End Sub

    ''' <summary>
    ''' One-tier correction: splits SE into its four n x n blocks and solves for the device S-matrix
    ''' from SRaw with ExtractNonInvertable.
    ''' </summary>
    Public Shared Function ExtractS(ByVal SE As ComplexMatrix, ByVal SRaw As ComplexMatrix) As ComplexMatrix
        Dim SE11 As New ComplexMatrix(2, 2)
        Dim SE21 As New ComplexMatrix(2, 2)
        Dim SE12 As New ComplexMatrix(2, 2)
        Dim SE22 As New ComplexMatrix(2, 2)
        GetSplitParts(SE, SE11, SE12, SE21, SE22)
        Return ExtractNonInvertable(SE11, SE21, SE12, SE22, SRaw)
    End Function

    ''' <summary>
    ''' Computes (SE21 * (SRaw - SE11)^-1 * SE12 + SE22)^-1, and switches to an equivalent form when
    ''' SRaw - SE11 cannot be inverted. The port count comes from the block size.
    ''' </summary>
    Private Shared Function ExtractNonInvertable(ByVal SE11 As ComplexMatrix, ByVal SE21 As ComplexMatrix, ByVal SE12 As ComplexMatrix, ByVal SE22 As ComplexMatrix, ByVal SRaw As ComplexMatrix) As ComplexMatrix
        Dim NPorts As Integer = SE11.NRows
        Dim Invert As New ComplexMatrix(NPorts, NPorts)
        Dim Retur As New ComplexMatrix(NPorts, NPorts)
        Dim DummyMatrix As New ComplexMatrix(NPorts, NPorts)
        DummyMatrix = SRaw - SE11

        ' The formula for Sactual is:
        ' [SE21*((Sraw - SE11)^-1)*SE12 + SE22]^-1.
        ' Sometimes Sraw - SE11) is not invertable and the user should uses UnCal instead of UseFixture.

        Invert = DummyMatrix ^ (-1)

        ' The inversion counts as failed when the (1,1) entry of the result is NaN in either its
        ' real or its imaginary part.
        If Not (Double.IsNaN(Invert.Re(1, 1)) Or Double.IsNaN(Invert.Im(1, 1))) Then
            Return (SE21 * Invert * SE12 + SE22) ^ (-1)
        Else
            ' Fallback: with D = SRaw - SE11 and X = SE12^-1 * D, the result is X * (SE21 + SE22 *
            ' X)^-1. This equals the first formula whenever D is invertible, but it only needs
            ' SE12 and the bracket to be invertible. Both factors are built column by column by
            ' applying them to vectors a.
            Dim a As New ComplexMatrix(NPorts, 1)
            Dim SE12Inv As New ComplexMatrix(NPorts, NPorts)
            Dim BzMatrix As New ComplexMatrix(NPorts, NPorts)
            Dim OutMatrix As New ComplexMatrix(NPorts, NPorts)
            SE12Inv = SE12 ^ (-1)
            For item = 1 To NPorts
                Dim Bz As New ComplexMatrix(NPorts, 1)
                Dim outlist As New ComplexMatrix(NPorts, 1)
                ' a is not cleared between passes, so pass number item uses a vector whose first
                ' item entries are 1. BzMatrix and OutMatrix are built from the same vectors, so
                ' that triangular factor cancels in BzMatrix * OutMatrix^-1.
                a(item, 1) = toComplexReal(1.0#)
                outlist = (SE21 + SE22 * SE12Inv * DummyMatrix) * a
                Bz = SE12Inv * DummyMatrix * a
                BzMatrix.Vector(item) = Bz
                OutMatrix.Vector(item) = outlist
            Next
            Return BzMatrix * OutMatrix ^ (-1)
        End If

    End Function

    ''' <summary>
    ''' Converts wave data in place using the 2n x 2n error matrix in each row of S. At each
    ''' frequency the error blocks are rearranged into transfer-style blocks: Cal11 = SE12 - SE11
    ''' SE21^-1 SE22, Cal12 = SE11 SE21^-1, Cal21 = -SE21^-1 SE22, Cal22 = SE21^-1. With Calibrate
    ''' True, the inverse of the assembled matrix is applied to every drive state; with False, the
    ''' blocks are applied directly, which reverses that.
    ''' </summary>
    Private Sub CalibrateWnP(ByVal S As RealMatrix, Optional ByVal Calibrate As Boolean = True)
        Dim NPortsInt As Integer = Me.NPorts
        If Me.NRows <> S.NRows Then Throw New System.ApplicationException("RealMatrix:CalibrateWnP: Number of frequencies in WnP and S do not agree")
        If S.NPorts <> (2 * NPortsInt) Then Throw New System.ApplicationException("RealMatrix:CalibrateWnP: Number of ports in S not equal to the number of ports in WnP")
        ' The width must be exactly 1 + 4 * ports * drives, the wave layout that the column
        ' formulas below index.
        If (1 + (4 * NPortsInt * Me.NDrive) <> NCols) Then Throw New System.ApplicationException("RealMatrix:CalibrateWnP: Error in the number of columns in WnP")

        Dim SE As New ComplexMatrix(2 * NPortsInt, 2 * NPortsInt)
        Dim Wave As New ComplexMatrix(2 * NPortsInt, 2 * NPortsInt)
        Dim Result As New ComplexMatrix(2 * NPortsInt, 2 * NPortsInt)

        Dim SE11 As New ComplexMatrix(NPortsInt, NPortsInt)
        Dim SE12 As New ComplexMatrix(NPortsInt, NPortsInt)
        Dim SE21 As New ComplexMatrix(NPortsInt, NPortsInt)
        Dim SE22 As New ComplexMatrix(NPortsInt, NPortsInt)

        Dim Cal11 As New ComplexMatrix(NPortsInt, NPortsInt)
        Dim Cal12 As New ComplexMatrix(NPortsInt, NPortsInt)
        Dim Cal21 As New ComplexMatrix(NPortsInt, NPortsInt)
        Dim Cal22 As New ComplexMatrix(NPortsInt, NPortsInt)

        Dim InvCal11 As New ComplexMatrix(NPortsInt, NPortsInt)
        Dim InvCal12 As New ComplexMatrix(NPortsInt, NPortsInt)
        Dim InvCal21 As New ComplexMatrix(NPortsInt, NPortsInt)
        Dim InvCal22 As New ComplexMatrix(NPortsInt, NPortsInt)
        Dim SE21Inv As New ComplexMatrix(NPortsInt, NPortsInt)


        Dim V1 As New ComplexMatrix(NPortsInt, 1)
        Dim V2 As New ComplexMatrix(NPortsInt, 1)
        Dim VF1 As New ComplexMatrix(NPortsInt, 1)
        Dim VF2 As New ComplexMatrix(NPortsInt, 1)
        Dim V1F As New ComplexMatrix(NPortsInt, 1)
        Dim V2F As New ComplexMatrix(NPortsInt, 1)

        ' Step through all the frequencies.
        For N = 1 To NRows
            ' The error matrix comes from S's SMatrix, so S must be a 2n-port table with one row
            ' per frequency of this table.
            GetSplitParts(S.SMatrix(N), SE11, SE12, SE21, SE22)

            ' Get the calibrated Wave or S parameter from the uncal ones using:
            ' Suncal = CAL11 + CAL12*(I - SRaw*CAL22)*SRaw*CAL21) = #A + #B*S(DUT bar)*((I-#C*S(DUT bar))^-1)*#D

            SE21Inv = SE21 ^ (-1)

            Cal11 = SE12 - SE11 * SE21Inv * SE22
            Cal12 = SE11 * SE21Inv
            Cal21 = -SE21Inv * SE22
            Cal22 = SE21Inv

            If Calibrate Then
                GetMatrixFromParts(SE, Cal11, Cal12, Cal21, Cal22)
                ' SE ^ (-1) inverts the assembled 2n x 2n transfer matrix, and its quadrants
                ' multiply the waves below.
                GetSplitParts(SE ^ (-1), InvCal11, InvCal12, InvCal21, InvCal22)
                For index = 1 To Me.NDrive
                    ' Get the a and b R Each group of b1, a1, b2, a2 ... bn, an.

                    For rowIndex = 1 To NPortsInt
                        ' For drive state index and port rowIndex, the first complex wave is at
                        ' column 2 + 4(rowIndex - 1) + 4n(index - 1) and the second starts two
                        ' columns later. Example for n = 2, drive 2, port 1: columns 10-11 and
                        ' 12-13.
                        V1(rowIndex, 1) = toComplex(Me(N, 2 + 4 * (rowIndex - 1) + (4 * NPortsInt * (index - 1))), Me(N, 3 + 4 * (rowIndex - 1) + (4 * NPortsInt * (index - 1))))
                        V2(rowIndex, 1) = toComplex(Me(N, 4 + 4 * (rowIndex - 1) + (4 * NPortsInt * (index - 1))), Me(N, 5 + 4 * (rowIndex - 1) + (4 * NPortsInt * (index - 1))))
                    Next
                    ' x2 ... b2, a2
                    V2F = InvCal11 * V2 + InvCal12 * V1
                    ' x1  b1, a1
                    V1F = InvCal21 * V2 + InvCal22 * V1
                    For rowIndex = 1 To NPortsInt
                        ' Results go back into the columns they were read from: V1F into the first
                        ' wave and V2F into the second.
                        Me(N, 2 + 4 * (rowIndex - 1) + (4 * NPortsInt * (index - 1))) = V1F(rowIndex, 1).Re
                        Me(N, 3 + 4 * (rowIndex - 1) + (4 * NPortsInt * (index - 1))) = V1F(rowIndex, 1).Im
                        Me(N, 4 + 4 * (rowIndex - 1) + (4 * NPortsInt * (index - 1))) = V2F(rowIndex, 1).Re
                        Me(N, 5 + 4 * (rowIndex - 1) + (4 * NPortsInt * (index - 1))) = V2F(rowIndex, 1).Im
                    Next
                Next
            Else
                ' Get the a and b R Each group of b1, a1, b2, a2 ... bn, an.
                For index = 1 To Me.NDrive
                    For rowIndex = 1 To NPortsInt
                        ' In reverse mode the first wave is read into VF2 and the second into VF1,
                        ' the opposite pairing from the forward branch.
                        VF2(rowIndex, 1) = toComplex(Me(N, 2 + 4 * (rowIndex - 1) + (4 * NPortsInt * (index - 1))), Me(N, 3 + 4 * (rowIndex - 1) + (4 * NPortsInt * (index - 1))))
                        VF1(rowIndex, 1) = toComplex(Me(N, 4 + 4 * (rowIndex - 1) + (4 * NPortsInt * (index - 1))), Me(N, 5 + 4 * (rowIndex - 1) + (4 * NPortsInt * (index - 1))))
                    Next
                    ' x1 ... b2, a2
                    V2 = Cal11 * VF1 + Cal12 * VF2
                    ' x1  b1, a1
                    V1 = Cal21 * VF1 + Cal22 * VF2
                    For rowIndex = 1 To NPortsInt
                        Me(N, 2 + 4 * (rowIndex - 1) + (4 * NPortsInt * (index - 1))) = V1(rowIndex, 1).Re
                        Me(N, 3 + 4 * (rowIndex - 1) + (4 * NPortsInt * (index - 1))) = V1(rowIndex, 1).Im
                        Me(N, 4 + 4 * (rowIndex - 1) + (4 * NPortsInt * (index - 1))) = V2(rowIndex, 1).Re
                        Me(N, 5 + 4 * (rowIndex - 1) + (4 * NPortsInt * (index - 1))) = V2(rowIndex, 1).Im
                    Next
                Next
            End If
        Next

    End Sub

    Public Function WnP_to_SnP() As RealMatrix
        ' Converts this wave table to an .snp table on the same frequencies, using WnP_to_SnP2.
        Return WnP_to_SnP2(Me)
    End Function

    ''' <summary>
    ''' Needs at least as many drive states as ports. With equal counts, each row's waves form
    ''' matrices A (first waves) and B (second waves), with one column per drive state, and S = B *
    ''' A^-1. With more drive states, each row of S is a least-squares fit over all drive states.
    ''' </summary>
    Private Function WnP_to_SnP2(ByVal WnP As RealMatrix) As RealMatrix
        Dim NPortsInt As Integer = WnP.NPorts
        If WnP.DataType <> (".w" & NPortsInt.ToString & "p") Then
            Throw New System.ApplicationException("WnP_to_SnP: Wrong data type " & WnP.DataType)
        Else
            Dim SnP As New RealMatrix(WnP.NRows, 1 + (2 * NPortsInt * NPortsInt), ".s" & NPortsInt.ToString & "p")
            SnP.Vector(1) = WnP.Vector(1)
            Dim NDriveInt = WnP.NDrive
            If NDriveInt <= 0 Then Throw New System.ArgumentException("Unable to determine number of drive states while converting .wnp file to .snp file.")
            If NDriveInt < NPortsInt Then Throw New System.ArgumentException("Not enough drive states to convert .wnp file to .snp file.")
            If NDriveInt = NPortsInt Then
                ' Then drive states / ports. Use Av = Bs
                For j = 1 To WnP.NRows
                    Dim aMatrix As New ComplexMatrix(NPortsInt, NPortsInt)
                    Dim bMatrix As New ComplexMatrix(NPortsInt, NPortsInt)
                    Dim SParam As New ComplexMatrix(NPortsInt, NPortsInt)
                    For columnIndex = 1 To NPortsInt
                        For rowIndex = 1 To NPortsInt
                            aMatrix(rowIndex, columnIndex) = toComplex(WnP(j, 2 + 4 * (rowIndex - 1) + (4 * NPortsInt * (columnIndex - 1))), WnP(j, 3 + 4 * (rowIndex - 1) + (4 * NPortsInt * (columnIndex - 1))))
                            bMatrix(rowIndex, columnIndex) = toComplex(WnP(j, 4 + 4 * (rowIndex - 1) + (4 * NPortsInt * (columnIndex - 1))), WnP(j, 5 + 4 * (rowIndex - 1) + (4 * NPortsInt * (columnIndex - 1))))
                        Next
                    Next
                    ' Example: with 2 ports and 2 drive states, A and B are 2x2, and column d
                    ' holds both ports' waves for drive d.
                    SParam = bMatrix * (aMatrix ^ (-1))
                    SnP.SMatrix(j) = SParam
                Next
            ElseIf NDriveInt > NPortsInt Then
                ' Then drive states > ports. Use Bbar = A R
                For irow = 1 To WnP.NRows
                    ' AMatrix has one row per drive state and one column per port, and holds the
                    ' first waves.
                    Dim AMatrix As New ComplexMatrix(NDrive, NPortsInt)
                    Dim BbarVector As New ComplexMatrix(NDrive, 1)
                    For jcol = 1 To NDrive
                        For item = 1 To NPortsInt
                            AMatrix(jcol, item) = toComplex(WnP(irow, 2 + 4 * (item - 1) + (4 * NPortsInt * (jcol - 1))), WnP(irow, 3 + 4 * (item - 1) + (4 * NPortsInt * (jcol - 1))))
                        Next
                    Next
                    Dim SMatrix As New ComplexMatrix(NPortsInt, NPortsInt)
                    For index = 1 To NPortsInt
                        Dim SIndex As New ComplexMatrix(NPortsInt, 1)
                        Dim NumberOfTaken As New ComplexMatrix(NPortsInt, NDrive)
                        For jcol = 1 To NDrive
                            ' BbarVector collects the second wave of port index across all drive
                            ' states; solving AMatrix * s = BbarVector gives row index of S.
                            BbarVector(jcol, 1) = toComplex(WnP(irow, 4 + 4 * (index - 1) + (4 * NPortsInt * (jcol - 1))), WnP(irow, 5 + 4 * (index - 1) + (4 * NPortsInt * (jcol - 1))))
                        Next
                        ' Computes S for this specific drivestate.
                        NumberOfTaken = modComplexFunctions.ConjTranspose(AMatrix)
                        ' Normal equations: s = (A^H A)^-1 A^H b, with A^H from ConjTranspose.
                        ' Example: with 2 ports and 3 drive states, A is 3x2 and A^H A is 2x2.
                        SIndex = (((NumberOfTaken * AMatrix) ^ (-1)) * (NumberOfTaken * BbarVector))
                        For jcol = 1 To NPortsInt
                            SMatrix(index, jcol) = SIndex(jcol, 1)
                        Next
                    Next
                    SnP.SMatrix(irow) = SMatrix
                Next
            End If
            Return SnP
        End If
    End Function

    ''' <summary>
    ''' Two-tier correction: first removes the diagonal-only error boxes (GetErrorBoxes), then
    ''' treats that result as raw data for the coupling-only blocks (GetCouplingTerms).
    ''' ExtractSrawInt applies the same two tiers in the opposite order.
    ''' </summary>
    Public Shared Function ExtractSInt(ByVal SE As ComplexMatrix, ByVal SRaw As ComplexMatrix) As ComplexMatrix
        Dim CalCoef11 As New ComplexMatrix(2, 2)
        Dim CalCoef21 As New ComplexMatrix(2, 2)
        Dim CalCoef12 As New ComplexMatrix(2, 2)
        Dim CalCoef22 As New ComplexMatrix(2, 2)
        GetErrorBoxes(SE, CalCoef11, CalCoef12, CalCoef21, CalCoef22)
        Dim NPorts As Integer = CalCoef11.NRows
        Dim SPartial As New ComplexMatrix(NPorts, NPorts)
        SPartial = ExtractNonInvertable(CalCoef11, CalCoef21, CalCoef12, CalCoef22, SRaw)

        ' The ByRef blocks are overwritten with the coupling-only version of SE before the second
        ' tier.
        GetCouplingTerms(SE, CalCoef11, CalCoef12, CalCoef21, CalCoef22)
        Return ExtractNonInvertable(CalCoef11, CalCoef21, CalCoef12, CalCoef22, SPartial)

    End Function

    ''' <summary>
    ''' Splits a 2n x 2n matrix into four n x n quadrants: SE11 top left, SE12 top right, SE21
    ''' bottom left, SE22 bottom right. The outputs are ByRef and are resized here, so their
    ''' incoming size does not matter. Example: 5 rows gives Dim2 = CInt(2.5) = 2, and 2*2 is not 5,
    ''' so odd sizes throw.
    ''' </summary>
    Public Shared Sub GetSplitParts(ByVal SE As ComplexMatrix, ByRef SE11 As ComplexMatrix, ByRef SE12 As ComplexMatrix, ByRef SE21 As ComplexMatrix, ByRef SE22 As ComplexMatrix)
        Dim Dim1 As Integer = SE.NRows
        Dim Dim2 As Integer = CInt(Dim1 / 2)
        If Not (2 * Dim2 = Dim1) Or Not (SE.NCols = Dim1) Then
            Throw New System.ApplicationException("Complex_Number_Class in GetSplitParts: Dimensions do not agree.")
        Else
            SE11.ReDimension(Dim2, Dim2)
            SE22.ReDimension(Dim2, Dim2)
            SE21.ReDimension(Dim2, Dim2)
            SE12.ReDimension(Dim2, Dim2)
            For col = 1 To Dim2
                For row = 1 To Dim2
                    SE11(row, col) = SE(row, col)
                    SE12(row, col) = SE(row, col + Dim2)
                    SE21(row, col) = SE(row + Dim2, col)
                    SE22(row, col) = SE(row + Dim2, col + Dim2)
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Inverse of GetSplitParts: all four blocks must be square and of one size, and SE is resized
    ''' to twice that size.
    ''' </summary>
    Public Shared Sub GetMatrixFromParts(ByRef SE As ComplexMatrix, ByVal SE11 As ComplexMatrix, ByVal SE12 As ComplexMatrix, ByVal SE21 As ComplexMatrix, ByVal SE22 As ComplexMatrix)
        Dim PortDim As Integer = SE11.NRows
        If Not (SE11.NRows = PortDim) Or Not (SE21.NRows = PortDim) Or Not (SE12.NRows = PortDim) Or Not (SE22.NRows = PortDim) Then
            Throw New System.ApplicationException("Complex_Number_Class in GetMatrixFromParts: Matrices do not have equal dimensions.")
        ElseIf Not (SE11.NCols = PortDim) Or Not (SE21.NCols = PortDim) Or Not (SE12.NCols = PortDim) Or Not (SE22.NCols = PortDim) Then
            Throw New System.ApplicationException("Complex_Number_Class in GetMatrixFromParts: Matrices not square.")
        Else
            SE.ReDimension(2 * PortDim, 2 * PortDim)
            For col = 1 To PortDim
                For row = 1 To PortDim
                    SE(row, col) = SE11(row, col)
                    SE(row, col + PortDim) = SE12(row, col)
                    SE(row + PortDim, col) = SE21(row, col)
                    SE(row + PortDim, col + PortDim) = SE22(row, col)
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Keeps only the off-diagonal, port-to-port entries of each block and replaces the diagonals
    ''' with an ideal through: 0 in SE11 and SE22, 1 in SE12 and SE21.
    ''' </summary>
    Public Shared Sub GetCouplingTerms(ByVal SE As ComplexMatrix, ByRef SE11 As ComplexMatrix, ByRef SE12 As ComplexMatrix, ByRef SE21 As ComplexMatrix, ByRef SE22 As ComplexMatrix)
        GetSplitParts(SE, SE11, SE12, SE21, SE22)
        ' Assigns the SEij terms.
        For rowcount = 1 To SE11.NRows
            SE11(rowcount, rowcount) = toComplex(0.0#, 0.0#)
            SE12(rowcount, rowcount) = toComplex(1.0#, 0.0#)
            SE21(rowcount, rowcount) = toComplex(1.0#, 0.0#)
            SE22(rowcount, rowcount) = toComplex(0.0#, 0.0#)
        Next
    End Sub

    ''' <summary>
    ''' Keeps only the diagonal entries of each block and zeroes all others, so each port is handled
    ''' by its own error terms alone.
    ''' </summary>
    Public Shared Sub GetErrorBoxes(ByVal SE As ComplexMatrix, ByRef SE11 As ComplexMatrix, ByRef SE12 As ComplexMatrix, ByRef SE21 As ComplexMatrix, ByRef SE22 As ComplexMatrix)
        GetSplitParts(SE, SE11, SE12, SE21, SE22)
        ' Assigns the SEij terms.
        For rowcount = 1 To SE11.NRows
            For colcount = 1 To SE11.NRows
                If rowcount <> colcount Then
                    SE11(rowcount, colcount) = toComplex(0.0#, 0.0#)
                    SE12(rowcount, colcount) = toComplex(0.0#, 0.0#)
                    SE21(rowcount, colcount) = toComplex(0.0#, 0.0#)
                    SE22(rowcount, colcount) = toComplex(0.0#, 0.0#)
                End If
            Next
        Next
    End Sub


    ''' <summary>
    ''' Forward model: returns SE11 + SE12 * (SDUT^-1 - SE22)^-1 * SE21, which is the formula above
    ''' rewritten around the inverse of SDUT.
    ''' </summary>
    Private Function ExtractSraw(ByVal SE As ComplexMatrix, ByVal SDUT As ComplexMatrix) As ComplexMatrix
        ' The measured S-parameters are related to the DUT S parameter by:
        ' SFU = SE11 + SE12*SDUT*((I-SDUT*SE22)^-1)*SE21.

        Dim SE11 As New ComplexMatrix(2, 2)
        Dim SE21 As New ComplexMatrix(2, 2)
        Dim SE12 As New ComplexMatrix(2, 2)
        Dim SE22 As New ComplexMatrix(2, 2)
        GetSplitParts(SE, SE11, SE12, SE21, SE22)

        Dim NPorts As Integer = SE11.NRows
        Dim InvSDUT As New ComplexMatrix(NPorts, NPorts)
        Dim Denominator As New ComplexMatrix(NPorts, NPorts)
        ' Only the top-left 2x2 determinant of SDUT is tested. When it is zero, SDUT takes the
        ' place of the bracket, which is the bracket's value when SE22 is zero.
        If Abs(SDUT(1, 1) * SDUT(2, 2) - SDUT(2, 1) * SDUT(1, 2)) > 0.0# Then
            InvSDUT = (SDUT ^ -1) - SE22
            Denominator = InvSDUT ^ -1
        Else
            Denominator.Fill(SDUT)
        End If
        Return (SE12 * Denominator * SE21 + SE11)

    End Function

    ''' <summary>
    ''' Two-tier forward model: applies the coupling-only blocks to SDUT first and the diagonal
    ''' error boxes second, with the same determinant test and fallback as ExtractSraw at each tier.
    ''' </summary>
    Private Function ExtractSrawInt(ByVal SE As ComplexMatrix, ByVal SDUT As ComplexMatrix) As ComplexMatrix
        ' The measured S-parameters are related to the DUT S parameter by:
        ' SFU = SE11 + SE12*SDUT*((I-SDUT*SE22)^-1)*SE21.
        Dim CouplingSE11 As New ComplexMatrix(2, 2)
        Dim CouplingSE21 As New ComplexMatrix(2, 2)
        Dim CouplingSE12 As New ComplexMatrix(2, 2)
        Dim CouplingSE22 As New ComplexMatrix(2, 2)
        GetCouplingTerms(SE, CouplingSE11, CouplingSE12, CouplingSE21, CouplingSE22)

        Dim NPorts As Integer = CouplingSE11.NRows
        Dim InvSDUT As New ComplexMatrix(NPorts, NPorts)
        Dim Denominator As New ComplexMatrix(NPorts, NPorts)
        If Abs(SDUT(1, 1) * SDUT(2, 2) - SDUT(2, 1) * SDUT(1, 2)) > 0.0# Then
            InvSDUT = (SDUT ^ -1) - CouplingSE22
            Denominator = InvSDUT ^ -1
        Else
            Denominator.Fill(SDUT)
        End If
        Dim CorrectedSDUT As New ComplexMatrix(NPorts, NPorts)
        CorrectedSDUT = CouplingSE12 * Denominator * CouplingSE21 + CouplingSE11
        ' Now extract the Actual Errors.

        GetErrorBoxes(SE, CouplingSE11, CouplingSE12, CouplingSE21, CouplingSE22)

        If Abs(CorrectedSDUT(1, 1) * CorrectedSDUT(2, 2) - CorrectedSDUT(2, 1) * CorrectedSDUT(1, 2)) > 0.0# Then
            InvSDUT = (CorrectedSDUT ^ -1) - CouplingSE22
            Denominator = InvSDUT ^ -1
        Else
            Denominator.Fill(CorrectedSDUT)
        End If
        CorrectedSDUT = CouplingSE12 * Denominator * CouplingSE21 + CouplingSE11
        Return CorrectedSDUT
    End Function

    ''' <summary>
    ''' Plots each complex pair in dB against the frequency column, and saves the plot to FileName
    ''' instead of showing it when a name is given.
    ''' </summary>
    Public Sub PlotdB(Optional ByVal Title As String = "", Optional ByVal FileName As String = Nothing)
        Dim XMin = 0.0#
        Dim XMax = 0.0#
        If Element(1, 1) < 10.0# Then XMin = Element(NRows, 1)
        If XMin = 110.0# Then XMax = 10.0#

        If (NPorts > 0) And (DataType = (".s" & NPorts.ToString & "p")) Then
            Dim Plot1 As New Plot("Frequency (GHz)", "Scattering-Parameter Magnitude (dB)", Title, False, XMin, XMax)
            For icount = 1 To NPorts()
                For jcount = 1 To NPorts
                    Dim CurveName = "S" + icount.ToString + jcount.ToString
                    ' For 2-ports the stored order is by column, so the row-order index below
                    ' points to S21 when icount = 1 and jcount = 2; the label is swapped to match.
                    If (NPorts = 2) And icount <> jcount Then CurveName = "S" + jcount.ToString + icount.ToString
                    Dim DummyMatrix As New RealMatrix(NRows, 1)
                    ' Row-order column of S(icount, jcount); for a 3-port, S23 is at 2 + 2*1*3 +
                    ' 2*2 = 12.
                    Dim index = 2 + 2 * (icount - 1) * NPorts + 2 * (jcount - 1)
                    ' Convert from Real/Imag to Real/Degrees.
                    DummyMatrix = dB(CType(Vector(index), ComplexMatrix) + toComplex(0.0#, 1.0#) * Vector(index + 1))
                    Plot1.AddCurve(Vector(1), DummyMatrix, CurveName, -1, -1, False, True)
                Next
            Next
            If FileName Is Nothing Then
                Plot1.Show()
            Else
                Plot1.SaveToFile(FileName)
            End If
        Else ' Change none s-param matrices so that they format any column with an even number of columns as a real vector and a following column as imaginary vector.
            Dim Plot1 As New Plot("Frequency (GHz)", "Magnitude (dB)", Title, False, XMin, XMax)
            ' Tables that are not S-data are read as Re/Im pairs starting at column 2. The width
            ' needs to be odd, because with an even width the last pair would read column NCols +
            ' 1.
            For index = 2 To NCols Step 2
                Dim Name = "Column " & (index / 2).ToString()
                Dim DummyMatrix As New RealMatrix(NRows, 1)
                ' Convert from Real/Imag to Real/Degrees.
                DummyMatrix = dB(CType(Vector(index), ComplexMatrix) + toComplex(0.0#, 1.0#) * Vector(index + 1))
                Plot1.AddCurve(Vector(1), DummyMatrix, Name, -1, -1, False, True)
            Next
            If FileName Is Nothing Then
                Plot1.Show()
            Else
                Plot1.SaveToFile(FileName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same curves and layout rules as PlotdB, but each pair is turned into a phase by Phase.
    ''' </summary>
    Public Sub PlotPhase(Optional ByVal Title As String = "", Optional ByVal FileName As String = Nothing)
        Dim XMin = 0.0#
        Dim XMax = 0.0#
        If Element(1, 1) < 10.0# Then XMin = Element(NRows, 1)
        If XMin = 110.0# Then XMax = 10.0#

        If (NPorts > 0) And (DataType = (".s" & NPorts.ToString & "p")) Then
            Dim Plot1 As New Plot("Frequency (GHz)", "Scattering-Parameter  Phase (degrees)", Title, False, XMin, XMax)
            For icount = 1 To NPorts()
                For jcount = 1 To NPorts
                    Dim CurveName = "S" + icount.ToString + jcount.ToString
                    If (NPorts = 2) And icount <> jcount Then CurveName = "S" + jcount.ToString + icount.ToString
                    Dim DummyMatrix As New RealMatrix(NRows, 1)
                    Dim index = 2 + 2 * (icount - 1) * NPorts + 2 * (jcount - 1)
                    ' Convert from Real/Imag to Real/Degrees.
                    DummyMatrix = Phase(CType(Vector(index), ComplexMatrix) + toComplex(0.0#, 1.0#) * Vector(index + 1))
                    Plot1.AddCurve(Vector(1), DummyMatrix, CurveName, -1, -1, False, True)
                Next
            Next
            If FileName Is Nothing Then
                Plot1.Show()
            Else
                Plot1.SaveToFile(FileName)
            End If
        Else ' Change none s-param matrices so that they format any column with an even number of columns as a real vector and a following column as imaginary vector.
            Dim Plot1 As New Plot("Frequency (GHz)", " Phase (degrees)", Title, False, XMin, XMax)
            ' Same odd-width requirement as in PlotdB.
            For index = 2 To NCols Step 2
                Dim Name = "Column " & (index / 2).ToString()
                Dim DummyMatrix As New RealMatrix(NRows, 1)
                ' Convert from Real/Imag to Real/Degrees.
                DummyMatrix = Phase(CType(Vector(index), ComplexMatrix) + toComplex(0.0#, 1.0#) * Vector(index + 1))
                Plot1.AddCurve(Vector(1), DummyMatrix, Name, -1, -1, False, True)
            Next
            If FileName Is Nothing Then
                Plot1.Show()
            Else
                Plot1.SaveToFile(FileName)
            End If
        End If
    End Sub

End Structure 'RealMatrix
