' Draws a Smith chart grid on the form's ZedGraph control and adds traces to it or to an ordinary
' X/Y plot. InitializeGraphSmith clears the pane, fixes a view of −1.5..1.5 by −1..1 with hidden
' axes, and then calls AddCircleSmith. AddCircleSmith builds the grid from constant-resistance
' circles, constant-reactance arcs and value labels, and uses PlotCircle and PlotArc to turn
' circle geometry into point lists. AddCurveSmith and AddDotsSmith then add data as lines or as
' symbol-only curves, and can refresh a curve already on the pane, found by its title, in place.
' AddCurveFP adds a general trace, and the methods that add curves end by calling Invalidate so
' the control repaints.
Imports ZedGraph

Partial Public Class Measurement
    Inherits System.Windows.Forms.Form

#Region "Form Variables"

    ' Smith Part
    ''' <summary>
    ''' NColors and NTypes are shared by AddCurveSmith and AddCurveFP, so each call moves the colour
    ''' and symbol sequence for the other. AddCurveSmith cycles colours 1..9, while AddCurveFP
    ''' cycles 0..9 and symbols 0..8.
    ''' </summary>
#End Region

#Region "PlotSmith"


    ''' <summary>
    ''' Resets the pane for a Smith chart. It sets the SmithChartPlot flag, passes the frequency
    ''' list to SmithFrequencySetup, removes earlier curves and labels, fixes the view, hides the
    ''' axes and chart border, and draws the grid last, so curves added afterwards lie on top of it.
    ''' </summary>
    Private Sub InitializeGraphSmith(ByVal Title As String, ByVal FreqList As Complex_Number_Class.RealMatrix)


        SmithChartPlot = True
        SmithFrequencySetup(FreqList)

        ZedGraphControl1.Invalidate()


        ' Get a reference to the GraphPane
        Dim myPane As GraphPane = ZedGraphControl1.GraphPane

        ' Clear any existing items (if code is run more than once)
        myPane.CurveList.Clear()
        ' Graph objects are cleared as well as curves because AddCircleSmith adds its value labels
        ' as TextObj items; without this, a second call would stack a new set of labels over the
        ' old ones.
        myPane.GraphObjList.Clear()

        ' Change Titles
        myPane.Title.Text = ""
        myPane.XAxis.Title.Text = ""
        myPane.YAxis.Title.Text = ""

        ' AddCurveFP reads _ShowSymbols: while it is True, traces added there get markers even
        ' when they have more than one point.
        _ShowSymbols = True

        myPane.YAxis.MajorTic.IsOpposite = False
        myPane.YAxis.MinorTic.IsOpposite = False

        myPane.XAxis.MajorTic.IsOpposite = False
        myPane.XAxis.MinorTic.IsOpposite = False

        ' Get rid of grid line on zero value
        myPane.YAxis.MajorGrid.IsZeroLine = False
        myPane.XAxis.MajorGrid.IsZeroLine = False

        myPane.XAxis.MajorTic.IsOutside = False
        myPane.XAxis.MinorTic.IsOutside = False
        myPane.YAxis.MajorTic.IsOutside = False
        myPane.YAxis.MinorTic.IsOutside = False

        myPane.YAxis.Scale.Align = ZedGraph.AlignP.Inside

        ' The legend is placed here, but AddCircleSmith later sets Legend.IsVisible to False, so
        ' the legend stays hidden after initialisation until something turns it back on.
        myPane.Legend.Position = ZedGraph.LegendPos.InsideTopRight
        myPane.Legend.Fill = New ZedGraph.Fill()
        myPane.Legend.Border = New ZedGraph.Border(False, System.Drawing.Color.AliceBlue, 0)

        ' The unit circle spans −1..1 on both axes, and the wider real range leaves a horizontal
        ' margin around it.
        myPane.XAxis.Scale.Min = -1.5
        myPane.XAxis.Scale.Max = 1.5
        myPane.YAxis.Scale.Min = -1.0
        myPane.YAxis.Scale.Max = 1.0

        myPlotEqualizeAxes(ZedGraphControl1)

        myPane.XAxis.IsVisible = False
        myPane.YAxis.IsVisible = False

        myPane.Chart.Border.IsVisible = False

        ZedGraphControl1.IsShowHScrollBar = True
        ZedGraphControl1.IsShowVScrollBar = True
        ZedGraphControl1.IsAutoScrollRange = True



        ' The grid is drawn after the view is configured; AddCircleSmith calls AxisChange and
        ' Invalidate itself, so this method needs no further redraw.
        AddCircleSmith()

    End Sub

    ''' <summary>
    ''' Adds or refreshes a line trace (no symbols). Points come from column 1 of X (horizontal) and
    ''' column 1 of Y (vertical) for rows 1 to X.NRows, so Y needs at least as many rows. The colour
    ''' comes from the shared NColors counter, which this call sets before it indexes the local
    ''' colour table.
    ''' </summary>
    Private Sub AddCurveSmith(ByVal X As Complex_Number_Class.RealMatrix, ByVal Y As Complex_Number_Class.RealMatrix, ByVal Title As String, Optional ByVal NewSmithChart As Boolean = True, Optional ByVal ConfidenceRegion As Boolean = False, Optional ByVal Gaussian As Boolean = False, Optional ByVal col As Integer = -1)
        ' Create a blank PointPairList
        Dim list As New PointPairList
        ' Get a reference to the GraphPane
        Dim myPane As GraphPane = ZedGraphControl1.GraphPane

        Dim Color(9) As System.Drawing.Color

        Color(0) = System.Drawing.Color.Black ' N-color
        Color(1) = System.Drawing.Color.Red ' E-color
        Color(2) = System.Drawing.Color.Blue ' W-color
        Color(3) = System.Drawing.Color.Green ' S-color
        Color(4) = System.Drawing.Color.Gold
        Color(5) = System.Drawing.Color.LimeGreen
        Color(6) = System.Drawing.Color.LightSteelBlue
        Color(7) = System.Drawing.Color.LightSeaGreen
        Color(8) = System.Drawing.Color.LightGray
        Color(9) = System.Drawing.Color.LightCoral

        ' A confidence region forces Black (index 0), or Red (index 1) when Gaussian is set. Any
        ' col of 0 or more forces Blue (index 2), whatever its value. Otherwise the counter steps
        ' forward and skips Black. Example: NColors 9 becomes 10, which wraps to 1 (Red); NColors
        ' −1 becomes 0, which is bumped to 1.
        If ConfidenceRegion = True Then
            NColors = 0
            If Gaussian = True Then
                NColors = 1
            End If
        Else
            NColors = NColors + 1
            If NColors = 0 Then
                NColors = 1
            End If
            If NColors > 9 Then
                NColors = 1
            End If
            If col >= 0 Then
                NColors = 2
            End If
        End If
        For i As Integer = 1 To X.NRows
            list.Add(X.Element(i, 1), Y.Element(i, 1))
        Next i
        ' With NewSmithChart False and a curve of that title already present, only its points are
        ' replaced, so it keeps the colour and style it was first drawn with even though NColors
        ' has advanced. And evaluates both operands, so the title lookup runs even when
        ' NewSmithChart is True.
        If (NewSmithChart = False) And (myPane.CurveList.Item(Title) IsNot Nothing) Then
            myPane.CurveList.Item(Title).Points = list
        Else
            ' AxisChange recalculates the scales after the curve list grows; the in-place update
            ' path skips it.
            myPane.AddCurve(Title, list, Color(NColors), SymbolType.None)
            ZedGraphControl1.IsShowPointValues = True
            ZedGraphControl1.AxisChange()
        End If
        ZedGraphControl1.Invalidate()
    End Sub


    ''' <summary>
    ''' Plots markers from Mat. Each row holds coordinate pairs in columns (2,3), (4,5) and so on,
    ''' and column 1 is not plotted. IRow picks one row and ICol picks one pair by its first column;
    ''' a negative value selects all. Example: IRow 3, ICol 4 adds only (Mat(3,4), Mat(3,5)); IRow
    ''' −1, ICol 2 adds the first pair of every row.
    ''' </summary>
    Private Sub AddDotsSmith(ByVal Mat As Complex_Number_Class.RealMatrix, ByVal SymbolNum As Integer, ByVal ColorNum As Integer, ByVal Title As String, ByVal NewSmithChart As Boolean, Optional ByVal IRow As Integer = -1, Optional ByVal ICol As Integer = -1)
        'syntax Add dots to Plot given by frequency, real, imag
        Dim list As New PointPairList
        ' Get a reference to the GraphPane
        Dim myPane As GraphPane = ZedGraphControl1.GraphPane

        Dim Color(9) As System.Drawing.Color
        Dim Symbols(9) As SymbolType

        Color(0) = System.Drawing.Color.Black ' N-color
        Color(1) = System.Drawing.Color.Red ' E-color
        Color(2) = System.Drawing.Color.Blue ' W-color
        Color(3) = System.Drawing.Color.Green ' S-color
        Color(4) = System.Drawing.Color.Gold
        Color(5) = System.Drawing.Color.LimeGreen
        Color(6) = System.Drawing.Color.LightSteelBlue
        Color(7) = System.Drawing.Color.LightSeaGreen
        Color(8) = System.Drawing.Color.LightGray
        Color(9) = System.Drawing.Color.LightCoral

        Symbols(0) = SymbolType.None
        Symbols(1) = SymbolType.Diamond
        Symbols(2) = SymbolType.Circle
        Symbols(3) = SymbolType.Square
        Symbols(4) = SymbolType.Star
        Symbols(5) = SymbolType.Plus
        Symbols(6) = SymbolType.Triangle
        Symbols(7) = SymbolType.TriangleDown
        Symbols(8) = SymbolType.XCross

        For i As Integer = 1 To Mat.NRows
            For j As Integer = 2 To Mat.NCols Step 2
                If ((IRow = i) Or (IRow < 0)) And ((ICol = j) Or (ICol < 0)) Then
                    list.Add(Mat.Element(i, j), Mat.Element(i, j + 1))
                End If
            Next
        Next i

        ' This path expects a curve named Title to be on the pane already. Only its points are
        ' replaced, and ColorNum and SymbolNum are ignored.
        If NewSmithChart = False Then
            myPane.CurveList.Item(Title).Points = list
        Else
            Dim myCurve As LineItem = myPane.AddCurve(Title, list, Color(ColorNum), Symbols(SymbolNum))

            ' Zero width and an invisible line leave only the symbols, so each point shows as a
            ' separate marker.
            myCurve.Line.Width = 0.0

            myCurve.Line.IsVisible = False

            ZedGraphControl1.IsShowPointValues = True

            ZedGraphControl1.AxisChange()
        End If

        ' Make sure the Graph gets redrawn
        ZedGraphControl1.Invalidate()
    End Sub

    ''' <summary>
    ''' Draws the grid in normalised impedance: the unit circle, the real axis, circles of constant
    ''' resistance r (centre (r/(1+r), 0), radius 1/(1+r)) and arcs of constant reactance x (centre
    ''' (1, ±1/x), radius 1/x). The grid is built in bands from Level. In band j, blue majors are
    ''' MajorGrad(j) apart with NumberOfMinorGrads(j) − 1 grey minors between them, and each line is
    ''' clipped where it meets the band's limiting value.
    ''' </summary>
    Private Sub AddCircleSmith()

        ' Get the pane
        Dim DrawSemiCircles As Boolean = False
        Dim UseGradientLines As Boolean = True
        Dim myPane As GraphPane = ZedGraphControl1.GraphPane
        Dim FontSize As Single = 8
        Dim labelColor As System.Drawing.Color = System.Drawing.Color.Blue
        Dim XLoc As Single, YLoc As Single
        Dim Center(1) As Double, i As Double = 1, CurvePLC As LineItem, CurveList As PointPairList = New PointPairList
        Dim My_TextObj As TextObj
        ' Grid levels, their major step and the number of minor steps per major step
        Dim Level() As Double = {0.2, 0.5, 1, 2, 5, 10, 20, 50}
        ' Example: band 0 covers 0..0.2 with majors every 0.05 and minor spacing 0.01. Band 3
        ' covers 1..2 with majors every 0.2 and one minor between them at spacing 0.1.
        Dim MajorGrad() As Double = {0.05, 0.1, 0.1, 0.2, 1, 5, 10, 30}
        Dim NumberOfMinorGrads() As Integer = {5, 5, 2, 2, 5, 5, 5, 3}
        Dim Count As Integer
        Dim LowerLevel As Double, RVal As Double, MinorGrad As Double, Radius As Double
        Dim Angle0 As Double, Angle1 As Double, AngleSave As Double, XVal As Double
        Dim XRadius As Double, GammaI1 As Double, GammaI0 As Double
        ' LowerLimit is the value where the current band starts; at the end of each band it moves
        ' to that band's last major value.
        Dim LowerLimit As Double = 0
        myPane.BaseDimension = 8.0
        myPane.Legend.IsVisible = False

        ' Center is still (0, 0) here and i is 1, so this draws |Γ| = 1. The same Center array is
        ' overwritten for every later circle and arc.
        CurveList = PlotCircle(Center, i)

        CurvePLC = myPane.AddCurve("Unit Circle", CurveList, System.Drawing.Color.Black, SymbolType.None)

        CurvePLC.Line.Width = 2.0

        ' The "0" label sits at (−1, 0), where resistance zero meets the real axis, and is turned
        ' 90 degrees like the other resistance labels.
        XLoc = CSng(Center(0) - i)
        YLoc = CSng(0)

        Dim SaveR As Double, PrevLevelX As Double, PrevLevel As Double, GammaPrev As Double

        My_TextObj = New TextObj("0", XLoc, YLoc)

        My_TextObj.Location.AlignH = AlignH.Left
        My_TextObj.Location.AlignV = AlignV.Bottom

        My_TextObj.FontSpec.Angle = 90
        My_TextObj.FontSpec.Size = FontSize
        My_TextObj.FontSpec.FontColor = labelColor

        My_TextObj.FontSpec.Border.IsVisible = False
        My_TextObj.FontSpec.Fill.IsVisible = False

        myPane.GraphObjList.Add(My_TextObj)

        ' draw horizontal line
        Dim LinePointList As PointPairList = New PointPairList
        LinePointList.Add(-1, 0)
        LinePointList.Add(1, 0)
        myPane.AddCurve("", LinePointList, System.Drawing.Color.Black, SymbolType.None)


        For j As Integer = 0 To 7
            ' circles of constant resistance
            Count = CInt((Level(j) - LowerLimit) / MajorGrad(j)) - 1
            ' MinorGrad is set once per band, and the j > 0 extension loops below reuse it.
            ' Example band 1: 0.1 / 5 = 0.02.
            MinorGrad = MajorGrad(j) / NumberOfMinorGrads(j)
            For k As Integer = 0 To Count

                LowerLevel = LowerLimit + k * MajorGrad(j)

                ' XVal holds the band's reactance limit, so the resistance circles in this loop
                ' are cut where they cross x = ±Level(j).
                XVal = Level(j)

                If UseGradientLines Then

                    For m As Integer = 1 To (NumberOfMinorGrads(j) - 1)
                        RVal = LowerLevel + m * MinorGrad

                        Radius = 1 / (1 + RVal)
                        Center(0) = 1 - Radius
                        Center(1) = 0
                        ' This is the real part of Γ at z = RVal + jXVal, the point where this
                        ' resistance circle meets the limiting reactance circle.
                        Dim MinorR2 As Double = (RVal * RVal + XVal * XVal - 1) / _
                                    (1 + RVal * RVal + 2 * RVal + XVal * XVal)
                        ' Solving Center(0) + Radius·cos(angle) = MinorR2 gives the crossing
                        ' angle. Angle0 lies in 0..π, and the arc runs through π, the circle's
                        ' leftmost point, to the mirror angle 2π − Angle0. Example r = 0.05, x =
                        ' 0.2: Radius ≈ 0.952, real part ≈ −0.838, cosine ≈ −0.930, so the arc
                        ' spans about 158° to 202°.
                        Angle0 = Math.Acos((MinorR2 + Radius - 1) / Radius)
                        Angle1 = 2 * Math.PI - Angle0
                        CurveList = PlotArc(Center, Radius, Angle0, Angle1)
                        myPane.AddCurve("Minor", CurveList, System.Drawing.Color.Gray, SymbolType.None)

                    Next m
                End If
                ' Each step ends with the major at LowerLevel + MajorGrad(j), so the band's last
                ' major equals Level(j) up to rounding.
                RVal = LowerLevel + MajorGrad(j)

                Radius = 1 / (1 + RVal)
                Center(0) = 1 - Radius
                Center(1) = 0
                Dim MajorR2 As Double = (RVal * RVal + XVal * XVal - 1) / _
                            (1 + RVal * RVal + 2 * RVal + XVal * XVal)
                Angle0 = Math.Acos((MajorR2 + Radius - 1) / Radius)
                Angle1 = 2 * Math.PI - Angle0
                CurveList = PlotArc(Center, Radius, Angle0, Angle1)
                CurvePLC = myPane.AddCurve("Major", CurveList, System.Drawing.Color.Blue, SymbolType.None)
                If RVal = 1 And DrawSemiCircles Then
                    CurvePLC.Line.Width = 2
                End If

                ' Center(0) − Radius is the circle's leftmost point, (r − 1)/(r + 1) on the real
                ' axis, so each label sits on the axis, turned 90 degrees.
                XLoc = CSng(Center(0) - Radius)
                YLoc = CSng(0)
                My_TextObj = New TextObj(RVal.ToString, XLoc, YLoc)

                My_TextObj.Location.AlignH = AlignH.Left
                My_TextObj.Location.AlignV = AlignV.Bottom

                My_TextObj.FontSpec.Angle = 90
                My_TextObj.FontSpec.Size = FontSize
                My_TextObj.FontSpec.FontColor = labelColor

                My_TextObj.FontSpec.Border.IsVisible = False
                My_TextObj.FontSpec.Fill.IsVisible = False
                myPane.GraphObjList.Add(My_TextObj)
            Next k
            XLoc = CSng(Center(0) - Radius)
            YLoc = CSng(0)
            My_TextObj = New TextObj(RVal.ToString, XLoc, YLoc)
            My_TextObj.Location.AlignH = AlignH.Left
            My_TextObj.Location.AlignV = AlignV.Bottom
            My_TextObj.FontSpec.Angle = 90
            My_TextObj.FontSpec.Size = FontSize
            My_TextObj.FontSpec.FontColor = labelColor
            My_TextObj.FontSpec.Border.IsVisible = False
            My_TextObj.FontSpec.Fill.IsVisible = False
            myPane.GraphObjList.Add(My_TextObj)


            ' SaveR keeps the band's last major resistance before RVal is reused below; it becomes
            ' LowerLimit for the next band.
            SaveR = RVal
            ' From band 1 on, resistances below the previous band's limit are extended. The
            ' earlier band clipped those circles at x = ±Level(j − 1), so arcs at this band's
            ' spacing are added here between reactance Level(j − 1) and Level(j), above and
            ' mirrored below the real axis. Example j = 1: CInt(0.2 / 0.1) − 1 = 1, so r = 0.1 and
            ' 0.2 gain segments between x = 0.2 and x = 0.5.
            If j > 0 Then

                Count = CInt(Level(j - 1) / MajorGrad(j)) - 1
                For k As Integer = 0 To Count

                    LowerLevel = k * MajorGrad(j)

                    XVal = Level(j)
                    PrevLevel = Level(j - 1)

                    If UseGradientLines Then
                        For m As Integer = 1 To (NumberOfMinorGrads(j) - 1)
                            RVal = LowerLevel + m * MinorGrad
                            Radius = 1 / (1 + RVal)
                            Center(0) = 1 - Radius
                            Center(1) = 0
                            Dim MinorR2 As Double = (RVal * RVal + XVal * XVal - 1) / _
                                                     (1 + RVal * RVal + 2 * RVal + XVal * XVal)
                            GammaPrev = (RVal * RVal + PrevLevel * PrevLevel - 1) / _
                                                     (1 + RVal * RVal + 2 * RVal + PrevLevel * PrevLevel)

                            ' A larger reactance crosses a resistance circle nearer (1, 0), so
                            ' Angle0 (from Level(j)) is smaller than Angle1 (from PrevLevel). Both
                            ' lie in 0..π, so the first arc is above the real axis.
                            Angle0 = Math.Acos((MinorR2 + Radius - 1) / Radius)

                            Angle1 = Math.Acos((GammaPrev + Radius - 1) / Radius)

                            CurveList = PlotArc(Center, Radius, Angle0, Angle1)
                            CurvePLC = myPane.AddCurve("Minor", CurveList, System.Drawing.Color.Gray, SymbolType.None)
                            If RVal = 1 And DrawSemiCircles Then
                                CurvePLC.Line.Width = 2
                                CurvePLC.Line.Color = System.Drawing.Color.Blue
                            End If

                            ' AngleSave maps the upper arc [Angle0, Angle1] to [2π − Angle1, 2π −
                            ' Angle0], its mirror image below the axis, and keeps start below stop
                            ' so PlotArc's increasing loop still runs.
                            AngleSave = Angle0
                            Angle0 = (2 * Math.PI) - Angle1

                            Angle1 = (2 * Math.PI) - AngleSave
                            CurveList = PlotArc(Center, Radius, Angle0, Angle1)
                            CurvePLC = myPane.AddCurve("Minor", CurveList, System.Drawing.Color.Gray, SymbolType.None)
                            If RVal = 1 And DrawSemiCircles Then
                                CurvePLC.Line.Width = 2
                                CurvePLC.Line.Color = System.Drawing.Color.Blue

                            End If
                        Next m
                    End If
                    RVal = LowerLevel + MajorGrad(j)

                    Radius = 1 / (1 + RVal)
                    Center(0) = 1 - Radius
                    Center(1) = 0
                    Dim MajorR2 As Double = (RVal * RVal + XVal * XVal - 1) / _
                                (1 + RVal * RVal + 2 * RVal + XVal * XVal)
                    GammaPrev = (RVal * RVal + PrevLevel * PrevLevel - 1) / _
                                (1 + RVal * RVal + 2 * RVal + PrevLevel * PrevLevel)

                    Angle0 = Math.Acos((MajorR2 + Radius - 1) / Radius)
                    Angle1 = Math.Acos((GammaPrev + Radius - 1) / Radius)

                    CurveList = PlotArc(Center, Radius, Angle0, Angle1)

                    CurvePLC = myPane.AddCurve("Major", CurveList, System.Drawing.Color.Blue, SymbolType.None)
                    If RVal = 1 And DrawSemiCircles Then
                        CurvePLC.Line.Width = 2
                    End If

                    AngleSave = Angle0
                    Angle0 = (2 * Math.PI) - Angle1
                    Angle1 = (2 * Math.PI) - AngleSave
                    CurveList = PlotArc(Center, Radius, Angle0, Angle1)
                    CurvePLC = myPane.AddCurve("Major", CurveList, System.Drawing.Color.Blue, SymbolType.None)
                    If RVal = 1 And DrawSemiCircles Then
                        CurvePLC.Line.Width = 2
                    End If
                Next k
            End If

            ' arcs of constant reactance
            Count = CInt((Level(j) - LowerLimit) / MajorGrad(j)) - 1
            ' This uses the same band stepping as the resistance circles, but XVal now steps and
            ' RVal is fixed at Level(j). Each reactance arc runs from the unit circle (r = 0)
            ' inward to the circle r = Level(j).
            For k As Integer = 0 To Count
                LowerLevel = LowerLimit + k * MajorGrad(j)
                RVal = Level(j)

                If UseGradientLines Then
                    For m As Integer = 1 To (NumberOfMinorGrads(j) - 1)
                        XVal = LowerLevel + m * MinorGrad

                        ' XVal is never zero here, because m starts at 1 and the majors add
                        ' MajorGrad. The smallest value is the first minor step, 0.01 in band 0.
                        XRadius = 1 / XVal

                        Center(0) = 1
                        Center(1) = XRadius

                        ' GammaI0 is the imaginary part of Γ at r = 0 and GammaI1 at r = RVal.
                        ' Both points lie left of the arc's centre, so the angles take the form π
                        ' ∓ asin(...) within π/2..3π/2. Example x = 1, RVal = 1: GammaI0 = 1 gives
                        ' Angle0 = π, and GammaI1 = 0.4 gives Angle1 = π + asin(0.6) ≈ 3.785.
                        GammaI0 = 2 * XVal / (1 + XVal * XVal)

                        GammaI1 = 2 * XVal / (1 + 2 * RVal + RVal * RVal + XVal * XVal)

                        Angle0 = Math.PI - Math.Asin((GammaI0 - XRadius) / XRadius)
                        Angle1 = Math.PI + Math.Asin((XRadius - GammaI1) / XRadius)
                        CurveList = PlotArc(Center, XRadius, Angle0, Angle1)
                        myPane.AddCurve("Minor", CurveList, System.Drawing.Color.Gray, SymbolType.None)

                        ' Reflects Circle

                        Center(0) = 1
                        Center(1) = -XRadius
                        CurveList = PlotArc(Center, XRadius, 2 * Math.PI - Angle1, 2 * Math.PI - Angle0)

                        myPane.AddCurve("Minor", CurveList, System.Drawing.Color.Gray, SymbolType.None)
                    Next m
                End If
                XVal = LowerLevel + MajorGrad(j)

                XRadius = 1 / XVal

                Center(0) = 1
                Center(1) = XRadius

                GammaI0 = 2 * XVal / (1 + XVal * XVal)
                ' GammaR0 and GammaI0 locate Γ for z = jx on the unit circle, and are used only to
                ' place this arc's label; only positive reactances are labelled.
                Dim GammaR0 As Double = (XVal * XVal - 1) / (1 + XVal * XVal)

                GammaI1 = 2 * XVal / (1 + 2 * RVal + RVal * RVal + XVal * XVal)

                Angle0 = Math.PI - Math.Asin((GammaI0 - XRadius) / XRadius)
                Angle1 = Math.PI + Math.Asin((XRadius - GammaI1) / XRadius)

                CurveList = PlotArc(Center, XRadius, Angle0, Angle1)
                myPane.AddCurve("Major", CurveList, System.Drawing.Color.Blue, SymbolType.None)
                ' Reflects Circle
                Center(0) = 1
                Center(1) = -XRadius
                CurveList = PlotArc(Center, XRadius, 2 * Math.PI - Angle1, 2 * Math.PI - Angle0)
                myPane.AddCurve("Major", CurveList, System.Drawing.Color.Blue, SymbolType.None)
                XLoc = CSng(GammaR0)
                YLoc = CSng(GammaI0)
                My_TextObj = New TextObj(XVal.ToString, XLoc, YLoc)

                ' For x of 1 or more, GammaR0 = (x² − 1)/(1 + x²) is at least 0 (right half), and
                ' the text starts at the point; smaller values are right-aligned, so the text
                ' extends to the left of the point.
                If XVal >= 1 Then
                    My_TextObj.Location.AlignH = AlignH.Left
                Else
                    My_TextObj.Location.AlignH = AlignH.Right
                End If

                My_TextObj.Location.AlignV = AlignV.Bottom

                My_TextObj.FontSpec.Angle = 0
                My_TextObj.FontSpec.Size = FontSize
                My_TextObj.FontSpec.FontColor = labelColor

                My_TextObj.FontSpec.Border.IsVisible = False
                My_TextObj.FontSpec.Fill.IsVisible = False
                myPane.GraphObjList.Add(My_TextObj)
            Next k
            ' From band 1 on, reactance arcs are extended from resistance Level(j − 1) to
            ' Level(j), each with its mirror image. k reuses Count from the loop above, and
            ' LowerLevel restarts at 0 rather than LowerLimit.
            If j > 0 Then
                For k As Integer = 0 To Count

                    LowerLevel = k * MajorGrad(j)

                    PrevLevelX = Level(j - 1)

                    If UseGradientLines Then
                        For m As Integer = 1 To (NumberOfMinorGrads(j) - 1)
                            XVal = LowerLevel + m * MinorGrad


                            XRadius = 1 / XVal

                            Center(0) = 1
                            Center(1) = XRadius

                            GammaI1 = 2 * XVal / (1 + 2 * RVal + RVal * RVal + XVal * XVal)

                            GammaPrev = 2 * XVal / (1 + 2 * PrevLevelX + PrevLevelX * PrevLevelX + XVal * XVal)

                            ' GammaPrev, taken at the smaller resistance Level(j − 1), is the
                            ' larger imaginary part, so Angle0 < Angle1 and the arc runs from the
                            ' previous band's boundary inward to r = Level(j).
                            Angle0 = Math.PI + Math.Asin((XRadius - GammaPrev) / XRadius)
                            Angle1 = Math.PI + Math.Asin((XRadius - GammaI1) / XRadius)

                            CurveList = PlotArc(Center, XRadius, Angle0, Angle1)
                            myPane.AddCurve("Minor", CurveList, System.Drawing.Color.Gray, SymbolType.None)


                            ' Reflects Circle

                            Center(0) = 1
                            Center(1) = -XRadius
                            CurveList = PlotArc(Center, XRadius, 2 * Math.PI - Angle1, 2 * Math.PI - Angle0)
                            myPane.AddCurve("Minor", CurveList, System.Drawing.Color.Gray, SymbolType.None)


                        Next m
                    End If


                    XVal = LowerLevel + MajorGrad(j)

                    XRadius = 1 / XVal

                    Center(0) = 1
                    Center(1) = XRadius

                    GammaI1 = 2 * XVal / (1 + 2 * RVal + RVal * RVal + XVal * XVal)
                    GammaPrev = 2 * XVal / (1 + 2 * PrevLevelX + PrevLevelX * PrevLevelX + XVal * XVal)

                    Angle1 = Math.PI + Math.Asin((XRadius - GammaI1) / XRadius)
                    Angle0 = Math.PI + Math.Asin((XRadius - GammaPrev) / XRadius)

                    CurveList = PlotArc(Center, XRadius, Angle0, Angle1)

                    myPane.AddCurve("Major", CurveList, System.Drawing.Color.Blue, SymbolType.None)

                    ' Reflects Circle
                    Center(0) = 1
                    Center(1) = -XRadius
                    CurveList = PlotArc(Center, XRadius, 2 * Math.PI - Angle1, 2 * Math.PI - Angle0)
                    myPane.AddCurve("Major", CurveList, System.Drawing.Color.Blue, SymbolType.None)
                Next k
            End If
            ' The next band starts where this one ended; SaveR may differ from Level(j) by
            ' rounding, and the next Count absorbs that through CInt.
            LowerLimit = SaveR
        Next j

        ' The outermost limits are drawn whole: the full r = 50 circle, and the x = ±50 arcs from
        ' the unit circle to (1, 0). That end point is angle 3π/2 on the upper circle and π/2 on
        ' the lower one.
        RVal = Level(Level.Length - 1)
        Radius = 1 / (1 + RVal)
        Center(0) = 1 - Radius
        Center(1) = 0
        CurveList = PlotArc(Center, Radius, 0, 2 * Math.PI)

        myPane.AddCurve("Major", CurveList, System.Drawing.Color.Blue, SymbolType.None)
        XVal = Level(Level.Length - 1)
        XRadius = 1 / XVal
        Center(0) = 1
        Center(1) = XRadius
        GammaI0 = 2 * XVal / (1 + XVal * XVal)

        Angle0 = Math.PI - Math.Asin((GammaI0 - XRadius) / XRadius)

        CurveList = PlotArc(Center, XRadius, Angle0, (3 / 2) * Math.PI)
        myPane.AddCurve("", CurveList, System.Drawing.Color.Blue, SymbolType.None)

        Center(0) = 1
        Center(1) = -XRadius
        CurveList = PlotArc(Center, XRadius, Math.PI / 2, 2 * Math.PI - Angle0)
        myPane.AddCurve("", CurveList, System.Drawing.Color.Blue, SymbolType.None)
        ZedGraphControl1.IsShowPointValues = True

        ZedGraphControl1.AxisChange()

        ' Make sure the Graph gets redrawn
        ZedGraphControl1.Invalidate()
    End Sub

    ''' <summary>
    ''' Returns a closed ring of NDots + 1 points whose last point equals the first. The point count
    ''' grows with the radius: Radius 1 gives 300 segments and 301 points.
    ''' </summary>
    Private Function PlotCircle(ByVal Center() As Double, ByVal Radius As Double) As PointPairList
        ' syntax Plot Circle; Center as (X,y) locate with the ZedGraph
        Dim list As New PointPairList
        Dim ReZprime As Double, ImZprime As Double, Theta As Double

        Dim NDots As Integer = (CInt(300 * Radius))
        For i As Integer = 0 To NDots

            Theta = 2 * Math.PI * i / NDots
            ReZprime = Center(0) + Radius * Math.Cos(Theta)
            ImZprime = Center(1) + Radius * Math.Sin(Theta)

            list.Add(ReZprime, ImZprime)
        Next i
        Return list
    End Function

    ''' <summary>
    ''' Samples the arc at one-degree steps from startangle up to stopangle, then appends the exact
    ''' stopangle point so the arc ends on target when the span is not a whole number of degrees. If
    ''' stopangle is below startangle, only that end point is returned. Example: 158.4° to 201.6°
    ''' gives 44 samples plus the end point.
    ''' </summary>
    Private Function PlotArc(ByVal Center() As Double, ByVal Radius As Double, ByVal startangle As Double, ByVal stopangle As Double) As PointPairList
        Dim list As New PointPairList
        Dim ReZprime As Double, ImZprime As Double
        For Angle As Double = startangle To stopangle Step (Math.PI / 180)
            ReZprime = Center(0) + Radius * Math.Cos(Angle)
            ImZprime = Center(1) + Radius * Math.Sin(Angle)
            list.Add(ReZprime, ImZprime)
        Next Angle
        ReZprime = Center(0) + Radius * Math.Cos(stopangle)
        ImZprime = Center(1) + Radius * Math.Sin(stopangle)
        list.Add(ReZprime, ImZprime)
        Return list
    End Function
    ''' <summary>
    ''' Draws a fixed grid sampled per degree: the unit circle, the real axis, the r = 1 circle
    ''' (centre (0.5, 0), radius 0.5) and the x = +1 and x = −1 arcs (centres (1, 1) and (1, −1),
    ''' radius 1). Each arc covers the quarter between the unit circle and (1, 0). It adds no
    ''' labels.
    ''' </summary>
    Private Sub AddCircleSmithOld()

        Dim myPointList As New PointPairList()
        ' Get a reference to the GraphPane
        Dim myPane As GraphPane = ZedGraphControl1.GraphPane

        For Theta As Integer = 0 To 360
            myPointList.Add(Math.Cos( _
                (Math.PI / 180) * Theta), _
                Math.Sin( _
                (Math.PI / 180) * Theta))
        Next Theta
        myPane.AddCurve("", myPointList, System.Drawing.Color.Black, _
            SymbolType.None)

        Dim list1 As New PointPairList()

        list1.Add(1, 0)
        list1.Add(-1, 0)

        myPane.AddCurve("", list1, System.Drawing.Color.Black, SymbolType.None)

        Dim list2 As New PointPairList()

        For Theta As Integer = 180 To 270
            list2.Add(1 + Math.Cos((Math.PI / 180) * Theta), 1 + Math.Sin((Math.PI / 180) * Theta))
        Next Theta
        myPane.AddCurve("", list2, System.Drawing.Color.Black, SymbolType.None)


        Dim list3 As New PointPairList()

        For Theta As Integer = 90 To 180
            list3.Add(1 + Math.Cos((Math.PI / 180) * Theta), -1 + Math.Sin((Math.PI / 180) * Theta))
        Next Theta
        myPane.AddCurve("", list3, System.Drawing.Color.Black, SymbolType.None)

        Dim list4 As New PointPairList()

        For Theta As Integer = 0 To 360
            list4.Add(0.5 + 0.5 * Math.Cos((Math.PI / 180) * Theta), 0.5 * Math.Sin((Math.PI / 180) * Theta))
        Next Theta
        myPane.AddCurve("", list4, System.Drawing.Color.Black, SymbolType.None)

        ZedGraphControl1.IsShowPointValues = True

        ZedGraphControl1.AxisChange()

        ' Make sure the Graph gets redrawn
        ZedGraphControl1.Invalidate()
    End Sub
#End Region

#Region "Add to Current Plot"

    ''' <summary>
    ''' Adds a trace from column 1 of XVector and YVector for rows 1 to XVector.NRows. NColors and
    ''' NTypes advance first; a NColor of 0 or more then replaces the colour index, and NType takes
    ''' effect only together with a non-negative NColor. Example: NColor 3, NType −1 gives Green
    ''' with the symbol the counter just advanced to.
    ''' </summary>
    Private Sub AddCurveFP(ByVal XVector As Complex_Number_Class.RealMatrix, ByVal YVector As Complex_Number_Class.RealMatrix, Optional ByVal CurveLabel As String = "", Optional ByVal NColor As Integer = -1, Optional ByVal NType As Integer = -1, Optional ByVal DashOn As Boolean = False, Optional ByVal DrawLine As Boolean = True)

        ' Create a blank PointPairList
        Dim list As New PointPairList
        ' Get a reference to the GraphPane
        Dim myPane As GraphPane = ZedGraphControl1.GraphPane

        Dim Color(9) As System.Drawing.Color
        Dim Symbols(9) As SymbolType


        Color(0) = System.Drawing.Color.Black ' N-color
        Color(1) = System.Drawing.Color.Red ' E-color
        Color(2) = System.Drawing.Color.Blue ' W-color
        Color(3) = System.Drawing.Color.Green ' S-color
        Color(4) = System.Drawing.Color.Gold
        Color(5) = System.Drawing.Color.LimeGreen
        Color(6) = System.Drawing.Color.LightSteelBlue
        Color(7) = System.Drawing.Color.LightSeaGreen
        Color(8) = System.Drawing.Color.LightGray
        Color(9) = System.Drawing.Color.LightCoral

        Symbols(0) = SymbolType.None
        Symbols(1) = SymbolType.Diamond
        Symbols(2) = SymbolType.Circle
        Symbols(3) = SymbolType.Square
        Symbols(4) = SymbolType.Star
        Symbols(5) = SymbolType.Plus
        Symbols(6) = SymbolType.Triangle
        Symbols(7) = SymbolType.TriangleDown
        Symbols(8) = SymbolType.XCross

        ' change symbol for single point traces
        If XVector.NRows = 1 Then Symbols(0) = SymbolType.XCross

        NColors = NColors + 1
        If NColors > 9 Then NColors = 0

        NTypes = NTypes + 1
        If NTypes > 8 Then NTypes = 0

        If NColor >= 0 Then
            NColors = NColor
            If NType >= 0 Then NTypes = NType
        End If

        Dim myCurve As LineItem

        For i As Integer = 1 To XVector.NRows
            list.Add(XVector.Element(i, 1), YVector.Element(i, 1))
        Next i

        ' A single-point trace always gets a marker, and because index 0 was remapped to XCross
        ' above, even NTypes 0 then shows a visible symbol.
        If _ShowSymbols Or XVector.NRows = 1 Then
            myCurve = myPane.AddCurve(CurveLabel, list, Color(NColors), Symbols(NTypes))
        Else
            myCurve = myPane.AddCurve(CurveLabel, list, Color(NColors), SymbolType.None)
        End If

        If DashOn Then myCurve.Line.Style = Drawing2D.DashStyle.Dash

        ' With DrawLine False only the markers remain; a white fill makes the symbols appear
        ' hollow inside their outline colour.
        myCurve.Line.IsVisible = DrawLine
        myCurve.Symbol.Fill = New Fill(System.Drawing.Color.White)
        ZedGraphControl1.IsShowPointValues = True
        ' Grace padding is removed from the X minimum when the first X is more than a tenth of the
        ' last. X from 1 to 5 gives 0.2, so the axis starts at the data; 0.01 to 10 gives 0.001,
        ' so the grace stays. The setting remains on the pane for later traces.
        If XVector.Element(1, 1) / XVector.Element(XVector.NRows, 1) > 0.1 Then myPane.XAxis.Scale.MinGrace = 0.0


        ZedGraphControl1.AxisChange()

        ' Make sure the Graph gets redrawn
        ZedGraphControl1.Invalidate()


    End Sub

#End Region

End Class
