' Lets the user pick one provider from an ObjectListView, and the form can be exposed through the
' interop form tools. LoadProviders opens its own connection, reads the list through
' ProviderRepository and can put a placeholder row first. It then selects the first row. OK stays
' enabled only while a row is selected, and clicking it stores that row for GetSelectedProvider.
Imports System.Data.SqlClient
Imports BrightIdeasSoftware
Imports tsAdmApplets.Obneren

<Microsoft.InteropFormTools.InteropForm()>
Friend Class ProviderPickerForm
    Private _selectedProvider As DAL.Provider

    Friend Function GetSelectedProvider() As DAL.Provider
        Return _selectedProvider
    End Function

    Friend Sub SetSelectedProvider(ByVal value As DAL.Provider)
        _selectedProvider = value
    End Sub

    ''' <summary>
    ''' Any exception during loading is shown in a message box. The providers are read
    ''' into a list before the connection closes.
    ''' </summary>
    Public Sub LoadProviders(ByVal connString As String, ByVal EmptyItem As Boolean)
        Using conn = New SqlConnection(connString)
            Try
                conn.Open()

                Dim q As New ProviderRepository(conn)
                Dim providers = q.GetAllProviders()
                If EmptyItem Then
                    ' The placeholder has ID 0, which ProviderRepository.SaveProvider treats as a
                    ' new record and DeleteProvider skips.
                    providers.Insert(0, New DAL.Provider With {.ID = 0, .Name = ResourceStrings.GetText061()})
                End If
                lstProviders.SetObjects(providers)
                If lstProviders.Items.Count > 0 Then
                    lstProviders.SelectedIndex = 0
                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Using
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        ' If nothing is selected, DirectCast of Nothing stores Nothing, and callers must allow for
        ' that.
        SetSelectedProvider(DirectCast(lstProviders.SelectedObject, DAL.Provider))
    End Sub

    Private Sub lstProviders_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lstProviders.SelectionChanged
        cmdOK.Enabled = lstProviders.SelectedObject IsNot Nothing
    End Sub
End Class
