// Part of the stand-in for SQL Server (not SQL Server): the T-SQL built-in functions that SQLite lacks or
// does differently, registered on every SQLite connection (names t_*), and the call of user functions.
// The session's language is Spanish, as the program's login expects: DATEFORMAT dmy, DATEFIRST 1.
using System.Globalization;
using System.Text;
using System.Text.RegularExpressions;
using Microsoft.Data.Sqlite;

namespace SqlServerStandIn;

public static class Functions
{
    static readonly CultureInfo Inv = CultureInfo.InvariantCulture;

    static object N(object v) => v is DBNull ? null : v;

    static void F(SqliteConnection c, string name, Func<object[], object> f, bool deterministic = true)
    {
        c.CreateFunction<object>(name, (object[] args) =>
        {
            for (int i = 0; i < args.Length; i++) args[i] = N(args[i]);
            try { return f(args) ?? DBNull.Value; }
            catch (TsqlException e) { Session.PendingError = e; throw; }
            catch (Exception e) when (e is not SqliteException)
            {
                var te = new TsqlException(50000, e.Message);
                Session.PendingError = te; throw te;
            }
        }, deterministic);
    }

    static TType T(object spec) => TType.Parse((string)spec);
    static long L(object v) => v switch { long l => l, double d => (long)d, string s => long.Parse(s.Trim(), Inv), _ => Convert.ToInt64(v, Inv) };
    static double D(object v) => v switch { long l => l, double d => d, string s => double.Parse(s.Trim(), Inv), _ => Convert.ToDouble(v, Inv) };
    static string Sx(object v) => v switch { null => null, string s => s, byte[] b => Conv.Latin1.GetString(b), _ => Conv.ToText(v, Conv.Guess(v), 0) };

    public static DateTime ToDate(object v, Session s) => v switch
    {
        long l => new DateTime(1900, 1, 1).AddDays(l),
        double d => new DateTime(1900, 1, 1).AddDays(d),
        string str => Conv.LooksIso(str) ? Conv.ParseIso(str) : Conv.ParseDate(str, 0, s.DateFormat),
        _ => throw new TsqlException(241, "Conversion failed when converting date and/or time from character string.")
    };

    static readonly string[] DiasEs = { "Domingo", "Lunes", "Martes", "Miércoles", "Jueves", "Viernes", "Sábado" };
    static readonly string[] MesesEs = { "Enero", "Febrero", "Marzo", "Abril", "Mayo", "Junio", "Julio", "Agosto", "Septiembre", "Octubre", "Noviembre", "Diciembre" };

    static string Part(object p) => ((string)p).ToLowerInvariant() switch
    {
        "year" or "yy" or "yyyy" => "year", "quarter" or "qq" or "q" => "quarter", "month" or "mm" or "m" => "month",
        "dayofyear" or "dy" or "y" => "dayofyear", "day" or "dd" or "d" => "day", "week" or "wk" or "ww" => "week",
        "weekday" or "dw" or "w" => "weekday", "hour" or "hh" => "hour", "minute" or "mi" or "n" => "minute",
        "second" or "ss" or "s" => "second", "millisecond" or "ms" => "millisecond",
        var x => throw new TsqlException(155, $"'{x}' is not a recognized datepart option.")
    };

    static readonly Dictionary<string, Regex> likeCache = new();

    public static Regex LikeRegex(string pattern, string esc)
    {
        string key = pattern + "\u0001" + esc;
        lock (likeCache)
        {
            if (likeCache.TryGetValue(key, out var r)) return r;
            var sb = new StringBuilder("^");
            for (int i = 0; i < pattern.Length; i++)
            {
                char c = pattern[i];
                if (esc != null && esc.Length > 0 && c == esc[0] && i + 1 < pattern.Length) { sb.Append(Regex.Escape(pattern[++i].ToString())); continue; }
                if (c == '%') sb.Append(".*");
                else if (c == '_') sb.Append('.');
                else if (c == '[')
                {
                    int j = pattern.IndexOf(']', i + 1);
                    if (j < 0) { sb.Append("\\["); continue; }
                    var inner = pattern.Substring(i + 1, j - i - 1);
                    if (inner.StartsWith("^")) inner = "^" + inner[1..].Replace("\\", "\\\\");
                    else inner = inner.Replace("\\", "\\\\");
                    sb.Append('[').Append(inner).Append(']');
                    i = j;
                }
                else sb.Append(Regex.Escape(c.ToString()));
            }
            sb.Append("$");
            r = new Regex(sb.ToString(), RegexOptions.IgnoreCase | RegexOptions.Singleline | RegexOptions.CultureInvariant);
            likeCache[key] = r;
            return r;
        }
    }

    static object Round(object x, long n, bool trunc)
    {
        if (x == null) return null;
        if (x is long l)
        {
            if (n >= 0) return l;
            long p = (long)Math.Pow(10, -n);
            long q = l / p * p;
            if (!trunc && Math.Abs(l - q) * 2 >= p) q += Math.Sign(l) * p;
            return q;
        }
        decimal m;
        try { m = Conv.ToDecimal(x); }
        catch (OverflowException) { return Math.Round(D(x), (int)Math.Max(0, n), MidpointRounding.AwayFromZero); }
        decimal f = 1;
        for (long i = 0; i < Math.Abs(n); i++) f *= 10;
        decimal r;
        if (n >= 0) r = trunc ? decimal.Truncate(m * f) / f : Math.Round(m, (int)Math.Min(n, 28), MidpointRounding.AwayFromZero);
        else r = trunc ? decimal.Truncate(m / f) * f : Math.Round(m / f, 0, MidpointRounding.AwayFromZero) * f;
        return r == decimal.Truncate(r) && Math.Abs(r) < 9e18m ? (object)(long)r : (double)r;
    }

    public static void Register(SqliteConnection c, Session s)
    {
        F(c, "t_cast", a => Conv.Cast(a[0], T(a[1]), T(a[2]), (int)L(a[3] ?? 0L), s.DateFormat), false);
        F(c, "t_trycast", a => { try { return Conv.Cast(a[0], T(a[1]), T(a[2]), (int)L(a[3] ?? 0L), s.DateFormat); } catch (TsqlException) { return null; } }, false);
        F(c, "t_store", a =>
        {
            var src = T(a[1]); var dst = T(a[2]);
            if (a[0] == null) return null;
            if (dst.IsString && dst.Len >= 0)
            {
                string txt = a[0] is string sv && !(src.IsTemporal && Conv.LooksIso(sv)) ? sv : Conv.ToText(a[0], src, 0);
                if (txt.TrimEnd(' ').Length > dst.Len)
                    throw new TsqlException(8152, "String or binary data would be truncated.", 16, true);
            }
            if (dst.IsBinary && dst.Len > 0 && a[0] is byte[] b && b.Length > dst.Len)
                throw new TsqlException(8152, "String or binary data would be truncated.", 16, true);
            return Conv.Cast(a[0], src, dst, 0, s.DateFormat);
        }, false);
        F(c, "t_add", a =>
        {
            if (a[0] == null || a[1] == null) return null;
            if (a[0] is string x && a[1] is string y) return x + y;
            double d = D(Conv.Cast(a[0], Conv.Guess(a[0]), TType.Float, 0, s.DateFormat)) + D(Conv.Cast(a[1], Conv.Guess(a[1]), TType.Float, 0, s.DateFormat));
            return d == Math.Floor(d) && Math.Abs(d) < 9e18 ? (object)(long)d : d;
        });
        F(c, "t_div", a =>
        {
            if (a[0] == null || a[1] == null) return null;
            if (D(a[1]) == 0) throw new TsqlException(8134, "Divide by zero error encountered.");
            if (L(a[2]) == 1) return L(a[0]) / L(a[1]);
            return D(a[0]) / D(a[1]);
        });
        F(c, "t_mod", a =>
        {
            if (a[0] == null || a[1] == null) return null;
            if (D(a[1]) == 0) throw new TsqlException(8134, "Divide by zero error encountered.");
            if (a[0] is long x && a[1] is long y) return x % y;
            double p = D(a[0]), q = D(a[1]);
            return p - q * Math.Truncate(p / q);
        });
        F(c, "t_getdate", a => Conv.Iso(DateTime.Now), false);
        F(c, "t_getutcdate", a => Conv.Iso(DateTime.UtcNow), false);
        F(c, "t_dateadd", a =>
        {
            if (a[1] == null || a[2] == null) return null;
            var d = ToDate(a[2], s);
            string p = ((string)a[0]).ToLowerInvariant() == "ms" ? "millisecond" : Part(a[0]);
            double nd = D(a[1]);
            int n = (int)Math.Truncate(nd);
            DateTime r = p switch
            {
                "year" => d.AddYears(n), "quarter" => d.AddMonths(3 * n), "month" => d.AddMonths(n),
                "day" or "dayofyear" or "weekday" => d.AddDays(n), "week" => d.AddDays(7 * n), "hour" => d.AddHours(n),
                "minute" => d.AddMinutes(n), "second" => d.AddSeconds(n), _ => d.AddMilliseconds(Math.Round(nd))
            };
            if (r.Year < 1753 && !(a[2] is string s0 && Conv.LooksIso(s0)))
                throw new TsqlException(517, "Adding a value to a 'datetime' column caused an overflow.");
            return Conv.Iso(r);
        });
        F(c, "t_datediff", a =>
        {
            if (a[1] == null || a[2] == null) return null;
            DateTime x = ToDate(a[1], s), y = ToDate(a[2], s);
            return Part(a[0]) switch
            {
                "year" => (long)(y.Year - x.Year),
                "quarter" => (long)((y.Year - x.Year) * 4 + (y.Month - 1) / 3 - (x.Month - 1) / 3),
                "month" => (long)((y.Year - x.Year) * 12 + y.Month - x.Month),
                "day" or "dayofyear" or "weekday" => (long)(y.Date - x.Date).TotalDays,
                "week" => (long)Math.Floor(((y.Date - x.Date).TotalDays + (int)x.DayOfWeek - (int)y.DayOfWeek) / 7.0) + ((int)y.DayOfWeek < (int)x.DayOfWeek ? 1 : 0),
                "hour" => (long)Math.Floor((Trunc(y, TimeSpan.TicksPerHour) - Trunc(x, TimeSpan.TicksPerHour)).TotalHours),
                "minute" => (long)Math.Round((Trunc(y, TimeSpan.TicksPerMinute) - Trunc(x, TimeSpan.TicksPerMinute)).TotalMinutes),
                "second" => (long)Math.Round((Trunc(y, TimeSpan.TicksPerSecond) - Trunc(x, TimeSpan.TicksPerSecond)).TotalSeconds),
                _ => (long)Math.Round((y - x).TotalMilliseconds)
            };
        });
        F(c, "t_datepart", a =>
        {
            if (a[1] == null) return null;
            var d = ToDate(a[1], s);
            return Part(a[0]) switch
            {
                "year" => (long)d.Year, "quarter" => (long)((d.Month - 1) / 3 + 1), "month" => (long)d.Month, "dayofyear" => (long)d.DayOfYear,
                "day" => (long)d.Day,
                "week" => (long)((d.DayOfYear - 1 + ((int)new DateTime(d.Year, 1, 1).DayOfWeek - s.DateFirst % 7 + 7) % 7) / 7 + 1),
                "weekday" => (long)(((int)d.DayOfWeek - s.DateFirst % 7 + 7) % 7 + 1),
                "hour" => (long)d.Hour, "minute" => (long)d.Minute, "second" => (long)d.Second, _ => (long)d.Millisecond
            };
        });
        F(c, "t_datename", a =>
        {
            if (a[1] == null) return null;
            var d = ToDate(a[1], s);
            return Part(a[0]) switch
            {
                "month" => MesesEs[d.Month - 1], "weekday" => DiasEs[(int)d.DayOfWeek],
                var p => Convert.ToString(p switch { "year" => d.Year, "quarter" => (d.Month - 1) / 3 + 1, "dayofyear" => d.DayOfYear, "day" => d.Day, "hour" => d.Hour, "minute" => d.Minute, "second" => d.Second, _ => d.Millisecond }, Inv)
            };
        });
        F(c, "t_eomonth", a =>
        {
            if (a[0] == null) return null;
            var d = ToDate(a[0], s).AddMonths((int)L(a[1] ?? 0L));
            return Conv.Iso(new DateTime(d.Year, d.Month, DateTime.DaysInMonth(d.Year, d.Month)));
        });
        F(c, "t_isdate", a => { try { return a[0] is string str ? (ToDate(str, s) is var _ ? 1L : 0L) : 0L; } catch (TsqlException) { return 0L; } }, false);
        F(c, "t_isnumeric", a => a[0] is long or double ? 1L : a[0] is string str && double.TryParse(str.Trim(), NumberStyles.Any, Inv, out _) && str.Trim().Length > 0 ? 1L : 0L);
        F(c, "t_len", a => a[0] == null ? null : (long)Sx(a[0]).TrimEnd(' ').Length);
        F(c, "t_datalength", a =>
        {
            if (a[0] == null) return null;
            var t = T(a[1]);
            return a[0] switch
            {
                byte[] b => (long)b.Length,
                string str when !(t.IsTemporal && Conv.LooksIso(str)) => (long)(t.IsUnicode ? str.Length * 2 : Conv.Latin1.GetByteCount(str)),
                _ => (long)(t.Kind switch { K.Int => 4, K.BigInt => 8, K.SmallInt => 2, K.TinyInt or K.Bit => 1, K.Float => 8, K.DateTime => 8, K.Date => 3, K.Decimal => t.Prec <= 9 ? 5 : t.Prec <= 19 ? 9 : t.Prec <= 28 ? 13 : 17, _ => 8 })
            };
        });
        F(c, "t_replicate", a =>
        {
            if (a[0] == null || a[1] == null) return null;
            long n = L(a[1]);
            if (n < 0) return null;
            var str = Sx(a[0]);
            var sb = new StringBuilder();
            for (long i = 0; i < n && sb.Length < 8000; i++) sb.Append(str);
            return sb.Length > 8000 ? sb.ToString(0, 8000) : sb.ToString();
        });
        F(c, "t_substring", a =>
        {
            if (a[0] == null || a[1] == null || a[2] == null) return null;
            var str = Sx(a[0]); long st = L(a[1]), len = L(a[2]);
            if (len < 0) throw new TsqlException(537, "Invalid length parameter passed to the LEFT or SUBSTRING function.");
            long from = Math.Max(1, st), to = Math.Min(str.Length, st + len - 1);
            return to < from ? "" : str.Substring((int)from - 1, (int)(to - from + 1));
        });
        F(c, "t_left", a =>
        {
            if (a[0] == null || a[1] == null) return null;
            var str = Sx(a[0]); long n = L(a[1]);
            if (n < 0) throw new TsqlException(537, "Invalid length parameter passed to the left function.");
            return n >= str.Length ? str : str[..(int)n];
        });
        F(c, "t_right", a =>
        {
            if (a[0] == null || a[1] == null) return null;
            var str = Sx(a[0]); long n = L(a[1]);
            if (n < 0) throw new TsqlException(536, "Invalid length parameter passed to the right function.");
            return n >= str.Length ? str : str[^(int)n..];
        });
        F(c, "t_upper", a => Sx(a[0])?.ToUpperInvariant());
        F(c, "t_lower", a => Sx(a[0])?.ToLowerInvariant());
        F(c, "t_reverse", a => a[0] == null ? null : new string(Sx(a[0]).Reverse().ToArray()));
        F(c, "t_replace", a =>
        {
            if (a[0] == null || a[1] == null || a[2] == null) return null;
            string str = Sx(a[0]), find = Sx(a[1]), rep = Sx(a[2]);
            if (find.Length == 0) return str;
            return str.Replace(find, rep, StringComparison.InvariantCultureIgnoreCase);
        });
        F(c, "t_stuff", a =>
        {
            if (a[0] == null || a[1] == null || a[2] == null) return null;
            string str = Sx(a[0]); long st = L(a[1]), len = L(a[2]);
            if (st < 1 || st > str.Length || len < 0) return null;
            return str[..(int)(st - 1)] + (Sx(a[3]) ?? "") + (st - 1 + len < str.Length ? str[(int)(st - 1 + len)..] : "");
        });
        F(c, "t_charindex", a =>
        {
            if (a[0] == null || a[1] == null) return null;
            string find = Sx(a[0]), str = Sx(a[1]);
            long st = Math.Max(1, a[2] == null ? 1 : L(a[2]));
            if (find.Length == 0 || st > str.Length) return 0L;
            int i = Database.Cmp.IndexOf(str, find, (int)st - 1, Database.CI);
            return (long)(i + 1);
        });
        F(c, "t_patindex", a =>
        {
            if (a[0] == null || a[1] == null) return null;
            string p = Sx(a[0]), str = Sx(a[1]);
            var rx = LikeRegex(p.TrimStart('%').TrimEnd('%'), null);
            var inner = new Regex(rx.ToString().TrimStart('^').TrimEnd('$'), rx.Options);
            var m = inner.Match(str);
            return m.Success ? (long)(m.Index + 1) : 0L;
        });
        F(c, "t_str", a =>
        {
            if (a[0] == null) return null;
            double v = D(a[0]); int len = (int)L(a[1] ?? 10L), dec = (int)Math.Min(16, L(a[2] ?? 0L));
            string txt = Math.Round((decimal)v, dec, MidpointRounding.AwayFromZero).ToString("F" + dec, Inv);
            if (txt.Length > len) { txt = Math.Round((decimal)v, 0, MidpointRounding.AwayFromZero).ToString("F0", Inv); if (txt.Length > len) return new string('*', len); }
            return txt.PadLeft(len);
        });
        F(c, "t_char", a => a[0] == null ? null : L(a[0]) is long n && n >= 0 && n <= 255 ? Conv.Latin1.GetString(new[] { (byte)n }) : null);
        F(c, "t_round", a => Round(a[0], a[1] == null ? 0 : L(a[1]), a[2] != null && L(a[2]) != 0));
        F(c, "t_floor", a => a[0] switch { null => null, long l => l, var v => Math.Floor(D(v)) is var f && Math.Abs(f) < 9e18 ? (object)(long)f : f });
        F(c, "t_ceiling", a => a[0] switch { null => null, long l => l, var v => Math.Ceiling(D(v)) is var f && Math.Abs(f) < 9e18 ? (object)(long)f : f });
        F(c, "t_sign", a => a[0] switch { null => null, long l => (long)Math.Sign(l), var v => (double)Math.Sign(D(v)) });
        F(c, "t_power", a => a[0] == null || a[1] == null ? null : a[0] is long x && a[1] is long y && y >= 0 ? (object)(long)Math.Pow(x, y) : Math.Pow(D(a[0]), D(a[1])));
        F(c, "t_math", a => ((string)a[0]) switch
        {
            "PI" => Math.PI, "RAND" => Random.Shared.NextDouble(),
            var f when a[1] == null => null,
            "SQRT" => Math.Sqrt(D(a[1])), "EXP" => Math.Exp(D(a[1])), "LOG" => Math.Log(D(a[1])), _ => Math.Log10(D(a[1]))
        }, false);
        F(c, "t_like", a =>
        {
            if (a[0] == null || a[1] == null) return null;
            return LikeRegex(Sx(a[1]), Sx(a[2])).IsMatch(Sx(a[0])) ? 1L : 0L;
        });
        F(c, "t_udf", a => s.CallFunction((string)a[0], a.Skip(1).ToArray(), out _), false);
        F(c, "t_object_id", a =>
        {
            if (a[0] == null) return null;
            string n = Sx(a[0]);
            n = n.Split('.').Last().Trim('[', ']');
            bool exists = n.StartsWith("#") ? s.TempTables.ContainsKey(n) : s.Db.Table(n) != null || s.Db.Module(n) != null;
            if (!exists) return null;
            long h = 17; foreach (var ch in n.ToUpperInvariant()) h = (h * 31 + ch) % 1_000_000_007;
            return h;
        }, false);
        F(c, "t_newid", a => Guid.NewGuid().ToString().ToUpperInvariant(), false);
        F(c, "t_error", a =>
        {
            var e = s.CaughtError;
            if (e == null) return null;
            return (string)a[0] switch { "message" => e.Message, "number" => (long)e.Number, "severity" => (long)e.Severity, "state" => (long)e.State, _ => e.Proc };
        }, false);
    }

    static DateTime Trunc(DateTime d, long unit) => new(d.Ticks / unit * unit);
}
