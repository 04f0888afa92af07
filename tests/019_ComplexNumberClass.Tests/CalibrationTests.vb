Imports ComplexNumberClass.Tests.ComplexTests

Public Class CalibrationTests
    ' A mechanism list at 1 and 2 GHz with a two-tier error model (per-port error boxes and
    ' leakage between the ports), switch terms and isolation terms.
    Private Shared Function ErrorModel() As MechanismList
        ' Two frequency rows, 1 and 2.
        Dim Freq As New RealMatrix(2, 1)
        Freq(1, 1) = 1 : Freq(2, 1) = 2
        Dim ML As New MechanismList(Freq, 1, 0)
        ' The switch and isolation terms are filled through these locals and set back on the list
        ' after the loop.
        Dim Switch = ML.SwitchTerms
        Dim Isolation = ML.IsolationTerms
        For i = 1 To 2
            ' Each frequency gets a full 4x4 S-matrix. The entries near 0.9 carry the signal and
            ' the small ones couple the ports. Entries that use i differ between the two
            ' frequencies.
            Dim SE As New ComplexMatrix(4, 4)
            SE(1, 1) = New Complex(0.1, 0.05 * i) : SE(1, 2) = 0.01 : SE(2, 1) = 0.02 : SE(2, 2) = New Complex(-0.08, 0.03)
            SE(1, 3) = 0.9 : SE(1, 4) = 0.005 : SE(2, 3) = New Complex(0, 0.003) : SE(2, 4) = New Complex(0.95, -0.1 * i)
            SE(3, 1) = New Complex(0.92, -0.1) : SE(3, 2) = 0.004 : SE(4, 1) = 0.002 : SE(4, 2) = 0.88
            SE(3, 3) = 0.05 : SE(3, 4) = New Complex(0, 0.01) : SE(4, 3) = 0.015 : SE(4, 4) = New Complex(0.07, 0.02 * i)
            ML.PreSolution_SMatrix(i) = SE
            Switch(i, 2) = 0.1 : Switch(i, 3) = 0.02 * i : Switch(i, 4) = -0.05 : Switch(i, 5) = 0.08
            Isolation(i, 4) = 0.001 : Isolation(i, 5) = -0.002 : Isolation(i, 6) = 0.0015 : Isolation(i, 7) = 0.001 * i
        Next
        ML.SwitchTerms = Switch
        ML.IsolationTerms = Isolation
        Return ML
    End Function

    ''' <summary>
    ''' Runs once with the two-tier model and once without it.
    ''' </summary>
    <Theory>
    <InlineData(True)>
    <InlineData(False)>
    Public Sub UnCalibrateThenCalibrateGivesTheTwoPortBack(TwoTier As Boolean)
        Dim ML = ErrorModel()
        ' Nine columns: the frequency, then four complex S-parameters as real and imaginary pairs.
        Dim Actual As New RealMatrix(2, 9, ".s2p")
        For i = 1 To 2
            Actual(i, 1) = i
            Actual.SMatrix(i) = M2(New Complex(0.2 * i, 0.1), New Complex(0.6, -0.3), New Complex(0.7, -0.2), New Complex(-0.1, 0.05 * i))
        Next
        ' Cloned, so Actual keeps the true values for the final comparison.
        Dim Raw = CType(Actual.Clone, RealMatrix)
        Raw.UnCalibrate(ML, TwoTier)
        Assert.False(ML.FatalError)
        ' Without this change the round trip below would pass trivially.
        Assert.True(Math.Abs(Raw(1, 2) - Actual(1, 2)) > 0.01, "the error model should change the S-parameters")
        Raw.Calibrate(ML, TwoTier)
        For i = 1 To 2
            ' The frequency column must come through unchanged.
            Near(i, Raw(i, 1))
            Near(Actual.SMatrix(i), Raw.SMatrix(i))
        Next
    End Sub

    ' Terms changed in place after StoreValuesToCash leave the cache alone, and refreshing puts
    ' the stored terms back.
    <Fact>
    Public Sub RefreshFromCacheRestoresTermsChangedInPlace()
        Dim ML = ErrorModel()
        ML.StoreValuesToCash()
        ' Both are read after caching, so they hold the values that the refresh must restore.
        Dim Stored = ML.PreSolution_SMatrix(1), Switch = ML.SwitchTerms
        ML.PreSolution_SMatrix(1) = New ComplexMatrix(4, 4)
        Switch(1, 2) = 0
        ML.RefreshValuesFromCash()
        Near(Stored, ML.PreSolution_SMatrix(1))
        ' 0.1 is the value that ErrorModel set.
        Near(0.1, ML.SwitchTerms(1, 2))
    End Sub
End Class
