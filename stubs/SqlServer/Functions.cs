// Database stand-in (not the real server): the T-SQL functions, operators and collations that
// SQLite lacks, registered on each SQLite connection, and the datetime text form it stores.
using System.Globalization;
using Microsoft.Data.Sqlite;

namespace SqlServer;

/// <summary>
/// Registers T-SQL-style functions and collations on a SQLite connection, with dates kept as text
/// in one form that each date function parses back through TryDate.
/// </summary>
static class Functions
{
    public static string DateOrder = "dmy";
    static readonly CultureInfo Inv = CultureInfo.InvariantCulture;

    /// <summary>
    /// Keeps exact milliseconds, while a SQL Server datetime rounds them to steps of 1/300 second
    /// (.000, .003, .007).
    /// </summary>
    public static string FormatDate(DateTime d) => d.ToString("yyyy-MM-dd HH:mm:ss.fff", Inv);

    static readonly string[] IsoFormats = { "yyyy-MM-dd HH:mm:ss.FFFFFFF", "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm", "yyyy-MM-dd", "yyyy-MM-ddTHH:mm:ss.FFFFFFF",
        "yyyy-MM-ddTHH:mm:ss", "yyyyMMdd", "yyyyMMdd HH:mm:ss", "yyyyMMdd HH:mm:ss.FFF", "HH:mm:ss", "HH:mm", "HH:mm:ss.FFF", "yyyy/MM/dd", "yyyy/MM/dd HH:mm:ss" };
    static readonly string[] DmyFormats = DayMonthFormats("d/M/yyyy"), MdyFormats = DayMonthFormats("M/d/yyyy");

    // The forms of a day-month date with each separator and time, four- or two-digit year.
    static string[] DayMonthFormats(string f)
    {
        var fmts = new List<string>();
        foreach (var sep in new[] { "/", "-", "." })
            foreach (var tail in new[] { "", " H:mm:ss", " H:mm", " H:mm:ss.FFF", " h:mm:ss tt", " h:mmtt" })
            {
                fmts.Add(f.Replace("/", sep) + tail);
                fmts.Add(f.Replace("/", sep).Replace("yyyy", "yy") + tail);
            }
        return fmts.ToArray();
    }

    public static bool TryDate(object v, out DateTime d, int style = 0)
    {
        d = default;
        if (v is DateTime dt) { d = dt; return true; }
        if (v is long or double)
        {
            double days = Convert.ToDouble(v, Inv);
            if (Math.Abs(days) > 3000000) return false;
            d = new DateTime(1900, 1, 1).AddDays(days); return true;
        }
        if (v is not string s) return false;
        s = s.Trim();
        if (s.Length < 5) return false;
        if (DateTime.TryParseExact(s, IsoFormats, Inv, DateTimeStyles.NoCurrentDateDefault, out d))
        {
            if (d.Year == 1) d = new DateTime(1900, 1, 1) + d.TimeOfDay;
            return true;
        }
        // a one-digit year is a two-digit one: '1/1/1' is 2001-01-01
        if (System.Text.RegularExpressions.Regex.IsMatch(s, @"^\d{1,2}[/.-]\d{1,2}[/.-]\d(\s|$)")) s = s.Insert(s.LastIndexOfAny(new[] { '/', '.', '-' }) + 1, "0");
        bool mdy = style is 101 or 110 || (style == 0 && DateOrder == "mdy");
        if (DateTime.TryParseExact(s, mdy ? MdyFormats : DmyFormats, Inv, DateTimeStyles.AllowWhiteSpaces, out d)) return true;
        return DateTime.TryParseExact(s, new[] { "MMM d yyyy h:mmtt", "MMM d yyyy", "MMM d yyyy  h:mmtt" }, Inv, DateTimeStyles.AllowWhiteSpaces, out d);
    }

    static bool IsNull(object v) => v == null || v is DBNull;
    static bool IsNum(object v) => v is long or double or int or decimal;

    public static bool TryNumber(object v, out double d)
    {
        d = 0;
        if (IsNum(v)) { d = Convert.ToDouble(v, Inv); return true; }
        return v is string s && double.TryParse(s.Trim(), NumberStyles.Float, Inv, out d);
    }

    static object Num(double d) => d == Math.Floor(d) && Math.Abs(d) < 9e15 ? (object)(long)d : d;

    static object Add(object a, object b)
    {
        if (IsNull(a) || IsNull(b)) return null;
        if (a is string sa && b is string sb) return sa + sb;
        // Any varbinary operand gives null here; SQL Server concatenates varbinary + varbinary.
        if (a is string && b is byte[] || a is byte[]) return null;
        // datetime + number adds days
        if (a is string da && IsNum(b) && TryDate(da, out var d)) return FormatDate(d.AddDays(Convert.ToDouble(b, Inv)));
        // A string holding a decimal such as '1.5' added to a number gives 2.5 here; SQL Server
        // converts the string to int and fails.
        if (!TryNumber(a, out var x) || !TryNumber(b, out var y))
            throw new InvalidOperationException($"Conversion failed when converting the varchar value '{(a is string ? a : b)}' to data type int.");
        if (a is long && b is long) return (long)a + (long)b;
        return x + y;
    }

    static object Sub(object a, object b)
    {
        if (IsNull(a) || IsNull(b)) return null;
        if (a is long la && b is long lb) return la - lb;
        if (a is string sa && TryDate(sa, out var d1))
        {
            if (b is string sb && TryDate(sb, out var d2)) return (d1 - d2).TotalDays;
            if (IsNum(b)) return FormatDate(d1.AddDays(-Convert.ToDouble(b, Inv)));
        }
        if (!TryNumber(a, out var x) || !TryNumber(b, out var y))
            throw new InvalidOperationException($"Conversion failed when converting the varchar value '{(a is string ? a : b)}' to data type int.");
        return x - y;
    }

    static string Str(object v) => IsNull(v) ? null : v is double d ? d.ToString("0.############", Inv) : Convert.ToString(v, Inv);

    static DateTime DateArg(object v)
    {
        if (!TryDate(v, out var d)) throw new InvalidOperationException($"Conversion failed when converting date and/or time from character string '{v}'.");
        return d;
    }

    static string Part(object p) => Str(p).ToLowerInvariant() switch
    {
        "yy" or "yyyy" => "year", "qq" or "q" => "quarter", "mm" or "m" => "month", "dy" or "y" => "dayofyear",
        "dd" or "d" => "day", "wk" or "ww" => "week", "dw" => "weekday", "hh" => "hour", "mi" or "n" => "minute",
        "ss" or "s" => "second", "ms" => "millisecond", var x => x
    };

    static object DatePart(object p, object v)
    {
        if (IsNull(v)) return null;
        var d = DateArg(v);
        return (long)(Part(p) switch
        {
            "year" => d.Year, "quarter" => (d.Month + 2) / 3, "month" => d.Month, "dayofyear" => d.DayOfYear, "day" => d.Day,
            "week" => Inv.Calendar.GetWeekOfYear(d, CalendarWeekRule.FirstDay, DayOfWeek.Sunday), "weekday" => (int)d.DayOfWeek + 1,
            "hour" => d.Hour, "minute" => d.Minute, "second" => d.Second, "millisecond" => d.Millisecond, _ => throw new InvalidOperationException("datepart")
        });
    }

    static object DateAdd(object p, object n, object v)
    {
        if (IsNull(v) || IsNull(n)) return null;
        var d = DateArg(v); double k = Convert.ToDouble(n, Inv); int i = (int)k;
        d = Part(p) switch
        {
            "year" => d.AddYears(i), "quarter" => d.AddMonths(3 * i), "month" => d.AddMonths(i), "day" or "dayofyear" or "weekday" => d.AddDays(i),
            "week" => d.AddDays(7 * i), "hour" => d.AddHours(i), "minute" => d.AddMinutes(i), "second" => d.AddSeconds(i),
            "millisecond" => d.AddMilliseconds(i), _ => throw new InvalidOperationException("datepart")
        };
        return FormatDate(d);
    }

    static object DateDiff(object p, object a, object b)
    {
        if (IsNull(a) || IsNull(b)) return null;
        var x = DateArg(a); var y = DateArg(b);
        // Hour, minute and second count whole elapsed units here, so 10:59 to 11:01 is 0 hours;
        // SQL Server counts boundaries crossed and gives 1.
        return Part(p) switch
        {
            "year" => (long)(y.Year - x.Year), "quarter" => (long)((y.Year - x.Year) * 4 + (y.Month - 1) / 3 - (x.Month - 1) / 3),
            "month" => (long)((y.Year - x.Year) * 12 + y.Month - x.Month), "day" or "dayofyear" or "weekday" => (long)(y.Date - x.Date).TotalDays,
            "week" => (long)((y.Date.AddDays(-(int)y.DayOfWeek) - x.Date.AddDays(-(int)x.DayOfWeek)).TotalDays / 7),
            "hour" => (long)Math.Floor((y - x).TotalHours), "minute" => (long)Math.Floor((y - x).TotalMinutes),
            "second" => (long)(y - x).TotalSeconds, "millisecond" => (long)(y - x).TotalMilliseconds, _ => throw new InvalidOperationException("datepart")
        };
    }

    // CONVERT(type, value, style) and CAST(value AS type).
    public static object Convert_(string type, object v, object style)
    {
        if (IsNull(v)) return null;
        type = type.ToLowerInvariant();
        int st = IsNull(style) ? 0 : Convert.ToInt32(style, Inv);
        string baseType = type.Split('(')[0];
        int len = -1;
        if (type.Contains('(') && !type.Contains("max")) int.TryParse(type.Split('(', ',', ')')[1], out len);
        switch (baseType)
        {
            case "int": case "bigint": case "smallint": case "tinyint":
                if (v is long) return v;
                // A string such as '12.7' is truncated to 12 here; SQL Server raises a conversion
                // error for it.
                if (TryNumber(v, out var n)) return (long)Math.Truncate(n);
                // A date string such as '2001-01-01' gives a day count here; SQL Server raises a
                // conversion error when casting that varchar to int.
                if (v is string sd && TryDate(sd, out var dd)) return (long)(dd - new DateTime(1900, 1, 1)).TotalDays;
                throw new InvalidOperationException($"Conversion failed when converting the varchar value '{v}' to data type {baseType}.");
            case "decimal": case "numeric": case "money": case "smallmoney": case "float": case "real":
                if (!TryNumber(v, out var f)) throw new InvalidOperationException($"Error converting data type varchar to {baseType}.");
                if (baseType is "decimal" or "numeric")
                {
                    var parts = type.Split('(', ',', ')');
                    int scale = parts.Length > 2 && int.TryParse(parts[2], out var sc) ? sc : 0;
                    return Math.Round(f, scale, MidpointRounding.AwayFromZero);
                }
                return f;
            case "bit":
                // Any string other than a number or 'true' gives 0 here; SQL Server accepts
                // 'false' but fails on other text.
                return TryNumber(v, out var b) ? (long)(b != 0 ? 1 : 0) : (object)(long)(Str(v).Equals("true", StringComparison.OrdinalIgnoreCase) ? 1 : 0);
            case "datetime": case "smalldatetime": case "date": case "datetime2": case "time":
                if (!TryDate(v, out var d, st)) throw new InvalidOperationException($"Conversion failed when converting date and/or time from character string.");
                // time, datetime2 and smalldatetime all get the datetime text form here, unlike
                // SQL Server, which gives a time alone, seven fraction digits, or a value rounded
                // to the minute.
                return baseType == "date" ? d.ToString("yyyy-MM-dd", Inv) : FormatDate(d);
            case "varchar": case "nvarchar": case "char": case "nchar": case "text": case "ntext":
                string s;
                // A style reformats a date held as a string here; SQL Server ignores the style for
                // character-to-character conversion, and its style 0 pads the day with a space
                // ('Jan  1'), not a zero.
                if (v is string vs && (st != 0 ? TryDate(vs, out var ds) : vs.Length >= 19 && vs[4] == '-' && vs[10] == ' ' && TryDate(vs, out ds)))
                    s = st switch
                    {
                        101 => ds.ToString("MM/dd/yyyy", Inv), 103 => ds.ToString("dd/MM/yyyy", Inv), 104 => ds.ToString("dd.MM.yyyy", Inv),
                        105 => ds.ToString("dd-MM-yyyy", Inv), 108 => ds.ToString("HH:mm:ss", Inv), 112 => ds.ToString("yyyyMMdd", Inv),
                        120 => ds.ToString("yyyy-MM-dd HH:mm:ss", Inv), 121 => FormatDate(ds), 23 => ds.ToString("yyyy-MM-dd", Inv),
                        _ => ds.ToString("MMM dd yyyy h:mmtt", Inv)
                    };
                else s = Str(v);
                if (len < 0 && !type.Contains("max") && baseType is not ("text" or "ntext")) len = 30;
                if (len >= 0 && s.Length > len) s = s[..len];
                if (len >= 0 && baseType is "char" or "nchar") s = s.PadRight(len);
                return s;
            default:
                return v;
        }
    }

    static int CompareText(string a, string b) => string.Compare(a.TrimEnd(' '), b.TrimEnd(' '), StringComparison.OrdinalIgnoreCase);

    public static void Register(SqliteConnection c)
    {
        c.CreateCollation("TSQL", CompareText);
        c.CreateCollation("TSQLDATE", (a, b) => TryDate(a, out var x) && TryDate(b, out var y) ? x.CompareTo(y) : CompareText(a, b));
        c.CreateFunction<object, object>("tsql_datenorm", v => v is not string s ? v : s.Trim().Length == 0 ? FormatDate(new DateTime(1900, 1, 1))
            : TryDate(v, out var d) ? FormatDate(d) : throw new InvalidOperationException("Conversion failed when converting date and/or time from character string."), true);
        c.CreateFunction<object, object, object>("tsql_add", Add, true);
        // TEXTPTR(col): the stand-in's text pointer is the row's rowid (TSql writes textptr(rowid))
        c.CreateFunction<long, byte[]>("tsql_textptr", id => BitConverter.GetBytes(id).Concat(new byte[8]).ToArray(), true);
        c.CreateFunction<object, object, object, object, object>("tsql_splice", (old, off, del, data) =>
        {
            var b = (old as byte[] ?? Array.Empty<byte>()).ToList();
            int o = IsNull(off) ? b.Count : Math.Min(b.Count, Convert.ToInt32(off));
            int d = IsNull(del) ? b.Count - o : Math.Min(b.Count - o, Convert.ToInt32(del));
            b.RemoveRange(o, d);
            b.InsertRange(o, data as byte[] ?? Array.Empty<byte>());
            return b.ToArray();
        }, false);
        c.CreateFunction<object, object, object>("tsql_sub", Sub, true);
        c.CreateFunction<object, object>("tsql_len", v => IsNull(v) ? null : (long)Str(v).TrimEnd(' ').Length, true);
        // A negative length gives an empty string here; SQL Server raises an error for it.
        c.CreateFunction<object, object, object>("tsql_left", (s, n) => IsNull(s) || IsNull(n) ? null : new string(Str(s).Take(Convert.ToInt32(n)).ToArray()), true);
        c.CreateFunction<object, object, object>("tsql_right", (s, n) =>
        {
            if (IsNull(s) || IsNull(n)) return null;
            var x = Str(s); int k = Math.Min(x.Length, Convert.ToInt32(n)); return x.Substring(x.Length - k);
        }, true);
        c.CreateFunction("tsql_getdate", () => FormatDate(DateTime.Now), false);
        c.CreateFunction<object, object>("tsql_year", v => DatePart("year", v), true);
        c.CreateFunction<object, object>("tsql_month", v => DatePart("month", v), true);
        c.CreateFunction<object, object>("tsql_day", v => DatePart("day", v), true);
        c.CreateFunction<object, object, object>("tsql_datepart", DatePart, true);
        c.CreateFunction<object, object, object, object>("tsql_dateadd", DateAdd, true);
        c.CreateFunction<object, object, object, object>("tsql_datediff", DateDiff, true);
        c.CreateFunction<object, object, object>("tsql_charindex", (f, s) => IsNull(f) || IsNull(s) ? null : (long)(Str(s).IndexOf(Str(f), StringComparison.OrdinalIgnoreCase) + 1), true);
        // A negative count gives an empty string here, as does SPACE below; SQL Server returns
        // NULL for both.
        c.CreateFunction<object, object, object>("tsql_replicate", (s, n) => IsNull(s) || IsNull(n) ? null : string.Concat(Enumerable.Repeat(Str(s), Math.Max(0, Convert.ToInt32(n)))), true);
        c.CreateFunction<object, object>("tsql_space", n => IsNull(n) ? null : new string(' ', Math.Max(0, Convert.ToInt32(n))), true);
        // Only plain numbers count here; SQL Server's ISNUMERIC also gives 1 for text such as '$'.
        c.CreateFunction<object, object>("tsql_isnumeric", v => (long)(!IsNull(v) && TryNumber(v, out _) ? 1 : 0), true);
        c.CreateFunction<object, object>("tsql_isdate", v => (long)(!IsNull(v) && v is string && TryDate(v, out _) ? 1 : 0), true);
        c.CreateFunction<object, object, object, object>("tsql_str", (v, l, d) =>
        {
            if (IsNull(v) || !TryNumber(v, out var x)) return null;
            int len = IsNull(l) ? 10 : Convert.ToInt32(l), dec = IsNull(d) ? 0 : Convert.ToInt32(d);
            // A result longer than the length is returned in full here; SQL Server fills the field
            // with asterisks.
            return x.ToString("F" + dec, Inv).PadLeft(len);
        }, true);
        c.CreateFunction<object, object>("tsql_str", v => IsNull(v) || !TryNumber(v, out var x) ? null : x.ToString("F0", Inv).PadLeft(10), true);
        c.CreateFunction<object, object, object>("tsql_str", (v, l) => IsNull(v) || !TryNumber(v, out var x) ? null : x.ToString("F0", Inv).PadLeft(Convert.ToInt32(l)), true);
        c.CreateFunction<object, object>("tsql_ceiling", v => IsNull(v) || !TryNumber(v, out var x) ? null : Num(Math.Ceiling(x)), true);
        c.CreateFunction<object, object>("tsql_floor", v => IsNull(v) || !TryNumber(v, out var x) ? null : Num(Math.Floor(x)), true);
        c.CreateFunction<object, object, object>("tsql_round", (v, n) =>
        {
            if (IsNull(v) || !TryNumber(v, out var x)) return null;
            int k = Convert.ToInt32(n);
            if (k >= 0) { var r = Math.Round(x, Math.Min(k, 15), MidpointRounding.AwayFromZero); return v is long ? (object)(long)r : r; }
            double p = Math.Pow(10, -k); var q = Math.Round(x / p, MidpointRounding.AwayFromZero) * p;
            return v is long ? (object)(long)q : q;
        }, true);
        c.CreateFunction<object, object>("sign", v => IsNull(v) || !TryNumber(v, out var x) ? null : (long)Math.Sign(x), true);
        c.CreateFunction<object, object>("sqrt", v => IsNull(v) || !TryNumber(v, out var x) ? null : Math.Sqrt(x), true);
        c.CreateFunction<object, object, object>("pow", (a, b) => IsNull(a) || IsNull(b) || !TryNumber(a, out var x) || !TryNumber(b, out var y) ? null : Num(Math.Pow(x, y)), true);
        c.CreateFunction<object, object, object, object>("tsql_convert", (t, v, s) => Convert_(Str(t), v, s), true);
    }
}
