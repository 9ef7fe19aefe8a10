Partial Public Class frmDayType

    ''' <summary>
    ''' The day types the list offers, in the order of DateModifier.DayType 1 to 4.
    ''' </summary>
    Private NotInheritable Class cResStr
        Public Const sDAY_WORK As String = "Working day"
        Public Const sDAY_WEEKEND As String = "Day off"
        Public Const sDAY_WORK_SAT_SUN As String = "Working Saturday or Sunday"
        Public Const sDAY_HYBRID As String = "Shortened working day"
    End Class

End Class
