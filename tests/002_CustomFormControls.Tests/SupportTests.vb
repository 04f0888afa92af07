Public Class SupportTests
    <Theory>
    <InlineData("2+3*4", 14.0)>
    <InlineData("sqrt(16)", 4.0)>
    <InlineData("7 mod 3", 1.0)>
    Public Sub EvaluateComputesExpressions(Expression As String, Expected As Double)
        Dim Value As Double
        Assert.NotEqual(0, New Evaluate().e_eval(Expression, Value))
        Assert.Equal(Expected, Value, 12)
    End Sub

    ''' <summary>
    ''' A sum-of-parameters menu over parameters A (2.5 mm) and B (4 cm), expanded as ExpandXMLMenu
    ''' leaves it.
    ''' </summary>
    Private Shared Function SumDocument(Expression As String) As XmlDocument
        Dim Doc As New XmlDocument
        Doc.LoadXml("<SumofParameters><Controls><TextExpression ControlText=""" & Expression & """/><ParameterList Count=""2"">" &
            "<Item Index=""0"" Text=""A"" Count=""2""><SubItem Index=""0"" Text=""A""/><SubItem Index=""1"" Text=""a.parameter"">" & MenuTests.ParameterXml("A", "2.5", 2, "0.1") & "</SubItem></Item>" &
            "<Item Index=""1"" Text=""B"" Count=""2""><SubItem Index=""0"" Text=""B""/><SubItem Index=""1"" Text=""b.parameter"">" & MenuTests.ParameterXml("B", "4", 1, "0.1") & "</SubItem></Item>" &
            "</ParameterList></Controls></SumofParameters>")
        Return Doc
    End Function

    <Theory>
    <InlineData("", 0.0425)>
    <InlineData("sqrt({A}*{B}*10)", 0.0316227766016838)>
    Public Sub SumOfParametersMechanismValue(Expression As String, Expected As Double)
        Dim Sum As New SumOfParametersSupport(SumDocument(Expression))
        Assert.Equal(Expected, Sum.MechanismValue(Nothing), 12)
    End Sub

    <Fact>
    Public Sub MechanismValueOfAPerturbedMechanismNeedsNoInitializingPass()
        Dim Doc As New XmlDocument
        Doc.LoadXml(MenuTests.ParameterXml("Length", "2.5", 2, "0.1"))
        Dim Freq As New RealMatrix(1, 1, "")
        Freq(1, 1) = 1
        Dim ML As New MechanismList(Freq, 1, 0)
        ML.AddName("Length", False, 0, 0.0025, 0.0001, 0)
        ML.InitializeFlag = False
        ML.IsPerturbed(0) = True
        ' Sensitivity step: value plus the rectangular limit over sqrt(3).
        Assert.Equal(0.0025 + 0.0001 / Math.Sqrt(3), New MechanismSuppport(Doc).MechanismValue(ML), 12)
    End Sub
    <Fact>
    Public Sub PCAKeepsTheCovarianceOfTheDeviationsInFewerVectors()
        ' Nominal plus three perturbed results whose deviations span only two directions.
        Dim Results(3) As RealMatrix
        For k = 0 To 3
            Results(k) = New RealMatrix(2, 3, ".s1p")
            For i = 1 To 2
                Results(k)(i, 1) = i
                Results(k)(i, 2) = 0.5 + If(k = 1 Or k = 3, 0.01 * i, 0.0)
                Results(k)(i, 3) = -0.2 + If(k = 2 Or k = 3, 0.02, 0.0)
            Next
        Next
        Dim Components = AnalysisModule.PCA(Results, 1, True, True)
        Assert.Equal(3, Components.Length)
        Assert.Equal(1.0, Components(1)(1, 1), 12)
        For a = 0 To 5
            For b = 0 To 5
                Dim Expected As Double = 0, Actual As Double = 0
                For k = 1 To 3
                    Expected += (Results(k)(a \ 3 + 1, a Mod 3 + 1) - Results(0)(a \ 3 + 1, a Mod 3 + 1)) * (Results(k)(b \ 3 + 1, b Mod 3 + 1) - Results(0)(b \ 3 + 1, b Mod 3 + 1))
                Next
                For k = 1 To 2
                    Actual += (Components(k)(a \ 3 + 1, a Mod 3 + 1) - Results(0)(a \ 3 + 1, a Mod 3 + 1)) * (Components(k)(b \ 3 + 1, b Mod 3 + 1) - Results(0)(b \ 3 + 1, b Mod 3 + 1))
                Next
                Assert.Equal(Expected, Actual, 12)
            Next
        Next
    End Sub

    ''' <summary>
    ''' The effect DragEnter leaves for one .s2p file dragged onto List.
    ''' </summary>
    Private Shared Function DragEnterEffect(List As ListView) As DragDropEffects
        Dim e As New DragEventArgs(New DataObject(DataFormats.FileDrop, New String() {"a.s2p"}), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.None)
        List.GetType().GetMethod("OnDragEnter", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(List, {e})
        Return e.Effect
    End Function

    <Fact>
    Public Sub DragEnterTakesAnyFileWithNoExtensionListAndNoneWithAnEmptyOne()
        Assert.Equal(DragDropEffects.Copy, DragEnterEffect(New FLV_FixedDetailsList(Nothing)))
        Assert.Equal(DragDropEffects.None, DragEnterEffect(New FLV_FixedDetailsList(New String() {})))
        Assert.Equal(DragDropEffects.None, DragEnterEffect(New FLV_VariableIconList(New String() {})))
        Assert.Equal(DragDropEffects.None, DragEnterEffect(New FileHorizontalListView() With {.FileExtensions = New String() {}}))
    End Sub
End Class
