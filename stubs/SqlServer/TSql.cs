// Stand-in for SQL Server (see Program.cs): parses the T-SQL subset TouchImport sends and runs it over SQLite.
// Control flow (DECLARE, SET, IF/ELSE, WHILE, BEGIN/END, EXEC, RETURN) is interpreted here; each query is
// translated to SQLite (brackets, dbo., TOP, GETDATE(), ISNULL, UPDATE ... FROM) with variables bound as parameters.
// Tables keep their declared T-SQL types (encoded as t_varchar_50 etc.) for the result metadata; text columns
// use a case- and trailing-space-insensitive collation, as SQL Server's default collation does.
using System.Globalization;
using System.Text;
using Microsoft.Data.Sqlite;

namespace SqlServerStandIn;

enum K { Id, QId, Var, Str, Num, Op }

sealed record Tok(K K, string S, int Pos)
{
    public bool Is(string w) => K is K.Id or K.Op && string.Equals(S, w, StringComparison.OrdinalIgnoreCase);
    public bool Name => K is K.Id or K.QId;
}

sealed class SqlError(int number, string message, int cls = 16) : Exception(message)
{
    public int Number = number, Class = cls;
}

static class Lexer
{
    public static List<Tok> Lex(string s)
    {
        var r = new List<Tok>();
        int i = 0;
        char At(int j) => j < s.Length ? s[j] : '\0';
        while (i < s.Length)
        {
            char c = s[i];
            int st = i;
            if (char.IsWhiteSpace(c)) { i++; continue; }
            if (c == '-' && At(i + 1) == '-') { while (i < s.Length && s[i] != '\n') i++; continue; }
            if (c == '/' && At(i + 1) == '*') { int e = s.IndexOf("*/", i + 2, StringComparison.Ordinal); i = e < 0 ? s.Length : e + 2; continue; }
            if (c == '\'' || (c is 'N' or 'n' && At(i + 1) == '\'') || c is '[' or '"')
            {
                char close = c == '[' ? ']' : c == '"' ? '"' : '\'';
                i += c is 'N' or 'n' ? 2 : 1;
                var sb = new StringBuilder();
                while (true)
                {
                    if (i >= s.Length) throw new SqlError(105, $"Unclosed quotation mark after the character string '{sb}'.");
                    if (s[i] == close) { if (At(i + 1) == close) { sb.Append(close); i += 2; continue; } i++; break; }
                    sb.Append(s[i++]);
                }
                r.Add(new Tok(close == '\'' ? K.Str : K.QId, sb.ToString(), st));
                continue;
            }
            if (char.IsDigit(c) || (c == '.' && char.IsDigit(At(i + 1))))
            {
                while (i < s.Length && (char.IsLetterOrDigit(s[i]) || s[i] == '.')) i++;
                r.Add(new Tok(K.Num, s[st..i], st));
                continue;
            }
            if (c == '@' || c == '_' || c == '#' || char.IsLetter(c))
            {
                i++;
                while (i < s.Length && (char.IsLetterOrDigit(s[i]) || s[i] is '_' or '@' or '#' or '$')) i++;
                r.Add(new Tok(c == '@' ? K.Var : K.Id, s[st..i], st));
                continue;
            }
            string two = i + 1 < s.Length ? s.Substring(i, 2) : "";
            if (two is "<>" or "!=" or "<=" or ">=" or "+=" or "-=") { r.Add(new Tok(K.Op, two, st)); i += 2; continue; }
            r.Add(new Tok(K.Op, c.ToString(), st));
            i++;
        }
        return r;
    }
}

abstract class St { }
sealed class Blk : St { public readonly List<St> L = new(); }
sealed class IfSt(List<Tok> c, St then, St other) : St { public List<Tok> C = c; public St T = then, E = other; }
sealed class WhileSt(List<Tok> c, St body) : St { public List<Tok> C = c; public St B = body; }
sealed class DeclSt : St { public readonly List<(string N, string T, List<Tok> I)> V = new(); }
sealed class SetSt(string n, List<Tok> e) : St { public string N = n; public List<Tok> E = e; }
sealed class SqlSt(List<Tok> t) : St { public List<Tok> T = t; }
sealed class ExecSt(string p, string ret) : St { public string P = p, Ret = ret; public readonly List<(string N, List<Tok> V)> A = new(); }
sealed class ProcSt(string src) : St { public string Src = src; }
sealed class RetSt(List<Tok> e) : St { public List<Tok> E = e; }
sealed class UseSt(string db) : St { public string Db = db; }
sealed class NopSt(string opt, bool on) : St { public string Opt = opt; public bool On = on; }

sealed class Parser(List<Tok> t, int p, string src)
{
    static readonly HashSet<string> Starts = new(StringComparer.OrdinalIgnoreCase)
    { "SELECT", "INSERT", "UPDATE", "DELETE", "DECLARE", "SET", "IF", "ELSE", "BEGIN", "END", "WHILE", "EXEC", "EXECUTE",
      "RETURN", "PRINT", "CREATE", "DROP", "ALTER", "USE", "TRUNCATE", "COMMIT", "ROLLBACK" };

    public static List<St> Parse(string sql) => new Parser(Lexer.Lex(sql), 0, sql).All();

    // CREATE|ALTER PROC[EDURE] name [(] @p type [= default] [OUTPUT], ... [)] AS body
    public static (string Name, List<(string N, string T, List<Tok> D)> Pars, List<St> Body) ParseProc(string src)
    {
        var t = Lexer.Lex(src);
        int i = 2;
        string name = null;
        for (; i < t.Count && (t[i].Name || t[i].Is(".")) && !t[i].Is("AS"); i++) if (!t[i].Is(".")) name = t[i].S;
        int asAt = i, d = 0;
        for (; asAt < t.Count && !(d == 0 && t[asAt].Is("AS")); asAt++) d += t[asAt].Is("(") ? 1 : t[asAt].Is(")") ? -1 : 0;
        var ps = t.GetRange(i, asAt - i);
        if (ps.Count > 0 && ps[0].Is("(")) ps = ps.GetRange(1, ps.Count - 2);
        var pars = new List<(string, string, List<Tok>)>();
        foreach (var it in Split(ps))
        {
            var x = it.Where(k => !k.Is("OUTPUT") && !k.Is("OUT") && !k.Is("READONLY")).ToList();
            int eq = x.FindIndex(k => k.Is("="));
            var ty = x.Skip(1).Take((eq < 0 ? x.Count : eq) - 1).Where(k => !k.Is("AS"));
            pars.Add((x[0].S, string.Concat(ty.Select(k => k.S)), eq < 0 ? null : x.GetRange(eq + 1, x.Count - eq - 1)));
        }
        return (name, pars, new Parser(t, asAt + 1, src).All());
    }

    List<St> All()
    {
        var l = new List<St>();
        while (true) { Skip(); if (p >= t.Count) return l; l.Add(Stmt()); }
    }

    void Skip() { while (p < t.Count && t[p].Is(";")) p++; }
    bool Peek(string w) => p < t.Count && t[p].Is(w);
    static SqlError Syntax(Tok k) => new(102, k == null ? "Incorrect syntax near the end of the batch." : $"Incorrect syntax near '{k.S}'.");

    public static List<List<Tok>> Split(List<Tok> l)
    {
        var r = new List<List<Tok>>();
        if (l.Count == 0) return r;
        var cur = new List<Tok>();
        int d = 0;
        foreach (var k in l)
        {
            if (k.Is("(")) d++; else if (k.Is(")")) d--;
            if (d == 0 && k.Is(",")) { r.Add(cur); cur = new(); } else cur.Add(k);
        }
        r.Add(cur);
        return r;
    }

    // The tokens of one statement or condition: up to the next statement keyword, ';', ELSE or END at depth 0.
    List<Tok> Until(bool insert = false, bool update = false)
    {
        int d = 0, cases = 0, s = p;
        for (; p < t.Count; p++)
        {
            var k = t[p];
            if (k.Is("(")) d++;
            else if (k.Is(")")) d--;
            else if (d == 0 && k.Is(";")) break;
            else if (k.Is("CASE")) cases++;
            else if (k.Is("END") && cases > 0) cases--;
            else if (d == 0 && k.Is("VALUES")) insert = false;
            else if (d == 0 && p > s && k.K == K.Id && Starts.Contains(k.S))
            {
                if (insert && k.Is("SELECT")) { insert = false; continue; }
                if (update && k.Is("SET")) { update = false; continue; }
                if (k.Is("SELECT") && (t[p - 1].Is("UNION") || t[p - 1].Is("ALL") || t[p - 1].Is("EXCEPT") || t[p - 1].Is("INTERSECT"))) continue;
                break;
            }
        }
        return t.GetRange(s, p - s);
    }

    St Stmt()
    {
        Skip();
        if (p >= t.Count) throw Syntax(null);
        var k = t[p];
        if (!k.Name) throw Syntax(k);
        switch (k.K == K.Id ? k.S.ToUpperInvariant() : "")
        {
            case "BEGIN":
                p++;
                // BEGIN TRAN here, like COMMIT and ROLLBACK below, becomes a no-op. SQLite stays
                // in autocommit, so each statement is kept at once and a ROLLBACK undoes nothing,
                // whereas SQL Server discards every change made since BEGIN TRAN.
                if (Peek("TRAN") || Peek("TRANSACTION")) { p++; if (p < t.Count && t[p].Name && !Starts.Contains(t[p].S)) p++; return new NopSt("", false); }
                var b = new Blk();
                while (true)
                {
                    Skip();
                    if (p >= t.Count) throw Syntax(null);
                    if (Peek("END")) { p++; return b; }
                    b.L.Add(Stmt());
                }
            case "IF":
            {
                p++;
                var c = Until();
                var th = Stmt();
                Skip();
                St el = null;
                if (Peek("ELSE")) { p++; el = Stmt(); }
                return new IfSt(c, th, el);
            }
            case "WHILE": { p++; var c = Until(); return new WhileSt(c, Stmt()); }
            case "DECLARE":
            {
                p++;
                var d = new DeclSt();
                foreach (var it in Split(Until()))
                {
                    if (it.Count < 2 || it[0].K != K.Var) throw Syntax(it.FirstOrDefault() ?? k);
                    int eq = it.FindIndex(x => x.Is("="));
                    var ty = it.Skip(1).Take((eq < 0 ? it.Count : eq) - 1).Where(x => !x.Is("AS"));
                    d.V.Add((it[0].S, string.Concat(ty.Select(x => x.S)), eq < 0 ? null : it.GetRange(eq + 1, it.Count - eq - 1)));
                }
                return d;
            }
            case "SET":
            {
                p++;
                if (p + 1 < t.Count && t[p].K == K.Var)
                {
                    string name = t[p].S;
                    var op = t[p + 1];
                    p += 2;
                    var e = Until();
                    if (op.S is "+=" or "-=")
                        e = new List<Tok> { new(K.Var, name, 0), new(K.Op, op.S[..1], 0), new(K.Op, "(", 0) }.Concat(e).Append(new Tok(K.Op, ")", 0)).ToList();
                    else if (op.S != "=") throw Syntax(op);
                    return new SetSt(name, e);
                }
                // Every SET option except NOCOUNT is parsed and then ignored, while SQL Server
                // applies options such as XACT_ABORT or ANSI_NULLS to the statements that follow.
                var o = Until();
                return new NopSt(o.Count > 0 ? o[0].S.ToUpperInvariant() : "", o.Count > 1 && o[^1].Is("ON"));
            }
            case "EXEC": case "EXECUTE": p++; return Exec();
            case "RETURN": p++; return new RetSt(Until());
            // PRINT sends nothing to the client here, whereas SQL Server returns the printed text
            // as an informational message.
            case "PRINT": case "COMMIT": case "ROLLBACK": p++; Until(); return new NopSt("", false);
            case "USE": p += 2; return new UseSt(t[p - 1].S);
            case "ELSE": case "END": throw Syntax(k);
            case "CREATE": case "ALTER":
                if (p + 1 < t.Count && (t[p + 1].Is("PROC") || t[p + 1].Is("PROCEDURE"))) { var ps = new ProcSt(src[k.Pos..]); p = t.Count; return ps; }
                break;
        }
        // A bare procedure name is run wherever it stands in the batch, whereas SQL Server accepts
        // a call without EXEC only as the first statement of a batch.
        if (k.K == K.QId || !Starts.Contains(k.S)) return Exec(); // a bare procedure name runs it
        return new SqlSt(Until(k.Is("INSERT"), k.Is("UPDATE")));
    }

    // EXEC [@ret =] name [@p =] value [OUTPUT], ...
    St Exec()
    {
        var all = Until();
        int i = 0;
        string ret = null, name = null;
        if (all.Count > 1 && all[0].K == K.Var && all[1].Is("=")) { ret = all[0].S; i = 2; }
        for (; i < all.Count && (all[i].Name || all[i].Is(".")); i++) if (!all[i].Is(".")) name = all[i].S;
        if (name == null) throw Syntax(all.FirstOrDefault());
        var ex = new ExecSt(name, ret);
        foreach (var a in Split(all.GetRange(i, all.Count - i)))
        {
            // OUTPUT and OUT are dropped, and Call hands back only the RETURN value. A caller's
            // output variables therefore keep their old values, unlike SQL Server, which copies
            // output parameters back to the caller.
            var x = a.Where(k => !k.Is("OUTPUT") && !k.Is("OUT")).ToList();
            if (x.Count > 2 && x[0].K == K.Var && x[1].Is("=")) ex.A.Add((x[0].S, x.GetRange(2, x.Count - 2)));
            else ex.A.Add(("", x));
        }
        return ex;
    }
}

sealed class Scope
{
    public readonly Dictionary<string, object> V = new(StringComparer.OrdinalIgnoreCase);
    public readonly Dictionary<string, string> T = new(StringComparer.OrdinalIgnoreCase);
    public object Ret;
    public bool Done;
}

sealed class Interp(Server srv, Tds tds)
{
    static readonly CultureInfo Inv = CultureInfo.InvariantCulture;
    const string Now = "strftime('%Y-%m-%d %H:%M:%f','now','localtime')";
    static readonly HashSet<string> TextTypes = new(StringComparer.OrdinalIgnoreCase) { "char", "varchar", "nchar", "nvarchar", "text", "ntext", "uniqueidentifier", "sysname" };
    static readonly HashSet<string> NotAlias = new(StringComparer.OrdinalIgnoreCase) { "FROM", "JOIN", "ON", "AND", "OR", "WHERE", "NOT", "INNER", "LEFT", "RIGHT", "OUTER", "CROSS", "AS", "IN", "IS" };
    SqliteConnection db;
    public string DbName;
    bool noCount;
    long rowCount;
    int depth;

    public void Use(string path, string name)
    {
        db?.Dispose();
        db = new SqliteConnection(new SqliteConnectionStringBuilder { DataSource = path, Pooling = false }.ToString());
        db.Open();
        // Text compares ordinally with case ignored, so ORDER BY and comparisons follow character
        // codes rather than the linguistic order of SQL Server's default collation.
        db.CreateCollation("CI", (a, b) => string.Compare(a.TrimEnd(' '), b.TrimEnd(' '), StringComparison.OrdinalIgnoreCase));
        db.CreateFunction("newid", () => Guid.NewGuid().ToString().ToUpperInvariant());
        using var c = db.CreateCommand();
        c.CommandText = "CREATE TABLE IF NOT EXISTS __procs (name TEXT COLLATE NOCASE PRIMARY KEY, src TEXT)";
        c.ExecuteNonQuery();
        DbName = path == ":memory:" ? name.ToLowerInvariant() : Path.GetFileNameWithoutExtension(path);
    }

    public void Close() => db?.Dispose();

    public void RunBatch(string sql) => Guard(() => Run(Parser.Parse(sql), new Scope()));

    public object CallRpc(string name, List<(string N, object V)> args)
    {
        object ret = 0L;
        depth++;
        try
        {
            Guard(() =>
            {
                if (!Base(name).Equals("sp_executesql", StringComparison.OrdinalIgnoreCase)) { ret = Call(Base(name), args); return; }
                var sc = new Scope();
                // The parameter definition string in the second argument is skipped, and the
                // values get no declared type, so Coerce leaves them as sent. SQL Server's
                // sp_executesql converts each value to the type declared in that string.
                foreach (var (n, v) in args.Skip(2)) { sc.V[n] = v; sc.T[n] = null; }
                Run(Parser.Parse(args[0].V as string ?? ""), sc);
            });
        }
        finally { depth--; }
        return ret;
    }

    static string Base(string name) => name.Split('.')[^1].Trim('[', ']');

    static void Guard(Action a)
    {
        try { a(); }
        catch (SqliteException e) { throw Map(e); }
        catch (ArgumentOutOfRangeException) { throw new SqlError(102, "Incorrect syntax near the end of the batch."); }
        catch (Exception e) when (e is FormatException or InvalidCastException or OverflowException) { throw new SqlError(245, "Conversion failed: " + e.Message); }
    }

    static SqlError Map(SqliteException e)
    {
        string m = e.Message;
        int i = m.IndexOf('\'');
        if (i >= 0 && m.LastIndexOf('\'') > i) m = m[(i + 1)..m.LastIndexOf('\'')];
        if (m.StartsWith("no such table: ")) return new SqlError(208, $"Invalid object name '{m[15..]}'.");
        if (m.StartsWith("no such column: ")) return new SqlError(207, $"Invalid column name '{m[16..]}'.");
        // Every SQLite UNIQUE failure is reported as a PRIMARY KEY violation without naming the
        // constraint or table. SQL Server names the constraint, says UNIQUE KEY for unique
        // constraints, and raises 2601 for unique indexes.
        if (m.StartsWith("UNIQUE constraint failed")) return new SqlError(2627, $"Violation of PRIMARY KEY constraint. Cannot insert duplicate key ({m[26..]}).", 14);
        if (m.StartsWith("NOT NULL constraint failed: ")) return new SqlError(515, $"Cannot insert the value NULL into column '{m[28..]}'; column does not allow nulls.");
        if (m.Contains("values were supplied") || m.Contains(" values for ")) return new SqlError(213, "Column name or number of supplied values does not match table definition.");
        return new SqlError(102, m);
    }

    void Run(List<St> l, Scope sc)
    {
        foreach (var s in l) { Exec(s, sc); if (sc.Done) return; }
    }

    void Exec(St s, Scope sc)
    {
        switch (s)
        {
            case Blk b: Run(b.L, sc); break;
            case IfSt i: if (Cond(i.C, sc)) Exec(i.T, sc); else if (i.E != null) Exec(i.E, sc); break;
            case WhileSt w: while (!sc.Done && Cond(w.C, sc)) Exec(w.B, sc); break;
            case DeclSt d:
                foreach (var (n, t, init) in d.V) { sc.T[n] = t; sc.V[n] = init == null ? null : Coerce(Eval(init, sc), t); }
                break;
            case SetSt st:
                if (!sc.V.ContainsKey(st.N)) throw MustDeclare(st.N);
                sc.V[st.N] = Coerce(Eval(st.E, sc), sc.T[st.N]);
                break;
            case NopSt n: if (n.Opt == "NOCOUNT") noCount = n.On; break;
            case RetSt r: sc.Ret = r.E.Count > 0 ? Coerce(Eval(r.E, sc), "int") : 0L; sc.Done = true; break;
            case UseSt u:
                // A system database opens as a new, empty in-memory SQLite database, so master and
                // the others hold none of SQL Server's catalog tables or views. Anything created
                // there is lost at the next USE.
                string path = Server.SystemDbs.Contains(u.Db, StringComparer.OrdinalIgnoreCase) ? ":memory:" : srv.DbPath(u.Db);
                if (path == null) throw new SqlError(911, $"Database '{u.Db}' does not exist. Make sure that the name is entered correctly.");
                string old = DbName;
                Use(path, u.Db);
                tds?.EnvChange(1, DbName, old);
                break;
            case ProcSt p:
                string name = Parser.ParseProc(p.Src).Name;
                // INSERT OR REPLACE silently overwrites a procedure of the same name, whereas SQL
                // Server refuses CREATE PROCEDURE for an existing name (error 2714) and needs
                // ALTER for that.
                NonQuery("INSERT OR REPLACE INTO __procs VALUES (@n, @s)", new Scope { V = { ["@n"] = name, ["@s"] = p.Src } }, ["@n", "@s"], 0);
                break;
            case ExecSt e:
                var args = e.A.Select(a => (a.N, Eval(a.V, sc))).ToList();
                object ret = Call(e.P, args);
                if (e.Ret != null) sc.V[e.Ret] = ret;
                break;
            case SqlSt q: Sql(q.T, sc); break;
        }
    }

    object Call(string name, List<(string N, object V)> args)
    {
        if (name.Equals("sp_databases", StringComparison.OrdinalIgnoreCase)) { Databases(); return 0L; }
        string src;
        using (var c = db.CreateCommand())
        {
            c.CommandText = "SELECT src FROM __procs WHERE name = @n";
            c.Parameters.AddWithValue("@n", name);
            src = c.ExecuteScalar() as string ?? throw new SqlError(2812, $"Could not find stored procedure '{name}'.");
        }
        var (_, pars, body) = Parser.ParseProc(src);
        var sc = new Scope();
        var pos = args.Where(a => a.N == "").ToList();
        for (int i = 0; i < pars.Count; i++)
        {
            var (pn, pt, def) = pars[i];
            int at = args.FindIndex(a => a.N.Equals(pn, StringComparison.OrdinalIgnoreCase));
            object v = at >= 0 ? args[at].V : i < pos.Count ? pos[i].V
                : def != null ? Eval(def, new Scope()) : throw new SqlError(201, $"Procedure or function '{name}' expects parameter '{pn}', which was not supplied.");
            sc.T[pn] = pt;
            sc.V[pn] = Coerce(v, pt);
        }
        depth++;
        try { Run(body, sc); }
        finally { depth--; }
        return sc.Ret ?? 0L;
    }

    // sp_databases: the system databases and one row per SQLite file in the data folder.
    void Databases()
    {
        var rows = Server.SystemDbs.Select(n => new object[] { n, 0L, null })
            .Concat(Directory.GetFiles(srv.DataDir, "*.db").Select(f => new object[] { Path.GetFileNameWithoutExtension(f), new FileInfo(f).Length / 1024, null }))
            .OrderBy(r => (string)r[0], StringComparer.OrdinalIgnoreCase).ToList();
        Emit(new List<Col> { new("DATABASE_NAME", 0xE7, 256), new("DATABASE_SIZE", 0x26, 4), new("REMARKS", 0xA7, 254) }, rows);
    }

    void Emit(List<Col> cols, List<object[]> rows)
    {
        rowCount = rows.Count;
        tds?.Result(cols, rows);
        Done(0xC1, rows.Count);
    }

    void Done(int cmd, long count) => tds?.Done(depth > 0 ? 0xFF : 0xFD, noCount ? 1 : 0x11, cmd, count);

    static SqlError MustDeclare(string n) => new(137, $"Must declare the scalar variable \"{n}\".");

    object Eval(List<Tok> e, Scope sc)
    {
        var used = new List<string>();
        using var c = Cmd("SELECT " + Tr(e, sc, used), sc, used);
        var v = c.ExecuteScalar();
        return v is DBNull ? null : v;
    }

    bool Cond(List<Tok> e, Scope sc)
    {
        var used = new List<string>();
        using var c = Cmd("SELECT CASE WHEN " + Tr(e, sc, used) + " THEN 1 ELSE 0 END", sc, used);
        return Convert.ToInt64(c.ExecuteScalar()) == 1;
    }

    SqliteCommand Cmd(string sql, Scope sc, List<string> used)
    {
        var c = db.CreateCommand();
        c.CommandText = sql;
        foreach (var n in used.Distinct(StringComparer.OrdinalIgnoreCase))
            c.Parameters.AddWithValue("@" + n[1..].ToLowerInvariant(), sc.V[n] ?? DBNull.Value);
        return c;
    }

    void NonQuery(string sql, Scope sc, List<string> used, int cmd)
    {
        using var c = Cmd(sql, sc, used);
        rowCount = c.ExecuteNonQuery();
        if (cmd != 0) Done(cmd, rowCount);
    }

    static Tok Id(string s) => new(K.Id, s, 0);

    static int At0(List<Tok> t, string w, int from)
    {
        int d = 0;
        for (int i = from; i < t.Count; i++)
        {
            if (t[i].Is("(")) d++; else if (t[i].Is(")")) d--;
            else if (d == 0 && t[i].Is(w)) return i;
        }
        return -1;
    }

    void Sql(List<Tok> t, Scope sc)
    {
        var used = new List<string>();
        string u = t[0].S.ToUpperInvariant();
        if (u is "CREATE" or "ALTER" or "DROP")
        {
            t = t.Where(k => !k.Is("CLUSTERED") && !k.Is("NONCLUSTERED")).ToList();
            NonQuery(u == "CREATE" && t.Count > 1 && t[1].Is("TABLE") ? CreateTable(t, sc, used) : Tr(t, sc, used), sc, used, 0);
        }
        else if (u == "SELECT" && t.Count > 2 && t[1].K == K.Var && t[2].Is("=")) AssignSelect(t, sc);
        else if (u == "SELECT")
        {
            // a bare variable in the select list has its declared type
            var items = Parser.Split(t.GetRange(1, (At0(t, "FROM", 1) is int f and >= 0 ? f : t.Count) - 1));
            var types = items.Select(it => it.Count > 0 && it[0].K == K.Var && (it.Count == 1 || (it.Count == 2 && it[1].Name) || (it.Count == 3 && it[1].Is("AS")))
                && sc.T.TryGetValue(it[0].S, out var ty) && ty != null ? "t_" + string.Join("_", ty.ToLowerInvariant().Split(['(', ',', ')', ' '], StringSplitOptions.RemoveEmptyEntries)) : null).ToArray();
            var (cols, rows) = Read(Tr(t, sc, used), sc, used, types);
            Emit(cols, rows);
        }
        else if (u == "INSERT")
        {
            if (!t[1].Is("INTO")) t.Insert(1, Id("INTO"));
            FillDefaults(t);
            NonQuery(Tr(t, sc, used), sc, used, 0xC3);
        }
        else if (u == "DELETE")
        {
            if (!t[1].Is("FROM")) t.Insert(1, Id("FROM"));
            NonQuery(Tr(t, sc, used), sc, used, 0xC4);
        }
        else if (u == "TRUNCATE") NonQuery("DELETE FROM " + Tr(t.GetRange(2, t.Count - 2), sc, used), sc, used, 0);
        else if (u == "UPDATE") NonQuery(Update(t, sc, used), sc, used, 0xC5);
        else throw new SqlError(102, $"Incorrect syntax near '{t[0].S}'.");
    }

    // Leniency of the stand-in (real SQL Server refuses it): a positional INSERT with fewer values than the
    // table has columns fills the first columns when all the others have a DEFAULT. The older Touch_Tender
    // insert (25 values) then works on the table that the version 9 insert (31 values) needs.
    void FillDefaults(List<Tok> t)
    {
        if (t.Count < 6 || !t[2].Name || !t[3].Is("VALUES") || !t[4].Is("(")) return;
        int close = 5;
        for (int d = 1; close < t.Count && (d += t[close].Is("(") ? 1 : t[close].Is(")") ? -1 : 0) > 0; close++) { }
        int n = Parser.Split(t.GetRange(5, close - 5)).Count;
        var cols = new List<(string Name, bool Def)>();
        using (var c = db.CreateCommand())
        {
            c.CommandText = "SELECT name, dflt_value IS NOT NULL FROM pragma_table_info($t)";
            c.Parameters.AddWithValue("$t", Base(t[2].S));
            using var r = c.ExecuteReader();
            while (r.Read()) cols.Add((r.GetString(0), r.GetBoolean(1)));
        }
        if (n >= cols.Count || cols.Skip(n).Any(c => !c.Def)) return;
        var list = new List<Tok> { new(K.Op, "(", 0) };
        foreach (var c in cols.Take(n)) list.AddRange([new(K.QId, c.Name, 0), new(K.Op, ",", 0)]);
        list[^1] = new(K.Op, ")", 0);
        t.InsertRange(3, list);
    }

    // UPDATE t SET [t.]c = v ... [FROM t INNER JOIN u ON ...] [WHERE ...]: joins become WHERE rowid IN (SELECT ...).
    string Update(List<Tok> t, Scope sc, List<string> used)
    {
        int set = At0(t, "SET", 1), from = At0(t, "FROM", set), where = At0(t, "WHERE", set);
        int end = from >= 0 ? from : where >= 0 ? where : t.Count;
        var sets = new List<Tok>();
        for (int i = set + 1; i < end; i++)
        {
            if (t[i].Name && (t[i - 1].Is("SET") || t[i - 1].Is(",")) && i + 3 < end && t[i + 1].Is(".") && t[i + 3].Is("=")) i += 2;
            sets.Add(t[i]);
        }
        string target = t[set - 1].S;
        if (from < 0)
            return "UPDATE " + Tr(t.GetRange(1, set - 1), sc, used) + " SET " + Tr(sets, sc, used) + (where < 0 ? "" : Tr(t.GetRange(where, t.Count - where), sc, used));
        string table = target;
        for (int i = from + 1; i + 1 < t.Count; i++)
        {
            int a = t[i + 1].Is("AS") ? i + 2 : i + 1;
            if (a < t.Count && t[i].Name && !NotAlias.Contains(t[i].S) && t[a].Name && t[a].S.Equals(target, StringComparison.OrdinalIgnoreCase) && !t[i - 1].Is(".")) table = t[i].S;
        }
        return $"UPDATE \"{table}\" SET {Tr(sets, sc, used)} WHERE rowid IN (SELECT \"{target}\".rowid FROM {Tr(t.GetRange(from + 1, t.Count - from - 1), sc, used)})";
    }

    // CREATE TABLE name (col type [args] constraints, ...): the type is kept as t_type_args for the metadata.
    string CreateTable(List<Tok> t, Scope sc, List<string> used)
    {
        int open = t.FindIndex(k => k.Is("(")), d = 0, close = open;
        for (; close < t.Count; close++) if (t[close].Is("(")) d++; else if (t[close].Is(")") && --d == 0) break;
        var defs = new List<string>();
        foreach (var def in Parser.Split(t.GetRange(open + 1, close - open - 1)))
        {
            if (def[0].Is("CONSTRAINT") || def[0].Is("PRIMARY") || def[0].Is("UNIQUE") || def[0].Is("FOREIGN") || def[0].Is("CHECK"))
            {
                defs.Add(Tr(def, sc, used));
                continue;
            }
            string type = def[1].S.ToLowerInvariant(), decl = "t_" + type;
            int j = 2;
            if (def.Count > 2 && def[2].Is("("))
            {
                for (j = 3; !def[j].Is(")"); j++) if (!def[j].Is(",")) decl += "_" + def[j].S.ToLowerInvariant();
                j++;
            }
            var rest = new List<Tok>();
            for (; j < def.Count; j++)
            {
                // IDENTITY, with its seed and increment, is dropped, and the column keeps a t_
                // type that SQLite does not treat as an alias of rowid. No values are generated
                // for it, whereas SQL Server numbers such a column itself on each insert.
                if (def[j].Is("IDENTITY") && j + 1 < def.Count && def[j + 1].Is("(")) { while (!def[j].Is(")")) j++; continue; }
                if (!def[j].Is("IDENTITY") && !def[j].Is("ROWGUIDCOL")) rest.Add(def[j]);
            }
            defs.Add($"\"{def[0].S}\" {decl}{(TextTypes.Contains(type) ? " COLLATE CI" : "")} {Tr(rest, sc, used)}");
        }
        return $"CREATE TABLE {Tr(t.GetRange(2, open - 2), sc, used)} ({string.Join(", ", defs)})";
    }

    (List<Col>, List<object[]>) Read(string sql, Scope sc, List<string> used, string[] types = null)
    {
        using var c = Cmd(sql, sc, used);
        using var r = c.ExecuteReader();
        var decl = new string[r.FieldCount];
        for (int i = 0; i < decl.Length; i++) { try { decl[i] = types?.Length == decl.Length && types[i] != null ? types[i] : r.GetDataTypeName(i); } catch (Exception) { } }
        var rows = new List<object[]>();
        while (r.Read())
        {
            var a = new object[r.FieldCount];
            for (int i = 0; i < a.Length; i++) a[i] = r.IsDBNull(i) ? null : r.GetValue(i);
            rows.Add(a);
        }
        return (Enumerable.Range(0, decl.Length).Select(i => ColFor(r.GetName(i), decl[i], rows, i)).ToList(), rows);
    }

    // SELECT @a = e1, @b = e2 [FROM ...]: the last row's values go to the variables.
    void AssignSelect(List<Tok> t, Scope sc)
    {
        var names = new List<string>();
        var q = new List<Tok> { t[0] };
        int i = 1, d = 0;
        for (; i < t.Count; i++)
        {
            if (d == 0 && t[i].K == K.Var && i + 1 < t.Count && t[i + 1].Is("=") && (t[i - 1].Is("SELECT") || t[i - 1].Is(",")))
            {
                if (!sc.V.ContainsKey(t[i].S)) throw MustDeclare(t[i].S);
                names.Add(t[i].S);
                i++;
                continue;
            }
            if (t[i].Is("(")) d++; else if (t[i].Is(")")) d--;
            if (d == 0 && t[i].Is("FROM")) break;
            q.Add(t[i]);
        }
        q.AddRange(t.Skip(i));
        var used = new List<string>();
        var (_, rows) = Read(Tr(q, sc, used), sc, used);
        foreach (var row in rows)
            for (int k = 0; k < names.Count; k++) sc.V[names[k]] = Coerce(row[k], sc.T[names[k]]);
        rowCount = rows.Count;
    }

    static int DecLen(int p) => p <= 9 ? 5 : p <= 19 ? 9 : p <= 28 ? 13 : 17;

    static Col ColFor(string name, string decl, List<object[]> rows, int i)
    {
        var a = (decl ?? "").ToLowerInvariant().Split('_');
        int Arg(int k, int def) => a.Length > k + 1 ? (a[k + 1] == "max" ? -1 : int.Parse(a[k + 1], Inv)) : def;
        int Chars(int n, int w) => n < 0 || n * w > 8000 ? 0xFFFF : n * w;
        if (a[0] == "t" && a.Length > 1)
            switch (a[1])
            {
                case "uniqueidentifier": return new(name, 0x24, 16);
                case "bit": return new(name, 0x68, 1);
                case "tinyint": return new(name, 0x26, 1);
                case "smallint": return new(name, 0x26, 2);
                case "int": return new(name, 0x26, 4);
                case "bigint": return new(name, 0x26, 8);
                case "decimal" or "numeric": int p = Arg(1, 18); return new(name, 0x6A, DecLen(p), (byte)p, (byte)Arg(2, 0));
                case "money" or "smallmoney": return new(name, 0x6E, 8);
                case "float" or "real": return new(name, 0x6D, 8);
                case "datetime" or "smalldatetime" or "datetime2": return new(name, 0x6F, 8);
                case "date": return new(name, 0x28, 0);
                case "time": return new(name, 0x29, 0, 0, (byte)Arg(1, 7));
                case "char": return new(name, 0xAF, Chars(Arg(1, 1), 1));
                case "varchar": return new(name, 0xA7, Chars(Arg(1, 1), 1));
                case "text": return new(name, 0xA7, 0xFFFF);
                case "nchar": return new(name, 0xEF, Chars(Arg(1, 1), 2));
                case "nvarchar": return new(name, 0xE7, Chars(Arg(1, 1), 2));
                case "ntext" or "xml": return new(name, 0xE7, 0xFFFF);
                case "sysname": return new(name, 0xE7, 256);
                case "binary": return new(name, 0xAD, Arg(1, 1));
                case "varbinary": return new(name, 0xA5, Chars(Arg(1, 1), 1));
                case "image" or "timestamp" or "rowversion": return new(name, 0xA5, 0xFFFF);
            }
        // Columns with no t_ type, such as expressions, get a type guessed from their first
        // non-null value, and an all-null column is reported as int. SQL Server derives the type
        // from the expression itself, whatever the rows hold.
        var v = rows.Select(r => r[i]).FirstOrDefault(x => x != null);
        return v switch
        {
            long l when rows.All(r => r[i] is null || (long)r[i] is >= int.MinValue and <= int.MaxValue) => new(name, 0x26, 4),
            long => new(name, 0x26, 8),
            double => new(name, 0x6D, 8),
            byte[] => new(name, 0xA5, 0xFFFF),
            string => new(name, 0xE7, rows.Any(r => r[i] is string s && s.Length > 4000) ? 0xFFFF : 8000),
            _ => new(name, 0x26, 4),
        };
    }

    static object Coerce(object v, string type)
    {
        if (v == null || type == null) return v;
        string b = type.ToLowerInvariant().Split('(')[0].Trim();
        try
        {
            switch (b)
            {
                case "tinyint" or "smallint" or "int" or "bigint" or "bit":
                    // A string goes through decimal and is truncated, so '1.5' becomes 1 and
                    // 'TRUE' fails. SQL Server instead rejects '1.5' for an integer type and
                    // accepts 'TRUE' and 'FALSE' for bit.
                    long x = v is string s ? (long)decimal.Parse(s, Inv) : v is double d ? (long)Math.Truncate(d) : Convert.ToInt64(v, Inv);
                    return b == "bit" ? (x != 0 ? 1L : 0L) : x;
                // Exact numeric types are held as double here, so decimal and money values can
                // lose digits that SQL Server keeps exactly.
                case "decimal" or "numeric" or "money" or "smallmoney" or "float" or "real": return Convert.ToDouble(v, Inv);
                case "uniqueidentifier": return (v is byte[] g ? new Guid(g) : Guid.Parse(Convert.ToString(v, Inv))).ToString().ToUpperInvariant();
                // The declared length is not applied, so a varchar(5) variable keeps a longer
                // string whole, whereas SQL Server silently cuts it to the declared length on
                // assignment.
                case "char" or "varchar" or "nchar" or "nvarchar" or "text" or "ntext" or "sysname": return Convert.ToString(v, Inv);
                default: return v;
            }
        }
        catch (Exception e) when (e is FormatException or InvalidCastException or OverflowException)
        {
            throw new SqlError(245, $"Conversion failed when converting the value '{v}' to data type {b}.");
        }
    }

    // Translates a T-SQL fragment to SQLite; variables used are added to `used`.
    string Tr(List<Tok> t, Scope sc, List<string> used)
    {
        var sb = new StringBuilder();
        var sel = new Stack<(int D, string Lim)>();
        int d = 0;
        void Limits(int depth) { while (sel.Count > 0 && sel.Peek().D >= depth) { var s = sel.Pop(); if (s.Lim != null) sb.Append(" LIMIT ").Append(s.Lim); } }
        for (int i = 0; i < t.Count; i++)
        {
            var k = t[i];
            string o = k.S;
            bool dbo = k.Name && k.S.Equals("dbo", StringComparison.OrdinalIgnoreCase) && i + 1 < t.Count && t[i + 1].Is(".");
            if (dbo) { i++; continue; }
            switch (k.K)
            {
                case K.Str: o = "'" + k.S.Replace("'", "''") + "'"; break;
                case K.QId: o = "\"" + k.S.Replace("\"", "\"\"") + "\""; break;
                case K.Var:
                    if (k.S.StartsWith("@@"))
                    {
                        o = k.S.ToUpperInvariant() switch
                        {
                            "@@ROWCOUNT" => rowCount.ToString(Inv),
                            "@@IDENTITY" => "last_insert_rowid()",
                            "@@SERVERNAME" => "'" + srv.Name + "'",
                            "@@VERSION" => "'SQL Server stand-in " + Server.Version + "'",
                            _ => throw new SqlError(137, $"Must declare the scalar variable \"{k.S}\"."),
                        };
                        break;
                    }
                    if (!sc.V.ContainsKey(k.S)) throw MustDeclare(k.S);
                    used.Add(k.S);
                    o = "@" + k.S[1..].ToLowerInvariant();
                    break;
                // The + operator becomes || only when a string literal stands directly beside it.
                // With two variables, as in @a + @b, it stays SQLite addition, which turns text
                // into numbers rather than concatenating as SQL Server does. In 'x' + @a + @b,
                // only the first + concatenates.
                case K.Op:
                    if (k.S == "(") d++;
                    else if (k.S == ")") { Limits(d); d--; }
                    else if (k.S == "+" && ((i > 0 && t[i - 1].K == K.Str) || (i + 1 < t.Count && t[i + 1].K == K.Str))) o = "||";
                    break;
                case K.Id:
                    // LEN maps to SQLite length, which counts trailing spaces, whereas SQL
                    // Server's LEN leaves them out. For 'ab  ' this gives 4 here and 2 there.
                    string u = k.S.ToUpperInvariant();
                    if (u == "SELECT") sel.Push((d, null));
                    else if (u == "TOP" && sel.Count > 0 && sel.Peek().D == d)
                    {
                        string lim;
                        if (t[i + 1].Is("("))
                        {
                            int j = i + 1, dd = 0;
                            for (; j < t.Count; j++) if (t[j].Is("(")) dd++; else if (t[j].Is(")") && --dd == 0) break;
                            lim = Tr(t.GetRange(i + 2, j - i - 2), sc, used);
                            i = j;
                        }
                        else lim = Tr(t.GetRange(++i, 1), sc, used);
                        sel.Pop();
                        sel.Push((d, lim));
                        continue;
                    }
                    else if (u is "GETDATE" or "SYSDATETIME" && i + 2 < t.Count && t[i + 1].Is("(")) { o = Now; i += 2; }
                    else if (u == "CURRENT_TIMESTAMP") o = Now;
                    else if (u == "ISNULL") o = "ifnull";
                    else if (u == "LEN") o = "length";
                    break;
            }
            sb.Append(o).Append(' ');
        }
        Limits(0);
        return sb.ToString();
    }
}
