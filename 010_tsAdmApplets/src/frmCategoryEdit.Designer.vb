<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCategoryEdit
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCategoryEdit))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.pnlProcessControl = New System.Windows.Forms.TableLayoutPanel()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.DataCategory = New System.Windows.Forms.BindingSource(Me.components)
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.wndPersist = New QuataRo.Shared.Components.UI.PersistWindowState()
        Me.cueBanner = New QuataRo.Shared.Components.UI.CueProvider()
        Me.pnlProcessControl.SuspendLayout()
        CType(Me.DataCategory, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cueBanner, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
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
        Me.cmdOK.Name = "cmdOK"
        '
        'cmdCancel
        '
        resources.ApplyResources(Me.cmdCancel, "cmdCancel")
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Name = "cmdCancel"
        '
        'txtName
        '
        resources.ApplyResources(Me.txtName, "txtName")
        Me.cueBanner.SetCueText(Me.txtName, resources.GetString("txtName.SetBanner.Text"))
        Me.txtName.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.DataCategory, "Name", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.txtName.Name = "txtName"
        '
        'DataCategory
        '
        Me.DataCategory.DataSource = GetType(tsAdmApplets.Obneren.DAL.Category)
        '
        'txtDescription
        '
        resources.ApplyResources(Me.txtDescription, "txtDescription")
        Me.txtDescription.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.DataCategory, "Description", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.txtDescription.Name = "txtDescription"
        '
        'wndPersist
        '
        Me.wndPersist.AllowSaveMinimized = False
        Me.wndPersist.Parent = Me
        Me.wndPersist.RegistryPath = "Addon"
        '
        'frmCategoryEdit
        '
        Me.AcceptButton = Me.cmdOK
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.Controls.Add(Me.txtDescription)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.pnlProcessControl)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCategoryEdit"
        Me.ShowIcon = False
        Me.pnlProcessControl.ResumeLayout(False)
        CType(Me.DataCategory, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cueBanner, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents pnlProcessControl As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents DataCategory As System.Windows.Forms.BindingSource
    Friend WithEvents wndPersist As QuataRo.Shared.Components.UI.PersistWindowState
    Friend WithEvents cueBanner As QuataRo.Shared.Components.UI.CueProvider
End Class
