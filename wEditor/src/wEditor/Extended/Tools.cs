using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;

namespace wEditor
{
    /// <summary>
    /// An external tool the user added: the program, its arguments, how the text is handed
    /// over and where the output goes.
    /// </summary>
    public class RapierProcess
    {
        public enum PROCESSOMODE
        {
            FILE,
            TEXT
        }

        public enum OUTARGET
        {
            MESSAGES,
            EDITOR
        }

        public string Display { get; set; }
        public string Application { get; set; }
        public string Arguments { get; set; }
        public PROCESSOMODE Mode { get; set; }
        public OUTARGET Target { get; set; }

        public override string ToString()
        {
            return Display;
        }
    }

    /// <summary>
    /// The external tools of the "Pick your custom app" menu, keyed by their menu text and kept
    /// in processes.xml beside the program.
    /// </summary>
    public class CoProcess : Extended.XmlStore<CoProcess, RapierProcess>
    {
        public CoProcess() : base("processes.xml", process => process.Display)
        {
        }

        public Dictionary<string, RapierProcess> ProcesDictionary => Items;
    }

    /// <summary>
    /// A plain dialog of labelled fields, one per row, with its buttons along the bottom.
    /// </summary>
    public class ToolDialog : Form
    {
        private int top = 12;

        public ToolDialog(string title)
        {
            Text = title;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterParent;
            MinimizeBox = MaximizeBox = false;
            ShowInTaskbar = false;
            ClientSize = new Size(460, 60);
        }

        protected T AddRow<T>(string label, string name, T field, int height = 23) where T : Control
        {
            Controls.Add(new Label { Text = label, Location = new Point(12, top + 3), AutoSize = true });
            field.Name = name;
            field.Location = new Point(140, top);
            field.Size = new Size(ClientSize.Width - 152, height);
            Controls.Add(field);
            top += height + 8;
            ClientSize = new Size(ClientSize.Width, top + 45);
            return field;
        }

        protected TextBox AddText(string label, string name, string text)
        {
            return AddRow(label, name, new TextBox { Text = text });
        }

        protected ComboBox AddChoice(string label, string name, Array values)
        {
            ComboBox box = AddRow(label, name, new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList });
            foreach (object value in values) box.Items.Add(value);
            box.SelectedIndex = 0;
            return box;
        }

        /// <summary> Adds the buttons from the right, the first one being the default. </summary>
        protected void AddButtons(params Button[] buttons)
        {
            int left = ClientSize.Width - 12;
            foreach (Button button in buttons)
            {
                left -= 85;
                button.Location = new Point(left, ClientSize.Height - 35);
                button.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
                Controls.Add(button);
            }
            AcceptButton = buttons[0];
            CancelButton = buttons.Last();
        }

        protected static Button MakeButton(string text, DialogResult result, EventHandler click = null)
        {
            Button button = new Button { Text = text, DialogResult = result, Size = new Size(80, 25) };
            if (click != null) button.Click += click;
            return button;
        }
    }

    /// <summary>
    /// "Options" dialog: the folders and defaults the program reads. Save stores them and
    /// closes with Yes.
    /// </summary>
    public class SwapMode : ToolDialog
    {
        private readonly Dictionary<string, TextBox> fields = new Dictionary<string, TextBox>();

        public SwapMode() : base("Options")
        {
            Add("PHP folder", "phpfolder");
            Add("Projects folder", "projectsfolder");
            Add("SVN folder", "SVNApp");
            Add("Database host", "dbhost");
            Add("Database user", "dbuser");
            Add("Database password", "dbpass");
            Add("Status-bar link", "spotclick");
            AddButtons(MakeButton("Save", DialogResult.Yes, Save_Click), MakeButton("Cancel", DialogResult.Cancel));
        }

        private void Add(string label, string setting)
        {
            fields[setting] = AddText(label, setting, (string)Settings.Default[setting]);
        }

        private void Save_Click(object sender, EventArgs e)
        {
            foreach (KeyValuePair<string, TextBox> field in fields) Settings.Default[field.Key] = field.Value.Text;
            Settings.Default.Save();
        }
    }

    /// <summary>
    /// About / feedback dialog: the program, its version and the link to its site.
    /// </summary>
    public class About : ToolDialog
    {
        public About() : base("About Rapier Editor")
        {
            AddRow("Program", "product", new Label { Text = "Rapier Editor" });
            AddRow("Version", "version", new Label { Text = Assembly.GetExecutingAssembly().GetName().Version.ToString() });
            LinkLabel site = AddRow("Send your feedback", "site", new LinkLabel { Text = Settings.Default.updateurl });
            site.LinkClicked += (s, e) => Process.Start(Settings.Default.updateurl);
            AddButtons(MakeButton("OK", DialogResult.OK));
        }
    }
}

namespace wEditor.Extended
{
    /// <summary>
    /// "External process" editor: picking a tool in the list shows it in the fields; Add puts
    /// the fields in as a new tool, Update changes the picked one, Remove drops it, and OK
    /// saves the list.
    /// </summary>
    public class Extend : ToolDialog
    {
        private readonly ListBox list;
        private readonly TextBox display, application, arguments;
        private readonly ComboBox mode, target;

        public Extend() : base("External process")
        {
            CoProcess store = CoProcess.Instance();
            store.Load();
            list = AddRow("Tools", "list", new ListBox(), 100);
            list.Items.AddRange(store.ProcesDictionary.Values.ToArray());
            list.SelectedIndexChanged += List_SelectedIndexChanged;
            display = AddText("Name", "display", "");
            application = AddText("Program", "application", "");
            arguments = AddText("Arguments", "arguments", "");
            mode = AddChoice("Text given as", "mode", Enum.GetValues(typeof(RapierProcess.PROCESSOMODE)));
            target = AddChoice("Output to", "target", Enum.GetValues(typeof(RapierProcess.OUTARGET)));
            AddButtons(MakeButton("OK", DialogResult.OK, Ok_Click), MakeButton("Cancel", DialogResult.Cancel));
            Button add = MakeButton("Add", DialogResult.None, (s, e) => list.SelectedIndex = list.Items.Add(Fill(new RapierProcess())));
            Button update = MakeButton("Update", DialogResult.None, Update_Click);
            Button remove = MakeButton("Remove", DialogResult.None, (s, e) => list.Items.Remove(list.SelectedItem));
            int left = 12;
            foreach (Button button in new[] { add, update, remove })
            {
                button.Location = new Point(left, ClientSize.Height - 35);
                Controls.Add(button);
                left += 85;
            }
        }

        private RapierProcess Fill(RapierProcess process)
        {
            process.Display = display.Text;
            process.Application = application.Text;
            process.Arguments = arguments.Text;
            process.Mode = (RapierProcess.PROCESSOMODE)mode.SelectedItem;
            process.Target = (RapierProcess.OUTARGET)target.SelectedItem;
            return process;
        }

        private void List_SelectedIndexChanged(object sender, EventArgs e)
        {
            RapierProcess process = list.SelectedItem as RapierProcess;
            if (process == null) return;
            display.Text = process.Display;
            application.Text = process.Application;
            arguments.Text = process.Arguments;
            mode.SelectedItem = process.Mode;
            target.SelectedItem = process.Target;
        }

        private void Update_Click(object sender, EventArgs e)
        {
            int index = list.SelectedIndex;
            if (index < 0) return;
            list.Items[index] = Fill((RapierProcess)list.Items[index]);
        }

        private void Ok_Click(object sender, EventArgs e)
        {
            CoProcess store = CoProcess.Instance();
            store.ProcesDictionary.Clear();
            foreach (RapierProcess process in list.Items) store.ProcesDictionary[process.Display] = process;
            store.Save();
        }
    }

    /// <summary>
    /// SVN checkout: TortoiseSVN's command line (TortoiseProc.exe in the SVN folder) checks the
    /// repository out into a folder of the projects folder. Closes with OK once it succeeded.
    /// </summary>
    public class GITer : ToolDialog
    {
        private readonly TextBox url, folder;

        public GITer() : base("SVN checkout")
        {
            url = AddText("Repository URL", "url", "");
            folder = AddText("Project folder", "folder", "");
            AddButtons(MakeButton("Checkout", DialogResult.None, Checkout_Click), MakeButton("Cancel", DialogResult.Cancel));
        }

        private void Checkout_Click(object sender, EventArgs e)
        {
            string projects = String.IsNullOrEmpty(Settings.Default.projectsfolder) ? System.Windows.Forms.Application.StartupPath + "//projects" : Settings.Default.projectsfolder;
            ProcessStartInfo info = new ProcessStartInfo(Path.Combine(Settings.Default.SVNApp, "TortoiseProc.exe"),
                "/command:checkout /url:\"" + url.Text + "\" /path:\"" + Path.Combine(projects, folder.Text) + "\" /closeonend:1");
            info.UseShellExecute = false;
            using (Process tortoise = Process.Start(info))
            {
                tortoise.WaitForExit();
                if (tortoise.ExitCode == 0) DialogResult = DialogResult.OK;
                else MessageBox.Show(this, "The checkout of " + url.Text + " failed.", Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }
    }
}
