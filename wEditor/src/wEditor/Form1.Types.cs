/*
 * Gathers the nested helper types Form1 uses: command enums, an XML keyword lookup for signature
 * hints, Bootstrap-style HTML snippets inserted by name, a wrapper that reads and sets attributes
 * on a browser element, a recent-file menu item and a command/argument pair. XMLHELPER parses both
 * keyword resources in its constructor, and GetINFO then only queries the parsed documents.
 * Snippets are reached by field name through SHTML.GetTAG. A RecentItem click routes its stored
 * path back to the owning Form1's OpenFileCMD.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using System.Xml;
using wEditor.Properties;
using wEditor.Utils;
using MySql.Data.MySqlClient;
using Microsoft.CSharp.RuntimeBinder;
using wEditor;

namespace wEditor
{
    public partial class Form1 : Form
    {
        public class EditWithRapier
        {
            public EditWithRapier()
            {
            }
        }

        public class Result
        {
            public bool AlterText;

            public string Output;

            public Result(bool v, string hex)
            {
                AlterText = v;
                Output = hex;
            }
        }

        /// <summary>
        /// Command codes carried in WorkerKommand.cmd.
        /// </summary>
        public enum DOWORK
        {
            LISTROOT,
            LISTFOLDER,
            OPENFILE,
            SAVEFILE,
            NOTHING,
            MAKEFOLDER,
            MAKEFILE,
            UPLOADFILE,
            DELETEFILE,
            DOWNLOADFILE,
            RENAMEFILE,
            RELOADFOLDER,
            SAVEANDREOPEN,
            OPENIFILE,
            OPENREMOTEFILE
        }

        /// <summary>
        /// Answers signature lookups from two XML keyword lists loaded from the php1 and javascript
        /// resources.
        /// </summary>
        internal class XMLHELPER
        {
            private XmlDocument doc;

            private XmlElement rootNode;

            private XmlDocument jsdoc;

            private XmlElement jsrootNode;

            /// <summary>
            /// Both resources are parsed eagerly, so a malformed resource makes LoadXml throw here
            /// during construction rather than during a later lookup.
            /// </summary>
            public XMLHELPER()
            {
                string phpData = Resources.php1;
                doc = new XmlDocument();
                doc.LoadXml(phpData);
                rootNode = (doc.DocumentElement);


                string jsData = Resources.javascript;
                jsdoc = new XmlDocument();
                jsdoc.LoadXml(jsData);
                jsrootNode = (jsdoc.DocumentElement);
            }

            /// <summary>
            /// Builds a "retVal keyword(param,param)" string for a keyword. It reads the JavaScript
            /// document when style is 41, 46, 47, 49 or 50, and the other document for any other
            /// style.
            /// </summary>
            public string GetINFO(string keyword, int style)
            {
                // The XPath is relative to the root element, so it matches only direct KeyWord
                // children whose name attribute equals the keyword exactly.
                string bd = "KeyWord[@name='" + keyword + "']";
                XmlNodeList ex;
                if
                (
                    style == 41 ||
                        style == 46 ||
                        style == 50 ||
                        style == 49 ||
                        style == 47
                )
                    ex = jsrootNode.SelectNodes(bd);
                else
                    ex = rootNode.SelectNodes(bd);

                string xf = "";
                List<string> pamm = new List<string>();
                string retval = "";
                // Each child of a matching KeyWord must carry retVal, and each grandchild a name
                // attribute; a missing attribute throws NullReferenceException. Parameters from
                // every child accumulate in one list, while retval keeps only the last child's
                // value. For example, children with params (a) and (b,c) and retVal x give "x
                // kw(a,b,c)".
                foreach (XmlElement child in ex)
                {
                    foreach (XmlNode item in child.ChildNodes)
                    {
                        retval = item.Attributes["retVal"].Value;
                        foreach (XmlNode p in item.ChildNodes)
                        {
                            pamm.Add(p.Attributes["name"].Value);
                        }
                    }
                }

                xf = "";
                // A keyword with no parameter nodes yields an empty string even when retVal was
                // found, so retVal int with no params gives "" and not "int kw()".
                if (pamm.Count > 0)
                {
                    xf = retval + " " + keyword + "(" + string.Join(",", pamm.ToArray()) + ")";
                }

                return xf;
            }
        }

        private enum WorkerMetod
        {
            NOTHING,
            CONNECT,
            CHANGEFOLDER,
            SAVEFILE,
            DOWNLOAD,
            UPLOAD,
            OPENREAD
        }

        private enum TEXTMODE
        {
            FULLTEXT,
            SELECTED,
            NOTHING
        }

        private enum swap
        {
            LOWER,
            UPPER
        }

        /// <summary>
        /// Fixed HTML snippets, mostly using Bootstrap classes, fetched by field name through
        /// GetTAG; &amp;nbsp; marks where selected text is placed.
        /// </summary>
        public class SHTML
        {
            public static string FORM = " <form class=\"form-inline\" action=\"\"><div class=\"\"><label for=\"email\">Email address:</label><input type=\"email\" class=\"form-control\" id=\"email\"></div><div class=\"form-group\"><label for=\"pwd\">Password:</label><input type=\"password\" class=\"form-control\" id=\"pwd\"></div><div class=\"checkbox\"><label><input type=\"checkbox\"> Remember me</label></div><button type=\"submit\" class=\"btn btn-default\">Submit</button></form> ";

            public static string BUTTON = "<button type=\"button\" class=\"btn btn-primary\"> Button </button>";

            public static string TEXTBOX = "<input type=\"text\" class=\"form-control\"  placeholder=\"\">";

            public static string INPUTFILE = "<input type=\"file\" class=\"form-control-file\" >";

            public static string TEXTAREA = "<textarea class=\"form-control\" rows=\"3\"></textarea>";

            public static string LABEL = "<label for=\"\">Label:</label>";

            public static string TYPEFILE = "<input type=\"file\" class=\"form-control-file\" id=\"\">";

            public static string SELECT = "<SELECT class=\"form-control\" name=\"\" ><option value=\"\"></option></select>";

            public static string CHECKBOX = "<input class=\"form-check-input\" type=\"checkbox\" value=\"\" >";

            public static string RADIOBUTTON = "<input class=\"form-check-input\" type=\"radio\" name=\"\" value=\"\">";

            public static string F12 = "<DIV CLASS=\"row\"><div class=\"col-md-12\">&nbsp;</div></DIV>";

            public static string F66 = "<div class=\"col-md-6\">&nbsp;</div><div class=\"col-md-6\">&nbsp;</div>";

            public static string F48 = "<div class=\"col-md-4\">&nbsp;</div><div class=\"col-md-8\">&nbsp;</div>";

            public static string F84 = "<div class=\"col-md-8\">&nbsp;</div><div class=\"col-md-4\">&nbsp;</div>";

            public static string F3333 = "<div class=\"col-md-3\">&nbsp;</div><div class=\"col-md-3\">&nbsp;</div><div class=\"col-md-3\">&nbsp;</div><div class=\"col-md-3\">&nbsp;</div>";

            public static string F39 = "<div class=\"col-md-3\">&nbsp;</div><div class=\"col-md-9\">&nbsp;</div>";

            public static string F93 = "<div class=\"col-md-9\">&nbsp;</div><div class=\"col-md-3\">&nbsp;</div>";

            public static string F444 = "<div class=\"col-md-4\">&nbsp;</div><div class=\"col-md-4\">&nbsp;</div><div class=\"col-md-4\">&nbsp;</div>";

            public static string textH1 = "<h1>&nbsp;</h1>";

            public static string textH2 = "<h2>&nbsp;</h2>";

            public static string textH3 = "<h3>&nbsp;</h3>";

            public static string textH4 = "<h4>&nbsp;</h4>";

            public static string textH5 = "<h5>&nbsp;</h5>";

            public static string textH6 = "<h6>&nbsp;</h6>";

            public static string textHR = "<hr>";

            public static string textList = "<UL><LI>&nbsp;</LI></UL>";

            public static string textSpace = "&nbsp;";

            /// <summary>
            /// Looks up the public static field named hTMLN by reflection, so the name must match a
            /// field exactly, including case, or GetField returns null and the call throws. The
            /// argument passed to GetValue is ignored for static fields. With selected text, every
            /// &amp;nbsp; is replaced: GetTAG("F66", "x") fills both columns with x, while snippets
            /// without &amp;nbsp;, such as BUTTON, come back unchanged.
            /// </summary>
            internal string GetTAG(string hTMLN, string selectedText)
            {
                if (selectedText != "")
                    return ((string)typeof(SHTML).GetField(hTMLN).GetValue(hTMLN)).Replace("&nbsp;", selectedText);
                else
                    return (string)typeof(SHTML).GetField(hTMLN).GetValue(hTMLN);
            }
        }

        /// <summary>
        /// Wraps a browser HtmlElement and exposes a per-tag list of attribute names together with
        /// their current values.
        /// </summary>
        public class IVHTMLELEMENT
        {
            private HtmlElement Elem;

            public List<string> ProprietyList { get; set; }

            public IVHTMLELEMENT(HtmlElement aCTELEMENT)
            {
                Elem = aCTELEMENT;
                string tag=Elem.TagName;
                // Only IMG gets attribute names. Any other tag gets an empty list, so Propriety
                // then returns an empty list too. The match is exact, so the tag name must be
                // upper case.
                switch (tag)
                {
                    case "IMG":
                        ProprietyList = "SRC|TITLE|ALT|ID|CLASS".Split('|').ToList();
                        break;

                    default:
                        ProprietyList = new List<string>();
                        break;
                }
            }

            public string TAG
            {
                get
                {
                    return Elem.TagName;
                }
            }

            /// <summary>
            /// Reads the attributes live from the element on each access and returns the values in
            /// ProprietyList order, so for an image SRC comes first and CLASS last.
            /// </summary>
            public List<string> Propriety
            {
                get
                {
                    List<string> pp = new List<string>();
                    foreach (var item in ProprietyList)
                        pp.Add(Elem.GetAttribute(item));

                    return pp;
                }
            }

            public string Id
            {
                get
                {
                    return Elem.GetAttribute("ID");
                }
                set
                {
                    Elem.SetAttribute("ID", value);
                }
            }
        }

        private enum AlterMode
        {
            TEXT,
            INSERT,
            NOTHING
        }

        /// <summary>
        /// Menu entry for a recently opened file, colored by extension, that opens the file when
        /// clicked.
        /// </summary>
        private class RecentItem : ToolStripMenuItem
        {
            /// <summary>
            /// image and Display are computed from the static FilePath, which all RecentItem
            /// instances share and each constructor overwrites with its own path.
            /// </summary>
            public static Image image
        => IconExtractor.GetIcon(FilePath, true).ToBitmap();
            public static string FilePath { get; set; }
            public static string Display => Path.GetFileName(FilePath);
            public string filepater { get; set; }
            /// <summary>
            /// The base constructor receives Display and image before FilePath is assigned below,
            /// so they come from the previously stored path. Text and Image are set again
            /// afterwards from this item's path, and Text then holds the full path.
            /// </summary>
            public RecentItem(string filepath) : base(Display, image, Recent_itmClick)
            {
                FilePath = filepath;
                filepater = filepath;
                this.Text = filepater;
                this.Tag = filepath;
                this.Image = image;
                // Extension checks are exact and case-sensitive, so ".CSS" does not match; other
                // extensions keep the default back color.
                var ext = Path.GetExtension(filepath);

                if (ext == ".css")
                {
                    this.BackColor = Color.LightGoldenrodYellow;
                }

                if (ext == ".php")
                {
                    this.BackColor = Color.MintCream;
                }

                if (ext == ".js")
                {
                    this.BackColor = Color.Lavender;
                }

                if (ext == ".htm" || ext == ".html")
                {
                    this.BackColor = Color.FloralWhite;
                }
            }

            /// <summary>
            /// Returns the instance's own path rather than the shared static FilePath, which later
            /// items may have overwritten.
            /// </summary>
            public string GetPath()
            {
                return filepater;
            }

            public string GetName()
            {
                return Path.GetFileName(filepater);
            }

            private static void Recent_itmClick(object sender, EventArgs e)
            {
                // Climbs from the item to its parent menu item, that item's owner strip and its
                // form, so the item must sit in a submenu of a menu on a Form1.
                RecentItem item = (RecentItem)sender;
                (item.OwnerItem.Owner.FindForm() as Form1).OpenFileCMD(item.GetPath());
            }
        }

        /// <summary>
        /// Pairs a DOWORK command with its argument (a queued job, or a finished job's result).
        /// </summary>
        private class WorkerKommand
        {
            internal DOWORK cmd { get; set; }

            internal object arg { get; set; }

            public WorkerKommand(DOWORK cmd, object arg)
            {
                this.cmd = cmd;
                this.arg = arg;
            }
        }
    }
}
