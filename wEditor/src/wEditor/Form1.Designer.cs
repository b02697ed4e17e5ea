namespace wEditor
{
    public partial class Form1 : global::System.Windows.Forms.Form
    {
        private void InitializeComponent()
        {
            components = new global::System.ComponentModel.Container();
            global::System.ComponentModel.ComponentResourceManager resources = new global::System.ComponentModel.ComponentResourceManager(typeof(Form1));
            FTPPanel = new global::System.Windows.Forms.Panel();
            splitContainer1 = new global::System.Windows.Forms.SplitContainer();
            statusStrip3 = new global::System.Windows.Forms.StatusStrip();
            textStatusFTP2 = new global::System.Windows.Forms.ToolStripStatusLabel();
            toolStripStatusLabel3 = new global::System.Windows.Forms.ToolStripStatusLabel();
            FTPProgressBar = new global::System.Windows.Forms.ToolStripProgressBar();
            listServer = new ServerListView();
            FTPTOOlstTRIP = new global::System.Windows.Forms.ToolStrip();
            ServerList = new global::System.Windows.Forms.ToolStripDropDownButton();
            StopWorker = new global::System.Windows.Forms.ToolStripButton();
            BGWorkerENAB = new global::System.Windows.Forms.ToolStripButton();
            ftpServAdd = new global::System.Windows.Forms.ToolStripButton();
            MakeFolderBTN = new global::System.Windows.Forms.ToolStripButton();
            MakeFileBTN = new global::System.Windows.Forms.ToolStripButton();
            toolSUpload = new global::System.Windows.Forms.ToolStripButton();
            panel1FILE = new global::System.Windows.Forms.Panel();
            stringMan2 = new global::wEditor.Extended.StringMan();
            statusStrip1 = new global::System.Windows.Forms.StatusStrip();
            statusText = new global::System.Windows.Forms.ToolStripStatusLabel();
            toolSpot = new global::System.Windows.Forms.ToolStripStatusLabel();
            PixelInfo = new global::System.Windows.Forms.ToolStripStatusLabel();
            ProgLab = new global::System.Windows.Forms.ToolStripStatusLabel();
            toolStripDoUpdate = new global::System.Windows.Forms.ToolStripStatusLabel();
            toolStripProgressBar1 = new global::System.Windows.Forms.ToolStripProgressBar();
            PanelEditor = new global::System.Windows.Forms.Panel();
            FileToolStrip = new global::System.Windows.Forms.ToolStrip();
            contextMenuStrip1 = new global::System.Windows.Forms.ContextMenuStrip(components);
            saveToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
            gotoBraceToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
            selectAllToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
            backgroundWorker1 = new global::System.ComponentModel.BackgroundWorker();
            LeftPanel = new global::System.Windows.Forms.Panel();
            panel2 = new global::System.Windows.Forms.Panel();
            toolStrip8 = new global::System.Windows.Forms.ToolStrip();
            InspectoReload = new global::System.Windows.Forms.ToolStripButton();
            toolStripLabel2 = new global::System.Windows.Forms.ToolStripLabel();
            SetMultiSel = new global::System.Windows.Forms.ToolStripButton();
            panel1 = new global::System.Windows.Forms.Panel();
            toolStrip9 = new global::System.Windows.Forms.ToolStrip();
            StringManClean = new global::System.Windows.Forms.ToolStripButton();
            toolStripLabel3 = new global::System.Windows.Forms.ToolStripLabel();
            stringMan3 = new global::wEditor.Extended.StringMan();
            toolStrip1 = new global::System.Windows.Forms.ToolStrip();
            SniAdd = new global::System.Windows.Forms.ToolStripButton();
            SearchSnip = new global::System.Windows.Forms.ToolStripTextBox();
            SniRemove = new global::System.Windows.Forms.ToolStripButton();
            stringMan1 = new global::wEditor.Extended.StringMan();
            WebWorker = new global::System.ComponentModel.BackgroundWorker();
            openFileDialog1 = new global::System.Windows.Forms.OpenFileDialog();
            folderBrowserDialog1 = new global::System.Windows.Forms.FolderBrowserDialog();
            FileContextMenuStrip = new global::System.Windows.Forms.ContextMenuStrip(components);
            uploadToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
            editToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
            setAsFavoriteToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
            ServerMenuStrip = new global::System.Windows.Forms.ContextMenuStrip(components);
            xdeleteToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
            xeditToolStripMenuItem1 = new global::System.Windows.Forms.ToolStripMenuItem();
            xmakeFolderToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
            xmakeFileToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
            xrenameToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
            xdownloadToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
            colorDialog1 = new global::System.Windows.Forms.ColorDialog();
            LeftToggle = new global::System.Windows.Forms.ToolStripButton();
            OpenFile = new global::System.Windows.Forms.ToolStripButton();
            NewFile = new global::System.Windows.Forms.ToolStripButton();
            DiskSave = new global::System.Windows.Forms.ToolStripButton();
            FindButton = new global::System.Windows.Forms.ToolStripButton();
            Undo = new global::System.Windows.Forms.ToolStripButton();
            Redo = new global::System.Windows.Forms.ToolStripButton();
            SpinColor = new global::System.Windows.Forms.ToolStripTextBox();
            ColorAlpha = new global::System.Windows.Forms.ToolStripTextBox();
            toolStripSeparator1 = new global::System.Windows.Forms.ToolStripSeparator();
            MinimizeSel = new global::System.Windows.Forms.ToolStripButton();
            MenuStrip = new global::System.Windows.Forms.ToolStrip();
            NewOpen = new global::System.Windows.Forms.ToolStripDropDownButton();
            toolStripBSaveas = new global::System.Windows.Forms.ToolStripButton();
            SaveAS = new global::System.Windows.Forms.ToolStripButton();
            ghostbox1 = new Ghostbox();
            BeautyIT = new global::System.Windows.Forms.ToolStripButton();
            FTPHIDE = new global::System.Windows.Forms.ToolStripButton();
            ModeChanger = new global::System.Windows.Forms.ToolStripButton();
            LoseBtn = new global::System.Windows.Forms.ToolStripButton();
            BtnUpdate = new global::System.Windows.Forms.ToolStripButton();
            checkUpdate = new global::System.Windows.Forms.ToolStripButton();
            OpenBrowser = new global::System.Windows.Forms.ToolStripButton();
            SmallCaps = new global::System.Windows.Forms.ToolStripButton();
            UpperCaps = new global::System.Windows.Forms.ToolStripButton();
            toolStripSeparator2 = new global::System.Windows.Forms.ToolStripSeparator();
            ZoomIn = new global::System.Windows.Forms.ToolStripButton();
            ZoomOut = new global::System.Windows.Forms.ToolStripButton();
            PlugTools = new global::System.Windows.Forms.ToolStripDropDownButton();
            getScreen = new global::System.Windows.Forms.ToolStripButton();
            toolStripSeparator14 = new global::System.Windows.Forms.ToolStripSeparator();
            COMPSHOW = new global::System.Windows.Forms.ToolStripButton();
            toolStripSeparator16 = new global::System.Windows.Forms.ToolStripSeparator();
            SeoAnalys = new global::System.Windows.Forms.ToolStripButton();
            toolStripSeparator20 = new global::System.Windows.Forms.ToolStripSeparator();
            grapCodeFromIN = new global::System.Windows.Forms.ToolStripButton();
            toolStripSeparator4 = new global::System.Windows.Forms.ToolStripSeparator();
            toolStripUNCOMM = new global::System.Windows.Forms.ToolStripButton();
            toolStripSeparator11 = new global::System.Windows.Forms.ToolStripSeparator();
            dbCHelper = new global::System.Windows.Forms.ToolStripButton();
            toolStripSeparator22 = new global::System.Windows.Forms.ToolStripSeparator();
            toolStripButton1 = new global::System.Windows.Forms.ToolStripButton();
            toolStripLabel1 = new global::System.Windows.Forms.ToolStripLabel();
            toolStripSeparator23 = new global::System.Windows.Forms.ToolStripSeparator();
            toolSEXEC = new global::System.Windows.Forms.ToolStripButton();
            toolStripDropDownExe = new global::System.Windows.Forms.ToolStripDropDownButton();
            toolStripSeparator21 = new global::System.Windows.Forms.ToolStripSeparator();
            toolFSC = new global::System.Windows.Forms.ToolStripButton();
            toolStripButton7 = new global::System.Windows.Forms.ToolStripButton();
            toolStripButton8 = new global::System.Windows.Forms.ToolStripButton();
            timer1 = new global::System.Windows.Forms.Timer(components);
            RapNotify = new global::System.Windows.Forms.NotifyIcon(components);
            panelHtml = new global::System.Windows.Forms.Panel();
            AllSplit = new global::System.Windows.Forms.SplitContainer();
            splitContainer2 = new global::System.Windows.Forms.SplitContainer();
            splitContainer3 = new global::System.Windows.Forms.SplitContainer();
            SeoRSTXT = new global::System.Windows.Forms.TextBox();
            listBox1 = new global::System.Windows.Forms.ListBox();
            toolStrip6 = new global::System.Windows.Forms.ToolStrip();
            seoAutoCC = new global::System.Windows.Forms.ToolStripButton();
            toolStrip5 = new global::System.Windows.Forms.ToolStrip();
            textBold = new global::System.Windows.Forms.ToolStripButton();
            textItalic = new global::System.Windows.Forms.ToolStripButton();
            textStrike = new global::System.Windows.Forms.ToolStripButton();
            toolStripSeparator17 = new global::System.Windows.Forms.ToolStripSeparator();
            textH1 = new global::System.Windows.Forms.ToolStripButton();
            textH2 = new global::System.Windows.Forms.ToolStripButton();
            textH3 = new global::System.Windows.Forms.ToolStripButton();
            textH4 = new global::System.Windows.Forms.ToolStripButton();
            textH5 = new global::System.Windows.Forms.ToolStripButton();
            textH6 = new global::System.Windows.Forms.ToolStripButton();
            toolStripSeparator18 = new global::System.Windows.Forms.ToolStripSeparator();
            textImage = new global::System.Windows.Forms.ToolStripButton();
            textEmail = new global::System.Windows.Forms.ToolStripButton();
            textYoutube = new global::System.Windows.Forms.ToolStripButton();
            toolStripSeparator19 = new global::System.Windows.Forms.ToolStripSeparator();
            textDiv = new global::System.Windows.Forms.ToolStripButton();
            textLINK = new global::System.Windows.Forms.ToolStripButton();
            textHR = new global::System.Windows.Forms.ToolStripButton();
            textList = new global::System.Windows.Forms.ToolStripButton();
            textSpace = new global::System.Windows.Forms.ToolStripButton();
            toolStrip2 = new global::System.Windows.Forms.ToolStrip();
            TOHTML = new global::System.Windows.Forms.ToolStripButton();
            TOEDITO = new global::System.Windows.Forms.ToolStripButton();
            toolStripSeparator3 = new global::System.Windows.Forms.ToolStripSeparator();
            FORM = new global::System.Windows.Forms.ToolStripButton();
            TEXTBOX = new global::System.Windows.Forms.ToolStripButton();
            TEXTAREA = new global::System.Windows.Forms.ToolStripButton();
            CHECKBOX = new global::System.Windows.Forms.ToolStripButton();
            RADIOBUTTON = new global::System.Windows.Forms.ToolStripButton();
            BUTTON = new global::System.Windows.Forms.ToolStripButton();
            TYPEFILE = new global::System.Windows.Forms.ToolStripButton();
            SELECT = new global::System.Windows.Forms.ToolStripButton();
            toolStripSeparator12 = new global::System.Windows.Forms.ToolStripSeparator();
            F12 = new global::System.Windows.Forms.ToolStripButton();
            F66 = new global::System.Windows.Forms.ToolStripButton();
            F48 = new global::System.Windows.Forms.ToolStripButton();
            F84 = new global::System.Windows.Forms.ToolStripButton();
            F3333 = new global::System.Windows.Forms.ToolStripButton();
            F444 = new global::System.Windows.Forms.ToolStripButton();
            F39 = new global::System.Windows.Forms.ToolStripButton();
            F93 = new global::System.Windows.Forms.ToolStripButton();
            toolStripSeparator13 = new global::System.Windows.Forms.ToolStripSeparator();
            propertyGridHTML = new global::System.Windows.Forms.PropertyGrid();
            htmlEditor1 = new global::System.Windows.Forms.HtmlEditor();
            toolStrip3 = new global::System.Windows.Forms.ToolStrip();
            EU = new global::System.Windows.Forms.ToolStripButton();
            ER = new global::System.Windows.Forms.ToolStripButton();
            toolStripSeparator5 = new global::System.Windows.Forms.ToolStripSeparator();
            TXP = new global::System.Windows.Forms.ToolStripButton();
            TXM = new global::System.Windows.Forms.ToolStripButton();
            toolStripSeparator10 = new global::System.Windows.Forms.ToolStripSeparator();
            EB = new global::System.Windows.Forms.ToolStripButton();
            EI = new global::System.Windows.Forms.ToolStripButton();
            EUN = new global::System.Windows.Forms.ToolStripButton();
            toolStripSeparator6 = new global::System.Windows.Forms.ToolStripSeparator();
            TL = new global::System.Windows.Forms.ToolStripButton();
            TC = new global::System.Windows.Forms.ToolStripButton();
            TR = new global::System.Windows.Forms.ToolStripButton();
            TJ = new global::System.Windows.Forms.ToolStripButton();
            toolStripSeparator7 = new global::System.Windows.Forms.ToolStripSeparator();
            FontBox = new global::System.Windows.Forms.ToolStripComboBox();
            FB = new global::System.Windows.Forms.ToolStripButton();
            FF = new global::System.Windows.Forms.ToolStripButton();
            toolStripSeparator8 = new global::System.Windows.Forms.ToolStripSeparator();
            LNK = new global::System.Windows.Forms.ToolStripButton();
            ULK = new global::System.Windows.Forms.ToolStripButton();
            toolStripSeparator9 = new global::System.Windows.Forms.ToolStripSeparator();
            CLEAN = new global::System.Windows.Forms.ToolStripButton();
            InsertImage = new global::System.Windows.Forms.ToolStripButton();
            InserTable2 = new global::System.Windows.Forms.ToolStripDropDownButton();
            imageList1 = new global::System.Windows.Forms.ImageList(components);
            editorContex = new global::System.Windows.Forms.ContextMenuStrip(components);
            tagliaToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
            copiaToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
            incollaToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
            selezionaTuttoToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
            toolStripSeparator15 = new global::System.Windows.Forms.ToolStripSeparator();
            hTMLComposerToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
            insertSnipsetToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
            toolTip1 = new global::System.Windows.Forms.ToolTip(components);
            splitContainer4 = new global::System.Windows.Forms.SplitContainer();
            splitContainer5 = new global::System.Windows.Forms.SplitContainer();
            splitContainer8 = new global::System.Windows.Forms.SplitContainer();
            splitContainer6 = new global::System.Windows.Forms.SplitContainer();
            panel2Proj = new global::System.Windows.Forms.Panel();
            toolStrip7 = new global::System.Windows.Forms.ToolStrip();
            toolStripButton4 = new global::System.Windows.Forms.ToolStripButton();
            toolStripButton5 = new global::System.Windows.Forms.ToolStripButton();
            GETSVN = new global::System.Windows.Forms.ToolStripButton();
            toolStripButton9 = new global::System.Windows.Forms.ToolStripButton();
            splitContainer7 = new global::System.Windows.Forms.SplitContainer();
            toolStrip4 = new global::System.Windows.Forms.ToolStrip();
            toolStripButton2 = new global::System.Windows.Forms.ToolStripButton();
            toolStripButton3 = new global::System.Windows.Forms.ToolStripButton();
            notifyList = new global::wEditor.Extended.NotifyListbox();
            toolSCMDT = new global::System.Windows.Forms.ToolStrip();
            ADDCMD = new global::System.Windows.Forms.ToolStripButton();
            statusStrip2 = new global::System.Windows.Forms.StatusStrip();
            CMDTarget = new global::System.Windows.Forms.ToolStripStatusLabel();
            CMDControl1 = new global::ConsoleControl.ConsoleControl();
            ConsoleUI = new global::System.Windows.Forms.Timer(components);
            contextMenuTSFILE = new global::System.Windows.Forms.ContextMenuStrip(components);
            chiudiToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
            toolStripSeparator24 = new global::System.Windows.Forms.ToolStripSeparator();
            chiToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
            closeAllToLeftToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
            closeAllToRightToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
            toolStripSeparator25 = new global::System.Windows.Forms.ToolStripSeparator();
            copiaNomeFileToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
            openInExplorerToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
            InserTable = new global::System.Windows.Forms.ToolStripButton();
            FTPPanel.SuspendLayout();
            ((global::System.ComponentModel.ISupportInitialize)splitContainer1).BeginInit();
            splitContainer1.Panel1.SuspendLayout();
            splitContainer1.Panel2.SuspendLayout();
            splitContainer1.SuspendLayout();
            statusStrip3.SuspendLayout();
            FTPTOOlstTRIP.SuspendLayout();
            statusStrip1.SuspendLayout();
            contextMenuStrip1.SuspendLayout();
            LeftPanel.SuspendLayout();
            panel2.SuspendLayout();
            toolStrip8.SuspendLayout();
            panel1.SuspendLayout();
            toolStrip9.SuspendLayout();
            toolStrip1.SuspendLayout();
            FileContextMenuStrip.SuspendLayout();
            ServerMenuStrip.SuspendLayout();
            MenuStrip.SuspendLayout();
            ((global::System.ComponentModel.ISupportInitialize)AllSplit).BeginInit();
            AllSplit.Panel1.SuspendLayout();
            AllSplit.Panel2.SuspendLayout();
            AllSplit.SuspendLayout();
            ((global::System.ComponentModel.ISupportInitialize)splitContainer2).BeginInit();
            splitContainer2.Panel1.SuspendLayout();
            splitContainer2.Panel2.SuspendLayout();
            splitContainer2.SuspendLayout();
            ((global::System.ComponentModel.ISupportInitialize)splitContainer3).BeginInit();
            splitContainer3.Panel1.SuspendLayout();
            splitContainer3.Panel2.SuspendLayout();
            splitContainer3.SuspendLayout();
            toolStrip6.SuspendLayout();
            toolStrip5.SuspendLayout();
            toolStrip2.SuspendLayout();
            toolStrip3.SuspendLayout();
            editorContex.SuspendLayout();
            ((global::System.ComponentModel.ISupportInitialize)splitContainer4).BeginInit();
            splitContainer4.Panel1.SuspendLayout();
            splitContainer4.Panel2.SuspendLayout();
            splitContainer4.SuspendLayout();
            ((global::System.ComponentModel.ISupportInitialize)splitContainer5).BeginInit();
            splitContainer5.Panel1.SuspendLayout();
            splitContainer5.Panel2.SuspendLayout();
            splitContainer5.SuspendLayout();
            ((global::System.ComponentModel.ISupportInitialize)splitContainer8).BeginInit();
            splitContainer8.Panel1.SuspendLayout();
            splitContainer8.Panel2.SuspendLayout();
            splitContainer8.SuspendLayout();
            ((global::System.ComponentModel.ISupportInitialize)splitContainer6).BeginInit();
            splitContainer6.Panel1.SuspendLayout();
            splitContainer6.Panel2.SuspendLayout();
            splitContainer6.SuspendLayout();
            toolStrip7.SuspendLayout();
            ((global::System.ComponentModel.ISupportInitialize)splitContainer7).BeginInit();
            splitContainer7.Panel1.SuspendLayout();
            splitContainer7.Panel2.SuspendLayout();
            splitContainer7.SuspendLayout();
            toolStrip4.SuspendLayout();
            toolSCMDT.SuspendLayout();
            statusStrip2.SuspendLayout();
            contextMenuTSFILE.SuspendLayout();
            SuspendLayout();
            //
            // FTPPanel
            //
            FTPPanel.BackColor = global::System.Drawing.Color.LightGray;
            FTPPanel.Controls.Add(splitContainer1);
            FTPPanel.Dock = global::System.Windows.Forms.DockStyle.Fill;
            FTPPanel.Location = new global::System.Drawing.Point(0, 0);
            FTPPanel.Name = "FTPPanel";
            FTPPanel.Size = new global::System.Drawing.Size(250, 479);
            FTPPanel.TabIndex = 0;
            //
            // splitContainer1
            //
            splitContainer1.Dock = global::System.Windows.Forms.DockStyle.Fill;
            splitContainer1.Location = new global::System.Drawing.Point(0, 0);
            splitContainer1.Name = "splitContainer1";
            splitContainer1.Orientation = global::System.Windows.Forms.Orientation.Horizontal;
            //
            // splitContainer1.Panel1
            //
            splitContainer1.Panel1.BackColor = global::System.Drawing.Color.Silver;
            splitContainer1.Panel1.Controls.Add(statusStrip3);
            splitContainer1.Panel1.Controls.Add(listServer);
            splitContainer1.Panel1.Controls.Add(FTPTOOlstTRIP);
            splitContainer1.Panel1.Paint += splitContainer1_Panel1_Paint;
            //
            // splitContainer1.Panel2
            //
            splitContainer1.Panel2.BackColor = global::System.Drawing.Color.White;
            splitContainer1.Panel2.Controls.Add(panel1FILE);
            splitContainer1.Size = new global::System.Drawing.Size(250, 479);
            splitContainer1.SplitterDistance = 304;
            splitContainer1.TabIndex = 6;
            splitContainer1.SplitterMoved += SplitContainer1_SplitterMoved;
            //
            // statusStrip3
            //
            statusStrip3.Items.AddRange(new global::System.Windows.Forms.ToolStripItem[] {
            textStatusFTP2,
            toolStripStatusLabel3,
            FTPProgressBar});
            statusStrip3.Location = new global::System.Drawing.Point(0, 282);
            statusStrip3.Name = "statusStrip3";
            statusStrip3.RenderMode = global::System.Windows.Forms.ToolStripRenderMode.Professional;
            statusStrip3.Size = new global::System.Drawing.Size(250, 22);
            statusStrip3.SizingGrip = false;
            statusStrip3.TabIndex = 4;
            statusStrip3.Text = "statusStrip3";
            //
            // textStatusFTP2
            //
            textStatusFTP2.BackColor = global::System.Drawing.Color.Transparent;
            textStatusFTP2.Name = "textStatusFTP2";
            textStatusFTP2.Size = new global::System.Drawing.Size(16, 17);
            textStatusFTP2.Text = "...";
            //
            // toolStripStatusLabel3
            //
            toolStripStatusLabel3.BackColor = global::System.Drawing.Color.Transparent;
            toolStripStatusLabel3.Name = "toolStripStatusLabel3";
            toolStripStatusLabel3.Size = new global::System.Drawing.Size(117, 17);
            toolStripStatusLabel3.Spring = true;
            //
            // FTPProgressBar
            //
            FTPProgressBar.Name = "FTPProgressBar";
            FTPProgressBar.Size = new global::System.Drawing.Size(100, 16);
            FTPProgressBar.Step = 1;
            //
            // listServer
            //
            listServer.AllowDrop = true;
            listServer.Anchor = global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Bottom | global::System.Windows.Forms.AnchorStyles.Left | global::System.Windows.Forms.AnchorStyles.Right;
            listServer.BorderStyle = global::System.Windows.Forms.BorderStyle.FixedSingle;
            listServer.DrawMode = global::System.Windows.Forms.DrawMode.OwnerDrawFixed;
            listServer.FormattingEnabled = true;
            listServer.ItemHeight = 20;
            listServer.Items.AddRange(new object[] {
            "test"});
            listServer.Location = new global::System.Drawing.Point(0, 28);
            listServer.Name = "listServer";
            listServer.Size = new global::System.Drawing.Size(247, 262);
            listServer.TabIndex = 2;
            //
            // FTPTOOlstTRIP
            //
            FTPTOOlstTRIP.GripStyle = global::System.Windows.Forms.ToolStripGripStyle.Hidden;
            FTPTOOlstTRIP.Items.AddRange(new global::System.Windows.Forms.ToolStripItem[] {
            ServerList,
            StopWorker,
            BGWorkerENAB,
            ftpServAdd,
            MakeFolderBTN,
            MakeFileBTN,
            toolSUpload});
            FTPTOOlstTRIP.Location = new global::System.Drawing.Point(0, 0);
            FTPTOOlstTRIP.Name = "FTPTOOlstTRIP";
            FTPTOOlstTRIP.Padding = new global::System.Windows.Forms.Padding(5, 0, 5, 0);
            FTPTOOlstTRIP.RenderMode = global::System.Windows.Forms.ToolStripRenderMode.System;
            FTPTOOlstTRIP.Size = new global::System.Drawing.Size(250, 25);
            FTPTOOlstTRIP.TabIndex = 0;
            FTPTOOlstTRIP.Text = "Ftp Tools";
            //
            // ServerList
            //
            ServerList.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            ServerList.Image = (global::System.Drawing.Image)resources.GetObject("ServerList.Image");
            ServerList.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            ServerList.Name = "ServerList";
            ServerList.Size = new global::System.Drawing.Size(29, 22);
            ServerList.Text = "Connect  to FTP";
            //
            // StopWorker
            //
            StopWorker.Alignment = global::System.Windows.Forms.ToolStripItemAlignment.Right;
            StopWorker.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            StopWorker.Enabled = false;
            StopWorker.Image = (global::System.Drawing.Image)resources.GetObject("StopWorker.Image");
            StopWorker.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            StopWorker.Name = "StopWorker";
            StopWorker.Size = new global::System.Drawing.Size(23, 22);
            StopWorker.Text = "Quit Server";
            StopWorker.Click += StopWorker_Click;
            //
            // BGWorkerENAB
            //
            BGWorkerENAB.Alignment = global::System.Windows.Forms.ToolStripItemAlignment.Right;
            BGWorkerENAB.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            BGWorkerENAB.Enabled = false;
            BGWorkerENAB.Image = (global::System.Drawing.Image)resources.GetObject("BGWorkerENAB.Image");
            BGWorkerENAB.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            BGWorkerENAB.Name = "BGWorkerENAB";
            BGWorkerENAB.Size = new global::System.Drawing.Size(23, 22);
            BGWorkerENAB.Text = "Stop Task";
            BGWorkerENAB.Click += ToolStripButton1_Click;
            BGWorkerENAB.EnabledChanged += BGWorkerENAB_EnabledChanged;
            //
            // ftpServAdd
            //
            ftpServAdd.Alignment = global::System.Windows.Forms.ToolStripItemAlignment.Right;
            ftpServAdd.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            ftpServAdd.Image = (global::System.Drawing.Image)resources.GetObject("ftpServAdd.Image");
            ftpServAdd.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            ftpServAdd.Name = "ftpServAdd";
            ftpServAdd.Size = new global::System.Drawing.Size(23, 22);
            ftpServAdd.Text = "Add FTP Server";
            ftpServAdd.Click += FtpServAdd_Click;
            //
            // MakeFolderBTN
            //
            MakeFolderBTN.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            MakeFolderBTN.Enabled = false;
            MakeFolderBTN.Image = (global::System.Drawing.Image)resources.GetObject("MakeFolderBTN.Image");
            MakeFolderBTN.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            MakeFolderBTN.Name = "MakeFolderBTN";
            MakeFolderBTN.Size = new global::System.Drawing.Size(23, 22);
            MakeFolderBTN.Text = "New Folder";
            MakeFolderBTN.Click += MakeFolderBTN_Click;
            //
            // MakeFileBTN
            //
            MakeFileBTN.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            MakeFileBTN.Enabled = false;
            MakeFileBTN.Image = (global::System.Drawing.Image)resources.GetObject("MakeFileBTN.Image");
            MakeFileBTN.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            MakeFileBTN.Name = "MakeFileBTN";
            MakeFileBTN.Size = new global::System.Drawing.Size(23, 22);
            MakeFileBTN.Text = "New File";
            MakeFileBTN.Click += MakeFileBTN_Click;
            //
            // toolSUpload
            //
            toolSUpload.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            toolSUpload.Enabled = false;
            toolSUpload.Image = (global::System.Drawing.Image)resources.GetObject("toolSUpload.Image");
            toolSUpload.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            toolSUpload.Name = "toolSUpload";
            toolSUpload.Size = new global::System.Drawing.Size(23, 22);
            toolSUpload.Text = "Upload";
            toolSUpload.Click += ToolSUpload_Click;
            //
            // panel1FILE
            //
            panel1FILE.Dock = global::System.Windows.Forms.DockStyle.Fill;
            panel1FILE.Location = new global::System.Drawing.Point(0, 0);
            panel1FILE.Name = "panel1FILE";
            panel1FILE.Size = new global::System.Drawing.Size(250, 171);
            panel1FILE.TabIndex = 0;
            //
            // stringMan2
            //
            stringMan2.AllowDrop = true;
            stringMan2.AllowINdrag = false;
            stringMan2.Anchor = global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Bottom | global::System.Windows.Forms.AnchorStyles.Left | global::System.Windows.Forms.AnchorStyles.Right;
            stringMan2.BackColor = global::System.Drawing.Color.White;
            stringMan2.BorderStyle = global::System.Windows.Forms.BorderStyle.None;
            stringMan2.DrawMode = global::System.Windows.Forms.DrawMode.OwnerDrawFixed;
            stringMan2.FormattingEnabled = true;
            stringMan2.ItemHeight = 20;
            stringMan2.Location = new global::System.Drawing.Point(3, 30);
            stringMan2.Name = "stringMan2";
            stringMan2.Size = new global::System.Drawing.Size(208, 180);
            stringMan2.TabIndex = 0;
            //
            // statusStrip1
            //
            statusStrip1.BackColor = global::System.Drawing.Color.LightGoldenrodYellow;
            statusStrip1.GripMargin = new global::System.Windows.Forms.Padding(2, 2, 0, 2);
            statusStrip1.Items.AddRange(new global::System.Windows.Forms.ToolStripItem[] {
            statusText,
            toolSpot,
            PixelInfo,
            ProgLab,
            toolStripDoUpdate,
            toolStripProgressBar1});
            statusStrip1.Location = new global::System.Drawing.Point(0, 708);
            statusStrip1.Name = "statusStrip1";
            statusStrip1.RenderMode = global::System.Windows.Forms.ToolStripRenderMode.Professional;
            statusStrip1.Size = new global::System.Drawing.Size(1638, 25);
            statusStrip1.SizingGrip = false;
            statusStrip1.TabIndex = 1;
            statusStrip1.Text = "statusStrip1";
            //
            // statusText
            //
            statusText.Font = new global::System.Drawing.Font("Segoe UI", 10F, global::System.Drawing.FontStyle.Bold);
            statusText.IsLink = true;
            statusText.Name = "statusText";
            statusText.Padding = new global::System.Windows.Forms.Padding(5, 0, 0, 0);
            statusText.Size = new global::System.Drawing.Size(34, 20);
            statusText.Text = "  ...";
            statusText.Click += statusText_Click;
            statusText.DoubleClick += statusText_DoubleClick;
            //
            // toolSpot
            //
            toolSpot.Font = new global::System.Drawing.Font("Segoe UI", 9F, global::System.Drawing.FontStyle.Bold);
            toolSpot.IsLink = true;
            toolSpot.Name = "toolSpot";
            toolSpot.Size = new global::System.Drawing.Size(1421, 20);
            toolSpot.Spring = true;
            toolSpot.Text = " ";
            toolSpot.Click += toolSpot_Click;
            //
            // PixelInfo
            //
            PixelInfo.Name = "PixelInfo";
            PixelInfo.Size = new global::System.Drawing.Size(0, 20);
            //
            // ProgLab
            //
            ProgLab.Name = "ProgLab";
            ProgLab.Size = new global::System.Drawing.Size(16, 20);
            ProgLab.Text = "...";
            //
            // toolStripDoUpdate
            //
            toolStripDoUpdate.IsLink = true;
            toolStripDoUpdate.Name = "toolStripDoUpdate";
            toolStripDoUpdate.Size = new global::System.Drawing.Size(0, 20);
            toolStripDoUpdate.Click += toolStripDoUpdate_Click;
            //
            // toolStripProgressBar1
            //
            toolStripProgressBar1.Alignment = global::System.Windows.Forms.ToolStripItemAlignment.Right;
            toolStripProgressBar1.Name = "toolStripProgressBar1";
            toolStripProgressBar1.Size = new global::System.Drawing.Size(150, 19);
            //
            // PanelEditor
            //
            PanelEditor.BackColor = global::System.Drawing.Color.Gainsboro;
            PanelEditor.BackgroundImageLayout = global::System.Windows.Forms.ImageLayout.Center;
            PanelEditor.Dock = global::System.Windows.Forms.DockStyle.Fill;
            PanelEditor.Location = new global::System.Drawing.Point(0, 0);
            PanelEditor.Name = "PanelEditor";
            PanelEditor.Padding = new global::System.Windows.Forms.Padding(2, 0, 0, 0);
            PanelEditor.Size = new global::System.Drawing.Size(179, 479);
            PanelEditor.TabIndex = 4;
            //
            // FileToolStrip
            //
            FileToolStrip.AllowItemReorder = true;
            FileToolStrip.BackColor = global::System.Drawing.Color.SlateGray;
            FileToolStrip.GripMargin = new global::System.Windows.Forms.Padding(0);
            FileToolStrip.GripStyle = global::System.Windows.Forms.ToolStripGripStyle.Hidden;
            FileToolStrip.Location = new global::System.Drawing.Point(0, 25);
            FileToolStrip.Name = "FileToolStrip";
            FileToolStrip.RenderMode = global::System.Windows.Forms.ToolStripRenderMode.System;
            FileToolStrip.Size = new global::System.Drawing.Size(1638, 25);
            FileToolStrip.TabIndex = 5;
            FileToolStrip.Text = "FileToolstrip";
            FileToolStrip.ItemClicked += FileToolStrip_ItemClicked;
            FileToolStrip.ItemRemoved += FileToolStrip_ItemRemoved;
            //
            // contextMenuStrip1
            //
            contextMenuStrip1.Items.AddRange(new global::System.Windows.Forms.ToolStripItem[] {
            saveToolStripMenuItem,
            gotoBraceToolStripMenuItem,
            selectAllToolStripMenuItem});
            contextMenuStrip1.Name = "contextMenuStrip1";
            contextMenuStrip1.Size = new global::System.Drawing.Size(123, 70);
            //
            // saveToolStripMenuItem
            //
            saveToolStripMenuItem.Name = "saveToolStripMenuItem";
            saveToolStripMenuItem.Size = new global::System.Drawing.Size(122, 22);
            saveToolStripMenuItem.Text = "Save &File";
            //
            // gotoBraceToolStripMenuItem
            //
            gotoBraceToolStripMenuItem.Name = "gotoBraceToolStripMenuItem";
            gotoBraceToolStripMenuItem.Size = new global::System.Drawing.Size(122, 22);
            //
            // selectAllToolStripMenuItem
            //
            selectAllToolStripMenuItem.Name = "selectAllToolStripMenuItem";
            selectAllToolStripMenuItem.Size = new global::System.Drawing.Size(122, 22);
            selectAllToolStripMenuItem.Text = "&Select All";
            //
            // backgroundWorker1
            //
            backgroundWorker1.WorkerReportsProgress = true;
            backgroundWorker1.WorkerSupportsCancellation = true;
            //
            // LeftPanel
            //
            LeftPanel.BackColor = global::System.Drawing.SystemColors.Window;
            LeftPanel.Controls.Add(panel2);
            LeftPanel.Controls.Add(panel1);
            LeftPanel.Controls.Add(toolStrip1);
            LeftPanel.Controls.Add(stringMan1);
            LeftPanel.Dock = global::System.Windows.Forms.DockStyle.Fill;
            LeftPanel.Location = new global::System.Drawing.Point(0, 0);
            LeftPanel.Name = "LeftPanel";
            LeftPanel.Size = new global::System.Drawing.Size(227, 479);
            LeftPanel.TabIndex = 6;
            //
            // panel2
            //
            panel2.Anchor = global::System.Windows.Forms.AnchorStyles.Bottom | global::System.Windows.Forms.AnchorStyles.Left | global::System.Windows.Forms.AnchorStyles.Right;
            panel2.Controls.Add(toolStrip8);
            panel2.Controls.Add(stringMan2);
            panel2.Location = new global::System.Drawing.Point(6, 262);
            panel2.Name = "panel2";
            panel2.Size = new global::System.Drawing.Size(214, 212);
            panel2.TabIndex = 8;
            //
            // toolStrip8
            //
            toolStrip8.BackColor = global::System.Drawing.Color.White;
            toolStrip8.GripStyle = global::System.Windows.Forms.ToolStripGripStyle.Hidden;
            toolStrip8.Items.AddRange(new global::System.Windows.Forms.ToolStripItem[] {
            InspectoReload,
            toolStripLabel2,
            SetMultiSel});
            toolStrip8.Location = new global::System.Drawing.Point(0, 0);
            toolStrip8.Name = "toolStrip8";
            toolStrip8.RenderMode = global::System.Windows.Forms.ToolStripRenderMode.System;
            toolStrip8.Size = new global::System.Drawing.Size(214, 25);
            toolStrip8.TabIndex = 1;
            toolStrip8.Text = "toolStrip8";
            //
            // InspectoReload
            //
            InspectoReload.Alignment = global::System.Windows.Forms.ToolStripItemAlignment.Right;
            InspectoReload.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            InspectoReload.Image = global::wEditor.Properties.Resources.update;
            InspectoReload.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            InspectoReload.Name = "InspectoReload";
            InspectoReload.Size = new global::System.Drawing.Size(23, 22);
            InspectoReload.Text = "Reload";
            InspectoReload.Click += InspectoReload_Click;
            //
            // toolStripLabel2
            //
            toolStripLabel2.ForeColor = global::System.Drawing.SystemColors.ControlDarkDark;
            toolStripLabel2.Name = "toolStripLabel2";
            toolStripLabel2.Size = new global::System.Drawing.Size(118, 22);
            toolStripLabel2.Text = " Document inspector";
            //
            // SetMultiSel
            //
            SetMultiSel.Alignment = global::System.Windows.Forms.ToolStripItemAlignment.Right;
            SetMultiSel.CheckOnClick = true;
            SetMultiSel.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            SetMultiSel.Image = global::wEditor.Properties.Resources.sad;
            SetMultiSel.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            SetMultiSel.Name = "SetMultiSel";
            SetMultiSel.Size = new global::System.Drawing.Size(23, 22);
            SetMultiSel.Text = "Multi select";
            SetMultiSel.CheckStateChanged += SetMultiSel_CheckStateChanged;
            //
            // panel1
            //
            panel1.Anchor = global::System.Windows.Forms.AnchorStyles.Bottom | global::System.Windows.Forms.AnchorStyles.Left | global::System.Windows.Forms.AnchorStyles.Right;
            panel1.Controls.Add(toolStrip9);
            panel1.Controls.Add(stringMan3);
            panel1.Location = new global::System.Drawing.Point(6, 116);
            panel1.Name = "panel1";
            panel1.Size = new global::System.Drawing.Size(214, 140);
            panel1.TabIndex = 7;
            //
            // toolStrip9
            //
            toolStrip9.BackColor = global::System.Drawing.Color.White;
            toolStrip9.GripStyle = global::System.Windows.Forms.ToolStripGripStyle.Hidden;
            toolStrip9.Items.AddRange(new global::System.Windows.Forms.ToolStripItem[] {
            StringManClean,
            toolStripLabel3});
            toolStrip9.Location = new global::System.Drawing.Point(0, 0);
            toolStrip9.Name = "toolStrip9";
            toolStrip9.RenderMode = global::System.Windows.Forms.ToolStripRenderMode.System;
            toolStrip9.Size = new global::System.Drawing.Size(214, 25);
            toolStrip9.TabIndex = 7;
            toolStrip9.Text = "toolStrip9";
            //
            // StringManClean
            //
            StringManClean.Alignment = global::System.Windows.Forms.ToolStripItemAlignment.Right;
            StringManClean.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            StringManClean.Image = global::wEditor.Properties.Resources.clear;
            StringManClean.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            StringManClean.Name = "StringManClean";
            StringManClean.Size = new global::System.Drawing.Size(23, 22);
            StringManClean.Text = "Clean";
            StringManClean.Click += StringManClean_Click;
            //
            // toolStripLabel3
            //
            toolStripLabel3.ForeColor = global::System.Drawing.SystemColors.ControlDarkDark;
            toolStripLabel3.Name = "toolStripLabel3";
            toolStripLabel3.Size = new global::System.Drawing.Size(88, 22);
            toolStripLabel3.Text = "String manager";
            //
            // stringMan3
            //
            stringMan3.AllowDrop = true;
            stringMan3.AllowINdrag = true;
            stringMan3.Anchor = global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Bottom | global::System.Windows.Forms.AnchorStyles.Left | global::System.Windows.Forms.AnchorStyles.Right;
            stringMan3.BackColor = global::System.Drawing.Color.White;
            stringMan3.BorderStyle = global::System.Windows.Forms.BorderStyle.None;
            stringMan3.DrawMode = global::System.Windows.Forms.DrawMode.OwnerDrawFixed;
            stringMan3.FormattingEnabled = true;
            stringMan3.ItemHeight = 20;
            stringMan3.Location = new global::System.Drawing.Point(0, 23);
            stringMan3.Name = "stringMan3";
            stringMan3.Size = new global::System.Drawing.Size(214, 120);
            stringMan3.TabIndex = 6;
            //
            // toolStrip1
            //
            toolStrip1.GripStyle = global::System.Windows.Forms.ToolStripGripStyle.Hidden;
            toolStrip1.Items.AddRange(new global::System.Windows.Forms.ToolStripItem[] {
            SniAdd,
            SearchSnip,
            SniRemove});
            toolStrip1.Location = new global::System.Drawing.Point(0, 0);
            toolStrip1.Name = "toolStrip1";
            toolStrip1.Padding = new global::System.Windows.Forms.Padding(6, 0, 1, 0);
            toolStrip1.RenderMode = global::System.Windows.Forms.ToolStripRenderMode.System;
            toolStrip1.ShowItemToolTips = false;
            toolStrip1.Size = new global::System.Drawing.Size(227, 25);
            toolStrip1.TabIndex = 5;
            toolStrip1.Text = "toolStrip1";
            //
            // SniAdd
            //
            SniAdd.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            SniAdd.Image = (global::System.Drawing.Image)resources.GetObject("SniAdd.Image");
            SniAdd.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            SniAdd.Name = "SniAdd";
            SniAdd.Size = new global::System.Drawing.Size(23, 22);
            SniAdd.Text = "toolStripButton1";
            SniAdd.Click += SniAdd_Click;
            //
            // SearchSnip
            //
            SearchSnip.Font = new global::System.Drawing.Font("Segoe UI", 9F);
            SearchSnip.Name = "SearchSnip";
            SearchSnip.Size = new global::System.Drawing.Size(170, 25);
            //
            // SniRemove
            //
            SniRemove.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            SniRemove.Image = (global::System.Drawing.Image)resources.GetObject("SniRemove.Image");
            SniRemove.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            SniRemove.Name = "SniRemove";
            SniRemove.Size = new global::System.Drawing.Size(23, 22);
            SniRemove.Text = "toolStripButton2";
            SniRemove.Click += SniRemove_Click;
            //
            // stringMan1
            //
            stringMan1.AllowDrop = true;
            stringMan1.AllowINdrag = false;
            stringMan1.Anchor = global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Bottom | global::System.Windows.Forms.AnchorStyles.Left | global::System.Windows.Forms.AnchorStyles.Right;
            stringMan1.BackColor = global::System.Drawing.Color.WhiteSmoke;
            stringMan1.BorderStyle = global::System.Windows.Forms.BorderStyle.FixedSingle;
            stringMan1.DrawMode = global::System.Windows.Forms.DrawMode.OwnerDrawFixed;
            stringMan1.FormattingEnabled = true;
            stringMan1.ItemHeight = 20;
            stringMan1.Location = new global::System.Drawing.Point(6, 28);
            stringMan1.Name = "stringMan1";
            stringMan1.Size = new global::System.Drawing.Size(214, 82);
            stringMan1.TabIndex = 4;
            //
            // WebWorker
            //
            WebWorker.WorkerReportsProgress = true;
            WebWorker.WorkerSupportsCancellation = true;
            WebWorker.DoWork += WebWorker_DoWork;
            WebWorker.ProgressChanged += WebWorker_ProgressChanged;
            WebWorker.RunWorkerCompleted += WebWorker_RunWorkerCompleted;
            //
            // openFileDialog1
            //
            openFileDialog1.FileName = "openFileDialog1";
            //
            // FileContextMenuStrip
            //
            FileContextMenuStrip.Items.AddRange(new global::System.Windows.Forms.ToolStripItem[] {
            uploadToolStripMenuItem,
            editToolStripMenuItem,
            setAsFavoriteToolStripMenuItem});
            FileContextMenuStrip.Name = "FileContextMenuStrip";
            FileContextMenuStrip.Size = new global::System.Drawing.Size(147, 70);
            //
            // uploadToolStripMenuItem
            //
            uploadToolStripMenuItem.Enabled = false;
            uploadToolStripMenuItem.Image = (global::System.Drawing.Image)resources.GetObject("uploadToolStripMenuItem.Image");
            uploadToolStripMenuItem.Name = "uploadToolStripMenuItem";
            uploadToolStripMenuItem.Size = new global::System.Drawing.Size(146, 22);
            uploadToolStripMenuItem.Text = "Upload";
            uploadToolStripMenuItem.Click += UploadToolStripMenuItem_Click;
            //
            // editToolStripMenuItem
            //
            editToolStripMenuItem.Enabled = false;
            editToolStripMenuItem.Image = (global::System.Drawing.Image)resources.GetObject("editToolStripMenuItem.Image");
            editToolStripMenuItem.Name = "editToolStripMenuItem";
            editToolStripMenuItem.Size = new global::System.Drawing.Size(146, 22);
            editToolStripMenuItem.Text = "Edit";
            editToolStripMenuItem.Click += EditToolStripMenuItem_Click;
            //
            // setAsFavoriteToolStripMenuItem
            //
            setAsFavoriteToolStripMenuItem.Enabled = false;
            setAsFavoriteToolStripMenuItem.Image = (global::System.Drawing.Image)resources.GetObject("setAsFavoriteToolStripMenuItem.Image");
            setAsFavoriteToolStripMenuItem.Name = "setAsFavoriteToolStripMenuItem";
            setAsFavoriteToolStripMenuItem.Size = new global::System.Drawing.Size(146, 22);
            setAsFavoriteToolStripMenuItem.Text = "Set asFavorite";
            setAsFavoriteToolStripMenuItem.Click += SetAsFavoriteToolStripMenuItem_Click;
            //
            // ServerMenuStrip
            //
            ServerMenuStrip.Items.AddRange(new global::System.Windows.Forms.ToolStripItem[] {
            xdeleteToolStripMenuItem,
            xeditToolStripMenuItem1,
            xmakeFolderToolStripMenuItem,
            xmakeFileToolStripMenuItem,
            xrenameToolStripMenuItem,
            xdownloadToolStripMenuItem});
            ServerMenuStrip.Name = "ServerMenuStrip";
            ServerMenuStrip.Size = new global::System.Drawing.Size(140, 136);
            //
            // xdeleteToolStripMenuItem
            //
            xdeleteToolStripMenuItem.Enabled = false;
            xdeleteToolStripMenuItem.Name = "xdeleteToolStripMenuItem";
            xdeleteToolStripMenuItem.Size = new global::System.Drawing.Size(139, 22);
            xdeleteToolStripMenuItem.Text = "Delete";
            xdeleteToolStripMenuItem.Click += XdeleteToolStripMenuItem_Click;
            //
            // xeditToolStripMenuItem1
            //
            xeditToolStripMenuItem1.Enabled = false;
            xeditToolStripMenuItem1.Name = "xeditToolStripMenuItem1";
            xeditToolStripMenuItem1.Size = new global::System.Drawing.Size(139, 22);
            xeditToolStripMenuItem1.Text = "Edit";
            xeditToolStripMenuItem1.Click += XeditToolStripMenuItem1_Click;
            //
            // xmakeFolderToolStripMenuItem
            //
            xmakeFolderToolStripMenuItem.Name = "xmakeFolderToolStripMenuItem";
            xmakeFolderToolStripMenuItem.Size = new global::System.Drawing.Size(139, 22);
            xmakeFolderToolStripMenuItem.Text = "Make Folder";
            xmakeFolderToolStripMenuItem.Click += XmakeFolderToolStripMenuItem_Click;
            //
            // xmakeFileToolStripMenuItem
            //
            xmakeFileToolStripMenuItem.Name = "xmakeFileToolStripMenuItem";
            xmakeFileToolStripMenuItem.Size = new global::System.Drawing.Size(139, 22);
            xmakeFileToolStripMenuItem.Text = "Make File";
            xmakeFileToolStripMenuItem.Click += XmakeFileToolStripMenuItem_Click;
            //
            // xrenameToolStripMenuItem
            //
            xrenameToolStripMenuItem.Enabled = false;
            xrenameToolStripMenuItem.Name = "xrenameToolStripMenuItem";
            xrenameToolStripMenuItem.Size = new global::System.Drawing.Size(139, 22);
            xrenameToolStripMenuItem.Text = "Rename";
            xrenameToolStripMenuItem.Click += XrenameToolStripMenuItem_Click;
            //
            // xdownloadToolStripMenuItem
            //
            xdownloadToolStripMenuItem.Name = "xdownloadToolStripMenuItem";
            xdownloadToolStripMenuItem.Size = new global::System.Drawing.Size(139, 22);
            xdownloadToolStripMenuItem.Text = "Download";
            xdownloadToolStripMenuItem.Click += XdownloadToolStripMenuItem_Click;
            //
            // colorDialog1
            //
            colorDialog1.AnyColor = true;
            colorDialog1.FullOpen = true;
            //
            // LeftToggle
            //
            LeftToggle.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            LeftToggle.Image = (global::System.Drawing.Image)resources.GetObject("LeftToggle.Image");
            LeftToggle.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            LeftToggle.Name = "LeftToggle";
            LeftToggle.Size = new global::System.Drawing.Size(23, 22);
            LeftToggle.Text = "Snippset";
            LeftToggle.Click += LeftToggle_Click;
            //
            // OpenFile
            //
            OpenFile.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            OpenFile.Image = (global::System.Drawing.Image)resources.GetObject("OpenFile.Image");
            OpenFile.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            OpenFile.Name = "OpenFile";
            OpenFile.Size = new global::System.Drawing.Size(23, 22);
            OpenFile.Text = "Open File";
            OpenFile.Click += OpenFile_Click;
            //
            // NewFile
            //
            NewFile.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            NewFile.Image = (global::System.Drawing.Image)resources.GetObject("NewFile.Image");
            NewFile.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            NewFile.Name = "NewFile";
            NewFile.Size = new global::System.Drawing.Size(23, 22);
            NewFile.Text = "New File";
            NewFile.Click += NewFile_Click;
            //
            // DiskSave
            //
            DiskSave.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            DiskSave.Enabled = false;
            DiskSave.Image = (global::System.Drawing.Image)resources.GetObject("DiskSave.Image");
            DiskSave.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            DiskSave.Name = "DiskSave";
            DiskSave.Size = new global::System.Drawing.Size(23, 22);
            DiskSave.Text = "Save";
            DiskSave.Click += DiskSave_Click;
            //
            // FindButton
            //
            FindButton.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            FindButton.Enabled = false;
            FindButton.Image = (global::System.Drawing.Image)resources.GetObject("FindButton.Image");
            FindButton.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            FindButton.Name = "FindButton";
            FindButton.Size = new global::System.Drawing.Size(23, 22);
            FindButton.Text = "Find";
            FindButton.Click += FindButton_Click;
            //
            // Undo
            //
            Undo.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            Undo.Enabled = false;
            Undo.Image = (global::System.Drawing.Image)resources.GetObject("Undo.Image");
            Undo.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            Undo.Name = "Undo";
            Undo.Size = new global::System.Drawing.Size(23, 22);
            Undo.Text = "Undo";
            Undo.Click += Undo_Click;
            //
            // Redo
            //
            Redo.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            Redo.Enabled = false;
            Redo.Image = (global::System.Drawing.Image)resources.GetObject("Redo.Image");
            Redo.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            Redo.Name = "Redo";
            Redo.Size = new global::System.Drawing.Size(23, 22);
            Redo.Text = "Redo";
            Redo.Click += Redo_Click;
            //
            // SpinColor
            //
            SpinColor.BorderStyle = global::System.Windows.Forms.BorderStyle.FixedSingle;
            SpinColor.Enabled = false;
            SpinColor.Font = new global::System.Drawing.Font("Segoe UI", 9F);
            SpinColor.Name = "SpinColor";
            SpinColor.Size = new global::System.Drawing.Size(60, 25);
            SpinColor.TextBoxTextAlign = global::System.Windows.Forms.HorizontalAlignment.Center;
            SpinColor.Click += SpinColor_Click;
            //
            // ColorAlpha
            //
            ColorAlpha.BorderStyle = global::System.Windows.Forms.BorderStyle.FixedSingle;
            ColorAlpha.Font = new global::System.Drawing.Font("Segoe UI", 9F);
            ColorAlpha.Name = "ColorAlpha";
            ColorAlpha.ReadOnly = true;
            ColorAlpha.Size = new global::System.Drawing.Size(25, 25);
            //
            // toolStripSeparator1
            //
            toolStripSeparator1.Name = "toolStripSeparator1";
            toolStripSeparator1.Size = new global::System.Drawing.Size(6, 25);
            //
            // MinimizeSel
            //
            MinimizeSel.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            MinimizeSel.Enabled = false;
            MinimizeSel.Image = (global::System.Drawing.Image)resources.GetObject("MinimizeSel.Image");
            MinimizeSel.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            MinimizeSel.Name = "MinimizeSel";
            MinimizeSel.Size = new global::System.Drawing.Size(23, 22);
            MinimizeSel.Text = "Compress Code";
            MinimizeSel.Click += MinimizeSel_Click;
            //
            // MenuStrip
            //
            MenuStrip.BackColor = global::System.Drawing.Color.White;
            MenuStrip.GripStyle = global::System.Windows.Forms.ToolStripGripStyle.Hidden;
            MenuStrip.Items.AddRange(new global::System.Windows.Forms.ToolStripItem[] {
            LeftToggle,
            OpenFile,
            NewOpen,
            NewFile,
            DiskSave,
            toolStripBSaveas,
            SaveAS,
            ghostbox1,
            FindButton,
            Undo,
            Redo,
            SpinColor,
            ColorAlpha,
            toolStripSeparator1,
            MinimizeSel,
            BeautyIT,
            FTPHIDE,
            ModeChanger,
            LoseBtn,
            BtnUpdate,
            checkUpdate,
            OpenBrowser,
            SmallCaps,
            UpperCaps,
            toolStripSeparator2,
            ZoomIn,
            ZoomOut,
            PlugTools,
            getScreen,
            toolStripSeparator14,
            COMPSHOW,
            toolStripSeparator16,
            SeoAnalys,
            toolStripSeparator20,
            grapCodeFromIN,
            toolStripSeparator4,
            toolStripUNCOMM,
            toolStripSeparator11,
            dbCHelper,
            toolStripSeparator22,
            toolStripButton1,
            toolStripLabel1,
            toolStripSeparator23,
            toolSEXEC,
            toolStripDropDownExe,
            toolStripSeparator21,
            toolFSC,
            toolStripButton7,
            toolStripButton8});
            MenuStrip.Location = new global::System.Drawing.Point(0, 0);
            MenuStrip.Name = "MenuStrip";
            MenuStrip.Padding = new global::System.Windows.Forms.Padding(5, 0, 1, 0);
            MenuStrip.RenderMode = global::System.Windows.Forms.ToolStripRenderMode.Professional;
            MenuStrip.Size = new global::System.Drawing.Size(1638, 25);
            MenuStrip.TabIndex = 3;
            MenuStrip.Text = "toolStrip1";
            //
            // NewOpen
            //
            NewOpen.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            NewOpen.Image = global::wEditor.Properties.Resources.folder2;
            NewOpen.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            NewOpen.Name = "NewOpen";
            NewOpen.Size = new global::System.Drawing.Size(56, 22);
            NewOpen.Text = "Recent";
            //
            // toolStripBSaveas
            //
            toolStripBSaveas.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            toolStripBSaveas.Enabled = false;
            toolStripBSaveas.Image = global::wEditor.Properties.Resources.saveass;
            toolStripBSaveas.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            toolStripBSaveas.Name = "toolStripBSaveas";
            toolStripBSaveas.Size = new global::System.Drawing.Size(23, 22);
            toolStripBSaveas.Text = "SaveAS";
            toolStripBSaveas.Click += toolStripBSaveas_Click;
            //
            // SaveAS
            //
            SaveAS.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            SaveAS.Enabled = false;
            SaveAS.Image = (global::System.Drawing.Image)resources.GetObject("SaveAS.Image");
            SaveAS.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            SaveAS.Name = "SaveAS";
            SaveAS.Size = new global::System.Drawing.Size(23, 22);
            SaveAS.Text = "Put on Server";
            SaveAS.Click += SaveAS_Click;
            //
            // ghostbox1
            //
            ghostbox1.Enabled = false;
            ghostbox1.Name = "ghostbox1";
            ghostbox1.Size = new global::System.Drawing.Size(121, 25);
            ghostbox1.Enter += Ghostbox1_Enter;
            ghostbox1.KeyDown += Ghostbox1_KeyDown;
            //
            // BeautyIT
            //
            BeautyIT.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            BeautyIT.Enabled = false;
            BeautyIT.Image = global::wEditor.Properties.Resources.insert;
            BeautyIT.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            BeautyIT.Name = "BeautyIT";
            BeautyIT.Size = new global::System.Drawing.Size(23, 22);
            BeautyIT.Text = "Beautify Code";
            BeautyIT.Click += BeautyIT_Click;
            //
            // FTPHIDE
            //
            FTPHIDE.Alignment = global::System.Windows.Forms.ToolStripItemAlignment.Right;
            FTPHIDE.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            FTPHIDE.Image = global::wEditor.Properties.Resources.toggle3;
            FTPHIDE.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            FTPHIDE.Name = "FTPHIDE";
            FTPHIDE.Size = new global::System.Drawing.Size(23, 22);
            FTPHIDE.Text = "Show FTP";
            FTPHIDE.Click += FTPHIDE_Click;
            //
            // ModeChanger
            //
            ModeChanger.Alignment = global::System.Windows.Forms.ToolStripItemAlignment.Right;
            ModeChanger.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            ModeChanger.Image = global::wEditor.Properties.Resources.settings1;
            ModeChanger.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            ModeChanger.Name = "ModeChanger";
            ModeChanger.Size = new global::System.Drawing.Size(23, 22);
            ModeChanger.Text = "Options";
            ModeChanger.Click += ModeChanger_Click;
            //
            // LoseBtn
            //
            LoseBtn.Alignment = global::System.Windows.Forms.ToolStripItemAlignment.Right;
            LoseBtn.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            LoseBtn.Enabled = false;
            LoseBtn.Image = (global::System.Drawing.Image)resources.GetObject("LoseBtn.Image");
            LoseBtn.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            LoseBtn.Name = "LoseBtn";
            LoseBtn.Size = new global::System.Drawing.Size(23, 22);
            LoseBtn.Click += LoseBtn_Click;
            //
            // BtnUpdate
            //
            BtnUpdate.Alignment = global::System.Windows.Forms.ToolStripItemAlignment.Right;
            BtnUpdate.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            BtnUpdate.Image = global::wEditor.Properties.Resources.winupdate;
            BtnUpdate.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            BtnUpdate.Name = "BtnUpdate";
            BtnUpdate.Size = new global::System.Drawing.Size(23, 22);
            BtnUpdate.Text = "Check for update";
            BtnUpdate.Click += BtnUpdate_Click;
            //
            // checkUpdate
            //
            checkUpdate.Alignment = global::System.Windows.Forms.ToolStripItemAlignment.Right;
            checkUpdate.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            checkUpdate.Enabled = false;
            checkUpdate.Image = (global::System.Drawing.Image)resources.GetObject("checkUpdate.Image");
            checkUpdate.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            checkUpdate.Name = "checkUpdate";
            checkUpdate.Size = new global::System.Drawing.Size(23, 22);
            //
            // OpenBrowser
            //
            OpenBrowser.Alignment = global::System.Windows.Forms.ToolStripItemAlignment.Right;
            OpenBrowser.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            OpenBrowser.Image = global::wEditor.Properties.Resources.fox;
            OpenBrowser.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            OpenBrowser.Name = "OpenBrowser";
            OpenBrowser.Size = new global::System.Drawing.Size(23, 22);
            OpenBrowser.Text = "Open your Browser";
            OpenBrowser.Click += OpenBrowser_Click;
            //
            // SmallCaps
            //
            SmallCaps.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            SmallCaps.Enabled = false;
            SmallCaps.Image = global::wEditor.Properties.Resources.lovercase;
            SmallCaps.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            SmallCaps.Name = "SmallCaps";
            SmallCaps.Size = new global::System.Drawing.Size(23, 22);
            SmallCaps.Text = "TAG to Lower";
            SmallCaps.Click += SmallCaps_Click;
            //
            // UpperCaps
            //
            UpperCaps.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            UpperCaps.Enabled = false;
            UpperCaps.Image = global::wEditor.Properties.Resources.upper;
            UpperCaps.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            UpperCaps.Name = "UpperCaps";
            UpperCaps.Size = new global::System.Drawing.Size(23, 22);
            UpperCaps.Text = "TAG to Upper";
            UpperCaps.Click += UpperCaps_Click;
            //
            // toolStripSeparator2
            //
            toolStripSeparator2.Alignment = global::System.Windows.Forms.ToolStripItemAlignment.Right;
            toolStripSeparator2.Name = "toolStripSeparator2";
            toolStripSeparator2.Size = new global::System.Drawing.Size(6, 25);
            //
            // ZoomIn
            //
            ZoomIn.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            ZoomIn.Enabled = false;
            ZoomIn.Image = global::wEditor.Properties.Resources.plus;
            ZoomIn.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            ZoomIn.Name = "ZoomIn";
            ZoomIn.Size = new global::System.Drawing.Size(23, 22);
            ZoomIn.Text = "Encrase fontsize";
            ZoomIn.Click += ZoomIn_Click;
            //
            // ZoomOut
            //
            ZoomOut.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            ZoomOut.Enabled = false;
            ZoomOut.Image = global::wEditor.Properties.Resources.minus;
            ZoomOut.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            ZoomOut.Name = "ZoomOut";
            ZoomOut.Size = new global::System.Drawing.Size(23, 22);
            ZoomOut.Text = "Decrase fontsize";
            ZoomOut.Click += ZoomOut_Click;
            //
            // PlugTools
            //
            PlugTools.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            PlugTools.Image = global::wEditor.Properties.Resources.sad;
            PlugTools.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            PlugTools.Name = "PlugTools";
            PlugTools.Size = new global::System.Drawing.Size(29, 22);
            PlugTools.Text = "Plugins";
            //
            // getScreen
            //
            getScreen.Alignment = global::System.Windows.Forms.ToolStripItemAlignment.Right;
            getScreen.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            getScreen.Image = global::wEditor.Properties.Resources.camera;
            getScreen.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            getScreen.Name = "getScreen";
            getScreen.Size = new global::System.Drawing.Size(23, 22);
            getScreen.Text = "Take Screenshot";
            getScreen.Click += GetScreen_Click;
            //
            // toolStripSeparator14
            //
            toolStripSeparator14.Name = "toolStripSeparator14";
            toolStripSeparator14.Size = new global::System.Drawing.Size(6, 25);
            //
            // COMPSHOW
            //
            COMPSHOW.CheckOnClick = true;
            COMPSHOW.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            COMPSHOW.Image = global::wEditor.Properties.Resources.layout;
            COMPSHOW.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            COMPSHOW.Name = "COMPSHOW";
            COMPSHOW.Size = new global::System.Drawing.Size(23, 22);
            COMPSHOW.Text = "Html composer";
            COMPSHOW.Click += COMPSHOW_Click;
            //
            // toolStripSeparator16
            //
            toolStripSeparator16.Name = "toolStripSeparator16";
            toolStripSeparator16.Size = new global::System.Drawing.Size(6, 25);
            //
            // SeoAnalys
            //
            SeoAnalys.CheckOnClick = true;
            SeoAnalys.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            SeoAnalys.Image = global::wEditor.Properties.Resources.rank;
            SeoAnalys.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            SeoAnalys.Name = "SeoAnalys";
            SeoAnalys.Size = new global::System.Drawing.Size(23, 22);
            SeoAnalys.Text = "Seo Analyzer";
            SeoAnalys.Click += SeoAnalys_Click;
            //
            // toolStripSeparator20
            //
            toolStripSeparator20.Name = "toolStripSeparator20";
            toolStripSeparator20.Size = new global::System.Drawing.Size(6, 25);
            //
            // grapCodeFromIN
            //
            grapCodeFromIN.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            grapCodeFromIN.Image = global::wEditor.Properties.Resources.html;
            grapCodeFromIN.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            grapCodeFromIN.Name = "grapCodeFromIN";
            grapCodeFromIN.Size = new global::System.Drawing.Size(23, 22);
            grapCodeFromIN.Text = "Get Webpage";
            grapCodeFromIN.Click += grapCodeFromIN_Click;
            //
            // toolStripSeparator4
            //
            toolStripSeparator4.Name = "toolStripSeparator4";
            toolStripSeparator4.Size = new global::System.Drawing.Size(6, 25);
            //
            // toolStripUNCOMM
            //
            toolStripUNCOMM.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            toolStripUNCOMM.Image = global::wEditor.Properties.Resources.clear;
            toolStripUNCOMM.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            toolStripUNCOMM.Name = "toolStripUNCOMM";
            toolStripUNCOMM.Size = new global::System.Drawing.Size(23, 22);
            toolStripUNCOMM.Text = "Remove comments";
            toolStripUNCOMM.Click += toolStripUNCOMM_Click;
            //
            // toolStripSeparator11
            //
            toolStripSeparator11.Name = "toolStripSeparator11";
            toolStripSeparator11.Size = new global::System.Drawing.Size(6, 25);
            //
            // dbCHelper
            //
            dbCHelper.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            dbCHelper.Image = global::wEditor.Properties.Resources.lightning;
            dbCHelper.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            dbCHelper.Name = "dbCHelper";
            dbCHelper.Size = new global::System.Drawing.Size(23, 22);
            dbCHelper.Text = "mySql Connect";
            dbCHelper.Click += dbCHelper_Click;
            //
            // toolStripSeparator22
            //
            toolStripSeparator22.Name = "toolStripSeparator22";
            toolStripSeparator22.Size = new global::System.Drawing.Size(6, 25);
            //
            // toolStripButton1
            //
            toolStripButton1.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            toolStripButton1.Image = global::wEditor.Properties.Resources.php;
            toolStripButton1.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            toolStripButton1.Name = "toolStripButton1";
            toolStripButton1.Size = new global::System.Drawing.Size(23, 22);
            toolStripButton1.Text = "Check PHP";
            toolStripButton1.Click += toolStripButton1_Click_3;
            //
            // toolStripLabel1
            //
            toolStripLabel1.Alignment = global::System.Windows.Forms.ToolStripItemAlignment.Right;
            toolStripLabel1.Name = "toolStripLabel1";
            toolStripLabel1.Size = new global::System.Drawing.Size(0, 22);
            //
            // toolStripSeparator23
            //
            toolStripSeparator23.Name = "toolStripSeparator23";
            toolStripSeparator23.Size = new global::System.Drawing.Size(6, 25);
            //
            // toolSEXEC
            //
            toolSEXEC.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            toolSEXEC.Image = global::wEditor.Properties.Resources.recent;
            toolSEXEC.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            toolSEXEC.Name = "toolSEXEC";
            toolSEXEC.Size = new global::System.Drawing.Size(23, 22);
            toolSEXEC.Text = "External process";
            toolSEXEC.Click += toolSEXEC_Click;
            //
            // toolStripDropDownExe
            //
            toolStripDropDownExe.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            toolStripDropDownExe.Image = global::wEditor.Properties.Resources.plugin;
            toolStripDropDownExe.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            toolStripDropDownExe.Name = "toolStripDropDownExe";
            toolStripDropDownExe.Size = new global::System.Drawing.Size(29, 22);
            toolStripDropDownExe.Text = "Pick your custom app";
            //
            // toolStripSeparator21
            //
            toolStripSeparator21.Name = "toolStripSeparator21";
            toolStripSeparator21.Size = new global::System.Drawing.Size(6, 25);
            //
            // toolFSC
            //
            toolFSC.CheckOnClick = true;
            toolFSC.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            toolFSC.Image = global::wEditor.Properties.Resources.fullscreen;
            toolFSC.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            toolFSC.Name = "toolFSC";
            toolFSC.Size = new global::System.Drawing.Size(23, 22);
            toolFSC.Text = "Hide toolbar";
            toolFSC.Click += toolFSC_Click;
            //
            // toolStripButton7
            //
            toolStripButton7.Alignment = global::System.Windows.Forms.ToolStripItemAlignment.Right;
            toolStripButton7.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            toolStripButton7.Image = global::wEditor.Properties.Resources.term;
            toolStripButton7.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            toolStripButton7.Name = "toolStripButton7";
            toolStripButton7.Size = new global::System.Drawing.Size(23, 22);
            toolStripButton7.Text = "Terminal";
            toolStripButton7.Visible = false;
            toolStripButton7.Click += toolStripButton7_Click;
            //
            // toolStripButton8
            //
            toolStripButton8.Alignment = global::System.Windows.Forms.ToolStripItemAlignment.Right;
            toolStripButton8.Font = new global::System.Drawing.Font("Segoe UI", 9F, global::System.Drawing.FontStyle.Bold);
            toolStripButton8.ForeColor = global::System.Drawing.SystemColors.HotTrack;
            toolStripButton8.Image = global::wEditor.Properties.Resources.info;
            toolStripButton8.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            toolStripButton8.Name = "toolStripButton8";
            toolStripButton8.Size = new global::System.Drawing.Size(148, 22);
            toolStripButton8.Text = "Send your Feedback   ";
            toolStripButton8.Visible = false;
            toolStripButton8.Click += toolStripButton8_Click;
            //
            // RapNotify
            //
            RapNotify.BalloonTipIcon = global::System.Windows.Forms.ToolTipIcon.Info;
            RapNotify.Icon = (global::System.Drawing.Icon)resources.GetObject("RapNotify.Icon");
            RapNotify.Visible = true;
            RapNotify.BalloonTipClicked += RapNotify_BalloonTipClicked;
            RapNotify.MouseClick += RapNotify_MouseClick;
            //
            // panelHtml
            //
            panelHtml.BackColor = global::System.Drawing.Color.Gainsboro;
            panelHtml.Dock = global::System.Windows.Forms.DockStyle.Fill;
            panelHtml.Location = new global::System.Drawing.Point(0, 0);
            panelHtml.Name = "panelHtml";
            panelHtml.Size = new global::System.Drawing.Size(96, 100);
            panelHtml.TabIndex = 7;
            //
            // AllSplit
            //
            AllSplit.Dock = global::System.Windows.Forms.DockStyle.Fill;
            AllSplit.Location = new global::System.Drawing.Point(0, 0);
            AllSplit.Name = "AllSplit";
            //
            // AllSplit.Panel1
            //
            AllSplit.Panel1.Controls.Add(splitContainer2);
            AllSplit.Panel1MinSize = 100;
            //
            // AllSplit.Panel2
            //
            AllSplit.Panel2.Controls.Add(panelHtml);
            AllSplit.Panel2Collapsed = true;
            AllSplit.Size = new global::System.Drawing.Size(1153, 479);
            AllSplit.SplitterDistance = 729;
            AllSplit.TabIndex = 8;
            //
            // splitContainer2
            //
            splitContainer2.BackColor = global::System.Drawing.Color.SlateGray;
            splitContainer2.Dock = global::System.Windows.Forms.DockStyle.Fill;
            splitContainer2.Location = new global::System.Drawing.Point(0, 0);
            splitContainer2.Name = "splitContainer2";
            //
            // splitContainer2.Panel1
            //
            splitContainer2.Panel1.Controls.Add(splitContainer3);
            splitContainer2.Panel1.Controls.Add(toolStrip5);
            splitContainer2.Panel1.Controls.Add(toolStrip2);
            //
            // splitContainer2.Panel2
            //
            splitContainer2.Panel2.BackColor = global::System.Drawing.SystemColors.Control;
            splitContainer2.Panel2.Controls.Add(propertyGridHTML);
            splitContainer2.Panel2.Controls.Add(htmlEditor1);
            splitContainer2.Panel2.Controls.Add(toolStrip3);
            splitContainer2.Size = new global::System.Drawing.Size(1153, 479);
            splitContainer2.SplitterDistance = 500;
            splitContainer2.TabIndex = 5;
            //
            // splitContainer3
            //
            splitContainer3.Dock = global::System.Windows.Forms.DockStyle.Fill;
            splitContainer3.Location = new global::System.Drawing.Point(23, 0);
            splitContainer3.Name = "splitContainer3";
            //
            // splitContainer3.Panel1
            //
            splitContainer3.Panel1.Controls.Add(PanelEditor);
            //
            // splitContainer3.Panel2
            //
            splitContainer3.Panel2.Controls.Add(SeoRSTXT);
            splitContainer3.Panel2.Controls.Add(listBox1);
            splitContainer3.Panel2.Controls.Add(toolStrip6);
            splitContainer3.Panel2.Resize += splitContainer3_Panel2_Resize;
            splitContainer3.Panel2MinSize = 40;
            splitContainer3.Size = new global::System.Drawing.Size(454, 479);
            splitContainer3.SplitterDistance = 179;
            splitContainer3.TabIndex = 6;
            splitContainer3.SplitterMoved += splitContainer3_SplitterMoved;
            //
            // SeoRSTXT
            //
            SeoRSTXT.Anchor = global::System.Windows.Forms.AnchorStyles.Bottom | global::System.Windows.Forms.AnchorStyles.Left | global::System.Windows.Forms.AnchorStyles.Right;
            SeoRSTXT.Location = new global::System.Drawing.Point(0, 369);
            SeoRSTXT.Multiline = true;
            SeoRSTXT.Name = "SeoRSTXT";
            SeoRSTXT.Size = new global::System.Drawing.Size(271, 110);
            SeoRSTXT.TabIndex = 3;
            //
            // listBox1
            //
            listBox1.Anchor = global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Bottom | global::System.Windows.Forms.AnchorStyles.Left | global::System.Windows.Forms.AnchorStyles.Right;
            listBox1.Font = new global::System.Drawing.Font("Segoe UI", 9F, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, 0);
            listBox1.FormattingEnabled = true;
            listBox1.ItemHeight = 15;
            listBox1.Location = new global::System.Drawing.Point(0, 25);
            listBox1.Name = "listBox1";
            listBox1.ScrollAlwaysVisible = true;
            listBox1.Size = new global::System.Drawing.Size(274, 304);
            listBox1.TabIndex = 2;
            listBox1.MouseDown += listBox1_MouseDown;
            //
            // toolStrip6
            //
            toolStrip6.GripStyle = global::System.Windows.Forms.ToolStripGripStyle.Hidden;
            toolStrip6.Items.AddRange(new global::System.Windows.Forms.ToolStripItem[] {
            seoAutoCC});
            toolStrip6.Location = new global::System.Drawing.Point(0, 0);
            toolStrip6.Name = "toolStrip6";
            toolStrip6.RenderMode = global::System.Windows.Forms.ToolStripRenderMode.System;
            toolStrip6.Size = new global::System.Drawing.Size(271, 25);
            toolStrip6.TabIndex = 1;
            toolStrip6.Text = "toolStrip6";
            //
            // seoAutoCC
            //
            seoAutoCC.Alignment = global::System.Windows.Forms.ToolStripItemAlignment.Right;
            seoAutoCC.Enabled = false;
            seoAutoCC.Image = global::wEditor.Properties.Resources.tick;
            seoAutoCC.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            seoAutoCC.Name = "seoAutoCC";
            seoAutoCC.Size = new global::System.Drawing.Size(78, 22);
            seoAutoCC.Text = "CORRECT";
            seoAutoCC.Click += seoAutoCC_Click;
            //
            // toolStrip5
            //
            toolStrip5.BackColor = global::System.Drawing.SystemColors.InactiveBorder;
            toolStrip5.Dock = global::System.Windows.Forms.DockStyle.Left;
            toolStrip5.GripStyle = global::System.Windows.Forms.ToolStripGripStyle.Hidden;
            toolStrip5.Items.AddRange(new global::System.Windows.Forms.ToolStripItem[] {
            textBold,
            textItalic,
            textStrike,
            toolStripSeparator17,
            textH1,
            textH2,
            textH3,
            textH4,
            textH5,
            textH6,
            toolStripSeparator18,
            textImage,
            textEmail,
            textYoutube,
            toolStripSeparator19,
            textDiv,
            textLINK,
            textHR,
            textList,
            textSpace});
            toolStrip5.Location = new global::System.Drawing.Point(0, 0);
            toolStrip5.Name = "toolStrip5";
            toolStrip5.Padding = new global::System.Windows.Forms.Padding(0);
            toolStrip5.RenderMode = global::System.Windows.Forms.ToolStripRenderMode.System;
            toolStrip5.Size = new global::System.Drawing.Size(23, 479);
            toolStrip5.TabIndex = 5;
            toolStrip5.Text = "toolStrip5";
            //
            // textBold
            //
            textBold.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            textBold.Image = global::wEditor.Properties.Resources.text_bold;
            textBold.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            textBold.Name = "textBold";
            textBold.Size = new global::System.Drawing.Size(22, 20);
            textBold.Text = "Bold";
            textBold.Click += textBold_Click;
            //
            // textItalic
            //
            textItalic.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            textItalic.Image = global::wEditor.Properties.Resources.italic;
            textItalic.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            textItalic.Name = "textItalic";
            textItalic.Size = new global::System.Drawing.Size(22, 20);
            textItalic.Text = "Italic";
            textItalic.Click += textItalic_Click;
            //
            // textStrike
            //
            textStrike.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            textStrike.Image = global::wEditor.Properties.Resources.text_strikethrough;
            textStrike.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            textStrike.Name = "textStrike";
            textStrike.Size = new global::System.Drawing.Size(22, 20);
            textStrike.Text = "Strike";
            textStrike.Click += textStrike_Click;
            //
            // toolStripSeparator17
            //
            toolStripSeparator17.Name = "toolStripSeparator17";
            toolStripSeparator17.Size = new global::System.Drawing.Size(22, 6);
            //
            // textH1
            //
            textH1.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            textH1.Image = global::wEditor.Properties.Resources.heading1;
            textH1.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            textH1.Name = "textH1";
            textH1.Size = new global::System.Drawing.Size(22, 20);
            textH1.Text = "Header 1";
            //
            // textH2
            //
            textH2.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            textH2.Image = global::wEditor.Properties.Resources.heading2;
            textH2.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            textH2.Name = "textH2";
            textH2.Size = new global::System.Drawing.Size(22, 20);
            textH2.Text = "Header 2";
            //
            // textH3
            //
            textH3.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            textH3.Image = global::wEditor.Properties.Resources.heading3;
            textH3.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            textH3.Name = "textH3";
            textH3.Size = new global::System.Drawing.Size(22, 20);
            textH3.Text = "Header 3";
            //
            // textH4
            //
            textH4.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            textH4.Image = global::wEditor.Properties.Resources.heading4;
            textH4.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            textH4.Name = "textH4";
            textH4.Size = new global::System.Drawing.Size(22, 20);
            textH4.Text = "Header 4";
            //
            // textH5
            //
            textH5.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            textH5.Image = global::wEditor.Properties.Resources.heading5;
            textH5.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            textH5.Name = "textH5";
            textH5.Size = new global::System.Drawing.Size(22, 20);
            textH5.Text = "Header 5";
            //
            // textH6
            //
            textH6.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            textH6.Image = global::wEditor.Properties.Resources.heading6;
            textH6.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            textH6.Name = "textH6";
            textH6.Size = new global::System.Drawing.Size(22, 20);
            textH6.Text = "Header 6";
            //
            // toolStripSeparator18
            //
            toolStripSeparator18.Name = "toolStripSeparator18";
            toolStripSeparator18.Size = new global::System.Drawing.Size(22, 6);
            //
            // textImage
            //
            textImage.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            textImage.Image = global::wEditor.Properties.Resources.image;
            textImage.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            textImage.Name = "textImage";
            textImage.Size = new global::System.Drawing.Size(22, 20);
            textImage.Text = "Insert Image";
            textImage.Click += textImage_Click;
            //
            // textEmail
            //
            textEmail.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            textEmail.Image = global::wEditor.Properties.Resources.email;
            textEmail.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            textEmail.Name = "textEmail";
            textEmail.Size = new global::System.Drawing.Size(22, 20);
            textEmail.Text = "Insert email";
            textEmail.Click += textEmail_Click;
            //
            // textYoutube
            //
            textYoutube.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            textYoutube.Image = global::wEditor.Properties.Resources.youtube;
            textYoutube.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            textYoutube.Name = "textYoutube";
            textYoutube.Size = new global::System.Drawing.Size(22, 20);
            textYoutube.Text = "Insert Youtube Video";
            textYoutube.Click += textYoutube_Click;
            //
            // toolStripSeparator19
            //
            toolStripSeparator19.Name = "toolStripSeparator19";
            toolStripSeparator19.Size = new global::System.Drawing.Size(22, 6);
            //
            // textDiv
            //
            textDiv.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            textDiv.Image = global::wEditor.Properties.Resources.div;
            textDiv.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            textDiv.Name = "textDiv";
            textDiv.Size = new global::System.Drawing.Size(22, 20);
            textDiv.Text = "Insert DIV";
            textDiv.Click += textDiv_Click;
            //
            // textLINK
            //
            textLINK.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            textLINK.Image = global::wEditor.Properties.Resources.icon_link;
            textLINK.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            textLINK.Name = "textLINK";
            textLINK.Size = new global::System.Drawing.Size(22, 20);
            textLINK.Text = "Insert Link";
            textLINK.Click += textLINK_Click;
            //
            // textHR
            //
            textHR.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            textHR.Image = global::wEditor.Properties.Resources.hr1;
            textHR.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            textHR.Name = "textHR";
            textHR.Size = new global::System.Drawing.Size(22, 20);
            textHR.Text = "Horizontal Line";
            //
            // textList
            //
            textList.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            textList.Image = global::wEditor.Properties.Resources.text_list_bullets;
            textList.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            textList.Name = "textList";
            textList.Size = new global::System.Drawing.Size(22, 20);
            textList.Text = "List";
            //
            // textSpace
            //
            textSpace.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            textSpace.Image = global::wEditor.Properties.Resources.space;
            textSpace.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            textSpace.Name = "textSpace";
            textSpace.Size = new global::System.Drawing.Size(22, 20);
            textSpace.Text = "Html space";
            //
            // toolStrip2
            //
            toolStrip2.BackColor = global::System.Drawing.SystemColors.InactiveBorder;
            toolStrip2.Dock = global::System.Windows.Forms.DockStyle.Right;
            toolStrip2.GripStyle = global::System.Windows.Forms.ToolStripGripStyle.Hidden;
            toolStrip2.Items.AddRange(new global::System.Windows.Forms.ToolStripItem[] {
            TOHTML,
            TOEDITO,
            toolStripSeparator3,
            FORM,
            TEXTBOX,
            TEXTAREA,
            CHECKBOX,
            RADIOBUTTON,
            BUTTON,
            TYPEFILE,
            SELECT,
            toolStripSeparator12,
            F12,
            F66,
            F48,
            F84,
            F3333,
            F444,
            F39,
            F93,
            toolStripSeparator13});
            toolStrip2.Location = new global::System.Drawing.Point(477, 0);
            toolStrip2.Name = "toolStrip2";
            toolStrip2.Padding = new global::System.Windows.Forms.Padding(0);
            toolStrip2.RenderMode = global::System.Windows.Forms.ToolStripRenderMode.System;
            toolStrip2.Size = new global::System.Drawing.Size(23, 479);
            toolStrip2.TabIndex = 2;
            toolStrip2.Text = "toolStrip2";
            //
            // TOHTML
            //
            TOHTML.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            TOHTML.Enabled = false;
            TOHTML.Image = global::wEditor.Properties.Resources.tocomposer;
            TOHTML.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            TOHTML.Name = "TOHTML";
            TOHTML.Size = new global::System.Drawing.Size(22, 20);
            TOHTML.Text = "Code to Composer";
            TOHTML.Click += TOHTML_Click;
            //
            // TOEDITO
            //
            TOEDITO.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            TOEDITO.Image = global::wEditor.Properties.Resources.tocoder;
            TOEDITO.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            TOEDITO.Name = "TOEDITO";
            TOEDITO.Size = new global::System.Drawing.Size(22, 20);
            TOEDITO.Text = "Composer to Coder";
            TOEDITO.Click += TOEDITO_Click;
            //
            // toolStripSeparator3
            //
            toolStripSeparator3.Name = "toolStripSeparator3";
            toolStripSeparator3.Size = new global::System.Drawing.Size(22, 6);
            //
            // FORM
            //
            FORM.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            FORM.Image = global::wEditor.Properties.Resources.form;
            FORM.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            FORM.Name = "FORM";
            FORM.Size = new global::System.Drawing.Size(22, 20);
            FORM.Text = "Insert Form";
            //
            // TEXTBOX
            //
            TEXTBOX.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            TEXTBOX.Image = global::wEditor.Properties.Resources.textbox;
            TEXTBOX.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            TEXTBOX.Name = "TEXTBOX";
            TEXTBOX.Size = new global::System.Drawing.Size(22, 20);
            TEXTBOX.Text = "Insert Textbox";
            //
            // TEXTAREA
            //
            TEXTAREA.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            TEXTAREA.Image = global::wEditor.Properties.Resources.textarea;
            TEXTAREA.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            TEXTAREA.Name = "TEXTAREA";
            TEXTAREA.Size = new global::System.Drawing.Size(22, 20);
            TEXTAREA.Text = "Insert Textarea";
            //
            // CHECKBOX
            //
            CHECKBOX.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            CHECKBOX.Image = global::wEditor.Properties.Resources.checkbox;
            CHECKBOX.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            CHECKBOX.Name = "CHECKBOX";
            CHECKBOX.Size = new global::System.Drawing.Size(22, 20);
            CHECKBOX.Text = "Insert Checkbox";
            //
            // RADIOBUTTON
            //
            RADIOBUTTON.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            RADIOBUTTON.Image = global::wEditor.Properties.Resources.radiobutton;
            RADIOBUTTON.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            RADIOBUTTON.Name = "RADIOBUTTON";
            RADIOBUTTON.Size = new global::System.Drawing.Size(22, 20);
            RADIOBUTTON.Text = "Insert Radio button";
            //
            // BUTTON
            //
            BUTTON.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            BUTTON.Image = global::wEditor.Properties.Resources.button;
            BUTTON.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            BUTTON.Name = "BUTTON";
            BUTTON.Size = new global::System.Drawing.Size(22, 20);
            BUTTON.Text = "Insert Button";
            //
            // TYPEFILE
            //
            TYPEFILE.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            TYPEFILE.Image = global::wEditor.Properties.Resources.buttonbrowse;
            TYPEFILE.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            TYPEFILE.Name = "TYPEFILE";
            TYPEFILE.Size = new global::System.Drawing.Size(22, 20);
            TYPEFILE.Text = "toolStripButton3";
            //
            // SELECT
            //
            SELECT.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            SELECT.Image = global::wEditor.Properties.Resources.hselectx;
            SELECT.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            SELECT.Name = "SELECT";
            SELECT.Size = new global::System.Drawing.Size(22, 20);
            SELECT.Text = "Insert Select";
            //
            // toolStripSeparator12
            //
            toolStripSeparator12.Name = "toolStripSeparator12";
            toolStripSeparator12.Size = new global::System.Drawing.Size(22, 6);
            //
            // F12
            //
            F12.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            F12.Image = global::wEditor.Properties.Resources._12;
            F12.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            F12.Name = "F12";
            F12.Size = new global::System.Drawing.Size(22, 20);
            F12.Text = "Insert Layout 12";
            //
            // F66
            //
            F66.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            F66.Image = global::wEditor.Properties.Resources._66;
            F66.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            F66.Name = "F66";
            F66.Size = new global::System.Drawing.Size(22, 20);
            F66.Text = "Insert Layout 6/6";
            //
            // F48
            //
            F48.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            F48.Image = global::wEditor.Properties.Resources._48;
            F48.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            F48.Name = "F48";
            F48.Size = new global::System.Drawing.Size(22, 20);
            F48.Text = "Insert Layout 4/8";
            //
            // F84
            //
            F84.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            F84.Image = global::wEditor.Properties.Resources._84;
            F84.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            F84.Name = "F84";
            F84.Size = new global::System.Drawing.Size(22, 20);
            F84.Text = "Insert Layout 8/4";
            //
            // F3333
            //
            F3333.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            F3333.Image = global::wEditor.Properties.Resources._3333;
            F3333.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            F3333.Name = "F3333";
            F3333.Size = new global::System.Drawing.Size(22, 20);
            F3333.Text = "Insert Layout 3/3/3/3";
            //
            // F444
            //
            F444.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            F444.Image = global::wEditor.Properties.Resources._444;
            F444.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            F444.Name = "F444";
            F444.Size = new global::System.Drawing.Size(22, 20);
            F444.Text = "Insert Layout 4/4/4";
            //
            // F39
            //
            F39.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            F39.Image = global::wEditor.Properties.Resources._39;
            F39.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            F39.Name = "F39";
            F39.Size = new global::System.Drawing.Size(22, 20);
            F39.Text = "Insert Layout 3/9";
            //
            // F93
            //
            F93.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            F93.Image = global::wEditor.Properties.Resources._93;
            F93.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            F93.Name = "F93";
            F93.Size = new global::System.Drawing.Size(22, 20);
            F93.Text = "Insert Layout 9/3";
            //
            // toolStripSeparator13
            //
            toolStripSeparator13.Name = "toolStripSeparator13";
            toolStripSeparator13.Size = new global::System.Drawing.Size(22, 6);
            //
            // propertyGridHTML
            //
            propertyGridHTML.Anchor = global::System.Windows.Forms.AnchorStyles.Bottom | global::System.Windows.Forms.AnchorStyles.Left | global::System.Windows.Forms.AnchorStyles.Right;
            propertyGridHTML.HelpVisible = false;
            propertyGridHTML.Location = new global::System.Drawing.Point(3, 324);
            propertyGridHTML.Name = "propertyGridHTML";
            propertyGridHTML.PropertySort = global::System.Windows.Forms.PropertySort.NoSort;
            propertyGridHTML.Size = new global::System.Drawing.Size(643, 150);
            propertyGridHTML.TabIndex = 4;
            propertyGridHTML.ToolbarVisible = false;
            propertyGridHTML.PropertyValueChanged += propertyGridHTML_PropertyValueChanged;
            propertyGridHTML.ParentChanged += propertyGridHTML_ParentChanged;
            //
            // htmlEditor1
            //
            htmlEditor1.Anchor = global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Bottom | global::System.Windows.Forms.AnchorStyles.Left | global::System.Windows.Forms.AnchorStyles.Right;
            htmlEditor1.BaseUrl = "";
            htmlEditor1.IsDefaultContextMenuEnabled = true;
            htmlEditor1.Location = new global::System.Drawing.Point(3, 33);
            htmlEditor1.Margin = new global::System.Windows.Forms.Padding(3, 3, 3, 30);
            htmlEditor1.Name = "htmlEditor1";
            htmlEditor1.OnInsert = true;
            htmlEditor1.ReadOnly = false;
            htmlEditor1.Size = new global::System.Drawing.Size(643, 286);
            htmlEditor1.Style = null;
            htmlEditor1.TabIndex = 3;
            htmlEditor1.WrapText = true;
            //
            // toolStrip3
            //
            toolStrip3.BackColor = global::System.Drawing.Color.WhiteSmoke;
            toolStrip3.GripStyle = global::System.Windows.Forms.ToolStripGripStyle.Hidden;
            toolStrip3.Items.AddRange(new global::System.Windows.Forms.ToolStripItem[] {
            EU,
            ER,
            toolStripSeparator5,
            TXP,
            TXM,
            toolStripSeparator10,
            EB,
            EI,
            EUN,
            toolStripSeparator6,
            TL,
            TC,
            TR,
            TJ,
            toolStripSeparator7,
            FontBox,
            FB,
            FF,
            toolStripSeparator8,
            LNK,
            ULK,
            toolStripSeparator9,
            CLEAN,
            InsertImage,
            InserTable2});
            toolStrip3.Location = new global::System.Drawing.Point(0, 0);
            toolStrip3.Name = "toolStrip3";
            toolStrip3.Padding = new global::System.Windows.Forms.Padding(0, 0, 1, 4);
            toolStrip3.RenderMode = global::System.Windows.Forms.ToolStripRenderMode.System;
            toolStrip3.Size = new global::System.Drawing.Size(649, 30);
            toolStrip3.TabIndex = 1;
            toolStrip3.Text = "toolStrip3";
            toolStrip3.ItemClicked += toolStrip3_ItemClicked;
            //
            // EU
            //
            EU.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            EU.Image = global::wEditor.Properties.Resources.undo1;
            EU.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            EU.Name = "EU";
            EU.Size = new global::System.Drawing.Size(23, 23);
            EU.Text = "Undo";
            EU.Click += EU_Click;
            //
            // ER
            //
            ER.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            ER.Image = global::wEditor.Properties.Resources.redo1;
            ER.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            ER.Name = "ER";
            ER.Size = new global::System.Drawing.Size(23, 23);
            ER.Text = "Redo";
            ER.Click += ER_Click;
            //
            // toolStripSeparator5
            //
            toolStripSeparator5.Name = "toolStripSeparator5";
            toolStripSeparator5.Size = new global::System.Drawing.Size(6, 26);
            //
            // TXP
            //
            TXP.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            TXP.Image = global::wEditor.Properties.Resources.plus;
            TXP.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            TXP.Name = "TXP";
            TXP.Size = new global::System.Drawing.Size(23, 23);
            TXP.Text = "Incrase font size";
            TXP.Click += TXP_Click;
            //
            // TXM
            //
            TXM.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            TXM.Image = global::wEditor.Properties.Resources.minus;
            TXM.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            TXM.Name = "TXM";
            TXM.Size = new global::System.Drawing.Size(23, 23);
            TXM.Text = "Decrase font size";
            TXM.Click += TXM_Click;
            //
            // toolStripSeparator10
            //
            toolStripSeparator10.Name = "toolStripSeparator10";
            toolStripSeparator10.Size = new global::System.Drawing.Size(6, 26);
            //
            // EB
            //
            EB.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            EB.Image = global::wEditor.Properties.Resources.text_bold;
            EB.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            EB.Name = "EB";
            EB.Size = new global::System.Drawing.Size(23, 23);
            EB.Text = "Bold";
            EB.Click += EB_Click;
            //
            // EI
            //
            EI.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            EI.Image = global::wEditor.Properties.Resources.italic;
            EI.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            EI.Name = "EI";
            EI.Size = new global::System.Drawing.Size(23, 23);
            EI.Text = "Italic";
            EI.Click += EI_Click;
            //
            // EUN
            //
            EUN.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            EUN.Image = global::wEditor.Properties.Resources.text_underline;
            EUN.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            EUN.Name = "EUN";
            EUN.Size = new global::System.Drawing.Size(23, 23);
            EUN.Text = "Underline";
            EUN.Click += EUN_Click;
            //
            // toolStripSeparator6
            //
            toolStripSeparator6.Name = "toolStripSeparator6";
            toolStripSeparator6.Size = new global::System.Drawing.Size(6, 26);
            //
            // TL
            //
            TL.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            TL.Image = global::wEditor.Properties.Resources.text_align_left;
            TL.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            TL.Name = "TL";
            TL.Size = new global::System.Drawing.Size(23, 23);
            TL.Text = "Align left";
            TL.Click += TL_Click;
            //
            // TC
            //
            TC.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            TC.Image = global::wEditor.Properties.Resources.text_align_center;
            TC.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            TC.Name = "TC";
            TC.Size = new global::System.Drawing.Size(23, 23);
            TC.Text = "Align center";
            TC.Click += TC_Click;
            //
            // TR
            //
            TR.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            TR.Image = global::wEditor.Properties.Resources.text_align_right;
            TR.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            TR.Name = "TR";
            TR.Size = new global::System.Drawing.Size(23, 23);
            TR.Text = "Align right";
            TR.Click += TR_Click;
            //
            // TJ
            //
            TJ.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            TJ.Image = global::wEditor.Properties.Resources.text_align_justify;
            TJ.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            TJ.Name = "TJ";
            TJ.Size = new global::System.Drawing.Size(23, 23);
            TJ.Text = "Align Justify";
            TJ.Click += TJ_Click;
            //
            // toolStripSeparator7
            //
            toolStripSeparator7.Name = "toolStripSeparator7";
            toolStripSeparator7.Size = new global::System.Drawing.Size(6, 26);
            //
            // FontBox
            //
            FontBox.DropDownStyle = global::System.Windows.Forms.ComboBoxStyle.DropDownList;
            FontBox.FlatStyle = global::System.Windows.Forms.FlatStyle.Standard;
            FontBox.Name = "FontBox";
            FontBox.Size = new global::System.Drawing.Size(121, 26);
            FontBox.SelectedIndexChanged += FontBox_SelectedIndexChanged_1;
            //
            // FB
            //
            FB.BackgroundImage = global::wEditor.Properties.Resources.square;
            FB.BackgroundImageLayout = global::System.Windows.Forms.ImageLayout.Stretch;
            FB.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            FB.Font = new global::System.Drawing.Font("Segoe UI", 10F);
            FB.Image = global::wEditor.Properties.Resources.square;
            FB.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            FB.Name = "FB";
            FB.Size = new global::System.Drawing.Size(25, 23);
            FB.Text = "   ";
            FB.Click += FB_Click;
            //
            // FF
            //
            FF.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            FF.Font = new global::System.Drawing.Font("Segoe UI", 10F, global::System.Drawing.FontStyle.Bold);
            FF.Image = global::wEditor.Properties.Resources.square;
            FF.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            FF.Name = "FF";
            FF.Size = new global::System.Drawing.Size(28, 23);
            FF.Text = " F ";
            FF.Click += FF_Click;
            //
            // toolStripSeparator8
            //
            toolStripSeparator8.Name = "toolStripSeparator8";
            toolStripSeparator8.Size = new global::System.Drawing.Size(6, 26);
            //
            // LNK
            //
            LNK.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            LNK.Image = global::wEditor.Properties.Resources.elink;
            LNK.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            LNK.Name = "LNK";
            LNK.Size = new global::System.Drawing.Size(23, 23);
            LNK.Text = "Insert Link";
            LNK.Click += LNK_Click;
            //
            // ULK
            //
            ULK.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            ULK.Image = global::wEditor.Properties.Resources.eunlink;
            ULK.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            ULK.Name = "ULK";
            ULK.Size = new global::System.Drawing.Size(23, 23);
            ULK.Text = "Remove Link";
            ULK.Click += ULK_Click;
            //
            // toolStripSeparator9
            //
            toolStripSeparator9.Name = "toolStripSeparator9";
            toolStripSeparator9.Size = new global::System.Drawing.Size(6, 26);
            //
            // CLEAN
            //
            CLEAN.Alignment = global::System.Windows.Forms.ToolStripItemAlignment.Right;
            CLEAN.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            CLEAN.Image = global::wEditor.Properties.Resources.trash;
            CLEAN.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            CLEAN.Name = "CLEAN";
            CLEAN.Size = new global::System.Drawing.Size(23, 23);
            CLEAN.Text = "Clean All";
            CLEAN.Click += CLEAN_Click;
            //
            // InsertImage
            //
            InsertImage.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            InsertImage.Image = global::wEditor.Properties.Resources.image1;
            InsertImage.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            InsertImage.Name = "InsertImage";
            InsertImage.Size = new global::System.Drawing.Size(23, 23);
            InsertImage.Text = "InserImage";
            InsertImage.Click += toolStripButton6_Click_1;
            //
            // InserTable2
            //
            InserTable2.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            InserTable2.Image = global::wEditor.Properties.Resources.tables;
            InserTable2.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            InserTable2.Name = "InserTable2";
            InserTable2.Size = new global::System.Drawing.Size(29, 23);
            InserTable2.Text = "toolStripButton6";
            InserTable2.Click += InserTable2_Click;
            //
            // imageList1
            //
            imageList1.ColorDepth = global::System.Windows.Forms.ColorDepth.Depth8Bit;
            imageList1.ImageSize = new global::System.Drawing.Size(22, 22);
            imageList1.TransparentColor = global::System.Drawing.Color.Transparent;
            //
            // editorContex
            //
            editorContex.Items.AddRange(new global::System.Windows.Forms.ToolStripItem[] {
            tagliaToolStripMenuItem,
            copiaToolStripMenuItem,
            incollaToolStripMenuItem,
            selezionaTuttoToolStripMenuItem,
            toolStripSeparator15,
            hTMLComposerToolStripMenuItem,
            insertSnipsetToolStripMenuItem});
            editorContex.Name = "editorContex";
            editorContex.Size = new global::System.Drawing.Size(165, 142);
            editorContex.VisibleChanged += editorContex_VisibleChanged;
            //
            // tagliaToolStripMenuItem
            //
            tagliaToolStripMenuItem.Image = global::wEditor.Properties.Resources.cut;
            tagliaToolStripMenuItem.Name = "tagliaToolStripMenuItem";
            tagliaToolStripMenuItem.Size = new global::System.Drawing.Size(164, 22);
            tagliaToolStripMenuItem.Text = "Taglia";
            tagliaToolStripMenuItem.Click += tagliaToolStripMenuItem_Click;
            //
            // copiaToolStripMenuItem
            //
            copiaToolStripMenuItem.Image = global::wEditor.Properties.Resources.copy;
            copiaToolStripMenuItem.Name = "copiaToolStripMenuItem";
            copiaToolStripMenuItem.Size = new global::System.Drawing.Size(164, 22);
            copiaToolStripMenuItem.Text = "Copia";
            copiaToolStripMenuItem.Click += copiaToolStripMenuItem_Click;
            //
            // incollaToolStripMenuItem
            //
            incollaToolStripMenuItem.Image = global::wEditor.Properties.Resources.ext;
            incollaToolStripMenuItem.Name = "incollaToolStripMenuItem";
            incollaToolStripMenuItem.Size = new global::System.Drawing.Size(164, 22);
            incollaToolStripMenuItem.Text = "Incolla";
            incollaToolStripMenuItem.Click += incollaToolStripMenuItem_Click;
            //
            // selezionaTuttoToolStripMenuItem
            //
            selezionaTuttoToolStripMenuItem.Image = global::wEditor.Properties.Resources.text_linespacing;
            selezionaTuttoToolStripMenuItem.Name = "selezionaTuttoToolStripMenuItem";
            selezionaTuttoToolStripMenuItem.Size = new global::System.Drawing.Size(164, 22);
            selezionaTuttoToolStripMenuItem.Text = "Seleziona tutto";
            selezionaTuttoToolStripMenuItem.Click += selezionaTuttoToolStripMenuItem_Click;
            //
            // toolStripSeparator15
            //
            toolStripSeparator15.Name = "toolStripSeparator15";
            toolStripSeparator15.Size = new global::System.Drawing.Size(161, 6);
            //
            // hTMLComposerToolStripMenuItem
            //
            hTMLComposerToolStripMenuItem.Image = global::wEditor.Properties.Resources.wand;
            hTMLComposerToolStripMenuItem.Name = "hTMLComposerToolStripMenuItem";
            hTMLComposerToolStripMenuItem.Size = new global::System.Drawing.Size(164, 22);
            hTMLComposerToolStripMenuItem.Text = "HTML Composer";
            hTMLComposerToolStripMenuItem.Click += HTMLComposerToolStripMenuItem_Click;
            hTMLComposerToolStripMenuItem.VisibleChanged += hTMLComposerToolStripMenuItem_VisibleChanged;
            //
            // insertSnipsetToolStripMenuItem
            //
            insertSnipsetToolStripMenuItem.Image = global::wEditor.Properties.Resources.toggle3;
            insertSnipsetToolStripMenuItem.Name = "insertSnipsetToolStripMenuItem";
            insertSnipsetToolStripMenuItem.Size = new global::System.Drawing.Size(164, 22);
            insertSnipsetToolStripMenuItem.Text = "Insert as Snipset";
            insertSnipsetToolStripMenuItem.Click += insertSnipsetToolStripMenuItem_Click;
            //
            // splitContainer4
            //
            splitContainer4.BackColor = global::System.Drawing.SystemColors.InactiveBorder;
            splitContainer4.Dock = global::System.Windows.Forms.DockStyle.Fill;
            splitContainer4.Location = new global::System.Drawing.Point(0, 50);
            splitContainer4.Name = "splitContainer4";
            splitContainer4.Orientation = global::System.Windows.Forms.Orientation.Horizontal;
            //
            // splitContainer4.Panel1
            //
            splitContainer4.Panel1.Controls.Add(splitContainer5);
            //
            // splitContainer4.Panel2
            //
            splitContainer4.Panel2.Controls.Add(splitContainer7);
            splitContainer4.Size = new global::System.Drawing.Size(1638, 658);
            splitContainer4.SplitterDistance = 479;
            splitContainer4.SplitterWidth = 8;
            splitContainer4.TabIndex = 110;
            //
            // splitContainer5
            //
            splitContainer5.BackColor = global::System.Drawing.Color.SlateGray;
            splitContainer5.Dock = global::System.Windows.Forms.DockStyle.Fill;
            splitContainer5.Location = new global::System.Drawing.Point(0, 0);
            splitContainer5.Name = "splitContainer5";
            //
            // splitContainer5.Panel1
            //
            splitContainer5.Panel1.Controls.Add(LeftPanel);
            //
            // splitContainer5.Panel2
            //
            splitContainer5.Panel2.Controls.Add(splitContainer8);
            splitContainer5.Size = new global::System.Drawing.Size(1638, 479);
            splitContainer5.SplitterDistance = 227;
            splitContainer5.TabIndex = 0;
            //
            // splitContainer8
            //
            splitContainer8.Dock = global::System.Windows.Forms.DockStyle.Fill;
            splitContainer8.Location = new global::System.Drawing.Point(0, 0);
            splitContainer8.Name = "splitContainer8";
            //
            // splitContainer8.Panel1
            //
            splitContainer8.Panel1.Controls.Add(splitContainer6);
            //
            // splitContainer8.Panel2
            //
            splitContainer8.Panel2.Controls.Add(panel2Proj);
            splitContainer8.Panel2.Controls.Add(toolStrip7);
            splitContainer8.Panel2Collapsed = true;
            splitContainer8.Size = new global::System.Drawing.Size(1407, 479);
            splitContainer8.SplitterDistance = 1184;
            splitContainer8.TabIndex = 1;
            splitContainer8.SplitterMoved += splitContainer8_SplitterMoved;
            //
            // splitContainer6
            //
            splitContainer6.BackColor = global::System.Drawing.Color.SlateGray;
            splitContainer6.Dock = global::System.Windows.Forms.DockStyle.Fill;
            splitContainer6.Location = new global::System.Drawing.Point(0, 0);
            splitContainer6.Name = "splitContainer6";
            //
            // splitContainer6.Panel1
            //
            splitContainer6.Panel1.Controls.Add(AllSplit);
            //
            // splitContainer6.Panel2
            //
            splitContainer6.Panel2.Controls.Add(FTPPanel);
            splitContainer6.Size = new global::System.Drawing.Size(1407, 479);
            splitContainer6.SplitterDistance = 1153;
            splitContainer6.TabIndex = 0;
            splitContainer6.SplitterMoved += splitContainer6_SplitterMoved;
            //
            // panel2Proj
            //
            panel2Proj.Anchor = global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Bottom | global::System.Windows.Forms.AnchorStyles.Left | global::System.Windows.Forms.AnchorStyles.Right;
            panel2Proj.Location = new global::System.Drawing.Point(3, 28);
            panel2Proj.Name = "panel2Proj";
            panel2Proj.Size = new global::System.Drawing.Size(336, 825);
            panel2Proj.TabIndex = 1;
            //
            // toolStrip7
            //
            toolStrip7.Items.AddRange(new global::System.Windows.Forms.ToolStripItem[] {
            toolStripButton4,
            toolStripButton5,
            GETSVN,
            toolStripButton9});
            toolStrip7.Location = new global::System.Drawing.Point(0, 0);
            toolStrip7.Name = "toolStrip7";
            toolStrip7.Size = new global::System.Drawing.Size(96, 25);
            toolStrip7.TabIndex = 0;
            toolStrip7.Text = "toolStrip7";
            //
            // toolStripButton4
            //
            toolStripButton4.Alignment = global::System.Windows.Forms.ToolStripItemAlignment.Right;
            toolStripButton4.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            toolStripButton4.Image = (global::System.Drawing.Image)resources.GetObject("toolStripButton4.Image");
            toolStripButton4.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            toolStripButton4.Name = "toolStripButton4";
            toolStripButton4.Size = new global::System.Drawing.Size(23, 22);
            toolStripButton4.Text = "toolStripButton4";
            //
            // toolStripButton5
            //
            toolStripButton5.Alignment = global::System.Windows.Forms.ToolStripItemAlignment.Right;
            toolStripButton5.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            toolStripButton5.Image = (global::System.Drawing.Image)resources.GetObject("toolStripButton5.Image");
            toolStripButton5.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            toolStripButton5.Name = "toolStripButton5";
            toolStripButton5.Size = new global::System.Drawing.Size(23, 22);
            toolStripButton5.Text = "SVNSETTINGS";
            toolStripButton5.Click += toolStripButton5_Click;
            //
            // GETSVN
            //
            GETSVN.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            GETSVN.Image = (global::System.Drawing.Image)resources.GetObject("GETSVN.Image");
            GETSVN.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            GETSVN.Name = "GETSVN";
            GETSVN.Size = new global::System.Drawing.Size(23, 22);
            GETSVN.Text = "SVNCONNECT";
            GETSVN.Click += toolStripButton6_Click;
            //
            // toolStripButton9
            //
            toolStripButton9.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            toolStripButton9.Image = (global::System.Drawing.Image)resources.GetObject("toolStripButton9.Image");
            toolStripButton9.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            toolStripButton9.Name = "toolStripButton9";
            toolStripButton9.Size = new global::System.Drawing.Size(23, 20);
            toolStripButton9.Text = "toolStripButton9";
            toolStripButton9.Click += toolStripButton9_Click;
            //
            // splitContainer7
            //
            splitContainer7.Dock = global::System.Windows.Forms.DockStyle.Fill;
            splitContainer7.Location = new global::System.Drawing.Point(0, 0);
            splitContainer7.Name = "splitContainer7";
            //
            // splitContainer7.Panel1
            //
            splitContainer7.Panel1.BackColor = global::System.Drawing.Color.White;
            splitContainer7.Panel1.Controls.Add(toolStrip4);
            splitContainer7.Panel1.Controls.Add(notifyList);
            //
            // splitContainer7.Panel2
            //
            splitContainer7.Panel2.BackColor = global::System.Drawing.Color.Black;
            splitContainer7.Panel2.Controls.Add(toolSCMDT);
            splitContainer7.Panel2.Controls.Add(statusStrip2);
            splitContainer7.Panel2.Controls.Add(CMDControl1);
            splitContainer7.Panel2Collapsed = true;
            splitContainer7.Size = new global::System.Drawing.Size(1638, 171);
            splitContainer7.SplitterDistance = 1089;
            splitContainer7.TabIndex = 0;
            //
            // toolStrip4
            //
            toolStrip4.Items.AddRange(new global::System.Windows.Forms.ToolStripItem[] {
            toolStripButton2,
            toolStripButton3});
            toolStrip4.Location = new global::System.Drawing.Point(0, 0);
            toolStrip4.Name = "toolStrip4";
            toolStrip4.Size = new global::System.Drawing.Size(1638, 25);
            toolStrip4.TabIndex = 2;
            toolStrip4.Text = "toolStrip4";
            //
            // toolStripButton2
            //
            toolStripButton2.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            toolStripButton2.Image = global::wEditor.Properties.Resources.clear;
            toolStripButton2.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            toolStripButton2.Name = "toolStripButton2";
            toolStripButton2.Size = new global::System.Drawing.Size(23, 22);
            toolStripButton2.Text = "Cancella notifiche";
            toolStripButton2.Click += toolStripButton2_Click;
            //
            // toolStripButton3
            //
            toolStripButton3.Alignment = global::System.Windows.Forms.ToolStripItemAlignment.Right;
            toolStripButton3.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            toolStripButton3.Image = global::wEditor.Properties.Resources.close;
            toolStripButton3.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            toolStripButton3.Name = "toolStripButton3";
            toolStripButton3.Size = new global::System.Drawing.Size(23, 22);
            toolStripButton3.Text = "Hide";
            toolStripButton3.Click += toolStripButton3_Click;
            //
            // notifyList
            //
            notifyList.AllowDrop = true;
            notifyList.Anchor = global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Bottom | global::System.Windows.Forms.AnchorStyles.Left | global::System.Windows.Forms.AnchorStyles.Right;
            notifyList.BorderStyle = global::System.Windows.Forms.BorderStyle.None;
            notifyList.DrawMode = global::System.Windows.Forms.DrawMode.OwnerDrawFixed;
            notifyList.FormattingEnabled = true;
            notifyList.ItemHeight = 20;
            notifyList.Location = new global::System.Drawing.Point(-3, 27);
            notifyList.Name = "notifyList";
            notifyList.Size = new global::System.Drawing.Size(1638, 120);
            notifyList.TabIndex = 0;
            //
            // toolSCMDT
            //
            toolSCMDT.GripStyle = global::System.Windows.Forms.ToolStripGripStyle.Hidden;
            toolSCMDT.Items.AddRange(new global::System.Windows.Forms.ToolStripItem[] {
            ADDCMD});
            toolSCMDT.Location = new global::System.Drawing.Point(0, 0);
            toolSCMDT.Name = "toolSCMDT";
            toolSCMDT.RenderMode = global::System.Windows.Forms.ToolStripRenderMode.System;
            toolSCMDT.Size = new global::System.Drawing.Size(96, 25);
            toolSCMDT.TabIndex = 2;
            toolSCMDT.Text = "toolStrip8";
            //
            // ADDCMD
            //
            ADDCMD.Alignment = global::System.Windows.Forms.ToolStripItemAlignment.Right;
            ADDCMD.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            ADDCMD.Image = global::wEditor.Properties.Resources.addplus;
            ADDCMD.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            ADDCMD.Name = "ADDCMD";
            ADDCMD.Size = new global::System.Drawing.Size(23, 22);
            ADDCMD.Text = "Add new Exe";
            ADDCMD.Click += ADDCMD_Click;
            //
            // statusStrip2
            //
            statusStrip2.Items.AddRange(new global::System.Windows.Forms.ToolStripItem[] {
            CMDTarget});
            statusStrip2.Location = new global::System.Drawing.Point(0, 78);
            statusStrip2.Name = "statusStrip2";
            statusStrip2.Size = new global::System.Drawing.Size(96, 22);
            statusStrip2.TabIndex = 1;
            statusStrip2.Text = "statusStrip2";
            //
            // CMDTarget
            //
            CMDTarget.BackColor = global::System.Drawing.Color.Transparent;
            CMDTarget.Name = "CMDTarget";
            CMDTarget.Size = new global::System.Drawing.Size(16, 17);
            CMDTarget.Text = "...";
            //
            // CMDControl1
            //
            CMDControl1.Anchor = global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Bottom | global::System.Windows.Forms.AnchorStyles.Left | global::System.Windows.Forms.AnchorStyles.Right;
            CMDControl1.IsInputEnabled = true;
            CMDControl1.Location = new global::System.Drawing.Point(0, 25);
            CMDControl1.Name = "CMDControl1";
            CMDControl1.SendKeyboardCommandsToProcess = false;
            CMDControl1.ShowDiagnostics = false;
            CMDControl1.Size = new global::System.Drawing.Size(545, 124);
            CMDControl1.TabIndex = 0;
            //
            // ConsoleUI
            //
            ConsoleUI.Interval = 200;
            ConsoleUI.Tick += ConsoleUI_Tick;
            //
            // contextMenuTSFILE
            //
            contextMenuTSFILE.Items.AddRange(new global::System.Windows.Forms.ToolStripItem[] {
            chiudiToolStripMenuItem,
            toolStripSeparator24,
            chiToolStripMenuItem,
            closeAllToLeftToolStripMenuItem,
            closeAllToRightToolStripMenuItem,
            toolStripSeparator25,
            copiaNomeFileToolStripMenuItem,
            openInExplorerToolStripMenuItem});
            contextMenuTSFILE.Name = "contextMenuTSFILE";
            contextMenuTSFILE.Size = new global::System.Drawing.Size(179, 148);
            //
            // chiudiToolStripMenuItem
            //
            chiudiToolStripMenuItem.Name = "chiudiToolStripMenuItem";
            chiudiToolStripMenuItem.Size = new global::System.Drawing.Size(178, 22);
            chiudiToolStripMenuItem.Text = "Close";
            chiudiToolStripMenuItem.Click += chiudiToolStripMenuItem_Click;
            //
            // toolStripSeparator24
            //
            toolStripSeparator24.Name = "toolStripSeparator24";
            toolStripSeparator24.Size = new global::System.Drawing.Size(175, 6);
            //
            // chiToolStripMenuItem
            //
            chiToolStripMenuItem.Name = "chiToolStripMenuItem";
            chiToolStripMenuItem.Size = new global::System.Drawing.Size(178, 22);
            chiToolStripMenuItem.Text = "Close all but no this";
            chiToolStripMenuItem.Click += chiToolStripMenuItem_Click;
            //
            // closeAllToLeftToolStripMenuItem
            //
            closeAllToLeftToolStripMenuItem.Name = "closeAllToLeftToolStripMenuItem";
            closeAllToLeftToolStripMenuItem.Size = new global::System.Drawing.Size(178, 22);
            closeAllToLeftToolStripMenuItem.Text = "Close all to left";
            closeAllToLeftToolStripMenuItem.Click += closeAllToLeftToolStripMenuItem_Click;
            //
            // closeAllToRightToolStripMenuItem
            //
            closeAllToRightToolStripMenuItem.Name = "closeAllToRightToolStripMenuItem";
            closeAllToRightToolStripMenuItem.Size = new global::System.Drawing.Size(178, 22);
            closeAllToRightToolStripMenuItem.Text = "Close all to right";
            closeAllToRightToolStripMenuItem.Click += closeAllToRightToolStripMenuItem_Click;
            //
            // toolStripSeparator25
            //
            toolStripSeparator25.Name = "toolStripSeparator25";
            toolStripSeparator25.Size = new global::System.Drawing.Size(175, 6);
            //
            // copiaNomeFileToolStripMenuItem
            //
            copiaNomeFileToolStripMenuItem.Name = "copiaNomeFileToolStripMenuItem";
            copiaNomeFileToolStripMenuItem.Size = new global::System.Drawing.Size(178, 22);
            copiaNomeFileToolStripMenuItem.Text = "Copy filename";
            copiaNomeFileToolStripMenuItem.Click += copiaNomeFileToolStripMenuItem_Click;
            //
            // openInExplorerToolStripMenuItem
            //
            openInExplorerToolStripMenuItem.Name = "openInExplorerToolStripMenuItem";
            openInExplorerToolStripMenuItem.Size = new global::System.Drawing.Size(178, 22);
            openInExplorerToolStripMenuItem.Text = "Open in Explorer";
            openInExplorerToolStripMenuItem.Click += openInExplorerToolStripMenuItem_Click;
            //
            // InserTable
            //
            InserTable.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            InserTable.Image = (global::System.Drawing.Image)resources.GetObject("InserTable.Image");
            InserTable.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            InserTable.Name = "InserTable";
            InserTable.Size = new global::System.Drawing.Size(23, 23);
            InserTable.Text = "toolStripButton6";
            //
            // Form1
            //
            AutoScaleDimensions = new global::System.Drawing.SizeF(6F, 13F);
            AutoScaleMode = global::System.Windows.Forms.AutoScaleMode.Font;
            BackColor = global::System.Drawing.Color.White;
            ClientSize = new global::System.Drawing.Size(1638, 733);
            Controls.Add(splitContainer4);
            Controls.Add(FileToolStrip);
            Controls.Add(MenuStrip);
            Controls.Add(statusStrip1);
            Icon = (global::System.Drawing.Icon)resources.GetObject("$this.Icon");
            Name = "Form1";
            Text = "Rapier ❤ HTML PHP JS CSS Editor";
            WindowState = global::System.Windows.Forms.FormWindowState.Maximized;
            FormClosing += Form1_FormClosing;
            Load += Form1_Load;
            LocationChanged += Form1_LocationChanged;
            MouseClick += Form1_MouseClick;
            PreviewKeyDown += Form1_PreviewKeyDown;
            Resize += Form1_Resize;
            FTPPanel.ResumeLayout(false);
            splitContainer1.Panel1.ResumeLayout(false);
            splitContainer1.Panel1.PerformLayout();
            splitContainer1.Panel2.ResumeLayout(false);
            ((global::System.ComponentModel.ISupportInitialize)splitContainer1).EndInit();
            splitContainer1.ResumeLayout(false);
            statusStrip3.ResumeLayout(false);
            statusStrip3.PerformLayout();
            FTPTOOlstTRIP.ResumeLayout(false);
            FTPTOOlstTRIP.PerformLayout();
            statusStrip1.ResumeLayout(false);
            statusStrip1.PerformLayout();
            contextMenuStrip1.ResumeLayout(false);
            LeftPanel.ResumeLayout(false);
            LeftPanel.PerformLayout();
            panel2.ResumeLayout(false);
            panel2.PerformLayout();
            toolStrip8.ResumeLayout(false);
            toolStrip8.PerformLayout();
            panel1.ResumeLayout(false);
            panel1.PerformLayout();
            toolStrip9.ResumeLayout(false);
            toolStrip9.PerformLayout();
            toolStrip1.ResumeLayout(false);
            toolStrip1.PerformLayout();
            FileContextMenuStrip.ResumeLayout(false);
            ServerMenuStrip.ResumeLayout(false);
            MenuStrip.ResumeLayout(false);
            MenuStrip.PerformLayout();
            AllSplit.Panel1.ResumeLayout(false);
            AllSplit.Panel2.ResumeLayout(false);
            ((global::System.ComponentModel.ISupportInitialize)AllSplit).EndInit();
            AllSplit.ResumeLayout(false);
            splitContainer2.Panel1.ResumeLayout(false);
            splitContainer2.Panel1.PerformLayout();
            splitContainer2.Panel2.ResumeLayout(false);
            splitContainer2.Panel2.PerformLayout();
            ((global::System.ComponentModel.ISupportInitialize)splitContainer2).EndInit();
            splitContainer2.ResumeLayout(false);
            splitContainer3.Panel1.ResumeLayout(false);
            splitContainer3.Panel2.ResumeLayout(false);
            splitContainer3.Panel2.PerformLayout();
            ((global::System.ComponentModel.ISupportInitialize)splitContainer3).EndInit();
            splitContainer3.ResumeLayout(false);
            toolStrip6.ResumeLayout(false);
            toolStrip6.PerformLayout();
            toolStrip5.ResumeLayout(false);
            toolStrip5.PerformLayout();
            toolStrip2.ResumeLayout(false);
            toolStrip2.PerformLayout();
            toolStrip3.ResumeLayout(false);
            toolStrip3.PerformLayout();
            editorContex.ResumeLayout(false);
            splitContainer4.Panel1.ResumeLayout(false);
            splitContainer4.Panel2.ResumeLayout(false);
            ((global::System.ComponentModel.ISupportInitialize)splitContainer4).EndInit();
            splitContainer4.ResumeLayout(false);
            splitContainer5.Panel1.ResumeLayout(false);
            splitContainer5.Panel2.ResumeLayout(false);
            ((global::System.ComponentModel.ISupportInitialize)splitContainer5).EndInit();
            splitContainer5.ResumeLayout(false);
            splitContainer8.Panel1.ResumeLayout(false);
            splitContainer8.Panel2.ResumeLayout(false);
            splitContainer8.Panel2.PerformLayout();
            ((global::System.ComponentModel.ISupportInitialize)splitContainer8).EndInit();
            splitContainer8.ResumeLayout(false);
            splitContainer6.Panel1.ResumeLayout(false);
            splitContainer6.Panel2.ResumeLayout(false);
            ((global::System.ComponentModel.ISupportInitialize)splitContainer6).EndInit();
            splitContainer6.ResumeLayout(false);
            toolStrip7.ResumeLayout(false);
            toolStrip7.PerformLayout();
            splitContainer7.Panel1.ResumeLayout(false);
            splitContainer7.Panel1.PerformLayout();
            splitContainer7.Panel2.ResumeLayout(false);
            splitContainer7.Panel2.PerformLayout();
            ((global::System.ComponentModel.ISupportInitialize)splitContainer7).EndInit();
            splitContainer7.ResumeLayout(false);
            toolStrip4.ResumeLayout(false);
            toolStrip4.PerformLayout();
            toolSCMDT.ResumeLayout(false);
            toolSCMDT.PerformLayout();
            statusStrip2.ResumeLayout(false);
            statusStrip2.PerformLayout();
            contextMenuTSFILE.ResumeLayout(false);
            ResumeLayout(false);
            PerformLayout();
        }
    }
}
