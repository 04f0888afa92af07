''' <summary>
''' Shows X–Y data as curves in a ZedGraph chart on a Windows form and can save the chart as an
''' image. The constructor sets the titles, tick and legend style, and optional X-axis limits on the
''' one GraphPane. Each AddCurve call then adds one curve, stepping through shared color and symbol
''' indices so that successive curves look different, and rescales the axes. SetSize keeps the chart
''' filling the form on every resize and after every added curve. Running is true from load until
''' the form starts closing.
''' </summary>
Public Class Plot
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Starts at -1 so that the first AddCurve steps it to 0, which is black.
    ''' </summary>
    Private NColors As Integer = -1 'Current color index
    ''' <summary>
    ''' Starts at -1 so that the first curve gets index 0, which is no symbol.
    ''' </summary>
    Private NTypes As Integer = -1 'Current symbol index
    ''' <summary>
    ''' Set once by the constructor; when false, every curve is drawn without symbols, whatever
    ''' NType says.
    ''' </summary>
    Private _ShowSymbols As Boolean = False
    ''' <summary>
    ''' Public so that code driving the form can poll it and stop once the window begins to close.
    ''' </summary>
    Public Running As Boolean = True

    ''' <summary>
    ''' XVector and YVector are read as column 1 of 1-based matrices, and YVector needs at least as
    ''' many rows as XVector.
    ''' </summary>
    Public Sub AddCurve(ByVal XVector As RealMatrix,
                        ByVal YVector As RealMatrix,
                        Optional ByVal CurveLabel As String = "",
                        Optional ByVal NColor As Integer = -1,
                        Optional ByVal NType As Integer = -1,
                        Optional ByVal DashOn As Boolean = False,
                        Optional ByVal LineOn As Boolean = True)
        'Create a point pair list
        Dim MyPointList As New ZedGraph.PointPairList()

        'Get a handle to the GraphPane
        Dim myPane = ZedGraphControl1.GraphPane
        Dim MyColors(9) As Color
        Dim MySymbol(9) As ZedGraph.SymbolType
        MyColors(0) = Color.Black
        MyColors(1) = Color.Red
        MyColors(2) = Color.Blue
        MyColors(3) = Color.Green
        MyColors(4) = Color.Gold
        MyColors(5) = Color.LimeGreen
        MyColors(6) = Color.LightSteelBlue
        MyColors(7) = Color.LightSeaGreen
        MyColors(8) = Color.LightGray
        MyColors(9) = Color.LightCoral
        MySymbol(0) = ZedGraph.SymbolType.None
        MySymbol(1) = ZedGraph.SymbolType.Diamond
        MySymbol(2) = ZedGraph.SymbolType.Circle
        MySymbol(3) = ZedGraph.SymbolType.Square
        MySymbol(4) = ZedGraph.SymbolType.Star
        MySymbol(5) = ZedGraph.SymbolType.Plus
        MySymbol(6) = ZedGraph.SymbolType.Triangle
        MySymbol(7) = ZedGraph.SymbolType.TriangleDown
        MySymbol(8) = ZedGraph.SymbolType.XCross
        ' Automatic cycling: colors wrap after 10 curves and symbols after 9, so the eleventh
        ' curve is black again.
        NColors += 1
        If NColors > 9 Then NColors = 0
        NTypes += 1
        If NTypes > 8 Then NTypes = 0
        ' An explicit color also resets the cycle, so the next automatic curve takes NColor + 1;
        ' NType is honoured only when NColor is given as well.
        If NColor >= 0 Then
            NColors = NColor
            If NType >= 0 Then NTypes = NType
        End If
        For I As Integer = 1 To XVector.NRows
            MyPointList.Add(XVector(I, 1), YVector(I, 1))
        Next

        Dim myCurve As ZedGraph.LineItem
        ' Symbols come from the cycled table only when the constructor asked for them.
        If _ShowSymbols Then
            myCurve = myPane.AddCurve(CurveLabel, MyPointList, MyColors(NColors),
                                      MySymbol(NTypes))
        Else
            myCurve = myPane.AddCurve(CurveLabel, MyPointList, MyColors(NColors),
                                      ZedGraph.SymbolType.None)
        End If

        If DashOn Then myCurve.Line.Style = Drawing2D.DashStyle.Dash
        myCurve.Line.IsVisible = LineOn
        ' The white fill makes visible symbols hollow rather than solid.
        myCurve.Symbol.Fill = New ZedGraph.Fill(Color.White)

        ZedGraphControl1.IsShowPointValues = True
        SetSize()

        ' Removes left padding when the data starts well away from zero: X from 2 to 10 gives 0.2,
        ' so MinGrace becomes 0, while X from 0 to 10 gives 0 and keeps the default grace.
        If (XVector(1, 1) / XVector(XVector.NRows, 1)) > 0.1 Then
            myPane.XAxis.Scale.MinGrace = 0.0
        End If

        ' AxisChange recomputes the scales for the new data, and Invalidate redraws the control.
        ZedGraphControl1.AxisChange()
        ZedGraphControl1.Invalidate()

    End Sub

    ''' <summary>
    ''' XMax and XStep default to 0, which leaves ZedGraph's automatic maximum and step in place.
    ''' </summary>
    Public Sub New(Optional ByVal XLabel As String = "",
                   Optional ByVal YLabel As String = "",
                   Optional ByVal Title As String = "",
                   Optional ByVal ShowSymbols As Boolean = False,
                   Optional ByVal XMax As Double = 0.0,
                   Optional ByVal XStep As Double = 0.0)
        MyBase.New()

        'Required for Windows Form Designer support
        InitializeComponent()

        Dim myPane = ZedGraphControl1.GraphPane
        myPane.Title.Text = Title
        myPane.XAxis.Title.Text = XLabel
        myPane.YAxis.Title.Text = YLabel
        _ShowSymbols = ShowSymbols
        ' Turns off ticks on the opposite sides, turns off zero lines, and puts the remaining
        ' ticks inside the plot area.
        myPane.YAxis.MajorTic.IsOpposite = False
        myPane.YAxis.MinorTic.IsOpposite = False
        myPane.XAxis.MajorTic.IsOpposite = False
        myPane.XAxis.MinorTic.IsOpposite = False
        myPane.YAxis.MajorGrid.IsZeroLine = False
        myPane.XAxis.MajorGrid.IsZeroLine = False
        myPane.XAxis.MajorTic.IsOutside = False
        myPane.XAxis.MinorTic.IsOutside = False
        myPane.YAxis.MajorTic.IsOutside = False
        myPane.YAxis.MinorTic.IsOutside = False
        myPane.YAxis.Scale.Align = ZedGraph.AlignP.Inside
        myPane.Legend.Position = ZedGraph.LegendPos.InsideTopRight
        myPane.Legend.Fill = New ZedGraph.Fill
        myPane.Legend.Border = New ZedGraph.Border(False, Color.AliceBlue, 0)
        If XMax <> 0.0 Then myPane.XAxis.Scale.Max = XMax
        If XStep <> 0.0 Then myPane.XAxis.Scale.MajorStep = XStep
        ' No grace beyond the right end, so a given XMax is the edge of the plot.
        myPane.XAxis.Scale.MaxGrace = 0.0
        ZedGraphControl1.IsShowHScrollBar = True
        ZedGraphControl1.IsShowVScrollBar = True
        ZedGraphControl1.IsAutoScrollRange = True

        ' Replaces the default tooltip text with the one built by MyPointValueEvent.
        AddHandler ZedGraphControl1.PointValueEvent, AddressOf MyPointValueEvent
    End Sub

    Public Sub SaveToFile(ByVal FileName As String)

        Dim myPane = ZedGraphControl1.GraphPane
        ' GDI+ opens the file itself, past Mono's mapping of backslash paths (MONO_IOMAP), so such a
        ' path is handed on in the platform's own form.
        If IO.Path.DirectorySeparatorChar <> "\"c Then FileName = FileName.Replace("\"c, IO.Path.DirectorySeparatorChar)

        ' Renders the pane as it stands to a bitmap, which is disposed after saving.
        Using Img As System.Drawing.Image = myPane.GetImage()
        ' The extension is lowercased, so ".PNG" and ".png" match the same case.
        Select Case System.IO.Path.GetExtension(FileName).ToLower()

            Case ".tif", ".tiff"
                Img.Save(FileName, System.Drawing.Imaging.ImageFormat.Tiff)
            Case ".emf"
                Img.Save(FileName, System.Drawing.Imaging.ImageFormat.Emf)
            Case ".wmf"
                Img.Save(FileName, System.Drawing.Imaging.ImageFormat.Wmf)
            Case ".bmp"
                Img.Save(FileName, System.Drawing.Imaging.ImageFormat.Bmp)
            Case ".gif"
                Img.Save(FileName, System.Drawing.Imaging.ImageFormat.Gif)
            Case ".jpg", ".jpeg"
                Img.Save(FileName, System.Drawing.Imaging.ImageFormat.Jpeg)
            Case ".png"
                Img.Save(FileName, System.Drawing.Imaging.ImageFormat.Png)
            ' An unknown or missing extension still writes PNG data, under the given name.
            Case Else
                Img.Save(FileName, System.Drawing.Imaging.ImageFormat.Png)
        End Select
        End Using
    End Sub

    Private Sub Plot_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Running = False
        ' Processes pending window messages so that work waiting on Running can react before the
        ' form closes.
        Windows.Forms.Application.DoEvents()

    End Sub

    Private Sub Plot_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        Running = True

    End Sub

    Private Sub Form1_Resize(ByVal sender As Object, ByVal e As EventArgs) _
            Handles MyBase.Resize
        SetSize()
    End Sub

    ''' <summary>
    ''' Keeps a 10-pixel margin on every side, so a 695 by 496 client gives a 675 by 476 chart.
    ''' </summary>
    ''' <summary>
    ''' The tooltip shown for the point under the mouse: the curve's label and the point's X and Y.
    ''' </summary>
    Private Function MyPointValueEvent(ByVal sender As ZedGraph.ZedGraphControl, ByVal pane As ZedGraph.GraphPane,
                                       ByVal curve As ZedGraph.CurveItem, ByVal iPt As Integer) As String
        ' iPt indexes the curve's own point list, as handed in by the control.
        Dim pt As ZedGraph.PointPair = curve(iPt)
        Return curve.Label.Text & ": " & pt.X.ToString("g6") & ", " & pt.Y.ToString("g6")
    End Function

    Private Sub SetSize()
        Dim LeftPoint As New Point(10, 10)
        Dim NewSize As New Size(ClientRectangle.Width - 20,
                                ClientRectangle.Height - 20)

        ZedGraphControl1.Location = LeftPoint
        ZedGraphControl1.Size = NewSize

    End Sub

End Class
