' A stand-in for the 89600 vector signal analyser software (Agilent.SA.Vsa): only the members the post-processor
' "EVM from Agilent VSA Software" calls. It reads the recording file it is given (TEXT format: "Name<TAB>Value"
' header lines, a line "Y", then one real sample a line) and, on Restart, analyses the band Center ± Span/2 of its
' spectrum. It demodulates nothing: the summaries it can measure from the spectrum alone are FreqErr (peak frequency
' minus Center, Hz) and SigToNoise (peak bin power over the rest of the band, dB); every other summary is "***", the
' analyser's mark for a value it could not measure.
Imports System.IO
Imports MathNet.Numerics.IntegralTransforms

Public Class ApplicationFactory
    Public Shared Function Create() As Application
        Return New Application
    End Function
    Public Shared Function Create(ByVal CreateNew As Boolean) As Application
        Return New Application
    End Function
End Class

Public Class Application
    Public Property IsVisible As Boolean
    Public Property Title As String = ""
    Public ReadOnly Property Measurements As New MeasurementCollection
    Public ReadOnly Property Display As New Display

    Public Sub New()
        Display.Owner = Me
    End Sub

    ' A setup file names the analyser state; the stand-in keeps only its name and starts a fresh measurement.
    Public Sub RecallSetup(ByVal FileName As String)
        If Not File.Exists(FileName) Then Throw New FileNotFoundException("Setup file not found.", FileName)
        Measurements.SelectedItem = New Measurement
    End Sub
End Class

Public Class MeasurementCollection
    Public Property SelectedItem As New Measurement
End Class

Public Class Measurement
    Public ReadOnly Property Input As New Input
    Public ReadOnly Property Frequency As New Frequency
    Public ReadOnly Property Data As New MeasurementData

    Public Sub Pause()
    End Sub

    Public Sub Restart()
        Dim Samples As List(Of Double) = Input.Recording.Samples
        Data.Clear()
        If Samples.Count < 2 OrElse Input.Recording.XDelta <= 0 Then Exit Sub
        Dim Spectrum(Samples.Count - 1) As System.Numerics.Complex
        For k As Integer = 0 To Samples.Count - 1
            Spectrum(k) = Samples(k)
        Next
        Fourier.Forward(Spectrum, FourierOptions.Matlab)
        Dim BinWidth As Double = 1.0 / (Samples.Count * Input.Recording.XDelta)
        Dim Low As Double = Frequency.Center - Frequency.Span / 2, High As Double = Frequency.Center + Frequency.Span / 2
        Dim PeakBin As Integer = -1, PeakPower As Double = 0, BandPower As Double = 0
        For k As Integer = 0 To Samples.Count \ 2
            Dim f As Double = k * BinWidth
            If f >= Low AndAlso f <= High Then
                Dim p As Double = Spectrum(k).Magnitude ^ 2
                BandPower += p
                If p > PeakPower Then PeakPower = p : PeakBin = k
            End If
        Next
        If PeakBin < 0 Then Exit Sub
        Data.SetValue("FreqErr", PeakBin * BinWidth - Frequency.Center, "Hz")
        If BandPower > PeakPower Then Data.SetValue("SigToNoise", 10 * Math.Log10(PeakPower / (BandPower - PeakPower)), "dB")
    End Sub
End Class

Public Class Frequency
    Public Property Center As Double
    Public Property Span As Double
End Class

Public Class Input
    Public ReadOnly Property Recording As New Recording
End Class

Public Class Recording
    Friend Samples As New List(Of Double)
    Friend XDelta As Double

    Public Sub RecallFile(ByVal FileName As String, ByVal Format As String)
        If Format <> "TEXT" Then Throw New NotSupportedException("The stand-in reads TEXT recordings only.")
        Samples.Clear()
        XDelta = 0
        Dim InData As Boolean = False
        For Each Line As String In File.ReadAllLines(FileName)
            If InData Then
                If Line.Trim <> "" Then Samples.Add(Double.Parse(Line, Globalization.CultureInfo.InvariantCulture))
            ElseIf Line.Trim = "Y" Then
                InData = True
            Else
                Dim Parts() As String = Line.Split(Chr(9))
                If Parts.Length = 2 AndAlso Parts(0) = "XDelta" Then XDelta = Double.Parse(Parts(1), Globalization.CultureInfo.InvariantCulture)
            End If
        Next
    End Sub
End Class

Public Class Display
    Friend Owner As Application
    Public ReadOnly Property Traces As New TraceCollection(Me)
End Class

Public Class TraceCollection
    Private myDisplay As Display
    Friend Sub New(ByVal Display As Display)
        myDisplay = Display
    End Sub
    ' Four traces (A to D), each showing the selected measurement.
    Public Property SelectedIndex As Integer
    Public ReadOnly Property SelectedItem As Trace
        Get
            If SelectedIndex < 0 OrElse SelectedIndex > 3 Then Throw New ArgumentOutOfRangeException("SelectedIndex")
            Return New Trace(myDisplay.Owner.Measurements.SelectedItem.Data)
        End Get
    End Property
End Class

Public Class Trace
    Public ReadOnly Property MeasurementData As MeasurementData
    Friend Sub New(ByVal Data As MeasurementData)
        MeasurementData = Data
    End Sub
End Class

Public Class MeasurementData
    Private Shared ReadOnly Names() As String = {"EvmRms", "EvmPeak", "MagErrRms", "MagErrPeak", "PhaseErrRms", _
        "PhaseErrPeak", "SigToNoise", "FreqErr", "IqOffset", "QuadErr", "IqGainImbalance"}
    Private Values As New Dictionary(Of String, Object)
    Private Units As New Dictionary(Of String, String)

    Friend Sub Clear()
        Values.Clear()
        Units.Clear()
    End Sub
    Friend Sub SetValue(ByVal Name As String, ByVal Value As Double, ByVal Unit As String)
        Values(Name) = Value
        Units(Name) = Unit
    End Sub

    Public ReadOnly Property SummaryNames As String()
        Get
            Return Names
        End Get
    End Property
    Public ReadOnly Property Summary(ByVal Name As String) As Object
        Get
            If Values.ContainsKey(Name) Then Return Values(Name)
            Return "***"
        End Get
    End Property
    Public ReadOnly Property SummaryUnit(ByVal Name As String) As String
        Get
            If Units.ContainsKey(Name) Then Return Units(Name)
            Return ""
        End Get
    End Property
End Class
