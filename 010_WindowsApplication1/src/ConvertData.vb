''' <summary>
''' Three button handlers each ask for measured Touchstone-style files through the shared
''' OpenFileDialog1 and SaveFileDialog1, read them with modComplexFunctions.Read, and write one
''' nine-column, two-port-style file with modComplexFunctions.Write. Button1 and Button3 put
''' one-port reflection data in the S11 slot and reflection columns from a second file in the S22
''' slot, with zeros in the four transmission columns. Button2 divides measured ratio files by
''' thru-file columns to form GR and GF, and writes them to columns 2 to 5. Each handler builds an
''' output header from the input headers, passing every line through WrittenHeaderLine, shows that
''' header in TextBox1, and plots magnitudes in dB. The dialogs keep their FileName between picks,
''' so each proposed name is derived from the file just chosen.
''' </summary>
Public Class ConvertData

    ''' <summary>
    ''' Writes frequency and S11 from the one-port file, four zero columns, then columns 2 and 3 of
    ''' the second file as the last pair. Rows are matched by index, so both files are expected to
    ''' list the same frequencies.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Creates Port-1 and Port-2 in PELSALIO format.
        Dim i, k As Integer
        Dim file11, file22 As Complex_Number_Class.RealMatrix
        file11 = New Complex_Number_Class.RealMatrix(1, 1)
        file22 = New Complex_Number_Class.RealMatrix(1, 1)
        Dim file2 As String
        Dim header11(), header22(), headerout() As String
        ' i marks the last header slot filled. Slots 0 to 2 are written before the loops, so each
        ' loop increments i before writing.
        i = 2 '  Index for data added so far.
        ' One-element placeholders. The header sizing below uses their lengths after Read has
        ' filled them.
        ReDim header11(0)
        ReDim header22(0)
        ' Get file for 11-parameters.
        OpenFileDialog1.Title = "Pick S11 file."
        OpenFileDialog1.Filter = "One-port S-parameters|*.s1p|Two-port S-Parameters|*.s2p|All files|*.*"
        OpenFileDialog1.FileName = "RawSh11.s1p"
        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
        If OpenFileDialog1.FileName = "" Then
            MsgBox("Must pick a file name.", MsgBoxStyle.Information, "Error in choosing file.")
            Exit Sub
        End If
        ' Kept because the next pick overwrites OpenFileDialog1.FileName, and this path goes into
        ' the output header.
        Dim file1 As String = OpenFileDialog1.FileName
        Complex_Number_Class.modComplexFunctions.Read(file11, OpenFileDialog1.FileName, header11, True)
        ' Get file for 22-parameters.
        OpenFileDialog1.Title = "Pick S22 file."
        file2 = OpenFileDialog1.FileName
        ' Propose next file name.
        If InStr(file2, "11") > 0 Then
            ' Swaps the first "11" found anywhere in the full path. For RawSh11.s1p, InStr returns
            ' 6, Left keeps the 5 characters "RawSh", and Right keeps 11 - 7 = 4 characters
            ' ".s1p", giving RawSh22.s1p.
            file2 = Microsoft.VisualBasic.Left(file2, InStr(file2, "11") - 1) & "22" & Microsoft.VisualBasic.Right(file2, Len(file2) - (InStr(file2, "11") + 1)) ' Replaces Sh11.s1p with Sh22.s1p
            OpenFileDialog1.FileName = file2
        End If
        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
        If OpenFileDialog1.FileName = "" Then
            MsgBox("Must pick a file name.", MsgBoxStyle.Information, "Error in choosing file.")
            Exit Sub
        End If
        Complex_Number_Class.modComplexFunctions.Read(file22, OpenFileDialog1.FileName, header22, True)
        ' Propose next file name for output file.
        file2 = OpenFileDialog1.FileName
        If InStr(file2, "22") > 0 Then
            ' Cuts the name at its first "22" and appends .s2p, so RawSh22.s1p proposes RawSh.s2p.
            ' If there is no "22", SaveFileDialog1 keeps the name it last held.
            file2 = Microsoft.VisualBasic.Left(file2, InStr(file2, "22") - 1) & ".s2p"
            SaveFileDialog1.FileName = file2
        End If
        If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
        If SaveFileDialog1.FileName = "" Then
            MsgBox("Must pick a file name.", MsgBoxStyle.Information, "Error in choosing file.")
            Exit Sub
        End If
        'Copy header data from the two files; option lines as WrittenHeaderLine gives them.
        ReDim headerout(4 + header11.GetLength(0) + header22.GetLength(0) + 1)
        ' The upper bound is 5 + n11 + n22. Three lead lines, n11 copied lines, a separator, the
        ' port-two label and n22 lines end at index 4 + n11 + n22, which leaves the last slot for
        ' the closing "!". With 2 and 3 header lines the bound is 10 and i ends at 9.
        headerout(0) = "!Scattering parameters saved in " & SaveFileDialog1.FileName
        headerout(1) = "!"
        headerout(2) = "!Port-one S-parameters from " & file1
        For k = 0 To header11.GetLength(0) - 1
            i += 1
            headerout(i) = WrittenHeaderLine(header11(k))
        Next
        i += 1
        headerout(i) = "!"
        i += 1
        headerout(i) = "!Port-two S-parameters from " & OpenFileDialog1.FileName
        For k = 0 To header22.GetLength(0) - 1
            i += 1
            headerout(i) = WrittenHeaderLine(header22(k))
        Next
        ' The closing "!" goes in the last array slot. The TextBox loop (0 to i) leaves it out,
        ' but Write receives it.
        headerout(i + 1) = "!"
        headerout(i + 1) = "!"
        TextBox1.Text = ""
        ' CR LF pairs put one header line on each TextBox1 line.
        For k = 0 To i
            TextBox1.Text = TextBox1.Text & headerout(k) & Chr(13) & Chr(10)
        Next
        ' Assemble matrix.
        Dim output As New Complex_Number_Class.RealMatrix(file11.NRows, 1)
        ' zero supplies the four placeholder columns for the S21 and S12 slots, sized to file11's
        ' row count.
        Dim zero As New Complex_Number_Class.RealMatrix(file11.NRows, 1)
        ' Replaces the allocation above, so output starts with file11's frequency, real and
        ' imaginary columns.
        output = file11
        For k = 1 To 4 ' 11 to 14
            output = Complex_Number_Class.modComplexFunctions.Augment(output, zero)
        Next
        ' The second file's columns 2 and 3 become output columns 8 and 9. That is the S22
        ' position in the two-port order freq, S11, S21, S12, S22.
        output = Complex_Number_Class.modComplexFunctions.Augment(output, file22.Vector(2)) ' 21-real
        output = Complex_Number_Class.modComplexFunctions.Augment(output, file22.Vector(3)) ' 21-imag
        ' Output data.
        Complex_Number_Class.modComplexFunctions.Write(output, SaveFileDialog1.FileName, headerout)
        ' Plot some of the data.
        Dim plot1 As Complex_Number_Class.Plot = New Complex_Number_Class.Plot("Frequency (GHz)", "Magnitude (dB)", "Scattering Parameters", False, 0, 0)
        ' Output columns 2-3 and 8-9 are rewrapped as complex vectors so dB can plot the two
        ' reflection magnitudes against column 1.
        Dim zm11, zm22 As Complex_Number_Class.ComplexMatrix
        zm11 = New Complex_Number_Class.ComplexMatrix(file11.NRows, 1)
        zm22 = New Complex_Number_Class.ComplexMatrix(file11.NRows, 1)
        zm11.VectorRealPart(1) = output.Vector(2)
        zm11.VectorImagPart(1) = output.Vector(3)
        zm22.VectorRealPart(1) = output.Vector(8)
        zm22.VectorImagPart(1) = output.Vector(9)
        plot1.AddCurve(output.Vector(1), Complex_Number_Class.modComplexFunctions.dB(zm11), "S11", -1, -1, False, True)
        plot1.AddCurve(output.Vector(1), Complex_Number_Class.modComplexFunctions.dB(zm22), "S22", -1, -1, False, True)
        plot1.Show()
    End Sub

    ''' <summary>
    ''' Forms GR = T12/A12 and GF = T21/A21 at each frequency point. It writes frequency, the GR and
    ''' GF real-imaginary pairs, and four zero columns.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Creates switch terms in PELSALIO Format.
        Dim i, k As Integer
        Dim fileT, file12, file21 As Complex_Number_Class.RealMatrix
        fileT = New Complex_Number_Class.RealMatrix(1, 1)
        file12 = New Complex_Number_Class.RealMatrix(1, 1)
        file21 = New Complex_Number_Class.RealMatrix(1, 1)
        Dim file2 As String
        Dim headerT(), header12(), header21(), headerout() As String
        i = 2 '  Index for data added so far.
        ReDim headerT(0)
        ReDim header12(0)
        ReDim header21(0)
        ' Get file for through-parameters.
        OpenFileDialog1.Title = "Pick Thru file."
        OpenFileDialog1.Filter = "Two-port S-Parameters|*.s2p|One-port S-parameters|*.s1p|All files|*.*"
        OpenFileDialog1.FileName = "RawThru.s2p"
        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
        If OpenFileDialog1.FileName = "" Then
            MsgBox("Must pick a file name.", MsgBoxStyle.Information, "Error in choosing file.")
            Exit Sub
        End If
        ' Kept for the header and for proposing the output name, since later picks overwrite the
        ' dialog's FileName.
        Dim file1 As String = OpenFileDialog1.FileName
        Complex_Number_Class.modComplexFunctions.Read(fileT, OpenFileDialog1.FileName, headerT, True)
        ' Get file for 12-parameters.
        OpenFileDialog1.Title = "Pick A12 file."
        OpenFileDialog1.Filter = "One-port S-parameters|*.s1p|Two-port S-Parameters|*.s2p|All files|*.*"
        file2 = OpenFileDialog1.FileName
        ' Propose next file name.
        If InStr(file2, "ru") > 0 Then
            ' For RawThru.s2p the first "ru" is at 6, so Left keeps "RawTh" and Right keeps
            ' ".s2p". The next line swaps the last four characters for .s1p, proposing
            ' RawThA12.s1p.
            file2 = Microsoft.VisualBasic.Left(file2, InStr(file2, "ru") - 1) & "A12" & Microsoft.VisualBasic.Right(file2, Len(file2) - (InStr(file2, "ru") + 1)) ' Replaces Thru.s2p with A12.s1p
            ' Replaces exactly four trailing characters, which assumes a four-character extension
            ' such as .s2p.
            file2 = Microsoft.VisualBasic.Left(file2, Len(file2) - 4) & ".s1p"
            OpenFileDialog1.FileName = file2
        End If
        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
        If OpenFileDialog1.FileName = "" Then
            MsgBox("Must pick a file name.", MsgBoxStyle.Information, "Error in choosing file.")
            Exit Sub
        End If
        ' Saved before the A21 pick overwrites the dialog's FileName.
        Dim file12name As String = OpenFileDialog1.FileName
        Complex_Number_Class.modComplexFunctions.Read(file12, OpenFileDialog1.FileName, header12, True)
        ' Get file for 21-parameters.
        OpenFileDialog1.Title = "Pick A21 file."
        file2 = OpenFileDialog1.FileName
        ' Propose next file name.
        If InStr(file2, "A12") > 0 Then
            ' For RawThA12.s1p, "A12" is at 6, Left keeps "RawTh" and Right keeps 12 - 8 = 4
            ' characters ".s1p", giving RawThA21.s1p.
            file2 = Microsoft.VisualBasic.Left(file2, InStr(file2, "A12") - 1) & "A21" & Microsoft.VisualBasic.Right(file2, Len(file2) - (InStr(file2, "A12") + 2)) ' Replaces A12.s1p with A21.s1p
            OpenFileDialog1.FileName = file2
        End If
        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
        If OpenFileDialog1.FileName = "" Then
            MsgBox("Must pick a file name.", MsgBoxStyle.Information, "Error in choosing file.")
            Exit Sub
        End If
        Complex_Number_Class.modComplexFunctions.Read(file21, OpenFileDialog1.FileName, header21, True)
        ' Propose next file name for output file.
        file2 = file1
        ' Inserts G after the last backslash of the thru path, so C:\m\RawThru.s2p proposes
        ' C:\m\GRawThru.s2p. Without a backslash, the dialog keeps its previous name.
        If InStr(file2, "\") > 0 Then
            file2 = Microsoft.VisualBasic.Left(file2, InStrRev(file2, "\")) & "G" & Microsoft.VisualBasic.Right(file2, Len(file2) - InStrRev(file2, "\"))
            SaveFileDialog1.FileName = file2
        End If
        If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
        If SaveFileDialog1.FileName = "" Then
            MsgBox("Must pick a file name.", MsgBoxStyle.Information, "Error in choosing file.")
            Exit Sub
        End If
        'Copy header data from the three files; option lines as WrittenHeaderLine gives them.
        ReDim headerout(6 + header12.GetLength(0) + header21.GetLength(0) + headerT.GetLength(0) + 1)
        ' The bound 7 + nT + n12 + n21 covers three lead lines, three copied blocks, two
        ' separator-and-label pairs and the closing "!" in the last slot.
        headerout(0) = "!Switch terms saved to " & SaveFileDialog1.FileName
        headerout(1) = "!"
        headerout(2) = "!Thru measurement from " & file1
        For k = 0 To headerT.GetLength(0) - 1
            i += 1
            headerout(i) = WrittenHeaderLine(headerT(k))
        Next
        i += 1
        headerout(i) = "!"
        i += 1
        headerout(i) = "!A12 measurement from " & file12name
        For k = 0 To header12.GetLength(0) - 1
            i += 1
            headerout(i) = WrittenHeaderLine(header12(k))
        Next
        i += 1
        headerout(i) = "!"
        i += 1
        headerout(i) = "!A21 measurement from " & OpenFileDialog1.FileName
        For k = 0 To header21.GetLength(0) - 1
            i += 1
            headerout(i) = WrittenHeaderLine(header21(k))
        Next
        headerout(i + 1) = "!"
        TextBox1.Text = ""
        For k = 0 To i
            TextBox1.Text = TextBox1.Text & headerout(k) & Chr(13) & Chr(10)
        Next
        Dim output As New Complex_Number_Class.RealMatrix(fileT.NRows, 1)
        Dim zero As New Complex_Number_Class.RealMatrix(fileT.NRows, 1)
        ' The imaginary unit, used to join each real column with its imaginary column into one
        ' complex vector.
        Dim fi As New Complex_Number_Class.Complex(0, 1)
        Dim GR, GF, T12, T21, A12, A21 As Complex_Number_Class.ComplexMatrix
        GR = New Complex_Number_Class.ComplexMatrix(fileT.NRows, 1)
        GF = New Complex_Number_Class.ComplexMatrix(fileT.NRows, 1)
        A12 = New Complex_Number_Class.ComplexMatrix(fileT.NRows, 1)
        A21 = New Complex_Number_Class.ComplexMatrix(fileT.NRows, 1)
        T12 = New Complex_Number_Class.ComplexMatrix(fileT.NRows, 1)
        T21 = New Complex_Number_Class.ComplexMatrix(fileT.NRows, 1)
        T12 = file12.Vector(2) + (fi * file12.Vector(3)) ' T12 real and imag.
        ' Thru columns 6 and 7 (the S12 slot in two-port order) divide T12 to give GR. Columns 4
        ' and 5 (the S21 slot) divide T21 below.
        A12 = fileT.Vector(6) + (fi * fileT.Vector(7)) ' A12 real and imag of thru file.
        ' i is reused here as the row counter, because the header is already complete. Rows pair
        ' by index, so the ratio files and the thru file are expected to share frequency points.
        For i = 1 To fileT.NRows
            GR.Element(i, 1) = T12.Element(i, 1) / A12.Element(i, 1) ' GR = T12/A12 from Thru file.
        Next
        T21 = file21.Vector(2) + (fi * file21.Vector(3)) ' T21 real and imag.
        A21 = fileT.Vector(4) + (fi * fileT.Vector(5)) ' A21 real and imag of thru file.
        For i = 1 To fileT.NRows
            GF.Element(i, 1) = T21.Element(i, 1) / A21.Element(i, 1)
        Next
        ' Rebuilt from the frequency column alone. GR fills columns 2-3, GF fills 4-5 and zeros
        ' fill 6-9, which keeps the nine-column width used by the other handlers.
        output = fileT.Vector(1) ' Copy frequency vector.
        output = Complex_Number_Class.modComplexFunctions.Augment(output, GR.VectorRealPart(1))
        output = Complex_Number_Class.modComplexFunctions.Augment(output, GR.VectorImagPart(1))
        output = Complex_Number_Class.modComplexFunctions.Augment(output, GF.VectorRealPart(1))
        output = Complex_Number_Class.modComplexFunctions.Augment(output, GF.VectorImagPart(1))
        For k = 1 To 4
            output = Complex_Number_Class.modComplexFunctions.Augment(output, zero)
        Next
        ' Output data.
        Complex_Number_Class.modComplexFunctions.Write(output, SaveFileDialog1.FileName, headerout)
        ' Plot data.
        Dim plot1 As Complex_Number_Class.Plot = New Complex_Number_Class.Plot("Frequency (GHz)", "Magnitude (dB)", "Switch Terms", False, 0, 0)
        plot1.AddCurve(output.Vector(1), Complex_Number_Class.modComplexFunctions.dB(GR), "GR", -1, -1, False, True)
        plot1.AddCurve(output.Vector(1), Complex_Number_Class.modComplexFunctions.dB(GF), "GF", -1, -1, False, True)
        plot1.Show()
    End Sub

    ''' <summary>
    ''' Uses the same header and column layout as Button1 but proposes no file names. The second
    ''' file is read as a two-port, and its S22 pair (columns 8 and 9) goes to output columns 8 and
    ''' 9.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' Creates Port-1 and Port-2 in PELSALIO format.
        Dim i, k As Integer
        Dim file11, file22 As Complex_Number_Class.RealMatrix
        file11 = New Complex_Number_Class.RealMatrix(1, 1)
        file22 = New Complex_Number_Class.RealMatrix(1, 1)
        Dim file2 As String
        Dim header11(), header22(), headerout() As String
        i = 2 '  Index for data added so far.
        ReDim header11(0)
        ReDim header22(0)
        ' Get file for 11-parameters.
        OpenFileDialog1.Title = "Pick S11 file."
        OpenFileDialog1.Filter = "One-port S-parameters|*.s1p|All files|*.*"
        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
        If OpenFileDialog1.FileName = "" Then
            MsgBox("Must pick a file name.", MsgBoxStyle.Information, "Error in choosing file.")
            Exit Sub
        End If
        Dim file1 As String = OpenFileDialog1.FileName
        Complex_Number_Class.modComplexFunctions.Read(file11, OpenFileDialog1.FileName, header11, True)
        ' Get file for 22-parameters.
        OpenFileDialog1.Title = "Pick S22 file."
        ' The filter switches to .s2p because the S22 data come from a two-port file's columns
        ' 8-9.
        OpenFileDialog1.Filter = "Two-port S-parameters|*.s2p|All files|*.*"
        file2 = OpenFileDialog1.FileName
        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
        If OpenFileDialog1.FileName = "" Then
            MsgBox("Must pick a file name.", MsgBoxStyle.Information, "Error in choosing file.")
            Exit Sub
        End If
        Complex_Number_Class.modComplexFunctions.Read(file22, OpenFileDialog1.FileName, header22, True)
        ' Get file name.
        file2 = OpenFileDialog1.FileName
        ' SaveFileDialog1 opens with whatever name it last held, since no name is proposed here.
        If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
        If SaveFileDialog1.FileName = "" Then
            MsgBox("Must pick a file name.", MsgBoxStyle.Information, "Error in choosing file.")
            Exit Sub
        End If
        'Copy header data from the two files; option lines as WrittenHeaderLine gives them.
        ReDim headerout(4 + header11.GetLength(0) + header22.GetLength(0) + 1)
        headerout(0) = "!Scattering parameters saved in " & SaveFileDialog1.FileName
        headerout(1) = "!"
        headerout(2) = "!Port-one S-parameters from " & file1
        For k = 0 To header11.GetLength(0) - 1
            i += 1
            headerout(i) = WrittenHeaderLine(header11(k))
        Next
        i += 1
        headerout(i) = "!"
        i += 1
        headerout(i) = "!Port-two S-parameters from " & OpenFileDialog1.FileName
        For k = 0 To header22.GetLength(0) - 1
            i += 1
            headerout(i) = WrittenHeaderLine(header22(k))
        Next
        headerout(i + 1) = "!"
        headerout(i + 1) = "!"
        TextBox1.Text = ""
        For k = 0 To i
            TextBox1.Text = TextBox1.Text & headerout(k) & Chr(13) & Chr(10)
        Next
        ' Assemble matrix.
        Dim output As New Complex_Number_Class.RealMatrix(file11.NRows, 1)
        Dim zero As New Complex_Number_Class.RealMatrix(file11.NRows, 1)
        output = file11
        For k = 1 To 4 ' 11 to 14
            output = Complex_Number_Class.modComplexFunctions.Augment(output, zero)
        Next
        ' Column 8 of a two-port file is the S22 real part, so output columns 8 and 9 line up with
        ' Button1's layout, and the plot below reads them as S22.
        output = Complex_Number_Class.modComplexFunctions.Augment(output, file22.Vector(8)) ' 22-real
        output = Complex_Number_Class.modComplexFunctions.Augment(output, file22.Vector(9)) ' 22-imag
        ' Output data.
        Complex_Number_Class.modComplexFunctions.Write(output, SaveFileDialog1.FileName, headerout)
        ' Plot some of the data.
        Dim plot1 As Complex_Number_Class.Plot = New Complex_Number_Class.Plot("Frequency (GHz)", "Magnitude (dB)", "Scattering Parameters", False, 0, 0)
        Dim zm11, zm22 As Complex_Number_Class.ComplexMatrix
        zm11 = New Complex_Number_Class.ComplexMatrix(file11.NRows, 1)
        zm22 = New Complex_Number_Class.ComplexMatrix(file11.NRows, 1)
        zm11.VectorRealPart(1) = output.Vector(2)
        zm11.VectorImagPart(1) = output.Vector(3)
        zm22.VectorRealPart(1) = output.Vector(8)
        zm22.VectorImagPart(1) = output.Vector(9)
        plot1.AddCurve(output.Vector(1), Complex_Number_Class.modComplexFunctions.dB(zm11), "S11", -1, -1, False, True)
        plot1.AddCurve(output.Vector(1), Complex_Number_Class.modComplexFunctions.dB(zm22), "S22", -1, -1, False, True)
        plot1.Show()
    End Sub

    ''' <summary>
    ''' A header line as written: an option line ("#") becomes GHz, real-imaginary, as Read(..., True)
    ''' converted the numbers, keeping its "R n"; any other line is copied.
    ''' </summary>
    Private Function WrittenHeaderLine(ByVal Line As String) As String
        ' Appending " R " to the uppercased line guarantees a match. For "# MHz S MA R 50" the
        ' match is at 11, Mid keeps " R 50", and the result is "# GHz S RI R 50". A line with no R
        ' part matches the appended copy at Len + 1, and Mid then adds nothing, giving "# GHz S
        ' RI". The match ignores case.
        Return If(Trim(Line).StartsWith("#"), "# GHz S RI" & Mid(Line, InStr(UCase(Line) & " R ", " R ")), Line)
    End Function
End Class
