' Lets the user edit one CurrencyItem in a dialog. The constructor stores the item, and Load binds
' it to CurrencyItemSource. OK copies the text boxes into the item and closes with
' DialogResult.OK, while Cancel closes without writing.
Imports System.Windows.Forms

Public Class frmCurrencyItem

    Private pCurrencyItem As CurrencyItem

    Sub New(ByVal CurrencyItem As CurrencyItem)
        pCurrencyItem = CurrencyItem
        InitializeComponent()
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Each text box's first binding is written into the item explicitly, so every box must
        ' carry a binding. EndEdit then commits the edit before the caller sees OK.
        CType(CurrencyCodeTextBox.DataBindings.Item(0), Binding).WriteValue()
        CType(UrlTextBox.DataBindings.Item(0), Binding).WriteValue()
        CType(Startkey1TextBox.DataBindings.Item(0), Binding).WriteValue()
        CType(Startkey2TextBox.DataBindings.Item(0), Binding).WriteValue()
        CType(RegExMatchTextBox.DataBindings.Item(0), Binding).WriteValue()
        CType(EndKeyTextBox.DataBindings.Item(0), Binding).WriteValue()
        CType(FloatingPointCharTextBox.DataBindings.Item(0), Binding).WriteValue()
        CType(FactorTextBox.DataBindings.Item(0), Binding).WriteValue()

        Me.CurrencyItemSource.EndEdit()

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub Dialog1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' This is set on Load, after InitializeComponent has run, so the designer bindings attach
        ' to the passed item.
        Me.CurrencyItemSource.DataSource = pCurrencyItem

    End Sub
End Class
