// Database stand-in (not the real server): T-SQL tokens, and the rewriting of one statement's
// tokens into the SQLite form that runs the same query. Only the forms that the suite sends.
using System.Collections.Concurrent;
using System.Text;

namespace SqlServer;

enum K { Word, Var, Str, Num, QIdent, Op }

sealed class Tok
{
    public K Kind; public string Text;
    public Tok(K k, string t) { Kind = k; Text = t; }
    public bool Is(string w) => (Kind == K.Word || Kind == K.Op) && string.Equals(Text, w, StringComparison.OrdinalIgnoreCase);
    public override string ToString() => Kind switch
    {
        K.Str => "'" + Text.Replace("'", "''") + "'",
        K.QIdent => "\"" + Text.Replace("\"", "\"\"") + "\"",
        _ => Text
    };
}

static class TSql
{
    public static List<Tok> Tokenize(string s)
    {
        var list = new List<Tok>();
        int i = 0, n = s.Length;
        while (i < n)
        {
            char c = s[i];
            if (char.IsWhiteSpace(c)) { i++; continue; }
            if (c == '-' && i + 1 < n && s[i + 1] == '-') { while (i < n && s[i] != '\n') i++; continue; }
            // An unclosed block comment swallows the rest of the text without an error, whereas
            // SQL Server reports a missing end comment mark.
            if (c == '/' && i + 1 < n && s[i + 1] == '*')
            {
                int depth = 0;
                do
                {
                    if (i + 1 < n && s[i] == '/' && s[i + 1] == '*') { depth++; i += 2; }
                    else if (i + 1 < n && s[i] == '*' && s[i + 1] == '/') { depth--; i += 2; }
                    else i++;
                } while (i < n && depth > 0);
                continue;
            }
            // The N prefix is dropped, so both forms give the same string, unlike SQL Server,
            // where a literal without N is converted to the collation's code page and can lose
            // characters it lacks.
            if (c == '\'' || ((c == 'N' || c == 'n') && i + 1 < n && s[i + 1] == '\''))
            {
                if (c != '\'') i++;
                var sb = new StringBuilder(); i++;
                while (i < n)
                {
                    // An unclosed string runs to the end of the text and still yields a token,
                    // whereas SQL Server rejects it with an unclosed quotation mark error.
                    if (s[i] == '\'') { if (i + 1 < n && s[i + 1] == '\'') { sb.Append('\''); i += 2; continue; } i++; break; }
                    sb.Append(s[i++]);
                }
                list.Add(new Tok(K.Str, sb.ToString())); continue;
            }
            if (c == '[' || c == '"')
            {
                char close = c == '[' ? ']' : '"'; var sb = new StringBuilder(); i++;
                while (i < n)
                {
                    if (s[i] == close) { if (i + 1 < n && s[i + 1] == close) { sb.Append(close); i += 2; continue; } i++; break; }
                    sb.Append(s[i++]);
                }
                list.Add(new Tok(K.QIdent, sb.ToString())); continue;
            }
            if (c == '0' && i + 1 < n && (s[i + 1] == 'x' || s[i + 1] == 'X'))
            {
                // 0x1A2B binary literal -> X'1A2B'
                int st = i += 2;
                while (i < n && Uri.IsHexDigit(s[i])) i++;
                string hex = s[st..i];
                list.Add(new Tok(K.Word, "X'" + (hex.Length % 2 == 1 ? "0" : "") + hex + "'")); continue;
            }
            if (char.IsDigit(c) || (c == '.' && i + 1 < n && char.IsDigit(s[i + 1])))
            {
                int st = i;
                while (i < n && (char.IsDigit(s[i]) || s[i] == '.')) i++;
                if (i < n && (s[i] == 'e' || s[i] == 'E') && i + 1 < n && (char.IsDigit(s[i + 1]) || s[i + 1] == '-' || s[i + 1] == '+'))
                { i += 2; while (i < n && char.IsDigit(s[i])) i++; }
                list.Add(new Tok(K.Num, s[st..i])); continue;
            }
            if (char.IsLetter(c) || c == '_' || c == '@' || c == '#' || c == '$')
            {
                int st = i; i++;
                while (i < n && (char.IsLetterOrDigit(s[i]) || s[i] == '_' || s[i] == '@' || s[i] == '#' || s[i] == '$')) i++;
                string w = s[st..i];
                list.Add(new Tok(c == '@' && !w.StartsWith("@@") ? K.Var : K.Word, w)); continue;
            }
            string two = i + 1 < n ? s.Substring(i, 2) : "";
            if (two is "<=" or ">=" or "<>" or "!=" or "!<" or "!>" or "||" or "+=" or "-=" or "*=" or "=*" or "/=")
            { list.Add(new Tok(K.Op, two)); i += 2; continue; }
            list.Add(new Tok(K.Op, c.ToString())); i++;
        }
        return list;
    }

    // Names of the scalar user functions (CREATE FUNCTION), called as schema.name(...).
    public static readonly ConcurrentDictionary<string, bool> UserFunctions = new(StringComparer.OrdinalIgnoreCase);

    public static string Join(IEnumerable<Tok> toks) => string.Join(" ", toks.Select(t => t.ToString()));

    // Names that stand for functions SQLite lacks or spells otherwise (registered in Functions.cs).
    static readonly Dictionary<string, string> FuncNames = new(StringComparer.OrdinalIgnoreCase)
    {
        ["ISNULL"] = "ifnull", ["SUBSTRING"] = "substr", ["LEN"] = "tsql_len", ["LEFT"] = "tsql_left",
        ["RIGHT"] = "tsql_right", ["GETDATE"] = "tsql_getdate", ["YEAR"] = "tsql_year", ["MONTH"] = "tsql_month",
        ["DAY"] = "tsql_day", ["CHARINDEX"] = "tsql_charindex", ["REPLICATE"] = "tsql_replicate",
        ["SPACE"] = "tsql_space", ["ISNUMERIC"] = "tsql_isnumeric", ["ISDATE"] = "tsql_isdate", ["STR"] = "tsql_str",
        ["CHAR"] = "char", ["SIGN"] = "sign", ["SQRT"] = "sqrt", ["CEILING"] = "tsql_ceiling", ["FLOOR"] = "tsql_floor",
        ["SCOPE_IDENTITY"] = "last_insert_rowid", ["DATEPART"] = "tsql_datepart", ["DATEADD"] = "tsql_dateadd",
        ["DATEDIFF"] = "tsql_datediff", ["ROUND"] = "tsql_round", ["POWER"] = "pow"
    };
    static readonly HashSet<string> DateParts = new(StringComparer.OrdinalIgnoreCase)
    { "year", "yy", "yyyy", "quarter", "qq", "month", "mm", "m", "dayofyear", "dy", "day", "dd", "d", "week", "wk", "weekday", "dw", "hour", "hh", "minute", "mi", "n", "second", "ss", "s", "millisecond", "ms" };

    // Rewrites one T-SQL statement's tokens into SQLite text.
    public static string ToSqlite(List<Tok> src)
    {
        var t = new List<Tok>(src);
        // ODBC escapes: { fn YEAR(x) } -> YEAR(x)
        for (int i = t.Count - 1; i >= 0; i--)
            if (t[i].Is("}") || t[i].Is("{")) t.RemoveAt(i);
            else if (t[i].Is("fn") && i > 0 && t[i - 1].Is("{")) t.RemoveRange(--i, 2);
        Names(t);
        OuterAggregates(t);
        if (t.Any(x => x.Is("*=") || x.Is("=*"))) LegacyJoins(t);
        Functions(t);
        Top(t);
        OrderByAliases(t);
        AliasAssign(t);
        Plus(t, 0, t.Count);
        Collate(t);
        return Join(t);
    }

    // SELECT alias = expr, ... -> SELECT expr AS alias, ... (T-SQL's alias assignment in a select list).
    static void AliasAssign(List<Tok> t)
    {
        string[] stops = { "FROM", "INTO", "WHERE", "GROUP", "HAVING", "ORDER", "UNION", "EXCEPT", "INTERSECT", "LIMIT" };
        for (int i = 0; i < t.Count; i++)
        {
            if (!t[i].Is("SELECT")) continue;
            for (int j = i + 1, item = i + 1, depth = 0; j <= t.Count; j++)
            {
                bool end = j == t.Count || (depth == 0 && (t[j].Is(")") || stops.Any(w => t[j].Is(w))));
                if (!end && t[j].Is("(")) depth++;
                else if (!end && t[j].Is(")")) depth--;
                if (!end && !(depth == 0 && t[j].Is(","))) continue;
                if (j - item > 2 && t[item].Kind == K.Word && t[item + 1].Is("="))
                {
                    var alias = t[item];
                    t.InsertRange(j, new[] { new Tok(K.Word, "AS"), alias });
                    t.RemoveRange(item, 2);
                }
                if (end) break;
                item = j + 1;
            }
        }
    }

    // An aggregate in a subquery's WHERE or ON (T-SQL: it counts over the outer query's group) is
    // SQLite's outer aggregate only as a subquery's result: max(x) -> (SELECT max(x)).
    static void OuterAggregates(List<Tok> t)
    {
        var clause = new Stack<string>(); string cur = "";
        for (int i = 0; i < t.Count; i++)
        {
            if (t[i].Is("(")) { clause.Push(cur); continue; }
            if (t[i].Is(")")) { if (clause.Count > 0) cur = clause.Pop(); continue; }
            if (t[i].Is("SELECT") || t[i].Is("FROM") || t[i].Is("WHERE") || t[i].Is("ON") || t[i].Is("GROUP") || t[i].Is("HAVING") || t[i].Is("ORDER")) cur = t[i].Text.ToUpperInvariant();
            else if (cur is "WHERE" or "ON" && t[i].Kind == K.Word && i + 1 < t.Count && t[i + 1].Is("(") && !t[i - 1].Is(".") &&
                     (t[i].Is("MAX") || t[i].Is("MIN") || t[i].Is("SUM") || t[i].Is("COUNT") || t[i].Is("AVG")))
            {
                int c = Close(t, i + 1);
                t.Insert(c + 1, new Tok(K.Op, ")"));
                t.InsertRange(i, new[] { new Tok(K.Op, "("), new(K.Word, "SELECT") });
                i--;
            }
        }
    }

    // A comparison of two expressions (no column on either side, whose collation would serve) compares
    // as SQL Server's default collation does: left(x, 2) = 'RW' -> ... = 'RW' COLLATE TSQL.
    static void Collate(List<Tok> t)
    {
        static bool Nulls(Tok x) => x.Is("ifnull") || x.Is("coalesce");
        bool Column(int i, int next) => IsName(t[i]) && !NotOperand.Contains(t[i].Text) && !t[i].Is("NULL") && !(next < t.Count && t[next].Is("("));
        for (int i = 1; i + 1 < t.Count; i++)
        {
            if (!(t[i].Is("=") || t[i].Is("<>") || t[i].Is("!=") || t[i].Is("<") || t[i].Is(">") || t[i].Is("<=") || t[i].Is(">="))) continue;
            if (Column(i - 1, i) || Column(i + 1, i + 2)) continue;
            int e = Term(t, i + 1, t.Count);
            if (e < 0 || e < t.Count && t[e].Is("COLLATE")) continue;
            // through ISNULL/COALESCE a date still compares as a date
            int o = i - 1, d = 0;
            if (t[o].Is(")")) while (o > 0 && !(t[o].Is("(") && --d == 0)) { if (t[o].Is(")")) d++; o--; }
            bool nulls = o < i - 1 && o > 0 && Nulls(t[o - 1]) || Nulls(t[i + 1]);
            t.InsertRange(e, new[] { new Tok(K.Word, "COLLATE"), new(K.Word, nulls ? "TSQLDATE" : "TSQL") });
        }
    }

    // ORDER BY 'alias' names the result column of that alias, as in T-SQL.
    static void OrderByAliases(List<Tok> t)
    {
        for (int i = 1; i < t.Count; i++)
            if (t[i].Is("BY") && t[i - 1].Is("ORDER"))
                for (int j = i + 1, depth = 0; j < t.Count && depth >= 0; j++)
                {
                    if (t[j].Is("(")) depth++;
                    else if (t[j].Is(")")) depth--;
                    else if (depth == 0 && t[j].Kind == K.Str && (t[j - 1].Is("BY") || t[j - 1].Is(","))
                             && (j + 1 == t.Count || t[j + 1].Is(",") || t[j + 1].Is("ASC") || t[j + 1].Is("DESC")))
                        t[j] = new Tok(K.QIdent, t[j].Text);
                }
    }

    static bool IsName(Tok x) => x.Kind == K.Word || x.Kind == K.QIdent;

    // dbo. / db..x / db.dbo.x, [brackets], #temp, WITH (NOLOCK), @@IDENTITY, DELETE x / INSERT x.
    static void Names(List<Tok> t)
    {
        for (int i = 0; i < t.Count; i++)
        {
            // The database part is dropped, so db..x and other..x both name x in the one data
            // file; SQL Server resolves each name in the database it gives.
            var x = t[i];
            // db.dbo.name and db..name: keep the last part; schema.name stays (schemas are attached files)
            if (IsName(x) && i + 2 < t.Count && t[i + 1].Is(".") && t[i + 2].Is("."))
            { t.RemoveRange(i, 3); i--; continue; }
            if (IsName(x) && i + 4 < t.Count && t[i + 1].Is(".") && IsName(t[i + 2]) && t[i + 3].Is(".") && IsName(t[i + 4]) &&
                (i == 0 || !t[i - 1].Is(".")))
            { t.RemoveRange(i, 2); i--; continue; }
            if (x.Text.Equals("dbo", StringComparison.OrdinalIgnoreCase) && IsName(x) && i + 1 < t.Count && t[i + 1].Is(".") && (i == 0 || !t[i - 1].Is(".")))
            { t.RemoveRange(i, 2); i--; continue; }
            if (x.Kind == K.Word && x.Text.StartsWith("#")) { t[i] = new Tok(K.QIdent, x.Text); continue; }
            if (IsName(x) && !NotOperand.Contains(x.Text) && i + 3 < t.Count && t[i + 1].Is(".") && t[i + 3].Is("(") && UserFunctions.ContainsKey(t[i + 2].Text))
            { t.RemoveRange(i, 2); i--; continue; }
            // @@IDENTITY, like SCOPE_IDENTITY in FuncNames, becomes last_insert_rowid(), which
            // gives the rowid of the last insert into any rowid table; SQL Server's @@IDENTITY is
            // NULL when no identity column was filled and, unlike SCOPE_IDENTITY, also reports
            // inserts made by triggers.
            if (x.Is("@@IDENTITY")) { t[i] = new Tok(K.Word, "last_insert_rowid"); t.Insert(i + 1, new Tok(K.Op, "(")); t.Insert(i + 2, new Tok(K.Op, ")")); continue; }
            // The NOLOCK hint is simply dropped here, while in SQL Server it makes the read take
            // no shared locks and lets it see uncommitted rows.
            if (x.Is("WITH") && i + 3 < t.Count && t[i + 1].Is("(") && t[i + 2].Is("NOLOCK") && t[i + 3].Is(")"))
            { t.RemoveRange(i, 4); i--; continue; }
            if (x.Is("(") && i + 2 < t.Count && t[i + 1].Is("NOLOCK") && t[i + 2].Is(")"))
            { t.RemoveRange(i, 3); i--; continue; }
        }
        if (t.Count > 1 && t[0].Is("DELETE") && !t[1].Is("FROM")) t.Insert(1, new Tok(K.Word, "FROM"));
        if (t.Count > 1 && t[0].Is("INSERT") && !t[1].Is("INTO")) t.Insert(1, new Tok(K.Word, "INTO"));
    }

    // FROM a, b WHERE a.x *= b.y AND b.z = 'k' -> FROM a LEFT JOIN b ON a.x = b.y AND b.z = 'k'
    // (=* keeps the right side). Conditions on the optional table alone go into its ON clause.
    static void LegacyJoins(List<Tok> t)
    {
        int d = 0, from = -1, where = -1, end = t.Count;
        for (int i = 0; i < t.Count; i++)
        {
            if (t[i].Is("(")) d++; else if (t[i].Is(")")) d--;
            else if (d == 0 && from < 0 && t[i].Is("FROM")) from = i;
            else if (d == 0 && from >= 0 && where < 0 && t[i].Is("WHERE")) where = i;
            else if (d == 0 && where >= 0 && (t[i].Is("ORDER") || t[i].Is("GROUP") || t[i].Is("HAVING") || t[i].Is("UNION"))) { end = i; break; }
        }
        if (from < 0 || where < 0) return;
        var items = Split(t, from + 1, where, ",");
        var conds = Split(t, where + 1, end, "AND");
        string Alias(List<Tok> item) => item.Last(x => IsName(x)).Text.ToLowerInvariant();
        HashSet<string> Refs(List<Tok> c)
        {
            var r = new HashSet<string>();
            for (int i = 0; i + 1 < c.Count; i++) if (IsName(c[i]) && c[i + 1].Is(".") && (i == 0 || !c[i - 1].Is("."))) r.Add(c[i].Text.ToLowerInvariant());
            return r;
        }
        var inner = new Dictionary<string, List<List<Tok>>>();
        foreach (var c in conds)
        {
            int op = c.FindIndex(x => x.Is("*=") || x.Is("=*"));
            if (op < 0) continue;
            var side = c[op].Is("*=") ? c.GetRange(op + 1, c.Count - op - 1) : c.GetRange(0, op);
            foreach (var a in Refs(side)) if (!inner.ContainsKey(a)) inner[a] = new List<List<Tok>>();
            c[op] = new Tok(K.Op, "=");
        }
        var rest = new List<List<Tok>>();
        foreach (var c in conds)
        {
            var refs = Refs(c);
            var mine = refs.Where(inner.ContainsKey).ToList();
            if (mine.Count == 1 && refs.All(r => r == mine[0] || !inner.ContainsKey(r)) && (refs.Count == 1 || c.Any(x => x.Is("="))))
                inner[mine[0]].Add(c);
            else rest.Add(c);
        }
        var u = new List<Tok>();
        bool first = true;
        foreach (var it in items.Where(i => !inner.ContainsKey(Alias(i)))) { if (!first) u.Add(new Tok(K.Op, ",")); u.AddRange(it); first = false; }
        foreach (var it in items.Where(i => inner.ContainsKey(Alias(i))))
        {
            u.Add(new Tok(K.Word, "LEFT")); u.Add(new Tok(K.Word, "JOIN")); u.AddRange(it); u.Add(new Tok(K.Word, "ON"));
            var on = inner[Alias(it)];
            for (int k = 0; k < on.Count; k++) { if (k > 0) u.Add(new Tok(K.Word, "AND")); u.AddRange(on[k]); }
            if (on.Count == 0) u.Add(new Tok(K.Num, "1"));
        }
        if (rest.Count > 0)
        {
            u.Add(new Tok(K.Word, "WHERE"));
            for (int k = 0; k < rest.Count; k++) { if (k > 0) u.Add(new Tok(K.Word, "AND")); u.AddRange(rest[k]); }
        }
        t.RemoveRange(from + 1, end - from - 1);
        t.InsertRange(from + 1, u);
    }

    // Splits t[start..end) at depth-0 separators (',' or AND outside BETWEEN).
    static List<List<Tok>> Split(List<Tok> t, int start, int end, string sep)
    {
        var r = new List<List<Tok>>(); int d = 0, st = start; bool between = false;
        for (int i = start; i < end; i++)
        {
            if (t[i].Is("(")) d++; else if (t[i].Is(")")) d--;
            else if (d == 0 && t[i].Is("BETWEEN")) between = true;
            else if (d == 0 && t[i].Is(sep)) { if (between && sep == "AND") { between = false; continue; } r.Add(t.GetRange(st, i - st)); st = i + 1; }
        }
        r.Add(t.GetRange(st, end - st));
        return r;
    }

    static int Close(List<Tok> t, int open)
    {
        int d = 0;
        for (int i = open; i < t.Count; i++)
        {
            if (t[i].Is("(")) d++;
            else if (t[i].Is(")") && --d == 0) return i;
        }
        return t.Count - 1;
    }

    // Splits the arguments of the call whose '(' is at open: list of (start, end exclusive).
    static List<(int s, int e)> Args(List<Tok> t, int open, int close)
    {
        var r = new List<(int, int)>(); int d = 0, st = open + 1;
        for (int i = open + 1; i < close; i++)
        {
            if (t[i].Is("(")) d++; else if (t[i].Is(")")) d--;
            else if (d == 0 && t[i].Is(",")) { r.Add((st, i)); st = i + 1; }
        }
        if (close > open + 1) r.Add((st, close));
        return r;
    }

    static void Functions(List<Tok> t)
    {
        for (int i = t.Count - 1; i >= 0; i--)
        {
            var x = t[i];
            if (x.Kind != K.Word || i + 1 >= t.Count || !t[i + 1].Is("(")) continue;
            if (i > 0 && t[i - 1].Is(".")) continue;
            int close = Close(t, i + 1);
            // The column argument is discarded and the call is rebuilt on rowid, so the result
            // depends only on the row; SQL Server's TEXTPTR returns a pointer to that column's
            // text data.
            if (x.Is("TEXTPTR"))
            {
                t.RemoveRange(i, close - i + 1);
                t.InsertRange(i, new[] { new Tok(K.Word, "tsql_textptr"), new(K.Op, "("), new(K.Word, "rowid"), new(K.Op, ")") });
            }
            else if (x.Is("CONVERT"))
            {
                // CONVERT(type, expr [, style]) -> tsql_convert('type', expr, style)
                var a = Args(t, i + 1, close);
                string type = Join(t.GetRange(a[0].s, a[0].e - a[0].s)).Replace(" ", "");
                var repl = new List<Tok> { new(K.Word, "tsql_convert"), new(K.Op, "("), new(K.Str, type), new(K.Op, ",") };
                repl.AddRange(t.GetRange(a[1].s, a[1].e - a[1].s));
                repl.Add(new Tok(K.Op, ","));
                if (a.Count > 2) repl.AddRange(t.GetRange(a[2].s, a[2].e - a[2].s)); else repl.Add(new Tok(K.Word, "NULL"));
                repl.Add(new Tok(K.Op, ")"));
                t.RemoveRange(i, close - i + 1); t.InsertRange(i, repl);
            }
            else if (x.Is("CAST"))
            {
                // CAST(expr AS type) -> tsql_convert('type', expr, NULL)
                int asAt = -1, d = 0;
                for (int j = i + 2; j < close; j++)
                {
                    if (t[j].Is("(")) d++; else if (t[j].Is(")")) d--;
                    else if (d == 0 && t[j].Is("AS")) asAt = j;
                }
                if (asAt < 0) continue;
                string type = Join(t.GetRange(asAt + 1, close - asAt - 1)).Replace(" ", "");
                var repl = new List<Tok> { new(K.Word, "tsql_convert"), new(K.Op, "("), new(K.Str, type), new(K.Op, ",") };
                repl.AddRange(t.GetRange(i + 2, asAt - i - 2));
                repl.Add(new Tok(K.Op, ",")); repl.Add(new Tok(K.Word, "NULL")); repl.Add(new Tok(K.Op, ")"));
                t.RemoveRange(i, close - i + 1); t.InsertRange(i, repl);
            }
            else if (FuncNames.TryGetValue(x.Text, out var nm))
            {
                if ((x.Is("DATEADD") || x.Is("DATEDIFF") || x.Is("DATEPART")) && DateParts.Contains(t[i + 2].Text))
                    t[i + 2] = new Tok(K.Str, t[i + 2].Text);
                t[i] = new Tok(K.Word, nm);
            }
        }
    }

    // SELECT [DISTINCT] TOP n ... -> SELECT ... LIMIT n, at the same parenthesis level.
    static void Top(List<Tok> t)
    {
        // Only TOP after SELECT, DISTINCT or ALL is rewritten; TOP n PERCENT, WITH TIES and TOP in
        // UPDATE, DELETE or INSERT are not handled, whereas SQL Server accepts all of them.
        for (int i = 0; i < t.Count; i++)
        {
            if (!t[i].Is("TOP") || i == 0) continue;
            if (!(t[i - 1].Is("SELECT") || t[i - 1].Is("DISTINCT") || t[i - 1].Is("ALL"))) continue;
            int cnt; List<Tok> n;
            if (t[i + 1].Is("(")) { int c = Close(t, i + 1); n = t.GetRange(i + 2, c - i - 2); cnt = c - i + 1; }
            else { n = new List<Tok> { t[i + 1] }; cnt = 2; }
            t.RemoveRange(i, cnt);
            int d = 0, end = t.Count;
            for (int j = i; j < t.Count; j++)
            {
                if (t[j].Is("(")) d++;
                else if (t[j].Is(")")) { if (d == 0) { end = j; break; } d--; }
                else if (d == 0 && (t[j].Is("UNION") || t[j].Is("EXCEPT") || t[j].Is("INTERSECT"))) { end = j; break; }
            }
            var lim = new List<Tok> { new(K.Word, "LIMIT") }; lim.AddRange(n);
            t.InsertRange(end, lim);
        }
    }

    static readonly HashSet<string> NotOperand = new(StringComparer.OrdinalIgnoreCase)
    {
        "SELECT", "FROM", "WHERE", "AND", "OR", "NOT", "AS", "ON", "SET", "WHEN", "THEN", "ELSE", "END", "IS", "IN",
        "LIKE", "BETWEEN", "ORDER", "GROUP", "BY", "HAVING", "UNION", "ALL", "DISTINCT", "VALUES", "INTO", "JOIN",
        "LEFT", "RIGHT", "INNER", "OUTER", "CROSS", "ASC", "DESC", "LIMIT", "EXISTS", "CASE", "UPDATE", "DELETE", "INSERT", "ESCAPE"
    };

    // Parses one term (primary { * / % primary }) from i; returns its end (exclusive) or -1.
    static int Term(List<Tok> t, int i, int end)
    {
        int p = Primary(t, i, end);
        while (p > 0 && p < end && (t[p].Is("*") || t[p].Is("/") || t[p].Is("%")))
        {
            int q = Primary(t, p + 1, end);
            if (q < 0) break;
            p = q;
        }
        return p;
    }

    static int Primary(List<Tok> t, int i, int end)
    {
        if (i >= end) return -1;
        var x = t[i];
        if (x.Is("-") || x.Is("+") || x.Is("~")) return Primary(t, i + 1, end);
        if (x.Is("(")) return Close(t, i) + 1;
        if (x.Is("CASE"))
        {
            int d = 0;
            for (int j = i; j < end; j++)
            {
                if (t[j].Is("CASE")) d++;
                else if (t[j].Is("END") && --d == 0) return j + 1;
            }
            return -1;
        }
        if (x.Kind is K.Str or K.Num or K.Var) return i + 1;
        if (x.Kind == K.Word && NotOperand.Contains(x.Text)) return -1;
        if (x.Kind is K.Word or K.QIdent)
        {
            int j = i + 1;
            while (j + 1 < end && t[j].Is(".") && (IsName(t[j + 1]) || t[j + 1].Is("*"))) j += 2;
            if (j < end && t[j].Is("(")) j = Close(t, j) + 1;
            return j;
        }
        return -1;
    }

    // a + b -> tsql_add(a, b) so that strings join and numbers add, as in T-SQL.
    static void Plus(List<Tok> t, int start, int end)
    {
        // inner groups first: parentheses and the parts of a CASE
        for (int i = start; i < end; i++)
        {
            if (!t[i].Is("(") && !t[i].Is("CASE")) continue;
            int c = t[i].Is("(") ? Close(t, i) : Primary(t, i, end) - 1;
            if (c < 0) continue;
            int before = t.Count;
            Plus(t, i + 1, c);
            int grow = t.Count - before;
            end += grow; i = c + grow;
        }
        int k = start;
        while (k < end)
        {
            bool canStart = k == start || !(Primary(t, k - 1, k) == k) && !t[k - 1].Is(")");
            if (!canStart || (k > start && (t[k - 1].Is(".")))) { k++; continue; }
            int e = Term(t, k, end);
            if (e < 0) { k++; continue; }
            if (e >= end || !(t[e].Is("+") || t[e].Is("-"))) { k = e; continue; }
            // chain of terms joined by + / -
            // a plain subtraction goes through tsql_sub too, for dates
            var acc = t.GetRange(k, e - k); int p = e;
            while (p < end && (t[p].Is("+") || t[p].Is("-")))
            {
                int q = Term(t, p + 1, end);
                if (q < 0) break;
                var nacc = new List<Tok> { new(K.Word, t[p].Is("+") ? "tsql_add" : "tsql_sub"), new(K.Op, "(") };
                nacc.AddRange(acc); nacc.Add(new Tok(K.Op, ",")); nacc.AddRange(t.GetRange(p + 1, q - p - 1)); nacc.Add(new Tok(K.Op, ")"));
                acc = nacc;
                p = q;
            }
            t.RemoveRange(k, p - k); t.InsertRange(k, acc);
            end += acc.Count - (p - k);
            k += acc.Count;
        }
    }
}
