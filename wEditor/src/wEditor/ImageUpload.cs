/*
 * A dialog that browses folders and images on an FTP server, previews a picked image, uploads a
 * local image and hands back a file name with alt text. Load seeds RootIterations from the edited
 * file's directory and lists folders and images. A double click on a folder changes RootIterations
 * and relists through FtpNAV, and a single click on an image downloads it for the preview. Browse
 * stores a local path in FiltToUp, and Upload sends it on backgroundWorker1 under a tick-based
 * name. Insert copies the name and alt text into ImageOut and TextOut and closes with OK; weditor
 * must be set before Load runs.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using wEditor.Extended;

namespace wEditor
{
	public class ImageUpload : Form
	{
		/// <summary>
		/// Passed to every FTPClient this form creates; Load skips the listing when it is null,
		/// while the other handlers use it without a check.
		/// </summary>
		public IFtpServer server { get; set; }

		/// <summary>
		/// Only its Name is read, and the directory part of that name gives the starting server
		/// folder.
		/// </summary>
		public IFile weditor { get; set; }

		public ImageUpload()
		{
			InitializeComponent();
			serverListView1.MouseDown += ServerListView1_MouseDown;
		}

		/// <summary>
		/// Acts only when the pointer lands on the item that is already selected and whose text is
		/// not empty: one click previews an image, two clicks open a folder.
		/// </summary>
		private void ServerListView1_MouseDown(object sender, MouseEventArgs e)
		{
			if (e.Button == MouseButtons.Left && e.Clicks == 1)
			{
				if (serverListView1.Items.Count > 0)
				{
					if (serverListView1.SelectedIndex >= 0)
					{
						int index = serverListView1.IndexFromPoint(e.Location);
						if (index != -1)
						{
							if (index == serverListView1.SelectedIndex)
							{
								if (serverListView1.SelectedItem != null)
								{
									if (serverListView1.SelectedItem.ToString().Length != 0)
									{
										FTPListItem ftplistItem = (FTPListItem)serverListView1.Items[serverListView1.SelectedIndex];
										if (ftplistItem.tipo == FTPListItem.TIPO.IMMAGINE)
										{
											textBox21.Text = ftplistItem.nome;
											Image image = ImgSTRM(ftplistItem.rootnome);
											// The replaced preview is released before the new one takes its place.
											if (pictureBox1x.Image != null) pictureBox1x.Image.Dispose();
											pictureBox1x.Image = image;
											ImSize.Text = image.Width.ToString() + " x " + image.Height.ToString() + "px " + GetFileSize(ftplistItem.dimensioni);
											// Images narrower than 440 px are shown at their own
											// size in the middle of the 445 px box; wider ones are
											// zoomed to fit.
											if (image.Size.Width < 440)
											{
												pictureBox1x.SizeMode = PictureBoxSizeMode.CenterImage;
											}
											else
											{
												pictureBox1x.SizeMode = PictureBoxSizeMode.Zoom;
											}
										}
									}
								}
							}
						}
					}
				}
			}
			if (e.Button == MouseButtons.Left && e.Clicks == 2)
			{
				if (serverListView1.Items.Count > 0)
				{
					if (serverListView1.SelectedIndex >= 0)
					{
						int index = serverListView1.IndexFromPoint(e.Location);
						if (index != -1)
						{
							if (index == serverListView1.SelectedIndex)
							{
								if (serverListView1.SelectedItem != null)
								{
									if (serverListView1.SelectedItem.ToString().Length != 0)
									{
										FTPListItem ftplistItem = (FTPListItem)serverListView1.Items[serverListView1.SelectedIndex];
										if (ftplistItem.tipo == FTPListItem.TIPO.FOLDER)
										{
											// "." and ".." pop one segment, and any other folder
											// pushes its name. For example, [site, img] with ".."
											// becomes [site], and FtpNAV then lists "site".
											if (ftplistItem.nome == "." || ftplistItem.nome == "..")
											{
												if (RootIterations.Count > 0)
												{
													RootIterations.RemoveAt(RootIterations.Count - 1);
												}
											}
											else
											{
												RootIterations.Add(ftplistItem.nome);
											}
											FtpNAV();
										}
									}
								}
							}
						}
					}
				}
			}
		}

		/// <summary>
		/// Picks the largest 1024-based unit the value reaches; "##.##" keeps at most two decimals
		/// and drops trailing zeros, so 1536 gives "1.5 KB" and 2359296 gives "2.25 MB". Zero or
		/// negative counts stay "0 Bytes".
		/// </summary>
		private string GetFileSize(double byteCount)
		{
			string result = "0 Bytes";
			if (byteCount >= 1073741824.0)
			{
				result = string.Format("{0:##.##}", byteCount / 1073741824.0) + " GB";
			}
			else
			{
				if (byteCount >= 1048576.0)
				{
					result = string.Format("{0:##.##}", byteCount / 1048576.0) + " MB";
				}
				else
				{
					if (byteCount >= 1024.0)
					{
						result = string.Format("{0:##.##}", byteCount / 1024.0) + " KB";
					}
					else
					{
						if (byteCount > 0.0 && byteCount < 1024.0)
						{
							result = byteCount.ToString() + " Bytes";
						}
					}
				}
			}
			return result;
		}

		/// <summary>
		/// Opens a new FTPClient for each call; rootname is the item's full server path.
		/// </summary>
		public Image ImgSTRM(string rootname)
		{
			FTPClient ftpclient = new FTPClient(server);
			return ftpclient.GetFileIMAGE(rootname, server);
		}

		/// <summary>
		/// Stretches the whole source into width×height without keeping the aspect ratio, and
		/// copies the source's DPI. The TileFlipXY wrap mode keeps edge pixels from blending with
		/// empty space during resampling. The caller owns the returned bitmap.
		/// </summary>
		public static Bitmap ResizeImage(Image image, int width, int height)
		{
			Rectangle destRect = new Rectangle(0, 0, width, height);
			Bitmap bitmap = new Bitmap(width, height);
			bitmap.SetResolution(image.HorizontalResolution, image.VerticalResolution);
			using (Graphics graphics = Graphics.FromImage(bitmap))
			{
				graphics.CompositingMode = CompositingMode.SourceCopy;
				graphics.CompositingQuality = CompositingQuality.HighQuality;
				graphics.InterpolationMode = InterpolationMode.HighQualityBicubic;
				graphics.SmoothingMode = SmoothingMode.HighQuality;
				graphics.PixelOffsetMode = PixelOffsetMode.HighQuality;
				using (ImageAttributes imageAttributes = new ImageAttributes())
				{
					imageAttributes.SetWrapMode(WrapMode.TileFlipXY);
					graphics.DrawImage(image, destRect, 0, 0, image.Width, image.Height, GraphicsUnit.Pixel, imageAttributes);
				}
			}
			return bitmap;
		}

		/// <summary>
		/// Uses the smaller of the two ratios, so both limits hold and the aspect ratio is kept.
		/// For example, 800×600 into 400×400 gives ratios 0.5 and 0.667, so 400×300. Sizes are
		/// truncated, and small images are scaled up.
		/// </summary>
		public static Image ScaleImage(Image image, int maxWidth, int maxHeight)
		{
			double ratioX = (double)maxWidth / image.Width;
			double ratioY = (double)maxHeight / image.Height;
			double ratio = Math.Min(ratioX, ratioY);
			int width = (int)(image.Width * ratio);
			int height = (int)(image.Height * ratio);
			Bitmap bitmap = new Bitmap(width, height);
			using (Graphics graphics = Graphics.FromImage(bitmap))
			{
				graphics.DrawImage(image, 0, 0, width, height);
			}
			return bitmap;
		}

		private void ImageUpload_Load(object sender, EventArgs e)
		{
			serverListView1.Items.Clear();
			// Splitting on backslashes turns, for example, "site\img\page.html" into [site, img].
			string directoryName = Path.GetDirectoryName(weditor.Name);
			string[] segments = directoryName.Split(new char[]
			{
				'\\'
			}, StringSplitOptions.RemoveEmptyEntries);
			RootIterations.AddRange(segments);
			if (server != null)
			{
				FTPClient ftpclient = new FTPClient(server);
				string empty = string.Empty;
				string folder = string.Join("/", RootIterations);
				// With no segments the root is requested as "../".
				if (string.IsNullOrEmpty(folder))
				{
					folder = "../";
				}
				// Only entries classed as folders or images are listed; the out string is not
				// used.
				foreach (FTPListItem ftplistItem in ftpclient.RootDir(out empty, folder))
				{
					ListViewFTP listViewFTP = new ListViewFTP(ftplistItem);
					if (listViewFTP.filetype == ListViewFTP.FilePipe.FOLDER)
					{
						serverListView1.Items.Add(ftplistItem);
					}
					if (listViewFTP.filetype == ListViewFTP.FilePipe.IMAGE)
					{
						serverListView1.Items.Add(ftplistItem);
					}
				}
			}
		}

		/// <summary>
		/// Rebuilds the list for the current RootIterations in the same way as Load, but with no
		/// null check on server.
		/// </summary>
		private void FtpNAV()
		{
			serverListView1.Items.Clear();
			FTPClient ftpclient = new FTPClient(server);
			string empty = string.Empty;
			string folder = string.Join("/", RootIterations);
			if (string.IsNullOrEmpty(folder))
			{
				folder = "../";
			}
			foreach (FTPListItem ftplistItem in ftpclient.RootDir(out empty, folder))
			{
				ListViewFTP listViewFTP = new ListViewFTP(ftplistItem);
				if (listViewFTP.filetype == ListViewFTP.FilePipe.FOLDER)
				{
					serverListView1.Items.Add(ftplistItem);
				}
				if (listViewFTP.filetype == ListViewFTP.FilePipe.IMAGE)
				{
					serverListView1.Items.Add(ftplistItem);
				}
			}
		}

		/// <summary>
		/// Local path chosen in Browse; DoWork reads it on the worker thread, so it should not
		/// change while an upload runs.
		/// </summary>
		private string FiltToUp { get; set; }

		/// <summary>
		/// Server-side name of the last upload started; it is put in the name box once that upload
		/// completes.
		/// </summary>
		private string FiltInop { get; set; }

		private void button1_Click(object sender, EventArgs e)
		{
			OpenFileDialog openFileDialog = new OpenFileDialog();
			openFileDialog.Filter = "Image files (*.jpg, *.jpeg, *.jpe, *.jfif, *.png, *.webp) | *.jpg; *.jpeg; *.jpe; *.jfif; *.png; *.webp";
			if (openFileDialog.ShowDialog() == DialogResult.OK)
			{
				FiltToUp = openFileDialog.FileName;
				Image image = Image.FromFile(FiltToUp);
				// The preview gets a clone so the loaded image can be disposed at the end of this
				// handler. The replaced preview is released first.
				if (pictureBox1x.Image != null) pictureBox1x.Image.Dispose();
				pictureBox1x.Image = (Image)image.Clone();
				if (image.Size.Width < 445)
				{
					pictureBox1x.SizeMode = PictureBoxSizeMode.CenterImage;
				}
				else
				{
					pictureBox1x.SizeMode = PictureBoxSizeMode.Zoom;
				}
				long length = new FileInfo(FiltToUp).Length;
				ImSize.Text = image.Width.ToString() + " x " + image.Height.ToString() + "px " + GetFileSize(length);
				// Upload stays off while an upload still runs; RunWorkerCompleted turns it back on.
				butUpl.Enabled = !backgroundWorker1.IsBusy;
				image.Dispose();
			}
		}

		/// <summary>
		/// Current DateTime ticks as a decimal string, so each upload gets a new name such as
		/// "&lt;ticks&gt;.JPG"; the original extension keeps its case.
		/// </summary>
		private string NewShort
		{
			get
			{
				return string.Format("{0}", DateTime.Now.Ticks);
			}
		}

		private void butUpl_Click(object sender, EventArgs e)
		{
			// FiltToUp is always set here, because butUpl starts disabled and only Browse enables
			// it.
			string extension = Path.GetExtension(FiltToUp);
			string fileName = NewShort + extension;
			// RunWorkerAsync throws if the worker is still busy, so the button stays off until
			// RunWorkerCompleted.
			butUpl.Enabled = false;
			backgroundWorker1.RunWorkerAsync(fileName);
			FiltInop = fileName;
		}

		/// <summary>
		/// Runs off the UI thread. The target folder is RootIterations at the moment the work
		/// starts, and e.Argument is the new file name.
		/// </summary>
		private void backgroundWorker1_DoWork(object sender, DoWorkEventArgs e)
		{
			string folder = string.Join("/", RootIterations);
			FTPClient ftpclient = new FTPClient(server);
			LocalFile file = new LocalFile(FiltToUp);
			ftpclient.UploadFile(file, backgroundWorker1, folder, e.Argument.ToString());
		}

		private void backgroundWorker1_ProgressChanged(object sender, ProgressChangedEventArgs e)
		{
			// ToolStripProgressBar rejects values outside its range (0–100 by default), so
			// reported percentages must stay within it.
			toolStripProgressBar1.Value = e.ProgressPercentage;
		}

		private void backgroundWorker1_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
		{
			toolStripProgressBar1.Value = 0;
			butUpl.Enabled = true;
			// A failed upload shows its error and leaves the box alone, so no name of a file that
			// is not on the server can be inserted.
			toolStripStatusLabel1.Text = e.Error != null ? e.Error.Message : string.Empty;
			if (e.Error != null) return;
			// Relists so the uploaded file shows in the current folder.
			FtpNAV();
			textBox21.Text = FiltInop;
		}

		public string ImageOut { get; set; }

		public string TextOut { get; set; }

		/// <summary>
		/// Does nothing while the name box is empty. ImageOut gets the bare file name, not a server
		/// path.
		/// </summary>
		private void button4_Click(object sender, EventArgs e)
		{
			if (!string.IsNullOrEmpty(textBox21.Text))
			{
				ImageOut = textBox21.Text;
				TextOut = textBox22.Text;
				DialogResult = DialogResult.OK;
				Close();
			}
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			button1 = new System.Windows.Forms.Button();
			butUpl = new System.Windows.Forms.Button();
			button3 = new System.Windows.Forms.Button();
			button4 = new System.Windows.Forms.Button();
			label1 = new System.Windows.Forms.Label();
			ImSize = new System.Windows.Forms.Label();
			pictureBox1x = new System.Windows.Forms.PictureBox();
			statusStrip1 = new System.Windows.Forms.StatusStrip();
			toolStripStatusLabel1 = new System.Windows.Forms.ToolStripStatusLabel();
			toolStripProgressBar1 = new System.Windows.Forms.ToolStripProgressBar();
			backgroundWorker1 = new System.ComponentModel.BackgroundWorker();
			textBox22 = new wEditor.Extended.TextBox2();
			textBox21 = new wEditor.Extended.TextBox2();
			serverListView1 = new ServerListView();
			checkBox1 = new System.Windows.Forms.CheckBox();
			((System.ComponentModel.ISupportInitialize)pictureBox1x).BeginInit();
			statusStrip1.SuspendLayout();
			base.SuspendLayout();
			button1.Location = new System.Drawing.Point(227, 13);
			button1.Name = "button1";
			button1.Size = new System.Drawing.Size(75, 23);
			button1.TabIndex = 46;
			button1.Text = "Browse pc";
			button1.UseVisualStyleBackColor = true;
			button1.Click += new System.EventHandler(button1_Click);
			butUpl.Enabled = false;
			butUpl.Location = new System.Drawing.Point(308, 13);
			butUpl.Name = "butUpl";
			butUpl.Size = new System.Drawing.Size(75, 23);
			butUpl.TabIndex = 47;
			butUpl.Text = "Upload";
			butUpl.UseVisualStyleBackColor = true;
			butUpl.Click += new System.EventHandler(butUpl_Click);
			button3.Location = new System.Drawing.Point(597, 264);
			button3.Name = "button3";
			button3.Size = new System.Drawing.Size(75, 23);
			button3.TabIndex = 48;
			button3.Text = "Upload";
			button3.UseVisualStyleBackColor = true;
			button4.Location = new System.Drawing.Point(597, 293);
			button4.Name = "button4";
			button4.Size = new System.Drawing.Size(75, 23);
			button4.TabIndex = 49;
			button4.Text = "Insert";
			button4.UseVisualStyleBackColor = true;
			button4.Click += new System.EventHandler(button4_Click);
			label1.AutoSize = true;
			label1.Font = new System.Drawing.Font("Microsoft Sans Serif", 10f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
			label1.Location = new System.Drawing.Point(227, 296);
			label1.Name = "label1";
			label1.Size = new System.Drawing.Size(67, 17);
			label1.TabIndex = 51;
			label1.Text = "Alt / Title:";
			ImSize.AutoSize = true;
			ImSize.Location = new System.Drawing.Point(389, 19);
			ImSize.Name = "ImSize";
			ImSize.Size = new System.Drawing.Size(16, 13);
			ImSize.TabIndex = 52;
			ImSize.Text = "...";
			pictureBox1x.BackColor = System.Drawing.SystemColors.ControlDark;
			pictureBox1x.Location = new System.Drawing.Point(227, 42);
			pictureBox1x.Name = "pictureBox1x";
			pictureBox1x.Size = new System.Drawing.Size(445, 216);
			pictureBox1x.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage;
			pictureBox1x.TabIndex = 54;
			pictureBox1x.TabStop = false;
			statusStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[]
			{
				toolStripStatusLabel1,
				toolStripProgressBar1
			});
			statusStrip1.Location = new System.Drawing.Point(0, 331);
			statusStrip1.Name = "statusStrip1";
			statusStrip1.Size = new System.Drawing.Size(682, 22);
			statusStrip1.TabIndex = 55;
			statusStrip1.Text = "statusStrip1";
			toolStripStatusLabel1.Name = "toolStripStatusLabel1";
			toolStripStatusLabel1.Size = new System.Drawing.Size(565, 17);
			toolStripStatusLabel1.Spring = true;
			toolStripProgressBar1.Name = "toolStripProgressBar1";
			toolStripProgressBar1.Size = new System.Drawing.Size(100, 16);
			backgroundWorker1.WorkerReportsProgress = true;
			backgroundWorker1.WorkerSupportsCancellation = true;
			backgroundWorker1.DoWork += new System.ComponentModel.DoWorkEventHandler(backgroundWorker1_DoWork);
			backgroundWorker1.ProgressChanged += new System.ComponentModel.ProgressChangedEventHandler(backgroundWorker1_ProgressChanged);
			backgroundWorker1.RunWorkerCompleted += new System.ComponentModel.RunWorkerCompletedEventHandler(backgroundWorker1_RunWorkerCompleted);
			textBox22.BorderColor = System.Drawing.Color.Black;
			textBox22.Font = new System.Drawing.Font("Microsoft Sans Serif", 10f);
			textBox22.Location = new System.Drawing.Point(300, 293);
			textBox22.Name = "textBox22";
			textBox22.Size = new System.Drawing.Size(283, 23);
			textBox22.TabIndex = 50;
			textBox21.BorderColor = System.Drawing.Color.Black;
			textBox21.Font = new System.Drawing.Font("Microsoft Sans Serif", 10f);
			textBox21.Location = new System.Drawing.Point(227, 264);
			textBox21.Name = "textBox21";
			textBox21.Size = new System.Drawing.Size(356, 23);
			textBox21.TabIndex = 45;
			serverListView1.AllowDrop = true;
			serverListView1.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
			serverListView1.FormattingEnabled = true;
			serverListView1.ItemHeight = 20;
			serverListView1.Location = new System.Drawing.Point(12, 12);
			serverListView1.Name = "serverListView1";
			serverListView1.Size = new System.Drawing.Size(205, 304);
			serverListView1.TabIndex = 43;
			checkBox1.AutoSize = true;
			checkBox1.Enabled = false;
			checkBox1.Location = new System.Drawing.Point(606, 19);
			checkBox1.Name = "checkBox1";
			checkBox1.Size = new System.Drawing.Size(66, 17);
			checkBox1.TabIndex = 56;
			checkBox1.Text = "Optimize";
			checkBox1.UseVisualStyleBackColor = true;
			base.AutoScaleDimensions = new System.Drawing.SizeF(6f, 13f);
			base.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			base.ClientSize = new System.Drawing.Size(682, 353);
			base.Controls.Add(checkBox1);
			base.Controls.Add(statusStrip1);
			base.Controls.Add(pictureBox1x);
			base.Controls.Add(ImSize);
			base.Controls.Add(label1);
			base.Controls.Add(textBox22);
			base.Controls.Add(button4);
			base.Controls.Add(button3);
			base.Controls.Add(butUpl);
			base.Controls.Add(button1);
			base.Controls.Add(textBox21);
			base.Controls.Add(serverListView1);
			base.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
			base.MaximizeBox = false;
			base.MinimizeBox = false;
			base.Name = "ImageUpload";
			base.ShowIcon = false;
			base.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			Text = "  INSERT IMAGE";
			base.Load += new System.EventHandler(ImageUpload_Load);
			((System.ComponentModel.ISupportInitialize)pictureBox1x).EndInit();
			statusStrip1.ResumeLayout(false);
			statusStrip1.PerformLayout();
			base.ResumeLayout(false);
			base.PerformLayout();
		}

		/// <summary>
		/// The current server folder as a list of segments, joined with "/" for listing and
		/// uploading; navigation, Load and DoWork all share it.
		/// </summary>
		private List<string> RootIterations = new List<string>();

		private IContainer components = null;

		private ServerListView serverListView1;

		private TextBox2 textBox21;

		private Button button1;

		private Button butUpl;

		private Button button3;

		private Button button4;

		private TextBox2 textBox22;

		private Label label1;

		private Label ImSize;

		private PictureBox pictureBox1x;

		private StatusStrip statusStrip1;

		private ToolStripStatusLabel toolStripStatusLabel1;

		private ToolStripProgressBar toolStripProgressBar1;

		private BackgroundWorker backgroundWorker1;

		private CheckBox checkBox1;
	}
}
