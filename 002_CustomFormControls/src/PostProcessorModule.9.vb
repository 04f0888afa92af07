Imports Complex_Number_Class
Imports System.Math
Imports System.IO
Imports System.Xml.Serialization

Partial Public Module PostProcessorModule
    <Serializable()> Partial Public Class Post_FitMeasuredData
        Implements ICloneable

        ''' <summary>
        ''' myModel is NonSerialized, so the deserialized copy has Nothing there. The model is
        ''' cloned separately and attached afterwards; when Me.myModel is Nothing, the copy keeps
        ''' Nothing.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            ' Clone makes its copy by round-tripping the whole object through BinaryFormatter in
            ' memory, so every field not marked NonSerialized comes back as a fresh copy and no
            ' array is shared with the original. A field whose type cannot be serialized makes
            ' Serialize throw.
            Dim a As New System.IO.MemoryStream
            Dim b As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
            b.Serialize(a, Me)
            ' The stream position sits at the end after Serialize, so it must be rewound before
            ' Deserialize can read the image back.
            a.Seek(0, System.IO.SeekOrigin.Begin)

            Dim Temp As Post_FitMeasuredData = CType(b.Deserialize(a), Post_FitMeasuredData)
            ' myModel is declared As Object, so this clone call is late-bound and resolved only at
            ' run time. It fails there if the model has no member by that name.
            If Not IsNothing(Me.myModel) Then Temp.myModel = Me.myModel.clone
            Return Temp
        End Function

        ''' <summary>
        ''' These stay at -1 until setPullDownSelections supplies the choices.
        ''' </summary>
        Private myPullDownSelection1 As Integer = -1
        ''' <summary>
        ''' Each selection holds an index into the matching pull-down list; for example,
        ''' myPullDownSelection2 = 1 chooses "Norm stopping condition".
        ''' </summary>
        Private myPullDownSelection2 As Integer = -1
        Private myPullDownSelection3 As Integer = -1
        ''' <summary>
        ''' Starts empty and stays empty until setTextBoxContents stores the model or cascade
        ''' location.
        ''' </summary>
        Private myTextBoxContents As String = ""

        ''' <summary>
        ''' These four arrays start as Nothing. They are serialized with the object, so Clone gives
        ''' the copy its own arrays.
        ''' </summary>
        Dim myDistributionLimits() As Double
        Dim myAllowForceNewValues() As Boolean
        Dim myForceNewValues() As Boolean
        Dim myNewValues() As Double

        ''' <summary>
        ''' Excluded from serialization. Clone copies it explicitly, and any other serialized copy
        ''' loses it.
        ''' </summary>
        <NonSerialized()> Dim myModel As Object
        ''' <summary>
        ''' Starts True on a new instance. Clone carries the current value across, so a copy made
        ''' later does not reset it.
        ''' </summary>
        Dim myFirstTime As Boolean = True

        Dim myMechanismListModel As Complex_Number_Class.MechanismList
        ''' <summary>
        ''' Starts at zero on each new instance, and Clone copies the current count.
        ''' </summary>
        Dim myForcedValuesCount As Integer = 0
        Dim myX() As Double
        Dim myXDistLimit() As Double
        Dim myScales() As Double

        Dim myRealMatrix0 As RealMatrix


        Dim mMax As Integer
        Dim mMin As Integer


        ''' <summary>
        ''' A constant False, so the caller never receives all multiple measurements in one call.
        ''' </summary>
        Public ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Always an empty string, to go with the False from getAllMultipleMeasurementsAtOnce.
        ''' </summary>
        Public ReadOnly Property getMultipleMeasurements() As String
            Get
                Return ""
            End Get
        End Property


        ''' <summary>
        ''' Holds one flag per pull-down, matching the three lists below. All of them are False, so
        ''' no selection asks for a reset.
        ''' </summary>
        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Return New Boolean() {False, False, False}
            End Get
        End Property
        Public ReadOnly Property getNameList() As String()
            Get
                Return {"Corrected S-parameter measurements to be fitted (.meas)"}
            End Get
        End Property

        ''' <summary>
        ''' Lists three input extensions; getResultExtension returns the first of them.
        ''' </summary>
        Public ReadOnly Property SetFileExtensions() As String()
            Get
                Return New String() {".s2p", ".meas", ".meas_archive"}
            End Get
        End Property

        ''' <summary>
        ''' Returns a constant -1, the same value setTimeList returns.
        ''' </summary>
        Public ReadOnly Property setFrequencyList() As Integer
            Get
                Return -1
            End Get
        End Property

        Public ReadOnly Property setTimeList() As Integer
            Get
                Return -1
            End Get
        End Property

        Public ReadOnly Property getPullDownList1() As String()
            Get
                ' Index 0 fits both ports, 1 fits port 1 only, 2 fits port 2 only.
                Return New String() {"Fit both ports", "Fit port 1 only", "Fit port 2 only"}
            End Get
        End Property

        Public ReadOnly Property getPullDownList2() As String()
            Get
                ' The selected index picks one of three stopping conditions, in this order.
                Return New String() {"Gradient stopping condition", _
                                     "Norm stopping condition", _
                                     "Delta x stopping condition"}
            End Get
        End Property


        Public ReadOnly Property getPullDownList3() As String()
            Get
                ' Index 0 fits all frequencies. By its label, each higher index names a fitting
                ' window whose lower edge is also the frequency below which measurements are
                ' replaced. Example: index 3 fits 20 MHz to 100 MHz and replaces measurements
                ' below 20 MHz.
                Return New String() {"Fit over all frequencies.", _
                                     "Fit from 5 MHz to 20 MHz, replace measurements below 5 MHz.", _
                                     "Fit from 10 MHz to 50 MHz, replace measurements below 10 MHz.", _
                                     "Fit from 20 MHz to 100 MHz, replace measurements below 20 MHz.", _
                                     "Fit from 50 MHz to 200 MHz, replace measurements below 50 MHz.", _
                                     "Fit from 100 MHz to 500 MHz, replace measurements below 100 MHz.", _
                                     "Fit from 200 MHz to 1 GHz, replace measurements below 200 MHz.", _
                                     "Fit from 500 MHz to 2 GHz, replace measurements below 500 MHz.", _
                                     "Fit from 1 GHz to 5 GHz, replace measurements below 1 GHz.", _
                                     "Fit from 2 GHz to 10 GHz, replace measurements below 2 GHz.", _
                                     "Fit from 5 GHz to 20 GHz, replace measurements below 5 GHz.", _
                                     "Fit from 10 GHz to 50 GHz, replace measurements below 10 GHz.", _
                                     "Fit from 20 GHz to 100 GHz, replace measurements below 20 GHz.", _
                                     "Fit from 50 GHz to 200 GHz, replace measurements below 50 GHz."}
            End Get
        End Property

        ''' <summary>
        ''' value needs at least three entries. A shorter array throws IndexOutOfRangeException
        ''' after the earlier selections are stored.
        ''' </summary>
        Public WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal value As Integer())
                ' If value is Nothing, this first read throws before any selection changes. The
                ' three assignments run in index order.
                Me.myPullDownSelection1 = value(0)
                Me.myPullDownSelection2 = value(1)
                Me.myPullDownSelection3 = value(2)

            End Set
        End Property

        Public ReadOnly Property getTextBoxDescription() As String
            Get
                Return "Location of model or cascade"
            End Get
        End Property

        ''' <summary>
        ''' The value is stored as given, with no check, so Nothing or an empty string is kept
        ''' unchanged.
        ''' </summary>
        Public WriteOnly Property setTextBoxContents() As String
            Set(ByVal value As String)
                myTextBoxContents = value
            End Set
        End Property

        Public ReadOnly Property getDescription() As String()
            Get
                ' The five-entry array alternates text and Nothing, so the three text paragraphs
                ' sit at indexes 0, 2 and 4, with Nothing at 1 and 3.
                Dim a As String() = {"This post processor fits a model to the corrected scattering parameters of one-port calibration standards. The target frequencies are set in the Run>Set frequencies pull-down menu.", _
                                     Nothing, _
                                     "Parameters in the model you want to fit should be set so that they can be varied. The uncertainties in the parameters of the model will be used to set the scales used in the optimization algorithm.", _
                                     Nothing, _
                                     "Written by Jordan Hale."}
                Return a
            End Get
        End Property


        Public ReadOnly Property getResultExtension() As String
            Get
                ' Results take the .s2p extension even when the input was a .meas or .meas_archive
                ' file.
                Return ".s2p"
            End Get
        End Property

        Public ReadOnly Property getTitle() As String
            Get
                Return "PELSALIO physical-model fitting routine."
            End Get
        End Property


        Public ReadOnly Property setConditionLocations() As Integer()
            Get
                ' Returns Nothing rather than an empty array, so a caller must test for Nothing
                ' before reading a length or index.
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property setConditionNameList() As String()
            Get
                ' Returns Nothing, just as setConditionLocations does, so no condition names are
                ' supplied.
                Return Nothing
            End Get
        End Property


    End Class

End Module
