Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("tsAdmApplets.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property AddDocart() As String
            Get
                Return ResourceManager.GetString("AddDocart", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property All_BackImageNotSupported() As String
            Get
                Return ResourceManager.GetString("All_BackImageNotSupported", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property BACKGROUND_IMAGE_ERR() As String
            Get
                Return ResourceManager.GetString("BACKGROUND_IMAGE_ERR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property BackgroundNotAvailable() As String
            Get
                Return ResourceManager.GetString("BackgroundNotAvailable", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CurrencyEdit() As String
            Get
                Return ResourceManager.GetString("CurrencyEdit", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FILE_TSADMINASBACKUP() As String
            Get
                Return ResourceManager.GetString("FILE_TSADMINASBACKUP", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FILE_TSADMINASBACKUP_EXT() As String
            Get
                Return ResourceManager.GetString("FILE_TSADMINASBACKUP_EXT", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FILE_TSADMINSERVICES() As String
            Get
                Return ResourceManager.GetString("FILE_TSADMINSERVICES", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FILE_TSADMINSERVICESAPP() As String
            Get
                Return ResourceManager.GetString("FILE_TSADMINSERVICESAPP", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FILE_TSADMINSERVICESCONN() As String
            Get
                Return ResourceManager.GetString("FILE_TSADMINSERVICESCONN", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FILE_TSADMINSERVICESCONN_EXT() As String
            Get
                Return ResourceManager.GetString("FILE_TSADMINSERVICESCONN_EXT", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FINISH() As String
            Get
                Return ResourceManager.GetString("FINISH", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ImportOnlineString() As String
            Get
                Return ResourceManager.GetString("ImportOnlineString", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Message2022() As String
            Get
                Return ResourceManager.GetString("Message2022", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OPTION_TSADMAPPS_TESTINGMODE() As String
            Get
                Return ResourceManager.GetString("OPTION_TSADMAPPS_TESTINGMODE", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Refrescar() As String
            Get
                Return ResourceManager.GetString("Refrescar", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SERVICE_TSADMINSASERV() As String
            Get
                Return ResourceManager.GetString("SERVICE_TSADMINSASERV", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SERVICE_TSADMINSERVICES() As String
            Get
                Return ResourceManager.GetString("SERVICE_TSADMINSERVICES", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SERVICE_TSADMINSERVICESAPP() As String
            Get
                Return ResourceManager.GetString("SERVICE_TSADMINSERVICESAPP", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SERVICE_TSADMINSERVICESCONN() As String
            Get
                Return ResourceManager.GetString("SERVICE_TSADMINSERVICESCONN", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SetAsMainCurrency() As String
            Get
                Return ResourceManager.GetString("SetAsMainCurrency", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SupportsBackColorOnlyMessage() As String
            Get
                Return ResourceManager.GetString("SupportsBackColorOnlyMessage", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property c_sep1() As String
            Get
                Return ResourceManager.GetString("c_sep1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property c_sep9() As String
            Get
                Return ResourceManager.GetString("c_sep9", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property err_Info_ImageNotSupported() As String
            Get
                Return ResourceManager.GetString("err_Info_ImageNotSupported", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property fld_Backup_Executor_SSMS() As String
            Get
                Return ResourceManager.GetString("fld_Backup_Executor_SSMS", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property s_text0193() As String
            Get
                Return ResourceManager.GetString("s_text0193", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property s_text0217() As String
            Get
                Return ResourceManager.GetString("s_text0217", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strApplication() As String
            Get
                Return ResourceManager.GetString("strApplication", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strFolderConnection() As String
            Get
                Return ResourceManager.GetString("strFolderConnection", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strInternetConnection() As String
            Get
                Return ResourceManager.GetString("strInternetConnection", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property tmpl_Backup() As String
            Get
                Return ResourceManager.GetString("tmpl_Backup", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property tmpl_Backup_Diff() As String
            Get
                Return ResourceManager.GetString("tmpl_Backup_Diff", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property tsOpcMnuAdicionar() As String
            Get
                Return ResourceManager.GetString("tsOpcMnuAdicionar", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property tsOpcMnuCampos() As String
            Get
                Return ResourceManager.GetString("tsOpcMnuCampos", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property tsOpcMnuEliminar() As String
            Get
                Return ResourceManager.GetString("tsOpcMnuEliminar", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property tsOpcMnuModificar() As String
            Get
                Return ResourceManager.GetString("tsOpcMnuModificar", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property tsOpcMnuRenombrar() As String
            Get
                Return ResourceManager.GetString("tsOpcMnuRenombrar", resourceCulture)
            End Get
        End Property

    End Module

End Namespace
