// Example Autoproxy file for AutoproxyResolve (see README)
function FindProxyForURL(url, host) {
  if (isPlainHostName(host) || dnsDomainIs(host, ".example.org")) return "DIRECT";
  if (shExpMatch(host, "*.example.com")) return "PROXY 127.0.0.1:3128";
  return "PROXY 127.0.0.1:3128; PROXY 127.0.0.1:8080";
}
