' Defines two post-processor classes that a host program queries through a shared set of
' properties for input file types, pull-down lists, description text, title, output names and
' result extension. The coplanar-waveguide processor's getRealMatrix reads eight geometry and
' material values, calls CPWPAR once per frequency in the mechanism list, and turns the
' per-unit-length values it gets into impedance, propagation constant and effective permittivity,
' one RealMatrix per output. The capacitance-fit processor here only declares its inputs, fit
' models and resistor-measurement choices. It also stores the selections and text the host pushes
' in through write-only properties.
Imports System.IO

Imports Agilent.SA.Vsa
Imports Agilent.SA.Vsa.VariableUnit
Imports Ivi.Visa.Interop

Imports Complex_Number_Class
Imports Array_Functions
Imports System.Random
Imports System.Math
Imports alglib

Partial Public Module PostProcessorModule

    Partial Public Class Post_TxLineParams_from_CPW
        Implements ICloneable

        ''' <summary>
        ''' Input file types this processor accepts; its result extension, .complex, is among them.
        ''' </summary>
        Public ReadOnly Property SetFileExtensions() As String()
            Get
                Return {".parameter", ".sumofparameters", ".sumofparameters_archive", ".s1p", ".s2p", ".meas", ".meas_archive", ".complex"}
            End Get
        End Property
        Public ReadOnly Property getPullDownList1() As String()
            Get
                getPullDownList1 = Nothing
            End Get
        End Property
        Public ReadOnly Property getPullDownList2() As String()
            Get
                getPullDownList2 = Nothing

            End Get
        End Property

        Public ReadOnly Property getPullDownList3() As String()
            Get
                getPullDownList3 = Nothing
            End Get
        End Property
        ''' <summary>
        ''' Needs an array of at least three entries; elements 0 to 2 go to the three selection
        ''' fields, and a shorter array throws IndexOutOfRangeException.
        ''' </summary>
        Public WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal Value As Integer())
                myPullDownSelection1 = Value(0)
                myPullDownSelection2 = Value(1)
                myPullDownSelection3 = Value(2)
            End Set
        End Property
        Public ReadOnly Property getDescription() As String()
            Get
                Return {"Lossy coplanar-waveguide transmission line. Closed-form expressions (VERSION 2.3 BY K. BRANDT, FEBRUARY 3, 1993, Example Research Institute). See K. Brandt, Quasi-TEM description of MMIC coplanar lines including conductor-loss effects, IEEE Trans. Microwave Theory Tech., vol. 41, no. 1, pp. 45-52, Jan. 1993.", Nothing, "This post processor calculates the per-unit-length parameters R, L, G, C, the propacation constant Gamma, the impedance Z0, and the effective permittivity. The units are Frequency (GHz), R (ohms/m), L (H/m), G (S/m), C (F/m), Gamma (Np/m + i*rad/m), Z0 (Ohms), and EpsEff (unitless)", Nothing, "By default, the frequency list is taken from the ''frequencies'' input above. You can override this by checking the Run>Set frequencies pull-down menu item.", Nothing, "Written by Karl Brandt. Translated by Sam Porter. Post-processor implemented by Alex M. Reed."}
            End Get
        End Property
        Public ReadOnly Property getResultExtension() As String
            Get
                Return ".complex"
            End Get
        End Property
        Public ReadOnly Property getTitle() As String
            Get
                Dim s As String
                s = "Coplanar-waveguide transmission line"
                Return s
            End Get
        End Property
        Public ReadOnly Property GetOutputNames() As String()
            Get
                ' Labels are matched by position to the array getRealMatrix returns.
                Return {"\EpsEff", "\Z0", "\R", "\L", "\G", "\C", "\Gamma"}
            End Get
        End Property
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
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As MechanismList, ByVal MultipleModelInput() As Object) As Object()

            ' One matrix per output, each with one row per frequency and three columns: column 1
            ' holds the frequency, column 2 the real part and column 3 the imaginary part.
            Dim ReMatrix1, ReMatrix2 As New RealMatrix(MechanismList1.FrequencyList.NRows, 3, ".complex")
            Dim ReMatrix3, ReMatrix4 As New RealMatrix(MechanismList1.FrequencyList.NRows, 3, ".complex")
            Dim ReMatrix5, ReMatrix6 As New RealMatrix(MechanismList1.FrequencyList.NRows, 3, ".complex")
            Dim ReMatrix7 As New RealMatrix(MechanismList1.FrequencyList.NRows, 3, ".complex")
            ' Every output gets the frequency list in column 1, so each result carries its own
            ' frequency axis.
            ReMatrix1.Vector(1) = MechanismList1.FrequencyList
            ReMatrix2.Vector(1) = MechanismList1.FrequencyList
            ReMatrix3.Vector(1) = MechanismList1.FrequencyList
            ReMatrix4.Vector(1) = MechanismList1.FrequencyList
            ReMatrix5.Vector(1) = MechanismList1.FrequencyList
            ReMatrix6.Vector(1) = MechanismList1.FrequencyList
            ReMatrix7.Vector(1) = MechanismList1.FrequencyList

            ' The values are read by position, so MechValues must hold them in exactly this order,
            ' each evaluated against MechanismList1.
            Dim SG As Double = MechValues(0).MechanismValue(MechanismList1)
            Dim TH As Double = MechValues(1).MechanismValue(MechanismList1)
            Dim ER As Double = MechValues(2).MechanismValue(MechanismList1)
            Dim W As Double = MechValues(3).MechanismValue(MechanismList1)
            Dim H As Double = MechValues(4).MechanismValue(MechanismList1)
            Dim RSKDC1 As Double = MechValues(5).MechanismValue(MechanismList1)
            Dim RSKDC2 As Double = MechValues(6).MechanismValue(MechanismList1)
            Dim HSK As Double = MechValues(7).MechanismValue(MechanismList1)

            Dim LSK As New Complex_Number_Class.Complex(0, 0)
            Dim error1 As Integer = 0
            Dim Z0 As Complex_Number_Class.Complex
            Dim EpsEff As Complex_Number_Class.Complex
            Dim PropConst As Complex_Number_Class.Complex
            Dim LSKO As Double
            Dim RSKO As Double
            Dim FACTSKO As Double
            Dim FACTSKU As Double
            Dim GSKO As Double
            Dim GSKU As Double
            Dim RSKU As Double
            Dim LSKU As Double


            For q As Integer = 1 To MechanismList1.FrequencyList.NRows
                ' The frequency list is in GHz, so a row value of 2.5 becomes 2.5e9 Hz before the
                ' model is evaluated.
                Dim f As Double = MechanismList1.FrequencyList.Element(q, 1) * 1000000000

                ' The geometry is the same at every frequency. LSKO, RSKO, FACTSKU and FACTSKO are
                ' used below as per-unit-length R, L, G and C, which matches the labels they
                ' receive in the returned array.
                Call CPWPAR(SG, TH, ER, W, H, RSKDC1, RSKDC2, HSK, f, error1, LSKO, RSKO, FACTSKO, FACTSKU, GSKO, GSKU, RSKU, LSKU, LSK)
                ' Any positive error code is reported through CPWPAR_Error together with the
                ' mechanism list.
                If (error1 > 0) Then
                    Call CPWPAR_Error(error1, MechanismList1)
                End If
                ' Angular frequency ω = 2πf; at 1 GHz this is about 6.283e9 rad/s.
                Dim w2 As Double = 2 * 3.1415926535897 * f

                Dim c0 As Double = 2.99792458E+8
                ' Characteristic impedance Z0 = sqrt((R + jωL) / (G + jωC)).
                Z0 = modComplexFunctions.Sqrt(toComplex(LSKO, w2 * RSKO) / toComplex(FACTSKU, w2 * FACTSKO))
                ' Despite its name, this holds sqrt((R + jωL)(G + jωC)), the propagation constant
                ' γ, and it is what ends up in the Gamma output.
                EpsEff = modComplexFunctions.Sqrt(toComplex(LSKO, w2 * RSKO) * toComplex(FACTSKU, w2 * FACTSKO))
                ' Negating the root makes its imaginary part non-negative. The permittivity below
                ' squares this value, so the sign change affects only the Gamma output.
                If (EpsEff.Im < 0.0) Then 'To get it to match the output of coplanar.exe
                    EpsEff = -EpsEff
                End If
                ' Effective permittivity is derived from γ as -(c0·γ/ω)^2. Example at 1 GHz with γ
                ' = j52.4 /m: c0·52.4/6.283e9 ≈ 2.5, and -(j2.5)^2 = 6.25.
                PropConst = -(c0 * EpsEff / w2) ^ 2
                ' ReMatrix7 carries the permittivity and is returned first, under the \EpsEff
                ' label.
                ReMatrix7.Element(q, 2) = PropConst.Re
                ReMatrix7.Element(q, 3) = PropConst.Im

                ReMatrix1.Element(q, 2) = Z0.Re
                ReMatrix1.Element(q, 3) = Z0.Im

                ReMatrix2.Element(q, 2) = EpsEff.Re
                ReMatrix2.Element(q, 3) = EpsEff.Im

                ' The per-unit-length parameters are real, so only column 2 is written for them.
                ReMatrix3.Element(q, 2) = LSKO
                ReMatrix4.Element(q, 2) = RSKO
                ReMatrix5.Element(q, 2) = FACTSKU
                ReMatrix6.Element(q, 2) = FACTSKO
            Next

            ' This order must match GetOutputNames (EpsEff, Z0, R, L, G, C, Gamma); reordering
            ' either list mislabels the outputs.
            Return {ReMatrix7, ReMatrix1, ReMatrix3, ReMatrix4, ReMatrix5, ReMatrix6, ReMatrix2}
        End Function
    End Class

    <Serializable()> Partial Public Class Post_CapacitanceFit
        Implements ICloneable

        ''' <summary>
        ''' Selections stay at -1 until setPullDownSelections is called.
        ''' </summary>
        Private myPullDownSelection1 As Integer = -1
        Private myPullDownSelection2 As Integer = -1
        Private myPullDownSelection3 As Integer = -1
        Private myTextBoxContents As String = ""
        Private myFirstTime As Boolean = True
        Private mMax As Integer
        Private mMin As Integer
        Private myNumberFitFunctions As Integer = 0

        ''' <summary>
        ''' Makes a deep copy by serializing the whole object with BinaryFormatter and reading it
        ''' back. This relies on the Serializable attribute on the class, and a field of a
        ''' non-serializable type would make Serialize throw.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim outBoundStream As New System.IO.MemoryStream
            Dim formatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
            formatter.Serialize(outBoundStream, Me)
            ' Rewinds the stream so Deserialize reads what was just written.
            outBoundStream.Seek(0, System.IO.SeekOrigin.Begin)
            Clone = formatter.Deserialize(outBoundStream)
        End Function

        Public ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property getMultipleMeasurements() As String
            Get
                Return ""
            End Get
        End Property

        ''' <summary>
        ''' One flag per pull-down list, all False.
        ''' </summary>
        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Return {False, False, False}
            End Get
        End Property

        Public ReadOnly Property getNameList() As String()
            Get
                ' Six inputs, in the order the host presents them; the bracketed extension names
                ' the file type expected for each.
                Return {"Start fit at (GHz, .parameter)", "Stop fit at (GHz, .parameter)", "Effective dielectric constant measurement (.complex)", "DC load resistance (.parameter)", "Load S-parameters (Zref=Z0) (.s2p)", "Weights (.complex)"}
            End Get
        End Property

        Public ReadOnly Property SetFileExtensions() As String()
            Get
                Return {".meas", ".complex", ".parameter", ".sumofparameters", ".s2p", ".s1p"}
            End Get
        End Property
        ''' <summary>
        ''' This 4 and the {4} in setConditionLocations point at the same input. Counted from zero
        ''' in getNameList, that is the load S-parameter (.s2p) entry.
        ''' </summary>
        Public ReadOnly Property setFrequencyList() As Integer 'tells MDS which measurement file has the right frequency list.
            Get
                Return 4
            End Get
        End Property
        Public ReadOnly Property setTimeList() As Integer
            Get
                Return -1
            End Get
        End Property
        Public ReadOnly Property getPullDownList1() As String()
            Get
                ' Ten fit models. The first is labeled as the default and names the same quadratic
                ' as the seventh entry.
                Return {"Default a + bx + cx^2 fit", "Fit a", "Fit a + q sqrt(x)", "Fit a + bx", "Fit a + q sqrt(x) + bx", "Fit a + cx^2", "Fit a + bx + cx^2", "Fit a + bx + cx^2 + dx^3", "Fit a + q sqrt(x) + bx + cx^2 + dx^3", "Fit a x^-1 + b x^-2 + c x^-3 + d x^-4"}
            End Get
        End Property
        Public ReadOnly Property getPullDownList2() As String()
            Get
                getPullDownList2 = Nothing
            End Get
        End Property

        Public ReadOnly Property getPullDownList3() As String()
            Get
                ' Six ways to use the resistor measurement: as a one-port load on either port, or
                ' as a series element taken from one of four S-parameters.
                Return {"Load Resistor: Use measurement on port 1", "Load Resistor: Use measurement on port 2", "Series Resistor: Use S11", "Series Resistor: Use S21", "Series Resistor: Use S12", "Series Resistor: Use S22"}
            End Get
        End Property
        ''' <summary>
        ''' Same three-element requirement as the coplanar-waveguide processor's setter.
        ''' </summary>
        Public WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal Value As Integer())
                myPullDownSelection1 = Value(0)
                myPullDownSelection2 = Value(1)
                myPullDownSelection3 = Value(2)

            End Set
        End Property

        Public ReadOnly Property getTextBoxDescription() As String
            Get
                getTextBoxDescription = ""
            End Get
        End Property
        ''' <summary>
        ''' Stored exactly as given; getTextBoxDescription returns an empty string.
        ''' </summary>
        Public WriteOnly Property setTextBoxContents() As String
            Set(ByVal Value As String)
                myTextBoxContents = Value
            End Set
        End Property


        Public ReadOnly Property getDescription() As String()
            Get
                Return {"This post processor estimates the DC capacitance of a quasiTEM transmission line from a measurement of a resistor corrected to a reference impedance of Z0.", Nothing, "Written by Sam Porter."}
            End Get
        End Property
        Public ReadOnly Property getResultExtension() As String
            Get
                ' Results go to a .variables file, unlike the .complex output of the
                ' coplanar-waveguide processor.
                Return ".variables"
            End Get
        End Property
        Public ReadOnly Property getTitle() As String
            Get
                Dim s As String
                s = "Estimate transmission-line capacitance from resistor measurement."
                Return s
            End Get
        End Property
        Public ReadOnly Property setConditionLocations() As Integer()
            Get
                ' A single condition location, paired with the single empty name from
                ' setConditionNameList.
                Return {4}
            End Get
        End Property
        Public ReadOnly Property setConditionNameList() As String()
            Get
                Return {""}
            End Get
        End Property
        Public ReadOnly Property GetOutputNames() As String()
            Get
                ' Returns Nothing, so no output names are declared here.
                Return Nothing
            End Get
        End Property
        'END_POSTPROCESSOR   Do not remove this line.

    End Class


End Module
