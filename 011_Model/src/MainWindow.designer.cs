partial class MainWindow
{
    /// <summary>
    /// Required designer variable.
    /// </summary>
    private System.ComponentModel.IContainer components = null;
    private System.Windows.Forms.ToolStrip tsMain;
    private System.Windows.Forms.ToolStripSeparator toolStripSeparator4;
    private System.Windows.Forms.ToolStripComboBox tsCBoxCompareDirection;
    private System.Windows.Forms.ToolStripComboBox tsComboProfiles;
    private System.Windows.Forms.ToolStripSeparator toolStripSeparator5;
    private System.Windows.Forms.ToolStripButton tsButOptions;
    private System.Windows.Forms.ToolStripSeparator toolStripSeparator6;
    private System.Windows.Forms.ToolStripButton tsbStartCompare;
    private System.Windows.Forms.SplitContainer splitContainer;
    private System.Windows.Forms.MenuStrip mnuMain;
    private System.Windows.Forms.ToolStripMenuItem mmObneren;
    private System.Windows.Forms.ToolStripMenuItem tsmStartCompare;
    private System.Windows.Forms.ToolStripMenuItem tmObnerenOpen;
    private System.Windows.Forms.ToolStripMenuItem tmObnerenClose;
    private System.Windows.Forms.ToolStripMenuItem tmObnerenRefresh;
    private System.Windows.Forms.ToolStripSeparator toolStripSeparator12;
    private System.Windows.Forms.ToolStripSeparator toolStripSeparator13;
    private System.Windows.Forms.ToolStripMenuItem tmObnerenFilterConstructor;
    private System.Windows.Forms.ToolStripMenuItem tmObnerenFilterReset;
    private System.Windows.Forms.ToolStripSeparator toolStripSeparator14;
    private System.Windows.Forms.ToolStripSplitButton tmObneren;
    private System.Windows.Forms.ToolStripSplitButton tmProvider;
    private System.Windows.Forms.ToolStripMenuItem tmProviderOpen;
    private System.Windows.Forms.ToolStripMenuItem tmProviderClose;
    private System.Windows.Forms.ToolStripSeparator toolStripSeparator16;
    private System.Windows.Forms.ToolStripSeparator toolStripSeparator15;
    private System.Windows.Forms.ToolStripMenuItem tmProviderRefresh;
    private System.Windows.Forms.ToolStripSeparator toolStripSeparator17;
    private System.Windows.Forms.ToolStripMenuItem tmProviderFilterConstructor;
    private System.Windows.Forms.ToolStripMenuItem tmProviderFilterReset;
    private System.Windows.Forms.ToolStripMenuItem tmProviderRecentDocs;
    private System.Windows.Forms.StatusStrip StatusMain;
    private System.Windows.Forms.ToolStripProgressBar statusProgress;
    private System.Windows.Forms.ToolStripMenuItem mmHelp;
    private System.Windows.Forms.ToolStripStatusLabel statusMainLabel;
    private System.Windows.Forms.ToolStripMenuItem mmFilter;
    private System.Windows.Forms.ToolStripMenuItem mmAction;
    private System.Windows.Forms.ToolStripMenuItem mmView;
    private System.Windows.Forms.ToolStripMenuItem mmViewLanguageMenu;
    private System.Windows.Forms.ToolStripComboBox mmViewLanguageComboBox;
    private System.Windows.Forms.ToolStripMenuItem mmProvider;
    private System.Windows.Forms.ToolStripMenuItem mmObnerenOpen;
    private System.Windows.Forms.ToolStripMenuItem mmObnerenClose;
    private System.Windows.Forms.ToolStripMenuItem mmObnerenRefresh;
    private System.Windows.Forms.ToolStripMenuItem mmProviderOpen;
    private System.Windows.Forms.ToolStripMenuItem mmProviderClose;
    private System.Windows.Forms.ToolStripMenuItem mmProviderRefresh;
    private System.Windows.Forms.ToolStripMenuItem mmFilterDateTime;
    private System.Windows.Forms.ToolStripSeparator tsPlaceholderDevice;
    private System.Windows.Forms.ToolStripMenuItem mmFilterTConstructor;
    private System.Windows.Forms.ToolStripMenuItem mmFilterPConstructor;
    private System.Windows.Forms.ToolStripSeparator toolStripSeparator10;
    private System.Windows.Forms.ToolStripMenuItem mmFilterReset;
    private System.Windows.Forms.ToolStripMenuItem mmActionOptions;
    private System.Windows.Forms.ToolStripSeparator mmPlaceholderAD;
    private System.Windows.Forms.ToolStripMenuItem mmActionOpenSaved;
    private System.Windows.Forms.ToolStripMenuItem mmViewChangeOrientation;
    private System.Windows.Forms.ToolStripMenuItem mmHelpText;
    private System.Windows.Forms.ToolStripSeparator toolStripSeparator11;
    private System.Windows.Forms.ToolStripMenuItem mmHelpAbout;
    private System.Windows.Forms.Panel pnlProgress;
    private ProgressBarPanel pbMain;
    private System.Windows.Forms.Label lblStatus;
    private System.Windows.Forms.PictureBox picProgress;
    private CallsTableControl CallsTableTs;
    private System.Windows.Forms.Panel pnlObnerenOpen;
    private System.Windows.Forms.Label lbTo;
    private System.Windows.Forms.Label lbFrom;
    private System.Windows.Forms.DateTimePicker dtaToDate;
    private System.Windows.Forms.DateTimePicker dtaFromDate;
    internal CallsTableControl providerCallsTable;
    private System.Windows.Forms.ContextMenuStrip ContextSplitter;
    private System.Windows.Forms.ToolStripMenuItem cmPanelOrientation;
    private System.Windows.Forms.ToolStripMenuItem mmProviderRecentDocs;
    private System.Windows.Forms.ToolStripSeparator toolStripSeparator3;
    private System.Windows.Forms.Label lblFilterDescription;
    private System.Windows.Forms.ComboBox cmbObnerenFilter;
    private System.Windows.Forms.Label lblCallDirection;
    private System.Windows.Forms.ComboBox cmbCallDirection;
    private RegistryWindowState registry;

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

    #region Windows Form Designer generated code

    /// <summary>
    /// Required method for Designer support - do not modify
    /// the contents of this method with the code editor.
    /// </summary>
    private void InitializeComponent()
    {
        this.components = new System.ComponentModel.Container();
        System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MainWindow));
        this.splitContainer = new System.Windows.Forms.SplitContainer();
        this.ContextSplitter = new System.Windows.Forms.ContextMenuStrip(this.components);
        this.cmPanelOrientation = new System.Windows.Forms.ToolStripMenuItem();
        this.CallsTableTs = new CallsTableControl();
        this.pnlObnerenOpen = new System.Windows.Forms.Panel();
        this.lblCallDirection = new System.Windows.Forms.Label();
        this.cmbCallDirection = new System.Windows.Forms.ComboBox();
        this.lblFilterDescription = new System.Windows.Forms.Label();
        this.cmbObnerenFilter = new System.Windows.Forms.ComboBox();
        this.lbTo = new System.Windows.Forms.Label();
        this.lbFrom = new System.Windows.Forms.Label();
        this.dtaToDate = new System.Windows.Forms.DateTimePicker();
        this.dtaFromDate = new System.Windows.Forms.DateTimePicker();
        this.providerCallsTable = new CallsTableControl();
        this.tsMain = new System.Windows.Forms.ToolStrip();
        this.tmObneren = new System.Windows.Forms.ToolStripSplitButton();
        this.tmObnerenOpen = new System.Windows.Forms.ToolStripMenuItem();
        this.toolStripSeparator12 = new System.Windows.Forms.ToolStripSeparator();
        this.tmObnerenRefresh = new System.Windows.Forms.ToolStripMenuItem();
        this.toolStripSeparator13 = new System.Windows.Forms.ToolStripSeparator();
        this.tmObnerenFilterConstructor = new System.Windows.Forms.ToolStripMenuItem();
        this.tmObnerenFilterReset = new System.Windows.Forms.ToolStripMenuItem();
        this.toolStripSeparator14 = new System.Windows.Forms.ToolStripSeparator();
        this.tmObnerenClose = new System.Windows.Forms.ToolStripMenuItem();
        this.tmProvider = new System.Windows.Forms.ToolStripSplitButton();
        this.tmProviderOpen = new System.Windows.Forms.ToolStripMenuItem();
        this.toolStripSeparator15 = new System.Windows.Forms.ToolStripSeparator();
        this.tmProviderRefresh = new System.Windows.Forms.ToolStripMenuItem();
        this.toolStripSeparator17 = new System.Windows.Forms.ToolStripSeparator();
        this.tmProviderFilterConstructor = new System.Windows.Forms.ToolStripMenuItem();
        this.tmProviderFilterReset = new System.Windows.Forms.ToolStripMenuItem();
        this.toolStripSeparator16 = new System.Windows.Forms.ToolStripSeparator();
        this.tmProviderRecentDocs = new System.Windows.Forms.ToolStripMenuItem();
        this.toolStripSeparator3 = new System.Windows.Forms.ToolStripSeparator();
        this.tmProviderClose = new System.Windows.Forms.ToolStripMenuItem();
        this.toolStripSeparator4 = new System.Windows.Forms.ToolStripSeparator();
        this.tsCBoxCompareDirection = new System.Windows.Forms.ToolStripComboBox();
        this.tsComboProfiles = new System.Windows.Forms.ToolStripComboBox();
        this.toolStripSeparator5 = new System.Windows.Forms.ToolStripSeparator();
        this.tsbStartCompare = new System.Windows.Forms.ToolStripButton();
        this.tsButOptions = new System.Windows.Forms.ToolStripButton();
        this.toolStripSeparator6 = new System.Windows.Forms.ToolStripSeparator();
        this.mnuMain = new System.Windows.Forms.MenuStrip();
        this.mmObneren = new System.Windows.Forms.ToolStripMenuItem();
        this.mmObnerenOpen = new System.Windows.Forms.ToolStripMenuItem();
        this.mmObnerenClose = new System.Windows.Forms.ToolStripMenuItem();
        this.mmObnerenRefresh = new System.Windows.Forms.ToolStripMenuItem();
        this.mmProvider = new System.Windows.Forms.ToolStripMenuItem();
        this.mmProviderOpen = new System.Windows.Forms.ToolStripMenuItem();
        this.mmProviderClose = new System.Windows.Forms.ToolStripMenuItem();
        this.mmProviderRefresh = new System.Windows.Forms.ToolStripMenuItem();
        this.mmProviderRecentDocs = new System.Windows.Forms.ToolStripMenuItem();
        this.mmFilter = new System.Windows.Forms.ToolStripMenuItem();
        this.mmFilterDateTime = new System.Windows.Forms.ToolStripMenuItem();
        this.tsPlaceholderDevice = new System.Windows.Forms.ToolStripSeparator();
        this.mmFilterTConstructor = new System.Windows.Forms.ToolStripMenuItem();
        this.mmFilterPConstructor = new System.Windows.Forms.ToolStripMenuItem();
        this.toolStripSeparator10 = new System.Windows.Forms.ToolStripSeparator();
        this.mmFilterReset = new System.Windows.Forms.ToolStripMenuItem();
        this.mmAction = new System.Windows.Forms.ToolStripMenuItem();
        this.tsmStartCompare = new System.Windows.Forms.ToolStripMenuItem();
        this.mmActionOptions = new System.Windows.Forms.ToolStripMenuItem();
        this.mmPlaceholderAD = new System.Windows.Forms.ToolStripSeparator();
        this.mmActionOpenSaved = new System.Windows.Forms.ToolStripMenuItem();
        this.mmView = new System.Windows.Forms.ToolStripMenuItem();
        this.mmViewChangeOrientation = new System.Windows.Forms.ToolStripMenuItem();
        this.mmViewLanguageMenu = new System.Windows.Forms.ToolStripMenuItem();
        this.mmViewLanguageComboBox = new System.Windows.Forms.ToolStripComboBox();
        this.mmHelp = new System.Windows.Forms.ToolStripMenuItem();
        this.mmHelpText = new System.Windows.Forms.ToolStripMenuItem();
        this.toolStripSeparator11 = new System.Windows.Forms.ToolStripSeparator();
        this.mmHelpAbout = new System.Windows.Forms.ToolStripMenuItem();
        this.StatusMain = new System.Windows.Forms.StatusStrip();
        this.statusMainLabel = new System.Windows.Forms.ToolStripStatusLabel();
        this.statusProgress = new System.Windows.Forms.ToolStripProgressBar();
        this.pnlProgress = new System.Windows.Forms.Panel();
        this.pbMain = new ProgressBarPanel();
        this.lblStatus = new System.Windows.Forms.Label();
        this.picProgress = new System.Windows.Forms.PictureBox();
        this.registry = new RegistryWindowState();
        this.splitContainer.Panel1.SuspendLayout();
        this.splitContainer.Panel2.SuspendLayout();
        this.splitContainer.SuspendLayout();
        this.ContextSplitter.SuspendLayout();
        this.pnlObnerenOpen.SuspendLayout();
        this.tsMain.SuspendLayout();
        this.mnuMain.SuspendLayout();
        this.StatusMain.SuspendLayout();
        this.pnlProgress.SuspendLayout();
        ((System.ComponentModel.ISupportInitialize)(this.picProgress)).BeginInit();
        this.SuspendLayout();
        // 
        // splitContainer
        // 
        resources.ApplyResources(this.splitContainer, "splitContainer");
        this.splitContainer.ContextMenuStrip = this.ContextSplitter;
        this.splitContainer.Name = "splitContainer";
        // 
        // splitContainer.Panel1
        // 
        this.splitContainer.Panel1.Controls.Add(this.CallsTableTs);
        // 
        // splitContainer.Panel2
        // 
        this.splitContainer.Panel2.Controls.Add(this.pnlObnerenOpen);
        this.splitContainer.Panel2.Controls.Add(this.providerCallsTable);
        // 
        // ContextSplitter
        // 
        this.ContextSplitter.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
        this.cmPanelOrientation});
        this.ContextSplitter.Name = "ContextSplitter";
        resources.ApplyResources(this.ContextSplitter, "ContextSplitter");
        // 
        // cmPanelOrientation
        // 
        this.cmPanelOrientation.Name = "cmPanelOrientation";
        resources.ApplyResources(this.cmPanelOrientation, "cmPanelOrientation");
        this.cmPanelOrientation.Click += new System.EventHandler(this.panelOrientation_Click);
        // 
        // CallsTableTs
        // 
        this.CallsTableTs.SetFilterDescription("");
        this.CallsTableTs.BindData(null);
        resources.ApplyResources(this.CallsTableTs, "CallsTableTs");
        this.CallsTableTs.Name = "CallsTableTs";
        this.CallsTableTs.AddChangedHandler(new System.EventHandler(this.CallsTableTs_RowsTotalChanged));
        this.CallsTableTs.AddOrientationChangedHandler(new CallsTableControl.OrientationChangedHandler(this.panelOrientation_Click));
        this.CallsTableTs.Load += new System.EventHandler(this.CallsTableTs_Load);
        // 
        // pnlObnerenOpen
        // 
        this.pnlObnerenOpen.Controls.Add(this.lblCallDirection);
        this.pnlObnerenOpen.Controls.Add(this.cmbCallDirection);
        this.pnlObnerenOpen.Controls.Add(this.lblFilterDescription);
        this.pnlObnerenOpen.Controls.Add(this.cmbObnerenFilter);
        this.pnlObnerenOpen.Controls.Add(this.lbTo);
        this.pnlObnerenOpen.Controls.Add(this.lbFrom);
        this.pnlObnerenOpen.Controls.Add(this.dtaToDate);
        this.pnlObnerenOpen.Controls.Add(this.dtaFromDate);
        resources.ApplyResources(this.pnlObnerenOpen, "pnlObnerenOpen");
        this.pnlObnerenOpen.Name = "pnlObnerenOpen";
        // 
        // lblCallDirection
        // 
        resources.ApplyResources(this.lblCallDirection, "lblCallDirection");
        this.lblCallDirection.Name = "lblCallDirection";
        // 
        // cmbCallDirection
        // 
        resources.ApplyResources(this.cmbCallDirection, "cmbCallDirection");
        this.cmbCallDirection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
        this.cmbCallDirection.FormattingEnabled = true;
        this.cmbCallDirection.Items.AddRange(new object[] {
        resources.GetString("cmbCallDirection.Items"),
        resources.GetString("cmbCallDirection.Items1"),
        resources.GetString("cmbCallDirection.Items2")});
        this.cmbCallDirection.Name = "cmbCallDirection";
        // 
        // lblFilterDescription
        // 
        resources.ApplyResources(this.lblFilterDescription, "lblFilterDescription");
        this.lblFilterDescription.Name = "lblFilterDescription";
        // 
        // cmbObnerenFilter
        // 
        resources.ApplyResources(this.cmbObnerenFilter, "cmbObnerenFilter");
        this.cmbObnerenFilter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
        this.cmbObnerenFilter.FormattingEnabled = true;
        this.cmbObnerenFilter.Name = "cmbObnerenFilter";
        // 
        // lbTo
        // 
        resources.ApplyResources(this.lbTo, "lbTo");
        this.lbTo.Name = "lbTo";
        // 
        // lbFrom
        // 
        resources.ApplyResources(this.lbFrom, "lbFrom");
        this.lbFrom.Name = "lbFrom";
        // 
        // dtaToDate
        // 
        this.dtaToDate.Checked = false;
        resources.ApplyResources(this.dtaToDate, "dtaToDate");
        this.dtaToDate.Name = "dtaToDate";
        this.dtaToDate.ShowCheckBox = true;
        this.dtaToDate.ValueChanged += new System.EventHandler((object sender, System.EventArgs e)=>
        {
            if (isfirstspin) { 
                dtaToDate.Value = dtaFromDate.Value; 
                isfirstspin = false; 
            }
        });
        // 
        // dtaFromDate
        // 
        this.dtaFromDate.Checked = false;
        resources.ApplyResources(this.dtaFromDate, "dtaFromDate");
        this.dtaFromDate.Name = "dtaFromDate";
        this.dtaFromDate.ShowCheckBox = true;
        // 
        // providerCallsTable
        // 
        this.providerCallsTable.SetFilterDescription("");
        this.providerCallsTable.BindData(null);
        resources.ApplyResources(this.providerCallsTable, "CallsTableProv");
        this.providerCallsTable.Name = "CallsTableProv";
        this.providerCallsTable.AddChangedHandler(new System.EventHandler(this.CallsTableTs_RowsTotalChanged));
        // 
        // tsMain
        // 
        resources.ApplyResources(this.tsMain, "tsMain");
        this.tsMain.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
        this.tmObneren,
        this.tmProvider,
        this.toolStripSeparator4,
        this.tsCBoxCompareDirection,
        this.tsComboProfiles,
        this.toolStripSeparator5,
        this.tsbStartCompare,
        this.tsButOptions,
        this.toolStripSeparator6});
        this.tsMain.Name = "tsMain";
        // 
        // tmObneren
        // 
        this.tmObneren.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
        this.tmObnerenOpen,
        this.toolStripSeparator12,
        this.tmObnerenRefresh,
        this.toolStripSeparator13,
        this.tmObnerenFilterConstructor,
        this.tmObnerenFilterReset,
        this.toolStripSeparator14,
        this.tmObnerenClose});
        this.tmObneren.Image = Icons.DbConnectIcon();
        resources.ApplyResources(this.tmObneren, "tmObneren");
        this.tmObneren.Name = "tmObneren";
        this.tmObneren.ButtonClick += new System.EventHandler(this.ObnerenOpen_Click);
        // 
        // tmObnerenOpen
        // 
        this.tmObnerenOpen.Image = Icons.DbConnectIcon();
        this.tmObnerenOpen.Name = "tmObnerenOpen";
        resources.ApplyResources(this.tmObnerenOpen, "tmObnerenOpen");
        this.tmObnerenOpen.Click += new System.EventHandler(this.ObnerenOpen_Click);
        // 
        // toolStripSeparator12
        // 
        this.toolStripSeparator12.Name = "toolStripSeparator12";
        resources.ApplyResources(this.toolStripSeparator12, "toolStripSeparator12");
        // 
        // tmObnerenRefresh
        // 
        resources.ApplyResources(this.tmObnerenRefresh, "tmObnerenRefresh");
        this.tmObnerenRefresh.Image = Icons.RefreshIcon();
        this.tmObnerenRefresh.Name = "tmObnerenRefresh";
        this.tmObnerenRefresh.Click += new System.EventHandler(this.ObnerenRefresh_Click);
        // 
        // toolStripSeparator13
        // 
        this.toolStripSeparator13.Name = "toolStripSeparator13";
        resources.ApplyResources(this.toolStripSeparator13, "toolStripSeparator13");
        // 
        // tmObnerenFilterConstructor
        // 
        resources.ApplyResources(this.tmObnerenFilterConstructor, "tmObnerenFilterConstructor");
        this.tmObnerenFilterConstructor.Image = Icons.FilterIcon();
        this.tmObnerenFilterConstructor.Name = "tmObnerenFilterConstructor";
        this.tmObnerenFilterConstructor.Click += new System.EventHandler(this.ObnerenFilterConstructor_Click);
        // 
        // tmObnerenFilterReset
        // 
        resources.ApplyResources(this.tmObnerenFilterReset, "tmObnerenFilterReset");
        this.tmObnerenFilterReset.Image = Icons.ClearFilterIcon();
        this.tmObnerenFilterReset.Name = "tmObnerenFilterReset";
        this.tmObnerenFilterReset.Click += new System.EventHandler((object sender, System.EventArgs e) => { this.CallsTableTs.TriggerResetFilter(); });
        // 
        // toolStripSeparator14
        // 
        this.toolStripSeparator14.Name = "toolStripSeparator14";
        resources.ApplyResources(this.toolStripSeparator14, "toolStripSeparator14");
        // 
        // tmObnerenClose
        // 
        resources.ApplyResources(this.tmObnerenClose, "tmObnerenClose");
        this.tmObnerenClose.Image = Icons.DbCloseIcon();
        this.tmObnerenClose.Name = "tmObnerenClose";
        this.tmObnerenClose.Click += new System.EventHandler(this.ObnerenClose_Click);
        // 
        // tmProvider
        // 
        this.tmProvider.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
        this.tmProviderOpen,
        this.toolStripSeparator15,
        this.tmProviderRefresh,
        this.toolStripSeparator17,
        this.tmProviderFilterConstructor,
        this.tmProviderFilterReset,
        this.toolStripSeparator16,
        this.tmProviderRecentDocs,
        this.toolStripSeparator3,
        this.tmProviderClose});
        this.tmProvider.Image = Icons.OpenIcon();
        resources.ApplyResources(this.tmProvider, "tmProvider");
        this.tmProvider.Name = "tmProvider";
        this.tmProvider.ButtonClick += new System.EventHandler(this.ProviderOpen_Click);
        // 
        // tmProviderOpen
        // 
        this.tmProviderOpen.Image = Icons.OpenIcon();
        this.tmProviderOpen.Name = "tmProviderOpen";
        resources.ApplyResources(this.tmProviderOpen, "tmProviderOpen");
        this.tmProviderOpen.Click += new System.EventHandler(this.ProviderOpen_Click);
        // 
        // toolStripSeparator15
        // 
        this.toolStripSeparator15.Name = "toolStripSeparator15";
        resources.ApplyResources(this.toolStripSeparator15, "toolStripSeparator15");
        // 
        // tmProviderRefresh
        // 
        resources.ApplyResources(this.tmProviderRefresh, "tmProviderRefresh");
        this.tmProviderRefresh.Image = Icons.RefreshIcon();
        this.tmProviderRefresh.Name = "tmProviderRefresh";
        // 
        // toolStripSeparator17
        // 
        this.toolStripSeparator17.Name = "toolStripSeparator17";
        resources.ApplyResources(this.toolStripSeparator17, "toolStripSeparator17");
        // 
        // tmProviderFilterConstructor
        // 
        resources.ApplyResources(this.tmProviderFilterConstructor, "tmProviderFilterConstructor");
        this.tmProviderFilterConstructor.Image = Icons.FilterIcon();
        this.tmProviderFilterConstructor.Name = "tmProviderFilterConstructor";
        this.tmProviderFilterConstructor.Click += new System.EventHandler(this.CProviderFilterConstructor_Click);
        // 
        // tmProviderFilterReset
        // 
        resources.ApplyResources(this.tmProviderFilterReset, "tmProviderFilterReset");
        this.tmProviderFilterReset.Image = Icons.ClearFilterIcon();
        this.tmProviderFilterReset.Name = "tmProviderFilterReset";
        this.tmProviderFilterReset.Click += new System.EventHandler((object sender, System.EventArgs e) => { this.providerCallsTable.TriggerResetFilter(); });
        // 
        // toolStripSeparator16
        // 
        this.toolStripSeparator16.Name = "toolStripSeparator16";
        resources.ApplyResources(this.toolStripSeparator16, "toolStripSeparator16");
        // 
        // tmProviderRecentDocs
        // 
        this.tmProviderRecentDocs.Name = "tmProviderRecentDocs";
        resources.ApplyResources(this.tmProviderRecentDocs, "tmProviderRecentDocs");
        // 
        // toolStripSeparator3
        // 
        this.toolStripSeparator3.Name = "toolStripSeparator3";
        resources.ApplyResources(this.toolStripSeparator3, "toolStripSeparator3");
        // 
        // tmProviderClose
        // 
        resources.ApplyResources(this.tmProviderClose, "tmProviderClose");
        this.tmProviderClose.Image = Icons.CloseIcon();
        this.tmProviderClose.Name = "tmProviderClose";
        this.tmProviderClose.Click += new System.EventHandler(this.ProviderClose_Click);
        // 
        // toolStripSeparator4
        // 
        this.toolStripSeparator4.Name = "toolStripSeparator4";
        resources.ApplyResources(this.toolStripSeparator4, "toolStripSeparator4");
        // 
        // tsCBoxCompareDirection
        // 
        this.tsCBoxCompareDirection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
        this.tsCBoxCompareDirection.Items.AddRange(new object[] {
        resources.GetString("tsCBoxCompareDirection.Items"),
        resources.GetString("tsCBoxCompareDirection.Items1")});
        this.tsCBoxCompareDirection.Name = "tsCBoxCompareDirection";
        resources.ApplyResources(this.tsCBoxCompareDirection, "tsCBoxCompareDirection");
        // 
        // tsComboProfiles
        // 
        this.tsComboProfiles.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
        this.tsComboProfiles.Items.AddRange(new object[] {
        resources.GetString("tsComboProfiles.Items")});
        this.tsComboProfiles.Name = "tsComboProfiles";
        resources.ApplyResources(this.tsComboProfiles, "tsComboProfiles");
        this.tsComboProfiles.Click += new System.EventHandler((object sender, System.EventArgs e) => {return;});
        // 
        // toolStripSeparator5
        // 
        this.toolStripSeparator5.Name = "toolStripSeparator5";
        resources.ApplyResources(this.toolStripSeparator5, "toolStripSeparator5");
        // 
        // tsbStartCompare
        // 
        this.tsbStartCompare.Image = Icons.CompareIcon();
        resources.ApplyResources(this.tsbStartCompare, "tsbStartCompare");
        this.tsbStartCompare.Name = "tsbStartCompare";
        this.tsbStartCompare.Click += new System.EventHandler(this.StartCompare_Click);
        // 
        // tsButOptions
        // 
        this.tsButOptions.Image = Icons.SettingsIcon();
        resources.ApplyResources(this.tsButOptions, "tsButOptions");
        this.tsButOptions.Name = "tsButOptions";
        this.tsButOptions.Click += new System.EventHandler(this.Options_Click);
        // 
        // toolStripSeparator6
        // 
        this.toolStripSeparator6.Name = "toolStripSeparator6";
        resources.ApplyResources(this.toolStripSeparator6, "toolStripSeparator6");
        // 
        // mnuMain
        // 
        this.mnuMain.AllowItemReorder = true;
        this.mnuMain.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
        this.mmObneren,
        this.mmProvider,
        this.mmFilter,
        this.mmAction,
        this.mmView,
        this.mmHelp});
        resources.ApplyResources(this.mnuMain, "mnuMain");
        this.mnuMain.Name = "mnuMain";
        // 
        // mmObneren
        // 
        this.mmObneren.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
        this.mmObnerenOpen,
        this.mmObnerenClose,
        this.mmObnerenRefresh});
        this.mmObneren.Name = "mmObneren";
        resources.ApplyResources(this.mmObneren, "mmObneren");
        // 
        // mmObnerenOpen
        // 
        this.mmObnerenOpen.Image = Icons.DbConnectIcon();
        this.mmObnerenOpen.Name = "mmObnerenOpen";
        resources.ApplyResources(this.mmObnerenOpen, "mmObnerenOpen");
        this.mmObnerenOpen.Click += new System.EventHandler(this.ObnerenOpen_Click);
        // 
        // mmObnerenClose
        // 
        resources.ApplyResources(this.mmObnerenClose, "mmObnerenClose");
        this.mmObnerenClose.Image = Icons.DbCloseIcon();
        this.mmObnerenClose.Name = "mmObnerenClose";
        this.mmObnerenClose.Click += new System.EventHandler(this.ObnerenClose_Click);
        // 
        // mmObnerenRefresh
        // 
        resources.ApplyResources(this.mmObnerenRefresh, "mmObnerenRefresh");
        this.mmObnerenRefresh.Image = Icons.RefreshIcon();
        this.mmObnerenRefresh.Name = "mmObnerenRefresh";
        this.mmObnerenRefresh.Click += new System.EventHandler(this.ObnerenRefresh_Click);
        // 
        // mmProvider
        // 
        this.mmProvider.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
        this.mmProviderOpen,
        this.mmProviderClose,
        this.mmProviderRefresh,
        this.mmProviderRecentDocs});
        this.mmProvider.Name = "mmProvider";
        resources.ApplyResources(this.mmProvider, "mmProvider");
        // 
        // mmProviderOpen
        // 
        this.mmProviderOpen.Image = Icons.OpenIcon();
        this.mmProviderOpen.Name = "mmProviderOpen";
        resources.ApplyResources(this.mmProviderOpen, "mmProviderOpen");
        this.mmProviderOpen.Click += new System.EventHandler(this.ProviderOpen_Click);
        // 
        // mmProviderClose
        // 
        resources.ApplyResources(this.mmProviderClose, "mmProviderClose");
        this.mmProviderClose.Image = Icons.CloseIcon();
        this.mmProviderClose.Name = "mmProviderClose";
        this.mmProviderClose.Click += new System.EventHandler(this.ProviderClose_Click);
        // 
        // mmProviderRefresh
        // 
        resources.ApplyResources(this.mmProviderRefresh, "mmProviderRefresh");
        this.mmProviderRefresh.Image = Icons.RefreshIcon();
        this.mmProviderRefresh.Name = "mmProviderRefresh";
        // 
        // mmProviderRecentDocs
        // 
        this.mmProviderRecentDocs.Name = "mmProviderRecentDocs";
        resources.ApplyResources(this.mmProviderRecentDocs, "mmProviderRecentDocs");
        // 
        // mmFilter
        // 
        this.mmFilter.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
        this.mmFilterDateTime,
        this.tsPlaceholderDevice,
        this.mmFilterTConstructor,
        this.mmFilterPConstructor,
        this.toolStripSeparator10,
        this.mmFilterReset});
        this.mmFilter.Name = "mmFilter";
        resources.ApplyResources(this.mmFilter, "mmFilter");
        // 
        // mmFilterDateTime
        // 
        this.mmFilterDateTime.Name = "mmFilterDateTime";
        resources.ApplyResources(this.mmFilterDateTime, "mmFilterDateTime");
        // 
        // tsPlaceholderDevice
        // 
        this.tsPlaceholderDevice.Name = "tsPlaceholderDevice";
        resources.ApplyResources(this.tsPlaceholderDevice, "tsPlaceholderDevice");
        // 
        // mmFilterTConstructor
        // 
        this.mmFilterTConstructor.Name = "mmFilterTConstructor";
        resources.ApplyResources(this.mmFilterTConstructor, "mmFilterTConstructor");
        // 
        // mmFilterPConstructor
        // 
        this.mmFilterPConstructor.Name = "mmFilterPConstructor";
        resources.ApplyResources(this.mmFilterPConstructor, "mmFilterPConstructor");
        // 
        // toolStripSeparator10
        // 
        this.toolStripSeparator10.Name = "toolStripSeparator10";
        resources.ApplyResources(this.toolStripSeparator10, "toolStripSeparator10");
        // 
        // mmFilterReset
        // 
        this.mmFilterReset.Name = "mmFilterReset";
        resources.ApplyResources(this.mmFilterReset, "mmFilterReset");
        // 
        // mmAction
        // 
        this.mmAction.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
        this.tsmStartCompare,
        this.mmActionOptions,
        this.mmPlaceholderAD,
        this.mmActionOpenSaved});
        this.mmAction.Name = "mmAction";
        resources.ApplyResources(this.mmAction, "mmAction");
        // 
        // tsmStartCompare
        // 
        this.tsmStartCompare.Image = Icons.CompareIcon();
        this.tsmStartCompare.Name = "tsmStartCompare";
        resources.ApplyResources(this.tsmStartCompare, "tsmStartCompare");
        this.tsmStartCompare.Click += new System.EventHandler(this.StartCompare_Click);
        // 
        // mmActionOptions
        // 
        this.mmActionOptions.Image = Icons.SettingsIcon();
        this.mmActionOptions.Name = "mmActionOptions";
        resources.ApplyResources(this.mmActionOptions, "mmActionOptions");
        this.mmActionOptions.Click += new System.EventHandler(this.ActionOptions_Click);
        // 
        // mmPlaceholderAD
        // 
        this.mmPlaceholderAD.Name = "mmPlaceholderAD";
        resources.ApplyResources(this.mmPlaceholderAD, "mmPlaceholderAD");
        // 
        // mmActionOpenSaved
        // 
        this.mmActionOpenSaved.Image = Icons.OpenIcon();
        this.mmActionOpenSaved.Name = "mmActionOpenSaved";
        resources.ApplyResources(this.mmActionOpenSaved, "mmActionOpenSaved");
        this.mmActionOpenSaved.Click += new System.EventHandler((object sender, System.EventArgs e) => {
            System.Windows.Forms.OpenFileDialog openDialog = new System.Windows.Forms.OpenFileDialog();
            openDialog.Filter = "XML Files|*.xml";
            if (openDialog.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
                try
                {
                    System.Data.DataSet newdataset = new System.Data.DataSet();
                    System.Xml.XmlReaderSettings readerSettings = new System.Xml.XmlReaderSettings { DtdProcessing = System.Xml.DtdProcessing.Prohibit, XmlResolver = null };
                    using (System.Xml.XmlReader reader = System.Xml.XmlReader.Create(openDialog.FileName, readerSettings))
                    {
                        newdataset.ReadXml(reader, System.Data.XmlReadMode.ReadSchema);
                    }
                    CompareProfile master = default(CompareProfile).LoadFromString(newdataset.ExtendedProperties["Master"].ToString());
                    CompareProfile slave = default(CompareProfile).LoadFromString(newdataset.ExtendedProperties["Slave"].ToString());
                    ResultsForm frm2 = new ResultsForm(newdataset, master, slave);
                    frm2.Show();
                }
                catch (System.Exception ex)
                {
                    QuataRo.Dialogs.vDialog.VDialog md = new QuataRo.Dialogs.vDialog.VDialog()
                    {
                        Content = string.Format(StringResources.Error(), ex.Message),
                        WindowTitle = System.Windows.Forms.Application.ProductName,
                        ExpandedInformation = ex.ToString(),
                        ExpandFooterArea = true,
                        ExpandedControlText = StringResources.HideDetails(),
                        CollapsedControlText = StringResources.ViewDetails(),
                        MainIcon = QuataRo.Dialogs.vDialog.VDialogIcon.Error,
                        Buttons = new QuataRo.Dialogs.vDialog.VDialogButton[1] { 
                            new QuataRo.Dialogs.vDialog.VDialogButton(QuataRo.Dialogs.vDialog.VDialogResult.OK)
                        }
                    };
                    md.Show();
                }
            }
        });
        // 
        // mmView
        // 
        this.mmView.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
        this.mmViewChangeOrientation,
        this.mmViewLanguageMenu});
        this.mmView.Name = "mmView";
        resources.ApplyResources(this.mmView, "mmView");
        // 
        // mmViewChangeOrientation
        // 
        this.mmViewChangeOrientation.Name = "mmViewChangeOrientation";
        resources.ApplyResources(this.mmViewChangeOrientation, "mmViewChangeOrientation");
        this.mmViewChangeOrientation.Click += new System.EventHandler(this.panelOrientation_Click);
        // 
        // mmViewLanguageMenu
        // 
        this.mmViewLanguageMenu.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
        this.mmViewLanguageComboBox});
        this.mmViewLanguageMenu.Name = "mmViewLanguageMenu";
        resources.ApplyResources(this.mmViewLanguageMenu, "mmViewLanguageMenu");
        // 
        // mmViewLanguageComboBox
        // 
        this.mmViewLanguageComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
        this.mmViewLanguageComboBox.Name = "mmViewLanguageComboBox";
        resources.ApplyResources(this.mmViewLanguageComboBox, "mmViewLanguageComboBox");
        // 
        // mmHelp
        // 
        this.mmHelp.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
        this.mmHelpText,
        this.toolStripSeparator11,
        this.mmHelpAbout});
        this.mmHelp.Name = "mmHelp";
        resources.ApplyResources(this.mmHelp, "mmHelp");
        // 
        // mmHelpText
        // 
        this.mmHelpText.Image = Icons.HelpIcon();
        this.mmHelpText.Name = "mmHelpText";
        resources.ApplyResources(this.mmHelpText, "mmHelpText");
        this.mmHelpText.Click += new System.EventHandler(this.WebHelp_Click);
        // 
        // toolStripSeparator11
        // 
        this.toolStripSeparator11.Name = "toolStripSeparator11";
        resources.ApplyResources(this.toolStripSeparator11, "toolStripSeparator11");
        // 
        // mmHelpAbout
        // 
        this.mmHelpAbout.Name = "mmHelpAbout";
        resources.ApplyResources(this.mmHelpAbout, "mmHelpAbout");
        this.mmHelpAbout.Click += new System.EventHandler((object sender, System.EventArgs e) => { 
            System.Windows.Forms.MessageBox.Show(string.Format("{0} {1} \nThis software is a part of Obneren billing system\nExample Vendor 2009-2011" , System.Windows.Forms.Application.ProductName, System.Windows.Forms.Application.ProductVersion),
                                                  System.Windows.Forms.Application.ProductName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information); 
        });
        // 
        // StatusMain
        // 
        this.StatusMain.GripStyle = System.Windows.Forms.ToolStripGripStyle.Visible;
        this.StatusMain.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
        this.statusMainLabel,
        this.statusProgress});
        resources.ApplyResources(this.StatusMain, "StatusMain");
        this.StatusMain.Name = "StatusMain";
        this.StatusMain.RenderMode = System.Windows.Forms.ToolStripRenderMode.ManagerRenderMode;
        // 
        // statusMainLabel
        // 
        this.statusMainLabel.Name = "statusMainLabel";
        resources.ApplyResources(this.statusMainLabel, "statusMainLabel");
        this.statusMainLabel.Spring = true;
        // 
        // statusProgress
        // 
        this.statusProgress.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
        resources.ApplyResources(this.statusProgress, "statusProgress");
        this.statusProgress.Name = "statusProgress";
        this.statusProgress.Step = 1;
        this.statusProgress.Style = System.Windows.Forms.ProgressBarStyle.Continuous;
        // 
        // pnlProgress
        // 
        this.pnlProgress.Controls.Add(this.pbMain);
        this.pnlProgress.Controls.Add(this.lblStatus);
        this.pnlProgress.Controls.Add(this.picProgress);
        resources.ApplyResources(this.pnlProgress, "pnlProgress");
        this.pnlProgress.Name = "pnlProgress";
        // 
        // pbMain
        // 
        this.pbMain.SetContainerControl(this);
        resources.ApplyResources(this.pbMain, "pbMain");
        this.pbMain.Name = "pbMain";
        // 
        // lblStatus
        // 
        resources.ApplyResources(this.lblStatus, "lblStatus");
        this.lblStatus.Name = "lblStatus";
        // 
        // picProgress
        // 
        this.picProgress.Image = Icons.InfoIcon();
        resources.ApplyResources(this.picProgress, "picProgress");
        this.picProgress.Name = "picProgress";
        this.picProgress.TabStop = false;
        // 
        // registry
        // 
        this.registry.SetWindow(this);
        this.registry.SetKey("HKEY_CURRENT_USER\\Software\\QuataRo\\Obneren\\Compare\\WindowMain");
        // 
        // MainWindow
        // 
        resources.ApplyResources(this, "$this");
        this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
        this.Controls.Add(this.pnlProgress);
        this.Controls.Add(this.StatusMain);
        this.Controls.Add(this.splitContainer);
        this.Controls.Add(this.tsMain);
        this.Controls.Add(this.mnuMain);
        this.MainMenuStrip = this.mnuMain;
        this.Name = "frmMainWindow";
        this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmMainWindow_FormClosing);
        this.splitContainer.Panel1.ResumeLayout(false);
        this.splitContainer.Panel2.ResumeLayout(false);
        this.splitContainer.ResumeLayout(false);
        this.ContextSplitter.ResumeLayout(false);
        this.pnlObnerenOpen.ResumeLayout(false);
        this.pnlObnerenOpen.PerformLayout();
        this.tsMain.ResumeLayout(false);
        this.tsMain.PerformLayout();
        this.mnuMain.ResumeLayout(false);
        this.mnuMain.PerformLayout();
        this.StatusMain.ResumeLayout(false);
        this.StatusMain.PerformLayout();
        this.pnlProgress.ResumeLayout(false);
        this.pnlProgress.PerformLayout();
        ((System.ComponentModel.ISupportInitialize)(this.picProgress)).EndInit();
        this.ResumeLayout(false);
        this.PerformLayout();

    }

    #endregion

}
