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
End Class
