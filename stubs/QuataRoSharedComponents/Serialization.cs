// Replacement of the vendor's QuataRo.Shared.Components serialization helpers: copying an object's public state
// onto another, deep clones, XML files, and a dictionary that XmlSerializer can write.
using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Runtime.Serialization.Formatters.Binary;
using System.Xml;
using System.Xml.Schema;
using System.Xml.Serialization;

namespace QuataRo.Shared.Components.SerializeExtensions
{
    public static class CloneExtensions
    {
        /// <summary>Copies every public writable property and public field of source onto target.</summary>
        public static void CopyTo<T>(this T source, T target)
        {
            if (source == null || target == null) return;
            Type type = source.GetType();
            if (!type.IsInstanceOfType(target)) type = typeof(T);
            foreach (PropertyInfo p in type.GetProperties(BindingFlags.Public | BindingFlags.Instance))
            {
                if (p.CanRead && p.CanWrite && p.GetIndexParameters().Length == 0)
                    p.SetValue(target, p.GetValue(source, null), null);
            }
            foreach (FieldInfo f in type.GetFields(BindingFlags.Public | BindingFlags.Instance))
            {
                if (!f.IsInitOnly) f.SetValue(target, f.GetValue(source));
            }
        }

        /// <summary>A copy of a serializable object graph, sharing nothing with the original.</summary>
        public static T DeepClone<T>(this T source)
        {
            if (source == null) return default(T);
            BinaryFormatter formatter = new BinaryFormatter();
            using (MemoryStream ms = new MemoryStream())
            {
                formatter.Serialize(ms, source);
                ms.Position = 0;
                return (T)formatter.Deserialize(ms);
            }
        }
    }

    public static class Serializer
    {
        public static T FromXMLFile<T>(string fileName)
        {
            XmlSerializer xs = new XmlSerializer(typeof(T));
            using (FileStream fs = File.OpenRead(fileName))
                return (T)xs.Deserialize(fs);
        }

        /// <summary>The object read from the file; the given one when the file does not exist.</summary>
        public static T FromXMLFile<T>(T defaultValue, string fileName)
        {
            return File.Exists(fileName) ? FromXMLFile<T>(fileName) : defaultValue;
        }

        /// <summary>Writes the object to the file (creating its folder); false when that fails.</summary>
        public static bool ToXMLFile<T>(T value, string fileName)
        {
            try
            {
                string dir = Path.GetDirectoryName(Path.GetFullPath(fileName));
                if (!Directory.Exists(dir)) Directory.CreateDirectory(dir);
                XmlSerializer xs = new XmlSerializer(value != null ? value.GetType() : typeof(T));
                using (FileStream fs = File.Create(fileName))
                    xs.Serialize(fs, value);
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }
    }
}

namespace QuataRo.Shared.Components.General
{
    /// <summary>A dictionary written by XmlSerializer as item elements holding a key and a value element.</summary>
    [XmlRoot("dictionary")]
    public class SerializableDictionary<TKey, TValue> : Dictionary<TKey, TValue>, IXmlSerializable
    {
        public XmlSchema GetSchema() { return null; }

        public void ReadXml(XmlReader reader)
        {
            XmlSerializer keySer = new XmlSerializer(typeof(TKey));
            XmlSerializer valueSer = new XmlSerializer(typeof(TValue));
            bool empty = reader.IsEmptyElement;
            reader.Read();
            if (empty) return;
            while (reader.NodeType != XmlNodeType.EndElement)
            {
                reader.ReadStartElement("item");
                reader.ReadStartElement("key");
                TKey key = (TKey)keySer.Deserialize(reader);
                reader.ReadEndElement();
                reader.ReadStartElement("value");
                TValue value = (TValue)valueSer.Deserialize(reader);
                reader.ReadEndElement();
                Add(key, value);
                reader.ReadEndElement();
                reader.MoveToContent();
            }
            reader.ReadEndElement();
        }

        public void WriteXml(XmlWriter writer)
        {
            XmlSerializer keySer = new XmlSerializer(typeof(TKey));
            XmlSerializer valueSer = new XmlSerializer(typeof(TValue));
            foreach (KeyValuePair<TKey, TValue> kv in this)
            {
                writer.WriteStartElement("item");
                writer.WriteStartElement("key");
                keySer.Serialize(writer, kv.Key);
                writer.WriteEndElement();
                writer.WriteStartElement("value");
                valueSer.Serialize(writer, kv.Value);
                writer.WriteEndElement();
                writer.WriteEndElement();
            }
        }
    }
}

namespace QuataRo.Shared.CSV
{
    /// <summary>Writes the rows of a data reader as CSV text (a header line of column names, then one line per row).</summary>
    public class CSVWriter
    {
        public class CsvWriterEventHandlerProgress : EventArgs
        {
            public CsvWriterEventHandlerProgress(int position, int maxPosition) { Position = position; MaxPosition = maxPosition; }
            public int Position { get; private set; }
            public int MaxPosition { get; private set; }
        }

        public delegate void ProgressEventHandler(object sender, CsvWriterEventHandlerProgress e);

        public event ProgressEventHandler Progress;

        public TextWriter Stream { get; set; }
        public char Separator { get; set; } = ';';

        public void Write(System.Data.IDataReader reader)
        {
            string[] values = new string[reader.FieldCount];
            for (int i = 0; i < reader.FieldCount; i++) values[i] = Quote(reader.GetName(i));
            Stream.WriteLine(string.Join(Separator.ToString(), values));
            int row = 0;
            while (reader.Read())
            {
                for (int i = 0; i < reader.FieldCount; i++)
                {
                    object v = reader.GetValue(i);
                    values[i] = v == null || v is DBNull ? string.Empty :
                        Quote(Convert.ToString(v, System.Globalization.CultureInfo.InvariantCulture));
                }
                Stream.WriteLine(string.Join(Separator.ToString(), values));
                row++;
                if (Progress != null && row % 100 == 0) Progress(this, new CsvWriterEventHandlerProgress(row, 0));
            }
            Stream.Flush();
            if (Progress != null) Progress(this, new CsvWriterEventHandlerProgress(row, row));
        }

        private string Quote(string s)
        {
            if (s.IndexOf(Separator) >= 0 || s.IndexOf('"') >= 0 || s.IndexOf('\n') >= 0 || s.IndexOf('\r') >= 0)
                return "\"" + s.Replace("\"", "\"\"") + "\"";
            return s;
        }
    }
}
