' Stand-in for RAPIER's update/upload server (MailSink.vb: its mail server), on 127.0.0.1 only: it serves a release
' folder at /current (files, and ?op= list, exists, sha1, md5, info, dirsha1, ping) and stores zips POSTed to /upload.
Module RAPIERServer

    Private StrReleaseFolder As String
    Private StrUploadsFolder As String

    Function Main(ByVal StrArgs() As String) As Integer
        If StrArgs.Length <> 5 Then
            Console.Error.WriteLine("Usage: RAPIERServer.exe <http port> <release folder> <uploads folder> <smtp port> <mail folder>")
            Return 1
        End If

        StrReleaseFolder = Path.GetFullPath(StrArgs(1)).TrimEnd(Path.DirectorySeparatorChar)
        StrUploadsFolder = Path.GetFullPath(StrArgs(2))
        Directory.CreateDirectory(StrUploadsFolder)

        Dim Listener As New HttpListener
        Listener.Prefixes.Add("http://127.0.0.1:" & CInt(StrArgs(0)) & "/")
        Listener.Start()

        Dim Sink As New MailSink(CInt(StrArgs(3)), StrArgs(4))

        Console.WriteLine("RAPIERServer listening on http://127.0.0.1:" & StrArgs(0) & "/ (release " & StrReleaseFolder & " at /current, uploads to " &
                          StrUploadsFolder & ") and smtp 127.0.0.1:" & StrArgs(3) & " (mail to " & Sink.MailFolder & ")")

        Do
            ThreadPool.QueueUserWorkItem(AddressOf Serve, Listener.GetContext())
        Loop
    End Function

    Private Sub Serve(ByVal State As Object)
        Dim Context As HttpListenerContext = CType(State, HttpListenerContext)
        Dim StrPath As String = Uri.UnescapeDataString(Context.Request.Url.AbsolutePath)
        Dim StrOp As String = LCase(If(Context.Request.QueryString("op"), ""))

        Try
            If StrOp = "ping" Then
                Answer(Context, HttpStatusCode.OK, "pong")
            ElseIf StrPath = "/upload" Then
                ServeUpload(Context)
            ElseIf StrPath = "/current" Or StrPath.StartsWith("/current/") Then
                ServeRelease(Context, FindInRelease(Mid(StrPath, 9)), StrOp)
            Else
                Answer(Context, HttpStatusCode.NotFound, "not found")
            End If
        Catch ex As Exception
            Try
                Answer(Context, HttpStatusCode.InternalServerError, ex.Message)
            Catch
                'The client has gone
            End Try
        End Try
    End Sub

    Private Sub ServeRelease(ByVal Context As HttpListenerContext, ByVal StrLocal As String, ByVal StrOp As String)
        If StrLocal Is Nothing Then
            Answer(Context, HttpStatusCode.NotFound, "not found")
        ElseIf StrOp = "exists" Then
            Answer(Context, HttpStatusCode.OK, If(File.Exists(StrLocal), "file", "dir"))
        ElseIf Directory.Exists(StrLocal) Then
            Select Case StrOp
                Case "", "list"
                    Dim SBListing As New StringBuilder
                    For Each StrEntry As String In Directory.GetFileSystemEntries(StrLocal).OrderBy(Function(S) S, StringComparer.Ordinal)
                        SBListing.Append(Path.GetFileName(StrEntry) & vbTab & If(File.Exists(StrEntry), "file", "dir") & vbLf)
                    Next
                    Answer(Context, HttpStatusCode.OK, SBListing.ToString())
                Case "dirsha1"
                    Answer(Context, HttpStatusCode.OK, DirectorySHA1(StrLocal))
                Case Else
                    Answer(Context, HttpStatusCode.BadRequest, "not a file operation on a folder: " & StrOp)
            End Select
        Else
            Select Case StrOp
                Case ""
                    Context.Response.ContentType = "application/octet-stream"
                    Context.Response.ContentLength64 = New FileInfo(StrLocal).Length
                    Using FS As FileStream = File.OpenRead(StrLocal)
                        FS.CopyTo(Context.Response.OutputStream)
                    End Using
                    Context.Response.Close()
                Case "sha1"
                    Answer(Context, HttpStatusCode.OK, FileHash(StrLocal, SHA1.Create()))
                Case "md5"
                    Answer(Context, HttpStatusCode.OK, FileHash(StrLocal, MD5.Create()))
                Case "info"
                    Answer(Context, HttpStatusCode.OK, FileVersion(StrLocal) & vbTab &
                           File.GetLastWriteTimeUtc(StrLocal).ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture) & vbTab &
                           CStr(New FileInfo(StrLocal).Length))
                Case Else
                    Answer(Context, HttpStatusCode.BadRequest, "not a folder operation on a file: " & StrOp)
            End Select
        End If
    End Sub

    'The release file or folder a relative URL path names, its names matched ignoring case; Nothing when there is none
    Private Function FindInRelease(ByVal StrRelative As String) As String
        Dim StrLocal As String = StrReleaseFolder

        For Each StrName As String In StrRelative.Split(New Char() {"/"c, "\"c}, StringSplitOptions.RemoveEmptyEntries)
            If StrName = "." Or StrName = ".." Or Not Directory.Exists(StrLocal) Then
                Return Nothing
            End If

            Dim StrExact As String = Path.Combine(StrLocal, StrName)
            If File.Exists(StrExact) Or Directory.Exists(StrExact) Then
                StrLocal = StrExact
            Else
                StrLocal = Directory.GetFileSystemEntries(StrLocal).FirstOrDefault(
                    Function(S) String.Equals(Path.GetFileName(S), StrName, StringComparison.OrdinalIgnoreCase))
                If StrLocal Is Nothing Then
                    Return Nothing
                End If
            End If
        Next

        Return StrLocal
    End Function

    'The whole-tree checksum of RAPIER's DirectorySHA1Checksum
    Private Function DirectorySHA1(ByVal StrFolder As String) As String
        Dim LstLines As New List(Of String)

        For Each StrFile As String In Directory.GetFiles(StrFolder, "*", SearchOption.AllDirectories)
            Dim StrRelative As String = StrFile.Substring(StrFolder.TrimEnd(Path.DirectorySeparatorChar).Length).Replace(Path.DirectorySeparatorChar, "\"c).ToLowerInvariant()
            If Not StrRelative.Contains("\results") And Not StrRelative.Contains("\rapier.pdb") Then
                LstLines.Add(StrRelative & vbTab & FileHash(StrFile, SHA1.Create()) & vbLf)
            End If
        Next
        LstLines.Sort(StringComparer.Ordinal)

        Return HexString(SHA1.Create().ComputeHash(Encoding.UTF8.GetBytes(String.Concat(LstLines))))
    End Function

    Private Function FileHash(ByVal StrFile As String, ByVal Hash As HashAlgorithm) As String
        Using FS As FileStream = File.OpenRead(StrFile)
            Return HexString(Hash.ComputeHash(FS))
        End Using
    End Function

    Private Function HexString(ByVal BytHash() As Byte) As String
        Return BitConverter.ToString(BytHash).Replace("-", "").ToLowerInvariant()
    End Function

    Private Function FileVersion(ByVal StrFile As String) As String
        Try
            With FileVersionInfo.GetVersionInfo(StrFile)
                Return String.Format("{0}.{1}.{2}.{3}", .FileMajorPart, .FileMinorPart, .FileBuildPart, .FilePrivatePart)
            End With
        Catch ex As Exception
            Return "0.0.0.0"
        End Try
    End Function

    Private Sub ServeUpload(ByVal Context As HttpListenerContext)
        Dim BytBody() As Byte
        Dim StrContentType As String = If(Context.Request.ContentType, "")
        Dim StrName As String = ""

        If Context.Request.HttpMethod <> "POST" Then
            Answer(Context, HttpStatusCode.MethodNotAllowed, "POST a zip file")
            Exit Sub
        End If

        Using MS As New MemoryStream
            Context.Request.InputStream.CopyTo(MS)
            BytBody = MS.ToArray()
        End Using

        If StrContentType.StartsWith("multipart/form-data", StringComparison.OrdinalIgnoreCase) Then
            'Latin-1 maps each byte to one character and back, so the part can be cut out as text
            Dim Latin1 As Encoding = Encoding.GetEncoding(28591)
            Dim StrBody As String = Latin1.GetString(BytBody)
            Dim StrBoundary As String = "--" & Split(Mid(StrContentType, InStr(StrContentType, "boundary=") + 9), ";")(0).Trim(""""c)
            Dim IntHeaders As Integer = StrBody.IndexOf(StrBoundary, StringComparison.Ordinal)
            Dim IntData As Integer = StrBody.IndexOf(vbCrLf & vbCrLf, Math.Max(IntHeaders, 0), StringComparison.Ordinal) + 4
            Dim IntEnd As Integer = If(IntHeaders < 0 Or IntData < 4, -1, StrBody.IndexOf(vbCrLf & StrBoundary, IntData, StringComparison.Ordinal))

            If IntEnd < 0 Then
                Answer(Context, HttpStatusCode.BadRequest, "no file in the form")
                Exit Sub
            End If

            Dim MatchName As RegularExpressions.Match = RegularExpressions.Regex.Match(StrBody.Substring(IntHeaders, IntData - IntHeaders), "filename=""([^""]*)""")
            StrName = If(MatchName.Success, MatchName.Groups(1).Value, "")
            BytBody = Latin1.GetBytes(StrBody.Substring(IntData, IntEnd - IntData))
        End If

        StrName = Path.GetFileName(StrName.Replace("\"c, "/"c).Replace("/"c, Path.DirectorySeparatorChar))
        If StrName = "" Or BytBody.Length < 4 OrElse Not (BytBody(0) = &H50 And BytBody(1) = &H4B) Then
            Answer(Context, HttpStatusCode.BadRequest, "not a zip file")
            Exit Sub
        End If

        File.WriteAllBytes(Path.Combine(StrUploadsFolder, StrName), BytBody)
        Answer(Context, HttpStatusCode.Created, StrName)
    End Sub

    Private Sub Answer(ByVal Context As HttpListenerContext, ByVal IntStatus As Integer, ByVal StrText As String)
        Dim BytText() As Byte = Encoding.UTF8.GetBytes(StrText)

        Context.Response.StatusCode = IntStatus
        Context.Response.ContentType = "text/plain; charset=utf-8"
        Context.Response.ContentLength64 = BytText.Length
        Context.Response.OutputStream.Write(BytText, 0, BytText.Length)
        Context.Response.Close()
    End Sub

End Module
