Partial Public Class NodesEdit

    ''' <summary>
    ''' A changed limit marks the settings as edited, as the accounts list does.
    ''' </summary>
    Private Sub cmbLimiting_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        bOnRefreshing = True
    End Sub

End Class
