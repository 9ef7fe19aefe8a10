/*
 * Describes one field of a fixed-width text record: its name, where it starts, how many characters
 * it spans, its data type and parsing options such as trimming, a stop key and a mask.
 */
using System;

namespace Model.FixedText
{
	[Serializable()]
	public class Field
	{
		private string m_Name;
		public string Name {
			get { return this.m_Name; }
			set { this.m_Name = value; }
		}

		private int m_StartPos;
		public int StartPos {
			get { return this.m_StartPos; }
			set { this.m_StartPos = value; }
		}

		private int m_Length;
		public int Length {
			get { return this.m_Length; }
			set { this.m_Length = value; }
		}

		private TypeCode m_DataType;
		public TypeCode DataType {
			get { return this.m_DataType; }
			set { this.m_DataType = value; }
		}

		private bool m_IsOptional;
		public bool IsOptional {
			get { return this.m_IsOptional; }
			set { this.m_IsOptional = value; }
		}

		private bool m_IsTrimSpaces;
		public bool IsTrimSpaces {
			get { return this.m_IsTrimSpaces; }
			set { this.m_IsTrimSpaces = value; }
		}

		private string m_StopOnKey;
		public string StopOnKey {
			get { return this.m_StopOnKey; }
			set { this.m_StopOnKey = value; }
		}

		private string m_FieldMask;
		public string FieldMask {
			get { return this.m_FieldMask; }
			set { this.m_FieldMask = value; }
		}

		/// <summary>
		/// Declared with new, so it hides rather than overrides Object.ToString; only calls made
		/// through a Field-typed reference return Name.
		/// </summary>
		public new string ToString()
		{
			return Name;
		}

		public int EndPos()
		{
			// The end position is exclusive: StartPos 10 with Length 5 gives 15, the first index
			// after the field.
			return StartPos + Length;
		}

		public Field Clone()
		{
			// A shallow copy is enough because every member is a value type or an immutable
			// string.
			return (Field)MemberwiseClone();
		}
	}
}
