' Holds the data for one Abonent record: names, a primary and a second address, contact, bank and
' tax details, billing amounts, restriction settings, dates and last-edit info. It is a plain
' property bag. Its only behaviour is ToString, which supplies a display name.
Namespace Obneren.DAL
	Friend Class Abonent
		Public Property ID As Integer
		Public Property AbonentID() As Integer?
		Public Property uid As Guid?
		Public Property FirstName As String
		Public Property SecondName As String
		Public Property LastName As String
		Public Property NodeID As Integer
		Public Property DepartmentID As Integer
		Public Property City As String
		Public Property Street As String
		Public Property House As String
		Public Property Flat As String
		Public Property EMail As String
		Public Property Description As String
		Public Property AbonentPlaneID As Integer

		Public Property RestrictStatus As Integer
		Public Property Credit As Decimal
		Public Property Debit As Decimal
		Public Property RestrictType As String
		Public Property AuthCode As String
		Public Property Password As String

		Public Property IsPublic As Boolean
		''' <summary>
		''' Nullable dates let connect, disconnect and contract dates stay unset instead of holding
		''' a default date.
		''' </summary>
		Public Property ConnectDate As Date?
		Public Property DisconnectDate As Date?

		Public Property AbonentType As Integer

		Public Property FullName As String

		Public Property Code As String
		Public Property ZipCode As String
		Public Property PersonalCode As String
		Public Property ContractID As String
		Public Property Information As String
		Public Property PrivilegesInfo As String
		Public Property Area As String
		Public Property ContractDate As Date?

		Public Property Building As String
		Public Property FloorNumber As String

		Public Property City2 As String
		Public Property Street2 As String
		Public Property House2 As String
		Public Property Building2 As String
		Public Property FloorNumber2 As String
		Public Property Flat2 As String
		Public Property ZipCode2 As String
		Public Property Area2 As String

		Public Property BankAccount As String
		Public Property BankMFO As String
		Public Property TaxCode As String

		Public Property DeliveryType As Integer
		Public Property PrivilegesDiscount As Decimal

		Public Property LastEditDate As Date?
		Public Property LastEditUser As String

		''' <summary>
		''' Only Nothing triggers the fallback, so an empty FullName is returned unchanged.
		''' Otherwise it builds "LastName SecondName" and adds the ID only when it is positive. For
		''' example, "A", "B" and ID 7 give "A B (ID:7)", while ID 0 gives "A B".
		''' </summary>
		Public Overrides Function ToString() As String
			If FullName Is Nothing Then
				Return String.Format("{0} {1}{2}", LastName, SecondName, If(ID > 0, " (ID:" & ID & ")", String.Empty))
			End If
			Return FullName
		End Function
	End Class
End Namespace
