// Stand-in for SQL Server Management Objects (SMO), written from the calls of 008 slSQL (cSQLServerMgr):
// only the types and members that part uses. Each object does its work through T-SQL sent on its server's
// ServerConnection (System.Data.SqlClient): lists come from the catalog views (sys.databases,
// sys.server_principals, sys.database_principals, sys.tables, sys.schemas, sys.database_files,
// msdb.dbo.backupset), changes are CREATE/DROP/ALTER statements and sp_addrolemember/sp_addsrvrolemember.
// Collections are read from the server each time they are asked for. The file groups of a database are
// only those given before Create. DDL cannot take parameters, so names and passwords are quoted into it.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Globalization;
using System.Linq;
using System.Text;
using Microsoft.SqlServer.Management.Common;

namespace Microsoft.SqlServer.Management.Smo
{
    public class SmoException : Exception
    {
        public SmoException(string message) : base(message) { }
        public SmoException(string message, Exception innerException) : base(message, innerException) { }
    }

    public enum FileGrowthType { KB }
    public enum PageVerify { Checksum }
    public enum RecoveryModel { Full = 1, Simple = 3 }
    public enum UserType { SqlUser }
    public enum LoginType { WindowsUser, WindowsGroup, SqlLogin }
    public enum BackupActionType { Database, Log }
    public enum BackupTruncateLogType { Truncate }
    public enum RestoreActionType { Database }
    public enum DeviceType { File }
    public enum ShrinkMethod { Default }

    /// <summary>A named object of a server or database.</summary>
    public abstract class NamedSmoObject
    {
        protected NamedSmoObject(string name) { Name = name; }
        public string Name { get; protected set; }
        protected abstract string TypeName { get; }
        /// <summary>The start of SMO's error text, e.g. "Create failed for Database 'x'."</summary>
        internal string Failed(string operation) => $"{operation} failed for {TypeName} '{Name}'.";
    }

    /// <summary>A collection read from the server; names compare without case, as with the server's default collation.</summary>
    public sealed class SmoCollection<T> : IEnumerable<T> where T : NamedSmoObject
    {
        private readonly List<T> items;
        internal SmoCollection(IEnumerable<T> items) { this.items = items.ToList(); }
        public int Count => items.Count;
        public T this[int index] => items[index];
        public T this[string name] => items.FirstOrDefault(x => string.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase));
        public bool Contains(string name) => this[name] != null;
        public IEnumerator<T> GetEnumerator() => items.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => items.GetEnumerator();
    }

    public class Server
    {
        public Server(ServerConnection serverConnection)
        {
            ConnectionContext = serverConnection;
            Information = new Information(this);
        }

        public ServerConnection ConnectionContext { get; }
        public Information Information { get; }
        public string Name => ConnectionContext.ServerInstance;

        internal List<object[]> Read(string database, string sql, params (string, object)[] parameters) =>
            ConnectionContext.Run("Failed to retrieve data for this request.", database, sql, 30, parameters);

        /// <summary>
        /// Each read queries sys.databases again and builds new Database objects, unlike SMO, whose
        /// Databases collection is loaded once and kept until Refresh, so a database created or
        /// dropped in between shows up here at once.
        /// </summary>
        public SmoCollection<Database> Databases =>
            new SmoCollection<Database>(Read(null, "SELECT name FROM sys.databases ORDER BY database_id").Select(r => new Database(this, (string)r[0], true)));

        public SmoCollection<Login> Logins =>
            new SmoCollection<Login>(Read(null, "SELECT name, type_desc, is_disabled FROM sys.server_principals WHERE type IN ('S', 'U', 'G')")
                .Select(r => new Login(this, (string)r[0])
                {
                    LoginType = (string)r[1] == "WINDOWS_LOGIN" ? LoginType.WindowsUser : (string)r[1] == "WINDOWS_GROUP" ? LoginType.WindowsGroup : LoginType.SqlLogin,
                    IsDisabled = Convert.ToBoolean(r[2])
                }));

        public ServerRoleCollection Roles => new ServerRoleCollection(this);
    }

    public class Information
    {
        private readonly Server server;
        internal Information(Server server) { this.server = server; }

        private string Property(string name) =>
            Convert.ToString(server.Read(null, "SELECT SERVERPROPERTY(@p)", ("@p", name)).FirstOrDefault()?[0], CultureInfo.InvariantCulture);

        public string Product => "Microsoft SQL Server";
        public string ProductLevel => Property("ProductLevel");
        public string Edition => Property("Edition");
        public string VersionString => Property("ProductVersion");

        /// <summary>The folder of master's data file.</summary>
        public string MasterDBPath
        {
            get
            {
                string file = Convert.ToString(server.Read(null, "SELECT physical_name FROM sys.master_files WHERE database_id = DB_ID(@d) AND file_id = 1", ("@d", "master")).FirstOrDefault()?[0]);
                int cut = Math.Max(file.LastIndexOf('\\'), file.LastIndexOf('/'));
                return cut < 0 ? "" : file.Substring(0, cut);
            }
        }
    }

    /// <summary>Fixed server roles: a role is named, and the server checks it when a member is added.</summary>
    public sealed class ServerRoleCollection
    {
        private readonly Server server;
        internal ServerRoleCollection(Server server) { this.server = server; }
        /// <summary>
        /// Any name gives a role object in this stub, even one the server lacks, unlike SMO, whose
        /// collection gives null for an unknown role; a wrong name only fails when AddMember runs
        /// on the server.
        /// </summary>
        public ServerRole this[string name] => new ServerRole(server, name);
    }

    public class ServerRole : NamedSmoObject
    {
        private readonly Server server;
        internal ServerRole(Server server, string name) : base(name) { this.server = server; }
        protected override string TypeName => "ServerRole";

        public void AddMember(string loginName) =>
            server.ConnectionContext.Run(Failed("Add member"), null, "EXEC sp_addsrvrolemember @loginame = @l, @rolename = @r", 30, ("@l", loginName), ("@r", Name));
    }

    public class Database : NamedSmoObject
    {
        private readonly bool onServer;
        private List<LogFile> logFiles;

        public Database(Server server, string name) : this(server, name, false) { }
        internal Database(Server server, string name, bool onServer) : base(name)
        {
            Parent = server;
            this.onServer = onServer;
            DatabaseOptions = new DatabaseOptions(this);
        }
        protected override string TypeName => "Database";

        public Server Parent { get; }
        public bool IsSystemObject => new[] { "master", "model", "msdb", "tempdb" }.Contains(Name, StringComparer.OrdinalIgnoreCase);
        /// <summary>
        /// Only groups added before Create are held here, and a database read from the server gets
        /// an empty list, unlike SMO, whose FileGroups lists the database's file groups from the
        /// server.
        /// </summary>
        public List<FileGroup> FileGroups { get; } = new List<FileGroup>();
        public DatabaseOptions DatabaseOptions { get; }

        /// <summary>Those added before Create, or for a database read from the server, its log files there.</summary>
        public List<LogFile> LogFiles
        {
            get
            {
                if (logFiles == null)
                    logFiles = !onServer ? new List<LogFile>() :
                        Read("SELECT name, physical_name, size FROM sys.database_files WHERE type = 1")
                            .Select(r => new LogFile(this, (string)r[0], (string)r[1]) { Size = Convert.ToDouble(r[2]) * 8 }).ToList();
                return logFiles;
            }
        }

        internal List<object[]> Read(string sql, params (string, object)[] parameters) => Parent.Read(Name, sql, parameters);
        internal void Run(string what, string sql) => Parent.ConnectionContext.Run(what, Name, sql);

        /// <summary>
        /// Only the name is read, with no schema, and the name indexer matches a table of any
        /// schema, unlike SMO, whose Tables[name] looks in the default schema.
        /// </summary>
        public SmoCollection<Table> Tables => new SmoCollection<Table>(Read("SELECT name FROM sys.tables").Select(r => new Table((string)r[0])));
        /// <summary>
        /// sys.database_principals also holds database roles, so they come back here as users too,
        /// unlike SMO, whose Users collection holds users only.
        /// </summary>
        public SmoCollection<User> Users => new SmoCollection<User>(Read("SELECT name FROM sys.database_principals").Select(r => new User(this, (string)r[0])));
        public SmoCollection<Schema> Schemas => new SmoCollection<Schema>(Read("SELECT name FROM sys.schemas").Select(r => new Schema(this, (string)r[0])));

        /// <summary>CREATE DATABASE with the file groups, data files and log files given.</summary>
        public void Create()
        {
            var sql = new StringBuilder("CREATE DATABASE ").Append(ServerConnection.Id(Name));
            var groups = FileGroups.Where(g => g.Files.Count > 0).OrderBy(g => g.Name.Equals("PRIMARY", StringComparison.OrdinalIgnoreCase) ? 0 : 1).ToList();
            if (groups.Count > 0)
                sql.Append(" ON ").Append(string.Join(", ", groups.Select(g =>
                    (g.Name.Equals("PRIMARY", StringComparison.OrdinalIgnoreCase) ? "PRIMARY " : "FILEGROUP " + ServerConnection.Id(g.Name) + " ") +
                    string.Join(", ", g.Files.OrderBy(f => f.IsPrimaryFile ? 0 : 1).Select(f => f.Script())))));
            if (LogFiles.Count > 0)
                sql.Append(" LOG ON ").Append(string.Join(", ", LogFiles.Select(f => f.Script())));
            Parent.ConnectionContext.Run(Failed("Create"), null, sql.ToString());
        }

        public void Drop() => Parent.ConnectionContext.Run(Failed("Drop"), null, "DROP DATABASE " + ServerConnection.Id(Name));

        private DateTime LastBackup(string type)
        {
            object v = Parent.Read("msdb", "SELECT MAX(backup_finish_date) FROM msdb.dbo.backupset WHERE database_name = @n AND type = @t", ("@n", Name), ("@t", type)).FirstOrDefault()?[0];
            if (v == null || v is DBNull) return DateTime.MinValue;
            return v is DateTime d ? d : DateTime.Parse(Convert.ToString(v), CultureInfo.InvariantCulture);
        }
        public DateTime LastBackupDate => LastBackup("D");
        public DateTime LastLogBackupDate => LastBackup("L");

        /// <summary>Data and log files, in MB.</summary>
        public double Size => Convert.ToDouble(Read("SELECT SUM(size) FROM sys.database_files").FirstOrDefault()?[0] ?? 0) * 8 / 1024;
        /// <summary>Pages used by data, in KB.</summary>
        public double DataSpaceUsage => Convert.ToDouble(Read("SELECT SUM(used_pages) FROM sys.allocation_units").FirstOrDefault()?[0] ?? 0) * 8;
    }

    /// <summary>Options changed since the last Alter, sent as ALTER DATABASE … SET.</summary>
    public class DatabaseOptions
    {
        private readonly Database db;
        private readonly Dictionary<string, string> changes = new Dictionary<string, string>();
        internal DatabaseOptions(Database db) { this.db = db; }

        private void Set(string option, bool on) => changes[option] = option + (on ? " ON" : " OFF");
        /// <summary>
        /// These options can only be set in this stub and each change waits in the dictionary for
        /// Alter, unlike SMO, whose DatabaseOptions properties can also be read to give the
        /// database's current settings.
        /// </summary>
        public bool AutoClose { set => Set("AUTO_CLOSE", value); }
        public bool AutoCreateStatistics { set => Set("AUTO_CREATE_STATISTICS", value); }
        public bool AutoUpdateStatistics { set => Set("AUTO_UPDATE_STATISTICS", value); }
        public bool AutoUpdateStatisticsAsync { set => Set("AUTO_UPDATE_STATISTICS_ASYNC", value); }
        public bool AutoShrink { set => Set("AUTO_SHRINK", value); }
        public bool CloseCursorsOnCommitEnabled { set => Set("CURSOR_CLOSE_ON_COMMIT", value); }
        public bool LocalCursorsDefault { set => changes["CURSOR_DEFAULT"] = "CURSOR_DEFAULT " + (value ? "LOCAL" : "GLOBAL"); }
        public bool BrokerEnabled { set => changes["BROKER"] = value ? "ENABLE_BROKER" : "DISABLE_BROKER"; }
        /// <summary>
        /// The value given is ignored and CHECKSUM is always sent, unlike SMO, which sends the
        /// setting chosen; this enum has no other member.
        /// </summary>
        public PageVerify PageVerify { set => changes["PAGE_VERIFY"] = "PAGE_VERIFY CHECKSUM"; }
        public RecoveryModel RecoveryModel { set => changes["RECOVERY"] = "RECOVERY " + (value == RecoveryModel.Simple ? "SIMPLE" : "FULL"); }

        public void Alter()
        {
            if (changes.Count == 0) return;
            string target = "ALTER DATABASE " + ServerConnection.Id(db.Name) + " SET ";
            db.Parent.ConnectionContext.Run(db.Failed("Alter"), null, string.Join(";\n", changes.Values.Select(c => target + c)));
            changes.Clear();
        }
    }

    public class FileGroup : NamedSmoObject
    {
        /// <summary>
        /// The database argument is ignored, so the group has no Parent in this stub, unlike SMO,
        /// where a file group keeps its database as Parent.
        /// </summary>
        public FileGroup(Database database, string name) : base(name) { }
        protected override string TypeName => "FileGroup";
        public List<DataFile> Files { get; } = new List<DataFile>();
    }

    /// <summary>A data or log file as CREATE DATABASE names it.</summary>
    public abstract class DatabaseFile : NamedSmoObject
    {
        protected DatabaseFile(string name, string fileName) : base(name) { FileName = fileName; }
        public string FileName { get; }
        public FileGrowthType GrowthType { get; set; }
        public double Growth { get; set; }
        internal string Script() =>
            $"(NAME = {ServerConnection.Str(Name)}, FILENAME = {ServerConnection.Str(FileName)}" +
            (Growth > 0 ? $", FILEGROWTH = {Growth.ToString(CultureInfo.InvariantCulture)}KB" : "") + ")";
    }

    public class DataFile : DatabaseFile
    {
        /// <summary>
        /// The fileGroup argument is ignored: a file lands in a group only through that group's
        /// Files list, unlike SMO, where the file keeps its group as Parent.
        /// </summary>
        public DataFile(FileGroup fileGroup, string name, string fileName) : base(name, fileName) { }
        protected override string TypeName => "DataFile";
        public bool IsPrimaryFile { get; set; }
    }

    public class LogFile : DatabaseFile
    {
        private readonly Database db;
        public LogFile(Database database, string name, string fileName) : base(name, fileName) { db = database; }
        protected override string TypeName => "LogFile";
        /// <summary>In KB.</summary>
        public double Size { get; internal set; }
        /// <summary>newSize in MB.</summary>
        public void Shrink(int newSize, ShrinkMethod shrinkType) => db.Run(Failed("Shrink"), $"DBCC SHRINKFILE ({ServerConnection.Str(Name)}, {newSize})");
    }

    public class Table : NamedSmoObject
    {
        internal Table(string name) : base(name) { }
        protected override string TypeName => "Table";
    }

    public class Schema : NamedSmoObject
    {
        private readonly Database db;
        internal Schema(Database database, string name) : base(name) { db = database; }
        protected override string TypeName => "Schema";
        public void Drop() => db.Run(Failed("Drop"), "DROP SCHEMA " + ServerConnection.Id(Name));
    }

    public class User : NamedSmoObject
    {
        private readonly Database db;
        public User(Database database, string name) : base(name) { db = database; }
        protected override string TypeName => "User";

        public UserType UserType { get; set; }
        public string Login { get; set; }

        public void Create() =>
            db.Parent.ConnectionContext.Run(Failed("Create"), db.Name, "CREATE USER " + ServerConnection.Id(Name) +
                (string.IsNullOrEmpty(Login) ? " WITHOUT LOGIN" : " FOR LOGIN " + ServerConnection.Id(Login)));

        /// <summary>Sent at once, as SMO does; Alter has nothing left to send for the callers' changes.</summary>
        public void AddToRole(string role) =>
            db.Parent.ConnectionContext.Run(Failed("Add to role"), db.Name, "EXEC sp_addrolemember @rolename = @r, @membername = @m", 30, ("@r", role), ("@m", Name));

        /// <summary>
        /// Empty in this stub, so a Login or UserType set on an existing user never reaches the
        /// server, unlike SMO, whose Alter sends the properties changed since the last read.
        /// </summary>
        public void Alter() { }

        public void Drop() => db.Parent.ConnectionContext.Run(Failed("Drop"), db.Name, "DROP USER " + ServerConnection.Id(Name));

        public void Rename(string newName)
        {
            db.Parent.ConnectionContext.Run(Failed("Rename"), db.Name, $"ALTER USER {ServerConnection.Id(Name)} WITH NAME = {ServerConnection.Id(newName)}");
            Name = newName;
        }
    }

    public class Login : NamedSmoObject
    {
        private readonly Server server;
        public Login(Server server, string name) : base(name) { this.server = server; }
        protected override string TypeName => "Login";

        public LoginType LoginType { get; set; }
        public string DefaultDatabase { get; set; }
        public string Language { get; set; }
        public bool PasswordPolicyEnforced { get; set; } = true;
        public bool IsDisabled { get; internal set; }

        private void Run(string operation, string sql) => server.ConnectionContext.Run(Failed(operation), null, sql);

        public void Create(string password)
        {
            var with = new List<string>();
            if (LoginType == LoginType.SqlLogin) with.Add("PASSWORD = " + ServerConnection.Str(password));
            if (!string.IsNullOrEmpty(DefaultDatabase)) with.Add("DEFAULT_DATABASE = " + ServerConnection.Id(DefaultDatabase));
            if (!string.IsNullOrEmpty(Language)) with.Add("DEFAULT_LANGUAGE = " + ServerConnection.Id(Language));
            if (LoginType == LoginType.SqlLogin) with.Add("CHECK_POLICY = " + (PasswordPolicyEnforced ? "ON" : "OFF"));
            Run("Create", "CREATE LOGIN " + ServerConnection.Id(Name) + (LoginType == LoginType.SqlLogin ? "" : " FROM WINDOWS") +
                (with.Count > 0 ? " WITH " + string.Join(", ", with) : ""));
        }

        public void Drop() => Run("Drop", "DROP LOGIN " + ServerConnection.Id(Name));

        public void Rename(string newName)
        {
            Run("Rename", $"ALTER LOGIN {ServerConnection.Id(Name)} WITH NAME = {ServerConnection.Id(newName)}");
            Name = newName;
        }

        public void ChangePassword(string newPassword) =>
            Run("Change password", $"ALTER LOGIN {ServerConnection.Id(Name)} WITH PASSWORD = {ServerConnection.Str(newPassword)}");

        public void Disable() { Run("Disable", $"ALTER LOGIN {ServerConnection.Id(Name)} DISABLE"); IsDisabled = true; }
        public void Enable() { Run("Enable", $"ALTER LOGIN {ServerConnection.Id(Name)} ENABLE"); IsDisabled = false; }
    }

    // ------------------------------------------------------------------ backup and restore

    public class PercentCompleteEventArgs : EventArgs
    {
        internal PercentCompleteEventArgs(int percent, string message) { Percent = percent; Message = message; }
        public int Percent { get; }
        public string Message { get; }
    }
    public delegate void PercentCompleteEventHandler(object sender, PercentCompleteEventArgs e);

    public class BackupDeviceItem
    {
        public BackupDeviceItem(string name, DeviceType deviceType) { Name = name; DeviceType = deviceType; }
        public string Name { get; }
        public DeviceType DeviceType { get; }
    }

    public class BackupDeviceList : List<BackupDeviceItem>
    {
        public void AddDevice(string name, DeviceType deviceType) => Add(new BackupDeviceItem(name, deviceType));
    }

    /// <summary>
    /// What Backup and Restore share: the database, the devices (files), and PercentComplete, raised for
    /// each "n percent processed." message (3211) that the server sends every PercentCompleteNotification percent.
    /// </summary>
    public abstract class BackupRestoreBase
    {
        public string Database { get; set; }
        public BackupDeviceList Devices { get; } = new BackupDeviceList();
        public int PercentCompleteNotification { get; set; } = 10;
        public event PercentCompleteEventHandler PercentComplete;

        /// <summary>"DISK = @d0, DISK = @d1…" with the device parameters.</summary>
        internal string DeviceList(List<(string, object)> parameters, string operation, Server server)
        {
            if (Devices.Count == 0) throw new SmoException($"{operation} failed for Server '{server.Name}'. No backup device was given.");
            return string.Join(", ", Devices.Select((d, i) => { parameters.Add(("@d" + i, d.Name)); return "DISK = @d" + i; }));
        }

        internal void Execute(Server server, string operation, string sql, List<(string, object)> parameters)
        {
            SqlInfoMessageEventHandler progress = (s, e) =>
            {
                foreach (SqlError m in e.Errors)
                    if (m.Number == 3211 && int.TryParse(new string(m.Message.TrimStart().TakeWhile(char.IsDigit).ToArray()), out int p))
                        PercentComplete?.Invoke(this, new PercentCompleteEventArgs(p, m.Message));
            };
            server.ConnectionContext.InfoMessage += progress;
            try { server.ConnectionContext.Run($"{operation} failed for Server '{server.Name}'.", null, sql, 0, parameters.ToArray()); }
            finally { server.ConnectionContext.InfoMessage -= progress; }
        }
    }

    public class Backup : BackupRestoreBase
    {
        public BackupActionType Action { get; set; }
        /// <summary>Only Truncate, the plain log backup, is asked for.</summary>
        public BackupTruncateLogType LogTruncation { get; set; }
        public bool Initialize { get; set; }

        public void SqlBackup(Server srv)
        {
            var p = new List<(string, object)>();
            string sql = (Action == BackupActionType.Log ? "BACKUP LOG " : "BACKUP DATABASE ") + ServerConnection.Id(Database) + " TO " + DeviceList(p, "Backup", srv) +
                         " WITH " + (Initialize ? "INIT" : "NOINIT") + ", STATS = " + PercentCompleteNotification;
            Execute(srv, "Backup", sql, p);
        }
    }

    public class Restore : BackupRestoreBase
    {
        public RestoreActionType Action { get; set; }
        public bool ReplaceDatabase { get; set; }

        public void SqlRestore(Server srv)
        {
            var p = new List<(string, object)>();
            string sql = "RESTORE DATABASE " + ServerConnection.Id(Database) + " FROM " + DeviceList(p, "Restore", srv) +
                         " WITH " + (ReplaceDatabase ? "REPLACE, " : "") + "STATS = " + PercentCompleteNotification;
            Execute(srv, "Restore", sql, p);
        }
    }
}
