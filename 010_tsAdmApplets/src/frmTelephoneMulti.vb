' Builds an editing dialog for one or more telephone codes, where the record being edited is a
' TelephoneCode taken from the DataItem binding. On load it opens a connection from cnString and
' fills the category, zone and call-type combo boxes. It then selects the current record's zone
' and category. Picking a call type writes straight back to that record. The OK button is enabled
' only while a description is entered.
Imports System.Windows.Forms
Imports tsAdmApplets.Obneren.DAL
Imports System.ComponentModel
Imports QuataRo.Shared.Components
Public Class frmTelephoneMulti

    Public cnString As String
    Public ProviderID As Integer
    ''' <summary>
    ''' Read during Load through Items.Count, so the caller must assign it before the form is shown;
    ''' more than one entry adds a placeholder zone.
    ''' </summary>
    Public Items As List(Of Integer)

    Private Sub EnumOnTypeSelect(ByVal sender As Object, ByVal e As EventArgs) Handles cmbCallType.SelectionChangeCommitted
        Dim item As TelephoneCode = CType(DataItem.DataSource, TelephoneCode)
        Try
            ' Choosing the leading placeholder string makes this cast fail, so the empty Catch
            ' leaves CallType unchanged.
            item.CallType = CType(cmbCallType.SelectedItem, CallTypeEnum)
        Catch

        End Try
    End Sub

    Private Sub frmCountry_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        Try

            Using Cn As New SqlClient.SqlConnection(cnString)
                Cn.Open()

                ' ***************************
                ' CATEGORYS
                ' ***************************
                Dim ctgs As List(Of Category)
                Dim CategoryRepository As CategoryAccess = New CategoryAccess(Cn)
                ctgs = CategoryRepository.GetAllCategories()
                ' The ID 0 placeholder at index 0 lets a CategoryID of 0 select it.
                ctgs.Insert(0, New Category With {.ID = 0, .Name = ResourceStrings.GetText171()})
                cmbCategory.DataSource = ctgs
                cmbCategory.DisplayMember = "Name"
                CategoryRepository = Nothing

                ' ***************************
                ' ZONES
                ' ***************************
                Dim zns As List(Of Zone)
                Dim zoneRepository As ZoneRepository = New ZoneRepository(Cn)
                zns = zoneRepository.GetZones(ProviderID)
                ' For example, three items get an ID 0 zone entry, while a single item can only
                ' pick a real provider zone.
                If Items.Count > 1 Then
                    zns.Insert(0, New Zone With {.ID = 0, .Name = ResourceStrings.GetText171()})
                End If

                cmbZone.DataSource = zns
                cmbZone.DisplayMember = "Name"
                zoneRepository = Nothing

                ' ***************************
                ' Statuts
                ' ***************************
                Dim callTypes As System.Array
                callTypes = System.Enum.GetValues(GetType(CallTypeEnum))
                ' The placeholder string comes first, so enum values start at index 1.
                cmbCallType.Items.Add(ResourceStrings.GetText171())
                cmbCallType.Items.AddRange(callTypes)

                Dim item As TelephoneCode = CType(DataItem.DataSource, TelephoneCode)


                ' Runs after all data sources are bound, so the record's IDs can match entries
                ' already in the lists.
                LateBoundHelpers.SelectComboItem(cmbZone, item.ZoneID)
                LateBoundHelpers.SelectComboItem(cmbCategory, item.CategoryID)
            End Using

        Catch ex As Exception
            ' Any load failure is only shown to the user, and the combos stay filled up to the
            ' failing step.
            MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    Private Sub CheckInputValidity(ByVal sender As Object, ByVal e As EventArgs) Handles txtDescription.TextChanged

        cmdOK.Enabled = txtDescription.TextLength > 0

    End Sub
End Class
