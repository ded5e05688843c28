// Stand-in for SQL Server, not SQL Server: a small server on 127.0.0.1 that speaks SQL Server's TDS protocol
// to the program's SqlClient and does the work in a SQLite database file (Microsoft.Data.Sqlite). Each batch
// is parsed with ScriptDom; the procedural T-SQL is run by Session and the queries are translated to SQLite
// by Translator. When the database file is new, the T-SQL script given on the command line creates it.
//
//   dotnet SqlServerStandIn.dll --port 1433 --db rrhh.db --script 001_RRHH/sql/RRHH.sql [--name RRHH] [--verbose]
using System.Net;
using System.Net.Sockets;

namespace SqlServerStandIn;

public static class Program
{
    public static bool Verbose;

    public static int Main(string[] args)
    {
        int port = 1433;
        string dbPath = "rrhh.db", script = null, name = "RRHH";
        for (int i = 0; i < args.Length; i++)
        {
            string Next() => i + 1 < args.Length ? args[++i] : throw new ArgumentException($"{args[i]} needs a value");
            switch (args[i])
            {
                case "--port": port = int.Parse(Next()); break;
                case "--db": dbPath = Next(); break;
                case "--script": script = Next(); break;
                case "--name": name = Next(); break;
                case "--verbose": Verbose = true; break;
                default:
                    Console.Error.WriteLine("usage: SqlServerStandIn [--port 1433] [--db file.db] [--script file.sql] [--name RRHH] [--verbose]");
                    return 2;
            }
        }
        bool isNew = !File.Exists(dbPath) || new FileInfo(dbPath).Length == 0;
        var db = new Database(Path.GetFullPath(dbPath), name);
        using (var boot = new Session(db, name, "boot")) db.Load(boot.Conn);
        if (isNew && script != null)
        {
            int errors = db.RunScript(script);
            Console.Error.WriteLine($"database {dbPath} created from {script}" + (errors > 0 ? $" with {errors} error(s)" : ""));
        }
        var listener = new TcpListener(IPAddress.Loopback, port);
        listener.Start();
        Console.WriteLine($"SQL Server stand-in listening on 127.0.0.1:{port}, database {dbPath}");
        while (true)
        {
            var client = listener.AcceptTcpClient();
            client.NoDelay = true;
            var conn = new TdsConnection(client, db);
            new Thread(conn.Run) { IsBackground = true }.Start();
        }
    }
}
