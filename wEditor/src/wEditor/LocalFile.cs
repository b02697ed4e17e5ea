/*
 * Represents one file-system entry as a list item, holding its full path, a display label and an
 * icon. It also paints itself into an owner-drawn list. The icon is the stored image if there is
 * one. Otherwise it is a resource picked by whether the entry is "..", a folder or a file. SIZE
 * and PARENT are read from disk on every access. drawItem uses them to draw the background, icon,
 * label and optional size text.
 */
using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using wEditor.Properties;

namespace wEditor
{
	[Serializable]
	public class LocalFile
	{
		Image _icon;
		public LocalFile()
		{

		}
		/// <summary>
		/// The label is the last path segment. Folders get the "open" resource icon; files get the
		/// icon extracted for that path.
		/// </summary>
		public LocalFile(string path)
		{
			ROOTNOME = path;
			DISPLAY = Path.GetFileName(path);
			if (Directory.Exists(path)) ICON = wEditor.Properties.Resources.open;
			else ICON = wEditor.Utils.IconExtractor.GetIcon(path, true).ToBitmap();
		}

		/// <summary>
		/// The icon is stored only when one is given, so ICON falls back to its resource choices.
		/// FolderView builds the ".." entry this way, with the current folder as its path.
		/// </summary>
		public LocalFile(string path, string display = "", Image icon = null)
		{
			ROOTNOME = path;
			DISPLAY = display;
			if (icon != null) _icon = icon;
		}
		/// <summary>
		/// Reads the length from disk on each call; folders, missing paths and any error give 0.
		/// </summary>
		public Int64 SIZE
		{
			get
			{
				try
				{
					FileInfo info = new FileInfo(ROOTNOME);
					return info.Length;
				}
				catch (Exception)
				{
					return 0;
				}
			}
		}
		/// <summary>
		/// Il nome visualizzato in Interfaccia
		/// </summary>
		public string DISPLAY { get; set; }
		/// <summary>
		/// Il nome del File
		/// </summary>
		public string NOME { get { return Path.GetFileName(ROOTNOME); } }
		/// <summary>
		/// Il Percorso
		/// </summary>
		public string ROOTNOME { get; set; }
		public string TONAME { get; set; }
		public string CONTENT { get; set; }
		public string PARENT
		{
			get
			{
				try
				{
					// The trailing separator makes GetParent return the folder itself, so its
					// Parent is the folder above. For example, "C:\p\a" gives "C:\p". At a drive
					// root Parent is null, and the catch returns empty.
					DirectoryInfo info = Directory.GetParent(ROOTNOME + "\\");
					return info.Parent.FullName;
				}
				catch (Exception)
				{
					return string.Empty;
				}
			}
		}
		/// <summary>
		/// L'icona da visualizzare
		/// </summary>
		public Image ICON
		{
			get
			{
				// Precedence: a stored image, then the ".." icon, then folder, then file.
				if (_icon != null) return _icon;
				else if (DISPLAY == "..") return wEditor.Properties.Resources.editundo;
				else if (Directory.Exists(ROOTNOME)) return wEditor.Properties.Resources.folder;
				else return wEditor.Properties.Resources.file;
			}
			set { _icon = value; }
		}
		/// <summary>
		/// Disegno l'elemento nella lista
		/// </summary>
		/// <param name="e"></param>
		public void drawItem(DrawItemEventArgs e)
		{
			// A ".." entry whose parent does not exist, such as at a drive root, is not painted at
			// all.
			if (DISPLAY == "..") if (!Directory.Exists(PARENT)) return;
			System.Windows.Forms.Padding offset = new System.Windows.Forms.Padding(2, 2, 2, 4);
			var defaultFont = SystemFonts.DefaultFont;
			var smallFont = new Font(defaultFont.FontFamily, 6, FontStyle.Regular);
			// Size text is drawn only for files with content, since folders report 0.
			var addSizeFile = SIZE > 0;
			var outputFormat = new StringFormat(StringFormat.GenericDefault);
			if ((e.State & DrawItemState.Selected) == DrawItemState.Selected)
			{
				e.Graphics.FillRectangle(Brushes.CornflowerBlue, e.Bounds);
			}
			else
			{
				e.Graphics.FillRectangle(Brushes.White, e.Bounds);
			}
			if (DISPLAY == "..")
				e.Graphics.DrawLine(Pens.DarkGray, e.Bounds.X, e.Bounds.Y, e.Bounds.X + e.Bounds.Width, e.Bounds.Y);
			// The label area starts after the icon plus horizontal padding (2+2), so X = bounds.X
			// + 4 + icon width, with one font line of height.
			Rectangle DisplayRect = new Rectangle(
					e.Bounds.X + offset.Horizontal + ICON.Width,
					e.Bounds.Y + offset.Top,
					e.Bounds.Width - offset.Right - ICON.Width - offset.Horizontal,
					(int)defaultFont.GetHeight() + 2
				);

			e.Graphics.DrawImage(ICON, e.Bounds.X + offset.Left, e.Bounds.Y + offset.Top, ICON.Width, ICON.Height);
			Rectangle DimensionRect = new Rectangle(
				e.Bounds.X + offset.Horizontal + ICON.Width,
				e.Bounds.Y + (int)defaultFont.GetHeight() + 2 + offset.Vertical + offset.Top,
				e.Bounds.Width - offset.Right - ICON.Width - offset.Horizontal,
				e.Bounds.Height - offset.Bottom - (int)defaultFont.GetHeight() - 2 - offset.Vertical - offset.Top);

			string display = string.IsNullOrEmpty(DISPLAY) ? NOME : DISPLAY;
			e.Graphics.DrawString(display, defaultFont, Brushes.Black, DisplayRect, outputFormat);

			var outputFormatDim = new StringFormat() { Alignment = StringAlignment.Far };
			// The size is drawn right-aligned inside the label rectangle, on the same line as the
			// name.
			if (addSizeFile) e.Graphics.DrawString(GetFileSize(SIZE), smallFont, Brushes.Black, DisplayRect, outputFormatDim);
			// SystemFonts hands out a new font on each call, so it is released like the others.
			defaultFont.Dispose();
			smallFont.Dispose();
			outputFormat.Dispose();
			outputFormatDim.Dispose();

			// The focus rectangle is drawn last, over the finished item.
			e.DrawFocusRectangle();
		}
		/// <summary>
		/// Calculate the file size and set according size extension
		/// </summary>
		/// <param name="byteCount"></param>
		/// <returns></returns>
		String GetFileSize(double byteCount)
		{
			// Thresholds are powers of 1024, and "##.##" drops trailing zeros. For example, 1536
			// bytes gives 1536/1024 = 1.5, so "1.5 KB", and 2048 gives "2 KB". Values from 1 to
			// 1023 print as-is, such as "500 Bytes". Zero or negative values stay "0 Bytes".
			String size = "0 Bytes";
			if (byteCount >= 1073741824.0)
				size = String.Format("{0:##.##}", byteCount / 1073741824.0) + " GB";
			else if (byteCount >= 1048576.0)
				size = String.Format("{0:##.##}", byteCount / 1048576.0) + " MB";
			else if (byteCount >= 1024.0)
				size = String.Format("{0:##.##}", byteCount / 1024.0) + " KB";
			else if (byteCount > 0 && byteCount < 1024.0)
				size = byteCount.ToString() + " Bytes";
			return size;
		}
	}
}
