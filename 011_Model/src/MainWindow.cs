/*
 * Loads two call tables and compares them: one comes from a SQL Server database through a
 * connection dialog and a PBX selection, the other from provider files through a CallsImporter,
 * and each is shown in one pane of the split container. Each load runs on a new thread, which
 * binds its result on the UI thread through Invoke and then calls OldStates with the state saved
 * before loading. The single State field, applied through setMainWindowState, decides which tables
 * and commands are available, and ClosedState and OldStates choose among IntroStep, TStep, PStep
 * and CompareStep. A comparison is handed to a CompareSession, whose progress and completion
 * events return to the form through ThreadStatus and ThreadComplete. The constructor reads
 * settings from AppState, and closing the form writes them back.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.IO;
using System.Threading;
using System.Windows.Forms;
using Model.FixedText;
using QuataRo.Dialogs.SQLConnect;
using QuataRo.Dialogs.Obneren;
using QuataRo.Dialogs.vDialog;

public sealed partial class MainWindow : Form
{
    /// <summary>
    /// ThreadComplete uses this delegate to run ShowCompareResult on the UI thread through Invoke.
    /// </summary>
    private delegate void CompareEventHandler(CompareSession.CompareProgressArgs args);

    /// <summary>
    /// Matches ThreadMessage(string, int), so ThreadStatus can invoke status updates from a compare
    /// worker.
    /// </summary>
    private delegate void StatusUpdateHandler(string text, int value);

    /// <summary>
    /// Set by StartCompare and set to null by StopCompare.
    /// </summary>
    private CompareSession compareSession;
    /// <summary>
    /// Current view; only setMainWindowState and the load workers' UI delegates assign it. Loads
    /// save it first so it can be restored, and StartCompare and StartCompare_Click read it to
    /// decide what a click does.
    /// </summary>
    private ViewState State = ViewState.IntroStep;
    /// <summary>
    /// Stays true until dtaToDate first changes; that ValueChanged handler then copies
    /// dtaFromDate's value into dtaToDate once and clears the flag.
    /// </summary>
    private bool isfirstspin = true;

    public MainWindow()
    {
        InitializeComponent();
        // The profile list is bound before Text is set, so the saved name can select a matching
        // entry.
        tsComboProfiles.ComboBox.DataSource = AppState.Instance.CompareProfiles;
        // Any exception while restoring the last profile name is ignored, so construction goes on
        // with the default selection.
        try
        {
            tsComboProfiles.ComboBox.Text = AppState.LastCompareProfileName;
        }
        catch
        { }
        // In StartCompare, index 0 makes providerCallsTable the master; an exception from an empty
        // item list is ignored.
        try
        {
            tsCBoxCompareDirection.SelectedIndex = 0;
        }
        catch
        { }
        // Makes the orientation menu text match the splitter's current orientation.
        settingsapply();
        LayoutHelper.ApplyLayout(this.splitContainer, AppState.Instance.MainSplitter);
        // Starts with both tables hidden and compare disabled.
        this.setMainWindowState(ViewState.IntroStep);            
    }

    /// <summary>
    /// Copies the profile name and splitter layout into AppState, then persists AppState with
    /// ToConfiguration.
    /// </summary>
    private void frmMainWindow_FormClosing(object sender, FormClosingEventArgs e)
    {
        AppState.LastCompareProfileName = tsComboProfiles.Text;
        AppState.Instance.MainSplitter = LayoutHelper.GetLayoutString(splitContainer);
        AppState.Instance.ToConfiguration(AppState.Properties);
    }

    private void ShowConfigurationDialog()
    {
        // The dialog edits a deep copy, so Cancel leaves AppState.Instance untouched; on OK the
        // edited copy replaces it.
        using (OptionsForm ConfForm = new OptionsForm(ObjectCloner.DeepCopy<ConfigurationProfile>(AppState.Instance)))
        {
            if (ConfForm.ShowDialog() == DialogResult.OK)
            {
                AppState.Instance = ConfForm.Profile;
                AppState.Instance.ToConfiguration(AppState.Properties);
                // Rebinding DataSource resets the selection, so the previous profile text is saved
                // and then restored.
                string OldCompare = tsComboProfiles.Text;
                tsComboProfiles.ComboBox.DataSource = AppState.Instance.CompareProfiles;
                tsComboProfiles.Text = OldCompare;
            }
        }
    }

    private void setPanelOrientation(Orientation orientation)
    {
        splitContainer.Orientation = orientation;
        // The menu text names the orientation that a click would switch to: a horizontal split
        // shows the vertical label.
        if (orientation == Orientation.Horizontal) { cmPanelOrientation.Text = StringResources.OrientationVertical(); } else { cmPanelOrientation.Text = StringResources.OrientationHorizontal(); }
    }

    private void settingsapply()
    {
        setPanelOrientation(splitContainer.Orientation);
    }

    private void changeOrientation()
    {
        setPanelOrientation(splitContainer.Orientation == Orientation.Vertical ? Orientation.Horizontal : Orientation.Vertical);
    }

    private void panelOrientation_Click(object sender, EventArgs e)
    {
        changeOrientation();
    }
    
    /// <summary>
    /// Stops the running session and returns to CompareStep, where both tables stay loaded and a
    /// new compare can start.
    /// </summary>
    private void StopCompare()
    {
        compareSession.StopCompare();
        compareSession = null;
        this.setMainWindowState(ViewState.CompareStep);
    }

    private void StartCompare()
    {
        // A compare starts only when both tables are loaded and none is running; all other states
        // ignore the call.
        if (State != ViewState.CompareStep)
        {
            return;
        }
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor;
        setMainWindowState(ViewState.CompareRunning);
        // Direction 0 makes the provider table the master, with the selected profile, and the
        // database table the slave, with GetObnerenProfile; any other index swaps both roles.
        // UseMasterProfile records which side carries the selected profile.
        if (tsCBoxCompareDirection.SelectedIndex == 0)
        {
            CompareSession session = new CompareSession();
            session.ConnectionString = AppState.LastPBXconnection;
            session.SlaveView = CallsTableTs.GetDataView();
            session.MasterView = providerCallsTable.GetDataView();
            session.SlaveProfile = CompareProfile.GetObnerenProfile();
            session.MasterProfile = (CompareProfile)tsComboProfiles.SelectedItem;
            session.UseMasterProfile = true;
            this.compareSession = session;
        }
        else
        {
            CompareSession session = new CompareSession();
            session.ConnectionString = AppState.LastPBXconnection;
            session.MasterView = CallsTableTs.GetDataView();
            session.SlaveView = providerCallsTable.GetDataView();
            session.MasterProfile = CompareProfile.GetObnerenProfile();
            session.SlaveProfile = (CompareProfile)tsComboProfiles.SelectedItem;
            session.UseMasterProfile = false;
            this.compareSession = session;
        }
        // The handlers are attached before StartCompare, so events raised once it starts reach the
        // form.
        this.compareSession.AddProgressHandler(new CompareSession.CompareStatusHandler(ThreadStatus));
        this.compareSession.AddCompletedHandler(new CompareSession.CompareProgressHandler(ThreadComplete));
        this.compareSession.StartCompare();
    }

    private void ThreadComplete(object sender, CompareSession.CompareProgressArgs args)
    {            
        // Completion can arrive on a worker thread; Invoke blocks that thread until
        // ShowCompareResult has run on the UI thread.
        if (this.InvokeRequired == true)
        {
            CompareEventHandler d = new CompareEventHandler(ShowCompareResult);
            object[] eventArgs = { args };
            this.Invoke(d, eventArgs);
        }
        else
        {
            ShowCompareResult(args);
        }
    }

    private void ShowCompareResult(CompareSession.CompareProgressArgs args)
    {
        // Only Success and Error show a window; any other kind falls through to the state reset
        // below.
        switch (args.Result)
        {
            case CompareSession.CompareProgressArgs.CompareProgressKind.Success:
                {
                    // Opens a non-modal results window with the compared data and both profiles.
                    ResultsForm logform = new ResultsForm(args.Data, args.MasterProfile, args.SlaveProfile);
                    logform.Show();
                    break;
                }
            case CompareSession.CompareProgressArgs.CompareProgressKind.Error:
                {
                    // The session's error message goes into the dialog's expandable details, with
                    // the fixed text as the main content.
                    VDialog md = new VDialog()
                    {
                        Content = StringResources.CannotCompareCallsWithChosenProfile(),
                        WindowTitle = Application.ProductName,
                        ExpandedInformation = args.ErrorMessage,
                        ExpandFooterArea = true,
                        ExpandedControlText = StringResources.HideDetails(),
                        CollapsedControlText = StringResources.ViewDetails(),
                        MainIcon = VDialogIcon.Error,
                        Owner = this,
                        Buttons = new VDialogButton[1] { 
                            new VDialogButton(VDialogResult.OK)
                        }
                    };
                    md.Show();
                    break;
                }
        }
        // Whatever the result, the window returns to CompareStep so the user can start another
        // compare.
        setMainWindowState(ViewState.CompareStep);
        ThreadMessage(StringResources.Ready());
    }

    private void ThreadStatus(object sender, CompareSession.CompareStatusArgs args)
    {            
        if (this.InvokeRequired == true)
        {
            StatusUpdateHandler d = new StatusUpdateHandler(ThreadMessage);
            // The message and percent are read on the worker thread before the call is marshalled.
            object[] eventArgs = { args.GetMessage(), args.GetPercent() };
            this.Invoke(d, eventArgs);
        }
        else
        {
            ThreadMessage(args.GetMessage(), args.GetPercent());
        }            
    }

    private void ThreadMessage(string info)
    {
        // Passing -1 hides the progress bar and switches it back to marquee style.
        ThreadMessage(info, -1);            
    }

    private void ThreadMessage(string info, int value)
    {
        string text = info;
        // An empty text keeps the previous labels, so a percent-only update leaves the last
        // message in place.
        if (text.Length > 0)
        {
            statusMainLabel.Text = info;
            lblStatus.Text = info;
        }
        // A value of 0 or more shows a continuous bar at that value (for example, 40 shows 40); a
        // negative value hides the bar.
        if (value >= 0)
        {
            pbMain.Visible = true;
            pbMain.SetProgressBarStyle(ProgressBarStyle.Continuous);
            pbMain.SetProgressValue(value);
        }
        else
        {
            if (value < 0)
            {
                pbMain.Visible = false;
                pbMain.SetProgressBarStyle(ProgressBarStyle.Marquee);
            }
        }            
    }

    private void CallsTableTs_Load(object sender, EventArgs e)
    {
        
    }
    
    private void StartCompare_Click(object sender, EventArgs e)
    {
        // One button does both jobs: while a compare runs it stops it, and otherwise it calls
        // StartCompare, which ignores the click unless State is CompareStep.
        if (State == ViewState.CompareRunning)
        {
            StopCompare();
        }
        else
        {
            this.StartCompare(); 
        }
    }

    private void Options_Click(object sender, EventArgs e)
    {
        ShowConfigurationDialog();
    }

    private void ActionOptions_Click(object sender, EventArgs e)
    {
        ShowConfigurationDialog();
    }

    private void ObnerenOpen_Click(object sender, EventArgs e)
    {
        string cs;
        System.Data.SqlClient.SqlConnection sqlconnection;
        // This local shadows the field and keeps the state from before MessageStep. It is restored
        // on cancel or failure, or passed to the worker as returnState.
        ViewState State = this.State;
        ThreadMessage(StringResources.ConnectingToDatabase());
        setMainWindowState(ViewState.MessageStep);
        
        using (QuataRo.Dialogs.SQLConnect.SQLConnectDialog SQLDialogue = new SQLConnectDialog())
        {
            // Fills in defaults: this machine as the server, "Obneren" as the catalog, the current
            // domain user, and integrated security when no connection string was saved.
            SQLDialogue.ConnectionInfo.ConnectionString = AppState.Instance.LastConnectionString;
            if (SQLDialogue.ConnectionInfo.DataSource.Length == 0) { SQLDialogue.ConnectionInfo.DataSource = System.Environment.MachineName; };
            if (SQLDialogue.ConnectionInfo.InitialCatalog.Length == 0) { SQLDialogue.ConnectionInfo.InitialCatalog = "Obneren"; };
            if (SQLDialogue.ConnectionInfo.UserID.Length == 0) { SQLDialogue.ConnectionInfo.UserID = System.Environment.UserDomainName + "\\" + System.Environment.UserName; };
            if (SQLDialogue.ConnectionInfo.PersistSecurityInfo == true) { SQLDialogue.RememberPassword = true; };
            if (AppState.Instance.LastConnectionString.Length == 0) { SQLDialogue.ConnectionInfo.IntegratedSecurity = true; };
            if (SQLDialogue.ShowDialog(this) == DialogResult.OK)
            {
                // cs is captured before the password is cleared, so this connection keeps the
                // password; the saved LastConnectionString loses it when PersistSecurityInfo is
                // false.
                cs = SQLDialogue.ConnectionInfo.ToString();

                if (!(SQLDialogue.ConnectionInfo.PersistSecurityInfo)) { SQLDialogue.ConnectionInfo.Password = ""; };

                AppState.Instance.LastConnectionString = SQLDialogue.ConnectionInfo.ConnectionString;

                // The connection is not opened here; getobneren closes it in its finally block.
                sqlconnection = new System.Data.SqlClient.SqlConnection(cs);
                try
                {
                    using (frmSelectActivePBX SelectPBX = new frmSelectActivePBX())
                    {
                        try
                        {
                            // Failure to restore the equipment list's saved state is ignored.
                            SelectPBX.lstEquipment.RestoreState(AppState.Instance.SelectPBXDialogOptions);
                        }
                        catch{}
                        cmbObnerenFilter.DataSource = PbxRepository.LoadFilters(true);
                        cmbCallDirection.SelectedIndex = 0;
                        // The date, filter and direction panel is moved into row 1 of the
                        // selection dialog while that dialog is in use, then handed back to this
                        // form.
                        SelectPBX.LayoutTable.Controls.Add(this.pnlObnerenOpen);
                        SelectPBX.LayoutTable.RowStyles[1].Height = 84;
                        this.pnlObnerenOpen.Show();
                        ThreadMessage(StringResources.LoadingData());
                        SelectPBX.SelectCheckboxes = true;
                        SelectPBX.NodesOnly = false;
                        // Returns the selected PBX ids as integers; an empty list restores the
                        // previous state below.
                        List<int> arr = SelectPBX.GetItems(cs, default(frmSelectActivePBX.EnumSQLConnectionType));
                        SelectPBX.LayoutTable.Controls.Remove(this.pnlObnerenOpen);
                        this.pnlObnerenOpen.Parent = this;
                        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor;

                        int so = cmbCallDirection.SelectedIndex;
                        string servcondition;
                        // The call-direction index picks a comma list of call-type codes for
                        // CallTypes; the default list is the union of the lists for index 0 and
                        // index 1.
                        switch (so)
                        {
                            case 0: { servcondition = "3,4,5,6,7,11,12"; break; }
                            case 1: { servcondition = "2,7"; break; }
                            default: { servcondition = "2,3,4,5,6,7,11,12"; break; }
                        }
                        
                        if (arr.Count > 0)
                        {
                            CallReportQuery args = new CallReportQuery();
                            // Joins the ids with commas: for example, [3, 17] becomes "3,17".
                            args.PbxId = string.Join(",", arr.ConvertAll<string>(i => i.ToString()).ToArray());
                            // An unchecked picker widens that end of the range to 1900-01-01 or
                            // 3000-01-01; only the date part of each picker is used.
                            args.DateFrom = dtaFromDate.Checked ? dtaFromDate.Value.Date : new DateTime(1900,1,1);
                            args.DateTo = dtaToDate.Checked ? dtaToDate.Value.Date : new DateTime(3000,1,1);
                            args.ExtraFilter = ((PbxRepository.PbxItem)cmbObnerenFilter.SelectedItem).GetContent();
                            args.CallTypes = servcondition;
                            
                            Cursor.Current = Cursors.AppStarting;
                            // The query runs on a new thread; LoadArguments carries the
                            // connection, the query and the saved state.
                            Thread newthread = new Thread(new ParameterizedThreadStart(this.getobneren));
                            newthread.Start(new LoadArguments(sqlconnection, args, State));
                            AppState.LastPBXconnection = cs;
                            // StartCompare later uses the connection string as the session's
                            // ConnectionString; the first selected id is recorded as the active
                            // PBX.
                            AppState.LastPBX = new ActiveSelection(arr[0], cs);
                            AppState.Instance.SelectPBXDialogOptions = SelectPBX.lstEquipment.SaveState();
                        }
                        else
                        {
                            setMainWindowState(State);
                        }
                    }
                }
                catch (Exception ee)
                {
                    // A failure anywhere in selection or setup restores the previous state and
                    // shows the exception message.
                    setMainWindowState(State);
                    Cursor.Current = Cursors.Default;
                    System.Windows.Forms.MessageBox.Show(string.Format(StringResources.ErrorOpeningSqlDatabase(), ee.Message));
                }
            }
            else { setMainWindowState(State); }
        }
    }

    /// <summary>
    /// Runs on the worker thread: FillCalls executes here, while binding and state changes run on
    /// the UI thread through Invoke.
    /// </summary>
    private void getobneren(object dataobject){
        LoadArguments arguments = (LoadArguments)dataobject;

        try
        {
            try
            {
                arguments.query.FillCalls(arguments.connection);
                MethodInvoker bind = delegate
                {
                    // Binds the default view of the "calls" table that FillCalls produced.
                    this.CallsTableTs.BindData(arguments.query.CallsDataSet.Tables["calls"].DefaultView);
                    this.State = arguments.returnState;
                    this.OldStates(ViewState.TStep);
                    // Headers are set once the grid is shown: Mono makes the grid's columns anew when it becomes visible.
                    foreach (DataGridViewColumn c in this.CallsTableTs.CallsGrid.Columns)
                    {
                        c.HeaderText = StringResources.GetResourceManager().GetString("HeaderObneren_" + c.Name);
                    }
                };
                this.Invoke(bind);
            }
            catch (Exception ex)
            {
                // On failure, the error is reported and the saved state is restored, both on the
                // UI thread.
                MethodInvoker act = delegate
                {
                    ErrorLogger.Report(ex);
                    this.setMainWindowState(arguments.returnState);
                };
                this.Invoke(act);
            }
        }
        finally
        {
            // The connection is closed whether the load succeeded or failed.
            if (arguments.connection != null && arguments.connection.State != ConnectionState.Closed)
            {
                arguments.connection.Close();
            }
        }
    }

    private void ObnerenClose_Click(object sender, EventArgs e)
    {
        // Disposes the bound table and its view; the cast requires the grid's DataSource to be a
        // DataView.
        if (CallsTableTs.CallsGrid.DataSource != null)
        {
            DataView dtable = (DataView)CallsTableTs.CallsGrid.DataSource;
            dtable.Table.Dispose();
            dtable.Dispose();
        };                        
        // Drops the database side: CompareStep becomes PStep, and any other state becomes
        // IntroStep.
        ClosedState(ViewState.TStep);
    }

    private void ObnerenRefresh_Click(object sender, EventArgs e)
    {
    }

    private void ProviderOpen_Click(object sender, EventArgs e)
    {
        // FilterIndex is 1-based, so a saved index of 2 selects FileFormats[1] below.
        int selected_filter = AppState.Instance.LastProviderTypeIndex;
        string filter = AppState.Instance.GetFormatsFilter();
        OpenFileDialog ofdlg = new OpenFileDialog { Multiselect = true, Filter = filter, FilterIndex = selected_filter };

        if (ofdlg.ShowDialog() == DialogResult.OK)
        {
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor;
            ViewState State = this.State;
            setMainWindowState(ViewState.MessageStep);
            Thread newthread = new Thread(new ParameterizedThreadStart(this.openallfiles));
            selected_filter = ofdlg.FilterIndex;
            FileFormat ff = AppState.Instance.FileFormats[selected_filter - 1];

            CallsImporter args = new CallsImporter();
            // Each progress report from the importer is shown in the status text.
            args.AddProgressListener(new CallsImporter.ProgressCallback(callthread_LogDataWorker));

            args.Format = ff;
            // Maps the file type to the importer's source kind; any other type is read as fixed
            // width, and the calls table is reset first.
            switch (ff.FileType)
            { 
                case FileFormat.EnumFileFormat.Excel:args.SourceType = FileKind.Excel; break;
                case FileFormat.EnumFileFormat.CSV: args.SourceType = FileKind.Delimited; break;
                case FileFormat.EnumFileFormat.DBF: args.SourceType = FileKind.DBase; break;
                default: { args.SourceType = FileKind.FixedWidth; args.ResetCallsTable(); break; }
            }

            // All selected files go to one worker, which imports them in order through the same
            // importer.
            newthread.Start(new LoadArguments(ofdlg.FileNames, args, State));            
            AppState.Instance.LastProviderTypeIndex = selected_filter;
        }
    }

    private void openallfiles(object dataobject)
    {
        LoadArguments arguments = (LoadArguments)dataobject;
        try
        {
            // After the last file, only the importer's CallData "calls" table is bound.
            foreach (string FileName in arguments.files)
            {
                arguments.importer.ImportFile(FileName);
            }
            MethodInvoker del = delegate
            {
                providerCallsTable.BindData(arguments.importer.CallData.Tables["calls"].DefaultView);
                State = arguments.returnState;
                OldStates(ViewState.PStep);
            };
            this.Invoke(del);
        }
        catch
        {
            // An exception from any file abandons the whole load and restores the saved state
            // without a message.
            MethodInvoker restore = delegate
            {
                setMainWindowState(arguments.returnState);
            };
            this.Invoke(restore);
        }
    }

    /// <summary>
    /// Called from the import thread, where Invoke blocks the worker on each report; only the
    /// processed count is shown, and total is not used.
    /// </summary>
    private void callthread_LogDataWorker(long geted, long total) 
    {
        MethodInvoker del = delegate
        {
            this.ThreadMessage(string.Format(StringResources.LoadingFileRowsProcessed(), geted));
        };

        this.Invoke(del);       
    }

    private void ProviderClose_Click(object sender, EventArgs e)
    {
        // Works like ObnerenClose: CompareStep becomes TStep, and any other state becomes
        // IntroStep.
        if (providerCallsTable.CallsGrid.DataSource != null)
        {
            DataView dtable = (DataView)providerCallsTable.CallsGrid.DataSource;
            dtable.Table.Dispose(); 
            dtable.Dispose(); 
        };
        // The provider side is dropped through ClosedState.
        ClosedState(ViewState.PStep);
    }

    private void ObnerenFilterConstructor_Click(object sender, EventArgs e)
    {
        CallsTableTs.TriggerCustomFilter();
    }

    private void CProviderFilterConstructor_Click(object sender, EventArgs e)
    {
        providerCallsTable.TriggerCustomFilter();
    }

    #region Items control

    /// <summary>
    /// Shows the provider table and enables its close, refresh and filter commands only when the
    /// argument is true.
    /// </summary>
    void ControlProvider(bool readyforCompare)
    {
        providerCallsTable.Visible = readyforCompare;
        mmProviderClose.Enabled = readyforCompare;
        mmProviderRefresh.Enabled = readyforCompare;
        tmProviderClose.Enabled = readyforCompare;
        tmProviderFilterConstructor.Enabled = readyforCompare;
        tmProviderFilterReset.Enabled = readyforCompare;
        tmProviderRefresh.Enabled = readyforCompare;
    }

    /// <summary>
    /// Does the same for the database table and its commands.
    /// </summary>
    void ControlObneren(bool readyforCompare)
    {
        CallsTableTs.Visible = readyforCompare;
        tmObnerenClose.Enabled = readyforCompare;
        tmObnerenRefresh.Enabled = readyforCompare;
        mmObnerenClose.Enabled = readyforCompare;
        mmObnerenRefresh.Enabled = readyforCompare;
        tmObnerenFilterConstructor.Enabled = readyforCompare;
        tmObnerenFilterReset.Enabled = readyforCompare;
    }

    /// <summary>
    /// Used for every state except MessageStep. While a compare runs, the open, options, direction
    /// and profile controls are disabled and the progress panel is shown. The start commands are
    /// enabled here and relabelled Stop or Start; setMainWindowState overrides their Enabled
    /// afterwards.
    /// </summary>
    void ControlMenus(bool readyforCompare)
    {
        tsButOptions.Enabled = !readyforCompare;
        mmActionOptions.Enabled = !readyforCompare;
        tmObnerenOpen.Enabled = !readyforCompare;
        mmObnerenOpen.Enabled = !readyforCompare;
        tmObneren.Enabled = !readyforCompare;
        tmProvider.Enabled = !readyforCompare;
        mmProviderOpen.Enabled = !readyforCompare;
        tmProviderOpen.Enabled = !readyforCompare;
        tsmStartCompare.Enabled = true;
        tsbStartCompare.Enabled = true;
        tsCBoxCompareDirection.Enabled = !readyforCompare;
        tsComboProfiles.Enabled = !readyforCompare;           
        pnlProgress.Visible = readyforCompare;
        pbMain.SetTaskbarProgressEnabled(readyforCompare);
        if (!readyforCompare)
        {
            tsmStartCompare.Text   = StringResources.StartCompare(); 
            tsmStartCompare.Image  = Icons.CompareIcon();
            tsbStartCompare.Text   = StringResources.StartCompare();
            tsbStartCompare.Image = Icons.CompareIcon();
        }
        else
        {                
            tsmStartCompare.Text  = StringResources.StopCompare();
            tsmStartCompare.Image = Icons.StopActionIcon();
            tsbStartCompare.Text  = StringResources.StopCompare();
            tsbStartCompare.Image = Icons.StopActionIcon();
        }
    }

    /// <summary>
    /// Used only for MessageStep during loads: every command is disabled, the start commands
    /// included, and the progress panel is shown.
    /// </summary>
    void MenuItems(bool busy)
    {
        tsButOptions.Enabled = !busy;            
        tmObnerenOpen.Enabled = !busy;
        mmObnerenOpen.Enabled = !busy;
        tmObneren.Enabled = !busy;
        tmProvider.Enabled = !busy;
        mmProviderOpen.Enabled = !busy;
        tmProviderOpen.Enabled = !busy;
        mmActionOptions.Enabled = !busy;
        tsmStartCompare.Enabled = !busy;
        tsbStartCompare.Enabled = !busy;
        tsCBoxCompareDirection.Enabled = !busy;
        tsComboProfiles.Enabled = !busy;
        pnlProgress.Visible = busy;
        pbMain.SetTaskbarProgressEnabled(busy);
    }

    #endregion

    /// <summary>
    /// The one place that turns a state into control settings. TStep shows the database table,
    /// PStep the provider table and CompareStep both; CompareRunning and MessageStep hide both
    /// tables.
    /// </summary>
    private void setMainWindowState(ViewState st)
    {
        // The progress panel fills the free client area whenever it is visible.
        pnlProgress.Dock = DockStyle.Fill;
        State = st;
        ControlProvider(st == ViewState.PStep || st == ViewState.CompareStep);
        ControlObneren(st == ViewState.TStep || st == ViewState.CompareStep);
        if (st == ViewState.MessageStep) MenuItems(st == ViewState.MessageStep); else ControlMenus(st == ViewState.CompareRunning);
        // Start is enabled only in CompareStep and CompareRunning, overriding the value
        // ControlMenus set.
        tsbStartCompare.Enabled = (st == ViewState.CompareStep || st == ViewState.CompareRunning);
        tsmStartCompare.Enabled = (st == ViewState.CompareStep || st == ViewState.CompareRunning);
        // Every transition resets the status text to Ready and hides the progress bar.
        ThreadMessage(StringResources.Ready());
    }

    private void OldStates(ViewState st)
    {
        // Called from a load worker after State was reset to the state saved before loading. If
        // nothing was open (IntroStep), or the same side is loaded again, only the loaded side becomes
        // active; if the other side was already open, both are loaded and the window moves to CompareStep.
        if (st == ViewState.TStep) { if (State == ViewState.IntroStep || State == st) { setMainWindowState(ViewState.TStep); } else { setMainWindowState(ViewState.CompareStep); }; return; };
        if (st == ViewState.PStep) { if (State == ViewState.IntroStep || State == st) { setMainWindowState(ViewState.PStep); } else { setMainWindowState(ViewState.CompareStep); }; return; };
    }

    /// <summary>
    /// Closing one side leaves the other side active if both were loaded; otherwise the window
    /// returns to IntroStep.
    /// </summary>
    private void ClosedState(ViewState st)
    {
        if (st == ViewState.TStep) { if (State == ViewState.CompareStep) { setMainWindowState(ViewState.PStep); } else { setMainWindowState(ViewState.IntroStep); }; return; };
        if (st == ViewState.PStep) { if (State == ViewState.CompareStep) { setMainWindowState(ViewState.TStep); } else { setMainWindowState(ViewState.IntroStep); }; return; };
    }

    private void CallsTableTs_RowsTotalChanged(object sender, EventArgs e)
    {
        // Both tables share this handler; sender identifies the table, whose filtered row count is
        // shown.
        ThreadMessage(string.Format(StringResources.RowsFiltered(), ((CallsTableControl)sender).GetDataView().Count));
    }

    private void WebHelp_Click(object sender, EventArgs e)
    {
        try
        {
            // Looks for the help file next to the executable; a failure to start it is ignored.
            System.Diagnostics.Process.Start(Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "Obneren.chm"));
        }
        catch (Exception) { }
    }

    /// <summary>
    /// Carries either file names and an importer or a connection and a query, depending on the
    /// constructor used; the other pair stays null. returnState is always set.
    /// </summary>
    private sealed class LoadArguments
    {
        public string[] files;
        public CallsImporter importer;
        public SqlConnection connection;
        public CallReportQuery query;
        public ViewState returnState;

        public LoadArguments(string[] files, CallsImporter importer, ViewState returnState)
        {
            this.files = files;
            this.importer = importer;
            this.returnState = returnState;
        }

        public LoadArguments(SqlConnection connection, CallReportQuery query, ViewState returnState)
        {
            this.connection = connection;
            this.query = query;
            this.returnState = returnState;
        }
    }
}
