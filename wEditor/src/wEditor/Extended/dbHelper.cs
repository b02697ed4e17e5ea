/*
 * A MySQL browser form that also writes SQL and PHP snippets. Load fills the server menu. Picking
 * a server lists its schemas through information_schema, picking a schema lists its tables and
 * writes a PHP connection snippet, and picking a table loads its columns and rows into the grid
 * and the column list. The steps run in that order because each query reads state the previous
 * step left behind: CurrentServer and the static Database.dbSelected, tbSelected and CHARSET. The
 * SQL buttons build text in richTExcept, the run button executes it, and grid edits become UPDATE
 * statements keyed on the primary key column. Results come back through the static
 * Database.QueryExecute event.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using MySql.Data;
using MySql.Data.MySqlClient;

namespace wEditor.Extended
{
    public partial class dbHelper : Form
    {
        /// <summary>
        /// Set by CellValueChanged and read by CellEndEdit, so an UPDATE is sent only when the edit
        /// changed a value; a double-click clears it before editing starts.
        /// </summary>
        bool ValueChanged = false;
        bool ArubaDB = false;


        public dbHelper()
        {
            InitializeComponent();



            // The handler receives the SqlResult as the event sender and casts it back.
            Database.QueryExecute += Database_QueryExecute;

        }


        /// <summary>
        /// A failure shows the exception message, when there is one, in textBoxResult. A success of
        /// a multi-row query with a table selected shows the row count in numeroRecord. Either way
        /// the query text lands in richTExcept.
        /// </summary>
        private void Database_QueryExecute(object sender, EventArgs e)
        {

            var r = (Database.SqlResult)sender;

            if (r.status == false)
            {
                if(r.exception!=null)
                textBoxResult.Text = r.exception.Message;
                richTExcept.Text = r.QUERY;
            }
            else
            {
                // While tbSelected is empty, as when a schema's tables are being listed, the count
                // is not shown.
                if (r.mode == Database.Mode.multi && Database.tbSelected != "")
                    numeroRecord.Text = r.rows.Count.ToString();


            

                richTExcept.Text = r.QUERY;
            }  
        }



        /// <summary>
        /// ShowSet tests for this exact 0.36 value to recognise a dimmed window.
        /// </summary>
        protected override void OnDeactivate(EventArgs e)
        {
            Opacity = 0.36;
            base.OnDeactivate(e);
        }
        protected override void OnActivated(EventArgs e)
        {
            Opacity = 0.96;
                   
            base.OnActivated(e);
        }


        /// <summary>
        /// Closing is cancelled and the form only hidden, so the instance keeps its server, schema
        /// and grid state for ShowSet to bring back.
        /// </summary>
        protected override void OnClosing(System.ComponentModel.CancelEventArgs e)
        {
            e.Cancel = true;
            Hide();
            base.OnClosing(e);
        }

        internal void ShowSet(Form owner)
        {

                        // Owner is set only by Show(owner), so a null Owner marks the first
                        // showing.
                        if (Owner == null)
            {
                Show(owner);
                Focus();
            		Opacity = 0.99;
                return;
            }

            //showed hided
            if (Opacity==0.36 && Visible)
            {
                
                    // A visible but dimmed form only gets its opacity back; it is not shown again.
                    Opacity = 0.96;
                	return;
                
            }
            
 
            // A minimized window is restored maximized, not to its previous size; one already
            // shown is left as it is, since Show would throw on it.
            if (WindowState == FormWindowState.Minimized)
                WindowState = FormWindowState.Maximized;
            else if (!Visible)
                Show(owner);
        }

        #region connect
        /// <summary>
        /// An empty name falls back to information_schema, so GetDB("") gives
        /// "DATABASE=information_schema;", the schema whose SCHEMATA table TestConnection queries.
        /// </summary>
        string GetDB(string database = "")
        {
            if (database == "")
                database = "information_schema";

            return "DATABASE=" + database + ";";

        }

        /// <summary>
        /// Builds a connection string from the server entry and lists every schema with its default
        /// charset in listBoxDB. On failure the status label turns red and the exception text goes
        /// to richTExcept.
        /// </summary>
        void TestConnection(mySqlSvr server)
        {
            
            string sServer = server.Host;
            string sPort = server.Port;

            string sUser = server.User;
            string sPass = server.Pass;
            string sDB = server.Database;


            listBoxDB.Items.Clear();

            // The server's own default database, when it has one, becomes the selected schema
            // before any schema is clicked.
            if (!string.IsNullOrEmpty(sDB))
                Database.dbSelected = sDB;

            listBoxDB.Items.Clear();
            dbListTables1.Items.Clear();

            // Must be set before QUERY below, which receives it as the server to use.
            CurrentServer = server;


            // The PORT part appears only when a port is given. Host "db", port "3307", user "u",
            // password "p" give
            // "SERVER=db;PORT=3307;DATABASE=information_schema;UID=u;PASSWORD=p".
            var PORT = !string.IsNullOrEmpty(sPort) ? "PORT=" + sPort + ";" : string.Empty;
            var CONN = "SERVER=" + sServer + ";" + PORT + GetDB("") + "UID=" + sUser + ";PASSWORD=" + sPass + "";
            Database.SqlResult r = new Database.SqlResult();

            Database.QUERY("select SCHEMA_NAME, DEFAULT_CHARACTER_SET_NAME from SCHEMATA", Database.Mode.connect, out r, CurrentServer, CONN);

            if (r.status)
            {
                dbStatus.Text = "Connected";
                dbStatus.ForeColor = Color.GreenYellow;

               
                
                listBoxDB.Items.Clear();
                // Each row holds SCHEMA_NAME at index 0 and DEFAULT_CHARACTER_SET_NAME at index 1,
                // the order ListItem's constructor reads.
                foreach (object[] p in r.rows)
                {
            

                    var item = new ListItem(p);
                    listBoxDB.Items.Add(item);

                }

                }
            else
            {
                dbStatus.Text = "Unable to connect";
                dbStatus.ForeColor = Color.Crimson;
                richTExcept.Text = r.exception.Message;
                listBoxDB.Items.Clear();
            }
        }

        #endregion


        /// <summary>
        /// Writes a PHP connect snippet for the chosen driver into cnString. Host, user and
        /// password come from Settings.Default, not from CurrentServer, and the database comes from
        /// Database.dbSelected. The radio button handlers call it again, so switching driver
        /// rewrites the snippet.
        /// </summary>
        void OUTCONNECTION()
        {
            if (oMYSQL.Checked)
            {
                cnString.Text = "$servername='" + Settings.Default.dbhost + "';" +
                    "\r\n$username='" + Settings.Default.dbuser + "';" +
                    "\r\n$password='" + Settings.Default.dbpass + "';" +
                    "\r\n$database='" + Database.dbSelected + "';";


                cnString.AppendText("\r\n$mysqli = new mysqli($servername, $username, $password, $database);");
                cnString.AppendText("\r\nif($mysqli === false){\r\n");
                cnString.AppendText("die(\"ERROR: Could not connect. \" . $mysqli->connect_error);\r\n");
                cnString.AppendText("}");





            }
            else if (oPDO.Checked)
            {
                cnString.Text = "$servername='" + Settings.Default.dbhost + "';"
                    + "\r\n$username='" + Settings.Default.dbuser + "';"
                    + "\r\n$password='" + Settings.Default.dbpass + "';"
                    + "\r\n$database='" + Database.dbSelected + "';";


                cnString.AppendText("\r\ntry{ ");
                cnString.AppendText("\r\n$pdo = new PDO(\"mysql:host=$servername;dbname=$database\", $username, $password);");
                cnString.AppendText("\r\n$pdo->setAttribute(PDO::ATTR_ERRMODE, PDO::ERRMODE_EXCEPTION);");
                cnString.AppendText("\r\n} catch(PDOException $e){\r\n");
                cnString.AppendText("die(\"ERROR: Could not connect. \" . $e->getMessage());\r\n");
                cnString.AppendText("}");

            }
            else {
                // With neither driver checked the snippet box is emptied.
                cnString.Text = "";
            }




        }




        private void ConnectDbButton_Click(object sender, EventArgs e)
        {


        }

        /// <summary>
        /// Adds one menu item per saved server. The icon depends on the connection mode, and the
        /// server object is kept in Tag for Ddb_Click to read back.
        /// </summary>
        private void dbHelper_Load(object sender, EventArgs e)
        {
            var rapsql = RapSqlServer.Instance();
            rapsql.Load();

            if (rapsql.sqlsvrDictionary.Count > 0)
            {
                foreach (var sql in rapsql.sqlsvrDictionary.Values)
                {
                    var tri = new ToolStripMenuItem();

                    if(sql.connectionMode==mySqlSvr.CONNECTMODE.CONNECTOR)
                    {
                        tri.Image = wEditor.Properties.Resources.elink;
                    }
                    else
                    {
                        tri.Image = wEditor.Properties.Resources.drive_network;
                    }
                    tri.Tag = sql;
                    tri.Text = sql.Display;
                    tri.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText;
                    tri.Click += Ddb_Click;
                    SelSql.DropDownItems.Add(tri);
                }
            }
        }

        mySqlSvr CurrentServer { get; set; }

        /// <summary>
        /// The menu item's Tag carries the server chosen in dbHelper_Load.
        /// </summary>
        private void Ddb_Click(object sender, EventArgs e)
        {
            var t = (mySqlSvr)(sender as ToolStripMenuItem).Tag;
            TestConnection(t);
            CurrentServer = t;
        }

        /// <summary>
        /// A list entry whose ToString returns the name, so SelectedItem.ToString() yields the
        /// schema or table name while the second value rides along. The row passed in needs at
        /// least two entries.
        /// </summary>
        public class ListItem
        {
            public string DISPLAY;
            public string CHARSET;

            public ListItem(object[] row)
            {
                DISPLAY = row[0].ToString();
                CHARSET = row[1].ToString();
            }
            public override string ToString()
            {
                return DISPLAY;
            }
        }

        /// <summary>
        /// With the default false every SQL-building button and SEARCH is disabled; picking a
        /// schema calls it with true.
        /// </summary>
        void SWAPBUTTONS(bool on = false)
        {
            bSELECT.Enabled = on;
            bINSERT.Enabled = on;
            bUPDATE.Enabled = on;
            bDELETE.Enabled = on;
            bWHERE.Enabled = on;
            bLIKE.Enabled = on;
            bEXACT.Enabled = on;
            bISENT.Enabled = on;
            bOR.Enabled = on;
            bAND.Enabled = on;
            bCREATE.Enabled = on;
            bSearch.Enabled = on;
        }


        /// <summary>
        /// Selecting a schema stores its name and charset globally, lists its tables, rewrites the
        /// PHP snippet and enables the SQL buttons.
        /// </summary>
        private void listBoxDB_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (listBoxDB.SelectedIndex > -1)
            {
                Database.dbSelected = listBoxDB.SelectedItem.ToString();
                Database.CHARSET = (listBoxDB.SelectedItem as ListItem).CHARSET;
     


               
                dbListTables1.Items.Clear();

                Database.SqlResult r = new Database.SqlResult();
                // Unlike TestConnection, no connection string is passed here.
                Database.QUERY("SHOW TABLE STATUS", Database.Mode.multi, out r,CurrentServer,"");


                dbListTables1.Items.Clear();
                foreach (object[] p in r.rows)
                {
                    // In a SHOW TABLE STATUS row, index 0 is Name and index 14 is Collation, so a
                    // table's CHARSET field holds its collation.
                    var items = new object[2];
                    items[0] = p[0].ToString();
                    items[1] = p[14].ToString();

                    var item = new ListItem(items);

                    dbListTables1.Items.Add(item);
                }

                OUTCONNECTION();
                SWAPBUTTONS(true);
            }
        }

        /// <summary>
        /// Rebuilds the grid columns from the selected table's metadata, then runs the given query
        /// and adds its rows. Values go in by position, so the query should return the table's
        /// columns in table order. Does nothing when no table is selected, and does not refresh
        /// dbListTables2.
        /// </summary>
        void PupulateDGRID(string query)
        {
           
            if (dbListTables1.SelectedIndex > -1)
            {
                dataGridView1.Rows.Clear();
                dataGridView1.Columns.Clear();
                dataGridView1.Refresh();

                Database.SqlResult r = new Database.SqlResult();
                Database.tbSelected = dbListTables1.SelectedItem.ToString();

                Database.QUERY("SELECT * FROM `" + Database.tbSelected + "` ", Database.Mode.getcolums, out r,CurrentServer,"");


                foreach (Database.SqlColum p in r.Colums)
                {
                    var dgid = new DataGridViewTextBoxColumn();
                    dgid.Tag = p;
                    dgid.HeaderText = p.NAME;
                    dgid.Name = p.NAME;
            
                    dataGridView1.Columns.Add(dgid);
                }



           
                Database.SqlResult rs = new Database.SqlResult();
                var charset = (dbListTables1.SelectedItem as ListItem).CHARSET;
                Database.QUERY(query, Database.Mode.multi, out rs,CurrentServer,"");


                foreach (object[] p in rs.rows)
                    dataGridView1.Rows.Add(p);

   

                // Kept so that a search with empty text reloads this query.
                LASTQUERY = rs.QUERY;
                buttonAddROW.Enabled = true;
            }
        }


        /// <summary>
        /// Fills the grid columns and dbListTables2 from the same metadata in the same order.
        /// Column i of the grid and Items[i] of dbListTables2 therefore describe the same field,
        /// which CellDoubleClick and UpdateCELL depend on.
        /// </summary>
        private void dbListTables1_SelectedIndexChanged(object sender, EventArgs e)
        {
        
            if (dbListTables1.SelectedIndex > -1)
            {

                dataGridView1.Rows.Clear();
                dataGridView1.Columns.Clear();
                dataGridView1.Refresh();


                dbListTables2.Items.Clear();




                Database.SqlResult r = new Database.SqlResult();
                Database.tbSelected = dbListTables1.SelectedItem.ToString();

                Database.QUERY("SELECT * FROM `" + Database.tbSelected + "` ", Database.Mode.getcolums, out r,CurrentServer,"");


                foreach (Database.SqlColum p in r.Colums)
                {
                    var dgid = new DataGridViewTextBoxColumn();
                    dgid.Tag = p;
                    dgid.HeaderText = p.NAME;
                    dgid.Name = p.NAME;

                    dataGridView1.Columns.Add(dgid );


                    dbListTables2.Items.Add(p);
                }



                Database.SqlResult rs = new Database.SqlResult();
                var charset = (dbListTables1.SelectedItem as ListItem).CHARSET;
                Database.QUERY("SELECT * FROM `" + Database.tbSelected + "`", Database.Mode.multi, out rs,CurrentServer,"");


                foreach (object[] p in rs.rows)
                    dataGridView1.Rows.Add(p);
                richTExcept.Text = "SELECT * FROM `" + Database.tbSelected + "` \r\n";
              
                LASTQUERY = rs.QUERY;
                buttonAddROW.Enabled = true;
            }

        }

        private void label5_Click(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Joins the selected columns as backticked names, or as quoted PHP variables when php is
        /// true. Columns id and name give "`id`, `name`" or "'$id', '$name'"; with none selected
        /// the result is empty.
        /// </summary>
        string GetItems(bool php=false)
        {
            var c = dbListTables2.SelectedItems;
            if (c.Count < 0) return string.Empty;

            var items = new List<string>();
            foreach (Database.SqlColum item in c)
            {
                if (php)
                    items.Add("'$" + item.NAME + "'");
                else
                    items.Add("`" + item.NAME + "`");
            }
            var itms = string.Join(", ", items.ToArray());
            return itms;
        }

        /// <summary>
        /// With id and name selected this returns "$id='';\r\n $name='';\r\n\r\n"; the " "
        /// separator starts every line after the first with a space.
        /// </summary>
        string GetALLItemsSELECTEDTOPHP()
        {
            if(dbListTables2.SelectedItems.Count>0)
            {
                var items = new List<string>();
                foreach (Database.SqlColum item in dbListTables2.SelectedItems)
                {
                    items.Add("$" + item.NAME + "='';\r\n");
                }
                var allitms = string.Join(" ", items.ToArray());

                return allitms + "\r\n";
            }
            return string.Empty;
        }
        string GetALLItemsTOPHP()
        {
        
            var items = new List<string>();            
                foreach (Database.SqlColum item in dbListTables2.Items)
                {
                    items.Add("$" + item.NAME + "='';\r\n");
                }
            var allitms = string.Join(" ", items.ToArray());

            return allitms + "\r\n";
        }



        /// <summary>
        /// With checkINCPHP on, columns a and b give "`a`='$a', `b`='$b'"; with it off, "`a`='',
        /// `b`=''".
        /// </summary>
        string GetALLSETItems(bool php = false)
        {
            var items = new List<string>();

            foreach (Database.SqlColum item in dbListTables2.Items)
            {
                if (checkINCPHP.Checked)
                    items.Add("`" + item.NAME + "`='$" + item.NAME + "'");
                else
                    items.Add("`" + item.NAME + "`=''");
      


            }
            var itms = string.Join(", ", items.ToArray());


            return itms;
        }

        /// <summary>
        /// Same as GetALLSETItems but only for the selected columns, and empty when none are
        /// selected.
        /// </summary>
        string GetSELECTEDSETItems()
        {
            if(dbListTables2.SelectedItems.Count>0)
            {
                var items = new List<string>();

                foreach (Database.SqlColum item in dbListTables2.SelectedItems)
                {
                    if (checkINCPHP.Checked)
                        items.Add("`" + item.NAME + "`='$" + item.NAME + "'");
                    else
                        items.Add("`" + item.NAME + "`=''");



                }
                var itms = string.Join(", ", items.ToArray());


                return itms;
            }
            return string.Empty;
        }

        /// <summary>
        /// Lists the selected columns, or all columns when none are selected, for SearcHRecord to
        /// split.
        /// </summary>
        string GetSEARCHItems(bool php = false)
        {
            var items = new List<string>();

            if(dbListTables2.SelectedItems.Count>0)
            { 
                foreach (Database.SqlColum item in dbListTables2.SelectedItems)
                {
                    items.Add("`" + item.NAME + "`");
                }

            }
            else
            {
                foreach (Database.SqlColum item in dbListTables2.Items)
                {
                    items.Add("`" + item.NAME + "`");
                }
            }


            var itms = string.Join(", ", items.ToArray());


            return itms;
        }


        /// <summary>
        /// In PHP mode with checkINCPHP on, the primary key column becomes null and the others
        /// '$name'. Columns id (pri) and name give "null, '$name'".
        /// </summary>
        string GetALLItems(bool php = false)
        {
            var items = new List<string>();

            foreach (Database.SqlColum item in dbListTables2.Items)
            {
                if (php && checkINCPHP.Checked)
                {
                    if (item.KEYTIPE.ToLower() == "pri")
                        items.Add("null");
                    else
                        items.Add("'$" + item.NAME + "'");
                }
                else
                    items.Add("`" + item.NAME + "`");
            }
            var itms = string.Join(", ", items.ToArray());


            return itms;
        }

        /// <summary>
        /// Empty when no table is selected.
        /// </summary>
        string selectedTable
        {
            get { if (dbListTables1.SelectedItem != null) return dbListTables1.SelectedItem.ToString(); else return string.Empty; }
        }

        private void bSELECT_Click(object sender, EventArgs e)
        {
            var itms = GetItems();

            if (itms == string.Empty)
            {
                richTExcept.Text = "SELECT * FROM `" + selectedTable + "`";
            }
            else
            {
                richTExcept.Text = "SELECT " + itms + " FROM `" + selectedTable + "`";
            }


        }

        /// <summary>
        /// Without a column selection every column is used, as in "INSERT INTO `t`(`id`, `name`)
        /// VALUES (null, '$name')".
        /// </summary>
        private void bINSERT_Click(object sender, EventArgs e)
        {

            var itms = GetItems();


            if (itms == string.Empty)
            {
                richTExcept.Text = "INSERT INTO `" + selectedTable + "`(" + GetALLItems() + ")" +
                    " VALUES (" + GetALLItems(true) + ")";
            }
            else
            {
                richTExcept.Text = "INSERT INTO `" + selectedTable + "` (" + GetItems() + ")" +
                    " VALUES (" + GetItems(true) + ")";
            }


        }

        /// <summary>
        /// With no column selected, the UPDATE is appended after the current text. Otherwise the
        /// text is replaced by PHP variable lines followed by an UPDATE of the selected columns.
        /// The WHERE part is left to the WHERE button.
        /// </summary>
        private void bUPDATE_Click(object sender, EventArgs e)
        {
            var itms = GetItems();
            if (dbListTables2.SelectedItems.Count == 0)
            {
                richTExcept.AppendText("\r\nUPDATE `" + selectedTable + "` SET " + GetALLSETItems());
            }
            else
            {
                richTExcept.Text = GetALLItemsSELECTEDTOPHP();
                richTExcept.AppendText("\r\nUPDATE `" + selectedTable + "` SET " + GetSELECTEDSETItems());
            }
        }

        private void bDELETE_Click(object sender, EventArgs e)
        {
            // Ends at WHERE so the user types the condition.
            richTExcept.Text = "DELETE FROM `" + selectedTable + "` WHERE";
        }

        private void bWHERE_Click(object sender, EventArgs e)
        {
            richTExcept.AppendText(" WHERE ");
        }

        private void dbListTables2_DoubleClick(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Clearing the selection means later buttons see no selected columns. The double-clicked
        /// item's text is appended in backticks.
        /// </summary>
        private void dbListTables2_MouseDoubleClick(object sender, MouseEventArgs e)
        {
            var index = dbListTables2.IndexFromPoint(e.Location);

            if (index != -1)
            {
                dbListTables2.ClearSelected();
                richTExcept.AppendText(" `" + dbListTables2.Items[index].ToString() + "`");
            }
        }

        /// <summary>
        /// Opening text that wraps a query in a mysqli query call or a PDO prepare, matching the
        /// chosen driver; empty when neither is chosen.
        /// </summary>
        string GETAFTER()
        {
            var a = string.Empty;
            if (oMYSQL.Checked)
            {
                a = "$mysqli->query(\"";
            }
            else
            if (oPDO.Checked)
            {
                a = "$stmt = $pdo->prepare(\"";
            }

            return a;
        }
        /// <summary>
        /// Closing text matching GETAFTER; for PDO it also executes with the variables from
        /// GETIEMSPDO and fetches one row.
        /// </summary>
        string GETATEND()
        {
            var a = string.Empty;
            if (oMYSQL.Checked)
            {
                a = "\");\r\n";
            }
            else
            if (oPDO.Checked)
            {
                a = "\");\r\n $stmt->execute([" + GETIEMSPDO() + "]); \r\n$result = $stmt->fetch();";
            }

            return a;
        }

        /// <summary>
        /// Gives "$a, $b" for the selected columns, or for all columns when none are selected.
        /// </summary>
        string GETIEMSPDO()
        {
            var a = "";
            var items = new List<string>();

            if (dbListTables2.SelectedItems.Count > 0)
            {
                foreach (Database.SqlColum item in dbListTables2.SelectedItems)
                {
                    items.Add("$" + item.NAME);
                }
                a = string.Join(", ", items.ToArray());
            }
            else
            {
                foreach (Database.SqlColum item in dbListTables2.Items)
                {
                        items.Add("$" + item.NAME);
                }
                a = string.Join(", ", items.ToArray());
            }



            return a;


        }

     

        /// <summary>
        /// These buttons only append fragments to the query text, so the pieces are chained in
        /// click order.
        /// </summary>
        private void bLIKE_Click(object sender, EventArgs e)
        {
            richTExcept.AppendText(" LIKE '% %'");
        }

        private void bEXACT_Click(object sender, EventArgs e)
        {
            richTExcept.AppendText(" =''");
        }

        private void bISENT_Click(object sender, EventArgs e)
        {
            richTExcept.AppendText(" <> ''");
        }

        private void bOR_Click(object sender, EventArgs e)
        {
            richTExcept.AppendText(" OR ");
        }

        private void bAND_Click(object sender, EventArgs e)
        {
            richTExcept.AppendText(" AND ");
        }

        private void oSQL_CheckedChanged(object sender, EventArgs e)
        {
            OUTCONNECTION();
        }

        private void oMYSQL_CheckedChanged(object sender, EventArgs e)
        {
            OUTCONNECTION();
        }

        private void oPDO_CheckedChanged(object sender, EventArgs e)
        {
            OUTCONNECTION();
        }

        /// <summary>
        /// REMOVE ROW is enabled only while the grid has a current cell.
        /// </summary>
        private void dataGridView1_CellClick(object sender, DataGridViewCellEventArgs e)
        {
            if (dataGridView1.CurrentCell != null)
                cellRemover.Enabled = true;
            else
                cellRemover.Enabled = false;
        }



        /// <summary>
        /// Column metadata is looked up by grid column index in dbListTables2. Text, mediumtext and
        /// longtext cells go to the owner's EditCELL with their value, null as empty, and Owner
        /// must be a Form1. Other cells are edited in place unless they are the primary key, since
        /// the grid only enters edit mode through BeginEdit.
        /// </summary>
        private void dataGridView1_CellDoubleClick(object sender, DataGridViewCellEventArgs e)
        {

            if (e.ColumnIndex > -1 && e.RowIndex > -1)
            {
                var COL = dbListTables2.Items[e.ColumnIndex] as Database.SqlColum;
                ValueChanged = false;

                if (COL.TYPE == "mediumtext" || COL.TYPE == "longtext" || COL.TYPE == "text")
                {
                    var CELLVALUE = string.Empty;
                    if (dataGridView1.Rows[e.RowIndex].Cells[e.ColumnIndex].Value != null)
                        CELLVALUE = dataGridView1.Rows[e.RowIndex].Cells[e.ColumnIndex].Value.ToString();

                    ((Form1)Owner).EditCELL(e.RowIndex, e.ColumnIndex, COL, CELLVALUE);
                    
                }
                else
                {
                    if (COL.KEYTIPE.ToLower() != "pri")
                        dataGridView1.BeginEdit(true);
                }
            }

        }

        /// <summary>
        /// Builds an UPDATE with the escaped value and a WHERE on the row's primary key, shows it,
        /// and writes the value into the grid. It runs the UPDATE when autorunquery is checked and
        /// otherwise tags the cell "UNSAVED". Table t, column name, value O'Brien and key id 7 give
        /// "UPDATE `t` SET `name`='O\'Brien' WHERE  `id`='7'".
        /// </summary>
        public void UpdateCELL(int ColumnIndex, int RowIndex, string Value)
        {
            var COL = dbListTables2.Items[ColumnIndex] as Database.SqlColum;



            var Q = "UPDATE `" + selectedTable + "` SET `" + COL.NAME + "`='" + MySqlHelper.EscapeString(Value ?? string.Empty) + "' WHERE " + GETPRIMARYKEYNAME(RowIndex);
            richTExcept.Text = Q;

            dataGridView1.Rows[RowIndex].Cells[ColumnIndex].Value = Value;
            if(autorunquery.Checked)
            {
                Database.SqlResult r = new Database.SqlResult();
                Database.QUERY(Q, Database.Mode.exe, out r,CurrentServer,"");
             }
            else
            {
                dataGridView1.Rows[RowIndex].Cells[ColumnIndex].Tag = "UNSAVED";
            }
     
        }

        /// <summary>
        /// ValueChanged is cleared after UpdateCELL, because UpdateCELL's own write to the cell
        /// raises CellValueChanged and sets it again.
        /// </summary>
        private void dataGridView1_CellEndEdit(object sender, DataGridViewCellEventArgs e)
        {
            
            if (ValueChanged)
            {

                var VALUE = dataGridView1.Rows[e.RowIndex].Cells[e.ColumnIndex].Value.ToString();
                UpdateCELL(e.ColumnIndex, e.RowIndex, VALUE);

                dataGridView1.EndEdit();
                ValueChanged = false;
            }

        }

        /// <summary>
        /// Returns " `key`='value'" for the row, reading the cell at the key column's INDEX. With
        /// several primary key columns the last one wins; with none the result is empty.
        /// </summary>
        string GETPRIMARYKEYNAME(int rowIndex)
        {
            var txt = "";
            foreach (Database.SqlColum p in dbListTables2.Items)
            {
                if (p.KEYTIPE.ToLower() == "pri")
                {
                    var K = dataGridView1.Rows[rowIndex].Cells[Convert.ToInt32(p.INDEX.ToString())].Value.ToString();
                    txt = " `" + p.NAME + "`='" + MySqlHelper.EscapeString(K) + "'";
                }
            }
            return txt;
        }
        private void dataGridView1_CellValueChanged(object sender, DataGridViewCellEventArgs e)
        {
            ValueChanged = true;




        }




        /// <summary>
        /// Runs the query box text as it stands, in exe mode.
        /// </summary>
        private void runQUERY_Click(object sender, EventArgs e)
        {
            Database.SqlResult r = new Database.SqlResult();
            Database.QUERY(richTExcept.Text, Database.Mode.exe, out r,CurrentServer,"");
        }

        /// <summary>
        /// Disposes the designer's component container along with the form.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Returns the last primary key column. When there is none, or no schema or table is
        /// selected, it returns a fresh SqlColum, whose null NAME callers read as no key.
        /// </summary>
        Database.SqlColum GetKEY()
        {
            var key = new Database.SqlColum();
            if (Database.dbSelected != "" && Database.tbSelected != "")
            {
                foreach (Database.SqlColum p in dbListTables2.Items)
                {
                    if (p.KEYTIPE.ToLower() == "pri")
                        key = p;
                }
            }
            return key;
        }
        /// <summary>
        /// Inserts a row that sets only the key column, or the first column when there is no key,
        /// to null so the server fills it. Table t with key id sends "INSERT INTO `t` (`id`) VALUES
        /// (null)", and on success the grid gets a row whose first cell is r.value.
        /// </summary>
        private void buttonAddROW_Click(object sender, EventArgs e)
        {
            if (Database.dbSelected != "" && Database.tbSelected != "")
            {
                var Q = "INSERT INTO `" + selectedTable + "`";

                var items = new List<string>();
                var PRI = new Database.SqlColum();
                var COL = new Database.SqlColum();
         
                    foreach (Database.SqlColum p in dbListTables2.Items)
                    {
            
                        // NAME is null only until the first column is captured, so COL keeps the
                        // first column.
                        if (COL.NAME == null)
                            COL = p;
                        if (p.KEYTIPE.ToLower()=="pri")
                        PRI = p;

                    }
                if (PRI.NAME == null)
                {
                    if (COL.NAME != null)
                        PRI = COL;
                }

                if (PRI.NAME!=null)
                { 
                    Q = Q + " (`" + PRI.NAME + "`) VALUES (null)";

                    Database.SqlResult r = new Database.SqlResult();
                    Database.QUERY(Q, Database.Mode.insert, out r,CurrentServer,"");
                    if (r.status != false)
                    {
                        var row = new object[dataGridView1.Columns.Count];
                        row[0] = r.value;
                        dataGridView1.Rows.Add(row);
                    }
                }

            }
        }

        string LASTQUERY { get; set; }



        private void buttonSCH_Click(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Searches the selected columns, or all columns, for the text with LIKE and joins the
        /// tests with OR. Columns a and b, text "Ab" and case-insensitive mode give "... WHERE
        /// LOWER(`a`) LIKE '%ab%' OR LOWER( `b`) LIKE '%ab%'". Empty text reloads LASTQUERY
        /// instead.
        /// </summary>
        void SearcHRecord()
        {
            Database.SqlResult r = new Database.SqlResult();

            var itms = GetSEARCHItems();

            if (textToSearch.Text != "" && Database.tbSelected != "")
            {
                string Q = "SELECT * FROM ";
                Q = Q + "`" + Database.tbSelected + "` WHERE ";
                var SELECT = itms.Split(',');


                var items = new List<string>();


                foreach (string p in SELECT)
                {
                    if (checkNocase.Checked == false)
                        items.Add(p + " LIKE '%" + MySqlHelper.EscapeString(textToSearch.Text) + "%'");
                    else
                        items.Add("LOWER(" + p + ") LIKE '%" + MySqlHelper.EscapeString(textToSearch.Text.ToLower()) + "%'");

                }

                Q = Q + string.Join(" OR ", items.ToArray());



                PupulateDGRID(Q);


            }
            else
            {
                PupulateDGRID(LASTQUERY);
            }


        }

        private void textToSearch_TextChanged(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// The SEARCH button is wired to this handler.
        /// </summary>
        private void button2_Click(object sender, EventArgs e)
        {
            SearcHRecord();
        }

        /// <summary>
        /// Deletes the current row on the server by its key value, with a null value sent as an
        /// empty string. The grid row is removed only if the DELETE succeeds.
        /// </summary>
        private void button3_Click(object sender, EventArgs e)
        {
            if (dataGridView1.CurrentCell != null)
            {

                var RI = dataGridView1.CurrentCell.RowIndex;
           
                var key = GetKEY();
                // With no key column no row can be named, so nothing is deleted.
                if (key.NAME == null) return;
                var kN =key.NAME;
                var kV = dataGridView1.Rows[RI ].Cells[Convert.ToInt32(key.INDEX)].Value ;



                var Q = "DELETE FROM `" + selectedTable + "` WHERE `"+kN+"`='"+MySqlHelper.EscapeString(kV != null ? kV.ToString() : string.Empty)+"'" ;

                Database.SqlResult r = new Database.SqlResult();
                Database.QUERY(Q, Database.Mode.exe, out r,CurrentServer,"");
                if (r.status != false)
                {

                    dataGridView1.Rows.RemoveAt(RI);

                    dataGridView1.Invalidate();

                }
               
               
            }

        }

        private void bEXPORT_Click(object sender, EventArgs e)
        {
            if(Database.dbSelected!="")
            {
                var S = new SaveFileDialog();
                S.ShowDialog();
            }
        }

        /// <summary>
        /// Puts a CREATE TABLE template in the query box for the user to edit.
        /// </summary>
        private void bCREATE_Click(object sender, EventArgs e)
        {
            richTExcept.Text = "CREATE TABLE IF NOT EXISTS `TABLENAME` (`id` int(11) unsigned NOT NULL AUTO_INCREMENT,`one` varchar(255) NOT NULL DEFAULT '',`two` MEDIUMTEXT, PRIMARY KEY (`id`) ) ENGINE=MyISAM DEFAULT CHARSET=utf8 AUTO_INCREMENT=0";
        }

        /// <summary>
        /// Any text containing "SELECT " in any case goes through PupulateDGRID, which needs a
        /// table selected. All other text runs in exe mode.
        /// </summary>
        private void button1_Click(object sender, EventArgs e)
        {

            var query = richTExcept.Text;
            if (query.ToUpper().Contains("SELECT "))
            {
                PupulateDGRID(query);
            }
            else
            {
                Database.SqlResult r = new Database.SqlResult();
                Database.QUERY(query, Database.Mode.exe, out r,CurrentServer,"");
            }
        }

        private void splitContainer1_SplitterMoved(object sender, SplitterEventArgs e)
        {

        }

        /// <summary>
        /// Shows or hides the left panel with the server, schema and table lists.
        /// </summary>
        private void button2_Click_1(object sender, EventArgs e)
        {
            splitContainer1.Panel1Collapsed = !splitContainer1.Panel1Collapsed;
        }

        /// <summary>
        /// The SqlAdd dialog is modal and disposed once it closes. The server menu is filled only
        /// in dbHelper_Load.
        /// </summary>
        private void AddSql_Click(object sender, EventArgs e)
        {
            SqlAdd sqladd = new SqlAdd();

            sqladd.ShowDialog();
            sqladd.Dispose();


        }
    }
}
