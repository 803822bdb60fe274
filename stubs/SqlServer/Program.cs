// A stand-in for Microsoft SQL Server for this program's tests and runs.
// Program.cs: the command line. Without a verb it serves TDS on 127.0.0.1 (port 1433 unless --port),
// keeping one SQLite file per database in the folder given by --data. The verb run-script runs a
// .sql file against a running stand-in, splitting it on GO lines.
//   dotnet SqlServer.dll [--port 1433] [--data ./sqldata] [--browser]   (--browser also answers UDP 1434 for host\INSTANCE names)
//   dotnet SqlServer.dll run-script --server 127.0.0.1,1433 --database Detail [--user sa --password x] file.sql
//   (sqlcmd-style switches are accepted too: -S server -d database -U user -P password -i file -E -b)
using System.Net;
using System.Net.Sockets;

namespace SqlServerStandIn;

public static class Program
{
    public static string ServerName = "LOCALHOST";
    public static string DataDir = "sqldata";

    public static int Main(string[] args)
    {
        if (args.Length > 0 && (args[0] == "run-script" || args[0] == "runscript"))
            return ScriptRunner.Run(args.Skip(1).ToArray());

        int port = 1433;
        bool browser = false;
        for (int i = 0; i < args.Length; i++)
        {
            switch (args[i])
            {
                case "--port": port = int.Parse(args[++i]); break;
                case "--data": DataDir = args[++i]; break;
                case "--verbose": Log.Verbose = true; break;
                case "--browser": browser = true; break;
            }
        }
        DataDir = Path.GetFullPath(DataDir);
        Directory.CreateDirectory(DataDir);
        Databases.Init(DataDir);
        var listener = new TcpListener(IPAddress.Loopback, port);
        listener.Start();
        Console.WriteLine($"SQL Server stand-in listening on 127.0.0.1:{port}, data in {DataDir}");
        if (browser) new Thread(() => Browser(port)) { IsBackground = true }.Start();
        while (true)
        {
            var c = listener.AcceptTcpClient();
            c.NoDelay = true;
            var conn = new TdsConnection(c);
            new Thread(conn.Run) { IsBackground = true }.Start();
        }
    }

    /// <summary>With --browser: answers SQL Browser requests (UDP 1434) so that "host\\INSTANCE" names reach this port.</summary>
    static void Browser(int port)
    {
        try
        {
            using var udp = new UdpClient(new IPEndPoint(IPAddress.Loopback, 1434));
            while (true)
            {
                IPEndPoint from = null;
                var req = udp.Receive(ref from);
                if (req.Length == 0 || (req[0] != 0x02 && req[0] != 0x03 && req[0] != 0x04)) continue;
                string inst = req[0] == 0x04 ? System.Text.Encoding.ASCII.GetString(req, 1, req.Length - 1).TrimEnd('\0') : "MSSQLSERVER";
                var text = $"ServerName;{ServerName};InstanceName;{inst};IsClustered;No;Version;10.50.1600.1;tcp;{port};;";
                var body = System.Text.Encoding.ASCII.GetBytes(text);
                var resp = new byte[3 + body.Length]; resp[0] = 0x05; resp[1] = (byte)(body.Length & 0xFF); resp[2] = (byte)(body.Length >> 8);
                Array.Copy(body, 0, resp, 3, body.Length);
                udp.Send(resp, resp.Length, from);
            }
        }
        catch (Exception ex) { Log.Write("SQL Browser answer (UDP 1434) not available: " + ex.Message); }
    }
}

public static class Log
{
    public static bool Verbose = Environment.GetEnvironmentVariable("SQLSTANDIN_VERBOSE") == "1";
    static readonly object gate = new();
    public static void Write(string s) { lock (gate) Console.Error.WriteLine(DateTime.Now.ToString("HH:mm:ss.fff ") + s); }
    public static void Debug(string s) { if (Verbose) Write(s); }
}
