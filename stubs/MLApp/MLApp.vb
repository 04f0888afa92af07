' A stand-in for the MATLAB automation server (MLApp.MLApp) that the post-processors drive with Execute and Quit.
' It hands each command on to one GNU Octave session (octave-cli, Debian package "octave"), so the user's .m files
' run and write their FileExchange files. The program it starts can be changed with the environment variable
' OCTAVE_CLI. Like the server, Execute returns the command window text, errors included, and does not throw.
Public Class MLApp
    Private myOctave As Process
    Private myOutput As New StringBuilder
    Private Const Done As String = "<<MLApp.Execute done>>"

    ' Copies of a post-processor share one session, as clients of the automation server do: one command at a time.
    Public Function Execute(ByVal Name As String) As String
        SyncLock Me
            Return Run(Name)
        End SyncLock
    End Function

    Private Function Run(ByVal Name As String) As String
        If myOctave Is Nothing OrElse myOctave.HasExited Then Start()
        Dim Command As String = Name
        ' MATLAB on Windows takes either slash in a path; Octave here takes only "/".
        If Command.TrimStart().StartsWith("cd ", StringComparison.OrdinalIgnoreCase) OrElse Command.TrimStart().StartsWith("cd(", StringComparison.OrdinalIgnoreCase) Then
            Command = Command.Replace("\", "/")
        End If
        SyncLock myOutput
            myOutput.Length = 0
        End SyncLock
        myOctave.StandardInput.Write("try" & vbLf & Command & vbLf & "catch err" & vbLf & _
            "disp(['??? Error: ' err.message])" & vbLf & "end" & vbLf & _
            "printf('%s\n', '" & Done & "'); fflush(stdout);" & vbLf)
        myOctave.StandardInput.Flush()
        Do
            SyncLock myOutput
                Dim Text As String = myOutput.ToString
                Dim At As Integer = Text.IndexOf(Done)
                If At >= 0 Then Return Text.Substring(0, At)
            End SyncLock
            If myOctave.HasExited Then
                SyncLock myOutput
                    Return myOutput.ToString
                End SyncLock
            End If
            Threading.Thread.Sleep(20)
        Loop
    End Function

    Public Sub Quit()
        SyncLock Me
            Close()
        End SyncLock
    End Sub

    Private Sub Close()
        If myOctave Is Nothing Then Exit Sub
        Try
            If Not myOctave.HasExited Then
                myOctave.StandardInput.WriteLine("exit")
                myOctave.StandardInput.Flush()
                If Not myOctave.WaitForExit(10000) Then myOctave.Kill()
            End If
        Catch ex As InvalidOperationException
        End Try
        myOctave.Dispose()
        myOctave = Nothing
    End Sub

    Private Sub Start()
        Dim Program As String = Environment.GetEnvironmentVariable("OCTAVE_CLI")
        If String.IsNullOrEmpty(Program) Then Program = "octave-cli"
        Dim Info As New ProcessStartInfo(Program, "--quiet --no-history --no-line-editing")
        Info.UseShellExecute = False
        Info.RedirectStandardInput = True
        Info.RedirectStandardOutput = True
        Info.RedirectStandardError = True
        Info.CreateNoWindow = True
        myOctave = New Process
        myOctave.StartInfo = Info
        AddHandler myOctave.OutputDataReceived, AddressOf Received
        AddHandler myOctave.ErrorDataReceived, AddressOf Received
        myOctave.Start()
        myOctave.BeginOutputReadLine()
        myOctave.BeginErrorReadLine()
        ' MATLAB on Windows opens files named with either slash ('FileExchange\Input\...' in the scripts the
        ' programs write); Octave here only with "/". Octave takes fopen and exist from these files on its path
        ' before its own: they turn "\" in the names into "/" (code, and so MATLAB's "\" operator, is untouched).
        Dim Folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "MLApp" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(Folder)
        IO.File.WriteAllText(IO.Path.Combine(Folder, "fopen.m"), "function varargout = fopen(varargin)" & vbLf & _
            "if nargin > 0 && ischar(varargin{1}), varargin{1} = strrep(varargin{1}, '\', '/'); end" & vbLf & _
            "[varargout{1:max(nargout, 1)}] = builtin('fopen', varargin{:});" & vbLf & "end" & vbLf)
        ' exist runs in the caller's workspace, as the built-in does (it also tells of the caller's variables).
        IO.File.WriteAllText(IO.Path.Combine(Folder, "exist.m"), "function varargout = exist(varargin)" & vbLf & _
            "varargin = strrep(strrep(varargin, '\', '/'), '''', '''''');" & vbLf & _
            "varargout{1} = evalin('caller', ['builtin(''exist''' sprintf(', ''%s''', varargin{:}) ')']);" & vbLf & "end" & vbLf)
        myOctave.StandardInput.Write("warning('off', 'Octave:shadowed-function'); addpath('" & Folder & "');" & vbLf)
    End Sub

    Private Sub Received(ByVal sender As Object, ByVal e As DataReceivedEventArgs)
        If e.Data Is Nothing Then Exit Sub
        SyncLock myOutput
            myOutput.AppendLine(e.Data)
        End SyncLock
    End Sub
End Class
