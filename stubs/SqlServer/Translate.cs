// A stand-in for SQL Server for this project's tests and runs: rewrites T-SQL statements into SQLite SQL.
using System.Globalization;
using System.Text;

namespace SqlServerStandIn;

/// <summary>What the translator needs from the running session.</summary>
interface ITranslateContext
{
    object GetVar(string name);
    object SysValue(string name);      // @@IDENTITY, SCOPE_IDENTITY, ERROR_MESSAGE ...
    string MasterPrefix { get; }       // "mastercat." or "main."
    bool IsMaster(string db);
    string DbPrefix(string db);
    bool IsTableVar(string name);
}

class Node
{
    public Tok Tok; public List<Node> Kids; public string GroupKind; // "(" or "CASE"
    public bool IsGroup => Kids != null;
    public static Node Raw(string s) => new() { Tok = new Tok { K = TK.Op, T = s } };
}

class Translator
{
    readonly ITranslateContext ctx;
    public readonly Dictionary<string, object> Params = new();
    public Translator(ITranslateContext c) { ctx = c; }

    static readonly HashSet<string> ServerViews = new(StringComparer.OrdinalIgnoreCase) { "databases", "master_files", "configurations", "sysdatabases", "server_principals", "sql_logins", "syslogins" };
    static readonly HashSet<string> Hints = new(StringComparer.OrdinalIgnoreCase) { "NOLOCK", "READUNCOMMITTED", "ROWLOCK", "UPDLOCK", "HOLDLOCK", "TABLOCK", "TABLOCKX", "PAGLOCK", "NOWAIT", "READPAST", "XLOCK", "READCOMMITTED", "SERIALIZABLE", "REPEATABLEREAD", "INDEX", "FORCESEEK" };
    static readonly HashSet<string> Keywords = new(StringComparer.OrdinalIgnoreCase) {
        "SELECT","FROM","WHERE","AND","OR","NOT","AS","ON","JOIN","INNER","LEFT","RIGHT","OUTER","FULL","CROSS","GROUP","ORDER","BY","HAVING",
        "UNION","ALL","DISTINCT","TOP","INTO","VALUES","SET","INSERT","UPDATE","DELETE","WHEN","THEN","ELSE","END","IS","IN","LIKE","BETWEEN",
        "ESCAPE","ASC","DESC","WITH","PERCENT","COLLATE","INTERSECT","EXCEPT","DEFAULT","REFERENCES","PRIMARY","KEY","FOREIGN","UNIQUE","CHECK",
        "CONSTRAINT","TABLE","VIEW","INDEX","CREATE","DROP","ALTER","ADD","COLUMN","OVER","PARTITION","TIES","EXISTS","CASE","IDENTITY","CLUSTERED","NONCLUSTERED" };
    static readonly HashSet<string> SqliteOnly = new(StringComparer.OrdinalIgnoreCase) {
        "ACTION","ABORT","ANALYZE","ATTACH","AUTOINCREMENT","CONFLICT","DEFERRED","DETACH","EXCLUSIVE","FAIL","GLOB","IGNORE","IMMEDIATE","INDEXED",
        "INSTEAD","ISNULL","NOTNULL","OFFSET","LIMIT","PLAN","PRAGMA","QUERY","RAISE","REGEXP","REINDEX","RENAME","ROW","ROWS","TEMP","VACUUM",
        "VIRTUAL","WITHOUT","RETURNING","FILTER","WINDOW","OTHERS","GROUPS","EXCLUDE","NOTHING","DO","FIRST","LAST","NULLS","RANGE","GENERATED",
        "ALWAYS","MATERIALIZED","RECURSIVE","SAVEPOINT","RELEASE","TEMPORARY","REPLACE","MATCH","CAST","CURRENT","BEGIN","COMMIT","TRANSACTION" };
    static readonly Dictionary<string, string> Renames = new(StringComparer.OrdinalIgnoreCase) {
        ["ISNULL"] = "ifnull", ["COUNT_BIG"] = "count", ["NCHAR"] = "char", ["ASCII"] = "unicode", ["UNICODE"] = "unicode", ["TRY_CAST"] = "CAST",
        ["TRY_CONVERT"] = "CONVERT", ["SYSDATETIME"] = "GETDATE", ["SYSUTCDATETIME"] = "GETUTCDATE" };
    public static readonly HashSet<string> Functions = new(StringComparer.OrdinalIgnoreCase) {
        "LEN","DATALENGTH","CHARINDEX","LEFT","RIGHT","SUBSTRING","GETDATE","GETUTCDATE","NEWID","YEAR","MONTH","DAY","DB_NAME","DB_ID","USER_NAME",
        "SUSER_SNAME","SUSER_NAME","ORIGINAL_LOGIN","USER_ID","OBJECT_ID","OBJECTPROPERTY","SERVERPROPERTY","DATABASEPROPERTYEX","ISNUMERIC","ISDATE","STR","SPACE",
        "REPLICATE","REVERSE","STUFF","FLOOR","CEILING","POWER","SQRT","SIGN","LOG","EXP","PI","ROUND","IDENT_CURRENT","QUOTENAME","HAS_DBACCESS",
        "IS_MEMBER","IS_SRVROLEMEMBER","CONCAT","RAND","APP_NAME","HOST_NAME","DATEADD","DATEDIFF","DATEPART","DATENAME","CHAR",
        "OBJECT_NAME","COL_LENGTH","ISJSON","EOMONTH","FORMAT","PATINDEX","DATEFROMPARTS","FILE_ID","FILE_NAME","SCHEMA_NAME","SCHEMA_ID","TYPE_NAME" };
    static readonly HashSet<string> NoArgSys = new(StringComparer.OrdinalIgnoreCase) { "SCOPE_IDENTITY", "ERROR_MESSAGE", "ERROR_NUMBER", "ERROR_SEVERITY", "ERROR_STATE", "ERROR_LINE", "ERROR_PROCEDURE", "XACT_STATE", "@@SPID" };

    public string Translate(List<Tok> toks) => Emit(Rewrite(Tree(Names(toks), 0, out _)));

    public string TranslateExpr(List<Tok> toks) => Translate(toks);

    // ---- names, hints, variables, literals (flat pass)
    List<Tok> Names(List<Tok> s)
    {
        var r = new List<Tok>();
        for (int i = 0; i < s.Count; i++)
        {
            var a = s[i];
            if (a.Is("WITH") && i + 2 < s.Count && s[i + 1].IsOp("(") && s[i + 2].K == TK.Ident && Hints.Contains(s[i + 2].T)) { i = SkipGroup(s, i + 1); continue; }
            if (a.IsOp("(") && i + 2 < s.Count && s[i + 1].K == TK.Ident && Hints.Contains(s[i + 1].T) && s[i + 2].IsOp(")") && i > 0 && s[i - 1].IsName) { i += 2; continue; }
            if (a.K == TK.Var)
            {
                if (a.T.StartsWith("@@")) { r.Add(Lit(ctx.SysValue(a.T.ToUpperInvariant()))); continue; }
                if (ctx.IsTableVar(a.T)) { r.Add(new Tok { K = TK.Op, T = "temp." + Quote(a.T.ToLowerInvariant()) }); continue; }
                string pn = "@v_" + a.T[1..].ToLowerInvariant();
                Params[pn] = ctx.GetVar(a.T);
                r.Add(new Tok { K = TK.Op, T = pn }); continue;
            }
            if (a.K == TK.Str && DateLiteral.IsMatch(a.T) && Val.TryDate(a.T, out var dl) && dl.Year >= 1753)
            { r.Add(new Tok { K = TK.Str, T = Val.Date(dl) }); continue; }
            if (a.K == TK.Hex) { r.Add(new Tok { K = TK.Op, T = "X'" + (a.T.Length % 2 == 1 ? "0" : "") + a.T + "'" }); continue; }
            if (a.K == TK.Ident && !(i + 1 < s.Count && s[i + 1].IsOp("(")))
            {
                switch (a.U)
                {
                    case "CURRENT_TIMESTAMP": r.Add(Node.Raw("GETDATE").Tok); r.Add(new Tok { K = TK.Op, T = "(" }); r.Add(new Tok { K = TK.Op, T = ")" }); continue;
                    case "SYSTEM_USER": case "SESSION_USER": case "CURRENT_USER": case "USER": r.Add(Lit(ctx.SysValue(a.U))); continue;
                }
            }
            if (a.IsName)
            {
                // a dotted name: parts (empty for "..")
                var parts = new List<Tok> { a }; int j = i;
                while (j + 1 < s.Count && s[j + 1].IsOp("."))
                {
                    if (j + 2 < s.Count && s[j + 2].IsName) { parts.Add(s[j + 2]); j += 2; }
                    else if (j + 2 < s.Count && s[j + 2].IsOp(".")) { parts.Add(null); j += 1; }
                    else break;
                }
                if (parts.Count >= 2 && parts[^1] != null)
                {
                    var last = parts[^1];
                    string schema = parts[^2]?.T;
                    string db = parts.Count >= 3 ? parts[^3]?.T : null;
                    if (schema != null && schema.Equals("sys", StringComparison.OrdinalIgnoreCase))
                    {
                        bool server = ServerViews.Contains(last.T);
                        r.Add(new Tok { K = TK.Op, T = (server ? ctx.MasterPrefix : "") + "\"sys_" + last.T.ToLowerInvariant() + "\"" }); i = j; continue;
                    }
                    if (schema != null && schema.Equals("INFORMATION_SCHEMA", StringComparison.OrdinalIgnoreCase))
                    { r.Add(new Tok { K = TK.Op, T = "\"information_schema_" + last.T.ToLowerInvariant() + "\"" }); i = j; continue; }
                    if (parts.Count >= 3 || schema == null || schema.Equals("dbo", StringComparison.OrdinalIgnoreCase))
                    {
                        if (db != null && ServerViews.Contains(last.T) && ctx.IsMaster(db)) { r.Add(new Tok { K = TK.Op, T = ctx.MasterPrefix + "\"sys_" + last.T.ToLowerInvariant() + "\"" }); i = j; continue; }
                        string pre = db != null && !last.T.StartsWith('#') ? ctx.DbPrefix(db) : "";
                        r.Add(pre == "" ? last : new Tok { K = TK.Op, T = pre + Quote(last.T) }); i = j; continue;
                    }
                }
                if (parts.Count == 1 && a.K == TK.Ident && ServerViews.Contains(a.T) && a.T.StartsWith("sys", StringComparison.OrdinalIgnoreCase) && i > 0 && s[i - 1].Is("FROM"))
                { r.Add(new Tok { K = TK.Op, T = ctx.MasterPrefix + "\"sys_" + a.T.ToLowerInvariant() + "\"" }); continue; }
            }
            r.Add(a);
        }
        return r;
    }

    // date literals are stored and compared in one form (yyyy-MM-dd HH:mm:ss.fff)
    static readonly System.Text.RegularExpressions.Regex DateLiteral = new(@"^(\d{4}-\d{2}-\d{2}([ T]\d{2}:\d{2}(:\d{2}(\.\d{1,7})?)?)?|\d{8}( \d{2}:\d{2}(:\d{2}(\.\d{1,3})?)?)?)$");

    static int SkipGroup(List<Tok> s, int i)
    {
        int d = 0;
        for (; i < s.Count; i++) { if (s[i].IsOp("(")) d++; else if (s[i].IsOp(")") && --d == 0) return i; }
        return i;
    }

    public static Tok Lit(object v) => new() { K = TK.Op, T = Literal(v) };

    public static string Literal(object v) => v switch
    {
        null or DBNull => "NULL",
        string s => "'" + s.Replace("'", "''") + "'",
        byte[] b => "X'" + Convert.ToHexString(b) + "'",
        double d => d.ToString("R", CultureInfo.InvariantCulture),
        bool b => b ? "1" : "0",
        IFormattable f => f.ToString(null, CultureInfo.InvariantCulture),
        _ => "'" + v.ToString().Replace("'", "''") + "'"
    };

    public static string Quote(string name) => "\"" + name.Replace("\"", "\"\"") + "\"";

    // ---- tree of parentheses and CASE ... END
    static List<Node> Tree(List<Tok> s, int i, out int end, string kind = null)
    {
        var r = new List<Node>();
        for (; i < s.Count; i++)
        {
            var a = s[i];
            if (a.IsOp("(")) { var kids = Tree(s, i + 1, out i, "("); r.Add(new Node { Kids = kids, GroupKind = "(" }); continue; }
            if (a.Is("CASE")) { var kids = Tree(s, i + 1, out i, "CASE"); r.Add(new Node { Kids = kids, GroupKind = "CASE" }); continue; }
            if ((kind == "(" && a.IsOp(")")) || (kind == "CASE" && a.Is("END"))) { end = i; return r; }
            r.Add(new Node { Tok = a });
        }
        end = i; return r;
    }

    List<Node> Rewrite(List<Node> xs)
    {
        foreach (var n in xs) if (n.IsGroup) n.Kids = Rewrite(n.Kids);
        xs = Calls(xs);
        xs = Top(xs);
        xs = Aliases(xs);
        xs = Adds(xs);
        return xs;
    }

    static bool IsName(Node n) => !n.IsGroup && n.Tok.IsName;

    List<Node> Calls(List<Node> xs)
    {
        var r = new List<Node>();
        for (int i = 0; i < xs.Count; i++)
        {
            var a = xs[i];
            if (!a.IsGroup && a.Tok.K == TK.Ident && i + 1 < xs.Count && xs[i + 1].IsGroup && xs[i + 1].GroupKind == "(" && !(i > 0 && !xs[i - 1].IsGroup && xs[i - 1].Tok.IsOp(".")))
            {
                string name = a.Tok.T; var args = xs[i + 1].Kids;
                if (Renames.TryGetValue(name, out var rn)) name = rn;
                string u = name.ToUpperInvariant();
                if (NoArgSys.Contains(u)) { r.Add(new Node { Tok = Lit(ctx.SysValue(u)) }); i++; continue; }
                if (u == "CAST")
                {
                    int k = args.FindLastIndex(n => !n.IsGroup && n.Tok.Is("AS"));
                    if (k > 0)
                    {
                        var nargs = args.Take(k).ToList(); nargs.Add(Node.Raw(",")); nargs.Add(new Node { Tok = Lit(TypeText(args.Skip(k + 1))) });
                        r.Add(Node.Raw("T_CAST")); r.Add(new Node { Kids = nargs, GroupKind = "(" }); i++; continue;
                    }
                }
                if (u == "CONVERT")
                {
                    int k = args.FindIndex(n => !n.IsGroup && n.Tok.IsOp(","));
                    if (k > 0)
                    {
                        var nargs = new List<Node> { new() { Tok = Lit(TypeText(args.Take(k))) } }; nargs.AddRange(args.Skip(k));
                        r.Add(Node.Raw("T_CONVERT")); r.Add(new Node { Kids = nargs, GroupKind = "(" }); i++; continue;
                    }
                }
                if (u is "DATEADD" or "DATEDIFF" or "DATEPART" or "DATENAME" && args.Count > 0 && !args[0].IsGroup && args[0].Tok.K is TK.Ident or TK.QIdent)
                    args[0] = new Node { Tok = Lit(args[0].Tok.T.ToLowerInvariant()) };
                if (Functions.Contains(u)) { r.Add(Node.Raw("T_" + u)); r.Add(xs[i + 1]); i++; continue; }
                if (u == "GETDATE") { r.Add(Node.Raw("T_GETDATE")); r.Add(xs[i + 1]); i++; continue; }
                r.Add(name != a.Tok.T ? Node.Raw(name) : a);
                r.Add(xs[i + 1]); i++; continue;
            }
            r.Add(a);
        }
        return r;
    }

    static string TypeText(IEnumerable<Node> ns)
    {
        var sb = new StringBuilder();
        foreach (var n in ns) sb.Append(n.IsGroup ? "(" + string.Join(",", n.Kids.Where(k => !k.IsGroup && !k.Tok.IsOp(",")).Select(k => k.Tok.T)) + ")" : n.Tok.T);
        return sb.ToString().ToLowerInvariant();
    }

    static List<Node> Top(List<Node> xs)
    {
        for (int i = 0; i < xs.Count; i++)
        {
            if (xs[i].IsGroup || !xs[i].Tok.Is("SELECT")) continue;
            int k = i + 1;
            if (k < xs.Count && !xs[k].IsGroup && (xs[k].Tok.Is("DISTINCT") || xs[k].Tok.Is("ALL"))) k++;
            if (k + 1 < xs.Count && !xs[k].IsGroup && xs[k].Tok.Is("TOP"))
            {
                var arg = xs[k + 1]; int n = 2;
                bool percent = k + 2 < xs.Count && !xs[k + 2].IsGroup && xs[k + 2].Tok.Is("PERCENT");
                if (percent) n++;
                if (k + n + 1 < xs.Count && !xs[k + n].IsGroup && xs[k + n].Tok.Is("WITH") && xs[k + n + 1].Tok?.Is("TIES") == true) n += 2;
                xs.RemoveRange(k, n);
                // LIMIT goes at the end of this SELECT: before a following UNION at this level, else at the end
                int endAt = xs.FindIndex(k, x => !x.IsGroup && (x.Tok.Is("UNION") || x.Tok.Is("EXCEPT") || x.Tok.Is("INTERSECT")));
                if (endAt < 0) endAt = xs.Count;
                var lim = new List<Node> { Node.Raw("LIMIT") };
                if (!percent) lim.Add(arg.IsGroup ? arg : new Node { Kids = new() { arg }, GroupKind = "(" });
                else lim.Add(Node.Raw("-1"));
                xs.InsertRange(endAt, lim);
            }
        }
        return xs;
    }

    static readonly HashSet<string> ListEnds = new(StringComparer.OrdinalIgnoreCase) { "FROM", "INTO", "WHERE", "GROUP", "ORDER", "HAVING", "UNION" };

    static List<Node> Aliases(List<Node> xs)
    {
        for (int i = 0; i < xs.Count; i++)
        {
            if (xs[i].IsGroup || !xs[i].Tok.Is("SELECT")) continue;
            int start = i + 1;
            if (start < xs.Count && !xs[start].IsGroup && (xs[start].Tok.Is("DISTINCT") || xs[start].Tok.Is("ALL"))) start++;
            int j = start;
            while (j <= xs.Count)
            {
                bool atEnd = j == xs.Count || (!xs[j].IsGroup && ((xs[j].Tok.K == TK.Ident && ListEnds.Contains(xs[j].Tok.T)) || xs[j].Tok.T == "LIMIT"));
                if (atEnd || (!xs[j].IsGroup && xs[j].Tok.IsOp(",")))
                {
                    // item is xs[start..j)
                    if (j - start >= 3 && !xs[start].IsGroup && (xs[start].Tok.K is TK.QIdent or TK.Str || (xs[start].Tok.K == TK.Ident && !Keywords.Contains(xs[start].Tok.T)))
                        && !xs[start + 1].IsGroup && xs[start + 1].Tok.IsOp("="))
                    {
                        var alias = xs[start]; xs.RemoveRange(start, 2); j -= 2;
                        xs.Insert(j, Node.Raw("AS")); xs.Insert(j + 1, new Node { Tok = new Tok { K = TK.QIdent, T = alias.Tok.T } }); j += 2;
                    }
                    if (atEnd) break;
                    start = j + 1;
                }
                j++;
            }
        }
        return xs;
    }

    static bool IsOperand(List<Node> xs, int i)
    {
        if (i >= xs.Count) return false;
        var n = xs[i];
        if (n.IsGroup) return true;
        var t = n.Tok;
        if (t.K is TK.Str or TK.Num or TK.QIdent or TK.Hex or TK.Var) return true;
        if (t.K == TK.Op) return t.T.StartsWith("@v_") || t.T.StartsWith("T_") || t.T.StartsWith("X'") || t.T.StartsWith("\"") || t.T.StartsWith("'") || t.T.StartsWith("mastercat.") || t.T.StartsWith("main.") || t.T == "NULL" || char.IsDigit(t.T[0]) || (t.T.Length > 1 && t.T[0] == '-' && char.IsDigit(t.T[1]));
        if (t.K == TK.Ident) return !Keywords.Contains(t.T) || (t.Is("NULL"));
        return false;
    }

    // one operand: [unary] (group | name(.name)*[(args)] | literal)
    static int Operand(List<Node> xs, int i)
    {
        while (i < xs.Count && !xs[i].IsGroup && (xs[i].Tok.IsOp("-") || xs[i].Tok.IsOp("+") || xs[i].Tok.IsOp("~"))) i++;
        if (!IsOperand(xs, i)) return -1;
        if (xs[i].IsGroup) return i + 1;
        i++;
        while (i + 1 < xs.Count && !xs[i].IsGroup && xs[i].Tok.IsOp(".") && (xs[i + 1].IsGroup || xs[i + 1].Tok.IsName || xs[i + 1].Tok.IsOp("*"))) i += 2;
        if (i < xs.Count && xs[i].IsGroup && xs[i].GroupKind == "(" && !xs[i - 1].IsGroup && (xs[i - 1].Tok.K is TK.Ident or TK.Op)) i++;
        return i;
    }

    static int Term(List<Node> xs, int i)
    {
        int j = Operand(xs, i); if (j < 0) return -1;
        while (j + 1 < xs.Count && !xs[j].IsGroup && (xs[j].Tok.IsOp("*") || xs[j].Tok.IsOp("/") || xs[j].Tok.IsOp("%") || xs[j].Tok.IsOp("&") || xs[j].Tok.IsOp("|")))
        {
            int k = Operand(xs, j + 1); if (k < 0) break; j = k;
        }
        return j;
    }

    static List<Node> Adds(List<Node> xs)
    {
        var r = new List<Node>(); int i = 0;
        while (i < xs.Count)
        {
            int j = Term(xs, i);
            if (j < 0) { r.Add(xs[i]); i++; continue; }
            var acc = xs.GetRange(i, j - i);
            while (j + 1 <= xs.Count - 1 && !xs[j].IsGroup && (xs[j].Tok.IsOp("+") || xs[j].Tok.IsOp("-")))
            {
                int k = Term(xs, j + 1); if (k < 0) break;
                var right = xs.GetRange(j + 1, k - j - 1);
                if (xs[j].Tok.IsOp("+"))
                {
                    var kids = new List<Node>(acc) { Node.Raw(",") }; kids.AddRange(right);
                    acc = new List<Node> { Node.Raw("T_ADD"), new Node { Kids = kids, GroupKind = "(" } };
                }
                else { acc.Add(xs[j]); acc.AddRange(right); }
                j = k;
            }
            r.AddRange(acc); i = j;
        }
        return r;
    }

    static string Emit(List<Node> xs)
    {
        var sb = new StringBuilder();
        void Go(List<Node> ns)
        {
            for (int i = 0; i < ns.Count; i++)
            {
                var n = ns[i];
                if (n.IsGroup)
                {
                    if (n.GroupKind == "CASE") { sb.Append(" CASE "); Go(n.Kids); sb.Append(" END "); }
                    else { sb.Append('('); Go(n.Kids); sb.Append(')'); }
                    continue;
                }
                var t = n.Tok;
                bool nextCall = i + 1 < ns.Count && ns[i + 1].IsGroup && ns[i + 1].GroupKind == "(";
                string s = t.K switch
                {
                    TK.Str => "'" + t.T.Replace("'", "''") + "'",
                    TK.QIdent => Quote(t.T),
                    TK.Ident when t.T.StartsWith('#') => Quote(t.T),
                    TK.Ident when SqliteOnly.Contains(t.T) && !nextCall => Quote(t.T),
                    _ => t.T
                };
                if (t.IsOp(".") || (sb.Length > 0 && sb[^1] == '.')) sb.Append(s);
                else { if (sb.Length > 0 && sb[^1] != '(') sb.Append(' '); sb.Append(s); }
            }
        }
        Go(xs);
        return sb.ToString();
    }
}
