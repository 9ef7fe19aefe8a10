Imports System.Windows.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOperatorList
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOperatorList))
        Me.lstProviders = New BrightIdeasSoftware.ObjectListView
        Me.colName = New BrightIdeasSoftware.OLVColumn
        Me.colCountry = New BrightIdeasSoftware.OLVColumn
        Me.colLanguage = New BrightIdeasSoftware.OLVColumn
        Me.colUpdateDate = New BrightIdeasSoftware.OLVColumn
        Me.cmdOK = New System.Windows.Forms.Button
        Me.lblDescription = New System.Windows.Forms.Label
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.txtSearch = New SearchTextBox.SearchTextBox
        CType(Me.lstProviders, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lstProviders
        '
        Me.lstProviders.AllColumns.Add(Me.colName)
        Me.lstProviders.AllColumns.Add(Me.colCountry)
        Me.lstProviders.AllColumns.Add(Me.colLanguage)
        Me.lstProviders.AllColumns.Add(Me.colUpdateDate)
        Me.lstProviders.AllowColumnReorder = True
        resources.ApplyResources(Me.lstProviders, "lstProviders")
        Me.lstProviders.CellEditActivation = BrightIdeasSoftware.ObjectListView.CellEditActivateMode.F2Only
        Me.lstProviders.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colName, Me.colCountry, Me.colLanguage, Me.colUpdateDate})
        Me.lstProviders.FullRowSelect = True
        Me.lstProviders.HideSelection = False
        Me.lstProviders.MultiSelect = False
        Me.lstProviders.Name = "lstProviders"
        Me.lstProviders.ShowCommandMenuOnRightClick = True
        Me.lstProviders.ShowGroups = False
        Me.lstProviders.UseCompatibleStateImageBehavior = False
        Me.lstProviders.UseExplorerTheme = True
        Me.lstProviders.UseFiltering = True
        Me.lstProviders.UseOverlays = False
        Me.lstProviders.View = System.Windows.Forms.View.Details
        '
        'colName
        '
        Me.colName.AspectName = "Name"
        resources.ApplyResources(Me.colName, "colName")
        '
        'colCountry
        '
        Me.colCountry.AspectName = "Country"
        resources.ApplyResources(Me.colCountry, "colCountry")
        '
        'colLanguage
        '
        Me.colLanguage.AspectName = "Language"
        resources.ApplyResources(Me.colLanguage, "colLanguage")
        '
        'colUpdateDate
        '
        Me.colUpdateDate.AspectName = "UpdateDate"
        Me.colUpdateDate.AspectToStringFormat = "{0:yyyy-MM-dd}"
        resources.ApplyResources(Me.colUpdateDate, "colUpdateDate")
        '
        'cmdOK
        '
        resources.ApplyResources(Me.cmdOK, "cmdOK")
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Name = "cmdOK"
        '
        'lblDescription
        '
        resources.ApplyResources(Me.lblDescription, "lblDescription")
        Me.lblDescription.BackColor = System.Drawing.SystemColors.Control
        Me.lblDescription.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDescription.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDescription.Name = "lblDescription"
        '
        'cmdCancel
        '
        resources.ApplyResources(Me.cmdCancel, "cmdCancel")
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Name = "cmdCancel"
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
        'frmOperatorList
        '
        Me.AcceptButton = Me.cmdOK
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.Controls.Add(Me.txtSearch)
        Me.Controls.Add(Me.lstProviders)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.lblDescription)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOperatorList"
        CType(Me.lstProviders, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lstProviders As BrightIdeasSoftware.ObjectListView
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents lblDescription As System.Windows.Forms.Label
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents colName As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colLanguage As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colUpdateDate As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colCountry As BrightIdeasSoftware.OLVColumn
    Friend WithEvents txtSearch As SearchTextBox.SearchTextBox
End Class
