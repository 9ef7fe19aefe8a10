Imports System.Data.SqlClient
Imports IPCollector

' The host keys and names of the IP collector page, and the loading of its settings.
Partial Public Class IPCollectorEdit

    ''' <summary>
    ''' Host option, tree and toolbar keys; toolbar keys are upper case, as ToolbarPressed upper-cases
    ''' the key it gets.
    ''' </summary>
    Private Class Keys
        Public Const ConnectionString As String = "ConnectionString"
        Public Const ServerName As String = "ServerName"
        Public Const DatabaseName As String = "DatabaseName"
        Public Const IPCollectorSettings As String = "IPCollectorSettings"
        Public Const IPAddresses As String = "IPAddresses"
        Public Const DatabaseSettings As String = "DatabaseSettings"
        Public Const RestartIPCollector As String = "IPCOLLECTOR_REFRESH"
        Public Const FindAgentsNow As String = "IPCOLLECTOR_SAVE"
        ''' <summary>The Windows service of the IP collector (016).</summary>
        Public Const IPCollectorService As String = "IPCollector"
    End Class

    Private NotInheritable Class tsAdmKeys
        Public Const RestartIPCollector As String = Keys.RestartIPCollector
    End Class

    ''' <summary>The link names in the service tip's text ("Name|link text|").</summary>
    Private NotInheritable Class Names
        Public Const Database As String = "Database"
        Public Const Service As String = "Service"
        Public Const IPCollectorSettings As String = "IPCollectorSettings"
    End Class

    Private Const MsgNotSaved As String = "The settings could not be saved to {0}."

    ''' <summary>
    ''' Shows the stored settings again: reads the collector's configuration file (the defaults of a
    ''' new configuration when there is none), fills the lists with the members of their enums, and
    ''' shows the database and the service state.
    ''' </summary>
    Private Sub RestartIPCollector()
        Dim configFilePath As String = IO.Path.Combine(ObnerenCommonPath.GetQuataRoCommonFolder, "IPCollector\Config.xml")
        Dim config As New FlowCollectorConfig
        Try
            config = QuataRo.Shared.Components.SerializeExtensions.Serializer.FromXMLFile(Of FlowCollectorConfig)(config, configFilePath)
        Catch
        End Try

        cmbLogLevel.Items.Clear()
        cmbLogLevel.Items.AddRange([Enum].GetNames(GetType(LogLevels)))
        cmbCompressionMode.Items.Clear()
        cmbCompressionMode.Items.AddRange([Enum].GetNames(GetType(FlowCollectorConfig.CompressionModeEnum)))
        cmbNewLogPeriod.Items.Clear()
        cmbNewLogPeriod.Items.AddRange([Enum].GetNames(GetType(FlowCollectorConfig.NewLogPeriodEnum)))

        txtPort.Text = config.Ports
        txtLogsFolder.Text = config.BinLogPath
        chkOnlineBilling.Checked = config.OnlineCharging
        txtMaxLogSize.Text = (config.MaxBinFileSize \ (1024 * 1024)).ToString()
        chkNetworkLevelAggregation.Checked = (config.AggregateMode = FlowCollectorConfig.AggregateModeEnum.Network)
        SelectItem(cmbLogLevel, config.LogLevel.ToString())
        SelectItem(cmbCompressionMode, config.CompressionMode.ToString())
        SelectItem(cmbNewLogPeriod, config.NewLogPeriod.ToString())
        chkRespectTimeZone.Checked = config.RespectTimeZone
        txtDatabaseSaveInterval.Text = config.DatabaseFlushInterval.ToString()

        _sc = New SqlConnectionStringBuilder(If(String.IsNullOrEmpty(config.ConnectionString), _connectionString, config.ConnectionString))
        DisplayDatabaseInfo()
        CheckIPCollectorService()
        _ckHasChanged = False
    End Sub

End Class
