Imports CustomFormControls.Utils
Imports Complex_Number_Class
Imports CustomFormControls.Utils.subMatrix
Imports Agilent.SA.Vsa.AdvancedLinkTypeInfoAttributes
Imports Agilent.SA.Vsa.Interfaces

Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO
Imports System.Math

Partial Public Module ModelModule


    Partial Public Class Generic_Attenuator

        ''' <summary>
        ''' MechValues(0) is the attenuation in dB and MechValues(1) the delay. Both are read
        ''' unconditionally, so the array needs at least two entries.
        ''' </summary>
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix
            ' Nine columns per row: frequency in column 1, then a real and imaginary part for each
            ' of the four entries of a 2x2 S-matrix.
            Dim SParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 2 * 2 * 2 + 1, ".s2p")
            ' Rows follow MechanismList1.FrequencyList. SParamsIn should be built on the same
            ' list, as the two-input overloads do, so the two matrices line up row by row when
            ' cascaded.
            SParams.Vector(1) = MechanismList1.FrequencyList
            Dim myS2P As New ComplexMatrix(2, 2)

            'assumes columns of MechValues are as defined in MechanismList initialization 
            '   gets values for a particular X,Y location and for the S-variable under consideration. 
            Dim ATT_dB As Double = MechValues(0)
            ' Decibels to amplitude ratio: 6 dB gives about 0.501 and 20 dB gives 0.1. A negative
            ' value gives a ratio above 1.
            Dim A As Double = 10 ^ (-ATT_dB / 20)
            Dim td As Double = MechValues(1)
            For i As Integer = 1 To SParams.NRows
                Dim freq_GHz As Double = SParams.Element(i, 1)
                ' With frequency in GHz, td must be in nanoseconds for the product to be in
                ' cycles; 2 GHz and 0.125 ns give theta0 = -pi/2.
                Dim theta0 As Double = -2 * PI * freq_GHz * td
                ' Zero reflection at both ports makes the element matched.
                myS2P.Element(1, 1) = toComplex(0, 0)
                myS2P.Element(2, 2) = myS2P.Element(1, 1)
                myS2P.Element(2, 1) = A * modComplexFunctions.Exp(toComplex(0, theta0))
                ' S12 is set equal to S21, so the element is reciprocal.
                myS2P.Element(1, 2) = myS2P.Element(2, 1)
                SParams.SMatrix(i) = myS2P
            Next i

            ' The model matrix is filled for every frequency before the single cascade onto
            ' SParamsIn.
            SParams = SParams.CascadeSParameters(SParamsIn)
            Return SParams
        End Function

    End Class


    ''' <summary>
    ''' Generic model for a thru. It has a delay only.
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> Public Class Generic_Thru
        Implements ICloneable

        Public Function Clone() As Object Implements System.ICloneable.Clone
            ' MemberwiseClone is shallow, so without the next line the copy and the original would
            ' share one name array.
            Dim Copy As Generic_Thru = DirectCast(Me.MemberwiseClone(), Generic_Thru)
            ' The guard matters for models whose list stays Nothing. A cloned array holds the same
            ' strings, which is enough because strings cannot be changed in place.
            If myNameList IsNot Nothing Then Copy.myNameList = DirectCast(myNameList.Clone(), String())
            Return Copy
        End Function

        Public Sub New()
            ' ReDim with an upper bound of 0 gives a one-element array holding the single
            ' mechanism name.
            ReDim myNameList(0)
            myNameList(0) = "Delay"
        End Sub

        Private myNameList() As String
        Public ReadOnly Property Transmissive As Boolean
            Get
                Return True
            End Get
        End Property

        Public ReadOnly Property getDescription() As String()
            Get
                Return New String() {"Thru delay. No impedance transformation, just a simple delay.", _
                                        Nothing, _
                                        "Authored by Alex Morgan."}
            End Get
        End Property

        ''' <summary>
        ''' The field itself is returned, not a copy, so a caller that writes into it changes this
        ''' instance's names.
        ''' </summary>
        Public ReadOnly Property getNameList() As String()
            Get
                'If Blank nothing is shown.
                Return myNameList
            End Get
        End Property

        Public ReadOnly Property getTitle() As String
            Get
                'Return the Title of the model
                Return "Thru"
            End Get
        End Property

        ''' <summary>
        ''' Returns the file extention associated with this model. For example a
        ''' switch model returns .switch.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property getExtension() As String
            Get
                ' Models return ".model" while the operators return ".operator".
                Return ".model"
            End Get
        End Property


        ''' <summary>
        ''' Called to get the S-parameters of the ith frequency point 
        ''' </summary>
        ''' <param name="MechValues">Mechanism values</param>
        ''' <param name="MechanismList1">Pointer to MechanismList1</param>
        ''' <returns></returns>
        ''' <remarks>Calls the overload with the same name and three inputs.</remarks>
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList) As RealMatrix
            Dim SParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 2 * 2 * 2 + 1, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList
            ' The two-input overload builds an initialized starting matrix on the model's own
            ' frequency list, so the three-input overload always has a matching input to cascade
            ' onto.
            SParams.InitializeAsSParams()
            Return getSParams(MechValues, MechanismList1, SParams)
        End Function

        ''' <summary>
        ''' Called to get the S-parameters of the ith frequency point 
        ''' </summary>
        ''' <param name="MechValues">Mechanism values</param>
        ''' <param name="MechanismList1">Pointer to MechanismList1</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix
            Dim SParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 2 * 2 * 2 + 1, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList
            Dim myS2P As New ComplexMatrix(2, 2)

            'assumes columns of MechValues are as defined in Mechanism Initialization routine.
            Dim delay As Double = MechValues(0)

            For i As Integer = 1 To SParams.NRows
                Dim freq_GHz As Double = SParams.Element(i, 1)
                ' Same phase rule as the attenuator: delay in nanoseconds with frequency in GHz,
                ' so 1 GHz and 0.25 ns give -pi/2.
                Dim theta0 As Double = -2 * PI * freq_GHz * delay
                myS2P.Element(1, 1) = toComplex(0, 0)
                myS2P.Element(2, 2) = myS2P.Element(1, 1)
                ' Unit magnitude, so the thru adds phase but no loss.
                myS2P.Element(2, 1) = modComplexFunctions.Exp(toComplex(0, theta0))
                myS2P.Element(1, 2) = myS2P.Element(2, 1)
                SParams.SMatrix(i) = myS2P
            Next i
            SParams = SParams.CascadeSParameters(SParamsIn)
            Return SParams
        End Function

    End Class

    ''' <summary>
    ''' An identity matrix, or perfect Thru. It's much faster to place this in lieu of a Thru when performing one-port calibrations.
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> Public Class Generic_Identity
        Implements ICloneable

        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim Copy As Generic_Identity = DirectCast(Me.MemberwiseClone(), Generic_Identity)
            If myNameList IsNot Nothing Then Copy.myNameList = DirectCast(myNameList.Clone(), String())
            Return Copy
        End Function

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Left Nothing so no parameters are shown; the Clone guard skips the array copy in that
        ''' case.
        ''' </summary>
        Private myNameList() As String = Nothing
        Public ReadOnly Property Transmissive As Boolean
            Get
                Return True
            End Get
        End Property


        Public ReadOnly Property getDescription() As String()
            Get
                Return New String() {"Identity matrix, or perfect Thru. No delay or impedance transformation. " & _
                                       "Useful for removing completely the effects of test ports, DUT ports, cables, etc.", _
                                        Nothing, _
                                        "Authored by Alex Morgan."}
            End Get
        End Property

        Public ReadOnly Property getNameList() As String()
            Get
                'If Nothing no paramters are shown to the user
                Return myNameList
            End Get
        End Property

        Public ReadOnly Property getTitle() As String
            Get
                'Return the Title of the model
                Return "Identity"
            End Get
        End Property

        ''' <summary>
        ''' Returns the file extention associated with this model. For example a
        ''' switch model returns .switch.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property getExtension() As String
            Get
                Return ".model"
            End Get
        End Property


        ''' <summary>
        ''' Called to get the S-parameters of the ith frequency point 
        ''' </summary>
        ''' <param name="MechValues">Mechanism values</param>
        ''' <param name="MechanismList1">Pointer to MechanismList1</param>
        ''' <returns></returns>
        ''' <remarks>Calls the overload with the same name and three inputs.</remarks>
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList) As RealMatrix
            Dim SParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 2 * 2 * 2 + 1, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList
            SParams.InitializeAsSParams()
            Return getSParams(MechValues, MechanismList1, SParams)
        End Function

        ''' <summary>
        ''' Called to get the S-parameters of the ith frequency point 
        ''' </summary>
        ''' <param name="MechValues">Mechanism values</param>
        ''' <param name="MechanismList1">Pointer to MechanismList1</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix
            ' MechValues is never read here, so an empty array is accepted.
            Dim SParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 2 * 2 * 2 + 1, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList
            Dim myS2P As New ComplexMatrix(2, 2)

            For i As Integer = 1 To SParams.NRows
                Dim freq_GHz As Double = SParams.Element(i, 1)
                myS2P.Element(1, 1) = toComplex(0, 0)
                myS2P.Element(2, 2) = myS2P.Element(1, 1)
                ' S21 = S12 = 1 with zero reflection at every frequency, with no delay or loss.
                myS2P.Element(2, 1) = toComplex(1, 0)
                myS2P.Element(1, 2) = myS2P.Element(2, 1)
                SParams.SMatrix(i) = myS2P
            Next i

            SParams = SParams.CascadeSParameters(SParamsIn)
            Return SParams
        End Function

    End Class


    ''' <summary>
    ''' A generic transmission line which accounts for an impedance transformation. Its S-parameters
    ''' are computed for the given propagation constant and capacitance per unit length.
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> Public Class Generic_TransmissionLine
        Implements ICloneable

        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim Copy As Generic_TransmissionLine = DirectCast(Me.MemberwiseClone(), Generic_TransmissionLine)
            If myNameList IsNot Nothing Then Copy.myNameList = DirectCast(myNameList.Clone(), String())
            Return Copy
        End Function

        Public Sub New()
            ' Two names. Their order fixes which MechValues index holds capacitance (0) and which
            ' holds length (1).
            ReDim myNameList(1)
            myNameList(0) = "Capacitance per unit length"
            myNameList(1) = "Length"
        End Sub

        Private myNameList() As String
        Public ReadOnly Property Transmissive As Boolean
            Get
                Return True
            End Get
        End Property


        Public ReadOnly Property getDescription() As String()
            Get
                Return New String() {"Generic transmission line with a non-50 ohm characteristic impedance in a 50 ohm system. " & _
                                        "For quasi-TEM lines, the characteristic impedance can be determined from the propagation constant measured " & _
                                        "by the calibration algorithm and the capacitance per unit length. This is appropriate for most microstip and coplanar " & _
                                        "lines fabricated on low-loss substrates, and for coaxial lines employing low-loss dielectrics.", _
                                        " If the capacitance per unit length is set equal to zero, no impedance transformation is applied (i.e. S11=S22=0). This can be useful for " & _
                                        "rectangular waveguide problems or when the calibration is being performed with a reference impedance equal to the " & _
                                        "characteristic impedance of the line.", _
                                        Nothing, _
                                        "Authored by Alex Morgan."}
            End Get
        End Property

        Public ReadOnly Property getNameList() As String()
            Get
                Return myNameList
            End Get
        End Property

        Public ReadOnly Property getTitle() As String
            Get
                'Return the Title of the model
                Return "Generic transmission line determined from propagation constant."
            End Get
        End Property

        ''' <summary>
        ''' Returns the file extention associated with this model. For example a
        ''' switch model returns .switch.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property getExtension() As String
            Get
                Return ".model"
            End Get
        End Property


        ''' <summary>
        ''' Called to get the S-parameters of the ith frequency point 
        ''' </summary>
        ''' <param name="MechValues">Mechanism values</param>
        ''' <param name="MechanismList1">Pointer to MechanismList1</param>
        ''' <returns></returns>
        ''' <remarks>Calls the overload with the same name and three inputs.</remarks>
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList) As RealMatrix
            Dim SParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 2 * 2 * 2 + 1, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList
            SParams.InitializeAsSParams()
            Return getSParams(MechValues, MechanismList1, SParams)
        End Function

        ''' <summary>
        ''' Called to get the S-parameters of the ith frequency point 
        ''' </summary>
        ''' <param name="MechValues">Mechanism values</param>
        ''' <param name="MechanismList1">Pointer to MechanismList1</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix
            Dim SParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 2 * 2 * 2 + 1, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList

            'create EpsEff in case it was not correctly entered by the user in the calibration algorithm
            Dim EpsEff As New RealMatrix(MechanismList1.FrequencyList.NRows, 2 * 1 + 1, "")
            EpsEff.Fill(MechanismList1.EpsEff)

            Dim myS2P As New ComplexMatrix(2, 2)
            Dim myS2P_Z_Port_Discont As New ComplexMatrix(2, 2)
            Dim myS2P_Z_Port_Discont_Mirror_H As New ComplexMatrix(2, 2)

            'assumes columns of MechValues are as defined in Mechanism Initialization routine.
            Dim CapacitancePerUnitLength As Double = MechValues(0)
            Dim length As Double = MechValues(1)

            'now we compute Z0GammaFromEpsEff
            Dim Z0GammaEff As RealMatrix = Z0GammaFromEpsEff(EpsEff, CapacitancePerUnitLength)

            Dim gamma As Complex = Nothing
            'go through all frequency points
            For i As Integer = 1 To MechanismList1.FrequencyList.NRows

                ' Frequencies are held in GHz, so the 1.0E+9 converts them to rad/s; 1 GHz gives
                ' about 6.283E+9 rad/s.
                Dim Omega0 As Double = 2.0 * PI * MechanismList1.FrequencyList.Element(i, 1) * 1.0E+9
                Dim C0 As Double = 299792458.0
                gamma = Omega0 / C0 * modComplexFunctions.Sqrt(-toComplex(EpsEff.Element(i, 2), EpsEff.Element(i, 3)))
                If (gamma.Im < 0.0) Then gamma = -gamma
                ' The gamma used for S21 is taken per row from Z0GammaEff columns 4 and 5.
                gamma = toComplex(Z0GammaEff.Element(i, 4), Z0GammaEff.Element(i, 5))

                myS2P.Element(1, 1) = toComplex(0, 0)
                myS2P.Element(2, 2) = myS2P.Element(1, 1)
                ' Loss comes from the real part of gamma and phase from the imaginary part. For
                ' example, gamma = 0.1 + j*pi and length 0.5 give |S21| = exp(-0.05) = 0.951 with
                ' a phase of -pi/2. Length must be in the inverse of gamma's length unit.
                myS2P.Element(2, 1) = modComplexFunctions.Exp(-gamma * length)
                myS2P.Element(1, 2) = myS2P.Element(2, 1)

                ' With zero or negative capacitance the impedance steps are skipped and the line
                ' stays matched (S11 = S22 = 0). Only the propagation term then acts.
                If CapacitancePerUnitLength > 0 Then

                    'transform to the characteristic impedance with an impedance jump
                    myS2P_Z_Port_Discont = SParams_Impedance(toComplex(Z0GammaEff.Element(i, 2), Z0GammaEff.Element(i, 3)) / 50)
                    ' Fill copies the whole step, S21 and S12 included. Only the diagonal is
                    ' swapped next, so the second step runs from the line impedance back to the 50
                    ' ohm reference.
                    myS2P_Z_Port_Discont_Mirror_H.Fill(myS2P_Z_Port_Discont)
                    myS2P_Z_Port_Discont_Mirror_H.Element(1, 1) = myS2P_Z_Port_Discont.Element(2, 2)
                    myS2P_Z_Port_Discont_Mirror_H.Element(2, 2) = myS2P_Z_Port_Discont.Element(1, 1)

                    'Cascade the transmission line.
                    myS2P = CascadeSParams(CascadeSParams(myS2P_Z_Port_Discont, myS2P), myS2P_Z_Port_Discont_Mirror_H)

                End If
                'now set the SParams
                SParams.SMatrix(i) = myS2P
            Next


            SParams = SParams.CascadeSParameters(SParamsIn)
            Return SParams
        End Function

    End Class

    ''' <summary>
    ''' A generic HP model for a two-terminal element defined by a capacitance.
    ''' Useful for offset shorts, opens, or loads.
    ''' </summary>
    ''' <remarks>
    ''' Impedance is placed on both ports. Standards with different loads 
    ''' on each port can be synthesized by cascading two different models
    ''' </remarks>
    <Serializable()> Public Class Generic_HPReflect_Elsavex
        Implements ICloneable

        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim Copy As Generic_HPReflect_Elsavex = DirectCast(Me.MemberwiseClone(), Generic_HPReflect_Elsavex)
            If myNameList IsNot Nothing Then Copy.myNameList = DirectCast(myNameList.Clone(), String())
            Return Copy
        End Function

        Public Sub New()
            ReDim myNameList(1)
            myNameList(0) = "Capacitance 1"
            myNameList(1) = "Capacitance 1 / GHz"
        End Sub

        Private myNameList() As String
        Public ReadOnly Property Transmissive As Boolean
            Get
                ' This is the only model here that reports False.
                Return False
            End Get
        End Property


        Public ReadOnly Property getDescription() As String()
            Get
                Return New String() {"Generic HP model for offset loads, opens, or shorts.", _
                                        "The impedance is placed on both ports. Standards with different loads " & _
                                        "on each port can be synthesized by cascading two different models.", _
                                        Nothing, _
                                        "Authored by Sam Porter."}
            End Get
        End Property

        Public ReadOnly Property getNameList() As String()
            Get
                Return myNameList
            End Get
        End Property

        Public ReadOnly Property getTitle() As String
            Get
                'Return the Title of the model
                Return "Generic HP model for a offset loads, opens, or shorts"
            End Get
        End Property

        ''' <summary>
        ''' Returns the file extention associated with this model. For example a
        ''' switch model returns .switch.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property getExtension() As String
            Get
                Return ".model"
            End Get
        End Property


        ''' <summary>
        ''' Called to get the S-parameters of the ith frequency point 
        ''' </summary>
        ''' <param name="MechValues">Mechanism values</param>
        ''' <param name="MechanismList1">Pointer to MechanismList1</param>
        ''' <returns></returns>
        ''' <remarks>Calls the overload with the same name and three inputs.</remarks>
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList) As RealMatrix
            Dim SParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 2 * 2 * 2 + 1, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList
            SParams.InitializeAsSParams()
            Return getSParams(MechValues, MechanismList1, SParams)
        End Function

        ''' <summary>
        ''' Called to get the S-parameters of the ith frequency point 
        ''' </summary>
        ''' <param name="MechValues">Mechanism values</param>
        ''' <param name="MechanismList1">Pointer to MechanismList1</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix
            MechanismList1.ErrorReport = "This module is still under construction!"
            MechanismList1.FatalError = True

            Dim SParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 2 * 2 * 2 + 1, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList

            Dim myS2P As New ComplexMatrix(2, 2)

            Dim Th1 As Double = MechValues(0)
            Dim Th2 As Double = MechValues(1)

            For i As Integer = 1 To MechanismList1.FrequencyList.NRows
                Dim freq_GHz As Double = MechanismList1.FrequencyList.Element(i, 1)
                myS2P.Element(1, 1) = toComplex(0.5, 0.5)
                myS2P.Element(2, 2) = toComplex(0.75, 0.75)
                SParams.SMatrix(i) = myS2P
            Next i

            SParams = SParams.CascadeSParameters(SParamsIn)
            Return SParams
        End Function


    End Class

    ''' <summary>
    ''' Invert the S-parameters
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> Public Class Operator_Invert
        Implements ICloneable

        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim Copy As Operator_Invert = DirectCast(Me.MemberwiseClone(), Operator_Invert)
            If myNameList IsNot Nothing Then Copy.myNameList = DirectCast(myNameList.Clone(), String())
            Return Copy
        End Function

        Public Sub New()
        End Sub

        Private myNameList() As String = Nothing
        Public ReadOnly Property Transmissive As Boolean
            Get
                Return True
            End Get
        End Property


        Public ReadOnly Property getDescription() As String()
            Get
                Return New String() {"Invert the scattering parameters. Cascading the result of this operator " & _
                                        "with the input matrix yields the identity. Should not be applied to " & _
                                        "scattering-parameter matrices with no transmission.", _
                                        Nothing, _
                                        "Authored by Alex Morgan."}
            End Get
        End Property

        Public ReadOnly Property getNameList() As String()
            Get
                'If Nothing no paramters are shown to the user
                Return myNameList
            End Get
        End Property

        Public ReadOnly Property getTitle() As String
            Get
                'Return the Title of the model
                Return "Invert"
            End Get
        End Property

        ''' <summary>
        ''' Returns the file extention associated with this model. For example a
        ''' switch model returns .switch.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property getExtension() As String
            Get
                Return ".operator"
            End Get
        End Property


        ''' <summary>
        ''' Called to get the S-parameters of the ith frequency point 
        ''' </summary>
        ''' <param name="MechValues">Mechanism values</param>
        ''' <param name="MechanismList1">Pointer to MechanismList1</param>
        ''' <returns></returns>
        ''' <remarks>Calls the overload with the same name and three inputs.</remarks>
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList) As RealMatrix
            Dim SParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 2 * 2 * 2 + 1, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList
            SParams.InitializeAsSParams()
            Return getSParams(MechValues, MechanismList1, SParams)
        End Function

        ''' <summary>
        ''' Called to get the S-parameters of the ith frequency point 
        ''' </summary>
        ''' <param name="MechValues">Mechanism values</param>
        ''' <param name="MechanismList1">Pointer to MechanismList1</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix
            ' MechValues is never read by this operator, so an empty array is accepted.
            Dim SParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 2 * 2 * 2 + 1, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList
            SParams.InitializeAsSParams()
            ' The input is cascaded first and the combined result is inverted after. Reversing
            ' these two steps would invert only the starting matrix.
            SParams = SParams.CascadeSParameters(SParamsIn)
            ' Per the description, the inverse is meaningless when the input has no transmission.
            SParams.Invert()
            Return SParams
        End Function

    End Class

    ''' <summary>
    ''' Reverse the port definitions
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> Public Class Operator_Reverse
        Implements ICloneable

        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim Copy As Operator_Reverse = DirectCast(Me.MemberwiseClone(), Operator_Reverse)
            If myNameList IsNot Nothing Then Copy.myNameList = DirectCast(myNameList.Clone(), String())
            Return Copy
        End Function

        Public Sub New()
        End Sub

        Private myNameList() As String = Nothing
        Public ReadOnly Property Transmissive As Boolean
            Get
                Return True
            End Get
        End Property


        Public ReadOnly Property getDescription() As String()
            Get
                Return New String() {"Reverse the ports of the scattering parameters.", _
                                        Nothing, _
                                        "Authored by Alex Morgan."}
            End Get
        End Property

        Public ReadOnly Property getNameList() As String()
            Get
                'If Nothing no paramters are shown to the user
                Return myNameList
            End Get
        End Property

        Public ReadOnly Property getTitle() As String
            Get
                'Return the Title of the model
                Return "Reverse ports"
            End Get
        End Property

        ''' <summary>
        ''' Returns the file extention associated with this model. For example a
        ''' switch model returns .switch.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property getExtension() As String
            Get
                Return ".operator"
            End Get
        End Property


        ''' <summary>
        ''' Called to get the S-parameters of the ith frequency point 
        ''' </summary>
        ''' <param name="MechValues">Mechanism values</param>
        ''' <param name="MechanismList1">Pointer to MechanismList1</param>
        ''' <returns></returns>
        ''' <remarks>Calls the overload with the same name and three inputs.</remarks>
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList) As RealMatrix
            Dim SParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 2 * 2 * 2 + 1, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList
            SParams.InitializeAsSParams()
            Return getSParams(MechValues, MechanismList1, SParams)
        End Function

        ''' <summary>
        ''' Called to get the S-parameters of the ith frequency point 
        ''' </summary>
        ''' <param name="MechValues">Mechanism values</param>
        ''' <param name="MechanismList1">Pointer to MechanismList1</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix
            ' MechValues is never read by this operator, so an empty array is accepted.
            Dim SParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 2 * 2 * 2 + 1, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList
            SParams.InitializeAsSParams()
            ' Cascade then reverse, so the port swap applies to the whole incoming chain.
            SParams = SParams.CascadeSParameters(SParamsIn)
            SParams.ReversePorts()
            Return SParams
        End Function

    End Class

    ''' <summary>
    ''' Calibrate scattering parameters
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> Public Class Operator_Calibrate_TwoTier
        Implements ICloneable

        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim Copy As Operator_Calibrate_TwoTier = DirectCast(Me.MemberwiseClone(), Operator_Calibrate_TwoTier)
            If myNameList IsNot Nothing Then Copy.myNameList = DirectCast(myNameList.Clone(), String())
            Return Copy
        End Function

        Public Sub New()
        End Sub

        Private myNameList() As String = Nothing
        Public ReadOnly Property Transmissive As Boolean
            Get
                Return True
            End Get
        End Property


        Public ReadOnly Property getDescription() As String()
            Get
                Return New String() {"Calibrate the scattering parameters with the PELSALIO two-tier crosstalk model. " & _
                                       "Switch-term corrections are also applied. The calibration is not applied when " & _
                                        "doing a presolution, as no calibration is available at that point.", _
                                        Nothing, _
                                        "Authored by Alex Morgan."}
            End Get
        End Property

        Public ReadOnly Property getNameList() As String()
            Get
                'If Nothing no paramters are shown to the user
                Return myNameList
            End Get
        End Property

        Public ReadOnly Property getTitle() As String
            Get
                'Return the Title of the model
                Return "Calibrate raw scattering parameters with the PELSALIO two-tier crosstalk model"
            End Get
        End Property

        ''' <summary>
        ''' Returns the file extention associated with this model. For example a
        ''' switch model returns .switch.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property getExtension() As String
            Get
                Return ".operator"
            End Get
        End Property


        ''' <summary>
        ''' Called to get the S-parameters of the ith frequency point 
        ''' </summary>
        ''' <param name="MechValues">Mechanism values</param>
        ''' <param name="MechanismList1">Pointer to MechanismList1</param>
        ''' <returns></returns>
        ''' <remarks>Calls the overload with the same name and three inputs.</remarks>
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList) As RealMatrix
            Dim SParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 2 * 2 * 2 + 1, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList
            SParams.InitializeAsSParams()
            Return getSParams(MechValues, MechanismList1, SParams)
        End Function

        ''' <summary>
        ''' Called to Calibrate the S-Parameters
        ''' </summary>
        ''' <param name="MechValues">Mechanism values</param>
        ''' <param name="MechanismList1">Pointer to MechanismList1</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix
            ' MechValues is never read here; only the presolution flag and the calibration held by
            ' MechanismList1 matter.
            Dim SParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 2 * 2 * 2 + 1, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList
            SParams.InitializeAsSParams()
            SParams = SParams.CascadeSParameters(SParamsIn)
            ' During a presolution the calibration step is skipped and the cascaded input is
            ' returned unchanged.
            If Not (MechanismList1.PreSolutionFlag) Then
                ' True selects the two-tier crosstalk model. This flag is the only difference from
                ' Operator_Calibrate_Conventional, which passes False.
                SParams.Calibrate(MechanismList1, True)
            End If
            Return SParams
        End Function
    End Class

    ''' <summary>
    ''' UnCalibrate scattering parameters
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> Public Class Operator_UnCalibrate_TwoTier
        Implements ICloneable

        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim Copy As Operator_UnCalibrate_TwoTier = DirectCast(Me.MemberwiseClone(), Operator_UnCalibrate_TwoTier)
            If myNameList IsNot Nothing Then Copy.myNameList = DirectCast(myNameList.Clone(), String())
            Return Copy
        End Function

        Public Sub New()
        End Sub

        Private myNameList() As String = Nothing
        Public ReadOnly Property Transmissive As Boolean
            Get
                Return True
            End Get
        End Property


        Public ReadOnly Property getDescription() As String()
            Get
                Return New String() {"UnCalibrate the scattering parameters with the PELSALIO two-tier crosstalk model. " & _
                                       "Switch-term corrections are also undone. The calibration is not undone when " & _
                                        "doing a presolution, as no calibration is available at that point.", _
                                        Nothing, _
                                        "Authored by Alex Morgan."}
            End Get
        End Property

        Public ReadOnly Property getNameList() As String()
            Get
                'If Nothing no paramters are shown to the user
                Return myNameList
            End Get
        End Property

        Public ReadOnly Property getTitle() As String
            Get
                'Return the Title of the model
                Return "UnCalibrate corrected scattering parameters with the PELSALIO two-tier crosstalk model"
            End Get
        End Property

        ''' <summary>
        ''' Returns the file extention associated with this model. For example a
        ''' switch model returns .switch.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property getExtension() As String
            Get
                Return ".operator"
            End Get
        End Property


        ''' <summary>
        ''' Called to get the S-parameters of the ith frequency point 
        ''' </summary>
        ''' <param name="MechValues">Mechanism values</param>
        ''' <param name="MechanismList1">Pointer to MechanismList1</param>
        ''' <returns></returns>
        ''' <remarks>Calls the overload with the same name and three inputs.</remarks>
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList) As RealMatrix
            Dim SParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 2 * 2 * 2 + 1, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList
            SParams.InitializeAsSParams()
            Return getSParams(MechValues, MechanismList1, SParams)
        End Function

        ''' <summary>
        ''' Called to UnCalibrate the S-Parameters
        ''' </summary>
        ''' <param name="MechValues">Mechanism values</param>
        ''' <param name="MechanismList1">Pointer to MechanismList1</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix
            ' MechValues is never read here; only the presolution flag and the calibration held by
            ' MechanismList1 matter.
            Dim SParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 2 * 2 * 2 + 1, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList
            SParams.InitializeAsSParams()
            SParams = SParams.CascadeSParameters(SParamsIn)
            ' During a presolution nothing is undone and the cascaded input is returned unchanged.
            If Not (MechanismList1.PreSolutionFlag) Then
                ' True selects the two-tier crosstalk model, matching Operator_Calibrate_TwoTier.
                ' Undoing with a different flag than was used to calibrate would not restore the
                ' raw data.
                SParams.UnCalibrate(MechanismList1, True)
            End If
            Return SParams
        End Function
    End Class

    ''' <summary>
    ''' Calibrate scattering parameters
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> Public Class Operator_Calibrate_Conventional
        Implements ICloneable

        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim Copy As Operator_Calibrate_Conventional = DirectCast(Me.MemberwiseClone(), Operator_Calibrate_Conventional)
            If myNameList IsNot Nothing Then Copy.myNameList = DirectCast(myNameList.Clone(), String())
            Return Copy
        End Function

        Public Sub New()
        End Sub

        Private myNameList() As String = Nothing
        Public ReadOnly Property Transmissive As Boolean
            Get
                Return True
            End Get
        End Property


        Public ReadOnly Property getDescription() As String()
            Get
                Return New String() {"Calibrate the scattering parameters with the conventional crosstalk model. " & _
                                       "Switch-term corrections are also applied. The calibration is not applied when " & _
                                        "doing a presolution, as no calibration is available at that point.", _
                                        Nothing, _
                                        "Authored by Alex Morgan."}
            End Get
        End Property

        Public ReadOnly Property getNameList() As String()
            Get
                'If Nothing no paramters are shown to the user
                Return myNameList
            End Get
        End Property

        Public ReadOnly Property getTitle() As String
            Get
                'Return the Title of the model
                Return "Calibrate raw scattering parameters with conventional crosstalk model"
            End Get
        End Property

        ''' <summary>
        ''' Returns the file extention associated with this model. For example a
        ''' switch model returns .switch.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property getExtension() As String
            Get
                Return ".operator"
            End Get
        End Property


        ''' <summary>
        ''' Called to get the S-parameters of the ith frequency point 
        ''' </summary>
        ''' <param name="MechValues">Mechanism values</param>
        ''' <param name="MechanismList1">Pointer to MechanismList1</param>
        ''' <returns></returns>
        ''' <remarks>Calls the overload with the same name and three inputs.</remarks>
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList) As RealMatrix
            Dim SParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 2 * 2 * 2 + 1, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList
            SParams.InitializeAsSParams()
            Return getSParams(MechValues, MechanismList1, SParams)
        End Function

        ''' <summary>
        ''' Called to Calibrate the S-Parameters
        ''' </summary>
        ''' <param name="MechValues">Mechanism values</param>
        ''' <param name="MechanismList1">Pointer to MechanismList1</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix
            Dim SParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 2 * 2 * 2 + 1, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList
            SParams.InitializeAsSParams()
            SParams = SParams.CascadeSParameters(SParamsIn)
            If Not (MechanismList1.PreSolutionFlag) Then
                ' False selects the conventional crosstalk model; Operator_Calibrate_TwoTier
                ' passes True.
                SParams.Calibrate(MechanismList1, False)
            End If
            Return SParams
        End Function
    End Class

    ''' <summary>
    ''' UnCalibrate scattering parameters
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> Public Class Operator_UnCalibrate_Conventional
        Implements ICloneable

        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim Copy As Operator_UnCalibrate_Conventional = DirectCast(Me.MemberwiseClone(), Operator_UnCalibrate_Conventional)
            If myNameList IsNot Nothing Then Copy.myNameList = DirectCast(myNameList.Clone(), String())
            Return Copy
        End Function

        Public Sub New()
        End Sub

        Private myNameList() As String = Nothing
        Public ReadOnly Property Transmissive As Boolean
            Get
                Return True
            End Get
        End Property


        Public ReadOnly Property getDescription() As String()
            Get
                Return New String() {"UnCalibrate the scattering parameters with the conventional crosstalk model. " & _
                                       "Switch-term corrections are also undone. The calibration is not undone when " & _
                                        "doing a presolution, as no calibration is available at that point.", _
                                        Nothing, _
                                        "Authored by Alex Morgan."}
            End Get
        End Property

        Public ReadOnly Property getNameList() As String()
            Get
                'If Nothing no paramters are shown to the user
                Return myNameList
            End Get
        End Property

        Public ReadOnly Property getTitle() As String
            Get
                'Return the Title of the model
                Return "UnCalibrate corrected scattering parameters with conventional crosstalk model"
            End Get
        End Property

        ''' <summary>
        ''' Returns the file extention associated with this model. For example a
        ''' switch model returns .switch.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property getExtension() As String
            Get
                Return ".operator"
            End Get
        End Property


        ''' <summary>
        ''' Called to get the S-parameters of the ith frequency point 
        ''' </summary>
        ''' <param name="MechValues">Mechanism values</param>
        ''' <param name="MechanismList1">Pointer to MechanismList1</param>
        ''' <returns></returns>
        ''' <remarks>Calls the overload with the same name and three inputs.</remarks>
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList) As RealMatrix
            Dim SParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 2 * 2 * 2 + 1, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList
            SParams.InitializeAsSParams()
            Return getSParams(MechValues, MechanismList1, SParams)
        End Function

        ''' <summary>
        ''' Called to UnCalibrate the S-Parameters
        ''' </summary>
        ''' <param name="MechValues">Mechanism values</param>
        ''' <param name="MechanismList1">Pointer to MechanismList1</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix
            Dim SParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 2 * 2 * 2 + 1, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList
            SParams.InitializeAsSParams()
            SParams = SParams.CascadeSParameters(SParamsIn)
            If Not (MechanismList1.PreSolutionFlag) Then
                ' False selects the conventional crosstalk model, matching
                ' Operator_Calibrate_Conventional.
                SParams.UnCalibrate(MechanismList1, False)
            End If
            Return SParams
        End Function
    End Class

    ''' <summary>
    ''' A y-parameter model.
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> Partial Public Class Coupling_Y_Parameter
        Implements ICloneable

        Public Function Clone() As Object Implements System.ICloneable.Clone
            ' Deep copy by binary round trip, unlike the MemberwiseClone used by the other models.
            ' Every field reachable from this instance must be serializable, or Serialize throws.
            Dim BinaryStream As New System.IO.MemoryStream
            Dim Formatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
            Formatter.Serialize(BinaryStream, Me)
            ' Serialize leaves the stream position at the end, so it must be rewound before
            ' Deserialize can read the object back.
            BinaryStream.Seek(0, System.IO.SeekOrigin.Begin)
            Return Formatter.Deserialize(BinaryStream)
        End Function

        Public Sub New()
            ' ReDim with an upper bound of 5 gives six names, indexes 0 to 5.
            ReDim myNameList(5)
            myNameList(0) = "Port 1 capacitance C11 (pf)"
            myNameList(1) = "Port 1 conductance G11 (mhos)"
            myNameList(2) = "Port 2 capacitance C22 (pf)"
            myNameList(3) = "Port 2 conductance G22 (mhos)"
            myNameList(4) = "Port 1-2 series capacitance CT (pf)"
            myNameList(5) = "Port 1-2 series conductance G11 (mhos)"
        End Sub

        Private myNameList() As String
        Public ReadOnly Property Transmissive As Boolean
            Get
                Return True
            End Get
        End Property


        Public ReadOnly Property getDescription() As String()
            Get
                Return New String() {"Y-parameter model.", _
                                        Nothing, _
                                        "C11 and C22 are the parasitic pad capacitances at ports 1 and 2. " & _
                                        "CT is the capacitance between pads 1 and 2 around the transistor. " & _
                                        "The conductances are defined equivalently.", _
                                        Nothing, _
                                        "Authored by Alex Morgan."}
            End Get
        End Property

        Public ReadOnly Property getNameList() As String()
            Get
                'If Nothing no paramters are shown to the user
                Return myNameList
            End Get
        End Property

        Public ReadOnly Property getTitle() As String
            Get
                'Return the Title of the model
                Return "Y-Parameter Model"
            End Get
        End Property

        ''' <summary>
        ''' Returns the file extention associated with this model. For example a
        ''' switch model returns .switch.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property getExtension() As String
            Get
                ' Returns ".operator", the same as the operators rather than the ".model" of the
                ' other models.
                Return ".operator"
            End Get
        End Property


        ''' <summary>
        ''' Called to get the S-parameters of the ith frequency point 
        ''' </summary>
        ''' <param name="MechValues">Mechanism values</param>
        ''' <param name="MechanismList1">Pointer to MechanismList1</param>
        ''' <returns></returns>
        ''' <remarks>Calls the overload with the same name and three inputs.</remarks>
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList) As RealMatrix
            Dim SParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 2 * 2 * 2 + 1, ".s2p")
            SParams.Vector(1) = MechanismList1.FrequencyList
            SParams.InitializeAsSParams()
            Return getSParams(MechValues, MechanismList1, SParams)
        End Function
    End Class

End Module
