Imports System.Data.SqlClient
Imports tsAdmApplets.Obneren
Imports tsAdmApplets.Obneren.DAL

''' <summary>
''' Reads and writes provider records for an abonent over one SqlConnection supplied by the caller.
''' LoadByAbonentId runs the SQL_ABON_GETLONGNUMBERS command and builds one ProviderRecord per
''' returned row, and GetByAbonent just forwards an Abonent's ID to it. SaveRecord chooses update or
''' insert from the record's id, and creates each command on first use. LookupIntValue builds its
''' query text by formatting and reads a single integer. Nothing here opens or closes the
''' connection, so it must already be open.
''' </summary>
Friend NotInheritable Class AbonentDataAccess
    Private connection As SqlConnection
    ''' <summary>
    ''' Конструктор практически ничего не делает, за исключением того, что сохраняет значение переданного в него объекта подключения к базе
    ''' </summary>
    ''' <param name="conn">Объект подключения</param>
    ''' <remarks>При создании объекта явно никаких проверок на наличие открытого подключения не происходит!</remarks>
    Public Sub New(ByVal conn As SqlConnection)
        connection = conn
    End Sub

    ''' <summary>
    ''' Commands are built on first use and kept for the instance's lifetime, and each save
    ''' overwrites their parameter values before executing.
    ''' </summary>
    Private cmdInsAbon As SqlCommand = Nothing
    Private cmdUpdAbonDetails As SqlCommand = Nothing
    Private cmdUpdAbon As SqlCommand = Nothing

    Public Function GetByAbonent(ByVal abonent As Abonent) As List(Of ProviderRecord)
        Return LoadByAbonentId(abonent.ID)
    End Function
    ''' <summary>
    ''' A Nothing connection raises SQL_ERR_NOCONNECTION, and a query with no rows yields an empty
    ''' list.
    ''' </summary>
    Public Function LoadByAbonentId(ByVal abonentid As Integer) As List(Of ProviderRecord)
        Dim alnList As New List(Of ProviderRecord)
        If (connection IsNot Nothing) Then
            Dim sqlCmd As SqlCommand = MSSQL.NewCommand(connection, SQL_ABON_GETLONGNUMBERS, False)
            sqlCmd.Parameters.AddWithValue(SQL_PARAM_ABONID, abonentid)
            Using reader As SqlDataReader = sqlCmd.ExecuteReader()
                While (reader.Read)
                    alnList.Add(New ProviderRecord(reader))
                End While
            End Using
        Else
            Throw New Exception(SQL_ERR_NOCONNECTION)
        End If
        Return alnList
    End Function

    Public Function SaveRecord(ByVal abondetail As ProviderRecord) As Integer
        ' An id above zero means the row already exists and is updated, while zero or a negative
        ' id takes the insert path. Example: a record with id 15 is updated and 15 is returned.
        If (abondetail.GetId() > 0) Then
            If (Me.cmdUpdAbonDetails Is Nothing) Then
                Me.cmdUpdAbonDetails = MSSQL.NewCommand(connection, SQL_ABON_UPDATELONGNUMBERS, True)
            End If
            With Me.cmdUpdAbonDetails
                .Parameters(SQL_PARAM_ABONDETAILID).Value = abondetail.GetId()
                .Parameters(SQL_PARAM_LONGNUMBER).Value = abondetail.GetName()
                .Parameters(SQL_PARAM_NUMTYPE).Value = abondetail.GetCode()
                .Parameters(SQL_PARAM_NUMSECTION).Value = abondetail.GetDescription()
                .Parameters(SQL_PARAM_NUMSUBSECTION).Value = abondetail.GetSortOrder()
                .ExecuteNonQuery()
            End With
            Return abondetail.GetId()
        Else
            If (Me.cmdInsAbon Is Nothing) Then
                Me.cmdInsAbon = MSSQL.NewCommand(connection, SQL_ABON_INSERTLONGNUMBERS, True)
            End If
            With Me.cmdInsAbon
                ' The insert path keys the new row by GetId2 as the abonent id rather than by the
                ' record's own id.
                .Parameters(SQL_PARAM_ABONID).Value = abondetail.GetId2()
                .Parameters(SQL_PARAM_LONGNUMBER).Value = abondetail.GetName()
                .Parameters(SQL_PARAM_NUMTYPE).Value = abondetail.GetCode()
                .Parameters(SQL_PARAM_NUMSECTION).Value = abondetail.GetDescription()
                ' A sort order of 0 is stored as NULL on insert, whereas the update branch writes
                ' 0 unchanged.
                .Parameters(SQL_PARAM_NUMSUBSECTION).Value = If(0 = abondetail.GetSortOrder(), DBNull.Value, CObj(abondetail.GetSortOrder()))
                .ExecuteNonQuery()
                ' After execution the first parameter holds the new id. Storing it on the record
                ' means a later SaveRecord of the same object takes the update branch.
                abondetail.SetId(CInt(.Parameters(0).Value))
            End With
            Return abondetail.GetId()
        End If
    End Function

    ''' <summary>
    ''' The condition, with SQL_ABON_SORTBYNUMBER replaced by its raw form, fills {0} of
    ''' SQL_ABOMAIN_GETNUM and numsection fills {1}. The method returns column 0 of the first row.
    ''' With no row it falls through and returns 0, and unlike LoadByAbonentId it does not check the
    ''' connection.
    ''' </summary>
    Public Function LookupIntValue(ByVal numsection As Integer, ByVal condition As String) As Integer
        Dim cmd As New SqlCommand(String.Empty, Me.connection)
        cmd.CommandText = String.Format(SQL_ABOMAIN_GETNUM, condition.Replace(SQL_ABON_SORTBYNUMBER, SQL_ABON_SORTBYNUMBER_RAW), numsection)
        Using reader As SqlDataReader = cmd.ExecuteReader()
            If (reader.Read) Then
                Return reader.GetInt32(0)
            End If
        End Using
    End Function
End Class
