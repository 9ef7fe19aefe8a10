Partial Public Class frmRate

    ''' <summary>The form's text number id from the resources.</summary>
    Private Shared Function FR(ByVal id As Integer) As String
        Return My.Resources.ResourceManager.GetString("FR" & id.ToString())
    End Function

End Class
