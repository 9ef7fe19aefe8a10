''' <summary>
''' Displays a caller-supplied string in a text box: SetText replaces the box's text, and the button
''' closes the form.
''' </summary>
Friend Class frmDneprSetup

    Public Sub SetText(ByVal value As String)
        Me.TextBox1.Text = value
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub
End Class
