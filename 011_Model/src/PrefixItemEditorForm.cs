using System.Drawing;
using System.Windows.Forms;

/// <summary>
/// Edits one NumberPrefix (prefix and its replacement) through PrefixBindingSource.
/// </summary>
public sealed class PrefixItemEditorForm : Form
{
    internal BindingSource PrefixBindingSource;
    private TextBox txtPrefix;
    private TextBox txtReplaceTo;

    public PrefixItemEditorForm()
    {
        InitializeComponent();
    }

    private void InitializeComponent()
    {
        PrefixBindingSource = new BindingSource();
        PrefixBindingSource.DataSource = typeof(NumberPrefix);
        Label lblPrefix = new Label { Text = "Prefix:", Location = new Point(8, 11), AutoSize = true };
        txtPrefix = new TextBox { Location = new Point(110, 8), Size = new Size(150, 20), Name = "txtPrefix" };
        txtPrefix.DataBindings.Add(new Binding("Text", PrefixBindingSource, "Prefix", true));
        Label lblReplaceTo = new Label { Text = "Replace with:", Location = new Point(8, 37), AutoSize = true };
        txtReplaceTo = new TextBox { Location = new Point(110, 34), Size = new Size(150, 20), Name = "txtReplaceTo" };
        txtReplaceTo.DataBindings.Add(new Binding("Text", PrefixBindingSource, "ReplaceTo", true));
        Button cmdOK = new Button { Text = "OK", Location = new Point(104, 66), Size = new Size(75, 23), DialogResult = DialogResult.OK };
        Button cmdCancel = new Button { Text = "Cancel", Location = new Point(185, 66), Size = new Size(75, 23), DialogResult = DialogResult.Cancel };
        Controls.AddRange(new Control[] { lblPrefix, txtPrefix, lblReplaceTo, txtReplaceTo, cmdOK, cmdCancel });
        AcceptButton = cmdOK;
        CancelButton = cmdCancel;
        Text = "Number prefix";
        ClientSize = new Size(270, 98);
        FormBorderStyle = FormBorderStyle.FixedDialog;
        MaximizeBox = false;
        MinimizeBox = false;
        ShowInTaskbar = false;
        StartPosition = FormStartPosition.CenterParent;
        Name = "PrefixItemEditorForm";
    }
}
