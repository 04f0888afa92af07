' Estimates coupling terms from repeated two-port measurements, compares two calibration error
' boxes, and exposes the settings and descriptions a host reads from each post processor. In the
' coupling fit, getRealMatrix loads each measurement into the shared arrays mySraw and mySdut and
' sets the diagonals of the shared error boxes. It then runs an alglib Levenberg–Marquardt fit per
' frequency, whose callback function2_fvec rebuilds the error boxes from the parameter vector and
' reads those same fields. The comparison processor converts each error box to T-parameters and
' keeps the worst of four mixed magnitude sums. The processors copy themselves by serializing and
' deserializing.
Option Explicit On
Imports Complex_Number_Class
Imports System.IO
Imports System.Windows.Forms
Imports System
Imports alglib


Partial Public Module PostProcessorModule
#Region "Post Processors"

#Region "Old Junk to be deleted"
    Partial Class Post_InternalCouplingModel_old
        Implements ICloneable

        ''' <summary>
        ''' Returns myN+1 matrices: entry 0 holds the unperturbed fit, and entry k holds the fit
        ''' with measurement k-1's coupling target moved by its own scaled residual. The error paths
        ''' return only the preset one-matrix result, with its FatalError flag set.
        ''' </summary>
        Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As MechanismList, ByVal MultipleModelInput() As Object) As Object()
            ' Thirty-three columns hold frequency plus 16 real/imaginary pairs in the .s4p layout,
            ' so column 2+2m is the real part of the m-th complex entry.
            Dim ResultMatrix As New RealMatrix(MechanismList1.FrequencyList.NRows, 33, ".s4p")
            ResultMatrix.Vector(1) = MechanismList1.FrequencyList
            ' Columns 6, 16, 18 and 28 are set to 1 for every frequency, and the fit below never
            ' writes them, so they keep that value in every output.
            For I = 1 To MechanismList1.FrequencyList.NRows
                ResultMatrix.Element(I, 6) = 1
                ResultMatrix.Element(I, 18) = 1
                ResultMatrix.Element(I, 16) = 1
                ResultMatrix.Element(I, 28) = 1
            Next

            ' The count of input measurements is stored in a field because function2_fvec loops
            ' over it during every fit.
            myNumberCouplingMeasurements = MultipleModelInput.Length
            If myNumberCouplingMeasurements < 4 Then
                MechanismList1.ErrorReport = "Not enough corrected coupling matrices!"
                MechanismList1.FatalError = True
                Return ToArray(ResultMatrix)
            End If

            Dim myN As Integer = myNumberCouplingMeasurements
            ' Each measurement gives two equations, a real and an imaginary residual, unless
            ' selection 3 overrides the count as 2*(selection+3). With the default and myN = 4,
            ' NumEq = 8 is not above the 8 unknowns, so at least 5 inputs are needed.
            Dim NumEq As Integer = 2 * myN
            Dim NumUnknowns = 8
            Select Case myPullDownSelection3
                Case -1, 0 : NumEq = 2 * myN
                Case Else : NumEq = 2 * (myPullDownSelection3 + 3)
            End Select
            If NumEq <= NumUnknowns Then
                MechanismList1.ErrorReport = "Not enough degrees of Freedom to estimate an uncertainty!"
                MechanismList1.FatalError = True
                Return ToArray(ResultMatrix)
            End If
            Dim FudgeFactor As Double
            ' With myN = 5 and NumEq = 10 the base factor is sqrt(10/2*4/5) = 2. Selections 0 and
            ' 1 then multiply by sqrt(30), giving about 10.95; 2 and 3 by sqrt(5), about 4.47; 4
            ' and 5 by 5, giving 10.
            FudgeFactor = Math.Sqrt(NumEq / (NumEq - NumUnknowns) * ((myN - 1) / myN))
            Select Case myPullDownSelection2
                Case -1, 0, 1 : FudgeFactor = FudgeFactor * Math.Sqrt(myN * myN + myN)
                Case 2, 3 : FudgeFactor = FudgeFactor * Math.Sqrt(myN)
                Case 4, 5 : FudgeFactor = FudgeFactor * Math.Sqrt(myN * myN)
            End Select
            ' These shared arrays are the data that function2_fvec reads; mySraw holds raw
            ' measurements and mySdut holds the target each fit aims at.
            ReDim mySraw(myNumberCouplingMeasurements - 1), mySdut(myNumberCouplingMeasurements - 1)
            For J = 0 To myNumberCouplingMeasurements - 1
                mySraw(J) = New ComplexMatrix(2, 2)
                mySdut(J) = New ComplexMatrix(2, 2)
            Next
            ' MySRawM keeps each input's full frequency table, and MyResultMatrix has one extra
            ' slot for the unperturbed fit.
            Dim MySRawM(myNumberCouplingMeasurements - 1) As RealMatrix
            Dim MyResultMatrix(myNumberCouplingMeasurements) As RealMatrix
            For I = 0 To myNumberCouplingMeasurements - 1
                ' The inputs are typed Object, so getSParams is resolved at run time on each
                ' element.
                MySRawM(I) = MultipleModelInput(I).getSParams(MechanismList1)
                MyResultMatrix(I).Fill(ResultMatrix) 'assign memory
            Next
            MyResultMatrix(myNumberCouplingMeasurements).Fill(ResultMatrix)

            'We will approximate the derivative of S22_11 with respect to the test beta's with linear expressions.
            'simple case to start with
            mySE12.Element(1, 1) = toComplex(1, 0)
            ' Only the diagonals of mySE12 and mySE21 are set to 1 here. function2_fvec writes
            ' only off-diagonal elements, so these diagonals stay fixed through every fit.
            mySE12.Element(2, 2) = toComplex(1, 0)
            mySE21.Element(1, 1) = toComplex(1, 0)
            mySE21.Element(2, 2) = toComplex(1, 0)

            Dim TotalUnknowns As Integer = 8
            ' Selections 1, 3 and 5 drop two unknowns, leaving Beta(0) to Beta(5), which are the
            ' only indices function2_fvec reads when myPullDownSelection2 > 0.
            If (myPullDownSelection2 = 1 Or myPullDownSelection2 = 3 Or myPullDownSelection2 = 5) Then
                TotalUnknowns = TotalUnknowns - 2
            End If

            ' myBeta1 carries the current fit and is also the starting point of the next one, so
            ' each fit warm-starts from the previous result. myBeta is the baseline subtracted on
            ' output and stays all zero unless selection 2 is 4 or 5.
            Dim myBeta1(TotalUnknowns - 1), myBeta(TotalUnknowns - 1), myPlotBeta(TotalUnknowns - 1) As Double
            Dim myBetaM(5, TotalUnknowns - 1) 'Beta0, Beta1, Beta2, Beta3, Beta4, Beta5, BetaC, BetaD, BetaP, BetaR, BetaXa1, BetaXb1, BetaXa2, BetaXb2, p = position
            Dim PlotbetaValues, DeltaBetaValues As RealMatrix
            PlotbetaValues = New RealMatrix(6, 1, "")
            DeltaBetaValues = New RealMatrix(6, 1, "")

            ' The residual vector has two entries per measurement, the averaged real and imaginary
            ' off-diagonal error, matching the indices 2*J0 and 2*J0+1 written by function2_fvec.
            Dim LengthVector As Integer = myNumberCouplingMeasurements * 2
            Dim StartParameterChangeFlag As Integer = 0
            Dim myEpsilon1, myEpsilon2, myEpsilon3 As Double
            myEpsilon1 = 0 : myEpsilon2 = 0 : myEpsilon3 = 0 'initialize
            ' In every case only one of the three tolerances becomes nonzero; for example,
            ' selection 4 puts 0.001 in the second slot and leaves the others at 0.
            Select Case myPullDownSelection1
                Case -1, 0 : myEpsilon1 = 0.000001
                Case 1 : myEpsilon1 = 0.00001
                Case 2 : myEpsilon1 = 0.0001
                Case 3 : myEpsilon2 = 0.0001
                Case 4 : myEpsilon2 = 0.001
                Case 5 : myEpsilon2 = 0.01
                Case 6 : myEpsilon3 = 0.000001
                Case 7 : myEpsilon3 = 0.00001
                Case 8 : myEpsilon3 = 0.0001
            End Select
            ' One optimizer state and one report are reused for every fit; minlmcreatev
            ' reinitialises the state each time.
            Dim myState As New minlmstate, myRep As New minlmreport
            For J1 = 1 To MechanismList1.FrequencyList.NRows
                ' A fresh, zeroed residual array for each frequency; it is filled when J2 = 0 and
                ' then drives the perturbed targets for J2 = 1 to myN.
                Dim myDeltaS(2 * myNumberCouplingMeasurements - 1) As Double
                For J2 = 0 To myNumberCouplingMeasurements - 1
                    ' Loads every measurement's 2x2 S-matrix at frequency row J1 before any fit at
                    ' that frequency.
                    mySraw(J2).Fill(MySRawM(J2).SMatrix(J1))
                Next
                ' J2 = 0 is the baseline fit; J2 = k perturbs only measurement k-1.
                For J2 = 0 To myNumberCouplingMeasurements
                    For J3 = 0 To myNumberCouplingMeasurements - 1
                        ' The target is the raw measurement with its off-diagonals set to zero, so
                        ' the fit looks for coupling that explains the measured transmission.
                        mySdut(J3).Fill(mySraw(J3))
                        mySdut(J3).Element(1, 2) = toComplex(0, 0)
                        mySdut(J3).Element(2, 1) = toComplex(0, 0)
                        If J2 > 0 And J3 = J2 - 1 Then
                            ' For the perturbed measurement, both off-diagonals become
                            ' -FudgeFactor times its baseline residual. For example, a factor of 2
                            ' and a residual of (0.01, -0.02) give a target of -0.02+0.04i.
                            mySdut(J3).Element(1, 2) = -FudgeFactor * toComplex(myDeltaS(2 * J3), myDeltaS(2 * J3 + 1))
                            mySdut(J3).Element(2, 1) = mySdut(J3).Element(1, 2)
                        End If
                    Next

                    'first we will optimize the models by forcing beta=0 ( single optimization per frequency, probably most accurate)
                    minlmcreatev(TotalUnknowns, LengthVector, myBeta1, 1 / 1000.0, myState)
                    ' Numerical differentiation uses a step of 1/1000, and the fit starts from
                    ' whatever myBeta1 holds.
                    minlmsetcond(myState, myEpsilon1, myEpsilon2, myEpsilon3, StartParameterChangeFlag)
                    ' The callback reads mySraw and mySdut from the fields, so those must be
                    ' filled before this call.
                    minlmoptimize(myState, AddressOf function2_fvec, Nothing, Nothing)
                    minlmresults(myState, myBeta1, myRep)
                    If False And J1 = 1 Then
                        If J2 = 0 Then 'if the first one select, store the model parameters for output
                            For J3 = 0 To TotalUnknowns - 1 'params
                                myBetaM(0, J3) = myBeta1(J3) 'myBeta1 = model params for forced linear fit
                            Next
                        Else
                            Dim myPlot As New Complex_Number_Class.Plot("Error Level deviation from linear", "Deviation from linear", "Linearity of Std" + J2.ToString + " purterbations to Beta", False, 0, 0)
                            For J3 = 0 To 5
                                PlotbetaValues.Element(J3 + 1, 1) = (J3 / 2)
                                If J3 = 0 Then '0,0
                                ElseIf J3 = 2 Then 'use previously computed models otherwise
                                    For J4 = 0 To TotalUnknowns - 1 'params
                                        myBetaM(2, J4) = myBeta1(J4) 'save the model parameters for output
                                    Next
                                Else
                                    For J4 = 0 To myNumberCouplingMeasurements - 1
                                        mySdut(J4).Fill(mySraw(J4))
                                        mySdut(J4).Element(1, 2) = toComplex(0, 0)
                                        mySdut(J4).Element(2, 1) = toComplex(0, 0)
                                        If J2 > 0 And J4 = J2 - 1 Then
                                            mySdut(J4).Element(1, 2) = -PlotbetaValues.Element(J3 + 1, 1) * FudgeFactor * toComplex(myDeltaS(J4), myDeltaS(J4 + 1))
                                            mySdut(J4).Element(2, 1) = mySdut(J4).Element(1, 2)
                                        End If
                                    Next
                                    minlmcreatev(TotalUnknowns, LengthVector, myPlotBeta, 1 / 1000.0, myState)
                                    minlmsetcond(myState, myEpsilon1, myEpsilon2, myEpsilon3, StartParameterChangeFlag)
                                    minlmoptimize(myState, AddressOf function2_fvec, Nothing, Nothing)
                                    minlmresults(myState, myPlotBeta, myRep)
                                    For J4 = 0 To TotalUnknowns - 1 'params
                                        myBetaM(J3, J4) = myPlotBeta(J4) 'save the model parameters for output
                                    Next
                                End If
                            Next

                            'for now plot all 5 lines.
                            For J3 = 0 To TotalUnknowns - 1
                                For J4 = 0 To 5 : DeltaBetaValues.Element(J4 + 1, 1) = CType(myBetaM(J4, J3), Double) : Next
                                Dim myNcoldeltaBeta As New RealMatrix(DeltaBetaValues.NRows, 1, "")
                                For J5 = 1 To 6
                                    myNcoldeltaBeta.Element(J5, 1) = (DeltaBetaValues.Element(J5, 1) - (DeltaBetaValues.Element(1, 1) + (0.2) * CType(J5 - 1, Double) * (DeltaBetaValues.Element(6, 1) - DeltaBetaValues.Element(1, 1))))
                                Next
                                myPlot.AddCurve(PlotbetaValues, myNcoldeltaBeta, "Beta" + J3.ToString, -1, -1, False, True)
                            Next
                            myPlot.Show()
                            If (J2 = myNumberCouplingMeasurements) Then
                                MechanismList1.ErrorReport = "Linearity check requested"
                                MechanismList1.FatalError = True
                                Return ToArray(ResultMatrix)
                            End If
                        End If
                    End If
                    ' Evaluates the residual at the baseline solution into myDeltaS. This must run
                    ' before J2 = 1, which builds its target from these values.
                    If J2 = 0 Then function2_fvec(myBeta1, myDeltaS, Nothing)
                    ' With selection 2 at 4 or 5, the baseline parameters are saved so that later
                    ' outputs are differences from the unperturbed fit; entry 0 then comes out as
                    ' zeros.
                    If J2 = 0 And myPullDownSelection2 >= 4 Then
                        For J3 = 0 To TotalUnknowns - 1 'params
                            myBeta(J3) = myBeta1(J3)
                        Next
                    End If
                    ' Beta(0) and Beta(1) are written to the real/imaginary pairs in columns 4,5
                    ' and 10,11, one pair mirroring the other, and Beta(2) and Beta(3) to 14,15
                    ' and 20,21.
                    MyResultMatrix(J2).Element(J1, 4) = CDbl(myBeta1(0) - myBeta(0))
                    MyResultMatrix(J2).Element(J1, 5) = CDbl(myBeta1(1) - myBeta(1))
                    MyResultMatrix(J2).Element(J1, 10) = CDbl(myBeta1(0) - myBeta(0))
                    MyResultMatrix(J2).Element(J1, 11) = CDbl(myBeta1(1) - myBeta(1))
                    MyResultMatrix(J2).Element(J1, 14) = CDbl(myBeta1(2) - myBeta(2))
                    MyResultMatrix(J2).Element(J1, 15) = CDbl(myBeta1(3) - myBeta(3))
                    MyResultMatrix(J2).Element(J1, 20) = CDbl(myBeta1(2) - myBeta(2))
                    MyResultMatrix(J2).Element(J1, 21) = CDbl(myBeta1(3) - myBeta(3))
                    ' With selection 2 at 0 or less, the fit has separate parameters Beta(6) and
                    ' Beta(7) to place in columns 8,9 and 26,27. Otherwise those columns reuse
                    ' Beta(2) and Beta(3), matching how function2_fvec ties mySE12 to them.
                    If myPullDownSelection2 <= 0 Then
                        MyResultMatrix(J2).Element(J1, 8) = CDbl(myBeta1(6) - myBeta(6))
                        MyResultMatrix(J2).Element(J1, 9) = CDbl(myBeta1(7) - myBeta(7))
                        MyResultMatrix(J2).Element(J1, 26) = CDbl(myBeta1(6) - myBeta(6))
                        MyResultMatrix(J2).Element(J1, 27) = CDbl(myBeta1(7) - myBeta(7))
                    Else
                        MyResultMatrix(J2).Element(J1, 8) = CDbl(myBeta1(2) - myBeta(2))
                        MyResultMatrix(J2).Element(J1, 9) = CDbl(myBeta1(3) - myBeta(3))
                        MyResultMatrix(J2).Element(J1, 26) = CDbl(myBeta1(2) - myBeta(2))
                        MyResultMatrix(J2).Element(J1, 27) = CDbl(myBeta1(3) - myBeta(3))
                    End If
                    ' Beta(4) and Beta(5) are written to the pairs in columns 24,25 and 30,31.
                    MyResultMatrix(J2).Element(J1, 24) = CDbl(myBeta1(4) - myBeta(4))
                    MyResultMatrix(J2).Element(J1, 25) = CDbl(myBeta1(5) - myBeta(5))
                    MyResultMatrix(J2).Element(J1, 30) = CDbl(myBeta1(4) - myBeta(4))
                    MyResultMatrix(J2).Element(J1, 31) = CDbl(myBeta1(5) - myBeta(5))
                Next
            Next

            myFirstTime = False
            ' Each returned entry is a new 33-column .s4p matrix filled from the fit result with
            ' the same index.
            Dim Result2(myNumberCouplingMeasurements)
            For I = 0 To myNumberCouplingMeasurements
                Result2(I) = New RealMatrix(MechanismList1.FrequencyList.NRows, 33, ".s4p")
                Result2(I).fill(MyResultMatrix(I))
            Next
            Return Result2
        End Function

        ''' <summary>
        ''' Residual callback for minlmoptimize. It places Beta into the off-diagonals of the four
        ''' error boxes, then de-embeds every measurement as (SE21*(Sraw-SE11)^-1*SE12 + SE22)^-1
        ''' and subtracts its target. Averaging the two off-diagonals gives one complex residual per
        ''' measurement; for example, differences of 0.02+0.01i and 0.04-0.01i give DeltaS values of
        ''' 0.03 and 0. The obj argument is not read.
        ''' </summary>
        Sub function2_fvec(ByVal Beta() As Double, ByVal DeltaS() As Double, ByVal obj As Object)
            mySE11.Element(1, 2) = toComplex(Beta(0), Beta(1))
            mySE11.Element(2, 1) = toComplex(Beta(0), Beta(1))
            mySE21.Element(1, 2) = toComplex(Beta(2), Beta(3))
            mySE21.Element(2, 1) = toComplex(Beta(2), Beta(3))
            ' With selection 2 at 0 or less, mySE12 gets independent off-diagonals. Its (1,2)
            ' element shares Beta(4) and Beta(5) with mySE22 below.
            If myPullDownSelection2 <= 0 Then
                mySE12.Element(1, 2) = toComplex(Beta(4), Beta(5))
                mySE12.Element(2, 1) = toComplex(Beta(6), Beta(7))
            Else
                mySE12.Element(1, 2) = toComplex(Beta(2), Beta(3))
                mySE12.Element(2, 1) = toComplex(Beta(2), Beta(3))
            End If
            mySE22.Element(1, 2) = toComplex(Beta(4), Beta(5))
            mySE22.Element(2, 1) = toComplex(Beta(4), Beta(5))
            Dim SD As ComplexMatrix
            SD = New ComplexMatrix(2, 2)
            Dim SRT As ComplexMatrix
            SRT = New ComplexMatrix(2, 2)
            For J0 = 0 To myNumberCouplingMeasurements - 1
                'Reuse the equation from above
                SD = (mySraw(J0) - mySE11) ^ -1
                SD = (mySE21 * SD * mySE12 + mySE22) ^ -1 - mySdut(J0)
                DeltaS(J0 * 2) = (SD.Element(1, 2).Re + SD.Element(2, 1).Re) / 2 'deltas[Re] for Measurement J0
                DeltaS(J0 * 2 + 1) = (SD.Element(1, 2).Im + SD.Element(2, 1).Im) / 2 'deltas[Im] for Measurement J0
            Next J0 'for each distinct Rsub
        End Sub

    End Class

    ''' <summary>
    ''' Marked Serializable because Clone copies the object through BinaryFormatter, which needs
    ''' every reachable field to be serializable.
    ''' </summary>
    <Serializable()> Class Post_CalibrationComparison
        Implements System.ICloneable
        ''' <summary>
        ''' The selections are stored, but getRealMatrix in this class does not read them.
        ''' </summary>
        Private myPullDownSelection1, myPullDownSelection2, myPullDownSelection3 As Integer

        Private myTextBoxContents As String = ""
        Function Clone() As Object Implements ICloneable.Clone
            Dim ms As New MemoryStream
            With New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
                .Serialize(ms, Me)
                ' The stream must be rewound after writing, or Deserialize would start reading at
                ' its end.
                ms.Seek(0, System.IO.SeekOrigin.Begin)
                Return .Deserialize(ms)
            End With
        End Function

#Region "IO Framework Functions"
        ''' <summary>
        ''' -1 marks "no selection", the same value the fitting code handles with its Case -1
        ''' branches.
        ''' </summary>
        Sub New()
            myPullDownSelection1 = -1
            myPullDownSelection2 = -1
            myPullDownSelection3 = -1
        End Sub

        ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return False
            End Get
        End Property
        ReadOnly Property getMultipleMeasurements() As String
            Get
                Return ""
            End Get
        End Property
        Public WriteOnly Property setTextBoxContents() As String
            Set(ByVal value As String)
                myTextBoxContents = value
            End Set
        End Property
        ReadOnly Property getTextBoxDescription() As String
            Get
                Return ""
            End Get
        End Property
        ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Return {False, False, False}
            End Get
        End Property
        ''' <summary>
        ''' Two inputs are expected; getRealMatrix reads the first as MechValues(0) and the second
        ''' as MechValues(1).
        ''' </summary>
        ReadOnly Property getNameList() As String()
            Get
                Return {"Port 1 2x2 error box.", "Port 2 2x2 error box."}
            End Get
        End Property
        ReadOnly Property SetFileExtensions() As String()
            Get
                Return {".s2p", ".meas", ".meas_archive"}
            End Get
        End Property
        ReadOnly Property setFrequencyList() As Integer
            Get
                Return 0
            End Get
        End Property
        ReadOnly Property setTimeList() As Integer
            Get
                Return -1
            End Get
        End Property
        ''' <summary>
        ''' Returning Nothing for all three lists offers no pull-down choices for this processor.
        ''' </summary>
        ReadOnly Property getPullDownList1() As String()
            Get
                Return Nothing
            End Get
        End Property
        ReadOnly Property getPullDownList2() As String()
            Get
                Return Nothing
            End Get
        End Property
        ReadOnly Property getPullDownList3() As String()
            Get
                Return Nothing
            End Get
        End Property
        WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal Selections As Integer())
                myPullDownSelection1 = Selections(0)
                myPullDownSelection2 = Selections(1)
                myPullDownSelection3 = Selections(2)
            End Set
        End Property
        ReadOnly Property getDescription() As String()
            Get
                Return {"This post processor calculates the calibration comparison metric for two 2x2 error boxes. Port 1 of both error boxes are assumed to point towards the VNA.",
                        vbNullString,
                        "Output format: Col 1 = frequency, Col 2 = Standard calibration comparison metric, Col 3 = Reflection only, Col 4 = Transmission only. The default frequency list is determined from the first input to the post processor.",
                        vbNullString,
                        "Written by LorraRex."}
            End Get
        End Property
        ReadOnly Property getResultExtension() As String
            Get
                Return ".complex"
            End Get
        End Property
        ReadOnly Property getTitle() As String
            Get
                Return "Calibration-comparison metric."
            End Get
        End Property
        ReadOnly Property setConditionLocations() As Integer()
            Get
                Return Nothing
            End Get
        End Property
        ReadOnly Property setConditionNameList() As String()
            Get
                Return Nothing
            End Get
        End Property
#End Region

        ''' <summary>
        ''' Both inputs must have 9 columns (frequency plus four complex pairs) and equal row
        ''' counts. Each failed check sets FatalError and overwrites ErrorReport, so only the last
        ''' message survives. Processing continues until the frequency column is copied.
        ''' </summary>
        Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As MechanismList, ByVal MultipleModelInput() As Object) As Object()
            Dim sigmaz1, sigmaZ2 As RealMatrix
            sigmaz1 = MechValues(0).getSParams(MechanismList1)
            sigmaZ2 = MechValues(1).getSParams(MechanismList1)
            If sigmaz1.NCols <> 9 Then
                MechanismList1.ErrorReport = "The input was not a 2x2 scattering-parameter matrix"
                MechanismList1.FatalError = True
            End If
            If sigmaZ2.NCols <> 9 Then
                MechanismList1.ErrorReport = "The input was not a 2x2 scattering-parameter matrix"
                MechanismList1.FatalError = True
            End If
            If sigmaz1.NRows <> sigmaZ2.NRows Then
                MechanismList1.ErrorReport = "The lengths of the input matrices are not equal"
                MechanismList1.FatalError = True
            End If
            ' Five columns are allocated; the loop fills columns 2 to 4, one for each WorstCase
            ' selection.
            Dim ResultMatrix As New RealMatrix(sigmaz1.NRows, 5, "")
            ResultMatrix.DataType = ".complex"
            Dim SM1, SM2 As New ComplexMatrix(2, 2)
            Dim sigmaDeltaZ, SMT1, SMT2, SMT3 As New ComplexMatrix(2, 2)
            Dim sigmaZT As New ComplexMatrix(2, 2)
            sigmaZT.Element(1, 1) = toComplex(1, 0)
            sigmaZT.Element(2, 2) = toComplex(1, 0)
            ' The frequency column comes from the first input only; the second must share its rows,
            ' and after any of the errors above only this column is returned.
            ResultMatrix.Vector(1) = sigmaz1.Vector(1)
            If MechanismList1.FatalError Then Return ToArray(ResultMatrix)
            For I = 1 To sigmaz1.NRows
                SM1 = sigmaz1.SMatrix(I)
                SM2 = sigmaZ2.SMatrix(I)
                ' Selection 0 takes the maximum of all four sums, 1 the two sums built on one
                ' box's own diagonal difference, and 2 the two sums mixing the boxes' diagonals.
                ResultMatrix.Element(I, 2) = WorstCase(SM1, SM2, 0)
                ResultMatrix.Element(I, 3) = WorstCase(SM1, SM2, 1)
                ResultMatrix.Element(I, 4) = WorstCase(SM1, SM2, 2)
            Next

            Return ToArray(ResultMatrix)

        End Function

        ''' <summary>
        ''' Subtracting 1 from each diagonal of the T-matrix makes an identity T-matrix give all
        ''' zeros, so each sum is built from magnitudes of departures from identity. For example,
        ''' take T1-I with (1,1)=0.1, (2,2)=0, (2,1)=0.02 and (1,2)=0.03, and T2-I all zero. The
        ''' sums are then 0.15, 0.02, 0.12 and 0.02, so selections 0 and 1 return 0.15 and selection
        ''' 2 returns 0.12.
        ''' </summary>
        Private Function WorstCase(ByVal M1 As ComplexMatrix, ByVal M2 As ComplexMatrix, ByVal Selection As Integer) As Double
            Dim T1, T2 As New ComplexMatrix(2, 2)
            T1 = TFromS(M1)
            T1.Element(1, 1) = T1.Element(1, 1) - 1
            T1.Element(2, 2) = T1.Element(2, 2) - 1
            T2 = TFromS(M2)
            T2.Element(1, 1) = T2.Element(1, 1) - 1
            T2.Element(2, 2) = T2.Element(2, 2) - 1
            Dim T3(4) As Double
            T3(1) = Abs(T1.Element(1, 1) - T1.Element(2, 2)) + Abs(T1.Element(2, 1)) + Abs(T1.Element(1, 2)) + Abs(T2.Element(2, 1))
            T3(2) = Abs(T2.Element(1, 1) - T1.Element(2, 2)) + Abs(T1.Element(2, 1)) + Abs(T2.Element(2, 1))
            T3(3) = Abs(T1.Element(1, 1) - T2.Element(2, 2)) + Abs(T2.Element(2, 1)) + Abs(T1.Element(2, 1)) 'full reverse sato parameter
            T3(4) = Abs(T2.Element(1, 1) - T2.Element(2, 2)) + Abs(T2.Element(2, 1)) + Abs(T2.Element(1, 2)) + Abs(T1.Element(2, 1))
            ' Starting from 0 means a result of 0 only when every compared sum is 0, since
            ' magnitudes cannot be negative.
            WorstCase = 0
            Select Case Selection
                Case 1
                    If T3(1) > WorstCase Then WorstCase = T3(1)
                    If T3(4) > WorstCase Then WorstCase = T3(4)
                Case 2
                    If T3(2) > WorstCase Then WorstCase = T3(2)
                    If T3(3) > WorstCase Then WorstCase = T3(3)
                Case Else
                    If T3(1) > WorstCase Then WorstCase = T3(1)
                    If T3(2) > WorstCase Then WorstCase = T3(2)
                    If T3(3) > WorstCase Then WorstCase = T3(3)
                    If T3(4) > WorstCase Then WorstCase = T3(4)
            End Select
            WorstCase = WorstCase

        End Function
    End Class


    <Serializable()> Partial Class Post_SParamErrors
        Implements System.ICloneable
        ''' <summary>
        ''' Stored through setPullDownSelections, but no code in this class reads them.
        ''' </summary>
        Private myPullDownSelection1, myPullDownSelection2, myPullDownSelection3 As Integer

        Private myTextBoxContents As String = ""
        ''' <summary>
        ''' Same copy-by-serialization as in the comparison processor: the object is written to a
        ''' memory stream, rewound and read back.
        ''' </summary>
        Function Clone() As Object Implements ICloneable.Clone
            Dim ms As New MemoryStream
            With New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
                .Serialize(ms, Me)
                ms.Seek(0, System.IO.SeekOrigin.Begin)
                Return .Deserialize(ms)
            End With
        End Function

#Region "IO Framework Functions"
        ''' <summary>
        ''' All three selections start at -1, meaning no choice has been made.
        ''' </summary>
        Sub New()
            myPullDownSelection1 = -1
            myPullDownSelection2 = -1
            myPullDownSelection3 = -1
        End Sub

        ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return False
            End Get
        End Property
        ReadOnly Property getMultipleMeasurements() As String
            Get
                Return ""
            End Get
        End Property
        Public WriteOnly Property setTextBoxContents() As String
            Set(ByVal value As String)
                myTextBoxContents = value
            End Set
        End Property
        ReadOnly Property getTextBoxDescription() As String
            Get
                Return ""
            End Get
        End Property
        ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Return {False, False, False}
            End Get
        End Property
        ''' <summary>
        ''' Takes a single 2x2 scattering-parameter input.
        ''' </summary>
        ReadOnly Property getNameList() As String()
            Get
                Return {"Input 2x2 scattering parameters."}
            End Get
        End Property
        ReadOnly Property SetFileExtensions() As String()
            Get
                Return {".s2p", ".meas", ".meas_archive"}
            End Get
        End Property
        ReadOnly Property setFrequencyList() As Integer
            Get
                Return 0
            End Get
        End Property
        ReadOnly Property setTimeList() As Integer
            Get
                Return -1
            End Get
        End Property
        ReadOnly Property getPullDownList1() As String()
            Get
                Return Nothing
            End Get
        End Property
        ReadOnly Property getPullDownList2() As String()
            Get
                Return Nothing
            End Get
        End Property
        ReadOnly Property getPullDownList3() As String()
            Get
                Return Nothing
            End Get
        End Property
        WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal Selections As Integer())
                myPullDownSelection1 = Selections(0)
                myPullDownSelection2 = Selections(1)
                myPullDownSelection3 = Selections(2)
            End Set
        End Property
        ReadOnly Property getDescription() As String()
            Get
                Return {"This post processor creates a measurement with the uncertainties for the input scattering parameters. This allows you to look at the errors in models and cascades. The default frequency list is determined from the first input to the post processor.",
                        vbNullString,
                        "Written by LorraRex."}
            End Get
        End Property
        ''' <summary>
        ''' The output uses the same two-port extension as its input.
        ''' </summary>
        ReadOnly Property getResultExtension() As String
            Get
                Return ".s2p"
            End Get
        End Property
        ReadOnly Property getTitle() As String
            Get
                Return "Scattering-parameter uncertainties"
            End Get
        End Property
        ReadOnly Property setConditionLocations() As Integer()
            Get
                Return Nothing
            End Get
        End Property
        ReadOnly Property setConditionNameList() As String()
            Get
                Return Nothing
            End Get
        End Property
#End Region

    End Class

#End Region
#End Region
End Module
