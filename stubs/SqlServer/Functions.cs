// A stand-in for SQL Server for this project's tests and runs: values, conversions and the T-SQL built-in functions (as SQLite functions).
using System.Globalization;
using System.Text;
using System.Text.RegularExpressions;
using Microsoft.Data.Sqlite;

namespace SqlServerStandIn;

static class Val
{
    public const string DateFmt = "yyyy-MM-dd HH:mm:ss.fff";
    public static string Date(DateTime d) => d.ToString(DateFmt, CultureInfo.InvariantCulture);
    public static string Now() => Date(DateTime.Now);
    static readonly Regex DateRx = new(@"^\d{4}-\d{2}-\d{2} \d{2}:\d{2}:\d{2}\.\d{3}$");
    public static bool LooksLikeDate(string s) => DateRx.IsMatch(s);
    static readonly Regex LooseRx = new(@"^\d{4}-\d{2}-\d{2}([ T]\d{2}:\d{2}(:\d{2}(\.\d{1,7})?)?)?$");
    public static bool DateLike(string s) => LooseRx.IsMatch(s);

    public static object Norm(object v) => v is DBNull ? null : v switch
    {
        int i => (long)i, short s => (long)s, byte b => (long)b, bool b => b ? 1L : 0L, float f => (double)f, decimal m => (double)m,
        DateTime d => Date(d), Guid g => g.ToString().ToUpperInvariant(), _ => v
    };

    public static long ToLong(object v) => v switch
    {
        long l => l, double d => (long)Math.Truncate(d), bool b => b ? 1 : 0, string s => ParseLong(s),
        byte[] b => b.Length == 0 ? 0 : (long)new System.Numerics.BigInteger(b.Reverse().ToArray(), isUnsigned: true), _ => Convert.ToInt64(v, CultureInfo.InvariantCulture)
    };

    static long ParseLong(string s)
    {
        s = s.Trim();
        if (long.TryParse(s, NumberStyles.Integer, CultureInfo.InvariantCulture, out var l)) return l;
        if (s.Equals("true", StringComparison.OrdinalIgnoreCase)) return 1;
        if (s.Equals("false", StringComparison.OrdinalIgnoreCase)) return 0;
        if (double.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, out var d) && d == Math.Truncate(d)) return (long)d;
        throw new SqlError(245, $"Conversion failed when converting the varchar value '{s}' to data type int.");
    }

    public static double ToDouble(object v) => v switch
    {
        double d => d, long l => l, string s => double.TryParse(s.Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, out var d) ? d
            : throw new SqlError(8114, $"Error converting data type varchar to numeric."),
        _ => Convert.ToDouble(v, CultureInfo.InvariantCulture)
    };

    public static string ToStr(object v) => v switch
    {
        null => null, string s => s, double d => d.ToString("0.############", CultureInfo.InvariantCulture), byte[] b => Encoding.Unicode.GetString(b),
        IFormattable f => f.ToString(null, CultureInfo.InvariantCulture), _ => v.ToString()
    };

    public static bool TryDate(object v, out DateTime d)
    {
        d = default;
        if (v is string s)
        {
            s = s.Trim();
            string[] fmts = { "yyyy-MM-dd HH:mm:ss.FFFFFFF", "yyyy-MM-ddTHH:mm:ss.FFFFFFF", "yyyy-MM-dd HH:mm", "yyyy-MM-dd", "yyyyMMdd", "yyyyMMdd HH:mm", "yyyyMMdd HH:mm:ss", "yyyy-MM-ddTHH:mm:ss.FFFFFFFK" };
            return DateTime.TryParseExact(s, fmts, CultureInfo.InvariantCulture, DateTimeStyles.None, out d)
                || DateTime.TryParse(s, CultureInfo.InvariantCulture, DateTimeStyles.None, out d);
        }
        if (v is double or long) { d = new DateTime(1900, 1, 1).AddDays(ToDouble(v)); return true; }
        return false;
    }

    public static DateTime ToDate(object v) => TryDate(v, out var d) ? d
        : throw new SqlError(241, "Conversion failed when converting date and/or time from character string.");

    /// <summary>Converts a value to a T-SQL type (CAST/CONVERT, assignment to a typed variable).</summary>
    public static object To(object v, string type, long style = -1)
    {
        v = Norm(v);
        if (v == null || string.IsNullOrEmpty(type)) return v;
        var t = type.ToLowerInvariant().Trim(); int len = -1;
        var m = Regex.Match(t, @"^(\w+)\s*(?:\(\s*(\w+)\s*(?:,\s*(\d+))?\s*\))?");
        string b = m.Groups[1].Value;
        if (m.Groups[2].Success && int.TryParse(m.Groups[2].Value, out var l)) len = l;
        switch (b)
        {
            case "int": case "bigint": case "smallint": case "tinyint":
                if (v is string s && s.Trim() == "") return 0L;
                return ToLong(v is double d ? Math.Truncate(d) : v);
            case "bit": return v is string bs ? (bs.Equals("true", StringComparison.OrdinalIgnoreCase) ? 1L : bs.Equals("false", StringComparison.OrdinalIgnoreCase) ? 0L : ToLong(bs) != 0 ? 1L : 0L) : ToDouble(v) != 0 ? 1L : 0L;
            case "float": case "real": return ToDouble(v);
            case "decimal": case "numeric": case "money": case "smallmoney":
                {
                    double d2 = ToDouble(v); int scale = b.Contains("money") ? 4 : m.Groups[3].Success ? int.Parse(m.Groups[3].Value) : 0;
                    return (double)Math.Round((decimal)d2, scale, MidpointRounding.AwayFromZero);
                }
            case "datetime": case "smalldatetime": case "datetime2": case "datetimeoffset":
                return Date(ToDate(v));
            case "date": return Date(ToDate(v).Date);
            case "char": case "varchar": case "nchar": case "nvarchar": case "text": case "ntext": case "sysname": case "xml": case "time":
                {
                    string s2;
                    if (v is string vs && (style == 120 || style == 121 || style == 23 || style == 104 || style == 103 || style == 112 || style == 108) && TryDate(vs, out var dd))
                        v = Date(dd);
                    if (style >= 0 && v is string ds && DateLike(ds))
                    {
                        var dt = ToDate(ds);
                        s2 = style switch
                        {
                            120 or 20 => dt.ToString("yyyy-MM-dd HH:mm:ss"), 121 or 21 => dt.ToString(DateFmt), 23 => dt.ToString("yyyy-MM-dd"),
                            104 => dt.ToString("dd.MM.yyyy"), 103 => dt.ToString("dd/MM/yyyy"), 101 => dt.ToString("MM/dd/yyyy"), 112 => dt.ToString("yyyyMMdd"),
                            108 or 8 => dt.ToString("HH:mm:ss"), 114 => dt.ToString("HH:mm:ss:fff"), 126 => dt.ToString("yyyy-MM-ddTHH:mm:ss.fff"), _ => ds
                        };
                    }
                    else s2 = v is byte[] bb ? (b.StartsWith('n') ? Encoding.Unicode.GetString(bb) : Encoding.Latin1.GetString(bb)) : ToStr(v);
                    if (len == -1 && m.Groups[2].Success == false && b is "char" or "varchar" or "nchar" or "nvarchar") len = 30;
                    if (len > 0 && s2.Length > len) s2 = s2[..len];
                    if (len > 0 && b is "char" or "nchar" && s2.Length < len) s2 = s2.PadRight(len);
                    return s2;
                }
            case "binary": case "varbinary": case "image":
                return v is byte[] ? v : v is string s3 ? Encoding.Unicode.GetBytes(s3) : BitConverter.GetBytes(ToLong(v)).Reverse().ToArray();
            case "uniqueidentifier": return Guid.Parse(ToStr(v)).ToString().ToUpperInvariant();
            default: return v;
        }
    }

    public static int Compare(object a, object b)
    {
        if (a is string || b is string) return string.Compare(ToStr(a), ToStr(b), StringComparison.OrdinalIgnoreCase);
        return ToDouble(a).CompareTo(ToDouble(b));
    }
}

/// <summary>T-SQL built-ins registered on each SQLite connection of a session.</summary>
static class Functions
{
    static object N(object v) => v ?? DBNull.Value;
    static object A(object[] a, int i) => i < a.Length ? Val.Norm(a[i]) : null;

    public static void Register(SqliteConnection c, Engine e)
    {
        void F(string name, Func<object[], object> f, bool det = true) => c.CreateFunction(name, (object[] a) => N(f(a)), det);
        F("T_ADD", a =>
        {
            object x = A(a, 0), y = A(a, 1);
            if (x == null || y == null) return null;
            if (x is string xs && y is string ys) return xs + ys;
            if (x is byte[] xb && y is byte[] yb) return xb.Concat(yb).ToArray();
            if (x is string ds && Val.DateLike(ds) && y is not string) return Val.Date(Val.ToDate(ds).AddDays(Val.ToDouble(y)));
            if (x is string s1 && y is not string && !double.TryParse(s1, NumberStyles.Float, CultureInfo.InvariantCulture, out _)) return s1 + Val.ToStr(y);
            if (y is string s2 && x is not string && !double.TryParse(s2, NumberStyles.Float, CultureInfo.InvariantCulture, out _)) return Val.ToStr(x) + s2;
            if (x is long l1 && (y is long || (y is string t && long.TryParse(t, out _)))) return l1 + Val.ToLong(y);
            if (y is long l2 && x is string t2 && long.TryParse(t2, out _)) return Val.ToLong(x) + l2;
            return Val.ToDouble(x) + Val.ToDouble(y);
        });
        F("T_CAST", a => Val.To(A(a, 0), (string)A(a, 1)));
        F("T_CONVERT", a => Val.To(A(a, 1), (string)A(a, 0), a.Length > 2 && A(a, 2) != null ? Val.ToLong(A(a, 2)) : -1));
        F("T_LEN", a => A(a, 0) == null ? null : (long)Val.ToStr(A(a, 0)).TrimEnd(' ').Length);
        F("T_DATALENGTH", a => A(a, 0) switch { null => null, byte[] b => (long)b.Length, string s => (long)s.Length * 2, double => 8L, _ => 4L });
        F("T_CHARINDEX", a =>
        {
            string f = Val.ToStr(A(a, 0)), s = Val.ToStr(A(a, 1)); if (f == null || s == null) return null;
            int start = a.Length > 2 && A(a, 2) != null ? Math.Max(0, (int)Val.ToLong(A(a, 2)) - 1) : 0;
            return start > s.Length ? 0L : (long)(s.IndexOf(f, start, StringComparison.OrdinalIgnoreCase) + 1);
        });
        F("T_LEFT", a => { var s = Val.ToStr(A(a, 0)); if (s == null || A(a, 1) == null) return null; int n = (int)Math.Max(0, Val.ToLong(A(a, 1))); return s.Length <= n ? s : s[..n]; });
        F("T_RIGHT", a => { var s = Val.ToStr(A(a, 0)); if (s == null || A(a, 1) == null) return null; int n = (int)Math.Max(0, Val.ToLong(A(a, 1))); return s.Length <= n ? s : s[^n..]; });
        F("T_SUBSTRING", a =>
        {
            var v = A(a, 0); if (v == null) return null;
            long st = Val.ToLong(A(a, 1)), n = Val.ToLong(A(a, 2)); long from = Math.Max(1, st), to = st + n;
            if (v is byte[] b) return to <= from ? Array.Empty<byte>() : b.Skip((int)from - 1).Take((int)(to - from)).ToArray();
            var s = Val.ToStr(v); if (to <= from || from > s.Length) return "";
            return s.Substring((int)from - 1, (int)Math.Min(to - from, s.Length - from + 1));
        });
        F("T_GETDATE", a => Val.Now(), false);
        F("T_GETUTCDATE", a => Val.Date(DateTime.UtcNow), false);
        F("T_NEWID", a => Guid.NewGuid().ToString().ToUpperInvariant(), false);
        F("T_RAND", a => Random.Shared.NextDouble(), false);
        F("T_YEAR", a => A(a, 0) == null ? null : (long)Val.ToDate(A(a, 0)).Year);
        F("T_MONTH", a => A(a, 0) == null ? null : (long)Val.ToDate(A(a, 0)).Month);
        F("T_DAY", a => A(a, 0) == null ? null : (long)Val.ToDate(A(a, 0)).Day);
        F("T_DATEADD", a =>
        {
            if (A(a, 1) == null || A(a, 2) == null) return null;
            var d = Val.ToDate(A(a, 2)); double n = Val.ToDouble(A(a, 1)); int ni = (int)Math.Truncate(n);
            return Val.Date(Part((string)A(a, 0)) switch
            {
                "year" => d.AddYears(ni), "quarter" => d.AddMonths(3 * ni), "month" => d.AddMonths(ni), "week" => d.AddDays(7 * ni),
                "hour" => d.AddHours(ni), "minute" => d.AddMinutes(ni), "second" => d.AddSeconds(ni), "millisecond" => d.AddMilliseconds(ni), _ => d.AddDays(ni)
            });
        });
        F("T_DATEDIFF", a =>
        {
            if (A(a, 1) == null || A(a, 2) == null) return null;
            var x = Val.ToDate(A(a, 1)); var y = Val.ToDate(A(a, 2));
            return Part((string)A(a, 0)) switch
            {
                "year" => (long)(y.Year - x.Year), "quarter" => (long)((y.Year * 4 + (y.Month - 1) / 3) - (x.Year * 4 + (x.Month - 1) / 3)),
                "month" => (long)((y.Year * 12 + y.Month) - (x.Year * 12 + x.Month)), "week" => (long)Math.Floor(((y.Date - y.Date.AddDays(-(int)y.DayOfWeek)) - (x.Date - x.Date.AddDays(-(int)x.DayOfWeek))).TotalDays / 7 + (y.Date.AddDays(-(int)y.DayOfWeek) - x.Date.AddDays(-(int)x.DayOfWeek)).TotalDays / 7),
                "hour" => (long)Math.Floor((Trunc(y, 3) - Trunc(x, 3)).TotalHours), "minute" => (long)Math.Floor((Trunc(y, 2) - Trunc(x, 2)).TotalMinutes),
                "second" => (long)Math.Floor((Trunc(y, 1) - Trunc(x, 1)).TotalSeconds), "millisecond" => (long)(y - x).TotalMilliseconds,
                _ => (long)(y.Date - x.Date).TotalDays
            };
        });
        F("T_DATEPART", a => A(a, 1) == null ? null : DatePart((string)A(a, 0), Val.ToDate(A(a, 1))));
        F("T_DATENAME", a => A(a, 1) == null ? null : Part((string)A(a, 0)) switch
        {
            "month" => Val.ToDate(A(a, 1)).ToString("MMMM", CultureInfo.InvariantCulture), "weekday" => Val.ToDate(A(a, 1)).DayOfWeek.ToString(),
            _ => DatePart((string)A(a, 0), Val.ToDate(A(a, 1))).ToString()
        });
        F("T_DB_NAME", a => a.Length == 0 || A(a, 0) == null ? e.Db : Server.Query("SELECT name FROM databases WHERE database_id = $i", ("$i", Val.ToLong(A(a, 0)))).FirstOrDefault()?[0], false);
        F("T_DB_ID", a => a.Length == 0 || A(a, 0) == null ? e.DbId : Server.FindDb(Val.ToStr(A(a, 0)))?.Id, false);
        F("T_USER_NAME", a => e.UserName, false);
        F("T_USER_ID", a => e.UserName == "dbo" ? 1L : 5L, false);
        F("T_SUSER_SNAME", a => e.LoginName, false);
        F("T_SUSER_NAME", a => e.LoginName, false);
        F("T_ORIGINAL_LOGIN", a => e.LoginName, false);
        F("T_APP_NAME", a => e.AppName, false);
        F("T_HOST_NAME", a => Environment.MachineName, false);
        F("T_OBJECT_ID", a => e.ObjectId(Val.ToStr(A(a, 0))), false);
        F("T_OBJECT_NAME", a => e.ObjectName(Val.ToLong(A(a, 0))), false);
        F("T_OBJECTPROPERTY", a => e.ObjectProperty(A(a, 0), Val.ToStr(A(a, 1))), false);
        F("T_COL_LENGTH", a => e.ColLength(Val.ToStr(A(a, 0)), Val.ToStr(A(a, 1))), false);
        F("T_SERVERPROPERTY", a => Val.ToStr(A(a, 0))?.ToLowerInvariant() switch
        {
            "productversion" => "15.0.2000.5", "edition" => "Developer Edition (64-bit)", "productlevel" => "RTM", "servername" or "machinename" => Server.Name,
            "instancename" => null, "collation" => "SQL_Latin1_General_CP1_CI_AS", "engineedition" => 3L, "isclustered" => 0L, "isintegratedsecurityonly" => 0L, _ => null
        });
        F("T_DATABASEPROPERTYEX", a => Val.ToStr(A(a, 1))?.ToLowerInvariant() switch
        {
            "status" => Server.FindDb(Val.ToStr(A(a, 0))) is { } d ? (d.State == 0 ? "ONLINE" : d.State == 1 ? "RESTORING" : "OFFLINE") : null,
            "collation" => "SQL_Latin1_General_CP1_CI_AS", "recovery" => "SIMPLE", "updateability" => "READ_WRITE", "useraccess" => "MULTI_USER", _ => null
        }, false);
        F("T_ISNUMERIC", a => A(a, 0) is long or double || (A(a, 0) is string s && double.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, out _)) ? 1L : 0L);
        F("T_ISDATE", a => A(a, 0) is string s && Val.TryDate(s, out _) ? 1L : 0L);
        F("T_STR", a => A(a, 0) == null ? null : Math.Round(Val.ToDouble(A(a, 0)), a.Length > 2 ? (int)Val.ToLong(A(a, 2)) : 0).ToString("F" + (a.Length > 2 ? Val.ToLong(A(a, 2)) : 0), CultureInfo.InvariantCulture).PadLeft(a.Length > 1 ? (int)Val.ToLong(A(a, 1)) : 10));
        F("T_SPACE", a => A(a, 0) == null ? null : new string(' ', (int)Val.ToLong(A(a, 0))));
        F("T_REPLICATE", a => A(a, 0) == null ? null : string.Concat(Enumerable.Repeat(Val.ToStr(A(a, 0)), (int)Math.Max(0, Val.ToLong(A(a, 1))))));
        F("T_REVERSE", a => A(a, 0) == null ? null : new string(Val.ToStr(A(a, 0)).Reverse().ToArray()));
        F("T_STUFF", a =>
        {
            var s = Val.ToStr(A(a, 0)); if (s == null) return null; int st = (int)Val.ToLong(A(a, 1)) - 1, n = (int)Val.ToLong(A(a, 2));
            if (st < 0 || st > s.Length) return null; return s[..st] + Val.ToStr(A(a, 3)) + s[Math.Min(s.Length, st + n)..];
        });
        F("T_FLOOR", a => A(a, 0) is long l ? l : A(a, 0) == null ? null : Math.Floor(Val.ToDouble(A(a, 0))));
        F("T_CEILING", a => A(a, 0) is long l ? l : A(a, 0) == null ? null : Math.Ceiling(Val.ToDouble(A(a, 0))));
        F("T_POWER", a => A(a, 0) == null ? null : A(a, 0) is long && A(a, 1) is long ? (object)(long)Math.Pow(Val.ToDouble(A(a, 0)), Val.ToDouble(A(a, 1))) : Math.Pow(Val.ToDouble(A(a, 0)), Val.ToDouble(A(a, 1))));
        F("T_SQRT", a => A(a, 0) == null ? null : Math.Sqrt(Val.ToDouble(A(a, 0))));
        F("T_SIGN", a => A(a, 0) == null ? null : (long)Math.Sign(Val.ToDouble(A(a, 0))));
        F("T_LOG", a => A(a, 0) == null ? null : Math.Log(Val.ToDouble(A(a, 0))));
        F("T_EXP", a => A(a, 0) == null ? null : Math.Exp(Val.ToDouble(A(a, 0))));
        F("T_PI", a => Math.PI);
        F("T_ROUND", a =>
        {
            if (A(a, 0) == null) return null; int n = (int)Val.ToLong(A(a, 1)); bool trunc = a.Length > 2 && A(a, 2) != null && Val.ToLong(A(a, 2)) != 0;
            decimal d = (decimal)Val.ToDouble(A(a, 0)), f = (decimal)Math.Pow(10, n);
            decimal r = trunc ? Math.Truncate(d * f) / f : Math.Round(d * f, MidpointRounding.AwayFromZero) / f;
            return A(a, 0) is long ? (object)(long)r : (double)r;
        });
        F("T_IDENT_CURRENT", a => e.IdentCurrent(Val.ToStr(A(a, 0))), false);
        F("T_QUOTENAME", a => A(a, 0) == null ? null : "[" + Val.ToStr(A(a, 0)).Replace("]", "]]") + "]");
        F("T_HAS_DBACCESS", a => 1L);
        F("T_IS_MEMBER", a => e.UserName == "dbo" ? 1L : 0L, false);
        F("T_IS_SRVROLEMEMBER", a => e.UserName == "dbo" ? 1L : 0L, false);
        F("T_CONCAT", a => string.Concat(a.Select(x => Val.ToStr(Val.Norm(x)) ?? "")));
        F("T_CHAR", a => A(a, 0) == null ? null : ((char)Val.ToLong(A(a, 0))).ToString());
        F("T_EOMONTH", a => { var d = Val.ToDate(A(a, 0)); return Val.Date(new DateTime(d.Year, d.Month, 1).AddMonths(1).AddDays(-1)); });
        F("T_DATEFROMPARTS", a => Val.Date(new DateTime((int)Val.ToLong(A(a, 0)), (int)Val.ToLong(A(a, 1)), (int)Val.ToLong(A(a, 2)))));
        F("T_FORMAT", a => A(a, 0) is string s && Val.TryDate(s, out var d) ? d.ToString(Val.ToStr(A(a, 1)), CultureInfo.InvariantCulture) : Val.ToDouble(A(a, 0)).ToString(Val.ToStr(A(a, 1)), CultureInfo.InvariantCulture));
        F("T_PATINDEX", a =>
        {
            var p = Val.ToStr(A(a, 0)); var s = Val.ToStr(A(a, 1)); if (p == null || s == null) return null;
            var rx = "^" + Regex.Escape(p.Trim('%')).Replace("_", ".") ; var m = Regex.Match(s, Regex.Escape(p.Trim('%')).Replace("_", "."), RegexOptions.IgnoreCase);
            return m.Success ? (long)m.Index + 1 : 0L;
        });
        F("T_SCHEMA_NAME", a => "dbo"); F("T_SCHEMA_ID", a => 1L);
        F("T_TYPE_NAME", a => null); F("T_FILE_ID", a => 1L); F("T_FILE_NAME", a => null); F("T_ISJSON", a => 0L);
        c.CreateCollation("NOCASE", (x, y) => string.Compare(x, y, StringComparison.OrdinalIgnoreCase));
    }

    static DateTime Trunc(DateTime d, int level) => level switch
    {
        1 => new DateTime(d.Year, d.Month, d.Day, d.Hour, d.Minute, d.Second),
        2 => new DateTime(d.Year, d.Month, d.Day, d.Hour, d.Minute, 0),
        _ => new DateTime(d.Year, d.Month, d.Day, d.Hour, 0, 0)
    };

    public static string Part(string p) => p?.ToLowerInvariant() switch
    {
        "yy" or "yyyy" or "year" => "year", "qq" or "q" or "quarter" => "quarter", "mm" or "m" or "month" => "month", "dy" or "y" or "dayofyear" => "dayofyear",
        "dd" or "d" or "day" => "day", "wk" or "ww" or "week" => "week", "dw" or "w" or "weekday" => "weekday", "hh" or "hour" => "hour",
        "mi" or "n" or "minute" => "minute", "ss" or "s" or "second" => "second", "ms" or "millisecond" => "millisecond", _ => p?.ToLowerInvariant()
    };

    static long DatePart(string p, DateTime d) => Part(p) switch
    {
        "year" => d.Year, "quarter" => (d.Month - 1) / 3 + 1, "month" => d.Month, "dayofyear" => d.DayOfYear, "day" => d.Day,
        "week" => CultureInfo.InvariantCulture.Calendar.GetWeekOfYear(d, CalendarWeekRule.FirstDay, DayOfWeek.Sunday), "weekday" => (int)d.DayOfWeek + 1,
        "hour" => d.Hour, "minute" => d.Minute, "second" => d.Second, "millisecond" => d.Millisecond, _ => 0
    };
}
