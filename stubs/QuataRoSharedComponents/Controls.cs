// Replacement of the vendor's QuataRo.Shared.Components UI pieces: a caption bar (FrameBar), cue texts (CueProvider),
// a progress bar with a task-bar state (Windows7ProgressBar), a combo box that shows several columns of its items
// (MultiColumnComboBox), a text box for IP addresses and directory numbers (TextBoxIP) and a command-link button.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Net;
using System.Text.RegularExpressions;
using System.Windows.Forms;

namespace QuataRo.Shared.Components.UI
{
    /// <summary>A caption line: the text followed by a rule to the right edge.</summary>
    public class FrameBar : Control
    {
        public FrameBar()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw | ControlStyles.UserPaint, true);
            TabStop = false;
        }

        protected override void OnTextChanged(EventArgs e) { base.OnTextChanged(e); Invalidate(); }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            using (Font bold = new Font(Font, FontStyle.Bold))
            {
                Size size = TextRenderer.MeasureText(e.Graphics, Text ?? string.Empty, bold);
                TextRenderer.DrawText(e.Graphics, Text, bold, new Point(0, (Height - size.Height) / 2), ForeColor);
                int y = Height / 2;
                e.Graphics.DrawLine(SystemPens.ControlDark, size.Width + 4, y, Width - 1, y);
            }
        }
    }

    /// <summary>Shows a grey hint inside an empty text box while it has no focus.</summary>
    [ProvideProperty("CueText", typeof(Control))]
    public class CueProvider : Component, IExtenderProvider, ISupportInitialize
    {
        private readonly Dictionary<TextBoxBase, Label> _cues = new Dictionary<TextBoxBase, Label>();

        public CueProvider() { }
        public CueProvider(IContainer container) { if (container != null) container.Add(this); }

        public bool CanExtend(object extendee) { return extendee is TextBoxBase; }

        public void BeginInit() { }
        public void EndInit() { }

        public string GetCueText(Control control)
        {
            Label l;
            return control is TextBoxBase && _cues.TryGetValue((TextBoxBase)control, out l) ? l.Text : string.Empty;
        }

        public void SetCueText(Control control, string text)
        {
            TextBoxBase box = control as TextBoxBase;
            if (box == null) return;
            Label cue;
            if (!_cues.TryGetValue(box, out cue))
            {
                cue = new Label { AutoSize = true, ForeColor = SystemColors.GrayText, BackColor = Color.Transparent, Location = new Point(1, 1) };
                cue.Click += (s, e) => box.Focus();
                box.Controls.Add(cue);
                _cues[box] = cue;
                EventHandler update = (s, e) => cue.Visible = box.TextLength == 0 && !box.Focused;
                box.TextChanged += update;
                box.GotFocus += update;
                box.LostFocus += update;
            }
            cue.Text = text ?? string.Empty;
            cue.Visible = box.TextLength == 0 && !box.Focused;
        }
    }

    public enum ProgressBarState { Normal = 1, Error = 2, Pause = 3 }

    /// <summary>A progress bar that also reports its state; the task-bar button is not shown here (no Windows shell).</summary>
    public class Windows7ProgressBar : ProgressBar
    {
        public bool ShowInTaskbar { get; set; }
        public ProgressBarState State { get; set; } = ProgressBarState.Normal;
        public ContainerControl ContainerControl { get; set; }
    }
}

namespace QuataRo.Shared.Components
{
    /// <summary>A combo box whose drop-down shows the properties named in ColumnNames as columns.</summary>
    public class MultiColumnComboBox : ComboBox
    {
        private string _columnNames = string.Empty;
        private string _columnWidths = string.Empty;

        public MultiColumnComboBox() { DrawMode = DrawMode.OwnerDrawVariable; }

        public string ColumnNames { get { return _columnNames; } set { _columnNames = value ?? string.Empty; } }
        public string ColumnWidths { get { return _columnWidths; } set { _columnWidths = value ?? string.Empty; } }
        public int ColumnWidthDefault { get; set; } = 75;
        public TextBox LinkedTextBox { get; set; }
        public int LinkedColumnIndex { get; set; }
        public Color BackColorOdd { get; set; } = Color.White;
        public Color BackColorEven { get; set; } = Color.White;
        public bool AutoComplete { get; set; }
        public bool AutoDropdown { get; set; }

        private string[] Names() { return _columnNames.Split(new[] { ',', ';' }, StringSplitOptions.RemoveEmptyEntries).Select(n => n.Trim()).ToArray(); }

        private int[] Widths(int count)
        {
            string[] w = _columnWidths.Split(new[] { ',', ';' }, StringSplitOptions.RemoveEmptyEntries);
            int[] result = new int[count];
            for (int i = 0; i < count; i++)
            {
                int v;
                result[i] = i < w.Length && int.TryParse(w[i].Trim(), out v) ? v : ColumnWidthDefault;
            }
            return result;
        }

        private string ColumnText(object item, string name)
        {
            if (item == null) return string.Empty;
            PropertyDescriptor p = TypeDescriptor.GetProperties(item).Find(name, true);
            return p != null ? Convert.ToString(p.GetValue(item)) : GetItemText(item);
        }

        protected override void OnMeasureItem(MeasureItemEventArgs e)
        {
            base.OnMeasureItem(e);
            e.ItemHeight = Font.Height + 2;
            string[] names = Names();
            if (names.Length > 0) DropDownWidth = Math.Max(Width, Widths(names.Length).Sum() + 4);
        }

        protected override void OnDrawItem(DrawItemEventArgs e)
        {
            if (e.Index < 0) { e.DrawBackground(); return; }
            object item = Items[e.Index];
            bool selected = (e.State & DrawItemState.Selected) != 0;
            bool edit = (e.State & DrawItemState.ComboBoxEdit) != 0;
            Color back = selected ? SystemColors.Highlight : (e.Index % 2 == 0 ? BackColorEven : BackColorOdd);
            Color fore = selected ? SystemColors.HighlightText : ForeColor;
            using (SolidBrush b = new SolidBrush(back)) e.Graphics.FillRectangle(b, e.Bounds);
            string[] names = Names();
            if (names.Length == 0 || edit)
            {
                TextRenderer.DrawText(e.Graphics, GetItemText(item), Font, e.Bounds, fore, TextFormatFlags.Left | TextFormatFlags.VerticalCenter);
            }
            else
            {
                int[] widths = Widths(names.Length);
                int x = e.Bounds.Left;
                for (int i = 0; i < names.Length; i++)
                {
                    Rectangle r = new Rectangle(x, e.Bounds.Top, widths[i], e.Bounds.Height);
                    TextRenderer.DrawText(e.Graphics, ColumnText(item, names[i]), Font, r, fore, TextFormatFlags.Left | TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis);
                    x += widths[i];
                }
            }
            e.DrawFocusRectangle();
        }

        protected override void OnSelectedIndexChanged(EventArgs e)
        {
            base.OnSelectedIndexChanged(e);
            string[] names = Names();
            if (LinkedTextBox != null && SelectedItem != null && LinkedColumnIndex < names.Length)
                LinkedTextBox.Text = ColumnText(SelectedItem, names[LinkedColumnIndex]);
        }

        protected override void OnGotFocus(EventArgs e)
        {
            base.OnGotFocus(e);
            if (AutoDropdown) DroppedDown = true;
        }
    }

    /// <summary>A text box that takes an IP address (optionally with a /prefix or /mask), a directory number, a number
    /// with wildcards, or anything, as its Style says; keys that do not fit the style are refused.</summary>
    public class TextBoxIP : TextBox
    {
        public enum enumContentStyle { IP = 0, StaticIP = 1, DN = 2, DNWildcard = 3, Anything = 4 }
        public enum enumMaskType { None = 0, Mask = 1 }

        private string _allowedChars = string.Empty;

        public enumContentStyle Style { get; set; } = enumContentStyle.IP;
        public enumMaskType DefaultMaskType { get; set; } = enumMaskType.Mask;
        public string AllowedChars { get { return _allowedChars; } set { _allowedChars = value ?? string.Empty; } }

        private string BaseChars()
        {
            switch (Style)
            {
                case enumContentStyle.IP: return "0123456789./";
                case enumContentStyle.StaticIP: return "0123456789.";
                case enumContentStyle.DN: return "0123456789";
                case enumContentStyle.DNWildcard: return "0123456789*?";
                default: return null;
            }
        }

        protected override void OnKeyPress(KeyPressEventArgs e)
        {
            string chars = BaseChars();
            if (chars != null && !char.IsControl(e.KeyChar) && (chars + _allowedChars).IndexOf(e.KeyChar) < 0) e.Handled = true;
            base.OnKeyPress(e);
        }

        private static bool TryAddress(string s, out uint value)
        {
            value = 0;
            string[] parts = s.Split('.');
            if (parts.Length != 4) return false;
            foreach (string p in parts)
            {
                int b;
                if (p.Length == 0 || p.Length > 3 || !int.TryParse(p, out b) || b > 255) return false;
                value = (value << 8) | (uint)b;
            }
            return true;
        }

        private static string ToAddress(uint v) { return string.Format("{0}.{1}.{2}.{3}", v >> 24, (v >> 16) & 255, (v >> 8) & 255, v & 255); }

        /// <summary>Splits the IP text into the address and the network mask (all ones when no mask is given).</summary>
        private bool TryParseIP(out uint address, out uint mask)
        {
            mask = uint.MaxValue;
            string text = Text.Trim();
            int slash = text.IndexOf('/');
            string addr = slash >= 0 ? text.Substring(0, slash) : text;
            if (!TryAddress(addr, out address)) return false;
            if (slash < 0) return true;
            string m = text.Substring(slash + 1);
            int prefix;
            if (int.TryParse(m, out prefix) && m.IndexOf('.') < 0)
            {
                if (prefix < 0 || prefix > 32) return false;
                mask = prefix == 0 ? 0 : uint.MaxValue << (32 - prefix);
                return true;
            }
            return TryAddress(m, out mask);
        }

        public bool IsValid()
        {
            string text = Text;
            if (text.Length == 0) return true;
            string chars = BaseChars();
            if (chars != null && text.Any(c => (chars + _allowedChars).IndexOf(c) < 0)) return false;
            uint a, m;
            switch (Style)
            {
                case enumContentStyle.IP: return TryParseIP(out a, out m);
                case enumContentStyle.StaticIP: return TryAddress(text.Trim(), out a);
                default: return true;
            }
        }

        /// <summary>The first address of the network the text names.</summary>
        public string IP
        {
            get { uint a, m; return TryParseIP(out a, out m) ? ToAddress(a & m) : Text; }
        }

        /// <summary>The last address of the network the text names.</summary>
        public string IP2
        {
            get { uint a, m; return TryParseIP(out a, out m) ? ToAddress((a & m) | ~m) : Text; }
        }
    }
}

namespace QuataRo.Dialogs.vDialog
{
    /// <summary>A flat button with a larger caption and an optional note line, as command links show.</summary>
    public class CommandLink : Button
    {
        private string _note = string.Empty;

        public CommandLink()
        {
            FlatStyle = FlatStyle.Flat;
            FlatAppearance.BorderSize = 0;
            TextAlign = ContentAlignment.TopLeft;
            ForeColor = Color.FromArgb(0, 51, 153);
        }

        public string Note { get { return _note; } set { _note = value ?? string.Empty; Invalidate(); } }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            if (_note.Length > 0)
                TextRenderer.DrawText(e.Graphics, _note, Font, new Rectangle(8, Height / 2, Width - 16, Height / 2), SystemColors.GrayText, TextFormatFlags.WordBreak);
        }
    }
}
