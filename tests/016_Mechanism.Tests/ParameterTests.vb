''' <summary>
''' Builds a Parameter form's menu of 2.5 with a 0.1 limit and saves it. It then checks that
''' CustomFormControls.MechanismSuppport, built from the saved XML, reports the value scaled to
''' 0.0025, and that the descriptive and mechanism names are both stored as Length.
''' </summary>
Public Class ParameterTests
    <Fact>
    Public Sub SavedParameterIsReadBackByTheMechanismSupport()
        ' A fixed name in the temp folder, deleted as soon as the document has been loaded.
        Dim FileName As String = Path.Combine(Path.GetTempPath(), "016_length.parameter")
        Using Form As New Mechanism.Parameter
            ' 2.5 mm, rectangular limit 0.1 mm.
            Form.StartNewMenu("Length", "2.5", "0.1", 2, 0)
            Form.SaveMenuHere(FileName)
        End Using
        Dim Doc As New XmlDocument
        Doc.Load(FileName)
        ' The checks below read only the document held in memory.
        File.Delete(FileName)
        Dim Support As New CustomFormControls.MechanismSuppport(Doc)
        ' Compared to 12 decimal places.
        Assert.Equal(0.0025, Support.MechanismValue(), 12)
        Assert.Equal("Length", Doc.SelectSingleNode("/Parameter/Controls/DescriptiveName").Attributes("ControlText").Value)
        ' Correlations follow the saved mechanism name, here the descriptive name (StartNewMenu sets
        ' the override).
        Assert.Equal("Length", Doc.SelectSingleNode("/Parameter/Controls/MechanismName").Attributes("ControlText").Value)
    End Sub
End Class
