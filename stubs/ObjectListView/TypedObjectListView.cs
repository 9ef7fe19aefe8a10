// Stand-in for the ObjectListView library's typed wrappers (namespace BrightIdeasSoftware): TypedObjectListView(Of T)
// and TypedColumn(Of T) give typed access to an ObjectListView's models, columns and check-state delegates.
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

namespace BrightIdeasSoftware
{
    public class TypedObjectListView<T>
    {
        public delegate CheckState TypedCheckStateGetterDelegate(T rowObject);
        public delegate CheckState TypedCheckStatePutterDelegate(T rowObject, CheckState newValue);

        private TypedCheckStateGetterDelegate checkStateGetter;
        private TypedCheckStatePutterDelegate checkStatePutter;

        public TypedObjectListView(ObjectListView olv) { ListView = olv; }

        public ObjectListView ListView { get; set; }

        public virtual T SelectedObject
        {
            get => (T)ListView.SelectedObject;
            set => ListView.SelectedObject = value;
        }

        public virtual IList<T> SelectedObjects
        {
            get => ListView.SelectedObjects.Cast<T>().ToList();
            set => ListView.SelectedObjects = (IList)value;
        }

        public virtual IList<T> Objects => ListView.Objects.Cast<T>().ToList();

        public virtual IList<T> CheckedObjects
        {
            get => ListView.CheckedObjects.Cast<T>().ToList();
            set => ListView.CheckedObjects = (IList)value;
        }

        public virtual T CheckedObject
        {
            get => (T)ListView.CheckedObject;
            set => ListView.CheckedObject = value;
        }

        public virtual T GetModelObject(int index) => (T)ListView.GetModelObject(index);

        public TypedColumn<T> GetColumn(int i) => new TypedColumn<T>(ListView.GetColumn(i));
        public TypedColumn<T> GetColumn(string name) => new TypedColumn<T>(ListView.GetColumn(name));

        public TypedCheckStateGetterDelegate CheckStateGetter
        {
            get => checkStateGetter;
            set
            {
                checkStateGetter = value;
                ListView.CheckStateGetter = value == null ? (CheckStateGetterDelegate)null : x => value((T)x);
            }
        }

        public TypedCheckStatePutterDelegate CheckStatePutter
        {
            get => checkStatePutter;
            set
            {
                checkStatePutter = value;
                ListView.CheckStatePutter = value == null ? (CheckStatePutterDelegate)null : (x, s) => value((T)x, s);
            }
        }
    }

    public class TypedColumn<T>
    {
        public delegate object TypedAspectGetterDelegate(T rowObject);
        public delegate void TypedAspectPutterDelegate(T rowObject, object newValue);
        public delegate object TypedImageGetterDelegate(T rowObject);

        private readonly OLVColumn column;

        public TypedColumn(OLVColumn column) { this.column = column; }

        public TypedAspectGetterDelegate AspectGetter
        {
            set => column.AspectGetter = value == null ? (AspectGetterDelegate)null : x => value((T)x);
        }

        public TypedAspectPutterDelegate AspectPutter
        {
            set => column.AspectPutter = value == null ? (AspectPutterDelegate)null : (x, v) => value((T)x, v);
        }

        public TypedImageGetterDelegate ImageGetter
        {
            set => column.ImageGetter = value == null ? (ImageGetterDelegate)null : x => value((T)x);
        }
    }
}
