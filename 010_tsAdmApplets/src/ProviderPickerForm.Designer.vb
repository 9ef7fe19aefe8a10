Imports BrightIdeasSoftware

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProviderPickerForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ProviderPickerForm))
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.lstProviders = New BrightIdeasSoftware.ObjectListView()
        Me.colName = New BrightIdeasSoftware.OLVColumn()
        Me.colDescription = New BrightIdeasSoftware.OLVColumn()
        Me.colID = New BrightIdeasSoftware.OLVColumn()
        CType(Me.lstProviders, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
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
        'lstProviders
        '
        resources.ApplyResources(Me.lstProviders, "lstProviders")
        Me.lstProviders.AllColumns.Add(Me.colName)
        Me.lstProviders.AllColumns.Add(Me.colDescription)
        Me.lstProviders.AllColumns.Add(Me.colID)
        Me.lstProviders.AllowColumnReorder = True
        Me.lstProviders.CellEditActivation = BrightIdeasSoftware.ObjectListView.CellEditActivateMode.F2Only
        Me.lstProviders.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colName, Me.colDescription, Me.colID})
        Me.lstProviders.FullRowSelect = True
        Me.lstProviders.HideSelection = False
        Me.lstProviders.MultiSelect = False
        Me.lstProviders.Name = "lstProviders"
        Me.lstProviders.OverlayText.Text = resources.GetString("lstProviders.OverlayText.Text")
        Me.lstProviders.ShowGroups = False
        Me.lstProviders.UseCompatibleStateImageBehavior = False
        Me.lstProviders.UseFiltering = True
        Me.lstProviders.View = System.Windows.Forms.View.Details
        '
        'colName
        '
        Me.colName.AspectName = "Name"
        resources.ApplyResources(Me.colName, "colName")
        Me.colName.IsEditable = False
        '
        'colDescription
        '
        Me.colDescription.AspectName = "Description"
        Me.colDescription.FillsFreeSpace = True
        resources.ApplyResources(Me.colDescription, "colDescription")
        Me.colDescription.IsEditable = False
        '
        'colID
        '
        Me.colID.AspectName = "ID"
        resources.ApplyResources(Me.colID, "colID")
        Me.colID.IsEditable = False
        '
        'ProviderPickerForm
        '
        Me.AcceptButton = Me.cmdOK
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.Controls.Add(Me.lstProviders)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.lblDescription)
        Me.Controls.Add(Me.cmdCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ProvidersListDlg"
        CType(Me.lstProviders, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents lblDescription As System.Windows.Forms.Label
    Public WithEvents cmdCancel As System.Windows.Forms.Button

    Friend WithEvents lstProviders As ObjectListView
    Friend WithEvents colName As OLVColumn
    Friend WithEvents colDescription As OLVColumn
    Friend WithEvents colID As OLVColumn
End Class
