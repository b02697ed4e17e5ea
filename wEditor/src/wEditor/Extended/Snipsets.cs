using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Xml.Serialization;

namespace wEditor.Extended
{
    /// <summary>
    /// The saved snippets of the left panel, kept in snipsets.xml beside the program. LANGUAGE
    /// tags each snippet with the lexer of the document it was taken from.
    /// </summary>
    public class Snipsets
    {
        public enum LANGUAGE
        {
            html,
            css,
            cpp,
            phpscript
        }

        public class Snipset
        {
            public string Name { get; set; }
            public string Code { get; set; }
            public LANGUAGE Language { get; set; }
        }

        private static Snipsets instance;
        private static readonly XmlSerializer serializer = new XmlSerializer(typeof(List<Snipset>));

        public string FileName { get; set; } = Application.StartupPath + "//snipsets.xml";

        public List<Snipset> Items { get; private set; } = new List<Snipset>();

        public static Snipsets Instance()
        {
            return instance ?? (instance = new Snipsets());
        }

        public void Load()
        {
            Items.Clear();
            if (!File.Exists(FileName)) return;
            using (FileStream file = File.OpenRead(FileName))
                Items = (List<Snipset>)serializer.Deserialize(file);
        }

        public void Save()
        {
            using (FileStream file = File.Create(FileName))
                serializer.Serialize(file, Items);
        }

        /// <summary>
        /// The snippets whose name or code contains the filter, ignoring case; a blank filter
        /// gives them all.
        /// </summary>
        public IEnumerable<Snipset> Filter(string filter)
        {
            filter = (filter ?? "").Trim();
            return Items.Where(s => filter == "" || s.Name.IndexOf(filter, StringComparison.OrdinalIgnoreCase) >= 0
                || s.Code.IndexOf(filter, StringComparison.OrdinalIgnoreCase) >= 0);
        }
    }
}

namespace wEditor
{
    /// <summary>
    /// "Insert as Snipset": names the selected code and saves it as a snippet of the given
    /// language (the lexer name; anything unknown counts as html).
    /// </summary>
    public class SnipsetInsert : Form
    {
        private readonly TextBox name = new TextBox { Dock = DockStyle.Top };
        private readonly TextBox code = new TextBox { Dock = DockStyle.Fill, Multiline = true, ReadOnly = true, ScrollBars = ScrollBars.Both };
        private readonly Extended.Snipsets.LANGUAGE language;
        private readonly string snippet;

        public SnipsetInsert(string text, string language)
        {
            Enum.TryParse(language, true, out this.language);
            snippet = text;
            Text = "Insert as Snipset";
            ClientSize = new System.Drawing.Size(360, 220);
            StartPosition = FormStartPosition.CenterParent;
            name.Text = text.Trim().Split('\n')[0].Trim();
            code.Text = text;
            Button ok = new Button { Text = "OK", Dock = DockStyle.Right };
            Button cancel = new Button { Text = "Cancel", Dock = DockStyle.Right, DialogResult = DialogResult.Cancel };
            Panel buttons = new Panel { Dock = DockStyle.Bottom, Height = 28 };
            buttons.Controls.AddRange(new Control[] { ok, cancel });
            Controls.AddRange(new Control[] { code, name, buttons });
            AcceptButton = ok;
            CancelButton = cancel;
            ok.Click += Ok_Click;
        }

        private void Ok_Click(object sender, EventArgs e)
        {
            if (name.Text.Trim() == "") return;
            Extended.Snipsets store = Extended.Snipsets.Instance();
            store.Load();
            store.Items.Add(new Extended.Snipsets.Snipset { Name = name.Text.Trim(), Code = snippet, Language = language });
            store.Save();
            DialogResult = DialogResult.OK;
        }
    }
}
