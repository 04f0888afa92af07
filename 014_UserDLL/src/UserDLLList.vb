''' <summary>
''' What this user DLL holds, read late-bound by the programs: ModelList by the Model program
''' (user models are loaded as UserDLL.UserDLL1, UserDLL2, ... in list order), CalibrationEngineList
''' by VNAUncertainty (user engines UserDLL.UserDLL_CalEngN) and PostList by the PostProcessor.
''' </summary>
Public Class UserDLLList

    ''' <summary>
    ''' No user models are held here yet.
    ''' </summary>
    Public ReadOnly Property ModelList() As String()
        Get
            Return New String() {}
        End Get
    End Property

    ''' <summary>
    ''' The SOLT calibration engine of UserDLL_CalEng1.
    ''' </summary>
    Public ReadOnly Property CalibrationEngineList() As String()
        Get
            Return New String() {"User DLL: Short-Open-Load-Thru (SOLT) Calibration Algorithm"}
        End Get
    End Property

    ''' <summary>
    ''' No user post-processors are held here yet.
    ''' </summary>
    Public ReadOnly Property PostList() As String()
        Get
            Return New String() {}
        End Get
    End Property

End Class
