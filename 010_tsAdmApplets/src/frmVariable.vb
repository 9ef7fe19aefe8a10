' Dialog enabling its OK button only while the key box holds text.
Imports System.Windows.Forms

Public Class frmVariable

    Private Sub txtValue_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtKey.TextChanged
        cmdOK.Enabled = txtKey.Text.Length > 0
    end sub

End Class
