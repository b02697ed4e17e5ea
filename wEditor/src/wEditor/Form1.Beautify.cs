/*
 * Formats, minifies and re-indents HTML, CSS, JavaScript and PHP text in the active Scintilla
 * editor, and also handles toolbar actions such as tag-case swapping, screenshots, browser
 * launching and FTP button states. BeautyIT_Click picks a pass by lexer. For markup it formats the
 * whole text or the selection with HtmlFormatter, then scans the new lines for style, script and
 * PHP blocks and rewrites each one. Every pass reads through target and writes through Action, and
 * both follow the current selection. A pass that calls SetSel first is therefore limited to that
 * range, while one with no selection affects the whole document. Each block scanner records
 * positions and then rewrites the blocks last-to-first, so offsets for earlier blocks are not
 * shifted by the edits.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Imaging;
using System.Drawing.Printing;
using System.IO;
using System.Linq;
using System.Net.Sockets;
using System.Reflection;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;
using System.Windows.Forms;
using ScintillaNET;
using wEditor.Extended;
using wEditor.Properties;
using Image = System.Drawing.Image;
using wEditor;

namespace wEditor
{
	public partial class Form1 : Form
	{
		/// <summary>
		/// Drops every construct opening with "&lt;!" up to the next '&gt;', so "&lt;!DOCTYPE
		/// html&gt;" and "&lt;!-- x --&gt;" both vanish. Quoted values inside a tag are copied
		/// whole, so a '&gt;' within quotes does not end the tag. If a closing '&gt;' or quote is
		/// never found, the scan stops and the rest of the input is lost.
		/// </summary>
		private string RemoveSGMLComments(string input)
		{

			StringBuilder output = new StringBuilder();
			int i = 0;
			bool insidelt = false;
			while (i < input.Length)
			{
				if (i + 2 < input.Length && input.Substring(i, 2).Equals("<!"))
				{
					i += 2;
					i = input.IndexOf(">", i);
					if (i == -1)
					{
						break;
					}
					i += 1;

				}
				else if (input.Substring(i, 1).Equals("<"))
				{
					// Quotes count as attribute delimiters only between '<' and '>'; apostrophes
					// in ordinary text are copied one character at a time.
					insidelt = true;
					output.Append("<");
					i++;

				}
				else if (input.Substring(i, 1).Equals(">"))
				{
					insidelt = false;
					output.Append(">");
					i++;

				}
				else if (input.Substring(i, 1).Equals("\"") && insidelt)
				{
					// Copies from the opening quote through the closing one in a single step, so
					// '<', '>' or "<!" inside the value is not interpreted.
					int start = i;

					i++;
					i = input.IndexOf("\"", i);
					if (i == -1)
					{
						break;
					}
					i++;
					output.Append(input.Substring(start, i - start));

				}
				else if (input.Substring(i, 1).Equals("'") && insidelt)
				{
					int start = i;
					i++;
					i = input.IndexOf("'", i);
					if (i == -1)
					{
						break;
					}
					i++;
					output.Append(input.Substring(start, i - start));

				}
				else
				{
					output.Append(input.Substring(i, 1));
					i++;
				}
			}
			return output.ToString();
		}
		/// <summary>
		/// Runs the same three comment-removal passes as Minify but keeps all whitespace, and does
		/// not check whether an editor exists.
		/// </summary>
		private string Uncomment(string html)
		{
			html = StripComments(html);
			html = RemoveComments(html);
			html = RemoveSGMLComments(html);
			return html;
		}
		/// <summary>
		/// Example: "&lt;p&gt;\n\t&lt;b&gt;" becomes "&lt;p&gt;  &lt;b&gt;" after the first replace
		/// and "&lt;p&gt;&lt;b&gt;" after the second. A "\r\n" first turns into "\r " and then
		/// collapses into one space.
		/// </summary>
		private string Minify(string html)
		{
			// With no reachable editor, the input comes back unchanged and unstripped.
			if (editor == null) return html;

			html = StripComments(html);
			html = RemoveComments(html);
			html = RemoveSGMLComments(html);
			html = Regex.Replace(html, @"\n|\t", " ");
			html = Regex.Replace(html, @">\s+<", "><").Trim();
			html = Regex.Replace(html, @"\s{2,}", " ");
			return (html);
		}
		/// <summary>
		/// Returns one tab per level. Zero or any negative count returns an empty string, so depths
		/// that drop below zero on unbalanced braces simply mean no indentation.
		/// </summary>
		private string IndentON(int volte)
		{
			string tab = "\t";
			if (volte == 0) return "";
			StringBuilder str_volte = new StringBuilder();
			for (int i = 1; i <= volte; i++) str_volte.Append(tab);


			return str_volte.ToString();
		}
		/// <summary>
		/// Re-indents CSS between two line indexes: it collapses runs of spaces, splits after '{',
		/// ';' and around '}', drops blank lines and trims each line. It then indents by brace
		/// depth and replaces the original span in place.
		/// </summary>
		private void IndentCSS(int start, int end)
		{
			Scintilla textArea = inEdit.Editor;
			int startPos = textArea.Lines[start].Position;
			int endPos = textArea.Lines[end].EndPosition;
			string intoText = textArea.GetTextRange(startPos, endPos - startPos);
			StringBuilder sb = new StringBuilder();
			while (intoText.IndexOf("  ") >= 0)
			{
				intoText = intoText.Replace("  ", " ");
			}
			intoText = intoText.Replace("{", "{\r\n");
			intoText = intoText.Replace("}", "\r\n}\r\n");
			intoText = intoText.Replace("; ", ";\r\n");
			sb = new StringBuilder();
			using (StringReader sr = new StringReader(intoText))
			{
				String line;
				while ((line = sr.ReadLine()) != null)
				{
					if (!String.IsNullOrEmpty(line))
						sb.AppendLine(line.Trim());
				}
			}
			intoText = sb.ToString();
			sb = new StringBuilder();
			int indent = 0;
			using (StringReader sr = new StringReader(intoText))
			{
				String line;
				while ((line = sr.ReadLine()) != null)
				{
					// Any line with '.' or '#' resets the depth to zero, both before and after it
					// is written. This includes values such as "1.5em" or "#fff", not only
					// selectors.
					if (line.Contains(".") || line.Contains("#")) indent = 0;
					if (line.Contains("}")) indent--;
					line = IndentON(indent) + line;
					if (!String.IsNullOrEmpty(line))
						sb.AppendLine(line);
					if (line.Contains("{")) indent++;
					if (line.Contains(".") || line.Contains("#")) indent = 0;
				}
			}
			intoText = sb.ToString();
			textArea.TargetStart = startPos;
			textArea.TargetEnd = endPos;
			textArea.ReplaceTarget(intoText);
		}
		/// <summary>
		/// Same approach as IndentCSS, with tabs also turned into spaces. "&lt;?php" and "?&gt;"
		/// are placed on lines of their own, and depth restarts at 1 after each "&lt;?php".
		/// </summary>
		private void IndentPHP(int lineStart, int lineEnd)
		{
			Scintilla textArea = inEdit.Editor;
			int startPos = textArea.Lines[lineStart].Position;
			int endPos = textArea.Lines[lineEnd].EndPosition;
			string intoText = textArea.GetTextRange(startPos, endPos - startPos);
			StringBuilder sb = new StringBuilder();
			sb = new StringBuilder();
			intoText = intoText.Replace("\t", " ");
			while (intoText.IndexOf("  ") >= 0)
			{
				intoText = intoText.Replace("  ", " ");
			}
			intoText = intoText.Replace("<?php", "\r\n<?php\r\n");
			intoText = intoText.Replace("?>", "\r\n?>");
			intoText = intoText.Replace("{", "{\r\n");
			intoText = intoText.Replace("}", "\r\n}\r\n");
			intoText = intoText.Replace("; ", ";\r\n");
			int indent = 0;

			using (StringReader sr = new StringReader(intoText))
			{
				String line;
				while ((line = sr.ReadLine()) != null)
				{
					if (!String.IsNullOrEmpty(line))
						sb.AppendLine(line.Trim());
				}
			}
			intoText = sb.ToString();
			sb = new StringBuilder();
			using (StringReader sr = new StringReader(intoText))
			{
				String line;
				while ((line = sr.ReadLine()) != null)
				{
					if (line.Contains("?>") || line.Contains("<?php")) indent = 0;
					if (line.Contains("}")) indent--;
					line = IndentON(indent) + line;
					if (!String.IsNullOrEmpty(line))
						sb.AppendLine(line);
					if (line.Contains("{")) indent++;
					if (line.Contains("<?php")) indent = 1;
				}
			}
			intoText = sb.ToString();
			textArea.TargetStart = startPos;
			textArea.TargetEnd = endPos;
			textArea.ReplaceTarget(intoText);
		}
		/// <summary>
		/// Any exception while reading inEdit.Editor yields null, which lets Minify and
		/// Ghostbox1_Enter test for a missing editor instead of failing.
		/// </summary>
		private Scintilla editor
		{
			get { try { return inEdit.Editor; } catch (Exception) { return null; } }
			set { inEdit.Editor = value; }
		}
		/// <summary>
		/// Unlike Action, this decides selection-or-whole-text once, before formatting, and writes
		/// back with that same choice.
		/// </summary>
		private void BeaHTML()
		{
			TEXTMODE mode = editor.SelectedText == ""? TEXTMODE.FULLTEXT : TEXTMODE.SELECTED;
			string text = mode == TEXTMODE.FULLTEXT ? editor.Text : editor.SelectedText;
			HtmlFormatter formatter = new HtmlFormatter();

			StringWriter sw = new StringWriter();
			formatter.Format(text, sw);

			StringBuilder rend = sw.GetStringBuilder();

			if (mode == TEXTMODE.SELECTED) editor.ReplaceSelection(rend.ToString());
			else editor.Text = rend.ToString();
		}
		private string StringBeaute(string text)
		{
			HtmlFormatter formatter = new HtmlFormatter();

			StringWriter sw = new StringWriter();
			formatter.Format(text, sw);

			StringBuilder rend = sw.GetStringBuilder();
			string rend_string = rend.ToString();
			return rend_string;
		}
		/// <summary>
		/// NOTHING means the editor could not be reached; callers such as Action treat that the
		/// same as FULLTEXT.
		/// </summary>
		private TEXTMODE Mode { get { try { return editor.SelectedText == "" ? TEXTMODE.FULLTEXT : TEXTMODE.SELECTED; } catch (Exception) { return TEXTMODE.NOTHING; } } }
		/// <summary>
		/// Null or empty results are ignored, so a pass whose read failed and returned an empty
		/// string never clears the document.
		/// </summary>
		private void Action(string target)
		{
			if (target != "" && target != null)
			{
				if (Mode == TEXTMODE.SELECTED)
					editor.ReplaceSelection(target);
				else editor.Text = target;
			}
		}
		/// <summary>
		/// Any failure while reading the editor returns an empty string, and Action then turns that
		/// into no change.
		/// </summary>
		public string GeText()
		{
			try
			{
				if (Mode == TEXTMODE.SELECTED)
					return editor.SelectedText;
				return editor.Text;
			}
			catch (Exception)
			{
				return string.Empty;
			}
		}
		/// <summary>
		/// Re-reads the editor on every access, so it reflects whatever selection is current at
		/// that moment. This is how SetSel narrows the later passes.
		/// </summary>
		private string target => GeText();
		/// <summary>
		/// Removes lines that hold only whitespace, together with their line breaks. The indent
		/// loops can leave such lines behind because they prefix tabs before testing for emptiness.
		/// </summary>
		private void RemoveEMPTY()
		{
			Action(Regex.Replace(target, @"^\s+$[\r\n]*", string.Empty, RegexOptions.Multiline));
		}
		/// <summary>
		/// CSS and C-like lexers get a single pass. Every other lexer runs the HTML formatter first
		/// and then the block passes, which must scan lines that already reflect the formatter's
		/// output.
		/// </summary>
		private void BeautyIT_Click(object sender, EventArgs e)
		{
			Lexer mode = editor.Lexer;
			// The undo group makes the whole chain, including the final blank-line cleanup, revert
			// with one undo.
			editor.BeginUndoAction();
			switch (mode)
			{
				case Lexer.Css:
					BeaCSS();
					RemoveEMPTY();
					break;
				case Lexer.Cpp:
					BeaJS();
					RemoveEMPTY();
					break;
				default:
					BeaHTML();
					BeaCSSBLOCK();
					BeaPHPBLOCK();
					BeaJSBLOCK();
					BeaPHPTAG();
					RemoveEMPTY();
					break;
			}
			this.inEdit.ColourizeColors();
			editor.EndUndoAction();
		}

		/// <summary>
		/// A line at index 0 is skipped because it has no line above to copy from.
		/// </summary>
		private void BeaPHPTAG()
		{
			foreach (var item in editor.Lines)
			{
				//PHP TAG
				if (item.Text.Contains("<?php") && item.Index > 0)
				{
					// Copies the indentation of the line above.
					int prevINDENT = editor.Lines[item.Index - 1].Indentation;
					item.Indentation = prevINDENT;
				}
			}
		}

		/// <summary>
		/// Writes the text to a new temp file and runs a tool chosen by lexer. For PHP and CSS, the
		/// tool's standard output becomes the result. For any other lexer, no process starts and
		/// the input comes back unchanged. Temp files are deleted afterwards if they exist.
		/// </summary>
		private string LaunchExternal(Lexer lexer, string target)
		{
			string tempfile = Path.GetTempPath() + Guid.NewGuid().ToString() + ".txt";
			string outfile = Path.GetTempPath() + Guid.NewGuid().ToString() + ".txt";
			bool usefile = false;
			string outringstring = target;
			using (StreamWriter outfiles = new StreamWriter(tempfile))
			{
				outfiles.Write(target);
			}
			Process externalExectution = new Process();
			switch (lexer)
			{
				case Lexer.PhpScript:
					externalExectution.StartInfo.FileName = Settings.Default.phpfolder + @"//php.exe";
					externalExectution.StartInfo.Arguments = "-f \"" + tempfile + "\"";
					externalExectution.StartInfo.UseShellExecute = false;
					externalExectution.StartInfo.RedirectStandardOutput = true;
					externalExectution.Start();
					outringstring = externalExectution.StandardOutput.ReadToEnd();
					break;
				case Lexer.Css:
					externalExectution.StartInfo.FileName = Application.StartupPath + @"//indenters//css.exe";
					externalExectution.StartInfo.Arguments = "\"" + tempfile + "\" --silent=true --sort_properties=true";
					externalExectution.StartInfo.UseShellExecute = false;
					externalExectution.StartInfo.RedirectStandardOutput = true;
					externalExectution.Start();
					outringstring = externalExectution.StandardOutput.ReadToEnd();
					break;
				case Lexer.Cpp:
					externalExectution.StartInfo.FileName = Application.StartupPath + @"//indenters//astyle";
					externalExectution.StartInfo.Arguments = "\"" + (tempfile ?? "") + "\"";
					externalExectution.StartInfo.UseShellExecute = false;
					externalExectution.StartInfo.RedirectStandardOutput = true;
					externalExectution.Start();
					outringstring = externalExectution.StandardOutput.ReadToEnd();
					// For the C-like tool the result comes from the temp file after the process
					// exits, not from standard output.
					usefile = true;
					externalExectution.WaitForExit();
					break;
			}
			if (usefile)
			{
				using (StreamReader sr = new StreamReader(tempfile))
				{
					outringstring = sr.ReadToEnd();
				}
			}
			if (File.Exists(tempfile)) File.Delete(tempfile);
			if (File.Exists(outfile)) File.Delete(outfile);
			return (outringstring);
		}

		/// <summary>
		/// Finds blocks from a line containing "&lt;style type" (a bare "&lt;style&gt;" is not
		/// matched) to the next line containing "style&gt;". It then reformats each block with
		/// BeaCSS, using the tag's column as base indentation.
		/// </summary>
		private void BeaCSSBLOCK()
		{
			int startpos = -1, endpos = -1;
			int starline = -1, endline = -1;
			int padding = -1;
			List<TextBlock> blocks = new List<TextBlock>();

			foreach (Line item in editor.Lines)
			{
				if (item.Text.Contains("<style type"))
				{
					// The block starts just after the '>' that closes the style tag.
					startpos = item.Position + item.Text.IndexOf('>', item.Text.IndexOf("<style type")) + 1;
					// Example: a line at position 100 reading two spaces then <style
					// type="text/css"> has '>' at column 24, so startpos is 125 and padding is 25.
					// BeaCSS later turns that into 25/6 = 4 tabs.
					padding = startpos - item.Position;
					// starline and endline hold line start positions, not line indexes.
					starline = item.Position;
				}

				// A closing style tag with no typed opening tag before it is ignored.
				if (item.Text.Contains("style>") && startpos != -1)
				{
					// The block ends one character before the "</" of the closing tag, leaving
					// that tag outside the rewritten range.
					endpos = item.Position + item.Text.IndexOf("</") - 1;
					endline = item.Position;
				}

				if (startpos != -1 && endpos != -1)
				{
					TextBlock tblock = new TextBlock(startpos, endpos);
					tblock._indent = padding;
					blocks.Add(tblock);
					startpos = endpos = starline = endline = padding = -1;
				}
			}

			if (blocks.Count > 0)
			{
				// Rewriting the last block first keeps the stored offsets of earlier blocks valid,
				// because edits only shift text after them.
				blocks.Reverse();
				foreach (var item in blocks)
				{
					BeaCSS(item);
				}
			}
		}
		/// <summary>
		/// With exex false, this only collects and returns the script blocks (last one first)
		/// without changing the text. The stored padding is not read by BeaJS.
		/// </summary>
		private List<TextBlock> BeaJSBLOCK(bool exex = true)
		{
			int startpos = -1, endpos = -1;
			int starline = -1, endline = -1;
			int padding = 1;

			List<TextBlock> blocks = new List<TextBlock>();
			foreach (Line item in editor.Lines)
			{
				// Double quotes become '|' and spaces are removed before matching. Example:
				// <script type="text/javascript"> normalises to <scripttype=|text/javascript|>,
				// which contains "javascript|>". Single-quoted or unquoted attributes do not
				// match.
				var textonly = item.Text.Replace('"', '|').Replace(" ", "").ToLower();
				if (textonly.Contains("javascript|>"))
				{
					startpos = item.Position + item.Text.IndexOf('>', item.Text.ToLower().IndexOf("javascript")) + 1;
					starline = item.Position;
					padding = startpos - item.Position;
				}

				if (textonly.Contains("</script>"))
				{
					if (startpos != -1)
					{
						// The end offset points at "</script>" itself, so the closing tag is not
						// part of the selection.
						endpos = item.Position + item.Text.ToLower().IndexOf("</script>");
						endline = item.Position;
					}
				}

				if (startpos != -1 && endpos != -1)
				{
					TextBlock tblock = new TextBlock(startpos, endpos);
					tblock._indent = padding;
					blocks.Add(tblock);
					startpos = endpos = starline = endline = -1;
					padding = 1;
				}
			}

			if (blocks.Count > 0)
			{
				blocks.Reverse();
				foreach (var item in blocks)
				{
					if (exex) BeaJS(item);
				}
			}
			return blocks;
		}
		/// <summary>
		/// Same scan as the overload above, but it always reformats and returns nothing; a call
		/// with no arguments binds to this one.
		/// </summary>
		private void BeaJSBLOCK()
		{
			int startpos = -1, endpos = -1;
			int starline = -1, endline = -1;
			int padding = 1;

			List<TextBlock> blocks = new List<TextBlock>();
			foreach (Line item in editor.Lines)
			{
				var textonly = item.Text.Replace('"', '|').Replace(" ", "").ToLower();
				if (textonly.Contains("javascript|>"))
				{
					startpos = item.Position + item.Text.IndexOf('>', item.Text.ToLower().IndexOf("javascript")) + 1;
					starline = item.Position;
					padding = startpos - item.Position;
				}

				if (textonly.Contains("</script>"))
				{
					if (startpos != -1)
					{
						endpos = item.Position + item.Text.ToLower().IndexOf("</script>");
						endline = item.Position;
					}
				}

				if (startpos != -1 && endpos != -1)
				{
					TextBlock tblock = new TextBlock(startpos, endpos);
					tblock._indent = padding;
					blocks.Add(tblock);
					startpos = endpos = starline = endline = -1;
					padding = 1;
				}
			}

			if (blocks.Count > 0)
			{
				blocks.Reverse();
				foreach (var item in blocks)
				{
					BeaJS(item);
				}
			}
		}

		/// <summary>
		/// Example: "function f(){a();}" splits into "function f(){", "a();" and "}". The middle
		/// line gets one tab, and the brace line drops back to depth 0 because depth decreases
		/// before a line containing '}' is written. A closing brace is split onto its own line only
		/// when a ';' directly precedes it.
		/// </summary>
		private void BeaJS()
		{
			var js = Minify(target);
			js = js.Replace("{", "{\r\n");
			js = js.Replace(";", ";\r\n");
			js = js.Replace("/*", "\r\n /*");
			js = js.Replace("*/", "*/\r\n");
			int indent = 0;
			StringBuilder final = new StringBuilder();
			using (StringReader sr = new StringReader(js))
			{
				String line;
				while ((line = sr.ReadLine()) != null)
				{
					if (line.Contains("}")) indent--;
					var inDent = IndentON(indent);
					line = inDent + line;
					if (!String.IsNullOrEmpty(line))
					{
						final.AppendLine(line);
					}

					if (line.Contains("{")) indent++;
				}
			}
			Action(final.ToString());
		}

		/// <summary>
		/// SetSel makes target and Action act on just this script range.
		/// </summary>
		private void BeaJS(TextBlock jsRange)
		{
			editor.SetSel(jsRange._start, jsRange._end);
			var js = Minify(target);

			js = js.Replace("{", "{\r\n");
			js = js.Replace(";", ";\r\n");
			js = js.Replace("/*", "\r\n /*");
			js = js.Replace("*/", "*/\r\n");
			int indent = 0;
			StringBuilder final = new StringBuilder();
			using (StringReader sr = new StringReader(js))
			{
				String line;
				while ((line = sr.ReadLine()) != null)
				{
					if (line.Contains("}")) indent--;
					var inDent = IndentON(indent);
					line = inDent + line;
					if (!String.IsNullOrEmpty(line))
					{
						final.AppendLine(line);
					}

					if (line.Contains("{")) indent++;
				}
			}
			Action(final.ToString());
		}

		/// <summary>
		/// Unlike the style and script scanners, the range starts at "&lt;?php" itself and ends
		/// just before "?&gt;". A new "&lt;?php" before any "?&gt;" replaces the pending start.
		/// </summary>
		private List<TextBlock> BeaPHPBLOCK(bool exex = true)
		{
			int startpos = -1, endpos = -1;
			int starline = -1, endline = -1;
			int padding = 1;

			List<TextBlock> blocks = new List<TextBlock>();

			foreach (Line item in editor.Lines)
			{
				if (item.Text.Contains("<?php") || item.Text.Contains("?>"))
				{
					if (item.Text.Contains("<?php"))
					{
						startpos = item.Position + item.Text.IndexOf("<?php");
						starline = item.Position;
						// Column of "<?php" plus 6, one past the end of the five-character tag.
						padding = item.Text.IndexOf("<?php") + 6;
					}

					// A closing tag with no opening tag before it, as in "<?xml ...?>", is ignored.
					if (item.Text.Contains("?>") && startpos != -1)
					{
						endpos = item.Position + item.Text.IndexOf("?>");
						endline = item.Position;
					}

					if (startpos != -1 && endpos != -1)
					{
						// A block that opens and closes on the same line is left alone unless that
						// line is longer than 200 characters, so short inline tags keep their
						// layout.
						if (starline != endline || item.Length>200)
						{
							TextBlock tblock = new TextBlock(startpos, endpos);
							tblock._indent = padding;
							blocks.Add(tblock);
						}
						startpos = endpos = starline = endline = padding = -1;
					}
				}
			}

			if (blocks.Count > 0)
			{
				blocks.Reverse();
				foreach (var item in blocks)
				{
					if (exex) BeaPHP(item);
				}
			}
			return blocks;
		}
		/// <summary>
		/// Parameterless twin of the overload above; it always reformats the blocks it finds.
		/// </summary>
		private void BeaPHPBLOCK()
		{
			int startpos = -1, endpos = -1;
			int starline = -1, endline = -1;
			int padding = 1;

			List<TextBlock> blocks = new List<TextBlock>();

			foreach (Line item in editor.Lines)
			{
				if (item.Text.Contains("<?php") || item.Text.Contains("?>"))
				{
					if (item.Text.Contains("<?php"))
					{
						startpos = item.Position + item.Text.IndexOf("<?php");
						starline = item.Position;
						padding = item.Text.IndexOf("<?php") + 6;
					}

					// A closing tag with no opening tag before it, as in "<?xml ...?>", is ignored.
					if (item.Text.Contains("?>") && startpos != -1)
					{
						endpos = item.Position + item.Text.IndexOf("?>");
						endline = item.Position;
					}

					if (startpos != -1 && endpos != -1)
					{
						if (starline != endline || item.Length>200)
						{
							TextBlock tblock = new TextBlock(startpos, endpos);
							tblock._indent = padding;
							blocks.Add(tblock);
						}
						startpos = endpos = starline = endline = padding = -1;
					}
				}
			}

			if (blocks.Count > 0)
			{
				blocks.Reverse();
				foreach (var item in blocks)
				{
					BeaPHP(item);
				}
			}
		}

		/// <summary>
		/// Matches block comments, line comments, quoted and verbatim strings, and HTML comments in
		/// one alternation. Strings are returned unchanged, so comment markers inside them survive.
		/// </summary>
		private static String StripComments(String code)
		{
			var str = code;
			try
			{
				var blockComments = @"/\*(.*?)\*/";
				var lineComments = @" //(.*?)\r?\n";
				var strings = @"""((\\[^\n]|[^""\n])*)""";
				var verbatimStrings = @"@(""[^""]*"")+";
				var htmlcomments = @"(\<!--\s*.*?((--\>)|$))";

				str = Regex.Replace(code,
				blockComments + "|" + lineComments + "|" + strings + "|" + verbatimStrings + "|" + htmlcomments,
				me =>
				{
					// Block comments are removed and line comments become a newline. A line
					// comment must be preceded by a space: "x=1;//c" is kept, while "x=1; //c"
					// loses its comment. HTML comments match but are returned as-is for the later
					// passes.
					if (me.Value.StartsWith("/*", StringComparison.CurrentCultureIgnoreCase) || me.Value.StartsWith(" //", StringComparison.CurrentCultureIgnoreCase))
						return me.Value.StartsWith(" //", StringComparison.CurrentCultureIgnoreCase) ? Environment.NewLine : "";
					else
						return me.Value;
				}, RegexOptions.Singleline);
			}
			catch (Exception)
			{
				// If the regex engine throws, the original text is returned unchanged.
				return code;
			}
			return str;
		}
		/// <summary>
		/// Minifies the PHP range, breaks it after "&lt;?php", '{', ';' and '}' and around
		/// comments, then indents by brace depth starting at 1 after "&lt;?php". A blank line goes
		/// before each "&lt;?php" line that does not also contain "?&gt;".
		/// </summary>
		private void BeaPHP(TextBlock phpRange)
		{
			editor.SetSel(phpRange._start, phpRange._end);
			string strCsText = Minify(editor.SelectedText);
			strCsText = strCsText.Replace("<?php", "<?php\r\n");
			strCsText = strCsText.Replace("{", "{\r\n");
			strCsText = strCsText.Replace(";", ";\r\n");
			strCsText = strCsText.Replace("}", "}\r\n");
			strCsText = strCsText.Replace("/*", "\r\n /*");
			strCsText = strCsText.Replace("*/", "*/\r\n");
			int indent = 0;
			int lastindent = -1;
			StringBuilder final = new StringBuilder();
			using (StringReader sr = new StringReader(strCsText))
			{
				String line;
				while ((line = sr.ReadLine()) != null)
				{
					if (line.Contains("<?php")) indent = 0;
					if (line.Contains("}")) indent--;
					var inDent = IndentON(indent);
					// A "?>" line takes the depth of the last line written, not the current depth.
					if (line.Contains("?>")) inDent = IndentON(lastindent);
					line = inDent + line;
					// Because the tabs are added before this test, an empty line at depth 1 or
					// more still gets written as a whitespace-only line.
					if (!String.IsNullOrEmpty(line))
					{
						if (line.Contains("<?php") && line.Contains("?>")) { }
						else

	if (line.Contains("<?php"))
						{
							final.AppendLine();
						}

						if (line.Contains("; "))
						{
							final.AppendLine();
						}
						final.AppendLine(line);
						lastindent = indent;
					}

					if (line.Contains("{")) indent++;
					if (line.Contains("<?php")) indent = 1;
				}
			}
			Action(final.ToString());
		}

		/// <summary>
		/// SetSelection makes BeaCSS's target and Action cover only the style block, and the
		/// block's tag column is passed on as the base indent.
		/// </summary>
		private void BeaCSS(TextBlock cssRange)
		{
			editor.SetSelection(cssRange._start, cssRange._end);
			BeaCSS(cssRange._indent);
		}
		public string SoftwVersion
		{
			get
			{
				return Assembly.GetExecutingAssembly().GetName().Version.ToString().Remove(3);
			}
		}
		/// <summary>
		/// Reads the default value of the HTTP open command from HKEY_CLASSES_ROOT, lowercased with
		/// quotes removed. A missing key or value raises an exception here, which ShowBrowser
		/// reports in a message box.
		/// </summary>
		string DefaultBrowser
		{
			get
			{
				string browser = string.Empty;
				Microsoft.Win32.RegistryKey key = null;
				try
				{
					key = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(@"HTTP\shell\open\command", false);

					//trim off quotes
					browser = key.GetValue(null).ToString().ToLower().Replace("\"", "");
					// Example: c:\x\b.exe -- %1 is cut after the last ".exe" to give c:\x\b.exe.
					if (!browser.EndsWith("exe"))
					{
						//get rid of everything after the ".exe"
						browser = browser.Substring(0, browser.LastIndexOf(".exe") + 4);
					}
				}
				finally
				{
					if (key != null) key.Close();
				}
				return browser;
			}
		}
		internal XMLHELPER XMLHelper
		{ get; private set; }
		private void Associate()
		{
			if (Settings.Default.RunOnce == "5")
			{
			}
		}
		/// <summary>
		/// Aprire un browser all'indirizzo <paramref name="url"/>
		/// </summary>
		private void ShowBrowser(string url)
		{
			try
			{
				Process browser = new Process();
				browser.StartInfo.FileName = DefaultBrowser;
				// Only spaces are escaped; every other character of the URL is passed as given.
				browser.StartInfo.Arguments = url.Replace(" ", "%20");
				browser.Start();
				WindowState = FormWindowState.Minimized;
			}
			catch (Exception ex)
			{
				MessageBox.Show(this, ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// The indent argument is a character column, and every 6 columns become one tab. Lines
		/// containing '{' or a comment start get the base tabs, closing braces get the base tabs
		/// plus a blank line, and declarations get one extra tab.
		/// </summary>
		private void BeaCSS(int indent = 0)
		{
			var css = Minify(target);
			css = css.Replace("{", "{\r\n");
			css = css.Replace(";", ";\r\n");
			css = css.Replace("}", "}\r\n");
			css = css.Replace("/*", "\r\n /*");
			css = css.Replace("*/", "*/\r\n");
			css = "\r\n" + css;
			StringBuilder sb = new StringBuilder();
			sb.AppendLine();

			using (StringReader sr = new StringReader(css))
			{
				string line;
				// Example: indent 25 gives 25/6 = 4 tabs; indent 0 gives none.
				string tindt = IndentON(indent / 6);
				while ((line = sr.ReadLine()) != null)
				{
					if (!String.IsNullOrEmpty(line))
					{
						var line_t = line.Trim();
						// For "a{color:red;}" the lines become "a{" (base tabs), "color:red;"
						// (base plus one tab) and "}" followed by a blank line. A declaration
						// containing '.' or '#', such as "color:#fff;", is written with no
						// indentation at all.
						if (line_t.Contains("{") || line_t.Contains("/*"))
						{
							sb.AppendLine(tindt + line_t);
						}
						else if (line_t.Contains("}"))
							sb.AppendLine(tindt + line_t + "\r\n");
						else if (line_t.Contains(".") || line_t.Contains("#"))
							sb.AppendLine(line_t);
						else sb.AppendLine("\t" + tindt + line_t);
					}
				}
			}
			// The extra leading line breaks put the first rule below the opening style tag, since
			// the block starts right after its '>'.
			Action("\r\n" + sb.ToString());

		}
		private void ModeChanger_Click(object sender, EventArgs e)
		{
			SwapMode swap = new SwapMode();
			if (swap.ShowDialog() == DialogResult.Yes)
			{
			}

		}
		/// <summary>
		/// While the worker flag is on, server and FTP controls are locked. When it turns off, the
		/// server list and add button always come back, but file, folder and upload stay disabled
		/// unless a client exists.
		/// </summary>
		private void BGWorkerENAB_EnabledChanged(object sender, EventArgs e)
		{
			if (BGWorkerENAB.Enabled)
			{
				ServerList.Enabled = false;
				MakeFolderBTN.Enabled = false;
				MakeFileBTN.Enabled = false;
				toolSUpload.Enabled = false;
				ftpServAdd.Enabled = false;
			}
			else
			{
				if (client != null)
				{
					MakeFileBTN.Enabled = true;
					toolSUpload.Enabled = true;
					MakeFolderBTN.Enabled = true;
				}
				ServerList.Enabled = true;
				ftpServAdd.Enabled = true;
			}
		}
		/// <summary>
		/// The file name uses the current tick count under the startup folder, so each capture gets
		/// a new name.
		/// </summary>
		private void SaveScreen()
		{
			string nm = Application.StartupPath + "//screen_" + DateTime.Now.Ticks.ToString() + ".jpg";
			Bitmap bitmap = new Bitmap(PanelEditor.ClientSize.Width, PanelEditor.ClientSize.Height);
			PanelEditor.DrawToBitmap(bitmap, PanelEditor.ClientRectangle);
			bitmap.Save(nm, ImageFormat.Jpeg);
			bitmap.Dispose();
		}
		/// <summary>
		/// Resets the drawing to one empty stroke and turns off Losing. It also places cleanPoint
		/// at a random point inside the panel's current size.
		/// </summary>
		private void CleanDrawING()
		{
			Plist = new List<List<PointF>>();
			PanelEditor.Invalidate();
			// Invalidate only queues a repaint, so adding the empty stroke afterwards still
			// happens before the panel paints.
			Plist.Add(new List<PointF>());
			Losing = false;
			Random r = new Random();
			int x = r.Next(PanelEditor.Size.Width);
			int y = r.Next(PanelEditor.Size.Height);
			cleanPoint = new PointF(x, y);
		}
		private void LoseBtn_Click(object sender, EventArgs e)
		{
			Losing = true;
			PanelEditor.Invalidate();
			LoseBtn.Enabled = false;
		}

		private void BtnUpdate_Click(object sender, EventArgs e)
		{
			CheckForUpdate(false);

		}

		private void RapNotify_BalloonTipClicked(object sender, EventArgs e)
		{

			RapUpdate();

		}

		private void ToolStripButton1_Click_1(object sender, EventArgs e)
		{
		}

		/// <summary>
		/// Return searches the editor for the box text and records it via AddToMat. Suppressing the
		/// key press keeps the Return character out of the box.
		/// </summary>
		private void Ghostbox1_KeyDown(object sender, KeyEventArgs e)
		{
			if (e.KeyCode == Keys.Return)
			{
				finder.Find(ghostbox1.Text, inEdit.Editor);
				ghostbox1.AddToMat(ghostbox1.Text);
				e.Handled = e.SuppressKeyPress = true;
			}

		}
		/// <summary>
		/// Pre-fills the search box with the editor's selection only when the box is empty, so
		/// typed text is never overwritten.
		/// </summary>
		private void Ghostbox1_Enter(object sender, EventArgs e)
		{
			if (editor != null)
			{
				if (editor.SelectedText != "" && ghostbox1.Text == "")
				{
					ghostbox1.Text = editor.SelectedText;
				}
			}

		}
		private void SmallCaps_Click(object sender, EventArgs e)
		{
			SwapTAG(swap.LOWER);
		}

		private void UpperCaps_Click(object sender, EventArgs e)
		{
			SwapTAG(swap.UPPER);
		}
		/// <summary>
		/// Rewrites the whole document at once, then restores the caret position, all inside one
		/// undo group.
		/// </summary>
		private void SwapTAG(swap swap)
		{
			editor.BeginUndoAction();
			int pos = editor.CurrentPosition;
			string text = editor.Text;
			foreach (string item in HtmlTAG)
			{
				string replace = swap == wEditor.Form1.swap.LOWER ? item.ToLower() : item.ToUpper();
				// Each name is used as a regex pattern with no word boundary. "<"+name also
				// matches the start of a longer tag, and name+">" also matches closing tags.
				text = Regex.Replace(text, "<" + item, "<" + replace, RegexOptions.IgnoreCase);
				text = Regex.Replace(text, item + ">", replace + ">", RegexOptions.IgnoreCase);
			}
			editor.Text = text;
			editor.GotoPosition(pos);
			editor.EndUndoAction();
		}

		private void TestBTN_Click(object sender, EventArgs e)
		{
		}
		private void ZoomIn_Click(object sender, EventArgs e)
		{
			editor.DirectMessage(2333);
		}

		private void ZoomOut_Click(object sender, EventArgs e)
		{
			editor.DirectMessage(2334);
		}
		private void OpenBrowser_Click(object sender, EventArgs e)
		{
			System.Diagnostics.Process.Start("https://editor-site.example/?start");
		}

		private void ToolStripButton1_Click_2(object sender, EventArgs e)
		{
			// Replaces the selection, or the whole text, with the Convert2ToHex result of the same
			// text.
			Action(Convert2ToHex(GeText()));
		}
		/// <summary>
		/// The capture happens in Timer_Tick 600 ms later. Keeping the button disabled until then
		/// stops a second click from starting another timer.
		/// </summary>
		private void GetScreen_Click(object sender, EventArgs e)
		{
			ScreenShotTimer = new System.Windows.Forms.Timer();
			ScreenShotTimer.Tick += new EventHandler(Timer_Tick);
			ScreenShotTimer.Interval = 600;
			ScreenShotTimer.Start();
			getScreen.Enabled = false;
		}

		/// <summary>
		/// Looks the format up among the installed decoders by GUID and returns null if none
		/// matches.
		/// </summary>
		ImageCodecInfo GetEncoder(ImageFormat format)
		{
			ImageCodecInfo[] codecs = ImageCodecInfo.GetImageDecoders();
			foreach (ImageCodecInfo codec in codecs)
			{
				if (codec.FormatID == format.Guid)
				{
					return codec;
				}
			}
			return null;
		}

		/// <summary>
		/// Stops the timer so it acts once, copies the panel's on-screen area (including anything
		/// drawn over it), draws a caption at (30, 20), and offers to save the image as a JPEG at
		/// quality 100.
		/// </summary>
		private void Timer_Tick(object sender, EventArgs e)
		{
			ScreenShotTimer.Stop();
			getScreen.Enabled = true;
			(sender as System.Windows.Forms.Timer).Stop();
			Image ImageG = new Bitmap(PanelEditor.Width, PanelEditor.Height, PixelFormat.Format32bppRgb);
			Graphics g = Graphics.FromImage(ImageG);

			g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality;
			//This property controls the rendering quality of an image that is drawn after scaling.
			g.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic;
			Rectangle rectangle = PanelEditor.RectangleToScreen(PanelEditor.ClientRectangle);
			// CopyFromScreen needs screen coordinates, which is why the client rectangle was
			// converted first.
			g.CopyFromScreen(rectangle.Left, rectangle.Top, 0, 0, rectangle.Size);
			using (var font = new System.Drawing.Font("Arial", 16))
			using (var brush = new SolidBrush(Color.DarkCyan))
				g.DrawString("Rapier Editor", font, brush, new System.Drawing.PointF(30, 20));
			g.Dispose();
			// First throws if no JPEG decoder is installed, unlike GetEncoder, which returns null.
			ImageCodecInfo jpgEncoder = ImageCodecInfo.GetImageDecoders().First(c => c.FormatID == System.Drawing.Imaging.ImageFormat.Jpeg.Guid);
			var myEncoder = System.Drawing.Imaging.Encoder.Quality;
			var myEncoderParameters = new EncoderParameters(1);
			var myEncoderParameter = new EncoderParameter(myEncoder, 100L);
			myEncoderParameters.Param[0] = myEncoderParameter;



			// The bitmap is disposed whether or not the dialog is confirmed.
			var save = new SaveFileDialog();
			save.Filter = "Jpg File|*.jpg";
			if (save.ShowDialog() == DialogResult.OK)
				ImageG.Save(save.FileName, jpgEncoder, myEncoderParameters);
			save.Dispose();
			ImageG.Dispose();
		}

		private void WebEditorShow_Click(object sender, EventArgs e)
		{
		}

		/// <summary>
		/// If the composer panel is collapsed, it is reopened and the setting is saved, so the
		/// panel stays open on the next start before the editor content is passed in.
		/// </summary>
		private void HTMLComposerToolStripMenuItem_Click(object sender, EventArgs e)
		{
			if (editor != null)
			{
				if (this.splitContainer2.Panel2Collapsed)
				{
					this.splitContainer2.Panel2Collapsed = false;
					Settings.Default.HtmlEditorClosed = false;
					Settings.Default.Save();
				}
				htmlEditor1.InsertHTML(editor, true, false);
			}
		}

		private void ADDSPACE_Click(object sender, EventArgs e)
		{

		}
	}
}
