''' <summary>
''' Compile failure exception whose Message holds the short summary while ToString returns only the
''' detailed per-error text.
''' </summary>
Public Class ScriptCompileException
    Inherits Exception

    Private p_DetailMessage As String

    Public Sub New(ByVal Message As String, ByVal DetailedMessage As String)
        MyBase.New(Message)

        p_DetailMessage = DetailedMessage
    End Sub

    Public Overrides Function ToString() As String
        Return p_DetailMessage
    End Function
End Class
