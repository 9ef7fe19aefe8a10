' Edits a Prefix record held in the DataItem binding source. On load it fills the provider list,
' selects the record's provider and turns stored sentinel values into unchecked controls. On OK it
' turns unchecked controls back into those sentinels: NumberLength -1, FromDate 1900-01-01 and
' ToDate 3000-01-01. ConnectionString must be set before the form loads, because the provider
' query opens it.
Imports tsAdmApplets.Obneren.DAL
Public Class frmPrefix
    Public ConnectionString As String
    Private Sub frmPrefix_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim bc As Prefix = DataItem.DataSource
        ' Any failure below, including CInt on non-numeric text, is shown and skips the remaining
        ' steps.
        Try
            Using con As New SqlClient.SqlConnection(ConnectionString)
                con.Open()
                Dim ProviderDA As New ProviderRepository(con)
                Dim Providers As List(Of Provider) = ProviderDA.GetAllProvidersByProcedure()
                ' A placeholder provider with ID 0 goes first so a prefix can have no provider,
                ' and choosing it stores ProviderID 0 on OK.
                Dim Fictive As New Provider
                Fictive.ID = 0
                Fictive.Name = ResourceStrings.GetText171()
                Providers.Insert(0, Fictive)
                Me.cmbProvider.DataSource = Providers
                Me.cmbProvider.DisplayMember = "Name"
                ProviderDA = Nothing
            End Using
            ' Matching is by ID, not by reference, because the list holds freshly loaded objects;
            ' if no ID matches, the selection is left unchanged.
            For Each prv As Provider In cmbProvider.Items
                If prv.ID = bc.ProviderID Then
                    cmbProvider.SelectedItem = prv
                    Exit For
                End If
            Next
            ' Any length of 0 or more counts as set, and -1 is the "none" value written by
            ' cmdOK_Click.
            Me.chkNumberLength.Checked = bc.NumberLength >= 0
            ' Text of 0 or less falls back to the default 7, enabled only while the length is in
            ' use.
            If CInt(Me.txtNumberLength.Text) <= 0 Then
                Me.txtNumberLength.Text = "7"
                Me.txtNumberLength.Enabled = Me.chkNumberLength.Checked
            End If
            Me.dtaFrom.Value = bc.FromDate
            ' A date at or before this bound, or at or after the later one, is open-ended and
            ' shows as today's date with the picker unchecked.
            If bc.FromDate <= New DateTime(1900, 1, 1) Then
                Me.dtaFrom.Value = Date.Now
                Me.dtaFrom.Checked = False
            End If

            Me.dtaTo.Value = bc.ToDate
            If bc.ToDate >= New DateTime(3000, 1, 1) Then
                Me.dtaTo.Value = Date.Now
                Me.dtaTo.Checked = False
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub chkNumberLength_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkNumberLength.CheckedChanged
        ' Unchecking resets the text so that checking again starts from 7.
        If Not Me.chkNumberLength.Checked Then
            Me.txtNumberLength.Text = "7"
        End If
        Me.txtNumberLength.Enabled = Me.chkNumberLength.Checked
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim bc As Prefix = DataItem.DataSource
        ' When checked, NumberLength is not written here and keeps its current value.
        If Not Me.chkNumberLength.Checked Then
            bc.NumberLength = -1
        End If
        ' Checked pickers keep only the date part, dropping the time of day.
        bc.FromDate = If(Not Me.dtaFrom.Checked, New Date(1900, 1, 1), Me.dtaFrom.Value.Date)
        bc.ToDate = If(Not Me.dtaTo.Checked, New Date(3000, 1, 1), Me.dtaTo.Value.Date)
        bc.ProviderID = CType(cmbProvider.SelectedItem, Provider).ID
    End Sub

    Private Sub chkEhld_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkIsMask.CheckedChanged
        lnkEquipmentAdvice.Enabled = chkIsMask.Checked
    End Sub

    ' Accessors the applets use to reach this form's data and controls.
    Friend Function GetDataItemSource() As BindingSource
        Return DataItem
    End Function

    Friend Function GetNameTextBox() As TextBox
        Return txtName
    End Function

    Friend Function GetCodeTextBox() As TextBox
        Return txtCode
    End Function

    Friend Function GetReplaceToTextBox() As TextBox
        Return txtReplaceTo
    End Function

    Friend Function GetProviderComboBox() As ComboBox
        Return cmbProvider
    End Function

    Friend Function GetIsMaskCheckBox() As CheckBox
        Return chkIsMask
    End Function

    Friend Function GetNumberLengthCheckBox() As CheckBox
        Return chkNumberLength
    End Function

    Friend Function GetNumberLengthTextBox() As TextBox
        Return txtNumberLength
    End Function

End Class
