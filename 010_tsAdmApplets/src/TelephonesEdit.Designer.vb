<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TelephonesEdit
    Inherits System.Windows.Forms.UserControl

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)

        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If

        MyBase.Dispose(disposing)

    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lstCodes = New BrightIdeasSoftware.TreeListView
        Me.colCode = New BrightIdeasSoftware.OLVColumn
        Me.colDescription = New BrightIdeasSoftware.OLVColumn
        Me.colTarif = New BrightIdeasSoftware.OLVColumn
        CType(Me.lstCodes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lstCodes
        '
        Me.lstCodes.AllColumns.Add(Me.colCode)
        Me.lstCodes.AllColumns.Add(Me.colDescription)
        Me.lstCodes.AllColumns.Add(Me.colTarif)
        Me.lstCodes.AllowColumnReorder = True
        Me.lstCodes.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colCode, Me.colDescription, Me.colTarif})
        Me.lstCodes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstCodes.FullRowSelect = True
        Me.lstCodes.HideSelection = False
        Me.lstCodes.Location = New System.Drawing.Point(0, 0)
        Me.lstCodes.Name = "lstCodes1"
        Me.lstCodes.RevealAfterExpand = False
        Me.lstCodes.ShowCommandMenuOnRightClick = True
        Me.lstCodes.ShowGroups = False
        Me.lstCodes.Size = New System.Drawing.Size(442, 361)
        Me.lstCodes.TabIndex = 0
        Me.lstCodes.UseCompatibleStateImageBehavior = False
        Me.lstCodes.UseFiltering = True
        Me.lstCodes.View = System.Windows.Forms.View.Details
        Me.lstCodes.VirtualMode = True
        '
        'colCode
        '
        Me.colCode.AspectName = "Code"
        Me.colCode.IsEditable = False
        Me.colCode.Text = "Code"
        '
        'colDescription
        '
        Me.colDescription.AspectName = "GeographicZone"
        Me.colDescription.FillsFreeSpace = True
        Me.colDescription.IsEditable = False
        Me.colDescription.Text = "GeographicZone"
        '
        'colTarif
        '
        Me.colTarif.AspectName = "TarifName"
        Me.colTarif.IsEditable = False
        Me.colTarif.Text = "No de Tarif"
        '
        'TelephonesEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lstCodes)
        Me.Name = "TelephonesEdit"
        Me.Size = New System.Drawing.Size(442, 361)
        CType(Me.lstCodes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lstCodes As BrightIdeasSoftware.TreeListView
    Friend WithEvents colCode As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colDescription As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colTarif As BrightIdeasSoftware.OLVColumn

End Class
