// Stand-in for TortoiseSVN's command line (TortoiseProc.exe), written from what wEditor's SVN
// checkout dialog calls: "/command:checkout /url:URL /path:PATH [/closeonend:N]". It shows no
// window; the checkout is done by Debian's subversion client ("svn checkout"), whose output
// and exit code it passes on. Other commands are refused with exit code 1.
using System;
using System.Collections.Generic;
using System.Diagnostics;

namespace TortoiseProc
{
    public static class Program
    {
        public static int Main(string[] args)
        {
            Dictionary<string, string> options = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            foreach (string arg in args)
            {
                int colon = arg.IndexOf(':');
                if (arg.StartsWith("/") && colon > 0) options[arg.Substring(1, colon - 1)] = arg.Substring(colon + 1).Trim('"');
            }
            string command, url, path;
            options.TryGetValue("command", out command);
            if (command != "checkout" || !options.TryGetValue("url", out url) || !options.TryGetValue("path", out path))
            {
                Console.Error.WriteLine("usage: TortoiseProc /command:checkout /url:URL /path:PATH");
                return 1;
            }
            ProcessStartInfo info = new ProcessStartInfo("svn", "checkout --non-interactive \"" + url + "\" \"" + path + "\"");
            info.UseShellExecute = false;
            using (Process svn = Process.Start(info))
            {
                svn.WaitForExit();
                return svn.ExitCode;
            }
        }
    }
}
