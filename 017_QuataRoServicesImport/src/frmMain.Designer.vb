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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.tsToolbar = New System.Windows.Forms.ToolStrip()
        Me.tsbAddFiles = New System.Windows.Forms.ToolStripButton()
        Me.tsbExcludeFile = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbStart = New System.Windows.Forms.ToolStripButton()
        Me.tsbSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.tsComboScript = New System.Windows.Forms.ToolStripComboBox()
        Me.tsbEditProfile = New System.Windows.Forms.ToolStripButton()
        Me.tsSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbClose = New System.Windows.Forms.ToolStripButton()
        Me.lnkAddFiles = New System.Windows.Forms.LinkLabel()
        Me.tsStatus = New System.Windows.Forms.StatusStrip()
        Me.tsLabelStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tsLabelFilesCount = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tsProgress = New System.Windows.Forms.ToolStripProgressBar()
        Me.tsmAdd = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmRemove = New System.Windows.Forms.ToolStripMenuItem()
        Me.lstFiles = New BrightIdeasSoftware.ObjectListView()
        Me.colFileName = New BrightIdeasSoftware.OLVColumn()
        Me.colFileType = New BrightIdeasSoftware.OLVColumn()
        Me.colFileSize = New BrightIdeasSoftware.OLVColumn()
        Me.colLastModified = New BrightIdeasSoftware.OLVColumn()
        Me.tsToolbar.SuspendLayout()
        Me.tsStatus.SuspendLayout()
        CType(Me.lstFiles, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tsToolbar
        '
        resources.ApplyResources(Me.tsToolbar, "tsToolbar")
        Me.tsToolbar.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.tsToolbar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbAddFiles, Me.tsbExcludeFile, Me.ToolStripSeparator1, Me.tsbStart, Me.tsbSeparator1, Me.ToolStripLabel1, Me.tsComboScript, Me.tsbEditProfile, Me.tsSeparator2, Me.tsbClose})
        Me.tsToolbar.Name = "tsToolbar"
        '
        'tsbAddFiles
        '
        resources.ApplyResources(Me.tsbAddFiles, "tsbAddFiles")
        Me.tsbAddFiles.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbAddFiles.Name = "tsbAddFiles"
        '
        'tsbExcludeFile
        '
        resources.ApplyResources(Me.tsbExcludeFile, "tsbExcludeFile")
        Me.tsbExcludeFile.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbExcludeFile.Name = "tsbExcludeFile"
        '
        'ToolStripSeparator1
        '
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        '
        'tsbStart
        '
        resources.ApplyResources(Me.tsbStart, "tsbStart")
        Me.tsbStart.Name = "tsbStart"
        '
        'tsbSeparator1
        '
        resources.ApplyResources(Me.tsbSeparator1, "tsbSeparator1")
        Me.tsbSeparator1.Name = "tsbSeparator1"
        '
        'ToolStripLabel1
        '
        resources.ApplyResources(Me.ToolStripLabel1, "ToolStripLabel1")
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        '
        'tsComboScript
        '
        resources.ApplyResources(Me.tsComboScript, "tsComboScript")
        Me.tsComboScript.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.tsComboScript.Name = "tsComboScript"
        '
        'tsbEditProfile
        '
        resources.ApplyResources(Me.tsbEditProfile, "tsbEditProfile")
        Me.tsbEditProfile.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbEditProfile.Name = "tsbEditProfile"
        '
        'tsSeparator2
        '
        resources.ApplyResources(Me.tsSeparator2, "tsSeparator2")
        Me.tsSeparator2.Name = "tsSeparator2"
        '
        'tsbClose
        '
        resources.ApplyResources(Me.tsbClose, "tsbClose")
        Me.tsbClose.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbClose.Name = "tsbClose"
        '
        'lnkAddFiles
        '
        resources.ApplyResources(Me.lnkAddFiles, "lnkAddFiles")
        Me.lnkAddFiles.AllowDrop = True
        Me.lnkAddFiles.BackColor = System.Drawing.Color.White
        Me.lnkAddFiles.Name = "lnkAddFiles"
        Me.lnkAddFiles.TabStop = True
        '
        'tsStatus
        '
        resources.ApplyResources(Me.tsStatus, "tsStatus")
        Me.tsStatus.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsLabelStatus, Me.tsLabelFilesCount, Me.tsProgress})
        Me.tsStatus.Name = "tsStatus"
        '
        'tsLabelStatus
        '
        resources.ApplyResources(Me.tsLabelStatus, "tsLabelStatus")
        Me.tsLabelStatus.Name = "tsLabelStatus"
        Me.tsLabelStatus.Spring = True
        '
        'tsLabelFilesCount
        '
        resources.ApplyResources(Me.tsLabelFilesCount, "tsLabelFilesCount")
        Me.tsLabelFilesCount.Name = "tsLabelFilesCount"
        '
        'tsProgress
        '
        resources.ApplyResources(Me.tsProgress, "tsProgress")
        Me.tsProgress.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tsProgress.Name = "tsProgress"
        Me.tsProgress.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        '
        'tsmAdd
        '
        resources.ApplyResources(Me.tsmAdd, "tsmAdd")
        Me.tsmAdd.Name = "tsmAdd"
        '
        'tsmRemove
        '
        resources.ApplyResources(Me.tsmRemove, "tsmRemove")
        Me.tsmRemove.Name = "tsmRemove"
        '
        'lstFiles
        '
        resources.ApplyResources(Me.lstFiles, "lstFiles")
        Me.lstFiles.AllColumns.Add(Me.colFileName)
        Me.lstFiles.AllColumns.Add(Me.colFileType)
        Me.lstFiles.AllColumns.Add(Me.colFileSize)
        Me.lstFiles.AllColumns.Add(Me.colLastModified)
        Me.lstFiles.AllowDrop = True
        Me.lstFiles.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colFileName, Me.colFileType, Me.colFileSize, Me.colLastModified})
        Me.lstFiles.FullRowSelect = True
        Me.lstFiles.Name = "lstFiles"
        Me.lstFiles.OverlayText.Text = resources.GetString("resource.Text")
        Me.lstFiles.RenderNonEditableCheckboxesAsDisabled = True
        Me.lstFiles.ShowCommandMenuOnRightClick = True
        Me.lstFiles.ShowGroups = False
        Me.lstFiles.UseCompatibleStateImageBehavior = False
        Me.lstFiles.UseExplorerTheme = True
        Me.lstFiles.View = System.Windows.Forms.View.Details
        '
        'colFileName
        '
        Me.colFileName.AspectName = "FileName"
        resources.ApplyResources(Me.colFileName, "colFileName")
        '
        'colFileType
        '
        Me.colFileType.AspectName = "FileType"
        resources.ApplyResources(Me.colFileType, "colFileType")
        '
        'colFileSize
        '
        Me.colFileSize.AspectName = "FileSize"
        resources.ApplyResources(Me.colFileSize, "colFileSize")
        '
        'colLastModified
        '
        Me.colLastModified.AspectName = "FileDateTime"
        resources.ApplyResources(Me.colLastModified, "colLastModified")
        '
        'frmMain
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.lnkAddFiles)
        Me.Controls.Add(Me.tsStatus)
        Me.Controls.Add(Me.lstFiles)
        Me.Controls.Add(Me.tsToolbar)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMain"
        Me.tsToolbar.ResumeLayout(False)
        Me.tsToolbar.PerformLayout()
        Me.tsStatus.ResumeLayout(False)
        Me.tsStatus.PerformLayout()
        CType(Me.lstFiles, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tsToolbar As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbAddFiles As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbExcludeFile As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsComboScript As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tsbEditProfile As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbClose As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbStart As System.Windows.Forms.ToolStripButton
    Friend WithEvents lnkAddFiles As System.Windows.Forms.LinkLabel
    Friend WithEvents tsStatus As System.Windows.Forms.StatusStrip
    Friend WithEvents tsLabelStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tsProgress As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents tsLabelFilesCount As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents treeContext As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents tsmAdd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmRemove As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lstFiles As BrightIdeasSoftware.ObjectListView
    Friend WithEvents colFileName As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colFileType As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colFileSize As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colLastModified As BrightIdeasSoftware.OLVColumn
End Class
