Imports System.IO

''' <summary>
''' Form1's start state, its menu file (File New/Open/Save/Save As, the form's settings as a .cdp
''' menu like the suite's other menus), the Browse buttons of the embedding and total tabs, and the
''' file checks that show each tab's go or stop picture and enable Calculate.
''' </summary>
Partial Public Class Form1

    ''' <summary>The modes of ComboBoxTotal, in the combo's order.</summary>
    Public Enum TotalModes
        TotalS = 0
        TotalJsigma = 1
    End Enum

    ''' <summary>The embedding networks of ComboBoxEmbedNetwork, in the combo's order.</summary>
    Public Enum EmbedNetwork
        SP1 = 0
        SolVect = 1
        Gardaren2PortDir = 2
        CircuitSim = 3
        Pads = 4
    End Enum

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' No results until Calculate has run.
        ResultsToolStripMenuItem.Enabled = False
        SetStartState()
    End Sub

    ''' <summary>
    ''' A new problem: two two-port error boxes, uncorrected DUT S-parameters, a second-tier
    ''' calibration (no switch terms) and empty perturbation lists.
    ''' </summary>
    Private Sub SetStartState()
        TextBoxEmbed_CircuitSimPert.Text = ""
        TextBoxTotal_SDUTPert.Text = ""
        ComboBoxEmbedNetwork.SelectedIndex = EmbedNetwork.SP1
        ComboBoxTotal.SelectedIndex = TotalModes.TotalS
        ComboBoxSwitch.SelectedIndex = 1
        RefreshForm()
    End Sub

    Private Sub NewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewToolStripMenuItem.Click
        CustomFormControls.MenuModule.NewMenu(Me, MenuStrip1, True, "MenuItem")
        MenuFile = ""
        Me.Text = "CalibrateDUT Plus"
        SetStartState()
    End Sub

    Private Sub OpenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem.Click
        OpenFileDialog1.Title = "Open CalibrateDUT Plus menu."
        OpenFileDialog1.Filter = "CalibrateDUT Plus menu|*.cdp|All files|*.*"
        OpenFileDialog1.FilterIndex = 1
        OpenFileDialog1.Multiselect = False
        OpenFileDialog1.FileName = ""
        If My.Computer.FileSystem.DirectoryExists(CurrentSaveDirectory) Then OpenFileDialog1.InitialDirectory = CurrentSaveDirectory
        If OpenFileDialog1.ShowDialog() = DialogResult.Cancel Then Exit Sub
        ' A file that is not a menu shows its message and leaves the form, title and menu file as they were.
        If CustomFormControls.MenuModule.OpenMenuReturnArchive(Me, MenuStrip1, OpenFileDialog1.FileName, True, "MenuItem", False, Nothing) Is Nothing Then Exit Sub
        MenuFile = OpenFileDialog1.FileName
        ShowMenuFile()
        RefreshForm()
    End Sub

    Private Sub SaveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToolStripMenuItem.Click
        SaveNow(False)
    End Sub

    Private Sub SaveAsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAsToolStripMenuItem.Click
        SaveNow(True)
    End Sub

    ''' <summary>
    ''' Saves the form's settings to MenuFile; the name is asked for on Save As or when the menu has
    ''' none yet.
    ''' </summary>
    Private Sub SaveNow(ByVal SaveAs As Boolean)
        If SaveAs Or MenuFile = "" Then
            SaveFileDialog1.Title = "Save CalibrateDUT Plus menu."
            SaveFileDialog1.Filter = "CalibrateDUT Plus menu|*.cdp"
            SaveFileDialog1.FilterIndex = 1
            SaveFileDialog1.DefaultExt = "cdp"
            SaveFileDialog1.OverwritePrompt = True
            SaveFileDialog1.FileName = Path.GetFileName(MenuFile)
            If My.Computer.FileSystem.DirectoryExists(CurrentSaveDirectory) Then SaveFileDialog1.InitialDirectory = CurrentSaveDirectory
            If SaveFileDialog1.ShowDialog() = DialogResult.Cancel Then Exit Sub
            MenuFile = SaveFileDialog1.FileName
        End If
        CustomFormControls.MenuModule.SaveMenu(Me, MenuStrip1, MenuFile, "MenuItem", Nothing, Nothing, Nothing, My.Application.Info.Version.ToString, Nothing)
        ShowMenuFile()
    End Sub

    Private Sub ShowMenuFile()
        Me.Text = "CalibrateDUT Plus - " & Path.GetFileName(MenuFile)
        CurrentSaveDirectory = Path.GetDirectoryName(MenuFile)
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Asks for one file and puts its path in Box. Returns False when the user cancels, leaving Box
    ''' as it was. With MultiSelect the chosen paths go one per line.
    ''' </summary>
    Private Function BrowseFile(ByVal Title As String, ByVal Filter As String, ByVal Box As TextBox, Optional ByVal MultiSelect As Boolean = False) As Boolean
        OpenFileDialog1.Title = Title
        OpenFileDialog1.Filter = Filter & "|All files|*.*"
        OpenFileDialog1.FilterIndex = 1
        OpenFileDialog1.Multiselect = MultiSelect
        OpenFileDialog1.FileName = Path.GetFileName(Box.Text)
        If OpenFileDialog1.ShowDialog() = DialogResult.Cancel Then Return False
        Box.Text = String.Join(vbCrLf, OpenFileDialog1.FileNames)
        Return True
    End Function

    Private Function BrowseFolder(ByVal Description As String, ByVal Box As TextBox) As Boolean
        FolderBrowserDialog1.Description = Description
        If FolderBrowserDialog1.ShowDialog() = DialogResult.Cancel Then Return False
        Box.Text = FolderBrowserDialog1.SelectedPath
        Return True
    End Function

    ''' <summary>
    ''' Asks for the files of the chosen embedding network in the order of its boxes; the optional
    ''' ones (isolation, perturbed simulations) may be cancelled.
    ''' </summary>
    Private Sub ButtonEmbedBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonEmbedBrowse.Click
        Const SParameters As String = "Two-port S-parameters|*.s2p;*.txt"
        Select Case ComboBoxEmbedNetwork.SelectedIndex
            Case EmbedNetwork.SP1
                If BrowseFile("Select the port-1 error box.", SParameters, TextEmbed_SP1) AndAlso
                   BrowseFile("Select the port-2 error box.", SParameters, TextEmbed_SP2) AndAlso
                   BrowseFile("Select optional isolation outside the fixture.", SParameters, TextEmbed_Plain_IsolationOutside) Then
                    BrowseFile("Select optional isolation inside the fixture.", SParameters, TextEmbed_Plain_IsolationInside)
                End If
            Case EmbedNetwork.SolVect
                If BrowseFile("Select the StatistiCAL Plus solution vector.", "Solution vector|*.txt", TextEmbed_SolVect) Then
                    BrowseFile("Select the StatistiCAL Plus covariance matrix.", "Covariance matrix|*.txt;*.bin", TextEmbed_CovMat)
                End If
            Case EmbedNetwork.Gardaren2PortDir
                If BrowseFolder("Select the directory with the perturbed 2-ports.", TextEmbed_Gardaren2PortDir) AndAlso
                   BrowseFile("Select optional isolation outside the fixture.", SParameters, TextEmbed_GardarenIsolationOutside) Then
                    BrowseFile("Select optional isolation inside the fixture.", SParameters, TextEmbed_GardarenIsolationInside)
                End If
            Case EmbedNetwork.CircuitSim
                If BrowseFile("Select the four-port circuit simulation.", "Four-port S-parameters|*.s4p;*.txt", TextEmbed_CircuitSim) Then
                    BrowseFile("Select optional perturbed four-port circuit simulations.", "Four-port S-parameters|*.s4p;*.txt", TextBoxEmbed_CircuitSimPert, True)
                End If
            Case EmbedNetwork.Pads
                BrowseFile("Select the measurement of the pads.", SParameters, TextEmbed_Pads)
        End Select
        RefreshForm()
    End Sub

    ''' <summary>Asks for the files of the chosen total-network mode in the order of its boxes.</summary>
    Private Sub ButtonTotalBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonTotalBrowse.Click
        Select Case ComboBoxTotal.SelectedIndex
            Case TotalModes.TotalS
                BrowseFile("Select the uncorrected S-parameters of the DUTs.", "Two-port S-parameters|*.s2p;*.txt", TextTotal_S, True)
            Case TotalModes.TotalJsigma
                If BrowseFile("Select the calibrated S-parameters.", "Two-port S-parameters|*.s2p;*.txt", TextTotal_TotalS) AndAlso
                   BrowseFile("Select the J Sigma matrix.", "J Sigma matrix|*.bin;*.txt", TextTotal_JSigmaMatrix) Then
                    BrowseFile("Select the block-diagonal J Sigma matrix.", "J Sigma matrix|*.bin;*.txt", TextTotal_JSigmaBDMat)
                End If
            Case 2
                BrowseFolder("Select the directory with the 2-port solutions and their index file.", TextTotal_Gardaren2PortDir)
        End Select
        RefreshForm()
    End Sub

    Private Sub RefreshForm()
        CheckFiles()
        ChangePicture()
    End Sub

    ''' <summary>
    ''' The boxes of the modes of each tab share locations, so only the chosen mode's boxes are
    ''' shown. A tab shows its go picture when the files its mode needs exist (optional files may be
    ''' empty), and Calculate is enabled when all three tabs are ready.
    ''' </summary>
    Private Sub CheckFiles()
        Dim Embed As Integer = ComboBoxEmbedNetwork.SelectedIndex
        ShowControls(Embed = EmbedNetwork.SP1, LabelEmbed_SP1, TextEmbed_SP1, LabelEmbed_SP2, TextEmbed_SP2, LabelEmbed_Plain_IsolationOutside, TextEmbed_Plain_IsolationOutside, LabelEmbed_Plain_IsolationInside, TextEmbed_Plain_IsolationInside)
        ShowControls(Embed = EmbedNetwork.SolVect, LabelEmbed_SolVect, TextEmbed_SolVect, LabelEmbed_CovMat, TextEmbed_CovMat, CheckInteriorModel)
        ShowControls(Embed = EmbedNetwork.Gardaren2PortDir, LabelEmbed_Gardaren2PortDir, TextEmbed_Gardaren2PortDir, LabelEmbed_GardarenIsolationOutside, TextEmbed_GardarenIsolationOutside, LabelEmbed_GardarenIsolationInside, TextEmbed_GardarenIsolationInside)
        ShowControls(Embed = EmbedNetwork.CircuitSim, LabelEmbed_CircuitSim, TextEmbed_CircuitSim, LabelBoxEmbed_CircuitSimPert, TextBoxEmbed_CircuitSimPert)
        ShowControls(Embed = EmbedNetwork.Pads, Label_Pads, TextEmbed_Pads)
        Select Case Embed
            Case EmbedNetwork.SP1
                EmbedGo = Exists(TextEmbed_SP1.Text) And Exists(TextEmbed_SP2.Text) And ExistsOrEmpty(TextEmbed_Plain_IsolationOutside.Text) And ExistsOrEmpty(TextEmbed_Plain_IsolationInside.Text)
            Case EmbedNetwork.SolVect
                EmbedGo = Exists(TextEmbed_SolVect.Text) And Exists(TextEmbed_CovMat.Text)
            Case EmbedNetwork.Gardaren2PortDir
                Dim Dir As String = TextEmbed_Gardaren2PortDir.Text
                EmbedGo = Dir <> "" AndAlso (Exists(Dir & "\SA.txt") And Exists(Dir & "\SB.txt") And Exists(Dir & "\EB\index.txt")) And ExistsOrEmpty(TextEmbed_GardarenIsolationOutside.Text) And ExistsOrEmpty(TextEmbed_GardarenIsolationInside.Text)
            Case EmbedNetwork.CircuitSim
                EmbedGo = Exists(TextEmbed_CircuitSim.Text) And AllExist(TextBoxEmbed_CircuitSimPert.Lines)
            Case EmbedNetwork.Pads
                EmbedGo = Exists(TextEmbed_Pads.Text)
            Case Else
                EmbedGo = False
        End Select

        Dim Total As Integer = ComboBoxTotal.SelectedIndex
        ShowControls(Total = TotalModes.TotalS, LabelTotal_S, TextTotal_S, LabelBoxTotal_SDUTPert, TextBoxTotal_SDUTPert, AddPertrubed)
        ShowControls(Total = TotalModes.TotalJsigma, LabelTotal_TotalS, TextTotal_TotalS, LabelTotal_JSigmaMatrix, TextTotal_JSigmaMatrix, LabelTotal_JSigmaBDMat, TextTotal_JSigmaBDMat)
        ShowControls(Total = 2, LabelTotal_Gardaren2PortDir, TextTotal_Gardaren2PortDir)
        ShowControls(False, LabelTotal_SolVectDUT, TextTotal_SolVectDUT, LabelTotal_CovMatDUT, TextTotal_CovMatDUT)
        Select Case Total
            Case TotalModes.TotalS
                TotalGo = TextTotal_S.Lines.Count > 0 AndAlso AllExist(TextTotal_S.Lines) And AllExist(TextBoxTotal_SDUTPert.Lines)
            Case TotalModes.TotalJsigma
                TotalGo = Exists(TextTotal_TotalS.Text) And Exists(TextTotal_JSigmaMatrix.Text) And Exists(TextTotal_JSigmaBDMat.Text)
            Case 2
                TotalGo = TextTotal_Gardaren2PortDir.Text <> "" AndAlso Exists(TextTotal_Gardaren2PortDir.Text & "\index.txt")
            Case Else
                TotalGo = False
        End Select

        Dim FirstTier As Boolean = ComboBoxSwitch.SelectedIndex = 0
        ShowControls(FirstTier, LabelEmbed_SwitchTerms, TextEmbed_SwitchTerms, LabelEmbed_IsolationTerms, TextEmbed_IsolationTerms)
        SwitchGo = ComboBoxSwitch.SelectedIndex = 1 Or (FirstTier And Exists(TextEmbed_SwitchTerms.Text) And ExistsOrEmpty(TextEmbed_IsolationTerms.Text))

        PictureEmbedGo.Visible = EmbedGo
        PictureEmbedStop.Visible = Not EmbedGo
        PictureBox_TotalGo.Visible = TotalGo
        PictureBox_TotalStop.Visible = Not TotalGo
        PictureBoxSwitchGo.Visible = SwitchGo
        PictureBoxSwitchStop.Visible = Not SwitchGo
        ButtonCalculate.Enabled = EmbedGo And TotalGo And SwitchGo
    End Sub

    Private Shared Sub ShowControls(ByVal Show As Boolean, ByVal ParamArray Controls() As Control)
        For Each c As Control In Controls
            c.Visible = Show
        Next
    End Sub

    Private Shared Function Exists(ByVal FileName As String) As Boolean
        Return FileName <> "" AndAlso My.Computer.FileSystem.FileExists(FileName)
    End Function

    Private Shared Function ExistsOrEmpty(ByVal FileName As String) As Boolean
        Return FileName = "" OrElse My.Computer.FileSystem.FileExists(FileName)
    End Function

    Private Shared Function AllExist(ByVal FileNames() As String) As Boolean
        Return FileNames.All(Function(f) Exists(f))
    End Function

End Class
