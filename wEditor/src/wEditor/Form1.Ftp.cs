/*
 * Runs the FTP panel and its background jobs. Saved servers fill a menu, and picking one creates
 * `client` and lists the root. Every remote action, and the Get Webpage download, goes through
 * RunWork, which either starts WebWorker at once or queues the job. WebWorker_DoWork runs the job
 * selected by `workmode` and wraps its outcome in a WorkerKommand. WebWorker_RunWorkerCompleted
 * then acts on the result's type and starts the next queued job. `RootIterations` holds the
 * current remote path for all of these methods, and ListedFolder keeps a copy of it so a failed
 * folder listing can be undone.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Net.Http;
using System.Windows.Forms;
using wEditor.Extended;
using wEditor.Properties;

namespace wEditor
{
    /// <summary>
    /// The FTP panel: saved servers, the remote folder list and its menu, the jobs WebWorker runs
    /// for them (and for Get Webpage), and the local file pane under the list.
    /// </summary>
    public partial class Form1 : Form
    {
        /// <summary>
        /// Jobs requested while WebWorker is busy wait here in order. RunWorkerCompleted starts one
        /// of them each time a job ends, and StopWorker_Click empties the queue.
        /// </summary>
        private readonly Queue<WorkerKommand> WorkQueue = new Queue<WorkerKommand>();
        /// <summary>
        /// A copy of RootIterations taken just before OpenRemote changes it. If the LISTFOLDER job
        /// fails, RunWorkerCompleted puts this copy back.
        /// </summary>
        private List<string> ListedFolder;

        /// <summary>
        /// Fills "Connect to FTP" with the saved servers.
        /// </summary>
        private void ReloadServers()
        {
            ServerInformation info = ServerInformation.Instance();
            // The store is read again on every call, so a server just added through AddFTP shows
            // up in the menu.
            info.Load();
            ServerList.DropDownItems.Clear();
            foreach (IFtpServer server in info.svrDictionary.Values)
            {
                ToolStripMenuItem item = new ToolStripMenuItem(server.Host, Resources.ftpserver) { Tag = server };
                // The server is read from the clicked item's Tag, so each menu entry connects to
                // its own server.
                item.Click += (s, e) => Connect((IFtpServer)((ToolStripItem)s).Tag);
                ServerList.DropDownItems.Add(item);
            }
        }

        private void Connect(IFtpServer server)
        {
            client = new FTPClient(server);
            // The path is reset before listing. LISTROOT falls into DoWork's default branch, which
            // lists RemoteFolder(); after the reset that is "", the root.
            RootIterations.Clear();
            StopWorker.Enabled = true;
            RunWork(DOWORK.LISTROOT, "../");
        }

        /// <summary>
        /// The current remote folder, from the root ("" is the root).
        /// </summary>
        private string RemoteFolder()
        {
            // For example, RootIterations ["www", "img"] gives "www/img", and an empty list gives
            // "" (the root).
            return string.Join("/", RootIterations);
        }

        /// <summary>
        /// Starts a job on WebWorker, or queues it while another one runs.
        /// </summary>
        private void RunWork(DOWORK mode, object arg)
        {
            // A job asked for while another runs is queued and started later from
            // RunWorkerCompleted. workmode must be set before RunWorkerAsync because DoWork reads
            // it to choose the job.
            if (WebWorker.IsBusy)
            {
                WorkDelay(mode, arg);
                return;
            }
            workmode = mode;
            BGWorkerENAB.Enabled = true;
            listServer.Enabled = false;
            WebWorker.RunWorkerAsync(arg);
        }

        private void WorkDelay(DOWORK mode, object arg)
        {
            WorkQueue.Enqueue(new WorkerKommand(mode, arg));
        }

        private void FtpServAdd_Click(object sender, EventArgs e)
        {
            using (AddFTP add = new AddFTP())
                add.ShowDialog(this);
            ReloadServers();
        }

        private void StopWorker_Click(object sender, EventArgs e)
        {
            // The queue is emptied first, so the cancelled job's completion has nothing to start.
            // CancelAsync only raises CancellationPending; DoWork checks that flag between
            // uploaded files and when it sets e.Cancel.
            WorkQueue.Clear();
            if (WebWorker.IsBusy) WebWorker.CancelAsync();
            client = null;
            ServerSelected = null;
            RootIterations.Clear();
            listServer.Items.Clear();
            StopWorker.Enabled = false;
            MakeFolderBTN.Enabled = MakeFileBTN.Enabled = toolSUpload.Enabled = false;
            textStatusFTP2.Text = "...";
        }

        private void ToolStripButton1_Click(object sender, EventArgs e)
        {
            // Only the running job is cancelled. Queued jobs remain and the next one starts once
            // this one ends.
            WebWorker.CancelAsync();
        }

        private void WebWorker_DoWork(object sender, DoWorkEventArgs e)
        {
            BackgroundWorker worker = (BackgroundWorker)sender;
            // The mode is read once, at the start. RunWork cannot change it while this job runs,
            // because new requests only queue.
            DOWORK mode = workmode;
            object result = null;
            // This is null for every job whose argument is not an FTPListItem.
            FTPListItem item = e.Argument as FTPListItem;
            switch (mode)
            {
                // The argument is a URL string. The page text is fetched synchronously on the
                // worker thread and paired with the URL, which RunWorkerCompleted turns into a WEB
                // tab.
                case DOWORK.OPENREMOTEFILE:
                    using (HttpClient http = new HttpClient())
                        result = new KeyValuePair<string, string>((string)e.Argument, http.GetStringAsync((string)e.Argument).GetAwaiter().GetResult());
                    break;
                case DOWORK.OPENFILE:
                case DOWORK.OPENIFILE:
                    // The pair of entry and text is what makes RunWorkerCompleted open a remote
                    // tab.
                    result = new KeyValuePair<FTPListItem, string>(item, client.DownloadText(item.rootnome));
                    break;
                case DOWORK.SAVEFILE:
                    KeyValuePair<TsFile, string> tab = (KeyValuePair<TsFile, string>)e.Argument;
                    // The upload goes through a new FTPClient built from the tab's own server, not
                    // the panel's connection. The text was read on the UI thread in SaveRemote, so
                    // the worker never touches the editor.
                    new FTPClient(tab.Key.RemoteFile.Server).UploadFile(new LocalFile { CONTENT = tab.Value }, worker, "", tab.Key.RemoteFile.Name);
                    result = tab.Key;
                    break;
                case DOWORK.DOWNLOADFILE:
                    KeyValuePair<FTPListItem, string> download = (KeyValuePair<FTPListItem, string>)e.Argument;
                    client.DownloadFile(download.Key, download.Value, worker);
                    // A string result makes RunWorkerCompleted report "Downloaded to" with this
                    // folder.
                    result = download.Value;
                    break;
                case DOWORK.NOTHING:
                    break;
                default:
                    // The jobs that change the current folder each run one of these ifs and then
                    // fall through to the relisting. LISTROOT, LISTFOLDER and RELOADFOLDER match
                    // no if and only list.
                    if (mode == DOWORK.MAKEFOLDER) client.MakeFolder(FTPClient.Combine(RemoteFolder(), (string)e.Argument));
                    if (mode == DOWORK.MAKEFILE) client.UploadFile(new LocalFile { CONTENT = "" }, worker, RemoteFolder(), (string)e.Argument);
                    if (mode == DOWORK.SAVEANDREOPEN) client.UploadFile((LocalFile)e.Argument, worker, RemoteFolder(), ((LocalFile)e.Argument).TONAME);
                    if (mode == DOWORK.DELETEFILE) client.Delete(item);
                    if (mode == DOWORK.RENAMEFILE) client.Rename(((KeyValuePair<FTPListItem, string>)e.Argument).Key, ((KeyValuePair<FTPListItem, string>)e.Argument).Value);
                    if (mode == DOWORK.UPLOADFILE)
                    {
                        // The argument is an array of local paths, each uploaded under its file
                        // name. Cancellation is checked before each file, so a stop takes effect
                        // between files.
                        foreach (string path in (string[])e.Argument)
                        {
                            if (worker.CancellationPending) break;
                            client.UploadFile(new LocalFile(path, Path.GetFileName(path)), worker, RemoteFolder(), Path.GetFileName(path));
                        }
                    }
                    // Every other job ends by listing the current folder again.
                    result = client.RootDir(out ServerMessage, RemoteFolder());
                    break;
            }
            // When this is true, RunWorkerCompleted takes the cancelled branch and never reads
            // Result, since Result throws for a cancelled run.
            e.Cancel = worker.CancellationPending;
            // RunWorkerCompleted chooses what to do by the runtime type of the result, not by the
            // mode.
            e.Result = new WorkerKommand(mode, result);
        }

        private void WebWorker_ProgressChanged(object sender, ProgressChangedEventArgs e)
        {
            // The percentage is clamped to 0–100, the default progress bar range, because a Value
            // outside the range would throw.
            FTPProgressBar.Value = toolStripProgressBar1.Value = Math.Max(0, Math.Min(100, e.ProgressPercentage));
            ProgLab.Text = e.UserState + " " + e.ProgressPercentage + "%";
        }

        /// <summary>
        /// Shows what a job gave: a listing, a downloaded file or page in a new tab, a saved tab.
        /// A failure is reported and leaves the program as it was; a failed connection is closed.
        /// Then the next queued job starts.
        /// </summary>
        private void WebWorker_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            Cursor.Current = Cursors.Default;
            FTPProgressBar.Value = toolStripProgressBar1.Value = 0;
            ProgLab.Text = "...";
            if (e.Error != null)
            {
                // workmode is still the failed job's mode, because the next job only starts below.
                // A failed root listing closes the connection, and a failed folder listing
                // restores the path saved by OpenRemote.
                if (workmode == DOWORK.LISTROOT) StopWorker_Click(sender, e);
                if (workmode == DOWORK.LISTFOLDER) RootIterations = ListedFolder;
                textStatusFTP2.Text = e.Error.Message;
                ADD2NOT(e.Error.Message, Notify.DANGER);
            }
            else if (e.Cancelled)
            {
                textStatusFTP2.Text = "Task stopped";
            }
            else
            {
                WorkerKommand done = (WorkerKommand)e.Result;
                // The result types are all distinct. NOTHING leaves a null result, which matches
                // none of them and so shows nothing.
                if (done.arg is List<FTPListItem>)
                {
                    listServer.Items.Clear();
                    listServer.Items.AddRange(((List<FTPListItem>)done.arg).ToArray());
                    // The old entries are gone, so any selection among them is dropped.
                    ServerSelected = null;
                    textStatusFTP2.Text = "/" + RemoteFolder();
                }
                else if (done.arg is KeyValuePair<string, string>)
                {
                    KeyValuePair<string, string> page = (KeyValuePair<string, string>)done.arg;
                    Uri uri = new Uri(page.Key);
                    // The tab takes the last segment of the URL's path. When the path ends in "/",
                    // that segment is empty and the host plus ".html" is used instead.
                    string name = Path.GetFileName(uri.AbsolutePath);
                    TsFile web = new TsFile("", false, "", name != "" ? name : uri.Host + ".html", 0, "", "", "", page.Value);
                    web.Filemode = TsFile.eFileMode.WEB;
                    OpenTab(web);
                }
                else if (done.arg is KeyValuePair<FTPListItem, string>)
                {
                    KeyValuePair<FTPListItem, string> file = (KeyValuePair<FTPListItem, string>)done.arg;
                    IFtpServer server = client.Server;
                    // The tab keeps the file's path and the current server's port, host, user and
                    // password, so SaveRemote can later upload it back to the same server.
                    OpenTab(new TsFile("", true, file.Key.rootnome, file.Key.nome, server.Port, server.Host, server.User, server.Pass, file.Value));
                }
                else if (done.arg is TsFile)
                {
                    ((TsFile)done.arg).Saved = true;
                    ADD2NOT(((TsFile)done.arg).RemoteFile.Name + " saved on " + ((TsFile)done.arg).RemoteFile.Server.Host, Notify.SUCCESS);
                }
                else if (done.arg is string)
                {
                    ADD2NOT("Downloaded to " + done.arg, Notify.SUCCESS);
                }
            }
            listServer.Enabled = true;
            BGWorkerENAB.Enabled = false;
            // Only one queued job starts here. Its own completion starts the next one, so jobs run
            // one at a time in the order they were asked for.
            if (WorkQueue.Count > 0)
            {
                WorkerKommand next = WorkQueue.Dequeue();
                RunWork(next.cmd, next.arg);
            }
        }

        /// <summary>
        /// Enters a folder (".." goes up) or opens a text file the editor takes in a new tab. A
        /// folder that cannot be listed leaves the path as it was.
        /// </summary>
        private void OpenRemote(FTPListItem item)
        {
            if (item.tipo == FTPListItem.TIPO.FOLDER)
            {
                // The copy is taken before the change, so a failed listing can go back to it.
                ListedFolder = new List<string>(RootIterations);
                // For example, ["www", "img"] with ".." becomes ["www"] and "www" is listed.
                // ListServer_KeyDown only sends ".." when the path is not empty.
                if (item.nome == "..") RootIterations.RemoveAt(RootIterations.Count - 1);
                else RootIterations.Add(item.nome);
                RunWork(DOWORK.LISTFOLDER, RemoteFolder());
            }
            else if (AllowedFiles.Contains(Path.GetExtension(item.nome).ToLowerInvariant()))
                RunWork(DOWORK.OPENFILE, item);
            else
                ADD2NOT("Cannot open " + item.nome, Notify.WARNING);
        }

        private void ListServer_MouseDown1(object sender, MouseEventArgs e)
        {
            int index = listServer.IndexFromPoint(e.Location);
            // A click on empty space clears the selection. Without a connection nothing further
            // happens.
            ServerSelected = index < 0 ? null : listServer.Items[index] as FTPListItem;
            if (ServerSelected == null || client == null) return;
            if (e.Button == MouseButtons.Right)
            {
                listServer.SelectedIndex = index;
                // The ".." entry cannot be deleted, renamed or downloaded, and folders cannot be
                // opened through Edit.
                bool entry = ServerSelected.nome != "..";
                xeditToolStripMenuItem1.Enabled = ServerSelected.tipo != FTPListItem.TIPO.FOLDER;
                xdeleteToolStripMenuItem.Enabled = xrenameToolStripMenuItem.Enabled = xdownloadToolStripMenuItem.Enabled = entry;
                ServerMenuStrip.Show(listServer, e.Location);
            }
            else if (e.Button == MouseButtons.Left && e.Clicks == 2)
            {
                OpenRemote(ServerSelected);
            }
        }

        private void ListServer_KeyDown(object sender, KeyEventArgs e)
        {
            if (client == null) return;
            ServerSelected = listServer.SelectedItem as FTPListItem;
            // Enter opens the selected entry, Backspace goes up through a ".." entry made on the
            // spot, Delete asks through the menu handler, and F5 lists the current folder again.
            if (e.KeyCode == Keys.Enter && ServerSelected != null) OpenRemote(ServerSelected);
            else if (e.KeyCode == Keys.Back && RootIterations.Count > 0) OpenRemote(new FTPListItem { nome = "..", tipo = FTPListItem.TIPO.FOLDER });
            else if (e.KeyCode == Keys.Delete && ServerSelected != null && ServerSelected.nome != "..") XdeleteToolStripMenuItem_Click(sender, e);
            else if (e.KeyCode == Keys.F5) RunWork(DOWORK.RELOADFOLDER, RemoteFolder());
        }

        private void ListServer_EnabledChanged(object sender, EventArgs e)
        {
            listServer.BackColor = listServer.Enabled ? SystemColors.Window : SystemColors.Control;
        }

        private void MakeFolderBTN_Click(object sender, EventArgs e)
        {
            string name;
            // A cancelled prompt or an empty name does nothing. DoWork joins the name to the
            // current remote folder.
            if (TXTUTILS.PromptText("New folder", "", out name) == DialogResult.OK && name != "") RunWork(DOWORK.MAKEFOLDER, name);
        }

        private void MakeFileBTN_Click(object sender, EventArgs e)
        {
            string name;
            // MAKEFILE uploads empty content under this name into the current folder.
            if (TXTUTILS.PromptText("New file", "", out name) == DialogResult.OK && name != "") RunWork(DOWORK.MAKEFILE, name);
        }

        private void ToolSUpload_Click(object sender, EventArgs e)
        {
            openFileDialog1.FileName = "";
            openFileDialog1.Multiselect = true;
            // The selected paths become the UPLOADFILE argument, and each file goes into the
            // current remote folder.
            if (openFileDialog1.ShowDialog() == DialogResult.OK) RunWork(DOWORK.UPLOADFILE, openFileDialog1.FileNames);
        }

        /// <summary>
        /// "Put on Server": the current document goes into the current remote folder under its
        /// tab's name.
        /// </summary>
        private void SaveAS_Click(object sender, EventArgs e)
        {
            if (inEdit == null) return;
            if (client == null)
            {
                ADD2NOT("Connect to an FTP server first", Notify.WARNING);
                return;
            }
            // The text is taken now and named after the file name in the tab's ToolTipText. After
            // the upload the folder is listed again, so the new file shows up.
            RunWork(DOWORK.SAVEANDREOPEN, new LocalFile { CONTENT = inEdit.Editor.Text, TONAME = Path.GetFileName(inEdit.ToolTipText) });
        }

        /// <summary>
        /// Puts a remote tab's text back on its server.
        /// </summary>
        private void SaveRemote(TsFile tab)
        {
            // The text is captured when the job is requested, so edits made while the job waits in
            // the queue are not uploaded.
            RunWork(DOWORK.SAVEFILE, new KeyValuePair<TsFile, string>(tab, tab.Editor.Text));
        }

        private void XdeleteToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (ServerSelected == null) return;
            // DoWork receives the entry through its `as FTPListItem` cast and deletes it, then
            // lists the folder again.
            if (MessageBox.Show("Delete " + ServerSelected.rootnome + "?", Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
                RunWork(DOWORK.DELETEFILE, ServerSelected);
        }

        private void XeditToolStripMenuItem1_Click(object sender, EventArgs e)
        {
            if (ServerSelected != null) OpenRemote(ServerSelected);
        }

        private void XmakeFolderToolStripMenuItem_Click(object sender, EventArgs e)
        {
            MakeFolderBTN_Click(sender, e);
        }

        private void XmakeFileToolStripMenuItem_Click(object sender, EventArgs e)
        {
            MakeFileBTN_Click(sender, e);
        }

        private void XrenameToolStripMenuItem_Click(object sender, EventArgs e)
        {
            string name;
            // An empty name, or one equal to the current name, sends no job.
            if (ServerSelected != null && TXTUTILS.PromptText("Rename", ServerSelected.nome, out name) == DialogResult.OK && name != "" && name != ServerSelected.nome)
                RunWork(DOWORK.RENAMEFILE, new KeyValuePair<FTPListItem, string>(ServerSelected, name));
        }

        private void XdownloadToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // The entry is downloaded into the chosen local folder, and the folder path comes back
            // as the job's string result.
            if (ServerSelected != null && folderBrowserDialog1.ShowDialog() == DialogResult.OK)
                RunWork(DOWORK.DOWNLOADFILE, new KeyValuePair<FTPListItem, string>(ServerSelected, folderBrowserDialog1.SelectedPath));
        }

        /// <summary>
        /// Right click: the entry's menu. Double click on a file (the pane enters folders itself):
        /// open it in a tab.
        /// </summary>
        private void FileView_MouseDown(object sender, MouseEventArgs e)
        {
            int index = fileView.IndexFromPoint(e.Location);
            if (index < 0) return;
            // RightSelected is read later by the context menu handlers.
            RightSelected = (LocalFile)fileView.Items[index];
            if (e.Button == MouseButtons.Right)
            {
                fileView.SelectedIndex = index;
                FileContextMenuStrip.Show(fileView, e.Location);
            }
            else if (e.Button == MouseButtons.Left && e.Clicks == 2 && File.Exists(RightSelected.ROOTNOME))
            {
                OpenFileCMD(RightSelected.ROOTNOME);
            }
        }

        private void FileContextMenuStrip_VisibleChanged(object sender, EventArgs e)
        {
            if (!FileContextMenuStrip.Visible || RightSelected == null) return;
            // Menu states are worked out each time the menu opens. Upload needs both a file and a
            // connection, and the favourite needs a real folder other than "..".
            bool file = File.Exists(RightSelected.ROOTNOME);
            uploadToolStripMenuItem.Enabled = file && client != null;
            editToolStripMenuItem.Enabled = file;
            setAsFavoriteToolStripMenuItem.Enabled = RightSelected.DISPLAY != ".." && Directory.Exists(RightSelected.ROOTNOME);
        }

        private void UploadToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // The single path is wrapped in an array so it goes through the same UPLOADFILE loop.
            if (client != null) RunWork(DOWORK.UPLOADFILE, new[] { RightSelected.ROOTNOME });
        }

        private void EditToolStripMenuItem_Click(object sender, EventArgs e)
        {
            OpenFileCMD(RightSelected.ROOTNOME);
        }

        /// <summary>
        /// The favourite folder is where the local pane opens from the next start on.
        /// </summary>
        private void SetAsFavoriteToolStripMenuItem_Click(object sender, EventArgs e)
        {
            Settings.Default.projectsfolder = RightSelected.ROOTNOME;
            // Saving stores the folder, so it holds across restarts.
            Settings.Default.Save();
            ADD2NOT(RightSelected.ROOTNOME + " is the favourite folder", Notify.INFO);
        }
    }
}
