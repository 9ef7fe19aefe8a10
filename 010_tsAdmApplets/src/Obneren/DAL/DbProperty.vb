' Holds a key/value pair with a description, either read from the current row of a SqlDataReader
' by three columns or left empty by the parameterless constructor.
Imports System.Data.SqlClient

Namespace Obneren.DAL

<Serializable()> _
Public Class DbProperty

    Public Key As String = String.Empty

    Public Value As String = String.Empty

    Private pDescription As String = String.Empty

    Public Sub New(ByVal rs As SqlDataReader)
        With rs
            Key = .Item(StringResolver.DecodeString(1237678285)).ToString()
            Value = .Item(StringResolver.DecodeString(1237678251)).ToString()
            Description = .Item(StringResolver.DecodeString(1237666579)).ToString()
        End With
    End Sub

    Public Sub New()

    End Sub

    Public Property Description() As String
        Get
            ' An empty or Nothing description falls back to Key, so key K with a blank description
            ' reads back as K. The setter still stores the blank.
            If Not String.IsNullOrEmpty(pDescription) Then Return pDescription
            Return Key
        End Get
        Set(ByVal value As String)
            pDescription = value
        End Set
    End Property

End Class

End Namespace
