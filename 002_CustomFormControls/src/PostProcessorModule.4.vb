' Holds post-processor classes that each describe their inputs to a host through fixed properties
' (input names, file extensions, pull-down lists, description, title, result extension) and
' compute results in getRealMatrix. In the phase-fit class, getRealMatrix pulls a three-column
' response matrix and two scalar values from the mechanism inputs, fits a line to the unwrapped
' phase, and returns the response with that line removed and its magnitude normalized. The MDIF
' class builds least-squares systems from sweep blocks of an MDIF object. The combine class
' returns squares and cubes of shifted data. Each class clones itself through binary
' serialization.
Imports Agilent.SA.Vsa
Imports Agilent.SA.Vsa.Result
Imports Agilent.SA.vsa.CommandInterface
Imports Agilent.SA.Vsa.VsaUtil
Imports System.Runtime.Serialization.Formatters.Binary
Imports Agilent.SA.Vsa.BasicMeas


Partial Public Module PostProcessorModule

   Partial Public Class Post_TektronixFit
      ''' <summary>
      ''' Fits a straight line to the unwrapped phase over a frequency window and returns frequency,
      ''' real and imaginary parts with that line taken out. Input 2 supplies the response, input 0
      ''' the window centre and input 1 its width. On a bad shape or too few points it sets
      ''' FatalError, writes ErrorReport and returns the unchanged input.
      ''' </summary>
      Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As Complex_Number_Class.MechanismList, ByVal MultipleModelInput() As Object) As Object()

         ' Column 1 of the response holds frequency, column 2 the real part and column 3 the
         ' imaginary part. Every later step indexes it that way.
         myRealMatrix0 = MechValues(2).getSParams(MechanismList1)
         Dim psiOffset As Double = MechValues(0).MechanismValue(MechanismList1)
         Dim tOffset As Double = MechValues(1).MechanismValue(MechanismList1)

         ' Any column count other than three is rejected before any row is read, so the later
         ' column 2 and 3 accesses cannot go out of range.
         If myRealMatrix0.NCols <> 3 Then
            MechanismList1.ErrorReport = "The first input to the Tektronix Fit Post Processor was not a response function"
            MechanismList1.FatalError = True
            Return ToArray(myRealMatrix0)
         End If
         Dim Mag As New Complex_Number_Class.RealMatrix(myRealMatrix0.NRows, 1, "")
         Dim Phase As New Complex_Number_Class.RealMatrix(myRealMatrix0.NRows, 1, "")
         Dim Freq As New Complex_Number_Class.RealMatrix(myRealMatrix0.NRows, 1, "")

         Dim s As New Complex_Number_Class.Complex(0, 0)
         Dim c As New Complex_Number_Class.RealMatrix(myRealMatrix0.NRows, 3, ".complex")

         ' Freq is the frequency column. The scan below assumes it rises row by row.
         Freq = myRealMatrix0.Vector(1)
         Dim index0 As Integer = 0
         Dim indexLow As Integer = 0
         Dim indexHigh As Integer = 0
         Dim i As Integer
         ' Each index ends up as the last row whose frequency is at or below its bound, with the
         ' window running from psiOffset - tOffset/2 to psiOffset + tOffset/2. With frequencies
         ' 1,2,3,4,5, psiOffset 3 and tOffset 2, this gives index0 3, indexLow 2 and indexHigh 4.
         For i = 1 To myRealMatrix0.NRows
            If Freq.Element(i, 1) <= psiOffset Then
               index0 = i
            End If
            If Freq.Element(i, 1) <= psiOffset - tOffset / 2 Then
               indexLow = i
            End If
            If Freq.Element(i, 1) <= psiOffset + tOffset / 2 Then
               indexHigh = i
            End If
         Next
         ' A zero index means every frequency lies above that bound, so the first row is used
         ' instead.
         If index0 = 0 Then index0 = 1
         If indexLow = 0 Then indexLow = 1
         ' The window must span at least three rows (indexHigh - indexLow >= 2). This leaves the
         ' line fit at least three points and keeps its denominator away from the degenerate one-
         ' and two-point cases. A zero indexHigh always fails this test.
         If indexHigh - indexLow < 2 Then
            MechanismList1.ErrorReport = "Not enough points to fit phase"
            MechanismList1.FatalError = True
            Return ToArray(myRealMatrix0)
         End If
         ' Magnitude and phase are taken for every row, not only the window, because the fitted
         ' line is removed from all rows later.
         For i = 1 To myRealMatrix0.NRows
            s = Complex_Number_Class.modComplexFunctions.toComplex(myRealMatrix0.Element(i, 2), myRealMatrix0.Element(i, 3))
            Mag.Element(i, 1) = Complex_Number_Class.modComplexFunctions.Abs(s)
            Phase.Element(i, 1) = Complex_Number_Class.modComplexFunctions.Arg(s)
         Next

         ' Phase is unwrapped before fitting, so jumps at plus or minus pi would not bend the
         ' fitted slope.
         Phase = Complex_Number_Class.modComplexFunctions.UnWrap(Phase)

         ' The magnitude at index0, the last row at or below the window centre, is the divisor for
         ' pull-down choice 0.
         Dim Mag0 As Double = Math.Sqrt(myRealMatrix0.Element(index0, 2) * myRealMatrix0.Element(index0, 2) _
                                      + myRealMatrix0.Element(index0, 3) * myRealMatrix0.Element(index0, 3))

         ' Mag3 collects squared magnitudes and becomes the RMS over the window. Mag2 collects
         ' magnitudes and becomes their mean.
         Dim Mag2 As Double = 0
         Dim Mag3 As Double = 0
         Dim n As Double = indexHigh - indexLow + 1
         Dim sumX As Double = 0
         Dim sumY As Double = 0
         Dim sumXX As Double = 0
         Dim sumXY As Double = 0

         ' Ordinary least-squares sums of frequency x against unwrapped phase y, taken over the
         ' window rows only.
         For i = indexLow To indexHigh
            sumX = sumX + Freq.Element(i, 1)
            sumY = sumY + Phase.Element(i, 1)
            sumXX = sumXX + Freq.Element(i, 1) * Freq.Element(i, 1)
            sumXY = sumXY + Freq.Element(i, 1) * Phase.Element(i, 1)
            Mag3 = Mag3 + myRealMatrix0.Element(i, 2) * myRealMatrix0.Element(i, 2) _
                 + myRealMatrix0.Element(i, 3) * myRealMatrix0.Element(i, 3)
            Mag2 = Mag2 + Math.Sqrt(myRealMatrix0.Element(i, 2) * myRealMatrix0.Element(i, 2) _
                 + myRealMatrix0.Element(i, 3) * myRealMatrix0.Element(i, 3))
         Next
         ' Both averages divide by n, the number of window rows. For magnitudes 3 and 4, the RMS
         ' is sqrt(12.5) ≈ 3.54 and the mean is 3.5.
         Mag3 = Math.Sqrt(Mag3 / n)
         Mag2 = Mag2 / n
         ' t is the least-squares slope. For points (2,1),(3,2),(4,3): sumX 9, sumY 6, sumXX 29,
         ' sumXY 20, so t = (60-54)/(87-81) = 1.
         Dim t As Double = (n * sumXY - sumX * sumY) / (n * sumXX - sumX * sumX)
         ' psi is the intercept. With the sums above it is (6 - 9)/3 = -1, so the residual phase
         ' there is zero at all three points.
         Dim psi As Double = (sumY - t * sumX) / n
         For i = 1 To myRealMatrix0.NRows
            ' The fitted line t*f + psi is subtracted on every row, leaving only the deviation
            ' from linear phase.
            Phase.Element(i, 1) = Phase.Element(i, 1) - (t * Freq.Element(i, 1) + psi)
            ' The first pull-down selection picks the normalizer: 0 uses the magnitude at the
            ' centre row, 1 the RMS over the window and 2 the mean over the window. Any other
            ' value leaves the magnitude unscaled.
            Select Case myPullDownSelection1
               Case 0
                  Mag.Element(i, 1) = Mag.Element(i, 1) / Mag0
               Case 1
                  Mag.Element(i, 1) = Mag.Element(i, 1) / Mag3
               Case 2
                  Mag.Element(i, 1) = Mag.Element(i, 1) / Mag2
            End Select
            ' The output keeps the input layout: frequency, then real and imaginary parts rebuilt
            ' from the normalized magnitude and the residual phase.
            c.Element(i, 1) = Freq.Element(i, 1)
            c.Element(i, 2) = Mag.Element(i, 1) * Math.Cos(Phase.Element(i, 1))
            c.Element(i, 3) = Mag.Element(i, 1) * Math.Sin(Phase.Element(i, 1))
         Next
         Return ToArray(c)
      End Function

   End Class

   ''' <summary>
   ''' Reads an MDIF object from its first input, sweeps it over three named variables and, for each
   ''' sweep group, sets up and solves a complex least-squares system across the group's blocks.
   ''' </summary>
   <Serializable()> Public Class Post_ReadMDIF : Implements ICloneable
      Dim myPullDownSelection1 As Integer
      Dim myPullDownSelection2 As Integer
      Dim myPullDownSelection3 As Integer
      ''' <summary>
      ''' Serializes the whole object into memory, rewinds the stream and deserializes it, so the
      ''' clone shares no field objects with the original. Every field type must therefore be
      ''' serializable.
      ''' </summary>
      Public Function Clone() As Object Implements ICloneable.Clone
         Dim ms As New System.IO.MemoryStream()
         Dim bf As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()
         bf.Serialize(ms, Me)
         ms.Seek(0, System.IO.SeekOrigin.Begin)
         Return bf.Deserialize(ms)
      End Function
      Dim myTextBoxContents As String
      ''' <summary>
      ''' -1 matches no pull-down index, so each selection stays unset until setPullDownSelections
      ''' runs.
      ''' </summary>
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
      ''' Three flags, one per pull-down list, all left False by default.
      ''' </summary>
      Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
         Get
            Dim bool(2) As Boolean
            Return bool
         End Get
      End Property

      Public ReadOnly Property getNameList() As String()
         Get
            Dim s(0) As String
            s(0) = "MDIF File (.mdif)"
            Return s
         End Get
      End Property

      ''' <summary>
      ''' File extensions accepted for the single input named in getNameList.
      ''' </summary>
      Public ReadOnly Property SetFileExtensions() As String()
         Get
            Dim s(2) As String
            s(0) = ".mdif"
            s(1) = ".meas"
            s(2) = ".mdf"
            Return s
         End Get
      End Property

      Public ReadOnly Property setFrequencyList() As Integer
         Get
            Return -1
         End Get
      End Property

      Public ReadOnly Property setTimeList() As Integer
         Get
            Return -1
         End Get
      End Property

      ''' <summary>
      ''' Entries 0 to 3 here are the values that arrive as the first selection through
      ''' setPullDownSelections.
      ''' </summary>
      Public ReadOnly Property getPullDownList1() As String()
         Get
            Dim s(3) As String
            s(0) = "Get matrix from first block"
            s(1) = "Get matrix from second block"
            s(2) = "Get matrix from third block"
            s(3) = "Get matrix from fourth block"
            Return s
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
      ''' Reads elements 0, 1 and 2 with no length check, so the array passed in must hold at least
      ''' three entries.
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
            Dim s(2) As String
            s(0) = "This post processor tests reading in an MDIF file."
            s(1) = Nothing
            s(2) = "Written by Alex Morgan."
            Return s
         End Get
      End Property

      Public ReadOnly Property getResultExtension() As String
         Get
            Return ".mdif"
         End Get
      End Property

      Public ReadOnly Property getTitle() As String
         Get
            Dim s As String
            s = "Test MDIF files and classes."
            Return s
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
      ''' Returns the MDIF object taken from the first input.
      ''' </summary>
      Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As Complex_Number_Class.MechanismList, _
      ByVal MultipleModelInput() As Object) As Object()

         Dim myMDIF0 As New Complex_Number_Class.MDIF
         ' Runs only when a fixed test file exists. It reads that file and writes it back under
         ' another name, independent of the inputs.
         If My.Computer.FileSystem.FileExists("C:\Data\UncertDemo\XNP Test\XPs.xnp") Then
            myMDIF0.Read("C:\Data\UncertDemo\XNP Test\XPs.xnp")
            myMDIF0.Write("C:\Data\UncertDemo\XNP Test\xnp_out.xnp", Nothing)
         End If

         ' getMDIF is late-bound on the input object, so a type mismatch surfaces only at run
         ' time.
         Dim myMDIF As Complex_Number_Class.MDIF = MechValues(0).getMDIF
         Dim myHPs_as_strings(2) As String
         myHPs_as_strings(0) = "ssport"
         myHPs_as_strings(1) = "ssfreq"
         myHPs_as_strings(2) = "ssphase"
         ' ConfigureSweep returns the number of sweep groups over ssport, ssfreq and ssphase. Each
         ' group is later expanded to its block numbers by getSweepBlockList.
         Dim NumBlocks As Integer = myMDIF.ConfigureSweep(myHPs_as_strings, True)

         ' When no group is found, the loop is skipped and the MDIF is returned as it came in.
         If NumBlocks > 0 Then
            For intIndex0 As Integer = 0 To NumBlocks - 1
               Dim BlocksInInput() As Integer = myMDIF.getSweepBlockList(intIndex0)

               Dim numFreqsIn0 As Integer

               Dim inMat0 As Complex_Number_Class.RealMatrix

               ' The first block of a group fixes the row count and port count, and these are
               ' assumed to hold for every block in the group.
               inMat0 = myMDIF.BlockMatrix(BlocksInInput(0)).CreateRealMatrix(False)
               ' Each (port, row) pair becomes one flat entry, so numFreqsIn0 counts ports times
               ' rows.
               numFreqsIn0 = inMat0.NRows * inMat0.NPorts
               Dim freqIndex0(numFreqsIn0 - 1, 1) As Integer

               Dim index As Integer = 0
               ' The order is port-major. With 2 ports and 3 rows, entries 0 to 5 are
               ' (1,1),(1,2),(1,3),(2,1),(2,2),(2,3).
               For intPort0 As Integer = 1 To inMat0.NPorts
                  For intFreq0 As Integer = 1 To inMat0.NRows
                     freqIndex0(index, 0) = intPort0
                     freqIndex0(index, 1) = intFreq0
                     index = index + 1
                  Next intFreq0
               Next intPort0

               ' inCMat0 and inFreq0 store each entry's complex value and frequency taken from the
               ' first block only. Later deltas are measured against these.
               Dim inCMat0 As New Complex_Number_Class.ComplexMatrix(numFreqsIn0, 1)
               Dim inFreq0(numFreqsIn0 - 1) As Double ' frequnecy list in Hz 
               Dim inFund0(numFreqsIn0 - 1) As Boolean ' if a coresponding freq in freqIndex is the fundamental 

               For intFreq0 As Integer = 0 To numFreqsIn0 - 1
                  Dim intPort0 As Integer = freqIndex0(intFreq0, 0)
                  Dim intFreq1 As Integer = freqIndex0(intFreq0, 1)
                  ' Every block is visited for each entry, but values are stored only from block
                  ' 0. The other blocks can only mark the entry as a fundamental.
                  For intBlocks As Integer = 0 To BlocksInInput.Length - 1
                     Dim hps0 As Complex_Number_Class.HPList = myMDIF.BlockVARs(BlocksInInput(intBlocks))

                     Dim inMat As Complex_Number_Class.RealMatrix
                     inMat = myMDIF.BlockMatrix(BlocksInInput(intBlocks)).CreateRealMatrix(False)
                     ' Port p occupies columns 2p and 2p+1, so port 1 reads columns 2 and 3 and
                     ' port 2 reads columns 4 and 5. Column 1 is frequency.
                     If intBlocks = 0 Then
                        inCMat0.Element(intFreq0 + 1, 1) = _
                           Complex_Number_Class.modComplexFunctions.toComplex( _
                              inMat.Element(intFreq1, intPort0 * 2), inMat.Element(intFreq1, intPort0 * 2 + 1))
                        inFreq0(intFreq0) = inMat.Element(intFreq1, 1)
                     End If
                     Dim S As String
                     S = "ssport"
                     ' GetIndex returning a negative value means the block has no such variable,
                     ' and the block is then skipped for marking.
                     If hps0.GetIndex(S) >= 0 Then
                        Dim ssPort As Integer
                        ' The Double from GetValueDouble is converted implicitly to Integer before
                        ' the port comparison.
                        ssPort = hps0.GetValueDouble(S, False)
                        If intPort0 = ssPort Then
                           S = "ssfreq"
                           If hps0.GetIndex(S) >= 0 Then
                              Dim ssFreq As Double
                              ssFreq = hps0.GetValueDouble(S, False)
                              ' The frequency check is exact equality, so a fundamental is marked
                              ' only when the block's ssfreq equals the stored frequency bit for
                              ' bit.
                              If inFreq0(intFreq0) = ssFreq Then
                                 inFund0(intFreq0) = True
                              End If
                           End If
                        End If
                     End If

                  Next intBlocks
               Next intFreq0

               ' Counting first lets intFund0 be sized exactly to the number of marked entries.
               Dim intNumFundIn0 As Integer = 0 ' all the fufdamentl frequnecies 
               For intFreq0 As Integer = 0 To numFreqsIn0 - 1
                  If inFund0(intFreq0) Then intNumFundIn0 = intNumFundIn0 + 1
               Next intFreq0

               ' With no fundamentals, this declares an empty array and the loops that use it do
               ' not run.
               Dim intFund0(intNumFundIn0 - 1) As Integer ' coresponding index in inCMat
               Dim intIn0 As Integer = 0
               For intFreq0 As Integer = 0 To numFreqsIn0 - 1
                  If inFund0(intFreq0) Then
                     intFund0(intIn0) = intFreq0
                     intIn0 = intIn0 + 1
                  End If
               Next intFreq0

               ' There is one row per block and 2K+1 unknowns for K fundamentals: a constant, then
               ' for each fundamental a delta and its conjugate. A unique solution needs at least
               ' 2K+1 blocks with independent rows.
               Dim LHS As New Complex_Number_Class.ComplexMatrix(BlocksInInput.Length, 2 * intNumFundIn0 + 1)
               ' "a" array: model for each freq  
               Dim RHS As New Complex_Number_Class.ComplexMatrix(BlocksInInput.Length, 1)
               ' "b" array: given data  

               Dim sol As New Complex_Number_Class.ComplexMatrix(2 * intNumFundIn0 + 1, 1)

               ' A separate system is built and solved for every flat entry. The LHS depends only
               ' on the block, not on the entry, while the RHS changes with the entry.
               For intFreq0 As Integer = 0 To numFreqsIn0 - 1
                  Dim intPort0 As Integer = freqIndex0(intFreq0, 0)
                  Dim intFreq1 As Integer = freqIndex0(intFreq0, 1)
                  For intBlocks As Integer = 0 To BlocksInInput.Length - 1
                     Dim inMat As Complex_Number_Class.RealMatrix
                     inMat = myMDIF.BlockMatrix(BlocksInInput(intBlocks)).CreateRealMatrix(False)
                     For intFreq2 As Integer = 0 To intNumFundIn0 - 1
                        Dim intPort1 As Integer = freqIndex0(intFund0(intFreq2), 0)
                        Dim intFreq3 As Integer = freqIndex0(intFund0(intFreq2), 1)
                        ' Column 1 is the constant term, set to 1 in every row.
                        LHS.Element(intBlocks + 1, 1) = _
                           Complex_Number_Class.modComplexFunctions.toComplex(1, 0)
                        ' Each fundamental's delta is the block's value minus the first block's
                        ' value. In the row for block 0 this is always zero.
                        LHS.Element(intBlocks + 1, 2 * intFreq2 + 2) = _
                           Complex_Number_Class.modComplexFunctions.toComplex( _
                              inMat.Element(intFreq3, intPort1 * 2), inMat.Element(intFreq3, intPort1 * 2 + 1)) - inCMat0.Element(intFund0(intFreq2) + 1, 1)
                        ' The conjugate of the delta goes next to it, so the model can follow both
                        ' the delta and its conjugate.
                        LHS.Element(intBlocks + 1, 2 * intFreq2 + 3) = _
                           Complex_Number_Class.modComplexFunctions.Conj(LHS.Element(intBlocks + 1, 2 * intFreq2 + 2))
                     Next intFreq2
                     ' The right-hand side is this entry's value in the current block.
                     RHS.Element(intBlocks + 1, 1) = _
                           Complex_Number_Class.modComplexFunctions.toComplex( _
                              inMat.Element(intFreq1, intPort0 * 2), inMat.Element(intFreq1, intPort0 * 2 + 1))
                  Next intBlocks

                  ' Solves the normal equations (A^H A)^-1 A^H b, which gives the least-squares
                  ' solution when A^H A is invertible.
                  sol = (Complex_Number_Class.modComplexFunctions.ConjTranspose(LHS) * LHS) ^ -1 * (Complex_Number_Class.modComplexFunctions.ConjTranspose(LHS) * RHS)
               Next intFreq0
            Next intIndex0

         End If

         ' ToArray wraps the MDIF for return to the caller.
         Return ToArray(myMDIF)
      End Function
   End Class

   ''' <summary>
   ''' Takes data x from its first input and a scalar s from its second, and returns (x+s)^2 and
   ''' (x+s)^3 as two matrices.
   ''' </summary>
   <Serializable()> Public Class Post_CombineExperiments : Implements ICloneable
      Dim myPullDownSelection1 As Integer
      Dim myPullDownSelection2 As Integer
      Dim myPullDownSelection3 As Integer
      Public Function Clone() As Object Implements ICloneable.Clone
         Dim ms As New System.IO.MemoryStream()
         Dim bf As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()
         bf.Serialize(ms, Me)
         ms.Seek(0, System.IO.SeekOrigin.Begin)
         Return bf.Deserialize(ms)
      End Function
      Dim myTextBoxContents As String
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

      Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
         Get
            Dim bool(2) As Boolean
            Return bool
         End Get
      End Property

      ''' <summary>
      ''' Entry 0 matches MechValues(0), which supplies the data matrix, and entry 1 matches
      ''' MechValues(1), which supplies the scalar.
      ''' </summary>
      Public ReadOnly Property getNameList() As String()
         Get
            Dim s(1) As String
            s(0) = "Input data x (.variables)"
            s(1) = "Input parameter s (.parameter)"
            Return s
         End Get
      End Property

      Public ReadOnly Property SetFileExtensions() As String()
         Get
            Dim s(1) As String
            s(0) = ".variables"
            s(1) = ".parameter"
            Return s
         End Get
      End Property

      Public ReadOnly Property setFrequencyList() As Integer
         Get
            Return -1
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
            Dim s(4) As String
            s(0) = "This post processor creates data for the combine experiments."
            s(1) = Nothing
            s(2) = "Specifically this calculates (x+s)^2 and (x+s)^3."
            s(3) = Nothing
            s(4) = "Written by Sam Taylor."

            Return s
         End Get
      End Property

      ''' <summary>
      ''' Names pair by position with the two matrices returned from getRealMatrix, so \y2 labels
      ''' the square and \y3 the cube.
      ''' </summary>
      Public ReadOnly Property GetOutputNames() As String()
         Get
            Return New String() {"\y2", "\y3"}
         End Get
      End Property

      Public ReadOnly Property getResultExtension() As String
         Get
            Return ".variables"
         End Get
      End Property

      Public ReadOnly Property getTitle() As String
         Get
            Dim s As String
            s = "Create experiment data for testing the Combine program."
            Return s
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

      Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As Complex_Number_Class.MechanismList, _
      ByVal MultipleModelInput() As Object) As Object()


         Dim myRM As Complex_Number_Class.RealMatrix
         ' Column 2 of this matrix holds the x values used below.
         myRM = MechValues(0).getSParams(MechanismList1)

         Dim myParam As Double
         ' A single value applied equally to every row.
         myParam = MechValues(1).MechanismValue(MechanismList1)

         ' Both outputs keep the input's row count and data type but have only two columns.
         Dim RMout1 As New Complex_Number_Class.RealMatrix(myRM.NRows, 2, myRM.DataType)
         RMout1.Vector(1) = myRM.Vector(1)
         Dim RMout2 As New Complex_Number_Class.RealMatrix(myRM.NRows, 2, myRM.DataType)
         RMout2.Vector(1) = myRM.Vector(1)


         For i As Integer = 1 To myRM.NRows

            RMout1.Element(i, 1) = 1
            RMout2.Element(i, 1) = 1

            ' For x = 2 and s = 1, the outputs are 9 and 27.
            RMout1.Element(i, 2) = (myRM.Element(i, 2) + myParam) ^ 2
            RMout2.Element(i, 2) = (myRM.Element(i, 2) + myParam) ^ 3

         Next i

         ' The order of this array must match GetOutputNames.
         Return New Object() {RMout1, RMout2}
      End Function
   End Class


   <Serializable()> Partial Public Class Post_AddUncertaintiesToReverb : Implements ICloneable
#Region "data"
      Dim myPullDownSelection1 As Integer
      Dim myPullDownSelection2 As Integer
      Dim myPullDownSelection3 As Integer
      Public Function Clone() As Object Implements ICloneable.Clone
         Dim ms As New System.IO.MemoryStream()
         Dim bf As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()
         bf.Serialize(ms, Me)
         ms.Seek(0, System.IO.SeekOrigin.Begin)
         Return bf.Deserialize(ms)
      End Function
      Dim myTextBoxContents As String
      Dim myFirst As Boolean
      ''' <summary>
      ''' Not set by the constructor, so it starts as Nothing, while myFirst starts True.
      ''' </summary>
      Dim myReverbData() As Complex_Number_Class.RealMatrix
      Public Sub New()
         myPullDownSelection1 = -1
         myPullDownSelection2 = -1
         myPullDownSelection3 = -1
         myTextBoxContents = ""
         myFirst = True
      End Sub

      Public ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
         Get
            Return False
         End Get
      End Property
      ''' <summary>
      ''' Returns 0 where the other classes here return -1.
      ''' </summary>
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
            Return "Reverb file folder"
         End Get
      End Property

      Public WriteOnly Property setTextBoxContents() As String
         Set(ByVal value As String)
            myTextBoxContents = value
         End Set
      End Property

      Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
         Get
            Dim bool(2) As Boolean
            Return bool
         End Get
      End Property

      Public ReadOnly Property getNameList() As String()
         Get
            Dim s(1) As String
            s(0) = "Calibration matrix scattering-parameter (.meas)"
            s(1) = "Calibration switch-terms (2-port S-parameter calibration only, .switch)"
            Return s
         End Get
      End Property

      Public ReadOnly Property SetFileExtensions() As String()
         Get
            Dim s(4) As String
            s(0) = ".meas"
            s(1) = ".switch"

            s(2) = ".s2p"
            s(3) = ".w2p"
            s(4) = ".s4p"

            Return s
         End Get
      End Property

      ''' <summary>
      ''' Indexes 0 and 1 are the values that arrive as the first selection through
      ''' setPullDownSelections.
      ''' </summary>
      Public ReadOnly Property getPullDownList1() As String()
         Get
            Dim s(1) As String
            s(0) = "Two-Tier Interior Crosstalk Calibration Model"
            s(1) = "Conventional Calibration Model"
            Return s
         End Get
      End Property

      ''' <summary>
      ''' Six modes indexed 0 to 5, received as the second selection through setPullDownSelections.
      ''' </summary>
      Public ReadOnly Property getPullDownList2() As String()
         Get
            Dim s(5) As String
            s(0) = "Add uncertainties to calibrated data"
            s(1) = "Correct uncalibrated data and add uncertainties"
            s(2) = "Apply switch-terms to uncalibrated data, correct and add uncertainties"
            s(3) = "Uncorrect calibrated data and add uncertainties"
            s(4) = "Add uncertainties to uncalibrated data"
            s(5) = "Do not correct or add uncertainties"
            Return s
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
            Dim s(4) As String
            s(0) = "This post processor adds uncertainties to corrected " _
                 & "or uncorrected reverberation-chamber data. The reverberation-chamber data is selected " _
                 & "by placing a search string of the form C:\data\*.s2p_binary in the text box."
            s(1) = Nothing
            s(2) = "The default freqeuncy list is determined from the calibration file. " _
                 & "The frequency list must correspond to exactly the freqeuncy list of the reverberation-chamber data. " _
                 & "The processor outputs the average S-parameters, the average of the square of the transmission terms, " _
                 & "and the standard deviation of the S parameters."
            s(3) = Nothing
            s(4) = "Written by Alex Morgan."
            Return s
         End Get
      End Property

      Public ReadOnly Property getResultExtension() As String
         Get
            Return ".s2p"
         End Get
      End Property

      Public ReadOnly Property getTitle() As String
         Get
            Dim s As String
            s = "Process reverberation-chamber data"
            Return s
         End Get
      End Property

      ''' <summary>
      ''' Holds one entry, matching the single-entry array from setConditionNameList.
      ''' </summary>
      Public ReadOnly Property setConditionLocations() As Integer()
         Get
            Return New Integer() {-1}
         End Get
      End Property

      Public ReadOnly Property setConditionNameList() As String()
         Get
            Return New String() {""}
         End Get
      End Property

      ''' <summary>
      ''' Three output names, in the order the results are expected to be returned.
      ''' </summary>
      Public ReadOnly Property GetOutputNames() As String()
         Get
            Return New String() {"\AvgS", "\AvgTrans2", "\StdS"}
         End Get
      End Property

#End Region

   End Class

End Module
