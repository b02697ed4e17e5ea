using System;
using System.IO;
using System.Text.RegularExpressions;

namespace wEditor
{
    /// <summary>
    /// Pretty-prints HTML: one tag or text run per line, indented one tab per open element.
    /// Void elements, comments, declarations, PHP blocks and the content of script, style and pre
    /// elements do not change the depth; the latter three are copied as they are.
    /// </summary>
    public class HtmlFormatter
    {
        private static readonly Regex Token = new Regex(
            @"<(script|style|pre)\b[^>]*>.*?</\1\s*>|<!--.*?-->|<\?.*?\?>|<[^>]+>|[^<]+",
            RegexOptions.Singleline | RegexOptions.IgnoreCase);

        private static readonly string[] VoidTags = { "area", "base", "br", "col", "embed", "hr", "img", "input", "link", "meta", "param", "source", "track", "wbr" };

        public void Format(string html, TextWriter output)
        {
            int depth = 0;
            foreach (Match m in Token.Matches(html ?? ""))
            {
                string token = m.Value.Trim();
                if (token == "") continue;
                string name = Regex.Match(token, @"^</?([A-Za-z][A-Za-z0-9]*)").Groups[1].Value.ToLowerInvariant();
                bool closing = token.StartsWith("</");
                bool opening = !closing && name != "" && !token.EndsWith("/>")
                    && Array.IndexOf(VoidTags, name) < 0 && !Regex.IsMatch(token, @"</" + name + @"\s*>$", RegexOptions.IgnoreCase);
                if (closing) depth = Math.Max(0, depth - 1);
                output.WriteLine(new string('\t', depth) + token);
                if (opening) depth++;
            }
        }
    }
}
