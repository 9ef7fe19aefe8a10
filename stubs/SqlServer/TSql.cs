// A stand-in for SQL Server for this project's tests and runs: T-SQL tokens, GO batches and statement structure.
using System.Text;
using System.Text.RegularExpressions;

namespace SqlServerStandIn;

enum TK { Ident, QIdent, Var, Str, Num, Hex, Op }

class Tok
{
    public TK K; public string T; public bool N; public int Pos, End;
    public string U => K == TK.Ident ? T.ToUpperInvariant() : null;
    public bool Is(string kw) => K == TK.Ident && string.Equals(T, kw, StringComparison.OrdinalIgnoreCase);
    public bool IsOp(string op) => K == TK.Op && T == op;
    public bool IsName => K is TK.Ident or TK.QIdent;
    public override string ToString() => K switch { TK.Str => "'" + T.Replace("'", "''") + "'", TK.QIdent => "[" + T + "]", _ => T };
}

static class Lexer
{
    public static List<Tok> Lex(string s)
    {
        var r = new List<Tok>(); int i = 0, n = s.Length;
        while (i < n)
        {
            char c = s[i];
            if (char.IsWhiteSpace(c)) { i++; continue; }
            if (c == '-' && i + 1 < n && s[i + 1] == '-') { while (i < n && s[i] != '\n') i++; continue; }
            if (c == '/' && i + 1 < n && s[i + 1] == '*')
            {
                int depth = 0;
                while (i < n)
                {
                    if (s[i] == '/' && i + 1 < n && s[i + 1] == '*') { depth++; i += 2; }
                    else if (s[i] == '*' && i + 1 < n && s[i + 1] == '/') { depth--; i += 2; if (depth == 0) break; }
                    else i++;
                }
                continue;
            }
            int st = i;
            if ((c == 'N' || c == 'n') && i + 1 < n && s[i + 1] == '\'') { i++; var t = Quoted(s, ref i, '\'', '\''); t.N = true; t.Pos = st; r.Add(t); continue; }
            if (c == '\'') { var t = Quoted(s, ref i, '\'', '\''); t.Pos = st; r.Add(t); continue; }
            if (c == '[') { var t = Quoted(s, ref i, '[', ']'); t.K = TK.QIdent; t.Pos = st; r.Add(t); continue; }
            if (c == '"') { var t = Quoted(s, ref i, '"', '"'); t.K = TK.QIdent; t.Pos = st; r.Add(t); continue; }
            if (c == '0' && i + 1 < n && (s[i + 1] == 'x' || s[i + 1] == 'X'))
            {
                i += 2; while (i < n && Uri.IsHexDigit(s[i])) i++;
                r.Add(new Tok { K = TK.Hex, T = s[(st + 2)..i], Pos = st, End = i }); continue;
            }
            if (char.IsDigit(c) || (c == '.' && i + 1 < n && char.IsDigit(s[i + 1])))
            {
                while (i < n && (char.IsDigit(s[i]) || s[i] == '.')) i++;
                if (i < n && (s[i] == 'e' || s[i] == 'E') && i + 1 < n && (char.IsDigit(s[i + 1]) || ((s[i + 1] == '-' || s[i + 1] == '+') && i + 2 < n && char.IsDigit(s[i + 2]))))
                { i += 2; while (i < n && char.IsDigit(s[i])) i++; }
                r.Add(new Tok { K = TK.Num, T = s[st..i], Pos = st, End = i }); continue;
            }
            if (c == '@' || c == '#' || c == '_' || char.IsLetter(c))
            {
                i++; while (i < n && (char.IsLetterOrDigit(s[i]) || s[i] is '_' or '@' or '#' or '$')) i++;
                r.Add(new Tok { K = c == '@' ? TK.Var : TK.Ident, T = s[st..i], Pos = st, End = i }); continue;
            }
            string two = i + 1 < n ? s.Substring(i, 2) : "";
            if (two is "<=" or ">=" or "<>" or "!=" or "!<" or "!>" or "+=" or "-=" or "*=" or "/=" or "::") { r.Add(new Tok { K = TK.Op, T = two, Pos = st, End = i + 2 }); i += 2; continue; }
            r.Add(new Tok { K = TK.Op, T = c.ToString(), Pos = st, End = i + 1 }); i++;
        }
        return r;
    }

    static Tok Quoted(string s, ref int i, char open, char close)
    {
        var sb = new StringBuilder(); i++;
        while (i < s.Length)
        {
            if (s[i] == close) { if (i + 1 < s.Length && s[i + 1] == close) { sb.Append(close); i += 2; continue; } i++; break; }
            sb.Append(s[i++]);
        }
        return new Tok { K = TK.Str, T = sb.ToString(), End = i };
    }

    static readonly Regex Go = new(@"^[ \t]*GO(?:[ \t]+\d+)?[ \t]*(?:--.*)?\r?$", RegexOptions.IgnoreCase | RegexOptions.Multiline);

    /// <summary>Splits a script on GO lines (outside block comments).</summary>
    public static List<string> SplitGo(string script)
    {
        var parts = new List<string>(); int last = 0;
        foreach (Match m in Go.Matches(script))
        {
            var before = script[last..m.Index];
            parts.Add(before); last = m.Index + m.Length;
        }
        parts.Add(script[last..]);
        return parts.Where(p => !string.IsNullOrWhiteSpace(p)).ToList();
    }
}

class Stmt
{
    public string Kind;            // BLOCK, IF, WHILE, TRY, or the first keyword of a simple statement (EXEC for a bare procedure call)
    public List<Tok> Toks = new(); // the statement's tokens (simple), the condition (IF/WHILE)
    public List<Stmt> Body = new(), Else;
    public string Text;            // source text (CREATE PROCEDURE and the like)
    public int Line;
}

class Parser
{
    readonly List<Tok> t; readonly string src; int p;
    public Parser(string source) { src = source; t = Lexer.Lex(source); }

    static readonly HashSet<string> Starts = new(StringComparer.OrdinalIgnoreCase) {
        "SELECT","INSERT","UPDATE","DELETE","DECLARE","SET","IF","ELSE","WHILE","BEGIN","END","RETURN","EXEC","EXECUTE","PRINT",
        "RAISERROR","CREATE","DROP","ALTER","USE","GRANT","DENY","REVOKE","TRUNCATE","BACKUP","RESTORE","RECONFIGURE","BREAK",
        "CONTINUE","COMMIT","ROLLBACK","WITH","WAITFOR" };

    Tok Peek(int k = 0) => p + k < t.Count ? t[p + k] : null;

    public List<Stmt> ParseAll()
    {
        var r = new List<Stmt>();
        while (p < t.Count) { var s = Statement(); if (s != null) r.Add(s); }
        return r;
    }

    Stmt Statement()
    {
        var a = Peek();
        if (a.IsOp(";")) { p++; return null; }
        int line = 0;
        string u = a.U;
        if (u == "IF" || u == "WHILE")
        {
            p++; var s = new Stmt { Kind = u, Line = line, Toks = Until(u) };
            var body = Statement(); while (body == null && p < t.Count) body = Statement();
            s.Body.Add(body);
            if (u == "IF" && Peek() != null && Peek().Is("ELSE")) { p++; var e = Statement(); while (e == null && p < t.Count) e = Statement(); s.Else = new() { e }; }
            return s;
        }
        if (u == "BEGIN" && !(Peek(1)?.U is "TRAN" or "TRANSACTION" or "DISTRIBUTED"))
        {
            p++;
            bool isTry = Peek()?.Is("TRY") == true; if (isTry) p++;
            var s = new Stmt { Kind = isTry ? "TRY" : "BLOCK", Line = line };
            s.Body = Block();
            if (isTry)
            {
                if (Peek()?.Is("TRY") == true) p++;
                if (Peek()?.Is("BEGIN") == true && Peek(1)?.Is("CATCH") == true) { p += 2; s.Else = Block(); if (Peek()?.Is("CATCH") == true) p++; }
            }
            return s;
        }
        if ((u == "CREATE" || u == "ALTER") && IsModule())
        {
            var s = new Stmt { Kind = u, Line = line, Toks = t.GetRange(p, t.Count - p), Text = src[a.Pos..] };
            p = t.Count; return s;
        }
        if (u == "ELSE" || u == "END") { p++; throw new SqlError(156, $"Incorrect syntax near the keyword '{u.ToLowerInvariant()}'.", 15); }
        var st = new Stmt { Kind = u != null && Starts.Contains(u) ? (u == "EXECUTE" ? "EXEC" : u) : "EXEC", Line = line };
        if (!(u != null && Starts.Contains(u))) { st.Toks.Add(new Tok { K = TK.Ident, T = "EXEC" }); }
        st.Toks.AddRange(Until(st.Kind, first: true));
        var real = st.Toks.Where(x => x.End > 0).ToList();
        if (real.Count > 0) st.Text = src[real[0].Pos..real[^1].End];
        return st;
    }

    bool IsModule() => Peek(1)?.U is "PROC" or "PROCEDURE" or "VIEW";

    List<Stmt> Block()
    {
        var r = new List<Stmt>();
        while (p < t.Count && !Peek().Is("END")) { var s = Statement(); if (s != null) r.Add(s); }
        p++; return r;
    }

    /// <summary>Tokens of one simple statement (or an IF/WHILE condition) up to where the next statement starts.</summary>
    List<Tok> Until(string kind, bool first = false)
    {
        var r = new List<Tok>(); int depth = 0, cases = 0; bool seen = false;
        if (first) { r.Add(t[p++]); }
        while (p < t.Count)
        {
            var a = t[p];
            if (a.IsOp("(")) depth++;
            else if (a.IsOp(")")) depth--;
            else if (depth == 0 && a.IsOp(";")) { if (kind != "IF" && kind != "WHILE") p++; break; }
            else if (a.Is("CASE")) cases++;
            else if (a.Is("END") && cases > 0) { cases--; r.Add(a); p++; continue; }
            if (depth == 0 && cases == 0 && a.K == TK.Ident && Starts.Contains(a.T) && (r.Count > 0 || !first))
            {
                string u = a.U, prev = r.Count > 0 ? r[^1].U : null;
                bool keep = false;
                if (prev == "ON" && kind is "CREATE" or "ALTER" && u is "DELETE" or "UPDATE") keep = true;
                if (kind is "GRANT" or "DENY" or "REVOKE" && u is "SELECT" or "INSERT" or "UPDATE" or "DELETE" or "EXEC" or "EXECUTE" or "ALTER" or "CREATE") keep = true;
                if (u == "SELECT" && (prev is "UNION" or "ALL" or "EXCEPT" or "INTERSECT" || kind is "CREATE" or "WITH" || (kind == "INSERT" && !seen))) { keep = true; seen = true; }
                if (u is "EXEC" or "EXECUTE" && kind == "INSERT" && !seen) { keep = true; seen = true; }
                if (u == "SET" && ((kind == "UPDATE" && !seen) || kind is "ALTER" or "CREATE")) { keep = true; seen = true; }
                if (u == "IF" && kind == "DROP" && prev is "TABLE" or "VIEW" or "PROCEDURE" or "PROC" or "INDEX" or "DATABASE") keep = true;
                if (u == "WITH" || prev == "WITH") keep = true;
                if (u == "DELETE" && kind == "INSERT") keep = false;
                if (!keep) break;
            }
            if (kind == "INSERT" && a.Is("VALUES")) seen = true;
            r.Add(a); p++;
        }
        return r;
    }
}
