''' <summary>
''' A matrix of complex numbers, 1-based like RealMatrix. Because the array is a reference inside a
''' structure, a plain copy shares its elements; Clone gives an independent array.
''' </summary>
<Serializable()> Public Structure ComplexMatrix
    Implements ICloneable
    ''' <summary>
    ''' Storage is zero-based while every public index is 1-based, so element (r, c) lives at
    ''' Carray(r-1, c-1). A default ComplexMatrix has no array, so NRows, NCols and indexing fail
    ''' until New or ReDimension has run.
    ''' </summary>
    Public Carray(,) As Complex

    Public Sub New(ByVal NRows As Integer, Optional ByVal NCols As Integer = 1)
        ' Unlike ReDimension, this does not check the sizes. Every element starts as 0+0i.
        ReDim Carray(NRows - 1, NCols - 1)
    End Sub

    Public Sub ReDimension(ByVal NRows As Integer, Optional ByVal NCols As Integer = 1)
        If NRows < 1 Or NCols < 1 Then
            Throw New System.ApplicationException("Invalid dimension for a complex matrix.")
        Else
            ' ReDim without Preserve discards the old contents, so every element becomes 0+0i.
            ReDim Carray(NRows - 1, NCols - 1)
        End If
    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' Retur starts as a copy of Me and still shares Carray. Replacing it with Carray.Clone
        ' separates the two, and because Complex is a structure, the cloned array holds its own
        ' element values.
        Dim Retur As ComplexMatrix = Me
        If Carray IsNot Nothing Then Retur.Carray = CType(Carray.Clone, Complex(,))
        Return Retur
    End Function

    Public Sub Fill(ByVal C As ComplexMatrix)
        ' The shape is taken from C, so Array.Copy lines the elements up position for position. C
        ' must already have an array.
        ReDim Carray(C.NRows - 1, C.NCols - 1)
        Array.Copy(C.Carray, Carray, C.Carray.Length)
    End Sub

    Public Sub Fill(ByVal C As Complex)
        ' This keeps the current shape and overwrites every element, so Carray must already exist.
        For j = 0 To Carray.GetLength(0) - 1
            For k = 0 To Carray.GetLength(1) - 1
                Carray(j, k) = C
            Next k
        Next j
    End Sub

    Public Sub Fill(ByVal R As Double)
        Fill(New Complex(R, 0))
    End Sub

    Default Public Property Element(ByVal row As Integer, Optional ByVal col As Integer = 1) As Complex
        Get
            ' CheckBounds replaces the runtime's index error with an ApplicationException naming
            ' row or column. It rejects 0, which the zero-based array would otherwise accept.
            CheckBounds(row, col)
            Return Carray(row - 1, col - 1)
        End Get
        Set(ByVal value As Complex)
            CheckBounds(row, col)
            Carray(row - 1, col - 1) = value
        End Set
    End Property

    Private Sub CheckBounds(ByVal row As Integer, ByVal col As Integer)
        If row < 1 Or row > Carray.GetLength(0) Then
            Throw New System.ApplicationException("Row is out of bounds in complex matrix element.")
        ElseIf col < 1 Or col > Carray.GetLength(1) Then
            Throw New System.ApplicationException("Column is out of bounds in complex matrix element.")
        End If
    End Sub

    Public Property Re(ByVal row As Integer, Optional ByVal col As Integer = 1) As Double
        Get
            Return Element(row, col).Re
        End Get
        Set(ByVal value As Double)
            ' Complex has no setters, so the element is rebuilt with its imaginary part kept. The
            ' Im setter below does the same for the real part.
            Element(row, col) = New Complex(value, Element(row, col).Im)
        End Set
    End Property

    Public Property Im(ByVal row As Integer, Optional ByVal col As Integer = 1) As Double
        Get
            Return Element(row, col).Im
        End Get
        Set(ByVal value As Double)
            Element(row, col) = New Complex(Element(row, col).Re, value)
        End Set
    End Property

    Public ReadOnly Property NRows() As Integer
        Get
            Return Carray.GetLength(0)
        End Get
    End Property

    Public ReadOnly Property NCols() As Integer
        Get
            Return Carray.GetLength(1)
        End Get
    End Property

    ''' <summary>
    ''' The getter returns an n x 1 copy of column col; the setter copies value's first column in.
    ''' </summary>
    Public Property Vector(ByVal col As Integer) As ComplexMatrix
        Get
            ' The getter fills a new matrix, so changes to the returned column do not reach this
            ' matrix.
            Dim Retur As New ComplexMatrix(NRows, 1)
            For j = 1 To NRows
                Retur(j, 1) = Element(j, col)
            Next
            Return Retur
        End Get
        Set(ByVal value As ComplexMatrix)
            ' The loop runs over this matrix's rows, so value needs at least NRows rows or its own
            ' bounds check throws.
            For j = 1 To NRows
                Element(j, col) = value(j, 1)
            Next
        End Set
    End Property

    Public Property VectorRealPart(ByVal col As Integer) As RealMatrix
        Get
            Dim Retur As New RealMatrix(NRows, 1)
            For j = 1 To NRows
                Retur(j, 1) = Re(j, col)
            Next
            Return Retur
        End Get
        Set(ByVal value As RealMatrix)
            For j = 1 To NRows
                Re(j, col) = value(j, 1)
            Next
        End Set
    End Property

    Public Property VectorImagPart(ByVal col As Integer) As RealMatrix
        Get
            Dim Retur As New RealMatrix(NRows, 1)
            For j = 1 To NRows
                Retur(j, 1) = Im(j, col)
            Next
            Return Retur
        End Get
        Set(ByVal value As RealMatrix)
            For j = 1 To NRows
                Im(j, col) = value(j, 1)
            Next
        End Set
    End Property

    ' Type conversions: the real parts, in the same shape.
    Public Shared Narrowing Operator CType(ByVal C As ComplexMatrix) As RealMatrix
        ' The imaginary parts are dropped, which is why this conversion is narrowing and must be
        ' written as an explicit CType under Option Strict.
        Dim Retur As New RealMatrix(C.NRows, C.NCols)
        For j = 1 To C.NRows
            For k = 1 To C.NCols
                Retur(j, k) = C.Re(j, k)
            Next k
        Next j
        Return Retur
    End Operator

    Private Shared Sub CheckSameShape(ByVal C1 As ComplexMatrix, ByVal C2 As ComplexMatrix)
        If C1.NRows <> C2.NRows Or C1.NCols <> C2.NCols Then
            Throw New System.ApplicationException("Number of rows and columns of a complex array must be equal when adding or subtracting")
        End If
    End Sub

    Public Shared Operator +(ByVal C1 As ComplexMatrix, ByVal C2 As ComplexMatrix) As ComplexMatrix
        CheckSameShape(C1, C2)
        Dim Retur As New ComplexMatrix(C1.NRows, C1.NCols)
        For j = 1 To C1.NRows
            For k = 1 To C1.NCols
                Retur(j, k) = C1(j, k) + C2(j, k)
            Next k
        Next j
        Return Retur
    End Operator

    Public Shared Operator -(ByVal C1 As ComplexMatrix, ByVal C2 As ComplexMatrix) As ComplexMatrix
        CheckSameShape(C1, C2)
        Dim Retur As New ComplexMatrix(C1.NRows, C1.NCols)
        For j = 1 To C1.NRows
            For k = 1 To C1.NCols
                Retur(j, k) = C1(j, k) - C2(j, k)
            Next k
        Next j
        Return Retur
    End Operator

    Public Shared Operator -(ByVal C1 As ComplexMatrix) As ComplexMatrix
        ' Negation reuses the scalar product with -1 for each element.
        Return New Complex(-1, 0) * C1
    End Operator

    Public Shared Operator *(ByVal C1 As ComplexMatrix, ByVal C2 As ComplexMatrix) As ComplexMatrix
        If C1.NCols <> C2.NRows Then
            Throw New System.ApplicationException("Number of columns of first complex array must be equal number of rows of second complex array when multiplying")
        End If
        Dim Retur As New ComplexMatrix(C1.NRows, C2.NCols)
        Dim I As Complex
        For j = 1 To C1.NRows
            For k = 1 To C2.NCols
                I = New Complex(0, 0)
                For t = 1 To C1.NCols
                    I = I + C1(j, t) * C2(t, k)
                Next t
                Retur(j, k) = I
            Next k
        Next j
        Return Retur
    End Operator

    Public Shared Operator *(ByVal C1 As Complex, ByVal C2 As ComplexMatrix) As ComplexMatrix
        Dim Retur As New ComplexMatrix(C2.NRows, C2.NCols)
        For j = 1 To C2.NRows
            For k = 1 To C2.NCols
                Retur(j, k) = C1 * C2(j, k)
            Next k
        Next j
        Return Retur
    End Operator

    Public Shared Operator *(ByVal C2 As ComplexMatrix, ByVal C1 As Complex) As ComplexMatrix
        Return C1 * C2
    End Operator

    Public Shared Operator *(ByVal C1 As Double, ByVal C2 As ComplexMatrix) As ComplexMatrix
        Return New Complex(C1, 0) * C2
    End Operator

    Public Shared Operator *(ByVal C2 As ComplexMatrix, ByVal C1 As Double) As ComplexMatrix
        Return New Complex(C1, 0) * C2
    End Operator

    Public Shared Operator /(ByVal C2 As ComplexMatrix, ByVal C1 As Complex) As ComplexMatrix
        ' The 1 widens to 1+0i, and the reciprocal is computed once. A zero C1 gives infinities or
        ' NaN in every element.
        Return (1 / C1) * C2
    End Operator

    ''' <summary>
    ''' Powers of a square matrix; negative powers go through the inverse (LU decomposition).
    ''' </summary>
    Public Shared Operator ^(ByVal C As ComplexMatrix, ByVal Power As Integer) As ComplexMatrix
        If C.NRows <> C.NCols Then
            Throw New System.ApplicationException("Number of rows and columns of a complex array must be equal when taking a power")
        End If
        Dim Retur As New ComplexMatrix(C.NRows, C.NCols)
        ' Power 0 gives the identity: New leaves the off-diagonal elements at 0+0i, and only the
        ' diagonal is set.
        If Power = 0 Then
            For j = 1 To C.NRows
                Retur(j, j) = New Complex(1, 0)
            Next j
            Return Retur
        End If
        ' Base is cloned so that writing the inverse's columns into it leaves C unchanged.
        Dim Base As ComplexMatrix = CType(C.Clone, ComplexMatrix)
        If Power < 0 Then
            ' LU is a separate copy passed to LuDecompose with indx and det, and then reused for
            ' every column.
            Dim LU As ComplexMatrix = CType(C.Clone, ComplexMatrix)
            Dim indx(0 To C.NRows) As Integer
            Dim det As Double
            LuDecompose(LU, indx, det)
            Dim Column As New ComplexMatrix(C.NRows, 1)
            For j = 1 To C.NRows
                ' Column is reused across passes, so it is reset each time to the j-th unit
                ' vector. The result after LuBackSubstitute becomes column j of Base, which after
                ' the loop holds the inverse.
                Column.Fill(0.0#)
                Column(j, 1) = New Complex(1, 0)
                LuBackSubstitute(LU, indx, Column)
                Base.Vector(j) = Column
            Next j
        End If
        Retur = Base
        ' Base is multiplied in |Power|-1 more times. For example, Power -3 sets Base to the
        ' inverse and then multiplies twice, for j = 2 and j = 3. Power 1 returns the clone of C.
        ' Each product builds a new matrix, so Base itself is never changed.
        For j = 2 To Math.Abs(Power)
            Retur = Base * Retur
        Next j
        Return Retur
    End Operator
End Structure
