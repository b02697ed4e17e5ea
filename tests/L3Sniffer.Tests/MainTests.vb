Imports System.IO
Imports System.Text.RegularExpressions
Imports Xunit
Imports CommandLineParse

Public Class MainTests
    Private Shared ReadOnly Exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "L3Sniffer.exe")
    ''' <summary>
    ''' One text2pcap line: offset 000000, then each byte as two upper-case hex digits followed by a
    ''' space.
    ''' </summary>
    Private Shared ReadOnly TextLine As New Regex("^000000 ([0-9A-F]{2} )+$")

    ' Runs L3Sniffer as a user would (root, for the capture device). With a target, it runs in a
    ' network namespace of its own while the shell sends one UDP packet to the target every 0.2 s;
    ' a capture that sees nothing ends after 20 s. There the host's first address is 127.0.0.1, or,
    ' for any other target, 198.51.100.1 on a veth link to that target, which carries only the
    ' packets this machine sends.
    Private Shared Function Run(ByVal args As String, Optional ByVal target As String = Nothing) As String
        Dim script As String = "mono '" & Exe & "' " & args
        Dim withSender As Boolean = target IsNot Nothing
        If withSender Then
            ' In the new namespace lo starts down; the background loop sends up to 50 probes to
            ' UDP port 9 (bash's /dev/udp), one every 0.2 s, while timeout stops the sniffer after
            ' 20 s, and kill %1 ends the sender afterwards.
            script = "ip link set lo up; (for i in $(seq 50); do sleep 0.2; echo probe > /dev/udp/" & target & "/9; done) & timeout 20 " & script & "; kill %1"
            If target <> "127.0.0.1" Then script = "ip link add v0 type veth peer name v1 address 02:00:00:00:00:02; ip link set v0 up; ip link set v1 up; ip addr add 198.51.100.1/24 dev v0; ip neigh add " & target & " lladdr 02:00:00:00:00:02 dev v0; " & script
        End If
        ' With a target, bash runs under unshare -n in a network namespace of its own; without
        ' one, it runs as a plain bash -c, with the exe path inside single quotes in the
        ' double-quoted script.
        Dim psi As New ProcessStartInfo(If(withSender, "unshare", "bash"), If(withSender, "-n bash ", "") & "-c """ & script & """")
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        psi.WorkingDirectory = Path.GetTempPath()
        Using p As Process = Process.Start(psi)
            Dim output As String = p.StandardOutput.ReadToEnd()
            ' 30 s is more than the 20 s timeout plus the setup, so a hung run fails here rather
            ' than blocking the test.
            Assert.True(p.WaitForExit(30000))
            Return output
        End Using
    End Function

    <Fact>
    Public Sub PacketLimitWithFileWritesThatManyPacketsToAnEmptiedFile()
        Dim outfile As String = Path.Combine(Path.GetTempPath(), "l3sniffer-test.txt")
        ' The stale line lets the test show that L3Sniffer empties the file before writing.
        File.WriteAllText(outfile, "old line" & vbLf)
        Run("-p 5 -f " & outfile, "127.0.0.1")
        Dim lines As String() = File.ReadAllLines(outfile)
        Assert.Equal(5, lines.Length)
        Assert.All(lines, Sub(l) Assert.Matches(TextLine, l))
        ' Each line begins with the first byte of an IPv4 header, 45: version 4 and a header of 5
        ' words.
        Assert.All(lines, Sub(l) Assert.StartsWith("000000 45 ", l))
        ' Loopback carries each packet out and in again: each is printed once.
        Assert.Equal(lines, lines.Distinct())
    End Sub

    <Fact>
    Public Sub SecondsLimitEndsTheCaptureAndPrintsTheSentPacketsToStandardOutput()
        Dim watch As Stopwatch = Stopwatch.StartNew()
        Dim lines As String() = Run("-s 2", "198.51.100.2").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
        ' -s 2 must end the run well before the 20 s timeout; 1 to 8 s allows for namespace and
        ' mono start-up.
        Assert.InRange(watch.Elapsed.TotalSeconds, 1, 8)
        Assert.NotEmpty(lines)
        Assert.All(lines, Sub(l) Assert.Matches(TextLine, l))
        Assert.All(lines, Sub(l) Assert.Contains(" C6 33 64 01 C6 33 64 02 ", l)) ' 198.51.100.1 to 198.51.100.2
    End Sub

    <Theory>
    <InlineData("-?", Nothing)>
    <InlineData("-h", Nothing)>
    <InlineData("-x", "Reason: Unknown switch -x")>
    <InlineData("5", "Reason: Value 5 does not follow a switch")>
    <InlineData("-h 5", "Reason: Value 5 is not expected after -h")>
    Public Sub HelpAndWrongCommandLinesPrintUsage(ByVal args As String, ByVal reason As String)
        Dim output As String = Run(args)
        Assert.Contains("Usage: l3sniffer.exe [-s seconds] [-p packets] [-f outfile] [-?|-h]", output)
        If reason Is Nothing Then
            Assert.DoesNotContain("Reason:", output)
        Else
            ' The reason comes first, ending in a line feed, ahead of the usage text.
            Assert.StartsWith(reason & vbLf, output)
        End If
    End Sub

    <Fact>
    Public Sub ReceivePrintsOnlyThePacketsBytesAsOneText2pcapLine()
        Dim writer As New StringWriter()
        Dim stdout As TextWriter = Console.Out
        Console.SetOut(writer)
        Try
            ' Only the first 3 of the 4 bytes are given as the length, so &H99 must not be
            ' printed.
            L3Sniffer.Main.Receive(New Byte() {&H45, &HA, &HFF, &H99}, 3, "Console")
        Finally
            Console.SetOut(stdout)
        End Try
        ' The line is written through Console.Out, which the test has swapped for the
        ' StringWriter, so it ends in Environment.NewLine.
        Assert.Equal("000000 45 0A FF " & Environment.NewLine, writer.ToString())
    End Sub

    Private Shared Function Parse(ByVal commandLine As String, ByRef parser As CommandLineParser) As Boolean
        parser = New CommandLineParser(commandLine)
        L3Sniffer.Main.SetupCommandLineEntries(parser)
        Return parser.Parse()
    End Function

    <Theory>
    <InlineData("-p 5 -s 3 -f out.txt", "5", "3", "out.txt")>
    <InlineData("/f ""my out.txt"" /P 7", "7", Nothing, """my out.txt""")>
    Public Sub ValuesAreBoundToTheSwitchTheyFollow(ByVal commandLine As String, ByVal p As String, ByVal s As String, ByVal f As String)
        Dim parser As CommandLineParser = Nothing
        Assert.True(Parse(commandLine, parser))
        Dim bound As New Dictionary(Of String, String)
        For Each entry As CommandLineEntry In parser.Entries
            ' A value entry's MustFollowEntry is the switch it was parsed after, so keying by that
            ' switch's Value gives the switch-to-value pairs.
            If entry.HasValue AndAlso entry.MustFollowEntry IsNot Nothing Then bound(entry.MustFollowEntry.Value) = entry.Value
        Next
        Assert.Equal(p, If(bound.ContainsKey("p"), bound("p"), Nothing))
        Assert.Equal(s, If(bound.ContainsKey("s"), bound("s"), Nothing))
        Assert.Equal(f, If(bound.ContainsKey("f"), bound("f"), Nothing))
    End Sub

    <Theory>
    <InlineData("-p 5 6", "Value 6 is not expected after 5")>
    <InlineData("-s -p 4 /x", "Value /x is not expected after 4")>
    Public Sub TokensThatFitNoEntryFailTheParse(ByVal commandLine As String, ByVal reason As String)
        Dim parser As CommandLineParser = Nothing
        Assert.False(Parse(commandLine, parser))
        Assert.Equal({reason}, parser.Errors)
    End Sub
End Class
