' Working stand-in for ADO ("Microsoft ActiveX Data Objects", COM, not to be had here). It holds
' only the members the parts call (garvoRio's modMain/DneprTransfer and their host) and does the
' work through System.Data.SqlClient, so the calls reach SQL Server (or its stand-in). Values cross
' as they would through ADO's Variants: a Date is sent as an OLE Automation date, so a time of day
' alone lands on 1899-12-30; an unset (Empty) parameter is not sent and the procedure's default
' applies; a NULL output comes back as DBNull.

Public Enum CommandTypeEnum
    adCmdText = 1
    adCmdStoredProc = 4
End Enum

Public Enum ExecuteOptionEnum
    adExecuteNoRecords = 128
End Enum

Public Enum CursorLocationEnum
    adUseClientBatch = 3
End Enum

Public Enum CursorTypeEnum
    adOpenStatic = 3
End Enum

Public Enum LockTypeEnum
    adLockReadOnly = 1
End Enum

Public Enum ObjectStateEnum
    adStateClosed = 0
    adStateOpen = 1
End Enum

''' <summary>
''' A connection. Open takes an ADO connection string; the Provider entry is for OLE DB and is
''' dropped, the rest (Data Source, Initial Catalog, User ID, Password…) goes to SqlClient.
''' </summary>
Public Class Connection

    Friend SqlConnection As SqlConnection

    Public Sub Open(ByVal ConnectionString As String)
        Dim b As New System.Data.Common.DbConnectionStringBuilder With {.ConnectionString = ConnectionString}
        b.Remove("Provider")
        SqlConnection = New SqlConnection(b.ConnectionString)
        SqlConnection.Open()
    End Sub

    Public Sub Close()
        SqlConnection.Close()
        SqlConnection = Nothing
    End Sub

End Class

''' <summary>
''' A command on an open connection: a stored procedure (or text) with its parameters.
''' </summary>
Public Class Command

    Private ReadOnly pParameters As New Parameters(Me)

    Public Property ActiveConnection As Connection
    Public Property CommandType As CommandTypeEnum = CommandTypeEnum.adCmdText
    Public Property CommandText As String

    Public ReadOnly Property Parameters As Parameters
        Get
            Return pParameters
        End Get
    End Property

    ''' <summary>
    ''' Runs the command. Options may carry a CommandTypeEnum value and adExecuteNoRecords; without
    ''' adExecuteNoRecords the first result set comes back as a Recordset.
    ''' </summary>
    Public Function Execute(Optional ByRef RecordsAffected As Object = Nothing, Optional ByRef Parameters As Object = Nothing, _
                            Optional ByVal Options As Integer = -1) As Recordset
        If Options <> -1 AndAlso (Options And ExecuteOptionEnum.adExecuteNoRecords) <> 0 Then
            RecordsAffected = Run(Options, Nothing)
            Return Nothing
        End If
        Dim rs As New Recordset
        RecordsAffected = Run(Options, rs)
        Return rs
    End Function

    ''' <summary>
    ''' Executes through SqlClient, loads the first result set into rs (when given) and copies the
    ''' output values back into Parameters. Returns the rows affected.
    ''' </summary>
    Friend Function Run(ByVal Options As Integer, ByVal rs As Recordset) As Integer
        Dim cmdType As Integer = CommandType
        If Options <> -1 AndAlso (Options And &HF) <> 0 Then cmdType = Options And &HF
        Using cmd As New SqlCommand(CommandText, ActiveConnection.SqlConnection)
            If cmdType = CommandTypeEnum.adCmdStoredProc Then cmd.CommandType = Data.CommandType.StoredProcedure
            For Each p As Parameter In pParameters.List
                cmd.Parameters.Add(p.ToSqlParameter())
            Next
            Dim affected As Integer
            If rs Is Nothing Then
                affected = cmd.ExecuteNonQuery()
            Else
                Using reader As SqlDataReader = cmd.ExecuteReader()
                    rs.Load(reader)
                    Do While reader.NextResult()
                    Loop
                    affected = reader.RecordsAffected
                End Using
            End If
            For i As Integer = 0 To pParameters.List.Count - 1
                If cmd.Parameters(i).Direction <> ParameterDirection.Input Then pParameters.List(i).Value = cmd.Parameters(i).Value
            Next
            Return affected
        End Using
    End Function

End Class

''' <summary>
''' ADO's creatable class of a Command.
''' </summary>
Public Class CommandClass
    Inherits Command
End Class

''' <summary>
''' One parameter of a command, with the server's type, size and direction.
''' </summary>
Public Class Parameter

    Public Property Name As String
    Public Property Value As Object
    Friend Direction As ParameterDirection = ParameterDirection.Input
    Friend SqlType As SqlDbType = SqlDbType.Variant
    Friend Size As Integer
    Friend Precision As Byte
    Friend Scale As Byte

    Friend Function ToSqlParameter() As SqlParameter
        Dim p As New SqlParameter(Name, SqlType) With {.Direction = Direction, .Size = Size, .Precision = Precision, .Scale = Scale}
        If TypeOf Value Is Date Then
            p.Value = Date.FromOADate(CDate(Value).ToOADate())
        Else
            p.Value = Value
        End If
        Return p
    End Function

End Class

''' <summary>
''' The parameters of a command, by name (case-insensitive) or position.
''' </summary>
Public Class Parameters

    Private ReadOnly Owner As Command
    Friend ReadOnly List As New List(Of Parameter)

    Friend Sub New(ByVal Owner As Command)
        Me.Owner = Owner
    End Sub

    Default Public ReadOnly Property Item(ByVal Index As Object) As Parameter
        Get
            If TypeOf Index Is String Then
                For Each p As Parameter In List
                    If String.Equals(p.Name, CStr(Index), StringComparison.OrdinalIgnoreCase) Then Return p
                Next
                Throw New ArgumentException("Item cannot be found in the collection corresponding to the requested name or ordinal.", "Index")
            End If
            Return List(CInt(Index))
        End Get
    End Property

    ''' <summary>
    ''' Reads the stored procedure's parameter list from the server (one round trip).
    ''' </summary>
    Public Sub Refresh()
        Using cmd As New SqlCommand(Owner.CommandText, Owner.ActiveConnection.SqlConnection)
            cmd.CommandType = Data.CommandType.StoredProcedure
            SqlCommandBuilder.DeriveParameters(cmd)
            List.Clear()
            For Each sp As SqlParameter In cmd.Parameters
                List.Add(New Parameter With {.Name = sp.ParameterName, .Direction = sp.Direction, .SqlType = sp.SqlDbType, _
                                             .Size = sp.Size, .Precision = sp.Precision, .Scale = sp.Scale})
            Next
        End Using
    End Sub

End Class

''' <summary>
''' A static, read-only copy of one result set, positioned on its first row.
''' </summary>
Public Class Recordset

    Private ReadOnly pFields As New Fields
    Private pState As ObjectStateEnum = ObjectStateEnum.adStateClosed

    Public Property CursorLocation As CursorLocationEnum
    Public Property CursorType As CursorTypeEnum
    Public Property LockType As LockTypeEnum

    Public ReadOnly Property State As ObjectStateEnum
        Get
            Return pState
        End Get
    End Property

    Public ReadOnly Property Fields As Fields
        Get
            Return pFields
        End Get
    End Property

    ''' <summary>
    ''' Opens the records a Command returns.
    ''' </summary>
    Public Sub Open(ByVal Source As Object)
        DirectCast(Source, Command).Run(-1, Me)
    End Sub

    Public Sub Close()
        pFields.Clear()
        pState = ObjectStateEnum.adStateClosed
    End Sub

    Friend Sub Load(ByVal reader As SqlDataReader)
        pFields.Clear()
        For i As Integer = 0 To reader.FieldCount - 1
            pFields.List.Add(New Field(reader.GetName(i)) With {.Owner = pFields})
        Next
        Do While reader.Read()
            Dim row(reader.FieldCount - 1) As Object
            reader.GetValues(row)
            pFields.Rows.Add(row)
        Loop
        pState = ObjectStateEnum.adStateOpen
    End Sub

End Class

''' <summary>
''' The columns of a recordset; each Field reads the current (first) row.
''' </summary>
Public Class Fields

    Friend ReadOnly List As New List(Of Field)
    Friend ReadOnly Rows As New List(Of Object())

    Default Public ReadOnly Property Item(ByVal Index As Object) As Field
        Get
            If TypeOf Index Is String Then
                Return List.First(Function(f) String.Equals(f.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
            End If
            Return List(CInt(Index))
        End Get
    End Property

    Friend Sub Clear()
        List.Clear()
        Rows.Clear()
    End Sub

    Friend Function Current(ByVal f As Field) As Object
        If Rows.Count = 0 Then Throw New InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted.")
        Return Rows(0)(List.IndexOf(f))
    End Function

End Class

''' <summary>
''' One column of a recordset.
''' </summary>
Public Class Field

    Friend Owner As Fields
    Public ReadOnly Property Name As String

    Friend Sub New(ByVal Name As String)
        Me.Name = Name
    End Sub

    Public ReadOnly Property Value As Object
        Get
            Return Owner.Current(Me)
        End Get
    End Property

End Class
