/*
 * Modal picker that shows a calls table and reports the user's choice through DialogResult:
 * double-clicking the grid with a cell selected closes it with OK, and the toolbar cancel button
 * closes it with Cancel.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using System.Data;

public sealed class CallMatchDialog : Form
{
    public CallMatchDialog()
    {
        InitializeComponent();
    }

    #region Event Handlers

    private void UpdateStatus(Object sender, EventArgs e)
    {
        try
        {
            // Shows the row count of the table's current data view; any exception from the lookup
            // or the formatting is swallowed, so the label keeps its previous text.
            tslStatus.Text = string.Format(StringResources.RowsFiltered(), callsTable.GetDataView().Count);
        }
        catch
        { }
    }

    private void CallMatchDialog_Load(Object sender, EventArgs e)
    {
        callsTable.CallsGrid.DoubleClick += (object gridSender, EventArgs gridArgs) =>
        {
            // A double-click on empty grid space, with no selected cell, leaves the dialog open.
            if (callsTable.CallsGrid.SelectedCells.Count > 0)
            {
                base.DialogResult = DialogResult.OK;
                base.Close();
            }
        };
    }

    private void CallsTable_Load(Object sender, EventArgs e)
    {
    }

    private void tsbCancel_Click(Object sender, EventArgs e)
    {
        base.DialogResult = DialogResult.Cancel;
        base.Close();
    }
    #endregion

    private void InitializeComponent()
    {
        ComponentResourceManager resources = new ComponentResourceManager(typeof(CallMatchDialog));
        this.ssMain = new StatusStrip();
        this.tslStatus = new ToolStripStatusLabel();
        this.tsMain = new ToolStrip();
        this.rowToFindLabel = new ToolStripLabel();
        this.tsbCancel = new ToolStripButton();
        this.callsTable = new CallsTableControl();
        this.ssMain.SuspendLayout();
        this.tsMain.SuspendLayout();
        base.SuspendLayout();
        resources.ApplyResources(this.ssMain, "ssMain");
        this.ssMain.Items.AddRange(new ToolStripItem[] { this.tslStatus });
        this.ssMain.Name = "ssMain";
        this.ssMain.RenderMode = ToolStripRenderMode.ManagerRenderMode;
        resources.ApplyResources(this.tslStatus, "tslStatus");
        this.tslStatus.Name = "tslStatus";
        this.tslStatus.Spring = true;
        resources.ApplyResources(this.tsMain, "tsMain");
        this.tsMain.Items.AddRange(new ToolStripItem[] { this.rowToFindLabel,
            this.tsbCancel});
        this.tsMain.Name = "tsMain";
        resources.ApplyResources(this.rowToFindLabel, "tslRowToFind");
        this.rowToFindLabel.Name = "tslRowToFind";
        resources.ApplyResources(this.tsbCancel, "tsbCancel");
        this.tsbCancel.Alignment = ToolStripItemAlignment.Right;
        this.tsbCancel.DisplayStyle = ToolStripItemDisplayStyle.Image;
        this.tsbCancel.Image = Icons.CloseIcon();
        this.tsbCancel.Name = "tsbCancel";
        this.tsbCancel.Click += new EventHandler(this.tsbCancel_Click);
        resources.ApplyResources(this.callsTable, "CallsTable");
        this.callsTable.SetFilterDescription("");
        this.callsTable.BindData(null);
        this.callsTable.Name = "CallsTable";
        this.callsTable.Load += new EventHandler(this.CallsTable_Load);
        resources.ApplyResources(this, "$this");
        base.AutoScaleMode = AutoScaleMode.Font;
        base.Controls.Add(this.callsTable);
        base.Controls.Add(this.ssMain);
        base.Controls.Add(this.tsMain);
        this.MaximizeBox = false;
        this.MinimizeBox = false;
        base.Name = "frmChooseMatch";
        base.Load += new EventHandler(this.CallMatchDialog_Load);
        this.ssMain.ResumeLayout(false);
        this.ssMain.PerformLayout();
        this.tsMain.ResumeLayout(false);
        this.tsMain.PerformLayout();
        base.ResumeLayout(false);
        base.PerformLayout();
    }

    private ToolStripStatusLabel tslStatus;
    internal CallsTableControl callsTable;

    internal ToolStripLabel rowToFindLabel;
    private ToolStripButton tsbCancel;
    private StatusStrip ssMain;

    private ToolStrip tsMain;

}
