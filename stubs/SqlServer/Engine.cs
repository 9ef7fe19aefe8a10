// A stand-in for SQL Server for this project's tests and runs: one session's T-SQL interpreter over SQLite.
using System.Text;
using System.Text.RegularExpressions;
using Microsoft.Data.Sqlite;

namespace SqlServerStandIn;

enum Flow { Normal, Break, Continue, Return }

class Var { public string Type; public object Value; }

class ProcDef
{
    public string Name; public List<(string name, string type, bool output, bool hasDefault, object def)> Params = new();
    public List<Stmt> Body;
}

partial class Engine : ITranslateContext
{
    readonly TdsWriter w; readonly Login login;
    public readonly string AppName;
    public SqliteConnection Conn; public string Db; public long DbId; string dbPath; int seenCatalog;
    List<Dictionary<string, Var>> scopes = new() { new(StringComparer.OrdinalIgnoreCase) };
    Dictionary<string, Var> Vars => scopes[^1];
    object identity; long rowcount; long lastError; int trancount; bool nocount, fmtonly;
    string errMsg; long errNum, errSev, errState;
    int procDepth, tryDepth, gen; object returnValue;
    public Func<bool> AttentionPending = () => false;
    class Attention : Exception { }
    void CheckAttention() { if (AttentionPending()) throw new Attention(); }

    public Engine(TdsWriter w, Login l, string app) { this.w = w; login = l; AppName = app; }
    public void Register() { lock (Server.Sessions) Server.Sessions.Add(this); }

    public string UserName => login.User ?? "guest";
    public string LoginName => login.Name;
    public string MasterPrefix => DbId == 1 ? "main." : "mastercat.";
    public bool IsMaster(string db) => db.Equals("master", StringComparison.OrdinalIgnoreCase) && DbId != 1;
    readonly HashSet<string> attached = new(StringComparer.OrdinalIgnoreCase), tableVars = new(StringComparer.OrdinalIgnoreCase);
    public bool IsTableVar(string name) => tableVars.Contains(name);

    /// <summary>The schema prefix for a three-part name's database: another database is attached to this connection.</summary>
    public string DbPrefix(string db)
    {
        if (string.IsNullOrEmpty(db) || db.Equals(Db, StringComparison.OrdinalIgnoreCase) || db.Equals("tempdb", StringComparison.OrdinalIgnoreCase)) return "";
        if (db.Equals("master", StringComparison.OrdinalIgnoreCase)) return DbId == 1 ? "" : "mastercat.";
        var d = Server.FindDb(db) ?? throw new SqlError(911, $"Database '{db}' does not exist. Make sure that the name is entered correctly.");
        if (d.State != 0) throw new SqlError(942, $"Database '{d.Name}' cannot be opened because it is offline.", 14);
        string alias = "db_" + d.Id;
        if (attached.Add(alias)) Raw($"ATTACH DATABASE {Translator.Literal(d.DataFile)} AS {alias}");
        return alias + ".";
    }

    string loginDb;

    /// <summary>A pooled connection is reused (reset bit of the packet header): back to the login's database, temp tables gone.</summary>
    public void Reset()
    {
        nocount = false; fmtonly = false; trancount = 0; identity = null;
        var d = Server.FindDb(loginDb ?? "master") ?? Server.FindDb("master");
        if (d.State != 0) d = Server.FindDb("master");
        OpenDb(d);
    }

    public void Close() { try { Conn?.Close(); } catch { } }
    public void Unregister() { lock (Server.Sessions) Server.Sessions.Remove(this); Close(); }

    // ---------------- databases and connections
    public void Use(string name, bool atLogin = false)
    {
        var d = Server.FindDb(name) ?? throw new SqlError(911, $"Database '{name}' does not exist. Make sure that the name is entered correctly.");
        if (d.State != 0) throw new SqlError(942, $"Database '{d.Name}' cannot be opened because it is offline.", 14);
        string old = Db;
        if (d.Id != DbId || d.DataFile != dbPath || Conn == null) OpenDb(d);
        if (atLogin) loginDb = d.Name;
        w.EnvChange(1, d.Name, old ?? "master");
        w.Message(false, 5701, 2, 0, $"Changed database context to '{d.Name}'.");
    }

    void OpenDb(Server.DbInfo d)
    {
        Close(); Conn = null; attached.Clear(); tableVars.Clear();
        Directory.CreateDirectory(Path.GetDirectoryName(d.DataFile));
        Conn = Server.Open(d.DataFile);
        Db = d.Name; DbId = d.Id; dbPath = d.DataFile; seenCatalog = Server.CatalogVersion; trancount = 0; gen = Server.Gen(d.Id);
        Functions.Register(Conn, this);
        if (d.Id != 1) Raw($"ATTACH DATABASE {Translator.Literal(Server.MasterPath)} AS mastercat");
        PrepareCatalog(Conn, d.Id);
    }

    static void PrepareCatalog(SqliteConnection c, long id)
    {
        using var cmd = c.CreateCommand();
        cmd.CommandText = $@"CREATE TABLE IF NOT EXISTS __objects (object_id INTEGER PRIMARY KEY AUTOINCREMENT, name TEXT COLLATE NOCASE, type TEXT, parent TEXT COLLATE NOCASE, sql TEXT, create_date TEXT);
CREATE TEMP VIEW IF NOT EXISTS sys_objects AS SELECT name, object_id + 1000 AS object_id, 1 AS schema_id, 0 AS parent_object_id, type, CASE type WHEN 'U' THEN 'USER_TABLE' WHEN 'V' THEN 'VIEW' WHEN 'P' THEN 'SQL_STORED_PROCEDURE' ELSE type END AS type_desc, create_date, create_date AS modify_date, 0 AS is_ms_shipped FROM main.__objects WHERE type IN ('U','V','P');
CREATE TEMP VIEW IF NOT EXISTS sysobjects AS SELECT name, object_id AS id, type AS xtype, 1 AS uid, type, create_date AS crdate FROM sys_objects;
CREATE TEMP VIEW IF NOT EXISTS sys_tables AS SELECT * FROM sys_objects WHERE type = 'U';
CREATE TEMP VIEW IF NOT EXISTS sys_views AS SELECT * FROM sys_objects WHERE type = 'V';
CREATE TEMP VIEW IF NOT EXISTS sys_procedures AS SELECT * FROM sys_objects WHERE type = 'P';
CREATE TEMP VIEW IF NOT EXISTS sys_sql_modules AS SELECT object_id + 1000 AS object_id, sql AS definition FROM main.__objects WHERE type IN ('V','P');
CREATE TEMP VIEW IF NOT EXISTS sys_schemas AS SELECT 'dbo' AS name, 1 AS schema_id;
CREATE TEMP VIEW IF NOT EXISTS sys_database_principals AS SELECT dbuser AS name, rowid AS principal_id, 'S' AS type FROM {(id == 1 ? "main" : "mastercat")}.logins WHERE dbuser IS NOT NULL;
CREATE TEMP VIEW IF NOT EXISTS sys_database_files AS SELECT file_id, type, type_desc, data_space_id, name, physical_name, state, state_desc FROM {(id == 1 ? "main" : "mastercat")}.sys_master_files WHERE database_id = {id};
CREATE TEMP VIEW IF NOT EXISTS sys_sysfiles AS SELECT file_id AS fileid, name, physical_name AS filename FROM sys_database_files;
CREATE TEMP VIEW IF NOT EXISTS information_schema_tables AS SELECT '' AS TABLE_CATALOG, 'dbo' AS TABLE_SCHEMA, name AS TABLE_NAME, CASE type WHEN 'V' THEN 'VIEW' ELSE 'BASE TABLE' END AS TABLE_TYPE FROM main.__objects WHERE type IN ('U','V');
CREATE TEMP VIEW IF NOT EXISTS information_schema_routines AS SELECT '' AS SPECIFIC_CATALOG, 'dbo' AS SPECIFIC_SCHEMA, name AS SPECIFIC_NAME, name AS ROUTINE_NAME, 'dbo' AS ROUTINE_SCHEMA, 'PROCEDURE' AS ROUTINE_TYPE, sql AS ROUTINE_DEFINITION FROM main.__objects WHERE type = 'P';
CREATE TEMP VIEW IF NOT EXISTS information_schema_columns AS SELECT '' AS TABLE_CATALOG, 'dbo' AS TABLE_SCHEMA, o.name AS TABLE_NAME, p.name AS COLUMN_NAME, p.cid + 1 AS ORDINAL_POSITION, p.dflt_value AS COLUMN_DEFAULT, CASE p.""notnull"" WHEN 1 THEN 'NO' ELSE 'YES' END AS IS_NULLABLE, replace(lower(CASE WHEN instr(p.type, '(') > 0 THEN substr(p.type, 1, instr(p.type, '(') - 1) ELSE p.type END), 'integer', 'int') AS DATA_TYPE, CASE WHEN instr(p.type, '(') > 0 AND p.type LIKE '%char%' THEN CAST(substr(p.type, instr(p.type, '(') + 1) AS INTEGER) END AS CHARACTER_MAXIMUM_LENGTH FROM main.__objects o, pragma_table_info(o.name) p WHERE o.type IN ('U','V');
CREATE TEMP VIEW IF NOT EXISTS sys_columns AS SELECT o.object_id + 1000 AS object_id, p.name, p.cid + 1 AS column_id, CASE p.""notnull"" WHEN 1 THEN 0 ELSE 1 END AS is_nullable, CASE WHEN p.pk = 1 AND p.type = 'INTEGER' THEN 1 ELSE 0 END AS is_identity FROM main.__objects o, pragma_table_info(o.name) p WHERE o.type IN ('U','V');";
        cmd.ExecuteNonQuery();
    }

    /// <summary>Re-resolves the current database when ALTER DATABASE / RESTORE changed the catalog.</summary>
    void CheckCatalog()
    {
        if (seenCatalog == Server.CatalogVersion) return;
        seenCatalog = Server.CatalogVersion;
        var d = Server.FindDb(Db);
        if (d == null || d.State != 0)
        {
            var m = Server.FindDb("master"); string gone = Db; OpenDb(m);
            throw new SqlError(d == null ? 911 : 942, d == null ? $"Database '{gone}' does not exist. Make sure that the name is entered correctly." : $"Database '{gone}' cannot be opened because it is offline.", 14);
        }
        if (d.DataFile != dbPath || d.Id != DbId || Server.Gen(d.Id) != gen) { if (trancount == 0) OpenDb(d); }
    }

    int Raw(string sql)
    {
        using var cmd = Conn.CreateCommand(); cmd.CommandText = sql; return cmd.ExecuteNonQuery();
    }

    List<object[]> Raw1(string sql, Dictionary<string, object> ps = null)
    {
        using var cmd = Conn.CreateCommand(); cmd.CommandText = sql; Bind(cmd, ps);
        using var r = cmd.ExecuteReader(); var rows = new List<object[]>();
        while (r.Read()) { var row = new object[r.FieldCount]; r.GetValues(row); rows.Add(row.Select(Val.Norm).ToArray()); }
        return rows;
    }

    static void Bind(SqliteCommand cmd, Dictionary<string, object> ps)
    {
        if (ps == null) return;
        foreach (var kv in ps) if (cmd.CommandText.Contains(kv.Key, StringComparison.Ordinal)) cmd.Parameters.AddWithValue(kv.Key, Val.Norm(kv.Value) ?? DBNull.Value);
    }

    // ---------------- ITranslateContext
    public object GetVar(string name)
    {
        for (int i = scopes.Count - 1; i >= 0; i--) { if (scopes[i].TryGetValue(name, out var v)) return v.Value; if (i == scopes.Count - 1) break; }
        throw new SqlError(137, $"Must declare the scalar variable \"{name}\".", 15, 2);
    }

    public object SysValue(string name) => name switch
    {
        "@@IDENTITY" or "SCOPE_IDENTITY" => identity, "@@ROWCOUNT" => rowcount, "@@ERROR" => lastError, "@@TRANCOUNT" => (long)trancount,
        "@@VERSION" => "Microsoft SQL Server 2019 (RTM) - 15.0.2000.5 (X64) SQL Server stand-in (SQLite) for this project's tests",
        "@@SERVERNAME" => Server.Name, "@@SPID" => (long)(Environment.CurrentManagedThreadId + 50), "@@LANGUAGE" => "us_english", "@@SERVICENAME" => "MSSQLSERVER",
        "@@MAX_PRECISION" => 38L, "@@DATEFIRST" => 7L, "@@NESTLEVEL" => (long)procDepth, "@@OPTIONS" => 5496L, "@@PROCID" => 0L,
        "@@MICROSOFTVERSION" => 251658240L, "@@DBTS" => null, "@@LOCK_TIMEOUT" => -1L, "@@TEXTSIZE" => 2147483647L,
        "ERROR_MESSAGE" => errMsg, "ERROR_NUMBER" => errMsg == null ? null : errNum, "ERROR_SEVERITY" => errMsg == null ? null : errSev, "ERROR_STATE" => errMsg == null ? null : errState,
        "ERROR_LINE" => errMsg == null ? null : 1L, "ERROR_PROCEDURE" => null, "XACT_STATE" => trancount > 0 ? 1L : 0L,
        "SYSTEM_USER" => login.Name, "SESSION_USER" or "CURRENT_USER" or "USER" => UserName,
        _ => null
    };

    // ---------------- entry points
    public void ExecuteBatch(string sql)
    {
        procDepth = 0; bool anyError = false;
        foreach (var part in Lexer.SplitGo(sql))
        {
            try
            {
                CheckCatalog();
                var stmts = new Parser(part).ParseAll();
                RunList(stmts);
            }
            catch (SqlError e) { SendError(e); anyError = true; }
            catch (SqliteException e) { SendError(Map(e)); anyError = true; }
            catch (Attention) { w.Done(0xFD, 0x20, 0); return; }
            catch (Exception e) when (e is not IOException) { SendError(new SqlError(50000, "SQL Server stand-in: " + e.Message)); anyError = true; Console.Error.WriteLine(e); }
        }
        w.Done(0xFD, anyError ? 0x02 : 0, 0);
    }

    public void ExecuteRpc(string name, List<RpcParam> ps)
    {
        procDepth = 0; int status = 0;
        try
        {
            CheckCatalog();
            procDepth = 1;
            if (name.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase))
            {
                string text = Val.ToStr(ps[0].Value), decl = ps.Count > 1 && ps[1].Name is "" or "@params" && !ps[1].Name.Equals("@stmt") && ps[1].Value is string ? (string)ps[1].Value : "";
                int first = decl == "" && !(ps.Count > 1 && ps[1].Name == "@params") ? 1 : 2;
                var scope = new Dictionary<string, Var>(StringComparer.OrdinalIgnoreCase);
                foreach (var (n, t, _, _, _) in ParseParamList(Lexer.Lex(decl), 0, out _)) scope[n] = new Var { Type = t };
                for (int i = first; i < ps.Count; i++)
                    scope[ps[i].Name] = new Var { Type = scope.TryGetValue(ps[i].Name, out var v) ? v.Type : null, Value = Val.To(ps[i].Value, scope.TryGetValue(ps[i].Name, out var v2) ? v2.Type : null) };
                scopes.Add(scope);
                try { foreach (var part in Lexer.SplitGo(text)) RunList(new Parser(part).ParseAll()); }
                finally { scopes.RemoveAt(scopes.Count - 1); }
                w.Byte(0x79); w.Int(0);
                for (int i = first; i < ps.Count; i++) if (ps[i].Output) ReturnValue(i, ps[i], scope[ps[i].Name].Value);
            }
            else
            {
                // A parameter the caller left unset comes with the "default value" status flag (0x02): it takes the declared default.
                var args = ps.Select(p => (p.Name, (p.Status & 2) != 0 && !p.Output ? Default.Value : (object)p.Value, p.Output)).ToList();
                var outs = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
                status = CallProc(name, args, outs);
                w.Byte(0x79); w.Int(status);
                for (int i = 0; i < ps.Count; i++) if (ps[i].Output) ReturnValue(i, ps[i], outs.TryGetValue(ps[i].Name, out var ov) ? ov : ps[i].Value);
            }
            w.Done(0xFE, 0, 0);
        }
        catch (SqlError e) { SendError(e); w.Done(0xFE, 0x02, 0); }
        catch (SqliteException e) { SendError(Map(e)); w.Done(0xFE, 0x02, 0); }
        catch (Attention) { w.Done(0xFD, 0x20, 0); }
        catch (Exception e) when (e is not IOException) { SendError(new SqlError(50000, "SQL Server stand-in: " + e.Message)); w.Done(0xFE, 0x02, 0); Console.Error.WriteLine(e); }
        finally { procDepth = 0; scopes = new() { new(StringComparer.OrdinalIgnoreCase) }; }
    }

    void ReturnValue(int ordinal, RpcParam p, object value)
    {
        var t = p.Type.Nullable();
        w.Byte(0xAC); w.UShort(ordinal); w.BVarChar(p.Name); w.Byte(1); w.Int(0); w.UShort(0x0009); t.WriteInfo(w);
        object v = Val.Norm(value);
        if (v != null && t.Type is 0x26 or 0x68 && v is string s && !long.TryParse(s, out _)) v = null;
        t.WriteValue(w, v);
    }

    void SendError(SqlError e)
    {
        lastError = e.Number;
        w.Message(true, e.Number, e.State, e.Class, e.Message);
    }

    static SqlError Map(SqliteException e)
    {
        var m = e.Message; Match x;
        if ((x = Regex.Match(m, "no such table: (?:\\w+\\.)?([^']+)")).Success) return new SqlError(208, $"Invalid object name '{x.Groups[1].Value}'.");
        if ((x = Regex.Match(m, "no such column: ([^']+)")).Success) return new SqlError(207, $"Invalid column name '{x.Groups[1].Value.Split('.').Last()}'.");
        if ((x = Regex.Match(m, "UNIQUE constraint failed: (\\w+)")).Success) return new SqlError(2627, $"Violation of PRIMARY KEY constraint. Cannot insert duplicate key in object 'dbo.{x.Groups[1].Value}'.", 14);
        if ((x = Regex.Match(m, "NOT NULL constraint failed: (\\w+)\\.(\\w+)")).Success) return new SqlError(515, $"Cannot insert the value NULL into column '{x.Groups[2].Value}', table '{x.Groups[1].Value}'; column does not allow nulls. INSERT fails.");
        if ((x = Regex.Match(m, "table \"?(\\w+)\"? already exists")).Success) return new SqlError(2714, $"There is already an object named '{x.Groups[1].Value}' in the database.");
        if ((x = Regex.Match(m, "near \"(.+?)\": syntax error")).Success) return new SqlError(102, $"Incorrect syntax near '{x.Groups[1].Value}'.", 15);
        return new SqlError(50000, "SQLite: " + e.SqliteErrorCode + " " + m.Replace("SQLite Error ", ""));
    }

    // ---------------- statements
    Flow RunList(List<Stmt> list)
    {
        foreach (var s in list) { CheckAttention(); var f = Run(s); if (f != Flow.Normal) return f; }
        return Flow.Normal;
    }

    Flow Run(Stmt s)
    {
        switch (s.Kind)
        {
            case "BLOCK": return RunList(s.Body);
            case "IF": return EvalBool(s.Toks) ? Run(s.Body[0]) : s.Else != null ? RunList(s.Else) : Flow.Normal;
            case "WHILE":
                while (EvalBool(s.Toks))
                {
                    var f = Run(s.Body[0]);
                    if (f == Flow.Break) break;
                    if (f == Flow.Return) return f;
                }
                return Flow.Normal;
            case "TRY":
                try { tryDepth++; return RunList(s.Body); }
                catch (Exception ex) when (ex is SqlError or SqliteException)
                {
                    var e = ex as SqlError ?? Map((SqliteException)ex);
                    errMsg = e.Message; errNum = e.Number; errSev = e.Class; errState = e.State; lastError = e.Number;
                    try { return s.Else != null ? RunList(s.Else) : Flow.Normal; } finally { errMsg = null; }
                }
                finally { tryDepth--; }
            case "BREAK": return Flow.Break;
            case "CONTINUE": return Flow.Continue;
            case "RETURN":
                returnValue = s.Toks.Count > 1 ? Eval(s.Toks.Skip(1).ToList()) : null;
                return Flow.Return;
        }
        try { Simple(s); lastError = 0; }
        catch (SqlError e) when (!e.AbortBatch && tryDepth == 0) { SendError(e); }
        return Flow.Normal;
    }

    int curCmd = 0xC1;

    void Done(long count, bool withCount = true)
    {
        int status = 0x01 | (withCount && !nocount ? 0x10 : 0);
        w.Byte(procDepth > 0 ? (byte)0xFF : (byte)0xFD); w.UShort(status); w.UShort(curCmd); w.Long(count);
    }

    void Simple(Stmt s)
    {
        var t = s.Toks;
        switch (s.Kind)
        {
            case "SELECT": case "WITH": Select(t); return;
            case "INSERT": case "UPDATE": case "DELETE": Dml(t); return;
            case "DECLARE": Declare(t); return;
            case "SET": Set(t); return;
            case "EXEC": Exec(t); return;
            case "PRINT": Info(0, Val.ToStr(Eval(t.Skip(1).ToList())) ?? ""); return;
            case "RAISERROR": Raiserror(t); return;
            case "BEGIN": case "COMMIT": case "ROLLBACK": Tran(t); return;
            case "USE": if (restoring) return; CheckNoTran(); Use(Name(t, 1)); return;
            case "CREATE": case "ALTER": case "DROP": Ddl(s); return;
            case "TRUNCATE": { var n = Name(t, 2); Query($"DELETE FROM {Translator.Quote(n)}", null, false); Raw($"DELETE FROM sqlite_sequence WHERE name = {Translator.Literal(n)}"); return; }
            case "GRANT": case "DENY": case "REVOKE": return;
            case "RECONFIGURE": Server.Exec("UPDATE configurations SET value_in_use = value"); return;
            case "BACKUP": Backup(t); return;
            case "RESTORE": Restore(t); return;
            case "WAITFOR":
                for (var until = DateTime.Now + TimeSpan.Parse(Val.ToStr(Eval(t.Skip(2).ToList()))); DateTime.Now < until; Thread.Sleep(20)) CheckAttention();
                return;
            case "ELSE": case "END": throw new SqlError(156, $"Incorrect syntax near the keyword '{s.Kind.ToLowerInvariant()}'.", 15);
        }
        throw new SqlError(102, $"Incorrect syntax near '{t[0].T}'.", 15);
    }

    public void Info(int number, string text) => w.Message(false, number, number == 0 ? 1 : 1, 0, text);

    static string Name(List<Tok> t, int i)
    {
        string n = t[i].T;
        while (i + 1 < t.Count && t[i + 1].IsOp(".")) { i++; if (i + 1 < t.Count && t[i + 1].IsName) { i++; n = t[i].T; } }
        return n;
    }

    /// <summary>The index just after a dotted name starting at i.</summary>
    static int NameEnd(List<Tok> t, int i)
    {
        i++;
        while (i < t.Count && t[i].IsOp(".")) { i++; if (i < t.Count && t[i].IsName) i++; }
        return i;
    }

    // ---------------- expressions
    string Tr(List<Tok> toks, out Dictionary<string, object> ps)
    {
        var tr = new Translator(this); var sql = tr.Translate(toks); ps = tr.Params; return sql;
    }

    object Eval(List<Tok> toks)
    {
        if (toks.Count == 0) return null;
        var sql = Tr(toks, out var ps);
        var r = Raw1("SELECT " + sql, ps);
        return r.Count > 0 ? r[0][0] : null;
    }

    bool EvalBool(List<Tok> toks)
    {
        var sql = Tr(toks, out var ps);
        var r = Raw1("SELECT CASE WHEN " + sql + " THEN 1 ELSE 0 END", ps);
        return r.Count > 0 && Val.ToLong(r[0][0]) == 1;
    }

    // ---------------- SELECT
    static int TopLevel(List<Tok> t, int from, Func<Tok, bool> f)
    {
        int d = 0;
        for (int i = from; i < t.Count; i++)
        {
            if (t[i].IsOp("(")) d++; else if (t[i].IsOp(")")) d--;
            else if (d == 0 && f(t[i])) return i;
        }
        return -1;
    }

    void Select(List<Tok> t)
    {
        int k = 1;
        if (t[0].Is("SELECT"))
        {
            if (k < t.Count && (t[k].Is("DISTINCT") || t[k].Is("ALL"))) k++;
            if (k < t.Count && t[k].Is("TOP")) { k = t[k + 1].IsOp("(") ? MatchParen(t, k + 1) + 1 : k + 2; if (k < t.Count && t[k].Is("PERCENT")) k++; }
            if (k + 1 < t.Count && t[k].K == TK.Var && t[k + 1].K == TK.Op && t[k + 1].T is "=" or "+=" or "-=") { SelectAssign(t, k); return; }
            int into = TopLevel(t, 1, x => x.Is("INTO"));
            if (into > 0)
            {
                string n = Name(t, into + 1); int after = NameEnd(t, into + 1);
                var rest = t.Take(into).Concat(t.Skip(after)).ToList();
                var sql = Tr(rest, out var ps2);
                Query($"CREATE {(n.StartsWith('#') ? "TEMP " : "")}TABLE {Translator.Quote(n)} AS {sql}", ps2, false);
                rowcount = (long)Raw1($"SELECT count(*) FROM {Translator.Quote(n)}")[0][0]; Done(rowcount);
                if (!n.StartsWith('#'))
                {
                    var cols = Raw1($"SELECT name, type FROM pragma_table_info({Translator.Literal(n)})").Select(c => $"[{c[0]}] " + (((string)c[1]).ToUpperInvariant() switch { "INT" => "int", "REAL" or "NUM" => "float", "" or "TEXT" => "nvarchar(max)", var x => x.ToLowerInvariant() }));
                    Record(n, "U", $"CREATE TABLE [{n}] ({string.Join(", ", cols)})", null);
                }
                return;
            }
        }
        var q = Tr(t, out var ps);
        Query(q, ps, true);
    }

    void SelectAssign(List<Tok> t, int k)
    {
        int end = TopLevel(t, k, x => x.Is("FROM") || x.Is("WHERE") || x.Is("ORDER") || x.Is("GROUP"));
        if (end < 0) end = t.Count;
        var items = new List<(string var, string op, List<Tok> expr)>(); int i = k;
        while (i < end)
        {
            int comma = TopLevel(t, i, x => x.IsOp(",")); if (comma < 0 || comma > end) comma = end;
            items.Add((t[i].T, t[i + 1].T, t.GetRange(i + 2, comma - i - 2))); i = comma + 1;
        }
        var sel = new List<Tok>(t.Take(k));
        for (int j = 0; j < items.Count; j++) { if (j > 0) sel.Add(new Tok { K = TK.Op, T = "," }); sel.AddRange(items[j].expr); }
        sel.AddRange(t.Skip(end));
        var sql = Tr(sel, out var ps);
        var rows = Raw1(sql, ps);
        foreach (var row in rows)
            for (int j = 0; j < items.Count; j++)
            {
                var v = row[j];
                if (items[j].op == "+=") v = Add(GetVar(items[j].var), v);
                SetVar(items[j].var, v);
            }
        rowcount = rows.Count;
    }

    object Add(object a, object b) => Raw1("SELECT T_ADD(@a, @b)", new() { ["@a"] = a, ["@b"] = b })[0][0];

    /// <summary>Runs SQL; a result set goes to the client.</summary>
    long Query(string sql, Dictionary<string, object> ps, bool send)
    {
        using var cmd = Conn.CreateCommand(); cmd.CommandText = sql; Bind(cmd, ps);
        var kw = sql.TrimStart().Split(' ', 2)[0].ToUpperInvariant();
        curCmd = kw switch { "INSERT" => 0xC3, "UPDATE" => 0xC5, "DELETE" => 0xC4, _ => 0xC1 };
        using var r = cmd.ExecuteReader();
        if (r.FieldCount == 0) { rowcount = Math.Max(0, r.RecordsAffected); Done(rowcount); return rowcount; }
        var names = Enumerable.Range(0, r.FieldCount).Select(r.GetName).ToArray();
        var decl = Enumerable.Range(0, r.FieldCount).Select(i => { try { return r.GetDataTypeName(i); } catch { return null; } }).ToArray();
        var rows = new List<object[]>();
        while (r.Read()) { var row = new object[r.FieldCount]; r.GetValues(row); rows.Add(row.Select(Val.Norm).ToArray()); if (rows.Count % 1000 == 0) CheckAttention(); }
        decl = decl.Select(d => d is "INTEGER" or "TEXT" or "REAL" or "BLOB" ? null : d).ToArray();
        rowcount = rows.Count;
        if (send && capture != null) { capture.AddRange(rows); return rowcount; }
        if (send) SendRows(names, decl, fmtonly ? new List<object[]>() : rows);
        return rowcount;
    }

    public void SendRows(string[] names, string[] decl, List<object[]> rows)
    {
        curCmd = 0xC1;
        var cols = new List<(string, TypeInfo)>();
        for (int i = 0; i < names.Length; i++)
        {
            var vals = rows.Select(x => x[i]).Where(x => x != null).ToList();
            var ti = Types.ForColumn(decl[i], vals);
            for (int j = 0; j < rows.Count; j++) rows[j][i] = Types.Coerce(ti, rows[j][i]);
            cols.Add((Regex.IsMatch(names[i], @"^(@v_|T_[A-Z]|([\d'\-(]|X')|NULL$|CASE )") || names[i].Contains('(') ? "" : names[i], ti));
        }
        w.ColMetadata(cols);
        foreach (var row in rows) w.Row(cols, row);
        Done(rows.Count);
    }

    // ---------------- INSERT / UPDATE / DELETE
    void Dml(List<Tok> t)
    {
        t = new List<Tok>(t);
        if (t[0].Is("INSERT") && t[1].Is("BULK")) { bulkTable = Name(t, 2); Done(0, false); return; }
        if (t[0].Is("INSERT") && !t[1].Is("INTO")) t.Insert(1, new Tok { K = TK.Ident, T = "INTO" });
        if (t[0].Is("DELETE") && !t[1].Is("FROM")) t.Insert(1, new Tok { K = TK.Ident, T = "FROM" });
        if (t[0].Is("DELETE") && TopLevel(t, 3, x => x.Is("FROM")) is int f2 && f2 > 0) { DeleteFrom(t, f2); return; }
        string table = null;
        if (t[0].Is("INSERT"))
        {
            table = Name(t, 2);
            int ex = TopLevel(t, 2, x => x.Is("EXEC") || x.Is("EXECUTE"));
            if (ex > 0) { InsertExec(t, ex); return; }
            int dv = TopLevel(t, 2, x => x.Is("DEFAULT"));
            if (dv > 0 && dv + 1 < t.Count && t[dv + 1].Is("VALUES")) { var s = Tr(t.Take(dv).ToList(), out var p0); Query(s + " DEFAULT VALUES", p0, false); SetIdentity(table); return; }
        }
        if (t[0].Is("UPDATE")) t = UpdateFrom(t);
        var sql = Tr(t, out var ps);
        long before = table != null ? LastRowId() : 0;
        Query(sql, ps, false);
        if (table != null && rowcount > 0) SetIdentity(table);
    }

    long LastRowId() => (long)Raw1("SELECT last_insert_rowid()")[0][0];

    void SetIdentity(string table)
    {
        if (IsIdentityTable(table)) identity = LastRowId();
    }

    bool IsIdentityTable(string table) =>
        Raw1($"SELECT count(*) FROM sqlite_master WHERE name = {Translator.Literal(table)} AND sql LIKE '%AUTOINCREMENT%' UNION ALL SELECT count(*) FROM sqlite_temp_master WHERE name = {Translator.Literal(table)} AND sql LIKE '%AUTOINCREMENT%'").Sum(r => (long)r[0]) > 0;

    public object IdentCurrent(string table)
    {
        table = table?.Split('.').Last().Trim('[', ']');
        var r = Raw1($"SELECT seq FROM sqlite_sequence WHERE name = {Translator.Literal(table)}");
        return r.Count > 0 ? r[0][0] : null;
    }

    // UPDATE a SET ... FROM t a JOIN ... → UPDATE t AS a SET ... FROM (rest of the joins)
    List<Tok> UpdateFrom(List<Tok> t)
    {
        int from = TopLevel(t, 2, x => x.Is("FROM"));
        if (from < 0) return t;
        string target = Name(t, 1);
        int i = from + 1; string table = Name(t, i); while (i + 1 < t.Count && t[i + 1].IsOp(".")) i += 2;
        string alias = null; int j = i + 1;
        if (j < t.Count && t[j].Is("AS")) j++;
        if (j < t.Count && t[j].IsName && !Regex.IsMatch(t[j].T, "^(INNER|LEFT|RIGHT|JOIN|WHERE|CROSS|FULL|OUTER|ON)$", RegexOptions.IgnoreCase)) { alias = t[j].T; j++; }
        if (!target.Equals(alias ?? table, StringComparison.OrdinalIgnoreCase) && !target.Equals(table, StringComparison.OrdinalIgnoreCase)) return t;
        // the rest after the first table: JOIN x ON cond ... → FROM x ... WHERE cond AND ...
        var rest = t.Skip(j).ToList();
        var r = new List<Tok> { t[0], new Tok { K = TK.QIdent, T = table } };
        if (alias != null) { r.Add(new Tok { K = TK.Ident, T = "AS" }); r.Add(new Tok { K = TK.QIdent, T = alias }); }
        r.AddRange(t.Skip(2).Take(from - 2));
        if (rest.Count == 0 || rest[0].Is("WHERE")) { r.AddRange(rest); return r; }
        // first join: [INNER] JOIN x [alias] ON cond
        int k = 0; while (k < rest.Count && !rest[k].Is("JOIN")) k++;
        int on = TopLevel(rest, k, x => x.Is("ON"));
        int endOn = TopLevel(rest, on + 1, x => x.Is("JOIN") || x.Is("WHERE") || x.Is("INNER") || x.Is("LEFT") || x.Is("CROSS"));
        if (endOn < 0) endOn = rest.Count;
        r.Add(new Tok { K = TK.Ident, T = "FROM" }); r.AddRange(rest.Skip(k + 1).Take(on - k - 1));
        var cond = rest.Skip(on + 1).Take(endOn - on - 1).ToList(); var tail = rest.Skip(endOn).ToList();
        int wh = TopLevel(tail, 0, x => x.Is("WHERE"));
        if (wh >= 0)
        {
            r.AddRange(tail.Take(wh)); r.Add(tail[wh]); r.Add(new Tok { K = TK.Op, T = "(" }); r.AddRange(cond); r.Add(new Tok { K = TK.Op, T = ")" });
            r.Add(new Tok { K = TK.Ident, T = "AND" }); r.Add(new Tok { K = TK.Op, T = "(" }); r.AddRange(tail.Skip(wh + 1)); r.Add(new Tok { K = TK.Op, T = ")" });
        }
        else { r.AddRange(tail); r.Add(new Tok { K = TK.Ident, T = "WHERE" }); r.AddRange(cond); }
        return r;
    }

    // DELETE FROM a FROM t a JOIN ... WHERE → DELETE FROM t WHERE rowid IN (SELECT a.rowid FROM t a JOIN ... WHERE)
    void DeleteFrom(List<Tok> t, int from2)
    {
        string target = Name(t, 2);
        var sub = new List<Tok> { new Tok { K = TK.Ident, T = "SELECT" }, new Tok { K = TK.QIdent, T = target }, new Tok { K = TK.Op, T = "." }, new Tok { K = TK.Ident, T = "rowid" } };
        sub.AddRange(t.Skip(from2));
        int i = from2 + 1; string table = Name(t, i);
        string subSql = Tr(sub, out var ps);
        Query($"DELETE FROM {Translator.Quote(table)} WHERE rowid IN ({subSql})", ps, false);
    }

    void InsertExec(List<Tok> t, int ex)
    {
        var head = Tr(t.Take(ex).ToList(), out var ps);
        var captured = new List<object[]>();
        capture = captured;
        try { Exec(t.Skip(ex).ToList()); } finally { capture = null; }
        int n = 0;
        foreach (var row in captured)
        {
            var p = new Dictionary<string, object>(ps);
            for (int i = 0; i < row.Length; i++) p["@c" + i] = row[i];
            curCmd = 0xC3;
            using var cmd = Conn.CreateCommand(); cmd.CommandText = head + " VALUES (" + string.Join(",", row.Select((_, i) => "@c" + i)) + ")"; Bind(cmd, p);
            n += cmd.ExecuteNonQuery();
        }
        rowcount = n; Done(n);
    }

    List<object[]> capture;

    // ---------------- variables
    void Declare(List<Tok> t)
    {
        int i = 1;
        while (i < t.Count)
        {
            string name = t[i].T; i++;
            if (i < t.Count && t[i].Is("AS")) i++;
            if (i < t.Count && t[i].Is("TABLE"))
            {
                var def = Tr(t.Skip(i + 1).ToList(), out _);
                Raw($"DROP TABLE IF EXISTS temp.{Translator.Quote(name.ToLowerInvariant())}");
                Raw($"CREATE TEMP TABLE {Translator.Quote(name.ToLowerInvariant())} {CreateTableBody(t.Skip(i + 1).ToList(), name)}");
                tableVars.Add(name);
                return;
            }
            int st = i; i++;
            if (i < t.Count && t[i].IsOp("(")) { while (!t[i].IsOp(")")) i++; i++; }
            string type = string.Concat(t.Skip(st).Take(i - st).Select(x => x.T));
            object v = null;
            if (i < t.Count && t[i].IsOp("="))
            {
                int end = TopLevel(t, i + 1, x => x.IsOp(",")); if (end < 0) end = t.Count;
                v = Val.To(Eval(t.GetRange(i + 1, end - i - 1)), type); i = end;
            }
            Vars[name] = new Var { Type = type, Value = v };
            if (i < t.Count && t[i].IsOp(",")) i++;
        }
    }

    void SetVar(string name, object v)
    {
        if (!Vars.TryGetValue(name, out var x)) throw new SqlError(137, $"Must declare the scalar variable \"{name}\".", 15, 2);
        x.Value = Val.To(v, x.Type);
    }

    void Set(List<Tok> t)
    {
        if (t.Count > 2 && t[1].K == TK.Var)
        {
            var op = t[2].T; var v = Eval(t.Skip(3).ToList());
            if (op == "+=") v = Add(GetVar(t[1].T), v);
            else if (op == "-=") v = Val.ToDouble(GetVar(t[1].T)) - Val.ToDouble(v);
            SetVar(t[1].T, v); return;
        }
        string opt = t[1].U; bool on = t.Count > 2 && t[^1].Is("ON");
        if (opt == "NOCOUNT") nocount = on;
        else if (opt == "FMTONLY") fmtonly = on;
    }

    // ---------------- messages, transactions
    void Raiserror(List<Tok> t)
    {
        int open = 1; if (!t[open].IsOp("(")) throw new SqlError(102, "Incorrect syntax near 'RAISERROR'.", 15);
        int close = MatchParen(t, 1);
        var args = new List<object>(); int i = 2;
        while (i < close)
        {
            int c = TopLevel(t, i, x => x.IsOp(",")); if (c < 0 || c > close) c = close;
            args.Add(Eval(t.GetRange(i, c - i))); i = c + 1;
        }
        object m = args[0]; int sev = (int)Val.ToLong(args[1]), state = (int)Val.ToLong(args[2]);
        int num = 50000; string text;
        if (m is long l) { num = (int)l; text = $"Error {l}, severity {sev}, state {state} was raised, but no message with that error number was found in sys.messages."; }
        else text = Format(Val.ToStr(m), args.Skip(3).ToList());
        if (sev <= 10) { w.Message(false, num, state, sev, text); return; }
        throw new SqlError(num, text, sev, state) { AbortBatch = false };
    }

    static string Format(string f, List<object> args)
    {
        int k = 0;
        return Regex.Replace(f, @"%[-+ 0#]*(\d+|\*)?(\.\d+)?(h|l)?([sdiuxXo%])", m =>
        {
            if (m.Groups[4].Value == "%") return "%";
            var a = k < args.Count ? args[k++] : null;
            return a == null ? "(null)" : m.Groups[4].Value is "s" ? Val.ToStr(a) : Val.ToLong(a).ToString();
        });
    }

    void Tran(List<Tok> t)
    {
        string u = t[0].U;
        if (u == "BEGIN") { if (trancount++ == 0) Raw("BEGIN IMMEDIATE"); }
        else if (u == "COMMIT") { if (trancount == 0) throw new SqlError(3902, "The COMMIT TRANSACTION request has no corresponding BEGIN TRANSACTION."); if (--trancount == 0) Raw("COMMIT"); }
        else
        {
            if (trancount == 0) throw new SqlError(3903, "The ROLLBACK TRANSACTION request has no corresponding BEGIN TRANSACTION.");
            trancount = 0; Raw("ROLLBACK");
        }
    }

    static long txnIds;
    long txnId;

    /// <summary>SqlConnection.BeginTransaction / Commit / Rollback (a transaction manager request).</summary>
    public void TransactionRequest(byte[] d, int at)
    {
        int type = BitConverter.ToUInt16(d, at);
        void Env(int kind, bool isNew)
        {
            w.Byte(0xE3); w.UShort(11); w.Byte((byte)kind);
            if (isNew) { w.Byte(8); w.Long(txnId); w.Byte(0); } else { w.Byte(0); w.Byte(8); w.Long(txnId); }
        }
        try
        {
            if (type == 5) { if (trancount++ == 0) Raw("BEGIN IMMEDIATE"); txnId = Interlocked.Increment(ref txnIds); Env(8, true); }
            else if (type is 7 or 8)
            {
                if (trancount > 0) { trancount = 0; Raw(type == 7 ? "COMMIT" : "ROLLBACK"); }
                Env(type == 7 ? 9 : 10, false);
                int nameLen = d[at + 2]; int flagAt = at + 3 + nameLen * 2;
                if (flagAt < d.Length && (d[flagAt] & 1) != 0) { trancount = 1; Raw("BEGIN IMMEDIATE"); txnId = Interlocked.Increment(ref txnIds); Env(8, true); }
            }
            w.Done(0xFD, 0, 0);
        }
        catch (SqliteException e) { SendError(Map(e)); w.Done(0xFD, 0x02, 0); }
    }

    void CheckNoTran() { if (trancount > 0) { trancount = 0; try { Raw("ROLLBACK"); } catch { } } }
}
