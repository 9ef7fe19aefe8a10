<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ObserversLastCalls
    Inherits System.Windows.Forms.UserControl

    'Control overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents tmrRefreshProfile As System.Windows.Forms.Timer
    Friend WithEvents WarningBanner As MessageBanner
    Friend WithEvents lstLastCalls As BrightIdeasSoftware.ObjectListView
    Friend WithEvents colID As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colDateTime As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colNumberA As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colNumberB As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colDuration As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colCost As BrightIdeasSoftware.OLVColumn
    Friend WithEvents picLoading As System.Windows.Forms.PictureBox
    Friend WithEvents colFromAbonent As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colToAbonent As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colFromPlace As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colToPlace As BrightIdeasSoftware.OLVColumn
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ObserversLastCalls))
        Me.tmrRefreshProfile = New System.Windows.Forms.Timer(Me.components)
        Me.lstLastCalls = New BrightIdeasSoftware.ObjectListView
        Me.colDateTime = New BrightIdeasSoftware.OLVColumn
        Me.colNumberA = New BrightIdeasSoftware.OLVColumn
        Me.colNumberB = New BrightIdeasSoftware.OLVColumn
        Me.colDuration = New BrightIdeasSoftware.OLVColumn
        Me.colCost = New BrightIdeasSoftware.OLVColumn
        Me.colFromAbonent = New BrightIdeasSoftware.OLVColumn
        Me.colToAbonent = New BrightIdeasSoftware.OLVColumn
        Me.colFromPlace = New BrightIdeasSoftware.OLVColumn
        Me.colToPlace = New BrightIdeasSoftware.OLVColumn
        Me.colID = New BrightIdeasSoftware.OLVColumn
        Me.picLoading = New System.Windows.Forms.PictureBox
        Me.WarningBanner = New MessageBanner
        CType(Me.lstLastCalls, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLoading, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tmrRefreshProfile
        '
        Me.tmrRefreshProfile.Interval = 5000
        '
        'lstLastCalls
        '
        Me.lstLastCalls.AllColumns.Add(Me.colDateTime)
        Me.lstLastCalls.AllColumns.Add(Me.colNumberA)
        Me.lstLastCalls.AllColumns.Add(Me.colNumberB)
        Me.lstLastCalls.AllColumns.Add(Me.colDuration)
        Me.lstLastCalls.AllColumns.Add(Me.colCost)
        Me.lstLastCalls.AllColumns.Add(Me.colFromAbonent)
        Me.lstLastCalls.AllColumns.Add(Me.colToAbonent)
        Me.lstLastCalls.AllColumns.Add(Me.colFromPlace)
        Me.lstLastCalls.AllColumns.Add(Me.colToPlace)
        Me.lstLastCalls.AllColumns.Add(Me.colID)
        Me.lstLastCalls.AllowColumnReorder = True
        Me.lstLastCalls.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colDateTime, Me.colNumberA, Me.colNumberB, Me.colDuration, Me.colCost, Me.colFromAbonent, Me.colToPlace, Me.colID})
        resources.ApplyResources(Me.lstLastCalls, "lstLastCalls")
        Me.lstLastCalls.FullRowSelect = True
        Me.lstLastCalls.HideSelection = False
        Me.lstLastCalls.Name = "lstLastCalls"
        Me.lstLastCalls.ShowCommandMenuOnRightClick = True
        Me.lstLastCalls.ShowGroups = False
        Me.lstLastCalls.TintSortColumn = True
        Me.lstLastCalls.UseCompatibleStateImageBehavior = False
        Me.lstLastCalls.UseExplorerTheme = True
        Me.lstLastCalls.UseFiltering = True
        Me.lstLastCalls.View = System.Windows.Forms.View.Details
        '
        'colDateTime
        '
        Me.colDateTime.AspectName = "CallDateTime"
        resources.ApplyResources(Me.colDateTime, "colDateTime")
        '
        'colNumberA
        '
        Me.colNumberA.AspectName = "NumberA"
        resources.ApplyResources(Me.colNumberA, "colNumberA")
        '
        'colNumberB
        '
        Me.colNumberB.AspectName = "NumberB"
        resources.ApplyResources(Me.colNumberB, "colNumberB")
        '
        'colDuration
        '
        Me.colDuration.AspectName = "CallDuration"
        resources.ApplyResources(Me.colDuration, "colDuration")
        '
        'colCost
        '
        Me.colCost.AspectName = "Cost"
        resources.ApplyResources(Me.colCost, "colCost")
        '
        'colFromAbonent
        '
        Me.colFromAbonent.AspectName = "FromAbonent"
        resources.ApplyResources(Me.colFromAbonent, "colFromAbonent")
        '
        'colToAbonent
        '
        Me.colToAbonent.AspectName = "ToAbonent"
        Me.colToAbonent.IsVisible = False
        resources.ApplyResources(Me.colToAbonent, "colToAbonent")
        '
        'colFromPlace
        '
        Me.colFromPlace.AspectName = "FromTelephone"
        resources.ApplyResources(Me.colFromPlace, "colFromPlace")
        Me.colFromPlace.IsVisible = False
        '
        'colToPlace
        '
        Me.colToPlace.AspectName = "ToTelephone"
        resources.ApplyResources(Me.colToPlace, "colToPlace")
        '
        'colID
        '
        Me.colID.AspectName = "ID"
        resources.ApplyResources(Me.colID, "colID")
        '
        'picLoading
        '
        resources.ApplyResources(Me.picLoading, "picLoading")
        Me.picLoading.BackColor = System.Drawing.Color.Transparent
        Me.picLoading.Image = ImageResources.GetBitmap02()
        Me.picLoading.Name = "picLoading"
        Me.picLoading.TabStop = False
        '
        'WarningBanner
        '
        Me.WarningBanner.BackColor = System.Drawing.Color.LemonChiffon
        resources.ApplyResources(Me.WarningBanner, "WarningBanner")
        Me.WarningBanner.Image = CType(resources.GetObject("WarningBanner.Image"), System.Drawing.Image)
        Me.WarningBanner.Message = Global.tsAdmApplets.My.Resources.Resources.FINISH
        Me.WarningBanner.Name = "WarningBanner"
        '
        'ObserversLastCalls
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.Controls.Add(Me.picLoading)
        Me.Controls.Add(Me.lstLastCalls)
        Me.Controls.Add(Me.WarningBanner)
        Me.Name = "ObserversLastCalls"
        CType(Me.lstLastCalls, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLoading, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
