' Holds a multi-block matrix data set as parallel per-block arrays of names, comments, variable
' lists, attribute lists and matrices. The arrays are filled either by AddBlock or by parsing text
' with Read, and Write turns them back into text in the same layout. Read sends every line through
' ReadInFromStreamReader, which gathers VAR lines into one shared list and copies that list into
' each block when the block's END line arrives. The same routine attaches any comment lines seen
' since the previous END. ConfigureSweep must run before getSweepBlockList; it groups blocks whose
' chosen variables have equal values into sweep states kept in three Boolean arrays.
Imports System.IO
Imports System.Text
Imports System.Runtime.Serialization.Formatters.Binary
''' <summary>
''' The Serializable attribute lets Clone pass the whole object through BinaryFormatter; every field
''' type must be serializable as well, or serialization fails.
''' </summary>
<Serializable()> _
Public Class MDIF
    Implements System.ICloneable
    ' --------------------------------------------------------------------------------
    ' An MDIF consists of any number of named matrix blocks.
    ' Each block consists of:
    '   1   a list of attributes BlockAttributes(i), which are named constants
    '   2   a list of independent variables BlockVARs(i), again named constants
    '           (the variables may be used in symbolic expressions 
    '            in the entry of a matrix element)
    '   3   a matrix BlockMatrix(i)
    '           each matrix consists of one or more column names, 
    '           followed by one or more rows of entries.
    ' --------------------------------------------------------------------------------
    Public BlockMatrix() As HPMatrix = Nothing
    ''' <summary>
    ''' BlockMatrix, BlockAttributes, BlockVARs, BlockNames and BlockComments are parallel arrays
    ''' indexed by block number; AddBlock and the BEGIN branch of ReadInFromStreamReader grow all
    ''' five together, and BlockCount reads only BlockMatrix.
    ''' </summary>
    Public BlockAttributes() As HPList = Nothing
    Public BlockVARs() As HPList = Nothing

    ''' <summary>
    ''' Main variable list, filled in this class only by VAR lines met while reading; each block
    ''' read from text receives a clone of it at its END line, and ConfigureSweep takes candidate
    ''' names from it when names are excluded.
    ''' </summary>
    Dim VAR As New HPList("Main list of variables")

    Dim BlockNames() As String = Nothing
    Dim BlockComments As String()() = Nothing
    ''' <summary>
    ''' Buffer of comment lines read since the last END; it is handed to the next block that closes
    ''' and then cleared.
    ''' </summary>
    Dim BlockComment As String() = Nothing

    ''' <summary>
    ''' Holds the lowercase file extension recorded by Read, or the value set through DataType.
    ''' </summary>
    Private myDataType As String = ".mdif"
    ' --------------------------------------------------------------------------------

    Private mySweepWasConfigured As Boolean = False
    ''' <summary>
    ''' These three arrays are one-element placeholders until ConfigureSweep sizes them to the block
    ''' count; myUniqueSweepStates marks the block that starts each state, myElementsofSweepState(j,
    ''' i) marks block j as a member of the state started by block i, and myNotInSweepStates marks
    ''' blocks lacking a sweep variable.
    ''' </summary>
    Private myUniqueSweepStates() As Boolean = New Boolean(0) {}
    Private myElementsofSweepState(,) As Boolean = New Boolean(0, 0) {}
    Private myNotInSweepStates() As Boolean = New Boolean(0) {}

    ''' <summary>
    ''' Blocks that define every sweep variable and agree on all of their values share a state, and
    ''' the return value is the number of states. For example, with one sweep variable valued 1, 2,
    ''' 1, 2 in blocks 0 to 3, block 0 starts a state holding blocks 0 and 2, block 1 starts one
    ''' holding 1 and 3, and the result is 2.
    ''' </summary>
    Public Function ConfigureSweep(ByVal SweepVariableNames As String(), Optional ByVal ExcludeNamesFromSweep As Boolean = False) As Integer

        ' Cleared first, so a call that returns early for zero blocks leaves getSweepBlockList
        ' refusing to run.
        mySweepWasConfigured = False ' reset the sweep finding algorithm
        Dim _nBLs As Integer = Me.BlockCount()
        If _nBLs = 0 Then Return 0
        Dim DTs(0) As String

        ' With ExcludeNamesFromSweep, the given names are removed from the main variable list and
        ' the remaining names become the sweep variables; a Nothing list keeps all of them.
        If ExcludeNamesFromSweep = True Then
            Dim _xTS As String() = VAR.HPNames
            If IsNothing(SweepVariableNames) = False Then
                Dim _TSFound(_xTS.Length - 1) As Boolean
                For i As Integer = 0 To _xTS.Length - 1
                    For Each nm As String In SweepVariableNames
                        If nm = _xTS(i) Then _TSFound(i) = True
                    Next
                Next
                ' Counting first sizes DTs exactly before the survivors are copied in their
                ' original order; main names A, B, C with B excluded give DTs = A, C.
                Dim dNC As Integer = 0
                Dim dNCIdx As Integer = -1
                For i As Integer = 0 To _xTS.Length - 1 ' determine how many data columns we are really using.
                    If _TSFound(i) = False Then dNC += 1
                Next
                ReDim DTs(dNC - 1)
                For i As Integer = 0 To _xTS.Length - 1
                    If _TSFound(i) = False Then
                        dNCIdx += 1
                        DTs(dNCIdx) = _xTS(i)
                    End If
                Next
            Else
                DTs = _xTS
            End If

        Else
            ' Without exclusion the caller's names are used as given.
            DTs = SweepVariableNames
        End If

        ' build 2-D mathematical structure:
        ' Dimension 1: DTs
        ' Dimension 2: BlockVARs (Key searches with this structure)
        Dim _VarValues(DTs.Length - 1, _nBLs - 1) As Double

        ' A block missing even one sweep variable is flagged and left out of every state; its
        ' remaining entries in _VarValues stay at zero and are never compared.
        ReDim myNotInSweepStates(_nBLs - 1)
        For i As Integer = 0 To _nBLs - 1
            Dim _V As HPList = Me.BlockVARs(i)
            For iV As Integer = 0 To DTs.Length - 1
                Dim ix As Integer = _V.GetIndex(DTs(iV))
                If ix < 0 Then ' not found
                    myNotInSweepStates(i) = True
                Else
                    _VarValues(iV, i) = _V.GetValueDouble(ix)
                End If
            Next
        Next

        Dim _SteppedBlocks As Integer = 0
        Dim _notinswp As Integer = 0
        For i = 0 To _nBLs - 1
            If myNotInSweepStates(i) = True Then _notinswp += 1
        Next

        ReDim myUniqueSweepStates(_nBLs - 1) ' to indicate the location of unique sweep states
        ReDim myElementsofSweepState(_nBLs - 1, _nBLs - 1)
        ' When exactly one block has all the sweep variables it forms the only state on its own,
        ' so the pairwise search is skipped and 1 is returned.
        If _nBLs = (_notinswp + 1) Then
            ' Only one block takes part in the sweep
            For i As Integer = 0 To _nBLs - 1
                If myNotInSweepStates(i) = False Then
                    myUniqueSweepStates(i) = True
                    myElementsofSweepState(i, i) = True
                    mySweepWasConfigured = True
                    ConfigureSweep = 1
                    Exit Function
                End If
            Next
        End If

        ' Blocks are visited in order; a block starts a new state only if it takes part in the
        ' sweep and no earlier starting block has already claimed it through row i of the
        ' membership table.
        For i = 0 To _nBLs - 1
            Dim _new As Boolean = True
            For j = 0 To i - 1
                If myNotInSweepStates(i) = False And _
                    myElementsofSweepState(i, j) = True Then
                    _new = False
                End If
            Next
            ' Only later blocks are compared with the new starting block, because every earlier
            ' participating block either started its own state or was already claimed.
            If _new = True And myNotInSweepStates(i) = False Then
                _SteppedBlocks += 1
                myUniqueSweepStates(i) = True
                If (i + 1) <= _nBLs - 1 Then
                    For j As Integer = i + 1 To _nBLs - 1
                        Dim _SweepVariantFound As Boolean = False
                        If myNotInSweepStates(i) = False And myNotInSweepStates(j) = False Then
                            ' Any differing value in any sweep variable keeps block j out of this
                            ' state; with an empty name list nothing is compared, so all
                            ' participating blocks fall into the first state.
                            For k As Integer = 0 To DTs.Length - 1
                                If _VarValues(k, j) <> _VarValues(k, i) Then
                                    _SweepVariantFound = True
                                End If
                            Next
                        End If
                        ' Entry (j, i) marks block j as belonging to the sweep state that
                        ' block i starts; a block that lacks a sweep variable belongs to none.
                        ' Only block i itself and later blocks are ever marked in column i, so
                        ' getSweepBlockList lists the starting block first.
                        myElementsofSweepState(j, i) = Not _SweepVariantFound And myNotInSweepStates(j) = False
                    Next
                End If
                ' The starting block is always a member of its own state.
                myElementsofSweepState(i, i) = True

            End If
        Next
        ' Also reached when no block takes part, in which case 0 states are reported.
        mySweepWasConfigured = True
        ConfigureSweep = _SteppedBlocks

    End Function

    ''' <summary>
    ''' Returns block indices in ascending order. A negative SweepIndex gives the blocks left out of
    ''' every sweep; otherwise the result is the members of state SweepIndex, with states numbered
    ''' from 0 in the order of their starting blocks. Throws ArgumentException unless ConfigureSweep
    ''' has completed.
    ''' </summary>
    Public Function getSweepBlockList(ByVal SweepIndex As Integer) As Integer()

        If mySweepWasConfigured = False Then Throw New System.ArgumentException( _
                    "Complex Number Class: MDIF : getSweepBlockList : Sweep was Not configured.")

        With Me
            Dim _nBLs As Integer = Me.BlockCount()
            If SweepIndex < 0 Then
                ' One pass counts and a second fills, so the returned array has exactly the right
                ' length; with no excluded blocks it is empty.
                Dim _notinswp As Integer = 0
                For i = 0 To _nBLs - 1
                    If myNotInSweepStates(i) = True Then _notinswp += 1
                Next
                Dim _BlNot(_notinswp - 1) As Integer
                Dim nB As Integer = -1
                For i = 0 To _nBLs - 1
                    If myNotInSweepStates(i) = True Then
                        nB += 1
                        _BlNot(nB) = i
                    End If
                Next
                Return _BlNot
            End If

            Dim _Bl2 As Integer = -1, _SwNo As Object = -1
            ' Walks the starting blocks in block order, numbering them from 0, to find the one
            ' whose number equals SweepIndex; its index is the membership-table column to read.
            For i = 0 To _nBLs - 1
                If myUniqueSweepStates(i) And myNotInSweepStates(i) = False Then
                    _SwNo += 1
                    If _SwNo = SweepIndex Then
                        _Bl2 = i
                    End If
                End If
            Next

            ' Same count-then-fill pattern over that column.
            Dim _ExtBL As Integer = 0
            For i = 0 To _nBLs - 1
                If myElementsofSweepState(i, _Bl2) = True Then
                    _ExtBL += 1
                End If
            Next
            Dim _Bl(_ExtBL - 1) As Integer
            Dim nB2 As Integer = -1
            For i = 0 To _nBLs - 1
                If myElementsofSweepState(i, _Bl2) = True Then
                    nB2 += 1
                    _Bl(nB2) = i
                End If
            Next
            Return _Bl
        End With
    End Function

    ''' <summary>
    ''' Appends one block at the end, keeping the five parallel arrays in step, and stores what
    ''' Clone returns for the given lists; the matrix is loaded into a new HPMatrix named after the
    ''' block.
    ''' </summary>
    Public Sub AddBlock(ByVal Name As String, ByRef VARs As HPList, ByRef Attributes As HPList,
                        ByRef Matrix As RealMatrix, Optional ByVal Comments As String() = Nothing)
        ' --------------------------------------------------------------------------------
        ' Stores a block of MDIF data.  
        ' Handles VARs by:
        ' 1. Create new List
        ' 2. Copy all elements of VARs to new list as entries
        '    assigning correct type
        '    values will be stored in their native format.
        ' 3. Store the list as VARS for that block.

        ' Handles Attributes by:
        ' 1. Create new List
        ' 2. Copy all elements of Attributes to new list as entries
        '    assigning correct type
        '    values will be stored in their native format.
        ' 3. Store the list as Attributes for that block.

        ' Handles Matrix by:
        ' 1.  Copy Attributes to list(nList).Attributes as entries
        '       assigning correct types
        '       values will be stored in their native format.
        ' --------------------------------------------------------------------------------
        ' increase the size of the arrays:
        Dim _nBLs As Integer = 0
        ' The first block creates the arrays with one slot; later calls grow them by one with
        ' ReDim Preserve, so the new block always lands at index _nBLs.
        If IsNothing(BlockMatrix) Then
            ReDim BlockMatrix(0), BlockAttributes(0), BlockVARs(0), BlockNames(0), BlockComments(0)
        Else
            _nBLs = BlockMatrix.Length
            ReDim Preserve BlockMatrix(_nBLs), BlockAttributes(_nBLs), BlockVARs(_nBLs), BlockNames(_nBLs), BlockComments(_nBLs)
        End If

        BlockMatrix(_nBLs) = New HPMatrix(Name) ' construct a new block
        BlockNames(_nBLs) = Name
        ' Without comments the slot stays Nothing, which Write skips.
        If IsNothing(Comments) = False Then BlockComments(_nBLs) = Comments
        BlockVARs(_nBLs) = VARs.Clone()
        BlockAttributes(_nBLs) = Attributes.Clone()
        BlockMatrix(_nBLs).ImportRealMatrix(Matrix)

    End Sub

    ''' <summary>
    ''' Looks the block up by name; an unknown name gives index -1, which the integer overload turns
    ''' into the first block.
    ''' </summary>
    Public Function GetRealMatrix(ByVal BlkName As String, Optional ByVal PadToCreateComplex As Boolean = False) As RealMatrix
        Return GetRealMatrix(Me.BlockIndex(BlkName), PadToCreateComplex)
    End Function

    ''' <summary>
    ''' An out-of-range index is clamped rather than rejected: below 0 selects block 0 and past the
    ''' end selects the last block. Only an MDIF with no blocks returns Nothing. PadToCreateComplex
    ''' is passed to CreateRealMatrix unchanged.
    ''' </summary>
    Public Function GetRealMatrix(ByVal Index As Integer, Optional ByVal PadToCreateComplex As Boolean = False) As RealMatrix
        With Me
            Dim _nBLs As Integer = Me.BlockCount()
            If _nBLs = 0 Then Return Nothing
            If Index < 0 Then Index = 0
            If Index >= _nBLs Then Index = _nBLs - 1
            Return .BlockMatrix(Index).CreateRealMatrix(PadToCreateComplex)
        End With
    End Function

    ''' <summary>
    ''' The setter lowercases the value and drops any "_binary", so ".MDIF_Binary" is stored as
    ''' ".mdif".
    ''' </summary>
    Public Property DataType() As String
        Get
            DataType = myDataType
        End Get
        Set(ByVal value As String)
            myDataType = value.ToLower.Replace("_binary", "")
        End Set
    End Property

    Public Function BlockCount() As Integer
        BlockCount = 0
        If IsNothing(BlockMatrix) = False Then
            BlockCount = BlockMatrix.Length
        End If
    End Function

    ''' <summary>
    ''' Default property, so indexing the MDIF object itself returns a block name; an index at or
    ''' past the block count, or an MDIF without blocks, yields an empty string.
    ''' </summary>
    Default Public ReadOnly Property BlockName(ByVal Index As Integer) As String
        Get
            Dim _Name As String = ""
            If IsNothing(BlockNames) = False Then
                If Index < BlockNames.Length Then
                    _Name = BlockNames(Index)
                End If
            End If
            Return _Name
        End Get
    End Property

    ''' <summary>
    ''' Scans every block name and keeps the last match, so with duplicate names the highest index
    ''' wins; -1 means no match or no blocks.
    ''' </summary>
    Public ReadOnly Property BlockIndex(ByVal BlkName As String) As Integer
        Get
            Dim _blkIdx As Integer = -1
            If IsNothing(BlockMatrix) = False AndAlso BlockMatrix.Length() > 0 Then
                For i As Integer = 0 To BlockNames.Length - 1
                    If BlkName = BlockNames(i) Then _blkIdx = i
                Next
            End If
            Return _blkIdx
        End Get
    End Property
    ''' <summary>
    ''' Writes all blocks as ASCII text in the layout Read parses, overwriting FileName. Optional
    ''' header lines and a blank line come first. Each block then gets its comment lines, VAR lines,
    ''' a BEGIN line, "#" attribute lines, "%" column-name lines, data rows and END. No file is
    ''' created when there are no blocks.
    ''' </summary>
    Public Sub Write(ByVal FileName As String, Optional ByVal Header() As String = Nothing)

        If IsNothing(BlockMatrix) Then Exit Sub
        If BlockMatrix.Length = 0 Then Exit Sub

        ' ASCIIEncoding writes characters outside 7-bit ASCII as question marks.
        Dim _Ascii As New ASCIIEncoding
        Dim fileWriter As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(FileName, False, _Ascii)

        If IsNothing(Header) = False Then
            For i As Integer = 0 To Header.Length - 1
                fileWriter.WriteLine(Header(i))
            Next
            fileWriter.WriteLine("")
        End If

        For iBl = 0 To BlockMatrix.Length - 1
            If IsNothing(BlockComments(iBl)) = False AndAlso BlockComments(iBl).Length > 0 Then
                For i As Integer = 0 To BlockComments(iBl).Length - 1
                    fileWriter.WriteLine(BlockComments(iBl)(i))
                Next
                fileWriter.WriteLine("")
            End If

            ' VAR lines go before BEGIN, where Read expects them.
            If BlockVARs(iBl).count() > 0 Then
                For i As Integer = 0 To BlockVARs(iBl).count() - 1
                    fileWriter.WriteLine("VAR " & _
                                         BlockVARs(iBl)(i) & _
                                         "(" & BlockVARs(iBl).GetHPType(i) & ") = " & _
                                         BlockVARs(iBl).GetValueString(i))
                Next
            End If
            fileWriter.WriteLine("BEGIN " & BlockNames(iBl))
            If BlockAttributes(iBl).count() > 0 Then
                For i As Integer = 0 To BlockAttributes(iBl).count() - 1
                    fileWriter.WriteLine("# " & _
                                         BlockAttributes(iBl)(i) & _
                                         "(" & BlockAttributes(iBl).GetHPType(i) & ") = " & _
                                         BlockAttributes(iBl).GetValueString(i))
                Next
            End If

            ' Column names are written at most five to a line, each as name(type) after a "%", so
            ' seven columns give one line of five and one of two. Data rows are split at the same
            ' five-column boundaries, so one matrix row spans as many lines as there are header
            ' lines.
            Dim maxColInRow As Integer = 5
            For ColStart As Integer = 0 To _
                BlockMatrix(iBl).NameCount() - 1 Step maxColInRow
                Dim _rowstring As String = "%"
                For ColIdx As Integer = ColStart To _
                    Math.Min(BlockMatrix(iBl).NameCount() - 1, ColStart + maxColInRow - 1)
                    _rowstring &= " " & _
                                        BlockMatrix(iBl)(ColIdx) & _
                                        "(" & BlockMatrix(iBl).GetHPType(ColIdx) & ")"
                Next
                fileWriter.WriteLine(_rowstring)
            Next
            For iRow As Integer = 0 To BlockMatrix(iBl).MatrixRows - 1
                ' _colIdx counts positions in the stored row arrays, while ColIdx counts named
                ' columns; a column whose type reads "complex" holds two stored values, real then
                ' imaginary, so _colIdx runs ahead of ColIdx after it.
                Dim _colIdx As Integer = -1
                For ColStart As Integer = 0 To _
                    BlockMatrix(iBl).NameCount() - 1 Step maxColInRow
                    Dim _rowstring As String = ""
                    For ColIdx As Integer = ColStart To _
                        Math.Min(BlockMatrix(iBl).NameCount() - 1, ColStart + maxColInRow - 1)
                        _colIdx += 1
                        ' Text columns, typed "string" or "2", are written in double quotes from
                        ' the string array.
                        If BlockMatrix(iBl).GetHPType(ColIdx).ToLower = "string" Or _
                            BlockMatrix(iBl).GetHPType(ColIdx).ToLower = "2" Then
                            _rowstring &= " """ & _
                                BlockMatrix(iBl).MatrixSArray(iRow)(_colIdx) & _
                                """"
                        Else
                            Dim _ValStrFormat As String = "F"
                            Dim _RV As Double = 0.0
                            ' Integers print with no decimals, while reals and complex values use
                            ' ten-decimal exponent notation, so 1.5 prints as 1.5000000000E+000.
                            ' Every other type raises ArgumentException part way through the
                            ' output.
                            Select Case BlockMatrix(iBl).GetHPType(ColIdx).ToLower
                                Case "0", "int", "integer"
                                    _ValStrFormat = "F0"
                                Case "1", "real", "3", "complex"
                                    _ValStrFormat = "E10"
                                Case "4", "boolean"
                                    Throw New System.ArgumentException(
                                        "HPList:MDIF:Write: Cannot handle boolean in an MDIF file yet.")
                                Case "5", "binary"
                                    Throw New System.ArgumentException(
                                        "HPList:MDIF:Write: Cannot handle binary in an MDIF file yet.")
                                Case "6", "octal"
                                    Throw New System.ArgumentException(
                                        "HPList:MDIF:Write: Cannot handle octal in an MDIF file yet.")
                                Case "7", "hexadecimal"
                                    Throw New System.ArgumentException(
                                        "HPList:MDIF:Write: Cannot handle hexadecimal in an MDIF file yet.")
                                Case "8", "byte16"
                                    Throw New System.ArgumentException(
                                        "HPList:MDIF:Write: Cannot handle byte16 in an MDIF file yet.")
                                Case Else
                                    Throw New System.ArgumentException(
                                        "HPList:MDIF:Write: Unknown data type " & _
                                        BlockMatrix(iBl).GetHPType(ColIdx).ToLower & ".")
                            End Select
                            _RV = BlockMatrix(iBl).MatrixRArray(iRow)(_colIdx)
                            ' A first column named freq is scaled by 1E9 on output, so a stored
                            ' 2.4 is written as 2.4000000000E+009.
                            If ColIdx = 0 And BlockMatrix(iBl)(ColIdx) = "freq" Then _
                                _RV *= 1.0E+09
                            ' Non-negative values get two leading spaces and negative ones one, so
                            ' the minus sign takes the extra space and entries line up.
                            If _RV >= 0.0 Then
                                _rowstring &= "  " & _
                                _RV.ToString(_ValStrFormat)
                            Else
                                _rowstring &= " " & _
                                _RV.ToString(_ValStrFormat)
                            End If

                            ' handle time suffix
                            If ColIdx = 0 And BlockMatrix(iBl)(ColIdx) = "time" Then _
                                _rowstring &= "ns"
                            ' handle power adx
                            If _colIdx = 1 And BlockMatrix(iBl)(ColIdx) = "power" Then _
                                _rowstring &= "mW"
                            ' The imaginary part sits in the next stored position and is written
                            ' with the same format and spacing.
                            If BlockMatrix(iBl).GetHPType(ColIdx) = "complex" Then
                                _colIdx += 1
                                _RV = BlockMatrix(iBl).MatrixRArray(iRow)(_colIdx)
                                If _RV >= 0.0 Then
                                    _rowstring &= "  " & _
                                    _RV.ToString(_ValStrFormat)
                                Else
                                    _rowstring &= " " & _
                                    _RV.ToString(_ValStrFormat)
                                End If

                            End If
                        End If
                    Next
                    fileWriter.WriteLine(_rowstring)
                Next
            Next

            ' END and a blank line close each block.
            fileWriter.WriteLine("END")
            fileWriter.WriteLine("")
        Next

        fileWriter.Close()

    End Sub

    ''' <summary>
    ''' Raises ApplicationException if the file is missing or FileIsBusy reports it busy. Otherwise
    ''' it records the lowercased extension as the data type and parses the text, appending the
    ''' blocks after any already held.
    ''' </summary>
    Public Sub Read(ByVal FileName As String)
        ' --------------------------------------------------------------------------------
        ' Reads an mdif file
        ' Each line read is read in by read method
        ' Then inpured, based on whether it's a note, blank, begin, end, # ,etc.
        ' --------------------------------------------------------------------------------
        If My.Computer.FileSystem.FileExists(FileName) = False Then
            Throw New System.ApplicationException( _
                "File " & _
                FileName & _
                " did Not exist And could Not be read.")
        End If
        If modComplexFunctions.FileIsBusy(FileName) Then
            Throw New System.ApplicationException( _
                "File " & _
                FileName & _
                " was busy And could Not be freed.")
        End If

        ' For example "Data.MDF" gives ".mdf".
        myDataType = Path.GetExtension(FileName).ToLower

        Dim fileReader As StreamReader = My.Computer.FileSystem.OpenTextFileReader(FileName)
        ReadInFromStreamReader(fileReader)
    End Sub

    ''' <summary>
    ''' Parses text held in a byte array; Ext is stored as the data type without the lowercasing
    ''' that the setter and the file overload apply.
    ''' </summary>
    Public Sub Read(ByRef Bytes() As Byte, Optional ByVal Ext As String = ".mdif")
        myDataType = Ext
        Dim _MemStream As New MemoryStream(Bytes)
        ' StreamReader honours a byte-order mark and otherwise decodes as UTF-8.
        Dim fileReader As New StreamReader(_MemStream)
        ReadInFromStreamReader(fileReader)
    End Sub


    ''' <summary>
    ''' Makes a single pass over the text: outside blocks a line is a comment, a VAR statement, a
    ''' BEGIN, or is ignored. After BEGIN the inner loop consumes lines up to END. Both the main
    ''' variable list and the pending comments carry over from one block to the next.
    ''' </summary>
    Private Sub ReadInFromStreamReader(ByRef fileReader As StreamReader)
        While fileReader.EndOfStream = False
            ' --------------------------------------------------------------------------------
            ' find out which type of line it is to store.
            ' --------------------------------------------------------------------------------
            Dim _line As String = fileReader.ReadLine().Trim() ' remove leading and trailing blanks
            ' InStr is 1-based, so "= 1" means the line starts with that text; "rem" is matched in
            ' any case. Comment lines collect in BlockComment and are attached to the block whose
            ' END comes next, so comments written above a BEGIN belong to that block.
            If InStr(_line, "!") = 1 Or InStr(_line.ToLower, "rem") = 1 Then
                ' --------------------------------------------------------------------------------
                ' Is a comment, store it to its correct place
                ' --------------------------------------------------------------------------------
                If IsNothing(BlockComment) = True Then
                    ReDim BlockComment(0)
                Else
                    ' Grows the buffer by one slot for each comment line.
                    ReDim Preserve BlockComment(BlockComment.Length)
                End If
                BlockComment(BlockComment.Length - 1) = _line

            ElseIf InStr(_line.ToLower, "var") = 1 Then
                ' --------------------------------------------------------------------------------
                ' Is a variable statement
                ' --------------------------------------------------------------------------------
                VAR.AddToVariables(_line)
            ElseIf InStr(_line.ToLower, "begin") = 1 Then
                Dim _nBLs As Integer = 0
                If IsNothing(BlockMatrix) Then
                    ReDim BlockMatrix(0), BlockAttributes(0), BlockVARs(0), BlockNames(0), BlockComments(0)
                Else
                    _nBLs = BlockMatrix.Length
                    ReDim Preserve BlockMatrix(_nBLs), BlockAttributes(_nBLs), BlockVARs(_nBLs), BlockNames(_nBLs), BlockComments(_nBLs)
                End If
                ' Mid is 1-based, so starting at 6 skips "BEGIN", and "BEGIN ACDATA" names the
                ' block ACDATA; the same name labels the matrix and both lists.
                BlockNames(_nBLs) = Mid(_line, 6).Trim()
                BlockMatrix(_nBLs) = New HPMatrix(Mid(_line, 6).Trim()) ' construct a new item
                BlockAttributes(_nBLs) = New HPList(Mid(_line, 6).Trim())
                ' Placeholder; at END it is replaced by a clone of the main variable list, so the
                ' block gets every VAR line read before its END, including those that came before
                ' earlier blocks.
                BlockVARs(_nBLs) = New HPList(Mid(_line, 6).Trim())

                Dim _EndFound As Boolean = False ' entire block lines until END has been found
                While _EndFound = False
                    _line = fileReader.ReadLine().Trim()
                    ' Inside a block "#" lines are attributes and "%" lines add column names. A
                    ' line starting with "end" in any case closes the block, blank lines are
                    ' skipped, and anything else is stored as a data row.
                    If InStr(_line, "#") = 1 Then
                        BlockAttributes(_nBLs).AddToVariables(_line)
                    ElseIf InStr(_line, "%") = 1 Then
                        BlockMatrix(_nBLs).AddNamesToMatrix(_line)
                    ElseIf InStr(_line.ToLower, "end") = 1 Then
                        _EndFound = True
                        BlockVARs(_nBLs) = VAR.Clone()
                        ' Pending comments are cloned into the block and the buffer cleared, so
                        ' the next block starts with none.
                        If IsNothing(BlockComment) = False Then BlockComments(_nBLs) = CType(BlockComment.Clone, String())
                        BlockComment = Nothing
                    ElseIf _line = "" Then

                    Else
                        BlockMatrix(_nBLs).StoreMatrixLines(_line)
                    End If
                End While
            End If
        End While
        ' Closing the reader also closes the stream beneath it.
        fileReader.Close()
    End Sub

    ''' <summary>
    ''' Makes a deep copy by serializing this object into a memory stream and deserializing it back,
    ''' so the copy shares no arrays or lists with the original.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim MStream As New MemoryStream
        Dim BinaryFor As New BinaryFormatter
        BinaryFor.Serialize(MStream, Me)
        ' The stream must be rewound so Deserialize reads from its start.
        MStream.Seek(0, SeekOrigin.Begin)
        Return BinaryFor.Deserialize(MStream)
    End Function
End Class
