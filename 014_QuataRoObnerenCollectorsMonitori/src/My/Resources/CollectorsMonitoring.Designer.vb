Option Strict On
Option Explicit On


Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Friend Class CollectorsMonitoring

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Sub New()
            MyBase.New()
        End Sub

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("CollectorsMonitoring", GetType(CollectorsMonitoring).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend Shared ReadOnly Property CALLSRESTORE() As String
            Get
                Return ResourceManager.GetString("CALLSRESTORE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CANNOTOPENPORT() As String
            Get
                Return ResourceManager.GetString("CANNOTOPENPORT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CLOSEWARNING() As String
            Get
                Return ResourceManager.GetString("CLOSEWARNING", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DATASOURCERESTORE() As String
            Get
                Return ResourceManager.GetString("DATASOURCERESTORE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MODULERESTORE() As String
            Get
                Return ResourceManager.GetString("MODULERESTORE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NEVER() As String
            Get
                Return ResourceManager.GetString("NEVER", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NOCALLS() As String
            Get
                Return ResourceManager.GetString("NOCALLS", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NODATASOURCE() As String
            Get
                Return ResourceManager.GetString("NODATASOURCE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NOMODULE() As String
            Get
                Return ResourceManager.GetString("NOMODULE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NOSQLSERVER() As String
            Get
                Return ResourceManager.GetString("NOSQLSERVER", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SQLSERVERRESTORE() As String
            Get
                Return ResourceManager.GetString("SQLSERVERRESTORE", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
