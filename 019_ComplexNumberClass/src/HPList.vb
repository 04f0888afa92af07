Imports System.Globalization
''' <summary>
''' A named list of MDIF variables or attributes: each entry has a name, a type and its value as
''' written in the file ("VAR name(type) = value" or "# name(type) = value").
''' </summary>
<Serializable()> Public Class HPList
    Implements ICloneable
    Private myName As String
    Private myNames As New List(Of String)
    Private myTypes As New List(Of String)
    Private myValues As New List(Of String)

    Public Sub New(ByVal Name As String)
        myName = Name
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim copy As New HPList(myName)
        copy.myNames.AddRange(myNames)
        copy.myTypes.AddRange(myTypes)
        copy.myValues.AddRange(myValues)
        Return copy
    End Function

    Public Function count() As Integer
        Return myNames.Count
    End Function

    Default Public ReadOnly Property Item(ByVal i As Integer) As String
        Get
            Return myNames(i)
        End Get
    End Property

    Public Function HPNames() As String()
        Return myNames.ToArray
    End Function

    Public Function GetIndex(ByVal Name As String) As Integer
        Return NameIndex(myNames.ToArray, Name)
    End Function

    Public Function GetHPType(ByVal i As Integer) As String
        Return myTypes(i)
    End Function

    Public Function GetValueString(ByVal i As Integer) As String
        Return myValues(i)
    End Function

    Public Function GetValueDouble(ByVal i As Integer) As Double
        Return CalculateValueDouble(myValues(i), myNames(i), myTypes(i))
    End Function

    Public Function GetValueDouble(ByVal Name As String, ByVal CaseSensitive As Boolean) As Double
        Dim i As Integer = GetIndex(Name)
        If i < 0 And Not CaseSensitive Then
            i = myNames.FindIndex(Function(n) String.Equals(n, Name, StringComparison.OrdinalIgnoreCase))
        End If
        If i < 0 Then Throw New System.ArgumentException("HPList: no variable named " & Name & " in " & myName & ".")
        Return GetValueDouble(i)
    End Function

    ''' <summary>
    ''' Adds "VAR name(type) = value" or "# name(type) = value"; a name already in the list takes
    ''' the new value.
    ''' </summary>
    Public Sub AddToVariables(ByVal Line As String)
        Dim s As String = Line.Trim
        If s.StartsWith("#") Then
            s = s.Substring(1)
        ElseIf s.ToLower.StartsWith("var") Then
            s = s.Substring(3)
        End If
        Dim eq As Integer = s.IndexOf("="c)
        If eq < 0 Then Throw New System.ArgumentException("HPList: no value in line " & Line)
        Dim left As String = s.Substring(0, eq).Trim
        Dim value As String = s.Substring(eq + 1).Trim
        Dim name As String = left
        Dim type As String = "real"
        Dim p As Integer = left.IndexOf("("c)
        If p >= 0 Then
            name = left.Substring(0, p).Trim
            type = HPType(left.Substring(p + 1).TrimEnd(")"c).Trim)
        ElseIf value.StartsWith("""") Then
            type = "string"
        End If
        Dim i As Integer = myNames.IndexOf(name)
        If i >= 0 Then
            myTypes(i) = type
            myValues(i) = value
        Else
            myNames.Add(name)
            myTypes.Add(type)
            myValues.Add(value)
        End If
    End Sub

    ''' <summary>
    ''' The index of Name in Names, or -1 when it is absent.
    ''' </summary>
    Public Shared Function NameIndex(ByVal Names As String(), ByVal Name As String) As Integer
        If Names Is Nothing Then Return -1
        Return Array.IndexOf(Names, Name)
    End Function

    ''' <summary>
    ''' The type named by an MDIF type token, by name or by its number 0-8, in lower case.
    ''' </summary>
    Public Shared Function HPType(ByVal Token As String) As String
        Dim t As String = Token.Trim.ToLower
        Select Case t
            Case "0", "int", "integer" : Return "int"
            Case "1", "real" : Return "real"
            Case "2", "string" : Return "string"
            Case "3", "complex" : Return "complex"
            Case "4", "boolean" : Return "boolean"
            Case "5", "binary" : Return "binary"
            Case "6", "octal" : Return "octal"
            Case "7", "hexadecimal" : Return "hexadecimal"
            Case "8", "byte16" : Return "byte16"
            Case Else : Return t
        End Select
    End Function

    ''' <summary>
    ''' Inside double quotes, spaces and parentheses become %20, %21 and %22, so that a line splits
    ''' into values at its spaces and parentheses only.
    ''' </summary>
    Public Shared Function PreparedEmbeddedStrings(ByVal s As String) As String
        Dim sb As New System.Text.StringBuilder
        Dim quoted As Boolean = False
        For Each c As Char In s
            If c = """"c Then quoted = Not quoted
            If quoted And c = " "c Then
                sb.Append("%20")
            ElseIf quoted And c = "("c Then
                sb.Append("%21")
            ElseIf quoted And c = ")"c Then
                sb.Append("%22")
            Else
                sb.Append(c)
            End If
        Next
        Return sb.ToString
    End Function

    ''' <summary>
    ''' The number a value stands for, undoing the scaling MDIF.Write applies: frequencies are
    ''' written in Hz and kept in GHz, and the "ns" and "mW" units are dropped.
    ''' </summary>
    Public Shared Function CalculateValueDouble(ByVal Value As String, ByVal Name As String, ByVal Type As String) As Double
        Dim v As String = Value.Trim
        If v.EndsWith("ns") Or v.EndsWith("mW") Then v = v.Substring(0, v.Length - 2)
        Dim r As Double
        If Not Double.TryParse(v, NumberStyles.Float, CultureInfo.InvariantCulture, r) Then r = Val(v)
        If Name IsNot Nothing AndAlso Name.ToLower = "freq" Then r /= 1.0E+9
        If HPType(Type) = "int" Then r = Math.Round(r)
        Return r
    End Function
End Class
