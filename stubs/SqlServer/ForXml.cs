// Database stand-in (not the real server): SELECT ... FOR XML AUTO, ELEMENTS, as the exporter
// (016 cExportaXml) sends it. One element per row, named after the table's alias, or its name as
// written; a child element per non-NULL column; the columns of a joined table in an element nested
// under its parent row (rows with the same parent values share the parent). One XML text column.
using System.Globalization;
using System.Text;

namespace SqlServer;

static class ForXml
{
    // Where "FOR XML" starts at depth 0, or -1.
    public static int Find(List<Tok> t)
    {
        int d = 0;
        for (int i = 0; i + 1 < t.Count; i++)
        {
            if (t[i].Is("(")) d++; else if (t[i].Is(")")) d--;
            else if (d == 0 && t[i].Is("FOR") && t[i + 1].Is("XML")) return i;
        }
        return -1;
    }

    static readonly HashSet<string> NotAlias = new(StringComparer.OrdinalIgnoreCase)
    { "LEFT", "RIGHT", "INNER", "OUTER", "CROSS", "FULL", "JOIN", "ON", "WHERE", "GROUP", "ORDER", "HAVING", "FOR", "WITH", "UNION" };

    // Table name -> element name: the alias, or the name as written (schema.table).
    static Dictionary<string, string> Elements(List<Tok> t)
    {
        var r = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
        int d = 0; bool inFrom = false, atItem = false;
        for (int i = 0; i < t.Count; i++)
        {
            if (t[i].Is("(")) { d++; continue; }
            if (t[i].Is(")")) { d--; continue; }
            if (d > 0) continue;
            if (t[i].Is("FROM")) { inFrom = atItem = true; continue; }
            if (!inFrom) continue;
            if (t[i].Is("WHERE") || t[i].Is("GROUP") || t[i].Is("ORDER") || t[i].Is("FOR")) break;
            if (t[i].Is("JOIN") || t[i].Is(",")) { atItem = true; continue; }
            if (!atItem || t[i].Kind is not (K.Word or K.QIdent)) continue;
            atItem = false;
            string written = t[i].Text, table = written;
            while (i + 2 < t.Count && t[i + 1].Is(".") && t[i + 2].Kind is K.Word or K.QIdent) { table = t[i + 2].Text; written += "." + table; i += 2; }
            if (i + 1 < t.Count && t[i + 1].Is("AS")) i++;
            if (i + 1 < t.Count && t[i + 1].Kind is K.Word or K.QIdent && !NotAlias.Contains(t[i + 1].Text)) written = t[++i].Text;
            r.TryAdd(table, written);
        }
        return r;
    }

    static string Escape(string s) => s.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;");

    static string Text(Column c, object v) => c.Resolved.k switch
    {
        TK.Decimal => Math.Round(Convert.ToDecimal(v, CultureInfo.InvariantCulture), c.Resolved.s).ToString("F" + c.Resolved.s, CultureInfo.InvariantCulture),
        _ => Escape(Convert.ToString(v, CultureInfo.InvariantCulture))
    };

    public static (List<Column>, List<object[]>) Auto(List<Tok> t, List<Column> cols, List<object[]> rows)
    {
        Types.Resolve(cols, rows);
        var names = Elements(t);
        // levels in the order their tables' first columns come; a column of no table (SUM(x) As x)
        // goes to the level last opened
        var levels = new List<(string name, List<int> cols)>();
        for (int i = 0; i < cols.Count; i++)
        {
            string name = cols[i].Table == null ? null : names.TryGetValue(cols[i].Table, out var n) ? n : cols[i].Table;
            int k = name == null ? levels.Count - 1 : levels.FindIndex(l => l.name == name);
            if (k < 0) { levels.Add((name ?? names.Values.First(), new List<int>())); k = levels.Count - 1; }
            levels[k].cols.Add(i);
        }
        var sb = new StringBuilder();
        var open = new List<string>();
        object[] prev = null;
        foreach (var row in rows)
        {
            int from = 0;
            while (prev != null && from < levels.Count - 1 && levels[from].cols.All(i => Equals(row[i], prev[i]))) from++;
            for (int j = open.Count - 1; j >= from; j--) { if (open[j] != null) sb.Append("</").Append(open[j]).Append('>'); open.RemoveAt(j); }
            for (int j = from; j < levels.Count; j++)
            {
                var (name, lc) = levels[j];
                if (j == levels.Count - 1 && lc.All(i => row[i] == null)) { sb.Append('<').Append(name).Append("/>"); open.Add(null); continue; }
                sb.Append('<').Append(name).Append('>');
                foreach (int i in lc)
                    if (row[i] != null) sb.Append('<').Append(cols[i].Name).Append('>').Append(Text(cols[i], row[i])).Append("</").Append(cols[i].Name).Append('>');
                open.Add(name);
            }
            prev = row;
        }
        for (int j = open.Count - 1; j >= 0; j--) if (open[j] != null) sb.Append("</").Append(open[j]).Append('>');
        var xml = new List<object[]>();
        if (sb.Length > 0) xml.Add(new object[] { sb.ToString() });
        return (new List<Column> { new() { Name = "XML_F52E2B61-18A1-11d1-B105-00805F49916B", Type = "ntext" } }, xml);
    }
}
