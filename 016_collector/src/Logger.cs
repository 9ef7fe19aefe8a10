/*
 * Writes timestamped lines to one text log file through a single shared instance, dropping
 * messages above the configured level. The static helpers format text and hand it with a level to
 * WriteLine. Configure sets the directory, name, level and path; until it runs the path is null,
 * the append throws and the empty catch drops the line. Writes are serialized on one lock.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Text;
using System.Threading;

internal sealed class Logger
{
	private Logger()
	{
	}

	/// <summary>
	/// Double-checked locking: the volatile field lets the first test skip the lock once the
	/// instance exists, and the second test under the lock stops two threads that both saw null
	/// from creating two instances.
	/// </summary>
	public static Logger Instance()
	{
		if (Logger.instance == null)
		{
			object syncRoot;
			Monitor.Enter(syncRoot = Logger.instanceLock);
			try
			{
				if (Logger.instance == null)
				{
					Logger.instance = new Logger();
				}
			}
			finally
			{
				Monitor.Exit(syncRoot);
			}
		}
		return Logger.instance;
	}

	public static void Configure(string directory, string name, LogLevels level)
	{
		object syncRoot;
		// Holds the same lock Instance uses; Monitor is reentrant, so the nested Instance calls on
		// this thread do not block.
		Monitor.Enter(syncRoot = Logger.instanceLock);
		try
		{
			Logger.Instance().logName = name;
			Logger.Instance().logLevel = level;
			Logger.Instance().logDirectory = directory;
			Logger.Instance().logFilePath = Path.Combine(Logger.Instance().logDirectory, string.Format("{0}.txt", Logger.Instance().logName));
			DirectoryHelper.TryCreateDirectory(Logger.Instance().logDirectory);
		}
		finally
		{
			Monitor.Exit(syncRoot);
		}
	}

	public static void LogStatus(string message)
	{
		Logger.Instance().WriteLine(message, LogLevels.Status);
	}

	public static void LogStatusFormat<T1>(string format, T1 arg)
	{
		Logger.Instance().WriteLine(string.Format(format, arg), LogLevels.Status);
	}

	public static void LogError(string message)
	{
		Logger.Instance().WriteLine(message, LogLevels.Error);
	}

	public static void LogErrorFormat<T1>(string format, T1 arg)
	{
		Logger.Instance().WriteLine(string.Format(format, arg), LogLevels.Error);
	}

	public static void LogErrorPair<T1>(string format, T1 arg1, T1 arg2)
	{
		Logger.Instance().WriteLine(string.Format(format, arg1, arg2), LogLevels.Error);
	}

	public static void LogException(string message, Exception exception)
	{
		Logger.Instance().WriteLine(string.Format("{0} - {1}\r\n - stacktrace: {2}", message, exception.Message, exception.StackTrace), LogLevels.Error);
	}

	public static void LogCaught(Exception exception)
	{
		Logger.LogException(exception.TargetSite.Name, exception);
	}

	public static void LogCritical(string message)
	{
		Logger.Instance().WriteLine(message, LogLevels.CriticalError);
	}

	public static void LogCriticalFormat<T1>(string format, T1 arg)
	{
		Logger.Instance().WriteLine(string.Format(format, arg), LogLevels.CriticalError);
	}

	public static void LogDebug(string message)
	{
		Logger.Instance().WriteLine(message, LogLevels.Debug);
	}

	public static void LogDebugFormat<T1>(string format, T1 arg)
	{
		Logger.Instance().WriteLine(string.Format(format, arg), LogLevels.Debug);
	}

	public static void LogDebugPair<T1>(string format, T1 arg1, T1 arg2)
	{
		Logger.Instance().WriteLine(string.Format(format, arg1, arg2), LogLevels.Debug);
	}

	public static void LogWarning(string message)
	{
		Logger.Instance().WriteLine(message, LogLevels.Warning);
	}

	public static void LogInfo(string message)
	{
		Logger.Instance().WriteLine(message, LogLevels.Info);
	}

	public void WriteLine(string message, LogLevels level)
	{
		// A message passes only when its level value is at most the configured one; with the
		// default Error setting, any level whose value is above Error returns here before the lock
		// is taken.
		if (level > this.logLevel)
		{
			return;
		}
		object syncRoot;
		Monitor.Enter(syncRoot = this.writeLock);
		try
		{
			try
			{
				// 104857600 bytes is 100 MiB; past that, the file is moved to a name with a
				// yyyyMMdd_hhmmsstt stamp inserted before .txt and an empty file takes its place.
				// A failure here goes only to Debug output, so the append below still runs.
				if (File.Exists(this.logFilePath) && new FileInfo(this.logFilePath).Length > 104857600L)
				{
					File.Move(this.logFilePath, this.logFilePath.Replace(".txt", string.Format("{0}.txt", DateTime.Now.ToString("yyyyMMdd_hhmmsstt"))));
					File.WriteAllText(this.logFilePath, string.Empty, Encoding.Default);
				}
			}
			catch (Exception ex)
			{
				Debug.WriteLine(string.Format("Exception occured with message: {0}, method: {1}, message: {2}", ex.TargetSite.Module.Name, ex.TargetSite.Name, ex.Message));
			}
			try
			{
				string text = DateTime.Now + "\t" + "Status" + "\t" + message + Environment.NewLine;
				File.AppendAllText(this.logFilePath, text, Encoding.Default);
				Trace.WriteLine(text);
			}
			catch
			{
			}
		}
		finally
		{
			Monitor.Exit(syncRoot);
		}
	}

	private string logFilePath;

	private string logDirectory = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "NetFlowCollector");

	private string logName = "NetFlowCollector";

	private LogLevels logLevel = LogLevels.Error;

	private object writeLock = new object();

	private static object instanceLock = new object();

	private static volatile Logger instance = null;
}
