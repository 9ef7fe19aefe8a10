<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfig
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConfig))
        Me.tbrToolbar = New System.Windows.Forms.ToolStrip()
        Me.btnSave = New System.Windows.Forms.ToolStripSplitButton()
        Me.SaveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnCancel = New System.Windows.Forms.ToolStripButton()
        Me.lblSQLLogin = New System.Windows.Forms.Label()
        Me.txtSQLLogin = New System.Windows.Forms.TextBox()
        Me.SettingsSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtSQLPassword = New System.Windows.Forms.TextBox()
        Me.lstItems = New System.Windows.Forms.ListView()
        Me.colCurrency = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colURL = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.mnuCurrencyItem = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuAdd = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtConfigurationName = New System.Windows.Forms.TextBox()
        Me.grpSQL = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtSQLServer = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtProxyPassword = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblProxyName = New System.Windows.Forms.Label()
        Me.txtProxyLogin = New System.Windows.Forms.TextBox()
        Me.txtProxyName = New System.Windows.Forms.TextBox()
        Me.chkUseProxy = New System.Windows.Forms.CheckBox()
        Me.tbrToolbar.SuspendLayout()
        CType(Me.SettingsSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuCurrencyItem.SuspendLayout()
        Me.grpSQL.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbrToolbar
        '
        Me.tbrToolbar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnSave, Me.btnCancel})
        resources.ApplyResources(Me.tbrToolbar, "tbrToolbar")
        Me.tbrToolbar.Name = "tbrToolbar"
        '
        'btnSave
        '
        Me.btnSave.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SaveToolStripMenuItem, Me.SaveAsToolStripMenuItem})
        resources.ApplyResources(Me.btnSave, "btnSave")
        Me.btnSave.Name = "btnSave"
        '
        'SaveToolStripMenuItem
        '
        Me.SaveToolStripMenuItem.Name = "SaveToolStripMenuItem"
        resources.ApplyResources(Me.SaveToolStripMenuItem, "SaveToolStripMenuItem")
        '
        'SaveAsToolStripMenuItem
        '
        Me.SaveAsToolStripMenuItem.Name = "SaveAsToolStripMenuItem"
        resources.ApplyResources(Me.SaveAsToolStripMenuItem, "SaveAsToolStripMenuItem")
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.Name = "btnCancel"
        '
        'lblSQLLogin
        '
        resources.ApplyResources(Me.lblSQLLogin, "lblSQLLogin")
        Me.lblSQLLogin.Name = "lblSQLLogin"
        '
        'txtSQLLogin
        '
        Me.txtSQLLogin.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.SettingsSource, "SQLServerLogin", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        resources.ApplyResources(Me.txtSQLLogin, "txtSQLLogin")
        Me.txtSQLLogin.Name = "txtSQLLogin"
        '
        'SettingsSource
        '
        Me.SettingsSource.DataSource = GetType(Obneren.CurrencyDownloader.CurrencySettings)
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'txtSQLPassword
        '
        Me.txtSQLPassword.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.SettingsSource, "SQLServerPassword", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        resources.ApplyResources(Me.txtSQLPassword, "txtSQLPassword")
        Me.txtSQLPassword.Name = "txtSQLPassword"
        Me.txtSQLPassword.UseSystemPasswordChar = True
        '
        'lstItems
        '
        Me.lstItems.AllowColumnReorder = True
        Me.lstItems.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colCurrency, Me.colURL})
        Me.lstItems.ContextMenuStrip = Me.mnuCurrencyItem
        Me.lstItems.DataBindings.Add(New System.Windows.Forms.Binding("Tag", Me.SettingsSource, "Elements", True))
        Me.lstItems.FullRowSelect = True
        resources.ApplyResources(Me.lstItems, "lstItems")
        Me.lstItems.Name = "lstItems"
        Me.lstItems.ShowItemToolTips = True
        Me.lstItems.UseCompatibleStateImageBehavior = False
        Me.lstItems.View = System.Windows.Forms.View.Details
        '
        'colCurrency
        '
        resources.ApplyResources(Me.colCurrency, "colCurrency")
        '
        'colURL
        '
        resources.ApplyResources(Me.colURL, "colURL")
        '
        'mnuCurrencyItem
        '
        Me.mnuCurrencyItem.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAdd, Me.mnuEdit, Me.ToolStripMenuItem1, Me.mnuDelete})
        Me.mnuCurrencyItem.Name = "mnuCurrencyItem"
        resources.ApplyResources(Me.mnuCurrencyItem, "mnuCurrencyItem")
        '
        'mnuAdd
        '
        resources.ApplyResources(Me.mnuAdd, "mnuAdd")
        Me.mnuAdd.Name = "mnuAdd"
        '
        'mnuEdit
        '
        resources.ApplyResources(Me.mnuEdit, "mnuEdit")
        Me.mnuEdit.Name = "mnuEdit"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        resources.ApplyResources(Me.ToolStripMenuItem1, "ToolStripMenuItem1")
        '
        'mnuDelete
        '
        resources.ApplyResources(Me.mnuDelete, "mnuDelete")
        Me.mnuDelete.Name = "mnuDelete"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'txtConfigurationName
        '
        Me.txtConfigurationName.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.SettingsSource, "ConfigurationName", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        resources.ApplyResources(Me.txtConfigurationName, "txtConfigurationName")
        Me.txtConfigurationName.Name = "txtConfigurationName"
        '
        'grpSQL
        '
        Me.grpSQL.Controls.Add(Me.Label3)
        Me.grpSQL.Controls.Add(Me.lblSQLLogin)
        Me.grpSQL.Controls.Add(Me.txtSQLPassword)
        Me.grpSQL.Controls.Add(Me.txtSQLLogin)
        Me.grpSQL.Controls.Add(Me.Label2)
        Me.grpSQL.Controls.Add(Me.txtSQLServer)
        Me.grpSQL.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        resources.ApplyResources(Me.grpSQL, "grpSQL")
        Me.grpSQL.Name = "grpSQL"
        Me.grpSQL.TabStop = False
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'txtSQLServer
        '
        Me.txtSQLServer.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.SettingsSource, "SQLServerName", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        resources.ApplyResources(Me.txtSQLServer, "txtSQLServer")
        Me.txtSQLServer.Name = "txtSQLServer"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.txtProxyPassword)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.lblProxyName)
        Me.GroupBox1.Controls.Add(Me.txtProxyLogin)
        Me.GroupBox1.Controls.Add(Me.txtProxyName)
        Me.GroupBox1.Controls.Add(Me.chkUseProxy)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'txtProxyPassword
        '
        Me.txtProxyPassword.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.SettingsSource, "ProxyPassword", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        resources.ApplyResources(Me.txtProxyPassword, "txtProxyPassword")
        Me.txtProxyPassword.Name = "txtProxyPassword"
        Me.txtProxyPassword.UseSystemPasswordChar = True
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'lblProxyName
        '
        resources.ApplyResources(Me.lblProxyName, "lblProxyName")
        Me.lblProxyName.Name = "lblProxyName"
        '
        'txtProxyLogin
        '
        Me.txtProxyLogin.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.SettingsSource, "ProxyUser", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        resources.ApplyResources(Me.txtProxyLogin, "txtProxyLogin")
        Me.txtProxyLogin.Name = "txtProxyLogin"
        '
        'txtProxyName
        '
        Me.txtProxyName.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.SettingsSource, "ProxyURL", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        resources.ApplyResources(Me.txtProxyName, "txtProxyName")
        Me.txtProxyName.Name = "txtProxyName"
        '
        'chkUseProxy
        '
        resources.ApplyResources(Me.chkUseProxy, "chkUseProxy")
        Me.chkUseProxy.Checked = True
        Me.chkUseProxy.CheckState = System.Windows.Forms.CheckState.Indeterminate
        Me.chkUseProxy.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.SettingsSource, "UseProxy", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.chkUseProxy.Name = "chkUseProxy"
        Me.chkUseProxy.UseVisualStyleBackColor = True
        '
        'frmConfig
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.grpSQL)
        Me.Controls.Add(Me.txtConfigurationName)
        Me.Controls.Add(Me.tbrToolbar)
        Me.Controls.Add(Me.lstItems)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConfig"
        Me.tbrToolbar.ResumeLayout(False)
        Me.tbrToolbar.PerformLayout()
        CType(Me.SettingsSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuCurrencyItem.ResumeLayout(False)
        Me.grpSQL.ResumeLayout(False)
        Me.grpSQL.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tbrToolbar As System.Windows.Forms.ToolStrip
    Friend WithEvents btnCancel As System.Windows.Forms.ToolStripButton
    Friend WithEvents lblSQLLogin As System.Windows.Forms.Label
    Friend WithEvents txtSQLLogin As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtSQLPassword As System.Windows.Forms.TextBox
    Friend WithEvents lstItems As System.Windows.Forms.ListView
    Friend WithEvents colCurrency As System.Windows.Forms.ColumnHeader
    Friend WithEvents colURL As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtConfigurationName As System.Windows.Forms.TextBox
    Friend WithEvents grpSQL As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtSQLServer As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblProxyName As System.Windows.Forms.Label
    Friend WithEvents txtProxyLogin As System.Windows.Forms.TextBox
    Friend WithEvents txtProxyName As System.Windows.Forms.TextBox
    Friend WithEvents chkUseProxy As System.Windows.Forms.CheckBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtProxyPassword As System.Windows.Forms.TextBox
    Friend WithEvents SettingsSource As System.Windows.Forms.BindingSource
    Friend WithEvents mnuCurrencyItem As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuAdd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnSave As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents SaveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveAsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
