''' <summary>
''' Keeps the note link and OK button in step with the entered rate, refreshing both whenever the
''' rate or target currency text changes.
''' </summary>
Public Class frmRate

#Region "Private methods"

    Friend Sub UpdateRateNote()

        ' FR(34030) supplies the format; placeholders 0, 1 and 2 receive source currency, target
        ' currency and rate text.
        Me.lnkNote.Text = String.Format(FR(34030), Me.txtCurrency.Text, Me.txtToCurrency.Text, Me.txtRate.Text)

    End Sub

    Private Sub txtRate_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRate.TextChanged, txtToCurrency.TextChanged
        Me.UpdateRateNote()

        ' "1.25" enables OK; "abc" disables it.
        Me.cmdOK.Enabled = (Me.txtRate.TextLength > 0) AndAlso IsNumeric(Me.txtRate.Text)
    End Sub

#End Region

#Region "Public methods"

    Private Sub dtaRateDate_DateChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

#End Region

#Region "Event handlers"

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click

    End Sub

#End Region


End Class
