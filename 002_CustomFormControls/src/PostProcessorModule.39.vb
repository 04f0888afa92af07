' Defines two serializable post-processor classes for a host application that reads their
' properties to build input lists, file filters, pull-down menus, titles and descriptions.
' Post_EOS here declares only the configuration for an EOS calibration, while Post_AddNewErrors
' also computes a result in getRealMatrix. Each class deep-copies itself through binary
' serialization, so state such as first-call flags and stored matrices travels with the copy.
' Post_AddNewErrors keeps state across calls: its first getRealMatrix call checks input sizes,
' fixes the result extension and stores a nominal copy of the second input, which every later call
' subtracts.
Imports System.Runtime.InteropServices
Imports System.Runtime.Serialization.Formatters.Binary 'for cloning
Imports System.Text.RegularExpressions
Imports Agilent.PNA.Interop
Imports Agilent.SA.Plugin
Imports Agilent.SA.Plugin.Vsa
Imports Agilent.SA.Vsa
Imports Agilent.SA.Vsa.VsaEnums
Imports Ivi.Visa
Imports Agilent.MtA2.Interop
Imports System.Math 'so JIT compiler will catch math library and make it reflectively callable (also, so compiler will know what ambiguous functions, like abs(), refer to
Imports Utility
Imports ErrorCalculationModule
Imports alglib
Imports CustomFormControls.FormsModule
Partial Public Module PostProcessorModule


    <Serializable()> Partial Public Class Post_EOS
        Implements System.ICloneable
        ''' <summary>
        ''' Builds a deep copy by writing the whole object graph to an in-memory stream and reading
        ''' it back, so the clone shares no field objects with the original; every field type must
        ''' be serializable or Serialize throws.
        ''' </summary>
        Public Overloads Function Clone() As Object Implements System.ICloneable.Clone
            'must be implemented even though VSA discovers this interface first so that application can optimize cloning and serialization
            Dim ms As New System.IO.MemoryStream()
            Dim bf As New BinaryFormatter()
            bf.Serialize(ms, Me)
            ' Serialize leaves the stream position at the end of the written data, so the stream
            ' must be rewound before Deserialize reads the object back.
            ms.Seek(0, System.IO.SeekOrigin.Begin)
            Clone = bf.Deserialize(ms)
        End Function
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Each selection stays -1 until the host calls setPullDownSelections.
        ''' </summary>
        Private myPullDownSelection1 As Integer = -1
        Private myPullDownSelection2 As Integer = -1
        Private myPullDownSelection3 As Integer = -1
        Private myTextBoxContents As String = ""
        Private myFirst As Boolean = True 'used to tell whether this is the first measurement that has been passed to this postprocessor since the last reset

        ''' <summary>
        ''' Returns True here, while Post_AddNewErrors returns False for the same property.
        ''' </summary>
        ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return True
            End Get
        End Property

        ReadOnly Property getMultipleMeasurements() As String
            Get
                Return ""
            End Get
        End Property


#Region "Text Box Functions (Not Required)"
        ReadOnly Property getTextBoxDescription() As String 'Text box description
            Get
                Return ""
            End Get
        End Property
        WriteOnly Property setTextBoxContents() As String 'Defines how input is handled
            Set(ByVal value As String)
                myTextBoxContents = value
            End Set
        End Property
#End Region


#Region "Pull Down Menu Functions (not required)"
        ''' <summary>
        ''' Holds one flag per pull-down list; all are False, so changing a selection never asks for
        ''' a reset.
        ''' </summary>
        ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                getResetOnPullDownSelect = {False, False, False}
            End Get
        End Property

        ReadOnly Property getNameList() As String() 'Defines Name for each Item in Pull Down List 1
            Get
                getNameList = {"EOS Top Scan (.dat)", "EOS Bottom Scan (.dat)", "PD Current Sense Resistor (1000 ohm default)", "PD Dark Current Voltage (V)", "Maximum Frequency for Linear-Phase Removal", "EOS Offset-Error Scale Factor (default 1 +/- 0.5)", "Laser repetition rate", "EOS Scan Interpolation Start Time (0 +/- half time step)", "DC Resistance of CPW Resistor (ohms)", "DC Resistance of Probe head (ohms)", "DC Resistance of Shorted 1 kHz Cable (ohms)", "DC Resistance Measured at Ohm Meter When 1 kHz Source Shorted (ohms)", "Stage Alignment Angle in Radians (0 +/- uncertainty)", "Chopper Waveform (.dat)", "Top 1 kHz Calibration Scan (.dat)", "Bot 1 kHz Calibration Scan (.dat)", "Top 1 kHz Calibration Scan Reduced Power (.dat)", "Bot 1 kHz Calibration Scan Reduced Power (.dat)", "Probe-Head Scattering Parameters (.s2p)", "CPW Resistor Reflection Coefficient (.s2p)", "Photodiode Reflection Coefficient (.s2p)", "Autocorrelation Trace (before, .dat)", "Autocorrelation Trace (after. dat)", "CPW Center-Conductor Width", "EM Results from Heinrich Code (ImpulseResponseMag.dat)", "EM Results from Heinrich Code (ImpulseResponsePhase.dat)", "Autocorrelator Translation Scale (ps/ms, unitless)", "Autocorrelator Scope Scale in us/division (25=default, unitless)"}
            End Get
        End Property
        ReadOnly Property SetFileExtensions() As String() 'specifies which file types can be selected as inputs for each signal in post processor
            Get
                SetFileExtensions = {".meas", ".model", ".cascade", ".meas_archive", ".model_archive", ".cascade_archive", ".dat", ".dat", ".parameter", ".s2p", ".variables", ".parameterlist"}
            End Get
        End Property

        ReadOnly Property setFrequencyList() As Integer
            Get
                setFrequencyList = -3
            End Get 'To not use a frequency list use  -1.  For Frequencies defined in the Run menu use 0.  Otherwise the calling number of the reg matric
        End Property
        ReadOnly Property setTimeList() As Integer
            Get
                setTimeList = -1 'To not use a time list use -1.  For time defined in the Run menu use 0.  Otherwise the calling number of the reg matric
            End Get
        End Property
        ''' <summary>
        ''' The first entry is labeled as the default, so index 0 keeps the older handling that
        ''' ignores the 1 kHz signal-monitor voltages.
        ''' </summary>
        ReadOnly Property getPullDownList1() As String()
            Get
                getPullDownList1 = {"Ignore 1 kHz signal-monitor voltage (old way, default)", "Use std and reduced 1 kHz signal-monitor voltages"}
            End Get
        End Property
        ''' <summary>
        ''' Index 0 or 1 tells which port of the photodiode reflection-coefficient file to use.
        ''' </summary>
        ReadOnly Property getPullDownList2() As String()
            Get
                getPullDownList2 = {"Photodiode reflection coefficient on port 1", "Photodiode reflection coefficient on port 2"}
            End Get
        End Property
        ''' <summary>
        ''' Returns Nothing, so no third list is offered, but setPullDownSelections still reads a
        ''' third element.
        ''' </summary>
        ReadOnly Property getPullDownList3() As String()
            Get
                getPullDownList3 = Nothing
            End Get
        End Property
        ''' <summary>
        ''' The host must pass at least three integers, with indices 0 to 2 going to the three
        ''' pull-downs; a shorter array raises IndexOutOfRangeException.
        ''' </summary>
        WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal value As Integer())
                myPullDownSelection1 = value(0)
                myPullDownSelection2 = value(1)
                myPullDownSelection3 = value(2)
            End Set
        End Property

#End Region


#Region "Mandatory Shared Functions"
        ReadOnly Property getDescription() As String()
            Get
                getDescription = {"This post processor preforms an EOS calibration.", "The default frequency list for .snp and .wnp files is determined from the Run>Set frequencies pull-down menu. Other input files are not interpolated.", "Cable bending and probe-tip positioning errors should be included in the probe-head scattering parameters.", Nothing, "Written by Alex Morgan and Sam Carter."}
            End Get
        End Property

        ''' <summary>
        ''' The result extension is always .complex, whatever the inputs are, unlike
        ''' Post_AddNewErrors, which takes its extension from its first input.
        ''' </summary>
        ReadOnly Property getResultExtension() As String
            Get
                getResultExtension = ".complex"
            End Get
        End Property

        ReadOnly Property getTitle() As String
            Get
                Return "EOS postprocessor"
            End Get
        End Property
        ReadOnly Property GetOutputNames() As String()
            Get
                Return Nothing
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
#End Region



    End Class

    ''' <summary>
    ''' Adds to a first measurement the change of a second measurement since the first call, scaled
    ''' by a parameter.
    ''' </summary>
    <Serializable()> Public Class Post_AddNewErrors
        Implements System.ICloneable
        Public Overloads Function Clone() As Object Implements System.ICloneable.Clone
            'must be implemented even though VSA discovers this interface first so that application can optimize cloning and serialization
            Dim ms As New System.IO.MemoryStream()
            Dim bf As New BinaryFormatter()
            bf.Serialize(ms, Me)
            ms.Seek(0, System.IO.SeekOrigin.Begin)
            Clone = bf.Deserialize(ms)
        End Function
        Public Sub New()
        End Sub

        Private myPullDownSelection1 As Integer = -1
        Private myPullDownSelection2 As Integer = -1
        Private myPullDownSelection3 As Integer = -1
        Private myTextBoxContents As String = ""
        ''' <summary>
        ''' Cleared on the first getRealMatrix call; because Clone copies it, a clone made after
        ''' that call also skips the first-call setup.
        ''' </summary>
        Private myFirstTime As Boolean = True
        ''' <summary>
        ''' Holds the second input as it was on the first call, so later calls add only the change
        ''' since then.
        ''' </summary>
        Private myFirstRealMatrixNominal1 As Complex_Number_Class.RealMatrix
        ''' <summary>
        ''' Stays empty until the first getRealMatrix call copies the first input's DataType into
        ''' it, so getResultExtension returns "" before any data arrives.
        ''' </summary>
        Private myExtension As String = ""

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

#Region "Pull Down Menu Functions (not required)"
        ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                getResetOnPullDownSelect = {False, False, False}
            End Get
        End Property

        ReadOnly Property getNameList() As String() 'Defines Name for each Item in Pull Down List 1
            Get
                ' The order sets the indices used in getRealMatrix: 0 is the measurement receiving
                ' errors, 1 the new errors, 2 the scaling factor.
                getNameList = {"Add errors to this measurement (.meas)", "New errors to add to measurement above (.meas)", "New-error scaling factor (.parameter)"}
            End Get
        End Property
        ReadOnly Property SetFileExtensions() As String() 'specifies which file types can be selected as inputs for each signal in post processor
            Get
                SetFileExtensions = {".meas", ".meas_archive", ".parameter", ".sumofparameters", ".sumofparameters_archive"} 'REMEMBER to update mynamelist to match, access is FIFO (first in first out)
            End Get
        End Property

        ReadOnly Property setFrequencyList() As Integer
            Get
                setFrequencyList = 0 'To not use a frequency list use  -1.  For Frequencies defined in the Run menu use 0.  Otherwise the calling number of the reg matric
            End Get
        End Property
        ReadOnly Property setTimeList() As Integer
            Get
                setTimeList = -1 'To not use a time list use -1.  For time defined in the Run menu use 0.  Otherwise the calling number of the reg matric
            End Get
        End Property
        ReadOnly Property getPullDownList1() As String()
            Get
                getPullDownList1 = Nothing
            End Get
        End Property
        ReadOnly Property getPullDownList2() As String()
            Get
                getPullDownList2 = Nothing
            End Get
        End Property
        ReadOnly Property getPullDownList3() As String()
            Get
                getPullDownList3 = Nothing
            End Get
        End Property
        ''' <summary>
        ''' Needs an array of at least three integers even though all three lists are Nothing; a
        ''' shorter array raises IndexOutOfRangeException.
        ''' </summary>
        WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal value As Integer())
                myPullDownSelection1 = value(0)
                myPullDownSelection2 = value(1)
                myPullDownSelection3 = value(2)
            End Set
        End Property

        ReadOnly Property getTextBoxDescription() As String 'Text box description
            Get
                Return ""
            End Get
        End Property
        WriteOnly Property setTextBoxContents() As String 'Defines how input is handled
            Set(ByVal value As String)
                myTextBoxContents = value
            End Set
        End Property
#End Region

#Region "Mandatory Shared Functions"

        ReadOnly Property getDescription() As String()
            Get
                getDescription = {"This post processor adds new errors in the second entry to the first entry. You can also scale the new errors from the second entry before adding them to the first entry.", Nothing, "Written by Alex Morgan."}
            End Get
        End Property

        ReadOnly Property getResultExtension() As String
            Get
                getResultExtension = myExtension
            End Get
        End Property

        ReadOnly Property getTitle() As String
            Get
                Return "Add new errors from second entry to first entry"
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
#End Region


        ''' <summary>
        ''' For each column after the first, returns first input + multiplier × (second input −
        ''' second input stored on the first call). When the second input stays at its first-call
        ''' values, the difference is zero and the result equals the first input.
        ''' </summary>
        Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As Complex_Number_Class.MechanismList, ByVal MultipleModelInput() As Object) As Object()
            Dim MeasMatrix1 As New Complex_Number_Class.RealMatrix(1, 1, "")
            MeasMatrix1 = MechValues(0).getSParams(MechanismList1)
            Dim MeasMatrix2 As New Complex_Number_Class.RealMatrix(1, 1, "")
            MeasMatrix2 = MechValues(1).getSParams(MechanismList1)
            ' The third input reduces to one scalar through MechanismValue, and that scalar scales
            ' the whole difference added below.
            dim newmultipler as double = MechValues(2).MechanismValue(MechanismList1)
            ' Sizes are checked only on this first call; later calls with differently sized
            ' matrices are not checked here.
            if myFirstTime then
                myFirstTime = False
                if MeasMatrix1.NCols <> MeasMatrix2.NCols then
                    MechanismList1.ErrorReport = "The two inputs to the post processor have a different number of columns"
                    ' Reports the failure through MechanismList1 and returns the first input, so
                    ' the host receives an array even on error.
                    MechanismList1.FatalError = True
                    Return ToArray(MeasMatrix1)
                elseif MeasMatrix1.NRows <> MeasMatrix2.NRows then
                    MechanismList1.ErrorReport = "The two inputs to the post processor have a different number of rows"
                    MechanismList1.FatalError = True
                    Return ToArray(MeasMatrix1)
                end if
                ' The first input's DataType fixes the result extension for this call and all
                ' later ones.
                myExtension = MeasMatrix1.DataType
                ' The nominal matrix takes its dimensions and DataType from the second input and
                ' is filled from it, so later calls measure changes against these first-call
                ' values.
                myFirstRealMatrixNominal1 = new Complex_Number_Class.RealMatrix(MeasMatrix2.NRows, MeasMatrix2.NCols, MeasMatrix2.DataType)
                myFirstRealMatrixNominal1.Fill(MeasMatrix2)
            end if
            ' The result takes the first input's dimensions but the extension saved on the first
            ' call.
            Dim ResultMatrix As new Complex_Number_Class.RealMatrix(MeasMatrix1.NRows, MeasMatrix1.NCols, myExtension)
            ' Column 1 is copied from the first input without adding any error, and the loop
            ' starts at column 2.
            ResultMatrix.Vector(1) = MeasMatrix1.Vector(1)
            For i As Integer = 2 To MeasMatrix1.NCols
                ' Example: first input 0.5, second input 0.3, stored nominal 0.2 and multiplier 2
                ' give 0.5 + 2 × (0.3 − 0.2) = 0.7; a multiplier of 0 returns the first input
                ' unchanged.
                ResultMatrix.Vector(i) = MeasMatrix1.Vector(i) + newmultipler*(MeasMatrix2.Vector(i) - myFirstRealMatrixNominal1.Vector(i))
            Next
            ' The result matrix is passed through ToArray to match the Object() return type.
            Return ToArray(ResultMatrix)
        End Function
    End Class

End Module
