' The program's jobs, run as a user would: the built AutoproxyResolve.exe with two arguments
Public Class JobTests
    Implements IClassFixture(Of PacServer)

    ''' <summary>
    ''' The one PacServer xUnit builds for this class through IClassFixture and hands to the
    ''' constructor, so every test here shares its listener and port.
    ''' </summary>
    Private ReadOnly Server As PacServer
    ''' <summary>
    ''' The program's lines end in the platform newline, so each expected output is built with this
    ''' rather than a fixed line feed.
    ''' </summary>
    Private Shared ReadOnly NL As String = Environment.NewLine

    Public Sub New(ByVal Server As PacServer)
        Me.Server = Server
    End Sub

    ' Runs AutoproxyResolve.exe (under mono off Windows) and returns what it prints
    Private Shared Function Run(ByVal Args As String) As String
        Dim Exe As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "AutoproxyResolve.exe")
        Dim Start As New ProcessStartInfo(Exe, Args)
        ' Off Windows the exe is started through mono, with the exe path and the argument string
        ' joined by one space into mono's arguments.
        If Environment.OSVersion.Platform = PlatformID.Unix Then Start = New ProcessStartInfo("mono", Exe & " " & Args)
        Start.UseShellExecute = False
        Start.RedirectStandardOutput = True
        Using Program As Process = Process.Start(Start)
            ' Assigning to the function name sets the return value; all of standard output is read
            ' before waiting, so the child can never block on a full pipe while the test waits for
            ' it to exit.
            Run = Program.StandardOutput.ReadToEnd()
            Program.WaitForExit()
        End Using
    End Function

    Private Function RunPac(ByVal Body As String) As String
        Return Run(Server.Serve("function FindProxyForURL(url, host) { " & Body & " }") & " http://www.example.com/")
    End Function

    <Fact>
    Public Sub OneProxy()
        Dim Output As String = RunPac("if (url == 'http://www.example.com/' && host == 'www.example.com') return 'PROXY 127.0.0.1:3128'; return 'DIRECT';")
        ' One PROXY entry is printed as a single Proxy= line with the host and port only.
        Assert.Equal("Proxy=127.0.0.1:3128" & NL, Output)
    End Sub

    <Fact>
    Public Sub SeveralProxies()
        Dim Output As String = RunPac("return 'PROXY 127.0.0.1:3128; PROXY 127.0.0.2:8080';")
        ' VB string literals have no escapes, so the "\n" markers are swapped for the platform
        ' newline; several entries give the whole list and then the first one as Primary Proxy.
        Assert.Equal("List of viable proxies:\n127.0.0.1:3128\n127.0.0.2:8080\nPrimary Proxy=127.0.0.1:3128\n".Replace("\n", NL), Output)
    End Sub

    <Fact>
    Public Sub Direct()
        Assert.Equal("Proxy=DIRECT" & NL, RunPac("return 'DIRECT';"))
    End Sub

    <Fact>
    Public Sub UnreachablePacUrl()
        ' FreePort returns a port nothing listens on, so fetching the PAC is refused and the
        ' program prints its connect error.
        Dim Output As String = Run("http://127.0.0.1:" & PacServer.FreePort() & "/proxy.pac http://www.example.com/")
        Assert.Equal("ERROR: Unable to connect to AutoProxy URL to resolve Proxy Server" & NL, Output)
    End Sub

    <Theory>
    <InlineData("")>
    <InlineData("http://127.0.0.1/proxy.pac")>
    <InlineData("http://127.0.0.1/proxy.pac http://www.example.com/ http://www.example.org/")>
    <InlineData("ftp://127.0.0.1/proxy.pac http://www.example.com/")>
    Public Sub UsageText(ByVal Args As String)
        ' The four cases are no arguments, one, three, and a PAC URL whose scheme is ftp; each
        ' must print only the usage text.
        Dim Output As String = Run(Args)
        Assert.Contains("Usage:" & NL & "AutoproxyResolve.exe <Autoproxy URL> <Destination URL>", Output)
        Assert.DoesNotContain("Proxy=", Output)
        Assert.DoesNotContain("ERROR", Output)
    End Sub

End Class
