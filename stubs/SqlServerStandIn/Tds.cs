// TDS front end of the SQL Server stand-in: PRELOGIN in clear text, LOGIN7, SQL batches and RPC
// calls in; COLMETADATA, ROW, DONE*, RETURNSTATUS, ENVCHANGE, LOGINACK and ERROR tokens out.
using System.Globalization;
using System.Net.Sockets;
using System.Numerics;
using System.Text;

namespace SqlServerStandIn;

sealed class TdsConnection
{
    readonly NetworkStream ns;
    readonly Engine engine;
    readonly Session session = new();
    byte packetId;

    public TdsConnection(TcpClient c, Engine e) { ns = c.GetStream(); engine = e; }

    public void Serve()
    {
        try
        {
            while (true)
            {
                var (type, data) = ReadMessage();
                if (data == null) return;
                switch (type)
                {
                    case 0x12: SendPrelogin(); break;
                    case 0x10: if (!Login(data)) return; break;
                    case 0x01: Batch(data); break;
                    case 0x03: Rpc(data); break;
                    case 0x06: { var w = new TokenWriter(); w.Done(0xFD, 0x20, 0, 0); Send(w); break; }
                    default: return;
                }
            }
        }
        catch (IOException) { }
        catch (ObjectDisposedException) { }
    }

    (byte, byte[]) ReadMessage()
    {
        var ms = new MemoryStream();
        byte type = 0;
        while (true)
        {
            var h = ReadExact(8);
            if (h == null) return (0, null);
            type = h[0];
            int len = (h[2] << 8) | h[3];
            var body = ReadExact(len - 8);
            if (body == null) return (0, null);
            ms.Write(body);
            if ((h[1] & 1) == 1) break;
        }
        return (type, ms.ToArray());
    }

    byte[] ReadExact(int n)
    {
        var b = new byte[n];
        int got = 0;
        while (got < n) { int r = ns.Read(b, got, n - got); if (r <= 0) return null; got += r; }
        return b;
    }

    void Send(TokenWriter w, byte type = 0x04)
    {
        var data = w.ToArray();
        const int max = 4096 - 8;
        int off = 0;
        do
        {
            int n = Math.Min(max, data.Length - off);
            bool last = off + n >= data.Length;
            var h = new byte[] { type, (byte)(last ? 1 : 0), (byte)((n + 8) >> 8), (byte)(n + 8), 0, 0, ++packetId, 0 };
            ns.Write(h);
            ns.Write(data, off, n);
            off += n;
        } while (off < data.Length);
        ns.Flush();
    }

    void SendPrelogin()
    {
        var w = new TokenWriter();
        byte[] opts = { 0, 1, 2, 3, 4 };
        int[] lens = { 6, 1, 1, 4, 1 };
        int off = opts.Length * 5 + 1;
        for (int i = 0; i < opts.Length; i++) { w.B(opts[i]); w.B((byte)(off >> 8)); w.B((byte)off); w.B(0); w.B((byte)lens[i]); off += lens[i]; }
        w.B(0xFF);
        w.Bytes(new byte[] { 11, 0, 0, 0, 0, 0 });  // version
        w.B(2);                                      // encryption not supported
        w.B(0); w.I32(0); w.B(0);
        Send(w);
    }

    bool Login(byte[] d)
    {
        string Str(int pos) { int o = BitConverter.ToUInt16(d, pos), n = BitConverter.ToUInt16(d, pos + 2); return Encoding.Unicode.GetString(d, o, n * 2); }
        string user = Str(40);
        int po = BitConverter.ToUInt16(d, 44), pn = BitConverter.ToUInt16(d, 46);
        var pw = new byte[pn * 2];
        for (int i = 0; i < pw.Length; i++) { byte b = (byte)(d[po + i] ^ 0xA5); pw[i] = (byte)((b << 4) | (b >> 4)); }
        string password = Encoding.Unicode.GetString(pw);
        string database = Str(68);
        var w = new TokenWriter();
        string err = user == "" ? "Login failed. The login is from an untrusted domain and cannot be used with Windows authentication." : engine.CheckLogin(user, password);
        if (err != null)
        {
            w.Error(18456, 14, err);
            w.Done(0xFD, 0x02, 0, 0);
            Send(w);
            return false;
        }
        session.Login = user;
        w.EnvChange(1, database == "" ? "master" : database, "master");
        w.B(0xE3); w.U16(8); w.B(7); w.B(5); w.Bytes(TokenWriter.Collation); w.B(0);
        w.EnvChange(4, "4096", "4096");
        var prog = Encoding.Unicode.GetBytes("Microsoft SQL Server");
        w.B(0xAD); w.U16((ushort)(1 + 4 + 1 + prog.Length + 4)); w.B(1);
        w.Bytes(new byte[] { 0x74, 0, 0, 4 }); w.B((byte)(prog.Length / 2)); w.Bytes(prog); w.Bytes(new byte[] { 11, 0, 0, 0 });
        w.Done(0xFD, 0, 0, 0);
        Send(w);
        return true;
    }

    static int SkipHeaders(byte[] d) => d.Length >= 4 ? BitConverter.ToInt32(d, 0) : 0;

    void Batch(byte[] d)
    {
        int off = SkipHeaders(d);
        string sql = Encoding.Unicode.GetString(d, off, d.Length - off);
        Respond(() => engine.Run(session, sql), false);
    }

    void Rpc(byte[] d)
    {
        var r = new TdsReader(d, SkipHeaders(d));
        int nlen = r.U16();
        string name = nlen == 0xFFFF ? (r.U16() == 10 ? "sp_executesql" : "?") : r.UStr(nlen);
        r.U16();
        var args = new List<(string Name, object Value)>();
        while (r.Pos < d.Length && d[r.Pos] != 0xFF && d[r.Pos] != 0x80)
        {
            string pname = r.UStr(r.B());
            r.B();
            args.Add((pname == "" ? null : pname, r.Value()));
        }
        Respond(() =>
        {
            if (name.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase))
            {
                var vars = args.Skip(2).Where(a => a.Name != null).ToDictionary(a => a.Name, a => Engine.ToSqlite(a.Value));
                engine.Run(session, Convert.ToString(args[0].Value), vars);
                session.ReturnStatus = 0;
            }
            else engine.RunProc(session, name, args.Select(a => (a.Name, Engine.ToSqlite(a.Value))).ToList());
        }, true);
    }

    void Respond(Action run, bool rpc)
    {
        session.Output = new();
        session.ReturnStatus = null;
        SqlError error = null;
        try { run(); }
        catch (SqlError e) { error = e; }
        catch (Exception e) { error = new SqlError(e.Message); }
        var w = new TokenWriter();
        var outs = session.Output;
        for (int i = 0; i < outs.Count; i++)
        {
            var res = outs[i];
            if (res.Columns != null) w.ResultSet(res);
            bool more = i < outs.Count - 1 || rpc || error != null;
            w.Done(rpc ? (byte)0xFF : (byte)0xFD, (ushort)((more ? 1 : 0) | (res.CurCmd != 0 ? 0x10 : 0)), res.CurCmd, res.Count);
        }
        if (error != null)
        {
            w.Error(error.Number, 16, error.Message);
            w.Done(rpc ? (byte)0xFE : (byte)0xFD, 0x02, 0, 0);
        }
        else if (rpc)
        {
            w.B(0x79); w.I32(session.ReturnStatus ?? 0);
            w.Done(0xFE, 0, 0, 0);
        }
        else if (outs.Count == 0) w.Done(0xFD, 0, 0, 0);
        Send(w);
    }
}

sealed class TdsReader
{
    readonly byte[] d;
    public int Pos;
    public TdsReader(byte[] d, int pos) { this.d = d; Pos = pos; }
    public byte B() => d[Pos++];
    public ushort U16() { var v = BitConverter.ToUInt16(d, Pos); Pos += 2; return v; }
    public int I32() { var v = BitConverter.ToInt32(d, Pos); Pos += 4; return v; }
    public string UStr(int chars) { var s = Encoding.Unicode.GetString(d, Pos, chars * 2); Pos += chars * 2; return s; }
    byte[] Take(int n) { var b = new byte[n]; Array.Copy(d, Pos, b, 0, n); Pos += n; return b; }

    /// <summary>A value sent in chunks (nvarchar(max)).</summary>
    byte[] Plp()
    {
        ulong total = BitConverter.ToUInt64(d, Pos); Pos += 8;
        if (total == ulong.MaxValue) return null;
        var ms = new MemoryStream();
        while (true) { int n = I32(); if (n == 0) break; ms.Write(d, Pos, n); Pos += n; }
        return ms.ToArray();
    }

    /// <summary>One parameter: its TYPE_INFO, then its value, for the types SqlClient sends for the program's values.</summary>
    public object Value()
    {
        byte t = B();
        switch (t)
        {
            case 0x26: case 0x68: case 0x6D:
            {
                B(); int n = B();
                if (n == 0) return DBNull.Value;
                var b = Take(n);
                return t switch
                {
                    0x26 => n switch { 1 => (object)(long)b[0], 2 => (long)BitConverter.ToInt16(b), 4 => (long)BitConverter.ToInt32(b), _ => BitConverter.ToInt64(b) },
                    0x68 => b[0] != 0,
                    _ => n == 4 ? BitConverter.ToSingle(b) : BitConverter.ToDouble(b)
                };
            }
            case 0x6C:
            {
                B(); B(); int scale = B(); int n = B();
                if (n == 0) return DBNull.Value;
                var b = Take(n);
                var mag = new BigInteger(b.Skip(1).Concat(new byte[] { 0 }).ToArray());
                var v = (decimal)mag / (decimal)BigInteger.Pow(10, scale);
                return b[0] == 1 ? v : -v;
            }
            case 0xE7:
            {
                int max = U16(); Pos += 5;
                byte[] b;
                if (max == 0xFFFF) b = Plp();
                else { int n = U16(); b = n == 0xFFFF ? null : Take(n); }
                return b == null ? DBNull.Value : Encoding.Unicode.GetString(b);
            }
            case 0x63: case 0x22:
            {
                I32();
                if (t != 0x22) Pos += 5;
                int n = I32();
                if (n == -1) return DBNull.Value;
                var b = Take(n);
                return t == 0x22 ? b : Encoding.Unicode.GetString(b);
            }
        }
        throw new SqlError($"The parameter type 0x{t:X2} is not supported by this server.");
    }
}

sealed class TokenWriter
{
    readonly MemoryStream ms = new();
    internal static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 };
    public byte[] ToArray() => ms.ToArray();
    public void B(byte b) => ms.WriteByte(b);
    public void Bytes(byte[] b) => ms.Write(b);
    public void U16(ushort v) => ms.Write(BitConverter.GetBytes(v));
    public void I32(int v) => ms.Write(BitConverter.GetBytes(v));
    void BStr(string s) { B((byte)s.Length); Bytes(Encoding.Unicode.GetBytes(s)); }

    public void EnvChange(byte type, string nv, string ov)
    {
        B(0xE3); U16((ushort)(1 + 1 + nv.Length * 2 + 1 + ov.Length * 2)); B(type); BStr(nv); BStr(ov);
    }

    public void Done(byte token, ushort status, byte curcmd, long count)
    {
        B(token); U16(status); U16(curcmd); ms.Write(BitConverter.GetBytes(count));
    }

    public void Error(int number, byte cls, string msg)
    {
        var m = Encoding.Unicode.GetBytes(msg);
        var srv = Encoding.Unicode.GetBytes("standin");
        B(0xAA); U16((ushort)(4 + 1 + 1 + 2 + m.Length + 1 + srv.Length + 1 + 4));
        I32(number); B(1); B(cls); U16((ushort)msg.Length); Bytes(m); B((byte)(srv.Length / 2)); Bytes(srv); B(0); I32(1);
    }

    enum Kind { Int, BigInt, Bit, Float, Decimal, DateTime, NVarChar, NText, Image }

    static Kind Infer(Column c, List<object[]> rows, int i, out byte prec, out byte scale)
    {
        prec = 18; scale = 0;
        var decl = (c.Decl ?? "").ToLowerInvariant();
        var vals = rows.Select(r => r[i]).Where(v => v != null && v is not DBNull).ToList();
        bool longText = vals.Any(v => v is string s && s.Length > 4000);
        if (decl.StartsWith("numeric"))
        {
            var m = System.Text.RegularExpressions.Regex.Match(decl, @"\((\d+)\s*,\s*(\d+)\)");
            if (m.Success) { prec = byte.Parse(m.Groups[1].Value); scale = byte.Parse(m.Groups[2].Value); }
            return Kind.Decimal;
        }
        if (decl == "bit") return Kind.Bit;
        if (decl == "int") return Kind.Int;
        if (decl.Contains("datetime")) return Kind.DateTime;
        if (decl == "image") return Kind.Image;
        if (decl == "ntext") return Kind.NText;
        if (decl.Contains("char")) return longText ? Kind.NText : Kind.NVarChar;
        // expressions and identity columns: by their values
        if (vals.Any(v => v is byte[])) return Kind.Image;
        if (vals.Any(v => v is string)) return longText ? Kind.NText : Kind.NVarChar;
        if (vals.Any(v => v is double)) return Kind.Float;
        if (vals.Count > 0 && vals.All(v => v is long)) return vals.All(v => (long)v >= int.MinValue && (long)v <= int.MaxValue) ? Kind.Int : Kind.BigInt;
        return decl == "integer" ? Kind.Int : Kind.NVarChar;
    }

    public void ResultSet(Result r)
    {
        var kinds = new Kind[r.Columns.Count];
        var precs = new byte[kinds.Length]; var scales = new byte[kinds.Length];
        B(0x81); U16((ushort)kinds.Length);
        for (int i = 0; i < kinds.Length; i++)
        {
            var c = r.Columns[i];
            kinds[i] = Infer(c, r.Rows, i, out precs[i], out scales[i]);
            I32(0);
            U16((ushort)(c.Identity ? 0x0019 : 0x0009));
            switch (kinds[i])
            {
                case Kind.Int: B(0x26); B(4); break;
                case Kind.BigInt: B(0x26); B(8); break;
                case Kind.Bit: B(0x68); B(1); break;
                case Kind.Float: B(0x6D); B(8); break;
                case Kind.Decimal: B(0x6C); B(17); B(precs[i]); B(scales[i]); break;
                case Kind.DateTime: B(0x6F); B(8); break;
                case Kind.NVarChar: B(0xE7); U16(8000); Bytes(Collation); break;
                case Kind.NText: B(0x63); I32(int.MaxValue); Bytes(Collation); B(1); U16(1); Bytes(Encoding.Unicode.GetBytes("t")); break;
                case Kind.Image: B(0x22); I32(int.MaxValue); B(1); U16(1); Bytes(Encoding.Unicode.GetBytes("t")); break;
            }
            BStr(c.Name ?? "");
        }
        foreach (var row in r.Rows)
        {
            B(0xD1);
            for (int i = 0; i < kinds.Length; i++) Value(kinds[i], precs[i], scales[i], row[i]);
        }
    }

    static bool TryDouble(object v, out double d)
    {
        d = 0;
        if (v is long l) { d = l; return true; }
        if (v is double x) { d = x; return true; }
        return v is string s && double.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, out d);
    }

    void Value(Kind k, byte prec, byte scale, object v)
    {
        bool nul = v == null || v is DBNull;
        switch (k)
        {
            case Kind.Int:
            case Kind.BigInt:
            case Kind.Bit:
            {
                if (nul || !TryDouble(v, out var d)) { B(0); return; }
                if (k == Kind.Bit) { B(1); B((byte)(d != 0 ? 1 : 0)); }
                else if (k == Kind.Int) { B(4); I32((int)d); }
                else { B(8); ms.Write(BitConverter.GetBytes((long)d)); }
                return;
            }
            case Kind.Float:
            {
                if (nul || !TryDouble(v, out var d)) { B(0); return; }
                B(8); ms.Write(BitConverter.GetBytes(d)); return;
            }
            case Kind.Decimal:
            {
                decimal m;
                if (nul) { B(0); return; }
                if (v is long l) m = l;
                else if (v is double x) m = (decimal)x;
                else if (!decimal.TryParse(Convert.ToString(v, CultureInfo.InvariantCulture), NumberStyles.Float, CultureInfo.InvariantCulture, out m)) { B(0); return; }
                var scaled = new BigInteger(Math.Round(Math.Abs(m) * (decimal)Math.Pow(10, scale)));
                int n = prec <= 9 ? 4 : prec <= 19 ? 8 : prec <= 28 ? 12 : 16;
                var bytes = scaled.ToByteArray();
                var mag = new byte[n];
                Array.Copy(bytes, mag, Math.Min(n, bytes.Length));
                B((byte)(n + 1)); B((byte)(m >= 0 ? 1 : 0)); Bytes(mag);
                return;
            }
            case Kind.DateTime:
            {
                if (nul || !DateTime.TryParse(Convert.ToString(v, CultureInfo.InvariantCulture), CultureInfo.InvariantCulture, DateTimeStyles.None, out var dt)) { B(0); return; }
                var span = dt - new DateTime(1900, 1, 1);
                int days = (int)Math.Floor(span.TotalDays);
                uint ticks = (uint)Math.Round((span - TimeSpan.FromDays(days)).TotalMilliseconds * 0.3);
                B(8); I32(days); ms.Write(BitConverter.GetBytes(ticks));
                return;
            }
            case Kind.NVarChar:
            {
                if (nul) { U16(0xFFFF); return; }
                var b = Encoding.Unicode.GetBytes(Convert.ToString(v is byte[] bb ? Encoding.UTF8.GetString(bb) : v, CultureInfo.InvariantCulture));
                U16((ushort)b.Length); Bytes(b); return;
            }
            default:
            {
                if (nul) { B(0); return; }
                byte[] b = k == Kind.Image ? (v as byte[] ?? Encoding.UTF8.GetBytes(Convert.ToString(v, CultureInfo.InvariantCulture)))
                                           : Encoding.Unicode.GetBytes(Convert.ToString(v, CultureInfo.InvariantCulture));
                B(16); Bytes(new byte[16]); Bytes(new byte[8]); I32(b.Length); Bytes(b);
                return;
            }
        }
    }
}
