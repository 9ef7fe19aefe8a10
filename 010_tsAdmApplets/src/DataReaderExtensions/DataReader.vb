' Extension methods on SqlDataReader that read one column by name and turn it into a .NET value.
' DBNull comes back as a fallback: Nothing for the nullable and string readers, and 0 for
' GetInt32. Any value the conversion rejects also comes back as that fallback. The methods share
' no state and can be called in any order on the current row.
Imports System.Data.SqlClient

Namespace DataReaderExtensions
Public Module DataReader
    ''' <summary>
    ''' Uses VB CType conversion, so a string column holding "42" yields 42, while "abc" throws and
    ''' yields Nothing. A null column and an unconvertible one therefore look the same to the
    ''' caller.
    ''' </summary>
    <Runtime.CompilerServices.Extension()> Public Function GetNullableInt32(ByVal SqlDataReader As SqlDataReader, ByVal FieldName As String) As Integer?
        Dim result As Integer?

        ' The column lookup is outside the Try, so an unknown field name raises from the reader
        ' instead of giving the fallback.
        Dim reader = SqlDataReader(FieldName)

        Try
            If (reader Is System.DBNull.Value) Then
                Return result
            Else
                Return CType(reader, Integer)
            End If
        Catch
            Return result
        End Try
    End Function

    ''' <summary>
    ''' Null and unconvertible values both return 0, which cannot be told apart from a stored zero.
    ''' </summary>
    <Runtime.CompilerServices.Extension()> Public Function GetInt32(ByVal SqlDataReader As SqlDataReader, ByVal FieldName As String) As Integer
        Dim reader = SqlDataReader(FieldName)

        Try
            If (reader Is System.DBNull.Value) Then
                Return 0
            Else
                Return CType(reader, Integer)
            End If
        Catch
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' A non-string column, such as an int 7, comes back converted to "7" rather than Nothing.
    ''' </summary>
    <Runtime.CompilerServices.Extension()> Public Function GetString(ByVal SqlDataReader As SqlDataReader, ByVal FieldName As String) As String
        Dim reader = SqlDataReader(FieldName)

        Try
            If (reader Is System.DBNull.Value) Then
                Return Nothing
            Else
                Return CType(reader, String)
            End If
        Catch
            Return Nothing
        End Try
    End Function

    <Runtime.CompilerServices.Extension()> Public Function GetNullableDecimal(ByVal SqlDataReader As SqlDataReader, ByVal FieldName As String) As Nullable(Of Decimal)
        Dim result As Decimal?

        Dim reader = SqlDataReader(FieldName)

        Try
            If (reader Is System.DBNull.Value) Then
                Return result
            Else
                Return CType(reader, Decimal)
            End If
        Catch
            Return result
        End Try
    End Function

    <Runtime.CompilerServices.Extension()> Public Function GetNullableDate(ByVal SqlDataReader As SqlDataReader, ByVal FieldName As String) As Nullable(Of Date)
        Dim result As Date?

        Dim reader = SqlDataReader(FieldName)

        Try
            If (reader Is System.DBNull.Value) Then
                Return result
            Else
                Return CType(reader, Date)
            End If
        Catch
            Return result
        End Try
    End Function

    <Runtime.CompilerServices.Extension()> Public Function GetNullableBoolean(ByVal SqlDataReader As SqlDataReader, ByVal FieldName As String) As Nullable(Of Boolean)
        Dim result As Boolean?

        Dim reader = SqlDataReader(FieldName)

        Try
            If (reader Is System.DBNull.Value) Then
                Return result
            Else
                Return CType(reader, Boolean)
            End If
        Catch
            Return result
        End Try
    End Function

End Module
End Namespace
