' Supplies the configuration side of a post processor that fits measured complex data to a linear
' combination of functions. The host reads its lists, names and extensions through the read-only
' properties, then hands the user's choices back through setPullDownSelections and
' setTextBoxContents, which only store them in private fields. Clone gives the host an independent
' deep copy of an instance, including those stored choices.
Imports Agilent.SA.Vsa
Imports Agilent.SA.Vsa.VsaWindow.MarkerTypes
Imports System.Runtime.InteropServices
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO
Imports alglib

Partial Public Module PostProcessorModule

    Partial Public Class Post_LinearFit
        Implements System.ICloneable
        ''' <summary>
        ''' Makes a deep copy by serializing the whole object graph into memory and reading it back,
        ''' so every field type reachable from this object must be serializable or Serialize throws.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim stream As MemoryStream = New MemoryStream()
            Dim formatter As Runtime.Serialization.Formatters.Binary.BinaryFormatter = New BinaryFormatter()
            formatter.Serialize(stream, Me)
            ' Rewinds the stream, because Serialize leaves the position at the end and Deserialize
            ' would otherwise find no data to read.
            stream.Seek(0, SeekOrigin.Begin)
            Return formatter.Deserialize(stream)
        End Function

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Each selection stays at -1 until setPullDownSelections assigns it.
        ''' </summary>
        Private myPullDownSelection1 As Integer = -1
        Private myPullDownSelection2 As Integer = -1
        Private myPullDownSelection3 As Integer = -1
        ''' <summary>
        ''' Starts empty and keeps whatever string setTextBoxContents last assigned.
        ''' </summary>
        Private myTextBoxContents As String = ""

        Public ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property getMultipleMeasurements() As String
            Get
                Return "The functions to be fit (.complex)"
            End Get
        End Property
        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                ' Holds one flag per pull-down list, in the same order as lists 1 to 3, and all
                ' three are False.
                Return {False, False, False}
            End Get
        End Property
        Public ReadOnly Property getNameList() As String()
            Get
                ' Lists nine named inputs in a fixed order, with start and stop of the fit first,
                ' then the replacement range, the weights and up to four additional fitting
                ' functions.
                Return {"Start fit at (GHz, .parameter)", _
                        "Stop fit at (GHz, .parameter)", _
                        "Replace fit with measured data starting at (GHz, .parameter)", _
                        "Replace fit with measured data ending at (GHz, .parameter)", _
                        "Weights (.complex)", _
                        "Additional fitting Function 1 (.complex)", _
                        "Additional fitting Function 2 (.complex)", _
                        "Additional fitting Function 3 (.complex)", _
                        "Additional fitting Function 4 (.complex)"}
            End Get
        End Property
        Private myFirstTime As Boolean = True

        Public ReadOnly Property SetFileExtensions() As String()
            Get
                Return {".meas", ".complex", ".parameter", ".sumofparameters", ".waveform"}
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
        Private myNumberFitFunctions As Integer = 0
        Public ReadOnly Property getPullDownList1() As String()
            Get
                ' Holds thirteen entries, and an index into this array picks the fixed-function
                ' model, with index 0 meaning that no fixed function is fitted.
                Return {"No fixed-function fit", _
                        "Fit a", _
                        "Fit q sqrt(x)", _
                        "Fit a + q sqrt(x)", _
                        "Fit bx", _
                        "Fit a + bx", _
                        "Fit a + q sqrt(x) + bx", _
                        "Fit cx^2", _
                        "Fit a + cx^2", _
                        "Fit a + bx + cx^2", _
                        "Fit a + bx + cx^2 + dx^3", _
                        "Fit a + q sqrt(x) + bx + cx^2 + dx^3", _
                        "Fit a x^-1 + b x^-2 + c x^-3 + d x^-4"}
            End Get
        End Property
        Public ReadOnly Property getPullDownList2() As String()
            Get
                ' Holds six entries, each choosing which part of the complex data is fitted, such
                ' as the complex values, the unwrapped phases or the real or imaginary parts.
                Return {"Fit the complex values.", _
                        "Unwrap and fit the phases.", _
                        "Unwrap, fit and de-trend the phases.", _
                        "Fit the real part of the data to the real parts of the functions.", _
                        "Fit the imaginary part of the data to the imaginary parts of the functions.", _
                        "Fit the imaginary part of the data to the real parts of the functions."}
            End Get
        End Property
        Public ReadOnly Property getPullDownList3() As String()
            Get
                ' Declaring the upper bound as 9 gives ten slots, indices 0 through 9.
                Dim myList(9) As String
                For ii As Integer = 0 To 9
                    ' Labels are one-based, so index 0 reads "Fit real/imaginary pair 1" and index
                    ' 9 reads "Fit real/imaginary pair 10".
                    myList(ii) = "Fit real/imaginary pair " & (1 + ii).ToString
                Next
                Return myList
            End Get
        End Property
        Public WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal value As Integer())
                ' Expects at least three elements, with elements 0, 1 and 2 matching pull-down
                ' lists 1, 2 and 3; a shorter array throws IndexOutOfRangeException.
                myPullDownSelection1 = value(0)
                myPullDownSelection2 = value(1)
                myPullDownSelection3 = value(2)
            End Set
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
        Public ReadOnly Property getDescription() As String()
            Get
                ' Nothing entries sit between the text lines of the description, and the weight
                ' line sets out the codes +1.0, -1.0 and -2.0.
                Return {"This post processor does a linear fit to a measurement.", _
                        Nothing, _
                        "Additional fitting functions filled with zeros are ignored.", _
                        Nothing, _
                        "Set the weights positive for normal weighting, +1.0 for uniform weighting, -1.0 to weight by amplitude of the signal, -2.0 to weight by the power in the signal.", _
                        Nothing, _
                        "Written by Jordan Ellis."}
            End Get
        End Property
        Public ReadOnly Property getResultExtension() As String
            Get
                Return ".complex"
            End Get
        End Property
        Public ReadOnly Property getTitle() As String
            Get
                Return "Linear fit to a measurement."
            End Get
        End Property
        Public ReadOnly Property setConditionLocations() As Integer()
            Get
                ' No condition locations are given, so the host receives Nothing here rather than
                ' an empty array.
                Return Nothing
            End Get
        End Property
        Public ReadOnly Property setConditionNameList() As String()
            Get
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property GetOutputNames() As String()
            Get
                ' Gives three output names, each beginning with a backslash: the fit itself and
                ' the real and imaginary parts of the fit parameters.
                Return {"\Fit", "\FitParametersReal", "\FitParametersImag"}
            End Get
        End Property
    End Class

End Module
