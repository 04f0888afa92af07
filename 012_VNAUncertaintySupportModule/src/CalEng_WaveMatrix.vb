''' <summary>
''' Class for running the wave matrix algorithm
''' </summary>
''' <remarks>There should be no error handler on this function.</remarks>
<Serializable()> _
Public Class CalEng_WaveMatrix
    Inherits CalibrationEngine

    ''' <summary>
    ''' Returns the shared text for the algorithm as an array in which each element is one
    ''' paragraph, and the empty strings act as blank separator lines between them.
    ''' </summary>
    Public Shared ReadOnly Property Description() As String()
        Get
            'Description of method                   Next lines
            Return New String() {"The Wave Matrix calibration algorithm is based on the 16-term wave-parameter calibration approach of J. V. Butler, D. K. Rytting, M. F. Iskander, et al., 16-term error model and calibration procedure for on-wafer network analysis measurements, IEEE Trans. Microwave Theory and Techniques, vol. 39, pp. 2211-2217, 1991.", _
                                 "", _
                                 "This algorithm uses a least-squares fit on each port.  The one-port standards must come in pairs, with one one-port standard on each port.", _
                                 "", _
                                 "Written by Jordan Miller"}
        End Get
    End Property

    Public Shared ReadOnly Property StandardTypes() As String()
        Get

            ' Three standard labels are offered for this engine, and a new array is built on each
            ' read, so a caller can alter its copy without changing later reads.
            Return New String() {"Thru", _
                                 "Termination (S21=S12=0)", _
                                 "Reciprocal thru"}
        End Get
    End Property

    ''' <summary>
    ''' There are five flags, one per length descriptor, and all are False, so no length entry is
    ''' enabled for any standard of this engine.
    ''' </summary>
    Public Shared ReadOnly Property LengthNeeded() As Boolean()
        Get
            'list of booleans that indicates what length decriptors should be active
            Return New Boolean() {False, False, False, False, False}
        End Get
    End Property

    Public Shared ReadOnly Property MenuNeeded() As Boolean
        Get
            ' No setup menu is requested, which agrees with InitializeMenu below having an empty
            ' body.
            Return False
        End Get
    End Property

    Public Shared ReadOnly Property WillForceValues() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Shared ReadOnly Property AlgorithmIsMultiport() As Boolean
        Get
            ' Multiport is True here and one-port is False further down, so the engine is classed
            ' as handling more than one port.
            Return True
        End Get
    End Property

    Public Shared ReadOnly Property AlgorithIsWaveRepresentation() As Boolean
        Get
            ' Marks the engine as using the wave representation.
            Return True
        End Get
    End Property

    Public Shared ReadOnly Property AlgorithmIsOneport() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Sub CloseEngine()
        'do nothing because this engine uses no other processes
    End Sub

    'there is no error handler.

    Public Sub RunCalibration(ByVal SimulationCount As Integer, ByVal myInitializeMenuFile As String, ByVal myRootPath As String, ByVal myFinalResultsPath As String, ByRef MechanismList1 As Complex_Number_Class.MechanismList, Optional ByVal NPorts As Integer = 0, Optional ByVal Port1Connection() As Integer = Nothing, Optional ByVal Port2Connection() As Integer = Nothing)
        ' Marks the caller's mechanism list as fatal and stores the message in ErrorReport, and
        ' since the list is passed ByRef the caller sees both after return, while none of the
        ' other arguments are read.
        MechanismList1.FatalError = True
        MechanismList1.ErrorReport = "The Wave Matrix algorithm is still being debugged."
        ' The same text is also shown in an information dialog, which blocks until the user
        ' dismisses it.
        MsgBox("The Wave Matrix algorithm is still being debugged.", MsgBoxStyle.Information, "CalEng_WaveMartix")
    End Sub

    ''' <summary>
    ''' The body is empty, so nothing is read from the directory or the menu index.
    ''' </summary>
    Public Sub InitializeMenu(ByVal InitalizeDirectory As String, ByVal InitializeMenu As Integer, ByVal MechanismList1 As Complex_Number_Class.MechanismList)
    End Sub
End Class
