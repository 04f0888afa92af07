' Holds the configuration of a post processor that estimates complex substrate permittivity from a
' measured CPW propagation constant. The six input names, the accepted file extensions, a single
' two-choice pull-down, the description, the title and the ".complex" result extension are all
' fixed values returned by read-only properties. The only state is what the caller pushes in
' through setPullDownSelections and setTextBoxContents, kept in private fields. Clone copies that
' state into a new instance.
Imports System.Math
Imports Agilent.SA.Vsa
Imports Agilent.SA.Vsa.SequenceCall
Imports Agilent.SA.Vsa.VariableControl
Imports Agilent.SA.Vsa.FunctionDef
Imports Microsoft.VisualBasic

Partial Public Module PostProcessorModule
    <Serializable()> Partial Public Class Post_EpsilonRfomCPW_Telvidor
        Implements System.ICloneable
        ''' <summary>
        ''' MemberwiseClone copies the three integer selections and the string reference into the
        ''' new instance. Strings are immutable, so the copy and the original cannot affect each
        ''' other through these fields.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function

        ''' <summary>
        ''' Each selection stays at -1 until setPullDownSelections assigns it.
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
                Return 5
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

        ''' <summary>
        ''' The value is only stored. No property in this class reads it back, and
        ''' getTextBoxDescription returns an empty string.
        ''' </summary>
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
        ''' Six input names: four geometry values, the metal conductivity in S/m, and the measured
        ''' propagation constant, which is accepted as .meas or .complex.
        ''' </summary>
        Public ReadOnly Property getNameList() As String()
            Get
                Return {"CPW center-conductor width", "CPW slot width", "CPW ground-plane width", "CPW metal thickness", "CPW metal conductivity (S/m)", "Measured CPW propagation constant (eps eff, .meas or .complex)"}
            End Get
        End Property

        Public ReadOnly Property SetFileExtensions() As String()
            Get
                SetFileExtensions = {".meas", ".complex", ".parameter", ".sumofparameters", ".meas_archive", ".sumofparameters_archive"}
            End Get
        End Property

        ''' <summary>
        ''' Only the first pull-down has choices, so only myPullDownSelection1 can receive a
        ''' meaningful index (0 or 1). Lists 2 and 3 return Nothing.
        ''' </summary>
        Public ReadOnly Property getPullDownList1() As String()
            Get
                Return {"Output complex permittivity", "Output relative dielectric constant and loss tangent"}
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
        ''' <summary>
        ''' The array must have at least three elements. A shorter array raises
        ''' IndexOutOfRangeException on value(1) or value(2), after the fields before it have
        ''' already been overwritten.
        ''' </summary>
        Public WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal value As Integer())
                myPullDownSelection1 = value(0)
                myPullDownSelection2 = value(1)
                myPullDownSelection3 = value(2)
            End Set
        End Property
        ''' <summary>
        ''' One element of the returned array is Nothing rather than text.
        ''' </summary>
        Public ReadOnly Property getDescription() As String()
            Get
                Return {"This post processor estimates the complex permittivity of a substrate from a measured propagation constant of CPW lines built on the same substrate.", "Depending on the CPW geometry chosen, the post processor is applicable for medium- to high-loss substrates up to intermediate frequencies.", "See J. Fischer, K. Brandt, L. M. Novak, Broadband Dielectric Material Characterization: A Comparison of On-Wafer and Split-Cylinder Measurements,", "Proc. IEEE European Microwave Conference EuMC 2008, Oct. 2008, pp. 913-916.", Nothing, "Written by Jan Fischer."}
            End Get
        End Property

        ''' <summary>
        ''' The result is written with the ".complex" extension whichever output form is chosen in
        ''' pull-down 1.
        ''' </summary>
        Public ReadOnly Property getResultExtension() As String
            Get
                Return ".complex"
            End Get
        End Property

        Public ReadOnly Property getTitle() As String
            Get
                Dim title As String
                title = "Complex substrate permittivity from measured CPW propagation constant"
                getTitle = title
            End Get
        End Property

        ''' <summary>
        ''' No condition locations or condition names are supplied. Both properties return Nothing.
        ''' </summary>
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

    End Class
End Module
