// Database stand-in (not the real server): a TDS listener on 127.0.0.1 that runs the suite's
// T-SQL on SQLite. Settings: appsettings.json beside SqlServer.csproj (or --settings FILE).
// A new data file is built from db/*.sql (schema.sql, data.sql, then the others).
using System.Net;
using System.Net.Sockets;
using System.Text.Json;
using System.Text.RegularExpressions;

namespace SqlServer;

sealed class Settings
{
    public int Port { get; set; } = 1433;
    public Dictionary<string, string> Logins { get; set; } = new();
    public string Database { get; set; } = "suite";
    public string DataDirectory { get; set; } = "data";
    public string SchemaDirectory { get; set; } = "../../db";
    public string DateFormat { get; set; } = "dmy";
    public string ServerName { get; set; } = "STANDIN";
    public bool Verbose { get; set; }
}

static class Program
{
    static string FindSettings(string[] args)
    {
        int k = Array.IndexOf(args, "--settings");
        if (k >= 0 && k + 1 < args.Length) return Path.GetFullPath(args[k + 1]);
        for (var d = new DirectoryInfo(AppContext.BaseDirectory); d != null; d = d.Parent)
            if (File.Exists(Path.Combine(d.FullName, "appsettings.json")) && File.Exists(Path.Combine(d.FullName, "SqlServer.csproj")))
                return Path.Combine(d.FullName, "appsettings.json");
        return Path.GetFullPath("stubs/SqlServer/appsettings.json");
    }

    static int Main(string[] args)
    {
        string file = FindSettings(args);
        var cfg = JsonSerializer.Deserialize<Settings>(File.ReadAllText(file), new JsonSerializerOptions { PropertyNameCaseInsensitive = true });
        string home = Path.GetDirectoryName(file);
        Engine.DataDir = Path.GetFullPath(Path.Combine(home, cfg.DataDirectory));
        Engine.DbDir = Path.GetFullPath(Path.Combine(home, cfg.SchemaDirectory));
        Functions.DateOrder = cfg.DateFormat;
        Directory.CreateDirectory(Engine.DataDir);
        string main = Path.Combine(Engine.DataDir, "main.db");
        // a new data file, or db/ changed since it was built: build it afresh from db/
        string built = Path.Combine(Engine.DataDir, "built.txt");
        bool stale = !File.Exists(built) || SqlFiles().Any(f => File.GetLastWriteTimeUtc(f) > File.GetLastWriteTimeUtc(built));
        if (!File.Exists(main) || stale)
        {
            foreach (var f in Directory.GetFiles(Engine.DataDir)) File.Delete(f);
            try { Build(); File.WriteAllText(built, "built from db/ at " + DateTime.UtcNow.ToString("o")); }
            catch (Exception e)
            {
                Console.Error.WriteLine("Building the database from db/ failed: " + e.Message);
                foreach (var f in Directory.GetFiles(Engine.DataDir, "*.db*")) File.Delete(f);
                return 1;
            }
        }
        // Global ##temp tables are kept until the next start, unlike SQL Server, which drops one
        // when the session that made it ends and no other session still uses it.
        using (var e = new Engine())
        {
            // global ##temp tables live in the main file; none outlives a restart
            using var c = e.Conn.CreateCommand();
            c.CommandText = "SELECT name FROM sqlite_master WHERE type = 'table' AND name LIKE '##%'";
            var names = new List<string>();
            using (var r = c.ExecuteReader()) while (r.Read()) names.Add(r.GetString(0));
            foreach (var n in names) { c.CommandText = $"DROP TABLE \"{n}\""; c.ExecuteNonQuery(); }
        }
        var listener = new TcpListener(IPAddress.Loopback, cfg.Port);
        listener.Start();
        Console.WriteLine($"SqlServer stand-in listening on 127.0.0.1:{cfg.Port}, data in {Engine.DataDir}");
        while (true)
        {
            var client = listener.AcceptTcpClient();
            client.NoDelay = true;
            new Thread(() => { using (client) new TdsConnection(client.GetStream(), cfg).Run(); }) { IsBackground = true }.Start();
        }
    }

    // db/schema.sql, db/data.sql, then the other db/*.sql files by name.
    static IEnumerable<string> SqlFiles() => Directory.Exists(Engine.DbDir)
        ? Directory.GetFiles(Engine.DbDir, "*.sql").OrderBy(f => Path.GetFileName(f) switch { "schema.sql" => "0", "data.sql" => "1", var n => "2" + n }, StringComparer.Ordinal)
        : Enumerable.Empty<string>();

    // Runs the db/ files, batch by batch (GO lines split them).
    static void Build()
    {
        using var e = new Engine();
        Console.WriteLine($"Building the database from {Engine.DbDir}");
        // The sysobjects view holds only tables, views and procedures, typed U, V and P; SQL
        // Server's also lists constraints, triggers, functions and system objects.
        using (var c = e.Conn.CreateCommand())
        {
            // __procs itself is made by Engine.Open
            c.CommandText = "PRAGMA journal_mode = WAL; " +
                "CREATE VIEW IF NOT EXISTS sysobjects AS SELECT name, 'U' AS xtype, 'U' AS type FROM sqlite_master WHERE type = 'table' " +
                "UNION ALL SELECT name, 'V', 'V' FROM sqlite_master WHERE type = 'view' UNION ALL SELECT name, 'P', 'P' FROM __procs;";
            c.ExecuteNonQuery();
        }
        foreach (var path in SqlFiles())
        {
            string name = Path.GetFileName(path);
            // A line reading GO 3 does not split here, unlike sqlcmd, where GO n ends the batch
            // and runs it n times.
            foreach (var batch in Regex.Split(File.ReadAllText(path), @"^\s*GO\s*$", RegexOptions.Multiline | RegexOptions.IgnoreCase))
            {
                if (batch.Trim().Length == 0) continue;
                try { e.RunBatch(batch, new Scope()); }
                catch (Exception x) { throw new Exception($"{name}: {x.Message}\n{batch.Trim()[..Math.Min(200, batch.Trim().Length)]}"); }
            }
        }
    }
}
