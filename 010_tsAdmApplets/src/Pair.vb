''' <summary>
''' Holds an immutable pair of values of any two types, with value equality. Equality works field by
''' field: two fields that are both Nothing match, a Nothing field never matches a non-Nothing one,
''' and any other pair of fields is compared with that field's own Equals. The Object overload casts
''' with TryCast, so an argument that is not the same Pair type becomes Nothing and gives False. The
''' hash mixes the two field hashes with a fixed seed and multiplier, and a Nothing field adds
''' nothing. ToString renders Pair(1, "a") as "{First_ = 1, Second_ = a}", and a Nothing field
''' prints as empty.
''' </summary>
Friend Class Pair(Of T0, T1)
    Implements IEquatable(Of Pair(Of T0, T1))

    Public Sub New(ByVal first As T0, ByVal second As T1)
        First_ = first
        Second_ = second
    End Sub

    ' for properly testing equality of anonymous classes [from MSDN anonymous types description]
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        Return Equals(TryCast(obj, Pair(Of T0, T1)))
    End Function

    Public Overloads Function Equals(ByVal other As Pair(Of T0, T1)) As Boolean Implements IEquatable(Of Pair(Of T0, T1)).Equals
        If other Is Nothing Then Return False

        With Me
        If .First_ Is Nothing Then
            If other.First_ IsNot Nothing Then
                Return False
            End If
        ElseIf other.First_ Is Nothing Then
            Return False
        End If

        If .First_ IsNot Nothing AndAlso other.First_ IsNot Nothing AndAlso Not .First_.Equals(other.First_) Then
            Return False
        End If

        If .Second_ Is Nothing Then
            If other.Second_ IsNot Nothing Then
                Return False
            End If
        ElseIf other.Second_ Is Nothing Then
            Return False
        End If

        If .Second_ IsNot Nothing AndAlso other.Second_ IsNot Nothing AndAlso Not .Second_.Equals(other.Second_) Then
            Return False
        End If
        End With

        Return True
    End Function

    Public Overrides Function GetHashCode() As Integer
        Dim hash As Integer = 1458214258

        hash *= -1521134295
        If First_ IsNot Nothing Then
            hash += First_.GetHashCode
        End If

        hash *= -1521134295
        If Second_ IsNot Nothing Then
            hash += Second_.GetHashCode
        End If

        Return hash
    End Function

    Public Overrides Function ToString() As String
        Dim strWriter As New System.Text.StringBuilder

        With strWriter
            Call .Append("{")
            Call .AppendFormat("{0} = {1}", "First_", First_)
            Call .AppendFormat(", {0} = {1}", "Second_", Second_)
            Call .Append("}")

            Return .ToString
        End With
    End Function


    Public Function GetFirst() As T0
        Return First_
    End Function
    Public Function GetSecond() As T1
        Return Second_
    End Function

    Private ReadOnly First_ As T0
    Private ReadOnly Second_ As T1
End Class
