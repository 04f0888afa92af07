' A stand-in for the ALGLIB numerical library: the members the post-processors call (complex numbers,
' Levenberg-Marquardt fitting of a residual vector, complex and real FFTs). The work is handed on to
' MathNet.Numerics.
Imports MathNet.Numerics.LinearAlgebra
Imports MathNet.Numerics.Optimization
Imports MathNet.Numerics.IntegralTransforms

Partial Public Class alglib

    ''' <summary>A complex number with public real part x and imaginary part y.</summary>
    Public Structure complex
        Public x As Double
        Public y As Double
        Public Sub New(ByVal re As Double, ByVal im As Double)
            x = re
            y = im
        End Sub
        Public Shared Operator *(ByVal a As complex, ByVal b As complex) As complex
            Return New complex(a.x * b.x - a.y * b.y, a.x * b.y + a.y * b.x)
        End Operator
        Public Shared Operator *(ByVal a As complex, ByVal b As Double) As complex
            Return New complex(a.x * b, a.y * b)
        End Operator
        Public Shared Operator *(ByVal a As Double, ByVal b As complex) As complex
            Return New complex(a * b.x, a * b.y)
        End Operator
        Public Shared Operator +(ByVal a As complex, ByVal b As complex) As complex
            Return New complex(a.x + b.x, a.y + b.y)
        End Operator
        Public Shared Operator -(ByVal a As complex, ByVal b As complex) As complex
            Return New complex(a.x - b.x, a.y - b.y)
        End Operator
    End Structure

    ''' <summary>Residual callback: fills fi with the m residuals at the point x.</summary>
    Public Delegate Sub ndimensional_fvec(ByVal x() As Double, ByVal fi() As Double, ByVal obj As Object)
    ''' <summary>Progress callback, called after each accepted step.</summary>
    Public Delegate Sub ndimensional_rep(ByVal x() As Double, ByVal func As Double, ByVal obj As Object)

    ''' <summary>Levenberg-Marquardt fit state: n unknowns, m residuals, numerical Jacobian.</summary>
    Public Class minlmstate
        Public n As Integer
        Public m As Integer
        Public x() As Double
        Public diffstep As Double
        Public epsg As Double
        Public epsf As Double
        Public epsx As Double
        Public maxits As Integer
        Public iterationscount As Integer
        Public terminationtype As Integer
    End Class

    Public Class minlmreport
        Public iterationscount As Integer
        Public terminationtype As Integer
        Public nfunc As Integer
    End Class

    Public Shared Sub minlmcreatev(ByVal n As Integer, ByVal m As Integer, ByVal x() As Double, ByVal diffstep As Double, ByRef state As minlmstate)
        state = New minlmstate()
        state.n = n
        state.m = m
        state.x = CType(x.Clone(), Double())
        state.diffstep = diffstep
    End Sub

    ''' <summary>Stopping conditions; zero leaves the condition at a small default, maxits zero means no limit.</summary>
    Public Shared Sub minlmsetcond(ByVal state As minlmstate, ByVal epsg As Double, ByVal epsf As Double, ByVal epsx As Double, ByVal maxits As Integer)
        state.epsg = epsg
        state.epsf = epsf
        state.epsx = epsx
        state.maxits = maxits
    End Sub

    ''' <summary>Minimises the sum of squares of the residuals fvec returns, starting from the point given to minlmcreatev.</summary>
    Public Shared Sub minlmoptimize(ByVal state As minlmstate, ByVal fvec As ndimensional_fvec, ByVal rep As ndimensional_rep, ByVal obj As Object)
        Dim m As Integer = state.m
        Dim nfunc As Integer = 0
        ' The model value is the residual vector; the observations are zero, so the fit drives it to zero.
        Dim f As Func(Of Vector(Of Double), Vector(Of Double), Vector(Of Double)) =
            Function(p As Vector(Of Double), xs As Vector(Of Double)) As Vector(Of Double)
                Dim fi(m - 1) As Double
                fvec(p.ToArray(), fi, obj)
                nfunc += 1
                Return Vector(Of Double).Build.DenseOfArray(fi)
            End Function
        Dim xs0 As Vector(Of Double) = Vector(Of Double).Build.Dense(m, Function(i) i)
        Dim ys0 As Vector(Of Double) = Vector(Of Double).Build.Dense(m)
        Dim model As IObjectiveModel = ObjectiveFunction.NonlinearModel(f, xs0, ys0)
        Dim tiny As Double = 0.000000000000001
        Dim minimizer As New LevenbergMarquardtMinimizer(0.001,
            If(state.epsg > 0, state.epsg, tiny), If(state.epsx > 0, state.epsx, tiny),
            If(state.epsf > 0, state.epsf, tiny), If(state.maxits > 0, state.maxits, -1))
        Dim result As NonlinearMinimizationResult = minimizer.FindMinimum(model, Vector(Of Double).Build.DenseOfArray(state.x))
        state.x = result.MinimizingPoint.ToArray()
        state.iterationscount = result.Iterations
        state.terminationtype = CInt(result.ReasonForExit)
        If rep IsNot Nothing Then
            Dim fi(m - 1) As Double
            fvec(state.x, fi, obj)
            Dim s As Double = 0
            For Each v As Double In fi
                s += v * v
            Next
            rep(state.x, s, obj)
        End If
    End Sub

    Public Shared Sub minlmresults(ByVal state As minlmstate, ByRef x() As Double, ByRef rep As minlmreport)
        x = CType(state.x.Clone(), Double())
        rep = New minlmreport()
        rep.iterationscount = state.iterationscount
        rep.terminationtype = state.terminationtype
    End Sub

    Private Shared Function ToNumerics(ByVal a() As complex) As System.Numerics.Complex()
        Dim r(a.Length - 1) As System.Numerics.Complex
        For i As Integer = 0 To a.Length - 1
            r(i) = New System.Numerics.Complex(a(i).x, a(i).y)
        Next
        Return r
    End Function

    Private Shared Function FromNumerics(ByVal a() As System.Numerics.Complex) As complex()
        Dim r(a.Length - 1) As complex
        For i As Integer = 0 To a.Length - 1
            r(i) = New complex(a(i).Real, a(i).Imaginary)
        Next
        Return r
    End Function

    ''' <summary>Forward DFT in place: y(k) = sum x(j) exp(-2 pi i j k / n), unscaled.</summary>
    Public Shared Sub fftc1d(ByRef a() As complex)
        Dim w() As System.Numerics.Complex = ToNumerics(a)
        Fourier.Forward(w, FourierOptions.Matlab)
        a = FromNumerics(w)
    End Sub

    ''' <summary>Inverse DFT in place, scaled by 1/n, so fftc1dinv undoes fftc1d.</summary>
    Public Shared Sub fftc1dinv(ByRef a() As complex)
        Dim w() As System.Numerics.Complex = ToNumerics(a)
        Fourier.Inverse(w, FourierOptions.Matlab)
        a = FromNumerics(w)
    End Sub

    ''' <summary>Forward DFT of a real sequence: all n bins.</summary>
    Public Shared Sub fftr1d(ByVal a() As Double, ByRef f() As complex)
        Dim w(a.Length - 1) As System.Numerics.Complex
        For i As Integer = 0 To a.Length - 1
            w(i) = New System.Numerics.Complex(a(i), 0)
        Next
        Fourier.Forward(w, FourierOptions.Matlab)
        f = FromNumerics(w)
    End Sub

    ''' <summary>
    ''' Inverse DFT (scaled by 1/n) of a spectrum of a real sequence of length n. Only bins 0 to n\2 of f are
    ''' read; the others follow from conjugate symmetry.
    ''' </summary>
    Public Shared Sub fftr1dinv(ByVal f() As complex, ByVal n As Integer, ByRef a() As Double)
        Dim w(n - 1) As System.Numerics.Complex
        For k As Integer = 0 To n \ 2
            w(k) = New System.Numerics.Complex(f(k).x, f(k).y)
            If k > 0 AndAlso n - k > n \ 2 Then w(n - k) = System.Numerics.Complex.Conjugate(w(k))
        Next
        ' The zero bin (and the Nyquist bin for even n) of a real sequence are real.
        w(0) = New System.Numerics.Complex(w(0).Real, 0)
        If n Mod 2 = 0 Then w(n \ 2) = New System.Numerics.Complex(w(n \ 2).Real, 0)
        Fourier.Inverse(w, FourierOptions.Matlab)
        ReDim a(n - 1)
        For i As Integer = 0 To n - 1
            a(i) = w(i).Real
        Next
    End Sub

End Class
