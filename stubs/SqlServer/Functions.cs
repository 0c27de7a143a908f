// Part of the SQL Server stand-in (see Program.cs): the T-SQL functions, conversions and
// comparisons that SQLite lacks, registered on every connection.
using System.Globalization;
using System.Text.RegularExpressions;
using Microsoft.Data.Sqlite;

/// <summary>
/// Adds to each SQLite connection the TSQL collation and the T-SQL functions and conversions that
/// the rewritten SQL calls. Dates are stored as text in the yyyy-MM-dd HH:mm:ss.fff form, which
/// ParseDate reads back and DateStyle formats.
/// </summary>
static class Functions
{
    static readonly CultureInfo Inv = CultureInfo.InvariantCulture;

    public static void Register(SqliteConnection db)
    {
        db.CreateCollation("TSQL", Compare);
        db.CreateFunction("GETDATE", () => DateText(DateTime.Now), isDeterministic: false);
        db.CreateFunction("TSQL_ADD", (object a, object b) => Add(a, b));
        db.CreateFunction("TSQL_DATE", (object v) => ToDate(v));
        db.CreateFunction("TSQL_VARCHAR", (object v, long len, object style) => Varchar(v, (int)len, style == null || style is DBNull ? 0 : System.Convert.ToInt32(style)));
        db.CreateFunction("LEN", (object v) => Nul(v) ? null : (object)(long)Text(v).TrimEnd(' ').Length);
        db.CreateFunction("REPLICATE", (object v, long n) => Nul(v) || n < 0 ? null : string.Concat(Enumerable.Repeat(Text(v), (int)n)));
        db.CreateFunction("RTRIM", (object v) => Nul(v) ? null : Shown(v).TrimEnd(' '));
        db.CreateFunction("LTRIM", (object v) => Nul(v) ? null : Shown(v).TrimStart(' '));
        // ISNUMERIC here only tries a float parse in the invariant culture, unlike SQL Server,
        // which also gives 1 for currency text such as '$'.
        db.CreateFunction("ISNUMERIC", (object v) => !Nul(v) && double.TryParse(Text(v), NumberStyles.Float, Inv, out _) ? 1L : 0L);
        db.CreateFunction("STR", (object v) => Str(v, 10, 0));
        db.CreateFunction("STR", (object v, long len) => Str(v, (int)len, 0));
        db.CreateFunction("STR", (object v, long len, long dec) => Str(v, (int)len, (int)dec));
    }

    static bool IsStored(string s) => s.Length == 23 && s[4] == '-' && s[10] == ' ' && s[19] == '.';

    /// <summary>T-SQL text comparison: no case, no trailing spaces; a stored date against other date text by date.</summary>
    static int Compare(string a, string b)
    {
        if (IsStored(a) != IsStored(b))
        {
            DateTime? x = ParseDate(a), y = ParseDate(b);
            if (x != null && y != null) return x.Value.CompareTo(y.Value);
        }
        // Order here follows character codes without case, unlike SQL Server, which orders text by
        // its collation's rules.
        return string.Compare(a.TrimEnd(' '), b.TrimEnd(' '), StringComparison.OrdinalIgnoreCase);
    }

    static bool Nul(object v) => v == null || v is DBNull;

    static object Str(object v, int len, int dec)
    {
        if (Nul(v)) return null;
        var t = Math.Round(System.Convert.ToDouble(v, Inv), dec, MidpointRounding.AwayFromZero).ToString("F" + dec, Inv);
        return t.Length > len ? new string('*', len) : t.PadLeft(len);
    }

    static bool IsNum(object v, out double d)
    {
        d = 0;
        if (v is long l) { d = l; return true; }
        if (v is double x) { d = x; return true; }
        return v is string s && double.TryParse(s, NumberStyles.Float, Inv, out d);
    }

    /// <summary>T-SQL +: NULL if either is NULL, text joined when both are text, else numbers added.</summary>
    static object Add(object a, object b)
    {
        if (Nul(a) || Nul(b)) return null;
        if (a is string && b is string) return (string)a + (string)b;
        if (a is long x && b is long y) return x + y;
        if ((a is long || b is long) && long.TryParse(Text(a), out var la) && long.TryParse(Text(b), out var lb)) return la + lb;
        if (IsNum(a, out var p) && IsNum(b, out var q)) return p + q;
        return Text(a) + Text(b);
    }

    /// <summary>A value as T-SQL shows it in text: decimals with at least two places, dates in style 0.</summary>
    public static string Text(object v)
    {
        switch (v)
        {
            case null: return null;
            case double d: return d.ToString("0.00####", Inv);
            case decimal m: return m.ToString(Inv);
            case string s: return s;
            case byte[] b: return Convert.ToHexString(b);
            default: return System.Convert.ToString(v, Inv);
        }
    }

    /// <summary>A value turned into text the way T-SQL does it implicitly (a stored date in style 0).</summary>
    static string Shown(object v) => v is string s && IsStored(s) ? DateStyle(ParseDate(s).Value, 0) : Text(v);

    public static int Decimals(double d)
    {
        var t = d.ToString("0.######", Inv);
        int p = t.IndexOf('.');
        return p < 0 ? 0 : t.Length - p - 1;
    }

    static readonly Regex Iso = new(@"^\d{4}-\d{2}-\d{2}( \d{2}:\d{2}(:\d{2}(\.\d+)?)?)?$");

    static object Varchar(object v, int len, int style)
    {
        if (Nul(v)) return null;
        string t = v is string s && Iso.IsMatch(s) ? DateStyle(ParseDate(s).Value, style) : Text(v);
        return t.Length > len ? t.Substring(0, len) : t;
    }

    static string DateStyle(DateTime d, int style) => style switch
    {
        103 => d.ToString("dd/MM/yyyy", Inv),
        3 => d.ToString("dd/MM/yy", Inv),
        101 => d.ToString("MM/dd/yyyy", Inv),
        112 => d.ToString("yyyyMMdd", Inv),
        108 => d.ToString("HH:mm:ss", Inv),
        120 => d.ToString("yyyy-MM-dd HH:mm:ss", Inv),
        121 => d.ToString("yyyy-MM-dd HH:mm:ss.fff", Inv),
        _ => d.ToString("MMM", Inv) + " " + d.Day.ToString().PadLeft(2) + " " + d.Year + " " +
             (d.Hour % 12 == 0 ? 12 : d.Hour % 12).ToString().PadLeft(2) + ":" + d.ToString("mm", Inv) + (d.Hour < 12 ? "AM" : "PM"),
    };

    public static string DateText(DateTime d) => d.ToString("yyyy-MM-dd HH:mm:ss.fff", Inv);

    /// <summary>A value as a stored date; text is read day first (dd/mm/yyyy), '' is 1900-01-01.</summary>
    public static object ToDate(object v)
    {
        if (Nul(v)) return null;
        if (v is DateTime dt) return DateText(dt);
        if (v is long or double) return DateText(new DateTime(1900, 1, 1).AddDays(System.Convert.ToDouble(v)));
        var d = ParseDate(Text(v));
        if (d == null) throw new InvalidOperationException("Conversion failed when converting date and/or time from character string.");
        return DateText(d.Value);
    }

    static readonly Regex Dmy = new(@"^(\d{1,2})[/.-](\d{1,2})[/.-](\d{2,4})(?:\s+(\d{1,2}):(\d{2})(?::(\d{2})(?:\.(\d+))?)?\s*([AaPp][Mm])?)?$");
    static readonly Regex Ymd = new(@"^(\d{4})-?(\d{2})-?(\d{2})(?:[ T](\d{1,2}):(\d{2})(?::(\d{2})(?:\.(\d+))?)?)?$");

    public static DateTime? ParseDate(string s)
    {
        s = s.Trim();
        if (s.Length == 0) return new DateTime(1900, 1, 1);
        try
        {
            var m = Ymd.Match(s);
            int y, mo, d;
            if (m.Success) { y = int.Parse(m.Groups[1].Value); mo = int.Parse(m.Groups[2].Value); d = int.Parse(m.Groups[3].Value); }
            else
            {
                m = Dmy.Match(s);
                if (!m.Success)
                    return DateTime.TryParse(s, Inv, DateTimeStyles.AllowWhiteSpaces, out var any) ? any : null;
                d = int.Parse(m.Groups[1].Value); mo = int.Parse(m.Groups[2].Value); y = int.Parse(m.Groups[3].Value);
                if (y < 100) y += y < 50 ? 2000 : 1900;
            }
            var r = new DateTime(y, mo, d);
            if (m.Groups[4].Success)
            {
                int h = int.Parse(m.Groups[4].Value);
                if (m.Groups.Count > 8 && m.Groups[8].Success) { h %= 12; if (char.ToUpper(m.Groups[8].Value[0]) == 'P') h += 12; }
                r = r.AddHours(h).AddMinutes(int.Parse(m.Groups[5].Value));
                if (m.Groups[6].Success) r = r.AddSeconds(int.Parse(m.Groups[6].Value));
                if (m.Groups[7].Success) r = r.AddMilliseconds(double.Parse("0." + m.Groups[7].Value, Inv) * 1000);
            }
            return r;
        }
        catch (ArgumentOutOfRangeException) { return null; }
    }
}
