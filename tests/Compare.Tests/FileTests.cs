using System;
using System.Data;
using System.IO;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using Timer = System.Windows.Forms.Timer;
using Model.FixedText;
using Xunit;

// Opening operator files (011, job 2): the importer set up as MainWindow.ProviderOpen_Click sets it up for the
// chosen format, run by MainWindow's own load worker into the operator grid.
public class FileTests
{
    internal static DataView Open(MainWindow main, CallsImporter importer, params string[] files)
    {
        Type arguments = typeof(MainWindow).GetNestedType("LoadArguments", BindingFlags.NonPublic);
        object load = Activator.CreateInstance(arguments, BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic, null,
            new object[] { files, importer, typeof(MainWindow).GetField("State", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(main) }, null);
        MethodInfo worker = typeof(MainWindow).GetMethod("openallfiles", BindingFlags.Instance | BindingFlags.NonPublic);
        Thread thread = new Thread(() => worker.Invoke(main, new[] { load }));
        thread.Start();
        while (thread.IsAlive) { Application.DoEvents(); Thread.Sleep(10); }
        Application.DoEvents();
        return main.providerCallsTable.GetDataView();
    }

    static string TempFile(string text)
    {
        string path = Path.GetTempFileName();
        File.WriteAllText(path, text);
        return path;
    }

    [Fact]
    public void SemicolonFileLoadsIntoTheOperatorGrid()
    {
        string path = TempFile("Number;Date;Seconds\r\n4951234567;2026-12-01 10:00:00;60\r\n4957654321;2026-12-01 11:30:00;125\r\n");
        try
        {
            FileFormat format = new FileFormat { Name = "Semicolon separated", FileType = FileFormat.EnumFileFormat.CSV, ColumnDelimiter = ";" };
            using (MainWindow main = new MainWindow())
            {
                main.Show();
                DataView view = Open(main, new CallsImporter { Format = format, SourceType = FileKind.Delimited }, path);
                Assert.Equal(2, view.Count);
                Assert.Equal("4957654321", view[1]["Number"]);
                Assert.Equal("125", view[1]["Seconds"]);
                Assert.True(main.providerCallsTable.Visible);

                typeof(MainWindow).GetMethod("ProviderClose_Click", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(main, new object[] { null, EventArgs.Empty });
                Assert.False(main.providerCallsTable.Visible);
            }
        }
        finally
        {
            File.Delete(path);
        }
    }

    [Fact]
    public void CustomFilterOnADateColumnComparesDates()
    {
        DataTable calls = new DataTable("calls");
        calls.Columns.Add("Number");
        calls.Columns.Add("CallDateTime", typeof(DateTime));
        calls.Rows.Add("4951234567", new DateTime(2026, 12, 1, 10, 0, 0));
        calls.Rows.Add("4957654321", new DateTime(2026, 12, 2, 9, 0, 0));
        calls.Rows.Add("4950000001", new DateTime(2026, 12, 3, 8, 0, 0));
        using (Form host = new Form())
        {
            CallsTableControl grid = new CallsTableControl { Dock = DockStyle.Fill };
            host.Controls.Add(grid);
            host.Show();
            grid.BindData(calls.DefaultView);
            // The filter dialog offers a date for a DateTime column; "CallDateTime > 2 Dec 2026" is added with AND.
            DialogScript script = new DialogScript().On<FilterDialog>(f =>
            {
                Get<ListBox>(f, "lbField").SelectedIndex = 1;
                Assert.True(Get<DateTimePicker>(f, "dtPicker").Visible);
                Get<ListBox>(f, "lbOperators").SelectedItem = ">=";
                Get<DateTimePicker>(f, "dtPicker").Value = new DateTime(2026, 12, 2);
                Get<Button>(f, "btAnd").PerformClick();
                Get<Button>(f, "btOk").PerformClick();
            });
            // A filter the view refuses is reported through ErrorLogger's dialog: the timer notes it and closes it.
            bool errorShown = false;
            Timer watch = new Timer { Interval = 100 };
            watch.Tick += delegate
            {
                foreach (Form f in System.Linq.Enumerable.ToList(System.Linq.Enumerable.Cast<Form>(Application.OpenForms)))
                    if (f != host && !(f is FilterDialog) && f.Visible) { errorShown = true; f.Close(); }
            };
            watch.Start();
            script.Start();
            grid.TriggerCustomFilter();
            watch.Stop();
            Assert.Null(script.Error);
            Assert.False(errorShown);
            Assert.Equal(2, grid.GetDataView().Count);
            Assert.Equal("4957654321", grid.GetDataView()[0]["Number"]);
            // Filter by sample with no cell selected has nothing to filter on and leaves the filter as it is.
            grid.CallsGrid.ClearSelection();
            Get<ToolStripMenuItem>(grid, "mnuFilterBySample").PerformClick();
            Assert.Equal(2, grid.GetDataView().Count);
            // The sample filter triggered with exclude leaves the rows without the selected value.
            grid.CallsGrid.Rows[0].Cells[0].Selected = true;
            grid.TriggerSampleFilter(true);
            Assert.Equal(1, grid.GetDataView().Count);
            Assert.Equal("4950000001", grid.GetDataView()[0]["Number"]);
        }
    }

    [Fact]
    public void FindFromTopReachesTheFirstRowTheLastRowAndTheLastColumn()
    {
        DataTable calls = new DataTable("calls");
        calls.Columns.Add("Number");
        calls.Columns.Add("Seconds");
        calls.Rows.Add("4951111111", "60");
        calls.Rows.Add("4952222222", "75");
        calls.Rows.Add("4953333333", "90");
        using (Form host = new Form())
        {
            CallsTableControl grid = new CallsTableControl { Dock = DockStyle.Fill };
            host.Controls.Add(grid);
            host.Show();
            grid.BindData(calls.DefaultView);
            Get<ToolStripMenuItem>(grid, "mnuFind").PerformClick();
            frmFind find = Get<frmFind>(grid, "findForm");
            find.optStartTop.Checked = true;
            // A search that finds nothing ends in the "search complete" dialog: the timer notes it and closes it.
            bool notFound = false;
            Timer watch = new Timer { Interval = 100 };
            watch.Tick += delegate
            {
                foreach (Form f in System.Linq.Enumerable.ToList(System.Linq.Enumerable.Cast<Form>(Application.OpenForms)))
                    if (f != host && f != find && f.Visible) { notFound = true; f.Close(); }
            };
            watch.Start();
            try
            {
                foreach (string[] hit in new[] { new[] { "4951111111", "0", "0" }, new[] { "4953333333", "2", "0" }, new[] { "75", "1", "1" } })
                {
                    find.txtFindText.Text = hit[0];
                    find.cmdFind.PerformClick();
                    Assert.False(notFound, hit[0]);
                    Assert.Equal(hit[1] + "," + hit[2], grid.CallsGrid.CurrentCell.RowIndex + "," + grid.CallsGrid.CurrentCell.ColumnIndex);
                }
                // From the current row with no cell selected, the search starts at the top.
                grid.CallsGrid.ClearSelection();
                find.optStartCurrent.Checked = true;
                find.txtFindText.Text = "4951111111";
                find.cmdFind.PerformClick();
                Assert.False(notFound);
                Assert.Equal(0, grid.CallsGrid.CurrentCell.RowIndex);
            }
            finally
            {
                watch.Stop();
                find.cmdClose.PerformClick();
            }
        }
    }

    static T Get<T>(object owner, string name)
    {
        return (T)owner.GetType().GetField(name, BindingFlags.Instance | BindingFlags.NonPublic).GetValue(owner);
    }

    [Fact]
    public void FixedWidthRowsThatDoNotFitAreDropped()
    {
        // Positions count from 1, as the format editor's ruler shows them; the last line is too short for Seconds.
        string path = TempFile("4951234567 20261201100000 0060\r\n4957654321 20261201113000 0125\r\n4950000000 20261201\r\n");
        try
        {
            FileFormat format = new FileFormat { Name = "Operator text", FileType = FileFormat.EnumFileFormat.Custom };
            format.Fields.Add(new Model.FixedText.Field { Name = "Number", StartPos = 1, Length = 10 });
            format.Fields.Add(new Model.FixedText.Field { Name = "Date", StartPos = 12, Length = 14 });
            format.Fields.Add(new Model.FixedText.Field { Name = "Seconds", StartPos = 27, Length = 4 });
            CallsImporter importer = new CallsImporter { Format = format, SourceType = FileKind.FixedWidth };
            importer.ResetCallsTable();
            using (MainWindow main = new MainWindow())
            {
                main.Show();
                DataView view = Open(main, importer, path);
                Assert.Equal(2, view.Count);
                Assert.Equal("20261201113000", view[1]["Date"]);
                Assert.Equal("0125", view[1]["Seconds"]);
            }
        }
        finally
        {
            File.Delete(path);
        }
    }
}
