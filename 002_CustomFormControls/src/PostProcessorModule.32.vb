' Removes the test fixture from a two-port measurement using two measured lines of different
' length, rescales EOS waveforms so each has unit total power, and declares the settings of an EVM
' post processor. Each class has read-only properties that describe its inputs, file types,
' pull-down lists and title. setPullDownSelections stores the chosen indices, which getRealMatrix
' later reads to choose its output layout. getRealMatrix reads its matrices from MechValues and
' MultipleModelInput, and values such as EpsEff and FrequencyList from MechanismList1. It returns
' ToArray of a RealMatrix.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports Complex_Number_Class.modComplexFunctions
Imports System.Runtime.Serialization.Formatters.Binary

Imports System.IO

Partial Public Module PostProcessorModule

    Partial Public Class Post_Cyteto_TLineDeembed
        Implements ICloneable

        ''' <summary>
        ''' Treats MechValues(0) and MechValues(1) as two symmetric line measurements. From them it
        ''' finds the line's propagation constant and impedance, strips line sections from both
        ''' sides of the transistor data, and writes S-parameters or derived element values for each
        ''' frequency row.
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As Complex_Number_Class.MechanismList, ByVal MultipleModelInput() As Object) As Object()
            Dim XX As Integer
            Dim MyMatrix1, MyMatrix2 As Complex_Number_Class.RealMatrix
            Dim tmpReal1 As Double
            Dim Line_L1, Line_L2, Lline As Double


            MyMatrix1 = MechValues(0).getSParams(MechanismList1)
            MyMatrix2 = MechValues(1).getSParams(MechanismList1)
            Line_L1 = MechValues(2).MechanismValue(MechanismList1)
            Line_L2 = MechValues(3).MechanismValue(MechanismList1)
            Lline = MechValues(4).MechanismValue(MechanismList1)
            tmpReal1 = MechValues(5).MechanismValue(MechanismList1)

            Dim MyMatrix0 As Complex_Number_Class.RealMatrix

            MyMatrix0 = MultipleModelInput(0).getSParams(MechanismList1)

            ' Nine columns means one frequency column plus four complex S entries stored as
            ' real/imaginary pairs, since 1 + 2*4 = 9.
            If MyMatrix1.NCols <> 9 Then MechanismList1.ErrorReport = "The first input to the Post Processor was not a 2x2 scattering-parameter matrix"
            If MyMatrix2.NCols <> 9 Then MechanismList1.ErrorReport = "The second input to the Post Processor was not a 2x2 scattering-parameter matrix"

            If MyMatrix0.NCols <> 9 Then MechanismList1.ErrorReport = "The transistor input to the Post Processor was not a 2x2 scattering-parameter matrix"

            If MyMatrix2.NRows <> MyMatrix1.NRows Then MechanismList1.ErrorReport = "The first and second inputs to the Post Processor do not have the same number of rows"

            If MyMatrix0.NRows <> MyMatrix1.NRows Then MechanismList1.ErrorReport = "The transistor data input to the Post Processor does not have the same number of rows"

            ' Only fewer rows stops the run, because the loops below index the other matrices by
            ' MyMatrix1's row count. More rows only sets a report. On a fatal stop the transistor
            ' data comes back unprocessed.
            If MyMatrix2.NRows < MyMatrix1.NRows Or MyMatrix0.NRows < MyMatrix1.NRows Then
                MechanismList1.FatalError = True
                Return ToArray(MyMatrix0)
            End If


            ' Despite its name, FreqError stays True only when every row's frequency matches in
            ' all three inputs, so a False value sets the report.
            Dim FreqError As Boolean = True
            For XX = 1 To MyMatrix1.NRows
                If MyMatrix1.Element(XX, 1) <> MyMatrix2.Element(XX, 1) Then FreqError = False
                If MyMatrix1.Element(XX, 1) <> MyMatrix0.Element(XX, 1) Then FreqError = False
            Next XX

            If Not FreqError Then MechanismList1.ErrorReport = "The frequencies in the inputs to thePost Processor do not have the same inputs"

            Dim DeEmbeddedMatrix As New Complex_Number_Class.RealMatrix(MyMatrix1.NRows, 9, "")

            ' -1 or 0 gives a 9-column .s2p result. 1 gives 17 columns of derived values. Any
            ' other index gives 29 columns.
            Select Case Me.myPullDownSelection3
                Case -1, 0
                    DeEmbeddedMatrix.ReDimension(MyMatrix1.NRows, 9)
                    DeEmbeddedMatrix.DataType = ".s2p"
                Case 1
                    DeEmbeddedMatrix.ReDimension(MyMatrix1.NRows, 17)
                    DeEmbeddedMatrix.DataType = ".complex"
                Case Else
                    DeEmbeddedMatrix.ReDimension(MyMatrix1.NRows, 29)
                    DeEmbeddedMatrix.DataType = ".complex"
            End Select

            ' Column 1 of the result carries the transistor frequencies. Omega below is computed
            ' from this column.
            DeEmbeddedMatrix.Vector(1) = MyMatrix0.Vector(1)

            ' With As New, each name in the list gets its own 2x2 instance, so writing elements of
            ' one never changes another.
            Dim tmp2Port1, tmp2Port2, TestPort1, Sline1, Sline2, Sin, Sout, ABCDout, Yline, YlineT, ABCDtd, Zline, Zline2, Sline As New Complex_Number_Class.ComplexMatrix(2, 2)

            Dim YlineA, YlineB, YlineE, Zports, myZ, mySin, mySout As New Complex_Number_Class.ComplexMatrix(2, 2)
            Dim e1 As New Complex_Number_Class.Complex(0, 0)
            Dim GammaDeltaL As New Complex_Number_Class.Complex(0, 0)
            Dim ABCDin, EpsEffEstimate, GammaDeltaLEstimate, ABCDline As Complex_Number_Class.Complex

            For XX = 1 To MyMatrix1.NRows
                tmp2Port1 = MyMatrix1.SMatrix(XX)
                tmp2Port2 = MyMatrix2.SMatrix(XX)
                TestPort1 = MyMatrix0.SMatrix(XX)

                ' Forces each line to be symmetric and reciprocal by averaging. S11 = 0.2 and S22
                ' = 0.4 both become 0.3, and S21 and S12 are averaged the same way. This assumes a
                ' uniform line, which the arcCosh and Sqrt(B/C) steps below rely on.
                tmp2Port1.Element(1, 1) = 0.5 * (tmp2Port1.Element(1, 1) + tmp2Port1.Element(2, 2))
                tmp2Port1.Element(2, 2) = tmp2Port1.Element(1, 1)
                tmp2Port1.Element(2, 1) = 0.5 * (tmp2Port1.Element(2, 1) + tmp2Port1.Element(1, 2))
                tmp2Port1.Element(1, 2) = tmp2Port1.Element(2, 1)

                tmp2Port2.Element(1, 1) = 0.5 * (tmp2Port2.Element(1, 1) + tmp2Port2.Element(2, 2))
                tmp2Port2.Element(2, 2) = tmp2Port2.Element(1, 1)
                tmp2Port2.Element(2, 1) = 0.5 * (tmp2Port2.Element(2, 1) + tmp2Port2.Element(1, 2))
                tmp2Port2.Element(1, 2) = tmp2Port2.Element(2, 1)
                'Calculate the ABCD matrices of the line lines (including the trivial cases with L=0)
                Sline1 = ABCDFromS(tmp2Port1)
                Sline2 = ABCDFromS(tmp2Port2)
                ' TestPort1 now holds the transistor's ABCD matrix, not S-parameters.
                TestPort1 = ABCDFromS(TestPort1)
                Sin = Sline2 * Sline1 ^ -1
                'Fix the shunt component purely based on the current phase predicted by the quick and dirty propagation prediction
                Yline = YFromABCD(Sin)
                ' YlineT is Yline with the ports swapped: both diagonal and off-diagonal pairs are
                ' exchanged.
                YlineT.Element(1, 1) = Yline.Element(2, 2)
                YlineT.Element(2, 2) = Yline.Element(1, 1)
                YlineT.Element(1, 2) = Yline.Element(2, 1)
                YlineT.Element(2, 1) = Yline.Element(1, 2)
                ' YlineA is the part that is unchanged under a port swap, and YlineB is the part
                ' that flips sign. For Y11 = 3 and Y22 = 1, YlineB has diagonal 1 and -1, so e1 =
                ' 1, which is half of Y11 - Y22.
                YlineA = 0.5 * (Yline + YlineT)
                YlineB = Yline - YlineA
                e1 = 0.5 * (YlineB.Element(1, 1) - YlineB.Element(2, 2))

                ' Zports is the ABCD matrix of a shunt admittance e1, with A = D = 1, B = 0 and C
                ' = e1.
                Zports.Element(1, 1) = 1
                Zports.Element(2, 2) = 1
                Zports.Element(2, 1) = e1
                Zports.Element(1, 2) = toComplex(0, 0)
                YlineE.Fill(Zports)
                ' Once filled from Zports with C changed to -e1, YlineE is the inverse of Zports.
                ' Sin is then rewritten as YlineE * Sin * Zports, which moves the port-swap
                ' imbalance onto the shunt e1 while keeping the trace and determinant.
                YlineE.Element(2, 1) = -e1
                'Calulate the de-embedded two-port network
                Sin = YlineE * Sin * Zports

                ABCDin = New Complex_Number_Class.Complex(0, 0)
                ' For a symmetric line, B = Z sinh(gamma L) and C = sinh(gamma L) / Z, so
                ' Sqrt(B/C) gives the line impedance Z. It is in the same units as the S-to-ABCD
                ' conversion, and the outputs multiply it by 50.
                ABCDin = Complex_Number_Class.modComplexFunctions.Sqrt(Sin.Element(1, 2) / Sin.Element(2, 1))

                ' Columns 2 and 3 of MechanismList1.EpsEff are read as the real and imaginary
                ' parts for row XX.
                EpsEffEstimate = New Complex_Number_Class.Complex(MechanismList1.EpsEff(XX, 2), MechanismList1.EpsEff(XX, 3))

                GammaDeltaLEstimate = New Complex_Number_Class.Complex(0, 0)

                ' The 1000000000 factor treats FrequencyList as GHz. For a real, positive EpsEff
                ' the estimate is purely imaginary and grows linearly with frequency and with L2 -
                ' L1.
                GammaDeltaLEstimate = 2 * Math.PI * MechanismList1.FrequencyList(XX, 1) * 1000000000 / 297500000.0 * toComplex(0, 1) * Complex_Number_Class.modComplexFunctions.Sqrt(EpsEffEstimate) * (Line_L2 - Line_L1)

                ' This is the number of whole 2*pi turns in the estimate's imaginary part. Integer
                ' conversion rounds it: GammaDeltaLEstimate.Im = 20 gives 20/6.283 = 3.18, so 3, and the loop
                ' below tries offsets 0 to 4.
                Dim WholeTurns As Integer = GammaDeltaLEstimate.Im / (2 * Math.PI)
                ABCDline = New Complex_Number_Class.Complex(0, 0)
                ' arcCosh only fixes gamma*L up to its sign and multiples of 2*pi*j. The loop
                ' below keeps whichever branch lies nearest the estimate GammaDeltaLEstimate.
                ABCDline = arcCosh(Sin.Element(1, 1))
                ' ArcCh starts at the principal branch and is replaced only by a strictly nearer
                ' candidate. If WholeTurns + 1 is below 0, for example when the estimate has a
                ' negative imaginary part of three turns or more, the loop does not run and the
                ' principal value is kept.
                Dim ArcCh As New Complex_Number_Class.Complex(ABCDline.Re, ABCDline.Im)

                Dim ArcSh As New Complex_Number_Class.Complex(0, 0)
                ' B*C = sinh^2(gamma L) for the symmetric line, so this gives a second
                ' branch-ambiguous value of gamma*L that is reached independently of arcCosh.
                ArcSh = arcSinh(Complex_Number_Class.modComplexFunctions.Sqrt(Sin.Element(1, 2) * Sin.Element(2, 1)))
                Dim ArcS As New Complex_Number_Class.Complex(ArcSh.Re, ArcSh.Im)

                For XX1 As Integer = 0 To WholeTurns + 1
                    If Complex_Number_Class.modComplexFunctions.Abs(toComplex(0, 2 * XX1 * Math.PI) + ABCDline - GammaDeltaLEstimate) < Complex_Number_Class.modComplexFunctions.Abs(ArcCh - GammaDeltaLEstimate) Then
                        ArcCh = toComplex(0, 2 * XX1 * Math.PI) + ABCDline
                    End If

                    ' Because cosh is even, -ABCDline plus any multiple of 2*pi*j is also a valid
                    ' solution, so both signs are tried against the estimate.
                    If Complex_Number_Class.modComplexFunctions.Abs(toComplex(0, 2 * XX1 * Math.PI) - ABCDline - GammaDeltaLEstimate) < Complex_Number_Class.modComplexFunctions.Abs(ArcCh - GammaDeltaLEstimate) Then
                        ArcCh = toComplex(0, 2 * XX1 * Math.PI) - ABCDline
                    End If

                    If Complex_Number_Class.modComplexFunctions.Abs(toComplex(0, 2 * XX1 * Math.PI) + ArcSh - GammaDeltaLEstimate) < Complex_Number_Class.modComplexFunctions.Abs(ArcS - GammaDeltaLEstimate) Then
                        ArcS = toComplex(0, 2 * XX1 * Math.PI) + ArcSh
                    End If

                    ' sinh(j(2n+1)pi - x) equals sinh(x), so these are the mirrored sinh branches,
                    ' tried alongside the 2*pi*j shifts.
                    If Complex_Number_Class.modComplexFunctions.Abs(toComplex(0, (2 * XX1 + 1) * Math.PI) - ArcSh - GammaDeltaLEstimate) < Complex_Number_Class.modComplexFunctions.Abs(ArcS - GammaDeltaLEstimate) Then
                        ArcS = toComplex(0, (2 * XX1 + 1) * Math.PI) - ArcSh
                    End If

                Next XX1

                If XX = 1 Then
                    GammaDeltaL = ArcCh
                Else
                    GammaDeltaL = ArcCh
                End If

                ' GammaDeltaL is gamma for the length difference, so scaling by Lline / (Line_L2 -
                ' Line_L1) gives gamma*Lline. Line_L2 must differ from Line_L1, because every
                ' scaling divides by the difference.
                Zline.Element(1, 1) = Complex_Number_Class.modComplexFunctions.Cosh(GammaDeltaL * Lline / (Line_L2 - Line_L1))
                Zline.Element(2, 2) = Zline.Element(1, 1)
                ' For a uniform line, A = D = cosh(gamma L), B = Z sinh(gamma L) and C =
                ' sinh(gamma L) / Z. Zline uses the input-side length Lline.
                Zline.Element(1, 2) = ABCDin * Complex_Number_Class.modComplexFunctions.Sinh(GammaDeltaL * Lline / (Line_L2 - Line_L1))
                Zline.Element(2, 1) = Complex_Number_Class.modComplexFunctions.Sinh(GammaDeltaL * Lline / (Line_L2 - Line_L1)) / ABCDin

                ' Zline2 is the same line model, built for the output-side length tmpReal1.
                Zline2.Element(1, 1) = Complex_Number_Class.modComplexFunctions.Cosh(GammaDeltaL * tmpReal1 / (Line_L2 - Line_L1))
                Zline2.Element(2, 2) = Zline2.Element(1, 1)
                Zline2.Element(1, 2) = ABCDin * Complex_Number_Class.modComplexFunctions.Sinh(GammaDeltaL * tmpReal1 / (Line_L2 - Line_L1))
                Zline2.Element(2, 1) = Complex_Number_Class.modComplexFunctions.Sinh(GammaDeltaL * tmpReal1 / (Line_L2 - Line_L1)) / ABCDin

                ' The transistor's ABCD is taken to be Zports*Zline on the left and Zline2*Zports
                ' on the right around the device. Inverting each side strips the shunt e1 and the
                ' line section from both ports.
                ABCDtd = (Zports * Zline) ^ -1 * TestPort1 * (Zline2 * Zports) ^ -1

                ' Despite its name, myZ holds admittance parameters: the result of converting the
                ' de-embedded ABCD to Y.
                myZ = YFromABCD(ABCDtd)

                Sin = SFromY(myZ)

                Dim Omega As Double
                Dim EpsEffFromLine As Complex_Number_Class.Complex
                ' Omega is in rad/s and uses the transistor frequency column, while
                ' GammaDeltaLEstimate uses MechanismList1.FrequencyList.
                Omega = 2.0 * Math.PI * DeEmbeddedMatrix.Element(XX, 1) * 1000000000.0
                EpsEffFromLine = New Complex_Number_Class.Complex(0, 0)

                ' This inverts the propagation estimate. If GammaDeltaL equalled GammaDeltaLEstimate, then GammaDeltaL /
                ' (Line_L2 - Line_L1) times 297500000 / omega would be j*Sqrt(EpsEffEstimate), and minus
                ' its square gives EpsEffEstimate back. The columns that receive it therefore hold a
                ' permittivity-like value recovered from the measured line.
                EpsEffFromLine = -(297500000.0 / (2 * Math.PI * MechanismList1.FrequencyList(XX, 1) * 1000000000) * GammaDeltaL / (Line_L2 - Line_L1)) ^ 2

                Select Case Me.myPullDownSelection3
                    Case -1, 0
                        ' Writes the de-embedded S-parameters back into the row's eight
                        ' real/imaginary columns.
                        DeEmbeddedMatrix.SMatrix(XX) = Sin
                    Case 1
                        ' Im(Y11 + Y12) is the port-1 shunt susceptance of a pi model, and
                        ' dividing by Omega turns it into a capacitance. For example, Im = 0.01 at
                        ' 10 GHz gives 0.01 / 6.283e10 * 2e10, about 0.0032. Only even columns up
                        ' to 12 and columns 14 to 17 are written in this layout.
                        DeEmbeddedMatrix.Element(XX, 2) = (myZ.Element(1, 2).Im + myZ.Element(1, 1).Im) / Omega * 20000000000.0
                        DeEmbeddedMatrix.Element(XX, 4) = (toComplex(1, 0) / myZ.Element(1, 1)).Re * 50
                        DeEmbeddedMatrix.Element(XX, 6) = myZ.Element(2, 2).Re * 20
                        DeEmbeddedMatrix.Element(XX, 8) = -myZ.Element(1, 2).Im / Omega * 20000000000.0
                        DeEmbeddedMatrix.Element(XX, 10) = (myZ.Element(2, 2).Im + myZ.Element(2, 1).Im) / Omega * 20000000000.0
                        DeEmbeddedMatrix.Element(XX, 12) = myZ.Element(2, 1).Re * 20
                        ' Columns 14 and 15 hold 50 times the line impedance from Sqrt(B/C), as
                        ' real and imaginary parts.
                        DeEmbeddedMatrix.Element(XX, 14) = 50 * ABCDin.Re
                        DeEmbeddedMatrix.Element(XX, 15) = 50 * ABCDin.Im
                        DeEmbeddedMatrix.Element(XX, 16) = EpsEffFromLine.Re
                        DeEmbeddedMatrix.Element(XX, 17) = EpsEffFromLine.Im
                    Case Else

                        Dim ShuntAdd As New Complex_Number_Class.Complex(0, 0)

                        ShuntAdd = 1 / 2 * (myZ.Element(1, 2) + myZ.Element(1, 2))
                        ' Each port gives a resistance-like Re(1/Y) * 50 and a reactance-like
                        ' Im(1/Y) / Omega scaled by 5e10, followed by the ratio -Im(Y)/Re(Y).
                        DeEmbeddedMatrix.Element(XX, 2) = (toComplex(1, 0) / myZ.Element(1, 1)).Re * 50
                        DeEmbeddedMatrix.Element(XX, 4) = (toComplex(1, 0) / myZ.Element(1, 1)).Im / Omega * 50000000000.0
                        DeEmbeddedMatrix.Element(XX, 6) = -(myZ.Element(1, 1).Im / myZ.Element(1, 1).Re)
                        DeEmbeddedMatrix.Element(XX, 8) = (ShuntAdd + myZ.Element(1, 1)).Re * 20
                        DeEmbeddedMatrix.Element(XX, 10) = (ShuntAdd + myZ.Element(1, 1)).Im / Omega * 20000000000.0
                        DeEmbeddedMatrix.Element(XX, 12) = (toComplex(1, 0) / myZ.Element(2, 2)).Re * 50
                        DeEmbeddedMatrix.Element(XX, 14) = (toComplex(1, 0) / myZ.Element(2, 2)).Im / Omega * 50000000000.0
                        DeEmbeddedMatrix.Element(XX, 16) = -(myZ.Element(2, 2).Im / myZ.Element(2, 2).Re)
                        DeEmbeddedMatrix.Element(XX, 18) = (ShuntAdd + myZ.Element(2, 2)).Re * 20
                        DeEmbeddedMatrix.Element(XX, 20) = (ShuntAdd + myZ.Element(2, 2)).Im / Omega * 20000000000.0
                        ' Columns 22 and 24 come from -1/ShuntAdd, so they are undefined when
                        ' ShuntAdd is zero.
                        DeEmbeddedMatrix.Element(XX, 22) = (toComplex(-1, 0) / ShuntAdd).Re * 50
                        DeEmbeddedMatrix.Element(XX, 24) = (toComplex(-1, 0) / ShuntAdd).Im / Omega * 50000000000.0
                        ' As in the 17-column layout, the last four columns hold the scaled line
                        ' impedance and the recovered permittivity-like value.
                        DeEmbeddedMatrix.Element(XX, 26) = 50 * ABCDin.Re
                        DeEmbeddedMatrix.Element(XX, 27) = 50 * ABCDin.Im
                        DeEmbeddedMatrix.Element(XX, 28) = EpsEffFromLine.Re
                        DeEmbeddedMatrix.Element(XX, 29) = EpsEffFromLine.Im
                End Select


            Next

            getRealMatrix = ToArray(DeEmbeddedMatrix)
            Return getRealMatrix
        End Function

        ''' <summary>
        ''' Converts ABCD to Y, with Y11 = D/B, Y12 = -(AD - BC)/B, Y21 = -1/B and Y22 = A/B. B must
        ''' be nonzero. The argument is read and never written, despite ByRef.
        ''' </summary>
        Function YFromABCD(ByRef ABCD As Complex_Number_Class.ComplexMatrix) As Complex_Number_Class.ComplexMatrix

            YFromABCD = New Complex_Number_Class.ComplexMatrix(2, 2)

            YFromABCD.Element(1, 1) = ABCD.Element(2, 2) / ABCD.Element(1, 2)
            YFromABCD.Element(1, 2) = -(ABCD.Element(1, 1) * ABCD.Element(2, 2) - ABCD.Element(2, 1) * ABCD.Element(1, 2)) / ABCD.Element(1, 2)
            YFromABCD.Element(2, 1) = -toComplex(1, 0) / ABCD.Element(1, 2)
            YFromABCD.Element(2, 2) = ABCD.Element(1, 1) / ABCD.Element(1, 2)

            Return YFromABCD

        End Function

        ''' <summary>
        ''' Converts S to Z with ZFromS, then Z to ABCD, with A = Z11/Z21, B = det(Z)/Z21, C = 1/Z21
        ''' and D = Z22/Z21. Z21 must be nonzero. The result is returned through the function name.
        ''' </summary>
        Function ABCDFromS(ByRef S As Complex_Number_Class.ComplexMatrix) As Complex_Number_Class.ComplexMatrix

            ABCDFromS = New Complex_Number_Class.ComplexMatrix(2, 2)
            Dim myZ As New Complex_Number_Class.ComplexMatrix(2, 2)

            myZ = ZFromS(S)

            ABCDFromS.Element(1, 1) = myZ.Element(1, 1) / myZ.Element(2, 1)
            ABCDFromS.Element(1, 2) = (myZ.Element(1, 1) * myZ.Element(2, 2) - myZ.Element(2, 1) * myZ.Element(1, 2)) / myZ.Element(2, 1)
            ABCDFromS.Element(2, 1) = toComplex(1, 0) / myZ.Element(2, 1)
            ABCDFromS.Element(2, 2) = myZ.Element(2, 2) / myZ.Element(2, 1)

        End Function

    End Class

    ''' <summary>
    ''' Scales each complex waveform column pair of a single frequency-domain input so that its
    ''' summed power over frequency equals one.
    ''' </summary>
    <Serializable()> Public Class Post_EOSPowerNormalization
        Implements ICloneable

        Private myPullDownSelection1 As Integer = -1
        Private myPullDownSelection2 As Integer = -1
        Private myPullDownSelection3 As Integer = -1
        Private myTextBoxContents As String = ""

        Public Function Clone() As Object Implements System.ICloneable.Clone

            ' A shallow copy is enough here, because the fields are Integers and a String.
            Clone = Me.MemberwiseClone()
        End Function


        Public ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                getAllMultipleMeasurementsAtOnce = False
            End Get
        End Property

        Public ReadOnly Property getMultipleMeasurements() As String
            Get
                getMultipleMeasurements = "Absolute EOS voltages (.complex or .meas)"
            End Get
        End Property

        Public ReadOnly Property getTextBoxDescription() As String
            Get
                getTextBoxDescription = ""
            End Get
        End Property

        Public WriteOnly Property setTextBoxContents() As String
            Set(ByVal Value As String)
                myTextBoxContents = Value
            End Set
        End Property

        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                ' A three-element Boolean array, with every entry left at False.
                Dim tmpResets(2) As Boolean
                getResetOnPullDownSelect = tmpResets
            End Get
        End Property

        Public ReadOnly Property getNameList() As String()
            Get
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property SetFileExtensions() As String()
            Get
                ' Two accepted input extensions: .complex and .meas.
                Dim tmpStr(1) As String

                tmpStr(0) = ".complex"
                tmpStr(1) = ".meas"

                Return tmpStr
            End Get
        End Property

        Public ReadOnly Property setFrequencyList() As Integer
            Get
                Return -2
            End Get
        End Property

        Public ReadOnly Property setTimeList() As Integer
            Get
                Return -1
            End Get
        End Property

        Public ReadOnly Property getPullDownList1() As String()
            Get
                Return Nothing
            End Get

        End Property

        Public ReadOnly Property getPullDownList2() As String()
            Get
                Return Nothing
            End Get


        End Property

        Public ReadOnly Property getPullDownList3() As String()
            Get
                Return Nothing
            End Get


        End Property

        ''' <summary>
        ''' The value must have at least three elements, or indexing Value(2) throws.
        ''' </summary>
        Public WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal Value As Integer())
                myPullDownSelection1 = Value(0)
                myPullDownSelection2 = Value(1)
                myPullDownSelection3 = Value(2)

            End Set
        End Property

        Public ReadOnly Property getDescription() As String()
            Get
                Dim Lines() As String = Nothing
                ' Three slots, of which index 1 is left Nothing and acts as a blank line.
                Lines = New String(2) {}
                Lines(0) = "This post processor normalizes an EOS waveform to the total energy in the pulse."
                Lines(2) = "Authored by Welvera Zalrano."
                getDescription = Lines
            End Get
        End Property

        Public ReadOnly Property getResultExtension() As String
            Get
                Return ".complex"
            End Get


        End Property

        Public ReadOnly Property getTitle() As String
            Get
                getTitle = ""

                getTitle = "Normalize EOS frequency domain measurement to total power"


                Return getTitle
            End Get
        End Property

        Public ReadOnly Property setConditionLocations() As Integer()
            Get
                Return Nothing
            End Get


        End Property

        Public ReadOnly Property setConditionNameList() As String()
            Get
                Return Nothing
            End Get


        End Property


        ''' <summary>
        ''' Reads only MultipleModelInput(0). Each real/imaginary column pair is divided in place by
        ''' the square root of its power integrated over frequency, and the same matrix is returned.
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As Complex_Number_Class.MechanismList, ByVal MultipleModelInput() As Object) As Object()

            Dim myRealMatrix As Complex_Number_Class.RealMatrix
            Dim ThePowerSum As Double
            Dim TmpReal1 As Double
            Dim tmpNormalization As Double

            myRealMatrix = MultipleModelInput(0).getSParams(MechanismList1)
            Dim newRealMat As New Complex_Number_Class.RealMatrix(myRealMatrix.NRows, myRealMatrix.NCols, myRealMatrix.DataType)


            Dim PowerNumber As Integer
            ' Column 1 is frequency, so the remaining columns form (NCols - 1)/2 complex pairs.
            ' NCols = 5 gives two pairs. With Option Strict Off, a fractional quotient is rounded
            ' when it is assigned to the Integer.
            PowerNumber = ((myRealMatrix.NCols - 1) / 2)
            Dim XX, Dim1, Dim2, XX2 As Integer
            ' The frequency step comes from the first two rows, so the input needs at least two
            ' rows. The code assumes the spacing is uniform.
            TmpReal1 = myRealMatrix.Element(2, 1) - myRealMatrix.Element(1, 1)

            For XX = 1 To PowerNumber

                ThePowerSum = 0
                tmpNormalization = 0
                For Dim1 = 1 To myRealMatrix.NRows
                    ' Sums |V|^2 over all rows for the pair. Rows with values (3,4) and (0,0) give
                    ' 25.
                    ThePowerSum = ThePowerSum + myRealMatrix.Element(Dim1, 2 * XX) ^ 2 + myRealMatrix.Element(Dim1, 2 * XX + 1) ^ 2
                Next Dim1
                ' Multiplying by the step and by 1e9 gives a Riemann sum over frequency in Hz.
                ' With a step of 0.001, 25 becomes 2.5e7, so tmpNormalization = 5000 and 3 becomes
                ' 0.0006.
                ThePowerSum = ThePowerSum * TmpReal1 * 1000000000.0
                ' An all-zero pair gives tmpNormalization = 0, and 0/0 in Double arithmetic makes
                ' that pair NaN.
                tmpNormalization = Math.Sqrt(ThePowerSum)
                For XX2 = 1 To myRealMatrix.NRows
                    myRealMatrix.Element(XX2, 2 * XX) = myRealMatrix.Element(XX2, 2 * XX) / tmpNormalization
                    myRealMatrix.Element(XX2, 2 * XX + 1) = myRealMatrix.Element(XX2, 2 * XX + 1) / tmpNormalization
                Next XX2

            Next XX


            getRealMatrix = ToArray(myRealMatrix)


            Return getRealMatrix

        End Function

    End Class


    <Serializable()> Partial Public Class Post_AgilentVSA_EVM
        Implements ICloneable

        Private myPullDownSelection1 As Integer = -1
        Private myPullDownSelection2 As Integer = -1
        Private myPullDownSelection3 As Integer = -1
        Private myTextBoxContents As String = ""

        Public Function Clone() As Object Implements System.ICloneable.Clone

            ' Serializing and deserializing gives a deep copy that shares no references with the
            ' original. This requires every field reached from Me to be serializable.
            Clone = Nothing

            Dim mStream As New MemoryStream()
            Dim binFormatter As New BinaryFormatter

            binFormatter.Serialize(mStream, Me)
            mStream.Seek(0, SeekOrigin.Begin)
            Clone = binFormatter.Deserialize(mStream)
        End Function


        Public ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                getAllMultipleMeasurementsAtOnce = False
            End Get
        End Property

        Public ReadOnly Property getMultipleMeasurements() As String
            Get
                getMultipleMeasurements = "Input temporal waveform (.waveform)"
            End Get
        End Property

        Public ReadOnly Property getTextBoxDescription() As String
            Get
                getTextBoxDescription = "Path to VSA instrument state"
            End Get
        End Property

        Public WriteOnly Property setTextBoxContents() As String
            Set(ByVal Value As String)
                myTextBoxContents = Value
            End Set
        End Property

        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Dim tmpResets(2) As Boolean
                getResetOnPullDownSelect = tmpResets
            End Get
        End Property

        Public ReadOnly Property getNameList() As String()
            Get
                ' Two named parameter inputs, in this order: center frequency, then span.
                Dim tmpStr(1) As String

                tmpStr(0) = "Center frequency (.parameter)"
                tmpStr(1) = "Span (.parameter)"

                Return tmpStr
            End Get
        End Property

        Public ReadOnly Property SetFileExtensions() As String()
            Get
                ' Four accepted input extensions, with .parameter used for the named inputs.
                Dim tmpStr(3) As String

                tmpStr(0) = ".waveform"
                tmpStr(1) = ".meas"
                tmpStr(2) = ".meas_archive"
                tmpStr(3) = ".parameter"

                Return tmpStr
            End Get
        End Property

        Public ReadOnly Property setFrequencyList() As Integer
            Get
                Return -2
            End Get
        End Property

        Public ReadOnly Property setTimeList() As Integer
            Get
                Return -1
            End Get
        End Property

        Public ReadOnly Property getPullDownList1() As String()
            Get
                ' Two analysis-software choices, selected by the first pull-down index.
                Dim tmpstr(1) As String

                tmpstr(0) = "Agilent VSA Software"
                tmpstr(1) = "Tektronix SignalVu Software"


                Return tmpstr
            End Get

        End Property

        Public ReadOnly Property getPullDownList2() As String()
            Get
                ' Ten entries. Index 0 never recalculates, and indexes 1 to 9 map to thresholds
                ' from 1 % to 30 %.
                Dim tmpstr(9) As String

                tmpstr(0) = "Never recalculate EVM"
                tmpstr(1) = "Recalculate EVM if > 1 %"
                tmpstr(2) = "Recalculate EVM if > 2 %"
                tmpstr(3) = "Recalculate EVM if > 3 %"
                tmpstr(4) = "Recalculate EVM if > 4 %"
                tmpstr(5) = "Recalculate EVM if > 6 %"
                tmpstr(6) = "Recalculate EVM if > 10 %"
                tmpstr(7) = "Recalculate EVM if > 15 %"
                tmpstr(8) = "Recalculate EVM if > 20 %"
                tmpstr(9) = "Recalculate EVM if > 30 %"

                Return tmpstr
            End Get

        End Property

        Public ReadOnly Property getPullDownList3() As String()
            Get
                Return Nothing
            End Get


        End Property

        Public WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal Value As Integer())
                ' As in the other classes, the array must have at least three elements.
                myPullDownSelection1 = Value(0)
                myPullDownSelection2 = Value(1)
                myPullDownSelection3 = Value(2)

            End Set
        End Property

        Public ReadOnly Property getDescription() As String()
            Get
                Dim Lines() As String = Nothing
                Lines = New String(4) {}
                Lines(0) = "This post processor uses the Agilent VSA software* or the Tektronix SignalVu software* to find the EVM of the input waveforms."
                Lines(1) = "The Agilent VSA Software results must be in trace D. The post-processor results are organized as follows: 1-EvmRms, 2-EvmPeak, 3-MagErrRms, 4-MagErrPeak, 5-PhaseErrRms, 6-PhaseErrPeak, 7-SigToNoise, 8-FreqErr (Hz), 9-IqOffset, 10-QuadErr, 11-IqGainImbalance"
                Lines(3) = "Written by Welvera Zalrano. "
                Lines(4) = "*PELSALIO does not endorse commercial products. Other products may work as well or better."
                getDescription = Lines
            End Get
        End Property

        Public ReadOnly Property getResultExtension() As String
            Get
                Return ".variables"
            End Get


        End Property

        Public ReadOnly Property getTitle() As String
            Get
                getTitle = ""
                getTitle = "EVM from Agilent VSA Software"
                Return getTitle
            End Get
        End Property

        Public ReadOnly Property setConditionLocations() As Integer()
            Get
                Return Nothing
            End Get


        End Property


    End Class

End Module
