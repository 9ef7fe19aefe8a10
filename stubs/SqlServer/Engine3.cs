// A stand-in for SQL Server for this project's tests and runs: DDL, databases and their files, BACKUP and RESTORE.
using System.Diagnostics;
using System.Text;
using System.Text.RegularExpressions;

namespace SqlServerStandIn;

partial class Engine
{
    public const string BackupHeader = "-- SqlServer stand-in backup";

    void Ddl(Stmt s)
    {
        var t = s.Toks; string verb = t[0].U; int i = 1; if (t.Count < 3) throw new SqlError(102, $"Incorrect syntax near '{t[^1].T}'.", 15); string text = s.Text ?? Source(t);
        string what = t[i].U;
        if (verb != "DROP" && what is "UNIQUE" or "CLUSTERED" or "NONCLUSTERED") { int k = i; while (!t[k].Is("INDEX")) k++; CreateIndex(t, i, k, text); return; }
        switch (what)
        {
            case "TABLE": if (verb == "CREATE") CreateTable(t, text); else if (verb == "ALTER") AlterTable(t, text); else DropObjects(t, "table"); return;
            case "INDEX": if (verb == "CREATE") CreateIndex(t, i, i, text); else if (verb == "DROP") DropIndex(t); return;
            case "VIEW": case "PROC": case "PROCEDURE":
                if (verb == "DROP") { DropObjects(t, what == "VIEW" ? "view" : "procedure"); return; }
                CreateModule(t, s.Text, verb == "ALTER", what); return;
            case "DATABASE":
                if (verb == "CREATE") CreateDatabase(t); else if (verb == "DROP") DropDatabase(t); else AlterDatabase(t);
                return;
            case "LOGIN": case "USER" when verb != "CREATE": Principal(t, verb, what); return;
            default: throw new SqlError(50000, $"SQL Server stand-in: {verb} {what} is not supported.");
        }
    }

    static string Source(List<Tok> t) => string.Join(" ", t.Select(x => x.ToString()));

    // ---------------- tables
    void CreateTable(List<Tok> t, string text)
    {
        int i = 2; string name = Name(t, i); i = NameEnd(t, i);
        bool temp = name.StartsWith('#');
        string body = CreateTableBody(t.Skip(i).ToList(), name, out long seed);
        try { Raw($"CREATE {(temp ? "TEMP " : "")}TABLE {Translator.Quote(name)} {body}"); }
        catch (Microsoft.Data.Sqlite.SqliteException e) when (e.Message.Contains("already exists")) { throw new SqlError(2714, $"There is already an object named '{name}' in the database."); }
        if (seed != 1) Raw($"INSERT INTO {(temp ? "temp." : "")}sqlite_sequence (name, seq) VALUES ({Translator.Literal(name)}, {seed - 1})");
        if (!temp) Record(name, "U", text, null);
    }

    string CreateTableBody(List<Tok> t, string table) => CreateTableBody(t, table, out _);

    string CreateTableBody(List<Tok> t, string table, out long seed)
    {
        seed = 1;
        int close = MatchParen(t, 0);
        var inner = t.GetRange(1, close - 1);
        var elems = SplitTop(inner);
        string identity = null;
        foreach (var e in elems) if (e.Count > 1 && e.Any(x => x.Is("IDENTITY")) && !e[0].Is("CONSTRAINT")) identity = e[0].T;
        var outp = new List<string>();
        foreach (var e0 in elems)
        {
            var e = e0; if (e.Count == 0) continue;
            if (e[0].Is("CONSTRAINT")) e = e.Skip(2).ToList();
            if (e[0].Is("PRIMARY") || e[0].Is("UNIQUE"))
            {
                var cols = Cols(e);
                if (identity != null && cols.Count == 1 && cols[0].Equals(identity, StringComparison.OrdinalIgnoreCase)) continue;
                outp.Add((e[0].Is("PRIMARY") && identity == null ? "PRIMARY KEY" : "UNIQUE") + " (" + string.Join(", ", cols.Select(Translator.Quote)) + ")");
                continue;
            }
            if (e[0].Is("FOREIGN") || e[0].Is("CHECK") || e[0].Is("INDEX") || e[0].Is("PERIOD")) continue;
            outp.Add(ColumnDef(e, identity, ref seed, false));
        }
        return "(" + string.Join(", ", outp) + ")";
    }

    static List<string> Cols(List<Tok> e)
    {
        int k = e.FindIndex(x => x.IsOp("(")); var r = new List<string>();
        for (int j = k + 1; j < e.Count && !e[j].IsOp(")"); j++) if (e[j].IsName && !e[j].Is("ASC") && !e[j].Is("DESC")) r.Add(e[j].T);
        return r;
    }

    static List<List<Tok>> SplitTop(List<Tok> t)
    {
        var r = new List<List<Tok>> { new() }; int d = 0;
        foreach (var x in t)
        {
            if (x.IsOp("(")) d++; else if (x.IsOp(")")) d--;
            if (d == 0 && x.IsOp(",")) { r.Add(new()); continue; }
            r[^1].Add(x);
        }
        return r;
    }

    string ColumnDef(List<Tok> e, string identity, ref long seed, bool adding)
    {
        string name = e[0].T; int i = 1; var sb = new StringBuilder(Translator.Quote(name));
        if (i < e.Count && e[i].Is("AS")) return sb.ToString(); // computed column: kept as a plain column
        string type = "";
        if (i < e.Count && e[i].IsName && !e[i].Is("IDENTITY") && !e[i].Is("NOT") && !e[i].Is("NULL"))
        {
            type = e[i].T; i++;
            if (i < e.Count && e[i].IsOp(".")) { type = e[i + 1].T; i += 2; }
            if (i < e.Count && e[i].IsOp("(")) { int c = e.FindIndex(i, x => x.IsOp(")")); type += "(" + string.Concat(e.Skip(i + 1).Take(c - i - 1).Select(x => x.T)).Replace("max", "2147483647", StringComparison.OrdinalIgnoreCase) + ")"; i = c + 1; }
        }
        bool isIdentity = name.Equals(identity, StringComparison.OrdinalIgnoreCase);
        bool notNull = false, pk = false, unique = false; string def = null;
        for (; i < e.Count; i++)
        {
            var x = e[i];
            if (x.Is("IDENTITY"))
            {
                if (i + 1 < e.Count && e[i + 1].IsOp("(")) { if (e[i + 2].K == TK.Num) seed = long.Parse(e[i + 2].T); i = e.FindIndex(i, y => y.IsOp(")")); }
            }
            else if (x.Is("NOT") && i + 1 < e.Count && e[i + 1].Is("NULL")) { notNull = true; i++; }
            else if (x.Is("PRIMARY")) { pk = true; i++; }
            else if (x.Is("UNIQUE")) unique = true;
            else if (x.Is("CONSTRAINT") || x.Is("COLLATE")) i++;
            else if (x.Is("DEFAULT"))
            {
                int st = i + 1, end = st + 1;
                if (e[st].IsOp("(")) end = e.FindIndex(st, y => y.IsOp(")")) is var _ ? MatchParen(e, st) + 1 : end;
                else if (e[st].K == TK.Ident && end < e.Count && e[end].IsOp("(")) end = MatchParen(e, end) + 1;
                else if (e[st].IsOp("-")) end = st + 2;
                def = DefaultExpr(e.GetRange(st, end - st)); i = end - 1;
            }
            else if (x.Is("REFERENCES")) { i++; if (i + 1 < e.Count && e[i + 1].IsOp("(")) i = MatchParen(e, i + 1); }
            else if (x.Is("CHECK") && i + 1 < e.Count) i = MatchParen(e, i + 1);
        }
        if (isIdentity && !adding) return sb + " INTEGER PRIMARY KEY AUTOINCREMENT";
        sb.Append(' ').Append(type);
        if (Types.IsChar(type)) sb.Append(" COLLATE NOCASE");
        if (notNull && !(adding && def == null)) sb.Append(" NOT NULL");
        if (def != null) sb.Append(" DEFAULT ").Append(def);
        if (pk && !adding) sb.Append(" PRIMARY KEY"); else if (unique && !adding) sb.Append(" UNIQUE");
        return sb.ToString();
    }

    static int MatchParen(List<Tok> t, int open)
    {
        int d = 0;
        for (int i = open; i < t.Count; i++) { if (t[i].IsOp("(")) d++; else if (t[i].IsOp(")") && --d == 0) return i; }
        return t.Count - 1;
    }

    string DefaultExpr(List<Tok> e)
    {
        var text = string.Concat(e.Select(x => x.T)).ToLowerInvariant();
        if (Regex.IsMatch(text, "getdate|current_timestamp|sysdatetime")) return "(strftime('%Y-%m-%d %H:%M:%f','now','localtime'))";
        if (text.Contains("getutcdate")) return "(strftime('%Y-%m-%d %H:%M:%f','now'))";
        if (text.Contains("newid")) return "(upper(hex(randomblob(4)) || '-' || hex(randomblob(2)) || '-' || hex(randomblob(2)) || '-' || hex(randomblob(2)) || '-' || hex(randomblob(6))))";
        var sql = new Translator(this).Translate(e);
        return sql.StartsWith('(') ? sql : "(" + sql + ")";
    }

    void AlterTable(List<Tok> t, string text)
    {
        int i = 2; string name = Name(t, i); i = NameEnd(t, i);
        if (i < t.Count && (t[i].Is("WITH"))) i += 2;
        if (i < t.Count && t[i].Is("ADD") && !(t[i + 1].Is("CONSTRAINT") || t[i + 1].Is("PRIMARY") || t[i + 1].Is("FOREIGN") || t[i + 1].Is("UNIQUE") || t[i + 1].Is("CHECK") || t[i + 1].Is("DEFAULT")))
        {
            long seed = 1;
            foreach (var e in SplitTop(t.Skip(i + 1).ToList()))
            {
                if (e.Count == 0 || e[0].Is("CONSTRAINT")) continue;
                Raw($"ALTER TABLE {Translator.Quote(name)} ADD COLUMN {ColumnDef(e, null, ref seed, true)}");
            }
        }
        else if (i < t.Count && t[i].Is("DROP") && t[i + 1].Is("COLUMN"))
        {
            foreach (var e in SplitTop(t.Skip(i + 2).ToList())) Raw($"ALTER TABLE {Translator.Quote(name)} DROP COLUMN {Translator.Quote(e[^1].T)}");
        }
        if (!name.StartsWith('#')) Record(name + "#alter", "ALTER", text, name);
    }

    void CreateIndex(List<Tok> t, int from, int idx, string text)
    {
        bool unique = t.Skip(from).Take(idx - from).Any(x => x.Is("UNIQUE"));
        string name = t[idx + 1].T; int on = idx + 2; string table = Name(t, on + 1); int i = NameEnd(t, on + 1);
        var cols = Cols(t.Skip(i).ToList());
        Raw($"CREATE {(unique ? "UNIQUE " : "")}INDEX {Translator.Quote(table + "$" + name)} ON {Translator.Quote(table)} ({string.Join(", ", cols.Select(Translator.Quote))})");
        if (!table.StartsWith('#')) Record(name, "IX", text, table);
    }

    void DropIndex(List<Tok> t)
    {
        int i = 2; if (t[i].Is("IF")) i += 2;
        string a = t[i].T, table; string name;
        if (i + 1 < t.Count && t[i + 1].Is("ON")) { name = a; table = Name(t, i + 2); } else { name = Name(t, i); table = a; }
        Raw($"DROP INDEX IF EXISTS {Translator.Quote(table + "$" + name)}");
        Raw1("DELETE FROM __objects WHERE type = 'IX' AND name = @n AND parent = @p", new() { ["@n"] = name, ["@p"] = table });
    }

    void DropObjects(List<Tok> t, string kind)
    {
        int i = 2; bool ifExists = false;
        if (t[i].Is("IF")) { ifExists = true; i += 2; }
        foreach (var e in SplitTop(t.Skip(i).ToList()))
        {
            string name = e[^1].T;
            if (name.StartsWith('#'))
            {
                if (Raw1($"SELECT count(*) FROM sqlite_temp_master WHERE name = {Translator.Literal(name)}")[0][0] is long c && c == 0)
                { if (ifExists) continue; throw new SqlError(3701, $"Cannot drop the table '{name}', because it does not exist or you do not have permission.", 11, 5); }
                Raw($"DROP TABLE temp.{Translator.Quote(name)}"); continue;
            }
            string type = kind switch { "table" => "U", "view" => "V", _ => "P" };
            var exists = Raw1("SELECT count(*) FROM __objects WHERE name = @n AND type = @t", new() { ["@n"] = name, ["@t"] = type })[0][0] is long n && n > 0;
            if (!exists) { if (ifExists) continue; throw new SqlError(3701, $"Cannot drop the {kind} '{name}', because it does not exist or you do not have permission.", 11, 5); }
            if (type == "U") Raw($"DROP TABLE IF EXISTS {Translator.Quote(name)}");
            if (type == "V") Raw($"DROP VIEW IF EXISTS {Translator.Quote(name)}");
            Unrecord(name);
        }
    }

    void CreateModule(List<Tok> t, string text, bool alter, string what)
    {
        int i = 2;
        string name = Name(t, i);
        string type = what == "VIEW" ? "V" : "P";
        bool exists = Raw1("SELECT count(*) FROM __objects WHERE name = @n", new() { ["@n"] = name })[0][0] is long n && n > 0;
        if (exists && !alter) throw new SqlError(2714, $"There is already an object named '{name}' in the database.");
        if (!exists && alter) throw new SqlError(208, $"Invalid object name '{name}'.");
        // store it as a CREATE statement
        var stored = Regex.Replace(text, @"^\s*ALTER\b", "CREATE", RegexOptions.IgnoreCase);
        if (type == "V")
        {
            while (i < t.Count && !t[i].Is("AS")) i++;
            int cols = t.FindIndex(2, x => x.IsOp("(")); string colList = "";
            if (cols > 0 && cols < i) colList = "(" + string.Join(", ", Cols(t.Skip(cols - 1).ToList()).Select(Translator.Quote)) + ")";
            var sql = new Translator(this).Translate(t.Skip(i + 1).Where(x => !x.IsOp(";")).ToList());
            if (exists) Raw($"DROP VIEW IF EXISTS {Translator.Quote(name)}");
            Raw($"CREATE VIEW {Translator.Quote(name)} {colList} AS {sql}");
        }
        else
        {
            var def = ParseModule(stored);
            lock (procCache) procCache[stored] = def;
        }
        if (exists) Raw1("DELETE FROM __objects WHERE name = @n AND type = @t", new() { ["@n"] = name, ["@t"] = type });
        Record(name, type, stored.TrimEnd(), null);
    }

    // ---------------- logins and their database users: master's table logins (name, password, dbuser; no dbuser: none)
    void Principal(List<Tok> t, string verb, string what)
    {
        string name = t[2].T, v = verb.ToLowerInvariant(), gone = $"Cannot {v} the {what.ToLowerInvariant()} '{name}', because it does not exist or you do not have permission.";
        var opts = new Dictionary<string, Tok>(StringComparer.OrdinalIgnoreCase);
        for (int i = 4; i + 2 < t.Count; i += 4) opts[t[i].T] = t[i + 2]; // WITH a = x , b = y
        string pw = !opts.TryGetValue("PASSWORD", out var p) ? null : p.K == TK.Str ? p.T : Val.ToStr(Eval(new() { p }));
        if (what == "USER")
        {
            if (name.Equals("dbo", StringComparison.OrdinalIgnoreCase)) throw new SqlError(15150, $"Cannot {v} the user 'dbo'.");
            if (verb == "ALTER" && !opts.ContainsKey("NAME")) throw new SqlError(50000, "SQL Server stand-in: this ALTER USER is not supported.");
            if (Server.Exec("UPDATE logins SET dbuser = $v WHERE dbuser = $u COLLATE NOCASE", ("$v", verb == "ALTER" ? opts["NAME"].T : null), ("$u", name)) == 0) throw new SqlError(15151, gone);
            return;
        }
        bool exists = Server.Query("SELECT 1 FROM logins WHERE name = $n", ("$n", name)).Count > 0;
        if (verb == "CREATE")
        {
            if (exists) throw new SqlError(15025, $"The server principal '{name}' already exists.");
            Server.Exec("INSERT INTO logins VALUES ($n, $p, NULL)", ("$n", name), ("$p", pw)); // no database user yet: USER_NAME() is guest
            return;
        }
        if (!exists) throw new SqlError(15151, gone);
        if (verb == "DROP")
        {
            lock (Server.Sessions) if (Server.Sessions.Any(e => e.LoginName.Equals(name, StringComparison.OrdinalIgnoreCase))) throw new SqlError(15434, $"Could not drop login '{name}' as the user is currently logged in.");
            Server.Exec("DELETE FROM logins WHERE name = $n", ("$n", name));
            return;
        }
        if (opts.Keys.Any(k => k.ToUpperInvariant() is not ("PASSWORD" or "CHECK_POLICY" or "CHECK_EXPIRATION"))) throw new SqlError(50000, "SQL Server stand-in: this ALTER LOGIN is not supported.");
        if (pw != null) Server.Exec("UPDATE logins SET password = $p WHERE name = $n", ("$p", pw), ("$n", name));
    }

    // ---------------- databases
    static string Opt(List<Tok> t, ref int i)
    {
        // value of NAME = x / FILENAME = 'x'
        i += 2; return t[i].T;
    }

    void CreateDatabase(List<Tok> t)
    {
        string name = t[2].T;
        if (Server.FindDb(name) != null) throw new SqlError(1801, $"Database '{name}' already exists. Choose a different database name.");
        string dataName = name, logName = name + "_log", data = null, log = null; bool inLog = false;
        for (int i = 3; i < t.Count; i++)
        {
            if (t[i].Is("LOG")) inLog = true;
            if (t[i].Is("NAME") && t[i + 1].IsOp("=")) { var v = Opt(t, ref i); if (inLog) logName = v; else dataName = v; }
            if (t[i].Is("FILENAME") && t[i + 1].IsOp("=")) { var v = Server.MapPath(Opt(t, ref i)); if (inLog) log = v; else data = v; }
        }
        data ??= Path.Combine(Server.DataDir, name + ".mdf"); log ??= Path.Combine(Server.DataDir, name + "_log.ldf");
        if (File.Exists(data)) throw new SqlError(1802, $"CREATE DATABASE failed. The file '{data}' already exists.");
        MakeDbFile(data, log);
        Server.NewDatabase(name, data, log, dataName, logName);
    }

    static void MakeDbFile(string data, string log)
    {
        Directory.CreateDirectory(Path.GetDirectoryName(data));
        using (var c = Server.Open(data)) { using var cmd = c.CreateCommand(); cmd.CommandText = "CREATE TABLE IF NOT EXISTS __objects (object_id INTEGER PRIMARY KEY AUTOINCREMENT, name TEXT COLLATE NOCASE, type TEXT, parent TEXT COLLATE NOCASE, sql TEXT, create_date TEXT);"; cmd.ExecuteNonQuery(); }
        Server.WriteLogPlaceholder(log);
    }

    void DropDatabase(List<Tok> t)
    {
        int i = 2; bool ifExists = false; if (t[i].Is("IF")) { ifExists = true; i += 2; }
        foreach (var e in SplitTop(t.Skip(i).ToList()))
        {
            string name = e[^1].T; var d = Server.FindDb(name);
            if (d == null) { if (ifExists) continue; throw new SqlError(3701, $"Cannot drop the database '{name}', because it does not exist or you do not have permission.", 11); }
            if (d.Id <= 4) throw new SqlError(3708, $"Cannot drop the database '{d.Name}' because it is a system database.");
            if (d.Id == DbId || Server.InUse(d.Id, this) > 0) throw new SqlError(3702, $"Cannot drop database \"{d.Name}\" because it is currently in use.");
            Server.Exec("DELETE FROM databases WHERE database_id = $i", ("$i", d.Id));
            Server.Exec("DELETE FROM files WHERE database_id = $i", ("$i", d.Id));
            if (d.State == 0) { TryDelete(d.DataFile); TryDelete(d.LogFile); }
        }
    }

    static void TryDelete(string p) { try { if (p != null) File.Delete(p); File.Delete(p + "-journal"); } catch { } }

    void AlterDatabase(List<Tok> t)
    {
        string name = t[2].T;
        if (name.Equals("CURRENT", StringComparison.OrdinalIgnoreCase)) name = Db;
        var d = Server.FindDb(name) ?? throw new SqlError(5011, $"User does not have permission to alter database '{name}', the database does not exist, or the database is not in a state that allows access checks.", 14, 7);
        if (t[3].Is("SET"))
        {
            if (t.Skip(4).Any(x => x.Is("OFFLINE")))
            {
                if (d.Id <= 4) throw new SqlError(5058, $"Option 'OFFLINE' cannot be set in database '{d.Name}'.");
                Server.Exec("UPDATE databases SET state = 6 WHERE database_id = $i", ("$i", d.Id));
                if (d.Id == DbId) OpenDb(Server.FindDb("master"));
            }
            else if (t.Skip(4).Any(x => x.Is("ONLINE")))
            {
                if (!File.Exists(d.DataFile))
                {
                    w.Message(true, 5120, 101, 16, $"Unable to open the physical file \"{d.DataFile}\". Operating system error 2: \"2(The system cannot find the file specified.)\".");
                    throw new SqlError(5069, "ALTER DATABASE statement failed.");
                }
                if (d.LogFile != null && !File.Exists(d.LogFile)) Server.WriteLogPlaceholder(d.LogFile);
                Server.Exec("UPDATE databases SET state = 0 WHERE database_id = $i", ("$i", d.Id));
            }
            return;
        }
        if (t[3].Is("MODIFY") && t[4].Is("FILE"))
        {
            string fname = null, path = null;
            for (int i = 5; i < t.Count; i++)
            {
                if (t[i].Is("NAME") && t[i + 1].IsOp("=")) fname = Opt(t, ref i);
                else if (t[i].Is("FILENAME") && t[i + 1].IsOp("=")) path = Opt(t, ref i);
            }
            if (Server.Query("SELECT count(*) FROM files WHERE database_id = $i AND name = $n", ("$i", d.Id), ("$n", fname))[0][0] is long c && c == 0)
                throw new SqlError(5041, $"MODIFY FILE failed. File '{fname}' does not exist.");
            if (path != null)
            {
                Server.Exec("UPDATE files SET physical_name = $p WHERE database_id = $i AND name = $n", ("$p", Server.MapPath(path)), ("$i", d.Id), ("$n", fname));
                Info(5058, $"The file \"{fname}\" has been modified in the system catalog. The new path will be used the next time the database is started.");
            }
            return;
        }
        throw new SqlError(50000, "SQL Server stand-in: this ALTER DATABASE is not supported.");
    }

    // ---------------- BACKUP / RESTORE
    class Options { public string Db; public List<string> Disks = new(); public Dictionary<string, object> With = new(StringComparer.OrdinalIgnoreCase); public List<(string, string)> Moves = new(); public string Kind; }

    Options ParseBackupOptions(List<Tok> t)
    {
        var o = new Options(); int i = 1;
        o.Kind = t[i].U; i++;
        if (o.Kind is "DATABASE" or "LOG") { o.Db = t[i].K == TK.Var ? Val.ToStr(GetVar(t[i].T)) : t[i].T; i++; }
        while (i < t.Count && (t[i].Is("FROM") || t[i].Is("TO") || t[i].IsOp(",")))
        {
            i++;
            if (t[i].Is("DISK") || t[i].Is("URL") || t[i].Is("TAPE")) { int c = End(t, i + 2); o.Disks.Add(Val.ToStr(Eval(t.GetRange(i + 2, c - i - 2)))); i = c; }
        }
        if (i < t.Count && t[i].Is("WITH"))
        {
            i++;
            while (i < t.Count)
            {
                string key = t[i].U; int c;
                if (key == "MOVE")
                {
                    int to = TopLevel(t, i + 1, x => x.Is("TO")); c = End(t, to + 1);
                    o.Moves.Add((Val.ToStr(Eval(t.GetRange(i + 1, to - i - 1))), Val.ToStr(Eval(t.GetRange(to + 1, c - to - 1)))));
                }
                else if (i + 1 < t.Count && t[i + 1].IsOp("=")) { c = End(t, i + 2); o.With[key] = Eval(t.GetRange(i + 2, c - i - 2)); }
                else { c = i + 1; o.With[key ?? t[i].T] = true; }
                i = c + 1;
            }
        }
        return o;
    }

    static int End(List<Tok> t, int from) { int c = TopLevel(t, from, x => x.IsOp(",") || x.Is("WITH") || x.Is("TO")); return c < 0 ? t.Count : c; }

    void Progress(int stats, ref int last, double fraction)
    {
        if (stats <= 0) return;
        int pct = (int)(fraction * 100);
        while (last + stats <= pct)
        {
            last += stats; Info(3211, $"{last} percent processed.");
            w.Done(0xFF, 0x01, 0); w.Flush(false);
        }
    }

    void Backup(List<Tok> t)
    {
        var o = ParseBackupOptions(t);
        var sw = Stopwatch.StartNew();
        var d = Server.FindDb(o.Db) ?? throw new SqlError(911, $"Database '{o.Db}' does not exist. Make sure that the name is entered correctly.");
        if (d.State != 0) throw new SqlError(942, $"Database '{d.Name}' cannot be opened because it is offline.", 14);
        string path = Server.MapPath(o.Disks.FirstOrDefault() ?? throw new SqlError(3201, "Cannot open backup device ''."));
        if (!Directory.Exists(Path.GetDirectoryName(path)))
        {
            w.Message(true, 3201, 1, 16, $"Cannot open backup device '{path}'. Operating system error 3(The system cannot find the path specified.).");
            throw new SqlError(3013, "BACKUP DATABASE is terminating abnormally.");
        }
        int stats = o.With.TryGetValue("STATS", out var st) ? (st is bool ? 10 : (int)Val.ToLong(st)) : 0, last = 0;
        var sb = new StringBuilder();
        sb.Append(BackupHeader).Append(" of database [").Append(d.Name).Append("]\n");
        sb.Append("-- file: ").Append(d.DataName).Append(" ROWS\n-- file: ").Append(d.LogName).Append(" LOG\n");
        using (var c = Server.Open(d.DataFile))
        {
            var objs = new List<object[]>();
            using (var cmd = c.CreateCommand())
            {
                cmd.CommandText = "SELECT name, type, sql FROM __objects ORDER BY object_id";
                using var r = cmd.ExecuteReader(); while (r.Read()) objs.Add(new object[] { r.GetString(0), r.GetString(1), r.IsDBNull(2) ? null : r.GetString(2) });
            }
            foreach (var ob in objs) if (ob[2] is string sql) sb.Append(sql.TrimEnd().TrimEnd(';')).Append("\nGO\n");
            var tables = objs.Where(x => (string)x[1] == "U").Select(x => (string)x[0]).Distinct(StringComparer.OrdinalIgnoreCase).ToList();
            int k = 0;
            foreach (var tb in tables)
            {
                using var cmd = c.CreateCommand(); cmd.CommandText = $"SELECT * FROM {Translator.Quote(tb)}";
                using var r = cmd.ExecuteReader();
                string cols = string.Join(", ", Enumerable.Range(0, r.FieldCount).Select(x => "[" + r.GetName(x) + "]"));
                bool any = false;
                while (r.Read())
                {
                    if (!any) { sb.Append($"SET IDENTITY_INSERT [{tb}] ON\n"); any = true; }
                    var vals = new object[r.FieldCount]; r.GetValues(vals);
                    sb.Append($"INSERT INTO [{tb}] ({cols}) VALUES (").Append(string.Join(", ", vals.Select(v => v is string s ? "N" + Translator.Literal(s) : v is byte[] b ? "0x" + Convert.ToHexString(b) : Translator.Literal(v)))).Append(")\n");
                }
                if (any) sb.Append($"SET IDENTITY_INSERT [{tb}] OFF\nGO\n");
                Progress(stats, ref last, (double)++k / tables.Count * 0.9);
            }
        }
        File.WriteAllText(path, sb.ToString());
        Progress(stats, ref last, 1.0);
        int pages = sb.Length / 8192 + 2;
        Info(4035, $"Processed {pages} pages for database '{d.Name}', file '{d.DataName}' on file 1.");
        Info(4035, $"Processed 1 pages for database '{d.Name}', file '{d.LogName}' on file 1.");
        Info(3014, $"BACKUP DATABASE successfully processed {pages + 1} pages in {sw.Elapsed.TotalSeconds:0.000} seconds ({sb.Length / 1048576.0 / Math.Max(0.001, sw.Elapsed.TotalSeconds):0.000} MB/sec).");
    }

    (string name, List<(string logical, string type)> files, string script) ReadBackup(string path, string verb)
    {
        if (!File.Exists(path))
        {
            w.Message(true, 3201, 2, 16, $"Cannot open backup device '{path}'. Operating system error 2(The system cannot find the file specified.).");
            throw new SqlError(3013, $"{verb} is terminating abnormally.");
        }
        var text = File.ReadAllText(path);
        if (!text.StartsWith(BackupHeader))
        {
            w.Message(true, 3241, 0, 16, $"The media family on device '{path}' is incorrectly formed. SQL Server cannot process this media family.");
            throw new SqlError(3013, $"{verb} is terminating abnormally.");
        }
        var first = text.Split('\n')[0];
        var m = Regex.Match(first, @"^-- SqlServer stand-in backup(?:\s+of\s+database)?[\s:]*\[?([^\]\r]*)\]?");
        string name = m.Groups[1].Value.Trim();
        var files = Regex.Matches(text, @"^-- file: (.+?) (ROWS|LOG)\r?$", RegexOptions.Multiline).Select(x => (x.Groups[1].Value, x.Groups[2].Value)).ToList();
        return (name, files, text);
    }

    void Restore(List<Tok> t)
    {
        var o = ParseBackupOptions(t); var sw = Stopwatch.StartNew();
        string verb = o.Kind == "DATABASE" ? "RESTORE DATABASE" : "RESTORE " + o.Kind;
        string path = Server.MapPath(o.Disks.FirstOrDefault() ?? "");
        var (srcName, files, script) = ReadBackup(path, verb);
        long fileNo = o.With.TryGetValue("FILE", out var fn) && fn is not bool ? Val.ToLong(fn) : 1;
        if (fileNo != 1) { w.Message(true, 4038, 1, 16, $"Cannot find file ID {fileNo} on device '{path}'."); throw new SqlError(3013, $"{verb} is terminating abnormally."); }
        string src = srcName == "" ? (o.Db ?? "database") : srcName;
        if (files.Count == 0) files = new() { (src, "ROWS"), (src + "_log", "LOG") };
        if (o.Kind != "DATABASE") throw new SqlError(3032, $"This RESTORE statement is not supported by the SQL Server stand-in.");
        string target = o.Db;
        foreach (var mv in o.Moves)
            if (!files.Any(f => f.logical.Equals(mv.Item1, StringComparison.OrdinalIgnoreCase)))
            {
                w.Message(true, 3234, 2, 16, $"Logical file '{mv.Item1}' is not part of database '{target}'. Use RESTORE FILELISTONLY to list the logical file names.");
                throw new SqlError(3013, $"{verb} is terminating abnormally.");
            }
        var existing = Server.FindDb(target);
        if (existing != null && existing.Id == DbId) throw new SqlError(3101, "Exclusive access could not be obtained because the database is in use.");
        if (existing != null && existing.Id <= 4) throw new SqlError(3108, "To restore the master database, the server must be running in single-user mode.");
        string Dest(string type, string logical)
        {
            var mv = o.Moves.FirstOrDefault(x => x.Item1.Equals(logical, StringComparison.OrdinalIgnoreCase));
            if (mv.Item2 != null) return Server.MapPath(mv.Item2);
            if (existing != null) return type == "ROWS" ? existing.DataFile : existing.LogFile ?? Path.Combine(Server.DataDir, target + "_log.ldf");
            return Path.Combine(Server.DataDir, target + (type == "ROWS" ? ".mdf" : "_log.ldf"));
        }
        var dataF = files.First(f => f.type == "ROWS"); var logF = files.FirstOrDefault(f => f.type == "LOG");
        string data = Dest("ROWS", dataF.logical), log = Dest("LOG", logF.logical ?? src + "_log");
        if (existing == null && File.Exists(data) && !o.With.ContainsKey("REPLACE"))
        {
            w.Message(true, 1834, 1, 16, $"The file '{data}' cannot be overwritten.  It is being used by database '{target}'.");
            throw new SqlError(3013, $"{verb} is terminating abnormally.");
        }
        int stats = o.With.TryGetValue("STATS", out var st) ? (st is bool ? 10 : (int)Val.ToLong(st)) : 0, last = 0;
        // build the database in a fresh file, then put it in place
        string tmp = data + ".restoring";
        TryDelete(tmp); Directory.CreateDirectory(Path.GetDirectoryName(data));
        MakeDbFile(tmp, log);
        var sub = new Engine(new TdsWriter(Stream.Null), login, AppName) { Conn = Server.Open(tmp), Db = target, DbId = existing?.Id ?? 0, dbPath = tmp };
        try
        {
            Functions.Register(sub.Conn, sub);
            sub.Raw($"ATTACH DATABASE {Translator.Literal(Server.MasterPath)} AS mastercat");
            PrepareCatalog(sub.Conn, sub.DbId);
            sub.seenCatalog = int.MinValue; sub.restoring = true;
            var parts = Lexer.SplitGo(script);
            sub.Raw("PRAGMA journal_mode = MEMORY; PRAGMA synchronous = OFF;");
            for (int k = 0; k < parts.Count; k++)
            {
                sub.RunList(new Parser(parts[k]).ParseAll());
                Progress(stats, ref last, (double)(k + 1) / parts.Count * 0.95);
            }
        }
        catch (Exception e) when (e is SqlError or Microsoft.Data.Sqlite.SqliteException)
        {
            sub.Close(); TryDelete(tmp);
            var se = e as SqlError ?? Map((Microsoft.Data.Sqlite.SqliteException)e);
            w.Message(true, se.Number, se.State, se.Class, se.Message);
            throw new SqlError(3013, $"{verb} is terminating abnormally.");
        }
        sub.Close();
        bool recovery = !o.With.ContainsKey("NORECOVERY");
        if (existing != null)
        {
            Server.Exec("DELETE FROM files WHERE database_id = $i", ("$i", existing.Id));
            Server.Exec("INSERT INTO files VALUES ($i, 1, 0, $n, $p)", ("$i", existing.Id), ("$n", dataF.logical), ("$p", data));
            Server.Exec("INSERT INTO files VALUES ($i, 2, 1, $n, $p)", ("$i", existing.Id), ("$n", logF.logical ?? src + "_log"), ("$p", log));
            Server.Exec("UPDATE databases SET state = $s WHERE database_id = $i", ("$s", recovery ? 0 : 1), ("$i", existing.Id));
            if (existing.DataFile != data) TryDelete(existing.DataFile);
        }
        File.Move(tmp, data, true);
        if (existing != null) Server.Bump(existing.Id);
        if (existing == null) Server.NewDatabase(target, data, log, dataF.logical, logF.logical ?? src + "_log", recovery ? 0 : 1);
        Server.CatalogVersion++;
        Progress(stats, ref last, 1.0);
        int pages = script.Length / 8192 + 2;
        Info(4035, $"Processed {pages} pages for database '{target}', file '{dataF.logical}' on file 1.");
        Info(4035, $"Processed 1 pages for database '{target}', file '{logF.logical ?? src + "_log"}' on file 1.");
        Info(3014, $"RESTORE DATABASE successfully processed {pages + 1} pages in {sw.Elapsed.TotalSeconds:0.000} seconds ({script.Length / 1048576.0 / Math.Max(0.001, sw.Elapsed.TotalSeconds):0.000} MB/sec).");
    }

    bool restoring;
}
