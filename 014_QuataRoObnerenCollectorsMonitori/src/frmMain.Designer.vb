<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public WithEvents txtLog As System.Windows.Forms.TextBox
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.StripContainer = New System.Windows.Forms.ToolStripContainer()
        Me.splitterMain = New System.Windows.Forms.SplitContainer()
        Me.SettingsBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.lvMonitoring = New System.Windows.Forms.ListView()
        Me.Row = New System.Windows.Forms.ColumnHeader()
        Me.Host = New System.Windows.Forms.ColumnHeader()
        Me.ConfigName = New System.Windows.Forms.ColumnHeader()
        Me.WorkDate = New System.Windows.Forms.ColumnHeader()
        Me.PortState = New System.Windows.Forms.ColumnHeader()
        Me.DBState = New System.Windows.Forms.ColumnHeader()
        Me.LastCallDate = New System.Windows.Forms.ColumnHeader()
        Me.txtLog = New System.Windows.Forms.TextBox()
        Me.tsMain = New System.Windows.Forms.ToolStrip()
        Me.tsbSettings = New System.Windows.Forms.ToolStripButton()
        Me.tsbPinUnpin = New System.Windows.Forms.ToolStripButton()
        Me.tsbHelp = New System.Windows.Forms.ToolStripButton()
        Me.tsbSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbExit = New System.Windows.Forms.ToolStripButton()
        Me.TrayIcon = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.TrayMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsmShow = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.StripContainer.ContentPanel.SuspendLayout()
        Me.StripContainer.TopToolStripPanel.SuspendLayout()
        Me.StripContainer.SuspendLayout()
        Me.splitterMain.Panel1.SuspendLayout()
        Me.splitterMain.Panel2.SuspendLayout()
        Me.splitterMain.SuspendLayout()
        CType(Me.SettingsBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tsMain.SuspendLayout()
        Me.TrayMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'StripContainer
        '
        '
        'StripContainer.ContentPanel
        '
        Me.StripContainer.ContentPanel.Controls.Add(Me.splitterMain)
        resources.ApplyResources(Me.StripContainer.ContentPanel, "StripContainer.ContentPanel")
        resources.ApplyResources(Me.StripContainer, "StripContainer")
        Me.StripContainer.Name = "StripContainer"
        '
        'StripContainer.TopToolStripPanel
        '
        Me.StripContainer.TopToolStripPanel.Controls.Add(Me.tsMain)
        '
        'splitterMain
        '
        resources.ApplyResources(Me.splitterMain, "splitterMain")
        Me.splitterMain.Name = "splitterMain"
        '
        'splitterMain.Panel1
        '
        Me.splitterMain.Panel1.Controls.Add(Me.lvMonitoring)
        resources.ApplyResources(Me.splitterMain.Panel1, "splitterMain.Panel1")
        '
        'splitterMain.Panel2
        '
        Me.splitterMain.Panel2.Controls.Add(Me.txtLog)
        resources.ApplyResources(Me.splitterMain.Panel2, "splitterMain.Panel2")
        '
        'SettingsBindingSource
        '
        Me.SettingsBindingSource.DataSource = GetType(Global.QuataRo.Obneren.CollectorsMonitoring.Settings)
        '
        'lvMonitoring
        '
        Me.lvMonitoring.Activation = System.Windows.Forms.ItemActivation.TwoClick
        Me.lvMonitoring.AllowColumnReorder = True
        Me.lvMonitoring.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Row, Me.Host, Me.ConfigName, Me.WorkDate, Me.PortState, Me.DBState, Me.LastCallDate})
        resources.ApplyResources(Me.lvMonitoring, "lvMonitoring")
        Me.lvMonitoring.FullRowSelect = True
        Me.lvMonitoring.HideSelection = False
        Me.lvMonitoring.MultiSelect = False
        Me.lvMonitoring.Name = "lvMonitoring"
        Me.lvMonitoring.UseCompatibleStateImageBehavior = False
        Me.lvMonitoring.View = System.Windows.Forms.View.Details
        '
        'Row
        '
        resources.ApplyResources(Me.Row, "Row")
        '
        'Host
        '
        resources.ApplyResources(Me.Host, "Host")
        '
        'ConfigName
        '
        resources.ApplyResources(Me.ConfigName, "ConfigName")
        '
        'WorkDate
        '
        resources.ApplyResources(Me.WorkDate, "WorkDate")
        '
        'PortState
        '
        resources.ApplyResources(Me.PortState, "PortState")
        '
        'DBState
        '
        resources.ApplyResources(Me.DBState, "DBState")
        '
        'LastCallDate
        '
        resources.ApplyResources(Me.LastCallDate, "LastCallDate")
        '
        'txtLog
        '
        Me.txtLog.AcceptsReturn = True
        Me.txtLog.BackColor = System.Drawing.SystemColors.Window
        Me.txtLog.Cursor = System.Windows.Forms.Cursors.IBeam
        resources.ApplyResources(Me.txtLog, "txtLog")
        Me.txtLog.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLog.Name = "txtLog"
        '
        'tsMain
        '
        resources.ApplyResources(Me.tsMain, "tsMain")
        Me.tsMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbSettings, Me.tsbPinUnpin, Me.tsbHelp, Me.tsbSeparator, Me.tsbExit})
        Me.tsMain.Name = "tsMain"
        '
        'tsbSettings
        '
        resources.ApplyResources(Me.tsbSettings, "tsbSettings")
        Me.tsbSettings.Name = "tsbSettings"
        '
        'tsbPinUnpin
        '
        Me.tsbPinUnpin.Checked = Global.QuataRo.Obneren.CollectorsMonitoring.My.MySettings.Default.TopMostCheck
        Me.tsbPinUnpin.CheckOnClick = True
        Me.tsbPinUnpin.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsbPinUnpin, "tsbPinUnpin")
        Me.tsbPinUnpin.Name = "tsbPinUnpin"
        '
        'tsbHelp
        '
        resources.ApplyResources(Me.tsbHelp, "tsbHelp")
        Me.tsbHelp.Name = "tsbHelp"
        '
        'tsbSeparator
        '
        Me.tsbSeparator.Name = "tsbSeparator"
        resources.ApplyResources(Me.tsbSeparator, "tsbSeparator")
        '
        'tsbExit
        '
        resources.ApplyResources(Me.tsbExit, "tsbExit")
        Me.tsbExit.Name = "tsbExit"
        '
        'TrayIcon
        '
        Me.TrayIcon.ContextMenuStrip = Me.TrayMenu
        resources.ApplyResources(Me.TrayIcon, "TrayIcon")
        '
        'TrayMenu
        '
        Me.TrayMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmShow, Me.tsmExit})
        Me.TrayMenu.Name = "TrayMenu"
        resources.ApplyResources(Me.TrayMenu, "TrayMenu")
        '
        'tsmShow
        '
        Me.tsmShow.Name = "tsmShow"
        resources.ApplyResources(Me.tsmShow, "tsmShow")
        '
        'tsmExit
        '
        Me.tsmExit.Name = "tsmExit"
        resources.ApplyResources(Me.tsmExit, "tsmExit")
        '
        'frmMain
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.StripContainer)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Name = "frmMain"
        Me.StripContainer.ContentPanel.ResumeLayout(False)
        Me.StripContainer.TopToolStripPanel.ResumeLayout(False)
        Me.StripContainer.TopToolStripPanel.PerformLayout()
        Me.StripContainer.ResumeLayout(False)
        Me.StripContainer.PerformLayout()
        Me.splitterMain.Panel1.ResumeLayout(False)
        Me.splitterMain.Panel2.ResumeLayout(False)
        Me.splitterMain.Panel2.PerformLayout()
        Me.splitterMain.ResumeLayout(False)
        CType(Me.SettingsBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tsMain.ResumeLayout(False)
        Me.tsMain.PerformLayout()
        Me.TrayMenu.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lvMonitoring As System.Windows.Forms.ListView
    Friend WithEvents splitterMain As System.Windows.Forms.SplitContainer
    Friend WithEvents StripContainer As System.Windows.Forms.ToolStripContainer
    Friend WithEvents tsMain As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbPinUnpin As System.Windows.Forms.ToolStripButton
    Friend WithEvents Row As System.Windows.Forms.ColumnHeader
    Friend WithEvents Host As System.Windows.Forms.ColumnHeader
    Friend WithEvents ConfigName As System.Windows.Forms.ColumnHeader
    Friend WithEvents WorkDate As System.Windows.Forms.ColumnHeader
    Friend WithEvents PortState As System.Windows.Forms.ColumnHeader
    Friend WithEvents DBState As System.Windows.Forms.ColumnHeader
    Friend WithEvents LastCallDate As System.Windows.Forms.ColumnHeader
    Friend WithEvents TrayIcon As System.Windows.Forms.NotifyIcon
    Friend WithEvents tsbSettings As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbHelp As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbExit As System.Windows.Forms.ToolStripButton
    Friend WithEvents TrayMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents tsmShow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SettingsBindingSource As BindingSource
End Class
