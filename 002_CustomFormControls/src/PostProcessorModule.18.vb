' Two post-processor classes describe themselves to a host through read-only properties (title,
' description, input names, pull-down lists, accepted extensions) and take the user's choices
' through setPullDownSelections and setTextBoxContents. In Post_WnP_To_SnP, getRealMatrix checks
' one wave measurement against the selected port count, converts it with WnP_to_SnP, and can then
' turn each frequency's S-matrix into mixed-mode form. Selections must be set before getRealMatrix
' or getResultExtension is read, because both take the port count from the first selection. Errors
' set ErrorReport and FatalError on the MechanismList and return a one-column placeholder matrix.
' Post_WnP_To_SnP_Improved has the same kind of configuration, adds a switch-term choice, and
' reports myExtension as its result extension.
Imports System.IO
Imports Agilent.SA.Vsa

Imports System.Reflection

Imports Agilent.SA.Vsa.VsaEnums


Imports System.Security.Permissions

Imports Complex_Number_Class

Partial Public Module PostProcessorModule

#Region "EXTRACT FUNCTION: .snp from .wnp"

    <Serializable()> Public Class Post_WnP_To_SnP
        Implements System.ICloneable

        ''' <summary>
        ''' Selections hold zero-based indices into the matching pull-down lists, and -1 means
        ''' nothing was chosen. Selection 1 indexes getPullDownList1, so the port count is this
        ''' value plus one.
        ''' </summary>
        Private myPullDownSelection1 As Integer = -1
        ''' <summary>
        ''' Index 1 here picks "Differential" in getPullDownList2, which getRealMatrix checks to
        ''' start the mixed-mode transform.
        ''' </summary>
        Private myPullDownSelection2 As Integer = -1
        Private myPullDownSelection3 As Integer = -1
        Private myTextBoxContents As String = ""

        Public Function Clone() As Object Implements System.ICloneable.Clone
            ' A shallow copy is enough because every field is an Integer or a String, so a clone
            ' shares no mutable state with the original.
            Return Me.MemberwiseClone()
        End Function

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

        ReadOnly Property getTextBoxDescription() As String
            Get
                Return ""
            End Get
        End Property

        WriteOnly Property setTextBoxContents() As String
            Set(ByVal value As String)
                Me.myTextBoxContents = value
            End Set
        End Property

        ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Return {False, False, False}
            End Get
        End Property

        ReadOnly Property getNameList() As String()
            Get
                ' One named input means getRealMatrix reads only MechValues(0).
                Return {"Wave file (.wnp)"}
            End Get
        End Property

        ReadOnly Property SetFileExtensions() As String()
            Get
                ' A bound of 17 gives 18 slots: two archive types, then 16 wave types filled by
                ' the loop.
                Dim myExtensions(17) As String
                myExtensions(0) = ".meas"
                myExtensions(1) = ".meas_archive"
                For i As Integer = 1 To 16
                    ' Slot i+1 holds the i-port wave extension. For example, i = 3 writes ".w3p"
                    ' into slot 4, and i = 16 fills the last slot, 17.
                    myExtensions(i + 1) = ".w" + i.ToString + "p"
                Next
                Return myExtensions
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
                Return {"1 port", "2 port", "3 port", "4 port", "5 port", "6 port", "7 port", "8 port"}
            End Get
        End Property

        ReadOnly Property getPullDownList2() As String()
            Get
                Return {"Standard single-ended", "Differential (even number of ports only)"}
            End Get
        End Property

        ReadOnly Property getPullDownList3() As String()
            Get
                ' Nothing here, unlike an empty array, leaves the third pull-down without any
                ' list.
                Return Nothing
            End Get
        End Property

        WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal value As Integer())
                ' The array must have at least three elements, or these reads throw an index
                ' exception.
                Me.myPullDownSelection1 = value(0)
                Me.myPullDownSelection2 = value(1)
                Me.myPullDownSelection3 = value(2)
            End Set
        End Property

        'Returns a description of the function (with a line break between each string). 
        ReadOnly Property getDescription() As String()
            Get
                Return {"This post processor converts a series of wave measurements, each with the drive turned on at one of the ports, into scattering-parameter measurements.", _
                        "The calculation assumes that the device being measured is linear. The default frequency list is determined from the first input to the post processor.", _
                        "Differential scattering parameters can be calculated when the number of ports is even. The definitions used can be found in Allan Huynh, Pär Håkansson and Shaofang Gong, Mixed-Mode S-Parameter Conversion for Networks with Coupled Differential Signals, Proc. 37th European Microwave Conference, pp. 238-241, October 2007 and in Andrea Ferrero and Marco Pirola, Generalized Mixed-Mode S-Parameters, IEEE Trans. Microwave Theory Tech., pp. 458-463, vol. 54, no. 1, January 2006.", _
                        "", _
                        "Written by Sam Example."}
            End Get
        End Property

        ReadOnly Property getResultExtension() As String
            Get
                ' The extension follows the selected port count. Selection index 1 (2 ports) gives
                ' ".s2p", while the unset default of -1 gives ".s0p".
                Return ".s" + (myPullDownSelection1 + 1).ToString + "p"
            End Get
        End Property

        ReadOnly Property getTitle() As String
            Get
                Return "Calculate scattering parameters from .wnp files"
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

        ''' <summary>
        ''' Validates the first input as an n-port wave file, converts it to S-parameters, and
        ''' optionally applies the differential transform before returning it in the host's array
        ''' form.
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As Complex_Number_Class.MechanismList, ByVal MultipleModelInput As Object()) As Object()

            ' The default selection of -1 yields 0 ports, which the next check rejects.
            Dim myNumberOfInputPorts As Integer = myPullDownSelection1 + 1
            Dim myWaveMeasurementData As RealMatrix
            Dim myWnP_Data As RealMatrix
            Dim myNumberOfOutputPorts As Integer

            ' This empty matrix has one row per frequency and is returned from every error branch,
            ' so the host always gets a correctly sized result.
            Dim myNewData As New RealMatrix(MechanismList1.FrequencyList.NRows, 1, "")

            If (myNumberOfInputPorts < 1) Then
                MechanismList1.ErrorReport = "The ports were not set."
                MechanismList1.FatalError = True
                Return PostProcessorModule.ToArray(myNewData)
            End If

            ' MechValues is typed as Object, so getSParams is bound late at run time.
            myWaveMeasurementData = MechValues(0).getSParams(MechanismList1)

            'Check number of columns
            If Not myWaveMeasurementData.NCols = 1 + 4 * myNumberOfInputPorts * myNumberOfInputPorts Then
                ' A wave file needs one frequency column plus four columns for each drive/receive
                ' port pair. For 2 ports that is 1 + 4*2*2 = 17 columns.
                MechanismList1.ErrorReport = "The number of columns in the .wnp file was incorrect."
                MechanismList1.FatalError = True
                Return PostProcessorModule.ToArray(myNewData)
            End If

            'Check data type
            If Not myWaveMeasurementData.DataType = ".w" + myNumberOfInputPorts.ToString + "p" Then
                ' The stored data type must agree with the selected port count, so a 3-port
                ' selection accepts only ".w3p".
                MechanismList1.ErrorReport = "The data type " & myWaveMeasurementData.DataType & " of the .wnp file was incorrect."
                MechanismList1.FatalError = True
                Return PostProcessorModule.ToArray(myNewData)
            End If

            'Check number of frequency points
            If Not myWaveMeasurementData.NRows = MechanismList1.FrequencyList.NRows Then
                ' The row count must match the frequency list because the placeholder and later
                ' per-row loops are sized by that list.
                MechanismList1.ErrorReport = "The number of frequencies in the .wnp files are inconsistent."
                MechanismList1.FatalError = True
                Return PostProcessorModule.ToArray(myNewData)
            End If

            ' The conversion itself happens in RealMatrix.WnP_to_SnP, and its result is what gets
            ' returned and optionally transformed below.
            myWnP_Data = myWaveMeasurementData.WnP_to_SnP()


            ' The output port count comes from the converted matrix, not from the pull-down, so
            ' the even-port test uses the actual result.
            myNumberOfOutputPorts = myWnP_Data.NPorts

            ' The parity test doubles CInt(n/2). For n = 4 this gives 4, which matches. For n = 3,
            ' CInt(1.5) rounds to 2 and gives 4, and for n = 5, CInt(2.5) rounds to 2 and gives 4,
            ' so odd counts fail either way. The n > 0 term excludes an empty result.
            If ((myPullDownSelection2 = 1) And ((2 * CInt(myNumberOfOutputPorts / 2)) = myNumberOfOutputPorts) And myNumberOfOutputPorts > 0) Then 'differential calculation selected and even number of ports
                Dim Minv_split As ComplexMatrix
                Dim M_split_temp As ComplexMatrix
                Dim M_split As ComplexMatrix
                'create M matrix
                Dim C As New Complex_Number_Class.Complex(1 / Math.Sqrt(2), 0)

                M_split_temp = New ComplexMatrix(myNumberOfOutputPorts, myNumberOfOutputPorts)
                M_split = New ComplexMatrix(myNumberOfOutputPorts, myNumberOfOutputPorts)

                ' Each port pair (2i-1, 2i) produces a difference row i with +C and -C and a sum
                ' row i + n/2 with +C twice. For n = 4, rows 1-2 are the differential modes of
                ' pairs (1,2) and (3,4), and rows 3-4 are the common modes.
                For i As Integer = 1 To CInt(myNumberOfOutputPorts / 2.0)
                    M_split_temp.Element(i, 2 * i - 1) = C
                    M_split_temp.Element(i, 2 * i) = -C
                    ' The index i + n/2.0 is always a whole number here because n is even, so CInt
                    ' does not round.
                    M_split_temp.Element(CInt(i + myNumberOfOutputPorts / 2.0), 2 * i - 1) = C
                    M_split_temp.Element(CInt(i + myNumberOfOutputPorts / 2.0), 2 * i) = C
                Next i

                ' The inverse is computed once, outside the frequency loop, because M is the same
                ' at every frequency.
                Minv_split = M_split_temp ^ (-1)


                For i As Integer = 1 To myWnP_Data.NRows
                    ' Each frequency's S-matrix is replaced in place by M·S·M⁻¹, so the returned
                    ' matrix holds mixed-mode parameters in the same row layout.
                    myWnP_Data.SMatrix(i) = M_split_temp * myWnP_Data.SMatrix(i) * Minv_split
                Next i
            End If

            ' The single-ended result is returned unchanged when differential mode is not selected
            ' or the port count is odd.
            Return PostProcessorModule.ToArray(myWnP_Data)
        End Function
    End Class

#End Region

#Region "EXTRACT FUNCTION: .snp from .wnp with switch term information"

    <Serializable()> Partial Public Class Post_WnP_To_SnP_Improved
        Implements System.ICloneable

        ''' <summary>
        ''' This class keeps its own copies of the selection state, separate from Post_WnP_To_SnP,
        ''' so the two processors do not share settings.
        ''' </summary>
        Private myPullDownSelection1 As Integer = -1
        Private myPullDownSelection2 As Integer = -1
        Private myPullDownSelection3 As Integer = -1
        Private myTextBoxContents As String = ""
        ''' <summary>
        ''' This field starts empty and is exactly what getResultExtension reports.
        ''' </summary>
        Private myExtension As String = ""

        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function

        WriteOnly Property setTextBoxContents() As String
            Set(ByVal value As String)
                Me.myTextBoxContents = value
            End Set
        End Property
        ReadOnly Property getTextBoxDescription() As String
            Get
                Return ""
            End Get
        End Property

        ReadOnly Property getMultipleMeasurements() As String
            Get
                ' Unlike the first class, this one gives a label for multiple wave-file inputs.
                Return "Wave files (.wnp)"
            End Get
        End Property


        ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return False
            End Get
        End Property

        ReadOnly Property setFrequencyList() As Integer
            Get
                Return -2
            End Get
        End Property

        ReadOnly Property setConditionNameList() As String()
            Get
                ' A one-element array with an empty name and location -1 is used here, where the
                ' first class returns Nothing.
                Return {""}
            End Get
        End Property

        ReadOnly Property setConditionLocations() As Integer()
            Get
                Return {-1}
            End Get

        End Property
        ReadOnly Property setTimeList() As Integer
            Get
                Return -1
            End Get
        End Property

        ReadOnly Property getResultExtension() As String
            Get

                Return Me.myExtension
            End Get

        End Property

        'Returns a list of strings corresponding to the names of variables in getRealMatrix
        ReadOnly Property getNameList() As String()
            Get
                Return Nothing
            End Get
        End Property
        ReadOnly Property getPullDownList1() As String()
            Get
                Return Nothing
            End Get
        End Property
        ReadOnly Property getPullDownList2() As String()
            Get
                ' Index 2, "Extract switch terms", is an option only this class offers; indices 0
                ' and 1 mirror the first class.
                Return {"Standard single-ended", "Differential (even number of ports only)", "Extract switch terms"}

            End Get
        End Property
        ReadOnly Property getPullDownList3() As String()
            Get
                Return Nothing
            End Get
        End Property

        WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal value As Integer())
                ' As in the first class, the array must have at least three elements.
                Me.myPullDownSelection1 = value(0)
                Me.myPullDownSelection2 = value(1)
                Me.myPullDownSelection3 = value(2)

            End Set
        End Property

        ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Return {False, False, False}
            End Get
        End Property


        'Returns a description of the function (with a line break between each string). 
        ReadOnly Property getDescription() As String()
            Get
                Return {"This post processor converts a series of wave measurements, each with the drive turned on at one of the ports, into scattering-parameter measurements.", _
                        "The calculation assumes that the device being measured is linear. The default frequency list is determined from the first input to the post processor.", _
                        "Differential scattering parameters can be calculated when the number of ports is even. The definitions used can be found in Allan Huynh, Pär Håkansson and Shaofang Gong, Mixed-Mode S-Parameter Conversion for Networks with Coupled Differential Signals, Proc. 37th European Microwave Conference, pp. 238-241, October 2007 and in Andrea Ferrero and Marco Pirola, Generalized Mixed-Mode S-Parameters, IEEE Trans. Microwave Theory Tech., pp. 458-463, vol. 54, no. 1, January 2006.", _
                        "It is also possible to extract the switch terms from this post processor. However, .wnp measurements and the converted .snp measurements should not be corrected with these switch terms because the switch-term information is already considered when .wnp data is transformed to .snp data.", _
                        "", _
                        "Written by Sam Example."}
            End Get
        End Property

        ReadOnly Property getTitle() As String
            Get
                Return "Calculate scattering parameters from .wnp files"
            End Get
        End Property
        ReadOnly Property SetFileExtensions() As String()
            Get
                ' This builds the same 18-entry list of accepted extensions as Post_WnP_To_SnP:
                ' ".meas", ".meas_archive", then ".w1p" through ".w16p".
                Dim myExtensions(17) As String
                myExtensions(0) = ".meas"
                myExtensions(1) = ".meas_archive"
                For i As Integer = 1 To 16
                    myExtensions(i + 1) = ".w" + i.ToString + "p"
                Next
                Return myExtensions
            End Get
        End Property
    End Class

#End Region


End Module
