// Database stand-in (not the real server): runs T-SQL batches, procedures and transactions of one
// client session on SQLite. Control flow (IF/WHILE/BEGIN..END, DECLARE/SET, cursors, EXEC,
// RETURN) is interpreted here; each query goes to SQLite after TSql.ToSqlite, with variables bound.
using System.Globalization;
using Microsoft.Data.Sqlite;
using SQLitePCL;

namespace SqlServer;

sealed class SqlError : Exception
{
    public int Number; public byte Class;
    public SqlError(string msg, int number = 50000, byte cls = 16) : base(msg) { Number = number; Class = cls; }
}

sealed class Column { public string Name; public string Type, Table; public (TK k, int len, int p, int s) Resolved; }
sealed class Var { public string Type; public object Value; }

// What the engine hands to the protocol side.
interface ISink
{
    void Result(List<Column> cols, List<object[]> rows);
    void Done(ushort curCmd, long? count);
    void Tran(byte envType);
}

abstract class Stmt { }
sealed class Simple : Stmt { public List<Tok> T; }
sealed class Block : Stmt { public List<Stmt> Body = new(); }
sealed class IfStmt : Stmt { public List<Tok> Cond; public Stmt Then, Else; }
sealed class WhileStmt : Stmt { public List<Tok> Cond; public Stmt Body; }
sealed class TryStmt : Stmt { public Block Try, Catch; }

sealed class Scope
{
    public Dictionary<string, Var> Vars = new(StringComparer.OrdinalIgnoreCase);
    public object Return; public bool Returned, Break, Continue;
}

sealed class Engine : IDisposable
{
    public static string DataDir, DbDir;
    public SqliteConnection Conn;
    public ISink Out;
    public int TranCount;
    public bool NoCount;
    public string Database = "master";
    long rowCount; int fetchStatus = -1;
    readonly Dictionary<string, (List<Tok> query, List<object[]> rows, int pos)> cursors = new(StringComparer.OrdinalIgnoreCase);

    public Engine() { Open(); }

    public void Open()
    {
        Conn?.Dispose();
        Conn = new SqliteConnection(new SqliteConnectionStringBuilder { DataSource = Path.Combine(DataDir, "main.db"), Pooling = false }.ToString());
        Conn.Open();
        Functions.Register(Conn);
        Exec("PRAGMA busy_timeout = 15000");
        Exec("CREATE TABLE IF NOT EXISTS __procs (name TEXT PRIMARY KEY COLLATE NOCASE, body TEXT)");
        using (var c = Conn.CreateCommand())
        {
            c.CommandText = "SELECT name FROM __procs WHERE body LIKE 'CREATE FUNCTION%' OR body LIKE 'ALTER FUNCTION%'";
            using var r = c.ExecuteReader();
            while (r.Read()) RegisterFunction(r.GetString(0));
        }
        foreach (var f in Directory.GetFiles(DataDir, "*.db"))
        {
            string name = Path.GetFileNameWithoutExtension(f);
            if (name != "main") Exec($"ATTACH DATABASE '{f.Replace("'", "''")}' AS \"{name}\"");
        }
        TranCount = 0; cursors.Clear();
    }

    public void Dispose() => Conn?.Dispose();

    void Exec(string sql) { using var c = Conn.CreateCommand(); c.CommandText = sql; c.ExecuteNonQuery(); }

    // ---------- parsing ----------
    static readonly HashSet<string> Starts = new(StringComparer.OrdinalIgnoreCase)
    {
        "SELECT", "INSERT", "UPDATE", "DELETE", "SET", "DECLARE", "IF", "ELSE", "WHILE", "BEGIN", "END", "EXEC", "EXECUTE",
        "CREATE", "DROP", "ALTER", "TRUNCATE", "OPEN", "CLOSE", "FETCH", "DEALLOCATE", "RETURN", "PRINT", "COMMIT",
        "ROLLBACK", "USE", "BREAK", "CONTINUE", "RAISERROR", "GRANT", "UPDATETEXT"
    };
    static bool IsStart(Tok t) => t.Kind == K.Word && Starts.Contains(t.Text);

    public static List<Stmt> Parse(List<Tok> t)
    {
        int i = 0; var list = new List<Stmt>();
        while (i < t.Count) { if (t[i].Is(";")) { i++; continue; } list.Add(One(t, ref i)); }
        return list;
    }

    static Block ParseBlock(List<Tok> t, ref int i, string endWord2 = null)
    {
        var b = new Block();
        while (i < t.Count && !t[i].Is("END")) { if (t[i].Is(";")) { i++; continue; } b.Body.Add(One(t, ref i)); }
        i++; // END
        if (endWord2 != null && i < t.Count && t[i].Is(endWord2)) i++;
        return b;
    }

    static Stmt One(List<Tok> t, ref int i)
    {
        var x = t[i];
        string next = i + 1 < t.Count ? t[i + 1].Text.ToUpperInvariant() : "";
        if (x.Is("BEGIN") && next == "TRY")
        {
            i += 2; var tr = new TryStmt { Try = ParseBlock(t, ref i, "TRY") };
            if (i + 1 < t.Count && t[i].Is("BEGIN") && t[i + 1].Is("CATCH")) { i += 2; tr.Catch = ParseBlock(t, ref i, "CATCH"); }
            return tr;
        }
        if (x.Is("BEGIN") && next is not ("TRAN" or "TRANSACTION" or "DISTRIBUTED")) { i++; return ParseBlock(t, ref i); }
        if (x.Is("IF") || x.Is("WHILE"))
        {
            i++; var cond = Cond(t, ref i);
            var body = One(t, ref i);
            while (i < t.Count && t[i].Is(";")) i++;
            if (x.Is("WHILE")) return new WhileStmt { Cond = cond, Body = body };
            var s = new IfStmt { Cond = cond, Then = body };
            if (i < t.Count && t[i].Is("ELSE")) { i++; s.Else = One(t, ref i); }
            return s;
        }
        if ((x.Is("CREATE") || x.Is("ALTER")) && (next is "PROC" or "PROCEDURE" or "VIEW" or "TRIGGER" or "FUNCTION"))
        {
            var all = t.GetRange(i, t.Count - i); i = t.Count; return new Simple { T = all };
        }
        if (x.Is("BEGIN") || x.Is("COMMIT") || x.Is("ROLLBACK"))
        {
            int st = i++;
            if (i < t.Count && (t[i].Is("TRAN") || t[i].Is("TRANSACTION") || t[i].Is("WORK"))) i++;
            if (i < t.Count && (t[i].Kind == K.Word || t[i].Kind == K.Var) && !IsStart(t[i])) i++;
            return new Simple { T = t.GetRange(st, i - st) };
        }
        return new Simple { T = Statement(t, ref i) };
    }

    static List<Tok> Cond(List<Tok> t, ref int i)
    {
        int st = i, d = 0, cs = 0;
        for (; i < t.Count; i++)
        {
            if (t[i].Is("(")) d++; else if (t[i].Is(")")) d--;
            else if (t[i].Is("CASE")) cs++; else if (t[i].Is("END") && cs > 0) { cs--; continue; }
            if (d == 0 && cs == 0 && i > st && IsStart(t[i])) break;
        }
        return t.GetRange(st, i - st);
    }

    static List<Tok> Statement(List<Tok> t, ref int i)
    {
        int st = i; var first = t[i]; i++;
        int d = 0, cs = 0; bool sawSet = false, sawBody = false;
        for (; i < t.Count; i++)
        {
            var x = t[i];
            if (x.Is("(")) { d++; continue; }
            if (x.Is(")")) { d--; continue; }
            if (d > 0) continue;
            if (x.Is(";")) { var r = t.GetRange(st, i - st); i++; return r; }
            if (x.Is("CASE")) { cs++; continue; }
            if (x.Is("END") && cs > 0) { cs--; continue; }
            if (cs > 0 || !IsStart(x)) { if (x.Is("VALUES")) sawBody = true; continue; }
            var prev = t[i - 1];
            if (x.Is("SELECT") && (prev.Is("UNION") || prev.Is("ALL") || prev.Is("EXCEPT") || prev.Is("INTERSECT") || prev.Is("FOR"))) continue;
            if (x.Is("SELECT") && first.Is("INSERT") && !sawBody) { sawBody = true; continue; }
            if ((x.Is("EXEC") || x.Is("EXECUTE")) && first.Is("INSERT") && !sawBody) { sawBody = true; continue; }
            if (x.Is("SET") && first.Is("UPDATE") && !sawSet) { sawSet = true; continue; }
            if ((x.Is("DELETE") || x.Is("UPDATE")) && prev.Is("ON")) continue;
            break;
        }
        return t.GetRange(st, i - st);
    }

    // ---------- running ----------
    public void RunBatch(string sql, Scope scope)
    {
        foreach (var s in Parse(TSql.Tokenize(sql))) { Run(s, scope); if (scope.Returned) break; }
    }

    void Run(Stmt s, Scope sc)
    {
        switch (s)
        {
            case Block b:
                foreach (var x in b.Body) { Run(x, sc); if (sc.Returned || sc.Break || sc.Continue) break; }
                break;
            case IfStmt f:
                if (Truth(f.Cond, sc)) Run(f.Then, sc); else if (f.Else != null) Run(f.Else, sc);
                break;
            case WhileStmt w:
                for (int guard = 0; Truth(w.Cond, sc); guard++)
                {
                    // SQL Server puts no cap on loop rounds; here a loop that passes ten million
                    // rounds stops with an error.
                    if (guard > 10_000_000) throw new SqlError("WHILE loop runs away");
                    Run(w.Body, sc);
                    sc.Continue = false;
                    if (sc.Break) { sc.Break = false; break; }
                    if (sc.Returned) break;
                }
                break;
            case TryStmt tr:
                try { Run(tr.Try, sc); }
                catch (SqlError) when (tr.Catch != null) { Run(tr.Catch, sc); }
                break;
            case Simple x:
                Simple1(x.T, sc);
                break;
        }
    }

    bool Truth(List<Tok> cond, Scope sc)
    {
        var q = new List<Tok> { new(K.Word, "SELECT"), new(K.Word, "CASE"), new(K.Word, "WHEN"), new(K.Op, "(") };
        q.AddRange(cond);
        q.AddRange(new[] { new Tok(K.Op, ")"), new(K.Word, "THEN"), new(K.Num, "1"), new(K.Word, "ELSE"), new(K.Num, "0"), new(K.Word, "END") });
        return Convert.ToInt64(Scalar(q, sc) ?? 0L) == 1;
    }

    object Scalar(List<Tok> q, Scope sc)
    {
        var (_, rows) = Query(q, sc);
        return rows.Count > 0 ? rows[0][0] : null;
    }

    static List<Tok> Expr(object v) => v switch
    {
        null => new() { new(K.Word, "NULL") },
        string s => new() { new(K.Str, s) },
        _ => new() { new(K.Num, Convert.ToString(v, CultureInfo.InvariantCulture)) }
    };

    object Eval(List<Tok> expr, Scope sc)
    {
        var q = new List<Tok> { new(K.Word, "SELECT") }; q.AddRange(expr);
        return Scalar(q, sc);
    }

    void Simple1(List<Tok> t, Scope sc)
    {
        if (t.Count == 0) return;
        var x = t[0];
        string w = x.Kind == K.Word ? x.Text.ToUpperInvariant() : "";
        string w2 = t.Count > 1 ? t[1].Text.ToUpperInvariant() : "";
        switch (w)
        {
            case "BEGIN": BeginTran(); return;
            case "COMMIT": CommitTran(); return;
            case "ROLLBACK": RollbackTran(); return;
            case "SET": Set(t, sc); return;
            case "DECLARE": Declare(t, sc); return;
            // PRINT sends no message to the client here and USE leaves Database unchanged, unlike
            // SQL Server; GRANT has no effect.
            case "PRINT": case "USE": case "GRANT": return;
            case "BREAK": sc.Break = true; return;
            case "CONTINUE": sc.Continue = true; return;
            case "RETURN":
                if (t.Count > 1) sc.Return = Eval(t.GetRange(1, t.Count - 1), sc);
                sc.Returned = true; return;
            // Only the message argument is read: severity, state and the substitution arguments
            // are ignored, so even a severity of 10 or below, which SQL Server sends as an
            // informational message, stops here as error 50000 with severity 16.
            case "RAISERROR":
                {
                    int c = t.FindIndex(k => k.Is(","));
                    var msg = Eval(t.GetRange(2, (c < 0 ? t.Count - 1 : c) - 2), sc);
                    throw new SqlError(Convert.ToString(msg));
                }
            case "EXEC": case "EXECUTE": ExecStmt(t, sc); return;
            case "OPEN": OpenCursor(t[1].Text, sc); return;
            case "FETCH": Fetch(t, sc); return;
            // Nothing is released: the cursor keeps its rows and position, so FETCH after CLOSE
            // still returns rows, where SQL Server reports that the cursor is not open.
            case "CLOSE": return;
            case "DEALLOCATE": cursors.Remove(t[1].Text); return;
            case "CREATE" when w2 is "PROC" or "PROCEDURE": case "ALTER" when w2 is "PROC" or "PROCEDURE": StoreProc(t); return;
            case "CREATE" when w2 == "FUNCTION": case "ALTER" when w2 == "FUNCTION": RegisterFunction(StoreProc(t)); return;
            case "DROP" when w2 is "PROC" or "PROCEDURE":
                Dml(new List<Tok> { new(K.Word, "DELETE"), new(K.Word, "FROM"), new(K.Word, "__procs"), new(K.Word, "WHERE"), new(K.Word, "name"), new(K.Op, "="), new(K.Str, t[^1].Text) }, sc, true);
                return;
            // A schema becomes its own SQLite database file in DataDir, attached under the
            // schema's name (and again on each Open); SQL Server keeps schemas as namespaces
            // inside one database.
            case "CREATE" when w2 == "SCHEMA":
                {
                    string name = t[2].Text;
                    Exec($"ATTACH DATABASE '{Path.Combine(DataDir, name + ".db").Replace("'", "''")}' AS \"{name}\"");
                    Exec($"PRAGMA \"{name}\".journal_mode = WAL");
                    return;
                }
            case "CREATE" when w2 == "TABLE": CreateTable(t, sc); return;
            case "ALTER" when w2 == "TABLE":
                {
                    var u = new List<Tok>(t);
                    int a = u.FindIndex(k => k.Is("ADD"));
                    if (a > 0 && !u[a + 1].Is("COLUMN")) u.Insert(a + 1, new Tok(K.Word, "COLUMN"));
                    Dml(u, sc, true); return;
                }
            case "TRUNCATE":
                // Done as a DELETE, so an identity column goes on counting from its last value,
                // where SQL Server's TRUNCATE TABLE reseeds it.
                Dml(new List<Tok> { new(K.Word, "DELETE"), new(K.Word, "FROM") }.Concat(t.Skip(2)).ToList(), sc, true); return;
            case "SELECT": Select(t, sc); return;
            case "UPDATETEXT":
                {
                    // UPDATETEXT table.column pointer offset delete_length data
                    int dot = t.FindIndex(k => k.Is("."));
                    var args = t.Skip(dot + 2).ToList();
                    var ptr = Eval(new List<Tok> { args[0] }, sc) as byte[] ?? throw new SqlError("UPDATETEXT needs a text pointer.", 7133);
                    var u = new List<Tok> { new(K.Word, "UPDATE"), t[dot - 1], new(K.Word, "SET"), t[dot + 1], new(K.Op, "="), new(K.Word, "tsql_splice"), new(K.Op, "("), t[dot + 1] };
                    foreach (var a in args.Skip(1).Take(3)) { u.Add(new Tok(K.Op, ",")); u.Add(a); }
                    u.AddRange(new[] { new Tok(K.Op, ")"), new(K.Word, "WHERE"), new(K.Word, "rowid"), new(K.Op, "="), new(K.Num, BitConverter.ToInt64(ptr, 0).ToString()) });
                    Dml(u, sc, true); return;
                }
            case "UPDATE" when t.Any(k => k.Is("OUTPUT")): UpdateOutput(t, sc); return;
            default: Dml(t, sc, false); return;
        }
    }

    // ---------- variables ----------
    static string TypeText(List<Tok> t, ref int i)
    {
        string s = t[i++].Text;
        if (i < t.Count && t[i].Is("("))
        {
            while (i < t.Count && !t[i].Is(")")) s += t[i++].Text;
            s += ")"; i++;
        }
        return s.ToLowerInvariant();
    }

    public static object Coerce(string type, object v)
    {
        if (v == null || v is DBNull || type == null) return v is DBNull ? null : v;
        string b = type.Split('(')[0];
        if (b is "varchar" or "nvarchar" or "char" or "nchar" or "text" or "ntext" or "sysname")
        {
            string s = v is double d ? d.ToString("0.############", CultureInfo.InvariantCulture) : Convert.ToString(v, CultureInfo.InvariantCulture);
            if (type.Contains('(') && !type.Contains("max") && int.TryParse(type.Split('(', ')')[1], out var n) && s.Length > n) s = s[..n];
            return s;
        }
        if (b is "varbinary" or "binary" or "image" or "uniqueidentifier") return v;
        return Functions.Convert_(type, v, null);
    }

    void Declare(List<Tok> t, Scope sc)
    {
        if (t.Count > 2 && t[1].Kind != K.Var && t[2].Is("CURSOR"))
        {
            int f = t.FindIndex(k => k.Is("FOR"));
            // Cursor options such as LOCAL, STATIC or FAST_FORWARD are skipped; the query is
            // whatever follows FOR.
            cursors[t[1].Text] = (t.GetRange(f + 1, t.Count - f - 1), null, 0);
            return;
        }
        int i = 1;
        while (i < t.Count)
        {
            string name = t[i++].Text;
            if (t[i].Is("AS")) i++;
            if (t[i].Is("TABLE")) throw new SqlError("table variables are not supported by this stand-in");
            string type = TypeText(t, ref i);
            object val = null;
            if (i < t.Count && t[i].Is("="))
            {
                int st = ++i, d = 0;
                while (i < t.Count && !(d == 0 && t[i].Is(","))) { if (t[i].Is("(")) d++; else if (t[i].Is(")")) d--; i++; }
                val = Coerce(type, Eval(t.GetRange(st, i - st), sc));
            }
            sc.Vars[name] = new Var { Type = type, Value = val };
            if (i < t.Count && t[i].Is(",")) i++;
        }
    }

    void Assign(Scope sc, string name, object v)
    {
        if (!sc.Vars.TryGetValue(name, out var var)) throw new SqlError($"Must declare the scalar variable \"{name}\".", 137, 15);
        var.Value = Coerce(var.Type, v is DBNull ? null : v);
    }

    void Set(List<Tok> t, Scope sc)
    {
        if (t.Count > 1 && t[1].Kind == K.Var)
        {
            string op = t[2].Text;
            var expr = t.GetRange(3, t.Count - 3);
            if (op.Length == 2)
            {
                var e = new List<Tok> { t[1], new(K.Op, op[..1]), new(K.Op, "(") }; e.AddRange(expr); e.Add(new Tok(K.Op, ")")); expr = e;
            }
            Assign(sc, t[1].Text, Eval(expr, sc));
            return;
        }
        if (w(t, 1) == "NOCOUNT") NoCount = w(t, 2) == "ON";
        // other SET options (ANSI_NULLS, QUOTED_IDENTIFIER, DATEFORMAT...) have no effect here
    }
    static string w(List<Tok> t, int i) => i < t.Count ? t[i].Text.ToUpperInvariant() : "";

    // ---------- cursors ----------
    void OpenCursor(string name, Scope sc)
    {
        if (!cursors.TryGetValue(name, out var c)) throw new SqlError($"A cursor with the name '{name}' does not exist.", 16916);
        // Every row is read at OPEN, so later changes to the tables are not seen by FETCH, as with
        // a STATIC cursor in SQL Server.
        var (_, rows) = Query(c.query, sc);
        cursors[name] = (c.query, rows, 0);
    }

    void Fetch(List<Tok> t, Scope sc)
    {
        // The direction (NEXT, PRIOR, FIRST, ABSOLUTE and so on) is not read; every FETCH moves
        // one row forward.
        int from = t.FindIndex(k => k.Is("FROM"));
        string name = t[from + 1].Text;
        if (!cursors.TryGetValue(name, out var c) || c.rows == null) throw new SqlError($"The cursor '{name}' is not open.", 16917);
        int into = t.FindIndex(k => k.Is("INTO"));
        if (c.pos >= c.rows.Count) { fetchStatus = -1; return; }
        var row = c.rows[c.pos];
        cursors[name] = (c.query, c.rows, c.pos + 1);
        fetchStatus = 0;
        if (into < 0) return;
        var names = t.Skip(into + 1).Where(k => k.Kind == K.Var).Select(k => k.Text).ToList();
        for (int k = 0; k < names.Count && k < row.Length; k++) Assign(sc, names[k], row[k]);
    }

    // ---------- transactions ----------
    public void BeginTran()
    {
        // The first BEGIN takes SQLite's write lock on the whole database, so other sessions'
        // writes wait, up to the 15 second busy timeout, until the commit or rollback; SQL Server
        // locks rows or pages instead.
        if (TranCount++ == 0) { Exec("BEGIN IMMEDIATE"); Out?.Tran(8); }
    }
    public void CommitTran()
    {
        if (TranCount == 0) throw new SqlError("The COMMIT TRANSACTION request has no corresponding BEGIN TRANSACTION.", 3902);
        if (--TranCount == 0) { Exec("COMMIT"); Out?.Tran(9); }
    }
    public void RollbackTran()
    {
        if (TranCount == 0) throw new SqlError("The ROLLBACK TRANSACTION request has no corresponding BEGIN TRANSACTION.", 3903);
        TranCount = 0; Exec("ROLLBACK"); Out?.Tran(10);
    }

    // ---------- procedures ----------
    string StoreProc(List<Tok> t)
    {
        string name = t[2].Text;
        if (t.Count > 4 && t[3].Is(".")) name = t[4].Text;
        using var c = Conn.CreateCommand();
        c.CommandText = "INSERT OR REPLACE INTO __procs (name, body) VALUES (@n, @b)";
        c.Parameters.AddWithValue("@n", name);
        c.Parameters.AddWithValue("@b", TSql.Join(t));
        c.ExecuteNonQuery();
        return name;
    }

    // A scalar user function (CREATE FUNCTION ... RETURNS type AS BEGIN ... RETURN expr END) is a
    // SQLite function of this connection that runs the stored body here; TSql drops its schema prefix.
    void RegisterFunction(string name)
    {
        TSql.UserFunctions[name] = true;
        Conn.CreateFunction<object>(name, a => Invoke(name, a.Select(v => new Arg { Value = v is DBNull ? null : v }).ToList()).Return, false);
    }

    string ProcText(string name)
    {
        using var c = Conn.CreateCommand();
        c.CommandText = "SELECT body FROM __procs WHERE name = @n";
        c.Parameters.AddWithValue("@n", name);
        return c.ExecuteScalar() as string ?? throw new SqlError($"Could not find stored procedure '{name}'.", 2812);
    }

    public sealed class Arg { public string Name; public object Value; public bool Output; public bool Default; }

    // Runs a stored procedure; output arguments get their values back; returns the return status.
    public int CallProc(string name, List<Arg> args) => Convert.ToInt32(Invoke(name, args).Return ?? 0);

    // Runs a procedure's or function's body with the arguments bound; the scope holds what it returned.
    Scope Invoke(string name, List<Arg> args)
    {
        if (name.Contains('.')) name = name[(name.LastIndexOf('.') + 1)..];
        var t = TSql.Tokenize(ProcText(name.Trim('[', ']')));
        int i = 2;
        if (t[3].Is(".")) i = 4;
        i++;
        var sc = new Scope();
        var pars = new List<(string name, string type, bool output)>();
        if (i < t.Count && t[i].Is("(")) i++;
        while (i < t.Count && t[i].Kind == K.Var)
        {
            string pn = t[i++].Text;
            if (t[i].Is("AS")) i++;
            string type = TypeText(t, ref i);
            object def = null;
            if (t[i].Is("="))
            {
                i++;
                bool neg = t[i].Is("-"); if (neg) i++;
                var tok = t[i++];
                def = tok.Kind == K.Str ? tok.Text : tok.Is("NULL") ? null : tok.Kind == K.Num ? (object)double.Parse((neg ? "-" : "") + tok.Text, CultureInfo.InvariantCulture) : tok.Text;
            }
            bool output = false;
            while (i < t.Count && (t[i].Is("OUTPUT") || t[i].Is("OUT") || t[i].Is("READONLY"))) { output |= !t[i].Is("READONLY"); i++; }
            pars.Add((pn, type, output));
            // A parameter with no default that the call leaves out simply stays NULL here; SQL
            // Server fails such a call with an error that the parameter was not supplied.
            sc.Vars[pn] = new Var { Type = type, Value = Coerce(type, def) };
            if (t[i].Is(",")) i++;
        }
        if (t[i].Is(")")) i++;
        string returns = null;
        if (t[i].Is("RETURNS")) { i++; returns = TypeText(t, ref i); }
        while (!t[i].Is("AS")) i++;
        i++;
        for (int k = 0; k < args.Count; k++)
        {
            var a = args[k];
            string pn = a.Name ?? (k < pars.Count ? pars[k].name : throw new SqlError($"Procedure or function {name} has too many arguments specified.", 8144));
            if (!sc.Vars.TryGetValue(pn, out var v)) throw new SqlError($"{pn} is not a parameter for procedure {name}.", 8145);
            if (!a.Default) v.Value = Coerce(v.Type, a.Value);
        }
        var body = Parse(t.GetRange(i, t.Count - i));
        foreach (var s in body) { Run(s, sc); if (sc.Returned) break; }
        foreach (var a in args)
            if (a.Output)
            {
                string pn = a.Name ?? pars[args.IndexOf(a)].name;
                a.Value = sc.Vars[pn].Value;
            }
        if (returns != null) sc.Return = Coerce(returns, sc.Return);
        return sc;
    }

    void ExecStmt(List<Tok> t, Scope sc)
    {
        int i = 1;
        string retVar = null;
        if (t[i].Kind == K.Var && t[i + 1].Is("=")) { retVar = t[i].Text; i += 2; }
        if (t[i].Is("("))
        {
            // EXEC (@sql) / EXEC ('...')
            var s = Eval(t.GetRange(i, t.Count - i), sc);
            RunBatch(Convert.ToString(s), new Scope());
            return;
        }
        string name = t[i++].Text;
        while (i + 1 < t.Count && t[i].Is(".")) { name = t[i + 1].Text; i += 2; }
        var args = new List<Arg>();
        var outVars = new List<(Arg a, string v)>();
        while (i < t.Count)
        {
            var a = new Arg();
            if (t[i].Kind == K.Var && i + 1 < t.Count && t[i + 1].Is("=")) { a.Name = t[i].Text; i += 2; }
            int st = i, d = 0;
            while (i < t.Count && !(d == 0 && t[i].Is(","))) { if (t[i].Is("(")) d++; else if (t[i].Is(")")) d--; i++; }
            var e = t.GetRange(st, i - st);
            if (e.Count > 1 && (e[^1].Is("OUTPUT") || e[^1].Is("OUT"))) { a.Output = true; e.RemoveAt(e.Count - 1); outVars.Add((a, e[0].Text)); }
            if (e.Count == 1 && e[0].Is("DEFAULT")) a.Default = true;
            else if (e.Count == 1 && e[0].Kind == K.Word && !e[0].Is("NULL")) a.Value = e[0].Text;
            else a.Value = Eval(e, sc);
            args.Add(a);
            i++;
        }
        // OUTPUT arguments of sp_executesql are not copied back to the caller's variables here,
        // unlike SQL Server: this branch returns before outVars are assigned.
        if (name.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase))
        {
            var inner = new Scope();
            BindDeclared(inner, args.Count > 1 ? Convert.ToString(args[1].Value) : "", args.Skip(2).ToList());
            RunBatch(Convert.ToString(args[0].Value), inner);
            return;
        }
        int rc = CallProc(name, args);
        foreach (var (a, v) in outVars) Assign(sc, v, a.Value);
        if (retVar != null) Assign(sc, retVar, (long)rc);
    }

    // sp_executesql: the declaration text gives the types; arguments come by name or in order.
    public void BindDeclared(Scope sc, string decl, List<Arg> args)
    {
        var t = TSql.Tokenize(decl ?? "");
        var names = new List<string>();
        int i = 0;
        while (i < t.Count)
        {
            string n = t[i++].Text;
            string type = TypeText(t, ref i);
            while (i < t.Count && !t[i].Is(",")) i++;
            i++;
            sc.Vars[n] = new Var { Type = type }; names.Add(n);
        }
        for (int k = 0; k < args.Count; k++)
        {
            string n = args[k].Name ?? (k < names.Count ? names[k] : null);
            if (n == null) continue;
            if (!sc.Vars.TryGetValue(n, out var v)) sc.Vars[n] = v = new Var();
            v.Value = Coerce(v.Type, args[k].Value);
        }
    }

    // ---------- SQL on SQLite ----------
    List<Tok> Prepare(List<Tok> t)
    {
        var r = new List<Tok>(t.Count);
        foreach (var x in t)
        {
            if (x.Kind == K.Word && x.Text.StartsWith("@@"))
            {
                string v = x.Text.ToUpperInvariant() switch
                {
                    "@@ROWCOUNT" => rowCount.ToString(), "@@FETCH_STATUS" => fetchStatus.ToString(), "@@ERROR" => "0",
                    "@@TRANCOUNT" => TranCount.ToString(), "@@SPID" => "51", "@@IDENTITY" => null, _ => null
                };
                if (v != null) { r.Add(new Tok(K.Num, v)); continue; }
            }
            r.Add(x);
        }
        return r;
    }

    void Bind(sqlite3_stmt st, Scope sc)
    {
        int n = raw.sqlite3_bind_parameter_count(st);
        for (int i = 1; i <= n; i++)
        {
            string name = raw.sqlite3_bind_parameter_name(st, i).utf8_to_string();
            if (name == null) continue;
            if (!sc.Vars.TryGetValue(name, out var v)) throw new SqlError($"Must declare the scalar variable \"{name}\".", 137, 15);
            switch (v.Value)
            {
                case null: raw.sqlite3_bind_null(st, i); break;
                case long l: raw.sqlite3_bind_int64(st, i, l); break;
                case int n32: raw.sqlite3_bind_int64(st, i, n32); break;
                case bool bo: raw.sqlite3_bind_int64(st, i, bo ? 1 : 0); break;
                case double d: raw.sqlite3_bind_double(st, i, d); break;
                // A decimal is bound as a double, and decimal columns are stored with REAL
                // affinity, so exact-numeric arithmetic runs in binary floating point here instead
                // of SQL Server's exact decimal.
                case decimal m: raw.sqlite3_bind_double(st, i, (double)m); break;
                case byte[] b: raw.sqlite3_bind_blob(st, i, b); break;
                case DateTime dt: raw.sqlite3_bind_text(st, i, Functions.FormatDate(dt)); break;
                default: raw.sqlite3_bind_text(st, i, Convert.ToString(v.Value, CultureInfo.InvariantCulture)); break;
            }
        }
    }

    // Runs one statement on SQLite: (columns, rows) for a query, rows affected otherwise.
    (List<Column> cols, List<object[]> rows) Query(List<Tok> t, Scope sc) => Run(TSql.ToSqlite(Prepare(t)), sc, out _);

    (List<Column> cols, List<object[]> rows) Run(string sql, Scope sc, out int changes)
    {
        var db = Conn.Handle;
        int rc = raw.sqlite3_prepare_v2(db, sql, out sqlite3_stmt st, out string tail);
        if (rc != raw.SQLITE_OK) throw Translate(raw.sqlite3_errmsg(db).utf8_to_string(), sql);
        using (st)
        {
            if (st == null || st.IsInvalid) { changes = 0; return (null, null); }
            Bind(st, sc);
            int n = raw.sqlite3_column_count(st);
            var cols = new List<Column>();
            for (int i = 0; i < n; i++)
            {
                // an expression without an alias has no name, as in SQL Server
                string name = raw.sqlite3_column_name(st, i).utf8_to_string() ?? "";
                if (name.Length > 0 && (name.Contains('(') || name.Contains(' ') || char.IsDigit(name[0]) || name[0] == '\'' || name[0] == '-')) name = "";
                cols.Add(new Column { Name = name, Type = raw.sqlite3_column_decltype(st, i).utf8_to_string(), Table = raw.sqlite3_column_table_name(st, i).utf8_to_string() });
            }
            var rows = new List<object[]>();
            while ((rc = raw.sqlite3_step(st)) == raw.SQLITE_ROW)
            {
                var row = new object[n];
                for (int i = 0; i < n; i++)
                    row[i] = raw.sqlite3_column_type(st, i) switch
                    {
                        raw.SQLITE_INTEGER => raw.sqlite3_column_int64(st, i),
                        raw.SQLITE_FLOAT => raw.sqlite3_column_double(st, i),
                        raw.SQLITE_TEXT => raw.sqlite3_column_text(st, i).utf8_to_string(),
                        raw.SQLITE_BLOB => raw.sqlite3_column_blob(st, i).ToArray(),
                        _ => null
                    };
                rows.Add(row);
            }
            if (rc != raw.SQLITE_DONE) throw Translate(raw.sqlite3_errmsg(db).utf8_to_string(), sql);
            changes = n == 0 ? raw.sqlite3_changes(db) : 0;
            return n == 0 ? (null, null) : (cols, rows);
        }
    }

    static SqlError Translate(string msg, string sql)
    {
        if (msg.StartsWith("no such table: ")) return new SqlError($"Invalid object name '{msg[15..]}'.", 208);
        if (msg.StartsWith("no such column: ")) return new SqlError($"Invalid column name '{msg[16..]}'.", 207);
        if (msg.StartsWith("UNIQUE constraint failed") || msg.StartsWith("PRIMARY KEY"))
            return new SqlError($"Violation of PRIMARY KEY constraint. Cannot insert duplicate key. ({msg})", 2627, 14);
        // Unlike SQL Server, the message does not name the object; its name appears only in the
        // SQLite text in parentheses.
        if (msg.Contains("already exists")) return new SqlError($"There is already an object named in the database. ({msg})", 2714);
        if (msg.StartsWith("Conversion failed") || msg.StartsWith("Error converting")) return new SqlError(msg, 245);
        // Any other SQLite error gets SQL Server's syntax-error number 102, with the SQLite text
        // and the translated SQL as its message.
        return new SqlError($"{msg} (in: {sql})", 102, 15);
    }

    void Select(List<Tok> t, Scope sc)
    {
        // SELECT @v = expr, ... : assignment, no result set
        if (t.Count > 2 && t[1].Kind == K.Var && t[2].Is("="))
        {
            var q = new List<Tok>(); var names = new List<string>();
            int d = 0; bool atItem = true;
            int i = 1;
            for (; i < t.Count; i++)
            {
                if (d == 0 && (t[i].Is("FROM") || t[i].Is("WHERE") || t[i].Is("ORDER") || t[i].Is("GROUP"))) break;
                if (atItem && t[i].Kind == K.Var && t[i + 1].Is("=")) { names.Add(t[i].Text); i++; atItem = false; continue; }
                if (t[i].Is("(")) d++; else if (t[i].Is(")")) d--;
                if (d == 0 && t[i].Is(",")) atItem = true;
                q.Add(t[i]);
            }
            q.Insert(0, new Tok(K.Word, "SELECT"));
            q.AddRange(t.Skip(i));
            var (_, rows) = Query(q, sc);
            rowCount = rows.Count;
            if (rows.Count > 0) for (int k = 0; k < names.Count; k++) Assign(sc, names[k], rows[^1][k]);
            return;
        }
        // SELECT ... INTO name FROM ... : creates the table
        int into = -1, dd = 0;
        for (int i = 1; i < t.Count; i++)
        {
            if (t[i].Is("(")) dd++; else if (t[i].Is(")")) dd--;
            else if (dd == 0 && t[i].Is("INTO")) { into = i; break; }
            else if (dd == 0 && t[i].Is("FROM")) break;
        }
        if (into > 0)
        {
            var name = t[into + 1];
            var u = new List<Tok> { new(K.Word, "CREATE") };
            if (name.Text.StartsWith("#") && !name.Text.StartsWith("##")) u.Add(new Tok(K.Word, "TEMP"));
            u.AddRange(new[] { new Tok(K.Word, "TABLE"), name, new(K.Word, "AS") });
            u.AddRange(t.Take(into)); u.AddRange(t.Skip(into + 2));
            Query(u, sc);
            long n = Convert.ToInt64(Scalar(new List<Tok> { new(K.Word, "SELECT"), new(K.Word, "COUNT"), new(K.Op, "("), new(K.Op, "*"), new(K.Op, ")"), new(K.Word, "FROM"), name }, sc));
            rowCount = n;
            if (!NoCount) Out?.Done(0xC1, n);
            return;
        }
        int fx = ForXml.Find(t);
        var (cols, rs) = Query(fx < 0 ? t : t.GetRange(0, fx), sc);
        if (fx >= 0) (cols, rs) = ForXml.Auto(t, cols, rs);
        rowCount = rs?.Count ?? 0;
        if (cols != null) { Types.Resolve(cols, rs); Out?.Result(cols, rs); }
        Out?.Done(0xC1, NoCount ? null : rowCount);
    }

    void Dml(List<Tok> t, Scope sc, bool quiet)
    {
        Run(TSql.ToSqlite(Prepare(t)), sc, out int n);
        string w0 = t[0].Text.ToUpperInvariant();
        bool counts = w0 is "INSERT" or "UPDATE" or "DELETE";
        rowCount = counts ? n : 0;
        if (quiet || !counts) { Out?.Done(0, null); return; }
        Out?.Done((ushort)(w0 == "INSERT" ? 0xC3 : w0 == "DELETE" ? 0xC4 : 0xC5), NoCount ? null : n);
    }

    // UPDATE table SET ... OUTPUT deleted.c | inserted.c, ... WHERE ...: the rows' values before
    // and after the update, read around it inside one transaction.
    void UpdateOutput(List<Tok> t, Scope sc)
    {
        int s = t.FindIndex(k => k.Is("SET")), o = t.FindIndex(k => k.Is("OUTPUT"));
        int w = t.FindIndex(o, k => k.Is("WHERE")); if (w < 0) w = t.Count;
        var deleted = new List<bool>();
        var sel = new List<Tok> { new(K.Word, "SELECT"), new(K.Word, "rowid") };
        for (int i = o + 1, st = i, d = 0; i <= w; i++)
        {
            if (i < w && t[i].Is("(")) d++; else if (i < w && t[i].Is(")")) d--;
            else if (i == w || d == 0 && t[i].Is(","))
            {
                var e = t.GetRange(st, i - st); st = i + 1;
                deleted.Add(e[0].Is("deleted"));
                if ((e[0].Is("deleted") || e[0].Is("inserted")) && e.Count > 2 && e[1].Is(".")) e.RemoveRange(0, 2);
                sel.Add(new Tok(K.Op, ",")); sel.AddRange(e);
            }
        }
        sel.Add(new Tok(K.Word, "FROM")); sel.AddRange(t.GetRange(1, s - 1));
        bool own = TranCount == 0;
        if (own) Exec("BEGIN IMMEDIATE");
        try
        {
            var (cols, before) = Query(sel.Concat(t.Skip(w)).ToList(), sc);
            Run(TSql.ToSqlite(Prepare(t.Take(o).Concat(t.Skip(w)).ToList())), sc, out int n);
            var byId = new Dictionary<object, object[]>();
            if (before.Count > 0)
            {
                var ids = new List<Tok> { new(K.Word, "WHERE"), new(K.Word, "rowid"), new(K.Word, "IN"), new(K.Op, "(") };
                foreach (var r in before) { if (ids.Count > 4) ids.Add(new Tok(K.Op, ",")); ids.Add(new Tok(K.Num, Convert.ToString(r[0], CultureInfo.InvariantCulture))); }
                ids.Add(new Tok(K.Op, ")"));
                foreach (var r in Query(sel.Concat(ids).ToList(), sc).rows) byId[r[0]] = r;
            }
            var rows = before.Select(b => deleted.Select((del, k) => (del ? b : byId[b[0]])[k + 1]).ToArray()).ToList();
            if (own) { own = false; Exec("COMMIT"); }
            cols.RemoveAt(0);
            rowCount = n;
            Types.Resolve(cols, rows); Out?.Result(cols, rows);
            Out?.Done(0xC5, NoCount ? null : n);
        }
        finally { if (own) Exec("ROLLBACK"); }
    }

    // CREATE TABLE: T-SQL types are kept as declared (the stand-in maps them back to the wire);
    // text columns compare like SQL Server's default collation, dates by their value.
    void CreateTable(List<Tok> t, Scope sc)
    {
        var u = new List<Tok>();
        var dates = new List<string>();
        bool temp = false, identity = false;
        t = new List<Tok>(t);
        int dbo = t.FindIndex(k => k.Text.Equals("dbo", StringComparison.OrdinalIgnoreCase));
        if (dbo > 0 && dbo + 1 < t.Count && t[dbo + 1].Is(".")) t.RemoveRange(dbo, 2);
        int open = t.FindIndex(k => k.Is("("));
        for (int i = 0; i < open; i++) { if (t[i].Text.StartsWith("#") && !t[i].Text.StartsWith("##")) temp = true; u.Add(t[i]); }
        if (temp) u.Insert(1, new Tok(K.Word, "TEMP"));
        u.Add(t[open]);
        int d = 0, st = open + 1;
        for (int i = open + 1; i < t.Count; i++)
        {
            if (t[i].Is("(")) d++;
            else if (t[i].Is(")") && d > 0) d--;
            else if (d == 0 && (t[i].Is(",") || t[i].Is(")")))
            {
                var col = t.GetRange(st, i - st);
                if (col.Count > 1 && DateTypes.Contains(col[1].Text)) dates.Add(col[0].Text);
                bool pk = col.Count > 0 && (col[0].Is("PRIMARY") || col.Count > 2 && col[0].Is("CONSTRAINT") && col[2].Is("PRIMARY"));
                if (!(pk && identity)) { u.AddRange(ColumnDef(col)); u.Add(t[i]); }
                else if (t[i].Is(")")) { u.RemoveAt(u.Count - 1); u.Add(t[i]); }
                identity |= col.Any(x => x.Is("IDENTITY"));
                st = i + 1;
                if (t[i].Is(")")) break;
            }
        }
        Dml(u, sc, true);
        // datetime values are stored in one text form, whatever form a statement wrote them in
        string table = t[open - 1].Text, schema = open >= 5 && t[open - 2].Is(".") ? $"\"{t[open - 3].Text}\"." : "";
        foreach (var c in dates)
            foreach (var (ev, tag) in new[] { ("INSERT", "i"), ($"UPDATE OF \"{c}\"", "u") })
                Exec($"CREATE {(temp ? "TEMP " : "")}TRIGGER {schema}\"__d_{table}_{c}_{tag}\" AFTER {ev} ON \"{table}\" FOR EACH ROW " +
                     $"WHEN tsql_datenorm(NEW.\"{c}\") IS NOT NEW.\"{c}\" BEGIN UPDATE \"{table}\" SET \"{c}\" = tsql_datenorm(NEW.\"{c}\") WHERE rowid = NEW.rowid; END");
    }

    static readonly HashSet<string> TextTypes = new(StringComparer.OrdinalIgnoreCase) { "char", "varchar", "nchar", "nvarchar", "text", "ntext", "sysname" };
    static readonly HashSet<string> DateTypes = new(StringComparer.OrdinalIgnoreCase) { "datetime", "smalldatetime", "date", "datetime2", "time" };

    static List<Tok> ColumnDef(List<Tok> c)
    {
        if (c.Count < 2 || c[0].Is("CONSTRAINT") || c[0].Is("PRIMARY") || c[0].Is("UNIQUE") || c[0].Is("FOREIGN") || c[0].Is("CHECK"))
        {
            // table constraint: no CLUSTERED, and nothing from WITH (...) / ON [PRIMARY] on
            var k = new List<Tok>(); int d = 0;
            foreach (var x in c)
            {
                if (d == 0 && k.Count > 0 && (x.Is("WITH") || x.Is("ON")) && k.Any(y => y.Is(")"))) break;
                if (x.Is("(")) d++; else if (x.Is(")")) d--;
                if (!x.Is("CLUSTERED") && !x.Is("NONCLUSTERED") && !x.Is("ASC")) k.Add(x);
            }
            return k;
        }
        var r = new List<Tok> { c[0] };
        int i = 1;
        string type = c[1].Text;
        int typeEnd = 2;
        if (c.Count > 2 && c[2].Is("(")) { typeEnd = c.FindIndex(2, x => x.Is(")")) + 1; }
        string full = string.Concat(c.GetRange(1, typeEnd - 1).Select(x => x.Text));
        i = typeEnd;
        bool identity = c.Skip(i).Any(x => x.Is("IDENTITY"));
        // IDENTITY's seed and increment are skipped: the column becomes SQLite's INTEGER PRIMARY
        // KEY AUTOINCREMENT, which counts from 1 by 1, and a primary-key constraint declared after
        // it is dropped from the table.
        if (identity) { r.AddRange(new[] { new Tok(K.Word, "INTEGER"), new(K.Word, "PRIMARY"), new(K.Word, "KEY"), new(K.Word, "AUTOINCREMENT") }); }
        else if (DateTypes.Contains(type)) { r.Add(new Tok(K.Word, full + " text")); r.Add(new Tok(K.Word, "COLLATE")); r.Add(new Tok(K.Word, "TSQLDATE")); }
        // exact numerics keep REAL affinity, so that a whole value stays a decimal and / does not truncate
        else if (type.ToLowerInvariant() is "decimal" or "numeric" or "money" or "smallmoney") r.Add(new Tok(K.Word, full.Insert(type.Length, " real")));
        else
        {
            r.Add(new Tok(full.EndsWith("(max)", StringComparison.OrdinalIgnoreCase) ? K.QIdent : K.Word, full));   // SQLite takes (max) only quoted
            if (TextTypes.Contains(type)) { r.Add(new Tok(K.Word, "COLLATE")); r.Add(new Tok(K.Word, "TSQL")); }
        }
        for (; i < c.Count; i++)
        {
            var x = c[i];
            if (x.Is("IDENTITY")) { if (i + 1 < c.Count && c[i + 1].Is("(")) i = c.FindIndex(i, y => y.Is(")")); continue; }
            if (identity && (x.Is("PRIMARY") || x.Is("KEY"))) continue;
            if (x.Is("CLUSTERED") || x.Is("NONCLUSTERED")) continue;
            if (x.Is("DEFAULT") && i + 1 < c.Count && c[i + 1].Kind == K.Word && c[i + 1].Text.Equals("getdate", StringComparison.OrdinalIgnoreCase))
            { r.Add(x); r.Add(new Tok(K.Op, "(")); r.Add(new Tok(K.Word, "tsql_getdate")); r.Add(new Tok(K.Op, "(")); r.Add(new Tok(K.Op, ")")); r.Add(new Tok(K.Op, ")")); i += 3; continue; }
            r.Add(x);
        }
        return r;
    }
}
