Partial Public Class TelephonesTEdit

    ''' <summary>The host option that holds the connection string.</summary>
    Private NotInheritable Class tsADFolder
        Public Const ConnectionString As String = "ConnectionString"
    End Class

    ''' <summary>The list's own tree button does what the host's tree button does.</summary>
    Private Sub OnGotoTree(ByVal sender As Object, ByVal e As EventArgs)
        eGotoTree()
    End Sub

End Class
