' Stand-in for the ALGLIB numerical library, which no package registry serves. Only the members the
' suite calls are here (random numbers, distributions, FFT, Levenberg-Marquardt, determinant); the
' work is handed on to MathNet.Numerics. Other files in this folder add further members to the same
' Partial class.
Imports MathNet.Numerics
Imports MathNet.Numerics.LinearAlgebra

Partial Public Class alglib

    ''' <summary>
    ''' Complex number with real part x and imaginary part y.
    ''' </summary>
    <Serializable()>
    Public Structure complex
        Public x As Double
        Public y As Double
        Public Sub New(ByVal x As Double, ByVal y As Double)
            Me.x = x
            Me.y = y
        End Sub
    End Structure

#Region "Random numbers"
    ''' <summary>
    ''' State of a seeded uniform generator (a MathNet Mersenne Twister).
    ''' </summary>
    Public Class hqrndstate
        Friend Source As System.Random
    End Class

    ''' <summary>
    ''' Seeds the generator from two integers; the same pair always gives the same sequence.
    ''' </summary>
    Public Shared Sub hqrndseed(ByVal s1 As Integer, ByVal s2 As Integer, ByRef state As hqrndstate)
        If state Is Nothing Then state = New hqrndstate
        Dim Seed As Integer = s1 Xor ((s2 << 16) Or ((s2 >> 16) And &HFFFF))
        state.Source = New MathNet.Numerics.Random.MersenneTwister(Seed, False)
    End Sub

    ''' <summary>
    ''' Uniform value in the open interval (0, 1).
    ''' </summary>
    Public Shared Function hqrnduniformr(ByVal state As hqrndstate) As Double
        Dim U As Double
        Do
            U = state.Source.NextDouble()
        Loop While U <= 0.0
        Return U
    End Function
#End Region

#Region "Distributions and special functions"
    ''' <summary>
    ''' Argument t at which Student's t distribution with k degrees of freedom reaches probability p.
    ''' </summary>
    Public Shared Function invstudenttdistribution(ByVal k As Integer, ByVal p As Double) As Double
        Return MathNet.Numerics.Distributions.StudentT.InvCDF(0.0, 1.0, k, p)
    End Function

    ''' <summary>
    ''' Argument x of the F distribution (a, b degrees of freedom) whose upper tail holds probability y.
    ''' </summary>
    Public Shared Function invfdistribution(ByVal a As Integer, ByVal b As Integer, ByVal y As Double) As Double
        Return MathNet.Numerics.Distributions.FisherSnedecor.InvCDF(a, b, 1.0 - y)
    End Function

    ''' <summary>
    ''' Euler's beta function B(a, b).
    ''' </summary>
    Public Shared Function beta(ByVal a As Double, ByVal b As Double) As Double
        Return SpecialFunctions.Beta(a, b)
    End Function

    ''' <summary>
    ''' Determinant of the leading n by n block of a (the whole matrix when n is left out).
    ''' </summary>
    Public Shared Function rmatrixdet(ByVal a As Double(,), Optional ByVal n As Integer = -1) As Double
        If n < 0 Then n = a.GetLength(0)
        Dim M As Matrix(Of Double) = Matrix(Of Double).Build.Dense(n, n, Function(i, j) a(i, j))
        Return M.Determinant()
    End Function
#End Region

#Region "Fast Fourier transforms"
    Private Shared Function ToSystem(ByVal a() As complex, ByVal n As Integer) As System.Numerics.Complex()
        Dim c(n - 1) As System.Numerics.Complex
        For i As Integer = 0 To n - 1
            c(i) = New System.Numerics.Complex(a(i).x, a(i).y)
        Next
        Return c
    End Function

    Private Shared Function FromSystem(ByVal c() As System.Numerics.Complex) As complex()
        Dim a(c.Length - 1) As complex
        For i As Integer = 0 To c.Length - 1
            a(i) = New complex(c(i).Real, c(i).Imaginary)
        Next
        Return a
    End Function

    ''' <summary>
    ''' Forward transform in place: A(j) = sum over k of a(k) exp(-2 pi i j k / n), no scaling.
    ''' </summary>
    Public Shared Sub fftc1d(ByRef a() As complex, Optional ByVal n As Integer = -1)
        If n < 0 Then n = a.Length
        Dim c() As System.Numerics.Complex = ToSystem(a, n)
        IntegralTransforms.Fourier.Forward(c, IntegralTransforms.FourierOptions.Matlab)
        a = FromSystem(c)
    End Sub

    ''' <summary>
    ''' Inverse transform in place, scaled by 1/n, so that it undoes fftc1d.
    ''' </summary>
    Public Shared Sub fftc1dinv(ByRef a() As complex, Optional ByVal n As Integer = -1)
        If n < 0 Then n = a.Length
        Dim c() As System.Numerics.Complex = ToSystem(a, n)
        IntegralTransforms.Fourier.Inverse(c, IntegralTransforms.FourierOptions.Matlab)
        a = FromSystem(c)
    End Sub

    ''' <summary>
    ''' Forward transform of a real sequence; f receives all n complex values.
    ''' </summary>
    Public Shared Sub fftr1d(ByVal a() As Double, ByRef f() As complex, Optional ByVal n As Integer = -1)
        If n < 0 Then n = a.Length
        Dim c(n - 1) As System.Numerics.Complex
        For i As Integer = 0 To n - 1
            c(i) = New System.Numerics.Complex(a(i), 0.0)
        Next
        IntegralTransforms.Fourier.Forward(c, IntegralTransforms.FourierOptions.Matlab)
        f = FromSystem(c)
    End Sub

    ''' <summary>
    ''' Inverse of fftr1d: only f(0) to f(n \ 2) are read, the rest follow from the conjugate
    ''' symmetry of the transform of a real sequence.
    ''' </summary>
    Public Shared Sub fftr1dinv(ByVal f() As complex, ByVal n As Integer, ByRef a() As Double)
        Dim c(n - 1) As System.Numerics.Complex
        For j As Integer = 0 To n - 1
            If j <= n \ 2 Then
                c(j) = New System.Numerics.Complex(f(j).x, f(j).y)
            Else
                c(j) = New System.Numerics.Complex(f(n - j).x, -f(n - j).y)
            End If
        Next
        IntegralTransforms.Fourier.Inverse(c, IntegralTransforms.FourierOptions.Matlab)
        ReDim a(n - 1)
        For i As Integer = 0 To n - 1
            a(i) = c(i).Real
        Next
    End Sub
#End Region

#Region "Levenberg-Marquardt"
    ''' <summary>
    ''' Fills fi with the m residuals at arg.
    ''' </summary>
    Public Delegate Sub ndimensional_fvec(ByVal arg() As Double, ByVal fi() As Double, ByVal obj As Object)
    ''' <summary>
    ''' Progress report at arg with the sum of squares func.
    ''' </summary>
    Public Delegate Sub ndimensional_rep(ByVal arg() As Double, ByVal func As Double, ByVal obj As Object)

    ''' <summary>
    ''' Problem, stopping conditions and, after minlmoptimize, the solution.
    ''' </summary>
    Public Class minlmstate
        Friend N As Integer
        Friend M As Integer
        Friend X() As Double
        Friend DiffStep As Double
        Friend EpsG As Double
        Friend EpsF As Double
        Friend EpsX As Double
        Friend MaxIts As Integer
        Friend Iterations As Integer
        Friend TerminationType As Integer
    End Class

    Public Class minlmreport
        Public iterationscount As Integer
        Public terminationtype As Integer
        Public nfunc As Integer
        Public njac As Integer
        Public ngrad As Integer
        Public nhess As Integer
        Public ncholesky As Integer
    End Class

    ''' <summary>
    ''' Least-squares problem in n unknowns with m residuals, started at x, Jacobian by differences.
    ''' </summary>
    Public Shared Sub minlmcreatev(ByVal n As Integer, ByVal m As Integer, ByVal x() As Double, ByVal diffstep As Double, ByRef state As minlmstate)
        state = New minlmstate
        state.N = n
        state.M = m
        ReDim state.X(n - 1)
        Array.Copy(x, state.X, n)
        state.DiffStep = diffstep
    End Sub

    Public Shared Sub minlmsetcond(ByVal state As minlmstate, ByVal epsg As Double, ByVal epsf As Double, ByVal epsx As Double, ByVal maxits As Integer)
        state.EpsG = epsg
        state.EpsF = epsf
        state.EpsX = epsx
        state.MaxIts = maxits
    End Sub

    ''' <summary>
    ''' Minimizes the sum of squares of the residuals fvec gives (MathNet's Levenberg-Marquardt).
    ''' </summary>
    Public Shared Sub minlmoptimize(ByVal state As minlmstate, ByVal fvec As ndimensional_fvec, ByVal rep As ndimensional_rep, ByVal obj As Object)
        Dim M As Integer = state.M
        Dim Model As Func(Of Vector(Of Double), Vector(Of Double), Vector(Of Double)) =
            Function(p As Vector(Of Double), xx As Vector(Of Double))
                Dim fi(M - 1) As Double
                fvec(p.ToArray(), fi, obj)
                If rep IsNot Nothing Then rep(p.ToArray(), fi.Sum(Function(v) v * v), obj)
                Return Vector(Of Double).Build.DenseOfArray(fi)
            End Function
        Dim ObservedX As Vector(Of Double) = Vector(Of Double).Build.Dense(M, Function(i) i)
        Dim ObservedY As Vector(Of Double) = Vector(Of Double).Build.Dense(M)
        Dim Objective = Optimization.ObjectiveFunction.NonlinearModel(Model, ObservedX, ObservedY)
        Dim Tol As Func(Of Double, Double) = Function(e) If(e > 0, e, 0.000000000000001)
        Dim MaxIterations As Integer = If(state.MaxIts > 0, state.MaxIts, -1)
        Dim Minimizer As New Optimization.LevenbergMarquardtMinimizer(0.001, Tol(state.EpsG), Tol(state.EpsX), Tol(state.EpsF), MaxIterations)
        Dim Result = Minimizer.FindMinimum(Objective, Vector(Of Double).Build.DenseOfArray(state.X))
        state.X = Result.MinimizingPoint.ToArray()
        state.Iterations = Result.Iterations
        Select Case Result.ReasonForExit
            Case Optimization.ExitCondition.Converged, Optimization.ExitCondition.AbsoluteGradient, Optimization.ExitCondition.RelativeGradient
                state.TerminationType = 4
            Case Optimization.ExitCondition.RelativePoints
                state.TerminationType = 2
            Case Optimization.ExitCondition.LackOfProgress
                state.TerminationType = 1
            Case Optimization.ExitCondition.ExceedIterations
                state.TerminationType = 5
            Case Else
                state.TerminationType = 7
        End Select
    End Sub

    Public Shared Sub minlmresults(ByVal state As minlmstate, ByRef x() As Double, ByRef rep As minlmreport)
        ReDim x(state.N - 1)
        Array.Copy(state.X, x, state.N)
        If rep Is Nothing Then rep = New minlmreport
        rep.iterationscount = state.Iterations
        rep.terminationtype = state.TerminationType
    End Sub
#End Region

End Class
