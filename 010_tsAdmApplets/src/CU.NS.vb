' Records a plan amount for a user, a date and a pair of DN strings through the ChangeCost stored
' procedure. It reports success from the procedure's return value. The connection passed in must
' already be open, because both parameter discovery and execution run on it.
Imports System.Data.SqlClient
Imports tsTypes = tsAdmApplets.Obneren.DAL

Friend NotInheritable Class PlaneProcedures
    ' Добавляет ПЛАН учет
    Public Shared Function InsertPlane(ByVal db As SqlConnection, ByVal pUserId As Integer, ByVal dateCosted As Date, ByVal sum As Decimal, ByVal devDN As String, ByVal UserDN As String, ByVal DialedNumberID As Integer) As Boolean
        Dim lists As New List(Of tsTypes.Plane)
        Dim cmd As SqlCommand = New SqlCommand("ChangeCost", db)
        cmd.CommandType = CommandType.StoredProcedure
        ' DeriveParameters asks the server for ChangeCost's parameter list, so every name assigned
        ' below must match it exactly or the indexer throws.
        SqlCommandBuilder.DeriveParameters(cmd)
        With cmd
            .Parameters("@userid").Value = pUserId
            .Parameters("@dateplane").Value = dateCosted
            .Parameters("@plane").Value = sum
            .Parameters("@devDN").Value = devDN
            .Parameters("@userDN").Value = UserDN
            .Parameters("@DialedNumberID").Value = DialedNumberID

            .ExecuteNonQuery()
            ' After DeriveParameters, parameter 0 holds the procedure's return value, so a return
            ' of 0 or a negative number yields False.
            Return CInt(.Parameters(0).Value) > 0
        End With
    End Function
End Class
