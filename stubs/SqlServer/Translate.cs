// Part of the SQL Server stand-in (see Program.cs): T-SQL tokens, groups and their rewriting for SQLite.
using System.Text;

partial class Engine
{
    /// <summary>
    /// Turns T-SQL text into tokens, groups parentheses and CASE ... END into nodes, and writes the
    /// nodes back as SQLite SQL. ISNULL, CAST and CONVERT become SQLite calls or registered
    /// functions, + becomes TSQL_ADD and TOP becomes LIMIT. Literals and variables get the TSQL
    /// collation.
    /// </summary>
    static readonly HashSet<string> Keywords = new(StringComparer.OrdinalIgnoreCase)
    {
        "SELECT", "FROM", "WHERE", "AND", "OR", "NOT", "ON", "AS", "THEN", "ELSE", "WHEN", "END", "CASE", "IS", "LIKE",
        "IN", "BETWEEN", "ORDER", "BY", "GROUP", "HAVING", "SET", "VALUES", "INTO", "JOIN", "INNER", "LEFT", "RIGHT",
        "OUTER", "CROSS", "FULL", "UNION", "ALL", "ASC", "DESC", "TOP", "DISTINCT", "INSERT", "UPDATE", "DELETE",
        "EXEC", "EXECUTE", "DECLARE", "LIMIT", "COLLATE", "EXISTS", "ESCAPE", "CREATE", "TABLE", "DROP", "INDEX",
        "PRIMARY", "KEY", "DEFAULT", "WITH"
    };

    public static List<Tok> Tokenize(string s)
    {
        var list = new List<Tok>();
        int i = 0;
        while (i < s.Length)
        {
            char c = s[i];
            int st = i;
            if (char.IsWhiteSpace(c)) { i++; continue; }
            if (c == '-' && i + 1 < s.Length && s[i + 1] == '-') { while (i < s.Length && s[i] != '\n') i++; continue; }
            if (c == '/' && i + 1 < s.Length && s[i + 1] == '*') { int e = s.IndexOf("*/", i + 2); i = e < 0 ? s.Length : e + 2; continue; }
            K kind;
            if (c == '\'' || ((c == 'N' || c == 'n') && i + 1 < s.Length && s[i + 1] == '\''))
            {
                if (c != '\'') { i++; st = i; }
                i++;
                while (i < s.Length) { if (s[i] == '\'') { if (i + 1 < s.Length && s[i + 1] == '\'') i += 2; else break; } else i++; }
                i++; kind = K.Str;
            }
            else if (c == '[') { i = s.IndexOf(']', i) + 1; if (i == 0) i = s.Length; kind = K.Quoted; }
            else if (c == '"') { i = s.IndexOf('"', i + 1) + 1; if (i == 0) i = s.Length; kind = K.Quoted; }
            else if (c == '@') { i++; while (i < s.Length && (char.IsLetterOrDigit(s[i]) || s[i] is '_' or '@' or '#' or '$')) i++; kind = K.Var; }
            else if (char.IsDigit(c) || (c == '.' && i + 1 < s.Length && char.IsDigit(s[i + 1])))
            {
                while (i < s.Length && char.IsDigit(s[i])) i++;
                if (i < s.Length && s[i] == '.') { i++; while (i < s.Length && char.IsDigit(s[i])) i++; }
                if (i + 1 < s.Length && (s[i] == 'e' || s[i] == 'E') && (char.IsDigit(s[i + 1]) || (s[i + 1] is '+' or '-' && i + 2 < s.Length && char.IsDigit(s[i + 2]))))
                { i += 2; while (i < s.Length && char.IsDigit(s[i])) i++; }
                kind = K.Num; // 5AND: the number ends where the letters begin
            }
            else if (char.IsLetter(c) || c == '_' || c == '#')
            {
                while (i < s.Length && (char.IsLetterOrDigit(s[i]) || s[i] is '_' or '#' or '$')) i++;
                kind = K.Word;
            }
            else
            {
                string two = i + 1 < s.Length ? s.Substring(i, 2) : "";
                i += two is "<=" or ">=" or "<>" or "!=" or "!<" or "!>" or "||" ? 2 : 1;
                kind = K.Op;
            }
            if (i > s.Length) i = s.Length;
            var text = s.Substring(st, i - st);
            if (kind == K.Var) text = text.ToUpperInvariant();
            list.Add(new Tok { Kind = kind, Text = text, Start = st, End = i });
        }
        return list;
    }

    /// <summary>Groups the tokens: ( ... ) and CASE ... END become one node with their contents.</summary>
    public static List<Node> Parse(List<Tok> toks)
    {
        int i = 0;
        return Build(toks, ref i, null);
    }

    static List<Node> Build(List<Tok> toks, ref int i, string closer)
    {
        var list = new List<Node>();
        while (i < toks.Count)
        {
            var t = toks[i];
            bool word = t.Kind == K.Word || t.Kind == K.Op;
            if (closer != null && word && t.Text.Equals(closer, StringComparison.OrdinalIgnoreCase)) return list;
            i++;
            if (t.Kind == K.Op && t.Text == "(" || t.Kind == K.Word && t.U == "CASE")
            {
                var kids = Build(toks, ref i, t.Text == "(" ? ")" : "END");
                var close = i < toks.Count ? toks[i++] : new Tok { Kind = K.Op, Text = t.Text == "(" ? ")" : "END" };
                list.Add(new Node { T = t, Kids = kids, Close = close });
            }
            else list.Add(new Node { T = t });
        }
        return list;
    }

    public static List<List<Node>> SplitCommas(List<Node> nodes)
    {
        var parts = new List<List<Node>> { new() };
        foreach (var n in nodes)
            if (n.Is(",")) parts.Add(new List<Node>()); else parts[^1].Add(n);
        return parts;
    }

    /// <summary>The nodes as written (used for type names).</summary>
    public static string Raw(List<Node> nodes)
    {
        var sb = new StringBuilder();
        foreach (var n in nodes)
        {
            if (sb.Length > 0 && !n.IsParen && !n.Is(",") && !n.Is(".") && sb[^1] != '.') sb.Append(' ');
            sb.Append(n.T.Text);
            if (n.IsGroup) sb.Append(n.IsParen ? "" : " ").Append(Raw(n.Kids)).Append(n.IsParen ? "" : " ").Append(n.Close.Text);
        }
        return sb.ToString();
    }

    enum I { Atom, Kw, Op }
    record Item(I Kind, string Sql);

    /// <summary>The nodes rewritten for SQLite.</summary>
    public static string Sql(List<Node> nodes)
    {
        var items = new List<Item>();
        for (int i = 0; i < nodes.Count; i++)
        {
            var n = nodes[i];
            if (n.IsGroup)
                items.Add(new Item(I.Atom, n.IsParen ? "(" + Sql(n.Kids) + ")" : "CASE " + Sql(n.Kids) + " END"));
            else if (n.T.Kind == K.Word && i + 1 < nodes.Count && nodes[i + 1].IsParen && (!Keywords.Contains(n.T.Text) || n.T.U is "LEFT" or "RIGHT"))
                items.Add(new Item(I.Atom, Func(n.T.Text, nodes[++i].Kids)));
            else if (n.T.Kind == K.Word && Keywords.Contains(n.T.Text))
                items.Add(new Item(I.Kw, n.T.U));
            else if (n.T.Kind == K.Op)
                items.Add(new Item(I.Op, n.T.Text == "!=" ? "<>" : n.T.Text));
            else if (n.T.Kind is K.Str or K.Var) items.Add(new Item(I.Atom, n.T.Text + " COLLATE TSQL")); // compares as T-SQL does
            else items.Add(new Item(I.Atom, n.T.Text));
        }
        // SELECT TOP n ... -> SELECT ... LIMIT n
        string limit = null;
        int sel = items.FindIndex(x => x.Kind == I.Kw && x.Sql == "SELECT");
        if (sel >= 0)
        {
            int t = sel + 1;
            if (t < items.Count && items[t].Sql == "DISTINCT") t++;
            if (t + 1 < items.Count && items[t].Sql == "TOP") { limit = items[t + 1].Sql; items.RemoveRange(t, 2); }
        }
        var sb = new StringBuilder();
        int k = 0;
        while (k < items.Count)
        {
            int end = Operand(items, k);
            if (end < 0) { Append(sb, items[k++]); continue; }
            // an additive chain: operand (+|- operand)*; + becomes TSQL_ADD (numbers add, text joins)
            string acc = Text(items, k, end);
            bool plus = false;
            while (end < items.Count && items[end].Kind == I.Op && items[end].Sql is "+" or "-")
            {
                int e2 = Operand(items, end + 1);
                if (e2 < 0) break;
                string rhs = Text(items, end + 1, e2);
                if (items[end].Sql == "+") { acc = "TSQL_ADD(" + acc + ", " + rhs + ")"; plus = true; }
                else acc = "(" + acc + " - " + rhs + ")";
                end = e2;
            }
            Append(sb, new Item(I.Atom, plus ? acc : Text(items, k, end)));
            k = end;
        }
        // LIMIT goes at the end of the whole statement, so with UNION it limits the combined rows,
        // unlike SQL Server, where TOP limits only its own SELECT.
        if (limit != null) sb.Append(" LIMIT ").Append(limit);
        return sb.ToString();
    }

    static void Append(StringBuilder sb, Item it)
    {
        if (sb.Length > 0 && it.Sql != "." && it.Sql != "," && sb[^1] != '.') sb.Append(' ');
        sb.Append(it.Sql);
    }

    static string Text(List<Item> items, int from, int to)
    {
        var sb = new StringBuilder();
        for (int i = from; i < to; i++) Append(sb, items[i]);
        return sb.ToString();
    }

    /// <summary>The end of the operand (atoms joined by . * / %) that starts at i, or -1.</summary>
    static int Operand(List<Item> items, int i)
    {
        int j = i;
        if (j < items.Count && items[j].Kind == I.Op && items[j].Sql is "-" or "+" or "~") j++;
        if (j >= items.Count || items[j].Kind != I.Atom) return -1;
        j++;
        while (j + 1 < items.Count && items[j].Kind == I.Op && items[j].Sql is "." or "*" or "/" or "%")
        {
            int k = j + 1;
            if (items[k].Kind == I.Op && items[k].Sql is "-" or "+") k++;
            if (k < items.Count && (items[k].Kind == I.Atom || items[k].Sql == "*")) j = k + 1; else break;
        }
        return j;
    }

    static string Func(string name, List<Node> args)
    {
        switch (name.ToUpperInvariant())
        {
            // IFNULL keeps the replacement's own type and length, unlike SQL Server's ISNULL,
            // which gives the type of the first argument and so can cut a longer replacement.
            case "ISNULL": return "IFNULL(" + Sql(args) + ")";
            case "CAST":
                {
                    int a = args.FindLastIndex(x => x.Is("AS"));
                    return ConvertSql(Raw(args.Skip(a + 1).ToList()), Sql(args.Take(a).ToList()), "NULL");
                }
            case "CONVERT":
                {
                    var p = SplitCommas(args);
                    return ConvertSql(Raw(p[0]), Sql(p[1]), p.Count > 2 ? Sql(p[2]) : "NULL");
                }
            default: return name + "(" + Sql(args) + ")";
        }
    }

    static string ConvertSql(string type, string e, string style)
    {
        string ts = TsType(type);
        switch (ts)
        {
            case "TS_TEXT":
                var m = System.Text.RegularExpressions.Regex.Match(type, @"\(\s*(\d+)");
                return $"TSQL_VARCHAR({e}, {(m.Success ? m.Groups[1].Value : "30")}, {style})";
            case "TS_DATETIME_TEXT": return $"TSQL_DATE({e})";
            case "TS_INT": case "TS_BIGINT": case "TS_BIT_INT": return $"CAST({e} AS INTEGER)";
            default: return $"CAST({e} AS REAL)";
        }
    }
}
