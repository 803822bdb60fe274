// A stand-in for Microsoft SQL Server for this program's tests and runs.
// Engine.cs: one client session. It interprets T-SQL (batches, stored procedures, functions,
// variables, IF/WHILE, transactions, errors) and runs its queries on SQLite, writing the TDS
// tokens of each result.
//
// Sessions and transactions. All the sessions using one database share that database's single SQLite
// connection (SharedDb below). A session holds the connection's gate for the whole of each request
// (a batch, an RPC, a transaction-manager request), so requests on one database run one after the
// other, and none ever waits on SQLite's file locks: a session writes while another one's transaction
// is open, as SQL Server lets writes to other rows through.
//   - BEGIN TRAN of a session (outermost): opens the SQLite transaction if none is open, then sets
//     the savepoint "tran<spid>". Statements of sessions without a transaction run inside it too.
//   - COMMIT of a session: only ends its part; the SQLite transaction is committed when the last
//     session's transaction on the database ends (commit or rollback), so work that another session
//     committed meanwhile is written with it. Until then every session of the database sees it.
//   - ROLLBACK of a session: ROLLBACK TO its savepoint when no other session wrote (rows or schema,
//     #temp tables included) since. Otherwise (that would undo their work too) the session's own row
//     changes are undone one by one, newest first, from its undo list: while a session has a
//     transaction open, TEMP triggers on the database's tables (__undo_i/u/d_<table>, set up at
//     BEGIN TRAN, again after schema changes) hand each row it inserts, updates or deletes to
//     tsql_undo_log. Its DDL is then not undone.
//   - SAVE TRAN names are kept per session ("s<spid>_name").
//   - #temp tables live in the connection's temp schema; between requests a session's ones are
//     renamed "<name>~s<spid>" and get their names back at its next request.
//   - Logins live in master (__logins), reached through master's connection; database users in the
//     database (__users).
// A RESTORE or DROP DATABASE retires the file's connection: the sessions on it reopen the database
// at their next request, the other connections detach it. A BACKUP while a transaction is open copies
// the database through its connection (Interpreter.cs BackupShared), else from the file.
using System.Collections.Concurrent;
using System.Text;
using System.Text.RegularExpressions;
using Microsoft.Data.Sqlite;
using Microsoft.SqlServer.TransactSql.ScriptDom;

namespace SqlServerStandIn;

public sealed class Variable { public SqlType Type; public object Value; }

public sealed class Cursor { public string Sql; public Translator Tr; public List<object[]> Rows; public int Pos; public TSqlFragment Query; }

/// <summary>The variables and temporary objects of a batch, procedure or function run.</summary>
public sealed class Frame
{
    public readonly Session Session;
    public readonly Dictionary<string, Variable> Vars = new(StringComparer.OrdinalIgnoreCase);
    public readonly Dictionary<string, string> TableVars = new(StringComparer.OrdinalIgnoreCase);
    public readonly List<string> TempTables = new();
    public int Depth;
    public object ScopeIdentity;
    public object ReturnValue;
    public string ProcName = "";
    public SqlError Caught;
    public Frame(Session s, int depth) { Session = s; Depth = depth; }

    public SqlType VarType(string name)
    {
        name = name.ToLowerInvariant();
        if (Vars.TryGetValue(name, out var v)) return v.Type;
        return name switch
        {
            "@@version" or "@@servername" or "@@error_message" or "@@error_procedure" or "@@user_name" or "@@db_name" or "@@app_name" or "@@language" => SqlType.Make("nvarchar"),
            "@@identity" or "@@scope_identity" => new SqlType { Name = "decimal", Kind = TypeKind.Decimal, Precision = 38, Scale = 0 },
            _ when name.StartsWith("@@") => SqlType.Make("int"),
            _ => null
        };
    }

    public string TableVariable(string name)
    {
        if (TableVars.TryGetValue(name, out var t)) return t;
        throw new SqlError(1087, $"Must declare the table variable \"{name}\".");
    }

    public object Get(string name)
    {
        name = name.ToLowerInvariant();
        if (Vars.TryGetValue(name, out var v)) return v.Value;
        var s = Session;
        switch (name)
        {
            case "@@rowcount": return (long)s.RowCount;
            case "@@error": return (long)s.LastError;
            case "@@identity": return s.Identity;
            case "@@scope_identity": return ScopeIdentity;
            case "@@trancount": return (long)s.TranCount;
            case "@@fetch_status": return (long)s.FetchStatus;
            // A fixed text is returned, unlike SQL Server, whose @@VERSION describes the running
            // build and platform.
            case "@@version": return "Microsoft SQL Server 2008 R2 (RTM) - 10.50.1600.1 (stand-in on SQLite)";
            case "@@servername": return Program.ServerName;
            case "@@spid": return (long)s.Spid;
            case "@@error_message": return Caught?.Message;
            case "@@error_number": return Caught == null ? null : (object)(long)Caught.Number;
            case "@@error_severity": return Caught == null ? null : (object)(long)Caught.Severity;
            case "@@error_state": return Caught == null ? null : (object)(long)Caught.State;
            // ERROR_LINE is always 1 here, while SQL Server reports the line of the batch or
            // module where the error was raised.
            case "@@error_line": return Caught == null ? null : (object)1L;
            case "@@error_procedure": return Caught == null ? null : ProcName;
            case "@@user_name": return s.User;
            case "@@db_name": return s.Database;
            case "@@app_name": return s.AppName;
            // @@LANGUAGE and @@DATEFIRST are fixed here, while in SQL Server SET LANGUAGE and SET
            // DATEFIRST change what they return.
            case "@@language": return "us_english";
            case "@@datefirst": return 7L;
            case "@@nestlevel": return (long)Depth;
            case "@@max_precision": return 38L;
            case "@@textsize": return 2147483647L;
            // All three are 0 here; in SQL Server @@PROCID is the running module's object id,
            // @@OPTIONS a bitmask of the session's SET options, and @@LOCK_TIMEOUT is -1 until SET
            // LOCK_TIMEOUT is run.
            case "@@procid": case "@@options": case "@@lock_timeout": return 0L;
            case "@@microsoftversion": return 0x0A320640L;
        }
        throw new SqlError(137, $"Must declare the scalar variable \"{name}\".", 15);
    }

    public void Set(string name, object value)
    {
        if (!Vars.TryGetValue(name, out var v)) throw new SqlError(137, $"Must declare the scalar variable \"{name}\".", 15);
        v.Value = Conv.Coerce(value, v.Type);
    }
}

/// <summary>One database's SQLite connection, shared by all the sessions using the database (see the file header).</summary>
public sealed class SharedDb
{
    static readonly Dictionary<string, SharedDb> open = new(StringComparer.OrdinalIgnoreCase);
    public readonly string Name;
    public readonly SqliteConnection Conn;
    public readonly object Gate = new();
    public readonly HashSet<string> Attached = new(StringComparer.OrdinalIgnoreCase);
    /// <summary>Sessions with an open transaction → the write count when it began.</summary>
    public readonly Dictionary<Session, long> InTran = new();
    /// <summary>Requests that wrote: a count, and the last one of each session.</summary>
    public long Writes;
    public readonly Dictionary<int, long> LastWrite = new();
    public Session BoundTo;
    public bool Catalogued;
    public long UndoVersion = -1, UndoCount;
    public volatile bool Closed;
    readonly ConcurrentQueue<string> detach = new();

    SharedDb(string name) { Name = name; Conn = Databases.Open(name); }

    public static SharedDb Get(string name)
    {
        name = Databases.NameOf(name);
        lock (open)
        {
            if (!open.TryGetValue(name, out var d) || d.Closed) open[name] = d = new SharedDb(name);
            return d;
        }
    }

    /// <summary>After a RESTORE or DROP: the file's connection is retired and the other connections detach it.</summary>
    public static void Forget(string name)
    {
        SharedDb old = null;
        lock (open)
        {
            if (open.Remove(name, out old)) old.Closed = true;
            foreach (var d in open.Values) d.detach.Enqueue(name);
        }
        if (old != null && Monitor.TryEnter(old.Gate)) { try { old.Conn.Dispose(); } finally { Monitor.Exit(old.Gate); } }
    }

    /// <summary>Detaches the databases dropped or restored since (with the gate held, outside a transaction).</summary>
    public void DetachPending()
    {
        int n = detach.Count;
        for (int i = 0; i < n && detach.TryDequeue(out var name); i++)
        {
            if (!Attached.Contains(name)) continue;
            try { using var cmd = Conn.CreateCommand(); cmd.CommandText = "DETACH DATABASE " + Translator.Q(name); cmd.ExecuteNonQuery(); Attached.Remove(name); }
            catch (SqliteException) { detach.Enqueue(name); }
        }
    }

    public bool InTransaction => SQLitePCL.raw.sqlite3_get_autocommit(Conn.Handle) == 0;
    public int TotalChanges => SQLitePCL.raw.sqlite3_total_changes(Conn.Handle);
}

public sealed partial class Session : IDisposable
{
    static int nextSpid = 51;
    static readonly ConcurrentDictionary<string, TSqlFragment> parsed = new();
    public readonly int Spid = Interlocked.Increment(ref nextSpid);
    public string User = "sa", AppName = "", Database = "master", LoginDatabase = "master";
    SharedDb db;
    bool inside;
    (long changes, long schema) atEntry;
    public SqliteConnection Conn => db?.Conn;
    public int RowCount, LastError, TranCount, FetchStatus = -1;
    public object Identity;
    public bool NoCount, FmtOnly, BrowseInfo;
    long tranId;
    int tryDepth;
    List<object[]> capture;
    readonly Dictionary<string, Cursor> cursors = new(StringComparer.OrdinalIgnoreCase);
    readonly Dictionary<string, Dictionary<string, SqlType>> colCache = new(StringComparer.OrdinalIgnoreCase);
    readonly Dictionary<string, string> tempIdentity = new(StringComparer.OrdinalIgnoreCase);
    int tableVarSeq;

    public Session() { }

    /// <summary>After a RESTORE or DROP of a database, the other sessions on it reopen its file at their next request.</summary>
    public static void Invalidate(string db, Session except)
    {
        SharedDb.Forget(Databases.NameOf(db));
        if (except?.inside == true && !except.db.InTransaction) except.db.DetachPending();
    }

    void Refresh()
    {
        if (Conn == null) Use("master");
    }

    static readonly TimeSpan gateWait = TimeSpan.FromSeconds(60);

    /// <summary>At the start of each request: takes the database's connection (see the file header).</summary>
    public void Enter()
    {
        if (db == null || inside) return;
        if (Take(db)) return;
        // the database was dropped or restored since the last request
        TranCount = 0; savepoints.Clear(); undo.Clear(); db = null;
        Use(Databases.Exists(Database) ? Database : "master");
    }

    /// <summary>At the end of each request: parks the session's #temp tables and lets the other sessions in.</summary>
    public void Exit()
    {
        if (!inside) return;
        var d = db;
        try
        {
            if (Footprint(d) != atEntry) d.LastWrite[Spid] = ++d.Writes;
            foreach (var t in QueryList("SELECT name FROM temp.sqlite_master WHERE type = 'table' AND name GLOB '#*' AND instr(name, '~s') = 0"))
                Raw($"ALTER TABLE temp.{Translator.Q(t)} RENAME TO {Translator.Q(t + "~s" + Spid)}");
        }
        catch (Exception ex) { Log.Write("session exit: " + ex.Message); }
        finally
        {
            inside = false;
            if (d.Closed) d.Conn.Dispose();
            Monitor.Exit(d.Gate);
        }
    }

    bool Take(SharedDb d)
    {
        // A request waits at most 60 seconds for the database's gate and then fails with 1222,
        // while SQL Server, at its default lock timeout of -1, waits for a lock without limit.
        if (!Monitor.TryEnter(d.Gate, gateWait)) throw new SqlError(1222, "Lock request time out period exceeded.", 16);
        if (d.Closed) { Monitor.Exit(d.Gate); return false; }
        inside = true;
        try
        {
            if (d.BoundTo != this) { Functions.Register(d.Conn, this); d.BoundTo = this; }
            if (!d.InTransaction) d.DetachPending();
            string mark = "~s" + Spid;
            foreach (var t in QueryList($"SELECT name FROM temp.sqlite_master WHERE type = 'table' AND name GLOB '*{mark}'"))
                Raw($"ALTER TABLE temp.{Translator.Q(t)} RENAME TO {Translator.Q(t[..^mark.Length])}");
            atEntry = Footprint(d);
        }
        catch { Exit(); throw; }
        return true;
    }

    /// <summary>Rows changed and schema versions (tables, #temp tables) of the connection, to tell the requests that wrote.</summary>
    (long, long) Footprint(SharedDb d) => (d.TotalChanges, Conv.ToLong(QueryList("PRAGMA main.schema_version")[0]) * 1_000_000 + Conv.ToLong(QueryList("PRAGMA temp.schema_version")[0]));

    public void Dispose()
    {
        if (db == null) return;
        try
        {
            Enter();
            if (TranCount > 0) RollbackTran(null, null);
            DropSessionTempTables();
        }
        catch (Exception ex) { Log.Write("session end: " + ex.Message); }
        finally { Exit(); }
    }

    void DropSessionTempTables()
    {
        foreach (var t in QueryList($"SELECT name FROM temp.sqlite_master WHERE type = 'table' AND ((name GLOB '#*' AND instr(name, '~s') = 0) OR name GLOB '__tv{Spid}_*')"))
            Raw("DROP TABLE IF EXISTS temp." + Translator.Q(t));
    }

    public void ResetConnection()
    {
        if (TranCount > 0) { try { RollbackTran(null, null); } catch { } TranCount = 0; }
        cursors.Clear(); NoCount = false; FmtOnly = false; BrowseInfo = false;
        if (Conn != null && !Database.Equals(LoginDatabase, StringComparison.OrdinalIgnoreCase) && Databases.Exists(LoginDatabase)) Use(LoginDatabase);
        if (Conn != null)
        {
            try { DropSessionTempTables(); }
            catch { }
        }
    }

    public void Use(string name)
    {
        if (!Databases.Exists(name)) throw new SqlError(911, $"Database '{name}' does not exist. Make sure that the name is entered correctly.", 16);
        if (TranCount > 0) throw new SqlError(226, "USE statement not allowed within multi-statement transaction.");
        Exit();
        Database = Databases.NameOf(name);
        colCache.Clear(); tempIdentity.Clear();
        do db = SharedDb.Get(name); while (!Take(db));
        if (!db.Catalogued) { EnsureCatalog(); db.Catalogued = true; }
    }

    void EnsureCatalog()
    {
        Raw("CREATE TABLE IF NOT EXISTS __modules (name TEXT COLLATE NOCASE PRIMARY KEY, type TEXT, definition TEXT, create_date TEXT)");
        Raw("CREATE TABLE IF NOT EXISTS __identity (tbl TEXT COLLATE NOCASE PRIMARY KEY, col TEXT COLLATE NOCASE, seed INTEGER, incr INTEGER, type TEXT)");
        try { Raw("ALTER TABLE __identity ADD COLUMN type TEXT"); } catch (SqliteException) { }
        Raw("CREATE TABLE IF NOT EXISTS __users (name TEXT COLLATE NOCASE PRIMARY KEY)");
        Raw("CREATE TABLE IF NOT EXISTS __viewcols (view TEXT COLLATE NOCASE, col TEXT COLLATE NOCASE, type TEXT, PRIMARY KEY (view, col))");
    }

    public string Attach(string db)
    {
        if (db.Equals("tempdb", StringComparison.OrdinalIgnoreCase)) return "temp";
        if (this.db.Attached.Contains(db)) return db;
        if (!Databases.Exists(db)) throw new SqlError(911, $"Database '{db}' does not exist.");
        Raw($"ATTACH DATABASE {Translator.Lit(Databases.FileOf(db))} AS {Translator.Q(db)}");
        this.db.Attached.Add(db);
        return db;
    }

    // ------------------------------------------------------------------ low level
    public int Raw(string sql)
    {
        using var cmd = Conn.CreateCommand(); cmd.CommandText = sql;
        Log.Debug("sqlite: " + sql);
        return cmd.ExecuteNonQuery();
    }
    List<string> QueryList(string sql)
    {
        var list = new List<string>();
        using var cmd = Conn.CreateCommand(); cmd.CommandText = sql;
        using var r = cmd.ExecuteReader();
        while (r.Read()) list.Add(r.IsDBNull(0) ? null : Convert.ToString(r.GetValue(0)));
        return list;
    }

    SqliteCommand Command(string sql, Translator tr, Frame f)
    {
        var cmd = Conn.CreateCommand(); cmd.CommandText = sql;
        foreach (var (p, v) in tr.Params) cmd.Parameters.AddWithValue(p, Conv.ToSqlite(f.Get(v)));
        Log.Debug("sqlite: " + sql);
        return cmd;
    }

    public object Scalar(string sql, Translator tr, Frame f)
    {
        using var cmd = Command(sql, tr, f);
        var v = cmd.ExecuteScalar();
        return v is DBNull ? null : v;
    }

    public object Eval(ScalarExpression e, Frame f)
    {
        if (e is NullLiteral) return null;
        if (e is IntegerLiteral il && long.TryParse(il.Value, out var l)) return l;
        if (e is StringLiteral sl) return sl.Value;
        if (e is VariableReference vr) return f.Get(vr.Name);
        var tr = new Translator(this, f);
        return Scalar("SELECT " + tr.Render(e), tr, f);
    }

    bool Test(BooleanExpression e, Frame f)
    {
        var tr = new Translator(this, f);
        return Conv.ToLong(Scalar("SELECT CASE WHEN " + tr.Render(e) + " THEN 1 ELSE 0 END", tr, f)) == 1;
    }

    public Dictionary<string, SqlType> TableColumns(string table)
    {
        if (table == null) return new(StringComparer.OrdinalIgnoreCase);
        if (colCache.TryGetValue(table, out var c)) return c;
        c = new Dictionary<string, SqlType>(StringComparer.OrdinalIgnoreCase);
        try
        {
            using var cmd = Conn.CreateCommand(); cmd.CommandText = "SELECT name, type FROM pragma_table_info(@t)";
            cmd.Parameters.AddWithValue("@t", table);
            using (var r = cmd.ExecuteReader()) while (r.Read()) c[r.GetString(0)] = SqlType.Parse(r.IsDBNull(1) ? "" : r.GetString(1));
            if (c.Count == 0 && table.StartsWith("#"))
            {
                cmd.CommandText = "SELECT name, type FROM pragma_table_info(@t, 'temp')";
                using var r = cmd.ExecuteReader(); while (r.Read()) c[r.GetString(0)] = SqlType.Parse(r.IsDBNull(1) ? "" : r.GetString(1)) ?? SqlType.Make("nvarchar");
            }
        }
        catch (SqliteException) { }
        if (c.Values.Any(t => t == null))
        {
            try
            {
                using var cmd = Conn.CreateCommand(); cmd.CommandText = "SELECT col, type FROM __viewcols WHERE view = @t";
                cmd.Parameters.AddWithValue("@t", table);
                using var r = cmd.ExecuteReader();
                while (r.Read()) if (!r.IsDBNull(1) && c.TryGetValue(r.GetString(0), out var old) && old == null) c[r.GetString(0)] = SqlType.Parse(r.GetString(1));
            }
            catch (SqliteException) { }
        }
        if (c.Values.Any(t => t != null && t.Name == "int" && t.Length == -2))
        {
            try
            {
                using var cmd = Conn.CreateCommand(); cmd.CommandText = "SELECT col, type FROM __identity WHERE tbl = @t";
                cmd.Parameters.AddWithValue("@t", table);
                using var r = cmd.ExecuteReader();
                while (r.Read()) if (!r.IsDBNull(1) && c.ContainsKey(r.GetString(0))) c[r.GetString(0)] = SqlType.Parse(r.GetString(1));
            }
            catch (SqliteException) { }
        }
        if (c.Count > 0) colCache[table] = c;
        return c;
    }

    string IdentityColumn(string table)
    {
        if (tempIdentity.TryGetValue(table, out var t)) return t;
        using var cmd = Conn.CreateCommand(); cmd.CommandText = "SELECT col FROM __identity WHERE tbl = @t";
        cmd.Parameters.AddWithValue("@t", table);
        return cmd.ExecuteScalar() as string;
    }
    public bool IsIdentity(string table, string col) => string.Equals(IdentityColumn(table), col, StringComparison.OrdinalIgnoreCase);

    public object IdentCurrent(string table)
    {
        var col = IdentityColumn(table); if (col == null) return null;
        using var cmd = Conn.CreateCommand(); cmd.CommandText = $"SELECT MAX({Translator.Q(col)}) FROM {Translator.Q(table)}";
        var v = cmd.ExecuteScalar(); return v is DBNull ? null : v;
    }

    public object ObjectId(string name)
    {
        string n = Functions.StripName(name);
        using var cmd = Conn.CreateCommand();
        cmd.Parameters.AddWithValue("@n", n);
        if (n.StartsWith("#")) { cmd.CommandText = "SELECT -rowid FROM temp.sqlite_master WHERE name = @n AND type = 'table'"; }
        else
        {
            var parts = name.Split('.');
            if (parts.Length >= 3 && parts[0].Trim('[', ']').Length > 0 && !parts[0].Trim('[', ']').Equals(Database, StringComparison.OrdinalIgnoreCase))
            {
                try { var db = Attach(parts[0].Trim('[', ']')); cmd.CommandText = $"SELECT rowid FROM {Translator.Q(db)}.sqlite_master WHERE name = @n COLLATE NOCASE AND type IN ('table','view') UNION ALL SELECT 100000 + rowid FROM {Translator.Q(db)}.__modules WHERE name = @n"; }
                catch (SqlError) { return null; }
            }
            else cmd.CommandText = "SELECT rowid FROM main.sqlite_master WHERE name = @n COLLATE NOCASE AND type IN ('table','view') UNION ALL SELECT 100000 + rowid FROM main.__modules WHERE name = @n";
        }
        var v = cmd.ExecuteScalar(); return v is DBNull ? null : v;
    }

    public object ObjectName(long id)
    {
        using var cmd = Conn.CreateCommand();
        cmd.Parameters.AddWithValue("@i", id >= 100000 ? id - 100000 : id);
        cmd.CommandText = id >= 100000 ? "SELECT name FROM __modules WHERE rowid = @i" : "SELECT name FROM sqlite_master WHERE rowid = @i";
        var v = cmd.ExecuteScalar(); return v is DBNull ? null : v;
    }

    /// <summary>Runs f on master's connection (taking its gate when the session is on another database).</summary>
    T Master<T>(Func<SqliteConnection, T> f)
    {
        if (inside && db.Name.Equals("master", StringComparison.OrdinalIgnoreCase)) return f(Conn);
        var m = SharedDb.Get("master");
        if (!Monitor.TryEnter(m.Gate, gateWait)) throw new SqlError(1222, "Lock request time out period exceeded.", 16);
        try { return f(m.Conn); }
        finally { Monitor.Exit(m.Gate); }
    }

    static int LoginSql(SqliteConnection c, string sql, params (string name, object value)[] ps)
    {
        using var cmd = c.CreateCommand();
        cmd.CommandText = "CREATE TABLE IF NOT EXISTS __logins (name TEXT COLLATE NOCASE PRIMARY KEY)";
        cmd.ExecuteNonQuery();
        try { cmd.CommandText = "ALTER TABLE __logins ADD COLUMN disabled INTEGER NOT NULL DEFAULT 0"; cmd.ExecuteNonQuery(); } catch (SqliteException) { }
        cmd.CommandText = sql;
        foreach (var (n, v) in ps) cmd.Parameters.AddWithValue(n, v ?? DBNull.Value);
        return cmd.ExecuteNonQuery();
    }

    /// <summary>The logins (name, disabled), sa first.</summary>
    public List<(string name, bool disabled)> Logins()
    {
        var list = new List<(string name, bool disabled)> { ("sa", false) };
        try
        {
            Master(c =>
            {
                LoginSql(c, "SELECT 1");
                using var cmd = c.CreateCommand(); cmd.CommandText = "SELECT name, disabled FROM __logins";
                using var r = cmd.ExecuteReader();
                while (r.Read()) if (!list.Any(l => l.name.Equals(r.GetString(0), StringComparison.OrdinalIgnoreCase))) list.Add((r.GetString(0), r.GetInt64(1) != 0));
                return 0;
            });
        }
        catch (Exception ex) { Log.Write("logins: " + ex.Message); }
        return list;
    }
    public void AddLogin(string name) => Master(c => LoginSql(c, "INSERT OR IGNORE INTO __logins (name) VALUES (@n)", ("@n", name)));
    public void DropLogin(string name) => Master(c => LoginSql(c, "DELETE FROM __logins WHERE name = @n", ("@n", name)));
    public void RenameLogin(string name, string to)
    {
        if (Master(c => LoginSql(c, "UPDATE __logins SET name = @t WHERE name = @n", ("@n", name), ("@t", to))) == 0)
            throw new SqlError(15151, $"Cannot alter the login '{name}', because it does not exist or you do not have permission.");
    }
    public void DisableLogin(string name, bool disabled)
    {
        // Disabling or enabling sa is silently ignored here, while SQL Server lets ALTER LOGIN sa
        // DISABLE take effect.
        if (name.Equals("sa", StringComparison.OrdinalIgnoreCase)) return;
        if (Master(c => LoginSql(c, "UPDATE __logins SET disabled = @d WHERE name = @n", ("@n", name), ("@d", disabled ? 1L : 0L))) == 0)
            throw new SqlError(15151, $"Cannot alter the login '{name}', because it does not exist or you do not have permission.");
    }
    public void RenameUser(string name, string to)
    {
        using var cmd = Conn.CreateCommand(); cmd.CommandText = "UPDATE __users SET name = @t WHERE name = @n";
        cmd.Parameters.AddWithValue("@n", name); cmd.Parameters.AddWithValue("@t", to);
        if (cmd.ExecuteNonQuery() == 0) throw new SqlError(15151, $"Cannot alter the user '{name}', because it does not exist or you do not have permission.");
    }
    public List<string> Users() { var l = new List<string> { "dbo", "guest" }; l.AddRange(QueryList("SELECT name FROM __users")); return l; }

    // ------------------------------------------------------------------ modules (procedures, functions)
    (string type, string def) Module(string name)
    {
        using var cmd = Conn.CreateCommand(); cmd.CommandText = "SELECT type, definition FROM __modules WHERE name = @n";
        cmd.Parameters.AddWithValue("@n", Functions.StripName(name));
        using var r = cmd.ExecuteReader();
        return r.Read() ? (r.GetString(0), r.GetString(1)) : (null, null);
    }

    static TSqlFragment ParseModule(string def)
    {
        return parsed.GetOrAdd(def, d =>
        {
            var script = Parse(d, out var errors);
            if (errors.Count > 0) throw new SqlError(102, "Stored module does not parse: " + errors[0].Message);
            return script.Batches[0].Statements[0];
        });
    }

    public static TSqlScript Parse(string sql, out IList<ParseError> errors)
    {
        var parser = new TSql160Parser(true);
        using var reader = new StringReader(sql);
        return (TSqlScript)parser.Parse(reader, out errors);
    }

    readonly Dictionary<string, (bool isFn, SqlType type)> fnCache = new(StringComparer.OrdinalIgnoreCase);
    public bool IsUserFunction(string name) => UserFunction(name).isFn;
    public SqlType UserFunctionType(string name) => UserFunction(name).type;
    (bool isFn, SqlType type) UserFunction(string name)
    {
        if (fnCache.TryGetValue(name, out var r)) return r;
        var (type, def) = Module(name);
        r = (false, null);
        if (type == "FN" && ParseModule(def) is FunctionStatementBody fb && fb.ReturnType is ScalarFunctionReturnType sr) r = (true, Translator.TypeOf(sr.DataType));
        fnCache[name] = r;
        return r;
    }

    public object CallScalarFunction(string name, object[] args)
    {
        var (type, def) = Module(name);
        if (type != "FN") throw new SqlError(4121, $"Cannot find either column \"dbo\" or the user-defined function or aggregate \"dbo.{name}\", or the name is ambiguous.");
        var fb = (FunctionStatementBody)ParseModule(def);
        // The function's frame gets depth 99, so @@NESTLEVEL inside a scalar function reads 99
        // rather than the nesting level SQL Server would report.
        var f = new Frame(this, 99) { ProcName = name };
        for (int i = 0; i < fb.Parameters.Count; i++)
        {
            var p = fb.Parameters[i];
            var t = Translator.TypeOf(p.DataType);
            f.Vars[p.VariableName.Value.ToLowerInvariant()] = new Variable { Type = t, Value = Conv.Coerce(i < args.Length ? args[i] : null, t) };
        }
        var saved = (RowCount, LastError, capture);
        capture = new List<object[]>();
        try
        {
            ExecList(fb.StatementList.Statements, f, null);
            var rt = (fb.ReturnType as ScalarFunctionReturnType)?.DataType;
            return Conv.Coerce(f.ReturnValue, Translator.TypeOf(rt));
        }
        finally { (RowCount, LastError, capture) = saved; DropFrameObjects(f); }
    }

    public string InlineFunction(string name, List<string> args, Translator tr)
    {
        var (type, def) = Module(name);
        if (type != "IF" || ParseModule(def) is not FunctionStatementBody fb || fb.ReturnType is not SelectFunctionReturnType sr)
            throw new SqlError(208, $"Invalid object name '{name}' (only inline table-valued functions are run by the stand-in).");
        var saved = tr.Substitutions;
        tr.Substitutions = new Dictionary<string, string>(saved ?? new());
        for (int i = 0; i < fb.Parameters.Count; i++) tr.Substitutions[fb.Parameters[i].VariableName.Value.ToLowerInvariant()] = i < args.Count ? "(" + args[i] + ")" : "NULL";
        try { return tr.Render(sr.SelectStatement); }
        finally { tr.Substitutions = saved; }
    }

    void DropFrameObjects(Frame f)
    {
        foreach (var t in f.TableVars.Values.Concat(f.TempTables))
        {
            try { Raw("DROP TABLE IF EXISTS temp." + Translator.Q(t)); } catch { }
            colCache.Remove(t); tempIdentity.Remove(t);
        }
    }

    // ------------------------------------------------------------------ entry points
    public void ExecuteBatch(string sql, TdsWriter w)
    {
        Refresh();
        var f = new Frame(this, 0);
        var script = Parse(sql, out var errors);
        if (errors.Count > 0)
        {
            var e = errors[0];
            Log.Write($"parse error: {e.Message} in: {Trunc(sql)}");
            w.Message(true, 102, 1, 15, $"Incorrect syntax near line {e.Line}: {e.Message}", "", e.Line);
            w.Done(0xFD, 0x02, 0, 0);
            return;
        }
        // The parser splits the text at GO lines, and every part runs with the same frame, so a
        // variable declared before a GO is still known after it; SQL Server never sees GO, which
        // client tools strip, and rejects it as a syntax error if it is sent.
        foreach (var b in script.Batches)
        {
            if (ExecList(b.Statements, f, w) == Flow.Return) break;
        }
        DropFrameObjects(f);
        w.Done(0xFD, 0, 0, 0);
    }

    static string Trunc(string s) => s.Length > 400 ? s[..400] + "..." : s;

    public void ExecuteRpc(string name, List<RpcParam> ps, TdsWriter w)
    {
        Refresh();
        string lname = name.ToLowerInvariant();
        int status = 0; bool error = false;
        var args = ps.Select(p => new Arg { Name = p.Name, Value = p.Value, Type = SqlType.Make(p.Type.SqlName), Output = p.Output }).ToList();
        try
        {
            status = CallProcedure(name, args, new Frame(this, 0), w);
        }
        catch (SqlError e) { WriteError(w, e, name); error = true; }
        catch (SqliteException e) { WriteError(w, MapError(e, Conn), name); error = true; }
        w.U8(0x79); w.I32(status);
        for (int i = 0; i < ps.Count; i++)
        {
            var p = ps[i];
            if (!p.Output) continue;
            var t = p.Type;
            var decl = args[i].Declared;
            if (decl != null && decl.Kind != TypeKind.Unknown && decl.Kind != TypeKind.String && decl.Kind != TypeKind.Binary) t = decl.ToTds();
            if (!t.Plp && (t.Code == 0xA7 || t.Code == 0xE7 || t.Code == 0xA5 || t.Code == 0xAF || t.Code == 0xEF || t.Code == 0xAD)) t.Size = 8000;
            w.U8(0xAC); w.U16(i); w.BVarchar(p.Name); w.U8(0x01); w.I32(0); w.U16(0x0009);
            w.TypeInfo(t);
            object v = args[i].Value;
            try { w.Value(t, v is DBNull ? null : v); }
            catch (Exception ex) { Log.Write("output value: " + ex.Message); w.Value(t, null); }
        }
        w.Done(0xFE, error ? 0x02 : 0, 0xE0, 0);
    }

    public sealed class Arg { public string Name; public object Value; public SqlType Type; public bool Output; public SqlType Declared; }

    /// <summary>Runs a stored procedure (the program's own or a system one); output values go back into args.</summary>
    int CallProcedure(string name, List<Arg> args, Frame caller, TdsWriter w)
    {
        string bare = Functions.StripName(name);
        string lname = bare.ToLowerInvariant();
        var parts = name.Split('.');
        if (parts.Length >= 3 && parts[0].Trim('[', ']').Length > 0 && !parts[0].Trim('[', ']').Equals(Database, StringComparison.OrdinalIgnoreCase) && !lname.StartsWith("sp_") && !lname.StartsWith("xp_"))
        {
            // A three-part procedure name switches the session's database through Use, which
            // throws error 226 while a transaction is open, whereas SQL Server runs such a call
            // inside a transaction.
            string saveDb = Database; Use(parts[0].Trim('[', ']'));
            try { return CallProcedure(bare, args, caller, w); } finally { Use(saveDb); }
        }
        var (type, def) = Module(bare);
        if (type == null)
        {
            if (lname.StartsWith("sp_") || lname.StartsWith("xp_")) return SystemProcedure(lname, args, caller, w);
            throw new SqlError(2812, $"Could not find stored procedure '{bare}'.");
        }
        if (type != "P") throw new SqlError(2809, $"The request for procedure '{bare}' failed because '{bare}' is a function object.");
        var pb = (ProcedureStatementBody)ParseModule(def);
        var f = new Frame(this, caller.Depth + 1) { ProcName = bare };
        var bound = new List<(Arg arg, string var)>();
        for (int i = 0; i < pb.Parameters.Count; i++)
        {
            var p = pb.Parameters[i];
            string pname = p.VariableName.Value.ToLowerInvariant();
            var t = Translator.TypeOf(p.DataType);
            Arg a = args.FirstOrDefault(x => !string.IsNullOrEmpty(x.Name) && x.Name.Equals(pname, StringComparison.OrdinalIgnoreCase));
            if (a == null && i < args.Count && string.IsNullOrEmpty(args[i].Name)) a = args[i];
            // An OUTPUT parameter without a default that is not supplied gets NULL here, while SQL
            // Server raises error 201 for it like any other missing parameter.
            object v;
            if (a != null && !(a.Value is DefaultMarker)) v = a.Value;
            else if (p.Value != null) v = Eval(p.Value, f);
            else if (a == null && p.Modifier != ParameterModifier.Output)
                throw new SqlError(201, $"Procedure or function '{bare}' expects parameter '{p.VariableName.Value}', which was not supplied.");
            else v = null;
            f.Vars[pname] = new Variable { Type = t, Value = Conv.Coerce(v, t) };
            if (a != null && a.Output) bound.Add((a, pname));
        }
        // Only named arguments are checked, so surplus positional arguments are dropped, where SQL
        // Server fails with error 8144 for too many arguments.
        foreach (var a in args)
            if (!string.IsNullOrEmpty(a.Name) && !pb.Parameters.Any(p => p.VariableName.Value.Equals(a.Name, StringComparison.OrdinalIgnoreCase)))
                throw new SqlError(8145, $"{a.Name} is not a parameter for procedure {bare}.");
        bool savedNoCount = NoCount;
        try
        {
            ExecList(pb.StatementList?.Statements ?? new List<TSqlStatement>(), f, w);
        }
        finally { NoCount = savedNoCount; DropFrameObjects(f); }
        foreach (var (a, v) in bound) { a.Value = ToWire(f.Vars[v].Value, f.Vars[v].Type); a.Declared = f.Vars[v].Type; }
        return f.ReturnValue == null ? 0 : (int)Conv.ToLong(f.ReturnValue);
    }

    public sealed class DefaultMarker { }

    /// <summary>A stored value as the .NET value sent back to the client for its declared type.</summary>
    static object ToWire(object v, SqlType t)
    {
        if (v == null || t == null) return v;
        return t.Kind switch
        {
            TypeKind.Int => t.Name == "bit" ? Conv.ToBool(v) : Conv.ToLong(v),
            TypeKind.Decimal => Conv.ToDecimal(v), TypeKind.Float => Conv.ToDouble(v), TypeKind.Date => Conv.ToDateTime(v),
            TypeKind.Guid => Conv.ToGuid(v), TypeKind.String => Conv.ToStr(v), _ => v
        };
    }

    static readonly Regex declRx = new(@"(@[\w@#$]+)\s+([\w\.\[\]]+(?:\s*\([^)]*\))?)\s*(OUTPUT|OUT)?", RegexOptions.IgnoreCase);

    int SystemProcedure(string name, List<Arg> args, Frame caller, TdsWriter w)
    {
        object A(int i) => i < args.Count ? args[i].Value : null;
        switch (name)
        {
            case "sp_executesql":
                {
                    string sql = Conv.ToStr(A(0)) ?? "";
                    var f = new Frame(this, caller.Depth + 1) { ProcName = "sp_executesql" };
                    var decls = new List<(string name, SqlType type, bool output)>();
                    if (args.Count > 1 && A(1) != null)
                        foreach (Match m in declRx.Matches(Conv.ToStr(A(1))))
                            decls.Add((m.Groups[1].Value.ToLowerInvariant(), SqlType.Parse(m.Groups[2].Value), m.Groups[3].Success));
                    var rest = args.Skip(2).ToList();
                    var bound = new List<(Arg, string)>();
                    for (int i = 0; i < decls.Count; i++)
                    {
                        var (dn, dt, dout) = decls[i];
                        var a = rest.FirstOrDefault(x => !string.IsNullOrEmpty(x.Name) && x.Name.Equals(dn, StringComparison.OrdinalIgnoreCase)) ?? (i < rest.Count && string.IsNullOrEmpty(rest[i].Name) ? rest[i] : null);
                        // A declared parameter with no matching argument gets NULL, while SQL
                        // Server's sp_executesql stops with error 8178, saying the parameter was
                        // not supplied.
                        f.Vars[dn] = new Variable { Type = dt, Value = Conv.Coerce(a?.Value, dt) };
                        if (a != null && a.Output) bound.Add((a, dn));
                    }
                    var script = Parse(sql, out var errors);
                    if (errors.Count > 0)
                    {
                        Log.Write($"parse error: {errors[0].Message} in: {Trunc(sql)}");
                        throw new SqlError(102, $"Incorrect syntax near line {errors[0].Line}: {errors[0].Message}", 15);
                    }
                    bool savedNoCount = NoCount;
                    try { foreach (var b in script.Batches) ExecList(b.Statements, f, w); }
                    finally { NoCount = savedNoCount; DropFrameObjects(f); }
                    foreach (var (a, v) in bound) { a.Value = ToWire(f.Vars[v].Value, f.Vars[v].Type); a.Declared = f.Vars[v].Type; }
                    return 0;
                }
            case "sp_addlogin": AddLogin(Conv.ToStr(A(0))); return 0;
            case "sp_droplogin": DropLogin(Conv.ToStr(A(0))); return 0;
            case "sp_adduser": case "sp_grantdbaccess":
                { using var cmd = Conn.CreateCommand(); cmd.CommandText = "INSERT OR IGNORE INTO __users VALUES (@n)"; cmd.Parameters.AddWithValue("@n", Conv.ToStr(A(args.Count > 1 && A(1) != null ? 1 : 0))); cmd.ExecuteNonQuery(); return 0; }
            case "sp_dropuser": case "sp_revokedbaccess":
                { using var cmd = Conn.CreateCommand(); cmd.CommandText = "DELETE FROM __users WHERE name = @n"; cmd.Parameters.AddWithValue("@n", Conv.ToStr(A(0))); cmd.ExecuteNonQuery(); return 0; }
            case "sp_helpdb":
                {
                    // Every database gets the same fixed figures: an empty size, owner sa, dbid 0
                    // and the current time as its creation date. SQL Server's sp_helpdb reports
                    // each database's real size, id and creation date.
                    var rows = Databases.List().Select(d => new object[] { d, "", "sa", 0L, Conv.DateText(DateTime.Now), "Status=ONLINE", 100L }).ToList();
                    SendRows(new[] { ("name", SqlType.Make("nvarchar")), ("db_size", SqlType.Make("nvarchar")), ("owner", SqlType.Make("nvarchar")), ("dbid", SqlType.Make("int")), ("created", SqlType.Make("nvarchar")), ("status", SqlType.Make("nvarchar")), ("compatibility_level", SqlType.Make("int")) }.ToList(), rows, caller, w);
                    return 0;
                }
            case "sp_rename":
                {
                    string from = Functions.StripName(Conv.ToStr(A(0))); string to = Conv.ToStr(A(1)); string kind = Conv.ToStr(A(2))?.ToUpperInvariant();
                    var full = Conv.ToStr(A(0)).Split('.');
                    if (kind == "COLUMN" && full.Length >= 2) Raw($"ALTER TABLE {Translator.Q(Functions.StripName(full[^2]))} RENAME COLUMN {Translator.Q(from)} TO {Translator.Q(to)}");
                    else Raw($"ALTER TABLE {Translator.Q(from)} RENAME TO {Translator.Q(to)}");
                    colCache.Clear(); return 0;
                }
            case "sp_helptext":
                {
                    var (t, def) = Module(Conv.ToStr(A(0)));
                    var rows = (def ?? "").Split('\n').Select(l => new object[] { l + "\n" }).ToList();
                    SendRows(new List<(string, SqlType)> { ("Text", SqlType.Make("nvarchar")) }, rows, caller, w); return 0;
                }
            // Only the calling session is listed, in six columns, and sp_who2 gives the same; SQL
            // Server lists every session, and both procedures have more columns.
            case "sp_who": case "sp_who2":
                SendRows(new List<(string, SqlType)> { ("spid", SqlType.Make("int")), ("status", SqlType.Make("nvarchar")), ("loginame", SqlType.Make("nvarchar")), ("hostname", SqlType.Make("nvarchar")), ("dbname", SqlType.Make("nvarchar")), ("cmd", SqlType.Make("nvarchar")) },
                    new List<object[]> { new object[] { (long)Spid, "runnable", User, Environment.MachineName, Database, "SELECT" } }, caller, w);
                return 0;
            case "sp_procedure_params_rowset": case "sp_sproc_columns":
                return ProcedureParams(Conv.ToStr(A(0)), caller, w);
            case "sp_procedure_params_100_managed": case "sp_procedure_params_managed":
                return ProcedureParamsManaged(Conv.ToStr(A(0)), caller, w);
            // Any other sp_ or xp_ name succeeds with status 0 and no effect, so a system
            // procedure SQL Server would run does nothing here, and a name it would refuse with
            // error 2812 passes.
            default:
                Log.Write("system procedure accepted without effect: " + name);
                return 0;
        }
    }

    static short SqlDbTypeOf(SqlType t) => t.Name switch
    {
        "bigint" => 0, "binary" => 1, "bit" => 2, "char" => 3, "datetime" => 4, "decimal" => 5, "float" => 6, "image" => 7, "int" => 8, "money" => 9,
        "nchar" => 10, "ntext" => 11, "nvarchar" => 12, "real" => 13, "uniqueidentifier" => 14, "smalldatetime" => 15, "smallint" => 16, "smallmoney" => 17,
        "text" => 18, "timestamp" => 19, "tinyint" => 20, "varbinary" => 21, "varchar" => 22, "xml" => 25, "date" => 31, "time" => 32, "datetime2" => 33, "datetimeoffset" => 34, _ => 12
    };

    int ProcedureParamsManaged(string proc, Frame caller, TdsWriter w)
    {
        var (type, def) = Module(proc ?? "");
        if (type != "P") throw new SqlError(2812, $"Could not find stored procedure '{proc}'.");
        var rows = new List<object[]> { new object[] { "@RETURN_VALUE", 4L, 8L, null, 10L, 0L, null, null, "int", null, null, null, null } };
        foreach (var p in ((ProcedureStatementBody)ParseModule(def)).Parameters)
        {
            var t = Translator.TypeOf(p.DataType);
            rows.Add(new object[] { p.VariableName.Value, p.Modifier == ParameterModifier.Output ? 2L : 1L, (long)SqlDbTypeOf(t), t.Kind == TypeKind.String || t.Kind == TypeKind.Binary ? (object)(long)t.Length : null,
                t.Kind == TypeKind.Decimal ? (long)t.Precision : 0L, t.Kind == TypeKind.Decimal ? (long)t.Scale : 0L, null, null, t.Name, null, null, null, t.Kind == TypeKind.Date ? 3L : null });
        }
        var cols = new List<(string, SqlType)> { ("PARAMETER_NAME", SqlType.Make("nvarchar")), ("PARAMETER_TYPE", SqlType.Make("smallint")), ("MANAGED_DATA_TYPE", SqlType.Make("smallint")),
            ("CHARACTER_MAXIMUM_LENGTH", SqlType.Make("int")), ("NUMERIC_PRECISION", SqlType.Make("smallint")), ("NUMERIC_SCALE", SqlType.Make("smallint")), ("TYPE_CATALOG_NAME", SqlType.Make("nvarchar")),
            ("TYPE_SCHEMA_NAME", SqlType.Make("nvarchar")), ("TYPE_NAME", SqlType.Make("nvarchar")), ("XML_CATALOGNAME", SqlType.Make("nvarchar")), ("XML_SCHEMANAME", SqlType.Make("nvarchar")),
            ("XML_SCHEMACOLLECTIONNAME", SqlType.Make("nvarchar")), ("SS_DATETIME_PRECISION", SqlType.Make("smallint")) };
        SendRows(cols, rows, caller, w);
        return 0;
    }

    int ProcedureParams(string proc, Frame caller, TdsWriter w)
    {
        var (type, def) = Module(proc ?? "");
        var rows = new List<object[]>();
        rows.Add(new object[] { Database, "dbo", proc, 1L, "@RETURN_VALUE", 0L, 4L, "int", 10L, 4L, null, 0L, 56L });
        if (type == "P" && ParseModule(def) is ProcedureStatementBody pb)
        {
            long i = 1;
            foreach (var p in pb.Parameters)
            {
                var t = Translator.TypeOf(p.DataType);
                long dir = p.Modifier == ParameterModifier.Output ? 3 : 1;
                long len = t.Length > 0 ? t.Length : t.Kind == TypeKind.String ? -1 : 8;
                rows.Add(new object[] { Database, "dbo", proc, ++i, p.VariableName.Value, dir, 0L, t.Name, (long)t.Precision, len, (long)t.Scale, 1L, 0L });
            }
        }
        var cols = new List<(string, SqlType)> { ("PROCEDURE_CATALOG", SqlType.Make("nvarchar")), ("PROCEDURE_SCHEMA", SqlType.Make("nvarchar")), ("PROCEDURE_NAME", SqlType.Make("nvarchar")),
            ("ORDINAL_POSITION", SqlType.Make("smallint")), ("PARAMETER_NAME", SqlType.Make("nvarchar")), ("PARAMETER_TYPE", SqlType.Make("smallint")), ("DATA_TYPE", SqlType.Make("smallint")),
            ("TYPE_NAME", SqlType.Make("nvarchar")), ("NUMERIC_PRECISION", SqlType.Make("smallint")), ("CHARACTER_MAXIMUM_LENGTH", SqlType.Make("int")), ("NUMERIC_SCALE", SqlType.Make("smallint")),
            ("IS_NULLABLE", SqlType.Make("bit")), ("SS_DATA_TYPE", SqlType.Make("tinyint")) };
        SendRows(cols, rows, caller, w);
        return 0;
    }

    // ------------------------------------------------------------------ transactions
    byte[] Descriptor() => BitConverter.GetBytes(tranId);

    void BeginTran(TdsWriter w)
    {
        if (TranCount == 0)
        {
            if (!db.InTransaction) Raw("BEGIN IMMEDIATE");
            try { UndoTriggers(); } catch (SqliteException e) { Log.Write("undo triggers: " + e.Message); }
            Raw("SAVEPOINT " + Translator.Q("tran" + Spid));
            undo.Clear();
            db.InTran[this] = db.Writes;
            tranId = Interlocked.Increment(ref globalTran);
            w?.EnvChangeBytes(8, Descriptor(), null);
        }
        TranCount++;
    }
    static long globalTran = 1000;

    void CommitTran(TdsWriter w)
    {
        if (TranCount == 0) throw new SqlError(3902, "The COMMIT TRANSACTION request has no corresponding BEGIN TRANSACTION.");
        TranCount--;
        if (TranCount == 0) { EndTran(); w?.EnvChangeBytes(9, null, Descriptor()); }
    }

    /// <summary>The session's transaction has ended: the SQLite transaction is committed when no other session has one open.</summary>
    void EndTran()
    {
        db.InTran.Remove(this); savepoints.Clear(); undo.Clear();
        if (db.InTran.Count == 0 && db.InTransaction) Raw("COMMIT");
    }

    void RollbackTran(TdsWriter w, string savepoint)
    {
        if (TranCount == 0) throw new SqlError(3903, "The ROLLBACK TRANSACTION request has no corresponding BEGIN TRANSACTION.");
        // A savepoint name not saved by this session falls through to a full rollback; in SQL
        // Server that happens only for the outermost transaction's name, and any other unknown
        // name fails with error 6401.
        if (!string.IsNullOrEmpty(savepoint) && savepoints.TryGetValue(savepoint, out int mark))
        {
            Raw("ROLLBACK TO " + SavepointName(savepoint));
            if (undo.Count > mark) undo.RemoveRange(mark, undo.Count - mark);
            return;
        }
        bool othersWrote = db.InTran.TryGetValue(this, out long since) && db.LastWrite.Any(x => x.Key != Spid && x.Value > since);
        try
        {
            if (othersWrote) UndoRows();
            else if (db.InTransaction) Raw("ROLLBACK TO " + Translator.Q("tran" + Spid));
        }
        catch (SqliteException e) { Log.Write("rollback: " + e.Message); }
        TranCount = 0; EndTran();
        w?.EnvChangeBytes(10, null, Descriptor());
    }
    readonly Dictionary<string, int> savepoints = new(StringComparer.OrdinalIgnoreCase);   // name → undo list length

    // the session's row changes in its transaction: table, I/U/D, rowid, new rowid, old values (file header)
    readonly List<(string table, string op, long rowid, long newRowid, object[] old)> undo = new();
    bool undoing;
    public bool UndoOn => TranCount > 0 && !undoing;
    public void UndoLog(object[] a) => undo.Add(((string)a[0], (string)a[1], Conv.ToLong(a[2]), a[3] == null ? 0 : Conv.ToLong(a[3]), a.Skip(4).ToArray()));

    /// <summary>The TEMP triggers feeding the undo list, for the database's tables as they are now.</summary>
    void UndoTriggers()
    {
        long version = Conv.ToLong(QueryList("PRAGMA main.schema_version")[0]);
        // (a ROLLBACK TO an older savepoint takes back triggers made after it: they are counted too)
        if (db.UndoVersion == version && Conv.ToLong(QueryList("SELECT COUNT(*) FROM temp.sqlite_master WHERE type = 'trigger' AND name GLOB '__undo_*'")[0]) == db.UndoCount) return;
        DropUndoTriggers();
        foreach (var t in QueryList("SELECT name FROM main.sqlite_master WHERE type = 'table' AND substr(name, 1, 7) <> 'sqlite_' AND substr(name, 1, 2) <> '__'"))
        {
            string old = string.Concat(QueryList($"SELECT name FROM pragma_table_info({Translator.Lit(t)}, 'main')").Select(c => ", OLD." + Translator.Q(c)));
            string on = $"ON main.{Translator.Q(t)} WHEN tsql_undo_on() BEGIN SELECT tsql_undo_log({Translator.Lit(t)}, ";
            Raw($"CREATE TEMP TRIGGER {Translator.Q("__undo_i_" + t)} AFTER INSERT {on}'I', NEW.rowid, NULL); END");
            Raw($"CREATE TEMP TRIGGER {Translator.Q("__undo_u_" + t)} BEFORE UPDATE {on}'U', OLD.rowid, NEW.rowid{old}); END");
            Raw($"CREATE TEMP TRIGGER {Translator.Q("__undo_d_" + t)} BEFORE DELETE {on}'D', OLD.rowid, NULL{old}); END");
            db.UndoCount += 3;
        }
        db.UndoVersion = version;
    }

    void DropUndoTriggers()
    {
        foreach (var t in QueryList("SELECT name FROM temp.sqlite_master WHERE type = 'trigger' AND name GLOB '__undo_*'")) Raw("DROP TRIGGER IF EXISTS temp." + Translator.Q(t));
        db.UndoVersion = -1; db.UndoCount = 0;
    }

    /// <summary>Undoes the session's row changes, newest first, leaving what the other sessions wrote.</summary>
    void UndoRows()
    {
        Log.Write($"rollback of session {Spid} in {Database}: other sessions wrote since its BEGIN TRAN, its {undo.Count} row changes are undone one by one");
        var columns = new Dictionary<string, List<string>>(StringComparer.OrdinalIgnoreCase);
        undoing = true;
        try
        {
            for (int i = undo.Count - 1; i >= 0; i--)
            {
                var (t, op, rowid, newRowid, old) = undo[i];
                if (!columns.TryGetValue(t, out var all)) columns[t] = all = QueryList($"SELECT name FROM pragma_table_info({Translator.Lit(t)}, 'main')").Select(Translator.Q).ToList();
                var cols = all.Take(old.Length).ToList();
                using var cmd = Conn.CreateCommand();
                cmd.Parameters.AddWithValue("@r", rowid); cmd.Parameters.AddWithValue("@n", newRowid);
                for (int c = 0; c < cols.Count; c++) cmd.Parameters.AddWithValue("@c" + c, old[c] ?? DBNull.Value);
                cmd.CommandText = op switch
                {
                    "I" => $"DELETE FROM main.{Translator.Q(t)} WHERE rowid = @r",
                    "D" => $"INSERT INTO main.{Translator.Q(t)} (rowid{string.Concat(cols.Select(c => ", " + c))}) VALUES (@r{string.Concat(cols.Select((c, k) => ", @c" + k))})",
                    _ => $"UPDATE main.{Translator.Q(t)} SET rowid = @r{string.Concat(cols.Select((c, k) => $", {c} = @c{k}"))} WHERE rowid = @n"
                };
                Log.Debug("sqlite: " + cmd.CommandText);
                try { cmd.ExecuteNonQuery(); }
                catch (SqliteException e) { Log.Write($"undo of a row of {t}: {e.Message}"); }
            }
        }
        finally { undoing = false; undo.Clear(); }
    }

    string SavepointName(string name) => Translator.Q("s" + Spid + "_" + name);

    void SaveTran(string name)
    {
        // Without an open transaction the savepoint is silently skipped, while SQL Server fails
        // with error 628.
        if (TranCount == 0) return;
        Raw("SAVEPOINT " + SavepointName(name)); savepoints[name] = undo.Count;
    }

    public void TmBegin(TdsWriter w) { if (Conn == null) Use("master"); BeginTran(w); }
    public void TmCommit(TdsWriter w) { if (TranCount > 0) { TranCount = 1; CommitTran(w); } }
    public void TmRollback(TdsWriter w, string name) { if (TranCount > 0) RollbackTran(w, name); else w.EnvChangeBytes(10, null, Descriptor()); }
    public void TmSave(string name) => SaveTran(name);

    // ------------------------------------------------------------------ errors and results
    public static SqlError MapError(SqliteException e, SqliteConnection c = null)
    {
        string m = e.Message;
        if (m.Contains("UNIQUE constraint failed")) return UniqueError(m, c);
        if (m.Contains("NOT NULL constraint failed")) return new SqlError(515, "Cannot insert the value NULL into column; column does not allow nulls (" + m + ").", 16);
        if (m.Contains("FOREIGN KEY constraint failed")) return new SqlError(547, "The statement conflicted with a FOREIGN KEY constraint.", 16);
        if (m.Contains("no such table")) return new SqlError(208, "Invalid object name (" + m + ").", 16);
        if (m.Contains("no such column")) return new SqlError(207, "Invalid column name (" + m + ").", 16);
        if (m.Contains("already exists")) return new SqlError(2714, "There is already an object named in the database (" + m + ").", 16);
        if (m.Contains("syntax error")) return new SqlError(102, "Incorrect syntax (" + m + ").", 15);
        if (m.Contains("database is locked") || m.Contains("busy")) return new SqlError(1205, "Transaction was deadlocked on lock resources (" + m + ").", 13);
        return new SqlError(50000, m, 16);
    }

    // SQLite names the columns of a failed unique key; SQL Server names the unique index (2601), which
    // the program looks for in the message, else the primary key (2627).
    static SqlError UniqueError(string m, SqliteConnection c)
    {
        const string failed = "UNIQUE constraint failed:";
        var cols = m.Substring(m.IndexOf(failed) + failed.Length).Split(',').Select(x => x.Trim().TrimEnd('.').Trim('\'')).Where(x => x.Contains('.')).ToList();
        if (c != null && cols.Count > 0)
        {
            string table = cols[0].Split('.')[0];
            var want = cols.Select(x => x.Split('.')[1]).ToList();
            try
            {
                var idx = new List<string>();
                using (var q = c.CreateCommand())
                {
                    q.CommandText = "SELECT name FROM pragma_index_list($t) WHERE \"unique\" = 1 AND origin = 'c'";
                    q.Parameters.AddWithValue("$t", table);
                    using var r = q.ExecuteReader(); while (r.Read()) idx.Add(r.GetString(0));
                }
                foreach (var name in idx)
                {
                    var have = new List<string>();
                    using var q = c.CreateCommand();
                    q.CommandText = "SELECT name FROM pragma_index_info($i) ORDER BY seqno";
                    q.Parameters.AddWithValue("$i", name);
                    using (var r = q.ExecuteReader()) while (r.Read()) have.Add(r.GetString(0));
                    if (have.SequenceEqual(want, StringComparer.OrdinalIgnoreCase))
                        return new SqlError(2601, $"Cannot insert duplicate key row in object 'dbo.{table}' with unique index '{(name.EndsWith("__" + table, StringComparison.OrdinalIgnoreCase) ? name[..^(table.Length + 2)] : name)}'.", 14);
                }
            }
            catch (SqliteException) { }
        }
        return new SqlError(2627, "Violation of PRIMARY KEY constraint. Cannot insert duplicate key (" + m + ").", 14);
    }

    void WriteError(TdsWriter w, SqlError e, string proc)
    {
        LastError = e.Number;
        Log.Write($"error {e.Number}: {e.Message}" + (string.IsNullOrEmpty(proc) ? "" : " in " + proc));
        w?.Message(true, e.Number, e.State, e.Severity, e.Message, proc, 1);
    }

    void Done(TdsWriter w, Frame f, int curCmd, long count, bool error = false)
    {
        if (w == null || capture != null) return;
        int status = 0x01 | (NoCount || count < 0 ? 0 : 0x10) | (error ? 0x02 : 0);
        w.Done(f.Depth == 0 ? 0xFD : 0xFF, status, curCmd, Math.Max(0, count));
    }

    /// <summary>Sends rows as a result set (or keeps them for INSERT ... EXEC).</summary>
    void SendRows(List<(string name, SqlType type)> cols, List<object[]> rows, Frame f, TdsWriter w, List<(string table, string column)> bases = null)
    {
        RowCount = rows.Count;
        if (capture != null) { capture.AddRange(rows); return; }
        if (w == null) return;
        var tds = cols.Select((c, i) => (c.name, Tds(c.type, rows, i))).ToList();
        var identity = new bool[tds.Count];
        if (bases != null) for (int i = 0; i < tds.Count; i++) if (bases[i].table != null) try { identity[i] = IsIdentity(bases[i].table, bases[i].column); } catch { }
        w.ColMetadata(tds, identity);
        if (bases != null) BrowseTokens(w, bases, cols);
        foreach (var r in rows)
        {
            w.U8(0xD1);
            for (int i = 0; i < tds.Count; i++) w.Value(tds[i].Item2, i < r.Length ? r[i] : null);
        }
        Done(w, f, 0xC1, rows.Count);
    }

    /// <summary>TABNAME and COLINFO: the base table, column and key of each column (browse mode, for SqlCommandBuilder).</summary>
    void BrowseTokens(TdsWriter w, List<(string table, string column)> bases, List<(string name, SqlType type)> cols)
    {
        var tables = bases.Where(b => b.table != null).Select(b => b.table).Distinct(StringComparer.OrdinalIgnoreCase).ToList();
        var t = new TdsWriter();
        foreach (var tb in tables) { t.U8(1); t.UsVarchar(tb); }
        w.U8(0xA4); w.U16(t.Length); w.Bytes(t.ToArray());
        var keys = new Dictionary<string, HashSet<string>>(StringComparer.OrdinalIgnoreCase);
        foreach (var tb in tables)
        {
            var set = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
            using var cmd = Conn.CreateCommand(); cmd.CommandText = "SELECT name FROM pragma_table_info(@t) WHERE pk > 0"; cmd.Parameters.AddWithValue("@t", tb);
            using (var r = cmd.ExecuteReader()) while (r.Read()) set.Add(r.GetString(0));
            keys[tb] = set;
        }
        var c = new TdsWriter();
        for (int i = 0; i < bases.Count; i++)
        {
            var (tb, col) = bases[i];
            c.U8(i + 1);
            if (tb == null) { c.U8(0); c.U8(0x04); continue; }
            int status = keys[tb].Contains(col) ? 0x08 : 0;
            bool diff = !string.Equals(col, cols[i].name, StringComparison.Ordinal);
            c.U8(tables.FindIndex(x => x.Equals(tb, StringComparison.OrdinalIgnoreCase)) + 1); c.U8(status | (diff ? 0x20 : 0));
            if (diff) c.BVarchar(col);
        }
        w.U8(0xA5); w.U16(c.Length); w.Bytes(c.ToArray());
    }

    static TdsType Tds(SqlType t, List<object[]> rows, int i)
    {
        var tt = (t ?? SqlType.Make("nvarchar")).ToTds();
        // A column typed int is sent as an 8-byte integer when one of its values leaves the int
        // range, so the client sees bigint, whereas SQL Server keeps the declared column type.
        if (tt.Code == 0x26 && tt.Size == 4 && rows.Any(r => r[i] is long l && (l > int.MaxValue || l < int.MinValue))) tt.Size = 8;
        if (tt.Code == 0xE7)
        {
            int max = 0; foreach (var r in rows) { var s = r[i] == null ? null : Conv.ToStr(r[i]); if (s != null && s.Length > max) max = s.Length; }
            if (max > 4000) tt.Plp = true;
        }
        if (tt.Code == 0xA5 && rows.Any(r => r[i] is byte[] b && b.Length > 8000)) tt.Plp = true;
        return tt;
    }

    /// <summary>Runs a query and sends its rows with the column types told by the statement, the table or the values.</summary>
    void RunQuery(string sql, Translator tr, Frame f, TdsWriter w, List<(string name, SqlType type)> hints, int curCmd = 0xC1, List<(string table, string column)> bases = null)
    {
        if (FmtOnly) sql = "SELECT * FROM (" + sql + ") LIMIT 0";
        using var cmd = Command(sql, tr, f);
        using var r = cmd.ExecuteReader();
        int n = r.FieldCount;
        var rows = new List<object[]>();
        var decl = new string[n];
        while (r.Read())
        {
            if (rows.Count == 0) for (int i = 0; i < n; i++) { try { decl[i] = r.GetDataTypeName(i); } catch { } }
            var row = new object[n];
            for (int i = 0; i < n; i++) { var v = r.GetValue(i); row[i] = v is DBNull ? null : v; }
            rows.Add(row);
        }
        if (rows.Count == 0) for (int i = 0; i < n; i++) { try { decl[i] = r.GetDataTypeName(i); } catch { } }
        var cols = new List<(string, SqlType)>();
        bool useHints = hints != null && hints.Count == n;
        for (int i = 0; i < n; i++)
        {
            string name = useHints && hints[i].name != null ? hints[i].name : r.GetName(i);
            SqlType t = useHints ? hints[i].type : null;
            if (t == null)
            {
                var d = SqlType.Parse(decl[i]);
                if (d != null && d.Kind != TypeKind.Unknown) t = d;
                if (d != null && d.Kind == TypeKind.Decimal && d.Name == "decimal" && !decl[i].Contains('('))
                {
                    int sc = 0;
                    foreach (var x in rows) if (x[i] != null) { try { sc = Math.Max(sc, (decimal.GetBits(Conv.ToDecimal(x[i]))[3] >> 16) & 0xFF); } catch { } }
                    t = new SqlType { Name = "decimal", Kind = TypeKind.Decimal, Precision = 38, Scale = Math.Min(sc, 10) };
                }
                if (decl[i] == "INTEGER" && rows.Any(x => x[i] is long l && (l > int.MaxValue || l < int.MinValue))) t = SqlType.Make("bigint");
                if (t == null || decl[i] is "INTEGER" or "REAL" or "TEXT" or "BLOB")
                {
                    var first = rows.Select(x => x[i]).FirstOrDefault(x => x != null);
                    t = first switch { long => t ?? SqlType.Make("int"), double => SqlType.Make("float"), byte[] => SqlType.Make("varbinary"), string => SqlType.Make("nvarchar"), _ => t ?? SqlType.Make("nvarchar") };
                }
            }
            cols.Add((name, t));
        }
        SendRows(cols, rows, f, w, BrowseInfo && bases != null && bases.Count == n ? bases : null);
    }

    List<(string name, SqlType type)> Hints(QueryExpression q, Translator tr)
    {
        while (q is QueryParenthesisExpression p) q = p.QueryExpression;
        if (q is BinaryQueryExpression b) return Hints(b.FirstQueryExpression, tr);
        if (q is not QuerySpecification spec || spec.SelectElements.Any(e => e is SelectSetVariable)) return null;
        return tr.SelectHints(spec);
    }

}
