/// <summary>
/// Lets the user view, add and remove NumberPrefix entries in a caller-supplied list, each shown as
/// a two-column row of Prefix and ReplaceTo. The caller must set Prefixes before the form loads.
/// Load fills the list view from it, and Add and Remove change the list and the view together. Each
/// row's Tag holds its NumberPrefix, so a selected row maps back to its list entry.
/// </summary>
public sealed class PrefixesDialog : System.Windows.Forms.Form {
    
    public PrefixesDialog() {
        this.InitializeComponent();
    }
    
    /// <summary>
    /// Owned by the caller and edited in place; it must be non-null before Load runs, because Load
    /// enumerates it.
    /// </summary>
    public System.Collections.Generic.List<NumberPrefix> Prefixes;
    
    private System.ComponentModel.IContainer components;
    
    private System.Windows.Forms.ListView lvPrefixes;
    
    private System.Windows.Forms.ColumnHeader colPrefixOld;
    
    private System.Windows.Forms.ColumnHeader colPrefixNew;
    
    private System.Windows.Forms.Button btAddPrefix;
    
    private System.Windows.Forms.Button btRemovePrefix;
    
    private System.Windows.Forms.Button btModifyPrefix;
    
    private System.Windows.Forms.Button btOKPrefix;
    
    private System.Windows.Forms.Button cmdMoveUp;
    
    private System.Windows.Forms.Button cmdMoveDown;
    
    private void PrefixesDialog_Load(object sender, System.EventArgs e) {
        foreach (NumberPrefix prefix in this.Prefixes) {
            string[] columns = new string[]{prefix.Prefix, prefix.ReplaceTo};
            // Tag keeps the NumberPrefix so removal can find it in Prefixes from the selected row.
            this.lvPrefixes.Items.Add(new System.Windows.Forms.ListViewItem(columns)).Tag = prefix;
        }
    }
    
    private void btAddPrefix_Click(object sender, System.EventArgs e) {
        PrefixItemEditorForm editor = new PrefixItemEditorForm();
        NumberPrefix prefix = new NumberPrefix();
        // The editor edits this new object directly; it reaches Prefixes and the view only on OK,
        // so Cancel discards it.
        editor.PrefixBindingSource.DataSource = prefix;
        if ((editor.ShowDialog() == System.Windows.Forms.DialogResult.OK)) {
            this.Prefixes.Add(prefix);
            string[] columns = new string[]{prefix.Prefix, prefix.ReplaceTo};
            this.lvPrefixes.Items.Add(new System.Windows.Forms.ListViewItem(columns)).Tag = prefix;
        }
    }
    
    private void btRemovePrefix_Click(object sender, System.EventArgs e) {
        if ((System.Windows.Forms.MessageBox.Show("Are you really want to remove prefix?", System.Windows.Forms.Application.ProductName, System.Windows.Forms.MessageBoxButtons.YesNo) == System.Windows.Forms.DialogResult.Yes)) {
            if ((this.lvPrefixes.SelectedItems.Count == 0)) {
                return;
            }
            // MultiSelect is false, so SelectedItems[0] is the single selected row; its Tag is
            // removed from the list before the row leaves the view.
            this.Prefixes.Remove(((NumberPrefix)(this.lvPrefixes.SelectedItems[0].Tag)));
            this.lvPrefixes.Items.Remove(this.lvPrefixes.SelectedItems[0]);
        }
    }
    
    protected override void Dispose(bool disposing) {
        if ((disposing && (this.components != null))) {
            this.components.Dispose();
        }
        base.Dispose(disposing);
    }
    
    /// <summary>
    /// Control texts, sizes and positions come from the form's resources through ApplyResources.
    /// </summary>
    private void InitializeComponent() {
        System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PrefixesDialog));
        this.lvPrefixes = new System.Windows.Forms.ListView();
        this.colPrefixOld = new System.Windows.Forms.ColumnHeader();
        this.colPrefixNew = new System.Windows.Forms.ColumnHeader();
        this.btAddPrefix = new System.Windows.Forms.Button();
        this.btRemovePrefix = new System.Windows.Forms.Button();
        this.btModifyPrefix = new System.Windows.Forms.Button();
        this.btOKPrefix = new System.Windows.Forms.Button();
        this.cmdMoveUp = new System.Windows.Forms.Button();
        this.cmdMoveDown = new System.Windows.Forms.Button();
        this.SuspendLayout();
        // 
        // lvPrefixes
        // 
        resources.ApplyResources(this.lvPrefixes, "lvPrefixes");
        this.lvPrefixes.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
                    this.colPrefixOld,
                    this.colPrefixNew});
        this.lvPrefixes.FullRowSelect = true;
        this.lvPrefixes.MultiSelect = false;
        this.lvPrefixes.Name = "lvPrefixes";
        this.lvPrefixes.UseCompatibleStateImageBehavior = false;
        this.lvPrefixes.View = System.Windows.Forms.View.Details;
        // 
        // colPrefixOld
        // 
        resources.ApplyResources(this.colPrefixOld, "colPrefixOld");
        // 
        // colPrefixNew
        // 
        resources.ApplyResources(this.colPrefixNew, "colPrefixNew");
        // 
        // btAddPrefix
        // 
        resources.ApplyResources(this.btAddPrefix, "btAddPrefix");
        this.btAddPrefix.Name = "btAddPrefix";
        this.btAddPrefix.UseVisualStyleBackColor = true;
        this.btAddPrefix.Click += new System.EventHandler(this.btAddPrefix_Click);
        // 
        // btRemovePrefix
        // 
        resources.ApplyResources(this.btRemovePrefix, "btRemovePrefix");
        this.btRemovePrefix.Name = "btRemovePrefix";
        this.btRemovePrefix.UseVisualStyleBackColor = true;
        this.btRemovePrefix.Click += new System.EventHandler(this.btRemovePrefix_Click);
        // 
        // btModifyPrefix
        // 
        resources.ApplyResources(this.btModifyPrefix, "btModifyPrefix");
        this.btModifyPrefix.Name = "btModifyPrefix";
        this.btModifyPrefix.UseVisualStyleBackColor = true;
        // 
        // btOKPrefix
        // 
        resources.ApplyResources(this.btOKPrefix, "btOKPrefix");
        this.btOKPrefix.DialogResult = System.Windows.Forms.DialogResult.OK;
        this.btOKPrefix.Name = "btOKPrefix";
        this.btOKPrefix.UseVisualStyleBackColor = true;
        this.btOKPrefix.Click += new System.EventHandler(delegate (object sender, System.EventArgs e) {
        });
        // 
        // cmdMoveUp
        // 
        resources.ApplyResources(this.cmdMoveUp, "cmdMoveUp");
        this.cmdMoveUp.Name = "cmdMoveUp";
        this.cmdMoveUp.UseVisualStyleBackColor = true;
        this.cmdMoveUp.Click += new System.EventHandler(delegate (object sender, System.EventArgs e) {
        });
        // 
        // cmdMoveDown
        // 
        resources.ApplyResources(this.cmdMoveDown, "cmdMoveDown");
        this.cmdMoveDown.Name = "cmdMoveDown";
        this.cmdMoveDown.UseVisualStyleBackColor = true;
        // 
        // frmPrefixItemsList
        // 
        this.AcceptButton = this.btOKPrefix;
        resources.ApplyResources(this, "$this");
        this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
        this.Controls.Add(this.cmdMoveDown);
        this.Controls.Add(this.cmdMoveUp);
        this.Controls.Add(this.btOKPrefix);
        this.Controls.Add(this.btModifyPrefix);
        this.Controls.Add(this.btRemovePrefix);
        this.Controls.Add(this.btAddPrefix);
        this.Controls.Add(this.lvPrefixes);
        this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
        this.MaximizeBox = false;
        this.MinimizeBox = false;
        this.Name = "frmPrefixItemsList";
        this.ShowIcon = false;
        this.ShowInTaskbar = false;
        this.Load += new System.EventHandler(this.PrefixesDialog_Load);
        this.ResumeLayout(false);
    }
}
