' Plain record of an IP network: the address and mask as text, the range bounds IPFrom and IPTo as
' Int64, and category, zone and provider IDs with a description.
Imports QuataRo.Controls.Tree
Imports System.Net
Imports System.Data.SqlClient

Namespace Obneren.DAL

    Public Class IPNetwork
        Public Property ID As Integer

        Public Property Network As String

        Public Property Mask As String

        Public Property IPFrom As Int64

        Public Property IPTo As Int64

        Public Property CategoryID As Integer

        Public Property ZoneID As Integer

        Public Property ProviderID As Integer

        Public Property Description As String


    End Class


End Namespace
