' Fits a weighted linear combination of basis functions to one complex column of a
' frequency-sampled matrix and substitutes the fitted values outside a chosen range of the
' sampling variable. getRealMatrix reads the data from the first model input and reads its limits,
' weights and extra basis columns from the mechanism values. It then builds a basis matrix from
' built-in functions of column 1 plus up to four user-supplied columns, restricts the rows to a
' fitting window, and hands them to modComplexFunctions.LinearFit. The class-level flag
' myFirstTime gates the input check, the weight warning and the plots, so these run only on the
' first call. The result holds the modified matrix and the real and imaginary parts of the
' coefficients.
Option Explicit On 

Imports Complex_Number_Class
Imports CustomFormControls.PostProcessorModule

Partial Public Module PostProcessorModule

    Partial Public Class Post_LinearFit
        Implements ICloneable

        'variables global to Post_LinearFit

        'Processing of input matrix
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As Complex_Number_Class.MechanismList, ByVal MultipleModelInput() As Object) As Object()

            '***********************************************************************************
            '*
            '*   Inputs: MechValues() - values of the mechnaism variables at the input ports
            '*           MechanismList1 - a mechanism list that is used to generate errors and error messages 
            '*                            if no valid input is given
            '*           MultipleModelInput() - an array of optional additional input parameters                               
            '*
            '*   Output: StdMatrix - an array containing: 1) the computed data matrix 
            '*                                            2) a variables matrix containing the sampling variable
            '*                                               values (e.g., frequencies)
            '*                                            3) a variables matrix containing the values of the 
            '*                                               ports on the mechanism
            '*
            '***********************************************************************************

            Dim j, k, u As Integer
            ' Holds the one-element array returned on an error exit; it is built from the 1x1
            ' placeholder matrix declared next.
            Dim Returnval As Object()
            Dim tempMatrix As New RealMatrix(1, 1, "")
            Dim NewMatrix As RealMatrix

            'get input matrix and other variables from the mechanism
            NewMatrix = MultipleModelInput(0).getSParams(MechanismList1)
            ' Selects the complex column to fit: real part in column u and imaginary part in u+1,
            ' with column 1 holding the sampling variable. For example, myPullDownSelection3 = 1
            ' gives u = 4 and u+1 = 5.
            u = 2 * myPullDownSelection3 + 2

            ' Because u is always even, u < NCols also guarantees u+1 <= NCols. With 9 columns,
            ' selection 3 (u = 8) passes, while selection 4 (u = 10) is rejected.
            If u >= NewMatrix.NCols Then
                MechanismList1.FatalError = True
                MechanismList1.ErrorReport = "Column selection is not valid!"
                ' The error path returns only the 1x1 placeholder with FatalError set. It never
                ' reaches the code that clears myFirstTime, so the checks run again on the next
                ' call.
                Returnval = ToArray(tempMatrix)
                Return Returnval
            End If

            ' fmin and fmax bound the rows used for fitting, compared against column 1.
            Dim fmin As Double = MechValues(0).MechanismValue(MechanismList1)
            Dim fmax As Double = MechValues(1).MechanismValue(MechanismList1)
            ' magmax and magmin bound the rows that keep their measured values. Rows whose
            ' sampling value lies outside this range are overwritten with the fit further down.
            Dim magmax As Double = MechValues(2).MechanismValue(MechanismList1)
            Dim magmin As Double = MechValues(3).MechanismValue(MechanismList1)
            ' IndexMatrix1 supplies per-row weights in columns 2 and 3. Values of 0 or more are
            ' used as given; -1 and -2 request magnitude-based weights.
            Dim IndexMatrix1 As RealMatrix = MechValues(4).getSParams(MechanismList1)
            ' IndexMatrix2 to IndexMatrix5 each supply one optional extra basis function, with the
            ' real part in column 2 and the imaginary part in column 3, row-aligned with
            ' NewMatrix.
            Dim IndexMatrix2 As RealMatrix = MechValues(5).getSParams(MechanismList1)
            Dim IndexMatrix3 As RealMatrix = MechValues(6).getSParams(MechanismList1)
            Dim IndexMatrix4 As RealMatrix = MechValues(7).getSParams(MechanismList1)
            Dim IndexMatrix5 As RealMatrix = MechValues(8).getSParams(MechanismList1)

            '**********************************************************************************************************************

            Dim checkvector1 As Integer
            ' Runs only on the first call. checkvector1 ends up as the number (1 to 4) of the last
            ' extra-basis matrix that has a nonzero entry, or 0 if every entry is zero.
            If myFirstTime Then
                checkvector1 = 0
                ' All four loops use the row count of IndexMatrix2 as their bound.
                For p = 1 To IndexMatrix2.NRows
                    If IndexMatrix2.Element(p, 2) <> 0 Then checkvector1 = 1
                    If IndexMatrix2.Element(p, 3) <> 0 Then checkvector1 = 1
                Next
                For p = 1 To IndexMatrix2.NRows
                    If IndexMatrix3.Element(p, 2) <> 0 Then checkvector1 = 2
                    If IndexMatrix3.Element(p, 3) <> 0 Then checkvector1 = 2
                Next
                For p = 1 To IndexMatrix2.NRows
                    If IndexMatrix4.Element(p, 2) <> 0 Then checkvector1 = 3
                    If IndexMatrix4.Element(p, 3) <> 0 Then checkvector1 = 3
                Next
                For p = 1 To IndexMatrix2.NRows
                    If IndexMatrix5.Element(p, 2) <> 0 Then checkvector1 = 4
                    If IndexMatrix5.Element(p, 3) <> 0 Then checkvector1 = 4
                Next
                ' Fails when no built-in basis is chosen (selection 0 or less) and every
                ' user-supplied basis column is zero, because the fit would then have nothing to
                ' fit with.
                If myPullDownSelection1 <= 0 And checkvector1 <= 0 Then
                    MechanismList1.ErrorReport = "Fatal error: No fitting function chosen!"
                    MechanismList1.FatalError = True
                    Returnval = ToArray(tempMatrix)
                    Return Returnval
                End If
            End If
            '**********************************************************************************************************************

            Dim StdMatrix As RealMatrix
            ' StdMatrix starts as a full copy of the input, so every column and row not
            ' overwritten below passes through unchanged.
            StdMatrix = New RealMatrix(NewMatrix.NRows, NewMatrix.NCols, NewMatrix.DataType)
            StdMatrix.Fill(NewMatrix)

            '*****************************************************
            Dim FitCoeffs As New ComplexMatrix(1, 1)
            Dim numbasisfct As Integer = 0
            Dim StdComplexMatrix As New ComplexMatrix(NewMatrix.NRows, 1)
            Dim BasisFct As New ComplexMatrix(NewMatrix.NRows, 1)
            ' mMin and mMax are class-level row bounds of the fitting window. They default to the
            ' whole matrix, and the loop below narrows them, assuming column 1 is in ascending
            ' order.
            mMax = NewMatrix.NRows
            mMin = 1
            ' The same loop packs the selected column pair into a single complex vector.
            For j = 1 To NewMatrix.NRows
                StdComplexMatrix.Element(j, 1) = modComplexFunctions.toComplex(NewMatrix.Element(j, u), NewMatrix.Element(j, u + 1))
                ' mMax becomes the last row whose sampling value is at most fmax.
                If NewMatrix.Element(j, 1) <= fmax Then
                    mMax = j
                End If
                ' mMin becomes the last row strictly below fmin, so that row is itself part of the
                ' window. For x = 1,2,3,4,5 with fmin = 2.5 and fmax = 4, mMin = 2 and mMax = 4,
                ' giving 3 rows; if no row is below fmin, mMin stays 1.
                If NewMatrix.Element(j, 1) < fmin Then
                    mMin = j
                End If
            Next
            '*****************************************************
            Select Case myPullDownSelection1
                ' Each case fixes numbasisfct, the count of built-in columns, and sizes the
                ' coefficient vector and basis matrix for those columns plus myNumberFitFunctionS
                ' user columns. Case 0 uses user columns only.
                Case 0
                    numbasisfct = 0
                    FitCoeffs.ReDimension(numbasisfct + myNumberFitFunctionS, 1)
                    BasisFct.ReDimension(NewMatrix.NRows, numbasisfct + myNumberFitFunctionS)
                ' Cases 1 to 12 fill the built-in columns from the sampling value x of each row,
                ' for every row and not only the window. This lets the fitted model be evaluated
                ' over the whole range afterwards.
                Case 1
                    numbasisfct = 1
                    FitCoeffs.ReDimension(numbasisfct + myNumberFitFunctionS, 1)
                    BasisFct.ReDimension(NewMatrix.NRows, numbasisfct + myNumberFitFunctionS)
                    For j = 1 To StdComplexMatrix.NRows
                        Dim x1 As Double = NewMatrix.Element(j, 1)
                        BasisFct.Element(j, 1) = modComplexFunctions.toComplex(1, 0)
                    Next
                ' Only x = 0 and above give real square roots; the sqrt basis of cases 2, 3, 6 and
                ' 11 relies on nonnegative sampling values.
                Case 2
                    numbasisfct = 1
                    FitCoeffs.ReDimension(numbasisfct + myNumberFitFunctionS, 1)
                    BasisFct.ReDimension(NewMatrix.NRows, numbasisfct + myNumberFitFunctionS)
                    For j = 1 To StdComplexMatrix.NRows
                        Dim x1 As Double = NewMatrix.Element(j, 1)
                        BasisFct.Element(j, 1) = modComplexFunctions.toComplex(Math.Sqrt(x1), 0)
                    Next
                Case 3
                    numbasisfct = 2
                    FitCoeffs.ReDimension(numbasisfct + myNumberFitFunctionS, 1)
                    BasisFct.ReDimension(NewMatrix.NRows, numbasisfct + myNumberFitFunctionS)
                    For j = 1 To StdComplexMatrix.NRows
                        Dim x1 As Double = NewMatrix.Element(j, 1)
                        BasisFct.Element(j, 1) = modComplexFunctions.toComplex(1, 0)
                        BasisFct.Element(j, 2) = modComplexFunctions.toComplex(Math.Sqrt(x1), 0)
                    Next
                Case 4
                    numbasisfct = 1
                    FitCoeffs.ReDimension(numbasisfct + myNumberFitFunctionS, 1)
                    BasisFct.ReDimension(NewMatrix.NRows, numbasisfct + myNumberFitFunctionS)
                    For j = 1 To StdComplexMatrix.NRows
                        Dim x1 As Double = NewMatrix.Element(j, 1)
                        BasisFct.Element(j, 1) = modComplexFunctions.toComplex(x1, 0)
                    Next
                Case 5
                    numbasisfct = 2
                    FitCoeffs.ReDimension(numbasisfct + myNumberFitFunctionS, 1)
                    BasisFct.ReDimension(NewMatrix.NRows, numbasisfct + myNumberFitFunctionS)
                    For j = 1 To StdComplexMatrix.NRows
                        Dim x1 As Double = NewMatrix.Element(j, 1)
                        BasisFct.Element(j, 1) = modComplexFunctions.toComplex(1, 0)
                        BasisFct.Element(j, 2) = modComplexFunctions.toComplex(x1, 0)
                    Next
                Case 6
                    numbasisfct = 3
                    FitCoeffs.ReDimension(numbasisfct + myNumberFitFunctionS, 1)
                    BasisFct.ReDimension(NewMatrix.NRows, numbasisfct + myNumberFitFunctionS)
                    For j = 1 To StdComplexMatrix.NRows
                        Dim x1 As Double = NewMatrix.Element(j, 1)
                        BasisFct.Element(j, 1) = modComplexFunctions.toComplex(1, 0)
                        BasisFct.Element(j, 2) = modComplexFunctions.toComplex(Math.Sqrt(x1), 0)
                        BasisFct.Element(j, 3) = modComplexFunctions.toComplex(x1, 0)
                    Next
                Case 7
                    numbasisfct = 1
                    FitCoeffs.ReDimension(numbasisfct + myNumberFitFunctionS, 1)
                    BasisFct.ReDimension(NewMatrix.NRows, numbasisfct + myNumberFitFunctionS)
                    For j = 1 To StdComplexMatrix.NRows
                        Dim x1 As Double = NewMatrix.Element(j, 1)
                        BasisFct.Element(j, 1) = modComplexFunctions.toComplex(x1 * x1, 0)
                    Next
                Case 8
                    numbasisfct = 2
                    FitCoeffs.ReDimension(numbasisfct + myNumberFitFunctionS, 1)
                    BasisFct.ReDimension(NewMatrix.NRows, numbasisfct + myNumberFitFunctionS)
                    For j = 1 To StdComplexMatrix.NRows
                        Dim x1 As Double = NewMatrix.Element(j, 1)
                        BasisFct.Element(j, 1) = modComplexFunctions.toComplex(1, 0)
                        BasisFct.Element(j, 2) = modComplexFunctions.toComplex(x1 * x1, 0)
                    Next
                Case 9
                    numbasisfct = 3
                    FitCoeffs.ReDimension(numbasisfct + myNumberFitFunctionS, 1)
                    BasisFct.ReDimension(NewMatrix.NRows, numbasisfct + myNumberFitFunctionS)
                    For j = 1 To StdComplexMatrix.NRows
                        Dim x1 As Double = NewMatrix.Element(j, 1)
                        BasisFct.Element(j, 1) = modComplexFunctions.toComplex(1, 0)
                        BasisFct.Element(j, 2) = modComplexFunctions.toComplex(x1, 0)
                        BasisFct.Element(j, 3) = modComplexFunctions.toComplex(x1 * x1, 0)
                    Next
                Case 10
                    numbasisfct = 4
                    FitCoeffs.ReDimension(numbasisfct + myNumberFitFunctionS, 1)
                    BasisFct.ReDimension(NewMatrix.NRows, numbasisfct + myNumberFitFunctionS)
                    For j = 1 To StdComplexMatrix.NRows
                        Dim x1 As Double = NewMatrix.Element(j, 1)
                        BasisFct.Element(j, 1) = modComplexFunctions.toComplex(1, 0)
                        BasisFct.Element(j, 2) = modComplexFunctions.toComplex(x1, 0)
                        BasisFct.Element(j, 3) = modComplexFunctions.toComplex(x1 * x1, 0)
                        BasisFct.Element(j, 4) = modComplexFunctions.toComplex(x1 * x1 * x1, 0)
                    Next
                ' Case 11 is the widest built-in set: 1, sqrt(x), x, x^2 and x^3.
                Case 11
                    numbasisfct = 5
                    FitCoeffs.ReDimension(numbasisfct + myNumberFitFunctionS, 1)
                    BasisFct.ReDimension(NewMatrix.NRows, numbasisfct + myNumberFitFunctionS)
                    For j = 1 To StdComplexMatrix.NRows
                        Dim x1 As Double = NewMatrix.Element(j, 1)
                        BasisFct.Element(j, 1) = modComplexFunctions.toComplex(1, 0)
                        BasisFct.Element(j, 2) = modComplexFunctions.toComplex(Math.Sqrt(x1), 0)
                        BasisFct.Element(j, 3) = modComplexFunctions.toComplex(x1, 0)
                        BasisFct.Element(j, 4) = modComplexFunctions.toComplex(x1 * x1, 0)
                        BasisFct.Element(j, 5) = modComplexFunctions.toComplex(x1 * x1 * x1, 0)
                    Next
                ' Case 12 uses inverse powers 1/x to 1/x^4 and no constant term.
                Case 12
                    numbasisfct = 4
                    FitCoeffs.ReDimension(numbasisfct + myNumberFitFunctionS, 1)
                    BasisFct.ReDimension(NewMatrix.NRows, numbasisfct + myNumberFitFunctionS)
                    For j = 1 To StdComplexMatrix.NRows
                        Dim x1 As Double = NewMatrix.Element(j, 1)
                        BasisFct.Element(j, 1) = modComplexFunctions.toComplex(1 / x1, 0)
                        BasisFct.Element(j, 2) = modComplexFunctions.toComplex(1 / (x1 * x1), 0)
                        BasisFct.Element(j, 3) = modComplexFunctions.toComplex(1 / (x1 * x1 * x1), 0)
                        BasisFct.Element(j, 4) = modComplexFunctions.toComplex(1 / (x1 * x1 * x1 * x1), 0)
                    Next
            End Select
            ' User basis k goes into column numbasisfct + k. For example, case 5 (two built-in
            ' columns) with two user functions puts IndexMatrix2 in column 3 and IndexMatrix3 in
            ' column 4.
            If myNumberFitFunctionS >= 1 Then
                Select Case myPullDownSelection2
                    ' For selections -1 to 2, the user column keeps both real and imaginary parts.
                    Case -1, 0, 1, 2
                        BasisFct.VectorRealPart(numbasisfct + 1) = IndexMatrix2.Vector(2)
                        BasisFct.VectorImagPart(numbasisfct + 1) = IndexMatrix2.Vector(3)
                    ' Selections 3 and 5 copy only the real part and selection 4 only the
                    ' imaginary part. The other part is left as set by ReDimension.
                    Case 3
                        BasisFct.VectorRealPart(numbasisfct + 1) = IndexMatrix2.Vector(2)
                    Case 4
                        BasisFct.VectorImagPart(numbasisfct + 1) = IndexMatrix2.Vector(3)
                    Case 5
                        BasisFct.VectorRealPart(numbasisfct + 1) = IndexMatrix2.Vector(2)
                End Select
            End If
            If myNumberFitFunctionS >= 2 Then
                Select Case myPullDownSelection2
                    Case -1, 0, 1, 2
                        BasisFct.VectorRealPart(numbasisfct + 2) = IndexMatrix3.Vector(2)
                        BasisFct.VectorImagPart(numbasisfct + 2) = IndexMatrix3.Vector(3)
                    Case 3
                        BasisFct.VectorRealPart(numbasisfct + 2) = IndexMatrix3.Vector(2)
                    Case 4
                        BasisFct.VectorImagPart(numbasisfct + 2) = IndexMatrix3.Vector(3)
                    Case 5
                        BasisFct.VectorRealPart(numbasisfct + 2) = IndexMatrix3.Vector(2)
                End Select
            End If
            If myNumberFitFunctionS >= 3 Then
                Select Case myPullDownSelection2
                    Case -1, 0, 1, 2
                        BasisFct.VectorRealPart(numbasisfct + 3) = IndexMatrix4.Vector(2)
                        BasisFct.VectorImagPart(numbasisfct + 3) = IndexMatrix4.Vector(3)
                    Case 3
                        BasisFct.VectorRealPart(numbasisfct + 3) = IndexMatrix4.Vector(2)
                    Case 4
                        BasisFct.VectorImagPart(numbasisfct + 3) = IndexMatrix4.Vector(3)
                    Case 5
                        BasisFct.VectorRealPart(numbasisfct + 3) = IndexMatrix4.Vector(2)
                End Select
            End If
            If myNumberFitFunctionS >= 4 Then
                Select Case myPullDownSelection2
                    Case -1, 0, 1, 2
                        BasisFct.VectorRealPart(numbasisfct + 4) = IndexMatrix5.Vector(2)
                        BasisFct.VectorImagPart(numbasisfct + 4) = IndexMatrix5.Vector(3)
                    Case 3
                        BasisFct.VectorRealPart(numbasisfct + 4) = IndexMatrix5.Vector(2)
                    Case 4
                        BasisFct.VectorImagPart(numbasisfct + 4) = IndexMatrix5.Vector(3)
                    Case 5
                        BasisFct.VectorRealPart(numbasisfct + 4) = IndexMatrix5.Vector(2)
                End Select
            End If

            ' The window matrices have mMax - mMin + 1 rows. Row j of each corresponds to row j +
            ' mMin - 1 of the full data.
            Dim X1Matrix As New ComplexMatrix(mMax - mMin + 1, 1)
            Dim BasisFctMatrix As New ComplexMatrix(mMax - mMin + 1, numbasisfct + myNumberFitFunctionS)
            ' WeightMatrix has three columns, but only columns 2 and 3 are filled here, matching
            ' the weight columns of IndexMatrix1.
            Dim WeightMatrix As New RealMatrix(mMax - mMin + 1, 3, "")
            Dim UnWrapedMatrix As New RealMatrix(StdComplexMatrix.NRows, 1, "")
            ' Selections 1 and 2 fit a phase. The data is first converted by UnWrap into a real
            ' column, which is then used as the fit target and as the fitted phase.
            If myPullDownSelection2 = 1 Or myPullDownSelection2 = 2 Then
                UnWrapedMatrix = modComplexFunctions.UnWrap(StdComplexMatrix)
                ' The slope of the straight line through the first and last unwrapped points,
                ' taken over the whole sampling range.
                Dim slope As Double = (UnWrapedMatrix.Element(UnWrapedMatrix.NRows, 1) - UnWrapedMatrix.Element(1, 1)) / (NewMatrix.Element(NewMatrix.NRows, 1) - NewMatrix.Element(1, 1))
                Dim offset As Double = UnWrapedMatrix.Element(1, 1) - slope * (NewMatrix.Element(1, 1))
                ' The offset is the line's value at x = 0, rounded to a whole multiple of 2π and
                ' then subtracted from every row. For example, an offset of 12.6 gives 12.6/(2π) ≈
                ' 2.005, which rounds to 2, so 4π ≈ 12.566 is removed.
                offset = CLng(offset / (2 * Math.PI)) * 2.0 * Math.PI
                For j = 1 To UnWrapedMatrix.NRows
                    UnWrapedMatrix.Element(j, 1) = UnWrapedMatrix.Element(j, 1) - offset
                Next
            End If
            ' OnlyOnes stays True only if every weight entry in the window is a nonnegative zero.
            ' Any nonzero or magnitude-based weight clears it.
            Dim OnlyOnes As Boolean = True
            For j = 1 To X1Matrix.NRows
                Select Case myPullDownSelection2
                    ' Selections 0, 3, 4 and 5 fit the complex data itself.
                    Case 0, 3, 4, 5 ' real function
                        X1Matrix.Element(j, 1) = StdComplexMatrix.Element(j + mMin - 1, 1)
                    ' Selections 1 and 2 fit the unwrapped real phase, converted to complex.
                    Case 1, 2
                        X1Matrix.Element(j, 1) = CType(UnWrapedMatrix.Element(j + mMin - 1, 1), Complex_Number_Class.Complex)
                End Select
                ' Copies only the window rows of every basis column into the matrix passed to the
                ' fit.
                For k = 1 To numbasisfct + myNumberFitFunctionS
                    BasisFctMatrix.Element(j, k) = BasisFct.Element(j + mMin - 1, k)
                Next
                ' Columns 2 and 3 of IndexMatrix1 map to the same columns of WeightMatrix.
                For k = 2 To 3
                    Select Case IndexMatrix1.Element(j + mMin - 1, k)
                        ' A value of 0 or more is used directly as the weight.
                        Case Is >= 0
                            WeightMatrix.Element(j, k) = IndexMatrix1.Element(j + mMin - 1, k)
                            If WeightMatrix.Element(j, k) <> 0 Then OnlyOnes = False
                        ' A value of -1 weights the row by the data magnitude |z|.
                        Case -1
                            WeightMatrix.Element(j, k) = modComplexFunctions.Abs(StdComplexMatrix.Element(j + mMin - 1, 1))
                            OnlyOnes = False
                        ' A value of -2 uses |z*z|, which equals |z|^2.
                        Case -2
                            WeightMatrix.Element(j, k) = modComplexFunctions.Abs(StdComplexMatrix.Element(j + mMin - 1, 1) * StdComplexMatrix.Element(j + mMin - 1, 1))
                            OnlyOnes = False
                    End Select
                Next
            Next
            ' When every weight is zero, column 2 is set to 1 for all window rows so the fit still
            ' has weights. Column 3 keeps its zeros.
            If OnlyOnes Then
                For j = 1 To WeightMatrix.NRows
                    WeightMatrix.Element(j, 2) = 1
                Next
                ' The message is set only on the first call, and FatalError is not set, so
                ' processing continues.
                If myFirstTime Then MechanismList1.ErrorReport = "Weights were equal to zero! Reset to one."
            End If

            '*****************************************************
            modComplexFunctions.LinearFit(FitCoeffs, X1Matrix, BasisFctMatrix, WeightMatrix)
            ' LinearFit fills FitCoeffs from the window target, basis and weights. For selections
            ' 3 and 4, the first coefficient column is then rebuilt from its real parts.
            If myPullDownSelection2 = 3 Or myPullDownSelection2 = 4 Then
                FitCoeffs.Vector(1) = CType(FitCoeffs.VectorRealPart(1), Complex_Number_Class.ComplexMatrix)
            End If
            ' For selection 5, the first coefficient column is replaced by i times its imaginary
            ' parts.
            If myPullDownSelection2 = 5 Then
                FitCoeffs.Vector(1) = modComplexFunctions.toComplex(0, 1) * FitCoeffs.VectorImagPart(1)
            End If
            'real function
            Dim yrealMatrix As New ComplexMatrix(NewMatrix.NRows, 1)
            ' Evaluates the fitted model at every row through the full-length BasisFct, replacing
            ' the matrix allocated on the previous line.
            yrealMatrix = BasisFct * FitCoeffs
            For j = 1 To NewMatrix.NRows
                ' Rows strictly outside [magmin, magmax] are overwritten with the fit. Rows inside
                ' keep their copied measurement.
                If NewMatrix.Element(j, 1) > magmax Or NewMatrix.Element(j, 1) < magmin Then 'check if in passband
                    Select Case myPullDownSelection2
                        ' Selection 0 replaces both parts with the complex fit value.
                        Case 0
                            StdMatrix.Element(j, u) = yrealMatrix.Element(j, 1).Re
                            StdMatrix.Element(j, u + 1) = yrealMatrix.Element(j, 1).Im
                        ' Selection 1 keeps the measured magnitude and substitutes the fitted
                        ' phase: |z| times exp(i*phase).
                        Case 1
                            Dim phase As Double = yrealMatrix.Element(j, 1).Re
                            Dim NewComplex As Complex = modComplexFunctions.Abs(StdComplexMatrix.Element(j, 1)) * modComplexFunctions.Exp(modComplexFunctions.toComplex(0, phase))
                            StdMatrix.Element(j, u) = NewComplex.Re
                            StdMatrix.Element(j, u + 1) = NewComplex.Im
                        ' Selection 2 divides the data by exp(i*phase), which removes the fitted
                        ' phase while keeping the magnitude.
                        Case 2
                            Dim phase As Double = yrealMatrix.Element(j, 1).Re
                            Dim NewComplex As Complex = StdComplexMatrix.Element(j, 1) / modComplexFunctions.Exp(modComplexFunctions.toComplex(0, phase))
                            StdMatrix.Element(j, u) = NewComplex.Re
                            StdMatrix.Element(j, u + 1) = NewComplex.Im
                        ' Selection 3 writes only the real column. Selections 4 and 5 write only
                        ' the imaginary column, leaving the other column as measured.
                        Case 3 'fit to real part
                            StdMatrix.Element(j, u) = yrealMatrix.Element(j, 1).Re
                        Case 4 'fit to imaginary part
                            StdMatrix.Element(j, u + 1) = yrealMatrix.Element(j, 1).Im
                        Case 5
                            StdMatrix.Element(j, u + 1) = yrealMatrix.Element(j, 1).Im
                    End Select
                End If
            Next
            ' On the first call, shows two comparison plots of fit and measurement over column 1,
            ' one for magnitude in dB and one for phase.
            If myFirstTime Then
                Dim plotMinFrequency As Double = 0
                Dim plotMaxFrequency As Double = 0
                Dim fitPlot As Plot
                ' The axis limits stay 0 unless the first sampling value is below 10. In that case
                ' the minimum becomes the last sampling value, and the maximum becomes 10 only
                ' when that value equals 110.
                If StdMatrix.Element(1, 1) < 10 Then plotMinFrequency = StdMatrix.Element(StdMatrix.NRows, 1)
                If plotMinFrequency = 110 Then plotMaxFrequency = 10
                fitPlot = New Plot("Frequency (GHz)", "Magnitude (dB)", "Measurement and fit magnitudes", False, plotMinFrequency, plotMaxFrequency)
                tempMatrix = New RealMatrix(StdMatrix.NRows, 1, "")
                ' Recombines the two real columns of the chosen pair into a complex vector before
                ' converting it to dB.
                tempMatrix = modComplexFunctions.dB(CType(StdMatrix.Vector(u), ComplexMatrix) + modComplexFunctions.toComplex(0, 1) * StdMatrix.Vector(u + 1))
                fitPlot.AddCurve(StdMatrix.Vector(1), tempMatrix, "Fit", -1, -1, False, True)
                tempMatrix = modComplexFunctions.dB(CType(NewMatrix.Vector(u), ComplexMatrix) + modComplexFunctions.toComplex(0, 1) * NewMatrix.Vector(u + 1))
                fitPlot.AddCurve(StdMatrix.Vector(1), tempMatrix, "Measurement", -1, -1, False, True)
                fitPlot.Show()
                ' The second plot reuses the same axis limits for the phase comparison.
                fitPlot = New Plot("Frequency (GHz)", "Phase (degrees)", "Measurement and fit phases", False, plotMinFrequency, plotMaxFrequency)
                tempMatrix = modComplexFunctions.Phase(CType(StdMatrix.Vector(u), ComplexMatrix) + modComplexFunctions.toComplex(0, 1) * StdMatrix.Vector(u + 1))
                fitPlot.AddCurve(StdMatrix.Vector(1), tempMatrix, "Fit", -1, -1, False, True)
                tempMatrix = modComplexFunctions.Phase(CType(NewMatrix.Vector(u), ComplexMatrix) + modComplexFunctions.toComplex(0, 1) * NewMatrix.Vector(u + 1))
                fitPlot.AddCurve(StdMatrix.Vector(1), tempMatrix, "Measurement", -1, -1, False, True)
                fitPlot.Show()

            End If
            ' Cleared after a successful pass, so later calls skip the input check, the weight
            ' warning and the plots.
            myFirstTime = False
            '********************************************
            'variables
            Dim StdVector(2) As Object
            ' Element 0 of the result is the data matrix with the fitted rows substituted.
            StdVector(0) = StdMatrix
            ' Both coefficient tables have one row per coefficient. Column 1 holds the coefficient
            ' number (1-based) and column 2 holds its real or imaginary part.
            Dim LocalMatrix1 As New RealMatrix(FitCoeffs.NRows, 2, ".variables")
            Dim LocalMatrix2 As New RealMatrix(FitCoeffs.NRows, 2, ".variables")
            For j = 1 To FitCoeffs.NRows
                LocalMatrix1.Element(j, 1) = j
                LocalMatrix1.Element(j, 2) = FitCoeffs.Element(j, 1).Re
                LocalMatrix2.Element(j, 1) = j
                LocalMatrix2.Element(j, 2) = FitCoeffs.Element(j, 1).Im
            Next
            ' Element 1 holds the real parts of the coefficients and element 2 their imaginary
            ' parts, in basis-column order: built-in columns first, then the user columns.
            StdVector(1) = LocalMatrix1
            StdVector(2) = LocalMatrix2
            Return StdVector
        End Function

    End Class
End Module
