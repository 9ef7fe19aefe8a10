// Stand-in for DevAge.ComponentModel.BoundDataView (DevAge library of SourceGrid): a DataView wrapper that
// a SourceGrid.DataGrid binds to, with the Allow* switches passed on to the view.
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

        public bool AllowNew { get { return m_View.AllowNew; } set { m_View.AllowNew = value; } }

        public bool AllowDelete { get { return m_View.AllowDelete; } set { m_View.AllowDelete = value; } }

        public bool AllowEdit { get { return m_View.AllowEdit; } set { m_View.AllowEdit = value; } }
    }
}
