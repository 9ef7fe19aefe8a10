using System;
using System.Data;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using Model.FixedText;
using Xunit;

// Comparing the two sides (011): MainWindow's Start compare on the database calls and an operator file,
// ab_compare_findrow (schema step 005) on its own, the results window's save/reopen and export.
public class CompareTests
{
    // Operator file: A (3 s late, matches), B (10 s longer: a duration that differs), D (not in the database).
    // The database also holds C (14:00), which the file lacks.
    const string OperatorFile = "Number;Date;Seconds\r\n4951234567;2026-12-01 10:00:03;60\r\n4957654321;2026-12-01 11:30:00;135\r\n4959999999;2026-12-01 15:00:00;30\r\n";

    static CompareProfile OperatorProfile()
    {
        return new CompareProfile
        {
            Name = "Operator", NumberColumn = "Number", DateTimeColumn = "Date", TimeColumn = "", DurationColumn = "Seconds",
            CountryCode = "7", RegionCode = "495", CityCode = "495",
            StartTimeDeviationMin = 5, StartTimeDeviationStep = 30, DurationTimeDeviationMin = 2, DurationTimeDeviationStep = 10, StepsCount = 3
        };
    }

    static T Get<T>(object owner, string name)
    {
        return DatabaseTests.Get<T>(owner, name);
    }

    /// <summary>Presses Start compare and waits for the results window (a compare error ends in its dialog instead).</summary>
    static ResultsForm Compare(MainWindow main, int direction)
    {
        Get<ToolStripComboBox>(main, "tsCBoxCompareDirection").SelectedIndex = direction;
        Get<ToolStripButton>(main, "tsbStartCompare").PerformClick();
        for (int i = 0; i < 1000; i++)
        {
            Application.DoEvents();
            Form shown = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f != main && f.Visible);
            if (shown is ResultsForm) return (ResultsForm)shown;
            if (shown != null) { shown.Close(); throw new Exception("The compare ended in a dialog: " + shown.Text); }
            Thread.Sleep(10);
        }
        throw new TimeoutException("No results window: " + typeof(MainWindow).GetField("State", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(main) + " " + Get<ToolStripStatusLabel>(main, "statusMainLabel").Text);
    }

    [Fact]
    public void CompareShowsMatchedMissingAndDifferingCalls()
    {
        string cs = DatabaseTests.CreateDatabase();
        using (SqlConnection cn = new SqlConnection(cs))
        {
            cn.Open();
            DatabaseTests.Exec(cn, "INSERT INTO Calls (ParentCallID, PBXID, RecType, CallType, Originator, Dialnumber, CallDate, CallTime, CallDateTime, CallSeconds, Cost) "
                + "VALUES (6, 1, 1, 3, '105', '84953333333', @p0, @p1, @p2, 90, 2)", new DateTime(2026, 12, 1), new DateTime(1899, 12, 30, 14, 0, 0), new DateTime(2026, 12, 1, 14, 0, 0));
        }
        string file = Path.GetTempFileName();
        File.WriteAllText(file, OperatorFile);
        AppState.Instance.CompareProfiles.Add(OperatorProfile());
        // Options saves the configuration on OK: a configuration of the test's own.
        AppState.Properties = "test-" + Guid.NewGuid().ToString("N");
        try
        {
            using (MainWindow main = new MainWindow())
            {
                main.Show();
                // The long-distance and international codes are typed into the profile's editor, opened from Options.
                DialogScript script = new DialogScript()
                    .On<OptionsForm>(f =>
                    {
                        Get<TabControl>(f, "tabOptions").SelectedTab = Get<TabPage>(f, "tabCompareProfiles");
                        Get<BrightIdeasSoftware.ObjectListView>(f, "lvProfiles").SelectedObject = Get<ConfigurationProfile>(f, "Profile").CompareProfiles.Last();
                        Get<ToolStripButton>(f, "tsbEditProfile").PerformClick();
                    })
                    .On<CompareProfileEditor>(f =>
                    {
                        Get<TextBox>(f, "tbLongDistanceCode").Focus();
                        Get<TextBox>(f, "tbLongDistanceCode").Text = "8";
                        Get<TextBox>(f, "tbInternationalCode").Focus();
                        Get<TextBox>(f, "tbInternationalCode").Text = "810";
                        Get<Button>(f, "cmdOK").Focus();
                        Get<Button>(f, "cmdOK").PerformClick();
                    })
                    .On<OptionsForm>(f => Get<Button>(f, "btApply").PerformClick());
                script.Start();
                typeof(MainWindow).GetMethod("ShowConfigurationDialog", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(main, null);
                Assert.Null(script.Error);
                Assert.Equal(3, DatabaseTests.OpenDatabase(main, cs).GetDataView().Count);
                FileFormat format = new FileFormat { Name = "Semicolon separated", FileType = FileFormat.EnumFileFormat.CSV, ColumnDelimiter = ";" };
                Assert.Equal(3, FileTests.Open(main, new CallsImporter { Format = format, SourceType = FileKind.Delimited }, file).Count);
                Get<ToolStripComboBox>(main, "tsComboProfiles").SelectedIndex = AppState.Instance.CompareProfiles.Count - 1;

                // Direction 0: the operator file is the master; D has no database call.
                using (ResultsForm results = Compare(main, 0))
                {
                    DataTable table = Get<DataSet>(results, "_dataSet").Tables["results"];
                    Assert.Equal(3, table.Rows.Count);
                    Assert.Equal(new TimeSpan(0, 0, 3), table.Rows[0]["DateDelta"]);
                    Assert.Equal(TimeSpan.Zero, table.Rows[0]["DurationDelta"]);
                    Assert.Equal(new TimeSpan(0, 0, 10), table.Rows[1]["DurationDelta"]);
                    Assert.Equal("74957654321", table.Rows[1]["SlaveDialnumber"]);
                    Assert.Equal(DBNull.Value, table.Rows[2]["SlaveDate"]);
                    Assert.Equal((int)CompareTable.MarkState.NotFound, table.Rows[2]["SERVICE"]);
                    Assert.Equal(1, Get<DataView>(results, "_NotFoundView").Count);
                    // Find, From top: a number only in the first result row (grid row 1), one only in the last; one in none ends in "Search complete.".
                    Get<ToolStripMenuItem>(results, "mnuFind").PerformClick();
                    frmFind find = Get<frmFind>(results, "frmFind");
                    find.optStartTop.Checked = true;
                    bool complete = false;
                    System.Windows.Forms.Timer watch = new System.Windows.Forms.Timer { Interval = 100 };
                    watch.Tick += delegate { foreach (Form f in Application.OpenForms.Cast<Form>().ToList()) if (f != main && f != results && f != find && f.Visible) { complete = true; f.Close(); } };
                    watch.Start();
                    foreach (string[] hit in new[] { new[] { "1234567", "1" }, new[] { "9999999", "3" }, new[] { "0000000", "3" } })
                    {
                        find.txtFindText.Text = hit[0];
                        find.cmdFind.PerformClick();
                        Assert.Equal(hit[0] == "0000000", complete);
                        Assert.Equal(int.Parse(hit[1]), Get<SourceGrid.DataGrid>(results, "grdCallsCompare").Selection.ActivePosition.Row);
                    }
                    watch.Stop();
                    find.cmdClose.PerformClick();
                }
                // Direction 1: the database is the master; C has no operator call.
                using (ResultsForm results = Compare(main, 1))
                {
                    DataTable table = Get<DataSet>(results, "_dataSet").Tables["results"];
                    Assert.Equal(3, table.Rows.Count);
                    Assert.Equal("74953333333", table.Select("SlaveDate IS NULL").Single()["MasterDialnumber"]);
                    Assert.Equal(new TimeSpan(0, 0, -10), table.Rows[1]["DurationDelta"]);
                }
            }
        }
        finally
        {
            AppState.Instance.CompareProfiles.RemoveAt(AppState.Instance.CompareProfiles.Count - 1);
            File.Delete(file);
            File.Delete(Path.Combine(ConfigurationProfile.DefaultConfigPath, AppState.Properties + ".xml"));
        }
    }

    static int FindRow(SqlConnection cn, int steps, DateTime date, string number, int duration, ref int dateCorrection, out int row, out int misses)
    {
        SqlCommand cmd = new SqlCommand("ab_compare_findrow", cn) { CommandType = CommandType.StoredProcedure };
        cmd.Parameters.AddWithValue("@maxmisscount", steps);
        cmd.Parameters.AddWithValue("@datedeviationstep", 30);
        cmd.Parameters.AddWithValue("@datecorrection", dateCorrection).Direction = ParameterDirection.InputOutput;
        cmd.Parameters.AddWithValue("@durationcorrection", 0).Direction = ParameterDirection.InputOutput;
        cmd.Parameters.AddWithValue("@mindatedeviation", 5);
        cmd.Parameters.AddWithValue("@mindurationdeviation", 2);
        cmd.Parameters.AddWithValue("@durationdeviationstep", 10);
        cmd.Parameters.AddWithValue("@ignorefound", true);
        cmd.Parameters.AddWithValue("@calldate", date);
        cmd.Parameters.AddWithValue("@dialnumber", number);
        cmd.Parameters.AddWithValue("@duration", duration);
        cmd.Parameters.Add("@rownumber", SqlDbType.Int).Direction = ParameterDirection.Output;
        cmd.Parameters.Add("@misscount", SqlDbType.Int).Direction = ParameterDirection.Output;
        cmd.Parameters.Add("@ret", SqlDbType.Int).Direction = ParameterDirection.ReturnValue;
        cmd.ExecuteNonQuery();
        dateCorrection = (int)cmd.Parameters["@datecorrection"].Value;
        row = cmd.Parameters["@rownumber"].Value as int? ?? 0;
        misses = (int)cmd.Parameters["@misscount"].Value;
        return (int)cmd.Parameters["@ret"].Value;
    }

    [Fact]
    public void FindRowWidensTheTolerancesStepByStepAndTakesEachRowOnce()
    {
        using (SqlConnection cn = new SqlConnection(DatabaseTests.CreateDatabase()))
        {
            cn.Open();
            new SqlCommand("CREATE TABLE #tmpCompare (CallDate datetime NULL, Dialnumber varchar(200) NULL, Duration int NULL, ID int NULL, IsFound bit NULL) "
                + "INSERT INTO #tmpCompare VALUES ('20261201 10:00:40', '74951234567', 60, 2, 0) "
                + "INSERT INTO #tmpCompare VALUES ('20261201 10:00:00', '74951234567', 60, 5, 0)", cn).ExecuteNonQuery();
            DateTime ten = new DateTime(2026, 12, 1, 10, 0, 0);
            int correction = 0, row, misses;
            // Exact call: found at once; its position in ID order is 2; the correction found is 0.
            Assert.Equal(1, FindRow(cn, 3, ten, "74951234567", 60, ref correction, out row, out misses));
            Assert.Equal(2, row);
            Assert.Equal(0, misses);
            // The same call again: row 5 is taken, row 2 (40 s off) is reached on the third try (5, 35, 65 s)...
            Assert.Equal(1, FindRow(cn, 3, ten, "74951234567", 60, ref correction, out row, out misses));
            Assert.Equal(1, row);
            Assert.Equal(2, misses);
            Assert.Equal(40, correction);
            // ...and nothing is left.
            correction = 0;
            Assert.Equal(0, FindRow(cn, 3, ten, "74951234567", 60, ref correction, out row, out misses));
            // Both rows 20 s off fit at the second try (35 s): "several", the lower ID taken.
            new SqlCommand("UPDATE #tmpCompare SET IsFound = 0", cn).ExecuteNonQuery();
            Assert.Equal(2, FindRow(cn, 3, ten.AddSeconds(20), "74951234567", 60, ref correction, out row, out misses));
            Assert.Equal(1, row);
            Assert.Equal(1, misses);
            // Two tries (5, 35 s) do not reach a row 40 s off; another number never matches.
            correction = 0;
            Assert.Equal(0, FindRow(cn, 2, ten.AddSeconds(-40), "74951234567", 60, ref correction, out row, out misses));
            Assert.Equal(2, misses);
            Assert.Equal(0, FindRow(cn, 3, ten, "74950000000", 60, ref correction, out row, out misses));
        }
    }
}

// The results window on a comparison made by CompareTable (one matched call, one not found): save and reopen it
// through its toolbar and the main menu, and export it.
public class ResultsTests
{
    static DataSet Comparison(CompareProfile master, CompareProfile slave)
    {
        DataTable side = new DataTable("master");
        side.Columns.Add("_CallDateTime", typeof(DateTime));
        side.Columns.Add("_CallDuration", typeof(int));
        side.Columns.Add("_Dialnumber");
        side.Columns.Add("_OriginalDialnumber");
        side.Columns.Add("_Cost", typeof(decimal));
        DataTable other = side.Clone();
        other.TableName = "slave";
        side.Rows.Add(new DateTime(2026, 12, 1, 10, 0, 3), 60, "74951234567", "4951234567", 0m);
        side.Rows.Add(new DateTime(2026, 12, 1, 15, 0, 0), 30, "74959999999", "4959999999", 0m);
        other.Rows.Add(new DateTime(2026, 12, 1, 10, 0, 0), 60, "74951234567", "84951234567", 1.5m);
        other.Rows.Add(new DateTime(2026, 12, 1, 15, 2, 0), 30, "74959999999", "84959999999", 0.5m);
        CompareTable compare = new CompareTable();
        compare.SetMasterProfile(master);
        compare.SetSlaveProfile(slave);
        compare.BuildColumns();
        compare.AddComparisonRow(side.Rows[0], other.Rows[0], 1, 0);
        compare.AddComparisonRow(side.Rows[1], other.NewRow(), 0, 0);
        DataSet data = new DataSet("CompareResults");
        data.Tables.Add(compare.GetTable());
        data.Tables[0].TableName = "results";
        data.Tables.Add(side);
        data.Tables.Add(other);
        return data;
    }

    static T Get<T>(object owner, string name)
    {
        return DatabaseTests.Get<T>(owner, name);
    }

    [Fact]
    public void SavedComparisonReopensFromTheMainMenuWithBothProfiles()
    {
        string file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".xml");
        ResultsForm reopened = null;
        try
        {
            using (MainWindow main = new MainWindow())
            using (ResultsForm results = new ResultsForm(Comparison(new CompareProfile { Name = "Operator", StepsCount = 3 }, new CompareProfile { Name = "Obneren" }), new CompareProfile { Name = "Operator", StepsCount = 3 }, new CompareProfile { Name = "Obneren" }))
            {
                main.Show();
                results.Show();
                DialogScript script = new DialogScript().OnFileDialog(file);
                script.Start();
                Get<ToolStripButton>(results, "tsbSave").PerformClick();
                Assert.Null(script.Error);
                Assert.True(File.Exists(file));

                script = new DialogScript().OnFileDialog(file);
                script.Start();
                Get<ToolStripMenuItem>(main, "mmActionOpenSaved").PerformClick();
                Assert.Null(script.Error);
                reopened = Application.OpenForms.OfType<ResultsForm>().Single(f => f != results);
                DataTable table = Get<DataSet>(reopened, "_dataSet").Tables["results"];
                Assert.Equal(2, table.Rows.Count);
                Assert.Equal(new TimeSpan(0, 0, 3), table.Rows[0]["DateDelta"]);
                Assert.Equal(DBNull.Value, table.Rows[1]["SlaveDate"]);
                Assert.Equal(3, Get<CompareProfile>(reopened, "_masterProfile").StepsCount);
                Assert.Equal("Obneren", Get<CompareProfile>(reopened, "_slaveProfile").Name);
            }
        }
        finally
        {
            if (reopened != null) reopened.Dispose();
            File.Delete(file);
        }
    }

    [Fact]
    public void ManualMatchAndMarkAsFoundChangeTheResultRows()
    {
        using (ResultsForm results = new ResultsForm(Comparison(new CompareProfile { Name = "Operator" }, new CompareProfile { Name = "Obneren" }), new CompareProfile { Name = "Operator" }, new CompareProfile { Name = "Obneren" }))
        {
            results.Show();
            SourceGrid.DataGrid grid = Get<SourceGrid.DataGrid>(results, "grdCallsCompare");
            DataTable table = Get<DataSet>(results, "_dataSet").Tables["results"];
            // The call not found (grid row 2): CallMatchDialog offers the database call 2 minutes later; the user takes it.
            grid.Selection.Focus(new SourceGrid.Position(2, 1), true);
            DialogScript script = new DialogScript().On<CallMatchDialog>(d =>
            {
                Assert.Equal(1, d.callsTable.GetDataView().Count);
                d.callsTable.CallsGrid.Rows[0].Selected = true;
                d.DialogResult = DialogResult.OK;
            });
            script.Start();
            Get<ToolStripMenuItem>(results, "tsmFindMatched").PerformClick();
            Assert.Null(script.Error);
            Assert.Equal(new DateTime(2026, 12, 1, 15, 2, 0), table.Rows[1]["SlaveDate"]);
            Assert.Equal(new TimeSpan(0, -2, 0), table.Rows[1]["DateDelta"]);
            Assert.Equal((int)CompareTable.MarkState.Marked, table.Rows[1]["SERVICE"]);
            // A dial number of five characters or fewer leaves nothing to match on: every call in the time window is offered.
            table.Rows[1]["MasterDialnumber"] = "999";
            script = new DialogScript().On<CallMatchDialog>(d =>
            {
                Assert.Equal(1, d.callsTable.GetDataView().Count);
                d.DialogResult = DialogResult.Cancel;
            });
            script.Start();
            Get<ToolStripMenuItem>(results, "tsmFindMatched").PerformClick();
            Assert.Null(script.Error);
            // Mark as found on the first row.
            grid.Selection.Focus(new SourceGrid.Position(1, 1), true);
            Get<ToolStripMenuItem>(results, "tsMenuMarkAsFound").PerformClick();
            Assert.Equal((int)CompareTable.MarkState.Marked, table.Rows[0]["SERVICE"]);
        }
    }

    [Fact]
    public void ResultsExportToHtmlAndSpreadsheetML()
    {
        string html = Path.GetTempFileName(), xml = Path.GetTempFileName();
        try
        {
            DataSet data = Comparison(new CompareProfile { Name = "Operator" }, new CompareProfile { Name = "Obneren" });
            // A call at midnight: its SpreadsheetML DateTime takes the T separator too.
            data.Tables["results"].Rows[0]["MasterDate"] = new DateTime(2026, 12, 1);
            using (ResultsForm results = new ResultsForm(data, new CompareProfile { Name = "Operator" }, new CompareProfile { Name = "Obneren" }))
            {
                results.Show();
                results.ExportFile(html, 1);
                results.ExportFile(xml, 2);
                Assert.Contains("74959999999", File.ReadAllText(html));
                string sheet = File.ReadAllText(xml);
                Assert.Contains("urn:schemas-microsoft-com:office:spreadsheet", sheet);
                Assert.Contains("74959999999", sheet);
                Assert.Contains(">2026-12-01T00:00:00<", sheet);
                Assert.EndsWith("</Workbook>\n", sheet);
                Assert.False(Get<ToolStripProgressBar>(results, "statusProgressBar").Visible);
                // An export into a folder that does not exist shows its error: the timer counts each dialog and closes it.
                int errorsShown = 0;
                System.Windows.Forms.Timer watch = new System.Windows.Forms.Timer { Interval = 100 };
                watch.Tick += delegate
                {
                    foreach (Form f in Application.OpenForms.Cast<Form>().ToList())
                        if (f != results && f.Visible) { errorsShown++; f.Close(); }
                };
                watch.Start();
                string missing = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"), "results");
                results.ExportFile(missing + ".html", 1);
                results.ExportFile(missing + ".xml", 2);
                watch.Stop();
                Assert.Equal(2, errorsShown);
            }
        }
        finally
        {
            File.Delete(html);
            File.Delete(xml);
        }
    }
}
