/*
 * A modal dialog for editing one FileFormat and previewing how it parses a sample file. The caller
 * must put a FileFormat instance into FormatBinding.DataSource before showing the form. The Load
 * handler takes that instance as m_Format, and the bound controls, field toolbar and context menu
 * all change it in place. Each change starts a one-shot 500 ms timer, whose Elapsed handler
 * re-imports the chosen test file and pushes the raw text and parsed table back to the UI thread.
 */
using System;
using System.IO;
using System.Reflection;
using System.Data;
using System.Linq;
using System.Timers;
using System.Windows.Forms;
using System.Collections.Generic;
using System.ComponentModel;
using BrightIdeasSoftware;
using Model.FixedText;
using Model;

public sealed class FileFormatEditorForm : Form
{
	private System.ComponentModel.IContainer components;
	private System.Windows.Forms.Button cmdOK;
	private System.Windows.Forms.Button cmdCancel;
	private System.Windows.Forms.TextBox nameTextBox;
	internal System.Windows.Forms.BindingSource FormatBinding;
	private BrightIdeasSoftware.ObjectListView lvFields;
	private System.Windows.Forms.ToolStrip tsFieldsEditor;
	private System.Windows.Forms.ComboBox cmbEncoding;
	private System.Windows.Forms.ToolStripButton tsbAddField;
	private System.Windows.Forms.ToolStripButton tsbEditField;
	private System.Windows.Forms.ToolStripButton tsbDeleteField;
	private System.Windows.Forms.ContextMenuStrip mnuFieldContext;
	private System.Windows.Forms.ToolStripMenuItem tsmAdd;
	private System.Windows.Forms.ToolStripMenuItem tsmEdit;
	private System.Windows.Forms.ToolStripMenuItem tsmRemove;
	private System.Windows.Forms.ComboBox cmbRowDelimiter;
	private System.Windows.Forms.LinkLabel lnkChooseTestFile;
	private BrightIdeasSoftware.OLVColumn colName;
	private BrightIdeasSoftware.OLVColumn colStart;
	private BrightIdeasSoftware.OLVColumn colLength;
	private BrightIdeasSoftware.OLVColumn colEnd;
	private System.Windows.Forms.DataGridView grdSample;
	private System.Windows.Forms.ComboBox cmbColumnDelimiter;
	private System.Windows.Forms.ComboBox cmbFileReader;
	private System.Windows.Forms.TextBox txtExtensions;
	private RegistryWindowState windowState;
	private System.Windows.Forms.SplitContainer splitterSample;
	private System.Windows.Forms.TextBox txtSample;
	private System.Windows.Forms.ToolStripButton toolStripButton1;
	private System.Windows.Forms.ComboBox cmbFirstRowContent;
	/// <summary>
	/// Created in Load and used to read the typed selection of lvFields, so handlers that use it
	/// must not run before Load.
	/// </summary>
	private TypedObjectListView<Field> m_FieldsVO;
	private FileFormat m_Format;
	/// <summary>
	/// Stays null until a file is picked, and refreshSample does nothing while it is null or empty.
	/// </summary>
	private string testFile;
	/// <summary>
	/// Elapsed runs on a thread-pool thread, not the UI thread, which is why refreshSample marshals
	/// its UI updates through Invoke.
	/// </summary>
	private System.Timers.Timer refreshSampleTimer;

	public FileFormatEditorForm()
	{
		// AutoReset false makes each Start produce a single refresh.
		this.refreshSampleTimer = new System.Timers.Timer(500) { AutoReset = false };
		this.refreshSampleTimer.Elapsed += this.elapsedHandler;
		this.InitializeComponent();
		// The enum lists are assigned after InitializeComponent, because the combo boxes exist
		// only from that point.
		this.cmbFileReader.DataSource = Enum.GetValues(typeof(FileFormat.EnumFileFormat));
		this.cmbEncoding.DataSource = Enum.GetValues(typeof(FileFormat.EnumEncodingType));
		this.cmbFirstRowContent.DataSource = Enum.GetValues(typeof(FileFormat.EnumFirstRowContent));
	}

	protected override void Dispose(bool disposing)
	{
		if (disposing && (this.components != null))
		{
			this.components.Dispose();
		}
		base.Dispose(disposing);
	}

	private void InitializeComponent()
	{
		this.components = new System.ComponentModel.Container();
		System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FileFormatEditorForm));
		System.Windows.Forms.Label nameLabel = new System.Windows.Forms.Label();
		System.Windows.Forms.Label rowDelimiterLabel = new System.Windows.Forms.Label();
		System.Windows.Forms.Label encodingLabel = new System.Windows.Forms.Label();
		this.splitterSample = new System.Windows.Forms.SplitContainer();
		this.txtSample = new System.Windows.Forms.TextBox();
		this.grdSample = new System.Windows.Forms.DataGridView();
		this.cmdOK = new System.Windows.Forms.Button();
		this.cmdCancel = new System.Windows.Forms.Button();
		this.nameTextBox = new System.Windows.Forms.TextBox();
		this.FormatBinding = new System.Windows.Forms.BindingSource(this.components);
		this.lvFields = new BrightIdeasSoftware.ObjectListView();
		this.colName = new BrightIdeasSoftware.OLVColumn();
		this.colStart = new BrightIdeasSoftware.OLVColumn();
		this.colLength = new BrightIdeasSoftware.OLVColumn();
		this.colEnd = new BrightIdeasSoftware.OLVColumn();
		this.mnuFieldContext = new System.Windows.Forms.ContextMenuStrip(this.components);
		this.tsmAdd = new System.Windows.Forms.ToolStripMenuItem();
		this.tsmEdit = new System.Windows.Forms.ToolStripMenuItem();
		this.tsmRemove = new System.Windows.Forms.ToolStripMenuItem();
		this.tsFieldsEditor = new System.Windows.Forms.ToolStrip();
		this.tsbAddField = new System.Windows.Forms.ToolStripButton();
		this.tsbEditField = new System.Windows.Forms.ToolStripButton();
		this.tsbDeleteField = new System.Windows.Forms.ToolStripButton();
		this.toolStripButton1 = new System.Windows.Forms.ToolStripButton();
		this.cmbEncoding = new System.Windows.Forms.ComboBox();
		this.cmbRowDelimiter = new System.Windows.Forms.ComboBox();
		this.lnkChooseTestFile = new System.Windows.Forms.LinkLabel();
		this.cmbColumnDelimiter = new System.Windows.Forms.ComboBox();
		this.cmbFileReader = new System.Windows.Forms.ComboBox();
		this.txtExtensions = new System.Windows.Forms.TextBox();
		this.cmbFirstRowContent = new System.Windows.Forms.ComboBox();
		System.Windows.Forms.Label label1 = new System.Windows.Forms.Label();
		System.Windows.Forms.Label label2 = new System.Windows.Forms.Label();
		System.Windows.Forms.Label label3 = new System.Windows.Forms.Label();
		System.Windows.Forms.Label lblFirstRowContent = new System.Windows.Forms.Label();
		this.splitterSample.Panel1.SuspendLayout();
		this.splitterSample.Panel2.SuspendLayout();
		this.splitterSample.SuspendLayout();
		((System.ComponentModel.ISupportInitialize)(this.grdSample)).BeginInit();
		((System.ComponentModel.ISupportInitialize)(this.FormatBinding)).BeginInit();
		((System.ComponentModel.ISupportInitialize)(this.lvFields)).BeginInit();
		this.mnuFieldContext.SuspendLayout();
		this.tsFieldsEditor.SuspendLayout();
		this.SuspendLayout();
		//
		//nameLabel
		//
		resources.ApplyResources(nameLabel, "nameLabel");
		nameLabel.Name = "nameLabel";
		//
		//rowDelimiterLabel
		//
		resources.ApplyResources(rowDelimiterLabel, "rowDelimiterLabel");
		rowDelimiterLabel.Name = "rowDelimiterLabel";
		//
		//encodingLabel
		//
		resources.ApplyResources(encodingLabel, "encodingLabel");
		encodingLabel.Name = "encodingLabel";
		//
		//label1
		//
		resources.ApplyResources(label1, "label1");
		label1.Name = "label1";
		//
		//label2
		//
		resources.ApplyResources(label2, "label2");
		label2.Name = "label2";
		//
		//label3
		//
		resources.ApplyResources(label3, "label3");
		label3.Name = "label3";
		//
		//lblFirstRowContent
		//
		resources.ApplyResources(lblFirstRowContent, "lblFirstRowContent");
		lblFirstRowContent.Name = "lblFirstRowContent";
		//
		//splitterSample
		//
		resources.ApplyResources(this.splitterSample, "splitterSample");
		this.splitterSample.Name = "splitterSample";
		//
		//splitterSample.Panel1
		//
		resources.ApplyResources(this.splitterSample.Panel1, "splitterSample.Panel1");
		this.splitterSample.Panel1.Controls.Add(this.txtSample);
		//
		//splitterSample.Panel2
		//
		resources.ApplyResources(this.splitterSample.Panel2, "splitterSample.Panel2");
		this.splitterSample.Panel2.Controls.Add(this.grdSample);
		//
		//txtSample
		//
		resources.ApplyResources(this.txtSample, "txtSample");
		this.txtSample.Name = "txtSample";
		this.txtSample.ReadOnly = true;
		//
		//grdSample
		//
		resources.ApplyResources(this.grdSample, "grdSample");
		this.grdSample.AllowUserToAddRows = false;
		this.grdSample.AllowUserToDeleteRows = false;
		this.grdSample.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells;
		this.grdSample.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
		this.grdSample.Name = "grdSample";
		//
		//cmdOK
		//
		resources.ApplyResources(this.cmdOK, "cmdOK");
		this.cmdOK.Name = "cmdOK";
		this.cmdOK.UseVisualStyleBackColor = true;
		this.cmdOK.Click += new System.EventHandler(this.cmdOK_Click);
		//
		//cmdCancel
		//
		resources.ApplyResources(this.cmdCancel, "cmdCancel");
		this.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
		this.cmdCancel.Name = "cmdCancel";
		this.cmdCancel.UseVisualStyleBackColor = true;
		this.cmdCancel.Click += new System.EventHandler(this.cmdCancel_Click);
		//
		//nameTextBox
		//
		resources.ApplyResources(this.nameTextBox, "nameTextBox");
		this.nameTextBox.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.FormatBinding, "Name", true));
		this.nameTextBox.Name = "nameTextBox";
		//
		//FormatBinding
		//
		this.FormatBinding.DataSource = typeof(Model.FixedText.FileFormat);
		//
		//lvFields
		//
		resources.ApplyResources(this.lvFields, "lvFields");
		this.lvFields.AllColumns.Add(this.colName);
		this.lvFields.AllColumns.Add(this.colStart);
		this.lvFields.AllColumns.Add(this.colLength);
		this.lvFields.AllColumns.Add(this.colEnd);
		this.lvFields.BackColor = System.Drawing.SystemColors.Window;
		this.lvFields.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
				this.colName,
				this.colStart,
				this.colLength,
				this.colEnd});
		this.lvFields.ContextMenuStrip = this.mnuFieldContext;
		this.lvFields.Name = "lvFields";
		this.lvFields.OverlayText.Text = resources.GetString("resource.Text");
		this.lvFields.ShowCommandMenuOnRightClick = true;
		this.lvFields.ShowGroups = false;
		this.lvFields.UseCompatibleStateImageBehavior = false;
		this.lvFields.View = System.Windows.Forms.View.Details;
		this.lvFields.Click += new System.EventHandler((object sender, EventArgs e) => {});
		this.lvFields.DoubleClick += new System.EventHandler(this.tsmEdit_Click);
		this.lvFields.KeyDown += new System.Windows.Forms.KeyEventHandler(this.lvFields_KeyDown);
		//
		//colName
		//
		this.colName.AspectName = "Name";
		this.colName.FillsFreeSpace = true;
		resources.ApplyResources(this.colName, "colName");
		//
		//colStart
		//
		this.colStart.AspectName = "StartPos";
		resources.ApplyResources(this.colStart, "colStart");
		//
		//colLength
		//
		this.colLength.AspectName = "Length";
		resources.ApplyResources(this.colLength, "colLength");
		//
		//colEnd
		//
		this.colEnd.AspectName = "EndPos";
		resources.ApplyResources(this.colEnd, "colEnd");
		//
		//mnuFieldContext
		//
		resources.ApplyResources(this.mnuFieldContext, "mnuFieldContext");
		this.mnuFieldContext.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
				this.tsmAdd,
				this.tsmEdit,
				this.tsmRemove});
		this.mnuFieldContext.Name = "mnuFieldContext";
		//
		//tsmAdd
		//
		resources.ApplyResources(this.tsmAdd, "tsmAdd");
		this.tsmAdd.Name = "tsmAdd";
		this.tsmAdd.Click += new System.EventHandler(this.tsbAddField_Click);
		//
		//tsmEdit
		//
		resources.ApplyResources(this.tsmEdit, "tsmEdit");
		this.tsmEdit.Name = "tsmEdit";
		this.tsmEdit.Click += new System.EventHandler(this.tsmEdit_Click);
		//
		//tsmRemove
		//
		resources.ApplyResources(this.tsmRemove, "tsmRemove");
		this.tsmRemove.Name = "tsmRemove";
		this.tsmRemove.Click += new System.EventHandler(this.tsmRemove_Click);
		//
		//tsFieldsEditor
		//
		resources.ApplyResources(this.tsFieldsEditor, "tsFieldsEditor");
		this.tsFieldsEditor.AllowItemReorder = true;
		this.tsFieldsEditor.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
				this.tsbAddField,
				this.tsbEditField,
				this.tsbDeleteField,
				this.toolStripButton1});
		this.tsFieldsEditor.Name = "tsFieldsEditor";
		//
		//tsbAddField
		//
		resources.ApplyResources(this.tsbAddField, "tsbAddField");
		this.tsbAddField.Image = (System.Drawing.Image)(Icons.AddIcon());
		this.tsbAddField.Name = "tsbAddField";
		this.tsbAddField.Click += new System.EventHandler(this.tsbAddField_Click);
		//
		//tsbEditField
		//
		resources.ApplyResources(this.tsbEditField, "tsbEditField");
		this.tsbEditField.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
		this.tsbEditField.Image = (System.Drawing.Image)(Icons.EditIcon());
		this.tsbEditField.Name = "tsbEditField";
		this.tsbEditField.Click += new System.EventHandler(this.tsmEdit_Click);
		//
		//tsbDeleteField
		//
		resources.ApplyResources(this.tsbDeleteField, "tsbDeleteField");
		this.tsbDeleteField.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
		this.tsbDeleteField.Image = (System.Drawing.Image)(Icons.RemoveIcon());
		this.tsbDeleteField.Name = "tsbDeleteField";
		this.tsbDeleteField.Click += new System.EventHandler(this.tsmRemove_Click);
		//
		//toolStripButton1
		//
		resources.ApplyResources(this.toolStripButton1, "toolStripButton1");
		this.toolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
		this.toolStripButton1.Name = "toolStripButton1";
		//
		//cmbEncoding
		//
		resources.ApplyResources(this.cmbEncoding, "cmbEncoding");
		this.cmbEncoding.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.FormatBinding, "Encoding", true));
		this.cmbEncoding.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
		this.cmbEncoding.FormattingEnabled = true;
		this.cmbEncoding.Name = "cmbEncoding";
		//
		//cmbRowDelimiter
		//
		resources.ApplyResources(this.cmbRowDelimiter, "cmbRowDelimiter");
		this.cmbRowDelimiter.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.FormatBinding, "RowDelimiter", true));
		this.cmbRowDelimiter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
		this.cmbRowDelimiter.FormattingEnabled = true;
		this.cmbRowDelimiter.Items.AddRange(new object[] {
				resources.GetString("cmbRowDelimiter.Items"),
				resources.GetString("cmbRowDelimiter.Items1"),
				resources.GetString("cmbRowDelimiter.Items2"),
				resources.GetString("cmbRowDelimiter.Items3")});
		this.cmbRowDelimiter.Name = "cmbRowDelimiter";
		this.cmbRowDelimiter.SelectedIndexChanged += new System.EventHandler((object sender, EventArgs e) => { this.refreshSampleTimer.Start(); });
		//
		//lnkChooseTestFile
		//
		resources.ApplyResources(this.lnkChooseTestFile, "lnkChooseTestFile");
		this.lnkChooseTestFile.Name = "lnkChooseTestFile";
		this.lnkChooseTestFile.TabStop = true;
		this.lnkChooseTestFile.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler((object sender, LinkLabelLinkClickedEventArgs e) => { try { using (OpenFileDialog ofp = new OpenFileDialog()) { ofp.Filter = string.Format("{0}|{1}", m_Format.Name, m_Format.FileExtensions); if (ofp.ShowDialog() == DialogResult.OK) { try { testFile = ofp.FileName; this.refreshSampleTimer.Start(); } catch { } } } } catch { } });
		//
		//cmbColumnDelimiter
		//
		resources.ApplyResources(this.cmbColumnDelimiter, "cmbColumnDelimiter");
		this.cmbColumnDelimiter.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.FormatBinding, "ColumnDelimiter", true));
		this.cmbColumnDelimiter.FormattingEnabled = true;
		this.cmbColumnDelimiter.Items.AddRange(new object[] {
				resources.GetString("cmbColumnDelimiter.Items"),
				resources.GetString("cmbColumnDelimiter.Items1"),
				resources.GetString("cmbColumnDelimiter.Items2")});
		this.cmbColumnDelimiter.Name = "cmbColumnDelimiter";
		this.cmbColumnDelimiter.SelectedIndexChanged += new System.EventHandler(this.cmbColumnDelimiter_SelectedIndexChanged);
		//
		//cmbFileReader
		//
		resources.ApplyResources(this.cmbFileReader, "cmbFileReader");
		this.cmbFileReader.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.FormatBinding, "FileType", true));
		this.cmbFileReader.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
		this.cmbFileReader.FormattingEnabled = true;
		this.cmbFileReader.Name = "cmbFileReader";
		this.cmbFileReader.SelectedIndexChanged += new System.EventHandler(this.cmbFileReader_SelectedIndexChanged);
		//
		//txtExtensions
		//
		resources.ApplyResources(this.txtExtensions, "txtExtensions");
		this.txtExtensions.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.FormatBinding, "FileExtensions", true));
		this.txtExtensions.Name = "txtExtensions";
		//
		//cmbFirstRowContent
		//
		resources.ApplyResources(this.cmbFirstRowContent, "cmbFirstRowContent");
		this.cmbFirstRowContent.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.FormatBinding, "FirstRowContent", true));
		this.cmbFirstRowContent.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
		this.cmbFirstRowContent.FormattingEnabled = true;
		this.cmbFirstRowContent.Name = "cmbFirstRowContent";
		//
		//FileFormatEditorForm
		//
		this.AcceptButton = this.cmdOK;
		resources.ApplyResources(this, "$this");
		this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
		this.CancelButton = this.cmdCancel;
		this.Controls.Add(this.splitterSample);
		this.Controls.Add(lblFirstRowContent);
		this.Controls.Add(this.cmbFirstRowContent);
		this.Controls.Add(label3);
		this.Controls.Add(this.txtExtensions);
		this.Controls.Add(this.lnkChooseTestFile);
		this.Controls.Add(this.lvFields);
		this.Controls.Add(label2);
		this.Controls.Add(this.cmbRowDelimiter);
		this.Controls.Add(this.cmbColumnDelimiter);
		this.Controls.Add(this.cmbFileReader);
		this.Controls.Add(nameLabel);
		this.Controls.Add(this.cmbEncoding);
		this.Controls.Add(label1);
		this.Controls.Add(this.tsFieldsEditor);
		this.Controls.Add(encodingLabel);
		this.Controls.Add(this.nameTextBox);
		this.Controls.Add(this.cmdCancel);
		this.Controls.Add(this.cmdOK);
		this.Controls.Add(rowDelimiterLabel);
		this.MaximizeBox = false;
		this.MinimizeBox = false;
		this.Name = "frmFileFormatEditor";
		this.ShowInTaskbar = false;
		this.Load += new System.EventHandler(this.frmFileFormatEditor_Load);
		this.splitterSample.Panel1.ResumeLayout(false);
		this.splitterSample.Panel1.PerformLayout();
		this.splitterSample.Panel2.ResumeLayout(false);
		this.splitterSample.ResumeLayout(false);
		((System.ComponentModel.ISupportInitialize)(this.grdSample)).EndInit();
		((System.ComponentModel.ISupportInitialize)(this.FormatBinding)).EndInit();
		((System.ComponentModel.ISupportInitialize)(this.lvFields)).EndInit();
		this.mnuFieldContext.ResumeLayout(false);
		this.tsFieldsEditor.ResumeLayout(false);
		this.tsFieldsEditor.PerformLayout();
		this.ResumeLayout(false);
		this.PerformLayout();
	}

	private void cmdOK_Click(object sender, System.EventArgs e)
	{
		this.DialogResult = System.Windows.Forms.DialogResult.OK;
		this.Close();
	}

	/// <summary>
	/// Closing with Cancel comes from the button's DialogResult and the form's CancelButton, not
	/// from this handler.
	/// </summary>
	private void cmdCancel_Click(object sender, System.EventArgs e)
	{
	}

	private void frmFileFormatEditor_Load(object sender, System.EventArgs e)
	{
		// The designer leaves a Type here, so this cast throws unless the caller replaced it with
		// a FileFormat instance.
		m_Format = (FileFormat)this.FormatBinding.DataSource;
		m_FieldsVO = new TypedObjectListView<Field>(this.lvFields);
		this.lvFields.SetObjects(m_Format.Fields);
		// A direct call applies the enable rules for the loaded file type and schedules the first
		// sample refresh.
		this.cmbFileReader_SelectedIndexChanged(this.cmbFileReader, new EventArgs());

	}


	private void tsbAddField_Click(object sender, System.EventArgs e)
	{
		// The name is made unique against the existing fields, starting from "Field". The item
		// reaches m_Format only if the dialog returns OK.
		var item = new Field() {
			Name = UniqueNames.MakeUnique<Field>("Field", m_Format.Fields),
			StartPos = 1,
			Length = 0,
			DataType = TypeCode.String,
		};

        // Stopping the timer keeps a refresh from running while the field dialog is open.
        this.refreshSampleTimer.Stop();
        using (var frm = new FieldEditorDialog()) {
			frm.fieldBindingSource.DataSource = item;
			if (frm.ShowDialog() == DialogResult.OK) {
				m_Format.Fields.Add(item);
				this.lvFields.AddObject(item);
				this.refreshSampleTimer.Start();
			}
		}
	}

	private void tsmEdit_Click(object sender, System.EventArgs e)
	{
		if (this.m_FieldsVO.SelectedObject == null)
			return;
		Field item = this.m_FieldsVO.SelectedObject;
		// Editing a clone leaves the original untouched on Cancel. On OK, the clone replaces it at
		// the same position in both the model list and the view.
		Field clone = item.Clone();
		this.refreshSampleTimer.Stop();
		using (var frm = new FieldEditorDialog()) {
			frm.fieldBindingSource.DataSource = clone;
			if (frm.ShowDialog() == DialogResult.OK) {
				this.m_Format.Fields[this.m_Format.Fields.IndexOf(item)] = clone;
				// The view index is read before RemoveObject, because the item can no longer be
				// found afterwards.
				int itemIndex = this.m_FieldsVO.Objects.IndexOf(item);
				this.lvFields.RemoveObject(item);
				this.lvFields.InsertObjects(itemIndex, new List<Field>() { clone });
				this.lvFields.SelectedObject = clone;
				this.refreshSampleTimer.Start();
			}
		}
	}

	private void tsmRemove_Click(object sender, System.EventArgs e)
	{
		// Each selected field is removed from the model and the view together. The refresh starts
		// even when nothing was selected.
		foreach (var item in this.m_FieldsVO.SelectedObjects) {
			this.m_Format.Fields.Remove(item);
			this.lvFields.RemoveObject(item);
		}
		this.refreshSampleTimer.Start();
	}

	private void lvFields_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
	{
		// Enter behaves like a double-click and edits the selected field.
		if (e.KeyCode == Keys.Return) {
			this.tsmEdit_Click(sender, EventArgs.Empty);
		}
	}

	private void lnkChooseTestFile_LinkClicked(object sender, System.Windows.Forms.LinkLabelLinkClickedEventArgs e)
	{
		try {
			using (var ofp = new OpenFileDialog())
			{
				// The filter takes the form "display name|pattern", so FileExtensions must hold a
				// valid pattern. An invalid filter throws, and the outer catch swallows it.
				ofp.Filter = string.Format("{0}|{1}", m_Format.Name, m_Format.FileExtensions);
				if (ofp.ShowDialog() == DialogResult.OK) {
					try {
						this.testFile = ofp.FileName;
						this.refreshSampleTimer.Start();
					} catch {
					}
				}
			}
		} catch {
		}
	}

	private void lnkChooseTestFile_LinkClicked(object sender, System.EventArgs e)
	{
	}

	private void elapsedHandler(object sender, EventArgs e)
	{
        this.refreshSampleTimer.Stop();
		refreshSample();
	}

	/// <summary>
	/// Reads at most the first 4096 bytes and decodes them with the format's encoding. A multibyte
	/// character cut off at the end decodes only in part, and a missing file throws, which the
	/// callers catch.
	/// </summary>
	private string LoadTestFileText()
	{
		string ret = null;
        using (var fs = File.OpenRead(testFile)) {
			byte[] bytes = new byte[4096];
			int bytesRead = fs.Read(bytes, 0, bytes.Length);
			string fileFirst4K = this.m_Format.GetEncoding().GetString(bytes, 0, bytesRead);
			ret = fileFirst4K;
		}
		return ret;
	}

	/// <summary>
	/// Builds a two-line column ruler. With 12 characters the first line is "123456789012" and the
	/// second is nine spaces, "1", then two spaces, marking every tenth column.
	/// </summary>
	private string LineMarker(int lineCharCount)
	{
		var sb = new System.Text.StringBuilder();
		for (int a = 1; a <= lineCharCount; a++) {
			sb.Append(a % 10);
		}
		sb.Append(Environment.NewLine);
		for (int a = 1; a <= lineCharCount; a++) {
			sb.Append(a % 10 == 0 ? (a / 10).ToString() : " ");
		}
		return sb.ToString();
	}

	private void refreshSample()
	{
		if (!string.IsNullOrEmpty(this.testFile)) {

			DataTable dt = null;
			string fileText = string.Empty;
			// Custom files are imported as fixed width after resetting the calls table, and CSV
			// files as delimited. Any other type, or a failed import, leaves dt null and fileText
			// empty.
			if (m_Format.FileType == FileFormat.EnumFileFormat.Custom) {
                try {
                    fileText = LoadTestFileText();
                    var cFF = new CallsImporter();
					cFF.Format = m_Format;
					cFF.SourceType = FileKind.FixedWidth;
					cFF.ResetCallsTable();
					cFF.Import(testFile, true);
					dt = cFF.CallData.Tables["calls"];
				} catch {
				}
			} else if (m_Format.FileType == FileFormat.EnumFileFormat.CSV) {
                try {
                    fileText = LoadTestFileText();
                    var cFF = new CallsImporter();
					cFF.Format = m_Format;
					cFF.SourceType = FileKind.Delimited;
					cFF.Import(testFile, true);
					dt = cFF.CallData.Tables["calls"];
				} catch {
				}
			}

			// The ruler's width is the position of the first row delimiter. If none is found,
			// IndexOf returns -1 and the ruler lines are empty.
			string footer = LineMarker(fileText.IndexOf(m_Format.GetRowDelimiter())) + Environment.NewLine;

			this.Invoke((MethodInvoker)delegate {
                    this.txtSample.Text = string.Empty;
					txtSample.AppendText(footer);
					// Row delimiters are turned into newlines so the text box shows one record per
					// line between the two rulers.
					txtSample.AppendText(fileText.Replace(m_Format.GetRowDelimiter(), Environment.NewLine) + Environment.NewLine);
					txtSample.AppendText(Environment.NewLine + footer);
					txtSample.SelectionStart = 1;
					txtSample.ScrollToCaret();

					// A null table clears the grid.
					grdSample.DataSource = dt;
			});
		}
	}

	private void cmbColumnDelimiter_SelectedIndexChanged(object sender, System.EventArgs e)
	{
        try {
            this.m_Format.ColumnDelimiter = cmbColumnDelimiter.Text;
		} catch {
		}
		this.refreshSampleTimer.Start();
	}

	private void cmbFileReader_SelectedIndexChanged(object sender, System.EventArgs e)
	{
        try {
            // A null SelectedItem makes the cast throw, and the catch then skips the enable rules
            // but still schedules a refresh.
            this.m_Format.FileType = (FileFormat.EnumFileFormat)cmbFileReader.SelectedItem;
			// Encoding is enabled for Custom, CSV and Text, and the row delimiter for CSV and
			// Custom. The column delimiter is enabled only for CSV, and the field list and toolbar
			// only for Custom.
			this.cmbEncoding.Enabled = m_Format.FileType == FileFormat.EnumFileFormat.Custom | m_Format.FileType == FileFormat.EnumFileFormat.CSV | m_Format.FileType == FileFormat.EnumFileFormat.Text;
			this.cmbRowDelimiter.Enabled = m_Format.FileType == FileFormat.EnumFileFormat.CSV | m_Format.FileType == FileFormat.EnumFileFormat.Custom;
			this.cmbColumnDelimiter.Enabled = m_Format.FileType == FileFormat.EnumFileFormat.CSV;
			this.lvFields.Enabled = m_Format.FileType == FileFormat.EnumFileFormat.Custom;
			this.tsFieldsEditor.Enabled = this.lvFields.Enabled;
		} catch (Exception) {
		}

		this.refreshSampleTimer.Start();
	}

	private void sampleEncodingOrRowDelimiter_SelectedIndexChanged(System.Object sender, System.EventArgs e)
	{
		this.refreshSampleTimer.Start();
	}
}
