' Holds three post-processor classes that share one property surface: the host reads fixed answers
' such as the title, description, input names, accepted file extensions, pull-down lists and
' result extension, writes the pull-down selections and text box, and then calls getRealMatrix
' with the loaded inputs. Post_AdjustCouplingCoef checks a calibration matrix against the chosen
' size and checks the layer parameters. For every frequency row it then computes a line phase and
' multiplies the off-diagonal coupling terms by it. Post_Interpolate passes its first input
' through and records that input's first column as the interpolation grid. Post_AdapterRemoval
' declares two 4x4 calibration inputs and a .s2p result, and clones itself by binary
' serialization.
#Region "Imports"

Imports System
Imports System.IO
Imports System.Drawing
Imports System.Windows.Forms
Imports Agilent.SA.Vsa
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports Complex_Number_Class

#End Region

Partial Public Module PostProcessorModule

    Partial Public Class Post_AdjustCouplingCoef
        Implements System.ICloneable
        ''' <summary>
        ''' Has no initializer, so it starts at 0 rather than -1. getResultExtension and
        ''' getRealMatrix both treat 0 and -1 as the 4x4 choice, so the default behaves the same as
        ''' an explicit 4x4 selection.
        ''' </summary>
        Private myPullDownSelection1 As Integer
        Private myPullDownSelection2 As Integer = -1
        Private myPullDownSelection3 As Integer = -1
        Private myTextBoxContents As String = ""

        ''' <summary>
        ''' A memberwise copy is independent here because the only fields are Integers and immutable
        ''' Strings.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function
        Public ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return False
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
        ''' <summary>
        ''' One flag for each of the three pull-down slots. All of them are False, so choosing an
        ''' entry never resets the inputs.
        ''' </summary>
        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Return {False, False, False}
            End Get
        End Property
        ''' <summary>
        ''' The order of these six names sets the indices of MechValues in getRealMatrix: 0 is the
        ''' calibration matrix, 1 the line length, 2 and 3 the substrate, 4 and 5 the spacer.
        ''' </summary>
        Public ReadOnly Property getNameList() As String()
            Get
                Return {"Calibration coefficients (.s4p ... .s16p, or StatistiCAL solution vector)", _
                        "Line length (m, .parameter)", _
                        "Substrate thickness (m, .parameter)", _
                        "Substrate relative dielectric constant (.parameter)", _
                        "Spacer thickness (m, .parameter)", _
                        "Spacer relative dielectric constant (.parameter)"}
            End Get
        End Property
        Public ReadOnly Property SetFileExtensions() As String()
            Get
                Return {".meas", ".s4p", ".s6p", ".s8p", ".s10p", ".s12p", ".s14p", ".s16p", ".parameter"}
            End Get
        End Property
        Public ReadOnly Property getPullDownList1() As String()
            Get
                ' The position of each entry is the value stored in myPullDownSelection1. Cases 0
                ' to 6 in getRealMatrix are the square sizes and case 7 is the solution vector.
                Return {"4x4 calibration coefficients", _
                        "6x6 calibration coefficients", _
                        "8x8 calibration coefficients", _
                        "10x10 calibration coefficients", _
                        "12x12 calibration coefficients", _
                        "14x14 calibration coefficients", _
                        "16x16 calibration coefficients", _
                        "StatistiCAL solution vector file"}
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
        ''' The array must hold at least three elements, or reading value(2) throws. Call this
        ''' before getResultExtension or getRealMatrix, since both branch on the first selection.
        ''' </summary>
        Public WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal value As Integer())
                myPullDownSelection1 = value(0)
                myPullDownSelection2 = value(1)
                myPullDownSelection3 = value(2)
            End Set
        End Property
        Public ReadOnly Property getDescription() As String()
            Get
                Return {"This post processor multiplies the cross-talk (coupling) terms of calibration coefficients by the phase delay of a line of the given length over a substrate and spacer.", _
                        Nothing, _
                        "Diagonal terms and the terms coupling port n to port n+N/2 are left unchanged. For a StatistiCAL solution vector the last four complex terms are adjusted.", _
                        Nothing, _
                        "With both a substrate and a spacer the effective dielectric constant of the two layers is used."}
            End Get
        End Property
        ''' <summary>
        ''' The solution-vector choice (7) returns .meas because that path keeps the input's column
        ''' layout. Selection 0, -1 and any value that no case names all fall to .s4p.
        ''' </summary>
        Public ReadOnly Property getResultExtension() As String
            Get
                Select Case myPullDownSelection1
                    Case 1 : Return ".s6p"
                    Case 2 : Return ".s8p"
                    Case 3 : Return ".s10p"
                    Case 4 : Return ".s12p"
                    Case 5 : Return ".s14p"
                    Case 6 : Return ".s16p"
                    Case 7 : Return ".meas"
                    Case Else : Return ".s4p"
                End Select
            End Get
        End Property
        Public ReadOnly Property getTitle() As String
            Get
                Return "Adjust phase of calibration cross-talk terms"
            End Get
        End Property
        Public ReadOnly Property setConditionLocations() As Integer()
            Get
                Return {-1}
            End Get
        End Property
        Public ReadOnly Property setConditionNameList() As String()
            Get
                Return {""}
            End Get
        End Property

#Region "Classes for Post Processing"
        ''' <summary>
        ''' Returns the input unchanged, with ErrorReport set, when a check fails. Otherwise it
        ''' returns a copy of the input in which each frequency row's cross-talk terms are rotated
        ''' by exp(j*Phase), where Phase comes from the line length and the effective permittivity
        ''' at that row's frequency.
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As MechanismList, ByVal MultipleModelInput() As Object) As Object()
            ' Only the first input is read as a matrix. The other five are read as scalar values
            ' through MechanismValue.
            Dim myMeas As RealMatrix = MechValues(0).getSParams(MechanismList1)
            Dim LineLength As Double = MechValues(1).MechanismValue(MechanismList1)
            Dim SubThick As Double = MechValues(2).MechanismValue(MechanismList1)
            Dim SubRelDielConst As Double = MechValues(3).MechanismValue(MechanismList1) 'Relative dielectric constant of substrate
            Dim SpacerThick As Double = MechValues(4).MechanismValue(MechanismList1)
            Dim SpacerRelDielConst As Double = MechValues(5).MechanismValue(MechanismList1)
            ' This equals the matrix dimension; zero selects the solution-vector path below.
            Dim RefImpedance As Integer

            ' Stays 4 if myPullDownSelection1 matches no case below. In that event no column-count
            ' check runs.
            RefImpedance = 4
            Select Case myPullDownSelection1
                Case -1, 0 '4x4
                    ' Each column count is 1 + 2*N*N: one frequency column plus a real and an
                    ' imaginary column per matrix entry. For N = 4 that is 1 + 32 = 33, and for N
                    ' = 16 it is 1 + 512 = 513.
                    If Not myMeas.NCols = 33 Then
                        MechanismList1.ErrorReport = "The calibration file was not a 4x4 scattering-parameter matrix"
                        Return myMeas.ToArray
                    Else
                        RefImpedance = 4
                    End If
                Case 1 '6x6
                    If Not myMeas.NCols = 73 Then
                        MechanismList1.ErrorReport = "The calibration file was not a 6x6 scattering-parameter matrix"
                        Return myMeas.ToArray
                    Else
                        RefImpedance = 6
                    End If
                Case 2 '8x8
                    If Not myMeas.NCols = 129 Then
                        MechanismList1.ErrorReport = "The calibration file was not a 8x8 scattering-parameter matrix"
                        Return myMeas.ToArray
                    Else
                        RefImpedance = 8
                    End If
                Case 3 '10x10
                    If Not myMeas.NCols = 201 Then
                        MechanismList1.ErrorReport = "The calibration file was not a 10x10 scattering-parameter matrix"
                        Return myMeas.ToArray
                    Else
                        RefImpedance = 10
                    End If
                Case 4 '12x12
                    If Not myMeas.NCols = 289 Then
                        MechanismList1.ErrorReport = "The calibration file was not a 12x12 scattering-parameter matrix"
                        Return myMeas.ToArray
                    Else
                        RefImpedance = 12
                    End If
                Case 5 '14x14
                    If Not myMeas.NCols = 393 Then
                        MechanismList1.ErrorReport = "The calibration file was not a 14x14 scattering-parameter matrix"
                        Return myMeas.ToArray
                    Else
                        RefImpedance = 14
                    End If
                Case 6 '16x16
                    If Not myMeas.NCols = 513 Then
                        MechanismList1.ErrorReport = "The calibration file was not a 16x16 scattering-parameter matrix"
                        Return myMeas.ToArray
                    Else
                        RefImpedance = 16
                    End If
                Case 7 'StatistiCAL Solution Vector File
                    ' The 41 columns end in four complex values stored as real/imaginary pairs in
                    ' columns 34 to 41. The loop further down rotates exactly these pairs.
                    If Not myMeas.NCols = 41 Then
                        MechanismList1.ErrorReport = "The calibration file was not a StatistiCAL solution vector."
                        Return myMeas.ToArray
                    Else
                        RefImpedance = 0
                    End If
            End Select

            ' The checks run in order and only the first failure is reported. A permittivity must
            ' be at least 1 and each thickness at least 0.
            If SubRelDielConst < 1 Then
                MechanismList1.ErrorReport = "Substrate relative dielectric constant less than 1.0"
                Return myMeas.ToArray
            ElseIf SpacerRelDielConst < 1 Then
                MechanismList1.ErrorReport = "Spacer relative dielectric constant less than 1.0"
                Return myMeas.ToArray
            ElseIf SubThick < 0 Then
                MechanismList1.ErrorReport = "Substrate thickness less than 0"
                Return myMeas.ToArray
            ElseIf SpacerThick < 0 Then
                MechanismList1.ErrorReport = "Spacer thickness less than 0"
                Return myMeas.ToArray
            ElseIf SubThick = 0 And SpacerThick = 0 Then
                MechanismList1.ErrorReport = "Substrate and spacer thickness equal 0"
                Return myMeas.ToArray
            Else

                ' Starts as a full copy of the input, so any column the loops below do not write
                ' keeps the input value.
                Dim Response As New RealMatrix(myMeas.NRows, myMeas.NCols, myMeas.DataType)
                Response.Fill(myMeas)
                Dim Finc As Double
                Dim k0 As Double
                Dim Beta As Double
                Dim SubThermConst As Double
                For r As Integer = 1 To myMeas.NRows
                    ' Column 1 holds the frequency in GHz, as the factor of 1e9 below shows.
                    Finc = myMeas.Element(r, 1)
                    Dim c0 As Double = 299792458.0
                    Response.Element(r, 1) = Finc 'Frequency
                    ' Free-space wavenumber in rad/m. For example, 10 GHz gives
                    ' 2*PI*1e10/299792458, about 209.6.
                    k0 = 2 * PI * (Finc * 1000000000) / c0 'Wavenumber in air
                    ' Single-layer cases: with substrate only the substrate value is used, and
                    ' with a zero substrate thickness the spacer value replaces it.
                    SubThermConst = SubRelDielConst 'substrate permittivity with line factor
                    If SubThick = 0 Then
                        SubThermConst = SpacerRelDielConst
                    End If
                    If (SubThick > 0 And SpacerThick > 0) Then 'If the substrate and spacer are both nonzero
                        Dim er As Double = SubRelDielConst
                        Dim sr As Double = SpacerRelDielConst
                        Dim h1 As Double = SubThick
                        Dim h2 As Double = SpacerThick
                        ' After this swap, er and h1 belong to the layer with the larger
                        ' permittivity and sr and h2 to the other one. The search below depends on
                        ' er >= sr so that its square roots stay real.
                        If (SubRelDielConst < SpacerRelDielConst) Then 'Make sure er is larger than sr
                            sr = SubRelDielConst
                            er = SpacerRelDielConst
                            h2 = SubThick
                            h1 = SpacerThick
                        End If
                        ' Upper end of the search range for the transverse term in the
                        ' lower-permittivity layer.
                        Dim cond_a As Double = Math.Sqrt(er - sr) * k0 'Root term
                        Dim cond_fcutofflower As Double = 0
                        ' When this expression is positive, its square root becomes the lower end
                        ' of the range. Otherwise the lower end stays 0.
                        Dim cond_fcutoff As Double = (er - sr) * k0 * k0 - 1 / (h1 * h1) * (PI * PI / 4) 'Cutoff term
                        If (cond_fcutoff > 0) Then
                            cond_fcutofflower = Math.Sqrt(cond_fcutoff) 'Lower root bound
                        End If
                        ' The loop stops once the interval has shrunk to one millionth of its
                        ' starting width, which takes about 20 halvings because 2^20 is about
                        ' 1.05e6. When er equals sr, the width and tolerance are both 0, the loop
                        ' is skipped and midterm ends at 0.
                        Dim CondTol As Double = (cond_a - cond_fcutofflower) * 0.000001 'Tolerance for bisection search
                        Dim midterm As Double = 0
                        Dim midterm2 As Double = 0
                        Dim midtermtotal As Double = 0
                        While (cond_a - cond_fcutofflower > CondTol)
                            midterm = (cond_a + cond_fcutofflower) / 2 'Compute  midterm
                            ' Stays real because midterm never exceeds the starting upper bound
                            ' sqrt(er - sr)*k0.
                            midterm2 = Math.Sqrt((er - sr) * k0 * k0 - midterm * midterm)
                            ' Compares the tan term of the denser layer with the tanh term of the
                            ' other. A positive result moves the lower bound up and anything else
                            ' moves the upper bound down.
                            midtermtotal = midterm2 / er * Math.Tan(midterm2 * h1) - midterm / sr * Math.Tanh(midterm * h2)
                            If (midtermtotal > 0) Then
                                cond_fcutofflower = midterm
                            Else
                                cond_a = midterm
                            End If
                        End While
                        midterm = (cond_a + cond_fcutofflower) / 2
                        midterm2 = Math.Sqrt((er - sr) * k0 * k0 - midterm * midterm)
                        ' Because midterm2^2 = (er - sr)*k0^2 - midterm^2, both roots reduce to
                        ' sqrt(sr*k0^2 + midterm^2). Their average is that value, so SubThermConst
                        ' becomes sr + midterm^2/k0^2. This lies between sr (when midterm is 0)
                        ' and er (when midterm is at its upper bound).
                        Dim mider1 As Double = Math.Sqrt(er * k0 * k0 - midterm2 * midterm2)
                        Dim mider2 As Double = Math.Sqrt(sr * k0 * k0 + midterm * midterm)
                        Dim effectivedielconst As Double = (mider1 + mider2) / 2
                        SubThermConst = effectivedielconst * effectivedielconst / (k0 * k0)
                    End If
                    ' This equals the wavelength in metres in the chosen medium. For example, at
                    ' 10 GHz with a permittivity of 4 it is 299792458/(2*1e10), about 0.015 m.
                    Beta = c0 / (Math.Sqrt(SubThermConst) * Finc * 1000000000) 'propagation constant
                    ' Continuing that example, a line of 0.0075 m gives Phase = 2*PI*0.0075/0.015
                    ' = PI, so myGamma below is -1.
                    Dim Phase As Double = 2 * PI * LineLength / Beta
                    Dim myGamma As New Complex(1.0, 0.0)
                    ' Has unit magnitude, so only the phase of each adjusted term changes.
                    myGamma = Exp(toComplex(0, Phase))
                    ' A positive value means a square matrix of that size, and zero means the
                    ' solution-vector layout.
                    If RefImpedance > 0 Then
                        Dim y3 As New ComplexMatrix(RefImpedance, RefImpedance)
                        y3 = myMeas.SMatrix(r)
                        ' Only the diagonal and the entries whose indices differ by exactly N/2
                        ' are left alone. For N = 4 that skips (1,3), (2,4), (3,1) and (4,2), and
                        ' it multiplies the other eight off-diagonal entries.
                        For Nx As Integer = 1 To y3.NRows
                            For Ny As Integer = 1 To y3.NRows
                                If Not Nx = Ny Then
                                    If Nx < Ny Then
                                        If Not Nx = Ny - RefImpedance / 2 Then
                                            y3.Element(Nx, Ny) = y3.Element(Nx, Ny) * myGamma
                                        End If
                                    Else
                                        If Not Ny = Nx - RefImpedance / 2 Then
                                            y3.Element(Nx, Ny) = y3.Element(Nx, Ny) * myGamma
                                        End If
                                    End If
                                End If
                            Next
                        Next
                        ' Writes the adjusted matrix back into this row of the result, leaving the
                        ' frequency column as it was.
                        Response.SMatrix(r) = y3
                    Else 'RefImpedance = 0)
                        ' N takes the values 34, 36, 38 and 40, so each pass treats columns N and
                        ' N+1 as the real and imaginary parts of one complex term.
                        For N = 34 To 40 Step 2
                            Dim tempcomp As New Complex(myMeas.Element(r, N), myMeas.Element(r, N + 1))
                            tempcomp *= myGamma
                            Response.Element(r, N) = tempcomp.Re
                            Response.Element(r, N + 1) = tempcomp.Im
                        Next
                    End If
                Next

                Return Response.ToArray
            End If
        End Function
#End Region

    End Class
    ''' <summary>
    ''' Clone copies members one by one. This gives an independent copy because every field is an
    ''' Integer or a String.
    ''' </summary>
    <System.Serializable()> Public Class Post_Interpolate
        Implements System.ICloneable

#Region " ICloneable "
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function
#End Region
        Private myPullDownSelection1 As Integer = -1
        Private myPullDownSelection2 As Integer = -1
        Private myPullDownSelection3 As Integer = -1
        Private myTextBoxContents As String = ""
        ''' <summary>
        ''' Reports .s2p until getRealMatrix runs. After that it holds the data type of the last
        ''' processed input.
        ''' </summary>
        Private myResultExtension As String = ".s2p"
        Public ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return False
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
        ''' A non-empty prompt here, where the other classes return an empty string, asking for the
        ''' measurements to interpolate.
        ''' </summary>
        Public ReadOnly Property getMultipleMeasurements() As String
            Get
                Return "Input measurements to be interpolated below."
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

        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Return {False, False, False}
            End Get
        End Property
        Public ReadOnly Property getNameList() As String()
            Get
                Dim myNames(0) As String
                myNames(0) = "Target grid"
                Return myNames
            End Get
        End Property
        Public ReadOnly Property SetFileExtensions() As String()
            Get
                ' The bound 3*15 gives indices 0 to 45, which is 46 slots. The fourteen fixed
                ' names take 0 to 13 and the loop fills the remaining 32.
                Dim myExtension(3 * 15) As String
                myExtension(0) = ".parameter"
                myExtension(1) = ".meas"
                myExtension(2) = ".model"
                myExtension(3) = ".cascade"
                myExtension(4) = ".sumofparameters"
                myExtension(5) = ".waveform"
                myExtension(6) = ".meas_archive"
                myExtension(7) = ".model_archive"
                myExtension(8) = ".cascade_archive"
                myExtension(9) = ".sumofparameters_archive"
                myExtension(10) = ".waveform_archive"
                myExtension(11) = ".variables"
                myExtension(12) = ".variables_archive"
                myExtension(13) = ".complex"
                ' Runs n from 1 to 16. Each n writes a .sNp name at index 14 + 2(n-1) and a .wNp
                ' name right after it, so n = 16 fills 44 and 45, the last two slots.
                For n As Integer = 1 To 1 * 15 + 1
                    myExtension(14 + 2 * (n - 1)) = ".s" & n & "p"
                    myExtension(15 + 2 * (n - 1)) = ".w" & n & "p"
                Next
                Return myExtension
            End Get
        End Property
        Public ReadOnly Property getPullDownList1() As String()
            Get
                Return Nothing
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
        Public WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal value As Integer())
                myPullDownSelection1 = value(0)
                myPullDownSelection2 = value(1)
                myPullDownSelection3 = value(2)
            End Set
        End Property
        Public ReadOnly Property getDescription() As String()
            Get
                ' Index 1 is left as Nothing between the two text entries, as in the other
                ' descriptions here.
                Dim Description(2) As String
                Description(0) = "This post processor interpolates multiple files to a target grid. By default the target grid is supplied by the first input to the post processor. This target grid can be overridden with the Run>Set frequencies pull-down menu."
                Description(2) = "Written by Jordan Miller."
                Return Description
            End Get
        End Property
        Public ReadOnly Property getResultExtension() As String
            Get
                Return myResultExtension
            End Get
        End Property
        Public ReadOnly Property getTitle() As String
            Get
                Return "Interpolate to a fixed grid"
            End Get
        End Property
        Public ReadOnly Property setConditionLocations As Integer()
            Get
                Return Nothing
            End Get
        End Property
        Public ReadOnly Property setConditionNameList As String()
            Get
                Return Nothing
            End Get
        End Property
        ''' <summary>
        ''' Reads only MultipleModelInput(0). MechValues is not used, so the other inputs do not
        ''' affect the returned matrix.
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As MechanismList, ByVal MultipleModelInput() As Object) As Object()
            Dim myMeas As RealMatrix = MultipleModelInput(0).getSParams(MechanismList1)
            ' Stores the input's data type so that the result extension follows the type of the
            ' input.
            myResultExtension = myMeas.DataType
            Dim myResults As New RealMatrix(myMeas.NRows, myMeas.NCols, myResultExtension)
            myResults.Fill(myMeas)

            ' Records column 1 of the first input as the target grid, in the slot selected by the
            ' list's interpolation index. The matrix itself is returned as a plain copy.
            myResults.InterpolationFrequencyList(MechanismList1.MagnitudePhaseInterpolationIndex) = myMeas.Vector(1)
            Return myResults.ToArray
        End Function

    End Class
    <System.Serializable()> Partial Public Class Post_AdapterRemoval
        Implements System.ICloneable
        Private myPullDownSelection1 As Integer = -1
        Private myPullDownSelection2 As Integer = -1
        Private myPullDownSelection3 As Integer = -1
        Private myTextBoxContents As String = ""
#Region " ICloneable "
        ''' <summary>
        ''' Makes a deep copy by writing the object to memory with BinaryFormatter and reading it
        ''' back. This works only because the class is marked Serializable, and it produces a new
        ''' object graph rather than shared references.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim stream As New MemoryStream()
            Dim formatter As New BinaryFormatter()
            formatter.Serialize(stream, Me)
            stream.Seek(0, SeekOrigin.Begin)
            Return formatter.Deserialize(stream)
        End Function
#End Region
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
        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Return {False, False, False}
            End Get
        End Property
        Public ReadOnly Property getNameList() As String()
            Get
                ' Two inputs, left then right. The description below calls them the calibrations
                ' on each side of the adapter.
                Dim myNames(1) As String
                myNames(0) = "Left 4x4 scattering-parameter calibration matrix (.meas)"
                myNames(1) = "Right 4x4 scattering-parameter calibration matrix (.meas)"
                Return myNames
            End Get
        End Property
        Public ReadOnly Property SetFileExtensions() As String()
            Get
                ' Accepts raw four-port parameter files as well as measurement files and their
                ' archives.
                Return {".s4p", ".meas", ".meas_archive"}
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
        Public ReadOnly Property getPullDownList1() As String()
            Get
                Return Nothing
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
        Public WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal value As Integer())
                myPullDownSelection1 = value(0)
                myPullDownSelection2 = value(1)
                myPullDownSelection3 = value(2)
            End Set
        End Property
        Public ReadOnly Property getDescription() As String()
            Get
                ' Indices 1 and 3 stay Nothing as spacers between the text entries.
                Dim Description(4) As String
                Description(0) = "This post processor finds the scattering parameters of an adapter from two calibrations. The first calibration is performed just to the left of the adapter. The second is performed just to the right of the adapter. The two calibrations do not have to be performed in the same media."
                Description(2) = "The first estimate for the adapter scattering parameters comes from the difference of the left calibrations port 1 error box (port 1 VNA terms only) and the right calibration port 1 error box (port 1 VNA terms and adapter). The second estimate for the adapter scattering parameters comes from the difference of the left calibrations port 2 error box (adapter and port 1 VNA terms) and the right calibrations port 2 error box (port 2 VNA terms only). The two estimates are then averaged. The default frequency list is determined from the first input to the post processor."
                Description(4) = "The approach was developed by Alex Morgan. The module was authored by Jordan Miller."
                Return Description
            End Get
        End Property
        Public ReadOnly Property getResultExtension() As String
            Get
                ' Always .s2p, whatever the selections or inputs, since the result is a two-port
                ' adapter.
                Return ".s2p"
            End Get
        End Property
        Public ReadOnly Property getTitle() As String
            Get
                Return "PELSALIO adapter removal"
            End Get
        End Property

        Public ReadOnly Property setConditionLocations As Integer()
            Get
                Return Nothing
            End Get
        End Property
        Public ReadOnly Property setConditionNameList As String()
            Get
                Return Nothing
            End Get
        End Property

    End Class

End Module
