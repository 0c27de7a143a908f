// Stand-in for Microsoft SQL Server, used by this program's tests and runs (no SQL Server can be
// had here). It speaks the part of TDS that Mono's System.Data.SqlClient uses (PRELOGIN without
// encryption, LOGIN7 with any login, SQL batches, sp_executesql RPCs, transaction manager requests,
// ERROR tokens) and runs the T-SQL that the program sends by rewriting it for SQLite (Engine.cs,
// Translate.cs, Functions.cs). It is no general SQL engine: only what the program sends.
//
// Build: dotnet build stubs/SqlServer/SqlServer.csproj
// Usage: dotnet stubs/SqlServer/bin/Debug/net10.0/SqlServer.dll <port> <sqlite-file> [script.sql ...]
//   Listens on 127.0.0.1:<port>. When <sqlite-file> does not exist yet, it is created by running
//   the given T-SQL scripts in order (db/schema.sql then db/seed.sql; batches split by GO lines).
//   Prints "listening <port>" once it accepts connections; stop it by ending its process.
//   The data can only be changed through the stand-in (its triggers call its own functions).
//
// T-SQL it runs: batches of statements without semicolons (split by keyword); DECLARE, SET and
// SELECT @variables; EXEC of procedures created by CREATE PROCEDURE; CREATE TABLE; SELECT, INSERT
// (VALUES or SELECT), UPDATE, DELETE with joins, subqueries, CASE, GROUP BY; TOP n; ISNULL, GETDATE,
// CONVERT (styles 103, 0 and a few more), CAST, + on text, REPLICATE, LEN, STR, RTRIM/LTRIM;
// comments; numbers glued to keywords (5AND). Dates are read day first (dd/mm/yyyy); text compares
// without case or trailing spaces; results come back typed from the columns' T-SQL types.
// Each connection has its own SQLite connection (WAL): reads never wait for another connection's
// open transaction, and a transaction holds the write lock from BEGIN to COMMIT/ROLLBACK.
using System.Net;
using System.Net.Sockets;
using System.Text;

/// <summary>
/// Starts the listener, creating the SQLite file from the scripts only when it is missing, then
/// serves each client on its own background thread. Each Session keeps one Engine for its whole
/// connection and reads one whole TDS message at a time. It answers each message with one reply and
/// turns any failure into an ERROR token followed by DONE.
/// </summary>
static class Program
{
    static int Main(string[] args)
    {
        if (args.Length < 2) { Console.Error.WriteLine("usage: SqlServer <port> <sqlite-file> [script.sql ...]"); return 2; }
        int port = int.Parse(args[0]);
        string file = Path.GetFullPath(args[1]);
        if (!File.Exists(file))
        {
            using var e = new Engine(file);
            e.RunScripts(args.Skip(2).ToArray());
        }
        var listener = new TcpListener(IPAddress.Loopback, port);
        listener.Start();
        Console.WriteLine("listening " + port);
        while (true)
        {
            var client = listener.AcceptTcpClient();
            new Thread(() => new Session(client, file).Run()) { IsBackground = true }.Start();
        }
    }
}

/// <summary>One client connection: reads TDS messages and answers them.</summary>
class Session
{
    const int PacketSize = 4096;
    readonly TcpClient client;
    readonly NetworkStream net;
    readonly string file;
    Engine engine;
    long tranId;
    static long lastTran;

    public Session(TcpClient c, string f) { client = c; net = c.GetStream(); file = f; }

    public void Run()
    {
        try
        {
            engine = new Engine(file);
            while (true)
            {
                var (type, msg) = ReadMessage();
                if (msg == null) break;
                var w = new TdsWriter();
                try
                {
                    switch (type)
                    {
                        case 0x12: Prelogin(w); break;
                        case 0x10: Login(w); break;
                        case 0x01: Batch(w, msg); break;
                        case 0x03: Rpc(w, msg); break;
                        case 0x0E: Transaction(w, msg); break;
                        // An attention gets only a DONE with the attention flag here. Each request
                        // has already run to its end before the next message is read, so nothing
                        // is cancelled, unlike SQL Server, which stops the running batch.
                        case 0x06: w.Done(0x20, 0); break;
                        default: throw new SqlError(50000, "Unsupported TDS packet type " + type);
                    }
                }
                catch (Exception ex) when (ex is not IOException)
                {
                    Console.Error.WriteLine(ex);
                    w = new TdsWriter();
                    w.Error(ex is SqlError se ? se.Number : 50000, ex.Message);
                    w.Done(2, 0);
                }
                Send(w, 0x04);
            }
        }
        catch (IOException) { }
        catch (SocketException) { }
        catch (Exception ex) { Console.Error.WriteLine(ex); }
        finally
        {
            try { engine?.Dispose(); } catch { }
            client.Close();
        }
    }

    (int, byte[]) ReadMessage()
    {
        var body = new MemoryStream();
        int type = 0;
        var head = new byte[8];
        while (true)
        {
            if (!ReadFull(head, 8)) return (0, null);
            type = head[0];
            int len = (head[2] << 8) | head[3];
            var data = new byte[len - 8];
            if (!ReadFull(data, data.Length)) return (0, null);
            body.Write(data);
            if ((head[1] & 1) != 0) return (type, body.ToArray());
        }
    }

    bool ReadFull(byte[] b, int n)
    {
        int off = 0;
        while (off < n)
        {
            int r = net.Read(b, off, n - off);
            if (r <= 0) return false;
            off += r;
        }
        return true;
    }

    void Send(TdsWriter w, byte type)
    {
        var data = w.ToArray();
        int off = 0; byte id = 1;
        do
        {
            int n = Math.Min(PacketSize - 8, data.Length - off);
            var p = new byte[n + 8];
            p[0] = type; p[1] = (byte)(off + n >= data.Length ? 1 : 0);
            p[2] = (byte)((n + 8) >> 8); p[3] = (byte)(n + 8); p[6] = id++;
            Buffer.BlockCopy(data, off, p, 8, n);
            net.Write(p);
            off += n;
        } while (off < data.Length);
    }

    static void Prelogin(TdsWriter w)
    {
        // VERSION and ENCRYPTION (0x02: not supported) options, terminator, then their data.
        w.Bytes(0x00, 0x00, 0x0b, 0x00, 0x06, 0x01, 0x00, 0x11, 0x00, 0x01, 0xff, 0x10, 0x00, 0x03, 0xe8, 0x00, 0x00, 0x02);
    }

    static void Login(TdsWriter w)
    {
        // The login reply names a fixed database and language whatever the client asked for,
        // unlike SQL Server, which uses the database and language of the login.
        w.EnvChange(1, "Servicios", "master");
        w.Bytes(0xe3, 0x08, 0x00, 0x07, 0x05, 0x09, 0x04, 0xd0, 0x00, 0x34, 0x00);
        w.EnvChange(2, "us_english", "");
        var name = "Microsoft SQL Server";
        w.Byte(0xad); w.UShort(1 + 4 + 1 + name.Length * 2 + 4);
        w.Bytes(0x01, 0x74, 0x00, 0x00, 0x04); w.BVarChar(name); w.Bytes(0x10, 0x00, 0x03, 0xe8);
        // The packet size is fixed at 4096 and the size the client asks for in LOGIN7 is ignored,
        // unlike SQL Server, which agrees on the client's size.
        w.EnvChange(4, PacketSize.ToString(), PacketSize.ToString());
        w.Done(0, 0);
    }

    static int SkipHeaders(byte[] m) => m.Length >= 4 ? BitConverter.ToInt32(m, 0) : 0;

    void Batch(TdsWriter w, byte[] m)
    {
        int h = SkipHeaders(m);
        Execute(w, Encoding.Unicode.GetString(m, h, m.Length - h), new Dictionary<string, Var>());
    }

    void Execute(TdsWriter w, string sql, Dictionary<string, Var> vars)
    {
        var results = new List<Result>();
        try { engine.Execute(sql, vars, results); }
        catch (Exception ex)
        {
            foreach (var r in results) w.Result(r, true);
            var (num, msg) = ex is SqlError se ? (se.Number, se.Message) : (50000, ex.Message);
            Console.Error.WriteLine("error " + num + ": " + msg + "\n  in: " + sql.Trim());
            w.Error(num, msg);
            w.Done(2, 0);
            return;
        }
        for (int i = 0; i < results.Count; i++) w.Result(results[i], i < results.Count - 1);
        if (results.Count == 0) w.Done(0, 0);
    }

    void Rpc(TdsWriter w, byte[] m)
    {
        var r = new TdsReader(m, SkipHeaders(m));
        int nameLen = r.UShort();
        string proc = nameLen == 0xffff ? "#" + r.UShort() : r.Chars(nameLen);
        r.UShort(); // option flags
        var ps = new List<(string, Var)>();
        while (r.Pos < m.Length && m[r.Pos] != 0x80 && m[r.Pos] != 0xff && m[r.Pos] != 0xfe)
        {
            string pname = r.Chars(r.Byte());
            // The status byte is skipped, so output parameters get no RETURNVALUE token back and
            // no RETURNSTATUS follows the call, unlike SQL Server.
            r.Byte(); // status
            ps.Add((pname.ToUpperInvariant(), r.Param()));
        }
        // A procedure sent by number other than 10 (sp_executesql) runs here as EXEC of a name
        // such as #11, while SQL Server runs its numbered system procedure.
        if (proc != "#10" && !proc.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase))
        {
            // A stored procedure called by name: EXEC with the parameters by name.
            var sb = new StringBuilder("EXEC " + proc);
            var vars0 = new Dictionary<string, Var>();
            for (int i = 0; i < ps.Count; i++) { sb.Append(i == 0 ? " " : ", ").Append(ps[i].Item1 + " = " + ps[i].Item1); vars0[ps[i].Item1] = ps[i].Item2; }
            Execute(w, sb.ToString(), vars0);
            return;
        }
        var vars = new Dictionary<string, Var>();
        // The declaration text in the second parameter is ignored, so each variable keeps the TDS
        // type it was sent with, unlike SQL Server, which converts each value to its declared
        // type.
        for (int i = 2; i < ps.Count; i++) vars[ps[i].Item1] = ps[i].Item2;
        Execute(w, ps[0].Item2.Value as string ?? "", vars);
    }

    void Transaction(TdsWriter w, byte[] m)
    {
        var r = new TdsReader(m, SkipHeaders(m));
        int req = r.UShort();
        try
        {
            if (req == 5)
            {
                engine.Begin();
                tranId = Interlocked.Increment(ref lastTran);
                w.Bytes(0xe3, 0x0b, 0x00, 0x08, 0x08); w.Long(tranId); w.Byte(0);
            }
            else if (req == 7 || req == 8)
            {
                bool had = engine.InTransaction;
                if (req == 7) engine.Commit(); else engine.Rollback();
                if (had) { w.Bytes(0xe3, 0x0b, 0x00, (byte)(req == 7 ? 0x09 : 0x0a), 0x00, 0x08); w.Long(tranId); }
            }
            // A request other than begin, commit or rollback, such as a savepoint, gets only a
            // DONE here with nothing done, unlike SQL Server.
            w.Done(0, 0);
        }
        catch (Exception ex)
        {
            w.Error(ex is SqlError se ? se.Number : 50000, ex.Message);
            w.Done(2, 0);
        }
    }
}

/// <summary>Builds the tokens of one server answer.</summary>
class TdsWriter
{
    readonly MemoryStream s = new();
    public byte[] ToArray() => s.ToArray();
    public void Byte(int b) => s.WriteByte((byte)b);
    public void Bytes(params byte[] b) => s.Write(b);
    public void UShort(int v) { Byte(v); Byte(v >> 8); }
    public void Int(int v) => s.Write(BitConverter.GetBytes(v));
    public void Long(long v) => s.Write(BitConverter.GetBytes(v));
    public void Str(string t) => s.Write(Encoding.Unicode.GetBytes(t));
    public void BVarChar(string t) { Byte(t.Length); Str(t); }
    public void UsVarChar(string t) { UShort(t.Length); Str(t); }

    public void EnvChange(int type, string nv, string ov)
    {
        Byte(0xe3); UShort(3 + 2 * (nv.Length + ov.Length)); Byte(type); BVarChar(nv); BVarChar(ov);
    }

    public void Done(int status, long count, int cmd = 0) { Byte(0xfd); UShort(status); UShort(cmd); Long(count); }

    public void Error(int number, string msg)
    {
        if (msg.Length > 2000) msg = msg.Substring(0, 2000);
        Byte(0xaa); UShort(4 + 1 + 1 + 2 + msg.Length * 2 + 1 + 1 + 4);
        Int(number); Byte(1); Byte(16); UsVarChar(msg); Byte(0); Byte(0); Int(1);
    }

    public void Result(Result r, bool more)
    {
        int st = (more ? 1 : 0) | 0x10;
        if (r.Columns == null) { Done(st, r.Count, 0xc3); return; } // a statement other than SELECT: its count adds up
        Byte(0x81); UShort(r.Columns.Count);
        foreach (var c in r.Columns)
        {
            // Every column is described as nullable, whatever its definition.
            Int(0); UShort(0x09); // nullable, updatable-unknown
            switch (c.Type)
            {
                case ColType.Int: Bytes(0x26, 4); break;
                case ColType.BigInt: Bytes(0x26, 8); break;
                case ColType.Bit: Bytes(0x68, 1); break;
                case ColType.Float: Bytes(0x6d, 8); break;
                case ColType.DateTime: Bytes(0x6f, 8); break;
                // Decimals always report precision 38 with the column's scale, unlike SQL Server,
                // which reports the declared precision.
                case ColType.Decimal: Bytes(0x6c, 17, 38, (byte)c.Scale); break;
                default:
                    // Text columns are always NVARCHAR(4000), or NVARCHAR(MAX) when a value is
                    // longer, rather than each column's declared type and length.
                    c.Scale = r.Rows.Any(x => x[r.Columns.IndexOf(c)] is string t && t.Length > 4000) ? -1 : 0; // long text: NVARCHAR(MAX)
                    if (c.Scale < 0) Bytes(0xe7, 0xff, 0xff, 0x09, 0x04, 0xd0, 0x00, 0x34); else Bytes(0xe7, 0x40, 0x1f, 0x09, 0x04, 0xd0, 0x00, 0x34);
                    break;
            }
            BVarChar(c.Name);
        }
        foreach (var row in r.Rows)
        {
            Byte(0xd1);
            for (int i = 0; i < row.Length; i++) Value(r.Columns[i], row[i]);
        }
        Done(st, r.Rows.Count, 0xc1);
    }

    void Value(Column c, object v)
    {
        if (v == null)
        {
            if (c.Type == ColType.Text && c.Scale < 0) Long(-1); else if (c.Type == ColType.Text) UShort(0xffff); else Byte(0);
            return;
        }
        switch (c.Type)
        {
            case ColType.Int: Byte(4); Int((int)Convert.ToInt64(v)); break;
            case ColType.BigInt: Byte(8); Long(Convert.ToInt64(v)); break;
            case ColType.Bit: Byte(1); Byte(Convert.ToDouble(v) != 0 ? 1 : 0); break;
            case ColType.Float: Byte(8); s.Write(BitConverter.GetBytes(Convert.ToDouble(v))); break;
            case ColType.DateTime:
                {
                    var d = (DateTime)v;
                    var days = (d.Date - new DateTime(1900, 1, 1)).Days;
                    Byte(8); Int(days); Int((int)Math.Round(d.TimeOfDay.Ticks / (TimeSpan.TicksPerSecond / 300.0)));
                    break;
                }
            case ColType.Decimal:
                {
                    decimal m = Math.Round(Convert.ToDecimal(v), c.Scale);
                    var big = System.Numerics.BigInteger.Parse(Math.Abs(m).ToString("F" + c.Scale, System.Globalization.CultureInfo.InvariantCulture).Replace(".", ""));
                    var mag = big.ToByteArray(isUnsigned: true);
                    Byte(17); Byte(m < 0 ? 0 : 1);
                    var b16 = new byte[16]; Array.Copy(mag, b16, Math.Min(16, mag.Length)); s.Write(b16);
                    break;
                }
            default:
                {
                    var t = v as string ?? Convert.ToString(v, System.Globalization.CultureInfo.InvariantCulture);
                    if (c.Scale < 0) { Long(t.Length * 2L); if (t.Length > 0) { Int(t.Length * 2); Str(t); } Int(0); }
                    else { UShort(t.Length * 2); Str(t); }
                    break;
                }
        }
    }
}

/// <summary>Reads the fields of a client request.</summary>
class TdsReader
{
    readonly byte[] b;
    public int Pos;
    public TdsReader(byte[] data, int pos) { b = data; Pos = pos; }
    public int Byte() => b[Pos++];
    public int UShort() { int v = b[Pos] | (b[Pos + 1] << 8); Pos += 2; return v; }
    public int Int() { int v = BitConverter.ToInt32(b, Pos); Pos += 4; return v; }
    public string Chars(int n) { var t = Encoding.Unicode.GetString(b, Pos, n * 2); Pos += n * 2; return t; }

    /// <summary>One RPC parameter: TYPE_INFO then value, as a typed variable.</summary>
    public Var Param()
    {
        int t = Byte();
        switch (t)
        {
            case 0xe7: case 0xa7: case 0xef: case 0xaf: case 0xa5: case 0xad:
                {
                    int max = UShort();
                    if (t != 0xa5 && t != 0xad) Pos += 5;
                    byte[] data;
                    if (max == 0xffff)
                    {
                        long total = BitConverter.ToInt64(b, Pos); Pos += 8;
                        if (total == -1) return new Var("VARCHAR", null);
                        var ms = new MemoryStream();
                        for (int n = Int(); n != 0; n = Int()) { ms.Write(b, Pos, n); Pos += n; }
                        data = ms.ToArray();
                    }
                    else
                    {
                        int n = UShort();
                        if (n == 0xffff) return new Var("VARCHAR", null);
                        data = b[Pos..(Pos + n)]; Pos += n;
                    }
                    if (t == 0xa5 || t == 0xad) return new Var("VARBINARY", data);
                    var enc = t == 0xe7 || t == 0xef ? Encoding.Unicode : Encoding.Latin1;
                    return new Var("VARCHAR", enc.GetString(data));
                }
            case 0x26: case 0x68: case 0x6d: case 0x6f: case 0x6e: case 0x24:
                {
                    Byte();
                    int n = Byte();
                    if (n == 0) return new Var(t == 0x6f ? "DATETIME" : t == 0x26 || t == 0x68 ? "BIGINT" : "FLOAT", null);
                    var p = Pos; Pos += n;
                    switch (t)
                    {
                        case 0x26: return new Var(n == 8 ? "BIGINT" : "INT", n == 1 ? b[p] : n == 2 ? BitConverter.ToInt16(b, p) : n == 4 ? BitConverter.ToInt32(b, p) : BitConverter.ToInt64(b, p));
                        case 0x68: return new Var("BIT", (long)b[p]);
                        case 0x6d: return new Var("FLOAT", n == 4 ? BitConverter.ToSingle(b, p) : BitConverter.ToDouble(b, p));
                        case 0x6e:
                            return new Var("DECIMAL(19,4)", (n == 4 ? BitConverter.ToInt32(b, p) : ((long)BitConverter.ToInt32(b, p) << 32) | BitConverter.ToUInt32(b, p + 4)) / 10000m);
                        case 0x24: return new Var("VARCHAR", new Guid(b[p..(p + 16)]).ToString());
                        default:
                            var d = new DateTime(1900, 1, 1);
                            d = n == 4 ? d.AddDays(BitConverter.ToUInt16(b, p)).AddMinutes(BitConverter.ToUInt16(b, p + 2))
                                       : d.AddDays(BitConverter.ToInt32(b, p)).AddTicks((long)(BitConverter.ToInt32(b, p + 4) * (TimeSpan.TicksPerSecond / 300.0)));
                            return new Var("DATETIME", d);
                    }
                }
            case 0x6a: case 0x6c:
                {
                    Byte(); int prec = Byte(); int scale = Byte();
                    int n = Byte();
                    if (n == 0) return new Var($"DECIMAL({prec},{scale})", null);
                    int sign = b[Pos];
                    var mag = new System.Numerics.BigInteger(b[(Pos + 1)..(Pos + n)], isUnsigned: true);
                    Pos += n;
                    var v = (decimal)mag / (decimal)Math.Pow(10, scale);
                    return new Var($"DECIMAL({prec},{scale})", sign == 0 ? -v : v);
                }
            case 0x28:
                {
                    int n = Byte();
                    if (n == 0) return new Var("DATETIME", null);
                    int days = b[Pos] | (b[Pos + 1] << 8) | (b[Pos + 2] << 16); Pos += 3;
                    return new Var("DATETIME", new DateTime(1, 1, 1).AddDays(days));
                }
            case 0x2a:
                {
                    int scale = Byte(); int n = Byte();
                    if (n == 0) return new Var("DATETIME", null);
                    int tl = n - 3; long ticks = 0;
                    for (int i = 0; i < tl; i++) ticks |= (long)b[Pos + i] << (8 * i);
                    Pos += tl;
                    int days = b[Pos] | (b[Pos + 1] << 8) | (b[Pos + 2] << 16); Pos += 3;
                    return new Var("DATETIME", new DateTime(1, 1, 1).AddDays(days).AddTicks(ticks * (long)Math.Pow(10, 7 - scale)));
                }
            case 0x63: case 0x23: case 0x22:
                {
                    Int(); if (t != 0x22) Pos += 5;
                    int n = Int();
                    if (n == -1) return new Var("VARCHAR", null);
                    var data = b[Pos..(Pos + n)]; Pos += n;
                    return t == 0x22 ? new Var("VARBINARY", data) : new Var("VARCHAR", (t == 0x63 ? Encoding.Unicode : Encoding.Latin1).GetString(data));
                }
            case 0x38: { var v = Int(); return new Var("INT", v); }
            case 0x7f: { var v = BitConverter.ToInt64(b, Pos); Pos += 8; return new Var("BIGINT", v); }
            case 0x30: return new Var("INT", (long)Byte());
            case 0x34: return new Var("INT", (long)(short)UShort());
            case 0x32: return new Var("BIT", (long)Byte());
            default: throw new SqlError(8000, "Unsupported parameter type 0x" + t.ToString("x2"));
        }
    }
}
