/*
 * Keeps the application's saved settings: file formats, compare profiles, dialog options, splitter
 * strings and the last connection string. XmlSerializer reads and writes them as XML. Named
 * configurations are files "<name>.xml" under DefaultConfigPath, and FromConfiguration,
 * ToConfiguration and Configurations all resolve through that folder. GetFormatsFilter turns the
 * FileFormats list into a file dialog filter string.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Windows.Forms;
using System.IO;

using System.Xml.Serialization;
using Model.FixedText;

[Serializable()]
public class ConfigurationProfile
{
	private List<FileFormat> m_FileFormats = new List<FileFormat>();
	public List<FileFormat> FileFormats {
		get { return this.m_FileFormats; }
		set { this.m_FileFormats = value; }
	}

	private List<CompareProfile> m_CompareProfiles = new List<CompareProfile>();
	public List<CompareProfile> CompareProfiles {
		get { return this.m_CompareProfiles; }
		set { this.m_CompareProfiles = value; }
	}

	/// <summary>
	/// Public field, so XmlSerializer writes it too; a byte array is stored as base64 text.
	/// </summary>
	public byte[] SelectPBXDialogOptions;

	private int m_LastProviderTypeIndex;
	public int LastProviderTypeIndex {
		get { return this.m_LastProviderTypeIndex; }
		set { this.m_LastProviderTypeIndex = value; }
	}

	private string m_ResultSplitter;
	public string ResultSplitter {
		get { return this.m_ResultSplitter; }
		set { this.m_ResultSplitter = value; }
	}

	private string m_MainSplitter;
	public string MainSplitter {
		get { return this.m_MainSplitter; }
		set { this.m_MainSplitter = value; }
	}

	private string m_LastConnectionString = string.Empty;
	public string LastConnectionString {
		get { return this.m_LastConnectionString; }
		set { this.m_LastConnectionString = value; }
	}

	#region "Сериализация"
	public static ConfigurationProfile FromFile(string FileName)
	{
		// A missing file gives a fresh empty profile, while a file that fails to open or
		// deserialize gives null, so callers must handle both results.
		if (File.Exists(FileName)) {
            try
            {
                XmlSerializer ser = new XmlSerializer(typeof(ConfigurationProfile));
                using (TextReader tr = new StreamReader(FileName))
                    return (ConfigurationProfile)ser.Deserialize(tr);
            }
            catch
            {
                return null;
            }
		} else {
			return new ConfigurationProfile();
		}
	}
	/// <summary>
	/// Из конфигурации с именем профайла
	/// </summary>
	public static ConfigurationProfile FromConfiguration(string configname)
	{
        return FromFile(Path.Combine(DefaultConfigPath, configname + ".xml"));	
	}
	public bool ToFile(string FileName)
	{
        // Any exception while creating the writer or serializing is caught and reported as false
        // instead of being thrown.
        try
        {
            XmlSerializer ser = new XmlSerializer(typeof(ConfigurationProfile));
            TextWriter tw = new StreamWriter(FileName);
            ser.Serialize(tw, this);
            tw.Close();
            return true;
        }
        catch
        {
            return false;
        }
	}
	public bool ToConfiguration(string configname)
	{
        return ToFile(Path.Combine(DefaultConfigPath, configname + ".xml"));
	}
	public static List<string> Configurations()
	{
		List<string> lr = new List<string>();
        // Only bare names are returned, without folder or extension, so "Default.xml" yields
        // "Default"; these are the names FromConfiguration and ToConfiguration accept.
        foreach (string file in Directory.GetFiles(DefaultConfigPath, "*.xml"))
        {
            lr.Add(Path.GetFileNameWithoutExtension(file));
		}
		return lr;
	}

	public static string DefaultConfigPath {
		get {
			// Builds LocalApplicationData\<CompanyName>\Obneren\<ProductName>\Profiles and creates
			// it on every access if it is missing, so callers can read or write there directly.
			string folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), string.Format(@"{0}\{1}\{2}\Profiles",
			Application.CompanyName, "Obneren", Application.ProductName));
			if (!Directory.Exists(folder)) {
				Directory.CreateDirectory(folder);
			}
			return folder;
		}
	}

	#endregion

	internal string GetFormatsFilter()
	{
		FileFormat f = null;
		StringBuilder sb = new StringBuilder();
		foreach (FileFormat loopF in FileFormats) {
			f = loopF;
			if (sb.Length > 0)
                sb.Append("|");
			// Each format adds "Name (ext)|ext", joined by "|"; Name "CSV" with FileExtensions
			// "*.csv" gives "CSV (*.csv)|*.csv", and an empty list gives an empty string.
			sb.AppendFormat("{0} ({1})|{1}", f.Name, f.FileExtensions);
		}

		return sb.ToString();
	}
}
