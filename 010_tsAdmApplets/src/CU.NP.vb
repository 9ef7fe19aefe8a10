''' <summary>
''' Fills the single placeholder of a template string returned by StringResolver.DecodeString with
''' the given value.
''' </summary>
Friend NotInheritable Class MessageFormatter
    Public Shared Function FormatMessage(ByVal value As String) As String
        Return String.Format(StringResolver.DecodeString(1237663023), value)
    End Function
End Class
