// A stand-in for Microsoft SQL Server for this program's tests and runs.
// Interpreter.cs: runs T-SQL statements one by one: procedural statements (DECLARE, SET, IF,
// WHILE, RETURN, TRY/CATCH, RAISERROR, cursors, transactions) are interpreted here, queries and
// DML are translated and run on SQLite, DDL keeps procedures/functions in the database file.
using Microsoft.Data.Sqlite;
using Microsoft.SqlServer.TransactSql.ScriptDom;

namespace SqlServerStandIn;

/// <summary>
/// Interprets T-SQL for one session statement by statement. Exec dispatches each statement kind,
/// and the Flow value it returns carries BREAK, CONTINUE and RETURN outward through the nested
/// ExecList, IF, WHILE and TRY/CATCH calls. ExecList catches a failing statement, records its
/// number in LastError, and either rethrows it to an enclosing TRY (when tryDepth is above zero) or
/// reports it and moves on to the next statement. Queries and DML are rendered by Translator and
/// run on the session's SQLite connection, while procedure, function and trigger bodies are stored
/// as text in __modules.
/// </summary>
public enum Flow { Normal, Break, Continue, Return }

public sealed partial class Session
{
    public Flow ExecList(IList<TSqlStatement> list, Frame f, TdsWriter w)
    {
        foreach (var st in list)
        {
            Flow flow;
            int undoMark = undo.Count;
            try
            {
                flow = Exec(st, f, w);
            }
            catch (Exception ex) when (ex is SqlError || ex is SqliteException || ex is InvalidCastException || ex is FormatException || ex is OverflowException || ex is NotSupportedException || ex is InvalidOperationException)
            {
                if (undo.Count > undoMark) undo.RemoveRange(undoMark, undo.Count - undoMark);   // SQLite undid the failed statement's rows
                var e = ex switch
                {
                    SqlError se => se,
                    SqliteException sq => sq.InnerException is SqlError inner ? inner : MapError(sq, Conn),
                    _ => new SqlError(245, "Conversion failed: " + ex.Message, 16)
                };
                if (ex is not SqlError) Log.Write("statement failed: " + ex.Message + " :: " + Text(st));
                LastError = e.Number;
                if (tryDepth > 0) throw e;
                WriteError(w, e, f.ProcName);
                Done(w, f, 0, -1, true);
                // Only errors of severity 20 or more stop the rest of this statement list. SQL
                // Server treats such errors as fatal and closes the connection, which this stub
                // does not do.
                if (e.Severity >= 20) return Flow.Return;
                continue;
            }
            if (flow != Flow.Normal) return flow;
        }
        return Flow.Normal;
    }

    static string Text(TSqlFragment f)
    {
        if (f == null || f.FirstTokenIndex < 0) return "";
        var sb = new System.Text.StringBuilder();
        for (int i = f.FirstTokenIndex; i <= f.LastTokenIndex; i++) sb.Append(f.ScriptTokenStream[i].Text);
        var s = sb.ToString();
        return s.Length > 300 ? s[..300] + "..." : s;
    }

    static string FullText(TSqlFragment f)
    {
        var sb = new System.Text.StringBuilder();
        for (int i = f.FirstTokenIndex; i <= f.LastTokenIndex; i++) sb.Append(f.ScriptTokenStream[i].Text);
        return sb.ToString();
    }

    void Ok() { LastError = 0; }

    Flow Exec(TSqlStatement st, Frame f, TdsWriter w)
    {
        Log.Debug("exec: " + Text(st));
        if (FmtOnly && st is InsertStatement or UpdateStatement or DeleteStatement or ExecuteStatement or TruncateTableStatement) return Flow.Normal;
        switch (st)
        {
            case BeginEndBlockStatement b: return ExecList(b.StatementList.Statements, f, w);
            case DeclareVariableStatement d:
                foreach (var el in d.Declarations)
                {
                    var t = Translator.TypeOf(el.DataType);
                    var name = el.VariableName.Value.ToLowerInvariant();
                    if (el.DataType is SqlDataTypeReference sd && sd.SqlDataTypeOption == SqlDataTypeOption.Cursor) { f.Vars[name] = new Variable { Type = t }; continue; }
                    f.Vars[name] = new Variable { Type = t, Value = null };
                    if (el.Value != null) f.Set(name, Eval(el.Value, f));
                }
                Ok(); return Flow.Normal;
            case DeclareTableVariableStatement dt:
                {
                    string tn = $"__tv{Spid}_{++tableVarSeq}_{dt.Body.VariableName.Value.TrimStart('@')}";
                    f.TableVars[dt.Body.VariableName.Value.ToLowerInvariant()] = tn;
                    CreateTable(tn, dt.Body.Definition, true, f);
                    Ok(); return Flow.Normal;
                }
            case SetVariableStatement sv:
                {
                    if (sv.Variable == null) return Flow.Normal;
                    string name = sv.Variable.Name;
                    object v;
                    if (sv.CursorDefinition != null) { DeclareCursor(name, sv.CursorDefinition, f); return Flow.Normal; }
                    if (sv.AssignmentKind == AssignmentKind.Equals) v = Eval(sv.Expression, f);
                    else
                    {
                        var tr = new Translator(this, f);
                        var ssv = new SelectSetVariable { Variable = sv.Variable, AssignmentKind = sv.AssignmentKind, Expression = sv.Expression };
                        v = Scalar("SELECT " + tr.Render(ssv), tr, f);
                    }
                    f.Set(name, v);
                    RowCount = 1; Ok(); return Flow.Normal;
                }
            case PredicateSetStatement ps:
                if ((ps.Options & SetOptions.NoCount) != 0) NoCount = ps.IsOn;
                if ((ps.Options & SetOptions.FmtOnly) != 0) FmtOnly = ps.IsOn;
                if ((ps.Options & SetOptions.NoBrowsetable) != 0) BrowseInfo = ps.IsOn;
                return Flow.Normal;
            // These SET options are accepted and have no effect. In SQL Server, for example, SET
            // ROWCOUNT limits the rows a statement affects and SET IDENTITY_INSERT allows explicit
            // values in an identity column.
            case SetTransactionIsolationLevelStatement: case SetIdentityInsertStatement: case SetRowCountStatement: case SetOnOffStatement:
            case SetCommandStatement: case SetErrorLevelStatement: case SetTextSizeStatement:
                return Flow.Normal;
            case SelectStatement ss: SelectStmt(ss, f, w); return Flow.Normal;
            case IfStatement ifs:
                if (Test(ifs.Predicate, f)) return Exec(ifs.ThenStatement, f, w);
                if (ifs.ElseStatement != null) return Exec(ifs.ElseStatement, f, w);
                return Flow.Normal;
            case WhileStatement ws:
                {
                    int guard = 0;
                    while (Test(ws.Predicate, f))
                    {
                        // A WHILE loop that passes 10,000,000 iterations raises error 50000 here.
                        // SQL Server puts no such limit on loops.
                        if (++guard > 10_000_000) throw new SqlError(50000, "WHILE loop ran too long.");
                        var flow = ws.Statement == null ? Flow.Normal : Exec(ws.Statement, f, w);
                        if (flow == Flow.Break) break;
                        if (flow == Flow.Return) return flow;
                    }
                    return Flow.Normal;
                }
            case BreakStatement: return Flow.Break;
            case ContinueStatement: return Flow.Continue;
            case ReturnStatement rs:
                f.ReturnValue = rs.Expression != null ? Eval(rs.Expression, f) : null;
                return Flow.Return;
            case PrintStatement pr:
                {
                    var v = Eval(pr.Expression, f);
                    if (capture == null) w?.Message(false, 0, 1, 0, Conv.ToStr(v) ?? "", f.ProcName, 1);
                    return Flow.Normal;
                }
            case RaiseErrorStatement re: RaiseError(re, f, w); return Flow.Normal;
            case ThrowStatement th:
                if (th.ErrorNumber == null) throw f.Caught ?? new SqlError(50000, "THROW without an error.");
                throw new SqlError((int)Conv.ToLong(Eval(th.ErrorNumber, f)), Conv.ToStr(Eval(th.Message, f)), 16, (int)Conv.ToLong(Eval(th.State, f)));
            case TryCatchStatement tc:
                {
                    tryDepth++;
                    Flow flow;
                    try { flow = ExecList(tc.TryStatements.Statements, f, w); tryDepth--; }
                    catch (SqlError e)
                    {
                        tryDepth--;
                        var saved = f.Caught; f.Caught = e;
                        try { flow = ExecList(tc.CatchStatements.Statements, f, w); } finally { f.Caught = saved; }
                    }
                    return flow;
                }
            case BeginTransactionStatement: BeginTran(w); Done(w, f, 0xE0, -1); return Flow.Normal;
            case CommitTransactionStatement: CommitTran(w); Done(w, f, 0xE0, -1); return Flow.Normal;
            case RollbackTransactionStatement rb: RollbackTran(w, rb.Name?.Value); Done(w, f, 0xE0, -1); return Flow.Normal;
            case SaveTransactionStatement sv2:
                SaveTran(sv2.Name.Value);
                return Flow.Normal;
            case ExecuteStatement ex: ExecuteStmt(ex, f, w); return Flow.Normal;
            case InsertStatement ins: InsertStmt(ins, f, w); return Flow.Normal;
            case UpdateStatement up:
                {
                    var tr = new Translator(this, f);
                    var sql = tr.Update(up.UpdateSpecification, out var table) + tr.Returning(up.UpdateSpecification.OutputClause);
                    Dml(sql, tr, f, w, 0xC5, up.UpdateSpecification.OutputClause != null, up.UpdateSpecification.OutputIntoClause, null);
                    return Flow.Normal;
                }
            case DeleteStatement del:
                {
                    var tr = new Translator(this, f);
                    var sql = tr.Delete(del.DeleteSpecification, out var table) + tr.Returning(del.DeleteSpecification.OutputClause);
                    Dml(sql, tr, f, w, 0xC4, del.DeleteSpecification.OutputClause != null, del.DeleteSpecification.OutputIntoClause, null);
                    return Flow.Normal;
                }
            case TruncateTableStatement tt:
                {
                    var tr = new Translator(this, f);
                    Raw("DELETE FROM " + tr.TableName(tt.TableName));
                    try { Raw("DELETE FROM sqlite_sequence WHERE name = " + Translator.Lit(Translator.BaseName(tt.TableName))); } catch (SqliteException) { }
                    Ok(); return Flow.Normal;
                }
            case CreateTableStatement ct:
                CreateTable(Translator.BaseName(ct.SchemaObjectName), ct.Definition, Translator.BaseName(ct.SchemaObjectName).StartsWith("#"), f);
                Ok(); return Flow.Normal;
            case DropTableStatement dt2:
                foreach (var o in dt2.Objects)
                {
                    string name = Translator.BaseName(o);
                    if (!dt2.IsIfExists && !TableExists(name)) throw new SqlError(3701, $"Cannot drop the table '{name}', because it does not exist or you do not have permission.", 11);
                    Raw((name.StartsWith("#") ? "DROP TABLE IF EXISTS temp." : "DROP TABLE IF EXISTS ") + Translator.Q(name));
                    colCache.Remove(name); tempIdentity.Remove(name);
                    if (!name.StartsWith("#")) DeleteIdentity(name);
                }
                Ok(); return Flow.Normal;
            case AlterTableAddTableElementStatement at:
                {
                    var tr = new Translator(this, f);
                    foreach (var sql in tr.AlterTableAdd(at)) Raw(sql);
                    colCache.Clear(); Ok(); return Flow.Normal;
                }
            case AlterTableDropTableElementStatement ad:
                {
                    var tr = new Translator(this, f);
                    foreach (var el in ad.AlterTableDropTableElements)
                        if (el.TableElementType == TableElementType.Column)
                        {
                            // When dropping a column fails for any reason other than the column
                            // being absent, the error is logged and the statement still succeeds.
                            // SQL Server instead raises an error, for example when a constraint
                            // depends on the column.
                            try { DropUndoTriggers(); Raw("ALTER TABLE " + tr.TableName(ad.SchemaObjectName) + " DROP COLUMN " + Translator.Q(el.Name.Value)); }
                            catch (SqliteException e) when (!e.Message.Contains("no such column")) { Log.Write("drop column ignored: " + e.Message); }
                        }
                    colCache.Clear(); Ok(); return Flow.Normal;
                }
            // Any other ALTER TABLE form, such as ALTER COLUMN or adding or dropping a constraint,
            // is accepted and changes nothing. SQL Server applies these changes.
            case AlterTableStatement: Log.Debug("ALTER TABLE accepted without effect"); Ok(); return Flow.Normal;
            case CreateIndexStatement ci:
                {
                    var tr = new Translator(this, f);
                    Raw(tr.CreateIndex(ci)); Ok(); return Flow.Normal;
                }
            case DropIndexStatement di:
                foreach (var c in di.DropIndexClauses)
                    if (c is DropIndexClause dc) Raw("DROP INDEX IF EXISTS " + Translator.Q(dc.Index.Value + "__" + Translator.BaseName(dc.Object)));
                Ok(); return Flow.Normal;
            case ViewStatementBody vb:
                {
                    string name = Translator.BaseName(vb.SchemaObjectName);
                    if (vb is CreateViewStatement && ViewExists(name)) throw new SqlError(2714, $"There is already an object named '{name}' in the database.");
                    var tr = new Translator(this, f);
                    string cols = vb.Columns.Count > 0 ? "(" + string.Join(", ", vb.Columns.Select(c => Translator.Q(c.Value))) + ")" : "";
                    string body = tr.Render(vb.SelectStatement);
                    if (tr.Params.Count > 0) throw new SqlError(50000, "Views cannot use variables.");
                    Raw("DROP VIEW IF EXISTS " + Translator.Q(name));
                    Raw("CREATE VIEW " + Translator.Q(name) + cols + " AS " + body);
                    Raw("DELETE FROM __viewcols WHERE view = " + Translator.Lit(name));
                    colCache.Remove(name);
                    var hints = Hints(vb.SelectStatement.QueryExpression, new Translator(this, f));
                    if (hints != null)
                        for (int i = 0; i < hints.Count; i++)
                        {
                            if (hints[i].type == null) continue;
                            string cn = i < vb.Columns.Count ? vb.Columns[i].Value : hints[i].name;
                            using var cmd = Conn.CreateCommand(); cmd.CommandText = "INSERT OR REPLACE INTO __viewcols VALUES (@v, @c, @t)";
                            cmd.Parameters.AddWithValue("@v", name); cmd.Parameters.AddWithValue("@c", cn ?? ""); cmd.Parameters.AddWithValue("@t", hints[i].type.ToString());
                            cmd.ExecuteNonQuery();
                        }
                    Ok(); return Flow.Normal;
                }
            case DropViewStatement dv:
                foreach (var o in dv.Objects) Raw("DROP VIEW IF EXISTS " + Translator.Q(Translator.BaseName(o)));
                Ok(); return Flow.Normal;
            case ProcedureStatementBody pb:
                StoreModule(Translator.BaseName(pb.ProcedureReference.Name), "P", pb, pb is CreateProcedureStatement); Ok(); return Flow.Normal;
            case FunctionStatementBody fb:
                StoreModule(Translator.BaseName(fb.Name), fb.ReturnType switch { ScalarFunctionReturnType => "FN", SelectFunctionReturnType => "IF", _ => "TF" }, fb, fb is CreateFunctionStatement);
                Ok(); return Flow.Normal;
            // The trigger text is stored, but no trigger ever fires on INSERT, UPDATE or DELETE in
            // this stub, unlike SQL Server.
            case TriggerStatementBody tb:
                StoreModule(Translator.BaseName(tb.Name), "TR", tb, tb is CreateTriggerStatement);
                Log.Write("trigger stored but not run by the stand-in: " + Translator.BaseName(tb.Name));
                Ok(); return Flow.Normal;
            case DropProcedureStatement dp: DropModules(dp.Objects, dp.IsIfExists); return Flow.Normal;
            case DropFunctionStatement df: DropModules(df.Objects, df.IsIfExists); return Flow.Normal;
            case DropTriggerStatement dtr: DropModules(dtr.Objects, dtr.IsIfExists); return Flow.Normal;
            case CreateDatabaseStatement cd:
                Databases.Create(cd.DatabaseName.Value); Ok(); return Flow.Normal;
            case DropDatabaseStatement dd:
                foreach (var db in dd.Databases)
                {
                    if (db.Value.Equals(Database, StringComparison.OrdinalIgnoreCase)) throw new SqlError(3702, $"Cannot drop database \"{db.Value}\" because it is currently in use.");
                    if (!Databases.Exists(db.Value)) { if (dd.IsIfExists) continue; throw new SqlError(3701, $"Cannot drop the database '{db.Value}', because it does not exist or you do not have permission."); }
                    Databases.Drop(db.Value);
                    Invalidate(db.Value, this);
                }
                Ok(); return Flow.Normal;
            case UseStatement us:
                {
                    string old = Database;
                    Use(us.DatabaseName.Value);
                    if (capture == null) { w?.EnvChange(1, Database, old); w?.Message(false, 5701, 2, 0, $"Changed database context to '{Database}'.", "", 1); }
                    Ok(); return Flow.Normal;
                }
            case CreateLoginStatement cl: AddLogin(cl.Name.Value); Ok(); return Flow.Normal;
            case DropLoginStatement dl: DropLogin(dl.Name.Value); Ok(); return Flow.Normal;
            case CreateUserStatement cu:
                { using var cmd = Conn.CreateCommand(); cmd.CommandText = "INSERT OR IGNORE INTO __users VALUES (@n)"; cmd.Parameters.AddWithValue("@n", cu.Name.Value); cmd.ExecuteNonQuery(); Ok(); return Flow.Normal; }
            case DropUserStatement du:
                { using var cmd = Conn.CreateCommand(); cmd.CommandText = "DELETE FROM __users WHERE name = @n"; cmd.Parameters.AddWithValue("@n", du.Name.Value); cmd.ExecuteNonQuery(); Ok(); return Flow.Normal; }
            case AlterLoginEnableDisableStatement ale: DisableLogin(ale.Name.Value, !ale.IsEnable); Ok(); return Flow.Normal;
            case AlterLoginOptionsStatement alo:
                foreach (var o in alo.Options.OfType<IdentifierPrincipalOption>().Where(o => o.OptionKind == PrincipalOptionKind.Name)) RenameLogin(alo.Name.Value, o.Identifier.Value);
                Ok(); return Flow.Normal;
            case AlterUserStatement au:
                foreach (var o in au.UserOptions.OfType<IdentifierPrincipalOption>().Where(o => o.OptionKind == PrincipalOptionKind.Name)) RenameUser(au.Name.Value, o.Identifier.Value);
                Ok(); return Flow.Normal;
            case BackupDatabaseStatement bd: Backup(bd, f, w); return Flow.Normal;
            case RestoreStatement rst: Restore(rst, f, w); return Flow.Normal;
            case DeclareCursorStatement dc2: DeclareCursor(dc2.Name.Value, dc2.CursorDefinition, f); return Flow.Normal;
            case OpenCursorStatement oc:
                {
                    var c = CursorOf(oc.Cursor, f);
                    var tr = new Translator(this, f);
                    string sql = tr.Render(c.Query);
                    using var cmd = Command(sql, tr, f); using var r = cmd.ExecuteReader();
                    c.Rows = new List<object[]>(); while (r.Read()) { var row = new object[r.FieldCount]; for (int i = 0; i < row.Length; i++) row[i] = r.IsDBNull(i) ? null : r.GetValue(i); c.Rows.Add(row); }
                    c.Pos = -1; Ok(); return Flow.Normal;
                }
            case FetchCursorStatement fc:
                {
                    var c = CursorOf(fc.Cursor, f);
                    if (c.Rows == null) throw new SqlError(16917, "Cursor is not open.");
                    var kind = fc.FetchType?.Orientation ?? FetchOrientation.Next;
                    // FETCH ABSOLUTE and FETCH RELATIVE fall into the default case and act as
                    // FETCH NEXT. SQL Server moves to the row number that was given.
                    c.Pos = kind switch { FetchOrientation.First => 0, FetchOrientation.Last => c.Rows.Count - 1, FetchOrientation.Prior => c.Pos - 1, _ => c.Pos + 1 };
                    if (c.Pos >= 0 && c.Pos < c.Rows.Count)
                    {
                        FetchStatus = 0;
                        for (int i = 0; i < fc.IntoVariables.Count; i++) f.Set(fc.IntoVariables[i].Name, c.Rows[c.Pos][i]);
                    }
                    else FetchStatus = -1;
                    Ok(); return Flow.Normal;
                }
            case CloseCursorStatement cc: { var c = CursorOf(cc.Cursor, f); c.Rows = null; return Flow.Normal; }
            case DeallocateCursorStatement dcs: cursors.Remove(dcs.Cursor.Name.Value); return Flow.Normal;
            // These statements succeed without doing anything. In SQL Server GOTO jumps to a
            // label, WAITFOR delays, GRANT, DENY and REVOKE change permissions, and KILL and
            // SHUTDOWN end sessions or the server.
            case GoToStatement: case LabelStatement: case WaitForStatement: case BackupTransactionLogStatement:
            case GrantStatement: case DenyStatement: case RevokeStatement: case DbccStatement: case CheckpointStatement:
            case ExecuteAsStatement: case RevertStatement: case CreateSchemaStatement: case CreateRoleStatement: case AlterRoleStatement:
            case AlterDatabaseStatement: case AlterLoginStatement: case CreateStatisticsStatement: case UpdateStatisticsStatement:
            case AlterAuthorizationStatement: case CreateTypeStatement: case ReconfigureStatement: case KillStatement: case ShutdownStatement:
                Ok(); return Flow.Normal;
        }
        // Any other statement kind is logged and skipped, and LastError is left unchanged, rather
        // than being run as SQL Server would run it.
        Log.Write("statement accepted without effect: " + st.GetType().Name + " :: " + Text(st));
        return Flow.Normal;
    }

    // ------------------------------------------------------------------ statements
    void SelectStmt(SelectStatement ss, Frame f, TdsWriter w)
    {
        var spec = ss.QueryExpression as QuerySpecification;
        var tr = new Translator(this, f);
        if (spec != null && spec.SelectElements.Any(e => e is SelectSetVariable))
        {
            var sql = tr.Ctes(ss.WithCtesAndXmlNamespaces) + tr.Render(spec);
            var vars = spec.SelectElements.Cast<SelectSetVariable>().Select(e => e.Variable.Name).ToList();
            using var cmd = Command(sql, tr, f);
            using var r = cmd.ExecuteReader();
            int n = 0;
            while (r.Read())
            {
                n++;
                for (int i = 0; i < vars.Count; i++) f.Set(vars[i], r.IsDBNull(i) ? null : r.GetValue(i));
            }
            RowCount = n; Ok();
            return;
        }
        if (ss.Into != null)
        {
            string name = Translator.BaseName(ss.Into);
            var sql = tr.Render(ss);
            Raw(name.StartsWith("#") ? "DROP TABLE IF EXISTS temp." + Translator.Q(name) : "SELECT 1");
            using (var cmd = Command((name.StartsWith("#") ? "CREATE TEMP TABLE " : "CREATE TABLE ") + Translator.Q(name) + " AS " + sql, tr, f)) cmd.ExecuteNonQuery();
            if (name.StartsWith("#")) f.TempTables.Add(name);
            colCache.Remove(name);
            using (var cmd = Conn.CreateCommand()) { cmd.CommandText = "SELECT COUNT(*) FROM " + Translator.Q(name); RowCount = (int)(long)cmd.ExecuteScalar(); }
            Done(w, f, 0xC1, RowCount); Ok();
            return;
        }
        var hints = Hints(ss.QueryExpression, tr);
        var bases = hints != null ? tr.LastBases : null;
        var q = tr.Render(ss);
        RunQuery(q, tr, f, w, hints, 0xC1, bases);
        Ok();
    }

    void Dml(string sql, Translator tr, Frame f, TdsWriter w, int curCmd, bool returning, OutputIntoClause into, string identityTable)
    {
        if (returning && into == null)
        {
            RunQuery(sql, tr, f, w, null, curCmd);
            Ok(); return;
        }
        if (into != null)
        {
            var rows = new List<object[]>();
            using (var cmd = Command(sql, tr, f)) using (var r = cmd.ExecuteReader())
                while (r.Read()) { var row = new object[r.FieldCount]; for (int i = 0; i < row.Length; i++) row[i] = r.IsDBNull(i) ? null : r.GetValue(i); rows.Add(row); }
            InsertRows(into.IntoTable, into.IntoTableColumns.Select(c => c.MultiPartIdentifier.Identifiers[^1].Value).ToList(), rows, f);
            RowCount = rows.Count; Done(w, f, curCmd, rows.Count); Ok(); return;
        }
        int n;
        using (var cmd = Command(sql, tr, f)) n = cmd.ExecuteNonQuery();
        RowCount = n;
        if (identityTable != null && n > 0)
        {
            var col = IdentityColumn(identityTable);
            if (col != null)
            {
                using var cmd = Conn.CreateCommand();
                cmd.CommandText = $"SELECT {Translator.Q(col)} FROM {Translator.Q(identityTable)} WHERE rowid = last_insert_rowid()";
                var v = cmd.ExecuteScalar();
                if (v != null && v is not DBNull) { Identity = v; f.ScopeIdentity = v; }
            }
        }
        Done(w, f, curCmd, n); Ok();
    }

    void InsertStmt(InsertStatement ins, Frame f, TdsWriter w)
    {
        var spec = ins.InsertSpecification;
        var tr = new Translator(this, f);
        if (spec.InsertSource is ExecuteInsertSource eis)
        {
            var saved = capture; var rows = new List<object[]>(); capture = rows;
            try { ExecuteSpec(eis.Execute, f, w); } finally { capture = saved; }
            InsertRows(spec.Target, spec.Columns.Select(c => c.MultiPartIdentifier.Identifiers[^1].Value).ToList(), rows, f);
            RowCount = rows.Count; Done(w, f, 0xC3, rows.Count); Ok();
            return;
        }
        var sql = tr.Ctes(ins.WithCtesAndXmlNamespaces) + tr.Insert(spec, out var table, out _) + tr.Returning(spec.OutputClause);
        Dml(sql, tr, f, w, 0xC3, spec.OutputClause != null, spec.OutputIntoClause, table);
    }

    void InsertRows(TableReference target, List<string> cols, List<object[]> rows, Frame f)
    {
        string table = target is VariableTableReference vt ? f.TableVariable(vt.Variable.Name) : Translator.BaseName(((NamedTableReference)target).SchemaObject);
        var types = TableColumns(table);
        if (cols.Count == 0) cols = types.Keys.Where(k => !IsIdentity(table, k)).ToList();
        foreach (var row in rows)
        {
            using var cmd = Conn.CreateCommand();
            int n = Math.Min(cols.Count, row.Length);
            cmd.CommandText = $"INSERT INTO {Translator.Q(table)} ({string.Join(", ", cols.Take(n).Select(Translator.Q))}) VALUES ({string.Join(", ", Enumerable.Range(0, n).Select(i => "@c" + i))})";
            for (int i = 0; i < n; i++) cmd.Parameters.AddWithValue("@c" + i, Conv.ToSqlite(types.TryGetValue(cols[i], out var t) ? Conv.Coerce(row[i], t) : row[i]));
            cmd.ExecuteNonQuery();
        }
    }

    void ExecuteStmt(ExecuteStatement ex, Frame f, TdsWriter w) => ExecuteSpec(ex.ExecuteSpecification, f, w);

    void ExecuteSpec(ExecuteSpecification spec, Frame f, TdsWriter w)
    {
        if (spec.ExecutableEntity is ExecutableStringList sl)
        {
            var sql = string.Concat(sl.Strings.Select(x => Conv.ToStr(Eval(x, f))));
            var script = Parse(sql, out var errors);
            if (errors.Count > 0) throw new SqlError(102, $"Incorrect syntax: {errors[0].Message}", 15);
            var inner = new Frame(this, f.Depth + 1) { ProcName = f.ProcName };
            try { foreach (var b in script.Batches) ExecList(b.Statements, inner, w); }
            finally { DropFrameObjects(inner); }
            return;
        }
        var pr = (ExecutableProcedureReference)spec.ExecutableEntity;
        string name;
        if (pr.ProcedureReference.ProcedureVariable != null) name = Conv.ToStr(f.Get(pr.ProcedureReference.ProcedureVariable.Name));
        else
        {
            var so = pr.ProcedureReference.ProcedureReference.Name;
            name = (so.DatabaseIdentifier != null ? so.DatabaseIdentifier.Value + ".dbo." : "") + so.BaseIdentifier.Value;
        }
        var args = new List<Arg>();
        var outs = new List<(Arg a, string var)>();
        foreach (var p in pr.Parameters)
        {
            var a = new Arg { Name = p.Variable?.Name, Output = p.IsOutput };
            if (p.ParameterValue is DefaultLiteral) a.Value = new DefaultMarker();
            else if (p.ParameterValue is ColumnReferenceExpression cr && cr.MultiPartIdentifier?.Count == 1) a.Value = cr.MultiPartIdentifier.Identifiers[0].Value;
            else a.Value = Eval(p.ParameterValue, f);
            if (p.ParameterValue is VariableReference vr) a.Type = f.VarType(vr.Name);
            if (p.IsOutput && p.ParameterValue is VariableReference vr2) outs.Add((a, vr2.Name));
            args.Add(a);
        }
        int rc = CallProcedure(name, args, f, w);
        foreach (var (a, v) in outs) f.Set(v, a.Value);
        if (spec.Variable != null) f.Set(spec.Variable.Name, (long)rc);
        Ok();
    }

    void RaiseError(RaiseErrorStatement re, Frame f, TdsWriter w)
    {
        var first = Eval(re.FirstParameter, f);
        // With a numeric message id, the text becomes just "Error" followed by the id. SQL Server
        // takes the text from sys.messages and fails if that id is not defined there.
        string fmt = first is long id ? $"Error {id}" : Conv.ToStr(first) ?? "";
        int sev = (int)Conv.ToLong(Eval(re.SecondParameter, f));
        int state = (int)Conv.ToLong(Eval(re.ThirdParameter, f));
        var args = re.OptionalParameters.Select(p => Eval(p, f)).ToList();
        int ai = 0;
        // Flags, width and precision in the format string are matched but then ignored: each
        // argument is inserted as plain text. SQL Server applies width and precision, and it
        // formats %x, %X and %o as hexadecimal or octal.
        string msg = System.Text.RegularExpressions.Regex.Replace(fmt, @"%[-+ 0#]*(\d+|\*)?(\.(\d+|\*))?(l|h|I64)?([disuxXo%])", m =>
        {
            if (m.Groups[5].Value == "%") return "%";
            if (ai >= args.Count) return "(null)";
            var v = args[ai++];
            return v == null ? "(null)" : Conv.ToStr(v);
        });
        int number = first is long n2 ? (int)n2 : 50000;
        if (sev >= 11) throw new SqlError(number, msg, sev, state);
        if (capture == null) w?.Message(false, number, state, sev, msg, f.ProcName, 1);
    }

    // ------------------------------------------------------------------ DDL helpers
    void CreateTable(string name, TableDefinition def, bool temp, Frame f)
    {
        if (TableExists(name) && !name.StartsWith("__tv")) throw new SqlError(2714, $"There is already an object named '{name}' in the database.");
        var tr = new Translator(this, f);
        var sqls = tr.CreateTable(def, name, temp, out var identity);
        foreach (var s in sqls) Raw(s);
        colCache.Remove(name);
        if (identity != null)
        {
            if (temp) tempIdentity[name] = identity.Value.col;
            else
            {
                using var cmd = Conn.CreateCommand(); cmd.CommandText = "INSERT OR REPLACE INTO __identity (tbl, col, seed, incr, type) VALUES (@t, @c, @s, @i, @y)"; cmd.Parameters.AddWithValue("@y", identity.Value.type);
                cmd.Parameters.AddWithValue("@t", name); cmd.Parameters.AddWithValue("@c", identity.Value.col); cmd.Parameters.AddWithValue("@s", identity.Value.seed); cmd.Parameters.AddWithValue("@i", identity.Value.incr);
                cmd.ExecuteNonQuery();
            }
        }
        if (temp && name.StartsWith("#") && f.Depth > 0) f.TempTables.Add(name);
    }

    void DeleteIdentity(string name)
    {
        using var cmd = Conn.CreateCommand(); cmd.CommandText = "DELETE FROM __identity WHERE tbl = @t"; cmd.Parameters.AddWithValue("@t", name); cmd.ExecuteNonQuery();
    }

    bool TableExists(string name)
    {
        using var cmd = Conn.CreateCommand();
        cmd.CommandText = name.StartsWith("#") || name.StartsWith("__tv") ? "SELECT COUNT(*) FROM temp.sqlite_master WHERE name = @n AND type = 'table'" : "SELECT COUNT(*) FROM main.sqlite_master WHERE name = @n COLLATE NOCASE AND type = 'table'";
        cmd.Parameters.AddWithValue("@n", name);
        return (long)cmd.ExecuteScalar() > 0;
    }
    bool ViewExists(string name)
    {
        using var cmd = Conn.CreateCommand(); cmd.CommandText = "SELECT COUNT(*) FROM main.sqlite_master WHERE name = @n COLLATE NOCASE AND type = 'view'";
        cmd.Parameters.AddWithValue("@n", name); return (long)cmd.ExecuteScalar() > 0;
    }

    void StoreModule(string name, string type, TSqlFragment body, bool create)
    {
        string def = FullText(body);
        var (oldType, _) = Module(name);
        if (create && oldType != null) throw new SqlError(2714, $"There is already an object named '{name}' in the database.");
        using var cmd = Conn.CreateCommand();
        cmd.CommandText = "INSERT OR REPLACE INTO __modules (name, type, definition, create_date) VALUES (@n, @t, @d, @c)";
        cmd.Parameters.AddWithValue("@n", name); cmd.Parameters.AddWithValue("@t", type); cmd.Parameters.AddWithValue("@d", def); cmd.Parameters.AddWithValue("@c", Conv.DateText(DateTime.Now));
        cmd.ExecuteNonQuery();
        fnCache.Remove(name);
    }

    void DropModules(IList<SchemaObjectName> names, bool ifExists)
    {
        foreach (var o in names)
        {
            string name = Translator.BaseName(o);
            using var cmd = Conn.CreateCommand(); cmd.CommandText = "DELETE FROM __modules WHERE name = @n"; cmd.Parameters.AddWithValue("@n", name);
            if (cmd.ExecuteNonQuery() == 0 && !ifExists) throw new SqlError(3701, $"Cannot drop the object '{name}', because it does not exist or you do not have permission.", 11);
            fnCache.Remove(name);
        }
        Ok();
    }

    // ------------------------------------------------------------------ cursors
    void DeclareCursor(string name, CursorDefinition def, Frame f)
    {
        // The cursor's options (LOCAL or GLOBAL, STATIC, SCROLL and the others) are ignored, and
        // every cursor is kept by name for the whole session. SQL Server limits a LOCAL cursor to
        // the batch or procedure that declared it.
        cursors[name] = new Cursor { Query = def.Select };
    }
    Cursor CursorOf(CursorId id, Frame f)
    {
        string name = id.Name.Value ?? "";
        if (id.Name.ValueExpression is VariableReference vr) name = vr.Name;
        if (cursors.TryGetValue(name, out var c)) return c;
        throw new SqlError(16916, $"A cursor with the name '{name}' does not exist.");
    }

    // ------------------------------------------------------------------ backup and restore (file copies, recorded in msdb)
    string DiskOf(IList<DeviceInfo> devices, Frame f)
    {
        var d = devices.FirstOrDefault() ?? throw new SqlError(3201, "No backup device given.");
        return Conv.ToStr(Eval(d.PhysicalDevice ?? (ScalarExpression)new StringLiteral { Value = d.LogicalDevice?.Value }, f));
    }

    void Backup(BackupDatabaseStatement bd, Frame f, TdsWriter w)
    {
        string db = bd.DatabaseName.ValueExpression is VariableReference dbVar ? Conv.ToStr(f.Get(dbVar.Name)) : bd.DatabaseName.Value;
        string file = DiskOf(bd.Devices, f).Replace('\\', '/');
        if (!Databases.Exists(db)) throw new SqlError(911, $"Database '{db}' does not exist.");
        var start = DateTime.Now;
        try { var dir = Path.GetDirectoryName(file); if (!string.IsNullOrEmpty(dir)) Directory.CreateDirectory(dir); } catch { }
        if (File.Exists(file)) File.Delete(file);
        Progress(bd.Options, w, "BACKUP");
        if (!BackupShared(db, file))
            using (var c = Databases.Open(db)) using (var cmd = c.CreateCommand()) { cmd.CommandText = "VACUUM INTO @f"; cmd.Parameters.AddWithValue("@f", file); cmd.ExecuteNonQuery(); }
        using (var c = Databases.Open("msdb"))
        using (var cmd = c.CreateCommand())
        {
            cmd.CommandText = "INSERT INTO backupmediafamily (physical_device_name, device_type) VALUES (@f, 2); INSERT INTO backupset (media_set_id, database_name, name, type, backup_start_date, backup_finish_date, backup_size, server_name, user_name, recovery_model) VALUES (last_insert_rowid(), @d, @n, 'D', @s, @e, @z, @srv, @u, 'SIMPLE')";
            cmd.Parameters.AddWithValue("@f", file); cmd.Parameters.AddWithValue("@d", Databases.NameOf(db)); cmd.Parameters.AddWithValue("@n", Databases.NameOf(db) + "-Full Database Backup");
            cmd.Parameters.AddWithValue("@s", Conv.DateText(start)); cmd.Parameters.AddWithValue("@e", Conv.DateText(DateTime.Now)); cmd.Parameters.AddWithValue("@z", new FileInfo(file).Length);
            cmd.Parameters.AddWithValue("@srv", Program.ServerName); cmd.Parameters.AddWithValue("@u", User);
            cmd.ExecuteNonQuery();
        }
        if (capture == null) w?.Message(false, 3014, 1, 0, $"BACKUP DATABASE successfully processed.", "", 1);
        Ok();
    }

    /// <summary>While a transaction is open on the database, the file lacks what its sessions wrote (and SQLite can neither
    /// VACUUM nor back up a connection in a write transaction): the backup is copied object by object through their connection.</summary>
    bool BackupShared(string name, string file)
    {
        var d = SharedDb.Get(name);
        bool own = inside && d == db;
        if (!own && !Monitor.TryEnter(d.Gate, TimeSpan.FromSeconds(5))) { Log.Write($"backup of {name}: its sessions are busy, only the committed work is saved"); return false; }
        try
        {
            if (d.Closed || !d.InTransaction) return false;
            using var dest = new SqliteConnection(new SqliteConnectionStringBuilder { DataSource = file, Pooling = false }.ToString());
            dest.Open();
            using var tx = dest.BeginTransaction();
            var objects = new List<(string type, string name, string sql)>();
            using (var cmd = d.Conn.CreateCommand())
            {
                cmd.CommandText = "SELECT type, name, sql FROM main.sqlite_master WHERE sql IS NOT NULL AND substr(name, 1, 7) <> 'sqlite_' ORDER BY rowid";
                using var r = cmd.ExecuteReader(); while (r.Read()) objects.Add((r.GetString(0), r.GetString(1), r.GetString(2)));
            }
            void Run(SqliteCommand c, string sql) { c.CommandText = sql; c.ExecuteNonQuery(); }
            using var w = dest.CreateCommand();
            foreach (var o in objects.Where(o => o.type == "table")) Run(w, o.sql);
            foreach (var t in objects.Where(o => o.type == "table").Select(o => o.name).Append("sqlite_sequence"))
            {
                var cols = new List<string>();   // without the computed columns
                using (var cmd = d.Conn.CreateCommand())
                {
                    cmd.CommandText = "SELECT name FROM pragma_table_info(@t, 'main')"; cmd.Parameters.AddWithValue("@t", t);
                    using var r = cmd.ExecuteReader(); while (r.Read()) cols.Add(Translator.Q(r.GetString(0)));
                }
                if (cols.Count == 0) continue;
                using (var cmd = d.Conn.CreateCommand())
                {
                    cmd.CommandText = $"SELECT {string.Join(", ", cols)} FROM main.{Translator.Q(t)}";
                    using var r = cmd.ExecuteReader();
                    while (r.Read())
                    {
                        using var ins = dest.CreateCommand();
                        ins.CommandText = $"INSERT INTO {Translator.Q(t)} ({string.Join(", ", cols)}) VALUES ({string.Join(", ", Enumerable.Range(0, r.FieldCount).Select(i => "@c" + i))})";
                        for (int i = 0; i < r.FieldCount; i++) ins.Parameters.AddWithValue("@c" + i, r.GetValue(i));
                        ins.ExecuteNonQuery();
                    }
                }
            }
            foreach (var o in objects.Where(o => o.type != "table")) Run(w, o.sql);
            tx.Commit();
            return true;
        }
        finally { if (!own) Monitor.Exit(d.Gate); }
    }

    /// <summary>With STATS = n: the "n percent processed." messages (3211) SQL Server sends during BACKUP/RESTORE.</summary>
    void Progress(System.Collections.IEnumerable options, TdsWriter w, string what)
    {
        if (options == null || w == null || capture != null) return;
        foreach (var o in options)
        {
            var kind = o.GetType().GetProperty("OptionKind")?.GetValue(o)?.ToString();
            if (kind != "Stats") continue;
            int step = 10;
            if (o.GetType().GetProperty("Value")?.GetValue(o) is ScalarExpression v) { try { step = Math.Max(1, (int)Conv.ToLong(Eval(v, new Frame(this, 0)))); } catch { } }
            // All the progress messages are written at once, before any copying begins. SQL Server
            // sends them as the work actually advances.
            for (int p = step; p <= 100; p += step) w.Message(false, 3211, 1, 0, $"{p} percent processed.", "", 1);
        }
    }

    void Restore(RestoreStatement rs, Frame f, TdsWriter w)
    {
        if (rs.Kind == RestoreStatementKind.HeaderOnly || rs.Kind == RestoreStatementKind.FileListOnly)
        {
            string bak = DiskOf(rs.Devices, f).Replace('\\', '/');
            if (!File.Exists(bak)) throw new SqlError(3201, $"Cannot open backup device '{bak}'. Operating system error 2(The system cannot find the file specified.).");
            string dbName = Path.GetFileNameWithoutExtension(bak);
            try
            {
                using var c = new SqliteConnection(new SqliteConnectionStringBuilder { DataSource = bak, Mode = SqliteOpenMode.ReadOnly, Pooling = false }.ToString());
                c.Open(); using var cmd = c.CreateCommand(); cmd.CommandText = "SELECT value FROM __info WHERE key = 'name'";
                if (cmd.ExecuteScalar() is string n) dbName = n;
            }
            catch (SqliteException) { }
            var fi = new FileInfo(bak);
            if (rs.Kind == RestoreStatementKind.HeaderOnly)
                SendRows(new List<(string, SqlType)> { ("BackupName", SqlType.Make("nvarchar")), ("BackupDescription", SqlType.Make("nvarchar")), ("BackupType", SqlType.Make("smallint")), ("DatabaseName", SqlType.Make("nvarchar")),
                    ("ServerName", SqlType.Make("nvarchar")), ("BackupStartDate", SqlType.Make("datetime")), ("BackupFinishDate", SqlType.Make("datetime")), ("BackupSize", SqlType.Make("bigint")), ("Position", SqlType.Make("smallint")) },
                    new List<object[]> { new object[] { dbName + "-Full Database Backup", null, 1L, dbName, Program.ServerName, Conv.DateText(fi.LastWriteTime), Conv.DateText(fi.LastWriteTime), fi.Length, 1L } }, f, w);
            else
                SendRows(new List<(string, SqlType)> { ("LogicalName", SqlType.Make("nvarchar")), ("PhysicalName", SqlType.Make("nvarchar")), ("Type", SqlType.Make("char")), ("FileGroupName", SqlType.Make("nvarchar")), ("Size", SqlType.Make("bigint")), ("MaxSize", SqlType.Make("bigint")), ("FileId", SqlType.Make("bigint")) },
                    new List<object[]> { new object[] { dbName, Databases.FileOf(dbName), "D", "PRIMARY", fi.Length, 35184372080640L, 1L }, new object[] { dbName + "_log", Databases.FileOf(dbName) + "-wal", "L", null, 0L, 2199023255552L, 2L } }, f, w);
            return;
        }
        // Other RESTORE forms, such as RESTORE LOG or RESTORE VERIFYONLY, succeed here without
        // reading the device at all.
        if (rs.Kind != RestoreStatementKind.Database) { Ok(); return; }
        string db = rs.DatabaseName.ValueExpression is VariableReference dbVar ? Conv.ToStr(f.Get(dbVar.Name)) : rs.DatabaseName.Value;
        string file = DiskOf(rs.Devices, f).Replace('\\', '/');
        if (!File.Exists(file)) throw new SqlError(3201, $"Cannot open backup device '{file}'. Operating system error 2(The system cannot find the file specified.).");
        if (db.Equals(Database, StringComparison.OrdinalIgnoreCase)) throw new SqlError(3101, "Exclusive access could not be obtained because the database is in use.");
        Progress(rs.Options, w, "RESTORE");
        Databases.Drop(db);
        File.Copy(file, Path.Combine(Databases.Dir, db + ".db"), true);
        Invalidate(db, this);
        using (var c = Databases.Open("msdb")) using (var cmd = c.CreateCommand())
        {
            cmd.CommandText = "INSERT INTO restorehistory (restore_date, destination_database_name) VALUES (@d, @n)";
            cmd.Parameters.AddWithValue("@d", Conv.DateText(DateTime.Now)); cmd.Parameters.AddWithValue("@n", db); cmd.ExecuteNonQuery();
        }
        if (capture == null) w?.Message(false, 3014, 1, 0, "RESTORE DATABASE successfully processed.", "", 1);
        Ok();
    }
}
