' The PAC helper functions and the result rules of AutoProxy.Class1, each case a condition in a served .pac
Public Class PacHelperTests
    Implements IClassFixture(Of PacServer)

    ''' <summary>
    ''' The PacServer xUnit creates once for this class; each Resolve serves a fresh .pac on it.
    ''' </summary>
    Private ReadOnly Server As PacServer

    ' Today's values in GMT, for the range cases: day(n), month(n), hour(n) are n days, months, hours away
    Private Const Now As String = "var d = new Date(), H = d.getUTCHours(), D = d.getUTCDate(), Y = d.getUTCFullYear();
function day(n) { return ['SUN', 'MON', 'TUE', 'WED', 'THU', 'FRI', 'SAT'][(d.getUTCDay() + n + 7) % 7]; }
function month(n) { return ['JAN', 'FEB', 'MAR', 'APR', 'MAY', 'JUN', 'JUL', 'AUG', 'SEP', 'OCT', 'NOV', 'DEC'][(d.getUTCMonth() + n + 12) % 12]; }
function hour(n) { return (H + n + 24) % 24; }
"

    Public Sub New(ByVal Server As PacServer)
        Me.Server = Server
    End Sub

    Private Function Resolve(ByVal Pac As String) As String
        ' The destination URL comes first and the PAC URL second; GetProxyForUrl returns the
        ' resolved proxy text.
        Return New AutoProxy.Class1("http://www.example.com/", Server.Serve(Pac)).GetProxyForUrl()
    End Function

    Private Sub Check(ByVal Condition As String, ByVal Expected As Boolean)
        ' Now is put ahead of the PAC, so H, D, Y, day, month and hour exist for the condition;
        ' day and month add 7 or 12 before the modulo so a negative n still gives a valid index,
        ' e.g. on a Sunday (0) day(-1) gives (0 - 1 + 7) % 7 = 6, SAT.
        Dim Result As String = Resolve(Now & "function FindProxyForURL(url, host) { return (" & Condition & ") ? 'PROXY 127.0.0.1:1' : 'DIRECT'; }")
        Assert.Equal(If(Expected, "127.0.0.1:1", ""), Result)
    End Sub

    <Theory>
    <InlineData("shExpMatch('www.example.com', '*.example.com')", True)>
    <InlineData("shExpMatch('a1c', 'a?c')", True)>
    <InlineData("shExpMatch('axc', 'a.c')", False)>
    Public Sub ShExpMatch(ByVal Condition As String, ByVal Expected As Boolean)
        Check(Condition, Expected)
    End Sub

    <Theory>
    <InlineData("isInNet('192.168.1.200', '192.168.1.128', '255.255.255.128')", True)>
    <InlineData("isInNet('localhost', '127.0.0.0', '255.0.0.0')", True)>
    Public Sub IsInNet(ByVal Condition As String, ByVal Expected As Boolean)
        Check(Condition, Expected)
    End Sub

    <Theory>
    <InlineData("dnsDomainIs('www.example.com', '.example.com')", True)>
    <InlineData("localHostOrDomainIs('www.example.com', 'www.example.com')", True)>
    <InlineData("localHostOrDomainIs('www', 'www.example.com')", True)>
    <InlineData("localHostOrDomainIs('www.example.org', 'www.example.com')", False)>
    <InlineData("isPlainHostName('www')", True)>
    <InlineData("dnsDomainLevels('www.example.com') == 2", True)>
    <InlineData("dnsResolve('localhost') == '127.0.0.1' && isResolvable('localhost')", True)>
    <InlineData("/^\d+\.\d+\.\d+\.\d+$/.test(myIpAddress())", True)>
    Public Sub HostNames(ByVal Condition As String, ByVal Expected As Boolean)
        Check(Condition, Expected)
    End Sub

    <Theory>
    <InlineData("weekdayRange(day(0), 'GMT')", True)>
    <InlineData("weekdayRange(day(1), 'GMT')", False)>
    <InlineData("weekdayRange(day(1), day(0), 'GMT')", True)>
    <InlineData("weekdayRange(['SUN', 'MON', 'TUE', 'WED', 'THU', 'FRI', 'SAT'][new Date().getDay()])", True)>
    <InlineData("timeRange(H, 'GMT')", True)>
    <InlineData("timeRange(hour(1), 'GMT')", False)>
    <InlineData("timeRange(hour(1), H, 'GMT')", True)>
    <InlineData("timeRange(H, 0, H, 59, 'GMT')", True)>
    <InlineData("timeRange(H, 0, 0, H, 59, 59, 'GMT')", True)>
    <InlineData("timeRange(new Date().getHours())", True)>
    <InlineData("dateRange(D, 'GMT')", True)>
    <InlineData("dateRange(Y, 'GMT')", True)>
    <InlineData("dateRange(Y + 1, 'GMT')", False)>
    <InlineData("dateRange(month(0), 'GMT')", True)>
    <InlineData("dateRange(month(1), month(-1), 'GMT')", False)>
    <InlineData("dateRange(1, month(0), 31, month(0), 'GMT')", True)>
    <InlineData("dateRange(D, month(0), Y, D, month(0), Y, 'GMT')", True)>
    Public Sub Ranges(ByVal Condition As String, ByVal Expected As Boolean)
        Check(Condition, Expected)
    End Sub

    <Theory>
    <InlineData("PROXY 127.0.0.1:3128; DIRECT", "127.0.0.1:3128;DIRECT")>
    <InlineData("SOCKS 127.0.0.1:1080", "127.0.0.1:1080")>
    <InlineData("", "")>
    Public Sub Results(ByVal PacResult As String, ByVal Expected As String)
        Assert.Equal(Expected, Resolve("function FindProxyForURL(url, host) { return '" & PacResult & "'; }"))
    End Sub

    <Theory>
    <InlineData("function FindProxyForURL(url, host) {")>
    <InlineData("function FindProxy(url, host) { return 'DIRECT'; }")>
    <InlineData("function FindProxyForURL(url, host) { return null; }")>
    Public Sub FailuresThrow(ByVal Pac As String)
        Assert.ThrowsAny(Of Exception)(Function() Resolve(Pac))
    End Sub

End Class
