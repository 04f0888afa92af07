Imports System.Xml
Imports System.IO
Imports Complex_Number_Class

''' <summary>
''' Files of an archive: an archive menu carries each file it names as an element under the list
''' row (a menu's root element, or a FileMeasurement element for a data file). These members turn
''' such a fragment back into a file and keep track of the ones made.
''' </summary>
Public Module CallSubordinates

    ''' <summary>
    ''' Writes the file a fragment stands for and returns its path. With FileName "" the file goes
    ''' to the temporary folder under the name the row gave it (the Text of the SubItem holding the
    ''' fragment), so its extension tells what it is.
    ''' </summary>
    Public Function MakeFileFromXMLFragement(ByVal Fragment As XmlElement, ByVal FileName As String) As String
        If Fragment Is Nothing Then Return ""
        If FileName = "" Then
            Dim Original As String = ""
            If TypeOf Fragment.ParentNode Is XmlElement Then Original = CType(Fragment.ParentNode, XmlElement).GetAttribute("Text")
            If Original = "" AndAlso Fragment.Name = "FileMeasurement" Then Original = Fragment.GetAttribute("FileName")
            If Original = "" Then Original = Fragment.Name & "." & Fragment.Name.ToLower
            Dim Folder As String = Path.Combine(Path.GetTempPath(), "ArchiveFiles")
            If Not Directory.Exists(Folder) Then Directory.CreateDirectory(Folder)
            FileName = Path.Combine(Folder, Path.GetFileName(Original.Replace("\", "/")))
        End If
        If Fragment.Name = "FileMeasurement" Then
            Dim Doc As New XmlDocument
            Doc.AppendChild(Doc.CreateXmlDeclaration("1.0", Nothing, Nothing))
            Dim Elem As XmlElement = CType(Doc.AppendChild(Doc.ImportNode(Fragment, True)), XmlElement)
            ' The fragment's own FileName would make FileMeasurementSupport read that file instead.
            Elem.SetAttribute("FileName", Path.GetFileName(Fragment.GetAttribute("FileName").Replace("\", "/")))
            Dim Support As New FileMeasurementSupport(Doc, Elem)
            Dim DataType As String = Path.GetExtension(Elem.GetAttribute("FileName")).ToLower.Replace("_binary", "")
            Select Case DataType
                Case ".m", ".zip"
                    File.WriteAllBytes(FileName, Support.getBytes())
                Case ".mdif", ".mdf", ".xnp"
                    Support.getMDIF().Write(FileName, Nothing)
                Case Else
                    Support.getSParams().Write(FileName, Nothing)
            End Select
        Else
            Dim Doc As New XmlDocument
            Doc.AppendChild(Doc.CreateXmlDeclaration("1.0", Nothing, Nothing))
            Doc.AppendChild(Doc.ImportNode(Fragment, True))
            Doc.Save(FileName)
        End If
        Return FileName
    End Function

    ''' <summary>
    ''' Records a fragment that came with a file added from an archive: its file is written (to
    ''' the temporary folder unless FileName names one) and the file name and fragment are added
    ''' to the two lists.
    ''' </summary>
    Public Sub CreateXMLFragment(ByRef TempFileName() As String, ByRef TempFileElement() As XmlNode, ByVal ArchiveElement As XmlElement, ByVal FileName As String)
        Dim Made As String = MakeFileFromXMLFragement(ArchiveElement, FileName)
        Dim N As Integer = 0
        If TempFileName IsNot Nothing Then N = TempFileName.Length
        ' A list that holds only its empty first slot is filled from that slot.
        If N = 1 AndAlso String.IsNullOrEmpty(TempFileName(0)) Then N = 0
        ReDim Preserve TempFileName(N)
        ReDim Preserve TempFileElement(N)
        TempFileName(N) = Made
        TempFileElement(N) = ArchiveElement
    End Sub
End Module
