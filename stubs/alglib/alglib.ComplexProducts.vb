' A stand-in for the ALGLIB numerical library (see alglib.vb): the arithmetic on complex values the
' post-processors write (products with complex and real factors).
Partial Public Class alglib

    Partial Public Structure complex
        Public Shared Operator *(ByVal a As complex, ByVal b As complex) As complex
            Return New complex(a.x * b.x - a.y * b.y, a.x * b.y + a.y * b.x)
        End Operator
        Public Shared Operator *(ByVal a As complex, ByVal b As Double) As complex
            Return New complex(a.x * b, a.y * b)
        End Operator
        Public Shared Operator *(ByVal a As Double, ByVal b As complex) As complex
            Return New complex(a * b.x, a * b.y)
        End Operator
    End Structure

End Class
