' Three post-processors each turn measured inputs into result matrices through getRealMatrix.
' Post_CapacitanceFit derives a capacitance value at each frequency from one complex entry of a
' network file and a per-row complex value. It fits a weighted linear combination of frequency
' basis functions over a chosen frequency window and returns the constant coefficient as a
' variables matrix. Post_wnp_to_vi and Post_vi_to_w1p convert in opposite directions between wave
' parameters on a 50 ohm reference and time-domain voltage and current, each also reporting power
' in mW. Their property getters describe the input boxes, pull-down lists and outputs, and
' setPullDownSelections stores the choices that getRealMatrix later reads.
Imports Agilent.SA.Vsa

Imports Complex_Number_Class
Imports System.Math
Imports System.IO


Partial Public Module PostProcessorModule


#Region "Voltage Matching"


    Partial Public Class Post_CapacitanceFit
        Implements ICloneable







        ''' <summary>
        ''' MechValues is read by position: minimum and maximum fit frequency, a matrix of complex
        ''' per-row values, a capacitance estimate, the measured network file, and a weights file.
        ''' The method also leaves mMin, mMax and myFirstTime on the instance, and the next call
        ''' reads myFirstTime.
        ''' </summary>
        Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As MechanismList, _
                                  ByVal MultipleModelInput() As Object) As Object()

            Dim CResultMatrix1 As New RealMatrix(1, 1)

            ' frmin and freqmax are compared directly with column 1 of sFiles, so they must be in
            ' the same unit as that column. That column is scaled by 1e9 below, so it is in GHz.
            Dim frmin As Double = CDbl(MechValues(0).MechanismValue(MechanismList1))
            Dim freqmax As Double = CDbl(MechValues(1).MechanismValue(MechanismList1))
            ' dcData is indexed with the same row number f as sFiles, so it must have at least as
            ' many rows, in the same frequency order. Its columns 2 and 3 are the real and
            ' imaginary parts of zsd.
            Dim dcData As RealMatrix = MechValues(2).getsparams(MechanismList1)
            Dim capacitorestimate As Double = CDbl(MechValues(3).MechanismValue(MechanismList1))
            Dim sFiles As RealMatrix = MechValues(4).getSParams(MechanismList1)
            Dim sParamsDCFile As RealMatrix = MechValues(5).getSParams(MechanismList1)

            ' Port selects which formula below is used. MatrixRow is a column index, despite its
            ' name: the real part of ssd is read from it and the imaginary part from the next
            ' column.
            Dim Port As Integer = 0
            Dim Column As Integer
            Dim MatrixRow As Integer = 2
            ' Example: selection 4 uses the Port 2 formula on columns 6 and 7. Selection 1 uses
            ' Port 0 on columns 8 and 9 only for a .s2p file with at least 9 columns, and on
            ' columns 2 and 3 otherwise. Any value outside 1 to 5 keeps Port 0 on columns 2 and 3.
            Select Case Me.myPullDownSelection3
                Case 1
                    If sFiles.DataType = ".s2p" And Me.myPullDownSelection3 = 1 And sFiles.NCols >= 9 Then
                        MatrixRow = 8
                    End If
                Case 2
                    Port = 1
                    MatrixRow = 2
                Case 3
                    Port = 2
                    MatrixRow = 4
                Case 4
                    Port = 2
                    MatrixRow = 6
                Case 5
                    Port = 1
                    MatrixRow = 8
            End Select


            Dim contAns As New ComplexMatrix(1, 1)
            Dim numfnctns As Integer = 0
            Dim fvals As New ComplexMatrix(sFiles.NRows, 1)
            Dim lnfitFunc2 As New ComplexMatrix(sFiles.NRows, 1)
            Me.mMax = 0
            Me.mMin = 1

            For f = 1 To sFiles.NRows
                Dim zsd As New Complex(dcData.Element(f, 2), dcData.Element(f, 3))
                ' gamsd is j times 2πf, with f converted from GHz to Hz, divided by the speed of
                ' light in cm/s and multiplied by sqrt(zsd). This makes it a per-centimetre
                ' quantity, which matches the pF/cm axis of the plot.
                Dim gamsd As Complex = 2 * PI * sFiles.Element(f, 1) * 1000000000.0 / 29979245800.0 * toComplex(0.0, 1.0) * modComplexFunctions.Sqrt(zsd)

                'find capacitance
                

                Select Case Port
                    ' Each case divides gamsd by jω times capacitorestimate and then multiplies by
                    ' a different ratio built from ssd: (1+s)/(1−s), 2s/(1−s) or 2(1−s)/s. A
                    ' nonzero estimate and a nonzero frequency are needed for the division.
                    Case 0
                        Dim ssd As New Complex(sFiles.Element(f, MatrixRow), sFiles.Element(f, MatrixRow + 1))
                        fvals.Element(f, 1) = gamsd / toComplex(0.0, 2 * PI * sFiles.Element(f, 1) * 1000000000.0 * capacitorestimate) * (toComplexReal(1.0) + ssd) / (toComplexReal(1.0) - ssd)
                    Case 1
                        Dim ssd As New Complex(sFiles.Element(f, MatrixRow), sFiles.Element(f, MatrixRow + 1))
                        fvals.Element(f, 1) = 2 * gamsd / toComplex(0.0, 2 * PI * sFiles.Element(f, 1) * 1000000000.0 * capacitorestimate) * ssd / (toComplexReal(1.0) - ssd)
                    Case 2
                        Dim ssd As New Complex(sFiles.Element(f, MatrixRow), sFiles.Element(f, MatrixRow + 1))
                        fvals.Element(f, 1) = 2 * gamsd / toComplex(0.0, 2 * PI * sFiles.Element(f, 1) * 1000000000.0 * capacitorestimate) * (toComplexReal(1.0) - ssd) / ssd
                End Select

                ' Scaling by 1e12 puts the fitted data and the plotted curves in pico units. The
                ' output step later divides by the same factor.
                fvals.Element(f, 1) = fvals.Element(f, 1) * 1000000000000.0
                ' With ascending frequencies, mMax ends on the last row at or below freqmax. mMin
                ' ends on the last row strictly below frmin, so the window includes one point
                ' under frmin. For example, 1, 2, 3, 4, 5 GHz with frmin 2.5 and freqmax 4 gives
                ' rows 2 to 4. If no row is below frmin, mMin stays 1; if no row is at or below
                ' freqmax, mMax stays 0 and the window is refused below.
                If sFiles.Element(f, 1) <= freqmax Then Me.mMax = f
                If sFiles.Element(f, 1) < frmin Then Me.mMin = f
            Next
            ' The window is refused when frmin is above freqmax, or when every frequency is above
            ' freqmax. For example, with 1 to 5 GHz, frmin 4.5 and freqmax 3, mMax is 3 and mMin
            ' is 4. A single-point window, where mMin equals mMax, passes this check.
            If Me.mMin > Me.mMax Then
                MechanismList1.ErrorReport = "Max frequency must be greater than min frequency."
                MechanismList1.FatalError = True
                ' On this error the raw network file is returned in place of the variables matrix,
                ' and FatalError marks the run as failed.
                Return ToArray(sFiles)
            End If


            ' myPullDownSelection1 chooses the basis functions of frequency in GHz, and mOrder is
            ' their count. The first column is the constant 1 in every case except 9, so
            ' contAns(1) is normally the fit's value at zero frequency. contAns holds mOrder plus
            ' myNumberFitFunctions coefficients.
            Dim mOrder As Integer
            Select Case Me.myPullDownSelection1
                Case 1
                    mOrder = 1
                    contAns.ReDimension(mOrder + Me.myNumberFitFunctions, 1)
                    lnfitFunc2.ReDimension(sFiles.NRows, mOrder)
                    For i = 1 To fvals.NRows
                        Dim realfreq As Double = sFiles.Element(i, 1)
                        lnfitFunc2.Element(i, 1) = toComplex(1.0, 0.0)
                    Next

                Case 2
                    mOrder = 2
                    contAns.ReDimension(mOrder + Me.myNumberFitFunctions, 1)
                    lnfitFunc2.ReDimension(sFiles.NRows, mOrder)
                    For i = 1 To fvals.NRows
                        Dim realfreq As Double = sFiles.Element(i, 1)
                        lnfitFunc2.Element(i, 1) = toComplex(1.0, 0.0)
                        lnfitFunc2.Element(i, 2) = toComplex(Math.Sqrt(realfreq), 0.0)
                    Next

                Case 3
                    mOrder = 2
                    contAns.ReDimension(mOrder + Me.myNumberFitFunctions, 1)
                    lnfitFunc2.ReDimension(sFiles.NRows, mOrder)
                    For i = 1 To fvals.NRows
                        Dim realfreq As Double = sFiles.Element(i, 1)
                        lnfitFunc2.Element(i, 1) = toComplex(1.0, 0.0)
                        lnfitFunc2.Element(i, 2) = toComplex(realfreq, 0.0)
                    Next

                Case 4
                    mOrder = 3
                    contAns.ReDimension(mOrder + Me.myNumberFitFunctions, 1)
                    lnfitFunc2.ReDimension(sFiles.NRows, mOrder)
                    For i = 1 To fvals.NRows
                        Dim realfreq As Double = sFiles.Element(i, 1)
                        lnfitFunc2.Element(i, 1) = toComplex(1.0, 0.0)
                        lnfitFunc2.Element(i, 2) = toComplex(Math.Sqrt(realfreq), 0.0)
                        lnfitFunc2.Element(i, 3) = toComplex(realfreq, 0.0)

                    Next

                Case 5
                    mOrder = 2
                    contAns.ReDimension(mOrder + Me.myNumberFitFunctions, 1)
                    lnfitFunc2.ReDimension(sFiles.NRows, mOrder)
                    For i = 1 To fvals.NRows
                        Dim realfreq As Double = sFiles.Element(i, 1)
                        lnfitFunc2.Element(i, 1) = toComplex(1.0, 0.0)
                        lnfitFunc2.Element(i, 2) = toComplex(realfreq * realfreq, 0.0)
                    Next
                Case -1, 0, 6 ' standard curve fitting
                    mOrder = 3
                    contAns.ReDimension(mOrder + Me.myNumberFitFunctions, 1)
                    lnfitFunc2.ReDimension(sFiles.NRows, mOrder)
                    For i = 1 To fvals.NRows
                        Dim realfreq As Double = sFiles.Element(i, 1)
                        lnfitFunc2.Element(i, 1) = toComplex(1.0, 0.0)
                        lnfitFunc2.Element(i, 2) = toComplex(realfreq, 0.0)
                        lnfitFunc2.Element(i, 3) = toComplex(realfreq * realfreq, 0.0)
                    Next

                Case 7
                    mOrder = 4
                    contAns.ReDimension(mOrder + Me.myNumberFitFunctions, 1)
                    lnfitFunc2.ReDimension(sFiles.NRows, mOrder)
                    For i = 1 To fvals.NRows
                        Dim realfreq As Double = sFiles.Element(i, 1)
                        lnfitFunc2.Element(i, 1) = toComplex(1.0, 0.0)
                        lnfitFunc2.Element(i, 2) = toComplex(realfreq, 0.0)
                        lnfitFunc2.Element(i, 3) = toComplex(realfreq * realfreq, 0.0)
                        lnfitFunc2.Element(i, 4) = toComplex(realfreq * realfreq * realfreq, 0.0)
                    Next

                Case 8
                    mOrder = 5
                    contAns.ReDimension(mOrder + Me.myNumberFitFunctions, 1)
                    lnfitFunc2.ReDimension(sFiles.NRows, mOrder)
                    For i = 1 To fvals.NRows
                        Dim realfreq As Double = sFiles.Element(i, 1)
                        lnfitFunc2.Element(i, 1) = toComplex(1.0, 0.0)
                        lnfitFunc2.Element(i, 2) = toComplex(Math.Sqrt(realfreq), 0.0)
                        lnfitFunc2.Element(i, 3) = toComplex(realfreq, 0.0)
                        lnfitFunc2.Element(i, 4) = toComplex(realfreq * realfreq, 0.0)
                        lnfitFunc2.Element(i, 5) = toComplex(realfreq * realfreq * realfreq, 0.0)
                    Next

                ' This basis is 1/f through 1/f⁴ with no constant column, so contAns(1) here is
                ' the 1/f coefficient. Every frequency in the file must be nonzero.
                Case 9
                    mOrder = 4
                    contAns.ReDimension(mOrder + Me.myNumberFitFunctions, 1)
                    lnfitFunc2.ReDimension(sFiles.NRows, mOrder)
                    For i = 1 To fvals.NRows
                        Dim realfreq As Double = sFiles.Element(i, 1)
                        lnfitFunc2.Element(i, 1) = toComplex(1.0 / realfreq, 0.0)
                        lnfitFunc2.Element(i, 2) = toComplex(1.0 / (realfreq * realfreq), 0.0)
                        lnfitFunc2.Element(i, 3) = toComplex(1.0 / (realfreq * realfreq * realfreq), 0.0)
                        lnfitFunc2.Element(i, 4) = toComplex(1.0 / (realfreq * realfreq * realfreq * realfreq), 0.0)
                    Next
            End Select


            ' The window copies rows mMin through mMax. With the example in the loop above, rows 2
            ' to 4 give three rows, and window row d maps to file row d + mMin − 1.
            Dim fvals2 As New RealMatrix(Me.mMax - Me.mMin + 1, 1)
            Dim contAns2 As New ComplexMatrix(Me.mMax - Me.mMin + 1, 1)
            Dim lnfitFunc3 As New ComplexMatrix(Me.mMax - Me.mMin + 1, mOrder)
            ' Column 1 of the weights is never filled. Only columns 2 and 3 are copied from
            ' sParamsDCFile, whose rows must line up with sFiles.
            Dim sParameterWeights As New RealMatrix(Me.mMax - Me.mMin + 1, 3)
            Dim output3 As New RealMatrix(fvals.NRows, 1)

            Dim useOnes As Boolean = True
            For d = 1 To contAns2.NRows
                contAns2.Element(d, 1) = fvals.Element(d + Me.mMin - 1, 1)
                fvals2.Element(d, 1) = sFiles.Element(d + Me.mMin - 1, 1)
                For c1 = 1 To mOrder
                    lnfitFunc3.Element(d, c1) = lnfitFunc2.Element(d + Me.mMin - 1, c1)
                Next
                For c = 2 To 3
                    sParameterWeights.Element(d, c) = sParamsDCFile.Element(d + Me.mMin - 1, c)

                    ' useOnes stays True only when no weight in columns 2 and 3 is positive. In
                    ' that case column 2 is then set to 1 for all rows.
                    If sParameterWeights.Element(d, c) > 0.0 Then
                        useOnes = False
                    End If

                Next
            Next
            ' When every copied weight is zero or negative, column 2 becomes 1 for all rows, so
            ' every window point gets the same weight. The notice is set only on the first pass
            ' and does not set FatalError, so the fit still runs.
            If useOnes Then
                For k = 1 To sParameterWeights.NRows
                    sParameterWeights.Element(k, 2) = 1.0
                Next
                If Me.myFirstTime Then
                    MechanismList1.ErrorReport = "Weights were equal to zero! Reset to one."
                End If
            End If

            ' LinearFit receives the coefficient vector together with the windowed measurements,
            ' basis and weights. Every step after it reads contAns as the fitted coefficients.
            LinearFit(contAns, contAns2, lnfitFunc3, sParameterWeights)

            'switch back to control and load function
            Dim resLinF As New ComplexMatrix(sFiles.NRows, 1)
            ' The product assignments replace the matrices just allocated. resLinF evaluates the
            ' fit at every file frequency, and resLinF2_1 evaluates it only inside the window.
            resLinF = lnfitFunc2 * contAns
            Dim resLinF2_1 As New ComplexMatrix(fvals2.NRows, 1)
            resLinF2_1 = lnfitFunc3 * contAns

            ' The plot appears only while myFirstTime is set, and that flag is cleared after this
            ' block. Each instance therefore shows it once.
            If Me.myFirstTime Then
                Dim mMinFrequency As Double = 0.0
                Dim mMaxFrequency As Double = 0.0

                ' Both axis values stay 0 unless the first frequency is below 10. In that case the
                ' lower value becomes the last frequency, and the upper value becomes 10 only when
                ' that last frequency is exactly 110.
                If sFiles.Element(1, 1) < 10 Then
                    mMinFrequency = sFiles.Element(sFiles.NRows, 1)
                End If

                If mMinFrequency = 110.0 Then
                    mMaxFrequency = 10.0
                End If

                Dim myCapacitanceFitPlot As New Plot("Frequency (GHz)", "Capacitance (pF/cm)", "Capacitance estimate from load", False, mMinFrequency, mMaxFrequency)


                ' Only the real parts of the complex fit and of the measurement are plotted.
                Dim temp_vector As New RealMatrix(resLinF.NRows, 1)
                temp_vector = resLinF.VectorRealPart(1)
                myCapacitanceFitPlot.AddCurve(sFiles.Vector(1), temp_vector, "Fit over all frequencies", -1, -1, True, True)
                temp_vector = resLinF2_1.VectorRealPart(1)
                myCapacitanceFitPlot.AddCurve(fvals2, temp_vector, "Fit over data used in fit", -1, -1, False, True)
                temp_vector = fvals.VectorRealPart(1)
                myCapacitanceFitPlot.AddCurve(sFiles.Vector(1), temp_vector, "Measurement", -1, -1, False, True)

                myCapacitanceFitPlot.Show()
            End If


            ' Clearing the flag here also stops later calls from repeating the zero-weight notice.
            Me.myFirstTime = False


            ' Both rows of the variables matrix carry the same number: the real part of the first
            ' coefficient, divided by 1e12 and multiplied by 100. Example: a coefficient of 1.2 in
            ' pF/cm gives 1.2e-12 F/cm, and multiplying by 100 gives 1.2e-10 F/m.
            Dim output(0) As Object
            Dim sParameters As New RealMatrix(2, 2, ".variables")
            sParameters.Element(1, 1) = 1.0
            sParameters.Element(1, 2) = contAns.Element(1, 1).Re * 100 / 1000000000000.0
            sParameters.Element(2, 1) = 2.0
            sParameters.Element(2, 2) = contAns.Element(1, 1).Re * 100 / 1000000000000.0

            output(0) = sParameters

            Return output

        End Function


    End Class

#End Region

#Region "Currents Vector"
    ''' <summary>
    ''' Converts one drive and port pair of a wave-parameter file into voltage, current and
    ''' incident-wave waveforms in time, plus power at each frequency. It uses a 50 ohm reference.
    ''' </summary>
    <Serializable()> Public Class Post_wnp_to_vi
        Implements ICloneable

        ''' <summary>
        ''' The selections start at −1 until setPullDownSelections stores zero-based list indices.
        ''' getRealMatrix clamps −1 to 0 after its port checks, so unset lists mean drive and port
        ''' 1.
        ''' </summary>
        Private myPullDownSelection1 As Integer = -1
        Private myPullDownSelection2 As Integer = -1
        Private myPullDownSelection3 As Integer = -1
        Private myTextBoxContents As String = ""

        ''' <summary>
        ''' MemberwiseClone is enough here because every field is an Integer or a String. The copy
        ''' therefore shares no mutable state with the original.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function
        ''' <summary>
        ''' The wave-parameter file comes from MultipleModelInput(0), not from MechValues. The
        ''' output times and frequencies come from the mechanism list.
        ''' </summary>
        Function getRealMatrix(ByVal MechValues() As Object, _
                ByVal MechanismList1 As MechanismList, ByVal MultipleModelInput() As Object) As Object()

            Dim times, values As New RealMatrix(MechanismList1.TimeList.NRows, 1)
            times.Fill(MechanismList1.TimeList)
            Dim Frequency As New RealMatrix(MechanismList1.FrequencyList.NRows, 1)
            Dim inputwave1 As New ComplexMatrix(MechanismList1.FrequencyList.NRows, 1)
            Dim inputwave2 As New ComplexMatrix(MechanismList1.FrequencyList.NRows, 1)
            Dim sParams As New RealMatrix(MechanismList1.FrequencyList.NRows, 1)
            Frequency.Fill(MechanismList1.FrequencyList)
            sParams = MultipleModelInput(0).getSParams(MechanismList1)

            Dim NPorts As Integer = sParams.NPorts
            Dim NDrive As Integer = sParams.NDrive



            ' All four labelled outputs are created before any check, so every early error return
            ' still hands back four matrices in the order of GetOutputNames.
            Dim myOutput(3) As Object

            Dim voltage As New RealMatrix(MechanismList1.TimeList.NRows, 3, ".voltage")
            Dim current As New RealMatrix(MechanismList1.TimeList.NRows, 3, ".current")
            Dim waveform As New RealMatrix(MechanismList1.TimeList.NRows, 3, ".waveform")
            Dim powerV As New RealMatrix(Frequency.NRows, 3, ".power")

            myOutput(0) = voltage
            myOutput(1) = current
            myOutput(2) = waveform
            myOutput(3) = powerV

            If NPorts <= 0 Then
                MechanismList1.ErrorReport = "Number of ports in data = 0! Check file types."
                MechanismList1.FatalError = True
                Return myOutput
            ElseIf NDrive <= Me.myPullDownSelection1 Then
                MechanismList1.ErrorReport = "Drive port number larger than number of ports in data!"
                MechanismList1.FatalError = True
                Return myOutput
            ElseIf NPorts <= Me.myPullDownSelection2 Then
                MechanismList1.ErrorReport = "Port number larger than number of ports in data!"
                MechanismList1.FatalError = True
                Return myOutput
            End If

            If Me.myPullDownSelection1 < 0 Then Me.myPullDownSelection1 = 0
            If Me.myPullDownSelection2 < 0 Then Me.myPullDownSelection2 = 0

            ' Column 1 is frequency, and each drive port owns a block of 4·NPorts columns. Within
            ' a block, each observed port has four columns: a real, a imaginary, b real, b
            ' imaginary. Example: NPorts 2, drive on port 2, port 1 gives 2 + 0 + 8 = 10, so
            ' columns 10 to 13 are read.
            Dim columnnumber As Integer = 2 + 4 * Me.myPullDownSelection2 + 4 * NPorts * Me.myPullDownSelection1

            inputwave1 = sParams.Vector(columnnumber) + toComplex(0.0, 1.0) * sParams.Vector(columnnumber + 1)
            inputwave2 = sParams.Vector(columnnumber + 2) + toComplex(0.0, 1.0) * sParams.Vector(columnnumber + 3)

            ' Voltage is a + b. Current is 0.02·(a − b), which is (a − b)/50 on the 50 ohm
            ' reference. The waveform output is a alone.
            VoltageWavesToFixedTime(times, values, Frequency, inputwave1 + inputwave2)
            voltage.Vector(1) = times
            voltage.Vector(2) = values

            VoltageWavesToFixedTime(times, values, Frequency, 0.02 * (inputwave1 - inputwave2))
            current.Vector(1) = times
            current.Vector(2) = values
            ' The second choice in list 3, current out of the DUT, negates the current samples.
            ' The power below is negated in the same way.
            If Me.myPullDownSelection3 > 0 Then current.Vector(2) = -values

            VoltageWavesToFixedTime(times, values, Frequency, inputwave1)
            waveform.Vector(1) = times
            waveform.Vector(2) = values

            powerV.Vector(1) = Frequency
            For i = 1 To Frequency.NRows
                ' |a·a| equals |a|². The factor 10 is 1000/(2·50), which gives mW for
                ' peak-amplitude phasors on 50 ohms. A DC term has no sinusoidal one-half average,
                ' so the value is doubled at zero frequency.
                powerV.Element(i, 2) = 10.0 * (modComplexFunctions.Abs(inputwave1.Element(i, 1) * inputwave1.Element(i, 1)) _
                                            - modComplexFunctions.Abs(inputwave2.Element(i, 1) * inputwave2.Element(i, 1)))

                If Frequency.Element(i, 1) = 0.0 Then
                    powerV.Element(i, 2) = 2.0 * powerV.Element(i, 2)
                End If

                If Me.myPullDownSelection3 > 0 Then powerV.Element(i, 2) = -powerV.Element(i, 2)
            Next

            Return myOutput
        End Function
        Public Sub New()

        End Sub
        ''' <summary>
        ''' The property getters below are fixed descriptions. They read no state except what
        ''' setTextBoxContents and setPullDownSelections store.
        ''' </summary>
        Public ReadOnly Property getAllMultipleMeasurementsAtOnce As Boolean
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property getMultipleMeasurements As String
            Get
                Return "Input wave-parameter files (.wnp)"
            End Get
        End Property

        Public ReadOnly Property getTextBoxDescription As String
            Get
                Return ""
            End Get
        End Property

        Public WriteOnly Property setTextBoxContents As String
            Set(ByVal value As String)
                myTextBoxContents = value
            End Set
        End Property

        Public ReadOnly Property getResetOnPullDownSelect As Boolean()
            Get
                Return {False, False, False}
            End Get
        End Property

        Public ReadOnly Property getNameList As String()
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' The accepted extensions cover wave files of one to four ports, plus .meas.
        ''' </summary>
        Public ReadOnly Property SetFileExtensions() As String()
            Get
                Return {".meas", ".w1p", ".w2p", ".w3p", ".w4p"}
            End Get
        End Property

        Public ReadOnly Property setFrequencyList As Integer
            Get
                Return -2
            End Get
        End Property

        Public ReadOnly Property setTimeList As Integer
            Get
                Return -1
            End Get
        End Property

        ''' <summary>
        ''' The order of these entries gives the zero-based index that the drive-port checks and the
        ''' column formula use.
        ''' </summary>
        Public ReadOnly Property getPullDownList1 As String()
            Get
                Return {"Drive on port 1", "Drive on port 2", "Drive on port 3", "Drive on port 4"}
            End Get
        End Property

        Public ReadOnly Property getPullDownList2 As String()
            Get
                Return {"Find voltage and current on port 1", "Find voltage and current on port 2", _
                        "Find voltage and current on port 3", "Find voltage and current on port 4"}
            End Get
        End Property

        Public ReadOnly Property getPullDownList3 As String()
            Get
                Return {"Current defined as going into DUT", "Current defined as going out of DUT"}
            End Get
        End Property

        ''' <summary>
        ''' The array must have at least three entries. They are stored as drive port, observed port
        ''' and current direction.
        ''' </summary>
        Public WriteOnly Property setPullDownSelections As Integer()
            Set(ByVal value As Integer())
                Me.myPullDownSelection1 = value(0)
                Me.myPullDownSelection2 = value(1)
                Me.myPullDownSelection3 = value(2)
            End Set
        End Property

        Public ReadOnly Property getDescription As String()
            Get
                Return {"This post processor calculates temporal voltages and currents from power-and-phase-normalized wave parameters. " + _
                        "A file with the power transfered across the reference plane in mW is generated at well.", _
                        "The module also calcuates a waveform file containing the voltage carried by the a wave alone. This is calculated because it may " + _
                        "correspond to the voltage the device will delivered to a 50 ohm load, or to a reciever measurement, depending on the circumstances.", _
                        "The desired output times MUST be set with the pull-down " + _
                        "list 'Run>Set output times (or frequencies)'. The default frequency list is determined from the input wave parameters.", _
                         "Written by Jordan Avery."}
            End Get
        End Property

        Public ReadOnly Property getResultExtension As String
            Get
                Return ".waveform"
            End Get
        End Property

        Public ReadOnly Property getTitle As String
            Get
                Return "Voltage, current and power from .wnp file"
            End Get
        End Property

        Public ReadOnly Property setConditionLocations As Integer()
            Get
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property setConditionNameList As String()
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' The names follow the order of myOutput: voltage, current, waveform, power.
        ''' </summary>
        Public ReadOnly Property GetOutputNames As String()
            Get
                Return {"\Voltage", "\Current", "\Waveform", "\Power"}
            End Get
        End Property


    End Class
#End Region

#Region "Power and Phase Normalized Waves"
    <Serializable()> Partial Public Class Post_vi_to_w1p
        Implements ICloneable

        ''' <summary>
        ''' Only myPullDownSelection1 is read by getRealMatrix. The other two are stored but, like
        ''' the text box, never used here.
        ''' </summary>
        Private myPullDownSelection1 As Integer = -1
        Private myPullDownSelection2 As Integer = -1
        Private myPullDownSelection3 As Integer = -1
        Private myTextBoxContents As String = ""

        ''' <summary>
        ''' The class is cloned through a full binary serialization round trip. This gives a deep
        ''' copy, but it requires the class and every field to stay serializable.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim ms As New MemoryStream
            Dim bf As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter

            bf.Serialize(ms, Me)
            ms.Seek(0, System.IO.SeekOrigin.Begin)


            Return bf.Deserialize(ms)
        End Function

        ''' <summary>
        ''' The inverse of Post_wnp_to_vi. The voltage and current waveforms become one-sided voltage waves at the
        ''' output frequencies (VoltageTimesToVoltageWaves), split into the waves of the 50 ohm reference,
        ''' a = (V + 50 I)/2 and b = (V - 50 I)/2, written as a .w1p, with the power carried across the reference
        ''' plane in mW, 10·(|a|² − |b|²) (doubled at DC), as Post_wnp_to_vi computes it. A .waveform in the first
        ''' box is the voltage into a 50 ohm load, I = V/50, and the second box is not read.
        ''' </summary>
        Function getRealMatrix(ByVal MechValues() As Object, _
                ByVal MechanismList1 As MechanismList, ByVal MultipleModelInput() As Object) As Object()

            Dim Frequency As New RealMatrix(MechanismList1.FrequencyList.NRows, 1)
            Frequency.Fill(MechanismList1.FrequencyList)
            Dim Waves As New RealMatrix(Frequency.NRows, 5, ".w1p")
            Dim powerV As New RealMatrix(Frequency.NRows, 3, ".power")
            Dim myOutput() As Object = {Waves, powerV}

            ' The first box supplies time in column 1 and voltage in column 2.
            ' VoltageTimesToVoltageWaves fills Voltage at each output frequency.
            Dim VoltageFile As RealMatrix = MechValues(0).getSParams(MechanismList1)
            Dim Voltage As New ComplexMatrix(Frequency.NRows, 1)
            VoltageTimesToVoltageWaves(VoltageFile.Vector(1), VoltageFile.Vector(2), Frequency, Voltage)
            Dim Current As New ComplexMatrix(Frequency.NRows, 1)
            ' "_binary" is removed and the result is lowercased before comparing, so a binary
            ' .waveform file is treated the same as a text one. A .voltage file falls through to
            ' reading the current box.
            If VoltageFile.DataType.Replace("_binary", "").ToLower = ".waveform" Then
                ' 0.02 is 1/50, the current of the voltage into a 50 ohm load. In this branch the
                ' direction choice is not applied to the current.
                Current = 0.02 * Voltage
            Else
                Dim CurrentFile As RealMatrix = MechValues(1).getSParams(MechanismList1)
                VoltageTimesToVoltageWaves(CurrentFile.Vector(1), CurrentFile.Vector(2), Frequency, Current)
                ' The second choice ("out of DUT") flips the sign of the current.
                If Me.myPullDownSelection1 > 0 Then Current = -Current
            End If

            Dim a As ComplexMatrix = 0.5 * (Voltage + 50.0 * Current)
            Dim b As ComplexMatrix = 0.5 * (Voltage - 50.0 * Current)
            Waves.Vector(1) = Frequency
            powerV.Vector(1) = Frequency
            ' The columns are frequency, a real, a imaginary, b real and b imaginary.
            ' Post_wnp_to_vi with one port and both selections 0 reads exactly columns 2 to 5.
            For i As Integer = 1 To Frequency.NRows
                Waves.Element(i, 2) = a.Re(i, 1)
                Waves.Element(i, 3) = a.Im(i, 1)
                Waves.Element(i, 4) = b.Re(i, 1)
                Waves.Element(i, 5) = b.Im(i, 1)
                ' Abs squared gives the same |a|² as Post_wnp_to_vi's |a·a|, so the two classes
                ' report matching power for the same waves.
                powerV.Element(i, 2) = 10.0 * (modComplexFunctions.Abs(a.Element(i, 1)) ^ 2 - modComplexFunctions.Abs(b.Element(i, 1)) ^ 2)
                If Frequency.Element(i, 1) = 0.0 Then powerV.Element(i, 2) = 2.0 * powerV.Element(i, 2)
                ' As in Post_wnp_to_vi, the power takes the direction the current is defined in.
                If Me.myPullDownSelection1 > 0 Then powerV.Element(i, 2) = -powerV.Element(i, 2)
            Next

            Return myOutput
        End Function

        Public Sub New()

        End Sub
        Public ReadOnly Property getAllMultipleMeasurementsAtOnce As Boolean
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property getMultipleMeasurements As String
            Get
                Return ""
            End Get
        End Property

        Public ReadOnly Property getTextBoxDescription As String
            Get
                Return ""
            End Get
        End Property

        Public WriteOnly Property setTextBoxContents As String
            Set(ByVal value As String)
                myTextBoxContents = value
            End Set
        End Property

        Public ReadOnly Property getResetOnPullDownSelect As Boolean()
            Get
                Return {False, False, False}
            End Get
        End Property

        ''' <summary>
        ''' The two names follow the order of MechValues(0) and MechValues(1) in getRealMatrix.
        ''' </summary>
        Public ReadOnly Property getNameList As String()
            Get
                Return {"Voltage waveform (.voltage or .waveform)", "Current waveform (.current)"}
            End Get
        End Property

        Public ReadOnly Property SetFileExtensions() As String()
            Get
                Return {".meas", ".voltage", ".current", ".waveform"}
            End Get
        End Property

        Public ReadOnly Property setFrequencyList As Integer
            Get
                Return 0
            End Get
        End Property

        Public ReadOnly Property setTimeList As Integer
            Get
                Return -1
            End Get
        End Property

        ''' <summary>
        ''' This is the only list this class offers. Its index 1 turns on the sign flips for current
        ''' and power.
        ''' </summary>
        Public ReadOnly Property getPullDownList1 As String()
            Get
                Return {"Current defined as going into DUT", "Current defined as going out of DUT"}
            End Get
        End Property

        Public ReadOnly Property getPullDownList2 As String()
            Get
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property getPullDownList3 As String()
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Lists 2 and 3 return Nothing, yet the setter still reads value(1) and value(2), so the
        ''' array passed in must have three entries.
        ''' </summary>
        Public WriteOnly Property setPullDownSelections As Integer()
            Set(ByVal value As Integer())
                Me.myPullDownSelection1 = value(0)
                Me.myPullDownSelection2 = value(1)
                Me.myPullDownSelection3 = value(2)
            End Set
        End Property

        Public ReadOnly Property getDescription As String()
            Get
                Return {"This post processor calculates a .w1p file from temporal voltages and currents. The module also calculates the power transmited across the reference plane.", _
                        "If you put a .waveform file into the first box, the module will get the " + _
                        "voltage from the .waveform file and generate a corresponding current into a 50 ohm load.", _
                        "The desired output frequencies MUST be set with the pull-down list 'Run>Set output times (or frequencies)'. " + _
                        "The default time list is determined from the voltage.", "Written by Jordan Avery."}
            End Get
        End Property

        Public ReadOnly Property getResultExtension As String
            Get
                Return ".waveform"
            End Get
        End Property

        Public ReadOnly Property getTitle As String
            Get
                Return "Wave file (.w1p) from voltage and current"
            End Get
        End Property

        Public ReadOnly Property setConditionLocations As Integer()
            Get
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property setConditionNameList As String()
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' The names follow the order of myOutput: the .w1p waves first, then the power.
        ''' </summary>
        Public ReadOnly Property GetOutputNames As String()
            Get
                Return {"\Waves", "\Power"}
            End Get
        End Property

       
    End Class
#End Region





End Module
