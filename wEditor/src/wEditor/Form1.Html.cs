/*
 * Connects the form's visual HTML composer (htmlEditor1, driven through MSHTML document commands)
 * with the Scintilla code editor held in editor. Toolbar handlers either send formatting commands
 * to the composer or wrap and replace text in the code editor. Sync, the UpdateCodes/UpdateViews
 * timer pair and eReSync copy markup between the two views, and the timer checks and the
 * html_cansend/edit_cansend flags stop both directions from running at once. SeoCheck scans the
 * code editor's text with regular expressions and lists its findings as SeoBlock items that
 * listBox1 can select in the editor. SeoSolve, with AddAttribute, ProcessMatch and GetAttribute,
 * fills in missing link titles and image alt text, and panel visibility and the chosen stylesheet
 * persist through Settings.Default.
 */
using ScintillaNET;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Text;
using System.Text.RegularExpressions;
using System.Web;
using System.Windows.Forms;
using wEditor.Extended;

namespace wEditor
{
    public partial class Form1 : Form
    {
       /// <summary>
       /// Reopens the composer panel if it was collapsed and saves that state so the panel stays
       /// open on the next start, then hands the active code editor to htmlEditor1.InsertHTML; with
       /// no active editor nothing happens.
       /// </summary>
       private void TOHTML_Click(object sender, EventArgs e)
        {

            if (editor != null)
            {
                if (splitContainer2.Panel2Collapsed)
                {
                    splitContainer2.Panel2Collapsed = false;
                    Settings.Default.HtmlEditorClosed = false;
                    Settings.Default.Save();
                }

                htmlEditor1.InsertHTML(editor, true, false);

            }
        }

        private void TOEDITOR_Click(object sender, EventArgs e)
        {
        }

        private void COMPSHOW_Click(object sender, EventArgs e)
        {
            // The saved HtmlEditorClosed value always mirrors the new collapsed state, so the
            // panel comes back the same way on the next start.
            splitContainer2.Panel2Collapsed = !splitContainer2.Panel2Collapsed;
            Settings.Default.HtmlEditorClosed = splitContainer2.Panel2Collapsed;
            Settings.Default.Save();
        }

       

        private void FontBox_SelectedIndexChanged_1(object sender, EventArgs e)
        {
            // Any exception thrown while applying the font is swallowed, and the combo box keeps
            // its new selection.
            try
            {
                object selectedItem = FontBox.SelectedItem;
                htmlEditor1.Exec(HtmlAction.fontName, selectedItem);
            }catch(Exception) { }
        }

        private void FB_Click(object sender, EventArgs e)
        {
            ColorDialog colorDialog = new ColorDialog();
            if (colorDialog.ShowDialog() == DialogResult.OK)
            {
                // ColorTranslator.ToHtml turns the dialog color into an HTML color string, so a
                // custom color with RGB 255,0,0 is sent as "#FF0000"; the chosen color is then
                // shown on the FF button's ForeColor.
                string valueToInsert = ColorTranslator.ToHtml(colorDialog.Color);
                htmlEditor1.Exec(HtmlAction.foreColor, valueToInsert);
                FF.ForeColor = colorDialog.Color;
            }
        }

        private void FF_Click(object sender, EventArgs e)
        {
            ColorDialog colorDialog = new ColorDialog();
            if (colorDialog.ShowDialog() == DialogResult.OK)
            {
                // Same conversion as the other color button, but sent as the BackColor command and
                // shown on the FB button's BackColor.
                string valueToInsert = ColorTranslator.ToHtml(colorDialog.Color);
                htmlEditor1.Exec(HtmlAction.BackColor, valueToInsert);
                FB.BackColor = colorDialog.Color;
            }
        }

        private void LNK_Click(object sender, EventArgs e)
        {
            htmlEditor1.Exec(HtmlAction.createLink, "", true);
        }

        private void ULK_Click(object sender, EventArgs e)
        {
            ULK.Enabled = !htmlEditor1.Exec(HtmlAction.unlink);
        }

        private void CLEAN_Click(object sender, EventArgs e)
        {
            // Only the composer body is emptied; the code editor text is not changed by this
            // handler.
            htmlEditor1.BodyHTML = "";
        }

        private void EU_Click(object sender, EventArgs e)
        {
            htmlEditor1.Exec(HtmlAction.undo);
        }

        private void ER_Click(object sender, EventArgs e)
        {
            htmlEditor1.Exec(HtmlAction.redo);
        }

        private void TXP_Click(object sender, EventArgs e)
        {
            htmlEditor1.Exec(HtmlAction.encrase);
        }

        private void TXM_Click(object sender, EventArgs e)
        {
            htmlEditor1.Exec(HtmlAction.decrase);
        }

        private void EB_Click(object sender, EventArgs e)
        {
            // The Checked state of this and the following formatting buttons is taken from Exec's
            // return value and is not toggled locally.
            EB.Checked = htmlEditor1.Exec(HtmlAction.Bold);
        }

        private void EI_Click(object sender, EventArgs e)
        {

            EI.Checked = htmlEditor1.Exec(HtmlAction.italic);
        }

        private void EUN_Click(object sender, EventArgs e)
        {
            EUN.Checked = htmlEditor1.Exec(HtmlAction.underline);
        }

        private void TL_Click(object sender, EventArgs e)
        {
            TL.Checked = htmlEditor1.Exec(HtmlAction.justifyLeft);
        }

        private void TC_Click(object sender, EventArgs e)
        {
            TC.Checked = htmlEditor1.Exec(HtmlAction.justifyCenter);
        }

        private void TR_Click(object sender, EventArgs e)
        {
            TR.Checked = htmlEditor1.Exec(HtmlAction.justifyRight);
        }

        private void TJ_Click(object sender, EventArgs e)
        {
            TJ.Checked = htmlEditor1.Exec(HtmlAction.justifyFull);

        }

        /*----------------- STYLES----*/
        private void Bootstrap4ToolStripMenuItem_Click(object sender, EventArgs e)
        {
           // Each click adds a new stylesheet at index 1 of the composer document and fills it
           // with the embedded Bootstrap 4 CSS, or an empty string if the resource is null; this
           // code removes no sheet added earlier. StartCSS stores the choice by name.
           mshtml.IHTMLDocument2 doc = htmlEditor1.Document.DomDocument as mshtml.IHTMLDocument2;
            mshtml.IHTMLStyleSheet style = doc.createStyleSheet("", 1);
            style.cssText = Properties.Resources.bootstrap4 ?? "";

            Settings.Default.StartCSS = "bootstrap4";
            Settings.Default.Save();
        }

        private void Bootstrap3ToolStripMenuItem_Click(object sender, EventArgs e)
        {
            mshtml.IHTMLDocument2 doc = htmlEditor1.Document.DomDocument as mshtml.IHTMLDocument2;
            mshtml.IHTMLStyleSheet style = doc.createStyleSheet("", 1);
            style.cssText = Properties.Resources.bootstrap3 ?? "";

            Settings.Default.StartCSS = "bootstrap3";
            Settings.Default.Save();
        }

        private void NessunoToolStripMenuItem_Click(object sender, EventArgs e)
        {
            mshtml.IHTMLDocument2 doc = htmlEditor1.Document.DomDocument as mshtml.IHTMLDocument2;
            mshtml.IHTMLStyleSheet style = doc.createStyleSheet("", 1);
            // An empty sheet is added and StartCSS is cleared, so no framework name is stored for
            // the next start.
            style.cssText ="";
            Settings.Default.StartCSS = "";
            Settings.Default.Save();
        }

        private void Form1_Resize(object sender, EventArgs e)
        {
            // The stored size includes LeftPanel's width only while IsVisible is true; otherwise
            // it is just the size of AllSplit.
            if (IsVisible){ StartEditorSize = new Size(AllSplit.Width + LeftPanel.Width, AllSplit.Height); } else { 
                StartEditorSize = new Size(AllSplit.Width, AllSplit.Height);}
        }

        private void statusText_Click(object sender, EventArgs e)
        {
            // Treats the status bar text as a file path. When that file exists, Explorer opens its
            // folder with the file selected through the /select switch, and the full path is
            // quoted so spaces survive. The wait cursor is shown only while the process is
            // launched.
            string outpath= statusText.Text;
                if(System.IO.File.Exists(outpath))
            {
                Cursor = Cursors.WaitCursor;
                outpath = Path.GetFullPath(outpath);
                Process.Start("explorer.exe", string.Format("/select,\"{0}\"", outpath));
                Cursor = Cursors.Default;
            } 
        }

        private void hTMLComposerToolStripMenuItem_VisibleChanged(object sender, EventArgs e)
        {
            
        }

        private void editorContex_VisibleChanged(object sender, EventArgs e)
        {
            // All four items are disabled first on every visibility change, showing or hiding, so
            // each opening reflects the current clipboard and selection; with no active editor
            // they all stay disabled.
            tagliaToolStripMenuItem.Enabled = false;
            copiaToolStripMenuItem.Enabled = false;
            hTMLComposerToolStripMenuItem.Enabled = false;
            incollaToolStripMenuItem.Enabled = false;

            if (editor != null)
            {

                // Paste needs text on the clipboard, while cut, copy and the composer item need a
                // non-empty selection.
                if (Clipboard.ContainsText(TextDataFormat.Text))
                {
                    incollaToolStripMenuItem.Enabled = true;
                }

                string selectedText = editor.SelectedText;
                if (selectedText != "")
                {
                    tagliaToolStripMenuItem.Enabled = true;
                    copiaToolStripMenuItem.Enabled = true;
                    hTMLComposerToolStripMenuItem.Enabled = true;

                }
                else
                {
                    tagliaToolStripMenuItem.Enabled = false;
                    copiaToolStripMenuItem.Enabled = false;
                    hTMLComposerToolStripMenuItem.Enabled = false;
                }
            }
        }

        private void tagliaToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Each clipboard and selection command here is wrapped in an undo action so it is
            // undone as one step.
            editor.BeginUndoAction();
            editor.Cut();
            editor.EndUndoAction();
        }

        private void copiaToolStripMenuItem_Click(object sender, EventArgs e)
        {
            editor.BeginUndoAction();
            editor.Copy();
            editor.EndUndoAction();
        }

        private void incollaToolStripMenuItem_Click(object sender, EventArgs e)
        {
            editor.BeginUndoAction();
            editor.Paste();
            editor.EndUndoAction();
        }

        private void selezionaTuttoToolStripMenuItem_Click(object sender, EventArgs e)
        {
            editor.BeginUndoAction();
            editor.SelectAll();
            editor.EndUndoAction();
        }

        private void codeBold_Click(object sender, EventArgs e)
        {

        }

        private void codeItalic_Click(object sender, EventArgs e)
        {

        }

        private void codeStrike_Click(object sender, EventArgs e)
        {

        }

        private void codeImage_Click(object sender, EventArgs e)
        {

        }

        private void codeEmail_Click(object sender, EventArgs e)
        {
            if (editor != null)
            {
                string txt = editor.SelectedText;
                if (txt == "")
                {
                    if (TXTUTILS.PromptText("Email", txt, out txt) == DialogResult.OK)
                    {
                        editor.ReplaceSelectionACTION("<a href=\"mailto:" + txt + "\">" + txt + "</a>");
                    }
                }
                else
                {
                    editor.ReplaceSelectionACTION("<a href=\"mailto:" + txt + "\">" + txt + "</a>");
                }
            }
        }

        private void codeYoutube_Click(object sender, EventArgs e)
        {

        }

        private void textBold_Click(object sender, EventArgs e)
        {
            // WrapTag receives the tag name in upper case; the same call is used for I, STRIKE and
            // DIV below.
            if (editor != null) editor.WrapTag("STRONG");
        }

        private void textItalic_Click(object sender, EventArgs e)
        {
            if (editor != null) editor.WrapTag("I");
        }

        private void textStrike_Click(object sender, EventArgs e)

        {
            if (editor != null) editor.WrapTag("STRIKE");
        }

        private void textImage_Click(object sender, EventArgs e)
        {
            if (editor != null)
            {
                // The upload dialog gets the server and remote file of the file in edit. On OK,
                // its returned source and text are inserted as an img tag whose alt and title both
                // hold the description, with an empty class attribute.
                ImageUpload f = new ImageUpload();
                f.server = inEdit.RemoteFile.Server;
                f.weditor = inEdit.RemoteFile;
                if (f.ShowDialog() == DialogResult.OK)
                {
                    string imagesrc = f.ImageOut;
                    string imagedescr = f.TextOut;
                    editor.InsertTextANDGO("<img class=\"\" src=\"" + imagesrc + "\" alt=\"" + imagedescr + "\" title=\"" + imagedescr + "\"  />");
                }
            }
        }

        private void textEmail_Click(object sender, EventArgs e)
        {

            if (editor != null)
            {
                string txt = editor.SelectedText;
                if (txt == "")
                {
                    if (TXTUTILS.PromptText("Email", txt, out txt) == DialogResult.OK)
                    {
                        editor.ReplaceSelectionACTION("<a href=\"mailto:" + txt + "\">" + txt + "</a>");
                    }
                }
                else
                {
                    editor.ReplaceSelectionACTION("<a href=\"mailto:" + txt + "\">" + txt + "</a>");
                }
            }
        }

        private void textYoutube_Click(object sender, EventArgs e)
        {
            if (editor != null)
            {
                string txt = editor.SelectedText;
                if (txt == "")
                {
                    if (TXTUTILS.PromptText("Insert youtube Url", editor.SelectedText, out txt) == DialogResult.OK)
                    {
                        string[] arr = txt.Split('=');
                        string lastPart = arr.Last();
                        string encoded = "<iframe width=\"100%\" height=\"450\" src=\"https://www.youtube.com/embed/" + lastPart + "\" frameborder=\"0\" allow=\"accelerometer; autoplay; encrypted-media; gyroscope; picture-in-picture\" allowfullscreen></iframe>";
                        editor.ReplaceSelectionACTION(encoded);

                    }
                }
                 else
                {
                    string[] arr = txt.Split('=');
                    string lastPart = arr.Last();
                    string encoded = "<iframe width=\"100%\" height=\"450\" src=\"https://www.youtube.com/embed/" + lastPart + "\" frameborder=\"0\" allow=\"accelerometer; autoplay; encrypted-media; gyroscope; picture-in-picture\" allowfullscreen></iframe>";
                     editor.ReplaceSelectionACTION(encoded);
                }

            }
        }

        private void textLINK_Click(object sender, EventArgs e)
        {
            if (editor != null)
            {
                string txt = editor.SelectedText;
                if (txt == "")
                {
                    if (TXTUTILS.PromptText("Inserisci Link", txt, out txt) == DialogResult.OK)
                    {
                        // With nothing selected, the address is also the link text.
                        editor.ReplaceSelectionACTION("<a href=\"" + txt + "\">" + txt + "</a>");
                    }
                }
                else
                {
                    // With a selection, the selected text becomes the link label and the href is
                    // left empty for the user to fill.
                    editor.ReplaceSelectionACTION("<a href=\"\">" + editor.SelectedText + "</a>");
                }
            }
        }

        private void textDiv_Click(object sender, EventArgs e)
        {
            if (editor != null) editor.WrapTag("DIV");
        }

       private void Sync()
        {
           if(editor != null)
            { 
                   editor.BeginUndoAction();

                   // Pretty-prints the composer body through StringBeaute and strips "about:blank"
                   // and the "about:" prefix inside quoted values before the markup goes into the
                   // code editor.
                   string result =StringBeaute(htmlEditor1.BodyHTML).Replace("about:blank", "").Replace("\"about:", "\"");
                   // Splitting on runs of CR/LF also drops empty lines, because consecutive line
                   // breaks count as one separator.
                   var lines = Regex.Split(result, @"[\r\n]+").ToList();
                   StringBuilder sb = new StringBuilder();
                   // With a selection, the indent is the leading whitespace of the selected text.
                   // With none, it is that many spaces as the current line's Indentation value,
                   // e.g. 8 spaces for a line indented by 8.
                   string prevLine = editor.GetTextRange(editor.SelectionStart, editor.SelectionEnd);
                   Match indentMatch = Regex.Match(prevLine, @"^\s*");
                   string indent = indentMatch.Value;
                   if(editor.SelectedText=="")
                    indent= string.Concat(Enumerable.Repeat(" ", editor.Lines[editor.CurrentLine].Indentation));
                   int count = 0;
                   foreach (string l in lines)
                   {
                    // With no selection the first line is not indented, since it continues at the
                    // caret, and only the following lines get the prefix. AppendLine also leaves a
                    // trailing line break after the last line.
                    if (count == 0 && editor.SelectedText == "")
                        sb.AppendLine(l);
                    else
                        sb.AppendLine(indent+l);
                    count++;
                }
                  var start = editor.SelectionStart;
                   string text = sb.ToString();
                   editor.ReplaceSelection(text);
                   // SetSelection puts the caret at the end of the inserted block and the anchor
                   // at its start, so the whole inserted markup ends up selected.
                   editor.SetSelection(start + text.Length, start);
                   editor.EndUndoAction();
            }
        }
        private void TOEDITO_Click(object sender, EventArgs e)
        {
            Sync();
       }
        public void SeoCheck(bool autocorrect=false)
        {
            // The summary box and the autocorrect button are reset on every run. The button is
            // enabled again only when a link without title or an image without alt is found.
            SeoRSTXT.Text = "";
            seoAutoCC.Enabled = false;
            StringBuilder sb = new StringBuilder();
 
            // The analysis runs only while the SEO panel is open and an editor is active, and old
            // annotations are cleared first so only this run's findings show.
            if (!splitContainer3.Panel2Collapsed)
            {
                if (editor != null)
                {
                    editor.AnnotationClearAll();
                    string txt = editor.Text;
                    string images = @"<img(.*?)\/?>";
                    string title = @"<title>(.*)</title>";
                    string h1 = @"<h1(.*?)>(.*?)</h1>";
                    string h2 = @"<h2(.*?)>(.*?)</h2>";
                    string links = @"<a(.*?)>(.*?)</a>";
                    string meta = @"<meta[\s]+[^>]*?name[\s]?=[\s\""\']+(.*?)[\s\""\']+content[\s]?=[\s\""\']+(.*?)[\""\']+.*?>";
                    // Captures the tag name and the id value; the id value's position is used to
                    // place the duplicate marker.
                    string IDS = @"<(.*?) id=[\s\""\']+(.*?)[\s\""\']";
                    TextBlock _block = new TextBlock(0, 0);
                    mshtml.IHTMLDocument2 doc2 = (mshtml.IHTMLDocument2)(new mshtml.HTMLDocument());
                    List<SeoBlock> resultes = new List<SeoBlock>();
                    MatchCollection _h1 = Regex.Matches(txt, h1, RegexOptions.IgnoreCase | RegexOptions.Multiline);
                    MatchCollection _h2 = Regex.Matches(txt, h2, RegexOptions.IgnoreCase | RegexOptions.Multiline);
                    MatchCollection _meta = Regex.Matches(txt, meta, RegexOptions.IgnoreCase | RegexOptions.Multiline);
                    MatchCollection _IDS= Regex.Matches(txt, IDS, RegexOptions.IgnoreCase | RegexOptions.Multiline);
                    sb.AppendLine("Text size: " + txt.Length.ToString() + "kb");
                    sb.AppendLine("H1 TAG: " +_h1.Count.ToString());
                    sb.AppendLine("H2 TAG: " + _h2.Count.ToString());
                    sb.AppendLine("META: " + _meta.Count.ToString());
                    List<string> alreadyused = new List<string>();
                    foreach (Match ids in _IDS)
                    {
                        string IDFOUND = ids.Groups[2].Value;
                        // The first occurrence of an id is remembered and every later one is
                        // reported. For id "main" used three times, two DUPLICATE ID entries are
                        // added.
                        if (!alreadyused.Contains(IDFOUND)) alreadyused.Add(IDFOUND); else
                        {
                            resultes.Add(new SeoBlock(ids.Groups[2].Index, ids.Groups[2].Index + ids.Groups[2].Length, "", "ID " + IDFOUND + " IS DUPLICATED", "DUPLICATE ID "));
                            int linena = editor.LineFromPosition( ids.Groups[2].Index + ids.Groups[2].Length);
                            // This annotation is appended with +=, while the other checks below
                            // assign with =, so a later finding on the same line replaces this
                            // text.
                            editor.Lines[linena].AnnotationText += " DUPLICATED ID ";
                        }
                    }
                    
                        if(_meta.Count==0)
                    {
                        resultes.Add(new SeoBlock(0, 0, "", "Your document not have meta tag.", "META TAG"));
                    }
                    else
                    {
                        foreach (Match me in _meta)
                        {
                            if (me.Groups[1].Value.ToLower() == "description")
                            {
                                string de = me.Groups[2].Value;
                                // Descriptions from 120 to 158 characters inclusive pass; 119 or
                                // 159 are reported with their length.
                                if (de.Length<120 || de.Length> 158)
                                {
                                    string errmes = "Description should be 120 – 158 char, this is: " + de.Length.ToString();
                                    resultes.Add(new SeoBlock(me.Index, me.Index + me.Length, "", errmes, "META TAG"));
                                    int lineindex=editor.LineFromPosition(me.Index);
                                    editor.Lines[lineindex].AnnotationText = errmes;
                                   
                                }
                            }
                            if (me.Groups[1].Value.ToLower() == "keywords")
                            {
                                string keyw = me.Groups[2].Value;
                            }

                        }
                    }
                            
                    if (_h1.Count == 0)
                    {
                        resultes.Add(new SeoBlock(0, 0, "", "You should insert H1 Tag.", "H1"));
                    }
                    if (_h1.Count > 1)
                    {
                        // All H1 matches go into one entry as separate TextBlocks, so choosing it
                        // in the list selects every H1 at once.
                        SeoBlock STBLOCK = new SeoBlock(0, 0, "", "You should use only one  H1 Tag, current: " + _h1.Count.ToString(), "H1");
                        foreach (Match m in _h1) STBLOCK.TextBlock.Add(new TextBlock(m.Index, m.Index + m.Length));
                        resultes.Add(STBLOCK);
                    }
                    if (_h2.Count == 0) resultes.Add(new SeoBlock(0, 0, "", "You should insert H2 Tag.", "H2"));
                    Match m2 = Regex.Match(txt, title, RegexOptions.IgnoreCase);
                    if (m2.Success)
                    {
                        // Only the text between the title tags counts toward the 50–60 limit.
                        string title_text = m2.Groups[1].Value;
                        string outresult = "";
                        // Titles from 50 to 60 characters inclusive pass; the entry keeps the
                        // whole matched title tag as its text.
                        if (title_text.Length > 60) outresult = "Title should be 50-60 char, this is: " + title_text.Length.ToString();
                        if (title_text.Length < 50) outresult = "Title should be 50-60 char, this is: " + title_text.Length.ToString();
                        if(outresult!="")
                        {
                            resultes.Add(new SeoBlock(m2.Index, m2.Index + m2.Length, m2.Value, outresult, "TITLE"));
                            int lineindex = editor.LineFromPosition(m2.Index);
                            editor.Lines[lineindex].AnnotationText = outresult;
                        }

                    }
                    else
                    {
                        resultes.Add(new SeoBlock(0, 0, "", "Title tag not found.", "TITLE"));
                    }

                    MatchCollection _images = Regex.Matches(txt, images, RegexOptions.IgnoreCase | RegexOptions.Multiline);
                    MatchCollection _links = Regex.Matches(txt, links, RegexOptions.IgnoreCase | RegexOptions.Multiline);
                    sb.AppendLine("LINKS: " + _links.Count.ToString());
                    sb.AppendLine("IMAGES: " + _images.Count.ToString());

                    if (_links.Count > 0)
                    {
                        foreach (Match m in _links)
                        {
                            // GetAttribute returns an empty string both when the attribute is
                            // missing and when it is present but empty, so title="" is also
                            // reported.
                            string titles = GetAttribute("title", m.Value);
                            if (titles == "")
                            {
                                seoAutoCC.Enabled = true;
                                SeoBlock STBLOCK = new SeoBlock(m.Index, m.Index + m.Length, m.Value, "A - missing attribute TITLE", "A");
                                resultes.Add(STBLOCK);
                                int lineindex = editor.LineFromPosition(m.Index);
                                editor.Lines[lineindex].AnnotationText = "A - Missing attribute TITLE";
                            }
                        }
                    }
                    else
                    {
                        SeoBlock STBLOCK = new SeoBlock(0, 0, "", "No lINK found", "A");
                        resultes.Add(STBLOCK);
                    }

                    if (_images.Count > 0)
                    {
                        foreach (Match m in _images)
                        {
                            string alts = GetAttribute("alt", m.Value);
                            if (alts == "")
                            {
                                seoAutoCC.Enabled = true;
                                SeoBlock STBLOCK = new SeoBlock(m.Index, m.Index + m.Length, m.Value, "IMG - missing attribute ALT", "IMG");
                                resultes.Add(STBLOCK);
                                int lineindex = editor.LineFromPosition(m.Index);
                                editor.Lines[lineindex].AnnotationText = "IMG - Missing attribute ALT";
                            }
                        }
                    }
                    else
                    {
                        SeoBlock STBLOCK = new SeoBlock(0, 0, "", "No image found on this document.", "IMG");
                        resultes.Add(STBLOCK);
                    }
                    // The list is rebuilt from scratch, and each SeoBlock is added in the order of
                    // the checks above.
                    listBox1.Items.Clear();
                    foreach (SeoBlock seoBlock in resultes)
                    {
                        listBox1.Items.Add(seoBlock);
                    }
                    SeoRSTXT.Text = sb.ToString();
                }
            }
        }

        public string AddAttribute(string source, string tagName, string attrib)
        {
            // The attribute text is passed to ProcessMatch through the _attrib field, because
            // MatchEvaluator takes only the match; AddAttribute must set it before Replace runs.
            _attrib = attrib;
            // The pattern needs a space after the tag name, so a bare "<a>" with no attributes is
            // not matched and is returned unchanged. Matching ignores case, so "A" also matches
            // "<a ".
            string pattern = "<" + tagName + " [^>]+>";
            Regex reg = new Regex(pattern
                   , RegexOptions.IgnoreCase | RegexOptions.Multiline);
            MatchEvaluator evaluator = new MatchEvaluator(ProcessMatch);
            return reg.Replace(source, evaluator);
        }

        private string ProcessMatch(Match m)
        {
            string replaceVal = m.Value;
            // The attribute is added only if its exact text is not already in the tag. Since the
            // match holds a single '>', `<a href="x">` with title="x" becomes `<a href="x"
            // title="x">`.
            if (replaceVal.IndexOf(_attrib) == -1)
            {
                replaceVal = replaceVal.Replace(">"
                       , " " + _attrib + ">");
            }
            return replaceVal;
        }
        private void SeoAnalys_Click(object sender, EventArgs e)
        {
            splitContainer3.Panel2Collapsed = !splitContainer3.Panel2Collapsed;
            if (editor != null) editor.AnnotationClearAll();
            if (!splitContainer3.Panel2Collapsed)
            {
                SeoCheck();
            }
            else
                listBox1.Items.Clear();
        }
        private string GetAttribute(string attribute, string html)
        {
            // The lookbehind needs a word boundary, the attribute name and =" right before the
            // value. It reads only double-quoted values up to the next quote, so alt="cat" gives
            // "cat" and alt='cat' gives an empty string.
            var regex = new Regex("(?<=\\b" + attribute + "=\")[^\"]*");
            var match = regex.Match(html);
            return match.Value;
        }

        private void Form1_LocationChanged(object sender, EventArgs e)
        {

        }

        private void splitContainer3_Panel2_Resize(object sender, EventArgs e)
        {
        }

        private void splitContainer3_SplitterMoved(object sender, SplitterEventArgs e)
        {

        }

        private void listViewSeo_MouseDown(object sender, MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Left && e.Clicks == 1)
            {

            }
        }

        private void listBox1_MouseDown(object sender, MouseEventArgs e)
        {
            try
            {
               // The editor selection is reset to position 0 first, so blocks added with positions
               // 0,0 for document-wide issues leave the caret at the start.
               editor.SetSel(0, 0);
                // A click on empty space gives ListBox.NoMatches (-1), which clears the selection.
                // SelectedItems[0] then throws, and the catch ignores the click.
                int selectedIndex = listBox1.IndexFromPoint(e.Location);
                listBox1.SelectedIndex = selectedIndex;
                SeoBlock seoBlock = ((ListBox)sender).SelectedItems[0] as SeoBlock;

                // Blocks with several TextBlocks become multiple editor selections; the others get
                // one selection from their own start and end.
                if (seoBlock.TextBlock.Count > 0)
                {
                    foreach (var block in seoBlock.TextBlock)
                    {
                        editor.AddSelection(block._start, block._end);
                    }
                }
                else
                {
                    editor.SetSel(seoBlock._start, seoBlock._end);
                }
            }
            catch (Exception)
            {
            }
        }
        private void seoAutoCC_Click(object sender, EventArgs e)
        {
            if (editor != null)
            {
                SeoSolve();
            }
            else
            {
            }
        }
        private void SeoSolve()
        {
            // This image pattern requires a src attribute and captures it, because the new alt
            // text is built from the file name.
            string images = @"<img.+?src=[\""'](.+?)[\""'].*?>";
            string links = @"<a(.*?)>(.*?)</a>";
            MatchCollection _links = Regex.Matches(editor.Text, links, RegexOptions.IgnoreCase | RegexOptions.Multiline);
            // The matches come from the text as it was before any edit, so aft keeps the running
            // length change and shifts later match positions onto the edited text.
            int aft = 0;
            if (_links.Count > 0)
            {
                foreach (Match m in _links)
                {
                    string titles = GetAttribute("title", m.Value);
                    if (titles == "")
                    {
                        // The title is the link with every tag removed, so `<a href="/x">Home</a>`
                        // gets title="Home"; a link with no text gets " link ".
                        string inner_txt = Regex.Replace(m.Value, "<.*?>", string.Empty);
                        if (inner_txt == "") inner_txt = " link ";
                        // Only the opening tag inside the match is changed. If the evaluator would
                        // add title="", that empty attribute is removed again.
                        String tg = AddAttribute(m.Value, "A", "title=\"" + inner_txt + "\"").Replace("title=\"\"", "");
                        editor.SetTargetRange(m.Index + aft, m.Index + m.Length + aft);
                        editor.ReplaceTarget(tg);
                        // Adding ` title="Home"` lengthens the text by 13 characters, so the next
                        // match is replaced 13 positions later than its original index.
                        aft += tg.Length - m.Value.Length;
                    }
                }
            }
            // Image matches are taken again from the text after the link edits, so their offset
            // count aft2 starts again from zero.
            MatchCollection _images = Regex.Matches(editor.Text, images, RegexOptions.IgnoreCase | RegexOptions.Multiline);
            int aft2 = 0;
            if (_images.Count > 0)
            {
                foreach (Match m in _images)
                {
                    string alts = GetAttribute("alt", m.Value);
                    if (alts == "")
                    {
                        // The alt text is the file name without extension, with underscores and
                        // hyphens turned into spaces, so "img/red_car-1.jpg" gives "red car 1".
                        string tit = System.IO.Path.GetFileNameWithoutExtension(m.Groups[1].Value).Replace("_", " ").Replace("-", " "); ;
                        String tg = AddAttribute(m.Value, "img", "alt=\"" + tit + "\"").Replace("alt=\"\"", "");
                        editor.SetTargetRange(m.Index + aft2, m.Index + m.Length + aft2);
                        editor.ReplaceTarget(tg);
                        aft2 += tg.Length - m.Value.Length;
                    }
                }
            }
        }
        private void grapCodeFromIN_Click(object sender, EventArgs e)
        {
            string url = "http://";
            if (TXTUTILS.PromptText("Please insert url", url, out url) == DialogResult.OK)
            {
                Uri uriResult;
                // Only absolute http or https addresses are accepted; anything else, or Cancel,
                // does nothing.
                bool result = Uri.TryCreate(url, UriKind.Absolute, out uriResult)
        && (uriResult.Scheme == Uri.UriSchemeHttp || uriResult.Scheme == Uri.UriSchemeHttps);
                if (result)
                {

                    workmode = DOWORK.OPENREMOTEFILE;
                    Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
                    // If the background worker is busy, the request goes to WorkDelay with the
                    // same work mode and url instead of being dropped.
                    if (!WebWorker.IsBusy) WebWorker.RunWorkerAsync(url); else WorkDelay(workmode, url);
                }
            }
        }

        private void toolStrip3_ItemClicked(object sender, ToolStripItemClickedEventArgs e)
        {
            // Any item clicked on this toolstrip copies the composer's markup over the code
            // editor's selection, but only when there is a non-empty selection.
            if (editor != null) if(editor.SelectedText != "")
            {
                    Sync();
                }
        }

        private void toolStripUNCOMM_Click(object sender, EventArgs e)
        {
            // The whole editor text is replaced by Uncomment's result in one assignment.
            if (editor != null) editor.Text = Uncomment(editor.Text);
        }

        private void propertyGridHTML_ParentChanged(object sender, EventArgs e)
        {

        }

        private void propertyGridHTML_PropertyValueChanged(object s, PropertyValueChangedEventArgs e)
        {

            {
                // A property change in the grid pushes the composer markup into the code editor
                // only when the editor has a selection to replace.
                if (editor.SelectedText != "" )
                {
                    Sync();
                }
            }
        }
        private void LoadCodes()
        {
            // Neither timer starts while either one is running, so a code refresh and a view
            // refresh never wait at the same time.
            if (!UpdateCodes.Enabled && !UpdateViews.Enabled)
            {
                // The Tick method stops the timer after it first runs, so each start produces one
                // visible sync.
                UpdateCodes.Tick -= new EventHandler(UpdateCodes_Tick);
                // Removing the handler before adding it keeps it attached once, however often this
                // method is called.
                UpdateCodes.Tick += new EventHandler(UpdateCodes_Tick);
                UpdateCodes.Interval = 800; // in miliseconds
                UpdateCodes.Start();
            }
        }
        private void UpdateCodes_Tick(object sender, EventArgs e)
        {

            editor.BeginUndoAction();
            // Unlike Sync, the whole editor text is replaced with the cleaned composer body,
            // grouped as one undo step.
            string result = StringBeaute(htmlEditor1.BodyHTML).Replace("about:blank", "").Replace("\"about:", "\"");
            editor.Text = result;
            editor.EndUndoAction();
            UpdateCodes.Stop();
        }

        private void LoadTimer()
        {
          
            // Same guard as LoadCodes: the view timer waits until neither timer is enabled, and
            // its handler is attached once.
            if(!UpdateViews.Enabled && ! UpdateCodes.Enabled)
            {
                UpdateViews.Tick -= new EventHandler(UpdateViews_Tick);
                UpdateViews.Tick += new EventHandler(UpdateViews_Tick);
                UpdateViews.Interval = 600; // in miliseconds
                UpdateViews.Start();
            }

        }
        private void UpdateViews_Tick(object sender, EventArgs e)
        {
            // Pushes the full code editor text into the composer 600 ms after the start, then
            // stops so it fires once.
            htmlEditor1.SetHTML(editor.Text);
            UpdateViews.Stop();
        }


        internal void getHTML()
        {
            // Copies the composer into the code editor only while the code editor has focus and
            // the file is in DATABASE mode.
            if((editor.Focused && inEdit.Filemode == TsFile.eFileMode.DATABASE))
            {
                editor.Text = StringBeaute(htmlEditor1.BodyHTML).Replace("about:blank", "").Replace("\"about:", "\"");
            }
        }

     
        private  void ReSync(bool html_editor)
        {
            // Forwards only when the code editor has focus and the change came from it. xReSync
            // therefore gets false from here and starts the view timer.
            if (editor.Focused && !html_editor)
            {
                xReSync(html_editor);
            }
        }
        private void xReSync(bool html_editor)
        {
            if (editor != null)
            {
                // Only DATABASE-mode files are synced. A true flag schedules a composer-to-code
                // refresh, false a code-to-composer one.
                if(editor.TsFile.Filemode == TsFile.eFileMode.DATABASE)
                {

                    if (html_editor)
                    {
                         LoadCodes();
                    }
                    else
                    {
                        LoadTimer();
                    }
                }

            }
        }
        private void eReSync(bool html_editor)
        {
            if (editor != null && editor.TsFile.Filemode == TsFile.eFileMode.DATABASE)
            {

                if (editor != null)
                {
                    // While editor.Text is assigned, edit_cansend is false, so a call to eReSync
                    // raised by that assignment with html_editor false does not push the text back
                    // into the composer. Both flags end up true after either path.
                    if (html_editor && html_cansend)
                    {
                        edit_cansend = false;
                        editor.BeginUndoAction();
                        string result = StringBeaute(htmlEditor1.BodyHTML).Replace("about:blank", "").Replace("\"about:", "\"");
                        editor.Text = result;
                        editor.EndUndoAction();
                        edit_cansend = true;
                        html_cansend = true;
                    }
                    else
                    {
                        if (edit_cansend)
                        {
                            // html_cansend is cleared while the composer is loaded, so a call with
                            // html_editor true raised during SetHTML skips copying back into the
                            // code editor.
                            html_cansend = false;
                            htmlEditor1.SetHTML(editor.Text);
                            edit_cansend = true;
                            html_cansend = true;
                        }
                    }
                }
            }

        }
        public string run_cmd(string cmd, string args)
        {
            // Starts the process directly, with no shell and no window. The command and its
            // arguments are each quoted as one argument, and all of standard output is read and
            // returned once the stream ends.
            ProcessStartInfo start = new ProcessStartInfo();
            start.FileName = "PATH_TO_PYTHON_EXE";
            start.Arguments = QuoteArgument(cmd) + " " + QuoteArgument(args);
            start.UseShellExecute = false;
            start.CreateNoWindow = true;
            start.RedirectStandardOutput = true;
            start.RedirectStandardError = true;
            using (Process process = Process.Start(start))
            {
                using (StreamReader reader = process.StandardOutput)
                {
                    // Standard error is drained alongside, so neither full pipe can block the child.
                    var errors = process.StandardError.ReadToEndAsync();
                    string result = reader.ReadToEnd();
                    return result;
                }
            }
        }

        /// <summary>
        /// Quotes a value as one Windows command-line argument. Backslashes are copied as they are
        /// unless they come before a quote or the closing quote, where they are doubled. A null
        /// value gives an empty quoted argument "".
        /// </summary>
        private static string QuoteArgument(string value)
        {
            if (value == null) return "\"\"";
            StringBuilder sb = new StringBuilder("\"");
            int backslashes = 0;
            foreach (char c in value)
            {
                if (c == '\\')
                {
                    backslashes++;
                    continue;
                }
                // A quote is preceded by twice the pending backslashes plus one, so `a\"b` becomes
                // `"a\\\"b"`.
                if (c == '"')
                    sb.Append('\\', backslashes * 2 + 1);
                else
                    sb.Append('\\', backslashes);
                backslashes = 0;
                sb.Append(c);
            }
            // Trailing backslashes are doubled so they don't escape the closing quote: `C:\dir\`
            // becomes `"C:\dir\\"`.
            sb.Append('\\', backslashes * 2);
            sb.Append('"');
            return sb.ToString();
        }

        private void insertSnipsetToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (editor != null)
            {
                if (editor.SelectedText != "")
                {
                    // The snippet dialog gets the selected text and the lowercase lexer name.
                    // Snippets are reloaded only when the dialog returns OK.
                    SnipsetInsert f = new SnipsetInsert(editor.SelectedText, editor.Lexer.ToString().ToLower());
                    if (f.ShowDialog() == DialogResult.OK)
                    {
                        SnipsetLoad(" ");
                    }
                }
            }
        }
        protected override void WndProc(ref Message m)
        {
            // Messages matching WMessageRightClickTaskbar are not passed to the base handler;
            // every other message is.
            if (m.Msg == WMessageRightClickTaskbar)
            {
            }
            else
                base.WndProc(ref m);
        }

        private void statusText_DoubleClick(object sender, EventArgs e)
        {

        }

        private void toolStripDoUpdate_Click(object sender, EventArgs e)
        {
            RapUpdate();
               
        }

        private void dbCHelper_Click(object sender, EventArgs e)
        {
            dbHelper.ShowSet(this);
        }

        private void Form1_MouseClick(object sender, MouseEventArgs e)
        {
            
        }
    }
}
