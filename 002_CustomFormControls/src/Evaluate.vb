''' <summary>
''' Evaluates a numeric expression given as text and returns its value through a ByRef argument.
''' e_eval resets the shared state and reads the first token. e_prs then parses recursively by
''' precedence level, pulling tokens from e_nxt, which consumes e_input from the front and leaves
''' the token kind in e_tok and its text in e_spelling. e_match checks and skips expected
''' punctuation, and e_function applies the named one-argument functions. Every member shares
''' e_error: the first problem shows a message box and sets it, and later checks then stay silent.
''' </summary>
Public Class Evaluate
    ''' <summary>
    ''' Unread rest of the expression; e_nxt removes characters from its front and puts back one
    ''' lookahead character.
    ''' </summary>
    Dim e_input As String
    ''' <summary>
    ''' Current token kind: "num", "id", a lowercase keyword, an operator symbol, or empty at end of
    ''' input.
    ''' </summary>
    Dim e_tok As String
    Dim e_spelling As String
    ''' <summary>
    ''' 0 while no error; set to True, which is -1 as an Integer.
    ''' </summary>
    Dim e_error As Integer
    ''' <summary>
    ''' Returns Not e_error, which is -1 on success and 0 after any error. Tokens left over after a
    ''' complete expression, as in "2 3", count as an error.
    ''' </summary>
    Function e_eval(ByVal s As String, ByRef value As Double) As Integer
        ' Reinitialize Error and Puts STR into buffer
        e_error = 0
        e_input = s
        ' Get first token
        e_nxt()
        value = e_prs(1)
        If (e_tok <> "") And Not e_error Then
            MsgBox("Syntax error, token = '" & e_spelling & "'", vbExclamation, "Numerical Expression Evaluation Error")
            e_error = True
        End If
        e_eval = Not (e_error)
    End Function

    ''' <summary>
    ''' p is the lowest operator level this call may consume. Each binary operator parses its right
    ''' side at a higher level, so equal levels group left to right. For "1+2*3", the call at level
    ''' 1 reads 1 and sees +. e_prs(8) then reads 2 and takes *3 because 8&lt;=10, returning 6, so
    ''' the result is 7.
    ''' </summary>
    Function e_prs(ByVal p As Integer) As Double
        ' Parse and Translate Expression
        Dim t As String
        Dim v As Double
        ' Process primaries
        If e_tok = "num" Then
            v = Val(e_spelling)
            e_nxt()
        ElseIf e_tok = "-" Then
            e_nxt()
            ' Level 11 still takes ^, so "-2^2" gives -4.
            v = -e_prs(11)
        ElseIf e_tok = "not" Then
            e_nxt()
            ' Level 6 lets not cover comparisons, so "not 1 = 2" negates the whole comparison.
            v = Not e_prs(6)
        ElseIf e_tok = "(" Then
            e_nxt()
            v = e_prs(1)
            e_match(")")
        ElseIf e_tok = "id" Then ' function?
            t = e_spelling
            e_nxt()
            e_match("(")
            v = e_prs(1)
            e_match(")")
            v = e_function(t, v)
        ElseIf Not e_error Then
            MsgBox("Syntax error, token = '" & e_spelling & "'", vbExclamation, "Numerical Expression Evalution Error")
            e_error = True
        End If
        ' Process dyadics with higher or same precedence as p
        Do While Not e_error

            If p <= 11 And e_tok = "^" Then
                e_nxt()
                ' Level 12 keeps the right operand from taking another ^, so 2^3^2 is (2^3)^2 =
                ' 64.
                v = v ^ e_prs(12)
            ElseIf p <= 10 And e_tok = "*" Then
                e_nxt()
                v = v * e_prs(11)
            ElseIf p <= 10 And e_tok = "/" Then
                e_nxt()
                v = v / e_prs(11)
            ElseIf p <= 9 And e_tok = "\" Then
                e_nxt()
                v = v \ e_prs(10)
            ElseIf p <= 8 And e_tok = "mod" Then
                e_nxt()
                v = v Mod e_prs(9)
            ElseIf p <= 7 And e_tok = "+" Then
                e_nxt()
                v = v + e_prs(8)
            ElseIf p <= 7 And e_tok = "-" Then
                e_nxt()
                v = v - e_prs(8)
            ElseIf p <= 6 And e_tok = "=" Then
                e_nxt()
                ' Comparisons give a Boolean converted to Double: -1 for true and 0 for false.
                v = v = e_prs(7)
            ElseIf p <= 6 And e_tok = "<" Then
                e_nxt()
                v = v < e_prs(7)
            ElseIf p <= 6 And e_tok = ">" Then
                e_nxt()
                v = v > e_prs(7)
            ElseIf p <= 6 And e_tok = "<>" Then
                e_nxt()
                v = v <> e_prs(7)
            ElseIf p <= 6 And e_tok = "<=" Then
                e_nxt()
                v = v <= e_prs(7)
            ElseIf p <= 6 And e_tok = ">=" Then
                e_nxt()
                v = v >= e_prs(7)
            ElseIf p <= 5 And e_tok = "and" Then
                e_nxt()
                v = v And e_prs(6)
            ElseIf p <= 4 And e_tok = "or" Then
                e_nxt()
                v = v Or e_prs(5)
            ElseIf p <= 3 And e_tok = "xor" Then
                e_nxt()
                v = v Xor e_prs(4)
            ElseIf p <= 2 And e_tok = "eqv" Then
                e_nxt()
                v = v Xor Not e_prs(3)
            Else
                ' A token that is not an operator at level p or above, such as ")", ends this call
                ' and is left for the caller.
                Exit Do
            End If
        Loop
        e_prs = v
    End Function


    Function e_function(ByVal fun As String, ByVal arg As Double) As Double
        Dim v As Double
        Select Case LCase(fun)
            Case "abs"
                v = Math.Abs(arg)
            Case "atan"
                v = Math.Atan(arg)
            Case "acos"
                v = Math.Acos(arg)
            Case "asin"
                v = Math.Asin(arg)
            Case "cos"
                v = Math.Cos(arg)
            Case "cosh"
                v = Math.Cosh(arg)
            Case "exp"
                v = Math.Exp(arg)
            Case "fix"
                v = Fix(arg)
            Case "int"
                v = Int(arg)
            Case "ln"
                v = Math.Log(arg)
            Case "log"
                v = Math.Log10(arg)
            Case "rnd"
                v = Rnd(arg)
            Case "sgn"
                v = Math.Sign(arg)
            Case "sin"
                v = Math.Sin(arg)
            Case "sinh"
                v = Math.Sinh(arg)
            Case "sqr"
                v = arg * arg
            Case "sqrt"
                v = Math.Sqrt(arg)
            Case "tan"
                v = Math.Tan(arg)
            Case "tanh"
                v = Math.Tanh(arg)
            ' v stays 0 for unknown names.
            Case Else ' Unrecognized function
                If Not e_error Then
                    MsgBox("Undefined function '" & fun & "'", vbExclamation, "Numerical Expression Evaluation Error")
                    e_error = True
                End If
        End Select
        e_function = v
    End Function

    Sub e_nxt()
        ' Parse Input String Into Tokens
        Dim c As String
        Dim lc As String
        Dim s As Integer
        e_tok = ""
        e_spelling = ""
        ' Left returns an empty string once the input is used up, so c ends empty here and becomes
        ' the end token.
        Do
            c = Left(e_input, 1)
            e_input = Mid(e_input, 2)
        Loop While c = " " Or (c = vbTab) Or (c = vbCr) Or (c = vbLf)
        lc = LCase(c)
        If ((lc >= "0") And (lc <= "9")) Or (lc = ".") Then
            e_tok = "num"
            Dim p As Boolean
            p = False
            ' p is true just after an e or E, which lets one sign join the token. "2e-3" is
            ' therefore read whole, while "2-3" stops at the minus.
            Do
                If (((c = "+") Or (c = "-")) And p) Then p = False
                If p And (c >= "0" And c <= "9") = True Then p = False
                e_spelling = e_spelling & c
                c = Left(e_input, 1)
                e_input = Mid(e_input, 2)
                If c = "e" Or c = "E" Then p = True
            Loop While (c >= "0") And (c <= "9") Or (c = ".") _
            Or (c = "e") Or (c = "E") Or ((c = "+") Or (c = "-")) And p
            ' The loop has read one character past the number, so it is put back.
            e_input = c & e_input
        ElseIf ((lc >= "a") And (lc <= "z")) Or (lc = "_") Then
            e_tok = "id"
            Dim continue_scanning As Boolean
            continue_scanning = False
            Do
                e_spelling = e_spelling + c
                c = LCase(Left(e_input, 1))
                e_input = Mid(e_input, 2)
                continue_scanning = ((c >= "a") And (c <= "z"))
                continue_scanning = continue_scanning Or (c = "_") _
                Or ((c >= "0") And (c <= "9"))
            Loop While (continue_scanning = True)
            e_input = c & e_input
            ' Ordinary names keep the "id" kind; the listed keywords become their own token kind.
            s = True
            Select Case LCase(e_spelling)
                Case "and", "eqv", "imp", "mod", "not", "or", "xor"
                    s = False
            End Select
            If Not s Then e_tok = LCase(e_spelling)
        ElseIf lc = "<" Or lc = ">" Then
            e_tok = c
            c = Left(e_input, 1)
            ' Joins a following = or > to form a two-character operator such as <=, >= or <>.
            If c = "=" Or (c = ">") Then
                e_tok = e_tok & c
                e_input = Mid(e_input, 2)
            End If
        Else
            ' Any other single character, including parentheses, is its own token.
            e_tok = c
        End If
        If e_spelling = "" Then e_spelling = e_tok
    End Sub

    Sub e_match(ByVal token As String)
        ' Match -- Allows error suppression in subroutines when error is true
        If Not e_error And (e_tok <> token) Then
            MsgBox("Expected " & token & ", got '" & e_spelling & "'", vbExclamation, "Numerical expression evaluation error")
            e_error = True
        End If
        ' Advances even on a mismatch so parsing can unwind; with e_error set, no further messages
        ' appear.
        e_nxt()
    End Sub
End Class
