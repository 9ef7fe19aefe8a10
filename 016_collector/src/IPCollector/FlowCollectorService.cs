/*
 * Holds the collector's settings with their defaults, the binary layouts of NetFlow v9 and IPFIX
 * set and template headers, a series of fixed-size record blocks, and the log level scale.
 * FlowCollectorConfig is a serializable settings holder. Its constructor sets every property
 * except ConnectionString, which stays null, so a new instance can be used before any settings are
 * loaded. Most structs use Pack = 1, so their fields sit back to back with no padding, and a
 * struct's byte size is simply the sum of its field widths. Five blocks start with an embedded
 * CoreBlock, so each of them begins with the same 88 bytes.
 */
using System;
using System.ServiceProcess;
using System.IO;
using System.Runtime.InteropServices;
using collector;
using System.Net.Sockets;
using Ionic.Zip;

namespace IPCollector
{
	/// <summary>
	/// [Serializable] lets instances go through .NET runtime serialization. The public Filter field
	/// is serialized along with the private fields behind the properties.
	/// </summary>
	[Serializable]
	public class FlowCollectorConfig
	{
		/// <summary>
		/// The enums below give every member an explicit number, so a stored value keeps its
		/// meaning even if the members are reordered.
		/// </summary>
		public enum NewLogPeriodEnum { None = 0, EveryHour = 1, EveryDay = 2, EveryMonth = 3 };

		public enum CompressionModeEnum { None = 0, Zip = 1, Bzip = 2, Zlib = 3 };

		public enum AggregateModeEnum { None = 0, Address = 1, Network = 2 };

		public enum AggregatorTypeEnum { None = 0, ObnerenDatabase = 1, FlansysDatabase = 2, CustomDatabase = 3 };

		private string serviceID;
		public string ServiceID
		{
			get { return serviceID; }
			set { serviceID = value; }
		}

		private string ports;
		public string Ports
		{
			get { return ports; }
			set { ports = value; }
		}

		private string binLogPath;
		public string BinLogPath
		{
			get { return binLogPath; }
			set { binLogPath = value; }
		}

		private string textLogPath;
		public string TextLogPath
		{
			get { return textLogPath; }
			set { textLogPath = value; }
		}

		private long maxBinFileSize;
		public long MaxBinFileSize
		{
			get { return maxBinFileSize; }
			set { maxBinFileSize = value; }
		}

		private NewLogPeriodEnum newLogPeriod;
		public NewLogPeriodEnum NewLogPeriod
		{
			get { return newLogPeriod; }
			set { newLogPeriod = value; }
		}

		private CompressionModeEnum compressionMode;
		public CompressionModeEnum CompressionMode
		{
			get { return compressionMode; }
			set { compressionMode = value; }
		}


		private bool respectTimeZone;
		public bool RespectTimeZone
		{
			get { return respectTimeZone; }
			set { respectTimeZone = value; }
		}

		private AggregateModeEnum aggregateMode;
		public AggregateModeEnum AggregateMode
		{
			get { return aggregateMode; }
			set { aggregateMode = value; }
		}

		private AggregatorTypeEnum aggregateType;
		public AggregatorTypeEnum AggregateType
		{
			get { return aggregateType; }
			set { aggregateType = value; }
		}

		private string connectionString;
		public string ConnectionString
		{
			get { return connectionString; }
			set { connectionString = value; }
		}

		private LogLevels logLevel;
		public LogLevels LogLevel
		{
			get { return logLevel; }
			set { logLevel = value; }
		}

		private long databaseFlushInterval;
		public long DatabaseFlushInterval
		{
			get { return databaseFlushInterval; }
			set { databaseFlushInterval = value; }
		}

		private int maxRecordsInBuffer;
		public int MaxRecordsInBuffer
		{
			get { return maxRecordsInBuffer; }
			set { maxRecordsInBuffer = value; }
		}

		/// <summary>
		/// Created by the field initializer, so Filter is not null even if a constructor or
		/// deserializer never touches it.
		/// </summary>
		public collector.Filters.FlowFilter Filter = new collector.Filters.FlowFilter();

		#region Fields

		private bool onlineCharging;

		public bool OnlineCharging
		{
			get { return onlineCharging; }
			set { onlineCharging = value; }
		}

		#endregion



		public FlowCollectorConfig()
		{
			ServiceID = "";
			Ports = "9996";
			// The binary and text logs share one default folder under the machine-wide application
			// data directory, so both log kinds land side by side until one path is changed.
			BinLogPath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), @"IANetFlowCollector");
			TextLogPath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), @"IANetFlowCollector");
			AggregateType = AggregatorTypeEnum.None;
			OnlineCharging = false;
			// 200 * 1024 * 1024 = 209,715,200 bytes. This is computed in int arithmetic and stays
			// below int.MaxValue, so it widens to long without overflow.
			MaxBinFileSize = 200 * 1024 * 1024;
			NewLogPeriod = NewLogPeriodEnum.None;
			CompressionMode = CompressionModeEnum.None;
			RespectTimeZone = true;
			// New configs aggregate by network while AggregateType stays None.
			AggregateMode = AggregateModeEnum.Network;
			// Without this line the field would default to 0, which is Status. Error is 2 on the
			// LogLevels scale.
			LogLevel = LogLevels.Error;
			DatabaseFlushInterval = 3000; //ms
			MaxRecordsInBuffer = 10000;
		}

	}
}

namespace NFStructures
{
	/* Structure of header in v9*/
	[StructLayout(LayoutKind.Sequential, Pack = 1)]
	public struct V9TemplateSetHeader
	{
		public ushort flowsetID;
		public ushort flowsetLength;
	}

	/// <summary>
	/// A v9 template record is this 4-byte header followed by fieldCount V9TemplateField entries of
	/// 4 bytes each. For example, fieldCount 3 gives 4 + 3 * 4 = 16 bytes.
	/// </summary>
	[StructLayout(LayoutKind.Sequential, Pack = 1)]
	public struct V9TemplateHeader
	{
		public ushort templateId;
		public ushort fieldCount;
	}

	[StructLayout(LayoutKind.Sequential, Pack = 1)]
	public struct V9TemplateField
	{
		public ushort Type;
		public ushort Length;
	}

	/// <summary>
	/// IPFIX set header with the same 4-byte shape as the v9 flowset header: a set id followed by a
	/// length.
	/// </summary>
	[StructLayout(LayoutKind.Sequential, Pack = 1)]
	public struct IpfixFlowsetHeader
	{
		public ushort setId;
		public ushort setLength;
	}
}

#region stroct FMT

/// <summary>
/// Sum of the field widths: 14 uints (56 bytes) plus 4 ulongs (32 bytes) = 88 bytes. Pack = 1 keeps
/// each ulong right after a uint with no padding in between.
/// </summary>
[StructLayout(LayoutKind.Sequential, Pack = 1)]
internal struct CoreBlock
{
	public uint Field01;
	public uint Field02;
	public ulong Field03;
	public uint Field04;
	public uint Field05;
	public ulong Field06;
	public uint Field07;
	public uint Field08;
	public uint Field09;
	public uint Field10;
	public uint Field11;
	public uint Field12;
	public ulong Field13;
	public uint Field14;
	public uint Field15;
	public uint Field16;
	public uint Field17;
	public uint Field18;
	public uint Field19;
}

/// <summary>
/// 88 bytes of CoreBlock plus 18 uint counters (72 bytes) = 160 bytes.
/// </summary>
[StructLayout(LayoutKind.Sequential, Pack = 1)]
internal struct StatsBlock
{
	public CoreBlock InnerBlock;
	public uint Counter01;
	public uint Counter02;
	public uint Counter03;
	public uint Counter04;
	public uint Counter05;
	public uint Counter06;
	public uint Counter07;
	public uint Counter08;
	public uint Counter09;
	public uint Counter10;
	public uint Counter11;
	public uint Counter12;
	public uint Counter13;
	public uint Counter14;
	public uint Counter15;
	public uint Counter16;
	public uint Counter17;
	public uint Counter18;
}

[StructLayout(LayoutKind.Sequential, Pack = 1)]
internal struct WrapperBlock
{
	public CoreBlock InnerBlock;
}

[StructLayout(LayoutKind.Sequential, Pack = 1)]
internal struct SevenValueBlock
{
	public uint Value1;
	public uint Value2;
	public uint Value3;
	public uint Value4;
	public uint Value5;
	public uint Value6;
	public uint Value7;
}

[StructLayout(LayoutKind.Sequential, Pack = 1)]
internal struct TwoCounterBlock
{
	public uint Counter1;
	public uint Counter2;
}

/// <summary>
/// 88 bytes of CoreBlock plus 8 uints (32 bytes) and 6 ulongs (48 bytes) = 168 bytes.
/// </summary>
[StructLayout(LayoutKind.Sequential, Pack = 1)]
internal struct LargeBlock
{
	public CoreBlock InnerBlock;
	public uint Field01;
	public ulong Field02;
	public uint Field03;
	public ulong Field04;
	public uint Field05;
	public uint Field06;
	public uint Field07;
	public uint Field08;
	public uint Field09;
	public ulong Field10;
	public uint Field11;
	public ulong Field12;
	public ulong Field13;
	public ulong Field14;
}

/// <summary>
/// 5 uints and 1 ulong give 28 bytes. Without Pack = 1, Field2 could be padded to an 8-byte
/// boundary.
/// </summary>
[StructLayout(LayoutKind.Sequential, Pack = 1)]
internal struct MixedBlock
{
	public uint Field1;
	public ulong Field2;
	public uint Field3;
	public uint Field4;
	public uint Field5;
	public uint Field6;
}

[StructLayout(LayoutKind.Sequential, Pack = 1)]
internal struct InnerWrapperBlock
{
	public CoreBlock InnerBlock;
}

[StructLayout(LayoutKind.Sequential, Pack = 1)]
internal struct FiveWordBlock
{
	public uint Word1;
	public uint Word2;
	public uint Word3;
	public uint Word4;
	public uint Word5;
}

[StructLayout(LayoutKind.Sequential, Pack = 1)]
internal struct TwoFieldBlock
{
	public uint Field1;
	public uint Field2;
}

/// <summary>
/// 88 bytes of CoreBlock plus 13 uints (52 bytes) = 140 bytes.
/// </summary>
[StructLayout(LayoutKind.Sequential, Pack = 1)]
internal struct ExtendedBlock
{
	public CoreBlock InnerBlock;
	public uint Field01;
	public uint Field02;
	public uint Field03;
	public uint Field04;
	public uint Field05;
	public uint Field06;
	public uint Field07;
	public uint Field08;
	public uint Field09;
	public uint Field10;
	public uint Field11;
	public uint Field12;
	public uint Field13;
}

/// <summary>
/// The 4-byte IPFIX set header followed by two 16-bit values, 8 bytes in total.
/// </summary>
[StructLayout(LayoutKind.Sequential, Pack = 1)]
public struct IpfixSetWrapper
{
	public NFStructures.IpfixFlowsetHeader Header;
	public ushort Reserved1;
	public ushort Reserved2;
}

[StructLayout(LayoutKind.Sequential, Pack = 1)]
public struct ThreeWordBlock
{
	public uint Word1;
	public uint Word2;
	public uint Word3;
}

[StructLayout(LayoutKind.Sequential, Pack = 1)]
public struct FourWordBlock
{
	public uint Word1;
	public uint Word2;
	public uint Word3;
	public uint Word4;
}

[StructLayout(LayoutKind.Sequential, Pack = 1)]
internal struct TwoWordBlock
{
	public uint First;
	public uint Second;
}

/// <summary>
/// This struct has no StructLayout attribute, so the marshalled layout uses default packing. That
/// pads after the ushort, and Marshal.SizeOf gives 12 rather than 10.
/// </summary>
public struct TemplateEntry
{
	public ushort TemplateId;
	public uint ExporterAddress;
	public uint SourceId;
}

public struct IndexedCountBlock
{
	public uint Index;
	public int Count;
}

public struct WordPair
{
	public uint First;
	public uint Second;
}

public struct SignedPairBlock
{
	public uint Id;
	public int First;
	public int Second;

	/// <summary>
	/// Assigns all three fields, as a struct constructor in C# must do before it returns.
	/// </summary>
	public SignedPairBlock(uint id, int first, int second)
	{
		Id = id;
		First = first;
		Second = second;
	}
}

/// <summary>
/// Tag and Size come first and Offset follows them without padding. The total size depends on the
/// width of FieldType.
/// </summary>
[StructLayout(LayoutKind.Sequential, Pack = 1)]
public struct TaggedSizeBlock
{
	public FieldType Tag;
	public ushort Size;
	public uint Offset;

	// IPFIX (RFC 7011): the top bit of the element id marks an enterprise-specific element.
	public bool IsEnterprise()
	{
		// For example, tag 0x8001 masks to 0x8000 and gives true, while 0x0008 masks to 0 and
		// gives false.
		return ((ushort)Tag & 0x8000) != 0;
	}
}

[StructLayout(LayoutKind.Sequential, Pack = 1)]
public struct PortPair
{
	public ushort SourcePort;
	public ushort DestinationPort;
}

/// <summary>
/// 4 uints, 2 bytes and a ushort give 20 bytes.
/// </summary>
[StructLayout(LayoutKind.Sequential, Pack = 1)]
public struct SmallRecordBlock
{
	public uint Field1;
	public uint Field2;
	public uint Field3;
	public uint Field4;
	public byte Flag1;
	public byte Flag2;
	public ushort Field5;
}

/// <summary>
/// The fields sum to 48 bytes. The single bytes sit between the ushorts with no padding because of
/// Pack = 1.
/// </summary>
[StructLayout(LayoutKind.Sequential, Pack = 1)]
public struct LongRecordBlock
{
	public uint Field01;
	public uint Field02;
	public uint Field03;
	public ushort Field04;
	public ushort Field05;
	public uint Field06;
	public uint Field07;
	public uint Field08;
	public uint Field09;
	public ushort Field10;
	public ushort Field11;
	public byte Flag1;
	public byte Flag2;
	public byte Flag3;
	public byte Flag4;
	public ushort Field12;
	public ushort Field13;
	public byte Flag5;
	public byte Flag6;
	public ushort Field14;
}

#endregion

/// <summary>
/// Values run upward from Status = 0 to Debug = 6. Only Status is given an explicit number; each
/// later member counts up by one in declaration order.
/// </summary>
public enum LogLevels : int { Status = 0, CriticalError, Error, Warning, Info, Advice, Debug };
