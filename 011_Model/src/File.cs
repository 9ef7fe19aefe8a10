/// <summary>
/// Loads call records from several sources, converts enum values to display text, and builds a
/// table for comparing calls. A grouped SQL query fills a data set with one row per parent call. An
/// importer reads fixed-width text, delimited text, spreadsheet or dBase files into a "calls" table
/// and reports progress through a combinable callback. A comparison table sets the values of a
/// master row and a slave row side by side, with their differences and a service mark. An enum
/// converter maps enum values to and from per-culture resource text, and a helper makes a free name
/// by appending a counter.
/// </summary>
internal sealed class CallReportQuery
{
   /// <summary>
   /// Receives the query result as a table named "calls". Fill adds rows to an existing table, so
   /// repeated FillCalls calls add to the rows already loaded.
   /// </summary>
   public System.Data.DataSet CallsDataSet = new System.Data.DataSet();
   /// <summary>
   /// Inserted verbatim inside "PBXID IN (...)", so it must already be a comma-separated list that
   /// is valid SQL, for example "1,2".
   /// </summary>
   public string PbxId;
   /// <summary>
   /// Only the day part is used: the query formats it as yyyyMMdd, and BETWEEN includes both the
   /// DateFrom day and the DateTo day.
   /// </summary>
   public System.DateTime DateFrom;
   public System.DateTime DateTo;
   /// <summary>
   /// Must not be null, because FillCalls reads its Length. An empty string adds no condition. Any
   /// other text is ANDed in, wrapped in parentheses, in both halves of the query.
   /// </summary>
   public string ExtraFilter;
   /// <summary>
   /// Inserted verbatim inside "CallType IN (...)" in both SELECTs, so it must be a comma-separated
   /// list that SQL accepts.
   /// </summary>
   public string CallTypes;

   public void Reset()
   {
   }

   /// <summary>
   /// Runs the formatted query on the given connection and fills CallsDataSet. The adapter opens
   /// and closes the connection if it is not already open.
   /// </summary>
   public void FillCalls(System.Data.SqlClient.SqlConnection connection)
   {
      // The first SELECT collapses all legs that share a ParentCallID into one row, summing
      // CallSeconds and Cost and taking MIN of the other columns. The second SELECT adds RecType 2
      // / CallType 7 legs with NumberA and NumberB swapped, so those calls also appear from the
      // other party's side. CallType 7 must also be in CallTypes for those legs to match. ORDER BY
      // applies to the combined UNION ALL result.
      string template = "SELECT \r\n                  MIN(NumberA) as NumberA,\r\n                  MIN(NumberB) as NumberB,\r\n                  MIN(Originator) as 'Originator',\r\n                  MIN(Terminator) as 'Terminator', \r\n                  MIN(CallDateTime) as 'CallDateTime',                   \r\n                  SUM(CallSeconds) as 'CallDuration',\r\n                  MIN(Tarif) as 'Tarif',\r\n                  SUM(Cost) as 'Cost' ,\r\n                  MIN(FromAbonent) as 'FromAbonent' \r\n             FROM {0} \r\n            WHERE CallType IN ({5}) AND \r\n                  PBXID IN ({1}) AND CallDate BETWEEN '{2:yyyyMMdd}' AND '{3:yyyyMMdd}'\r\n                  {4} \r\n            GROUP BY [ParentCallID]\r\n            UNION ALL\r\n            SELECT \r\n                  MIN(NumberB) as NumberA,\r\n                  MIN(NumberA) as NumberB,\r\n                  MIN(Originator) as 'Originator',\r\n                  MIN(Terminator) as 'Terminator', \r\n                  MIN(CallDateTime) as 'CallDateTime',                   \r\n                  SUM(CallSeconds) as 'CallDuration',\r\n                  MIN(Tarif) as 'Tarif',\r\n                  SUM(Cost) as 'Cost' ,\r\n                  MIN(FromAbonent) as 'FromAbonent' \r\n             FROM {0} \r\n            WHERE RecType=2 AND CallType=7 AND CallType IN ({5}) AND \r\n                  PBXID IN ({1}) AND CallDate BETWEEN '{2:yyyyMMdd}' AND '{3:yyyyMMdd}' AND NumberA IS NOT NULL\r\n                  {4} \r\n            GROUP BY [ParentCallID]\r\n            ORDER BY CallDateTime\r\n";
      object[] args = new object[6];
      // Becomes {0}, the FROM source in both halves of the query.
      args[0] = "viCalls";
      args[1] = PbxId;
      args[2] = DateFrom;
      args[3] = DateTo;
      // Leading space and parentheses keep the caller's filter from combining with the preceding
      // conditions by operator precedence. For example, "A=1 OR B=2" becomes " AND (A=1 OR B=2)".
      args[4] = ExtraFilter.Length > 0 ? " AND (" + ExtraFilter + ")" : "";
      args[5] = CallTypes;
      using (System.Data.SqlClient.SqlDataAdapter adapter = new System.Data.SqlClient.SqlDataAdapter(string.Format(template, args), connection))
      {
         // A timeout of zero lets the command run without a time limit, since the grouping over a
         // long date range can be slow.
         adapter.SelectCommand.CommandTimeout = 0;
         adapter.Fill(CallsDataSet, "calls");
      }
   }
}

public partial class LocalizedEnumConverter : System.ComponentModel.EnumConverter
{
   /// <summary>
   /// Source of the localized names. Keys have the form "EnumTypeName_ValueName".
   /// </summary>
   private System.Resources.ResourceManager resourceManager;
   /// <summary>
   /// Chosen once in the constructor. It switches both conversion directions between single-value
   /// handling and comma-separated flag handling.
   /// </summary>
   private bool isFlags;
   /// <summary>
   /// Set only for [Flags] enums. GetFlagValueText uses it as the list of candidate bits, in the
   /// order Enum.GetValues returns them.
   /// </summary>
   private System.Array flagValues;
   /// <summary>
   /// Caches one text-to-value lookup per culture, so resources are read only the first time a
   /// culture is used.
   /// </summary>
   private System.Collections.Generic.Dictionary<System.Globalization.CultureInfo, LocalizedEnumConverter.NameLookup> lookups = new System.Collections.Generic.Dictionary<System.Globalization.CultureInfo, LocalizedEnumConverter.NameLookup>();

   public LocalizedEnumConverter(System.Type type, System.Resources.ResourceManager resources)
      : base(type)
   {
      resourceManager = resources;
      // The inherit argument is true, so a FlagsAttribute found through inheritance also counts.
      object[] flagsAttributes = type.GetCustomAttributes(typeof(System.FlagsAttribute), true);
      isFlags = flagsAttributes.Length > 0;
      if (isFlags)
      {
         flagValues = System.Enum.GetValues(type);
      }
   }

   /// <summary>
   /// A null culture means the current culture. The lookup is built from every standard value's
   /// display text and cached. Values whose text is null are left out.
   /// </summary>
   private LocalizedEnumConverter.NameLookup GetLookup(System.Globalization.CultureInfo culture)
   {
      if (culture == null)
      {
         culture = System.Globalization.CultureInfo.CurrentCulture;
      }
      LocalizedEnumConverter.NameLookup lookup = null;
      if (!lookups.TryGetValue(culture, out lookup))
      {
         lookup = new LocalizedEnumConverter.NameLookup();
         foreach (object value in GetStandardValues())
         {
            string text = GetValueText(culture, value);
            if (text != null)
            {
               lookup.Add(text, value);
            }
         }
         lookups.Add(culture, lookup);
      }
      return lookup;
   }

   /// <summary>
   /// Looks up the key "TypeName_ValueName", for example "Color_Red" for Color.Red. If the resource
   /// manager has no string for that key, it falls back to the value's own ToString name, so the
   /// result is never null.
   /// </summary>
   private string GetValueText(System.Globalization.CultureInfo culture, object value)
   {
      System.Type type = value.GetType();
      string resourceName = string.Format("{0}_{1}", type.Name, value.ToString());
      string text = resourceManager.GetString(resourceName, culture);
      if (text == null)
      {
         text = value.ToString();
      }
      return text;
   }

   /// <summary>
   /// Tells whether exactly one bit is set. Clearing the lowest set bit with value &amp; (value-1)
   /// leaves zero only for powers of two. For example, 4 &amp; 3 = 0 gives true, while 6 &amp; 5 =
   /// 4 gives false. Zero is excluded so that a "None" member is never listed as a flag.
   /// </summary>
   private bool IsSingleBitValue(ulong value)
   {
      if (value == 0ul)
      {
         return false;
      }
      if (value == 1ul)
      {
         return true;
      }
      return (value & value - 1ul) == 0ul;
   }

   /// <summary>
   /// A combination that is itself a named member gets that member's text. Otherwise the text of
   /// each single-bit member contained in the value is joined with ", ". For example, 5 with
   /// members 1 and 4 gives "text1, text4". If no single-bit member matches, the result is null.
   /// </summary>
   private string GetFlagValueText(System.Globalization.CultureInfo culture, object value)
   {
      if (System.Enum.IsDefined(value.GetType(), value))
      {
         return GetValueText(culture, value);
      }
      // Takes the value as a 32-bit unsigned number, and each flag below the same way, so both
      // sides of the bit test use the same width.
      ulong bits = System.Convert.ToUInt32(value);
      string result = null;
      foreach (object flag in flagValues)
      {
         ulong flagBits = System.Convert.ToUInt32(flag);
         // Multi-bit members are skipped here, so a combined alias never duplicates the bits of
         // its parts in the text.
         if (IsSingleBitValue(flagBits) && (flagBits & bits) == flagBits)
         {
            string flagText = GetValueText(culture, flag);
            if (result == null)
            {
               result = flagText;
            }
            else
            {
               result = string.Format("{0}, {1}", result, flagText);
            }
         }
      }
      return result;
   }

   /// <summary>
   /// Exact match against the cached localized texts. Unknown text returns null, and the caller
   /// then falls back to the base converter.
   /// </summary>
   private object GetValue(System.Globalization.CultureInfo culture, string text)
   {
      LocalizedEnumConverter.NameLookup lookup = GetLookup(culture);
      object result = null;
      lookup.TryGetValue(text, out result);
      return result;
   }

   /// <summary>
   /// Reverses GetFlagValueText. The text is split on commas, each trimmed part is resolved through
   /// the same lookup, and the parts are ORed together. For example, "text1, text4" gives 5. One
   /// unknown part makes the whole result null. An empty string splits into one empty part, which
   /// fails unless some value's text is empty.
   /// </summary>
   private object GetFlagValue(System.Globalization.CultureInfo culture, string text)
   {
      LocalizedEnumConverter.NameLookup lookup = GetLookup(culture);
      string[] parts = text.Split(new char[] { ',' });
      ulong bits = 0ul;
      foreach (string part in parts)
      {
         object value = null;
         string name = part.Trim();
         if (!lookup.TryGetValue(name, out value))
         {
            return null;
         }
         bits |= System.Convert.ToUInt32(value);
      }
      return System.Enum.ToObject(EnumType, bits);
   }

   /// <summary>
   /// Non-string input goes straight to EnumConverter. Text that the localized lookup cannot
   /// resolve also goes to the base converter, so the enum's own member names are still accepted.
   /// </summary>
   public override object ConvertFrom(System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value)
   {
      if (!(value is string))
      {
         return base.ConvertFrom(context, culture, value);
      }
      object result = isFlags ? GetFlagValue(culture, (string)value) : GetValue(culture, (string)value);
      if (result == null)
      {
         result = base.ConvertFrom(context, culture, value);
      }
      return result;
   }

   /// <summary>
   /// Only a non-null value converted to string uses the resource text. Every other destination
   /// type, and a null value, is handled by EnumConverter.
   /// </summary>
   public override object ConvertTo(System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, System.Type destinationType)
   {
      if (value != null && destinationType == typeof(string))
      {
         string text = isFlags ? GetFlagValueText(culture, value) : GetValueText(culture, value);
         return text;
      }
      return base.ConvertTo(context, culture, value, destinationType);
   }

   /// <summary>
   /// Uses whatever converter TypeDescriptor has registered for the enum's type. The resource text
   /// is used only when that converter is this class.
   /// </summary>
   public static string ToInvariantString(System.Enum value)
   {
      System.ComponentModel.TypeConverter converter = System.ComponentModel.TypeDescriptor.GetConverter(value.GetType());
      return converter.ConvertToString(value);
   }

   /// <summary>
   /// Pairs each member, in Enum.GetValues order, with its text in the given culture through the
   /// type's registered converter. This suits filling a list control.
   /// </summary>
   public static System.Collections.Generic.List<System.Collections.Generic.KeyValuePair<System.Enum, string>> GetEnumValueNames(System.Type type, System.Globalization.CultureInfo culture)
   {
      System.Collections.Generic.List<System.Collections.Generic.KeyValuePair<System.Enum, string>> result = new System.Collections.Generic.List<System.Collections.Generic.KeyValuePair<System.Enum, string>>();
      System.ComponentModel.TypeConverter converter = System.ComponentModel.TypeDescriptor.GetConverter(type);
      foreach (System.Enum value in System.Enum.GetValues(type))
      {
         System.Collections.Generic.KeyValuePair<System.Enum, string> pair = new System.Collections.Generic.KeyValuePair<System.Enum, string>(value, converter.ConvertToString(null, culture, value));
         result.Add(pair);
      }
      return result;
   }

   public static System.Collections.Generic.List<System.Collections.Generic.KeyValuePair<System.Enum, string>> GetEnumValueNamesCurrentUi(System.Type type)
   {
      return GetEnumValueNames(type, System.Globalization.CultureInfo.CurrentUICulture);
   }
}

/// <summary>
/// Holds the comparison grid. Both profiles must be set before BuildColumns, because the column
/// captions read their Name. BuildColumns must run before AddComparisonRow, because the table is
/// created there.
/// </summary>
public sealed class CompareTable
{
   private System.Data.DataTable table;
   private CompareProfile masterProfile;
   private CompareProfile slaveProfile;

   public CompareProfile GetMasterProfile()
   {
      return masterProfile;
   }

   public void SetMasterProfile(CompareProfile profile)
   {
      masterProfile = profile;
   }

   public CompareProfile GetSlaveProfile()
   {
      return slaveProfile;
   }

   public void SetSlaveProfile(CompareProfile profile)
   {
      slaveProfile = profile;
   }

   public System.Data.DataTable GetTable()
   {
      return table;
   }

   /// <summary>
   /// Creates a new, empty table each time, so calling it again drops all rows added so far.
   /// Captions come from the string resources, formatted with the master or slave profile name
   /// where the format takes one.
   /// </summary>
   public void BuildColumns()
   {
      table = new System.Data.DataTable();

      System.Data.DataColumn masterDate = new System.Data.DataColumn("MasterDate", typeof(System.DateTime));
      masterDate.AllowDBNull = true;
      masterDate.Caption = string.Format(StringResources.HeaderDate(), GetMasterProfile().Name);
      table.Columns.Add(masterDate);

      System.Data.DataColumn slaveDate = new System.Data.DataColumn("SlaveDate", typeof(System.DateTime));
      slaveDate.AllowDBNull = true;
      slaveDate.Caption = string.Format(StringResources.HeaderDate(), GetSlaveProfile().Name);
      table.Columns.Add(slaveDate);

      System.Data.DataColumn dateDelta = new System.Data.DataColumn("DateDelta", typeof(System.TimeSpan));
      dateDelta.Caption = StringResources.HeaderDeltaTime();
      table.Columns.Add(dateDelta);

      System.Data.DataColumn masterDuration = new System.Data.DataColumn("MasterDuration", typeof(int));
      masterDuration.Caption = string.Format(StringResources.HeaderDuration(), GetMasterProfile().Name);
      table.Columns.Add(masterDuration);

      System.Data.DataColumn slaveDuration = new System.Data.DataColumn("SlaveDuration", typeof(int));
      slaveDuration.Caption = string.Format(StringResources.HeaderDuration(), GetSlaveProfile().Name);
      table.Columns.Add(slaveDuration);

      System.Data.DataColumn masterNumber = new System.Data.DataColumn("MasterDialnumber", typeof(string));
      masterNumber.Caption = string.Format(StringResources.HeaderNumber(), GetMasterProfile().Name);
      table.Columns.Add(masterNumber);

      System.Data.DataColumn slaveNumber = new System.Data.DataColumn("SlaveDialnumber", typeof(string));
      slaveNumber.Caption = string.Format(StringResources.HeaderNumber(), GetSlaveProfile().Name);
      table.Columns.Add(slaveNumber);

      System.Data.DataColumn slaveOriginalNumber = new System.Data.DataColumn("SlaveDialnumberOriginal", typeof(string));
      slaveOriginalNumber.Caption = string.Format(StringResources.HeaderOrigNumber(), GetSlaveProfile().Name);
      table.Columns.Add(slaveOriginalNumber);

      System.Data.DataColumn durationDelta = new System.Data.DataColumn("DurationDelta", typeof(System.TimeSpan));
      durationDelta.Caption = StringResources.HeaderDeltaDuration();
      table.Columns.Add(durationDelta);

      System.Data.DataColumn masterCost = new System.Data.DataColumn("MasterCost", typeof(decimal));
      masterCost.Caption = StringResources.HeaderCost();
      table.Columns.Add(masterCost);

      System.Data.DataColumn slaveCost = new System.Data.DataColumn("SlaveCost", typeof(decimal));
      slaveCost.Caption = string.Format(StringResources.HeaderCostOf(), GetSlaveProfile().Name);
      table.Columns.Add(slaveCost);

      System.Data.DataColumn costDelta = new System.Data.DataColumn("CostDelta", typeof(decimal));
      costDelta.Caption = StringResources.HeaderDeltaCost();
      table.Columns.Add(costDelta);

      System.Data.DataColumn masterSubscriber = new System.Data.DataColumn("MasterFromAbonent", typeof(string));
      masterSubscriber.Caption = StringResources.HeaderSubscriber();
      table.Columns.Add(masterSubscriber);

      // Holds the mark written by AddComparisonRow. It has no caption.
      table.Columns.Add(new System.Data.DataColumn("SERVICE", typeof(int)));
   }

   /// <summary>
   /// Copies date, duration, dial number and cost from both source rows, which must have the
   /// columns _CallDateTime, _CallDuration, _Dialnumber, _OriginalDialnumber and _Cost. It then
   /// derives the deltas and the mark. If any step throws, for example because a column is missing,
   /// the row is silently not added.
   /// </summary>
   public void AddComparisonRow(System.Data.DataRow masterRow, System.Data.DataRow slaveRow, int markState, int matchIndex)
   {
      try
      {
         System.Data.DataRow row = table.NewRow();
         row["MasterDate"] = masterRow["_CallDateTime"];
         row["SlaveDate"] = slaveRow["_CallDateTime"];
         row["MasterDuration"] = masterRow["_CallDuration"];
         row["SlaveDuration"] = slaveRow["_CallDuration"];
         row["MasterDialnumber"] = ValueConverter.ValueOrDash(masterRow["_Dialnumber"]);
         row["SlaveDialnumber"] = ValueConverter.ValueOrDash(slaveRow["_Dialnumber"]);
         row["SlaveDialnumberOriginal"] = ValueConverter.ValueOrDash(slaveRow["_OriginalDialnumber"]);
         row["MasterCost"] = masterRow["_Cost"];
         row["SlaveCost"] = slaveRow["_Cost"];
         ComputeDeltas(row);
         // Maps the mark onto SERVICE. Mark 0 (Found in MarkState) stores 1, mark 1 (NotFound)
         // stores 0, and every other mark stores 2.
         switch (markState)
         {
            case 0:
               row["SERVICE"] = 1;
               break;
            case 1:
               row["SERVICE"] = 0;
               break;
            default:
               row["SERVICE"] = 2;
               break;
         }
         table.Rows.Add(row);
      }
      catch
      {
      }
   }

   /// <summary>
   /// Recomputes the three delta columns from the values already in the row, passing the master
   /// value first each time. Being static and internal, it can be rerun after the master or slave
   /// cells are edited.
   /// </summary>
   internal static void ComputeDeltas(System.Data.DataRow row)
   {
      row["DateDelta"] = ValueConverter.SubtractDates(row["MasterDate"], row["SlaveDate"]);
      row["DurationDelta"] = ValueConverter.DifferenceAsTimeSpan(row["MasterDuration"], row["SlaveDuration"]);
      row["CostDelta"] = ValueConverter.SubtractDecimals(row["MasterCost"], row["SlaveCost"]);
   }

   public enum MarkState : int
   {
      Found = 0,
      NotFound = 1,
      MoreThenOne = 2,
      Marked = 3,
      InsertedToBase = 4,
   }
}

public static class UniqueNames
{
   /// <summary>
   /// Tries baseName plus 1, 2, 3 and so on, and returns the first candidate whose text equals no
   /// item's ToString. For example, "Date" with existing items "Date" and "Date1" gives "Date2".
   /// The base name itself is never returned from the loop, and an empty list gives "Date1".
   /// </summary>
   public static string MakeUnique<T>(string baseName, System.Collections.Generic.List<T> existing)
   {
      int counter = 0;
      bool taken = true;
      while (taken)
      {
         counter++;
         string candidate = baseName + counter.ToString();
         taken = false;
         foreach (T item in existing)
         {
            if (item.ToString() == candidate)
            {
               taken = true;
               break;
            }
         }
         if (!taken)
         {
            return candidate;
         }
      }
      return baseName;
   }
}

/// <summary>
/// SourceType picks the reader used by Import, and Format supplies field layout, encoding,
/// delimiter and header settings. Every import leaves its rows in CallData's "calls" table.
/// </summary>
internal sealed class CallsImporter
{
   public FileKind SourceType;
   public Model.FixedText.FileFormat Format;
   /// <summary>
   /// Multicast delegate, invoked with the number of lines read so far. Listeners are added and
   /// removed only through the lock-free methods below.
   /// </summary>
   private CallsImporter.ProgressCallback progressCallback;
   public System.Data.DataSet CallData = new System.Data.DataSet();

   public CallsImporter()
   {
   }

   /// <summary>
   /// Combines the listener into the current delegate and publishes it with a compare-and-swap. If
   /// another thread changed the field in the meantime, the loop retries with the new delegate, so
   /// no concurrent add or remove is lost.
   /// </summary>
   public void AddProgressListener(CallsImporter.ProgressCallback listener)
   {
      CallsImporter.ProgressCallback current = progressCallback;
      CallsImporter.ProgressCallback original;
      do
      {
         original = current;
         CallsImporter.ProgressCallback combined = (CallsImporter.ProgressCallback)System.Delegate.Combine((System.Delegate)original, (System.Delegate)listener);
         current = System.Threading.Interlocked.CompareExchange<CallsImporter.ProgressCallback>(ref progressCallback, combined, original);
      }
      while ((object)current != (object)original);
   }

   /// <summary>
   /// Same retry pattern as AddProgressListener. Removing a listener that was never added leaves
   /// the delegate unchanged.
   /// </summary>
   public void RemoveProgressListener(CallsImporter.ProgressCallback listener)
   {
      CallsImporter.ProgressCallback current = progressCallback;
      CallsImporter.ProgressCallback original;
      do
      {
         original = current;
         CallsImporter.ProgressCallback remaining = (CallsImporter.ProgressCallback)System.Delegate.Remove((System.Delegate)original, (System.Delegate)listener);
         current = System.Threading.Interlocked.CompareExchange<CallsImporter.ProgressCallback>(ref progressCallback, remaining, original);
      }
      while ((object)current != (object)original);
   }

   /// <summary>
   /// Replaces the "calls" table with an empty one. For fixed-width sources it creates one string
   /// column per format field. ImportFixedText needs those columns and does not create them itself.
   /// The other import paths rebuild the table on their own.
   /// </summary>
   public void ResetCallsTable()
   {
      if (CallData.Tables["calls"] != null)
      {
         CallData.Tables.Remove("calls");
      }
      System.Data.DataTable calls = new System.Data.DataTable("calls");
      CallData.Tables.Add(calls);
      if (SourceType == FileKind.FixedWidth)
      {
         foreach (Model.FixedText.Field field in Format.Fields)
         {
            calls.Columns.Add(new System.Data.DataColumn(field.Name, typeof(string)));
         }
      }
   }

   /// <summary>
   /// Any kind not listed, including fixed width, goes to the fixed-text reader. previewOnly
   /// reaches only that reader; delimited import is always called with preview off.
   /// </summary>
   public void Import(string path, bool previewOnly)
   {
      switch (SourceType)
      {
         case FileKind.Excel:
            ImportExcel(path);
            return;
         case FileKind.Delimited:
            // Only the first character of ColumnDelimiter is used, so the delimiter must be a
            // single non-empty character.
            ImportDelimited(path, Format.ColumnDelimiter[0], false);
            return;
         case FileKind.DBase:
            ImportDbase(path);
            return;
         default:
            ImportFixedText(path, previewOnly);
            return;
      }
   }

   public void ImportFile(string path)
   {
      Import(path, false);
   }

   /// <summary>
   /// Reads line by line. Each field is cut out of the line at its 1-based start position. Fields
   /// may be trimmed and checked against a regex mask. A row is added only when no required field
   /// failed. Any error is rethrown as a plain Exception carrying only the original message. The
   /// reader is closed in every case.
   /// </summary>
   private void ImportFixedText(string path, bool previewOnly)
   {
      System.IO.StreamReader reader = null;
      System.DateTime nextProgress = System.DateTime.MinValue;
      try
      {
         try
         {
            reader = new System.IO.StreamReader(path, Format.GetEncoding());
            bool hasError = false;
            long lineCount = 0L;
            System.Data.DataTable calls = CallData.Tables["calls"];
            // The loop body runs before the first end-of-stream check. For an empty file, ReadLine
            // returns null, every field throws, and the row is dropped unless all fields are
            // optional.
            do
            {
               // The check comes before reading, so a preview stops after 101 lines have been
               // read.
               if (previewOnly && lineCount > 100L)
               {
                  return;
               }
               hasError = false;
               System.Data.DataRow row = calls.NewRow();
               string line = reader.ReadLine();
               foreach (Model.FixedText.Field field in Format.Fields)
               {
                  try
                  {
                     // StartPos is 1-based. For example, StartPos 5 and Length 3 take characters 5
                     // to 7. A line too short for the field throws, and the catch below handles
                     // it.
                     string value = line.Substring(field.StartPos - 1, field.Length);
                     if (field.IsTrimSpaces)
                     {
                        value = value.Trim();
                     }
                     if (!string.IsNullOrEmpty(field.FieldMask))
                     {
                        System.Text.RegularExpressions.Regex mask = new System.Text.RegularExpressions.Regex(field.FieldMask);
                        // IsMatch succeeds if the pattern matches anywhere in the value, unless
                        // the pattern itself anchors. For an optional field, a mismatch leaves the
                        // cell empty without failing the row.
                        if (!mask.IsMatch(value))
                        {
                           if (!field.IsOptional)
                           {
                              hasError = true;
                           }
                           continue;
                        }
                     }
                     row[field.Name] = value;
                  }
                  catch
                  {
                     if (!field.IsOptional)
                     {
                        hasError = true;
                     }
                  }
               }
               if (!hasError)
               {
                  calls.Rows.Add(row);
               }
               lineCount++;
               // Throttles callbacks to at most one per half second. Total is passed as -1 because
               // the line count is not known in advance.
               if (progressCallback != null && nextProgress < System.DateTime.Now)
               {
                  nextProgress = System.DateTime.Now.AddSeconds(0.5);
                  progressCallback(lineCount, -1L);
               }
            }
            while (!reader.EndOfStream);
         }
         catch (System.Exception ex)
         {
            throw new System.Exception(ex.Message);
         }
      }
      finally
      {
         if (reader != null)
         {
            reader.Close();
         }
      }
   }

   /// <summary>
   /// Opens the workbook through the OLE DB provider and reads the first table that the schema
   /// lists. The first row is treated as headers only when Format says it holds column headers.
   /// </summary>
   private bool ImportExcel(string path)
   {
      string connectionString = string.Format("Provider=Microsoft.Jet.OLEDB.4.0; Data Source = {0}; Extended Properties=\"Excel 8.0;HDR={1}\"", path, Format.FirstRowContent == Model.FixedText.FileFormat.EnumFirstRowContent.ColumnHeaders ? "YES" : "NO");
      using (System.Data.OleDb.OleDbConnection connection = new System.Data.OleDb.OleDbConnection(connectionString))
      {
         try
         {
            connection.Open();
            object[] restrictions = new object[4];
            // Index 3 of the restrictions is TABLE_TYPE, so only tables are listed.
            restrictions[3] = "TABLE";
            System.Data.DataTable schema = connection.GetOleDbSchemaTable(System.Data.OleDb.OleDbSchemaGuid.Tables, restrictions);
            // Column 2 of the OLE DB tables schema is TABLE_NAME, so this is the name of the first
            // listed sheet or range.
            string sheetName = schema.Rows[0].ItemArray[2].ToString();
            string query = string.Format("SELECT * FROM [{0}]", sheetName);
            System.Data.OleDb.OleDbDataAdapter adapter = new System.Data.OleDb.OleDbDataAdapter(query, connection);
            // The old table is removed first, so Fill creates the columns from the sheet instead
            // of merging them into the previous layout.
            if (CallData.Tables["calls"] != null)
            {
               CallData.Tables.Remove("calls");
            }
            adapter.Fill(CallData, "calls");
            return true;
         }
         finally
         {
            if (connection.State != System.Data.ConnectionState.Closed)
            {
               connection.Close();
            }
         }
      }
   }

   /// <summary>
   /// Parse errors skip to the next line, and short records get empty strings. The file is always
   /// read with the system default encoding, not Format's encoding.
   /// </summary>
   private bool ImportDelimited(string path, char delimiter, bool previewOnly)
   {
      using (QuataRo.Framework.IO.Csv.CsvReader reader = new QuataRo.Framework.IO.Csv.CsvReader(new System.IO.StreamReader(path, System.Text.Encoding.Default), Format.FirstRowContent == Model.FixedText.FileFormat.EnumFirstRowContent.ColumnHeaders, delimiter))
      {
         reader.DefaultParseErrorAction = QuataRo.Framework.IO.Csv.ReadErrorPolicy.AdvanceToNextLine;
         reader.MissingFieldAction = QuataRo.Framework.IO.Csv.EmptyValueMode.ReplaceByEmpty;
         if (CallData.Tables["calls"] != null)
         {
            CallData.Tables.Remove("calls");
         }
         System.Data.DataTable calls = CallData.Tables.Add("calls");
         string[] headers = reader.GetFieldHeaders();
         // Without a header row, columns are named c0, c1 and so on, up to the reader's field
         // count.
         if (headers.Length == 0)
         {
            headers = new string[reader.FieldCount];
            for (int i = 0; i < headers.Length; i++)
            {
               headers[i] = "c" + i.ToString();
            }
         }
         foreach (string header in headers)
         {
            try
            {
               calls.Columns.Add(new System.Data.DataColumn(header));
            }
            catch
            {
               System.Collections.Generic.List<string> existingNames = new System.Collections.Generic.List<string>();
               foreach (System.Data.DataColumn column in calls.Columns)
               {
                  existingNames.Add(column.ColumnName);
               }
               calls.Columns.Add(new System.Data.DataColumn(UniqueNames.MakeUnique<string>(header, existingNames)));
            }
         }
         // One buffer is reused for every record. Rows.Add copies its values into the new row, so
         // overwriting the buffer on the next record does not change earlier rows.
         string[] values = new string[reader.FieldCount];
         long rowCount = 0L;
         while (reader.ReadNextRecord())
         {
            // As in the fixed-text reader, a preview stops once 101 rows have been added.
            if (previewOnly && rowCount > 100L)
            {
               return true;
            }
            reader.CopyCurrentRecordTo(values);
            calls.Rows.Add((object[])values);
            rowCount++;
         }
      }
      return true;
   }

   private bool ImportDbase(string path)
   {
      // The dBase provider treats the folder as the database and each file in it as a table. The
      // directory goes into Data Source, and the file name without its extension becomes the table
      // name in the query.
      string connectionString = string.Format("Provider=Microsoft.Jet.OLEDB.4.0; Data Source = {0}; Extended Properties=DBASE III", System.IO.Path.GetDirectoryName(path));
      using (System.Data.OleDb.OleDbConnection connection = new System.Data.OleDb.OleDbConnection(connectionString))
      {
         try
         {
            connection.Open();
            object[] restrictions = new object[4];
            restrictions[3] = "TABLE";
            connection.GetOleDbSchemaTable(System.Data.OleDb.OleDbSchemaGuid.Tables, restrictions);
            string tableName = System.IO.Path.GetFileNameWithoutExtension(path);
            string query = string.Format("SELECT * FROM [{0}]", tableName);
            System.Data.OleDb.OleDbDataAdapter adapter = new System.Data.OleDb.OleDbDataAdapter(query, connection);
            if (CallData.Tables["calls"] != null)
            {
               CallData.Tables.Remove("calls");
            }
            adapter.Fill(CallData, "calls");
            return true;
         }
         finally
         {
            if (connection.State != System.Data.ConnectionState.Closed)
            {
               connection.Close();
            }
         }
      }
   }

   /// <summary>
   /// Reports progress. processed counts lines read so far. The fixed-text reader passes -1 as
   /// total.
   /// </summary>
   public delegate void ProgressCallback(long processed, long total);
}
