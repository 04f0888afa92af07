Imports Complex_Number_Class

''' <summary>
''' What every calibration engine is given: its standards (definitions, names, types, lengths and
''' measurements, in the menu's order, with the ignore flags) filled in by VNAUncertaintySupport.Setup,
''' and the equivalent definition of a standard.
''' </summary>
<Serializable()> _
Public MustInherit Class CalibrationEngine
    Implements ICloneable
    Public myCalibrationModels() As Object
    Public myCalibrationModelNames() As String
    Public myCalibrationStdTypes() As String
    Public myIgnoreCalibrationModels() As Boolean
    Public myCalibrationMeasurements() As Object
    Public myCalibrationLengths() As Object
    ''' <summary>
    ''' Passed as TwoTier to RealMatrix.Calibrate/UnCalibrate: True when the error model holds the
    ''' leakage terms between the ports inside the 4-port error box.
    ''' </summary>
    Public InternalCrosstalkModel As Boolean = False

    ''' <summary>
    ''' The S-parameters of a standard's definition at the list's frequencies. Port1 and Port2 name the
    ''' ports of the definition that face VNA port 1 and 2 (-1: as defined); Port1 = 2, Port2 = 1 turns it around.
    ''' </summary>
    Public Function EquivalentDefinition(ByVal Model As Object, ByVal MechanismList1 As MechanismList, Optional ByVal Port1 As Integer = -1, Optional ByVal Port2 As Integer = -1) As RealMatrix
        Dim SParams As RealMatrix = CType(Model.getSParams(MechanismList1), RealMatrix).Clone
        If Port1 = 2 And Port2 = 1 Then SParams.ReversePorts()
        Return SParams
    End Function

    ''' <summary>
    ''' A copy whose standards are copies, so copies of the engine can run side by side.
    ''' </summary>
    Public Overridable Function Clone() As Object Implements ICloneable.Clone
        Dim a As CalibrationEngine = CType(MemberwiseClone(), CalibrationEngine)
        a.myCalibrationModels = CloneArray(myCalibrationModels)
        a.myCalibrationMeasurements = CloneArray(myCalibrationMeasurements)
        a.myCalibrationLengths = CloneArray(myCalibrationLengths)
        Return a
    End Function

    Private Shared Function CloneArray(ByVal Items() As Object) As Object()
        If Items Is Nothing Then Return Nothing
        Dim Copy(Items.Length - 1) As Object
        For i As Integer = 0 To Items.Length - 1
            If Not IsNothing(Items(i)) Then Copy(i) = Items(i).Clone
        Next
        Return Copy
    End Function
End Class

''' <summary>
''' The calls every engine answers: user engines (UserDLL) implement it.
''' </summary>
Public Interface CalibrationEngine1
    Sub CloseEngine()
    Sub RunCalibration(ByVal SimulationCount As Integer, ByVal myInitializeMenuFile As String, ByVal myRootPath As String, ByVal myFinalResultsPath As String, ByRef MechanismList1 As MechanismList)
    Sub InitializeMenu(ByVal InitalizeDirectory As String, ByVal InitializeMenu As Integer, ByVal MechanismList1 As MechanismList)
End Interface
