// Part of the SQL Server stand-in (see Program.cs): runs the T-SQL that the program sends on SQLite.
// Batches are split into statements by keyword; DECLARE/SET/SELECT @variables and EXEC of stored
// procedures run here; every other statement is rewritten token by token for SQLite (ISNULL, TOP,
// CONVERT, CAST, string +, ...). Columns keep their T-SQL type in the declared type name (TS_...),
// text columns compare without case and trailing spaces, dates are kept as 'yyyy-MM-dd HH:mm:ss.fff'.
using System.Globalization;
using System.Text;
using System.Text.RegularExpressions;
using Microsoft.Data.Sqlite;

/// <summary>
/// Runs T-SQL batches on an SQLite file. Execute tokenizes and groups a batch, Split cuts it into
/// statements, and Statement handles variables, procedures and CREATE TABLE itself. Split keeps
/// INSERT ... SELECT and UPDATE ... SET as one statement, and everything after CREATE PROCEDURE
/// stays in that statement as the procedure's body. Statement passes every other statement to
/// SQLite as a command with the variables as parameters. A batch that writes runs inside one
/// transaction unless one is already open; tranDepth counts nesting, so only the outermost Commit
/// ends it. A SELECT takes each column's type from its declared TS_ type, else from Hints on the
/// select list, and Settle then fits that type to the values read. The column-type map is shared by
/// every Engine under SchemaLock and is dropped on each CREATE TABLE.
/// </summary>
class SqlError : Exception { public int Number; public SqlError(int n, string m) : base(m) { Number = n; } }

/// <summary>A T-SQL variable or parameter: its declared type and value.</summary>
class Var { public string Type; public object Value; public Var(string t, object v) { Type = t; Value = v; } }

enum ColType { Text, Int, BigInt, Decimal, Float, DateTime, Bit }
class Column { public string Name; public ColType Type; public int Scale; }
/// <summary>A result set (Columns set) or the row count of a statement (Columns null).</summary>
class Result { public List<Column> Columns; public List<object[]> Rows = new(); public long Count; }

enum K { Word, Quoted, Var, Num, Str, Op }
class Tok { public K Kind; public string Text; public int Start, End; public string U => Text.ToUpperInvariant(); }
/// <summary>A token, or a group: ( ... ) or CASE ... END with its tokens inside.</summary>
class Node
{
    public Tok T; public List<Node> Kids; public Tok Close;
    public bool IsGroup => Kids != null;
    public bool Is(string w) => Kids == null && (T.Kind == K.Word || T.Kind == K.Op) && T.Text.Equals(w, StringComparison.OrdinalIgnoreCase);
    public bool IsParen => Kids != null && T.Text == "(";
}

partial class Engine : IDisposable
{
    static readonly CultureInfo Inv = CultureInfo.InvariantCulture;
    static readonly object SchemaLock = new();
    static Dictionary<string, string> colTypes;      // column name -> declared TS_ type
    readonly SqliteConnection db;
    int tranDepth;
    bool fmtOnly;
    public bool InTransaction => tranDepth > 0;

    public Engine(string file)
    {
        db = new SqliteConnection("Data Source=" + file + ";Pooling=False;Default Timeout=25");
        db.Open();
        Functions.Register(db);
        Exec("PRAGMA journal_mode=WAL");
        Exec("PRAGMA busy_timeout=25000");
        Exec("CREATE TABLE IF NOT EXISTS TS_PROCS(NAME TEXT PRIMARY KEY COLLATE NOCASE, PARAMS TEXT, BODY TEXT)");
    }

    public void Dispose() { if (InTransaction) { tranDepth = 1; Rollback(); } db.Dispose(); }

    void Exec(string sql) { using var c = new SqliteCommand(sql, db); c.ExecuteNonQuery(); }

    public void Begin() { if (tranDepth++ == 0) Exec("BEGIN IMMEDIATE"); }
    public void Commit() { if (tranDepth == 0) return; if (--tranDepth == 0) Exec("COMMIT"); }
    public void Rollback() { if (tranDepth == 0) return; tranDepth = 0; Exec("ROLLBACK"); }

    /// <summary>Creates the database from T-SQL scripts whose batches are separated by GO lines.</summary>
    public void RunScripts(string[] files)
    {
        try
        {
            Begin();
            foreach (var f in files)
                foreach (var batch in Regex.Split(File.ReadAllText(f), @"^\s*GO\s*$", RegexOptions.Multiline | RegexOptions.IgnoreCase))
                    if (batch.Trim().Length > 0) Execute(batch, new Dictionary<string, Var>(), new List<Result>());
            Commit();
        }
        catch (Exception ex)
        {
            Console.Error.WriteLine("schema error: " + ex.Message);
            Rollback();
            db.Dispose();
            SqliteConnection.ClearAllPools();
            File.Delete(db.DataSource);
            Environment.Exit(1);
        }
    }

    // ---------------------------------------------------------------- batches and statements

    static readonly HashSet<string> StatementStart = new(StringComparer.OrdinalIgnoreCase)
        { "SELECT", "INSERT", "UPDATE", "DELETE", "DECLARE", "SET", "EXEC", "EXECUTE", "CREATE", "DROP", "ALTER", "PRINT", "RETURN" };

    public void Execute(string sql, Dictionary<string, Var> vars, List<Result> results)
    {
        var stmts = Split(Parse(Tokenize(sql)));
        bool writes = stmts.Any(s => s[0].T.U is "INSERT" or "UPDATE" or "DELETE" or "EXEC" or "EXECUTE" or "CREATE" or "DROP" or "ALTER");
        bool own = writes && !InTransaction;
        if (own) Begin();
        try { foreach (var s in stmts) Statement(sql, s, vars, results); }
        finally { if (own) Commit(); }
    }

    static List<List<Node>> Split(List<Node> nodes)
    {
        var list = new List<List<Node>>();
        List<Node> cur = null;
        bool absorbed = false;
        foreach (var n in nodes)
        {
            if (n.Is(";")) { cur = null; continue; }
            string u = n.IsGroup || n.T.Kind != K.Word ? null : n.T.U;
            if (cur != null && cur[0].T.U is "CREATE" && cur.Count > 1 && cur[1].T.U is "PROCEDURE" or "PROC") { cur.Add(n); continue; }
            bool start = u != null && StatementStart.Contains(u);
            if (start && cur != null && !absorbed &&
                ((u == "SELECT" && cur[0].T.U == "INSERT" && !cur.Any(x => x.Is("VALUES"))) || (u == "SET" && cur[0].T.U == "UPDATE")))
            { start = false; absorbed = true; }
            if (start || cur == null) { cur = new List<Node>(); list.Add(cur); absorbed = false; }
            cur.Add(n);
        }
        return list;
    }

    void Statement(string src, List<Node> s, Dictionary<string, Var> vars, List<Result> results)
    {
        switch (s[0].T.U)
        {
            case "DECLARE":
                foreach (var part in SplitCommas(s.Skip(1).ToList()))
                {
                    int eq = part.FindIndex(x => x.Is("="));
                    var decl = eq < 0 ? part : part.Take(eq).ToList();
                    if (decl.Count == 0 || decl[0].T.Kind != K.Var) throw new SqlError(102, "Incorrect syntax near DECLARE.");
                    var type = Raw(decl.Skip(decl.Count > 1 && decl[1].Is("AS") ? 2 : 1).ToList());
                    var v = new Var(type, null);
                    vars[decl[0].T.U] = v;
                    if (eq >= 0) v.Value = Coerce(type, Scalar(part.Skip(eq + 1).ToList(), vars));
                }
                return;
            case "SET":
                if (s.Count > 2 && s[1].T.Kind == K.Var && s[2].Is("="))
                {
                    if (!vars.TryGetValue(s[1].T.U, out var v)) throw new SqlError(137, "Must declare the scalar variable \"" + s[1].T.Text + "\".");
                    v.Value = Coerce(v.Type, Scalar(s.Skip(3).ToList(), vars));
                }
                else if (s.Count > 2 && s[1].T.U == "FMTONLY") fmtOnly = s[2].T.U == "ON";
                return;
            // PRINT output is dropped, and RETURN does not leave the batch or procedure, so the
            // statements after it still run; in SQL Server, RETURN exits at once.
            case "PRINT": case "RETURN": return;
            case "EXEC": case "EXECUTE": ExecProc(s, vars, results); return;
            case "CREATE":
                if (s.Count > 1 && s[1].T.U is "PROCEDURE" or "PROC") { CreateProc(src, s); return; }
                if (s.Count > 1 && s[1].T.U == "TABLE") { CreateTable(s); return; }
                break;
            case "SELECT":
                if (s.Count > 2 && s[1].T.Kind == K.Var && s[2].Is("=")) { SelectAssign(s, vars); return; }
                results.Add(Query(s, vars));
                return;
            case "INSERT":
                if (!s[1].Is("INTO")) s.Insert(1, Word("INTO"));
                break;
            case "DELETE":
                if (!s[1].Is("FROM")) s.Insert(1, Word("FROM"));
                break;
        }
        using var cmd = Command(Sql(s), vars);
        results.Add(new Result { Count = Run(() => cmd.ExecuteNonQuery()) });
    }

    static Node Word(string w) => new() { T = new Tok { Kind = K.Word, Text = w } };

    SqliteCommand Command(string sql, Dictionary<string, Var> vars)
    {
        var cmd = new SqliteCommand(sql, db);
        foreach (var kv in vars)
            if (sql.Contains(kv.Key, StringComparison.Ordinal)) cmd.Parameters.AddWithValue(kv.Key, ToDb(kv.Value.Value) ?? DBNull.Value);
        return cmd;
    }

    static T Run<T>(Func<T> f)
    {
        try { return f(); }
        catch (SqliteException ex)
        {
            var m = ex.Message.Replace("SQLite Error " + ex.SqliteErrorCode + ": ", "").Trim('\'', ' ', '.');
            var t = Regex.Match(m, @"no such (table|column): (?:\w+\.)?(\S+)");
            if (t.Success) throw new SqlError(t.Groups[1].Value == "table" ? 208 : 207, $"Invalid {(t.Groups[1].Value == "table" ? "object" : "column")} name '{t.Groups[2].Value}'.");
            // Every other SQLite failure gets 50000, not the number SQL Server would give. A
            // duplicate key always gets 2627, even where SQL Server gives 2601 for a unique index.
            throw new SqlError(m.Contains("UNIQUE") ? 2627 : m.Contains("syntax") ? 102 : 50000, m + ".");
        }
    }

    object Scalar(List<Node> expr, Dictionary<string, Var> vars)
    {
        using var cmd = Command("SELECT " + Sql(expr), vars);
        return Run(() => { var v = cmd.ExecuteScalar(); return v is DBNull ? null : v; });
    }

    void SelectAssign(List<Node> s, Dictionary<string, Var> vars)
    {
        int from = s.FindIndex(x => x.Is("FROM"));
        var items = SplitCommas(s.Skip(1).Take((from < 0 ? s.Count : from) - 1).ToList());
        var q = new List<Node> { s[0] };
        foreach (var it in items) { if (q.Count > 1) q.Add(new Node { T = new Tok { Kind = K.Op, Text = "," } }); q.AddRange(it.Skip(2)); }
        if (from >= 0) q.AddRange(s.Skip(from));
        using var cmd = Command(Sql(q), vars);
        Run(() =>
        {
            using var r = cmd.ExecuteReader();
            while (r.Read())
                for (int i = 0; i < items.Count; i++)
                {
                    var v = vars[items[i][0].T.U];
                    v.Value = Coerce(v.Type, r.IsDBNull(i) ? null : r.GetValue(i));
                }
            return 0;
        });
    }

    // ---------------------------------------------------------------- procedures and tables

    void CreateProc(string src, List<Node> s)
    {
        string name = s[2].T.Text.Trim('[', ']');
        int asIdx = s.FindIndex(3, x => x.Is("AS"));
        var head = s.Skip(3).Take(asIdx - 3).ToList();
        if (head.Count == 1 && head[0].IsParen) head = head[0].Kids;
        var ps = SplitCommas(head).Where(p => p.Count > 0).Select(p =>
        {
            int eq = p.FindIndex(x => x.Is("="));
            var decl = (eq < 0 ? p : p.Take(eq)).Where(x => !x.Is("OUTPUT") && !x.Is("OUT")).ToList();
            return decl[0].T.U + " " + Raw(decl.Skip(decl.Count > 1 && decl[1].Is("AS") ? 2 : 1).ToList()) + (eq < 0 ? "" : "=" + Raw(p.Skip(eq + 1).ToList()));
        });
        // INSERT OR REPLACE lets CREATE PROCEDURE overwrite a procedure of the same name, where
        // SQL Server fails with error 2714.
        using var cmd = new SqliteCommand("INSERT OR REPLACE INTO TS_PROCS VALUES(@N, @P, @B)", db);
        cmd.Parameters.AddWithValue("@N", name);
        cmd.Parameters.AddWithValue("@P", string.Join("|", ps));
        cmd.Parameters.AddWithValue("@B", src.Substring(s[asIdx].T.End));
        cmd.ExecuteNonQuery();
    }

    void ExecProc(List<Node> s, Dictionary<string, Var> vars, List<Result> results)
    {
        string name = s[1].T.Text.Trim('[', ']');
        string pars, body;
        using (var cmd = new SqliteCommand("SELECT PARAMS, BODY FROM TS_PROCS WHERE NAME = @N", db))
        {
            cmd.Parameters.AddWithValue("@N", name);
            using var r = cmd.ExecuteReader();
            if (!r.Read()) throw new SqlError(2812, "Could not find stored procedure '" + name + "'.");
            pars = r.GetString(0); body = r.GetString(1);
        }
        var decl = pars.Length == 0 ? new List<string[]>() : pars.Split('|').Select(p => p.Split(' ', 2)).ToList();
        var local = new Dictionary<string, Var>();
        foreach (var d in decl)
        {
            var t = d[1].Split('=', 2);
            // A parameter with no default that the call does not pass stays null, where SQL Server
            // rejects the call with error 201. Defaults are evaluated with the caller's variables.
            local[d[0]] = new Var(t[0], t.Length > 1 ? Coerce(t[0], Scalar(Parse(Tokenize(t[1])), vars)) : null);
        }
        var args = SplitCommas(s.Skip(2).ToList()).Where(a => a.Count > 0).ToList();
        for (int i = 0; i < args.Count; i++)
        {
            // OUTPUT and OUT are dropped, and each argument is only evaluated into the procedure's
            // own variables. Nothing is written back to the caller's variables, unlike SQL Server
            // output parameters.
            var a = args[i].Where(x => !x.Is("OUTPUT") && !x.Is("OUT")).ToList();
            string key = a.Count > 2 && a[0].T.Kind == K.Var && a[1].Is("=") ? a[0].T.U : i < decl.Count ? decl[i][0] : null;
            if (key == null || !local.ContainsKey(key)) throw new SqlError(8145, key + " is not a parameter for procedure " + name + ".");
            var expr = a[0].T.Kind == K.Var && a.Count > 2 && a[1].Is("=") ? a.Skip(2).ToList() : a;
            local[key].Value = Coerce(local[key].Type, Scalar(expr, vars));
        }
        Execute(body, local, results);
    }

    void CreateTable(List<Node> s)
    {
        string table = s[2].T.Text.Trim('[', ']');
        var defs = new List<string>();
        var dates = new List<string>();
        foreach (var d in SplitCommas(s[3].Kids))
        {
            if (d[0].T.U is "PRIMARY" or "CONSTRAINT" or "UNIQUE" or "FOREIGN") { defs.Add(Raw(d)); continue; }
            int i = 2;
            while (i < d.Count && d[i].IsParen) i++;
            string type = TsType(Raw(d.Skip(1).Take(i - 1).ToList()));
            string col = d[0].T.Text.Trim('[', ']');
            if (type == "TS_DATETIME_TEXT") dates.Add(col);
            string coll = type is "TS_TEXT" or "TS_DATETIME_TEXT" ? " COLLATE TSQL" : "";
            // IDENTITY and its seed and increment are removed, so the declaration gives the column
            // no generated values. Its declared type is TS_INT, not INTEGER, so SQLite does not
            // make it a rowid alias either.
            var rest = d.Skip(i).Where(x => !x.Is("IDENTITY") && !(x.IsParen && d.IndexOf(x) > 0 && d[d.IndexOf(x) - 1].Is("IDENTITY"))).ToList();
            defs.Add($"[{col}] {type}{coll} {Raw(rest)}");
        }
        Exec($"CREATE TABLE [{table}] ({string.Join(", ", defs)})");
        if (dates.Count > 0)
        {
            // Dates arrive as text in several forms (dd/mm/yyyy above all): store them sortable.
            string set = string.Join(", ", dates.Select(c => $"[{c}] = TSQL_DATE([{c}])"));
            Exec($"CREATE TRIGGER [TS_{table}_I] AFTER INSERT ON [{table}] BEGIN UPDATE [{table}] SET {set} WHERE rowid = NEW.rowid; END");
            Exec($"CREATE TRIGGER [TS_{table}_U] AFTER UPDATE OF {string.Join(", ", dates.Select(c => "[" + c + "]"))} ON [{table}] BEGIN UPDATE [{table}] SET {set} WHERE rowid = NEW.rowid; END");
        }
        lock (SchemaLock) colTypes = null;
    }

    /// <summary>The SQLite declared type that keeps a T-SQL type: its affinity and what it returns as.</summary>
    static string TsType(string tsql)
    {
        var m = Regex.Match(tsql.ToUpperInvariant(), @"^(\w+)\s*(?:\(\s*(\d+|MAX)\s*(?:,\s*(\d+)\s*)?\))?");
        string b = m.Groups[1].Value;
        int scale = m.Groups[3].Success ? int.Parse(m.Groups[3].Value) : 0;
        switch (b)
        {
            case "INT": case "INTEGER": case "SMALLINT": case "TINYINT": return "TS_INT";
            case "BIGINT": return "TS_BIGINT";
            case "BIT": return "TS_BIT_INT";
            case "NUMERIC": case "DECIMAL": case "DEC":
                // Exact decimals are kept as SQLite REAL, a binary double, so they lose SQL
                // Server's exact decimal arithmetic. The scale rides only in the type name:
                // DECIMAL(18,2) gives TS_DEC2_REAL, and MONEY gives TS_DEC4_REAL.
                return scale == 0 ? (m.Groups[2].Success && int.Parse(m.Groups[2].Value) <= 9 ? "TS_INT" : "TS_BIGINT") : "TS_DEC" + scale + "_REAL";
            case "MONEY": case "SMALLMONEY": return "TS_DEC4_REAL";
            case "FLOAT": case "REAL": return "TS_FLOAT_REAL";
            case "DATETIME": case "DATE": case "SMALLDATETIME": case "DATETIME2": return "TS_DATETIME_TEXT";
            default: return "TS_TEXT";
        }
    }

    static Dictionary<string, string> ColTypes(SqliteConnection db)
    {
        lock (SchemaLock)
        {
            if (colTypes != null) return colTypes;
            var map = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            using var cmd = new SqliteCommand("SELECT p.name, p.type FROM sqlite_master m, pragma_table_info(m.name) p WHERE m.type = 'table'", db);
            using var r = cmd.ExecuteReader();
            while (r.Read()) map.TryAdd(r.GetString(0), r.GetString(1));
            return colTypes = map;
        }
    }

    // ---------------------------------------------------------------- values and types

    static object ToDb(object v) => v switch
    {
        null => null,
        DBNull => null,
        int or short or byte or long => Convert.ToInt64(v),
        decimal d => (double)d,
        float f => (double)f,
        bool b => b ? 1L : 0L,
        DateTime d => Functions.DateText(d),
        _ => v
    };

    /// <summary>A value converted to a variable's declared type, as SQLite holds it.</summary>
    static object Coerce(string type, object v)
    {
        v = ToDb(v);
        if (v == null) return null;
        switch (TsType(type))
        {
            case "TS_INT": case "TS_BIGINT": case "TS_BIT_INT":
                if (v is string s) return long.TryParse(s.Trim(), out var l) ? l : (object)(long)double.Parse(s, Inv);
                return Convert.ToInt64(Math.Truncate(Convert.ToDouble(v)));
            case "TS_TEXT": return Functions.Text(v);
            case "TS_DATETIME_TEXT": return Functions.ToDate(v);
            default: return v is string t ? double.Parse(t, Inv) : Convert.ToDouble(v);
        }
    }

    static (ColType, int) FromDecl(string decl)
    {
        if (decl == null) return (ColType.Text, -1);
        decl = decl.ToUpperInvariant();
        if (!decl.StartsWith("TS_")) decl = TsType(decl);
        if (decl.StartsWith("TS_DEC")) return (ColType.Decimal, int.Parse(decl[6..decl.IndexOf('_', 6)]));
        return decl switch
        {
            "TS_INT" => (ColType.Int, 0), "TS_BIGINT" => (ColType.BigInt, 0), "TS_BIT_INT" => (ColType.Bit, 0),
            "TS_FLOAT_REAL" => (ColType.Float, 0), "TS_DATETIME_TEXT" => (ColType.DateTime, 0), _ => (ColType.Text, 0)
        };
    }

    Result Query(List<Node> s, Dictionary<string, Var> vars)
    {
        var hints = Hints(s, vars);
        using var cmd = Command(Sql(s), vars);
        return Run(() =>
        {
            using var r = cmd.ExecuteReader();
            var res = new Result { Columns = new List<Column>() };
            var raw = new List<object[]>();
            while (!fmtOnly && r.Read())
            {
                var row = new object[r.FieldCount];
                for (int i = 0; i < row.Length; i++) row[i] = r.IsDBNull(i) ? null : r.GetValue(i);
                raw.Add(row);
            }
            for (int i = 0; i < r.FieldCount; i++)
            {
                string decl = null;
                try { decl = r.GetDataTypeName(i); } catch { }
                var (t, sc) = decl != null && decl.StartsWith("TS_") ? FromDecl(decl) : i < hints.Count ? hints[i] : (ColType.Text, -1);
                var name = r.GetName(i); // an expression without alias has no name in T-SQL
                res.Columns.Add(Settle(name.Contains('(') ? "" : name, t, sc, raw.Select(x => x[i])));
            }
            foreach (var row in raw)
                res.Rows.Add(row.Select((v, i) => Out(res.Columns[i], v)).ToArray());
            return res;
        });
    }

    /// <summary>The column's final type: the expected one when its values fit it, else what the values are.</summary>
    static Column Settle(string name, ColType t, int scale, IEnumerable<object> values)
    {
        var vs = values.Where(v => v != null).ToList();
        bool allInt = vs.All(v => v is long || (v is string s && long.TryParse(s, NumberStyles.AllowLeadingSign, Inv, out _)));
        bool allNum = vs.All(v => v is long || v is double || (v is string s && double.TryParse(s, NumberStyles.Float, Inv, out _)));
        int need = vs.Count == 0 ? 0 : vs.Max(v => v is double d ? Functions.Decimals(d) : v is string s ? (s.Contains('.') ? Math.Min(6, s.Length - s.IndexOf('.') - 1) : 0) : 0);
        var c = new Column { Name = name, Type = ColType.Text };
        bool intRange = allInt && vs.All(v => { var l = Convert.ToInt64(v, Inv); return l >= int.MinValue && l <= int.MaxValue; });
        if (scale < 0) // no expected type: what the values are
        {
            if (vs.Count > 0 && vs.All(v => v is long)) c.Type = intRange ? ColType.Int : ColType.BigInt;
            else if (vs.Count > 0 && vs.All(v => v is long || v is double)) { c.Type = ColType.Decimal; c.Scale = Math.Max(2, need); }
            return c;
        }
        switch (t)
        {
            case ColType.Int: case ColType.BigInt: case ColType.Bit:
                if (allInt) c.Type = t == ColType.Int && !intRange ? ColType.BigInt : t;
                else if (allNum) { c.Type = ColType.Decimal; c.Scale = Math.Max(2, need); }
                break;
            case ColType.Decimal: if (allNum) { c.Type = t; c.Scale = Math.Max(scale, need); } break;
            case ColType.Float: if (allNum) c.Type = t; break;
            case ColType.DateTime: if (vs.All(v => v is string s && Functions.ParseDate(s) != null)) c.Type = t; break;
        }
        return c;
    }

    static object Out(Column c, object v)
    {
        if (v == null) return null;
        switch (c.Type)
        {
            case ColType.Text: return Functions.Text(v);
            case ColType.DateTime: return Functions.ParseDate((string)v);
            case ColType.Decimal: return v is string s ? decimal.Parse(s, NumberStyles.Float, Inv) : Convert.ToDecimal(v);
            case ColType.Float: return Convert.ToDouble(v, Inv);
            default: return Convert.ToInt64(v, Inv);
        }
    }

    static readonly HashSet<string> TextFuncs = new(StringComparer.OrdinalIgnoreCase)
        { "RTRIM", "LTRIM", "REPLICATE", "STR", "UPPER", "LOWER", "SUBSTRING", "LEFT", "RIGHT", "REPLACE" };

    /// <summary>The expected type of each select-list item, from the first thing it names.</summary>
    List<(ColType, int)> Hints(List<Node> s, Dictionary<string, Var> vars)
    {
        var list = new List<(ColType, int)>();
        int i = 1;
        while (i < s.Count && (s[i].Is("DISTINCT") || s[i].Is("ALL"))) i++;
        if (i < s.Count && s[i].Is("TOP")) i += 2;
        int from = s.FindIndex(i, x => x.Is("FROM"));
        var cols = ColTypes(db);
        foreach (var item in SplitCommas(s.Skip(i).Take((from < 0 ? s.Count : from) - i).ToList()))
        {
            if (item.Count > 0 && item[^1].Is("*")) return new List<(ColType, int)>(); // SELECT *: the columns' own types
            var h = Hint(item, vars, cols);
            list.Add(h == null ? (ColType.Text, -1) : FromDecl(h));
        }
        return list;
    }

    static string Hint(List<Node> e, Dictionary<string, Var> vars, Dictionary<string, string> cols)
    {
        for (int i = 0; i < e.Count; i++)
        {
            var n = e[i];
            if (n.IsGroup)
            {
                var kids = n.IsParen ? n.Kids : n.Kids.SkipWhile(x => !x.Is("THEN")).ToList();
                if (kids.Count > 0 && kids[0].Is("SELECT")) kids = kids.Skip(1).TakeWhile(x => !x.Is("FROM")).ToList();
                var h = Hint(kids, vars, cols);
                if (h != null) return h;
                continue;
            }
            switch (n.T.Kind)
            {
                case K.Var: return vars.TryGetValue(n.T.U, out var v) ? v.Type : null;
                case K.Str: return "VARCHAR";
                case K.Num: return n.T.Text.Contains('.') ? "DECIMAL(18," + (n.T.Text.Length - n.T.Text.IndexOf('.') - 1) + ")" : "INT";
                case K.Word: case K.Quoted:
                    if (n.T.Kind == K.Word && Keywords.Contains(n.T.Text)) { if (n.Is("AS")) return null; continue; }
                    if (i + 1 < e.Count && e[i + 1].IsParen)
                    {
                        var args = e[i + 1].Kids;
                        switch (n.T.U)
                        {
                            case "CAST": { int a = args.FindLastIndex(x => x.Is("AS")); return a < 0 ? null : Raw(args.Skip(a + 1).ToList()); }
                            case "CONVERT": return Raw(SplitCommas(args)[0]);
                            case "COUNT": return "INT";
                            case "GETDATE": return "DATETIME";
                            case "LEN": return "INT";
                        }
                        if (TextFuncs.Contains(n.T.Text)) return "VARCHAR";
                        var h = Hint(args, vars, cols);
                        if (h != null) return h;
                        i++;
                        continue;
                    }
                    if (i + 2 < e.Count && e[i + 1].Is(".")) continue;
                    return cols.TryGetValue(n.T.Text.Trim('[', ']'), out var t) ? t : null;
            }
        }
        return null;
    }
}
