' Stand-in for RemoteExec, the tool RAPIER's remote run starts (tools\RemoteExec.exe) to copy its package to another
' machine and run it there. A tool that commands other machines is not rebuilt: this one does the same work on this
' machine, with a local folder standing for each remote system's drives.
'
'   RemoteExec.exe <system> /c <file> /u <user> /p <password> /w <working folder> [/i ...] /app <program>
'
' A path of the remote system (X:\a\b, \a\b or a\b) stands for the local folder <root>/<system>/x/a/b, where <root> is
' the folder named by the REMOTEEXEC_ROOT environment variable, or else <temp folder>/RemoteExec. The drive letter is
' lower-cased, so C:\temp and c:\temp are one folder. /c copies the local <file> into the /w folder (created when
' missing, an older copy overwritten); /app is started with the /w folder as its working folder (without /app: the
' copied file); RemoteExec waits for it to end and exits with its exit code. /u, /p and /i are accepted and not used;
' neither the user nor the password is printed. Exit code 1 (and a message on stderr) when it cannot copy or start.
Module RemoteExec

    Function Main(ByVal StrArgs() As String) As Integer
        Dim StrSystem As String = ""
        Dim StrCopyFile As String = ""
        Dim StrWorkFolder As String = ""
        Dim StrProgram As String = ""
        Dim I As Integer = 0

        Try
            Do While I < StrArgs.Length
                Select Case LCase(StrArgs(I))
                    Case "/c"
                        I = I + 1
                        StrCopyFile = StrArgs(I)
                    Case "/w"
                        I = I + 1
                        StrWorkFolder = StrArgs(I)
                    Case "/app"
                        I = I + 1
                        StrProgram = StrArgs(I)
                    Case "/u", "/p"
                        I = I + 1
                    Case "/i"
                    Case Else
                        StrSystem = StrArgs(I)
                End Select
                I = I + 1
            Loop
        Catch ex As IndexOutOfRangeException
            StrSystem = ""
        End Try

        If StrSystem = "" Or (StrCopyFile = "" And StrProgram = "") Then
            Console.Error.WriteLine("Usage: RemoteExec.exe <system> /c <file> /u <user> /p <password> /w <working folder> [/i] /app <program>")
            Return 1
        End If

        Dim StrRoot As String = Environment.GetEnvironmentVariable("REMOTEEXEC_ROOT")
        If String.IsNullOrEmpty(StrRoot) Then
            StrRoot = Path.Combine(Path.GetTempPath(), "RemoteExec")
        End If
        StrRoot = Path.Combine(StrRoot, StrSystem)

        Dim StrLocalWorkFolder As String = LocalPath(StrRoot, StrWorkFolder)

        Try
            Directory.CreateDirectory(StrLocalWorkFolder)

            If StrCopyFile <> "" Then
                StrCopyFile = StrCopyFile.Replace("\"c, Path.DirectorySeparatorChar)
                File.Copy(StrCopyFile, Path.Combine(StrLocalWorkFolder, Path.GetFileName(StrCopyFile)), True)
                If StrProgram = "" Then
                    StrProgram = StrWorkFolder & "\" & Path.GetFileName(StrCopyFile)
                End If
            End If

            Console.WriteLine("RemoteExec: running " & StrProgram & " on " & StrSystem & " in " & StrLocalWorkFolder)

            Using ProcRemote As Process = Process.Start(New ProcessStartInfo(LocalPath(StrRoot, StrProgram)) With {
                .WorkingDirectory = StrLocalWorkFolder, .UseShellExecute = False})
                ProcRemote.WaitForExit()

                Return ProcRemote.ExitCode
            End Using
        Catch ex As Exception
            Console.Error.WriteLine("RemoteExec: " & ex.Message)
            Return 1
        End Try
    End Function

    'The local folder standing for a path of the remote system (see the top of this file)
    Private Function LocalPath(ByVal StrRoot As String, ByVal StrRemotePath As String) As String
        Dim StrPath As String = StrRemotePath.Replace("/"c, "\"c)

        If StrPath.Length >= 2 AndAlso StrPath(1) = ":"c Then
            StrPath = Char.ToLowerInvariant(StrPath(0)) & StrPath.Substring(2)
        End If

        Return Path.Combine(StrRoot, StrPath.TrimStart("\"c).Replace("\"c, Path.DirectorySeparatorChar))
    End Function

End Module
