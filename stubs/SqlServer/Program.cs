// A stand-in for SQL Server for this project's tests and runs: start-up, settings, the master catalog and path mapping.
// Start: dotnet stubs/SqlServer/bin/Debug/net10.0/SqlServer.dll [--port 1433] [--data DIR]
using System.Globalization;
using System.Net;
using System.Net.Sockets;
using System.Text.Json;
using Microsoft.Data.Sqlite;

namespace SqlServerStandIn;

class Login { public string Name { get; set; } public string Password { get; set; } public string User { get; set; } public string DefaultDatabase { get; set; } }

static class Server
{
    public const string Name = "STANDIN";
    public static string DataDir;
    public static List<Login> Logins = new();
    public static int CatalogVersion;
    static SqliteConnection master;
    public static readonly object Lock = new();
    public static readonly HashSet<Engine> Sessions = new();
    public static readonly Dictionary<long, int> Generation = new(); // bumped when RESTORE replaces a database's file

    public static int Gen(long id) { lock (Generation) return Generation.TryGetValue(id, out var g) ? g : 0; }
    public static void Bump(long id) { lock (Generation) Generation[id] = Gen(id) + 1; }

    /// <summary>How many sessions have the database as their current one.</summary>
    public static int InUse(long dbId, Engine except = null) { lock (Sessions) return Sessions.Count(e => e.DbId == dbId && e != except); }

    static void Main(string[] args)
    {
        CultureInfo.DefaultThreadCurrentCulture = CultureInfo.InvariantCulture;
        CultureInfo.CurrentCulture = CultureInfo.InvariantCulture;
        int port = 1433;
        DataDir = Path.Combine(AppContext.BaseDirectory, "sqldata");
        for (int i = 0; i < args.Length; i++)
        {
            if (args[i] == "--port") port = int.Parse(args[++i]);
            else if (args[i] == "--data") DataDir = Path.GetFullPath(args[++i]);
        }
        Directory.CreateDirectory(DataDir);
        var settings = Path.Combine(AppContext.BaseDirectory, "settings.json");
        using (var doc = JsonDocument.Parse(File.ReadAllText(settings)))
            Logins = JsonSerializer.Deserialize<List<Login>>(doc.RootElement.GetProperty("Logins").GetRawText());
        OpenMaster();
        var listener = new TcpListener(IPAddress.Loopback, port);
        listener.Start();
        Console.WriteLine($"SQL Server stand-in listening on 127.0.0.1:{port}, data in {DataDir}");
        while (true)
        {
            var c = listener.AcceptTcpClient(); c.NoDelay = true;
            new Thread(() => new TdsSession(c).Run()) { IsBackground = true }.Start();
        }
    }

    public static string MasterPath => Path.Combine(DataDir, "master.mdf");

    static void OpenMaster()
    {
        bool fresh = !File.Exists(MasterPath);
        master = Open(MasterPath);
        Exec(@"CREATE TABLE IF NOT EXISTS databases (database_id INTEGER PRIMARY KEY, name TEXT COLLATE NOCASE UNIQUE, create_date TEXT, state INTEGER DEFAULT 0);
CREATE TABLE IF NOT EXISTS files (database_id INTEGER, file_id INTEGER, type INTEGER, name TEXT COLLATE NOCASE, physical_name TEXT);
CREATE TABLE IF NOT EXISTS logins (name TEXT COLLATE NOCASE, password TEXT, dbuser TEXT);
CREATE TABLE IF NOT EXISTS configurations (configuration_id INTEGER PRIMARY KEY, name TEXT COLLATE NOCASE, value INTEGER, minimum INTEGER, maximum INTEGER, value_in_use INTEGER, description TEXT, is_dynamic INTEGER, is_advanced INTEGER);
DROP VIEW IF EXISTS sys_databases; DROP VIEW IF EXISTS sys_master_files; DROP VIEW IF EXISTS sys_sysdatabases; DROP VIEW IF EXISTS sys_configurations; DROP VIEW IF EXISTS sys_sql_logins; DROP VIEW IF EXISTS sys_server_principals; DROP VIEW IF EXISTS sys_sysaltfiles;
CREATE VIEW sys_databases AS SELECT name, database_id, NULL AS source_database_id, X'01' AS owner_sid, create_date, 150 AS compatibility_level,
  'SQL_Latin1_General_CP1_CI_AS' AS collation_name, 0 AS user_access, 'MULTI_USER' AS user_access_desc, 0 AS is_read_only, state,
  CASE state WHEN 0 THEN 'ONLINE' WHEN 1 THEN 'RESTORING' ELSE 'OFFLINE' END AS state_desc, 3 AS recovery_model, 'SIMPLE' AS recovery_model_desc, 0 AS is_in_standby FROM databases;
CREATE VIEW sys_sysdatabases AS SELECT name, database_id AS dbid, X'01' AS sid, 0 AS mode, CASE state WHEN 0 THEN 0 ELSE 512 END AS status, create_date AS crdate,
  (SELECT physical_name FROM files f WHERE f.database_id = d.database_id AND f.file_id = 1) AS filename, 150 AS cmptlevel FROM databases d;
CREATE VIEW sys_master_files AS SELECT f.database_id, f.file_id, f.type, CASE f.type WHEN 0 THEN 'ROWS' ELSE 'LOG' END AS type_desc, CASE f.type WHEN 0 THEN 1 ELSE 0 END AS data_space_id,
  f.name, f.physical_name, d.state, CASE d.state WHEN 0 THEN 'ONLINE' WHEN 1 THEN 'RESTORING' ELSE 'OFFLINE' END AS state_desc
  FROM files f JOIN databases d ON d.database_id = f.database_id;
CREATE VIEW sys_configurations AS SELECT * FROM configurations;
CREATE VIEW sys_sql_logins AS SELECT name, rowid AS principal_id, 'S' AS type, 'SQL_LOGIN' AS type_desc, 0 AS is_disabled FROM logins;
CREATE VIEW sys_server_principals AS SELECT * FROM sys_sql_logins;");
        foreach (var l in Logins)
        {
            Exec("DELETE FROM logins WHERE name = $n", ("$n", l.Name));
            Exec("INSERT INTO logins VALUES ($n, $p, $u)", ("$n", l.Name), ("$p", l.Password), ("$u", l.User ?? "dbo"));
        }
        if (fresh)
        {
            foreach (var (id, n) in new[] { (1, "master"), (2, "tempdb"), (3, "model"), (4, "msdb") })
            {
                Exec("INSERT INTO databases VALUES ($i, $n, $d, 0)", ("$i", id), ("$n", n), ("$d", Val.Now()));
                string data = id == 1 ? MasterPath : Path.Combine(DataDir, n + ".mdf");
                Exec("INSERT INTO files VALUES ($i, 1, 0, $n, $p)", ("$i", id), ("$n", id == 1 ? "master" : n == "tempdb" ? "tempdev" : n + "data"), ("$p", data));
                Exec("INSERT INTO files VALUES ($i, 2, 1, $n, $p)", ("$i", id), ("$n", n == "tempdb" ? "templog" : n + "log"), ("$p", Path.Combine(DataDir, n + "_log.ldf")));
            }
            int cid = 100;
            foreach (var (n, v, adv) in new[] { ("show advanced options", 0, 0), ("Ole Automation Procedures", 0, 1), ("clr enabled", 0, 0), ("xp_cmdshell", 0, 1), ("max server memory (MB)", 2147483647, 1), ("remote access", 1, 0), ("user connections", 0, 1) })
                Exec("INSERT INTO configurations VALUES ($c, $n, $v, 0, 2147483647, $v, $n, 1, $a)", ("$c", cid++), ("$n", n), ("$v", v), ("$a", adv));
        }
    }

    public static SqliteConnection Open(string path)
    {
        var c = new SqliteConnection(new SqliteConnectionStringBuilder { DataSource = path, Pooling = false, DefaultTimeout = 60 }.ToString());
        c.Open();
        using (var cmd = c.CreateCommand()) { cmd.CommandText = "PRAGMA busy_timeout = 30000;"; cmd.ExecuteNonQuery(); }
        return c;
    }

    public static int Exec(string sql, params (string, object)[] ps)
    {
        lock (Lock)
        {
            using var cmd = master.CreateCommand(); cmd.CommandText = sql;
            foreach (var (n, v) in ps) cmd.Parameters.AddWithValue(n, v ?? DBNull.Value);
            int r = cmd.ExecuteNonQuery(); CatalogVersion++; return r;
        }
    }

    public static List<object[]> Query(string sql, params (string, object)[] ps)
    {
        lock (Lock)
        {
            using var cmd = master.CreateCommand(); cmd.CommandText = sql;
            foreach (var (n, v) in ps) cmd.Parameters.AddWithValue(n, v ?? DBNull.Value);
            using var r = cmd.ExecuteReader(); var rows = new List<object[]>();
            while (r.Read()) { var row = new object[r.FieldCount]; r.GetValues(row); rows.Add(row.Select(x => x is DBNull ? null : x).ToArray()); }
            return rows;
        }
    }

    /// <summary>A login of the catalog (settings.json's, or made by CREATE LOGIN) with this password; its database user (null: none).</summary>
    public static Login FindLogin(string name, string password)
    {
        var r = Query("SELECT name, password, dbuser FROM logins WHERE name = $n AND password = $p", ("$n", name), ("$p", password));
        if (r.Count == 0) return null;
        return new Login { Name = (string)r[0][0], Password = (string)r[0][1], User = (string)r[0][2], DefaultDatabase = Logins.FirstOrDefault(l => l.Name.Equals(name, StringComparison.OrdinalIgnoreCase))?.DefaultDatabase };
    }

    /// <summary>A database of the catalog: id, name, state, data file and log file (Unix paths).</summary>
    public record DbInfo(long Id, string Name, long State, string DataFile, string LogFile, string DataName, string LogName);

    public static DbInfo FindDb(string name)
    {
        var r = Query("SELECT d.database_id, d.name, d.state, (SELECT physical_name FROM files f WHERE f.database_id = d.database_id AND f.type = 0 ORDER BY file_id LIMIT 1), (SELECT physical_name FROM files f WHERE f.database_id = d.database_id AND f.type = 1 ORDER BY file_id LIMIT 1), (SELECT name FROM files f WHERE f.database_id = d.database_id AND f.type = 0 ORDER BY file_id LIMIT 1), (SELECT name FROM files f WHERE f.database_id = d.database_id AND f.type = 1 ORDER BY file_id LIMIT 1) FROM databases d WHERE d.name = $n", ("$n", name));
        if (r.Count == 0) return null;
        var x = r[0];
        return new DbInfo((long)x[0], (string)x[1], (long)x[2], (string)x[3], (string)x[4], (string)x[5], (string)x[6]);
    }

    /// <summary>Maps a path the client sends to this machine: an absolute Unix path stays; a Windows path (C:\a\b.mdf)
    /// or a relative one loses its drive letter, gets / for \ and goes under the data folder (DATA/a/b.mdf).</summary>
    public static string MapPath(string p)
    {
        if (string.IsNullOrEmpty(p)) return p;
        p = p.Replace('\\', '/');
        if (p.StartsWith('/')) return p;
        if (p.Length >= 2 && p[1] == ':') p = p[2..];
        return Path.GetFullPath(Path.Combine(DataDir, p.TrimStart('/')));
    }

    public static long NewDatabase(string name, string dataFile, string logFile, string dataName, string logName, int state = 0)
    {
        long id = (long)Query("SELECT ifnull(max(database_id), 4) + 1 FROM databases")[0][0];
        Exec("INSERT INTO databases VALUES ($i, $n, $d, $s)", ("$i", id), ("$n", name), ("$d", Val.Now()), ("$s", state));
        Exec("INSERT INTO files VALUES ($i, 1, 0, $n, $p)", ("$i", id), ("$n", dataName), ("$p", dataFile));
        Exec("INSERT INTO files VALUES ($i, 2, 1, $n, $p)", ("$i", id), ("$n", logName), ("$p", logFile));
        return id;
    }

    public static void WriteLogPlaceholder(string path)
    {
        Directory.CreateDirectory(Path.GetDirectoryName(path));
        File.WriteAllText(path, "-- SqlServer stand-in: log file placeholder\n");
    }
}
