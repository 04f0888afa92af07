Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports Microsoft.Win32
Imports Agilent.SA.Vsa
Imports Agilent.SA.Vsa.SpecAn
Imports Agilent.SA.Vsa.VectorSignalAnalysis
Imports Agilent.SA.Vsa.BasicDemodulation
Imports Agilent.SA.Vsa.GeneralPurpose
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO
Imports Complex_Number_Class

Partial Public Module PostProcessorModule

Partial Public Class Post_PowerFromThermopileFit
        Implements ICloneable

        ' Declare the local variables that will save the current state of pulldown and textbox entries
        ' Set them to an Int32 value of -1 to indicate no entry has been made
        Private myPullDownSelection1 As Int32 = -1
        Private myPullDownSelection2 As Int32 = -1
        Private myPullDownSelection3 As Int32 = -1
        Private myTextBoxContents As String = ""
        ' Declare that noise mechanism that will be used by this code
        Private myNoiseMechanismName As String = ""
        Private myFirstPass As Boolean = True

        ''' <summary>
        ''' Deep copy by serializing to memory and reading back, so the clone shares no field
        ''' objects with this instance. Every field, and the type itself, must be serializable or
        ''' Serialize throws.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim memStream As New MemoryStream()
            Dim binFormatter As New BinaryFormatter()
            binFormatter.Serialize(memStream, Me)
            memStream.Seek(0, SeekOrigin.Begin)
            Return binFormatter.Deserialize(memStream)
        End Function

        ' Specify this if pulldown 1,2, or 3 is changed.  Generally used to reset a value if it is changed
        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                ' No pulldown change resets any stored value.
                Return {False, False, False}
            End Get
        End Property

        ' This string array sets the name used for the Names of the Data Requested fields on the form
        Public ReadOnly Property getNameList() As String()
            Get
                ' The order of these names is the order of MechValues in getRealMatrix: index 0 is
                ' the thermopile voltage and index 1 is the fit coefficients.
                Return {"Thermopile output voltage e (V, .meas, .complex)", _
                "Thermopile response fit coefficients (e0, k0, k1, k2) (.meas)"}
            End Get
        End Property

        ' This string array sets the type of file name and extension that will be displayed 
        ' when selecting the Data Requested files
        Public ReadOnly Property SetFileExtensions() As String()
            Get
                Return {".meas", _
                    ".complex", _
                    ".parameter", _
                    ".sumofparameters", _
                    ".voltage"}
            End Get
        End Property

        ' Set values here only if you want a pull down menu to appear. They will appear in order 1,2 then 3.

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

        ''' <summary>
        ''' The array must hold at least three elements, one per pulldown, or indexing throws. A
        ''' value of -1 means no entry was made.
        ''' </summary>
        Public WriteOnly Property setPullDownSelections() As Int32()
            Set(value As Int32())
                myPullDownSelection1 = value(0)
                myPullDownSelection2 = value(1)
                myPullDownSelection3 = value(2)
            End Set
        End Property

        ' Sets the description for the post-processor class, displayed only when the class is selected
        Public ReadOnly Property getDescription() As String()
            Get
                Return {"This post processor calculates power from thermopile measurement and thermopile response fit", Nothing, _
            "Given e and the values fromt the profile calculate k = k0 + k1*(e-e0)+k2*(e-e0)^2 " & _
            "and then power = (e-e0)/k.", Nothing, _
            "The default frequency list is determined from the measurements passed as the " & _
            "first parameter.", Nothing, _
            "Written by Alex Morgan and Chris Taylor."}
            End Get
        End Property

        Public ReadOnly Property getResultExtension() As String
            Get
                Return (".power")
            End Get
        End Property

        'Sets the name of the class that will appear in the drop down list of classes
        Public ReadOnly Property getTitle() As String
            Get
                Dim sTitle As String
                sTitle = "Calculate power from thermopile voltage and quadratic thermopile response profile"
                Return sTitle
            End Get
        End Property

        ' This property allows you to specify which conditions your post processor will work with.
        ' This list corresponds to the condition names list that is filtered.
        ' Return Nothing if you want to handle all measurements.
        Public ReadOnly Property setConditionLocations() As Int32()
            Get
                Return Nothing
            End Get
        End Property

        ' This property allows you to specify a list of condition names used to filter the measurements
        ' that will be passed to the pocess subroutine.
        ' Return Nothing if you want to handle all measurements.
        Public ReadOnly Property setConditionNameList() As String()
            Get
                Return Nothing
            End Get
        End Property

        ' This property allows you to specify the frequency list on which your code will operate.  
        ' Return Nothing if you want to pass the frequency list from the first measurement.
        ' Return 0 (zero) if you want to use all frequencies.
        ' Otherwise use the template left(), right() and myMatrix.subMatrix (startRow, startCol, numRows, numCols) to customize the setFrequencyList 
        ' that is passed to the user function
        Public ReadOnly Property setFrequencyList() As Int32
            Get
                Return 0
            End Get
        End Property

        ' This property allows you to specify the measurement time list on which your code will operate.  Currently
        ' there is no way to specify a subset of the possible time traces of the parameter of interest.
        ' Return -1 to pass all time traces.
        '  Return n to use the nth time trace of the parameter of interest 
        Public ReadOnly Property setTimeList() As Int32
            Get
                Return (-1)
            End Get
        End Property

        ' Specify the mutliple measurements that you need
        Public ReadOnly Property getMultipleMeasurements() As String
            Get
                Return ""
            End Get
        End Property

        ' This property allows you to specify whether or not you want to mutliple measurements
        ' to be passed to the post processor at one time.  If you chooose False then the multiple measurements
        ' will be passed to the post processor one at a time with RowValue>0 and MultiRowValueCounter= 1, 2, 3...
        Public ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return (False)
            End Get
        End Property

        ' Specify the description for an optional textbox that appears on the GUI
        Public ReadOnly Property getTextBoxDescription() As String
            Get
                Return ("")
            End Get
        End Property

        Public WriteOnly Property setTextBoxContents() As String
            Set(value As String)
                myTextBoxContents = value
            End Set
        End Property

        ' Get the real matrix
        Public Function getRealMatrix(ByVal MechValues As Object(), _
                   ByVal MechanismList1 As MechanismList, ByVal MultipleModelInput As Object()) As Object()

            ' Converts each thermopile voltage row into power in mW. The quadratic response
            ' coefficients are read once and used for every row.
            Dim TPOutput As RealMatrix
            Dim ThermoRespFit As RealMatrix
            Dim PowerFromTP As RealMatrix

            TPOutput = MechValues(0).getSParams(MechanismList1)
            ThermoRespFit = MechValues(1).getSParams(MechanismList1)

            ' The coefficient input is laid out by row, not by frequency: rows 1 to 4 of column 2
            ' hold e0, k0, k1 and k2. It needs at least four rows, and the same four values are
            ' applied at every frequency.
            Dim e0 As Double = ThermoRespFit.Element(1, 2)

            ' Column 1 holds frequency and column 2 holds power. Column 3 is not written by this
            ' loop.
            PowerFromTP = New RealMatrix(TPOutput.NRows, 3, ".power")
            ' Copying the frequency column from the voltage input makes the result follow the
            ' first measurement's frequency grid.
            PowerFromTP.Vector(1) = TPOutput.Vector(1)

            ' The row count comes from the voltage input, and its column 2 holds e.
            For i = 1 To TPOutput.NRows
                ' k = k0 + k1*(e-e0) + k2*(e-e0)^2. Example: e=0.002, e0=0.0005, k0=0.1, k1=0,
                ' k2=0 gives k=0.1.
                Dim k = ThermoRespFit.Element(2, 2) + ThermoRespFit.Element(3, 2) * (TPOutput.Element(i, 2) - e0) + ThermoRespFit.Element(4, 2) * (TPOutput.Element(i, 2) - e0) ^ 2
                ' k must be nonzero. When e equals e0 the power is zero. Continuing the example,
                ' (0.002-0.0005)/0.1 = 0.015 W.
                Dim P_W = (TPOutput.Element(i, 2) - e0) / k
                ' Converts watts to mW, so 0.015 W is stored as 15.
                PowerFromTP.Element(i, 2) = P_W * 1000
            Next

            With PowerFromTP
                Return ToArray(PowerFromTP)
            End With

        End Function

    End Class

    ''' <summary>
    ''' Bolometric DC-substitution power, computed from the meter voltages with and without RF and
    ''' the operating resistance.
    ''' </summary>
    <Serializable()> _
Public Class Post_DCPower
        Implements ICloneable

        ' Declare the local variables that will save the current state of pulldown and textbox entries
        ' Set them to an Int32 value of -1 to indicate no entry has been made
        Private myPullDownSelection1 As Int32 = -1
        Private myPullDownSelection2 As Int32 = -1
        Private myPullDownSelection3 As Int32 = -1
        Private myTextBoxContents As String = ""
        ' Declare that noise mechanism that will be used by this code
        Private myNoiseMechanismName As String = ""
        Private myMechanismList2 As MechanismList
        Private myFirstPass As Boolean = True

        ''' <summary>
        ''' Same deep copy by serialization, so myMechanismList2 must also be serializable.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim memStream As New MemoryStream()
            Dim binFormatter As New BinaryFormatter()
            binFormatter.Serialize(memStream, Me)
            memStream.Seek(0, SeekOrigin.Begin)
            Return binFormatter.Deserialize(memStream)
        End Function

        ' Specify this if pulldown 1,2, or 3 is changed.  Generally used to reset a value if it is changed
        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Return {False, False, False}
            End Get
        End Property

        ' This string array sets the name used for the Names of the Data Requested fields on the form
        Public ReadOnly Property getNameList() As String()
            Get
                ' The order matches MechValues: 0 is V_off, 1 is V_on, 2 is R_0.
                Return {"Power meter's output voltage with no RF, V_off (V, .voltage or .meas)", _
                "Power meter's output voltage with RF, V_on (V, .voltage or .meas)", _
                "DC operating resistance of the bolometer, R_0 (Ohms, .voltage or .meas)"}
            End Get
        End Property

        ' This string array sets the type of file name and extension that will be displayed 
        ' when selecting the Data Requested files
        Public ReadOnly Property SetFileExtensions() As String()
            Get
                Return {".meas", _
                    ".complex", _
                    ".parameter", _
                    ".sumofparameters", _
                    ".voltage"}
            End Get
        End Property

        ' Set values here only if you want a pull down menu to appear. They will appear in order 1,2 then 3.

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

        ''' <summary>
        ''' Needs three elements. This class stores the selections but has no pulldown lists.
        ''' </summary>
        Public WriteOnly Property setPullDownSelections() As Int32()
            Set(value As Int32())
                myPullDownSelection1 = value(0)
                myPullDownSelection2 = value(1)
                myPullDownSelection3 = value(2)
            End Set
        End Property

        ' Sets the description for the post-processor class, displayed only when the class is selected
        Public ReadOnly Property getDescription() As String()
            Get
                Return {"This post processor calculates the RF substitued DC power from a power meter's voltage with and without RF using an operating resistance.", Nothing, _
                "Power = (V_off^2 - V_on^2)/R_0. Or can be used for DC power dissipation with V_on=0", Nothing, _
                "The default frequency list is determined from the measurements passed as the " & _
            "first parameter.", Nothing, _
            "Written by Alex Morgan and Chris Taylor."}
            End Get
        End Property

        Public ReadOnly Property getResultExtension() As String
            Get
                Return (".power")
            End Get
        End Property

        'Sets the name of the class that will appear in the drop down list of classes
        Public ReadOnly Property getTitle() As String
            Get
                Dim sTitle As String
                sTitle = "Calculate DC substituted RF (bolometric) power"
                Return sTitle
            End Get
        End Property

        ' This property allows you to specify which conditions your post processor will work with.
        ' This list corresponds to the condition names list that is filtered.
        ' Return Nothing if you want to handle all measurements.
        Public ReadOnly Property setConditionLocations() As Int32()
            Get
                Return Nothing
            End Get
        End Property

        ' This property allows you to specify a list of condition names used to filter the measurements
        ' that will be passed to the pocess subroutine.
        ' Return Nothing if you want to handle all measurements.
        Public ReadOnly Property setConditionNameList() As String()
            Get
                Return Nothing
            End Get
        End Property

        ' This property allows you to specify the frequency list on which your code will operate.  
        ' Return Nothing if you want to pass the frequency list from the first measurement.
        ' Return 0 (zero) if you want to use all frequencies.
        ' Otherwise use the template left(), right() and myMatrix.subMatrix (startRow, startCol, numRows, numCols) to customize the setFrequencyList 
        ' that is passed to the user function
        Public ReadOnly Property setFrequencyList() As Int32
            Get
                Return 0
            End Get
        End Property

        ' This property allows you to specify the measurement time list on which your code will operate.  Currently
        ' there is no way to specify a subset of the possible time traces of the parameter of interest.
        ' Return -1 to pass all time traces.
        '  Return n to use the nth time trace of the parameter of interest 
        Public ReadOnly Property setTimeList() As Int32
            Get
                Return (-1)
            End Get
        End Property

        ' Specify the mutliple measurements that you need
        Public ReadOnly Property getMultipleMeasurements() As String
            Get
                Return ""
            End Get
        End Property

        ' This property allows you to specify whether or not you want to mutliple measurements
        ' to be passed to the post processor at one time.  If you chooose False then the multiple measurements
        ' will be passed to the post processor one at a time with RowValue>0 and MultiRowValueCounter= 1, 2, 3...
        Public ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return (False)
            End Get
        End Property

        ' Specify the description for an optional textbox that appears on the GUI
        Public ReadOnly Property getTextBoxDescription() As String
            Get
                Return ("")
            End Get
        End Property

        Public WriteOnly Property setTextBoxContents() As String
            Set(value As String)
                myTextBoxContents = value
            End Set
        End Property

        ' Get the real matrix
        Public Function getRealMatrix(ByVal MechValues As Object(), _
                   ByVal MechanismList1 As MechanismList, ByVal MultipleModelInput As Object()) As Object()

            ' Computes P = (V_off^2 - V_on^2)/R_0 row by row and returns it in mW.
            Dim V_off As RealMatrix
            Dim V_on As RealMatrix
            Dim R_dc As RealMatrix
            Dim DCPower As RealMatrix

            V_off = MechValues(0).getSParams(MechanismList1)
            V_on = MechValues(1).getSParams(MechanismList1)
            R_dc = MechValues(2).getSParams(MechanismList1)

            ' Column 1 holds frequency, copied from V_off, and column 2 holds power.
            DCPower = New RealMatrix(V_off.NRows, 3, ".power")
            DCPower.Vector(1) = V_off.Vector(1)

            ' The loop runs over the rows of V_off. V_on and R_0 are read at the same row index,
            ' so they need at least as many rows in the same frequency order.
            For i = 1 To V_off.NRows
                ' Example: V_off=2 V, V_on=1.9 V, R_0=200 Ohm gives (4-3.61)/200 = 0.00195 W. R_0
                ' must be nonzero. V_on above V_off gives a negative power, and V_on=0 gives plain
                ' DC dissipation V_off^2/R_0.
                Dim P_W = (V_off.Element(i, 2) ^ 2 - V_on.Element(i, 2) ^ 2) / R_dc.Element(i, 2)
                ' Watts to mW, so 0.00195 W is stored as 1.95.
                DCPower.Element(i, 2) = P_W * 1000
            Next

            With DCPower
                Return ToArray(DCPower)
            End With

        End Function

    End Class

    ''' <summary>
    ''' Equivalent reflection coefficient of a coupler, taken from one three-port S-parameter set.
    ''' The test port is chosen with pulldown 1.
    ''' </summary>
    <Serializable()> _
Public Class Post_GammaGE
        Implements ICloneable

        ' Declare the local variables that will save the current state of pulldown and textbox entries
        ' Set them to an Int32 value of -1 to indicate no entry has been made
        Private myPullDownSelection1 As Int32 = -1
        Private myPullDownSelection2 As Int32 = -1
        Private myPullDownSelection3 As Int32 = -1
        Private myTextBoxContents As String = ""
        ' Declare that noise mechanism that will be used by this code
        Private myNoiseMechanismName As String = ""
        Private myMechanismList2 As MechanismList
        Private myFirstPass As Boolean = True

        ''' <summary>
        ''' Same deep copy by serialization. The stored pulldown selection travels with the clone.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim memStream As New MemoryStream()
            Dim binFormatter As New BinaryFormatter()
            binFormatter.Serialize(memStream, Me)
            memStream.Seek(0, SeekOrigin.Begin)
            Return binFormatter.Deserialize(memStream)
        End Function

        ' Specify this if pulldown 1,2, or 3 is changed.  Generally used to reset a value if it is changed
        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Return {False, False, False}
            End Get
        End Property

        ' This string array sets the name used for the Names of the Data Requested fields on the form
        Public ReadOnly Property getNameList() As String()
            Get
                ' A single input: the three-port S-parameters, read as MechValues(0).
                Return {"Three port scattering parameters (V, .s3p)"}
            End Get
        End Property

        ' This string array sets the type of file name and extension that will be displayed 
        ' when selecting the Data Requested files
        Public ReadOnly Property SetFileExtensions() As String()
            Get
                Return {".meas", _
                    ".complex", _
                    ".parameter", _
                    ".sumofparameters", _
                    ".s1p", _
                    ".s3p"}
            End Get
        End Property

        ' Set values here only if you want a pull down menu to appear. They will appear in order 1,2 then 3.

        Public ReadOnly Property getPullDownList1() As String()
            Get
                ' Selection index 0, 1 or 2 becomes test port K1 = 1, 2 or 3 in getRealMatrix.
                Return {"Test Port on Port 1", "Test Port on Port 2", "Test Port on Port 3"}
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
        ''' Only value(0) is used by this class. It must be 0 to 2 before getRealMatrix runs,
        ''' because it picks the port indices.
        ''' </summary>
        Public WriteOnly Property setPullDownSelections() As Int32()
            Set(value As Int32())
                myPullDownSelection1 = value(0)
                myPullDownSelection2 = value(1)
                myPullDownSelection3 = value(2)
            End Set
        End Property

        ' Sets the description for the post-processor class, displayed only when the class is selected
        Public ReadOnly Property getDescription() As String()
            Get
                Return {"This post processor calculates the equivalent coupler reflection coefficient (Gamma_GE) from its 3-port scattering parameters.", Nothing, _
            "The default frequency list is determined from the measurements passed as the " & _
            "first parameter.", Nothing, _
            "Written by Alex Morgan and Chris Taylor"}
            End Get
        End Property

        Public ReadOnly Property getResultExtension() As String
            Get
                ' The result is one-port: column 2 holds the real part and column 3 the imaginary
                ' part of Gamma_GE.
                Return (".s1p")
            End Get
        End Property

        'Sets the name of the class that will appear in the drop down list of classes
        Public ReadOnly Property getTitle() As String
            Get
                Dim sTitle As String
                sTitle = "Calculate Gamma_GE - the equivalent coupler reflection coefficient using measurements of 3-port S-parameters"
                Return sTitle
            End Get
        End Property

        ' This property allows you to specify which conditions your post processor will work with.
        ' This list corresponds to the condition names list that is filtered.
        ' Return Nothing if you want to handle all measurements.
        Public ReadOnly Property setConditionLocations() As Int32()
            Get
                Return Nothing
            End Get
        End Property

        ' This property allows you to specify a list of condition names used to filter the measurements
        ' that will be passed to the pocess subroutine.
        ' Return Nothing if you want to handle all measurements.
        Public ReadOnly Property setConditionNameList() As String()
            Get
                Return Nothing
            End Get
        End Property

        ' This property allows you to specify the frequency list on which your code will operate.  
        ' Return Nothing if you want to pass the frequency list from the first measurement.
        ' Return 0 (zero) if you want to use all frequencies.
        ' Otherwise use the template left(), right() and myMatrix.subMatrix (startRow, startCol, numRows, numCols) to customize the setFrequencyList 
        ' that is passed to the user function
        Public ReadOnly Property setFrequencyList() As Int32
            Get
                Return 0
            End Get
        End Property

        ' This property allows you to specify the measurement time list on which your code will operate.  Currently
        ' there is no way to specify a subset of the possible time traces of the parameter of interest.
        ' Return -1 to pass all time traces.
        '  Return n to use the nth time trace of the parameter of interest 
        Public ReadOnly Property setTimeList() As Int32
            Get
                Return (-1)
            End Get
        End Property

        ' Specify the mutliple measurements that you need
        Public ReadOnly Property getMultipleMeasurements() As String
            Get
                Return ""
            End Get
        End Property

        ' This property allows you to specify whether or not you want to mutliple measurements
        ' to be passed to the post processor at one time.  If you chooose False then the multiple measurements
        ' will be passed to the post processor one at a time with RowValue>0 and MultiRowValueCounter= 1, 2, 3...
        Public ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return (False)
            End Get
        End Property

        ' Specify the description for an optional textbox that appears on the GUI
        Public ReadOnly Property getTextBoxDescription() As String
            Get
                Return ("")
            End Get
        End Property

        Public WriteOnly Property setTextBoxContents() As String
            Set(value As String)
                myTextBoxContents = value
            End Set
        End Property

        ' Get the real matrix
        Public Function getRealMatrix(ByVal MechValues As Object(), _
                   ByVal MechanismList1 As MechanismList, ByVal MultipleModelInput As Object()) As Object()
            ' Computes Gamma_GE = S11 - S21*S31/S32 at each frequency, with ports renumbered so
            ' the chosen test port acts as port 1.
            Dim TripleWaveParams As RealMatrix
            Dim GammaGE As RealMatrix

            TripleWaveParams = MechValues(0).getSParams(MechanismList1)

            ' Column 1 is frequency, copied from the S-parameter input.
            GammaGE = New RealMatrix(TripleWaveParams.NRows, 3, ".s1p")
            GammaGE.Vector(1) = TripleWaveParams.Vector(1)

            ' K1 is the test port. K2 and K3 are the other two ports in cyclic order.
            Dim K1, K2, K3 As Integer
            ' Selection 0 gives (K1,K2,K3) = (1,2,3), selection 1 gives (2,3,1), and selection 2
            ' gives (3,1,2). For selection 1: K2 = (2 Mod 3)+1 = 3 and K3 = (3 Mod 3)+1 = 1.
            K1 = myPullDownSelection1 + 1
            K2 = (myPullDownSelection1 + 1) Mod 3 + 1
            K3 = (myPullDownSelection1 + 2) Mod 3 + 1

            For i = 1 To TripleWaveParams.NRows

                ' The 3x3 S-matrix at this frequency row, indexed from 1.
                Dim SMatrix As ComplexMatrix = TripleWaveParams.SMatrix(i)

                Dim S11, S21, S31, S32, GammaGE_Current As Complex

                ' After renumbering, S11 is the reflection at the test port.
                S11 = SMatrix.Element(K1, K1)
                ' Each transmission term averages the two directions of a port pair, which treats
                ' the coupler as reciprocal. Swapping the element order would change nothing, but
                ' swapping K2 and K3 would.
                S21 = (SMatrix.Element(K1, K2) + SMatrix.Element(K2, K1)) / 2
                S31 = (SMatrix.Element(K3, K1) + SMatrix.Element(K1, K3)) / 2
                S32 = (SMatrix.Element(K2, K3) + SMatrix.Element(K3, K2)) / 2
                ' S32 must be nonzero, since it is the divisor.
                GammaGE_Current = S11 - S21 * S31 / S32

                ' The real and imaginary parts go to columns 2 and 3, matching the .s1p result
                ' layout.
                GammaGE.Element(i, 2) = GammaGE_Current.Re
                GammaGE.Element(i, 3) = GammaGE_Current.Im

            Next

            With GammaGE
                Return ToArray(GammaGE)
            End With
        End Function

    End Class

    ''' <summary>
    ''' Available power from a calibrated wave parameter, scaled by the effective efficiency of the
    ''' sensor.
    ''' </summary>
    <Serializable()> _
Public Class Post_IncidentPowerWaveParameter
        Implements ICloneable

        ' Declare the local variables that will save the current state of pulldown and textbox entries
        ' Set them to an Int32 value of -1 to indicate no entry has been made
        Private myPullDownSelection1 As Int32 = -1
        Private myPullDownSelection2 As Int32 = -1
        Private myPullDownSelection3 As Int32 = -1
        Private myTextBoxContents As String = ""
        ' Declare that noise mechanism that will be used by this code
        Private myNoiseMechanismName As String = ""
        Private myMechanismList2 As MechanismList
        Private myFirstPass As Boolean = True

        ''' <summary>
        ''' Same deep copy by serialization as the other post processors.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim memStream As New MemoryStream()
            Dim binFormatter As New BinaryFormatter()
            binFormatter.Serialize(memStream, Me)
            memStream.Seek(0, SeekOrigin.Begin)
            Return binFormatter.Deserialize(memStream)
        End Function

        ' Specify this if pulldown 1,2, or 3 is changed.  Generally used to reset a value if it is changed
        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Return {False, False, False}
            End Get
        End Property

        ' This string array sets the name used for the Names of the Data Requested fields on the form
        Public ReadOnly Property getNameList() As String()
            Get
                ' The order matches MechValues: 0 is the wave parameter, 1 is the efficiency.
                Return {"Wave parameter at the reference plance (V, .w1p)", _
                "Effective efficiency of the sensor used for power calibration, eff (.complex)"}
            End Get
        End Property

        ' This string array sets the type of file name and extension that will be displayed 
        ' when selecting the Data Requested files
        Public ReadOnly Property SetFileExtensions() As String()
            Get
                Return {".meas", _
                    ".complex", _
                    ".parameter", _
                    ".sumofparameters", _
                    ".power", _
                    ".w1p"}
            End Get
        End Property

        ' Set values here only if you want a pull down menu to appear. They will appear in order 1,2 then 3.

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

        ''' <summary>
        ''' Needs three elements. No pulldown is used here.
        ''' </summary>
        Public WriteOnly Property setPullDownSelections() As Int32()
            Set(value As Int32())
                myPullDownSelection1 = value(0)
                myPullDownSelection2 = value(1)
                myPullDownSelection3 = value(2)
            End Set
        End Property

        ' Sets the description for the post-processor class, displayed only when the class is selected
        Public ReadOnly Property getDescription() As String()
            Get
                Return {"This post processor calculates the available power from the calibrated wave parameter.", Nothing, _
            "The default frequency list is determined from the measurements passed as the " & _
            "first parameter.", Nothing, _
            "Written by Alex Morgan and Chris Taylor"}
            End Get
        End Property

        Public ReadOnly Property getResultExtension() As String
            Get
                Return (".complex")
            End Get
        End Property

        'Sets the name of the class that will appear in the drop down list of classes
        Public ReadOnly Property getTitle() As String
            Get
                Dim sTitle As String
                sTitle = "Calculate the available power from the calibrated wave parameter"
                Return sTitle
            End Get
        End Property

        ' This property allows you to specify which conditions your post processor will work with.
        ' This list corresponds to the condition names list that is filtered.
        ' Return Nothing if you want to handle all measurements.
        Public ReadOnly Property setConditionLocations() As Int32()
            Get
                Return Nothing
            End Get
        End Property

        ' This property allows you to specify a list of condition names used to filter the measurements
        ' that will be passed to the pocess subroutine.
        ' Return Nothing if you want to handle all measurements.
        Public ReadOnly Property setConditionNameList() As String()
            Get
                Return Nothing
            End Get
        End Property

        ' This property allows you to specify the frequency list on which your code will operate.  
        ' Return Nothing if you want to pass the frequency list from the first measurement.
        ' Return 0 (zero) if you want to use all frequencies.
        ' Otherwise use the template left(), right() and myMatrix.subMatrix (startRow, startCol, numRows, numCols) to customize the setFrequencyList 
        ' that is passed to the user function
        Public ReadOnly Property setFrequencyList() As Int32
            Get
                Return 0
            End Get
        End Property

        ' This property allows you to specify the measurement time list on which your code will operate.  Currently
        ' there is no way to specify a subset of the possible time traces of the parameter of interest.
        ' Return -1 to pass all time traces.
        '  Return n to use the nth time trace of the parameter of interest 
        Public ReadOnly Property setTimeList() As Int32
            Get
                Return (-1)
            End Get
        End Property

        ' Specify the mutliple measurements that you need
        Public ReadOnly Property getMultipleMeasurements() As String
            Get
                Return ""
            End Get
        End Property

        ' This property allows you to specify whether or not you want to mutliple measurements
        ' to be passed to the post processor at one time.  If you chooose False then the multiple measurements
        ' will be passed to the post processor one at a time with RowValue>0 and MultiRowValueCounter= 1, 2, 3...
        Public ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return (False)
            End Get
        End Property

        ' Specify the description for an optional textbox that appears on the GUI
        Public ReadOnly Property getTextBoxDescription() As String
            Get
                Return ("")
            End Get
        End Property

        Public WriteOnly Property setTextBoxContents() As String
            Set(value As String)
                myTextBoxContents = value
            End Set
        End Property

        ' Get the real matrix
        Public Function getRealMatrix(ByVal MechValues As Object(), _
                   ByVal MechanismList1 As MechanismList, ByVal MultipleModelInput As Object()) As Object()
            ' For each row, power = eff * |a|^2 * 10. The result has one real value per frequency.
            Dim WaveParam As RealMatrix
            Dim Eff As RealMatrix

            WaveParam = MechValues(0).getSParams(MechanismList1)
            Eff = MechValues(1).getSParams(MechanismList1)

            Dim PIW As RealMatrix
            ' Column 1 is frequency, copied from the wave parameter, and column 2 is power. Column
            ' 3 is not written.
            PIW = New RealMatrix(WaveParam.NRows, 3, ".power")
            PIW.Vector(1) = WaveParam.Vector(1)

            ' The row count comes from the wave parameter. The efficiency is read at the same row,
            ' so it needs as many rows in the same frequency order.
            For i = 1 To WaveParam.NRows

                Dim A As Complex

                ' The complex wave a is read from columns 4 and 5 of the wave parameter row, as
                ' real and imaginary parts.
                A = toComplex(WaveParam.Element(i, 4), WaveParam.Element(i, 5))

                Dim PXW As Double

                ' Only column 2 of the efficiency, its real part, is used. Example: eff=0.95,
                ' |a|=0.1 gives 0.95*0.01*10 = 0.095.
                PXW = Eff.Element(i, 2) * (Abs(A) ^ 2) * 10

                PIW.Element(i, 2) = PXW

            Next

            With PIW
                Return ToArray(PIW)
            End With
        End Function

    End Class

    <Serializable()> _
Partial Public Class Post_WaveguideIntrinsicCorrection
        Implements ICloneable

        ' Declare the local variables that will save the current state of pulldown and textbox entries
        ' Set them to an Int32 value of -1 to indicate no entry has been made
        Private myPullDownSelection1 As Int32 = -1
        Private myPullDownSelection2 As Int32 = -1
        Private myPullDownSelection3 As Int32 = -1
        Private myTextBoxContents As String = ""
        ' Declare that noise mechanism that will be used by this code
        Private myNoiseMechanismName As String = ""
        Private myMechanismList2 As MechanismList
        Private myFirstPass As Boolean = True

        ''' <summary>
        ''' Same deep copy by serialization. Field types must be serializable.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim memStream As New MemoryStream()
            Dim binFormatter As New BinaryFormatter()
            binFormatter.Serialize(memStream, Me)
            memStream.Seek(0, SeekOrigin.Begin)
            Return binFormatter.Deserialize(memStream)
        End Function

        ' Specify this if pulldown 1,2, or 3 is changed.  Generally used to reset a value if it is changed
        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Return {False, False, False}
            End Get
        End Property

        ' This string array sets the name used for the Names of the Data Requested fields on the form
        Public ReadOnly Property getNameList() As String()
            Get
                ' Four inputs in this order: P_rfon, P_rfoff and P_IFS in mW, then Gamma_FS as a
                ' one-port reflection coefficient.
                Return {"Power dissipation in TM, TIS and FS calculated from thermopile reading with foil short attached, P_rfon (mW, .power)", _
                "Power dissipation in TM calculated from interpolated thermopile reading, P_rfoff (mW, .power)", _
                    "Power incident on the flush short, P_IFS (mW, .power)", _
                    "Reflection coefficient of the calorimeter terminated with flush short, Gamma_FS (.s1p)"}
            End Get
        End Property

        ' This string array sets the type of file name and extension that will be displayed 
        ' when selecting the Data Requested files
        Public ReadOnly Property SetFileExtensions() As String()
            Get
                Return {".meas", _
                    ".complex", _
                    ".parameter", _
                    ".sumofparameters", _
                    ".s1p", _
                    ".power"}
            End Get
        End Property

        ' Set values here only if you want a pull down menu to appear. They will appear in order 1,2 then 3.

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

        ''' <summary>
        ''' Needs three elements. No pulldown is used by this class.
        ''' </summary>
        Public WriteOnly Property setPullDownSelections() As Int32()
            Set(value As Int32())
                myPullDownSelection1 = value(0)
                myPullDownSelection2 = value(1)
                myPullDownSelection3 = value(2)
            End Set
        End Property

        ' Sets the description for the post-processor class, displayed only when the class is selected
        Public ReadOnly Property getDescription() As String()
            Get
                Return {"This post processor calculates the waveguide intrinsic correction factor for the microcalorimeter-bolometer mount calibration.", Nothing, _
            "The default frequency list is determined from the measurements passed as the " & _
            "first parameter.", Nothing, _
            "Written by Alex Morgan and Chris Taylor"}
            End Get
        End Property

        Public ReadOnly Property getResultExtension() As String
            Get
                Return (".complex")
            End Get
        End Property

        'Sets the name of the class that will appear in the drop down list of classes
        Public ReadOnly Property getTitle() As String
            Get
                Dim sTitle As String
                sTitle = "Calculate the waveguide intrinsic correction factor for the microcalorimeter-bolometer mount calibration"
                Return sTitle
            End Get
        End Property

        ' This property allows you to specify which conditions your post processor will work with.
        ' This list corresponds to the condition names list that is filtered.
        ' Return Nothing if you want to handle all measurements.
        Public ReadOnly Property setConditionLocations() As Int32()
            Get
                Return Nothing
            End Get
        End Property

        ' This property allows you to specify a list of condition names used to filter the measurements
        ' that will be passed to the pocess subroutine.
        ' Return Nothing if you want to handle all measurements.
        Public ReadOnly Property setConditionNameList() As String()
            Get
                Return Nothing
            End Get
        End Property

        ' This property allows you to specify the frequency list on which your code will operate.  
        ' Return Nothing if you want to pass the frequency list from the first measurement.
        ' Return 0 (zero) if you want to use all frequencies.
        ' Otherwise use the template left(), right() and myMatrix.subMatrix (startRow, startCol, numRows, numCols) to customize the setFrequencyList 
        ' that is passed to the user function
        Public ReadOnly Property setFrequencyList() As Int32
            Get
                Return 0
            End Get
        End Property

        ' This property allows you to specify the measurement time list on which your code will operate.  Currently
        ' there is no way to specify a subset of the possible time traces of the parameter of interest.
        ' Return -1 to pass all time traces.
        '  Return n to use the nth time trace of the parameter of interest 
        Public ReadOnly Property setTimeList() As Int32
            Get
                Return (-1)
            End Get
        End Property

        ' Specify the mutliple measurements that you need
        Public ReadOnly Property getMultipleMeasurements() As String
            Get
                Return ""
            End Get
        End Property

        ' This property allows you to specify whether or not you want to mutliple measurements
        ' to be passed to the post processor at one time.  If you chooose False then the multiple measurements
        ' will be passed to the post processor one at a time with RowValue>0 and MultiRowValueCounter= 1, 2, 3...
        Public ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return (False)
            End Get
        End Property

        ' Specify the description for an optional textbox that appears on the GUI
        Public ReadOnly Property getTextBoxDescription() As String
            Get
                Return ("")
            End Get
        End Property

        Public WriteOnly Property setTextBoxContents() As String
            Set(value As String)
                myTextBoxContents = value
            End Set
        End Property

    End Class

End Module
