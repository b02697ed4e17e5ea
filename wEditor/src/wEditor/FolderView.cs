/*
 * Shows a browsable list of files and folders, rooted at a projects folder. The constructor picks
 * that root: the startup path's "projects" subfolder, unless the projectsfolder setting overrides
 * it. It creates the folder if needed and lists it. Each item is a LocalFile that paints itself.
 * Double-clicking a folder or the ".." entry calls navigate to relist the box. CurrentRoot records
 * the folder on screen, so AddNEW creates files there.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Data;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using wEditor.Properties;

namespace wEditor
{
	internal class FolderView : ListBox
    {
		public string CurrentRoot { get; set; }
		private string project_folder = string.Empty;
		public FolderView()
        {
			// Owner-draw mode lets OnDrawItem hand painting over to each LocalFile item.
			DrawMode = DrawMode.OwnerDrawVariable;
			Items.Clear();
			ItemHeight = 24;
			AllowDrop = true;
			project_folder = System.Windows.Forms.Application.StartupPath + "//projects";
			if (!String.IsNullOrEmpty(Settings.Default.projectsfolder)) 
				project_folder = Settings.Default.projectsfolder;
			if (!Directory.Exists(project_folder)) Directory.CreateDirectory(project_folder);
			navigate(project_folder);
		}
		protected override void OnDrawItem(DrawItemEventArgs e)
		{
			SuspendLayout();
			// Paint requests can arrive with index -1 or with an empty list, so those are skipped.
			if (Items.Count > 0 && e.Index >= 0) {
				LocalFile f= (LocalFile)Items[e.Index];
				f.drawItem(e);
			}
			ResumeLayout(false);
		}
		/// <summary>
		/// Gestisco il doppio click sugli elementi
		/// </summary>
		/// <param name="e"></param>
		protected override void OnMouseDown(MouseEventArgs e)
		{
			if (e.Button == MouseButtons.Left && e.Clicks == 2)
			{
				if (Items.Count <= 0) return;
				int index= IndexFromPoint(e.Location);
				if (index == -1) return;
				object sel = Items[index];
				if (sel == null) return;
				LocalFile f = sel as LocalFile;
				// Only double-clicks on existing files reach the base handler, so MouseDown
				// listeners see those; a double-click on a folder is used for navigation instead.
				if (File.Exists(f.ROOTNOME))
				{
					base.OnMouseDown(e);
                }
				// The ".." entry's ROOTNOME is the folder being shown, so its PARENT is the folder
				// one level up.
				if (f.DISPLAY == "..") { if (Directory.Exists(f.PARENT)) navigate(f.PARENT); }
				else { if (Directory.Exists(f.ROOTNOME)) navigate(f.ROOTNOME); }
				

			}
            else
            {
				base.OnMouseDown(e);
			}
        }
		private void navigate(string directory)
        {
			Items.Clear();
			// The ".." entry is left out only when the path string equals the projects root
			// exactly, so browsing cannot climb above it from there.
			if (directory != project_folder) {
				Items.Add(new LocalFile(directory, ".."));
			}
			CurrentRoot = directory;
			List<LocalFile> directories= new List<LocalFile>();
			List<LocalFile> files = new List<LocalFile>();
			try
			{
				// If reading entries fails partway, the entries collected before the error are
				// still added below.
				string[] content = Directory.GetFileSystemEntries(directory);
				for (int i = 0; i < content.Length; i++)
				{
					FileAttributes attr = System.IO.File.GetAttributes(content[i]);
					//detect whether its a directory or file
					if ((attr & FileAttributes.Directory) == FileAttributes.Directory)
						directories.Add(new LocalFile(content[i]));
					else
						files.Add(new LocalFile(content[i]));
				}
			}catch(Exception)
            {

            }
			// Folders come before files, and each group keeps the order the file system returned.
			foreach (LocalFile dir in directories) Items.Add(dir);
			foreach (LocalFile file in files) Items.Add(file);
		}
		/// <summary>
		/// aggiungo un pacchetto al Compilatore
		/// </summary>
		/// <param name="StartRoot"></param>
		/// <param name="Display"></param>
		/// <param name="Icon"></param>
		public void IniziaLize(string StartRoot, string Display = "", Image Icon=null)
        {
			LocalFile proj = new LocalFile(StartRoot, Display, Icon);
			Items.Add(proj);
		}

        /// <summary>
        /// Creates an empty file named refval in CurrentRoot unless one already exists, then
        /// relists the folder so it appears.
        /// </summary>
        internal void AddNEW(string refval)
        {
			if (!File.Exists(CurrentRoot + "/" + refval))
            {
				using (FileStream fs = File.Create(CurrentRoot + "/" + refval))
				{
					// GetBytes does not emit the byte-order mark, so an empty string writes zero
					// bytes and the file stays empty.
					Byte[] title = new UTF8Encoding(true).GetBytes("");
					fs.Write(title, 0, title.Length);
					this.navigate(CurrentRoot);
				}
			}
        }
    }
}
