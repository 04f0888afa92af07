Imports System.Xml
Imports CustomFormControls

' Models of 002 as the Model program (004) saves them: a .model document read by ModelSupport.
Public Class ModelTests

    ''' <summary>
    ''' The tolerance is absolute, not relative: the default 1e-9 suits values near 1 and is
    ''' loosened to 1e-6 where results are compared with closed forms.
    ''' </summary>
    Private Shared Sub Near(expected As Double, actual As Double, Optional tol As Double = 1.0E-9)
        Assert.True(Math.Abs(expected - actual) <= tol, $"expected {expected}, got {actual}")
    End Sub

    ''' <summary>
    ''' Each part is checked on its own, so the allowed error is a square of side 2·tol around the
    ''' expected point.
    ''' </summary>
    Private Shared Sub Near(expected As Complex, actual As Complex, Optional tol As Double = 1.0E-9)
        Near(expected.Re, actual.Re, tol)
        Near(expected.Im, actual.Im, tol)
    End Sub

    ' A .model document picking (group, type) with the given mechanism values (base units).
    Friend Shared Function ModelDoc(group As Integer, type As Integer, ParamArray values() As Double) As XmlDocument
        ' Adds one Item per value, each holding a full parameter menu in Cell 1 named m0, m1, and
        ' so on, with Units index 0. The "R" format with the invariant culture writes a decimal
        ' point and enough digits for the double to parse back exactly.
        Dim Mechs As New Text.StringBuilder
        For i = 0 To values.Length - 1
            Mechs.Append($"<Item Index=""{i}""><Cell Index=""0"" /><Cell Index=""1""><Parameter><Controls>" &
                $"<MechanismValue ControlText=""{values(i).ToString("R", Globalization.CultureInfo.InvariantCulture)}"" />" &
                $"<Units SelectedIndex=""0"" /><MechanismName ControlText=""m{i}"" /><MakeMeRandom Checked=""False"" />" &
                "<AllowCalAlgToVary Checked=""False"" /><DescriptiveName ControlText="""" /><DistributionType SelectedIndex=""0"" />" &
                "<DistributionLimits ControlText=""0"" /></Controls><MenuStripTextBoxes><UpperGaussianLimit Text="""" />" &
                "<LowerGaussianLimit Text="""" /></MenuStripTextBoxes><MenuStripItems><OverrideUniqueName Checked=""False"" />" &
                "</MenuStripItems></Parameter></Cell></Item>")
        Next
        Dim Doc As New XmlDocument
        ' ModelGroup and ModelType carry the (group, type) pair that selects the model class; with
        ' no values the mechanism list is empty and Count is 0.
        Doc.LoadXml($"<Model><Controls><ModelGroup SelectedIndex=""{group}"" /><ModelOrigin SelectedIndex=""0"" />" &
            $"<ModelType SelectedIndex=""{type}"" /><ModelName ControlText=""test"" />" &
            $"<ModelMechanisms Count=""{values.Length}"">{Mechs}</ModelMechanisms></Controls></Model>")
        Return Doc
    End Function

    ''' <summary>
    ''' Frequencies are given in GHz, as the quarter-wave arithmetic at 10 GHz relies on.
    ''' </summary>
    Private Shared Function List(ParamArray fGHz() As Double) As MechanismList
        Dim F As New RealMatrix(fGHz.Length, 1)
        For i = 1 To fGHz.Length
            F(i, 1) = fGHz(i - 1)
        Next
        Return New MechanismList(F, 1.0, 0.0)
    End Function

    ' S-parameters on the list's frequencies with S11 = S22 = g and no transmission.
    Private Shared Function OnePort(ML As MechanismList, g As Complex) As RealMatrix
        ' Column 1 takes the list's frequencies and every row's 2×2 block is set from the same M.
        Dim S As New RealMatrix(ML.FrequencyList.NRows, 9, ".s2p")
        S.Vector(1) = ML.FrequencyList
        Dim M As New ComplexMatrix(2, 2)
        M(1, 1) = g : M(2, 2) = g
        For i = 1 To S.NRows
            S.SMatrix(i) = M
        Next
        Return S
    End Function

    <Fact>
    Public Sub GenericShortReflectsMinusOne()
        Dim ML = List(1.0, 5.0)
        Dim S = New ModelSupport(ModelDoc(0, 0), "").getSParams(ML)
        For i = 1 To 2
            Near(New Complex(-1, 0), S.SMatrix(i)(1, 1))
            Near(New Complex(-1, 0), S.SMatrix(i)(2, 2))
            Near(New Complex(0, 0), S.SMatrix(i)(2, 1))
        Next
    End Sub

    <Fact>
    Public Sub TransmissionLineOfZeroLengthIsAThru()
        Dim ML = List(2.0, 10.0)
        ' Pair (0, 9) is Generic_TransmissionLine, and its second value is the length, as the
        ' quarter-wave test shows; zero length should give S11 = 0 and S21 = 1.
        Dim S = New ModelSupport(ModelDoc(0, 9, 0.0, 0.0), "").getSParams(ML)
        For i = 1 To 2
            Near(New Complex(0, 0), S.SMatrix(i)(1, 1))
            Near(New Complex(1, 0), S.SMatrix(i)(2, 1))
        Next
    End Sub

    <Fact>
    Public Sub QuarterWaveLineTurnsShortIntoOpen()
        Dim ML = List(10.0)
        ' At 10 GHz, c / f / 4 = 299792458 / 1e10 / 4 ≈ 7.495 mm. The round trip through the line
        ' adds half a wavelength, so the short's -1 passed as the second argument is expected back
        ' as +1.
        Dim QuarterWave As Double = 299792458.0 / 10.0E+9 / 4
        Dim S = New ModelSupport(ModelDoc(0, 9, 0.0, QuarterWave), "").getSParams(ML, OnePort(ML, New Complex(-1, 0)))
        Near(New Complex(1, 0), S.SMatrix(1)(1, 1), 1.0E-6)
    End Sub

    <Fact>
    Public Sub CoaxialLineMatchesAnalyticPropagation()
        Dim ML = List(3.0)
        ' Values in order for pair (1, 0), Coaxial_TransmissionLine: inner diameter, outer
        ' diameter, offset, relative permittivity, conductivity, loss tangent and length.
        Dim d As Double = 0.003, D0 As Double = 0.007, er As Double = 2.1, L As Double = 0.05
        ' Lossless (huge conductivity, no loss tangent), centred inner conductor.
        Dim S = New ModelSupport(ModelDoc(1, 0, d, D0, 0.0, er, 1.0E+30, 0.0, L), "").getSParams(ML)
        ' Z0 = √(μ0/ε0)/(2π)·ln(D0/d)/√εr ≈ 59.96 × 0.847 / 1.449 ≈ 35.1 Ω; dividing by 50 gives z
        ' ≈ 0.701.
        Dim z As Double = Math.Sqrt(4.0E-7 * Math.PI / 8.854187817E-12) / (2 * Math.PI) * Math.Log(D0 / d) / Math.Sqrt(er) / 50
        ' θ = 2πf√εr·L/c ≈ 2π × 3e9 × 1.449 × 0.05 / 299792458 ≈ 4.56 rad.
        Dim theta As Double = 2 * Math.PI * 3.0E+9 * Math.Sqrt(er) / 299792458.0 * L
        ' For a lossless line of normalized impedance z, S21 = 2/Den and S11 = j(z − 1/z)sinθ/Den.
        Dim Den As New Complex(2 * Math.Cos(theta), (z + 1 / z) * Math.Sin(theta))
        Near(New Complex(2, 0) / Den, S.SMatrix(1)(2, 1), 1.0E-6)
        Near(New Complex(0, (z - 1 / z) * Math.Sin(theta)) / Den, S.SMatrix(1)(1, 1), 1.0E-6)
    End Sub

    <Fact>
    Public Sub CoaxialOffsetBeyondHalfTheSpacingIsReported()
        ' A 3 mm inner conductor in a 7 mm outer one touches it at an offset of 2 mm; 3 mm pokes through.
        Dim ML = List(3.0)
        ' The error is expected in the MechanismList passed in; the returned matrix is not
        ' examined.
        Dim S = New ModelSupport(ModelDoc(1, 0, 0.003, 0.007, 0.003, 2.1, 1.0E+30, 0.0, 0.05), "").getSParams(ML)
        Assert.Contains("offset larger than spacing", ML.ErrorReport)
    End Sub

    <Fact>
    Public Sub RectangularWaveguideOffsetIsAShuntSusceptance()
        Dim ML = List(10.0)
        ' WR-90 H-plane displacement of port 2 by 0.5 mm: a lossless shunt element (SParams_B_Y0).
        Dim S = New ModelSupport(ModelDoc(2, 3, 0.02286, 0.01016, 0.0, 0.0005, 0.0), "").getSParams(ML).SMatrix(1)
        ' A reflection well above zero keeps the next two checks from passing for a plain thru.
        Assert.True(Abs(S(1, 1)) > 0.001)
        ' For a shunt admittance y, S11 = -y/(2 + y) and S21 = 2/(2 + y), so S21 = 1 + S11.
        Near(New Complex(1, 0) + S(1, 1), S(2, 1))
        ' Lossless means |S11|² + |S21|² = 1.
        Near(1.0, Abs(S(1, 1)) ^ 2 + Abs(S(2, 1)) ^ 2)
    End Sub

    <Fact>
    Public Sub InvertTwiceIsTheIdentity()
        Dim ML = List(1.0, 4.0)
        ' Pair (0, 7) is Generic_SeriesL, giving a non-trivial two-port to invert.
        Dim Line = New ModelSupport(ModelDoc(0, 7, 20.0, 1.0E-9), "").getSParams(ML)
        ' Pair (9, 0) is Operator_Invert, built with no mechanisms and applied to the matrix
        ' passed as the second argument.
        Dim Invert = New ModelSupport(ModelDoc(9, 0), "")
        Dim Twice = Invert.getSParams(ML, Invert.getSParams(ML, Line))
        For i = 1 To 2
            For Each rc In {(1, 1), (2, 1), (1, 2), (2, 2)}
                Near(Line.SMatrix(i)(rc.Item1, rc.Item2), Twice.SMatrix(i)(rc.Item1, rc.Item2), 1.0E-9)
            Next
        Next
    End Sub

    <Fact>
    Public Sub FactoryReturnsTheClassEachPairNames()
        ' Row g lists group g's classes by type index, 65 pairs over 10 groups; groups 3 and 4
        ' both start with Generic_TransmissionLine, so type 0 there gives the generic line.
        Dim Names As String()() = {
            New String() {"Generic_Short", "Generic_Open", "Generic_Load", "Generic_Thru", "Generic_Identity", "Generic_AirLine",
             "Generic_ShuntC", "Generic_SeriesL", "Generic_ImpedanceTransform", "Generic_TransmissionLine",
             "Generic_HPReflect_Elsavex", "Generic_SeriesC", "Generic_ShuntL", "Generic_ShuntLC", "Generic_SeriesLC", "Generic_Attenuator"},
            New String() {"Coaxial_TransmissionLine", "Coaxial_fingers", "Coaxial_gap", "Coaxial_TransmissionLine_With_Gaps", "Coaxial_Short",
             "Coaxial_Step", "Coaxial_Short_With_Gap_Gardaren", "Coaxial_TransmissionLine_With_Gaps2", "Coaxial_SlidingLoad"},
            New String() {"RWG_Height", "RWG_Width", "RWG_HeightOffset", "RWG_WidthOffset", "RWG_WidthHeightOffset", "RWG_AngleOffset",
             "RWG_Offset", "RWG_Match", "RWG_BurrsMatch", "RWG_Open", "RWG_BurrsOpen", "RWG_PinError", "RWG_RoundCorner",
             "RWG_RoundedOffset", "RWG_TwoPinCorrelatedOffset", "RWG_RingCenteredCorrelatedOffset", "RWG_ImpedanceNormalization"},
            New String() {"Generic_TransmissionLine", "Microstrip_ProbePlacement", "Microstrip_TransmissionLine", "Microstrip_Open", "Microstrip_Via_Short"},
            New String() {"Generic_TransmissionLine", "CPW_TransmissionLine", "CPW_TransmissionLineRad0", "CPW_TransmissionLineRad1",
             "CPW_TransmissionLineRad2", "CPW_ProbePlacement", "CPW_Short", "CPW_Open"},
            New String() {"Dummy"}, New String() {"Coupling_Y_Parameter"}, New String() {"Antenna_Separation"}, New String() {"Noise_White"},
            New String() {"Operator_Invert", "Operator_Reverse", "Operator_Calibrate_TwoTier", "Operator_UnCalibrate_TwoTier",
             "Operator_Calibrate_Conventional", "Operator_UnCalibrate_Conventional"}}
        For g = 0 To Names.Length - 1
            For t = 0 To Names(g).Length - 1
                ' Each model is built with no mechanism values, so every class must construct from
                ' an empty list. Clone is called late bound on the Object and must return the same
                ' class.
                Dim Model As Object = ModelModule.myModel(ModelDoc(g, t), "")
                Assert.Equal(Names(g)(t), Model.GetType().Name)
                Assert.Equal(Names(g)(t), Model.Clone().GetType().Name)
            Next
        Next
    End Sub
End Class
