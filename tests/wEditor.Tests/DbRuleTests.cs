/*
 * Checks Database.QUERY's result for each query mode against the live test schema. Also checks how
 * the helper window's key column shapes a cell edit's WHERE clause and what ADD ROW leaves in the
 * grid and table. The constructor rebuilds people with two rows before every test, so ids start at
 * 1.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using wEditor.Extended;
using Xunit;

namespace wEditor.Tests
{
    /// <summary>
    /// The rules the database helper rests on: what each query mode returns, and how the key
    /// column picks the row that an edit, ADD ROW and the key cell touch.
    /// </summary>
    public class DbRuleTests
    {
        public DbRuleTests()
        {
            Ui.Reset();
            Db.Exec("DROP TABLE IF EXISTS people",
                "CREATE TABLE people (id int unsigned NOT NULL AUTO_INCREMENT PRIMARY KEY, name varchar(40) NOT NULL DEFAULT '', notes text)",
                "INSERT INTO people (name, notes) VALUES ('Ann', 'first'), ('Bob', NULL)");
        }

        /// <summary>
        /// Expected results by mode: connect, exe and insert give one value (the schema name, the
        /// affected-row count 2, the new id 3 after ids 1 and 2). multi joins row values by spaces,
        /// with NULL showing as nothing. getcolums gives name, type, key kind and position, with
        /// int unsigned read as uint32.
        /// </summary>
        [Theory]
        [InlineData(Database.Mode.connect, "select SCHEMA_NAME from SCHEMATA where SCHEMA_NAME='weditor_test'", "weditor_test")]
        [InlineData(Database.Mode.multi, "SELECT id, name, notes FROM people ORDER BY id", "1 Ann first|2 Bob ")]
        [InlineData(Database.Mode.getcolums, "SELECT * FROM `people` ", "id uint32 pri 0|name varchar  1|notes text  2")]
        [InlineData(Database.Mode.exe, "UPDATE people SET notes='x'", "2")]
        [InlineData(Database.Mode.insert, "INSERT INTO people (name) VALUES ('Cid')", "3")]
        public void EachModeReturnsItsResult(Database.Mode mode, string sql, string expected)
        {
            object sender = null;
            EventHandler seen = (s, e) => sender = s;
            Database.dbSelected = DbTests.Schema;
            Database.tbSelected = "people";
            Database.CHARSET = "utf8mb4";
            Database.QueryExecute += seen;
            // Only connect mode passes a connection string, aimed at information_schema in place
            // of the test schema, where SCHEMATA is queried; the other modes pass an empty one.
            string connection = mode == Database.Mode.connect ? Db.ConnectionString.Replace(DbTests.Schema, "information_schema") : "";
            Database.QUERY(sql, mode, out Database.SqlResult result, Db.Server(DbTests.Pass, DbTests.Port), connection);
            Database.QueryExecute -= seen;

            Assert.True(result.status, result.exception?.Message);
            // The QueryExecute handler must have been raised with the result object itself as
            // sender.
            Assert.Same(result, sender);
            Assert.Equal(sql, result.QUERY);
            string got = mode == Database.Mode.getcolums ? string.Join("|", result.Colums.Select(c => c.NAME + " " + c.TYPE + " " + c.KEYTIPE + " " + c.INDEX))
                : result.value != null ? result.value.ToString()
                : string.Join("|", result.rows.Select(r => string.Join(" ", r.Select(Convert.ToString))));
            Assert.Equal(expected, got);
        }

        /// <summary>
        /// Edits the value of row 0 at column edit to "z", then presses ADD ROW (and, with no key,
        /// REMOVE ROW, which leaves the table alone); keyColumn is the primary key's position
        /// (-1: none), whose cell never goes into edit mode.
        /// </summary>
        [Theory]
        [InlineData("id int AUTO_INCREMENT PRIMARY KEY, v varchar(9)", "1, 'a'", 1, 0, "UPDATE `k` SET `v`='z' WHERE  `id`='1'", "1 z|2 ", "1 z|2 ")]
        [InlineData("v varchar(9), code varchar(9) PRIMARY KEY", "'a', 'c1'", 0, 1, "UPDATE `k` SET `v`='z' WHERE  `code`='c1'", "z c1", "z c1")]
        [InlineData("n int, v varchar(9)", "5, 'a'", 1, -1, "UPDATE `k` SET `v`='z' WHERE ", "5 z|0 ", "5 a| ")]
        public void TheKeyColumnPicksTheRowAndAddRowShowsTheInsertId(string columns, string values, int edit, int keyColumn, string update, string grid, string table)
        {
            Db.Exec("DROP TABLE IF EXISTS k", "CREATE TABLE k (" + columns + ")", "INSERT INTO k VALUES (" + values + ")");
            Db.Save("test", DbTests.Pass, DbTests.Port);
            Form1 form = Ui.Start();
            dbHelper helper = Db.Open(form);
            Db.Choose(helper, "test", DbTests.Schema, "k");

            if (keyColumn > -1)
            {
                Db.DoubleClick(helper, 0, keyColumn);
                Assert.False(Ui.Get<DataGridView>(helper, "dataGridView1").IsCurrentCellInEditMode);
            }
            Db.EditCell(helper, 0, edit, "z");
            // With no key the WHERE clause is expected empty, so the UPDATE leaves the table
            // unchanged while the grid shows "z"; the keyed cases name the key column and row 0's
            // key value.
            Assert.Equal(update, Ui.Get<TextBoxBase>(helper, "richTExcept").Text);
            // In the first case the new row shows insert id 2 in both grid and table. In the
            // keyless case the grid shows 0 while the table gains a row of NULLs. With the text
            // key, no row appears.
            Ui.Get<Button>(helper, "buttonAddROW").PerformClick();
            Assert.Equal(grid, Db.Grid(helper));
            if (keyColumn < 0) Ui.Get<Button>(helper, "cellRemover").PerformClick();
            Assert.Equal(table, string.Join("|", Db.Rows("SELECT * FROM k")));
            form.Close();
        }
    }
}
