''' <summary>
''' A Description attribute that starts out holding a resource key. On the first read of
''' Description, the key is replaced by the resource string found under a decoded prefix plus the
''' key, and the flag keeps later reads from looking it up again.
''' </summary>
Friend NotInheritable Class LocalizedDescriptionAttribute
    Inherits System.ComponentModel.DescriptionAttribute

    ''' <summary>
    ''' Holds the resource key; Description turns it into the localized text on first read.
    ''' </summary>
    Public Sub New(ByVal key As String)
        MyBase.New(key)
    End Sub

    Private _localized As [Boolean]
    Private Property Localized() As [Boolean]
        Get
            Return Me._localized
        End Get
        Set(ByVal value As Boolean)
            Me._localized = value
        End Set
    End Property

    Private Shared Function GetLocalizedDescription(ByVal key As String) As String
        Return LocalizedStrings.GetResourceManager().GetString(StringResolver.DecodeString(1237676877) & key)
    End Function

    Public Overrides Function ToString() As String
        Return Me.Description
    End Function

    Public Overrides ReadOnly Property Description() As String
        Get
            If Not Me.Localized Then
                ' A key missing from the resources makes GetString return Nothing, and that
                ' Nothing is then cached as the description.
                Me.DescriptionValue = GetLocalizedDescription(Me.DescriptionValue)
                Me.Localized = True
            End If
            Return Me.DescriptionValue
        End Get
    End Property
End Class
