Imports System.Data.SqlClient

Namespace Obneren.DAL
''' <summary>
''' Тарифная настройка провайдера. Тесно связана с планом тарификации.
''' </summary>
Friend Class TarifSetting
    ''' <summary>
    ''' Reads the current row, so Read must have returned True first. A column named in ColName but
    ''' missing from the result set throws IndexOutOfRangeException. A DBNull in a column mapped to
    ''' a non-nullable property fails the conversion.
    ''' </summary>
    Sub New(ByVal rs As SqlDataReader)
        With rs
            Me.ID = .Item(ColName.ID)
            Me.TarifID = .Item(ColName.TarifID)
            Me.PlaneID = .Item(ColName.PlaneID)
            Me.RecDate = .Item(ColName.RecDate)
            Me.CurrencyID = .Item(ColName.CurrencyID)
            Me.Tarif = .Item(ColName.Tarif)
            Me.RoundTo = .Item(ColName.RoundTo)
            Me.FreeSeconds = .Item(ColName.FreeSeconds)
            Me.SubstractSeconds = .Item(ColName.SubstractSeconds)
            Me.RoundCostTo = .Item(ColName.RoundCostTo)
            Me.ConnectionCostBefore = .Item(ColName.ConnectionCostBefore)
            Me.ConnectionCostAfter = .Item(ColName.ConnectionCostAfter)
            Me.ConnectionCostBound = .Item(ColName.ConnectionCostBound)
            Me.RoundDurationDown = .Item(ColName.RoundDurationDown)
            Me.RoundCostDown = .Item(ColName.RoundCostDown)
            Me.RoundFirstMinute = .Item(ColName.RoundFirstMinute)
            Me.NoAccounts = .Item(ColName.NoAccounts)
            Me.AccountsDescription = .Item(ColName.AccountsDescription)
            Me.AccountsDNs = .Item(ColName.AccountsDNs)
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
    ''' Тарифный план
    ''' </summary>
    Property PlaneID As Integer
    ''' <summary>
    ''' Дата вступления настройки в силу
    ''' </summary>
    Property RecDate As Date?
    ''' <summary>
    ''' Валюта
    ''' </summary>
    Property CurrencyID As Integer
    ''' <summary>
    ''' Собственно тариф
    ''' </summary>
    Property Tarif As Decimal
    ''' <summary>
    ''' Коэффициент для расчета продолжительности. Например, округление до 20 секунд.
    ''' </summary>
    Property RoundTo As Short
    ''' <summary>
    ''' Количество бесплатных секунд.
    ''' </summary>
    Property FreeSeconds As Long
    ''' <summary>
    ''' Количество секунд, на которое списывается звонок
    ''' </summary>
    Property SubstractSeconds As Long
    ''' <summary>
    ''' Округление стоимости до десятков, сотен, тысяч и т.д. рублей. Значение - степень числа 10.
    ''' </summary>
    Property RoundCostTo As Byte
    ''' <summary>
    ''' Стоимость подключения перед началом длительности
    ''' </summary>
    Property ConnectionCostBefore As Decimal
    ''' <summary>
    ''' Стоимость подключения после окончания длительности
    ''' </summary>
    Property ConnectionCostAfter As Decimal
    ''' <summary>
    ''' Стоимость подключения включ. первую и последнюю минуту
    ''' </summary>
    Property ConnectionCostBound As Decimal
    ''' <summary>
    ''' Округлять длительность только вниз
    ''' </summary>
    Property RoundDurationDown As Boolean
    ''' <summary>
    ''' Округлять стоимость только вниз
    ''' </summary>
    Property RoundCostDown As Boolean
    ''' <summary>
    ''' Округлять начальную минуту вверх (присутствует в первом ступени)
    ''' </summary>
    Property RoundFirstMinute As Boolean
    ''' <summary>
    ''' Не использовать лицевой счет в тарификации
    ''' </summary>
    Property NoAccounts As Boolean
    ''' <summary>
    ''' Описание аккаунтов (Для нескольких лиц. счетов при отключении опции "NoAccounts"). До 255 символов.
    ''' </summary>
    Property AccountsDescription As String
    ''' <summary>
    ''' Использовать базу выделенных номеров в тарификации
    ''' </summary>
    Property AccountsDNs As Boolean

    'Дополнительные свойства

    ''' <summary>
    ''' Использовать аккаунты в тарификации
    ''' </summary>
    Property UseAccounts As Boolean
        Get
            ' UseAccounts has no storage of its own; it is the inverse of NoAccounts, so setting
            ' one always changes the other.
            Return Not Me.NoAccounts
        End Get
        Set(ByVal value As Boolean)
            Me.NoAccounts = Not value
        End Set
    End Property

    ''' <summary>
    ''' Абсолютное значение стоимости подключения перед длительностью
    ''' </summary>
    Property ConnectionCostBeforeAbs As Decimal
        Get
            Return Math.Abs(Me.ConnectionCostBefore)
        End Get
        Set(ByVal Value As Decimal)
            ' The sign of the stored cost is kept and only the magnitude is replaced: a cost of -5
            ' set to 3 becomes -3. A zero cost counts as positive, and a negative Value flips the
            ' stored sign.
            Me.ConnectionCostBefore = If(Me.ConnectionCostBefore < 0, -1, 1) * Value
        End Set
    End Property

    ''' <summary>
    ''' Абсолютное значение стоимости подключения после длительности
    ''' </summary>
    Property ConnectionCostAfterAbs As Decimal
        Get
            Return Math.Abs(Me.ConnectionCostAfter)
        End Get
        Set(ByVal Value As Decimal)
            Me.ConnectionCostAfter = If(Me.ConnectionCostAfter < 0, -1, 1) * Value
        End Set
    End Property

    ''' <summary>
    ''' Абсолютное значение стоимости подключения графы "включает"
    ''' </summary>
    Property ConnectionCostBoundAbs As Decimal
        Get
            Return Math.Abs(Me.ConnectionCostBound)
        End Get
        Set(ByVal Value As Decimal)
            Me.ConnectionCostBound = If(Me.ConnectionCostBound < 0, -1, 1) * Value
        End Set
    End Property

    ''' <summary>
    ''' Индекс знака фикс. стоимости подключения "до"
    ''' </summary>
    Property ConnectionCostBeforeIdx As Byte
        Get
            ' Returns 1 for a negative cost and 0 otherwise, so a zero cost always reports 0.
            Return If(Me.ConnectionCostBefore < 0, 1, 0)
        End Get
        Set(ByVal Value As Byte)
            ' Any nonzero Value makes the cost negative: 5 with Value 1 becomes -5. A zero cost
            ' stays zero, so a sign chosen before the amount is lost. Set the Abs property before
            ' the Idx property.
            Me.ConnectionCostBefore = Math.Abs(Me.ConnectionCostBefore) * If(Value = 0, 1, -1)
        End Set
    End Property

    ''' <summary>
    ''' Индекс знака фикс. стоимости подключения "после"
    ''' </summary>
    Property ConnectionCostAfterIdx As Byte
        Get
            Return If(Me.ConnectionCostAfter < 0, 1, 0)
        End Get
        Set(ByVal Value As Byte)
            Me.ConnectionCostAfter = Math.Abs(Me.ConnectionCostAfter) * If(Value = 0, 1, -1)
        End Set
    End Property

    ''' <summary>
    ''' Индекс знака фикс. стоимость подключения "включ."
    ''' </summary>
    Property ConnectionCostBoundIdx As Byte
        Get
            Return If(Me.ConnectionCostBound < 0, 1, 0)
        End Get
        Set(ByVal Value As Byte)
            Me.ConnectionCostBound = Math.Abs(Me.ConnectionCostBound) * If(Value = 0, 1, -1)
        End Set
    End Property

    ''' <summary>
    ''' A setting with no RecDate returns an empty string, because Nullable.ToString gives an empty
    ''' string when there is no value.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Me.RecDate.ToString()
    End Function

    ''' <summary>
    ''' Builds the lookup key from tariff, plan and date. RecDate is a plain Date here, so a setting
    ''' whose RecDate is Nothing has to be handled by the caller before calling.
    ''' </summary>
    Public Shared Function GetKey(ByVal TarifID As Integer, ByVal PlaneID As Integer, ByVal RecDate As Date) As String
        Return String.Format(cKey, TarifID, PlaneID, RecDate.ToString(cDateFormatDB))
    End Function

End Class
End Namespace
