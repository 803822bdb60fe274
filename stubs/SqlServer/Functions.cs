// A stand-in for Microsoft SQL Server for this program's tests and runs.
// Functions.cs: T-SQL built-in functions (rendered to SQLite or supplied as SQLite functions),
// and the system views (sys.databases, sysobjects, INFORMATION_SCHEMA...) answered from the
// stand-in's own state.
using System.Globalization;
using System.Text;
using System.Text.RegularExpressions;
using Microsoft.Data.Sqlite;
using Microsoft.SqlServer.TransactSql.ScriptDom;

namespace SqlServerStandIn;

public static class Functions
{
    static readonly CultureInfo Inv = CultureInfo.InvariantCulture;

    public static string DatePart(ScalarExpression e)
    {
        string p = e switch
        {
            ColumnReferenceExpression c => c.MultiPartIdentifier.Identifiers[^1].Value,
            StringLiteral s => s.Value,
            _ => e.FirstTokenIndex >= 0 ? e.ScriptTokenStream[e.FirstTokenIndex].Text : "day"
        };
        return NormPart(p);
    }
    static string NormPart(string p) => p.ToLowerInvariant() switch
    {
        "year" or "yy" or "yyyy" => "year", "quarter" or "qq" or "q" => "quarter", "month" or "mm" or "m" => "month",
        "dayofyear" or "dy" or "y" => "dayofyear", "day" or "dd" or "d" => "day", "week" or "wk" or "ww" => "week",
        "weekday" or "dw" or "w" => "weekday", "hour" or "hh" => "hour", "minute" or "mi" or "n" => "minute",
        "second" or "ss" or "s" => "second", "millisecond" or "ms" => "millisecond", var x => x
    };

    public static string Render(Translator t, FunctionCall fc)
    {
        string name = fc.FunctionName.Value.ToLowerInvariant();
        var a = fc.Parameters;
        string A(int i) => t.Render(a[i]);
        string All() => string.Join(", ", a.Select(t.Render));
        string over = fc.OverClause != null ? " " + t.Render(fc.OverClause) : "";
        if (fc.CallTarget is MultiPartIdentifierCallTarget || t.IsUserFunction(name))
        {
            if (t.IsUserFunction(name)) return $"tsql_udf({Translator.Lit(name)}{(a.Count > 0 ? ", " + All() : "")})";
        }
        switch (name)
        {
            // SYSDATETIMEOFFSET renders the same as GETDATE here, so the result carries no
            // time-zone offset, whereas SQL Server returns a datetimeoffset value.
            case "getdate": case "sysdatetime": case "current_timestamp": case "sysdatetimeoffset": return "getdate()";
            case "getutcdate": case "sysutcdatetime": return "getutcdate()";
            case "dateadd": return $"tsql_dateadd('{DatePart(a[0])}', {A(1)}, {A(2)})";
            case "datediff": return $"tsql_datediff('{DatePart(a[0])}', {A(1)}, {A(2)})";
            case "datepart": return $"tsql_datepart('{DatePart(a[0])}', {A(1)})";
            case "datename": return $"tsql_datename('{DatePart(a[0])}', {A(1)})";
            case "year": case "month": case "day": return $"tsql_datepart('{name}', {A(0)})";
            case "isnull": return $"ifnull({A(0)}, {A(1)})";
            case "len": return $"tsql_len({A(0)})";
            case "substring": return $"substr({A(0)}, {A(1)}, {A(2)})";
            case "count_big": return "count(" + (fc.UniqueRowFilter == UniqueRowFilter.Distinct ? "DISTINCT " : "") + (a.Count == 0 ? "*" : All()) + ")" + over;
            case "count": case "sum": case "avg": case "min": case "max":
                return name + "(" + (fc.UniqueRowFilter == UniqueRowFilter.Distinct ? "DISTINCT " : "") + (a.Count == 0 ? "*" : All()) + ")" + over;
            case "row_number": case "rank": case "dense_rank": case "ntile": case "lag": case "lead": case "first_value": case "last_value":
                return name + "(" + All() + ")" + over;
            case "string_agg": return $"group_concat({A(0)}, {A(1)})";
            case "scope_identity": return t.Param("@@scope_identity");
            case "error_message": case "error_number": case "error_severity": case "error_state": case "error_line": case "error_procedure":
                return t.Param("@@" + name);
            case "user_name": case "suser_sname": case "suser_name": case "current_user": case "system_user": case "original_login": case "session_user":
                return t.Param("@@user_name");
            case "db_name" when a.Count == 0: return t.Param("@@db_name");
            case "host_name": return Translator.Lit(Environment.MachineName);
            case "app_name": return t.Param("@@app_name");
            // These answer 1 whatever the arguments, so every membership and permission check
            // passes, and identity seed and increment always read as 1; SQL Server looks up the
            // real values.
            case "has_dbaccess": case "is_member": case "is_srvrolemember": case "has_perms_by_name": case "ident_seed": case "ident_incr": return "1";
            case "abs": case "coalesce": case "nullif": case "ltrim": case "rtrim": case "trim": case "unicode": case "ifnull":
                return name + "(" + All() + ")";
            case "ascii": return $"unicode({A(0)})";
            case "char": case "nchar": return $"char({A(0)})";
            case "upper": case "lower": case "replace": case "charindex": case "round": case "floor": case "ceiling": case "power": case "sqrt":
            case "sign": case "exp": case "log": case "log10": case "pi": case "square": case "str": case "space": case "replicate": case "reverse":
            case "stuff": case "newid": case "rand": case "ident_current": case "object_id": case "object_name": case "db_name": case "db_id":
            case "isnumeric": case "isdate": case "concat": case "eomonth": case "datefromparts": case "format": case "checksum": case "binary_checksum":
            case "quotename": case "serverproperty": case "col_length": case "datalength": case "patindex": case "databasepropertyex": case "concat_ws":
            case "user_id": case "suser_id": case "suser_sid": case "schema_id": case "schema_name": case "type_name": case "newsequentialid":
            case "objectproperty": case "columnproperty": case "indexproperty": case "left": case "right": case "choose":
                return "tsql_" + name + "(" + All() + ")";
        }
        return name + "(" + All() + ")" + over;
    }

    public static SqlType Infer(Translator t, FunctionCall fc)
    {
        string name = fc.FunctionName.Value.ToLowerInvariant();
        var a = fc.Parameters;
        SqlType Arg(int i) => i < a.Count ? t.Infer(a[i]) : null;
        if (t.IsUserFunction(name)) return t.UserFunctionType(name);
        switch (name)
        {
            case "getdate": case "sysdatetime": case "getutcdate": case "sysutcdatetime": case "eomonth": case "datefromparts": case "current_timestamp": return SqlType.Make("datetime");
            case "dateadd": return Arg(2)?.Kind == TypeKind.Date ? Arg(2) : SqlType.Make("datetime");
            case "datediff": case "datepart": case "year": case "month": case "day": case "len": case "charindex": case "datalength": case "patindex":
            case "isnumeric": case "isdate": case "object_id": case "db_id": case "count": case "row_number": case "rank": case "dense_rank": case "ntile":
            case "error_number": case "error_severity": case "error_state": case "error_line": case "ascii": case "unicode": case "checksum": case "binary_checksum":
            case "col_length": case "user_id": case "schema_id": case "objectproperty": case "columnproperty": case "sign":
                return SqlType.Make("int");
            case "count_big": return SqlType.Make("bigint");
            case "scope_identity": case "ident_current": return new SqlType { Name = "decimal", Kind = TypeKind.Decimal, Precision = 38, Scale = 0 };
            case "sum": { var x = Arg(0); if (x == null) return null; if (x.Kind == TypeKind.Int) return SqlType.Make(x.Name == "bigint" ? "bigint" : "int"); if (x.Kind == TypeKind.Decimal) return new SqlType { Name = "decimal", Kind = TypeKind.Decimal, Precision = 38, Scale = x.Scale }; return x; }
            case "avg": { var x = Arg(0); if (x == null) return null; if (x.Kind == TypeKind.Int) return SqlType.Make(x.Name == "bigint" ? "bigint" : "int"); if (x.Kind == TypeKind.Decimal) return new SqlType { Name = "decimal", Kind = TypeKind.Decimal, Precision = 38, Scale = Math.Max(6, x.Scale) }; return x; }
            case "min": case "max": case "abs": case "round": case "floor": case "ceiling": case "first_value": case "last_value": case "lag": case "lead": return Arg(0);
            case "isnull": case "coalesce": return Arg(0) ?? Arg(1);
            case "newid": case "newsequentialid": return SqlType.Make("uniqueidentifier");
            case "rand": case "power": case "sqrt": case "exp": case "log": case "log10": case "pi": case "square": return SqlType.Make("float");
            case "upper": case "lower": case "ltrim": case "rtrim": case "trim": case "substring": case "replace": case "left": case "right": case "str": case "space":
            case "replicate": case "reverse": case "stuff": case "concat": case "concat_ws": case "format": case "quotename": case "db_name": case "object_name": case "user_name":
            case "suser_sname": case "host_name": case "app_name": case "error_message": case "error_procedure": case "datename": case "char": case "nchar": case "string_agg":
            case "schema_name": case "type_name": case "suser_name":
                return SqlType.Make("nvarchar");
        }
        return null;
    }

    // ------------------------------------------------------------------ SQLite functions
    static object N(object v) => v is DBNull ? null : v;
    static object R(object v) => v ?? DBNull.Value;

    static readonly System.Collections.Concurrent.ConcurrentDictionary<(string, char), Regex> likeCache = new();

    /// <summary>T-SQL LIKE: case-insensitive (accents too, as the NOCASE collation here), with [] classes.</summary>
    static object Like(object pattern, object value, char escape)
    {
        if (pattern == null || value == null) return null;
        string p = Conv.ToStr(pattern);
        var rx = likeCache.GetOrAdd((p, escape), k =>
        {
            var sb = new StringBuilder("^");
            for (int i = 0; i < k.Item1.Length; i++)
            {
                char ch = k.Item1[i];
                if (ch == k.Item2 && i + 1 < k.Item1.Length) { sb.Append(Regex.Escape(k.Item1[++i].ToString())); continue; }
                if (ch == '%') sb.Append("[\\s\\S]*"); else if (ch == '_') sb.Append("[\\s\\S]");
                else if (ch == '[')
                {
                    int j = k.Item1.IndexOf(']', i + 1);
                    if (j < 0) { sb.Append("\\["); continue; }
                    string cls = k.Item1.Substring(i + 1, j - i - 1);
                    sb.Append('[').Append(cls.StartsWith("^") ? "^" + cls.Substring(1).Replace("\\", "\\\\") : cls.Replace("\\", "\\\\")).Append(']');
                    i = j;
                }
                else sb.Append(Regex.Escape(ch.ToString()));
            }
            sb.Append("$");
            return new Regex(sb.ToString(), RegexOptions.IgnoreCase | RegexOptions.CultureInvariant | RegexOptions.Singleline);
        });
        return rx.IsMatch(Conv.ToStr(value)) ? 1L : 0L;
    }

    public static void Register(SqliteConnection c, Session s)
    {
        c.CreateCollation("NOCASE", (x, y) => string.CompareOrdinal(x.ToLowerInvariant(), y.ToLowerInvariant()));
        c.CreateFunction<object, object, object>("like", (p, v) => R(Like(N(p), N(v), '\0')), true);
        c.CreateFunction<object, object, object, object>("like", (p, v, e) => R(Like(N(p), N(v), (Conv.ToStr(N(e)) ?? "\0").FirstOrDefault())), true);
        void F(string name, Func<object[], object> f) => c.CreateFunction<object>(name, args => R(f(args.Select(N).ToArray())), false);
        F("tsql_undo_on", _ => s.UndoOn ? 1L : 0L);
        F("tsql_undo_log", a => { s.UndoLog(a); return null; });
        F("getdate", _ => Conv.DateText(DateTime.Now));
        F("getutcdate", _ => Conv.DateText(DateTime.UtcNow));
        F("tsql_dt", a => a[0] == null ? null : Conv.DateText(Conv.ToDateTime(a[0])));
        F("tsql_add", a => Add(a[0], a[1]));
        F("tsql_div", a =>
        {
            if (a[0] == null || a[1] == null) return null;
            double d = Conv.ToDouble(a[1]); if (d == 0) throw new SqlError(8134, "Divide by zero error encountered.");
            return Conv.ToDouble(a[0]) / d;
        });
        F("tsql_cast", a => Cast(a[0], SqlType.Parse((string)a[1]), a[2] == null ? -1 : (int)Conv.ToLong(a[2]), Conv.ToLong(a[3]) != 0));
        F("tsql_dateadd", a =>
        {
            if (a[1] == null || a[2] == null) return null;
            var d = Conv.ToDateTime(a[2]); double n = Conv.ToDouble(a[1]); int i = (int)Math.Truncate(n);
            d = ((string)a[0]) switch
            {
                "year" => d.AddYears(i), "quarter" => d.AddMonths(3 * i), "month" => d.AddMonths(i), "week" => d.AddDays(7 * i),
                "hour" => d.AddHours(i), "minute" => d.AddMinutes(i), "second" => d.AddSeconds(i), "millisecond" => d.AddMilliseconds(i),
                "day" when a[1] is double => d.AddDays(n), _ => d.AddDays(i)
            };
            return Conv.DateText(d);
        });
        F("tsql_datediff", a =>
        {
            if (a[1] == null || a[2] == null) return null;
            var x = Conv.ToDateTime(a[1]); var y = Conv.ToDateTime(a[2]);
            return ((string)a[0]) switch
            {
                "year" => (long)(y.Year - x.Year), "quarter" => (long)((y.Year * 4 + (y.Month - 1) / 3) - (x.Year * 4 + (x.Month - 1) / 3)),
                "month" => (long)((y.Year * 12 + y.Month) - (x.Year * 12 + x.Month)),
                "week" => (long)((y.Date.AddDays(-(int)y.DayOfWeek) - x.Date.AddDays(-(int)x.DayOfWeek)).TotalDays / 7),
                "hour" => (long)(Trunc(y, TimeSpan.TicksPerHour) - Trunc(x, TimeSpan.TicksPerHour)) / TimeSpan.TicksPerHour,
                "minute" => (long)(Trunc(y, TimeSpan.TicksPerMinute) - Trunc(x, TimeSpan.TicksPerMinute)) / TimeSpan.TicksPerMinute,
                "second" => (long)(Trunc(y, TimeSpan.TicksPerSecond) - Trunc(x, TimeSpan.TicksPerSecond)) / TimeSpan.TicksPerSecond,
                "millisecond" => (long)(y - x).TotalMilliseconds,
                _ => (long)(y.Date - x.Date).TotalDays
            };
        });
        F("tsql_datepart", a => a[1] == null ? null : (object)DatePartOf((string)a[0], Conv.ToDateTime(a[1])));
        F("tsql_datename", a =>
        {
            if (a[1] == null) return null; var d = Conv.ToDateTime(a[1]);
            return ((string)a[0]) switch { "month" => d.ToString("MMMM", Inv), "weekday" => d.DayOfWeek.ToString(), _ => DatePartOf((string)a[0], d).ToString(Inv) };
        });
        F("tsql_len", a => a[0] == null ? null : (object)(long)Conv.ToStr(a[0]).TrimEnd(' ').Length);
        // Every string counts two bytes per character and every value that is neither binary nor
        // string counts eight bytes, unlike SQL Server, where varchar uses one byte per character
        // and int takes four.
        F("tsql_datalength", a => a[0] == null ? null : a[0] is byte[] b ? b.Length : a[0] is string s1 ? (long)s1.Length * 2 : (object)8L);
        F("tsql_charindex", a =>
        {
            if (a[0] == null || a[1] == null) return null;
            string needle = Conv.ToStr(a[0]), hay = Conv.ToStr(a[1]); int start = a.Length > 2 && a[2] != null ? Math.Max(1, (int)Conv.ToLong(a[2])) : 1;
            if (start > hay.Length) return 0L;
            return (long)(hay.IndexOf(needle, start - 1, StringComparison.OrdinalIgnoreCase) + 1);
        });
        F("tsql_patindex", a =>
        {
            if (a[0] == null || a[1] == null) return null;
            // Trimming the % signs lets a pattern such as 'ab%' match anywhere in the text,
            // whereas SQL Server anchors a pattern without a leading % to the start.
            string pat = Conv.ToStr(a[0]); var rx = LikeRegex(pat.Trim('%'));
            var m = Regex.Match(Conv.ToStr(a[1]), rx, RegexOptions.IgnoreCase);
            return m.Success ? (long)(m.Index + 1) : 0L;
        });
        F("tsql_replace", a => a[0] == null || a[1] == null || a[2] == null ? null : Conv.ToStr(a[1]).Length == 0 ? Conv.ToStr(a[0]) :
            Regex.Replace(Conv.ToStr(a[0]), Regex.Escape(Conv.ToStr(a[1])), Conv.ToStr(a[2]).Replace("$", "$$"), RegexOptions.IgnoreCase));
        F("tsql_upper", a => a[0] == null ? null : Conv.ToStr(a[0]).ToUpperInvariant());
        F("tsql_lower", a => a[0] == null ? null : Conv.ToStr(a[0]).ToLowerInvariant());
        F("tsql_left", a => a[0] == null || a[1] == null ? null : Left(Conv.ToStr(a[0]), (int)Conv.ToLong(a[1])));
        F("tsql_right", a =>
        {
            if (a[0] == null || a[1] == null) return null; var s1 = Conv.ToStr(a[0]); int n = (int)Conv.ToLong(a[1]);
            return n >= s1.Length ? s1 : s1.Substring(s1.Length - Math.Max(0, n));
        });
        F("tsql_round", a =>
        {
            if (a[0] == null) return null; int n = a.Length > 1 ? (int)Conv.ToLong(a[1]) : 0; bool trunc = a.Length > 2 && a[2] != null && Conv.ToLong(a[2]) != 0;
            decimal d = Conv.ToDecimal(a[0]);
            decimal f = 1; for (int i = 0; i < Math.Abs(n); i++) f *= 10;
            decimal r = n >= 0 ? (trunc ? decimal.Truncate(d * f) / f : Math.Round(d, Math.Min(n, 28), MidpointRounding.AwayFromZero))
                               : (trunc ? decimal.Truncate(d / f) * f : Math.Round(d / f, MidpointRounding.AwayFromZero) * f);
            return a[0] is long ? (object)(long)r : (double)r;
        });
        F("tsql_floor", a => a[0] == null ? null : a[0] is long ? a[0] : Math.Floor(Conv.ToDouble(a[0])));
        F("tsql_ceiling", a => a[0] == null ? null : a[0] is long ? a[0] : Math.Ceiling(Conv.ToDouble(a[0])));
        F("tsql_power", a => a[0] == null || a[1] == null ? null : Math.Pow(Conv.ToDouble(a[0]), Conv.ToDouble(a[1])));
        F("tsql_sqrt", a => a[0] == null ? null : Math.Sqrt(Conv.ToDouble(a[0])));
        F("tsql_square", a => a[0] == null ? null : Conv.ToDouble(a[0]) * Conv.ToDouble(a[0]));
        F("tsql_sign", a => a[0] == null ? null : (long)Math.Sign(Conv.ToDouble(a[0])));
        F("tsql_exp", a => a[0] == null ? null : Math.Exp(Conv.ToDouble(a[0])));
        // Only the first argument is used, so a base given as LOG's second argument is ignored:
        // LOG(8, 2) gives the natural log of 8 rather than SQL Server's 3.
        F("tsql_log", a => a[0] == null ? null : Math.Log(Conv.ToDouble(a[0])));
        F("tsql_log10", a => a[0] == null ? null : Math.Log10(Conv.ToDouble(a[0])));
        F("tsql_pi", _ => Math.PI);
        F("tsql_str", a =>
        {
            if (a[0] == null) return null; int len = a.Length > 1 ? (int)Conv.ToLong(a[1]) : 10; int dec = a.Length > 2 ? (int)Conv.ToLong(a[2]) : 0;
            var s1 = Math.Round(Conv.ToDecimal(a[0]), dec, MidpointRounding.AwayFromZero).ToString("F" + dec, Inv);
            return s1.Length > len ? new string('*', len) : s1.PadLeft(len);
        });
        F("tsql_space", a => a[0] == null ? null : new string(' ', Math.Max(0, (int)Conv.ToLong(a[0]))));
        F("tsql_replicate", a => a[0] == null || a[1] == null ? null : string.Concat(Enumerable.Repeat(Conv.ToStr(a[0]), Math.Max(0, (int)Conv.ToLong(a[1])))));
        F("tsql_reverse", a => a[0] == null ? null : new string(Conv.ToStr(a[0]).Reverse().ToArray()));
        F("tsql_stuff", a =>
        {
            if (a[0] == null) return null; var s1 = Conv.ToStr(a[0]); int st = (int)Conv.ToLong(a[1]) - 1; int len = (int)Conv.ToLong(a[2]);
            // A start one past the end appends the replacement here, while SQL Server returns NULL
            // when start exceeds the string's length.
            if (st < 0 || st > s1.Length) return null;
            return s1.Substring(0, st) + Conv.ToStr(a[3] ?? "") + (st + len < s1.Length ? s1.Substring(st + len) : "");
        });
        F("tsql_newid", _ => Guid.NewGuid().ToString().ToUpperInvariant());
        // Values come from Guid.NewGuid, so they are random and not increasing like SQL Server's
        // NEWSEQUENTIALID values.
        F("tsql_newsequentialid", _ => Guid.NewGuid().ToString().ToUpperInvariant());
        F("tsql_rand", _ => Random.Shared.NextDouble());
        // Parsing with NumberStyles.Float rejects text such as '$5' or '1,000', which SQL Server's
        // ISNUMERIC counts as numeric.
        F("tsql_isnumeric", a => a[0] == null ? 0L : a[0] is long || a[0] is double ? 1L : decimal.TryParse(Conv.ToStr(a[0]).Trim(), NumberStyles.Float, Inv, out _) ? 1L : 0L);
        F("tsql_isdate", a => a[0] == null ? 0L : a[0] is string s1 && Conv.TryParseDate(s1, out _) ? 1L : 0L);
        F("tsql_concat", a => string.Concat(a.Select(x => x == null ? "" : Conv.ToStr(x))));
        F("tsql_concat_ws", a => string.Join(Conv.ToStr(a[0]) ?? "", a.Skip(1).Where(x => x != null).Select(Conv.ToStr)));
        F("tsql_choose", a => { int i = (int)Conv.ToLong(a[0]); return i >= 1 && i < a.Length ? a[i] : null; });
        F("tsql_eomonth", a => { if (a[0] == null) return null; var d = Conv.ToDateTime(a[0]); d = new DateTime(d.Year, d.Month, 1).AddMonths(1 + (a.Length > 1 ? (int)Conv.ToLong(a[1]) : 0)).AddDays(-1); return Conv.DateText(d); });
        F("tsql_datefromparts", a => a.Any(x => x == null) ? null : Conv.DateText(new DateTime((int)Conv.ToLong(a[0]), (int)Conv.ToLong(a[1]), (int)Conv.ToLong(a[2]))));
        F("tsql_format", a =>
        {
            if (a[0] == null) return null; string f = Conv.ToStr(a[1]); var culture = a.Length > 2 && a[2] != null ? CultureInfo.GetCultureInfo(Conv.ToStr(a[2])) : CultureInfo.GetCultureInfo("en-US");
            if (a[0] is string s1 && Conv.TryParseDate(s1, out var d)) return d.ToString(f, culture);
            return Conv.ToDecimal(a[0]).ToString(f, culture);
        });
        // string.GetHashCode is seeded per process in .NET, so these checksums change between
        // runs, unlike SQL Server's, which stay the same for the same input.
        F("tsql_checksum", a => (long)string.Join("|", a.Select(x => Conv.ToStr(x) ?? "")).ToUpperInvariant().GetHashCode());
        F("tsql_binary_checksum", a => (long)string.Join("|", a.Select(x => Conv.ToStr(x) ?? "")).GetHashCode());
        F("tsql_quotename", a => a[0] == null ? null : "[" + Conv.ToStr(a[0]).Replace("]", "]]") + "]");
        F("tsql_serverproperty", a => (Conv.ToStr(a[0]) ?? "").ToLowerInvariant() switch
        {
            "productversion" => "10.50.1600.1", "productlevel" => "RTM", "edition" => "Express Edition", "engineedition" => 4L, "servername" or "machinename" => Program.ServerName,
            "instancename" => null, "collation" => "Latin1_General_CI_AS", "isintegratedsecurityonly" => 0L, _ => null
        });
        // The database name in the first argument is ignored, so even a database that does not
        // exist reports ONLINE, where SQL Server returns NULL.
        F("tsql_databasepropertyex", a => (Conv.ToStr(a[1]) ?? "").ToLowerInvariant() switch { "status" => "ONLINE", "recovery" => "SIMPLE", "collation" => "Latin1_General_CI_AS", "updateability" => "READ_WRITE", "useraccess" => "MULTI_USER", _ => null });
        F("tsql_db_name", a => a.Length == 0 || a[0] == null ? s.Database : Databases.List().ElementAtOrDefault((int)Conv.ToLong(a[0]) - 1));
        F("tsql_db_id", a => { var l = Databases.List(); int i = a.Length == 0 || a[0] == null ? l.FindIndex(x => x.Equals(s.Database, StringComparison.OrdinalIgnoreCase)) : l.FindIndex(x => x.Equals(Conv.ToStr(a[0]), StringComparison.OrdinalIgnoreCase)); return i < 0 ? null : (object)(long)(i + 1); });
        F("tsql_object_id", a => a[0] == null ? null : s.ObjectId(Conv.ToStr(a[0])));
        F("tsql_object_name", a => a[0] == null ? null : s.ObjectName(Conv.ToLong(a[0])));
        // OBJECTPROPERTY answers 1, and COLUMNPROPERTY and INDEXPROPERTY answer 0, for any object
        // and property, instead of the looked-up values SQL Server gives.
        F("tsql_objectproperty", a => 1L);
        F("tsql_columnproperty", a => 0L);
        F("tsql_indexproperty", a => 0L);
        // A column with no stored length reports 8 whatever its type, where SQL Server gives the
        // type's byte size, such as 4 for int.
        F("tsql_col_length", a => { var cols = s.TableColumns(StripName(Conv.ToStr(a[0]))); return cols.TryGetValue(Conv.ToStr(a[1]) ?? "", out var t) ? (object)(long)(t != null && t.Length > 0 ? t.Length : 8) : null; });
        F("tsql_ident_current", a => a[0] == null ? null : s.IdentCurrent(StripName(Conv.ToStr(a[0]))));
        // Every user, login and schema id is 1 and the login SID is a single byte, regardless of
        // the name passed.
        F("tsql_user_id", a => 1L); F("tsql_suser_id", a => 1L); F("tsql_suser_sid", a => new byte[] { 1 }); F("tsql_schema_id", a => 1L);
        // SCHEMA_NAME is always dbo and TYPE_NAME always NULL, whatever id is passed.
        F("tsql_schema_name", a => "dbo"); F("tsql_type_name", a => null);
        F("tsql_udf", a => s.CallScalarFunction(Conv.ToStr(a[0]), a.Skip(1).ToArray()));
        F("tsql_typename", a => SqlType.Parse(Conv.ToStr(a[0]))?.Name ?? Conv.ToStr(a[0]));
    }

    public static string StripName(string n)
    {
        if (n == null) return null;
        var parts = n.Split('.').Select(p => p.Trim().Trim('[', ']', '"')).Where(p => p.Length > 0).ToArray();
        return parts.Length == 0 ? n : parts[^1];
    }

    static long Trunc(DateTime d, long unit) => d.Ticks / unit * unit;
    static string Left(string s, int n) => n >= s.Length ? s : s.Substring(0, Math.Max(0, n));

    static long DatePartOf(string part, DateTime d) => part switch
    {
        "year" => d.Year, "quarter" => (d.Month - 1) / 3 + 1, "month" => d.Month, "dayofyear" => d.DayOfYear, "day" => d.Day,
        "week" => CultureInfo.InvariantCulture.Calendar.GetWeekOfYear(d, CalendarWeekRule.FirstDay, DayOfWeek.Sunday),
        "weekday" => (int)d.DayOfWeek + 1, "hour" => d.Hour, "minute" => d.Minute, "second" => d.Second, "millisecond" => d.Millisecond,
        "iso_week" or "isowk" or "isoww" => ISOWeek.GetWeekOfYear(d), _ => d.Day
    };

    static string LikeRegex(string pat)
    {
        var sb = new StringBuilder();
        for (int i = 0; i < pat.Length; i++)
        {
            char c = pat[i];
            if (c == '%') sb.Append(".*"); else if (c == '_') sb.Append('.');
            else if (c == '[') { int j = pat.IndexOf(']', i); if (j < 0) { sb.Append("\\["); continue; } sb.Append('[').Append(pat.Substring(i + 1, j - i - 1).Replace("^", "\\^").Replace("\\", "\\\\")).Append(']'); i = j; }
            else sb.Append(Regex.Escape(c.ToString()));
        }
        return sb.ToString();
    }

    static object Add(object a, object b)
    {
        if (a == null || b == null) return null;
        if (a is string sa && b is string sb) return sa + sb;
        if (a is string s1 && (b is long || b is double))
        {
            if (double.TryParse(s1.Trim(), NumberStyles.Float, Inv, out var d)) return b is long && long.TryParse(s1.Trim(), out var l) ? l + (long)b : d + Conv.ToDouble(b);
            if (Conv.TryParseDate(s1, out var dt)) return Conv.DateText(dt.AddDays(Conv.ToDouble(b)));
            return s1 + Conv.ToStr(b);
        }
        if (b is string s2 && (a is long || a is double))
        {
            if (double.TryParse(s2.Trim(), NumberStyles.Float, Inv, out var d)) return a is long && long.TryParse(s2.Trim(), out var l) ? (long)a + l : Conv.ToDouble(a) + d;
            return Conv.ToStr(a) + s2;
        }
        if (a is long la && b is long lb) return la + lb;
        if (a is byte[] ba && b is byte[] bb) return ba.Concat(bb).ToArray();
        return Conv.ToDouble(a) + Conv.ToDouble(b);
    }

    static readonly string[] Months = { "Jan", "Feb", "Mar", "Apr", "May", "Jun", "Jul", "Aug", "Sep", "Oct", "Nov", "Dec" };

    /// <summary>CAST/CONVERT to a T-SQL type, with CONVERT's date styles.</summary>
    public static object Cast(object v, SqlType t, int style, bool tryCast)
    {
        if (v == null || t == null) return v;
        try
        {
            switch (t.Kind)
            {
                case TypeKind.Int:
                    if (t.Name == "bit") return Conv.ToBool(v) ? 1L : 0L;
                    if (v is string sv && Conv.TryParseDate(sv, out var dd) && !long.TryParse(sv.Trim(), out _) && !double.TryParse(sv.Trim(), NumberStyles.Float, Inv, out _)) return Conv.ToLong(dd);
                    return Conv.ToLong(v);
                case TypeKind.Decimal:
                    {
                        var d = Conv.ToDecimal(v);
                        if (t.Name == "decimal" || t.Name == "money" || t.Name == "smallmoney") d = Math.Round(d, Math.Min(t.Scale, 28), MidpointRounding.AwayFromZero);
                        return (double)d;
                    }
                case TypeKind.Float:
                    if (v is string fs && !double.TryParse(fs.Trim(), NumberStyles.Float, Inv, out _) && Conv.TryParseDate(fs, out var fd)) return (fd - new DateTime(1900, 1, 1)).TotalDays;
                    return Conv.ToDouble(v);
                case TypeKind.Date:
                    {
                        DateTime d;
                        if (v is string s && style >= 0) d = ParseStyled(s, style); else d = Conv.ToDateTime(v);
                        if (t.Name == "date") d = d.Date;
                        if (t.Name == "smalldatetime") d = Conv.SmallDate(d);
                        return Conv.DateText(d);
                    }
                case TypeKind.String:
                    {
                        string s;
                        if (v is string vs && style >= 0 && Conv.TryParseDate(vs, out var d) && vs.Length >= 8 && !double.TryParse(vs, NumberStyles.Float, Inv, out _)) s = FormatStyled(d, style);
                        else if (v is double dv && style < 0) s = FormatFloat(dv);
                        else s = Conv.ToStr(v);
                        int len = t.Length;
                        if (len > 0 && s.Length > len) s = s.Substring(0, len);
                        if ((t.Name == "char" || t.Name == "nchar") && len > 0) s = s.PadRight(len);
                        return s;
                    }
                case TypeKind.Guid: return Conv.ToGuid(v).ToString().ToUpperInvariant();
                case TypeKind.Binary: return Conv.ToBytes(v);
            }
            return v;
        }
        catch (Exception) when (tryCast) { return null; }
    }

    static string FormatFloat(double d) => Conv.ToStr(d);

    static DateTime ParseStyled(string s, int style)
    {
        s = s.Trim();
        string[] f = style switch
        {
            103 or 3 => new[] { "dd/MM/yyyy", "d/M/yyyy", "dd/MM/yy", "dd/MM/yyyy HH:mm:ss" },
            101 or 1 => new[] { "MM/dd/yyyy", "M/d/yyyy", "MM/dd/yy" },
            104 or 4 => new[] { "dd.MM.yyyy", "dd.MM.yy" },
            105 or 5 => new[] { "dd-MM-yyyy", "dd-MM-yy" },
            112 or 12 => new[] { "yyyyMMdd", "yyMMdd" },
            _ => Array.Empty<string>()
        };
        if (f.Length > 0 && DateTime.TryParseExact(s, f, Inv, DateTimeStyles.AllowWhiteSpaces, out var d)) return d;
        return Conv.ToDateTime(s);
    }

    static string FormatStyled(DateTime d, int style) => style switch
    {
        0 or 100 => $"{Months[d.Month - 1]} {d.Day,2} {d.Year} {(d.Hour % 12 == 0 ? 12 : d.Hour % 12),2}:{d.Minute:00}{(d.Hour < 12 ? "AM" : "PM")}",
        1 => d.ToString("MM/dd/yy", Inv), 101 => d.ToString("MM/dd/yyyy", Inv),
        2 => d.ToString("yy.MM.dd", Inv), 102 => d.ToString("yyyy.MM.dd", Inv),
        3 => d.ToString("dd/MM/yy", Inv), 103 => d.ToString("dd/MM/yyyy", Inv),
        4 => d.ToString("dd.MM.yy", Inv), 104 => d.ToString("dd.MM.yyyy", Inv),
        5 => d.ToString("dd-MM-yy", Inv), 105 => d.ToString("dd-MM-yyyy", Inv),
        8 or 108 or 24 => d.ToString("HH:mm:ss", Inv),
        10 => d.ToString("MM-dd-yy", Inv), 110 => d.ToString("MM-dd-yyyy", Inv),
        11 => d.ToString("yy/MM/dd", Inv), 111 => d.ToString("yyyy/MM/dd", Inv),
        12 => d.ToString("yyMMdd", Inv), 112 => d.ToString("yyyyMMdd", Inv),
        14 or 114 => d.ToString("HH:mm:ss:fff", Inv),
        20 or 120 => d.ToString("yyyy-MM-dd HH:mm:ss", Inv), 21 or 121 or 25 => d.ToString("yyyy-MM-dd HH:mm:ss.fff", Inv),
        23 => d.ToString("yyyy-MM-dd", Inv), 126 or 127 => d.ToString("yyyy-MM-ddTHH:mm:ss.fff", Inv),
        _ => Conv.DateText(d)
    };
}

/// <summary>System views and tables of master/msdb and of each database, built from the stand-in's state.</summary>
public static class SystemViews
{
    public static bool IsSystem(SchemaObjectName n)
    {
        string schema = n.SchemaIdentifier?.Value?.ToLowerInvariant();
        string name = n.BaseIdentifier.Value.ToLowerInvariant();
        return schema == "sys" || schema == "information_schema" || name is "sysdatabases" or "sysobjects" or "syscolumns" or "syslogins" or "sysusers" or "sysindexes" or "syscomments" or "sysprocesses" or "sysaltfiles" or "sysfiles";
    }

    static string V(string s) => Translator.Lit(s);

    public static string Render(Session s, SchemaObjectName n)
    {
        if (!IsSystem(n)) return null;
        string name = n.BaseIdentifier.Value.ToLowerInvariant();
        string schema = n.SchemaIdentifier?.Value?.ToLowerInvariant();
        const string userObjects = "SELECT name, rowid AS id, type AS stype, tbl_name FROM sqlite_master WHERE name NOT LIKE 'sqlite_%' AND name NOT LIKE '\\_\\_%' ESCAPE '\\' AND type IN ('table','view')";
        // Every object shares one fixed creation and modification date and schema_id 1, where SQL
        // Server records real dates and schemas.
        string objects = $"SELECT o.name AS name, o.id AS object_id, o.id AS id, CASE o.stype WHEN 'table' THEN 'U' ELSE 'V' END AS type, CASE o.stype WHEN 'table' THEN 'U' ELSE 'V' END AS xtype, CASE o.stype WHEN 'table' THEN 'USER_TABLE' ELSE 'VIEW' END AS type_desc, 1 AS schema_id, 1 AS uid, 0 AS parent_object_id, 0 AS is_ms_shipped, '2020-01-01 00:00:00.000' AS create_date, '2020-01-01 00:00:00.000' AS crdate, '2020-01-01 00:00:00.000' AS modify_date FROM ({userObjects}) o " +
            "UNION ALL SELECT m.name, 100000 + m.rowid, 100000 + m.rowid, m.type, m.type, CASE m.type WHEN 'P' THEN 'SQL_STORED_PROCEDURE' WHEN 'TR' THEN 'SQL_TRIGGER' ELSE 'SQL_SCALAR_FUNCTION' END, 1, 1, 0, 0, m.create_date, m.create_date, m.create_date FROM __modules m WHERE m.type <> 'V'";
        switch (schema == "information_schema" ? "is." + name : name)
        {
            case "databases": case "sysdatabases":
                {
                    var dbs = Databases.List();
                    // Every database reports the same fixed creation date, ONLINE state, SIMPLE
                    // recovery and compatibility level 100.
                    var rows = dbs.Select((d, i) => $"SELECT {V(d)} AS name, {i + 1} AS database_id, {i + 1} AS dbid, '2020-01-01 00:00:00.000' AS create_date, '2020-01-01 00:00:00.000' AS crdate, 0 AS state, 'ONLINE' AS state_desc, 3 AS recovery_model, 'SIMPLE' AS recovery_model_desc, 0 AS is_read_only, 100 AS compatibility_level, 'Latin1_General_CI_AS' AS collation_name, {V(Databases.FileOf(d))} AS filename, 0 AS status, 0 AS user_access, 'MULTI_USER' AS user_access_desc, 0 AS is_in_standby, 0 AS owner_sid, 0 AS sid, 0 AS source_database_id");
                    return string.Join(" UNION ALL ", rows);
                }
            case "master_files": case "sysaltfiles": case "database_files": case "sysfiles":
                {
                    var dbs = Databases.List();
                    if (name is "database_files" or "sysfiles") dbs = dbs.Where(d => d.Equals(s.Database, StringComparison.OrdinalIgnoreCase)).ToList();
                    // each database has its data file and its log, SQLite's write-ahead log; size in 8 KB pages
                    var all = Databases.List();
                    string FileRow(string d, int id)
                    {
                        string path = Databases.FileOf(d) + (id == 1 ? "" : "-wal");
                        long pages = File.Exists(path) ? (new FileInfo(path).Length + 8191) / 8192 : 0;
                        int dbId = all.IndexOf(d) + 1;
                        return $"SELECT {dbId} AS database_id, {dbId} AS dbid, {id} AS file_id, {id} AS fileid, {V(id == 1 ? d : d + "_log")} AS name, {V(path)} AS physical_name, {V(path)} AS filename, " +
                               $"{id - 1} AS type, {V(id == 1 ? "ROWS" : "LOG")} AS type_desc, {pages} AS size, 0 AS state";
                    }
                    return string.Join(" UNION ALL ", dbs.SelectMany(d => new[] { FileRow(d, 1), FileRow(d, 2) }));
                }
            case "objects": case "sysobjects": case "all_objects": return objects;
            case "tables": return $"SELECT * FROM ({objects}) WHERE type = 'U'";
            case "views": return $"SELECT * FROM ({objects}) WHERE type = 'V'";
            case "procedures": return $"SELECT * FROM ({objects}) WHERE type = 'P'";
            case "triggers": return $"SELECT * FROM ({objects}) WHERE type = 'TR'";
            case "sql_modules": case "syscomments": return "SELECT 100000 + rowid AS object_id, 100000 + rowid AS id, definition, definition AS text FROM __modules";
            // Only the dbo schema exists here.
            case "schemas": return "SELECT 'dbo' AS name, 1 AS schema_id, 1 AS principal_id";
            case "columns": case "syscolumns": case "all_columns":
                // Type ids, lengths, precision and scale are all 0 and no column is marked as
                // identity, so callers cannot read column sizes from this view as they can from
                // SQL Server.
                return $"SELECT o.id AS object_id, o.id AS id, p.name AS name, p.cid + 1 AS column_id, p.cid + 1 AS colid, tsql_typename(p.type) AS type_name, 0 AS system_type_id, 0 AS user_type_id, 0 AS xtype, 0 AS max_length, 0 AS length, 0 AS precision, 0 AS scale, CASE p.\"notnull\" WHEN 1 THEN 0 ELSE 1 END AS is_nullable, CASE p.\"notnull\" WHEN 1 THEN 0 ELSE 1 END AS isnullable, 0 AS is_identity FROM ({userObjects}) o, pragma_table_info(o.name) p";
            case "indexes": case "sysindexes":
                // Every index is reported as nonclustered and non-unique, with none marked as
                // primary key, whatever SQLite holds.
                return "SELECT i.name AS name, (SELECT rowid FROM sqlite_master t WHERE t.name = i.tbl_name AND t.type = 'table') AS object_id, (SELECT rowid FROM sqlite_master t WHERE t.name = i.tbl_name AND t.type = 'table') AS id, i.rowid AS index_id, 2 AS type, 'NONCLUSTERED' AS type_desc, 0 AS is_primary_key, 0 AS is_unique FROM sqlite_master i WHERE i.type = 'index'";
            // These views are always empty here and have only the few columns listed, where SQL
            // Server lists real keys, constraints, types and sessions.
            case "foreign_keys": case "key_constraints": case "check_constraints": case "default_constraints": case "identity_columns": case "types": case "sysprocesses": case "dm_exec_sessions": case "sysreferences":
                return "SELECT NULL AS name, NULL AS object_id, NULL AS parent_object_id, NULL AS spid, NULL AS dbid LIMIT 0";
            case "server_principals": case "sql_logins": case "syslogins":
                {
                    var logins = s.Logins();
                    return string.Join(" UNION ALL ", logins.Select((l, i) => $"SELECT {V(l.name)} AS name, {V(l.name)} AS loginname, {i + 1} AS principal_id, 'S' AS type, 'SQL_LOGIN' AS type_desc, {(l.disabled ? 1 : 0)} AS is_disabled, {V("master")} AS default_database_name, {V("master")} AS dbname, 0 AS sid, 0 AS isntname, 0 AS sysadmin"));
                }
            case "database_principals": case "sysusers":
                {
                    var users = s.Users();
                    return string.Join(" UNION ALL ", users.Select((u, i) => $"SELECT {V(u)} AS name, {i + 1} AS principal_id, {i + 1} AS uid, 'S' AS type, 'SQL_USER' AS type_desc, 0 AS sid, 1 AS hasdbaccess, 0 AS issqlrole, 1 AS issqluser"));
                }
            case "allocation_units": case "partitions": case "dm_db_partition_stats":
                // Page counts come from the whole SQLite database and row counts are 0, not the
                // per-table figures SQL Server reports.
                return "SELECT p.page_count AS used_pages, p.page_count AS total_pages, p.page_count AS data_pages, p.page_count AS used_page_count, p.page_count AS reserved_page_count, 1 AS type, 'IN_ROW_DATA' AS type_desc, 0 AS rows, 0 AS row_count, 0 AS object_id FROM pragma_page_count() p";
            case "database_role_members": return "SELECT 0 AS role_principal_id, 0 AS member_principal_id LIMIT 0";
            case "is.tables": return $"SELECT {V(s.Database)} AS TABLE_CATALOG, 'dbo' AS TABLE_SCHEMA, name AS TABLE_NAME, CASE type WHEN 'table' THEN 'BASE TABLE' ELSE 'VIEW' END AS TABLE_TYPE FROM sqlite_master WHERE type IN ('table','view') AND name NOT LIKE 'sqlite_%' AND name NOT LIKE '\\_\\_%' ESCAPE '\\'";
            case "is.columns": return $"SELECT {V(s.Database)} AS TABLE_CATALOG, 'dbo' AS TABLE_SCHEMA, o.name AS TABLE_NAME, p.name AS COLUMN_NAME, p.cid + 1 AS ORDINAL_POSITION, p.dflt_value AS COLUMN_DEFAULT, CASE p.\"notnull\" WHEN 1 THEN 'NO' ELSE 'YES' END AS IS_NULLABLE, tsql_typename(p.type) AS DATA_TYPE, NULL AS CHARACTER_MAXIMUM_LENGTH, NULL AS NUMERIC_PRECISION, NULL AS NUMERIC_SCALE FROM ({userObjects}) o, pragma_table_info(o.name) p";
            case "is.routines": return $"SELECT {V(s.Database)} AS ROUTINE_CATALOG, 'dbo' AS ROUTINE_SCHEMA, name AS ROUTINE_NAME, name AS SPECIFIC_NAME, CASE type WHEN 'P' THEN 'PROCEDURE' ELSE 'FUNCTION' END AS ROUTINE_TYPE, definition AS ROUTINE_DEFINITION FROM __modules";
            case "is.views": return $"SELECT {V(s.Database)} AS TABLE_CATALOG, 'dbo' AS TABLE_SCHEMA, name AS TABLE_NAME, sql AS VIEW_DEFINITION FROM sqlite_master WHERE type = 'view'";
            case "is.schemata": return "SELECT 'dbo' AS SCHEMA_NAME";
        }
        // Any other system view named here yields an empty result with a single name column, where
        // SQL Server would reject an unknown name.
        return "SELECT NULL AS name LIMIT 0";
    }
}
