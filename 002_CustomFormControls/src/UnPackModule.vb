' Writes every library file with a chosen extension into one text file, and supplies the extension
' lists that decide which files are included. Each included file is written as a block made of a
' "##BEGIN##" line carrying its path, then its content lines, then "##END##". The first line of
' the pack holds the library path, and "##ENDOFFILE##" ends it. Files whose extension ends in
' "_binary" are read as a RealMatrix and written out as rows of numbers separated by spaces.
Imports System.IO

Public Module UnPackModule
    Dim IsMeas As Boolean = False

    Public Sub PackFiles(PackedFile_Text As String, LibraryDirectory_Text As String, Optional LibraryPathNameOverride As String = "", Optional PackDataFiles As Boolean = True)
        'Pack up the library directory into a file
        Dim UsePackedPaths As Boolean = False
        ' With no override, files keep their full on-disk paths; with an override, each file is
        ' recorded as override\filename, which drops subdirectory names, so two files with the
        ' same name in different subdirectories give two blocks with the same path.
        If LibraryPathNameOverride = "" Then
            LibraryPathNameOverride = LibraryDirectory_Text
            UsePackedPaths = False
        Else
            UsePackedPaths = True
        End If
        Dim FilesInLibrary As System.Collections.ObjectModel.ReadOnlyCollection(Of String) = _
        My.Computer.FileSystem.GetFiles(LibraryDirectory_Text, _
                                        FileIO.SearchOption.SearchAllSubDirectories, _
                                        "*.*")
        If FilesInLibrary.Count = 0 Then
            MsgBox("No files in the directory " & LibraryDirectory_Text, MsgBoxStyle.Exclamation, "Unable to open library directory.")
            Exit Sub
        End If
        If My.Computer.FileSystem.FileExists(PackedFile_Text) Then
            ' With an override, an existing pack file is overwritten without a prompt, because the
            ' StreamWriter below replaces its contents.
            If Not UsePackedPaths Then
                If MsgBox("The packed file " & PackedFile_Text & " already exists! Continue?", MsgBoxStyle.OkCancel, Title:="Pack up library?") = vbCancel Then
                    Exit Sub
                End If
                My.Computer.FileSystem.DeleteFile(PackedFile_Text)
                ' The file list is read again after the delete, so a pack file stored inside the
                ' library directory is not packed into itself.
                FilesInLibrary = My.Computer.FileSystem.GetFiles(LibraryDirectory_Text, _
                                            FileIO.SearchOption.SearchAllSubDirectories, _
                                            "*.*")
            End If
        End If
        Dim FileTypes As String() = UseFileTypes(PackDataFiles)
        Dim LastFileTypeIndex As Integer = FileTypes.Count - 1
        Dim reader As StreamReader = Nothing
        ' The first line written is the library path, or the override when one was given.
        Dim sw As New IO.StreamWriter(PackedFile_Text)
        Try
        sw.WriteLine(LibraryPathNameOverride)
        Dim newline As String = ""
        For Each FileName As String In FilesInLibrary
            'Check if the file extension matches
            Dim MatchFoundFlag As Boolean = False
            For j As Integer = 0 To LastFileTypeIndex
                If Path.GetExtension(FileName).ToLower = FileTypes(j) Then
                    MatchFoundFlag = True
                End If
                ' Replace acts only on the literal "_archive", so this test matches the extension
                ' followed by "_archive", for example ".model_archive".
                If Path.GetExtension(FileName).ToLower = FileTypes(j) & "_archive".Replace("_archive_archive", "_archive") Then
                    MatchFoundFlag = True
                End If
            Next
            If MatchFoundFlag Then
                'Read file into stream
                Dim pathnameIn_PackedFile As String = FileName
                If UsePackedPaths Then
                    pathnameIn_PackedFile = LibraryPathNameOverride & "\" & Path.GetFileName(FileName)
                End If
                reader = New StreamReader(FileName)
                sw.WriteLine("##BEGIN##" & pathnameIn_PackedFile)
                While (reader.EndOfStream = False)
                    newline = reader.ReadLine()
                    ' Copying line by line ends every line with the writer's newline, so a last
                    ' line without a newline gains one.
                    sw.WriteLine(newline)
                End While
                sw.WriteLine("##END##")
                ' The reader is closed after each file, and the Finally block closes it again only
                ' to cover an exception raised partway through a copy; a second Close on a
                ' StreamReader does nothing.
                reader.Close()
            End If
            'Filter for _binary file types
            MatchFoundFlag = False
            For j As Integer = 0 To LastFileTypeIndex
                ' A name such as "x.variables_binary" matches here and is not copied as text.
                If Path.GetExtension(FileName).ToLower = FileTypes(j) & "_binary" Then
                    MatchFoundFlag = True
                End If
            Next
            If MatchFoundFlag Then
                'Handle specific binary file type(s) (.variables)
                Dim pathnameIn_PackedFile As String = FileName
                If UsePackedPaths Then
                    pathnameIn_PackedFile = LibraryPathNameOverride & "\" & Path.GetFileName(FileName)
                End If
                Dim VariableMatrix As New Complex_Number_Class.RealMatrix(1, 1, "")
                VariableMatrix.Read(FileName)
                sw.WriteLine("##BEGIN##" & pathnameIn_PackedFile)
                For row As Integer = 1 To VariableMatrix.NRows
                    newline = ""
                    For col As Integer = 1 To VariableMatrix.NCols
                        ' Rows and columns are counted from 1 up to NRows and NCols; for example,
                        ' a 2x2 matrix is written as two lines of two values each.
                        newline = newline & VariableMatrix.Element(row, col).ToString
                        If col < VariableMatrix.NCols Then newline = newline & " "
                    Next
                    sw.WriteLine(newline)
                Next
                sw.WriteLine("##END##")
            End If

        Next
        ' The end marker is written only after a full pass, so an exception leaves a closed pack
        ' file that has no "##ENDOFFILE##" line.
        sw.WriteLine("##ENDOFFILE##")
        Finally
            If reader IsNot Nothing Then reader.Close()
            sw.Close()
        End Try
    End Sub

    Public Function UseFileTypes(Optional PackDataFiles As Boolean = True) As String()
        'Build the list of file types which should be included in the packed file.
        Dim FileTypes(47) As String
        FileTypes(0) = ".cascade"
        FileTypes(1) = ".parameter"
        FileTypes(2) = ".model"
        FileTypes(3) = ".operator"
        FileTypes(4) = ".calkit"
        FileTypes(5) = ".vnauncert"
        FileTypes(6) = ".raw"
        FileTypes(7) = ".txt"
        FileTypes(8) = ".parameterviewer"
        FileTypes(9) = ".post"
        FileTypes(10) = ".combine"
        FileTypes(11) = ".complex"
        FileTypes(12) = ".waveform"
        FileTypes(13) = ".w1p"
        FileTypes(14) = ".w2p"
        FileTypes(15) = ".w3p"
        FileTypes(16) = ".w4p"
        FileTypes(17) = ".w5p"
        FileTypes(18) = ".w6p"
        FileTypes(19) = ".w7p"
        FileTypes(20) = ".w8p"
        FileTypes(21) = ".w9p"
        FileTypes(22) = ".w10p"
        FileTypes(23) = ".w11p"
        FileTypes(24) = ".w12p"
        FileTypes(25) = ".w13p"
        FileTypes(26) = ".w14p"
        FileTypes(27) = ".w15p"
        FileTypes(28) = ".w16p"
        FileTypes(29) = ".s1p"
        FileTypes(30) = ".s2p"
        FileTypes(31) = ".s3p"
        FileTypes(32) = ".s4p"
        FileTypes(33) = ".s5p"
        FileTypes(34) = ".s6p"
        FileTypes(35) = ".s7p"
        FileTypes(36) = ".s8p"
        FileTypes(37) = ".s9p"
        FileTypes(38) = ".s10p"
        FileTypes(39) = ".s11p"
        FileTypes(40) = ".s12p"
        FileTypes(41) = ".s13p"
        FileTypes(42) = ".s14p"
        FileTypes(43) = ".s15p"
        FileTypes(44) = ".s16p"
        FileTypes(45) = ".sumofparameters"
        FileTypes(46) = ".variables"
        FileTypes(47) = ".meas"
        Dim FileTypes_noDatafiles(10) As String
        FileTypes_noDatafiles(0) = ".cascade"
        FileTypes_noDatafiles(1) = ".parameter"
        FileTypes_noDatafiles(2) = ".model"
        FileTypes_noDatafiles(3) = ".operator"
        FileTypes_noDatafiles(4) = ".calkit"
        FileTypes_noDatafiles(5) = ".vnauncert"
        FileTypes_noDatafiles(6) = ".parameterviewer"
        FileTypes_noDatafiles(7) = ".post"
        FileTypes_noDatafiles(8) = ".combine"
        FileTypes_noDatafiles(9) = ".sumofparameters"
        FileTypes_noDatafiles(10) = ".meas"
        ' The full list has 48 types, including data formats such as .s2p, .raw and .variables,
        ' while the reduced list keeps only 11 types.
        If PackDataFiles Then
            Return FileTypes
        Else
            Return FileTypes_noDatafiles
        End If
    End Function
End Module
