Namespace Obneren.DAL
''' <summary>
''' Зона
''' </summary>
Friend Class Zone
    ''' <summary>
    ''' Уникальный идентификатор
    ''' </summary>
    Property ID As Integer
    ''' <summary>
    ''' Идентификатор провайдера
    ''' </summary>
    Property ProviderID As Integer
    ''' <summary>
    ''' Наименование зоны
    ''' </summary>
    Property Name As String
    ''' <summary>
    ''' Идентификатор тарифа
    ''' </summary>
    Property TarifID As Integer

    Property TypeID As ZoneType

    ''' <summary>
    ''' Returns Name, so a zone shows by its name, and Nothing while Name is unset.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Me.Name
    End Function
End Class
End Namespace
