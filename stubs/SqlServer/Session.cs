// Part of the stand-in for SQL Server (not SQL Server): one connection's session. It runs the procedural
// part of T-SQL itself (variables, IF/WHILE, cursors, EXEC of procedures, RETURN, transactions) and hands
// every query and data change, translated by Translator, to SQLite.
using Microsoft.Data.Sqlite;
using Microsoft.SqlServer.TransactSql.ScriptDom;

namespace SqlServerStandIn;

public sealed class Var
{
    public TType Type;
    public object Value;
}

public sealed class Frame
{
    public readonly Dictionary<string, Var> Vars = new(StringComparer.OrdinalIgnoreCase);
    public object ReturnValue;
    public TType ReturnType = TType.Unknown;
    public string Proc = "";
}

public sealed class Cursor
{
    public SelectStatement Select;
    public List<Col> Cols;
    public List<object[]> Rows;
    public int Pos = -1;
    public bool IsOpen;
}

enum Flow { Normal, Break, Continue, Return }

public sealed partial class Session : IDisposable
{
    public readonly Database Db;
    public readonly SqliteConnection Conn;
    public readonly string DbName, Host;
    public string DateFormat = "dmy";
    public int DateFirst = 1;
    public bool NoCount;
    public ISink Sink;
    public Frame Frame = new();
    public readonly Dictionary<string, Cursor> Cursors = new(StringComparer.OrdinalIgnoreCase);
    public readonly Dictionary<string, TableInfo> TempTables = new(StringComparer.OrdinalIgnoreCase);
    public long RowCount, Identity;
    public int FetchStatus = -1, LastError;
    int tranCount;
    string tranName;
    public long TranId;
    int depth;
    bool inProc;
    [ThreadStatic] public static TsqlException PendingError;

    public bool InTransaction => tranCount > 0;

    public Session(Database db, string dbName, string host)
    {
        Db = db; DbName = string.IsNullOrEmpty(dbName) ? db.Name : dbName; Host = host;
        Conn = db.Open(this);
    }

    public void Dispose()
    {
        try { if (tranCount > 0) Exec("ROLLBACK"); } catch { }
        Conn.Dispose();
    }

    public void Reset()
    {
        if (tranCount > 0) { try { Exec("ROLLBACK"); } catch { } tranCount = 0; tranName = null; }
        Frame = new Frame();
        Cursors.Clear();
        foreach (var t in TempTables.Keys.ToList()) { try { Exec($"DROP TABLE IF EXISTS temp.{Translator.Q(t)}"); } catch { } }
        TempTables.Clear();
        DateFormat = "dmy"; DateFirst = 1; NoCount = false;
    }

    void Exec(string sql)
    {
        using var k = Conn.CreateCommand();
        k.CommandText = sql;
        k.ExecuteNonQuery();
    }

    // ------------------------------------------------------------------ transactions
    public void BeginTran(string name)
    {
        if (tranCount == 0) { Exec("BEGIN"); tranName = name ?? ""; }
        tranCount++;
    }

    public void Commit()
    {
        if (tranCount == 0) throw new TsqlException(3902, "The COMMIT TRANSACTION request has no corresponding BEGIN TRANSACTION.", 16, true);
        tranCount--;
        if (tranCount == 0) { Exec("COMMIT"); tranName = null; }
    }

    readonly List<string> savepoints = new();

    public void Rollback(string name)
    {
        if (tranCount == 0) throw new TsqlException(3903, "The ROLLBACK TRANSACTION request has no corresponding BEGIN TRANSACTION.", 16, true);
        if (!string.IsNullOrEmpty(name) && name != tranName)
        {
            // a savepoint of that name?
            int i = savepoints.LastIndexOf(name);
            if (i >= 0)
            {
                Exec($"ROLLBACK TO {Translator.Q("sp_" + name)}");
                savepoints.RemoveRange(i + 1, savepoints.Count - i - 1);
                throw new RolledBackToSavepoint();
            }
            throw new TsqlException(6401, $"Cannot roll back {name}. No transaction or savepoint of that name was found.", 16, true);
        }
        Exec("ROLLBACK");
        tranCount = 0; tranName = null; savepoints.Clear();
    }

    public sealed class RolledBackToSavepoint : Exception { }

    public void Save(string name)
    {
        if (tranCount == 0) throw new TsqlException(628, "Cannot issue SAVE TRANSACTION when there is no active transaction.", 16, true);
        Exec($"SAVEPOINT {Translator.Q("sp_" + name)}");
        savepoints.Add(name);
    }

    // ------------------------------------------------------------------ batches
    public static TSqlScript Parse(string sql, out IList<ParseError> errors)
    {
        var parser = new TSql170Parser(true);
        var frag = parser.Parse(new StringReader(sql), out errors);
        return frag as TSqlScript;
    }

    public static TsqlException ParseFailure(ParseError e)
    {
        if (e.Number == 46030)
        {
            var m = System.Text.RegularExpressions.Regex.Match(e.Message, "character string '(.*)\\.?$", System.Text.RegularExpressions.RegexOptions.Singleline);
            string rest = m.Success ? m.Groups[1].Value.TrimEnd('.') : "";
            return new TsqlException(105, $"Unclosed quotation mark after the character string '{rest}'.") { Line = e.Line };
        }
        return new TsqlException(102, e.Message) { Line = e.Line };
    }

    public void ExecuteBatch(string sql, ISink sink, List<RpcParam> pars, bool inProc = false)
    {
        Sink = sink;
        var script = Parse(sql, out var errs);
        if (errs.Count > 0)
        {
            var first = ParseFailure(errs[0]);
            sink.Message(first, true);
            if (first.Number == 105)
            {
                var m = System.Text.RegularExpressions.Regex.Match(first.Message, "string '(.*)'\\.$", System.Text.RegularExpressions.RegexOptions.Singleline);
                sink.Message(new TsqlException(102, $"Incorrect syntax near '{(m.Success ? m.Groups[1].Value : "")}'.") { Line = first.Line }, true);
            }
            return;
        }
        var saved = Frame;
        Frame = new Frame();
        this.inProc = inProc;
        if (pars != null)
            foreach (var p in pars) Frame.Vars[p.Name] = new Var { Type = p.Type, Value = p.Value };
        try
        {
            foreach (var b in script.Batches)
                foreach (var st in b.Statements)
                {
                    var f = ExecTop(st);
                    if (f == Flow.Return) break;
                }
        }
        catch (TsqlException e) { LastError = e.Number; sink.Message(e, true); }
        finally
        {
            if (pars != null)
                foreach (var p in pars) if (p.Output && Frame.Vars.TryGetValue(p.Name, out var v)) p.Value = v.Value;
            Frame = saved;
            this.inProc = false;
        }
    }

    // Runs one statement; statement-level errors are reported and the batch goes on.
    Flow ExecTop(TSqlStatement st)
    {
        try { return Run(st); }
        catch (TsqlException e) when (e.StatementOnly)
        {
            LastError = e.Number;
            Sink.Message(e, true);
            return Flow.Normal;
        }
    }

    Flow RunList(StatementList list)
    {
        if (list == null) return Flow.Normal;
        foreach (var s in list.Statements)
        {
            var f = ExecTop(s);
            if (f != Flow.Normal) return f;
        }
        return Flow.Normal;
    }

    void Done(long n) { RowCount = n; if (!NoCount) Sink.Done(n, depth > 0 || inProc); }

    Flow Run(TSqlStatement st)
    {
        LastError = 0;
        switch (st)
        {
            case BeginEndBlockStatement be: return RunList(be.StatementList);
            case IfStatement ifs:
                if (Test(ifs.Predicate)) return Run(ifs.ThenStatement);
                return ifs.ElseStatement != null ? Run(ifs.ElseStatement) : Flow.Normal;
            case WhileStatement ws:
                {
                    int guard = 0;
                    while (Test(ws.Predicate))
                    {
                        var f = ws.Statement != null ? Run(ws.Statement) : Flow.Normal;
                        if (f == Flow.Break) break;
                        if (f == Flow.Return) return f;
                        if (++guard > 50_000_000) throw new TsqlException(50000, "WHILE loop runs too long.");
                    }
                    return Flow.Normal;
                }
            case BreakStatement: return Flow.Break;
            case ContinueStatement: return Flow.Continue;
            case ReturnStatement rs:
                if (rs.Expression != null)
                {
                    Frame.ReturnValue = Eval(rs.Expression, out var rt);
                    Frame.ReturnType = rt;
                    if (Frame.Proc.StartsWith("P:")) { Frame.ReturnValue = Conv.Cast(Frame.ReturnValue, rt, TType.Int, 0, DateFormat); Frame.ReturnType = TType.Int; }
                }
                return Flow.Return;
            case DeclareVariableStatement dv:
                foreach (var d in dv.Declarations)
                {
                    TType t = d.DataType is SqlDataTypeReference sd && sd.SqlDataTypeOption == SqlDataTypeOption.Cursor ? TType.Unknown : TType.FromRef(d.DataType);
                    var v = new Var { Type = t };
                    Frame.Vars[d.VariableName.Value] = v;
                    if (d.Value != null) v.Value = Conv.Cast(Eval(d.Value, out var vt), vt, t, 0, DateFormat);
                }
                return Flow.Normal;
            case SetVariableStatement sv: SetVariable(sv); return Flow.Normal;
            case SelectStatement ss: Select(ss); return Flow.Normal;
            case InsertStatement ins: Done(new Translator(this).Insert(ins)); return Flow.Normal;
            case UpdateStatement up: Done(new Translator(this).Update(up)); return Flow.Normal;
            case DeleteStatement del: Done(new Translator(this).Delete(del)); return Flow.Normal;
            case TruncateTableStatement tt:
                {
                    var tr = new Translator(this);
                    var ti = tr.ResolveTable(tt.TableName);
                    tr.Execute($"DELETE FROM {tr.TableSql(ti)}");
                    return Flow.Normal;
                }
            case ExecuteStatement ex: ExecStatement(ex); return Flow.Normal;
            case DeclareCursorStatement dc:
                if (Cursors.ContainsKey(dc.Name.Value)) throw new TsqlException(16915, $"A cursor with the name '{dc.Name.Value}' already exists.");
                Cursors[dc.Name.Value] = new Cursor { Select = dc.CursorDefinition.Select };
                return Flow.Normal;
            case OpenCursorStatement oc:
                {
                    var c = GetCursor(oc.Cursor);
                    if (c.IsOpen) throw new TsqlException(16905, "The cursor is already open.");
                    var tr = new Translator(this);
                    var q = tr.Query(c.Select.QueryExpression, null);
                    c.Cols = q.Cols; c.Rows = tr.Rows(q.Sql); c.Pos = -1; c.IsOpen = true;
                    RowCount = c.Rows.Count;
                    return Flow.Normal;
                }
            case FetchCursorStatement fc:
                {
                    var c = GetCursor(fc.Cursor);
                    if (!c.IsOpen) throw new TsqlException(16917, "Cursor is not open.");
                    var o = fc.FetchType?.Orientation ?? FetchOrientation.Next;
                    int pos = o switch
                    {
                        FetchOrientation.First => 0, FetchOrientation.Last => c.Rows.Count - 1, FetchOrientation.Prior => c.Pos - 1,
                        _ => c.Pos + 1
                    };
                    c.Pos = Math.Max(-1, Math.Min(pos, c.Rows.Count));
                    if (c.Pos >= 0 && c.Pos < c.Rows.Count)
                    {
                        FetchStatus = 0;
                        var row = c.Rows[c.Pos];
                        if (fc.IntoVariables.Count > 0 && fc.IntoVariables.Count != row.Length)
                            throw new TsqlException(16924, "Cursorfetch: The number of variables declared in the INTO list must match that of selected columns.");
                        for (int i = 0; i < fc.IntoVariables.Count; i++) Assign(fc.IntoVariables[i].Name, row[i], c.Cols[i].Type);
                        if (fc.IntoVariables.Count == 0) Sink.Result(c.Cols, new List<object[]> { row });
                    }
                    else FetchStatus = -1;
                    return Flow.Normal;
                }
            case CloseCursorStatement cc:
                {
                    var c = GetCursor(cc.Cursor);
                    if (!c.IsOpen) throw new TsqlException(16917, "Cursor is not open.");
                    c.IsOpen = false; c.Rows = null;
                    return Flow.Normal;
                }
            case DeallocateCursorStatement dc2:
                GetCursor(dc2.Cursor);
                Cursors.Remove(CursorName(dc2.Cursor));
                return Flow.Normal;
            case BeginTransactionStatement bt:
                {
                    bool was = InTransaction;
                    BeginTran(bt.Name?.Identifier?.Value ?? "");
                    if (!was && Sink is TokenWriter tw) tw.EnvChangeBytes(8, BitConverter.GetBytes(TranId = DateTime.Now.Ticks), Array.Empty<byte>());
                    return Flow.Normal;
                }
            case CommitTransactionStatement:
                {
                    long id = TranId;
                    Commit();
                    if (!InTransaction && Sink is TokenWriter tw) tw.EnvChangeBytes(9, Array.Empty<byte>(), BitConverter.GetBytes(id));
                    return Flow.Normal;
                }
            case RollbackTransactionStatement rb:
                {
                    long id = TranId;
                    try { Rollback(rb.Name?.Identifier?.Value ?? ""); }
                    catch (RolledBackToSavepoint) { return Flow.Normal; }
                    if (Sink is TokenWriter tw) tw.EnvChangeBytes(10, Array.Empty<byte>(), BitConverter.GetBytes(id));
                    return Flow.Normal;
                }
            case SaveTransactionStatement sv2: Save(sv2.Name?.Identifier?.Value ?? ""); return Flow.Normal;
            case PredicateSetStatement ps:
                if ((ps.Options & SetOptions.NoCount) != 0) { NoCount = ps.IsOn; if (Sink is TokenWriter tw2) tw2.NoCount = NoCount; }
                return Flow.Normal;
            case SetCommandStatement gs:
                foreach (var c in gs.Commands.OfType<GeneralSetCommand>())
                {
                    string v = c.Parameter switch { Literal l => l.Value, _ => c.Parameter?.ToString() };
                    if (c.CommandType == GeneralSetCommandType.DateFormat && v != null) DateFormat = v.ToLowerInvariant();
                    if (c.CommandType == GeneralSetCommandType.DateFirst && v != null) DateFirst = int.Parse(v);
                }
                return Flow.Normal;
            case SetTransactionIsolationLevelStatement: case UseStatement: case SetStatisticsStatement: case SetRowCountStatement:
                return Flow.Normal;
            case PrintStatement pr:
                {
                    var v = Eval(pr.Expression, out var t);
                    Sink.Message(new TsqlException(0, v == null ? "" : Conv.ToText(v, t, 0), 0), false);
                    return Flow.Normal;
                }
            case RaiseErrorStatement re:
                {
                    var msgv = Eval(re.FirstParameter, out var mt);
                    var sev = Convert.ToInt32(Eval(re.SecondParameter, out _));
                    var state = Convert.ToInt32(Eval(re.ThirdParameter, out _));
                    string msg = msgv is long n ? $"Error {n}" : Conv.ToText(msgv, mt, 0);
                    var args = re.OptionalParameters.Select(p => Eval(p, out _)).ToList();
                    int ai = 0;
                    msg = System.Text.RegularExpressions.Regex.Replace(msg, @"%[-+ 0#]*\d*(?:\.\d+)?[disuxXo]", m => ai < args.Count ? Convert.ToString(args[ai++], Conv.Inv) : m.Value);
                    var e = new TsqlException(msgv is long n2 ? (int)n2 : 50000, msg, (byte)sev) { State = (byte)state, StatementOnly = true };
                    if (sev <= 10) { Sink.Message(e, false); return Flow.Normal; }
                    throw e;
                }
            case ThrowStatement th:
                {
                    if (th.ErrorNumber == null) throw lastCaught ?? new TsqlException(10704, "To rethrow an error, a THROW statement must be used inside a CATCH block.");
                    var n = Convert.ToInt32(Eval(th.ErrorNumber, out _));
                    var m = Conv.ToText(Eval(th.Message, out var tm), tm, 0);
                    throw new TsqlException(n, m, 16) { State = Convert.ToByte(Eval(th.State, out _)) };
                }
            case TryCatchStatement tc:
                {
                    try { return RunListStrict(tc.TryStatements); }
                    catch (TsqlException e)
                    {
                        var prev = lastCaught; lastCaught = e;
                        try { return RunList(tc.CatchStatements); } finally { lastCaught = prev; }
                    }
                }
            case CreateTableStatement ct: new Translator(this).CreateTable(ct); return Flow.Normal;
            case DropTableStatement dt:
                foreach (var o in dt.Objects)
                {
                    var tr = new Translator(this);
                    var ti = tr.FindTable(o);
                    if (ti == null) { if (dt.IsIfExists) continue; throw new TsqlException(3701, $"Cannot drop the table '{o.BaseIdentifier.Value}', because it does not exist or you do not have permission."); }
                    tr.Execute($"DROP TABLE {tr.TableSql(ti)}");
                    if (ti.Temp) TempTables.Remove(ti.Name); else Db.Remove(Conn, ti.Name);
                }
                return Flow.Normal;
            case AlterTableAddTableElementStatement at: new Translator(this).AlterAdd(at); return Flow.Normal;
            case AlterTableConstraintModificationStatement: case AlterTableAlterColumnStatement: return Flow.Normal;
            case CreateIndexStatement ci: new Translator(this).CreateIndex(ci); return Flow.Normal;
            case ProcedureStatementBody pb when pb is CreateProcedureStatement or AlterProcedureStatement or CreateOrAlterProcedureStatement:
                SaveModule(pb.ProcedureReference.Name, "P", st); return Flow.Normal;
            case FunctionStatementBody fb when fb is CreateFunctionStatement or AlterFunctionStatement or CreateOrAlterFunctionStatement:
                SaveModule(fb.Name, "FN", st); return Flow.Normal;
            case ViewStatementBody vb when vb is CreateViewStatement or AlterViewStatement or CreateOrAlterViewStatement:
                SaveModule(vb.SchemaObjectName, "V", st); return Flow.Normal;
            case DropProcedureStatement dp: DropModules(dp.Objects, dp.IsIfExists); return Flow.Normal;
            case DropFunctionStatement df: DropModules(df.Objects, df.IsIfExists); return Flow.Normal;
            case DropViewStatement dvw: DropModules(dvw.Objects, dvw.IsIfExists); return Flow.Normal;
            case BulkInsertStatement bi: Done(new Translator(this).BulkInsert(bi)); return Flow.Normal;
            case WaitForStatement: return Flow.Normal;
            case GoToStatement: case LabelStatement:
                throw new TsqlException(50000, "GOTO is not supported by this SQL Server stand-in.");
        }
        throw new TsqlException(50000, $"Statement {st.GetType().Name} is not supported by this SQL Server stand-in.");
    }

    TsqlException lastCaught;
    public TsqlException CaughtError => lastCaught;

    Flow RunListStrict(StatementList list)
    {
        foreach (var s in list.Statements)
        {
            var f = Run(s);
            if (f != Flow.Normal) return f;
        }
        return Flow.Normal;
    }

    void SaveModule(SchemaObjectName name, string kind, TSqlStatement st)
    {
        string text = Translator.Text(st);
        string n = name.BaseIdentifier.Value;
        if (st is CreateProcedureStatement or CreateFunctionStatement or CreateViewStatement && Db.Module(n) != null)
            throw new TsqlException(2714, $"There is already an object named '{n}' in the database.");
        Db.SaveModule(Conn, new Module { Name = n, Kind = kind, Text = text });
    }

    void DropModules(IList<SchemaObjectName> names, bool ifExists)
    {
        foreach (var o in names)
        {
            var n = o.BaseIdentifier.Value;
            if (Db.Module(n) == null) { if (ifExists) continue; throw new TsqlException(3701, $"Cannot drop the object '{n}', because it does not exist or you do not have permission."); }
            Db.Remove(Conn, n);
        }
    }

    static string CursorName(CursorId c) => c.Name.Value is string s && s.Length > 0 ? s : c.Name.Identifier?.Value;

    Cursor GetCursor(CursorId id)
    {
        var n = CursorName(id);
        if (!Cursors.TryGetValue(n, out var c)) throw new TsqlException(16916, $"A cursor with the name '{n}' does not exist.");
        return c;
    }

    // ------------------------------------------------------------------ variables
    public Var GetVar(string name)
    {
        if (!Frame.Vars.TryGetValue(name, out var v)) throw new TsqlException(137, $"Must declare the scalar variable \"{name}\".");
        return v;
    }

    public void Assign(string name, object value, TType srcType)
    {
        var v = GetVar(name);
        v.Value = Conv.Cast(value, srcType, v.Type, 0, DateFormat);
    }

    TType TypeOfLast = TType.Unknown;

    // Value of an expression outside a query (SET, IF, RETURN, procedure arguments).
    public object Eval(ScalarExpression e, out TType t)
    {
        switch (e)
        {
            case VariableReference vr: { var v = GetVar(vr.Name); t = v.Type; TypeOfLast = t; return v.Value; }
            case IntegerLiteral il when long.TryParse(il.Value, out var l): t = l is >= int.MinValue and <= int.MaxValue ? TType.Int : TType.BigInt; TypeOfLast = t; return l;
            case StringLiteral sl: t = sl.IsNational ? TType.NVarChar(Math.Max(1, sl.Value.Length)) : TType.VarChar(Math.Max(1, sl.Value.Length)); TypeOfLast = t; return sl.Value;
            case NullLiteral: t = TType.Null; TypeOfLast = t; return null;
        }
        var tr = new Translator(this);
        var x = tr.E(e, null);
        t = x.T; TypeOfLast = t;
        var rows = tr.Rows("SELECT " + x.S);
        return rows.Count > 0 ? rows[0][0] : null;
    }

    public bool Test(BooleanExpression b)
    {
        var tr = new Translator(this);
        var rows = tr.Rows($"SELECT CASE WHEN {tr.B(b, null)} THEN 1 ELSE 0 END");
        return rows.Count > 0 && rows[0][0] is long l && l == 1;
    }

    void SetVariable(SetVariableStatement sv)
    {
        if (sv.CursorDefinition != null)
        {
            Cursors[sv.Variable.Name] = new Cursor { Select = sv.CursorDefinition.Select };
            return;
        }
        var v = GetVar(sv.Variable.Name);
        var val = Eval(sv.Expression, out var t);
        if (sv.AssignmentKind != AssignmentKind.Equals)
        {
            var tr = new Translator(this);
            var bin = new BinaryExpression
            {
                FirstExpression = sv.Variable,
                SecondExpression = sv.Expression,
                BinaryExpressionType = sv.AssignmentKind switch
                {
                    AssignmentKind.AddEquals => BinaryExpressionType.Add, AssignmentKind.SubtractEquals => BinaryExpressionType.Subtract,
                    AssignmentKind.MultiplyEquals => BinaryExpressionType.Multiply, AssignmentKind.DivideEquals => BinaryExpressionType.Divide,
                    _ => BinaryExpressionType.Modulo
                }
            };
            val = Eval(bin, out t);
        }
        v.Value = Conv.Cast(val, t, v.Type, 0, DateFormat);
    }

    void Select(SelectStatement ss)
    {
        var tr = new Translator(this);
        if (ss.Into != null) { Done(tr.SelectInto(ss)); return; }
        if (ss.QueryExpression is QuerySpecification qs && qs.SelectElements.Any(x => x is SelectSetVariable))
        {
            var q = tr.Query(qs, null, assignment: true);
            var rows = tr.Rows(q.Sql);
            var sets = qs.SelectElements.OfType<SelectSetVariable>().ToList();
            foreach (var row in rows)
                for (int i = 0; i < sets.Count; i++)
                {
                    if (sets[i].AssignmentKind == AssignmentKind.AddEquals)
                    {
                        var v = GetVar(sets[i].Variable.Name);
                        var cur = v.Value;
                        object nv = cur == null || row[i] == null ? null :
                            v.Type.IsString ? Conv.ToText(cur, v.Type, 0) + Conv.ToText(row[i], q.Cols[i].Type, 0) :
                            (object)(Conv.ToDecimal(cur) + Conv.ToDecimal(row[i]));
                        v.Value = Conv.Cast(Conv.FromClr(nv), v.Type.IsString ? v.Type : TType.Dec(38, 10), v.Type, 0, DateFormat);
                    }
                    else Assign(sets[i].Variable.Name, row[i], q.Cols[i].Type);
                }
            RowCount = rows.Count;
            return;
        }
        var qq = tr.Query(ss.QueryExpression, null);
        var rs = tr.Rows(qq.Sql);
        RowCount = rs.Count;
        Sink.Result(qq.Cols, rs);
        if (Sink is TokenWriter tw && (depth > 0 || inProc)) tw.MarkProcDone();
    }

    // ------------------------------------------------------------------ procedures and functions
    internal void ExecStatement(ExecuteStatement ex)
    {
        var spec = ex.ExecuteSpecification;
        if (spec.ExecutableEntity is ExecutableStringList esl)
        {
            var sql = string.Concat(esl.Strings.Select(s => Conv.ToText(Eval(s, out var t), t, 0)));
            var saved = Frame;
            var script = Parse(sql, out var errs);
            if (errs.Count > 0) throw ParseFailure(errs[0]);
            Frame = new Frame();
            try { foreach (var b in script.Batches) foreach (var s in b.Statements) if (ExecTop(s) == Flow.Return) break; }
            finally { Frame = saved; }
            return;
        }
        var pr = (ExecutableProcedureReference)spec.ExecutableEntity;
        string name = pr.ProcedureReference.ProcedureReference.Name.BaseIdentifier.Value;
        var args = new List<(string name, object value, TType type, bool output, string target)>();
        foreach (var p in pr.Parameters)
        {
            object v = null; TType t = TType.Null;
            if (p.ParameterValue is not DefaultLiteral)
                v = Eval(p.ParameterValue, out t);
            else t = null;
            args.Add((p.Variable?.Name, v, t, p.IsOutput, p.IsOutput && p.ParameterValue is VariableReference vr ? vr.Name : null));
        }
        if (name.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase))
        {
            var rps = args.Skip(2).Select((a, i) => new RpcParam { Name = a.name, Type = a.type, Value = a.value, Output = a.output }).ToList();
            ExecuteBatch(Conv.ToText(args[0].value, args[0].type, 0), Sink, rps, inProc: true);
            return;
        }
        var ret = CallProc(name, args, out var outs);
        foreach (var (target, val, t) in outs) Assign(target, val, t);
        if (spec.Variable != null) Assign(spec.Variable.Name, ret, TType.Int);
    }

    public object CallProc(string name, List<(string name, object value, TType type, bool output, string target)> args,
        out List<(string target, object value, TType type)> outs)
    {
        outs = new();
        var m = Db.Module(name);
        if (m == null || m.Kind != "P") throw new TsqlException(2812, $"Could not find stored procedure '{name}'.");
        var def = (ProcedureStatementBody)m.Def;
        var frame = new Frame { Proc = "P:" + m.Name };
        var map = new List<(ProcedureParameter p, int argIndex)>();
        for (int i = 0; i < def.Parameters.Count; i++)
        {
            var p = def.Parameters[i];
            var t = TType.FromRef(p.DataType);
            int ai = args.FindIndex(a => a.name != null && a.name.Equals(p.VariableName.Value, StringComparison.OrdinalIgnoreCase));
            if (ai < 0 && i < args.Count && args[i].name == null) ai = i;
            object v;
            if (ai >= 0 && args[ai].type != null) v = Conv.Cast(args[ai].value, args[ai].type, t, 0, DateFormat);
            else if (p.Value != null) v = Conv.Cast(Eval(p.Value, out var dt), dt, t, 0, DateFormat);
            else throw new TsqlException(201, $"Procedure or function '{m.Name}' expects parameter '{p.VariableName.Value}', which was not supplied.") { Proc = m.Name };
            frame.Vars[p.VariableName.Value] = new Var { Type = t, Value = v };
            map.Add((p, ai));
        }
        if (args.Count > def.Parameters.Count)
            throw new TsqlException(8144, $"Procedure or function {m.Name} has too many arguments specified.") { Proc = m.Name };
        var saved = Frame;
        Frame = frame;
        depth++;
        if (depth > 32) { depth--; Frame = saved; throw new TsqlException(217, "Maximum stored procedure, function, trigger, or view nesting level exceeded (limit 32)."); }
        try
        {
            try { RunList(def.StatementList); }
            catch (TsqlException e) { if (string.IsNullOrEmpty(e.Proc)) e.Proc = m.Name; throw; }
        }
        finally
        {
            depth--;
            Frame = saved;
        }
        foreach (var (p, ai) in map)
            if (ai >= 0 && args[ai].output && p.Modifier == ParameterModifier.Output && args[ai].target != null)
            {
                var v = frame.Vars[p.VariableName.Value];
                outs.Add((args[ai].target, v.Value, v.Type));
            }
        // a procedure ends with RETURN value, or returns 0
        return frame.ReturnValue == null ? 0L : Conv.Cast(frame.ReturnValue, TType.Int, TType.Int, 0, DateFormat);
    }

    // A procedure called by name over RPC (CommandType.StoredProcedure).
    public List<RpcParam> ExecuteProcRpc(string name, List<RpcParam> ps, TokenWriter tw, out int ret)
    {
        Sink = tw;
        ret = 0;
        var idx = name.LastIndexOf('.');
        if (idx >= 0) name = name[(idx + 1)..];
        name = name.Trim('[', ']');
        try
        {
            var args = ps.Select(p => (p.Name, p.Value, p.Type, p.Output, p.Output ? p.Name : null)).ToList();
            var saved = Frame;
            Frame = new Frame();
            foreach (var p in ps) Frame.Vars[p.Name] = new Var { Type = p.Type, Value = p.Value };
            inProc = true;
            try
            {
                ret = Convert.ToInt32(CallProc(name, args, out var outs));
                foreach (var (target, val, t) in outs)
                {
                    var p = ps.First(x => x.Name.Equals(target, StringComparison.OrdinalIgnoreCase));
                    p.Value = Conv.Cast(val, t, p.Type, 0, DateFormat);
                }
            }
            finally { Frame = saved; inProc = false; }
        }
        catch (TsqlException e) { LastError = e.Number; tw.Message(e, true); }
        return ps;
    }

    // A scalar user function called inside a query (through SQLite).
    public object CallFunction(string name, object[] args, out TType rt)
    {
        var m = Db.Module(name);
        if (m == null || m.Kind != "FN") throw new TsqlException(4121, $"Cannot find either column \"dbo\" or the user-defined function or aggregate \"dbo.{name}\", or the name is ambiguous.");
        var def = (FunctionStatementBody)m.Def;
        if (def.ReturnType is not ScalarFunctionReturnType sr) throw new TsqlException(50000, $"Only scalar functions are supported by this SQL Server stand-in ({name}).");
        rt = TType.FromRef(sr.DataType);
        if (args.Length != def.Parameters.Count)
            throw new TsqlException(313, $"An insufficient number of arguments were supplied for the procedure or function dbo.{m.Name}.");
        var frame = new Frame { Proc = "FN:" + m.Name };
        for (int i = 0; i < def.Parameters.Count; i++)
        {
            var p = def.Parameters[i];
            var t = TType.FromRef(p.DataType);
            frame.Vars[p.VariableName.Value] = new Var { Type = t, Value = Conv.Cast(args[i], Conv.Guess(args[i]), t, 0, DateFormat) };
        }
        var saved = Frame; var savedSink = Sink;
        Frame = frame; Sink = new NullSink();
        depth++;
        try
        {
            if (depth > 32) throw new TsqlException(217, "Maximum stored procedure, function, trigger, or view nesting level exceeded (limit 32).");
            RunListStrict(def.StatementList);
        }
        finally { depth--; Frame = saved; Sink = savedSink; }
        return Conv.Cast(frame.ReturnValue, frame.ReturnType, rt, 0, DateFormat);
    }

    public TType FunctionType(string name)
    {
        var m = Db.Module(name);
        if (m == null || m.Kind != "FN") return null;
        var def = (FunctionStatementBody)m.Def;
        return def.ReturnType is ScalarFunctionReturnType sr ? TType.FromRef(sr.DataType) : TType.Unknown;
    }
}
