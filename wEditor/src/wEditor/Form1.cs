/*
 * Main window of a code and HTML editor: Main prepares Windows Forms and runs the form with the
 * command-line arguments, and the constructor restores the saved window bounds, wires control
 * events, builds the folder view and the list of accepted extensions, then passes each argument to
 * OpenFileCMD. ExtraTOOLS loads the HTML tag list from a resource, turns DLLs in the plugins
 * folder into menu items, hooks the composer toolbar buttons and loads the external-process menu
 * through LOADPROCESSCO. Copro_Click runs one of those external programs on the selection or the
 * whole text and sends its output to the notification list or back into the editor. Most handlers
 * share the Scintilla editor, the HTML editor and inEdit, the file currently being edited.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Reflection;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Threading;
using System.Windows.Forms;
using ConsoleControl;
using wEditor.Extended;
using wEditor.Properties;
using wEditor.Utils;
using ScintillaNET;

namespace wEditor
{
    public partial class Form1 : Form
    {
        #region "Variables"
        ////////////////////////VARS OF PROGRAM
       
        
        [DllImport("user32.dll", SetLastError = true)]
        private static extern IntPtr SetParent(IntPtr hWndChild, IntPtr hWndNewParent);
        /// <summary>
        /// GetSystemMetrics is used with the SM_CXDRAG and SM_CYDRAG indices below, which return
        /// the width and height of the area the mouse may move before a drag starts.
        /// </summary>
        [DllImport("user32.dll")]
        private static extern int GetSystemMetrics(int index);     
        /// <summary>
        /// Public, so SHChangeNotify can be called from outside this class.
        /// </summary>
        [DllImport("shell32.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern void SHChangeNotify(uint wEventId, uint uFlags, IntPtr dwItem1, IntPtr dwItem2);
        private const int SM_CXDRAG = 68;
        private const int SM_CYDRAG = 69;
        private const int WMessageRightClickTaskbar = 787;
        private System.Drawing.PointF cleanPoint = new PointF();
        private Point mDownPos = new Point(0, 0);
        /// <summary>
        /// File currently shown in the editor; GeFile reads its FileName without a check, while
        /// HtmlEditor1_GotFocus tests it for null first.
        /// </summary>
        private wEditor.Extended.TsFile inEdit = null;     
        /// <summary>
        /// Find and replace form, created once in the constructor with this form as owner, and
        /// reused by every FindIT call.
        /// </summary>
        private GhostReplace FindeForm = null;
        private Point StartEditorLoc;
        private Point StartBarLocati;
        private Size StartEditorSize;
        private Point StartHtmlLoc;
        private Size StartHtmlSize;
        /// <summary>
        /// Extensions kept with their leading dot, such as ".php"; the constructor fills the list
        /// once.
        /// </summary>
        private List<string> AllowedFiles = new List<string>();
        private List<string> QueeCommand = new List<string>();
        /// <summary>
        /// One trimmed entry per line of the html1 resource, appended each time ExtraTOOLS runs.
        /// </summary>
        private List<string> HtmlTAG = new List<string>();
        private FolderView fileView;               
        private bool DraggingFromGrid = false;
        private Point DraggingStartPoint = new Point();
        private FolderView ProjectViewer;
        private bool SNOW = false;
        private string current_text = "";
        private string new_text = "";
        private Extended.FTPClient client = null;
        private string WrapBody = "";
        Pen penna = new Pen(Color.Black, 3);
        Color color = Color.Black;
        List<List<PointF>> Plist = new List<List<PointF>>();
        List<Color> colors = new List<Color>();
        private bool Losing = false;
        private string workey = "";
        private LocalFile RightSelected = null;
        Form1.DOWORK workmode;
        wEditor.Extended.FTPListItem ServerSelected = null;
        int downloaded = 0;
        private bool IsVisible = true;
        private string RecentFile = Application.StartupPath + "//recent.txt";
        private string RecentOpened = Application.StartupPath + "//recentopened.txt";
        private List<string> RecentOp = new List<string>();
        int ntodownload = 0;
        private bool Need4Update=true;
        private wEditor.Extended.dbHelper dbHelper;
        private System.Windows.Forms.Timer ScreenShotTimer;
        private string ServerMessage = string.Empty;
        const string MenuName = "*\\shellex\\ContextMenuHandlers\\RapierEditor";
        List<string> RootIterations=new List<string>();
        int Prove=0;
        int MaxProve = 5;
        string _attrib = string.Empty;
        /// <summary>
        /// Both timers are only created here; their interval, Tick handler and start are not set on
        /// these lines.
        /// </summary>
        System.Windows.Forms.Timer UpdateViews = new System.Windows.Forms.Timer();
        System.Windows.Forms.Timer UpdateCodes = new System.Windows.Forms.Timer();
        private bool html_cansend = true;
        private bool edit_cansend = true;
        private bool FILEADDING = false;
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Throws NullReferenceException when no file is loaded, because inEdit is read without a
        /// check.
        /// </summary>
        internal string GeFile()
        {
           return inEdit.FileName;
        }

        /// <summary>
        /// Gives other classes the Scintilla control, so they edit the same document this form
        /// shows.
        /// </summary>
        internal Scintilla getEditor()
        {
            return editor;
        }
        #endregion

        private Panel FTPPanel;
        private StatusStrip statusStrip1;
        private ToolStrip FTPTOOlstTRIP;
        private Panel PanelEditor;
        private ToolStrip FileToolStrip;
        private ContextMenuStrip contextMenuStrip1;
        private ToolStripMenuItem gotoBraceToolStripMenuItem;
        private ToolStripMenuItem saveToolStripMenuItem;
        private ToolStripMenuItem selectAllToolStripMenuItem;
        private ToolStripStatusLabel statusText;
        private ToolStripButton ftpServAdd;
        private ToolStripDropDownButton ServerList;
        private ServerListView listServer;
        private ToolStripStatusLabel toolSpot;
        private ToolStripProgressBar toolStripProgressBar1;
        private ToolStripStatusLabel ProgLab;
        private ToolStripButton BGWorkerENAB;
        private System.ComponentModel.BackgroundWorker backgroundWorker1;
        private Panel LeftPanel;
        private ToolStripButton StopWorker;
        private System.ComponentModel.BackgroundWorker WebWorker;
        private ToolStripButton MakeFolderBTN;
        private ToolStripButton MakeFileBTN;
        private OpenFileDialog openFileDialog1;
        private FolderBrowserDialog folderBrowserDialog1;
        private SplitContainer splitContainer1;
        private ContextMenuStrip FileContextMenuStrip;
        private ToolStripMenuItem uploadToolStripMenuItem;
        private ToolStripMenuItem editToolStripMenuItem;
        private ToolStripMenuItem setAsFavoriteToolStripMenuItem;
        private wEditor.Extended.StringMan stringMan1;
        private ToolStrip toolStrip1;
        private ToolStripButton SniAdd;
        private ToolStripButton SniRemove;
        private ToolStripButton toolSUpload;
        private ContextMenuStrip ServerMenuStrip;
        private ToolStripMenuItem xdeleteToolStripMenuItem;
        private ToolStripMenuItem xeditToolStripMenuItem1;
        private ToolStripMenuItem xmakeFolderToolStripMenuItem;
        private ToolStripMenuItem xmakeFileToolStripMenuItem;
        private ToolStripMenuItem xrenameToolStripMenuItem;
        private ToolStripMenuItem xdownloadToolStripMenuItem;
        private ColorDialog colorDialog1;
        private ToolStripButton LeftToggle;
        private ToolStripButton OpenFile;
        private ToolStripButton NewFile;
        private ToolStripButton DiskSave;
        private ToolStripButton FindButton;
        private ToolStripButton Undo;
        private ToolStripButton Redo;
        private ToolStripTextBox SpinColor;
        private ToolStripTextBox ColorAlpha;
        private ToolStripSeparator toolStripSeparator1;
        private ToolStripButton MinimizeSel;
        private ToolStrip MenuStrip;
        private ToolStripButton SaveAS;
        private ToolStripTextBox SearchSnip;
        private ToolStripButton BeautyIT;
        private ToolStripStatusLabel PixelInfo;
        private ToolStripButton ModeChanger;
        private System.Windows.Forms.Timer timer1;
        private ToolStripButton LoseBtn;
        private ToolStripButton checkUpdate;
        private NotifyIcon RapNotify;
        private ToolStripButton BtnUpdate;
        private ToolStripDropDownButton NewOpen;
        private Ghostbox ghostbox1;
        private ToolStripButton SmallCaps;
        private ToolStripButton UpperCaps;
        private ToolStripButton ZoomIn;
        private ToolStripButton ZoomOut;
        private ToolStripButton OpenBrowser;
        private ToolStripSeparator toolStripSeparator2;
        private ToolStripDropDownButton PlugTools;
        private ToolStripButton getScreen;
        private Panel panelHtml;
        private SplitContainer AllSplit;
        private ContextMenuStrip editorContex;
        private ToolStripMenuItem hTMLComposerToolStripMenuItem;
        private SplitContainer splitContainer2;
        private ToolStrip toolStrip3;
        private ToolStripButton CLEAN;
        private ToolStripButton EU;
        private ToolStrip toolStrip2;
        private ToolStripButton TOHTML;
        private ToolStripButton FORM;
        private ToolStripButton TEXTBOX;
        private System.Windows.Forms.HtmlEditor htmlEditor1;
        private ToolStripSeparator toolStripSeparator3;
        private ToolStripButton ER;
        private ToolStripSeparator toolStripSeparator5;
        private ToolStripButton EB;
        private ToolStripButton EI;
        private ToolStripButton EUN;
        private ToolStripSeparator toolStripSeparator6;
        private ToolStripButton TL;
        private ToolStripButton TC;
        private ToolStripButton TR;
        private ToolStripButton TJ;
        private ToolStripSeparator toolStripSeparator7;
        private ToolStripComboBox FontBox;
        private ToolStripButton FB;
        private ToolStripButton FF;
        private ToolStripSeparator toolStripSeparator8;
        private ToolStripButton LNK;
        private ToolStripButton ULK;
        private ToolStripSeparator toolStripSeparator9;
        private ToolStripButton TEXTAREA;
        private ToolStripButton TXP;
        private ToolStripButton TXM;
        private ToolStripSeparator toolStripSeparator10;
        private ToolStripButton COMPSHOW;
        private ToolStripSeparator toolStripSeparator12;
        private ToolStripButton CHECKBOX;
        private ToolStripButton RADIOBUTTON;
        private ToolStripButton BUTTON;
        private ToolStripButton F12;
        private ToolStripButton F66;
        private ToolStripButton F48;
        private ToolStripButton F84;
        private ToolStripButton F3333;
        private ToolStripButton F444;
        private ToolStripButton F39;
        private ToolStripButton F93;
        private ToolStripSeparator toolStripSeparator13;
        private ToolStripMenuItem tagliaToolStripMenuItem;
        private ToolStripMenuItem copiaToolStripMenuItem;
        private ToolStripMenuItem incollaToolStripMenuItem;
        private ToolStripMenuItem selezionaTuttoToolStripMenuItem;
        private ToolStripSeparator toolStripSeparator15;
        private ToolStripSeparator toolStripSeparator16;
        private ToolStrip toolStrip5;
        private ToolStripButton textBold;
        private ToolStripButton textItalic;
        private ToolStripButton textStrike;
        private ToolStripSeparator toolStripSeparator17;
        private ToolStripButton textH1;
        private ToolStripButton textH2;
        private ToolStripButton textH3;
        private ToolStripButton textH4;
        private ToolStripButton textH5;
        private ToolStripButton textH6;
        private ToolStripSeparator toolStripSeparator18;
        private ToolStripButton textImage;
        private ToolStripButton textEmail;
        private ToolStripButton textYoutube;
        private ToolStripSeparator toolStripSeparator19;
        private ToolStripButton textDiv;
        private ToolStripButton TYPEFILE;
        private ToolStripButton textLINK;
        private ToolStripButton textHR;
        private ToolStripButton textList;
        private ToolStripButton textSpace;
        private ToolStripButton TOEDITO;
        private ToolStripButton SeoAnalys;
        private SplitContainer splitContainer3;
        private ToolStrip toolStrip6;
        private ImageList imageList1;
        private ListBox listBox1;
        private ToolStripButton seoAutoCC;
        private ToolStripButton grapCodeFromIN;
        private TextBox SeoRSTXT;
        private PropertyGrid propertyGridHTML;
        private ToolStripButton toolStripUNCOMM;
        private ToolStripSeparator toolStripSeparator4;
        private ToolStripMenuItem insertSnipsetToolStripMenuItem;
        private ToolStripButton SELECT;
        private ToolStripButton dbCHelper;
        private ToolStripSeparator toolStripSeparator11;
        private ToolStripStatusLabel toolStripDoUpdate;
        private ToolStripSeparator toolStripSeparator14;
        private ToolStripSeparator toolStripSeparator20;
        private Panel panel1FILE;
        private wEditor.Extended.StringMan stringMan2;
        private ToolStripButton toolStripButton1;
        private ToolTip toolTip1;
        private ToolStripLabel toolStripLabel1;
        private ToolStripButton FTPHIDE;
        private SplitContainer splitContainer4;
        private SplitContainer splitContainer5;
        private SplitContainer splitContainer6;
        private SplitContainer splitContainer7;
        private wEditor.Extended.NotifyListbox notifyList;
        private ToolStrip toolStrip4;
        private ToolStripButton toolStripButton2;
        private ToolStripButton toolStripButton3;
        private ToolStripButton toolSEXEC;
        private ToolStripDropDownButton toolStripDropDownExe;
        private SplitContainer splitContainer8;
        private ToolStrip toolStrip7;
        private ToolStripButton toolStripButton4;
        private ToolStripButton toolStripButton5;
        private ToolStripButton GETSVN;
        private ToolStripButton InsertImage;
        private ToolStripButton toolStripButton7;
        private ToolStripButton toolStripBSaveas;
        private ToolStripButton toolStripButton8;
        private Panel panel2Proj;
        private System.Windows.Forms.Timer ConsoleUI;
        private ToolStripButton toolStripButton9;
        private ConsoleControl.ConsoleControl CMDControl1;
        private ToolStrip toolSCMDT;
        private StatusStrip statusStrip2;
        private ToolStripStatusLabel CMDTarget;
        private ToolStripButton ADDCMD;
        private Panel panel2;
        private ToolStrip toolStrip8;
        private ToolStripButton InspectoReload;
        private Panel panel1;
        private wEditor.Extended.StringMan stringMan3;
        private ToolStripLabel toolStripLabel2;
        private ToolStrip toolStrip9;
        private ToolStripButton StringManClean;
        private ToolStripLabel toolStripLabel3;
        private ToolStripButton SetMultiSel;
        private StatusStrip statusStrip3;
        private ToolStripStatusLabel textStatusFTP2;
        private ToolStripStatusLabel toolStripStatusLabel3;
        private ToolStripProgressBar FTPProgressBar;
        private ToolStripButton toolFSC;
        private ToolStripSeparator toolStripSeparator22;
        private ToolStripSeparator toolStripSeparator23;
        private ToolStripSeparator toolStripSeparator21;
        private ContextMenuStrip contextMenuTSFILE;
        private ToolStripMenuItem chiudiToolStripMenuItem;
        private ToolStripMenuItem chiToolStripMenuItem;
        private ToolStripSeparator toolStripSeparator24;
        private ToolStripMenuItem closeAllToLeftToolStripMenuItem;
        private ToolStripMenuItem closeAllToRightToolStripMenuItem;
        private ToolStripSeparator toolStripSeparator25;
        private ToolStripMenuItem copiaNomeFileToolStripMenuItem;
        private ToolStripMenuItem openInExplorerToolStripMenuItem;
        private ToolStripButton InserTable;
        private ToolStripDropDownButton InserTable2;

        /// <summary>
        /// Windows Forms needs a single-threaded apartment for the clipboard, drag and drop and the
        /// common dialogs.
        /// </summary>
        [STAThread]
        public static void Main(string[] args)
        {
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            // BackgroundWorker gets its context from AsyncOperationManager. Setting it before the
            // form exists makes the progress and completion events of the workers on this form run
            // on the UI thread.
            System.ComponentModel.AsyncOperationManager.SynchronizationContext = new WindowsFormsSynchronizationContext();
            // The arguments reach the constructor, which opens each one after the controls are
            // built.
            Application.Run(new Form1(args));
        }

        /// <summary>
        /// args defaults to null so the form can be built with no arguments; the constructor checks
        /// for both null and an empty array.
        /// </summary>
        public Form1(string[] args = null)
        {
            // Must run first: every following line uses controls that InitializeComponent creates.
            InitializeComponent();
            WindowState = FormWindowState.Normal;
            StartPosition = FormStartPosition.WindowsDefaultBounds;
            // The saved bounds are used only when they are not empty and overlap the working area
            // of some screen. For example, bounds saved at X = 2500 on a second monitor are
            // dropped once only one 1920-pixel screen is connected, so the window cannot open
            // off-screen.
            if (Settings.Default.WindowPosition != Rectangle.Empty && IsVisibleOnAnyScreen(Settings.Default.WindowPosition))
            {
                StartPosition = FormStartPosition.Manual;
                DesktopBounds = Settings.Default.WindowPosition;
                // WindowState is restored after DesktopBounds, so a maximized window keeps its
                // saved normal bounds when it is restored.
                WindowState = Settings.Default.WindowState;
            }
            else
            {
                StartPosition = FormStartPosition.WindowsDefaultLocation;
                // Fallback path: the position is left to Windows but the saved size is still
                // applied; when nothing was saved this is the default size.
                Size = Settings.Default.WindowPosition.Size;
            }
            // These handlers are attached in code rather than by the designer, so they work only
            // after InitializeComponent has created listServer and FileToolStrip.
            FileToolStrip.ItemAdded += new ToolStripItemEventHandler(FileToolStrip_ItemAdded);          
            listServer.EnabledChanged += new EventHandler(ListServer_EnabledChanged);
            listServer.MouseDown += new MouseEventHandler(this.ListServer_MouseDown1);
            listServer.KeyDown += new KeyEventHandler(ListServer_KeyDown);          
            // The folder view is created here and docked to fill panel1FILE; its MouseDown goes to
            // FileView_MouseDown.
            fileView = new FolderView();
            panel1FILE.Controls.Add(fileView);
            // The HTML editor pane starts collapsed or open as it was left, according to the
            // HtmlEditorClosed setting.
            splitContainer2.Panel2Collapsed = Settings.Default.HtmlEditorClosed;
            fileView.Show();
            fileView.Dock = DockStyle.Fill;
            fileView.MouseDown+= new MouseEventHandler(FileView_MouseDown);
            this.DoubleBuffered = true;
            FindeForm = new GhostReplace();
            FindeForm.Owner = this;
            dbHelper = new wEditor.Extended.dbHelper();
            
            // Extensions are stored with the dot; ".htaccess" is held as a whole extension, the
            // way Path.GetExtension returns it for a file with that name.
            AllowedFiles.Add(".php");
            AllowedFiles.Add(".js");
            AllowedFiles.Add(".css");
            AllowedFiles.Add(".html");
            AllowedFiles.Add(".htm");
            AllowedFiles.Add(".txt");
            AllowedFiles.Add(".htaccess");
            AllowedFiles.Add(".txt");
            AllowedFiles.Add(".log");
            AllowedFiles.Add(".py");
            AllowedFiles.Add(".json");
            AllowedFiles.Add(".log");
            AllowedFiles.Add(".asp");
            AllowedFiles.Add(".scss");
            AllowedFiles.Add(".do");
            AllowedFiles.Add(".aspx");
            AllowedFiles.Add(".jspx");
            AllowedFiles.Add(".php3");
            AllowedFiles.Add(".inc");           
            AllowedFiles.Add(".xhtml");
            AllowedFiles.Add(".manifest");
            FileContextMenuStrip.VisibleChanged += new EventHandler(FileContextMenuStrip_VisibleChanged);
            SearchSnip.TextChanged += new EventHandler(SearchSnip_TextChanged);
            Associate();           
            // Each argument goes to OpenFileCMD in the given order; when args is null or empty
            // this step is skipped.
            if (args != null && args.Length != 0)
            {
                foreach (string s in args)
                {
                    OpenFileCMD(s);
                }
            }
            // InitDraw runs last, after the files from the arguments have been opened.
            InitDraw();
        }

        /// <summary>
        /// Returns true at the first screen whose working area (the screen minus the taskbar)
        /// overlaps rect, even by one pixel; returns false when no screen does.
        /// </summary>
        private bool IsVisibleOnAnyScreen(Rectangle rect)
        {
            foreach (Screen screen in Screen.AllScreens)
            {
                if (screen.WorkingArea.IntersectsWith(rect))
                {
                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// Sets up the HTML tools, the plugin menu, the composer toolbar handlers, the XML helper
        /// and the external-process menu, in that order.
        /// </summary>
        private void ExtraTOOLS()
        {
            // The resource text is read line by line; blank lines still add an empty string to
            // HtmlTAG.
            using (StringReader stringReader = new StringReader(wEditor.Properties.Resources.html1))
            {
                string line;
                while ((line = stringReader.ReadLine()) != null)
                {
                    this.HtmlTAG.Add(line.Trim());
                }
            }
            // The plugin drop-down is removed from the menu strip when no plugin gave a menu.
            int nPlug = 0;
            // Plugins are DLL files in a "plugins" folder next to the executable; when the folder
            // is missing nPlug stays 0.
            if (Directory.Exists(Application.StartupPath + "//plugins"))
            {
                foreach (string f in Directory.GetFiles(Application.StartupPath + "//plugins", "*.dll"))
                {
                    // A DLL that cannot be loaded or reflected is skipped silently and is not
                    // counted. A DLL that loads but has no public static methods is still added
                    // and counted, with an empty submenu.
                    try
                    {
                        ToolStripMenuItem pluginItem = new ToolStripMenuItem();
                        pluginItem.Text = Path.GetFileNameWithoutExtension(f);
                        
                        // Only the first type returned by GetTypes is read; each of its public
                        // static methods becomes one submenu item.
                        Assembly assembly = Assembly.LoadFrom(f);
                        foreach (MethodInfo method in assembly.GetTypes()[0].GetMethods(BindingFlags.Static | BindingFlags.Public))
                        {
                            ToolStripMenuItem methodItem = new ToolStripMenuItem(method.Name);
                            // Name holds the DLL path and Text the method name, so the shared
                            // Olew_Click handler gets both from the clicked item.
                            methodItem.Name = f;
                            methodItem.Click += new EventHandler(Olew_Click);
                            pluginItem.DropDown.Items.Add(methodItem);
                        }
                        PlugTools.DropDownItems.Add(pluginItem);
                        nPlug++;
                    }
                    catch (Exception ex)
                    {
                    }
                }
            }           
            if (nPlug == 0)
            {
                MenuStrip.Items.Remove(PlugTools);
            }
            // EditorON is called before the UpdateUI and GotFocus handlers are attached to
            // htmlEditor1.
            this.htmlEditor1.EditorON();
            this.htmlEditor1.UpdateUI += new EventHandler(HtmlEditor1_UpdateUI);
            this.htmlEditor1.GotFocus += new EventHandler(HtmlEditor1_GotFocus);
            // Fixed list of font names for the composer font box; the list is not read from the
            // installed fonts.
            FontBox.Items.AddRange(new object[]{
            "Arial",
                "Calibri",
                "Cambria",
                "Segoe UI",
                "Courier New",
                "Georgia",
                "Times New Roman",
                "Trebuchet MS",
                "Verdana",
                "Tahoma",
                "Microsoft Sans Serif"});

            // Every item on toolStrip2 and toolStrip5 gets the same drag and click handlers;
            // Item_Click1 tells the buttons apart by their Name.
            foreach (ToolStripItem ptoolbutt in this.toolStrip2.Items)
            {
                ptoolbutt.MouseDown += new MouseEventHandler(this.Item_MouseDown);
                ptoolbutt.AllowDrop = true;
                ptoolbutt.MouseUp += new MouseEventHandler(this.Item_MouseUp);
                ptoolbutt.MouseMove += new MouseEventHandler(this.Item_MouseMove);
                ptoolbutt.Click += new EventHandler(this.Item_Click1);
            }
            foreach (ToolStripItem ptoolbutt in this.toolStrip5.Items)
            {
                ptoolbutt.MouseDown += new MouseEventHandler(this.Item_MouseDown);
                ptoolbutt.AllowDrop = true;
                ptoolbutt.MouseUp += new MouseEventHandler(this.Item_MouseUp);
                ptoolbutt.MouseMove += new MouseEventHandler(this.Item_MouseMove);
                ptoolbutt.Click += new EventHandler(this.Item_Click1);
            }
            // GetINFOABOUT uses XMLHelper, so it depends on ExtraTOOLS having run first.
            XMLHelper = new XMLHELPER();
            LOADPROCESSCO();
        }

        private void ConsoleControl1_OnConsoleOutput(object sender, ConsoleEventArgs args)
        {
        }

        /// <summary>
        /// Fills the drop-down with one entry per process that CoProcess loads. The old items are
        /// cleared first, so calling this again does not create duplicates, and the button is
        /// hidden when the dictionary is empty.
        /// </summary>
        private void LOADPROCESSCO()
        {
            CoProcess procele = CoProcess.Instance();
            procele.Load();
            this.toolStripDropDownExe.DropDownItems.Clear();
            if (procele.ProcesDictionary.Count > 0)
            {
                foreach (RapierProcess rw in procele.ProcesDictionary.Values)
                {
                    ToolStripMenuItem BRT = new ToolStripMenuItem();
                    BRT.Text = rw.Display;
                    // Tag holds the whole RapierProcess, which Copro_Click reads back from the
                    // clicked item.
                    BRT.Tag = rw;                    
                    // The menu icon is taken from the program file named in Application.
                    BRT.Image =  IconExtractor.GetIcon(rw.Application, true).ToBitmap();
                    BRT.Click += new EventHandler(Copro_Click);
                    this.toolStripDropDownExe.DropDownItems.Add(BRT);
                }
                toolStripDropDownExe.Visible = true;
            }
            else
            {
                toolStripDropDownExe.Visible = false;
            }
        }

        /// <summary>
        /// Runs the chosen external program on the editor text and waits for its output on the UI
        /// thread.
        /// </summary>
        private void Copro_Click(object sender, EventArgs e)
        {
            ToolStripMenuItem rtoolitem = sender as ToolStripMenuItem;      
            RapierProcess dep = (RapierProcess)rtoolitem.Tag;
            if (editor != null)
            {
                // When the configured program file does not exist, the click does nothing and
                // shows no message.
                if (File.Exists(dep.Application))
                {
                    String FileName = String.Empty;
                    // The selection is used when there is one; otherwise the whole document is
                    // used.
                    String Text = String.IsNullOrEmpty(editor.SelectedText)?editor.Text:editor.SelectedText;
                    // In FILE mode the text is written to a temporary file with a GUID name, and
                    // the file path is passed to the program. In the other mode the text itself
                    // becomes the argument. For example, with Arguments "-q" in FILE mode the
                    // command line is "-q <temp>\<guid>.txt".
                    if (dep.Mode == RapierProcess.PROCESSOMODE.FILE)
                    {
                        FileName = Path.GetTempPath() + Guid.NewGuid().ToString() + ".txt";
                        using (StreamWriter sw = new StreamWriter(FileName))
                        {
                            sw.Write(Text);
                        }
                    }else {
                        FileName = Text;
                    }
                   // A trailing space is added only when Arguments is not empty, so no leading
                   // space appears when there are no arguments.
                   string args = String.IsNullOrEmpty(dep.Arguments)?"":dep.Arguments + " ";
                    Process proc = new Process();
                    proc.StartInfo.FileName = dep.Application;
                    proc.StartInfo.Arguments = args + FileName;
                    // UseShellExecute has to be false for RedirectStandardOutput to take effect.
                    proc.StartInfo.UseShellExecute = false;
                    proc.StartInfo.RedirectStandardOutput = true;
                    proc.Start();
                    // ReadToEnd blocks until the program closes its output, so the window stops
                    // responding while the program runs.
                    string output = proc.StandardOutput.ReadToEnd();
                    proc.Dispose();
                    // The undo action is opened and closed around the update, so a replacement of
                    // the text can be undone in one step.
                    editor.BeginUndoAction();
                    // Output goes either to the notification list or replaces the text that was
                    // sent: the selection, or the whole editor text when nothing was selected.
                    if (dep.Target == RapierProcess.OUTARGET.MESSAGES) this.ADD2NOT(output, Notify.INFO);else Action(output);
                    editor.EndUndoAction();
                    // The temporary file is deleted only after the output has been read, since the
                    // program uses it until then.
                    if (dep.Mode == RapierProcess.PROCESSOMODE.FILE) File.Delete(FileName);

                }
            }           
        }
        /// <summary>
        /// Uses the helper created at the end of ExtraTOOLS, which must have run first.
        /// </summary>
        internal string GetINFOABOUT(string keyword,int lexer)
        {
            return XMLHelper.GetINFO(keyword, lexer);
        }

        //TOOLSTRIP ITEMS IN HTMLCOMPOSER

        private void Item_Click1(object sender, EventArgs e)
        {
            // The clicked item's Name, together with the current selection, goes to SHTML.GetTAG.
            // A non-empty result replaces the selection, or is inserted at the caret when nothing
            // is selected. Any exception in the process is caught and ignored.
            try
            {                
                string name = (sender as ToolStripItem).Name;
                SHTML Tag = new SHTML();
                string test = Tag.GetTAG(name, editor.SelectedText);
                if (editor != null && test != "")
                {
                    if (editor.SelectedText != "")
                    {
                        editor.ReplaceSelection(test);
                    }
                    else if (editor != null)
                    {
                        editor.InsertTextANDGO(test);
                    }
                }
            }
            catch (Exception ex)
            {
            }
        }

        /// <summary>
        /// Opens the shared find form on the editor. A non-empty search term is also put in
        /// ghostbox1 and passed to AddToMat.
        /// </summary>
        internal void FindIT(string search)
        {
            FindeForm.ShowSet(finder,editor, search);
            if(!String.IsNullOrEmpty(search))
            {
                ghostbox1.Text = search;
                ghostbox1.AddToMat(search);
            }
        }

        /// <summary>
        /// When a file whose mode is DATABASE is being edited, its Editor content is loaded into
        /// the HTML editor each time that editor gets focus.
        /// </summary>
        private void HtmlEditor1_GotFocus(object sender, EventArgs e)
        {
            if(inEdit!=null)
            {
                if(inEdit.Filemode == wEditor.Extended.TsFile.eFileMode.DATABASE)
                {
                    htmlEditor1.InsertHTML(inEdit.Editor, true, false);
                }
            }
        }

        /// <summary>
        /// Adds seven hidden toolbars docked at the bottom of the HTML pane, one per tag name. Each
        /// toolbar's Tag holds the tag name, so other code can find a toolbar by its tag.
        /// </summary>
        private void GenerateTOOLSHTML()
        {
            string[] tagNames = "IMG|A|TEXTAREA|BUTTON|INPUT|DIV|P".Split('|');
            foreach (string Tag in tagNames)
            {
                ToolStrip wPanel = new ToolStrip();
                this.splitContainer2.Panel2.Controls.Add(wPanel);
                wPanel.Dock = DockStyle.Bottom;
                wPanel.GripStyle = ToolStripGripStyle.Hidden;
                wPanel.RenderMode = ToolStripRenderMode.System;
                wPanel.Tag = Tag;
                wPanel.Hide();                
            }
        }


        /// <summary>
        /// The sender's Tag names the attribute and its Text gives the value, set on the element
        /// active in the HTML editor. BODY is skipped, and an empty value is ignored, so the
        /// attribute is not cleared from here. Sync is called only when the code editor has a
        /// selection.
        /// </summary>
        private void Item_TextChanged(object sender, EventArgs e)
        {            
            if (htmlEditor1.ActiveElement != null)
            {
                if (!(htmlEditor1.ActiveElement.TagName == "BODY"))
                {                   
                    string att = (sender as ToolStripItem).Tag.ToString();
                    string textupdated = (sender as ToolStripItem).Text;
                    if (textupdated != "")
                    {                        
                        htmlEditor1.ActiveElement.SetAttribute(att, textupdated);
                        if (editor.SelectedText != "")
                        {                         
                            Sync();
                        }
                    }
                }
            }
        }
    }
}
