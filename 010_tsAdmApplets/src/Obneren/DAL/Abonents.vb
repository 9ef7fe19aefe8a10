Imports QuataRo.Controls.Tree
Imports System.Data.SqlClient
Imports QuataRo.Dialogs.Obneren
Imports System.Net.NetworkInformation

Namespace Obneren.DAL

#Region "Abonents"

    ''' <summary>
    ''' A phone number of one abonent on one PBX; the date and time fields bound when it is valid.
    ''' </summary>
    Friend Class DN
        Inherits IdentityBox

        '''<summary>
        '''ID абонента 
        '''</summary>
        Public Property AbonentID() As Integer

        '''<summary>
        ''' DN
        '''</summary>
        Public Property DirectoryNumber() As String

        '''<summary>
        '''true, если это первичный номер телефона
        '''</summary>
        Public Property IsPrimary() As Boolean

        '''<summary>
        ''' Описание
        '''</summary>
        Public Property Description() As String

        '''<summary>
        '''с какой даты действителен 
        '''</summary>
        Public Property FromDate() As DateTime

        '''<summary>
        '''по какую дату действителен 
        '''</summary>
        Public Property ToDate() As DateTime

        '''<summary>
        '''с какго времени действителен 
        '''</summary>
        Public Property FromTime() As DateTime

        '''<summary>
        '''по какое время действителен
        '''</summary>
        Public Property ToTime() As DateTime

        '''<summary>
        '''ID абонентного тарифа
        '''</summary>
        Public Property AbonentPlaneID() As Integer

        '''<summary>
        '''id АТС, к которой подключен номер
        '''</summary>
        Public Property PBXID() As Integer

    End Class


    ''' <summary>
    ''' A number range on one PBX, held both as Int64 bounds and as strings. Int64 fits numbers
    ''' longer than Int32 allows, such as eleven-digit numbers.
    ''' </summary>
    <Serializable()> _
    Public Class DNRange
        '''<summary>
        ''' ID записи 
        '''</summary>
        Public Property ID() As Integer

        '''<summary>
        ''' ID АТС
        '''</summary>
        Public Property PBXID() As Integer

        '''<summary>
        ''' Начало диапазона
        '''</summary>
        Public Property FromDN() As Int64

        '''<summary>
        ''' Конец диапазона
        '''</summary>
        Public Property ToDN() As Int64

        '''<summary>
        ''' Начало диапазона
        '''</summary>
        Public Property FromStr() As String

        '''<summary>
        ''' Конец диапазона
        '''</summary>
        Public Property ToStr() As String

        '''<summary>
        ''' Тип номера
        '''</summary>
        Public Property Type() As Integer

        '''<summary>
        ''' Имя
        '''</summary>
        Public Property Name() As String

        ''' <summary>
        ''' The range is shown by its Name, so an unnamed range returns Nothing.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Name
        End Function

    End Class

#End Region

End Namespace
