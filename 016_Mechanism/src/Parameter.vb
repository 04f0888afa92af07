' Provides a form for editing one uncertainty parameter: a nominal value, units, a distribution
' type with its limit, degrees of freedom, and a name, which it saves to and loads from parameter
' menu files. The shared helpers NewMenu, OpenMenu and SaveMenu do the clearing, loading and
' writing of the form's controls. The fields MenuFile and CurrentSaveDirectory carry the current
' file and folder between the menu handlers, and the title bar always shows the current file name.
' Changing the distribution type or its limit recomputes the standard uncertainty label. Other
' code can fill the form with StartNewMenu and write it out with SaveMenuHere, without any
' dialogs.
Imports CustomFormControls
Imports Complex_Number_Class

Public Class Parameter
    Dim myValue As Double = 0
    Dim myValuePerturbedOrthogonal As Double = 0
    ''' <summary>
    ''' Folder of the last file opened or saved, used as the starting folder of the file dialogs.
    ''' </summary>
    Private CurrentSaveDirectory As String = ""
    ''' <summary>
    ''' Path of the current parameter file; an empty string means the form has not been saved or
    ''' loaded yet.
    ''' </summary>
    Private MenuFile As String = ""


    Private Sub Mechanism_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        DistributionType.SelectedIndex = 0
        HelpProvider1.HelpNamespace = Application.StartupPath & "\PELSALIO Microwave Uncertainty Framework.chm"

        'Current Directory is read only for Click-once deployment, so load files from command line if specified.
        Dim s As String = "", s1 As String
        ' Arguments are joined with single spaces, so a file path containing spaces that was split
        ' into several arguments is rebuilt as one path.
        For Each s1 In My.Application.CommandLineArgs
            If s <> "" Then s = s & " "
            s = s & s1
        Next
        If My.Computer.FileSystem.FileExists(s) Then
            myOpenMenu(s)
        End If

    End Sub

    Private Sub DistributionType_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles DistributionType.SelectedIndexChanged
        ' Degrees of freedom can only be edited for index 3 (Gaussian). Every other type forces
        ' the text to "Infinite", which AllOKToSave accepts as a valid value.
        If DistributionType.SelectedIndex = 3 Then
            Label2.Enabled = True
            dof.Enabled = True
        Else
            Label2.Enabled = False
            dof.Enabled = False
            dof.Text = "Infinite"
        End If
        UpDateUncert()
    End Sub

    ''' <summary>
    ''' Converts the distribution limit into a standard uncertainty for the selected type. For
    ''' example, a rectangular limit of 0.3 gives 0.3/√3 ≈ 0.1732, and an arc-sine limit of 0.3
    ''' gives about 0.2121. A non-numeric limit shows "(undefined)".
    ''' </summary>
    Private Sub UpDateUncert()
        Dim d As Double = 0
        Dim s As Double = myValue
        If IsNumericInternational(DistributionLimits.Text) Then
            Select Case DistributionType.SelectedIndex
                Case 0 'Rectangular
                    d = ValInternational(DistributionLimits.Text) / Math.Sqrt(3)
                Case 1 'Arc-sine
                    d = ValInternational(DistributionLimits.Text) / Math.Sqrt(2)
                Case 2 'Bernoulli
                    d = ValInternational(DistributionLimits.Text)
                Case 3 'Gaussian
                    d = ValInternational(DistributionLimits.Text)
                Case 4 '2-D Uniform-Distribution Radius
                    d = ValInternational(DistributionLimits.Text)
                Case 5 '2-D Gaussian-Distribution Radius
                    ' Scales the limit by the square root of a fixed constant, so a limit of 1
                    ' gives about 0.655.
                    d = ValInternational(DistributionLimits.Text) * Math.Sqrt(0.42920367320510344)
            End Select
            StandardUncertainty.Text = "Standard Uncertainty: " & d.ToString
        Else
            StandardUncertainty.Text = "Standard Uncertainty: (undefined)"
        End If
    End Sub

    ''' <summary>
    ''' Returns True when the value, the limit and the degrees of freedom are valid, and the name is
    ''' not blank while the override is checked. Otherwise the user is asked, and OK lets the save
    ''' continue anyway.
    ''' </summary>
    Private Function AllOKToSave() As Boolean
        Dim RVal As Boolean
        RVal = IsNumericInternational(MechanismValue.Text)
        RVal = RVal And IsNumericInternational(DistributionLimits.Text)
        RVal = RVal And (IsNumericInternational(dof.Text) Or dof.Text = "Infinite")
        If OverrideUniqueName.Checked And DescriptiveName.Text = "" Then RVal = False
        If Not RVal Then RVal = MsgBox("Data on form incorrectly entered. Continue?", MsgBoxStyle.Information Or MsgBoxStyle.OkCancel, Me.Text) = vbOK
        AllOKToSave = RVal
    End Function

    Private Sub SaveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToolStripMenuItem.Click
        If AllOKToSave() Then
            ' An empty or deleted MenuFile fails FileExists, so a new form, or one whose file has
            ' gone, asks for a path. An existing file is overwritten without a prompt.
            If Not My.Computer.FileSystem.FileExists(MenuFile) Then
                SaveFileDialog1.Title = "Save parameter menu."
                SaveFileDialog1.Filter = "Parameter Menu Files|*.parameter|All files|*.*"
                SaveFileDialog1.OverwritePrompt = False
                If My.Computer.FileSystem.DirectoryExists(CurrentSaveDirectory) Then SaveFileDialog1.InitialDirectory = CurrentSaveDirectory
                If SaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub
                MenuFile = SaveFileDialog1.FileName
            End If

            ' MechanismName is set before SaveMenu runs, so the saved name is either the
            ' descriptive name or the full file path.
            If OverrideUniqueName.Checked Then MechanismName.Text = DescriptiveName.Text Else MechanismName.Text = MenuFile
            SaveMenu(Me, MenuStrip1, MenuFile, "MenuItem", , , , My.Application.Info.Version.ToString)
            Text = "Parameter"
            If MenuFile <> "" Then
                CurrentSaveDirectory = IO.Path.GetDirectoryName(MenuFile)
                Text = Text & " - " & IO.Path.GetFileName(MenuFile)
            End If
        End If
    End Sub

    Private Sub SaveAsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAsToolStripMenuItem.Click
        If AllOKToSave() Then
            SaveFileDialog1.Title = "Save parameter menu."
            ' Unlike Save and Open, this filter offers only *.parameter files.
            SaveFileDialog1.Filter = "Parameter Menu Files|*.parameter"
            SaveFileDialog1.OverwritePrompt = False
            If My.Computer.FileSystem.DirectoryExists(CurrentSaveDirectory) Then
                SaveFileDialog1.InitialDirectory = CurrentSaveDirectory
                ' The previous file name is only filled in when the saved folder still exists.
                If MenuFile <> "" Then SaveFileDialog1.FileName = IO.Path.GetFileName(MenuFile)
            End If
            If SaveFileDialog1.ShowDialog() <> Windows.Forms.DialogResult.Cancel Then
                MenuFile = SaveFileDialog1.FileName

                If OverrideUniqueName.Checked Then MechanismName.Text = DescriptiveName.Text Else MechanismName.Text = MenuFile
                SaveMenu(Me, MenuStrip1, MenuFile, "MenuItem", , , , My.Application.Info.Version.ToString)
                Text = "Parameter"
                If MenuFile <> "" Then
                    CurrentSaveDirectory = IO.Path.GetDirectoryName(MenuFile)
                    Text = Text & " - " & IO.Path.GetFileName(MenuFile)
                End If
            End If
        End If
    End Sub

    Private Sub OpenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem.Click
        OpenFileDialog1.Title = "Open parameter menu."
        OpenFileDialog1.Filter = "Parameter Menu Files|*.parameter|All files|*.*"
        OpenFileDialog1.FileName = ""
        If My.Computer.FileSystem.DirectoryExists(CurrentSaveDirectory) Then OpenFileDialog1.InitialDirectory = CurrentSaveDirectory
        If OpenFileDialog1.ShowDialog() <> Windows.Forms.DialogResult.Cancel Then
            myOpenMenu(OpenFileDialog1.FileName)
        End If
    End Sub

    Private Sub myOpenMenu(ByVal FileName As String)
        ' A missing file leaves the form and MenuFile unchanged. DoEvents still runs, so pending
        ' UI updates are processed either way.
        If My.Computer.FileSystem.FileExists(FileName) Then
            MenuFile = FileName
            OpenMenu(Me, MenuStrip1, MenuFile, True)
            Text = "Parameter"
            If MenuFile <> "" Then
                Text = Text & " - " & IO.Path.GetFileName(MenuFile)
                CurrentSaveDirectory = IO.Path.GetDirectoryName(MenuFile)
            End If
        End If
        Application.DoEvents()
    End Sub

    Private Sub NewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewToolStripMenuItem.Click
        NewMenu(Me, MenuStrip1)
        Text = "Parameter"
        ' Clearing MenuFile makes the next Save show the file dialog.
        MenuFile = ""
        Application.DoEvents()
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        AboutBox1.Show()
    End Sub

    Private Sub ContentsToolStripMenuItem_Click(sender As Object, e As System.EventArgs) Handles ContentsToolStripMenuItem.Click
        Dim HelpFileName As String = Application.StartupPath + "\PELSALIO Microwave Uncertainty Framework.chm"
        Help.ShowHelp(Me, HelpFileName, HelpNavigator.TopicId, "12")
    End Sub

    Private Sub StuffPathIntoDescriptiveNameAndSetOverrideSwitchToolStripMenuItem_Click(sender As Object, e As System.EventArgs) Handles StuffPathIntoDescriptiveNameAndSetOverrideSwitchToolStripMenuItem.Click
        ' The " ::" marker is what this handler itself inserts, so finding it suggests that a path
        ' has already been appended.
        If InStr(DescriptiveName.Text, " ::") > 0 Then
            If MsgBox("The descriptive name already appears to have a path appended to it. Continue?", MsgBoxStyle.YesNo, "Parameter set descriptive name") = MsgBoxResult.No Then
                Exit Sub
            End If
        End If
        ' When no file has been loaded or saved, the name is left alone, but the override is still
        ' switched on.
        If MenuFile <> "" Then
            If DescriptiveName.Text.Trim = "" Then
                DescriptiveName.Text = MenuFile
            Else
                DescriptiveName.Text = DescriptiveName.Text + " ::" + MenuFile
            End If
        End If
        OverrideUniqueName.Checked = True
    End Sub

    Private Sub DistributionLimits_TextChanged(sender As Object, e As System.EventArgs) Handles DistributionLimits.TextChanged
        UpDateUncert()
    End Sub

    ''' <summary>
    ''' Fills a fresh form from code. The distribution limit is set before the type, and each change
    ''' triggers UpDateUncert.
    ''' </summary>
    Public Sub StartNewMenu(ByVal UniqueName As String, ByVal NominalValue As String, ByVal DistributionLimit As String, ByVal Unit As Integer, ByVal DistType As Integer, Optional ByVal dof1 As String = "0", Optional ByVal MakeRandom As Boolean = False, Optional ByVal AlgorithmCanVaryMe As Boolean = False)
        NewMenu(Me, MenuStrip1)
        Text = "Parameter"
        MenuFile = ""
        OverrideUniqueName.Checked = True
        DescriptiveName.Text = UniqueName
        MechanismValue.Text = NominalValue
        Units.SelectedIndex = Unit
        DistributionLimits.Text = DistributionLimit
        ' The dof text is assigned before the distribution type. Any type other than 3 then
        ' replaces it with "Infinite", so dof1 only survives for the Gaussian type.
        dof.Text = dof1
        DistributionType.SelectedIndex = DistType
        MakeMeRandom.Checked = MakeRandom
        AllowCalAlgToVary.Checked = AlgorithmCanVaryMe
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Saves to FileName without a dialog. It still runs AllOKToSave, which can show the
    ''' confirmation box when the form data is invalid.
    ''' </summary>
    Public Sub SaveMenuHere(ByVal FileName As String)
        MenuFile = FileName
        AllOKToSave()
        If OverrideUniqueName.Checked Then MechanismName.Text = DescriptiveName.Text Else MechanismName.Text = MenuFile
        SaveMenu(Me, MenuStrip1, MenuFile, "MenuItem", , , , My.Application.Info.Version.ToString)
        Text = "Parameter"
        If MenuFile <> "" Then
            Text = Text & " - " & IO.Path.GetFileName(MenuFile)
            CurrentSaveDirectory = IO.Path.GetDirectoryName(MenuFile)
        End If
        Application.DoEvents()
    End Sub
End Class
