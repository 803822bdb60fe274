// Stand-in for SQL Server Management Objects (SMO), written from the calls of 008 slSQL (cSQLServerMgr).
// ServerConnection: the connection settings and one System.Data.SqlClient connection through which every
// SMO object of this stand-in sends its T-SQL. The connection opens on first use when Connect was not called.
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using Microsoft.SqlServer.Management.Smo;

namespace Microsoft.SqlServer.Management.Common
{
    public class ServerConnection
    {
        private SqlConnection connection;
        private readonly object gate = new object();

        public string ServerInstance { get; set; } = "(local)";
        public bool LoginSecure { get; set; } = true;
        public string Login { get; set; } = "";
        public string Password { get; set; } = "";
        public string DatabaseName { get; set; } = "";

        public void Connect()
        {
            lock (gate)
            {
                if (connection != null && connection.State == ConnectionState.Open) return;
                var b = new SqlConnectionStringBuilder { DataSource = ServerInstance, IntegratedSecurity = LoginSecure, ApplicationName = "SMO stand-in" };
                if (!LoginSecure) { b.UserID = Login; b.Password = Password; }
                if (!string.IsNullOrEmpty(DatabaseName)) b.InitialCatalog = DatabaseName;
                connection = new SqlConnection(b.ConnectionString);
                connection.InfoMessage += (s, e) => InfoMessage?.Invoke(this, e);
                connection.Open();
            }
        }

        public void Disconnect()
        {
            lock (gate)
            {
                connection?.Close();
                connection = null;
            }
        }

        /// <summary>Messages of the server (backup and restore progress among them).</summary>
        internal event SqlInfoMessageEventHandler InfoMessage;

        /// <summary>
        /// Runs a batch in the context of database (master when null); rows come back as arrays. A server
        /// error becomes SMO's exception, its message starting with what (e.g. "Create failed for Database 'x'.").
        /// </summary>
        internal List<object[]> Run(string what, string database, string sql, int timeout = 30, params (string name, object value)[] parameters)
        {
            try { return Query(database, sql, timeout, parameters); }
            catch (Exception ex) when (ex is SqlException || ex is InvalidOperationException)
            {
                throw new SmoException(what + " " + ex.Message, ex);
            }
        }

        private List<object[]> Query(string database, string sql, int timeout, (string name, object value)[] parameters)
        {
            lock (gate)
            {
                Connect();
                connection.ChangeDatabase(string.IsNullOrEmpty(database) ? "master" : database);
                using (var cmd = connection.CreateCommand())
                {
                    cmd.CommandText = sql;
                    cmd.CommandTimeout = timeout;
                    foreach (var (name, value) in parameters) cmd.Parameters.AddWithValue(name, value ?? DBNull.Value);
                    var rows = new List<object[]>();
                    using (var r = cmd.ExecuteReader())
                    {
                        do
                        {
                            while (r.Read()) { var row = new object[r.FieldCount]; r.GetValues(row); rows.Add(row); }
                        } while (r.NextResult());
                    }
                    return rows;
                }
            }
        }

        internal static string Id(string name) => "[" + (name ?? "").Replace("]", "]]") + "]";
        internal static string Str(string text) => "N'" + (text ?? "").Replace("'", "''") + "'";
    }
}
