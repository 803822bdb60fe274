// A stand-in for Microsoft SQL Server for this program's tests and runs.
// Conv.cs: value conversions between the wire (.NET values), SQLite storage and T-SQL types,
// and the database files of the data folder (one SQLite file per database).
using System.Globalization;
using Microsoft.Data.Sqlite;

namespace SqlServerStandIn;

public static class Conv
{
    public const string DateFormat = "yyyy-MM-dd HH:mm:ss.fff";
    static readonly CultureInfo Inv = CultureInfo.InvariantCulture;
    static readonly string[] DateFormats = {
        "yyyy-MM-dd HH:mm:ss.fff", "yyyy-MM-dd HH:mm:ss.ff", "yyyy-MM-dd HH:mm:ss.f", "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm", "yyyy-MM-dd",
        "yyyy-MM-ddTHH:mm:ss.fff", "yyyy-MM-ddTHH:mm:ss", "yyyy-MM-ddTHH:mm:ss.fffffff", "yyyy-MM-dd HH:mm:ss.fffffff",
        "yyyyMMdd", "yyyyMMdd HH:mm:ss", "yyyyMMdd HH:mm:ss.fff", "yyyyMMdd HH:mm", "dd/MM/yyyy", "dd/MM/yyyy HH:mm:ss", "dd/MM/yyyy HH:mm",
        "yyyy/MM/dd", "yyyy/MM/dd HH:mm:ss", "dd.MM.yyyy", "dd-MM-yyyy", "MM/dd/yyyy HH:mm:ss", "HH:mm:ss", "HH:mm" };

    public static bool IsNull(object v) => v == null || v is DBNull;

    /// <summary>
    /// A DateTime becomes its whole day count from 1900-01-01 with the time of day dropped, so 6 pm
    /// stays on the same day; SQL Server's datetime-to-int conversion rounds instead, counting noon
    /// and later as the next day.
    /// </summary>
    public static long ToLong(object v) => v switch
    {
        null => 0, long l => l, int i => i, short s => s, byte b => b, bool bo => bo ? 1 : 0,
        double d => (long)Math.Truncate(d), float f => (long)Math.Truncate(f), decimal m => (long)decimal.Truncate(m),
        string s => ParseLong(s), DateTime dt => (long)(dt - new DateTime(1900, 1, 1)).TotalDays,
        _ => Convert.ToInt64(v, Inv)
    };
    static long ParseLong(string s)
    {
        s = s.Trim();
        if (long.TryParse(s, NumberStyles.Integer, Inv, out var l)) return l;
        // A string with a fraction, such as '1.5', is truncated to 1 here, while SQL Server
        // refuses it for int with error 245.
        if (decimal.TryParse(s, NumberStyles.Float, Inv, out var d)) return (long)decimal.Truncate(d);
        throw new SqlError(245, $"Conversion failed when converting the varchar value '{s}' to data type int.", 16);
    }
    public static double ToDouble(object v) => v switch
    {
        null => 0, double d => d, long l => l, int i => i, decimal m => (double)m, float f => f, bool b => b ? 1 : 0,
        string s => double.Parse(s.Trim(), NumberStyles.Float, Inv), DateTime dt => (dt - new DateTime(1900, 1, 1)).TotalDays,
        _ => Convert.ToDouble(v, Inv)
    };
    public static decimal ToDecimal(object v) => v switch
    {
        null => 0, decimal m => m, long l => l, int i => i, bool b => b ? 1 : 0,
        double d => double.IsFinite(d) ? (decimal)d : 0m, float f => (decimal)f,
        string s => ParseDecimal(s), _ => Convert.ToDecimal(v, Inv)
    };
    static decimal ParseDecimal(string s)
    {
        s = s.Trim();
        if (decimal.TryParse(s, NumberStyles.Float, Inv, out var d)) return d;
        throw new SqlError(8114, $"Error converting data type varchar to numeric.", 16);
    }
    /// <summary>
    /// Any string that is neither 'true' nor a nonzero whole number gives false, 'abc' included,
    /// where SQL Server raises a conversion error for a string like 'abc'.
    /// </summary>
    public static bool ToBool(object v) => v switch
    {
        null => false, bool b => b, long l => l != 0, int i => i != 0, double d => d != 0, decimal m => m != 0,
        string s => s.Trim().Equals("true", StringComparison.OrdinalIgnoreCase) || (long.TryParse(s.Trim(), out var l2) && l2 != 0),
        _ => Convert.ToBoolean(v, Inv)
    };
    public static DateTime ToDateTime(object v)
    {
        switch (v)
        {
            case DateTime dt: return dt;
            // SQLite gives a 'yyyymmdd' literal stored in a date column numeric affinity: past
            // datetime's last day count, the number is that literal.
            case long l when l > 2958463 && DateTime.TryParseExact(l.ToString(Inv), "yyyyMMdd", Inv, DateTimeStyles.None, out var ymd): return ymd;
            case long l: return new DateTime(1900, 1, 1).AddDays(l);
            case double d: return new DateTime(1900, 1, 1).AddDays(d);
            case decimal m: return new DateTime(1900, 1, 1).AddDays((double)m);
            case string s:
                if (TryParseDate(s, out var r)) return r;
                throw new SqlError(241, "Conversion failed when converting date and/or time from character string.", 16);
        }
        return Convert.ToDateTime(v, Inv);
    }
    public static bool TryParseDate(string s, out DateTime r)
    {
        s = s.Trim();
        // Slashed dates are read day first, so '01/02/2020' is 1 February, and fr-FR is tried
        // before the invariant culture; SQL Server under its default us_english reads it month
        // first, as 2 January.
        if (DateTime.TryParseExact(s, DateFormats, Inv, DateTimeStyles.AllowWhiteSpaces, out r)) return true;
        if (DateTime.TryParse(s, CultureInfo.GetCultureInfo("fr-FR"), DateTimeStyles.AllowWhiteSpaces, out r)) return true;
        return DateTime.TryParse(s, Inv, DateTimeStyles.AllowWhiteSpaces, out r);
    }
    public static Guid ToGuid(object v) => v switch { Guid g => g, byte[] b => new Guid(b), string s => Guid.Parse(s.Trim()), _ => Guid.Parse(v.ToString()) };
    public static byte[] ToBytes(object v) => v switch
    {
        byte[] b => b, string s => System.Text.Encoding.Unicode.GetBytes(s), Guid g => g.ToByteArray(),
        long l => BitConverter.GetBytes(l).Reverse().ToArray(), _ => System.Text.Encoding.UTF8.GetBytes(ToStr(v))
    };
    public static string ToStr(object v) => v switch
    {
        null => null, string s => s, long l => l.ToString(Inv), int i => i.ToString(Inv),
        double d => FormatDouble(d), float f => FormatDouble(f), decimal m => m.ToString(Inv), bool b => b ? "1" : "0",
        DateTime dt => DateText(dt), Guid g => g.ToString().ToUpperInvariant(),
        byte[] b => System.Text.Encoding.Unicode.GetString(b), _ => Convert.ToString(v, Inv)
    };
    /// <summary>
    /// Whole values under 1e15 print without an exponent, so 1234567.0 gives '1234567'; SQL
    /// Server's default float-to-string conversion keeps six digits and gives '1.23457e+006'.
    /// </summary>
    static string FormatDouble(double d) => d == Math.Floor(d) && Math.Abs(d) < 1e15 ? d.ToString("0", Inv) : d.ToString("G15", Inv);

    /// <summary>A date as stored: SQL Server's datetime precision (1/300 s), so values read back and sent again compare equal.</summary>
    public static string DateText(DateTime dt)
    {
        long t300 = (long)Math.Round(dt.TimeOfDay.TotalMilliseconds * 0.3);
        return dt.Date.AddMilliseconds(Math.Round(t300 / 0.3)).ToString(DateFormat, Inv);
    }

    /// <summary>A smalldatetime as SQL Server stores it: to the minute, 29.998 s and below rounded down.</summary>
    public static DateTime SmallDate(DateTime dt)
    {
        var m = new DateTime(dt.Year, dt.Month, dt.Day, dt.Hour, dt.Minute, 0);
        return (dt - m).TotalMilliseconds >= 29998.5 ? m.AddMinutes(1) : m;
    }

    /// <summary>A .NET value as SQLite stores it.</summary>
    public static object ToSqlite(object v) => v switch
    {
        null => DBNull.Value, DBNull => DBNull.Value, bool b => b ? 1L : 0L, int i => (long)i, short s => (long)s, byte by => (long)by,
        decimal m => (double)m, float f => (double)f, DateTime dt => DateText(dt), Guid g => g.ToString().ToUpperInvariant(),
        _ => v
    };

    /// <summary>A value converted to a declared T-SQL type, in SQLite's storage form.</summary>
    public static object Coerce(object v, SqlType t)
    {
        if (IsNull(v) || t == null) return IsNull(v) ? null : (v is DBNull ? null : ToSqlite(v) is DBNull ? null : ToSqlite(v));
        switch (t.Kind)
        {
            // There is no range check, so 300 coerced to tinyint stays 300, where SQL Server
            // raises an arithmetic overflow error.
            case TypeKind.Int: return t.Name == "bit" ? (ToBool(v) ? 1L : 0L) : ToLong(v);
            // The rounded value is stored as a double, so digits beyond about 15 significant ones
            // are lost, unlike SQL Server's exact decimal storage.
            case TypeKind.Decimal: { var d = ToDecimal(v); if (t.Scale >= 0) d = Math.Round(d, t.Scale, MidpointRounding.AwayFromZero); return (double)d; }
            case TypeKind.Float: return ToDouble(v);
            // time, datetime2 and datetimeoffset all become datetime text with a date part and
            // 1/300 s steps; in SQL Server time holds no date, datetime2 keeps 100 ns and
            // datetimeoffset keeps its offset.
            case TypeKind.Date:
                { var dt = ToDateTime(v); if (t.Name == "date") dt = dt.Date; if (t.Name == "smalldatetime") dt = SmallDate(dt); return DateText(dt); }
            case TypeKind.String:
                {
                    var s = ToStr(v);
                    if (t.Length > 0 && s.Length > t.Length) s = s.Substring(0, t.Length);
                    return s;
                }
            case TypeKind.Guid: return ToGuid(v).ToString().ToUpperInvariant();
            case TypeKind.Binary: return ToBytes(v);
        }
        return ToSqlite(v);
    }
}

public enum TypeKind { Unknown, Int, Decimal, Float, Date, String, Binary, Guid }

/// <summary>A T-SQL data type by name, length, precision and scale.</summary>
public sealed class SqlType
{
    public string Name = "";
    public int Length = -1;
    public int Precision = 18, Scale = 0;
    public TypeKind Kind;

    public static SqlType Parse(string decl)
    {
        if (string.IsNullOrWhiteSpace(decl)) return null;
        decl = decl.Trim().ToLowerInvariant().Replace("[", "").Replace("]", "");
        string name = decl, args = null;
        int p = decl.IndexOf('(');
        if (p >= 0) { name = decl[..p].Trim(); int q = decl.IndexOf(')', p); args = q > p ? decl[(p + 1)..q] : decl[(p + 1)..]; }
        name = name.Replace(" identity", "").Trim();
        if (name.StartsWith("dbo.")) name = name[4..];
        var t = Make(name);
        if (decl == "integer") t.Length = -2;   // an INTEGER PRIMARY KEY (identity) column: its declared type is kept in __identity
        if (args != null)
        {
            var parts = args.Split(',');
            if (t.Kind == TypeKind.Decimal)
            {
                if (int.TryParse(parts[0].Trim(), out var pr)) t.Precision = pr;
                t.Scale = parts.Length > 1 && int.TryParse(parts[1].Trim(), out var sc) ? sc : 0;
            }
            else if (parts[0].Trim() == "max") t.Length = -1;
            else if (int.TryParse(parts[0].Trim(), out var len)) t.Length = len;
        }
        return t;
    }

    public static SqlType Make(string name)
    {
        var t = new SqlType { Name = name };
        switch (name)
        {
            case "int": case "integer": case "bigint": case "smallint": case "tinyint": case "bit": t.Kind = TypeKind.Int; if (name == "integer") t.Name = "int"; break;
            case "decimal": case "numeric": case "dec": t.Kind = TypeKind.Decimal; t.Name = "decimal"; break;
            case "money": t.Kind = TypeKind.Decimal; t.Precision = 19; t.Scale = 4; break;
            case "smallmoney": t.Kind = TypeKind.Decimal; t.Precision = 10; t.Scale = 4; break;
            case "float": case "real": case "double": t.Kind = TypeKind.Float; break;
            case "datetime": case "smalldatetime": case "date": case "datetime2": case "datetimeoffset": case "time": t.Kind = TypeKind.Date; break;
            case "char": case "varchar": case "nchar": case "nvarchar": case "text": case "ntext": case "xml": case "sysname": case "character": t.Kind = TypeKind.String; if (name == "sysname") { t.Name = "nvarchar"; t.Length = 128; } break;
            case "varbinary": case "binary": case "image": case "timestamp": case "rowversion": t.Kind = TypeKind.Binary; break;
            case "uniqueidentifier": t.Kind = TypeKind.Guid; break;
            case "text_affinity": t.Kind = TypeKind.String; t.Name = "nvarchar"; break;
            default:
                if (name.Contains("int")) { t.Kind = TypeKind.Int; t.Name = "int"; }
                else if (name.Contains("char") || name.Contains("text") || name.Contains("clob")) { t.Kind = TypeKind.String; t.Name = "nvarchar"; }
                else if (name.Contains("real") || name.Contains("floa") || name.Contains("doub")) { t.Kind = TypeKind.Float; t.Name = "float"; }
                else if (name.Contains("num")) { t.Kind = TypeKind.Decimal; t.Name = "decimal"; t.Scale = 4; }
                else if (name.Contains("blob")) { t.Kind = TypeKind.Binary; t.Name = "varbinary"; }
                else t.Kind = TypeKind.Unknown;
                break;
        }
        return t;
    }

    public override string ToString() => Kind == TypeKind.Decimal && Name == "decimal" ? $"decimal({Precision},{Scale})" : Length > 0 ? $"{Name}({Length})" : Name;

    /// <summary>The TDS type a result column of this type is sent as.</summary>
    public TdsType ToTds()
    {
        switch (Name)
        {
            case "tinyint": return new TdsType { Code = 0x26, Size = 1 };
            case "smallint": return new TdsType { Code = 0x26, Size = 2 };
            case "int": return new TdsType { Code = 0x26, Size = 4 };
            case "bigint": return new TdsType { Code = 0x26, Size = 8 };
            case "bit": return new TdsType { Code = 0x68, Size = 1 };
            case "float": return new TdsType { Code = 0x6D, Size = 8 };
            case "real": return new TdsType { Code = 0x6D, Size = 4 };
            case "datetime": case "datetime2": case "datetimeoffset": return new TdsType { Code = 0x6F, Size = 8 };
            case "smalldatetime": return new TdsType { Code = 0x6F, Size = 8 };
            case "date": return new TdsType { Code = 0x28 };
            case "uniqueidentifier": return new TdsType { Code = 0x24, Size = 16 };
        }
        switch (Kind)
        {
            case TypeKind.Decimal: return new TdsType { Code = 0x6C, Precision = (byte)Math.Clamp(Precision, 1, 38), Scale = (byte)Math.Clamp(Scale, 0, 38) };
            case TypeKind.Binary: return new TdsType { Code = 0xA5, Size = 8000 };
            case TypeKind.Int: return new TdsType { Code = 0x26, Size = 4 };
            case TypeKind.Float: return new TdsType { Code = 0x6D, Size = 8 };
            case TypeKind.Date: return new TdsType { Code = 0x6F, Size = 8 };
            case TypeKind.Guid: return new TdsType { Code = 0x24, Size = 16 };
        }
        return new TdsType { Code = 0xE7, Size = 8000 };
    }
}

public sealed class SqlError : Exception
{
    public int Number, Severity, State = 1;
    public SqlError(int number, string message, int severity = 16, int state = 1) : base(message) { Number = number; Severity = severity; State = state; }
}

/// <summary>The database files of the data folder, and msdb's backup history.</summary>
public static class Databases
{
    public static string Dir;
    static readonly object gate = new();

    public static void Init(string dir)
    {
        Dir = dir;
        foreach (var name in new[] { "master", "msdb", "tempdb", "model" })
            if (!Exists(name)) Create(name);
        using var c = Open("msdb");
        Exec(c, "CREATE TABLE IF NOT EXISTS backupmediafamily (media_set_id INTEGER PRIMARY KEY AUTOINCREMENT, physical_device_name nvarchar(260) COLLATE NOCASE, device_type int)");
        Exec(c, "CREATE TABLE IF NOT EXISTS backupset (backup_set_id INTEGER PRIMARY KEY AUTOINCREMENT, media_set_id int, database_name nvarchar(128) COLLATE NOCASE, name nvarchar(128) COLLATE NOCASE, description nvarchar(255) COLLATE NOCASE, type char(1) COLLATE NOCASE, backup_start_date datetime, backup_finish_date datetime, backup_size decimal(20,0), server_name nvarchar(128) COLLATE NOCASE, user_name nvarchar(128) COLLATE NOCASE, recovery_model nvarchar(60) COLLATE NOCASE)");
        try { Exec(c, "ALTER TABLE backupset ADD COLUMN is_copy_only bit NOT NULL DEFAULT 0"); } catch (SqliteException) { }
        Exec(c, "CREATE TABLE IF NOT EXISTS restorehistory (restore_history_id INTEGER PRIMARY KEY AUTOINCREMENT, restore_date datetime, destination_database_name nvarchar(128) COLLATE NOCASE, backup_set_id int)");
    }

    static void Exec(SqliteConnection c, string sql) { using var cmd = c.CreateCommand(); cmd.CommandText = sql; cmd.ExecuteNonQuery(); }

    public static string FileOf(string name)
    {
        foreach (var f in Directory.GetFiles(Dir, "*.db"))
            if (string.Equals(Path.GetFileNameWithoutExtension(f), name, StringComparison.OrdinalIgnoreCase)) return f;
        return Path.Combine(Dir, name + ".db");
    }
    public static string NameOf(string name) => Path.GetFileNameWithoutExtension(FileOf(name));
    public static bool Exists(string name) => !string.IsNullOrEmpty(name) && File.Exists(FileOf(name));

    public static SqliteConnection Open(string name)
    {
        var c = new SqliteConnection(new SqliteConnectionStringBuilder { DataSource = FileOf(name), Pooling = false, DefaultTimeout = 30 }.ToString());
        c.Open();
        Exec(c, "PRAGMA busy_timeout=10000; PRAGMA journal_mode=WAL; PRAGMA synchronous=NORMAL;");
        return c;
    }

    public static void Create(string name)
    {
        lock (gate)
        {
            if (Exists(name)) throw new SqlError(1801, $"Database '{name}' already exists. Choose a different database name.");
            using var c = Open(name);
            Exec(c, "CREATE TABLE IF NOT EXISTS __modules (name TEXT COLLATE NOCASE PRIMARY KEY, type TEXT, definition TEXT, create_date TEXT)");
            Exec(c, "CREATE TABLE IF NOT EXISTS __identity (tbl TEXT COLLATE NOCASE PRIMARY KEY, col TEXT COLLATE NOCASE, seed INTEGER, incr INTEGER, type TEXT)");
            Exec(c, "CREATE TABLE IF NOT EXISTS __info (key TEXT PRIMARY KEY, value TEXT)");
            Exec(c, $"INSERT OR REPLACE INTO __info VALUES ('create_date', '{Conv.DateText(DateTime.Now)}')");
            Exec(c, $"INSERT OR REPLACE INTO __info VALUES ('name', '{name.Replace("'", "''")}')");
        }
    }

    public static void Drop(string name)
    {
        SqliteConnection.ClearAllPools();
        foreach (var suffix in new[] { "", "-wal", "-shm" }) { var f = FileOf(name) + suffix; if (File.Exists(f)) File.Delete(f); }
    }

    public static List<string> List()
    {
        var fixedOrder = new[] { "master", "tempdb", "model", "msdb" };
        var names = Directory.GetFiles(Dir, "*.db").Select(f => Path.GetFileNameWithoutExtension(f)).ToList();
        return fixedOrder.Where(names.Contains).Concat(names.Where(n => !fixedOrder.Contains(n)).OrderBy(n => n)).ToList();
    }
}
