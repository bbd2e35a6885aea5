// Test helper: the connection string of the database stand-in (stubs/SqlServer), read from its
// appsettings.json (port, first SQL login, database), always on this machine's loopback address.
using System;
using System.IO;
using System.Text.RegularExpressions;

namespace Suite.Tests.CS
{
    public static class TestDb
    {
        /// <summary>
        /// The value is built once, on first use of the class. If the file is missing, the
        /// FileNotFoundException surfaces wrapped in a TypeInitializationException.
        /// </summary>
        public static readonly string ConnectionString = Build();

        static string Build()
        {
            string dir = AppDomain.CurrentDomain.BaseDirectory;
            // The loop walks up from the output directory one parent at a time. GetDirectoryName
            // returns null above the root, which ends the search.
            while (dir != null && !File.Exists(Path.Combine(dir, "stubs", "SqlServer", "appsettings.json")))
                dir = Path.GetDirectoryName(dir.TrimEnd(Path.DirectorySeparatorChar));
            if (dir == null) throw new FileNotFoundException("stubs/SqlServer/appsettings.json not found above " + AppDomain.CurrentDomain.BaseDirectory);
            string json = File.ReadAllText(Path.Combine(dir, "stubs", "SqlServer", "appsettings.json"));
            // Regular expressions pull the values out of the raw JSON text, and a key that is not
            // found yields an empty string.
            string port = Regex.Match(json, "\"Port\"\\s*:\\s*(\\d+)").Groups[1].Value;
            string db = Regex.Match(json, "\"Database\"\\s*:\\s*\"([^\"]*)\"").Groups[1].Value;
            // Only the first entry of the Logins object is used: its key becomes the user and its
            // value the password.
            var login = Regex.Match(json, "\"Logins\"\\s*:\\s*\\{\\s*\"([^\"]*)\"\\s*:\\s*\"([^\"]*)\"");
            return "Server=127.0.0.1," + port + ";Database=" + db + ";User ID=" + login.Groups[1].Value + ";Password=" + login.Groups[2].Value;
        }
    }
}
