/*
 * Runs one named collector instance as a Windows service. A FlowFileWriter and a FlowProcessor are
 * built around one shared ItemBuffer and one shared stop event. OnStart and OnContinue load the
 * instance's XML config from the common application data folder and push it into both through
 * ApplyConfig, then start the writer before the processor. Pause stops both. A reload can come as
 * custom command 129 or as a message on the named pipe, and it goes through ReloadSettings, which
 * restarts only the writer and only when its session ids changed.
 */
using System;
using System.ComponentModel;
using System.IO;
using System.ServiceProcess;
using System.Threading;
using IPCollector;

public sealed class CollectorService : ServiceBase
{
    /// <summary>
    /// Windows passes service-defined custom commands in the range 128 to 255, so 129 sits in that
    /// range. OnCustomCommand acts on this one code only.
    /// </summary>
    private const int ReloadSettingsCommand = 129;

    private IContainer components;
    private FlowCollectorConfig m_Config;
    private ItemBuffer m_Buffer;
    private FlowFileWriter m_Writer;
    private FlowProcessor m_Processor;
    private PipeServer m_PipeServer;
    private string m_DataPath;
    private string m_ConfigPath;
    private string m_InstanceName;
    /// <summary>
    /// Created unsignaled and handed to both the writer and the processor, so anything done to it
    /// reaches both. OnStop closes it after both have been stopped.
    /// </summary>
    private ManualResetEvent m_StopEvent = new ManualResetEvent(false);

    public CollectorService(string instanceName)
    {
        m_InstanceName = instanceName;
        // The service name is a resource prefix plus the instance name, which lets several
        // instances coexist. The pipe name set below is the same string.
        InitializeComponent(ErrorResources.GetErrorText16() + instanceName);
        try
        {
            m_Buffer = new ItemBuffer();
            m_Writer = new FlowFileWriter(m_Buffer, m_StopEvent);
            m_Processor = new FlowProcessor(m_Buffer, m_StopEvent);
            // Only instances whose name differs from this resource string get a pipe server.
            // Otherwise m_PipeServer stays null, which OnStart and OnStop check before using it.
            if (instanceName != MessageResources.GetMessageText07())
            {
                m_PipeServer = new PipeServer();
                // The handler ignores both the client and the message text, so any message on the
                // pipe triggers a full ReloadSettings.
                m_PipeServer.AddMessageHandler(new PipeServer.PipeMessageHandler(
                    (PipeServer.PipeClient client, string message) => { ReloadSettings(); }));
                m_PipeServer.SetPipeName(ErrorResources.GetErrorText16() + instanceName);
            }
        }
        catch (Exception ex)
        {
            // A failure here is only logged, so the object is still built. A field left null makes
            // OnStart throw at its first use, and that throw is caught there and stops the
            // service.
            Logger.LogException(StringResolver.DecodeString(-1350752267), ex);
        }
    }

    protected override void Dispose(bool disposing)
    {
        if (disposing && components != null)
        {
            components.Dispose();
        }
        base.Dispose(disposing);
    }

    private void InitializeComponent(string serviceName)
    {
        components = new Container();
        ServiceName = serviceName;
        CanPauseAndContinue = true;
    }

    protected override void OnStart(string[] args)
    {
        // This folder holds both the log and the per-instance config file. It is fixed here and
        // reused by LoadConfig.
        m_DataPath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData),
            MessageResources.GetMessageText04());
        // Logging starts at Debug so that startup steps are recorded before the config is read.
        // ApplyConfig then resets the level from the config.
        Logger.Configure(m_DataPath, m_InstanceName, LogLevels.Debug);
        Logger.LogStatusFormat<string>(ErrorResources.GetErrorText21(), m_InstanceName);
        try
        {
            if (m_PipeServer != null)
            {
                m_PipeServer.Start();
            }
            Logger.LogStatus(ErrorResources.GetErrorText11());
            LoadConfig();
            ApplyConfig();
            Logger.LogStatus(ErrorResources.GetErrorText07());
            // Both workers start only after ApplyConfig has pushed settings into them. The writer
            // starts first and is also stopped first in OnStop.
            m_Writer.Start();
            Logger.LogStatus(ErrorResources.GetErrorText06());
            m_Processor.Start();
            Logger.LogStatus(ErrorResources.GetErrorText01());
            Logger.LogStatus(ErrorResources.GetErrorText18());
            // The same instance test as in the constructor decides whether the summary is logged.
            // The last line reports MaxRecordsInBuffer only when the aggregator check passes, the
            // same check that enables the writer.
            if (m_InstanceName != MessageResources.GetMessageText07())
            {
                Logger.LogStatusFormat<string>(ErrorResources.GetErrorText03(),
                    m_Config.Filter.IsEmpty() ? ErrorResources.GetErrorText08() : ErrorResources.GetErrorText09());
                Logger.LogStatusFormat<string>(ErrorResources.GetErrorText10(), m_Config.TextLogPath);
                Logger.LogStatus(m_Config.AggregateType == FlowCollectorConfig.AggregatorTypeEnum.FlansysDatabase
                    ? string.Format(ErrorResources.GetErrorText22(), m_Config.MaxRecordsInBuffer)
                    : ErrorResources.GetErrorText12());
            }
        }
        catch (Exception ex)
        {
            // Any startup failure is logged and the service then asks to stop.
            Logger.LogException(StringResolver.DecodeString(-1350752289), ex);
            Stop();
        }
    }

    protected override void OnStop()
    {
        try
        {
            Logger.LogInfo(ErrorResources.GetErrorText24());
            // A throw in any step skips the steps after it, including closing the stop event. The
            // final status and ExitCode 0 are still set.
            m_Writer.Stop();
            Logger.LogInfo(ErrorResources.GetErrorText23());
            m_Processor.Stop();
            if (m_PipeServer != null)
            {
                m_PipeServer.Stop();
            }
            m_StopEvent.Close();
        }
        catch (Exception ex)
        {
            Logger.LogException(StringResolver.DecodeString(-1350752309), ex);
        }
        Logger.LogStatus(ErrorResources.GetErrorText20());
        ExitCode = 0;
    }

    protected override void OnPause()
    {
        // Asks the service control manager for 3000 ms more before the pause counts as timed out,
        // to cover stopping the writer and the processor.
        RequestAdditionalTime(3000);
        m_Writer.Stop();
        m_Processor.Stop();
        Logger.LogStatus(ErrorResources.GetErrorText17());
    }

    protected override void OnContinue()
    {
        try
        {
            // The config is read from disk again, so edits made while paused take effect. A
            // failure is only logged.
            LoadConfig();
            ApplyConfig();
            m_Writer.Start();
            m_Processor.Start();
            Logger.LogStatus(ErrorResources.GetErrorText19());
        }
        catch (Exception ex)
        {
            Logger.LogException(ErrorResources.GetErrorText15(), ex);
        }
    }

    protected override void OnCustomCommand(int command)
    {
        if (command == ReloadSettingsCommand)
        {
            ReloadSettings();
        }
        base.OnCustomCommand(command);
    }

    private void ReloadSettings()
    {
        bool sessionsChanged = false;
        try
        {
            Logger.LogStatus(ErrorResources.GetErrorText14());
            LoadConfig();
            // The comparison is plain string equality. For example, a writer holding "2055" and a
            // config now holding "2055,9996" differ, so the writer is restarted after its new
            // settings are applied. Equal strings apply the settings without a restart.
            string sessionIds = m_Writer.GetSessionIds();
            if (sessionIds != m_Config.Ports)
            {
                sessionsChanged = true;
            }
            ApplyWriterSettings();
            if (sessionsChanged)
            {
                Logger.LogStatus(ErrorResources.GetErrorText04());
                m_Writer.Stop();
                m_Writer.Start();
                Logger.LogStatus(ErrorResources.GetErrorText05());
            }
            // Processor settings are applied in place without a restart. Unlike ApplyConfig, this
            // path does not reset the logger level.
            ApplyProcessorSettings();
            Logger.LogStatus(ErrorResources.GetErrorText13());
        }
        catch (Exception ex)
        {
            Logger.LogException(StringResolver.DecodeString(-1350752450), ex);
        }
    }

    private void LoadConfig()
    {
        if (!DirectoryHelper.TryCreateDirectory(m_DataPath))
        {
            // The throw reaches the caller's catch, which logs it.
            throw new Exception(StringResolver.DecodeString(-1350752475));
        }
        m_ConfigPath = Path.Combine(m_DataPath, m_InstanceName + StringResolver.DecodeString(-1350752388));
        m_Config = new FlowCollectorConfig();
        // LoadFromFile is given a fresh default instance, and its result replaces m_Config.
        m_Config = XmlSerializationExtensions.LoadFromFile<FlowCollectorConfig>(m_Config, m_ConfigPath);
        // If no file exists at the path after loading, the config now in memory is saved there, so
        // a file is present for later reloads.
        if (!File.Exists(m_ConfigPath))
        {
            XmlSerializationExtensions.SaveToFile<FlowCollectorConfig>(m_Config, m_ConfigPath);
        }
    }

    private void ApplyConfig()
    {
        Logger.Configure(m_DataPath, m_InstanceName, m_Config.LogLevel);
        ApplyWriterSettings();
        ApplyProcessorSettings();
    }

    private void ApplyWriterSettings()
    {
        m_Writer.SetSessionIds(m_Config.Ports);
        m_Writer.SetFilePrefix(m_Config.ServiceID);
        m_Writer.SetOutputDirectory(m_Config.BinLogPath);
        m_Writer.SetMaxFileSize(m_Config.MaxBinFileSize);
        m_Writer.SetCompressionMode(m_Config.CompressionMode);
        m_Writer.SetNewLogPeriod(m_Config.NewLogPeriod);
        m_Writer.SetUseExtensions(m_Config.RespectTimeZone);
        m_Writer.SetFlowFilter(m_Config.Filter);
        // The writer is enabled only when the aggregator type equals this enum value.
        m_Writer.SetEnabled(m_Config.AggregateType == FlowCollectorConfig.AggregatorTypeEnum.FlansysDatabase);
    }

    private void ApplyProcessorSettings()
    {
        m_Processor.SetAggregateMode(m_Config.AggregateMode);
        m_Processor.SetStoreEnabled(m_Config.OnlineCharging);
        m_Processor.SetAggregatorType(m_Config.AggregateType);
        m_Processor.SetMaxPending(m_Config.MaxRecordsInBuffer);
        m_Processor.SetFlushInterval(m_Config.DatabaseFlushInterval);
        m_Processor.SetLabel(m_Config.ServiceID);
        m_Processor.SetConnectionString(m_Config.ConnectionString);
    }

    public void RunInteractive()
    {
        // Lets the service logic run outside the service control manager. OnStart does not read
        // its arguments.
        OnStart(new string[] { string.Empty });
    }
}
