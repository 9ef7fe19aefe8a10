''' <summary>
''' No validation here. OK stays enabled and binding alone converts Amount and Factor.
''' </summary>
Public Class frmTarifStageEdit

    ' Accessors the applets use to reach this form's data and controls.
    Friend Function GetTarifStageBindingSource() As BindingSource
        Return DataItem
    End Function

End Class
