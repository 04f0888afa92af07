Imports System.IO
Imports System.Math
Imports CustomFormControls.modGeneralFunctionsAndConstants
Imports Complex_Number_Class
Imports CustomFormControls.ModelModule

Partial Public Module ModelModule

#Region "Rectangular Waveguide Mode Matching Models"

#Region "Models of Waveguide Junctions"
    Partial Public Class RWG_Width

        'This model function calculates the parameters of an S-parameter model for waveguide width changes in rectangular waveguide, calculated from "On the Approximate Closed Form Solution for Rectangular Waveguide Junctions", IEEE Microwave and Guided Wave Letters, Vol. 9, No. 2, Feb. 1999
        'MechList is a the input Mechanism List that contained the S-parameter configuration and is also used to store any error messages, MechValues is an array that lists the waveguide width
        'followed by the model name (this is so that if the same model is called more than once in the same circuit)
        'Output is either error message or the S-parameters
        'The model can be run in two ways. It can be run with just MechanismList which defines the frequency range, giving the function a chance to create the S-parameter configuration (if needed)
        'and then the model is calculated based on the parameters.
        'The other way is to call the function twice. First, the function creates a list of frequencies that is added to the MechanismList array and then the parameters are calculated at each of those frequencies.

        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList) As RealMatrix

            'create default S-parameter configuration if needed
            Dim SParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList   'add frequencies to configuration
            SParams.InitializeAsSParams()
            ' The one-argument form builds a starting configuration on the same frequency list and
            ' passes it in as SParamsIn.
            Return getSParams(MechValues, MechanismList1, SParams)

        End Function
        ''' <summary>
        ''' Builds this mechanism's S-parameters on the frequency list and cascades them with
        ''' SParamsIn. The rows written here come only from the model; SParamsIn affects only the
        ''' final cascade.
        ''' </summary>
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix

            'create default S-parameter configuration if needed
            Dim SParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList   'add frequencies to configuration

            'get model parameters
            Dim SParams_Mechanism As New ComplexMatrix(2, 2)  'array for S-params
            Dim SParams_cascade As New ComplexMatrix(2, 2)  'array for S-params
            Dim Z_Z0_effective As Double
            Dim B_Y0_effective As Double
            Dim FGHz As Double
            Dim a As Double
            Dim a_Ideal As Double

            'get mechanism values
            a_Ideal = MechValues(0)
            ' MechValues(0) is the reference width and MechValues(1) the actual width. Swapping
            ' them inverts Delta_x and changes the sign of DeltaMinus1.
            a = MechValues(1)

            'loop to calculate s-parameters
            For i = 1 To SParams.NRows
                ' Column 1 holds the frequency list copied in above, and it is passed on as FGHz.
                FGHz = SParams.Element(i, 1)

                'get width change mechanism S-parameters
                Call WidthChange(Z_Z0_effective, B_Y0_effective, a, a_Ideal, FGHz)
                ' The susceptance block and the impedance block are then cascaded. Cascading
                ' two-ports depends on order, so swapping the arguments would move the shunt
                ' element to the other side of the impedance step.
                SParams_Mechanism = SParams_Impedance(Z_Z0_effective)

                'calculate model S-parameters
                SParams_cascade = CascadeSParams(SParams_B_Y0(B_Y0_effective), SParams_Mechanism)

                SParams.SMatrix(i) = SParams_cascade

            Next

            'combine cascade with input mechanisms 
            SParams = SParams.CascadeSParameters(SParamsIn)

            Return SParams

        End Function
        ''' <summary>
        ''' Results come back through the two ByRef arguments. They are reset to the matched values
        ''' 1 and 0 first, so a call that exits early never leaves values from the previous
        ''' frequency.
        ''' </summary>
        Private Sub WidthChange(ByRef Z_Z0_effective As Double, ByRef B_Y0_effective As Double, ByVal a As Double, ByVal a_Ideal As Double, ByVal FGHz As Double)
            'This subroutine gives the S-parameters for a  H-plane/E-plane change in rectangular waveguide using the approximate model from "On the Approximate Closed Form Solution for Rectangular Waveguide Junctions", IEEE Microwave and Guided Wave Letters, Vol. 9, No. 2, Feb. 1999
            'calculate variables
            Z_Z0_effective = 1
            B_Y0_effective = 0
            ' Exact equality is required here. With equal widths DeltaMinus1 would be 0, Log(2 /
            ' 0) is infinite, and 0 times infinity gives NaN. Exiting early returns the matched
            ' result Z_Z0 = 1, B_Y0 = 0 instead.
            If a = a_Ideal Then Exit Sub
            ' Worked example: a = 0.99 * a_Ideal gives Delta_x = 0.99 and DeltaMinus1 = 0.01. The
            ' impedance correction factor below is then 1 + 0.01 + 0.00005 = 1.01005.
            Dim Delta_x As Double = a / a_Ideal   'ratio between unequal waveguide dimensions between the two ports
            Dim DeltaMinus1 As Double = 1 - Delta_x    'recurring value 

            'calculate model variables
            Z_Z0_effective = LambdaG_Meters(a, FGHz) * a / (LambdaG_Meters(a_Ideal, FGHz) * a_Ideal) * (1 + DeltaMinus1 + DeltaMinus1 * DeltaMinus1 / 2)

            'calculate capacitive susceptance, from Marcuvitz
            Dim Zvar_1 As Double = 1 - Sqrt(1 - (2 * a_Ideal / (3 * Lambda0_Meters(FGHz))) ^ 2)  'ideal width, represents ideal distance between apertures in equivalent circuits (b/2 in Marcuvitz)
            ' Both Zvar terms need 2 * width / (3 * lambda0) to be at most 1, that is a width no
            ' more than 1.5 free-space wavelengths. Beyond that Sqrt gets a negative argument,
            ' returns NaN, and the NaN carries into B_Y0_effective.
            Dim Zvar As Double = 1 - Sqrt(1 - (2 * a / (3 * Lambda0_Meters(FGHz))) ^ 2)   'width, represents ideal distance between apertures in equivalent circuits (b/2 in Marcuvitz)

            ' B_Y0_effective is built in three steps. Each of the next two lines multiplies the
            ' value left by the line before, so all three must stay together.
            B_Y0_effective = -LambdaG_Meters(a_Ideal, FGHz) / (2 * a_Ideal)
            ' Abs keeps the logarithm defined whether the port is narrower or wider than ideal.
            ' Near equal widths DeltaMinus1 squared shrinks faster than the log grows, so the
            ' susceptance goes smoothly to zero. For example, DeltaMinus1 = 0.01 gives 0.0001 *
            ' 1.01 * Log(200), about 0.00054, before the other factors.
            B_Y0_effective = B_Y0_effective * (DeltaMinus1 * DeltaMinus1 * (1 + DeltaMinus1) * Log(2 / Abs(DeltaMinus1))) / (1 - DeltaMinus1 / 2)
            B_Y0_effective = B_Y0_effective * (1 - 3.375 * (Zvar_1 + Zvar) / (1 + 8 * Log(2 / Abs(DeltaMinus1))))
        End Sub

    End Class    'end of class definition for rectangular waveguide width change


    ''' <summary>
    ''' MechValues layout for this model: width a, height b, then port 1, port 2 and pin/hole
    ''' H-plane displacements.
    ''' </summary>
    <Serializable()> _
    Public Class RWG_WidthOffset
        Implements ICloneable

        Private myNameList(4) As String

        'This model function calculates the parameters of an S-parameter model for waveguide width displacements in rectangular waveguide, calculated from J. D. Hunter, "The displaced rectangular waveguide junction and its use as an adjustable reference reflection," IEEE Trans. Microwave Theory Tech., vol. 32, no. 4, pp. 387-394, Apr. 1984
        'MechList is a the input Mechanism List that contained the S-parameter configuration and is also used to store any error messages, MechValues is an array that lists the waveguide width
        'followed by the model name (this is so that if the same model is called more than once in the same circuit)
        'Output is either error message or the S-parameters
        'The model can be run in two ways. It can be run with just MechanismList which defines the frequency range, giving the function a chance to create the S-parameter configuration (if needed)
        'and then the model is calculated based on the parameters.
        'The other way is to call the function twice. First, the function creates a list of frequencies that is added to the MechanismList array and then the parameters are calculated at each of those frequencies.

        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList) As RealMatrix

            'create default S-parameter configuration if needed
            Dim SParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList   'add frequencies to configuration
            SParams.InitializeAsSParams()
            Return getSParams(MechValues, MechanismList1, SParams)

        End Function
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix

            'create default S-parameter configuration if needed
            Dim SParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList   'add frequencies to configuration
            Dim SParams_Mechanism As New ComplexMatrix(2, 2)  'array for S-params

            'get model parameters
            Dim a As Double = MechValues(0)
            Dim b As Double = MechValues(1)
            Dim d_H1 As Double = MechValues(2)
            Dim d_H2 As Double = MechValues(3)
            Dim d_H3 As Double = MechValues(4)
            ' Only the net H-plane offset reaches the model. For example, 10 at port 1 and -10 at
            ' port 2 with no pin/hole displacement give d_H = 0 and no reflection.
            Dim d_H As Double = d_H1 + d_H2 + d_H3
            ' An offset beyond a quarter of a only sets ErrorReport; the S-parameters are still
            ' calculated.
            If Abs(d_H) > 0.25 * Abs(a) Then MechanismList1.ErrorReport = "H-plane offset of " + d_H.ToString + " is too large compared to waveguide height of " + a.ToString + " to give accurate results."

            ' Only the last and first frequency rows are tested, so this range check relies on
            ' those rows being the extremes of the frequency list.
            If a > 1.02 * Lambda0_Meters(SParams.Element(SParams.NRows, 1)) Then
                MechanismList1.ErrorReport = "Frequency is too high to calculate H-plane offset accurately."
            End If
            If a < 0.55 * Lambda0_Meters(SParams.Element(1, 1)) Then
                MechanismList1.ErrorReport = "Frequency is too low to calculate H-plane offset accurately."
            End If


            Dim FGHz As Double
            Dim Gamma_Y0_effective As Double

            'loop to calculate s-parameters
            For i = 1 To SParams.NRows
                FGHz = SParams.Element(i, 1)

                'get S-parameters
                WidthOffset_Hunter(Gamma_Y0_effective, d_H, a, b, FGHz)
                ' SParams_B_Y0 turns the single normalized shunt value into a two-port, so only
                ' the fundamental mode is represented.
                SParams_Mechanism = SParams_B_Y0(Gamma_Y0_effective)

                SParams.SMatrix(i) = SParams_Mechanism     'model used only fundamental mode

            Next

            'combine cascade with input mechanisms 
            SParams = SParams.CascadeSParameters(SParamsIn)

            Return SParams

        End Function

        ' Need function to clone class

        'Implement the ICloneable.Clone.
        Public Function Clone() As Object Implements ICloneable.Clone
            ' MemberwiseClone copies fields shallowly. The name array is the only field, and it is
            ' copied next so the clone's names are independent.
            Dim obj As RWG_WidthOffset = CType(MemberwiseClone(), RWG_WidthOffset)
            'copy the name list so that the clone does not share it
            If myNameList IsNot Nothing Then obj.myNameList = CType(myNameList.Clone(), String())
            Return obj
        End Function

        'this function returns the name of the model to be used in the dropdown box
        Public ReadOnly Property getTitle() As String
            Get
                Return "PELSALIO RWG H-Plane (width) Displacement"
            End Get
        End Property

        'This function returns the value controlling of the model file extension
        Public ReadOnly Property getExtension() As String
            Get
                Return ".model"
            End Get
        End Property

        'the descriptions of each of the displacement errors
        Public Sub New()
            ' The order of these names matches the MechValues indices read in getSParams.
            ' Reordering one without the other feeds the wrong input to each parameter.
            myNameList(0) = "Waveguide width a"
            myNameList(1) = "Waveguide height b"
            myNameList(2) = "Port 1 H-Plane (width) displacement"
            myNameList(3) = "Port 2 H-Plane (width) displacement"
            myNameList(4) = "Pin/hole displacement"
        End Sub

        'this function returns an array of strings containing descriptions of each of the displacement errors
        Public ReadOnly Property getNameList() As String()
            Get
                ' The array itself is returned, not a copy, so a caller writing into it changes
                ' this instance's names.
                Return myNameList
            End Get
        End Property

        'This function returns a boolean giving information on the characteristics of the model - in this case that it is transmissive
        Public ReadOnly Property Transmissive() As Boolean
            Get
                Return True
            End Get
        End Property

        'This function returns an array of strings with the model description
        Public ReadOnly Property getDescription() As String()
            Get
                Return New String() {"H-plane (width) displacement at a rectangular-waveguide interface.", vbCrLf, "From J. D. Hunter, 'The displaced rectangular waveguide junction and its use as an adjustable reference reflection,' IEEE Trans. Microwave Theory Tech., vol. 32, no. 4, pp. 387-394, Apr. 1984.. Ignores theta from fig. 6", "Verified by comparison to HFSS in J. Avery, '500 GHz – 750 GHz Rectangular-Waveguide Vector-Network-Analyzer Calibrations,' submitted to IEEE Trans. THz Sci. Technol.", "", "Authored by Jordan Avery."}
            End Get
        End Property

    End Class    'end of class definition for rectangular waveguide width displacement

    ''' <summary>
    ''' MechValues layout for this model: width a, height b, then port 1, port 2 and pin/hole
    ''' E-plane displacements.
    ''' </summary>
    <Serializable()> _
    Public Class RWG_HeightOffset
        Implements ICloneable

        Private myNameList(4) As String

        'This model function calculates the parameters of an S-parameter model for waveguide height displacement in rectangular waveguide, calculated from J. D. Hunter, "The displaced rectangular waveguide junction and its use as an adjustable reference reflection," IEEE Trans. Microwave Theory Tech., vol. 32, no. 4, pp. 387-394, Apr. 1984
        'MechList is a the input Mechanism List that contained the S-parameter configuration and is also used to store any error messages, MechValues is an array that lists the waveguide width
        'followed by the model name (this is so that if the same model is called more than once in the same circuit)
        'Output is either error message or the S-parameters
        'The model can be run in two ways. It can be run with just MechanismList which defines the frequency range, giving the function a chance to create the S-parameter configuration (if needed)
        'and then the model is calculated based on the parameters.
        'The other way is to call the function twice. First, the function creates a list of frequencies that is added to the MechanismList array and then the parameters are calculated at each of those frequencies.

        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList) As RealMatrix

            'create default S-parameter configuration if needed
            Dim SParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList   'add frequencies to configuration
            SParams.InitializeAsSParams()
            Return getSParams(MechValues, MechanismList1, SParams)

        End Function
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix

            'create default S-parameter configuration if needed
            Dim SParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList   'add frequencies to configuration

            Dim SParams_Mechanism As New ComplexMatrix(2, 2)  'array for S-params

            'get model parameters
            Dim a As Double = MechValues(0)
            Dim b As Double = MechValues(1)
            Dim d_E1 As Double = MechValues(2)
            Dim d_E2 As Double = MechValues(3)
            Dim d_E3 As Double = MechValues(4)
            ' The port 2 E-plane displacement is subtracted, so equal displacements at both ports
            ' cancel. For example, d_E1 = 5 and d_E2 = 5 with d_E3 = 0 give d_E = 0. Unlike the
            ' width model, no frequency-range check is made here.
            Dim d_E As Double = d_E1 - d_E2 + d_E3
            If Abs(d_E) > 0.25 * Abs(b) Then MechanismList1.ErrorReport = "E-plane offset of " + d_E.ToString + " is too large compared to waveguide height of " + b.ToString + " to give accurate results."

            Dim FGHz As Double
            Dim Gamma_Y0_effective As Double

            'loop to calculate s-parameters
            For i = 1 To SParams.NRows
                FGHz = SParams.Element(i, 1)

                'get S-parameters
                HeightOffset_Hunter(Gamma_Y0_effective, d_E, b, a, FGHz)
                SParams_Mechanism = SParams_B_Y0(Gamma_Y0_effective)

                SParams.SMatrix(i) = SParams_Mechanism     'model used only fundamental mode

            Next

            'combine cascade with input mechanisms 
            SParams = SParams.CascadeSParameters(SParamsIn)

            Return SParams

        End Function

        ' Need function to clone class

        'Implement the ICloneable.Clone.
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim obj As RWG_HeightOffset = CType(MemberwiseClone(), RWG_HeightOffset)
            'copy the name list so that the clone does not share it
            If myNameList IsNot Nothing Then obj.myNameList = CType(myNameList.Clone(), String())
            Return obj
        End Function

        'this function returns the name of the model to be used in the dropdown box
        Public ReadOnly Property getTitle() As String
            Get
                Return "PELSALIO RWG E-Plane (height) Displacement"
            End Get
        End Property

        'This function returns the value controlling of the model file extension
        Public ReadOnly Property getExtension() As String
            Get
                Return ".model"
            End Get
        End Property

        'the descriptions of each of the displacement errors
        Public Sub New()
            myNameList(0) = "Waveguide width a"
            myNameList(1) = "Waveguide height b"
            myNameList(2) = "Port 1 E-plane (height) displacement"
            myNameList(3) = "Port 2 E-plane (height) displacement"
            myNameList(4) = "Pin/hole E-plane (height) displacement"
        End Sub

        'this function returns an array of strings containing descriptions of each of the displacement errors
        Public ReadOnly Property getNameList() As String()
            Get
                Return myNameList
            End Get
        End Property

        'This function returns a boolean giving information on the characteristics of the model - in this case that it is transmissive
        Public ReadOnly Property Transmissive() As Boolean
            Get
                Return True
            End Get
        End Property

        'This function returns an array of strings with the model description
        Public ReadOnly Property getDescription() As String()
            Get
                Return New String() {"E-plane (height) displacement at a rectangular-waveguide interface.", vbCrLf, "From J. D. Hunter, 'The displaced rectangular waveguide junction and its use as an adjustable reference reflection,' IEEE Trans. Microwave Theory Tech., vol. 32, no. 4, pp. 387-394, Apr. 1984.", "Verified by comparison to HFSS in J. Avery, '500 GHz – 750 GHz Rectangular-Waveguide Vector-Network-Analyzer Calibrations,' submitted to IEEE Trans. THz Sci. Technol.", "", "Authored by Jordan Avery."}
            End Get
        End Property

    End Class    'end of class definition for rectangular waveguide offset

    ''' <summary>
    ''' MechValues layout for this model: a, b, two H-plane and two E-plane port displacements,
    ''' pin/hole magnitude and angle, and an optional orientation value.
    ''' </summary>
    <Serializable()> _
    Public Class RWG_WidthHeightOffset
        Implements ICloneable

        Private myNameList(8) As String

        'This model function calculates the parameters of an S-parameter model for waveguide height/width displacement in rectangular waveguide, calculated from J. D. Hunter, "The displaced rectangular waveguide junction and its use as an adjustable reference reflection," IEEE Trans. Microwave Theory Tech., vol. 32, no. 4, pp. 387-394, Apr. 1984
        'MechList is a the input Mechanism List that contained the S-parameter configuration and is also used to store any error messages, MechValues is an array that lists the waveguide width
        'followed by the model name (this is so that if the same model is called more than once in the same circuit)
        'Output is either error message or the S-parameters
        'The model can be run in two ways. It can be run with just MechanismList which defines the frequency range, giving the function a chance to create the S-parameter configuration (if needed)
        'and then the model is calculated based on the parameters.
        'The other way is to call the function twice. First, the function creates a list of frequencies that is added to the MechanismList array and then the parameters are calculated at each of those frequencies.

        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList) As RealMatrix

            'create default S-parameter configuration if needed
            Dim SParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList   'add frequencies to configuration
            SParams.InitializeAsSParams()
            Return getSParams(MechValues, MechanismList1, SParams)

        End Function
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix

            'create default S-parameter configuration if needed
            Dim SParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList   'add frequencies to configuration

            Dim SParams_Mechanism As New ComplexMatrix(2, 2)  'array for S-params

            'get model parameters
            Dim a As Double = MechValues(0)
            Dim b As Double = MechValues(1)
            Dim d_H1 As Double = MechValues(2)
            Dim d_H2 As Double = MechValues(3)
            Dim d_E1 As Double = MechValues(4)
            Dim d_E2 As Double = MechValues(5)
            Dim d As Double = MechValues(6)
            Dim theta As Double = MechValues(7)
            Dim FlipOrientation As Double = 0
            ' The ninth value is optional. With only eight values the orientation stays 0, and the
            ' length check avoids an index out of range.
            If MechValues.Length > 8 Then FlipOrientation = MechValues(8)

            ' The pin/hole displacement d at angle theta is split into an H-plane part
            ' d*Cos(theta) and an E-plane part d*Sin(theta). Cos and Sin take radians, so theta =
            ' PI / 2 puts all of d into the E-plane sum.
            Dim Delta_H As Double = d_H1 + d_H2 + d * Cos(theta)
            Dim Delta_E As Double = d_E1 - d_E2 + d * Sin(theta)
            ' A negative orientation value flips the sign of the port 2 terms: H-plane takes -d_H2
            ' and E-plane takes +d_E2. Zero or positive keeps the default sums. For example, d_H2
            ' = 3 contributes +3 normally and -3 when flipped.
            If FlipOrientation < 0 Then
                Delta_H = d_H1 - d_H2 + d * Cos(theta)
                Delta_E = d_E1 + d_E2 + d * Sin(theta)
            End If
            ' Each range check is independent, so more than one may set ErrorReport in the same
            ' call. None of them stops the calculation.
            If Abs(Delta_E) > 0.25 * Abs(b) Then MechanismList1.ErrorReport = "E-plane offset of " + Delta_E.ToString + " is too large compared to waveguide height of " + b.ToString + " to give accurate results."
            If Abs(Delta_H) > 0.25 * Abs(a) Then MechanismList1.ErrorReport = "H-plane offset of " + Delta_H.ToString + " is too large compared to waveguide height of " + a.ToString + " to give accurate results."
            If a > 1.02 * Lambda0_Meters(SParams.Element(SParams.NRows, 1)) Then MechanismList1.ErrorReport = "Frequency is too high to calculate H-plane offset accurately."
            If a < 0.55 * Lambda0_Meters(SParams.Element(1, 1)) Then MechanismList1.ErrorReport = "Frequency is too low to calculate H-plane offset accurately."
            Dim FGHz As Double
            Dim Gamma_Y0_effective1 As Double
            Dim Gamma_Y0_effective2 As Double

            'loop to calculate s-parameters
            For i = 1 To SParams.NRows
                FGHz = SParams.Element(i, 1)

                'get S-parameters
                WidthOffset_Hunter(Gamma_Y0_effective1, Delta_H, a, b, FGHz)
                ' HeightOffset_Hunter takes the height b before the width a, the reverse of the
                ' call above. Keep that order when editing either call.
                HeightOffset_Hunter(Gamma_Y0_effective2, Delta_E, b, a, FGHz)


                ' The two susceptances are added into a single shunt element, so both offsets act
                ' as one combined load at the same reference plane.
                SParams_Mechanism = SParams_B_Y0(Gamma_Y0_effective1 + Gamma_Y0_effective2)

                SParams.SMatrix(i) = SParams_Mechanism     'model used only fundamental mode

            Next

            'combine cascade with input mechanisms 
            SParams = SParams.CascadeSParameters(SParamsIn)

            Return SParams

        End Function

        ' Need function to clone class

        'Implement the ICloneable.Clone.
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim obj As RWG_WidthHeightOffset = CType(MemberwiseClone(), RWG_WidthHeightOffset)
            'copy the name list so that the clone does not share it
            If myNameList IsNot Nothing Then obj.myNameList = CType(myNameList.Clone(), String())
            Return obj
        End Function

        'this function returns the name of the model to be used in the dropdown box
        Public ReadOnly Property getTitle() As String
            Get
                Return "PELSALIO RWG Correlated E-Plane/H-Plane (height/width) Displacement"
            End Get
        End Property

        'This function returns the value controlling of the model file extension
        Public ReadOnly Property getExtension() As String
            Get
                Return ".model"
            End Get
        End Property

        'the descriptions of each of the displacement errors
        Public Sub New()
            myNameList(0) = "Waveguide width a"
            myNameList(1) = "Waveguide height b"
            myNameList(2) = "Port 1 H-Plane (width) displacement"
            myNameList(3) = "Port 2 H-Plane (width) displacement"
            myNameList(4) = "Port 1 E-Plane (height) displacement"
            myNameList(5) = "Port 2 E-Plane (height) displacement"
            myNameList(6) = "Pin/hole 2-D displacement magnitude"
            myNameList(7) = "Pin/hole displacement angle [0, 2 pi]"
            myNameList(8) = "Orientation [+/- flips orientation 180 degrees]"
        End Sub

        'this function returns an array of strings containing descriptions of each of the displacement errors
        Public ReadOnly Property getNameList() As String()
            Get
                Return myNameList
            End Get
        End Property

        'This function returns a boolean giving information on the characteristics of the model - in this case that it is transmissive
        Public ReadOnly Property Transmissive() As Boolean
            Get
                Return True
            End Get
        End Property

        'This function returns an array of strings with the model description
        Public ReadOnly Property getDescription() As String()
            Get
                Return New String() {"Correlated E=plane/H-plane (height/width) displacement at a rectangular-waveguide interface.", vbCrLf, "From J. D. Hunter, 'The displaced rectangular waveguide junction and its use as an adjustable reference reflection,' IEEE Trans. Microwave Theory Tech., vol. 32, no. 4, pp. 387-394, Apr. 1984.. Ignores theta from fig. 6. The angle of the pin offset should be uniformly distributed over [0, 2*pi] or equivalent range. You can simulate flipping the orientation by 180 degrees by putting in +/-1 distribution, or just 0 to keep the orientation constant.", "Verified by comparison to HFSS in J. Avery, '500 GHz – 750 GHz Rectangular-Waveguide Vector-Network-Analyzer Calibrations,' submitted to IEEE Trans. THz Sci. Technol.", "", "Authored by Jordan Avery."}
            End Get
        End Property

    End Class    'end of class definition for rectangular waveguide correlated height/width offset

    ''' <summary>
    ''' MechValues layout for this model: width a, then the angular displacement in degrees as the
    ''' name list states.
    ''' </summary>
    <Serializable()> _
    Public Class RWG_AngleOffset
        Implements ICloneable

        Private myNameList(1) As String

        'This model function calculates the parameters of an S-parameter model for waveguide angular offset in rectangular waveguide, calculated from '500 GHz – 750 GHz rectangular-waveguide vector-network-analyzer Calibrations,' submitted to IEEE Trans. THz Sci. Technol.
        'MechList is a the input Mechanism List that contained the S-parameter configuration and is also used to store any error messages, MechValues is an array that lists the waveguide width
        'followed by the model name (this is so that if the same model is called more than once in the same circuit)
        'Output is either error message or the S-parameters
        'The model can be run in two ways. It can be run with just MechanismList which defines the frequency range, giving the function a chance to create the S-parameter configuration (if needed)
        'and then the model is calculated based on the parameters.
        'The other way is to call the function twice. First, the function creates a list of frequencies that is added to the MechanismList array and then the parameters are calculated at each of those frequencies.

        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList) As RealMatrix

            'create default S-parameter configuration if needed
            Dim SParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList   'add frequencies to configuration
            SParams.InitializeAsSParams()
            Return getSParams(MechValues, MechanismList1, SParams)

        End Function
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix

            'create default S-parameter configuration if needed
            Dim SParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList   'add frequencies to configuration

            Dim SParams_Mechanism As New ComplexMatrix(2, 2)  'array for S-params

            'get model parameters
            Dim a As Double = MechValues(0)
            Dim theta As Double = MechValues(1)

            ' Angles above 6 in magnitude only set ErrorReport; the calculation still runs.
            If Abs(theta) > 6 Then MechanismList1.ErrorReport = "Angle is too high to calculate angle offset accurately."

            Dim FGHz As Double
            Dim Gamma_Y0_effective As Double

            'loop to calculate s-parameters
            For i = 1 To SParams.NRows
                FGHz = SParams.Element(i, 1)

                'get S-parameters
                AngleOffset(Gamma_Y0_effective, theta, a, FGHz)
                SParams_Mechanism = SParams_B_Y0(Gamma_Y0_effective)

                SParams.SMatrix(i) = SParams_Mechanism     'model used only fundamental mode

            Next

            'combine cascade with input mechanisms 
            SParams = SParams.CascadeSParameters(SParamsIn)

            Return SParams

        End Function

        ' Need function to clone class

        'Implement the ICloneable.Clone.
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim obj As RWG_AngleOffset = CType(MemberwiseClone(), RWG_AngleOffset)
            'copy the name list so that the clone does not share it
            If myNameList IsNot Nothing Then obj.myNameList = CType(myNameList.Clone(), String())
            Return obj
        End Function

        'this function returns the name of the model to be used in the dropdown box
        Public ReadOnly Property getTitle() As String
            Get
                Return "PELSALIO RWG Angular Displacement"
            End Get
        End Property

        'This function returns the value controlling of the model file extension
        Public ReadOnly Property getExtension() As String
            Get
                Return ".model"
            End Get
        End Property

        'the descriptions of each of the displacement errors
        Public Sub New()
            myNameList(0) = "Waveguide width a"
            myNameList(1) = "Angular displacement (degrees)"
        End Sub

        'this function returns an array of strings containing descriptions of each of the displacement errors
        Public ReadOnly Property getNameList() As String()
            Get
                Return myNameList
            End Get
        End Property

        'This function returns a boolean giving information on the characteristics of the model - in this case that it is transmissive
        Public ReadOnly Property Transmissive() As Boolean
            Get
                Return True
            End Get
        End Property

        'This function returns an array of strings with the model description
        Public ReadOnly Property getDescription() As String()
            Get
                Return New String() {"Angular displacement at a rectangular-waveguide interface.", vbCrLf, "From model based on HFSS simulations presented in J. Avery, '500 GHz – 750 GHz Rectangular-Waveguide Vector-Network-Analyzer Calibrations,' submitted to IEEE Trans. THz Sci. Technol.", "However, the factor of 0.01 in the original model has been replaced by 0.0 to ensure that the model has the correct behavior at zero angular offset. This was found not to significantly impact the fit.", vbCrLf, "Authored by Jordan Avery."}
            End Get
        End Property


    End Class    'end of class definition for rectangular waveguide angle offset

    ''' <summary>
    ''' A matched lossy line of length L. MechValues layout: a, b, L, then the relative metal value.
    ''' </summary>
    <Serializable()> _
    Public Class RWG_Offset
        Implements ICloneable

        Private myNameList(3) As String

        'This model function calculates the parameters of an S-parameter model for a rectangular waveguide offset
        'MechList is a the input Mechanism List that contained the S-parameter configuration and is also used to store any error messages, MechValues is an array that lists the waveguide width and height followed by the line length, the waveguide metal resistivity relative to Cu, and the model name (this is so that if the same model is called more than once in the same circuit)
        'Output is either error message or the S-parameters
        'The model can be run in two ways. It can be run with just MechanismList which defines the frequency range, giving the function a chance to create the S-parameter configuration (if needed)
        'and then the model is calculated based on the parameters.
        'The other way is to call the function twice. First, the function creates a list of frequencies that is added to the MechanismList array and then the parameters are calculated at each of those frequencies.
        'This model assumes Cu conductivity is 5.8e7 S/m, this relative conductivity is input to the model.

        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList) As RealMatrix

            'create default S-parameter configuration if needed
            Dim SParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList   'add frequencies to configuration
            SParams.InitializeAsSParams()
            Return getSParams(MechValues, MechanismList1, SParams)

        End Function
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix

            'create default S-parameter configuration if needed
            Dim SParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList   'add frequencies to configuration

            'get model parameters
            Dim a As Double = MechValues(0)
            Dim b As Double = MechValues(1)
            Dim L As Double = MechValues(2)
            ' The fourth value is passed unchanged to GAMMA_Loss as the relative metal value.
            Dim ConductivityRelative As Double = MechValues(3)

            'loop to calculate s-parameters
            Dim FGHz As Double
            For i = 1 To SParams.NRows
                FGHz = SParams.Element(i, 1)
                ' A fresh matrix is created for each row, so no entry set for one frequency can
                ' carry over to the next.
                Dim SParams_Mechanism As New ComplexMatrix(2, 2)  'array for S-params

                ' Alpha starts at 0 and GAMMA_Loss fills it through its ByRef argument.
                Dim AlphaNepersPerMeter As Double = 0
                GAMMA_Loss(AlphaNepersPerMeter, ConductivityRelative, a, b, FGHz)
                ' The propagation constant is alpha + j*beta with beta = 2 * PI / lambda_g. For
                ' example, lambda_g = 2 mm gives beta of about 3141.6 rad/m.
                Dim GAMMAa As New Complex(AlphaNepersPerMeter, 2 * PI / LambdaG_Meters(a, FGHz))

                ' A matched line section: S21 = exp(-GAMMAa * L), and S11 and S22 are left as the
                ' new matrix holds them. For example, alpha = 1 Np/m and L = 0.01 m give abs(S21)
                ' = exp(-0.01), about 0.990, or about 0.087 dB of loss.
                SParams_Mechanism.Element(2, 1) = modComplexFunctions.Exp(-GAMMAa * L)
                ' The line is reciprocal, so S12 equals S21.
                SParams_Mechanism.Element(1, 2) = SParams_Mechanism.Element(2, 1)

                SParams.SMatrix(i) = SParams_Mechanism

            Next

            'combine cascade with input mechanisms 
            SParams = SParams.CascadeSParameters(SParamsIn)

            Return SParams

        End Function

        ' Need function to clone class

        'Implement the ICloneable.Clone.
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim obj As RWG_Offset = CType(MemberwiseClone(), RWG_Offset)
            'copy the name list so that the clone does not share it
            If myNameList IsNot Nothing Then obj.myNameList = CType(myNameList.Clone(), String())
            Return obj
        End Function

        'this function returns the name of the model to be used in the dropdown box
        Public ReadOnly Property getTitle() As String
            Get
                Return "PELSALIO RWG Offset Length"
            End Get
        End Property

        'This function returns the value controlling of the model file extension
        Public ReadOnly Property getExtension() As String
            Get
                Return ".model"
            End Get
        End Property

        'the descriptions of each of the displacement errors
        Public Sub New()
            myNameList(0) = "Waveguide width a"
            myNameList(1) = "Waveguide height b"
            myNameList(2) = "Length L"
            myNameList(3) = "Metal resistivity relative to Cu"
        End Sub

        'this function returns an array of strings containing descriptions of each of the displacement errors
        Public ReadOnly Property getNameList() As String()
            Get
                Return myNameList
            End Get
        End Property


        'This function returns a boolean giving information on the characteristics of the model - in this case that it is transmissive
        Public ReadOnly Property Transmissive() As Boolean
            Get
                Return True
            End Get
        End Property

        'This function returns an array of strings with the model description
        Public ReadOnly Property getDescription() As String()
            Get
                Return New String() {"Rectangular waveguide offset with no impedance transformers.", vbCrLf, "Metal resistivity is calculated relative to annealed Cu with a conductivity of 5.8e7 mhos/m. From R.E. Collin, Foundations for microwave engineering, p. 102-103.", "", "Authored by Jordan Avery."}
            End Get
        End Property

    End Class    'end of class definition for rectangular waveguide line offsets

    <Serializable()> _
    Partial Public Class RWG_Open
        Implements ICloneable

        Private myNameList(3) As String

        'This model function is based on calculated results
        'from M.T. Ghasr, D. Simms, and R. Zoughi, "Multimodal solution for a waveguide radiating into multilayered
        'structures: -dielectric property and thickness evaluation," IEEE Trans. Instrum. Meas., vol. 58, no. 5, pp. 1505–1513, May 2009
        'MechList is a the input Mechanism List that contained the S-parameter configuration and is also used to store any error messages, MechValues is an array that lists the waveguide width and height at port 1 followed by the waveguide width and height at port 2
        'Output is either error message or the S-parameters
        'The model can be run in two ways. It can be run with just MechanismList which defines the frequency range, giving the function a chance to create the S-parameter configuration (if needed)
        'and then the model is calculated based on the parameters.
        'The other way is to call the function twice. First, the function creates a list of frequencies that is added to the MechanismList array and then the parameters are calculated at each of those frequencies.

        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList) As RealMatrix

            'create default S-parameter configuration if needed
            Dim SParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList   'add frequencies to configuration
            SParams.InitializeAsSParams()
            Return getSParams(MechValues, MechanismList1, SParams)

        End Function
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix

            'create default S-parameter configuration if needed
            Dim SParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList   'add frequencies to configuration

            ' The coefficient table is built once per call, outside the frequency loop, and passed
            ' to every RadiatingOpen call.
            Dim OpenFitCoef As RealMatrix = HardCode()

            Dim SParams_Mechanism As New ComplexMatrix(2, 2)  'array for S-params

            'get model parameters
            Dim a1 As Double = MechValues(0)
            Dim b1 As Double = MechValues(1)
            Dim a2 As Double = MechValues(2)
            Dim b2 As Double = MechValues(3)

            Dim Gamma As New Complex(0, 0)

            'check frequency range
            If a1 > 0.98 * Lambda0_Meters(SParams.Element(SParams.NRows, 1)) Then MechanismList1.ErrorReport = "Frequency is too high to calculate impedance of radiating open accurately."
            ' These checks compare a/lambda0 against 0.48 and 0.98, a little wider than the [0.57,
            ' 0.96] span the fit is mapped over. Only the first and last frequency rows are
            ' tested. They set ErrorReport, but the calculation still runs.
            If a1 < 0.48 * Lambda0_Meters(SParams.Element(1, 1)) Then MechanismList1.ErrorReport = "Frequency is too low to calculate impedance of radiating open accurately."
            If a2 > 0.98 * Lambda0_Meters(SParams.Element(SParams.NRows, 1)) Then MechanismList1.ErrorReport = "Frequency is too high to calculate impedance of radiating open accurately."
            If a2 < 0.48 * Lambda0_Meters(SParams.Element(1, 1)) Then MechanismList1.ErrorReport = "Frequency is too low to calculate impedance of radiating open accurately."

            'check b/a ranges
            If b1 > 0.62 * a1 Then MechanismList1.ErrorReport = "b/a is too high to calculate impedance of radiating open accurately."
            ' The accepted b/a window of 0.28 to 0.62 brackets the [0.3, 0.6] range mapped onto
            ' the Legendre variable in RadiatingOpen.
            If b1 < 0.28 * a1 Then MechanismList1.ErrorReport = "b/a is too low to calculate impedance of radiating open accurately."
            If b2 > 0.62 * a2 Then MechanismList1.ErrorReport = "b/a is too high to calculate impedance of radiating open accurately."
            If b2 < 0.28 * a2 Then MechanismList1.ErrorReport = "b/a is too low to calculate impedance of radiating open accurately."

            'loop to calculate s-parameters
            Dim FGHz As Double
            For i = 1 To SParams.NRows
                FGHz = SParams.Element(i, 1)

                'get S11
                RadiatingOpen(Gamma, a1, b1, FGHz, OpenFitCoef)
                ' S11 uses port 1 dimensions and S22 uses port 2 dimensions. S21 and S12 are never
                ' written here, which matches Transmissive returning False.
                SParams_Mechanism.Element(1, 1) = Gamma

                'get S22
                RadiatingOpen(Gamma, a2, b2, FGHz, OpenFitCoef)
                SParams_Mechanism.Element(2, 2) = Gamma

                SParams.SMatrix(i) = SParams_Mechanism

            Next

            'combine cascade with input mechanisms 
            SParams = SParams.CascadeSParameters(SParamsIn)

            Return SParams

        End Function
        ''' <summary>
        ''' Computes the reflection of one radiating open from its own width and height. It is
        ''' called once per port with that port's dimensions and the shared fit table.
        ''' </summary>
        Private Sub RadiatingOpen(ByRef Gamma As Complex, ByVal a_Ideal As Double, ByVal b_Ideal As Double, ByVal FGHz As Double, ByVal OpenFitCoef As RealMatrix)

            'get Legendre polynomial variables from Mendeleyev fit
            Dim b_aPoly1 As Double = 2 * ((b_Ideal / a_Ideal - 0.3) / 0.3 - 0.5)
            ' a/lambda0 is mapped from [0.57, 0.96] onto the Legendre range [-1, 1]; for example,
            ' a/lambda0 = 0.765 maps to 0. The b/a line above maps [0.3, 0.6] onto [-1, 1] the
            ' same way, so b/a = 0.45 maps to 0.
            Dim aPoly1 As Double = 2 * ((a_Ideal / Lambda0_Meters(FGHz) - 0.57) / 0.39 - 0.5)
            Dim GammaFit As Complex = toComplex(0, 0)

            ' Each table row adds coefficient * P_m(b/a term) * P_n(a/lambda0 term). Column 1
            ' holds m, column 2 holds n, and columns 3 and 4 hold the real and imaginary parts of
            ' the coefficient. With an empty table GammaFit stays 0 and Gamma comes out as 1.
            For i = 1 To OpenFitCoef.NRows
                GammaFit += toComplex(OpenFitCoef.Element(i, 3), OpenFitCoef.Element(i, 4)) * _
                    Legendre(CInt(OpenFitCoef.Element(i, 1)), b_aPoly1) * Legendre(CInt(OpenFitCoef.Element(i, 2)), aPoly1)
            Next

            ' The fit is treated as a normalized admittance y and converted to a reflection
            ' coefficient with (1 - y) / (1 + y). For example, y = 1 gives 0 (matched) and y = 0
            ' gives 1.
            Gamma = (1 - GammaFit) / (1 + GammaFit)

        End Sub

        ' Need function to clone class

        'Implement the ICloneable.Clone.
        Public Function Clone() As Object Implements ICloneable.Clone
            ' Unlike the other models, this Clone copies the whole object by binary serialization.
            ' Every field must therefore be serializable, which the Serializable attribute on the
            ' class requires.
            Dim tempMemoryStream As New MemoryStream()
            Dim tempBinaryFormatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()
            tempBinaryFormatter.Serialize(tempMemoryStream, Me)
            'reset the stream position to the beginning so that Serialize consume all internal stream
            tempMemoryStream.Seek(0, SeekOrigin.Begin)
            ' Deserialize reads from the current stream position, so the Seek above must stay
            ' before this line.
            Return tempBinaryFormatter.Deserialize(tempMemoryStream)
        End Function

        'this function returns the name of the model to be used in the dropdown box
        Public ReadOnly Property getTitle() As String
            Get
                Return "PELSALIO Radiating Opens"
            End Get
        End Property

        'This function returns the value controlling of the model file extension
        Public ReadOnly Property getExtension() As String
            Get
                Return ".model"
            End Get
        End Property

        'the descriptions of each of the displacement errors
        Public Sub New()
            myNameList(0) = "Port 1 waveguide width a1"
            myNameList(1) = "Port 1 waveguide height b1"
            myNameList(2) = "Port 2 waveguide width a2"
            myNameList(3) = "Port 2 waveguide height b2"
        End Sub

        'this function returns an array of strings containing descriptions of each of the displacement errors
        Public ReadOnly Property getNameList() As String()
            Get
                Return myNameList
            End Get
        End Property

        'This function returns a boolean giving information on the characteristics of the model - in this case that it is not transmissive
        Public ReadOnly Property Transmissive() As Boolean
            Get
                ' No transmission path is modelled: the two ports are separate radiating opens.
                Return False
            End Get
        End Property

        'This function returns an array of strings with the model description
        Public ReadOnly Property getDescription() As String()
            Get
                Return New String() {"Radiating open.", vbCrLf, "From J. Avery, '500 GHz – 750 GHz Rectangular-Waveguide Vector-Network-Analyzer Calibrations,' submitted to IEEE Trans. THz Sci. Technol.  Based on Legendre polynomial fits to values calculated from M. T. Ghasr, D. Simms, and R. Zoughi, 'Multimodal solution for a waveguide radiating into multilayered structures-dielectric property and thickness evaluation,' IEEE Trans. Instrum. Meas., vol. 58, no. 5, pp. 1505-1513, May 2009. Verified with HFSS calculations and the hybrid mode-matching method of B. Zheng and Z. Shen, 'Analysis of dielectric-loaded waveguide slot antennas by the hybrid mode-matching/moment method,' IEICE Trans. Commun., vol. E88-B, no. 8, pp. 3416-3427, Aug. 2005.", vbCrLf, "", "Authored by Jordan Avery."}
            End Get
        End Property
    End Class    'end of class definition for radiating open in rectangular waveguide

#End Region


#End Region

End Module
