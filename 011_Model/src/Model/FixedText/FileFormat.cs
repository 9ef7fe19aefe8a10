/*
 * Describes an input file format: its type, display name, extension pattern, text encoding,
 * first-row content, row and column delimiters and the ordered list of fixed-text fields. The
 * enums are stored on the object and turned into concrete values on demand. GetEncoding yields a
 * System.Text.Encoding and GetRowDelimiter yields a delimiter string. GetObnerenFileFormat
 * supplies a pseudo format, and Clone delegates copying to ObjectCloner.DeepCopy.
 */
using System;
using System.Collections.Generic;

namespace Model.FixedText
{
	[Serializable()]
	public class FileFormat
	{
		public enum EnumEncodingType
		{
			ANSI = 0,
			ASCII = 1,
			Unicode = 2,
			UTF7 = 3,
			UTF8 = 4,
			UTF32 = 5
		}

		public enum EnumFileFormat
		{
			None = 0,
			Excel = 1,
			CSV = 2,
			DBF = 3,
			MDB = 4,
			MDF = 5,
			Text = 6,
			Custom = 7
		}

		public enum EnumFirstRowContent
		{
			ColumnHeaders = 0,
			Data = 1
		}

		public enum EnumRowDelimiter
		{
			CRLF = 0,
			CR = 1,
			LF = 2,
			NULL = 3
		}

		private EnumFileFormat m_FileType;
		public EnumFileFormat FileType {
			get { return this.m_FileType; }
			set { this.m_FileType = value; }
		}

		private string m_Name;
		public string Name {
			get { return this.m_Name; }
			set { this.m_Name = value; }
		}

		private string m_FileExtensions;
		public string FileExtensions {
			get { return this.m_FileExtensions; }
			set { this.m_FileExtensions = value; }
		}

		/// <summary>
		/// Starts empty; FieldsCount reads its Count, so assigning null here makes FieldsCount
		/// throw.
		/// </summary>
		private List<Field> m_Fields = new List<Field>();
		public List<Field> Fields {
			get { return this.m_Fields; }
			set { this.m_Fields = value; }
		}

		private EnumEncodingType m_Encoding;
		public EnumEncodingType Encoding {
			get { return this.m_Encoding; }
			set { this.m_Encoding = value; }
		}

		public System.Text.Encoding GetEncoding()
		{
			// ANSI maps to the system default encoding, while UTF8 and any value outside the enum
			// fall to the default branch and give UTF-8.
			switch (m_Encoding) {
				case EnumEncodingType.ANSI:
					return System.Text.Encoding.Default;
				case EnumEncodingType.ASCII:
					return System.Text.Encoding.ASCII;
				case EnumEncodingType.Unicode:
					return System.Text.Encoding.Unicode;
				case EnumEncodingType.UTF32:
					return System.Text.Encoding.UTF32;
				case EnumEncodingType.UTF7:
					return System.Text.Encoding.UTF7;
				default:
					return System.Text.Encoding.UTF8;
			}
		}

		private EnumFirstRowContent m_FirstRowContent;
		public EnumFirstRowContent FirstRowContent {
			get { return this.m_FirstRowContent; }
			set { this.m_FirstRowContent = value; }
		}

		private EnumRowDelimiter m_RowDelimiter;
		public EnumRowDelimiter RowDelimiter {
			get { return this.m_RowDelimiter; }
			set { this.m_RowDelimiter = value; }
		}

		private string m_ColumnDelimiter;
		public string ColumnDelimiter {
			get { return this.m_ColumnDelimiter; }
			set { this.m_ColumnDelimiter = value; }
		}

		/// <summary>
		/// Computed from the Fields list rather than stored, so it always equals Fields.Count.
		/// </summary>
		public int FieldsCount {
			get { return this.m_Fields.Count; }
		}

		public override string ToString()
		{
			return Name;
		}

		public FileFormat Clone()
		{
			return ObjectCloner.DeepCopy<FileFormat>(this);
		}

		/// <summary>
		/// Pseudo format standing for the Obneren database; it has no fields, delimiters or real
		/// file extension.
		/// </summary>
		public static FileFormat GetObnerenFileFormat()
		{
			FileFormat format = new FileFormat();
			format.FileExtensions = "SQLDB";
			format.Name = "Obneren";
			// Typed as MDF with the extension text "SQLDB", so a filter built by
			// ConfigurationProfile.GetFormatsFilter lists it as "Obneren (SQLDB)|SQLDB".
			format.FileType = EnumFileFormat.MDF;
			return format;
		}

		internal string GetRowDelimiter()
		{
			// CRLF gives the two-character "\r\n"; NULL and any unlisted value give a single null
			// character.
			switch (m_RowDelimiter) {
				case EnumRowDelimiter.CR:
					return "\r";
				case EnumRowDelimiter.LF:
					return "\n";
				case EnumRowDelimiter.CRLF:
					return "\r\n";
				case EnumRowDelimiter.NULL:
				default:
					return "\0";
			}
		}
	}
}
