' Provides a settings dialog for the currency download list and proxy options. On load the form
' binds SettingsSource to the shared Settings object and fills lstItems, with each row's Tag
' holding its CurrencyItem. Add, edit and delete change Settings.Elements and the list together,
' so the two stay in step. Changes live in Settings in memory until Save or Save As writes them
' out through Settings.ToFile.
Imports Obneren.CurrencyDownloader.Office2007Renderer

Public Class frmConfig

    Private Sub frmConfig_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Assigning ToolStripManager.Renderer affects tool strips across the whole application,
        ' not just this form.
        ToolStripManager.Renderer = New Office2007Renderer.Office2007Renderer
        SettingsSource.DataSource = Settings
        ShowItems()
    End Sub

    Private Sub ToolStripButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub


    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.ButtonClick, SaveToolStripMenuItem.Click
        Settings.ToFile()
        Me.Close()
    End Sub

    Private Sub FlowPanel_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs)
    End Sub


    Private Sub lstItems_ChangeUICues(ByVal sender As Object, ByVal e As System.Windows.Forms.UICuesEventArgs) Handles lstItems.ChangeUICues

    End Sub

    ''' <summary>
    ''' Appends one row per element without clearing first, so it is only correct on an empty list,
    ''' as at load.
    ''' </summary>
    Public Sub ShowItems()
        For Each elm As CurrencyItem In Settings.Elements
            Dim s() As String = {elm.CurrencyCode, elm.Url}
            ' The CurrencyItem is kept in Tag so edit and delete can reach the settings object
            ' behind a row.
            Me.lstItems.Items.Add(New ListViewItem(s, elm.CurrencyCode)).Tag = elm
        Next
        ' Column 1 holds the URL, so it is sized to the longest URL.
        lstItems.Columns(1).AutoResize(ColumnHeaderAutoResizeStyle.ColumnContent)
    End Sub

    Private Sub lstItems_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstItems.DoubleClick, mnuEdit.Click
        ' Only the first selected row is edited, and nothing happens when no row is selected.
        If lstItems.SelectedItems.Count > 0 Then
            Dim itm As CurrencyItem = CType(lstItems.SelectedItems(0).Tag, CurrencyItem)
            Dim frm As New frmCurrencyItem(itm)
            If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim s() As String = {itm.Url}
                lstItems.SelectedItems(0).SubItems.Clear()
                lstItems.SelectedItems(0).Text = itm.CurrencyCode
                lstItems.SelectedItems(0).SubItems.AddRange(s)
            End If
            ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here.
            frm.Dispose()
        End If
    End Sub

    Private Sub mnuAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAdd.Click
        Dim itm As New CurrencyItem
        itm.CurrencyCode = "NEW"
        Dim frm As New frmCurrencyItem(itm)
        ' The new item joins Settings.Elements only when the dialog returns OK, so a cancelled add
        ' leaves the settings unchanged.
        If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
            Settings.Elements.Add(itm)
            Dim s() As String = {itm.CurrencyCode, itm.Url}
            Dim lvi As ListViewItem = Me.lstItems.Items.Add(New ListViewItem(s, itm.CurrencyCode))
            lvi.Tag = itm
            lvi.Selected = True
            lvi = Nothing
        End If
        frm.Dispose()
    End Sub

    Private Sub mnuDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDelete.Click
        If lstItems.SelectedItems.Count > 0 Then
            If MsgBox(My.Resources.Downloader.DeleteItemQuestion, MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Settings.Elements.Remove(CType(lstItems.SelectedItems(0).Tag, CurrencyItem))
                lstItems.SelectedItems(0).Remove()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The three proxy fields are enabled or disabled together with the checkbox.
    ''' </summary>
    Private Sub chkUseProxy_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseProxy.CheckedChanged
        txtProxyLogin.Enabled = CType(sender, CheckBox).Checked
        txtProxyPassword.Enabled = txtProxyLogin.Enabled
        txtProxyName.Enabled = txtProxyLogin.Enabled
    End Sub

    Private Sub SaveAsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAsToolStripMenuItem.Click
        Dim sd As New SaveFileDialog
        sd.FileName = ConfigFileName
        sd.OverwritePrompt = True
        sd.DefaultExt = "xml"
        sd.AddExtension = True
        sd.Filter = "XML(*.xml)|*.xml"
        If sd.ShowDialog = Windows.Forms.DialogResult.OK Then
            Settings.ToFile(sd.FileName)
            ' The form closes only after a successful save, so cancelling the file dialog keeps
            ' the form open.
            Me.Close()
        End If
    End Sub

End Class
