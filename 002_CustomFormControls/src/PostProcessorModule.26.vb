' Describes to a host form how to set up a post processor that turns two-port measurement files
' into uncertainty-framework measurements. Read-only properties supply its title, descriptions,
' file-name list, accepted input extensions, pulldown choices and result extension. The two
' write-only properties take the user's entries back and store them in instance fields: the
' textbox text and one integer per pulldown. The three pulldown slots line up across the reset
' flags, the three list getters and the selection setter.
#Region "Imports"
Imports Agilent.SA.Vsa.Script
Imports Agilent.SA.Vsa
Imports Agilent.SA.Common
Imports Agilent.SA.Dsp
Imports Agilent.SA.Dsp.Math
Imports Agilent.SA.UI
Imports Agilent.SA.FFT
Imports System
Imports System.ComponentModel
Imports Agilent.CommonUtilities.Czt
Imports System.Math
#End Region

Partial Public Module PostProcessorModule
    Partial Public Class Post_TranslateTwoPortNISTsparams
        Implements System.ICloneable

#Region "Property fields and initialization"

#End Region

#Region "Textbox Control"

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
#End Region

#Region "Pulldown Control 1-3"
        ''' <summary>
        ''' Holds one flag per pulldown, in the same order as getPullDownList1 to getPullDownList3.
        ''' All three are False.
        ''' </summary>
        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Return New Boolean() {False, False, False}
            End Get
        End Property

        ''' <summary>
        ''' Has 28 entries in four groups of seven, ordered S11, S21, S12, S22. Each group gives the
        ''' measurement file first, then six distributions: magnitude, then phase, each as B,
        ''' long-term A and short-term A. Reordering or resizing a group moves the position of every
        ''' later entry.
        ''' </summary>
        Public ReadOnly Property getNameList() As String()
            Get
                Return New String() {"S11 measurement in PELSALIO format (.complex)", _
                    "Normalized distribution for |Gam|B", _
                    "Normalized distribution for long-term |Gam|A", _
                    "Normalized distribution for short-term |Gam|A", _
                    "Normalized distribution for arg(Gam)B", _
                    "Normalized distribution for long-term arg(Gam)A", _
                    "Normalized distribution for short-term arg(Gam)A", _
                "S21 measurement in PELSALIO format (.complex)", _
                    "Normalized distribution for |Gam|B", _
                    "Normalized distribution for long-term |Gam|A", _
                    "Normalized distribution for short-term |Gam|A", _
                    "Normalized distribution for arg(Gam)B", _
                    "Normalized distribution for long-term arg(Gam)A", _
                    "Normalized distribution for short-term arg(Gam)A", _
                "S12 measurement in PELSALIO format (.complex)", _
                    "Normalized distribution for |Gam|B", _
                    "Normalized distribution for long-term |Gam|A", _
                    "Normalized distribution for short-term |Gam|A", _
                    "Normalized distribution for arg(Gam)B", _
                    "Normalized distribution for long-term arg(Gam)A", _
                    "Normalized distribution for short-term arg(Gam)A", _
                "S22 measurement in PELSALIO format (.complex)", _
                    "Normalized distribution for |Gam|B", _
                    "Normalized distribution for long-term |Gam|A", _
                    "Normalized distribution for short-term |Gam|A", _
                    "Normalized distribution for arg(Gam)B", _
                    "Normalized distribution for long-term arg(Gam)A", _
                    "Normalized distribution for short-term arg(Gam)A"}
            End Get
        End Property

        Public ReadOnly Property SetFileExtensions() As String()
            Get
                ' The bound 4 sizes the array to five elements, and Visual Basic requires the
                ' initializer count to match. Adding an extension means raising the bound as well.
                Return New String(4) {".complex", ".meas", ".parameter", ".meas_archive", ".sumofparameters_archive"}
            End Get
        End Property

        Public ReadOnly Property setFrequencyList() As Integer
            Get
                Return 0
            End Get
        End Property

        Public ReadOnly Property setTimeList() As Integer
            Get
                Return -1
            End Get
        End Property

        ''' <summary>
        ''' Index 0 picks linear magnitude and index 1 picks decibel. The chosen index comes back as
        ''' the first element passed to setPullDownSelections.
        ''' </summary>
        Public ReadOnly Property getPullDownList1() As String()
            Get
                Return New String() {"Linear transmission magnitude", "Decibel transmission magnitude"}
            End Get
        End Property


        ''' <summary>
        ''' Returning Nothing gives the second pulldown no choices.
        ''' </summary>
        Public ReadOnly Property getPullDownList2() As String()
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Like the second pulldown, the third gets no list.
        ''' </summary>
        Public ReadOnly Property getPullDownList3() As String()
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' The array must hold at least three elements. A shorter array throws
        ''' IndexOutOfRangeException, Nothing throws NullReferenceException, and elements past index
        ''' 2 are ignored.
        ''' </summary>
        Public WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal Value As Integer())
                ' Stores the index chosen from getPullDownList1, so 0 means linear and 1 means
                ' decibel magnitude.
                myPullDownSelection1 = Value(0)
                myPullDownSelection2 = Value(1)
                myPullDownSelection3 = Value(2)
            End Set
        End Property
#End Region

#Region "Description"
        Public ReadOnly Property getDescription() As String()
            Get
                ' Four entries: the input column layout, a note that full correlation is assumed
                ' within each uncertainty type, a Nothing entry, and an author line. The stated
                ' column order is frequency, then magnitude with its uncertainties, then phase
                ' with its uncertainties.
                Return New String() {"This post processor creates an uncertainty-framework measurement from conventional PELSALIO VNA measurements. The input format is f[GHZ]  |Gam|  u|Gam|A  LT-u|Gam|A ST-u|Gam|A   U|Gam|  arg(Gam) u(arg(G))A LT-u(arg(G))B ST-u(arg(G))B U(arg(G))", _
                                    "The conventional PELSALIO uncertainties do not contain correlation information. Complete correlation is assumed for each uncertainty type.", _
                                    Nothing, _
                                    "Written by Alex Morgan."}
            End Get
        End Property
#End Region

#Region "Result Name, Title"
        Public ReadOnly Property getResultExtension() As String
            Get
                ' ".s2p" is the Touchstone extension for two-port S-parameter data, which matches
                ' the four S-parameter groups in getNameList.
                Return ".s2p"
            End Get
        End Property

        Public ReadOnly Property getTitle() As String
            Get
                Return "Translate conventional PELSALIO two-port data to the Uncertainty Framework"
            End Get
        End Property
#End Region

#Region "Condition Location Control"
        ''' <summary>
        ''' Returns Nothing, so no condition locations are given.
        ''' </summary>
        Public ReadOnly Property setConditionLocations() As Integer()
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Returns Nothing, matching setConditionLocations, so no condition names are given.
        ''' </summary>
        Public ReadOnly Property setConditionNameList() As String()
            Get
                Return Nothing
            End Get

        End Property
#End Region 'Condition Location Control

    End Class
End Module
