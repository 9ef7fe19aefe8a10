// Stand-in for DevAge.ComponentModel.BoundDataView (DevAge library of SourceGrid): a DataView wrapper that
// a SourceGrid.DataGrid binds to. The Allow* switches are the wrapper's own (what the grid lets the user do);
// code still edits the rows through the view.
namespace DevAge.ComponentModel
{
    public class BoundDataView
    {
        private readonly System.Data.DataView m_View;

        public BoundDataView(System.Data.DataView view)
        {
            m_View = view;
        }

        public System.Data.DataView DataView { get { return m_View; } }

        public System.Data.DataTable DataTable { get { return m_View.Table; } }

        public bool AllowNew { get; set; } = true;

        public bool AllowDelete { get; set; } = true;

        public bool AllowEdit { get; set; } = true;
    }
}
