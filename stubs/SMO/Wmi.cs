// Stand-in for SMO's WMI service control (Microsoft.SqlServer.Management.Smo.Wmi), written from the calls
// of 008 slSQL (cSQLServerMgr). A plain stand-in: there is no Windows service here. The computer's one
// SQL Server service is the SQL Server stand-in process listening at the name given ("host", "host,port",
// "host\instance"; "(local)", "." and "localhost" are this machine; port 1433 unless given). The service is
// named MSSQLSERVER (MSSQL$INSTANCE for a named instance) and reported Running when the server answers on
// its port, else Stopped. Start and Stop only change the state reported in this process: they neither
// start nor stop the server process (Stop marks the service Stopped until Start is called).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Net.Sockets;

namespace Microsoft.SqlServer.Management.Smo.Wmi
{
    public enum ServiceState { Stopped = 1, Running = 4 }

    public class ManagedComputer
    {
        public ManagedComputer(string machineName)
        {
            string name = machineName ?? "";
            if (name.StartsWith("tcp:", StringComparison.OrdinalIgnoreCase)) name = name.Substring(4);
            int port = 1433;
            int comma = name.IndexOf(',');
            if (comma >= 0) { int.TryParse(name.Substring(comma + 1).Trim(), out port); name = name.Substring(0, comma); }
            string instance = null;
            int slash = name.IndexOf('\\');
            if (slash >= 0) { instance = name.Substring(slash + 1); name = name.Substring(0, slash); }
            if (name == "" || name == "." || name.Equals("(local)", StringComparison.OrdinalIgnoreCase) || name.Equals("localhost", StringComparison.OrdinalIgnoreCase))
                name = "127.0.0.1";
            Services = new ServiceCollection(new Service(string.IsNullOrEmpty(instance) ? "MSSQLSERVER" : "MSSQL$" + instance.ToUpperInvariant(), name, port));
        }

        public ServiceCollection Services { get; }
    }

    public sealed class ServiceCollection : IEnumerable<Service>
    {
        private readonly List<Service> items;
        internal ServiceCollection(params Service[] services) { items = services.ToList(); }
        public int Count => items.Count;
        public Service this[int index] => items[index];
        public Service this[string name] => items.FirstOrDefault(s => s.Name.Equals(name, StringComparison.OrdinalIgnoreCase));
        public IEnumerator<Service> GetEnumerator() => items.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => items.GetEnumerator();
    }

    public class Service
    {
        /// <summary>Endpoints ("host:port") stopped by Stop in this process.</summary>
        private static readonly HashSet<string> stopped = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
        private readonly string host;
        private readonly int port;
        private string Endpoint => host + ":" + port;

        internal Service(string name, string host, int port)
        {
            Name = name; this.host = host; this.port = port;
            Refresh();
        }

        public string Name { get; }
        public ServiceState ServiceState { get; private set; }

        /// <summary>Reads the state again: Stopped after Stop, else Running when the port answers within a second.</summary>
        public void Refresh()
        {
            lock (stopped) if (stopped.Contains(Endpoint)) { ServiceState = ServiceState.Stopped; return; }
            ServiceState = Answers() ? ServiceState.Running : ServiceState.Stopped;
        }

        private bool Answers()
        {
            try
            {
                using (var c = new TcpClient())
                {
                    var ar = c.BeginConnect(host, port, null, null);
                    bool ok = ar.AsyncWaitHandle.WaitOne(1000) && c.Connected;
                    if (ok) c.EndConnect(ar);
                    return ok;
                }
            }
            catch (Exception) { return false; }
        }

        public void Start() { lock (stopped) stopped.Remove(Endpoint); }
        public void Stop() { lock (stopped) stopped.Add(Endpoint); }
    }
}
