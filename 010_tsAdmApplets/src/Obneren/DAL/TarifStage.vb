Imports System.Data.SqlClient

Namespace Obneren.DAL
''' <summary>
''' Ступень тарифа
''' </summary>
Friend Class TarifStage
    ''' <summary>
    ''' Reads the current row; the reader must already be positioned on a row. A DBNull in any of
    ''' these four columns fails the conversion.
    ''' </summary>
    Sub New(ByVal rs As SqlDataReader)
        With rs
            Me.ID = .Item(ColName.ID)
            Me.TarifID = .Item(ColName.TarifID)
            Me.MaxAmount = .Item(ColName.MaxAmount)
            Me.ScaleFactor = .Item(ColName.ScaleFactor)
        End With
    End Sub

    ''' <summary>
    ''' Идентификатор настройки
    ''' </summary>
    Property ID As Integer
    ''' <summary>
    ''' Идентификатор тарифа
    ''' </summary>
    Property TarifID As Integer
    ''' <summary>
    ''' Максимальная количество секунд на ступень
    ''' </summary>
    Property MaxAmount As Long
    ''' <summary>
    ''' Коэффициент стоимости
    ''' </summary>
    Property ScaleFactor As Double
End Class
End Namespace
