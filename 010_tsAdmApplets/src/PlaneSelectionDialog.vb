''' <summary>
''' A dialog that lists planes loaded from the database and records the highlighted plane when OK is
''' clicked. Callers read that plane back through GetSelectedPlane. Call LoadPlanes first so the
''' list has contents. The OK button's enabled state follows whether an object is selected.
''' </summary>
<Microsoft.InteropFormTools.InteropForm()> _
Friend NotInheritable Class PlaneSelectionDialog
    Private m_SelectedPlane As tsAdmApplets.Obneren.DAL.Plane
    Friend Function GetSelectedPlane() As tsAdmApplets.Obneren.DAL.Plane
        Return m_SelectedPlane
    End Function
    Friend Sub SetSelectedPlane(ByVal value As tsAdmApplets.Obneren.DAL.Plane)
        m_SelectedPlane = value
    End Sub
    Public Sub LoadPlanes(ByVal strConn As String)
        ' Failure to open or load is shown in a message box; the list keeps its previous
        ' contents.
        Using cn As New SqlClient.SqlConnection(strConn)
            ' The connection is opened and disposed inside this call, so PlaneAccess uses it only
            ' while the planes are fetched.
            Try
                cn.Open()
                Dim mgr As New PlaneAccess(cn)
                lstProviders.SetObjects(mgr.GetAllPlanes())
                mgr = Nothing
                ' Preselects the first plane when any were returned. An empty result leaves
                ' nothing selected.
                If lstProviders.Items.Count > 0 Then lstProviders.SelectedIndex = 0
            Catch ex As Exception
                MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Using
    End Sub
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' If nothing is selected, the cast yields Nothing, and GetSelectedPlane then returns
        ' Nothing.
        SetSelectedPlane(DirectCast(lstProviders.SelectedObject, tsAdmApplets.Obneren.DAL.Plane))
    End Sub
    Private Sub lstProviders_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstProviders.SelectionChanged
        cmdOK.Enabled = Not lstProviders.SelectedObject Is Nothing
    End Sub
End Class
