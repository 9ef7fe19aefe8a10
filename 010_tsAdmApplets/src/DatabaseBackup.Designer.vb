<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DatabaseBackup
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DatabaseBackup))
        Me.lstBackups = New FocusAwareListView()
        Me.colDescription = New System.Windows.Forms.ColumnHeader()
        Me.colDate = New System.Windows.Forms.ColumnHeader()
        Me.colType = New System.Windows.Forms.ColumnHeader()
        Me.colFile = New System.Windows.Forms.ColumnHeader()
        Me.colResult = New System.Windows.Forms.ColumnHeader()
        Me.mnuHistoryList = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuEditLabel = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuClearBackups = New System.Windows.Forms.ToolStripMenuItem()
        Me.lblLastBackupDate = New System.Windows.Forms.Label()
        Me.lblLastBackupDescr = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.picBackupProgress = New System.Windows.Forms.PictureBox()
        Me.lblBackupProgress = New System.Windows.Forms.Label()
        Me.lblBackupNote = New System.Windows.Forms.Label()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.lnkBackupAdvice = New System.Windows.Forms.LinkLabel()
        Me.pnlApplet = New System.Windows.Forms.Panel()
        Me.framBackups = New QuataRo.Shared.Components.UI.FrameBar()
        Me.FrameBar1 = New QuataRo.Shared.Components.UI.FrameBar()
        Me.cmdCreateBackup = New tsAdmApplets.SplitButton()
        Me.mnuCreateBackup = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuFullBackup = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDiffBackup = New System.Windows.Forms.ToolStripMenuItem()
        Me.txtCellEdit = New System.Windows.Forms.TextBox()
        Me.mnuHistoryList.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picBackupProgress, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlApplet.SuspendLayout()
        Me.mnuCreateBackup.SuspendLayout()
        Me.SuspendLayout()
        '
        'lstBackups
        '
        Me.lstBackups.AllowColumnReorder = True
        resources.ApplyResources(Me.lstBackups, "lstBackups")
        Me.lstBackups.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colDescription, Me.colDate, Me.colType, Me.colFile, Me.colResult})
        Me.lstBackups.ContextMenuStrip = Me.mnuHistoryList
        Me.lstBackups.FullRowSelect = True
        Me.lstBackups.HideSelection = False
        Me.lstBackups.LabelEdit = True
        Me.lstBackups.Name = "lstBackups"
        Me.lstBackups.ShowGroups = False
        Me.lstBackups.ShowItemToolTips = True
        Me.lstBackups.UseCompatibleStateImageBehavior = False
        Me.lstBackups.View = System.Windows.Forms.View.Details
        '
        'colDescription
        '
        Me.colDescription.Tag = "LABEL"
        resources.ApplyResources(Me.colDescription, "colDescription")
        '
        'colDate
        '
        Me.colDate.Tag = "BACKUP_DATE"
        resources.ApplyResources(Me.colDate, "colDate")
        '
        'colType
        '
        Me.colType.Tag = "BACKUP_TYPE"
        resources.ApplyResources(Me.colType, "colType")
        '
        'colFile
        '
        Me.colFile.Tag = "BACKUP_FILE"
        resources.ApplyResources(Me.colFile, "colFile")
        '
        'colResult
        '
        Me.colResult.Tag = "BACKUP_RESULT"
        resources.ApplyResources(Me.colResult, "colResult")
        '
        'mnuHistoryList
        '
        Me.mnuHistoryList.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuEditLabel, Me.mnuClearBackups})
        Me.mnuHistoryList.Name = "mnuHistoryList"
        resources.ApplyResources(Me.mnuHistoryList, "mnuHistoryList")
        '
        'mnuEditLabel
        '
        resources.ApplyResources(Me.mnuEditLabel, "mnuEditLabel")
        Me.mnuEditLabel.Name = "mnuEditLabel"
        '
        'mnuClearBackups
        '
        Me.mnuClearBackups.Name = "mnuClearBackups"
        resources.ApplyResources(Me.mnuClearBackups, "mnuClearBackups")
        '
        'lblLastBackupDate
        '
        resources.ApplyResources(Me.lblLastBackupDate, "lblLastBackupDate")
        Me.lblLastBackupDate.Name = "lblLastBackupDate"
        '
        'lblLastBackupDescr
        '
        resources.ApplyResources(Me.lblLastBackupDescr, "lblLastBackupDescr")
        Me.lblLastBackupDescr.Name = "lblLastBackupDescr"
        '
        'PictureBox1
        '
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        '
        'picBackupProgress
        '
        resources.ApplyResources(Me.picBackupProgress, "picBackupProgress")
        Me.picBackupProgress.Name = "picBackupProgress"
        Me.picBackupProgress.TabStop = False
        '
        'lblBackupProgress
        '
        resources.ApplyResources(Me.lblBackupProgress, "lblBackupProgress")
        Me.lblBackupProgress.Name = "lblBackupProgress"
        '
        'lblBackupNote
        '
        resources.ApplyResources(Me.lblBackupNote, "lblBackupNote")
        Me.lblBackupNote.Name = "lblBackupNote"
        '
        'PictureBox2
        '
        resources.ApplyResources(Me.PictureBox2, "PictureBox2")
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.TabStop = False
        '
        'lnkBackupAdvice
        '
        resources.ApplyResources(Me.lnkBackupAdvice, "lnkBackupAdvice")
        Me.lnkBackupAdvice.AutoEllipsis = True
        Me.lnkBackupAdvice.Name = "lnkBackupAdvice"
        Me.lnkBackupAdvice.TabStop = True
        '
        'pnlApplet
        '
        Me.pnlApplet.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.pnlApplet.Controls.Add(Me.txtCellEdit)
        Me.pnlApplet.Controls.Add(Me.lblBackupNote)
        Me.pnlApplet.Controls.Add(Me.framBackups)
        Me.pnlApplet.Controls.Add(Me.lstBackups)
        Me.pnlApplet.Controls.Add(Me.lnkBackupAdvice)
        Me.pnlApplet.Controls.Add(Me.FrameBar1)
        Me.pnlApplet.Controls.Add(Me.cmdCreateBackup)
        Me.pnlApplet.Controls.Add(Me.PictureBox2)
        Me.pnlApplet.Controls.Add(Me.lblLastBackupDate)
        Me.pnlApplet.Controls.Add(Me.lblBackupProgress)
        Me.pnlApplet.Controls.Add(Me.picBackupProgress)
        Me.pnlApplet.Controls.Add(Me.PictureBox1)
        Me.pnlApplet.Controls.Add(Me.lblLastBackupDescr)
        resources.ApplyResources(Me.pnlApplet, "pnlApplet")
        Me.pnlApplet.Name = "pnlApplet"
        '
        'framBackups
        '
        resources.ApplyResources(Me.framBackups, "framBackups")
        Me.framBackups.MinimumSize = New System.Drawing.Size(0, 26)
        Me.framBackups.Name = "framBackups"
        Me.framBackups.TabStop = False
        '
        'FrameBar1
        '
        resources.ApplyResources(Me.FrameBar1, "FrameBar1")
        Me.FrameBar1.MinimumSize = New System.Drawing.Size(0, 26)
        Me.FrameBar1.Name = "FrameBar1"
        Me.FrameBar1.TabStop = False
        '
        'cmdCreateBackup
        '
        resources.ApplyResources(Me.cmdCreateBackup, "cmdCreateBackup")
        Me.cmdCreateBackup.ContextMenuStrip = Me.mnuCreateBackup
        Me.cmdCreateBackup.Name = "cmdCreateBackup"
        Me.cmdCreateBackup.SplitMenu = Nothing
        Me.cmdCreateBackup.SplitMenuStrip = Me.mnuCreateBackup
        Me.cmdCreateBackup.UseVisualStyleBackColor = False
        '
        'mnuCreateBackup
        '
        Me.mnuCreateBackup.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFullBackup, Me.mnuDiffBackup})
        Me.mnuCreateBackup.Name = "mnuCreateBackup"
        resources.ApplyResources(Me.mnuCreateBackup, "mnuCreateBackup")
        '
        'mnuFullBackup
        '
        resources.ApplyResources(Me.mnuFullBackup, "mnuFullBackup")
        Me.mnuFullBackup.Name = "mnuFullBackup"
        '
        'mnuDiffBackup
        '
        Me.mnuDiffBackup.Name = "mnuDiffBackup"
        resources.ApplyResources(Me.mnuDiffBackup, "mnuDiffBackup")
        '
        'txtCellEdit
        '
        resources.ApplyResources(Me.txtCellEdit, "txtCellEdit")
        Me.txtCellEdit.Name = "txtCellEdit"
        '
        'DatabaseBackup
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlApplet)
        Me.MinimumSize = New System.Drawing.Size(482, 364)
        Me.Name = "cntDatabaseBackup"
        Me.mnuHistoryList.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picBackupProgress, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlApplet.ResumeLayout(False)
        Me.pnlApplet.PerformLayout()
        Me.mnuCreateBackup.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents framBackups As QuataRo.Shared.Components.UI.FrameBar
    Friend WithEvents lstBackups As FocusAwareListView
    Friend WithEvents colDescription As System.Windows.Forms.ColumnHeader
    Friend WithEvents colDate As System.Windows.Forms.ColumnHeader
    Friend WithEvents colType As System.Windows.Forms.ColumnHeader
    Friend WithEvents colFile As System.Windows.Forms.ColumnHeader
    Friend WithEvents colResult As System.Windows.Forms.ColumnHeader
    Friend WithEvents FrameBar1 As QuataRo.Shared.Components.UI.FrameBar
    Friend WithEvents lblLastBackupDate As System.Windows.Forms.Label
    Friend WithEvents lblLastBackupDescr As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents cmdCreateBackup As SplitButton
    Friend WithEvents mnuCreateBackup As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuFullBackup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDiffBackup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents picBackupProgress As System.Windows.Forms.PictureBox
    Friend WithEvents lblBackupProgress As System.Windows.Forms.Label
    Friend WithEvents lblBackupNote As System.Windows.Forms.Label
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents lnkBackupAdvice As System.Windows.Forms.LinkLabel
    Friend WithEvents mnuHistoryList As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuEditLabel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuClearBackups As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pnlApplet As System.Windows.Forms.Panel
    Friend WithEvents txtCellEdit As System.Windows.Forms.TextBox
End Class
