Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  The dialog's texts (SQLConnect.resx).
    '''</summary>
    Friend Class SQLConnect

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("QuataRo.Dialogs.SQLConnect.SQLConnect", GetType(SQLConnect).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend Shared ReadOnly Property BROWSE() As String
            Get
                Return ResourceManager.GetString("BROWSE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ConnectingSQL() As String
            Get
                Return ResourceManager.GetString("ConnectingSQL", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CannotConnectTo() As String
            Get
                Return ResourceManager.GetString("CannotConnectTo", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ErrorCaption() As String
            Get
                Return ResourceManager.GetString("ErrorCaption", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
