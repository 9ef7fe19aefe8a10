using System;
using System.ComponentModel;
using System.Windows.Forms;

public sealed class MenuComboItem : UserControl
{
    public MenuComboItem()
    {
        InitializeComponent();
    }

    /// <summary> 
    /// Required designer variable.
    /// </summary>
    private System.ComponentModel.IContainer components = null;

    private event EventHandler EventMenuClicked;
    private event EventHandler EventComboIndexChanged;

    public void AddClickHandler(EventHandler handler)
    {
        EventMenuClicked = (EventHandler)System.Delegate.Combine(EventMenuClicked, handler);
    }

    public void RemoveClickHandler(EventHandler handler)
    {
        EventMenuClicked = (EventHandler)System.Delegate.Remove(EventMenuClicked, handler);
    }

    public void AddSelectedIndexChangedHandler(EventHandler handler)
    {
        EventComboIndexChanged = (EventHandler)System.Delegate.Combine(EventComboIndexChanged, handler);
    }

    public void RemoveSelectedIndexChangedHandler(EventHandler handler)
    {
        EventComboIndexChanged = (EventHandler)System.Delegate.Remove(EventComboIndexChanged, handler);
    }

    public int GetLabelWidth()
    {
        return lblDescription.Width;
    }

    public void SetLabelWidth(int value)
    {
        lblDescription.Width = value;
    }

    public int GetComboWidth()
    {
        return this.cmbList.Width;
    }

    public void SetComboWidth(int value)
    {
        this.cmbList.Width = value;
    }

    public System.Windows.Forms.ComboBox.ObjectCollection GetItems()
    {
        return this.cmbList.Items;
    }

    public string GetCaption()
    {
        return this.lblDescription.Text;
    }

    [Localizable(true)]
    [Browsable(true)]
    public string Caption
    {
        set
        {
            this.lblDescription.Text = value;
        }
    }

    public Label GetCaptionLabel()
    {
        return lblDescription;
    }

    public ComboBox GetComboBox()
    {
        return cmbList;
    }

    #region Form Evenements
    void Menu_Click(object sender, EventArgs e)
    {
        try
        {
            if (this.EventMenuClicked != null)
                this.EventMenuClicked(sender, e);
        }
        catch
        {

        }
    }

    void FlowLayoutPanel1_Paint(object sender, PaintEventArgs e)
    {

    }

    /// <summary> 
    /// Clean up any resources being used.
    /// </summary>
    /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
    protected override void Dispose(bool disposing)
    {
        if (disposing && (components != null))
        {
            components.Dispose();
        }
        base.Dispose(disposing);
    }
    #endregion

    #region Code généré par le Concepteur de composants

    /// <summary> 
    /// Required method for Designer support - do not modify 
    /// the contents of this method with the code editor.
    /// </summary>
    private void InitializeComponent()
    {
        System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MenuComboItem));
        this.flowLayoutPanel1 = new System.Windows.Forms.FlowLayoutPanel();
        this.lblDescription = new System.Windows.Forms.Label();
        this.cmbList = new System.Windows.Forms.ComboBox();
        this.flowLayoutPanel1.SuspendLayout();
        this.SuspendLayout();
        // 
        // flowLayoutPanel1
        // 
        resources.ApplyResources(this.flowLayoutPanel1, "flowLayoutPanel1");
        this.flowLayoutPanel1.BackColor = System.Drawing.Color.Transparent;
        this.flowLayoutPanel1.Controls.Add(this.lblDescription);
        this.flowLayoutPanel1.Controls.Add(this.cmbList);
        this.flowLayoutPanel1.Name = "flowLayoutPanel1";
        this.flowLayoutPanel1.Paint += new System.Windows.Forms.PaintEventHandler(this.FlowLayoutPanel1_Paint);
        // 
        // lblDescription
        // 
        resources.ApplyResources(this.lblDescription, "lblDescription");
        this.lblDescription.BackColor = System.Drawing.Color.Transparent;
        this.lblDescription.Name = "lblDescription";
        // 
        // cmbList
        // 
        this.cmbList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
        resources.ApplyResources(this.cmbList, "cmbList");
        this.cmbList.FormattingEnabled = true;
        this.cmbList.Name = "cmbList";
        this.cmbList.SelectedIndexChanged += new System.EventHandler(Cmb_SelectedIndexChanged);
        this.cmbList.Click += new EventHandler(Menu_Click);
        // 
        // ctlMenuComboItem
        // 
        resources.ApplyResources(this, "$this");
        this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
        this.BackColor = System.Drawing.Color.Transparent;
        this.Controls.Add(this.flowLayoutPanel1);
        this.Name = "ctlMenuComboItem";
        this.flowLayoutPanel1.ResumeLayout(false);
        this.ResumeLayout(false);
        this.PerformLayout();

    }

    #endregion

    void Cmb_SelectedIndexChanged(object sender, EventArgs e)
    {
        try
        {
            if (this.EventComboIndexChanged != null)
                this.EventComboIndexChanged(sender, e);
        }
        catch
        {
            
        }
    }

    private System.Windows.Forms.FlowLayoutPanel flowLayoutPanel1;
    private System.Windows.Forms.Label lblDescription;
    private System.Windows.Forms.ComboBox cmbList;
}
