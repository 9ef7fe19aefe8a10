Namespace My.Resources

    ''' <summary>
    ''' The SQL statements of the move (Resources.resx, base tsMoveDatabase.Resources, which the
    ''' texts of MessageResources and the image of AppResources share). {0} is the database name.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("tsMoveDatabase.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo

        ''' <summary>Two result sets: the database, then its files (name, physical_name).</summary>
        Friend ReadOnly Property dbGetFileNames() As String
            Get
                Return ResourceManager.GetString("dbGetFileNames", Culture)
            End Get
        End Property

        Friend ReadOnly Property dbAlterDatabaseOffline() As String
            Get
                Return ResourceManager.GetString("dbAlterDatabaseOffline", Culture)
            End Get
        End Property

        Friend ReadOnly Property dbAlterLogFilePath() As String
            Get
                Return ResourceManager.GetString("dbAlterLogFilePath", Culture)
            End Get
        End Property

        Friend ReadOnly Property dbAlterFileOnline() As String
            Get
                Return ResourceManager.GetString("dbAlterFileOnline", Culture)
            End Get
        End Property

        ''' <summary>{1}: the new paths in order of the files, each as ''path'', joined by ", ".</summary>
        Friend ReadOnly Property dbAlterFilesLocation() As String
            Get
                Return ResourceManager.GetString("dbAlterFilesLocation", Culture)
            End Get
        End Property

    End Module

End Namespace
