''' <summary>
''' No validation here. OK stays enabled and binding alone converts Amount and Factor.
''' </summary>
Public Class frmTarifStageEdit

End Class
