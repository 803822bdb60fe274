// Stand-in for the ComponentOne list controls (C1.Win.C1List), written from the program's calls.
// C1List is a ListView in details mode, its columns from the designer's PropBag, holding rows added as
// "a;b;c" text (AddItem mode) or read from a DataSource, with per-row styles asked through FetchRowStyle;
// C1Combo is a ComboBox bound to a DataSource with DisplayMember and ValueMember, completing typed text
// and keeping to its list.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;

namespace C1.Win.C1List
{
    /// <summary>
    /// Imitates the ComponentOne list and combo controls on top of the Windows Forms ListView and
    /// ComboBox. C1List grows its header columns on demand through EnsureColumns, which the column
    /// indexers, PropBag parsing, AddItem, SetAddItemData and data binding all call, so its data
    /// columns, display columns and ListView headers are added together. Rows come either from
    /// AddItem text or from a bound list. The bound list is cleared and refilled on each
    /// ListChanged. With FetchRowStyles on and a handler attached, each added, edited or refreshed
    /// row goes through FetchRowStyle. C1Combo relies on ComboBox binding and autocomplete,
    /// rebuilds its columns from the DataTable behind its DataSource, and checks typed text against
    /// the list on validation.
    /// </summary>
    public enum VisualStyle { Custom, System, Office2007Blue, Office2007Black, Office2007Silver, Office2010Blue, Office2010Black, Office2010Silver, Classic, Office2003, Office2003Blue, Office2003Olive, Office2003Silver, Office2013, OfficeXP, Windows7 }
    public enum LineStyleEnum { None, Single, Double, Raised, Inset }
    public enum RowSizingEnum { None, AllRows, IndividualRows }
    public enum DataModeEnum { Normal, AddItem }
    public enum ComboStyleEnum { DropdownCombo, SimpleCombo, DropdownList }
    public enum MatchCompareEnum { None, LessThan, LessThanOrEqual, Equal, GreaterThanOrEqual, GreaterThan, PartiallyEqual, IncludeEqual }
    /// <summary>Same values as System.Windows.Forms.FlatStyle, which the combo's FlatStyle takes.</summary>
    public enum FlatModeEnum { Flat = 0, Popup = 1, Standard = 2, System = 3 }

    public class GridLines
    {
        public LineStyleEnum Style { get; set; }
        public Color Color { get; set; }
    }

    /// <summary>The look of a row, which a FetchRowStyle handler may change.</summary>
    public class Style
    {
        public Color ForeColor { get; set; }
        public Color BackColor { get; set; }
        public Font Font { get; set; }
    }

    public class FetchRowStyleEventArgs : EventArgs
    {
        public FetchRowStyleEventArgs(int row, Style style) { Row = row; CellStyle = style; }
        public int Row { get; }
        public Style CellStyle { get; }
    }
    public delegate void FetchRowStyleEventHandler(object sender, FetchRowStyleEventArgs e);

    public class MismatchEventArgs : EventArgs
    {
        public MismatchEventArgs(string newEntry) { NewEntry = newEntry; }
        public string NewEntry { get; }
        public bool Reposition { get; set; }
    }
    public delegate void MismatchEventHandler(object sender, MismatchEventArgs e);

    /// <summary>A column of a list: its data field, caption and values.</summary>
    public class C1DataColumn
    {
        internal C1List List;
        internal int Index;
        public string DataField { get; set; } = "";
        public string Caption { get; set; } = "";
        /// <summary>The .NET format of the column's values (dates, amounts), as the PropBag gives it.</summary>
        public string NumberFormat { get; set; } = "";
        /// <summary>
        /// CellValue here returns the same displayed text as CellText, whereas in ComponentOne's
        /// list CellValue gives the underlying data value and CellText its formatted text.
        /// </summary>
        public object CellValue(int row) => List?.GetItemText(row, Index);
        public string CellText(int row) => List?.GetItemText(row, Index);
    }

    /// <summary>The columns of a list; in a C1List, naming a column that isn't there yet adds it.</summary>
    public class C1DataColumnCollection : Collection<C1DataColumn>
    {
        internal Action<int> Ensure;
        public new C1DataColumn this[int index] { get { Ensure?.Invoke(index + 1); return base[index]; } }
    }

    /// <summary>How a column is shown.</summary>
    public class C1DisplayColumn
    {
        internal ColumnHeader Header;
        bool _visible = true;
        int _width = 100;
        public int Width { get => Header?.Width ?? _width; set { _width = value; if (Header != null && _visible) Header.Width = value; } }
        public bool Visible { get => _visible; set { _visible = value; if (Header != null) Header.Width = value ? _width : 0; } }
    }

    public class C1DisplayColumnCollection : Collection<C1DisplayColumn>
    {
        internal Action<int> Ensure;
        public new C1DisplayColumn this[int index] { get { Ensure?.Invoke(index + 1); return base[index]; } }
    }

    public class Split
    {
        public C1DisplayColumnCollection DisplayColumns { get; } = new C1DisplayColumnCollection();
    }

    public class PreviewInfo
    {
        public Point Location { get; set; }
        public Size Size { get; set; }
        public double ZoomFactor { get; set; }
    }

    public class PrintInfo
    {
        public System.Drawing.Printing.PageSettings PageSettings { get; set; }
    }

    /// <summary>A multi-column list; in AddItem mode rows are added as text split on AddItemSeparator.</summary>
    public class C1List : ListView, ISupportInitialize
    {
        string _caption = "";
        public C1List()
        {
            View = View.Details;
            FullRowSelect = true;
            MultiSelect = false;
            HideSelection = false;
            HeaderStyle = ColumnHeaderStyle.Nonclickable;
            Splits.Add(new Split());
            Columns.Ensure = EnsureColumns;
            Splits[0].DisplayColumns.Ensure = EnsureColumns;
        }

        public event FetchRowStyleEventHandler FetchRowStyle;
        public event EventHandler RowChange;

        public char AddItemSeparator { get; set; } = ';';
        public C1DataColumnCollection Columns { get; } = new C1DataColumnCollection();
        public Collection<Split> Splits { get; } = new Collection<Split>();
        public bool FetchRowStyles { get; set; }
        public DataModeEnum DataMode { get; set; }
        /// <summary>
        /// From AllowColMove through VisualStyle, these properties are only stored and change
        /// nothing on screen here, whereas in ComponentOne's C1List they govern column dragging,
        /// sorting, row sizing, alternating row colors and the visual theme.
        /// </summary>
        public bool AllowColMove { get; set; }
        public bool AllowColSelect { get; set; }
        public bool AllowSort { get; set; }
        public RowSizingEnum AllowRowSizing { get; set; }
        public bool AlternatingRows { get; set; }
        public int CaptionHeight { get; set; }
        public int ColumnCaptionHeight { get; set; }
        public int ColumnFooterHeight { get; set; }
        public int ColumnWidth { get; set; }
        public Color DeadAreaBackColor { get; set; }
        public bool ExtendRightColumn { get; set; }
        public Collection<Image> Images { get; } = new Collection<Image>();
        public int ItemHeight { get; set; }
        public long MatchEntryTimeout { get; set; }
        public Color RowSubDividerColor { get; set; }
        public GridLines RowDivider { get; } = new GridLines();
        public bool SpringMode { get; set; }
        public bool ShowHeaderCheckBox { get; set; }
        public VisualStyle VisualStyle { get; set; }
        public PreviewInfo PreviewInfo { get; } = new PreviewInfo();
        public PrintInfo PrintInfo { get; } = new PrintInfo();
        string _propBag;
        /// <summary>Column layout from the designer: &lt;Blob&gt;&lt;DataCols&gt;&lt;C1DataColumn Caption DataField NumberFormat/&gt;...&lt;/DataCols&gt;
        /// &lt;Splits&gt;&lt;Split&gt;&lt;DisplayColumns&gt;&lt;C1DisplayColumn Width Visible/&gt;...; anything else in it is ignored.</summary>
        public string PropBag
        {
            get => _propBag;
            set
            {
                _propBag = value;
                if (string.IsNullOrEmpty(value)) return;
                System.Xml.XmlDocument doc = new System.Xml.XmlDocument();
                try { doc.LoadXml(value); } catch (System.Xml.XmlException) { return; }
                var cols = doc.SelectNodes("//DataCols/C1DataColumn");
                EnsureColumns(cols.Count);
                for (int i = 0; i < cols.Count; i++)
                {
                    var e = (System.Xml.XmlElement)cols[i];
                    Columns[i].Caption = e.GetAttribute("Caption");
                    Columns[i].DataField = e.GetAttribute("DataField");
                    Columns[i].NumberFormat = e.GetAttribute("NumberFormat");
                    base.Columns[i].Text = i == 0 && _caption.Length > 0 ? _caption : Columns[i].Caption;
                }
                var disp = doc.SelectNodes("//Splits/Split/DisplayColumns/C1DisplayColumn");
                for (int i = 0; i < disp.Count && i < Columns.Count; i++)
                {
                    var e = (System.Xml.XmlElement)disp[i];
                    if (int.TryParse(e.GetAttribute("Width"), out int w)) Splits[0].DisplayColumns[i].Width = w;
                    if (bool.TryParse(e.GetAttribute("Visible"), out bool v)) Splits[0].DisplayColumns[i].Visible = v;
                }
            }
        }

        public string Caption
        {
            get => _caption;
            set { _caption = value ?? ""; if (base.Columns.Count > 0) base.Columns[0].Text = _caption.Length > 0 ? _caption : Columns[0].Caption; }
        }

        public int ListCount => Items.Count;

        object _dataSource;
        IBindingList _bound;

        /// <summary>A list (DataView, DataTable...) whose rows are shown, one column per field.</summary>
        public object DataSource
        {
            get => _dataSource;
            set
            {
                if (_bound != null) _bound.ListChanged -= OnListChanged;
                _dataSource = value;
                _bound = ListBindingHelper.GetList(value) as IBindingList;
                if (_bound != null) _bound.ListChanged += OnListChanged;
                FillFromSource();
            }
        }

        void OnListChanged(object sender, ListChangedEventArgs e)
        {
            if (IsHandleCreated) BeginInvoke((Action)FillFromSource); else FillFromSource();
        }

        void FillFromSource()
        {
            Items.Clear();
            if (_dataSource == null) return;
            var props = ListBindingHelper.GetListItemProperties(_dataSource);
            EnsureColumns(props.Count);
            for (int i = 0; i < props.Count; i++)
            {
                Columns[i].DataField = props[i].Name;
                if (Columns[i].Caption.Length == 0 || _propBag == null) Columns[i].Caption = props[i].DisplayName;
                if (i > 0 || _caption.Length == 0) base.Columns[i].Text = Columns[i].Caption;
            }
            if (!(ListBindingHelper.GetList(_dataSource) is IEnumerable list)) return;
            foreach (var row in list)
            {
                var item = new ListViewItem(props.Count > 0 ? CellText(props[0].GetValue(row), 0) : "");
                for (int i = 1; i < Columns.Count; i++) item.SubItems.Add(i < props.Count ? CellText(props[i].GetValue(row), i) : "");
                Items.Add(item);
                ApplyRowStyle(item.Index);
            }
        }

        string CellText(object value, int col) =>
            value is IFormattable f && Columns[col].NumberFormat.Length > 0 ? f.ToString(Columns[col].NumberFormat, null) : Convert.ToString(value);

        public int SelectedIndex
        {
            get => SelectedIndices.Count > 0 ? SelectedIndices[0] : -1;
            set
            {
                SelectedItems.Clear();
                if (value >= 0 && value < Items.Count) { Items[value].Selected = true; Items[value].Focused = true; Items[value].EnsureVisible(); }
            }
        }

        public string SelectedText => SelectedIndex >= 0 ? GetItemText(SelectedIndex, 0) : "";

        void EnsureColumns(int n)
        {
            while (Columns.Count < n)
            {
                int i = Columns.Count;
                var h = base.Columns.Add(i == 0 ? _caption : "", i == 0 ? Math.Max(60, Width - 60) : 40);
                Columns.Add(new C1DataColumn { List = this, Index = i });
                var dc = new C1DisplayColumn { Header = h };
                dc.Width = h.Width;
                Splits[0].DisplayColumns.Add(dc);
            }
        }

        public void AddItem(string text)
        {
            var parts = (text ?? "").Split(AddItemSeparator);
            EnsureColumns(parts.Length);
            var item = new ListViewItem(parts[0]);
            for (int i = 1; i < Columns.Count; i++) item.SubItems.Add(i < parts.Length ? parts[i] : "");
            Items.Add(item);
            ApplyRowStyle(item.Index);
        }

        public void ClearItems() => Items.Clear();

        public string GetItemText(int row, int col)
        {
            if (row < 0 || row >= Items.Count) return "";
            var it = Items[row];
            return col < it.SubItems.Count ? it.SubItems[col].Text : "";
        }

        public void SetAddItemData(int row, int col, string text)
        {
            if (row < 0 || row >= Items.Count) return;
            EnsureColumns(col + 1);
            var it = Items[row];
            while (it.SubItems.Count <= col) it.SubItems.Add("");
            it.SubItems[col].Text = text;
            ApplyRowStyle(row);
        }

        /// <summary>The first row from start whose column col matches text as compare asks; -1 when none.</summary>
        public int Find(string text, MatchCompareEnum compare, bool includeCurrentRow, int start, int col)
        {
            for (int r = Math.Max(0, start); r < Items.Count; r++)
            {
                string v = GetItemText(r, col);
                int c = string.Compare(v, text, StringComparison.CurrentCultureIgnoreCase);
                bool ok;
                switch (compare)
                {
                    case MatchCompareEnum.LessThan: ok = c < 0; break;
                    case MatchCompareEnum.LessThanOrEqual: ok = c <= 0; break;
                    case MatchCompareEnum.GreaterThan: ok = c > 0; break;
                    case MatchCompareEnum.GreaterThanOrEqual: ok = c >= 0; break;
                    case MatchCompareEnum.PartiallyEqual: ok = v.StartsWith(text ?? "", StringComparison.CurrentCultureIgnoreCase); break;
                    case MatchCompareEnum.IncludeEqual: ok = v.IndexOf(text ?? "", StringComparison.CurrentCultureIgnoreCase) >= 0; break;
                    default: ok = c == 0; break;
                }
                if (ok && (includeCurrentRow || r != SelectedIndex)) return r;
            }
            return -1;
        }

        void ApplyRowStyle(int row)
        {
            if (!FetchRowStyles || FetchRowStyle == null) return;
            var it = Items[row];
            var st = new Style { ForeColor = ForeColor, BackColor = BackColor, Font = Font };
            FetchRowStyle(this, new FetchRowStyleEventArgs(row, st));
            it.ForeColor = st.ForeColor;
            it.BackColor = st.BackColor;
            it.Font = st.Font ?? Font;
        }

        public override void Refresh()
        {
            for (int r = 0; r < Items.Count; r++) ApplyRowStyle(r);
            base.Refresh();
        }

        protected override void OnSelectedIndexChanged(EventArgs e)
        {
            base.OnSelectedIndexChanged(e);
            if (SelectedIndices.Count > 0) RowChange?.Invoke(this, EventArgs.Empty);
        }

        public void BeginInit() { }
        public void EndInit() { }
    }

    /// <summary>A drop-down list bound to a DataSource, which completes typed text and keeps to its list.</summary>
    public class C1Combo : ComboBox, ISupportInitialize
    {
        ComboStyleEnum _style;
        bool _autoCompletion;

        public C1Combo()
        {
            Splits.Add(new Split());
        }

        public event MismatchEventHandler Mismatch;
        public event EventHandler ItemChanged;

        public char AddItemSeparator { get; set; } = ';';
        public C1DataColumnCollection Columns { get; } = new C1DataColumnCollection();
        public Collection<Split> Splits { get; } = new Collection<Split>();
        public bool LimitToList { get; set; }
        public bool SuperBack { get; set; }
        public bool RowTracking { get; set; }
        public bool CaptionVisible { get; set; }
        public string Caption { get; set; }
        public bool ColumnHeaders { get; set; }
        public bool ExtendRightColumn { get; set; }
        public int CaptionHeight { get; set; }
        public int ColumnCaptionHeight { get; set; }
        public int ColumnFooterHeight { get; set; }
        public int ContentHeight { get; set; }
        public int EditorHeight { get; set; }
        public Color DeadAreaBackColor { get; set; }
        public Color RowSubDividerColor { get; set; }
        public GridLines RowDivider { get; } = new GridLines();
        public Collection<Image> Images { get; } = new Collection<Image>();
        public long MatchEntryTimeout { get; set; }
        public CharacterCasing CharacterCasing { get; set; }
        public BorderStyle BorderStyle { get; set; }
        public VisualStyle VisualStyle { get; set; }
        /// <summary>
        /// The combo keeps PropBag as plain text and never reads it, unlike this file's C1List and
        /// ComponentOne's C1Combo, which take the column layout from it.
        /// </summary>
        public string PropBag { get; set; }

        public Font EditorFont { get => Font; set => Font = value; }
        public Color EditorBackColor { get => BackColor; set => BackColor = value; }
        public Color EditorForeColor { get => ForeColor; set => ForeColor = value; }
        public Cursor MouseCursor { get => Cursor; set => Cursor = value; }

        public int ListCount => Items.Count;

        public ComboStyleEnum ComboStyle
        {
            get => _style;
            set { _style = value; DropDownStyle = value == ComboStyleEnum.DropdownList ? ComboBoxStyle.DropDownList : value == ComboStyleEnum.SimpleCombo ? ComboBoxStyle.Simple : ComboBoxStyle.DropDown; }
        }

        public bool AutoCompletion
        {
            get => _autoCompletion;
            set
            {
                _autoCompletion = value;
                AutoCompleteSource = value ? AutoCompleteSource.ListItems : AutoCompleteSource.None;
                AutoCompleteMode = value ? AutoCompleteMode.SuggestAppend : AutoCompleteMode.None;
            }
        }

        /// <summary>The row under a y position in the list, or -1.</summary>
        public int RowContaining(int y)
        {
            int h = ItemHeight > 0 ? ItemHeight : 15;
            int r = y / h;
            return y >= 0 && r < Items.Count ? r : -1;
        }

        /// <summary>The y position of a row in the list.</summary>
        public int RowTop(int row) => row * (ItemHeight > 0 ? ItemHeight : 15);

        protected override void OnDataSourceChanged(EventArgs e)
        {
            base.OnDataSourceChanged(e);
            Columns.Clear();
            Splits[0].DisplayColumns.Clear();
            DataTable table = DataSource is DataView dv ? dv.Table : DataSource as DataTable;
            if (table == null && DataSource is DataSet ds && ds.Tables.Count > 0) table = ds.Tables[0];
            if (table == null) return;
            foreach (DataColumn c in table.Columns)
            {
                Columns.Add(new C1DataColumn { DataField = c.ColumnName, Caption = c.Caption, Index = Columns.Count });
                Splits[0].DisplayColumns.Add(new C1DisplayColumn());
            }
        }

        protected override void OnSelectedIndexChanged(EventArgs e)
        {
            base.OnSelectedIndexChanged(e);
            ItemChanged?.Invoke(this, e);
        }

        protected override void OnKeyPress(KeyPressEventArgs e)
        {
            if (CharacterCasing == CharacterCasing.Upper) e.KeyChar = char.ToUpper(e.KeyChar);
            else if (CharacterCasing == CharacterCasing.Lower) e.KeyChar = char.ToLower(e.KeyChar);
            base.OnKeyPress(e);
        }

        /// <summary>With LimitToList, text that names no entry raises Mismatch and goes back to the selection.</summary>
        protected override void OnValidating(CancelEventArgs e)
        {
            base.OnValidating(e);
            if (!LimitToList || DropDownStyle == ComboBoxStyle.DropDownList || string.IsNullOrEmpty(Text)) return;
            int i = FindStringExact(Text);
            if (i >= 0) { if (SelectedIndex != i) SelectedIndex = i; return; }
            Mismatch?.Invoke(this, new MismatchEventArgs(Text));
            Text = SelectedIndex >= 0 ? GetItemText(SelectedItem) : "";
        }

        public void BeginInit() { }
        public void EndInit() { }
    }
}
