' The host tree key of the notifications page and the markers its editing uses.
Partial Public Class NotificationsEdit

    ''' <summary>Marks the password box as typed into since the settings were shown.</summary>
    Private Const gcDirtyPassword As String = "DIRTY"

    ''' <summary>The line break as the mail settings file keeps it in the message template (006 reads it so).</summary>
    Private Const gcMessageTemplate As String = vbLf

    ''' <summary>The tree item this page shows.</summary>
    Private Function CurrentModulID() As String
        Return "NOTIFICATIONS"
    End Function

End Class
