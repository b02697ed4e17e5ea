/*
 * Runs Form1's database helper window against a local server and checks its results on screen and
 * by querying the tables directly through Db. Each constructor resets the UI, rebuilds people with
 * two rows and saves a server entry named "test", which most tests pick with Db.Choose after
 * Db.Open. Db holds the connection details, SQL helpers that open a fresh connection per call, and
 * drivers for menus, buttons and grid cells, some calling private handlers through reflection.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using MySql.Data.MySqlClient;
using wEditor.Extended;
using Xunit;

namespace wEditor.Tests
{
    /// <summary>
    /// The database helper's jobs, run through Form1's "mySql Connect" window against the MariaDB
    /// of tests/wEditor.Tests/db-setup.sql on this machine.
    /// </summary>
    public class DbTests
    {
        /// <summary>
        /// Port is kept as text because Db.Server and Db.Save pass it on as a string.
        /// </summary>
        internal const string Host = "127.0.0.1", Port = "3306", User = "weditor", Pass = "weditor", Schema = "weditor_test";

        public DbTests()
        {
            Ui.Reset();
            Db.Exec("DROP TABLE IF EXISTS people",
                "CREATE TABLE people (id int unsigned NOT NULL AUTO_INCREMENT PRIMARY KEY, name varchar(40) NOT NULL DEFAULT '', notes text)",
                "INSERT INTO people (name, notes) VALUES ('Ann', 'first'), ('Bob', NULL)");
            // Saves the entry "test" with the right password and port; most tests choose it by
            // that name.
            Db.Save("test", Pass, Port);
        }

        [Fact]
        public void NewServerIsSavedAndListsDatabasesTablesColumnsAndRows()
        {
            // Deletes the file of saved servers, so the entry added below has to be written anew
            // and read back when the form starts again.
            File.Delete(RapSqlServer.Instance().FileName);
            Form1 form = Ui.Start();
            dbHelper helper = Db.Open(form);
            // Sets what happens when the next dialog opens: fill its fields by control name and
            // press Save. The AddSql click below is what opens it.
            Ui.OnDialog(d =>
            {
                foreach (string[] field in new[] { new[] { "name", "saved" }, new[] { "host", Host }, new[] { "port", Port }, new[] { "user", User }, new[] { "password", Pass } })
                    d.Controls[field[0]].Text = field[1];
                Ui.Press(d, "Save");
            });
            Ui.Get<ToolStripItem>(helper, "AddSql").PerformClick();
            form.Close();

            form = Ui.Start();
            helper = Db.Open(form);
            Db.Choose(helper, "saved", Schema, "people");
            Assert.Equal("Connected", Ui.Get<ToolStripItem>(helper, "dbStatus").Text);
            Assert.Contains(Schema, Ui.Get<ListBox>(helper, "listBoxDB").Items.Cast<object>().Select(i => i.ToString()));
            Assert.Contains("people", Ui.Get<ListBox>(helper, "dbListTables1").Items.Cast<object>().Select(i => i.ToString()));
            Assert.Equal("id name notes", string.Join(" ", Ui.Get<ListBox>(helper, "dbListTables2").Items.Cast<object>()));
            Assert.Equal("1 Ann first|2 Bob ", Db.Grid(helper));
            TextBox record = Ui.Get<TextBox>(helper, "numeroRecord");
            // numeroRecord shows the number of rows loaded, 2 here.
            Assert.Equal("2", record.Text);
            record.SelectionStart = 0;
            KeyPressEventArgs minus = new KeyPressEventArgs('-'), m = new KeyPressEventArgs('m');
            // OnKeyPress is protected, so it is called through reflection. With the caret at the
            // start, a minus sign is expected to pass and a letter to be swallowed.
            foreach (KeyPressEventArgs press in new[] { minus, m }) typeof(NumericTextBox).GetMethod("OnKeyPress", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(record, new object[] { press });
            Assert.False(minus.Handled);
            Assert.True(m.Handled);
            form.Close();
        }

        [Fact]
        public void BuilderButtonsWriteStatementsThatRun()
        {
            Form1 form = Ui.Start();
            dbHelper helper = Db.Open(form);
            Db.Choose(helper, "test", Schema, "people");
            TextBoxBase query = Ui.Get<TextBoxBase>(helper, "richTExcept");
            ListBox columns = Ui.Get<ListBox>(helper, "dbListTables2");

            // With no column selected, bSELECT writes SELECT *; once column 1 (name) is selected,
            // it lists only that column.
            Db.Press(helper, "bSELECT");
            Assert.Equal("SELECT * FROM `people`", query.Text);
            columns.SetSelected(1, true);
            Db.Press(helper, "bSELECT");
            Assert.Equal("SELECT `name` FROM `people`", query.Text);
            Db.Press(helper, "bWHERE");
            // The test types the column name after WHERE itself; bEXACT then appends =''.
            query.AppendText("`name`");
            Db.Press(helper, "bEXACT");
            Assert.Equal("SELECT `name` FROM `people` WHERE `name` =''", query.Text);

            query.Text = "SELECT * FROM `people` WHERE `name`='Bob'";
            // button1 runs the query text; a filtered SELECT refills the grid and the record count
            // becomes 1.
            Db.Press(helper, "button1");
            Assert.Equal("2 Bob ", Db.Grid(helper));
            Assert.Equal("1", Ui.Get<TextBox>(helper, "numeroRecord").Text);

            Db.Press(helper, "bINSERT");
            // bINSERT leaves a $name placeholder for the selected name column, which the test
            // fills in before running it.
            Assert.Equal("INSERT INTO `people` (`name`) VALUES ('$name')", query.Text);
            query.Text = query.Text.Replace("$name", "Cid");
            Db.Press(helper, "button1");
            Db.Press(helper, "bDELETE");
            Assert.Equal("DELETE FROM `people` WHERE", query.Text);
            query.AppendText(" `name`='Ann'");
            Db.Press(helper, "button1");
            // After one row is inserted and the first deleted, the names in id order are the
            // second seeded row and the new one.
            Assert.Equal("Bob,Cid", Db.Scalar("SELECT GROUP_CONCAT(name ORDER BY id) FROM people"));
            form.Close();
        }

        [Fact]
        public void EditedCellsAreWrittenBackFromTheGridAndFromATab()
        {
            Form1 form = Ui.Start();
            dbHelper helper = Db.Open(form);
            Db.Choose(helper, "test", Schema, "people");
            // Editing row 1's name in the grid must reach the table at once, at id 2.
            Db.EditCell(helper, 1, 1, "Bea");
            Assert.Equal("Bea", Db.Scalar("SELECT name FROM people WHERE id=2"));

            // A double-click on the notes cell opens a DATABASE-mode tab whose NULL value starts
            // as empty text. Typing marks it unsaved, and DiskSave writes it back to that row
            // only.
            Db.DoubleClick(helper, 1, 2);
            TsFile tab = Ui.Current(form);
            Assert.Equal(TsFile.eFileMode.DATABASE, tab.Filemode);
            Assert.Equal("", tab.Editor.Text);
            tab.Editor.Text = "<p>long text</p>";
            Assert.False(tab.Saved);
            Ui.Click(form, "DiskSave");
            Assert.True(tab.Saved);
            Assert.Equal("<p>long text</p>", Db.Scalar("SELECT notes FROM people WHERE id=2"));
            Assert.Equal("first", Db.Scalar("SELECT notes FROM people WHERE id=1"));
            tab.Saved = true;

            // A view over people must also take grid edits, written through to the base table.
            Db.Exec("CREATE OR REPLACE VIEW people_view AS SELECT * FROM people");
            Db.Choose(helper, "test", Schema, "people_view");
            Db.EditCell(helper, 0, 1, "Ada");
            Assert.Equal("Ada", Db.Scalar("SELECT name FROM people WHERE id=1"));
            form.Close();
        }

        [Fact]
        public void PhpSnippetUsesTheDatabaseSettings()
        {
            // The PHP snippet is expected to use these settings rather than the server used to
            // connect, while the database name comes from the chosen schema.
            Settings.Default.dbhost = "db.local";
            Settings.Default.dbuser = "webuser";
            Settings.Default.dbpass = "secret";
            Form1 form = Ui.Start();
            dbHelper helper = Db.Open(form);
            Db.Choose(helper, "test", Schema, null);
            TextBoxBase snippet = Ui.Get<TextBoxBase>(helper, "cnString");

            // Each radio button rewrites the snippet: oMYSQL gives a mysqli connection, oPDO a PDO
            // one.
            Ui.Get<RadioButton>(helper, "oMYSQL").Checked = true;
            Assert.StartsWith("$servername='db.local';\r\n$username='webuser';\r\n$password='secret';\r\n$database='weditor_test';\r\n$mysqli = new mysqli(", snippet.Text);
            Ui.Get<RadioButton>(helper, "oPDO").Checked = true;
            Assert.Contains("$database='weditor_test';\r\ntry{ \r\n$pdo = new PDO(\"mysql:host=$servername;dbname=$database\"", snippet.Text);
            form.Close();
        }

        [Fact]
        public void FailuresShowTheirMessageAndTheHelperStaysUsable()
        {
            // Two broken entries: one with a wrong password, and one on port 1, where nothing is
            // expected to listen.
            Db.Save("wrong password", "nope", Port);
            Db.Save("unreachable", Pass, "1");
            Form1 form = Ui.Start();
            dbHelper helper = Db.Open(form);
            TextBoxBase query = Ui.Get<TextBoxBase>(helper, "richTExcept");

            // Null database and table make Db.Choose stop after the server click.
            Db.Choose(helper, "wrong password", null, null);
            Assert.Equal("Unable to connect", Ui.Get<ToolStripItem>(helper, "dbStatus").Text);
            Assert.Contains("Access denied", query.Text);
            Db.Choose(helper, "unreachable", null, null);
            Assert.Equal("Unable to connect", Ui.Get<ToolStripItem>(helper, "dbStatus").Text);
            Assert.Contains("Unable to connect to any of the specified MySQL hosts", query.Text);

            Db.Choose(helper, "test", Schema, "people");
            // A failing statement must report its error, naming the table, in textBoxResult and
            // leave the query text as typed.
            query.Text = "DELETE FROM `nothere`";
            Db.Press(helper, "button1");
            Assert.Contains("nothere", Ui.Get<TextBox>(helper, "textBoxResult").Text);
            Assert.Equal("DELETE FROM `nothere`", query.Text);

            query.Text = "SELECT * FROM `people` WHERE `id`=1";
            Db.Press(helper, "button1");
            Assert.Equal("1 Ann first", Db.Grid(helper));
            form.Close();
        }
    }

    /// <summary> Drives the database helper window and reads the test database directly. </summary>
    internal static class Db
    {
        public static string ConnectionString => "SERVER=" + DbTests.Host + ";PORT=" + DbTests.Port + ";DATABASE=" + DbTests.Schema + ";UID=" + DbTests.User + ";PASSWORD=" + DbTests.Pass + ";SslMode=None";

        /// <summary>
        /// Runs each statement in order on one connection that is disposed at the end; a statement
        /// that throws skips the rest.
        /// </summary>
        public static void Exec(params string[] sql)
        {
            using (MySqlConnection conn = new MySqlConnection(ConnectionString))
            {
                conn.Open();
                foreach (string s in sql) new MySqlCommand(s, conn).ExecuteNonQuery();
            }
        }

        public static string Scalar(string sql)
        {
            // Takes the first row only; a query with no rows throws from the array index.
            return Rows(sql)[0];
        }

        /// <summary> Each row of a query, its values joined by spaces. </summary>
        public static string[] Rows(string sql)
        {
            using (MySqlConnection conn = new MySqlConnection(ConnectionString))
            {
                conn.Open();
                using (MySqlDataReader reader = new MySqlCommand(sql, conn).ExecuteReader())
                {
                    // Convert.ToString turns DBNull into an empty string, so NULL values show as
                    // nothing between the spaces.
                    List<string> rows = new List<string>();
                    while (reader.Read()) rows.Add(string.Join(" ", Enumerable.Range(0, reader.FieldCount).Select(i => Convert.ToString(reader[i]))));
                    return rows.ToArray();
                }
            }
        }

        public static mySqlSvr Server(string pass, string port)
        {
            return new mySqlSvr { Host = DbTests.Host, Port = port, User = DbTests.User, Pass = pass, Display = "test" };
        }

        public static void Save(string display, string pass, string port)
        {
            mySqlSvr server = Server(pass, port);
            // The display name is the exact text that Db.Choose later looks for in the SelSql
            // menu.
            server.Display = display;
            RapSqlServer.Instance().Add(server);
        }

        public static dbHelper Open(Form1 form)
        {
            Ui.Click(form, "dbCHelper");
            return Ui.Get<dbHelper>(form, "dbHelper");
        }

        /// <summary> Picks a saved server from the menu, then a database and a table when given. </summary>
        public static void Choose(dbHelper helper, string server, string database, string table)
        {
            // First throws if no menu item has exactly that text.
            Ui.Get<ToolStripDropDownItem>(helper, "SelSql").DropDownItems.Cast<ToolStripItem>().First(i => i.Text == server).PerformClick();
            Select(Ui.Get<ListBox>(helper, "listBoxDB"), database);
            Select(Ui.Get<ListBox>(helper, "dbListTables1"), table);
            Ui.Pump();
        }

        private static void Select(ListBox list, string name)
        {
            // A name not in the list gives IndexOf -1, which clears the selection.
            if (name != null) list.SelectedIndex = list.Items.Cast<object>().Select(i => i.ToString()).ToList().IndexOf(name);
        }

        public static void Press(dbHelper helper, string button)
        {
            Ui.Get<Button>(helper, button).PerformClick();
            // Pumps pending messages before the caller reads the window.
            Ui.Pump();
        }

        /// <summary> The grid's rows, cells joined by spaces, rows by '|'. </summary>
        public static string Grid(dbHelper helper)
        {
            // Leaves out the grid's new-row placeholder at the bottom.
            return string.Join("|", Ui.Get<DataGridView>(helper, "dataGridView1").Rows.Cast<DataGridViewRow>().Where(r => !r.IsNewRow)
                .Select(r => string.Join(" ", r.Cells.Cast<DataGridViewCell>().Select(c => Convert.ToString(c.Value)))));
        }

        /// <summary> Clicks, then double-clicks a grid cell, as the mouse does. </summary>
        public static void DoubleClick(dbHelper helper, int row, int column)
        {
            DataGridView grid = Ui.Get<DataGridView>(helper, "dataGridView1");
            // Sets the current cell first, as a mouse click would, because the handlers are then
            // called directly through reflection with the cell's column and row.
            grid.CurrentCell = grid.Rows[row].Cells[column];
            foreach (string handler in new[] { "dataGridView1_CellClick", "dataGridView1_CellDoubleClick" })
                typeof(dbHelper).GetMethod(handler, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(helper, new object[] { grid, new DataGridViewCellEventArgs(column, row) });
            Ui.Pump();
        }

        /// <summary> Double-clicks a grid cell, types text into it and leaves it. </summary>
        public static void EditCell(dbHelper helper, int row, int column, string text)
        {
            DoubleClick(helper, row, column);
            DataGridView grid = Ui.Get<DataGridView>(helper, "dataGridView1");
            // Writes into the editing control that the double-click opened; EndEdit then commits
            // the value, after which the table is expected to hold it.
            grid.EditingControl.Text = text;
            grid.EndEdit();
            Ui.Pump();
        }
    }
}
