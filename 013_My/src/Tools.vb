Namespace tsDBUpgrade

    ''' <summary>
    ''' The upgrade's messages.
    ''' </summary>
    Public Module Tools
        Public Const msg008 As String = "Connect to the Obneren database to upgrade"
        Public Const msg013 As String = "The database could not be upgraded:" & vbCrLf & "{0}"
        Public Const msg014 As String = "The user {0} is not the owner (dbo) of the database. Connect as the database owner to upgrade it."
    End Module

End Namespace
