// Stand-in for the ComponentOne data component C1.Data.C1DataView / C1DataRow, written from the program's calls.
// A System.Data.DataView over one table view of a C1DataSet, so grids, lists and bindings use it directly.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;

namespace C1.Data
{
    public class C1DataView : DataView
    {
        private C1DataSet dataSet;
        private string tableViewName = "", tableName = "", sort = "", rowFilter = "";
        private bool readOnly, applying;
        private DataTable sortedTable;

        public C1DataView()
        {
            ApplyDefaultSort = true;
        }

        static C1DataView()
        {
            TypeDescriptor.AddProvider(new PickerTextProvider(TypeDescriptor.GetProvider(typeof(DateTimePicker))), typeof(DateTimePicker));
        }

        public C1DataSet DataSet
        {
            get => dataSet;
            set
            {
                if (dataSet == value) return;
                dataSet?.Unregister(this);
                dataSet = value;
                dataSet?.Register(this);
                Attach();
            }
        }

        public string TableViewName
        {
            get => tableViewName;
            set { tableViewName = value ?? ""; Attach(); }
        }

        /// <summary>The table the view shows when it names no table view.</summary>
        public string TableName
        {
            get => tableName.Length > 0 ? tableName : tableViewName;
            set { tableName = value ?? ""; Attach(); }
        }

        public Control BindingContextCtrl { get; set; }

        /// <summary>Current row of the view in the binding context of BindingContextCtrl.</summary>
        public int Position
        {
            get => BindingContextCtrl?.BindingContext != null ? BindingContextCtrl.BindingContext[this].Position : -1;
            set { if (BindingContextCtrl?.BindingContext != null) BindingContextCtrl.BindingContext[this].Position = value; }
        }
        public bool AutoRefresh { get; set; } = true;
        public bool AllowAddNew { get => AllowNew; set => AllowNew = value; }

        public bool ReadOnly
        {
            get => readOnly;
            set { readOnly = value; AllowEdit = !value; }
        }

        public new string Sort
        {
            get => Table != null && Table.Columns.Count > 0 && base.Sort.Length > 0 ? base.Sort : sort;
            set { sort = value ?? ""; ApplyPending(); }
        }

        public override string RowFilter
        {
            // while the filter is handed to the DataView, it compares against what it holds
            get => applying ? base.RowFilter : rowFilter;
            set { rowFilter = value ?? ""; ApplyPending(); }
        }

        public new DataViewRowStateEnum RowStateFilter
        {
            get => base.RowStateFilter == DataViewRowState.CurrentRows ? DataViewRowStateEnum.None : (DataViewRowStateEnum)(int)base.RowStateFilter;
            set => base.RowStateFilter = value == DataViewRowStateEnum.None ? DataViewRowState.CurrentRows : (DataViewRowState)(int)value;
        }

        public new C1DataRow this[int index] => new C1DataRow(base[index].Row, dataSet);

        public C1DataRow RowAt(int index) => this[index];

        /// <summary>The view's table and its fields.</summary>
        public C1DataTable DataTable => new C1DataTable(Table);

        /// <summary>A new row of the view's table, added to it by its EndEdit.</summary>
        public new C1DataRow AddNew()
        {
            if (Table == null) throw new InvalidOperationException("C1DataView has no table");
            return new C1DataRow(Table.NewRow(), dataSet);
        }

        public new void Delete(int index)
        {
            base[index].Row.Delete();
        }

        public void Refresh()
        {
            ApplyPending();
            Reset();
        }

        private void Attach()
        {
            string name = tableViewName.Length > 0 ? tableViewName : tableName;
            if (dataSet == null || name.Length == 0) return;
            DataTable t = dataSet.GetTable(name);
            if (Table != t)
            {
                if (Table != null)
                {
                    // the old table's filter and sort may name fields the new one lacks
                    applying = true;
                    try { base.RowFilter = ""; } finally { applying = false; }
                    base.Sort = "";
                }
                Table = t;
            }
            ApplyPending();
        }

        internal void TableSchemaChanged()
        {
            string name = tableViewName.Length > 0 ? tableViewName : tableName;
            if (name.Length > 0 && dataSet != null && Table != dataSet.GetTable(name)) Attach();
            else ApplyPending();
        }

        /// <summary>Sort and filter go to the DataView once the table has the fields they name.</summary>
        private void ApplyPending()
        {
            if (Table == null || Table.Columns.Count == 0) return;
            // base.Sort may show the primary key's default sort while the view's own sort is still
            // empty (Find then has no index fields), so the sort is set once for each table it meets.
            try
            {
                if (base.Sort != sort || (sort.Length > 0 && sortedTable != Table))
                {
                    base.Sort = sort;
                    sortedTable = Table;
                }
            }
            catch (IndexOutOfRangeException) { /* a field of the sort is not in this table (yet) */ }
            catch (ArgumentException) { }
            string f = BoolFilter(rowFilter);
            applying = true;
            try { if (base.RowFilter != f) base.RowFilter = f; }
            catch (EvaluateException) { }
            catch (SyntaxErrorException) { }
            finally { applying = false; }
        }

        /// <summary>Filters compare bit fields with 0/1, as in SQL; the DataView needs True/False.</summary>
        private string BoolFilter(string filter)
        {
            if (string.IsNullOrEmpty(filter)) return "";
            foreach (DataColumn c in Table.Columns)
            {
                if (c.DataType != typeof(bool)) continue;
                filter = Regex.Replace(filter, @"(\[?\b" + Regex.Escape(c.ColumnName) + @"\b\]?\s*(?:=|<>)\s*)([01])\b",
                    m => m.Groups[1].Value + (m.Groups[2].Value == "1" ? "True" : "False"), RegexOptions.IgnoreCase);
            }
            return filter;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) dataSet?.Unregister(this);
            base.Dispose(disposing);
        }
    }

    /// <summary>
    /// A view's date bound to DateTimePicker.Text (the client file's mandate date): Mono's Binding hands
    /// the date over as DateTime.ToString() (date and time) and Mono's picker takes a Text only in its own
    /// display format, so the binding threw on every row with a date, inside the view's change notice,
    /// and a list bound to the same view missed a new row. Set through its descriptor, as bindings set it,
    /// the picker's Text takes a date the way the .NET picker does (DateTime.Parse, current culture).
    /// </summary>
    internal sealed class PickerTextProvider : TypeDescriptionProvider
    {
        public PickerTextProvider(TypeDescriptionProvider parent) : base(parent) { }

        public override ICustomTypeDescriptor GetTypeDescriptor(Type objectType, object instance) =>
            new Descriptor(base.GetTypeDescriptor(objectType, instance));

        private sealed class Descriptor : CustomTypeDescriptor
        {
            public Descriptor(ICustomTypeDescriptor parent) : base(parent) { }
            public override PropertyDescriptorCollection GetProperties() => WithText(base.GetProperties());
            public override PropertyDescriptorCollection GetProperties(Attribute[] attributes) => WithText(base.GetProperties(attributes));

            private static PropertyDescriptorCollection WithText(PropertyDescriptorCollection props) =>
                new PropertyDescriptorCollection(props.Cast<PropertyDescriptor>().Select(p => p.Name == "Text" ? new TextProperty(p) : p).ToArray());
        }

        private sealed class TextProperty : PropertyDescriptor
        {
            private readonly PropertyDescriptor inner;
            public TextProperty(PropertyDescriptor inner) : base(inner) { this.inner = inner; }
            public override Type ComponentType => inner.ComponentType;
            public override bool IsReadOnly => inner.IsReadOnly;
            public override Type PropertyType => inner.PropertyType;
            public override bool CanResetValue(object component) => inner.CanResetValue(component);
            public override object GetValue(object component) => inner.GetValue(component);
            public override void ResetValue(object component) => inner.ResetValue(component);
            public override bool ShouldSerializeValue(object component) => inner.ShouldSerializeValue(component);
            public override void AddValueChanged(object component, EventHandler handler) => inner.AddValueChanged(component, handler);
            public override void RemoveValueChanged(object component, EventHandler handler) => inner.RemoveValueChanged(component, handler);

            public override void SetValue(object component, object value)
            {
                if (component is DateTimePicker picker && value is string text && text.Length > 0 && DateTime.TryParse(text, out DateTime date))
                    picker.Value = date;
                else
                    inner.SetValue(component, value);
            }
        }
    }

    /// <summary>One row of a C1DataView / C1DataSet table.</summary>
    public class C1DataRow
    {
        private readonly DataRow row;
        private readonly C1DataSet dataSet;

        internal C1DataRow(DataRow row, C1DataSet dataSet)
        {
            this.row = row; this.dataSet = dataSet;
        }

        internal DataRow Row => row;

        public object this[string column]
        {
            get => row.RowState == DataRowState.Deleted ? row[column, DataRowVersion.Original] : row[column];
            set => row[column] = value ?? DBNull.Value;
        }

        public object this[int column]
        {
            get => row.RowState == DataRowState.Deleted ? row[column, DataRowVersion.Original] : row[column];
            set => row[column] = value ?? DBNull.Value;
        }

        public string TableViewName => row.Table.TableName;
        public DataRowStateEnum RowState => (DataRowStateEnum)(int)row.RowState;

        public void BeginEdit() { row.BeginEdit(); }

        /// <summary>Ends the edit; a row from AddNew joins its table here.</summary>
        public void EndEdit()
        {
            if (row.RowState == DataRowState.Detached) row.Table.Rows.Add(row);
            else row.EndEdit();
        }

        public void CancelEdit() { row.CancelEdit(); }
        public void Delete() { if (row.RowState == DataRowState.Detached) return; row.Delete(); }

        public C1DataRow[] GetChildRows() => GetChildRows(null);
        public C1DataRow[] GetChildRows(string relationName) =>
            dataSet == null ? new C1DataRow[0] : dataSet.GetChildRows(row, relationName).Select(r => new C1DataRow(r, dataSet)).ToArray();

        public override bool Equals(object obj) => obj is C1DataRow o && o.row == row;
        public override int GetHashCode() => row.GetHashCode();
    }

    /// <summary>A table of a C1DataSet, as C1DataView.DataTable gives it.</summary>
    public class C1DataTable
    {
        private readonly DataTable table;
        internal C1DataTable(DataTable table) { this.table = table; }
        public string Name => table?.TableName;
        public FieldCollection Fields => new FieldCollection(table);
    }

    public class FieldCollection
    {
        private readonly DataTable table;
        internal FieldCollection(DataTable table) { this.table = table; }
        public int Count => table?.Columns.Count ?? 0;
        public int IndexOf(string name) => table != null && table.Columns.Contains(name) ? table.Columns[name].Ordinal : -1;
    }
}
