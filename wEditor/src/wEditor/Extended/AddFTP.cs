/*
 * A dialog for entering FTP server details, checking them against the server and saving them, next
 * to a list of servers already stored by the ServerInformation singleton. On load the stored
 * servers fill both the servers list and listView1 in the same order. Picking one copies it into
 * the fields and into the server field. The Check button builds a server from the fields and tests
 * it. Add or Save then persists the server field, and Delete removes the picked entry from storage
 * and from both lists.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using wEditor.Properties;

namespace wEditor.Extended
{
    public class AddFTP : Form
    {
        /// <summary>
        /// The server that OkAddFtp_Click saves, set by a check or by a list selection.
        /// </summary>
        private IFtpServer server;
        /// <summary>
        /// The server picked in the list, which the delete handler removes.
        /// </summary>
        private IFtpServer SelectedServer;
        private Label label1;
        private TextBox host;
        private Label label2;
        private TextBox username;
        private Label label4;
        private TextBox password;
        private Button OkAddFtp;
        private Button CheckFtp;
        private TextBox port;
        private TextBox ResponseT;
        private ListView listView1;
        private ImageList imageList1;
        private Button buttonDlt;
        /// <summary>
        /// Kept parallel to listView1, so item index i in the list view is servers[i].
        /// </summary>
        private readonly List<IFtpServer> servers = new List<IFtpServer>();
        private IContainer components = null;

        public AddFTP()
        {
            InitializeComponent();
        }

        private void CheckFtp_Click(object sender, EventArgs e)
        {
            try
            {
                // Convert.ToInt32 throws on a non-numeric port such as "2x", and the catch below
                // writes that message to the response box.
                server = new IFtpServer(host.Text, Convert.ToInt32(port.Text), username.Text, password.Text);
                FTPClient client = new FTPClient(server);
                ResponseT.AppendText("Connecting to server...");
                // An empty result counts as no connection; any other text is shown in the response
                // box.
                string test = client.Test();
                if (test != "")
                {
                    // A listing that starts (reply 150, or 125 when the data connection is
                    // already open) counts as success and enables the add button.
                    if (test.Contains("150") || test.Contains("125"))
                    {
                        OkAddFtp.Enabled = true;
                        CheckFtp.Enabled = false;
                        CheckFtp.Text = "Done";
                        ResponseT.AppendText("\r\n" + test);

                        host.ReadOnly = true;
                        username.ReadOnly = true;
                        port.ReadOnly = true;
                        password.ReadOnly = true;
                    }
                    else
                    {
                        ResponseT.AppendText("\r\n" + test);
                    }
                }
                else
                {
                    ResponseT.AppendText("\r\nUnable to connect ...");
                }
            }
            catch (Exception ex)
            {
                ResponseT.AppendText(ex.Message);
            }
        }

        private void OkAddFtp_Click(object sender, EventArgs e)
        {
            // server is set by a check or by picking a stored server, and this button is enabled
            // only after a passing check, so it is not null here.
            server.Save();
            DialogResult = DialogResult.OK;
            Close();
        }

        private void AddFTP_Load(object sender, EventArgs e)
        {
            // The icon goes in at index 0 first, because every item added below uses image index
            // 0.
            imageList1.Images.Add(Resources.ftpserver);
            ServerInformation info = ServerInformation.Instance();
            info.Load();
            if (info.svrDictionary.Count > 0)
            {
                // This loop variable hides the server field, so loading does not change which
                // server Save writes.
                foreach (IFtpServer server in info.svrDictionary.Values)
                {
                    servers.Add(server);
                    listView1.Items.Add(server.Host, 0);
                }
            }
        }

        private void ListView1_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (listView1.SelectedItems.Count > 0)
            {
                // This relies on servers and listView1 holding the same order.
                SelectedServer = servers[listView1.SelectedIndices[0]];
                // The fields now show this server, so it is also the one that Save writes.
                server = SelectedServer;
                host.Text = SelectedServer.Host;
                password.Text = SelectedServer.Pass;
                port.Text = SelectedServer.Port.ToString();
                username.Text = SelectedServer.User;
                buttonDlt.Enabled = true;
                buttonDlt.Tag = SelectedServer.Host;
                OkAddFtp.Text = "Save";
            }
            else
            {
                // The fields and the server field keep their last values; only delete and the
                // button label change.
                buttonDlt.Enabled = false;
                buttonDlt.Tag = "";
                OkAddFtp.Text = "Add";
            }
        }

        private void ButtonDlt_Click(object sender, EventArgs e)
        {
            ServerInformation info = ServerInformation.Instance();
            // The stored entry is removed by host and saved before the in-memory lists change.
            info.RemoveFriend(SelectedServer.Host);
            info.Save();
            // The list view is still unchanged here, so SelectedIndices[0] gives the same index
            // for both removals.
            servers.RemoveAt(listView1.SelectedIndices[0]);
            listView1.Items.RemoveAt(listView1.SelectedIndices[0]);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                // This also frees imageList1, which was created with components as its container.
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds the controls. The port starts at "21", and Add and Delete start disabled until a
        /// check passes or a server is picked.
        /// </summary>
        private void InitializeComponent()
        {
            components = new Container();
            label1 = new Label();
            host = new TextBox();
            label2 = new Label();
            username = new TextBox();
            label4 = new Label();
            password = new TextBox();
            OkAddFtp = new Button();
            CheckFtp = new Button();
            port = new TextBox();
            ResponseT = new TextBox();
            listView1 = new ListView();
            imageList1 = new ImageList(components);
            buttonDlt = new Button();
            SuspendLayout();

            label1.AutoSize = true;
            label1.Location = new Point(44, 16);
            label1.Name = "label1";
            label1.Size = new Size(29, 13);
            label1.TabIndex = 1;
            label1.Text = "Host";

            host.Location = new Point(81, 13);
            host.Name = "host";
            host.Size = new Size(183, 20);
            host.TabIndex = 2;

            label2.AutoSize = true;
            label2.Location = new Point(20, 44);
            label2.Name = "label2";
            label2.Size = new Size(55, 13);
            label2.TabIndex = 3;
            label2.Text = "Username";

            username.Location = new Point(81, 41);
            username.Name = "username";
            username.Size = new Size(237, 20);
            username.TabIndex = 4;

            label4.AutoSize = true;
            label4.Location = new Point(20, 70);
            label4.Name = "label4";
            label4.Size = new Size(53, 13);
            label4.TabIndex = 7;
            label4.Text = "Password";

            password.Location = new Point(81, 67);
            password.Name = "password";
            password.Size = new Size(237, 20);
            password.TabIndex = 8;

            OkAddFtp.Enabled = false;
            OkAddFtp.Location = new Point(243, 98);
            OkAddFtp.Name = "OkAddFtp";
            OkAddFtp.Size = new Size(75, 23);
            OkAddFtp.TabIndex = 9;
            OkAddFtp.Text = "Add";
            OkAddFtp.UseVisualStyleBackColor = true;
            OkAddFtp.Click += new EventHandler(OkAddFtp_Click);

            CheckFtp.Location = new Point(162, 98);
            CheckFtp.Name = "CheckFtp";
            CheckFtp.Size = new Size(75, 23);
            CheckFtp.TabIndex = 10;
            CheckFtp.Text = "Check";
            CheckFtp.UseVisualStyleBackColor = true;
            CheckFtp.Click += new EventHandler(CheckFtp_Click);

            port.Location = new Point(270, 13);
            port.Name = "port";
            port.Size = new Size(48, 20);
            port.TabIndex = 11;
            port.Text = "21";

            ResponseT.Location = new Point(12, 137);
            ResponseT.Multiline = true;
            ResponseT.Name = "ResponseT";
            ResponseT.ReadOnly = true;
            ResponseT.Size = new Size(306, 90);
            ResponseT.TabIndex = 12;

            listView1.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Regular, GraphicsUnit.Point, 0);
            listView1.HideSelection = false;
            listView1.LargeImageList = imageList1;
            listView1.Location = new Point(324, 12);
            listView1.MultiSelect = false;
            listView1.Name = "listView1";
            listView1.ShowGroups = false;
            listView1.Size = new Size(187, 215);
            listView1.SmallImageList = imageList1;
            listView1.TabIndex = 13;
            listView1.UseCompatibleStateImageBehavior = false;
            listView1.View = View.List;
            listView1.SelectedIndexChanged += new EventHandler(ListView1_SelectedIndexChanged);

            imageList1.ColorDepth = ColorDepth.Depth8Bit;
            imageList1.ImageSize = new Size(16, 16);
            imageList1.TransparentColor = Color.Transparent;

            buttonDlt.Enabled = false;
            buttonDlt.Location = new Point(23, 98);
            buttonDlt.Name = "buttonDlt";
            buttonDlt.Size = new Size(75, 23);
            buttonDlt.TabIndex = 14;
            buttonDlt.Text = "Delete";
            buttonDlt.UseVisualStyleBackColor = true;
            buttonDlt.Click += new EventHandler(ButtonDlt_Click);

            AutoScaleDimensions = new SizeF(6F, 13F);
            AutoScaleMode = AutoScaleMode.Font;
            ClientSize = new Size(522, 239);
            Controls.Add(buttonDlt);
            Controls.Add(listView1);
            Controls.Add(ResponseT);
            Controls.Add(port);
            Controls.Add(CheckFtp);
            Controls.Add(OkAddFtp);
            Controls.Add(label4);
            Controls.Add(password);
            Controls.Add(label1);
            Controls.Add(label2);
            Controls.Add(host);
            Controls.Add(username);
            FormBorderStyle = FormBorderStyle.FixedSingle;
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "AddFTP";
            ShowIcon = false;
            ShowInTaskbar = false;
            SizeGripStyle = SizeGripStyle.Hide;
            StartPosition = FormStartPosition.CenterScreen;
            Text = "New FTP Server";
            Load += new EventHandler(AddFTP_Load);
            ResumeLayout(false);
            PerformLayout();
        }
    }
}
