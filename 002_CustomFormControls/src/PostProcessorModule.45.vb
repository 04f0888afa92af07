' Defines post processors that each turn measured inputs into one result matrix whose first column
' is copied from an input's first column. Post_BuildMatrix joins the data columns of several
' measurements and checks the column count against a chosen file type. Post_PowerEff,
' Post_VoltmeterUncertainties and Post_FitThermopileResponse compute one value per row from named
' inputs, and the fit also produces the e0, k0, k1, k2 values that the efficiency step reads. Each
' class reports its inputs, accepted extensions, title and result extension through read-only
' properties, and takes pull-down selections and text through write-only ones. Its getRealMatrix
' reads MechValues by position, in the same order as the entries of getNameList.
Imports Agilent.SA.Vsa.Interfaces
Imports Agilent.SA.Vsa.Interfaces.ControlMode
Imports Agilent.SA.Vsa.Interfaces.ControlMode.Results
Imports Agilent.SA.Vsa.Interfaces.Registers
Imports Agilent.SA.Vsa.Interfaces.Traces
Imports Agilent.SA.Plugin.Common
Imports Agilent.SA.Plugin.Interfaces

Imports System.IO
Imports System.Windows.Forms
Imports System.Threading
Imports Agilent.SA.Vsa
Imports System.Runtime.InteropServices

Imports Complex_Number_Class
Imports Complex_Number_Class.DisplayFrequencyUnit

Imports DFH
Imports StandardFormControls

Partial Module PostProcessorModule

#Region "Post_Processors"


#Region "Post processes in general"
    Partial Public Class Post_BuildMatrix
        Implements System.ICloneable


        ''' <summary>
        ''' Builds one matrix from every multiple measurement. The first column comes from the first
        ''' measurement, and columns 2 to NCols of each measurement are appended in turn. Example:
        ''' one measurement with 3 columns gives 1 + 2 = 3 columns and passes the .s1p check. Two
        ''' such measurements give 1 + 2 + 2 = 5 columns, which sets FatalError for .s1p.
        ''' </summary>
        Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As Complex_Number_Class.MechanismList, ByVal MultipleModelInput() As Object) As Object()
            Dim RawData As RealMatrix
            ' Reads index 0 only to get the first column, so MultipleModelInput must hold at least
            ' one element. The loop below reads the same element again at j = 0.
            RawData = MultipleModelInput(0).getSParams(MechanismList1) 'Extract the first frequency response

            ' The extension is fixed on the first call. Later calls still take their Select Case
            ' branch from the current myPullDownSelection1 but keep the extension picked the first
            ' time.
            If myFirstTime Then
                myFirstTime = False
                ' The pull-down index selects the entry by position: 0 gives ".raw", 3 gives
                ' ".s1p" and 10 gives ".w4p". An index outside 0 to 10 throws
                ' IndexOutOfRangeException.
                Dim extensionList() As String = {".raw", ".waveform", ".complex", ".s1p", ".s2p", ".s3p", ".s4p", ".w1p", ".w2p", ".w3p", ".w4p"}
                myExtension = extensionList(myPullDownSelection1)
            End If

            ' Only the first measurement supplies column 1, so all measurements are assumed to
            ' share the same rows.
            Dim resultMatrix As RealMatrix = RawData.Vector(1)
            ' j starts at 0, so the data columns of the first measurement are included as well as
            ' those of the later ones.
            For j = 0 To MultipleModelInput.Count - 1
                RawData = MultipleModelInput(j).getSParams(MechanismList1) 'Extract the frequency responses for each multiple measurement
                ' k starts at 2 so that each measurement's own first column is not appended again.
                For k = 2 To RawData.NCols
                    ' Each Augment places the new column on the right, so the output keeps the
                    ' measurements in input order and each measurement's columns in their own
                    ' order.
                    resultMatrix = Augment(resultMatrix, RawData.Vector(k))
                Next
            Next
            ' Each case stamps the extension and, where a count is required, reports a wrong count
            ' through ErrorReport and FatalError. The matrix is still returned either way. Case 2
            ' accepts any width. The counts for cases 3 to 6 are 1 + 2n² for n = 1 to 4 (3, 9, 19,
            ' 33). Cases 7 to 10 require 3, 17, 37 and 65.
            Select Case myPullDownSelection1
                Case 0  'Raw Trace
                    resultMatrix.DataType = myExtension
                    If (resultMatrix.NCols <> 9) Then
                        MechanismList1.ErrorReport = "Wrong number of columns for " & myExtension & " file type."
                        MechanismList1.FatalError = True
                    End If
                Case 1  'Waveform
                    resultMatrix.DataType = myExtension
                    If (resultMatrix.NCols <> 3) Then
                        MechanismList1.ErrorReport = "Wrong number of columns for " & myExtension & " file type."
                        MechanismList1.FatalError = True
                    End If
                Case 2  'Complex
                    resultMatrix.DataType = myExtension
                Case 3
                    resultMatrix.DataType = myExtension
                    If (resultMatrix.NCols <> 3) Then
                        MechanismList1.ErrorReport = "Wrong number of columns for " & myExtension & " file type."
                        MechanismList1.FatalError = True
                    End If
                Case 4
                    resultMatrix.DataType = myExtension
                    If (resultMatrix.NCols <> 9) Then
                        MechanismList1.ErrorReport = "Wrong number of columns for " & myExtension & " file type."
                        MechanismList1.FatalError = True
                    End If
                Case 5
                    resultMatrix.DataType = myExtension
                    If (resultMatrix.NCols <> 19) Then
                        MechanismList1.ErrorReport = "Wrong number of columns for " & myExtension & " file type."
                        MechanismList1.FatalError = True
                    End If
                Case 6
                    resultMatrix.DataType = myExtension
                    If (resultMatrix.NCols <> 33) Then
                        MechanismList1.ErrorReport = "Wrong number of columns for " & myExtension & " file type."
                        MechanismList1.FatalError = True
                    End If
                Case 7
                    resultMatrix.DataType = myExtension
                    If (resultMatrix.NCols <> 3) Then
                        MechanismList1.ErrorReport = "Wrong number of columns for " & myExtension & " file type."
                        MechanismList1.FatalError = True
                    End If
                Case 8
                    resultMatrix.DataType = myExtension
                    If (resultMatrix.NCols <> 17) Then
                        MechanismList1.ErrorReport = "Wrong number of columns for " & myExtension & " file type."
                        MechanismList1.FatalError = True
                    End If
                Case 9
                    resultMatrix.DataType = myExtension
                    If (resultMatrix.NCols <> 37) Then
                        MechanismList1.ErrorReport = "Wrong number of columns for " & myExtension & " file type."
                        MechanismList1.FatalError = True
                    End If
                Case 10
                    resultMatrix.DataType = myExtension
                    If (resultMatrix.NCols <> 65) Then
                        MechanismList1.ErrorReport = "Wrong number of columns for " & myExtension & " file type."
                        MechanismList1.FatalError = True
                    End If
            End Select

            ' Converts the assembled RealMatrix into the Object array that every getRealMatrix
            ' returns.
            Return ToArray(resultMatrix)

        End Function

    End Class

    ''' <summary>
    ''' Computes an efficiency value for each row from calorimeter voltages, a correction factor and
    ''' a quadratic k(e) profile. The result has the same rows and first column as the first input.
    ''' </summary>
    Public Class Post_PowerEff
        Implements ICloneable
        ' A shallow copy: the copies share the host session (MATLAB) and the file names found on the first run.
        Public Function Clone() As Object Implements ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function

        ''' <summary>
        ''' -1 holds until setPullDownSelections supplies values.
        ''' </summary>
        Private myPullDownSelection1 As Integer = -1
        Private myPullDownSelection2 As Integer = -1
        Private myPullDownSelection3 As Integer = -1

        Private myTextBoxContents As String = ""

        Private myNoiseMechanismName As String = ""

        Private myMechanismList2 As MechanismList

        Private myFirstPass As Boolean = True


        ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return False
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
            Set(ByVal Vals As String)
                myTextBoxContents = Vals
            End Set
        End Property

        ''' <summary>
        ''' One flag per pull-down, and all three are False.
        ''' </summary>
        ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Return {False, False, False}
            End Get
        End Property

        ''' <summary>
        ''' The position of each name is the MechValues index that getRealMatrix reads. The first
        ''' two entries are read as matrices and the last four as single values.
        ''' </summary>
        ReadOnly Property getNameList() As String()

            Get
                Dim FileVariables() As String = {"VbiasON/OFF VpileON/OFF (.complex)", _
                                                 "Calorimeter correction factor g (.complex)", _
                                                 "Nominal thermopile voltage (V, .parameter)", _
                                                 "Value of k at nominal thermopile voltage (J/V, .parameter)", _
                                                 "Slope of k at nominal thermopile voltage (J/V^2, .parameter)", _
                                                 "Quadratic coefficient of k at nominal thermopile voltage (J/V^3, .parameter)"}
                Return FileVariables
            End Get
        End Property

        ReadOnly Property SetFileExtensions() As String()
            Get
                Dim ExtList() As String = {".meas", ".complex", _
                                           ".parameter", ".sumofparameters"}
                Return ExtList
            End Get
        End Property

        ''' <summary>
        ''' Nothing here means this processor offers no pull-down list.
        ''' </summary>
        ReadOnly Property getPullDownList1() As String()
            Get
                Return Nothing
            End Get
        End Property

        ReadOnly Property getPullDownList2() As String()
            Get
                Return Nothing
            End Get
        End Property

        ReadOnly Property getPullDownList3() As String()
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Vals must hold at least three elements, or the third assignment throws
        ''' IndexOutOfRangeException.
        ''' </summary>
        WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal Vals As Integer())
                myPullDownSelection1 = Vals(0)
                myPullDownSelection2 = Vals(1)
                myPullDownSelection3 = Vals(2)
            End Set
        End Property

        ReadOnly Property getDescription() As String()
            Get
                Return {"This post processor calculates efficiency from calorimeter measurements and g.", _
                        vbNullString, _
                        "The default frequency list is determined from the voltage measurements passed as the first parameter. Here the real parts correspond to the on voltages and the imaginary parts (i.e. 5 columns total).", _
                        vbNullString, _
                        "Written by Alex Morgan."}
            End Get
        End Property

        ReadOnly Property getResultExtension() As String
            Get
                Return ".complex"
            End Get
        End Property

        ReadOnly Property getTitle() As String
            Get
                Return "Calculate the efficiency of a power meter from g"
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
        ''' For each row, calPwr is column 2 divided by column 3, and e is column 4. k(e) = k0 +
        ''' k1(e−e0) + k2(e−e0)², and thermopilePwr = e / k(e). The efficiency is g·(1−calPwr²) /
        ''' (thermopilePwr/pileOff − calPwr²), where g is column 2 of the second input. Example: k0
        ''' = 2 and e = e0 = 1 give thermopilePwr = 0.5. With pileOff = 0.4 the ratio is 1.25. With
        ''' calPwr = 0.5 and g = 1 the result is 0.75 / (1.25 − 0.25) = 0.75.
        ''' </summary>
        Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As Complex_Number_Class.MechanismList, ByVal MultipleModelInput() As Object) As Object()
            Dim RawData As RealMatrix = MechValues(0).getSParams(MechanismList1)
            ' This matrix is indexed by the same row i as RawData, so it needs at least as many
            ' rows.
            Dim VpileOnOff As RealMatrix = MechValues(1).getSParams(MechanismList1)
            Dim e0 As Double = MechValues(2).MechanismValue(MechanismList1)
            Dim k0 As Double = MechValues(3).MechanismValue(MechanismList1)
            Dim k1 As Double = MechValues(4).MechanismValue(MechanismList1)
            Dim k2 As Double = MechValues(5).MechanismValue(MechanismList1)

            ' Only columns 1 and 2 are written below. Column 3 keeps whatever the constructor put
            ' there.
            Dim AverageMatrix As New RealMatrix(RawData.NRows, 3, ".complex")
            AverageMatrix.Vector(1) = RawData.Vector(1)

            Dim calPwr As Double
            Dim thermopilePwr As Double
            Dim pileOff As Double
            Dim eff As Double


            For i As Integer = 1 To RawData.NRows
                calPwr = RawData.Element(i, 2) / RawData.Element(i, 3)
                ' Uses Double arithmetic, so a k(e) of zero gives Infinity or NaN instead of an
                ' exception.
                thermopilePwr = RawData.Element(i, 4) / (k0 + k1 * (RawData.Element(i, 4) - e0) + k2 * (RawData.Element(i, 4) - e0) ^ 2)
                pileOff = RawData.Element(i, 5)
                ' When thermopilePwr/pileOff equals calPwr², the denominator is zero and the
                ' result is Infinity or NaN.
                eff = VpileOnOff.Element(i, 2) * (1 - calPwr * calPwr) / (thermopilePwr / pileOff - calPwr * calPwr)
                AverageMatrix.Element(i, 2) = eff
            Next

            Return ToArray(AverageMatrix)
        End Function
    End Class

    ''' <summary>
    ''' Adds reading-proportional and range-proportional terms to each multimeter reading. Clone
    ''' gives a shallow copy.
    ''' </summary>
    <Serializable()> Public Class Post_VoltmeterUncertainties
        Implements ICloneable
        Private myPullDownSelection1 As Integer = -1
        Private myPullDownSelection2 As Integer = -1
        Private myPullDownSelection3 As Integer = -1
        Private myTextBoxContents As String = ""

        Public Function Clone() As Object Implements ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function

        ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return False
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
            Set(ByVal Vals As String)
                myTextBoxContents = Vals
            End Set
        End Property

        ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Return {False, False, False}
            End Get
        End Property

        ''' <summary>
        ''' The order of the names matches the MechValues indices 0 to 3 read in getRealMatrix.
        ''' Index 0 is read as a matrix and the other three as single values.
        ''' </summary>
        ReadOnly Property getNameList() As String()

            Get
                Dim FileVariables() As String = {"Reading from multimeter: reading (.complex)", _
                                                 "Multimeter range: range (.parameter)", _
                                                 "Uncertainty scaling of reading: uReading (.parameter)", _
                                                 "Uncertainty scaling of range: uRange (.parameter)"}

                Return FileVariables
            End Get
        End Property

        ReadOnly Property SetFileExtensions() As String()
            Get
                Dim ExtList() As String = {".meas", ".complex", _
                                           ".parameter", ".sumofparameters", _
                                           ".voltage"}
                Return ExtList
            End Get
        End Property

        ReadOnly Property getPullDownList1() As String()
            Get
                Return Nothing
            End Get
        End Property

        ReadOnly Property getPullDownList2() As String()
            Get
                Return Nothing
            End Get
        End Property

        ReadOnly Property getPullDownList3() As String()
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Needs at least three elements, as in the other processors.
        ''' </summary>
        WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal Vals As Integer())
                myPullDownSelection1 = Vals(0)
                myPullDownSelection2 = Vals(1)
                myPullDownSelection3 = Vals(2)
            End Set
        End Property

        ReadOnly Property getDescription() As String()
            Get
                Return {"This post processor adds uncertainties to raw voltmeter measurements: measWithUncert = (1+uReading)*reading + uRange*range. This follows the form of the uncertainties from the manual of a Keysight 34420A voltmeter. Such an arrangement may apply to other multimeter instruments.", _
                        vbNullString, _
                        "Measurands can be voltage, current, and resistance. The default frequency list is determined from the measurements passed as the first data field.", _
                        vbNullString, _
                        "Written by Alex Morgan and Chris Parker."}
            End Get
        End Property

        ReadOnly Property getResultExtension() As String
            Get
                Return ".complex"
            End Get
        End Property

        ReadOnly Property getTitle() As String
            Get
                Return "Add uncertainties to multimeter measurements"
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
        ''' Each row becomes (1 + uReading)·reading + uRange·range. Example: reading 1.0, uReading
        ''' 0.0001, range 10 and uRange 0.00002 give 1.0001 + 0.0002 = 1.0003.
        ''' </summary>
        Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As Complex_Number_Class.MechanismList, ByVal MultipleModelInput() As Object) As Object()
            Dim ReadingsRaw As RealMatrix = MechValues(0).getSParams(MechanismList1)
            Dim myRange As Double = MechValues(1).MechanismValue(MechanismList1)
            Dim uReading As Double = MechValues(2).MechanismValue(MechanismList1)
            Dim uRange As Double = MechValues(3).MechanismValue(MechanismList1)
            ' Column 3 of the output is never written. The first column of the readings is copied
            ' unchanged.
            Dim ReadingUncert As New RealMatrix(ReadingsRaw.NRows, 3, ".complex")
            ReadingUncert.Vector(1) = ReadingsRaw.Vector(1)
            For n = 1 To ReadingsRaw.NRows
                ReadingUncert.Element(n, 2) = (1 + uReading) * ReadingsRaw.Element(n, 2) + uRange * myRange
            Next
            Return ToArray(ReadingUncert)
        End Function
    End Class

    ''' <summary>
    ''' Fits k = k0 + k1(e−e0) + k2(e−e0)² to measured data. The output rows hold e0, k0, k1 and k2,
    ''' which is the order in which Post_PowerEff takes its four single-value inputs.
    ''' </summary>
    <Serializable()> Public Class Post_FitThermopileResponse
        Implements ICloneable
        Private myPullDownSelection1 As Integer = -1
        Private myPullDownSelection2 As Integer = -1
        Private myPullDownSelection3 As Integer = -1
        Private myTextBoxContents As String = ""

        Public Function Clone() As Object Implements ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function

        ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return False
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
            Set(ByVal Vals As String)
                myTextBoxContents = Vals
            End Set
        End Property

        ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Return {False, False, False}
            End Get
        End Property

        ''' <summary>
        ''' Inputs are read by position: V, R, e and e0 are MechValues 0 to 3, and all four are read
        ''' as matrices.
        ''' </summary>
        ReadOnly Property getNameList() As String()

            Get
                Dim FileVariables() As String = {"Voltage (V, .meas or .voltage)", _
                                                 "Resistance (R, .meas or .voltage)", _
                                                 "Thermopile output voltage e (e, .meas or .complex)", _
                                                 "Thermopile output voltage zero offset e0 (V, .meas or .voltage)"}

                Return FileVariables
            End Get
        End Property

        ReadOnly Property SetFileExtensions() As String()
            Get
                Dim ExtList() As String = {".meas", ".complex", _
                                           ".parameter", ".sumofparameters", _
                                           ".voltage"}
                Return ExtList
            End Get
        End Property

        ReadOnly Property getPullDownList1() As String()
            Get
                Return Nothing
            End Get
        End Property

        ReadOnly Property getPullDownList2() As String()
            Get
                Return Nothing
            End Get
        End Property

        ReadOnly Property getPullDownList3() As String()
            Get
                Return Nothing
            End Get
        End Property

        WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal Vals As Integer())
                myPullDownSelection1 = Vals(0)
                myPullDownSelection2 = Vals(1)
                myPullDownSelection3 = Vals(2)
            End Set
        End Property

        ReadOnly Property getDescription() As String()
            Get
                Return {"This post processor calculates a quadtratic thermopile response profile given voltage, resistance, and thermopile voltage. The purpose is to account for the nonlinearity of the thermopile response.", _
                        vbNullString, _
                        "Find k0, k1, k2 such that k = k0 + k1*(e-e0) + k2*(e-e0) given k = (e-e0)/(V^2/R).", _
                        vbNullString, _
                        "Experiments designed to monitor the thermopile output voltage while varying the DC power applied to a thermistor mount. This is frequency independent response so the first column of the data is irrelevant.", _
                        vbNullString, _
                        "Written by Alex Morgan And Chris Parker And Jordan Lee."}
            End Get
        End Property

        ReadOnly Property getResultExtension() As String
            Get
                Return ".complex"
            End Get
        End Property

        ReadOnly Property getTitle() As String
            Get
                Return "Learn thermopile response profile from voltage, resistance, and thermopile voltage"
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
        ''' Builds the target k for each row, builds a three-column design matrix [1, e−e0,
        ''' (e−e0)²], and lets LinearFit fill the coefficients. It then packs e0 and the three
        ''' fitted coefficients into a 4-row result whose first column numbers the rows 1 to 4.
        ''' </summary>
        Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As Complex_Number_Class.MechanismList, ByVal MultipleModelInput() As Object) As Object()
            Dim MeasuredV As RealMatrix = MechValues(0).getSParams(MechanismList1)
            Dim MeasuredR As RealMatrix = MechValues(1).getSParams(MechanismList1)
            Dim MeasuredE As RealMatrix = MechValues(2).getSParams(MechanismList1)
            Dim MeasuredE0 As RealMatrix = MechValues(3).getSParams(MechanismList1)
            Dim thermopileResponse As New RealMatrix(4, 3, ".complex")
            ' All four inputs are indexed by the row count of the voltage input, so each must have
            ' at least that many rows.
            Dim thermopile As New ComplexMatrix(MeasuredV.NRows, 1)
            'Thermopile Response
            For n = 1 To MeasuredV.NRows
                ' k = (e−e0)/(V²/R). Example: V = 2 and R = 4 give 1 W, and e − e0 = 0.05 then
                ' gives k = 0.05. A zero voltage gives a zero divisor.
                thermopile.Element(n, 1) = (MeasuredE.Element(n, 2) - MeasuredE0.Element(n, 2)) / (MeasuredV.Element(n, 2) * MeasuredV.Element(n, 2) / MeasuredR.Element(n, 2))
            Next
            'Independent Variables
            Dim independentVs As New ComplexMatrix(MeasuredV.NRows, 3)
            For n = 1 To MeasuredV.NRows
                ' A constant 1 in column 1 makes the first fitted coefficient the intercept k0.
                independentVs.Element(n, 1) = 1
                independentVs.Element(n, 2) = MeasuredE.Element(n, 2) - MeasuredE0.Element(n, 2)
                independentVs.Element(n, 3) = (MeasuredE.Element(n, 2) - MeasuredE0.Element(n, 2)) ^ 2
            Next
            'Thermopile Fit
            Dim PopCoefficients As New ComplexMatrix(4, 1)
            ' LinearFit writes into PopCoefficients. Only rows 1 to 3 are read afterwards, in the
            ' order of the design-matrix columns.
            LinearFit(PopCoefficients, thermopile, independentVs)
            'Population Information
            thermopileResponse.Element(1, 1) = 1
            ' e0 is taken from the first row only. The response is treated as independent of
            ' frequency, so the other rows of e0 do not enter the output.
            thermopileResponse.Element(1, 2) = MeasuredE0.Element(1, 2)
            For n = 2 To 4
                thermopileResponse.Element(n, 1) = n
                ' Row n holds coefficient n−1 (k0, k1, k2 for n = 2, 3, 4). Only the real part is
                ' kept, because the fit works on a ComplexMatrix.
                thermopileResponse.Element(n, 2) = PopCoefficients.Element(n - 1, 1).Re
            Next
            Return ToArray(thermopileResponse)
        End Function
    End Class

    <Serializable()> Partial Public Class Post_PowerFromThermopileFit
        Implements System.ICloneable
        Private myMechanismList2 As MechanismList
    End Class

#End Region

#End Region

End Module
