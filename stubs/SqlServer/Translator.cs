// Part of the stand-in for SQL Server (not SQL Server): translates T-SQL queries and data changes (parsed by
// ScriptDom) into SQLite SQL, with the static T-SQL type of every expression, so that dates, numbers and
// strings compare, add and convert as SQL Server does them (DATEFORMAT dmy, case- and trailing-blank-
// insensitive comparison, + as addition or concatenation by type). Variables are bound as parameters.
using System.Text;
using Microsoft.Data.Sqlite;
using Microsoft.SqlServer.TransactSql.ScriptDom;

namespace SqlServerStandIn;

public sealed class X
{
    public string S;
    public TType T;
    public X(string s, TType t) { S = s; T = t; }
}

public sealed class QueryResult
{
    public string Sql;
    public List<Col> Cols;
}

public sealed class Source
{
    public string Alias;       // name used to qualify columns in the SQL
    public string Name;        // table or alias name as the query knows it
    public string TableName;   // base table name (for matching a qualifier by table name)
    public List<Col> Cols;
}

public sealed class Scope
{
    public Scope Parent;
    public List<Source> Sources = new();
    public List<Col> SelectCols;    // for ORDER BY aliases
    public Scope(Scope parent) { Parent = parent; }
}

public sealed class Translator
{
    readonly Session s;
    readonly List<SqliteParameter> pars = new();
    int pn;

    public Translator(Session session) { s = session; }

    public static string Q(string id) => "\"" + id.Replace("\"", "\"\"") + "\"";
    static string Lit(string v) => "'" + v.Replace("'", "''") + "'";
    static string TS(TType t) => Lit(t.ToString());

    public static string Text(TSqlFragment f)
    {
        var sb = new StringBuilder();
        for (int i = f.FirstTokenIndex; i <= f.LastTokenIndex; i++) sb.Append(f.ScriptTokenStream[i].Text);
        return sb.ToString();
    }

    string Bind(object v)
    {
        string n = "@p" + (pn++);
        pars.Add(new SqliteParameter(n, v ?? DBNull.Value));
        return n;
    }

    // ------------------------------------------------------------------ running SQL
    SqliteCommand Cmd(string sql)
    {
        var k = s.Conn.CreateCommand();
        k.CommandText = sql;
        foreach (var p in pars) k.Parameters.Add(new SqliteParameter(p.ParameterName, p.Value));
        return k;
    }

    public List<object[]> Rows(string sql)
    {
        var res = new List<object[]>();
        try
        {
            using var k = Cmd(sql);
            using var r = k.ExecuteReader();
            while (r.Read())
            {
                var row = new object[r.FieldCount];
                for (int i = 0; i < row.Length; i++) { var v = r.GetValue(i); row[i] = v is DBNull ? null : v; }
                res.Add(row);
            }
        }
        catch (SqliteException e) { throw Map(e, sql); }
        return res;
    }

    public int Execute(string sql)
    {
        try
        {
            using var k = Cmd(sql);
            return k.ExecuteNonQuery();
        }
        catch (SqliteException e) { throw Map(e, sql); }
    }

    TsqlException Map(SqliteException e, string sql)
    {
        if (Session.PendingError != null) { var p = Session.PendingError; Session.PendingError = null; return p; }
        string m = e.Message;
        if (Program.Verbose) Console.Error.WriteLine($"sqlite error: {m}\n  in: {sql}");
        var um = System.Text.RegularExpressions.Regex.Match(m, @"(UNIQUE|PRIMARY KEY) constraint failed: (\w+)\.");
        if (um.Success)
        {
            var t = s.Db.Table(um.Groups[2].Value);
            string pk = t?.PkName ?? ("PK_" + um.Groups[2].Value);
            return new TsqlException(2627, $"Violation of PRIMARY KEY constraint '{pk}'. Cannot insert duplicate key in object 'dbo.{t?.Name ?? um.Groups[2].Value}'.", 14, true);
        }
        var nm = System.Text.RegularExpressions.Regex.Match(m, @"NOT NULL constraint failed: (\w+)\.(\w+)");
        if (nm.Success)
            return new TsqlException(515, $"Cannot insert the value NULL into column '{nm.Groups[2].Value}', table '{s.DbName}.dbo.{nm.Groups[1].Value}'; column does not allow nulls. {(sql.TrimStart().StartsWith("UPDATE") ? "UPDATE" : "INSERT")} fails.", 16, true);
        var nt = System.Text.RegularExpressions.Regex.Match(m, @"no such table: (\S+)");
        if (nt.Success) return new TsqlException(208, $"Invalid object name '{nt.Groups[1].Value}'.");
        var nc = System.Text.RegularExpressions.Regex.Match(m, @"no such column: (\S+)");
        if (nc.Success) return new TsqlException(207, $"Invalid column name '{nc.Groups[1].Value.Split('.').Last()}'.");
        if (m.Contains("database is locked") || m.Contains("SQLITE_BUSY"))
            return new TsqlException(1222, "Lock request time out period exceeded.");
        return new TsqlException(50000, "SQL stand-in: " + m);
    }

    // ------------------------------------------------------------------ names
    public TableInfo FindTable(SchemaObjectName n)
    {
        string name = n.BaseIdentifier.Value;
        if (name.StartsWith("#")) return s.TempTables.TryGetValue(name, out var tt) ? tt : null;
        return s.Db.Table(name);
    }

    public TableInfo ResolveTable(SchemaObjectName n) =>
        FindTable(n) ?? throw new TsqlException(208, $"Invalid object name '{n.BaseIdentifier.Value}'.");

    public string TableSql(TableInfo t) => t.Temp ? "temp." + Q(t.Name) : Q(t.Name);

    // ------------------------------------------------------------------ queries
    public QueryResult Query(QueryExpression qe, Scope outer, bool forceAliases = false, bool assignment = false)
    {
        switch (qe)
        {
            case QuerySpecification qs: return Spec(qs, outer, forceAliases, assignment);
            case QueryParenthesisExpression qp:
                {
                    var inner = Query(qp.QueryExpression, outer, forceAliases);
                    if (qp.OrderByClause == null && qp.OffsetClause == null) return inner;
                    return new QueryResult { Sql = "SELECT * FROM (" + inner.Sql + ")" + OrderBy(qp.OrderByClause, null, inner.Cols), Cols = inner.Cols };
                }
            case BinaryQueryExpression bq:
                {
                    var l = Query(bq.FirstQueryExpression, outer, forceAliases);
                    var r = Query(bq.SecondQueryExpression, outer, forceAliases);
                    if (l.Cols.Count != r.Cols.Count)
                        throw new TsqlException(205, "All queries combined using a UNION, INTERSECT or EXCEPT operator must have an equal number of expressions in their target lists.");
                    string op = bq.BinaryQueryExpressionType switch
                    {
                        BinaryQueryExpressionType.Union => bq.All ? " UNION ALL " : " UNION ",
                        BinaryQueryExpressionType.Except => " EXCEPT ",
                        _ => " INTERSECT "
                    };
                    var cols = l.Cols.Select((c, i) => new Col(c.Name, Wider(c.Type, r.Cols[i].Type))).ToList();
                    string Member(QueryResult q, QueryExpression e) => e is QuerySpecification { TopRowFilter: not null } || e is QuerySpecification { OrderByClause: not null } ? "SELECT * FROM (" + q.Sql + ")" : q.Sql;
                    string sql = Member(l, bq.FirstQueryExpression) + op + Member(r, bq.SecondQueryExpression);
                    if (bq.OrderByClause != null) sql += OrderBy(bq.OrderByClause, null, cols);
                    return new QueryResult { Sql = sql, Cols = cols };
                }
        }
        throw new TsqlException(50000, $"Query {qe.GetType().Name} is not supported by this SQL Server stand-in.");
    }

    static TType Wider(TType a, TType b)
    {
        if (!a.IsKnown) return b;
        if (!b.IsKnown) return a;
        if (a.IsString && b.IsString)
        {
            int len = a.Len < 0 || b.Len < 0 ? -1 : Math.Max(a.Len, b.Len);
            return new TType(a.IsUnicode || b.IsUnicode ? K.NVarChar : K.VarChar, len);
        }
        if (a.Kind == K.Decimal && b.Kind == K.Decimal || a.IsExact && b.IsExact && (a.Kind == K.Decimal || b.Kind == K.Decimal))
        {
            var (p1, s1) = a.PS; var (p2, s2) = b.PS;
            int sc = Math.Max(s1, s2);
            return TType.Dec(Math.Min(38, Math.Max(p1 - s1, p2 - s2) + sc), sc);
        }
        return a.Precedence >= b.Precedence ? a : b;
    }

    QueryResult Spec(QuerySpecification qs, Scope outer, bool forceAliases, bool assignment = false)
    {
        var sc = new Scope(outer);
        string from = qs.FromClause != null ? " FROM " + string.Join(", ", qs.FromClause.TableReferences.Select(t => TableRef(t, sc))) : "";
        var parts = new List<string>();
        var cols = new List<Col>();
        foreach (var el in qs.SelectElements)
        {
            switch (el)
            {
                case SelectStarExpression star:
                    {
                        string qual = star.Qualifier?.Identifiers.Last().Value;
                        var srcs = sc.Sources.Where(x => qual == null || Matches(x, qual)).ToList();
                        if (srcs.Count == 0) throw new TsqlException(107, $"The column prefix '{qual}' does not match with a table name or alias name used in the query.");
                        foreach (var src in srcs)
                            foreach (var c in src.Cols)
                            {
                                string al = forceAliases ? "c" + cols.Count : c.Name;
                                parts.Add($"{Q(src.Alias)}.{Q(c.Name)} AS {Q(al)}");
                                cols.Add(new Col(c.Name, c.Type));
                            }
                        break;
                    }
                case SelectScalarExpression se:
                    {
                        var x = E(se.Expression, sc);
                        string name = se.ColumnName?.Value ?? (se.Expression is ColumnReferenceExpression cr && cr.ColumnType == ColumnType.Regular ? cr.MultiPartIdentifier.Identifiers.Last().Value : "");
                        string al = forceAliases ? "c" + cols.Count : name;
                        parts.Add(al.Length > 0 ? $"{x.S} AS {Q(al)}" : x.S);
                        cols.Add(new Col(name, x.T));
                        break;
                    }
                case SelectSetVariable sv:
                    {
                        if (!assignment) throw new TsqlException(141, "A SELECT statement that assigns a value to a variable must not be combined with data-retrieval operations.");
                        var x = E(sv.Expression, sc);
                        parts.Add(x.S);
                        cols.Add(new Col("", x.T));
                        break;
                    }
            }
        }
        sc.SelectCols = cols;
        var sb = new StringBuilder("SELECT ");
        if (qs.UniqueRowFilter == UniqueRowFilter.Distinct) sb.Append("DISTINCT ");
        sb.Append(string.Join(", ", parts));
        sb.Append(from);
        if (qs.WhereClause != null) sb.Append(" WHERE ").Append(B(qs.WhereClause.SearchCondition, sc));
        if (qs.GroupByClause != null)
            sb.Append(" GROUP BY ").Append(string.Join(", ", qs.GroupByClause.GroupingSpecifications.Select(g =>
                g is ExpressionGroupingSpecification eg ? Collated(E(eg.Expression, sc)) : throw new TsqlException(50000, "GROUP BY form not supported."))));
        if (qs.HavingClause != null) sb.Append(" HAVING ").Append(B(qs.HavingClause.SearchCondition, sc));
        if (qs.OrderByClause != null) sb.Append(OrderBy(qs.OrderByClause, sc, cols));
        if (qs.TopRowFilter != null)
        {
            if (qs.TopRowFilter.Percent) throw new TsqlException(50000, "TOP PERCENT is not supported by this SQL Server stand-in.");
            sb.Append(" LIMIT ").Append(E(qs.TopRowFilter.Expression, sc).S);
        }
        else if (qs.OffsetClause != null)
            sb.Append(" LIMIT ").Append(E(qs.OffsetClause.FetchExpression, sc).S).Append(" OFFSET ").Append(E(qs.OffsetClause.OffsetExpression, sc).S);
        return new QueryResult { Sql = sb.ToString(), Cols = cols };
    }

    static string Collated(X x) => x.T.IsString ? x.S + " COLLATE TSQL" : x.S;

    string OrderBy(OrderByClause ob, Scope sc, List<Col> cols)
    {
        if (ob == null) return "";
        var items = new List<string>();
        foreach (var el in ob.OrderByElements)
        {
            string sql; TType t;
            int ai = -1;
            // Under a UNION a qualified name (RH.CODAFECTADA) orders by the first select's column of that name.
            if (el.Expression is ColumnReferenceExpression cr && (cr.MultiPartIdentifier.Identifiers.Count == 1 || sc == null))
                ai = cols.FindIndex(c => Eq(c.Name, cr.MultiPartIdentifier.Identifiers[cr.MultiPartIdentifier.Identifiers.Count - 1].Value));
            if (ai >= 0 && (sc == null || !TryColumn((ColumnReferenceExpression)el.Expression, sc, out _) || cols.Count(c => Eq(c.Name, cols[ai].Name)) == 1))
            {
                sql = sc == null ? (ai + 1).ToString() : Q(cols[ai].Name); t = cols[ai].Type;
                if (sc != null && t.IsString) sql += " COLLATE TSQL";
            }
            else if (el.Expression is IntegerLiteral il) { sql = il.Value; t = TType.Int; }
            else
            {
                if (sc == null) throw new TsqlException(104, "ORDER BY items must appear in the select list if the statement contains a UNION, INTERSECT or EXCEPT operator.");
                var x = E(el.Expression, sc); sql = Collated(x); t = x.T;
            }
            items.Add(sql + (el.SortOrder == SortOrder.Descending ? " DESC" : ""));
        }
        return " ORDER BY " + string.Join(", ", items);
    }

    static bool Eq(string a, string b) => a != null && b != null && string.Equals(a, b, StringComparison.OrdinalIgnoreCase);

    string TableRef(TableReference tr, Scope sc)
    {
        switch (tr)
        {
            case NamedTableReference nt:
                {
                    string name = nt.SchemaObject.BaseIdentifier.Value;
                    string alias = nt.Alias?.Value ?? name;
                    var ti = FindTable(nt.SchemaObject);
                    if (ti == null)
                    {
                        var view = s.Db.Module(name);
                        if (view != null && view.Kind == "V")
                        {
                            var vq = Query(((ViewStatementBody)view.Def).SelectStatement.QueryExpression, null);
                            sc.Sources.Add(new Source { Alias = alias, Name = alias, TableName = name, Cols = vq.Cols });
                            return $"({vq.Sql}) AS {Q(alias)}";
                        }
                        if (name.Equals("sysobjects", StringComparison.OrdinalIgnoreCase) || name.Equals("objects", StringComparison.OrdinalIgnoreCase) || name.Equals("tables", StringComparison.OrdinalIgnoreCase))
                        {
                            var cols = new List<Col> { new("name", TType.NVarChar(128)), new("id", TType.Int), new("object_id", TType.Int), new("xtype", new TType(K.Char, 2)), new("type", new TType(K.Char, 2)) };
                            sc.Sources.Add(new Source { Alias = alias, Name = alias, TableName = name, Cols = cols });
                            return $"(SELECT name, t_object_id(name) AS id, t_object_id(name) AS object_id, CASE kind WHEN 'U' THEN 'U ' WHEN 'FN' THEN 'FN' WHEN 'V' THEN 'V ' ELSE 'P ' END AS xtype, CASE kind WHEN 'U' THEN 'U ' WHEN 'FN' THEN 'FN' WHEN 'V' THEN 'V ' ELSE 'P ' END AS type FROM __catalog) AS {Q(alias)}";
                        }
                        throw new TsqlException(208, $"Invalid object name '{name}'.");
                    }
                    sc.Sources.Add(new Source { Alias = alias, Name = alias, TableName = ti.Name, Cols = ti.Columns.Select(c => new Col(c.Name, c.T)).ToList() });
                    return $"{TableSql(ti)} AS {Q(alias)}";
                }
            case QualifiedJoin qj:
                {
                    string l = TableRef(qj.FirstTableReference, sc), r = TableRef(qj.SecondTableReference, sc);
                    string j = qj.QualifiedJoinType switch
                    {
                        QualifiedJoinType.LeftOuter => " LEFT JOIN ", QualifiedJoinType.RightOuter => " RIGHT JOIN ",
                        QualifiedJoinType.FullOuter => " FULL JOIN ", _ => " INNER JOIN "
                    };
                    return l + j + r + " ON " + B(qj.SearchCondition, sc);
                }
            case UnqualifiedJoin uj:
                {
                    if (uj.UnqualifiedJoinType != UnqualifiedJoinType.CrossJoin) throw new TsqlException(50000, "APPLY is not supported by this SQL Server stand-in.");
                    return TableRef(uj.FirstTableReference, sc) + " CROSS JOIN " + TableRef(uj.SecondTableReference, sc);
                }
            case JoinParenthesisTableReference jp: return "(" + TableRef(jp.Join, sc) + ")";
            case QueryDerivedTable dt:
                {
                    var q = Query(dt.QueryExpression, sc.Parent);
                    string alias = dt.Alias.Value;
                    var cols = q.Cols;
                    if (dt.Columns.Count > 0) cols = cols.Select((c, i) => new Col(dt.Columns[i].Value, c.Type)).ToList();
                    if (cols.Any(c => c.Name == ""))
                        throw new TsqlException(8155, $"No column name was specified for column {cols.FindIndex(c => c.Name == "") + 1} of '{alias}'.");
                    var inner = Query(dt.QueryExpression, sc.Parent, forceAliases: true);
                    string sel = string.Join(", ", cols.Select((c, i) => $"{Q("c" + i)} AS {Q(c.Name)}"));
                    sc.Sources.Add(new Source { Alias = alias, Name = alias, TableName = alias, Cols = cols });
                    return $"(SELECT {sel} FROM ({inner.Sql})) AS {Q(alias)}";
                }
        }
        throw new TsqlException(50000, $"Table reference {tr.GetType().Name} is not supported by this SQL Server stand-in.");
    }

    // ------------------------------------------------------------------ columns
    bool TryColumn(ColumnReferenceExpression c, Scope sc, out X x)
    {
        x = null;
        var ids = c.MultiPartIdentifier.Identifiers;
        string col = ids.Last().Value;
        string qual = ids.Count >= 2 ? ids[^2].Value : null;
        for (var scope = sc; scope != null; scope = scope.Parent)
        {
            Source found = null; Col fc = null;
            foreach (var src in scope.Sources)
            {
                if (qual != null && !Matches(src, qual)) continue;
                var cc = src.Cols.FirstOrDefault(k => Eq(k.Name, col));
                if (cc == null) continue;
                if (found != null) throw new TsqlException(209, $"Ambiguous column name '{col}'.");
                found = src; fc = cc;
            }
            if (found != null) { x = new X($"{Q(found.Alias)}.{Q(fc.Name)}", fc.Type); return true; }
            if (qual != null && scope.Sources.Any(src => Matches(src, qual))) break;
        }
        return false;
    }

    // A qualifier names a source by its alias, or by its table name when it has no other alias.
    static bool Matches(Source src, string qual) => Eq(src.Name, qual) || (Eq(src.Name, src.TableName) && Eq(src.TableName, qual));

    X Column(ColumnReferenceExpression c, Scope sc)
    {
        if (c.ColumnType == ColumnType.Wildcard) return new X("*", TType.Unknown);
        if (TryColumn(c, sc, out var x)) return x;
        var ids = c.MultiPartIdentifier.Identifiers;
        if (ids.Count >= 2)
        {
            string qual = ids[^2].Value;
            bool known = false;
            for (var scope = sc; scope != null; scope = scope.Parent) known |= scope.Sources.Any(src => Matches(src, qual));
            if (!known) throw new TsqlException(4104, $"The multi-part identifier \"{string.Join(".", ids.Select(i => i.Value))}\" could not be bound.");
        }
        throw new TsqlException(207, $"Invalid column name '{ids.Last().Value}'.");
    }

    // ------------------------------------------------------------------ scalar expressions
    public X E(ScalarExpression e, Scope sc)
    {
        switch (e)
        {
            case ColumnReferenceExpression c: return Column(c, sc);
            case IntegerLiteral il:
                {
                    if (long.TryParse(il.Value, out var l)) return new X(il.Value, l is >= int.MinValue and <= int.MaxValue ? TType.Int : TType.BigInt);
                    return new X(il.Value, TType.Dec(il.Value.Length, 0));
                }
            case NumericLiteral nl:
                {
                    var v = nl.Value; int dot = v.IndexOf('.');
                    int scale = dot < 0 ? 0 : v.Length - dot - 1;
                    int prec = v.Count(char.IsDigit);
                    return new X(v.StartsWith(".") ? "0" + v : v.EndsWith(".") ? v + "0" : v, TType.Dec(Math.Max(prec, scale), scale));
                }
            case RealLiteral rl: return new X(rl.Value, TType.Float);
            case MoneyLiteral ml: return new X(ml.Value.TrimStart('$'), new TType(K.Money));
            case StringLiteral sl:
                return new X(Lit(sl.Value), sl.IsNational ? TType.NVarChar(Math.Max(1, sl.Value.Length)) : TType.VarChar(Math.Max(1, sl.Value.Length)));
            case NullLiteral: return new X("NULL", TType.Null);
            case BinaryLiteral bl: return new X("X'" + bl.Value[2..] + (bl.Value.Length % 2 == 1 ? "0" : "") + "'", new TType(K.VarBinary, Math.Max(1, (bl.Value.Length - 2) / 2)));
            case VariableReference vr:
                {
                    var v = s.GetVar(vr.Name);
                    return new X(Bind(v.Value), v.Type);
                }
            case GlobalVariableExpression gv:
                {
                    string n = gv.Name.ToUpperInvariant();
                    return n switch
                    {
                        "@@FETCH_STATUS" => new X(Bind((long)s.FetchStatus), TType.Int),
                        "@@ROWCOUNT" => new X(Bind(s.RowCount), TType.Int),
                        "@@IDENTITY" => new X(Bind(s.Identity == 0 ? null : s.Identity), TType.Dec(38, 0)),
                        "@@ERROR" => new X(Bind((long)s.LastError), TType.Int),
                        "@@TRANCOUNT" => new X(Bind((long)(s.InTransaction ? 1 : 0)), TType.Int),
                        "@@SPID" => new X("55", new TType(K.SmallInt)),
                        "@@VERSION" => new X(Lit("SQL Server stand-in over SQLite"), TType.NVarChar(300)),
                        "@@SERVERNAME" => new X(Lit("STANDIN"), TType.NVarChar(128)),
                        "@@DATEFIRST" => new X(s.DateFirst.ToString(), new TType(K.TinyInt)),
                        _ => throw new TsqlException(50000, $"{gv.Name} is not supported by this SQL Server stand-in.")
                    };
                }
            case ParenthesisExpression pe: { var x = E(pe.Expression, sc); return new X("(" + x.S + ")", x.T); }
            case UnaryExpression ue:
                {
                    var x = E(ue.Expression, sc);
                    if (x.T.IsString) x = Cast(x, TType.Dec(38, 10));
                    return ue.UnaryExpressionType switch
                    {
                        UnaryExpressionType.Negative => new X("(-" + x.S + ")", x.T),
                        UnaryExpressionType.Positive => x,
                        _ => new X("(~" + x.S + ")", x.T)
                    };
                }
            case BinaryExpression be: return Binary(be, sc);
            case CastCall cc: return Cast(E(cc.Parameter, sc), CastType(cc.DataType));
            case TryCastCall tc: return TryCast(E(tc.Parameter, sc), CastType(tc.DataType), null);
            case ConvertCall cv:
                {
                    var x = E(cv.Parameter, sc);
                    var t = CastType(cv.DataType);
                    return Cast(x, t, cv.Style != null ? E(cv.Style, sc).S : "0");
                }
            case TryConvertCall tcv: return TryCast(E(tcv.Parameter, sc), CastType(tcv.DataType), tcv.Style != null ? E(tcv.Style, sc).S : "0");
            case SearchedCaseExpression sce:
                {
                    var whens = sce.WhenClauses.Select(w => (B(w.WhenExpression, sc), E(w.ThenExpression, sc))).ToList();
                    var els = sce.ElseExpression != null ? E(sce.ElseExpression, sc) : null;
                    var t = CaseType(whens.Select(w => w.Item2).Append(els));
                    var sb = new StringBuilder("CASE");
                    foreach (var (c, v) in whens) sb.Append(" WHEN ").Append(c).Append(" THEN ").Append(To(v, t).S);
                    if (els != null) sb.Append(" ELSE ").Append(To(els, t).S);
                    sb.Append(" END");
                    return new X(sb.ToString(), t);
                }
            case SimpleCaseExpression sce2:
                {
                    var input = E(sce2.InputExpression, sc);
                    var whens = sce2.WhenClauses.Select(w => (E(w.WhenExpression, sc), E(w.ThenExpression, sc))).ToList();
                    var els = sce2.ElseExpression != null ? E(sce2.ElseExpression, sc) : null;
                    var t = CaseType(whens.Select(w => w.Item2).Append(els));
                    var sb = new StringBuilder("CASE");
                    foreach (var (w, v) in whens) sb.Append(" WHEN ").Append(Compare(input, w, "=")).Append(" THEN ").Append(To(v, t).S);
                    if (els != null) sb.Append(" ELSE ").Append(To(els, t).S);
                    sb.Append(" END");
                    return new X(sb.ToString(), t);
                }
            case CoalesceExpression ce:
                {
                    var xs = ce.Expressions.Select(x => E(x, sc)).ToList();
                    var t = CaseType(xs);
                    return new X("COALESCE(" + string.Join(", ", xs.Select(x => To(x, t).S)) + ")", t);
                }
            case NullIfExpression ni:
                {
                    var a = E(ni.FirstExpression, sc); var b = E(ni.SecondExpression, sc);
                    return new X($"CASE WHEN {Compare(a, b, "=")} THEN NULL ELSE {a.S} END", a.T);
                }
            case IIfCall iif:
                {
                    var a = E(iif.ThenExpression, sc); var b = E(iif.ElseExpression, sc);
                    var t = CaseType(new[] { a, b });
                    return new X($"CASE WHEN {B(iif.Predicate, sc)} THEN {To(a, t).S} ELSE {To(b, t).S} END", t);
                }
            case ScalarSubquery sq:
                {
                    var q = Query(sq.QueryExpression, sc);
                    if (q.Cols.Count != 1) throw new TsqlException(116, "Only one expression can be specified in the select list when the subquery is not introduced with EXISTS.");
                    return new X("(" + q.Sql + ")", q.Cols[0].Type);
                }
            case LeftFunctionCall lf: return Fn("LEFT", lf.Parameters, sc);
            case RightFunctionCall rf: return Fn("RIGHT", rf.Parameters, sc);
            case ParameterlessCall pc:
                return pc.ParameterlessCallType switch
                {
                    ParameterlessCallType.CurrentTimestamp => new X("t_getdate()", TType.DateTime),
                    ParameterlessCallType.CurrentUser or ParameterlessCallType.SessionUser or ParameterlessCallType.User => new X("'dbo'", TType.NVarChar(128)),
                    _ => new X("'sa'", TType.NVarChar(128))
                };
            case FunctionCall fc:
                {
                    string name = fc.FunctionName.Value;
                    if (fc.OverClause != null) throw new TsqlException(50000, "OVER is not supported by this SQL Server stand-in.");
                    if (fc.CallTarget != null || (s.Db.Module(name)?.Kind == "FN" && !IsBuiltin(name)))
                    {
                        var rt = s.FunctionType(name);
                        if (rt == null) throw new TsqlException(4121, $"Cannot find either column \"dbo\" or the user-defined function or aggregate \"dbo.{name}\", or the name is ambiguous.");
                        var args = fc.Parameters.Select(p => E(p, sc).S);
                        return new X($"t_udf({Lit(name)}{string.Concat(args.Select(a => ", " + a))})", rt);
                    }
                    return Fn(name.ToUpperInvariant(), fc.Parameters, sc, fc.UniqueRowFilter == UniqueRowFilter.Distinct);
                }
        }
        throw new TsqlException(50000, $"Expression {e.GetType().Name} is not supported by this SQL Server stand-in.");
    }

    // In CAST and CONVERT a character or binary type without a length has 30 of them.
    static TType CastType(DataTypeReference r)
    {
        var t = TType.FromRef(r);
        if (r is SqlDataTypeReference sd && sd.Parameters.Count == 0 && (t.Kind is K.Char or K.VarChar or K.NChar or K.NVarChar or K.Binary or K.VarBinary))
            t = new TType(t.Kind, 30);
        return t;
    }

    static readonly HashSet<string> builtins = new(StringComparer.OrdinalIgnoreCase)
    {
        "ISNULL","GETDATE","CONVERT","CAST","DATEADD","DATEDIFF","DATEPART","YEAR","MONTH","DAY","LEN","REPLICATE","SUBSTRING","LTRIM","RTRIM",
        "COUNT","SUM","MAX","MIN","AVG","ROUND","FLOOR","CEILING","ABS","UPPER","LOWER","REPLACE","CHARINDEX","STR","SPACE"
    };
    static bool IsBuiltin(string n) => builtins.Contains(n);

    static TType CaseType(IEnumerable<X> xs)
    {
        TType t = TType.Null;
        foreach (var x in xs) if (x != null) t = Wider(t, x.T);
        return t;
    }

    // Converts an expression to a type, the way SQL Server converts implicitly.
    X To(X x, TType t)
    {
        if (!t.IsKnown || !x.T.IsKnown) return x;
        if (Family(x.T) == Family(t)) return new X(x.S, t.IsString && x.T.IsString ? t : x.T);
        return Cast(x, t);
    }

    static int Family(TType t) => t.IsString ? 1 : t.IsTemporal ? 2 : t.IsNumeric ? 3 : t.IsBinary ? 4 : 5;

    X Cast(X x, TType t, string style = "0")
    {
        if (x.S == "NULL") return new X("NULL", t);
        return new X($"t_cast({x.S}, {TS(x.T)}, {TS(t)}, {style})", t);
    }

    X TryCast(X x, TType t, string style) => new X($"t_trycast({x.S}, {TS(x.T)}, {TS(t)}, {style ?? "0"})", t);

    X Str(X x) => x.T.IsString || x.T.Kind == K.Null ? x : Cast(x, x.T.IsKnown ? TType.VarChar(x.T.IsNumeric ? 40 : 30) : TType.VarChar(8000));
    X Num(X x, TType t = null) => x.T.IsNumeric || x.T.Kind == K.Null ? x : Cast(x, t ?? (x.T.IsTemporal ? TType.Float : TType.Dec(38, 10)));
    X Date(X x) => x.T.IsTemporal || x.T.Kind == K.Null ? x : Cast(x, TType.DateTime);

    static TType NumResult(TType a, TType b, BinaryExpressionType op)
    {
        if (!a.IsKnown) return b.IsKnown ? b : TType.Unknown;
        if (!b.IsKnown) return a;
        if (a.Kind is K.Float or K.Real || b.Kind is K.Float or K.Real) return TType.Float;
        if (a.IsInteger && b.IsInteger) { var w = a.Precedence >= b.Precedence ? a : b; return w.Kind == K.Bit ? TType.Int : w; }
        if ((a.Kind is K.Money or K.SmallMoney) && (b.Kind is K.Money or K.SmallMoney or K.Int or K.BigInt or K.SmallInt or K.TinyInt) && op is BinaryExpressionType.Add or BinaryExpressionType.Subtract)
            return new TType(K.Money);
        var (p1, s1) = a.PS; var (p2, s2) = b.PS;
        int p, sc;
        switch (op)
        {
            case BinaryExpressionType.Multiply: p = p1 + p2 + 1; sc = s1 + s2; break;
            case BinaryExpressionType.Divide: sc = Math.Max(6, s1 + p2 + 1); p = p1 - s1 + s2 + sc; break;
            case BinaryExpressionType.Modulo: sc = Math.Max(s1, s2); p = Math.Min(p1 - s1, p2 - s2) + sc; break;
            default: sc = Math.Max(s1, s2); p = Math.Max(p1 - s1, p2 - s2) + sc + 1; break;
        }
        if (p > 38) { int ip = p - sc; sc = Math.Max(38 - ip, Math.Min(sc, 6)); p = 38; }
        return TType.Dec(p, Math.Max(0, sc));
    }

    X Binary(BinaryExpression be, Scope sc)
    {
        var a = E(be.FirstExpression, sc);
        var b = E(be.SecondExpression, sc);
        var op = be.BinaryExpressionType;
        if (op == BinaryExpressionType.Add)
        {
            if ((a.T.IsString || a.T.Kind == K.Null) && (b.T.IsString || b.T.Kind == K.Null) && (a.T.IsString || b.T.IsString))
            {
                int len = a.T.Len < 0 || b.T.Len < 0 ? -1 : a.T.Len + b.T.Len;
                bool uni = a.T.IsUnicode || b.T.IsUnicode;
                if (len > (uni ? 4000 : 8000)) len = uni ? 4000 : 8000;
                return new X($"({a.S} || {b.S})", new TType(uni ? K.NVarChar : K.VarChar, len));
            }
            if (a.T.IsTemporal || b.T.IsTemporal)
            {
                var (d, n) = a.T.IsTemporal ? (a, b) : (b, a);
                if (n.T.IsTemporal) return new X($"t_dateadd('ms', t_cast({n.S}, {TS(n.T)}, 'float', 0) * 86400000.0, {d.S})", TType.DateTime);
                return new X($"t_dateadd('ms', {Num(n, TType.Float).S} * 86400000.0, {d.S})", d.T.Kind == K.Date ? TType.Date : TType.DateTime);
            }
            if (!a.T.IsKnown || !b.T.IsKnown)
                return new X($"t_add({a.S}, {b.S}, {TS(a.T)}, {TS(b.T)})", a.T.IsKnown ? a.T : b.T);
        }
        if (op == BinaryExpressionType.Subtract && a.T.IsTemporal)
        {
            if (b.T.IsTemporal) return new X($"t_dateadd('ms', -t_cast({b.S}, {TS(b.T)}, 'float', 0) * 86400000.0, {a.S})", TType.DateTime);
            return new X($"t_dateadd('ms', -({Num(b, TType.Float).S}) * 86400000.0, {a.S})", a.T);
        }
        if (op is BinaryExpressionType.BitwiseAnd or BinaryExpressionType.BitwiseOr or BinaryExpressionType.BitwiseXor)
        {
            var t0 = NumResult(a.T, b.T, op);
            return op switch
            {
                BinaryExpressionType.BitwiseAnd => new X($"({a.S} & {b.S})", t0),
                BinaryExpressionType.BitwiseOr => new X($"({a.S} | {b.S})", t0),
                _ => new X($"(({a.S} | {b.S}) - ({a.S} & {b.S}))", t0)
            };
        }
        // arithmetic: a character operand takes the numeric type of the other one
        if (a.T.IsString && b.T.IsNumeric) a = Cast(a, b.T.IsInteger ? b.T : TType.Dec(38, 10));
        else if (b.T.IsString && a.T.IsNumeric) b = Cast(b, a.T.IsInteger ? a.T : TType.Dec(38, 10));
        else { a = Num(a); b = Num(b); }
        var t = NumResult(a.T, b.T, op);
        switch (op)
        {
            case BinaryExpressionType.Add: return new X($"({a.S} + {b.S})", t);
            case BinaryExpressionType.Subtract: return new X($"({a.S} - {b.S})", t);
            case BinaryExpressionType.Multiply: return new X($"({a.S} * {b.S})", t);
            case BinaryExpressionType.Divide: return new X($"t_div({a.S}, {b.S}, {(t.IsInteger ? 1 : 0)})", t);
            case BinaryExpressionType.Modulo: return new X($"t_mod({a.S}, {b.S})", t);
        }
        throw new TsqlException(50000, $"Operator {op} is not supported.");
    }

    // ------------------------------------------------------------------ functions
    X Fn(string name, IList<ScalarExpression> ps, Scope sc, bool distinct = false)
    {
        X A(int i) => E(ps[i], sc);
        string Part(int i) => ps[i] is ColumnReferenceExpression cr ? Lit(cr.MultiPartIdentifier.Identifiers.Last().Value.ToLowerInvariant()) :
            ps[i] is StringLiteral sl ? Lit(sl.Value.ToLowerInvariant()) : Lit(Text(ps[i]).Trim().ToLowerInvariant());
        void N(int min, int max)
        {
            if (ps.Count < min || ps.Count > max)
                throw new TsqlException(174, $"The {name.ToLowerInvariant()} function requires {min} argument(s).");
        }
        switch (name)
        {
            case "ISNULL":
                {
                    N(2, 2);
                    var a = A(0); var b = A(1);
                    var t = a.T.Kind == K.Null ? b.T : a.T;
                    return new X($"IFNULL({a.S}, {To(b, t).S})", t);
                }
            case "COALESCE": goto default;
            case "GETDATE": case "SYSDATETIME": case "CURRENT_TIMESTAMP": case "GETUTCDATE": case "SYSUTCDATETIME":
                return new X(name.Contains("UTC") ? "t_getutcdate()" : "t_getdate()", name.StartsWith("SYS") ? new TType(K.DateTime2, 0, 0, 7) : TType.DateTime);
            case "DATEADD":
                {
                    N(3, 3);
                    var d = A(2);
                    return new X($"t_dateadd({Part(0)}, {Num(A(1)).S}, {d.S})", d.T.IsTemporal ? d.T : TType.DateTime);
                }
            case "DATEDIFF": N(3, 3); return new X($"t_datediff({Part(0)}, {A(1).S}, {A(2).S})", TType.Int);
            case "DATEPART": N(2, 2); return new X($"t_datepart({Part(0)}, {A(1).S})", TType.Int);
            case "DATENAME": N(2, 2); return new X($"t_datename({Part(0)}, {A(1).S})", TType.NVarChar(30));
            case "YEAR": case "MONTH": case "DAY": N(1, 1); return new X($"t_datepart('{name.ToLowerInvariant()}', {A(0).S})", TType.Int);
            case "EOMONTH": return new X($"t_eomonth({A(0).S}, {(ps.Count > 1 ? A(1).S : "0")})", TType.Date);
            case "ISDATE": return new X($"t_isdate({A(0).S})", TType.Int);
            case "ISNUMERIC": return new X($"t_isnumeric({A(0).S})", TType.Int);
            case "LEN": N(1, 1); return new X($"t_len({Str(A(0)).S})", TType.Int);
            case "DATALENGTH": { var a = A(0); return new X($"t_datalength({a.S}, {TS(a.T)})", TType.Int); }
            case "REPLICATE": { N(2, 2); var a = Str(A(0)); return new X($"t_replicate({a.S}, {A(1).S})", new TType(a.T.IsUnicode ? K.NVarChar : K.VarChar, 8000)); }
            case "SPACE": return new X($"t_replicate(' ', {A(0).S})", TType.VarChar(8000));
            case "SUBSTRING": { N(3, 3); var a = Str(A(0)); return new X($"t_substring({a.S}, {A(1).S}, {A(2).S})", a.T.Kind == K.Null ? TType.VarChar(1) : new TType(a.T.IsUnicode ? K.NVarChar : K.VarChar, a.T.Len)); }
            case "LEFT": case "RIGHT": { N(2, 2); var a = Str(A(0)); return new X($"t_{name.ToLowerInvariant()}({a.S}, {A(1).S})", new TType(a.T.IsUnicode ? K.NVarChar : K.VarChar, a.T.Len)); }
            case "LTRIM": case "RTRIM": case "TRIM":
                {
                    var a = Str(A(0));
                    var t = new TType(a.T.IsUnicode ? K.NVarChar : K.VarChar, a.T.Kind == K.Null ? 1 : a.T.Len);
                    return new X($"{name.ToLowerInvariant()}({a.S}, ' ')", t);
                }
            case "UPPER": case "LOWER": { var a = Str(A(0)); return new X($"t_{name.ToLowerInvariant()}({a.S})", a.T.Kind == K.Char ? TType.VarChar(a.T.Len) : a.T); }
            case "REVERSE": { var a = Str(A(0)); return new X($"t_reverse({a.S})", a.T); }
            case "REPLACE": { var a = Str(A(0)); return new X($"t_replace({a.S}, {Str(A(1)).S}, {Str(A(2)).S})", new TType(a.T.IsUnicode ? K.NVarChar : K.VarChar, 8000)); }
            case "STUFF": { var a = Str(A(0)); return new X($"t_stuff({a.S}, {A(1).S}, {A(2).S}, {Str(A(3)).S})", new TType(a.T.IsUnicode ? K.NVarChar : K.VarChar, 8000)); }
            case "CHARINDEX": return new X($"t_charindex({Str(A(0)).S}, {Str(A(1)).S}, {(ps.Count > 2 ? A(2).S : "1")})", TType.Int);
            case "PATINDEX": return new X($"t_patindex({Str(A(0)).S}, {Str(A(1)).S})", TType.Int);
            case "STR":
                return new X($"t_str({Num(A(0), TType.Float).S}, {(ps.Count > 1 ? A(1).S : "10")}, {(ps.Count > 2 ? A(2).S : "0")})", TType.VarChar(ps.Count > 1 && ps[1] is IntegerLiteral il ? int.Parse(il.Value) : 10));
            case "CHAR": return new X($"t_char({A(0).S})", new TType(K.Char, 1));
            case "NCHAR": return new X($"t_char({A(0).S})", new TType(K.NChar, 1));
            case "ASCII": case "UNICODE": return new X($"unicode({Str(A(0)).S})", TType.Int);
            case "CONCAT": return new X("(" + string.Join(" || ", ps.Select(p => { var x = Str(E(p, sc)); return $"IFNULL({x.S}, '')"; })) + ")", TType.VarChar(8000));
            case "ROUND":
                {
                    var a = Num(A(0));
                    return new X($"t_round({a.S}, {A(1).S}, {(ps.Count > 2 ? A(2).S : "0")})", a.T.Kind == K.Decimal ? TType.Dec(Math.Min(38, a.T.Prec + 1), a.T.Scale) : a.T);
                }
            case "FLOOR": case "CEILING":
                {
                    var a = Num(A(0));
                    var t = a.T.Kind is K.Decimal ? TType.Dec(a.T.Prec, 0) : a.T;
                    return new X($"t_{name.ToLowerInvariant()}({a.S})", t);
                }
            case "ABS": { var a = Num(A(0)); return new X($"abs({a.S})", a.T); }
            case "SIGN": { var a = Num(A(0)); return new X($"t_sign({a.S})", a.T); }
            case "POWER": { var a = Num(A(0)); return new X($"t_power({a.S}, {Num(A(1)).S})", a.T.IsInteger ? a.T : a.T.Kind == K.Decimal ? TType.Dec(38, a.T.Scale) : TType.Float); }
            case "SQRT": case "EXP": case "LOG": case "LOG10": case "PI": case "RAND":
                return new X($"t_math('{name}'{string.Concat(ps.Select(p => ", " + Num(E(p, sc)).S))})", TType.Float);
            case "COUNT": case "COUNT_BIG":
                {
                    var t = name == "COUNT" ? TType.Int : TType.BigInt;
                    if (ps.Count == 1 && ps[0] is ColumnReferenceExpression { ColumnType: ColumnType.Wildcard }) return new X("COUNT(*)", t);
                    var a = A(0);
                    return new X($"COUNT({(distinct ? "DISTINCT " : "")}{Collated(a)})", t);
                }
            case "SUM": case "AVG":
                {
                    var a = Num(A(0));
                    TType t = a.T.Kind switch
                    {
                        K.Decimal => TType.Dec(38, a.T.Scale), K.Money or K.SmallMoney => new TType(K.Money),
                        K.TinyInt or K.SmallInt or K.Int or K.Bit => TType.Int, K.BigInt => TType.BigInt, _ => TType.Float
                    };
                    if (name == "AVG" && a.T.Kind == K.Decimal) t = TType.Dec(38, Math.Max(6, a.T.Scale));
                    string fn = name == "SUM" ? "SUM" : t.IsInteger ? "t_avgint" : "AVG";
                    if (fn == "t_avgint") return new X($"CAST(AVG({(distinct ? "DISTINCT " : "")}{a.S}) AS INTEGER)", t);
                    return new X($"{fn}({(distinct ? "DISTINCT " : "")}{a.S})", t);
                }
            case "MAX": case "MIN":
                {
                    var a = A(0);
                    return new X($"{name}({(distinct ? "DISTINCT " : "")}{Collated(a)})", a.T);
                }
            case "DB_NAME": return new X(Lit(s.DbName), TType.NVarChar(128));
            case "HOST_NAME": return new X(Lit(s.Host ?? ""), TType.NVarChar(128));
            case "SUSER_SNAME": case "SUSER_NAME": case "SYSTEM_USER": return new X("'sa'", TType.NVarChar(128));
            case "USER_NAME": return new X("'dbo'", TType.NVarChar(128));
            case "APP_NAME": return new X("''", TType.NVarChar(128));
            case "OBJECT_ID": return new X($"t_object_id({Str(A(0)).S})", TType.Int);
            case "NEWID": return new X("t_newid()", new TType(K.UniqueIdentifier));
            case "SCOPE_IDENTITY": case "IDENT_CURRENT": return new X(Bind(s.Identity == 0 ? null : s.Identity), TType.Dec(38, 0));
            case "ERROR_MESSAGE": return new X("t_error('message')", TType.NVarChar(4000));
            case "ERROR_NUMBER": return new X("t_error('number')", TType.Int);
            case "ERROR_SEVERITY": return new X("t_error('severity')", TType.Int);
            case "ERROR_STATE": return new X("t_error('state')", TType.Int);
            case "ERROR_LINE": return new X("1", TType.Int);
            case "ERROR_PROCEDURE": return new X("t_error('procedure')", TType.NVarChar(128));
            default:
                if (name == "COALESCE")
                {
                    var xs = ps.Select(p => E(p, sc)).ToList();
                    var t = CaseType(xs);
                    return new X("COALESCE(" + string.Join(", ", xs.Select(x => To(x, t).S)) + ")", t);
                }
                throw new TsqlException(195, $"'{name}' is not a recognized built-in function name.");
        }
    }

    // ------------------------------------------------------------------ predicates
    string Compare(X a, X b, string op)
    {
        if (a.T.IsString && b.T.IsString) return $"{a.S} COLLATE TSQL {op} {b.S}";
        if (!a.T.IsKnown || !b.T.IsKnown)
        {
            if (a.T.IsString || b.T.IsString) return $"{a.S} COLLATE TSQL {op} {b.S}";
            return $"{a.S} {op} {b.S}";
        }
        var d = a.T.Precedence >= b.T.Precedence ? a.T : b.T;
        return $"{To(a, d).S} {op} {To(b, d).S}";
    }

    public string B(BooleanExpression b, Scope sc)
    {
        switch (b)
        {
            case BooleanComparisonExpression c:
                {
                    string op = c.ComparisonType switch
                    {
                        BooleanComparisonType.Equals => "=", BooleanComparisonType.GreaterThan => ">", BooleanComparisonType.LessThan => "<",
                        BooleanComparisonType.GreaterThanOrEqualTo or BooleanComparisonType.NotLessThan => ">=",
                        BooleanComparisonType.LessThanOrEqualTo or BooleanComparisonType.NotGreaterThan => "<=",
                        _ => "<>"
                    };
                    return Compare(E(c.FirstExpression, sc), E(c.SecondExpression, sc), op);
                }
            case BooleanBinaryExpression bb:
                return "(" + B(bb.FirstExpression, sc) + (bb.BinaryExpressionType == BooleanBinaryExpressionType.And ? " AND " : " OR ") + B(bb.SecondExpression, sc) + ")";
            case BooleanNotExpression bn: return "(NOT " + B(bn.Expression, sc) + ")";
            case BooleanParenthesisExpression bp: return "(" + B(bp.Expression, sc) + ")";
            case BooleanIsNullExpression bi: return "(" + E(bi.Expression, sc).S + (bi.IsNot ? " IS NOT NULL)" : " IS NULL)");
            case BooleanTernaryExpression bt:
                {
                    var a = E(bt.FirstExpression, sc); var lo = E(bt.SecondExpression, sc); var hi = E(bt.ThirdExpression, sc);
                    string expr;
                    if (a.T.IsString && lo.T.IsString && hi.T.IsString) expr = $"{a.S} COLLATE TSQL BETWEEN {lo.S} AND {hi.S}";
                    else
                    {
                        var d = CaseTypeByPrecedence(a.T, lo.T, hi.T);
                        expr = $"{To(a, d).S} BETWEEN {To(lo, d).S} AND {To(hi, d).S}";
                    }
                    return bt.TernaryExpressionType == BooleanTernaryExpressionType.NotBetween ? $"(NOT ({expr}))" : $"({expr})";
                }
            case InPredicate ip:
                {
                    var a = E(ip.Expression, sc);
                    string list;
                    if (ip.Subquery != null)
                    {
                        var q = Query(ip.Subquery.QueryExpression, sc);
                        var t = q.Cols[0].Type;
                        if (a.T.IsKnown && t.IsKnown && Family(a.T) != Family(t))
                        {
                            var d = a.T.Precedence >= t.Precedence ? a.T : t;
                            if (d == t) a = To(a, d);
                            else list = $"(SELECT t_cast(\"c0\", {TS(t)}, {TS(d)}, 0) FROM ({Query(ip.Subquery.QueryExpression, sc, forceAliases: true).Sql}))";
                        }
                        list = "(" + q.Sql + ")";
                    }
                    else
                    {
                        var vals = ip.Values.Select(v => E(v, sc)).ToList();
                        var d = vals.Aggregate(a.T, (acc, v) => !v.T.IsKnown ? acc : !acc.IsKnown || v.T.Precedence > acc.Precedence ? v.T : acc);
                        if (!(a.T.IsString && vals.All(v => v.T.IsString || !v.T.IsKnown)))
                        {
                            a = To(a, d);
                            vals = vals.Select(v => To(v, d)).ToList();
                        }
                        list = "(" + string.Join(", ", vals.Select(v => v.S)) + ")";
                    }
                    string lhs = a.T.IsString ? a.S + " COLLATE TSQL" : a.S;
                    return $"({lhs}{(ip.NotDefined ? " NOT IN " : " IN ")}{list})";
                }
            case LikePredicate lp:
                {
                    var a = Str(E(lp.FirstExpression, sc)); var p = Str(E(lp.SecondExpression, sc));
                    string esc = lp.EscapeExpression != null ? E(lp.EscapeExpression, sc).S : "NULL";
                    return $"({(lp.NotDefined ? "NOT " : "")}t_like({a.S}, {p.S}, {esc}))";
                }
            case ExistsPredicate ep: return "(EXISTS (" + Query(ep.Subquery.QueryExpression, sc).Sql + "))";
            case SubqueryComparisonPredicate scp:
                {
                    var a = E(scp.Expression, sc);
                    var q = Query(scp.Subquery.QueryExpression, sc);
                    string op = scp.ComparisonType switch
                    {
                        BooleanComparisonType.Equals => "=", BooleanComparisonType.GreaterThan => ">", BooleanComparisonType.LessThan => "<",
                        BooleanComparisonType.GreaterThanOrEqualTo => ">=", BooleanComparisonType.LessThanOrEqualTo => "<=", _ => "<>"
                    };
                    string lhs = a.T.IsString ? a.S + " COLLATE TSQL" : a.S;
                    if (scp.SubqueryComparisonPredicateType == SubqueryComparisonPredicateType.All)
                        return $"(NOT EXISTS (SELECT 1 FROM ({q.Sql}) AS __s WHERE NOT ({lhs} {op} __s.{Q(q.Cols[0].Name == "" ? "c0" : q.Cols[0].Name)})))";
                    return $"(EXISTS (SELECT 1 FROM ({q.Sql}) AS __s WHERE {lhs} {op} __s.{Q(q.Cols[0].Name)}))";
                }
        }
        throw new TsqlException(50000, $"Condition {b.GetType().Name} is not supported by this SQL Server stand-in.");
    }

    static TType CaseTypeByPrecedence(params TType[] ts)
    {
        TType d = TType.Null;
        foreach (var t in ts) if (t.IsKnown && (!d.IsKnown || t.Precedence > d.Precedence)) d = t;
        return d;
    }

    // ------------------------------------------------------------------ data changes
    // Value converted for storing into a column (strict: too long strings fail as SQL Server does).
    string Store(X x, ColumnInfo c)
    {
        if (x.S == "NULL") return "NULL";
        return $"t_store({x.S}, {TS(x.T)}, {TS(c.T)}, {Lit(c.Name)})";
    }

    public int Insert(InsertStatement ins)
    {
        var spec = ins.InsertSpecification;
        if (spec.Target is not NamedTableReference nt) throw new TsqlException(50000, "INSERT target not supported.");
        var ti = ResolveTable(nt.SchemaObject);
        var cols = spec.Columns.Count > 0
            ? spec.Columns.Select(c => ti.Col(c.MultiPartIdentifier.Identifiers.Last().Value) ?? throw new TsqlException(207, $"Invalid column name '{c.MultiPartIdentifier.Identifiers.Last().Value}'.")).ToList()
            : ti.Columns.Where(c => !c.Identity).ToList();
        var ident = ti.Columns.FirstOrDefault(c => c.Identity);
        if (ident != null && cols.Contains(ident))
            throw new TsqlException(544, $"Cannot insert explicit value for identity column in table '{ti.Name}' when IDENTITY_INSERT is set to OFF.", 16, true);
        var extra = ti.Columns.Where(c => !cols.Contains(c) && (c.Default != null || c.Identity)).ToList();
        var sc = new Scope(null);
        string Extra(ColumnInfo c, int rowIndex)
        {
            if (c.Identity) return $"(SELECT IFNULL(MAX({Q(c.Name)}), {c.Seed - c.Increment}) FROM {TableSql(ti)}) + {c.Increment} * {(rowIndex < 0 ? "ROW_NUMBER() OVER ()" : (rowIndex + 1).ToString())}";
            return Store(E(ParseExpr(c.Default), sc), c);
        }
        string colList = "(" + string.Join(", ", cols.Concat(extra).Select(c => Q(c.Name))) + ")";
        string sql;
        int n;
        switch (spec.InsertSource)
        {
            case ValuesInsertSource vs:
                {
                    if (vs.IsDefaultValues)
                    {
                        sql = extra.Count == 0 ? $"INSERT INTO {TableSql(ti)} DEFAULT VALUES" : $"INSERT INTO {TableSql(ti)} ({string.Join(", ", extra.Select(c => Q(c.Name)))}) VALUES ({string.Join(", ", extra.Select(c => Extra(c, 0)))})";
                        n = Execute(sql); break;
                    }
                    n = 0;
                    int ri = 0;
                    foreach (var row in vs.RowValues)
                    {
                        if (row.ColumnValues.Count != cols.Count)
                            throw new TsqlException(row.ColumnValues.Count > cols.Count ? 110 : 109, row.ColumnValues.Count > cols.Count
                                ? "There are fewer columns in the INSERT statement than values specified in the VALUES clause. The number of values in the VALUES clause must match the number of columns specified in the INSERT statement."
                                : "There are more columns in the INSERT statement than values specified in the VALUES clause. The number of values in the VALUES clause must match the number of columns specified in the INSERT statement.");
                        var vals = row.ColumnValues.Select((v, i) => v is DefaultLiteral ? (cols[i].Default != null ? Store(E(ParseExpr(cols[i].Default), sc), cols[i]) : "NULL") : Store(E(v, sc), cols[i]))
                            .Concat(extra.Select(c => Extra(c, 0)));
                        n += Execute($"INSERT INTO {TableSql(ti)} {colList} VALUES ({string.Join(", ", vals)})");
                        ri++;
                    }
                    break;
                }
            case SelectInsertSource ss:
                {
                    var q = Query(ss.Select, null, forceAliases: true);
                    if (q.Cols.Count != cols.Count)
                        throw new TsqlException(121, "The select list for the INSERT statement contains more items than the insert list. The number of SELECT values must match the number of INSERT columns.");
                    var vals = q.Cols.Select((c, i) => Store(new X(Q("c" + i), c.Type), cols[i])).Concat(extra.Select(c => Extra(c, -1)));
                    n = Execute($"INSERT INTO {TableSql(ti)} {colList} SELECT {string.Join(", ", vals)} FROM ({q.Sql})");
                    break;
                }
            case ExecuteInsertSource es:
                {
                    var cap = new CaptureSink();
                    var saved = s.Sink; s.Sink = cap;
                    try { s.ExecStatement(new ExecuteStatement { ExecuteSpecification = es.Execute }); } finally { s.Sink = saved; }
                    n = 0;
                    foreach (var (rc, rows) in cap.Sets)
                        foreach (var row in rows)
                        {
                            var vals = row.Select((v, i) => Store(new X(Bind(v), rc[i].Type), cols[i])).Concat(extra.Select(c => Extra(c, 0)));
                            n += Execute($"INSERT INTO {TableSql(ti)} {colList} VALUES ({string.Join(", ", vals)})");
                        }
                    break;
                }
            default: throw new TsqlException(50000, "INSERT source not supported.");
        }
        if (ident != null && n > 0) s.Identity = Convert.ToInt64(Rows($"SELECT MAX({Q(ident.Name)}) FROM {TableSql(ti)}")[0][0] ?? 0L);
        return n;
    }

    sealed class CaptureSink : ISink
    {
        public List<(List<Col>, List<object[]>)> Sets = new();
        public void Result(List<Col> cols, List<object[]> rows) => Sets.Add((cols, rows));
        public void Done(long rowCount, bool inProc, bool select = false) { }
        public void Message(TsqlException e, bool error) { }
    }

    static ScalarExpression ParseExpr(string text)
    {
        var parser = new TSql170Parser(true);
        var e = parser.ParseExpression(new StringReader(text), out var errs);
        if (errs.Count > 0) throw new TsqlException(102, errs[0].Message);
        return e;
    }

    // Sources of UPDATE/DELETE ... FROM: the target is one of them (by alias or name), or is joined to them.
    (string from, Scope sc, Source target) FromWithTarget(TableInfo ti, string targetName, FromClause fc)
    {
        var sc = new Scope(null);
        string from = string.Join(", ", fc.TableReferences.Select(t => TableRef(t, sc)));
        var target = sc.Sources.FirstOrDefault(x => Eq(x.Name, targetName)) ?? sc.Sources.FirstOrDefault(x => Eq(x.TableName, ti.Name) && Eq(x.Name, x.TableName))
                     ?? sc.Sources.FirstOrDefault(x => Eq(x.TableName, ti.Name));
        if (target == null)
        {
            sc.Sources.Insert(0, new Source { Alias = ti.Name, Name = ti.Name, TableName = ti.Name, Cols = ti.Columns.Select(c => new Col(c.Name, c.T)).ToList() });
            from = $"{TableSql(ti)} AS {Q(ti.Name)}, " + from;
            target = sc.Sources[0];
        }
        return (from, sc, target);
    }

    public int Update(UpdateStatement up)
    {
        var spec = up.UpdateSpecification;
        if (spec.Target is not NamedTableReference nt) throw new TsqlException(50000, "UPDATE target not supported.");
        string targetName = nt.SchemaObject.BaseIdentifier.Value;
        TableInfo ti = FindTable(nt.SchemaObject);
        Scope sc; string from = null; Source target;
        if (spec.FromClause != null)
        {
            if (ti == null)
            {
                // the target is an alias of the FROM clause
                var probe = new Scope(null);
                foreach (var t in spec.FromClause.TableReferences) TableRef(t, probe);
                var src = probe.Sources.FirstOrDefault(x => Eq(x.Name, targetName)) ?? throw new TsqlException(208, $"Invalid object name '{targetName}'.");
                ti = s.Db.Table(src.TableName) ?? (s.TempTables.TryGetValue(src.TableName, out var tt) ? tt : null) ?? throw new TsqlException(208, $"Invalid object name '{targetName}'.");
                pars.Clear(); pn = 0;
            }
            (from, sc, target) = FromWithTarget(ti, targetName, spec.FromClause);
        }
        else
        {
            if (ti == null) throw new TsqlException(208, $"Invalid object name '{targetName}'.");
            sc = new Scope(null);
            target = new Source { Alias = nt.Alias?.Value ?? ti.Name, Name = nt.Alias?.Value ?? ti.Name, TableName = ti.Name, Cols = ti.Columns.Select(c => new Col(c.Name, c.T)).ToList() };
            sc.Sources.Add(target);
        }
        var sets = new List<(ColumnInfo col, X val, string var)>();
        var varSets = new List<(string var, X val)>();
        foreach (var sc0 in spec.SetClauses)
        {
            if (sc0 is not AssignmentSetClause a) throw new TsqlException(50000, "SET clause not supported.");
            if (a.Column == null) { varSets.Add((a.Variable.Name, E(a.NewValue, sc))); continue; }
            var col = ti.Col(a.Column.MultiPartIdentifier.Identifiers.Last().Value) ?? throw new TsqlException(207, $"Invalid column name '{a.Column.MultiPartIdentifier.Identifiers.Last().Value}'.");
            X v = E(a.NewValue, sc);
            if (a.AssignmentKind != AssignmentKind.Equals)
            {
                var cur = new X($"{Q(target.Alias)}.{Q(col.Name)}", col.T);
                v = a.AssignmentKind == AssignmentKind.AddEquals && col.T.IsString ? new X($"({cur.S} || {Str(v).S})", col.T)
                    : new X($"({cur.S} {(a.AssignmentKind switch { AssignmentKind.AddEquals => "+", AssignmentKind.SubtractEquals => "-", AssignmentKind.MultiplyEquals => "*", _ => "/" })} {Num(v).S})", col.T);
            }
            sets.Add((col, v, a.Variable?.Name));
        }
        if (varSets.Count > 0 || sets.Any(x => x.var != null)) throw new TsqlException(50000, "UPDATE SET @variable is not supported by this SQL Server stand-in.");
        string where = spec.WhereClause != null ? B(spec.WhereClause.SearchCondition, sc) : null;
        string top = spec.TopRowFilter != null ? " LIMIT " + E(spec.TopRowFilter.Expression, sc).S : "";
        if (from == null)
        {
            string setSql = string.Join(", ", sets.Select(x => $"{Q(x.col.Name)} = {Store(x.val, x.col)}"));
            string sql = $"UPDATE {TableSql(ti)} AS {Q(target.Alias)} SET {setSql}";
            if (where != null) sql += " WHERE " + where;
            if (top != "") sql = $"UPDATE {TableSql(ti)} AS {Q(target.Alias)} SET {setSql} WHERE rowid IN (SELECT rowid FROM {TableSql(ti)} AS {Q(target.Alias)}{(where != null ? " WHERE " + where : "")}{top})";
            return Execute(sql);
        }
        // UPDATE ... FROM: compute the new values per target row in a subquery
        string inner = $"SELECT {Q(target.Alias)}.rowid AS __rid{string.Concat(sets.Select((x, i) => $", {Store(x.val, x.col)} AS {Q("v" + i)}"))} FROM {from}{(where != null ? " WHERE " + where : "")}{top}";
        string set2 = string.Join(", ", sets.Select((x, i) => $"{Q(x.col.Name)} = __u.{Q("v" + i)}"));
        return Execute($"UPDATE {TableSql(ti)} SET {set2} FROM ({inner}) AS __u WHERE {TableSql(ti)}.rowid = __u.__rid");
    }

    public int Delete(DeleteStatement del)
    {
        var spec = del.DeleteSpecification;
        if (spec.Target is not NamedTableReference nt) throw new TsqlException(50000, "DELETE target not supported.");
        string targetName = nt.SchemaObject.BaseIdentifier.Value;
        TableInfo ti = FindTable(nt.SchemaObject);
        if (spec.FromClause == null)
        {
            if (ti == null) throw new TsqlException(208, $"Invalid object name '{targetName}'.");
            var sc = new Scope(null);
            string alias = nt.Alias?.Value ?? ti.Name;
            sc.Sources.Add(new Source { Alias = alias, Name = alias, TableName = ti.Name, Cols = ti.Columns.Select(c => new Col(c.Name, c.T)).ToList() });
            string sql = $"DELETE FROM {TableSql(ti)} AS {Q(alias)}";
            if (spec.WhereClause != null) sql += " WHERE " + B(spec.WhereClause.SearchCondition, sc);
            if (spec.TopRowFilter != null) sql = $"DELETE FROM {TableSql(ti)} WHERE rowid IN (SELECT rowid FROM {TableSql(ti)} AS {Q(alias)}{(spec.WhereClause != null ? " WHERE " + B(spec.WhereClause.SearchCondition, sc) : "")} LIMIT {E(spec.TopRowFilter.Expression, sc).S})";
            return Execute(sql);
        }
        if (ti == null)
        {
            var probe = new Scope(null);
            foreach (var t in spec.FromClause.TableReferences) TableRef(t, probe);
            var src = probe.Sources.FirstOrDefault(x => Eq(x.Name, targetName)) ?? throw new TsqlException(208, $"Invalid object name '{targetName}'.");
            ti = s.Db.Table(src.TableName) ?? (s.TempTables.TryGetValue(src.TableName, out var tt) ? tt : null) ?? throw new TsqlException(208, $"Invalid object name '{targetName}'.");
            pars.Clear(); pn = 0;
        }
        var (from, sc2, target) = FromWithTarget(ti, targetName, spec.FromClause);
        string where = spec.WhereClause != null ? " WHERE " + B(spec.WhereClause.SearchCondition, sc2) : "";
        return Execute($"DELETE FROM {TableSql(ti)} WHERE rowid IN (SELECT {Q(target.Alias)}.rowid FROM {from}{where})");
    }

    public int SelectInto(SelectStatement ss)
    {
        var q = Query(ss.QueryExpression, null, forceAliases: true);
        string name = ss.Into.BaseIdentifier.Value;
        bool temp = name.StartsWith("#");
        if ((temp ? s.TempTables.ContainsKey(name) : s.Db.Table(name) != null))
            throw new TsqlException(2714, $"There is already an object named '{name}' in the database.");
        if (q.Cols.Any(c => c.Name == "")) throw new TsqlException(1038, "An object or column name is missing or empty.");
        var ti = new TableInfo { Name = name, Temp = temp };
        foreach (var c in q.Cols) ti.Columns.Add(new ColumnInfo { Name = c.Name, Type = (c.Type.IsKnown ? c.Type : TType.NVarChar(4000)).ToString() });
        CreateSqliteTable(ti);
        var vals = ti.Columns.Select((c, i) => Q("c" + i));
        return Execute($"INSERT INTO {TableSql(ti)} SELECT {string.Join(", ", vals)} FROM ({q.Sql})");
    }

    // ------------------------------------------------------------------ DDL
    void CreateSqliteTable(TableInfo ti)
    {
        var defs = new List<string>();
        foreach (var c in ti.Columns)
        {
            string d = $"{Q(c.Name)} {c.T.SqliteDecl}";
            if (!c.Nullable || ti.PkColumns.Any(p => Eq(p, c.Name))) d += " NOT NULL";
            defs.Add(d);
        }
        if (ti.PkColumns.Count > 0) defs.Add($"PRIMARY KEY ({string.Join(", ", ti.PkColumns.Select(Q))})");
        foreach (var u in ti.Uniques.Values) defs.Add($"UNIQUE ({string.Join(", ", u.Select(Q))})");
        string prefix = ti.Temp ? "CREATE TEMP TABLE " : "CREATE TABLE ";
        Execute(prefix + Q(ti.Name) + " (" + string.Join(", ", defs) + ")");
        if (ti.Temp) s.TempTables[ti.Name] = ti; else s.Db.SaveTable(s.Conn, ti);
    }

    public void CreateTable(CreateTableStatement ct)
    {
        string name = ct.SchemaObjectName.BaseIdentifier.Value;
        bool temp = name.StartsWith("#");
        if (temp ? s.TempTables.ContainsKey(name) : s.Db.Table(name) != null)
            throw new TsqlException(2714, $"There is already an object named '{name}' in the database.");
        var ti = new TableInfo { Name = name, Temp = temp };
        foreach (var cd in ct.Definition.ColumnDefinitions)
        {
            var t = cd.DataType != null ? TType.FromRef(cd.DataType) : TType.Dec(18, 0);
            var ci = new ColumnInfo { Name = cd.ColumnIdentifier.Value, Type = t.ToString() };
            if (cd.IdentityOptions != null)
            {
                ci.Identity = true; ci.Nullable = false;
                if (cd.IdentityOptions.IdentitySeed != null) ci.Seed = long.Parse(Text(cd.IdentityOptions.IdentitySeed));
                if (cd.IdentityOptions.IdentityIncrement != null) ci.Increment = long.Parse(Text(cd.IdentityOptions.IdentityIncrement));
            }
            if (cd.DefaultConstraint != null) ci.Default = Text(cd.DefaultConstraint.Expression);
            foreach (var c in cd.Constraints)
            {
                if (c is NullableConstraintDefinition nc) ci.Nullable = nc.Nullable;
                if (c is UniqueConstraintDefinition uc)
                {
                    if (uc.IsPrimaryKey) { ti.PkColumns.Add(ci.Name); ti.PkName = uc.ConstraintIdentifier?.Value ?? $"PK__{name}"; ci.Nullable = false; }
                    else ti.Uniques[uc.ConstraintIdentifier?.Value ?? $"UQ_{name}_{ci.Name}"] = new List<string> { ci.Name };
                }
            }
            ti.Columns.Add(ci);
        }
        foreach (var tc in ct.Definition.TableConstraints)
            if (tc is UniqueConstraintDefinition uc)
            {
                var cols = uc.Columns.Select(c => c.Column.MultiPartIdentifier.Identifiers.Last().Value).ToList();
                if (uc.IsPrimaryKey) { ti.PkColumns = cols; ti.PkName = uc.ConstraintIdentifier?.Value ?? $"PK__{name}"; }
                else ti.Uniques[uc.ConstraintIdentifier?.Value ?? $"UQ_{name}_{ti.Uniques.Count}"] = cols;
            }
            else if (tc is DefaultConstraintDefinition dc && dc.Column != null)
            {
                var col = ti.Col(dc.Column.Value);
                if (col != null) col.Default = Text(dc.Expression);
            }
        CreateSqliteTable(ti);
    }

    public void AlterAdd(AlterTableAddTableElementStatement at)
    {
        var ti = ResolveTable(at.SchemaObjectName);
        foreach (var cd in at.Definition.ColumnDefinitions)
        {
            var t = TType.FromRef(cd.DataType);
            var ci = new ColumnInfo { Name = cd.ColumnIdentifier.Value, Type = t.ToString() };
            if (cd.DefaultConstraint != null) ci.Default = Text(cd.DefaultConstraint.Expression);
            foreach (var c in cd.Constraints) if (c is NullableConstraintDefinition nc) ci.Nullable = nc.Nullable;
            string def = ci.Default != null ? " DEFAULT " + Rows("SELECT " + Store(E(ParseExpr(ci.Default), new Scope(null)), ci))[0][0] switch { null => "NULL", string sv => Lit(sv), var o => Convert.ToString(o, Conv.Inv) } : "";
            Execute($"ALTER TABLE {TableSql(ti)} ADD COLUMN {Q(ci.Name)} {t.SqliteDecl}{def}");
            ti.Columns.Add(ci);
        }
        foreach (var tc in at.Definition.TableConstraints)
            if (tc is UniqueConstraintDefinition uc)
            {
                var cols = uc.Columns.Select(c => c.Column.MultiPartIdentifier.Identifiers.Last().Value).ToList();
                string cname = uc.ConstraintIdentifier?.Value ?? $"UQ_{ti.Name}_{cols[0]}";
                Execute($"CREATE UNIQUE INDEX {Q(ti.Name + "_" + cname)} ON {Q(ti.Name)} ({string.Join(", ", cols.Select(Q))})");
                if (uc.IsPrimaryKey) { ti.PkColumns = cols; ti.PkName = cname; } else ti.Uniques[cname] = cols;
            }
            else if (tc is DefaultConstraintDefinition dc && dc.Column != null && ti.Col(dc.Column.Value) is ColumnInfo col) col.Default = Text(dc.Expression);
        if (!ti.Temp) s.Db.SaveTable(s.Conn, ti);
    }

    public void CreateIndex(CreateIndexStatement ci)
    {
        var ti = ResolveTable(ci.OnName);
        var cols = ci.Columns.Select(c => Q(c.Column.MultiPartIdentifier.Identifiers.Last().Value) + (c.SortOrder == SortOrder.Descending ? " DESC" : ""));
        Execute($"CREATE {(ci.Unique ? "UNIQUE " : "")}INDEX IF NOT EXISTS {Q(ti.Name + "_" + ci.Name.Value)} ON {Q(ti.Name)} ({string.Join(", ", cols)})");
    }

    // ------------------------------------------------------------------ BULK INSERT
    public int BulkInsert(BulkInsertStatement bi)
    {
        var ti = ResolveTable(bi.To);
        string path = bi.From.Value ?? bi.From.Identifier?.Value ?? Text(bi.From).Trim('\'');
        string fieldTerm = "\t", rowTerm = "\n";
        int firstRow = 1;
        foreach (var o in bi.Options)
        {
            string v = o is LiteralBulkInsertOption lo ? lo.Value.Value : null;
            switch (o.OptionKind)
            {
                case BulkInsertOptionKind.FieldTerminator: fieldTerm = Unescape(v); break;
                case BulkInsertOptionKind.RowTerminator: rowTerm = Unescape(v); break;
                case BulkInsertOptionKind.FirstRow: firstRow = int.Parse(v); break;
            }
        }
        string local = path.Replace('\\', '/');
        if (local.Length > 2 && local[1] == ':') local = local[2..];
        if (!File.Exists(local))
            throw new TsqlException(4860, $"Cannot bulk load. The file \"{path}\" does not exist or you don't have file access rights.");
        var text = File.ReadAllText(local, Conv.Latin1);
        var lines = rowTerm == "\n" ? text.Replace("\r\n", "\n").Split('\n') : text.Split(rowTerm);
        int n = 0, lineNo = 0;
        var cols = ti.Columns.Where(c => !c.Identity).ToList();
        foreach (var line in lines)
        {
            lineNo++;
            if (lineNo < firstRow || line.Length == 0) continue;
            var f = line.Split(fieldTerm);
            pars.Clear(); pn = 0;
            var vals = cols.Select((c, i) => i < f.Length && f[i].Length > 0 ? Store(new X(Bind(f[i]), TType.VarChar(8000)), c) : "NULL");
            try { n += Execute($"INSERT INTO {TableSql(ti)} ({string.Join(", ", cols.Select(c => Q(c.Name)))}) VALUES ({string.Join(", ", vals)})"); }
            catch (TsqlException e) when (e.Number is 245 or 241 or 8114)
            {
                throw new TsqlException(4864, $"Bulk load data conversion error (type mismatch or invalid character for the specified codepage) for row {lineNo}, column {cols.Count}.", 16, true);
            }
        }
        return n;
    }

    static string Unescape(string v) => v == null ? null : v.Replace("\\t", "\t").Replace("\\n", "\n").Replace("\\r", "\r");
}
