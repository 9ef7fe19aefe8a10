// Stand-in for the vendor's task dialog QuataRo.Dialogs.vDialog.VDialog: a modal form with an icon, the
// content text, the chosen buttons and, when ExpandedInformation is given, a details box that a
// "view details"/"hide details" button opens and closes.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace QuataRo.Dialogs.vDialog
{
    public enum VDialogIcon
    {
        None,
        Information,
        Warning,
        Error,
        Question
    }

    public enum VDialogResult
    {
        None,
        OK,
        Cancel,
        Abort,
        Retry,
        Ignore,
        Yes,
        No
    }

    public sealed class VDialogButton
    {
        public VDialogButton(VDialogResult result)
        {
            Result = result;
        }

        public VDialogResult Result { get; private set; }
    }

    public sealed class VDialog
    {
        public string Content { get; set; }
        public string WindowTitle { get; set; }
        public string ExpandedInformation { get; set; }
        public bool ExpandFooterArea { get; set; }
        public string ExpandedControlText { get; set; }
        public string CollapsedControlText { get; set; }
        public VDialogIcon MainIcon { get; set; }
        public IWin32Window Owner { get; set; }
        public VDialogButton[] Buttons { get; set; }

        /// <summary>Shows the dialog modally and returns the result of the button pressed.</summary>
        public VDialogResult Show()
        {
            using (Form form = new Form())
            {
                form.Text = WindowTitle ?? Application.ProductName;
                form.FormBorderStyle = FormBorderStyle.FixedDialog;
                form.MaximizeBox = false;
                form.MinimizeBox = false;
                form.ShowInTaskbar = Owner == null;
                form.StartPosition = Owner == null ? FormStartPosition.CenterScreen : FormStartPosition.CenterParent;
                form.ClientSize = new Size(420, 130);

                PictureBox icon = new PictureBox { Location = new Point(12, 12), Size = new Size(32, 32), SizeMode = PictureBoxSizeMode.StretchImage };
                icon.Image = GetIcon(MainIcon);
                Label content = new Label { Location = new Point(56, 12), Size = new Size(352, 60), Text = Content ?? string.Empty };
                TextBox details = new TextBox { Location = new Point(12, 120), Size = new Size(396, 150), Multiline = true, ReadOnly = true, ScrollBars = ScrollBars.Both, Visible = false, Text = ExpandedInformation ?? string.Empty };
                form.Controls.AddRange(new Control[] { icon, content, details });

                if (!string.IsNullOrEmpty(ExpandedInformation))
                {
                    Button toggle = new Button { Location = new Point(12, 84), Size = new Size(130, 25), Text = CollapsedControlText ?? "Details" };
                    toggle.Click += delegate
                    {
                        details.Visible = !details.Visible;
                        toggle.Text = details.Visible ? (ExpandedControlText ?? "Details") : (CollapsedControlText ?? "Details");
                        form.ClientSize = new Size(420, details.Visible ? 282 : 130);
                    };
                    form.Controls.Add(toggle);
                }

                VDialogButton[] buttons = Buttons == null || Buttons.Length == 0 ? new[] { new VDialogButton(VDialogResult.OK) } : Buttons;
                int x = 420 - 12 - 80 * buttons.Length - 6 * (buttons.Length - 1);
                VDialogResult result = VDialogResult.None;
                foreach (VDialogButton b in buttons)
                {
                    VDialogButton pressed = b;
                    Button button = new Button { Location = new Point(x, 84), Size = new Size(80, 25), Text = b.Result.ToString(), Anchor = AnchorStyles.Top | AnchorStyles.Right };
                    button.Click += delegate { result = pressed.Result; form.Close(); };
                    form.Controls.Add(button);
                    if (form.AcceptButton == null) form.AcceptButton = button;
                    x += 86;
                }

                if (Owner != null) form.ShowDialog(Owner); else form.ShowDialog();
                return result;
            }
        }

        /// <summary>Message-box style call: text, caption, buttons and icon.</summary>
        public static VDialogResult Show(string text, string caption, MessageBoxButtons buttons, MessageBoxIcon icon)
        {
            List<VDialogButton> list = new List<VDialogButton>();
            switch (buttons)
            {
                case MessageBoxButtons.OKCancel: list.Add(new VDialogButton(VDialogResult.OK)); list.Add(new VDialogButton(VDialogResult.Cancel)); break;
                case MessageBoxButtons.YesNo: list.Add(new VDialogButton(VDialogResult.Yes)); list.Add(new VDialogButton(VDialogResult.No)); break;
                case MessageBoxButtons.YesNoCancel: list.Add(new VDialogButton(VDialogResult.Yes)); list.Add(new VDialogButton(VDialogResult.No)); list.Add(new VDialogButton(VDialogResult.Cancel)); break;
                case MessageBoxButtons.RetryCancel: list.Add(new VDialogButton(VDialogResult.Retry)); list.Add(new VDialogButton(VDialogResult.Cancel)); break;
                case MessageBoxButtons.AbortRetryIgnore: list.Add(new VDialogButton(VDialogResult.Abort)); list.Add(new VDialogButton(VDialogResult.Retry)); list.Add(new VDialogButton(VDialogResult.Ignore)); break;
                default: list.Add(new VDialogButton(VDialogResult.OK)); break;
            }
            VDialogIcon mainIcon = icon == MessageBoxIcon.Error ? VDialogIcon.Error
                : icon == MessageBoxIcon.Warning ? VDialogIcon.Warning
                : icon == MessageBoxIcon.Question ? VDialogIcon.Question
                : icon == MessageBoxIcon.Information ? VDialogIcon.Information : VDialogIcon.None;
            return new VDialog { Content = text, WindowTitle = caption, MainIcon = mainIcon, Buttons = list.ToArray() }.Show();
        }

        private static Image GetIcon(VDialogIcon icon)
        {
            switch (icon)
            {
                case VDialogIcon.Error: return SystemIcons.Error.ToBitmap();
                case VDialogIcon.Warning: return SystemIcons.Warning.ToBitmap();
                case VDialogIcon.Question: return SystemIcons.Question.ToBitmap();
                case VDialogIcon.Information: return SystemIcons.Information.ToBitmap();
                default: return null;
            }
        }
    }
}
