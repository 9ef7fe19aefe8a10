/*
 * A user control that shows a read-only DataGridView bound to a DataView and lets the user filter
 * and search it from a context menu. BindData must run first, because every filter action edits
 * that DataView's RowFilter and then raises the changed event. The Trigger methods run the same
 * handlers from code. Sample filters are ANDed onto the current filter, the custom filter replaces
 * it through FilterDialog, and reset clears it. Find opens one modeless frmFind that scans the
 * grid cells, and the orientation menu item only forwards its click to subscribers.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Threading;
using System.Windows.Forms;

/// <summary>
/// DataGridVIew for one of "major" data sides
/// </summary>
public sealed class CallsTableControl : UserControl
{
	#region Поля
	
	/// <summary>
	/// Owns the context menu, so Dispose releases it together with the control.
	/// </summary>
	private IContainer components;
	private ContextMenuStrip mnuContext;
	private ToolStripMenuItem mnuFilterBySample;
	private ToolStripMenuItem mnuFilterExcludeSample;
	private ToolStripMenuItem mnuCustomFilter;
	private ToolStripMenuItem mnuResetFilter;
	private ToolStripSeparator toolStripSeparator8;
	private ToolStripMenuItem mnuChangePanelOrientation;

	
	/// <summary>
	/// The datagridview that holds the table.
	/// </summary>
	public DataGridView CallsGrid;
	private ToolStripMenuItem mnuFind;
	/// <summary>
	/// Raised after BindData and after each sample, custom or reset filter action, so listeners can
	/// read the new view or filter.
	/// </summary>
	private EventHandler changed;
	/// <summary>
	/// Invoked by the orientation menu item's click handler with the menu item as sender; the
	/// control itself does nothing else on that click.
	/// </summary>
	private CallsTableControl.OrientationChangedHandler orientationChanged;
	/// <summary>
	/// Created on the first Find, reused on later ones, and cleared only by FindClose_Click.
	/// </summary>
	private frmFind findForm;
	/// <summary>
	/// Set by BindData. GetDataView returns null until then, so the filter commands need a bound
	/// view.
	/// </summary>
	private System.Data.DataView dataView;
	/// <summary>
	/// Only stored and returned by the getter and setter below; nothing in this control derives it
	/// from the actual RowFilter.
	/// </summary>
	private System.String filterDescription = System.String.Empty;
	#endregion
	
	#region Оберток делегатов
	
	public delegate void OrientationChangedHandler(System.Object sender, EventArgs e);
	#endregion
	
	#region Конструкторы
	
	/// <summary>
	/// Default constructor
	/// </summary>
	public CallsTableControl()
	{
		//
		// The InitializeComponent() call is required for Windows Forms designer support.
		//
		InitializeComponent();
		ControlLayout.SetDoubleBuffered(CallsGrid);
	}
	#endregion
	
	
	#region Методы						
	protected override void Dispose(System.Boolean disposing)
	{
		
		if (disposing && components != null)
			components.Dispose();
		
		// Pass the event to the parent class.
		base.Dispose(disposing);
	}
	#region Конструктор дисперчера
	/// <summary>
	/// Required method for Designer support - do not modify
	/// the contents of this method with the code editor.
	/// </summary>
	private void InitializeComponent()
	{
		this.components = new System.ComponentModel.Container();
		System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CallsTableControl));
		System.Windows.Forms.DataGridViewCellStyle Style1 = new System.Windows.Forms.DataGridViewCellStyle();
		System.Windows.Forms.DataGridViewCellStyle Style2 = new System.Windows.Forms.DataGridViewCellStyle();
		System.Windows.Forms.DataGridViewCellStyle Style3 = new System.Windows.Forms.DataGridViewCellStyle();
		this.CallsGrid = new System.Windows.Forms.DataGridView();
		this.mnuContext = new System.Windows.Forms.ContextMenuStrip(this.components);
		this.mnuFilterBySample = new System.Windows.Forms.ToolStripMenuItem();
		this.mnuFilterExcludeSample = new System.Windows.Forms.ToolStripMenuItem();
		this.mnuCustomFilter = new System.Windows.Forms.ToolStripMenuItem();
		this.mnuResetFilter = new System.Windows.Forms.ToolStripMenuItem();
		this.mnuFind = new System.Windows.Forms.ToolStripMenuItem();
		this.toolStripSeparator8 = new System.Windows.Forms.ToolStripSeparator();
		this.mnuChangePanelOrientation = new System.Windows.Forms.ToolStripMenuItem();
		((System.ComponentModel.ISupportInitialize)(this.CallsGrid)).BeginInit();
		this.mnuContext.SuspendLayout();
		this.SuspendLayout();
		// 
		// CallsGrid
		// 
		resources.ApplyResources(this.CallsGrid, "CallsGrid");
		this.CallsGrid.AllowUserToAddRows = false;
		this.CallsGrid.AllowUserToDeleteRows = false;
		this.CallsGrid.AllowUserToOrderColumns = true;
		this.CallsGrid.AllowUserToResizeRows = false;
		Style1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
		Style1.BackColor = System.Drawing.SystemColors.Control;
		Style1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(204)));
		Style1.ForeColor = System.Drawing.SystemColors.WindowText;
		Style1.SelectionBackColor = System.Drawing.SystemColors.Highlight;
		Style1.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
		Style1.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
		this.CallsGrid.ColumnHeadersDefaultCellStyle = Style1;
		this.CallsGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
		this.CallsGrid.ContextMenuStrip = this.mnuContext;
		Style2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
		Style2.BackColor = System.Drawing.SystemColors.Window;
		Style2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(204)));
		Style2.ForeColor = System.Drawing.SystemColors.ControlText;
		Style2.SelectionBackColor = System.Drawing.SystemColors.Highlight;
		Style2.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
		Style2.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
		this.CallsGrid.DefaultCellStyle = Style2;
		this.CallsGrid.Name = "CallsGrid";
		this.CallsGrid.ReadOnly = true;
		Style3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
		Style3.BackColor = System.Drawing.SystemColors.Control;
		Style3.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(204)));
		Style3.ForeColor = System.Drawing.SystemColors.WindowText;
		Style3.SelectionBackColor = System.Drawing.SystemColors.Highlight;
		Style3.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
		Style3.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
		this.CallsGrid.RowHeadersDefaultCellStyle = Style3;
		this.CallsGrid.RowHeadersVisible = false;
		// 
		// mnuContext
		// 
		resources.ApplyResources(this.mnuContext, "mnuContext");
		this.mnuContext.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
					this.mnuFilterBySample,
					this.mnuFilterExcludeSample,
					this.mnuCustomFilter,
					this.mnuResetFilter,
					this.mnuFind,
					this.toolStripSeparator8,
					this.mnuChangePanelOrientation});
		this.mnuContext.Name = "FilterMenu";
		// 
		// mnuFilterBySample
		// 
		resources.ApplyResources(this.mnuFilterBySample, "mnuFilterBySample");
		this.mnuFilterBySample.Image = Icons.FilterBySampleIcon();
		this.mnuFilterBySample.Name = "mnuFilterBySample";
		this.mnuFilterBySample.Click += new System.EventHandler(this.FilterBySample_Click);
		// 
		// mnuFilterExcludeSample
		// 
		resources.ApplyResources(this.mnuFilterExcludeSample, "mnuFilterExcludeSample");
		this.mnuFilterExcludeSample.Name = "mnuFilterExcludeSample";
		this.mnuFilterExcludeSample.Click += new System.EventHandler(this.FilterBySample_Click);
		// 
		// mnuCustomFilter
		// 
		resources.ApplyResources(this.mnuCustomFilter, "mnuCustomFilter");
		this.mnuCustomFilter.Image = Icons.FilterEditIcon();
		this.mnuCustomFilter.Name = "mnuCustomFilter";
		this.mnuCustomFilter.Click += new System.EventHandler(this.CustomFilter_Click);
		// 
		// mnuResetFilter
		// 
		resources.ApplyResources(this.mnuResetFilter, "mnuResetFilter");
		this.mnuResetFilter.Image = Icons.ClearFilterIcon();
		this.mnuResetFilter.Name = "mnuResetFilter";
		this.mnuResetFilter.Click += new System.EventHandler(this.ResetFilter_Click);
		// 
		// mnuFind
		// 
		resources.ApplyResources(this.mnuFind, "mnuFind");
		this.mnuFind.Image = Icons.SearchIcon();
		this.mnuFind.Name = "mnuFind";
		this.mnuFind.Click += new System.EventHandler(this.Find_Click);
		// 
		// toolStripSeparator8
		// 
		resources.ApplyResources(this.toolStripSeparator8, "toolStripSeparator8");
		this.toolStripSeparator8.Name = "toolStripSeparator8";
		// 
		// mnuChangePanelOrientation
		// 
		resources.ApplyResources(this.mnuChangePanelOrientation, "mnuChangePanelOrientation");
		this.mnuChangePanelOrientation.Name = "mnuChangePanelOrientation";
		this.mnuChangePanelOrientation.Click += new System.EventHandler((object a, EventArgs e) => { var eventHandler = this.orientationChanged; if (eventHandler != null) orientationChanged(a, e); });
		// 
		// $this
		// 
		resources.ApplyResources(this, "$this");
		this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
		this.Controls.Add(this.CallsGrid);
		this.Name = "CallsTable";
		((System.ComponentModel.ISupportInitialize)(this.CallsGrid)).EndInit();
		this.mnuContext.ResumeLayout(false);
		this.ResumeLayout(false);
	}

	#endregion
	#region События
	/// <summary>
	///  Фильтр изменился
	/// </summary>
	public void AddChangedHandler(EventHandler value){EventHandler eventHandler = this.changed;EventHandler eventHandler2;do {eventHandler2 = eventHandler;EventHandler value2 = (EventHandler)System.Delegate.Combine(eventHandler2, value);eventHandler = System.Threading.Interlocked.CompareExchange<EventHandler>(ref this.changed, value2, eventHandler2);} while (eventHandler != eventHandler2);}
	/// <summary>
	///  Фильтр изменился
	/// </summary>
	public void RemoveChangedHandler(EventHandler value){EventHandler eventHandler = this.changed;EventHandler eventHandler2;do {eventHandler2 = eventHandler;EventHandler value2 = (EventHandler)System.Delegate.Remove(eventHandler2, value);eventHandler = System.Threading.Interlocked.CompareExchange<EventHandler>(ref this.changed, value2, eventHandler2);} while (eventHandler != eventHandler2);}
	/// <summary>
	/// Each add or remove builds a new delegate from the current one and swaps it in with
	/// Interlocked.CompareExchange. It retries if another thread changed the field in the meantime,
	/// so concurrent subscriptions are not lost. The changed accessors above work the same way.
	/// </summary>
	public void AddOrientationChangedHandler(CallsTableControl.OrientationChangedHandler value){CallsTableControl.OrientationChangedHandler eventHandler = this.orientationChanged;CallsTableControl.OrientationChangedHandler eventHandler2;do {eventHandler2 = eventHandler;CallsTableControl.OrientationChangedHandler value2 = (CallsTableControl.OrientationChangedHandler)System.Delegate.Combine(eventHandler2, value);eventHandler = System.Threading.Interlocked.CompareExchange<CallsTableControl.OrientationChangedHandler>(ref this.orientationChanged, value2, eventHandler2);} while (eventHandler != eventHandler2);}
	public void RemoveOrientationChangedHandler(CallsTableControl.OrientationChangedHandler value){CallsTableControl.OrientationChangedHandler eventHandler = this.orientationChanged;CallsTableControl.OrientationChangedHandler eventHandler2;do {eventHandler2 = eventHandler;CallsTableControl.OrientationChangedHandler value2 = (CallsTableControl.OrientationChangedHandler)System.Delegate.Remove(eventHandler2, value);eventHandler = System.Threading.Interlocked.CompareExchange<CallsTableControl.OrientationChangedHandler>(ref this.orientationChanged, value2, eventHandler2);} while (eventHandler != eventHandler2);}
	#endregion
	public System.Data.DataView GetDataView(){return dataView;}
	#region Установщики
	
	public void BindData(DataView value)
	{
		dataView = value;
		CallsGrid.DataSource = dataView;
		try
		{
			// Reading Columns[0] throws when the grid has no columns; the catch lets binding
			// continue and still raise changed. Only the first column gets the 12-hour format with
			// an AM/PM designator.
			if(CallsGrid.Columns[0].ValueType == typeof(DateTime))
			{
				CallsGrid.Columns[0].DefaultCellStyle.Format = "dd/MM/yyyy hh:mm:ss tt";
			}
		}
		catch
		{
			
		}
		
		if(changed != null) changed(this, new System.EventArgs());
	}
	
	public System.String GetFilterDescription()
	{
		return filterDescription;
	}
	
	public void SetFilterDescription(System.String value)
	{
		filterDescription = value;
	}
	
	//созать фильтр по выбранному
	private void FilterBySample_Click(object sender, System.EventArgs e)
	{
		// Only the column of the first selected cell is used, and only the first collected value
		// goes into the filter, so selecting several cells still filters on one value. With no
		// cell selected there is nothing to filter on.
		if (CallsGrid.SelectedCells.Count == 0) return;
		System.Int32 selectedCellCol = CallsGrid.SelectedCells[0].ColumnIndex;
		System.String colName = CallsGrid.Columns[selectedCellCol].Name;
		
		List<System.Object> vals = new List<System.Object>();
		
		foreach( DataGridViewCell item in  CallsGrid.SelectedCells)
		{
			vals.Add( item.Value );
		}
		
		// Single quotes are doubled for the DataView expression syntax, so a value O'Hara in
		// column Name gives [Name]='O''Hara'.
		System.String val3 = System.String.Format("[{0}]='{1}'", colName, vals[0].ToString().Replace("'", "''"));
		if(sender == mnuFilterExcludeSample)
		{
			val3 = "NOT (" + val3 + " )";
		}
		
		System.Data.DataView vw = GetDataView();
		// An empty filter is simply replaced; otherwise the old filter is bracketed and ANDed. For
		// example, with [A]='1' in place, a sample on B gives ([A]='1') AND [B]='2', so each
		// sample narrows the rows further.
		if(vw.RowFilter.Length == 0)
		{
			vw.RowFilter = val3;
		} else {
			vw.RowFilter = System.String.Format("({0}) AND {1}", vw.RowFilter, val3);
		}
		
		if(changed != null) changed(this, new System.EventArgs());
	}
	
	public List<ColumnDescriptor> ColumnInfos = new List<ColumnDescriptor>();
	
	private void CustomFilter_Click(object sender, System.EventArgs e)
	{
		System.Data.DataView vw = GetDataView();
		// Rebuilt from the table's columns on every call, replacing the public list, so it matches
		// the bound table.
		ColumnInfos = new List<ColumnDescriptor>();
		foreach(System.Data.DataColumn column in vw.Table.Columns)
		{
			ColumnInfos.Add(new ColumnDescriptor(column.ColumnName, column.Caption) { ColumnType = column.DataType });
		}

		FilterDialog nvp = new FilterDialog(ColumnInfos, FilterDialog.FilterMode.eAucun);

		// The dialog starts from the current filter, so the user edits it instead of starting
		// over.
		nvp.SetQuery(vw.RowFilter);
		if (nvp.ShowDialog() == DialogResult.OK)
		{
			try
			{
				// An expression the DataView cannot parse throws here; it is reported and the
				// previous filter stays. Changed is raised below even if the dialog was cancelled.
				vw.RowFilter = nvp.GetQuery();
			}
			catch (System.Exception ex)
			{
				ErrorLogger.Report(ex);
			}
		}
		
		if(changed != null) changed(this, new System.EventArgs());
	}
	
	/// <summary>
	/// Сбросить фильтр
	/// </summary>
	private void ResetFilter_Click(object sender, System.EventArgs e)
	{
		// An empty RowFilter removes filtering, so every table row shows again.
		GetDataView().RowFilter = System.String.Empty;
		
		if(changed != null) changed(this, new System.EventArgs());
	}
	
	/// <summary>
	/// Создать свой фильтр
	/// </summary>
	public void TriggerCustomFilter()
	{
		CustomFilter_Click(this, new System.EventArgs());
	}
	
	/// <summary>
	/// Сбросить фильтр
	/// </summary>
	public void TriggerResetFilter()
	{
		ResetFilter_Click(this, new System.EventArgs());
	}
	/// <summary>
	/// Создать фильтр по выбранному
	/// </summary>
	public void TriggerSampleFilter(bool exclude)
	{
		// The handler tells an excluding filter by its sender, so exclude passes the exclude menu item.
		FilterBySample_Click(exclude ? mnuFilterExcludeSample : (object)this, new System.EventArgs());
	}
	#endregion
	
	/// <summary>
	/// Отображает окно поиска.
	/// </summary>
	private void Find_Click(System.Object sender, System.EventArgs e)
	{
		if(findForm == null)
		{
			findForm = new frmFind();
			//описываем делегаты
			findForm.cmdFind.Click += delegate
			{
				System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
				// The search moves away from rowPointer; step is +1 for down and -1 for up.
				System.Int32 rowPointer = 1;
				System.Int32 step = 1;
				System.StringComparison comparer = (findForm.chkMatchCase.Checked ? System.StringComparison.CurrentCulture:System.StringComparison.CurrentCultureIgnoreCase);
				
				
				if(findForm.optUp.Checked) step = -1;
				if(findForm.optStartTop.Checked)
				{
					// The loop starts one step past the pointer, so From top starts at row 0.
					rowPointer = -1;
					
				}
				else if(findForm.optStartCurrent.Checked)
				{
					// With no cell selected there is no current row, and the search starts as From top does.
					rowPointer = CallsGrid.SelectedCells.Count > 0 ? CallsGrid.SelectedCells[0].RowIndex : -1;
				}
				
				System.String SearchCriteria = findForm.txtFindText.Text;
				
				System.Int32 colsNo = CallsGrid.ColumnCount;
				System.Int32 rowsNo = CallsGrid.RowCount;
				
				System.Boolean isfound = false;
				
				// Scans from one step past the pointer to the last or first row, with no
				// wrap-around, checking each row's cells left to right. For example, from current
				// row 3 going down, the scan starts at row 4.
				for(System.Int32 r = rowPointer + step; r < rowsNo && r >= 0; r = r + step)
				{
					for(System.Int32 c = 0; c < colsNo; c++)
					{
						// A substring test using the case rule chosen above. The first hit becomes
						// CurrentCell, which selects it and scrolls to it, and the search ends.
						isfound = CallsGrid[c,r].Value.ToString().IndexOf(SearchCriteria, 0, comparer) >= 0;
						if(isfound)
						{
							CallsGrid.CurrentCell = CallsGrid[c, r];
							return;
						}
					}
				}
				
				// Reached only when no cell in the scanned range matched.
				QuataRo.Dialogs.vDialog.VDialog.Show(StringResources.SearchComplete(), System.Windows.Forms.Application.ProductName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);
				
				return;
			};
			findForm.cmdClose.Click += new System.EventHandler(this.FindClose_Click);
			// Defaults set once when the form is built: search down from the current row. Start
			// from last found is disabled because no last-found position is kept.
			findForm.optStartCurrent.Checked = true;
			findForm.optDown.Checked = true;
			findForm.optStartLastFound.Enabled = false;
			findForm.txtFindText.Focus();
		}
		//Точка отображения
		findForm.Show(this);
	}
	
	/// <summary>
	/// Закрывает окно поиска.
	/// </summary>
	private void FindClose_Click(System.Object sender, System.EventArgs e)
	{
		findForm.Close();
		// Clearing the field makes the next Find build a new form with fresh handlers.
		findForm = null;
	}
	
	#endregion
	
	#region Вложенный класс
	/// <summary>
	/// Describes one table column for FilterDialog: its name, caption and data type.
	/// </summary>
	public sealed class ColumnDescriptor
	{
		public System.String ColumnName;
		public System.String Caption;
		/// <summary>
		/// Stays String unless it is set, as CustomFilter_Click does from the column's DataType.
		/// </summary>
		public System.Type ColumnType = typeof(System.String);

		public ColumnDescriptor()
		{
			
		}
		public ColumnDescriptor(System.String name, System.String caption)
		{
			ColumnName = name;
			Caption = caption;
		}
		
		public override System.String ToString()
		{
			// For Caption Cost and type Decimal, this gives Cost (Decimal).
			return System.String.Format("{0} ({1})", Caption, ColumnType.Name);
		}
	}
	#endregion
}
