using System.Windows.Forms;

/// <summary>
/// The prepared tables of a compare side by side: the master table and the slave table, each with its
/// profile name above it.
/// </summary>
public sealed class ComparisonReportForm : Form
{
    internal CallsTableControl grdCallTimers;
    internal CallsTableControl grdCallsCompareSlave;
    internal TextBox txtCallTimersName;
    internal TextBox txtCallsCompareSlave;

    public ComparisonReportForm()
    {
        InitializeComponent();
    }

    private void InitializeComponent()
    {
        SplitContainer split = new SplitContainer { Dock = DockStyle.Fill, Orientation = Orientation.Vertical };
        grdCallTimers = new CallsTableControl { Dock = DockStyle.Fill, Name = "grdCallTimers" };
        grdCallsCompareSlave = new CallsTableControl { Dock = DockStyle.Fill, Name = "grdCallsCompareSlave" };
        txtCallTimersName = new TextBox { Dock = DockStyle.Top, ReadOnly = true, Name = "txtCallTimersName" };
        txtCallsCompareSlave = new TextBox { Dock = DockStyle.Top, ReadOnly = true, Name = "txtCallsCompareSlave" };
        split.Panel1.Controls.Add(grdCallTimers);
        split.Panel1.Controls.Add(txtCallTimersName);
        split.Panel2.Controls.Add(grdCallsCompareSlave);
        split.Panel2.Controls.Add(txtCallsCompareSlave);
        Controls.Add(split);
        Text = "Prepared tables";
        ClientSize = new System.Drawing.Size(900, 500);
        Name = "ComparisonReportForm";
    }
}
