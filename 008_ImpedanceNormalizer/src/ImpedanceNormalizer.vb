Imports System.IO
Imports Complex_Number_Class
Imports Complex_Number_Class.modComplexFunctions
Imports System.Windows.Forms
Public Class ImpedanceNormalizer

    'Description: lets the user select the scattering-parameter files to be renormalized
    Private Sub BrowseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BrowseButton.Click
        OpenFileDialog1.Title = "Select the scattering-parameter measurements to be renormalized."
        OpenFileDialog1.Filter = "Scattering-parameter files|*.s2p|Text files|*.txt|All files|*.*"
        OpenFileDialog1.Multiselect = True
        ' This clears the designer's default "OpenFileDialog1" name.
        OpenFileDialog1.FileName = ""
        If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.Cancel Then
            Call RefreshScreen()
            Exit Sub
        End If
        'put the paths of the selected files in the ToBeNormalized text box,
        'separated by line breaks
        ToBeNormalized.Text = ""
        For x = 0 To OpenFileDialog1.FileNames.Count - 1
            ToBeNormalized.Text = ToBeNormalized.Text & OpenFileDialog1.FileNames(x)
            ' No trailing line break is added, so Lines has no empty last entry to fail the
            ' FileExists check in RefreshScreen.
            If x < OpenFileDialog1.FileNames.Count - 1 Then _
                ToBeNormalized.Text = ToBeNormalized.Text & vbCrLf
        Next
        Call RefreshScreen()
        Button1.Focus()
    End Sub

    Private Sub RenormalizeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RenormalizeButton.Click
        ToolStripStatusLabel1.Text = "Calculating."
        ToolStripProgressBar1.Value = 0
        ' There is one step for reading the impedance file, plus one per file.
        ToolStripProgressBar1.Maximum = ToBeNormalized.Lines.Count + 1

        'read the NewImpedance vector measurement from the user-specified location
        Dim NewImpedanceVector As New RealMatrix(1, 1, "")
        NewImpedanceVector.Read(NewImpedance.Text, Nothing)
        'place the values loaded in the NewImpedanceVector object by RealMatrix.Read into
        'column vectors named NewFreqs, Z0Real, and Z0Imag:
        Dim Z0Real As New RealMatrix(NewImpedanceVector.NRows, 1, "")
        Dim Z0Imag As New RealMatrix(NewImpedanceVector.NRows, 1, "")
        Dim NewFreqs As New RealMatrix(NewImpedanceVector.NRows, 1, "")
        ' The impedance file needs at least three columns: frequency, real part and imaginary
        ' part.
        For j = 1 To NewImpedanceVector.NRows
            NewFreqs.Element(j, 1) = NewImpedanceVector.Element(j, 1)
            Z0Real.Element(j, 1) = NewImpedanceVector.Element(j, 2)
            Z0Imag.Element(j, 1) = NewImpedanceVector.Element(j, 3)
        Next
        ToolStripProgressBar1.Value += 1
        'varible that we'll load the S-parameters from the file being renormalized
        'into
        Dim v As New RealMatrix(1, 1, "")
        Dim SpOldDUT As New ComplexMatrix(2, 2)
        Dim Port1Adapter As New ComplexMatrix(2, 2)
        Dim Port2Adapter As New ComplexMatrix(2, 2)

        Dim fs As RealMatrix = New RealMatrix(1, 1, "")

        For i = 0 To ToBeNormalized.Lines.Count - 1
            'loop through the files to be renormalized
            Dim currentfilename As String = ToBeNormalized.Lines(i)
            ' GetFileNameWithoutExtension drops the folder, so the output is written to the
            ' current working directory, not next to the source.
            Dim newfilename = Path.GetFileNameWithoutExtension(currentfilename) & NewExtension.Text

            'read current file into v variable:
            v.Read(currentfilename, Nothing)

            'place frequency vector in fs matrix: this keeps frequency vector read
            'in the to-be-normalized files intact.
            fs = v.Vector(1)

            Dim z0oldcmplx As Complex
            z0oldcmplx = New Complex()

            Dim interpZ0Real, interpZ0Imag As RealMatrix
            interpZ0Real = New RealMatrix(v.NRows, 1, "")
            interpZ0Imag = New RealMatrix(v.NRows, 1, "")
            ' The impedance is resampled at each file's own frequencies, so row j here matches row
            ' j of v even when files use different frequency grids.
            interpZ0Real = Linterp(fs, Z0Real, NewFreqs, False)
            interpZ0Imag = Linterp(fs, Z0Imag, NewFreqs, False)

            For j = 1 To v.NRows

                SpOldDUT = v.SMatrix(j)

                ' The interpolated pair is used directly as the adapter's S11 and is not converted
                ' from ohms, so the file must already hold it in that form.
                z0oldcmplx = toComplex(interpZ0Real.Element(j, 1), interpZ0Imag.Element(j, 1))

                Port1Adapter.Element(1, 1) = z0oldcmplx 'upper left diagonal
                Port1Adapter.Element(2, 2) = -z0oldcmplx 'lower rt diagonal
                ' Each adapter is lossless with |S11| = |S22|, so S21 = sqrt(1 - S11^2). For S11 =
                ' 0.2 this gives sqrt(0.96), about 0.98.
                Port1Adapter.Element(1, 2) = Sqrt(1 - z0oldcmplx * z0oldcmplx) 'upper rt diagonal
                ' The adapter is reciprocal, so S21 equals S12.
                Port1Adapter.Element(2, 1) = Port1Adapter.Element(1, 2) 'lower left diagonal

                Port2Adapter.Element(1, 1) = -z0oldcmplx
                Port2Adapter.Element(2, 2) = z0oldcmplx
                Port2Adapter.Element(1, 2) = Sqrt(1 - z0oldcmplx * z0oldcmplx)
                Port2Adapter.Element(2, 1) = Port2Adapter.Element(1, 2)


                ' Order matters because cascading is not commutative: the first adapter goes on
                ' port 1 and the second on port 2, so the measured two-port sits between them.
                SpOldDUT = CascadeSParams(CascadeSParams(Port1Adapter, SpOldDUT), Port2Adapter)

                ' The result is written back into v, so v.Write keeps the file's original
                ' frequency column.
                v.SMatrix(j) = SpOldDUT

            Next
            v.Write(newfilename, Nothing)  'save the file
            ToolStripProgressBar1.Value += 1
        Next
        ToolStripStatusLabel1.Text = "Done."
    End Sub

    'Description: lets the user select the file holding the new reference impedance
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The dialog is shared with BrowseButton, so the title, filter and Multiselect are set
        ' again each time.
        OpenFileDialog1.Title = "Select the reflection coefficient defining the match standard."
        OpenFileDialog1.Filter = "Scattering-parameter files|*.s2p|Text files|*.txt|All files|*.*"
        OpenFileDialog1.Multiselect = False
        OpenFileDialog1.FileName = ""
        If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.Cancel Then
            Call RefreshScreen()
            Exit Sub
        End If
        NewImpedance.Text = OpenFileDialog1.FileName
        Call RefreshScreen()
    End Sub

    Private Sub RefreshScreen()
        ToolStripProgressBar1.Value = 0
        ToolStripStatusLabel1.Text = ""

        'Description: disable the Renormalize button if the ToBeNormalized text box is empty
        If ToBeNormalized.Lines.Count = 0 Then
            RenormalizeButton.Enabled = False
            Exit Sub
        End If
        For i = 0 To ToBeNormalized.Lines.Count - 1
            If Not My.Computer.FileSystem.FileExists(ToBeNormalized.Lines(i)) Then
                'if any of the listed files no longer exists, disable the Renormalize button
                RenormalizeButton.Enabled = False
                Exit Sub
            End If
        Next
        If Not My.Computer.FileSystem.FileExists(NewImpedance.Text) Then
            RenormalizeButton.Enabled = False
            Exit Sub
        End If

        RenormalizeButton.Enabled = True
    End Sub

    Private Sub ImpedanceNormalizer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        BrowseButton.Focus()
    End Sub

End Class
