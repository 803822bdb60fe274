// Stand-in for the ComponentOne data component C1.Data.C1DataSet, written from the program's calls.
// A data set whose table views are defined by an IDataLibrary (the part slDataLibrary); it fills its
// tables through the connection the library gives and writes changed rows back on Update.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Globalization;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Windows.Forms;
using C1.Data.SchemaObjects;

namespace C1.Data
{
    public enum DataRowStateEnum
    {
        Detached = 1, Unchanged = 2, Added = 4, Deleted = 8, Modified = 16
    }

    public enum DataViewRowStateEnum
    {
        None = 0, Unchanged = 2, Added = 4, Deleted = 8, ModifiedCurrent = 16, ModifiedOriginal = 32,
        OriginalRows = 42, CurrentRows = 22
    }

    /// <summary>Raised when reading or writing the database fails.</summary>
    public class OperationFailureException : Exception
    {
        public OperationFailureException(string message) : base(message) { }
        public OperationFailureException(string message, Exception inner) : base(message, inner) { }
    }

    /// <summary>A condition (SQL text over the view's fields) appended to the WHERE of one table view's query.</summary>
    public class FilterCondition
    {
        public FilterCondition(C1DataSet dataSet, string tableViewName, string condition)
        {
            DataSet = dataSet; TableViewName = tableViewName; Condition = condition;
        }
        public C1DataSet DataSet { get; }
        public string TableViewName { get; }
        public string Condition { get; }
    }

    public class FilterConditions : List<FilterCondition>
    {
    }

    /// <summary>Names of table views; Contains ignores case, as table view names do.</summary>
    public class TableViewNameList : List<string>
    {
        public TableViewNameList(IEnumerable<string> names) : base(names) { }
        public new bool Contains(string name) => this.Any(n => string.Equals(n, name, StringComparison.OrdinalIgnoreCase));
    }

    public class FillEventArgs : EventArgs
    {
        internal FillEventArgs(FilterConditions filter, TableViewNameList tableViewNames)
        {
            Filter = filter; TableViewNames = tableViewNames;
        }
        /// <summary>Conditions of this fill; handlers add theirs.</summary>
        public FilterConditions Filter { get; }
        /// <summary>Table views this fill reads.</summary>
        public TableViewNameList TableViewNames { get; }
    }

    public delegate void FillEventHandler(object sender, FillEventArgs e);

    public class C1DataSet : Component, ISupportInitialize
    {
        private static readonly Dictionary<string, IDataLibrary> libraries = new Dictionary<string, IDataLibrary>();
        private static readonly Dictionary<string, Dictionary<string, string>> columnDefaults = new Dictionary<string, Dictionary<string, string>>(StringComparer.OrdinalIgnoreCase);
        private static readonly Dictionary<string, List<string>> baseColumns = new Dictionary<string, List<string>>(StringComparer.OrdinalIgnoreCase);

        internal readonly System.Data.DataSet data;
        private DataSetDef def;
        private readonly List<C1DataView> views = new List<C1DataView>();
        // Set on a data set made by GetChanges: the rows it holds, per table; it shares the tables of its source.
        private Dictionary<string, List<DataRow>> changeRows;
        private bool enforceConstraints = true;

        public C1DataSet()
        {
            data = new System.Data.DataSet("C1DataSet") { EnforceConstraints = false, CaseSensitive = false };
        }

        private C1DataSet(C1DataSet source, Dictionary<string, List<DataRow>> rows)
        {
            data = source.data; def = source.def; changeRows = rows;
            DataLibrary = source.DataLibrary; SchemaClassName = source.SchemaClassName; DataSetDef = source.DataSetDef;
        }

        public event FillEventHandler BeforeFill;

        public string Name { get; set; }
        public string DataLibrary { get; set; }
        public string DataLibraryUrl { get; set; }
        public string SchemaClassName { get; set; }
        public object SchemaDef { get; set; }
        public string DataSetDef { get; set; }
        public bool FillOnRequest { get; set; }
        public Control BindingContextCtrl { get; set; }
        public CultureInfo Locale { get => data.Locale; set => data.Locale = value; }
        public bool CaseSensitive { get => data.CaseSensitive; set => data.CaseSensitive = value; }
        /// <summary>Kept as set; the tables hold what the database gives and are not re-checked.</summary>
        public bool EnforceConstraints { get => enforceConstraints; set => enforceConstraints = value; }

        public void BeginInit() { }
        public void EndInit() { }

        public bool HasChanges => changeRows != null ? changeRows.Values.Any(l => l.Count > 0) : data.HasChanges();

        internal IDataLibrary Library
        {
            get
            {
                string key = DataLibrary + "|" + SchemaClassName;
                lock (libraries)
                {
                    if (!libraries.TryGetValue(key, out var lib))
                    {
                        Assembly asm = Assembly.Load(DataLibrary);
                        Type t = asm.GetType(SchemaClassName, true, true);
                        lib = (IDataLibrary)Activator.CreateInstance(t);
                        libraries[key] = lib;
                    }
                    return lib;
                }
            }
        }

        internal DataSetDef Def
        {
            get
            {
                if (def == null)
                {
                    def = Library.GetDataSetDef(DataSetDef);
                    if (def == null) throw new OperationFailureException("Data set definition not found: " + DataSetDef);
                }
                return def;
            }
        }

        internal TableViewDef FindTableView(string name)
        {
            if (string.IsNullOrEmpty(name)) return null;
            return Def.TableViews.FirstOrDefault(t => string.Equals(t.Name, name, StringComparison.OrdinalIgnoreCase))
                ?? Def.TableViews.FirstOrDefault(t => string.Equals(t.UpdateTable, name, StringComparison.OrdinalIgnoreCase));
        }

        /// <summary>The table of a table view (name or base table name); made empty until it is filled.</summary>
        internal DataTable GetTable(string name)
        {
            string tableName = name;
            if (!string.IsNullOrEmpty(DataLibrary) && !string.IsNullOrEmpty(SchemaClassName) && !string.IsNullOrEmpty(DataSetDef))
            {
                try { var tv = FindTableView(name); if (tv != null) tableName = tv.Name; }
                catch (Exception) { /* library or definition not loadable yet: keep the given name */ }
            }
            DataTable t = data.Tables[tableName];
            if (t == null) t = data.Tables.Add(tableName);
            return t;
        }

        internal void Register(C1DataView view) { if (!views.Contains(view)) views.Add(view); }
        internal void Unregister(C1DataView view) { views.Remove(view); }

        private void TablesChanged()
        {
            foreach (var v in views.ToArray()) v.TableSchemaChanged();
            BindIdleControls();
        }

        /// <summary>
        /// Mono binds a control only when its binding context arrives after the binding was added; a
        /// control placed on a tab page before its tab control joins the form keeps an idle binding. Each
        /// idle binding to one of this set's views, under BindingContextCtrl, is added again once the
        /// views have their fields.
        /// </summary>
        private void BindIdleControls()
        {
            if (BindingContextCtrl == null) return;
            var stack = new Stack<Control>();
            stack.Push(BindingContextCtrl);
            while (stack.Count > 0)
            {
                Control c = stack.Pop();
                foreach (Control child in c.Controls) stack.Push(child);
                if (c.DataBindings.Count == 0 || c.BindingContext == null) continue;
                foreach (Binding b in c.DataBindings.Cast<Binding>().Where(x => !x.IsBinding && x.BindingManagerBase == null && x.DataSource is C1DataView v && views.Contains(v)).ToList())
                {
                    try { c.DataBindings.Remove(b); c.DataBindings.Add(b); }
                    catch (ArgumentException) { /* a field the view lacks: left unbound, as before */ }
                }
            }
        }

        #region Fill

        public void Fill() { Fill((FilterConditions)null, false, null); }
        public void Fill(params string[] tableViews) { Fill((FilterConditions)null, false, tableViews); }
        public void Fill(FilterCondition condition, bool append) { Fill(new FilterConditions { condition }, append, null); }
        public void Fill(FilterConditions conditions, bool append) { Fill(conditions, append, null); }
        public void Fill(FilterConditions conditions, params string[] tableViews) { Fill(conditions, false, tableViews); }

        /// <summary>Reads the named table views (all when none is named); append=false first empties them.</summary>
        private void Fill(FilterConditions conditions, bool append, string[] tableViews)
        {
            var defs = (tableViews == null || tableViews.Length == 0)
                ? Def.TableViews.ToList()
                : tableViews.Select(n => FindTableView(n) ?? throw new OperationFailureException("Unknown table view: " + n)).Distinct().ToList();
            var filter = new FilterConditions();
            if (conditions != null) filter.AddRange(conditions.Where(c => c != null));
            var args = new FillEventArgs(filter, new TableViewNameList(defs.Select(d => d.Name)));
            BeforeFill?.Invoke(this, args);

            try
            {
                using (IDbConnection cn = Library.CreateConnection())
                {
                    if (cn.State != ConnectionState.Open) cn.Open();
                    foreach (var tv in defs)
                    {
                        string sql = EffectiveSelect(tv, args.Filter, defs, 0);
                        DataTable table = GetTable(tv.Name);
                        Load(cn, sql, table, tv, append);
                    }
                    // The other table views get their columns (no rows), as the schema gives them
                    // to a data set that fills only some of its tables.
                    foreach (var tv in Def.TableViews.Where(t => !defs.Contains(t)))
                    {
                        DataTable table = GetTable(tv.Name);
                        if (table.Columns.Count == 0) Load(cn, AppendWhere(tv.SelectCommand, new List<string> { "1 = 0" }), table, tv, false);
                    }
                }
            }
            catch (OperationFailureException) { throw; }
            catch (Exception ex)
            {
                throw new OperationFailureException(ex.Message, ex);
            }
            TablesChanged();
        }

        /// <summary>The table view's SELECT with its conditions, and those of a parent filled in the same call.</summary>
        private string EffectiveSelect(TableViewDef tv, FilterConditions filter, List<TableViewDef> filled, int depth)
        {
            var conds = filter.Where(c => string.Equals(c.TableViewName, tv.Name, StringComparison.OrdinalIgnoreCase)
                                          && !string.IsNullOrWhiteSpace(c.Condition))
                              .Select(c => c.Condition).ToList();
            if (depth < 4)
            {
                foreach (var rel in Def.Relations.Where(r => string.Equals(r.ChildTableView, tv.Name, StringComparison.OrdinalIgnoreCase)
                                                             && r.ParentColumns != null && r.ParentColumns.Length == 1))
                {
                    var parent = FindTableView(rel.ParentTableView);
                    if (parent == null || !filled.Contains(parent)) continue;
                    string parentSql = EffectiveSelect(parent, filter, filled, depth + 1);
                    if (parentSql == parent.SelectCommand) continue;
                    conds.Add(rel.ChildColumns[0] + " IN (SELECT _p." + rel.ParentColumns[0] + " FROM (" + parentSql + ") AS _p)");
                }
            }
            return AppendWhere(tv.SelectCommand, conds);
        }

        /// <summary>Appends conditions to the WHERE of a SELECT (adds a WHERE where there is none).</summary>
        internal static string AppendWhere(string select, List<string> conds)
        {
            if (conds.Count == 0) return select;
            string extra = string.Join(" AND ", conds.Select(c => "(" + c + ")"));
            int where = -1, tail = select.Length;
            bool union = false;
            int depth = 0;
            for (int i = 0; i < select.Length; i++)
            {
                char ch = select[i];
                if (ch == '\'') { i = select.IndexOf('\'', i + 1); if (i < 0) break; continue; }
                if (ch == '[') { i = select.IndexOf(']', i + 1); if (i < 0) break; continue; }
                if (ch == '(') { depth++; continue; }
                if (ch == ')') { depth--; continue; }
                if (depth != 0 || !char.IsLetter(ch) || (i > 0 && (char.IsLetterOrDigit(select[i - 1]) || select[i - 1] == '_' || select[i - 1] == '@' || select[i - 1] == '.'))) continue;
                if (Keyword(select, i, "WHERE")) where = i;
                else if (tail == select.Length && (Keyword(select, i, "GROUP") || Keyword(select, i, "HAVING") || Keyword(select, i, "ORDER"))) tail = i;
                else if (Keyword(select, i, "UNION") || Keyword(select, i, "EXCEPT") || Keyword(select, i, "INTERSECT")) union = true;
            }
            if (union) return "SELECT * FROM (" + select + ") AS _c1 WHERE " + extra;
            if (where >= 0 && where < tail)
            {
                int start = where + 5;
                return select.Substring(0, start) + " (" + select.Substring(start, tail - start).Trim() + ") AND " + extra + " " + select.Substring(tail);
            }
            return select.Substring(0, tail).TrimEnd() + " WHERE " + extra + " " + select.Substring(tail);
        }

        private static bool Keyword(string s, int i, string word)
        {
            if (string.Compare(s, i, word, 0, word.Length, StringComparison.OrdinalIgnoreCase) != 0) return false;
            int end = i + word.Length;
            return end >= s.Length || !(char.IsLetterOrDigit(s[end]) || s[end] == '_');
        }

        private void Load(IDbConnection cn, string sql, DataTable table, TableViewDef tv, bool append)
        {
            using (IDbCommand cmd = cn.CreateCommand())
            {
                cmd.CommandText = sql;
                cmd.CommandTimeout = 300;
                using (IDataReader rd = cmd.ExecuteReader())
                {
                    int n = rd.FieldCount;
                    var map = new int[n];
                    for (int i = 0; i < n; i++)
                    {
                        string name = rd.GetName(i);
                        if (string.IsNullOrEmpty(name)) name = "Column" + (i + 1);
                        DataColumn col = table.Columns[name];
                        if (col == null)
                            col = table.Columns.Add(name, rd.GetFieldType(i) ?? typeof(object));
                        else if (Array.IndexOf(map, col.Ordinal, 0, i) >= 0)
                            col = table.Columns.Add(name + "_" + i, rd.GetFieldType(i) ?? typeof(object));
                        map[i] = col.Ordinal;
                    }
                    SetKeys(table, tv);
                    table.BeginLoadData();
                    try
                    {
                        if (!append) table.Clear();
                        var values = new object[n];
                        while (rd.Read())
                        {
                            rd.GetValues(values);
                            var row = new object[table.Columns.Count];
                            for (int i = 0; i < row.Length; i++) row[i] = null;
                            for (int i = 0; i < n; i++) row[map[i]] = values[i];
                            table.LoadDataRow(row, LoadOption.OverwriteChanges);
                        }
                    }
                    finally { table.EndLoadData(); }
                }
            }
            SetDefaults(cn, table, tv);
        }

        private static void SetKeys(DataTable table, TableViewDef tv)
        {
            if (tv.PrimaryKey != null && tv.PrimaryKey.Length > 0 && table.PrimaryKey.Length == 0
                && tv.PrimaryKey.All(k => table.Columns.Contains(k)))
            {
                try { table.PrimaryKey = tv.PrimaryKey.Select(k => table.Columns[k]).ToArray(); }
                catch (Exception) { /* keys not unique in this view: the view keeps no key */ }
            }
            if (!string.IsNullOrEmpty(tv.IdentityColumn) && table.Columns.Contains(tv.IdentityColumn))
            {
                DataColumn c = table.Columns[tv.IdentityColumn];
                if (!c.AutoIncrement && (c.DataType == typeof(int) || c.DataType == typeof(long) || c.DataType == typeof(short) || c.DataType == typeof(decimal)))
                {
                    // new rows get temporary negative ids until Update reads the real one back
                    c.AutoIncrement = true; c.AutoIncrementSeed = -1; c.AutoIncrementStep = -1;
                }
            }
        }

        /// <summary>
        /// A new row takes the defaults that the database gives the columns of the view's base table
        /// (constants only: a default such as getdate() is left to the database on insert).
        /// </summary>
        private static void SetDefaults(IDbConnection cn, DataTable table, TableViewDef tv)
        {
            if (string.IsNullOrEmpty(tv.UpdateTable)) return;
            Dictionary<string, string> defaults;
            string key = cn.Database + "|" + tv.UpdateTable;
            lock (columnDefaults) columnDefaults.TryGetValue(key, out defaults);
            if (defaults == null)
            {
                defaults = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
                using (IDbCommand cmd = cn.CreateCommand())
                {
                    int dot = tv.UpdateTable.LastIndexOf('.');
                    cmd.CommandText = "SELECT COLUMN_NAME, COLUMN_DEFAULT FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = @t AND COLUMN_DEFAULT IS NOT NULL";
                    AddParam(cmd, "@t", tv.UpdateTable.Substring(dot + 1).Trim('[', ']'));
                    using (IDataReader rd = cmd.ExecuteReader())
                        while (rd.Read()) defaults[rd.GetString(0)] = Convert.ToString(rd.GetValue(1), CultureInfo.InvariantCulture);
                }
                lock (columnDefaults) columnDefaults[key] = defaults;
            }
            var alias = Aliases(tv.SelectCommand);
            foreach (DataColumn c in table.Columns)
            {
                if (c.AutoIncrement || c.ReadOnly || c.DefaultValue != DBNull.Value) continue;
                string name = alias.TryGetValue(c.ColumnName, out var b) ? b : c.ColumnName;
                if (!defaults.TryGetValue(name, out var text)) continue;
                // SQL Server writes a default as ((0)) or ('text'), N'text' for Unicode
                text = text.Trim();
                while (text.Length > 1 && text[0] == '(' && text[text.Length - 1] == ')') text = text.Substring(1, text.Length - 2).Trim();
                object value;
                if (text.Length > 1 && text[text.Length - 1] == '\'' && (text[0] == '\'' || text.StartsWith("N'", StringComparison.OrdinalIgnoreCase)))
                    value = text.Substring(text.IndexOf('\'') + 1, text.Length - text.IndexOf('\'') - 2).Replace("''", "'");
                else if (decimal.TryParse(text, NumberStyles.Number, CultureInfo.InvariantCulture, out var number))
                    value = number;
                else continue;
                try
                {
                    c.DefaultValue = c.DataType == typeof(bool) ? (object)(Convert.ToDecimal(value, CultureInfo.InvariantCulture) != 0)
                                   : Convert.ChangeType(value, c.DataType, CultureInfo.InvariantCulture);
                }
                catch (Exception) { /* a default the column's type does not take: the database applies it on insert */ }
            }
        }

        /// <summary>Empties every table (the columns stay).</summary>
        public void Clear()
        {
            data.Clear();
        }

        #endregion

        #region Update

        /// <summary>Changed rows of the data set that hold the given state, in the given tables; null when none.</summary>
        public C1DataSet GetChanges(string[] tables, DataRowStateEnum state)
        {
            var rows = new Dictionary<string, List<DataRow>>(StringComparer.OrdinalIgnoreCase);
            foreach (string name in tables ?? data.Tables.Cast<DataTable>().Select(t => t.TableName).ToArray())
            {
                DataTable t = GetTable(name);
                var list = t.Rows.Cast<DataRow>().Where(r => ((int)r.RowState & (int)state) != 0).ToList();
                if (changeRows != null && changeRows.TryGetValue(t.TableName, out var mine)) list = list.Intersect(mine).ToList();
                if (list.Count > 0) rows[t.TableName] = list;
            }
            return rows.Count == 0 ? null : new C1DataSet(this, rows);
        }

        public C1DataSet GetChanges() => GetChanges(null, DataRowStateEnum.Added | DataRowStateEnum.Deleted | DataRowStateEnum.Modified);

        /// <summary>Writes the changed rows of every updatable table view to its base table.</summary>
        public void Update()
        {
            var tvs = Def.TableViews.Where(t => !string.IsNullOrEmpty(t.UpdateTable) && data.Tables.Contains(t.Name)).ToList();
            var work = new List<(TableViewDef tv, DataRow row)>();
            foreach (var tv in tvs)
            {
                IEnumerable<DataRow> rows = data.Tables[tv.Name].Rows.Cast<DataRow>();
                if (changeRows != null) rows = changeRows.TryGetValue(tv.Name, out var l) ? l : new List<DataRow>();
                work.AddRange(rows.Where(r => r.RowState == DataRowState.Added || r.RowState == DataRowState.Modified).Select(r => (tv, r)));
            }
            // deletions last, children (later table views) first
            for (int i = tvs.Count - 1; i >= 0; i--)
            {
                var tv = tvs[i];
                IEnumerable<DataRow> rows = data.Tables[tv.Name].Rows.Cast<DataRow>();
                if (changeRows != null) rows = changeRows.TryGetValue(tv.Name, out var l) ? l : new List<DataRow>();
                work.AddRange(rows.Where(r => r.RowState == DataRowState.Deleted).Select(r => (tv, r)));
            }
            if (work.Count == 0) return;

            var done = new List<DataRow>();
            try
            {
                using (IDbConnection cn = Library.CreateConnection())
                {
                    if (cn.State != ConnectionState.Open) cn.Open();
                    using (IDbTransaction tx = cn.BeginTransaction())
                    {
                        foreach (var (tv, row) in work)
                        {
                            WriteRow(cn, tx, tv, row);
                            done.Add(row);
                        }
                        tx.Commit();
                    }
                }
            }
            catch (Exception ex)
            {
                throw new OperationFailureException(ex.Message, ex);
            }
            foreach (DataRow r in done) r.AcceptChanges();
            if (changeRows != null) foreach (var l in changeRows.Values) l.Clear();
        }

        private static List<string> BaseColumns(IDbConnection cn, IDbTransaction tx, string table)
        {
            lock (baseColumns)
            {
                if (baseColumns.TryGetValue(table, out var cols)) return cols;
            }
            var list = new List<string>();
            using (IDbCommand cmd = cn.CreateCommand())
            {
                cmd.Transaction = tx;
                cmd.CommandText = "SELECT * FROM " + table + " WHERE 1=0";
                using (IDataReader rd = cmd.ExecuteReader())
                    for (int i = 0; i < rd.FieldCount; i++) list.Add(rd.GetName(i));
            }
            lock (baseColumns) baseColumns[table] = list;
            return list;
        }

        /// <summary>The fields renamed in a SELECT list: alias → base column ("t.nom AS nomSCat").</summary>
        private static Dictionary<string, string> Aliases(string select)
        {
            var map = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            int from = System.Text.RegularExpressions.Regex.Match(select ?? "", @"\bFROM\b", System.Text.RegularExpressions.RegexOptions.IgnoreCase).Index;
            foreach (System.Text.RegularExpressions.Match m in System.Text.RegularExpressions.Regex.Matches((select ?? "").Substring(0, from),
                         @"(?:^|,|\bSELECT\b)\s*(?:\[?\w+\]?\.)?\[?(\w+)\]?\s+AS\s+\[?(\w+)\]?\s*(?=,|$)", System.Text.RegularExpressions.RegexOptions.IgnoreCase))
                map[m.Groups[2].Value] = m.Groups[1].Value;
            return map;
        }

        private static string Quote(string name) => "[" + name.Replace("]", "]]") + "]";

        private static void AddParam(IDbCommand cmd, string name, object value)
        {
            IDbDataParameter p = cmd.CreateParameter();
            p.ParameterName = name;
            p.Value = value ?? DBNull.Value;
            cmd.Parameters.Add(p);
        }

        private void WriteRow(IDbConnection cn, IDbTransaction tx, TableViewDef tv, DataRow row)
        {
            DataTable table = row.Table;
            var baseCols = BaseColumns(cn, tx, tv.UpdateTable);
            // a field renamed in the SELECT ("nom AS nomSCat") is written to its base column, once
            var alias = Aliases(tv.SelectCommand);
            string BaseName(DataColumn c) => alias.TryGetValue(c.ColumnName, out var b) ? b : c.ColumnName;
            var cols = table.Columns.Cast<DataColumn>()
                .Where(c => baseCols.Contains(BaseName(c), StringComparer.OrdinalIgnoreCase)
                            && !string.Equals(BaseName(c), tv.IdentityColumn, StringComparison.OrdinalIgnoreCase))
                .GroupBy(c => BaseName(c), StringComparer.OrdinalIgnoreCase)
                .Select(g => g.OrderBy(c => string.Equals(c.ColumnName, g.Key, StringComparison.OrdinalIgnoreCase) ? 0 : 1).First())
                .ToList();
            string[] keys = (tv.PrimaryKey != null && tv.PrimaryKey.Length > 0) ? tv.PrimaryKey
                          : !string.IsNullOrEmpty(tv.IdentityColumn) ? new[] { tv.IdentityColumn } : null;

            using (IDbCommand cmd = cn.CreateCommand())
            {
                cmd.Transaction = tx;
                var sb = new StringBuilder();
                int p = 0;
                if (row.RowState == DataRowState.Added)
                {
                    var set = cols.Where(c => row[c] != DBNull.Value).ToList();
                    if (set.Count == 0)
                        sb.Append("INSERT INTO ").Append(tv.UpdateTable).Append(" DEFAULT VALUES");
                    else
                    {
                        sb.Append("INSERT INTO ").Append(tv.UpdateTable).Append(" (")
                          .Append(string.Join(", ", set.Select(c => Quote(BaseName(c))))).Append(") VALUES (");
                        foreach (var c in set)
                        {
                            string pn = "@p" + p++;
                            sb.Append(p > 1 ? ", " : "").Append(pn);
                            AddParam(cmd, pn, row[c]);
                        }
                        sb.Append(")");
                    }
                    bool identity = !string.IsNullOrEmpty(tv.IdentityColumn) && table.Columns.Contains(tv.IdentityColumn);
                    if (identity) sb.Append("; SELECT CAST(SCOPE_IDENTITY() AS int)");
                    cmd.CommandText = sb.ToString();
                    if (identity)
                    {
                        object id = cmd.ExecuteScalar();
                        if (id != null && id != DBNull.Value)
                        {
                            DataColumn ic = table.Columns[tv.IdentityColumn];
                            bool ro = ic.ReadOnly; ic.ReadOnly = false;
                            object old = row[ic];
                            row[ic] = Convert.ChangeType(id, ic.DataType, CultureInfo.InvariantCulture);
                            ic.ReadOnly = ro;
                            // rows of child table views that hold the temporary id take the real one
                            foreach (var rel in Def.Relations.Where(r => string.Equals(r.ParentTableView, tv.Name, StringComparison.OrdinalIgnoreCase)
                                         && r.ParentColumns.Length == 1 && string.Equals(r.ParentColumns[0], tv.IdentityColumn, StringComparison.OrdinalIgnoreCase)))
                            {
                                DataTable child = data.Tables[FindTableView(rel.ChildTableView)?.Name ?? rel.ChildTableView];
                                if (child == null || !child.Columns.Contains(rel.ChildColumns[0])) continue;
                                foreach (DataRow cr in child.Rows)
                                    if (cr.RowState != DataRowState.Deleted && Equals(cr[rel.ChildColumns[0]], Convert.ChangeType(old, child.Columns[rel.ChildColumns[0]].DataType, CultureInfo.InvariantCulture)))
                                        cr[rel.ChildColumns[0]] = row[ic];
                            }
                        }
                    }
                    else cmd.ExecuteNonQuery();
                    return;
                }

                if (keys == null) throw new OperationFailureException("No key to write table view " + tv.Name);
                string where = string.Join(" AND ", keys.Select(k =>
                {
                    string pn = "@k" + p++;
                    AddParam(cmd, pn, row[k, DataRowVersion.Original]);
                    return Quote(k) + " = " + pn;
                }));
                if (row.RowState == DataRowState.Deleted)
                {
                    cmd.CommandText = "DELETE FROM " + tv.UpdateTable + " WHERE " + where;
                    cmd.ExecuteNonQuery();
                    return;
                }
                var changed = cols.Where(c => !Equals(row[c, DataRowVersion.Original], row[c, DataRowVersion.Current])).ToList();
                if (changed.Count == 0) return;
                sb.Append("UPDATE ").Append(tv.UpdateTable).Append(" SET ");
                for (int i = 0; i < changed.Count; i++)
                {
                    string pn = "@p" + p++;
                    sb.Append(i > 0 ? ", " : "").Append(Quote(BaseName(changed[i]))).Append(" = ").Append(pn);
                    AddParam(cmd, pn, row[changed[i]]);
                }
                sb.Append(" WHERE ").Append(where);
                cmd.CommandText = sb.ToString();
                cmd.ExecuteNonQuery();
            }
        }

        #endregion

        #region Relations, XML

        /// <summary>Child rows of a row through the first relation (or the named one) whose parent is its table view.</summary>
        internal DataRow[] GetChildRows(DataRow row, string relationName)
        {
            var rel = Def.Relations.FirstOrDefault(r => string.Equals(r.ParentTableView, row.Table.TableName, StringComparison.OrdinalIgnoreCase)
                && (relationName == null || string.Equals(r.Name, relationName, StringComparison.OrdinalIgnoreCase)));
            if (rel == null) return new DataRow[0];
            DataRelation dr = data.Relations[rel.Name];
            if (dr == null)
            {
                DataTable child = GetTable(rel.ChildTableView);
                if (!rel.ChildColumns.All(c => child.Columns.Contains(c))) return new DataRow[0];
                dr = new DataRelation(rel.Name, rel.ParentColumns.Select(c => row.Table.Columns[c]).ToArray(),
                                      rel.ChildColumns.Select(c => child.Columns[c]).ToArray(), false);
                data.Relations.Add(dr);
            }
            return row.GetChildRows(dr);
        }

        public void WriteXml(string fileName)
        {
            data.WriteXml(fileName, XmlWriteMode.WriteSchema);
        }

        /// <summary>Adds the tables and rows of a file written by WriteXml.</summary>
        public void ReadXml(string fileName)
        {
            var read = new System.Data.DataSet();
            read.ReadXml(fileName, XmlReadMode.ReadSchema);
            foreach (DataTable src in read.Tables)
            {
                DataTable dst = data.Tables[src.TableName] ?? data.Tables.Add(src.TableName);
                foreach (DataColumn c in src.Columns)
                    if (!dst.Columns.Contains(c.ColumnName)) dst.Columns.Add(c.ColumnName, c.DataType);
                dst.BeginLoadData();
                foreach (DataRow r in src.Rows) dst.ImportRow(r);
                dst.EndLoadData();
            }
            TablesChanged();
        }

        #endregion
    }
}
