Partial Public Module PostProcessorModule
    <Serializable()> _
    Partial Public Class Post_Extract_s1p_from_snp
        Implements ICloneable

        ''' <summary>
        ''' Deep copy through binary serialization. Every field must be of a serializable type, or
        ''' Serialize throws.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone

            Dim RetStream As New IO.MemoryStream
            Dim BinFormatter As _
                   New Runtime.Serialization.Formatters.Binary.BinaryFormatter

            BinFormatter.Serialize(RetStream, Me)
            ' Serialize leaves the stream at its end. Without rewinding, Deserialize would start
            ' reading past the data.
            RetStream.Seek(0, IO.SeekOrigin.Begin)

            ' Deserialize returns an Object, so using the copy as this class needs a cast; the
            ' copy holds its own values for the three selections, the text box contents and the
            ' extension.
            Return BinFormatter.Deserialize(RetStream)

        End Function

        ''' <summary>
        ''' The three selection fields follow the three pull-down lists in order, and each holds the
        ''' zero-based index chosen in its list.
        ''' </summary>
        Private myPullDownSelection1, myPullDownSelection2, myPullDownSelection3 As Integer
        ''' <summary>
        ''' myFileExtention is what getResultExtension reports, so the result type follows this
        ''' field rather than a fixed string.
        ''' </summary>
        Private myTextBoxContents, myFileExtention As String

        Public Sub New()

            ' -1 lies outside every index of the eight-entry lists, so a selection that was never
            ' set can be told apart from port 1, which is index 0.
            myPullDownSelection1 = -1
            myPullDownSelection2 = -1
            myPullDownSelection3 = -1
            ' Starts as an empty string rather than Nothing, so the field holds a string even
            ' before setTextBoxContents is called.
            myTextBoxContents = ""
            ' The result extension starts as .w1p.
            myFileExtention = ".w1p"

        End Sub

        ''' <summary>
        ''' These answers are fixed and do not depend on any field of the instance.
        ''' </summary>
        Public ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return False
            End Get
        End Property
        Public ReadOnly Property getMultipleMeasurements() As String
            Get
                Return "Input .snp or .wnp files"
            End Get
        End Property
        Public ReadOnly Property getTextBoxDescription() As String
            Get
                Return ""
            End Get
        End Property
        ''' <summary>
        ''' Write-only: the value replaces myTextBoxContents whole, and assigning Nothing would undo
        ''' the empty-string default set in New.
        ''' </summary>
        Public WriteOnly Property setTextBoxContents() As String
            Set(ByVal value As String)
                myTextBoxContents = value
            End Set
        End Property
        ''' <summary>
        ''' Holds one False per pull-down list, in the same order as getPullDownList1 to
        ''' getPullDownList3.
        ''' </summary>
        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                getResetOnPullDownSelect = {False, False, False}
            End Get
        End Property
        Public ReadOnly Property getNameList() As String()
            Get
                getNameList = Nothing
            End Get
        End Property
        ''' <summary>
        ''' Lists sixteen extensions: two- through eight-port .s and .w files, plus .meas and
        ''' .meas_archive. No one-port .s1p or .w1p appears, although a one-port file is what this
        ''' class extracts.
        ''' </summary>
        Public ReadOnly Property SetFileExtensions() As String()
            Get
                ' The bound 15 gives 16 slots. Adding an extension means raising the bound, or the
                ' new index throws.
                Dim myStringArray(15) As String
                myStringArray(0) = ".w2p"
                myStringArray(1) = ".meas"
                myStringArray(2) = ".meas_archive"
                myStringArray(3) = ".w3p"
                myStringArray(4) = ".w4p"
                myStringArray(5) = ".s2p"
                myStringArray(6) = ".s3p"
                myStringArray(7) = ".s4p"
                myStringArray(8) = ".s5p"
                myStringArray(9) = ".s6p"
                myStringArray(10) = ".s7p"
                myStringArray(11) = ".s8p"
                myStringArray(12) = ".w5p"
                myStringArray(13) = ".w6p"
                myStringArray(14) = ".w7p"
                myStringArray(15) = ".w8p"
                SetFileExtensions = myStringArray
            End Get
        End Property
        ''' <summary>
        ''' This returns -2, where the single-input processors return 0. The description ties the
        ''' frequency list to the input files rather than to the first input.
        ''' </summary>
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
        ''' <summary>
        ''' The entry at index k names port k+1, so a stored selection of 2 from this list means
        ''' port 3.
        ''' </summary>
        Public ReadOnly Property getPullDownList1() As String()
            Get
                ' Eight ports are offered, matching the highest .s8p and .w8p extensions accepted.
                Dim myStringArray(7) As String
                myStringArray(0) = "Derive .s1p or .w1p from port 1"
                myStringArray(1) = "Derive .s1p or .w1p from port 2"
                myStringArray(2) = "Derive .s1p or .w1p from port 3"
                myStringArray(3) = "Derive .s1p or .w1p from port 4"
                myStringArray(4) = "Derive .s1p or .w1p from port 5"
                myStringArray(5) = "Derive .s1p or .w1p from port 6"
                myStringArray(6) = "Derive .s1p or .w1p from port 7"
                myStringArray(7) = "Derive .s1p or .w1p from port 8"
                getPullDownList1 = myStringArray
            End Get
        End Property
        ''' <summary>
        ''' The mapping matches list 1: index 0 is the source drive on port 1 and index 7 is the
        ''' drive on port 8.
        ''' </summary>
        Public ReadOnly Property getPullDownList2() As String()
            Get
                Dim myStringArray(7) As String
                myStringArray(0) = "Source drive on port 1"
                myStringArray(1) = "Source drive on port 2"
                myStringArray(2) = "Source drive on port 3"
                myStringArray(3) = "Source drive on port 4"
                myStringArray(4) = "Source drive on port 5"
                myStringArray(5) = "Source drive on port 6"
                myStringArray(6) = "Source drive on port 7"
                myStringArray(7) = "Source drive on port 8"
                getPullDownList2 = myStringArray
            End Get
        End Property

        Public ReadOnly Property getPullDownList3() As String()
            Get
                ' The third list is Nothing, so no list gives a meaning to the index stored in
                ' myPullDownSelection3.
                getPullDownList3 = Nothing
            End Get
        End Property
        ''' <summary>
        ''' Values are stored without range checks, so -1 or an index past 7 passes through
        ''' unchanged. Entries beyond index 2 are ignored, and an array shorter than three throws
        ''' before the later fields are assigned.
        ''' </summary>
        Public WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal value() As Integer)
                ' value must hold at least three entries even though the third pull-down list is
                ' Nothing.
                myPullDownSelection1 = value(0)
                myPullDownSelection2 = value(1)
                myPullDownSelection3 = value(2)
            End Set
        End Property
        ''' <summary>
        ''' Builds five entries: the main paragraph, Nothing, the frequency-list note, Nothing and a
        ''' closing line. Any reader of this array meets null elements at indices 1 and 3.
        ''' </summary>
        Public ReadOnly Property getDescription() As String()
            Get
                Dim myStringArray(4) As String
                myStringArray(0) = "This post processor extracts a .s1p or .w1p file from a .snp or .wnp file. This is useful when measuring a Harmonic Phase " & _
                    "Reference with drive on some other port, and for creating one-port definitions."
                myStringArray(1) = Nothing
                myStringArray(2) = "The default frequency list is determined from the input files to the post processor."
                myStringArray(3) = Nothing
                myStringArray(4) = "Written by Sam Porter."
                getDescription = myStringArray
            End Get
        End Property
        ''' <summary>
        ''' Within this class myFileExtention is assigned only in New, so this reports .w1p. A copy
        ''' made by Clone keeps whatever value the field held.
        ''' </summary>
        Public ReadOnly Property getResultExtension() As String
            Get
                Return myFileExtention
            End Get
        End Property
        ''' <summary>
        ''' The title is rebuilt from a fixed string on each read.
        ''' </summary>
        Public ReadOnly Property getTitle() As String
            Get
                Dim myTitle As String = "Extract .s1p or .w1p file from .snp or .wnp file."
                getTitle = myTitle
            End Get
        End Property
        ''' <summary>
        ''' Despite the set prefix, setConditionLocations and setConditionNameList are read-only.
        ''' Both return Nothing rather than empty arrays, so readers must handle a null result.
        ''' </summary>
        Public ReadOnly Property setConditionLocations() As Integer()
            Get
                setConditionLocations = Nothing
            End Get
        End Property
        Public ReadOnly Property setConditionNameList() As String()
            Get
                setConditionNameList = Nothing
            End Get
        End Property


    End Class
End Module
