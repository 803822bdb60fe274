// A stand-in for Microsoft SQL Server for this program's tests and runs.
// Translator.cs: turns T-SQL fragments (parsed by ScriptDom) into SQLite SQL. Each fragment is
// copied token by token, and the fragments SQLite writes differently (names, TOP, built-in
// functions, CONVERT/CAST, + on strings, table hints, system views, DDL) are rewritten.
using System.Collections.Concurrent;
using System.Reflection;
using System.Text;
using Microsoft.SqlServer.TransactSql.ScriptDom;

namespace SqlServerStandIn;

/// <summary>
/// Builds SQLite statement text from ScriptDom T-SQL fragments. Render picks a rewrite by fragment
/// type; for any other fragment, Generic copies its tokens and renders each child fragment (found
/// through reflection, in token order) in its place. The choice between string concatenation,
/// numeric addition, date arithmetic and case-insensitive comparison rests on Infer. Infer looks
/// column types up in a stack of FROM-clause scopes, which Query, Update, Delete and SelectHints
/// push and pop around their work. Each T-SQL variable is named once, in lower case, as a numbered
/// SQLite parameter, and Params maps it back. The DML and DDL methods return the SQLite text, and
/// the DML methods also pass out the resolved target table.
/// </summary>
public sealed class Translator
{
    readonly Session s;
    readonly Frame frame;
    /// <summary>SQLite parameter name → T-SQL variable name (lower case, with @).</summary>
    public readonly Dictionary<string, string> Params = new();
    readonly Dictionary<string, string> varToParam = new();
    public Dictionary<string, string> Substitutions;   // inline function parameters → SQL text
    readonly List<List<(string alias, string table, Dictionary<string, SqlType> cols)>> scopes = new();

    public Translator(Session session, Frame f) { s = session; frame = f; }

    public string Render(TSqlFragment f)
    {
        if (f == null) return "";
        switch (f)
        {
            case NamedTableReference t: return TableRef(t);
            case VariableTableReference vt: return "\"" + frame.TableVariable(vt.Variable.Name) + "\"" + Alias(vt.Alias);
            case SchemaObjectFunctionTableReference ft: return FunctionTable(ft);
            case ColumnReferenceExpression c: return Column(c);
            case QualifiedJoin qj:
                {
                    string kind = qj.QualifiedJoinType switch { QualifiedJoinType.LeftOuter => " LEFT JOIN ", QualifiedJoinType.RightOuter => " RIGHT JOIN ", QualifiedJoinType.FullOuter => " FULL JOIN ", _ => " INNER JOIN " };
                    string right = qj.SecondTableReference is JoinTableReference ? "(" + Render(qj.SecondTableReference) + ")" : Render(qj.SecondTableReference);
                    return Render(qj.FirstTableReference) + kind + right + " ON " + Render(qj.SearchCondition);
                }
            case UnqualifiedJoin uj:
                // CROSS APPLY and OUTER APPLY are rejected with error 102 here, while SQL Server
                // runs them.
                if (uj.UnqualifiedJoinType != UnqualifiedJoinType.CrossJoin) throw new SqlError(102, "CROSS/OUTER APPLY is not supported by the SQL Server stand-in.");
                return Render(uj.FirstTableReference) + " CROSS JOIN " + (uj.SecondTableReference is JoinTableReference ? "(" + Render(uj.SecondTableReference) + ")" : Render(uj.SecondTableReference));
            case JoinParenthesisTableReference jpt: return "(" + Render(jpt.Join) + ")";
            case SelectScalarExpression sse: return Render(sse.Expression) + (sse.ColumnName != null ? " AS " + Q(sse.ColumnName.Value) : "");
            case SelectSetVariable ssv: return ssv.AssignmentKind == AssignmentKind.Equals ? Render(ssv.Expression) : AssignExpr(ssv.Variable, ssv.AssignmentKind, ssv.Expression);
            case QuerySpecification qs: return Query(qs);
            case BinaryQueryExpression bq: return BinaryQuery(bq);
            case QueryParenthesisExpression qp when qp.OrderByClause == null && qp.OffsetClause == null: return "SELECT * FROM (" + Render(qp.QueryExpression) + ")";
            case SelectStatement ss: return Select(ss);
            case FunctionCall fc: return Functions.Render(this, fc);
            case LeftFunctionCall lf: return "substr(" + Render(lf.Parameters[0]) + ", 1, " + Render(lf.Parameters[1]) + ")";
            case RightFunctionCall rf: return "tsql_right(" + Render(rf.Parameters[0]) + ", " + Render(rf.Parameters[1]) + ")";
            case CastCall cc: return Cast(cc.Parameter, cc.DataType, null);
            case ConvertCall cv: return Cast(cv.Parameter, cv.DataType, cv.Style);
            case TryCastCall tc: return Cast(tc.Parameter, tc.DataType, null, true);
            case TryConvertCall tv: return Cast(tv.Parameter, tv.DataType, tv.Style, true);
            // CURRENT_USER, SESSION_USER, SYSTEM_USER and USER all give the same session user
            // here, while SQL Server gives a login name for SYSTEM_USER and a database user name
            // for the others.
            case ParameterlessCall pc: return pc.ParameterlessCallType == ParameterlessCallType.CurrentTimestamp ? "getdate()" : Lit(s.User);
            case GlobalVariableExpression g: return Param(g.Name);
            case VariableReference v: return Param(v.Name);
            case IIfCall iif: return "(CASE WHEN " + Render(iif.Predicate) + " THEN " + Render(iif.ThenExpression) + " ELSE " + Render(iif.ElseExpression) + " END)";
            case BinaryExpression be: return Binary(be);
            case BooleanComparisonExpression bc: return Comparison(bc);
            case ExistsPredicate ep: return "EXISTS (" + Render(ep.Subquery.QueryExpression) + ")";
            case ScalarSubquery sq: return "(" + Render(sq.QueryExpression) + ")";
            case InPredicate ip:
                return "(" + Render(ip.Expression) + (ip.NotDefined ? " NOT IN (" : " IN (") +
                    (ip.Subquery != null ? Render(ip.Subquery.QueryExpression) : string.Join(", ", ip.Values.Select(v => Infer(ip.Expression)?.Kind == TypeKind.Date ? "tsql_dt(" + Render(v) + ")" : Render(v)))) + "))";
            case BooleanIsNullExpression isn: return "(" + Render(isn.Expression) + (isn.IsNot ? " IS NOT NULL)" : " IS NULL)");
            case BooleanNotExpression bn: return "(NOT " + Render(bn.Expression) + ")";
            case BooleanParenthesisExpression bp: return "(" + Render(bp.Expression) + ")";
            case BooleanBinaryExpression bb: return "(" + Render(bb.FirstExpression) + (bb.BinaryExpressionType == BooleanBinaryExpressionType.And ? " AND " : " OR ") + Render(bb.SecondExpression) + ")";
            case BooleanTernaryExpression bt when Infer(bt.FirstExpression)?.Kind == TypeKind.Date:
                return "(" + Render(bt.FirstExpression) + (bt.TernaryExpressionType == BooleanTernaryExpressionType.NotBetween ? " NOT" : "") + " BETWEEN tsql_dt(" + Render(bt.SecondExpression) + ") AND tsql_dt(" + Render(bt.ThirdExpression) + "))";
            case BinaryLiteral bl: return "X'" + bl.Value.Substring(2) + (bl.Value.Length % 2 == 1 ? "0" : "") + "'";
            case StringLiteral sl: return Lit(sl.Value);
            case MoneyLiteral ml: return ml.Value.TrimStart('$');
            case OdbcLiteral ol: return Lit(ol.Value);
            // The IDENTITY() function always gives NULL here, while SQL Server numbers the rows it
            // produces in SELECT INTO.
            case IdentityFunctionCall: return "NULL";
            case UnaryExpression ue when ue.UnaryExpressionType == UnaryExpressionType.BitwiseNot: return "(~" + Render(ue.Expression) + ")";
        }
        return Generic(f);
    }

    // ------------------------------------------------------------------ generic copy
    static readonly ConcurrentDictionary<Type, PropertyInfo[]> childProps = new();
    static PropertyInfo[] ChildProps(Type t) => childProps.GetOrAdd(t, tt => tt.GetProperties(BindingFlags.Public | BindingFlags.Instance)
        .Where(p => p.GetIndexParameters().Length == 0 && (typeof(TSqlFragment).IsAssignableFrom(p.PropertyType) ||
            (p.PropertyType.IsGenericType && p.PropertyType.GetGenericArguments().Length == 1 && typeof(TSqlFragment).IsAssignableFrom(p.PropertyType.GetGenericArguments()[0]))))
        .ToArray());

    public static List<TSqlFragment> Children(TSqlFragment f)
    {
        var list = new List<TSqlFragment>();
        foreach (var p in ChildProps(f.GetType()))
        {
            var v = p.GetValue(f);
            if (v is TSqlFragment c) { if (c.FirstTokenIndex >= 0) list.Add(c); }
            else if (v is System.Collections.IEnumerable e) foreach (var o in e) if (o is TSqlFragment c2 && c2.FirstTokenIndex >= 0) list.Add(c2);
        }
        list.Sort((a, b) => a.FirstTokenIndex != b.FirstTokenIndex ? a.FirstTokenIndex.CompareTo(b.FirstTokenIndex) : b.LastTokenIndex.CompareTo(a.LastTokenIndex));
        return list;
    }

    string Generic(TSqlFragment f)
    {
        var sb = new StringBuilder();
        var kids = Children(f);
        var tokens = f.ScriptTokenStream;
        int i = f.FirstTokenIndex, k = 0;
        while (i <= f.LastTokenIndex && i >= 0)
        {
            while (k < kids.Count && kids[k].FirstTokenIndex < i) k++;
            if (k < kids.Count && kids[k].FirstTokenIndex == i && kids[k].LastTokenIndex <= f.LastTokenIndex)
            {
                sb.Append(Render(kids[k])); i = kids[k].LastTokenIndex + 1; k++; continue;
            }
            if (tokens[i].TokenType == TSqlTokenType.Exists && k < kids.Count && kids[k] is ExistsPredicate) { i++; continue; }
            sb.Append(Token(tokens[i])); i++;
        }
        return sb.ToString();
    }

    string Token(TSqlParserToken t)
    {
        switch (t.TokenType)
        {
            case TSqlTokenType.QuotedIdentifier:
                if (t.Text.StartsWith("[")) return Q(t.Text[1..^1].Replace("]]", "]"));
                return t.Text;
            case TSqlTokenType.UnicodeStringLiteral: return t.Text.Substring(1);
            case TSqlTokenType.Variable: return Param(t.Text);
            case TSqlTokenType.SingleLineComment: case TSqlTokenType.MultilineComment: return " ";
        }
        return t.Text;
    }

    // ------------------------------------------------------------------ helpers
    public static string Q(string name) => "\"" + name.Replace("\"", "\"\"") + "\"";
    public static string Lit(string v) => v == null ? "NULL" : "'" + v.Replace("'", "''") + "'";
    string Alias(Identifier a) => a == null ? "" : " AS " + Q(a.Value);

    public string Param(string varName)
    {
        varName = varName.ToLowerInvariant();
        if (Substitutions != null && Substitutions.TryGetValue(varName, out var sub)) return sub;
        if (!varToParam.TryGetValue(varName, out var p))
        {
            p = "@__p" + varToParam.Count;
            varToParam[varName] = p; Params[p] = varName;
        }
        return p;
    }

    string AssignExpr(VariableReference v, AssignmentKind kind, ScalarExpression e)
    {
        string op = kind switch { AssignmentKind.AddEquals => "+", AssignmentKind.SubtractEquals => "-", AssignmentKind.MultiplyEquals => "*", AssignmentKind.DivideEquals => "/", AssignmentKind.ModEquals => "%", _ => "+" };
        if (op == "+") return AddExpr(Param(v.Name), frame.VarType(v.Name), Render(e), Infer(e));
        return "(" + Param(v.Name) + " " + op + " (" + Render(e) + "))";
    }

    // ------------------------------------------------------------------ names
    public static string BaseName(SchemaObjectName n) => n.BaseIdentifier.Value;

    string TableRef(NamedTableReference t)
    {
        var sys = SystemViews.Render(s, t.SchemaObject);
        if (sys != null) return "(" + sys + ") AS " + Q(t.Alias?.Value ?? BaseName(t.SchemaObject));
        return TableName(t.SchemaObject) + Alias(t.Alias);
    }

    public string TableName(SchemaObjectName n)
    {
        string name = BaseName(n);
        string db = n.DatabaseIdentifier?.Value;
        if (name.StartsWith("#")) return Q(name);
        if (db != null && !db.Equals(s.Database, StringComparison.OrdinalIgnoreCase) && !db.Equals("tempdb", StringComparison.OrdinalIgnoreCase))
            return Q(s.Attach(db)) + "." + Q(name);
        return Q(name);
    }

    string Column(ColumnReferenceExpression c)
    {
        if (c.ColumnType == Microsoft.SqlServer.TransactSql.ScriptDom.ColumnType.Wildcard)
        {
            if (c.MultiPartIdentifier == null || c.MultiPartIdentifier.Count == 0) return "*";
            return Q(c.MultiPartIdentifier.Identifiers[^1].Value) + ".*";
        }
        if (c.ColumnType == Microsoft.SqlServer.TransactSql.ScriptDom.ColumnType.PseudoColumnIdentity || c.ColumnType == Microsoft.SqlServer.TransactSql.ScriptDom.ColumnType.IdentityCol) return "rowid";
        if (c.MultiPartIdentifier == null) return "NULL";
        var ids = c.MultiPartIdentifier.Identifiers;
        if (ids.Count == 1)
        {
            return Q(ids[0].Value);
        }
        return Q(ids[^2].Value) + "." + Q(ids[^1].Value);
    }

    // ------------------------------------------------------------------ SELECT
    string Select(SelectStatement ss)
    {
        var sb = new StringBuilder();
        if (ss.WithCtesAndXmlNamespaces != null) sb.Append(Ctes(ss.WithCtesAndXmlNamespaces));
        sb.Append(Render(ss.QueryExpression));
        return sb.ToString();
    }

    public string Ctes(WithCtesAndXmlNamespaces w)
    {
        if (w == null || w.CommonTableExpressions.Count == 0) return "";
        return "WITH RECURSIVE " + string.Join(", ", w.CommonTableExpressions.Select(c =>
            Q(c.ExpressionName.Value) + (c.Columns.Count > 0 ? "(" + string.Join(", ", c.Columns.Select(x => Q(x.Value))) + ")" : "") + " AS (" + Render(c.QueryExpression) + ")")) + " ";
    }

    public string Query(QuerySpecification qs)
    {
        PushScope(qs.FromClause);
        try
        {
            var sb = new StringBuilder("SELECT ");
            if (qs.UniqueRowFilter == UniqueRowFilter.Distinct) sb.Append("DISTINCT ");
            sb.Append(string.Join(", ", qs.SelectElements.Select(Render)));
            if (qs.FromClause != null) sb.Append(" FROM ").Append(string.Join(", ", qs.FromClause.TableReferences.Select(Render)));
            if (qs.WhereClause != null) sb.Append(" WHERE ").Append(Render(qs.WhereClause.SearchCondition));
            if (qs.GroupByClause != null) sb.Append(" GROUP BY ").Append(string.Join(", ", qs.GroupByClause.GroupingSpecifications.Select(g => g is ExpressionGroupingSpecification eg ? Render(eg.Expression) : Render(g))));
            if (qs.HavingClause != null) sb.Append(" HAVING ").Append(Render(qs.HavingClause.SearchCondition));
            sb.Append(OrderAndLimit(qs.OrderByClause, qs.TopRowFilter, qs.OffsetClause));
            return sb.ToString();
        }
        finally { scopes.RemoveAt(scopes.Count - 1); }
    }

    string OrderAndLimit(OrderByClause ob, TopRowFilter top, OffsetClause off)
    {
        var sb = new StringBuilder();
        if (ob != null) sb.Append(" ORDER BY ").Append(string.Join(", ", ob.OrderByElements.Select(e => Render(e.Expression) + (e.SortOrder == SortOrder.Descending ? " DESC" : ""))));
        // TOP with PERCENT adds no limit here, so every row comes back, while SQL Server returns
        // that share of the rows. WITH TIES is not read at all.
        if (top != null && !top.Percent) sb.Append(" LIMIT ").Append(Render(top.Expression));
        else if (off != null) sb.Append(" LIMIT ").Append(off.FetchExpression != null ? Render(off.FetchExpression) : "-1").Append(" OFFSET ").Append(Render(off.OffsetExpression));
        return sb.ToString();
    }

    string BinaryQuery(BinaryQueryExpression bq)
    {
        string op = bq.BinaryQueryExpressionType switch { BinaryQueryExpressionType.Except => " EXCEPT ", BinaryQueryExpressionType.Intersect => " INTERSECT ", _ => bq.All ? " UNION ALL " : " UNION " };
        string Part(QueryExpression q)
        {
            while (q is QueryParenthesisExpression p && p.OrderByClause == null) q = p.QueryExpression;
            if (q is QuerySpecification spec && spec.OrderByClause == null && spec.TopRowFilter == null) return Render(spec);
            if (q is BinaryQueryExpression b2 && b2.OrderByClause == null) return Render(b2);
            return "SELECT * FROM (" + Render(q) + ")";
        }
        return Part(bq.FirstQueryExpression) + op + Part(bq.SecondQueryExpression) + OrderAndLimit(bq.OrderByClause, null, bq.OffsetClause);
    }

    string FunctionTable(SchemaObjectFunctionTableReference ft)
    {
        string alias = ft.Alias?.Value ?? BaseName(ft.SchemaObject);
        var sql = s.InlineFunction(BaseName(ft.SchemaObject), ft.Parameters.Select(Render).ToList(), this);
        return "(" + sql + ") AS " + Q(alias);
    }

    // ------------------------------------------------------------------ expressions
    string Cast(ScalarExpression e, DataTypeReference dt, ScalarExpression style, bool tryCast = false)
    {
        var t = TypeOf(dt);
        return $"tsql_cast({Render(e)}, '{t}', {(style != null ? Render(style) : "NULL")}, {(tryCast ? 1 : 0)})";
    }

    public static SqlType TypeOf(DataTypeReference dt)
    {
        if (dt == null) return null;
        string name = dt.Name.BaseIdentifier.Value.ToLowerInvariant();
        var t = SqlType.Make(name);
        // A char, varchar, nchar or nvarchar written without a length gets 30 here wherever the
        // type appears, column and variable definitions included. SQL Server uses 30 only in CAST
        // and CONVERT and 1 in definitions.
        if (dt is ParameterizedDataTypeReference p && p.Parameters.Count > 0)
        {
            var vals = p.Parameters.Select(x => x is MaxLiteral ? -1 : int.TryParse(x.Value, out var n) ? n : 0).ToList();
            if (t.Kind == TypeKind.Decimal && t.Name == "decimal") { t.Precision = vals[0]; t.Scale = vals.Count > 1 ? vals[1] : 0; }
            else if (t.Kind != TypeKind.Decimal) t.Length = vals[0];
        }
        else if (t.Kind == TypeKind.String && (t.Name == "char" || t.Name == "varchar" || t.Name == "nchar" || t.Name == "nvarchar") && !(dt is ParameterizedDataTypeReference pp && pp.Parameters.Count > 0))
            t.Length = t.Length > 0 ? t.Length : (t.Name.EndsWith("char") ? 30 : -1);
        // A type name that SqlType does not know turns into nvarchar here, while SQL Server stops
        // with an error that it cannot find the data type.
        if (t.Kind == TypeKind.Unknown) { var u = SqlType.Make("nvarchar"); return u; }
        return t;
    }

    string Binary(BinaryExpression be)
    {
        string l = Render(be.FirstExpression), r = Render(be.SecondExpression);
        switch (be.BinaryExpressionType)
        {
            case BinaryExpressionType.Add: return AddExpr(l, Infer(be.FirstExpression), r, Infer(be.SecondExpression));
            case BinaryExpressionType.Subtract:
                {
                    var lt = Infer(be.FirstExpression);
                    if (lt?.Kind == TypeKind.Date) return $"tsql_dateadd('day', -({r}), {l})";
                    return $"({l} - {r})";
                }
            case BinaryExpressionType.Divide:
                {
                    var lt = Infer(be.FirstExpression); var rt = Infer(be.SecondExpression);
                    if (lt?.Kind == TypeKind.Int && rt?.Kind == TypeKind.Int) return $"({l} / {r})";
                    return $"tsql_div({l}, {r})";
                }
            case BinaryExpressionType.Multiply: return $"({l} * {r})";
            // SQLite's % converts both operands to integers, so decimal operands lose their
            // fractions here (5.5 % 2 gives 1), while SQL Server gives 1.5.
            case BinaryExpressionType.Modulo: return $"({l} % {r})";
            case BinaryExpressionType.BitwiseAnd: return $"({l} & {r})";
            case BinaryExpressionType.BitwiseOr: return $"({l} | {r})";
            case BinaryExpressionType.BitwiseXor: return $"(({l} | {r}) - ({l} & {r}))";
        }
        return Generic(be);
    }

    string AddExpr(string l, SqlType lt, string r, SqlType rt)
    {
        bool ls = lt?.Kind == TypeKind.String, rs = rt?.Kind == TypeKind.String;
        bool ln = lt != null && (lt.Kind == TypeKind.Int || lt.Kind == TypeKind.Decimal || lt.Kind == TypeKind.Float);
        bool rn = rt != null && (rt.Kind == TypeKind.Int || rt.Kind == TypeKind.Decimal || rt.Kind == TypeKind.Float);
        if (ls && rs) return $"({l} || {r})";
        if (ln && rn) return $"({l} + {r})";
        if (lt?.Kind == TypeKind.Date && rn) return $"tsql_dateadd('day', {r}, {l})";
        return $"tsql_add({l}, {r})";
    }

    string Comparison(BooleanComparisonExpression bc)
    {
        var lt = Infer(bc.FirstExpression); var rt = Infer(bc.SecondExpression);
        string l = Render(bc.FirstExpression), r = Render(bc.SecondExpression);
        if (lt?.Kind == TypeKind.Date && rt?.Kind != TypeKind.Date) r = $"tsql_dt({r})";
        else if (rt?.Kind == TypeKind.Date && lt?.Kind != TypeKind.Date) l = $"tsql_dt({l})";
        else if (lt?.Kind == TypeKind.Guid || rt?.Kind == TypeKind.Guid) { l = $"upper({l})"; r = $"upper({r})"; }
        string op = bc.ComparisonType switch
        {
            BooleanComparisonType.Equals => "=", BooleanComparisonType.NotEqualToBrackets => "<>", BooleanComparisonType.NotEqualToExclamation => "<>",
            BooleanComparisonType.GreaterThan => ">", BooleanComparisonType.LessThan => "<", BooleanComparisonType.GreaterThanOrEqualTo => ">=",
            BooleanComparisonType.LessThanOrEqualTo => "<=", BooleanComparisonType.NotLessThan => ">=", BooleanComparisonType.NotGreaterThan => "<=", _ => "="
        };
        // NOCASE folds only ASCII letters, so accented and other non-ASCII letters compare
        // case-sensitively here, while in SQL Server comparison follows the collation.
        if (lt?.Kind == TypeKind.String || rt?.Kind == TypeKind.String) return $"({l} {op} {r} COLLATE NOCASE)";
        return $"({l} {op} {r})";
    }

    // ------------------------------------------------------------------ type inference
    void PushScope(FromClause from)
    {
        var list = new List<(string, string, Dictionary<string, SqlType>)>();
        if (from != null) foreach (var t in from.TableReferences) AddScope(t, list);
        scopes.Add(list);
    }
    public void PushTable(string table, string alias)
    {
        scopes.Add(new List<(string, string, Dictionary<string, SqlType>)> { (alias ?? table, table, s.TableColumns(table)) });
    }
    public List<(string, SqlType)> SelectHints(QuerySpecification spec)
    {
        PushScope(spec.FromClause);
        try
        {
            var list = new List<(string, SqlType)>();
            LastBases = new List<(string, string)>();
            foreach (var el in spec.SelectElements)
            {
                if (el is SelectScalarExpression se)
                {
                    list.Add((se.ColumnName?.Value ?? (se.Expression is ColumnReferenceExpression c && c.MultiPartIdentifier != null ? c.MultiPartIdentifier.Identifiers[^1].Value : ""), Infer(se.Expression)));
                    LastBases.Add(se.Expression is ColumnReferenceExpression cr ? BaseOf(cr) : (null, null));
                }
                else if (el is SelectStarExpression star)
                {
                    string q = star.Qualifier?.Identifiers[^1].Value;
                    foreach (var (alias, table, cols) in scopes[^1])
                    {
                        if (q != null && !q.Equals(alias, StringComparison.OrdinalIgnoreCase) && !q.Equals(table, StringComparison.OrdinalIgnoreCase)) continue;
                        if (cols.Count == 0) return null;
                        foreach (var kv in cols) { list.Add((kv.Key, kv.Value)); LastBases.Add((table, kv.Key)); }
                    }
                }
                else return null;
            }
            return list;
        }
        finally { PopScope(); }
    }
    public bool IsUserFunction(string name) => s.IsUserFunction(name);
    public SqlType UserFunctionType(string name) => s.UserFunctionType(name);

    public void PopScope() => scopes.RemoveAt(scopes.Count - 1);

    void AddScope(TableReference t, List<(string, string, Dictionary<string, SqlType>)> list)
    {
        switch (t)
        {
            case NamedTableReference n:
                {
                    string name = BaseName(n.SchemaObject);
                    list.Add((n.Alias?.Value ?? name, name, SystemViews.IsSystem(n.SchemaObject) ? new Dictionary<string, SqlType>() : s.TableColumns(name)));
                    break;
                }
            case VariableTableReference v:
                {
                    string tn = frame.TableVariable(v.Variable.Name);
                    list.Add((v.Alias?.Value ?? v.Variable.Name, tn, s.TableColumns(tn)));
                    break;
                }
            case QueryDerivedTable d:
                {
                    var cols = new Dictionary<string, SqlType>(StringComparer.OrdinalIgnoreCase);
                    var spec = d.QueryExpression as QuerySpecification;
                    if (d.QueryExpression is BinaryQueryExpression b) spec = b.FirstQueryExpression as QuerySpecification;
                    if (spec != null)
                    {
                        PushScope(spec.FromClause);
                        foreach (var el in spec.SelectElements)
                            if (el is SelectScalarExpression se)
                            {
                                string name = se.ColumnName?.Value ?? (se.Expression as ColumnReferenceExpression)?.MultiPartIdentifier?.Identifiers[^1].Value;
                                if (name != null) cols[name] = Infer(se.Expression);
                            }
                        scopes.RemoveAt(scopes.Count - 1);
                    }
                    list.Add((d.Alias?.Value ?? "", null, cols));
                    break;
                }
            case JoinTableReference j: AddScope(j.FirstTableReference, list); AddScope(j.SecondTableReference, list); break;
            case JoinParenthesisTableReference jp: AddScope(jp.Join, list); break;
        }
    }

    public List<(string table, string column)> LastBases;

    (string, string) BaseOf(ColumnReferenceExpression c)
    {
        if (c.MultiPartIdentifier == null || c.ColumnType != Microsoft.SqlServer.TransactSql.ScriptDom.ColumnType.Regular) return (null, null);
        var ids = c.MultiPartIdentifier.Identifiers;
        string col = ids[^1].Value; string q = ids.Count > 1 ? ids[^2].Value : null;
        foreach (var (alias, table, cols) in scopes[^1])
        {
            if (q != null && !q.Equals(alias, StringComparison.OrdinalIgnoreCase) && !q.Equals(table, StringComparison.OrdinalIgnoreCase)) continue;
            if (table != null && cols.ContainsKey(col)) return (table, cols.Keys.First(k => k.Equals(col, StringComparison.OrdinalIgnoreCase)));
        }
        return (null, null);
    }

    SqlType ColumnTypeOf(ColumnReferenceExpression c)
    {
        if (c.MultiPartIdentifier == null || c.ColumnType != Microsoft.SqlServer.TransactSql.ScriptDom.ColumnType.Regular) return null;
        var ids = c.MultiPartIdentifier.Identifiers;
        string col = ids[^1].Value; string q = ids.Count > 1 ? ids[^2].Value : null;
        for (int i = scopes.Count - 1; i >= 0; i--)
            foreach (var (alias, table, cols) in scopes[i])
            {
                if (q != null && !q.Equals(alias, StringComparison.OrdinalIgnoreCase) && !q.Equals(table, StringComparison.OrdinalIgnoreCase)) continue;
                if (cols.TryGetValue(col, out var t)) return t;
            }
        return null;
    }

    /// <summary>The T-SQL type of an expression where it can be told without running it.</summary>
    public SqlType Infer(ScalarExpression e)
    {
        switch (e)
        {
            case null: return null;
            case ColumnReferenceExpression c: return ColumnTypeOf(c);
            case IntegerLiteral il: return SqlType.Make(long.TryParse(il.Value, out var lv) && (lv > int.MaxValue || lv < int.MinValue) ? "bigint" : "int");
            case NumericLiteral nl: { var t = SqlType.Make("decimal"); int dot = nl.Value.IndexOf('.'); t.Scale = dot < 0 ? 0 : nl.Value.Length - dot - 1; t.Precision = Math.Max(t.Scale + 1, nl.Value.Length - 1); return t; }
            case RealLiteral: return SqlType.Make("float");
            case MoneyLiteral: return SqlType.Make("money");
            case StringLiteral sl: { var t = SqlType.Make(sl.IsNational ? "nvarchar" : "varchar"); t.Length = Math.Max(1, sl.Value.Length); return t; }
            case NullLiteral: return null;
            case VariableReference v: return frame.VarType(v.Name);
            case GlobalVariableExpression g: return SqlType.Make(g.Name.Equals("@@version", StringComparison.OrdinalIgnoreCase) || g.Name.Equals("@@servername", StringComparison.OrdinalIgnoreCase) ? "nvarchar" : g.Name.Equals("@@identity", StringComparison.OrdinalIgnoreCase) ? "decimal" : "int");
            case CastCall cc: return TypeOf(cc.DataType);
            case ConvertCall cv: return TypeOf(cv.DataType);
            case TryCastCall tc: return TypeOf(tc.DataType);
            case TryConvertCall tv: return TypeOf(tv.DataType);
            case ParenthesisExpression p: return Infer(p.Expression);
            case UnaryExpression u: return Infer(u.Expression);
            case CoalesceExpression co: return co.Expressions.Select(Infer).FirstOrDefault(x => x != null);
            case NullIfExpression ni: return Infer(ni.FirstExpression);
            case IIfCall iif: return Infer(iif.ThenExpression) ?? Infer(iif.ElseExpression);
            case SearchedCaseExpression sc: return sc.WhenClauses.Select(w => Infer(w.ThenExpression)).FirstOrDefault(x => x != null) ?? Infer(sc.ElseExpression);
            case SimpleCaseExpression sc2: return sc2.WhenClauses.Select(w => Infer(w.ThenExpression)).FirstOrDefault(x => x != null) ?? Infer(sc2.ElseExpression);
            case LeftFunctionCall: case RightFunctionCall: return SqlType.Make("nvarchar");
            case ParameterlessCall pc: return SqlType.Make(pc.ParameterlessCallType == ParameterlessCallType.CurrentTimestamp ? "datetime" : "nvarchar");
            case ScalarSubquery sq:
                {
                    var spec = sq.QueryExpression as QuerySpecification;
                    if (spec == null || spec.SelectElements.Count == 0 || spec.SelectElements[0] is not SelectScalarExpression se) return null;
                    PushScope(spec.FromClause);
                    try { return Infer(se.Expression); } finally { scopes.RemoveAt(scopes.Count - 1); }
                }
            case BinaryExpression be:
                {
                    var l = Infer(be.FirstExpression); var r = Infer(be.SecondExpression);
                    if (be.BinaryExpressionType == BinaryExpressionType.Add && (l?.Kind == TypeKind.String || r?.Kind == TypeKind.String))
                    {
                        if (l?.Kind == TypeKind.String && r?.Kind == TypeKind.String) return SqlType.Make("nvarchar");
                        if (l == null || r == null) return SqlType.Make("nvarchar");
                        return l.Kind == TypeKind.String ? r : l;
                    }
                    if (l?.Kind == TypeKind.Date) return l;
                    if (l == null) return r; if (r == null) return l;
                    int Rank(SqlType t) => t.Kind switch { TypeKind.Float => 5, TypeKind.Decimal => 4, TypeKind.Int => t.Name == "bigint" ? 3 : 2, _ => 1 };
                    if (l.Kind == TypeKind.Decimal && r.Kind == TypeKind.Decimal)
                        return new SqlType { Name = "decimal", Kind = TypeKind.Decimal, Precision = 38, Scale = Math.Max(l.Scale, r.Scale) + (be.BinaryExpressionType == BinaryExpressionType.Divide ? 6 : be.BinaryExpressionType == BinaryExpressionType.Multiply ? Math.Min(l.Scale, r.Scale) : 0) };
                    var w = Rank(l) >= Rank(r) ? l : r;
                    if (w.Name == "bit" || w.Name == "tinyint" || w.Name == "smallint") return SqlType.Make("int");
                    if (w.Kind == TypeKind.Decimal && be.BinaryExpressionType == BinaryExpressionType.Divide) return new SqlType { Name = "decimal", Kind = TypeKind.Decimal, Precision = 38, Scale = Math.Max(6, w.Scale) };
                    return w;
                }
            case FunctionCall fc: return Functions.Infer(this, fc);
        }
        return null;
    }

    // ------------------------------------------------------------------ DML
    public string Insert(InsertSpecification ins, out string table, out List<string> columns)
    {
        var target = ins.Target;
        columns = ins.Columns.Select(c => c.MultiPartIdentifier.Identifiers[^1].Value).ToList();
        string tsql;
        if (target is NamedTableReference nt) { table = BaseName(nt.SchemaObject); tsql = TableName(nt.SchemaObject); }
        else if (target is VariableTableReference vt) { table = frame.TableVariable(vt.Variable.Name); tsql = Q(table); }
        else throw new SqlError(4405, "Unsupported INSERT target.");
        var colTypes = s.TableColumns(table);
        var tbl = table; if (columns.Count == 0) columns = colTypes.Keys.Where(k => !s.IsIdentity(tbl, k)).ToList();
        var sb = new StringBuilder("INSERT INTO ").Append(tsql);
        if (ins.Columns.Count > 0 || columns.Count > 0) sb.Append(" (").Append(string.Join(", ", columns.Select(Q))).Append(')');
        switch (ins.InsertSource)
        {
            case ValuesInsertSource v when v.IsDefaultValues: sb.Append(" DEFAULT VALUES"); break;
            case ValuesInsertSource v:
                sb.Append(" VALUES ");
                var cols = columns;
                sb.Append(string.Join(", ", v.RowValues.Select(row => "(" + string.Join(", ", row.ColumnValues.Select((cv, i) =>
                {
                    // The DEFAULT keyword in a VALUES row stores NULL here, not the column's
                    // declared default that SQL Server would store.
                    if (cv is DefaultLiteral) return "NULL";
                    var ct = i < cols.Count && colTypes.TryGetValue(cols[i], out var t) ? t : null;
                    return StoreExpr(cv, ct);
                })) + ")")));
                break;
            case SelectInsertSource si:
                sb.Append(' ').Append(Render(si.Select));
                break;
            default: throw new SqlError(4405, "Unsupported INSERT source.");
        }
        return sb.ToString();
    }

    /// <summary>An expression stored into a column of the given type, brought to the stand-in's storage form.</summary>
    public string StoreExpr(ScalarExpression e, SqlType colType)
    {
        string r = Render(e);
        if (colType == null) return r;
        var et = Infer(e);
        if (colType.Kind == TypeKind.Date && colType.Name is "date" or "smalldatetime") return $"tsql_cast({r}, '{colType.Name}', NULL, 0)";
        if (colType.Kind == TypeKind.Date && et?.Kind != TypeKind.Date) return $"tsql_dt({r})";
        if (colType.Kind == TypeKind.Guid) return $"upper({r})";
        if (colType.Name == "bit" && et?.Kind == TypeKind.String) return $"tsql_cast({r}, 'bit', NULL, 0)";
        if (colType.Kind == TypeKind.String && et != null && et.Kind != TypeKind.String) return $"tsql_cast({r}, 'nvarchar', NULL, 0)";
        return r;
    }

    public string Update(UpdateSpecification up, out string table)
    {
        string alias;
        table = ResolveTarget(up.Target, up.FromClause, out alias, out string tsql);
        bool selfJoin = up.FromClause != null && alias != null;
        var sb = new StringBuilder("UPDATE ").Append(tsql);
        if (selfJoin) sb.Append(" AS \"__t\"");
        if (up.FromClause != null) PushScope(up.FromClause); else PushTable(table, null);
        try
        {
            var colTypes = s.TableColumns(table);
            sb.Append(" SET ").Append(string.Join(", ", up.SetClauses.Select(sc =>
            {
                if (sc is AssignmentSetClause a)
                {
                    // An UPDATE that sets a variable, as in SET @v = column, is refused with error
                    // 4406 here, while SQL Server accepts it.
                    if (a.Column == null && a.Variable != null) throw new SqlError(4406, "SET @variable = column in UPDATE is not supported by the stand-in.");
                    string col = a.Column.MultiPartIdentifier.Identifiers[^1].Value;
                    colTypes.TryGetValue(col, out var ct);
                    string val = a.AssignmentKind == AssignmentKind.Equals ? StoreExpr(a.NewValue, ct)
                        : AddOrOp(Render(a.Column), a.AssignmentKind, Render(a.NewValue));
                    return Q(col) + " = " + val;
                }
                throw new SqlError(4406, "Unsupported SET clause.");
            })));
            if (up.FromClause != null) sb.Append(" FROM ").Append(string.Join(", ", up.FromClause.TableReferences.Select(Render)));
            var where = new List<string>();
            if (selfJoin) where.Add("\"__t\".rowid = " + Q(alias) + ".rowid");
            if (up.WhereClause != null) where.Add("(" + Render(up.WhereClause.SearchCondition) + ")");
            if (where.Count > 0) sb.Append(" WHERE ").Append(string.Join(" AND ", where));
            return sb.ToString();
        }
        finally { PopScope(); }
    }

    /// <summary>
    /// The %=, &amp;=, |= and ^= forms fall to the last arm, so the column simply takes the
    /// right-hand value here, while SQL Server applies the operator.
    /// </summary>
    static string AddOrOp(string col, AssignmentKind k, string v) => k switch
    {
        AssignmentKind.AddEquals => $"tsql_add({col}, {v})", AssignmentKind.SubtractEquals => $"({col} - {v})",
        AssignmentKind.MultiplyEquals => $"({col} * {v})", AssignmentKind.DivideEquals => $"({col} / {v})", _ => v
    };

    /// <summary>The real table of an UPDATE/DELETE target; alias is set when the target is also named in FROM.</summary>
    string ResolveTarget(TableReference target, FromClause from, out string alias, out string tsql)
    {
        alias = null;
        if (target is VariableTableReference vt) { var tn = frame.TableVariable(vt.Variable.Name); tsql = Q(tn); return tn; }
        var nt = target as NamedTableReference ?? throw new SqlError(4405, "Unsupported UPDATE/DELETE target.");
        string name = BaseName(nt.SchemaObject);
        if (from != null)
        {
            foreach (var r in Flatten(from.TableReferences))
                if (r is NamedTableReference fr && nt.SchemaObject.SchemaIdentifier == null &&
                    ((fr.Alias != null && fr.Alias.Value.Equals(name, StringComparison.OrdinalIgnoreCase)) || (fr.Alias == null && BaseName(fr.SchemaObject).Equals(name, StringComparison.OrdinalIgnoreCase))))
                {
                    alias = fr.Alias?.Value ?? BaseName(fr.SchemaObject);
                    tsql = TableName(fr.SchemaObject);
                    return BaseName(fr.SchemaObject);
                }
                else if (r is NamedTableReference fr2 && BaseName(fr2.SchemaObject).Equals(name, StringComparison.OrdinalIgnoreCase))
                {
                    alias = fr2.Alias?.Value ?? name; tsql = TableName(nt.SchemaObject); return name;
                }
        }
        tsql = TableName(nt.SchemaObject);
        return name;
    }

    static IEnumerable<TableReference> Flatten(IEnumerable<TableReference> refs)
    {
        foreach (var r in refs)
        {
            if (r is JoinTableReference j) { foreach (var x in Flatten(new[] { j.FirstTableReference, j.SecondTableReference })) yield return x; }
            else if (r is JoinParenthesisTableReference jp) { foreach (var x in Flatten(new[] { jp.Join })) yield return x; }
            else yield return r;
        }
    }

    public string Delete(DeleteSpecification del, out string table)
    {
        table = ResolveTarget(del.Target, del.FromClause, out var alias, out var tsql);
        if (del.FromClause == null)
        {
            PushTable(table, null);
            try { return "DELETE FROM " + tsql + (del.WhereClause != null ? " WHERE " + Render(del.WhereClause.SearchCondition) : ""); }
            finally { PopScope(); }
        }
        PushScope(del.FromClause);
        try
        {
            string from = string.Join(", ", del.FromClause.TableReferences.Select(Render));
            string key = alias != null ? Q(alias) + ".rowid" : tsql + ".rowid";
            if (alias == null) from = tsql + ", " + from;
            return "DELETE FROM " + tsql + " WHERE rowid IN (SELECT " + key + " FROM " + from + (del.WhereClause != null ? " WHERE " + Render(del.WhereClause.SearchCondition) : "") + ")";
        }
        finally { PopScope(); }
    }

    public string Returning(OutputClause oc)
    {
        if (oc == null) return "";
        return " RETURNING " + string.Join(", ", oc.SelectColumns.Select(c =>
        {
            if (c is SelectScalarExpression se && se.Expression is ColumnReferenceExpression cr && cr.MultiPartIdentifier != null)
                return (cr.ColumnType == Microsoft.SqlServer.TransactSql.ScriptDom.ColumnType.Wildcard ? "*" : Q(cr.MultiPartIdentifier.Identifiers[^1].Value)) + (se.ColumnName != null ? " AS " + Q(se.ColumnName.Value) : "");
            if (c is SelectStarExpression) return "*";
            return Render(c);
        }));
    }

    // ------------------------------------------------------------------ DDL
    public List<string> CreateTable(TableDefinition def, string tableName, bool temp, out (string col, long seed, long incr, string type)? identity)
    {
        identity = null;
        var pkTable = def.TableConstraints.OfType<UniqueConstraintDefinition>().FirstOrDefault(u => u.IsPrimaryKey);
        var parts = new List<string>();
        var extra = new List<string>();
        bool pkInline = false;
        foreach (var col in def.ColumnDefinitions)
        {
            string name = col.ColumnIdentifier.Value;
            SqlType t = col.DataType != null ? TypeOf(col.DataType) : SqlType.Make("nvarchar");
            if (col.ComputedColumnExpression != null) { parts.Add(Q(name) + " " + " AS (" + Render(col.ComputedColumnExpression) + ")"); continue; }
            bool isPk = col.Constraints.OfType<UniqueConstraintDefinition>().Any(u => u.IsPrimaryKey)
                || (pkTable != null && pkTable.Columns.Count == 1 && pkTable.Columns[0].Column.MultiPartIdentifier.Identifiers[^1].Value.Equals(name, StringComparison.OrdinalIgnoreCase));
            var sb = new StringBuilder(Q(name)).Append(' ');
            if (col.IdentityOptions != null)
            {
                long seed = col.IdentityOptions.IdentitySeed != null ? long.Parse(col.IdentityOptions.IdentitySeed is UnaryExpression ue ? "-" + ((Literal)ue.Expression).Value : ((Literal)col.IdentityOptions.IdentitySeed).Value) : 1;
                long incr = col.IdentityOptions.IdentityIncrement != null ? long.Parse(((Literal)col.IdentityOptions.IdentityIncrement).Value) : 1;
                identity = (name, seed, incr, t.ToString());
                if (isPk && t.Kind == TypeKind.Int && incr == 1)
                {
                    sb.Append("INTEGER PRIMARY KEY AUTOINCREMENT"); pkInline = true;
                    parts.Add(sb.ToString()); continue;
                }
            }
            sb.Append(t.ToString());
            if (t.Kind == TypeKind.String) sb.Append(" COLLATE NOCASE");
            foreach (var c in col.Constraints)
            {
                switch (c)
                {
                    case NullableConstraintDefinition n: if (!n.Nullable && col.IdentityOptions == null) sb.Append(" NOT NULL"); break;
                    case UniqueConstraintDefinition u when u.IsPrimaryKey: if (pkTable == null) { sb.Append(" PRIMARY KEY"); pkInline = true; } break;
                    case UniqueConstraintDefinition: sb.Append(" UNIQUE"); break;
                    case DefaultConstraintDefinition d: sb.Append(" DEFAULT (").Append(StoreExpr(d.Expression, t)).Append(')'); break;
                    // CHECK constraints are dropped here, so rows that break them are stored,
                    // while SQL Server rejects such rows.
                    case CheckConstraintDefinition: break;
                }
            }
            if (col.DefaultConstraint != null) sb.Append(" DEFAULT (").Append(StoreExpr(col.DefaultConstraint.Expression, t)).Append(')');
            parts.Add(sb.ToString());
        }
        foreach (var tc in def.TableConstraints)
        {
            if (tc is UniqueConstraintDefinition u)
            {
                if (u.IsPrimaryKey && pkInline) continue;
                parts.Add((u.IsPrimaryKey ? "PRIMARY KEY (" : "UNIQUE (") + string.Join(", ", u.Columns.Select(c => Q(c.Column.MultiPartIdentifier.Identifiers[^1].Value))) + ")");
            }
        }
        var list = new List<string> { (temp ? "CREATE TEMP TABLE " : "CREATE TABLE ") + Q(tableName) + " (" + string.Join(", ", parts) + ")" };
        // Without an inline INTEGER PRIMARY KEY, the identity value is MAX + increment, taken
        // after the insert, so deleting the highest rows lets their values come back. SQL Server
        // does not reuse identity values that way. With seed 100 and increment 5, the first row
        // gets IFNULL(NULL, 95) + 5 = 100.
        if (identity != null && !pkInline)
        {
            var (ic, seed, incr, _) = identity.Value;
            list.Add($"CREATE TRIGGER {Q("__ident_" + tableName)} AFTER INSERT ON {Q(tableName)} WHEN NEW.{Q(ic)} IS NULL BEGIN UPDATE {Q(tableName)} SET {Q(ic)} = (SELECT IFNULL(MAX({Q(ic)}), {seed - incr}) + {incr} FROM {Q(tableName)}) WHERE rowid = NEW.rowid; END");
        }
        else if (identity != null && identity.Value.seed != 1)
            list.Add($"INSERT INTO sqlite_sequence (name, seq) VALUES ({Lit(tableName)}, {identity.Value.seed - 1})");
        return list;
    }

    public List<string> AlterTableAdd(AlterTableAddTableElementStatement a)
    {
        string table = TableName(a.SchemaObjectName);
        var list = new List<string>();
        foreach (var col in a.Definition.ColumnDefinitions)
        {
            var t = col.DataType != null ? TypeOf(col.DataType) : SqlType.Make("nvarchar");
            var sb = new StringBuilder("ALTER TABLE ").Append(table).Append(" ADD COLUMN ").Append(Q(col.ColumnIdentifier.Value)).Append(' ').Append(t.ToString());
            if (t.Kind == TypeKind.String) sb.Append(" COLLATE NOCASE");
            var dflt = col.DefaultConstraint?.Expression ?? col.Constraints.OfType<DefaultConstraintDefinition>().FirstOrDefault()?.Expression;
            if (dflt != null) sb.Append(" DEFAULT (").Append(StoreExpr(dflt, t)).Append(')');
            list.Add(sb.ToString());
        }
        return list;
    }

    public string CreateIndex(CreateIndexStatement ci)
    {
        // The stored index name is the T-SQL name plus "__" plus the table, and IF NOT EXISTS
        // makes a repeated CREATE INDEX do nothing here, while SQL Server raises an error for an
        // index that already exists.
        return "CREATE " + (ci.Unique ? "UNIQUE " : "") + "INDEX IF NOT EXISTS " + Q(ci.Name.Value + "__" + BaseName(ci.OnName)) + " ON " + TableName(ci.OnName) + " (" +
            string.Join(", ", ci.Columns.Select(c => Q(c.Column.MultiPartIdentifier.Identifiers[^1].Value) + (c.SortOrder == SortOrder.Descending ? " DESC" : ""))) + ")";
    }
}
