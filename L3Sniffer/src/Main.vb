' Captures raw IP packets arriving at the host's first resolved address and writes each one as a
' line of hex, either to the console or appended to a file. Main opens a raw socket, switches it
' into receive-all mode with IOControl, and registers the command-line options through
' SetupCommandLineEntries. It then reads the parsed values into a packet limit, a seconds limit
' and an output name. Its loop hands each received packet to Receive, which formats it and sends
' it to the console or to WriteLineToLogFile. The loop ends when a positive packet or seconds
' limit is reached; when both are zero it never ends.
Imports System.Net.Sockets
Imports System.Net
Imports CommandLineParse
Imports System.IO

Module Main

    Sub Main()
        Dim iRet As Integer
        Dim MyBufferSize As Integer = 4096
        ' VB array bounds are inclusive, so this holds 4097 bytes; receives fill at most the first
        ' 4096, and Receive reads only the count returned.
        Dim MyBuffer(MyBufferSize) As Byte
        Dim iResult As Integer
        Dim SIO_RCVALL As Integer

        'implment receive_all by calling WSAIoctl with the SIO_RCVALL option
        ' Create a socket, and set the blocking mode
        Dim sPL3IpSock As Socket = New Socket(AddressFamily.InterNetwork, SocketType.Raw, ProtocolType.IP)
        Dim sHostEntry As IPHostEntry
        sPL3IpSock.Blocking = False
        sHostEntry = Dns.GetHostByName(Dns.GetHostName())
        ' Port 0 is used, and the first address the host name resolves to decides which interface
        ' is captured on a machine with several addresses.
        sPL3IpSock.Bind(New IPEndPoint(sHostEntry.AddressList(0), 0))
        sPL3IpSock.SetSocketOption(SocketOptionLevel.IP, SocketOptionName.HeaderIncluded, 1)

        'enable promiscuous mode - so we can see all packets on nic this interface is bound to
        Dim ProtoByte As Byte()
        Dim ProtoDirectionByte As Byte()
        ProtoByte = New Byte(3) {1, 0, 0, 0}
        '00000001 enables promiscuous mode, 00000010 enables multicast
        ProtoDirectionByte = New Byte(3) {0, 0, 0, 0} ' RECEIVE INCOMING PACKETS

        ' Control code passed to IOControl; the 4-byte input buffer above carries the mode flag,
        ' and the 4-byte output buffer takes any reply.
        SIO_RCVALL = -1744830463
        iResult = sPL3IpSock.IOControl(SIO_RCVALL, ProtoByte, ProtoDirectionByte)

        ' packet count - lets us know how we are running
        Dim iPacketCount As Integer = 0
        Dim iMaxPackets As Integer = 0
        Dim dtStart As DateTime = Now
        Dim iMaxSeconds As Integer = 0
        ' Receive tests for this exact text to choose standard output instead of a file.
        Dim Outfile As String = "Console"

        Dim parser As CommandLineParser = New CommandLineParser(Command())

        ' changed to entry setup to remove duplicated code...
        SetupCommandLineEntries(parser)
        If parser.Parse() Then
            Dim entryH As CommandLineEntry
            For Each entryH In parser.Entries
                If entryH.HasValue Then
                    ' A help request ends the program at once, before any capture starts.
                    If entryH.Value = "?" Or entryH.Value = "h" Then
                        Usage()
                        End
                    End If
                    ' Only value entries are tied to a switch, and the switch's letter, read
                    ' through MustFollowEntry, decides which setting the value fills. For "-p 10",
                    ' the 10 follows the p switch and sets iMaxPackets to 10.
                    If Not IsNothing(entryH.MustFollowEntry) Then
                        If entryH.MustFollowEntry.Value = "p" Then
                            iMaxPackets = CType(entryH.Value, Integer)
                        ElseIf entryH.MustFollowEntry.Value = "s" Then
                            iMaxSeconds = CType(entryH.Value, Integer)
                        ElseIf entryH.MustFollowEntry.Value = "f" Then
                            Outfile = entryH.Value
                            ' WriteLineToLogFile appends, so an existing file is removed first to
                            ' keep a new capture from being added after old data. If removal
                            ' fails, the program exits before capturing anything.
                            If FileExists(Outfile) Then
                                If Not FileDelete(Outfile) Then
                                    Console.WriteLine("Reason: " & Outfile & " could not be deleted")
                                    End
                                End If
                            End If
                        End If
                    End If
                End If
            Next entryH
            ' Each limit counts only when it is positive. With -p 10 the loop stops once
            ' iPacketCount reaches 10, and with -s 30 it stops at the first check after 30
            ' seconds. Time is tested only between packets, so on a quiet network EndReceive can
            ' hold the loop past the limit.
            While Not ((iPacketCount >= iMaxPackets And iMaxPackets > 0) Or _
                      (ElapsedSeconds(dtStart) >= iMaxSeconds And iMaxSeconds > 0))
                ' EndReceive waits for this receive to finish, so each pass handles one datagram
                ' even though the socket is set non-blocking.
                Dim ar As IAsyncResult = sPL3IpSock.BeginReceive(MyBuffer, 0, MyBufferSize, SocketFlags.None, Nothing, Nothing)
                ' before we call endreceive we could capture the ip packets that are not TCP,UDP
                ' things to capture would be DNS responses, things like that
                iRet = sPL3IpSock.EndReceive(ar)
                Receive(MyBuffer, iRet, Outfile)
                iPacketCount += 1
            End While
        Else
            ' When parsing fails, every error is listed, then the help text is shown, and no
            ' capture runs.
            Dim stringerror As String
            For Each stringerror In parser.Errors
                Console.WriteLine("Reason: " & stringerror)
            Next
            Console.WriteLine("")
            Usage()

        End If


    End Sub

    ''' <summary>
    ''' Builds one line from the first buflen bytes: a fixed "000000 " offset, then each byte as two
    ''' uppercase hex digits followed by a space. Bytes 5 and 171 give "000000 05 AB ". Hex returns
    ''' "5" for 5, so the length check adds the leading zero.
    ''' </summary>
    Sub Receive(ByVal buf As Byte(), ByVal buflen As Integer, ByVal OutputFile As String)
        Dim iBufferIndex As Integer = 0
        Dim strNormalized As String = "000000 "

        While (iBufferIndex < buflen)
            If Len(Hex(buf(iBufferIndex))) < 2 Then
                strNormalized &= "0"
            End If
            strNormalized &= Hex(buf(iBufferIndex)) & " "
            iBufferIndex += 1
        End While

        If OutputFile = "Console" Then
            Console.WriteLine(strNormalized)
        Else
            WriteLineToLogFile(strNormalized, OutputFile)
        End If

    End Sub


    ''' <summary>
    ''' Gives the whole seconds between StartTime and now, which Main's loop compares with the -s
    ''' limit.
    ''' </summary>
    Function ElapsedSeconds(ByVal StartTime As Date) As Integer

        Return DateDiff(DateInterval.Second, StartTime, Now)

    End Function


    ''' <summary>
    ''' Prints the switch syntax registered in SetupCommandLineEntries, along with the defaults: no
    ''' limit for -s and -p, and standard output for -f.
    ''' </summary>
    Sub Usage()
        Console.WriteLine("Layer 3 Sniffer")
        Console.WriteLine("Copyright Example Corp. 2005")
        Console.WriteLine("Author:  Jane Doe")
        Console.WriteLine("Description:  Captures IP (Layer 3) packets on the default interface.  " & _
                          "Outputs packets in a format that can be converted to tcpdump by using " & _
                          """text2pcap -l 12 infile.txt outfile.cap"".  tcpdump format can be read " & _
                          "by many industry standard packet analyser tools (i.e. Ethereal)")
        Console.WriteLine("")
        Console.WriteLine("Usage: l3sniffer.exe [-s seconds] [-p packets] [-f outfile] [-?|-h]")
        Console.WriteLine(vbTab & "-s seconds - Number of seconds to capture.  (Infinite by default)")
        Console.WriteLine(vbTab & "-p packets - Number of packets to capture.  (Infinite by default)")
        Console.WriteLine(vbTab & "-f outfile - File to output capture to.  (StdOut by default)")
        Console.WriteLine(vbTab & "-? - Displays this help")
        Console.WriteLine(vbTab & "-h - Displays this help")

    End Sub

    ''' <summary>
    ''' Clears any earlier entries and errors, then adds each option as a switch. For -s, -p and -f
    ''' it also adds a following entry linked back through MustFollowEntry, and Main reads that link
    ''' to route each value. The -f value is a String entry and leaves MustFollow unset.
    ''' </summary>
    Sub SetupCommandLineEntries(ByVal parser As CommandLineParse.CommandLineParser)

        parser.Errors.Clear()
        parser.Entries.Clear()

        ' Seconds entry
        Dim secondsEntry As CommandLineEntry = parser.CreateEntry(CommandTypeEnum.Switch, "s")
        secondsEntry.Required = False
        parser.Entries.Add(secondsEntry)
        Dim secondsValue As CommandLineEntry = parser.CreateEntry(CommandTypeEnum.Value)
        secondsValue.MustFollowEntry = secondsEntry
        secondsValue.MustFollow = CommandLineParse.CommandTypeEnum.Switch
        secondsValue.Required = False
        parser.Entries.Add(secondsValue)

        ' Packets entry
        Dim packetsEntry As CommandLineEntry = parser.CreateEntry(CommandTypeEnum.Switch, "p")
        packetsEntry.Required = False
        parser.Entries.Add(packetsEntry)
        Dim packetsValue As CommandLineEntry = parser.CreateEntry(CommandTypeEnum.Value)
        packetsValue.MustFollowEntry = packetsEntry
        packetsValue.MustFollow = CommandLineParse.CommandTypeEnum.Switch
        packetsValue.Required = False
        parser.Entries.Add(packetsValue)

        ' Outfile entry
        Dim outfileEntry As CommandLineEntry = parser.CreateEntry(CommandTypeEnum.Switch, "f")
        outfileEntry.Required = False
        parser.Entries.Add(outfileEntry)
        Dim outfileValue As CommandLineEntry = parser.CreateEntry(CommandTypeEnum.String)
        outfileValue.MustFollowEntry = outfileEntry
        outfileValue.Required = False
        parser.Entries.Add(outfileValue)

        ' Including a help switch
        Dim helpEntry As CommandLineEntry = parser.CreateEntry(CommandTypeEnum.Switch, "h")
        helpEntry.Required = False
        parser.Entries.Add(helpEntry)

        ' Including a completely different method of calling the help
        Dim questionEntry As CommandLineEntry = parser.CreateEntry(CommandTypeEnum.Switch, "?")
        questionEntry.Required = False
        parser.Entries.Add(questionEntry)

    End Sub

    ''' <summary>
    ''' Each call opens the file for appending, writes one line and closes it, so the file is
    ''' reopened for every packet.
    ''' </summary>
    Function WriteLineToLogFile(ByVal StrLineToWrite As String, ByVal OutputFile As String)
        Dim objTextStream As New System.IO.StreamWriter(OutputFile, True)
        objTextStream.WriteLine(StrLineToWrite)
        objTextStream.Close()
    End Function

    Public Function FileExists(ByVal StrFilePath As String) As Boolean

        ' A quoted path loses its first and last characters. For "a.txt" with quotes, length 7,
        ' Mid from position 2 for 5 characters gives a.txt.
        If Left(StrFilePath, 1) = """" Then
            StrFilePath = Mid(StrFilePath, 2, Len(StrFilePath) - 2)
        End If

        Return File.Exists(StrFilePath)

    End Function

    Public Function FileDelete(ByVal StrFilePath As String) As Boolean

        If Left(StrFilePath, 1) = """" Then
            StrFilePath = Mid(StrFilePath, 2, Len(StrFilePath) - 2)
        End If

        ' Any exception from the check or the delete becomes False, which Main treats as a reason
        ' to stop; a file that does not exist counts as success.
        Try
            If FileExists(StrFilePath) Then
                File.Delete(StrFilePath)
            End If
            Return True

        Catch ex As Exception
            Return False
        End Try

    End Function

End Module
