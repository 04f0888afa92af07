' A stand-in for the ALGLIB numerical library: the distribution members the corrected-measurement
' viewer (021) calls for its confidence regions and sensitivity-analysis curves. The work is handed
' on to MathNet.Numerics.
Imports MathNet.Numerics
Imports MathNet.Numerics.Distributions

Partial Public Class alglib

    ''' <summary>The beta function B(a, b) = Gamma(a) Gamma(b) / Gamma(a + b).</summary>
    Public Shared Function beta(ByVal a As Double, ByVal b As Double) As Double
        Return Math.Exp(SpecialFunctions.BetaLn(a, b))
    End Function

    ''' <summary>The t with P(T &lt; t) = p for Student's t distribution with k degrees of freedom.</summary>
    Public Shared Function invstudenttdistribution(ByVal k As Integer, ByVal p As Double) As Double
        Return StudentT.InvCDF(0.0, 1.0, k, p)
    End Function

    ''' <summary>The F with P(X &gt; F) = y for the F distribution with a and b degrees of freedom.</summary>
    Public Shared Function invfdistribution(ByVal a As Integer, ByVal b As Integer, ByVal y As Double) As Double
        Return FisherSnedecor.InvCDF(a, b, 1.0 - y)
    End Function

End Class
