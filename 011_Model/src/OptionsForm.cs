/*
 * Provides a modal options dialog with two tabs: one edits the configuration profile's file
 * formats, the other its compare profiles, each shown in an ObjectListView. Every add, edit,
 * rename and remove writes straight into the lists of the ConfigurationProfile given to the
 * constructor and mirrors the change in the matching view, so the profile already holds the
 * changes when Apply closes the dialog. Edits are made on a clone in a child editor dialog and
 * swapped in only when that dialog returns OK. Handlers for profile changes and renames can be
 * registered through add/remove methods.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using BrightIdeasSoftware;
using Model.FixedText;

/// <summary>
/// Application options
/// </summary>
internal sealed class OptionsForm : Form
{
	/// <summary>Current cfg profile</summary>
	internal readonly ConfigurationProfile Profile;

	/// <summary>Represents the typed OLV data FileFormat list</summary>
	private TypedObjectListView<FileFormat> formatsView;

	/// <summary>Represents the typed OLV data CompareProfile list</summary>
	private TypedObjectListView<CompareProfile> profilesView;

	/// <summary>Profile changed handlers</summary>
	private ProfileChangedHandler profileChanged;

	/// <summary>Profile renamed handlers</summary>
	private ProfileRenamedHandler profileRenamed;

	/// <summary>
	/// Owns the components that need disposal (context menus and the binding source) and is
	/// released in Dispose.
	/// </summary>
	private IContainer components;
	private Button btApply;
	private Button btCancel;
	private ContextMenuStrip mnuFieldContext;
	private ToolStripMenuItem tsmAdd;
	private ToolStripMenuItem tsmEdit;
	private ToolStripMenuItem tsmRemove;
	private BindingSource configurationBindingSource;
	private TabPage tabCompareProfiles;
	private Label lblCompareProfileDescription;
	private ToolStripContainer tsContainerProfiles;
	private ObjectListView lvProfiles;
	private ToolStrip tsCompareProfiles;
	private ToolStripButton tsbAddProfile;
	private ToolStripButton tsbEditProfile;
	private ToolStripButton tsbDeleteProfile;
	private ToolStrip miniToolStrip;
	private TabPage tabFileFormats;
	private Label lblFormatsDescription;
	private ToolStripContainer tsContainerFileFormats;
	private ObjectListView lvFileFormats;
	private ToolStrip tsFileFormats;
	private ToolStripButton tsbTxtAdd;
	private ToolStripButton tsbTxtEdit;
	private ToolStripButton tsbTxtDelete;
	private CheckBox chUseMoreColumns;
	private TabControl tabOptions;
	private ContextMenuStrip mnuProfilesContext;
	private ToolStripMenuItem tsmAddProfile;
	private ToolStripMenuItem tsmEditProfile;
	private ToolStripMenuItem tsmRemoveProfile;
	private ToolStripButton tsbAddStandardFormats;
	private OLVColumn colFormatName;
	private OLVColumn colExtensions;
	private OLVColumn colFieldsCount;
	private OLVColumn colEncoding;
	private OLVColumn colName;
	private ToolStripMenuItem tsmRename;
	private ToolStripMenuItem tsmRenameProfile;
	private ToolStripButton tsbRename;

	/// <summary>Names</summary>
	public List<string> Names = new List<string>();

	public OptionsForm(ConfigurationProfile profile)
	{
		// InitializeComponent must run first because it creates the list views and the binding
		// source used by the following lines.
		InitializeComponent();
		Profile = profile;
		// Replaces the design-time type placed in the binding source with the live profile; the
		// edit handlers later read the profile back through this DataSource.
		configurationBindingSource.DataSource = Profile;
		formatsView = new TypedObjectListView<FileFormat>(lvFileFormats);
		profilesView = new TypedObjectListView<CompareProfile>(lvProfiles);
	}

	/// <summary>Adds a profile changed handler</summary>
	public void AddProfileChangedHandler(ProfileChangedHandler value)
	{
		// Lock-free subscribe: it reads the current delegate, builds a combined one, and publishes
		// it only if the field still holds the value it read. Otherwise it retries, so a handler
		// added concurrently is never lost.
		ProfileChangedHandler @event;
		ProfileChangedHandler event2 = profileChanged;
		do
		{
			@event = event2;
			ProfileChangedHandler value2 = (ProfileChangedHandler)System.Delegate.Combine(@event, value);
			event2 = System.Threading.Interlocked.CompareExchange(ref profileChanged, value2, @event);
		}
		while (event2 != @event);
	}

	/// <summary>Removes a profile changed handler</summary>
	public void RemoveProfileChangedHandler(ProfileChangedHandler value)
	{
		ProfileChangedHandler @event;
		ProfileChangedHandler event2 = profileChanged;
		do
		{
			@event = event2;
			// Delegate.Remove returns the list unchanged if the handler isn't in it, and returns
			// null when the last handler is removed.
			ProfileChangedHandler value2 = (ProfileChangedHandler)System.Delegate.Remove(@event, value);
			event2 = System.Threading.Interlocked.CompareExchange(ref profileChanged, value2, @event);
		}
		while (event2 != @event);
	}

	/// <summary>Adds a profile renamed handler</summary>
	public void AddProfileRenamedHandler(ProfileRenamedHandler value)
	{
		// Uses the same compare-and-exchange retry loop as AddProfileChangedHandler, here for the
		// rename handler list.
		ProfileRenamedHandler @event;
		ProfileRenamedHandler event2 = profileRenamed;
		do
		{
			@event = event2;
			ProfileRenamedHandler value2 = (ProfileRenamedHandler)System.Delegate.Combine(@event, value);
			event2 = System.Threading.Interlocked.CompareExchange(ref profileRenamed, value2, @event);
		}
		while (event2 != @event);
	}

	/// <summary>Removes a profile renamed handler</summary>
	public void RemoveProfileRenamedHandler(ProfileRenamedHandler value)
	{
		ProfileRenamedHandler @event;
		ProfileRenamedHandler event2 = profileRenamed;
		do
		{
			@event = event2;
			ProfileRenamedHandler value2 = (ProfileRenamedHandler)System.Delegate.Remove(@event, value);
			event2 = System.Threading.Interlocked.CompareExchange(ref profileRenamed, value2, @event);
		}
		while (event2 != @event);
	}

	/// <summary>
	/// Apply button clicked event handler
	/// </summary>
	private void ApplyClicked(object sender, EventArgs e)
	{
		// Setting DialogResult to OK is what tells the caller of ShowDialog that the options were
		// accepted.
		DialogResult = DialogResult.OK;
		Close();
	}

	/// <summary>
	/// Cancel button clicked event handler
	/// </summary>
	private void CancelClicked(object sender, EventArgs e)
	{
		// Disposes the form and its components instead of only closing it. btCancel also carries
		// DialogResult.Cancel, set in InitializeComponent.
		Dispose();
	}

	/// <summary>
	/// Called when the form is loaded
	/// </summary>
	/// <param name="sender"></param>
	/// <param name="e"></param>
	private void OptionsLoad(object sender, EventArgs e)
	{
		// Fills both views from the profile when the form loads. The views are not cleared first,
		// so this relies on Load happening once.
		LoadFileFormats();
		LoadCompareProfiles();
	}

	/// <summary>
	/// Adds file formats into the OLV data
	/// </summary>
	private void LoadFileFormats()
	{
		lvFileFormats.AddObjects(Profile.FileFormats);
	}

	/// <summary>
	/// Adds a new file format. This method shows a new dilaog window.
	/// </summary>
	private void AddFileFormat(object sender, EventArgs e)
	{
		// The new format starts with a name made unique against the existing formats and with ANSI
		// encoding. It joins the profile only if the editor returns OK.
		FileFormat format = new FileFormat
		{
			Name = UniqueNames.MakeUnique<FileFormat>("New format", Profile.FileFormats),
			Encoding = FileFormat.EnumEncodingType.ANSI
		};

		using (FileFormatEditorForm fmt = new FileFormatEditorForm())
		{
			fmt.FormatBinding.DataSource = format;
			if (fmt.ShowDialog() == DialogResult.OK)
			{
				Profile.FileFormats.Add(format);
				lvFileFormats.AddObject(format);
			}
		}
	}

	/// <summary>
	/// Edits a file format. It shows a new dilaog window.
	/// </summary>
	private void EditFileFormat(object sender, EventArgs e)
	{
		// Does nothing when no row is selected.
		FileFormat selectedF = formatsView.SelectedObject;
		if (selectedF == null)
			return;

		// Read data from control to edit
		FileFormat editedF = selectedF.Clone();

		// The editor works on a clone, so cancelling it leaves the original format untouched.
		using (FileFormatEditorForm fmt = new FileFormatEditorForm())
		{
			fmt.FormatBinding.DataSource = editedF;
			if (fmt.ShowDialog() == DialogResult.OK)
			{
				ConfigurationProfile cfg = (ConfigurationProfile)configurationBindingSource.DataSource;
				// Puts the edited clone into the slot where the original was found in the profile
				// list.
				cfg.FileFormats[cfg.FileFormats.IndexOf(selectedF)] = editedF;

				// Replace in OLV, keeping position
				int index = formatsView.Objects.IndexOf(selectedF);
				// Example: if the original is the third row, index is 2. Removing it shifts the
				// later rows up, and inserting at 2 puts the clone back in the third row before it
				// is reselected.
				lvFileFormats.RemoveObject(selectedF);
				lvFileFormats.InsertObjects(index, new List<FileFormat> { editedF });
				lvFileFormats.SelectedObject = editedF;
			}
		}
	}

	/// <summary>
	/// Removes a file format
	/// </summary>
	private void RemoveFileFormats(object sender, EventArgs e)
	{
		// Removes every selected format, both from the profile and from the view.
		foreach (FileFormat item in formatsView.SelectedObjects)
		{
			Profile.FileFormats.Remove(item);
			lvFileFormats.RemoveObject(item);
		}
	}

	// Compare profiles ------------------------------------------------------------
	/// <summary>
	/// Adds compare profiles into the OLV data
	/// </summary>
	private void LoadCompareProfiles()
	{
		lvProfiles.AddObjects(Profile.CompareProfiles);
	}

	/// <summary>
	/// Adds a new compare profile. This method shows a new dilaog window.
	/// </summary>
	private void AddCompareProfile(object sender, EventArgs e)
	{
		// The new profile gets a name made unique against the existing compare profiles.
		CompareProfile cp = new CompareProfile { Name = UniqueNames.MakeUnique<CompareProfile>("New profile", Profile.CompareProfiles) };

		using (CompareProfileEditor profile = new CompareProfileEditor())
		{
			// The editor is given the profile's file formats so the compare profile can refer to
			// them.
			profile.FileFormats = Profile.FileFormats;
			profile.ProfileBindings.DataSource = cp;
			if (profile.ShowDialog() == DialogResult.OK)
			{
				Profile.CompareProfiles.Add(cp);
				lvProfiles.AddObject(cp);
			}
		}
	}

	/// <summary>
	/// Edits a compare profile. It shows a new dilaog window with the controls to edit the selected profile.
	/// </summary>
	private void EditCompareProfile(object sender, EventArgs e)
	{
		// Without a selection there is nothing to clone, so the method returns.
		if (lvProfiles.SelectedObject == null)
			return;

		// Read data from control to edit
		CompareProfile selectedProfile = profilesView.SelectedObject;
		CompareProfile editedP = selectedProfile.Clone();

		using (CompareProfileEditor profile = new CompareProfileEditor())
		{
			profile.FileFormats = Profile.FileFormats;
			profile.ProfileBindings.DataSource = editedP;
			if (profile.ShowDialog() == DialogResult.OK)
			{
				ConfigurationProfile cfg = (ConfigurationProfile)configurationBindingSource.DataSource;
				// Replaces the original in the profile's list with the edited clone at the same
				// index, as EditFileFormat does for formats.
				cfg.CompareProfiles[cfg.CompareProfiles.IndexOf(selectedProfile)] = editedP;

				// Replace in OLV, keeping position
				int index = profilesView.Objects.IndexOf(selectedProfile);
				lvProfiles.RemoveObject(selectedProfile);
				lvProfiles.InsertObjects(index, new List<CompareProfile> { editedP });
				lvProfiles.SelectedObject = editedP;
			}
		}
	}

	/// <summary>
	/// Removes a compare profile
	/// </summary>
	private void RemoveCompareProfile(object sender, EventArgs e)
	{
		// Removes only the single selected profile, unlike RemoveFileFormats, which handles a
		// multi-selection.
		CompareProfile item = profilesView.SelectedObject;
		Profile.CompareProfiles.Remove(item);
		lvProfiles.RemoveObject(item);
	}

	// Initial formats  ------------------------------------------------------------

	/// <summary>
	/// Adds the most known file formats
	/// </summary>
	private void AddStandardFormats(object sender, EventArgs e)
	{
		// Appends seven predefined formats. Their names are not made unique, so a second click
		// adds a second, identical set.
		AddKnownFormat("Microsoft Excel", "*.xls", FileFormat.EnumFileFormat.Excel);
		AddKnownFormat("Microsoft Access", "*.mdb;*.accdb", FileFormat.EnumFileFormat.MDB);
		AddKnownFormat("Microsoft SQL Server", "*.mdf", FileFormat.EnumFileFormat.MDF);
		AddKnownFormat("Dbase", "*.dbf", FileFormat.EnumFileFormat.DBF);
		// Comma-, semicolon- and tab-separated formats share the CSV file type and differ only in
		// the column delimiter and extension list.
		AddKnownFormat("Comma separated", "*.csv", FileFormat.EnumFileFormat.CSV, ",");
		AddKnownFormat("Semicolon separated", "*.csv;*.txt", FileFormat.EnumFileFormat.CSV, ";");
		AddKnownFormat("Tab separated", "*.tsv;*.txt", FileFormat.EnumFileFormat.CSV, "\t");
	}

	/// <summary>
	/// Adds a known format
	/// </summary>
	/// <param name="name">Format name</param>
	/// <param name="extensions">File extensions</param>
	/// <param name="type">File format</param>
	/// <param name="separator">Column delimiter</param>
	private void AddKnownFormat(string name, string extensions, FileFormat.EnumFileFormat type, string separator = "")
	{
		// The separator defaults to an empty string, which the Excel, Access, SQL Server and dBase
		// formats keep.
		FileFormat item = new FileFormat { FileType = type, Name = name, FileExtensions = extensions, ColumnDelimiter = separator };
		Profile.FileFormats.Add(item);
		lvFileFormats.AddObject(item);
	}

	/// <summary>
	/// Change the name of the file format
	/// </summary>
	private void RenameFileFormat(object sender, EventArgs e)
	{
		// Cell editing is set to F2 only, so the rename command starts an edit of column 0 (the
		// name) on the selected row from code.
		if (lvFileFormats.SelectedItems.Count > 0)
			lvFileFormats.EditSubItem(lvFileFormats.SelectedItem, 0);
	}

	/// <summary>
	/// Enf od editing the format name
	/// </summary>
	private void FileFormatNameEdited(object sender, CellEditEventArgs e)
	{
		// Writes the typed text into the format's Name. This assumes the name is the edited cell,
		// since the other format columns are marked not editable.
		if (e.Cancel)
			return;
		((FileFormat)e.RowObject).Name = e.NewValue.ToString();
	}

	/// <summary>
	/// Enf od editing the profile name
	/// </summary>
	private void ProfileNameEdited(object sender, CellEditEventArgs e)
	{
		// The profile list has only the name column, so any finished, non-cancelled edit becomes
		// the profile's new Name.
		if (e.Cancel)
			return;
		((CompareProfile)e.RowObject).Name = e.NewValue.ToString();
	}

	/// <summary>
	/// Change the name of the compare profile
	/// </summary>
	private void RenameCompareProfile(object sender, EventArgs e)
	{
		// Starts an in-place edit of the name cell of the selected compare profile, if there is a
		// selection.
		if (lvProfiles.SelectedItems.Count > 0)
			lvProfiles.EditSubItem(lvProfiles.SelectedItem, 0);
	}

	protected override void Dispose(bool disposing)
	{
		// Disposes the container that owns the context menus and the binding source before the
		// base form is torn down.
		if (disposing && components != null)
			components.Dispose();
		base.Dispose(disposing);
	}

	/// <summary>
	/// Builds the controls, wires every toolbar button, menu item, double-click and cell-edit event
	/// to the handlers above, and applies localized resources. Layout is suspended and the list
	/// views and binding source are held in BeginInit until all settings are applied, then resumed
	/// at the end.
	/// </summary>
	private void InitializeComponent()
	{
		components = new Container();
		ComponentResourceManager resources = new ComponentResourceManager(typeof(OptionsForm));
		tsContainerProfiles = new ToolStripContainer();
		lvProfiles = new ObjectListView();
		colName = new OLVColumn();
		mnuProfilesContext = new ContextMenuStrip(components);
		tsmAddProfile = new ToolStripMenuItem();
		tsmEditProfile = new ToolStripMenuItem();
		tsmRenameProfile = new ToolStripMenuItem();
		tsmRemoveProfile = new ToolStripMenuItem();
		tsCompareProfiles = new ToolStrip();
		tsbAddProfile = new ToolStripButton();
		tsbEditProfile = new ToolStripButton();
		tsbDeleteProfile = new ToolStripButton();
		tsContainerFileFormats = new ToolStripContainer();
		lvFileFormats = new ObjectListView();
		colFormatName = new OLVColumn();
		colExtensions = new OLVColumn();
		colFieldsCount = new OLVColumn();
		colEncoding = new OLVColumn();
		mnuFieldContext = new ContextMenuStrip(components);
		tsmAdd = new ToolStripMenuItem();
		tsmEdit = new ToolStripMenuItem();
		tsmRename = new ToolStripMenuItem();
		tsmRemove = new ToolStripMenuItem();
		tsFileFormats = new ToolStrip();
		tsbTxtAdd = new ToolStripButton();
		tsbTxtEdit = new ToolStripButton();
		tsbTxtDelete = new ToolStripButton();
		tsbAddStandardFormats = new ToolStripButton();
		btApply = new Button();
		btCancel = new Button();
		tabCompareProfiles = new TabPage();
		lblCompareProfileDescription = new Label();
		miniToolStrip = new ToolStrip();
		tabFileFormats = new TabPage();
		lblFormatsDescription = new Label();
		chUseMoreColumns = new CheckBox();
		tabOptions = new TabControl();
		configurationBindingSource = new BindingSource(components);
		tsbRename = new ToolStripButton();
		tsContainerProfiles.ContentPanel.SuspendLayout();
		tsContainerProfiles.TopToolStripPanel.SuspendLayout();
		tsContainerProfiles.SuspendLayout();
		((ISupportInitialize)lvProfiles).BeginInit();
		mnuProfilesContext.SuspendLayout();
		tsCompareProfiles.SuspendLayout();
		tsContainerFileFormats.ContentPanel.SuspendLayout();
		tsContainerFileFormats.TopToolStripPanel.SuspendLayout();
		tsContainerFileFormats.SuspendLayout();
		((ISupportInitialize)lvFileFormats).BeginInit();
		mnuFieldContext.SuspendLayout();
		tsFileFormats.SuspendLayout();
		tabCompareProfiles.SuspendLayout();
		tabFileFormats.SuspendLayout();
		tabOptions.SuspendLayout();
		((ISupportInitialize)configurationBindingSource).BeginInit();
		SuspendLayout();
		// tsContainerProfiles
		resources.ApplyResources(tsContainerProfiles, "tsContainerProfiles");
		tsContainerProfiles.ContentPanel.Controls.Add(lvProfiles);
		resources.ApplyResources(tsContainerProfiles.ContentPanel, "tsContainerProfiles.ContentPanel");
		tsContainerProfiles.Name = "tsContainerProfiles";
		tsContainerProfiles.TopToolStripPanel.Controls.Add(tsCompareProfiles);
		// lvProfiles
		lvProfiles.AllColumns.Add(colName);
		lvProfiles.BackColor = SystemColors.Window;
		lvProfiles.CellEditActivation = ObjectListView.CellEditActivateMode.F2Only;
		lvProfiles.Columns.AddRange(new ColumnHeader[] { colName });
		lvProfiles.ContextMenuStrip = mnuProfilesContext;
		resources.ApplyResources(lvProfiles, "lvProfiles");
		lvProfiles.FullRowSelect = true;
		lvProfiles.Name = "lvProfiles";
		lvProfiles.ShowCommandMenuOnRightClick = true;
		lvProfiles.ShowGroups = false;
		lvProfiles.ShowItemCountOnGroups = true;
		lvProfiles.UseCompatibleStateImageBehavior = false;
		lvProfiles.UseFiltering = true;
		lvProfiles.View = View.Details;
		lvProfiles.CellEditFinishing += new CellEditEventHandler(ProfileNameEdited);
		lvProfiles.DoubleClick += new EventHandler(EditCompareProfile);
		// colName
		colName.AspectName = "Name";
		colName.FillsFreeSpace = true;
		resources.ApplyResources(colName, "colName");
		colName.UseInitialLetterForGroup = true;
		// mnuProfilesContext
		mnuProfilesContext.Items.AddRange(new ToolStripItem[] { tsmAddProfile, tsmEditProfile, tsmRenameProfile, tsmRemoveProfile });
		mnuProfilesContext.Name = "mnuFieldContext";
		resources.ApplyResources(mnuProfilesContext, "mnuProfilesContext");
		// tsmAddProfile
		tsmAddProfile.Image = (Image)Icons.AddIcon();
		tsmAddProfile.Name = "tsmAddProfile";
		resources.ApplyResources(tsmAddProfile, "tsmAddProfile");
		tsmAddProfile.Click += new EventHandler(AddCompareProfile);
		// tsmEditProfile
		tsmEditProfile.Image = (Image)Icons.EditIcon();
		tsmEditProfile.Name = "tsmEditProfile";
		resources.ApplyResources(tsmEditProfile, "tsmEditProfile");
		tsmEditProfile.Click += new EventHandler(EditCompareProfile);
		// tsmRenameProfile
		tsmRenameProfile.Image = (Image)Icons.TextFieldRenameIcon();
		tsmRenameProfile.Name = "tsmRenameProfile";
		resources.ApplyResources(tsmRenameProfile, "tsmRenameProfile");
		tsmRenameProfile.Click += new EventHandler(RenameCompareProfile);
		// tsmRemoveProfile
		tsmRemoveProfile.Image = (Image)Icons.RemoveIcon();
		tsmRemoveProfile.Name = "tsmRemoveProfile";
		resources.ApplyResources(tsmRemoveProfile, "tsmRemoveProfile");
		tsmRemoveProfile.Click += new EventHandler(RemoveCompareProfile);
		// tsCompareProfiles
		resources.ApplyResources(tsCompareProfiles, "tsCompareProfiles");
		tsCompareProfiles.Items.AddRange(new ToolStripItem[] { tsbAddProfile, tsbEditProfile, tsbRename, tsbDeleteProfile });
		tsCompareProfiles.Name = "tsCompareProfiles";
		// tsbAddProfile
		tsbAddProfile.Image = (Image)Icons.AddIcon();
		resources.ApplyResources(tsbAddProfile, "tsbAddProfile");
		tsbAddProfile.Name = "tsbAddProfile";
		tsbAddProfile.Click += new EventHandler(AddCompareProfile);
		// tsbEditProfile
		tsbEditProfile.DisplayStyle = ToolStripItemDisplayStyle.Image;
		tsbEditProfile.Image = (Image)Icons.EditIcon();
		resources.ApplyResources(tsbEditProfile, "tsbEditProfile");
		tsbEditProfile.Name = "tsbEditProfile";
		tsbEditProfile.Click += new EventHandler(EditCompareProfile);
		// tsbDeleteProfile
		tsbDeleteProfile.DisplayStyle = ToolStripItemDisplayStyle.Image;
		tsbDeleteProfile.Image = (Image)Icons.RemoveIcon();
		resources.ApplyResources(tsbDeleteProfile, "tsbDeleteProfile");
		tsbDeleteProfile.Name = "tsbDeleteProfile";
		tsbDeleteProfile.Click += new EventHandler(RemoveCompareProfile);
		// tsContainerFileFormats
		resources.ApplyResources(tsContainerFileFormats, "tsContainerFileFormats");
		tsContainerFileFormats.ContentPanel.Controls.Add(lvFileFormats);
		resources.ApplyResources(tsContainerFileFormats.ContentPanel, "tsContainerFileFormats.ContentPanel");
		tsContainerFileFormats.Name = "tsContainerFileFormats";
		tsContainerFileFormats.TopToolStripPanel.Controls.Add(tsFileFormats);
		// lvFileFormats
		lvFileFormats.AllColumns.Add(colFormatName);
		lvFileFormats.AllColumns.Add(colExtensions);
		lvFileFormats.AllColumns.Add(colFieldsCount);
		lvFileFormats.AllColumns.Add(colEncoding);
		lvFileFormats.AllowColumnReorder = true;
		lvFileFormats.BackColor = SystemColors.Window;
		lvFileFormats.CellEditActivation = ObjectListView.CellEditActivateMode.F2Only;
		lvFileFormats.Columns.AddRange(new ColumnHeader[] { colFormatName, colExtensions, colFieldsCount, colEncoding });
		lvFileFormats.ContextMenuStrip = mnuFieldContext;
		resources.ApplyResources(lvFileFormats, "lvFileFormats");
		lvFileFormats.FullRowSelect = true;
		lvFileFormats.IncludeHiddenColumnsInDataTransfer = true;
		lvFileFormats.Name = "lvFileFormats";
		lvFileFormats.ShowCommandMenuOnRightClick = true;
		lvFileFormats.ShowGroups = false;
		lvFileFormats.UseCompatibleStateImageBehavior = false;
		lvFileFormats.UseFiltering = true;
		lvFileFormats.View = View.Details;
		lvFileFormats.CellEditFinishing += new CellEditEventHandler(FileFormatNameEdited);
		lvFileFormats.DoubleClick += new EventHandler(EditFileFormat);
		// colFormatName
		colFormatName.AspectName = "Name";
		colFormatName.FillsFreeSpace = true;
		resources.ApplyResources(colFormatName, "colFormatName");
		colFormatName.UseInitialLetterForGroup = true;
		// colExtensions
		colExtensions.AspectName = "FileExtensions";
		colExtensions.IsEditable = false;
		resources.ApplyResources(colExtensions, "colExtensions");
		// colFieldsCount
		colFieldsCount.AspectName = "FieldsCount";
		colFieldsCount.IsEditable = false;
		resources.ApplyResources(colFieldsCount, "colFieldsCount");
		// colEncoding
		colEncoding.AspectName = "Encoding";
		colEncoding.IsEditable = false;
		resources.ApplyResources(colEncoding, "colEncoding");
		// mnuFieldContext
		mnuFieldContext.Items.AddRange(new ToolStripItem[] { tsmAdd, tsmEdit, tsmRename, tsmRemove });
		mnuFieldContext.Name = "mnuFieldContext";
		resources.ApplyResources(mnuFieldContext, "mnuFieldContext");
		// tsmAdd
		tsmAdd.Image = (Image)Icons.AddIcon();
		tsmAdd.Name = "tsmAdd";
		resources.ApplyResources(tsmAdd, "tsmAdd");
		tsmAdd.Click += new EventHandler(AddFileFormat);
		// tsmEdit
		tsmEdit.Image = (Image)Icons.EditIcon();
		tsmEdit.Name = "tsmEdit";
		resources.ApplyResources(tsmEdit, "tsmEdit");
		tsmEdit.Click += new EventHandler(EditFileFormat);
		// tsmRename
		tsmRename.Image = (Image)Icons.TextFieldRenameIcon();
		tsmRename.Name = "tsmRename";
		resources.ApplyResources(tsmRename, "tsmRename");
		tsmRename.Click += new EventHandler(RenameFileFormat);
		// tsmRemove
		tsmRemove.Image = (Image)Icons.RemoveIcon();
		tsmRemove.Name = "tsmRemove";
		resources.ApplyResources(tsmRemove, "tsmRemove");
		tsmRemove.Click += new EventHandler(RemoveFileFormats);
		// tsFileFormats
		resources.ApplyResources(tsFileFormats, "tsFileFormats");
		tsFileFormats.Items.AddRange(new ToolStripItem[] { tsbTxtAdd, tsbTxtEdit, tsbTxtDelete, tsbAddStandardFormats });
		tsFileFormats.Name = "tsFileFormats";
		// tsbTxtAdd
		tsbTxtAdd.Image = (Image)Icons.AddIcon();
		resources.ApplyResources(tsbTxtAdd, "tsbTxtAdd");
		tsbTxtAdd.Name = "tsbTxtAdd";
		tsbTxtAdd.Click += new EventHandler(AddFileFormat);
		// tsbTxtEdit
		tsbTxtEdit.DisplayStyle = ToolStripItemDisplayStyle.Image;
		tsbTxtEdit.Image = (Image)Icons.EditIcon();
		resources.ApplyResources(tsbTxtEdit, "tsbTxtEdit");
		tsbTxtEdit.Name = "tsbTxtEdit";
		tsbTxtEdit.Click += new EventHandler(EditFileFormat);
		// tsbTxtDelete
		tsbTxtDelete.DisplayStyle = ToolStripItemDisplayStyle.Image;
		tsbTxtDelete.Image = (Image)Icons.RemoveIcon();
		resources.ApplyResources(tsbTxtDelete, "tsbTxtDelete");
		tsbTxtDelete.Name = "tsbTxtDelete";
		tsbTxtDelete.Click += new EventHandler(RemoveFileFormats);
		// tsbAddStandardFormats
		tsbAddStandardFormats.DisplayStyle = ToolStripItemDisplayStyle.Image;
		tsbAddStandardFormats.Image = (Image)Icons.ThruDocsIcon();
		resources.ApplyResources(tsbAddStandardFormats, "tsbAddStandardFormats");
		tsbAddStandardFormats.Name = "tsbAddStandardFormats";
		tsbAddStandardFormats.Click += new EventHandler(AddStandardFormats);
		// btApply
		resources.ApplyResources(btApply, "btApply");
		btApply.Name = "btApply";
		btApply.UseVisualStyleBackColor = true;
		btApply.Click += new EventHandler(ApplyClicked);
		// btCancel
		resources.ApplyResources(btCancel, "btCancel");
		btCancel.DialogResult = DialogResult.Cancel;
		btCancel.Name = "btCancel";
		btCancel.UseVisualStyleBackColor = true;
		btCancel.Click += new EventHandler(CancelClicked);
		// tabCompareProfiles
		tabCompareProfiles.Controls.Add(lblCompareProfileDescription);
		tabCompareProfiles.Controls.Add(tsContainerProfiles);
		resources.ApplyResources(tabCompareProfiles, "tabCompareProfiles");
		tabCompareProfiles.Name = "tabCompareProfiles";
		tabCompareProfiles.UseVisualStyleBackColor = true;
		// lblCompareProfileDescription
		resources.ApplyResources(lblCompareProfileDescription, "lblCompareProfileDescription");
		lblCompareProfileDescription.Name = "lblCompareProfileDescription";
		// miniToolStrip
		miniToolStrip.CanOverflow = false;
		resources.ApplyResources(miniToolStrip, "miniToolStrip");
		miniToolStrip.GripStyle = ToolStripGripStyle.Hidden;
		miniToolStrip.Name = "miniToolStrip";
		// tabFileFormats
		tabFileFormats.Controls.Add(lblFormatsDescription);
		tabFileFormats.Controls.Add(tsContainerFileFormats);
		tabFileFormats.Controls.Add(chUseMoreColumns);
		resources.ApplyResources(tabFileFormats, "tabFileFormats");
		tabFileFormats.Name = "tabFileFormats";
		tabFileFormats.UseVisualStyleBackColor = true;
		// lblFormatsDescription
		resources.ApplyResources(lblFormatsDescription, "lblFormatsDescription");
		lblFormatsDescription.Name = "lblFormatsDescription";
		// chUseMoreColumns
		resources.ApplyResources(chUseMoreColumns, "chUseMoreColumns");
		chUseMoreColumns.Name = "chUseMoreColumns";
		chUseMoreColumns.UseVisualStyleBackColor = true;
		// tabOptions
		resources.ApplyResources(tabOptions, "tabOptions");
		tabOptions.Controls.Add(tabFileFormats);
		tabOptions.Controls.Add(tabCompareProfiles);
		tabOptions.Name = "tabOptions";
		tabOptions.SelectedIndex = 0;
		// configurationBindingSource
		configurationBindingSource.DataSource = typeof(ConfigurationProfile);
		// tsbRename
		tsbRename.DisplayStyle = ToolStripItemDisplayStyle.Image;
		tsbRename.Image = (Image)Icons.TextFieldRenameIcon();
		resources.ApplyResources(tsbRename, "tsbRename");
		tsbRename.Name = "tsbRename";
		tsbRename.Click += new EventHandler(RenameCompareProfile);
		// OptionsForm
		AcceptButton = btApply;
		resources.ApplyResources(this, "$this");
		AutoScaleMode = AutoScaleMode.Font;
		CancelButton = btCancel;
		Controls.Add(tabOptions);
		Controls.Add(btCancel);
		Controls.Add(btApply);
		FormBorderStyle = FormBorderStyle.FixedSingle;
		MaximizeBox = false;
		MinimizeBox = false;
		Name = "frmOptions";
		Load += new EventHandler(OptionsLoad);
		tsContainerProfiles.ContentPanel.ResumeLayout(false);
		tsContainerProfiles.TopToolStripPanel.ResumeLayout(false);
		tsContainerProfiles.TopToolStripPanel.PerformLayout();
		tsContainerProfiles.ResumeLayout(false);
		tsContainerProfiles.PerformLayout();
		((ISupportInitialize)lvProfiles).EndInit();
		mnuProfilesContext.ResumeLayout(false);
		tsCompareProfiles.ResumeLayout(false);
		tsCompareProfiles.PerformLayout();
		tsContainerFileFormats.ContentPanel.ResumeLayout(false);
		tsContainerFileFormats.TopToolStripPanel.ResumeLayout(false);
		tsContainerFileFormats.TopToolStripPanel.PerformLayout();
		tsContainerFileFormats.ResumeLayout(false);
		tsContainerFileFormats.PerformLayout();
		((ISupportInitialize)lvFileFormats).EndInit();
		mnuFieldContext.ResumeLayout(false);
		tsFileFormats.ResumeLayout(false);
		tsFileFormats.PerformLayout();
		tabCompareProfiles.ResumeLayout(false);
		tabFileFormats.ResumeLayout(false);
		tabFileFormats.PerformLayout();
		tabOptions.ResumeLayout(false);
		((ISupportInitialize)configurationBindingSource).EndInit();
		ResumeLayout(false);
	}

	/// <summary>
	/// Signature for handlers told that a profile has received a new name.
	/// </summary>
	public delegate void ProfileRenamedHandler(ConfigurationProfile profile, string name);

	/// <summary>
	/// Signature for handlers told that a profile has changed.
	/// </summary>
	public delegate void ProfileChangedHandler(ConfigurationProfile profile);
}
