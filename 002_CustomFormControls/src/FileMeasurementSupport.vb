Imports System.Xml
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO
Imports Complex_Number_Class
''' <summary>
''' Holds one measurement read from an XML FileMeasurement element, in one of three forms chosen by
''' file extension: raw bytes, an MDIF object or a RealMatrix. The class is Serializable because
''' Clone copies it through BinaryFormatter.
''' </summary>
<Serializable()> Public Class FileMeasurementSupport
    Implements ICloneable

#Region "Variables: FileMeasurementSupport"
    ''' <summary>
    ''' Created with the object, so the getSParams null checks pass even when the constructor filled
    ''' myBytes or myMDIF instead of this matrix.
    ''' </summary>
    Private mySParams As New RealMatrix
    ''' <summary>
    ''' Set only for the .m and .zip extensions; otherwise it stays Nothing and getBytes returns
    ''' Nothing.
    ''' </summary>
    Private myBytes As Byte() = Nothing
    ''' <summary>
    ''' Set only for the .mdif, .mdf and .xnp extensions; otherwise getMDIF warns and returns
    ''' Nothing.
    ''' </summary>
    Dim myMDIF As MDIF = Nothing
#End Region

#Region "New FileMeasurementSupport"
    ''' <summary>
    ''' When elem is not passed, the search tries a root FileMeasurement element and then one at any
    ''' depth; if neither exists, elem stays Nothing and the first GetAttribute call throws
    ''' NullReferenceException.
    ''' </summary>
    Public Sub New(ByVal Doc As XmlDocument, Optional ByVal elem As XmlElement = Nothing)
        If elem Is Nothing Then
            elem = Doc.DocumentElement.SelectSingleNode("/FileMeasurement")
        End If
        If elem Is Nothing Then elem = Doc.DocumentElement.SelectSingleNode("//FileMeasurement")

        Dim dataType As String
        Dim fileName As String
        Dim myNcols As Integer
        Dim myNports As Integer
        '-----------------------------------------------------------------------------------------------------------------
        Dim attributeValue As String = elem.GetAttribute("FileName")
        fileName = attributeValue                'Use the filename in the xml file to set the datatype
        ' Example: "Data.S2P_binary" gives ".S2P_binary", then ".s2p_binary", then ".s2p". Binary
        ' and text variants therefore take the same branch, and the stored DataType never carries
        ' the suffix.
        dataType = System.IO.Path.GetExtension(fileName).ToLower.Replace("_binary", "")

        Select Case dataType
            Case ".m", ".zip"
                ' A file that exists on disk takes precedence over the Base64 copy embedded in the
                ' element's inner text.
                If My.Computer.FileSystem.FileExists(fileName) Then
                    myBytes = System.IO.File.ReadAllBytes(fileName)
                Else
                    Dim ValInnerText As String = elem.InnerText
                    myBytes = Convert.FromBase64String(ValInnerText)
                End If

            Case ".mdif", ".mdf", ".xnp"
                If My.Computer.FileSystem.FileExists(fileName) Then
                    myMDIF = New MDIF
                    myMDIF.Read(fileName)
                Else
                    ' The embedded copy is decoded and passed to MDIF.Read along with the
                    ' extension, because the byte overload has no file name to take it from.
                    Dim bytes() As Byte = System.Convert.FromBase64String(elem.InnerText)
                    myMDIF = New MDIF
                    myMDIF.Read(bytes, dataType)
                End If
            Case Else

                ' An empty element means the data lives only in the named file, which RealMatrix
                ' reads itself.
                If elem.InnerText = "" And elem.InnerXml = "" Then
                    mySParams.Read(fileName)
                Else

                    attributeValue = elem.GetAttribute("Count")
                    ' Val returns 0 for a missing or non-numeric attribute, so an absent Count
                    ' yields a matrix with zero rows.
                    Dim myNrows As Integer = Val(attributeValue)
                    attributeValue = elem.GetAttribute("NPorts")
                    myNports = Val(attributeValue)
                    ' A negative port count only shows a warning; construction carries on.
                    If myNports < 0 Then
                        MsgBox("Error: myNPorts < 0", MsgBoxStyle.Exclamation, "FileMeasurementSupport")
                    End If
                    attributeValue = elem.GetAttribute("NCols")
                    myNcols = Val(attributeValue)
                    If myNports = 0 Then
                        attributeValue = elem.GetAttribute("NCols")
                        myNcols = Val(attributeValue)
                    End If
                    ' The matrix is sized before it is filled; Element indices start at 1.
                    mySParams.ReDimension(myNrows, myNcols)

                    ' ".switch" is excluded because it also starts with ".s". For .sNp the
                    ' extension must match NPorts and the column count must be 1+2*N*N; for
                    ' example, .s2p with NPorts 2 needs 9 columns. A mismatch only warns and does
                    ' not throw.
                    If InStr(dataType, ".s") = 1 And dataType <> ".switch" Then
                        If dataType <> ".s" & myNports.ToString & "p" Or myNcols <> 1 + 2 * myNports * myNports Then 'Test to make sure ncolumns matches S parameter datatype
                            MsgBox("FileMeasurementSupport:New: " & myNcols.ToString & " columns is not consistent with file extension " & dataType, MsgBoxStyle.Exclamation, "FileMeasurementSupport")
                        End If
                    ElseIf dataType = ".raw" Or dataType = ".switch" Or dataType = ".nrm" Or dataType = ".txt" Then
                        ' The .switch extension enters this branch but is excluded by the
                        ' condition, so it is never checked. .raw, .nrm and .txt must have 9
                        ' columns and 2 ports.
                        If (myNcols <> 9 Or myNports <> 2) And dataType <> ".switch" Then
                            MsgBox("FileMeasurementSupport:New: " & myNcols.ToString & " columns is not consistent with file extension " & dataType, MsgBoxStyle.Exclamation, "FileMeasurementSupport")
                        End If
                    ElseIf dataType = ".waveform" Or dataType = ".power" Or dataType = ".voltage" Or dataType = ".current" Or dataType = ".variables" Then
                        If myNcols <> 3 Then
                            MsgBox("FileMeasurementSupport:New: " & myNcols.ToString & " columns is not consistent with file extension " & dataType, MsgBoxStyle.Exclamation, "FileMeasurementSupport")
                        End If
                    ElseIf InStr(dataType, ".w") = 1 Then  'redirect for file types of wnp where n= an integer
                        If dataType <> ".w" & myNports.ToString & "p" Then  'Test to make sure the port count matches the datatype
                            MsgBox("FileMeasurementSupport:New: " & "wnp file with " & myNcols.ToString & " columns is not consistent with file extension " & dataType, MsgBoxStyle.Exclamation, "FileMeasurementSupport")
                        End If
                    End If
                    mySParams.DataType = dataType


                    ' Only "Base64" selects packed doubles; any other Format value, including an
                    ' absent one, takes the per-row Item path.
                    attributeValue = elem.GetAttribute("Format")
                    If IsNothing(attributeValue) Then attributeValue = "Text"
                    If attributeValue = "Base64" Then
                        Dim kIndex As Integer = 0
                        ' The bytes hold 8-byte doubles in row-major order. For example, with 2
                        ' rows and 9 columns the decoded array holds 144 bytes, and Element(2,1)
                        ' starts at offset 72. BitConverter reads them in the machine's byte
                        ' order.
                        Dim ByteArray(8 * mySParams.NCols * mySParams.NRows - 1) As Byte
                        ByteArray = Convert.FromBase64String(elem.InnerText)
                        For i = 1 To mySParams.NRows
                            For j = 1 To mySParams.NCols
                                mySParams.Element(i, j) = BitConverter.ToDouble(ByteArray, kIndex) 'Bit Count = 64 bits of a double
                                kIndex = kIndex + 8   'Byte Count
                            Next
                        Next
                    Else
                        For i = 1 To myNrows
                            ' XML rows are numbered from 0, so matrix row i comes from the Item
                            ' whose Row is i-1. A missing row aborts construction with an
                            ' exception.
                            Dim e As XmlElement = elem.SelectSingleNode("Item[@Row='" & (i - 1).ToString & "']")
                            If IsNothing(e) Then
                                Throw New ApplicationException("FileMeasurementSupport: Did not find data needed. Associated file is " & fileName)
                            End If
                            For j = 1 To myNcols
                                ' The columns follow the same zero-based scheme: matrix column j
                                ' comes from attribute Col(j-1).
                                attributeValue = e.GetAttribute("Col" & (j - 1).ToString)
                                mySParams.Element(i, j) = Complex_Number_Class.ValInternational(attributeValue)
                            Next
                        Next
                    End If
                End If
        End Select
    End Sub
#End Region

    ''' <summary>
    ''' Makes a deep copy through a binary serialization round trip, so every field type
    ''' (RealMatrix, MDIF) must itself be serializable or Serialize throws.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' First we create an instance of this specific type.
        Dim newClone As FileMeasurementSupport
        Dim stream As New MemoryStream
        Dim binaryFormatter As New BinaryFormatter

        '   Serialize the object into the stream.
        binaryFormatter.Serialize(stream, Me)
        ' The stream must be rewound after writing; otherwise Deserialize would start reading at
        ' the end of the data.
        stream.Seek(0, SeekOrigin.Begin)

        '   Deserialize the stream into a the new object.
        newClone = CType(binaryFormatter.Deserialize(stream), FileMeasurementSupport)

        '   Return the cloned object.
        Return newClone

    End Function

    ''' <summary>
    ''' Returns the value in row 1, column 2 of the stored matrix, and throws if the matrix is
    ''' missing or too small to have that cell.
    ''' </summary>
    Public Function MechanismValue(Optional ByVal MechanismList1 As MechanismList = Nothing) As Double
        If IsNothing(mySParams) = True Then
            Throw New ApplicationException("FileMeasurementSupport: MechanismValue: mySParams is nothing in get MechanismValue.")
        End If
        If mySParams.NRows < 1 Then Throw New ApplicationException("FileMeasurementSupport: MechanismValue: Row Is out of bounds in get MechanismValue.")
        If mySParams.NCols < 2 Then Throw New ApplicationException("FileMeasurementSupport:MechanismValue: Column is out of bounds in get MechanismValue.")
        Return mySParams.Element(1, 2)
    End Function


    Public ReadOnly Property getConditionSupport() As ConditionSupport
        Get
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' Returns the stored array itself, so changes the caller makes to it alter this object's
    ''' bytes.
    ''' </summary>
    Public Function getBytes(Optional ByVal MechanismList1 As MechanismList = Nothing) As Byte()
        Return myBytes
    End Function
    ''' <summary>
    ''' Returns the result of MDIF.Clone rather than the stored instance.
    ''' </summary>
    Public Function getMDIF() As MDIF

        If IsNothing(myMDIF) = True Then
            MsgBox("MDIF file has not been initialized!", MsgBoxStyle.Exclamation, "FileMeasurementSupport:getMDIF")
            Return myMDIF
        End If
        Return CType(myMDIF.Clone, MDIF)
    End Function
    ''' <summary>
    ''' Copies the stored matrix into a new RealMatrix of the same size and DataType via Fill, so
    ''' callers cannot change the stored matrix.
    ''' </summary>
    Public Function getSParams() As RealMatrix
        If IsNothing(mySParams) = True Then
            MsgBox("Scattering parameters from file have not been initialized!", MsgBoxStyle.Exclamation, "FileMeasurementSupport:getSParams")
            Return mySParams
        End If
        Dim result As New RealMatrix(mySParams.NRows, mySParams.NCols, mySParams.DataType)
        result.Fill(mySParams)
        Return result
    End Function
    ''' <summary>
    ''' Assigning InterpolationFrequencyList changes the stored matrix itself, and the change
    ''' persists for later calls. With ReturnSafeRealMatrix False, the stored instance is returned
    ''' directly.
    ''' </summary>
    Public Function getSParams(ByVal MechanismList1 As MechanismList, Optional ByVal ReturnSafeRealMatrix As Boolean = True) As RealMatrix
        If IsNothing(mySParams) = True Then
            MsgBox("Scattering parameters from file have not been initialized!", MsgBoxStyle.Exclamation, "FileMeasurementSupport:getSParams")
            Return mySParams
        End If


        Dim datatype As String = mySParams.DataType.ToLower
        If MechanismList1.TurnOffInterpolation Or datatype.Replace("_binary", "") = ".variables" Then

            ' When interpolation is off, or the type is .variables, the frequency list is still
            ' applied, but only to sNp and wNp types. For ".s2p", Mid(".s2p",3,1) gives "2"; for
            ' ".s12p", Mid(3,2) gives "12". Both are numeric, so both match.
            If (Microsoft.VisualBasic.Left(datatype, 2) = ".s" Or Left(datatype, 2) = ".w") And Right(datatype, 1) = "p" Then
                If IsNumeric(Mid(datatype, 3, Len(datatype) - 3)) Then 'Assume that n nnn represents n ports
                    mySParams.InterpolationFrequencyList(MechanismList1.MagnitudePhaseInterpolationIndex) = MechanismList1.FrequencyList
                End If
            End If
        Else
            mySParams.InterpolationFrequencyList(MechanismList1.MagnitudePhaseInterpolationIndex) = MechanismList1.FrequencyList
        End If

        If ReturnSafeRealMatrix Then
            Dim result As New RealMatrix(mySParams.NRows, mySParams.NCols, mySParams.DataType)
            result.Fill(mySParams)
            Return result
        Else
            Return mySParams
        End If
    End Function

    Public Function getSParams(ByVal MechanismList1 As MechanismList, ByVal SparamsIn As RealMatrix) As RealMatrix
        If IsNothing(mySParams) = True Then
            MsgBox("Scattering parameters from file have not been initialized!", MsgBoxStyle.Exclamation, "FileMeasurementSupport:getSParams")
            Return mySParams
        End If
        ' The stored matrix is given the mechanism's frequency list first; the value returned is
        ' that matrix cascaded with SparamsIn.
        mySParams.InterpolationFrequencyList(MechanismList1.MagnitudePhaseInterpolationIndex) = MechanismList1.FrequencyList
        Dim result As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
        result.Vector(1) = MechanismList1.FrequencyList
        result = mySParams.CascadeSParameters(SparamsIn)
        Return result
    End Function
#Region "Name Client Functions"
    ''' <summary>
    ''' Escapes XML special characters. The ampersand must be replaced first so the entities added
    ''' by the later replacements are not escaped again; for example, "a&lt;b" becomes "a&amp;lt;b"
    ''' and not "a&amp;amp;lt;b".
    ''' </summary>
    Private Function encodeEntry(ByVal entry As String) As String
        'From - http://www.tamingthebeast.net/blog/web-development/replace-invalid-xml-characters.htm
        Return entry.Replace("&", "&amp;").Replace("""", "&quot;").Replace("'", "&apos;").Replace("<", "&lt;").Replace(">", "&gt;")

    End Function


#End Region
End Class
