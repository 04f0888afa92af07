Imports System.IO
Imports System.Xml
Imports Complex_Number_Class
Imports CustomFormControls

Partial Public Class Measurement
    Inherits System.Windows.Forms.Form

#Region "Reading the listed files"
    ''' <summary>
    ''' Reads the data a list entry names into S. An entry whose Tag holds an archive element is read
    ''' from its embedded FileMeasurement; any other entry is read from the file named by its text.
    ''' MDIF files give the real matrix of the block chosen in MDIFBlockIndex.
    ''' </summary>
    Private Sub ReadS(ByRef S As RealMatrix, ByVal SubItem As ListViewItem.ListViewSubItem)
        Dim Extension As String = Path.GetExtension(SubItem.Text).ToLower.Replace("_binary", "")
        Dim IsMDIF As Boolean = (Extension = ".mdif" Or Extension = ".mdf" Or Extension = ".xnp")
        If SubItem.Tag Is Nothing Then
            If IsMDIF Then
                Dim myMDIF As New MDIF
                myMDIF.Read(SubItem.Text)
                S = myMDIF.GetRealMatrix(MDIF_BolckNumber(), True)
            Else
                Dim myMatrix As New RealMatrix(1, 1, "")
                myMatrix.Read(SubItem.Text, Nothing)
                S = myMatrix
            End If
        Else
            ' The Tag is the FileMeasurement element itself or the SubItem element holding it.
            Dim elem As XmlElement = CType(SubItem.Tag, XmlElement)
            If elem.Name <> "FileMeasurement" AndAlso elem.SelectSingleNode("FileMeasurement") IsNot Nothing Then
                elem = CType(elem.SelectSingleNode("FileMeasurement"), XmlElement)
            End If
            Dim myFile As New FileMeasurementSupport(elem.OwnerDocument, elem)
            If IsMDIF Then
                S = myFile.getMDIF.GetRealMatrix(MDIF_BolckNumber(), True)
            Else
                S = myFile.getSParams
            End If
        End If
    End Sub
#End Region

#Region "Confidence ellipse"
    ''' <summary>
    ''' Fills x and y with the closed ellipse of the points p around (xc, yc) whose squared
    ''' Mahalanobis distance (p - c)' C^-1 (p - c) equals cond, for the 2 x 2 covariance C. With the
    ''' Cholesky factor C = L L' the points are c + sqrt(cond) L (cos t, sin t).
    ''' </summary>
    Private Sub Elipse(ByVal xc As Double, ByVal yc As Double, ByVal C As RealMatrix, ByRef x As RealMatrix, ByRef y As RealMatrix, ByVal cond As Double)
        Dim L11 As Double = Math.Sqrt(C.Element(1, 1))
        Dim L21 As Double = C.Element(2, 1) / L11
        Dim L22 As Double = Math.Sqrt(C.Element(2, 2) - L21 * L21)
        Dim r As Double = Math.Sqrt(cond)
        For i As Integer = 1 To x.NRows
            Dim t As Double = 2 * Math.PI * (i - 1) / (x.NRows - 1)
            x.Element(i, 1) = xc + r * L11 * Math.Cos(t)
            y.Element(i, 1) = yc + r * (L21 * Math.Cos(t) + L22 * Math.Sin(t))
        Next
    End Sub
#End Region

#Region "Handlers"
    ''' <summary>
    ''' A new parameter, plot type or curve set redraws the plot, unless the selections are being set
    ''' together (SavePlotToDisk) or the form is being filled.
    ''' </summary>
    Private Sub PlotSelection_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SParamSelectComboBox.SelectedIndexChanged, PlotTypeComboBox.SelectedIndexChanged, SelectCurvesComboBox.SelectedIndexChanged
        If SuspendChangeHandler Or mySuspendPlotting Or SupressPlotting Then Exit Sub
        If AllOKToSave() Then
            UpdatePlot(True)
        End If
    End Sub

    ''' <summary>
    ''' Switches the histogram between counts and a probability density.
    ''' </summary>
    Private Sub PlotProbabilityDensityFunctionToolStripMenuItem_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PlotProbabilityDensityFunctionToolStripMenuItem.CheckedChanged
        If SuspendChangeHandler Then Exit Sub
        If SelectCurvesComboBox.SelectedIndex = 11 And AllOKToSave() Then
            UpdatePlot(False)
        End If
    End Sub

    Private Sub NewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewToolStripMenuItem.Click
        StartNewMenu(My.Application.Info.AssemblyName, My.Application.Info.Version.ToString, "")
        AddNewImages()
    End Sub

    ''' <summary>
    ''' Saves the phase and magnitude plots and the unperturbed measurement into a chosen folder.
    ''' </summary>
    Private Sub SaveAllToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAllToolStripMenuItem.Click
        FolderBrowserDialog1.ShowNewFolderButton = True
        FolderBrowserDialog1.Description = "Save plots and summary scattering parameters"
        If FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
        If Not My.Computer.FileSystem.DirectoryExists(FolderBrowserDialog1.SelectedPath) Then Exit Sub

        Dim CurrentSParams As New RealMatrix(1, 1, "")
        ReadS(CurrentSParams, flvMeasSParams.Items(0).SubItems(1))
        Dim Extension As String = Path.GetExtension(flvMeasSParams.Items(0).SubItems(1).Text).ToLower
        CurrentSParams.PlotPhase(MeasurementName.Text, FolderBrowserDialog1.SelectedPath + "\PhasePlot.png")
        CurrentSParams.PlotdB(MeasurementName.Text, FolderBrowserDialog1.SelectedPath + "\MagnitudePlot.png")
        CurrentSParams.Write(FolderBrowserDialog1.SelectedPath + "\" + MeasurementName.Text + Extension, Nothing)
    End Sub

    ''' <summary>
    ''' Writes the unperturbed two-port as PNA, R&amp;S and WinCal calibration-standard definitions.
    ''' </summary>
    Private Sub SaveAsVNADefinitionsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAsVNADefinitionsToolStripMenuItem.Click
        FolderBrowserDialog1.ShowNewFolderButton = True
        FolderBrowserDialog1.Description = "Save VNA definitions"
        If FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
        If Not My.Computer.FileSystem.DirectoryExists(FolderBrowserDialog1.SelectedPath) Then Exit Sub

        Dim CurrentSParams As New RealMatrix(1, 1, "")
        ReadS(CurrentSParams, flvMeasSParams.Items(0).SubItems(1))
        Dim FileNameStart As String = FolderBrowserDialog1.SelectedPath + "\" + MeasurementName.Text
        Try
            CurrentSParams.SavePNADefinition(FileNameStart + "_Definition_PNA.dat")
            CurrentSParams.SaveRSDefinition(FileNameStart + "_Definition_RS.s1p")
            CurrentSParams.SaveWinCalDefinition(FileNameStart + "_Definition_WinCal.s4p")
        Catch ex As ApplicationException
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Corrected Measurement")
        End Try
    End Sub
#End Region

End Class
