using System.Windows.Forms;
namespace wEditor.Extended
{
    partial class dbHelper
    {
        /// <summary>
        /// Variabile di progettazione necessaria.
        /// </summary>
        private System.ComponentModel.IContainer components = null;


        #region Codice generato da Progettazione Windows Form

        /// <summary>
        /// Metodo necessario per il supporto della finestra di progettazione. Non modificare
        /// il contenuto del metodo con l'editor di codice.
        /// </summary>
        private void InitializeComponent()
        {
            this.panel1 = new System.Windows.Forms.Panel();
            this.toolStrip1 = new System.Windows.Forms.ToolStrip();
            this.SelSql = new System.Windows.Forms.ToolStripDropDownButton();
            this.AddSql = new System.Windows.Forms.ToolStripButton();
            this.toolStripLabel1 = new System.Windows.Forms.ToolStripLabel();
            this.listBoxDB = new System.Windows.Forms.ListBox();
            this.statusStrip1 = new System.Windows.Forms.StatusStrip();
            this.dbStatus = new System.Windows.Forms.ToolStripStatusLabel();
            this.richTExcept = new System.Windows.Forms.RichTextBox();
            this.dataGridView1 = new System.Windows.Forms.DataGridView();
            this.bSELECT = new System.Windows.Forms.Button();
            this.bINSERT = new System.Windows.Forms.Button();
            this.bUPDATE = new System.Windows.Forms.Button();
            this.bDELETE = new System.Windows.Forms.Button();
            this.bWHERE = new System.Windows.Forms.Button();
            this.bLIKE = new System.Windows.Forms.Button();
            this.bEXACT = new System.Windows.Forms.Button();
            this.bISENT = new System.Windows.Forms.Button();
            this.bCREATE = new System.Windows.Forms.Button();
            this.bOR = new System.Windows.Forms.Button();
            this.bAND = new System.Windows.Forms.Button();
            this.OptionDD = new System.Windows.Forms.GroupBox();
            this.oPDO = new System.Windows.Forms.RadioButton();
            this.oMYSQL = new System.Windows.Forms.RadioButton();
            this.cnString = new System.Windows.Forms.RichTextBox();
            this.autorunquery = new System.Windows.Forms.CheckBox();
            this.buttonAddROW = new System.Windows.Forms.Button();
            this.textBoxResult = new System.Windows.Forms.TextBox();
            this.numeroRecord = new wEditor.Extended.NumericTextBox();
            this.label6 = new System.Windows.Forms.Label();
            this.textToSearch = new System.Windows.Forms.TextBox();
            this.checkNocase = new System.Windows.Forms.CheckBox();
            this.label7 = new System.Windows.Forms.Label();
            this.bSearch = new System.Windows.Forms.Button();
            this.cellRemover = new System.Windows.Forms.Button();
            this.button1 = new System.Windows.Forms.Button();
            this.label8 = new System.Windows.Forms.Label();
            this.checkINCPHP = new System.Windows.Forms.CheckBox();
            this.splitContainer1 = new System.Windows.Forms.SplitContainer();
            this.button2 = new System.Windows.Forms.Button();
            this.dbListTables1 = new wEditor.Extended.dbListTables();
            this.dbListTables2 = new wEditor.Extended.dbListTables();
            this.panel1.SuspendLayout();
            this.toolStrip1.SuspendLayout();
            this.statusStrip1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView1)).BeginInit();
            this.OptionDD.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).BeginInit();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.BackColor = System.Drawing.SystemColors.ControlDark;
            this.panel1.Controls.Add(this.toolStrip1);
            this.panel1.Controls.Add(this.dbListTables1);
            this.panel1.Controls.Add(this.listBoxDB);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel1.Location = new System.Drawing.Point(0, 0);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(228, 511);
            this.panel1.TabIndex = 0;
            // 
            // toolStrip1
            // 
            this.toolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.SelSql,
            this.AddSql,
            this.toolStripLabel1});
            this.toolStrip1.Location = new System.Drawing.Point(0, 0);
            this.toolStrip1.Name = "toolStrip1";
            this.toolStrip1.Padding = new System.Windows.Forms.Padding(5, 0, 0, 0);
            this.toolStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.System;
            this.toolStrip1.Size = new System.Drawing.Size(228, 25);
            this.toolStrip1.TabIndex = 14;
            this.toolStrip1.Text = "toolStrip1";
            // 
            // SelSql
            // 
            this.SelSql.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.SelSql.Image = global::wEditor.Properties.Resources.list;
            this.SelSql.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.SelSql.Name = "SelSql";
            this.SelSql.Size = new System.Drawing.Size(29, 22);
            this.SelSql.Text = "Select mysql server";
            // 
            // AddSql
            // 
            this.AddSql.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            this.AddSql.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.AddSql.Image = global::wEditor.Properties.Resources.plus;
            this.AddSql.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.AddSql.Name = "AddSql";
            this.AddSql.Size = new System.Drawing.Size(23, 22);
            this.AddSql.Text = "New Mysql Server";
            this.AddSql.Click += new System.EventHandler(this.AddSql_Click);
            // 
            // toolStripLabel1
            // 
            this.toolStripLabel1.BackColor = System.Drawing.Color.Transparent;
            this.toolStripLabel1.Name = "toolStripLabel1";
            this.toolStripLabel1.Size = new System.Drawing.Size(13, 22);
            this.toolStripLabel1.Text = "  ";
            // 
            // listBoxDB
            // 
            this.listBoxDB.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.listBoxDB.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.listBoxDB.FormattingEnabled = true;
            this.listBoxDB.ItemHeight = 15;
            this.listBoxDB.Location = new System.Drawing.Point(3, 32);
            this.listBoxDB.Name = "listBoxDB";
            this.listBoxDB.ScrollAlwaysVisible = true;
            this.listBoxDB.Size = new System.Drawing.Size(219, 124);
            this.listBoxDB.TabIndex = 3;
            this.listBoxDB.SelectedIndexChanged += new System.EventHandler(this.listBoxDB_SelectedIndexChanged);
            // 
            // statusStrip1
            // 
            this.statusStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.dbStatus});
            this.statusStrip1.Location = new System.Drawing.Point(0, 511);
            this.statusStrip1.Name = "statusStrip1";
            this.statusStrip1.Size = new System.Drawing.Size(1386, 22);
            this.statusStrip1.TabIndex = 1;
            this.statusStrip1.Text = "statusStrip1";
            // 
            // dbStatus
            // 
            this.dbStatus.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Bold);
            this.dbStatus.ForeColor = System.Drawing.Color.Red;
            this.dbStatus.Name = "dbStatus";
            this.dbStatus.Size = new System.Drawing.Size(88, 17);
            this.dbStatus.Text = "not connected";
            // 
            // richTExcept
            // 
            this.richTExcept.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.richTExcept.BackColor = System.Drawing.Color.White;
            this.richTExcept.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.richTExcept.EnableAutoDragDrop = true;
            this.richTExcept.Font = new System.Drawing.Font("Tahoma", 10F);
            this.richTExcept.Location = new System.Drawing.Point(17, 335);
            this.richTExcept.Name = "richTExcept";
            this.richTExcept.Size = new System.Drawing.Size(496, 139);
            this.richTExcept.TabIndex = 2;
            this.richTExcept.Text = "";
            // 
            // dataGridView1
            // 
            this.dataGridView1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.dataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dataGridView1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically;
            this.dataGridView1.Location = new System.Drawing.Point(12, 32);
            this.dataGridView1.MultiSelect = false;
            this.dataGridView1.Name = "dataGridView1";
            this.dataGridView1.RowHeadersVisible = false;
            this.dataGridView1.ShowEditingIcon = false;
            this.dataGridView1.Size = new System.Drawing.Size(1139, 272);
            this.dataGridView1.TabIndex = 13;
            this.dataGridView1.CellClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dataGridView1_CellClick);
            this.dataGridView1.CellDoubleClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dataGridView1_CellDoubleClick);
            this.dataGridView1.CellEndEdit += new System.Windows.Forms.DataGridViewCellEventHandler(this.dataGridView1_CellEndEdit);
            this.dataGridView1.CellValueChanged += new System.Windows.Forms.DataGridViewCellEventHandler(this.dataGridView1_CellValueChanged);
            // 
            // bSELECT
            // 
            this.bSELECT.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.bSELECT.Location = new System.Drawing.Point(519, 310);
            this.bSELECT.Name = "bSELECT";
            this.bSELECT.Size = new System.Drawing.Size(117, 23);
            this.bSELECT.TabIndex = 15;
            this.bSELECT.Text = "SELECT";
            this.bSELECT.UseVisualStyleBackColor = true;
            this.bSELECT.Click += new System.EventHandler(this.bSELECT_Click);
            // 
            // bINSERT
            // 
            this.bINSERT.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.bINSERT.Location = new System.Drawing.Point(519, 341);
            this.bINSERT.Name = "bINSERT";
            this.bINSERT.Size = new System.Drawing.Size(117, 23);
            this.bINSERT.TabIndex = 16;
            this.bINSERT.Text = "INSERT";
            this.bINSERT.UseVisualStyleBackColor = true;
            this.bINSERT.Click += new System.EventHandler(this.bINSERT_Click);
            // 
            // bUPDATE
            // 
            this.bUPDATE.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.bUPDATE.Location = new System.Drawing.Point(519, 370);
            this.bUPDATE.Name = "bUPDATE";
            this.bUPDATE.Size = new System.Drawing.Size(117, 23);
            this.bUPDATE.TabIndex = 17;
            this.bUPDATE.Text = "UPDATE";
            this.bUPDATE.UseVisualStyleBackColor = true;
            this.bUPDATE.Click += new System.EventHandler(this.bUPDATE_Click);
            // 
            // bDELETE
            // 
            this.bDELETE.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.bDELETE.Location = new System.Drawing.Point(519, 399);
            this.bDELETE.Name = "bDELETE";
            this.bDELETE.Size = new System.Drawing.Size(117, 23);
            this.bDELETE.TabIndex = 18;
            this.bDELETE.Text = "DELETE";
            this.bDELETE.UseVisualStyleBackColor = true;
            this.bDELETE.Click += new System.EventHandler(this.bDELETE_Click);
            // 
            // bWHERE
            // 
            this.bWHERE.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.bWHERE.Location = new System.Drawing.Point(519, 428);
            this.bWHERE.Name = "bWHERE";
            this.bWHERE.Size = new System.Drawing.Size(56, 23);
            this.bWHERE.TabIndex = 19;
            this.bWHERE.Text = "WHERE";
            this.bWHERE.UseVisualStyleBackColor = true;
            this.bWHERE.Click += new System.EventHandler(this.bWHERE_Click);
            // 
            // bLIKE
            // 
            this.bLIKE.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.bLIKE.Location = new System.Drawing.Point(519, 457);
            this.bLIKE.Name = "bLIKE";
            this.bLIKE.Size = new System.Drawing.Size(43, 23);
            this.bLIKE.TabIndex = 20;
            this.bLIKE.Text = "LIKE";
            this.bLIKE.UseVisualStyleBackColor = true;
            this.bLIKE.Click += new System.EventHandler(this.bLIKE_Click);
            // 
            // bEXACT
            // 
            this.bEXACT.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.bEXACT.Location = new System.Drawing.Point(568, 457);
            this.bEXACT.Name = "bEXACT";
            this.bEXACT.Size = new System.Drawing.Size(24, 23);
            this.bEXACT.TabIndex = 21;
            this.bEXACT.Text = "=";
            this.bEXACT.UseVisualStyleBackColor = true;
            this.bEXACT.Click += new System.EventHandler(this.bEXACT_Click);
            // 
            // bISENT
            // 
            this.bISENT.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.bISENT.Location = new System.Drawing.Point(598, 457);
            this.bISENT.Name = "bISENT";
            this.bISENT.Size = new System.Drawing.Size(28, 23);
            this.bISENT.TabIndex = 22;
            this.bISENT.Text = "<>";
            this.bISENT.UseVisualStyleBackColor = true;
            this.bISENT.Click += new System.EventHandler(this.bISENT_Click);
            // 
            // bCREATE
            // 
            this.bCREATE.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.bCREATE.Location = new System.Drawing.Point(577, 428);
            this.bCREATE.Name = "bCREATE";
            this.bCREATE.Size = new System.Drawing.Size(59, 23);
            this.bCREATE.TabIndex = 23;
            this.bCREATE.Text = "CREATE";
            this.bCREATE.UseVisualStyleBackColor = true;
            this.bCREATE.Click += new System.EventHandler(this.bCREATE_Click);
            // 
            // bOR
            // 
            this.bOR.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.bOR.Location = new System.Drawing.Point(519, 485);
            this.bOR.Name = "bOR";
            this.bOR.Size = new System.Drawing.Size(32, 23);
            this.bOR.TabIndex = 24;
            this.bOR.Text = "OR";
            this.bOR.UseVisualStyleBackColor = true;
            this.bOR.Click += new System.EventHandler(this.bOR_Click);
            // 
            // bAND
            // 
            this.bAND.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.bAND.Location = new System.Drawing.Point(557, 485);
            this.bAND.Name = "bAND";
            this.bAND.Size = new System.Drawing.Size(44, 23);
            this.bAND.TabIndex = 25;
            this.bAND.Text = "AND";
            this.bAND.UseVisualStyleBackColor = true;
            this.bAND.Click += new System.EventHandler(this.bAND_Click);
            // 
            // OptionDD
            // 
            this.OptionDD.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.OptionDD.Controls.Add(this.oPDO);
            this.OptionDD.Controls.Add(this.oMYSQL);
            this.OptionDD.Location = new System.Drawing.Point(813, 312);
            this.OptionDD.Name = "OptionDD";
            this.OptionDD.Size = new System.Drawing.Size(125, 38);
            this.OptionDD.TabIndex = 26;
            this.OptionDD.TabStop = false;
            this.OptionDD.Text = "Connection to db";
            // 
            // oPDO
            // 
            this.oPDO.AutoSize = true;
            this.oPDO.Location = new System.Drawing.Point(66, 19);
            this.oPDO.Name = "oPDO";
            this.oPDO.Size = new System.Drawing.Size(48, 17);
            this.oPDO.TabIndex = 1;
            this.oPDO.Text = "PDO";
            this.oPDO.UseVisualStyleBackColor = true;
            this.oPDO.CheckedChanged += new System.EventHandler(this.oPDO_CheckedChanged);
            // 
            // oMYSQL
            // 
            this.oMYSQL.AutoSize = true;
            this.oMYSQL.Checked = true;
            this.oMYSQL.Location = new System.Drawing.Point(6, 19);
            this.oMYSQL.Name = "oMYSQL";
            this.oMYSQL.Size = new System.Drawing.Size(54, 17);
            this.oMYSQL.TabIndex = 0;
            this.oMYSQL.TabStop = true;
            this.oMYSQL.Text = "Mysqli";
            this.oMYSQL.UseVisualStyleBackColor = true;
            this.oMYSQL.CheckedChanged += new System.EventHandler(this.oMYSQL_CheckedChanged);
            // 
            // cnString
            // 
            this.cnString.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.cnString.BackColor = System.Drawing.Color.White;
            this.cnString.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.cnString.EnableAutoDragDrop = true;
            this.cnString.Font = new System.Drawing.Font("Tahoma", 10F);
            this.cnString.Location = new System.Drawing.Point(813, 356);
            this.cnString.Name = "cnString";
            this.cnString.Size = new System.Drawing.Size(334, 150);
            this.cnString.TabIndex = 27;
            this.cnString.Text = "";
            // 
            // autorunquery
            // 
            this.autorunquery.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.autorunquery.AutoSize = true;
            this.autorunquery.Checked = true;
            this.autorunquery.CheckState = System.Windows.Forms.CheckState.Checked;
            this.autorunquery.Location = new System.Drawing.Point(17, 312);
            this.autorunquery.Name = "autorunquery";
            this.autorunquery.Size = new System.Drawing.Size(124, 17);
            this.autorunquery.TabIndex = 29;
            this.autorunquery.Text = "Update after cell edit";
            this.autorunquery.UseVisualStyleBackColor = true;
            // 
            // buttonAddROW
            // 
            this.buttonAddROW.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonAddROW.Enabled = false;
            this.buttonAddROW.Location = new System.Drawing.Point(1041, 4);
            this.buttonAddROW.Name = "buttonAddROW";
            this.buttonAddROW.Size = new System.Drawing.Size(107, 23);
            this.buttonAddROW.TabIndex = 30;
            this.buttonAddROW.Text = "ADD ROW";
            this.buttonAddROW.UseVisualStyleBackColor = true;
            this.buttonAddROW.Click += new System.EventHandler(this.buttonAddROW_Click);
            // 
            // textBoxResult
            // 
            this.textBoxResult.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.textBoxResult.Location = new System.Drawing.Point(147, 310);
            this.textBoxResult.Name = "textBoxResult";
            this.textBoxResult.ReadOnly = true;
            this.textBoxResult.Size = new System.Drawing.Size(366, 20);
            this.textBoxResult.TabIndex = 32;
            // 
            // numeroRecord
            // 
            this.numeroRecord.AllowSpace = false;
            this.numeroRecord.Location = new System.Drawing.Point(133, 8);
            this.numeroRecord.MinLenght = 0;
            this.numeroRecord.Name = "numeroRecord";
            this.numeroRecord.ReadOnly = true;
            this.numeroRecord.Size = new System.Drawing.Size(56, 20);
            this.numeroRecord.TabIndex = 33;
            // 
            // label6
            // 
            this.label6.AutoSize = true;
            this.label6.Location = new System.Drawing.Point(80, 11);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(47, 13);
            this.label6.TabIndex = 34;
            this.label6.Text = "Records";
            // 
            // textToSearch
            // 
            this.textToSearch.Location = new System.Drawing.Point(244, 8);
            this.textToSearch.Name = "textToSearch";
            this.textToSearch.Size = new System.Drawing.Size(204, 20);
            this.textToSearch.TabIndex = 35;
            this.textToSearch.TextChanged += new System.EventHandler(this.textToSearch_TextChanged);
            // 
            // checkNocase
            // 
            this.checkNocase.AutoSize = true;
            this.checkNocase.Checked = true;
            this.checkNocase.CheckState = System.Windows.Forms.CheckState.Checked;
            this.checkNocase.Location = new System.Drawing.Point(454, 8);
            this.checkNocase.Name = "checkNocase";
            this.checkNocase.Size = new System.Drawing.Size(102, 17);
            this.checkNocase.TabIndex = 37;
            this.checkNocase.Text = "Case insensitive";
            this.checkNocase.UseVisualStyleBackColor = true;
            // 
            // label7
            // 
            this.label7.AutoSize = true;
            this.label7.Location = new System.Drawing.Point(195, 11);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(41, 13);
            this.label7.TabIndex = 38;
            this.label7.Text = "Search";
            // 
            // bSearch
            // 
            this.bSearch.Enabled = false;
            this.bSearch.Location = new System.Drawing.Point(557, 5);
            this.bSearch.Name = "bSearch";
            this.bSearch.Size = new System.Drawing.Size(69, 23);
            this.bSearch.TabIndex = 39;
            this.bSearch.Text = "SEARCH";
            this.bSearch.UseVisualStyleBackColor = true;
            this.bSearch.Click += new System.EventHandler(this.button2_Click);
            // 
            // cellRemover
            // 
            this.cellRemover.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.cellRemover.Enabled = false;
            this.cellRemover.Location = new System.Drawing.Point(930, 4);
            this.cellRemover.Name = "cellRemover";
            this.cellRemover.Size = new System.Drawing.Size(107, 23);
            this.cellRemover.TabIndex = 40;
            this.cellRemover.Text = "REMOVE ROW";
            this.cellRemover.UseVisualStyleBackColor = true;
            this.cellRemover.Click += new System.EventHandler(this.button3_Click);
            // 
            // button1
            // 
            this.button1.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.button1.Location = new System.Drawing.Point(18, 480);
            this.button1.Name = "button1";
            this.button1.Size = new System.Drawing.Size(136, 23);
            this.button1.TabIndex = 41;
            this.button1.Text = "RUN THIS COMMAND";
            this.button1.UseVisualStyleBackColor = true;
            this.button1.Click += new System.EventHandler(this.button1_Click);
            // 
            // label8
            // 
            this.label8.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.label8.AutoSize = true;
            this.label8.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label8.ForeColor = System.Drawing.Color.Red;
            this.label8.Location = new System.Drawing.Point(159, 485);
            this.label8.Name = "label8";
            this.label8.Size = new System.Drawing.Size(72, 13);
            this.label8.TabIndex = 42;
            this.label8.Text = "! be careful";
            // 
            // checkINCPHP
            // 
            this.checkINCPHP.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.checkINCPHP.AutoSize = true;
            this.checkINCPHP.Checked = true;
            this.checkINCPHP.CheckState = System.Windows.Forms.CheckState.Checked;
            this.checkINCPHP.Location = new System.Drawing.Point(244, 484);
            this.checkINCPHP.Name = "checkINCPHP";
            this.checkINCPHP.Size = new System.Drawing.Size(123, 17);
            this.checkINCPHP.TabIndex = 43;
            this.checkINCPHP.Text = "INCLUDE PHP VAR";
            this.checkINCPHP.UseVisualStyleBackColor = true;
            // 
            // splitContainer1
            // 
            this.splitContainer1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.splitContainer1.Location = new System.Drawing.Point(0, 0);
            this.splitContainer1.Name = "splitContainer1";
            // 
            // splitContainer1.Panel1
            // 
            this.splitContainer1.Panel1.Controls.Add(this.panel1);
            // 
            // splitContainer1.Panel2
            // 
            this.splitContainer1.Panel2.Controls.Add(this.button2);
            this.splitContainer1.Panel2.Controls.Add(this.richTExcept);
            this.splitContainer1.Panel2.Controls.Add(this.checkINCPHP);
            this.splitContainer1.Panel2.Controls.Add(this.dataGridView1);
            this.splitContainer1.Panel2.Controls.Add(this.label8);
            this.splitContainer1.Panel2.Controls.Add(this.dbListTables2);
            this.splitContainer1.Panel2.Controls.Add(this.button1);
            this.splitContainer1.Panel2.Controls.Add(this.bSELECT);
            this.splitContainer1.Panel2.Controls.Add(this.cellRemover);
            this.splitContainer1.Panel2.Controls.Add(this.bINSERT);
            this.splitContainer1.Panel2.Controls.Add(this.bSearch);
            this.splitContainer1.Panel2.Controls.Add(this.bUPDATE);
            this.splitContainer1.Panel2.Controls.Add(this.label7);
            this.splitContainer1.Panel2.Controls.Add(this.bDELETE);
            this.splitContainer1.Panel2.Controls.Add(this.checkNocase);
            this.splitContainer1.Panel2.Controls.Add(this.bWHERE);
            this.splitContainer1.Panel2.Controls.Add(this.textToSearch);
            this.splitContainer1.Panel2.Controls.Add(this.bLIKE);
            this.splitContainer1.Panel2.Controls.Add(this.label6);
            this.splitContainer1.Panel2.Controls.Add(this.bEXACT);
            this.splitContainer1.Panel2.Controls.Add(this.numeroRecord);
            this.splitContainer1.Panel2.Controls.Add(this.bISENT);
            this.splitContainer1.Panel2.Controls.Add(this.textBoxResult);
            this.splitContainer1.Panel2.Controls.Add(this.bCREATE);
            this.splitContainer1.Panel2.Controls.Add(this.buttonAddROW);
            this.splitContainer1.Panel2.Controls.Add(this.bOR);
            this.splitContainer1.Panel2.Controls.Add(this.autorunquery);
            this.splitContainer1.Panel2.Controls.Add(this.bAND);
            this.splitContainer1.Panel2.Controls.Add(this.cnString);
            this.splitContainer1.Panel2.Controls.Add(this.OptionDD);
            this.splitContainer1.Size = new System.Drawing.Size(1386, 511);
            this.splitContainer1.SplitterDistance = 228;
            this.splitContainer1.TabIndex = 44;
            this.splitContainer1.SplitterMoved += new System.Windows.Forms.SplitterEventHandler(this.splitContainer1_SplitterMoved);
            // 
            // button2
            // 
            this.button2.BackgroundImage = global::wEditor.Properties.Resources.toggle3;
            this.button2.Location = new System.Drawing.Point(11, 4);
            this.button2.Name = "button2";
            this.button2.Size = new System.Drawing.Size(25, 23);
            this.button2.TabIndex = 44;
            this.button2.UseVisualStyleBackColor = true;
            this.button2.Click += new System.EventHandler(this.button2_Click_1);
            // 
            // dbListTables1
            // 
            this.dbListTables1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.dbListTables1.Font = new System.Drawing.Font("Microsoft Sans Serif", 14F);
            this.dbListTables1.FormattingEnabled = true;
            this.dbListTables1.ItemHeight = 24;
            this.dbListTables1.Location = new System.Drawing.Point(3, 163);
            this.dbListTables1.Name = "dbListTables1";
            this.dbListTables1.Size = new System.Drawing.Size(219, 340);
            this.dbListTables1.TabIndex = 12;
            this.dbListTables1.SelectedIndexChanged += new System.EventHandler(this.dbListTables1_SelectedIndexChanged);
            // 
            // dbListTables2
            // 
            this.dbListTables2.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.dbListTables2.Font = new System.Drawing.Font("Microsoft Sans Serif", 14F);
            this.dbListTables2.FormattingEnabled = true;
            this.dbListTables2.ItemHeight = 24;
            this.dbListTables2.Location = new System.Drawing.Point(642, 312);
            this.dbListTables2.Name = "dbListTables2";
            this.dbListTables2.SelectionMode = System.Windows.Forms.SelectionMode.MultiSimple;
            this.dbListTables2.Size = new System.Drawing.Size(165, 196);
            this.dbListTables2.TabIndex = 14;
            this.dbListTables2.DoubleClick += new System.EventHandler(this.dbListTables2_DoubleClick);
            this.dbListTables2.MouseDoubleClick += new System.Windows.Forms.MouseEventHandler(this.dbListTables2_MouseDoubleClick);
            // 
            // dbHelper
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Control;
            this.ClientSize = new System.Drawing.Size(1386, 533);
            this.Controls.Add(this.splitContainer1);
            this.Controls.Add(this.statusStrip1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Name = "dbHelper";
            this.Text = "Database Helper (MySQL / PHP) ";
            this.Load += new System.EventHandler(this.dbHelper_Load);
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.toolStrip1.ResumeLayout(false);
            this.toolStrip1.PerformLayout();
            this.statusStrip1.ResumeLayout(false);
            this.statusStrip1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView1)).EndInit();
            this.OptionDD.ResumeLayout(false);
            this.OptionDD.PerformLayout();
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.Panel2.ResumeLayout(false);
            this.splitContainer1.Panel2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).EndInit();
            this.splitContainer1.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion
        private Panel panel1;
        private StatusStrip statusStrip1;
        private ToolStripStatusLabel dbStatus;

        private RichTextBox richTExcept;

        private ListBox listBoxDB;
        private dbListTables dbListTables1;
        private DataGridView dataGridView1;
        private dbListTables dbListTables2;
        private Button bSELECT;
        private Button bINSERT;
        private Button bUPDATE;
        private Button bDELETE;
        private Button bWHERE;
        private Button bLIKE;
        private Button bEXACT;
        private Button bISENT;
        private Button bCREATE;
        private Button bOR;
        private Button bAND;
        private GroupBox OptionDD;
        private RadioButton oPDO;
        private RadioButton oMYSQL;
        private RichTextBox cnString;
        private CheckBox autorunquery;
        private Button buttonAddROW;
        private TextBox textBoxResult;

        private NumericTextBox numeroRecord;
        private Label label6;
        private TextBox textToSearch;
        private CheckBox checkNocase;
        private Label label7;
        private Button bSearch;
        private Button cellRemover;
        private Button button1;
        private Label label8;
        private CheckBox checkINCPHP;
        private SplitContainer splitContainer1;
        private Button button2;
        private ToolStrip toolStrip1;
        private ToolStripDropDownButton SelSql;
        private ToolStripButton AddSql;
        private ToolStripLabel toolStripLabel1;
    }
}
