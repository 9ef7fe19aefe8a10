Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class for the texts of the import form (ImportServices.resx).
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Friend Class ImportServices

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("QuataRo.ServicesImport.ImportServices", GetType(ImportServices).Assembly)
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

        Friend Shared ReadOnly Property FilesMask() As String
            Get
                Return ResourceManager.GetString("FilesMask", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ExcludeFilesQuestion() As String
            Get
                Return ResourceManager.GetString("ExcludeFilesQuestion", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ErrorChooseDataFiles() As String
            Get
                Return ResourceManager.GetString("ErrorChooseDataFiles", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ErrorMessage() As String
            Get
                Return ResourceManager.GetString("ErrorMessage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RecordsAdded() As String
            Get
                Return ResourceManager.GetString("RecordsAdded", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property StopProcessing() As String
            Get
                Return ResourceManager.GetString("StopProcessing", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property StartProcessing() As String
            Get
                Return ResourceManager.GetString("StartProcessing", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Ready() As String
            Get
                Return ResourceManager.GetString("Ready", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OperationCancelled() As String
            Get
                Return ResourceManager.GetString("OperationCancelled", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
