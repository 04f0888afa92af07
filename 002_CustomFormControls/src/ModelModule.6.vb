' Each class in this module describes one circuit mechanism. It reports a parameter name list,
' title, description, file extension and whether it passes signal between ports, and it produces
' S-parameters on the frequency grid of a MechanismList. Mechanism values arrive in a MechValues
' array whose order matches the name list built in the constructor. The two-argument getSParams
' seeds a starting matrix with InitializeAsSParams and hands it to the three-argument overload.
' That overload fills one 2x2 complex matrix per frequency and cascades it with the incoming
' matrix, except in the impedance-normalization class, which transforms the incoming rows instead.
' Clone copies an object through a binary-serialization round trip, which is why the classes carry
' the Serializable attribute.
Imports System.Math
Imports Agilent.SA.Vsa.Interfaces
Imports Complex_Number_Class.modComplexFunctions
Imports Complex_Number_Class

Partial Public Module ModelModule

    Partial Public Class CPW_TransmissionLineRad1
        Implements ICloneable
        ''' <summary>
        ''' For each frequency this builds a coplanar line of length LCPW between 50-ohm ports: an
        ''' impedance step into the line, the line itself, and the mirrored step back out. The whole
        ''' response is then cascaded with SParamsIn. CPWPAR1 is called with mode argument 1 and
        ''' fills ZL, VPH, ZLO and VPHO by reference.
        ''' </summary>
        Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix
            ' Nine columns, with column 1 set to the frequency list; rows are indexed from 1 in
            ' the loop below.
            Dim Spout As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            Spout.Vector(1) = MechanismList1.FrequencyList
            ' Assume Zc=Zref. 
            Dim TempCMatS11, TempCMatS12, _
            TempCMatS22 As New ComplexMatrix(2, 2)
            ' Extract the mechanism values...
            Dim W_CPW As Double = MechValues(0)
            ' Indices 0 to 8 follow the order of the name list, so a MechValues array with fewer
            ' than nine entries throws IndexOutOfRangeException during this extraction.
            Dim G_CPW As Double = MechValues(1)
            Dim Thick_CPW As Double = MechValues(2)
            Dim Wgnd_CPW As Double = MechValues(3)
            Dim H_CPW As Double = MechValues(4)
            Dim ErSubs_CPW As Double = MechValues(5)
            Dim sigma_cpw As Double = MechValues(6)
            Dim LossTan_CPW As Double = MechValues(7)
            Dim LCPW As Double = MechValues(8)
            ' "Modeling dispersion and radiation characteristics of 
            ' conductor-backed CPW with finite ground width", IEEE Trans. Microwave Theory Tech., vol. 51, no. 1, pp. 137-143, Jan. 2003.
            Dim ErrorNumber As Integer = 0
            ' These are filled by reference on each CPWPAR1 call; only ZL, VPH, ZLO and VPHO feed
            ' the S-parameters here.
            Dim ZL, VPH, VPHO, ZLO, EPSR, RESIN, LOSS1, LOSS2 As Double
            Dim ECPW As New Complex(0, 0)
            Dim GAMMACPW As Complex
            ' Loop through the mechanism values calculating the
            ' values at each frequency
            For iFreq As Integer = 1 To MechanismList1.FrequencyList.NRows
                ' Calculate the transmission line model parameters
                Dim Temp, Temp2 As Double
                ' The frequency column is scaled by 1e9 before reaching CPWPAR1, so a list entry
                ' of 10 is passed as 1e10.
                Temp = MechanismList1.FrequencyList.Element(iFreq, 1) * 1.0E+09
                CPWPAR1(W_CPW, G_CPW, Thick_CPW, Wgnd_CPW, H_CPW, _
                ErSubs_CPW, sigma_cpw, Temp, LossTan_CPW, _
                ZL, VPH, VPHO, ZLO, RESIN, EPSR, _
                LOSS1, LOSS2, ECPW, ErrorNumber, 1)
                ' ErrorNumber comes back by reference, and only a positive value passes control to
                ' CPWPAR1_Error together with the mechanism list.
                If ErrorNumber > 0 Then CPWPAR1_Error(ErrorNumber, MechanismList1)
                ' Angular frequency omega = 2*pi*f in rad/s, using the same 1e9 scaling; a list
                ' entry of 1 gives about 6.283e9.
                Temp2 = 6.2831853071794 * MechanismList1.FrequencyList.Element(iFreq, 1) * 1.0E+09
                ' Calculate the S-parameters for the transmission line.
                Dim Zref As Complex = modComplexFunctions.Sqrt(toComplex(ZL, Temp2 * VPH) / toComplex(ZLO, Temp2 * VPHO))
                ' Zref above is sqrt((ZL + j omega VPH)/(ZLO + j omega VPHO)), and gamma is the
                ' square root of the product of the same two terms. Both use the complex square
                ' root from modComplexFunctions.
                GAMMACPW = modComplexFunctions.Sqrt(toComplex(ZL, Temp2 * VPH) * toComplex(ZLO, Temp2 * VPHO))
                ' A complex square root has two roots of opposite sign. Negating when the
                ' imaginary part is negative always picks the root with a non-negative imaginary
                ' part, so exp(-gamma*L) below uses the same branch at every frequency.
                If GAMMACPW.Im < 0 Then GAMMACPW = -GAMMACPW
                ' Zref is divided by 50 so the step matrix is built from the line impedance
                ' normalised to the 50-ohm port.
                TempCMatS11 = SParams_Impedance(Zref / 50) ' port impedance is 50 ohms.
                ' TempCMatS22 copies the step and then swaps its S11 and S22. This makes it the
                ' same junction seen from the line side, so the line is left through a mirror
                ' image of the entry step.
                TempCMatS22.Fill(TempCMatS11)
                TempCMatS22.Element(1, 1) = TempCMatS11.Element(2, 2)
                TempCMatS22.Element(2, 2) = TempCMatS11.Element(1, 1)
                ' The line section is modelled as matched: zero reflection at both ends and
                ' transmission exp(-gamma*LCPW) in both directions. LCPW therefore has to be in
                ' the length unit that gamma is expressed per.
                TempCMatS12.Element(1, 1) = toComplex(0.0#, 0.0#)
                TempCMatS12.Element(2, 2) = TempCMatS12.Element(1, 1)
                TempCMatS12.Element(2, 1) = modComplexFunctions.Exp(-GAMMACPW * LCPW)
                TempCMatS12.Element(1, 2) = TempCMatS12.Element(2, 1)
                ' The order is input step, then line, then mirrored step; swapping the outer pair
                ' would put the reversed junction at port 1.
                TempCMatS11 = CascadeSParams(CascadeSParams(TempCMatS11, TempCMatS12), TempCMatS22)
                ' The 2x2 complex result is stored in row iFreq of the real output matrix.
                Spout.SMatrix(iFreq) = TempCMatS11
            Next iFreq
            ' The per-frequency line response is combined with SParamsIn through
            ' CascadeSParameters, and the combined matrix is returned.
            Spout = Spout.CascadeSParameters(SParamsIn)
            getSParams = Spout
        End Function
    End Class

    ''' <summary>
    ''' Same step-line-step coplanar model as the class above, but CPWPAR1 is called with mode
    ''' argument 2. Its nine MechValues follow the order of myNameList.
    ''' </summary>
    <Serializable()> Public Class CPW_TransmissionLineRad2
        Implements ICloneable
        ''' <summary>
        ''' Makes a deep copy by serialising this object to an in-memory stream and reading it back,
        ''' so the name list array in the copy is a separate array. The Serializable attribute is
        ''' what lets BinaryFormatter accept the type.
        ''' </summary>
        Function Clone() As Object Implements System.ICloneable.Clone
            Dim stream = New System.IO.MemoryStream()
            Dim serializer = New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
            serializer.Serialize(stream, Me)
            ' The stream must be rewound after writing; otherwise Deserialize would start at the
            ' end with nothing left to read.
            stream.Seek(0, System.IO.SeekOrigin.Begin)
            Dim newObject = serializer.Deserialize(stream)
            Return newObject
        End Function
        ''' <summary>
        ''' Parameter labels; entry i labels MechValues(i) in getSParams.
        ''' </summary>
        Private myNameList() As String
        Sub New()
            ' An upper bound of 8 gives nine slots, indices 0 to 8, one per mechanism value read
            ' in getSParams.
            ReDim myNameList(8)
            myNameList(0) = "Center-conductor width"
            myNameList(1) = "Slot width"
            myNameList(2) = "Metal thickness"
            myNameList(3) = "Ground-plane width"
            myNameList(4) = "Substrate thickness"
            myNameList(5) = "Substrate relative dielectric constant"
            myNameList(6) = "Metal conductivity (S/M) [Cu~6.e7]"
            myNameList(7) = "Substrate loss tangent"
            myNameList(8) = "Line length"
        End Sub
        ''' <summary>
        ''' True marks a mechanism that passes signal between its ports; the open and short classes
        ''' below return False and set their transmission terms to zero.
        ''' </summary>
        ReadOnly Property Transmissive() As Boolean
            Get
                Transmissive = True
            End Get
        End Property
        ReadOnly Property getDescription() As String()
            Get
                ' Three entries: the model text, an empty separator at index 1, and a credit line.
                Dim descrip(2) As String
                descrip(0) = "Lossy coplanar-waveguide transmission line including dispersion and radiation. " _
                & "Closed-form expressions (VERSION 3.1 BY P. BRANDT, June 1, 2001, JaldeFen) " _
                & "with full radiation model. See P. Brandt, J. Keller, M. Vogel, " _
                & "Modeling dispersion and radiation characteristics of conductor-backed CPW with " _
                & "finite ground width, IEEE Trans. Microwave Theory Tech., " _
                & "vol. 51, no. 1, pp. 137-143, Jan. 2003."
                descrip(1) = ""
                descrip(2) = "Written by Peter Brandt, Jonas Keller, M. Vogel. Translated by Alex Morgan."
                getDescription = descrip
            End Get
        End Property ' getDescription() As String
        ReadOnly Property getNameList() As String()
            Get
                ' Returns the field itself rather than a copy, because arrays are reference types;
                ' a caller that edits it changes the names this object reports afterwards.
                getNameList = myNameList
            End Get
        End Property
        ReadOnly Property getTitle() As String
            Get
                Dim MyTitle As String
                MyTitle = "Coplanar-waveguide transmission line: " _
                & "elaborate model, elaborate radiation model"
                getTitle = MyTitle
            End Get

        End Property
        ''' <summary>
        ''' .model is reported by the mechanism classes; the impedance-normalization class reports
        ''' .operator instead.
        ''' </summary>
        ReadOnly Property getExtension() As String
            Get
                getExtension = ".model"
            End Get
        End Property
        ''' <summary>
        ''' Convenience overload: seeds a matrix on the same frequency grid with InitializeAsSParams
        ''' and passes it as SParamsIn, so the result is this model cascaded with that starting
        ''' matrix.
        ''' </summary>
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList) As RealMatrix
            Dim Spout As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            Spout.Vector(1) = MechanismList1.FrequencyList
            Spout.InitializeAsSParams()
            Return getSParams(MechValues, MechanismList1, Spout)
        End Function
        ''' <summary>
        ''' Mode-2 version of the routine above. The per-frequency construction is the same; only
        ''' the last CPWPAR1 argument differs.
        ''' </summary>
        Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix
            Dim Spout As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            Spout.Vector(1) = MechanismList1.FrequencyList
            ' Assume Zc=Zref. 
            Dim TempCMatS11, TempCMatS12, _
            TempCMatS22 As New ComplexMatrix(2, 2)
            ' Extract the mechanism values...
            Dim W_CPW As Double = MechValues(0)
            ' As above, nine entries are required, in name-list order.
            Dim G_CPW As Double = MechValues(1)
            Dim Thick_CPW As Double = MechValues(2)
            Dim Wgnd_CPW As Double = MechValues(3)
            Dim H_CPW As Double = MechValues(4)
            Dim ErSubs_CPW As Double = MechValues(5)
            Dim sigma_cpw As Double = MechValues(6)
            Dim LossTan_CPW As Double = MechValues(7)
            Dim LCPW As Double = MechValues(8)
            ' "Modeling dispersion and radiation characteristics of 
            ' conductor-backed CPW with finite ground width", IEEE Trans. Microwave Theory Tech., vol. 51, no. 1, pp. 137-143, Jan. 2003.
            Dim ErrorNumber As Integer = 0
            Dim ZL, VPH, VPHO, ZLO, EPSR, RESIN, LOSS1, LOSS2 As Double
            Dim ECPW As New Complex(0, 0)
            Dim GAMMACPW As Complex
            ' Loop through the mechanism values calculating the
            ' values at each frequency
            For iFreq As Integer = 1 To MechanismList1.FrequencyList.NRows
                ' Calculate the transmission line model parameters
                Dim Temp, Temp2 As Double
                ' The frequency is scaled by 1e9 before CPWPAR1, as in the mode-1 class.
                Temp = MechanismList1.FrequencyList.Element(iFreq, 1) * 1.0E+09
                ' The trailing 2 selects this class's variant inside CPWPAR1; the mode-1 class
                ' passes 1 in this position.
                CPWPAR1(W_CPW, G_CPW, Thick_CPW, Wgnd_CPW, H_CPW, _
                ErSubs_CPW, sigma_cpw, Temp, LossTan_CPW, _
                ZL, VPH, VPHO, ZLO, RESIN, EPSR, _
                LOSS1, LOSS2, ECPW, ErrorNumber, 2)
                ' Only a positive ErrorNumber reaches CPWPAR1_Error.
                If ErrorNumber > 0 Then CPWPAR1_Error(ErrorNumber, MechanismList1)
                ' Omega = 2*pi*f, with f in Hz after the 1e9 scaling.
                Temp2 = 6.2831853071794 * MechanismList1.FrequencyList.Element(iFreq, 1) * 1.0E+09
                ' Calculate the S-parameters for the transmission line.
                Dim Zref As Complex = modComplexFunctions.Sqrt(toComplex(ZL, Temp2 * VPH) / toComplex(ZLO, Temp2 * VPHO))
                ' Gamma is the square root of the product of the series and shunt terms whose
                ' ratio gave Zref.
                GAMMACPW = modComplexFunctions.Sqrt(toComplex(ZL, Temp2 * VPH) * toComplex(ZLO, Temp2 * VPHO))
                ' This chooses the root with a non-negative imaginary part, keeping
                ' exp(-gamma*LCPW) on one branch across the sweep.
                If GAMMACPW.Im < 0 Then GAMMACPW = -GAMMACPW
                ' The line impedance is normalised to the 50-ohm port before the step matrix is
                ' built.
                TempCMatS11 = SParams_Impedance(Zref / 50) ' port impedance is 50 ohms.
                ' TempCMatS22 becomes the mirrored step, with S11 and S22 exchanged after the
                ' copy.
                TempCMatS22.Fill(TempCMatS11)
                TempCMatS22.Element(1, 1) = TempCMatS11.Element(2, 2)
                TempCMatS22.Element(2, 2) = TempCMatS11.Element(1, 1)
                ' The matched line section has zero reflection at both ends.
                TempCMatS12.Element(1, 1) = toComplex(0.0#, 0.0#)
                TempCMatS12.Element(2, 2) = TempCMatS12.Element(1, 1)
                ' The line transmits exp(-gamma*LCPW) in both directions; the matrix is reciprocal
                ' because the same value is copied to S12.
                TempCMatS12.Element(2, 1) = modComplexFunctions.Exp(-GAMMACPW * LCPW)
                TempCMatS12.Element(1, 2) = TempCMatS12.Element(2, 1)
                ' The cascade order is entry step, line, then exit step.
                TempCMatS11 = CascadeSParams(CascadeSParams(TempCMatS11, TempCMatS12), TempCMatS22)
                Spout.SMatrix(iFreq) = TempCMatS11
            Next iFreq
            ' The model response is cascaded with SParamsIn before it is returned.
            Spout = Spout.CascadeSParameters(SParamsIn)
            getSParams = Spout
        End Function
    End Class

    ''' <summary>
    ''' Models a sideways probe-tip offset as a stub between two coplanar line sections. All
    ''' sections share one nominal impedance and an averaged dielectric constant, and MechValues
    ''' follows the four-entry name list.
    ''' </summary>
    <Serializable()> Public Class CPW_ProbePlacement
        Implements ICloneable
        Function Clone() As Object Implements System.ICloneable.Clone
            Dim stream = New System.IO.MemoryStream()
            Dim serializer = New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
            serializer.Serialize(stream, Me)
            stream.Seek(0, System.IO.SeekOrigin.Begin)
            Dim newObject = serializer.Deserialize(stream)
            Return newObject
        End Function
        Private myNameList() As String
        Sub New()
            ' Four slots, indices 0 to 3, matching the four values read in getSParams.
            ReDim myNameList(3)
            myNameList(0) = "Probe placement error (left-to-right)"
            myNameList(1) = "Nominal CPW characteristic impedance (ohms)"
            myNameList(2) = "Substrate relative dielectric constant"
            myNameList(3) = "Distance behind reference plane"
        End Sub
        ReadOnly Property Transmissive() As Boolean
            Get
                Transmissive = True
            End Get
        End Property
        ReadOnly Property getDescription() As String()
            Get
                Dim descrip(2) As String
                descrip(0) = "CPW left-to-right probe-tip positioning error. Accounts " _
                & "approximately for changing capacitance and inductance when probe-tip " _
                & "postion is changed by operator."
                descrip(1) = ""
                descrip(2) = "Written by Alex Morgan."
                getDescription = descrip
            End Get
        End Property ' getDescription() As String
        ReadOnly Property getNameList() As String()
            Get
                getNameList = myNameList
            End Get
        End Property
        ReadOnly Property getTitle() As String
            Get
                Dim MyTitle As String
                MyTitle = "Coplanar-waveguide probe-tip positioning error."
                getTitle = MyTitle
            End Get

        End Property
        ReadOnly Property getExtension() As String
            Get
                getExtension = ".model"
            End Get
        End Property
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList) As RealMatrix
            Dim Spout As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            Spout.Vector(1) = MechanismList1.FrequencyList
            Spout.InitializeAsSParams()
            Return getSParams(MechValues, MechanismList1, Spout)
        End Function
        ''' <summary>
        ''' For each frequency this multiplies the matrices from CPWLine, CPWStub and CPWLine in
        ''' that order and converts the product with SFromT. The resulting 2x2 matrix is then
        ''' cascaded with SParamsIn.
        ''' </summary>
        Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix
            Dim Spout As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            Spout.Vector(1) = MechanismList1.FrequencyList
            Dim TempCMatS11 As New ComplexMatrix(2, 2)
            Dim TempCMatL As New ComplexMatrix(2, 2)
            ' Extract the mechanism values...
            Dim ProbeOffset As Double = MechValues(0)
            Dim ZCPW_Nominal As Double = MechValues(1)
            Dim ErSubs_CPW As Double = MechValues(2)
            Dim Backstop As Double = MechValues(3)
            ' The substrate value is replaced by (er + 1)/2, the mean of substrate and air; for er
            ' = 12.9 this gives 6.95. It is computed once before the loop, so every frequency uses
            ' the averaged value.
            ErSubs_CPW = (ErSubs_CPW + 1) / 2
            ' loop through frequencies to do cascades
            For iFreq As Integer = 1 To MechanismList1.FrequencyList.NRows
                ' Unlike the CPWPAR-based models, the frequency is passed on exactly as listed,
                ' without the 1e9 scaling.
                Dim Freq As Double = MechanismList1.FrequencyList.Element(iFreq, 1)
                ' Lengths are multiplied by 1e6 before the calls, so 100e-6 becomes 100. The line
                ' lengths are -Backstop and Backstop - ProbeOffset, which sum to -ProbeOffset. For
                ' example, Backstop 100e-6 and offset 10e-6 give a line of -100, a stub of 10,
                ' then a line of 90.
                TempCMatS11 = SFromT(CPWLine(-Backstop * 1000000.0, Freq, ErSubs_CPW, ZCPW_Nominal) * _
                CPWStub(ProbeOffset * 1000000.0, Freq, ErSubs_CPW, ZCPW_Nominal) * _
                CPWLine((Backstop - ProbeOffset) * 1000000.0, Freq, ErSubs_CPW, ZCPW_Nominal))
                ' Matrix multiplication is not commutative, so the three factors above must stay
                ' in this order to place the stub between the two line sections.
                Spout.SMatrix(iFreq) = TempCMatS11
            Next iFreq
            ' Cascaded with SParamsIn like the other mechanism models.
            Spout = Spout.CascadeSParameters(SParamsIn)
            getSParams = Spout
        End Function
    End Class

    ''' <summary>
    ''' Reflection model of an open CPW end. Both ports get the same reflection, and nothing passes
    ''' between them.
    ''' </summary>
    <Serializable()> Public Class CPW_Open
        Implements ICloneable
        Function Clone() As Object Implements System.ICloneable.Clone
            Dim stream = New System.IO.MemoryStream()
            Dim serializer = New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
            serializer.Serialize(stream, Me)
            stream.Seek(0, System.IO.SeekOrigin.Begin)
            Dim newObject = serializer.Deserialize(stream)
            Return newObject
        End Function

        Private myNameList() As String

        Sub New()
            ' Three slots, indices 0 to 2, for the only three values read from MechValues.
            ReDim myNameList(2)
            myNameList(0) = "Center-conductor width"
            myNameList(1) = "Slot width"
            myNameList(2) = "Substrate relative dielectric constant"
        End Sub
        ReadOnly Property Transmissive() As Boolean
            Get
                ' False because getSParams sets S21 and S12 to zero.
                Transmissive = False
            End Get
        End Property
        ReadOnly Property getDescription() As String()
            Get
                Dim descrip(2) As String
                descrip(0) = "Capacitance of an open CPW estimated from R. Lang, S. Fuchs, " _
                    & "P. Brandt, E. M. Roth, Open and short circuits in coplanar MMICs, IEEE Trans. Microwave Theory Tech., vol. 41, " _
                    & "no. 9, pp. 1534-1537, Sept. 1993. Reasonable for " _
                    & "large gap widths.Uses closed-form expressions (VERSION 2.3 BY P. BRANDT, FEBRUARY 3, 1993, JaldeFen). " _
                    & "See P. Brandt, Quasi-TEM description of MMIC coplanar lines including conductor-loss effects, " _
                    & "IEEE Trans. Microwave Theory Tech., vol. 41, no. 1, pp. 45-52, Jan. 1993."
                descrip(1) = ""
                descrip(2) = "Implemented by Alex Morgan."
                getDescription = descrip
            End Get
        End Property ' getDescription() As String
        ReadOnly Property getNameList() As String()
            Get
                getNameList = myNameList
            End Get
        End Property
        ReadOnly Property getTitle() As String
            Get
                Dim MyTitle As String
                MyTitle = "Approximation for coplanar-waveguide open"
                getTitle = MyTitle
            End Get
        End Property
        ReadOnly Property getExtension() As String
            Get
                getExtension = ".model"
            End Get
        End Property
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList) As RealMatrix
            Dim Spout As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            Spout.Vector(1) = MechanismList1.FrequencyList
            Spout.InitializeAsSParams()
            Return getSParams(MechValues, MechanismList1, Spout)
        End Function
        ''' <summary>
        ''' Builds a reflection-only matrix per frequency from a complex term E: S11 = S22 = (1 -
        ''' E)/(1 + E) and S12 = S21 = 0. The matrix is then cascaded with SParamsIn.
        ''' </summary>
        Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix
            Dim Spout As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            Spout.Vector(1) = MechanismList1.FrequencyList
            Dim TempCMatS11, TempCMatS12, _
            TempCMatS22 As New ComplexMatrix(2, 2)
            ' Extract the mechanism values...
            Dim W_center As Double = MechValues(0)
            Dim W_gap As Double = MechValues(1)
            ' Geometry not supplied by the caller is derived from the two widths. With W = 50e-6
            ' and G = 25e-6, W + 2G = 100e-6, giving L_CPW = 0.5e-6, W_ground = 1e-3 and W_Ugr =
            ' 200e-6.
            Dim L_CPW As Double = W_center / 100
            Dim W_ground As Double = 10 * (W_center + 2 * W_gap)
            Dim W_Ugr As Double = 2 * (W_center + 2 * W_gap)
            ' The substrate value is read from index 2, after the derived widths.
            Dim ErSubs_CPW As Double = MechValues(2)
            ' A fixed large value is passed as the seventh CPWPAR argument; it does not come from
            ' MechValues.
            Dim Thick_CPW As Double = 1.1E+20
            Dim CoplanarSurfaceLoss As Double
            Dim CoplanarBottomLoss As Double

            ' Zero is passed as the eighth CPWPAR argument.
            CoplanarBottomLoss = 0
            ' One quarter of the overall width W + 2G; for 100e-6 it is 25e-6. It scales both the
            ' real and imaginary parts of E.
            CoplanarSurfaceLoss = (W_center + 2 * W_gap) / 4
            Dim ErrorNumber As Integer = 0
            ' These are filled by CPWPAR; only EPSR and RESIN are used below.
            Dim ZLO, VPHO, EPSR, RESIN, ZV, VPV, EPSRV, RESINV As Double
            Dim EOPEN As New Complex(0, 0)
            ' Loop through the mechanism values calculating the
            ' values at each frequency
            For iFreq As Integer = 1 To MechanismList1.FrequencyList.NRows
                ' Calculate the transmission line model parameters
                Dim Temp As Double
                ' The frequency is scaled by 1e9 before CPWPAR, as in the line models.
                Temp = MechanismList1.FrequencyList.Element(iFreq, 1) * 1.0E+09
                CPWPAR(W_center, W_gap, L_CPW, W_ground, W_Ugr, _
                ErSubs_CPW, Thick_CPW, CoplanarBottomLoss, Temp, ErrorNumber, _
                ZLO, VPHO, EPSR, RESIN, ZV, VPV, EPSRV, RESINV, _
                EOPEN)
                ' A positive ErrorNumber is handed to CPWPAR_Error.
                If ErrorNumber > 0 Then CPWPAR_Error(ErrorNumber, MechanismList1)
                ' convert to radians
                Dim omegaTau As Double
                ' Omega = 2*pi*f in rad/s.
                omegaTau = 6.2831853071794 * MechanismList1.FrequencyList.Element(iFreq, 1) * 1.0E+09
                ' The imaginary part of E is omega * EPSR * CoplanarSurfaceLoss * 50, which grows
                ' linearly with frequency; the factor 50 scales it by the port impedance.
                Dim ReflCoeff As Double = omegaTau * EPSR * CoplanarSurfaceLoss * 50
                Dim EREF As Complex = toComplex(RESIN * CoplanarSurfaceLoss * 50, ReflCoeff)
                Dim TROUGH As Double = omegaTau * EPSR * CoplanarSurfaceLoss * 50
                ' ETHRU uses exactly the same expressions as EREF, so S22 ends up equal to S11.
                Dim ETHRU As Complex = toComplex(RESIN * CoplanarSurfaceLoss * 50, TROUGH)
                ' Calculate the S-parameters for the transmission line.
                TempCMatS11.Element(1, 1) = (toComplex(1.0#, 0.0#) - EREF) / (EREF + toComplex(1.0#, 0.0#))
                ' Treating E as a normalised admittance, (1 - E)/(1 + E) is the reflection of a
                ' shunt element on a 50-ohm reference. E = 0 gives +1, an ideal open, and larger E
                ' pulls the reflection away from +1.
                TempCMatS11.Element(2, 2) = (toComplex(1.0#, 0.0#) - ETHRU) / (ETHRU + toComplex(1.0#, 0.0#))
                ' No coupling between the ports, which is consistent with Transmissive returning
                ' False.
                TempCMatS11.Element(2, 1) = toComplex(0.0#, 0.0#)
                TempCMatS11.Element(1, 2) = TempCMatS11.Element(2, 1)
                Spout.SMatrix(iFreq) = TempCMatS11
            Next iFreq
            Spout = Spout.CascadeSParameters(SParamsIn)
            getSParams = Spout
        End Function

    End Class

    ''' <summary>
    ''' Reflection model of a shorted CPW end. Both ports see the same reflection built from a
    ''' normalised impedance, with no transmission between them.
    ''' </summary>
    <Serializable()> Public Class CPW_Short
        Implements ICloneable
        Function Clone() As Object Implements System.ICloneable.Clone
            Dim stream = New System.IO.MemoryStream()
            Dim serializer = New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
            serializer.Serialize(stream, Me)
            stream.Seek(0, System.IO.SeekOrigin.Begin)
            Dim newObject = serializer.Deserialize(stream)
            Return newObject
        End Function
        Private myNameList() As String
        Sub New()
            ' Five slots, indices 0 to 4; all five are read in getSParams.
            ReDim myNameList(4)
            myNameList(0) = "Center-conductor width"
            myNameList(1) = "Slot width"
            myNameList(2) = "Metal thickness"
            myNameList(3) = "Ground-plane width"
            myNameList(4) = "Metal conductivity (S/M) [Cu~6.e7]"
        End Sub
        ReadOnly Property Transmissive() As Boolean
            Get
                Transmissive = False
            End Get
        End Property
        ReadOnly Property getDescription() As String()
            Get
                Dim descrip(2) As String
                descrip(0) = "Inductance of a shorted CPW estimated from R. Lang, S. Fuchs, " _
                & "P. Brandt, E. M. Roth, Open and short circuits in coplanar MMICs, IEEE Trans. Microwave Theory Tech., vol. 41, " _
                & "no. 9, pp. 1534-1537, Sept. 1993.Uses closed-form expressions (VERSION 2.3 BY P. BRANDT, FEBRUARY 3, 1993, JaldeFen). " _
                & "See P. Brandt, Quasi-TEM description of MMIC coplanar lines including conductor-loss effects, " _
                & "IEEE Trans. Microwave Theory Tech., vol. 41, no. 1, pp. 45-52, Jan. 1993."
                descrip(1) = ""
                descrip(2) = "Implemented by Alex Morgan."
                getDescription = descrip
            End Get
        End Property ' getDescription() As String
        ReadOnly Property getNameList() As String()
            Get
                getNameList = myNameList
            End Get
        End Property
        ReadOnly Property getTitle() As String
            Get
                Dim MyTitle As String
                MyTitle = "Approximation for coplanar-waveguide short"
                getTitle = MyTitle
            End Get
        End Property
        ReadOnly Property getExtension() As String
            Get
                getExtension = ".model"
            End Get
        End Property
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList) As RealMatrix
            Dim Spout As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            Spout.Vector(1) = MechanismList1.FrequencyList
            Spout.InitializeAsSParams()
            Return getSParams(MechValues, MechanismList1, Spout)
        End Function
        ''' <summary>
        ''' Reflection-only model. A normalised impedance z = Res + j Impind is built from ZLO and
        ''' VPHO divided by 50, giving S11 = S22 = (z - 1)/(z + 1) and zero transmission. The result
        ''' is cascaded with SParamsIn.
        ''' </summary>
        Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix
            Dim Spout As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            Spout.Vector(1) = MechanismList1.FrequencyList
            Dim TempCMatS11, TempCMatS12, _
            TempCMatS22 As New ComplexMatrix(2, 2)
            ' Extract the mechanism values...
            Dim W_center As Double = MechValues(0)
            Dim W_gap As Double = MechValues(1)
            Dim Thick_CPW As Double = MechValues(2)
            Dim Wgnd_CPW As Double = MechValues(3)
            ' Derived width equal to twice W + 2G; 100e-6 gives 200e-6.
            Dim W_Ugr As Double = 2 * (W_center + 2 * W_gap)
            ' The dielectric constant is fixed at 1 here and the conductivity at 0 below; neither
            ' is read from MechValues.
            Dim ErSubs_CPW As Double = 1
            ' MechValues(4) is passed as the seventh CPWPAR argument.
            Dim H_CPW As Double = MechValues(4)
            Dim sigma_CPW As Double = 0
            ' One eighth of W + 2G, half the fraction used in the open model; for 100e-6 it is
            ' 12.5e-6.
            Dim CoplanarSurfaceLoss As Double = (W_center + 2 * W_gap) / 8
            Dim ErrorNumber As Integer = 0
            Dim ZLO, VPHO, EPSR, RESIN, ZV, VPV, EPSRV, RESINV As Double
            Dim EOPEN As New Complex(0, 0)
            ' Loop through the mechanism values calculating the
            ' values at each frequency
            For iFreq As Integer = 1 To MechanismList1.FrequencyList.NRows
                ' Calculate the transmission line model parameters
                Dim Temp As Double
                ' The frequency is scaled by 1e9 before CPWPAR.
                Temp = MechanismList1.FrequencyList.Element(iFreq, 1) * 1.0E+09
                ' The argument list follows CPWPAR's positions; of its outputs, only ZLO and VPHO
                ' are used here.
                CPWPAR(W_center, W_gap, Thick_CPW, Wgnd_CPW, W_Ugr, _
                ErSubs_CPW, H_CPW, sigma_CPW, Temp, ErrorNumber, _
                ZLO, VPHO, EPSR, RESIN, ZV, VPV, EPSRV, RESINV, _
                EOPEN)
                ' A positive ErrorNumber is handed to CPWPAR_Error.
                If ErrorNumber > 0 Then CPWPAR_Error(ErrorNumber, MechanismList1)
                ' convert to radians
                Dim omegaTau As Double
                omegaTau = 6.2831853071794 * MechanismList1.FrequencyList.Element(iFreq, 1) * 1.0E+09
                ' Impind = omega * VPHO * CoplanarSurfaceLoss / 50 acts as a reactance normalised
                ' to the 50-ohm port and rises linearly with frequency.
                Dim Impind As Double = omegaTau * VPHO * CoplanarSurfaceLoss / 50
                ' Res is the matching normalised resistance. It changes with frequency only
                ' through the ZLO that CPWPAR returns.
                Dim Res As Double = ZLO * CoplanarSurfaceLoss / 50
                ' Calculate the S-parameters for the transmission line.
                TempCMatS11.Element(1, 1) = toComplex(Res - 1, Impind) / toComplex(Res + 1, Impind)
                ' (z - 1)/(z + 1) is the reflection of an impedance z to ground on a 50-ohm
                ' reference, so z = 0 gives -1, an ideal short. Port 2 repeats the same
                ' computation, so S22 equals S11.
                Dim ImpindV As Double = omegaTau * VPHO * CoplanarSurfaceLoss / 50
                Dim ResV As Double = ZLO * CoplanarSurfaceLoss / 50
                TempCMatS11.Element(2, 2) = toComplex(ResV - 1, ImpindV) / toComplex(ResV + 1, ImpindV)
                ' Zero transmission keeps the two ports independent, as Transmissive = False
                ' states.
                TempCMatS11.Element(2, 1) = toComplex(0.0#, 0.0#)
                TempCMatS11.Element(1, 2) = TempCMatS11.Element(2, 1)
                Spout.SMatrix(iFreq) = TempCMatS11
            Next iFreq
            Spout = Spout.CascadeSParameters(SParamsIn)
            getSParams = Spout
        End Function

    End Class

    ''' <summary>
    ''' Operator that rewrites existing S-parameters from the waveguide's own impedance to a 50-ohm
    ''' reference. It uses the waveguide height and width supplied in MechValues.
    ''' </summary>
    <Serializable()> Public Class RWG_ImpedanceNormalization
        Implements ICloneable
        Function Clone() As Object Implements System.ICloneable.Clone
            Dim stream = New System.IO.MemoryStream()
            Dim serializer = New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
            serializer.Serialize(stream, Me)
            stream.Seek(0, System.IO.SeekOrigin.Begin)
            Dim newObject = serializer.Deserialize(stream)
            Return newObject
        End Function
        Private myNameList() As String
        Sub New()
            ' Two slots: height first, then width; getSParams reads them in this order.
            ReDim myNameList(1)
            myNameList(0) = "Waveguide height b"
            myNameList(1) = "Waveguide width a"
        End Sub
        ReadOnly Property Transmissive() As Boolean
            Get
                ' True because the incoming two-port is passed through the transform, transmission
                ' terms included.
                Transmissive = True
            End Get
        End Property
        ReadOnly Property getDescription() As String()
            Get
                Dim descrip(2) As String
                descrip(0) = "This operator translates scattering parameters normalized with respect to " & _
                    "the characteristic impedance of RWG to 50 ohms."
                descrip(1) = "A power-voltage definition is used to calculate Z0 from a and b."
                descrip(2) = "Authored by Alex Morgan."
                getDescription = descrip
            End Get
        End Property ' getDescription() As String
        ReadOnly Property getNameList() As String()
            Get
                getNameList = myNameList
            End Get
        End Property
        ReadOnly Property getTitle() As String
            Get
                Dim MyTitle As String
                MyTitle = "PELSALIO Impedance-Normalization Operator"
                getTitle = MyTitle
            End Get
        End Property
        ReadOnly Property getExtension() As String
            Get
                ' .operator rather than .model, matching a getSParams that transforms SParamsIn
                ' instead of cascading a new block with it.
                getExtension = ".operator"
            End Get
        End Property
        ''' <summary>
        ''' This seeds the start matrix with InitializeAsSParams, so the transform is applied to
        ''' that starting matrix.
        ''' </summary>
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList) As RealMatrix
            Dim Spout As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            Spout.Vector(1) = MechanismList1.FrequencyList
            Spout.InitializeAsSParams()
            Return getSParams(MechValues, MechanismList1, Spout)
        End Function
        ''' <summary>
        ''' No response of its own is cascaded here. Each row of SParamsIn is passed, with its
        ''' frequency, a and b, to CalculateRWGImpedanceTransform, and the returned matrix is stored
        ''' directly.
        ''' </summary>
        Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix
            Dim Spout As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            Spout.Vector(1) = MechanismList1.FrequencyList
            ' Extract the mechanism values...
            Dim b As Double = MechValues(0)
            Dim a As Double = MechValues(1)
            ' Loop through the mechanism values calculating the
            ' values at each frequency
            For iFreq As Integer = 1 To Spout.NRows
                ' The loop runs over Spout's rows, one per listed frequency, so SParamsIn needs at
                ' least that many rows. The frequency comes from column 1 of Spout, which was set
                ' from the list above.
                Spout.SMatrix(iFreq) = CalculateRWGImpedanceTransform(Spout.Element(iFreq, 1), a, b, _
                                                       SParamsIn.SMatrix(iFreq))
            Next iFreq
            ' Returned as is, without CascadeSParameters.
            Return Spout
        End Function
    End Class


    ''' <summary>
    ''' Model of a height step between two rectangular waveguides of equal width. A normalised
    ''' series term and a shunt susceptance are computed per frequency, turned into matrices and
    ''' cascaded.
    ''' </summary>
    <Serializable()> Public Class RWG_Height
        Implements ICloneable
        Function Clone() As Object Implements System.ICloneable.Clone
            Dim stream = New System.IO.MemoryStream()
            Dim serializer = New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
            serializer.Serialize(stream, Me)
            stream.Seek(0, System.IO.SeekOrigin.Begin)
            Dim newObject = serializer.Deserialize(stream)
            Return newObject
        End Function
        Private myNameList() As String
        Sub New()
            ' Three slots: the port 1 height, the port 2 height and the shared width, in the order
            ' getSParams reads them.
            ReDim myNameList(2)
            myNameList(0) = "Port 1 waveguide height b1"
            myNameList(1) = "Port 2 waveguide height b2"
            myNameList(2) = "Waveguide width a"
        End Sub
        ReadOnly Property Transmissive() As Boolean
            Get
                Transmissive = True
            End Get
        End Property

        ReadOnly Property getDescription() As String()
            Get
                Dim descrip() As String = _
                { _
                    "Change of height at a rectangular-waveguide interface.", _
                    "", _
                    "Based on L. Baxter, Waveguide handbook. New York: McGraw-Hill, 1951. Equation (2d) p. 308. ", _
                    "Verified by comparison to HFSS in A. Morgan, '500 GHz – 750 GHz Rectangular-Waveguide Vector-Network-Analyzer Calibrations,' submitted to IEEE Trans. THz Sci. Technol.", _
                    "", _
                    "Authored by Alex Morgan." _
                }
                getDescription = descrip
            End Get
        End Property ' getDescription() As String
        ReadOnly Property getNameList() As String()
            Get
                getNameList = myNameList
            End Get
        End Property
        ReadOnly Property getTitle() As String
            Get
                Dim myTitle As String
                myTitle = "PELSALIO RWG Height Change"
                getTitle = myTitle
            End Get
        End Property
        ReadOnly Property getExtension() As String
            Get
                getExtension = ".model"
            End Get
        End Property
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList) As RealMatrix
            Dim Spout As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            Spout.Vector(1) = MechanismList1.FrequencyList
            Spout.InitializeAsSParams()
            Return getSParams(MechValues, MechanismList1, Spout)
        End Function
        ''' <summary>
        ''' Per frequency, HeightChange gives a normalised impedance and a shunt susceptance. Each
        ''' is turned into a 2x2 matrix, the susceptance matrix is cascaded ahead of the impedance
        ''' matrix, and the sweep is finally cascaded with SParamsIn.
        ''' </summary>
        Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix
            Dim Spout As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            Spout.Vector(1) = MechanismList1.FrequencyList
            Dim TempComplexMatrix As New ComplexMatrix(2, 2)
            Dim TempCMat_Zpar_port2_norm As New ComplexMatrix(2, 2)
            Dim TempCMat_F1_Zpar_inv_F2 As New ComplexMatrix(2, 2)
            ' Extract the mechanism values...
            Dim Theta1 As Double = MechValues(0)
            Dim Theta2 As Double = MechValues(1)
            Dim a As Double = MechValues(2)
            Dim Z_Z0_effective As Double
            Dim B_Y0_effective As Double
            ' Loop through the mechanism values calculating the
            ' values at each frequency
            For iFreq As Integer = 1 To Spout.NRows
                ' The frequency is taken from column 1 of Spout unscaled and reaches HeightChange
                ' as FGHz.
                Dim F As Double = Spout.Element(iFreq, 1)
                ' The argument order puts Theta2 into b and Theta1 into b_Ideal, so the port 1
                ' height is the reference the ratio is taken against.
                HeightChange(Z_Z0_effective, B_Y0_effective, Theta2, Theta1, a, F)
                ' The height ratio b2/b1 is used as a normalised impedance; equal heights give 1.
                TempCMat_Zpar_port2_norm = SParams_Impedance(Z_Z0_effective)
                ' The shunt element comes first in the cascade and the impedance step second.
                TempCMat_F1_Zpar_inv_F2 = CascadeSParams( _
                     SParams_B_Y0(B_Y0_effective), _
                     TempCMat_Zpar_port2_norm)
                Spout.SMatrix(iFreq) = TempCMat_F1_Zpar_inv_F2
            Next iFreq
            ' Cascaded with SParamsIn before it is returned.
            Spout = Spout.CascadeSParameters(SParamsIn)
            getSParams = Spout
        End Function

        ''' <summary>
        ''' Returns by reference the normalised impedance and shunt susceptance for a step from
        ''' height b_Ideal to b in a guide of width a_Ideal at FGHz. Equal heights leave the
        ''' defaults 1 and 0.
        ''' </summary>
        Private Sub HeightChange( _
         ByRef Z_Z0_effective As Double, _
         ByRef B_Y0_effective As Double, _
         ByVal b As Double, _
         ByVal b_Ideal As Double, _
         ByVal a_Ideal As Double, _
         ByVal FGHz As Double)

            ' The defaults describe no discontinuity and are what equal heights return. They also
            ' keep the code from evaluating log(2/0), which Temp = 0 would produce.
            Z_Z0_effective = 1
            B_Y0_effective = 0
            If (b <> b_Ideal) Then
                ' Height ratio; b = 0.5 and b_Ideal = 1 give KSQUARED = 0.5 and Temp = 0.5.
                Dim KSQUARED As Double = b / b_Ideal
                Dim Temp As Double = 1 - KSQUARED
                Z_Z0_effective = KSQUARED
                ' First factor: 2 * b_Ideal / lambda_g times (Temp/2)^2, which is 0.125 / lambda_g
                ' in the example. Because lambda_g comes from LambdaG_Meters, b_Ideal must be in
                ' the same unit.
                B_Y0_effective = 2 * b_Ideal / LambdaG_Meters(a_Ideal, FGHz) *
                    (Temp / 2) ^ 2
                ' Correction factor: 2 ln(2/|Temp|)/(1 - Temp) + 1 + 1.0625 (b_Ideal/lambda_g)^2.
                ' For Temp = 0.5 the log term is 2 ln 4 / 0.5, about 5.545, so B =
                ' (0.125/lambda_g)(6.545 + 1.0625/lambda_g^2). Abs keeps the log defined when b
                ' exceeds b_Ideal and Temp turns negative.
                B_Y0_effective = B_Y0_effective * (2 * Math.Log(2 / Math.Abs(Temp)) / (1 - Temp) _
                + 1 + 1.0625 * (b_Ideal / LambdaG_Meters(a_Ideal, FGHz)) ^ 2)
            End If
        End Sub ' Height change

    End Class

    <Serializable()> Partial Public Class RWG_Width
        Implements ICloneable
        ''' <summary>
        ''' Deep copy by serialising to memory, rewinding and deserialising, as in the other
        ''' mechanism classes; the name list array is copied with the object.
        ''' </summary>
        Function Clone() As Object Implements System.ICloneable.Clone
            Dim stream = New System.IO.MemoryStream()
            Dim serializer = New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
            serializer.Serialize(stream, Me)
            stream.Seek(0, System.IO.SeekOrigin.Begin)
            Dim newObject = serializer.Deserialize(stream)
            Return newObject
        End Function
        Private myNameList() As String
        Sub New()
            ' Two slots, for the port 1 and port 2 widths.
            ReDim myNameList(1)
            myNameList(0) = "Port 1 waveguide width a1"
            myNameList(1) = "Port 2 waveguide width a2"
        End Sub
        ReadOnly Property Transmissive() As Boolean
            Get
                ' True: a width step is a two-port that passes signal between its ports.
                Transmissive = True
            End Get
        End Property
        ReadOnly Property getDescription() As String()
            Get
                Dim descrip() As String = _
                {"Change of width at a rectangular-waveguide interface.", _
                    "", _
                    "Based on L. Baxter, Waveguide handbook. New York: McGraw-Hill, 1951. See page 296 equation (2c). Used approximation Beta << 1.", _
                    "Verified by comparison to HFSS in A. Morgan, '500 GHz – 750 GHz Rectangular-Waveguide Vector-Network-Analyzer Calibrations,' submitted to IEEE Trans. THz Sci. Technol.", _
                    "", _
                    "Authored by Alex Morgan." _
                }
                getDescription = descrip
            End Get
        End Property ' getDescription() As String
        ReadOnly Property getNameList() As String()
            Get
                ' Returns the field array itself, so edits by a caller are seen by this object.
                getNameList = myNameList
            End Get
        End Property
        ReadOnly Property getTitle() As String
            Get
                Dim MyTitle As String
                MyTitle = "PELSALIO RWG Width Change"
                getTitle = MyTitle
            End Get
        End Property
        ReadOnly Property getExtension() As String
            Get
                ' Reported as .model, like the other mechanism classes rather than the
                ' normalization operator.
                getExtension = ".model"
            End Get
        End Property
    End Class
End Module
