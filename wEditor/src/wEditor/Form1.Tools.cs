using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Reflection;
using System.Windows.Forms;

namespace wEditor
{
    public partial class Form1 : Form
    {
        /// <summary>
        /// A plugin command: the public static method named by the item, on the first type of the
        /// plugin assembly, gets the selection (or the whole text). Its Result replaces that text
        /// when AlterText is set, otherwise its output goes to the notifications.
        /// </summary>
        private void Olew_Click(object sender, EventArgs e)
        {
            if (editor == null) return;
            ToolStripItem item = (ToolStripItem)sender;
            MethodInfo method = Assembly.LoadFrom(item.Name).GetTypes()[0].GetMethod(item.Text, BindingFlags.Static | BindingFlags.Public);
            Result result = (Result)method.Invoke(null, new object[] { GeText() });
            if (result.AlterText) Action(result.Output);
            else ADD2NOT(result.Output, Notify.INFO);
        }

        /// <summary>
        /// Reads the version published at the update address (version.txt) and compares it with
        /// SoftwVersion. A newer one shows the balloon and the update link in the status bar;
        /// unless silent, an equal or older one and an unreachable address each give a message.
        /// </summary>
        private void CheckForUpdate(bool silent)
        {
            try
            {
                using (WebClient web = new WebClient())
                    ServerMessage = web.DownloadString(Settings.Default.updateurl + "version.txt").Trim();
                Need4Update = new Version(ServerMessage) > new Version(SoftwVersion);
            }
            catch (Exception ex)
            {
                if (!silent) ADD2NOT("Cannot check for update: " + ex.Message, Notify.WARNING);
                return;
            }
            if (Need4Update)
            {
                toolStripDoUpdate.Text = "Update to version " + ServerMessage;
                RapNotify.BalloonTipTitle = "Rapier Editor " + ServerMessage;
                RapNotify.BalloonTipText = "A new version is available: click here to update.";
                RapNotify.ShowBalloonTip(5000);
            }
            else if (!silent) ADD2NOT("Rapier Editor " + SoftwVersion + " is up to date.", Notify.SUCCESS);
        }

        /// <summary>
        /// Downloads the new version (wEditorSetup.exe at the update address) and starts it.
        /// </summary>
        private void RapUpdate()
        {
            string setup = Path.Combine(Path.GetTempPath(), "wEditorSetup.exe");
            try
            {
                using (WebClient web = new WebClient())
                    web.DownloadFile(Settings.Default.updateurl + "wEditorSetup.exe", setup);
                Process.Start(new ProcessStartInfo(setup) { UseShellExecute = false });
            }
            catch (Exception ex)
            {
                ADD2NOT("Update failed: " + ex.Message, Notify.DANGER);
            }
        }

        /// <summary>
        /// Shows the projects panel (at its designed width) with the projects folder; a double
        /// click on a file opens it.
        /// </summary>
        private void LoadProjects()
        {
            ProjectViewer = new FolderView();
            panel2Proj.Controls.Add(ProjectViewer);
            ProjectViewer.Dock = DockStyle.Fill;
            ProjectViewer.MouseDown += ProjectViewer_MouseDown;
            splitContainer8.Panel2Collapsed = false;
            splitContainer8.FixedPanel = FixedPanel.Panel2;
            splitContainer8.SplitterDistance = splitContainer8.Width - 223;
        }

        private void ProjectViewer_MouseDown(object sender, MouseEventArgs e)
        {
            int index = ProjectViewer.IndexFromPoint(e.Location);
            if (e.Clicks == 2 && index >= 0) OpenFileCMD(((LocalFile)ProjectViewer.Items[index]).ROOTNOME);
        }
    }
}
