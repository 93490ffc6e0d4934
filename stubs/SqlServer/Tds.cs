// Stand-in for SQL Server (see Program.cs): the TDS 7.x side — pre-login, Login7, SQL batches, RPC, result tokens.
using System.Globalization;
using System.Net.Sockets;
using System.Numerics;
using System.Text;

namespace SqlServerStandIn;

// A result column: TDS type byte, length, precision, scale.
sealed record Col(string Name, byte T, int Len, byte Prec = 0, byte Scale = 0);

sealed class Tds
{
    static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 }; // LCID 1033, case-insensitive, sort 52 (code page 1252)
    static readonly Encoding Ansi = Encoding.GetEncoding(1252);
    static readonly CultureInfo Inv = CultureInfo.InvariantCulture;
    readonly Server srv;
    readonly TcpClient client;
    readonly NetworkStream net;
    readonly MemoryStream o = new();
    int packetSize = 4096;
    uint tdsVersion = 0x74000004;
    Interp interp;

    public Tds(Server s, TcpClient c) { srv = s; client = c; net = c.GetStream(); }

    public void Run()
    {
        try
        {
            while (true)
            {
                var (type, d) = Read();
                switch (type)
                {
                    case 0x12: PreLogin(); break;
                    case 0x10: if (!Login(d)) return; break;
                    case 0x01: Batch(d); break;
                    case 0x03: Rpc(d); break;
                    case 0x06: Done(0xFD, 0x20, 0, 0); break;
                    default: Error(50000, 16, $"TDS message type {type} is not supported by this stand-in."); Done(0xFD, 2, 0, 0); break;
                }
                Send();
            }
        }
        catch (Exception e) when (e is IOException or EndOfStreamException or SocketException or ObjectDisposedException) { }
        finally { interp?.Close(); client.Close(); }
    }

    (byte, byte[]) Read()
    {
        var ms = new MemoryStream();
        var h = new byte[8];
        while (true)
        {
            net.ReadExactly(h);
            var body = new byte[((h[2] << 8) | h[3]) - 8];
            net.ReadExactly(body);
            ms.Write(body);
            if ((h[1] & 1) != 0) return (h[0], ms.ToArray());
        }
    }

    void Send()
    {
        var d = o.ToArray();
        o.SetLength(0);
        int max = packetSize - 8, pos = 0;
        byte id = 1;
        do
        {
            int n = Math.Min(max, d.Length - pos);
            var p = new byte[n + 8];
            p[0] = 4; p[1] = (byte)(pos + n >= d.Length ? 1 : 0); p[2] = (byte)((n + 8) >> 8); p[3] = (byte)(n + 8);
            // Every outgoing packet carries the fixed SPID 51 in its header, whereas SQL Server
            // gives each session its own SPID.
            p[5] = 51; p[6] = id++;
            Array.Copy(d, pos, p, 8, n);
            net.Write(p);
            pos += n;
        } while (pos < d.Length);
    }

    void B(int b) => o.WriteByte((byte)b);
    void U16(int v) { B(v); B(v >> 8); }
    void I32(long v) => o.Write(BitConverter.GetBytes((int)v));
    void I64(long v) => o.Write(BitConverter.GetBytes(v));
    void BStr(string s) { B(s.Length); o.Write(Encoding.Unicode.GetBytes(s)); }
    void UsStr(string s) { U16(s.Length); o.Write(Encoding.Unicode.GetBytes(s)); }

    void PreLogin()
    {
        // options: VERSION(6) ENCRYPTION(1)=not supported INSTOPT(1) THREADID(0) MARS(1)
        byte[] data = { 15, 0, 0x07, 0xD0, 0, 0, 2, 0, 0 };
        int off = 5 * 5 + 1;
        (int tok, int len)[] opts = { (0, 6), (1, 1), (2, 1), (3, 0), (4, 1) };
        int at = 0;
        foreach (var (tok, len) in opts) { B(tok); B((off + at) >> 8); B(off + at); B(0); B(len); at += len; }
        B(0xFF);
        o.Write(data);
    }

    static int U16(byte[] d, int at) => d[at] | (d[at + 1] << 8);
    static string LStr(byte[] d, int at) => Encoding.Unicode.GetString(d, U16(d, at), U16(d, at + 2) * 2);

    bool Login(byte[] d)
    {
        tdsVersion = BitConverter.ToUInt32(d, 4);
        packetSize = Math.Clamp(BitConverter.ToInt32(d, 8), 512, 32767);
        string user = LStr(d, 40), db = LStr(d, 68);
        var pw = new byte[U16(d, 46) * 2];
        for (int i = 0; i < pw.Length; i++) { int b = d[U16(d, 44) + i] ^ 0xA5; pw[i] = (byte)((b << 4) | (b >> 4)); }
        string password = Encoding.Unicode.GetString(pw);
        // This checks the integrated-security bit in the second option-flags byte of Login7. The
        // stub refuses every such login with error 18452, whereas SQL Server can accept Windows
        // (SSPI) authentication.
        if ((d[25] & 0x80) != 0)
            return Fail(18452, "Login failed. The login is from an untrusted domain and cannot be used with Integrated authentication.");
        if (!srv.Logins.TryGetValue(user, out var want) || want != password)
            return Fail(18456, $"Login failed for user '{user}'.");
        // When the client names no database, the stub opens master, whereas SQL Server opens the
        // login's configured default database.
        if (db == "") db = "master";
        interp = new Interp(srv, this);
        string path = Server.SystemDbs.Contains(db, StringComparer.OrdinalIgnoreCase) ? ":memory:" : srv.DbPath(db);
        if (path == null)
            return Fail(4060, $"Cannot open database \"{db}\" requested by the login. The login failed.");
        interp.Use(path, db);
        EnvChange(1, interp.DbName, "master");
        B(0xE3); U16(3 + Collation.Length); B(7); B(Collation.Length); o.Write(Collation); B(0);
        EnvChange(2, "us_english", "");
        EnvChange(4, packetSize.ToString(Inv), "4096");
        string prog = "SQL Server stand-in";
        B(0xAD); U16(1 + 4 + 1 + prog.Length * 2 + 4); B(1);
        B((int)(tdsVersion >> 24)); B((int)(tdsVersion >> 16)); B((int)(tdsVersion >> 8)); B((int)tdsVersion);
        BStr(prog); B(15); B(0); B(0x07); B(0xD0);
        Done(0xFD, 0, 0, 0);
        return true;
    }

    bool Fail(int number, string msg)
    {
        Error(number, 14, msg);
        Done(0xFD, 2, 0, 0);
        Send();
        return false;
    }

    public void EnvChange(int type, string nv, string old)
    {
        B(0xE3); U16(3 + 2 * (nv.Length + old.Length)); B(type); BStr(nv); BStr(old);
    }

    public void Error(int number, int cls, string msg, string proc = "", int line = 1)
    {
        B(0xAA); U16(4 + 1 + 1 + 2 + msg.Length * 2 + 1 + srv.Name.Length * 2 + 1 + proc.Length * 2 + 4);
        I32(number); B(1); B(cls); UsStr(msg); BStr(srv.Name); BStr(proc); I32(line);
    }

    public void Done(int token, int status, int cmd, long count) { B(token); U16(status); U16(cmd); I64(count); }

    void Batch(byte[] d)
    {
        int skip = BitConverter.ToInt32(d, 0);
        string sql = Encoding.Unicode.GetString(d, skip, d.Length - skip);
        try { interp.RunBatch(sql); Done(0xFD, 0, 0, 0); }
        catch (SqlError e) { Error(e.Number, e.Class, e.Message); Done(0xFD, 2, 0, 0); }
    }

    // RPC: sp_executesql (proc id 10 or by name) or a stored procedure by name, with typed parameters.
    void Rpc(byte[] d)
    {
        int at = BitConverter.ToInt32(d, 0);
        string name;
        int len = U16(d, at); at += 2;
        if (len == 0xFFFF) { name = U16(d, at) == 10 ? "sp_executesql" : "proc#" + U16(d, at); at += 2; }
        else { name = Encoding.Unicode.GetString(d, at, len * 2); at += len * 2; }
        // The two RPC option-flag bytes after the procedure name are skipped, so flags such as
        // WITH RECOMPILE or NoMetaData have no effect here, unlike on SQL Server.
        at += 2;
        var args = new List<(string, object)>();
        try
        {
            // Reading stops at the first batch separator or at the end of the data, so only the
            // first RPC in a request is executed, whereas SQL Server runs every RPC in a batched
            // request.
            while (at < d.Length && d[at] is not (0x80 or 0xFF or 0xFE))
            {
                string pn = Encoding.Unicode.GetString(d, at + 1, d[at] * 2);
                // The status-flags byte that follows each parameter name is skipped, so the
                // by-reference (OUTPUT) flag is ignored.
                at += 1 + d[at] * 2 + 1;
                args.Add((pn, ReadValue(d, ref at)));
            }
            object ret = interp.CallRpc(name, args);
            // Only a return-status token is sent, and no RETURNVALUE tokens follow it, so OUTPUT
            // parameters never get values back, unlike on SQL Server.
            B(0x79); I32(ret is long l ? l : 0);
            Done(0xFE, 0, 0xE0, 0);
        }
        catch (SqlError e) { Error(e.Number, e.Class, e.Message, name); Done(0xFE, 2, 0xE0, 0); }
    }

    // Reads one parameter's TYPE_INFO and value; returns what SQLite stores (long, double, string, byte[] or null).
    static object ReadValue(byte[] d, ref int at)
    {
        byte t = d[at++];
        int max = 0, scale = 0;
        bool plp = false, coll = t is 0xA7 or 0xAF or 0xE7 or 0xEF or 0x23 or 0x63;
        bool uni = t is 0xE7 or 0xEF or 0x63;
        switch (t)
        {
            case 0x26 or 0x68 or 0x24 or 0x6E or 0x6D or 0x6F: max = d[at++]; break;
            case 0x6A or 0x6C: at++; at++; scale = d[at++]; break;
            case 0x29 or 0x2A or 0x2B: scale = d[at++]; break;
            case 0x28: break;
            case 0xA7 or 0xAF or 0xE7 or 0xEF or 0xA5 or 0xAD: max = U16(d, at); at += 2; plp = max == 0xFFFF; break;
            case 0x23 or 0x63 or 0x22: at += 4; break;
            case 0x30: return (long)d[at++];
            case 0x34: at += 2; return (long)BitConverter.ToInt16(d, at - 2);
            case 0x38: at += 4; return (long)BitConverter.ToInt32(d, at - 4);
            case 0x7F: at += 8; return BitConverter.ToInt64(d, at - 8);
            case 0x32: return (long)d[at++];
            default: throw new SqlError(8009, $"The parameter type 0x{t:X2} is not supported by this stand-in.");
        }
        if (coll) at += 5;
        byte[] v;
        if (plp)
        {
            if (BitConverter.ToInt64(d, at) == -1) { at += 8; return null; }
            at += 8;
            var ms = new MemoryStream();
            for (int n; (n = BitConverter.ToInt32(d, at)) != 0; at += n) { at += 4; ms.Write(d, at, n); }
            at += 4;
            v = ms.ToArray();
        }
        else
        {
            int n;
            if (t is 0x23 or 0x63 or 0x22) { n = BitConverter.ToInt32(d, at); at += 4; }
            else if (t is 0xA7 or 0xAF or 0xE7 or 0xEF or 0xA5 or 0xAD) { n = U16(d, at); at += 2; if (n == 0xFFFF) n = -1; }
            else n = d[at++];
            if (n == -1 || (n == 0 && t < 0xA0 && t is not (0x23 or 0x63 or 0x22))) return null;
            v = d[at..(at + n)];
            at += n;
        }
        switch (t)
        {
            case 0x26: case 0x68:
                long x = 0;
                for (int i = v.Length - 1; i >= 0; i--) x = (x << 8) | v[i];
                return v.Length switch { 2 => (long)(short)x, 4 => (long)(int)x, _ => x };
            case 0x24: return new Guid(v).ToString().ToUpperInvariant();
            case 0x6A or 0x6C:
                var m = new byte[16];
                Array.Copy(v, 1, m, 0, v.Length - 1);
                if (BitConverter.ToInt32(m, 12) != 0) throw new SqlError(8115, "Arithmetic overflow error converting numeric to data type numeric.");
                return (double)new decimal(BitConverter.ToInt32(m, 0), BitConverter.ToInt32(m, 4), BitConverter.ToInt32(m, 8), v[0] == 0, (byte)scale);
            case 0x6E: return v.Length == 4 ? BitConverter.ToInt32(v) / 10000.0 : (double)(((long)BitConverter.ToInt32(v) << 32 | BitConverter.ToUInt32(v, 4)) / 10000m);
            case 0x6D: return v.Length == 4 ? BitConverter.ToSingle(v) : BitConverter.ToDouble(v);
            case 0x6F:
                var dt = v.Length == 4 ? new DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(v)).AddMinutes(BitConverter.ToUInt16(v, 2))
                    : new DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(v)).AddTicks(BitConverter.ToUInt32(v, 4) * 10_000_000L / 300);
                return dt.ToString("yyyy-MM-dd HH:mm:ss.fff", Inv);
            case 0x28: return Date(v, 0).ToString("yyyy-MM-dd", Inv);
            case 0x29: return new DateTime(Time(v, 0, v.Length, scale)).ToString("HH:mm:ss.fffffff", Inv);
            case 0x2A or 0x2B:
                int tl = v.Length - (t == 0x2A ? 3 : 5);
                var dt2 = Date(v, tl).AddTicks(Time(v, 0, tl, scale));
                if (t == 0x2A) return dt2.ToString("yyyy-MM-dd HH:mm:ss.fffffff", Inv);
                return new DateTimeOffset(dt2, TimeSpan.Zero).ToOffset(TimeSpan.FromMinutes(BitConverter.ToInt16(v, tl + 3))).ToString("yyyy-MM-dd HH:mm:ss.fffffff zzz", Inv);
            case 0xA5 or 0xAD or 0x22: return v;
            default: return uni ? Encoding.Unicode.GetString(v) : Ansi.GetString(v);
        }
    }

    static DateTime Date(byte[] v, int at) => DateTime.MinValue.AddDays(v[at] | (v[at + 1] << 8) | (v[at + 2] << 16));
    static long Time(byte[] v, int at, int n, int scale)
    {
        long x = 0;
        for (int i = n - 1; i >= 0; i--) x = (x << 8) | v[at + i];
        return x * (long)Math.Pow(10, 7 - scale);
    }

    // Result set: COLMETADATA, then ROW tokens.
    public void Result(List<Col> cols, List<object[]> rows)
    {
        B(0x81); U16(cols.Count);
        foreach (var c in cols)
        {
            I32(0); U16(1); B(c.T);
            switch (c.T)
            {
                case 0x6A: B(c.Len); B(c.Prec); B(c.Scale); break;
                case 0x28: break;
                case 0x29 or 0x2A: B(c.Scale); break;
                case 0xA7 or 0xAF or 0xE7 or 0xEF: U16(c.Len); o.Write(Collation); break;
                case 0xA5 or 0xAD: U16(c.Len); break;
                default: B(c.Len); break;
            }
            BStr(c.Name);
        }
        foreach (var r in rows)
        {
            B(0xD1);
            for (int i = 0; i < cols.Count; i++)
            {
                try { Value(cols[i], r[i]); }
                catch (Exception e) when (e is FormatException or InvalidCastException or OverflowException)
                {
                    throw new SqlError(245, $"Conversion failed when converting the value '{r[i]}' to the type of column '{cols[i].Name}'.");
                }
            }
        }
    }

    void Value(Col c, object v)
    {
        bool var = c.T is 0xA7 or 0xAF or 0xE7 or 0xEF or 0xA5 or 0xAD;
        if (v == null) { if (!var) B(0); else if (c.Len == 0xFFFF) I64(-1); else U16(0xFFFF); return; }
        switch (c.T)
        {
            case 0x26:
                long x = Convert.ToInt64(v is string s0 ? decimal.Parse(s0, Inv) : v, Inv);
                B(c.Len); for (int i = 0; i < c.Len; i++) B((int)(x >> (8 * i))); break;
            case 0x68: B(1); B(v is string s1 ? (s1 == "1" || s1.Equals("true", StringComparison.OrdinalIgnoreCase) ? 1 : 0) : Convert.ToDouble(v, Inv) != 0 ? 1 : 0); break;
            case 0x24: B(16); o.Write((v is byte[] g ? new Guid(g) : Guid.Parse((string)v)).ToByteArray()); break;
            case 0x6D: B(8); o.Write(BitConverter.GetBytes(Convert.ToDouble(v, Inv))); break;
            case 0x6E:
                long m = (long)Math.Round(Convert.ToDecimal(v, Inv) * 10000m);
                B(8); I32(m >> 32); I32(m & 0xFFFFFFFF); break;
            case 0x6A:
                decimal dv = Math.Round(Convert.ToDecimal(v, Inv), c.Scale);
                var bits = decimal.GetBits(dv);
                var mant = (new BigInteger((uint)bits[2]) << 64) | (new BigInteger((uint)bits[1]) << 32) | (uint)bits[0];
                mant *= BigInteger.Pow(10, c.Scale - ((bits[3] >> 16) & 0xFF));
                var mb = mant.ToByteArray(isUnsigned: true);
                if (mb.Length > c.Len - 1) throw new OverflowException();
                B(c.Len); B(dv < 0 ? 0 : 1); o.Write(mb); for (int i = mb.Length; i < c.Len - 1; i++) B(0); break;
            case 0x6F:
                var dt = DateTime.Parse((string)v, Inv);
                int days = (dt.Date - new DateTime(1900, 1, 1)).Days;
                long ticks = (long)Math.Round(dt.TimeOfDay.Ticks * 300m / 10_000_000m);
                if (ticks >= 25_920_000) { days++; ticks = 0; }
                B(8); I32(days); I32(ticks); break;
            case 0x28:
                int dd = (DateTime.Parse((string)v, Inv).Date - DateTime.MinValue).Days;
                B(3); B(dd); B(dd >> 8); B(dd >> 16); break;
            case 0x29:
                var ts = DateTime.Parse((string)v, Inv).TimeOfDay.Ticks / (long)Math.Pow(10, 7 - c.Scale);
                int n = c.Scale <= 2 ? 3 : c.Scale <= 4 ? 4 : 5;
                B(n); for (int i = 0; i < n; i++) B((int)(ts >> (8 * i))); break;
            default:
                byte[] b = v is byte[] raw ? raw
                    : (c.T is 0xE7 or 0xEF ? Encoding.Unicode : Ansi).GetBytes(v is double f ? f.ToString(Inv) : Convert.ToString(v, Inv));
                if (c.Len == 0xFFFF) { I64(b.Length); if (b.Length > 0) { I32(b.Length); o.Write(b); } I32(0); }
                else { U16(b.Length); o.Write(b); }
                break;
        }
    }
}
