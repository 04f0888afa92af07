' Maps file paths to icons and opens files or companion programs for the custom form controls.
' GetShellIconAsImage lowercases a path's extension and picks an embedded icon resource at 16 or
' 32 pixels, with a question-mark icon for anything unrecognised. It returns a standalone bitmap
' and disposes the temporary Icon. The SHFILEINFO structure, flag constants and SHGetFileInfo
' declaration expose the Windows shell icon lookup to callers. OpenFileWithProgram and OpenProgram
' launch processes only after checking that the target file exists.
Imports System.Runtime.InteropServices
Imports System.Drawing

Module GetFileIconModule

    ''' <summary>
    ''' Managed mirror of the native shell file-info record; the two inline string fields must keep
    ''' their fixed sizes of 260 and 80 characters so the marshalled layout matches what the shell
    ''' writes into.
    ''' </summary>
    Structure SHFILEINFO
        Public hIcon As IntPtr
        Public iIcon As Integer
        Public dwAttributes As Integer
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)> Public szDisplayName As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)> Public szTypeName As String
    End Structure

    ''' <summary>
    ''' Flag bits for the uFlags argument, combined with Or; for example SHGFI_ICON Or
    ''' SHGFI_SMALLICON (&amp;H101) asks for a small icon handle, while LARGEICON is zero and so is
    ''' the default size.
    ''' </summary>
    Public Const SHGFI_ICON As Integer = &H100
    Public Const SHGFI_SMALLICON As Integer = &H1
    Public Const SHGFI_LARGEICON As Integer = &H0
    Public Const SHGFI_OPENICON As Integer = &H2

    ''' <summary>
    ''' Declared Auto so the ANSI or Unicode entry point is chosen to match the ByValTStr fields;
    ''' cbFileInfo should be the marshalled size of the structure, and an icon handle returned in
    ''' hIcon belongs to the caller.
    ''' </summary>
    Public Declare Auto Function SHGetFileInfo Lib "shell32.dll" _
    (ByVal pszPath As String, ByVal dwFileAttributes As Integer, _
    ByRef psfi As SHFILEINFO, ByVal cbFileInfo As Integer, _
    ByVal uFlags As Integer) As IntPtr

    ''' <summary>
    ''' Returns a new bitmap that the caller owns; only the extension matters, so the file need not
    ''' exist.
    ''' </summary>
    Public Function GetShellIconAsImage(ByVal argPath As String, Optional ByVal LargeIcon As Boolean = False) As Image
        Dim ext As String
        Dim c_icon As Icon
        Dim icon As Image

        ' The Replace collapses doubled backslashes before the extension is taken, and ToLower
        ' makes matching case-insensitive, e.g. "D:\\runs\\Cal.S2P" gives ".s2p" and the SnP icon.
        ' A path with no extension yields an empty string and falls to Case Else; a Nothing path
        ' throws here.
        ext = IO.Path.GetExtension(argPath.Replace("\\", "\")).ToLower
        ' Added new Filesystem icons.
        Select Case ext
            Case ".combine", ".combine_archive"
                If LargeIcon = True Then
                    ' This Icon constructor picks the image in the resource closest to the
                    ' requested size, so resources lacking an exact 16 or 32 pixel image are still
                    ' shown.
                    c_icon = New Icon(My.Resources.Resources.Combine, 32, 32)
                Else
                    c_icon = New Icon(My.Resources.Resources.Combine, 16, 16)
                End If
                icon = c_icon.ToBitmap()
            Case ".complex"
                If LargeIcon = True Then
                    c_icon = New Icon(My.Resources.Resources.complex, 32, 32)
                Else
                    c_icon = New Icon(My.Resources.Resources.complex, 16, 16)
                End If
                icon = c_icon.ToBitmap()
            Case ".cascade"
                If LargeIcon = True Then
                    c_icon = New Icon(My.Resources.Resources._Interface, 32, 32)
                Else
                    c_icon = New Icon(My.Resources.Resources._Interface, 16, 16)
                End If
                icon = c_icon.ToBitmap()
            Case ".cascade_uncal"
                If LargeIcon = True Then
                    c_icon = New Icon(My.Resources.Resources.Interface_Uncal, 32, 32)
                Else
                    c_icon = New Icon(My.Resources.Resources.Interface_Uncal, 16, 16)
                End If
                icon = c_icon.ToBitmap()
            Case ".cascade_archive"
                If LargeIcon = True Then
                    c_icon = New Icon(My.Resources.Resources.InterfaceArchive, 32, 32)
                Else
                    c_icon = New Icon(My.Resources.Resources.InterfaceArchive, 16, 16)
                End If
                icon = c_icon.ToBitmap()
            Case ".model", ".operator"
                If LargeIcon = True Then
                    c_icon = New Icon(My.Resources.Resources.Model, 32, 32)
                Else
                    c_icon = New Icon(My.Resources.Resources.Model, 16, 16)
                End If
                icon = c_icon.ToBitmap()
            Case ".model_archive", ".operator_archive"
                If LargeIcon = True Then
                    c_icon = New Icon(My.Resources.Resources.ModelArchive, 32, 32)
                Else
                    c_icon = New Icon(My.Resources.Resources.ModelArchive, 16, 16)
                End If
                icon = c_icon.ToBitmap()
            Case ".meas"
                If LargeIcon = True Then
                    c_icon = New Icon(My.Resources.Resources.Measurement, 32, 32)
                Else
                    c_icon = New Icon(My.Resources.Resources.Measurement, 16, 16)
                End If
                icon = c_icon.ToBitmap()
            Case ".meas_archive"
                If LargeIcon = True Then
                    c_icon = New Icon(My.Resources.Resources.MeasurementArchive, 32, 32)
                Else
                    c_icon = New Icon(My.Resources.Resources.MeasurementArchive, 16, 16)
                End If
                icon = c_icon.ToBitmap()
            Case ".parameter", ".sumofparameters", ".sumofparameters_archive"
                If LargeIcon = True Then
                    c_icon = New Icon(My.Resources.Resources.Mechanism, 32, 32)
                Else
                    c_icon = New Icon(My.Resources.Resources.Mechanism, 16, 16)
                End If
                icon = c_icon.ToBitmap()
            Case ".pnagrabber"
                If LargeIcon = True Then
                    c_icon = New Icon(My.Resources.Resources.PostCal, 32, 32)
                Else
                    c_icon = New Icon(My.Resources.Resources.PostCal, 16, 16)
                End If
                icon = c_icon.ToBitmap()
            Case ".post", ".post_archive", ".postlist"
                If LargeIcon = True Then
                    c_icon = New Icon(My.Resources.Resources.PostProcessor, 32, 32)
                Else
                    c_icon = New Icon(My.Resources.Resources.PostProcessor, 16, 16)
                End If
                icon = c_icon.ToBitmap()
            Case ".waveform", ".variables"
                If LargeIcon = True Then
                    c_icon = New Icon(My.Resources.Resources.wave, 32, 32)
                Else
                    c_icon = New Icon(My.Resources.Resources.wave, 16, 16)
                End If
                icon = c_icon.ToBitmap()
            Case ".vnauncert", ".p1785", ".calkit"
                If LargeIcon = True Then
                    c_icon = New Icon(My.Resources.Resources.MonteCarlo, 32, 32)
                Else
                    c_icon = New Icon(My.Resources.Resources.MonteCarlo, 16, 16)
                End If
                icon = c_icon.ToBitmap()
            ' Touchstone-style families are matched only for one to eight ports; ".s9p" or higher
            ' gets the question-mark icon.
            Case ".s1p", ".s2p", ".s3p", ".s4p", ".s5p", ".s6p", ".s7p", ".s8p"
                If LargeIcon = True Then
                    c_icon = New Icon(My.Resources.Resources.SnP, 32, 32)
                Else
                    c_icon = New Icon(My.Resources.Resources.SnP, 16, 16)
                End If
                icon = c_icon.ToBitmap()
            Case ".w1p", ".w2p", ".w3p", ".w4p", ".w5p", ".w6p", ".w7p", ".w8p"
                If LargeIcon = True Then
                    c_icon = New Icon(My.Resources.Resources.WnP, 32, 32)
                Else
                    c_icon = New Icon(My.Resources.Resources.WnP, 16, 16)
                End If
                icon = c_icon.ToBitmap()
            Case ".voltage", ".current", ".power"
                If LargeIcon = True Then
                    c_icon = New Icon(My.Resources.Resources.PVI, 32, 32)
                Else
                    c_icon = New Icon(My.Resources.Resources.PVI, 16, 16)
                End If
                icon = c_icon.ToBitmap()
            ' Any extension not listed above, including an empty one, gets the generic
            ' question-mark icon so callers never receive Nothing.
            Case Else
                If LargeIcon = True Then
                    c_icon = New Icon(My.Resources.Resources.Question, 32, 32)
                Else
                    c_icon = New Icon(My.Resources.Resources.Question, 16, 16)
                End If
                icon = c_icon.ToBitmap()
        End Select
        ' Every branch assigns c_icon, so this Dispose is always reached with a valid object;
        ' ToBitmap produced an independent bitmap, so releasing the Icon does not affect the
        ' returned image.
        c_icon.Dispose()

        Return icon
    End Function

    Sub OpenFileWithProgram(ByVal FileName As String)
        ' Be sure that file name exists.
        If My.Computer.FileSystem.FileExists(FileName) Then
            ' Starting a document path rather than an executable relies on the shell's file
            ' association to choose the program; a missing file is silently ignored.
            Process.Start(FileName)
        End If
    End Sub

    ''' <summary>
    ''' Launches a companion executable from the application's startup folder according to the
    ''' extension given; matching is exact and case-sensitive, so ".SCM" does nothing.
    ''' </summary>
    Sub OpenProgram(ByVal FileExtension As String)
        Select Case FileExtension
            Case ".scm"
                ' The existence check keeps Process.Start from throwing when that companion
                ' program is not installed beside the application; in that case, or for an
                ' unlisted extension, the call does nothing.
                If My.Computer.FileSystem.FileExists(Application.StartupPath & "\StatistiCal_Plus.exe") = True Then
                    Process.Start(Application.StartupPath & "\StatistiCal_Plus.exe")
                End If
            Case ".wgm"
                If My.Computer.FileSystem.FileExists(Application.StartupPath & "\RWGCalculator.exe") = True Then
                    Process.Start(Application.StartupPath & "\RWGCalculator.exe")
                End If
            Case ".cdp"
                If My.Computer.FileSystem.FileExists(Application.StartupPath & "\CalibrateDUT Plus.exe") = True Then
                    Process.Start(Application.StartupPath & "\CalibrateDUT Plus.exe")
                End If
        End Select
    End Sub

End Module
