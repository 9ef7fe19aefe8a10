Imports System.Data.SqlClient

''' <summary>
''' Globals of the downloader: the loaded configuration, the database connection the cSQL*
''' classes work on, and the log.
''' </summary>
Public Module modMain

    Public Settings As CurrencySettings
    Public ConfigFileName As String
    Public Connection As SqlConnection

    ''' <summary>AddLog appends one line per message to this file (beside the program).</summary>
    Public LogFileName As String = System.IO.Path.Combine(Application.StartupPath, "CurrencyDownloader.log")

    Public Enum enumEventType
        etInfo
        etError
    End Enum

    ''' <summary>
    ''' Writes a message with its time and type to the console and to the log file.
    ''' </summary>
    Public Sub AddLog(ByVal Text As String, ByVal EventType As enumEventType)
        Dim line As String = String.Format("{0:yyyy-MM-dd HH:mm:ss} {1} {2}", Now, EventType, Text)
        Console.WriteLine(line)
        System.IO.File.AppendAllText(LogFileName, line & Environment.NewLine)
    End Sub

    ''' <summary>
    ''' A stored procedure command on the global Connection. ReadParams asks the server for the
    ''' procedure's parameters (DeriveParameters), so the connection must already be open.
    ''' </summary>
    Public Function NewCommand(ByVal ProcName As String, Optional ByVal ReadParams As Boolean = True) As SqlCommand
        Dim cm As New SqlCommand(ProcName, Connection)
        cm.CommandType = CommandType.StoredProcedure
        If ReadParams Then SqlCommandBuilder.DeriveParameters(cm)
        Return cm
    End Function

    ''' <summary>Runs a query text on the global Connection and returns its reader.</summary>
    Public Function GetRecordset(ByVal SQL As String) As SqlDataReader
        Dim cm As New SqlCommand(SQL, Connection)
        Return cm.ExecuteReader()
    End Function

End Module
