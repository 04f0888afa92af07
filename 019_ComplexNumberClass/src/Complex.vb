''' <summary>
''' A complex number. Functions of complex numbers are in modComplexFunctions.
''' </summary>
<Serializable()> Public Structure Complex
    ''' <summary>
    ''' Both parts default to zero, so an unset Complex, such as a fresh element of a ComplexMatrix
    ''' array, is 0+0i.
    ''' </summary>
    Private myRe As Double
    Private myIm As Double

    Public Sub New(ByVal Re As Double, ByVal Im As Double)
        myRe = Re
        myIm = Im
    End Sub

    Public ReadOnly Property Re() As Double
        Get
            Return myRe
        End Get
    End Property

    Public ReadOnly Property Im() As Double
        Get
            Return myIm
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return modComplexFunctions.Format(Me)
    End Function

    ''' <summary>
    ''' Because this conversion is widening, a Double can stand wherever a Complex is expected.
    ''' ComplexMatrix's 1 / C1 relies on this: the 1 becomes 1+0i.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal R As Double) As Complex
        Return New Complex(R, 0)
    End Operator

    Public Shared Operator +(ByVal z1 As Complex, ByVal z2 As Complex) As Complex
        Return New Complex(z1.myRe + z2.myRe, z1.myIm + z2.myIm)
    End Operator

    Public Shared Operator -(ByVal z1 As Complex, ByVal z2 As Complex) As Complex
        Return New Complex(z1.myRe - z2.myRe, z1.myIm - z2.myIm)
    End Operator

    Public Shared Operator -(ByVal z As Complex) As Complex
        Return New Complex(-z.myRe, -z.myIm)
    End Operator

    Public Shared Operator *(ByVal z1 As Complex, ByVal z2 As Complex) As Complex
        ' (a+bi)(c+di) = (ac-bd) + (ad+bc)i. For example, (1+2i)(3+4i) gives 3-8 = -5 and 4+6 =
        ' 10, so -5+10i.
        Return New Complex(z1.myRe * z2.myRe - z1.myIm * z2.myIm, z1.myRe * z2.myIm + z1.myIm * z2.myRe)
    End Operator

    Public Shared Operator /(ByVal z1 As Complex, ByVal z2 As Complex) As Complex
        ' d is |z2| squared. A zero z2 makes d zero, and Double division then yields infinities or
        ' NaN rather than an exception.
        Dim d As Double = z2.myRe * z2.myRe + z2.myIm * z2.myIm
        ' This multiplies z1 by the conjugate of z2 and divides by d. For example, (1+2i)/(3+4i):
        ' d = 25, real part (3+8)/25 = 0.44, imaginary part (6-4)/25 = 0.08.
        Return New Complex((z1.myRe * z2.myRe + z1.myIm * z2.myIm) / d, (z1.myIm * z2.myRe - z1.myRe * z2.myIm) / d)
    End Operator

    Public Shared Operator ^(ByVal z1 As Complex, ByVal z2 As Complex) As Complex
        Return modComplexFunctions.Power(z1, z2)
    End Operator

    Public Shared Operator ^(ByVal z1 As Complex, ByVal z2 As Double) As Complex
        Return modComplexFunctions.Power(z1, z2)
    End Operator
End Structure
