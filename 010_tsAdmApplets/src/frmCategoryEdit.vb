''' <summary>
''' Edits a category name in a dialog that closes with an OK result only when the name box holds
''' text, and hands callers the form's DataCategory binding source.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class frmCategoryEdit

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' An empty name leaves the dialog open with no result set, even if the button was enabled
        ' when the form opened.
        If txtName.TextLength = 0 Then
            Exit Sub
        Else
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub


    Private Sub txtName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtName.TextChanged
        ' The OK button stays enabled only while the name box holds text.
        cmdOK.Enabled = CBool(CType(sender, TextBox).TextLength > 0)
    End Sub

    Private Sub frmCategoryEdit_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
    End Sub

    ' Accessors the applets use to reach this form's data and controls.
    Friend Function GetCategoryBindingSource() As BindingSource
        Return DataCategory
    End Function

End Class
