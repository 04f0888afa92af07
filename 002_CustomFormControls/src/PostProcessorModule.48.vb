#Region " Option Statements "

Option Strict Off
Option Explicit On
Option Infer Off

#End Region

#Region " Imports "
Imports System.Math
Imports System.Runtime.InteropServices
Imports Agilent.SA.Vsa
Imports Agilent.SA.Vsa.SpecializedApplicationExtension
Imports System.Windows.Forms

Imports alglib
Imports System.IO
Imports System.IO.Ports
Imports System.Xml.Serialization
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop
Imports MatrixFileIO 'matrix read write
Imports GPIBDCSources
Imports VISADeclarations
Imports VISADeclarationsX86
Imports Microsoft.VisualBasic.FileIO

Imports Complex_Number_Class 'matrix math and other utilities, including the saved reflection coefficents of standards these ave enough tp model all the errors with a twelve-term model
Imports Complex_Number_Class.modComplexFunctions
Imports System.ComponentModel
Imports CustomFormControls.PasswordProtect
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices.Marshal
Imports System.Drawing.Imaging
#End Region

Partial Public Module PostProcessorModule

#Region "Calorimeter efficiency (based on self-calibrated efficiency) post processor"
  ''' <summary>
  ''' Corrects an uncorrected effective efficiency using the correction factor g and the mount
  ''' reflection coefficient Gamma_M, one output row per input row. Serializable so that Clone can
  ''' copy it by serialization.
  ''' </summary>
  <Serializable()> _
    Public Class Post_CalorimeterEfficiency

        Implements ICloneable

        Private myPullDownSelection1 As Integer = -1
        Private myPullDownSelection2 As Integer = -1
        Private myPullDownSelection3 As Integer = -1
        Private myTextBoxContents As String = ""
        Private myNoiseMechanismName As String = ""
        Private myMechanismList2 As MechanismList

        Private myFirstPass As Boolean = True

        ''' <summary>
        ''' Deep copy by binary serialization. Every field, including myMechanismList2, must itself
        ''' be serializable, or Serialize throws.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim mStream As New IO.MemoryStream()
            Dim mFormatter As New Runtime.Serialization.Formatters.Binary.BinaryFormatter
            mFormatter.Serialize(mStream, Me)
            ' Rewind before reading back. Deserialize would otherwise start at the end of the
            ' stream and fail.
            mStream.Seek(0, IO.SeekOrigin.Begin)
            Return mFormatter.Deserialize(mStream)
        End Function

        ''' <summary> Return True only the model for this post processor is a multiple model that
        ''' processes all the multiple models appearing in the first model's
        ''' name list. Then post processor function can use the array object passed to it, which
        ''' should then be some sort of complex array, either a complexVector or complexMatrix.</summary> 
        ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                ' False, so getRealMatrix gets one set of measurements at a time rather than the
                ' whole multiple-model array.
                Return False
            End Get
        End Property

        ''' <summary> This function returns the page above which we require a multiple measurement
        ''' measurements of this page must all be at the same frequencies, so that the
        ''' Trace measurement panel data can be rewritten with the appropriate x values </summary>
        ReadOnly Property setFrequencyList() As Integer
            Get
                Return 0 'if frequeny is not changing then return 0
            End Get
        End Property

        ''' <summary> This function returns the page above which we require a multiple measurement
        ''' measurements of this page must all be at the same times, so that the
        ''' Trace measurement panel data can be rewritten with the appropriate x values </summary>
        ReadOnly Property setTimeList() As Integer
            Get
                Return -1 'if Time is not changing with the number of measurements,, then return 0
            End Get
        End Property

        ''' <summary> Return the non-zero page for which multiple measurements are required, if any. </summary>
        ReadOnly Property getMultipleMeasurements() As String
            Get
                Return ""
            End Get
        End Property

        ''' <summary> Return the textbox label description.
        ''' </summary>
        ReadOnly Property getTextBoxDescription() As String
            Get
                Return ""
            End Get
        End Property
        WriteOnly Property setTextBoxContents() As String
            Set(ByVal value As String)
                myTextBoxContents = value
            End Set
        End Property

        ''' <summary>Return true is a pull down has been changed and its dependent textboxes 
        ''' should no longer be displayed. For example, if you chaneg lists of generator amplitudes
        ''' are not longer applicable.
        ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                ' One flag per pull down, in the order of getPullDownList1 to 3. None of them
                ' resets the text boxes.
                Return {False, False, False}
            End Get
        End Property

        ReadOnly Property getNameList() As String()
            'names of each of the inputs
            Get
                ' The order of these names is the order of MechValues in getRealMatrix. Index 0 is
                ' the efficiency, 1 is g and 2 is Gamma_M. Reordering the list without changing
                ' the indices swaps the inputs.
                Return {"Uncorrected effectivity efficiency (.complex)",
                    "Intrinsic Correction factor for microcalorimeter-bolometer calibration gc (.parameter)",
                    "Reflection coefficient of the thermister mount, Gamma_M (.s1p)"}

            End Get
        End Property


        ReadOnly Property SetFileExtensions() As String()
            'extensions of files for each of the measurments being passed to setMechanisValues (optional)
            'these are used to filter the files offered to the user when loading the file.
            Get
                Return {".meas", ".complex", ".parameter", ".sumofparameters", ".s1p"}
            End Get
        End Property


        ReadOnly Property getPullDownList1() As String()
            Get
                Return Nothing   'return nothing if this is a data box
            End Get
        End Property
        ReadOnly Property getPullDownList2() As String()
            Get
                Return Nothing   'return nothing if this is a data box
            End Get
        End Property
        ReadOnly Property getPullDownList3() As String()
            Get
                Return Nothing   'return nothing if this is a data box
            End Get
        End Property

        WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal value As Integer())
                ' The array must hold at least three entries, or an IndexOutOfRangeException is
                ' thrown.
                myPullDownSelection1 = value(0)
                myPullDownSelection2 = value(1)
                myPullDownSelection3 = value(2)
            End Set
        End Property


        ReadOnly Property getDescription() As String()
            Get
                Return {"This post processor calculates effective efficiency of a microcalorimeter-bolometer",
                        Nothing,
                    "The default frequency list is determined from the measurements passed as the first parameter.",
                    Nothing,
                    "Written by Alex Morgan and Sam Taylor."
                    }
            End Get
        End Property

        ReadOnly Property getResultExtension() As String
            Get
                'this is where you set the type of file that will result from this formula.
                Return ".complex"
            End Get
        End Property

        ReadOnly Property getTitle() As String

            Get
                Return "Calculate the effective efficiency of a microcalorimeter"
            End Get
        End Property

        ''' <summary> For those post processor this returns the location of the element within the chosen 
        ''' mechanism list. next to be included in the arguments passed to setMechanismValue. 
        ''' For example, need if several generator powers
        ''' should be passed or a quadratic strapping profile. Depending on the application,
        ''' theses may best placed within the mechanism as part of the list or as separate
        ''' arguments transparently passed through by the intervening mechanisms. 
        ''' The userInterface does not look at the locations of conditions parameters.
        ''' </summary> 
        ReadOnly Property setConditionLocations() As Integer()
            Get
                Return Nothing 'these are the hard coded locations in each measurment for each condition specified by setCondtionNamelist.

            End Get
        End Property

        ''' <summary> For those post processor this returns the name of multiple conditions that are taken
        ''' by this post processor, and that are read by the mechanism list specified in setMechanismValues.
        ''' These are not passed as measured frequencies or configurations.
        ReadOnly Property setConditionNameList() As String()
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Row i of every input is taken to be the same frequency as row i of the first input.
        ''' Gamma_M needs at least as many rows as the uncorrected efficiency; g is one value.
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues As Object(), ByVal MechanismList1 As MechanismList, ByVal MultipleModelInput As Object()) As Object()


            Dim i_UncorrectedEfficiency As RealMatrix = CType(MechValues(0).getSParams(MechanismList1), RealMatrix)
            Dim i_g As Double = MechValues(1).MechanismValue(MechanismList1)
            Dim i_Gamma_M As RealMatrix = CType(MechValues(2).getSParams(MechanismList1), RealMatrix)

            ' Three columns give frequency, real and imaginary parts. Only columns 1 and 2 are
            ' written here.
            Dim output As New RealMatrix(i_UncorrectedEfficiency.NRows, 3, ".complex")
            ' The frequency column comes from the first input, so its rows set the frequency list
            ' of the result.
            output.Vector(1) = i_UncorrectedEfficiency.Vector(1)

            For i As Integer = 1 To i_UncorrectedEfficiency.NRows
                Dim Gamma_M As Complex_Number_Class.Complex = toComplex(i_Gamma_M(i, 2), i_Gamma_M(i, 3))
                ' g is the one value of its .parameter. Example: |Gamma_M| = 0.2 gives 1.04 / 0.96 =
                ' 1.0833, and with g = 0.01 the factor is 1.010833, so 0.95 becomes 0.9603.
                ' |Gamma_M| = 1 divides by zero and yields Infinity or NaN, with no exception.
                Dim Corrected_Efficiency As Double = (1 + (1 + modComplexFunctions.Abs(Gamma_M) ^ 2) / (1 - modComplexFunctions.Abs(Gamma_M) ^ 2) * i_g) * i_UncorrectedEfficiency(i, 2)
                output(i, 2) = Corrected_Efficiency
            Next

            Return ToArray(output)

        End Function

    End Class
#End Region
#Region "Calorimeter Efficiency (based on effectivity efficiency) post processor"
    Partial Public Class Post_CalorimeterSelfCalibratedEfficiency

        ''' <summary>
        ''' MechValues order is fixed by these indices: 0 uncorrected efficiency, 1 I_Off_no_pile, 2
        ''' I_Off_pile, 3 I_On_no_pile, 4 g, 5 Gamma_M. All inputs must be row-aligned with the
        ''' first.
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues As Object(), ByVal MechanismList1 As MechanismList, ByVal MultipleModelInput As Object()) As Object()


            Dim i_UncorrectedEfficiency As RealMatrix = CType(MechValues(0).getSParams(MechanismList1), RealMatrix)
            Dim i_I_Off_no_pile As RealMatrix = CType(MechValues(1).getSParams(MechanismList1), RealMatrix)
            Dim i_I_Off_pile As RealMatrix = CType(MechValues(2).getSParams(MechanismList1), RealMatrix)
            Dim i_I_On_no_pile As RealMatrix = CType(MechValues(3).getSParams(MechanismList1), RealMatrix)
            Dim i_g As RealMatrix = CType(MechValues(4).getSParams(MechanismList1), RealMatrix)
            Dim i_Gamma_M As RealMatrix = CType(MechValues(5).getSParams(MechanismList1), RealMatrix)

            Dim output As New RealMatrix(i_UncorrectedEfficiency.NRows, 3, ".complex")
            output.Vector(1) = i_UncorrectedEfficiency.Vector(1)

            For i As Integer = 1 To i_UncorrectedEfficiency.NRows
                Dim g As Complex_Number_Class.Complex = toComplex(i_g(i, 2), i_g(i, 3))
                Dim Gamma_M As Complex_Number_Class.Complex = toComplex(i_Gamma_M(i, 2), i_Gamma_M(i, 3))
                ' Here g is taken as complex, and only its magnitude enters. |g| = 1 makes this
                ' term infinite.
                Dim DC_Term As Double = (1 + modComplexFunctions.Abs(g) ^ 2) / (1 - modComplexFunctions.Abs(g) ^ 2)
                Dim RF_Term As Double = (1 + modComplexFunctions.Abs(Gamma_M) ^ 2) / (1 - modComplexFunctions.Abs(Gamma_M) ^ 2)

                ' The divisions run left to right, so the current difference is divided by
                ' I_On_no_pile and then by (1 + |Gamma_M|^2). Example: |g| = 0 and |Gamma_M| = 0.2
                ' give DC 1 and RF 1.0833, so the numerator is 0.076923. With efficiency 0.95, an
                ' offset difference of 0.001 and I_On 0.1, the denominator is 1.052632 - 0.009615
                ' = 1.043016, and the result is 0.07375. When |g| equals |Gamma_M| the numerator
                ' and the result are 0. A zero I_On_no_pile or efficiency gives Infinity or NaN.
                Dim Corrected_Efficiency As Double = (1 - DC_Term / RF_Term) / (1 / i_UncorrectedEfficiency(i, 2) - DC_Term * (i_I_Off_no_pile(i, 2) - i_I_Off_pile(i, 2)) / i_I_On_no_pile(i, 2) / (1 + modComplexFunctions.Abs(Gamma_M) ^ 2))
                output(i, 2) = Corrected_Efficiency
            Next

            Return ToArray(output)

        End Function


    End Class
#End Region


#Region "DC_Poose_Power_From_Thermopile"
    ''' <summary>
    ''' Converts thermopile voltages to power, using a proportionality factor k that is quadratic in
    ''' the offset-corrected voltage.
    ''' </summary>
    Public Class Post_DCPoseePowerFromThermopile
        Implements ICloneable
        ' A shallow copy: the copies share the host session (MATLAB) and the file names found on the first run.
        Public Function Clone() As Object Implements ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function
        Private myPullDownSelection1 As Integer = -1
        Private myPullDownSelection2 As Integer = -1
        Private myPullDownSelection3 As Integer = -1
        Private myTextBoxContents As String = ""
        Private myNoiseMechanismName As String = ""
        Private myMechanismList2 As MechanismList

        Private myFirstPass As Boolean = True


        ''' <summary> Return True only the model for this post processor is a multiple model that
        ''' processes all the multiple models appearing in the first model's
        ''' name list. Then post processor function can use the array object passed to it, which
        ''' should then be some sort of complex array, either a complexVector or complexMatrix.</summary> 
        ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary> This function returns the page above which we require a multiple measurement
        ''' measurements of this page must all be at the same frequencies, so that the
        ''' Trace measurement panel data can be rewritten with the appropriate x values </summary>
        ReadOnly Property setFrequencyList() As Integer
            Get
                Return 0 'if frequeny is not changing then return 0
            End Get
        End Property

        ''' <summary> This function returns the page above which we require a multiple measurement
        ''' measurements of this page must all be at the same times, so that the
        ''' Trace measurement panel data can be rewritten with the appropriate x values </summary>
        ReadOnly Property setTimeList() As Integer
            Get
                Return -1 'if Time is not changing with the number of measurements,, then return 0
            End Get
        End Property

        ''' <summary> Return the non-zero page for which multiple measurements are required, if any. </summary>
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
                myTextBoxContents = value
            End Set
        End Property

        ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Return {False, False, False}
            End Get
        End Property

        ReadOnly Property getNameList() As String()
            'names of each of the inputs
            Get
                ' Index 0 is a per-frequency table. Indices 1 to 4 are single values applied to
                ' every row, read in this order as V0, K1, K2 and K3.
                Return {"Thermopile output voltage (V, .complex)", "Thermopile output voltage zero offset e^0 (V, .parameter)",
                        "Value Of k at nominal thermopile voltage (J/V, .parameter)",
                        "Slope Of k at nominal thermopile voltage (J/V^2, .parameter)",
                       "Quadratic coefficient Of k at nominal thermopile voltage (J/V^3, .parameter)"}
            End Get

        End Property

        ReadOnly Property SetFileExtensions() As String()
            'extensions of files for each of the measurments being passed to setMechanisValues (optional)
            'these are used to filter the files offered to the user when loading the file.
            Get
                Return {".meas", ".complex", ".parameter", ".sumofparameters", ".s1p"}
            End Get
        End Property


        ReadOnly Property getPullDownList1() As String()
            Get
                Return Nothing   'return nothing if this is a data box
            End Get
        End Property
        ReadOnly Property getPullDownList2() As String()
            Get
                Return Nothing   'return nothing if this is a data box
            End Get
        End Property

        ReadOnly Property getPullDownList3() As String()
            Get
                Return Nothing   'return nothing if this is a data box
            End Get
        End Property

        ''' <summary>
        ''' The array must hold at least three entries, or an IndexOutOfRangeException is thrown.
        ''' </summary>
        WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal value As Integer())
                myPullDownSelection1 = value(0)
                myPullDownSelection2 = value(1)
                myPullDownSelection3 = value(2)
            End Set
        End Property


        ReadOnly Property getDescription() As String()
            Get
                Return {"This post processor calculates power Of RF waveguides Using thermopile voltages And a quadratic fit For the thermopile proportionality factor.",
                        Nothing,
                    "The Default frequency list Is determined from the voltage measurements passed As the first parameter. Here the real parts correspond To the On voltages And the imaginary parts (i.e. 5 columns total).",
                    Nothing,
                    "Written by Alex Morgan."
                    }
            End Get
        End Property

        ReadOnly Property getResultExtension() As String
            Get
                'this is where you set the type of file that will result from this formula.
                Return ".complex"
            End Get
        End Property

        ReadOnly Property getTitle() As String

            Get
                Return "Calculate power from thermopile voltage And proportionality profile"
            End Get
        End Property

        ''' <summary> For those post processor this returns the location of the element within the chosen 
        ''' mechanism list. next to be included in the arguments passed to setMechanismValue. 
        ''' For example, need if several generator powers
        ''' should be passed or a quadratic strapping profile. Depending on the application,
        ''' theses may best placed within the mechanism as part of the list or as separate
        ''' arguments transparently passed through by the intervening mechanisms. 
        ''' The userInterface does not look at the locations of conditions parameters.
        ''' </summary> 
        ReadOnly Property setConditionLocations() As Integer()
            Get
                Return Nothing 'these are the hard coded locations in each measurment for each condition specified by setCondtionNamelist.

            End Get
        End Property

        ''' <summary> For those post processor this returns the name of multiple conditions that are taken
        ''' by this post processor, and that are read by the mechanism list specified in setMechanismValues.
        ''' These are not passed as measured frequencies or configurations.
        ReadOnly Property setConditionNameList() As String()
            Get
                Return Nothing
            End Get
        End Property

        Public Function getRealMatrix(ByVal MechValues As Object(), ByVal MechanismList1 As MechanismList, ByVal MultipleModelInput As Object()) As Object()

            Dim v_off As RealMatrix = CType(MechValues(0).getSParams(MechanismList1), RealMatrix)
            ' Scalars are read with MechanismValue rather than getSParams, so one offset and one
            ' set of coefficients serve all frequencies.
            Dim V0 As Double = MechValues(1).MechanismValue(MechanismList1)
            Dim K1 As Double = MechValues(2).MechanismValue(MechanismList1)
            Dim K2 As Double = MechValues(3).MechanismValue(MechanismList1)
            Dim K3 As Double = MechValues(4).MechanismValue(MechanismList1)

            Dim output As New RealMatrix(v_off.NRows, 3, ".complex")
            output.Vector(1) = v_off.Vector(1)

            ' Only column 2, the real part, of the voltage table is read.
            For i As Integer = 1 To v_off.NRows
                ' Example: V0 = 0.001 and v = 0.101 give dv = 0.1. With K1 = 2, K2 = 0.5 and K3 =
                ' 0.1, k = 2 + 0.05 + 0.001 = 2.051.
                Dim k As Double = K1 + K2 * (v_off(i, 2) - V0) + K3 * (v_off(i, 2) - V0) ^ 2
                ' With the numbers above the result is 0.1 / 2.051 = 0.04876. k = 0 gives
                ' Infinity, or NaN when dv is also 0.
                Dim output_DC As Double = (v_off(i, 2) - V0) / k
                output(i, 2) = output_DC
            Next
            Return ToArray(output)
        End Function


    End Class
#End Region

#Region "Power efficiency from calorimeter measurements"
    ''' <summary>
    ''' Computes power meter efficiency from calorimeter voltages and g. It uses MATLAB through COM
    ''' or a built-in simplified formula, chosen by the third pull down.
    ''' </summary>
    Public Class Post_PowerEff_ValteRel
        Implements ICloneable
        ' A shallow copy: the copies share the host session (MATLAB) and the file names found on the first run.
        Public Function Clone() As Object Implements ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function

        Private myPullDownSelection1 As Integer = -1
        Private myPullDownSelection2 As Integer = -1
        Private myPullDownSelection3 As Integer = -1
        Private myTextBoxContents As String = ""
        Private myNoiseMechanismName As String = ""
        Private myMechanismList2 As MechanismList

        Private myFirstPass As Boolean = True

        Private myMatLabFileName As String = ""
        Private myMatLabPath As String = ""

        ''' <summary>
        ''' Kept between calls, so one MATLAB session serves every call to getRealMatrix on this
        ''' instance.
        ''' </summary>
        Private myMatLab As MLApp.MLApp = Nothing
        Private myMatLabInit As String = ""
        Private myMatLabMain As String = ""
        Private myMatLabSubs As String = ""

        ''' <summary> Return True only the model for this post processor is a multiple model that
        ''' processes all the multiple models appearing in the first model's
        ''' name list. Then post processor function can use the array object passed to it, which
        ''' should then be some sort of complex array, either a complexVector or complexMatrix.</summary> 
        ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary> This function returns the page above which we require a multiple measurement
        ''' measurements of this page must all be at the same frequencies, so that the
        ''' Trace measurement panel data can be rewritten with the appropriate x values </summary>
        ReadOnly Property setFrequencyList() As Integer
            Get
                Return 3 'if frequeny is not changing then return 0
            End Get
        End Property

        ''' <summary> This function returns the page above which we require a multiple measurement
        ''' measurements of this page must all be at the same times, so that the
        ''' Trace measurement panel data can be rewritten with the appropriate x values </summary>
        ReadOnly Property setTimeList() As Integer
            Get
                Return -1 'if Time is not changing with the number of measurements,, then return 0
            End Get
        End Property

        ''' <summary> Return the non-zero page for which multiple measurements are required, if any. </summary>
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
            Set(value As String)
                myTextBoxContents = value
            End Set
        End Property

        ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Return {False, False, False}
            End Get
        End Property

        ReadOnly Property getNameList() As String()
            'names of each of the inputs
            Get
                ' Indices 0 to 2 are the MATLAB files handed to MatLabInit. getRealMatrix reads
                ' data only from index 3, the voltages, and index 4, g.
                Return {"MatLab initialization program (.m)", "MatLab main program (.m)", "MatLab subroutines (.zip)",
                        "VbiasON/OFF VpileON/OFF (.complex)",
                       "Calorimeter correction factor g (.complex)"}
            End Get

        End Property

        ReadOnly Property SetFileExtensions() As String()
            'extensions of files for each of the measurments being passed to setMechanisValues (optional)
            'these are used to filter the files offered to the user when loading the file.
            Get
                Return {".meas", ".complex", ".parameter", ".sumofparameters", ".m", ".zip"}
            End Get
        End Property


        ReadOnly Property getPullDownList1() As String()
            Get
                Return Nothing   'return nothing if this is a data box
            End Get
        End Property

        ReadOnly Property getPullDownList2() As String()
            Get
                Return Nothing   'return nothing if this is a data box
            End Get
        End Property

        ReadOnly Property getPullDownList3() As String()
            Get
                ' Index 0 or 1 takes the MATLAB branch in getRealMatrix, and index 2 takes the VB
                ' formula.
                Return {"Use stored MatLab code", "Use passed MatLab code", "Use simplified VB code"}
            End Get
        End Property

        ''' <summary>
        ''' The array must hold at least three entries. The third entry selects the calculation
        ''' path.
        ''' </summary>
        WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal value As Integer())
                myPullDownSelection1 = value(0)
                myPullDownSelection2 = value(1)
                myPullDownSelection3 = value(2)
            End Set
        End Property


        ReadOnly Property getDescription() As String()
            Get
                Return {"This post processor alculates efficiency from calorimeter measurements And g.",
                        Nothing,
                      "The Default frequency list Is determined from the voltage measurements passed As the first parameter. Here the real parts correspond To the On voltages And the imaginary parts (i.e. 5 columns total).",
                    Nothing,
                    "Written by Alex Morgan."
                    }
            End Get
        End Property

        ReadOnly Property getResultExtension() As String
            Get
                'this is where you set the type of file that will result from this formula.
                Return ".complex"
            End Get
        End Property

        ReadOnly Property getTitle() As String

            Get
                Return "Calculate the efficiency Of a power meter from g"
            End Get
        End Property

        ''' <summary> For those post processor this returns the location of the element within the chosen 
        ''' mechanism list. next to be included in the arguments passed to setMechanismValue. 
        ''' For example, need if several generator powers
        ''' should be passed or a quadratic strapping profile. Depending on the application,
        ''' theses may best placed within the mechanism as part of the list or as separate
        ''' arguments transparently passed through by the intervening mechanisms. 
        ''' The userInterface does not look at the locations of conditions parameters.
        ''' </summary> 
        ReadOnly Property setConditionLocations() As Integer()
            Get
                Return Nothing 'these are the hard coded locations in each measurment for each condition specified by setCondtionNamelist.

            End Get
        End Property

        ''' <summary> For those post processor this returns the name of multiple conditions that are taken
        ''' by this post processor, and that are read by the mechanism list specified in setMechanismValues.
        ''' These are not passed as measured frequencies or configurations.
        ReadOnly Property setConditionNameList() As String()
            Get
                Return Nothing
            End Get
        End Property

        Public Function getRealMatrix(ByVal MechValues As Object(), ByVal MechanismList1 As MechanismList, ByVal MultipleModelInput As Object()) As Object()

            Dim v_off As RealMatrix = CType(MechValues(3).getSParams(MechanismList1), RealMatrix)
            Dim G As RealMatrix = CType(MechValues(4).getSParams(MechanismList1), RealMatrix)

            Dim output As New RealMatrix(v_off.NRows, 3, ".complex")
            output.Vector(1) = v_off.Vector(1)
            ' A 1 x 1 placeholder, returned instead of output when MATLAB initialisation sets
            ' FatalError.
            Dim output2 As New RealMatrix(1, 1, "")

            Dim MatLabDir As String = ""


            ' Selections 0 and 1 go here, and so does the initial value -1 when no selection has
            ' been made.
            If myPullDownSelection3 <= 1 Then
                ' Initialisation runs once per instance. myFirstPass is cleared only after a run
                ' without FatalError, so a failed initialisation is tried again on the next call.
                If myFirstPass Then
                    Call MatLabInit(MechanismList1, MechValues, myMatLabInit,
                            myMatLabMain, myMatLabSubs, myPullDownSelection3, myTextBoxContents, myMatLabFileName, myMatLabPath, MatLabDir)
                    If MechanismList1.FatalError Then
                        Return ToArray(output2)
                    Else
                        myFirstPass = False
                    End If
                End If

                ' The inputs reach MATLAB only through files in myMatLabPath. These fixed names
                ' must match the names the MATLAB program reads.
                v_off.Write(myMatLabPath & "\Voltages.complex_binary")
                G.Write(myMatLabPath & "\G.complex_binary")

                ' Parameters are written to the same folder before the script runs, so the script
                ' sees this call's values.
                Call StoreParametersForMatLab(MechanismList1, MechValues, myMatLabPath)

                'start matlab, CALLING MATLAB REQUIRES AN AMERICAN VERSION OF WINDOWS
                'For caluating matrix math in Matlab
                Try
                    ' The COM server is created on first use only and then reused.
                    If IsNothing(myMatLab) Then
                        myMatLab = New MLApp.MLApp
                    End If
                    myMatLab.Execute("cd('" & MatLabDir.Replace("'", "''") & "')")
                    ' MATLAB runs a script by its name without the extension.
                    myMatLab.Execute(IO.Path.GetFileNameWithoutExtension(myMatLabFileName))
                Catch ex As Exception
                    ' Execution carries on to the file check below, so the caller still receives
                    ' output.
                    MechanismList1.FatalError = True
                    MechanismList1.ErrorReport = "MatLab Error: Check license."

                End Try
                'for reading output file from matlab
                Dim Outputfile As String = myMatLabPath & "\Eff.complex_binary"
                ' The result returns only through this file. If it is missing, FatalError is set
                ' and output holds just the frequency column.
                If My.Computer.FileSystem.FileExists(Outputfile) Then
                    output.Read(Outputfile)
                Else
                    MechanismList1.ErrorReport = "Could not find the MATLAB file " & Outputfile
                    MechanismList1.FatalError = True

                End If
            Else
                ' The voltage table must have five columns, and G at least as many rows as the
                ' voltages. Only the real column of G is used.
                For i As Integer = 1 To v_off.NRows
                    Dim P_sig As Double = v_off(i, 2) / v_off(i, 3)
                    Dim P_noPile As Double = v_off(i, 4) / v_off(i, 5)
                    ' Example: columns 2 to 5 of 0.9, 1, 0.95 and 1 give P_sig = 0.9 and P_noPile
                    ' = 0.95. With G = 1 the result is (1 - 0.81) / (0.95 - 0.81) = 0.19 / 0.14 =
                    ' 1.357. P_noPile equal to P_sig^2 gives Infinity or NaN.
                    Dim output_DC As Double = G(i, 2) * (1 - P_sig * P_sig) / (P_noPile - P_sig * P_sig)
                    output(i, 2) = output_DC
                Next
            End If

            Return ToArray(output)
        End Function


    End Class
#End Region

#Region "Post_LinearFit"
  <Serializable()> _
    Partial Public Class Post_LinearFit

        Implements ICloneable

        Private mMax As Integer
        Private mMin As Integer


    End Class
#End Region
End Module
