// Stand-in for the QuataRo.Framework CSV reader (QuataRo.Framework.IO.Csv.CsvReader), written from its callers in 010
// and 017: reads delimited records from a TextReader, with an optional header row, quoted fields (the delimiter, line
// breaks and doubled quotes inside quotes) and trimmed unquoted values. Empty lines are skipped.
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;

namespace QuataRo.Framework.IO.Csv
{
    public class MalformedCsvException : Exception
    {
        public MalformedCsvException(string message) : base(message) { }
    }

    /// <summary>What ReadNextRecord does with a record of the wrong field count (011).</summary>
    public enum ReadErrorPolicy
    {
        ThrowException,
        AdvanceToNextLine
    }

    /// <summary>What a record with fewer fields gets in the missing ones (011).</summary>
    public enum EmptyValueMode
    {
        ParseError,
        ReplaceByEmpty
    }

    public class CsvReader : IDisposable
    {
        public const char DefaultDelimiter = ',';
        public const char DefaultQuote = '"';

        private readonly TextReader reader;
        private string[] headers;
        private string[] fields;
        private int fieldCount = -1;

        public CsvReader(TextReader reader, bool hasHeaders) : this(reader, hasHeaders, DefaultDelimiter, DefaultQuote) { }
        public CsvReader(TextReader reader, bool hasHeaders, char delimiter) : this(reader, hasHeaders, delimiter, DefaultQuote) { }

        public CsvReader(TextReader reader, bool hasHeaders, char delimiter, char quote)
        {
            this.reader = reader ?? throw new ArgumentNullException(nameof(reader));
            HasHeaders = hasHeaders;
            Delimiter = delimiter;
            Quote = quote;
        }

        public bool HasHeaders { get; }
        public char Delimiter { get; }
        public char Quote { get; }

        /// <summary>Index of the current data record, -1 before the first.</summary>
        public long CurrentRecordIndex { get; private set; } = -1;

        /// <summary>Number of fields per record: the header's, else the first record's.</summary>
        public int FieldCount
        {
            get { EnsureHeaders(); return fieldCount; }
        }

        public string[] GetFieldHeaders()
        {
            EnsureHeaders();
            return headers == null ? new string[0] : (string[])headers.Clone();
        }

        public int GetFieldIndex(string header)
        {
            EnsureHeaders();
            return headers == null ? -1 : Array.FindIndex(headers, h => string.Equals(h, header, StringComparison.OrdinalIgnoreCase));
        }

        public string this[int field]
        {
            get
            {
                if (fields == null) throw new InvalidOperationException("No current record; call ReadNextRecord first.");
                if (field < 0 || field >= fields.Length) throw new ArgumentOutOfRangeException(nameof(field));
                return fields[field];
            }
        }

        public string this[string header]
        {
            get
            {
                int i = GetFieldIndex(header);
                if (i < 0) throw new ArgumentException("Unknown field header: " + header, nameof(header));
                return this[i];
            }
        }

        public ReadErrorPolicy DefaultParseErrorAction { get; set; }
        public EmptyValueMode MissingFieldAction { get; set; }

        public bool ReadNextRecord()
        {
            EnsureHeaders();
            string[] record = ReadRecord();
            if (record == null) { fields = null; return false; }
            if (fieldCount < 0) fieldCount = record.Length;
            if (record.Length < fieldCount && MissingFieldAction == EmptyValueMode.ReplaceByEmpty)
            {
                int given = record.Length;
                Array.Resize(ref record, fieldCount);
                for (int i = given; i < fieldCount; i++) record[i] = string.Empty;
            }
            if (record.Length != fieldCount && DefaultParseErrorAction == ReadErrorPolicy.AdvanceToNextLine)
                return ReadNextRecord();
            if (record.Length != fieldCount)
                throw new MalformedCsvException(string.Format("Record {0} has {1} fields, {2} expected.", CurrentRecordIndex + 1, record.Length, fieldCount));
            fields = record;
            CurrentRecordIndex++;
            return true;
        }

        /// <summary>Copies the fields of the current record into array.</summary>
        public void CopyCurrentRecordTo(string[] array)
        {
            if (fields == null) throw new InvalidOperationException("No current record; call ReadNextRecord first.");
            fields.CopyTo(array, 0);
        }

        private bool headersRead;

        private void EnsureHeaders()
        {
            if (headersRead) return;
            headersRead = true;
            if (HasHeaders)
            {
                headers = ReadRecord() ?? new string[0];
                fieldCount = headers.Length;
            }
            else if (fieldCount < 0)
            {
                // Without headers the first record fixes the field count: read it ahead and keep it.
                string[] first = ReadRecord();
                if (first != null) { fieldCount = first.Length; pending = first; }
                else fieldCount = 0;
            }
        }

        private string[] pending;

        /// <summary>Reads one record, or Nothing at the end of the input.</summary>
        private string[] ReadRecord()
        {
            if (pending != null) { string[] p = pending; pending = null; return p; }
            int c;
            // Skip empty lines.
            while ((c = reader.Peek()) == '\r' || c == '\n') reader.Read();
            if (c < 0) return null;

            var result = new List<string>();
            var value = new StringBuilder();
            bool quoted = false, inQuotes = false;
            while (true)
            {
                c = reader.Read();
                if (inQuotes)
                {
                    if (c < 0) break;
                    if (c == Quote)
                    {
                        if (reader.Peek() == Quote) { reader.Read(); value.Append(Quote); }
                        else inQuotes = false;
                    }
                    else value.Append((char)c);
                    continue;
                }
                if (c < 0 || c == '\n' || c == '\r' || c == Delimiter)
                {
                    result.Add(quoted ? value.ToString() : value.ToString().Trim());
                    value.Clear();
                    quoted = false;
                    if (c == Delimiter) continue;
                    if (c == '\r' && reader.Peek() == '\n') reader.Read();
                    return result.ToArray();
                }
                if (c == Quote && value.ToString().Trim().Length == 0 && !quoted)
                {
                    value.Clear();
                    quoted = inQuotes = true;
                    continue;
                }
                if (quoted && char.IsWhiteSpace((char)c)) continue;
                value.Append((char)c);
            }
            result.Add(value.ToString());
            return result.ToArray();
        }

        public void Dispose() => reader.Dispose();
    }
}
