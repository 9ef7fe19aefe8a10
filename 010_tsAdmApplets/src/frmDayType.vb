''' <summary>
''' Edits the DateModifier bound through DataItem: loading shows its date on the calendar, clicking
''' OK writes the selection back, and OK stays disabled until a type and a name are given.
''' </summary>
Public Class frmDayType

    Sub New()

        ' Этот вызов является обязательным для конструктора форм Windows Forms.
        InitializeComponent()

        ' Index 0 is a blank entry, so SelectedIndex > 0 below means a real type was picked.
        Me.cmbType.Items.AddRange(New Object() {String.Empty, _
                                                cResStr.sDAY_WORK, _
                                                cResStr.sDAY_WEEKEND, _
                                                cResStr.sDAY_WORK_SAT_SUN, _
                                                cResStr.sDAY_HYBRID})


    End Sub

    Private Sub dtaDate_DateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        With DirectCast(Me.DataItem.DataSource, Obneren.DAL.DateModifier)
            ' Runs on the OK click; only the selection's start day is stored.
            .DayDate = Me.dtaDate.SelectionRange.Start
        End With

    End Sub

    Private Sub frmDayType_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        With DirectCast(Me.DataItem.DataSource, Obneren.DAL.DateModifier)

            ' Yearly dates are shifted by the difference between the current year and their own,
            ' keeping month and day.
            Me.dtaDate.SetDate(If(.EveryYear, .DayDate.AddYears(-.DayDate.Year + Date.Now.Year), .DayDate))

        End With

    End Sub

    Private Sub cmbType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbType.SelectedIndexChanged, txtName.TextChanged
        ' Both controls share this handler, so either edit rechecks the rule.
        Me.cmdOK.Enabled = Me.cmbType.SelectedIndex > 0 AndAlso Me.txtName.TextLength > 0
    End Sub

    ' Accessors the applets use to reach this form's data and controls.
    Friend Function GetDataItemSource() As BindingSource
        Return DataItem
    End Function

End Class
