// Stand-in for the ObjectListView library's OLVColumn (namespace BrightIdeasSoftware): a ColumnHeader that reads its
// cell value from the row's model object by AspectName (property, field or method path) or an AspectGetter.
using System;
using System.Collections;
using System.ComponentModel;
using System.Data;
using System.Globalization;
using System.Reflection;
using System.Windows.Forms;

namespace BrightIdeasSoftware
{
    public class OLVColumn : ColumnHeader
    {
        public OLVColumn() { }
        public OLVColumn(string title, string aspect) { Text = title; AspectName = aspect; }

        public string AspectName { get; set; }
        public AspectGetterDelegate AspectGetter { get; set; }
        public AspectPutterDelegate AspectPutter { get; set; }
        public AspectToStringConverterDelegate AspectToStringConverter { get; set; }
        public string AspectToStringFormat { get; set; }
        public ImageGetterDelegate ImageGetter { get; set; }
        public string ImageAspectName { get; set; }
        public IRenderer Renderer { get; set; }
        public bool IsEditable { get; set; } = true;
        public bool FillsFreeSpace { get; set; }
        public int FreeSpaceProportion { get; set; } = 1;
        public bool UseInitialLetterForGroup { get; set; }
        public bool IsVisible { get; set; } = true;
        public int MinimumWidth { get; set; } = -1;
        public int MaximumWidth { get; set; } = -1;
        public bool WordWrap { get; set; }
        public bool AutoCompleteEditor { get; set; } = true;
        public AutoCompleteMode AutoCompleteEditorMode { get; set; } = AutoCompleteMode.Append;
        public bool Sortable { get; set; } = true;
        public bool Searchable { get; set; } = true;
        public bool Hideable { get; set; } = true;
        public bool Groupable { get; set; } = true;
        public bool CheckBoxes { get; set; }
        public bool IsTileViewColumn { get; set; }
        public SortOrder SortOrder { get; set; }

        /// <summary>The cell value of the given row object.</summary>
        public object GetValue(object rowObject)
        {
            if (rowObject == null) return null;
            if (AspectGetter != null) return AspectGetter(rowObject);
            return Munge(rowObject, AspectName);
        }

        /// <summary>The cell text of the given row object.</summary>
        public string GetStringValue(object rowObject) => ValueToString(GetValue(rowObject));

        public string ValueToString(object value)
        {
            if (AspectToStringConverter != null) return AspectToStringConverter(value) ?? "";
            if (value == null || value is DBNull) return "";
            if (!string.IsNullOrEmpty(AspectToStringFormat))
                return string.Format(CultureInfo.CurrentCulture, AspectToStringFormat, value);
            return Convert.ToString(value, CultureInfo.CurrentCulture);
        }

        public object GetImage(object rowObject)
        {
            if (ImageGetter != null) return ImageGetter(rowObject);
            if (!string.IsNullOrEmpty(ImageAspectName)) return Munge(rowObject, ImageAspectName);
            return null;
        }

        /// <summary>Stores an edited value in the row object (AspectPutter, else the AspectName property or field).</summary>
        public void PutValue(object rowObject, object newValue)
        {
            if (rowObject == null) return;
            if (AspectPutter != null) { AspectPutter(rowObject, newValue); return; }
            if (string.IsNullOrEmpty(AspectName)) return;
            string[] parts = AspectName.Split('.');
            object target = rowObject;
            for (int i = 0; i < parts.Length - 1 && target != null; i++) target = GetMember(target, parts[i]);
            if (target == null) return;
            string last = parts[parts.Length - 1];
            const BindingFlags flags = BindingFlags.Public | BindingFlags.Instance | BindingFlags.IgnoreCase;
            PropertyInfo pi = target.GetType().GetProperty(last, flags);
            if (pi != null && pi.CanWrite) { pi.SetValue(target, ConvertTo(newValue, pi.PropertyType), null); return; }
            FieldInfo fi = target.GetType().GetField(last, flags);
            if (fi != null) { fi.SetValue(target, ConvertTo(newValue, fi.FieldType)); return; }
            if (target is DataRowView drv) drv[last] = newValue ?? DBNull.Value;
            else if (target is IDictionary dict) dict[last] = newValue;
        }

        private static object ConvertTo(object value, Type type)
        {
            if (value == null || type.IsInstanceOfType(value)) return value;
            Type t = Nullable.GetUnderlyingType(type) ?? type;
            if (t.IsEnum) return value is string s ? Enum.Parse(t, s) : Enum.ToObject(t, value);
            return Convert.ChangeType(value, t, CultureInfo.CurrentCulture);
        }

        internal static object Munge(object target, string path)
        {
            if (string.IsNullOrEmpty(path)) return null;
            foreach (string part in path.Split('.'))
            {
                if (target == null) return null;
                target = GetMember(target, part);
            }
            return target;
        }

        private static object GetMember(object target, string name)
        {
            const BindingFlags flags = BindingFlags.Public | BindingFlags.Instance | BindingFlags.IgnoreCase;
            Type type = target.GetType();
            PropertyInfo pi = type.GetProperty(name, flags, null, null, Type.EmptyTypes, null);
            if (pi != null) return pi.GetValue(target, null);
            FieldInfo fi = type.GetField(name, flags);
            if (fi != null) return fi.GetValue(target);
            MethodInfo mi = type.GetMethod(name, flags, null, Type.EmptyTypes, null);
            if (mi != null) return mi.Invoke(target, null);
            if (target is DataRowView drv) return drv.Row.Table.Columns.Contains(name) ? drv[name] : null;
            if (target is DataRow dr) return dr.Table.Columns.Contains(name) ? dr[name] : null;
            if (target is IDictionary dict) return dict.Contains(name) ? dict[name] : null;
            return null;
        }
    }
}
