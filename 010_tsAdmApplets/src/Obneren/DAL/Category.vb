' Describes a category that can hold child categories and can save or delete itself through stored
' procedures on a connection the caller supplies. Save inserts the category when ID is not
' positive and then calls itself to run the update path.
Namespace Obneren.DAL
	Friend Class Category
		Public Property ID As Integer
		Public Property Name As String
		Public Property Color As Integer
		Public Property Description As String
		Public Property Active As Boolean
		Public Property ParentID As Integer?
		''' <summary>
		''' Starts as an empty list, so children can be added without a null check.
		''' </summary>
		Public Property Categories As List(Of Category) = New List(Of Category)

		Public Sub New()
		End Sub
		Public Sub New(Name As String, Description As String)
			Me.Name = Name
			Me.Description = Description
		End Sub


		''' <summary>
		''' The copy keeps Name, Description, ID and ParentID only. Its Categories list starts
		''' empty, and Color and Active keep their defaults.
		''' </summary>
		Public Function Copy() As Category
			Dim res = New Category(Name, Description)
			res.ID = ID
			res.ParentID = ParentID
			Return res
		End Function

		Public Function Save(cn As SqlClient.SqlConnection) As Integer
			' A positive ID means the row exists, so this branch updates it and returns the
			' affected-row count.
			If ID > 0 Then
				Dim cm = New SqlClient.SqlCommand("tsav_Categories_i", cn) With {.CommandType = CommandType.StoredProcedure}
				With cm
					.Parameters.Add("@RETURN_VALUE", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
					.Parameters.AddWithValue("@ID", ID)
					.Parameters.AddWithValue("@Name", Name)
					.Parameters.AddWithValue("@Description", Description)
					Return .ExecuteNonQuery()
				End With
			Else
				Dim cm = MSSQL.NewCommand(cn, "tsav_Categories_add", True)
				cm.Parameters("@Name").Value = Name
				Try
					' A Nothing ParentID makes the comparison Nothing, which counts as False, so
					' DBNull is sent. Any exception raised while setting @ParentID is ignored.
					If ParentID > 0 Then
						cm.Parameters("@ParentID").Value = ParentID
					Else
						cm.Parameters("@ParentID").Value = DBNull.Value
					End If
				Catch ex As Exception
				End Try
				cm.ExecuteNonQuery()
				' The new identifier is read from the first command parameter.
				ID = cm.Parameters(0).Value

				' ID is now positive, so this call updates the row, which also writes Description.
				' Its result is discarded, and the caller gets the new ID instead.
				Save(cn)
				Return ID
			End If
		End Function
		Public Function Delete(cn As SqlClient.SqlConnection) As Boolean
			If ID > 0 Then
				Dim cm As SqlClient.SqlCommand
				cm = New SqlClient.SqlCommand("tsav_Categories_del", cn) With {.CommandType = CommandType.StoredProcedure}
				With cm
					.Parameters.Add("@RETURN_VALUE", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
					.Parameters.AddWithValue("@ID", ID)
					.ExecuteNonQuery()

					' Reports success only when the procedure returns a positive value. A
					' non-positive ID returns False without touching the database.
					Return CInt(.Parameters(0).Value) > 0
				End With
			End If
			Return False
		End Function
	End Class
End Namespace
