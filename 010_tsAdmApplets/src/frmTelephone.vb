' A dialog for editing the TelephoneCode object held in the DataItem binding source. On load it
' opens one connection and fills the category, zone and call-type combo boxes, with zones filtered
' by ProviderID. It then preselects the code's current zone and category. Later combo changes
' write their selections back to the bound object. cnString and ProviderID must be set before the
' form loads.
Imports System.Data.SqlClient
Imports tsAdmApplets.Obneren.DAL
Public Class frmTelephone
    Public cnString As String
    Public ProviderID As Integer
    Private _ImportMode As Boolean
    ''' <summary>
    ''' One handler serves all three combos, so any change rewrites all three fields. The call type
    ''' is cast directly because the combo is filled with the enum's values.
    ''' </summary>
    Private Sub cmbCallType_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cmbCallType.SelectionChangeCommitted, cmbCategory.SelectionChangeCommitted, cmbZone.SelectionChangeCommitted
        Dim telCode As TelephoneCode = CType(DataItem.DataSource, TelephoneCode)
        telCode.CallType = CType(cmbCallType.SelectedItem, CallTypeEnum)

        ' With no selection the previous ID stays unchanged.
        If cmbCategory.SelectedItem IsNot Nothing Then telCode.CategoryID = CType(cmbCategory.SelectedItem, Category).ID
        If cmbZone.SelectedItem IsNot Nothing Then telCode.ZoneID = CType(cmbZone.SelectedItem, Zone).ID
    End Sub


    Private Sub frmTelephone_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' Both data-access objects share this connection, which closes when the Using block
            ' ends.
            Using conn As New SqlClient.SqlConnection(Me.cnString)
                conn.Open()

                Dim catBus As New CategoryAccess(conn)
                Dim categories As List(Of Category) = catBus.GetAllCategories()

                Me.cmbCategory.DataSource = categories
                Me.cmbCategory.DisplayMember = "Name"

                catBus = Nothing

                Dim zoneBus As New ZoneRepository(conn)
                Dim zones As List(Of Zone) = zoneBus.GetZones(Me.ProviderID)

                Me.cmbZone.DataSource = zones
                Me.cmbZone.DisplayMember = "Name"

                zoneBus = Nothing

                cmbCallType.DataSource = [Enum].GetValues(GetType(CallTypeEnum))

                Dim telCode As TelephoneCode = CType(DataItem.DataSource, TelephoneCode)
                ' This runs after the DataSource assignments, so the items already exist to match
                ' against.
                LateBoundHelpers.SelectComboItem(Me.cmbZone, telCode.ZoneID)
                LateBoundHelpers.SelectComboItem(Me.cmbCategory, telCode.CategoryID)

            End Using
        Catch ex As Exception
            ' A loading failure only shows a message, and the form still opens with whichever
            ' combos were filled.
            MessageBox.Show(ex.Message)
        End Try
    End Sub



    Private Sub txtDescription_TextChanged(sender As Object, e As EventArgs) Handles txtDescription.TextChanged

        ' Clearing the description disables OK; typing one character enables it.
        Me.cmdOK.Enabled = (Me.txtDescription.TextLength > 0)


    End Sub

    ' Accessors the applets use to reach this form's data and controls.
    Friend Function GetDataItem() As BindingSource
        Return DataItem
    End Function

    Friend Function GetCodeTextBox() As TextBox
        Return txtCode
    End Function

    Friend Function GetValidationErrorProvider() As ErrorProvider
        Return ErrorMessage
    End Function

End Class
