using System.Drawing;
using System.Windows.Forms;

/// <summary>
/// Modeless find window of the call grids: text, match case, direction and start point. The owner wires
/// cmdFind and cmdClose.
/// </summary>
public sealed class frmFind : Form
{
    public Button cmdFind;
    public Button cmdClose;
    public TextBox txtFindText;
    public CheckBox chkMatchCase;
    public RadioButton optUp;
    public RadioButton optDown;
    public RadioButton optStartTop;
    public RadioButton optStartCurrent;
    public RadioButton optStartLastFound;

    public frmFind()
    {
        InitializeComponent();
    }

    private void InitializeComponent()
    {
        Label lblFind = new Label { Text = "Find what:", Location = new Point(8, 11), AutoSize = true };
        txtFindText = new TextBox { Location = new Point(80, 8), Size = new Size(220, 20) };
        chkMatchCase = new CheckBox { Text = "Match case", Location = new Point(8, 36), AutoSize = true };
        GroupBox grpDirection = new GroupBox { Text = "Direction", Location = new Point(8, 60), Size = new Size(140, 70) };
        optUp = new RadioButton { Text = "Up", Location = new Point(8, 18), AutoSize = true };
        optDown = new RadioButton { Text = "Down", Location = new Point(8, 42), AutoSize = true };
        grpDirection.Controls.AddRange(new Control[] { optUp, optDown });
        GroupBox grpStart = new GroupBox { Text = "Start", Location = new Point(156, 60), Size = new Size(144, 94) };
        optStartTop = new RadioButton { Text = "From top", Location = new Point(8, 18), AutoSize = true };
        optStartCurrent = new RadioButton { Text = "From current row", Location = new Point(8, 42), AutoSize = true };
        optStartLastFound = new RadioButton { Text = "From last found", Location = new Point(8, 66), AutoSize = true };
        grpStart.Controls.AddRange(new Control[] { optStartTop, optStartCurrent, optStartLastFound });
        cmdFind = new Button { Text = "Find next", Location = new Point(310, 6), Size = new Size(80, 24) };
        cmdClose = new Button { Text = "Close", Location = new Point(310, 36), Size = new Size(80, 24) };
        Controls.AddRange(new Control[] { lblFind, txtFindText, chkMatchCase, grpDirection, grpStart, cmdFind, cmdClose });
        AcceptButton = cmdFind;
        Text = "Find";
        ClientSize = new Size(400, 162);
        FormBorderStyle = FormBorderStyle.FixedToolWindow;
        ShowInTaskbar = false;
        StartPosition = FormStartPosition.CenterParent;
        Name = "frmFind";
    }
}
