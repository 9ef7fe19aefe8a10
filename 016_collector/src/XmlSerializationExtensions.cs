/*
 * Extension methods that turn any object into UTF-8 XML with XmlSerializer, as a file or a string,
 * and read it back. The save methods serialize into memory first and report failure by returning
 * false or an empty string; the load methods use only the type of the value they are called on and
 * let exceptions propagate.
 */
using System.IO;
using System.Text;
using System.Xml;
using System.Xml.Serialization;

public static class XmlSerializationExtensions
{
	public static bool SaveToFile<T>(this T value, string path)
	{
		bool result;
		try
		{
			XmlSerializer xmlSerializer = new XmlSerializer(typeof(T));
			MemoryStream memoryStream = new MemoryStream();
			XmlTextWriter xmlTextWriter = new XmlTextWriter(memoryStream, Encoding.UTF8);
			xmlSerializer.Serialize(xmlTextWriter, value);
			// Closing the writer flushes it, so the memory stream holds the full document before
			// ToArray.
			xmlTextWriter.Close();
			File.WriteAllBytes(path, memoryStream.ToArray());
			result = true;
		}
		catch
		{
			result = false;
		}
		return result;
	}

	public static string SerializeToString<T>(this T value)
	{
		string result;
		try
		{
			XmlSerializer xmlSerializer = new XmlSerializer(typeof(T));
			MemoryStream memoryStream = new MemoryStream();
			XmlTextWriter xmlTextWriter = new XmlTextWriter(memoryStream, Encoding.UTF8);
			xmlSerializer.Serialize(xmlTextWriter, value);
			xmlTextWriter.Close();
			result = Encoding.UTF8.GetString(memoryStream.ToArray());
		}
		catch
		{
			result = string.Empty;
		}
		return result;
	}

	public static T LoadFromString<T>(this T value, string xml)
	{
		XmlSerializer xmlSerializer = new XmlSerializer(typeof(T));
		MemoryStream stream = new MemoryStream(Encoding.UTF8.GetBytes(xml));
		return (T)xmlSerializer.Deserialize(stream);
	}

	public static T LoadFromFile<T>(this T value, string path)
	{
		XmlSerializer xmlSerializer = new XmlSerializer(typeof(T));
		MemoryStream stream = new MemoryStream(File.ReadAllBytes(path));
		return (T)xmlSerializer.Deserialize(stream);
	}
}
