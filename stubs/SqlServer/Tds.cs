// Part of the stand-in for SQL Server (not SQL Server): the TDS protocol (7.4, no encryption) as the
// managed SqlClient speaks it: PRELOGIN, LOGIN7, SQL batches, RPC (sp_executesql and procedures by name),
// transaction manager requests and attention. Results are sent as COLMETADATA/ROW/DONE tokens.
using System.Net.Sockets;
using System.Numerics;
using System.Text;

namespace SqlServerStandIn;

public sealed class Col
{
    public string Name;
    public TType Type;
    public Col(string name, TType type) { Name = name ?? ""; Type = type; }
}

public interface ISink
{
    void Result(List<Col> cols, List<object[]> rows);
    void Done(long rowCount, bool inProc, bool select = false);
    void Message(TsqlException e, bool error);
}

public sealed class NullSink : ISink
{
    public readonly List<string> Errors = new();
    public void Result(List<Col> cols, List<object[]> rows) { }
    public void Done(long rowCount, bool inProc, bool select = false) { }
    public void Message(TsqlException e, bool error) { if (error) Errors.Add($"Msg {e.Number}: {e.Message}"); }
}

// Builds the token stream of one response.
public sealed class TokenWriter : ISink
{
    public readonly MemoryStream Ms = new();
    readonly BinaryWriter w;
    bool pendingDone;
    byte pendingToken;
    ushort pendingStatus;
    long pendingCount;
    ushort pendingCmd = 0xC1;
    public bool NoCount;
    public bool InTran;
    public static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 };  // SQL_Latin1_General_CP1_CI_AS

    public TokenWriter() { w = new BinaryWriter(Ms, Encoding.Unicode); }

    void FlushDone(bool final)
    {
        if (!pendingDone) return;
        pendingDone = false;
        ushort st = pendingStatus;
        if (!final) st |= 0x01;
        if (InTran) st |= 0x04;
        w.Write(pendingToken); w.Write(st); w.Write(pendingCmd); w.Write((ulong)pendingCount);
    }

    void Token(byte t) { FlushDone(false); w.Write(t); }

    public void Done(long rowCount, bool inProc, bool select = false)
    {
        FlushDone(false);
        pendingCmd = select ? (ushort)0xC1 : (ushort)0xC3;
        pendingDone = true; pendingToken = inProc ? (byte)0xFF : (byte)0xFD;
        pendingStatus = (ushort)(rowCount >= 0 && !NoCount ? 0x10 : 0);
        pendingCount = Math.Max(0, rowCount);
    }

    public bool HadError;
    public void Message(TsqlException e, bool error)
    {
        Token(error ? (byte)0xAA : (byte)0xAB);
        var body = new MemoryStream();
        var b = new BinaryWriter(body, Encoding.Unicode);
        b.Write(e.Number); b.Write(e.State); b.Write(error ? Math.Max((byte)11, e.Severity) : Math.Min((byte)10, e.Severity));
        UsVarchar(b, e.Message); BVarchar(b, "STANDIN"); BVarchar(b, e.Proc ?? ""); b.Write(e.Line);
        w.Write((ushort)body.Length); w.Write(body.ToArray());
        if (error) { HadError = true; if (pendingDone) pendingStatus |= 0x02; else { Done(-1, false); pendingStatus |= 0x02; } }
    }

    public void ErrorDone() { }

    public static void UsVarchar(BinaryWriter b, string s) { b.Write((ushort)s.Length); b.Write(Encoding.Unicode.GetBytes(s)); }
    public static void BVarchar(BinaryWriter b, string s) { if (s.Length > 255) s = s[..255]; b.Write((byte)s.Length); b.Write(Encoding.Unicode.GetBytes(s)); }

    public void EnvChange(byte type, string nv, string ov)
    {
        Token(0xE3);
        var body = new MemoryStream(); var b = new BinaryWriter(body, Encoding.Unicode);
        b.Write(type); BVarchar(b, nv); BVarchar(b, ov);
        w.Write((ushort)body.Length); w.Write(body.ToArray());
    }

    public void EnvChangeBytes(byte type, byte[] nv, byte[] ov)
    {
        Token(0xE3);
        w.Write((ushort)(1 + 1 + nv.Length + 1 + ov.Length));
        w.Write(type); w.Write((byte)nv.Length); w.Write(nv); w.Write((byte)ov.Length); w.Write(ov);
    }

    public void LoginAck()
    {
        Token(0xAD);
        var body = new MemoryStream(); var b = new BinaryWriter(body, Encoding.Unicode);
        b.Write((byte)1); b.Write(new byte[] { 0x74, 0x00, 0x00, 0x04 });
        BVarchar(b, "Microsoft SQL Server");
        b.Write(new byte[] { 15, 0, 0x07, 0xD0 });
        w.Write((ushort)body.Length); w.Write(body.ToArray());
    }

    public void ReturnStatus(int v) { Token(0x79); w.Write(v); }

    public void ReturnValue(int ordinal, string name, TType t, object v)
    {
        Token(0xAC);
        w.Write((ushort)ordinal); BVarchar(w, name); w.Write((byte)0x01);
        w.Write((uint)0); w.Write((ushort)0x0001);
        var wt = WireType.Of(t);
        wt.WriteInfo(w);
        wt.WriteValue(w, Conv.ToClr(v, t));
    }

    public void DoneProc(int status = 0)
    {
        FlushDone(false);
        pendingDone = true; pendingToken = 0xFE; pendingStatus = (ushort)status; pendingCount = 0;
    }

    public void Result(List<Col> cols, List<object[]> rows)
    {
        // columns whose type the query did not tell take it from their values
        for (int i = 0; i < cols.Count; i++)
        {
            if (cols[i].Type.IsKnown) continue;
            TType g = null;
            foreach (var r in rows)
            {
                var t = Conv.Guess(r[i]);
                if (!t.IsKnown) continue;
                if (g == null || t.Precedence > g.Precedence) g = t;
                else if (t.IsString && g.IsString) g = TType.NVarChar(Math.Max(g.Len, t.Len));
            }
            cols[i] = new Col(cols[i].Name, g ?? TType.Int);
        }
        var wts = cols.Select(c => WireType.Of(c.Type)).ToArray();
        Token(0x81);
        w.Write((ushort)cols.Count);
        for (int i = 0; i < cols.Count; i++)
        {
            w.Write((uint)0); w.Write((ushort)0x0009);  // nullable, updatable unknown
            wts[i].WriteInfo(w);
            BVarchar(w, cols[i].Name);
        }
        foreach (var r in rows)
        {
            w.Write((byte)0xD1);
            for (int i = 0; i < cols.Count; i++) wts[i].WriteValue(w, Conv.ToClr(r[i], cols[i].Type));
        }
        Done(rows.Count, false, true);
    }

    public void ResultInProc(List<Col> cols, List<object[]> rows) { Result(cols, rows); }

    public byte[] Finish()
    {
        if (!pendingDone) Done(-1, false);
        if (pendingToken == 0xFF) pendingToken = 0xFD;
        FlushDone(true);
        return Ms.ToArray();
    }

    public void MarkProcDone() { if (pendingDone && pendingToken == 0xFD) pendingToken = 0xFF; }
}

// How one T-SQL type travels on the wire.
public sealed class WireType
{
    public byte Code;
    public int MaxLen;     // for variable-length types; 0xFFFF = PLP (max)
    public byte Prec, Scale;
    public bool Unicode, Plp;

    public static WireType Of(TType t)
    {
        switch (t.Kind)
        {
            case K.Bit: return new WireType { Code = 0x68, MaxLen = 1 };
            case K.TinyInt: return new WireType { Code = 0x26, MaxLen = 1 };
            case K.SmallInt: return new WireType { Code = 0x26, MaxLen = 2 };
            case K.Int: return new WireType { Code = 0x26, MaxLen = 4 };
            case K.BigInt: return new WireType { Code = 0x26, MaxLen = 8 };
            case K.Decimal: return new WireType { Code = 0x6C, Prec = (byte)t.Prec, Scale = (byte)t.Scale, MaxLen = DecLen(t.Prec) };
            case K.Money: case K.SmallMoney: return new WireType { Code = 0x6C, Prec = 19, Scale = 4, MaxLen = DecLen(19) };
            case K.Float: return new WireType { Code = 0x6D, MaxLen = 8 };
            case K.Real: return new WireType { Code = 0x6D, MaxLen = 4 };
            case K.DateTime: case K.SmallDateTime: return new WireType { Code = 0x6F, MaxLen = 8 };
            case K.Date: return new WireType { Code = 0x28 };
            case K.Time: return new WireType { Code = 0x29, Scale = (byte)t.Scale };
            case K.DateTime2: return new WireType { Code = 0x2A, Scale = (byte)t.Scale };
            case K.UniqueIdentifier: return new WireType { Code = 0x24, MaxLen = 16 };
            case K.Char: case K.VarChar: case K.Text:
                if (t.Len < 0 || t.Len > 8000 || t.Kind == K.Text) return new WireType { Code = 0xA7, MaxLen = 0xFFFF, Plp = true };
                return new WireType { Code = t.Kind == K.Char ? (byte)0xAF : (byte)0xA7, MaxLen = Math.Max(1, t.Len) };
            case K.NChar: case K.NVarChar: case K.NText:
                if (t.Len < 0 || t.Len > 4000 || t.Kind == K.NText) return new WireType { Code = 0xE7, MaxLen = 0xFFFF, Plp = true, Unicode = true };
                return new WireType { Code = t.Kind == K.NChar ? (byte)0xEF : (byte)0xE7, MaxLen = Math.Max(1, t.Len) * 2, Unicode = true };
            case K.Binary: case K.VarBinary: case K.Image:
                if (t.Len < 0 || t.Len > 8000 || t.Kind == K.Image) return new WireType { Code = 0xA5, MaxLen = 0xFFFF, Plp = true };
                return new WireType { Code = t.Kind == K.Binary ? (byte)0xAD : (byte)0xA5, MaxLen = Math.Max(1, t.Len) };
        }
        return new WireType { Code = 0x26, MaxLen = 4 };
    }

    static int DecLen(int p) => p <= 9 ? 5 : p <= 19 ? 9 : p <= 28 ? 13 : 17;

    public void WriteInfo(BinaryWriter w)
    {
        w.Write(Code);
        switch (Code)
        {
            case 0x26: case 0x68: case 0x6D: case 0x6F: case 0x24: w.Write((byte)MaxLen); break;
            case 0x6C: case 0x6A: w.Write((byte)MaxLen); w.Write(Prec); w.Write(Scale); break;
            case 0x28: break;
            case 0x29: case 0x2A: w.Write(Scale); break;
            case 0xA7: case 0xAF: case 0xE7: case 0xEF: w.Write((ushort)MaxLen); w.Write(TokenWriter.Collation); break;
            case 0xA5: case 0xAD: w.Write((ushort)MaxLen); break;
        }
    }

    public void WriteValue(BinaryWriter w, object v)
    {
        switch (Code)
        {
            case 0x26:
                if (v == null) { w.Write((byte)0); return; }
                long l = Convert.ToInt64(v);
                w.Write((byte)MaxLen);
                if (MaxLen == 1) w.Write((byte)l); else if (MaxLen == 2) w.Write((short)l); else if (MaxLen == 4) w.Write((int)l); else w.Write(l);
                return;
            case 0x68:
                if (v == null) { w.Write((byte)0); return; }
                w.Write((byte)1); w.Write((byte)((bool)v ? 1 : 0)); return;
            case 0x6D:
                if (v == null) { w.Write((byte)0); return; }
                w.Write((byte)MaxLen);
                if (MaxLen == 4) w.Write((float)(double)v); else w.Write((double)v);
                return;
            case 0x6C: case 0x6A:
                {
                    if (v == null) { w.Write((byte)0); return; }
                    decimal m = (decimal)v;
                    var bits = decimal.GetBits(m);
                    int sc = (bits[3] >> 16) & 0xFF;
                    bool neg = bits[3] < 0;
                    var mant = new BigInteger((uint)bits[0]) | (new BigInteger((uint)bits[1]) << 32) | (new BigInteger((uint)bits[2]) << 64);
                    if (Scale >= sc) mant *= BigInteger.Pow(10, Scale - sc);
                    else { var div = BigInteger.Pow(10, sc - Scale); var q = BigInteger.DivRem(mant, div, out var rem); if (rem * 2 >= div) q += 1; mant = q; }
                    var bytes = mant.ToByteArray();
                    var outb = new byte[MaxLen - 1];
                    Array.Copy(bytes, outb, Math.Min(bytes.Length, outb.Length));
                    w.Write((byte)MaxLen); w.Write((byte)(neg && !mant.IsZero ? 0 : 1)); w.Write(outb);
                    return;
                }
            case 0x6F:
                {
                    if (v == null) { w.Write((byte)0); return; }
                    var d = (DateTime)v;
                    int days = (int)(d.Date - new DateTime(1900, 1, 1)).TotalDays;
                    uint ticks = (uint)Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3);
                    w.Write((byte)8); w.Write(days); w.Write(ticks); return;
                }
            case 0x28:
                {
                    if (v == null) { w.Write((byte)0); return; }
                    var d = (DateTime)v; int days = (int)(d.Date - DateTime.MinValue).TotalDays;
                    w.Write((byte)3); w.Write((byte)days); w.Write((byte)(days >> 8)); w.Write((byte)(days >> 16)); return;
                }
            case 0x29: case 0x2A:
                {
                    if (v == null) { w.Write((byte)0); return; }
                    var d = (DateTime)v;
                    int n = Scale <= 2 ? 3 : Scale <= 4 ? 4 : 5;
                    long t = d.TimeOfDay.Ticks / (long)Math.Pow(10, 7 - Scale);
                    int total = n + (Code == 0x2A ? 3 : 0);
                    w.Write((byte)total);
                    for (int i = 0; i < n; i++) w.Write((byte)(t >> (8 * i)));
                    if (Code == 0x2A) { int days = (int)(d.Date - DateTime.MinValue).TotalDays; w.Write((byte)days); w.Write((byte)(days >> 8)); w.Write((byte)(days >> 16)); }
                    return;
                }
            case 0x24:
                if (v == null) { w.Write((byte)0); return; }
                w.Write((byte)16); w.Write(Guid.TryParse(v.ToString(), out var g) ? g.ToByteArray() : new byte[16]); return;
        }
        // character and binary types
        byte[] data = v switch
        {
            null => null,
            byte[] b => b,
            string s => Unicode ? Encoding.Unicode.GetBytes(s) : Conv.Latin1.GetBytes(s),
            _ => Encoding.Unicode.GetBytes(v.ToString())
        };
        if (Plp)
        {
            if (data == null) { w.Write(ulong.MaxValue); return; }
            w.Write((ulong)data.Length);
            if (data.Length > 0) { w.Write((uint)data.Length); w.Write(data); }
            w.Write((uint)0);
            return;
        }
        if (data == null) { w.Write((ushort)0xFFFF); return; }
        if (data.Length > 8000) data = data[..8000];
        w.Write((ushort)data.Length); w.Write(data);
    }
}

public sealed class RpcParam
{
    public string Name;
    public TType Type;
    public object Value;   // stored form
    public bool Output;
}

// One client connection.
public sealed class TdsConnection
{
    readonly TcpClient client;
    readonly NetworkStream ns;
    readonly Database db;
    Session session;
    int packetSize = 4096;
    byte packetId;
    static int spidSeq = 50;
    readonly int spid = Interlocked.Increment(ref spidSeq);
    static long tranSeq;

    public TdsConnection(TcpClient c, Database db) { client = c; ns = c.GetStream(); this.db = db; }

    public void Run()
    {
        try
        {
            while (true)
            {
                var (type, status, payload) = ReadMessage();
                if (payload == null) break;
                if ((status & 0x18) != 0 && session != null) session.Reset();
                switch (type)
                {
                    case 0x12: SendPrelogin(); break;
                    case 0x10: Login(payload); break;
                    case 0x01: SqlBatch(payload); break;
                    case 0x03: Rpc(payload); break;
                    case 0x0E: TransactionManager(payload); break;
                    case 0x06: Send(new byte[] { 0xFD, 0x20, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0 }); break;
                    default: Log($"unknown packet type {type:X2}"); return;
                }
            }
        }
        catch (IOException) { }
        catch (Exception e) { Log("connection ended: " + e); }
        finally
        {
            try { session?.Dispose(); } catch { }
            client.Close();
        }
    }

    static void Log(string s) { if (Program.Verbose) Console.Error.WriteLine(s); }

    (byte, byte, byte[]) ReadMessage()
    {
        var ms = new MemoryStream();
        var hdr = new byte[8];
        byte type = 0, status;
        byte firstStatus = 0;
        bool first = true;
        do
        {
            if (!ReadExact(hdr, 8)) return (0, 0, null);
            type = hdr[0]; status = hdr[1];
            if (first) { firstStatus = status; first = false; }
            int len = (hdr[2] << 8) | hdr[3];
            var body = new byte[len - 8];
            if (!ReadExact(body, body.Length)) return (0, 0, null);
            ms.Write(body);
        } while ((status & 0x01) == 0);
        return (type, firstStatus, ms.ToArray());
    }

    bool ReadExact(byte[] b, int n)
    {
        int off = 0;
        while (off < n) { int r = ns.Read(b, off, n - off); if (r <= 0) return false; off += r; }
        return true;
    }

    void Send(byte[] data, byte type = 0x04)
    {
        int max = packetSize - 8;
        int off = 0;
        do
        {
            int n = Math.Min(max, data.Length - off);
            var pkt = new byte[n + 8];
            pkt[0] = type; pkt[1] = (byte)(off + n >= data.Length ? 1 : 0);
            pkt[2] = (byte)((n + 8) >> 8); pkt[3] = (byte)(n + 8);
            pkt[4] = (byte)(spid >> 8); pkt[5] = (byte)spid; pkt[6] = ++packetId; pkt[7] = 0;
            Array.Copy(data, off, pkt, 8, n);
            ns.Write(pkt);
            off += n;
        } while (off < data.Length);
        ns.Flush();
    }

    void SendPrelogin()
    {
        // options: VERSION, ENCRYPTION (NOT_SUP), INSTOPT, THREADID, MARS
        var opts = new List<(byte, byte[])>
        {
            (0, new byte[] { 15, 0, 0x07, 0xD0, 0, 0 }), (1, new byte[] { 2 }), (2, new byte[] { 0 }), (3, new byte[0]), (4, new byte[] { 0 })
        };
        var ms = new MemoryStream();
        int off = opts.Count * 5 + 1;
        foreach (var (t, d) in opts) { ms.WriteByte(t); ms.WriteByte((byte)(off >> 8)); ms.WriteByte((byte)off); ms.WriteByte((byte)(d.Length >> 8)); ms.WriteByte((byte)d.Length); off += d.Length; }
        ms.WriteByte(0xFF);
        foreach (var (_, d) in opts) ms.Write(d);
        Send(ms.ToArray());
    }

    static string Ucs2(byte[] p, int offPos)
    {
        int off = BitConverter.ToUInt16(p, offPos), len = BitConverter.ToUInt16(p, offPos + 2);
        return Encoding.Unicode.GetString(p, off, len * 2);
    }

    void Login(byte[] p)
    {
        int reqPacket = BitConverter.ToInt32(p, 8);
        string host = Ucs2(p, 36), user = Ucs2(p, 40), app = Ucs2(p, 48), database = Ucs2(p, 68);
        if (string.IsNullOrEmpty(database)) database = db.Name;
        session = new Session(db, database, host);
        var tw = new TokenWriter();
        tw.EnvChange(1, database, "master");
        tw.Message(new TsqlException(5701, $"Changed database context to '{database}'.", 0), false);
        tw.EnvChange(2, "Español", "");
        tw.EnvChangeBytes(7, TokenWriter.Collation, Array.Empty<byte>());
        int newSize = reqPacket >= 512 && reqPacket <= 32767 ? reqPacket : 4096;
        tw.EnvChange(4, newSize.ToString(), packetSize.ToString());
        tw.LoginAck();
        Send(tw.Finish());
        packetSize = newSize;
        Log($"login {user} from {host} ({app}) db {database}");
    }

    static int SkipAllHeaders(byte[] p)
    {
        if (p.Length < 4) return 0;
        int total = BitConverter.ToInt32(p, 0);
        return total >= 4 && total < p.Length ? total : 0;
    }

    TokenWriter NewWriter() => new() { NoCount = session.NoCount, InTran = session.InTransaction };

    void SqlBatch(byte[] p)
    {
        int off = SkipAllHeaders(p);
        string sql = Encoding.Unicode.GetString(p, off, p.Length - off);
        Log("batch: " + sql);
        var tw = NewWriter();
        session.Sink = tw;
        session.ExecuteBatch(sql, tw, null);
        tw.InTran = session.InTransaction;
        Send(tw.Finish());
    }

    void Rpc(byte[] p)
    {
        int off = SkipAllHeaders(p);
        var tw = NewWriter();
        session.Sink = tw;
        while (off < p.Length)
        {
            string proc;
            int nameLen = BitConverter.ToUInt16(p, off); off += 2;
            if (nameLen == 0xFFFF)
            {
                int id = BitConverter.ToUInt16(p, off); off += 2;
                proc = id switch { 10 => "sp_executesql", 11 => "sp_prepare", 12 => "sp_execute", 13 => "sp_prepexec", 15 => "sp_unprepare", _ => "sp_" + id };
            }
            else { proc = Encoding.Unicode.GetString(p, off, nameLen * 2); off += nameLen * 2; }
            off += 2; // option flags
            var ps = new List<RpcParam>();
            while (off < p.Length && p[off] != 0xFF && p[off] != 0x80 && p[off] != 0xFE)
                ps.Add(ReadParam(p, ref off));
            if (off < p.Length) off++;
            Log($"rpc {proc}: " + string.Join(", ", ps.Select(x => $"{x.Name}={x.Value}")));
            RunRpc(proc, ps, tw);
        }
        tw.InTran = session.InTransaction;
        Send(tw.Finish());
    }

    void RunRpc(string proc, List<RpcParam> ps, TokenWriter tw)
    {
        int ret = 0;
        if (proc.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase))
        {
            string sql = ps.Count > 0 ? ps[0].Value as string ?? "" : "";
            var vars = new List<RpcParam>();
            for (int i = 2; i < ps.Count; i++) vars.Add(ps[i]);
            Log("sp_executesql: " + sql);
            session.ExecuteBatch(sql, tw, vars, inProc: true);
            foreach (var (v, i) in vars.Select((v, i) => (v, i)))
                if (v.Output) tw.ReturnValue(i + 2, v.Name, v.Type, v.Value);
        }
        else
        {
            var outs = session.ExecuteProcRpc(proc, ps, tw, out ret);
            tw.ReturnStatus(ret);
            int ord = 0;
            foreach (var v in ps) { if (v.Output) tw.ReturnValue(ord, v.Name, v.Type, v.Value); ord++; }
            tw.DoneProc(tw.HadError ? 2 : 0);
            return;
        }
        tw.ReturnStatus(ret);
        tw.DoneProc(tw.HadError ? 2 : 0);
    }

    RpcParam ReadParam(byte[] p, ref int off)
    {
        var rp = new RpcParam();
        int nl = p[off++];
        rp.Name = Encoding.Unicode.GetString(p, off, nl * 2); off += nl * 2;
        byte status = p[off++];
        rp.Output = (status & 1) != 0;
        byte code = p[off++];
        int maxLen = 0; byte prec = 0, scale = 0;
        switch (code)
        {
            case 0x26: case 0x68: case 0x6D: case 0x6F: case 0x6E: case 0x24: maxLen = p[off++]; break;
            case 0x6A: case 0x6C: maxLen = p[off++]; prec = p[off++]; scale = p[off++]; break;
            case 0x28: break;
            case 0x29: case 0x2A: case 0x2B: scale = p[off++]; break;
            case 0xA7: case 0xAF: case 0xE7: case 0xEF: maxLen = BitConverter.ToUInt16(p, off); off += 2 + 5; break;
            case 0xA5: case 0xAD: maxLen = BitConverter.ToUInt16(p, off); off += 2; break;
            case 0x23: case 0x63: maxLen = BitConverter.ToInt32(p, off); off += 4 + 5; break;
            case 0x22: maxLen = BitConverter.ToInt32(p, off); off += 4; break;
            case 0x30: case 0x32: maxLen = 1; break;
            case 0x34: maxLen = 2; break;
            case 0x38: case 0x3B: case 0x7A: maxLen = 4; break;
            case 0x7F: case 0x3E: case 0x3C: case 0x3D: maxLen = 8; break;
            default: throw new TsqlException(8016, $"The incoming tabular data stream (TDS) remote procedure call (RPC) protocol stream is incorrect. Parameter type 0x{code:X2} is not supported.");
        }
        object clr = null;
        TType t;
        switch (code)
        {
            case 0x26: case 0x30: case 0x34: case 0x38: case 0x7F:
                {
                    int len = code == 0x26 ? p[off++] : maxLen;
                    t = maxLen switch { 1 => new TType(K.TinyInt), 2 => new TType(K.SmallInt), 4 => TType.Int, _ => TType.BigInt };
                    if (len == 1) clr = (long)p[off]; else if (len == 2) clr = (long)BitConverter.ToInt16(p, off);
                    else if (len == 4) clr = (long)BitConverter.ToInt32(p, off); else if (len == 8) clr = BitConverter.ToInt64(p, off);
                    off += len; break;
                }
            case 0x68: case 0x32:
                { int len = code == 0x68 ? p[off++] : 1; t = TType.Bit; if (len > 0) clr = p[off] != 0; off += len; break; }
            case 0x6D: case 0x3E: case 0x3B:
                {
                    int len = code == 0x6D ? p[off++] : maxLen; t = TType.Float;
                    if (len == 4) clr = (double)BitConverter.ToSingle(p, off); else if (len == 8) clr = BitConverter.ToDouble(p, off);
                    off += len; break;
                }
            case 0x6E: case 0x3C: case 0x7A:
                {
                    int len = code == 0x6E ? p[off++] : maxLen; t = new TType(K.Money);
                    if (len == 8) { long hi = BitConverter.ToInt32(p, off), lo = BitConverter.ToUInt32(p, off + 4); clr = ((hi << 32) | lo) / 10000m; }
                    else if (len == 4) clr = BitConverter.ToInt32(p, off) / 10000m;
                    off += len; break;
                }
            case 0x6A: case 0x6C:
                {
                    int len = p[off++]; t = TType.Dec(prec, scale);
                    if (len > 0)
                    {
                        bool pos = p[off] == 1;
                        var mag = new BigInteger(p.AsSpan(off + 1, len - 1), isUnsigned: true);
                        decimal m = (decimal)mag;
                        for (int i = 0; i < scale; i++) m /= 10;
                        clr = pos ? m : -m;
                    }
                    off += len; break;
                }
            case 0x6F: case 0x3D:
                {
                    int len = code == 0x6F ? p[off++] : 8; t = TType.DateTime;
                    if (len == 8) clr = new DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(p, off)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(p, off + 4) / 0.3));
                    else if (len == 4) clr = new DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(p, off)).AddMinutes(BitConverter.ToUInt16(p, off + 2));
                    off += len; break;
                }
            case 0x28:
                {
                    int len = p[off++]; t = TType.Date;
                    if (len == 3) clr = DateTime.MinValue.AddDays(p[off] | (p[off + 1] << 8) | (p[off + 2] << 16));
                    off += len; break;
                }
            case 0x29: case 0x2A: case 0x2B:
                {
                    int len = p[off++]; t = code == 0x29 ? new TType(K.Time, 0, 0, scale) : new TType(K.DateTime2, 0, 0, scale);
                    if (len > 0)
                    {
                        int n = scale <= 2 ? 3 : scale <= 4 ? 4 : 5;
                        long v = 0; for (int i = 0; i < n; i++) v |= (long)p[off + i] << (8 * i);
                        long ticks = v * (long)Math.Pow(10, 7 - scale);
                        DateTime d = new DateTime(1900, 1, 1);
                        if (code != 0x29) d = DateTime.MinValue.AddDays(p[off + n] | (p[off + n + 1] << 8) | (p[off + n + 2] << 16));
                        clr = d.AddTicks(ticks);
                    }
                    off += len; break;
                }
            case 0x24:
                { int len = p[off++]; t = new TType(K.UniqueIdentifier); if (len == 16) clr = new Guid(p.AsSpan(off, 16)); off += len; break; }
            case 0xA7: case 0xAF: case 0xE7: case 0xEF: case 0xA5: case 0xAD:
                {
                    bool uni = code is 0xE7 or 0xEF, bin = code is 0xA5 or 0xAD;
                    byte[] data = ReadVar(p, ref off, maxLen == 0xFFFF);
                    int chars = maxLen == 0xFFFF ? -1 : (uni ? maxLen / 2 : maxLen);
                    t = bin ? new TType(K.VarBinary, chars) : uni ? new TType(code == 0xEF ? K.NChar : K.NVarChar, chars) : new TType(code == 0xAF ? K.Char : K.VarChar, chars);
                    if (data != null) clr = bin ? data : uni ? Encoding.Unicode.GetString(data) : Conv.Latin1.GetString(data);
                    break;
                }
            case 0x23: case 0x63: case 0x22:
                {
                    // text / ntext / image: (text pointer) + 4-byte length
                    int len = BitConverter.ToInt32(p, off); off += 4;
                    t = code == 0x22 ? new TType(K.Image, -1) : code == 0x63 ? new TType(K.NText, -1) : new TType(K.Text, -1);
                    if (len >= 0)
                    {
                        var data = p.AsSpan(off, len).ToArray(); off += len;
                        clr = code == 0x22 ? data : code == 0x63 ? Encoding.Unicode.GetString(data) : Conv.Latin1.GetString(data);
                    }
                    break;
                }
            default: t = TType.Unknown; break;
        }
        rp.Type = t;
        rp.Value = Conv.FromClr(clr);
        return rp;
    }

    static byte[] ReadVar(byte[] p, ref int off, bool plp)
    {
        if (!plp)
        {
            int len = BitConverter.ToUInt16(p, off); off += 2;
            if (len == 0xFFFF) return null;
            var d = p.AsSpan(off, len).ToArray(); off += len; return d;
        }
        ulong total = BitConverter.ToUInt64(p, off); off += 8;
        if (total == ulong.MaxValue) return null;
        var ms = new MemoryStream();
        while (true)
        {
            int n = BitConverter.ToInt32(p, off); off += 4;
            if (n == 0) break;
            ms.Write(p, off, n); off += n;
        }
        return ms.ToArray();
    }

    void TransactionManager(byte[] p)
    {
        int off = SkipAllHeaders(p);
        int req = BitConverter.ToUInt16(p, off); off += 2;
        var tw = NewWriter();
        // the name's length is given in bytes
        string ReadName() { int n = p[off++]; var s = Encoding.Unicode.GetString(p, off, n); off += n; return s; }
        try
        {
            switch (req)
            {
                case 5: // begin
                    {
                        off++; // isolation level
                        string name = off < p.Length ? ReadName() : "";
                        session.BeginTran(name);
                        tw.EnvChangeBytes(8, BitConverter.GetBytes(session.TranId = Interlocked.Increment(ref tranSeq)), Array.Empty<byte>());
                        break;
                    }
                case 7: // commit
                    {
                        string name = off < p.Length ? ReadName() : "";
                        long id = session.TranId;
                        session.Commit();
                        tw.EnvChangeBytes(9, Array.Empty<byte>(), BitConverter.GetBytes(id));
                        break;
                    }
                case 8: // rollback
                    {
                        string name = off < p.Length ? ReadName() : "";
                        long id = session.TranId;
                        session.Rollback(name);
                        tw.EnvChangeBytes(10, Array.Empty<byte>(), BitConverter.GetBytes(id));
                        break;
                    }
                case 9: // save
                    {
                        string name = off < p.Length ? ReadName() : "";
                        session.Save(name);
                        break;
                    }
                default:
                    throw new TsqlException(8016, "Transaction manager request not supported.");
            }
        }
        catch (TsqlException e) { tw.Message(e, true); }
        tw.InTran = session.InTransaction;
        Send(tw.Finish());
    }
}
