/*
 * Runs the FTP and web-page features of Form1 against real local servers. FtpServers starts a
 * python FTP server and an HTTP server on free loopback ports. xUnit builds one FtpServers for the
 * whole FtpTests class, shares it between the tests and disposes it after the last one. Before
 * each test, the FtpTests constructor resets the UI helper, deletes the stored server list and
 * refills the FTP folder with the same small tree. A test then stores a server with Save and opens
 * it with Connect. Wait pumps messages until the form's worker and queue are idle, and the served
 * folder is checked on disk.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using System.Windows.Forms;
using wEditor.Extended;
using Xunit;

namespace wEditor.Tests
{
    /// <summary>
    /// An FTP server (Debian's python3-pyftpdlib) and a web server (python's http.server) on
    /// 127.0.0.1, each on a free port and serving a temporary folder, stopped after the tests.
    /// </summary>
    public sealed class FtpServers : IDisposable
    {
        /// <summary>
        /// These are passed to pyftpdlib's -u and -P. Being const, Pass can be used as an attribute
        /// argument in InlineData and as Save's default value.
        /// </summary>
        public const string User = "weditor", Pass = "weditor";
        /// <summary>
        /// Root is served over FTP and Web over HTTP. Both sit under the temporary wEditorFtp
        /// folder, which the tests also use for local files.
        /// </summary>
        public readonly string Root = Path.Combine(Path.GetTempPath(), "wEditorFtp", "root");
        public readonly string Web = Path.Combine(Path.GetTempPath(), "wEditorFtp", "web");
        public readonly int Port, HttpPort;
        /// <summary>
        /// Kept in start order, so servers[0] is always the FTP server. Pause relies on that.
        /// </summary>
        private readonly List<Process> servers = new List<Process>();

        public FtpServers()
        {
            Directory.CreateDirectory(Root);
            Directory.CreateDirectory(Web);
            Port = FreePort();
            HttpPort = FreePort();
            // -w gives write access, which the upload, make, rename and delete tests need. -d
            // serves Root as the login folder.
            Start("-m pyftpdlib -i 127.0.0.1 -p " + Port + " -u " + User + " -P " + Pass + " -w -d \"" + Root + "\"", Port);
            Start("-m http.server " + HttpPort + " --bind 127.0.0.1 --directory \"" + Web + "\"", HttpPort);
        }

        public static int FreePort()
        {
            // Binding port 0 lets the system pick a free loopback port. The port is read and the
            // listener stopped, so a server can take the port.
            TcpListener listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            int port = ((IPEndPoint)listener.LocalEndpoint).Port;
            listener.Stop();
            return port;
        }

        /// <summary> The Debian python, which holds python3-pyftpdlib. </summary>
        private void Start(string args, int port)
        {
            // UseShellExecute must be false for redirection. Both output streams are read
            // asynchronously, so a full pipe cannot stall the server.
            Process server = Process.Start(new ProcessStartInfo("/usr/bin/python3", args) { UseShellExecute = false, RedirectStandardError = true, RedirectStandardOutput = true });
            server.ErrorDataReceived += (s, e) => { };
            server.BeginErrorReadLine();
            server.BeginOutputReadLine();
            servers.Add(server);
            // Tries to connect up to 100 times, 100 ms apart, which gives about ten seconds. The
            // using closes each probe connection at once; if no attempt succeeds, the exception
            // reports the arguments.
            for (int i = 0; i < 100; i++)
            {
                try
                {
                    using (new TcpClient("127.0.0.1", port)) return;
                }
                catch (SocketException)
                {
                    Thread.Sleep(100);
                }
            }
            throw new InvalidOperationException("server did not start: " + args);
        }

        /// <summary> Empties the served folder and fills it with the given files ("dir/" = folder). </summary>
        public void Fill(params string[] files)
        {
            // Deletes everything under Root, recursing into folders, so every test starts from the
            // same tree.
            foreach (string entry in Directory.GetFileSystemEntries(Root))
            {
                if (Directory.Exists(entry)) Directory.Delete(entry, true); else File.Delete(entry);
            }
            foreach (string file in files)
            {
                string path = Path.Combine(Root, file);
                // WriteAllText does not create folders, so a "dir/" entry must come before the
                // files inside it, as "site/" does before "site/page.html". Each file holds "text
                // of " plus its relative path, which later assertions compare against.
                if (file.EndsWith("/")) Directory.CreateDirectory(path);
                else File.WriteAllText(path, "text of " + file);
            }
        }

        /// <summary> Stops or continues the FTP server, so that an upload waits meanwhile. </summary>
        public void Pause(bool stop)
        {
            // The kill command sends SIGSTOP or SIGCONT. A stopped server keeps its connections
            // open but answers nothing. Waiting for the kill command to exit makes sure the signal
            // was sent before the call returns.
            Process.Start("kill", (stop ? "-STOP " : "-CONT ") + servers[0].Id).WaitForExit();
        }

        public void Dispose()
        {
            foreach (Process server in servers)
            {
                // Waiting for exit frees the ports and the served folders before the run goes on.
                server.Kill();
                server.WaitForExit();
            }
        }
    }

    /// <summary> The FTP jobs, run through Form1 against the servers of FtpServers. </summary>
    public class FtpTests : IClassFixture<FtpServers>
    {
        private readonly FtpServers ftp;

        /// <summary>
        /// The shared fixture is injected into every test's instance. Deleting the stored servers
        /// leaves only what the test itself saves.
        /// </summary>
        public FtpTests(FtpServers servers)
        {
            ftp = servers;
            Ui.Reset();
            File.Delete(ServerInformation.Instance().FileName);
            ftp.Fill("index.html", "style.css", "site/", "site/page.html");
        }

        /// <summary>
        /// A port of 0 means the fixture's FTP port. Other values and passwords let a test store a
        /// server that will fail.
        /// </summary>
        private void Save(string pass = FtpServers.Pass, int port = 0)
        {
            new IFtpServer("127.0.0.1", port == 0 ? ftp.Port : port, FtpServers.User, pass).Save();
        }

        /// <summary>
        /// Starts a form with no file and clicks the first stored server. This relies on the list
        /// holding what Save wrote, then waits for the connection and the first listing.
        /// </summary>
        private static Form1 Connect()
        {
            Form1 form = Ui.Start();
            form.Size = new Size(1280, 900);
            Get<ToolStripDropDownButton>(form, "ServerList").DropDownItems[0].PerformClick();
            Wait(form);
            return form;
        }

        private static T Get<T>(object owner, string name)
        {
            return Ui.Get<T>(owner, name);
        }

        /// <summary>
        /// Pumps up to 2000 times while WebWorker is busy or WorkQueue still holds jobs. The last
        /// Pump lets completion handlers run, because they are posted back to the message loop
        /// after the worker finishes.
        /// </summary>
        public static void Wait(Form1 form)
        {
            BackgroundWorker worker = Get<BackgroundWorker>(form, "WebWorker");
            System.Collections.ICollection queue = Get<System.Collections.ICollection>(form, "WorkQueue");
            for (int i = 0; i < 2000 && (worker.IsBusy || queue.Count > 0); i++) Ui.Pump();
            Ui.Pump();
        }

        private static string Listing(Form1 form)
        {
            // Folders come before files, as in "site index.html style.css".
            return string.Join(" ", Get<ListBox>(form, "listServer").Items.Cast<object>());
        }

        /// <summary> Clicks an entry of a list box (2 clicks = double click, Right = menu). </summary>
        private static void ClickEntry(Form1 form, string list, string handler, string name, MouseButtons button, int clicks)
        {
            ListBox box = Get<ListBox>(form, list);
            // LocalFile items are matched by DISPLAY and server items by ToString. The click goes
            // 5 pixels inside the item's rectangle.
            int index = box.Items.Cast<object>().Select(i => i is LocalFile ? ((LocalFile)i).DISPLAY : i.ToString()).ToList().IndexOf(name);
            Rectangle rect = box.GetItemRectangle(index);
            MouseEventArgs args = new MouseEventArgs(button, clicks, rect.X + 5, rect.Y + 5, 0);
            // An empty handler name calls the list box's own protected OnMouseDown, so every
            // MouseDown subscriber on it runs. Otherwise the form's named handler is called
            // directly.
            if (handler == "") box.GetType().GetMethod("OnMouseDown", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).Invoke(box, new object[] { args });
            else Ui.Call(form, handler, box, args);
            Wait(form);
        }

        private static void Answer(string text)
        {
            // The answer is queued for the next dialog. It must be set before the click that opens
            // the modal question.
            Ui.OnDialog(d =>
            {
                d.Controls.OfType<TextBox>().First().Text = text;
                Ui.Press(d, "OK");
            });
        }

        [Fact]
        public void AddServerChecksSavesListsAndDeletes()
        {
            Form1 form = Ui.Start();
            Ui.OnDialog(d =>
            {
                d.Controls["host"].Text = "127.0.0.1";
                // An unused port fails with "Unable to connect". The right port with a wrong
                // password gets reply 530 and keeps OkAddFtp disabled. Only a successful check
                // enables it.
                d.Controls["port"].Text = FtpServers.FreePort().ToString();
                d.Controls["username"].Text = FtpServers.User;
                d.Controls["password"].Text = "wrong";
                Ui.Press(d, "Check");
                Assert.Contains("Unable to connect", d.Controls["ResponseT"].Text);
                d.Controls["port"].Text = ftp.Port.ToString();
                Ui.Press(d, "Check");
                Assert.Contains("530", d.Controls["ResponseT"].Text);
                Assert.False(d.Controls["OkAddFtp"].Enabled);
                d.Controls["password"].Text = FtpServers.Pass;
                Ui.Press(d, "Check");
                Assert.True(d.Controls["OkAddFtp"].Enabled);
                Ui.Press(d, "Add");
            });
            Ui.Click(form, "ftpServAdd");
            ToolStripDropDownButton servers = Get<ToolStripDropDownButton>(form, "ServerList");
            // After Add, the drop-down holds exactly one entry, named by the host.
            Assert.Equal("127.0.0.1", servers.DropDownItems.Cast<ToolStripItem>().Single().Text);

            servers.DropDownItems[0].PerformClick();
            Wait(form);
            Assert.Equal("site index.html style.css", Listing(form));
            Assert.True(Get<ToolStripItem>(form, "MakeFolderBTN").Enabled);

            // The same button opens the saved-server list. Deleting its only entry and closing
            // leaves the drop-down empty.
            Ui.OnDialog(d =>
            {
                ListView saved = (ListView)d.Controls["listView1"];
                saved.Items[0].Selected = true;
                Ui.Press(d, "Delete");
                Assert.Empty(saved.Items);
                d.Close();
            });
            Ui.Click(form, "ftpServAdd");
            Assert.Empty(servers.DropDownItems);
            form.Close();
        }

        [Fact]
        public void BrowseFoldersReloadAndQuit()
        {
            Save();
            Form1 form = Connect();
            // A double click on a folder enters it, and ".." is listed first.
            ClickEntry(form, "listServer", "ListServer_MouseDown1", "site", MouseButtons.Left, 2);
            Assert.Equal(".. page.html", Listing(form));
            File.WriteAllText(Path.Combine(ftp.Root, "site", "new.css"), "");
            // The new file appears only after F5 reloads the folder.
            Ui.Call(form, "ListServer_KeyDown", null, new KeyEventArgs(Keys.F5));
            Wait(form);
            Assert.Equal(".. new.css page.html", Listing(form));
            ClickEntry(form, "listServer", "ListServer_MouseDown1", "..", MouseButtons.Left, 2);
            Assert.Equal("site index.html style.css", Listing(form));
            // The folder is deleted on the server while the list still shows it. Entering the
            // stale entry gives reply 550 in the notes, and F5 then drops it from the list.
            Directory.Delete(Path.Combine(ftp.Root, "site"), true);
            ClickEntry(form, "listServer", "ListServer_MouseDown1", "site", MouseButtons.Left, 2);
            Assert.Contains("550", Tool.Notes(form));
            Ui.Call(form, "ListServer_KeyDown", null, new KeyEventArgs(Keys.F5));
            Wait(form);
            Assert.Equal("index.html style.css", Listing(form));

            // StopWorker disconnects: the listing is emptied, client is set to null and folder
            // creation is disabled.
            Ui.Click(form, "StopWorker");
            Assert.Empty(Get<ListBox>(form, "listServer").Items);
            Assert.Null(Get<FTPClient>(form, "client"));
            Assert.False(Get<ToolStripItem>(form, "MakeFolderBTN").Enabled);
            form.Close();
        }

        [Fact]
        public void StopTaskCancelsAnUpload()
        {
            string big = Path.Combine(Path.GetTempPath(), "wEditorFtp", "big.bin");
            // 64 << 20 bytes is 64 MiB of zeros, large enough that the upload is still running
            // when BGWorkerENAB cancels it.
            File.WriteAllBytes(big, new byte[64 << 20]);
            Save();
            Form1 form = Connect();
            Ui.OnDialog(d => Ui.ChooseFile(d, big, "Open"));
            Get<ToolStripItem>(form, "toolSUpload").PerformClick();
            Get<ToolStripItem>(form, "BGWorkerENAB").PerformClick();
            Wait(form);
            Assert.Equal("Task stopped", Get<ToolStripItem>(form, "textStatusFTP2").Text);
            // The file may be missing or partly written, but never complete.
            Assert.True(!File.Exists(Path.Combine(ftp.Root, "big.bin")) || new FileInfo(Path.Combine(ftp.Root, "big.bin")).Length < big.Length);
            Assert.True(Get<ToolStripItem>(form, "toolSUpload").Enabled);
            form.Close();
            File.Delete(big);
        }

        [Fact]
        public void ServerMenuEditsMakesRenamesDeletesAndDownloads()
        {
            Save();
            Form1 form = Connect();
            // A right click on an entry shows ServerMenuStrip. The menu is closed, and its items
            // are then clicked directly.
            ClickEntry(form, "listServer", "ListServer_MouseDown1", "index.html", MouseButtons.Right, 1);
            Assert.True(Get<ContextMenuStrip>(form, "ServerMenuStrip").Visible);
            Get<ContextMenuStrip>(form, "ServerMenuStrip").Close();
            Ui.Click(form, "xeditToolStripMenuItem1");
            Wait(form);
            TsFile tab = Ui.Current(form);
            // Editing opens the remote file in a tab in REMOTE mode. DiskSave then writes it back
            // over FTP and marks the tab saved.
            Assert.Equal(TsFile.eFileMode.REMOTE, tab.Filemode);
            Assert.Equal("text of index.html", tab.Editor.Text);
            tab.Editor.Text = "<p>changed</p>";
            Ui.Click(form, "DiskSave");
            Wait(form);
            Assert.Equal("<p>changed</p>", File.ReadAllText(Path.Combine(ftp.Root, "index.html")));
            Assert.True(tab.Saved);

            // Each Answer names the folder or file that the next make action creates.
            Answer("img");
            Ui.Click(form, "xmakeFolderToolStripMenuItem");
            Wait(form);
            Answer("about.html");
            Ui.Click(form, "xmakeFileToolStripMenuItem");
            Wait(form);
            Assert.True(Directory.Exists(Path.Combine(ftp.Root, "img")));
            Assert.Equal("", File.ReadAllText(Path.Combine(ftp.Root, "about.html")));

            ClickEntry(form, "listServer", "ListServer_MouseDown1", "style.css", MouseButtons.Left, 1);
            Answer("main.css");
            Ui.Click(form, "xrenameToolStripMenuItem");
            Wait(form);
            // After the rename, folders are listed first, then files, each in name order.
            Assert.Equal("img site about.html index.html main.css", Listing(form));

            ClickEntry(form, "listServer", "ListServer_MouseDown1", "main.css", MouseButtons.Left, 1);
            // The delete action asks for confirmation, which the queued handler answers with Yes.
            Ui.OnDialog(d => Ui.Press(d, "Yes"));
            Ui.Click(form, "xdeleteToolStripMenuItem");
            Wait(form);
            Assert.False(File.Exists(Path.Combine(ftp.Root, "main.css")));

            string target = Path.Combine(Path.GetTempPath(), "wEditorFtp", "download");
            if (Directory.Exists(target)) Directory.Delete(target, true);
            Directory.CreateDirectory(target);
            // The folder dialog is preset, so pressing OK downloads the selected "site" folder
            // with its contents into target.
            Get<FolderBrowserDialog>(form, "folderBrowserDialog1").SelectedPath = target;
            ClickEntry(form, "listServer", "ListServer_MouseDown1", "site", MouseButtons.Left, 1);
            Ui.OnDialog(d => Ui.Press(d, "OK"));
            Ui.Click(form, "xdownloadToolStripMenuItem");
            Wait(form);
            Assert.Equal("text of site/page.html", File.ReadAllText(Path.Combine(target, "site", "page.html")));
            foreach (TsFile open in Ui.Tabs(form)) open.Saved = true;
            form.Close();
        }

        [Fact]
        public void UploadAndPutOnServerReportProgress()
        {
            string local = Ui.TempFile("upload.js", "var a = 1;");
            Save();
            Form1 form = Connect();
            List<int> progress = new List<int>();
            // The handler is attached after Connect, so only the upload's progress is recorded,
            // and its last report is 100.
            Get<BackgroundWorker>(form, "WebWorker").ProgressChanged += (s, e) => progress.Add(e.ProgressPercentage);
            Ui.OnDialog(d => Ui.ChooseFile(d, local, "Open"));
            Ui.Click(form, "toolSUpload");
            Wait(form);
            Assert.Equal("var a = 1;", File.ReadAllText(Path.Combine(ftp.Root, "upload.js")));
            Assert.Equal(100, progress.Last());

            Ui.Click(form, "NewFile");
            Ui.Current(form).Editor.Text = "<h1>new</h1>";
            // While connected, Save As on a new tab writes it to the server under its default
            // name, and the listing shows it.
            Ui.Click(form, "SaveAS");
            Wait(form);
            Assert.Equal("<h1>new</h1>", File.ReadAllText(Path.Combine(ftp.Root, "New document.html")));
            Assert.Contains("New document.html", Listing(form));
            foreach (TsFile open in Ui.Tabs(form)) open.Saved = true;
            form.Close();
        }

        [Fact]
        public void LocalPaneBrowsesUploadsEditsAndSetsTheFavourite()
        {
            string home = Path.Combine(Path.GetTempPath(), "wEditorFtp", "local");
            Directory.CreateDirectory(Path.Combine(home, "pages", "img"));
            File.WriteAllText(Path.Combine(home, "pages", "local.html"), "<b>local</b>");
            // The projects folder is the local pane's starting folder. Double-clicking "pages"
            // makes it the pane's CurrentRoot.
            Settings.Default.projectsfolder = home;
            Save();
            Form1 form = Connect();
            ClickEntry(form, "fileView", "", "pages", MouseButtons.Left, 2);
            Assert.Equal(Path.Combine(home, "pages"), Get<ListBox>(form, "fileView").GetType().GetProperty("CurrentRoot").GetValue(Get<ListBox>(form, "fileView")));

            // A right click on a local file enables its upload item. The upload lands in the
            // server folder being shown, here the root.
            ClickEntry(form, "fileView", "FileView_MouseDown", "local.html", MouseButtons.Right, 1);
            Assert.True(Get<ToolStripItem>(form, "uploadToolStripMenuItem").Enabled);
            Get<ContextMenuStrip>(form, "FileContextMenuStrip").Close();
            Ui.Click(form, "uploadToolStripMenuItem");
            Wait(form);
            Assert.Equal("<b>local</b>", File.ReadAllText(Path.Combine(ftp.Root, "local.html")));
            // Editing opens the local file itself in a tab.
            Ui.Click(form, "editToolStripMenuItem");
            Assert.Equal(Path.Combine(home, "pages", "local.html"), Ui.Current(form).FileName);

            ClickEntry(form, "fileView", "FileView_MouseDown", "img", MouseButtons.Right, 1);
            Get<ContextMenuStrip>(form, "FileContextMenuStrip").Close();
            // Setting a folder as favourite stores its full path back into projectsfolder.
            Ui.Click(form, "setAsFavoriteToolStripMenuItem");
            Assert.Equal(Path.Combine(home, "pages", "img"), Settings.Default.projectsfolder);
            form.Close();
        }

        [Fact]
        public void InsertImageBrowsesPreviewsUploadsAndInsertsTheTag()
        {
            // The server gets a 3×2 PNG in "site" and the local disk a 5×4 one, so the preview
            // size shows which image was read.
            using (Bitmap bitmap = new Bitmap(3, 2)) bitmap.Save(Path.Combine(ftp.Root, "site", "logo.png"), ImageFormat.Png);
            string local = Path.Combine(Path.GetTempPath(), "wEditorFtp", "photo.png");
            using (Bitmap bitmap = new Bitmap(5, 4)) bitmap.Save(local, ImageFormat.Png);
            Save();
            Form1 form = Connect();
            ClickEntry(form, "listServer", "ListServer_MouseDown1", "site", MouseButtons.Left, 2);
            ClickEntry(form, "listServer", "ListServer_MouseDown1", "page.html", MouseButtons.Left, 2);
            string preview = null, uploaded = null, failed = null;
            // The dialog opens from textImage and this handler runs inside it. The server list
            // there shows ".." and logo.png but not page.html. Selecting logo.png puts its size in
            // ImSize.
            Ui.OnDialog(d =>
            {
                ListBox list = Get<ListBox>(d, "serverListView1");
                Assert.Equal(".. logo.png", string.Join(" ", list.Items.Cast<object>()));
                list.SelectedIndex = 1;
                Rectangle rect = list.GetItemRectangle(1);
                typeof(ImageUpload).GetMethod("ServerListView1_MouseDown", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance)
                    .Invoke(d, new object[] { list, new MouseEventArgs(MouseButtons.Left, 1, rect.X + 5, rect.Y + 5, 0) });
                preview = Get<Label>(d, "ImSize").Text;
                Ui.OnDialog(open => Ui.ChooseFile(open, local, "Open"));
                Get<Button>(d, "button1").PerformClick();
                Action<bool> upload = browse =>
                {
                    // Stopping the server keeps the first butUpl's worker busy, so the second
                    // press, after choosing the file again when browse is true, happens during a
                    // running upload.
                    ftp.Pause(true);
                    try
                    {
                        Get<Button>(d, "butUpl").PerformClick();
                        if (browse)
                        {
                            Ui.OnDialog(open => Ui.ChooseFile(open, local, "Open"));
                            Get<Button>(d, "button1").PerformClick();
                        }
                        Get<Button>(d, "butUpl").PerformClick();
                    }
                    finally
                    {
                        // The other FTP tests share the server.
                        ftp.Pause(false);
                    }
                    // Pumps up to 500 times while the dialog's worker is busy, then once more so
                    // its completion handler runs.
                    for (int i = 0; i < 500 && Get<BackgroundWorker>(d, "backgroundWorker1").IsBusy; i++) Ui.Pump();
                    Ui.Pump();
                };
                upload(true);
                uploaded = Get<Control>(d, "textBox21").Text;
                File.Delete(local);
                // With the local file deleted, the second upload cannot send it. textBox21 keeps
                // the name from the earlier upload, which the assertion on failed checks.
                upload(false);
                failed = Get<Control>(d, "textBox21").Text;
                Get<Control>(d, "textBox22").Text = "a photo";
                // Insert closes the dialog, and textImage then returns, so the assertions below
                // run after the tag is inserted.
                Ui.Press(d, "Insert");
            });
            Ui.Click(form, "textImage");
            Assert.StartsWith("3 x 2px", preview);
            // The uploaded name refers to the "site" folder that was open on the server.
            Assert.True(File.Exists(Path.Combine(ftp.Root, "site", uploaded)));
            Assert.Equal(uploaded, failed);
            Assert.Contains("src=\"" + uploaded + "\" alt=\"a photo\"", Ui.Current(form).Editor.Text);
            foreach (TsFile open in Ui.Tabs(form)) open.Saved = true;
            form.Close();
        }

        [Fact]
        public void GetWebpageOpensThePageInATab()
        {
            File.WriteAllText(Path.Combine(ftp.Web, "page.html"), "<title>served</title>");
            Form1 form = Ui.Start();
            // The URL points at page.html, which the HTTP server serves from Web.
            Answer("http://127.0.0.1:" + ftp.HttpPort + "/page.html");
            Ui.Click(form, "grapCodeFromIN");
            Wait(form);
            TsFile tab = Ui.Current(form);
            Assert.Equal("<title>served</title>", tab.Editor.Text);
            // The fetched page opens in a new tab in WEB mode.
            Assert.Equal(TsFile.eFileMode.WEB, tab.Filemode);
            form.Close();
        }

        [Theory]
        [InlineData("wrong", 0, "530")]
        [InlineData(FtpServers.Pass, -1, "Unable to connect")]
        public void AFailedConnectionIsReportedAndTheProgramStaysUsable(string pass, int port, string message)
        {
            // A port of -1 is replaced by an unused free port. Otherwise 0 keeps the fixture's
            // port, so the failing row has the right port but a wrong password.
            Save(pass, port == -1 ? FtpServers.FreePort() : 0);
            Form1 form = Connect();
            // The failure is the first notification. It leaves client null and upload disabled,
            // while the server list stays usable.
            Assert.Contains(message, Get<ListBox>(form, "notifyList").Items[0].ToString());
            Assert.Null(Get<FTPClient>(form, "client"));
            Assert.True(Get<ToolStripItem>(form, "ServerList").Enabled);
            Assert.False(Get<ToolStripItem>(form, "toolSUpload").Enabled);
            // ReloadServers rebuilds the drop-down from the store. Picking an entry again connects
            // and lists the root, so the failed attempt does not block a new connection.
            Save();
            Ui.Call(form, "ReloadServers");
            Get<ToolStripDropDownButton>(form, "ServerList").DropDownItems[0].PerformClick();
            Wait(form);
            Assert.Equal("site index.html style.css", Listing(form));
            form.Close();
        }
    }
}
