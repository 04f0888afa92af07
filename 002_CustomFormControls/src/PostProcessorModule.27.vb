' Converts four measurement tables, each holding a magnitude column and a phase column plus
' weighted correction columns, into one complex two-port table, and describes the settings of a
' related power translator. getRealMatrix reads each measurement from MechValues along with the
' six scalar weights that follow it. It combines the weighted columns into a magnitude and a phase
' in degrees, then writes the result as a real and imaginary column pair of one nine-column output
' matrix. The first pull-down selection decides whether the second and third magnitudes are read
' as decibel values. Post_TranslateNISTpower stores user choices through its write-only
' properties, returns fixed name, extension and description lists, and copies itself through a
' binary serialization round trip.
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.InteropServices
Imports Agilent.SA.Vsa
Imports Complex_Number_Class

Partial Public Module PostProcessorModule
    Partial Public Class Post_TranslateTwoPortNISTsparams
        Implements ICloneable

        ''' <summary>
        ''' MechValues is read at indexes 0 to 27: a measurement at 0, 7, 14 and 21, each followed
        ''' by its six weights. At the first wrong column count the method stops, sets the message
        ''' and the fatal flag on MechanismList1, and returns that input table instead of the
        ''' output.
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As MechanismList, MultipleModelInput() As Object) As Object()
            Dim InputMeasurement As RealMatrix
            Dim OutputMeasurement As RealMatrix
            Dim PELSALIO_Param1 As Double
            Dim PELSALIO_Param2 As Double
            Dim PELSALIO_Param3 As Double
            Dim PELSALIO_Param4 As Double
            Dim PELSALIO_Param5 As Double
            Dim PELSALIO_Param6 As Double
            Dim PELSALIO_Magnitude As RealMatrix
            Dim PELSALIO_Phase As RealMatrix
            Const pi As Double = Math.PI

            ' Exactly 11 columns are required because columns 2 to 5 and 7 to 10 are read by
            ' index, and column 1 of the first input is copied as the output's first column.
            InputMeasurement = MechValues(0).getSParams(MechanismList1)
            If InputMeasurement.NCols <> 11 Then
                MechanismList1.ErrorReport = "The number of columns in the input PELSALIO measurement must be 11."
                MechanismList1.FatalError = True
                Return ToArray(InputMeasurement)
            End If

            Dim FrequencyList As RealMatrix
            FrequencyList = MechanismList1.FrequencyList
            ' One row per frequency-list entry and nine columns: column 1 from the first input,
            ' then real and imaginary pairs in columns 2-3, 4-5, 6-7 and 8-9, in the order of the
            ' four inputs.
            OutputMeasurement = New RealMatrix(FrequencyList.NRows, 9, ".s2p")
            OutputMeasurement.Vector(1) = InputMeasurement.Vector(1)

            PELSALIO_Param1 = MechValues(1).MechanismValue(MechanismList1)
            PELSALIO_Param2 = MechValues(2).MechanismValue(MechanismList1)
            PELSALIO_Param3 = MechValues(3).MechanismValue(MechanismList1)
            PELSALIO_Param4 = MechValues(4).MechanismValue(MechanismList1)
            PELSALIO_Param5 = MechValues(5).MechanismValue(MechanismList1)
            PELSALIO_Param6 = MechValues(6).MechanismValue(MechanismList1)

            PELSALIO_Magnitude = New RealMatrix(InputMeasurement.NRows, 1, "")
            ' Magnitude is column 2 plus each weight times its correction column. For example,
            ' with column 2 at 0.5, Param1 at 1, column 3 at 0.01 and Params 2 and 3 at zero, the
            ' result is 0.51.
            PELSALIO_Magnitude = InputMeasurement.Vector(2) + PELSALIO_Param1 * InputMeasurement.Vector(3) + PELSALIO_Param2 * InputMeasurement.Vector(4) + PELSALIO_Param3 * InputMeasurement.Vector(5)
            PELSALIO_Phase = New RealMatrix(InputMeasurement.NRows, 1, "")
            ' Phase columns are summed in degrees and scaled by pi/180 for Cos and Sin, so a sum
            ' of 90 becomes pi/2.
            PELSALIO_Phase = (pi / 180) * (InputMeasurement.Vector(7) + PELSALIO_Param4 * InputMeasurement.Vector(8) + PELSALIO_Param5 * InputMeasurement.Vector(9) + PELSALIO_Param6 * InputMeasurement.Vector(10))
            For r = 1 To InputMeasurement.NRows
                ' Polar to rectangular conversion: a magnitude of 0.51 at pi/2 gives a real part
                ' of about 0 in the even column and an imaginary part of 0.51 in the odd column
                ' after it.
                OutputMeasurement.Element(r, 2) = PELSALIO_Magnitude.Element(r, 1) * Math.Cos(PELSALIO_Phase.Element(r, 1))
                OutputMeasurement.Element(r, 3) = PELSALIO_Magnitude.Element(r, 1) * Math.Sin(PELSALIO_Phase.Element(r, 1))
            Next

            ' The second measurement uses weights 8 to 13, the same column check and formula, and
            ' fills columns 4 and 5.
            InputMeasurement = MechValues(7).getSParams(MechanismList1)
            If InputMeasurement.NCols <> 11 Then
                MechanismList1.ErrorReport = "The number of columns in the input PELSALIO measurement must be 11."
                MechanismList1.FatalError = True
                Return ToArray(InputMeasurement)
            End If
            PELSALIO_Param1 = MechValues(8).MechanismValue(MechanismList1)
            PELSALIO_Param2 = MechValues(9).MechanismValue(MechanismList1)
            PELSALIO_Param3 = MechValues(10).MechanismValue(MechanismList1)
            PELSALIO_Param4 = MechValues(11).MechanismValue(MechanismList1)
            PELSALIO_Param5 = MechValues(12).MechanismValue(MechanismList1)
            PELSALIO_Param6 = MechValues(13).MechanismValue(MechanismList1)
            PELSALIO_Magnitude = InputMeasurement.Vector(2) + PELSALIO_Param1 * InputMeasurement.Vector(3) + PELSALIO_Param2 * InputMeasurement.Vector(4) + PELSALIO_Param3 * InputMeasurement.Vector(5)
            PELSALIO_Phase = (pi / 180) * (InputMeasurement.Vector(7) + PELSALIO_Param4 * InputMeasurement.Vector(8) + PELSALIO_Param5 * InputMeasurement.Vector(9) + PELSALIO_Param6 * InputMeasurement.Vector(10))
            ' Only the second and third inputs honour this selection. The combined magnitude is
            ' taken as a dB figure and turned into a linear amplitude by 10^(-M/20), so 20 becomes
            ' 0.1 and 0 becomes 1. Because of the sign flip, any positive entry gives a value
            ' below one.
            If myPullDownSelection1 = 1 Then
                For r = 1 To InputMeasurement.NRows
                    PELSALIO_Magnitude.Element(r, 1) = 10 ^ (-PELSALIO_Magnitude.Element(r, 1) / 20)
                Next
            End If
            For r = 1 To InputMeasurement.NRows
                OutputMeasurement.Element(r, 4) = PELSALIO_Magnitude.Element(r, 1) * Math.Cos(PELSALIO_Phase.Element(r, 1))
                OutputMeasurement.Element(r, 5) = PELSALIO_Magnitude.Element(r, 1) * Math.Sin(PELSALIO_Phase.Element(r, 1))
            Next

            ' The third measurement uses weights 15 to 20 and fills columns 6 and 7. The same dB
            ' rule applies as for the second measurement.
            InputMeasurement = MechValues(14).getSParams(MechanismList1)
            If InputMeasurement.NCols <> 11 Then
                MechanismList1.ErrorReport = "The number of columns in the input PELSALIO measurement must be 11."
                MechanismList1.FatalError = True
                Return ToArray(InputMeasurement)
            End If
            PELSALIO_Param1 = MechValues(15).MechanismValue(MechanismList1)
            PELSALIO_Param2 = MechValues(16).MechanismValue(MechanismList1)
            PELSALIO_Param3 = MechValues(17).MechanismValue(MechanismList1)
            PELSALIO_Param4 = MechValues(18).MechanismValue(MechanismList1)
            PELSALIO_Param5 = MechValues(19).MechanismValue(MechanismList1)
            PELSALIO_Param6 = MechValues(20).MechanismValue(MechanismList1)
            PELSALIO_Magnitude = InputMeasurement.Vector(2) + PELSALIO_Param1 * InputMeasurement.Vector(3) + PELSALIO_Param2 * InputMeasurement.Vector(4) + PELSALIO_Param3 * InputMeasurement.Vector(5)
            PELSALIO_Phase = (pi / 180) * (InputMeasurement.Vector(7) + PELSALIO_Param4 * InputMeasurement.Vector(8) + PELSALIO_Param5 * InputMeasurement.Vector(9) + PELSALIO_Param6 * InputMeasurement.Vector(10))
            If myPullDownSelection1 = 1 Then
                For r = 1 To InputMeasurement.NRows
                    PELSALIO_Magnitude.Element(r, 1) = 10 ^ (-PELSALIO_Magnitude.Element(r, 1) / 20)
                Next
            End If
            For r = 1 To InputMeasurement.NRows
                OutputMeasurement.Element(r, 6) = PELSALIO_Magnitude.Element(r, 1) * Math.Cos(PELSALIO_Phase.Element(r, 1))
                OutputMeasurement.Element(r, 7) = PELSALIO_Magnitude.Element(r, 1) * Math.Sin(PELSALIO_Phase.Element(r, 1))
            Next

            ' The fourth measurement uses weights 22 to 27 and fills columns 8 and 9. Like the
            ' first, its magnitude is never converted from dB.
            InputMeasurement = MechValues(21).getSParams(MechanismList1)
            If InputMeasurement.NCols <> 11 Then
                MechanismList1.ErrorReport = "The number of columns in the input PELSALIO measurement must be 11."
                MechanismList1.FatalError = True
                Return ToArray(InputMeasurement)
            End If
            PELSALIO_Param1 = MechValues(22).MechanismValue(MechanismList1)
            PELSALIO_Param2 = MechValues(23).MechanismValue(MechanismList1)
            PELSALIO_Param3 = MechValues(24).MechanismValue(MechanismList1)
            PELSALIO_Param4 = MechValues(25).MechanismValue(MechanismList1)
            PELSALIO_Param5 = MechValues(26).MechanismValue(MechanismList1)
            PELSALIO_Param6 = MechValues(27).MechanismValue(MechanismList1)
            PELSALIO_Magnitude = InputMeasurement.Vector(2) + PELSALIO_Param1 * InputMeasurement.Vector(3) + PELSALIO_Param2 * InputMeasurement.Vector(4) + PELSALIO_Param3 * InputMeasurement.Vector(5)
            PELSALIO_Phase = (pi / 180) * (InputMeasurement.Vector(7) + PELSALIO_Param4 * InputMeasurement.Vector(8) + PELSALIO_Param5 * InputMeasurement.Vector(9) + PELSALIO_Param6 * InputMeasurement.Vector(10))
            For r = 1 To InputMeasurement.NRows
                OutputMeasurement.Element(r, 8) = PELSALIO_Magnitude.Element(r, 1) * Math.Cos(PELSALIO_Phase.Element(r, 1))
                OutputMeasurement.Element(r, 9) = PELSALIO_Magnitude.Element(r, 1) * Math.Sin(PELSALIO_Phase.Element(r, 1))
            Next

            ' Reached only when all four inputs had 11 columns.
            Return ToArray(OutputMeasurement)
        End Function

    End Class


    <Serializable()> Partial Public Class Post_TranslateNISTpower
        Implements ICloneable


        ''' <summary>
        ''' Each selection holds -1 from the constructor until setPullDownSelections stores the
        ''' chosen indexes.
        ''' </summary>
        Private myPullDownSelection1 As Integer
        Private myPullDownSelection2 As Integer
        Private myPullDownSelection3 As Integer

        ''' <summary>
        ''' Set only through setTextBoxContents, and starts as an empty string.
        ''' </summary>
        Private myTextBoxContents As String

        ''' <summary>
        ''' Returns an independent deep copy rather than a shared reference, so changing the clone's
        ''' selections leaves this instance untouched.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            ' All the top level objects are cloned.
            'NOTE:  This only works when binary serialization is enabled.
            '       Each property must be appropriately labeled  -> <NonSerialized()> Public Property Adapter As SACommon
            Dim stream As MemoryStream = New MemoryStream
            ' BinaryFormatter writes every serializable field of Me into the memory stream. The
            ' Serializable attribute on this class allows that, and a field whose type cannot be
            ' serialized makes Serialize throw.
            Dim formatter As BinaryFormatter = New BinaryFormatter
            formatter.Serialize(stream, Me)
            ' The stream is rewound to its start, otherwise Deserialize would begin reading at the
            ' end of the written data and fail.
            stream.Seek(0, SeekOrigin.Begin)
            Return formatter.Deserialize(stream)
        End Function

        Public Sub New()
            myPullDownSelection1 = -1
            myPullDownSelection2 = -1
            myPullDownSelection3 = -1
            myTextBoxContents = ""
        End Sub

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

        ''' <summary>
        ''' One flag per pull-down in the order of getPullDownList1 to 3, and every flag is False,
        ''' so no selection change asks for a reset.
        ''' </summary>
        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Return {False, False, False}
            End Get
        End Property

        Public ReadOnly Property getNameList() As String()
            Get
                ' Two entries, returned as a new array on each read.
                Return {"Power measurement in PELSALIO format (.complex)",
                "Normalized distribution"}
            End Get
        End Property

        Public ReadOnly Property SetFileExtensions() As String()
            Get
                ' Five extensions offered for input files, distinct from the single extension
                ' returned by getResultExtension.
                Return {".complex", ".meas", ".parameter", ".meas_archive", ".sumofparameters_archive"}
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
                ' Only the first pull-down has choices: index 0 is the incident option and index 1
                ' the emanating option. The chosen index arrives in myPullDownSelection1.
                Return {"Incident power put in a", "Eminating power put in b"}
            End Get
        End Property

        Public ReadOnly Property getPullDownList2() As String()
            Get
                ' Nothing means this pull-down offers no entries, and the third one behaves the
                ' same way.
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property getPullDownList3() As String()
            Get
                Return Nothing
            End Get
        End Property

        Public WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal Value() As Integer)
                ' The array must hold at least three entries, otherwise reading Value(2) throws.
                ' Entries are copied by position into the three fields.
                myPullDownSelection1 = Value(0)
                myPullDownSelection2 = Value(1)
                myPullDownSelection3 = Value(2)
            End Set
        End Property

        Public ReadOnly Property getDescription() As String()
            Get
                ' Four entries, where the third is Nothing.
                Return {"This post processor creates an uncertainty-framework measurement from conventional PELSALIO wave-parameter measurements (.w1p). The input format is f[GHZ] linear power  u|power| ",
                        "The conventional PELSALIO uncertainties do not contain correlation information. Complete correlation is assumed for the uncertainty.",
                        Nothing, "Written by Jordan Reyes."}
            End Get
        End Property

        Public ReadOnly Property getResultExtension() As String
            Get
                ' This extension is reported for the produced result, regardless of which input
                ' extension was read.
                Return ".w1p"
            End Get
        End Property

    End Class

End Module
