' Names the data-access classes share: column names of the tariff tables, the user/zone procedures and
' their parameters, the abonent long-number procedures, and the error texts thrown when a repository
' has no connection or an entity has no database ID.

''' <summary>Columns of the tariff settings and tariff stages rows.</summary>
Friend Module ColName
    Public Const ID As String = "ID"
    Public Const TarifID As String = "TarifID"
    Public Const PlaneID As String = "PlaneID"
    Public Const RecDate As String = "RecDate"
    Public Const CurrencyID As String = "CurrencyID"
    Public Const Tarif As String = "Tarif"
    Public Const RoundTo As String = "RoundTo"
    Public Const FreeSeconds As String = "FreeSeconds"
    Public Const SubstractSeconds As String = "SubstractSeconds"
    Public Const RoundCostTo As String = "RoundCostTo"
    Public Const ConnectionCostBefore As String = "ConnectionCostBefore"
    Public Const ConnectionCostAfter As String = "ConnectionCostAfter"
    Public Const ConnectionCostBound As String = "ConnectionCostBound"
    Public Const RoundDurationDown As String = "RoundDurationDown"
    Public Const RoundCostDown As String = "RoundCostDown"
    Public Const RoundFirstMinute As String = "RoundFirstMinute"
    Public Const NoAccounts As String = "NoAccounts"
    Public Const AccountsDescription As String = "AccountsDescription"
    Public Const AccountsDNs As String = "AccountsDNs"
    Public Const MaxAmount As String = "MaxAmount"
    Public Const ScaleFactor As String = "ScaleFactor"
End Module

''' <summary>Procedures of the user properties and the plan zones, and their parameters.</summary>
Friend Module sa
    Public Const User_GetLoginName As String = "User_GetLoginName"
    Public Const User_SetLoginName As String = "User_SetLoginName"
    Public Const User_GetPropertyNames As String = "User_GetPropertyNames"
    Public Const User_Delete As String = "User_Delete"
    Public Const Zones_GetPlaneZones As String = "Zones_GetPlaneZones"
    Public Const Zones_New As String = "Zones_New"
    Public Const PramName_AccountName As String = "@AccountName"
    Public Const PramName_LoginName As String = "@LoginName"
    Public Const PramName_ZoneType As String = "@ZoneType"
    Public Const PramName_ZoneClass As String = "@ZoneClass"
End Module

''' <summary>Parameters the plan procedures share.</summary>
Friend Module slsprdm_common
    Public Const PlaneIDParam As String = "@PlaneID"
    Public Const ZoneNameParam As String = "@ZoneName"
End Module

Friend Module ErrMessages
    Public Const ERR_CONN_UNKNOWN As String = "There is no connection to the database."
End Module

Friend Module DalConstants
    Public Const ERR_NO_CONNECTION As String = "There is no connection to the database."
    Public Const ERR_NODBID As String = "The item has no database ID."
    Public Const SQL_ERR_NOCONNECTION As String = "There is no connection to the database."

    ''' <summary>Lists the database logins with their user in this database (login, db_name, db_id, SID); @LoginName narrows it to one.</summary>
    Public Const APS_UM_SELECT_USERS As String = "APS_UM_SELECT_USERS"

    ''' <summary>Key of a tariff setting: tariff, plan and date.</summary>
    Public Const cKey As String = "{0}|{1}|{2}"
    Public Const cDateFormatDB As String = "yyyyMMdd"

    ' Long numbers of an abonent (ProviderRecord: Name = number, Code = type, Description = section,
    ' SortOrder = subsection, Id2 = abonent).
    Public Const SQL_ABON_GETLONGNUMBERS As String = "AbonentLongNumbers_GetList"
    Public Const SQL_ABON_UPDATELONGNUMBERS As String = "AbonentLongNumbers_Update"
    Public Const SQL_ABON_INSERTLONGNUMBERS As String = "AbonentLongNumbers_Insert"
    Public Const SQL_PARAM_ABONID As String = "@AbonentID"
    Public Const SQL_PARAM_ABONDETAILID As String = "@ID"
    Public Const SQL_PARAM_LONGNUMBER As String = "@LongNumber"
    Public Const SQL_PARAM_NUMTYPE As String = "@NumType"
    Public Const SQL_PARAM_NUMSECTION As String = "@NumSection"
    Public Const SQL_PARAM_NUMSUBSECTION As String = "@NumSubSection"

    ''' <summary>
    ''' ID of the long-number section entry named {0} on PBX {1}, or 0. The name goes in as a text
    ''' literal, so its quotes are doubled (SORTBYNUMBER becomes SORTBYNUMBER_RAW) before formatting.
    ''' </summary>
    Public Const SQL_ABOMAIN_GETNUM As String = "SELECT ISNULL((SELECT TOP 1 ID FROM AbonentLongNumbers WHERE LongNumber = N'{0}' AND NumSection = {1}), 0)"
    Public Const SQL_ABON_SORTBYNUMBER As String = "'"
    Public Const SQL_ABON_SORTBYNUMBER_RAW As String = "''"
End Module
