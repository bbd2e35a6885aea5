// Database stand-in (not the real server): the TDS side of one client connection: prelogin,
// login (the SQL logins of appsettings.json), SQL batches, RPC calls (sp_executesql and stored
// procedures, output parameters, return status), transaction manager requests, and the tokens
// that carry results, row counts and errors back.
using System.Buffers.Binary;
using System.Globalization;
using System.Numerics;
using System.Text;

namespace SqlServer;

/// <summary>
/// Serves one client connection over TDS in place of a SQL Server. It answers prelogin and login,
/// then loops reading requests: SQL batches, RPC calls, transaction manager requests and
/// attentions. It hands the SQL to the Engine and writes results, row counts, errors and
/// environment changes back as tokens. All output for a request collects in one buffer that is
/// renewed for each request and sent as a single reply. Column types come from the declared SQLite
/// types, or else from the values themselves.
/// </summary>
enum TK { Int, BigInt, SmallInt, TinyInt, Bit, Float, Decimal, DateTime, NVarChar, NVarCharMax, VarBinaryMax }

static class Types
{
    static (TK, int, int, int)? FromDecl(string decl)
    {
        if (string.IsNullOrEmpty(decl)) return null;
        string t = decl.ToLowerInvariant().Replace(" text", "").Replace(" real", "").Replace(" ", "").Replace("\"", "");
        string b = t.Split('(')[0];
        var a = t.Contains('(') ? t.Split('(', ')')[1].Split(',') : Array.Empty<string>();
        int A(int k, int def) => a.Length > k && int.TryParse(a[k], out var v) ? v : def;
        // Several SQL Server types collapse here. Date, time, datetime2 and smalldatetime all
        // become datetime, money becomes decimal(19,4), and uniqueidentifier becomes nvarchar(36).
        // A client therefore sees these columns with other types than SQL Server would report.
        return b switch
        {
            "int" or "integer" => (TK.Int, 4, 0, 0), "bigint" => (TK.BigInt, 8, 0, 0), "smallint" => (TK.SmallInt, 2, 0, 0),
            "tinyint" => (TK.TinyInt, 1, 0, 0), "bit" => (TK.Bit, 1, 0, 0), "float" or "real" or "double" => (TK.Float, 8, 0, 0),
            "decimal" or "numeric" => (TK.Decimal, 0, (byte)A(0, 18), (byte)A(1, 0)), "money" => (TK.Decimal, 0, 19, 4), "smallmoney" => (TK.Decimal, 0, 10, 4),
            "datetime" or "smalldatetime" or "date" or "datetime2" or "time" => (TK.DateTime, 8, 0, 0),
            "char" or "varchar" or "nchar" or "nvarchar" or "sysname" => a.Length > 0 && a[0] == "max" ? (TK.NVarCharMax, 0, 0, 0) : (TK.NVarChar, Math.Min(A(0, 30), 4000), 0, 0),
            "text" or "ntext" or "xml" => (TK.NVarCharMax, 0, 0, 0),
            "uniqueidentifier" => (TK.NVarChar, 36, 0, 0),
            "varbinary" or "binary" or "image" or "blob" or "timestamp" or "rowversion" => (TK.VarBinaryMax, 0, 0, 0),
            _ => null
        };
    }

    // Expressions on decimal columns come back as decimals, with the decimals their values need.
    static int Scale(List<object[]> rows, int i)
    {
        int s = 0;
        foreach (var r in rows)
            if (r[i] is double d)
            {
                var x = ((decimal)Math.Round(d, 10)).ToString(CultureInfo.InvariantCulture);
                int dot = x.IndexOf('.');
                if (dot >= 0) s = Math.Max(s, x.Length - dot - 1);
            }
        return s;
    }

    // Column types from the declared types of SQLite columns, else from the values.
    public static void Resolve(List<Column> cols, List<object[]> rows)
    {
        for (int i = 0; i < cols.Count; i++)
        {
            var c = cols[i];
            var d = FromDecl(c.Type);
            if (d != null)
            {
                var r = d.Value;
                if (r.Item1 == TK.NVarChar && rows.Any(x => x[i] is string s && s.Length > r.Item2)) r = rows.Any(x => x[i] is string s && s.Length > 4000) ? (TK.NVarCharMax, 0, 0, 0) : (TK.NVarChar, 4000, 0, 0);
                c.Resolved = r; continue;
            }
            bool anyStr = false, anyDbl = false, anyBlob = false, big = false, any = false, huge = false; int maxLen = 1;
            foreach (var row in rows)
            {
                switch (row[i])
                {
                    case null: break;
                    case string s: anyStr = true; maxLen = Math.Max(maxLen, s.Length); any = true; break;
                    case double dv: anyDbl = true; any = true; if (Math.Abs(dv) > 1e17 || double.IsNaN(dv)) huge = true; break;
                    case byte[]: anyBlob = true; any = true; break;
                    case long l: any = true; if (l > int.MaxValue || l < int.MinValue) big = true; break;
                }
            }
            // stored datetimes, and with them dates written otherwise (a UNION's text literal converts as on SQL Server)
            bool dates = anyStr && !anyDbl && !anyBlob && rows.Any(x => x[i] is string s && (s.Length == 10 || s.Length >= 19 && s[10] == ' ' && s[13] == ':') && s[4] == '-' && s[7] == '-')
                && rows.All(x => x[i] is null || x[i] is string s && Functions.TryDate(s, out _));
            c.Resolved = dates ? (TK.DateTime, 8, 0, 0) : anyBlob ? (TK.VarBinaryMax, 0, 0, 0)
                : anyStr || !any ? (maxLen > 4000 ? (TK.NVarCharMax, 0, 0, 0) : (TK.NVarChar, 4000, 0, 0))
                : anyDbl ? (huge ? (TK.Float, 8, 0, 0) : (TK.Decimal, 0, 38, Scale(rows, i))) : big ? (TK.BigInt, 8, 0, 0) : (TK.Int, 4, 0, 0);
        }
    }
}

sealed class Buf
{
    public MemoryStream M = new();
    public void U8(int v) => M.WriteByte((byte)v);
    public void U16(int v) { Span<byte> b = stackalloc byte[2]; BinaryPrimitives.WriteUInt16LittleEndian(b, (ushort)v); M.Write(b); }
    public void U32(uint v) { Span<byte> b = stackalloc byte[4]; BinaryPrimitives.WriteUInt32LittleEndian(b, v); M.Write(b); }
    public void I32(int v) => U32((uint)v);
    public void U64(ulong v) { Span<byte> b = stackalloc byte[8]; BinaryPrimitives.WriteUInt64LittleEndian(b, v); M.Write(b); }
    public void Bytes(byte[] b) => M.Write(b);
    public void BVar(string s) { s ??= ""; U8(s.Length); Bytes(Encoding.Unicode.GetBytes(s)); }
    public void UsVar(string s) { s ??= ""; U16(s.Length); Bytes(Encoding.Unicode.GetBytes(s)); }
    public byte[] ToArray() => M.ToArray();
}

sealed class TdsConnection : ISink
{
    static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 };
    readonly Wire wire;
    readonly Settings cfg;
    Engine engine;
    Buf o = new();
    bool inProc;
    ulong tranId;

    public TdsConnection(Stream s, Settings cfg) { wire = new Wire(s); this.cfg = cfg; }

    // ---------- ISink ----------
    public void Result(List<Column> cols, List<object[]> rows)
    {
        // written aside first: a value that fails leaves no half result before the error
        var keep = o; o = new Buf();
        try
        {
            o.U8(0x81); o.U16(cols.Count);
            // Every column is sent with user type 0 and the same flags, whatever its nullability
            // in the source. Every string column also gets the one fixed collation, while SQL
            // Server reports each column's own.
            foreach (var c in cols) { o.U32(0); o.U16(0x0009); TypeInfo(c.Resolved); o.BVar(c.Name); }
            foreach (var r in rows)
            {
                o.U8(0xD1);
                for (int i = 0; i < cols.Count; i++) Value(cols[i].Resolved, r[i]);
            }
            keep.Bytes(o.ToArray());
        }
        finally { o = keep; }
    }

    public void Done(ushort curCmd, long? count) => DoneTok(inProc ? (byte)0xFF : (byte)0xFD, (ushort)(0x01 | (count.HasValue ? 0x10 : 0)), curCmd, count ?? 0);

    void DoneTok(byte tok, ushort status, ushort cmd, long count)
    {
        if (engine != null && engine.TranCount > 0) status |= 0x04;
        o.U8(tok); o.U16(status); o.U16(cmd); o.U64((ulong)count);
    }

    public void Tran(byte env)
    {
        o.U8(0xE3);
        if (env == 8) { tranId++; o.U16(1 + 1 + 8 + 1); o.U8(8); o.U8(8); o.U64(tranId); o.U8(0); }
        else { o.U16(1 + 1 + 1 + 8); o.U8(env); o.U8(0); o.U8(8); o.U64(tranId); }
    }

    void EnvString(byte type, string nv, string ov)
    {
        var b = new Buf(); b.U8(type); b.BVar(nv); b.BVar(ov);
        var a = b.ToArray(); o.U8(0xE3); o.U16(a.Length); o.Bytes(a);
    }

    void Error(int number, byte cls, string msg, byte tok = 0xAA)
    {
        var b = new Buf();
        // The state is always 1, the procedure name empty and the line number 1, whatever
        // statement failed. SQL Server fills these from the failing statement.
        b.I32(number); b.U8(1); b.U8(cls); b.UsVar(msg.Length > 4000 ? msg[..4000] : msg); b.BVar(cfg.ServerName); b.BVar(""); b.I32(1);
        var a = b.ToArray(); o.U8(tok); o.U16(a.Length); o.Bytes(a);
    }

    // ---------- types on the wire ----------
    void TypeInfo((TK k, int len, int p, int s) t)
    {
        switch (t.k)
        {
            case TK.Int: case TK.BigInt: case TK.SmallInt: case TK.TinyInt: o.U8(0x26); o.U8(t.len); break;
            case TK.Bit: o.U8(0x68); o.U8(1); break;
            case TK.Float: o.U8(0x6D); o.U8(8); break;
            case TK.Decimal: o.U8(0x6A); o.U8(DecLen(t.p)); o.U8(t.p); o.U8(t.s); break;
            case TK.DateTime: o.U8(0x6F); o.U8(8); break;
            case TK.NVarChar: o.U8(0xE7); o.U16(t.len * 2); o.Bytes(Collation); break;
            case TK.NVarCharMax: o.U8(0xE7); o.U16(0xFFFF); o.Bytes(Collation); break;
            case TK.VarBinaryMax: o.U8(0xA5); o.U16(0xFFFF); break;
        }
    }

    static int DecLen(int p) => p <= 9 ? 5 : p <= 19 ? 9 : p <= 28 ? 13 : 17;

    static string Text(object v) => v switch
    {
        double d => d.ToString("0.###############", CultureInfo.InvariantCulture),
        byte[] b => Encoding.UTF8.GetString(b),
        _ => Convert.ToString(v, CultureInfo.InvariantCulture)
    };

    static double Number(object v)
    {
        if (v is long l) return l;
        if (v is double d) return d;
        if (Functions.TryNumber(v, out var x)) return x;
        if (v is string s && s.Trim().Length == 0) return 0;
        throw new SqlError($"Conversion failed when converting the value '{v}' to a number.", 245);
    }

    void Value((TK k, int len, int p, int s) t, object v)
    {
        if (v is DBNull) v = null;
        switch (t.k)
        {
            case TK.Int: case TK.BigInt: case TK.SmallInt: case TK.TinyInt:
                if (v == null) { o.U8(0); break; }
                long l = v is long ll ? ll : (long)Math.Truncate(Number(v));
                o.U8(t.len);
                if (t.len == 1) o.U8((byte)l); else if (t.len == 2) o.U16((ushort)(short)l); else if (t.len == 4) o.I32((int)l); else o.U64((ulong)l);
                break;
            case TK.Bit:
                if (v == null) { o.U8(0); break; }
                o.U8(1); o.U8(Number(v) != 0 ? 1 : 0); break;
            case TK.Float:
                if (v == null) { o.U8(0); break; }
                o.U8(8); o.U64((ulong)BitConverter.DoubleToInt64Bits(Number(v))); break;
            case TK.Decimal:
                {
                    if (v == null) { o.U8(0); break; }
                    decimal m = v is long lv ? lv : (decimal)Math.Round(Number(v), Math.Min((int)t.s, 15), MidpointRounding.AwayFromZero);
                    var bi = new BigInteger(Math.Round(Math.Abs(m) * (decimal)Math.Pow(10, t.s)));
                    int n = DecLen(t.p);
                    o.U8(n); o.U8(m >= 0 ? 1 : 0);
                    var bytes = bi.ToByteArray(); var fixedb = new byte[n - 1];
                    Array.Copy(bytes, fixedb, Math.Min(bytes.Length, n - 1));
                    o.Bytes(fixedb);
                    break;
                }
            case TK.DateTime:
                {
                    if (v == null) { o.U8(0); break; }
                    if (v is string blank && blank.Trim().Length == 0) v = 0L; // '' reads as 1900-01-01
                    if (!Functions.TryDate(v, out var d)) throw new SqlError($"Conversion failed when converting date and/or time from character string '{v}'.", 241);
                    var b = new DateTime(1900, 1, 1);
                    o.U8(8); o.I32((d.Date - b).Days); o.I32((int)Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3)); break;
                }
            case TK.NVarChar:
                if (v == null) { o.U16(0xFFFF); break; }
                { var b = Encoding.Unicode.GetBytes(Text(v)); o.U16(b.Length); o.Bytes(b); }
                break;
            case TK.NVarCharMax: case TK.VarBinaryMax:
                if (v == null) { o.U64(ulong.MaxValue); break; }
                {
                    var b = t.k == TK.VarBinaryMax ? (v as byte[] ?? Encoding.UTF8.GetBytes(Text(v))) : Encoding.Unicode.GetBytes(Text(v));
                    o.U64((ulong)b.Length);
                    if (b.Length > 0) { o.U32((uint)b.Length); o.Bytes(b); }
                    o.U32(0);
                }
                break;
        }
    }

    // ---------- the connection ----------
    public void Run()
    {
        try
        {
            var (_, type, _, pre) = wire.ReadMessage();
            if (type != 0x12) return;
            bool mars = false;
            for (int i = 0; i < pre.Length && pre[i] != 0xFF; i += 5)
            {
                int off = BinaryPrimitives.ReadUInt16BigEndian(pre.AsSpan(i + 1)), len = BinaryPrimitives.ReadUInt16BigEndian(pre.AsSpan(i + 3));
                if (pre[i] == 0x04 && len > 0) mars = pre[off] == 1;
            }
            // The prelogin answer is fixed apart from the MARS option, which echoes the client's
            // request. Encryption is always answered as not supported, so no TLS handshake
            // follows, unlike a server that offers encryption.
            var opts = new (byte tok, byte[] val)[] { (0, new byte[] { 13, 0, 0x07, 0xD0, 0, 0 }), (1, new byte[] { 2 }), (2, new byte[] { 0 }), (4, new byte[] { (byte)(mars ? 1 : 0) }) };
            var p = new Buf(); int pos = opts.Length * 5 + 1;
            foreach (var (tok, val) in opts) { p.U8(tok); p.U8(pos >> 8); p.U8(pos & 0xFF); p.U8(0); p.U8(val.Length); pos += val.Length; }
            p.U8(0xFF);
            foreach (var (_, val) in opts) p.Bytes(val);
            wire.WriteMessage(0, 0x04, p.ToArray());
            wire.Mars = mars;

            var (sid, lt, _, login) = wire.ReadMessage();
            if (lt != 0x10) return;
            if (!Login(login)) { wire.WriteMessage(sid, 0x04, o.ToArray()); return; }
            wire.WriteMessage(sid, 0x04, o.ToArray());
            wire.PacketSize = pendingPacketSize;
            while (true)
            {
                var (s, t, status, data) = wire.ReadMessage();
                o = new Buf();
                if ((status & 0x08) != 0) Reset();
                try
                {
                    switch (t)
                    {
                        case 0x01: Batch(data); break;
                        case 0x03: Rpc(data); break;
                        case 0x0E: Tm(data); break;
                        case 0x06: DoneTok(0xFD, 0x20, 0, 0); break;
                        default: Error(50000, 16, $"Request type {t} is not supported by this stand-in."); DoneTok(0xFD, 0x02, 0, 0); break;
                    }
                }
                catch (Exception e)
                {
                    if (cfg.Verbose) Console.Error.WriteLine(e);
                    var se = e as SqlError ?? new SqlError(e.Message, 50000, 16);
                    Error(se.Number, se.Class, se.Message);
                    DoneTok(inProc ? (byte)0xFE : (byte)0xFD, 0x02, 0, 0);
                    inProc = false;
                }
                wire.WriteMessage(s, 0x04, o.ToArray());
            }
        }
        catch (Exception e) when (e is EndOfStreamException or IOException) { }
        catch (Exception e) { Console.Error.WriteLine("connection dropped: " + e); }
        finally { engine?.Dispose(); }
    }

    int pendingPacketSize = 4096;

    bool Login(byte[] d)
    {
        string Str(int at)
        {
            int off = BinaryPrimitives.ReadUInt16LittleEndian(d.AsSpan(at)), len = BinaryPrimitives.ReadUInt16LittleEndian(d.AsSpan(at + 2));
            return Encoding.Unicode.GetString(d, off, len * 2);
        }
        int packet = (int)BinaryPrimitives.ReadUInt32LittleEndian(d.AsSpan(8));
        string user = Str(40), app = Str(48), db = Str(68);
        int pwOff = BinaryPrimitives.ReadUInt16LittleEndian(d.AsSpan(44)), pwLen = BinaryPrimitives.ReadUInt16LittleEndian(d.AsSpan(46));
        var pw = new byte[pwLen * 2];
        for (int i = 0; i < pw.Length; i++) { int b = d[pwOff + i] ^ 0xA5; pw[i] = (byte)(((b & 0x0F) << 4) | (b >> 4)); }
        string pass = Encoding.Unicode.GetString(pw);
        if (!cfg.Logins.TryGetValue(user ?? "", out var want) || want != pass)
        {
            Error(18456, 14, $"Login failed for user '{user}'.");
            DoneTok(0xFD, 0x02, 0, 0);
            return false;
        }
        engine = new Engine { Out = this, Database = string.IsNullOrEmpty(db) ? cfg.Database : db };
        EnvString(1, engine.Database, "master");
        Error(5701, 0, $"Changed database context to '{engine.Database}'.", 0xAB);
        o.U8(0xE3); o.U16(1 + 1 + 5 + 1); o.U8(7); o.U8(5); o.Bytes(Collation); o.U8(0);
        EnvString(2, "us_english", "");
        var la = new Buf();
        la.U8(1); la.U8(0x74); la.U8(0); la.U8(0); la.U8(4); la.BVar("SqlServer stand-in"); la.U8(13); la.U8(0); la.U8(0x07); la.U8(0xD0);
        var a = la.ToArray(); o.U8(0xAD); o.U16(a.Length); o.Bytes(a);
        pendingPacketSize = packet is >= 512 and <= 32767 ? packet : 4096;
        EnvString(4, pendingPacketSize.ToString(), "4096");
        DoneTok(0xFD, 0, 0, 0);
        return true;
    }

    void Reset()
    {
        if (engine.TranCount > 0) { try { engine.RollbackTran(); } catch { } o = new Buf(); }
        engine.Open(); engine.NoCount = false;
        o.U8(0xE3); o.U16(3); o.U8(18); o.U8(0); o.U8(0);
    }

    static int SkipHeaders(byte[] d) => d.Length >= 4 ? (int)BinaryPrimitives.ReadUInt32LittleEndian(d) : 0;

    void Batch(byte[] d)
    {
        int h = SkipHeaders(d);
        string sql = Encoding.Unicode.GetString(d, h, d.Length - h);
        if (cfg.Verbose) Console.Error.WriteLine("batch: " + sql);
        inProc = false;
        engine.RunBatch(sql, new Scope());
        DoneTok(0xFD, 0, 0, 0);
    }

    void Tm(byte[] d)
    {
        int h = SkipHeaders(d);
        int req = BinaryPrimitives.ReadUInt16LittleEndian(d.AsSpan(h));
        inProc = false;
        switch (req)
        {
            case 5: engine.BeginTran(); break;
            case 7: engine.CommitTran(); if (d.Length > h + 3 && (d[h + 3 + d[h + 2] * 2] & 1) != 0) engine.BeginTran(); break;
            // Rollback ignores any savepoint name in the request and ends the whole transaction,
            // and a save request (9) is acknowledged without effect. SQL Server records savepoints
            // and rolls back only to the named one.
            case 8: engine.RollbackTran(); if (d.Length > h + 3 && (d[h + 3 + d[h + 2] * 2] & 1) != 0) engine.BeginTran(); break;
            case 9: break;
            default: throw new SqlError($"Transaction request {req} is not supported by this stand-in.");
        }
        DoneTok(0xFD, 0, 0, 0);
    }

    sealed class Param { public string Name; public byte Status; public (TK k, int len, int p, int s) Type; public object Value; }

    void Rpc(byte[] d)
    {
        int i = SkipHeaders(d);
        while (i < d.Length)
        {
            int nl = BinaryPrimitives.ReadUInt16LittleEndian(d.AsSpan(i)); i += 2;
            string name;
            if (nl == 0xFFFF)
            {
                int id = BinaryPrimitives.ReadUInt16LittleEndian(d.AsSpan(i)); i += 2;
                // The prepare and execute procedures get no handling of their own in RunRpc and
                // are passed on as ordinary procedure calls by name, whereas SQL Server prepares
                // the statement and hands back a handle.
                name = id switch { 10 => "sp_executesql", 11 => "sp_prepare", 12 => "sp_execute", 13 => "sp_prepexec", 15 => "sp_unprepare", _ => "proc" + id };
            }
            else { name = Encoding.Unicode.GetString(d, i, nl * 2); i += nl * 2; }
            i += 2; // option flags
            var ps = new List<Param>();
            while (i < d.Length && d[i] != 0x80 && d[i] != 0xFF && d[i] != 0xFE) ps.Add(ReadParam(d, ref i));
            if (cfg.Verbose) Console.Error.WriteLine($"rpc {name}: " + string.Join(", ", ps.Select(p => p.Name + "=" + p.Value)));
            RunRpc(name, ps);
            if (i < d.Length) i++;
        }
        DoneTok(0xFD, 0, 0, 0);
    }

    void RunRpc(string name, List<Param> ps)
    {
        inProc = true;
        int rc = 0;
        var outs = new List<(int ord, Param p, object v)>();
        switch (name.ToLowerInvariant())
        {
            case "sp_executesql":
                {
                    var sc = new Scope();
                    var args = ps.Skip(2).Select(p => new Engine.Arg { Name = p.Name, Value = p.Value }).ToList();
                    engine.BindDeclared(sc, ps.Count > 1 ? Convert.ToString(ps[1].Value) : "", args);
                    engine.RunBatch(Convert.ToString(ps[0].Value), sc);
                    for (int k = 2; k < ps.Count; k++)
                        if ((ps[k].Status & 1) != 0) outs.Add((k, ps[k], sc.Vars.TryGetValue(ps[k].Name, out var v) ? v.Value : null));
                    break;
                }
            default:
                {
                    var args = ps.Select(p => new Engine.Arg { Name = string.IsNullOrEmpty(p.Name) ? null : p.Name, Value = p.Value, Output = (p.Status & 1) != 0 }).ToList();
                    rc = engine.CallProc(name, args);
                    for (int k = 0; k < ps.Count; k++) if (args[k].Output) outs.Add((k, ps[k], args[k].Value));
                    break;
                }
        }
        o.U8(0x79); o.I32(rc);
        foreach (var (ord, p, v) in outs)
        {
            o.U8(0xAC); o.U16(ord); o.BVar(p.Name); o.U8(1); o.U32(0); o.U16(0x0009);
            TypeInfo(p.Type); Value(p.Type, v);
        }
        DoneTok(0xFE, 0x01, 0xE0, 0);
        inProc = false;
    }

    static Param ReadParam(byte[] d, ref int i)
    {
        var p = new Param();
        int nl = d[i++]; p.Name = Encoding.Unicode.GetString(d, i, nl * 2); i += nl * 2;
        p.Status = d[i++];
        byte t = d[i++];
        int U16(ref int k) { int v = BinaryPrimitives.ReadUInt16LittleEndian(d.AsSpan(k)); k += 2; return v; }
        switch (t)
        {
            case 0x26: case 0x30: case 0x34: case 0x38: case 0x7F:
                {
                    int len = t == 0x26 ? d[i++] : t == 0x30 ? 1 : t == 0x34 ? 2 : t == 0x38 ? 4 : 8;
                    p.Type = (len == 8 ? TK.BigInt : TK.Int, len == 8 ? 8 : 4, 0, 0);
                    int n = t == 0x26 ? d[i++] : len;
                    p.Value = n switch { 0 => null, 1 => (long)d[i], 2 => (long)BitConverter.ToInt16(d, i), 4 => (long)BitConverter.ToInt32(d, i), _ => BitConverter.ToInt64(d, i) };
                    i += n; break;
                }
            case 0x68: case 0x32:
                {
                    if (t == 0x68) i++;
                    p.Type = (TK.Bit, 1, 0, 0);
                    int n = t == 0x68 ? d[i++] : 1;
                    p.Value = n == 0 ? null : (long)d[i]; i += n; break;
                }
            case 0x6D: case 0x3E: case 0x3B:
                {
                    if (t == 0x6D) i++;
                    p.Type = (TK.Float, 8, 0, 0);
                    int n = t == 0x6D ? d[i++] : t == 0x3E ? 8 : 4;
                    p.Value = n == 0 ? null : n == 4 ? (double)BitConverter.ToSingle(d, i) : BitConverter.ToDouble(d, i); i += n; break;
                }
            case 0x6E: case 0x3C: case 0x7A:
                {
                    if (t == 0x6E) i++;
                    p.Type = (TK.Decimal, 0, 19, 4);
                    int n = t == 0x6E ? d[i++] : t == 0x3C ? 8 : 4;
                    if (n == 8) p.Value = (double)(((long)BitConverter.ToInt32(d, i) << 32) | BitConverter.ToUInt32(d, i + 4)) / 10000.0;
                    else if (n == 4) p.Value = BitConverter.ToInt32(d, i) / 10000.0;
                    i += n; break;
                }
            case 0x6A: case 0x6C:
                {
                    i++; int prec = d[i++], scale = d[i++];
                    p.Type = (TK.Decimal, 0, prec, scale);
                    int n = d[i++];
                    if (n > 0)
                    {
                        var mag = new BigInteger(d.AsSpan(i + 1, n - 1), isUnsigned: true);
                        // Decimal parameters become doubles here, so digits beyond about 15
                        // significant ones are lost. SQL Server keeps the exact value.
                        double v = (double)mag / Math.Pow(10, scale);
                        p.Value = d[i] == 1 ? v : -v;
                    }
                    i += n; break;
                }
            case 0x6F: case 0x3D: case 0x3A:
                {
                    if (t == 0x6F) i++;
                    p.Type = (TK.DateTime, 8, 0, 0);
                    int n = t == 0x6F ? d[i++] : t == 0x3D ? 8 : 4;
                    var b = new DateTime(1900, 1, 1);
                    if (n == 8) p.Value = b.AddDays(BitConverter.ToInt32(d, i)).AddMilliseconds(BitConverter.ToUInt32(d, i + 4) / 0.3);
                    else if (n == 4) p.Value = b.AddDays(BitConverter.ToUInt16(d, i)).AddMinutes(BitConverter.ToUInt16(d, i + 2));
                    i += n; break;
                }
            case 0x28: case 0x29: case 0x2A: case 0x2B:
                {
                    byte scale = t == 0x28 ? (byte)0 : d[i++];
                    p.Type = (TK.DateTime, 8, 0, 0);
                    int n = d[i++];
                    if (n > 0)
                    {
                        int tl = t == 0x28 ? 0 : scale <= 2 ? 3 : scale <= 4 ? 4 : 5;
                        long ticks = 0;
                        for (int k = tl - 1; k >= 0; k--) ticks = (ticks << 8) | d[i + k];
                        var time = TimeSpan.FromTicks(ticks * (long)Math.Pow(10, 7 - scale));
                        if (t == 0x29) p.Value = new DateTime(1900, 1, 1) + time;
                        else { int days = d[i + tl] | d[i + tl + 1] << 8 | d[i + tl + 2] << 16; p.Value = new DateTime(1, 1, 1).AddDays(days) + time; }
                    }
                    i += n; break;
                }
            case 0x24:
                {
                    i++; int n = d[i++];
                    p.Type = (TK.NVarChar, 36, 0, 0);
                    p.Value = n == 0 ? null : new Guid(d.AsSpan(i, 16)).ToString(); i += n; break;
                }
            case 0xE7: case 0xEF: case 0xA7: case 0xAF: case 0xA5: case 0xAD:
                {
                    int max = U16(ref i);
                    bool chars = t is 0xE7 or 0xEF or 0xA7 or 0xAF, uni = t is 0xE7 or 0xEF;
                    if (chars) i += 5;
                    p.Type = !chars ? (TK.VarBinaryMax, 0, 0, 0) : max == 0xFFFF ? (TK.NVarCharMax, 0, 0, 0) : (TK.NVarChar, Math.Max(1, uni ? max / 2 : max), 0, 0);
                    byte[] raw;
                    if (max == 0xFFFF)
                    {
                        ulong total = BitConverter.ToUInt64(d, i); i += 8;
                        if (total == ulong.MaxValue) raw = null;
                        else
                        {
                            var ms = new MemoryStream();
                            while (true) { int cl = (int)BitConverter.ToUInt32(d, i); i += 4; if (cl == 0) break; ms.Write(d, i, cl); i += cl; }
                            raw = ms.ToArray();
                        }
                    }
                    else
                    {
                        int n = U16(ref i);
                        if (n == 0xFFFF) raw = null; else { raw = d.AsSpan(i, n).ToArray(); i += n; }
                    }
                    // Non-Unicode strings are decoded as Latin-1, and the collation bytes skipped
                    // above are ignored. SQL Server decodes them with the code page of that
                    // collation.
                    p.Value = raw == null ? null : !chars ? raw : uni ? Encoding.Unicode.GetString(raw) : Encoding.Latin1.GetString(raw);
                    break;
                }
            case 0x23: case 0x63: case 0x22:
                {
                    i += 4; if (t != 0x22) i += 5;
                    p.Type = t == 0x22 ? (TK.VarBinaryMax, 0, 0, 0) : (TK.NVarCharMax, 0, 0, 0);
                    int n = BitConverter.ToInt32(d, i); i += 4;
                    if (n < 0) { p.Value = null; break; }
                    var raw = d.AsSpan(i, n).ToArray(); i += n;
                    p.Value = t == 0x22 ? raw : t == 0x63 ? Encoding.Unicode.GetString(raw) : Encoding.Latin1.GetString(raw);
                    break;
                }
            default:
                throw new SqlError($"Parameter type 0x{t:X2} is not supported by this stand-in.");
        }
        return p;
    }
}
