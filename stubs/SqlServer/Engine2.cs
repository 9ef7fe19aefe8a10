// A stand-in for SQL Server for this project's tests and runs: procedures, DDL, system procedures and bulk load.
using System.Text;
using System.Text.RegularExpressions;
using Microsoft.Data.Sqlite;

namespace SqlServerStandIn;

partial class Engine
{
    static readonly Dictionary<string, ProcDef> procCache = new();

    // ---------------- EXEC
    void Exec(List<Tok> t)
    {
        int i = 1;
        if (i < t.Count && t[i].IsOp("("))
        {
            int close = MatchParen(t, i);
            var text = Val.ToStr(Eval(t.GetRange(i + 1, close - i - 1)));
            scopes.Add(new(StringComparer.OrdinalIgnoreCase));
            try { RunList(new Parser(text).ParseAll()); } finally { scopes.RemoveAt(scopes.Count - 1); }
            return;
        }
        string retVar = null;
        if (i + 1 < t.Count && t[i].K == TK.Var && t[i + 1].IsOp("=")) { retVar = t[i].T; i += 2; }
        string name = t[i].K == TK.Var ? Val.ToStr(GetVar(t[i].T)) : Name(t, i);
        i = t[i].K == TK.Var ? i + 1 : NameEnd(t, i);
        var args = new List<(string name, object value, bool output)>(); var targets = new List<string>();
        while (i < t.Count)
        {
            int c = TopLevel(t, i, x => x.IsOp(",")); if (c < 0) c = t.Count;
            var a = t.GetRange(i, c - i); string pn = "";
            if (a.Count > 1 && a[0].K == TK.Var && a[1].IsOp("=")) { pn = a[0].T; a = a.Skip(2).ToList(); }
            bool output = a.Count > 1 && (a[^1].Is("OUTPUT") || a[^1].Is("OUT"));
            if (output) a = a.Take(a.Count - 1).ToList();
            object v = a.Count == 1 && a[0].Is("DEFAULT") ? Default.Value : a.Count == 1 && a[0].K == TK.Ident && !a[0].Is("NULL") ? a[0].T : Eval(a);
            args.Add((pn, v, output)); targets.Add(output && a.Count == 1 && a[0].K == TK.Var ? a[0].T : null);
            i = c + 1;
        }
        var outs = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
        int status = CallProc(name, args, outs);
        for (int k = 0; k < args.Count; k++)
            if (targets[k] != null && outs.TryGetValue(args[k].name != "" ? args[k].name : "#" + k, out var ov)) SetVar(targets[k], ov);
        if (retVar != null) SetVar(retVar, (long)status);
    }

    class Default { public static readonly Default Value = new(); }

    /// <summary>Runs a procedure; outs receives output values by the caller's parameter name (or "#ordinal").</summary>
    int CallProc(string name, List<(string name, object value, bool output)> args, Dictionary<string, object> outs)
    {
        name = name.Split('.').Last().Trim('[', ']');
        var sys = SystemProc(name.ToLowerInvariant(), args, outs);
        if (sys != null) return sys.Value;
        var def = GetProc(name) ?? throw new SqlError(2812, $"Could not find stored procedure '{name}'.");
        var scope = new Dictionary<string, Var>(StringComparer.OrdinalIgnoreCase);
        var bound = new string[def.Params.Count]; int pos = 0;
        for (int k = 0; k < args.Count; k++)
        {
            int idx = args[k].name == "" ? pos++ : def.Params.FindIndex(p => p.name.Equals(args[k].name, StringComparison.OrdinalIgnoreCase));
            if (idx < 0 || idx >= def.Params.Count)
            {
                if (args[k].name == "" ) throw new SqlError(8144, $"Procedure or function {name} has too many arguments specified.");
                throw new SqlError(8145, $"{args[k].name} is not a parameter for procedure {name}.");
            }
            var p = def.Params[idx];
            scope[p.name] = new Var { Type = p.type, Value = args[k].value is Default ? p.def : Val.To(args[k].value, p.type) };
            bound[idx] = args[k].name == "" ? "#" + k : args[k].name;
        }
        foreach (var p in def.Params)
            if (!scope.ContainsKey(p.name))
            {
                if (!p.hasDefault) throw new SqlError(201, $"Procedure or function '{name}' expects parameter '{p.name}', which was not supplied.");
                scope[p.name] = new Var { Type = p.type, Value = Val.To(p.def, p.type) };
            }
        scopes.Add(scope); procDepth++; returnValue = null;
        bool nc = nocount;
        try { RunList(def.Body); }
        finally { scopes.RemoveAt(scopes.Count - 1); procDepth--; nocount = nc; }
        for (int k = 0; k < def.Params.Count; k++) if (bound[k] != null && def.Params[k].output) outs[bound[k]] = scope[def.Params[k].name].Value;
        var rv = returnValue; returnValue = null;
        return rv == null ? 0 : (int)Val.ToLong(rv);
    }

    ProcDef GetProc(string name)
    {
        var r = Raw1($"SELECT sql FROM __objects WHERE type = 'P' AND name = {Translator.Literal(name)}");
        if (r.Count == 0) return null;
        var text = (string)r[0][0];
        lock (procCache)
        {
            if (!procCache.TryGetValue(text, out var def)) procCache[text] = def = ParseModule(text);
            return def;
        }
    }

    static ProcDef ParseModule(string text)
    {
        var t = Lexer.Lex(text); int i = 2;
        var def = new ProcDef();
        def.Name = Name(t, i); i = NameEnd(t, i);
        if (i < t.Count && t[i].IsOp(";")) i += 2;
        bool paren = i < t.Count && t[i].IsOp("(");
        if (paren) i++;
        def.Params = ParseParamList(t, i, out i);
        if (paren && i < t.Count && t[i].IsOp(")")) i++;
        while (i < t.Count && !t[i].Is("AS") && !t[i].Is("BEGIN")) i++;
        if (i < t.Count && t[i].Is("AS")) i++;
        def.Body = i < t.Count ? new Parser(text[t[i].Pos..]).ParseAll() : new();
        return def;
    }

    static List<(string name, string type, bool output, bool hasDefault, object def)> ParseParamList(List<Tok> t, int i, out int end)
    {
        var r = new List<(string, string, bool, bool, object)>();
        while (i < t.Count && t[i].K == TK.Var)
        {
            string n = t[i++].T; if (t[i].Is("AS")) i++;
            int st = i++;
            if (i < t.Count && t[i].IsOp("(")) { while (!t[i].IsOp(")")) i++; i++; }
            string type = string.Concat(t.Skip(st).Take(i - st).Select(x => x.K == TK.Op && x.T == "," ? "," : x.T));
            bool hasDef = false, output = false; object dv = null;
            if (i < t.Count && t[i].Is("VARYING")) i++;
            if (i < t.Count && t[i].IsOp("="))
            {
                hasDef = true; i++;
                bool neg = t[i].IsOp("-"); if (neg) i++;
                var d = t[i++];
                dv = d.Is("NULL") ? null : d.K == TK.Num ? (d.T.Contains('.') ? (object)(double.Parse(d.T) * (neg ? -1 : 1)) : long.Parse(d.T) * (neg ? -1 : 1)) : d.T;
            }
            while (i < t.Count && (t[i].Is("OUTPUT") || t[i].Is("OUT") || t[i].Is("READONLY"))) { if (!t[i].Is("READONLY")) output = true; i++; }
            r.Add((n, type, output, hasDef, dv));
            if (i < t.Count && t[i].IsOp(",")) i++; else break;
        }
        end = i; return r;
    }

    // ---------------- system procedures
    int? SystemProc(string n, List<(string name, object value, bool output)> a, Dictionary<string, object> outs)
    {
        object Arg(int k, string pname = null)
        {
            if (pname != null) { var x = a.FindIndex(z => z.name.Equals(pname, StringComparison.OrdinalIgnoreCase)); if (x >= 0) return a[x].value is Default ? null : a[x].value; }
            return k < a.Count && (pname == null || a[k].name == "" || a[k].name.Equals(pname, StringComparison.OrdinalIgnoreCase)) && a[k].value is not Default ? a[k].value : null;
        }
        switch (n)
        {
            case "sp_executesql":
                {
                    var scope = new Dictionary<string, Var>(StringComparer.OrdinalIgnoreCase);
                    var decl = ParseParamList(Lexer.Lex(Val.ToStr(Arg(1)) ?? ""), 0, out _);
                    foreach (var d in decl) scope[d.name] = new Var { Type = d.type };
                    for (int k = 2; k < a.Count; k++)
                    {
                        string pn = a[k].name != "" ? a[k].name : decl[k - 2].name;
                        scope.TryGetValue(pn, out var v0); scope[pn] = new Var { Type = v0?.Type, Value = Val.To(a[k].value, v0?.Type) };
                    }
                    scopes.Add(scope); procDepth++;
                    try { RunList(new Parser(Val.ToStr(Arg(0))).ParseAll()); }
                    finally { scopes.RemoveAt(scopes.Count - 1); procDepth--; }
                    for (int k = 2; k < a.Count; k++) if (a[k].output) outs[a[k].name != "" ? a[k].name : "#" + k] = scope[a[k].name != "" ? a[k].name : decl[k - 2].name].Value;
                    return 0;
                }
            case "sp_configure":
                {
                    string name = Val.ToStr(Arg(0, "@configname"));
                    var rows = Server.Query("SELECT name, minimum, maximum, value, value_in_use, is_advanced FROM configurations WHERE $n IS NULL OR name LIKE $n || '%' ORDER BY name", ("$n", name));
                    bool adv = Server.Query("SELECT value_in_use FROM configurations WHERE name = 'show advanced options'") is var q && q.Count > 0 && (long)q[0][0] == 1;
                    rows = rows.Where(r => adv || (long)r[5] == 0).ToList();
                    if (name != null && rows.Count == 0) throw new SqlError(15123, $"The configuration option '{name}' does not exist, or it may be an advanced option.");
                    if (Arg(1, "@configvalue") is { } v)
                    {
                        Server.Exec("UPDATE configurations SET value = $v WHERE name = $n", ("$v", Val.ToLong(v)), ("$n", rows[0][0]));
                        Info(15457, $"Configuration option '{rows[0][0]}' changed from {rows[0][3]} to {Val.ToLong(v)}. Run the RECONFIGURE statement to install.");
                        return 0;
                    }
                    SendRows(new[] { "name", "minimum", "maximum", "config_value", "run_value" }, new[] { "nvarchar", "int", "int", "int", "int" }, rows.Select(r => r.Take(5).ToArray()).ToList());
                    return 0;
                }
            case "sp_procedure_params_rowset": case "sp_sproc_columns": case "sp_procedure_params_100_managed": case "sp_procedure_params_managed":
                ProcParams(Val.ToStr(Arg(0)), n == "sp_sproc_columns"); return 0;
            case "sp_tablecollations_100": case "sp_tablecollations_90": case "sp_tablecollations":
                {
                    string table = Regex.Match(Val.ToStr(Arg(0)) ?? "", @"(?:\[([^\]]+)\]|([^.\[\]]+))$") is var m && m.Success ? (m.Groups[1].Success ? m.Groups[1].Value : m.Groups[2].Value) : "";
                    var cols = Raw1($"SELECT cid + 1, name, type FROM pragma_table_info({Translator.Literal(table)})");
                    if (cols.Count == 0) cols = Raw1($"SELECT cid + 1, name, type FROM temp.pragma_table_info({Translator.Literal(table)})");
                    SendRows(new[] { "colid", "name", "tds_collation_100", "collation_name" }, new[] { "smallint", "nvarchar", "varbinary", "nvarchar" },
                        cols.Select(c => new object[] { c[0], c[1], Types.IsChar((string)c[2]) ? TypeInfo.Collation : null, Types.IsChar((string)c[2]) ? "SQL_Latin1_General_CP1_CI_AS" : null }).ToList());
                    return 0;
                }
            case "sp_reset_connection": Reset(); return 0;
            case "sp_unprepare": return 0;
        }
        return null;
    }

    /// <summary>The parameter rows SqlCommandBuilder.DeriveParameters reads (sp_procedure_params_rowset's columns).</summary>
    void ProcParams(string name, bool sprocColumns)
    {
        name = name?.Split('.').Last().Trim('[', ']');
        var def = GetProc(name);
        var rows = new List<object[]>();
        if (def != null)
        {
            rows.Add(Row("@RETURN_VALUE", 0, 4, "int"));
            for (int k = 0; k < def.Params.Count; k++) rows.Add(Row(def.Params[k].name, k + 1, def.Params[k].output ? 2 : 1, def.Params[k].type, def.Params[k].hasDefault));
        }
        object[] Row(string pn, int ord, int dir, string type, bool hasDef = false)
        {
            var m = Regex.Match(type.ToLowerInvariant(), @"^(\w+)(?:\((\w+)(?:,(\d+))?\))?");
            string b = m.Groups[1].Value; long len = m.Groups[2].Success ? (m.Groups[2].Value == "max" ? -1 : long.Parse(m.Groups[2].Value)) : Types.DefaultLength(b);
            long prec = b is "decimal" or "numeric" ? (m.Groups[2].Success ? len : 18) : b switch { "int" => 10, "bigint" => 19, "smallint" => 5, "tinyint" => 3, "float" => 53, "real" => 24, "money" => 19, "datetime" => 23, _ => 0 };
            long scale = b is "decimal" or "numeric" ? (m.Groups[3].Success ? long.Parse(m.Groups[3].Value) : 0) : b == "money" ? 4 : b == "datetime" ? 3 : 0;
            if (b is "decimal" or "numeric") len = 17;
            bool chars = Types.IsChar(b) || b.Contains("binary");
            return new object[] { Db, "dbo", name, pn, (long)ord, (long)dir, hasDef ? 1L : 0L, null, 1L, (long)Types.OleDbType(b), chars ? (len == -1 ? 0L : len) : null,
                chars ? (len == -1 ? 0L : len * (b.StartsWith('n') ? 2 : 1)) : null, prec, scale, null, b, b, (long)Types.SqlDbType(b), null, null, null, null, null, null, b.StartsWith("datetime") ? 3L : null };
        }
        SendRows(new[] { "PROCEDURE_CATALOG", "PROCEDURE_SCHEMA", "PROCEDURE_NAME", "PARAMETER_NAME", "ORDINAL_POSITION", "PARAMETER_TYPE", "PARAMETER_HASDEFAULT", "PARAMETER_DEFAULT", "IS_NULLABLE",
                "DATA_TYPE", "CHARACTER_MAXIMUM_LENGTH", "CHARACTER_OCTET_LENGTH", "NUMERIC_PRECISION", "NUMERIC_SCALE", "DESCRIPTION", "TYPE_NAME", "LOCAL_TYPE_NAME", "MANAGED_DATA_TYPE",
                "XML_CATALOGNAME", "XML_SCHEMANAME", "XML_SCHEMACOLLECTIONNAME", "UDT_CATALOGNAME", "UDT_SCHEMANAME", "UDT_NAME", "SS_DATETIME_PRECISION" },
            new[] { "nvarchar", "nvarchar", "nvarchar", "nvarchar", "smallint", "smallint", "bit", "nvarchar", "bit", "smallint", "int", "int", "smallint", "smallint", "nvarchar", "nvarchar", "nvarchar", "smallint",
                "nvarchar", "nvarchar", "nvarchar", "nvarchar", "nvarchar", "nvarchar", "smallint" }, rows);
    }

    // ---------------- catalog helpers
    void Record(string name, string type, string sql, string parent)
    {
        Raw1("INSERT INTO __objects (name, type, parent, sql, create_date) VALUES (@n, @t, @p, @s, @d)", new() { ["@n"] = name, ["@t"] = type, ["@p"] = parent, ["@s"] = sql, ["@d"] = Val.Now() });
    }

    void Unrecord(string name) => Raw1("DELETE FROM __objects WHERE name = @n OR parent = @n", new() { ["@n"] = name });

    public object ObjectId(string name)
    {
        if (name == null) return null;
        var parts = name.Split('.'); var n = parts[^1].Trim('[', ']');
        if (n.StartsWith('#')) return Raw1($"SELECT count(*) FROM sqlite_temp_master WHERE name = {Translator.Literal(n)}")[0][0] is long c && c > 0 ? (object)(long)(Math.Abs(n.GetHashCode()) % 1000000 + 2000000) : null;
        var r = Raw1("SELECT object_id + 1000 FROM __objects WHERE name = @n AND type IN ('U','V','P')", new() { ["@n"] = n });
        return r.Count > 0 ? r[0][0] : null;
    }

    public object ObjectName(long id) => Raw1("SELECT name FROM __objects WHERE object_id = @i", new() { ["@i"] = id - 1000 }).FirstOrDefault()?[0];

    public object ObjectProperty(object id, string prop)
    {
        if (id == null) return null;
        var r = Raw1("SELECT type FROM __objects WHERE object_id = @i", new() { ["@i"] = Val.ToLong(id) - 1000 });
        if (r.Count == 0) return null; var t = (string)r[0][0];
        return prop?.ToLowerInvariant() switch
        {
            "isprocedure" => t == "P" ? 1L : 0L, "isusertable" => t == "U" ? 1L : 0L, "isview" => t == "V" ? 1L : 0L,
            "istable" => t == "U" ? 1L : 0L, "ismsshipped" => 0L, "ownerid" => 1L, "schemaid" => 1L, _ => 0L
        };
    }

    public object ColLength(string table, string col)
    {
        var r = Raw1($"SELECT type FROM pragma_table_info({Translator.Literal(table?.Split('.').Last().Trim('[', ']'))}) WHERE name = {Translator.Literal(col)} COLLATE NOCASE");
        return r.Count == 0 ? null : (object)(long)Types.DefaultLength(((string)r[0][0]).ToLowerInvariant());
    }

    // ---------------- bulk load (SqlBulkCopy: INSERT BULK, then a bulk load message)
    string bulkTable;

    public void BulkLoad(byte[] data)
    {
        var r = new BinaryReader(new MemoryStream(data));
        var cols = new List<(string name, TypeInfo type)>(); long n = 0;
        try
        {
            while (r.BaseStream.Position < data.Length)
            {
                byte tok = r.ReadByte();
                if (tok == 0x81)
                {
                    int count = r.ReadUInt16();
                    for (int i = 0; i < count; i++)
                    {
                        r.ReadInt32(); r.ReadUInt16(); var ti = TypeInfo.Read(r);
                        if (ti.Type is 0x22 or 0x23 or 0x63) { int parts = r.ReadByte(); for (int k = 0; k < parts; k++) r.ReadBytes(r.ReadUInt16() * 2); }
                        cols.Add((Encoding.Unicode.GetString(r.ReadBytes(r.ReadByte() * 2)), ti));
                    }
                }
                else if (tok == 0xD1)
                {
                    var ps = new Dictionary<string, object>();
                    for (int i = 0; i < cols.Count; i++) ps["@c" + i] = cols[i].type.ReadValue(r, inRow: true);
                    using var cmd = Conn.CreateCommand();
                    cmd.CommandText = $"INSERT INTO {Translator.Quote(bulkTable)} ({string.Join(",", cols.Select(c => Translator.Quote(c.name)))}) VALUES ({string.Join(",", cols.Select((_, i) => "@c" + i))})";
                    Bind(cmd, ps); cmd.ExecuteNonQuery(); n++;
                }
                else break;
            }
            w.Done(0xFD, 0x10, n);
        }
        catch (SqlError e) { SendError(e); w.Done(0xFD, 0x02, 0); }
        catch (SqliteException e) { SendError(Map(e)); w.Done(0xFD, 0x02, 0); }
    }
}

/// <summary>Maps SQLite columns to the TDS types sent for them.</summary>
static class Types
{
    public static bool IsChar(string decl) => decl != null && Regex.IsMatch(decl, "char|text|sysname|xml", RegexOptions.IgnoreCase);

    public static int DefaultLength(string b) => b switch
    {
        "int" => 4, "bigint" => 8, "smallint" => 2, "tinyint" => 1, "bit" => 1, "float" => 8, "real" => 4, "money" => 8, "datetime" => 8, "smalldatetime" => 4,
        "uniqueidentifier" => 16, "char" or "varchar" or "binary" or "varbinary" => 1, "nchar" or "nvarchar" => 1, "sysname" => 128, "decimal" or "numeric" => 17, _ => 16
    };

    public static int OleDbType(string b) => b switch
    {
        "int" => 3, "bigint" => 20, "smallint" => 2, "tinyint" => 17, "bit" => 11, "float" => 5, "real" => 4, "money" or "smallmoney" => 6, "decimal" or "numeric" => 131,
        "datetime" or "smalldatetime" => 135, "uniqueidentifier" => 72, "char" or "varchar" or "text" => 129, "binary" or "varbinary" or "image" => 128, _ => 130
    };

    public static int SqlDbType(string b) => b switch
    {
        "bigint" => 0, "binary" => 1, "bit" => 2, "char" => 3, "datetime" => 4, "decimal" or "numeric" => 5, "float" => 6, "image" => 21, "int" => 8, "money" => 9, "nchar" => 10,
        "ntext" => 12, "nvarchar" or "sysname" => 12, "real" => 13, "uniqueidentifier" => 14, "smalldatetime" => 15, "smallint" => 16, "smallmoney" => 17, "text" => 22,
        "timestamp" => 21, "tinyint" => 20, "varbinary" => 21, "varchar" => 22, "sql_variant" => 23, "xml" => 25, "date" => 31, "time" => 32, "datetime2" => 33, "datetimeoffset" => 34, _ => 12
    };

    public static TypeInfo ForColumn(string decl, List<object> vals)
    {
        string b = decl == null ? "" : Regex.Match(decl.ToLowerInvariant(), @"^\s*(\w*)").Groups[1].Value;
        TypeInfo ti = b switch
        {
            "int" or "integer" => TypeInfo.Int(vals.Any(v => v is long l && (l > int.MaxValue || l < int.MinValue)) ? 8 : 4),
            "bigint" => TypeInfo.Int(8), "smallint" => TypeInfo.Int(2), "tinyint" => TypeInfo.Int(1),
            "bit" => new TypeInfo { Type = 0x68, Len = 1 },
            "float" or "double" => new TypeInfo { Type = 0x6D, Len = 8 }, "real" => new TypeInfo { Type = 0x6D, Len = 4 },
            "decimal" or "numeric" or "num" => new TypeInfo { Type = 0x6A, Len = 17, Prec = 38, Scale = (byte)Math.Min(10, vals.Select(v => { var s = Val.ToStr(v); int p = s.IndexOf('.'); return p < 0 ? 0 : s.Length - p - 1; }).DefaultIfEmpty(b == "num" ? 0 : 2).Max()) },
            "money" or "smallmoney" => new TypeInfo { Type = 0x6E, Len = 8 },
            "datetime" or "smalldatetime" or "date" or "datetime2" or "datetimeoffset" => new TypeInfo { Type = 0x6F, Len = 8 },
            "char" or "varchar" or "nchar" or "nvarchar" or "text" or "ntext" or "sysname" or "xml" or "time" =>
                TypeInfo.NVarChar(vals.Any(v => Val.ToStr(v).Length > 4000) || b is "text" or "ntext" || (decl.Contains("max", StringComparison.OrdinalIgnoreCase))),
            "binary" or "varbinary" or "image" or "timestamp" or "rowversion" or "blob" => TypeInfo.VarBin(vals.Any(v => v is byte[] x && x.Length > 8000) || b == "image" || decl.Contains("max", StringComparison.OrdinalIgnoreCase)),
            "uniqueidentifier" => new TypeInfo { Type = 0x24, Len = 16 },
            _ => null
        };
        if (ti != null && vals.All(v => Fits(ti, v))) return ti;
        // from the values
        if (vals.Count == 0) return b is "text" ? TypeInfo.NVarChar(false) : TypeInfo.Int(4);
        if (vals.All(v => v is long)) return TypeInfo.Int(vals.Any(v => (long)v > int.MaxValue || (long)v < int.MinValue) ? 8 : 4);
        if (vals.All(v => v is long or double)) return new TypeInfo { Type = 0x6D, Len = 8 };
        if (vals.All(v => v is string s && Val.LooksLikeDate(s))) return new TypeInfo { Type = 0x6F, Len = 8 };
        if (vals.All(v => v is byte[])) return TypeInfo.VarBin(vals.Any(v => ((byte[])v).Length > 8000));
        return TypeInfo.NVarChar(vals.Any(v => (Val.ToStr(v)?.Length ?? 0) > 4000));
    }

    static bool Fits(TypeInfo t, object v)
    {
        switch (t.Type)
        {
            case 0x26: case 0x68: return v is long || (v is double d && d == Math.Truncate(d)) || (v is string s && long.TryParse(s, out _));
            case 0x6D: case 0x6A: case 0x6E: return v is long or double || (v is string s2 && double.TryParse(s2, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, out _));
            case 0x6F: return Val.TryDate(v, out _);
            case 0x24: return v is string g && Guid.TryParse(g, out _) || v is byte[] { Length: 16 };
            case 0xA5: return v is byte[];
            default: return true;
        }
    }

    public static object Coerce(TypeInfo t, object v)
    {
        if (v == null) return null;
        return t.Type switch
        {
            0x26 or 0x68 => Val.ToLong(v), 0x6D or 0x6A or 0x6E => Val.ToDouble(v), 0x6F => Val.Date(Val.ToDate(v)), 0xE7 => Val.ToStr(v), _ => v
        };
    }
}
