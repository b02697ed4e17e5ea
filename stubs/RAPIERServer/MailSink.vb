' Stand-in for the mail server RAPIER sends its "results uploaded" notice through (part of RAPIERServer).
' It speaks plain SMTP on 127.0.0.1:<smtp port> (no TLS, no login) and stores each message it accepts as one file in
' the mail folder: <yyyyMMdd-HHmmss>-<n>.eml, holding the lines X-Envelope-From: <MAIL FROM> and X-Envelope-To: <each
' RCPT TO, comma-separated>, then the message exactly as sent (dot-stuffing undone). Nothing is delivered anywhere.
Friend Class MailSink

    Public ReadOnly MailFolder As String
    Private ReadOnly Listener As TcpListener
    Private IntStored As Integer

    Public Sub New(ByVal IntPort As Integer, ByVal StrMailFolder As String)
        MailFolder = Path.GetFullPath(StrMailFolder)
        Directory.CreateDirectory(MailFolder)

        Listener = New TcpListener(IPAddress.Loopback, IntPort)
        Listener.Start()

        Dim Acceptor As New Thread(Sub()
                                       Do
                                           Dim Client As TcpClient = Listener.AcceptTcpClient()
                                           ThreadPool.QueueUserWorkItem(Sub() Converse(Client))
                                       Loop
                                   End Sub)
        Acceptor.IsBackground = True
        Acceptor.Start()
    End Sub

    Private Sub Converse(ByVal Client As TcpClient)
        Dim Latin1 As Encoding = Encoding.GetEncoding(28591)
        Dim StrFrom As String = ""
        Dim LstTo As New List(Of String)
        Dim StrLine As String

        Try
            Using Client
                Dim Reader As New StreamReader(Client.GetStream(), Latin1)
                Dim Writer As New StreamWriter(Client.GetStream(), Latin1)
                Writer.NewLine = vbCrLf
                Writer.AutoFlush = True
                Writer.WriteLine("220 127.0.0.1 RAPIERServer mail sink ready")

                Do
                    StrLine = Reader.ReadLine()
                    If StrLine Is Nothing Then
                        Exit Do
                    End If

                    Select Case UCase(Left(StrLine, 4))
                        Case "HELO", "EHLO"
                            Writer.WriteLine("250 127.0.0.1")
                        Case "MAIL"
                            StrFrom = Mid(StrLine, InStr(StrLine, ":") + 1).Trim()
                            LstTo.Clear()
                            Writer.WriteLine("250 OK")
                        Case "RCPT"
                            LstTo.Add(Mid(StrLine, InStr(StrLine, ":") + 1).Trim())
                            Writer.WriteLine("250 OK")
                        Case "DATA"
                            If LstTo.Count = 0 Then
                                Writer.WriteLine("503 RCPT first")
                            Else
                                Writer.WriteLine("354 End data with <CR><LF>.<CR><LF>")
                                Writer.WriteLine("250 OK stored as " & Store(Reader, StrFrom, LstTo))
                                LstTo.Clear()
                            End If
                        Case "RSET"
                            StrFrom = ""
                            LstTo.Clear()
                            Writer.WriteLine("250 OK")
                        Case "NOOP"
                            Writer.WriteLine("250 OK")
                        Case "QUIT"
                            Writer.WriteLine("221 Bye")
                            Exit Do
                        Case Else
                            Writer.WriteLine("502 Command not implemented")
                    End Select
                Loop
            End Using
        Catch ex As Exception
            Console.Error.WriteLine("Mail sink: " & ex.Message)
        End Try
    End Sub

    'Reads the message up to the line holding a single "." and writes it to a new file; returns the file's name
    Private Function Store(ByVal Reader As StreamReader, ByVal StrFrom As String, ByVal LstTo As List(Of String)) As String
        Dim SBMessage As New StringBuilder
        Dim StrLine As String = Reader.ReadLine()

        SBMessage.Append("X-Envelope-From: " & StrFrom & vbCrLf & "X-Envelope-To: " & String.Join(", ", LstTo) & vbCrLf)
        Do Until StrLine Is Nothing OrElse StrLine = "."
            SBMessage.Append(If(StrLine.StartsWith("."), StrLine.Substring(1), StrLine) & vbCrLf)
            StrLine = Reader.ReadLine()
        Loop

        Dim StrName As String = Format(Now, "yyyyMMdd-HHmmss") & "-" & CStr(Interlocked.Increment(IntStored)) & ".eml"
        File.WriteAllText(Path.Combine(MailFolder, StrName), SBMessage.ToString(), Encoding.GetEncoding(28591))

        Return StrName
    End Function

End Class
