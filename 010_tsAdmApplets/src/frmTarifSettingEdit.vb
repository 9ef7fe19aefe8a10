' Fills the day-type list when the form loads and, when the bound TarifModifier has ID 0, disables
' the from, to and day-type fields; while editing, OK stays enabled only if rate, from and to pass
' numeric checks.
Imports tsAdmApplets.Obneren.DAL

Public Class frmTarifSettingEdit

    Private Sub frmTarifSettingEditLoad(ByVal sender As Object _
                                                 , ByVal e As System.EventArgs) Handles Me.Load
        Try
            Dim lstDayType = New List(Of DateTypeEnum)(CType([Enum].GetValues(GetType(DateTypeEnum)), DateTypeEnum()))
            ' Drops the enum's first value, so the combo box offers every other DateTypeEnum
            ' value.
            lstDayType.RemoveAt(0)

            cmbDayType.DataSource = lstDayType.ToArray()

            ' The cast throws unless DataItem holds a TarifModifier, and the Catch then skips the
            ' rest of the setup.
            Dim CurrTarifSetting As TarifModifier = DataItem.DataSource

            If CurrTarifSetting.ID = 0 Then
                lblFrom.Enabled = False
                lblDayType.Enabled = False
                lblTo.Enabled = False
                txtFrom.Enabled = False
                txtTo.Enabled = False
                cmbDayType.Enabled = False
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Any change to one of the three boxes rechecks all of them, so From and To must each convert
    ''' to an integer below 24.
    ''' </summary>
    Private Sub CheckControls(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRate.TextChanged, txtTo.TextChanged, txtFrom.TextChanged
        Try
            ' CInt rounds, so "23.4" passes. Text it cannot convert throws, and the Catch turns OK
            ' off.
            cmdOK.Enabled = (txtRate.Text.Length > 0 AndAlso IsNumeric(txtRate.Text) AndAlso CInt(txtFrom.Text) < 24 AndAlso CInt(txtTo.Text) < 24)
        Catch
            cmdOK.Enabled = False
        End Try
    End Sub

    ' Accessors the applets use to reach this form's data and controls.
    Friend Function GetTarifModifierBindingSource() As BindingSource
        Return DataItem
    End Function

End Class
