// A stand-in for Microsoft SQL Server for this program's tests and runs.
// ScriptRunner.cs: runs a .sql file against a running stand-in (as sqlcmd would): the file is split
// on GO lines and each batch is sent as a TDS SQL batch; messages go to stdout, errors to stderr,
// and the exit code is 1 when a batch raised an error.
using System.Net.Sockets;
using System.Text;
using System.Text.RegularExpressions;

namespace SqlServerStandIn;

public static class ScriptRunner
{
    public static int Run(string[] args)
    {
        string server = "127.0.0.1,1433", database = "master", user = "sa", password = "", file = null;
        for (int i = 0; i < args.Length; i++)
        {
            switch (args[i])
            {
                case "--server": case "-S": server = args[++i]; break;
                case "--database": case "-d": database = args[++i]; break;
                case "--user": case "-U": user = args[++i]; break;
                case "--password": case "-P": password = args[++i]; break;
                case "--input": case "-i": file = args[++i]; break;
                // Unlike sqlcmd, -E (trusted connection) and -b (stop on error) change nothing
                // here. The login always sends the user and password switches, which default to sa
                // and an empty password, and every batch is still sent after one fails.
                case "-E": case "-b": case "-I": case "-x": break;
                default: if (!args[i].StartsWith("-")) file = args[i]; break;
            }
        }
        if (file == null) { Console.Error.WriteLine("usage: SqlServer run-script --server host,port --database name [--user u --password p] file.sql"); return 2; }
        string host = "127.0.0.1"; int port = 1433;
        var sv = server.Replace("tcp:", "");
        var parts = sv.Split(',', ':');
        if (parts.Length > 1 && int.TryParse(parts[1].Trim(), out var p)) port = p;
        // An instance name after a backslash is dropped rather than looked up through SQL Browser
        // as sqlcmd does, so host\INSTANCE reaches port 1433 unless a port follows a comma or
        // colon.
        host = parts[0].Split('\\')[0].Trim();
        if (host == "." || host.Equals("(local)", StringComparison.OrdinalIgnoreCase) || host.Equals("localhost", StringComparison.OrdinalIgnoreCase) || host.Length == 0) host = "127.0.0.1";
        var bytes = File.ReadAllBytes(file.Replace('\\', '/'));
        string text;
        try { text = new UTF8Encoding(false, true).GetString(bytes); if (text.Length > 0 && text[0] == '\uFEFF') text = text[1..]; }
        catch (DecoderFallbackException) { text = TdsWriter.Ansi.GetString(bytes); }
        if (bytes.Length >= 2 && bytes[0] == 0xFF && bytes[1] == 0xFE) text = Encoding.Unicode.GetString(bytes, 2, bytes.Length - 2);
        var batches = new List<string>();
        var sb = new StringBuilder();
        foreach (var line in text.Split('\n'))
        {
            var m = Regex.Match(line, @"^\s*GO\s*(\d+)?\s*;?\s*$", RegexOptions.IgnoreCase);
            if (m.Success)
            {
                int n = m.Groups[1].Success ? int.Parse(m.Groups[1].Value) : 1;
                for (int k = 0; k < n; k++) batches.Add(sb.ToString());
                sb.Clear();
            }
            else sb.Append(line).Append('\n');
        }
        if (sb.ToString().Trim().Length > 0) batches.Add(sb.ToString());

        using var client = new Client(host, port);
        if (!client.Login(user, password, database)) return 1;
        bool failed = false;
        foreach (var b in batches)
        {
            if (b.Trim().Length == 0) continue;
            if (!client.Batch(b)) failed = true;
        }
        // The exit code is 1 whenever any batch raised an error, whether or not -b was given,
        // while sqlcmd sets an error exit code for that only with -b.
        return failed ? 1 : 0;
    }

    sealed class Client : IDisposable
    {
        readonly TcpClient tcp; readonly NetworkStream ns;
        public Client(string host, int port) { tcp = new TcpClient(host, port) { NoDelay = true }; ns = tcp.GetStream(); }
        public void Dispose() => tcp.Dispose();

        void Send(int type, byte[] payload)
        {
            int off = 0; byte id = 1;
            do
            {
                int n = Math.Min(4088, payload.Length - off); bool last = off + n >= payload.Length;
                var hdr = new byte[] { (byte)type, (byte)(last ? 1 : 0), (byte)((n + 8) >> 8), (byte)((n + 8) & 0xFF), 0, 0, id++, 0 };
                ns.Write(hdr); ns.Write(payload, off, n); off += n;
            } while (off < payload.Length);
        }

        byte[] Receive()
        {
            using var acc = new MemoryStream(); var hdr = new byte[8];
            while (true)
            {
                Fill(hdr); int len = (hdr[2] << 8) | hdr[3]; var body = new byte[len - 8]; Fill(body); acc.Write(body);
                if ((hdr[1] & 1) != 0) return acc.ToArray();
            }
        }
        void Fill(byte[] b) { int o = 0; while (o < b.Length) { int r = ns.Read(b, o, b.Length - o); if (r <= 0) throw new IOException("connection closed"); o += r; } }

        public bool Login(string user, string password, string database)
        {
            var pre = new TdsWriter();
            pre.U8(0); pre.U16BE(11); pre.U16BE(6); pre.U8(1); pre.U16BE(17); pre.U16BE(1); pre.U8(0xFF);
            pre.U8(0); pre.U8(0); pre.U16(0); pre.U16(0); pre.U8(2);
            Send(0x12, pre.ToArray()); Receive();
            string[] fields = { Environment.MachineName, user, password, "SqlServer run-script", "127.0.0.1", "", "stand-in", "", database };
            var data = new MemoryStream(); var offs = new List<(int, int)>();
            int baseOff = 94;
            foreach (var fl in fields)
            {
                var b = Encoding.Unicode.GetBytes(fl ?? "");
                offs.Add(((int)(baseOff + data.Length), (fl ?? "").Length)); data.Write(b);
            }
            var w = new TdsWriter();
            w.I32(baseOff + (int)data.Length); w.U8(0x04); w.U8(0x00); w.U8(0x00); w.U8(0x74); w.I32(4096); w.I32(7); w.I32(Environment.ProcessId); w.I32(0);
            w.U8(0xE0); w.U8(0x03); w.U8(0); w.U8(0); w.I32(0); w.I32(0x0409);
            foreach (var (o, l) in offs) { w.U16(o); w.U16(l); }
            w.Bytes(new byte[6]);
            for (int i = 0; i < 3; i++) { w.U16(baseOff + (int)data.Length); w.U16(0); }
            w.I32(0);
            w.Bytes(data.ToArray());
            Send(0x10, w.ToArray());
            return Read(Receive());
        }

        public bool Batch(string sql)
        {
            var w = new TdsWriter();
            w.I32(22); w.I32(18); w.U16(2); w.Bytes(new byte[8]); w.I32(1);
            w.Bytes(Encoding.Unicode.GetBytes(sql));
            Send(0x01, w.ToArray());
            return Read(Receive());
        }

        /// <summary>Reads a response: prints messages and result rows, and says whether it held no error.</summary>
        static bool Read(byte[] d)
        {
            var r = new TdsReader(d); bool ok = true;
            List<TdsType> cols = null;
            while (!r.Eof)
            {
                int token = r.U8();
                switch (token)
                {
                    case 0xAA: case 0xAB:
                        {
                            int len = r.U16(); int end = r.Pos + len;
                            int number = r.I32(); int state = r.U8(); int cls = r.U8(); string msg = r.UsVarchar();
                            r.Pos = end;
                            if (token == 0xAA) { ok = false; Console.Error.WriteLine($"Msg {number}, Level {cls}, State {state}\n{msg}"); }
                            else if (number != 5701 && number != 5703) Console.WriteLine(msg);
                            break;
                        }
                    case 0xE3: case 0xAD: { int len = r.U16(); r.Pos += len; break; }
                    case 0xFD: case 0xFE: case 0xFF: r.Pos += 12; break;
                    case 0x79: r.Pos += 4; break;
                    case 0x81:
                        {
                            int n = r.U16(); cols = new List<TdsType>(); var names = new List<string>();
                            for (int i = 0; i < n; i++) { r.I32(); r.U16(); cols.Add(r.ReadTypeInfo()); names.Add(r.BVarchar()); }
                            // Only a tab-separated line of names is printed, with no dashed
                            // underline. DONE tokens are skipped, so no "rows affected" counts
                            // appear as they do in sqlcmd output.
                            Console.WriteLine(string.Join("\t", names));
                            break;
                        }
                    case 0xD1:
                        Console.WriteLine(string.Join("\t", cols.Select(c => Conv.ToStr(r.ReadValue(c)) ?? "NULL")));
                        break;
                    case 0xAC:
                        { r.U16(); r.BVarchar(); r.U8(); r.I32(); r.U16(); var t = r.ReadTypeInfo(); r.ReadValue(t); break; }
                    default: throw new InvalidDataException("unexpected token 0x" + token.ToString("X2"));
                }
            }
            return ok;
        }
    }
}
