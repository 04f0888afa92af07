' Combine: a .combine menu opened in the Combine form and calculated through
' FrameworkDriver.CalculateCombineResult.
Public Class CombineTests
    ' S-parameter (re or im column c) of measurement k at row r.
    Private Shared Function S(ByVal k As Integer, ByVal r As Integer, ByVal c As Integer) As Double
        ' Measurement k's offset grows with the column: for k = 1, r = 2, c = 4 the value is 0.4 +
        ' 0.02 + 0.004 × 2.2 = 0.4288.
        Return 0.1 * c + 0.01 * r + {0.0, 0.004, -0.003}(k) * (1 + 0.3 * c)
    End Function

    <Fact>
    Public Sub ThreeTwoPortsGiveTheirMeanAndReproducibilityWithTheCovarianceOfTheMean()
        Dim d As String = NewDir("combine")
        Dim Menu As String = Path.Combine(d, "three.combine")
        Dim f As New Combine.Combine
        f.Show()
        Dim Doc As New XmlDocument
        ' The form's own empty menu is saved to XML and then edited, so the file has the layout
        ' that myOpenMenu reads.
        MenuModule.SaveMenu(f, f.Controls.OfType(Of MenuStrip).First, Nothing, "MenuItem", Doc)
        Dim Root As XmlElement = Doc.DocumentElement
        CType(Root.SelectSingleNode("MenuStripTextBoxes/ResultsName"), XmlElement).SetAttribute("Text", "three")
        CType(Root.SelectSingleNode("MenuStripTextBoxes/NumberMonteCarloSimulations"), XmlElement).SetAttribute("Text", "2")
        Dim List As XmlElement = CType(Root.SelectSingleNode("Controls/CombineSParams"), XmlElement)
        ' There are three items, each with two subitems: the name and the path of its file.
        List.SetAttribute("Count", "3")
        For k As Integer = 0 To 2
            Dim kk As Integer = k
            Dim FileName As String = WriteMatrix(Path.Combine(d, "m" & k.ToString & ".s2p"), 3, 9, Function(r, c) S(kk, r, c))
            Dim Item As XmlElement = Doc.CreateElement("Item")
            Item.SetAttribute("Index", k.ToString)
            Item.SetAttribute("Text", "m" & k.ToString)
            Item.SetAttribute("Count", "2")
            For j As Integer = 0 To 1
                Dim SubItem As XmlElement = Doc.CreateElement("SubItem")
                SubItem.SetAttribute("Index", j.ToString)
                SubItem.SetAttribute("Text", If(j = 0, "m" & k.ToString, FileName))
                Item.AppendChild(SubItem)
            Next
            List.AppendChild(Item)
        Next
        Doc.Save(Menu)
        f.myOpenMenu(Menu)
        f.CalculateCombine()
        f.Close()

        ' The results land in a folder named from ResultsName with "_combine_Results" appended.
        Dim Results As String = Path.Combine(d, "three_combine_Results")
        Dim Mean As RealMatrix = ReadMatrix(Path.Combine(Results, "three_Mean.s2p"))
        Dim MeasDoc As New XmlDocument
        MeasDoc.Load(Path.Combine(Results, "three.meas"))
        ' Subitem index 1 of each item is the path of a reproducibility file, and each is read as
        ' a matrix.
        Dim CV = MeasDoc.SelectNodes("//PerturbedSParams/Item/SubItem[@Index='1']").Cast(Of XmlElement).Select(Function(e) ReadMatrix(e.GetAttribute("Text"))).ToList
        ' The Monte-Carlo count set in the menu, 2, must reach the saved measurement.
        Assert.Equal("2", CType(MeasDoc.SelectSingleNode("//MonteCarloPerturbedSParams"), XmlElement).GetAttribute("Count"))
        Assert.NotEmpty(CV)
        For r As Integer = 1 To 3
            For c As Integer = 2 To 9
                Dim cc As Integer = c, rr As Integer = r
                Dim m As Double = (S(0, r, c) + S(1, r, c) + S(2, r, c)) / 3
                Assert.True(Near(m, Mean(r, c)))
                ' The reproducibility files carry the covariance of the mean: the sum of their
                ' squared deviations is the sample variance divided by the number of measurements.
                Dim SampleVariance As Double = Enumerable.Range(0, 3).Sum(Function(k) (S(k, rr, cc) - m) ^ 2) / 2
                Dim FromFiles As Double = CV.Sum(Function(M1) (M1(rr, cc) - Mean(rr, cc)) ^ 2)
                Assert.True(Near(SampleVariance / 3, FromFiles, 0.000001), $"row {r} col {c}: {FromFiles} vs {SampleVariance / 3}")
            Next
        Next
    End Sub
End Class
