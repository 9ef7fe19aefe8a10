<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmChooseBackupFiles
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmChooseBackupFiles))
        Me.pnlProcessControl = New System.Windows.Forms.TableLayoutPanel()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.lstBackupFiles = New System.Windows.Forms.ListBox()
        Me.mnuListPopup = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AddToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RemoveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.cmdAdd = New System.Windows.Forms.Button()
        Me.cmdMoveDown = New System.Windows.Forms.Button()
        Me.cmdMoveUp = New System.Windows.Forms.Button()
        Me.cmdRemove = New System.Windows.Forms.Button()
        Me.lblProgress = New System.Windows.Forms.Label()
        Me.lblDatabaseName = New System.Windows.Forms.Label()
        Me.txtDatabaseName = New System.Windows.Forms.TextBox()
        Me.pnlStatus = New System.Windows.Forms.Panel()
        Me.lblProgress2 = New System.Windows.Forms.Label()
        Me.picProgress = New System.Windows.Forms.PictureBox()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.pnlListControl = New System.Windows.Forms.Panel()
        Me.lblDatabaseLocation = New System.Windows.Forms.Label()
        Me.cmbDatabaseLocation = New System.Windows.Forms.ComboBox()
        Me.txtDbLocation = New System.Windows.Forms.TextBox()
        Me.pnlProcessControl.SuspendLayout()
        Me.mnuListPopup.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlStatus.SuspendLayout()
        CType(Me.picProgress, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlListControl.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlProcessControl
        '
        resources.ApplyResources(Me.pnlProcessControl, "pnlProcessControl")
        Me.pnlProcessControl.Controls.Add(Me.cmdOK, 0, 0)
        Me.pnlProcessControl.Controls.Add(Me.cmdCancel, 1, 0)
        Me.ErrorProvider1.SetError(Me.pnlProcessControl, resources.GetString("pnlProcessControl.Error"))
        Me.ErrorProvider1.SetIconAlignment(Me.pnlProcessControl, CType(resources.GetObject("pnlProcessControl.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider1.SetIconPadding(Me.pnlProcessControl, CType(resources.GetObject("pnlProcessControl.IconPadding"), Integer))
        Me.pnlProcessControl.Name = "pnlProcessControl"
        '
        'cmdOK
        '
        resources.ApplyResources(Me.cmdOK, "cmdOK")
        Me.ErrorProvider1.SetError(Me.cmdOK, resources.GetString("cmdOK.Error"))
        Me.ErrorProvider1.SetIconAlignment(Me.cmdOK, CType(resources.GetObject("cmdOK.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider1.SetIconPadding(Me.cmdOK, CType(resources.GetObject("cmdOK.IconPadding"), Integer))
        Me.cmdOK.Name = "cmdOK"
        '
        'cmdCancel
        '
        resources.ApplyResources(Me.cmdCancel, "cmdCancel")
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ErrorProvider1.SetError(Me.cmdCancel, resources.GetString("cmdCancel.Error"))
        Me.ErrorProvider1.SetIconAlignment(Me.cmdCancel, CType(resources.GetObject("cmdCancel.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider1.SetIconPadding(Me.cmdCancel, CType(resources.GetObject("cmdCancel.IconPadding"), Integer))
        Me.cmdCancel.Name = "cmdCancel"
        '
        'lstBackupFiles
        '
        resources.ApplyResources(Me.lstBackupFiles, "lstBackupFiles")
        Me.lstBackupFiles.AllowDrop = True
        Me.lstBackupFiles.ContextMenuStrip = Me.mnuListPopup
        Me.ErrorProvider1.SetError(Me.lstBackupFiles, resources.GetString("lstBackupFiles.Error"))
        Me.lstBackupFiles.FormattingEnabled = True
        Me.ErrorProvider1.SetIconAlignment(Me.lstBackupFiles, CType(resources.GetObject("lstBackupFiles.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider1.SetIconPadding(Me.lstBackupFiles, CType(resources.GetObject("lstBackupFiles.IconPadding"), Integer))
        Me.lstBackupFiles.Name = "lstBackupFiles"
        Me.lstBackupFiles.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        '
        'mnuListPopup
        '
        resources.ApplyResources(Me.mnuListPopup, "mnuListPopup")
        Me.ErrorProvider1.SetError(Me.mnuListPopup, resources.GetString("mnuListPopup.Error"))
        Me.ErrorProvider1.SetIconAlignment(Me.mnuListPopup, CType(resources.GetObject("mnuListPopup.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider1.SetIconPadding(Me.mnuListPopup, CType(resources.GetObject("mnuListPopup.IconPadding"), Integer))
        Me.mnuListPopup.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddToolStripMenuItem, Me.RemoveToolStripMenuItem})
        Me.mnuListPopup.Name = "mnuListPopup"
        '
        'AddToolStripMenuItem
        '
        resources.ApplyResources(Me.AddToolStripMenuItem, "AddToolStripMenuItem")
        Me.AddToolStripMenuItem.Name = "AddToolStripMenuItem"
        '
        'RemoveToolStripMenuItem
        '
        resources.ApplyResources(Me.RemoveToolStripMenuItem, "RemoveToolStripMenuItem")
        Me.RemoveToolStripMenuItem.Name = "RemoveToolStripMenuItem"
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        resources.ApplyResources(Me.ErrorProvider1, "ErrorProvider1")
        '
        'cmdAdd
        '
        resources.ApplyResources(Me.cmdAdd, "cmdAdd")
        Me.ErrorProvider1.SetError(Me.cmdAdd, resources.GetString("cmdAdd.Error"))
        Me.ErrorProvider1.SetIconAlignment(Me.cmdAdd, CType(resources.GetObject("cmdAdd.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider1.SetIconPadding(Me.cmdAdd, CType(resources.GetObject("cmdAdd.IconPadding"), Integer))
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.UseVisualStyleBackColor = True
        '
        'cmdRemove
        '
        resources.ApplyResources(Me.cmdRemove, "cmdRemove")
        Me.ErrorProvider1.SetError(Me.cmdRemove, resources.GetString("cmdRemove.Error"))
        Me.ErrorProvider1.SetIconAlignment(Me.cmdRemove, CType(resources.GetObject("cmdRemove.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider1.SetIconPadding(Me.cmdRemove, CType(resources.GetObject("cmdRemove.IconPadding"), Integer))
        Me.cmdRemove.Name = "cmdRemove"
        Me.cmdRemove.UseVisualStyleBackColor = True
        '
        'cmdMoveUp
        '
        resources.ApplyResources(Me.cmdMoveUp, "cmdMoveUp")
        Me.ErrorProvider1.SetError(Me.cmdMoveUp, resources.GetString("cmdMoveUp.Error"))
        Me.ErrorProvider1.SetIconAlignment(Me.cmdMoveUp, CType(resources.GetObject("cmdMoveUp.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider1.SetIconPadding(Me.cmdMoveUp, CType(resources.GetObject("cmdMoveUp.IconPadding"), Integer))
        Me.cmdMoveUp.Name = "cmdMoveUp"
        Me.cmdMoveUp.UseVisualStyleBackColor = True
        '
        'cmdMoveDown
        '
        resources.ApplyResources(Me.cmdMoveDown, "cmdMoveDown")
        Me.ErrorProvider1.SetError(Me.cmdMoveDown, resources.GetString("cmdMoveDown.Error"))
        Me.ErrorProvider1.SetIconAlignment(Me.cmdMoveDown, CType(resources.GetObject("cmdMoveDown.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider1.SetIconPadding(Me.cmdMoveDown, CType(resources.GetObject("cmdMoveDown.IconPadding"), Integer))
        Me.cmdMoveDown.Name = "cmdMoveDown"
        Me.cmdMoveDown.UseVisualStyleBackColor = True
        '
        'lblProgress
        '
        resources.ApplyResources(Me.lblProgress, "lblProgress")
        Me.lblProgress.AutoEllipsis = True
        Me.ErrorProvider1.SetError(Me.lblProgress, resources.GetString("lblProgress.Error"))
        Me.ErrorProvider1.SetIconAlignment(Me.lblProgress, CType(resources.GetObject("lblProgress.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider1.SetIconPadding(Me.lblProgress, CType(resources.GetObject("lblProgress.IconPadding"), Integer))
        Me.lblProgress.Name = "lblProgress"
        '
        'lblDatabaseName
        '
        resources.ApplyResources(Me.lblDatabaseName, "lblDatabaseName")
        Me.ErrorProvider1.SetError(Me.lblDatabaseName, resources.GetString("lblDatabaseName.Error"))
        Me.ErrorProvider1.SetIconAlignment(Me.lblDatabaseName, CType(resources.GetObject("lblDatabaseName.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider1.SetIconPadding(Me.lblDatabaseName, CType(resources.GetObject("lblDatabaseName.IconPadding"), Integer))
        Me.lblDatabaseName.Name = "lblDatabaseName"
        '
        'txtDatabaseName
        '
        resources.ApplyResources(Me.txtDatabaseName, "txtDatabaseName")
        Me.ErrorProvider1.SetError(Me.txtDatabaseName, resources.GetString("txtDatabaseName.Error"))
        Me.ErrorProvider1.SetIconAlignment(Me.txtDatabaseName, CType(resources.GetObject("txtDatabaseName.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider1.SetIconPadding(Me.txtDatabaseName, CType(resources.GetObject("txtDatabaseName.IconPadding"), Integer))
        Me.txtDatabaseName.Name = "txtDatabaseName"
        '
        'pnlStatus
        '
        resources.ApplyResources(Me.pnlStatus, "pnlStatus")
        Me.pnlStatus.Controls.Add(Me.lblProgress2)
        Me.pnlStatus.Controls.Add(Me.lblProgress)
        Me.ErrorProvider1.SetError(Me.pnlStatus, resources.GetString("pnlStatus.Error"))
        Me.ErrorProvider1.SetIconAlignment(Me.pnlStatus, CType(resources.GetObject("pnlStatus.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider1.SetIconPadding(Me.pnlStatus, CType(resources.GetObject("pnlStatus.IconPadding"), Integer))
        Me.pnlStatus.Name = "pnlStatus"
        '
        'lblProgress2
        '
        resources.ApplyResources(Me.lblProgress2, "lblProgress2")
        Me.lblProgress2.AutoEllipsis = True
        Me.ErrorProvider1.SetError(Me.lblProgress2, resources.GetString("lblProgress2.Error"))
        Me.ErrorProvider1.SetIconAlignment(Me.lblProgress2, CType(resources.GetObject("lblProgress2.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider1.SetIconPadding(Me.lblProgress2, CType(resources.GetObject("lblProgress2.IconPadding"), Integer))
        Me.lblProgress2.Name = "lblProgress2"
        '
        'picProgress
        '
        resources.ApplyResources(Me.picProgress, "picProgress")
        Me.picProgress.BackColor = System.Drawing.Color.Transparent
        Me.ErrorProvider1.SetError(Me.picProgress, resources.GetString("picProgress.Error"))
        Me.ErrorProvider1.SetIconAlignment(Me.picProgress, CType(resources.GetObject("picProgress.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider1.SetIconPadding(Me.picProgress, CType(resources.GetObject("picProgress.IconPadding"), Integer))
        Me.picProgress.Image = Resources2.GetImage()
        Me.picProgress.Name = "picProgress"
        Me.picProgress.TabStop = False
        '
        'lblDescription
        '
        resources.ApplyResources(Me.lblDescription, "lblDescription")
        Me.ErrorProvider1.SetError(Me.lblDescription, resources.GetString("lblDescription.Error"))
        Me.ErrorProvider1.SetIconAlignment(Me.lblDescription, CType(resources.GetObject("lblDescription.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider1.SetIconPadding(Me.lblDescription, CType(resources.GetObject("lblDescription.IconPadding"), Integer))
        Me.lblDescription.Name = "lblDescription"
        '
        'pnlListControl
        '
        resources.ApplyResources(Me.pnlListControl, "pnlListControl")
        Me.pnlListControl.Controls.Add(Me.cmdMoveDown)
        Me.pnlListControl.Controls.Add(Me.cmdRemove)
        Me.pnlListControl.Controls.Add(Me.cmdMoveUp)
        Me.pnlListControl.Controls.Add(Me.cmdAdd)
        Me.ErrorProvider1.SetError(Me.pnlListControl, resources.GetString("pnlListControl.Error"))
        Me.ErrorProvider1.SetIconAlignment(Me.pnlListControl, CType(resources.GetObject("pnlListControl.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider1.SetIconPadding(Me.pnlListControl, CType(resources.GetObject("pnlListControl.IconPadding"), Integer))
        Me.pnlListControl.Name = "pnlListControl"
        '
        'lblDatabaseLocation
        '
        resources.ApplyResources(Me.lblDatabaseLocation, "lblDatabaseLocation")
        Me.ErrorProvider1.SetError(Me.lblDatabaseLocation, resources.GetString("lblDatabaseLocation.Error"))
        Me.ErrorProvider1.SetIconAlignment(Me.lblDatabaseLocation, CType(resources.GetObject("lblDatabaseLocation.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider1.SetIconPadding(Me.lblDatabaseLocation, CType(resources.GetObject("lblDatabaseLocation.IconPadding"), Integer))
        Me.lblDatabaseLocation.Name = "lblDatabaseLocation"
        '
        'cmbDatabaseLocation
        '
        resources.ApplyResources(Me.cmbDatabaseLocation, "cmbDatabaseLocation")
        Me.cmbDatabaseLocation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ErrorProvider1.SetError(Me.cmbDatabaseLocation, resources.GetString("cmbDatabaseLocation.Error"))
        Me.cmbDatabaseLocation.FormattingEnabled = True
        Me.ErrorProvider1.SetIconAlignment(Me.cmbDatabaseLocation, CType(resources.GetObject("cmbDatabaseLocation.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider1.SetIconPadding(Me.cmbDatabaseLocation, CType(resources.GetObject("cmbDatabaseLocation.IconPadding"), Integer))
        Me.cmbDatabaseLocation.Items.AddRange(New Object() {resources.GetString("cmbDatabaseLocation.Items"), resources.GetString("cmbDatabaseLocation.Items1"), resources.GetString("cmbDatabaseLocation.Items2")})
        Me.cmbDatabaseLocation.Name = "cmbDatabaseLocation"
        '
        'txtDbLocation
        '
        resources.ApplyResources(Me.txtDbLocation, "txtDbLocation")
        Me.ErrorProvider1.SetError(Me.txtDbLocation, resources.GetString("txtDbLocation.Error"))
        Me.ErrorProvider1.SetIconAlignment(Me.txtDbLocation, CType(resources.GetObject("txtDbLocation.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider1.SetIconPadding(Me.txtDbLocation, CType(resources.GetObject("txtDbLocation.IconPadding"), Integer))
        Me.txtDbLocation.Name = "txtDbLocation"
        Me.txtDbLocation.ReadOnly = True
        '
        'frmChooseBackupFiles
        '
        Me.AcceptButton = Me.cmdOK
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.Controls.Add(Me.txtDbLocation)
        Me.Controls.Add(Me.cmbDatabaseLocation)
        Me.Controls.Add(Me.lblDatabaseLocation)
        Me.Controls.Add(Me.lblDescription)
        Me.Controls.Add(Me.pnlStatus)
        Me.Controls.Add(Me.picProgress)
        Me.Controls.Add(Me.pnlProcessControl)
        Me.Controls.Add(Me.lblDatabaseName)
        Me.Controls.Add(Me.lstBackupFiles)
        Me.Controls.Add(Me.pnlListControl)
        Me.Controls.Add(Me.txtDatabaseName)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmChooseBackupFiles"
        Me.pnlProcessControl.ResumeLayout(False)
        Me.mnuListPopup.ResumeLayout(False)
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlStatus.ResumeLayout(False)
        Me.pnlStatus.PerformLayout()
        CType(Me.picProgress, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlListControl.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pnlProcessControl As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents lstBackupFiles As System.Windows.Forms.ListBox
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents cmdAdd As System.Windows.Forms.Button
    Friend WithEvents cmdMoveDown As System.Windows.Forms.Button
    Friend WithEvents cmdMoveUp As System.Windows.Forms.Button
    Friend WithEvents cmdRemove As System.Windows.Forms.Button
    Friend WithEvents lblProgress As System.Windows.Forms.Label
    Friend WithEvents picProgress As System.Windows.Forms.PictureBox
    Friend WithEvents txtDatabaseName As System.Windows.Forms.TextBox
    Friend WithEvents lblDatabaseName As System.Windows.Forms.Label
    Friend WithEvents pnlStatus As System.Windows.Forms.Panel
    Friend WithEvents lblProgress2 As System.Windows.Forms.Label
    Friend WithEvents mnuListPopup As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents AddToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RemoveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents pnlListControl As System.Windows.Forms.Panel
    Friend WithEvents cmbDatabaseLocation As System.Windows.Forms.ComboBox
    Friend WithEvents lblDatabaseLocation As System.Windows.Forms.Label
    Friend WithEvents txtDbLocation As System.Windows.Forms.TextBox
End Class
