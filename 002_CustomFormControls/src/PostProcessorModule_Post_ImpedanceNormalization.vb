' Converts two-port S-parameters between a per-frequency characteristic impedance, read from an
' input file, and a fixed reference impedance of 50 Ω, free-space or twice free-space. The three
' pull-downs choose which ports to transform, the direction of the transform and the reference
' impedance. getRealMatrix checks the shapes of both inputs and works out the impedance ratios at
' each frequency. It builds two adapter matrices with ModelModule.SParams_Impedance and cascades
' them around the measured S-matrix. The result keeps the input frequency grid and is returned as
' .s2p data.
Imports System.Math
Imports Agilent.SA.Vsa
Imports Agilent.SA.Vsa.SequenceCall
Imports Agilent.SA.Vsa.VariableControl
Imports Agilent.SA.Vsa.FunctionDef
Imports Microsoft.VisualBasic

Partial Public Module PostProcessorModule

    <Serializable()> Public Class Post_ImpedanceNormalization
        Implements System.ICloneable

        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function

        ''' <summary>
        ''' A value of -1 means setPullDownSelections has not been called yet. getRealMatrix treats
        ''' -1 the same as 0 in every Select Case, so the first entry of each pull-down list acts as
        ''' the default.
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
                Return 0
            End Get
        End Property

        Public ReadOnly Property setTimeList() As Integer
            Get
                Return -1
            End Get
        End Property

        ''' <summary>
        ''' This label names the data that getRealMatrix reads from MultipleModelInput(0) as the
        ''' S-parameters to transform.
        ''' </summary>
        Public ReadOnly Property getMultipleMeasurements() As String
            Get
                Return "S-parameters to be impedance transformed"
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

        ''' <summary>
        ''' The single input here is read in getRealMatrix as MechValues(0). Its column 2 is used as
        ''' the real part and column 3 as the imaginary part of the impedance.
        ''' </summary>
        Public ReadOnly Property getNameList() As String()
            Get
                Return {"Characteristic impedance (.meas, .complex)"}
            End Get
        End Property

        Public ReadOnly Property SetFileExtensions() As String()
            Get
                SetFileExtensions = {".meas", ".meas_archive", ".complex", ".s2p"}
            End Get
        End Property

        ''' <summary>
        ''' Indices 0, 1 and 2 here match Case 0, 1 and 2 of myPullDownSelection1 in getRealMatrix:
        ''' both ports, port 1 only, port 2 only.
        ''' </summary>
        Public ReadOnly Property getPullDownList1() As String()
            Get
                Return {"Transform impedance of entire two-port", "Apply impedance transform to port 1 only", "Apply impedance transform to port 2 only"}
            End Get
        End Property
        Public ReadOnly Property getPullDownList2() As String()
            Get
                Return {"Transform from char. impedance to ref. impedance", "Transform from ref. impedance to char. impedance"}
            End Get
        End Property
        ''' <summary>
        ''' Indices 0, 1 and 2 give Zref values of 50, 376.73031 and 753.46062 Ω in getRealMatrix.
        ''' </summary>
        Public ReadOnly Property getPullDownList3() As String()
            Get
                Return {"50 Ohm reference impedance", "Free-space reference impedance (376.73031 Ohm)", "Twice free-space reference impedance"}
            End Get
        End Property
        ''' <summary>
        ''' Expects at least three elements. A shorter array throws before all three fields are set.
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
                Return {"This post processor transforms the impedance of two-port scattering parameters from the user-specified characteristic impedance to a fixed impedance, or vice versa.", Nothing, "You can apply the transformation to the entire two port, or to just one of the ports.", Nothing, "You might use this if you have data corrected to the characteristic impedance (which you also know), and you want your data corrected to 50 Ohms. One might also use this post processor to estimate the error boxes corrected to the (known) characteristic impedance, given error boxes corrected to 50 Ohms. This is particularly usefull if you want to feed Statistical an estimate of the error boxes.", Nothing, "Written by Pat Morgan."}
            End Get
        End Property

        Public ReadOnly Property getResultExtension() As String
            Get
                Return ".s2p"
            End Get
        End Property

        Public ReadOnly Property getTitle() As String
            Get
                Dim title As String
                title = "Impedance-normalize measurements"
                getTitle = title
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

        ''' <summary>
        ''' Returns the transformed S-parameters as an object array built by toArray. If either
        ''' input has the wrong shape, it instead sets ErrorReport and returns the untransformed
        ''' S-parameters.
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As Complex_Number_Class.MechanismList, ByVal MultipleModelInput() As Object) As Object()
            Dim ZmeasData As New Complex_Number_Class.RealMatrix(MechanismList1.FrequencyList.NRows, 3, ".complex")
            ' The late-bound getSParams result must be a RealMatrix, or DirectCast throws
            ' InvalidCastException. The matrix allocated on the previous line is replaced here.
            ZmeasData = DirectCast(MechValues(0).getSParams(MechanismList1), Complex_Number_Class.RealMatrix)
            Dim MeasuredDataBeforeCorrection As Complex_Number_Class.RealMatrix = DirectCast(MultipleModelInput(0).getSParams(MechanismList1), Complex_Number_Class.RealMatrix)

            ' The impedance needs three columns (frequency, real, imaginary). The S-parameters
            ' need nine columns (frequency plus real and imaginary parts of S11, S21, S12, S22 as
            ' SMatrix lays them out). Both checks must pass before any row is indexed.
            If ZmeasData.NCols <> 3 Then
                MechanismList1.ErrorReport = "The impedance does not have three columns."
                Return toArray(MeasuredDataBeforeCorrection)
            ElseIf MeasuredDataBeforeCorrection.NCols <> 9 Then
                MechanismList1.ErrorReport = "The data to impedance transform was not a 2x2 scattering-parameter matrix"
                Return toArray(MeasuredDataBeforeCorrection)
            End If
            Dim CorrectedDataVNA As New Complex_Number_Class.RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            Dim Zref As Double = 0.0
            ' Only -1, 0, 1 and 2 assign a reference. Any other value leaves Zref at 0.0.
            Select Case myPullDownSelection3
                Case -1, 0
                    Zref = 50.0
                Case 1
                    Zref = 376.73031
                Case 2
                    Zref = 753.46062
            End Select
            ' Column 1 is copied from the frequency list. The loop then fills the other eight
            ' columns one row at a time through SMatrix.
            CorrectedDataVNA.Vector(1) = MechanismList1.FrequencyList
            Dim Ztoref As New Complex_Number_Class.Complex(0, 0)
            Dim Zfromref As New Complex_Number_Class.Complex(0, 0)
            Dim Stoleftadapter As New Complex_Number_Class.ComplexMatrix(2, 2)
            Dim Storightadapter As New Complex_Number_Class.ComplexMatrix(2, 2)
            Dim Smeas As New Complex_Number_Class.ComplexMatrix(2, 2)
            Dim SVNA As New Complex_Number_Class.ComplexMatrix(2, 2)

            ' The row count comes from FrequencyList, so ZmeasData and
            ' MeasuredDataBeforeCorrection must each have at least that many rows.
            For n = 1 To CorrectedDataVNA.NRows
                ' Ztoref and Zfromref are reciprocal ratios. For example, Z = 100 + 0j with Zref =
                ' 50 gives Ztoref = 2 and Zfromref = 0.5.
                Ztoref = Complex_Number_Class.modComplexFunctions.toComplex(ZmeasData.Element(n, 2), ZmeasData.Element(n, 3)) / Zref
                Zfromref = Zref / Complex_Number_Class.modComplexFunctions.toComplex(ZmeasData.Element(n, 2), ZmeasData.Element(n, 3))
                ' Selection 1 swaps the two ratios, which reverses the direction of the transform.
                ' The adapters are rebuilt on every row because Z changes with frequency.
                Select Case myPullDownSelection2
                    Case -1, 0
                        'Impedance normalization.  The idea here is to replace an adapter terminated in Zref with one terminated in the (non-complex) conjugate of the characteristic impedance.
                        'Adapter of length d terminated with Ztoref.  Impedance (not s params) has the form:  (ZtoRef*Abs(exp(...))+Exp(Arg(exp(..)))/(Abs(exp(...))+Exp(Arg(exp(..)))= 
                        Stoleftadapter = ModelModule.SParams_Impedance(Ztoref)
                        'Adapter of length d terminated with Zfromref.  Impedance (not s params) has the form:  (ZfromRef*Abs(exp(...))+Exp(Arg(exp(..)))/(Abs(exp(...))+Exp(Arg(exp(..)))= 
                        Storightadapter = ModelModule.SParams_Impedance(Zfromref)
                    Case 1
                        Stoleftadapter = ModelModule.SParams_Impedance(Zfromref)
                        Storightadapter = ModelModule.SParams_Impedance(Ztoref)
                End Select
                ' Takes the 2×2 complex S-matrix for row n.
                Smeas = MeasuredDataBeforeCorrection.SMatrix(n)
                ' With the both-ports choice, the measured matrix is cascaded first with the right
                ' adapter and the left adapter is then cascaded in front. The port-1 and port-2
                ' choices each use a single adapter on that side only.
                Select Case myPullDownSelection1
                    Case -1, 0
                        SVNA = Complex_Number_Class.modComplexFunctions.CascadeSParams(Stoleftadapter, Complex_Number_Class.modComplexFunctions.CascadeSParams(Smeas, Storightadapter))
                    Case 1
                        SVNA = Complex_Number_Class.modComplexFunctions.CascadeSParams(Stoleftadapter, Smeas)
                    Case 2
                        SVNA = Complex_Number_Class.modComplexFunctions.CascadeSParams(Smeas, Storightadapter)
                End Select
                ' Writing the 2×2 result back fills columns 2 to 9 of row n and leaves the
                ' frequency in column 1 untouched.
                CorrectedDataVNA.SMatrix(n) = SVNA
            Next
            Return toArray(CorrectedDataVNA)
        End Function

    End Class
End Module
