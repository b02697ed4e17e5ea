using System.IO;
using System.Windows.Forms;
using ScintillaNET;

namespace wEditor.Extended
{
    /// <summary>
    /// One tab of the file strip: an open document with its own code editor.
    /// </summary>
    public class TsFile : ToolStripButton
    {
        /// <summary>
        /// What kind of document the tab holds.
        /// </summary>
        public enum eFileMode
        {
            LOCAL,
            NEW,
            REMOTE,
            WEB,
            DATABASE
        }

        /// <summary>
        /// An identifier or keyword found in the document, shown in the document inspector.
        /// </summary>
        public class Keywordo
        {
            public string Value { get; set; }
        }

        private bool saved = true;
        private readonly string display;

        public Scintilla Editor { get; set; }

        public string FileName { get; private set; }

        public eFileMode Filemode { get; set; }

        public IFile RemoteFile { get; private set; }

        /// <summary>
        /// False while the text differs from the last load or save (undoing back to it counts as
        /// saved); the tab then shows a star after its name. Setting true marks the text saved.
        /// </summary>
        public bool Saved
        {
            get { return saved; }
            set
            {
                saved = value;
                if (saved) Editor.SetSavePoint();
                Text = display + (saved ? "" : " *");
            }
        }

        /// <summary>
        /// Opens fileName (a local path, or "" for a new document named displayName). A remote
        /// file gets remoteName on the server host:port with user and pass; content is the text
        /// of a document that has no local file.
        /// </summary>
        public TsFile(string fileName, bool remote, string remoteName, string displayName, int port, string host, string user, string pass, string content)
        {
            FileName = fileName;
            display = fileName != "" ? Path.GetFileName(fileName) : displayName;
            Filemode = remote ? eFileMode.REMOTE : fileName != "" ? eFileMode.LOCAL : eFileMode.NEW;
            if (remote) RemoteFile = new IFile(remoteName, new IFtpServer(host, port, user, pass));
            ToolTipText = fileName != "" ? fileName : displayName;
            Editor = new Scintilla();
            Editor.Dock = DockStyle.Fill;
            Editor.TsFile = this;
            Editor.Lexer = LexerFor(remote ? remoteName : fileName != "" ? fileName : displayName);
            Editor.Text = File.Exists(fileName) ? File.ReadAllText(fileName) : content;
            Editor.EmptyUndoBuffer();
            Editor.SavePointLeft += (s, e) => Saved = false;
            Editor.SavePointReached += (s, e) => Saved = true;
            Saved = true;
        }

        /// <summary>
        /// The lexer for a file name: CSS, JavaScript (Cpp), PHP, or HTML for everything else.
        /// </summary>
        public static Lexer LexerFor(string name)
        {
            switch (Path.GetExtension(name).ToLowerInvariant())
            {
                case ".css":
                case ".scss":
                    return Lexer.Css;
                case ".js":
                case ".json":
                    return Lexer.Cpp;
                case ".php":
                case ".php3":
                case ".inc":
                    return Lexer.PhpScript;
                default:
                    return Lexer.Html;
            }
        }

        /// <summary>
        /// Writes the editor text to the tab's file and marks the tab saved.
        /// </summary>
        public void Save()
        {
            File.WriteAllText(FileName, Editor.Text);
            Saved = true;
        }

        /// <summary>
        /// Colour swatches are drawn by the editor's renderer; the text stand-in draws none, so
        /// there is nothing to re-apply.
        /// </summary>
        public void ColourizeColors()
        {
        }
    }
}
