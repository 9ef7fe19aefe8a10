Namespace Obneren.DAL
''' <summary>
''' Коды телефонии
''' </summary>
Public Class TelephoneCode
    ''' <summary>
    ''' Уникальный идентификатор
    ''' </summary>
    Public Property ID As Integer

    ''' <summary>
    ''' код телефонии  (без префикса)
    ''' </summary>
    Public Property Code As String

    ''' <summary>
    ''' наименование
    ''' </summary>
    Public Property Description As String

    ''' <summary>
    ''' идентификатор Зоны
    ''' </summary>
    Public Property ZoneID As Integer

    ''' <summary>
    ''' Категория 
    ''' </summary>
    Public Property CategoryID As Integer

    ''' <summary>
    ''' идентификатор Провайдера 
    ''' </summary>
    Public Property ProviderID As Integer

    ''' <summary>
    ''' идентификатор Родителя
    ''' </summary>
    Public Property ParentID As Integer

    ''' <summary>
    ''' ключ для репликации
    ''' </summary>
    Public Property RowGuid As System.Guid

    ''' <summary>
    ''' Тип вызова
    ''' </summary>
    Public Property CallType As CallTypeEnum?

    ''' <summary>
    ''' Имя Родителя
    ''' </summary>
    Public Property ParentName As String

End Class
End Namespace
