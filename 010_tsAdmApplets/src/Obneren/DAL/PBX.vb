' Represents one PBX built from the current row of a SqlDataReader. The IdentityBox base
' constructor reads its own part of the row first. The constructor then copies columns, whose
' names come from StringResolver, into the contact, dialing-code and configuration properties.
' ToString returns Name for display.
Imports QuataRo.Controls.Tree
Imports System.Data.SqlClient

Namespace Obneren.DAL
    Friend Class PBX
        Inherits IdentityBox

        Public Property NodeID() As Integer

        Public Property Name() As String
        Public Property PBXType() As String
        Public Property Address() As String
        Public Property Contact() As String
        Public Property Telephone() As String
        Public Property Email() As String
        Public Property RegionalCode() As String
        Public Property CountryCode() As String
        Public Property LongDistanceCode() As String
        Public Property InternationalCode() As String
        Public Property CompleteToE164() As Boolean
        Public Property AutoCreateAbonents() As Boolean
        Public Property AutoPlaneID() As Integer
        Public Property InternalTarifID() As Integer


        Public Sub New(ByVal rs As SqlDataReader)
            ' The base reads the same row first, so the reader must already sit on a row before
            ' New is called.
            MyBase.New(rs)
            With rs
                Name = .Item(StringResolver.DecodeString(1237664761)).ToString
                ' NodeID goes through ToString and then CInt, so a DBNull column turns into an
                ' empty string and CInt throws, ending the constructor.
                NodeID = CInt(.Item(StringResolver.DecodeString(1237698433)).ToString)
                PBXType = .Item(StringResolver.DecodeString(1237673389)).ToString
                Address = .Item(StringResolver.DecodeString(1237673347)).ToString
                Contact = .Item(StringResolver.DecodeString(1237647373)).ToString
                Telephone = .Item(StringResolver.DecodeString(1237647854)).ToString
                Email = .Item(StringResolver.DecodeString(1237667457)).ToString
                RegionalCode = .Item(StringResolver.DecodeString(1237701294)).ToString
                CountryCode = .Item(StringResolver.DecodeString(1237701267)).ToString
                LongDistanceCode = .Item(StringResolver.DecodeString(1237701249)).ToString
                InternationalCode = .Item(StringResolver.DecodeString(1237701226)).ToString
                ' CBool works on the raw column value, so these two flags, like InternalTarifID
                ' below, throw on DBNull. The text columns above turn DBNull into an empty string
                ' instead.
                CompleteToE164 = CBool(.Item(StringResolver.DecodeString(1237701202)))
                AutoCreateAbonents = CBool(.Item(StringResolver.DecodeString(1237701189)))
                ' Any failure reading AutoPlaneID, such as DBNull or a missing column, is
                ' swallowed, and AutoPlaneID keeps the Integer default of 0.
                Try
                    AutoPlaneID = CInt(.Item(StringResolver.DecodeString(1237701164)))
                Catch ex As Exception
                End Try

                InternalTarifID = CInt(.Item(StringResolver.DecodeString(1237701138)))
            End With
        End Sub

        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class
End Namespace
