// Part of the stand-in for SQL Server (not SQL Server): the T-SQL data types, and the conversions between
// the values kept in SQLite, the T-SQL types and the values sent to the client.
// Values inside the engine ("stored" form) are null, long, double, string or byte[]; dates and times are
// strings "yyyy-MM-dd HH:mm:ss.fff", decimals are long or double.
using System.Globalization;
using System.Numerics;
using System.Text;
using Microsoft.SqlServer.TransactSql.ScriptDom;

namespace SqlServerStandIn;

public enum K
{
    Unknown, Null, Bit, TinyInt, SmallInt, Int, BigInt, Decimal, Money, SmallMoney, Float, Real,
    Char, VarChar, NChar, NVarChar, Text, NText, DateTime, SmallDateTime, Date, Time, DateTime2,
    Binary, VarBinary, Image, UniqueIdentifier
}

public sealed class TType
{
    public K Kind;
    public int Len;      // characters or bytes; -1 = max
    public int Prec, Scale;

    public TType(K k, int len = 0, int prec = 0, int scale = 0) { Kind = k; Len = len; Prec = prec; Scale = scale; }

    public static readonly TType Unknown = new(K.Unknown), Null = new(K.Null), Int = new(K.Int), BigInt = new(K.BigInt),
        Bit = new(K.Bit), Float = new(K.Float), DateTime = new(K.DateTime), Date = new(K.Date), Time = new(K.Time, 0, 0, 7);
    public static TType VarChar(int n) => new(K.VarChar, n);
    public static TType NVarChar(int n) => new(K.NVarChar, n);
    public static TType Dec(int p, int s) => new(K.Decimal, 0, Math.Min(38, Math.Max(1, p)), Math.Max(0, s));

    public bool IsString => Kind is K.Char or K.VarChar or K.NChar or K.NVarChar or K.Text or K.NText;
    public bool IsUnicode => Kind is K.NChar or K.NVarChar or K.NText;
    public bool IsInteger => Kind is K.Bit or K.TinyInt or K.SmallInt or K.Int or K.BigInt;
    public bool IsExact => IsInteger || Kind is K.Decimal or K.Money or K.SmallMoney;
    public bool IsNumeric => IsExact || Kind is K.Float or K.Real;
    public bool IsTemporal => Kind is K.DateTime or K.SmallDateTime or K.Date or K.Time or K.DateTime2;
    public bool IsBinary => Kind is K.Binary or K.VarBinary or K.Image;
    public bool IsKnown => Kind != K.Unknown && Kind != K.Null;

    // SQL Server's data type precedence (higher wins).
    public int Precedence => Kind switch
    {
        K.DateTime2 => 30, K.DateTime => 29, K.SmallDateTime => 28, K.Date => 27, K.Time => 26, K.Float => 25, K.Real => 24,
        K.Decimal => 23, K.Money => 22, K.SmallMoney => 21, K.BigInt => 20, K.Int => 19, K.SmallInt => 18, K.TinyInt => 17,
        K.Bit => 16, K.NText => 15, K.Text => 14, K.Image => 13, K.UniqueIdentifier => 12, K.NVarChar => 11, K.NChar => 10,
        K.VarChar => 9, K.Char => 8, K.VarBinary => 7, K.Binary => 6, _ => 0
    };

    // Precision and scale that an exact numeric type stands for.
    public (int p, int s) PS => Kind switch
    {
        K.Decimal => (Prec, Scale), K.Money => (19, 4), K.SmallMoney => (10, 4), K.BigInt => (19, 0), K.Int => (10, 0),
        K.SmallInt => (5, 0), K.TinyInt => (3, 0), K.Bit => (1, 0), _ => (38, 10)
    };

    public override string ToString() => Kind switch
    {
        K.Decimal => $"decimal({Prec},{Scale})",
        K.Char or K.VarChar or K.NChar or K.NVarChar or K.Binary or K.VarBinary => $"{Kind.ToString().ToLowerInvariant()}({(Len < 0 ? "max" : Len.ToString())})",
        K.Time or K.DateTime2 => $"{Kind.ToString().ToLowerInvariant()}({Scale})",
        _ => Kind.ToString().ToLowerInvariant()
    };

    static readonly Dictionary<string, TType> specCache = new();
    public static TType Parse(string spec)
    {
        lock (specCache)
        {
            if (specCache.TryGetValue(spec, out var t)) return t;
            string name = spec, args = null;
            int i = spec.IndexOf('(');
            if (i >= 0) { name = spec[..i]; args = spec[(i + 1)..].TrimEnd(')'); }
            var a = args?.Split(',').Select(x => x.Trim()).ToArray() ?? Array.Empty<string>();
            int n(int j, int d) => a.Length > j ? (a[j].Equals("max", StringComparison.OrdinalIgnoreCase) ? -1 : int.Parse(a[j])) : d;
            t = FromName(name.Trim(), n(0, -2), n(1, -2));
            specCache[spec] = t;
            return t;
        }
    }

    // a = first argument (length or precision), b = second (scale); -2 = not given.
    public static TType FromName(string name, int a, int b)
    {
        switch (name.ToLowerInvariant())
        {
            case "int": case "integer": return Int;
            case "bigint": return BigInt;
            case "smallint": return new TType(K.SmallInt);
            case "tinyint": return new TType(K.TinyInt);
            case "bit": return Bit;
            case "decimal": case "numeric": case "dec": return Dec(a == -2 ? 18 : a, b == -2 ? 0 : b);
            case "money": return new TType(K.Money);
            case "smallmoney": return new TType(K.SmallMoney);
            case "float": return a != -2 && a <= 24 ? new TType(K.Real) : Float;
            case "real": return new TType(K.Real);
            case "char": case "character": return new TType(K.Char, a == -2 ? 1 : a);
            case "varchar": return new TType(K.VarChar, a == -2 ? 1 : a);
            case "nchar": return new TType(K.NChar, a == -2 ? 1 : a);
            case "nvarchar": case "sysname": return new TType(K.NVarChar, a == -2 ? (name == "sysname" ? 128 : 1) : a);
            case "text": return new TType(K.Text, -1);
            case "ntext": return new TType(K.NText, -1);
            case "datetime": return DateTime;
            case "smalldatetime": return new TType(K.SmallDateTime);
            case "date": return Date;
            case "time": return new TType(K.Time, 0, 0, a == -2 ? 7 : a);
            case "datetime2": return new TType(K.DateTime2, 0, 0, a == -2 ? 7 : a);
            case "datetimeoffset": return new TType(K.DateTime2, 0, 0, 7);
            case "binary": return new TType(K.Binary, a == -2 ? 1 : a);
            case "varbinary": return new TType(K.VarBinary, a == -2 ? 1 : a);
            case "image": return new TType(K.Image, -1);
            case "uniqueidentifier": return new TType(K.UniqueIdentifier);
            case "xml": return new TType(K.NVarChar, -1);
            case "unknown": return Unknown;
            case "null": return Null;
        }
        throw new TsqlException(2715, $"Column, parameter, or variable #1: Cannot find data type {name}.");
    }

    public static TType FromRef(DataTypeReference r)
    {
        if (r is SqlDataTypeReference s)
        {
            int a = -2, b = -2;
            if (s.Parameters.Count > 0) a = s.Parameters[0] is MaxLiteral ? -1 : int.Parse(s.Parameters[0].Value);
            if (s.Parameters.Count > 1) b = int.Parse(s.Parameters[1].Value);
            string name = s.SqlDataTypeOption.ToString();
            if (s.SqlDataTypeOption == SqlDataTypeOption.Float) return a != -2 && a <= 24 ? new TType(K.Real) : Float;
            // CAST(x AS VARCHAR) without a length means 30 characters.
            return FromName(name, a, b);
        }
        if (r is UserDataTypeReference u) return FromName(u.Name.BaseIdentifier.Value, -2, -2);
        if (r is XmlDataTypeReference) return new TType(K.NVarChar, -1);
        throw new TsqlException(2715, "Cannot find data type.");
    }

    // SQLite column type (affinity) and collation used to keep a column of this type.
    public string SqliteDecl => IsString ? "TEXT COLLATE TSQL" : IsTemporal || Kind == K.UniqueIdentifier ? "TEXT" :
        IsInteger ? "INTEGER" : IsNumeric ? "NUMERIC" : IsBinary ? "BLOB" : "";
}

public sealed class TsqlException : Exception
{
    public int Number;
    public byte Severity = 16, State = 1;
    public string Proc = "";
    public int Line = 1;
    public bool StatementOnly;   // the batch goes on after it (constraint violations and the like)
    public TsqlException(int number, string message, byte severity = 16, bool statementOnly = false) : base(message)
    { Number = number; Severity = severity; StatementOnly = statementOnly; }
}

public static class Conv
{
    public static readonly CultureInfo Inv = CultureInfo.InvariantCulture;
    public const string IsoFormat = "yyyy-MM-dd HH:mm:ss.fff";
    static readonly DateTime Base1900 = new(1900, 1, 1);

    public static string Iso(DateTime d) => d.ToString(IsoFormat, Inv);

    // Stored form of a value received from the client (CLR value).
    public static object FromClr(object v)
    {
        switch (v)
        {
            case null: case DBNull: return null;
            case bool b: return b ? 1L : 0L;
            case byte or short or int or long or sbyte or ushort or uint: return Convert.ToInt64(v, Inv);
            case decimal m: return m == decimal.Truncate(m) && Math.Abs(m) < 9e18m ? (object)(long)m : (double)m;
            case float f: return (double)f;
            case double d: return d;
            case DateTime dt: return Iso(dt);
            case TimeSpan ts: return Iso(Base1900 + ts);
            case DateTimeOffset dto: return Iso(dto.DateTime);
            case Guid g: return g.ToString().ToUpperInvariant();
            case string s: return s;
            case byte[] bs: return bs;
            case char c: return c.ToString();
        }
        return v.ToString();
    }

    // Guess of the T-SQL type of a stored value whose type is not known beforehand.
    public static TType Guess(object v) => v switch
    {
        null => TType.Null,
        long l => l is >= int.MinValue and <= int.MaxValue ? TType.Int : TType.BigInt,
        double => TType.Float,
        byte[] => new TType(K.VarBinary, -1),
        string s => LooksIso(s) ? TType.DateTime : TType.NVarChar(Math.Max(1, Math.Min(4000, s.Length))),
        _ => TType.NVarChar(4000)
    };

    public static bool LooksIso(string s) => s.Length == 23 && s[4] == '-' && s[7] == '-' && s[10] == ' ' && s[13] == ':' && s[19] == '.';

    // ---------------------------------------------------------------- numbers
    public static bool TryNumber(object v, out double d, out long l, out bool isLong)
    {
        d = 0; l = 0; isLong = false;
        switch (v)
        {
            case long x: l = x; d = x; isLong = true; return true;
            case double x: d = x; return true;
            case string s:
                s = s.Trim();
                if (s.Length == 0) { isLong = true; return true; }
                if (long.TryParse(s, NumberStyles.AllowLeadingSign, Inv, out l)) { d = l; isLong = true; return true; }
                if (double.TryParse(s, NumberStyles.Float, Inv, out d)) return true;
                return false;
            case byte[] b:
                foreach (var x in b) l = (l << 8) | x;
                d = l; isLong = true; return true;
        }
        return false;
    }

    public static decimal ToDecimal(object v)
    {
        switch (v)
        {
            case long l: return l;
            case double d: return (decimal)d;
            case string s: return decimal.Parse(s.Trim(), NumberStyles.Float, Inv);
        }
        return Convert.ToDecimal(v, Inv);
    }

    static object Num(decimal m) => m == decimal.Truncate(m) && Math.Abs(m) < 9e18m ? (object)(long)m : (double)m;

    public static string TypeName(TType t) => t.Kind switch
    {
        K.Decimal => "numeric", K.Char => "char", K.VarChar => "varchar", K.NChar => "nchar", K.NVarChar => "nvarchar",
        _ => t.Kind.ToString().ToLowerInvariant()
    };

    static TsqlException ConvFail(object v, TType src, TType dst)
    {
        if (dst.IsTemporal)
            return new TsqlException(241, "Conversion failed when converting date and/or time from character string.");
        if (dst.Kind is K.Decimal or K.Money or K.Float or K.Real)
            return new TsqlException(8114, $"Error converting data type {TypeName(src)} to {TypeName(dst)}.");
        return new TsqlException(245, $"Conversion failed when converting the {TypeName(src)} value '{v}' to data type {TypeName(dst)}.");
    }

    // ---------------------------------------------------------------- CAST / CONVERT
    public static object Cast(object v, TType src, TType dst, int style, string dateFormat)
    {
        if (v == null) return null;
        if (src == null || !src.IsKnown) src = Guess(v);
        if (v is string sv && src.IsTemporal && !LooksIso(sv)) src = TType.VarChar(sv.Length);
        switch (dst.Kind)
        {
            case K.Unknown: case K.Null: return v;
            case K.Bit:
                {
                    if (v is string s1)
                    {
                        var t = s1.Trim();
                        if (t.Equals("true", StringComparison.OrdinalIgnoreCase)) return 1L;
                        if (t.Equals("false", StringComparison.OrdinalIgnoreCase)) return 0L;
                    }
                    if (!TryNumber(v, out var d, out _, out _)) throw ConvFail(v, src, dst);
                    return d != 0 ? 1L : 0L;
                }
            case K.TinyInt: case K.SmallInt: case K.Int: case K.BigInt:
                {
                    if (src.IsTemporal) return (long)(ParseIso((string)v) - Base1900).TotalDays;
                    if (v is string s2 && !long.TryParse(s2.Trim(), NumberStyles.AllowLeadingSign, Inv, out _) && s2.Trim().Length > 0)
                        throw ConvFail(v, src, dst);
                    if (!TryNumber(v, out var d, out var l, out var isL)) throw ConvFail(v, src, dst);
                    long r = isL ? l : (long)Math.Truncate(d);
                    if (dst.Kind == K.Int && (r > int.MaxValue || r < int.MinValue))
                        throw new TsqlException(8115, $"Arithmetic overflow error converting expression to data type int.");
                    return r;
                }
            case K.Decimal: case K.Money: case K.SmallMoney:
                {
                    if (src.IsTemporal) return (ParseIso((string)v) - Base1900).TotalDays;
                    decimal m;
                    try
                    {
                        if (v is string s3) { s3 = s3.Trim(); if (s3.Length == 0 || !decimal.TryParse(s3, NumberStyles.Float, Inv, out m)) throw ConvFail(v, src, dst); }
                        else m = ToDecimal(v);
                    }
                    catch (OverflowException) { throw new TsqlException(8115, $"Arithmetic overflow error converting {TypeName(src)} to data type numeric."); }
                    var (p, s) = dst.PS;
                    m = Math.Round(m, Math.Min(s, 28), MidpointRounding.AwayFromZero);
                    if (p - s < 29 && Math.Abs(decimal.Truncate(m)) >= Pow10(p - s))
                        throw new TsqlException(8115, $"Arithmetic overflow error converting {TypeName(src)} to data type numeric.");
                    return Num(m);
                }
            case K.Float: case K.Real:
                {
                    if (src.IsTemporal) return (ParseIso((string)v) - Base1900).TotalDays;
                    if (v is string s4 && !double.TryParse(s4.Trim(), NumberStyles.Float, Inv, out _)) throw ConvFail(v, src, dst);
                    if (!TryNumber(v, out var d, out _, out _)) throw ConvFail(v, src, dst);
                    return d;
                }
            case K.Char: case K.VarChar: case K.NChar: case K.NVarChar: case K.Text: case K.NText:
                {
                    string s = ToText(v, src, style);
                    int len = dst.Len;
                    if (len >= 0 && s.Length > len) s = s[..len];
                    if (dst.Kind is K.Char or K.NChar && len > 0 && s.Length < len) s = s.PadRight(len);
                    return s;
                }
            case K.DateTime: case K.SmallDateTime: case K.Date: case K.Time: case K.DateTime2:
                {
                    DateTime d;
                    if (v is string s5) d = src.IsTemporal && LooksIso(s5) ? ParseIso(s5) : ParseDate(s5, style, dateFormat);
                    else if (v is long l5) d = Base1900.AddDays(l5);
                    else if (v is double d5) d = Base1900.AddDays(d5);
                    else throw ConvFail(v, src, dst);
                    if (dst.Kind == K.Date) d = d.Date;
                    if (dst.Kind == K.Time) d = Base1900 + d.TimeOfDay;
                    if (dst.Kind == K.SmallDateTime) d = new DateTime(d.Year, d.Month, d.Day, d.Hour, d.Minute, 0).AddMinutes(d.Second >= 30 ? 1 : 0);
                    return Iso(d);
                }
            case K.Binary: case K.VarBinary: case K.Image:
                {
                    byte[] b = v switch
                    {
                        byte[] x => x,
                        string s6 => src.IsUnicode ? Encoding.Unicode.GetBytes(s6) : Latin1.GetBytes(s6),
                        long l6 => BitConverter.GetBytes(l6).Reverse().Skip(src.Kind == K.BigInt ? 0 : 4).ToArray(),
                        _ => throw ConvFail(v, src, dst)
                    };
                    if (dst.Len > 0 && b.Length > dst.Len) b = b[..dst.Len];
                    return b;
                }
            case K.UniqueIdentifier: return v is string g ? g.Trim().ToUpperInvariant() : v.ToString();
        }
        return v;
    }

    public static readonly Encoding Latin1 = InitLatin1();
    static Encoding InitLatin1()
    {
        Encoding.RegisterProvider(CodePagesEncodingProvider.Instance);
        return Encoding.GetEncoding(1252);
    }

    static decimal Pow10(int n) { decimal r = 1; for (int i = 0; i < n && i < 28; i++) r *= 10; return r; }

    // Text of a value as SQL Server writes it when converting to a character type.
    public static string ToText(object v, TType src, int style)
    {
        switch (v)
        {
            case string s:
                if (src.IsTemporal && LooksIso(s)) return FormatDate(ParseIso(s), src, style);
                return s;
            case long l:
                if (src.Kind is K.Decimal or K.Money or K.SmallMoney) return FormatDecimal(l, src);
                if (src.Kind is K.Float or K.Real) return FormatFloat(l, style);
                return l.ToString(Inv);
            case double d:
                if (src.Kind is K.Decimal or K.Money or K.SmallMoney) return FormatDecimal((decimal)d, src);
                if (src.IsInteger) return ((long)d).ToString(Inv);
                return FormatFloat(d, style);
            case byte[] b:
                return src.IsUnicode ? Encoding.Unicode.GetString(b) : Latin1.GetString(b);
        }
        return Convert.ToString(v, Inv);
    }

    static string FormatDecimal(decimal m, TType t)
    {
        int s = t.Kind == K.Decimal ? t.Scale : (t.Kind is K.Money or K.SmallMoney ? 2 : 0);
        return Math.Round(m, s, MidpointRounding.AwayFromZero).ToString("F" + s, Inv);
    }

    // CAST(float AS VARCHAR): at most 6 significant digits, scientific notation past them.
    public static string FormatFloat(double d, int style)
    {
        if (style == 1) return d.ToString("0.0000000e+000", Inv);
        if (style == 2) return d.ToString("0.000000000000000e+000", Inv);
        if (d == 0) return "0";
        double a = Math.Abs(d);
        if (a >= 1e-4 && a < 1e6) return Math.Round(d, Math.Max(0, 5 - (int)Math.Floor(Math.Log10(a)))).ToString("0.#####", Inv) is var r && r.Length > 0 ? r : "0";
        return d.ToString("0.#####e+000", Inv);
    }

    static readonly string[] Mon = { "Jan", "Feb", "Mar", "Apr", "May", "Jun", "Jul", "Aug", "Sep", "Oct", "Nov", "Dec" };

    public static string FormatDate(DateTime d, TType src, int style)
    {
        string hh12() { int h = d.Hour % 12; if (h == 0) h = 12; return h.ToString(Inv).PadLeft(2) + ":" + d.ToString("mm", Inv) + (d.Hour < 12 ? "AM" : "PM"); }
        switch (style)
        {
            case 1: return d.ToString("MM/dd/yy", Inv);
            case 101: return d.ToString("MM/dd/yyyy", Inv);
            case 2: return d.ToString("yy.MM.dd", Inv);
            case 102: return d.ToString("yyyy.MM.dd", Inv);
            case 3: return d.ToString("dd/MM/yy", Inv);
            case 103: return d.ToString("dd/MM/yyyy", Inv);
            case 4: return d.ToString("dd.MM.yy", Inv);
            case 104: return d.ToString("dd.MM.yyyy", Inv);
            case 5: return d.ToString("dd-MM-yy", Inv);
            case 105: return d.ToString("dd-MM-yyyy", Inv);
            case 6: return d.ToString("dd ", Inv) + Mon[d.Month - 1] + d.ToString(" yy", Inv);
            case 106: return d.ToString("dd ", Inv) + Mon[d.Month - 1] + d.ToString(" yyyy", Inv);
            case 7: return Mon[d.Month - 1] + d.ToString(" dd, yy", Inv);
            case 107: return Mon[d.Month - 1] + d.ToString(" dd, yyyy", Inv);
            case 8: case 108: case 24: return d.ToString("HH:mm:ss", Inv);
            case 10: return d.ToString("MM-dd-yy", Inv);
            case 110: return d.ToString("MM-dd-yyyy", Inv);
            case 11: return d.ToString("yy/MM/dd", Inv);
            case 111: return d.ToString("yyyy/MM/dd", Inv);
            case 12: return d.ToString("yyMMdd", Inv);
            case 112: return d.ToString("yyyyMMdd", Inv);
            case 14: case 114: return d.ToString("HH:mm:ss:fff", Inv);
            case 20: case 120: return d.ToString("yyyy-MM-dd HH:mm:ss", Inv);
            case 21: case 121: case 25: return d.ToString("yyyy-MM-dd HH:mm:ss.fff", Inv);
            case 23: return d.ToString("yyyy-MM-dd", Inv);
            case 126: return d.ToString("yyyy-MM-ddTHH:mm:ss.fff", Inv);
            case 9: case 109: return Mon[d.Month - 1] + " " + d.Day.ToString(Inv).PadLeft(2) + " " + d.Year + " " + d.ToString("hh:mm:ss:fff", Inv) + (d.Hour < 12 ? "AM" : "PM");
        }
        if (src.Kind == K.Date) return d.ToString("yyyy-MM-dd", Inv);
        if (src.Kind == K.Time) return d.ToString("HH:mm:ss.fffffff", Inv);
        if (src.Kind == K.DateTime2) return d.ToString("yyyy-MM-dd HH:mm:ss.fffffff", Inv);
        return Mon[d.Month - 1] + " " + d.Day.ToString(Inv).PadLeft(2) + " " + d.Year + " " + hh12();
    }

    public static DateTime ParseIso(string s) =>
        DateTime.ParseExact(s, IsoFormat, Inv, DateTimeStyles.None);

    static readonly string[] MonthNames = { "jan", "feb", "mar", "apr", "may", "jun", "jul", "aug", "sep", "oct", "nov", "dec" };
    static readonly string[] MesNames = { "ene", "feb", "mar", "abr", "may", "jun", "jul", "ago", "sep", "oct", "nov", "dic" };

    // A character string read as a date the way SQL Server does (SET DATEFORMAT, or the CONVERT style).
    public static DateTime ParseDate(string input, int style, string dateFormat)
    {
        string s = input.Trim();
        var fail = new TsqlException(241, "Conversion failed when converting date and/or time from character string.");
        if (s.Length == 0) return Base1900;
        if (LooksIso(s)) return ParseIso(s);
        // split the time part
        string datePart = s, timePart = null;
        int t = s.IndexOf(':');
        if (s.Contains('T') && s.Length >= 11 && s[10] == 'T') { datePart = s[..10]; timePart = s[11..]; }
        else if (t >= 0)
        {
            int sp = s.LastIndexOf(' ', t);
            if (sp < 0) { datePart = ""; timePart = s; }
            else { datePart = s[..sp].Trim(); timePart = s[(sp + 1)..].Trim(); }
        }
        int y, m, d;
        if (datePart.Length == 0) { y = 1900; m = 1; d = 1; }
        else if (datePart.Length is 8 or 6 && datePart.All(char.IsDigit))
        {
            if (datePart.Length == 8) { y = int.Parse(datePart[..4]); m = int.Parse(datePart[4..6]); d = int.Parse(datePart[6..8]); }
            else { y = 2000 + int.Parse(datePart[..2]); if (y >= 2050) y -= 100; m = int.Parse(datePart[2..4]); d = int.Parse(datePart[4..6]); }
        }
        else
        {
            var parts = datePart.Split(new[] { '/', '-', '.', ' ', ',' }, StringSplitOptions.RemoveEmptyEntries);
            if (parts.Length != 3) throw fail;
            int mi = Array.FindIndex(parts, p => !p.All(char.IsDigit));
            if (mi >= 0)
            {
                string mn = parts[mi].ToLowerInvariant();
                m = Array.FindIndex(MonthNames, x => mn.StartsWith(x)) + 1;
                if (m == 0) m = Array.FindIndex(MesNames, x => mn.StartsWith(x)) + 1;
                if (m == 0) throw fail;
                var nums = parts.Where((p, i) => i != mi).Select(int.Parse).ToArray();
                if (nums[0] > 31) { y = nums[0]; d = nums[1]; } else if (mi == 0) { d = nums[0]; y = nums[1]; } else { d = nums[0]; y = nums[1]; }
            }
            else
            {
                var n = parts.Select(p => int.Parse(p, Inv)).ToArray();
                string order = style switch
                {
                    1 or 101 or 10 or 110 => "mdy",
                    3 or 103 or 4 or 104 or 5 or 105 => "dmy",
                    11 or 111 or 2 or 102 or 20 or 120 or 21 or 121 or 23 => "ymd",
                    _ => dateFormat ?? "dmy"
                };
                if (parts[0].Length == 4) order = order == "ydm" ? "ydm" : "ymd";
                switch (order)
                {
                    case "mdy": m = n[0]; d = n[1]; y = n[2]; break;
                    case "ymd": y = n[0]; m = n[1]; d = n[2]; break;
                    case "ydm": y = n[0]; d = n[1]; m = n[2]; break;
                    case "myd": m = n[0]; y = n[1]; d = n[2]; break;
                    case "dym": d = n[0]; y = n[1]; m = n[2]; break;
                    default: d = n[0]; m = n[1]; y = n[2]; break;
                }
                if (y < 100) { y += 2000; if (y >= 2050) y -= 100; }
            }
        }
        if (m < 1 || m > 12 || d < 1 || y < 1 || y > 9999 || d > DateTime.DaysInMonth(y, m))
            throw new TsqlException(242, "The conversion of a varchar data type to a datetime data type resulted in an out-of-range value.");
        var res = new DateTime(y, m, d);
        if (timePart != null)
        {
            string tp = timePart.Trim().ToUpperInvariant();
            bool pm = tp.EndsWith("PM"), am = tp.EndsWith("AM");
            if (pm || am) tp = tp[..^2].Trim();
            var tparts = tp.Split(':');
            try
            {
                int hh = int.Parse(tparts[0]), mm = tparts.Length > 1 ? int.Parse(tparts[1]) : 0;
                double ss = 0;
                if (tparts.Length > 2) ss = double.Parse(tparts[2].Replace(',', '.'), Inv);
                if (tparts.Length > 3) ss += double.Parse("0." + tparts[3], Inv);
                if (pm && hh < 12) hh += 12;
                if (am && hh == 12) hh = 0;
                if (hh > 23 || mm > 59 || ss >= 60) throw fail;
                res = res.AddHours(hh).AddMinutes(mm).AddMilliseconds(Math.Round(ss * 1000));
            }
            catch (FormatException) { throw fail; }
        }
        return res;
    }

    // ---------------------------------------------------------------- values for the client
    public static object ToClr(object v, TType t)
    {
        if (v == null) return null;
        switch (t.Kind)
        {
            case K.Bit: return TryNumber(v, out var b, out _, out _) ? b != 0 : (object)false;
            case K.TinyInt: case K.SmallInt: case K.Int: case K.BigInt:
                return v is long l ? l : TryNumber(v, out var d, out var ll, out var isL) ? (isL ? ll : (long)Math.Truncate(d)) : 0L;
            case K.Decimal: case K.Money: case K.SmallMoney:
                {
                    decimal m = v is string s ? (decimal.TryParse(s, NumberStyles.Float, Inv, out var mm) ? mm : 0m) : ToDecimal(v);
                    return Math.Round(m, Math.Min(t.PS.s, 28), MidpointRounding.AwayFromZero);
                }
            case K.Float: case K.Real: return TryNumber(v, out var f, out _, out _) ? f : 0.0;
            case K.DateTime: case K.SmallDateTime: case K.Date: case K.Time: case K.DateTime2:
                if (v is string sd) return LooksIso(sd) ? ParseIso(sd) : ParseDate(sd, 0, "dmy");
                return Base1900.AddDays(Convert.ToDouble(v, Inv));
            case K.Binary: case K.VarBinary: case K.Image:
                return v is byte[] bb ? bb : Cast(v, Guess(v), t, 0, "dmy");
            default:
                return v is string str ? str : ToText(v, Guess(v), 0);
        }
    }
}
