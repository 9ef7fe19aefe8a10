/*
 * Holds the settings that describe how to read call records from one source for comparison. These
 * cover which columns carry the originator, the dialed number, the date, the time parts, the
 * duration and the cost, how those values are formatted, the dialing codes used to normalize
 * numbers, and integer tolerances for matching start times and durations. Each setting is a plain
 * field behind a get/set property with no validation. GetObnerenProfile fills one from
 * AppState.LastPBX and fixed column names, and Clone hands copying to ObjectCloner.DeepCopy.
 */
using System;
using System.Collections.Generic;
using System.Threading;
using System.Xml.Serialization;

[Serializable()]
public class CompareProfile
{

	/// <summary>
	/// Display name of the profile; ToString returns it, so lists and combo boxes that show the
	/// object show this text.
	/// </summary>
	private string m_Name;
	public string Name {
		get { return this.m_Name; }
		set { this.m_Name = value; }
	}
	
	/// <summary>
	///Стрринг с кодом междугоролной связи
	/// </summary>
	[XmlAttribute("LongDistanceCode")]
	private string m_LongDistanceCode;
	public string LongDistanceCode {
		get { return this.m_LongDistanceCode; }
		set { this.m_LongDistanceCode = value; }
	}
	/// <summary>
	///Стрринг с префиксом междугородной связи
	///</summary>
	[XmlAttribute("InternationalCode")]
	private string m_InternationalCode;
	public string InternationalCode {
		get { return this.m_InternationalCode; }
		set { this.m_InternationalCode = value; }
	}
	///<summary>
	///Стрринг с кодом страны
	///</summary>
	private string m_CountryCode;
	public string CountryCode {
		get { return this.m_CountryCode; }
		set { this.m_CountryCode = value; }
	}
	///<summary>
	///Стрринг с кодом области
	///</summary>
	private string m_RegionCode;
	public string RegionCode {
		get { return this.m_RegionCode; }
		set { this.m_RegionCode = value; }
	}
	///<summary>
	///Стрринг с кодом города
	///</summary>
	private string m_CityCode;
	public string CityCode {
		get { return this.m_CityCode; }
		set { this.m_CityCode = value; }
	}
	
	private string m_OriginatorColumn;
	///<summary>
	///Стрринг с именем источника события
	///</summary>
	public string OriginatorColumn {
		get { return this.m_OriginatorColumn; }
		set { this.m_OriginatorColumn = value; }
	}

	private string m_NumberColumn;
	public string NumberColumn {
		get { return this.m_NumberColumn; }
		set { this.m_NumberColumn = value; }
	}

	/// <summary>
	/// Flag for whether dialed numbers include the long-distance part; the built-in profile sets it
	/// to true.
	/// </summary>
	private bool m_NumberIncludeLongDistance;
	public bool NumberIncludeLongDistance {
		get { return this.m_NumberIncludeLongDistance; }
		set { this.m_NumberIncludeLongDistance = value; }
	}

	/// <summary>
	/// Starts as an empty list so callers can add prefixes straight away; the setter accepts any
	/// list, including null, which then replaces it.
	/// </summary>
	private List<NumberPrefix> m_prefixesList = new List<NumberPrefix>();
	public List<NumberPrefix> PrefixesList {
		get { return this.m_prefixesList; }
		set { this.m_prefixesList = value; }
	}

	private string m_DateTimeColumn;
	public string DateTimeColumn {
		get { return this.m_DateTimeColumn; }
		set { this.m_DateTimeColumn = value; }
	}

    /// <summary>
    /// Selects how DateTimeColumn is parsed; the built-in profile uses enumDateFormat.DateTime and
    /// sets TimeColumn to an empty string.
    /// </summary>
    private enumDateFormat m_DateTimeFormat;
    public enumDateFormat DateTimeFormat
	{
		get { return this.m_DateTimeFormat; }
		set { this.m_DateTimeFormat = value; }
	}

	private bool m_DateTimeNoSeparators;
	public bool DateTimeNoSeparators {
		get { return this.m_DateTimeNoSeparators; }
		set { this.m_DateTimeNoSeparators = value; }
	}

	private enumTimeFormat m_TimeFormat;
	public enumTimeFormat TimeFormat {
		get { return this.m_TimeFormat; }
		set { this.m_TimeFormat = value; }
	}

	/// <summary>
	/// Separate hour, minute and second columns; the built-in profile never sets them, so there all
	/// three stay null.
	/// </summary>
	private string m_TimeHourColumn;
	public string TimeHourColumn {
		get { return this.m_TimeHourColumn; }
		set { this.m_TimeHourColumn = value; }
	}

	private string m_TimeMinuteColumn;
	public string TimeMinuteColumn {
		get { return this.m_TimeMinuteColumn; }
		set { this.m_TimeMinuteColumn = value; }
	}

	private string m_TimeSecondColumn;
	public string TimeSecondColumn {
		get { return this.m_TimeSecondColumn; }
		set { this.m_TimeSecondColumn = value; }
	}

	private string m_TimeColumn;
	public string TimeColumn {
		get { return this.m_TimeColumn; }
		set { this.m_TimeColumn = value; }
	}

	private string m_DurationColumn;
	public string DurationColumn {
		get { return this.m_DurationColumn; }
		set { this.m_DurationColumn = value; }
	}

    private enumDurationFormat m_DurationFormat;
    public enumDurationFormat DurationFormat
	{
		get { return this.m_DurationFormat; }
		set { this.m_DurationFormat = value; }
	}

	private string m_CostColumn;
	public string CostColumn {
		get { return this.m_CostColumn; }
		set { this.m_CostColumn = value; }
	}

	/// <summary>
	/// Holds the characters accepted as decimal separators in the cost column; the Obneren
	/// profile uses the current culture's separator.
	/// </summary>
	private string m_CostDelimiters;
	public string CostDelimiters {
		get { return this.m_CostDelimiters; }
		set { this.m_CostDelimiters = value; }
	}

  /// <summary>
  /// These correction, deviation and step values are plain ints that default to 0 and are not
  /// checked here; the built-in profile leaves every one of them, StepsCount included, at 0.
  /// </summary>
  private int m_StartTimeCorrection;
  public int StartTimeCorrection 
  {
    get { return this.m_StartTimeCorrection; }
    set { this.m_StartTimeCorrection = value; }
  }

  private int m_StartTimeDeviationMin;
  public int StartTimeDeviationMin
	{
    get { return this.m_StartTimeDeviationMin; }
		set { this.m_StartTimeDeviationMin = value; }
	}

	private int m_StartTimeDeviationStep;
  public int StartTimeDeviationStep
	{
    get { return this.m_StartTimeDeviationStep; }
		set { this.m_StartTimeDeviationStep = value; }
	}

	private int m_DurationCorrection;
  public int DurationCorrection
	{
    get { return this.m_DurationCorrection; }
		set { this.m_DurationCorrection = value; }
	}

	private int m_DurationTimeDeviationMin;
  public int DurationTimeDeviationMin
	{
    get { return this.m_DurationTimeDeviationMin; }
		set { this.m_DurationTimeDeviationMin = value; }
	}

	private int m_DurationTimeDeviationStep;
  public int DurationTimeDeviationStep
	{
    get { return this.m_DurationTimeDeviationStep; }
		set { this.m_DurationTimeDeviationStep = value; }
	}

	private int m_StepsCount;
  public int StepsCount
	{
    get { return this.m_StepsCount; }
		set { this.m_StepsCount = value; }
	}

  /// <summary>
  /// Copying is delegated to ObjectCloner.DeepCopy, with the result typed as CompareProfile.
  /// </summary>
  public CompareProfile Clone()
  {
    return ObjectCloner.DeepCopy<CompareProfile>(this);
  }

  /// <summary>
  /// Returns the stored name, which is null for a profile whose Name was never set.
  /// </summary>
  public override string ToString()
  {
    return this.m_Name;
  }

    /// <summary>
    /// Builds the profile describing the call-accounting database itself, taking the codes from the
    /// running Obneren state.
    /// </summary>
    public static CompareProfile GetObnerenProfile()
    {
        CompareProfile profile = new CompareProfile();

        profile.Name = "Obneren";

        // Every code comes from AppState.LastPBX, so that object must exist before this call or
        // the access throws; CityCode reuses the regional code rather than a separate city value.
        profile.RegionCode = AppState.LastPBX.GetRegionalCode();
        profile.LongDistanceCode = AppState.LastPBX.GetLongDistanceCode();
        // InternationalCode is the long-distance code followed directly by the international code
        // as a string concatenation, so for example "8" and "10" give "810".
        profile.InternationalCode = AppState.LastPBX.GetLongDistanceCode() + AppState.LastPBX.GetInternationalCode();
        profile.CountryCode = AppState.LastPBX.GetCountryCode();
        profile.CityCode = AppState.LastPBX.GetRegionalCode();
        profile.OriginatorColumn = "NumberA";
        profile.NumberColumn = "NumberB";
        profile.NumberIncludeLongDistance = true;
        profile.DateTimeColumn = "CallDateTime";
        profile.DateTimeFormat = enumDateFormat.DateTime;
        // No separate time column is named; CallDateTime is read with the DateTime format.
        profile.TimeColumn = "";
        profile.DateTimeNoSeparators = false;
        profile.TimeFormat = enumTimeFormat.Auto; 
        profile.DurationColumn = "CallDuration";
        // Durations in CallDuration are read as a count of seconds, so a value of 125 means 2
        // minutes 5 seconds.
        profile.DurationFormat = enumDurationFormat.SecondsCount;
        profile.CostColumn = "Cost";
        // The decimal separator follows the culture of the calling thread, so a profile built
        // under a comma-decimal culture gets "," and one built under en-US gets ".".
        profile.CostDelimiters = Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator;

        return profile;
    }
}
