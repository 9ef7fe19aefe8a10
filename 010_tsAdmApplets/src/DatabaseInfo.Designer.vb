<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DatabaseInfo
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DatabaseInfo))
        Me.splitMain = New System.Windows.Forms.SplitContainer()
        Me.lstDatabase = New BrightIdeasSoftware.ObjectListView()
        Me.colOption = New BrightIdeasSoftware.OLVColumn()
        Me.colValue = New BrightIdeasSoftware.OLVColumn()
        Me.imlEmpty = New System.Windows.Forms.ImageList(Me.components)
        Me.lstConnections = New BrightIdeasSoftware.ObjectListView()
        Me.cProcessID = New BrightIdeasSoftware.OLVColumn()
        Me.cUser = New BrightIdeasSoftware.OLVColumn()
        Me.cDatabase = New BrightIdeasSoftware.OLVColumn()
        Me.cStatus = New BrightIdeasSoftware.OLVColumn()
        Me.cTransactions = New BrightIdeasSoftware.OLVColumn()
        Me.cCommand = New BrightIdeasSoftware.OLVColumn()
        Me.cApplication = New BrightIdeasSoftware.OLVColumn()
        Me.cWaitTime = New BrightIdeasSoftware.OLVColumn()
        Me.cCPU = New BrightIdeasSoftware.OLVColumn()
        Me.cIO = New BrightIdeasSoftware.OLVColumn()
        Me.cMemoryUsage = New BrightIdeasSoftware.OLVColumn()
        Me.cLoginTime = New BrightIdeasSoftware.OLVColumn()
        Me.cLastBatch = New BrightIdeasSoftware.OLVColumn()
        Me.cHost = New BrightIdeasSoftware.OLVColumn()
        Me.cNetLib = New BrightIdeasSoftware.OLVColumn()
        Me.cNetAddress = New BrightIdeasSoftware.OLVColumn()
        Me.ContextPopup = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuContextBackup = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuContextRestore = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuContextMove = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuContextRefresh = New System.Windows.Forms.ToolStripMenuItem()
        Me.splitMain.Panel1.SuspendLayout()
        Me.splitMain.Panel2.SuspendLayout()
        Me.splitMain.SuspendLayout()
        CType(Me.lstDatabase, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lstConnections, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextPopup.SuspendLayout()
        Me.SuspendLayout()
        '
        'splitMain
        '
        resources.ApplyResources(Me.splitMain, "splitMain")
        Me.splitMain.Name = "splitMain"
        '
        'splitMain.Panel1
        '
        Me.splitMain.Panel1.Controls.Add(Me.lstDatabase)
        '
        'splitMain.Panel2
        '
        Me.splitMain.Panel2.Controls.Add(Me.lstConnections)
        '
        'lstDatabase
        '
        Me.lstDatabase.AllColumns.Add(Me.colOption)
        Me.lstDatabase.AllColumns.Add(Me.colValue)
        Me.lstDatabase.AllowColumnReorder = True
        Me.lstDatabase.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colOption, Me.colValue})
        resources.ApplyResources(Me.lstDatabase, "lstDatabase")
        Me.lstDatabase.FullRowSelect = True
        Me.lstDatabase.HideSelection = False
        Me.lstDatabase.LargeImageList = Me.imlEmpty
        Me.lstDatabase.Name = "lstDatabase"
        Me.lstDatabase.ShowCommandMenuOnRightClick = True
        Me.lstDatabase.ShowGroups = False
        Me.lstDatabase.SmallImageList = Me.imlEmpty
        Me.lstDatabase.UseCompatibleStateImageBehavior = False
        Me.lstDatabase.UseFiltering = True
        Me.lstDatabase.View = System.Windows.Forms.View.Details
        '
        'colOption
        '
        Me.colOption.AspectName = "Key"
        resources.ApplyResources(Me.colOption, "colOption")
        '
        'colValue
        '
        Me.colValue.AspectName = "Value"
        Me.colValue.FillsFreeSpace = True
        resources.ApplyResources(Me.colValue, "colValue")
        '
        'imlEmpty
        '
        Me.imlEmpty.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        resources.ApplyResources(Me.imlEmpty, "imlEmpty")
        Me.imlEmpty.TransparentColor = System.Drawing.Color.Transparent
        '
        'lstConnections
        '
        Me.lstConnections.AllColumns.Add(Me.cProcessID)
        Me.lstConnections.AllColumns.Add(Me.cUser)
        Me.lstConnections.AllColumns.Add(Me.cDatabase)
        Me.lstConnections.AllColumns.Add(Me.cStatus)
        Me.lstConnections.AllColumns.Add(Me.cTransactions)
        Me.lstConnections.AllColumns.Add(Me.cCommand)
        Me.lstConnections.AllColumns.Add(Me.cApplication)
        Me.lstConnections.AllColumns.Add(Me.cWaitTime)
        Me.lstConnections.AllColumns.Add(Me.cCPU)
        Me.lstConnections.AllColumns.Add(Me.cIO)
        Me.lstConnections.AllColumns.Add(Me.cMemoryUsage)
        Me.lstConnections.AllColumns.Add(Me.cLoginTime)
        Me.lstConnections.AllColumns.Add(Me.cLastBatch)
        Me.lstConnections.AllColumns.Add(Me.cHost)
        Me.lstConnections.AllColumns.Add(Me.cNetLib)
        Me.lstConnections.AllColumns.Add(Me.cNetAddress)
        Me.lstConnections.AllowColumnReorder = True
        Me.lstConnections.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.cProcessID, Me.cUser, Me.cDatabase, Me.cStatus, Me.cTransactions, Me.cCommand, Me.cApplication, Me.cWaitTime, Me.cCPU, Me.cIO, Me.cMemoryUsage, Me.cLoginTime, Me.cLastBatch, Me.cHost, Me.cNetLib, Me.cNetAddress})
        resources.ApplyResources(Me.lstConnections, "lstConnections")
        Me.lstConnections.FullRowSelect = True
        Me.lstConnections.HideSelection = False
        Me.lstConnections.LargeImageList = Me.imlEmpty
        Me.lstConnections.Name = "lstConnections"
        Me.lstConnections.ShowCommandMenuOnRightClick = True
        Me.lstConnections.ShowGroups = False
        Me.lstConnections.SmallImageList = Me.imlEmpty
        Me.lstConnections.UseCompatibleStateImageBehavior = False
        Me.lstConnections.UseFiltering = True
        Me.lstConnections.View = System.Windows.Forms.View.Details
        '
        'cProcessID
        '
        Me.cProcessID.AspectName = "ProcessID"
        Me.cProcessID.AutoCompleteEditor = False
        resources.ApplyResources(Me.cProcessID, "cProcessID")
        '
        'cUser
        '
        Me.cUser.AspectName = "User"
        Me.cUser.IsEditable = False
        resources.ApplyResources(Me.cUser, "cUser")
        Me.cUser.WordWrap = True
        '
        'cDatabase
        '
        Me.cDatabase.AspectName = StringResolver.DecodeString(1237678140)
        Me.cDatabase.IsEditable = False
        resources.ApplyResources(Me.cDatabase, "cDatabase")
        '
        'cStatus
        '
        Me.cStatus.AspectName = StringResolver.DecodeString(1237678109)
        Me.cStatus.IsEditable = False
        resources.ApplyResources(Me.cStatus, "cStatus")
        '
        'cTransactions
        '
        Me.cTransactions.AspectName = StringResolver.DecodeString(1237678586)
        resources.ApplyResources(Me.cTransactions, "cTransactions")
        '
        'cCommand
        '
        Me.cCommand.AspectName = StringResolver.DecodeString(1237678547)
        resources.ApplyResources(Me.cCommand, "cCommand")
        '
        'cApplication
        '
        Me.cApplication.AspectName = StringResolver.DecodeString(1237678526)
        resources.ApplyResources(Me.cApplication, "cApplication")
        '
        'cWaitTime
        '
        Me.cWaitTime.AspectName = StringResolver.DecodeString(1237678481)
        resources.ApplyResources(Me.cWaitTime, "cWaitTime")
        '
        'cCPU
        '
        Me.cCPU.AspectName = StringResolver.DecodeString(1237678450)
        resources.ApplyResources(Me.cCPU, "cCPU")
        '
        'cIO
        '
        Me.cIO.AspectName = StringResolver.DecodeString(1237678437)
        resources.ApplyResources(Me.cIO, "cIO")
        '
        'cMemoryUsage
        '
        Me.cMemoryUsage.AspectName = StringResolver.DecodeString(1237678410)
        resources.ApplyResources(Me.cMemoryUsage, "cMemoryUsage")
        '
        'cLoginTime
        '
        Me.cLoginTime.AspectName = StringResolver.DecodeString(1237678381)
        Me.cLoginTime.IsEditable = False
        resources.ApplyResources(Me.cLoginTime, "cLoginTime")
        '
        'cLastBatch
        '
        Me.cLastBatch.AspectName = StringResolver.DecodeString(1237678348)
        Me.cLastBatch.IsEditable = False
        resources.ApplyResources(Me.cLastBatch, "cLastBatch")
        '
        'cHost
        '
        Me.cHost.AspectName = StringResolver.DecodeString(1237679843)
        resources.ApplyResources(Me.cHost, "cHost")
        '
        'cNetLib
        '
        Me.cNetLib.AspectName = StringResolver.DecodeString(1237679828)
        Me.cNetLib.IsEditable = False
        resources.ApplyResources(Me.cNetLib, "cNetLib")
        '
        'cNetAddress
        '
        Me.cNetAddress.AspectName = StringResolver.DecodeString(1237679793)
        Me.cNetAddress.IsEditable = False
        resources.ApplyResources(Me.cNetAddress, "cNetAddress")
        '
        'ContextPopup
        '
        Me.ContextPopup.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuContextBackup, Me.mnuContextRestore, Me.mnuContextMove, Me.ToolStripSeparator1, Me.mnuContextRefresh})
        Me.ContextPopup.Name = "tsPopup"
        resources.ApplyResources(Me.ContextPopup, "ContextPopup")
        '
        'mnuContextBackup
        '
        Me.mnuContextBackup.Name = "mnuContextBackup"
        resources.ApplyResources(Me.mnuContextBackup, "mnuContextBackup")
        '
        'mnuContextRestore
        '
        Me.mnuContextRestore.Name = "mnuContextRestore"
        resources.ApplyResources(Me.mnuContextRestore, "mnuContextRestore")
        '
        'mnuContextMove
        '
        Me.mnuContextMove.Name = "mnuContextMove"
        resources.ApplyResources(Me.mnuContextMove, "mnuContextMove")
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        '
        'mnuContextRefresh
        '
        Me.mnuContextRefresh.Name = "mnuContextRefresh"
        resources.ApplyResources(Me.mnuContextRefresh, "mnuContextRefresh")
        '
        'DatabaseInfo
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.splitMain)
        Me.Name = "DatabaseInfo"
        Me.splitMain.Panel1.ResumeLayout(False)
        Me.splitMain.Panel2.ResumeLayout(False)
        Me.splitMain.ResumeLayout(False)
        CType(Me.lstDatabase, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lstConnections, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextPopup.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ContextPopup As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents splitMain As System.Windows.Forms.SplitContainer
    Friend WithEvents mnuContextRefresh As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuContextBackup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuContextRestore As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuContextMove As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents lstConnections As BrightIdeasSoftware.ObjectListView
    Friend WithEvents cProcessID As BrightIdeasSoftware.OLVColumn
    Friend WithEvents cUser As BrightIdeasSoftware.OLVColumn
    Friend WithEvents cDatabase As BrightIdeasSoftware.OLVColumn
    Friend WithEvents cStatus As BrightIdeasSoftware.OLVColumn
    Friend WithEvents cTransactions As BrightIdeasSoftware.OLVColumn
    Friend WithEvents cCommand As BrightIdeasSoftware.OLVColumn
    Friend WithEvents cApplication As BrightIdeasSoftware.OLVColumn
    Friend WithEvents cWaitTime As BrightIdeasSoftware.OLVColumn
    Friend WithEvents cCPU As BrightIdeasSoftware.OLVColumn
    Friend WithEvents cIO As BrightIdeasSoftware.OLVColumn
    Friend WithEvents cMemoryUsage As BrightIdeasSoftware.OLVColumn
    Friend WithEvents cLoginTime As BrightIdeasSoftware.OLVColumn
    Friend WithEvents cLastBatch As BrightIdeasSoftware.OLVColumn
    Friend WithEvents cHost As BrightIdeasSoftware.OLVColumn
    Friend WithEvents cNetLib As BrightIdeasSoftware.OLVColumn
    Friend WithEvents cNetAddress As BrightIdeasSoftware.OLVColumn
    Friend WithEvents imlEmpty As System.Windows.Forms.ImageList
    Friend WithEvents lstDatabase As BrightIdeasSoftware.ObjectListView
    Friend WithEvents colOption As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colValue As BrightIdeasSoftware.OLVColumn
End Class
