Imports System.Data.SqlClient
Imports Microsoft.Win32
Imports tsAdmApplets.Obneren.DAL

Partial Class frmSubscribersImport

    ''' <summary>
    ''' Fills the PBX list and the department tree of the node, and skips the welcome page when the
    ''' user chose so at the last finish (the choice WizardMain_Finish stores).
    ''' </summary>
    Private Sub frmSubscribersImport_Load(ByVal sender As Object, ByVal e As EventArgs)
        lstDepartments.CanExpandGetter = AddressOf DepartmentCanExpand
        lstDepartments.ChildrenGetter = AddressOf GetDepartmentChildren
        Try
            Using con As New SqlConnection(ConnectionStringConverter.AdoToNet(ConnectionString))
                con.Open()
                lstPBX.DataSource = New PbxRepository(con).GetPbxs(NodeID)
                lstDepartments.Roots = New DepartmentRepository(con).GetDepartmentsByNode(New Node(NodeID))
            End Using
        Catch
        End Try
        If cmbFileFormat.SelectedIndex < 0 AndAlso cmbFileFormat.Items.Count > 0 Then cmbFileFormat.SelectedIndex = 0
        Try
            Dim stuf As RegistryKey = Registry.CurrentUser.OpenSubKey(StringResolver.DecodeString(1237667405), False)
            chkSkipPage.Checked = CBool(stuf.GetValue(StringResolver.DecodeString(1237667345), False))
            If chkSkipPage.Checked Then WizardMain.ActivatePage(WizardPageChooseSource)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' The source page may be left only for an existing file.
    ''' </summary>
    Private Sub txtFileName_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        WizardMain.NextEnabled = txtFileName.TextLength > 0 AndAlso IO.File.Exists(txtFileName.Text)
    End Sub

End Class
