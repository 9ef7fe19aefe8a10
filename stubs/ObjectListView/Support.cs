// Stand-in for part of the ObjectListView library (namespace BrightIdeasSoftware): delegates, event data, list item,
// adornments and renderers the parts use. Written from the callers; the renderers only carry their settings.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace BrightIdeasSoftware
{
    public delegate object AspectGetterDelegate(object rowObject);
    public delegate void AspectPutterDelegate(object rowObject, object newValue);
    public delegate string AspectToStringConverterDelegate(object value);
    public delegate object ImageGetterDelegate(object rowObject);
    public delegate CheckState CheckStateGetterDelegate(object rowObject);
    public delegate CheckState CheckStatePutterDelegate(object rowObject, CheckState newValue);
    public delegate void CellEditEventHandler(object sender, CellEditEventArgs e);

    /// <summary>A row of an ObjectListView: the ListViewItem that shows one model object.</summary>
    public class OLVListItem : ListViewItem
    {
        public OLVListItem(object rowObject) { RowObject = rowObject; }
        public object RowObject { get; set; }
    }

    /// <summary>Data of the cell edit events. Handlers may swap the Control or cancel the edit.</summary>
    public class CellEditEventArgs : EventArgs
    {
        public CellEditEventArgs(OLVColumn column, Control control, Rectangle cellBounds, OLVListItem item, int subItemIndex)
        {
            Column = column; Control = control; CellBounds = cellBounds; ListViewItem = item; SubItemIndex = subItemIndex;
            RowObject = item?.RowObject;
            Value = column?.GetValue(RowObject);
        }
        public bool Cancel { get; set; }
        public Control Control { get; set; }
        public OLVColumn Column { get; }
        public object RowObject { get; }
        public OLVListItem ListViewItem { get; }
        public int SubItemIndex { get; }
        public object Value { get; }
        public object NewValue { get; set; }
        public Rectangle CellBounds { get; }
        public ObjectListView ListView { get; internal set; }
    }

    public class FormatRowEventArgs : EventArgs
    {
        public ObjectListView ListView { get; internal set; }
        public OLVListItem Item { get; internal set; }
        public object Model => Item?.RowObject;
        public int RowIndex { get; internal set; }
        public int DisplayIndex => RowIndex;
        public bool UseCellFormatEvents { get; set; }
    }

    /// <summary>Text drawn over the list (settings only in this stand-in).</summary>
    public class TextAdornment
    {
        public string Text { get; set; }
        public Font Font { get; set; }
        public Color TextColor { get; set; } = Color.DarkBlue;
        public Color BackColor { get; set; } = Color.Empty;
        public Color BorderColor { get; set; } = Color.Empty;
        public float BorderWidth { get; set; }
        public ContentAlignment Alignment { get; set; } = ContentAlignment.BottomRight;
        public int Transparency { get; set; } = 128;
        public float Rotation { get; set; }
    }

    public class TextOverlay : TextAdornment { }

    public interface IRenderer { }

    public class AbstractRenderer : IRenderer { }

    public class BaseRenderer : AbstractRenderer
    {
        public bool UseGdiTextRendering { get; set; } = true;
        public bool CanWrap { get; set; }
    }

    /// <summary>Renderer that marks the text a TextMatchFilter finds (settings only in this stand-in).</summary>
    public class HighlightTextRenderer : BaseRenderer
    {
        public HighlightTextRenderer() { }
        public HighlightTextRenderer(TextMatchFilter filter) { Filter = filter; }
        public TextMatchFilter Filter { get; set; }
        public Brush FillBrush { get; set; }
        public Pen FramePen { get; set; }
        public float CornerRoundness { get; set; } = 3f;
        public bool UseRoundedRectangle { get; set; } = true;
    }

    /// <summary>Labels of the column filter menu.</summary>
    public class FilterMenuBuilder
    {
        public static string APPLY_LABEL = "Apply";
        public static string CLEAR_ALL_FILTERS_LABEL = "Clear All Filters";
        public static string FILTERING_LABEL = "Filtering";
        public static string SELECT_ALL_LABEL = "Select All";
    }

    /// <summary>Compares model objects by reference, so that models with their own Equals stay apart.</summary>
    internal sealed class RefComparer : IEqualityComparer<object>
    {
        public static readonly RefComparer Instance = new RefComparer();
        public new bool Equals(object x, object y) => ReferenceEquals(x, y);
        public int GetHashCode(object obj) => RuntimeHelpers.GetHashCode(obj);
    }
}
