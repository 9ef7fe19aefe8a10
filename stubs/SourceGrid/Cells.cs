// Stand-in for SourceGrid's cell and model types: a cell carries a model container whose value model
// gives the cell's value for a CellContext (grid + position).
namespace SourceGrid.Cells.Models
{
    public interface IModel
    {
    }

    public interface IValueModel : IModel
    {
        object GetValue(SourceGrid.CellContext context);
        void SetValue(SourceGrid.CellContext context, object value);
    }

    public sealed class ModelContainer
    {
        private IValueModel m_ValueModel;
        internal System.Action Changed;

        public ModelContainer(IValueModel valueModel)
        {
            m_ValueModel = valueModel;
        }

        public IValueModel ValueModel { get { return m_ValueModel; } }

        /// <summary>A value model added replaces the current one.</summary>
        public void AddModel(IModel model)
        {
            if (model is IValueModel)
            {
                m_ValueModel = (IValueModel)model;
                if (Changed != null) Changed();
            }
        }
    }

    /// <summary>Value kept in the cell itself.</summary>
    internal sealed class ValueHolder : IValueModel
    {
        internal object Value;
        public object GetValue(SourceGrid.CellContext context) { return Value; }
        public void SetValue(SourceGrid.CellContext context, object value) { Value = value; }
    }

    /// <summary>Value read from the row of the grid's bound view.</summary>
    internal sealed class DataViewValueModel : IValueModel
    {
        private readonly string m_Column;
        internal DataViewValueModel(string column) { m_Column = column; }

        public object GetValue(SourceGrid.CellContext context)
        {
            System.Data.DataRowView row = ((SourceGrid.DataGrid)context.Grid).Rows.IndexToDataSourceRow(context.Position.Row) as System.Data.DataRowView;
            return row == null ? null : row[m_Column];
        }

        public void SetValue(SourceGrid.CellContext context, object value)
        {
            System.Data.DataRowView row = (System.Data.DataRowView)((SourceGrid.DataGrid)context.Grid).Rows.IndexToDataSourceRow(context.Position.Row);
            row[m_Column] = value;
        }
    }
}

namespace SourceGrid.Cells
{
    public interface ICellVirtual
    {
        SourceGrid.Cells.Models.ModelContainer Model { get; }
    }

    public class Cell : ICellVirtual
    {
        private readonly SourceGrid.Cells.Models.ModelContainer m_Model;

        public Cell() : this(new SourceGrid.Cells.Models.ValueHolder()) { }

        internal Cell(SourceGrid.Cells.Models.IValueModel valueModel)
        {
            m_Model = new SourceGrid.Cells.Models.ModelContainer(valueModel);
        }

        public SourceGrid.Cells.Models.ModelContainer Model { get { return m_Model; } }

        /// <summary>Value of a cell that keeps its own value (Grid cells).</summary>
        public object Value
        {
            get { return m_Model.ValueModel.GetValue(null); }
            set { m_Model.ValueModel.SetValue(null, value); }
        }
    }
}

namespace SourceGrid.Cells.Editors
{
    /// <summary>Base of the cell editors; the grids here are read-only and use none.</summary>
    public abstract class EditorBase
    {
    }
}
