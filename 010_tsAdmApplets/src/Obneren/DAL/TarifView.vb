Namespace Obneren.DAL
''' <summary>
''' Тариф
''' </summary>
Friend Class TarifView
    ''' <summary>
    ''' Идентификатор тарифа
    ''' </summary>
    Property ID As Integer
    ''' <summary>
    ''' Идентификатор провайдера
    ''' </summary>
    Property ProviderID As Integer?
    ''' <summary>
    ''' Наименование тарифа
    ''' </summary>
    Property Name As String
    ''' <summary>
    ''' Значение тарифа
    ''' </summary>
    Property Tarif As Decimal?
    ''' <summary>
    ''' Валюта
    ''' </summary>
    Property CurrencyID As Integer?
    ''' <summary>
    ''' Дата
    ''' </summary>
    Property RecDate As Date?
    ''' <summary>
    ''' Коэффициент для расчета продолжительности. Например, округление до 20 секунд.
    ''' </summary>
    Property RoundTo As Integer?
    ''' <summary>
    ''' Количество бесплатных секунд.
    ''' </summary>
    Property FreeSeconds As Integer?
    ''' <summary>
    ''' Количество секунд, на которое списывается звонок
    ''' </summary>
    Property SubstractSeconds As Integer?
    ''' <summary>
    ''' Округление стоимости до десятков, сотен, тысяч и т.д. рублей. Значение - степень числа 10.
    ''' </summary>
    Property RoundCostTo As Integer?
    ''' <summary>
    ''' Округлять продолжительность вниз
    ''' </summary>
    Property RoundDurationDown As Boolean?
    ''' <summary>
    ''' Идентификатор тарифного плана
    ''' </summary>
    Property PlaneID As Integer?

    Public Overrides Function ToString() As String
        Return Me.Name
    End Function

    ''' <summary>
    ''' Narrowing because only ProviderID, ID and Name are copied. The tariff value, currency, date,
    ''' rounding and plan fields are dropped in the conversion.
    ''' </summary>
    Public Shared Narrowing Operator CType(ByVal tv As TarifView) As Tarif
        Dim _tarif As New Tarif
        With _tarif
            .ProviderID = tv.ProviderID
            .ID = tv.ID
            .Name = tv.Name
        End With
        Return _tarif
    End Operator
End Class
End Namespace
