' A stand-in for the StatistiCAL Plus host program (COM control StatistiCAL_Plus.StatistiCAL_Plus_Cnt), so that
' calibration engine 0 of the VNA Uncertainty Calculator can run. It does not calibrate: OpenMenu reads the menu
' the engine wrote (its frequencies come from the first standard measurement the menu names, its effective
' permittivity from line 5), and the Save...ToFile calls write, in the formats the engine reads back, an ideal
' error model (thru error boxes), zero switch terms and zero isolation terms at those frequencies.
Imports System.Globalization

Namespace StatistiCAL_Plus
    Public Class StatistiCAL_Plus_Cnt
        Private mySuccessful As Boolean = True
        Private myFrequencies As New List(Of String)
        Private myEpsEff As String = "1 0"

        ''' <summary>
        ''' Whether the last call worked.
        ''' </summary>
        Public ReadOnly Property Successful() As Boolean
            Get
                Return mySuccessful
            End Get
        End Property

        Public Sub ShowStatistiCAL()
        End Sub

        Public Sub HideStatistiCAL()
        End Sub

        Public Sub QuitStatistiCAL()
        End Sub

        Public Sub OutOfFocusWhileCalculating()
        End Sub

        Public Sub OpenMenu(ByVal FileName As String)
            myFrequencies.Clear()
            mySuccessful = False
            If Not File.Exists(FileName) Then Exit Sub
            Dim Lines() As String = File.ReadAllLines(FileName)
            If Lines.Length > 4 AndAlso Lines(4).Trim <> "" Then myEpsEff = Lines(4).Trim
            For Each Line As String In Lines
                Dim Measurement As String = Line.Trim
                If Measurement.ToLower.EndsWith(".s2p") AndAlso File.Exists(Measurement) Then
                    For Each DataLine As String In File.ReadAllLines(Measurement)
                        Dim Fields() As String = DataLine.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
                        If Fields.Length > 0 AndAlso Not Fields(0).StartsWith("#") AndAlso Not Fields(0).StartsWith("!") Then myFrequencies.Add(Fields(0))
                    Next
                    Exit For
                End If
            Next
            mySuccessful = myFrequencies.Count > 0
        End Sub

        Public Sub CalibrateData()
            mySuccessful = myFrequencies.Count > 0
        End Sub

        ''' <summary>
        ''' 41 columns: frequency, then re/im pairs; the thru terms (6, 12, 14) are 1 and the
        ''' effective permittivity is in 16 and 17.
        ''' </summary>
        Public Sub SaveSolutionVectorToFile(ByVal FileName As String)
            Dim Eps() As String = myEpsEff.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            WriteColumns(FileName, 41, Function(Column)
                                            Select Case Column
                                                Case 6, 12, 14 : Return "1"
                                                Case 16 : Return Eps(0)
                                                Case 17 : Return If(Eps.Length > 1, Eps(1), "0")
                                                Case Else : Return "0"
                                            End Select
                                        End Function)
        End Sub

        Public Sub SaveSwitchTermsToFile(ByVal FileName As String)
            WriteColumns(FileName, 9, Function(Column) "0")
        End Sub

        Public Sub SaveIsolationTermsToFile(ByVal FileName As String)
            WriteColumns(FileName, 9, Function(Column) "0")
        End Sub

        Private Sub WriteColumns(ByVal FileName As String, ByVal NColumns As Integer, ByVal Value As Func(Of Integer, String))
            mySuccessful = myFrequencies.Count > 0
            If Not mySuccessful Then Exit Sub
            Using Writer As New StreamWriter(FileName)
                For Each Frequency As String In myFrequencies
                    Dim Row As New List(Of String) From {Frequency}
                    For Column As Integer = 2 To NColumns
                        Row.Add(Value(Column))
                    Next
                    Writer.WriteLine(String.Join(ControlChars.Tab, Row))
                Next
            End Using
        End Sub
    End Class
End Namespace
