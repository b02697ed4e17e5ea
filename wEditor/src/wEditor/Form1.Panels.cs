/*
 * Handles the main window's toolbar, panel and tab-menu events. PHP checking writes the editor
 * text to a temporary file, runs php -l on it, and turns the output into call tips and entries in
 * the notification list. Images are re-encoded as base64 data URIs and put into the HTML editor. A
 * list of external programs is kept in QueeCommand, saved to programs.txt and shown as toolbar
 * buttons that start in the console control. Panel collapse states are written to Settings.Default
 * and saved right away, so the layout carries over to the next session.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Net.Http;
using System.Web;
using System.Windows.Forms;
using ConsoleControl;
using ScintillaNET;

namespace wEditor
{
	public partial class Form1 : Form
	{
		/// <summary>
		/// Acts only when the window is minimized: it restores it as maximized, raises it and
		/// centres it. A click in any other state does nothing.
		/// </summary>
		private void RapNotify_MouseClick(object sender, MouseEventArgs e)
		{
			if (WindowState == FormWindowState.Minimized)
			{
				WindowState = FormWindowState.Maximized;
				this.BringToFront();
				CenterToScreen();
			}
		}

		/// <summary>
		/// Does nothing when no editor is open. When php.exe is missing from the saved folder, it
		/// asks for the folder, saves it and calls itself again. Cancelling the dialog ends the
		/// check with no message.
		/// </summary>
		void CheckPHP() {
			if (editor != null)
			{
				if (File.Exists(Settings.Default.phpfolder + "//php.exe"))
				{
					// A GUID file name keeps separate checks from writing to the same temporary
					// file.
					string name = System.IO.Path.GetTempPath() + Guid.NewGuid().ToString() + ".php";
					using (StreamWriter writer = new StreamWriter(name))
					{
						writer.Write(editor.Text);
					}

					var runprocess = new Process();
					runprocess.StartInfo.FileName = Settings.Default.phpfolder + "//php.exe";
					// The -l switch makes PHP only lint the file, so the script is never executed.
					runprocess.StartInfo.Arguments = "-l \"" + name + "\"";
					runprocess.StartInfo.UseShellExecute = false;
					runprocess.StartInfo.RedirectStandardOutput = true;
					runprocess.Start();
					// All of standard output is read before the process object is disposed.
					// Standard error is not redirected, so only stdout is searched.
					string output = runprocess.StandardOutput.ReadToEnd();
					runprocess.Dispose();
					if (output.Contains("No syntax errors"))
					{
						ADD2NOT("Your code look good !", Notify.SUCCESS);
					}
					else
					{
						// Each output line is handled on its own. perror is set once from the
						// first non-empty line, and the line number comes from any line that
						// mentions "on line".
						var lines = output.Split('\n');
						string perror = "";
						foreach (string ui in lines)
						{
							// Keeps the text of the first non-empty line up to its first ')' and
							// adds " )" back. Later lines never overwrite it.
							if (ui.Trim() != "") if (perror == "") perror = ui.Split(')')[0] + " )";

							if (ui.Contains("on line"))
							{
								var p = ui.Split(' ');
								var lineNumber = Convert.ToInt32(p.Last());

								editor.CallTipShow(editor.Lines[lineNumber - 1].Position, perror + " Line: " + lineNumber);
								ADD2NOT(perror + " Line: " + lineNumber, Notify.DANGER);

							}
						}
					}
					// The temporary file is deleted only after all output has been processed.
					File.Delete(name);
				}
				else
				{
					var dlg = new FolderBrowserDialog();
					dlg.Description = "Please select PHP Folder";
					if (dlg.ShowDialog() == DialogResult.OK)
					{
						Settings.Default.phpfolder = dlg.SelectedPath;
						Settings.Default.Save();
						CheckPHP();
					}
				}
			}
		}

		/// <summary>
		/// Expands the notification panel if it is collapsed, so a new entry is always visible. The
		/// severity defaults to INFO.
		/// </summary>
		private void ADD2NOT(string v, Notify notifi = Notify.INFO)
		{
			if (splitContainer4.Panel2Collapsed) splitContainer4.Panel2Collapsed = false;
			NotifyMessage msg = new NotifyMessage(v, notifi);
			notifyList.Items.Add(msg);
		}


		/// <summary>
		/// Creates a timer that stops and disposes itself on its first tick, 5200 ms after it
		/// starts.
		/// </summary>
		void ShowTempMSG(string v)
		{
			var t = new System.Windows.Forms.Timer();
			t.Interval = 5200;
			t.Tick += (object obj, EventArgs ev) =>
			{
				t.Stop();
				t.Enabled = false;
				t.Dispose();
			};
			t.Start();
		}

		/// <summary>
		/// Only "php" triggers an action. AfterAction is cleared whatever the input was.
		/// </summary>
		private void DOACTION(string action)
		{
			if (action == "php") CheckPHP();
			AfterAction = "";
		}

		private void toolStripButton1_Click_3(object sender, EventArgs e)
		{
			if (editor != null)
			{
				CheckPHP();
			}
		}

		/// <summary>
		/// Flips the FTP panel and stores the new collapsed state, so it is restored next time.
		/// </summary>
		private void FTPHIDE_Click(object sender, EventArgs e)
		{
			splitContainer6.Panel2Collapsed = !splitContainer6.Panel2Collapsed;

			Settings.Default.ftppanelstatus = splitContainer6.Panel2Collapsed;
			Settings.Default.Save();
		}

		private void splitContainer6_SplitterMoved(object sender, SplitterEventArgs e)
		{

		}



		private void toolStripButton2_Click(object sender, EventArgs e)
		{
			notifyList.Items.Clear();
		}

		private void toolStripButton3_Click(object sender, EventArgs e)
		{
			splitContainer4.Panel2Collapsed = true;
		}

		/// <summary>
		/// The process list is reloaded only when the dialog closes with OK.
		/// </summary>
		private void toolSEXEC_Click(object sender, EventArgs e)
		{
			Extended.Extend ext = new Extended.Extend();
			if (ext.ShowDialog() == DialogResult.OK)
			{
				LOADPROCESSCO();
			}
		}

		void ReadSVN()
		{

		}

		/// <summary>
		/// On OK, the project tree is rebuilt from the projects folder.
		/// </summary>
		void ShowTortise()
		{
			Extended.GITer tortoisex = new Extended.GITer();
			if (tortoisex.ShowDialog() == DialogResult.OK)
			{
				ProjectViewer.IniziaLize(Settings.Default.projectsfolder, "Projects", null);
			}
		}

		/// <summary>
		/// SVNApp is checked as a directory. If it is missing, the dialog opens only after a folder
		/// is chosen and saved, and cancelling shows nothing.
		/// </summary>
		private void toolStripButton6_Click(object sender, EventArgs e)
		{
			if (!Directory.Exists(Settings.Default.SVNApp))
			{
				var dlg = new FolderBrowserDialog();
				dlg.Description = "Please select TortoiseSVN Bin Folder";
				if (dlg.ShowDialog() == DialogResult.OK)
				{
					Settings.Default.SVNApp = dlg.SelectedPath;
					Settings.Default.Save();
					ShowTortise();
				}
			}
			else { ShowTortise(); }
		}

		private void toolStripButton5_Click(object sender, EventArgs e)
		{

		}

		/// <summary>
		/// The loaded image is re-encoded in its detected format, labelled with the matching MIME
		/// type, and disposed before insertion. The result looks like &lt;img
		/// src="data:image/png;base64,..."/&gt;.
		/// </summary>
		private void toolStripButton6_Click_1(object sender, EventArgs e)
		{
			OpenFileDialog d = new OpenFileDialog();
			d.Filter = "Image files (*.jpg, *.jpeg, *.jpe, *.jfif, *.png, *.webp) | *.jpg; *.jpeg; *.jpe; *.jfif; *.png; *.webp";
			if (d.ShowDialog() == DialogResult.OK)
			{
				Image image = Image.FromFile(d.FileName);
				string res = ImageToBase64(image, GetIMF(image));
				string imagefrmt = imageFormat(image);
				image.Dispose();
				string frp = $"data:{imagefrmt};base64,{res}";

				htmlEditor1.InsertHtml($"<img src=\"{frp}\"/>", false);
			}
		}

		/// <summary>
		/// Reads the whole file into a buffer sized to the stream length. The data is always
		/// labelled image/png, whatever the file contains.
		/// </summary>
		private string MakeImageSrcData(string filename)
		{
			FileStream fs = new FileStream(filename, FileMode.Open, FileAccess.Read);
			byte[] filebytes = new byte[fs.Length];
			fs.Read(filebytes, 0, Convert.ToInt32(fs.Length));
			fs.Close();
			return "data:image/png;base64," + Convert.ToBase64String(filebytes, Base64FormattingOptions.None);
		}


		/// <summary>
		/// Maps the decoded image's raw format to a MIME string. For example, a PNG gives
		/// "image/png". Any unknown format falls back to "image/jpeg".
		/// </summary>
		public string imageFormat(Image image)
		{
			if (image.RawFormat.Equals(System.Drawing.Imaging.ImageFormat.Jpeg)) return "image/jpeg";
			else if (image.RawFormat.Equals(System.Drawing.Imaging.ImageFormat.Bmp)) return "image/bmp";
			else if (image.RawFormat.Equals(System.Drawing.Imaging.ImageFormat.Emf)) return "image/emf";
			else if (image.RawFormat.Equals(System.Drawing.Imaging.ImageFormat.Exif)) return "image/exif";
			else if (image.RawFormat.Equals(System.Drawing.Imaging.ImageFormat.Gif)) return "image/gif";
			else if (image.RawFormat.Equals(System.Drawing.Imaging.ImageFormat.Icon)) return "image/icon";
			else if (image.RawFormat.Equals(System.Drawing.Imaging.ImageFormat.Png)) return "image/png";
			else if (image.RawFormat.Equals(System.Drawing.Imaging.ImageFormat.Tiff)) return "image/tiff";
			else if (image.RawFormat.Equals(System.Drawing.Imaging.ImageFormat.Wmf)) return "image/wmf";
			else return "image/jpeg";
		}
		/// <summary>
		/// Checks the same formats in the same order as imageFormat. The unknown-format fallback is
		/// JPEG, so the encoder chosen here matches the fallback label there.
		/// </summary>
		public System.Drawing.Imaging.ImageFormat GetIMF(Image image)
		{
			if (image.RawFormat.Equals(System.Drawing.Imaging.ImageFormat.Jpeg)) return System.Drawing.Imaging.ImageFormat.Jpeg;
			else if (image.RawFormat.Equals(System.Drawing.Imaging.ImageFormat.Bmp)) return System.Drawing.Imaging.ImageFormat.Bmp;
			else if (image.RawFormat.Equals(System.Drawing.Imaging.ImageFormat.Emf)) return System.Drawing.Imaging.ImageFormat.Emf;
			else if (image.RawFormat.Equals(System.Drawing.Imaging.ImageFormat.Exif)) return System.Drawing.Imaging.ImageFormat.Exif;
			else if (image.RawFormat.Equals(System.Drawing.Imaging.ImageFormat.Gif)) return System.Drawing.Imaging.ImageFormat.Gif;
			else if (image.RawFormat.Equals(System.Drawing.Imaging.ImageFormat.Icon)) return System.Drawing.Imaging.ImageFormat.Icon;
			else if (image.RawFormat.Equals(System.Drawing.Imaging.ImageFormat.Png)) return System.Drawing.Imaging.ImageFormat.Png;
			else if (image.RawFormat.Equals(System.Drawing.Imaging.ImageFormat.Tiff)) return System.Drawing.Imaging.ImageFormat.Tiff;
			else if (image.RawFormat.Equals(System.Drawing.Imaging.ImageFormat.Wmf)) return System.Drawing.Imaging.ImageFormat.Wmf;
			else return System.Drawing.Imaging.ImageFormat.Jpeg;
		}

		public Image Base64ToImage(string base64String)
		{
			// Convert base 64 string to byte[]
			byte[] imageBytes = Convert.FromBase64String(base64String);
			// Convert byte[] to Image. The stream is left open, because the image reads from it for
			// as long as the image lives.
			var ms = new MemoryStream(imageBytes, 0, imageBytes.Length);
			// The second argument asks GDI+ to use colour management data embedded in the image.
			Image image = Image.FromStream(ms, true);
			return image;
		}

		/// <summary>
		/// The bytes come from image.Save in the given format, so they are a fresh encoding rather
		/// than the original file's bytes.
		/// </summary>
		public string ImageToBase64(Image image, System.Drawing.Imaging.ImageFormat format)
		{
			using (MemoryStream ms = new MemoryStream())
			{
				// Convert Image to byte[]
				image.Save(ms, format);
				byte[] imageBytes = ms.ToArray();

				// Convert byte[] to base 64 string
				string base64String = Convert.ToBase64String(imageBytes);
				return base64String;
			}
		}

		/// <summary>
		/// cmd and args are joined with one space. The call blocks until the process closes its
		/// standard output.
		/// </summary>
		private string run_cmd(string app, string cmd, string args)
		{
			ProcessStartInfo start = new ProcessStartInfo();
			start.FileName = app;
			start.Arguments = string.Format("{0} {1}", cmd, args);
			start.UseShellExecute = false;
			start.RedirectStandardOutput = true;
			using (Process process = Process.Start(start))
			{
				using (StreamReader reader = process.StandardOutput)
				{
					string result = reader.ReadToEnd();
					return result;
				}
			}
		}

		/// <summary>
		/// Toggles the bottom area and always expands the second panel of splitContainer7 inside
		/// it.
		/// </summary>
		private void toolStripButton7_Click(object sender, EventArgs e)
		{
			splitContainer4.Panel2Collapsed = !splitContainer4.Panel2Collapsed;
			splitContainer7.Panel2Collapsed = false;
		}

		private void textBCMD_KeyPress(object sender, KeyPressEventArgs e)
		{
		}

		private void textBCMD_KeyDown(object sender, KeyEventArgs e)
		{
			if (e.KeyData == Keys.Return)
			{
				
			}

		}



		/// <summary>
		/// The guard checks editor, but the text written comes from inEdit.Editor. After writing,
		/// the old tab is replaced by a new TsFile for the chosen path, appended at the end of the
		/// strip with its click handlers attached.
		/// </summary>
		private void toolStripBSaveas_Click(object sender, EventArgs e)
		{
			if (editor != null)
			{
				var dlg = new SaveFileDialog();
				if (dlg.ShowDialog() == DialogResult.OK)
				{
					using (StreamWriter writer = new StreamWriter(dlg.FileName))
					{
						writer.Write(inEdit.Editor.Text);
						// The old tab is marked saved before it is removed from the strip.
						inEdit.Saved = true;
					}
					FileToolStrip.Items.Remove(inEdit);
					var nf = new Extended.TsFile(dlg.FileName, false, "", "New document.html", 0, "", "", "", "");
					inEdit = nf;
					AddToRecentList(nf);
					nf.Click += File_Click;
					nf.MouseDown += File_MouseDown;
					FileToolStrip.Items.Add(nf);
					InEditSet();
				}

			}
		}



		/// <summary>
		/// Refreshes button states and the in-edit state after a tab is removed.
		/// </summary>
		private void FileToolStrip_ItemRemoved(object sender, ToolStripItemEventArgs e)
		{
			ToggleEnable();
			InEditSet();
		}

		/// <summary>
		/// Same refresh as on removal, run after any tab click.
		/// </summary>
		private void FileToolStrip_ItemClicked(object sender, ToolStripItemClickedEventArgs e)
		{
			ToggleEnable();
			InEditSet();
		}

		private void splitContainer1_Panel1_Paint(object sender, PaintEventArgs e)
		{
		}



		/// <summary>
		/// Stops the timer on its first tick, so it fires only once per start.
		/// </summary>
		private void ConsoleUI_Tick(object sender, EventArgs e)
		{
			ConsoleUI.Stop();
		}

		/// <summary>
		/// Suggests new_file.php as the default name. The project viewer is told only when the
		/// prompt returns OK.
		/// </summary>
		private void toolStripButton9_Click(object sender, EventArgs e)
		{
			string n = "new_file.php";
			if (TXTUTILS.PromptText("Please insert filename", n, out n) == DialogResult.OK)
			{
				ProjectViewer.AddNEW(n);
			}
		}

		private void splitContainer8_SplitterMoved(object sender, SplitterEventArgs e)
		{

		}

		/// <summary>
		/// Saves the list even when the dialog is cancelled, which rewrites programs.txt with the
		/// current entries.
		/// </summary>
		private void ADDCMD_Click(object sender, EventArgs e)
		{
			OpenFileDialog o = new OpenFileDialog();
			if (o.ShowDialog() == DialogResult.OK)
			{
				QueeCommand.Add(o.FileName);
				reloadToolbar();
			}
			SaveQueeCommand();
		}
		/// <summary>
		/// Rebuilds the strip from scratch: the right-aligned add button first, then one button per
		/// path in QueeCommand.
		/// </summary>
		private void reloadToolbar()
		{
			toolSCMDT.Items.Clear();
			ToolStripButton btnADD = new ToolStripButton();
			btnADD.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
			btnADD.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			btnADD.Image = global::wEditor.Properties.Resources.addplus;
			btnADD.ImageTransparentColor = System.Drawing.Color.Magenta;
			btnADD.Name = "eADDCMD";
			btnADD.Text = "Add new Exe";
			btnADD.Click += ADDCMD_Click;
			toolSCMDT.Items.Add(btnADD);

			foreach (var qc in QueeCommand)
			{
				// Paths that no longer exist get no button but stay in QueeCommand, so they are
				// still saved.
				if (File.Exists(qc))
				{
					string funame = Path.GetFileNameWithoutExtension(qc);
					Image img = Utils.IconExtractor.GetIcon(qc, true).ToBitmap();
					ToolStripButton b = new ToolStripButton(funame, img);
					// The full path is kept in Tag, which B_Click reads to start the program.
					b.Tag = qc;
					toolSCMDT.Items.Add(b);
					b.Click += B_Click;
				}
			}
		}
		/// <summary>
		/// Appends every line of programs.txt, including empty ones, to QueeCommand without
		/// clearing it first, then rebuilds the toolbar.
		/// </summary>
		private void LoadQueeCommand()
		{
			if (File.Exists(Application.StartupPath + "/programs.txt"))
			{
				String line; // line by line
				StreamReader file = new StreamReader(Application.StartupPath + "/programs.txt");
				while ((line = file.ReadLine()) != null)
				{
					QueeCommand.Add(line);
				}
				file.Close();
				reloadToolbar();
			}
		}
		private void SaveQueeCommand()
		{
			// Overwrites programs.txt with one path per line.
			System.IO.StreamWriter writer = new System.IO.StreamWriter(Application.StartupPath + "/programs.txt");
			foreach (var qc in QueeCommand)
				writer.WriteLine(qc);
			writer.Close();
		}

		/// <summary>
		/// Copies the clicked button's path into CMDTarget. Any running console process is stopped
		/// before the new one starts with empty arguments.
		/// </summary>
		private void B_Click(object sender, EventArgs e)
		{
			CMDTarget.Text = (sender as ToolStripButton).Tag.ToString();
			if (File.Exists(CMDTarget.Text))
			{
				CMDControl1.StopProcess();
				CMDControl1.StartProcess(CMDTarget.Text, "", "");
			}
		}

		private void InspectoReload_Click(object sender, EventArgs e)
		{
			UPDATESMAN2();
		}



		private void StringManClean_Click(object sender, EventArgs e)
		{
			stringMan3.Items.Clear();
		}

		private void SetMultiSel_CheckStateChanged(object sender, EventArgs e)
		{
			// A checked box allows picking several list items. Unchecked allows only one.
			stringMan2.SelectionMode = SetMultiSel.Checked ? System.Windows.Forms.SelectionMode.MultiSimple : System.Windows.Forms.SelectionMode.One;
		}

		private void toolStripButton8_Click(object sender, EventArgs e)
		{
			About about = new About();
			if (about.ShowDialog() == DialogResult.OK)
			{

			}
		}

		/// <summary>
		/// A null Tag means the panels are showing. The first click collapses the HTML editor,
		/// snippet and FTP panels and sets Tag. The next click restores them and clears Tag.
		/// Settings are saved each time.
		/// </summary>
		private void toolFSC_Click(object sender, EventArgs e)
		{
			if (toolFSC.Tag == null)
			{
				toolFSC.Tag = "closed";
				splitContainer5.Panel1Collapsed = true;
				splitContainer2.Panel2Collapsed = true;
				Settings.Default.HtmlEditorClosed = true;
				Settings.Default.snipanelstatus = true;
				splitContainer6.Panel2Collapsed = true;
				Settings.Default.ftppanelstatus = true;
				Settings.Default.Save();
			}
			else
			{
				splitContainer5.Panel1Collapsed = false;
				splitContainer2.Panel2Collapsed = false;
				Settings.Default.HtmlEditorClosed = false;
				Settings.Default.snipanelstatus = false;
				toolFSC.Tag = null;
				splitContainer6.Panel2Collapsed = false;
				Settings.Default.ftppanelstatus = false;
				Settings.Default.Save();
			}
		}

		private void toolSpot_Click(object sender, EventArgs e)
		{
			// Starts the configured value only when it is not empty.
			if (!string.IsNullOrEmpty(Settings.Default.spotclick)) System.Diagnostics.Process.Start(Settings.Default.spotclick);
		}

		private void chiudiToolStripMenuItem_Click(object sender, EventArgs e)
		{
			Remove(inEdit);
		}

		/// <summary>
		/// Tabs to close are gathered into a separate list first, so FileToolStrip.Items is not
		/// changed while it is being enumerated.
		/// </summary>
		private void chiToolStripMenuItem_Click(object sender, EventArgs e)
		{
			List<Extended.TsFile> all = new List<Extended.TsFile>();
			foreach (Extended.TsFile t in FileToolStrip.Items)
			{
				if (t != inEdit) { all.Add(t); }
			}
			foreach (Extended.TsFile r in all) Remove(r);

		}

		private void closeAllToLeftToolStripMenuItem_Click(object sender, EventArgs e)
		{
			List<Extended.TsFile> all = new List<Extended.TsFile>();
			bool searc = false;
			// The flag is set before the add check, so the tab being edited is excluded along with
			// everything after it.
			foreach (Extended.TsFile t in FileToolStrip.Items)
			{
				if (t == inEdit) searc = true;
				if (!searc) { all.Add(t); }
			}
			foreach (Extended.TsFile r in all) Remove(r);

		}

		private void closeAllToRightToolStripMenuItem_Click(object sender, EventArgs e)
		{
			// The current tab is kept in a local and clicked once the others are gone, to select
			// it again.
			Extended.TsFile inedit = inEdit;
			List<Extended.TsFile> all = new List<Extended.TsFile>();
			bool searc = false;
			foreach (Extended.TsFile t in FileToolStrip.Items)
			{ if (searc) all.Add(t); if (t == inEdit)searc = true; }
			foreach (Extended.TsFile r in all) Remove(r);
			inedit.PerformClick();
		}

		private void copiaNomeFileToolStripMenuItem_Click(object sender, EventArgs e)
		{
			// Copies only the file name, without its directory.
			Clipboard.SetText(Path.GetFileName(inEdit.FileName));
			ADD2NOT("Text copyed", Notify.INFO);
		}

		private void openInExplorerToolStripMenuItem_Click(object sender, EventArgs e)
		{
			if (File.Exists(inEdit.FileName))
			{
				this.Cursor = Cursors.WaitCursor;
				string argument = System.IO.Path.GetFullPath(inEdit.FileName);
				// The /select switch opens Explorer with the file highlighted. A wait cursor is
				// shown while it launches.
				Process.Start("explorer.exe", string.Format("/select,\"{0}\"", argument));
				this.Cursor = Cursors.Default;
			}
		}
		private void InserTable2_Click(object sender, EventArgs e)
		{
			// Inserts an empty two-by-two table.
			htmlEditor1.InsertHtml("<table><tr><td></td><td></td></tr><tr><td></td><td></td></tr></table>", false);
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		/// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
		protected override void Dispose(bool disposing)
		{
			// Components are disposed only on an explicit dispose. The base class always runs
			// afterwards.
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}
	}
}
