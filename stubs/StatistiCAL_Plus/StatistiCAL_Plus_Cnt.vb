' A stand-in for the StatistiCAL Plus host program (COM control StatistiCAL_Plus.StatistiCAL_Plus_Cnt), so that
' calibration engine 0 can run.
Namespace StatistiCAL_Plus
    Public Class StatistiCAL_Plus_Cnt
        Public ReadOnly Property Successful() As Boolean
            Get
                Return mySuccessful
            End Get
        End Property
        Private mySuccessful As Boolean = True
        Public Sub ShowStatistiCAL()
        End Sub
        Public Sub HideStatistiCAL()
        End Sub
        Public Sub QuitStatistiCAL()
        End Sub
        Public Sub OutOfFocusWhileCalculating()
        End Sub
        Public Sub OpenMenu(ByVal FileName As String)
        End Sub
        Public Sub CalibrateData()
        End Sub
        Public Sub SaveSolutionVectorToFile(ByVal FileName As String)
        End Sub
        Public Sub SaveSwitchTermsToFile(ByVal FileName As String)
        End Sub
        Public Sub SaveIsolationTermsToFile(ByVal FileName As String)
        End Sub
    End Class
End Namespace
