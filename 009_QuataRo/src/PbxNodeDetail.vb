Partial Friend NotInheritable Class PbxNodeDetail
    Private _Id As Integer
    ''' <summary>
    ''' Not read from the row, so every new instance starts unchecked.
    ''' </summary>
    Private _IsChecked As Boolean
    Private _Name As String
    Private _Location As String
    Private _Reference As String
    Private _Type As String
    Private _Contact As String
    Private _Email As String
    Private _Phone As String
    ''' <summary>
    ''' Columns are read by name, so the query must supply exactly these aliases. ToString turns a
    ''' DBNull into an empty string, but a null or non-numeric ID makes CInt throw.
    ''' </summary>
    Public Sub New(ByVal objDR As SqlClient.SqlDataReader)
        SetId(CInt(objDR("ID")))
        SetName(objDR("Name").ToString)
        SetLocation(objDR("Location").ToString)
        SetType(objDR("Type").ToString)
        SetContact(objDR("Contact").ToString)
        SetReference(objDR("Reference").ToString)
        SetEmail(objDR("Email").ToString)
        SetPhone(objDR("Phone").ToString)
    End Sub
End Class
