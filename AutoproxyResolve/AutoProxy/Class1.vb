' Resolves the proxy for a destination URL from an Autoproxy (.pac) file: the file is fetched over
' HTTP and its FindProxyForURL(url, host) is run in the Jint JavaScript engine, beside the standard
' PAC helper functions.
Public Class Class1

    Private ReadOnly StrDestinationURL As String
    Private ReadOnly StrProxyURL As String

    Public Sub New(ByVal DestinationURL As String, ByVal ProxyURL As String)
        StrDestinationURL = DestinationURL
        StrProxyURL = ProxyURL
    End Sub

    ' Returns "" for DIRECT, "host:port" for one proxy and "host:port;host:port" for several.
    ' Any failure (the .pac cannot be fetched, does not run or gives no string) throws.
    Public Function GetProxyForUrl() As String
        Dim StrPac As String
        Using client As New Net.WebClient()
            ' The .pac file itself is always fetched directly
            client.Proxy = Nothing
            StrPac = client.DownloadString(StrProxyURL)
        End Using

        Dim engine As New Engine()
        engine.SetValue("dnsResolve", New Func(Of String, String)(AddressOf DnsResolve))
        engine.SetValue("myIpAddress", New Func(Of String)(AddressOf MyIpAddress))
        engine.Execute(PacHelpers)
        engine.Execute(StrPac)
        Dim StrResult As String = engine.Invoke("FindProxyForURL", StrDestinationURL, New Uri(StrDestinationURL).Host).AsString()

        ' "PROXY a:80; SOCKS b:1080; DIRECT" becomes "a:80;b:1080;DIRECT"
        Dim ListProxy As New List(Of String)
        For Each StrEntry As String In StrResult.Split(";"c)
            Dim ArrWords() As String = StrEntry.Split(New Char() {" "c, vbTab}, StringSplitOptions.RemoveEmptyEntries)
            If ArrWords.Length = 0 Then Continue For
            If UCase(ArrWords(0)) = "DIRECT" Then
                ListProxy.Add("DIRECT")
            Else
                ListProxy.Add(ArrWords(1))
            End If
        Next
        If ListProxy.Count = 1 AndAlso ListProxy(0) = "DIRECT" Then Return ""
        Return String.Join(";", ListProxy)
    End Function

    ' dnsResolve(host): the first IPv4 address of the host, or null when it does not resolve
    Private Shared Function DnsResolve(ByVal StrHost As String) As String
        Try
            For Each Address As Net.IPAddress In Net.Dns.GetHostAddresses(StrHost)
                If Address.AddressFamily = Net.Sockets.AddressFamily.InterNetwork Then Return Address.ToString()
            Next
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ' myIpAddress(): the first IPv4 address of this machine that is not a loopback address
    Private Shared Function MyIpAddress() As String
        For Each Nic As Net.NetworkInformation.NetworkInterface In Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces()
            For Each Unicast As Net.NetworkInformation.UnicastIPAddressInformation In Nic.GetIPProperties().UnicastAddresses
                If Unicast.Address.AddressFamily = Net.Sockets.AddressFamily.InterNetwork AndAlso Not Net.IPAddress.IsLoopback(Unicast.Address) Then
                    Return Unicast.Address.ToString()
                End If
            Next
        Next
        Return "127.0.0.1"
    End Function

    ' The standard PAC helper functions; dnsResolve and myIpAddress come from the methods above.
    ' Ranges given high to low wrap around (weekdayRange("FRI", "MON"), timeRange(22, 6)).
    Private Const PacHelpers As String = "
function isPlainHostName(host) { return host.indexOf('.') < 0; }
function dnsDomainIs(host, domain) {
  return host.length >= domain.length && host.substring(host.length - domain.length) == domain;
}
function localHostOrDomainIs(host, hostdom) {
  return host == hostdom || (host.indexOf('.') < 0 && hostdom.indexOf(host + '.') == 0);
}
function isResolvable(host) { return dnsResolve(host) != null; }
function dnsDomainLevels(host) { return host.split('.').length - 1; }
function shExpMatch(str, shexp) {
  var re = shexp.replace(/[.+^${}()|[\]\\]/g, '\\$&').replace(/\*/g, '.*').replace(/\?/g, '.');
  return new RegExp('^' + re + '$').test(str);
}
function pacIp(ip) {
  var parts = String(ip).split('.'), n = 0;
  if (parts.length != 4) return null;
  for (var i = 0; i < 4; i++) {
    if (!/^\d{1,3}$/.test(parts[i]) || Number(parts[i]) > 255) return null;
    n = n * 256 + Number(parts[i]);
  }
  return n;
}
function isInNet(host, pattern, mask) {
  var ip = pacIp(host);
  if (ip == null) ip = pacIp(dnsResolve(host));
  if (ip == null) return false;
  return ((ip & pacIp(mask)) >>> 0) == ((pacIp(pattern) & pacIp(mask)) >>> 0);
}
var pacDays = ['SUN', 'MON', 'TUE', 'WED', 'THU', 'FRI', 'SAT'];
var pacMonths = ['JAN', 'FEB', 'MAR', 'APR', 'MAY', 'JUN', 'JUL', 'AUG', 'SEP', 'OCT', 'NOV', 'DEC'];
function pacArgs(args) {
  var a = Array.prototype.slice.call(args), gmt = a.length > 0 && a[a.length - 1] == 'GMT';
  if (gmt) a.pop();
  var k = a.length == 1 ? 1 : a.length / 2;
  return { lo: a.slice(0, k), hi: a.slice(a.length - k), gmt: gmt, now: new Date(), ok: k == 1 || k == 2 || k == 3 };
}
function pacInRange(lo, now, hi) { return lo <= hi ? lo <= now && now <= hi : now >= lo || now <= hi; }
function weekdayRange() {
  var r = pacArgs(arguments), day = r.gmt ? r.now.getUTCDay() : r.now.getDay();
  var lo = pacDays.indexOf(r.lo[0]), hi = pacDays.indexOf(r.hi[0]);
  return lo >= 0 && hi >= 0 && pacInRange(lo, day, hi);
}
function timeRange() {
  var r = pacArgs(arguments), d = r.now;
  var now = r.gmt ? [d.getUTCHours(), d.getUTCMinutes(), d.getUTCSeconds()] : [d.getHours(), d.getMinutes(), d.getSeconds()];
  function key(v) { var n = 0; for (var i = 0; i < r.lo.length; i++) n = n * 100 + Number(v[i]); return n; }
  return r.ok && pacInRange(key(r.lo), key(now), key(r.hi));
}
function dateRange() {
  var r = pacArgs(arguments), d = r.now;
  var now = r.gmt ? [d.getUTCFullYear(), d.getUTCMonth(), d.getUTCDate()] : [d.getFullYear(), d.getMonth(), d.getDate()];
  function fields(v) {
    var f = [null, null, null];
    for (var i = 0; i < v.length; i++) {
      var month = pacMonths.indexOf(v[i]);
      if (month >= 0) f[1] = month; else if (Number(v[i]) > 31) f[0] = Number(v[i]); else f[2] = Number(v[i]);
    }
    return f;
  }
  var lo = fields(r.lo), hi = fields(r.hi);
  function key(f) { return (lo[0] == null ? 0 : f[0] * 10000) + (lo[1] == null ? 0 : f[1] * 100) + (lo[2] == null ? 0 : f[2]); }
  return r.ok && pacInRange(key(lo), key(now), key(hi));
}
"

End Class
