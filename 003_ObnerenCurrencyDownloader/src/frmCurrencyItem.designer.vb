<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCurrencyItem
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim CurrencyCodeLabel As System.Windows.Forms.Label
        Dim EndKeyLabel As System.Windows.Forms.Label
        Dim FactorLabel As System.Windows.Forms.Label
        Dim FloatingPointCharLabel As System.Windows.Forms.Label
        Dim RegExMatchLabel As System.Windows.Forms.Label
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCurrencyItem))
        Dim Startkey1Label As System.Windows.Forms.Label
        Dim Startkey2Label As System.Windows.Forms.Label
        Dim UrlLabel As System.Windows.Forms.Label
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.CurrencyCodeTextBox = New System.Windows.Forms.TextBox()
        Me.CurrencyItemSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.EndKeyTextBox = New System.Windows.Forms.TextBox()
        Me.FactorTextBox = New System.Windows.Forms.TextBox()
        Me.FloatingPointCharTextBox = New System.Windows.Forms.TextBox()
        Me.RegExMatchTextBox = New System.Windows.Forms.TextBox()
        Me.Startkey1TextBox = New System.Windows.Forms.TextBox()
        Me.Startkey2TextBox = New System.Windows.Forms.TextBox()
        Me.UrlTextBox = New System.Windows.Forms.TextBox()
        Me.CurrencySettingsBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        CurrencyCodeLabel = New System.Windows.Forms.Label()
        EndKeyLabel = New System.Windows.Forms.Label()
        FactorLabel = New System.Windows.Forms.Label()
        FloatingPointCharLabel = New System.Windows.Forms.Label()
        RegExMatchLabel = New System.Windows.Forms.Label()
        Startkey1Label = New System.Windows.Forms.Label()
        Startkey2Label = New System.Windows.Forms.Label()
        UrlLabel = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.CurrencyItemSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CurrencySettingsBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CurrencyCodeLabel
        '
        resources.ApplyResources(CurrencyCodeLabel, "CurrencyCodeLabel")
        CurrencyCodeLabel.Name = "CurrencyCodeLabel"
        '
        'EndKeyLabel
        '
        resources.ApplyResources(EndKeyLabel, "EndKeyLabel")
        EndKeyLabel.Name = "EndKeyLabel"
        '
        'FactorLabel
        '
        resources.ApplyResources(FactorLabel, "FactorLabel")
        FactorLabel.Name = "FactorLabel"
        '
        'FloatingPointCharLabel
        '
        resources.ApplyResources(FloatingPointCharLabel, "FloatingPointCharLabel")
        FloatingPointCharLabel.Name = "FloatingPointCharLabel"
        '
        'RegExMatchLabel
        '
        resources.ApplyResources(RegExMatchLabel, "RegExMatchLabel")
        RegExMatchLabel.Name = "RegExMatchLabel"
        '
        'Startkey1Label
        '
        resources.ApplyResources(Startkey1Label, "Startkey1Label")
        Startkey1Label.Name = "Startkey1Label"
        '
        'Startkey2Label
        '
        resources.ApplyResources(Startkey2Label, "Startkey2Label")
        Startkey2Label.Name = "Startkey2Label"
        '
        'UrlLabel
        '
        resources.ApplyResources(UrlLabel, "UrlLabel")
        UrlLabel.Name = "UrlLabel"
        '
        'TableLayoutPanel1
        '
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        '
        'OK_Button
        '
        resources.ApplyResources(Me.OK_Button, "OK_Button")
        Me.OK_Button.Name = "OK_Button"
        '
        'Cancel_Button
        '
        resources.ApplyResources(Me.Cancel_Button, "Cancel_Button")
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Name = "Cancel_Button"
        '
        'CurrencyCodeTextBox
        '
        resources.ApplyResources(Me.CurrencyCodeTextBox, "CurrencyCodeTextBox")
        Me.CurrencyCodeTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.CurrencyItemSource, "CurrencyCode", True))
        Me.CurrencyCodeTextBox.Name = "CurrencyCodeTextBox"
        '
        'CurrencyItemSource
        '
        Me.CurrencyItemSource.DataSource = GetType(Obneren.CurrencyDownloader.CurrencyItem)
        '
        'EndKeyTextBox
        '
        resources.ApplyResources(Me.EndKeyTextBox, "EndKeyTextBox")
        Me.EndKeyTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.CurrencyItemSource, "EndKey", True))
        Me.EndKeyTextBox.Name = "EndKeyTextBox"
        '
        'FactorTextBox
        '
        resources.ApplyResources(Me.FactorTextBox, "FactorTextBox")
        Me.FactorTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.CurrencyItemSource, "Factor", True))
        Me.FactorTextBox.Name = "FactorTextBox"
        '
        'FloatingPointCharTextBox
        '
        resources.ApplyResources(Me.FloatingPointCharTextBox, "FloatingPointCharTextBox")
        Me.FloatingPointCharTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.CurrencyItemSource, "FloatingPointChar", True))
        Me.FloatingPointCharTextBox.Name = "FloatingPointCharTextBox"
        '
        'RegExMatchTextBox
        '
        resources.ApplyResources(Me.RegExMatchTextBox, "RegExMatchTextBox")
        Me.RegExMatchTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.CurrencyItemSource, "RegExMatch", True))
        Me.RegExMatchTextBox.Name = "RegExMatchTextBox"
        '
        'Startkey1TextBox
        '
        resources.ApplyResources(Me.Startkey1TextBox, "Startkey1TextBox")
        Me.Startkey1TextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.CurrencyItemSource, "Startkey1", True))
        Me.Startkey1TextBox.Name = "Startkey1TextBox"
        '
        'Startkey2TextBox
        '
        resources.ApplyResources(Me.Startkey2TextBox, "Startkey2TextBox")
        Me.Startkey2TextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.CurrencyItemSource, "Startkey2", True))
        Me.Startkey2TextBox.Name = "Startkey2TextBox"
        '
        'UrlTextBox
        '
        resources.ApplyResources(Me.UrlTextBox, "UrlTextBox")
        Me.UrlTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.CurrencyItemSource, "Url", True))
        Me.UrlTextBox.Name = "UrlTextBox"
        '
        'CurrencySettingsBindingSource
        '
        Me.CurrencySettingsBindingSource.DataSource = GetType(Obneren.CurrencyDownloader.CurrencySettings)
        '
        'frmCurrencyItem
        '
        Me.AcceptButton = Me.OK_Button
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.Controls.Add(CurrencyCodeLabel)
        Me.Controls.Add(Me.CurrencyCodeTextBox)
        Me.Controls.Add(EndKeyLabel)
        Me.Controls.Add(Me.EndKeyTextBox)
        Me.Controls.Add(FactorLabel)
        Me.Controls.Add(Me.FactorTextBox)
        Me.Controls.Add(FloatingPointCharLabel)
        Me.Controls.Add(Me.FloatingPointCharTextBox)
        Me.Controls.Add(RegExMatchLabel)
        Me.Controls.Add(Me.RegExMatchTextBox)
        Me.Controls.Add(Startkey1Label)
        Me.Controls.Add(Me.Startkey1TextBox)
        Me.Controls.Add(Startkey2Label)
        Me.Controls.Add(Me.Startkey2TextBox)
        Me.Controls.Add(UrlLabel)
        Me.Controls.Add(Me.UrlTextBox)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCurrencyItem"
        Me.ShowInTaskbar = False
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.CurrencyItemSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CurrencySettingsBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents CurrencySettingsBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents CurrencyItemSource As System.Windows.Forms.BindingSource
    Friend WithEvents CurrencyCodeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents EndKeyTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FactorTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FloatingPointCharTextBox As System.Windows.Forms.TextBox
    Friend WithEvents RegExMatchTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Startkey1TextBox As System.Windows.Forms.TextBox
    Friend WithEvents Startkey2TextBox As System.Windows.Forms.TextBox
    Friend WithEvents UrlTextBox As System.Windows.Forms.TextBox

End Class
