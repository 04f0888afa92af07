Option Explicit On

Imports System.Windows.Forms

''' <summary>
''' This namespace is used to organize the classes and modules for simplicity.
''' </summary>
''' <remarks></remarks>
''' <summary>
''' This module contains many function for complex numbers, matrices, etc.
''' </summary>
''' <remarks></remarks>
Public Module modComplexFunctions

    '''''''''''''''''''''''''''''''''''''''''''''' Objects''''''''''''''''''''''''
    ''' <summary>
    ''' The complex unit, j
    ''' </summary>
    Public ImaginaryUnit = New Complex(0, 1)
    ''' <summary>
    ''' The constant pi (3.14159...)
    ''' </summary>
    Public Pi As Double = Math.PI
    ''' <summary>
    ''' The constant e (2.71828...)
    ''' </summary>
    Public EulerNumber = New Complex(Math.E, 0)

    '''''''''''''''''''''''''''''''''' Trignometric/Hyperbolic functions of Complex Numbers ''''''''''''''''''''
    ''' <summary>
    ''' Returns the sin of the Complex or Real number input
    ''' </summary>
    ''' <param name="z">The input to be acted on by the function.</param>
    ''' <returns>a complex number</returns>
    ''' <remarks>Uses the time-identity sin(z)=(e^iz-e^-iz)/2i</remarks>
    Public Function Sin(ByVal z As Complex) As Complex
        ' Sin, Cos and every function built on them go through Exp, so they share its overflow
        ' once |Im z| passes about 709.78.
        Sin = (Exp(z * ImaginaryUnit) - Exp(-z * ImaginaryUnit)) / (2 * ImaginaryUnit)
    End Function

    ''' <summary>
    ''' Returns the sin of the Complex or Real number input
    ''' </summary>
    ''' <param name="z">The input to be acted on by the function.</param>
    ''' <returns>a complex number</returns>
    ''' <remarks>Uses the time-identity sin(z)=(e^iz-e^-iz)/2i</remarks>
    Public Function Sin(ByVal z As Double) As Complex
        Sin = (Exp(z * ImaginaryUnit) - Exp(-z * ImaginaryUnit)) / (2 * ImaginaryUnit)
    End Function

    ''' <summary>
    ''' Returns the cos of the Complex or Real number input
    ''' </summary>
    ''' <param name="z">The input to be acted on by the function.</param>
    ''' <returns>a complex number</returns>
    ''' <remarks>Uses the time-identity cos(z)=(e^iz+e^-iz)/2</remarks>
    Public Function Cos(ByVal z As Complex) As Complex
        Cos = (Exp(z * ImaginaryUnit) + Exp(-z * ImaginaryUnit)) / (2)
    End Function

    ''' <summary>
    ''' Returns the cos of the Complex or Real number input
    ''' </summary>
    ''' <param name="z">The input to be acted on by the function.</param>
    ''' <returns>a complex number</returns>
    ''' <remarks>Uses the time-identity cos(z)=(e^iz+e^-iz)/2</remarks>
    Public Function Cos(ByVal z As Double) As Complex
        Cos = (Exp(z * ImaginaryUnit) + Exp(-z * ImaginaryUnit)) / (2)
    End Function

    ''' <summary>
    ''' Returns the tan of the Complex or Real number input
    ''' </summary>
    ''' <param name="z">The input to be acted on by the function.</param>
    ''' <returns>a complex number</returns>
    ''' <remarks>Uses tan(z)=sin(z)/cos(z)</remarks>
    Public Function Tan(ByVal z As Complex) As Complex
        Tan = (Sin(z) / Cos(z))
    End Function

    ''' <summary>
    ''' Returns the tan of the Complex or Real number input
    ''' </summary>
    ''' <param name="z">The input to be acted on by the function.</param>
    ''' <returns>a complex number</returns>
    ''' <remarks>Uses the time-identity tan(z)=sin(z)/cos(z)</remarks>
    Public Function Tan(ByVal z As Double) As Complex
        Tan = (Sin(z) / Cos(z))
    End Function

    ''' <summary>
    ''' Returns the cot of the Complex or Real number input
    ''' </summary>
    ''' <param name="z">The input to be acted on by the function.</param>
    ''' <returns>a complex number</returns>
    ''' <remarks>Uses the time-identity cot(z)=cos(z)/sin(z)</remarks>
    Public Function Cot(ByVal z As Complex) As Complex
        ' Sin(0) is exactly 0 here because both Exp terms are 1, so Cot and Csc divide by zero at
        ' 0.
        Cot = (Cos(z) / Sin(z))
    End Function

    ''' <summary>
    ''' Returns the cot of the Complex or Real number input
    ''' </summary>
    ''' <param name="z">The input to be acted on by the function.</param>
    ''' <returns>a complex number</returns>
    ''' <remarks>Uses the time-identity cot(z)=cos(z)/sin(z)</remarks>
    Public Function Cot(ByVal z As Double) As Complex
        Cot = (Cos(z) / Sin(z))
    End Function

    ''' <summary>
    ''' Returns the sec of the Complex or Real number input
    ''' </summary>
    ''' <param name="z">The input to be acted on by the function.</param>
    ''' <returns>a complex number</returns>
    ''' <remarks>Uses the time-identity sec(z)=1/cos(z)</remarks>
    Public Function Sec(ByVal z As Complex) As Complex
        Sec = (1 / Cos(z))
    End Function

    ''' <summary>
    ''' Returns the sec of the Complex or Real number input
    ''' </summary>
    ''' <param name="z">The input to be acted on by the function.</param>
    ''' <returns>a complex number</returns>
    ''' <remarks>Uses the time-identity sec(z)=1/cos(z)</remarks>
    Public Function Sec(ByVal z As Double) As Complex
        Sec = (1 / Cos(z))
    End Function

    ''' <summary>
    ''' Returns the csc of the Complex or Real number input
    ''' </summary>
    ''' <param name="z">The input to be acted on by the function.</param>
    ''' <returns>a complex number</returns>
    ''' <remarks>Uses the time-identity csc(z)=1/sin(z)</remarks>
    Public Function Csc(ByVal z As Complex) As Complex
        Csc = (1 / Sin(z))
    End Function

    ''' <summary>
    ''' Returns the csc of the Complex or Real number input
    ''' </summary>
    ''' <param name="z">The input to be acted on by the function.</param>
    ''' <returns>a complex number</returns>
    ''' <remarks>Uses the time-identity csc(z)=1/sin(z)</remarks>
    Public Function Csc(ByVal z As Double) As Complex
        Csc = (1 / Sin(z))
    End Function

    ''' <summary>
    ''' Returns the "cis" of the Complex or Real number input
    ''' </summary>
    ''' <param name="z">The input to be acted on by the function.</param>
    ''' <returns>a complex number</returns>
    ''' <remarks>Uses the time-identity cis(z)=cos(z)+i*sin(z)</remarks>
    Public Function Cis(ByVal z As Complex) As Complex
        ' cis(z) equals Exp(i*z) for every z, real or complex.
        Cis = (Cos(z) + ImaginaryUnit * Sin(z))
    End Function

    ''' <summary>
    ''' Returns the "cis" of the Complex or Real number input
    ''' </summary>
    ''' <param name="z">The input to be acted on by the function.</param>
    ''' <returns>a complex number</returns>
    ''' <remarks>Uses the time-identity cis(z)=cos(z)+i*sin(z)</remarks>
    Public Function Cis(ByVal z As Double) As Complex
        Cis = (Cos(toComplexReal(z)) + ImaginaryUnit * Sin(toComplexReal(z)))
    End Function

    ''' <summary>
    ''' Return the inverse sin (arcsin) of z
    ''' </summary>
    ''' <param name="z">Value to be transformed. Function returns the complex value w such that z=sin(w)</param>
    ''' <returns>A complex number</returns>
    ''' <remarks> Uses w=arcsin(z)=-i*Ln(iz+sqrt(1-Sqr(z))), a multivalued function. </remarks>
    Public Function arcSin(ByVal z As Complex) As Complex
        ' The inverse functions below all go through Ln and so take its principal branch. Each
        ' returns one value of a multivalued function.
        arcSin = (-ImaginaryUnit * Ln(ImaginaryUnit * z + Sqrt(1 - z ^ 2)))
    End Function

    ''' <summary>
    ''' Return the inverse sin (arcsin) of z
    ''' </summary>
    ''' <param name="z">Value to be transformed. Function returns the complex value w such that z=sin(w)</param>
    ''' <returns>A complex number</returns>
    ''' <remarks> Uses w=arcsin(z)=-i*Ln(iz+sqrt(1-Sqr(z))), a multivalued function. </remarks>
    Public Function arcSin(ByVal z As Double) As Complex
        arcSin = (-ImaginaryUnit * Ln(ImaginaryUnit * z + Sqrt(1 - (z ^ 2))))
    End Function

    ''' <summary>
    ''' Return the inverse cosine (arccos) of z
    ''' </summary>
    ''' <param name="z">Value to be transformed. Function returns the complex value w such that z=cos(w)</param>
    ''' <returns>A complex number</returns>
    ''' <remarks> Uses w=arccos(z)=-i*Ln(z+sqrt(Sqr(z)-1)), a multivalued function. </remarks>
    Public Function arcCos(ByVal z As Complex) As Complex
        arcCos = (-ImaginaryUnit * Ln(z + Sqrt(z ^ 2 - 1)))
    End Function

    ''' <summary>
    ''' Return the inverse cosine (arccos) of z
    ''' </summary>
    ''' <param name="z">Value to be transformed. Function returns the complex value w such that z=cos(w)</param>
    ''' <returns>A complex number</returns>
    ''' <remarks> Uses w=arccos(z)=-i*Ln(z+sqrt(Sqr(z)-1)), a multivalued function. </remarks>
    Public Function arcCos(ByVal z As Double) As Complex
        arcCos = (-ImaginaryUnit * Ln(z + Sqrt(z ^ 2 - 1)))
    End Function

    ''' <summary>
    ''' Return the inverse tan (arctan) of z
    ''' </summary>
    ''' <param name="z">Value to be transformed. Function returns the complex w such that z==tan(w)</param>
    ''' <returns>A complex number</returns>
    ''' <remarks> Uses w=arctan(z)=i/2*(Ln(1-iz)-Ln(1+iz)), a multivalued function. </remarks>
    Public Function arcTan(ByVal z As Complex) As Complex
        arcTan = (ImaginaryUnit / 2 * (Ln(1 - z * ImaginaryUnit) - Ln(1 + z * ImaginaryUnit)))
    End Function

    ''' <summary>
    ''' Return the inverse tan (arctan) of z
    ''' </summary>
    ''' <param name="z">Value to be transformed. Function returns the complex w such that z==tan(w)</param>
    ''' <returns>A complex number</returns>
    ''' <remarks> Uses w=arctan(z)=i/2*(Ln(1-iz)-Ln(1+iz)), a multivalued function. </remarks>
    Public Function arcTan(ByVal z As Double) As Complex
        arcTan = (ImaginaryUnit / 2 * (Ln(1 - z * ImaginaryUnit) - Ln(1 + z * ImaginaryUnit)))
    End Function

    ''' <summary>
    ''' Return the inverse the cotangent (arcot) of z
    ''' </summary>
    ''' <param name="z">Value to be transformed. Function returns the complex w such that z=cot(w)</param>
    ''' <returns>A complex number</returns>
    ''' <remarks> Uses w=arcot(z)=i/2*(Ln(1-i/z)-Ln(1+i/z)), a multivalued function. </remarks>
    Public Function arcCot(ByVal z As Complex) As Complex
        ' z must be non-zero, because i/z is formed first.
        arcCot = (ImaginaryUnit / 2 * (Ln(1 - ImaginaryUnit / z) - Ln(1 + ImaginaryUnit / z)))
    End Function
    ''' <summary>
    ''' Return the inverse the cotangent (arcot) of z
    ''' </summary>
    ''' <param name="z">Value to be transformed. Function returns the complex w such that z=cot(w)</param>
    ''' <returns>A complex number</returns>
    ''' <remarks> Uses w=arcot(z)=i/2*(Ln(1-i/z)-Ln(1+i/z)), a multivalued function. </remarks>
    Public Function arcCot(ByVal z As Double) As Complex
        arcCot = (ImaginaryUnit / 2 * (Ln(1 - ImaginaryUnit / z) - Ln(1 + ImaginaryUnit / z)))
    End Function

    ''' <summary>
    ''' Return the inverse of the secant (arcsec or asec) of z
    ''' </summary>
    ''' <param name="z">Value to be transformed. Function returns the complex value w such that z=sec(w)</param>
    ''' <returns>A complex number</returns>
    ''' <remarks> Uses w=arcsec(z)=pi/2+iLn(i/z+sqrt(Sqr(1-1/z^2))), a multivalued function. </remarks>
    Public Function arcSec(ByVal z As Complex) As Complex
        ' z = 0 is outside this formula because of i/z and 1/z^2.
        arcSec = (Pi / 2 + ImaginaryUnit * Ln(ImaginaryUnit / z + Sqrt(1 - 1 / z ^ 2)))
    End Function

    ''' <summary>
    ''' Return the inverse of the secant (arcsec or asec) of z
    ''' </summary>
    ''' <param name="z">Value to be transformed. Function returns the complex value w such that z=sec(w)</param>
    ''' <returns>A complex number</returns>
    ''' <remarks> Uses w=arcsec(z)=pi/2+iLn(i/z+sqrt(Sqr(1-1/z^2))), a multivalued function. </remarks>
    Public Function arcSec(ByVal z As Double) As Complex
        arcSec = (Pi / 2 + ImaginaryUnit * Ln(ImaginaryUnit / z + Sqrt(1 - 1 / z ^ 2)))
    End Function

    ''' <summary>
    ''' Return the inverse cosecant (arcsec or arccsc or acsc) of z
    ''' </summary>
    ''' <param name="z">Value to be transformed. Function returns the complex value w such that z=csc(w)</param>
    ''' <returns>A complex number</returns>
    ''' <remarks> Uses w=arccsc(z)=-i*Ln(i/z+sqrt(Sqr(1-1/z^2))), a multivalued function. </remarks>
    Public Function arcCsc(ByVal z As Complex) As Complex
        arcCsc = (-ImaginaryUnit * Ln(ImaginaryUnit / z + Sqrt(1 - 1 / z ^ 2)))
    End Function

    ''' <summary>
    ''' Return the inverse cosecant (arcsec or arccsc or acsc) of z
    ''' </summary>
    ''' <param name="z">Value to be transformed. Function returns the complex value w such that z=csc(w)</param>
    ''' <returns>A complex number</returns>
    ''' <remarks> Uses w=arccsc(z)=-i*Ln(i/z+sqrt(Sqr(1-1/z^2))), a multivalued function. </remarks>
    Public Function arcCsc(ByVal z As Double) As Complex
        arcCsc = (-ImaginaryUnit * Ln(ImaginaryUnit / z + Sqrt(1 - 1 / z ^ 2)))
    End Function
#Region "hyp"
    ''' <summary>
    ''' Return the value of the hyperbolic sin(z) of z
    ''' </summary>
    ''' <param name="z">Value to be transformed. </param>
    ''' <returns>A complex number</returns>
    ''' <remarks> Uses sinh(z)=(e^z-e^-z)/2</remarks>
    Public Function Sinh(ByVal z As Complex) As Complex
        Sinh = ((Exp(z) - Exp(-z)) / 2)
    End Function

    ''' <summary>
    ''' Return the value of the hyperbolic sin(z) of z
    ''' </summary>
    ''' <param name="z">Value to be transformed. </param>
    ''' <returns>A complex number</returns>
    ''' <remarks> Uses sinh(z)=(e^z-e^-z)/2</remarks>
    Public Function Sinh(ByVal z As Double) As Complex
        Sinh = ((Exp(toComplexReal(z)) - Exp(toComplexReal(-z))) / 2)
    End Function

    ''' <summary>
    ''' Return the value of the hyperbolic cos(z) of z
    ''' </summary>
    ''' <param name="z">Value to be transformed. </param>
    ''' <returns>A complex number</returns>
    ''' <remarks> Uses cosh(z)=(e^z+e^-z)/2</remarks>
    Public Function Cosh(ByVal z As Complex) As Complex
        Cosh = ((Exp(z) + Exp(-z)) / 2)
    End Function

    ''' <summary>
    ''' Return the value of the hyperbolic cos(z) of z
    ''' </summary>
    ''' <param name="z">Value to be transformed. </param>
    ''' <returns>A complex number</returns>
    ''' <remarks> Uses cosh(z)=(e^z+e^-z)/2</remarks>
    Public Function Cosh(ByVal z As Double) As Complex
        Cosh = ((Exp(toComplexReal(z)) + Exp(toComplexReal(-z))) / 2)
    End Function

    ''' <summary>
    ''' Return the value of the hyperbolic tan(z) of z
    ''' </summary>
    ''' <param name="z">Value to be transformed. </param>
    ''' <returns>A complex number</returns>
    ''' <remarks> Uses tanh(z)=sinh(z)/cosh(z)</remarks>
    Public Function Tanh(ByVal z As Complex) As Complex
        Tanh = (Sinh(z) / Cosh(z))
    End Function


    ''' <summary>
    ''' Return the value of the hyperbolic tan(z) of z
    ''' </summary>
    ''' <param name="z">Value to be transformed. </param>
    ''' <returns>A complex number</returns>
    ''' <remarks> Uses tanh(z)=sinh(z)/cosh(z)</remarks>
    Public Function Tanh(ByVal z As Double) As Complex
        Tanh = (Sinh(z) / Cosh(z))
    End Function

    ''' <summary>
    ''' Return the value of the hyperbolic cotangent(z) of z
    ''' </summary>
    ''' <param name="z">Value to be transformed. </param>
    ''' <returns>A complex number</returns>
    ''' <remarks> Uses coth(z)=cosh(z)/sinh(z)</remarks>
    Public Function Coth(ByVal z As Complex) As Complex
        Coth = (Cosh(z) / Sinh(z))
    End Function

    ''' <summary>
    ''' Return the value of the hyperbolic cotangent(z) of z
    ''' </summary>
    ''' <param name="z">Value to be transformed. </param>
    ''' <returns>A complex number</returns>
    ''' <remarks> Uses coth(z)=cosh(z)/sinh(z)</remarks>
    Public Function Coth(ByVal z As Double) As Complex
        Coth = (Cosh(z) / Sinh(z))
    End Function

    ''' <summary>
    ''' Return the value of the hyperbolic secant(z) of z
    ''' </summary>
    ''' <param name="z">Value to be transformed. </param>
    ''' <returns>A complex number</returns>
    ''' <remarks> Uses sech(z)=1/cosh(z)</remarks>
    Public Function Sech(ByVal z As Complex) As Complex
        Sech = (1 / Cosh(z))
    End Function

    ''' <summary>
    ''' Return the value of the hyperbolic secant(z) of z
    ''' </summary>
    ''' <param name="z">Value to be transformed. </param>
    ''' <returns>A complex number</returns>
    ''' <remarks> Uses sech(z)=1/cosh(z)</remarks>
    Public Function Sech(ByVal z As Double) As Complex
        Sech = (1 / Cosh(z))
    End Function

    ''' <summary>
    ''' Return the value of the hyperbolic cosecant(z) of z
    ''' </summary>
    ''' <param name="z">Value to be transformed. </param>
    ''' <returns>A complex number</returns>
    ''' <remarks> Uses csch(z)=1/sinh(z)</remarks>
    Public Function Csch(ByVal z As Complex) As Complex
        Csch = (1 / Sinh(z))
    End Function

    ''' <summary>
    ''' Return the value of the hyperbolic cosecant(z) of z
    ''' </summary>
    ''' <param name="z">Value to be transformed. </param>
    ''' <returns>A complex number</returns>
    ''' <remarks> Uses csch(z)=1/sinh(z)</remarks>
    Public Function Csch(ByVal z As Double) As Complex
        Csch = (1 / Sinh(z))
    End Function

    ''' <summary>
    ''' Return the inverse hyperbolic sin(z) of z
    ''' </summary>
    ''' <param name="z">Value to be transformed. Function returns the complex value w such that z==sinh(w)</param>
    ''' <returns>A complex number</returns>
    ''' <remarks> Uses arcsinh(z)=Ln(z+Sqrt(z^2+1)), a multivalued function</remarks>
    Public Function arcSinh(ByVal z As Complex) As Complex
        arcSinh = Ln(z + Sqrt(z * z + 1))
    End Function

    ''' <summary>
    ''' Return the inverse hyperbolic sin(z) of z
    ''' </summary>
    ''' <param name="z">Value to be transformed. Function returns the complex value w such that z==sinh(w)</param>
    ''' <returns>A complex number</returns>
    ''' <remarks> Uses arcsinh(z)=Ln(z+Sqrt(z^2+1)), a multivalued function</remarks>
    Public Function arcSinh(ByVal z As Double) As Complex
        arcSinh = Ln(z + Sqrt(z * z + 1))
    End Function

    ''' <summary>
    ''' Return the inverse hyperbolic cos(z) of z
    ''' </summary>
    ''' <param name="z">Value to be transformed. Function returns the complex value w such that z==cosh(w)</param>
    ''' <returns>A complex number</returns>
    ''' <remarks> Uses acosh(z)=Ln(z+Sqrt(z-1)*Sqrt(z+1)), a multivalued function</remarks>
    Public Function arcCosh(ByVal z As Complex) As Complex
        arcCosh = Ln(z + Sqrt(z - 1) * Sqrt(z + 1))
    End Function


    ''' <summary>
    ''' Return the inverse hyperbolic cos(z) of z
    ''' </summary>
    ''' <param name="z">Value to be transformed. Function returns the complex value w such that z==cosh(w)</param>
    ''' <returns>A complex number</returns>
    ''' <remarks> Uses acosh(z)=Ln(z+Sqrt(z-1)*Sqrt(z+1)), a multivalued function</remarks>
    Public Function arcCosh(ByVal z As Double) As Complex
        ' The product of two principal roots is used. For real z below 1 the result is imaginary,
        ' e.g. arcCosh(0.5) is about 1.047i.
        arcCosh = Ln(z + Sqrt(z - 1) * Sqrt(z + 1))
    End Function

    ''' <summary>
    ''' Return the inverse hyperbolic tan(z) of z
    ''' </summary>
    ''' <param name="z">Value to be transformed. Function returns the complex value w such that z==tanh(w)</param>
    ''' <returns>A complex number</returns>
    ''' <remarks> Uses atanh(z)=1/2*(Ln(1+z)-Ln(1-z)), a multivalued function</remarks>
    Public Function arcTanh(ByVal z As Complex) As Complex
        ' z = 1 or -1 makes one Ln argument zero, so the real part is infinite.
        arcTanh = 0.5 * (Ln(1 + z) - Ln(1 - z))
    End Function

    ''' <summary>
    ''' Return the inverse hyperbolic tan(z) of z
    ''' </summary>
    ''' <param name="z">Value to be transformed. Function returns the complex value w such that z==tanh(w)</param>
    ''' <returns>A complex number</returns>
    ''' <remarks> Uses atanh(z)=1/2*(Ln(1+z)-Ln(1-z)), a multivalued function</remarks>
    Public Function arcTanh(ByVal z As Double) As Complex
        ' With real z, 1 + z and 1 - z are Doubles and use the real Ln overload. z = 1 or -1 gives
        ' an infinite real part, and |z| > 1 gives an imaginary part of magnitude pi/2.
        arcTanh = 0.5 * (Ln(1 + z) - Ln(1 - z))
    End Function

    ''' <summary>
    ''' Return the inverse hyperbolic cotangent arccoth(z) of z
    ''' </summary>
    ''' <param name="z">Value to be transformed. Function returns the complex value w such that z==coth(w)</param>
    ''' <returns>A complex number</returns>
    ''' <remarks> Uses acoth(z)=1/2*(Ln(1+1/z)-Ln(1-1/z)), a multivalued function</remarks>
    Public Function arcCoth(ByVal z As Complex) As Complex
        arcCoth = 0.5 * (Ln(1 + 1 / z) - Ln(1 - 1 / z))
    End Function

    ''' <summary>
    ''' Return the inverse hyperbolic cotangent arccoth(z) of z
    ''' </summary>
    ''' <param name="z">Value to be transformed. Function returns the complex value w such that z==coth(w)</param>
    ''' <returns>A complex number</returns>
    ''' <remarks> Uses acoth(z)=1/2*(Ln(1+1/z)-Ln(1-1/z)), a multivalued function</remarks>
    Public Function arcCoth(ByVal z As Double) As Complex
        arcCoth = 0.5 * (Ln(1 + 1 / z) - Ln(1 - 1 / z))
    End Function

    ''' <summary>
    ''' Return the inverse hyperbolic secant asech(z) of z
    ''' </summary>
    ''' <param name="z">Value to be transformed. Function returns the complex value w such that z==sech(w)</param>
    ''' <returns>A complex number</returns>
    ''' <remarks> Uses asech(z)=Ln(Sqrt(1/z-1)*Sqrt(1+1/z)+1/z), a multivalued function</remarks>
    Public Function arcSech(ByVal z As Complex) As Complex
        arcSech = Ln(Sqrt(1 / z - 1) * Sqrt(1 + 1 / z) + 1 / z)
    End Function

    ''' <summary>
    ''' Return the inverse hyperbolic secant asech(z) of z
    ''' </summary>
    ''' <param name="z">Value to be transformed. Function returns the complex value w such that z==sech(w)</param>
    ''' <returns>A complex number</returns>
    ''' <remarks> Uses asech(z)=Ln(Sqrt(1/z-1)*Sqrt(1+1/z)+1/z), a multivalued function</remarks>
    Public Function arcSech(ByVal z As Double) As Complex
        arcSech = Ln(Sqrt(1 / z - 1) * Sqrt(1 + 1 / z) + 1 / z)
    End Function

    ''' <summary>
    ''' Return the inverse hyperbolic cosecant acsch(z) of z
    ''' </summary>
    ''' <param name="z">Value to be transformed. Function returns the complex value w such that z==csch(w)</param>
    ''' <returns>A complex number</returns>
    ''' <remarks> Uses acsch(z)=Ln(+1/z+SQRT((+1/z)^2+1)), a multivalued function</remarks>
    Public Function arcCsch(ByVal z As Complex) As Complex
        arcCsch = Ln(1 / z + Sqrt(1 + 1 / z ^ 2))
    End Function

    ''' <summary>
    ''' Return the inverse hyperbolic cosecant acsch(z) of z
    ''' </summary>
    ''' <param name="z">Value to be transformed. Function returns the complex value w such that z==csch(w)</param>
    ''' <returns>A complex number</returns>
    ''' <remarks> Uses acsch(z)=Ln(+1/z+SQRT((+1/z)^2+1)), a multivalued function</remarks>
    Public Function arcCsch(ByVal z As Double) As Complex
        arcCsch = Ln(1 / z + Sqrt(1 + 1 / z ^ 2))
    End Function

#End Region


    ''' <summary>
    ''' Return the overall logarithm of z.
    ''' </summary>
    ''' <param name="z">Complex number to be acted on.</param>
    ''' <returns>Complex number </returns>
    ''' <remarks>Uses Log(z)=Ln(Abs(z))+i*arg(z), where Arg is the principal value of the argument.</remarks>
    Public Function Ln(ByVal z As Complex) As Complex
        ' Principal branch: the imaginary part comes from Atan2 and lies in (-pi, pi]. Ln(0) has
        ' real part -Infinity. Components beyond about 1.3e154 overflow when squared, making the
        ' real part Infinity.
        Ln = New Complex(Math.Log((z.Re ^ 2 + z.Im ^ 2) ^ 0.5), Math.Atan2(z.Im, z.Re))
    End Function

    ''' <summary>
    ''' Return the overall logarithm of z.
    ''' </summary>
    ''' <param name="z">Complex number to be acted on.</param>
    ''' <returns>Complex number </returns>
    ''' <remarks>Uses Log(z)=Ln(Abs(z))+i*arg(z), where Arg is the principal value of the argument.</remarks>
    Public Function Ln(ByVal z As Double) As Complex
        ' A negative real gives imaginary part pi, e.g. Ln(-1) = (0, pi).
        Ln = New Complex(Math.Log((z ^ 2 + 0 ^ 2) ^ 0.5), Math.Atan2(0, z))
    End Function

    ''' <summary>
    ''' Return the value of e^z of the Real or Complex input
    ''' </summary>
    ''' <param name="z">Complex number to be acted on.</param>
    ''' <returns>Complex number e^z</returns>
    ''' <remarks>Uses the time-identity e^z=e^x(cos(y)+i sin(y))</remarks>
    Public Function Exp(ByVal z As Complex) As Complex
        ' Math.Exp overflows to Infinity for real parts above about 709.78. With a zero imaginary
        ' part, the second component Infinity*0 is then NaN.
        Exp = New Complex(Math.Exp(z.Re) * Math.Cos(z.Im), Math.Exp(z.Re) * Math.Sin(z.Im))
    End Function

    ''' <summary>
    ''' Return the square root of the complex number z
    ''' </summary>
    ''' <param name="z">Complex number to be acted on.</param>
    ''' <returns>Complex number sqrt(z)</returns>
    ''' <remarks>Uses sqrt(z)=z^0.5</remarks>
    Public Function Sqrt(ByVal z As Complex) As Complex
        Sqrt = (z ^ 0.5)
    End Function

    ''' <summary>
    ''' Return the square root of the complex number z
    ''' </summary>
    ''' <param name="z">Real number to be acted on.</param>
    ''' <returns>Complex number sqrt(z)</returns>
    ''' <remarks>Uses sqrt(z)=z^0.5</remarks>
    Public Function Sqrt(ByVal z As Double) As Complex
        Sqrt = (Power(z, 0.5))
    End Function

    ''' <summary>
    ''' Return the cubed root of the complex number z
    ''' </summary>
    ''' <param name="z">Complex number to be acted on.</param>
    ''' <returns>Complex number cubert(z)</returns>
    ''' <remarks>uses cubert(z)=z^(1/3)</remarks>
    Public Function Cubt(ByVal z As Complex) As Complex
        Cubt = (z ^ (1 / 3))
    End Function

    ''' <summary>
    ''' Return the cubed root of the complex number z
    ''' </summary>
    ''' <param name="z">Real number to be acted on.</param>
    ''' <returns>Complex number cubert(z)</returns>
    ''' <remarks>uses cubert(z)=z^(1/3)</remarks>
    Public Function Cubt(ByVal z As Double) As Complex
        Cubt = (Power(z, 1 / 3))
    End Function

    ''' <summary>
    ''' Return the z2-th root of z1
    ''' </summary>
    ''' <param name="z1">Number whose root is to be taken</param>
    ''' <param name="z2">Complex numbet to be acted on.</param>
    ''' <returns>Complex number z1^(1/z2)</returns>
    ''' <remarks>Uses nrooth(z1,z2)=z1^(1/z2)</remarks>
    Public Function Root(ByVal z1 As Complex, ByVal z2 As Complex) As Complex
        Root = (Power(z1, 1 / z2))
    End Function

    ''' <summary>
    ''' Return the z2-th root of z1
    ''' </summary>
    ''' <param name="z1">Number whose root is to be taken</param>
    ''' <param name="z2">Real number to be acted on.</param>
    ''' <returns>Complex number z1^(1/z2)</returns>
    ''' <remarks>Uses nrooth(z1,z2)=z1^(1/z2)</remarks>
    Public Function Root(ByVal z1 As Double, ByVal z2 As Complex) As Complex
        Root = (Power(toComplexReal(z1), 1 / z2))
    End Function

    ''' <summary>
    ''' Return the z2-th root of z1
    ''' </summary>
    ''' <param name="z1">Number whose root is to be taken</param>
    ''' <param name="z2">Complex number to be acted on.</param>
    ''' <returns>Complex number z1^(1/z2)</returns>
    ''' <remarks>Uses nrooth(z1,z2)=z1^(1/z2)</remarks>
    Public Function Root(ByVal z1 As Complex, ByVal z2 As Double) As Complex
        Root = (Power(z1, 1 / toComplexReal(z2)))
    End Function

    ''' <summary>
    ''' Return the z2-th root of z1
    ''' </summary>
    ''' <param name="z1">Number whose root is to be taken</param>
    ''' <param name="z2">Real number to be acted on.</param>
    ''' <returns>Complex number z1^(1/z2)</returns>
    ''' <remarks>Uses nrooth(z1,z2)=z1^(1/z2)</remarks>
    Public Function Root(ByVal z1 As Double, ByVal z2 As Double) As Complex
        Root = (Power(toComplexReal(z1), 1 / toComplexReal(z2)))
    End Function

    ''' <summary>
    ''' Return the value of z1^z2 where z1 and z2 are complex
    ''' </summary>
    ''' <param name="z1">Base of the exponent function</param>
    ''' <param name="z2">Power of the exponent function.</param>
    ''' <returns>Complex number</returns>
    ''' <remarks>Uses z1^z2=ExpLog(z1)*z2</remarks>
    Public Function Power(ByVal z1 As Complex, ByVal z2 As Complex) As Complex
        ' A zero base returns 0 for every exponent, including 0, before the Ln branch is reached.
        If z1.Re = 0 And z1.Im = 0 Then
            Power = New Complex(0, 0)
        ElseIf z2.Re = Math.Round(z2.Re) And z2.Re >= 0 And z2.Im = 0 Then  'Nonnegative integer
            Dim Product As Complex = New Complex(1, 0)
            If z2.Re = 0 Then
                Power = Product
            Else
                For k = 1 To z2.Re
                    Product = Product * z1
                Next
                Power = Product
            End If
        Else
            ' All other exponents, negative integers included, use the principal branch of Ln.
            ' Sqrt(-4.0) gives about 2i, and Cubt(-8.0) gives about 1 + 1.732i rather than -2.
            Power = Exp(z2 * Ln(z1))
        End If

    End Function

    ''' <summary>
    ''' Return the value of z1^z2 where z1 and z2 are complex
    ''' </summary>
    ''' <param name="z1">Base of the exponent function</param>
    ''' <param name="z2">Power of the exponent function.</param>
    ''' <returns>Complex number</returns>
    ''' <remarks></remarks>
    Public Function Power(ByVal z1 As Complex, ByVal z2 As Double) As Complex
        Power = Power(z1, toComplexReal(z2))
    End Function

    ''' <summary>
    ''' Return the value of z1^z2 where z1 and z2 are complex
    ''' </summary>
    ''' <param name="z1">Base of the exponent function</param>
    ''' <param name="z2">Power of the exponent function.</param>
    ''' <returns>Complex number</returns>
    ''' <remarks></remarks>
    Public Function Power(ByVal z1 As Double, ByVal z2 As Complex) As Complex
        Power = Power(toComplexReal(z1), z2)
    End Function

    ''' <summary>
    ''' Return the value of z1^z2 where z1 and z2 are reals
    ''' </summary>
    ''' <param name="z1">Base of the exponent function</param>
    ''' <param name="z2">Power of the exponent function.</param>
    ''' <returns>Complex number</returns>
    ''' <remarks></remarks>
    Public Function Power(ByVal z1 As Double, ByVal z2 As Double) As Complex
        Power = Power(toComplexReal(z1), toComplexReal(z2))
    End Function

    ''' <summary>
    ''' Return the base-10 logarithm of z
    ''' </summary>
    ''' <param name="z">Complex or real number to be acted on</param>
    ''' <returns>Complex number log10(z)</returns>
    ''' <remarks>Uses Log10(z)=Ln(z)/Ln(10) </remarks>
    Public Function Log(ByVal z As Complex) As Complex
        Log = (Ln(z) / Ln(10))
    End Function

    ''' <summary>
    ''' Return the base-10 logarithm of z
    ''' </summary>
    ''' <param name="z">Complex or real number to be acted on</param>
    ''' <returns>Complex number log10(z)</returns>
    ''' <remarks>Uses Log10(z)=Ln(z)/Ln(10) </remarks>
    Public Function Log(ByVal z As Double) As Complex
        Log = (Ln(toComplexReal(z)) / Ln(toComplexReal(10)))
    End Function

    ''' <summary>
    ''' Return the base-z2 logarithm of z1
    ''' </summary>
    ''' <param name="z1">base of the logarithm</param>
    ''' <param name="z2">number to be logged</param>
    ''' <returns>Complex number logb(z1,z2)</returns>
    ''' <remarks>Uses Logb(z1,z2)=Ln(z1)/Ln(z2)</remarks>
    Public Function Logb(ByVal z1 As Complex, ByVal z2 As Complex) As Complex
        Logb = (Ln(z1) / Ln(z2))
    End Function

    ''' <summary>
    ''' Return the base-z2 logarithm of z1
    ''' </summary>
    ''' <param name="z1">base of the logarithm</param>
    ''' <param name="z2">number to be logged</param>
    ''' <returns>>Complex number logb(z1,z2)</returns>
    ''' <remarks>Uses Logb(z1,z2)=Ln(z1)/Ln(z2)</remarks>
    Public Function Logb(ByVal z1 As Double, ByVal z2 As Complex) As Complex
        Logb = (Ln(toComplexReal(z1)) / Ln(z2))
    End Function

    ''' <summary>
    ''' Return the base-z2 logarithm of z1
    ''' </summary>
    ''' <param name="z1">base of the logarithm</param>
    ''' <param name="z2">number to be logged</param>
    ''' <returns>Complex number logb(z1,z2)</returns>
    ''' <remarks>Uses Logb(z1,z2)=Ln(z1)/Ln(z2)</remarks>
    Public Function Logb(ByVal z1 As Complex, ByVal z2 As Double) As Complex
        Logb = (Ln(z1) / Ln(toComplexReal(z2)))
    End Function

    ''' <summary>
    ''' Return the sign function of z
    ''' </summary>
    ''' <param name="z">Complex number to be acted on</param>
    ''' <returns>Complex number</returns>
    ''' <remarks>Uses sign(z)=z/abs(z)</remarks>
    Public Function Sgn(ByVal z As Complex) As Complex
        ' A zero input divides by zero.
        Sgn = (z / Abs(z))
    End Function

    ''' <summary>
    ''' Return the complex conjugate of z
    ''' </summary>
    ''' <param name="z">Complex number to be acted on.</param>
    ''' <returns>Complex number</returns>
    ''' <remarks></remarks>
    Public Function Conj(ByVal z As Complex) As Complex
        Conj = New Complex(z.Re, -z.Im)
    End Function

    ''' <summary>
    ''' Return the inverse of z
    ''' </summary>
    ''' <param name="z">Complex number to be acted on.</param>
    ''' <returns>Complex number</returns>
    ''' <remarks>Uses 1/z = (x-iy)/(x^2+y^2)</remarks>
    Public Function Inv(ByVal z As Complex) As Complex
        ' Example: Inv(3 + 4i) = (3 - 4i)/25 = 0.12 - 0.16i. z = 0 divides by zero.
        Inv = (z.Re - ImaginaryUnit * z.Im) / (z.Re ^ 2 + z.Im ^ 2)
    End Function

    ''' <summary>
    ''' Return the absolute value of z, |z|
    ''' </summary>
    ''' <param name="z">Complex number to be acted on.</param>
    ''' <returns>Real number</returns>
    ''' <remarks>Uses z*conj(z)=(x, y)(x, -y)=x^2+y^2=|z|^2</remarks>
    Public Function Abs(ByVal z As Complex) As Double
        Abs = (z.Re ^ 2 + z.Im ^ 2) ^ 0.5
    End Function

    ''' <summary>
    ''' Return the absolute value of z, |z|
    ''' </summary>
    ''' <param name="z">Real number to be acted on.</param>
    ''' <returns>Real number</returns>
    ''' <remarks>Uses z*conj(z)=(x, y)(x, -y)=x^2+y^2=|z|^2</remarks>
    Public Function Abs(ByVal z As Double) As Double
        Abs = Math.Abs(z)
    End Function

    ''' <summary>
    ''' Create a Complex object from Real and Imaginary parts
    ''' </summary>
    ''' <param name="x">Real part of the new Complex object</param>
    ''' <param name="y">iImaginary part of the new Complex object</param>
    ''' <returns>Complex object (x,y)</returns>
    ''' <remarks></remarks>
    Public Function toComplex(ByVal x As Double, ByVal y As Double) As Complex
        toComplex = New Complex(x, y)
    End Function

    ''' <summary>
    ''' Create a Complex object from a Real number
    ''' </summary>
    ''' <param name="x">Number to convert to Complex object</param>
    ''' <returns>Complex Object</returns>
    Public Function toComplexReal(ByVal x As Double) As Complex
        toComplexReal = New Complex(x, 0)
    End Function

    ''' <summary>
    ''' Return the "re" part of Complex Object
    ''' </summary>
    ''' <param name="z">Complex object to be acted on.</param>
    ''' <returns>Real number</returns>
    ''' <remarks></remarks>
    Public Function Re(ByVal z As Complex) As Double
        Re = z.Re
    End Function

    ''' <summary>
    ''' Return the "im" part of Complex Object
    ''' </summary>
    ''' <param name="z">Complex object to be acted on.</param>
    ''' <returns>Real number</returns>
    ''' <remarks></remarks>
    Public Function Im(ByVal z As Complex) As Double
        Im = z.Im
    End Function

    ''' <summary>
    ''' Convert the Complex to a string showing real and imaginary parts
    ''' </summary>
    ''' <param name="z">A complex number to be converted to a string.</param>
    ''' <param name="Decimals">The number of decimal places to the link </param>
    ''' <param name="Type"> Type of string to display: 1 = a+bi; 2 = (a,b)</param>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Public Function Format(ByVal z As Complex, Optional ByVal Decimals As Integer = 5, Optional ByVal Type As Integer = 1) As String

        Dim sign As String
        ' The sign is tested on the text, so a negative imaginary part supplies its own minus and
        ' only non-negative parts get a "+". Example: (1.5, -2) with 2 decimals gives 1.50-2.00i
        ' as Type 1 and (1.50,-2.00) as Type 2.
        If Not z.Im.ToString.StartsWith("-") Then
            sign = "+"
        Else
            sign = ""
        End If
        ' Ensure Decimals is between 0 and 14
        If Decimals >= 14 Then
            Decimals = 14
        End If
        If Decimals < 0 Then
            Decimals = 0
        End If

        ' Numbers use the current culture; with comma decimals Type 2 becomes (1,50,-2,00).
        Select Case Type
            Case 1
                Format = String.Format("{0:0." & StrDup(Decimals, "0") & "}{1}{2:0." & StrDup(Decimals, "0") & "}i", z.Re, sign, z.Im)
            Case 2
                Format = String.Format("({0:0." & StrDup(Decimals, "0") & "},{1:0." & StrDup(Decimals, "0") & "})", z.Re, z.Im)
            Case Else
                Return Nothing  'unknown Type was specified.
        End Select

    End Function

    ''' <summary>
    ''' Convert rectangular, a+bi, to polar magnitude|phase coordinates in radians
    ''' </summary>
    ''' <param name="z">Complex number to be convered</param>
    ''' <returns>String </returns>
    ''' <remarks></remarks>
    Public Function Rect2Polar(ByVal z As Complex) As String
        ' Atan2 gives the phase in (-pi, pi], so every quadrant keeps its direction.
        ' Numbers use the current culture.
        Rect2Polar = Math.Sqrt((z.Re ^ 2 + z.Im ^ 2)) & "|" & Math.Atan2(z.Im, z.Re)
    End Function


    ''' <summary>
    ''' Convert polar matrix, magnitude|phase in radians, to rectangular X+Yi format
    ''' </summary>
    ''' <param name="z">Complex value holding the magnitude as its real part and the phase as its imaginary part</param>
    ''' <returns>Complex number</returns>
    ''' <remarks></remarks>
    Public Function Polar2Rect(ByVal z As Complex) As Complex
        ' Example: (2, pi/2) gives about (0, 2).
        Polar2Rect = New Complex(z.Re * Math.Cos(z.Im), z.Re * Math.Sin(z.Im))
    End Function

    ''' <summary>
    ''' Complex conjugate of matrix
    ''' </summary>
    ''' <param name="A">Matrix to be acted on</param>
    ''' <returns>Complex matrix</returns>
    ''' <remarks>Same as command "conj(A)" in MATLAB</remarks>
    Public Function Conj(ByVal A As ComplexMatrix) As ComplexMatrix
        Dim TempMatrix = New ComplexMatrix(A.NRows, A.NCols)
        For ii As Integer = 1 To A.NRows
            For jj As Integer = 1 To A.NCols
                TempMatrix(ii, jj) = Conj(A(ii, jj))
            Next
        Next
        Conj = TempMatrix

    End Function

    ''' <summary>
    ''' Complex conjugate tranpose of matrix
    ''' </summary>
    ''' <param name="A">Matrix to be acted on</param>
    ''' <returns>Complex matrix</returns>
    ''' <remarks>Same as command "A'" in MATLAB</remarks>
    Public Function ConjTranspose(ByVal A As ComplexMatrix) As ComplexMatrix
        Dim TempMatrix = New ComplexMatrix(A.NCols, A.NRows)
        For ii As Integer = 1 To A.NRows
            For jj As Integer = 1 To A.NCols
                TempMatrix(jj, ii) = Conj(A(ii, jj))
            Next
        Next
        ConjTranspose = TempMatrix

    End Function

    ''' <summary>
    ''' Transpose tranpose of matrix
    ''' </summary>
    ''' <param name="A">Matrix to be acted on</param>
    ''' <returns>Complex matrix</returns>
    ''' <remarks>Same as command "A.'" in MATLAB</remarks>    
    Public Function Transpose(ByVal A As ComplexMatrix) As ComplexMatrix
        Dim TempMatrix = New ComplexMatrix(A.NCols, A.NRows)
        For ii As Integer = 1 To A.NRows
            For jj = 1 To A.NCols
                TempMatrix(jj, ii) = A(ii, jj)
            Next jj
        Next ii
        Transpose = TempMatrix
    End Function

    ''' <summary>
    ''' Transpose tranpose of matrix
    ''' </summary>
    ''' <param name="A">Matrix to be acted on</param>
    ''' <returns>Complex matrix</returns>
    ''' <remarks>Same as command "A.'" in MATLAB</remarks>
    Public Function Transpose(ByVal A As RealMatrix) As RealMatrix
        Dim TempMatrix = New RealMatrix(A.NCols, A.NRows, "")
        ' The DataType tag is copied only for square matrices; any other shape gets the empty tag.
        If A.NCols = A.NRows Then
            TempMatrix.DataType = A.DataType
        End If
        For ii As Integer = 1 To A.NRows
            For jj = 1 To A.NCols
                TempMatrix(jj, ii) = A(ii, jj)
            Next jj
        Next ii
        Transpose = TempMatrix
    End Function

    ''' <summary>
    ''' Trace of matrix
    ''' </summary>
    ''' <param name="A">Matrix to be acted on</param>
    ''' <returns>Complex matrix</returns>
    ''' <remarks>Same as command "Trace(A)" in MATLAB</remarks>
    Public Function Trace(ByVal A As ComplexMatrix) As Complex
        Trace = New Complex(0, 0)
        ' Sums A(ii, ii) for ii up to NRows, so A needs at least as many columns as rows.
        For ii As Integer = 1 To A.NRows
            Trace = Trace + A(ii, ii)
        Next
    End Function

    ''' <summary>
    ''' Trace of real matrix
    ''' </summary>
    ''' <param name="A">Matrix to be acted on</param>
    ''' <returns>double</returns>
    ''' <remarks>Same as command "Trace(A)" in MATLAB</remarks>
    Public Function Trace(ByVal A As RealMatrix) As Double
        Trace = 0
        For ii As Integer = 1 To A.NRows
            Trace = Trace + A(ii, ii)
        Next
    End Function

    ''' <summary>
    ''' Return the matrix Abs(A)
    ''' </summary>
    ''' <param name="A">Complex matrix to be acted on</param>
    ''' <returns>Real matrix</returns>
    ''' <remarks></remarks>
    Public Function Abs(ByVal A As ComplexMatrix) As RealMatrix
        Dim TempMatrix = New RealMatrix(A.NRows, A.NCols, "")
        For ii As Integer = 1 To A.NRows
            For jj As Integer = 1 To A.NCols
                TempMatrix(ii, jj) = Abs(A(ii, jj))
            Next jj
        Next ii
        Abs = TempMatrix
    End Function

    ''' <summary>
    ''' Return the matrix Abs(A)
    ''' </summary>
    ''' <param name="A">Real matrix to be acted on</param>
    ''' <returns>Real matrix</returns>
    ''' <remarks></remarks>
    Public Function Abs(ByVal A As RealMatrix) As RealMatrix
        Dim TempMatrix = New RealMatrix(A.NRows, A.NCols, "")
        For ii As Integer = 1 To A.NRows
            For jj As Integer = 1 To A.NCols
                TempMatrix(ii, jj) = Abs(A(ii, jj))
            Next jj
        Next ii
        Abs = TempMatrix
    End Function

    ''' <summary>
    ''' Multiply complex matrices A and B element by element to get matrix C_kl=A_kl*B_kl
    ''' </summary>
    ''' <param name="A">Complex matrix to be acted on</param>
    ''' <param name="B">Complex matrix to be acted on</param>
    ''' <returns>Complex matrix</returns>
    ''' <remarks>Same as command "A.*B" in MATLAB</remarks>
    Function MultiplyElementByElement(ByVal A As ComplexMatrix, ByVal B As ComplexMatrix) As ComplexMatrix
        Dim TempMatrix = New ComplexMatrix(A.NRows, A.NCols)
        If Not (A.NCols = B.NCols) Or Not (A.NRows = B.NRows) Then
            Throw New System.ApplicationException("The number of rows and columns must agree when multiplying element by element")
        End If

        For ii As Integer = 1 To A.NRows
            For jj As Integer = 1 To A.NCols
                TempMatrix(ii, jj) = A(ii, jj) * B(ii, jj)
            Next jj
        Next ii
        MultiplyElementByElement = TempMatrix

    End Function

    ''' <summary>
    ''' Multiply real matrices A and B element by element to get matrix C_kl=A_kl*B_kl
    ''' </summary>
    ''' <param name="A">Real matrix to be acted on</param>
    ''' <param name="B">Real matrix to be acted on</param>
    ''' <returns>Real matrix</returns>
    ''' <remarks>Same as command "A.*B" in MATLAB</remarks>
    Function MultiplyElementByElement(ByVal A As RealMatrix, ByVal B As RealMatrix) As RealMatrix
        ' The result takes A's DataType tag.
        Dim TempMatrix = New RealMatrix(A.NRows, A.NCols, A.DataType)
        If Not (A.NCols = B.NCols) Or Not (A.NRows = B.NRows) Then
            Throw New System.ApplicationException("The number of rows and columns must agree when multiplying element by element")
        End If

        For ii As Integer = 1 To A.NRows
            For jj As Integer = 1 To A.NCols
                TempMatrix(ii, jj) = A(ii, jj) * B(ii, jj)
            Next jj
        Next ii
        MultiplyElementByElement = TempMatrix

    End Function

    ''' <summary>
    ''' Divide Complex matrices A and B element by element to get matrix C_kl=A_kl/B_kl
    ''' </summary>
    ''' <param name="A">Complex matrix to be acted on</param>
    ''' <param name="B">Complex matrix to be acted on</param>
    ''' <returns>Complex matrix</returns>
    ''' <remarks>Same as command "A./B" in MATLAB</remarks>
    Function DivideElementByElement(ByVal A As ComplexMatrix, ByVal B As ComplexMatrix) As ComplexMatrix
        Dim TempMatrix = New ComplexMatrix(A.NRows, A.NCols)
        If Not (A.NCols = B.NCols) Or Not (A.NRows = B.NRows) Then
            Throw New System.ApplicationException("The number of rows and columns must agree when multiplying element by element")
        End If

        For ii As Integer = 1 To A.NRows
            For jj As Integer = 1 To A.NCols
                TempMatrix(ii, jj) = A(ii, jj) / B(ii, jj)
            Next jj
        Next ii
        DivideElementByElement = TempMatrix
    End Function

    ''' <summary>
    ''' Divide real matrices A and B element by element to get matrix C_kl=A_kl/B_kl
    ''' </summary>
    ''' <param name="A">real matrix to be acted on</param>
    ''' <param name="B">real matrix to be acted on</param>
    ''' <returns>Real matrix</returns>
    ''' <remarks>Same as command "A./B" in MATLAB</remarks>
    Function DivideElementByElement(ByVal A As RealMatrix, ByVal B As RealMatrix) As RealMatrix
        Dim TempMatrix = New RealMatrix(A.NRows, A.NCols, A.DataType)
        If Not (A.NCols = B.NCols) Or Not (A.NRows = B.NRows) Then
            Throw New System.ApplicationException("The number of rows and columns must agree when multiplying element by element")
        End If

        For ii As Integer = 1 To A.NRows
            For jj As Integer = 1 To A.NCols
                ' Double division: a zero in B gives +/- Infinity, or NaN for 0/0.
                TempMatrix(ii, jj) = A(ii, jj) / B(ii, jj)
            Next jj
        Next ii
        DivideElementByElement = TempMatrix
    End Function

    ''' <summary>
    ''' Return the Matrix 10*Log10(Re{A}.*Re{A}+Im{A}.*Im{A})
    ''' </summary>
    ''' <param name="A">Complex matrix to be acted on</param>
    ''' <returns>Real matrix</returns>
    ''' <remarks></remarks>
    Public Function dB(ByVal A As ComplexMatrix) As RealMatrix
        Dim TempMatrix = New RealMatrix(A.NRows, A.NCols, "")
        For ii As Integer = 1 To A.NRows
            For jj As Integer = 1 To A.NCols
                ' 10*Log10(|a|^2) equals 20*Log10(|a|), so 0.5 gives -6.02 dB and a zero entry
                ' gives -Infinity.
                TempMatrix(ii, jj) = 10 * Math.Log10(A.Re(ii, jj) * A.Re(ii, jj) + A.Im(ii, jj) * A.Im(ii, jj))
            Next jj
        Next ii
        dB = TempMatrix
    End Function

    ''' <summary>
    ''' Return the Matrix 10*Log10(A.*A)
    ''' </summary>
    ''' <param name="A">Real matrix to be acted on</param>
    ''' <returns>Real matrix</returns>
    ''' <remarks></remarks>
    Public Function dB(ByVal A As RealMatrix) As RealMatrix
        Dim TempMatrix = New RealMatrix(A.NRows, A.NCols, "")
        For ii As Integer = 1 To A.NRows
            For jj As Integer = 1 To A.NCols
                ' Squaring drops the sign, so -0.5 and 0.5 both give -6.02 dB.
                TempMatrix(ii, jj) = 10 * Math.Log10(A(ii, jj) * A(ii, jj))
            Next jj
        Next ii
        dB = TempMatrix
    End Function


    ''' <summary>
    ''' RandomNumber Generator, Normal distribution.
    ''' </summary>
    ''' <returns>Double</returns>
    ''' <remarks></remarks>
    Public Function NormalRandom() As Double
        Dim sx, sy, s As Double
        ' s starts at 0, so the body always runs at least once. Points outside the unit circle or
        ' at its centre are rejected, since s = 0 would make Log(s)/s undefined.
        While s >= 1 Or s = 0
            sx = Rnd()
            sy = Rnd()
            sx = 2 * sx - 1
            sy = 2 * sy - 1
            s = sx * sx + sy * sy
        End While
        ' Polar method: sqrt(-2*ln(s)/s)*sx is a standard normal deviate with mean 0 and variance
        ' 1. Rnd is the VB generator, so Randomize controls its seed.
        NormalRandom = (Math.Sqrt(-2.0# * Math.Log(s) / s)) * sx

    End Function

    ' Fourier Transform functions

    ''' <summary>
    ''' Return the argument in Radians of the complex matrix A
    ''' </summary>
    ''' <param name="A">Complex matrix to be acted on</param>
    ''' <returns>Real matrix in units of Radians</returns>
    ''' <remarks>This gives the principles value of the argument, and includes arg(0)=0.  Its extension on the complex plane is multiple-valued at the origin.  </remarks>
    Public Function Arg(ByVal A As ComplexMatrix) As RealMatrix
        Dim TempMatrix = New RealMatrix(A.NRows, A.NCols, "")
        For ii As Integer = 1 To A.NRows
            For jj As Integer = 1 To A.NCols
                TempMatrix(ii, jj) = Math.Atan2(A.Im(ii, jj), A.Re(ii, jj))
            Next jj
        Next ii
        Arg = TempMatrix
    End Function

    ''' <summary>
    ''' Return the argument in Radians of the complex number A
    ''' </summary>
    ''' <param name="A">Complex number to be acted on</param>
    ''' <returns>double in units of Radians</returns>
    ''' <remarks>This gives the principles value of the argument, and includes arg(0)=0.  Its extension on the complex plane is multiple-valued at the origin.  </remarks>
    Public Function Arg(ByVal A As Complex) As Double
        Return Math.Atan2(Im(A), Re(A))
    End Function

    ''' <summary>
    ''' Return the phase in degrees of the complex matrix A
    ''' </summary>
    ''' <param name="A">Complex matrix to be acted on</param>
    ''' <returns>Real matrix in units of degrees</returns>
    ''' <remarks>This gives the principles value of the phase, and includes Phase(0)=0.  Its extension on the complex plane is direction-dependent, and multiple valued at the origin.</remarks>
    Public Function Phase(ByVal A As ComplexMatrix) As RealMatrix
        Dim TempMatrix = New RealMatrix(A.NRows, A.NCols, "")
        For ii As Integer = 1 To A.NRows
            For jj As Integer = 1 To A.NCols
                TempMatrix(ii, jj) = 180 * Math.Atan2(A.Im(ii, jj), A.Re(ii, jj)) / Math.PI
            Next jj
        Next ii
        Phase = TempMatrix
    End Function

    ''' <summary>
    ''' Return the phase in degrees of the complex number A
    ''' </summary>
    ''' <param name="A">Complex number to be acted on</param>
    ''' <returns>real number</returns>
    ''' <remarks>This gives the principles value of the phase, and includes Phase(0)=0. </remarks>
    Public Function Phase(ByVal A As Complex) As Double
        Return 180 * Math.Atan2(Im(A), Re(A)) / Math.PI
    End Function

    ''' <summary>
    ''' Unwrap phases so they do not change by more than +/-180 degrees
    ''' </summary>
    ''' <param name="A">Complex matrix to be acted on</param>
    ''' <returns>Real matrix</returns>
    ''' <remarks></remarks>
    Public Function UnWrap(ByVal A As ComplexMatrix) As RealMatrix

        UnWrap = New RealMatrix(A.NRows, A.NCols, "")
        ' Arg returns radians, so this overload unwraps in radians.
        Return UnWrap(Arg(A))
    End Function

    ''' <summary>
    ''' Unwrap phases so they do not change by more than +/-180 degrees
    ''' </summary>
    ''' <param name="R">Real matrix to be acted on</param>
    ''' <returns>Real matrix</returns>
    ''' <remarks>Useful if R(k) = PhiIn degrees</remarks>
    Public Function UnWrap(ByVal R As RealMatrix) As RealMatrix

        ' A single row has nothing to unwrap, so R is returned as it came.
        If R.NRows = 1 Then
            UnWrap = R
            Exit Function
        End If

        Dim Last, zeroPhi As Double
        Dim n As Long
        zeroPhi = 0
        For jj = 1 To R.NCols     'Unwrap each column

            Last = R(1, jj)
            zeroPhi = 0
            ' zeroPhi is the reference that the prediction below is measured from. It is pi when
            ' the column starts beyond +/- pi/2, else 0.
            If Abs(Last) > Math.PI / 2 Then
                zeroPhi = Math.PI
            End If

            For ii = 2 To R.NRows

                ' n is the nearest whole number of turns between this sample and the prediction;
                ' CLng rounds halves to even. Each correction is a multiple of 2*pi, so the values
                ' must be in radians.
                n = CLng((R(ii, jj) - Last) / (2 * Math.PI))
                R(ii, jj) -= n * 2 * Math.PI
                If ii < R.NRows Then
                    ' Predict the next row by pushing the corrected value further from zeroPhi by
                    ' 1/(ii + 1) of its offset. Example: a first value of 3.0 sets zeroPhi = pi. A
                    ' second value of -3.1 differs by -6.1, so n = -1 and it becomes 3.183. The
                    ' next prediction is then 3.183 + (3.183 - 3.1416)/3 = 3.197.
                    Last = R(ii, jj) + (R(ii, jj) - zeroPhi) / (ii + 1)
                End If
            Next ii
        Next jj

        ' The corrections were written into R itself, and R is returned.
        Return R

    End Function

    ''' <summary>
    ''' Subtract best linear fit from phases
    ''' </summary>
    ''' <param name="Phases">Phases matrix</param>
    ''' <param name="Frequencies">Frequencies matrix</param>
    ''' <param name="FMax">Maximum frequency to consider</param>
    ''' <returns>dimensionless</returns>
    ''' <remarks></remarks>
    Public Function PhaseLinearize(ByVal Phases As RealMatrix, ByVal Frequencies As RealMatrix, ByVal FMax As Double) As RealMatrix

        Dim sum1, sum2 As Double
        sum1 = 0
        sum2 = 0
        For ii As Integer = 1 To Phases.NRows
            ' Only column 1 of both matrices is used. If no frequency is non-zero and at or below
            ' FMax, q is 0/0 = NaN and reaches every phase.
            If Frequencies(ii, 1) <= FMax Then
                sum2 += (Frequencies(ii, 1)) ^ 2
                sum1 += Frequencies(ii, 1) * Phases(ii, 1)
            End If
        Next ii

        ' q is the least-squares slope of a line through the origin, sum(f*phi)/sum(f^2), over
        ' rows with frequency <= FMax. Example: f = 1, 2 and phi = 2, 4 give q = 2. The slope is
        ' then removed from every row, including rows above FMax.
        Dim q = sum1 / sum2
        For ii As Integer = 1 To Phases.NRows
            Phases(ii, 1) -= q * Frequencies(ii, 1)
        Next ii
        ' The corrections are written into Phases, which is also returned.
        PhaseLinearize = Phases

    End Function

    ''' <summary>
    ''' Combine matrices A and B into a larger matrix with stack(A,B)=[A;B]
    ''' </summary>
    ''' <param name="A">The matrix on top.</param>
    ''' <param name="B">The matrix under the top.</param>
    ''' <returns>complex</returns>
    ''' <remarks>Same as the command stack(A,B) in MATLAB.  If A is an mxn matrix and B is a pxn matrix, then stack(A,B) is a (m+p)xn matrix consisting of A on top of B.  </remarks>
    Public Function Stack(ByVal A As ComplexMatrix, ByVal B As ComplexMatrix) As ComplexMatrix
        Dim ATempMatrix = New ComplexMatrix(A.NRows + B.NRows, A.NCols)

        If A.NCols <> B.NCols Then
            Throw New System.ApplicationException("Number of columns must be equal for stack command.")
        End If

        For ii As Integer = 1 To A.NCols
            For jj As Integer = 1 To A.NRows
                ATempMatrix(jj, ii) = A(jj, ii)
            Next
            For jj As Integer = 1 To B.NRows
                ATempMatrix(jj + A.NRows, ii) = B(jj, ii)
            Next
        Next

        Stack = ATempMatrix

    End Function

    ''' <summary>
    ''' Combine matrices A and B into a larger matrix with stack(A,B)=[A;B]
    ''' </summary>
    ''' <param name="A">The matrix on top.</param>
    ''' <param name="B">The matrix under the top.</param>
    ''' <returns>complex</returns>
    ''' <remarks>Same as the command stack(A,B) in MATLAB.  If A is an mxn matrix and B is a pxn matrix, then stack(A,B) is a (m+p)xn matrix consisting of A on top of B.  </remarks>
    Public Function Stack(ByVal A As RealMatrix, ByVal B As RealMatrix) As RealMatrix

        Dim ATempMatrix = New RealMatrix(A.NRows + B.NRows, A.NCols, "")
        If A.NCols <> B.NCols Then
            Throw New System.ApplicationException("Number of columns must be equal for stack command.")
        End If

        For ii As Integer = 1 To A.NCols
            For jj As Integer = 1 To A.NRows
                ATempMatrix(jj, ii) = A(jj, ii)
            Next
            For jj As Integer = 1 To B.NRows
                ATempMatrix(jj + A.NRows, ii) = B(jj, ii)
            Next
        Next

        Stack = ATempMatrix

    End Function


    ''' <summary>
    ''' Combine matrices A and B into a larger matrix with stack(A,B)=[A,B]
    ''' </summary>
    ''' <param name="A">The matrix on the left.</param>
    ''' <param name="B">The matrix on the right.</param>
    ''' <returns>complex</returns>
    ''' <remarks>Same as the command stack(A,B) in MATLAB.  If A is an mxn matrix and B is a mxp matrix, then stack(A,B) is a mx(n+p) matrix consisting of A side-by-side with B. </remarks>
    Public Function Augment(ByVal A As ComplexMatrix, ByVal B As ComplexMatrix) As ComplexMatrix
        Dim ATempMatrix = New ComplexMatrix(A.NRows, A.NCols + B.NCols)

        If A.NRows <> B.NRows Then
            Throw New System.ApplicationException("Number of rows must be equal for stack command.")
        End If

        For ii As Integer = 1 To A.NRows
            For jj As Integer = 1 To A.NCols
                ATempMatrix(ii, jj) = A(ii, jj)
            Next
            For jj As Integer = 1 To B.NCols
                ATempMatrix(ii, jj + A.NCols) = B(ii, jj)
            Next
        Next

        Augment = ATempMatrix

    End Function

    ''' <summary>
    ''' Combine matrices A and B into a larger matrix with stack(A,B)=[A,B]
    ''' </summary>
    ''' <param name="A">The matrix on the left</param>
    ''' <param name="B">The matrix on the right</param>
    ''' <returns>real matrix</returns>
    ''' <remarks>Same as the command stack(A, B) in MATLAB.  If A is an mxn matrix and B is a mxp matrix, then stack(A,B) is a mx(n+p) matrix consisting of A side-by-side with B. </remarks>
    Public Function Augment(ByVal A As RealMatrix, ByVal B As RealMatrix) As RealMatrix

        Dim ATempMatrix = New RealMatrix(A.NRows, A.NCols + B.NCols, "")

        If A.NRows <> B.NRows Then
            Throw New System.ApplicationException("Number of rows must be equal for stack command.")
        End If

        For ii As Integer = 1 To A.NRows
            For jj As Integer = 1 To A.NCols
                ATempMatrix(ii, jj) = A(ii, jj)
            Next
            For jj As Integer = 1 To B.NCols
                ATempMatrix(ii, jj + A.NCols) = B(ii, jj)
            Next
        Next

        Augment = ATempMatrix

    End Function

    ''' <summary>
    ''' Calculate the frequency components of a time-series including negative frequencies up to an arbitrary maximum positive frequncy.
    ''' Note that the voltage wave routines normally are better. 
    ''' </summary>
    ''' <param name="Times">RealMatrix of time values.  These should be evenly spaced. Assume that Times(1) corresponds to index 1 in the TimeResponse matrix.  These values are NT-2, NT-1, and NT, where NT-1 and NT-2 are negative.</param>
    ''' <param name="TimeResponse">RealMatrix of the time response.  This is a column matrix.</param>
    ''' <param name="Frequencies">RealMatrix of frequencies.  These should be in order from most negative to most positive, and should be monotically increasing.  Ultimately they will be truncated to positive values. </param>
    ''' <param name="FrequencyResponse">The output Complex matrix of the frequency response. </param>
    ''' <param name="Even"> True if the output data has even symmetry.</param>
    ''' <remarks></remarks>
    Public Sub TimeToFrequency(ByVal Times As RealMatrix, ByVal TimeResponse As RealMatrix, ByRef Frequencies As RealMatrix, ByRef FrequencyResponse As ComplexMatrix, ByRef Even As Boolean)

        Dim i As Complex = toComplex(0, 1), sum As Complex = toComplex(0, 0)
        ' dT comes from the end points, so the times must be evenly spaced. Trange = N*dT is one
        ' step longer than the sampled span; it is the period the discrete transform assumes.
        Dim dT = (Times(Times.NRows, 1) - Times(1, 1)) / (Times.NRows - 1)      'This is the time step
        Dim Trange = Times.NRows * dT
        Dim dF = 1 / Trange
        Dim Theta As Double

        ' Number of non-negative frequency bins. N = 8 gives Nmax = Nmin = 4, so Even is True and
        ' Nmax becomes 5 (bins 0 to N/2). N = 7 gives 4 and 3, so bins 0 to 3.
        Dim Nmax = CInt(Times.NRows / 2 + 0.25)
        Dim Nmin = CInt(Times.NRows / 2 - 0.25)

        Even = (Nmax = Nmin)
        If Even Then
            Nmax += 1
        End If

        FrequencyResponse.ReDimension(Nmax, 1)
        Frequencies.ReDimension(Nmax, 1)

        For k As Integer = 1 To Nmax
            Frequencies(k, 1) = (k - 1) * dF
            Theta = 2 * Math.PI * (k - 1) / Times.NRows
            sum = toComplex(0, 0)
            For j = 1 To Times.NRows
                ' This is a direct sum: each of the Nmax bins loops over all N samples.
                sum += (TimeResponse(j, 1) * Exp(-i * Theta * (j - 1)))
            Next j

            ' Scaling by dT approximates the continuous transform. The last factor makes each term
            ' use its absolute time Times(j, 1), so FrequencyToTime with TimeZero = Times(1, 1)
            ' gives back the same samples.
            FrequencyResponse(k, 1) = dT * sum * Exp(-i * 2 * Math.PI * Frequencies(k, 1) * Times(1, 1))

        Next k

    End Sub

    ''' <summary>
    ''' Calculate the frequency components of the time series TimeResponse at fixed values of frequency, Frequencies, stored in frequencyResponse.
    ''' The number of time points is increased so that the only limitation on the maximum frequency is the discretization of the time series TimeResponse. 
    ''' Note that the "voltage wave" routines normally are better and faster.
    ''' </summary>
    ''' <param name="Times">RealMatrix of time values.  These should be evenly spaced. Assume that Times(1) corresponds to index 1 in the TimeResponse matrix.</param>
    ''' <param name="TimeResponse">RealMatrix of the time response.  This is a column matrix.</param>
    ''' <param name="Frequencies">RealMatrix of frequencies.  These should be in order from most negative to most positive, and should be monotically increasing.  Ultimately they will be truncated to positive values. </param>
    ''' <param name="FrequencyResponse">The output Complex matrix of the frequency response. </param>
    ''' <param name="Even">True if negative frequencies are mirror images of positive frequencies.</param>
    ''' <remarks></remarks>
    Public Sub TimeToFixedFrequency(ByVal Times As RealMatrix, ByVal TimeResponse As RealMatrix, ByVal Frequencies As RealMatrix, ByRef FrequencyResponse As ComplexMatrix, ByRef Even As Boolean)

        Dim i As Complex = toComplex(0, 1), sum As Complex = toComplex(0, 0)
        Dim dT0 = (Times(Times.NRows, 1) - Times(1, 1)) / (Times.NRows - 1)     'This is the time step
        ' The frequencies must start at 0 and be evenly spaced, because dF is taken from the last
        ' value.
        Dim dF = Frequencies(Frequencies.NRows, 1) / (Frequencies.NRows - 1)    'This is the frequency step for the output
        Dim NewNRows = 2 * Frequencies.NRows - 1
        Dim Trange = 1 / (NewNRows * dF)                             'This is the time range
        Dim j As Integer = Frequencies.NRows, k = 0

        ' Trange is a time step here, 1/(NewNRows*dF). Each pass grows j by NF - 1 until that step
        ' is no more than 5% above the input step dT0, so the resampled series is not coarser than
        ' the input.
        Do While Trange > 1.05 * dT0                  'Then there are not enough points in the time series TimeResponse
            k += 1                                  'for the desired frequencies in the input.
            j = 2 * Frequencies.NRows - 1 + k * (Frequencies.NRows - 1)
            NewNRows = 2 * j - 1
            Trange = 1 / (NewNRows * dF)
        Loop

        ' Of the two candidate lengths 2j - 2 and 2j - 1, keep the one whose time step 1/(N*dF)
        ' lies nearer dT0. Even reports the choice to the caller.
        Even = (Abs(dT0 - 1 / ((2 * j - 2) * dF)) < Abs(dT0 - 1 / ((2 * j - 1) * dF))) 'Determine whether an odd or even number of points is desired.
        If Even Then
            NewNRows = 2 * j - 2
        Else
            NewNRows = 2 * j - 1
        End If

        Trange = 1 / (NewNRows * dF)                              'Now a new dT is determined, larger than before.
        ' NTmax points at the new step cover the input span from Times(1, 1); the last one may
        ' fall slightly past the final input time.
        Dim NTmax = CInt((Times(Times.NRows, 1) - Times(1, 1)) / Trange) + 1     'This is the number of time points in Times

        Dim TimesH = New RealMatrix(NTmax, 1, "")
        Dim TimeResponseH = New RealMatrix(NTmax, 1, "")

        For jj = 1 To NTmax
            TimesH(jj, 1) = Times(1, 1) + (jj - 1) * Trange                 'Here the new time matrix is generated.
        Next jj
        ' Linterp continues the end segments linearly for any point outside Times.
        TimeResponseH = Linterp(TimesH, TimeResponse, Times, False)         'Here the new time response is interpolated from the previous one.
        For jj = 1 To Frequencies.NRows
            sum = toComplex(0, 0)
            For kk = 1 To NTmax
                sum += TimeResponseH(kk, 1) * Exp(-i * 2 * Math.PI * Frequencies(jj, 1) * TimesH(kk, 1))      'Now a simple Fourier transform is used.
            Next kk
            ' FrequencyResponse is not resized here, so it must already have at least
            ' Frequencies.NRows rows. The new step Trange is the integration weight.
            FrequencyResponse(jj, 1) = Trange * sum
        Next jj

    End Sub

    ''' <summary>
    ''' Calculate the frequency components of a time-series including negative frequencies up to an arbitrary maximum positive frequncy
    ''' Note that usually the streamlined procedures of VoltageWavesToFixedTime and VoltageWaveMatrixToTime are better.
    ''' </summary>
    ''' <param name="Times">RealMatrix of time values.  These should be evenly spaced. Assume that Times(1) corresponds to index 1 in the TimeResponse matrix.  These values are NT-2, NT-1, and NT, where NT-1 and NT-2 are negative.</param>
    ''' <param name="TimeResponse">RealMatrix of the time response.  This is a column matrix.</param>
    ''' <param name="Frequencies">RealMatrix of frequencies.  These should be in order from most negative to most positive, and should be monotically increasing.  Ultimately they will be truncated to positive values. </param>
    ''' <param name="FrequencyResponse">The output Complex matrix of the frequency response. </param>
    ''' <remarks></remarks>
    Public Sub FrequencyToTime(ByRef Times As RealMatrix, ByRef TimeResponse As RealMatrix, _
                               ByVal Frequencies As RealMatrix, ByVal FrequencyResponse As ComplexMatrix, ByVal Even As Boolean, Optional ByVal TimeZero As Double = 0)

        Dim i As Complex = toComplex(0, 1), sum As Complex = toComplex(0, 0)

        ' The output length mirrors TimeToFrequency: 2*NF - 1 samples, or 2*NF - 2 when Even. For
        ' example, NF = 5 with Even gives back 8 samples.
        Dim nr = 2 * Frequencies.NRows - 1

        If Even Then
            nr -= 1
        End If

        Times.ReDimension(nr, 1)
        TimeResponse.ReDimension(nr, 1)
        Dim Theta As Double
        ' dF is the last frequency divided by NF - 1, so the frequencies must start at 0 and be
        ' evenly spaced. Trange holds N*dF here, and dT = 1/(N*dF) is the sample step.
        Dim dF = Frequencies(Frequencies.NRows, 1) / (Frequencies.NRows - 1)
        Dim Trange = dF * Times.NRows
        Dim dT = 1 / Trange

        For k As Integer = 1 To Times.NRows
            Times(k, 1) = dT * (k - 1) + TimeZero
            ' Theta*(n - 1) equals 2*pi*f_n*t_k because dF*dT = 1/N. TimeZero therefore shifts the
            ' whole grid in absolute time.
            Theta = 2 * Math.PI * ((k - 1) + TimeZero / dT) / Times.NRows
            sum = toComplex(0, 0)
            For n = 1 To Frequencies.NRows
                ' DC, and the last bin when Even, occur once in a two-sided spectrum. Every other
                ' bin stands for itself and its conjugate at -f, hence the factor 2 and the use of
                ' only the real part.
                If n = 1 Or (n = Frequencies.NRows And Even) Then
                    sum += FrequencyResponse(n, 1) * Exp(i * Theta * (n - 1))
                Else
                    sum += 2 * FrequencyResponse(n, 1) * Exp(i * Theta * (n - 1))
                End If
            Next
            ' Multiplying by dF undoes the dT scaling of TimeToFrequency, since dT*dF = 1/N.
            TimeResponse(k, 1) = sum.Re * dF
        Next

    End Sub

    ''' <summary>
    ''' Calculate the time response at the times in Times from the voltage waves FrequencyResponse given at the frequencies in Frequencies.
    ''' </summary>
    ''' <param name="Times">Matrix of times at which the time response is calculated.</param>
    ''' <param name="TimeResponse">The output real matrix of the time response, with as many rows as Times.</param>
    ''' <param name="Frequencies">Matrix of frequencies of the voltage waves.</param>
    ''' <param name="FrequencyResponse">Complex matrix of the voltage waves at the frequencies in Frequencies.</param>
    ''' <remarks></remarks>
    Public Sub VoltageWavesToFixedTime(ByRef Times As RealMatrix, ByRef TimeResponse As RealMatrix, _
                                       ByVal Frequencies As RealMatrix, ByVal FrequencyResponse As ComplexMatrix)

        Dim i As Complex = toComplex(0, 1), sum As Complex = toComplex(0, 0)
        Dim nr = Times.NRows
        ' Only TimeResponse is resized; Times is read as given.
        TimeResponse.ReDimension(nr, 1)

        For k As Integer = 1 To Times.NRows
            sum = toComplex(0, 0)
            For n = 1 To Frequencies.NRows
                ' Each wave is one-sided: the factor 2 and the division by NT were applied in
                ' VoltageTimesToVoltageWaves. The time value is just the real part of the sum of
                ' V*e^(i*2*pi*f*t), with DC taken as is. Times may be any set of points.
                If Frequencies(n, 1) = 0 Then
                    sum += FrequencyResponse(n, 1)
                Else
                    sum += FrequencyResponse(n, 1) * Exp(i * 2 * Math.PI * Times(k, 1) * Frequencies(n, 1))
                End If
            Next
            TimeResponse(k, 1) = sum.Re
        Next

    End Sub

    ''' <summary>
    ''' Determine the voltage waves for time series times and TimeResponse.  If necessary, time series Times and TimeResponse are lengthened to have 2^SomeInt data points.
    ''' Instead of specifying the frequencies at which the voltage waves are calculated, though, the frequencies from -1/(2dt) to 1/(2dt), in steps of 1/(2NT.dt), are calculated, where NT=Times.NRows and dt=Times(2,1)-Times(1,1).
    ''' </summary>
    ''' <param name="Times">Matrix of times.  These should be evenly spaced.</param>
    ''' <param name="TimeResponse">Matrix of time response with units complex volts.  There are assumed to be the same number of rows in both Times and TimeResponse.</param>
    ''' <param name="Frequencies">Matrix of frequencies.  These should be monotically increasing, and in the output NF = Frequencies.NRows will be the number of returned positive frequencies.  On input, all the inputs in Freuencies are ignored, and the output frequencies are 0, .5/Trange through .5(NT-1)/Trange.</param>
    ''' <param name="FrequencyResponse">The output complex matrix of the frequency response. </param>
    ''' <remarks>Make sure there are no duplicate frequencies in the right-hand side of data in FrequencyResponse, as then the left-hand side may have artfifacts from the low-pass filter.</remarks>
    Public Sub VoltageTimesToVoltageWaves(ByVal Times As RealMatrix, ByVal TimeResponse As RealMatrix, _
                                       ByRef Frequencies As RealMatrix, ByRef FrequencyResponse As ComplexMatrix)

        Dim i As Complex = toComplex(0, 1)
        ' dF comes from the first two input frequencies only, and Frequencies is not changed. The
        ' waves are evaluated at exactly the given values. A single row uses its own value as dF,
        ' so that value must be non-zero.
        Dim dF = Frequencies(1, 1)
        If Frequencies.NRows > 1 Then
            dF = Frequencies(2, 1) - Frequencies(1, 1)
        End If
        Dim Trange = 1 / dF
        Dim dT = (Times(Times.NRows, 1) - Times(1, 1)) / (Times.NRows - 1)

        ' NT is the number of samples in the largest whole number of periods 1/dF that fits the
        ' record. Example: dT = 1, 100 samples and dF = 0.035 give Trange = 28.57, 3 whole periods
        ' and NT = 86. The 0.001*dT term keeps a ratio that is an integer up to round-off from
        ' being cut down.
        Dim NT As Integer = CInt(CInt(Int((dT * Times.NRows + 0.001 * dT) / Trange)) * Trange / dT)
        If NT > Times.NRows Then
            MsgBox("Warning: NT had to be truncated. This should not be needed.", MsgBoxStyle.Exclamation, "TimeToVoltageWaves")
            NT = Times.NRows
        End If

        For j = 1 To Frequencies.NRows
            Dim Phi = 2 * Math.PI * Frequencies(j, 1)
            Dim sum As Complex = toComplex(0, 0)
            For k As Integer = 1 To NT
                ' The DC wave is the plain mean. Every other wave is doubled so that
                ' Re(V*e^(i*2*pi*f*t)) restores the full cosine amplitude of a real signal. Phases
                ' refer to t = 0 because the absolute Times are used.
                If Frequencies(j, 1) = 0 Then
                    sum += TimeResponse(k, 1)
                Else
                    sum += 2 * TimeResponse(k, 1) * Exp(-i * Phi * Times(k, 1))
                End If
            Next
            ' FrequencyResponse is not resized, so it must already have Frequencies.NRows rows.
            FrequencyResponse(j, 1) = sum / NT
        Next j

    End Sub

    ''' <summary>
    ''' Calculate the time components of the frequency response at fixed frequencies.
    ''' The "streamlined" voltage waves routines are reccommended.
    ''' </summary>
    ''' <param name="Times">Real output matrix of times.  These will be evenly spaced.</param>
    ''' <param name="TimeResponse">Real matrix of the time response.  This is a column matrix.</param>
    ''' <param name="Frequencies">Real ARBITRARILY SPACED matrix of frequencies.  These should be in order starting from 0.  </param>
    ''' <param name="FrequencyResponse">The output Complex matrix of the frequency response. </param>
    ''' <remarks></remarks>
    Public Sub FrequencyToFixedTime(ByRef Times As RealMatrix, ByRef TimeResponse As RealMatrix, _
                               ByVal Frequencies As RealMatrix, ByVal FrequencyResponse As ComplexMatrix)

        Dim i As Complex = toComplex(0, 1), sum As Complex = toComplex(0, 0)
        Dim nr = Times.NRows
        TimeResponse.ReDimension(nr, 1)
        ' Every term gets the same weight dF, the mean spacing over the whole band.
        Dim dF = (Frequencies(Frequencies.NRows, 1) - Frequencies(1, 1)) / (Frequencies.NRows - 1)

        For k As Integer = 1 To Times.NRows
            sum = toComplex(0, 0)
            For n = 1 To Frequencies.NRows
                ' DC is counted once and every other frequency twice, for its mirror at -f. Unlike
                ' FrequencyToTime, no last bin is treated as a single term.
                If Frequencies(n, 1) = 0 Then
                    sum += FrequencyResponse(n, 1)
                Else
                    sum += 2 * FrequencyResponse(n, 1) * Exp(i * 2 * Math.PI * Times(k, 1) * Frequencies(n, 1))
                End If
            Next
            TimeResponse(k, 1) = sum.Re * dF
        Next

    End Sub

    ''' <summary>
    ''' Return the energy in the frequency response.  The dF value is optional, and dF is used only if the energy is a spectral energy density.
    ''' </summary>
    ''' <param name="Frequencies">Real matrix of frequencies.</param>
    ''' <param name="FrequencyResponse">Complex matrix of the frequency response to act on.</param>
    ''' <param name="Even">True if negative frequencies are mirror images of positive frequencies.</param>
    ''' <returns>Sum dF*(|FrequencyResponse|^2) of all the terms, including the negatives, so the input FrequencyResponse is assumed to contain both positive and negative frequencies.</returns>
    ''' <remarks></remarks>
    Public Function Energy(ByVal Frequencies As RealMatrix, ByVal FrequencyResponse As ComplexMatrix, Optional ByVal Even As Boolean = False) As Double

        Energy = 0
        ' dF assumes the frequencies start at 0 and are evenly spaced.
        Dim dF = Frequencies(Frequencies.NRows, 1) / (Frequencies.NRows - 1)

        For j As Integer = 1 To Frequencies.NRows
            ' Parseval sum over the two-sided spectrum: DC, and the last bin when Even, count once
            ' and the others twice. Example: frequencies 0, 1, 2 with unit responses give 5 when
            ' Even is False and 4 when True.
            If j = 1 Or (j = Frequencies.NRows And Even) Then
                Energy += Abs(FrequencyResponse(j, 1)) ^ 2
            Else
                Energy += 2 * Abs(FrequencyResponse(j, 1)) ^ 2
            End If


        Next j
        Energy = dF * Energy
    End Function

    ' File Access Functions

    ''' <summary>
    ''' Returns True if the file named FileName is busy, and or false if it is accesible or has a write protection.
    ''' </summary>
    ''' <param name="FileName">String of the name of the file to be checked. </param>
    ''' <returns>True if the file is busy.</returns>
    ''' <remarks></remarks>
    Public Function FileIsBusy(ByVal FileName As String) As Boolean

        ' A file that does not exist is reported as not busy.
        If My.Computer.FileSystem.FileExists(FileName) = False Then
            FileIsBusy = False
        Else

            FileIsBusy = True  'First assume the file is busy...
            Dim i = 0
            Do While FileIsBusy = True

                Try
                    Dim fs As IO.FileStream
                    fs = IO.File.Open(FileName, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.None)  'This fails (gives an error) if the file is busy
                    FileIsBusy = False  'So, if no error occurs, the file is not busy
                    fs.Close()

                Catch ex As Exception
                    Application.DoEvents()    'Processing isn't necessarily continuous.  Pause a while here.
                    GC.Collect()
                    System.Threading.Thread.Sleep(10) 'Just a small delay
                    Application.DoEvents()    'Processing isn't necessarily continuous.  Pause a while here.
                    i += 1
                    If i > 10 Then                  'If more than 10 attempts have not worked, then
                        ' After every 11 failures the user is asked. Retry starts another round
                        ' and Cancel returns True. There is no other time limit, and any
                        ' exception, not only a sharing violation, counts as busy.
                        If MsgBox("File " & FileName & " is busy.", MsgBoxStyle.RetryCancel, "Complex Number Class: CheckIfFileBusy") = _
                            MsgBoxResult.Cancel Then
                            FileIsBusy = True
                            Exit Function
                        End If
                        i = 0
                    End If
                End Try
            Loop
        End If

    End Function

    ''' <summary>
    ''' Write the Complex matrix A to the file named FileName.  If a Header is included, that is written first.  For example, a header could reference the conditions under which the matrix was produced or calculated.
    ''' </summary>
    ''' <param name="A">The ComplexMatrix object to be written to file.</param>
    ''' <param name="FileName">The name of the file to be created or over-written.</param>
    ''' <param name="Header">Any matrix of text strings</param>
    ''' <remarks></remarks>
    Public Sub Write(ByVal A As ComplexMatrix, ByVal FileName As String, Optional ByVal Header As String() = Nothing)

        ' StreamWriter(FileName) creates the file or overwrites it.
        Dim sw As New System.IO.StreamWriter(FileName)
        Dim str As String

        If Header IsNot Nothing Then
            For k As Integer = 0 To Header.GetLength(0) - 1
                sw.WriteLine(Header(k))
            Next
        End If

        For ii As Integer = 1 To A.NRows
            str = ""
            For jj As Integer = 1 To A.NCols
                ' Each complex entry takes two tab-separated columns, real then imaginary, as
                ' Read(ComplexMatrix) expects. ToString uses the current culture, so the decimal
                ' separator follows the machine's settings.
                str &= A(ii, jj).Re.ToString() & vbTab & A(ii, jj).Im.ToString
                If jj < A.NCols Then
                    str &= vbTab
                End If
            Next
            sw.WriteLine(str)
        Next

        sw.Close()
        sw.Dispose()
        sw = Nothing

    End Sub

    ''' <summary>
    ''' Write the RealMatrix A to the file named FileName.  If a Header is included, that is written first.  For example, a header could reference the conditions under which the matrix was produced or calculated.
    ''' </summary>
    ''' <param name="A">The RealMatrix object to be written to file.</param>
    ''' <param name="FileName">The name of the file to be created or over-written.</param>
    ''' <param name="Header">The string matrix storing the header information.</param>
    ''' <remarks></remarks>
    Public Sub Write(ByVal A As RealMatrix, ByVal FileName As String, Optional ByVal Header As String() = Nothing)

        Dim sw As New System.IO.StreamWriter(FileName)
        Dim str As String

        If Header IsNot Nothing Then
            For k As Integer = 0 To Header.GetLength(0) - 1
                sw.WriteLine(Header(k))
            Next
        End If

        For ii As Integer = 1 To A.NRows
            str = ""
            For jj As Integer = 1 To A.NCols
                ' Numbers use current-culture ToString. Comma decimals read back as numbers only
                ' where comma is the decimal separator, since GetNums otherwise turns commas into
                ' spaces.
                str &= (A(ii, jj)).ToString()
                If jj < A.NCols Then
                    str &= vbTab
                End If
            Next
            sw.WriteLine(str)
        Next

        sw.Close()
        sw.Dispose()
        sw = Nothing

    End Sub

    ''' <summary>
    ''' Write the RealMatrix A to the file named FileName.  If a Header is included, that is written first.  For example, a header could reference the conditions under which the matrix was produced or calculated.
    ''' </summary>
    ''' <param name="A">The RealMatrix object to be written to file</param>
    ''' <param name="FileName">The name of the file to be created or over-written.</param>
    ''' <param name="Header">The string matrix storing the header information</param>
    ''' <remarks></remarks>
    Public Sub Write4Port(ByVal A As RealMatrix, ByVal FileName As String, Optional ByVal Header As String() = Nothing)

        ' Layout: the frequency plus 16 real/imaginary pairs makes 33 columns. Each row is written
        ' as 9 values, then three lines of 8, matching what Read4Port checks.
        If A.NCols <> 33 Then
            Throw New System.ApplicationException("Four-port matrix did not have the correct number of columns")
        End If

        Dim sw As New System.IO.StreamWriter(FileName)
        Dim str As String

        If Header IsNot Nothing Then
            For k As Integer = 0 To Header.GetLength(0) - 1
                sw.WriteLine(Header(k))
            Next
        End If

        For ii As Integer = 1 To A.NRows
            str = ""
            For jj As Integer = 1 To 9
                str &= (A(ii, jj)).ToString()
                ' The trailing tab on these lines is removed by the Trim in GetNums when the file
                ' is read back.
                str &= vbTab
            Next
            sw.WriteLine(str)

            str = ""
            For jj As Integer = 10 To 17
                str &= (A(ii, jj)).ToString()
                str &= vbTab
            Next
            sw.WriteLine(str)

            str = ""
            For jj As Integer = 18 To 25
                str &= (A(ii, jj)).ToString()
                str &= vbTab
            Next
            sw.WriteLine(str)

            str = ""
            For jj As Integer = 26 To 33
                str &= (A(ii, jj)).ToString()
                If jj < 33 Then
                    str &= vbTab
                End If
            Next
            sw.WriteLine(str)

            str = ""
        Next

        sw.Close()
        sw.Dispose()
        sw = Nothing

    End Sub

    ''' <summary>
    ''' Write any number, N, of ports of the touchstone file FileName with extension .s#p where #=2*N.  This can be used to write 1 or more ports.
    ''' </summary>
    ''' <param name="A">The RealMatrix object to be written to file</param>
    ''' <param name="FileName">The name of the file to be created or over-written.</param>
    ''' <param name="Header">The string matrix storing the header information</param>
    ''' <remarks></remarks>
    Public Sub WriteNPort(ByVal A As RealMatrix, ByVal FileName As String, Optional ByVal Header As String() = Nothing)

        Dim NP As Integer = A.NPorts
        ' A wrong extension only produces a warning; the file is still written.
        If IO.Path.GetExtension(FileName).ToLower <> ".s" & NP.ToString & "p" Then
            MsgBox("File extension in file " & FileName & " is incorrect.", MsgBoxStyle.Exclamation, "WriteNPort")
        End If

        If NP <= 0 Then
            Throw New System.ApplicationException("Number of ports for file " & FileName & " in modComplexFunctions.WriteNPort is incorrect.")
        End If

        Dim sw As New System.IO.StreamWriter(FileName)
        Dim str As String

        If Header IsNot Nothing Then
            For k As Integer = 0 To Header.GetLength(0) - 1
                sw.WriteLine(Header(k))
            Next
        End If

        For n As Integer = 1 To A.NRows
            str = ""
            Dim k As Integer = 1
            ' The first line holds the frequency and the first 2*NP values, then come NP - 1 lines
            ' of 2*NP values, so A needs 1 + 2*NP^2 columns. NP = 3 gives 19 columns written as 7,
            ' 6 and 6 values.
            For ii As Integer = 1 To 1 + NP * 2
                str &= (A(n, k)).ToString()
                k += 1
                If ii < 1 + NP * 2 Then
                    str &= vbTab
                End If
            Next
            sw.WriteLine(str)
            For ii As Integer = 2 To NP
                str = ""
                For jj As Integer = 1 To NP * 2
                    str &= (A(n, k)).ToString()
                    k += 1
                    If jj < NP * 2 Then
                        str &= vbTab
                    End If
                Next
                sw.WriteLine(str)
            Next
        Next

        sw.Close()
        sw.Dispose()
        sw = Nothing

    End Sub

    ''' <summary>
    ''' Read an object from a file.
    ''' </summary>
    ''' <typeparam name="Matrix">Type of object to be read, usually a ComplexMatrix or RealMatrix.  Type Matrix must have a ReDimension(DataType, row, col) method.</typeparam>
    ''' <param name="A">The object to be read from file.</param>
    ''' <param name="OpenFileDialog">These are the standard On-Time FileDialog object with filter *.vb.  The syntax "Read(Z, OpenFileDialog1)" prompts the user for a file name.</param>
    ''' <param name="Title">This is the string Title to be display on the FileDialog.</param>
    ''' <remarks></remarks>
    Public Sub Read(Of Matrix)(ByRef A As Matrix, ByVal OpenFileDialog As Object, Optional ByVal Title As String = Nothing)

        ' OpenFileDialog is late-bound, so any object with title, show and filename members is
        ' accepted. An empty filename after showing it means no file was chosen.
        OpenFileDialog.title = Title
        OpenFileDialog.show
        If OpenFileDialog.filename = "" Then
            Throw New System.ApplicationException("Must open a file when using quick form of Read")
        End If
        Read(A, OpenFileDialog.filename)

    End Sub

    ''' <summary>
    ''' Read a Complex matrix A from a file.
    ''' The Headers string array is optional.  On output, if it is specified, then its contents are filled with the lines that do NOT start with a number, and it is REDIMENSIONED (n,0) where n is the number of header lines.
    ''' </summary>
    ''' <param name="A">Complex matrix to be written to file</param>
    ''' <param name="FileName">String of the file name to be read from</param>
    ''' <param name="Headers">A string matrix where all the header information will be copied.</param>
    ''' <remarks></remarks>
    Public Sub Read(ByRef A As ComplexMatrix, ByVal FileName As String, Optional ByRef Headers As String() = Nothing)

        Dim sr As New System.IO.StreamReader(FileName)
        Dim ss As String, NumCol As Integer, jj As Integer, NRowsReally As Integer = -1, NRowsPrelim As Integer = 0, ii As Integer = 0
        Dim Nums(0) As Double, LastLine As String = "", nh As Integer = -1

        ' First pass: count the data lines and check that each has the same, even number of
        ' columns. The matrix is sized before the second pass fills it.
        Do
            ss = sr.ReadLine
            ' The loop ends when the stream ends right after a data line, or when ReadLine
            ' returns Nothing after at least one data line. An empty file, or one with no data
            ' lines, makes this exception be thrown.
            If ss Is Nothing Then
                If NRowsPrelim > 0 Then
                    Exit Do
                End If
                sr.Close()
                Throw New System.ApplicationException("Complex Number Class:modComplexFunctions:Read: Unable to read file " & FileName)
            End If
            GetNums(ss, Nums, NumCol)

            If NumCol = 0 Then  'Then either an empty line or a header is read.  Write to header matrix instead
                ' Headers are collected only when the caller passes an array. It is then resized
                ' to hold exactly the header lines from index 0; with no header lines it is left
                ' as passed.
                If Headers IsNot Nothing Then
                    nh += 1
                    ReDim Preserve Headers(nh)
                    Headers(nh) = ss
                End If
            Else
                If NRowsReally = -1 Then
                    ' Despite its name, NRowsReally holds the column count of the first data line.
                    NRowsReally = NumCol
                End If

                ' Columns pair up as real and imaginary, so their count must be even.
                If 2 * (NumCol \ 2) <> NumCol Then
                    sr.Close()
                    Throw New System.ApplicationException("File " & FileName & " containing complex numbers has an odd number of columns")
                End If

                If NRowsReally <> NumCol Then
                    MsgBox("Offending lines are $" & LastLine & "$" & ss, MsgBoxStyle.Exclamation, "Fatal read error: modComplexFunctions: Read")
                    sr.Close()
                    Throw New System.ApplicationException("Number of columns in file " & FileName & " changed")
                End If
                LastLine = ss

                NRowsPrelim += 1
                If sr.EndOfStream Then
                    Exit Do
                End If
            End If
        Loop

        sr.Close()
        sr.Dispose()
        sr = Nothing
        sr = New System.IO.StreamReader(FileName)

        ' Each pair of file columns becomes one complex column.
        A.ReDimension(NRowsPrelim, (NRowsReally / 2))

        Do
            ss = sr.ReadLine
            If ss Is Nothing Then
                Exit Do
            End If
            ' Second pass: the same lines are read again and header lines are skipped. Nums may be
            ' longer than NumCol, so only NumCol values are used.
            GetNums(ss, Nums, NumCol)

            If NumCol <> 0 Then
                ii += 1
                For jj = 1 To NumCol / 2
                    A.Re(ii, jj) = Nums(2 * jj - 2)
                    A.Im(ii, jj) = Nums(2 * jj - 1)
                Next jj

                If sr.EndOfStream Then
                    Exit Do
                End If

            End If
        Loop

        sr.Close()
        sr.Dispose()
        sr = Nothing

    End Sub

    ''' <summary>
    ''' Read a real matrix A from a file
    ''' The Headers string array is optional.  On output, if it is specified, then its contents are filled with the lines that do NOT start with a number, and it is REDIMENSIONED (n,0) where n is the number of header lines.
    ''' </summary>
    ''' <param name="A">Real matrix to be read from file.</param>
    ''' <param name="FileName">String of the file name to be read from</param>
    ''' <param name="Headers">A string matrix where all the header information will be copied.</param>
    ''' <remarks></remarks>
    Public Sub Read(ByRef A As RealMatrix, ByVal FileName As String, Optional ByRef Headers As String() = Nothing, Optional ByVal ConvertFromTouchstoneFormat As Boolean = True)

        'ExtractedFormat is filled with the format extracted from the touchstone header.
        'Electrical Length (ns), db(magS21) Format, db(magS12) Format, db(magS11) Format, db(magS22) Format, 
        'DcR (Ohms), Ang(S21) Format, Ang(S12) Format, Ang(S11) Format, Ang(S22) Format


        Dim Ext As String = IO.Path.GetExtension(FileName).ToLower

        ' Extensions .s3p and above go to ReadNPort. Names ending in .s1p or .s2p, and any others,
        ' are read here one line per row.
        If Len(Ext) > 3 AndAlso (Left(Ext, 2) = ".s" And Right(Ext, 1) = "p") Then
            Dim s_n As String = Mid(Ext, 3, Len(Ext) - 3)
            If IsNumeric(s_n) AndAlso Val(s_n) > 2 Then
                ReadNPort(A, FileName, , ConvertFromTouchstoneFormat)
                Exit Sub
            End If

        End If

        Dim sr As IO.StreamReader
        Dim ss As String, NumCol As Integer, NRowsReally As Integer = -1, NRowsPrelim As Integer = 0, ii As Integer = 0
        Dim Nums(0) As Double, LastLine As String = "", nh As Integer = -1
        Dim ExtractedFormat As String = ""

        ' Opening is retried every 10 ms while an existing file cannot be opened because of an I/O error.
        Do      'Try to open the file, even though it may be busy at the time.
            Try
                sr = New IO.StreamReader(FileName)
            Catch ex As IO.IOException When IO.File.Exists(FileName)
                Threading.Thread.Sleep(10)
                Continue Do
            End Try
            Exit Do
        Loop

        Do
            ss = sr.ReadLine
            If ss Is Nothing Then
                If NRowsPrelim > 0 Then
                    Exit Do
                End If
                sr.Close()
                Throw New System.ApplicationException("Complex Number Class:modComplexFunctions:Read: Unable to read file " & FileName)
            End If
            GetNums(ss, Nums, NumCol)

            If NumCol = 0 Then  'Then either an empty line or a header is read.  Write to header matrix instead
                ' The first header line containing # is kept as the Touchstone option line.
                ' GetNums cuts each line at #, which is why that line arrives here as a header.
                If ConvertFromTouchstoneFormat And (ExtractedFormat = "" And InStr(ss, "#") > 0) Then
                    ExtractedFormat = Mid(ss, InStr(ss, "#"))
                End If
                If Headers IsNot Nothing Then
                    nh += 1
                    ReDim Preserve Headers(nh)
                    Headers(nh) = ss
                End If
            Else
                If NRowsReally = -1 Then
                    NRowsReally = NumCol
                End If

                If NRowsReally <> NumCol Then
                    MsgBox("Offending lines are $" & LastLine & "$" & ss, MsgBoxStyle.Exclamation, "Fatal read error: modComplexFunctions: Read")
                    sr.Close()
                    Throw New System.ApplicationException("Number of columns in file " & FileName & " changed")
                End If
                LastLine = ss

                NRowsPrelim += 1
                If sr.EndOfStream Then
                    Exit Do
                End If
            End If
        Loop

        ' Frequencies are scaled to GHz: Hz by 1e-9, kHz by 1e-6, MHz by 1e-3, and GHz or no unit
        ' keeps 1. The leading space keeps " hz" from matching inside " khz" or " mhz". DB sets
        ' both flags because it is also a magnitude-angle form. RI leaves the values as read.
        Dim F = 1.0, MAng As Boolean = False, mDb As Boolean = False
        If ExtractedFormat <> "" Then
            If InStr(ExtractedFormat.ToLower, " hz") > 0 Then
                F = 10 ^ -9
            End If
            If InStr(ExtractedFormat.ToLower, " khz") > 0 Then
                F = 10 ^ -6
            End If
            If InStr(ExtractedFormat.ToLower, " mhz") > 0 Then
                F = 10 ^ -3
            End If
            If InStr(ExtractedFormat.ToLower, " ma") > 0 Then
                MAng = True
            End If
            If InStr(ExtractedFormat.ToLower, " db") > 0 Then
                MAng = True
                mDb = True
            End If
        End If

        sr.Close()
        sr.Dispose()
        sr = New IO.StreamReader(FileName)

        ' NRowsReally holds the count from the first data line, which the first pass proved equal
        ' to all the others.
        A.ReDimension(NRowsPrelim, NRowsReally)
        ' With True this returns the number of value pairs, k*k for k ports: 3 columns give 1 and
        ' 9 columns give 4. Any other count gives 0, and rows are then stored unconverted,
        ' frequency included.
        Dim NumberOfPorts As Integer = NumberOfPortsFromNumberOfColumns(NRowsReally, True)

        Do
            ss = sr.ReadLine
            If ss Is Nothing Then
                Exit Do
            End If
            GetNums(ss, Nums, NumCol)

            If NumCol <> 0 Then
                ii += 1
                If NumberOfPorts > 0 And (F <> 1 Or MAng Or mDb) Then
                    Nums(0) = Nums(0) * F
                    For ak = 0 To NumberOfPorts - 1
                        If mDb Then
                            Nums(ak * 2 + 1) = 10 ^ (Nums(ak * 2 + 1) / 20)
                        End If
                        If MAng Then
                            Dim Sm = toComplexReal(1)
                            ' The angle column is in degrees and is multiplied by the
                            ' degrees-to-radians factor before Exp.
                            Sm = Nums(1 + ak * 2) * Exp(toComplex(0, 0.01745329251994329545 * Nums(2 + ak * 2)))  'Now the real and imaginary parts are calculated
                            Nums(1 + ak * 2) = Sm.Re
                            Nums(2 + ak * 2) = Sm.Im
                        End If
                    Next ak
                End If
                For jj = 1 To NumCol
                    A(ii, jj) = Nums(jj - 1)
                Next jj

                If sr.EndOfStream Then
                    Exit Do
                End If

            End If
        Loop

        sr.Close()
        sr.Dispose()
        sr = Nothing

    End Sub

    Private Function NumberOfPortsFromNumberOfColumns(ByVal NumCols As Integer, Optional ByVal FromFirstLineOnly As Boolean = False) As Integer

        NumberOfPortsFromNumberOfColumns = 0

        ' A k-port row has 1 + 2*k^2 columns: the frequency plus a real/imaginary pair per
        ' parameter. Only k up to 20 is recognised. With FromFirstLineOnly the result is the pair
        ' count k*k, otherwise k; no match gives 0.
        For k = 1 To 20
            If NumCols = 1 + k * k * 2 Then
                If FromFirstLineOnly Then
                    NumberOfPortsFromNumberOfColumns = k * k

                Else
                    NumberOfPortsFromNumberOfColumns = k
                End If
            End If
        Next k

    End Function

    ''' <summary>
    ''' Read a four-port S-parameter touchstone file with columns in the order n S11-Re S11-Im S21-Re S21-Im S31-Re S31-Mim ... S44-Re S44-Im and rows of blocks separated by blank lines
    ''' </summary>
    ''' <param name="A">Real matrix to be read from file.</param>
    ''' <param name="FileName">String of the file name to be read from</param>
    ''' <param name="Headers">A string matrix where all the header information will be copied.</param>
    ''' <remarks>This procedure is specific for four-port S-parameter data files or four-port Y-parameter data files.</remarks>
    Public Sub Read4Port(ByRef A As RealMatrix, ByVal FileName As String, Optional ByRef Headers As String() = Nothing, Optional ByVal ConvertFromTouchstoneFormat As Boolean = True)

        'ExtractedFormat is filled with the format extracted from the touchstone header.
        'Electrical Length (ns), db(magS21) Format, db(magS12) Format, db(magS11) Format, db(magS22) Format, 
        'DcR (Ohms), Ang(S21) Format, Ang(S12) Format, Ang(S11) Format, Ang(S22) Format

        Dim sr As New System.IO.StreamReader(FileName)
        Dim ss As String, NumCol As Integer, NRowsPrelim As Integer = 0, ii As Integer = 0
        Dim Nums(0) As Double, nh As Integer = -1
        Dim ExtractedFormat As String = ""

        Do
            ss = sr.ReadLine
            If ss Is Nothing Then
                If NRowsPrelim > 0 Then
                    Exit Do
                End If
                sr.Close()
                Throw New System.ApplicationException("Complex Number Class:modComplexFunctions:Read: Unable to read file " & FileName)
            End If
            GetNums(ss, Nums, NumCol)

            If NumCol = 0 Then  'Then either an empty line or a header is read.  Write to header matrix instead
                If ConvertFromTouchstoneFormat And (ExtractedFormat = "" And InStr(ss, "#") > 0) Then
                    ExtractedFormat = Mid(ss, InStr(ss, "#"))
                End If
                If Headers IsNot Nothing Then
                    nh += 1
                    ReDim Preserve Headers(nh)
                    Headers(nh) = ss
                End If
            Else
                ' A record is exactly four consecutive lines of 9, 8, 8 and 8 numbers. The three
                ' continuation lines are read directly, so no blank or comment line may fall
                ' inside a record.
                If Not NumCol = 9 Then
                    sr.Close()
                    Throw New System.ApplicationException("Number of columns in file " & FileName & " is incorrect.")
                End If
                ss = sr.ReadLine
                GetNums(ss, Nums, NumCol)

                If Not NumCol = 8 Then
                    sr.Close()
                    Throw New System.ApplicationException("Number of columns in file " & FileName & " is incorrect.")
                End If
                ss = sr.ReadLine
                GetNums(ss, Nums, NumCol)

                If Not NumCol = 8 Then
                    sr.Close()
                    Throw New System.ApplicationException("Number of columns in file " & FileName & " is incorrect.")
                End If
                ss = sr.ReadLine
                GetNums(ss, Nums, NumCol)

                If Not NumCol = 8 Then
                    sr.Close()
                    Throw New System.ApplicationException("Number of columns in file " & FileName & " is incorrect.")
                End If
                NRowsPrelim += 1
                If sr.EndOfStream Then
                    Exit Do
                End If
            End If
        Loop

        sr.Close()
        sr.Dispose()

        Dim F = 1.0, MAng As Boolean = False, mDb As Boolean = False
        If ExtractedFormat <> "" Then
            If InStr(ExtractedFormat.ToLower, " hz") > 0 Then
                F = 10 ^ -9
            End If
            If InStr(ExtractedFormat.ToLower, " khz") > 0 Then
                F = 10 ^ -6
            End If
            If InStr(ExtractedFormat.ToLower, " mhz") > 0 Then
                F = 10 ^ -3
            End If
            If InStr(ExtractedFormat.ToLower, " ma") > 0 Then
                MAng = True
            End If
            If InStr(ExtractedFormat.ToLower, " db") > 0 Then
                MAng = True
                mDb = True
            End If
        End If

        sr = New IO.StreamReader(FileName)

        ' 33 columns: the frequency, then 16 real/imaginary pairs in line order.
        A.ReDimension(NRowsPrelim, 33)

        Do
            ss = sr.ReadLine
            If ss Is Nothing Then
                Exit Do
            End If
            GetNums(ss, Nums, NumCol)

            If NumCol <> 0 Then
                ii += 1
                For jj = 1 To 9        'Read first row, 9 values
                    A(ii, jj) = Nums(jj - 1)
                Next jj

                ss = sr.ReadLine
                GetNums(ss, Nums, NumCol)
                For jj = 1 To 8        'Read second row, 8 values
                    A(ii, jj + 9) = Nums(jj - 1)
                Next jj

                ss = sr.ReadLine
                GetNums(ss, Nums, NumCol)
                For jj = 1 To 8        'Read third row, 8 values
                    A(ii, jj + 17) = Nums(jj - 1)
                Next jj

                ss = sr.ReadLine
                GetNums(ss, Nums, NumCol)
                For jj = 1 To 8        'Read fourth row, 8 values
                    A(ii, jj + 25) = Nums(jj - 1)
                Next jj
                'The line below converts phase in degrees to Re (real part) and Im
                'Convert frequency to GHz
                If F <> 1 Or MAng Or mDb Then
                    A(ii, 1) = A(ii, 1) * F
                    ' The pairs sit at columns 2k and 2k + 1 for k = 1 to 16. dB is made linear
                    ' before the angle conversion, as in Read.
                    For k = 1 To 16
                        If mDb Then
                            A(ii, k * 2) = 10 ^ (A(ii, k * 2) / 20)
                        End If
                        If MAng Then
                            Dim Sm = toComplexReal(1)
                            Sm = A(ii, k * 2) * Exp(toComplex(0, 0.01745329251994329545 * A(ii, k * 2 + 1)))  'Now the real and imaginary parts are calculated
                            A(ii, k * 2) = Sm.Re
                            A(ii, k * 2 + 1) = Sm.Im
                        End If
                    Next k
                End If
                If sr.EndOfStream Then
                    Exit Do
                End If

            End If
        Loop

        sr.Close()
        sr.Dispose()
        sr = Nothing

    End Sub

    ''' <summary>
    ''' Read any sized Touchstone file N=FileName.s#p.
    ''' </summary>
    ''' <param name="A">Real matrix to be read from file.</param>
    ''' <param name="FileName">String of the file name to be read from</param>
    ''' <param name="Headers">A string matrix where all the header information will be copied.</param>
    ''' <remarks></remarks>
    Public Sub ReadNPort(ByRef A As RealMatrix, ByVal FileName As String, Optional ByRef Headers As String() = Nothing, Optional ByVal ConvertFromTouchstoneFormat As Boolean = True)

        'ExtractedFormat is filled with the format extracted from the touchstone header.

        Dim sr As IO.StreamReader
        Dim ss As String, NumCol As Integer, NRowsPrelim As Integer = 0, ii As Integer = 0
        Dim Nums(0) As Double, nh As Integer = -1
        Dim LineTestLength As Integer = -1, NP As Integer = -1
        Dim ExtractedFormat As String = ""

        Do      'Try to open the file, even though it may be busy at the time.
            Try
                sr = New IO.StreamReader(FileName)
            Catch ex As IO.IOException When IO.File.Exists(FileName)
                Threading.Thread.Sleep(10)
                Continue Do
            End Try
            Exit Do
        Loop

        Do
            ss = sr.ReadLine
            If ss Is Nothing Then
                If NRowsPrelim > 0 Then
                    Exit Do
                End If
                sr.Close()
                Throw New System.ApplicationException("Complex Number Class:modComplexFunctions:Read: Unable to read file " & FileName)
            End If
            GetNums(ss, Nums, NumCol)

            If NumCol = 0 Then  'Then either an empty line or a header is read.  Write to header matrix instead
                If ConvertFromTouchstoneFormat And (ExtractedFormat = "" And InStr(ss, "#") > 0) Then
                    ExtractedFormat = Mid(ss, InStr(ss, "#"))
                End If
                If Headers IsNot Nothing Then
                    nh += 1
                    ReDim Preserve Headers(nh)
                    Headers(nh) = ss
                End If
            Else
                ' Fewer than 7 numbers cannot be the first line of a record for 3 or more ports.
                If NumCol < 7 Then
                    sr.Close()
                    Throw New System.ApplicationException("Number of columns in file " & FileName & " is incorrect.")
                End If

                If LineTestLength < 0 Then
                    LineTestLength = NumCol
                    ' NP comes from the first data line, which carries 1 + 2*NP numbers. The
                    ' extension must be .s<NP>p exactly, e.g. .s3p for 7 numbers.
                    NP = (NumCol - 1) / 2
                    If IO.Path.GetExtension(FileName).ToLower <> ".s" & NP.ToString & "p" Then
                        sr.Close()
                        Throw New System.ApplicationException("File extension in file " & FileName & " is incorrect.")
                    End If
                End If

                If NumCol <> LineTestLength Then
                    sr.Close()
                    Throw New System.ApplicationException("Number of columns in file " & FileName & " is incorrect.")
                End If

                ' The NP - 1 continuation lines of each record are read directly and must hold
                ' 2*NP numbers each. No blank or comment line may fall between them.
                For i = 2 To NP
                    ss = sr.ReadLine
                    GetNums(ss, Nums, NumCol)
                    If NumCol <> LineTestLength - 1 Then
                        sr.Close()
                        Throw New System.ApplicationException("Number of columns in file " & FileName & " is incorrect.")
                    End If
                Next i

                NRowsPrelim += 1
                If sr.EndOfStream Then
                    Exit Do
                End If
            End If
        Loop

        sr.Close()
        sr.Dispose()

        Dim F = 1.0, MAng As Boolean = False, mDb As Boolean = False
        If ExtractedFormat <> "" Then
            If InStr(ExtractedFormat.ToLower, " hz") > 0 Then
                F = 10 ^ -9
            End If
            If InStr(ExtractedFormat.ToLower, " khz") > 0 Then
                F = 10 ^ -6
            End If
            If InStr(ExtractedFormat.ToLower, " mhz") > 0 Then
                F = 10 ^ -3
            End If
            If InStr(ExtractedFormat.ToLower, " ma") > 0 Then
                MAng = True
            End If
            If InStr(ExtractedFormat.ToLower, " db") > 0 Then
                MAng = True
                mDb = True
            End If
        End If

        sr = New IO.StreamReader(FileName)

        A.ReDimension(NRowsPrelim, 2 * NP * NP + 1)

        Do
            ss = sr.ReadLine
            If ss Is Nothing Then
                Exit Do
            End If
            GetNums(ss, Nums, NumCol)

            If NumCol <> 0 Then
                ii += 1
                For jj = 1 To 2 * NP + 1        'Read first row, 2np+1 values
                    A(ii, jj) = Nums(jj - 1)
                Next jj

                For k = 2 To NP 'Read the line with only 2NP numbers
                    ss = sr.ReadLine
                    GetNums(ss, Nums, NumCol)
                    For jj = 1 To 2 * NP        'Read the following rows, 2np values
                        ' Continuation line k fills columns 2*NP*(k - 1) + 2 to 2*NP*k + 1. For NP
                        ' = 3 the three lines fill columns 2-7, 8-13 and 14-19.
                        A(ii, jj + 2 * NP * (k - 1) + 1) = Nums(jj - 1)
                    Next jj
                Next k
                'The line below converts phase in degrees to Re (real part) and Im
                'Convert frequency to GHz
                If F <> 1 Or MAng Or mDb Then
                    A(ii, 1) = A(ii, 1) * F
                    ' The NP*NP pairs sit at columns 2k and 2k + 1 and are converted as in Read.
                    For k = 1 To NP * NP
                        If mDb Then
                            A(ii, k * 2) = 10 ^ (A(ii, k * 2) / 20)
                        End If
                        If MAng Then
                            Dim Sm = toComplexReal(1)
                            Sm = A(ii, k * 2) * Exp(toComplex(0, 0.01745329251994329545 * A(ii, k * 2 + 1)))  'Now the real and imaginary parts are calculated
                            A(ii, k * 2) = Sm.Re
                            A(ii, k * 2 + 1) = Sm.Im
                        End If
                    Next k
                End If

                If sr.EndOfStream Then
                    Exit Do
                End If

            End If
        Loop

        sr.Close()
        sr.Dispose()
        sr = Nothing

    End Sub

    Private Sub GetNums(ByVal S As String, ByRef N As Double(), ByRef Num As Integer)

        ' Num is the count of values found. N is only ever grown, so entries past Num may be left
        ' over from an earlier line; callers must read only the first Num entries.
        Num = 0

        If Not (S = Nothing Or S = "") Then
            ' Everything from the first comment character on is dropped. The # cut is what makes a
            ' Touchstone option line count as a header line.
            If InStr(S, "\") > 0 Then     'Backslash comments
                S = Left(S, InStr(S, "\") - 1)
            End If
            If InStr(S, "/") > 0 Then     'Forward slash comments
                S = Left(S, InStr(S, "/") - 1)
            End If
            If InStr(S, "&") > 0 Then     'Ampersand comments
                S = Left(S, InStr(S, "&") - 1)
            End If
            If InStr(S, "%") > 0 Then     'Percent-sign comments
                S = Left(S, InStr(S, "%") - 1)
            End If
            If InStr(S, "#") > 0 Then     'Pound-sign or modulo comments
                S = Left(S, InStr(S, "#") - 1)
            End If
            If InStr(S, "!") > 0 Then     'Exclamation-point comments
                S = Left(S, InStr(S, "!") - 1)
            End If
            If InStr(S, "'") > 0 Then     'Apostophe comments
                S = Left(S, InStr(S, "'") - 1)
            End If

            'Remove problems that may be due to reading a file with left-parentheses, etc.
            ReplaceWithSpace(S, vbTab)
            ' Brackets, i and I, and commas become spaces, so a form like (0.5,-0.2) splits into
            ' two numbers; commas are kept where comma is the decimal separator. Example with a
            ' period decimal separator: "1e9 (0.5, -0.2) ! x" gives 1e9, 0.5 and -0.2.
            ReplaceWithSpace(S, "(")
            ReplaceWithSpace(S, ")")
            ReplaceWithSpace(S, "i")
            ReplaceWithSpace(S, "I")
            If Not System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator = "," Then
                ReplaceWithSpace(S, ",")
            End If

            S = S.Trim

            If Not (S = Nothing Or S = "") Then
                Do
                    Dim SpacePosition As Integer = InStr(S, " ")
                    If SpacePosition > 0 Then
                        Dim s1 As String = Left(S, SpacePosition - 1).Trim
                        ' Trim absorbs runs of spaces, so several separators between numbers are
                        ' fine.
                        S = Right(S, Len(S) - SpacePosition).Trim   'The part of the string after the space
                        ' Parsing stops at the first token that is not a number, and the values
                        ' before it are kept. A line that starts with text therefore gives 0
                        ' values and is treated as a header.
                        If Not IsNumericInternational(s1) Then
                            Return
                        End If
                        Num += 1
                        ReDim Preserve N(Num - 1)
                        N(Num - 1) = ValInternational(s1)
                    Else
                        If IsNumericInternational(S) Then
                            Num += 1
                            ReDim Preserve N(Num - 1)
                            N(Num - 1) = ValInternational(S)   'This checks the last number in the string (which has no spaces after it)
                        End If
                        Exit Do    'This exits if no spaces anymore.
                    End If
                Loop
            End If
        End If

    End Sub

    Private Sub ReplaceWithSpace(ByRef S As String, ByVal remove As String)

        ' Each occurrence becomes one space, so the length does not change. remove must be
        ' non-empty and must not be a space, or the loop never ends.
        Do Until InStr(S, remove) <= 0

            Dim iR As Integer = InStr(S, remove)
            Dim L As String = Left(S, iR - 1)
            Dim R As String = Right(S, Len(S) - iR)
            S = L & " " & R

        Loop

    End Sub

    ''' <summary>
    ''' Write the Complex Matrix A in binary format to the file at FileName.
    ''' </summary>
    ''' <param name="A">Complex matrix to be written to file</param>
    ''' <param name="FileName">String of the file name to be read from</param>
    ''' <remarks></remarks>
    Public Sub WriteBinary(ByVal A As ComplexMatrix, ByVal FileName As String)

        Dim fs As New IO.FileStream(FileName, IO.FileMode.Create)
        Dim bw As New IO.BinaryWriter(fs)

        ' File layout: Int32 rows, Int32 columns, then the entries row by row, each as real and
        ' imaginary Doubles in the little-endian form BinaryWriter uses. The real form has the
        ' same header with one Double per entry and no type mark, so a file must be read back with
        ' the matching overload.
        bw.Write(A.NRows)
        bw.Write(A.NCols)
        For ii As Integer = 1 To A.NRows
            For jj As Integer = 1 To A.NCols
                bw.Write(A(ii, jj).Re)
                bw.Write(A(ii, jj).Im)
            Next
        Next

        bw.Close()


    End Sub

    ''' <summary>
    ''' Read a binary Complex matrix A from a file
    ''' </summary>
    ''' <param name="A">Complex matrix to be written to file</param>
    ''' <param name="FileName">String of the file name to be read from</param>
    ''' <remarks></remarks>
    Public Sub ReadBinary(ByRef A As ComplexMatrix, ByVal FileName As String)

        Dim nr As Integer
        Dim nc As Integer

        Dim fs As New IO.FileStream(FileName, IO.FileMode.Open, IO.FileAccess.Read)
        Dim br As New IO.BinaryReader(fs)

        ' The counts are read as Int32, so they must have been written from Integer values.
        Try
            nr = br.ReadInt32()
            nc = br.ReadInt32()
            A.ReDimension(nr, nc)

            For ii As Integer = 1 To nr
                For jj As Integer = 1 To nc
                    A.Re(ii, jj) = br.ReadDouble()
                    A.Im(ii, jj) = br.ReadDouble()
                Next
            Next
        Finally
            br.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Write the RealMatrix A in binary format to the file at FileName.
    ''' </summary>
    ''' <param name="A">Real matrix to be written to file</param>
    ''' <param name="FileName">String of the file name to be read from</param>
    ''' <remarks></remarks>
    Public Sub WriteBinary(ByVal A As RealMatrix, ByVal FileName As String)

        Dim fs As New IO.FileStream(FileName, IO.FileMode.Create)
        Dim bw As New IO.BinaryWriter(fs)

        ' Same header as the complex form, with one Double per entry.
        bw.Write(A.NRows)
        bw.Write(A.NCols)
        For ii As Integer = 1 To A.NRows
            For jj As Integer = 1 To A.NCols
                bw.Write(A(ii, jj))
            Next
        Next

        bw.Close()

    End Sub

    ''' <summary>
    ''' Read a binary real matrix A from a file
    ''' </summary>
    ''' <param name="A">Real matrix to be written to file</param>
    ''' <param name="FileName">String of the file name to be read from</param>
    ''' <remarks></remarks>
    Public Sub ReadBinary(ByRef A As RealMatrix, ByVal FileName As String)

        Dim nr As Integer
        Dim nc As Integer

        Dim fs As New IO.FileStream(FileName, IO.FileMode.Open, IO.FileAccess.Read)
        Dim br As New IO.BinaryReader(fs)

        Try
            nr = br.ReadInt32()
            nc = br.ReadInt32()
            A.ReDimension(nr, nc)

            For ii As Integer = 1 To nr
                For jj As Integer = 1 To nc
                    A(ii, jj) = br.ReadDouble()
                Next
            Next
        Finally
            br.Close()
        End Try

    End Sub

    ' Miscellaneous Functions

#Region "Internationalization"

    ''' <summary>
    ''' Convert TextInput to a double with international support.
    ''' </summary>
    ''' <param name="TextInput">String to convert to a Double.</param>
    ''' <returns>Double </returns>
    ''' <remarks>Parses the text with the current culture.</remarks>
    Function ValInternational(ByVal TextInput As String) As Double
        ' Parses with the current culture, the same one IsNumericInternational tests with, so a
        ' token that passes that test does not throw here.
        Return Double.Parse(TextInput)
    End Function

    ''' <summary>
    ''' Determine whether the text can be converted to a double with international support
    ''' </summary>
    ''' <param name="TextInput">String to be tested.</param>
    ''' <returns>True if the string can be converted to a double.</returns>
    ''' <remarks></remarks>
    Function IsNumericInternational(ByVal TextInput As String) As Boolean

        Dim junk As Double
        ' Double.TryParse with its default styles accepts a leading sign, an exponent and group
        ' separators.
        Return Double.TryParse(TextInput, junk)

    End Function

#End Region

#Region "Regressions and Interpolations"

    ''' <summary>
    ''' Given Xold and Yold, returns the interplated or extrapolated values of YNew=f(Xnew) from the polynomial fit of Yold=f(XOld) of order Order.
    ''' </summary>
    ''' <param name="Xnew">RealMatrix of x-values to find the new y values at.  This is a (NNew, 1) dimensioned matrix of values.</param>
    ''' <param name="Yold">RealMatrix of y-values to be used in the polynomial regression.  This is a (NOld, 1) dimensioned matrix of values.</param>
    ''' <param name="Xold">RealMatrix of x-values to be used in the polynomial regression.  This is a (NOld, 1) dimensioned matrix of values.</param>
    ''' <param name="Order">Integer of the order of the regression.</param>
    ''' <returns>A RealMatrix( NNew, 1) of values for YNew.</returns>
    ''' <remarks> Important: This will extrapolate to values outside the range of Xold, based on the results of an n-th order polynomial fit. Make sure the data makes phsyical sense.</remarks>
    Public Function PolyInterp(ByVal Xnew As RealMatrix, ByVal Yold As RealMatrix, ByVal Xold As RealMatrix, ByVal Order As Integer)

        If Order < 1 Then
            Throw New System.ApplicationException("Order of regression must be >= 1.")
        End If

        Dim C As New RealMatrix(Order, 1, "")
        Dim ynew As New RealMatrix(Xnew.NRows, 1, "")
        Dim qnew As New RealMatrix(Xnew.NRows, 1, "")
        ' The coefficients come from the old points only. Values of Xnew outside Xold are
        ' extrapolated with the same polynomial.
        C = LinearRegressionCoefficients(Yold, Xold, Order)

        For k As Integer = 1 To Order
            If k = 1 Then
                qnew.Fill(1, 1, -1, 1, -1)
            Else
                qnew = MultiplyElementByElement(qnew, Xnew)
            End If
            ' qnew tracks the same powers of Xnew as the regression columns, so C(k) pairs with
            ' power k - 1. This routine and LinearRegressionCoefficients must build their columns
            ' the same way.
            ynew += C(k, 1) * qnew
        Next
        PolyInterp = ynew

    End Function

    ''' <summary>
    ''' Return the t_(alpha/2, n-p) function for the statistical function with alpha = 0.95.
    ''' </summary>
    ''' <param name="NUeff">This is the number of degrees of freedom for the t-distribution.</param>
    ''' <returns>Double for NUeff>=1. This is the output value of the t-distribution.</returns> 
    ''' <remarks></remarks>
    Public Function t95(ByVal NUeff As Double) As Double

        ' Non-integer degrees of freedom are accepted; only values below 1 are refused.
        If NUeff < 1 Then
            Throw New System.ApplicationException("NUeff must be greater than one.")
        End If
        'This is the table of t-values.  For an alternate instance of the Student's t-distribution, alrger or smaller t95 values are needed for larger or smaller values
        '	(1-alpha)-values.                                                                                                                               
        'Number of degrees of freedom		tv(I,1) t( alpha/2, v) for alpha=0.05
        'tv(I,1)		1	 12.71
        'tv(I,1)		2	 4.303
        'tv(I,1)		3	 3.182
        'tv(I,1)		4	 2.776
        'tv(I,1)		5	 2.571
        'tv(I,1)		6	 2.447
        'tv(I,1)		7	 2.365
        'tv(I,1)		8	 2.306
        'tv(I,1)		9	 2.262
        'tv(I,1)		10	 2.228
        'tv(I,1)		11	 2.201
        'tv(I,1)		12	 2.179
        'tv(I,1)		13	 2.16
        'tv(I,1)		14	 2.145
        'tv(I,1)		15	 2.131
        'tv(I,1)		16	 2.12
        'tv(I,1)		17	 2.11
        'tv(I,1)		18	 2.101
        'tv(I,1)		19	 2.093
        'tv(I,1)		20	 2.086
        'tv(I,1)		25	 2.06
        'tv(I,1)		30	 2.042
        'tv(I,1)		40	 2.021
        'tv(I,1)		50	 2.009
        'tv(I,1)		60	 2
        'tv(I,1)		80	 1.99
        'tv(I,1)		120	 1.98
        'tv(I,1)		infinity(NUeff>=1000)	 1.96

        Dim tv As New RealMatrix(28, 1, "")
        Dim nv As New RealMatrix(28, 1, "")
        t95 = 1.96

        nv(1, 1) = 1
        tv(1, 1) = 12.71
        nv(2, 1) = 2
        tv(2, 1) = 4.303
        nv(3, 1) = 3
        tv(3, 1) = 3.182
        nv(4, 1) = 4
        tv(4, 1) = 2.776
        nv(5, 1) = 5
        tv(5, 1) = 2.571
        nv(6, 1) = 6
        tv(6, 1) = 2.447
        nv(7, 1) = 7
        tv(7, 1) = 2.365
        nv(8, 1) = 8
        tv(8, 1) = 2.306
        nv(9, 1) = 9
        tv(9, 1) = 2.262
        nv(10, 1) = 10
        tv(10, 1) = 2.228
        nv(11, 1) = 11
        tv(11, 1) = 2.201
        nv(12, 1) = 12
        tv(12, 1) = 2.179
        nv(13, 1) = 13
        tv(13, 1) = 2.16
        nv(14, 1) = 14
        tv(14, 1) = 2.145
        nv(15, 1) = 15
        tv(15, 1) = 2.131
        nv(16, 1) = 16
        tv(16, 1) = 2.12
        nv(17, 1) = 17
        tv(17, 1) = 2.11
        nv(18, 1) = 18
        tv(18, 1) = 2.101
        nv(19, 1) = 19
        tv(19, 1) = 2.093
        nv(20, 1) = 20
        tv(20, 1) = 2.086
        nv(21, 1) = 25
        tv(21, 1) = 2.06
        nv(22, 1) = 30
        tv(22, 1) = 2.042
        nv(23, 1) = 40
        tv(23, 1) = 2.021
        nv(24, 1) = 50
        tv(24, 1) = 2.009
        nv(25, 1) = 60
        tv(25, 1) = 2
        nv(26, 1) = 80
        tv(26, 1) = 1.99
        nv(27, 1) = 120
        tv(27, 1) = 1.98
        nv(28, 1) = 1000
        tv(28, 1) = 1.96

        ' Between table rows the value is interpolated linearly in the degrees of freedom. NUeff =
        ' 22 lies between 20 (2.086) and 25 (2.06) and gives 2.0756. From 1000 upward the preset
        ' 1.96 is kept.
        If NUeff < 1000 Then
            t95 = Linterp(NUeff, tv, nv)
        End If

    End Function

    ''' <summary>
    ''' Return the polynomial coefficients of Yold=f(Xold) from a linear regression of order NOrder of column matrices X and Y.  
    ''' </summary>
    ''' <param name="X">Column RealMatrix of X values to be fit.</param>
    ''' <param name="Y">Column RealMatrix of Y values to be fit.</param>
    ''' <param name="Order">Integer of the order to fit polynomial Y=f(Xold)</param>
    ''' <returns>Column RealMatrix of coefficients, C, such that f(t)=Sum(C_k*t^k) </returns>
    ''' <remarks></remarks>
    Public Function LinearRegressionCoefficients(ByVal Y As RealMatrix, ByVal X As RealMatrix, ByVal Order As Integer) As RealMatrix

        If Order < 1 Then
            Throw New System.ApplicationException("Order of regression must be >= 1.")
        End If
        If Y.NCols <> 1 Or X.NCols <> 1 Or Y.NRows <> X.NRows Then
            Throw New System.ApplicationException("Improper dimenstions on X or Y in linear regression.")
        End If
        Dim A As New RealMatrix(Order, X.NRows, "")
        Dim qnew As New RealMatrix(X.NRows, 1, "")
        Dim Psi As New RealMatrix(Order, Order, "")
        Dim Theta As New RealMatrix(Order, 1, "")  'This will be stetched to be a the output of coefficients, so they must be initialized to 0.
        Dim D As Double
        Dim Index(Order) As Integer

        qnew.Fill(1, 1, -1, 1, -1)
        If Order > 1 Then
            For k As Integer = 2 To Order
                ' Column k is column k - 1 multiplied element by element by X. Order therefore
                ' counts the fitted coefficients, one per column, and the highest power of X is
                ' Order - 1. If the first column holds ones, Order = 2 fits C(1) + C(2)*x.
                qnew = Augment(qnew, MultiplyElementByElement(qnew.Vector(k - 1), X))
            Next
        End If

        Dim QTranspose = Transpose(qnew)
        ' Normal equations: Psi = Q'Q is Order x Order and Theta = Q'Y. Solving Psi*C = Theta
        ' gives the least-squares coefficients.
        Psi = QTranspose * qnew
        Theta = QTranspose * Y

        ' Psi is overwritten by its LU factors and Theta by the solution, so Theta is returned as
        ' the coefficient column. Index is dimensioned 0 to Order because the LU routines use
        ' entries 1 to Order.
        LuDecomposeReal(Psi, Index, D)
        LuBackSubstituteReal(Psi, Index, Theta)

        Return Theta

    End Function

    ''' <summary>
    ''' LU decomposition of square ComplexMatrix A.  Same as the routine in "Numerical Recipes" The LU-composed matrix is returned.  An an array of length A.NRows of indicies are needed in the variable Index. 
    ''' </summary>
    ''' <param name="A">Complex matrix to be Inverted.</param>
    ''' <param name="Index">Array of Integers used by the routine, of length A.NRows</param>
    ''' <param name="D">Output double, =1 or -1 for even or odd numbers of permutations by row.</param>
    ''' <remarks></remarks>
    Public Sub LuDecompose(ByRef A As ComplexMatrix, ByRef Index As Integer(), ByRef D As Double)

        If A.NRows <> A.NCols Then
            Throw New System.ApplicationException("Number of rows and columns of a complex array must be equal when inverting")
        End If
        ' vv and Index are used from 1 to NRows, so Index must have an upper bound of at least
        ' NRows.
        Dim vv(A.NRows) As Double, Aamax, Dum As Double, i, j, k, ImAx As Integer
        Dim TINY As New Complex(10 ^ -20, 0), Dum2 As New Complex(0, 0), Sum As New Complex(0, 0), One As New Complex(1, 0)

        ' D ends as +1 or -1. The determinant of the input is D times the product of the diagonal
        ' of the result. Example: [[0,1],[2,3]] swaps its rows, giving D = -1, diagonal 2 and 1,
        ' and determinant -2.
        D = 1
        For i = 1 To A.NRows
            ' vv(i) is the reciprocal of the largest magnitude in row i, so the pivot search
            ' compares entries scaled to their own row. An all-zero row cannot be scaled and is
            ' reported as singular.
            Aamax = 0
            For j = 1 To A.NRows
                If Abs(A(i, j)) > Aamax Then
                    Aamax = Abs(A(i, j))
                End If
            Next j
            If Aamax = 0 Then
                Throw New System.ApplicationException("Singular matrix")
            End If
            vv(i) = 1 / Aamax
        Next i
        ' Crout order: for column j, first finish the U entries above the diagonal, then the
        ' candidates on and below it.
        For j = 1 To A.NRows
            If j > 1 Then
                For i = 1 To j - 1
                    Sum = A(i, j)
                    If i > 1 Then
                        For k = 1 To i - 1
                            Sum -= A(i, k) * A(k, j)
                        Next k
                        A(i, j) = Sum
                    End If
                Next i
            End If
            Aamax = 0
            For i = j To A.NRows
                Sum = A(i, j)
                If j > 1 Then
                    For k = 1 To j - 1
                        Sum = Sum - A(i, k) * A(k, j)
                    Next k
                    A(i, j) = Sum
                End If
                Dum = vv(i) * Abs(Sum)
                ' With >=, the last of several equally scaled rows wins the pivot.
                If Dum >= Aamax Then
                    ImAx = i
                    Aamax = Dum
                End If
            Next i
            ' Swap whole rows, flip the parity D, and carry the row's scale factor along. Index(j)
            ' records which row came into place j, and LuBackSubstitute replays it.
            If j <> ImAx Then
                For k = 1 To A.NRows
                    Dum2 = A(ImAx, k)
                    A(ImAx, k) = A(j, k)
                    A(j, k) = Dum2
                Next k
                D = -D
                vv(ImAx) = vv(j)
            End If
            Index(j) = ImAx
            If j <> A.NRows Then
                ' An exactly zero pivot is replaced by 1e-20 so the divisions go through. A
                ' singular matrix then yields very large entries instead of an exception.
                If Abs(A(j, j)) = 0 Then
                    A(j, j) = TINY
                End If
                Dum2 = One / A(j, j)
                For k = j + 1 To A.NRows
                    A(k, j) = A(k, j) * Dum2
                Next k
            End If
        Next j
        ' On return A holds L below the diagonal (its unit diagonal is not stored) and U on and
        ' above it, for the row-permuted matrix.
        If Abs(A(A.NRows, A.NRows)) = 0 Then
            A(A.NRows, A.NRows) = TINY
        End If

    End Sub

    ''' <summary>
    ''' Back substitution of a complex square matrix A (which has been LU decomposed by a call to routine LuDecompose) and a complex column matrix B.  The solution is placed in place of the RHS matrix, B. In order to call LuBackSubstitute, you must first call LuDecompose to acquire the Index array and modify the A matrix.
    ''' </summary>
    ''' <param name="A">Complex matrix of the RHS input values.</param>
    ''' <param name="Index">Ordering scheme created on input matrix A by call to LuDecompose </param>
    ''' <param name="B">Complex column matrix of the LHS input, replaced on output by solution matrix X. </param>
    ''' <remarks></remarks>
    Public Sub LuBackSubstitute(ByRef A As ComplexMatrix, ByRef Index As Integer(), ByRef B As ComplexMatrix)

        Dim ii, ll, i, j As Integer
        Dim sum As New Complex(0, 0)

        ' A and Index must come unchanged from LuDecompose. Only column 1 of B is solved, and the
        ' same factors can be reused for further right-hand sides.
        ll = 0
        ii = 0
        For i = 1 To A.NRows
            ' Undo the row permutation as each element is used: B(Index(i)) is taken and B(i) is
            ' moved into its place.
            ll = Index(i)
            sum = B(ll, 1)
            B(ll, 1) = B(i, 1)
            ' ii marks the first non-zero entry of B. Leading zeros add nothing to the forward
            ' sums, so they are skipped.
            If ii <> 0 Then
                For j = ii To i - 1
                    sum = sum - A(i, j) * B(j, 1)
                Next j
            ElseIf Abs(sum) <> 0 Then
                ii = i
            End If
            B(i, 1) = sum
        Next i
        ' Back-substitution with U. A(i, i) is never exactly zero because LuDecompose replaced
        ' zero pivots.
        For i = A.NRows To 1 Step -1
            sum = B(i, 1)
            If i < A.NRows Then
                For j = i + 1 To A.NRows
                    sum = sum - A(i, j) * B(j, 1)
                Next j
            End If
            B(i, 1) = sum / A(i, i)
        Next i

    End Sub

    ''' <summary>
    ''' LU decomposition of square RealMatrix A.  Same as the routine in "Numerical Recipes" The LU-composed matrix is returned.  An an array of length A.NRows of indicies are needed in the variable Index. 
    ''' </summary>
    ''' <param name="A">Real matrix to be Inverted.</param>
    ''' <param name="Index">Array of Integers used by the routine, of length A.NRows</param>
    ''' <param name="D">Output double, =1 or -1 for even or odd numbers of permutations by row.</param>
    ''' <remarks></remarks>
    Public Sub LuDecomposeReal(ByRef A As RealMatrix, ByRef Index As Integer(), ByRef D As Double)

        If A.NRows <> A.NCols Then
            Throw New System.ApplicationException("Number of rows and columns of a complex array must be equal when inverting")
        End If
        Dim vv(A.NRows) As Double, Aamax, Dum As Double, i, j, k, ImAx As Integer
        Dim TINY As Double = 10 ^ -20, Sum, Dum2 As Double

        Dum2 = 0
        Sum = 0
        Dum = 0
        D = 1
        For i = 1 To A.NRows
            Aamax = 0
            For j = 1 To A.NRows
                If Abs(A(i, j)) > Aamax Then
                    Aamax = Abs(A(i, j))
                End If
            Next j
            If Aamax = 0 Then
                Throw New System.ApplicationException("Singular matrix")
            End If
            vv(i) = 1 / Aamax
        Next i
        ' Same steps as LuDecompose, on Double entries.
        For j = 1 To A.NRows
            If j > 1 Then
                For i = 1 To j - 1
                    Sum = A(i, j)
                    If i > 1 Then
                        For k = 1 To i - 1
                            Sum -= A(i, k) * A(k, j)
                        Next k
                        A(i, j) = Sum
                    End If
                Next i
            End If
            Aamax = 0
            For i = j To A.NRows
                Sum = A(i, j)
                If j > 1 Then
                    For k = 1 To j - 1
                        Sum = Sum - A(i, k) * A(k, j)
                    Next k
                    A(i, j) = Sum
                End If
                Dum = vv(i) * Abs(Sum)
                If Dum >= Aamax Then
                    ImAx = i
                    Aamax = Dum
                End If
            Next i
            If j <> ImAx Then
                For k = 1 To A.NRows
                    Dum2 = A(ImAx, k)
                    A(ImAx, k) = A(j, k)
                    A(j, k) = Dum2
                Next k
                D = -D
                vv(ImAx) = vv(j)
            End If
            Index(j) = ImAx
            If j <> A.NRows Then
                ' As in the complex version, an exactly zero pivot becomes 1e-20.
                If Abs(A(j, j)) = 0 Then
                    A(j, j) = TINY
                End If
                Dum2 = 1.0 / A(j, j)
                For k = j + 1 To A.NRows
                    A(k, j) = A(k, j) * Dum2
                Next k
            End If
        Next j
        If Abs(A(A.NRows, A.NRows)) = 0 Then
            A(A.NRows, A.NRows) = TINY
        End If

    End Sub

    ''' <summary>
    ''' Back substitution of a real square matrix A (which has been LU decomposed by a call to routine LuDecomposeReal) and a real column matrix B.  The solution is placed in place of the RHS matrix, B. In order to call LuBackSubstituteReal, you must first call LuDecomposeReal to acquire the Index array and modify the A matrix.
    ''' </summary>
    ''' <param name="A">Real matrix of the RHS input values.</param>
    ''' <param name="Index">Ordering scheme created on input matrix A by call to LuDecomposeReal </param>
    ''' <param name="B">Real column matrix of the LHS input, replaced on output by solution matrix X.</param>
    ''' <remarks></remarks>
    Public Sub LuBackSubstituteReal(ByRef A As RealMatrix, ByRef Index As Integer(), ByRef B As RealMatrix)

        Dim ii, ll, i, j As Integer
        Dim sum As Double

        sum = 0
        ll = 0
        ii = 0
        For i = 1 To A.NRows
            ll = Index(i)
            sum = B(ll, 1)
            B(ll, 1) = B(i, 1)
            If ii <> 0 Then
                For j = ii To i - 1
                    sum = sum - A(i, j) * B(j, 1)
                Next j
            ElseIf Abs(sum) <> 0 Then
                ii = i
            End If
            B(i, 1) = sum
        Next i
        For i = A.NRows To 1 Step -1
            sum = B(i, 1)
            If i < A.NRows Then
                For j = i + 1 To A.NRows
                    sum = sum - A(i, j) * B(j, 1)
                Next j
            End If
            B(i, 1) = sum / A(i, i)
        Next i

    End Sub

    ''' <summary>
    ''' Linearly interpolate value function (x,y(x)) at newX point(s)
    ''' </summary>
    ''' <param name="NewX">Column RealMatrix of new X values to interpolate to.</param>
    ''' <param name="OldY">Column RealMatrix of old Y values to interpolate from.</param>
    ''' <param name="OldX">Column RealMatrix of old X values to interpolate from.</param>
    ''' <returns> RealMatrix of new Y values </returns>
    ''' <remarks> Does not do extrapolation-- linterp(x,y,xx) imposes a constant value on the function outside the bounds of xx.</remarks>
    Public Function Linterp(ByVal NewX As RealMatrix, ByVal OldY As RealMatrix, ByVal OldX As RealMatrix, Optional ByVal myDebug As Boolean = False) As RealMatrix

        Dim NewY As New RealMatrix(NewX.NRows, 1, "")
        Dim i As Integer, j As Integer = 1

        For i = 1 To NewX.NRows

            ' j carries over from one point to the next, so NewX must be ascending as well as
            ' OldX. j never passes OldX.NRows - 1, so OldX needs at least two rows.
            Do While NewX(i, 1) > OldX(j + 1, 1) And j < OldX.NRows - 1
                j = j + 1
            Loop

            If myDebug Then
                MsgBox("Linterp k=" & i.ToString & " j=" & j.ToString, MsgBoxStyle.Information, "Debug Special")
            End If

            If NewX(i, 1) = OldX(j + 1, 1) Then   'Then the value is exactly an old X value.  This test keeps the function from blowing up.
                NewY(i, 1) = OldY(j + 1, 1)
            ElseIf NewX(i, 1) = OldX(j, 1) Then
                NewY(i, 1) = OldY(j, 1)
            Else
                ' Outside OldX the end segment's line is continued. Example: OldX = 1, 2, 4 and
                ' OldY = 10, 20, 40 give 30 at x = 3 and 50 at x = 5. OldX must be strictly
                ' ascending, or equal neighbours give a zero denominator here.
                NewY(i, 1) = OldY(j, 1) + (NewX(i, 1) - OldX(j, 1)) * (OldY(j + 1, 1) - OldY(j, 1)) / (OldX(j + 1, 1) - OldX(j, 1))
            End If

        Next i

        Return NewY

    End Function

    ''' <summary>
    ''' Linearly interpolate value function (x,y(x)) at newX point(s)
    ''' </summary>
    ''' <param name="NewX">The new X value to interpolate to.</param>
    ''' <param name="OldY">Column RealMatrix of old Y values to interpolate from.</param>
    ''' <param name="OldX">Column RealMatrix of old X values to interpolate from.</param>
    ''' <returns> The new Y value as a Double </returns>
    ''' <remarks> Does not do extrapolation-- linterp(x,y,xx) imposes a constant value on the function outside the bounds of xx.</remarks>
    Public Function Linterp(ByVal NewX As Double, ByVal OldY As RealMatrix, ByVal OldX As RealMatrix) As Double

        Dim NewY As Double
        Dim j As Integer = 1

        ' This overload restarts at j = 1 on every call, so single points may come in any order.
        ' Points outside OldX continue the end segment as above.
        Do While NewX > OldX(j + 1, 1) And j < OldX.NRows - 1
            j = j + 1
        Loop

        If NewX = OldX(j + 1, 1) Then   'Then the value is exactly an old X value.  This test keeps the function from blowing up.
            NewY = OldY(j + 1, 1)
        ElseIf NewX = OldX(j, 1) Then
            NewY = OldY(j, 1)
        Else
            NewY = OldY(j, 1) + (NewX - OldX(j, 1)) * (OldY(j + 1, 1) - OldY(j, 1)) / (OldX(j + 1, 1) - OldX(j, 1))
        End If

        Return NewY

    End Function

#End Region

#Region "Eigenfunction and Matrix Norms"

    ''' <summary>
    ''' Return the vector JSigma, given a list of 20 frequency dependent means and a symmetric 20x20 covariance matrix, Covariance 
    ''' </summary>
    ''' <param name="Covariance">RealMatrix of the covariance matrices</param>
    ''' <returns>RealMatrix of the preffered source matrix JSigma.</returns>
    ''' <remarks></remarks>
    Public Function JSigmaFromCovarianceMatrix(ByRef Covariance As RealMatrix) As RealMatrix

        Dim Eigen1D As New RealMatrix(Covariance.NRows, 1, "")
        Dim EigenVectors As New RealMatrix(Covariance.NRows, Covariance.NRows, "")
        Dim ierr = 0
        ' EigenFunction only reads Covariance, so it comes back unchanged.
        EigenFunction(Covariance, Eigen1D, EigenVectors, ierr)

        ' A convergence failure is only reported. The partly reduced eigenvectors are still scaled
        ' and returned.
        If ierr > 0 Then
            MsgBox("Error code " & ierr.ToString & " from function JSigmaFromCovarianceMatrix!", MsgBoxStyle.Exclamation, "TransistorCal")
        End If

        For j = 1 To Covariance.NRows
            If Eigen1D(j, 1) < 0 Then
                ' Negative eigenvalues of a covariance matrix can only come from round-off.
                ' Clamping them to zero keeps Math.Sqrt from returning NaN.
                Eigen1D(j, 1) = 0
            End If
            For k = 1 To Covariance.NRows
                ' Column j is scaled by sqrt(lambda_j), so the result R satisfies R*R' =
                ' V*Lambda*V' = Covariance when no eigenvalue was clamped.
                EigenVectors(k, j) = Math.Sqrt(Eigen1D(j, 1)) * EigenVectors(k, j)
            Next k
        Next j

        Return EigenVectors

    End Function

    ''' <summary>
    ''' find all the eigenvalues and eigenvectors of a real symmetric n*n matrix.based on "numerical recipes". ierr is an error code, it is 0 for normal return and 1 for failure to
    ''' find an eigenvalue in 30 iterations.
    ''' </summary>
    ''' <param name="a">A real symmetric matrix to be acted on. These values are altered.</param>
    ''' <param name="w">Eigenvalues.</param>
    ''' <param name="z">The Eigenvectors are listed correspondingly in the columns of Z.</param>
    ''' <param name="ierr">Error code.  Set to 0 if all is ok.</param>
    ''' <remarks></remarks>
    Public Sub EigenFunction(ByRef a As RealMatrix, ByRef w As RealMatrix, ByRef z As RealMatrix, ByRef ierr As Integer)

        ' Fv1 only carries the off-diagonal elements from tred2 to tql2.
        Dim n As Integer = a.NRows, Fv1 As New RealMatrix(n, 1, "")
        ' tred2 reduces the symmetric matrix to tridiagonal form and builds that transform in z.
        ' tql2 then puts the eigenvalues into w in ascending order and turns z into the matching
        ' unit eigenvectors, one per column.
        tred2(a, w, Fv1, z)
        tql2(w, Fv1, z, ierr)

    End Sub

    Private Sub tql2(ByRef d As RealMatrix, ByRef e As RealMatrix, ByRef z As RealMatrix, ByRef ierr As Integer)

        Dim n As Integer = d.NRows
        Dim i, j, k, l, m, ii, l1, l2 As Integer
        Dim c, c2, c3, dl1, el1, f, g, h, p, r, s, s2, test As Double

        ierr = 0
        If (n <> 1) Then
            For i = 2 To n
                ' tred2 leaves the off-diagonal in e(2..n). Shifting it down puts the element
                ' between d(i) and d(i+1) into e(i).
                e(i - 1, 1) = e(i, 1)
            Next i
            f = 0
            Dim b As Double = 0
            e(n, 1) = 0

            For l = 1 To n
                j = 0
                ' b keeps the largest |d| + |e| seen so far. An off-diagonal element counts as
                ' zero when adding it to b leaves b unchanged in floating point.
                h = Math.Abs(d(l, 1)) + Math.Abs(e(l, 1))
                If (b < h) Then
                    b = h
                End If

                For m = l To n
                    ' e(n) was set to 0 above, so this search always stops by m = n.
                    test = b + Math.Abs(e(m, 1))
                    If (test = b) Then
                        Exit For
                    End If
                Next m
                ' m = l means d(l) is already isolated; it becomes an eigenvalue once the
                ' accumulated shift f is added back.
                If (m <> l) Then

                    Do
                        ' The limit is thirty QL sweeps for one eigenvalue. Setting ierr = 1 and
                        ' returning at once leaves w and z unsorted and only partly reduced.
                        If (j = 30) Then

                            ierr = 1
                            Exit Sub

                        End If
                        j = j + 1
                        l1 = l + 1
                        l2 = l1 + 1
                        g = d(l, 1)
                        ' The shift comes from the leading 2x2 block. Adding dsign(r, p) gives p
                        ' and r the same sign, so the denominator does not cancel.
                        p = (d(l1, 1) - g) / (2 * e(l, 1))
                        r = pythag(p, 1)
                        d(l, 1) = e(l, 1) / (p + dsign(r, p))
                        d(l1, 1) = e(l, 1) * (p + dsign(r, p))
                        dl1 = d(l1, 1)
                        h = g - d(l, 1)
                        If (l2 <= n) Then
                            For i = l2 To n
                                d(i, 1) = d(i, 1) - h
                            Next i
                        End If
                        ' f accumulates every shift subtracted from the diagonal; it is added back
                        ' to d(l) after convergence.
                        f += h

                        p = d(m, 1)
                        c = 1
                        c2 = c
                        el1 = e(l1, 1)
                        s = 0
                        ' Chase the bulge from m - 1 down to l with plane rotations. Each rotation
                        ' is also applied to columns i and i + 1 of z, so the eigenvectors stay in
                        ' step with d.
                        For ii = 1 To m - l
                            c3 = c2
                            c2 = c
                            s2 = s
                            i = m - ii
                            g = c * e(i, 1)
                            h = c * p
                            r = pythag(p, e(i, 1))
                            e(i + 1, 1) = s * r
                            s = e(i, 1) / r
                            c = p / r
                            p = c * d(i, 1) - s * g
                            d(i + 1, 1) = h + s * (c * g + s * d(i, 1))
                            For k = 1 To n
                                h = z(k, i + 1)
                                z(k, i + 1) = s * z(k, i) + c * h
                                z(k, i) = c * z(k, i) - s * h
                            Next k
                        Next ii
                        p = -s * s2 * c3 * el1 * e(l, 1) / dl1
                        e(l, 1) = s * p
                        d(l, 1) = c * p
                        test = b + Math.Abs(e(l, 1))
                        ' Converged when e(l) has become negligible by the same test as above.
                        If (test <= b) Then
                            Exit Do
                        End If
                    Loop
                End If
                d(l, 1) = d(l, 1) + f
            Next l
            ' Selection sort into ascending eigenvalues. Each swap in d also swaps the matching
            ' columns of z.
            For ii = 2 To n
                i = ii - 1
                k = i
                p = d(i, 1)
                For j = ii To n
                    If (d(j, 1) >= p) Then
                        Continue For
                    End If
                    k = j
                    p = d(j, 1)
                Next j
                If (k = i) Then
                    Continue For
                End If
                d(k, 1) = d(i, 1)
                d(i, 1) = p
                For j = 1 To n
                    p = z(j, i)
                    z(j, i) = z(j, k)
                    z(j, k) = p
                Next j
            Next ii
        End If

    End Sub

    Private Sub tred2(ByRef a As RealMatrix, ByRef d As RealMatrix, ByRef e As RealMatrix, ByRef z As RealMatrix)

        Dim i, j, k, l, n, ii, jp1 As Integer
        Dim f, g, h, hh, scale As Double
        n = a.NRows

        ' Only the lower triangle of a, a(j, i) with j >= i, is read, and a is never written. The
        ' upper triangle may therefore hold anything.
        For i = 1 To n
            For j = i To n
                z(j, i) = a(j, i)
            Next j
            d(i, 1) = a(n, i)
        Next i
        If n <> 1 Then
            For ii = 2 To n
                i = n + 2 - ii
                l = i - 1
                h = 0
                scale = 0
                ' scale is the sum of |d(k)| over the row. Dividing by it before squaring keeps h
                ' from overflowing or underflowing.
                If (l >= 2) Then
                    For k = 1 To l
                        scale += Math.Abs(d(k, 1))
                    Next k
                End If
                ' When l < 2 or the row is all zero there is nothing to reduce. The Householder
                ' step is skipped and that row and column of z are cleared.
                If (scale = 0) Then
                    e(i, 1) = d(l, 1)
                    For j = 1 To l
                        d(j, 1) = z(l, j)
                        z(i, j) = 0
                        z(j, i) = 0
                    Next j
                Else
                    For k = 1 To l
                        d(k, 1) = d(k, 1) / scale
                        h += d(k, 1) * d(k, 1)
                    Next k
                    f = d(l, 1)
                    ' g takes the sign opposite to f, so f - g adds magnitudes instead of
                    ' cancelling.
                    g = -dsign(Math.Sqrt(h), f)
                    e(i, 1) = scale * g
                    h -= f * g
                    d(l, 1) = f - g
                    For j = 1 To l
                        e(j, 1) = 0
                    Next j

                    For j = 1 To l
                        f = d(j, 1)
                        z(j, i) = f
                        g = e(j, 1) + z(j, j) * f
                        jp1 = j + 1
                        If (l >= jp1) Then
                            For k = jp1 To l
                                g += z(k, j) * d(k, 1)
                                e(k, 1) += z(k, j) * f
                            Next k
                        End If
                        e(j, 1) = g
                    Next j

                    f = 0
                    For j = 1 To l
                        e(j, 1) /= h
                        f += e(j, 1) * d(j, 1)
                    Next j
                    ' hh adjusts e so that the rank-two update of z below keeps the reduced matrix
                    ' symmetric.
                    hh = f / (h + h)

                    For j = 1 To l
                        e(j, 1) -= hh * d(j, 1)
                    Next j

                    For j = 1 To l
                        f = d(j, 1)
                        g = e(j, 1)

                        For k = j To l
                            z(k, j) = z(k, j) - f * e(k, 1) - g * d(k, 1)
                        Next k
                        d(j, 1) = z(l, j)
                        z(i, j) = 0
                    Next j
                End If
                d(i, 1) = h
            Next ii
            ' Accumulate the Householder transformations into z, so tql2 can rotate them into
            ' eigenvectors.
            For i = 2 To n
                l = i - 1
                z(n, l) = z(l, l)
                z(l, l) = 1
                h = d(i, 1)
                If (h <> 0) Then
                    For k = 1 To l
                        d(k, 1) = z(k, i) / h
                    Next k

                    For j = 1 To l
                        g = 0
                        For k = 1 To l
                            g = g + z(k, i) * z(k, j)
                        Next k

                        For k = 1 To l
                            z(k, j) = z(k, j) - g * d(k, 1)
                        Next k
                    Next j
                End If

                For k = 1 To l
                    z(k, i) = 0
                Next k
            Next i
        End If

        ' On exit d holds the diagonal, e(2..n) the sub-diagonal with e(1) = 0, and z the
        ' orthogonal transform.
        For i = 1 To n
            d(i, 1) = z(n, i)
            z(n, i) = 0
        Next i
        z(n, n) = 1
        e(1, 1) = 0

    End Sub

    Private Function pythag(ByVal a As Double, ByVal b As Double) As Double

        Dim p, r, s, t, u As Double

        ' Returns sqrt(a^2 + b^2) without squaring a or b, so large or tiny inputs neither
        ' overflow nor underflow. pythag(3, 4) gives 5 and pythag(0, 0) gives 0.
        p = Math.Abs(a)
        If (p < Math.Abs(b)) Then
            p = Math.Abs(b)
        End If
        If (p <> 0) Then
            r = Math.Abs(a)
            If (r > Math.Abs(b)) Then
                r = Math.Abs(b)
            End If
            ' r starts as (smaller / larger)^2, at most 1. Each pass grows p toward the hypotenuse
            ' and shrinks r, ending when r is too small to change 4 + r.
            r = (r / p) ^ 2
            While (True)
                t = 4 + r
                If (t = 4) Then
                    Exit While
                End If
                s = r / t
                u = 1 + 2 * s
                p = u * p
                r = (s / u) ^ 2 * r
            End While
        End If
        pythag = p

    End Function

    Private Function dsign(ByVal a As Double, ByVal b As Double) As Double

        Dim x As Double
        ' Returns |a| with the sign of b; b = 0 gives +|a|.
        x = Math.Abs(a)

        If (b < 0) Then
            x = -x
        End If
        dsign = x

    End Function


#End Region

#Region "Brent's Algorithm and Linear Fitting of a Complex Function."

    ''' <summary>
    ''' Return the minimum of the function "f" in the interval (ax,bx) to accuracy tol using Brent's method.
    ''' </summary>
    ''' <param name="ax">Beginning value of minimization range.</param>
    ''' <param name="bx">Ending value of minimization range.</param>
    ''' <param name="cx">Intermediate value of minimization range: ax<cx<bx.</param>
    ''' <param name="f">Object whose method f(x) is the function to be minimized by varying x</param>
    ''' <param name="fmin">Minimum value of function f(x)(rejoice!)</param>
    ''' <param name="xmin">Variable x at which function f is  minimized.</param>
    ''' <param name="tol">Tolerance (optional parameter)  </param>
    ''' <param name="ITMAX">Maximum number of iterations (so convergence cannot go on forever).</param>
    ''' <remarks> Caltulated value for the minimum, stored in xmin, replaces old value b.  </remarks>
    Public Sub Brent(ByVal ax As Double, ByVal bx As Double, ByVal cx As Double, ByRef f As Object, _
                     ByRef fmin As Double, ByRef xmin As Double, Optional tol As Double = 10 ^ -7, Optional ITMAX As Integer = 100)

        ' a and b bracket the minimum and must be in ascending order, though the input abscissas need not be.
        ' x is the point with the lowest function value found so far, w the point with the second lowest value,
        ' v the previous value of w, and u the point most recently evaluated.
        ' e is the distance moved on the step before last, d the step just taken.
        'CGOLD is the golden ratio .381966, ZEPS protects against a minimum at exactly zero.

        Const CGOLD As Double = 0.381966
        Const ZEPS As Double = 1.0E-10

        Dim a, b, d, etemp, fu, fv, fw, fx, p, q, r, tol1, tol2, u, v, w, x, xm As Double
        Dim e As Double = 0 'The step before last must start at zero.

        ' The bracket is built from ax and cx only, so swapping them gives the same bracket. bx is
        ' the first trial point and should lie between them.
        If ax < cx Then    'These put a and b in increasing order. 
            a = ax
        Else
            a = cx
        End If

        If ax > cx Then
            b = ax
        Else
            b = cx
        End If

        w = bx
        v = bx
        x = bx
        ' f is late-bound: any object with a method f that takes a Double and returns a number
        ' will work. This first call plus one per iteration gives at most ITMAX + 1 evaluations.
        fw = f.f(x)
        fv = fw
        fx = fw
        For Iter = 1 To ITMAX      'Main loop starts here
            xm = 0.5 * (a + b)
            ' ZEPS keeps tol1 positive when x is 0, so the stopping test and the minimum step
            ' still work at the origin.
            tol1 = tol * Math.Abs(x) + ZEPS
            tol2 = 2 * tol1
            ' |x - xm| + (b - a)/2 equals the larger of x - a and b - x. So this stops once both
            ' ends of the bracket lie within tol2 of x. With tol = 1e-7 and x = 2, tol1 is
            ' 2.001e-7 and tol2 is about 4.0e-7.
            If Math.Abs(x - xm) <= (tol2 - 0.5 * (b - a)) Then     'Test whether done here
                xmin = x
                fmin = fx
                Exit Sub
            End If

            If Math.Abs(e) > tol1 Then               'Construct trial parabolic fit
                r = (x - w) * (fx - fv)
                q = (x - v) * (fx - fw)
                p = (x - v) * q - (x - w) * r
                q = 2 * (q - r)

                If q > 0 Then
                    p = -p    'This is just to get a proper sign on the next line
                End If

                q = Math.Abs(q)
                etemp = e
                e = d

                'This tests whether the parabolic step is acceptable and stays inside the interval a, b
                If Math.Abs(p) >= Math.Abs(0.5 * q * etemp) Or p <= q * (a - x) Or p >= q * (b - x) Then
                    ' The parabola was rejected. Take a golden-section fraction of the larger of
                    ' the two sub-intervals, so the bracket keeps shrinking.
                    If x >= xm Then
                        e = a - x
                    Else
                        e = b - x
                    End If
                    d = CGOLD * e

                    'A parabolic fit is now chosen.
                Else
                    d = p / q           'A parabolic step
                    u = x + d
                    ' A trial point within tol2 of either bracket end is replaced by a step of
                    ' tol1 toward the midpoint.
                    If u - a < tol2 Or b - u < tol2 Then
                        d = CLanguageSIGN(tol1, xm - x)
                    End If
                End If
            Else                        'A golden-section step
                If x >= xm Then
                    e = a - x
                Else
                    e = b - x
                End If
                d = CGOLD * e
            End If

            'The next evaluation point is chosen here.
            If Math.Abs(d) >= tol1 Then
                ' Steps shorter than tol1 are lengthened to tol1 with the same sign, so f is never
                ' evaluated twice at nearly the same x.
                u = x + d
            Else
                u = x + CLanguageSIGN(tol1, d)
            End If

            fu = f.f(u)    'This is the one function evaluation per iteration.

            'Now decide what to do with the function evaluation
            If fu <= fx Then
                ' u is at least as good as x. The bracket end on the far side of x moves to x, and
                ' u becomes the new best point.
                If u >= x Then
                    a = x
                Else
                    b = x
                End If
                SHFT(v, w, x, u)    'Shift up all the variables in the formula.
                SHFT(fv, fw, fx, fu)
            Else
                If u < x Then        'When f(u) > f(x), the function evaluation at u is used to reset the
                    a = u        'lower or upper bound
                Else
                    b = u
                End If

                ' u is worse than x but may still beat w or v. Those two are kept as the other
                ' points of the next parabola.
                If fu <= fw Or w = x Then
                    v = w
                    w = u
                    fv = fw
                    fw = fu
                ElseIf fu <= fv Or v = x Or v = w Then
                    v = u
                    fv = fu
                End If
            End If
        Next

        ' After ITMAX iterations a message box is shown, but the best point so far is still
        ' returned. The outputs alone do not show that the tolerance was not reached.
        MsgBox("Too many iterations (" & ITMAX.ToString & ") in Brent. Did not converge.", MsgBoxStyle.Information, "ComplexNumberClass:modComplexFunctions:Brent")
        xmin = x
        fmin = fx
        Exit Sub

    End Sub

    Private Sub SHFT(ByRef a As Double, ByRef b As Double, ByRef c As Double, ByRef d As Double)

        ' Shifts the values one place: a takes b, b takes c, c takes d. d itself is left as it
        ' was.
        a = b
        b = c
        c = d

    End Sub

    Private Function CLanguageSIGN(ByVal a As Double, ByVal b As Double) As Double
        ' Returns the magnitude of a with the sign of b; b = 0 counts as positive.
        If b >= 0 Then
            CLanguageSIGN = Math.Abs(a)
        Else
            CLanguageSIGN = -Math.Abs(a)
        End If
    End Function

    ' Linear Least Squares Fit
    ''' <summary>
    ''' Uses linear least-squares fit for p given Alpha and BETA where ALPHA= BETA*p+ weight.
    ''' </summary>
    ''' <param name="p">ComplexMatrix of initial guesses and answers</param>
    ''' <param name="Alpha">Complex matrix to be fit</param>
    ''' <param name="Beta">Complex mapping matrix</param>
    ''' <param name="Weights">Weighting factors for the measurments.  These are covariances.</param>
    ''' <remarks>Uses linear least-squares fit for p given Alpha and BETA where ALPHA= BETA*p+ weight.  Beta and Weights can be numerics. </remarks>
    Public Sub LinearFit(ByRef p As ComplexMatrix, ByVal Alpha As ComplexMatrix, ByVal Beta As ComplexMatrix, ByRef Weights As RealMatrix)

        Dim SigmaAlpha As Double
        For k As Integer = 1 To Weights.NRows
            ' Only columns 2 and 3 of Weights are used. Each row of Alpha and Beta is multiplied
            ' by the magnitude of that pair, so both need at least Weights.NRows rows.
            SigmaAlpha = Math.Sqrt(Weights(k, 2) * Weights(k, 2) + Weights(k, 3) * Weights(k, 3))
            Alpha(k, 1) = SigmaAlpha * Alpha(k, 1) 'Weight the measurements
            For j As Integer = 1 To Beta.NCols
                Beta(k, j) = SigmaAlpha * Beta(k, j) 'Weight beta
            Next j
        Next k
        LinearFit(p, Alpha, Beta)

    End Sub

    ''' <summary>
    ''' Uses linear least-squares fit for p given Alpha and BETA where ALPHA= BETA*p.
    ''' </summary>
    ''' <param name="p">ComplexMatrix of initial guesses and answers</param>
    ''' <param name="Alpha">Complex matrix to be fit</param>
    ''' <param name="Beta">Complex mapping matrix</param>
    ''' <remarks></remarks>
    Public Sub LinearFit(ByRef p As ComplexMatrix, ByRef Alpha As ComplexMatrix, ByRef Beta As ComplexMatrix)

        Dim HermBeta As New ComplexMatrix(p.NRows, Alpha.NRows)

        HermBeta = ConjTranspose(Beta)
        ' p is overwritten with the normal-equations solution (B^H B)^-1 B^H Alpha. This needs
        ' Beta to have independent columns and at least as many rows as columns.
        p = (HermBeta * Beta) ^ -1 * (HermBeta * Alpha)

    End Sub

    ''' <summary>
    ''' Compute the two-port transmission-parameters for cascading from the 2x2 S-parameter matrix S;
    ''' </summary>
    ''' <param name="S">Input S matrix, must be 2x2 on input</param>
    ''' <returns>Complex matrix </returns>
    ''' <remarks></remarks>
    Public Function TFromS(ByVal S As ComplexMatrix) As ComplexMatrix

        Dim T = New ComplexMatrix(2, 2)
        Dim one As New Complex(1.0, 0)
        If S.NCols <> 2 Or S.NRows <> 2 Then
            Throw New System.ApplicationException("Scattering-parameter matrix must be 2x2 in call to TFromS.")
        End If
        ' With this definition [b1; a1] = T*[a2; b2], so network A followed by network B has T =
        ' T_A*T_B. S21 must be non-zero.
        T(1, 1) = -(S(1, 1) * S(2, 2) - S(1, 2) * S(2, 1)) / S(2, 1)
        T(2, 2) = one / S(2, 1)
        T(1, 2) = S(1, 1) / S(2, 1)
        T(2, 1) = -S(2, 2) / S(2, 1)
        TFromS = T

    End Function

    ''' <summary>
    ''' Compute the 2x2 S-parameter matrix from the two-port transmission-parameter matrix T;
    ''' </summary>
    ''' <param name="T">Input T matrix, must be 2x2 on input</param>
    ''' <returns>Complex matrix</returns>
    ''' <remarks></remarks>
    Public Function SFromT(ByVal T As ComplexMatrix) As ComplexMatrix

        Dim S = New ComplexMatrix(2, 2)
        Dim one As New Complex(1.0, 0)
        If T.NCols <> 2 Or T.NRows <> 2 Then
            Throw New System.ApplicationException("Transmission-parameter matrix must be 2x2 in call to SFromT.")
        End If
        ' This is the exact inverse of TFromS: SFromT(TFromS(S)) returns S. T22 must be non-zero.
        S(1, 2) = (T(1, 1) * T(2, 2) - T(1, 2) * T(2, 1)) / T(2, 2)
        S(2, 1) = one / T(2, 2)
        S(1, 1) = T(1, 2) / T(2, 2)
        S(2, 2) = -T(2, 1) / T(2, 2)
        SFromT = S

    End Function

    ''' <summary>
    ''' Compute the 2x2 M-parameter matrix from S; Z is returned.
    ''' </summary>
    ''' <param name="S">Input s-parameter matrix, must be 2x2 on input.</param>
    ''' <returns>Complex matrix</returns>
    ''' <remarks></remarks>
    Public Function ZFromS(ByRef S As ComplexMatrix) As ComplexMatrix

        Dim Z = New ComplexMatrix(2, 2)
        Dim One = New ComplexMatrix(2, 2)
        For k As Integer = 1 To S.NRows
            One(k, k) = toComplex(1, 0)
        Next
        Return (One - S) ^ -1 * (One + S)

    End Function

    ''' <summary>
    ''' Compute the 2x2 M-parameter matrix from S; Y is returned.
    ''' </summary>
    ''' <param name="S">Input s-parameter matrix, must be 2x2 on input.</param>
    ''' <returns>Complex matrix</returns>
    ''' <remarks></remarks>
    Public Function YFromS(ByRef S As ComplexMatrix) As ComplexMatrix

        Dim Z = New ComplexMatrix(2, 2)
        Dim One = New ComplexMatrix(2, 2)
        For k As Integer = 1 To S.NRows
            One(k, k) = toComplex(1, 0)
        Next
        ' Normalized admittance (I + S)^-1*(I - S); S = 0 gives I.
        Return (One + S) ^ -1 * (One - S)

    End Function

    ''' <summary>
    ''' Compute the 2x2 S-parameter matrix from Y; S is returned.
    ''' </summary>
    ''' <param name="Y">Input admittance-parameter matrix, must be 2x2 on input.</param>
    ''' <returns>Complex matrix </returns>
    ''' <remarks></remarks>
    Public Function SFromY(ByRef Y As ComplexMatrix) As ComplexMatrix

        Dim S = New ComplexMatrix(2, 2)
        Dim One = New ComplexMatrix(2, 2)
        For k As Integer = 1 To Y.NRows
            One(k, k) = toComplex(1, 0)
        Next
        ' Inverse of YFromS: (I - Y)*(I + Y)^-1, with Y normalized to the reference admittance.
        Return (One - Y) * (One + Y) ^ -1

    End Function

    ''' <summary>
    ''' Compute the 2x2 S-parameter matrix from Z; S is returned.
    ''' </summary>
    ''' <param name="Z">Input M-parameter matrix, must be 2x2 on input.</param>
    ''' <returns>Complex matrix</returns>
    ''' <remarks></remarks>
    Public Function SFromZ(ByRef Z As ComplexMatrix) As ComplexMatrix

        Dim S = New ComplexMatrix(2, 2)
        Dim One = New ComplexMatrix(2, 2)
        For k As Integer = 1 To Z.NRows
            One(k, k) = toComplex(1, 0)
        Next
        Return (Z - One) * (Z + One) ^ -1

    End Function

    ''' <summary>
    ''' Return twice the input. 
    ''' </summary>
    ''' <param name="m">Insert integer</param>
    ''' <returns>2*m</returns>
    ''' <remarks></remarks>
    Public Function dummy(ByVal m As Integer) As Integer

        dummy = 2 * m

    End Function

#End Region

    ''' <summary>
    ''' Function to calculate the S-parameter matrix of the cascaded, and each-port feedback, result from the S-matrices of two4-port networks denoted OA and OB.  The resulting, cascaded, network, has components [S1, S12; S21, S22].  Function does NOT check whether S1 and S22 have magnitudes l/8 3/8 or 5/8; this may happen when solving quadratice equations or when the denominator (1-S22(B)*S11(A)) tends to zero.  If one of these factors gets too close to zero, please check the S-parameter matrix of the result (on the fringes of stability) for errors.  Similarly, Abs(S1) and Abs(S22) should be less than 1 for stability of the 4-port network.
    ''' </summary>
    ''' <param name="S1">2x2 Object matrix S1 of S-parameter values</param>
    ''' <param name="S2">2x2 object matrix S2 of S-parameter values</param>
    ''' <returns>2x2 object matrix of S-parameters for the cascaded network. </returns>
    ''' <remarks></remarks>
    Public Function CascadeSParams(ByVal S1 As ComplexMatrix, ByVal S2 As ComplexMatrix) As ComplexMatrix

        Dim TempMatrix = New ComplexMatrix(2, 2)
        Dim One As New Complex(0, 0)

        ' This denominator, 1 - S2(1,1)*S1(2,2), accounts for repeated reflections between the two
        ' networks and divides every result term.
        One = toComplex(1, 0) - S2(1, 1) * S1(2, 2)       'Here One = 1-SB11*SA22

        ' Only an exact zero is replaced, by 1e-20, so the results become very large instead of
        ' failing.
        If One.Re = 0 And One.Im = 0 Then    'There may be a divide-by-zero error and, if necessary, 
            One = toComplex(10 ^ -20, 0)    'One is changed from a disaster (divide by 0).
        End If

        ' Example: two ideal through connections [[0,1],[1,0]] give denominator 1 and a through
        ' connection again.
        TempMatrix(1, 1) = S1(1, 1) + S1(1, 2) * S2(1, 1) * S1(2, 1) / One
        TempMatrix(2, 2) = S2(2, 2) + S2(2, 1) * S1(2, 2) * S2(1, 2) / One
        TempMatrix(1, 2) = S1(1, 2) * S2(1, 2) / One
        TempMatrix(2, 1) = S2(2, 1) * S1(2, 1) / One
        CascadeSParams = TempMatrix

    End Function

#Region "Matrix Normalizations"

    ''' <summary>
    ''' Return the two eigenvalues of the 2x2 complex matrix A.
    ''' </summary>
    ''' <param name="A">2x2 complex matrix to be acted on.</param>
    ''' <returns>2x1 complex matrix of the eigenvalues.</returns>
    ''' <remarks>Uses lambda=(A11+A22)/2 +/- Sqrt((A11-A22)^2+4*A12*A21)/2</remarks>
    Public Function EigenValuesOf2x2(ByVal A As ComplexMatrix) As ComplexMatrix

        Dim HalfTrace As New Complex(0, 0)
        Dim DiffSquared As New Complex(0, 0)
        Dim HalfRoot As New Complex(0, 0)

        HalfTrace = (A(1, 1) + A(2, 2)) / 2
        Dim CrossTerm = 4 * A(1, 2) * A(2, 1)
        DiffSquared = (A(1, 1) - A(2, 2)) ^ 2
        ' Sqrt takes the principal root, so Eigen(1,1) carries the + root. Example: [[2,1],[1,2]]
        ' gives 3 and 1.
        HalfRoot = Sqrt(CrossTerm + DiffSquared) / 2

        Dim Eigen As New ComplexMatrix(2, 1)
        Eigen(1, 1) = HalfTrace + HalfRoot
        Eigen(2, 1) = HalfTrace - HalfRoot
        Return Eigen

    End Function

    ''' <summary>
    ''' Return the largest magnitude of the eigenvalues of A'*A for the 2x2 complex matrix A.
    ''' </summary>
    ''' <param name="A">2x2 complex matrix to be acted on.</param>
    ''' <returns>Real largest eigenvalue magnitude.</returns>
    ''' <remarks></remarks>
    Public Function EuclideanMatrixNormOf2x2(ByVal A As ComplexMatrix) As Double

        Dim AHA As New ComplexMatrix(2, 2)
        AHA = ConjTranspose(A) * A
        Dim Eigen As New ComplexMatrix(2, 1)
        Eigen = EigenValuesOf2x2(AHA)

        Dim MaxEigen As Double = Abs(Eigen(1, 1))
        If Abs(Eigen(2, 1)) > MaxEigen Then
            MaxEigen = Abs(Eigen(2, 1))
        End If
        Return Math.Sqrt(MaxEigen)

    End Function

    ''' <summary>
    ''' Infinity-Norm of the matrix A, maximum sum of the absolute values.
    ''' </summary>
    ''' <param name="A">Complex matrix of arbitrary size to calculate the Infinity-Norm.</param>
    ''' <returns>Real maximum sum.</returns>
    ''' <remarks></remarks>
    Public Function InfinityMatrixNorm(ByVal A As ComplexMatrix) As Double
        Dim Col = New RealMatrix(A.NCols, 1, "")
        Dim maxrow As Double = 0
        Dim sum As Double
        ' Largest row sum of magnitudes: [[1,-2],[3,4]] gives 7, and an empty matrix gives 0.
        For l = 1 To A.NRows
            sum = 0
            For k = 1 To A.NCols
                sum += Abs(A(l, k))
            Next k
            If sum > maxrow Then
                maxrow = sum
            End If
        Next l

        Return maxrow

    End Function

    ''' <summary>
    ''' One-Norm of the matrix A, maximum sum of the absolute values.
    ''' </summary>
    ''' <param name="A">Complex matrix of arbitrary size to calculate the One-Norm.</param>
    ''' <returns>Real maximum sum.</returns>
    ''' <remarks></remarks>
    Public Function OneMatrixNorm(ByVal A As ComplexMatrix) As Double

        ' Transposing turns column sums into row sums, so the same matrix gives 6.
        Return InfinityMatrixNorm(Transpose(A))

    End Function


#End Region


End Module
