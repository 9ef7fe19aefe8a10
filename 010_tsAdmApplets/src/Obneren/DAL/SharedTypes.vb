' Defines enumerations shared across the data layer for permissions, calendar day kinds,
' scheduling periods, tariff zones and call categories. Only the call categories carry
' localization attributes, which tie each value to a resource key.
Imports System.ComponentModel


Namespace Obneren.DAL
''' <summary>
''' Values start at one, so zero matches neither permission type.
''' </summary>
Public Enum enumPermissionType
   PBXPermission = 1
   DepartmentPermission = 2
End Enum


''' <summary>
''' The type of a calendar day as the day types page keeps it (DateModifier.DayType).
''' </summary>
Public Enum DayTypeType As Integer
   ''' <summary>
   ''' No member is zero, so a default-initialized value matches none of these day types.
   ''' </summary>
   Work = 1
   FederalHolyday = 2
   NationalHoliday = 3
   [Short] = 4
End Enum

''' <summary>
''' Unknown is zero, so it is the value of any unset DateTypeEnum.
''' </summary>
Public Enum DateTypeEnum As Integer
   Unknown = 0
   Workday = 1
   Saturday = 2
   Sunday = 3
   Holiday = 4
End Enum


''' <summary>
''' Without explicit values the members count from zero: Manual is 0 and Application is 5.
''' </summary>
Public Enum EnumServicePeriod
   Manual
   EveryDay
   EveryWeek
   EveryMonth
   EveryYear
   Application
End Enum


''' <summary>
''' Implicit numbering again: Incoming is 0 and DataTransferTraffic is 4.
''' </summary>
Public Enum ZoneType
   Incoming
   Regional
   National
   DataTransferTime
   DataTransferTraffic
End Enum

<TypeConverter(GetType(EnumLocalizer.EnumTypeConverter))> _
Public Enum CallTypeEnum
   <LocalizedDescription("CallType_Unknown")> Unknown = 0
   <LocalizedDescription("CallType_Internal")> Internal = 1
   <LocalizedDescription("CallType_Incoming")> Incoming = 2
   <LocalizedDescription("CallType_Local")> Local = 3
   <LocalizedDescription("CallType_National")> National = 4
   <LocalizedDescription("CallType_International")> International = 5
   <LocalizedDescription("CallType_Mobile")> Mobile = 6
   <LocalizedDescription("CallType_Transit")> Transit = 7
   <LocalizedDescription("CallType_CallStart")> CallStart = 8
   <LocalizedDescription("CallType_DataTransferTraffic")> DataTransferTraffic = 9
   <LocalizedDescription("CallType_DataTransferDuration")> DataTransferDuration = 10
   <LocalizedDescription("CallType_VoIP")> VoIP = 11
   <LocalizedDescription("CallType_Corporate")> Corporate = 12
End Enum

End Namespace

