/*
 * A modal dialog that edits a CompareProfile through ProfileBindings, where each column, format,
 * code and deviation control is bound to a profile property. At load, and whenever the file format
 * selection changes, a shared list of field names is rebuilt and copied into every column combo
 * box. The names come from the chosen format's fields or, if it has none, from the main window's
 * calls table. The time format choice switches between one time column and separate hour, minute
 * and second columns.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using Model.FixedText;

public sealed class CompareProfileEditor : Form
{
	private IContainer components;
	private Button cmdOK;
	private Button cmdCancel;
	internal BindingSource ProfileBindings;
	private TabControl tabColumns;
	private TabPage tabFields;
	private GroupBox groupBox2;
	private ComboBox cbCostDelimiter;
	private ComboBox cbCost;
	private Label lbCostDelimiter;
	private Label lbCost;
	private GroupBox groupBox1;
	private Panel panelSharedTime;
	private Label lbTimeSeconds;
	private Label lbTimeMinutes;
	private Label lbTimeHour;
	private ComboBox cbTimeSeconds;
	private ComboBox cbTimeMinutes;
	private ComboBox cbTimeHour;
	private Panel panelSingleTime;
	private ComboBox cBoxTimeColumn;
	private Label lbTimeColumn;
	private Label label2;
	private ComboBox cmbTimeFormat;
	private GroupBox gBoxDuration;
	private ComboBox cBoxDurationColumn;
	private Label lbDurationColumn;
	private GroupBox gBoxDateTime;
	private CheckBox chBoxDateTimeWithoutDelimiters;
	private ComboBox cmbDateFormat;
	private Label lbDateTimeFormat;
	private ComboBox cBoxDateTimeColumn;
	private Label lbDateTimeColumn;
	private GroupBox gBoxNumber;
	private Button btPrefixes;
	private Label lbCityCode;
	private Label lbRegionCode;
	private CheckBox chBoxNumInclude8;
	private Label lbNumberColumn;
	private ComboBox cBoxNumberColumn;
	private TextBox tbCityCode;
	private TextBox tbRegionCode;
	private TextBox tbCountryCode;
	private Label lbCountryCode;
	private TextBox tbLongDistanceCode;
	private Label lbLongDistanceCode;
	private TextBox tbInternationalCode;
	private Label lbInternationalCode;
	private TabPage tabDeviations;
	private GroupBox gBoxDurationOptions;
	private NumericUpDown numUpDownDurationDevMax;
	private NumericUpDown numUpDownDurationDevMin;
	private NumericUpDown numUpDownDurationCorrection;
	private Label lbDurationDevMax;
	private Label lbDurationDevMin;
	private Label lbDurationCorrection;
	private GroupBox gBoxTimeOptions;
	private Label lbStartTimeDevMax;
	private Label lbStartTimeDevMin;
	private Label lbStartTimeCorrection;
	private NumericUpDown numUpDownTimeDevMax;
	private NumericUpDown numUpDownTimeDevMin;
	private NumericUpDown numUpDownTimeCorrection;
	private Label label3;
	private Label label1;
	private ComboBox cmbDurationFormat;
	private Label label4;
	private ComboBox cmbFileFormat;
	private Label label5;
	private NumericUpDown numStepsCount;

	/// <summary>
	/// Formats offered in the file format list; if left null, the load handler falls back to
	/// AppState.Instance.FileFormats.
	/// </summary>
	public List<FileFormat> FileFormats;
	/// <summary>
	/// Feeds every column combo box through _UpdateFieldNames; it stays empty until a file format
	/// is selected.
	/// </summary>
	private List<string> fieldNames = new List<string>();

	public CompareProfileEditor()
	{
		InitializeComponent();

		// add the format enumerators to the comboboxes
		cmbDurationFormat.DataSource = Enum.GetValues(typeof(enumDurationFormat));
		cmbDateFormat.DataSource = Enum.GetValues(typeof(enumDateFormat));
		cmbTimeFormat.DataSource = Enum.GetValues(typeof(enumTimeFormat));
	}

	protected override void Dispose(bool disposing)
	{
		if (disposing && components != null)
			components.Dispose();
		base.Dispose(disposing);
	}

	/// <summary>
	/// ProfileBindings starts with typeof(CompareProfile) as its data source, which gives the
	/// bindings the property schema until a caller assigns a profile. The two correction spinners
	/// get a range of -1000 to 1000, because int.MinValue in the decimal flags word sets the sign
	/// bit.
	/// </summary>
	private void InitializeComponent()
	{
		this.components = new Container();
		ComponentResourceManager resources = new ComponentResourceManager(typeof(CompareProfileEditor));
		this.cmdOK = new Button();
		this.cmdCancel = new Button();
		this.tabColumns = new TabControl();
		this.tabFields = new TabPage();
		this.groupBox2 = new GroupBox();
		this.cbCostDelimiter = new ComboBox();
		this.ProfileBindings = new BindingSource(this.components);
		this.cbCost = new ComboBox();
		this.lbCostDelimiter = new Label();
		this.lbCost = new Label();
		this.groupBox1 = new GroupBox();
		this.panelSingleTime = new Panel();
		this.cBoxTimeColumn = new ComboBox();
		this.lbTimeColumn = new Label();
		this.label2 = new Label();
		this.cmbTimeFormat = new ComboBox();
		this.panelSharedTime = new Panel();
		this.lbTimeSeconds = new Label();
		this.lbTimeMinutes = new Label();
		this.lbTimeHour = new Label();
		this.cbTimeSeconds = new ComboBox();
		this.cbTimeMinutes = new ComboBox();
		this.cbTimeHour = new ComboBox();
		this.gBoxDuration = new GroupBox();
		this.cmbDurationFormat = new ComboBox();
		this.label4 = new Label();
		this.cBoxDurationColumn = new ComboBox();
		this.lbDurationColumn = new Label();
		this.gBoxDateTime = new GroupBox();
		this.chBoxDateTimeWithoutDelimiters = new CheckBox();
		this.cmbDateFormat = new ComboBox();
		this.lbDateTimeFormat = new Label();
		this.cBoxDateTimeColumn = new ComboBox();
		this.lbDateTimeColumn = new Label();
		this.gBoxNumber = new GroupBox();
		this.btPrefixes = new Button();
		this.lbCityCode = new Label();
		this.lbRegionCode = new Label();
		this.chBoxNumInclude8 = new CheckBox();
		this.lbNumberColumn = new Label();
		this.cBoxNumberColumn = new ComboBox();
		this.tbCityCode = new TextBox();
		this.tbRegionCode = new TextBox();
		this.tbCountryCode = new TextBox();
		this.lbCountryCode = new Label();
		this.tbLongDistanceCode = new TextBox();
		this.lbLongDistanceCode = new Label();
		this.tbInternationalCode = new TextBox();
		this.lbInternationalCode = new Label();
		this.tabDeviations = new TabPage();
		this.label5 = new Label();
		this.numStepsCount = new NumericUpDown();
		this.gBoxDurationOptions = new GroupBox();
		this.label3 = new Label();
		this.numUpDownDurationDevMax = new NumericUpDown();
		this.numUpDownDurationDevMin = new NumericUpDown();
		this.numUpDownDurationCorrection = new NumericUpDown();
		this.lbDurationDevMax = new Label();
		this.lbDurationDevMin = new Label();
		this.lbDurationCorrection = new Label();
		this.gBoxTimeOptions = new GroupBox();
		this.label1 = new Label();
		this.lbStartTimeDevMax = new Label();
		this.lbStartTimeDevMin = new Label();
		this.lbStartTimeCorrection = new Label();
		this.numUpDownTimeDevMax = new NumericUpDown();
		this.numUpDownTimeDevMin = new NumericUpDown();
		this.numUpDownTimeCorrection = new NumericUpDown();
		this.cmbFileFormat = new ComboBox();
		this.tabColumns.SuspendLayout();
		this.tabFields.SuspendLayout();
		this.groupBox2.SuspendLayout();
		((ISupportInitialize)this.ProfileBindings).BeginInit();
		this.groupBox1.SuspendLayout();
		this.panelSingleTime.SuspendLayout();
		this.panelSharedTime.SuspendLayout();
		this.gBoxDuration.SuspendLayout();
		this.gBoxDateTime.SuspendLayout();
		this.gBoxNumber.SuspendLayout();
		this.tabDeviations.SuspendLayout();
		((ISupportInitialize)this.numStepsCount).BeginInit();
		this.gBoxDurationOptions.SuspendLayout();
		((ISupportInitialize)this.numUpDownDurationDevMax).BeginInit();
		((ISupportInitialize)this.numUpDownDurationDevMin).BeginInit();
		((ISupportInitialize)this.numUpDownDurationCorrection).BeginInit();
		this.gBoxTimeOptions.SuspendLayout();
		((ISupportInitialize)this.numUpDownTimeDevMax).BeginInit();
		((ISupportInitialize)this.numUpDownTimeDevMin).BeginInit();
		((ISupportInitialize)this.numUpDownTimeCorrection).BeginInit();
		this.SuspendLayout();
		// 
		// cmdOK
		// 
		resources.ApplyResources(this.cmdOK, "cmdOK");
		this.cmdOK.Name = "cmdOK";
		this.cmdOK.UseVisualStyleBackColor = true;
		this.cmdOK.Click += new EventHandler(this.cmdOK_Click);
		// 
		// cmdCancel
		// 
		resources.ApplyResources(this.cmdCancel, "cmdCancel");
		this.cmdCancel.DialogResult = DialogResult.Cancel;
		this.cmdCancel.Name = "cmdCancel";
		this.cmdCancel.UseVisualStyleBackColor = true;
		this.cmdCancel.Click += new EventHandler(this.cmdCancel_Click);
		// 
		// tabColumns
		// 
		resources.ApplyResources(this.tabColumns, "tabColumns");
		this.tabColumns.Controls.Add(this.tabFields);
		this.tabColumns.Controls.Add(this.tabDeviations);
		this.tabColumns.Name = "tabColumns";
		this.tabColumns.SelectedIndex = 0;
		// 
		// tabFields
		// 
		resources.ApplyResources(this.tabFields, "tabFields");
		this.tabFields.Controls.Add(this.groupBox2);
		this.tabFields.Controls.Add(this.groupBox1);
		this.tabFields.Controls.Add(this.gBoxDuration);
		this.tabFields.Controls.Add(this.gBoxDateTime);
		this.tabFields.Controls.Add(this.gBoxNumber);
		this.tabFields.Name = "tabFields";
		this.tabFields.UseVisualStyleBackColor = true;
		// 
		// groupBox2
		// 
		resources.ApplyResources(this.groupBox2, "groupBox2");
		this.groupBox2.Controls.Add(this.cbCostDelimiter);
		this.groupBox2.Controls.Add(this.cbCost);
		this.groupBox2.Controls.Add(this.lbCostDelimiter);
		this.groupBox2.Controls.Add(this.lbCost);
		this.groupBox2.Name = "groupBox2";
		this.groupBox2.TabStop = false;
		// 
		// cbCostDelimiter
		// 
		resources.ApplyResources(this.cbCostDelimiter, "cbCostDelimiter");
		this.cbCostDelimiter.DataBindings.Add(new Binding("Text", this.ProfileBindings, "CostDelimiters", true));
		this.cbCostDelimiter.DropDownStyle = ComboBoxStyle.DropDownList;
		this.cbCostDelimiter.FormattingEnabled = true;
		this.cbCostDelimiter.Items.AddRange(new object[] {
			resources.GetString("cbCostDelimiter.Items"),
			resources.GetString("cbCostDelimiter.Items1"),
			resources.GetString("cbCostDelimiter.Items2")});
		this.cbCostDelimiter.Name = "cbCostDelimiter";
		// 
		// ProfileBindings
		// 
		this.ProfileBindings.DataSource = typeof(CompareProfile);
		// 
		// cbCost
		// 
		resources.ApplyResources(this.cbCost, "cbCost");
		this.cbCost.DataBindings.Add(new Binding("Text", this.ProfileBindings, "CostColumn", true));
		this.cbCost.FormattingEnabled = true;
		this.cbCost.Name = "cbCost";
		// 
		// lbCostDelimiter
		// 
		resources.ApplyResources(this.lbCostDelimiter, "lbCostDelimiter");
		this.lbCostDelimiter.Name = "lbCostDelimiter";
		// 
		// lbCost
		// 
		resources.ApplyResources(this.lbCost, "lbCost");
		this.lbCost.Name = "lbCost";
		// 
		// groupBox1
		// 
		resources.ApplyResources(this.groupBox1, "groupBox1");
		this.groupBox1.Controls.Add(this.panelSingleTime);
		this.groupBox1.Controls.Add(this.label2);
		this.groupBox1.Controls.Add(this.cmbTimeFormat);
		this.groupBox1.Controls.Add(this.panelSharedTime);
		this.groupBox1.Name = "groupBox1";
		this.groupBox1.TabStop = false;
		// 
		// panelSingleTime
		// 
		resources.ApplyResources(this.panelSingleTime, "panelSingleTime");
		this.panelSingleTime.Controls.Add(this.cBoxTimeColumn);
		this.panelSingleTime.Controls.Add(this.lbTimeColumn);
		this.panelSingleTime.Name = "panelSingleTime";
		// 
		// cBoxTimeColumn
		// 
		resources.ApplyResources(this.cBoxTimeColumn, "cBoxTimeColumn");
		this.cBoxTimeColumn.DataBindings.Add(new Binding("Text", this.ProfileBindings, "TimeColumn", true));
		this.cBoxTimeColumn.FormattingEnabled = true;
		this.cBoxTimeColumn.Name = "cBoxTimeColumn";
		// 
		// lbTimeColumn
		// 
		resources.ApplyResources(this.lbTimeColumn, "lbTimeColumn");
		this.lbTimeColumn.Name = "lbTimeColumn";
		// 
		// label2
		// 
		resources.ApplyResources(this.label2, "label2");
		this.label2.Name = "label2";
		// 
		// cmbTimeFormat
		// 
		resources.ApplyResources(this.cmbTimeFormat, "cmbTimeFormat");
		this.cmbTimeFormat.DataBindings.Add(new Binding("Text", this.ProfileBindings, "TimeFormat", true));
		this.cmbTimeFormat.DropDownStyle = ComboBoxStyle.DropDownList;
		this.cmbTimeFormat.FormattingEnabled = true;
		this.cmbTimeFormat.Items.AddRange(new object[] {
			resources.GetString("cmbTimeFormat.Items"),
			resources.GetString("cmbTimeFormat.Items1")});
		this.cmbTimeFormat.Name = "cmbTimeFormat";
		this.cmbTimeFormat.SelectedIndexChanged += new EventHandler(this.cmbTimeFormat_SelectedIndexChanged);
		// 
		// panelSharedTime
		// 
		resources.ApplyResources(this.panelSharedTime, "panelSharedTime");
		this.panelSharedTime.Controls.Add(this.lbTimeSeconds);
		this.panelSharedTime.Controls.Add(this.lbTimeMinutes);
		this.panelSharedTime.Controls.Add(this.lbTimeHour);
		this.panelSharedTime.Controls.Add(this.cbTimeSeconds);
		this.panelSharedTime.Controls.Add(this.cbTimeMinutes);
		this.panelSharedTime.Controls.Add(this.cbTimeHour);
		this.panelSharedTime.Name = "panelSharedTime";
		// 
		// lbTimeSeconds
		// 
		resources.ApplyResources(this.lbTimeSeconds, "lbTimeSeconds");
		this.lbTimeSeconds.Name = "lbTimeSeconds";
		// 
		// lbTimeMinutes
		// 
		resources.ApplyResources(this.lbTimeMinutes, "lbTimeMinutes");
		this.lbTimeMinutes.Name = "lbTimeMinutes";
		// 
		// lbTimeHour
		// 
		resources.ApplyResources(this.lbTimeHour, "lbTimeHour");
		this.lbTimeHour.Name = "lbTimeHour";
		// 
		// cbTimeSeconds
		// 
		resources.ApplyResources(this.cbTimeSeconds, "cbTimeSeconds");
		this.cbTimeSeconds.DataBindings.Add(new Binding("Text", this.ProfileBindings, "TimeSecondColumn", true));
		this.cbTimeSeconds.FormattingEnabled = true;
		this.cbTimeSeconds.Name = "cbTimeSeconds";
		// 
		// cbTimeMinutes
		// 
		resources.ApplyResources(this.cbTimeMinutes, "cbTimeMinutes");
		this.cbTimeMinutes.DataBindings.Add(new Binding("Text", this.ProfileBindings, "TimeMinuteColumn", true));
		this.cbTimeMinutes.FormattingEnabled = true;
		this.cbTimeMinutes.Name = "cbTimeMinutes";
		// 
		// cbTimeHour
		// 
		resources.ApplyResources(this.cbTimeHour, "cbTimeHour");
		this.cbTimeHour.DataBindings.Add(new Binding("Text", this.ProfileBindings, "TimeHourColumn", true));
		this.cbTimeHour.FormattingEnabled = true;
		this.cbTimeHour.Name = "cbTimeHour";
		// 
		// gBoxDuration
		// 
		resources.ApplyResources(this.gBoxDuration, "gBoxDuration");
		this.gBoxDuration.Controls.Add(this.cmbDurationFormat);
		this.gBoxDuration.Controls.Add(this.label4);
		this.gBoxDuration.Controls.Add(this.cBoxDurationColumn);
		this.gBoxDuration.Controls.Add(this.lbDurationColumn);
		this.gBoxDuration.Name = "gBoxDuration";
		this.gBoxDuration.TabStop = false;
		// 
		// cmbDurationFormat
		// 
		resources.ApplyResources(this.cmbDurationFormat, "cmbDurationFormat");
		this.cmbDurationFormat.DataBindings.Add(new Binding("Text", this.ProfileBindings, "DurationFormat", true));
		this.cmbDurationFormat.DropDownStyle = ComboBoxStyle.DropDownList;
		this.cmbDurationFormat.FormattingEnabled = true;
		this.cmbDurationFormat.Items.AddRange(new object[] {
			resources.GetString("cmbDurationFormat.Items"),
			resources.GetString("cmbDurationFormat.Items1"),
			resources.GetString("cmbDurationFormat.Items2")});
		this.cmbDurationFormat.Name = "cmbDurationFormat";
		// 
		// label4
		// 
		resources.ApplyResources(this.label4, "label4");
		this.label4.Name = "label4";
		// 
		// cBoxDurationColumn
		// 
		resources.ApplyResources(this.cBoxDurationColumn, "cBoxDurationColumn");
		this.cBoxDurationColumn.DataBindings.Add(new Binding("Text", this.ProfileBindings, "DurationColumn", true));
		this.cBoxDurationColumn.FormattingEnabled = true;
		this.cBoxDurationColumn.Name = "cBoxDurationColumn";
		// 
		// lbDurationColumn
		// 
		resources.ApplyResources(this.lbDurationColumn, "lbDurationColumn");
		this.lbDurationColumn.Name = "lbDurationColumn";
		// 
		// gBoxDateTime
		// 
		resources.ApplyResources(this.gBoxDateTime, "gBoxDateTime");
		this.gBoxDateTime.Controls.Add(this.chBoxDateTimeWithoutDelimiters);
		this.gBoxDateTime.Controls.Add(this.cmbDateFormat);
		this.gBoxDateTime.Controls.Add(this.lbDateTimeFormat);
		this.gBoxDateTime.Controls.Add(this.cBoxDateTimeColumn);
		this.gBoxDateTime.Controls.Add(this.lbDateTimeColumn);
		this.gBoxDateTime.Name = "gBoxDateTime";
		this.gBoxDateTime.TabStop = false;
		// 
		// chBoxDateTimeWithoutDelimiters
		// 
		resources.ApplyResources(this.chBoxDateTimeWithoutDelimiters, "chBoxDateTimeWithoutDelimiters");
		this.chBoxDateTimeWithoutDelimiters.DataBindings.Add(new Binding("Checked", this.ProfileBindings, "DateTimeNoSeparators", true));
		this.chBoxDateTimeWithoutDelimiters.Name = "chBoxDateTimeWithoutDelimiters";
		this.chBoxDateTimeWithoutDelimiters.UseVisualStyleBackColor = true;
		// 
		// cmbDateFormat
		// 
		resources.ApplyResources(this.cmbDateFormat, "cmbDateFormat");
		this.cmbDateFormat.DataBindings.Add(new Binding("Text", this.ProfileBindings, "DateTimeFormat", true));
		this.cmbDateFormat.DropDownStyle = ComboBoxStyle.DropDownList;
		this.cmbDateFormat.FormattingEnabled = true;
		this.cmbDateFormat.Items.AddRange(new object[] {
			resources.GetString("cmbDateFormat.Items"),
			resources.GetString("cmbDateFormat.Items1"),
			resources.GetString("cmbDateFormat.Items2")});
		this.cmbDateFormat.Name = "cmbDateFormat";
		// 
		// lbDateTimeFormat
		// 
		resources.ApplyResources(this.lbDateTimeFormat, "lbDateTimeFormat");
		this.lbDateTimeFormat.Name = "lbDateTimeFormat";
		// 
		// cBoxDateTimeColumn
		// 
		resources.ApplyResources(this.cBoxDateTimeColumn, "cBoxDateTimeColumn");
		this.cBoxDateTimeColumn.DataBindings.Add(new Binding("Text", this.ProfileBindings, "DateTimeColumn", true));
		this.cBoxDateTimeColumn.FormattingEnabled = true;
		this.cBoxDateTimeColumn.Name = "cBoxDateTimeColumn";
		// 
		// lbDateTimeColumn
		// 
		resources.ApplyResources(this.lbDateTimeColumn, "lbDateTimeColumn");
		this.lbDateTimeColumn.Name = "lbDateTimeColumn";
		// 
		// gBoxNumber
		// 
		resources.ApplyResources(this.gBoxNumber, "gBoxNumber");
		this.gBoxNumber.Controls.Add(this.btPrefixes);
		this.gBoxNumber.Controls.Add(this.lbCityCode);
		this.gBoxNumber.Controls.Add(this.lbRegionCode);
		this.gBoxNumber.Controls.Add(this.chBoxNumInclude8);
		this.gBoxNumber.Controls.Add(this.lbNumberColumn);
		this.gBoxNumber.Controls.Add(this.cBoxNumberColumn);
		this.gBoxNumber.Controls.Add(this.tbCityCode);
		this.gBoxNumber.Controls.Add(this.tbRegionCode);
		this.gBoxNumber.Controls.Add(this.tbCountryCode);
		this.gBoxNumber.Controls.Add(this.lbCountryCode);
		this.gBoxNumber.Controls.Add(this.tbLongDistanceCode);
		this.gBoxNumber.Controls.Add(this.lbLongDistanceCode);
		this.gBoxNumber.Controls.Add(this.tbInternationalCode);
		this.gBoxNumber.Controls.Add(this.lbInternationalCode);
		this.gBoxNumber.Name = "gBoxNumber";
		this.gBoxNumber.TabStop = false;
		// 
		// btPrefixes
		// 
		resources.ApplyResources(this.btPrefixes, "btPrefixes");
		this.btPrefixes.Name = "btPrefixes";
		this.btPrefixes.UseVisualStyleBackColor = true;
		this.btPrefixes.Click += new EventHandler(this.btPrefixes_Click);
		// 
		// lbCityCode
		// 
		resources.ApplyResources(this.lbCityCode, "lbCityCode");
		this.lbCityCode.Name = "lbCityCode";
		// 
		// lbRegionCode
		// 
		resources.ApplyResources(this.lbRegionCode, "lbRegionCode");
		this.lbRegionCode.Name = "lbRegionCode";
		// 
		// chBoxNumInclude8
		// 
		resources.ApplyResources(this.chBoxNumInclude8, "chBoxNumInclude8");
		this.chBoxNumInclude8.DataBindings.Add(new Binding("Checked", this.ProfileBindings, "NumberIncludeLongDistance", true));
		this.chBoxNumInclude8.Name = "chBoxNumInclude8";
		this.chBoxNumInclude8.UseVisualStyleBackColor = true;
		// 
		// lbNumberColumn
		// 
		resources.ApplyResources(this.lbNumberColumn, "lbNumberColumn");
		this.lbNumberColumn.Name = "lbNumberColumn";
		// 
		// cBoxNumberColumn
		// 
		resources.ApplyResources(this.cBoxNumberColumn, "cBoxNumberColumn");
		this.cBoxNumberColumn.DataBindings.Add(new Binding("Text", this.ProfileBindings, "NumberColumn", true));
		this.cBoxNumberColumn.FormattingEnabled = true;
		this.cBoxNumberColumn.Name = "cBoxNumberColumn";
		// 
		// tbCityCode
		// 
		resources.ApplyResources(this.tbCityCode, "tbCityCode");
		this.tbCityCode.DataBindings.Add(new Binding("Text", this.ProfileBindings, "CityCode", true));
		this.tbCityCode.Name = "tbCityCode";
		// 
		// tbRegionCode
		// 
		resources.ApplyResources(this.tbRegionCode, "tbRegionCode");
		this.tbRegionCode.DataBindings.Add(new Binding("Text", this.ProfileBindings, "RegionCode", true));
		this.tbRegionCode.Name = "tbRegionCode";
		// 
		// tbCountryCode
		// 
		resources.ApplyResources(this.tbCountryCode, "tbCountryCode");
		this.tbCountryCode.DataBindings.Add(new Binding("Text", this.ProfileBindings, "CountryCode", true));
		this.tbCountryCode.Name = "tbCountryCode";
		// 
		// lbCountryCode
		// 
		resources.ApplyResources(this.lbCountryCode, "lbCountryCode");
		this.lbCountryCode.Name = "lbCountryCode";
		// 
		// tbLongDistanceCode
		// 
		resources.ApplyResources(this.tbLongDistanceCode, "tbLongDistanceCode");
		this.tbLongDistanceCode.DataBindings.Add(new Binding("Text", this.ProfileBindings, "LongDistanceCode", true));
		this.tbLongDistanceCode.Name = "tbLongDistanceCode";
		// 
		// lbLongDistanceCode
		// 
		resources.ApplyResources(this.lbLongDistanceCode, "lbLongDistanceCode");
		this.lbLongDistanceCode.Name = "lbLongDistanceCode";
		// 
		// tbInternationalCode
		// 
		resources.ApplyResources(this.tbInternationalCode, "tbInternationalCode");
		this.tbInternationalCode.DataBindings.Add(new Binding("Text", this.ProfileBindings, "InternationalCode", true));
		this.tbInternationalCode.Name = "tbInternationalCode";
		// 
		// lbInternationalCode
		// 
		resources.ApplyResources(this.lbInternationalCode, "lbInternationalCode");
		this.lbInternationalCode.Name = "lbInternationalCode";
		// 
		// tabDeviations
		// 
		resources.ApplyResources(this.tabDeviations, "tabDeviations");
		this.tabDeviations.Controls.Add(this.label5);
		this.tabDeviations.Controls.Add(this.numStepsCount);
		this.tabDeviations.Controls.Add(this.gBoxDurationOptions);
		this.tabDeviations.Controls.Add(this.gBoxTimeOptions);
		this.tabDeviations.Name = "tabDeviations";
		this.tabDeviations.UseVisualStyleBackColor = true;
		// 
		// label5
		// 
		resources.ApplyResources(this.label5, "label5");
		this.label5.Name = "label5";
		// 
		// numStepsCount
		// 
		resources.ApplyResources(this.numStepsCount, "numStepsCount");
		this.numStepsCount.DataBindings.Add(new Binding("Value", this.ProfileBindings, "StepsCount", true));
		this.numStepsCount.Maximum = new decimal(new int[] { 1000, 0, 0, 0 });
		this.numStepsCount.Name = "numStepsCount";
		this.numStepsCount.Value = new decimal(new int[] { 120, 0, 0, 0 });
		// 
		// gBoxDurationOptions
		// 
		resources.ApplyResources(this.gBoxDurationOptions, "gBoxDurationOptions");
		this.gBoxDurationOptions.Controls.Add(this.label3);
		this.gBoxDurationOptions.Controls.Add(this.numUpDownDurationDevMax);
		this.gBoxDurationOptions.Controls.Add(this.numUpDownDurationDevMin);
		this.gBoxDurationOptions.Controls.Add(this.numUpDownDurationCorrection);
		this.gBoxDurationOptions.Controls.Add(this.lbDurationDevMax);
		this.gBoxDurationOptions.Controls.Add(this.lbDurationDevMin);
		this.gBoxDurationOptions.Controls.Add(this.lbDurationCorrection);
		this.gBoxDurationOptions.Name = "gBoxDurationOptions";
		this.gBoxDurationOptions.TabStop = false;
		// 
		// label3
		// 
		resources.ApplyResources(this.label3, "label3");
		this.label3.Name = "label3";
		// 
		// numUpDownDurationDevMax
		// 
		resources.ApplyResources(this.numUpDownDurationDevMax, "numUpDownDurationDevMax");
		this.numUpDownDurationDevMax.DataBindings.Add(new Binding("Value", this.ProfileBindings, "DurationTimeDeviationStep", true));
		this.numUpDownDurationDevMax.Maximum = new decimal(new int[] { 1000, 0, 0, 0 });
		this.numUpDownDurationDevMax.Name = "numUpDownDurationDevMax";
		this.numUpDownDurationDevMax.Value = new decimal(new int[] { 120, 0, 0, 0 });
		// 
		// numUpDownDurationDevMin
		// 
		resources.ApplyResources(this.numUpDownDurationDevMin, "numUpDownDurationDevMin");
		this.numUpDownDurationDevMin.DataBindings.Add(new Binding("Value", this.ProfileBindings, "DurationTimeDeviationMin", true));
		this.numUpDownDurationDevMin.Name = "numUpDownDurationDevMin";
		this.numUpDownDurationDevMin.Value = new decimal(new int[] { 1, 0, 0, 0 });
		// 
		// numUpDownDurationCorrection
		// 
		resources.ApplyResources(this.numUpDownDurationCorrection, "numUpDownDurationCorrection");
		this.numUpDownDurationCorrection.DataBindings.Add(new Binding("Value", this.ProfileBindings, "DurationCorrection", true));
		this.numUpDownDurationCorrection.Maximum = new decimal(new int[] { 1000, 0, 0, 0 });
		this.numUpDownDurationCorrection.Minimum = new decimal(new int[] { 1000, 0, 0, int.MinValue });
		this.numUpDownDurationCorrection.Name = "numUpDownDurationCorrection";
		// 
		// lbDurationDevMax
		// 
		resources.ApplyResources(this.lbDurationDevMax, "lbDurationDevMax");
		this.lbDurationDevMax.Name = "lbDurationDevMax";
		// 
		// lbDurationDevMin
		// 
		resources.ApplyResources(this.lbDurationDevMin, "lbDurationDevMin");
		this.lbDurationDevMin.Name = "lbDurationDevMin";
		// 
		// lbDurationCorrection
		// 
		resources.ApplyResources(this.lbDurationCorrection, "lbDurationCorrection");
		this.lbDurationCorrection.Name = "lbDurationCorrection";
		// 
		// gBoxTimeOptions
		// 
		resources.ApplyResources(this.gBoxTimeOptions, "gBoxTimeOptions");
		this.gBoxTimeOptions.Controls.Add(this.label1);
		this.gBoxTimeOptions.Controls.Add(this.lbStartTimeDevMax);
		this.gBoxTimeOptions.Controls.Add(this.lbStartTimeDevMin);
		this.gBoxTimeOptions.Controls.Add(this.lbStartTimeCorrection);
		this.gBoxTimeOptions.Controls.Add(this.numUpDownTimeDevMax);
		this.gBoxTimeOptions.Controls.Add(this.numUpDownTimeDevMin);
		this.gBoxTimeOptions.Controls.Add(this.numUpDownTimeCorrection);
		this.gBoxTimeOptions.Name = "gBoxTimeOptions";
		this.gBoxTimeOptions.TabStop = false;
		// 
		// label1
		// 
		resources.ApplyResources(this.label1, "label1");
		this.label1.Name = "label1";
		// 
		// lbStartTimeDevMax
		// 
		resources.ApplyResources(this.lbStartTimeDevMax, "lbStartTimeDevMax");
		this.lbStartTimeDevMax.Name = "lbStartTimeDevMax";
		// 
		// lbStartTimeDevMin
		// 
		resources.ApplyResources(this.lbStartTimeDevMin, "lbStartTimeDevMin");
		this.lbStartTimeDevMin.Name = "lbStartTimeDevMin";
		// 
		// lbStartTimeCorrection
		// 
		resources.ApplyResources(this.lbStartTimeCorrection, "lbStartTimeCorrection");
		this.lbStartTimeCorrection.Name = "lbStartTimeCorrection";
		// 
		// numUpDownTimeDevMax
		// 
		resources.ApplyResources(this.numUpDownTimeDevMax, "numUpDownTimeDevMax");
		this.numUpDownTimeDevMax.DataBindings.Add(new Binding("Value", this.ProfileBindings, "StartTimeDeviationStep", true));
		this.numUpDownTimeDevMax.Maximum = new decimal(new int[] { 1000, 0, 0, 0 });
		this.numUpDownTimeDevMax.Name = "numUpDownTimeDevMax";
		this.numUpDownTimeDevMax.Value = new decimal(new int[] { 120, 0, 0, 0 });
		// 
		// numUpDownTimeDevMin
		// 
		resources.ApplyResources(this.numUpDownTimeDevMin, "numUpDownTimeDevMin");
		this.numUpDownTimeDevMin.DataBindings.Add(new Binding("Value", this.ProfileBindings, "StartTimeDeviationMin", true));
		this.numUpDownTimeDevMin.Name = "numUpDownTimeDevMin";
		this.numUpDownTimeDevMin.Value = new decimal(new int[] { 1, 0, 0, 0 });
		// 
		// numUpDownTimeCorrection
		// 
		resources.ApplyResources(this.numUpDownTimeCorrection, "numUpDownTimeCorrection");
		this.numUpDownTimeCorrection.DataBindings.Add(new Binding("Value", this.ProfileBindings, "StartTimeCorrection", true));
		this.numUpDownTimeCorrection.Maximum = new decimal(new int[] { 1000, 0, 0, 0 });
		this.numUpDownTimeCorrection.Minimum = new decimal(new int[] { 1000, 0, 0, int.MinValue });
		this.numUpDownTimeCorrection.Name = "numUpDownTimeCorrection";
		// 
		// cmbFileFormat
		// 
		resources.ApplyResources(this.cmbFileFormat, "cmbFileFormat");
		this.cmbFileFormat.DropDownStyle = ComboBoxStyle.DropDownList;
		this.cmbFileFormat.FormattingEnabled = true;
		this.cmbFileFormat.Name = "cmbFileFormat";
		this.cmbFileFormat.SelectedIndexChanged += new EventHandler(this.cmbFileFormat_SelectedIndexChanged);
		// 
		// CompareProfileEditor
		// 
		this.AcceptButton = this.cmdOK;
		resources.ApplyResources(this, "$this");
		this.AutoScaleMode = AutoScaleMode.Font;
		this.CancelButton = this.cmdCancel;
		this.Controls.Add(this.cmbFileFormat);
		this.Controls.Add(this.tabColumns);
		this.Controls.Add(this.cmdCancel);
		this.Controls.Add(this.cmdOK);
		this.FormBorderStyle = FormBorderStyle.FixedDialog;
		this.MaximizeBox = false;
		this.MinimizeBox = false;
		this.Name = "frmCompareProfileEditor";
		this.ShowInTaskbar = false;
		this.Load += new EventHandler(this.frmCompareProfileEditor_Load);
		this.tabColumns.ResumeLayout(false);
		this.tabFields.ResumeLayout(false);
		this.groupBox2.ResumeLayout(false);
		this.groupBox2.PerformLayout();
		((ISupportInitialize)this.ProfileBindings).EndInit();
		this.groupBox1.ResumeLayout(false);
		this.groupBox1.PerformLayout();
		this.panelSingleTime.ResumeLayout(false);
		this.panelSingleTime.PerformLayout();
		this.panelSharedTime.ResumeLayout(false);
		this.panelSharedTime.PerformLayout();
		this.gBoxDuration.ResumeLayout(false);
		this.gBoxDuration.PerformLayout();
		this.gBoxDateTime.ResumeLayout(false);
		this.gBoxDateTime.PerformLayout();
		this.gBoxNumber.ResumeLayout(false);
		this.gBoxNumber.PerformLayout();
		this.tabDeviations.ResumeLayout(false);
		this.tabDeviations.PerformLayout();
		((ISupportInitialize)this.numStepsCount).EndInit();
		this.gBoxDurationOptions.ResumeLayout(false);
		this.gBoxDurationOptions.PerformLayout();
		((ISupportInitialize)this.numUpDownDurationDevMax).EndInit();
		((ISupportInitialize)this.numUpDownDurationDevMin).EndInit();
		((ISupportInitialize)this.numUpDownDurationCorrection).EndInit();
		this.gBoxTimeOptions.ResumeLayout(false);
		this.gBoxTimeOptions.PerformLayout();
		((ISupportInitialize)this.numUpDownTimeDevMax).EndInit();
		((ISupportInitialize)this.numUpDownTimeDevMin).EndInit();
		((ISupportInitialize)this.numUpDownTimeCorrection).EndInit();
		this.ResumeLayout(false);
	}

	#region Form events
	/// <summary>
	/// Field names are filled before the data source is set, because assigning DataSource selects a
	/// format and can raise SelectedIndexChanged, which rebuilds the names.
	/// </summary>
	private void frmCompareProfileEditor_Load(object sender, EventArgs e)
	{
		_UpdateFieldNames();
		cmbFileFormat.DataSource = FileFormats ?? AppState.Instance.FileFormats;
	}

	private void cmbTimeFormat_SelectedIndexChanged(object sender, EventArgs e)
	{
		// The cast holds because the constructor filled this list with enumTimeFormat values.
		// SeparateColumns shows the hour, minute and second panel; any other value shows the
		// single column panel.
		var sep = (enumTimeFormat)cmbTimeFormat.SelectedItem == enumTimeFormat.SeparateColumns;
		panelSharedTime.Visible = sep;
		panelSingleTime.Visible = !sep;
	}

	private void cmdOK_Click(object sender, EventArgs e)
	{
		DialogResult = DialogResult.OK;
		Close();
	}

	/// <summary>
	/// The button already carries DialogResult.Cancel and is the form's CancelButton, so this
	/// handler needs no body.
	/// </summary>
	private void cmdCancel_Click(object sender, EventArgs e)
	{
	}

	private void cmbFileFormat_SelectedIndexChanged(object sender, EventArgs e)
    {
		// The leading empty string gives each column list a blank choice for an unset column. For
		// example, fields A and B give the list "", A, B.
		fieldNames = new List<string>{ string.Empty };

		if (((FileFormat)cmbFileFormat.SelectedItem).Fields.Count > 0)
			foreach (Field field in ((FileFormat)cmbFileFormat.SelectedItem).Fields)
				fieldNames.Add(field.Name);
		else
        {
			try
			{
				// The fallback reads column names from the first open MainWindow; any failure is
				// swallowed, leaving only the blank entry.
				var dataView = System.Linq.Enumerable.First(System.Linq.Enumerable.OfType<MainWindow>(Application.OpenForms)).providerCallsTable.GetDataView();
				foreach (System.Data.DataColumn column in dataView.Table.Columns)
					fieldNames.Add(column.ColumnName);
			}
			catch
			{
				// ignored
			}
        }
		_UpdateFieldNames();
	}
	#endregion

	#region Private methods
	/// <summary>
	/// Clears and refills all eight column lists from fieldNames.
	/// </summary>
	private void _UpdateFieldNames()
	{
		cBoxNumberColumn.Items.Clear();
		cBoxNumberColumn.Items.AddRange(fieldNames.ToArray());

		cBoxDateTimeColumn.Items.Clear();
		cBoxDateTimeColumn.Items.AddRange(fieldNames.ToArray());

		cBoxDurationColumn.Items.Clear();
		cBoxDurationColumn.Items.AddRange(fieldNames.ToArray());

		cBoxTimeColumn.Items.Clear();
		cBoxTimeColumn.Items.AddRange(fieldNames.ToArray());

		cbTimeHour.Items.Clear();
		cbTimeHour.Items.AddRange(fieldNames.ToArray());

		cbTimeMinutes.Items.Clear();
		cbTimeMinutes.Items.AddRange(fieldNames.ToArray());

		cbTimeSeconds.Items.Clear();
		cbTimeSeconds.Items.AddRange(fieldNames.ToArray());

		cbCost.Items.Clear();
		cbCost.Items.AddRange(fieldNames.ToArray());
	}
	#endregion

	private void btPrefixes_Click(object sender, EventArgs e)
	{
		PrefixesDialog fp = new PrefixesDialog();
		// By this point DataSource must hold a CompareProfile instance rather than the type
		// assigned in InitializeComponent, or this cast throws. The dialog's result is ignored.
		fp.Prefixes = ((CompareProfile)this.ProfileBindings.DataSource).PrefixesList;
		fp.ShowDialog();
	}
}
