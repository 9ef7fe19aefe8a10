Imports System.Data.SqlClient
Imports tsAdmApplets.DataReaderExtensions

' The entities' constructors from a data reader: each reads the current row's columns named like its
' properties; a null column leaves the property at its empty value. The parameterless constructors
' are the ones the forms use to build a new entity.

Namespace Obneren.DAL

    Partial Friend Class Category
        Public Sub New(ByVal reader As SqlDataReader)
            ID = DataReader.GetInt32(reader, "ID")
            Name = DataReader.GetString(reader, "Name")
            Color = DataReader.GetInt32(reader, "Color")
            Description = DataReader.GetString(reader, "Description")
            Active = DataReader.GetNullableBoolean(reader, "Active").GetValueOrDefault()
            ParentID = DataReader.GetNullableInt32(reader, "ParentID")
        End Sub
    End Class

    Partial Friend Class CurrencyName
        Public Sub New()
        End Sub

        Public Sub New(ByVal reader As SqlDataReader)
            ID = DataReader.GetInt32(reader, "ID")
            Name = DataReader.GetString(reader, "Name")
            Code = DataReader.GetString(reader, "Code")
            Description = If(DataReader.GetString(reader, "Description"), String.Empty)
            CurrentRate = DataReader.GetNullableDecimal(reader, "CurrentRate")
        End Sub
    End Class

    Partial Friend Class CurrencyRate
        Public Sub New()
        End Sub

        Public Sub New(ByVal reader As SqlDataReader)
            ID = DataReader.GetInt32(reader, "ID")
            CurrencyID = DataReader.GetInt32(reader, "CurrencyID")
            ToCurrencyID = DataReader.GetInt32(reader, "ToCurrencyID")
            RateDate = DataReader.GetNullableDate(reader, "RateDate").GetValueOrDefault()
            RateValue = DataReader.GetNullableDecimal(reader, "RateValue").GetValueOrDefault()
            ToCurrencyName = DataReader.GetString(reader, "ToCurrencyName")
            CurrencyName = DataReader.GetString(reader, "CurrencyName")
        End Sub
    End Class

    Partial Friend Class Node
        Public Sub New()
        End Sub

        Public Sub New(ByVal id As Integer)
            Me.ID = id
        End Sub

        Public Sub New(ByVal reader As SqlDataReader)
            ID = DataReader.GetInt32(reader, "ID")
            Name = DataReader.GetString(reader, "Name")
            Description = DataReader.GetString(reader, "Description")
            EquipmentCount = DataReader.GetInt32(reader, "EquipmentCount")
        End Sub
    End Class

    Partial Friend Class Provider
        Public Sub New()
        End Sub

        Public Sub New(ByVal reader As SqlDataReader)
            ID = DataReader.GetInt32(reader, "ID")
            Name = DataReader.GetString(reader, "Name")
            Description = DataReader.GetString(reader, "Description")
        End Sub
    End Class

    Partial Friend Class Route
        Public Sub New()
        End Sub

        Public Sub New(ByVal reader As SqlDataReader)
            ID = DataReader.GetInt32(reader, "ID")
            PBXID = DataReader.GetInt32(reader, "PBXID")
            Name = DataReader.GetString(reader, "Name")
            RouteNumber = DataReader.GetInt32(reader, "RouteNumber")
            Trunk = DataReader.GetInt32(reader, "Trunk")
            Gateway = DataReader.GetString(reader, "Gateway")
            AccessCode = DataReader.GetString(reader, "AccessCode")
            ProviderID = DataReader.GetInt32(reader, "ProviderID")
            ProviderID2 = DataReader.GetInt32(reader, "ProviderID2")
            AbonentID = DataReader.GetInt32(reader, "AbonentID")
            HardwareID = DataReader.GetString(reader, "HardwareID")
            CreditType = DataReader.GetInt32(reader, "CreditType")
            Credit = DataReader.GetNullableDecimal(reader, "Credit").GetValueOrDefault()
            Debit = DataReader.GetNullableDecimal(reader, "Debit").GetValueOrDefault()
            LastRestrictDate = DataReader.GetNullableDate(reader, "LastRestrictDate")
            RestrictStatus = DataReader.GetInt32(reader, "RestrictStatus")
            IsRemoteCabinet = DataReader.GetNullableBoolean(reader, "IsRemoteCabinet").GetValueOrDefault()
            RemoteCode = DataReader.GetString(reader, "RemoteCode")
        End Sub
    End Class

    Partial Public Class TelephoneCode
        Public Sub New()
        End Sub

        Public Sub New(ByVal reader As SqlDataReader)
            ID = DataReader.GetInt32(reader, "ID")
            Code = DataReader.GetString(reader, "Code")
            Description = DataReader.GetString(reader, "Description")
            ZoneID = DataReader.GetInt32(reader, "ZoneID")
            CategoryID = DataReader.GetInt32(reader, "CategoryID")
            ProviderID = DataReader.GetInt32(reader, "ProviderID")
            ParentID = DataReader.GetInt32(reader, "ParentID")
            If Not IsDBNull(reader("RowGuid")) Then RowGuid = CType(reader("RowGuid"), Guid)
            Dim callType As Integer? = DataReader.GetNullableInt32(reader, "CallType")
            If callType.HasValue Then Me.CallType = CType(callType.Value, CallTypeEnum)
            ParentName = DataReader.GetString(reader, "ParentName")
        End Sub
    End Class

    Partial Friend Class DN
        Public Sub New()
        End Sub

        Public Sub New(ByVal reader As SqlDataReader)
            MyBase.New(reader)
            If reader Is Nothing Then Return
            AbonentID = DataReader.GetInt32(reader, "AbonentID")
            DirectoryNumber = DataReader.GetString(reader, "DirectoryNumber")
            IsPrimary = DataReader.GetNullableBoolean(reader, "IsPrimary").GetValueOrDefault()
            Description = DataReader.GetString(reader, "Description")
            FromDate = DataReader.GetNullableDate(reader, "FromDate").GetValueOrDefault()
            ToDate = DataReader.GetNullableDate(reader, "ToDate").GetValueOrDefault()
            FromTime = DataReader.GetNullableDate(reader, "FromTime").GetValueOrDefault()
            ToTime = DataReader.GetNullableDate(reader, "ToTime").GetValueOrDefault()
            AbonentPlaneID = DataReader.GetInt32(reader, "AbonentPlaneID")
            PBXID = DataReader.GetInt32(reader, "PBXID")
        End Sub
    End Class

    Partial Public Class DNRange
        Public Sub New()
        End Sub

        Public Sub New(ByVal reader As SqlDataReader)
            ID = DataReader.GetInt32(reader, "ID")
            PBXID = DataReader.GetInt32(reader, "PBXID")
            If Not IsDBNull(reader("FromDN")) Then FromDN = CLng(reader("FromDN"))
            If Not IsDBNull(reader("ToDN")) Then ToDN = CLng(reader("ToDN"))
            FromStr = DataReader.GetString(reader, "FromStr")
            ToStr = DataReader.GetString(reader, "ToStr")
            Type = DataReader.GetInt32(reader, "Type")
            Name = DataReader.GetString(reader, "Name")
        End Sub
    End Class

    Partial Public Class DateModifier
        Public Sub New()
        End Sub

        Public Sub New(ByVal reader As SqlDataReader)
            ID = DataReader.GetInt32(reader, "ID")
            DayDate = DataReader.GetNullableDate(reader, "DayDate").GetValueOrDefault()
            EveryYear = DataReader.GetNullableBoolean(reader, "EveryYear").GetValueOrDefault()
            DayType = DataReader.GetInt32(reader, "DayType")
            Description = DataReader.GetString(reader, "Description")
            ProviderID = DataReader.GetInt32(reader, "ProviderID")
        End Sub
    End Class

    Partial Public Class IPNetwork
        Public Sub New()
        End Sub

        Public Sub New(ByVal reader As SqlDataReader)
            ID = DataReader.GetInt32(reader, "ID")
            Network = DataReader.GetString(reader, "Network")
            Mask = DataReader.GetString(reader, "Mask")
            If Not IsDBNull(reader("IPFrom")) Then IPFrom = CLng(reader("IPFrom"))
            If Not IsDBNull(reader("IPTo")) Then IPTo = CLng(reader("IPTo"))
            CategoryID = DataReader.GetInt32(reader, "CategoryID")
            ZoneID = DataReader.GetInt32(reader, "ZoneID")
            ProviderID = DataReader.GetInt32(reader, "ProviderID")
            Description = DataReader.GetString(reader, "Description")
        End Sub
    End Class

    Partial Friend Class Plane
        Public Sub New(ByVal reader As SqlDataReader)
            Me.New()
            ID = DataReader.GetInt32(reader, "ID")
            Name = DataReader.GetString(reader, "Name")
            Description = DataReader.GetString(reader, "Description")
            ServicesCount = DataReader.GetInt32(reader, "ServicesCount")
            DNsCount = DataReader.GetInt32(reader, "DNsCount")
            IsActive = DataReader.GetNullableBoolean(reader, "IsActive").GetValueOrDefault()
        End Sub
    End Class

    Partial Friend Class PlaneService
        Public Sub New()
        End Sub

        Public Sub New(ByVal reader As SqlDataReader)
            ID = DataReader.GetInt32(reader, "ID")
            PlaneID = DataReader.GetInt32(reader, "PlaneID")
            FromDate = DataReader.GetNullableDate(reader, "FromDate")
            ToDate = DataReader.GetNullableDate(reader, "ToDate")
            Description = DataReader.GetString(reader, "Description")
            Amount = DataReader.GetNullableDecimal(reader, "Amount").GetValueOrDefault()
            ServiceID = DataReader.GetInt32(reader, "ServiceID")
            ServiceName = DataReader.GetString(reader, "ServiceName")
        End Sub
    End Class

    Partial Public Class Prefix
        Public Sub New()
        End Sub

        Public Sub New(ByVal reader As SqlDataReader)
            ID = DataReader.GetInt32(reader, "ID")
            PBXID = DataReader.GetInt32(reader, "PBXID")
            Name = DataReader.GetString(reader, "Name")
            Code = DataReader.GetString(reader, "Code")
            ReplaceTo = DataReader.GetString(reader, "ReplaceTo")
            ProviderID = DataReader.GetInt32(reader, "ProviderID")
            NumberLength = DataReader.GetInt32(reader, "NumberLength")
            IsMask = DataReader.GetNullableBoolean(reader, "IsMask").GetValueOrDefault()
            FromDate = DataReader.GetNullableDate(reader, "FromDate").GetValueOrDefault()
            ToDate = DataReader.GetNullableDate(reader, "ToDate").GetValueOrDefault()
        End Sub
    End Class

    Partial Friend Class Service
        Public Sub New()
        End Sub

        Public Sub New(ByVal reader As SqlDataReader)
            ID = DataReader.GetInt32(reader, "ID")
            FeeAmount = DataReader.GetNullableDecimal(reader, "FeeAmount").GetValueOrDefault()
            Name = DataReader.GetString(reader, "Name")
            CurrencyID = DataReader.GetInt32(reader, "CurrencyID")
            Code = DataReader.GetString(reader, "Code")
            Description = DataReader.GetString(reader, "Description")
            Period = CType(DataReader.GetInt32(reader, "Period"), EnumServicePeriod)
        End Sub
    End Class

    Partial Friend Class Tarif
        Public Sub New()
        End Sub

        Public Sub New(ByVal reader As SqlDataReader)
            ID = DataReader.GetInt32(reader, "ID")
            ProviderID = DataReader.GetNullableInt32(reader, "ProviderID")
            Name = DataReader.GetString(reader, "Name")
        End Sub
    End Class

    Partial Friend Class TarifModifier
        Public Sub New()
        End Sub
    End Class

    Partial Friend Class TarifStage
        Public Sub New()
        End Sub
    End Class

    Partial Friend Class TarifSetting
        Public Sub New()
        End Sub
    End Class

    Partial Friend Class PBX
        Public Sub New()
        End Sub
    End Class

    Partial Friend Class TarifView
        Public Sub New()
        End Sub

        Public Sub New(ByVal reader As SqlDataReader)
            ID = DataReader.GetInt32(reader, "ID")
            ProviderID = DataReader.GetNullableInt32(reader, "ProviderID")
            Name = DataReader.GetString(reader, "Name")
            Tarif = DataReader.GetNullableDecimal(reader, "Tarif")
            CurrencyID = DataReader.GetNullableInt32(reader, "CurrencyID")
            RecDate = DataReader.GetNullableDate(reader, "RecDate")
            RoundTo = DataReader.GetNullableInt32(reader, "RoundTo")
            FreeSeconds = DataReader.GetNullableInt32(reader, "FreeSeconds")
            SubstractSeconds = DataReader.GetNullableInt32(reader, "SubstractSeconds")
            RoundCostTo = DataReader.GetNullableInt32(reader, "RoundCostTo")
            RoundDurationDown = DataReader.GetNullableBoolean(reader, "RoundDurationDown")
            PlaneID = DataReader.GetNullableInt32(reader, "PlaneID")
        End Sub
    End Class

    Partial Friend Class Zone
        Public Sub New()
        End Sub

        Public Sub New(ByVal reader As SqlDataReader)
            ID = DataReader.GetInt32(reader, "ID")
            ProviderID = DataReader.GetInt32(reader, "ProviderID")
            Name = DataReader.GetString(reader, "Name")
            TarifID = DataReader.GetInt32(reader, "TarifID")
            TypeID = CType(DataReader.GetInt32(reader, "TypeID"), ZoneType)
        End Sub
    End Class

    Partial Friend Class Department
        Public Sub New()
        End Sub

        Public Sub New(ByVal reader As SqlDataReader)
            ID = DataReader.GetInt32(reader, "ID")
            Name = DataReader.GetString(reader, "Name")
            Address = DataReader.GetString(reader, "Address")
            DepartmentsCount = DataReader.GetInt32(reader, "DepartmentsCount")
            AbonentsCount = DataReader.GetInt32(reader, "AbonentsCount")
        End Sub
    End Class

End Namespace

Partial Friend Class ProviderRecord
    Public Sub New()
    End Sub

    ''' <summary>
    ''' A Nothing reader leaves every field empty; otherwise the row's columns fill the fields by
    ''' their names.
    ''' </summary>
    Public Sub New(ByVal reader As SqlDataReader)
        MyBase.New(reader)
        If reader Is Nothing Then Return
        SetId2(DataReader.GetInt32(reader, "ID2"))
        SetName(DataReader.GetString(reader, "Name"))
        SetDescription(DataReader.GetString(reader, "Description"))
        SetCode(DataReader.GetString(reader, "Code"))
        SetSortOrder(DataReader.GetInt32(reader, "SortOrder"))
    End Sub
End Class

Partial Public Class ObserversLastCalls
    Partial Friend Class CallInfo
        Public Sub New()
        End Sub

        Public Sub New(ByVal reader As SqlDataReader)
            If Not IsDBNull(reader("ID")) Then ID = CLng(reader("ID"))
            CallDateTime = DataReader.GetNullableDate(reader, "CallDateTime")
            NumberA = DataReader.GetString(reader, "NumberA")
            NumberB = DataReader.GetString(reader, "NumberB")
            CallDuration = DataReader.GetInt32(reader, "CallDuration")
            Cost = DataReader.GetNullableDecimal(reader, "Cost").GetValueOrDefault()
            FromAbonent = DataReader.GetString(reader, "FromAbonent")
            ToAbonent = DataReader.GetString(reader, "ToAbonent")
            FromTelephone = DataReader.GetString(reader, "FromTelephone")
            ToTelephone = DataReader.GetString(reader, "ToTelephone")
        End Sub
    End Class
End Class
