' Computes the characteristic impedance of a rectangular waveguide from a measured complex
' effective dielectric constant and returns three matrices. The first is the impedance computed
' directly from the measurement. The second is computed from a version fitted over a user-chosen
' frequency window by ModelModule.SmoothRWGAlpha. The third holds the phase of both, in degrees.
' getRealMatrix reads the inputs, locates the window, copies it out for the fit and picks a
' normalization factor. It then calls ModelModule.CalculateRWGImpedance twice per frequency.
Imports System.Math
Imports Agilent.SA.Vsa
Imports Agilent.SA.Vsa.SequenceCall
Imports Agilent.SA.Vsa.VariableControl
Imports Agilent.SA.Vsa.FunctionDef
Imports Microsoft.VisualBasic
Partial Public Module PostProcessorModule




    <Serializable()> Public Class Post_RWBImpedance_withEpsEff
        Implements System.ICloneable

        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function

        ''' <summary>
        ''' The selections default to -1. getRealMatrix treats -1 like 0 for pull-down 1.
        ''' </summary>
        Private myPullDownSelection1 As Integer = -1
        Private myPullDownSelection2 As Integer = -1
        Private myPullDownSelection3 As Integer = -1
        Private myTextBoxContents As String = ""

        Public ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property setFrequencyList() As Integer
            Get
                Return 2
            End Get
        End Property

        Public ReadOnly Property setTimeList() As Integer
            Get
                Return -1
            End Get
        End Property

        Public ReadOnly Property getMultipleMeasurements() As String
            Get
                Return ""
            End Get
        End Property

        Public ReadOnly Property getTextBoxDescription() As String
            Get
                Return ""
            End Get
        End Property

        Public WriteOnly Property setTextBoxContents() As String
            Set(ByVal value As String)
                myTextBoxContents = value
            End Set
        End Property

        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Return {False, False, False}
            End Get
        End Property

        ''' <summary>
        ''' The order of these names matches the order getRealMatrix reads them: MechValues(0) width
        ''' a, (1) height b, (2) effective dielectric constant, (3) minimum fit frequency, (4)
        ''' maximum fit frequency.
        ''' </summary>
        Public ReadOnly Property getNameList() As String()
            Get
                Return {"Waveguide width a", "Waveguide height b", "Measured effective dielectric constant (.meas or .complex)", "Minimum fit frequency (.parameter, GHz)", "Maximum fit frequency (.parameter, GHz)"}
            End Get
        End Property

        Public ReadOnly Property SetFileExtensions() As String()
            Get
                SetFileExtensions = {".meas", ".meas", ".parameter", ".meas", ".sumofparameters", ".complex", ".meas_archive", ".sumofparameters_archive"}
            End Get
        End Property

        ''' <summary>
        ''' Index 0 (or no selection) makes getRealMatrix scale the impedance by a/(4b). Index 1
        ''' leaves it unscaled.
        ''' </summary>
        Public ReadOnly Property getPullDownList1() As String()
            Get
                Return {"Wave impedance Z_h", "Power-voltage normalization 4(b/a)Z_h"}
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
        Public WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal value As Integer())
                myPullDownSelection1 = value(0)
                myPullDownSelection2 = value(1)
                myPullDownSelection3 = value(2)
            End Set
        End Property
        Public ReadOnly Property getDescription() As String()
            Get
                Return {"This post processor calculates the characteristic impedance of RWG. The post processor uses the measured effective dielectric constant to account for metal losses, and gives a result calculated directly from the measurements and a result calculated from a fit of alpha to the measured loss.", Nothing, "Written by Sam Rivers."}
            End Get
        End Property

        Public ReadOnly Property getResultExtension() As String
            Get
                Return ".complex"
            End Get
        End Property

        Public ReadOnly Property getTitle() As String
            Get
                Dim title As String
                title = "Estimate RWG impedance from Eps Eff"
                getTitle = title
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
        ''' The three names match, in order, the three matrices returned by getRealMatrix: from
        ''' measurement, from the fit, and phase.
        ''' </summary>
        Public ReadOnly Property GetOutputNames() As String()
            Get
                Return {"\Z0FromMeas", "\Z0WithAlphaFit", "\Z0Phase"}
            End Get
        End Property

        ''' <summary>
        ''' Returns a three-element object array on success. On a column-count or frequency-window
        ''' error, it sets ErrorReport and returns the effective dielectric constant data instead.
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As Complex_Number_Class.MechanismList, ByVal MultipleModelInput() As Object) As Object()
            Dim a As Double, b As Double


            a = CDbl(MechValues(0).MechanismValue(MechanismList1))
            b = CDbl(MechValues(1).MechanismValue(MechanismList1))

            Dim EffectiveDielectricConstantWithPhase As New Complex_Number_Class.RealMatrix(MechanismList1.FrequencyList.NRows, 3, ".complex")
            EffectiveDielectricConstantWithPhase = DirectCast(MechValues(2).getSParams(MechanismList1), Complex_Number_Class.RealMatrix)

            If EffectiveDielectricConstantWithPhase.NCols <> 3 Then
                MechanismList1.ErrorReport = "The effective dielctric constant does not have three columns."
                Return toArray(EffectiveDielectricConstantWithPhase)
            End If

            ' minFreq and maxFreq are compared directly against column 1 of the effective
            ' dielectric constant data, with no unit conversion.
            Dim minFreq As Double = CDbl(MechValues(3).MechanismValue(MechanismList1))
            Dim minFreqIndex As Integer = 1
            Dim maxFreq As Double = CDbl(MechValues(4).MechanismValue(MechanismList1))
            Dim maxFreqIndex As Integer = 0

            ' Each index ends at the last row whose frequency is at or below the limit, which
            ' assumes frequencies ascend. For example, with rows 1, 2, 3, 4, 5, minFreq 2.5 and
            ' maxFreq 4, minFreqIndex is 2 and maxFreqIndex is 4, so the window begins one point
            ' below minFreq. A minFreq below every row keeps minFreqIndex at 1.
            For n = 1 To EffectiveDielectricConstantWithPhase.NRows
                If EffectiveDielectricConstantWithPhase.Element(n, 1) <= minFreq Then
                    minFreqIndex = n
                End If
                If EffectiveDielectricConstantWithPhase.Element(n, 1) <= maxFreq Then
                    maxFreqIndex = n
                End If
            Next

            ' A maxFreq below every row leaves maxFreqIndex at 0, so it also reaches this
            ' error.
            If minFreqIndex > maxFreqIndex Then
                MechanismList1.ErrorReport = "Max frequency must be greater than min frequency."
                Return toArray(EffectiveDielectricConstantWithPhase)
            End If

            Dim fitIndex = 1
            ' Inclusive window length. In the example above this is 1 + 4 - 2 = 3 rows.
            Dim fitSize = 1 + maxFreqIndex - minFreqIndex
            Dim dataForFit As New Complex_Number_Class.RealMatrix(fitSize, 3, "")
            ' Copies frequency, real and imaginary columns of the window into rows 1 to fitSize of
            ' dataForFit.
            For n = minFreqIndex To maxFreqIndex
                dataForFit.Element(fitIndex, 1) = EffectiveDielectricConstantWithPhase.Element(n, 1)
                dataForFit.Element(fitIndex, 2) = EffectiveDielectricConstantWithPhase.Element(n, 2)
                dataForFit.Element(fitIndex, 3) = EffectiveDielectricConstantWithPhase.Element(n, 3)
                fitIndex = fitIndex + 1
            Next

            Dim EffectiveDielectricConstant_fit As Complex_Number_Class.RealMatrix
            ' The fit receives both the windowed data and the full data set. Its result is later
            ' read row by row over the whole frequency list, so it must have at least
            ' FrequencyList.NRows rows.
            EffectiveDielectricConstant_fit = ModelModule.SmoothRWGAlpha(a, b, dataForFit, EffectiveDielectricConstantWithPhase, True)

            ' All three outputs share the same frequency column. The loop fills only columns 2 and
            ' 3.
            Dim ImpedanceFromMeasMat As New Complex_Number_Class.RealMatrix(MechanismList1.FrequencyList.NRows, 3, ".complex")
            ImpedanceFromMeasMat.Vector(1) = MechanismList1.FrequencyList
            Dim ImpedanceWithFitMat As New Complex_Number_Class.RealMatrix(MechanismList1.FrequencyList.NRows, 3, ".complex")
            ImpedanceWithFitMat.Vector(1) = MechanismList1.FrequencyList
            Dim PhaseMat As New Complex_Number_Class.RealMatrix(MechanismList1.FrequencyList.NRows, 3, ".complex")
            PhaseMat.Vector(1) = MechanismList1.FrequencyList

            Dim Norm As Double = 1.0
            ' For example, a = 2 and b = 1 give Norm = 2 / (4 × 1) = 0.5. Selection values other
            ' than -1, 0 and 1 keep the initial 1.0.
            Select Case myPullDownSelection1
                Case -1, 0
                    Norm = a / (4.0# * b)
                Case 1
                    Norm = 1.0
            End Select

            ' The loop runs over FrequencyList rows but indexes the measured data by the same n,
            ' so that data needs at least as many rows.
            For n = 1 To ImpedanceFromMeasMat.NRows
                Dim Z0 As Complex_Number_Class.Complex
                ' The direct calculation passes True as its last argument, while the fitted one
                ' below passes False.
                Z0 = ModelModule.CalculateRWGImpedance(EffectiveDielectricConstantWithPhase.Element(n, 1), a, b, EffectiveDielectricConstantWithPhase.Element(n, 2), EffectiveDielectricConstantWithPhase.Element(n, 3), True)

                ImpedanceFromMeasMat.Element(n, 2) = Norm * Z0.Re
                ImpedanceFromMeasMat.Element(n, 3) = Norm * Z0.Im

                ' The phase is taken from the unscaled Z0, in degrees over -180 to 180. For
                ' example, Z0 = 1 + 1j gives 45. Column 2 holds the measured phase and column 3
                ' the fitted phase, while PhaseMat stays a three-column ".complex" matrix.
                PhaseMat.Element(n, 2) = 180.0 / PI * Atan2(Z0.Im, Z0.Re)

                ' Z0 is reused for the fitted result, so the measured value must be stored in both
                ' output matrices before this call.
                Z0 = ModelModule.CalculateRWGImpedance(EffectiveDielectricConstant_fit.Element(n, 1), a, b, EffectiveDielectricConstant_fit.Element(n, 2), EffectiveDielectricConstant_fit.Element(n, 3), False)

                ImpedanceWithFitMat.Element(n, 2) = Norm * Z0.Re
                ImpedanceWithFitMat.Element(n, 3) = Norm * Z0.Im

                PhaseMat.Element(n, 3) = 180.0 / PI * Atan2(Z0.Im, Z0.Re)
            Next

            ' The order must stay aligned with GetOutputNames.
            Return {DirectCast(ImpedanceFromMeasMat, Object), DirectCast(ImpedanceWithFitMat, Object), DirectCast(PhaseMat, Object)}

        End Function

    End Class
End Module
