/*
 * Shows the rows of a DataSet's "results" table in a SourceGrid, coloured by each row's SERVICE
 * value, with the "slave" table sorted by call time in a second grid below a splitter. The
 * constructor builds three live views of the results: all rows, rows with a SlaveDate and rows
 * without one. The View menus reload the main grid from one of these views through LoadGrid, which
 * also rebuilds the headers, the colours and the status-line totals. Users can search cells, copy
 * selections, save the whole DataSet with both compare profiles as XML, export the grid, and pair
 * a results row with a slave call picked from a filtered list, which writes the slave values back
 * into that row. The splitter layout is read from the shared AppState when the form opens and
 * written back when it closes.
 */
using System;
using System.IO;
using System.Data;
using System.Drawing;
using System.Xml.Serialization;
using System.Windows.Forms;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.ComponentModel;

using SourceGrid;
using SourceGrid.Cells.Editors;
using SourceGrid.Cells;
using DevAge.ComponentModel;

public sealed class ResultsForm : Form
{
	System.ComponentModel.IContainer _components;
	System.Windows.Forms.StatusStrip statusBar;
	System.Windows.Forms.ContextMenuStrip contextGridMenu;
	System.Windows.Forms.ToolStripMenuItem tsMenuShowAll;
	System.Windows.Forms.ToolStripMenuItem tsMenuShowNotFound;
	System.Windows.Forms.ToolStripMenuItem tsMenuShowFound;
	System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
	System.Windows.Forms.ToolStripMenuItem tsMenuFind;
	System.Windows.Forms.ToolStripSeparator toolStripSeparator2;
	System.Windows.Forms.ToolStripMenuItem tsMenuMarkAsFound;
	System.Windows.Forms.ToolStripMenuItem tsMenuCopy;
	System.Windows.Forms.ToolStripProgressBar statusProgressBar;
	SourceGrid.DataGrid grdCallsCompare;
	System.Windows.Forms.ToolStripSeparator toolStripSeparator4;
	System.Windows.Forms.SplitContainer splitterMain;
	SourceGrid.DataGrid grdSummary;
	System.Windows.Forms.ToolStripMenuItem tsMenuInsertToObnerenAll;
	System.Windows.Forms.ToolStrip tsMain;
	System.Windows.Forms.ToolStripMenuItem tsbExport;
	System.Windows.Forms.ToolStripMenuItem mnuFind;
	System.Windows.Forms.ToolStripMenuItem mmOptionsCopy;
	System.Windows.Forms.ToolStripSeparator toolStripSeparator5;
	System.Windows.Forms.ToolStripDropDownButton tsbView;
	System.Windows.Forms.ToolStripMenuItem mmViewShowAll;
	System.Windows.Forms.ToolStripMenuItem mmViewShowNotFound;
	System.Windows.Forms.ToolStripMenuItem mmViewShowFound;
	System.Windows.Forms.ToolStripSeparator toolStripSeparator7;
	System.Windows.Forms.ToolStripMenuItem mmViewShowFullNumber;
	System.Windows.Forms.ToolStripSeparator toolStripSeparator6;
	System.Windows.Forms.ToolStripMenuItem tsbShowTotals;
	System.Windows.Forms.ToolStripSeparator toolStripSeparator3;
	System.Windows.Forms.ToolStripMenuItem mnuExit;
	System.Windows.Forms.ToolStripContainer tsContainerResults;
	/// <summary>
	/// Receives this form and a registry key path in InitializeComponents.
	/// </summary>
	RegistryWindowState windowGeometryMainForm;
	System.Windows.Forms.ToolStripButton tsmShowPrepared;
	System.Windows.Forms.ToolStripStatusLabel tslStatus;
	System.Windows.Forms.ToolStripButton tsbSave;
	System.Windows.Forms.ToolStripMenuItem tsmFindMatched;
	/// <summary>
	/// Holds the "results", "slave" and "master" tables this form reads; it is also what Save
	/// writes out, so values changed through the grid's rows end up in the saved file.
	/// </summary>
	DataSet _dataSet;
	DataTable _primaryTable;
	CompareProfile _masterProfile;
	CompareProfile _slaveProfile;
	/// <summary>
	/// All results rows, unfiltered; its Count is the total shown in the status line, whichever
	/// view is loaded.
	/// </summary>
	DataView _primaryView;
	/// <summary>
	/// Results rows that have a SlaveDate; a DataView re-applies its filter as rows change, so a
	/// row paired in tsmFindMatched moves here from _NotFoundView without rebuilding the views.
	/// </summary>
	DataView _FoundView;
	DataView _NotFoundView;
	/// <summary>
	/// Slave table in _CallDateTime order, bound to the lower grid.
	/// </summary>
	DataView _SummaryView;
	/// <summary>
	/// Read-only SourceGrid wrappers of the three result views; LoadGrid takes one of them as the
	/// main grid's source.
	/// </summary>
	BoundDataView _extViewAll;
	BoundDataView _extViewFound;
	BoundDataView _extViewNotFound;
	/// <summary>
	/// Row colour conditions keyed on SERVICE; LoadGrid adds all five to every data column, and
	/// since each tests a different value, at most one applies to a row.
	/// </summary>
	SourceGrid.Conditions.ConditionView bc_fontir;
	SourceGrid.Conditions.ConditionView bc_calldt;
	SourceGrid.Conditions.ConditionView bc_dialnr;
	SourceGrid.Conditions.ConditionView bc_duratsec;
	SourceGrid.Conditions.ConditionView bc_cost;
	/// <summary>
	/// Find window, created on first use by mnuFind_Click and reset to null by cmdClose_Click so
	/// that the next Find builds a fresh one.
	/// </summary>
	frmFind frmFind;
	
	/// <summary>
	/// Takes the shared DataSet, which must contain "results" and "slave" tables ("master" as well
	/// for the prepared report), and the two profiles that Save embeds in the file.
	/// </summary>
	public ResultsForm(DataSet dataSet, CompareProfile masterProfile, CompareProfile slaveProfile)
	{
		_dataSet = dataSet;
		_primaryTable = dataSet.Tables["results"];
		_masterProfile = masterProfile;
		_slaveProfile = slaveProfile;
		InitializeComponents();
		// One colour per SERVICE state, applied to every data column by LoadGrid. SERVICE holds
		// CompareTable.MarkState (0 found, 1 not found, 2 more than one, 3 marked, 4 inserted).
		bc_fontir = new SourceGrid.Conditions.ConditionView(Color.Empty, Color.Empty, filterNotFound);
		bc_calldt = new SourceGrid.Conditions.ConditionView(Color.MistyRose, Color.Empty, filterFound);
		bc_dialnr = new SourceGrid.Conditions.ConditionView(Color.LightYellow, Color.Empty, filterMarked);
		bc_duratsec = new SourceGrid.Conditions.ConditionView(Color.Honeydew, Color.Empty, filterMatched);
		bc_cost = new SourceGrid.Conditions.ConditionView(Color.AliceBlue, Color.Empty, filterChanged);
		// Views and colour conditions must exist before LoadGrid, which binds _extViewAll and
		// attaches the conditions to each column; the grids themselves come from
		// InitializeComponents above.
		BuildViews();
		LoadGrid(_extViewAll);
		// The summary grid gets its own wrapper, without the read-only flags set on the result
		// views.
		grdSummary.DataSource = new DevAge.ComponentModel.BoundDataView(_SummaryView);
		// Restores the splitter position saved by WindowResults_FormClosing.
		LayoutHelper.ApplyLayout(splitterMain, AppState.Instance.ResultSplitter);
	}
	
	/// <summary>
	/// Disposes the component container, which owns the grid context menu, and then the base form's
	/// resources.
	/// </summary>
	protected override void Dispose(bool disposing)
    {
        if (disposing) {
            if (_components != null) {
                _components.Dispose();
            }
        }
        base.Dispose(disposing);
    }
	
	#region Initialization
	/// <summary>
	/// Creates and wires every control. Text, sizes and positions come from the form's resource
	/// file through ApplyResources, the context menu and toolbar reuse the same click handlers, and
	/// layout stays suspended until all children are added.
	/// </summary>
	void InitializeComponents()
	{
		this._components = new System.ComponentModel.Container();
        System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ResultsForm));
		this.tsContainerResults = new System.Windows.Forms.ToolStripContainer();
		this.splitterMain = new System.Windows.Forms.SplitContainer();
		this.grdCallsCompare = new SourceGrid.DataGrid();
		this.contextGridMenu = new System.Windows.Forms.ContextMenuStrip(this._components);
		this.tsMenuShowAll = new System.Windows.Forms.ToolStripMenuItem();
		this.tsMenuShowNotFound = new System.Windows.Forms.ToolStripMenuItem();
		this.tsMenuShowFound = new System.Windows.Forms.ToolStripMenuItem();
		this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
		this.tsMenuFind = new System.Windows.Forms.ToolStripMenuItem();
		this.toolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
		this.tsMenuMarkAsFound = new System.Windows.Forms.ToolStripMenuItem();
		this.tsmFindMatched = new System.Windows.Forms.ToolStripMenuItem();
		this.tsMenuInsertToObnerenAll = new System.Windows.Forms.ToolStripMenuItem();
		this.toolStripSeparator4 = new System.Windows.Forms.ToolStripSeparator();
		this.tsMenuCopy = new System.Windows.Forms.ToolStripMenuItem();
		this.grdSummary = new SourceGrid.DataGrid();
		this.tslStatus = new System.Windows.Forms.ToolStripStatusLabel();
		this.tsMain = new System.Windows.Forms.ToolStrip();
		this.tsbSave = new System.Windows.Forms.ToolStripButton();
		this.tsbExport = new System.Windows.Forms.ToolStripMenuItem();
		this.mnuFind = new System.Windows.Forms.ToolStripMenuItem();
		this.mmOptionsCopy = new System.Windows.Forms.ToolStripMenuItem();
		this.toolStripSeparator5 = new System.Windows.Forms.ToolStripSeparator();
		this.tsbView = new System.Windows.Forms.ToolStripDropDownButton();
		this.mmViewShowAll = new System.Windows.Forms.ToolStripMenuItem();
		this.mmViewShowNotFound = new System.Windows.Forms.ToolStripMenuItem();
		this.mmViewShowFound = new System.Windows.Forms.ToolStripMenuItem();
		this.toolStripSeparator7 = new System.Windows.Forms.ToolStripSeparator();
		this.mmViewShowFullNumber = new System.Windows.Forms.ToolStripMenuItem();
		this.toolStripSeparator6 = new System.Windows.Forms.ToolStripSeparator();
		this.tsmShowPrepared = new System.Windows.Forms.ToolStripButton();
		this.tsbShowTotals = new System.Windows.Forms.ToolStripMenuItem();
		this.toolStripSeparator3 = new System.Windows.Forms.ToolStripSeparator();
		this.mnuExit = new System.Windows.Forms.ToolStripMenuItem();
		this.statusBar = new System.Windows.Forms.StatusStrip();
		this.statusProgressBar = new System.Windows.Forms.ToolStripProgressBar();
		this.windowGeometryMainForm = new RegistryWindowState();
		this.tsContainerResults.ContentPanel.SuspendLayout();
		this.tsContainerResults.TopToolStripPanel.SuspendLayout();
		this.tsContainerResults.SuspendLayout();
		this.splitterMain.Panel1.SuspendLayout();
		this.splitterMain.Panel2.SuspendLayout();
		this.splitterMain.SuspendLayout();
		this.contextGridMenu.SuspendLayout();
		this.tsMain.SuspendLayout();
		this.statusBar.SuspendLayout();
		this.SuspendLayout();
		// 
		// tsContainerResults.ContentPanel
		// 
		this.tsContainerResults.ContentPanel.Controls.Add(this.splitterMain);
		resources.ApplyResources(this.tsContainerResults.ContentPanel, "tsContainerResults.ContentPanel");
		resources.ApplyResources(this.tsContainerResults, "tsContainerResults");
		this.tsContainerResults.Name = "tsContainerResults";
		// 
		// tsContainerResults.TopToolStripPanel
		// 
		this.tsContainerResults.TopToolStripPanel.Controls.Add(this.tsMain);
		// 
		// splitterMain
		// 
		resources.ApplyResources(this.splitterMain, "splitterMain");
		this.splitterMain.Name = "splitterMain";
		// 
		// splitterMain.Panel1
		// 
		this.splitterMain.Panel1.Controls.Add(this.grdCallsCompare);
		// 
		// splitterMain.Panel2
		// 
		this.splitterMain.Panel2.Controls.Add(this.grdSummary);
		// 
		// grdCallsCompare
		// 
		this.grdCallsCompare.ContextMenuStrip = this.contextGridMenu;
		this.grdCallsCompare.DeleteQuestionMessage = "Are you sure to delete all the selected rows?";
		resources.ApplyResources(this.grdCallsCompare, "grdCallsCompare");
		this.grdCallsCompare.EnableSort = false;
		this.grdCallsCompare.FixedRows = ((int)(1));
		this.grdCallsCompare.Name = "grdCallsCompare";
		this.grdCallsCompare.SelectionMode = SourceGrid.GridSelectionMode.Row;
		this.grdCallsCompare.TabStop = true;
		this.grdCallsCompare.ToolTipText = "";
		// Double-clicking a row opens the same match dialog as the context menu's tsmFindMatched
		// item.
		this.grdCallsCompare.DoubleClick += new System.EventHandler(this.tsmFindMatched_Click);
		// 
		// contextGridMenu
		// 
		this.contextGridMenu.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
        this.tsMenuShowAll,
        this.tsMenuShowNotFound,
        this.tsMenuShowFound,
        this.toolStripSeparator1,
        this.tsMenuFind,
        this.toolStripSeparator2,
        this.tsMenuMarkAsFound,
        this.tsmFindMatched,
        this.tsMenuInsertToObnerenAll,
        this.toolStripSeparator4,
        this.tsMenuCopy});
		this.contextGridMenu.Name = "contextGridMenu";
		resources.ApplyResources(this.contextGridMenu, "contextGridMenu");
		// 
		// tsMenuShowAll
		// 
		this.tsMenuShowAll.Name = "tsMenuShowAll";
		resources.ApplyResources(this.tsMenuShowAll, "tsMenuShowAll");
		this.tsMenuShowAll.Click += new System.EventHandler(this.tsMenuShowAll_Click);
		// 
		// tsMenuShowNotFound
		// 
		this.tsMenuShowNotFound.Image = Icons.RemoveIcon();
		this.tsMenuShowNotFound.Name = "tsMenuShowNotFound";
		resources.ApplyResources(this.tsMenuShowNotFound, "tsMenuShowNotFound");
		this.tsMenuShowNotFound.Click += new System.EventHandler(this.tsMenuShowNotFound_Click);
		// 
		// tsMenuShowFound
		// 
		this.tsMenuShowFound.Image = Icons.CompareIcon();
		this.tsMenuShowFound.Name = "tsMenuShowFound";
		resources.ApplyResources(this.tsMenuShowFound, "tsMenuShowFound");
		this.tsMenuShowFound.Click += new System.EventHandler(this.tsMenuShowFound_Click);
		// 
		// toolStripSeparator1
		// 
		this.toolStripSeparator1.Name = "toolStripSeparator1";
		resources.ApplyResources(this.toolStripSeparator1, "toolStripSeparator1");
		// 
		// tsMenuFind
		// 
		this.tsMenuFind.Image = Icons.SearchIcon();
		this.tsMenuFind.Name = "tsMenuFind";
		resources.ApplyResources(this.tsMenuFind, "tsMenuFind");
		this.tsMenuFind.Click += new System.EventHandler(this.mnuFind_Click);
		// 
		// toolStripSeparator2
		// 
		this.toolStripSeparator2.Name = "toolStripSeparator2";
		resources.ApplyResources(this.toolStripSeparator2, "toolStripSeparator2");
		// 
		// tsMenuMarkAsFound
		// 
		this.tsMenuMarkAsFound.Image = Icons.PlayIcon();
		this.tsMenuMarkAsFound.Name = "tsMenuMarkAsFound";
		resources.ApplyResources(this.tsMenuMarkAsFound, "tsMenuMarkAsFound");
		this.tsMenuMarkAsFound.Click += new System.EventHandler(this.tsMenuMarkAsFound_Click);
		// 
		// tsmFindMatched
		// 
		this.tsmFindMatched.Name = "tsmFindMatched";
		resources.ApplyResources(this.tsmFindMatched, "tsmFindMatched");
		this.tsmFindMatched.Click += new System.EventHandler(this.tsmFindMatched_Click);
		// 
		// tsMenuInsertToObnerenAll
		// 
		this.tsMenuInsertToObnerenAll.Name = "tsMenuInsertToObnerenAll";
		resources.ApplyResources(this.tsMenuInsertToObnerenAll, "tsMenuInsertToObnerenAll");
		// 
		// toolStripSeparator4
		// 
		this.toolStripSeparator4.Name = "toolStripSeparator4";
		resources.ApplyResources(this.toolStripSeparator4, "toolStripSeparator4");
		// 
		// tsMenuCopy
		// 
		this.tsMenuCopy.Image = Icons.CopyIcon();
		this.tsMenuCopy.Name = "tsMenuCopy";
		resources.ApplyResources(this.tsMenuCopy, "tsMenuCopy");
		this.tsMenuCopy.Click += new System.EventHandler(this.mnuOptions_Click);
		// 
		// grdSummary
		// 
		this.grdSummary.DeleteQuestionMessage = "Are you sure to delete all the selected rows?";
		resources.ApplyResources(this.grdSummary, "grdSummary");
		this.grdSummary.EnableSort = false;
		this.grdSummary.FixedRows = ((int)(1));
		this.grdSummary.Name = "grdSummary";
		this.grdSummary.SelectionMode = SourceGrid.GridSelectionMode.Cell;
		this.grdSummary.TabStop = true;
		this.grdSummary.ToolTipText = "";
		// 
		// tslStatus
		// 
		this.tslStatus.Name = "tslStatus";
		resources.ApplyResources(this.tslStatus, "tslStatus");
		this.tslStatus.Spring = true;
		// 
		// tsMain
		// 
		resources.ApplyResources(this.tsMain, "tsMain");
		this.tsMain.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
        this.tsbSave,
        this.tsbExport,
        this.mnuFind,
        this.mmOptionsCopy,
        this.toolStripSeparator5,
        this.tsbView,
        this.toolStripSeparator6,
        this.tsmShowPrepared,
        this.tsbShowTotals,
        this.toolStripSeparator3,
        this.mnuExit});
		this.tsMain.Name = "tsMain";
		// 
		// tsbSave
		// 
		this.tsbSave.Image = Icons.SaveIcon();
		this.tsbSave.Name = "tsbSave";
		resources.ApplyResources(this.tsbSave, "tsbSave");
		this.tsbSave.Click += new System.EventHandler(this.tsbSave_Click);
		// 
		// tsbExport
		// 
		this.tsbExport.Image = Icons.SaveAsIcon();
		this.tsbExport.Name = "tsbExport";
		resources.ApplyResources(this.tsbExport, "tsbExport");
		this.tsbExport.Click += new System.EventHandler(this.mnuExport_Click);
		// 
		// mnuFind
		// 
		this.mnuFind.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
		this.mnuFind.Image = Icons.SearchIcon();
		this.mnuFind.Name = "mnuFind";
		resources.ApplyResources(this.mnuFind, "mnuFind");
		this.mnuFind.Click += new System.EventHandler(this.mnuFind_Click);
		// 
		// mmOptionsCopy
		// 
		this.mmOptionsCopy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
		this.mmOptionsCopy.Image = Icons.CopyIcon();
		this.mmOptionsCopy.Name = "mmOptionsCopy";
		resources.ApplyResources(this.mmOptionsCopy, "mmOptionsCopy");
		this.mmOptionsCopy.Click += new System.EventHandler(this.mnuOptions_Click);
		// 
		// toolStripSeparator5
		// 
		this.toolStripSeparator5.Name = "toolStripSeparator5";
		resources.ApplyResources(this.toolStripSeparator5, "toolStripSeparator5");
		// 
		// tsbView
		// 
		this.tsbView.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
        this.mmViewShowAll,
        this.mmViewShowNotFound,
        this.mmViewShowFound,
        this.toolStripSeparator7,
        this.mmViewShowFullNumber});
		this.tsbView.Image = Icons.FilterFastIcon();
		resources.ApplyResources(this.tsbView, "tsbView");
		this.tsbView.Name = "tsbView";
		// 
		// mmViewShowAll
		// 
		this.mmViewShowAll.Name = "mmViewShowAll";
		resources.ApplyResources(this.mmViewShowAll, "mmViewShowAll");
		this.mmViewShowAll.Click += new System.EventHandler(this.tsMenuShowAll_Click);
		// 
		// mmViewShowNotFound
		// 
		this.mmViewShowNotFound.Image = Icons.RemoveIcon();
		this.mmViewShowNotFound.Name = "mmViewShowNotFound";
		resources.ApplyResources(this.mmViewShowNotFound, "mmViewShowNotFound");
		this.mmViewShowNotFound.Click += new System.EventHandler(this.tsMenuShowNotFound_Click);
		// 
		// mmViewShowFound
		// 
		this.mmViewShowFound.Image = Icons.CompareIcon();
		this.mmViewShowFound.Name = "mmViewShowFound";
		resources.ApplyResources(this.mmViewShowFound, "mmViewShowFound");
		this.mmViewShowFound.Click += new System.EventHandler(this.tsMenuShowFound_Click);
		// 
		// toolStripSeparator7
		// 
		this.toolStripSeparator7.Name = "toolStripSeparator7";
		resources.ApplyResources(this.toolStripSeparator7, "toolStripSeparator7");
		// 
		// mmViewShowFullNumber
		// 
		this.mmViewShowFullNumber.CheckOnClick = true;
		this.mmViewShowFullNumber.Name = "mmViewShowFullNumber";
		resources.ApplyResources(this.mmViewShowFullNumber, "mmViewShowFullNumber");
		// 
		// toolStripSeparator6
		// 
		this.toolStripSeparator6.Name = "toolStripSeparator6";
		resources.ApplyResources(this.toolStripSeparator6, "toolStripSeparator6");
		// 
		// tsmShowPrepared
		// 
		this.tsmShowPrepared.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
		this.tsmShowPrepared.Image = Icons.CalendarMoveIcon();
		resources.ApplyResources(this.tsmShowPrepared, "tsmShowPrepared");
		this.tsmShowPrepared.Name = "tsmShowPrepared";
		
		
		// Opens a separate, non-modal report form showing the master and slave tables with each
		// profile's name; it reads the tables' default views, not this form's filtered ones.
		this.tsmShowPrepared.Click += delegate {
			Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
			
			ComparisonReportForm f = new ComparisonReportForm();
			f.grdCallTimers.BindData(_dataSet.Tables["master"].DefaultView);
			f.grdCallsCompareSlave.BindData(_dataSet.Tables["slave"].DefaultView);
			f.txtCallTimersName.Text = _masterProfile.Name;
			f.txtCallsCompareSlave.Text = _slaveProfile.Name;
			f.Show();
			
		};
		
		
		// 
		// tsbShowTotals
		// 
		this.tsbShowTotals.CheckOnClick = true;
		this.tsbShowTotals.Image = Icons.TotalsIcon();
		this.tsbShowTotals.Name = "tsbShowTotals";
		resources.ApplyResources(this.tsbShowTotals, "tsbShowTotals");
		this.tsbShowTotals.Click += new System.EventHandler(this.tsbShowTotals_Click);
		// 
		// toolStripSeparator3
		// 
		this.toolStripSeparator3.Name = "toolStripSeparator3";
		resources.ApplyResources(this.toolStripSeparator3, "toolStripSeparator3");
		// 
		// mnuExit
		// 
		this.mnuExit.Image = Icons.CloseIcon();
		this.mnuExit.Name = "mnuExit";
		resources.ApplyResources(this.mnuExit, "mnuExit");
		this.mnuExit.Click += new System.EventHandler(delegate{Close();});
		// 
		// statusBar
		// 
		this.statusBar.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
        this.tslStatus,
        this.statusProgressBar});
		resources.ApplyResources(this.statusBar, "statusBar");
		this.statusBar.Name = "statusBar";
		this.statusBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.ManagerRenderMode;
		// 
		// statusProgressBar
		// 
		this.statusProgressBar.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
		this.statusProgressBar.Name = "statusProgressBar";
		resources.ApplyResources(this.statusProgressBar, "statusProgressBar");
		this.statusProgressBar.Style = System.Windows.Forms.ProgressBarStyle.Continuous;
		// 
		// windowGeometryMainForm
		// 
		this.windowGeometryMainForm.SetWindow(this);
		this.windowGeometryMainForm.SetKey("HKEY_CURRENT_USER\\Software\\QuataRo\\Obneren\\Compare\\WindowResults");
		// 
		// frmResults
		// 
		resources.ApplyResources(this, "$this");
		this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
		this.Controls.Add(this.tsContainerResults);
		this.Controls.Add(this.statusBar);
		this.DoubleBuffered = true;
		this.Name = "frmResults";
		this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.WindowResults_FormClosing);
		this.Load += delegate { };
		this.tsContainerResults.ContentPanel.ResumeLayout(false);
		this.tsContainerResults.TopToolStripPanel.ResumeLayout(false);
		this.tsContainerResults.TopToolStripPanel.PerformLayout();
		this.tsContainerResults.ResumeLayout(false);
		this.tsContainerResults.PerformLayout();
		this.splitterMain.Panel1.ResumeLayout(false);
		this.splitterMain.Panel2.ResumeLayout(false);
		this.splitterMain.ResumeLayout(false);
		this.contextGridMenu.ResumeLayout(false);
		this.tsMain.ResumeLayout(false);
		this.tsMain.PerformLayout();
		this.statusBar.ResumeLayout(false);
		this.statusBar.PerformLayout();
		this.ResumeLayout(false);
		this.PerformLayout();
	}
	
	private void grid_ResultRowsGetCellModel(SourceGrid.GridVirtual grid, SourceGrid.RangePaintEventArgs e)
	{
		;
	}

	
	
	/// <summary>
	/// Runs before the form closes: stores the splitter layout string on the shared AppState so the
	/// constructor can apply it next time, then disposes this form.
	/// </summary>
	void WindowResults_FormClosing(object sender, FormClosingEventArgs e)
	{
		ConfigurationProfile appProfile = AppState.Instance;
		
		appProfile.ResultSplitter = LayoutHelper.GetLayoutString(splitterMain);
		
		Dispose();
	}
	#endregion
	
	#region Private Methods
	/// <summary>
	/// Creates the DataViews over the shared tables and their read-only grid wrappers; it must run
	/// before LoadGrid, and running it again replaces the views that the view handlers load.
	/// </summary>
	public void BuildViews()
	{
		// create a view from the current table that we
		// can use to get a sorted and filtered subset of
		// the data in the table
		_primaryView = new DataView(_primaryTable);
		_NotFoundView = new DataView(_primaryTable);
		// A null SlaveDate means no slave call is paired with the row; the NOT NULL filter below
		// is its exact complement, so the two views together cover every row of _primaryView.
		_NotFoundView.RowFilter = "SlaveDate IS NULL";
		_FoundView = new DataView(_primaryTable);
		_FoundView.RowFilter = "SlaveDate IS NOT NULL";
		// Empty filter with a _CallDateTime sort over current rows, which gives every non-deleted
		// slave row in time order.
		_SummaryView = new DataView(_dataSet.Tables["slave"], "", "_CallDateTime", DataViewRowState.CurrentRows);
		
		// wrap the views in a "smart" binding wrapper so that we can
		// use it in the grid
		_extViewAll = new DevAge.ComponentModel.BoundDataView(_primaryView);
		_extViewAll.AllowNew = false;
		_extViewAll.AllowDelete = false;
		_extViewAll.AllowEdit = false;
		_extViewFound = new DevAge.ComponentModel.BoundDataView(_FoundView);
		_extViewFound.AllowNew = false;
		_extViewFound.AllowDelete = false;
		_extViewFound.AllowEdit = false;
		_extViewNotFound = new DevAge.ComponentModel.BoundDataView(_NotFoundView);
		_extViewNotFound.AllowNew = false;
		_extViewNotFound.AllowDelete = false;
		_extViewNotFound.AllowEdit = false;
	}
	
	/// <summary>
	/// Rebinds the main grid to the given view, rebuilds its columns and refreshes the status line;
	/// it is called at start-up and by each View menu item.
	/// </summary>
	public void LoadGrid(BoundDataView viewType)
	{
		try {
			grdCallsCompare.Selection.EnableMultiSelection = true;//Enable multi
			grdCallsCompare.FixedColumns = 1; // One column is fixed on left
			grdCallsCompare.FixedRows = 1; //One row is fixed on top
			// Clearing first means the columns come only from the newly bound view.
			grdCallsCompare.Columns.Clear();
			grdCallsCompare.DataSource = viewType;
			grdCallsCompare.Rows.SetHeight(0, 35);

			//Create the header for each
			foreach (SourceGrid.DataGridColumn column in grdCallsCompare.Columns) {
				// Wraps each header's value model so that the header shows the DataColumn.Caption
				// for its column name instead of the bare name; see ColumnCaptionModel.
				column.HeaderCell.Model.AddModel(new ColumnCaptionModel(column.HeaderCell.Model.ValueModel, viewType.DataView.Table));
			}
			// Hide correct column!
			grdCallsCompare.Columns.HideColumn(viewType.DataTable.Columns.IndexOf(viewType.DataTable.Columns["SERVICE"])+1);

			// The hidden SERVICE column was located at its table index plus one, because grid
			// column 0 is the fixed selector column; SERVICE at table index 4 is grid column 5.
			// Auto-sizing then fits the columns to their content.
			grdCallsCompare.Columns.AutoSizeView();

			// Data columns get at least 100 pixels and the colour conditions; the fixed column 0
			// is narrowed to 20 pixels.
			foreach (DataGridColumn column in grdCallsCompare.Columns) {
				if (column.Index > 0) {
					if (column.Width < 100) {
						column.Width = 100;
					}
					column.Conditions.Add(bc_fontir);
					column.Conditions.Add(bc_calldt);
					column.Conditions.Add(bc_dialnr);
					column.Conditions.Add(bc_duratsec);
					column.Conditions.Add(bc_cost);
					
					
				} else {
					column.Width = 20;
				}
			}
			
			decimal number_percentage = 0;
			
			// Share of results rows with a slave match, guarded against an empty table: 150 found
			// of 200 gives 150 / 200 * 100 = 75. Both counts come from the all and found views,
			// whatever view is loaded.
			if( _primaryView.Count > 0 ) {
				number_percentage = (decimal)_FoundView.Count/ (decimal)_primaryView.Count * 100;
			}
			
			
			
			// The StringResources format receives the total, the found count and the percentage as
			// arguments 0, 1 and 2.
			tslStatus.Text = string.Format(StringResources.ResultsTotalRecordsProcessed(), _primaryView.Count, _FoundView.Count, number_percentage );
		} catch (Exception ex) {
			// Any failure while configuring the grid reaches the caller as an Exception whose
			// message starts with "Grid init failed:".
			throw new Exception(string.Format("Grid init failed: {0}", ex.Message));
		}
	}
	
	#region Save and Export event
	
	/// <summary>
	/// Saves the whole DataSet, every table with its inline schema, to a chosen XML file; the
	/// compare profiles go along as extended properties.
	/// </summary>
	void tsbSave_Click(object sender, EventArgs e)
	{
		Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;

		SaveFileDialog dialog = new SaveFileDialog {
			Filter = "XML Files|*.xml"
		};
		// Profiles are added once per DataSet: the check on "Master" stops a second save from
		// adding the keys again, which Hashtable.Add would reject with an exception. They are
		// added before the dialog opens, so even a cancelled save leaves them in place.
		if (_dataSet.ExtendedProperties.ContainsKey("Master")==false) {
			_dataSet.ExtendedProperties.Add("Master",_masterProfile.SerializeToString());
			_dataSet.ExtendedProperties.Add("Slave",_slaveProfile.SerializeToString());
		}
		if (dialog.ShowDialog(this) == DialogResult.OK) {
			// WriteSchema puts the schema, including the extended properties, into the same file,
			// so the data can be read back with its structure.
			_dataSet.WriteXml(dialog.FileName, XmlWriteMode.WriteSchema);
		}
	}

	/// <summary>
	/// Asks for a target file and passes the chosen filter to ExportFile; the export filter comes
	/// from StringResources, and its entry order decides which choice leads to each exporter.
	/// </summary>
	void mnuExport_Click(object sender, EventArgs e)
	{
		SaveFileDialog dialog = new SaveFileDialog { Filter = StringResources.DocumentExportFilter() };
		if (dialog.ShowDialog() == DialogResult.OK) {
			UseWaitCursor = true;
			statusProgressBar.Visible = true;
			
			// FilterIndex is 1-based, matching the case values in ExportFile.
			this.ExportFile(dialog.FileName, dialog.FilterIndex);
		}
	}
	
	/// <summary>
	/// Writes grdCallsCompare to filename in the format picked by exportType: 1 runs the SourceGrid
	/// HTML exporter, 2 runs GridExporter with progress shown in the status bar, and any other
	/// value writes nothing. Errors go to ErrorLogger and are not rethrown, so the caller gets no
	/// failure signal.
	/// </summary>
	public void ExportFile(string filename, int exportType)
	{
		SourceGrid.Exporter.HTML exporterHTML;
		GridExporter exporterXLS;
		
		switch (exportType) {
			case 1:
				this.Cursor = Cursors.WaitCursor;
				try {
					// FileMode.Create overwrites an existing file, and the using block closes the
					// stream even if Export throws.
					using (var filestream = new System.IO.FileStream(filename, FileMode.Create, FileAccess.Write)) {
						exporterHTML = new SourceGrid.Exporter.HTML(SourceGrid.Exporter.ExportHTMLMode.All,
						                                            Path.GetTempPath(),
						                                            "", filestream);
						exporterHTML.Export(grdCallsCompare);
						filestream.Close();
					}
				} catch (Exception ex) {
					ErrorLogger.Report(ex);
				}

				
				
				
				// The cursor is reset whether or not the export failed, because exceptions are
				// caught inside the case.
				this.Cursor = Cursors.Default;
				this.UseWaitCursor = false;
				
				break;
			case 2:
				this.Cursor = Cursors.WaitCursor;
				try {
					// GridExporter writes to filename itself; no stream is opened here, unlike in
					// case 1.
					exporterXLS = new GridExporter(filename, grdCallsCompare);
					// The exporter reports percents, and 101 when the file is written.
					exporterXLS.AddProgressHandler(delegate(int percent) { statusProgressBar.Value = Math.Min(percent, 100); statusProgressBar.Visible = percent <= 100; });
					// Progress callbacks update the bar during this call; Math.Min keeps the value
					// inside the bar's 0 to 100 range.
					exporterXLS.Export("", null);
				} catch (Exception ex) {
					ErrorLogger.Report(ex);
				}

				this.Cursor = Cursors.Default;
				this.UseWaitCursor = false;
				
				break;
			
			default:
				break;
		}
	}
	
	#endregion
	
	/// <summary>
	/// Shows the find window, building it on first use with these defaults: start from the current
	/// row, search downward, and the last-found start option disabled. Show(this) makes it an owned
	/// window that stays above this form.
	/// </summary>
	void mnuFind_Click(object sender, System.EventArgs e)
	{
		if (this.frmFind == null) {
			this.frmFind = new frmFind();
			frmFind.cmdFind.Click += cmdFind_Click;
			frmFind.cmdClose.Click += cmdClose_Click;
			frmFind.optStartCurrent.Checked = true;
			frmFind.optDown.Checked = true;
			frmFind.optStartLastFound.Enabled = false;
		}
		
		frmFind.txtFindText.Focus();
		frmFind.Show(this);
		
	}
	
	/// <summary>
	/// Dropping the reference after Close makes the next Find build a new window with its defaults
	/// again.
	/// </summary>
	void cmdClose_Click(object sender, System.EventArgs e)
	{
		frmFind.Close();
		this.frmFind = null;
	}
	
	/// <summary>
	/// Searches the main grid row by row for the find text in any data column and focuses the first
	/// matching cell, or reports that the search is complete.
	/// </summary>
	void cmdFind_Click(object sender, System.EventArgs e)
	{
		Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
		// Default start when neither top nor current is chosen, which leaves only the disabled
		// last-found option.
		int startIndex = 1;
		int searchDirection = 1;
		// Match Case picks an exact comparison, otherwise case is ignored; both use the current
		// culture.
		StringComparison rule = frmFind.chkMatchCase.Checked ? StringComparison.CurrentCulture
			: StringComparison.CurrentCultureIgnoreCase;
		if (frmFind.optUp.Checked) {
			searchDirection = -1;
		}
		// Set start
		if (frmFind.optStartTop.Checked) {
			// A start of 0 makes the scan begin at row 1, the first data row, because row 0 is the
			// header.
			startIndex = 0;
		} else if (frmFind.optStartCurrent.Checked) {
			startIndex = grdCallsCompare.Selection.ActivePosition.Row;
		}
		
		// Scanning starts at the row after startIndex and moves by searchDirection until it
		// reaches header row 0 or runs past the last row; with 10 rows, searching from the top
		// checks rows 1 to 9.
		int i = startIndex + 1;
		while (i < grdCallsCompare.Rows.Count && i > 0) {
			System.Data.DataRowView currentRow = (System.Data.DataRowView)grdCallsCompare.Rows.IndexToDataSourceRow(i);
			// Data column c is grid column c + 1, because grid column 0 is the fixed selector; the
			// loop bound is the grid column count minus that column.
			for (int c = 0; c < grdCallsCompare.Columns.Count - 1; c++) {
				bool found;
				// DBNull converts to an empty string, so empty cells match only an empty search
				// text, and an empty search text matches the first cell checked.
				found = currentRow[c].ToString().IndexOf(frmFind.txtFindText.Text, 0, rule) >= 0;
				if (found) {
					// A hit in data column 2 of grid row 7 focuses grid position (7, 3).
					grdCallsCompare.Selection.Focus(new SourceGrid.Position(i, c+1), true);
					return;
				}
			}
			i += searchDirection;
		}
		MessageBox.Show(StringResources.SearchComplete(), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
	}
	
	/// <summary>
	/// Copies each range of the main grid's current selection to the clipboard through SourceGrid's
	/// RangeData, without cutting.
	/// </summary>
	void CopySelectedCellToClipboard()
	{
		//Select all selection rows
		SourceGrid.RangeRegion region = grdCallsCompare.Selection.GetSelectionRegion();
		foreach (SourceGrid.Range range in region) {
			SourceGrid.RangeData rangeData = RangeData.LoadData(grdCallsCompare, range, CutMode.None);
			SourceGrid.RangeData.ClipboardSetData(rangeData);
		}
	}
	
	/// <summary>
	/// Shared by the toolbar and context-menu copy items.
	/// </summary>
	void mnuOptions_Click(object sender, System.EventArgs e)
	{
		CopySelectedCellToClipboard();
	}

	/// <summary>
	/// Each of the three view handlers rebuilds the grid from one of the wrappers built in
	/// BuildViews; they are shared by the toolbar View menu and the context menu.
	/// </summary>
	void tsMenuShowAll_Click(object sender, System.EventArgs e)
	{
		LoadGrid(_extViewAll);
	}

	void tsMenuShowNotFound_Click(object sender, System.EventArgs e)
	{
		LoadGrid(_extViewNotFound);
	}

	void tsMenuShowFound_Click(object sender, System.EventArgs e)
	{
		LoadGrid(_extViewFound);
	}
	
	/// <summary>
	/// Sets SERVICE to CompareTable.MarkState.Marked on every row touched by the selection; an
	/// empty selection changes nothing.
	/// </summary>
	void tsMenuMarkAsFound_Click(object sender, EventArgs e)
	{
		Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
		
		SourceGrid.RangeRegion region = grdCallsCompare.Selection.GetSelectionRegion();
		if (region.Count > 0) {
			// GetCellsPositions yields one position per selected cell, so a row selected across
			// several columns is written several times with the same value.
			SourceGrid.PositionCollection positions = region.GetCellsPositions();
			
			// Get service column number
			int servicecolumnNumber = _primaryTable.Columns.IndexOf(_primaryTable.Columns["SERVICE"]);
			
			//Get row value column
			SourceGrid.Cells.Models.IModel RowValueColumn  = grdCallsCompare.GetCell(grdCallsCompare.Rows.Count-1, servicecolumnNumber).Model.ValueModel;
			
			
			foreach (SourceGrid.Position position in positions) {
				
				// The grid row index is mapped back to its DataRowView; servicecolumnNumber is a
				// table index, so it addresses SERVICE in the row directly, without the grid's +1
				// offset.
				System.Data.DataRowView viewcurrentrow = (System.Data.DataRowView)grdCallsCompare.Rows.IndexToDataSourceRow(position.Row);
				

				
				// Mark as found
				viewcurrentrow[servicecolumnNumber] = CompareTable.MarkState.Marked;
							
				
				
				SourceGrid.CellContext cell = new SourceGrid.CellContext(grdCallsCompare, new SourceGrid.Position(position.Row, servicecolumnNumber));
			}
			
		}
	}
	
	void tsbShowTotals_Click(object sender, EventArgs e)
	{
		
	}
	
	/// <summary>
	/// Pairs the first selected results row with a slave call that the user picks. Candidates are
	/// slave rows within 20 minutes of the master call whose number matches the master number's
	/// tail, and the chosen call is copied into the row's Slave columns.
	/// </summary>
	void tsmFindMatched_Click(object sender, EventArgs e)
	{
		Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
		// Only the first selected row is used; with nothing selected the handler does nothing.
		object[] items = grdCallsCompare.SelectedDataRows;
		if (items.Length>0) {
			DataRowView dataRow = (DataRowView)items[0];
			
			// Column positions are looked up by name in the results table so that the DataRowView
			// can be indexed by position.
			int servicecolumnNumber	= _primaryTable.Columns.IndexOf(_primaryTable.Columns["SERVICE"]);
			int dateColumnNumber	= _primaryTable.Columns.IndexOf(_primaryTable.Columns["MasterDate"]);
			int dialColumnNumber	= _primaryTable.Columns.IndexOf(_primaryTable.Columns["MasterDialnumber"]);
			int seccolumnNumber		= _primaryTable.Columns.IndexOf(_primaryTable.Columns["MasterDuration"]);
			
			
			
			int slaveDateColumnNumber	= _primaryTable.Columns.IndexOf(_primaryTable.Columns["SlaveDate"]);
			int slaveDialColumnNumber	= _primaryTable.Columns.IndexOf(_primaryTable.Columns["SlaveDialnumber"]);
			int slaveSecColumnNumber	= _primaryTable.Columns.IndexOf(_primaryTable.Columns["SlaveDuration"]);
			int slaveCostColumnNumber	= _primaryTable.Columns.IndexOf(_primaryTable.Columns["SlaveCost"]);
			
			// A fresh view on the slave table, so that this filter leaves _SummaryView untouched.
			DataTable slaveTable = _dataSet.Tables["slave"];
			DataView findSlaveView = new DataView(slaveTable);
			findSlaveView.Sort = "_CallDateTime";
			
			// The casts require MasterDate to hold a DateTime and MasterDuration a boxed int;
			// DBNull or any other type throws here.
			DateTime scanDateTime = (DateTime)dataRow[dateColumnNumber];
			int scanSeconds = (int)dataRow[seccolumnNumber];
			
			// The window is exclusive at both ends: a master call at 10:30 admits slave calls
			// after 10:10 and before 10:50.
			DateTime scanRangeLow = scanDateTime.AddMinutes(-20);
			DateTime scanRangeHigh = scanDateTime.AddMinutes(20);
			
			string origScanDialnumber = dataRow[dialColumnNumber].ToString();
			string scanDialnumber = "";
			// The first five characters of the dialed number are dropped before matching. Numbers
			// longer than 10 characters match by suffix only: "12345678901" gives "%678901".
			// Shorter numbers match the remaining digits anywhere in the slave number; one of five
			// characters or fewer leaves none, so it matches every slave number.
			if (origScanDialnumber.Length > 10) {
				scanDialnumber = "%" + origScanDialnumber.Substring(5).Replace("'","''");
			} else {
				scanDialnumber = "%" + origScanDialnumber.Substring(Math.Min(5, origScanDialnumber.Length)).Replace("'","''") + "%";
			}
			
			
			// Quotes in the number were doubled above so that they stay inside the LIKE literal.
			// Dates use the invariant culture because DataView filter #date# literals are parsed
			// that way; the result reads "_CallDateTime > #...# AND _CallDateTime< #...# AND
			// _Dialnumber LIKE '%678901'".
			findSlaveView.RowFilter = String.Format(CultureInfo.InvariantCulture.DateTimeFormat, "{0} > #{1}# AND {0}< #{2}# AND {3} LIKE '{4}'", "_CallDateTime", scanRangeLow, scanRangeHigh, "_Dialnumber", scanDialnumber);
			
			// The dialog lists the filtered slave calls, shows the master row's details and allows
			// one full row to be selected.
			CallMatchDialog frmSelectCall = new CallMatchDialog();
			frmSelectCall.callsTable.BindData(findSlaveView);
			frmSelectCall.rowToFindLabel.Text = string.Format(StringResources.MatchRowInformation(), _slaveProfile.Name, scanDateTime, scanSeconds, origScanDialnumber);
			frmSelectCall.callsTable.CallsGrid.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
			frmSelectCall.callsTable.CallsGrid.MultiSelect = false;
			if (frmSelectCall.ShowDialog() == DialogResult.OK) {
				int slaveTableDateColumn = slaveTable.Columns.IndexOf(slaveTable.Columns["_CallDateTime"]);
				int slaveTableSecColumn = slaveTable.Columns.IndexOf(slaveTable.Columns["_CallDuration"]);
				int slaveTableCostColumn = slaveTable.Columns.IndexOf(slaveTable.Columns["_Cost"]);
				int slaveTableDialColumn = slaveTable.Columns.IndexOf(slaveTable.Columns["_Dialnumber"]);
				
				// The chosen slave call; its four values are copied into the results row by column
				// position.
				DataRowView slaveDataRow = (DataRowView)frmSelectCall.callsTable.CallsGrid.SelectedRows[0].DataBoundItem;
				
				// Setting SlaveDate makes the row pass the found filter, so it leaves
				// _NotFoundView and appears in _FoundView.
				dataRow[slaveDateColumnNumber] = slaveDataRow[slaveTableDateColumn];
				dataRow[slaveSecColumnNumber] = slaveDataRow[slaveTableSecColumn];
				dataRow[slaveDialColumnNumber] = slaveDataRow[slaveTableDialColumn];
				dataRow[slaveCostColumnNumber] = slaveDataRow[slaveTableCostColumn];
				
				// The row is marked and then passed to CompareTable.ComputeDeltas with its new
				// slave values in place.
				dataRow[servicecolumnNumber] = CompareTable.MarkState.Marked;
				
				CompareTable.ComputeDeltas(dataRow.Row);
			}
		}
	}
	
	
	
	
	
	#region Filter functions
	/// <summary>
	/// Predicates for the colour conditions: each takes the cell's DataRowView and compares its
	/// SERVICE with a fixed value, 0 to 4 in order. A null model never matches, and SERVICE must
	/// hold a boxed int for the cast to succeed.
	/// </summary>
	private static bool filterNotFound(SourceGrid.DataGridColumn column, int row, object cellModel)
    {
		return cellModel != null && (int)((System.Data.DataRowView)cellModel)["SERVICE"] == 0;
    }
	
	private static bool filterFound(SourceGrid.DataGridColumn column, int row, object cellModel)
    {
    	return cellModel != null && (int)((System.Data.DataRowView)cellModel)["SERVICE"] == 1;
    }
    
    private static bool filterMarked(SourceGrid.DataGridColumn column, int row, object cellModel)
    {
    	return cellModel != null && (int)((System.Data.DataRowView)cellModel)["SERVICE"] == 2;
    }
    
    private static bool filterMatched(SourceGrid.DataGridColumn column, int row, object cellModel)
    {
    	return cellModel != null && (int)((System.Data.DataRowView)cellModel)["SERVICE"] == 3;
    }
    
    private static bool filterChanged(SourceGrid.DataGridColumn column, int row, object cellModel)
    {
    	return cellModel != null && (int)((System.Data.DataRowView)cellModel)["SERVICE"] == 4;
    }
	#endregion
	
	
	/// <summary>
	/// Header value model that turns the column name held by the original header model into that
	/// DataColumn's Caption.
	/// </summary>
	public sealed class ColumnCaptionModel : SourceGrid.Cells.Models.IModel, SourceGrid.Cells.Models.IValueModel
	{
		SourceGrid.Cells.Models.IValueModel _headerValueModel;
		DataTable _dataTable;
		
		public ColumnCaptionModel(SourceGrid.Cells.Models.IValueModel headerValueModel, DataTable dataTable)
		{
			_headerValueModel = headerValueModel;
			_dataTable = dataTable;
		}
		
		#region IValueModel Members

		public object GetValue(SourceGrid.CellContext context)
		{
			try {
				// A name missing from _dataTable yields a null column, so reading .Caption throws
				// and the catch returns an empty header; a null name also gives an empty header.
				if (_headerValueModel.GetValue(context) != null) {
					return _dataTable.Columns[ (string)_headerValueModel.GetValue(context) ].Caption;
				} else {
					return string.Empty;
				}
			} catch {
				return string.Empty;
			}
		}

		/// <summary>
		/// Headers are not editable, so any value written here is dropped.
		/// </summary>
		public void SetValue(SourceGrid.CellContext context, object value)
		{
		}

		#endregion
	}
	
	/// <summary>
	/// Compares values by their parsed integer text, so "10" sorts after "9" here, unlike with
	/// TextComparer. If either value fails to parse, the two are treated as equal.
	/// </summary>
	public sealed class IntegerComparer : IComparer
	{
		public int Compare(object x, object y)
		{
			try {
				var int_x = int.Parse( x.ToString() );
				return int_x.CompareTo( int.Parse( y.ToString() ) );
			} catch {
				return 0;
			}
		}
	}
	
	/// <summary>
	/// Compares values parsed as dates in the current culture; any parse failure returns 1, which
	/// treats x as the greater value.
	/// </summary>
	public sealed class DateTimeComparer : IComparer
	{
		public int Compare(object x, object y)
		{
			try {
				var date_x = DateTime.Parse( x.ToString() );
				var date_y = DateTime.Parse( y.ToString() );
				return date_x.CompareTo( date_y );
			} catch{
				return 1;
			}
		}
	}
	
	/// <summary>
	/// Compares the values' string forms with String.CompareTo, which is culture-sensitive; a null
	/// x or y throws.
	/// </summary>
	public sealed class TextComparer : IComparer
	{
		public int Compare(object x, object y)
		{
			return x.ToString().CompareTo( y.ToString() );
		}
	}
	#endregion
}
