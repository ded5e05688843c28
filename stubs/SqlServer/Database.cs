// Part of the stand-in for SQL Server (not SQL Server): the database file (SQLite) and its catalog.
// The declared T-SQL type of every column, the defaults, the keys, and the text of the procedures,
// functions and views are kept in the side table __catalog, so that results carry SQL Server's types.
using System.Globalization;
using System.Text.Json;
using Microsoft.Data.Sqlite;
using Microsoft.SqlServer.TransactSql.ScriptDom;

namespace SqlServerStandIn;

public sealed class ColumnInfo
{
    public string Name { get; set; }
    public string Type { get; set; }          // T-SQL type, e.g. "decimal(18,2)"
    public bool Nullable { get; set; } = true;
    public string Default { get; set; }       // T-SQL expression text
    public bool Identity { get; set; }
    public long Seed { get; set; } = 1;
    public long Increment { get; set; } = 1;
    TType t;
    public TType T => t ??= TType.Parse(Type);
}

public sealed class TableInfo
{
    public string Name { get; set; }
    public List<ColumnInfo> Columns { get; set; } = new();
    public string PkName { get; set; }
    public List<string> PkColumns { get; set; } = new();
    public Dictionary<string, List<string>> Uniques { get; set; } = new();
    public bool Temp;
    public ColumnInfo Col(string name) => Columns.FirstOrDefault(c => string.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase));
    public string SqlName => Name;
}

public sealed class Module
{
    public string Name, Kind, Text;   // Kind: P procedure, FN scalar function, V view
    TSqlStatement def;
    public TSqlStatement Def
    {
        get
        {
            if (def != null) return def;
            var parser = new TSql170Parser(true);
            var frag = parser.Parse(new StringReader(Text), out var errs);
            if (errs.Count > 0) throw new TsqlException(102, errs[0].Message);
            def = ((TSqlScript)frag).Batches[0].Statements[0];
            return def;
        }
    }
}

public sealed class Database
{
    public readonly string Path, Name;
    public readonly Dictionary<string, TableInfo> Tables = new(StringComparer.OrdinalIgnoreCase);
    public readonly Dictionary<string, Module> Modules = new(StringComparer.OrdinalIgnoreCase);
    public readonly object Lock = new();

    public Database(string path, string name) { Path = path; Name = name; }

    public static readonly CompareInfo Cmp = CultureInfo.InvariantCulture.CompareInfo;
    public const CompareOptions CI = CompareOptions.IgnoreCase | CompareOptions.IgnoreKanaType | CompareOptions.IgnoreWidth;

    public static int Collate(string a, string b) => Cmp.Compare(a.TrimEnd(' '), b.TrimEnd(' '), CI);

    public SqliteConnection Open(Session s)
    {
        var c = new SqliteConnection(new SqliteConnectionStringBuilder { DataSource = Path, Pooling = false, DefaultTimeout = 30 }.ToString());
        c.Open();
        c.CreateCollation("TSQL", (a, b) => Collate(a, b));
        Functions.Register(c, s);
        using (var k = c.CreateCommand())
        {
            k.CommandText = "PRAGMA journal_mode=WAL; PRAGMA busy_timeout=10000; PRAGMA synchronous=NORMAL; " +
                            "CREATE TABLE IF NOT EXISTS __catalog(name TEXT PRIMARY KEY COLLATE NOCASE, kind TEXT, def TEXT)";
            k.ExecuteNonQuery();
        }
        return c;
    }

    public void Load(SqliteConnection c)
    {
        lock (Lock)
        {
            Tables.Clear(); Modules.Clear();
            using var k = c.CreateCommand();
            k.CommandText = "SELECT name, kind, def FROM __catalog";
            using var r = k.ExecuteReader();
            while (r.Read())
            {
                string name = r.GetString(0), kind = r.GetString(1), def = r.GetString(2);
                if (kind == "U") Tables[name] = JsonSerializer.Deserialize<TableInfo>(def);
                else Modules[name] = new Module { Name = name, Kind = kind, Text = def };
            }
        }
    }

    public void SaveTable(SqliteConnection c, TableInfo t)
    {
        lock (Lock) Tables[t.Name] = t;
        Save(c, t.Name, "U", JsonSerializer.Serialize(t));
    }

    public void SaveModule(SqliteConnection c, Module m)
    {
        lock (Lock) Modules[m.Name] = m;
        Save(c, m.Name, m.Kind, m.Text);
    }

    public void Remove(SqliteConnection c, string name)
    {
        lock (Lock) { Tables.Remove(name); Modules.Remove(name); }
        using var k = c.CreateCommand();
        k.CommandText = "DELETE FROM __catalog WHERE name = $n";
        k.Parameters.AddWithValue("$n", name);
        k.ExecuteNonQuery();
    }

    static void Save(SqliteConnection c, string name, string kind, string def)
    {
        using var k = c.CreateCommand();
        k.CommandText = "INSERT OR REPLACE INTO __catalog(name, kind, def) VALUES ($n, $k, $d)";
        k.Parameters.AddWithValue("$n", name);
        k.Parameters.AddWithValue("$k", kind);
        k.Parameters.AddWithValue("$d", def);
        k.ExecuteNonQuery();
    }

    public TableInfo Table(string name) { lock (Lock) return Tables.TryGetValue(name, out var t) ? t : null; }
    public Module Module(string name) { lock (Lock) return Modules.TryGetValue(name, out var m) ? m : null; }

    // Runs a T-SQL script file (batches separated by GO lines) on a new database.
    public int RunScript(string file)
    {
        var text = File.ReadAllText(file);
        var batches = new List<(int line, string sql)>();
        var sb = new System.Text.StringBuilder();
        int lineNo = 0, start = 1;
        foreach (var line in text.Split('\n'))
        {
            lineNo++;
            if (System.Text.RegularExpressions.Regex.IsMatch(line, @"^\s*GO\s*(--.*)?$", System.Text.RegularExpressions.RegexOptions.IgnoreCase))
            {
                batches.Add((start, sb.ToString())); sb.Clear(); start = lineNo + 1;
            }
            else sb.Append(line).Append('\n');
        }
        if (sb.ToString().Trim().Length > 0) batches.Add((start, sb.ToString()));
        int errors = 0;
        using var s = new Session(this, Name, "script");
        foreach (var (line, sql) in batches)
        {
            if (sql.Trim().Length == 0) continue;
            var sink = new NullSink();
            s.ExecuteBatch(sql, sink, null);
            foreach (var e in sink.Errors) { errors++; Console.Error.WriteLine($"{file}: batch at line {line}: {e}"); }
        }
        return errors;
    }
}
