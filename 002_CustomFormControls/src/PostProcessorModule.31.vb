' Removes pad and interconnect parasitics from 2-port S-parameter measurements and describes the
' settings of two post-processors. Post_IBM_Open_Short reads three structure tables and one
' transistor table, checks their column counts, row counts and frequency columns, then de-embeds
' each frequency row with the formula chosen by the first pull-down. It returns either corrected
' S-parameters or approximate transistor quantities. Values stored by setPullDownSelections drive
' getRealMatrix, and getResultExtension switches on the same third selection, so the reported
' extension matches the returned table. Post_Cyteto_TLineDeembed publishes its menus, input names,
' accepted extensions and description, and copies itself by binary serialization.
Imports Complex_Number_Class.modComplexFunctions
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary

Partial Public Module PostProcessorModule

    Partial Class Post_IBM_Open_Short : Implements ICloneable

        Public ReadOnly Property setFrequencyList() As Integer
            Get
                Return -2
            End Get
        End Property
        Public ReadOnly Property setTimeList() As Integer
            Get
                Return -1
            End Get
        End Property
        ''' <summary>
        ''' Index order is the first selection value used by getRealMatrix: 0 open-short, 1
        ''' pad-short-open, 2 short-open, 3 open in Y, 4 short in Z. Index 5 and any other unmatched
        ''' value fall to Case Else, which passes the transistor data through.
        ''' </summary>
        Public ReadOnly Property getPullDownList1() As String()
            Get
                Return New String() {"Open-short extraction",
                                     "Pad-short-open extraction",
                                     "Short-open extraction",
                                     "Open (Y-parameter) extraction",
                                     "Short (Z-parameter) extraction",
                                     "No extraction"
                                     }
            End Get
        End Property
        ''' <summary>
        ''' Selecting index 1 zeroes S12 and S21 of the three structure inputs in each row. The
        ''' transistor matrix keeps its cross terms.
        ''' </summary>
        Public ReadOnly Property getPullDownList2() As String()
            Get
                Return New String() {"Full extraction",
                                     "Ignore port-to-port coupling"
                                     }
            End Get
        End Property
        ''' <summary>
        ''' Index 0 yields a 9-column .s2p table and index 1 a 13-column .complex table, in both
        ''' getResultExtension and getRealMatrix.
        ''' </summary>
        Public ReadOnly Property getPullDownList3() As String()
            Get
                Return New String() {"Return scattering parameters",
                                     "Return approximate transisitor parameters"
                                     }
            End Get
        End Property
        ''' <summary>
        ''' The array must hold at least three elements, because indices 0 to 2 are read
        ''' unconditionally. A shorter array throws IndexOutOfRangeException before any later
        ''' selection is stored.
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
                Return New String() {"This post processor uses pad, open, and short measurement to remove extrisic transistor parasitics. The pad, open, short and transistor measurements should have already been corrected to a 50 ohm reference impedance.", Nothing _
                , "The post processor returns approximate values for Cgs in pF, Rin in ohms, Gds in mS, Cdg in pF, Cds in pF, and Gm in mS in a .complex file if the ""Return approximate transisitor parameters"" option is selected. These approximations are derived from Cgs~(Im(Y12)+Im(Y11))/w, Rin~Re(H11), gds~Re(Y22), cdg~-Im(Y12)/w, cds~(Im(Y22)+Im(Y21))/w, gm~Re(Y21). These are useful as metrics for evaluating the quality of the measurements.", Nothing _
                , "The approach follows L.F. Tiemeijer, R.J. Havens, A.M. Jansman, and Y. Bouttement, ""Comparison of the ""Pad-Open-Short"" and ""Open-Short-Load"" Deembedding Techniques for Accurate On-Wafer RF Characterization of High-Quality Passives,"" IEEE Trans. on Microwave Theory and Tech., vol. 53, no. 2, pp. 723-729, Feb. 2005. The module was authored by Alex Morgan."}
            End Get
        End Property
        ''' <summary>
        ''' The value -1 is handled like 0, so the .s2p result is the default until a selection is
        ''' stored.
        ''' </summary>
        Public ReadOnly Property getResultExtension() As String
            Get
                Select Case myPullDownSelection3
                    Case -1, 0
                        Return ".s2p"
                    Case Else
                        Return ".complex"
                End Select
            End Get
        End Property
        Public ReadOnly Property getTitle() As String
            Get
                Return "Extraction of extrisic transistor parasitics"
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
        ''' MechValues(0), (1) and (2) are the first, second and third structure inputs, and
        ''' MultipleModelInput(0) is the transistor. Each is called late-bound through getSParams,
        ''' which gives a RealMatrix with frequency in column 1. Problems are written to
        ''' MechanismList1.ErrorReport, and each later check overwrites an earlier message. Only a
        ''' shorter input sets FatalError and stops early.
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues As Object(), ByVal MechanismList1 As Complex_Number_Class.MechanismList, ByVal MultipleModelInput As Object()) As Object()
            Dim OSL1, OSL2, OSL3, T1 As Complex_Number_Class.RealMatrix

            OSL1 = MechValues(0).getSParams(MechanismList1)
            OSL2 = MechValues(1).getSParams(MechanismList1)
            OSL3 = MechValues(2).getSParams(MechanismList1)
            T1 = MultipleModelInput(0).getSParams(MechanismList1)

            ' Nine columns means one frequency column plus real and imaginary parts of the four
            ' 2x2 entries. A failed column check only sets ErrorReport; processing still goes on.
            If OSL1.NCols <> 9 Then
                MechanismList1.ErrorReport = "The first input to the Post Processor was not a 2x2 scattering-parameter matrix"
            End If
            If OSL2.NCols <> 9 Then
                MechanismList1.ErrorReport = "The second input to the Post Processor was not a 2x2 scattering-parameter matrix"
            End If
            If OSL3.NCols <> 9 Then
                MechanismList1.ErrorReport = "The third input to the Post Processor was not a 2x2 scattering-parameter matrix"
            End If
            If T1.NCols <> 9 Then
                MechanismList1.ErrorReport = "The transistor input to the Post Processor was not a 2x2 scattering-parameter matrix"
            End If

            ' A row mismatch alone only sets a message. When an input has more rows than the
            ' first, its extra rows are ignored, because the loop runs over OSL1.NRows.
            If OSL2.NRows <> OSL1.NRows Then
                MechanismList1.ErrorReport = "The first and second inputs to the Post Processor do not have the same number of rows"
            End If
            If OSL3.NRows <> OSL1.NRows Then
                MechanismList1.ErrorReport = "The first and third inputs to the Post Processor do not have the same number of rows"
            End If
            If T1.NRows <> OSL1.NRows Then
                MechanismList1.ErrorReport = "The transistor data input to the Post Processor does not have the same number of rows"
            End If
            ' Shorter inputs would be indexed past their last row in the loops below. The method
            ' therefore returns the unmodified transistor table and sets FatalError.
            If OSL2.NRows < OSL1.NRows OrElse OSL3.NRows < OSL1.NRows OrElse T1.NRows < OSL1.NRows Then
                MechanismList1.FatalError = True
                Return ToArray(T1)
            End If
            ' Frequencies are compared with exact Double equality in column 1. A mismatch is only
            ' reported, and every row is still de-embedded.
            Dim FrequencyOK As Boolean = True
            For i As Integer = 1 To OSL1.NRows
                If OSL1(i, 1) <> OSL2(i, 1) Then FrequencyOK = False
                If OSL1(i, 1) <> OSL3(i, 1) Then FrequencyOK = False
                If OSL1(i, 1) <> T1(i, 1) Then FrequencyOK = False
            Next
            If Not FrequencyOK Then
                MechanismList1.ErrorReport = "The frequencies in the inputs to thePost Processor do not have the same inputs"
            End If


            ' The transistor frequency column is copied. The other eight columns are written row
            ' by row through SMatrix(i).
            Dim Output_OSL As New Complex_Number_Class.RealMatrix(OSL1.NRows, 9)
            Output_OSL.Vector(1) = T1.Vector(1)
            Output_OSL.DataType = ".s2p"
            ' Column 1 holds frequency, and the six estimates go to even columns 2 through 12. The
            ' odd columns 3 through 13 are not assigned in this method.
            Dim Output_Transistor_Parameters As New Complex_Number_Class.RealMatrix(OSL1.NRows, 13)
            Output_Transistor_Parameters.Vector(1) = T1.Vector(1)
            Output_Transistor_Parameters.DataType = ".complex"

            Dim OSL1_SMatrix As New Complex_Number_Class.ComplexMatrix(2, 2)
            Dim OSL2_SMatrix As New Complex_Number_Class.ComplexMatrix(2, 2)
            Dim OSL3_SMatrix As New Complex_Number_Class.ComplexMatrix(2, 2)
            Dim T1_SMatrix As New Complex_Number_Class.ComplexMatrix(2, 2)
            ' This instance is created once and reused across rows. Case Else fills it in place
            ' with Fill, while the other cases replace it with a new result.
            Dim SE_Corrected_Transistor_SMatrix As New Complex_Number_Class.ComplexMatrix(2, 2)
            Dim SE_SHORT_SE_YMatrix As New Complex_Number_Class.ComplexMatrix(2, 2)
            Dim SE_COB_YMatrix As New Complex_Number_Class.ComplexMatrix(2, 2)
            Dim SE_PAD_x2_YMatrix As New Complex_Number_Class.ComplexMatrix(2, 2)
            Dim T1_YMatrix As New Complex_Number_Class.ComplexMatrix(2, 2)
            Dim SE_Corrected_Transistor_YMatrix As New Complex_Number_Class.ComplexMatrix(2, 2)
            Dim SE_COB_ZMatrix As New Complex_Number_Class.ComplexMatrix(2, 2)
            Dim SE_PAD_x2_ZMatrix As New Complex_Number_Class.ComplexMatrix(2, 2)
            Dim T1_ZMatrix As New Complex_Number_Class.ComplexMatrix(2, 2)
            Dim SE_Corrected_Transistor_ZMatrix As New Complex_Number_Class.ComplexMatrix(2, 2)

            For i As Integer = 1 To OSL1.NRows
                OSL1_SMatrix = OSL1.SMatrix(i)
                OSL2_SMatrix = OSL2.SMatrix(i)
                OSL3_SMatrix = OSL3.SMatrix(i)
                T1_SMatrix = T1.SMatrix(i)

                ' This runs before any conversion, so every formula below sees the decoupled
                ' structure matrices.
                If myPullDownSelection2 = 1 Then
                    OSL1_SMatrix(1, 2) = toComplex(0.0, 0.0)
                    OSL1_SMatrix(2, 1) = toComplex(0.0, 0.0)
                    OSL2_SMatrix(1, 2) = toComplex(0.0, 0.0)
                    OSL2_SMatrix(2, 1) = toComplex(0.0, 0.0)
                    OSL3_SMatrix(1, 2) = toComplex(0.0, 0.0)
                    OSL3_SMatrix(2, 1) = toComplex(0.0, 0.0)
                End If

                ' Both Y and Z of the transistor are computed in each row, whichever case uses
                ' them.
                T1_YMatrix = YFromS(T1_SMatrix)
                T1_ZMatrix = ZFromS(T1_SMatrix)
                Select Case myPullDownSelection1
                    Case -1, 0 'open-short
                        ' Here ^ -1 serves as matrix inversion. The first input's admittance is
                        ' removed from both the transistor and the second input. Each remainder is
                        ' inverted to an impedance, the second input's part is subtracted, and the
                        ' result is inverted back to an admittance.
                        SE_COB_YMatrix = YFromS(OSL1_SMatrix)
                        SE_PAD_x2_YMatrix = YFromS(OSL2_SMatrix)
                        SE_Corrected_Transistor_YMatrix = (((T1_YMatrix - SE_COB_YMatrix) ^ -1) - ((SE_PAD_x2_YMatrix - SE_COB_YMatrix) ^ -1)) ^ -1
                        SE_Corrected_Transistor_SMatrix = SFromY(SE_Corrected_Transistor_YMatrix)
                    Case 1 'pad-short-open
                        ' The third input's admittance is removed from the transistor, first and
                        ' second inputs. The transistor and first input are each reduced against
                        ' the second input, and the first input's reduced result is then
                        ' subtracted from the transistor's.
                        SE_COB_YMatrix = YFromS(OSL1_SMatrix)
                        SE_PAD_x2_YMatrix = YFromS(OSL2_SMatrix)
                        SE_SHORT_SE_YMatrix = YFromS(OSL3_SMatrix)
                        SE_Corrected_Transistor_YMatrix = (((T1_YMatrix - SE_SHORT_SE_YMatrix) ^ -1) - ((SE_PAD_x2_YMatrix - SE_SHORT_SE_YMatrix) ^ -1)) ^ -1 - (((SE_COB_YMatrix - SE_SHORT_SE_YMatrix) ^ -1) - ((SE_PAD_x2_YMatrix - SE_SHORT_SE_YMatrix) ^ -1)) ^ -1
                        SE_Corrected_Transistor_SMatrix = SFromY(SE_Corrected_Transistor_YMatrix)
                    Case 2 'short-open
                        ' The calculation runs in Z: the second input is removed from the
                        ' transistor and from the first input. The two inverted differences give
                        ' an admittance directly.
                        SE_COB_ZMatrix = ZFromS(OSL1_SMatrix)
                        SE_PAD_x2_ZMatrix = ZFromS(OSL2_SMatrix)
                        SE_Corrected_Transistor_YMatrix = ((T1_ZMatrix - SE_PAD_x2_ZMatrix) ^ -1) - ((SE_COB_ZMatrix - SE_PAD_x2_ZMatrix) ^ -1)
                        SE_Corrected_Transistor_SMatrix = SFromY(SE_Corrected_Transistor_YMatrix)
                    Case 3 'open-y
                        ' This is a plain parallel removal: the first input's admittance is
                        ' subtracted from the transistor's.
                        SE_COB_YMatrix = YFromS(OSL1_SMatrix)
                        SE_Corrected_Transistor_YMatrix = T1_YMatrix - SE_COB_YMatrix
                        SE_Corrected_Transistor_SMatrix = SFromY(SE_Corrected_Transistor_YMatrix)
                    Case 4 'short-z
                        ' This is a plain series removal of the second input in Z. Y is rebuilt
                        ' from the corrected S because the estimates below read admittances.
                        SE_PAD_x2_ZMatrix = ZFromS(OSL2_SMatrix)
                        SE_Corrected_Transistor_ZMatrix = T1_ZMatrix - SE_PAD_x2_ZMatrix
                        SE_Corrected_Transistor_SMatrix = SFromZ(SE_Corrected_Transistor_ZMatrix)
                        SE_Corrected_Transistor_YMatrix = YFromS(SE_Corrected_Transistor_SMatrix)
                    Case Else 'don't extract
                        ' Y is still derived, so the transistor estimates are produced even
                        ' without extraction.
                        SE_Corrected_Transistor_SMatrix.Fill(T1_SMatrix)
                        SE_Corrected_Transistor_YMatrix = YFromS(SE_Corrected_Transistor_SMatrix)
                End Select

                Output_OSL.SMatrix(i) = SE_Corrected_Transistor_SMatrix

                ' Column 1 is taken as GHz. For example, 1 GHz gives w = 2π·1e9 ≈ 6.283e9 rad/s.
                Dim w As Double = 2 * Math.PI * Output_Transistor_Parameters(i, 1) * 10 ^ 9

                ' The scale factors treat Y as normalized to 50 ohms: dividing by 50 and
                ' converting to pF gives 1e12/50 = 2e10. For example, Im(Y12)+Im(Y11) = 0.01 at 1
                ' GHz gives 0.01/6.283e9·2e10 ≈ 0.0318 pF.
                Output_Transistor_Parameters(i, 2) = (SE_Corrected_Transistor_YMatrix(1, 2).Im + SE_Corrected_Transistor_YMatrix(1, 1).Im) / w * 10 ^ 10 * 2 'Cgs
                ' With normalized Y11, Re(1/Y11) is in units of 50 ohms, so multiplying by 50
                ' gives ohms.
                Output_Transistor_Parameters(i, 4) = (toComplex(1, 0) / SE_Corrected_Transistor_YMatrix(1, 1)).Re * 50 'Rin*2
                ' The factor 10·2 equals 1000/50, which turns a 50-ohm-normalized conductance into
                ' mS. For example, Re(Y22) = 0.05 gives 1 mS.
                Output_Transistor_Parameters(i, 6) = (SE_Corrected_Transistor_YMatrix(2, 2)).Re * 10 * 2 'gds*2
                ' The sign makes Cdg positive when Im(Y12) is negative. It uses the same 2e10 pF
                ' scaling as Cgs.
                Output_Transistor_Parameters(i, 8) = -SE_Corrected_Transistor_YMatrix(1, 2).Im / w * 10 ^ 10 * 2 'Cdg
                Output_Transistor_Parameters(i, 10) = (SE_Corrected_Transistor_YMatrix(2, 2).Im + SE_Corrected_Transistor_YMatrix(2, 1).Im) / w * 10 ^ 10 * 2 'Cds
                Output_Transistor_Parameters(i, 12) = SE_Corrected_Transistor_YMatrix(2, 1).Re * 10 * 2 'gm
            Next

            ' This must stay consistent with getResultExtension, which maps -1 and 0 to .s2p and
            ' other values to .complex.
            Select Case Me.myPullDownSelection3
                Case -1, 0
                    Return ToArray(Output_OSL)
                Case Else
                    Return ToArray(Output_Transistor_Parameters)
            End Select

        End Function
    End Class

    <Serializable()> Partial Class Post_Cyteto_TLineDeembed
        Implements ICloneable
        ''' <summary>
        ''' The selections stay -1 until setPullDownSelections runs, and getResultExtension treats
        ''' -1 like 0.
        ''' </summary>
        Private myPullDownSelection1 As Integer = -1
        Private myPullDownSelection2 As Integer = -1
        Private myPullDownSelection3 As Integer = -1
        ''' <summary>
        ''' The stored text is kept but not read elsewhere in this class, and getTextBoxDescription
        ''' offers an empty prompt.
        ''' </summary>
        Private myTextBoxContents As String = ""
        ''' <summary>
        ''' A deep copy is made by serializing into memory and deserializing. Every field must be
        ''' serializable. Rewinding the stream is required, because after Serialize the position is
        ''' at the end and Deserialize would read nothing.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim stream As New MemoryStream()
            Dim formatter As New BinaryFormatter()
            formatter.Serialize(stream, Me)
            stream.Seek(0L, SeekOrigin.Begin)
            Return formatter.Deserialize(stream)
        End Function
        Public ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return False
            End Get
        End Property
        Public ReadOnly Property getMultipleMeasurements() As String
            Get
                Return "Corrected transistor measurement"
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
        ''' There is one flag per pull-down list, and all three are False.
        ''' </summary>
        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Return New Boolean() {False, False, False}
            End Get
        End Property
        Public ReadOnly Property getNameList() As String()
            Get
                ' There are six inputs in this order: two corrected line measurements, then four
                ' .parameter lengths for the short line, long line and the two transistor access
                ' lines.
                Return New String() {"Corrected short-line measurement (.s2p or .meas)",
                                     "Corrected long-line measurement (.s2p or .meas)",
                                     "Length of short line (.parameter)",
                                     "Length of long line (.parameter)",
                                     "Length of port 1 transistor access line (.parameter)",
                                     "Length of port 2 transistor access line (.parameter)"
                                    }
            End Get
        End Property
        Public ReadOnly Property SetFileExtensions() As String()
            Get
                ' Measurement, model and cascade types are accepted, each with an archive variant,
                ' plus .parameter for the length inputs.
                Return New String() {".s2p",
                    ".meas",
                    ".meas_archive",
                    ".model",
                    ".model_archive",
                    ".cascade",
                    ".cascade_archive",
                    ".parameter"}
            End Get
        End Property

        Public ReadOnly Property setFrequencyList() As Integer
            Get
                Return -2
            End Get
        End Property
        Public ReadOnly Property setTimeList() As Integer
            Get
                Return -1
            End Get
        End Property
        Public ReadOnly Property getPullDownList1() As String()
            Get
                ' The first two lists are Nothing, so only the third list offers choices.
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
                ' Indices 1 and 2 both make getResultExtension report .complex, and only index 0
                ' gives .s2p.
                Return New String() {"Return scattering parameters",
                                     "Return approximate transisitor parameters",
                                     "Return approximate inductor parameters"}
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
                Return New String() {"This post processor uses two line measurements to de-embed the pads and access lines from transistor measurements. The measurements should have already been corrected to a 50 ohm reference impedance. The multiline TRL algorithm should give better results if standards are available.", Nothing _
                , "When scattering parameters are selected, the post processor returns the de-embedded scattering parameters of device.", Nothing _
                , "When transistor parameters are choosen, the post processor returns approximate values for Cgs in pF, Rin in ohms, Gds in mS, Cdg in pF, Cds in pF, Gm in mS, Z0 in ohms, and epsilon effective in a .complex file. These approximations are derived from Cgs~(Im(Y12)+Im(Y11))/w, Rin~Re(H11), gds~Re(Y22), cdg~-Im(Y12)/w, cds~(Im(Y22)+Im(Y21))/w, gm~Re(Y21). These are useful as metrics for evaluating the quality of transistor measurements.", Nothing _
                , "When inductor paramters are choosen, the post processor returns approximate values for R11 in ohms, L11 in nF, Q11, G10 in mS, C10 in pF, R22 in ohms, L22 in nF, Q22, G20 in mS, C20 in pF, R12 in ohms, L12 in nF,  Z0 in ohms and epsilon effective in a .complex file. These approximations are derived from R11+jwL11~1/Y11, Q11=-imag(Y11)/real(Y11), G10+jwC10~Y11+Y12, R12+jwL12~-1/Y12, etc.", Nothing _
                , "The approach follows A.M. Mangan, S.P.Voinigescu, M.T. Yand, and M. Tazlauanu, ""De-embedding transmission line measurements for accurate modeling of IC designs,"" IEEE Trans. Electron Dev., Vol. 53, No. 2, pp. 235-241, Feb. 2006. Formulas for the inductor parameters were supplied by Jordan Reyes. The module was authored by Alex Morgan."}
            End Get
        End Property
        Public ReadOnly Property getResultExtension() As String
            Get
                ' The value -1 is the starting value of the field, so .s2p is reported before any
                ' selection is stored.
                Select Case myPullDownSelection3
                    Case -1, 0
                        Return ".s2p"
                    Case Else
                        Return ".complex"
                End Select
            End Get
        End Property
        Public ReadOnly Property getTitle() As String
            Get
                Return "De-embed pad and transmission line from SOLT transistor or inductor measurement"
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
    End Class

End Module
