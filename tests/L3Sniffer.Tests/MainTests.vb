Imports System.IO
Imports System.Text.RegularExpressions
Imports Xunit
Imports CommandLineParse

Public Class MainTests
    Private Shared ReadOnly Exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "L3Sniffer.exe")
    Private Shared ReadOnly TextLine As New Regex("^000000 ([0-9A-F]{2} )+$")

    ' Runs L3Sniffer as a user would (root, for the capture device). With a sender, it runs in a
    ' network namespace of its own where the host's first address is 127.0.0.1, while the shell
    ' sends one UDP packet to it every 0.2 s; a capture that sees nothing ends after 20 s.
    Private Shared Function Run(ByVal args As String, Optional ByVal withSender As Boolean = False) As String
        Dim script As String = "mono '" & Exe & "' " & args
        If withSender Then
            script = "ip link set lo up; (for i in $(seq 50); do sleep 0.2; echo probe > /dev/udp/127.0.0.1/9; done) & timeout 20 " & script & "; kill %1"
        End If
        Dim psi As New ProcessStartInfo(If(withSender, "unshare", "bash"), If(withSender, "-n bash ", "") & "-c """ & script & """")
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        psi.WorkingDirectory = Path.GetTempPath()
        Using p As Process = Process.Start(psi)
            Dim output As String = p.StandardOutput.ReadToEnd()
            Assert.True(p.WaitForExit(30000))
            Return output
        End Using
    End Function

    <Fact>
    Public Sub PacketLimitWithFileWritesThatManyPacketsToAnEmptiedFile()
        Dim outfile As String = Path.Combine(Path.GetTempPath(), "l3sniffer-test.txt")
        File.WriteAllText(outfile, "old line" & vbLf)
        Run("-p 5 -f " & outfile, True)
        Dim lines As String() = File.ReadAllLines(outfile)
        Assert.Equal(5, lines.Length)
        Assert.All(lines, Sub(l) Assert.Matches(TextLine, l))
        Assert.All(lines, Sub(l) Assert.StartsWith("000000 45 ", l))
        ' On loopback only the outgoing copy of each packet counts: none if outgoing packets are missed,
        ' repeated lines if both copies are printed.
        Assert.Equal(lines, lines.Distinct())
    End Sub

    <Fact>
    Public Sub SecondsLimitEndsTheCaptureAndPrintsToStandardOutput()
        Dim watch As Stopwatch = Stopwatch.StartNew()
        Dim lines As String() = Run("-s 2", True).Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
        Assert.InRange(watch.Elapsed.TotalSeconds, 1, 8)
        Assert.NotEmpty(lines)
        Assert.All(lines, Sub(l) Assert.Matches(TextLine, l))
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
            Assert.StartsWith(reason & vbLf, output)
        End If
    End Sub

    <Fact>
    Public Sub ReceivePrintsOnlyThePacketsBytesAsOneText2pcapLine()
        Dim writer As New StringWriter()
        Dim stdout As TextWriter = Console.Out
        Console.SetOut(writer)
        Try
            L3Sniffer.Main.Receive(New Byte() {&H45, &HA, &HFF, &H99}, 3, "Console")
        Finally
            Console.SetOut(stdout)
        End Try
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
