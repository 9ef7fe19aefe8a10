// Stand-in for the SourceGrid 4 grids (SourceGrid.DataGrid bound to a DevAge BoundDataView, SourceGrid.Grid
// holding its own cells), drawn by a WinForms DataGridView inside. Grid row 0 is the header row and grid
// column 0 the row-header column (FixedRows/FixedColumns = 1), so data row r / data column c of the view are
// grid position (r + 1, c + 1), as in SourceGrid.
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using SourceGrid.Cells;
using SourceGrid.Cells.Models;

namespace SourceGrid
{
    public struct Position
    {
        private readonly int m_Row;
        private readonly int m_Column;

        public Position(int row, int column)
        {
            m_Row = row;
            m_Column = column;
        }

        public int Row { get { return m_Row; } }
        public int Column { get { return m_Column; } }
    }

    public sealed class Range
    {
        public Range(Position start, Position end)
        {
            Start = start;
            End = end;
        }

        public Position Start { get; private set; }
        public Position End { get; private set; }
    }

    public sealed class PositionCollection : List<Position>
    {
    }

    public sealed class RangeRegion : IEnumerable<Range>
    {
        private readonly List<Range> m_Ranges = new List<Range>();

        internal void Add(Range range) { m_Ranges.Add(range); }

        public int Count { get { return m_Ranges.Count; } }

        public PositionCollection GetCellsPositions()
        {
            PositionCollection positions = new PositionCollection();
            foreach (Range range in m_Ranges)
                for (int r = range.Start.Row; r <= range.End.Row; r++)
                    for (int c = range.Start.Column; c <= range.End.Column; c++)
                        positions.Add(new Position(r, c));
            return positions;
        }

        public IEnumerator<Range> GetEnumerator() { return m_Ranges.GetEnumerator(); }
        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() { return m_Ranges.GetEnumerator(); }
    }

    public enum GridSelectionMode
    {
        Cell,
        Row,
        Column
    }

    public enum CutMode
    {
        None,
        Cut
    }

    public class RangePaintEventArgs : EventArgs
    {
    }

    public sealed class CellContext
    {
        public CellContext(GridVirtual grid, Position position) : this(grid, position, grid.GetCell(position)) { }

        public CellContext(GridVirtual grid, Position position, ICellVirtual cell)
        {
            Grid = grid;
            Position = position;
            Cell = cell;
        }

        public GridVirtual Grid { get; private set; }
        public Position Position { get; private set; }
        public ICellVirtual Cell { get; private set; }

        public object Value
        {
            get { return Cell == null ? null : Cell.Model.ValueModel.GetValue(this); }
            set { Cell.Model.ValueModel.SetValue(this, value); }
        }

        public string DisplayText
        {
            get
            {
                object value = Value;
                return value == null || value == DBNull.Value ? string.Empty : value.ToString();
            }
        }
    }

    /// <summary>Values of a range of cells, for the clipboard.</summary>
    public sealed class RangeData
    {
        private string[,] m_Values;

        public static RangeData LoadData(GridVirtual grid, Range range, CutMode mode)
        {
            RangeData data = new RangeData();
            data.m_Values = new string[range.End.Row - range.Start.Row + 1, range.End.Column - range.Start.Column + 1];
            for (int r = range.Start.Row; r <= range.End.Row; r++)
                for (int c = range.Start.Column; c <= range.End.Column; c++)
                    data.m_Values[r - range.Start.Row, c - range.Start.Column] = new CellContext(grid, new Position(r, c)).DisplayText;
            return data;
        }

        /// <summary>Puts the values on the clipboard as tab-separated text, one line per row.</summary>
        public static void ClipboardSetData(RangeData data)
        {
            Clipboard.SetText(data.ToString());
        }

        public override string ToString()
        {
            StringBuilder sb = new StringBuilder();
            for (int r = 0; r < m_Values.GetLength(0); r++)
            {
                for (int c = 0; c < m_Values.GetLength(1); c++)
                {
                    if (c > 0) sb.Append('\t');
                    sb.Append(m_Values[r, c]);
                }
                sb.Append("\r\n");
            }
            return sb.ToString();
        }
    }

    /// <summary>Common part of the grids: sizes, fixed rows/columns, cells and selection.</summary>
    public abstract class GridVirtual : UserControl
    {
        private int m_FixedRows;
        private int m_FixedColumns;

        public int FixedRows { get { return m_FixedRows; } set { m_FixedRows = value; } }
        public int FixedColumns { get { return m_FixedColumns; } set { m_FixedColumns = value; } }
        public bool EnableSort { get; set; }
        public string DeleteQuestionMessage { get; set; }
        public string ToolTipText { get; set; }
        public virtual GridSelectionMode SelectionMode { get; set; }

        public ColumnsBase Columns { get { return GetColumnsBase(); } }
        public RowsBase Rows { get { return GetRowsBase(); } }

        protected abstract ColumnsBase GetColumnsBase();
        protected abstract RowsBase GetRowsBase();

        public abstract ICellVirtual GetCell(Position position);

        public ICellVirtual GetCell(int row, int column)
        {
            return GetCell(new Position(row, column));
        }
    }

    public abstract class ColumnsBase
    {
        public abstract int Count { get; }
        public abstract int GetWidth(int index);
    }

    public abstract class RowsBase
    {
        public abstract int Count { get; }
    }

    public delegate bool ConditionEvaluate(DataGridColumn column, int gridRow, object itemRow);

    public sealed class DataGridColumn
    {
        private readonly DataGrid m_Grid;
        private readonly DataGridViewColumn m_Inner;
        private readonly Cell m_HeaderCell;
        private readonly Cell m_DataCell;
        private readonly List<SourceGrid.Conditions.ConditionView> m_Conditions = new List<SourceGrid.Conditions.ConditionView>();

        internal DataGridColumn(DataGrid grid, int index, DataGridViewColumn inner, string propertyName)
        {
            m_Grid = grid;
            Index = index;
            m_Inner = inner;
            PropertyName = propertyName;
            ValueHolder header = new ValueHolder();
            header.Value = propertyName;
            m_HeaderCell = new Cell(header);
            m_HeaderCell.Model.Changed = RefreshHeader;
            m_DataCell = propertyName == null ? new Cell() : new Cell(new DataViewValueModel(propertyName));
        }

        public int Index { get; private set; }
        public string PropertyName { get; private set; }
        public Cell HeaderCell { get { return m_HeaderCell; } }
        internal Cell DataCell { get { return m_DataCell; } }
        internal DataGridViewColumn Inner { get { return m_Inner; } }
        public List<SourceGrid.Conditions.ConditionView> Conditions { get { return m_Conditions; } }

        public int Width
        {
            get { return m_Inner == null ? m_Grid.Inner.RowHeadersWidth : m_Inner.Width; }
            set { if (m_Inner == null) m_Grid.Inner.RowHeadersWidth = Math.Max(value, 4); else m_Inner.Width = value; }
        }

        private void RefreshHeader()
        {
            if (m_Inner != null)
            {
                object text = new CellContext(m_Grid, new Position(0, Index), m_HeaderCell).Value;
                m_Inner.HeaderText = text == null ? string.Empty : text.ToString();
            }
        }
    }

    public sealed class DataGridColumns : ColumnsBase, IEnumerable<DataGridColumn>
    {
        private readonly DataGrid m_Grid;
        internal readonly List<DataGridColumn> Items = new List<DataGridColumn>();

        internal DataGridColumns(DataGrid grid) { m_Grid = grid; }

        public override int Count { get { return Items.Count; } }
        public DataGridColumn this[int index] { get { return Items[index]; } }

        public override int GetWidth(int index) { return Items[index].Width; }

        public void Clear()
        {
            Items.Clear();
            m_Grid.Inner.DataSource = null;
            m_Grid.Inner.Columns.Clear();
        }

        public void HideColumn(int index)
        {
            if (Items[index].Inner != null) Items[index].Inner.Visible = false;
        }

        public void AutoSizeView()
        {
            m_Grid.Inner.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells);
        }

        public IEnumerator<DataGridColumn> GetEnumerator() { return Items.GetEnumerator(); }
        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() { return Items.GetEnumerator(); }
    }

    public sealed class DataGridRows : RowsBase
    {
        private readonly DataGrid m_Grid;

        internal DataGridRows(DataGrid grid) { m_Grid = grid; }

        /// <summary>The header row plus one row per row of the view.</summary>
        public override int Count { get { return m_Grid.DataSource == null ? 1 : m_Grid.DataSource.DataView.Count + 1; } }

        public object IndexToDataSourceRow(int gridRow)
        {
            if (m_Grid.DataSource == null || gridRow < 1 || gridRow > m_Grid.DataSource.DataView.Count) return null;
            return m_Grid.DataSource.DataView[gridRow - 1];
        }

        public void SetHeight(int gridRow, int height)
        {
            if (gridRow == 0)
            {
                m_Grid.Inner.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.EnableResizing;
                m_Grid.Inner.ColumnHeadersHeight = height;
            }
            else if (gridRow - 1 < m_Grid.Inner.Rows.Count)
            {
                m_Grid.Inner.Rows[gridRow - 1].Height = height;
            }
        }
    }

    public sealed class Selection
    {
        private readonly DataGrid m_Grid;

        internal Selection(DataGrid grid) { m_Grid = grid; }

        public bool EnableMultiSelection
        {
            get { return m_Grid.Inner.MultiSelect; }
            set { m_Grid.Inner.MultiSelect = value; }
        }

        /// <summary>Grid position of the current cell; (-1, -1) when there is none.</summary>
        public Position ActivePosition
        {
            get
            {
                DataGridViewCell cell = m_Grid.Inner.CurrentCell;
                return cell == null ? new Position(-1, -1) : new Position(cell.RowIndex + 1, cell.ColumnIndex + 1);
            }
        }

        public bool Focus(Position position, bool resetSelection)
        {
            if (position.Row < 1 || position.Column < 1) return false;
            if (resetSelection) m_Grid.Inner.ClearSelection();
            m_Grid.Inner.CurrentCell = m_Grid.Inner[position.Column - 1, position.Row - 1];
            return true;
        }

        /// <summary>One single-cell range per selected cell, or one whole-row range per selected row.</summary>
        public RangeRegion GetSelectionRegion()
        {
            RangeRegion region = new RangeRegion();
            DataGridView inner = m_Grid.Inner;
            if (inner.SelectionMode == DataGridViewSelectionMode.FullRowSelect)
            {
                List<int> rows = new List<int>();
                foreach (DataGridViewRow row in inner.SelectedRows) rows.Add(row.Index);
                rows.Sort();
                foreach (int r in rows)
                    region.Add(new Range(new Position(r + 1, 1), new Position(r + 1, inner.ColumnCount)));
            }
            else
            {
                foreach (DataGridViewCell cell in inner.SelectedCells)
                    region.Add(new Range(new Position(cell.RowIndex + 1, cell.ColumnIndex + 1), new Position(cell.RowIndex + 1, cell.ColumnIndex + 1)));
            }
            return region;
        }
    }

    /// <summary>Grid showing the rows of a BoundDataView, one column per column of its table.</summary>
    public class DataGrid : GridVirtual
    {
        internal readonly DataGridView Inner = new DataGridView();
        private readonly DataGridColumns m_Columns;
        private readonly DataGridRows m_Rows;
        private readonly Selection m_Selection;
        private readonly Cell m_RowHeaderCell = new Cell();
        private DevAge.ComponentModel.BoundDataView m_DataSource;

        public DataGrid()
        {
            m_Columns = new DataGridColumns(this);
            m_Rows = new DataGridRows(this);
            m_Selection = new Selection(this);
            Inner.Dock = DockStyle.Fill;
            Inner.ReadOnly = true;
            Inner.AllowUserToAddRows = false;
            Inner.AllowUserToDeleteRows = false;
            Inner.AutoGenerateColumns = true;
            Inner.DoubleClick += delegate(object sender, EventArgs e) { OnDoubleClick(e); };
            Inner.CellFormatting += Inner_CellFormatting;
            Controls.Add(Inner);
        }

        public new DataGridColumns Columns { get { return m_Columns; } }
        public new DataGridRows Rows { get { return m_Rows; } }
        protected override ColumnsBase GetColumnsBase() { return m_Columns; }
        protected override RowsBase GetRowsBase() { return m_Rows; }
        public Selection Selection { get { return m_Selection; } }

        public override GridSelectionMode SelectionMode
        {
            get { return base.SelectionMode; }
            set
            {
                base.SelectionMode = value;
                Inner.SelectionMode = value == GridSelectionMode.Row ? DataGridViewSelectionMode.FullRowSelect
                    : value == GridSelectionMode.Column ? DataGridViewSelectionMode.FullColumnSelect : DataGridViewSelectionMode.CellSelect;
            }
        }

        protected override void OnContextMenuStripChanged(EventArgs e)
        {
            Inner.ContextMenuStrip = ContextMenuStrip;
            base.OnContextMenuStripChanged(e);
        }

        /// <summary>Binding builds column 0 (row headers) and one column per column of the view's table.</summary>
        public DevAge.ComponentModel.BoundDataView DataSource
        {
            get { return m_DataSource; }
            set
            {
                m_DataSource = value;
                m_Columns.Items.Clear();
                Inner.DataSource = null;
                Inner.Columns.Clear();
                if (value == null) return;
                Inner.DataSource = value.DataView;
                m_Columns.Items.Add(new DataGridColumn(this, 0, null, null));
                foreach (DataColumn column in value.DataTable.Columns)
                {
                    DataGridViewColumn inner = Inner.Columns[column.ColumnName];
                    if (!EnableSort && inner != null) inner.SortMode = DataGridViewColumnSortMode.NotSortable;
                    m_Columns.Items.Add(new DataGridColumn(this, m_Columns.Items.Count, inner, column.ColumnName));
                }
            }
        }

        /// <summary>The DataRowViews of the rows holding selected cells, in grid order.</summary>
        public object[] SelectedDataRows
        {
            get
            {
                SortedDictionary<int, object> rows = new SortedDictionary<int, object>();
                foreach (DataGridViewCell cell in Inner.SelectedCells)
                    rows[cell.RowIndex] = Rows.IndexToDataSourceRow(cell.RowIndex + 1);
                return new List<object>(rows.Values).ToArray();
            }
        }

        public override ICellVirtual GetCell(Position position)
        {
            if (position.Column < 0 || position.Column >= m_Columns.Count || position.Row < 0 || position.Row >= m_Rows.Count) return null;
            if (position.Column == 0) return m_RowHeaderCell;
            return position.Row == 0 ? m_Columns[position.Column].HeaderCell : m_Columns[position.Column].DataCell;
        }

        private void Inner_CellFormatting(object sender, DataGridViewCellFormattingEventArgs e)
        {
            if (e.RowIndex < 0 || e.ColumnIndex < 0 || e.ColumnIndex + 1 >= m_Columns.Count) return;
            DataGridColumn column = m_Columns[e.ColumnIndex + 1];
            object item = Rows.IndexToDataSourceRow(e.RowIndex + 1);
            foreach (SourceGrid.Conditions.ConditionView condition in column.Conditions)
            {
                if (condition != null && condition.Evaluate(column, e.RowIndex + 1, item))
                {
                    if (!condition.BackColor.IsEmpty) e.CellStyle.BackColor = condition.BackColor;
                    if (!condition.ForeColor.IsEmpty) e.CellStyle.ForeColor = condition.ForeColor;
                }
            }
        }
    }

    /// <summary>Grid holding its own cells (filled in code, not drawn here).</summary>
    public class Grid : UserControl
    {
        private Cell[,] m_Cells = new Cell[0, 0];

        public int RowsCount { get { return m_Cells.GetLength(0); } }
        public int ColumnsCount { get { return m_Cells.GetLength(1); } }

        public void Redim(int rows, int columns)
        {
            Cell[,] cells = new Cell[rows, columns];
            for (int r = 0; r < rows; r++)
                for (int c = 0; c < columns; c++)
                    cells[r, c] = r < RowsCount && c < ColumnsCount ? m_Cells[r, c] : new Cell();
            m_Cells = cells;
        }

        public int FixedRows { get; set; }
        public int FixedColumns { get; set; }

        public Cell this[int row, int column] { get { return m_Cells[row, column]; } }
    }
}

namespace SourceGrid.Conditions
{
    /// <summary>Colours the cells of a column whose row the evaluate function accepts.</summary>
    public sealed class ConditionView
    {
        private readonly ConditionEvaluate m_Evaluate;

        public ConditionView(System.Drawing.Color backColor, System.Drawing.Color foreColor, ConditionEvaluate evaluate)
        {
            BackColor = backColor;
            ForeColor = foreColor;
            m_Evaluate = evaluate;
        }

        public System.Drawing.Color BackColor { get; private set; }
        public System.Drawing.Color ForeColor { get; private set; }

        public bool Evaluate(DataGridColumn column, int gridRow, object itemRow)
        {
            return m_Evaluate != null && m_Evaluate(column, gridRow, itemRow);
        }
    }
}

namespace SourceGrid.Exporter
{
    public enum ExportHTMLMode
    {
        All,
        GridData
    }

    /// <summary>Writes the grid as an HTML table into the stream (header row as th cells).</summary>
    public sealed class HTML
    {
        private readonly ExportHTMLMode m_Mode;
        private readonly System.IO.Stream m_Stream;

        public HTML(ExportHTMLMode mode, string tempPath, string imagesPrefix, System.IO.Stream stream)
        {
            m_Mode = mode;
            m_Stream = stream;
        }

        public void Export(DataGrid grid)
        {
            System.IO.StreamWriter writer = new System.IO.StreamWriter(m_Stream, new UTF8Encoding(false));
            if (m_Mode == ExportHTMLMode.All)
                writer.Write("<html><head><meta http-equiv=\"Content-Type\" content=\"text/html; charset=utf-8\"></head><body>");
            writer.Write("<table border=\"1\" cellspacing=\"0\">");
            for (int r = 0; r < grid.Rows.Count; r++)
            {
                writer.Write("<tr>");
                for (int c = grid.FixedColumns; c < grid.Columns.Count; c++)
                {
                    DataGridColumn column = grid.Columns[c];
                    if (column.Inner != null && !column.Inner.Visible) continue;
                    string tag = r < grid.FixedRows ? "th" : "td";
                    writer.Write("<{0}>{1}</{0}>", tag, System.Net.WebUtility.HtmlEncode(new CellContext(grid, new Position(r, c)).DisplayText));
                }
                writer.Write("</tr>");
            }
            writer.Write("</table>");
            if (m_Mode == ExportHTMLMode.All) writer.Write("</body></html>");
            writer.Flush();
        }
    }
}
