// A stand-in for Microsoft SQL Server for this program's tests and runs.
// Tds.cs: the TDS protocol as Mono's managed System.Data.SqlClient speaks it (PRELOGIN without
// encryption, LOGIN7, SQL batch, RPC, transaction-manager requests, attention) and the token stream
// written back (LOGINACK, ENVCHANGE, COLMETADATA, ROW, DONE*, RETURNVALUE, RETURNSTATUS, ERROR, INFO).
using System.Net.Sockets;
using System.Text;

namespace SqlServerStandIn;

/// <summary>A column or parameter type as TDS describes it.</summary>
public sealed class TdsType
{
    public byte Code;          // TDS type byte
    public int Size;           // max length (bytes) for variable types, size for INTN/FLTN/...
    public byte Precision, Scale;
    public bool Plp;           // (max) types sent as partially length-prefixed
    public bool Fixed;         // fixed-length wire form (no length byte)
    public byte[] Collation;   // for character types
    public string SqlName = "";

    public bool IsUnicode => Code == 0xE7 || Code == 0xEF || Code == 0x63;
    public bool IsChar => Code == 0xA7 || Code == 0xAF || Code == 0x23 || Code == 0x27 || Code == 0x2F || IsUnicode;
}

public sealed class RpcParam
{
    public string Name = "";
    public bool Output;
    public TdsType Type;
    public object Value;       // .NET value: long, double, decimal, string, byte[], DateTime, Guid, bool, null
}

public sealed class TdsWriter
{
    readonly MemoryStream ms = new();
    public static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 };
    public static readonly Encoding Ansi;
    static TdsWriter()
    {
        Encoding.RegisterProvider(CodePagesEncodingProvider.Instance);
        Ansi = Encoding.GetEncoding(1252);
    }

    public int Length => (int)ms.Length;
    public byte[] ToArray() => ms.ToArray();
    public void Clear() => ms.SetLength(0);

    public void U8(int v) => ms.WriteByte((byte)v);
    public void U16(int v) { U8(v & 0xFF); U8((v >> 8) & 0xFF); }
    public void U16BE(int v) { U8((v >> 8) & 0xFF); U8(v & 0xFF); }
    public void I32(int v) => ms.Write(BitConverter.GetBytes(v));
    public void U32(uint v) => ms.Write(BitConverter.GetBytes(v));
    public void I64(long v) => ms.Write(BitConverter.GetBytes(v));
    public void Bytes(byte[] b) => ms.Write(b);
    public void BVarchar(string s) { s ??= ""; if (s.Length > 255) s = s[..255]; U8(s.Length); Bytes(Encoding.Unicode.GetBytes(s)); }
    public void UsVarchar(string s) { s ??= ""; if (s.Length > 32000) s = s[..32000]; U16(s.Length); Bytes(Encoding.Unicode.GetBytes(s)); }

    public void EnvChange(int type, string newValue, string oldValue)
    {
        var nb = Encoding.Unicode.GetBytes(newValue ?? ""); var ob = Encoding.Unicode.GetBytes(oldValue ?? "");
        U8(0xE3); U16(1 + 1 + nb.Length + 1 + ob.Length); U8(type);
        U8(nb.Length / 2); Bytes(nb); U8(ob.Length / 2); Bytes(ob);
    }
    public void EnvChangeBytes(int type, byte[] newValue, byte[] oldValue)
    {
        newValue ??= Array.Empty<byte>(); oldValue ??= Array.Empty<byte>();
        U8(0xE3); U16(1 + 1 + newValue.Length + 1 + oldValue.Length); U8(type);
        U8(newValue.Length); Bytes(newValue); U8(oldValue.Length); Bytes(oldValue);
    }

    public void Message(bool error, int number, int state, int cls, string text, string proc, int line)
    {
        var t = new TdsWriter();
        t.I32(number); t.U8(state); t.U8(cls); t.UsVarchar(text); t.BVarchar(Program.ServerName); t.BVarchar(proc ?? ""); t.I32(line);
        U8(error ? 0xAA : 0xAB); U16(t.Length); Bytes(t.ToArray());
    }

    public void Done(int token, int status, int curCmd, long count)
    {
        U8(token); U16(status); U16(curCmd); I64(count);
    }

    public void LoginAck()
    {
        var t = new TdsWriter();
        t.U8(1); t.U8(0x73); t.U8(0x0B); t.U8(0x00); t.U8(0x03);
        t.BVarchar("Microsoft SQL Server"); t.U8(10); t.U8(50); t.U8(1600 >> 8); t.U8(1600 & 0xFF);
        U8(0xAD); U16(t.Length); Bytes(t.ToArray());
    }

    public void TypeInfo(TdsType t)
    {
        U8(t.Code);
        switch (t.Code)
        {
            case 0x26: case 0x68: case 0x6D: case 0x6E: case 0x6F: case 0x24: U8(t.Size); break;
            // Decimal and numeric always declare a 17-byte maximum length here, while SQL Server
            // sizes it from the precision (5, 9, 13 or 17 bytes). Value also always writes 17
            // bytes, so the declared and written lengths agree.
            case 0x6A: case 0x6C: U8(17); U8(t.Precision); U8(t.Scale); break;
            case 0x28: break;
            case 0x29: case 0x2A: case 0x2B: U8(t.Scale); break;
            case 0xA7: case 0xAF: case 0xE7: case 0xEF:
                U16(t.Plp ? 0xFFFF : t.Size); Bytes(t.Collation ?? Collation); break;
            case 0xA5: case 0xAD: U16(t.Plp ? 0xFFFF : t.Size); break;
            case 0x23: case 0x63: I32(t.Size); Bytes(t.Collation ?? Collation); break;
            case 0x22: I32(t.Size); break;
            default: break;
        }
    }

    public void ColMetadata(IList<(string name, TdsType type)> cols, bool[] identity = null)
    {
        U8(0x81); U16(cols.Count);
        int i = 0;
        foreach (var (name, type) in cols)
        {
            bool ident = identity != null && identity[i++];
            // Identity columns carry only the identity flag. Every other column is flagged
            // nullable whatever its table declares, where SQL Server reports each column's own
            // nullability.
            I32(0); U16(ident ? 0x0010 : (0x0001 | 0x0008)); TypeInfo(type);
            BVarchar(name);
        }
    }

    /// <summary>Writes a value as the type's wire form (ROW token data or RETURNVALUE value).</summary>
    public void Value(TdsType t, object v)
    {
        if (v is DBNull) v = null;
        switch (t.Code)
        {
            case 0x26:
                if (v == null) { U8(0); break; }
                { long l = Conv.ToLong(v); U8(t.Size); if (t.Size == 1) U8((byte)l); else if (t.Size == 2) U16((int)l); else if (t.Size == 4) I32((int)l); else I64(l); }
                break;
            case 0x68:
                if (v == null) { U8(0); break; }
                U8(1); U8(Conv.ToBool(v) ? 1 : 0); break;
            case 0x6D:
                if (v == null) { U8(0); break; }
                if (t.Size == 4) { U8(4); Bytes(BitConverter.GetBytes((float)Conv.ToDouble(v))); }
                else { U8(8); Bytes(BitConverter.GetBytes(Conv.ToDouble(v))); }
                break;
            case 0x6E:
                if (v == null) { U8(0); break; }
                {
                    long m = (long)Math.Round(Conv.ToDecimal(v) * 10000m);
                    if (t.Size == 4) { U8(4); I32((int)m); } else { U8(8); I32((int)(m >> 32)); I32((int)(m & 0xFFFFFFFF)); }
                }
                break;
            case 0x6A: case 0x6C:
                if (v == null) { U8(0); break; }
                {
                    decimal d = Conv.ToDecimal(v);
                    decimal r = Math.Round(d, Math.Min((int)t.Scale, 28), MidpointRounding.AwayFromZero);
                    System.Numerics.BigInteger bi = new System.Numerics.BigInteger(Math.Abs(r));
                    decimal frac = Math.Abs(r) - decimal.Truncate(Math.Abs(r));
                    for (int i = 0; i < t.Scale; i++) { frac *= 10; bi = bi * 10 + (int)decimal.Truncate(frac); frac -= decimal.Truncate(frac); }
                    U8(17); U8(r < 0 ? 0 : 1);
                    var b = bi.ToByteArray(); var buf = new byte[16]; Array.Copy(b, buf, Math.Min(16, b.Length));
                    Bytes(buf);
                }
                break;
            case 0x6F:
                if (v == null) { U8(0); break; }
                {
                    DateTime dt = Conv.ToDateTime(v);
                    int days = (int)(dt.Date - new DateTime(1900, 1, 1)).TotalDays;
                    if (t.Size == 4)
                    {
                        U8(4); U16(days); U16((int)dt.TimeOfDay.TotalMinutes);
                    }
                    else
                    {
                        U8(8); I32(days); U32((uint)Math.Round(dt.TimeOfDay.TotalMilliseconds * 0.3));
                    }
                }
                break;
            case 0x28:
                if (v == null) { U8(0); break; }
                { int days = (int)(Conv.ToDateTime(v).Date - DateTime.MinValue).TotalDays; U8(3); U8(days & 0xFF); U8((days >> 8) & 0xFF); U8((days >> 16) & 0xFF); }
                break;
            case 0x2A:
                if (v == null) { U8(0); break; }
                {
                    DateTime dt = Conv.ToDateTime(v);
                    long ticks = dt.TimeOfDay.Ticks; for (int i = 7; i > t.Scale; i--) ticks /= 10;
                    int tlen = t.Scale <= 2 ? 3 : t.Scale <= 4 ? 4 : 5;
                    int days = (int)(dt.Date - DateTime.MinValue).TotalDays;
                    U8(tlen + 3); for (int i = 0; i < tlen; i++) U8((int)((ticks >> (8 * i)) & 0xFF));
                    U8(days & 0xFF); U8((days >> 8) & 0xFF); U8((days >> 16) & 0xFF);
                }
                break;
            case 0x24:
                if (v == null) { U8(0); break; }
                U8(16); Bytes(Conv.ToGuid(v).ToByteArray()); break;
            case 0xA7: case 0xAF: case 0xE7: case 0xEF: case 0xA5: case 0xAD:
                {
                    byte[] data = null;
                    if (v != null)
                    {
                        if (t.Code == 0xA5 || t.Code == 0xAD) data = Conv.ToBytes(v);
                        else
                        {
                            string s = Conv.ToStr(v);
                            if ((t.Code == 0xAF || t.Code == 0xEF) && !t.Plp) { int n = t.IsUnicode ? t.Size / 2 : t.Size; if (s.Length < n) s = s.PadRight(n); }
                            data = t.IsUnicode ? Encoding.Unicode.GetBytes(s) : Ansi.GetBytes(s);
                        }
                        if (t.Code == 0xAD && !t.Plp && data.Length < t.Size) { var p = new byte[t.Size]; Array.Copy(data, p, data.Length); data = p; }
                    }
                    if (t.Plp)
                    {
                        if (data == null) { I64(-1); break; }
                        I64(data.Length);
                        if (data.Length > 0) { I32(data.Length); Bytes(data); }
                        I32(0);
                    }
                    else
                    {
                        if (data == null) { U16(0xFFFF); break; }
                        if (data.Length > t.Size) data = data[..t.Size];
                        U16(data.Length); Bytes(data);
                    }
                }
                break;
            case 0x23: case 0x63: case 0x22:
                {
                    if (v == null) { U8(0); break; }
                    byte[] data = t.Code == 0x22 ? Conv.ToBytes(v) : t.Code == 0x63 ? Encoding.Unicode.GetBytes(Conv.ToStr(v)) : Ansi.GetBytes(Conv.ToStr(v));
                    // text, ntext and image values go out with an all-zero text pointer and
                    // timestamp, where SQL Server sends real ones.
                    U8(16); Bytes(new byte[16]); Bytes(new byte[8]); I32(data.Length); Bytes(data);
                }
                break;
            default:
                throw new InvalidOperationException("type " + t.Code);
        }
    }
}

public sealed class TdsReader
{
    readonly byte[] b; public int Pos;
    public TdsReader(byte[] data, int pos = 0) { b = data; Pos = pos; }
    public bool Eof => Pos >= b.Length;
    public byte U8() => b[Pos++];
    public int U16() { int v = b[Pos] | (b[Pos + 1] << 8); Pos += 2; return v; }
    public int I32() { int v = BitConverter.ToInt32(b, Pos); Pos += 4; return v; }
    public long I64() { long v = BitConverter.ToInt64(b, Pos); Pos += 8; return v; }
    public byte[] Take(int n) { var r = new byte[n]; Array.Copy(b, Pos, r, 0, n); Pos += n; return r; }
    public string BVarchar() { int n = U8(); return Encoding.Unicode.GetString(Take(n * 2)); }
    public string UsVarchar() { int n = U16(); return Encoding.Unicode.GetString(Take(n * 2)); }

    public void SkipAllHeaders()
    {
        if (b.Length - Pos < 4) return;
        int total = BitConverter.ToInt32(b, Pos);
        if (total >= 4 && total <= b.Length - Pos) Pos += total;
    }

    public TdsType ReadTypeInfo()
    {
        var t = new TdsType { Code = U8() };
        switch (t.Code)
        {
            case 0x30: t.Code = 0x26; t.Size = 1; t.SqlName = "tinyint"; t.Fixed = true; break;
            case 0x34: t.Code = 0x26; t.Size = 2; t.SqlName = "smallint"; t.Fixed = true; break;
            case 0x38: t.Code = 0x26; t.Size = 4; t.SqlName = "int"; t.Fixed = true; break;
            case 0x7F: t.Code = 0x26; t.Size = 8; t.SqlName = "bigint"; t.Fixed = true; break;
            case 0x32: t.Code = 0x68; t.Size = 1; t.SqlName = "bit"; t.Fixed = true; break;
            case 0x3E: t.Code = 0x6D; t.Size = 8; t.SqlName = "float"; t.Fixed = true; break;
            case 0x3B: t.Code = 0x6D; t.Size = 4; t.SqlName = "real"; t.Fixed = true; break;
            case 0x3D: t.Code = 0x6F; t.Size = 8; t.SqlName = "datetime"; t.Fixed = true; break;
            case 0x3A: t.Code = 0x6F; t.Size = 4; t.SqlName = "smalldatetime"; t.Fixed = true; break;
            case 0x3C: t.Code = 0x6E; t.Size = 8; t.SqlName = "money"; t.Fixed = true; break;
            case 0x7A: t.Code = 0x6E; t.Size = 4; t.SqlName = "smallmoney"; t.Fixed = true; break;
            case 0x26: t.Size = U8(); t.SqlName = t.Size switch { 1 => "tinyint", 2 => "smallint", 8 => "bigint", _ => "int" }; break;
            case 0x68: t.Size = U8(); t.SqlName = "bit"; break;
            case 0x6D: t.Size = U8(); t.SqlName = t.Size == 4 ? "real" : "float"; break;
            case 0x6E: t.Size = U8(); t.SqlName = "money"; break;
            case 0x6F: t.Size = U8(); t.SqlName = t.Size == 4 ? "smalldatetime" : "datetime"; break;
            case 0x24: t.Size = U8(); t.SqlName = "uniqueidentifier"; break;
            case 0x6A: case 0x6C: t.Size = U8(); t.Precision = U8(); t.Scale = U8(); t.SqlName = "decimal"; break;
            case 0x37: case 0x3F: t.Size = U8(); t.Precision = U8(); t.Scale = U8(); t.SqlName = "decimal"; t.Code = 0x6C; break;
            case 0x28: t.SqlName = "date"; break;
            case 0x29: t.Scale = U8(); t.SqlName = "time"; break;
            case 0x2A: t.Scale = U8(); t.SqlName = "datetime2"; break;
            case 0x2B: t.Scale = U8(); t.SqlName = "datetimeoffset"; break;
            case 0xA7: case 0xAF: case 0xE7: case 0xEF:
                t.Size = U16(); t.Plp = t.Size == 0xFFFF; t.Collation = Take(5);
                t.SqlName = t.Code switch { 0xA7 => "varchar", 0xAF => "char", 0xE7 => "nvarchar", _ => "nchar" }; break;
            case 0xA5: case 0xAD: t.Size = U16(); t.Plp = t.Size == 0xFFFF; t.SqlName = "varbinary"; break;
            case 0x23: case 0x63: t.Size = I32(); t.Collation = Take(5); t.SqlName = t.Code == 0x23 ? "text" : "ntext"; break;
            case 0x22: t.Size = I32(); t.SqlName = "image"; break;
            case 0xF1: { int schemaPresent = U8(); if (schemaPresent != 0) { BVarchar(); BVarchar(); UsVarchar(); } t.Plp = true; t.SqlName = "xml"; break; }
            default: throw new NotSupportedException("TDS type 0x" + t.Code.ToString("X2"));
        }
        return t;
    }

    public object ReadValue(TdsType t)
    {
        if (t.Fixed)
        {
            switch (t.Code)
            {
                case 0x26: return t.Size switch { 1 => (long)U8(), 2 => (long)(short)U16(), 4 => (long)I32(), _ => I64() };
                case 0x68: return U8() != 0;
                case 0x6D: return t.Size == 4 ? (double)BitConverter.ToSingle(Take(4)) : BitConverter.ToDouble(Take(8));
                case 0x6F: return DateTimeValue(t.Size);
                case 0x6E: return MoneyValue(t.Size);
            }
        }
        switch (t.Code)
        {
            case 0x26: { int n = U8(); if (n == 0) return null; return n switch { 1 => (long)U8(), 2 => (long)(short)U16(), 4 => (long)I32(), _ => I64() }; }
            case 0x68: { int n = U8(); if (n == 0) return null; return U8() != 0; }
            case 0x6D: { int n = U8(); if (n == 0) return null; return n == 4 ? (double)BitConverter.ToSingle(Take(4)) : BitConverter.ToDouble(Take(8)); }
            case 0x6E: { int n = U8(); if (n == 0) return null; return MoneyValue(n); }
            case 0x6F: { int n = U8(); if (n == 0) return null; return DateTimeValue(n); }
            case 0x24: { int n = U8(); if (n == 0) return null; return new Guid(Take(16)); }
            case 0x6A: case 0x6C:
                {
                    int n = U8(); if (n == 0) return null;
                    int sign = U8(); var mag = Take(n - 1);
                    var bi = new System.Numerics.BigInteger(mag.Concat(new byte[] { 0 }).ToArray());
                    decimal d = (decimal)bi; for (int i = 0; i < t.Scale; i++) d /= 10;
                    return sign == 0 ? -d : d;
                }
            case 0x28: { int n = U8(); if (n == 0) return null; var x = Take(3); return DateTime.MinValue.AddDays(x[0] | (x[1] << 8) | (x[2] << 16)); }
            case 0x29: case 0x2A: case 0x2B:
                {
                    int n = U8(); if (n == 0) return null;
                    int tlen = t.Scale <= 2 ? 3 : t.Scale <= 4 ? 4 : 5;
                    var x = Take(n);
                    long ticks = 0; for (int i = tlen - 1; i >= 0; i--) ticks = (ticks << 8) | x[i];
                    for (int i = t.Scale; i < 7; i++) ticks *= 10;
                    if (t.Code == 0x29) return new DateTime(1900, 1, 1).AddTicks(ticks);
                    int days = x[tlen] | (x[tlen + 1] << 8) | (x[tlen + 2] << 16);
                    var dt = DateTime.MinValue.AddDays(days).AddTicks(ticks);
                    if (t.Code == 0x2B) { short off = BitConverter.ToInt16(x, tlen + 3); dt = dt.AddMinutes(off); }
                    return dt;
                }
            case 0xA7: case 0xAF: case 0xE7: case 0xEF: case 0xA5: case 0xAD: case 0xF1:
                {
                    byte[] data;
                    if (t.Plp)
                    {
                        long total = I64(); if (total == -1) return null;
                        using var acc = new MemoryStream();
                        while (true) { int len = I32(); if (len == 0) break; acc.Write(Take(len)); }
                        data = acc.ToArray();
                    }
                    else { int n = U16(); if (n == 0xFFFF) return null; data = Take(n); }
                    if (t.Code == 0xA5 || t.Code == 0xAD) return data;
                    return t.IsUnicode || t.Code == 0xF1 ? Encoding.Unicode.GetString(data) : TdsWriter.Ansi.GetString(data);
                }
            case 0x23: case 0x63: case 0x22:
                {
                    int n = I32(); if (n == -1) return null;
                    var data = Take(n);
                    if (t.Code == 0x22) return data;
                    return t.Code == 0x63 ? Encoding.Unicode.GetString(data) : TdsWriter.Ansi.GetString(data);
                }
        }
        throw new NotSupportedException("TDS type 0x" + t.Code.ToString("X2"));
    }

    decimal MoneyValue(int n)
    {
        if (n == 4) return I32() / 10000m;
        long hi = (uint)I32(); long lo = (uint)I32(); return ((hi << 32) | lo) / 10000m;
    }
    DateTime DateTimeValue(int n)
    {
        if (n == 4) { int d = U16(); int m = U16(); return new DateTime(1900, 1, 1).AddDays(d).AddMinutes(m); }
        int days = I32(); uint ticks = (uint)I32();
        return new DateTime(1900, 1, 1).AddDays(days).AddMilliseconds(Math.Round(ticks / 0.3));
    }
}

/// <summary>One client connection: reads TDS messages, hands requests to the engine, writes tokens back.</summary>
public sealed class TdsConnection
{
    readonly TcpClient client; readonly NetworkStream ns;
    int packetSize = 4096; byte packetId;
    readonly Session session;
    public TdsConnection(TcpClient c) { client = c; ns = c.GetStream(); session = new Session(); }

    public void Run()
    {
        try
        {
            while (true)
            {
                var (type, status, data) = ReadMessage();
                if (data == null) break;
                var w = new TdsWriter();
                try
                {
                    session.Enter();   // the database's connection, for the whole request (Engine.cs header)
                    if ((status & 0x08) != 0 || (status & 0x10) != 0) session.ResetConnection();
                    switch (type)
                    {
                        case 0x12: PreLogin(w); break;
                        case 0x10: Login(data, w); break;
                        case 0x01:
                            {
                                var r = new TdsReader(data); r.SkipAllHeaders();
                                string sql = Encoding.Unicode.GetString(data, r.Pos, data.Length - r.Pos);
                                session.ExecuteBatch(sql, w);
                                break;
                            }
                        case 0x03:
                            {
                                // Mono's SqlClient puts the options of a schema-only command (SET FMTONLY
                                // ON, NO_BROWSETABLE ON) in front of its statement and never sends their
                                // reset when the reader closes: they hold for that one call.
                                bool fmtOnly = session.FmtOnly, browseInfo = session.BrowseInfo;
                                Rpc(data, w);
                                session.FmtOnly = fmtOnly; session.BrowseInfo = browseInfo;
                                break;
                            }
                        case 0x0E: TransactionManager(data, w); break;
                        // Requests on a connection run one at a time on this thread, so an
                        // attention is read only after the request it was meant to cancel has
                        // finished and sent its reply. It is then just acknowledged with a DONE
                        // carrying status 0x20, without stopping anything as SQL Server would.
                        case 0x06: w.Done(0xFD, 0x20, 0, 0); break;
                        default:
                            w.Message(true, 4002, 1, 16, "Unsupported TDS packet type " + type, "", 0); w.Done(0xFD, 0x02, 0, 0); break;
                    }
                }
                catch (Exception ex)
                {
                    Log.Write("request failed: " + ex);
                    // Any failure inside a request, whatever its cause, reaches the client as
                    // error 50000, class 16, with the exception's message, instead of the specific
                    // error number SQL Server would raise.
                    w.Message(true, 50000, 1, 16, ex.Message, "", 1);
                    w.Done(0xFD, 0x02, 0, 0);
                }
                finally { session.Exit(); }
                if (w.Length > 0) WriteMessage(0x04, w.ToArray());
            }
        }
        catch (IOException) { }
        catch (SocketException) { }
        catch (Exception ex) { Log.Write("connection error: " + ex); }
        finally { session.Dispose(); client.Close(); }
    }

    (int type, int status, byte[] data) ReadMessage()
    {
        using var acc = new MemoryStream();
        int type = 0, firstStatus = -1;
        var hdr = new byte[8];
        while (true)
        {
            if (!ReadExactly(hdr, 8)) return (0, 0, null);
            type = hdr[0]; int status = hdr[1]; int len = (hdr[2] << 8) | hdr[3];
            if (firstStatus < 0) firstStatus = status;
            var body = new byte[len - 8];
            if (!ReadExactly(body, body.Length)) return (0, 0, null);
            acc.Write(body);
            if ((status & 0x01) != 0) break;
        }
        return (type, firstStatus, acc.ToArray());
    }

    bool ReadExactly(byte[] buf, int n)
    {
        int off = 0;
        while (off < n) { int r = ns.Read(buf, off, n - off); if (r <= 0) return false; off += r; }
        return true;
    }

    void WriteMessage(int type, byte[] payload)
    {
        int max = packetSize - 8; int off = 0;
        using var outMs = new MemoryStream();
        do
        {
            int n = Math.Min(max, payload.Length - off);
            bool last = off + n >= payload.Length;
            outMs.WriteByte((byte)type); outMs.WriteByte((byte)(last ? 1 : 0));
            outMs.WriteByte((byte)((n + 8) >> 8)); outMs.WriteByte((byte)((n + 8) & 0xFF));
            outMs.WriteByte(0); outMs.WriteByte((byte)session.Spid); outMs.WriteByte(++packetId); outMs.WriteByte(0);
            outMs.Write(payload, off, n);
            off += n;
        } while (off < payload.Length);
        var all = outMs.ToArray();
        ns.Write(all, 0, all.Length);
    }

    void PreLogin(TdsWriter w)
    {
        // VERSION, ENCRYPTION (not supported), INSTOPT, THREADID, MARS, terminator
        int hdrLen = 5 * 5 + 1; int off = hdrLen;
        w.U8(0); w.U16BE(off); w.U16BE(6); off += 6;
        w.U8(1); w.U16BE(off); w.U16BE(1); off += 1;
        w.U8(2); w.U16BE(off); w.U16BE(1); off += 1;
        w.U8(3); w.U16BE(off); w.U16BE(0);
        w.U8(4); w.U16BE(off); w.U16BE(1); off += 1;
        w.U8(0xFF);
        w.U8(10); w.U8(50); w.U16BE(1600); w.U16(0);
        w.U8(2);   // ENCRYPT_NOT_SUP
        w.U8(0);
        w.U8(0);
    }

    void Login(byte[] d, TdsWriter w)
    {
        var r = new TdsReader(d);
        int requestedPacket = BitConverter.ToInt32(d, 8);
        string Field(int at) { int o = BitConverter.ToUInt16(d, at); int n = BitConverter.ToUInt16(d, at + 2); return n == 0 ? "" : Encoding.Unicode.GetString(d, o, n * 2); }
        // The password field is never read, so any user name and password log in as long as the
        // database exists. SQL Server would check them and fail the login with error 18456.
        string user = Field(40), app = Field(48), database = Field(68);
        session.User = user.Length > 0 ? user : "sa"; session.AppName = app;
        if (string.IsNullOrEmpty(database)) database = "master";
        if (!Databases.Exists(database))
        {
            w.Message(true, 4060, 1, 11, $"Cannot open database \"{database}\" requested by the login. The login failed.", "", 1);
            w.Message(true, 18456, 1, 14, $"Login failed for user '{user}'.", "", 1);
            w.Done(0xFD, 0x02, 0, 0);
            return;
        }
        session.Use(database);
        session.LoginDatabase = session.Database;
        w.EnvChange(1, session.Database, "master");
        w.Message(false, 5701, 2, 0, $"Changed database context to '{session.Database}'.", "", 1);
        w.EnvChangeBytes(7, TdsWriter.Collation, null);
        w.EnvChange(2, "us_english", "");
        w.Message(false, 5703, 1, 0, "Changed language setting to us_english.", "", 1);
        w.LoginAck();
        if (requestedPacket >= 512 && requestedPacket <= 32767) packetSize = requestedPacket;
        w.EnvChange(4, packetSize.ToString(), "4096");
        w.Done(0xFD, 0, 0, 0);
    }

    void Rpc(byte[] d, TdsWriter w)
    {
        var r = new TdsReader(d); r.SkipAllHeaders();
        while (!r.Eof)
        {
            string name; int nameLen = r.U16();
            if (nameLen == 0xFFFF)
            {
                int id = r.U16();
                name = id switch { 10 => "sp_executesql", 11 => "sp_prepare", 12 => "sp_execute", 13 => "sp_prepexec", 15 => "sp_unprepare", 1 => "sp_cursor", 2 => "sp_cursoropen", _ => "sp_procid_" + id };
            }
            else name = Encoding.Unicode.GetString(r.Take(nameLen * 2));
            r.U16(); // option flags
            var ps = new List<RpcParam>();
            while (!r.Eof)
            {
                byte peek = d[r.Pos];
                if (peek == 0x80 || peek == 0xFF || peek == 0xFE) { r.Pos++; break; }
                var p = new RpcParam { Name = r.BVarchar() };
                int flags = r.U8(); p.Output = (flags & 1) != 0;
                p.Type = r.ReadTypeInfo(); p.Value = r.ReadValue(p.Type);
                ps.Add(p);
            }
            session.ExecuteRpc(name, ps, w);
        }
    }

    void TransactionManager(byte[] d, TdsWriter w)
    {
        var r = new TdsReader(d); r.SkipAllHeaders();
        int req = r.U16();
        // the client writes the transaction name length as a byte count
        string Name() { if (r.Eof) return ""; int n = r.U8(); return Encoding.Unicode.GetString(r.Take(Math.Min(n, d.Length - r.Pos))); }
        switch (req)
        {
            case 5: session.TmBegin(w); break;
            case 7: { string name = Name(); int flags = r.Eof ? 0 : r.U8(); session.TmCommit(w); if ((flags & 1) != 0) session.TmBegin(w); break; }
            case 8: { string name = Name(); int flags = r.Eof ? 0 : r.U8(); session.TmRollback(w, name); if ((flags & 1) != 0) session.TmBegin(w); break; }
            case 9: { string name = Name(); session.TmSave(name); break; }
            // Request types other than begin (5), commit (7), rollback (8) and save (9), such as
            // the distributed-transaction requests, do nothing here but still get a plain DONE,
            // where SQL Server would carry them out.
            default: break;
        }
        w.Done(0xFD, 0, 0, 0);
    }
}
