/*
 * Fixed-size dialog that edits one Model.FixedText.Field through fieldBindingSource: the text
 * boxes and check box bind to DataType, Length, Name, StartPos and IsOptional, and OK or Cancel
 * closes it with the matching DialogResult.
 */
using System.ComponentModel;
using System.Windows.Forms;

public sealed class FieldEditorDialog : Form
{
	public FieldEditorDialog()
	{
		InitializeComponent();
	}

	private IContainer components;
	private System.Windows.Forms.Button cmdOK;
	private System.Windows.Forms.Button cmdCancel;
	private System.Windows.Forms.TextBox dataTypeTextBox;
	private System.Windows.Forms.CheckBox isOptionalCheckBox;
	private System.Windows.Forms.TextBox lengthTextBox;
	private System.Windows.Forms.TextBox nameTextBox;
	private System.Windows.Forms.TextBox startPosTextBox;
	internal System.Windows.Forms.BindingSource fieldBindingSource;

	private void cmdCancel_Click_1(object sender, System.EventArgs e)
	{
	}

	protected override void Dispose(bool disposing)
	{
		// components owns the binding source, so disposing it also releases that source.
		if (disposing && components != null)
		{
			components.Dispose();
		}
		base.Dispose(disposing);
	}

	private void InitializeComponent()
	{
		components = new System.ComponentModel.Container();
		System.Windows.Forms.Label dataTypeLabel;
		System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FieldEditorDialog));
		cmdOK = new System.Windows.Forms.Button();
		cmdCancel = new System.Windows.Forms.Button();
		dataTypeTextBox = new System.Windows.Forms.TextBox();
		fieldBindingSource = new System.Windows.Forms.BindingSource(components);
		isOptionalCheckBox = new System.Windows.Forms.CheckBox();
		lengthTextBox = new System.Windows.Forms.TextBox();
		nameTextBox = new System.Windows.Forms.TextBox();
		startPosTextBox = new System.Windows.Forms.TextBox();
		dataTypeLabel = new System.Windows.Forms.Label();
		System.Windows.Forms.Label lengthLabel = new System.Windows.Forms.Label();
		System.Windows.Forms.Label nameLabel = new System.Windows.Forms.Label();
		System.Windows.Forms.Label startPosLabel = new System.Windows.Forms.Label();
		((System.ComponentModel.ISupportInitialize)fieldBindingSource).BeginInit();
		SuspendLayout();
		// 
		// dataTypeLabel
		// 
		resources.ApplyResources(dataTypeLabel, "dataTypeLabel");
		dataTypeLabel.Name = "dataTypeLabel";
		// 
		// lengthLabel
		// 
		resources.ApplyResources(lengthLabel, "lengthLabel");
		lengthLabel.Name = "lengthLabel";
		// 
		// nameLabel
		// 
		resources.ApplyResources(nameLabel, "nameLabel");
		nameLabel.Name = "nameLabel";
		// 
		// startPosLabel
		// 
		resources.ApplyResources(startPosLabel, "startPosLabel");
		startPosLabel.Name = "startPosLabel";
		// 
		// cmdOK
		// 
		resources.ApplyResources(cmdOK, "cmdOK");
		cmdOK.Name = "cmdOK";
		cmdOK.UseVisualStyleBackColor = true;
		cmdOK.Click += delegate
		{
			DialogResult = System.Windows.Forms.DialogResult.OK;
			Close();
		};
		// 
		// cmdCancel
		// 
		resources.ApplyResources(cmdCancel, "cmdCancel");
		cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
		cmdCancel.Name = "cmdCancel";
		cmdCancel.UseVisualStyleBackColor = true;
		cmdCancel.Click += cmdCancel_Click_1;
		// 
		// dataTypeTextBox
		// 
		dataTypeTextBox.DataBindings.Add(new System.Windows.Forms.Binding("Text", fieldBindingSource, "DataType", true));
		resources.ApplyResources(dataTypeTextBox, "dataTypeTextBox");
		dataTypeTextBox.Name = "dataTypeTextBox";
		// 
		// fieldBindingSource
		// 
		fieldBindingSource.DataSource = typeof(Model.FixedText.Field);
		// 
		// isOptionalCheckBox
		// 
		isOptionalCheckBox.DataBindings.Add(new System.Windows.Forms.Binding("Checked", fieldBindingSource, "IsOptional", true));
		resources.ApplyResources(isOptionalCheckBox, "isOptionalCheckBox");
		isOptionalCheckBox.Name = "isOptionalCheckBox";
		isOptionalCheckBox.UseVisualStyleBackColor = true;
		// 
		// lengthTextBox
		// 
		lengthTextBox.DataBindings.Add(new System.Windows.Forms.Binding("Text", fieldBindingSource, "Length", true));
		resources.ApplyResources(lengthTextBox, "lengthTextBox");
		lengthTextBox.Name = "lengthTextBox";
		// 
		// nameTextBox
		// 
		resources.ApplyResources(nameTextBox, "nameTextBox");
		nameTextBox.DataBindings.Add(new System.Windows.Forms.Binding("Text", fieldBindingSource, "Name", true));
		nameTextBox.Name = "nameTextBox";
		nameTextBox.TextChanged += delegate
		{
		};
		// 
		// startPosTextBox
		// 
		startPosTextBox.DataBindings.Add(new System.Windows.Forms.Binding("Text", fieldBindingSource, "StartPos", true));
		resources.ApplyResources(startPosTextBox, "startPosTextBox");
		startPosTextBox.Name = "startPosTextBox";
		// 
		// frmFileFormatFieldEditor
		// 
		AcceptButton = cmdOK;
		resources.ApplyResources(this, "$this");
		AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
		CancelButton = cmdCancel;
		Controls.Add(dataTypeLabel);
		Controls.Add(dataTypeTextBox);
		Controls.Add(isOptionalCheckBox);
		Controls.Add(lengthLabel);
		Controls.Add(lengthTextBox);
		Controls.Add(nameLabel);
		Controls.Add(nameTextBox);
		Controls.Add(startPosLabel);
		Controls.Add(startPosTextBox);
		Controls.Add(cmdCancel);
		Controls.Add(cmdOK);
		FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
		MaximizeBox = false;
		MinimizeBox = false;
		Name = "frmFileFormatFieldEditor";
		ShowInTaskbar = false;
		Load += delegate
		{
		};
		((System.ComponentModel.ISupportInitialize)fieldBindingSource).EndInit();
		ResumeLayout(false);
		PerformLayout();
	}
}
