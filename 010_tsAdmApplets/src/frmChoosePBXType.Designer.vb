<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<Global.Microsoft.InteropFormTools.InteropFormAttribute()> _
Partial Class frmChoosePBXType
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmChoosePBXType))
        Me.pnlProcessControl = New System.Windows.Forms.TableLayoutPanel
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.lstModules = New BrightIdeasSoftware.ObjectListView
        Me.colFilterName = New BrightIdeasSoftware.OLVColumn
        Me.colSupportedPBXs = New BrightIdeasSoftware.OLVColumn
        Me.colModuleName = New BrightIdeasSoftware.OLVColumn
        Me.txtSearch = New SearchTextBox.SearchTextBox
        Me.pnlProcessControl.SuspendLayout()
        CType(Me.lstModules, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlProcessControl
        '
        resources.ApplyResources(Me.pnlProcessControl, "pnlProcessControl")
        Me.pnlProcessControl.Controls.Add(Me.cmdOK, 0, 0)
        Me.pnlProcessControl.Controls.Add(Me.cmdCancel, 1, 0)
        Me.pnlProcessControl.Name = "pnlProcessControl"
        '
        'cmdOK
        '
        resources.ApplyResources(Me.cmdOK, "cmdOK")
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Name = "cmdOK"
        '
        'cmdCancel
        '
        resources.ApplyResources(Me.cmdCancel, "cmdCancel")
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Name = "cmdCancel"
        '
        'lstModules
        '
        Me.lstModules.AllColumns.Add(Me.colFilterName)
        Me.lstModules.AllColumns.Add(Me.colSupportedPBXs)
        Me.lstModules.AllColumns.Add(Me.colModuleName)
        Me.lstModules.AllowColumnReorder = True
        resources.ApplyResources(Me.lstModules, "lstModules")
        Me.lstModules.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colFilterName, Me.colSupportedPBXs})
        Me.lstModules.FullRowSelect = True
        Me.lstModules.HasCollapsibleGroups = False
        Me.lstModules.HideSelection = False
        Me.lstModules.IncludeHiddenColumnsInDataTransfer = True
        Me.lstModules.MultiSelect = False
        Me.lstModules.Name = "lstModules"
        Me.lstModules.ShowCommandMenuOnRightClick = True
        Me.lstModules.ShowGroups = False
        Me.lstModules.ShowItemCountOnGroups = True
        Me.lstModules.UseCompatibleStateImageBehavior = False
        Me.lstModules.UseExplorerTheme = True
        Me.lstModules.UseFiltering = True
        Me.lstModules.View = System.Windows.Forms.View.Details
        '
        'colFilterName
        '
        Me.colFilterName.AspectName = "FilterName"
        Me.colFilterName.IsEditable = False
        resources.ApplyResources(Me.colFilterName, "colFilterName")
        Me.colFilterName.UseInitialLetterForGroup = True
        '
        'colSupportedPBXs
        '
        Me.colSupportedPBXs.AspectName = "SupportedPBXs"
        Me.colSupportedPBXs.IsEditable = False
        resources.ApplyResources(Me.colSupportedPBXs, "colSupportedPBXs")
        Me.colSupportedPBXs.UseInitialLetterForGroup = True
        '
        'colModuleName
        '
        Me.colModuleName.AspectName = "Name"
        Me.colModuleName.IsEditable = False
        Me.colModuleName.IsVisible = False
        resources.ApplyResources(Me.colModuleName, "colModuleName")
        Me.colModuleName.UseInitialLetterForGroup = True
        '
        'txtSearch
        '
        resources.ApplyResources(Me.txtSearch, "txtSearch")
        Me.txtSearch.ForeColor = System.Drawing.SystemColors.GrayText
        Me.txtSearch.InactiveBackColor = System.Drawing.Color.Empty
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.SelectionLength = 0
        Me.txtSearch.SelectionStart = 0
        '
        'frmChoosePBXType
        '
        Me.AcceptButton = Me.cmdOK
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.Controls.Add(Me.txtSearch)
        Me.Controls.Add(Me.lstModules)
        Me.Controls.Add(Me.pnlProcessControl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmChoosePBXType"
        Me.pnlProcessControl.ResumeLayout(False)
        CType(Me.lstModules, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlProcessControl As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents lstModules As BrightIdeasSoftware.ObjectListView
    Friend WithEvents colFilterName As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colSupportedPBXs As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colModuleName As BrightIdeasSoftware.OLVColumn
    Friend WithEvents txtSearch As SearchTextBox.SearchTextBox
End Class
