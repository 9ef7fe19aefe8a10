using System;
using System.Data;
using System.Data.SqlClient;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using Xunit;

// Opening the Obneren calls (011, job 1) through the Obneren open command, its dialogs and MainWindow's own worker, against
// the SQL Server stand-in (127.0.0.1,1433, or the server in COMPARE_SQL) holding the Obneren schema's steps.
public class DatabaseTests
{
    static readonly string Server = Environment.GetEnvironmentVariable("COMPARE_SQL") ?? "127.0.0.1,1433";

    internal static void Exec(SqlConnection cn, string sql, params object[] values)
    {
        using (SqlCommand cmd = new SqlCommand(sql, cn))
        {
            for (int i = 0; i < values.Length; i++) cmd.Parameters.AddWithValue("@p" + i, values[i]);
            cmd.ExecuteNonQuery();
        }
    }

    internal static string CreateDatabase()
    {
        string name = "CompareCalls" + Guid.NewGuid().ToString("N").Substring(0, 8);
        using (SqlConnection cn = new SqlConnection("Data Source=" + Server + ";Initial Catalog=master;User ID=sa;Password=StandIn#2026"))
        {
            cn.Open();
            Exec(cn, "CREATE DATABASE " + name);
        }
        string cs = "Data Source=" + Server + ";Initial Catalog=" + name + ";User ID=sa;Password=StandIn#2026";
        using (SqlConnection cn = new SqlConnection(cs))
        {
            cn.Open();
            // The schema steps, applied by the upgrade (013) itself.
            var dbu = new tsDBUpgrade.ObnerenDbUpdate();
            dbu.InitCN(cn);
            foreach (string step in dbu.GetPendingSteps())
                dbu.ApplyStep(step);
            Exec(cn, "INSERT INTO Nodes (Name) VALUES (@p0)", "Office");
            Exec(cn, "INSERT INTO PBX (NodeID, Name, RegionalCode, CountryCode, LongDistanceCode, InternationalCode) VALUES (1, @p0, @p1, @p2, @p3, @p4)", "Main PBX", "495", "7", "8", "10");
            string insert = "INSERT INTO Calls (ParentCallID, PBXID, RecType, CallType, Originator, Dialnumber, CallDate, CallTime, CallDateTime, CallSeconds, Cost) VALUES (@p0, @p1, 1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9)";
            DateTime day = new DateTime(2026, 12, 1);
            Exec(cn, insert, 1, 1, 3, "101", "84951234567", day, new DateTime(1899, 12, 30, 10, 0, 0), day.AddHours(10), 60, 1.5m);
            Exec(cn, insert, 2, 1, 4, "102", "84957654321", day, new DateTime(1899, 12, 30, 11, 30, 0), day.AddHours(11.5), 125, 3m);
            Exec(cn, insert, 3, 1, 2, "103", "84950000000", day, new DateTime(1899, 12, 30, 12, 0, 0), day.AddHours(12), 30, 0m);
            Exec(cn, insert, 4, 2, 3, "201", "84951111111", day, new DateTime(1899, 12, 30, 13, 0, 0), day.AddHours(13), 40, 1m);
            Exec(cn, insert, 5, 1, 3, "104", "84952222222", day.AddDays(5), new DateTime(1899, 12, 30, 9, 0, 0), day.AddDays(5).AddHours(9), 50, 1m);
        }
        return cs;
    }

    /// <summary>
    /// The Obneren open command as the user runs it: 008's connection dialog (pre-filled from the last connection
    /// string), 009's PBX picker with 011's date/direction/filter panel in it (PBX 1, 1-2 Dec 2026, outgoing, no
    /// filter), then MainWindow's worker fills the left grid. Returns the grid.
    /// </summary>
    internal static CallsTableControl OpenDatabase(MainWindow main, string cs)
    {
        AppState.Instance.LastConnectionString = cs;
        DialogScript script = new DialogScript()
            .On<QuataRo.Dialogs.SQLConnect.SQLConnectDialog>(d => d.AcceptButton.PerformClick())
            .On<QuataRo.Dialogs.Obneren.frmSelectActivePBX>(d =>
            {
                Assert.True(Get<Panel>(main, "pnlObnerenOpen").Visible);
                Get<DateTimePicker>(main, "dtaFromDate").Value = new DateTime(2026, 12, 1);
                Get<DateTimePicker>(main, "dtaToDate").Value = new DateTime(2026, 12, 2);
                Get<DateTimePicker>(main, "dtaFromDate").Checked = true;
                Get<DateTimePicker>(main, "dtaToDate").Checked = true;
                foreach (BrightIdeasSoftware.OLVListItem item in d.lstEquipment.Items)
                {
                    PBXNodePresenter node = (PBXNodePresenter)item.RowObject;
                    if (node.NodeType == PBXNodePresenter.NodeKind.PBX && node.ID == 1) { d.lstEquipment.CheckObject(node); d.lstEquipment.SelectObject(node); }
                }
                d.cmdOK.PerformClick();
            });
        script.Start();
        Get<ToolStripMenuItem>(main, "mmObnerenOpen").PerformClick();
        // The load runs on MainWindow's worker; the grid shows once it is bound. An error ends in ErrorLogger's dialog.
        CallsTableControl grid = Get<CallsTableControl>(main, "CallsTableTs");
        for (int i = 0; i < 1000 && script.Error == null && !grid.Visible; i++) { Application.DoEvents(); Thread.Sleep(10); }
        foreach (Form f in System.Linq.Enumerable.ToList(System.Linq.Enumerable.Cast<Form>(Application.OpenForms)))
            if (f != main && f.Visible) { f.Close(); throw new Exception("The open ended in a dialog: " + f.Text); }
        Assert.Null(script.Error);
        return grid;
    }

    internal static T Get<T>(object owner, string name)
    {
        return (T)owner.GetType().GetField(name, BindingFlags.Instance | BindingFlags.NonPublic).GetValue(owner);
    }

    [Fact]
    public void OutgoingCallsOfTheChosenPbxAndPeriodFillTheLeftGrid()
    {
        string cs = CreateDatabase();
        using (MainWindow main = new MainWindow())
        {
            main.Show();
            CallsTableControl grid = OpenDatabase(main, cs);
            DataView view = grid.GetDataView();
            Assert.NotNull(view);
            Assert.Equal(2, view.Count);
            Assert.Equal("84951234567", view[0]["NumberB"]);
            Assert.Equal(125, Convert.ToInt32(view[1]["CallDuration"]));
            Assert.Equal("Number B", grid.CallsGrid.Columns["NumberB"].HeaderText);
            Assert.True(grid.Visible);
            Assert.Equal("7", AppState.LastPBX.GetCountryCode());
        }
    }
}
