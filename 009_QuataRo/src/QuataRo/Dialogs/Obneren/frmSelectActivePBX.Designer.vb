Namespace QuataRo.Dialogs.Obneren
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmSelectActivePBX
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents Label1 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSelectActivePBX))
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.LayoutTable = New System.Windows.Forms.TableLayoutPanel
        Me.lstEquipment = New BrightIdeasSoftware.TreeListView
        Me.cName = New BrightIdeasSoftware.OLVColumn
        Me.colEquipmentType = New BrightIdeasSoftware.OLVColumn
        Me.cAddress = New BrightIdeasSoftware.OLVColumn
        Me.cID = New BrightIdeasSoftware.OLVColumn
        Me.imlIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.txtSearch = New SearchTextBox.SearchTextBox
        Me.LayoutTable.SuspendLayout()
        CType(Me.lstEquipment, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        resources.ApplyResources(Me.cmdOK, "cmdOK")
        Me.cmdOK.Name = "cmdOK"
        '
        'cmdCancel
        '
        resources.ApplyResources(Me.cmdCancel, "cmdCancel")
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Name = "cmdCancel"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Name = "Label1"
        '
        'LayoutTable
        '
        resources.ApplyResources(Me.LayoutTable, "LayoutTable")
        Me.LayoutTable.Controls.Add(Me.lstEquipment, 0, 0)
        Me.LayoutTable.Name = "LayoutTable"
        Me.LayoutTable.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.LayoutTable.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 0.0!))
        '
        'lstEquipment
        '
        Me.lstEquipment.AllColumns.Add(Me.cName)
        Me.lstEquipment.AllColumns.Add(Me.colEquipmentType)
        Me.lstEquipment.AllColumns.Add(Me.cAddress)
        Me.lstEquipment.AllColumns.Add(Me.cID)
        Me.lstEquipment.AllowColumnReorder = True
        Me.lstEquipment.CheckBoxes = True
        Me.lstEquipment.CheckedAspectName = ""
        Me.lstEquipment.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.cName, Me.colEquipmentType, Me.cAddress, Me.cID})
        resources.ApplyResources(Me.lstEquipment, "lstEquipment")
        Me.lstEquipment.FullRowSelect = True
        Me.lstEquipment.HideSelection = False
        Me.lstEquipment.IncludeHiddenColumnsInDataTransfer = True
        Me.lstEquipment.MultiSelect = False
        Me.lstEquipment.Name = "lstEquipment"
        Me.lstEquipment.OwnerDraw = True
        Me.lstEquipment.ShowCommandMenuOnRightClick = True
        Me.lstEquipment.ShowGroups = False
        Me.lstEquipment.ShowImagesOnSubItems = True
        Me.lstEquipment.SmallImageList = Me.imlIcons
        Me.lstEquipment.UseCompatibleStateImageBehavior = False
        Me.lstEquipment.UseExplorerTheme = True
        Me.lstEquipment.UseFiltering = True
        Me.lstEquipment.UseOverlays = False
        Me.lstEquipment.View = System.Windows.Forms.View.Details
        Me.lstEquipment.VirtualMode = True
        '
        'cName
        '
        Me.cName.AspectName = "Name"
        Me.cName.AutoCompleteEditor = False
        Me.cName.FillsFreeSpace = True
        resources.ApplyResources(Me.cName, "cName")
        Me.cName.UseInitialLetterForGroup = True
        '
        'colEquipmentType
        '
        Me.colEquipmentType.AspectName = "Type"
        resources.ApplyResources(Me.colEquipmentType, "colEquipmentType")
        '
        'cAddress
        '
        Me.cAddress.AspectName = "Address"
        resources.ApplyResources(Me.cAddress, "cAddress")
        '
        'cID
        '
        Me.cID.AspectName = "ID"
        resources.ApplyResources(Me.cID, "cID")
        '
        'imlIcons
        '
        Me.imlIcons.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        resources.ApplyResources(Me.imlIcons, "imlIcons")
        Me.imlIcons.TransparentColor = System.Drawing.Color.Transparent
        '
        'txtSearch
        '
        resources.ApplyResources(Me.txtSearch, "txtSearch")
        Me.txtSearch.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.txtSearch.ForeColor = System.Drawing.SystemColors.GrayText
        Me.txtSearch.InactiveBackColor = System.Drawing.SystemColors.InactiveBorder
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.SelectionLength = 0
        Me.txtSearch.SelectionStart = 0
        '
        'frmSelectActivePBX
        '
        Me.AcceptButton = Me.cmdOK
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.Controls.Add(Me.txtSearch)
        Me.Controls.Add(Me.LayoutTable)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.Label1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSelectActivePBX"
        Me.LayoutTable.ResumeLayout(False)
        CType(Me.lstEquipment, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents LayoutTable As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cName As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colEquipmentType As BrightIdeasSoftware.OLVColumn
    Friend WithEvents cAddress As BrightIdeasSoftware.OLVColumn
    Friend WithEvents cID As BrightIdeasSoftware.OLVColumn
    Friend WithEvents imlIcons As System.Windows.Forms.ImageList
    Public WithEvents lstEquipment As BrightIdeasSoftware.TreeListView
    Friend WithEvents txtSearch As SearchTextBox.SearchTextBox
End Class
End Namespace
