// Replacement of the vendor's wizard control QuataRo.Shared.Components.WizardBuilder: a Wizard holding WizardPages,
// with a header (page title and description), Back / Next (Finish on the last page) / Cancel buttons, and the
// events BeforeSwitchPages (cancellable, NewIndex changeable), AfterSwitchPages, Cancel and Finish.
using System;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace QuataRo.Shared.Components.WizardBuilder
{
    public enum WizardPageStyle { Standard, Welcome, Finish, Custom }

    /// <summary>Default: the wizard decides; Inherit: as the wizard's own setting; True/False: forced.</summary>
    public enum enumOverrideBoolean { Default, Inherit, True, False }

    public class WizardPage : Panel
    {
        public WizardPage() { Dock = DockStyle.Fill; Visible = false; }

        public WizardPageStyle Style { get; set; }
        public string Title { get; set; }
        public string Description { get; set; }
        public enumOverrideBoolean NextVisible { get; set; }
        public enumOverrideBoolean BackVisible { get; set; }
        public enumOverrideBoolean CancelVisible { get; set; }
        public WizardPage NextPage { get; set; }
        public WizardPage PreviousPage { get; set; }
    }

    public class Wizard : UserControl
    {
        public class AfterSwitchPagesEventArgs : EventArgs
        {
            private readonly Wizard _wizard;
            internal AfterSwitchPagesEventArgs(Wizard wizard, int oldIndex, int newIndex) { _wizard = wizard; OldIndex = oldIndex; NewIndex = newIndex; }
            public int OldIndex { get; private set; }
            public int NewIndex { get; protected internal set; }
            public WizardPage OldPage { get { return _wizard.PageAt(OldIndex); } }
            public WizardPage NewPage { get { return _wizard.PageAt(NewIndex); } }
        }

        public class BeforeSwitchPagesEventArgs : AfterSwitchPagesEventArgs
        {
            internal BeforeSwitchPagesEventArgs(Wizard wizard, int oldIndex, int newIndex) : base(wizard, oldIndex, newIndex) { }
            public bool Cancel { get; set; }
            public new int NewIndex { get { return base.NewIndex; } set { base.NewIndex = value; } }
        }

        public delegate void BeforeSwitchPagesEventHandler(object sender, BeforeSwitchPagesEventArgs e);
        public delegate void AfterSwitchPagesEventHandler(object sender, AfterSwitchPagesEventArgs e);

        public event BeforeSwitchPagesEventHandler BeforeSwitchPages;
        public event AfterSwitchPagesEventHandler AfterSwitchPages;
        public event CancelEventHandler Cancel;
        public event EventHandler Finish;

        private readonly Collection<WizardPage> _pages = new Collection<WizardPage>();
        private readonly Panel _header = new Panel { Dock = DockStyle.Top, Height = 58, BackColor = SystemColors.Window };
        private readonly Label _title = new Label { AutoSize = false, Location = new Point(12, 8), Height = 18 };
        private readonly Label _description = new Label { AutoSize = false, Location = new Point(24, 28), Height = 28 };
        private readonly PictureBox _headerPicture = new PictureBox { Dock = DockStyle.Right, Width = 64, SizeMode = PictureBoxSizeMode.CenterImage };
        private readonly Panel _buttons = new Panel { Dock = DockStyle.Bottom, Height = 44 };
        private readonly Button _back = new Button { Text = "< Back", Width = 80 };
        private readonly Button _next = new Button { Text = "Next >", Width = 80 };
        private readonly Button _cancel = new Button { Text = "Cancel", Width = 80 };
        private int _selected = -1;
        private bool _nextEnabled = true, _backEnabled = true, _cancelEnabled = true;

        public Wizard()
        {
            _title.Font = new Font(Font, FontStyle.Bold);
            _header.Controls.AddRange(new Control[] { _title, _description, _headerPicture });
            _buttons.Controls.AddRange(new Control[] { _back, _next, _cancel });
            _buttons.Resize += (s, e) => LayoutButtons();
            _header.Resize += (s, e) => { _title.Width = _header.Width - 90; _description.Width = _header.Width - 100; };
            _back.Click += (s, e) => Back();
            _next.Click += (s, e) => Next();
            _cancel.Click += (s, e) => { if (Cancel != null) Cancel(this, new CancelEventArgs()); };
            Controls.Add(_header);
            Controls.Add(_buttons);
            LayoutButtons();
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public PageCollection Pages { get { return new PageCollection(this); } }

        public Image HeaderImage { get { return _headerPicture.Image; } set { _headerPicture.Image = value; } }
        public Image WelcomeImage { get; set; }
        public bool NextEnabled { get { return _nextEnabled; } set { _nextEnabled = value; UpdateButtons(); } }
        public bool BackEnabled { get { return _backEnabled; } set { _backEnabled = value; UpdateButtons(); } }
        public bool CancelEnabled { get { return _cancelEnabled; } set { _cancelEnabled = value; UpdateButtons(); } }
        public WizardPage SelectedPage { get { return PageAt(_selected); } }

        internal WizardPage PageAt(int index) { return index >= 0 && index < _pages.Count ? _pages[index] : null; }

        /// <summary>The pages of the wizard in their order.</summary>
        public class PageCollection
        {
            private readonly Wizard _owner;
            internal PageCollection(Wizard owner) { _owner = owner; }
            public int Count { get { return _owner._pages.Count; } }
            public WizardPage this[int index] { get { return _owner._pages[index]; } }
            public int IndexOf(WizardPage page) { return _owner._pages.IndexOf(page); }
            public void Add(WizardPage page) { _owner.AddPage(page); }
            public void AddRange(WizardPage[] pages) { foreach (WizardPage p in pages) _owner.AddPage(p); }
        }

        private void AddPage(WizardPage page)
        {
            _pages.Add(page);
            if (page.Parent != this) Controls.Add(page);
            page.Visible = false;
            if (_selected < 0) ShowPage(0);
        }

        protected override void OnControlAdded(ControlEventArgs e)
        {
            base.OnControlAdded(e);
            if (e.Control is WizardPage) { e.Control.Visible = _pages.IndexOf((WizardPage)e.Control) == _selected; e.Control.BringToFront(); }
        }

        public void ActivatePage(WizardPage page) { ActivatePage(_pages.IndexOf(page)); }

        public void ActivatePage(int index)
        {
            if (index < 0 || index >= _pages.Count) return;
            SwitchTo(index);
        }

        public void Next()
        {
            WizardPage page = SelectedPage;
            if (page != null && page.Style == WizardPageStyle.Finish || _selected == _pages.Count - 1)
            {
                if (Finish != null) Finish(this, EventArgs.Empty);
                return;
            }
            int target = page != null && page.NextPage != null ? _pages.IndexOf(page.NextPage) : _selected + 1;
            SwitchTo(target);
        }

        public void Back()
        {
            WizardPage page = SelectedPage;
            int target = page != null && page.PreviousPage != null ? _pages.IndexOf(page.PreviousPage) : _selected - 1;
            if (target >= 0) SwitchTo(target);
        }

        private void SwitchTo(int index)
        {
            int old = _selected;
            BeforeSwitchPagesEventArgs before = new BeforeSwitchPagesEventArgs(this, old, index);
            if (BeforeSwitchPages != null) BeforeSwitchPages(this, before);
            if (before.Cancel || _selected != old) return;
            if (before.NewIndex == old || before.NewIndex < 0 || before.NewIndex >= _pages.Count) return;
            ShowPage(before.NewIndex);
            if (AfterSwitchPages != null) AfterSwitchPages(this, new AfterSwitchPagesEventArgs(this, old, before.NewIndex));
        }

        private void ShowPage(int index)
        {
            WizardPage oldPage = SelectedPage;
            _selected = index;
            WizardPage page = SelectedPage;
            if (oldPage != null && oldPage != page) oldPage.Visible = false;
            if (page != null)
            {
                page.Visible = true;
                page.BringToFront();
                _title.Text = page.Title ?? page.Text;
                _description.Text = page.Description;
                _header.Visible = page.Style == WizardPageStyle.Standard || page.Style == WizardPageStyle.Custom;
            }
            UpdateButtons();
        }

        private static bool Visible_(enumOverrideBoolean value, bool byDefault)
        {
            return value == enumOverrideBoolean.True || (value != enumOverrideBoolean.False && byDefault);
        }

        private void UpdateButtons()
        {
            WizardPage page = SelectedPage;
            bool last = page != null && (page.Style == WizardPageStyle.Finish || _selected == _pages.Count - 1);
            _back.Visible = page == null || Visible_(page.BackVisible, true);
            _next.Visible = page == null || Visible_(page.NextVisible, true);
            _cancel.Visible = page == null || Visible_(page.CancelVisible, !last);
            _back.Enabled = _backEnabled && _selected > 0;
            _next.Enabled = _nextEnabled;
            _cancel.Enabled = _cancelEnabled;
            _next.Text = last ? "Finish" : "Next >";
        }

        private void LayoutButtons()
        {
            int y = (_buttons.Height - _next.Height) / 2;
            _cancel.Location = new Point(_buttons.Width - _cancel.Width - 10, y);
            _next.Location = new Point(_cancel.Left - _next.Width - 10, y);
            _back.Location = new Point(_next.Left - _back.Width - 4, y);
        }
    }
}
