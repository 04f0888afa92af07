' Builds two-port S-parameter tables for planar circuit elements: microstrip lines, a shorted via,
' a microstrip open end, coplanar-waveguide lines, and a probe-placement chain of lines and a
' stub. Each element class has the same members: a parameter name list, a title, a description, an
' extension, a Transmissive flag, Clone, and getSParams. The values in MechValues must follow the
' same index order as the class's name list. For each row of the mechanism's frequency list,
' getSParams fills a 2x2 S-matrix. The finished table is then cascaded with an incoming
' S-parameter table. The two-argument getSParams overload prepares that incoming table and passes
' it to the three-argument overload.
Imports Complex_Number_Class
Imports System.Math
Imports Agilent.SA.Vsa
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO


Partial Public Module ModelModule

    Partial Public Class Microstrip_ProbePlacement : Implements ICloneable
        ''' <summary>
        ''' Computes the probe-placement network for each frequency as a product of three transfer
        ''' (T) matrices: a line, a stub, and a second line. Because T-matrices of cascaded
        ''' two-ports multiply in the order the signal meets them, SFromT turns the product into a
        ''' single S-matrix. The frequency is passed to CPWLine and CPWStub exactly as it is stored;
        ''' it is not rescaled.
        ''' </summary>
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix
            ' Allocates one row per frequency and 9 columns, which is the Touchstone .s2p layout:
            ' the frequency, then four complex S-parameters stored as real pairs. Column 1 is
            ' filled with the frequency list before any S-matrix is stored.
            Dim RetVal As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p") : RetVal.Vector(1) = MechanismList1.FrequencyList
            Dim mySParams As New ComplexMatrix(2, 2)
            Dim myTParams As New ComplexMatrix(2, 2)
            ' MechValues order is: stub length, stub width, height, probe distance. Only the two
            ' lengths are scaled by 1,000,000 further down; the width and height are passed
            ' unchanged.
            Dim mystubLen As Double = MechValues(0)
            Dim mystubWidth As Double = MechValues(1)
            Dim myHeight As Double = MechValues(2)
            Dim myProbeDist As Double = MechValues(3)
            Dim ssw As Integer = MechanismList1.FrequencyList.NRows
            Dim ssx As Integer
            For ssx = 1 To ssw
                Dim myFreq As Double = MechanismList1.FrequencyList.Element(ssx, 1)
                ' The two line lengths are -d and (d - s), so together they add up to -s. For
                ' example, with d = 0.0001 and s = 0.00003, the lines receive -100 and 70 after
                ' scaling, and the stub receives 30.
                mySParams = modComplexFunctions.SFromT(CPWLine(-myProbeDist * 1000000.0, myFreq, myHeight, mystubWidth) * CPWStub(mystubLen * 1000000.0, myFreq, myHeight, mystubWidth) * CPWLine((myProbeDist - mystubLen) * 1000000.0, myFreq, myHeight, mystubWidth))
                RetVal.SMatrix(ssx) = mySParams
            Next
            ' The per-frequency table is cascaded with SParamsIn. The result replaces RetVal, so
            ' the caller receives the combined network and not this element alone.
            RetVal = RetVal.CascadeSParameters(SParamsIn)
            Return RetVal
        End Function
    End Class

    ''' <summary>
    ''' Lossy microstrip line element. Its eight parameters map in order onto the MechValues slots
    ''' that getSParams reads.
    ''' </summary>
    <Serializable()> _
    Public Class Microstrip_TransmissionLine : Implements ICloneable
        ''' <summary>
        ''' Display names for the eight parameters. The index of each entry is the MechValues index
        ''' the model reads for it.
        ''' </summary>
        Private myNameList(7) As String
        ''' <summary>
        ''' MemberwiseClone copies the reference to the name array, so the array is cloned
        ''' separately. Otherwise both objects would share one array, and getNameList hands that
        ''' array out directly, where entries can be changed in place.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim copy As Microstrip_TransmissionLine = CType(Me.MemberwiseClone(), Microstrip_TransmissionLine)
            copy.myNameList = CType(myNameList.Clone(), String())
            Return copy
        End Function
        Public Sub New()
            myNameList(0) = "Microstrip center-conductor width" 'W_c W center conductor
            myNameList(1) = "Metal thickness" 'h_c heigth conductor
            myNameList(2) = "Metal ground-plane width"
            myNameList(3) = "Substrate thickness" 'h
            myNameList(4) = "Substrate relative dielectric constant" 'eps_r
            myNameList(5) = "Metal conductivity (S/M) [Cu~6.e7]" 'sigma_c
            myNameList(6) = "Substrate loss tangent" 'tan delta
            myNameList(7) = "Line length" 'L length of transmission line 
        End Sub
        ''' <summary>
        ''' Returns True, marking this element as a two-port that passes signal from port 1 to port
        ''' 2. The via and open-end elements return False.
        ''' </summary>
        Public ReadOnly Property Transmissive() As Boolean
            Get
                Return True
            End Get
        End Property
        ''' <summary>
        ''' Returns three entries: a model description, an empty middle entry, and credits.
        ''' </summary>
        Public ReadOnly Property getDescription() As String()
            Get
                Dim RetVal(2) As String
                RetVal(0) = "Lossy microstrip transmission line. Closed-form expressions developed at the JaldeFen (VERSION 1.0 BY F. Qualavel, W. Dalveto, April 1, 1999). See F. Qualavel and W. Dalveto, Model of thin-film microstrip line for circuit design, IEEE Trans. Microwave Theory Tech., vol. 49, no. 1, pp. 104-110, Jan. 1999."
                RetVal(1) = Nothing
                RetVal(2) = "Written by F. Qualavel and W. Dalveto. Translated by Welvera Zalrano."
                Return RetVal
            End Get
        End Property
        Public ReadOnly Property getNameList() As String()
            Get
                Return myNameList
            End Get
        End Property
        Public ReadOnly Property getTitle() As String
            Get
                Dim RetVal As String
                RetVal = "Microstrip transmission line"
                Return RetVal
            End Get
        End Property
        Public ReadOnly Property getExtension() As String
            Get
                Dim RetVal As String
                RetVal = ".model"
                Return RetVal
            End Get
        End Property
        ''' <summary>
        ''' Builds a 9-column .s2p table over the same frequencies and prepares it with
        ''' InitializeAsSParams. It then passes that table as the incoming network, so the final
        ''' cascade in the three-argument overload has something to combine with.
        ''' </summary>
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList) As RealMatrix
            Dim RetVal As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p") : RetVal.Vector(1) = MechanismList1.FrequencyList
            RetVal.InitializeAsSParams()
            Return getSParams(MechValues, MechanismList1, RetVal)
        End Function
        ''' <summary>
        ''' For each frequency, TFMSPAR supplies per-unit-length quantities. From these the method
        ''' forms a characteristic impedance and a propagation constant. The line is modelled as a
        ''' junction from 50 ohms into that impedance, a matched section of length L, and a mirrored
        ''' junction back to 50 ohms.
        ''' </summary>
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix
            Dim RetVal As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p") : RetVal.Vector(1) = MechanismList1.FrequencyList
            Dim mySParams As New ComplexMatrix(2, 2)
            Dim tempID As New ComplexMatrix(2, 2)
            Dim CurrentSTouchStone As New ComplexMatrix(2, 2)
            '# foreach with model_param-variables:
            '#   width, thickness, gw, h, eps_r, sigma_c, tanD, L
            Dim myW As Double = MechValues(0) '# microstrip centre conductor width
            Dim myHc As Double = MechValues(1) '# metal thickness conductor
            Dim myGw As Double = MechValues(2) '# metal ground-plane width
            Dim myH As Double = MechValues(3) '# substrate thickness
            Dim myEpsr As Double = MechValues(4) '# relative dielectric constant
            Dim mySigc As Double = MechValues(5) '# metal conductivity (S/M) [Cu~6.e7]
            Dim myTanD As Double = MechValues(6) '# tangent of loss angle
            Dim myL As Double = MechValues(7)  '# line length

            ' TFMSPAR fills the error code and the eight quantities declared next through its
            ' arguments. The values are overwritten on every pass of the loop.
            Dim myiError As Integer = 0
            Dim tz6_h As Double, tz6_mue As Double, tz6_sigma As Double, te6_h As Double, te6_mue As Double, te6_sigma As Double, tz7_beta As Double, te7_beta As Double
            Dim szp As Complex_Number_Class.Complex = New Complex_Number_Class.Complex(0.0, 0.0)
            Dim spz As Complex_Number_Class.Complex = Nothing
            Dim sx As Integer = 0
            For sx = 1 To MechanismList1.FrequencyList.NRows
                ' The frequency column is held in GHz and is converted to Hz here. For example, 2
                ' becomes 2e9 Hz, giving an angular frequency of about 1.2566e10 rad/s further
                ' down.
                Dim f As Double = MechanismList1.FrequencyList.Element(sx, 1) * 1000000000
                ' TFMSPAR takes width, substrate height, metal thickness, then ground width. Note
                ' that this order differs from MechValues, where metal thickness comes before
                ' ground width. It also differs from the CPWPAR calls below, where the error code
                ' sits before the outputs.
                TFMSPAR(myW, myH, myHc, myGw, myEpsr, mySigc, f, myTanD, tz6_h, tz6_mue, tz6_sigma, te6_h, te6_sigma, te6_mue, tz7_beta, te7_beta, szp, myiError)

                ' A positive error code is reported through TFMSPAR_Error together with the
                ' mechanism list. The loop then goes on and uses whatever values TFMSPAR returned.
                If myiError > 0 Then
                    TFMSPAR_Error(myiError, MechanismList1)
                End If
                Dim myomega As Double = 2 * PI * MechanismList1.FrequencyList.Element(sx, 1) * 1000000000

                ' Both expressions share the form of the line equations: impedance = Sqrt(Z'/Y')
                ' and propagation constant = Sqrt(Z'·Y'). Here Z' and Y' are each a real part plus
                ' omega times a per-length term. The impedance is then normalised to 50 ohms.
                Dim myz0n As Complex = modComplexFunctions.Sqrt(modComplexFunctions.toComplex(tz6_h, myomega * tz6_mue) / modComplexFunctions.toComplex(te6_h, myomega * tz6_sigma))
                spz = modComplexFunctions.Sqrt(modComplexFunctions.toComplex(tz6_h, myomega * tz6_mue) * modComplexFunctions.toComplex(te6_h, myomega * tz6_sigma))
                ' A complex square root has two valid roots. The one with a non-negative imaginary
                ' part is kept, so Exp(-spz * L) turns phase in one consistent direction at every
                ' frequency.
                If spz.Im < 0 Then
                    spz = -spz
                End If

                ' mySParams is the junction from the 50-ohm reference into the line impedance.
                ' tempID copies it with S11 and S22 swapped, giving the same junction entered from
                ' its other side.
                mySParams = SParams_Impedance(myz0n / 50.0)
                tempID.Fill(mySParams)
                tempID.Element(1, 1) = mySParams.Element(2, 2)
                tempID.Element(2, 2) = mySParams.Element(1, 1)
                ' The section in the middle has no reflection at either end. Its transmission is
                ' Exp(-gamma*L) in both directions, so its real part gives the loss and its
                ' imaginary part gives the phase over length L.
                CurrentSTouchStone.Element(1, 1) = modComplexFunctions.toComplex(0.0, 0.0)
                CurrentSTouchStone.Element(2, 2) = CurrentSTouchStone.Element(1, 1)
                CurrentSTouchStone.Element(2, 1) = modComplexFunctions.Exp(-spz * myL)
                CurrentSTouchStone.Element(1, 2) = CurrentSTouchStone.Element(2, 1)
                ' Cascades in the order junction, line section, mirrored junction. Changing this
                ' order would put the line outside its own impedance steps.
                CurrentSTouchStone = modComplexFunctions.CascadeSParams(modComplexFunctions.CascadeSParams(mySParams, CurrentSTouchStone), tempID)

                RetVal.SMatrix(sx) = CurrentSTouchStone
            Next
            ' Combines this element with the incoming network and returns the result.
            RetVal = RetVal.CascadeSParameters(SParamsIn)
            Return RetVal
        End Function
    End Class


    ''' <summary>
    ''' Shorted-via element. Each port sees the via as an impedance to ground, and no signal passes
    ''' between the ports, which is why Transmissive returns False.
    ''' </summary>
    <Serializable()> _
    Public Class Microstrip_Via_Short : Implements ICloneable
        Private myNameList(3) As String
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim copy As Microstrip_Via_Short = CType(Me.MemberwiseClone(), Microstrip_Via_Short)
            copy.myNameList = CType(myNameList.Clone(), String())
            Return copy
        End Function
        Public Sub New()
            myNameList(0) = "Via radius"
            myNameList(1) = "Substrate thickness"
            myNameList(2) = "Metal thickness"
            myNameList(3) = "Metal conductivity (S/M) [Cu~6.e7]" 'sigma_c
        End Sub
        Public ReadOnly Property Transmissive() As Boolean
            Get
                Return False
            End Get
        End Property
        Public ReadOnly Property getDescription() As String()
            Get
                Dim RetVal(2) As String
                RetVal(0) = "Inductance of a shorted via estimated from M.E. Goldfarb and R. A. Pucel, Modeling via hole grounds in microstrip, IEEE Microwave and Guided Wave Letters, vol. 1, no. 6, pp. 135-137, June 1991."
                RetVal(1) = Nothing
                RetVal(2) = "Written by Welvera Zalrano."
                Return RetVal
            End Get
        End Property
        Public ReadOnly Property getNameList() As String()
            Get
                Return myNameList
            End Get
        End Property
        Public ReadOnly Property getTitle() As String
            Get
                Dim RetVal As String
                RetVal = "Approximation for via hole inductance to ground" ' M.E. Goldfarb and R. A. Pucel, Modeling via hole grounds in microstrip, IEEE Microwave and Guided Wave Letters, vol. 1, no. 6, pp. 135-137, June 1991.
                Return RetVal
            End Get
        End Property
        Public ReadOnly Property getExtension() As String
            Get
                Dim RetVal As String
                RetVal = ".model"
                Return RetVal
            End Get
        End Property
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList) As RealMatrix
            Dim RetVal As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p") : RetVal.Vector(1) = MechanismList1.FrequencyList
            RetVal.InitializeAsSParams()
            Return getSParams(MechValues, MechanismList1, RetVal)
        End Function
        ''' <summary>
        ''' For each frequency, computes the via's inductance and its skin-effect resistance from
        ''' closed-form expressions. It turns these into a normalised impedance z and sets S11 = S22
        ''' = (z - 1)/(z + 1) with no transmission.
        ''' </summary>
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix
            Dim RetVal As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p") : RetVal.Vector(1) = MechanismList1.FrequencyList
            Dim mySParams As New ComplexMatrix(2, 2)
            Dim tempID As New ComplexMatrix(2, 2)
            Dim CurrentSTouchStone As New ComplexMatrix(2, 2)

            ' MechValues order is: via size, substrate height, metal thickness, conductivity. This
            ' matches the four entries of the name list.
            Dim Viadiameter As Double = MechValues(0)
            Dim myH As Double = MechValues(1) '# substrate thickness
            Dim myThickness As Double = MechValues(2) '# metal thickness
            Dim mySigc As Double = MechValues(3) '# metal conductivity (S/M) [Cu~6.e7]


            '=============================================================================
            '  Subroutine to Calculate the inductance of a shorted via
            '  Based on Goldfarb&Pucel Modeling via hole grounds in Microstrip; 
            '       IEEE Micro. & Guided Wave Letters June 1991, vol 1 #6
            '=============================================================================
            Dim sx As Integer = 0
            For sx = 1 To MechanismList1.FrequencyList.NRows
                ' The stored frequency is in GHz; multiplying by 1e9 gives Hz, as the formulas
                ' below expect.
                Dim myf As Double = MechanismList1.FrequencyList.Element(sx, 1) * 1000000000 '# Hz
                Dim myomega As Double = 2 * PI * myf
                ' 1.2566370614359173E-06 is 4π×10^-7 H/m. The inductance is mu/(2π)·[h·ln((h +
                ' √(r²+h²))/r) + 1.5·(r − √(r²+h²))], using Viadiameter as r. The skin frequency
                ' is 1/(π·mu·σ·t²); for example, σ = 6e7 and t = 5e-6 give about 1.69e8 Hz. The
                ' resistance is h/(σ·2π·r·t) multiplied by √(1 + f/fSkin).
                Dim permeability_cu As Double = 1.2566370614359173E-06
                '# via inductance
                Dim myL As Double = permeability_cu / (2 * PI) * (myH * Log((myH + Sqrt(Viadiameter * Viadiameter + myH * myH)) / Viadiameter) + 1.5 * (Viadiameter - Sqrt(Viadiameter * Viadiameter + myH * myH)))
                '# frequency at which the skin depth equals the metal thickness
                Dim myfSkin As Double = 1 / (PI * permeability_cu * mySigc * myThickness * myThickness)
                '# via resistance
                Dim myR As Double = 1 / mySigc * myH / (2 * PI * Viadiameter * myThickness) * Sqrt(1 + myf / myfSkin)
                ' Reactance and resistance are divided by 50 to normalise them to the 50-ohm
                ' reference. Both ports receive identical values, so the via looks the same from
                ' either side.
                Dim myX1 As Double = myomega * myL / 50
                Dim myR1 As Double = myR / 50
                Dim myX2 As Double = myomega * myL / 50
                Dim myR2 As Double = myR / 50

                ' Reflection of an impedance z = R + jX is (z - 1)/(z + 1). For example, with R =
                ' 0 and X = 1 this gives (-1 + j)/(1 + j) = j. As X grows with frequency, the
                ' reflection moves away from -1, which is an ideal short.
                mySParams.Element(1, 1) = modComplexFunctions.toComplex(myR1 - 1, myX1) / modComplexFunctions.toComplex(myR1 + 1, myX1)
                mySParams.Element(2, 2) = modComplexFunctions.toComplex(myR2 - 1, myX2) / modComplexFunctions.toComplex(myR2 + 1, myX2)
                ' Setting S21 and S12 to zero isolates the two ports, so each one is terminated by
                ' its own via.
                mySParams.Element(2, 1) = modComplexFunctions.toComplex(0.0, 0.0)
                mySParams.Element(1, 2) = mySParams.Element(2, 1)

                ' Each frequency row receives its own matrix. Elements are assigned directly, so
                ' the same mySParams object is reused on every pass.
                RetVal.SMatrix(sx) = mySParams
            Next
            RetVal = RetVal.CascadeSParameters(SParamsIn)
            Return RetVal
        End Function
    End Class


    ''' <summary>
    ''' Microstrip open-end element. It returns a non-transmissive two-port whose ports each see the
    ''' capacitive end of a line.
    ''' </summary>
    <Serializable()> _
    Public Class Microstrip_Open : Implements ICloneable
        Private myNameList(2) As String
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim copy As Microstrip_Open = CType(Me.MemberwiseClone(), Microstrip_Open)
            copy.myNameList = CType(myNameList.Clone(), String())
            Return copy
        End Function
        Public Sub New()
            myNameList(0) = "Microstrip center-conductor width" 'Wc W center conductor
            myNameList(1) = "Substrate thickness" 'substrate thickness
            myNameList(2) = "Substrate relative dielectric constant" 'epsr only needed for lambda
        End Sub
        Public ReadOnly Property Transmissive() As Boolean
            Get
                Return False
            End Get
        End Property
        Public ReadOnly Property getDescription() As String()
            Get
                Dim RetVal(2) As String
                RetVal(0) = "Microstrip open from M. Kirshning, R.H. Jansen, N.H.L.Koster, Accurate model for open end effect of microstrip lines, Electronic Letters, vol. 17, no. 3, pp. 123-125, 5th February 1981.This model also uses closed-form expressions developed at the JaldeFen (VERSION 1.0 BY F. Qualavel, W. Dalveto, April 1, 1999). See F. Qualavel and W. Dalveto, Model of thin-film microstrip line for circuit design, IEEE Trans. Microwave Theory Tech., vol. 49, no. 1, pp. 104-110, Jan. 1999."
                RetVal(1) = Nothing
                RetVal(2) = "Written by Welvera Zalrano."
                Return RetVal
            End Get
        End Property
        Public ReadOnly Property getNameList() As String()
            Get
                Return myNameList
            End Get
        End Property
        Public ReadOnly Property getTitle() As String
            Get
                Dim RetVal As String
                RetVal = "Microstrip open" 'M. Kirshning, R.H. Jansen, N.H.L.Koster, Accurate model for open end effect of microstrip lines, Electronic Letters, vol. 17, no. 3, pp. 123-125, 5th February 1981.
                Return RetVal
            End Get
        End Property
        Public ReadOnly Property getExtension() As String
            Get
                Dim RetVal As String
                RetVal = ".model"
                Return RetVal
            End Get
        End Property
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList) As RealMatrix
            Dim RetVal As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p") : RetVal.Vector(1) = MechanismList1.FrequencyList
            RetVal.InitializeAsSParams()
            Return getSParams(MechValues, MechanismList1, RetVal)
        End Function
        ''' <summary>
        ''' For each frequency, the method first runs TFMSPAR to obtain line quantities. It then
        ''' computes an equivalent end extension DeltaL with the closed-form expressions below. That
        ''' extension becomes a normalised shunt susceptance B, and the method stores the reflection
        ''' (1 - jB)/(1 + jB) on both ports.
        ''' </summary>
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix
            Dim RetVal As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p") : RetVal.Vector(1) = MechanismList1.FrequencyList
            Dim mySParams As New ComplexMatrix(2, 2)
            Dim tempID As New ComplexMatrix(2, 2)
            Dim CurrentSTouchStone As New ComplexMatrix(2, 2)
            Dim myW As Double = MechValues(0) '# microstrip centre conductor width
            ' Only width, height and permittivity are user inputs. Metal thickness is set to W/100
            ' and ground width to 100·(W + H). Conductivity is made very large and loss tangent
            ' zero, so the line quantities come out close to lossless.
            Dim myhc As Double = myW / 100.0
            Dim myH As Double = MechValues(1) '# substrate thickness
            Dim myGw As Double = 100 * (myW + myH) '# metal ground-plane width
            Dim myEpsr As Double = MechValues(2) '# relative dielectric constant
            Dim mySigc As Double = 1.1E+20  '# metal conductivity (S/M) [Cu~6.e7]
            Dim myTanD As Double = 0.0 '# tangent of loss angle

            Dim myiError As Integer = 0
            Dim tz6_h As Double, tz6_mue As Double, tz6_sigma As Double, te6_h As Double, te6_mue As Double, te6_sigma As Double, tz7_beta As Double, te7_beta As Double
            Dim szp As Complex_Number_Class.Complex = New Complex_Number_Class.Complex(0.0, 0.0)
            Dim sx As Integer = 0
            For sx = 1 To MechanismList1.FrequencyList.NRows
                Dim f As Double = MechanismList1.FrequencyList.Element(sx, 1) * 1000000000
                ' The call has the same argument order as in Microstrip_TransmissionLine. Errors
                ' are reported the same way, and the loop continues after reporting.
                TFMSPAR(myW, myH, myhc, myGw, myEpsr, mySigc, f, myTanD, tz6_h, tz6_mue, tz6_sigma, te6_h, te6_sigma, te6_mue, tz7_beta, te7_beta, szp, myiError)

                If myiError > 0 Then
                    TFMSPAR_Error(myiError, MechanismList1)
                End If
                Dim myomega As Double = 2 * PI * MechanismList1.FrequencyList.Element(sx, 1) * 1000000000

                ' The first factor depends on te6_mue from TFMSPAR through (x^0.81 + 0.26)/(x^0.81
                ' - 0.189). The second depends only on the ratio W/H. Together they form the base
                ' end-extension ratio.
                Dim lambda_g As Double = 0.434907 * (te6_mue ^ 0.81 + 0.26) / (te6_mue ^ 0.81 - 0.189)
                lambda_g = lambda_g * ((myW / myH) ^ 0.8544 + 0.236) / ((myW / myH) ^ 0.8544 + 0.87)
                ' These correction factors depend only on W/H, the permittivity, and te6_mue. They
                ' are dimensionless, so DeltaL scales with H alone.
                Dim apCsubeps = 1 + (myW / myH) ^ 0.371 / (2.358 * myEpsr + 1)
                Dim alambda = 1 + 0.5274 * Atan(0.084 * ((myW / myH) ^ (1.9413 / apCsubeps))) / te6_mue ^ 0.9236
                Dim at = 1 + 0.0377 * Atan(0.067 * (myW / myH) ^ 1.456) * (6 - 5 * Exp(0.036 * (1 - myEpsr)))
                Dim aeps = 1 - 0.218 * Exp(-7.5 * myW / myH)
                ' DeltaL = H · base ratio · alambda · aeps / at. This gives the extra line length
                ' that stands for the open end's stray field.
                Dim DeltaL = myH * lambda_g * alambda * aeps / at
                ' The susceptance is omega times tz6_sigma times DeltaL, multiplied by 50 to
                ' normalise it as an admittance. Both ports use the same value.
                Dim myB = myomega * tz6_sigma * DeltaL * 50
                Dim myY = modComplexFunctions.toComplex(0.0, myB)
                Dim myBn = myomega * tz6_sigma * DeltaL * 50
                Dim myYn = modComplexFunctions.toComplex(0.0, myBn)


                ' Reflection of a normalised admittance jB. B = 0 gives 1, an ideal open, and B =
                ' 1 gives (1 - j)/(1 + j) = -j. The magnitude stays 1 for any real B, so this end
                ' dissipates nothing.
                mySParams.Element(1, 1) = (modComplexFunctions.toComplex(1, 0) - myY) / (myY + modComplexFunctions.toComplex(1, 0))
                mySParams.Element(2, 2) = (modComplexFunctions.toComplex(1, 0) - myYn) / (myYn + modComplexFunctions.toComplex(1, 0))
                mySParams.Element(2, 1) = modComplexFunctions.toComplex(0, 0)
                mySParams.Element(1, 2) = mySParams.Element(2, 1)
                RetVal.SMatrix(sx) = mySParams
            Next
            RetVal = RetVal.CascadeSParameters(SParamsIn)
            Return RetVal
        End Function
    End Class


    ''' <summary>
    ''' Lossy coplanar-waveguide line. Its impedance, propagation constant and junction cascade are
    ''' built exactly as for the microstrip line, but the line quantities come from CPWPAR.
    ''' </summary>
    <Serializable()> _
    Public Class CPW_TransmissionLine : Implements ICloneable
        Private myNameList(8) As String
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim copy As CPW_TransmissionLine = CType(Me.MemberwiseClone(), CPW_TransmissionLine)
            copy.myNameList = CType(myNameList.Clone(), String())
            Return copy
        End Function
        Public Sub New()
            myNameList(0) = "Center-conductor width" 'W_c W center conductor
            myNameList(1) = "Slot width" 'G_w gap width
            myNameList(2) = "Metal thickness" 'h_c heigth conductor
            myNameList(3) = "Ground-plane width" 'G_w ground plane width
            myNameList(4) = "Substrate thickness" 'h
            myNameList(5) = "Substrate relative dielectric constant" 'eps_r
            myNameList(6) = "Metal conductivity (S/M) [Cu~6.e7]" 'sigma_c
            myNameList(7) = "Substrate loss tangent" 'tan delta
            myNameList(8) = "Line length" 'L length of transmission line 
        End Sub
        Public ReadOnly Property Transmissive() As Boolean
            Get
                Return True
            End Get
        End Property
        Public ReadOnly Property getDescription() As String()
            Get
                Dim RetVal(2) As String
                RetVal(0) = "Lossy coplanar-waveguide transmission line. Closed-form expressions (VERSION 2.3 BY W. DALVETO, FEBRUARY 3, 1993, JaldeFen). See W. Dalveto, Quasi-TEM description of MMIC coplanar lines including conductor-loss effects, IEEE Trans. Microwave Theory Tech., vol. 41, no. 1, pp. 45-52, Jan. 1993."
                RetVal(1) = Nothing
                RetVal(2) = "Written by Caldaro Dalveto. Translated by Welvera Zalrano."
                Return RetVal
            End Get
        End Property
        Public ReadOnly Property getNameList() As String()
            Get
                Return myNameList
            End Get
        End Property
        Public ReadOnly Property getTitle() As String
            Get
                Dim RetVal As String
                RetVal = "Coplanar-waveguide transmission line" 'W.  Dalveto, Quasi-TEM description of monolithic coplanar lines including conductor-loss effects
                Return RetVal
            End Get
        End Property
        Public ReadOnly Property getExtension() As String
            Get
                Dim RetVal As String
                RetVal = ".model"
                Return RetVal
            End Get
        End Property
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList) As RealMatrix
            Dim RetVal As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p") : RetVal.Vector(1) = MechanismList1.FrequencyList
            RetVal.InitializeAsSParams()
            Return getSParams(MechValues, MechanismList1, RetVal)
        End Function
        ''' <summary>
        ''' Same per-frequency steps as the microstrip line: line quantities, impedance and
        ''' propagation constant, junction, matched section, and mirrored junction. It then cascades
        ''' with SParamsIn.
        ''' </summary>
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix
            Dim RetVal As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p") : RetVal.Vector(1) = MechanismList1.FrequencyList
            Dim mySParams As New ComplexMatrix(2, 2)
            Dim tempID As New ComplexMatrix(2, 2)
            Dim CurrentSTouchStone As New ComplexMatrix(2, 2)

            ' MechValues order is: centre width, slot width, metal thickness, ground width,
            ' substrate height, permittivity, conductivity, loss tangent, length. This matches the
            ' nine name-list entries.
            Dim myW As Double = MechValues(0) '# centre conductor width
            Dim myG As Double = MechValues(1) '# slot width
            Dim myHc As Double = MechValues(2) '# metal thickness
            Dim myGw As Double = MechValues(3) '# ground-plane width
            Dim myH As Double = MechValues(4) '# substrate thickness
            Dim myEpsr As Double = MechValues(5) '# relative dielectric constant
            Dim mySigc As Double = MechValues(6) '# metal conductivity (S/M) [Cu~6.e7]
            Dim myTanD As Double = MechValues(7) '# tangent of loss angle
            Dim myL As Double = MechValues(8)  '# line length
            Dim myiError As Integer = 0
            Dim tz6_h As Double, tz6_mue As Double, tz6_sigma As Double, te6_h As Double, te6_mue As Double, te6_sigma As Double, tz7_beta As Double, te7_beta As Double
            Dim szp As Complex_Number_Class.Complex = New Complex_Number_Class.Complex(0.0, 0.0)
            Dim spz As Complex_Number_Class.Complex = Nothing
            Dim sx As Integer = 0
            For sx = 1 To MechanismList1.FrequencyList.NRows

                Dim f As Double = MechanismList1.FrequencyList.Element(sx, 1) * 1000000000
                ' CPWPAR places frequency after loss tangent and the error code before the
                ' outputs, and passes te6_mue before te6_sigma. These positions differ from
                ' TFMSPAR and CPWPAR1, so arguments must be matched to this call's own order.
                CPWPAR(myW, myG, myHc, myGw, myH, myEpsr, mySigc, myTanD, f, myiError, tz6_h, tz6_mue, tz6_sigma, te6_h, te6_mue, te6_sigma, tz7_beta, te7_beta, szp)
                If myiError > 0 Then
                    CPWPAR_Error(myiError, MechanismList1)
                End If

                ' 6.2831853071794 is 2π written out to 13 decimal places. With the frequency
                ' converted from GHz to Hz, this gives angular frequency.
                Dim myomega As Double = 6.2831853071794 * MechanismList1.FrequencyList.Element(sx, 1) * 1000000000
                ' Uses the same impedance and propagation-constant forms as the microstrip line,
                ' including choosing the square root with a non-negative imaginary part.
                Dim myZ0n As Complex = modComplexFunctions.Sqrt(modComplexFunctions.toComplex(tz6_h, myomega * tz6_mue) / modComplexFunctions.toComplex(te6_h, myomega * tz6_sigma))
                spz = modComplexFunctions.Sqrt(modComplexFunctions.toComplex(tz6_h, myomega * tz6_mue) * modComplexFunctions.toComplex(te6_h, myomega * tz6_sigma))
                If spz.Im < 0 Then
                    spz = -spz
                End If

                ' The junction, its mirror and the matched section are built as in the microstrip
                ' line. The cascade order is again junction, section, mirror.
                mySParams = SParams_Impedance(myZ0n / 50.0)
                tempID.Fill(mySParams)
                tempID.Element(1, 1) = mySParams.Element(2, 2)
                tempID.Element(2, 2) = mySParams.Element(1, 1)
                CurrentSTouchStone.Element(1, 1) = modComplexFunctions.toComplex(0, 0)
                CurrentSTouchStone.Element(2, 2) = CurrentSTouchStone.Element(1, 1)
                CurrentSTouchStone.Element(2, 1) = modComplexFunctions.Exp(-spz * myL)
                CurrentSTouchStone.Element(1, 2) = CurrentSTouchStone.Element(2, 1)
                CurrentSTouchStone = modComplexFunctions.CascadeSParams(modComplexFunctions.CascadeSParams(mySParams, CurrentSTouchStone), tempID)

                RetVal.SMatrix(sx) = CurrentSTouchStone
            Next
            RetVal = RetVal.CascadeSParameters(SParamsIn)
            Return RetVal
        End Function
    End Class

    ''' <summary>
    ''' Elaborate model, no radiation included Model for CPWs
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public Class CPW_TransmissionLineRad0 : Implements ICloneable
        ''' <summary>
        ''' Display names for the nine parameters. Their order is the MechValues order read by
        ''' getSParams.
        ''' </summary>
        Private myNameList(8) As String
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim copy As CPW_TransmissionLineRad0 = CType(Me.MemberwiseClone(), CPW_TransmissionLineRad0)
            copy.myNameList = CType(myNameList.Clone(), String())
            Return copy
        End Function
        Public Sub New()
            myNameList(0) = "Center-conductor width" 'W_c W center conductor
            myNameList(1) = "Slot width" 'G_w gap width
            myNameList(2) = "Metal thickness" 'h_c heigth conductor
            myNameList(3) = "Ground-plane width" 'G_w ground plane width
            myNameList(4) = "Substrate thickness" 'h
            myNameList(5) = "Substrate relative dielectric constant" 'eps_r
            myNameList(6) = "Metal conductivity (S/M) [Cu~6.e7]" 'sigma_c
            myNameList(7) = "Substrate loss tangent" 'tan delta
            myNameList(8) = "Line length" 'L length of transmission line 
        End Sub
        Public ReadOnly Property Transmissive() As Boolean
            Get
                Return True
            End Get
        End Property
        Public ReadOnly Property getDescription() As String()
            Get
                Dim RetVal(2) As String
                RetVal(0) = "Lossy coplanar-waveguide transmission line including dispersion and radiation. Closed-form expressions (VERSION 3.1 BY W. DALVETO, June 1, 2001, JaldeFen) without radiation included. See W. Dalveto, F. Qualavel, T. Garmevik, Modeling dispersion and radiation characteristics of conductor-backed CPW with finite ground width, IEEE Trans. Microwave Theory Tech., vol. 51, no. 1, pp. 137-143, Jan. 2003."
                RetVal(1) = Nothing
                RetVal(2) = "Written by Caldaro Dalveto, Frank Qualavel, T. Garmevik. Translated by Welvera Zalrano."
                Return RetVal
            End Get
        End Property
        Public ReadOnly Property getNameList() As String()
            Get
                Return myNameList
            End Get
        End Property
        Public ReadOnly Property getTitle() As String
            Get
                Dim RetVal As String
                RetVal = "Coplanar-waveguide transmission line: elaborate model, no radiation"
                Return RetVal
            End Get
        End Property
        Public ReadOnly Property getExtension() As String
            Get
                Dim RetVal As String
                RetVal = ".model"
                Return RetVal
            End Get
        End Property
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList) As RealMatrix
            Dim RetVal As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p") : RetVal.Vector(1) = MechanismList1.FrequencyList
            RetVal.InitializeAsSParams()
            Return getSParams(MechValues, MechanismList1, RetVal)
        End Function
        ''' <summary>
        ''' Same chain as the basic CPW line, with the line quantities taken from CPWPAR1. The
        ''' result is cascaded with SParamsIn at the end.
        ''' </summary>
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList, ByVal SParamsIn As RealMatrix) As RealMatrix
            Dim RetVal As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p") : RetVal.Vector(1) = MechanismList1.FrequencyList
            Dim mySParams As New ComplexMatrix(2, 2)
            Dim tempID As New ComplexMatrix(2, 2)
            Dim CurrentSTouchStone As New ComplexMatrix(2, 2)

            Dim myW As Double = MechValues(0) '# centre conductor width
            Dim myG As Double = MechValues(1) '# slot width
            Dim myHc As Double = MechValues(2) '# metal thickness
            Dim myGw As Double = MechValues(3) '# ground-plane width
            Dim myH As Double = MechValues(4) '# substrate thickness
            Dim myEpsr As Double = MechValues(5) '# relative dielectric constant
            Dim mySigc As Double = MechValues(6) '# metal conductivity (S/M) [Cu~6.e7]
            Dim myTanD As Double = MechValues(7) '# tangent of loss angle
            Dim myL As Double = MechValues(8)  '# line length
            Dim myiError As Integer = 0
            Dim tz6_h As Double, tz6_mue As Double, tz6_sigma As Double, te6_h As Double, te6_mue As Double, te6_sigma As Double, tz7_beta As Double, te7_beta As Double
            Dim szp As Complex_Number_Class.Complex = New Complex_Number_Class.Complex(0.0, 0.0)
            Dim spz As Complex_Number_Class.Complex = Nothing
            Dim sx As Integer = 0
            For sx = 1 To MechanismList1.FrequencyList.NRows

                Dim f As Double = MechanismList1.FrequencyList.Element(sx, 1) * 1000000000
                ' CPWPAR1 uses the TFMSPAR-style order: frequency before loss tangent, outputs,
                ' then the error code. It has one extra trailing argument, passed here as 0.
                CPWPAR1(myW, myG, myHc, myGw, myH, myEpsr, mySigc, f, myTanD, tz6_h, tz6_mue, tz6_sigma, te6_h, te6_sigma, te6_mue, tz7_beta, te7_beta, szp, myiError, 0)
                If myiError > 0 Then
                    CPWPAR1_Error(myiError, MechanismList1)
                End If

                ' Angular frequency in rad/s, using the same 2π constant and GHz-to-Hz conversion
                ' as the basic CPW line.
                Dim myomega As Double = 6.2831853071794 * MechanismList1.FrequencyList.Element(sx, 1) * 1000000000
                Dim myZ0n As Complex = modComplexFunctions.Sqrt(modComplexFunctions.toComplex(tz6_h, myomega * tz6_mue) / modComplexFunctions.toComplex(te6_h, myomega * tz6_sigma))
                spz = modComplexFunctions.Sqrt(modComplexFunctions.toComplex(tz6_h, myomega * tz6_mue) * modComplexFunctions.toComplex(te6_h, myomega * tz6_sigma))
                If spz.Im < 0 Then
                    spz = -spz
                End If

                mySParams = SParams_Impedance(myZ0n / 50.0)
                tempID.Fill(mySParams)
                tempID.Element(1, 1) = mySParams.Element(2, 2)
                tempID.Element(2, 2) = mySParams.Element(1, 1)
                CurrentSTouchStone.Element(1, 1) = modComplexFunctions.toComplex(0, 0)
                CurrentSTouchStone.Element(2, 2) = CurrentSTouchStone.Element(1, 1)
                CurrentSTouchStone.Element(2, 1) = modComplexFunctions.Exp(-spz * myL)
                CurrentSTouchStone.Element(1, 2) = CurrentSTouchStone.Element(2, 1)
                CurrentSTouchStone = modComplexFunctions.CascadeSParams(modComplexFunctions.CascadeSParams(mySParams, CurrentSTouchStone), tempID)

                RetVal.SMatrix(sx) = CurrentSTouchStone
            Next


            ' Combines the line with the incoming network and returns the combined table.
            RetVal = RetVal.CascadeSParameters(SParamsIn)
            Return RetVal

        End Function
    End Class

    ''' <summary>
    ''' Fast radiation model for CPWs
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Partial Public Class CPW_TransmissionLineRad1 : Implements ICloneable
        ''' <summary>
        ''' Nine parameter names in the same order as the other CPW lines, so the same MechValues
        ''' layout applies.
        ''' </summary>
        Private myNameList(8) As String
        ''' <summary>
        ''' Makes a deep copy by serialising the object to memory and reading it back. This needs
        ''' the Serializable attribute on the class, and every field must also be serialisable, or
        ''' Serialize throws.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim stream As New System.IO.MemoryStream()
            Dim formatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()
            formatter.Serialize(stream, Me)
            ' The stream must be rewound to the start before reading; otherwise Deserialize would
            ' begin at the end of the data just written.
            stream.Seek(0, System.IO.SeekOrigin.Begin)
            Return formatter.Deserialize(stream)
        End Function
        Public Sub New()
            myNameList(0) = "Center-conductor width" 'W_c W center conductor
            myNameList(1) = "Slot width" 'G_w gap width
            myNameList(2) = "Metal thickness" 'h_c heigth conductor
            myNameList(3) = "Ground-plane width" 'G_w ground plane width
            myNameList(4) = "Substrate thickness" 'h
            myNameList(5) = "Substrate relative dielectric constant" 'eps_r
            myNameList(6) = "Metal conductivity (S/M) [Cu~6.e7]" 'sigma_c
            myNameList(7) = "Substrate loss tangent" 'tan delta
            myNameList(8) = "Line length" 'L length of transmission line 
        End Sub
        Public ReadOnly Property Transmissive() As Boolean
            Get
                Return True
            End Get
        End Property
        Public ReadOnly Property getDescription() As String()
            Get
                Dim RetVal(2) As String
                RetVal(0) = "Lossy coplanar-waveguide transmission line including dispersion and radiation. Closed-form expressions (VERSION 3.1 BY W. DALVETO, June 1, 2001, JaldeFen) with fast radiation model. See W. Dalveto, F. Qualavel, T. Garmevik, Modeling dispersion and radiation characteristics of conductor-backed CPW with finite ground width, IEEE Trans. Microwave Theory Tech., vol. 51, no. 1, pp. 137-143, Jan. 2003."
                RetVal(1) = Nothing
                RetVal(2) = "Written by Caldaro Dalveto, Frank Qualavel, T. Garmevik. Translated by Welvera Zalrano."
                Return RetVal
            End Get
        End Property
        Public ReadOnly Property getNameList() As String()
            Get
                Return myNameList
            End Get
        End Property
        Public ReadOnly Property getTitle() As String
            Get
                Dim RetVal As String
                RetVal = "Coplanar-waveguide transmission line: elaborate model, fast radiation model"
                Return RetVal
            End Get
        End Property
        Public ReadOnly Property getExtension() As String
            Get
                Dim RetVal As String
                RetVal = ".model"
                Return RetVal
            End Get
        End Property
        ''' <summary>
        ''' Prepares a 9-column .s2p table over the frequency list with InitializeAsSParams. It
        ''' passes that table as the incoming network to the three-argument getSParams overload.
        ''' </summary>
        Public Function getSParams(ByVal MechValues() As Double, ByVal MechanismList1 As MechanismList) As RealMatrix
            Dim RetVal As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p") : RetVal.Vector(1) = MechanismList1.FrequencyList
            RetVal.InitializeAsSParams()
            Return getSParams(MechValues, MechanismList1, RetVal)
        End Function
    End Class
End Module
