// Stand-in for the ComponentOne grid control C1.Win.C1FlexGrid.C1FlexGrid, written from the program's calls.
// A grid drawn with GDI+: fixed/frozen rows and columns, unbound cells or a bound list (DataView, C1DataView),
// styles, selection, in-place editing, check boxes, sorting, subtotals and outline nodes, auto-sizing.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Text;
using System.Windows.Forms;

namespace C1.Win.C1FlexGrid.Util.BaseControls
{
    public enum BorderStyleEnum { None, FixedSingle, Fixed3D, Light3D, XpThemes }
}

namespace C1.Win.C1FlexGrid
{
    using C1.Win.C1FlexGrid.Util.BaseControls;

    [DefaultProperty("Cols")]
    public class C1FlexGrid : Control, ISupportInitialize
    {
        private readonly RowCollection rows;
        private readonly ColumnCollection cols;
        private readonly CellStyleCollection styles;
        private readonly GridTree tree;
        private readonly CellRangeCollection merged;
        private readonly VScrollBar vbar = new VScrollBar { Visible = false };
        private readonly HScrollBar hbar = new HScrollBar { Visible = false };
        private int row = -1, col = -1, rowSel = -1, colSel = -1;
        private int mouseRow = -1, mouseCol = -1;
        private int scrollX, scrollTop;   // horizontal offset in pixels, first scrolled row (index among the scrollable visible rows)
        private int updateDepth;
        private bool redraw = true, initializing;
        private object dataSource;
        private IList boundList;
        private int sortCol = -1;
        private SortFlags sortOrder = SortFlags.Ascending;
        private Control editor;
        private int editRow = -1, editCol = -1;
        private string editStartText;
        private int resizeCol = -1, resizeStartX, resizeStartW;
        private ScrollBars scrollBars = ScrollBars.Both;
        private BorderStyleEnum borderStyle = BorderStyleEnum.FixedSingle;

        public C1FlexGrid()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.UserPaint
                     | ControlStyles.ResizeRedraw | ControlStyles.Selectable, true);
            rows = new RowCollection(this);
            cols = new ColumnCollection(this);
            styles = new CellStyleCollection(this);
            tree = new GridTree(this);
            merged = new CellRangeCollection(this);
            BackColor = SystemColors.Window;
            Controls.Add(vbar);
            Controls.Add(hbar);
            vbar.ValueChanged += (s, e) => { scrollTop = vbar.Value; Invalidate(); };
            hbar.ValueChanged += (s, e) => { scrollX = hbar.Value; Invalidate(); };
            rows.Count = 50;
            cols.Count = 10;
            row = rowSel = 1; col = colSel = 1;
        }

        #region events
        public event RowColEventHandler AfterEdit, StartEdit, LeaveEdit, AfterAddRow;
        public event RowColEventHandler MouseEnterCell, MouseLeaveCell;
        public event ValidateEditEventHandler ValidateEdit;
        public event KeyPressEditEventHandler KeyPressEdit;
        public event RangeEventHandler BeforeRowColChange, BeforeSelChange, AfterSelChange;
        public event EventHandler RowColChange, SelChange, EnterCell, LeaveCell;
        public event SortColEventHandler BeforeSort, AfterSort;
        #endregion

        #region properties
        public RowCollection Rows => rows;
        public ColumnCollection Cols => cols;
        public CellStyleCollection Styles => styles;
        public GridTree Tree => tree;
        public CellRangeCollection MergedRanges => merged;

        public bool AllowEditing { get; set; } = true;
        private bool allowAddNew;
        private Row templateRow;
        /// <summary>Unbound grids then keep an empty row at the end; typing in it makes it a row and adds another.</summary>
        public bool AllowAddNew { get => allowAddNew; set { allowAddNew = value; RowsChanged(); } }
        public bool AllowDelete { get; set; }
        public AllowSortingEnum AllowSorting { get; set; } = AllowSortingEnum.SingleColumn;
        /// <summary>
        /// AllowDragging is only stored in this stub and nothing reads it, so the user can never
        /// drag a column or row to move it. The ComponentOne grid lets the user drag columns to
        /// reorder them under this default.
        /// </summary>
        public AllowDraggingEnum AllowDragging { get; set; } = AllowDraggingEnum.Columns;
        /// <summary>
        /// Only column borders in a fixed row can be dragged in this stub, where ColBorderAt
        /// returns -1 for Rows and RowsUniform. Both therefore resizes columns only. The
        /// ComponentOne grid also lets the user drag row borders when this setting includes rows.
        /// </summary>
        public AllowResizingEnum AllowResizing { get; set; } = AllowResizingEnum.Columns;
        public AllowMergingEnum AllowMerging { get; set; } = AllowMergingEnum.None;
        public SelectionModeEnum SelectionMode { get; set; } = SelectionModeEnum.Default;
        public FocusRectEnum FocusRect { get; set; } = FocusRectEnum.Light;
        public HighLightEnum HighLight { get; set; } = HighLightEnum.Always;
        public ShowSortPositionEnum ShowSortPosition { get; set; } = ShowSortPositionEnum.Above;
        public KeyActionEnum KeyActionEnter { get; set; } = KeyActionEnum.MoveDown;
        public KeyActionEnum KeyActionTab { get; set; } = KeyActionEnum.None;
        public SubtotalPositionEnum SubtotalPosition { get; set; } = SubtotalPositionEnum.AboveData;
        /// <summary>
        /// VisualStyle is only stored in this stub. Painting always takes its colours from the
        /// Styles collection and system colours, whatever value is set. The ComponentOne grid
        /// changes its look to match the chosen visual style.
        /// </summary>
        public VisualStyle VisualStyle { get; set; } = VisualStyle.Custom;
        public bool ExtendLastCol { get; set; }
        /// <summary>
        /// With this set, the key handling in this stub only copies the selection, on Ctrl+C or
        /// Ctrl+Insert. The ComponentOne grid's automatic clipboard support also cuts and pastes
        /// with the standard clipboard keys.
        /// </summary>
        public bool AutoClipboard { get; set; }
        public bool AutoResize { get; set; } = true;
        public BorderStyleEnum BorderStyle { get => borderStyle; set { borderStyle = value; Invalidate(); } }
        public ScrollBars ScrollBars { get => scrollBars; set { scrollBars = value; Changed(); } }

        public ScrollBars ScrollBarsVisible =>
            (vbar.Visible ? ScrollBars.Vertical : ScrollBars.None) | (hbar.Visible ? ScrollBars.Horizontal : ScrollBars.None);

        public bool Redraw
        {
            get => redraw;
            set { redraw = value; if (value) { updateDepth = 0; Changed(); } }
        }

        public void BeginUpdate() { updateDepth++; redraw = false; }

        public void EndUpdate()
        {
            if (updateDepth > 0) updateDepth--;
            if (updateDepth == 0) { redraw = true; Changed(); }
        }

        public void BeginInit() { initializing = true; }
        public void EndInit() { initializing = false; Changed(); }

        /// <summary>Styles as "Name{Key:Value;...}" entries.</summary>
        public string StyleInfo
        {
            get => styles.BuildString(false);
            set => styles.ParseString(value);
        }

        /// <summary>Columns as "count,fixed,...,Columns:index{Name:..;Caption:..;Width:..;Visible:..;DataType:..;Style:"..";}" entries.</summary>
        public string ColumnInfo
        {
            get
            {
                var sb = new StringBuilder();
                sb.Append(cols.Count).Append(',').Append(cols.Fixed).Append(",0,0,0,").Append(cols.DefaultSize).Append(",Columns:");
                for (int i = 0; i < cols.Count; i++)
                {
                    var c = cols[i];
                    sb.Append(i).Append('{');
                    if (c.Name.Length > 0) sb.Append("Name:\"").Append(c.Name.Replace("\"", "\"\"")).Append("\";");
                    if (c.Caption.Length > 0) sb.Append("Caption:\"").Append(c.Caption.Replace("\"", "\"\"")).Append("\";");
                    if (c.width >= 0) sb.Append("Width:").Append(c.width).Append(';');
                    if (!c.Visible) sb.Append("Visible:False;");
                    if (c.style != null) sb.Append("Style:\"").Append(c.style.BuildString().Replace("\"", "\"\"")).Append("\";");
                    sb.Append("}\t");
                }
                return sb.ToString();
            }
            set
            {
                if (string.IsNullOrEmpty(value)) return;
                int colon = value.IndexOf("Columns:", StringComparison.Ordinal);
                string head = colon < 0 ? value : value.Substring(0, colon);
                var nums = head.Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries);
                if (nums.Length > 0 && int.TryParse(nums[0], out int n)) cols.Count = n;
                if (nums.Length > 1 && int.TryParse(nums[1], out int f)) cols.Fixed = Math.Min(f, cols.Count);
                if (nums.Length > 5 && int.TryParse(nums[5], out int w) && w > 0) cols.DefaultSize = w;
                if (colon < 0) return;
                foreach (var (name, body) in InfoParser.Entries(value.Substring(colon + 8)))
                {
                    if (!int.TryParse(name, out int i) || i < 0) continue;
                    if (i >= cols.Count) cols.Count = i + 1;
                    var c = cols[i];
                    foreach (var kv in InfoParser.Pairs(body))
                    {
                        switch (kv.Key.ToLowerInvariant())
                        {
                            case "name": c.Name = kv.Value; break;
                            case "caption": c.Caption = kv.Value; break;
                            case "width": if (int.TryParse(kv.Value, out int cw)) c.Width = cw; break;
                            case "visible": c.Visible = !string.Equals(kv.Value, "false", StringComparison.OrdinalIgnoreCase); break;
                            case "allowediting": c.AllowEditing = !string.Equals(kv.Value, "false", StringComparison.OrdinalIgnoreCase); break;
                            case "allowsorting": c.AllowSorting = !string.Equals(kv.Value, "false", StringComparison.OrdinalIgnoreCase); break;
                            case "datatype": c.DataType = Type.GetType(kv.Value, false, true); break;
                            case "style": c.StyleNew.ParseString(kv.Value); break;
                            default: c.StyleNew.ParseString(kv.Key + ":" + kv.Value + ";"); break;
                        }
                    }
                    c.layout = c.Name.Length > 0;
                }
            }
        }

        public int Row { get => row; set => Select(value, col < 0 ? cols.Fixed : col, value, colSel < 0 ? col : colSel, true); }
        public int Col { get => col; set => Select(row, value, rowSel, value, true); }
        public int RowSel { get => rowSel; set => Select(row, col, value, colSel, true); }
        public int ColSel { get => colSel; set => Select(row, col, rowSel, value, true); }
        public int MouseRow => mouseRow;
        public int MouseCol => mouseCol;
        public CellRange Selection => new CellRange(this, row, col, rowSel, SelectionMode == SelectionModeEnum.Row || SelectionMode == SelectionModeEnum.RowRange || SelectionMode == SelectionModeEnum.ListBox ? cols.Count - 1 : colSel);
        public Control Editor => editor;

        public object this[int r, int c] { get => GetData(r, c); set => SetData(r, c, value); }
        public object this[int r, string c] { get => GetData(r, cols.IndexOf(c)); set => SetData(r, cols.IndexOf(c), value); }

        public int TopRow => ScrollRows().Skip(scrollTop).DefaultIfEmpty(rows.Count > rows.Fixed ? rows.Fixed : -1).First();

        public int BottomRow
        {
            get
            {
                int y = FixedHeight(), h = ContentRect.Height, last = TopRow;
                foreach (int r in ScrollRows().Skip(scrollTop)) { y += rows[r].HeightDisplay; last = r; if (y >= h) break; }
                return last;
            }
        }

        public int LeftCol => ScrollCols().FirstOrDefault(c => ColX(c) + cols[c].WidthDisplay > FixedWidth());
        public int RightCol => ScrollCols().LastOrDefault(c => ColX(c) < ContentRect.Width);

        /// <summary>Scroll offset in pixels (negative, as the content moves up and left).</summary>
        public Point ScrollPosition
        {
            get => new Point(-scrollX, -ScrollRows().Take(scrollTop).Sum(r => rows[r].HeightDisplay));
            set
            {
                scrollX = Math.Max(0, -value.X);
                int y = 0, top = 0;
                foreach (int r in ScrollRows()) { if (y >= -value.Y) break; y += rows[r].HeightDisplay; top++; }
                scrollTop = top;
                Changed();
                if (IsHandleCreated && !InvokeRequired) Invalidate();
            }
        }
        #endregion

        #region change notification
        internal void Changed()
        {
            if (!redraw || initializing || !IsHandleCreated) return;
            // scroll bars are laid out when painting; a change made on another thread is drawn on the window's
            if (InvokeRequired) BeginInvoke(new Action(Invalidate)); else Invalidate();
        }

        internal void RowsChanged()
        {
            if (rows != null && boundList == null)
            {
                // Only an unbound grid gets the new-row template in this stub, because the whole
                // block runs only while boundList is null. A bound grid with AllowAddNew shows no
                // empty row at its end. The ComponentOne grid also shows one over a data source
                // that accepts new items.
                if (allowAddNew)
                {
                    if (templateRow == null || rows.list.Count == 0 || rows.list[rows.list.Count - 1] != templateRow)
                    {
                        if (templateRow != null) rows.list.Remove(templateRow);
                        templateRow = new Row(this) { isNewRow = true };
                        rows.list.Add(templateRow);
                    }
                }
                else if (templateRow != null) { rows.list.Remove(templateRow); templateRow = null; }
            }
            if (row >= rows.Count) row = rows.Count > rows.Fixed ? rows.Count - 1 : -1;
            // A grid that gets its first scrollable rows puts the cursor on the first of them.
            else if (row < 0 && rows.Count > rows.Fixed) row = rows.Fixed;
            if (rowSel >= rows.Count || row < 0 || rowSel < 0) rowSel = row;
            Changed();
        }

        internal void ColsChanged()
        {
            if (col >= cols.Count) col = cols.Count > cols.Fixed ? cols.Count - 1 : -1;
            if (colSel >= cols.Count || col < 0) colSel = col;
            Changed();
        }

        internal void RaiseAfterAddRow(int r) { AfterAddRow?.Invoke(this, new RowColEventArgs(r, -1)); }
        #endregion

        #region data
        private static Type Underlying(Type t) => t == null ? null : Nullable.GetUnderlyingType(t) ?? t;

        public object GetData(int r, int c)
        {
            if (r < 0 || c < 0 || r >= rows.Count || c >= cols.Count) throw new IndexOutOfRangeException($"Cell ({r}, {c}) is outside the grid");
            Row rw = rows[r];
            Column cl = cols[c];
            if (rw.dataItem != null && cl.boundProp != null)
            {
                object v = cl.boundProp.GetValue(rw.dataItem);
                return v == DBNull.Value ? null : v;
            }
            if (r < rows.Fixed && r == 0 && cl.boundProp != null && !rw.data.ContainsKey(cl)) return cl.caption ?? cl.boundProp.DisplayName;
            return rw.data.TryGetValue(cl, out object d) ? d : null;
        }

        public object GetData(int r, string c) => GetData(r, cols.IndexOf(c));

        public bool SetData(int r, int c, object value) => SetData(r, c, value, true);

        /// <summary>Stores a value, converted to the column's type when coerce is set and it converts.</summary>
        public bool SetData(int r, int c, object value, bool coerce)
        {
            if (r < 0 || c < 0 || r >= rows.Count || c >= cols.Count) throw new IndexOutOfRangeException($"Cell ({r}, {c}) is outside the grid");
            Row rw = rows[r];
            Column cl = cols[c];
            if (value == DBNull.Value) value = null;
            if (rw.dataItem != null && cl.boundProp != null)
            {
                object v = Convert(value, Underlying(cl.boundProp.PropertyType), out bool ok);
                if (!ok) return false;
                if (rw.dataItem is DataRowView drv)
                {
                    if (drv.Row.RowState == DataRowState.Detached) drv[cl.boundProp.Name] = v ?? DBNull.Value;
                    else drv.Row[cl.boundProp.Name] = v ?? DBNull.Value;
                }
                else cl.boundProp.SetValue(rw.dataItem, v);
                Changed();
                return true;
            }
            if (coerce && value != null && r >= rows.Fixed)
            {
                Type t = Underlying(rw.cellStyles != null && rw.cellStyles.TryGetValue(cl, out var cs) && cs?.DataType != null ? cs.DataType : cl.DataType);
                if (t != null && t != typeof(object))
                {
                    object v = Convert(value, t, out bool ok);
                    if (ok) value = v;
                }
            }
            if (value == null) rw.data.Remove(cl); else rw.data[cl] = value;
            if (r == 0 && rows.Fixed > 0) cl.caption = value;
            Changed();
            return true;
        }

        private static object Convert(object value, Type t, out bool ok)
        {
            ok = true;
            if (value == null || t == null || t == typeof(object) || t.IsInstanceOfType(value)) return value;
            try
            {
                if (value is string s)
                {
                    if (s.Length == 0) return null;
                    if (t == typeof(bool))
                    {
                        if (bool.TryParse(s, out bool b)) return b;
                        if (double.TryParse(s, NumberStyles.Any, CultureInfo.CurrentCulture, out double d)) return d != 0;
                    }
                    var conv = TypeDescriptor.GetConverter(t);
                    if (conv.CanConvertFrom(typeof(string))) return conv.ConvertFrom(null, CultureInfo.CurrentCulture, s.Trim());
                }
                if (value is IConvertible && typeof(IConvertible).IsAssignableFrom(t))
                    return System.Convert.ChangeType(value, t, CultureInfo.CurrentCulture);
                return value;
            }
            catch (Exception) { ok = false; return value; }
        }

        /// <summary>The cell's value as it is shown (format and data map applied).</summary>
        public string GetDataDisplay(int r, int c)
        {
            object v = GetData(r, c);
            if (v == null) return "";
            Column cl = cols[c];
            if (r >= rows.Fixed)
            {
                string fmt = CellFormat(r, c);
                if (fmt.Length > 0 && v is IFormattable f)
                {
                    // Mono's fr-FR percent sign is U+066A: shown as "%", as under .NET.
                    try { return f.ToString(fmt, CultureInfo.CurrentCulture).Replace(CultureInfo.CurrentCulture.NumberFormat.PercentSymbol, "%"); } catch (FormatException) { }
                }
            }
            return System.Convert.ToString(v, CultureInfo.CurrentCulture);
        }

        private string CellFormat(int r, int c)
        {
            var rw = rows[r];
            if (rw.cellStyles != null && rw.cellStyles.TryGetValue(cols[c], out var cs) && cs != null && cs.Format.Length > 0) return cs.Format;
            if (rw.style != null && rw.style.Format.Length > 0) return rw.style.Format;
            return cols[c].Format;
        }

        public void Clear(ClearFlags flags) { if (rows.Count > 0 && cols.Count > 0) GetCellRange(0, 0, rows.Count - 1, cols.Count - 1).Clear(flags); }
        public void Clear() => Clear(ClearFlags.All);

        public CellRange GetCellRange(int r, int c) => new CellRange(this, r, c, r, c);
        public CellRange GetCellRange(int r1, int c1, int r2, int c2) => new CellRange(this, r1, c1, r2, c2);

        public CellStyle GetCellStyle(int r, int c) => rows[r].cellStyles != null && rows[r].cellStyles.TryGetValue(cols[c], out var s) ? s : null;

        public void SetCellStyle(int r, int c, CellStyle style)
        {
            var rw = rows[r];
            if (style == null) rw.cellStyles?.Remove(cols[c]);
            else (rw.cellStyles ?? (rw.cellStyles = new Dictionary<Column, CellStyle>()))[cols[c]] = style;
            Changed();
        }


        public Image GetCellImage(int r, int c) => rows[r].images != null && rows[r].images.TryGetValue(cols[c], out var i) ? i : null;

        public void SetCellImage(int r, int c, Image image)
        {
            var rw = rows[r];
            if (image == null) rw.images?.Remove(cols[c]);
            else (rw.images ?? (rw.images = new Dictionary<Column, Image>()))[cols[c]] = image;
            Changed();
        }

        private bool IsBoolCell(int r, int c)
        {
            if (r < rows.Fixed) return false;
            if (rows[r].isNode && GetData(r, c) == null) return false;
            Type t = cols[c].boundProp != null && rows[r].dataItem != null ? Underlying(cols[c].boundProp.PropertyType) : Underlying(cols[c].DataType);
            return t == typeof(bool) || (t == null && GetData(r, c) is bool);
        }

        public CheckEnum GetCellCheck(int r, int c)
        {
            if (rows[r].checks != null && rows[r].checks.TryGetValue(cols[c], out var k)) return k;
            if (IsBoolCell(r, c))
            {
                object v = GetData(r, c);
                return v is bool b ? (b ? CheckEnum.Checked : CheckEnum.Unchecked) : CheckEnum.Unchecked;
            }
            return CheckEnum.None;
        }

        /// <summary>Shows a check box in the cell; in a Boolean column it sets the value.</summary>
        public void SetCellCheck(int r, int c, CheckEnum check)
        {
            if (IsBoolCell(r, c) && check != CheckEnum.None && check != CheckEnum.TSGrayed)
            {
                rows[r].checks?.Remove(cols[c]);
                SetData(r, c, check == CheckEnum.Checked || check == CheckEnum.TSChecked);
                return;
            }
            var rw = rows[r];
            if (check == CheckEnum.None) rw.checks?.Remove(cols[c]);
            else (rw.checks ?? (rw.checks = new Dictionary<Column, CheckEnum>()))[cols[c]] = check;
            Changed();
        }

        /// <summary>First row from rowStart whose cell in col holds the value (as text), or -1.</summary>
        public int FindRow(string value, int rowStart, int col, bool caseSensitive, bool fullMatch, bool wrap)
        {
            if (value == null || col < 0 || col >= cols.Count || rows.Count == 0) return -1;
            var cmp = caseSensitive ? StringComparison.CurrentCulture : StringComparison.CurrentCultureIgnoreCase;
            int n = rows.Count, start = Math.Max(0, rowStart);
            for (int k = 0; k < n; k++)
            {
                int r = start + k;
                if (r >= n) { if (!wrap) break; r -= n; if (r >= start) break; }
                string text = GetDataDisplay(r, col);
                string raw = System.Convert.ToString(GetData(r, col), CultureInfo.CurrentCulture) ?? "";
                bool hit = fullMatch ? string.Equals(text, value, cmp) || string.Equals(raw, value, cmp)
                                     : text.StartsWith(value, cmp) || raw.StartsWith(value, cmp);
                if (hit) return r;
            }
            return -1;
        }

        /// <summary>The style a cell is drawn with (fixed, node, column, row and cell styles laid over Normal).</summary>
        public CellStyle GetCellStyleDisplay(int r, int c)
        {
            Row rw = rows[r];
            Column cl = cols[c];
            CellStyle s;
            if (r < rows.Fixed || c < cols.Fixed) s = styles.Fixed;
            else if (rw.isNewRow) s = styles["NewRow"];
            else if (rw.isNode) s = rw.level < 0 ? styles["GrandTotal"] : (styles["Subtotal" + Math.Min(rw.level, 5)] ?? styles.Normal);
            else if (c < cols.Fixed + cols.Frozen && !styles["Frozen"].IsEmpty) s = styles["Frozen"];
            else s = styles.Normal;
            if (r >= rows.Fixed && cl.style != null) s = cl.style.Over(s);
            if (rw.style != null) s = rw.style.Over(s);
            var cs = GetCellStyle(r, c);
            if (cs != null) s = cs.Over(s);
            return s;
        }
        #endregion

        #region binding
        public object DataSource
        {
            get => dataSource;
            set
            {
                if (boundList is IBindingList old) old.ListChanged -= OnListChanged;
                dataSource = value;
                object l = value;
                if (l is IListSource ls) l = ls.GetList();
                boundList = l as IList;
                if (boundList is IBindingList bl) bl.ListChanged += OnListChanged;
                Bind(true);
            }
        }

        private void OnListChanged(object sender, ListChangedEventArgs e)
        {
            if (InvokeRequired && IsHandleCreated) { BeginInvoke(new Action(() => OnListChanged(sender, e))); return; }
            switch (e.ListChangedType)
            {
                case ListChangedType.ItemChanged: Changed(); break;
                case ListChangedType.PropertyDescriptorAdded:
                case ListChangedType.PropertyDescriptorChanged:
                case ListChangedType.PropertyDescriptorDeleted: Bind(true); break;
                default: Bind(false); break;
            }
        }

        private PropertyDescriptorCollection BoundProperties()
        {
            if (boundList is ITypedList tl) return tl.GetItemProperties(null);
            if (boundList != null && boundList.Count > 0) return TypeDescriptor.GetProperties(boundList[0]);
            return new PropertyDescriptorCollection(new PropertyDescriptor[0]);
        }

        /// <summary>Rebuilds the rows (and the columns when asked) from the bound list.</summary>
        private void Bind(bool columns)
        {
            if (boundList == null)
            {
                bool wasBound = rows.list.Any(r => r.dataItem != null);
                foreach (var c in cols.list) c.boundProp = null;
                foreach (var r in rows.list) r.dataItem = null;
                if (wasBound) rows.Count = rows.Fixed;
                Changed();
                return;
            }
            if (columns)
            {
                var props = BoundProperties();
                var keep = cols.list.Take(cols.Fixed).ToList();
                var old = cols.list.Skip(cols.Fixed).ToList();
                // a named column of the layout keeps its place, bound to its field once the list has it
                keep.AddRange(old.Where(o => o.layout));
                foreach (PropertyDescriptor p in props)
                {
                    if (typeof(IList).IsAssignableFrom(p.PropertyType) && p.PropertyType != typeof(byte[])) continue;
                    var c = old.FirstOrDefault(o => string.Equals(o.Name, p.Name, StringComparison.OrdinalIgnoreCase) && o.boundProp == null)
                            ?? old.FirstOrDefault(o => o.boundProp != null && string.Equals(o.boundProp.Name, p.Name, StringComparison.OrdinalIgnoreCase));
                    if (c == null) { c = new Column(this) { Name = p.Name }; c.caption = p.DisplayName; }
                    else old.Remove(c);
                    if (c.DataType == null) c.DataType = Underlying(p.PropertyType);
                    c.boundProp = p;
                    if (!c.layout) keep.Add(c);
                }
                cols.SetList(keep);
            }
            else
            {
                var props = BoundProperties();
                foreach (var c in cols.list)
                    if (c.boundProp != null) c.boundProp = props.Find(c.boundProp.Name, true) ?? c.boundProp;
            }
            int fixedRows = rows.Fixed;
            var header = rows.list.Take(fixedRows).ToList();
            if (header.Count > 0)
                foreach (var c in cols.list) if (c.boundProp != null && !header[0].data.ContainsKey(c)) header[0].data[c] = c.caption ?? c.boundProp.DisplayName;
            rows.list.Clear();
            rows.list.AddRange(header);
            foreach (object item in boundList) rows.list.Add(new Row(this) { dataItem = item });
            if (row >= rows.Count || row < fixedRows) { row = rowSel = rows.Count > fixedRows ? fixedRows : -1; }
            if (col < cols.Fixed || col >= cols.Count) col = colSel = cols.Count > cols.Fixed ? cols.Fixed : -1;
            if (rowSel >= rows.Count) rowSel = row;
            if (AutoResize && IsHandleCreated && !InvokeRequired && columns) AutoSizeCols();
            Changed();
        }

        internal int DataIndexOf(Row r) => r.dataItem != null && boundList != null ? boundList.IndexOf(r.dataItem) : -1;
        #endregion

        #region tree and subtotals
        /// <summary>The rows a node groups: those below it (those above it for subtotals below the data).</summary>
        internal (int first, int last) NodeSpan(int nodeRow)
        {
            var rw = rows[nodeRow];
            if (rw.isSubtotal && SubtotalPosition == SubtotalPositionEnum.BelowData)
            {
                int first = nodeRow;
                for (int r = nodeRow - 1; r >= rows.Fixed; r--)
                {
                    if (rows[r].isNode && rows[r].level <= rw.level) break;
                    first = r;
                }
                return (first, nodeRow - 1);
            }
            int last = nodeRow;
            for (int r = nodeRow + 1; r < rows.Count; r++)
            {
                if (rows[r].isNode && rows[r].level <= rw.level) break;
                last = r;
            }
            return (nodeRow + 1, last);
        }

        internal void UpdateTreeVisibility()
        {
            foreach (var r in rows.list) r.collapsedHidden = false;
            for (int i = rows.Fixed; i < rows.Count; i++)
            {
                var rw = rows[i];
                if (!rw.isNode || !rw.collapsed) continue;
                var (first, last) = NodeSpan(i);
                for (int k = first; k <= last; k++) if (k != i) rows[k].collapsedHidden = true;
            }
            Changed();
        }

        public void Subtotal(AggregateEnum function) { Subtotal(function, 0, -1, -1, -1, null); }
        public void Subtotal(AggregateEnum function, int level, int groupOn, int totalOn, string caption) { Subtotal(function, level, groupOn, groupOn, totalOn, caption); }

        /// <summary>
        /// Adds a node row of the given level under (or above) each group of data rows whose values in columns
        /// groupFrom..groupTo are equal, holding the aggregate of column totalOn; groupFrom below 0 makes one group of all rows.
        /// A node row of the same level already at that place is reused. Clear removes every node row.
        /// </summary>
        private void Subtotal(AggregateEnum function, int level, int groupFrom, int groupTo, int totalOn, string caption)
        {
            if (function == AggregateEnum.Clear)
            {
                rows.list.RemoveAll(r => r.isNode && rows.list.IndexOf(r) >= rows.Fixed);
                foreach (var r in rows.list) r.collapsedHidden = false;
                RowsChanged();
                return;
            }
            bool below = SubtotalPosition == SubtotalPositionEnum.BelowData;
            int labelCol = tree.Column >= 0 && tree.Column < cols.Count ? tree.Column : groupFrom >= 0 ? groupFrom : Math.Min(cols.Fixed, cols.Count - 1);
            int fixedRows = rows.Fixed;
            // groups: [start, end] of rows (data rows plus deeper nodes), split where a node of this level or above stands
            var groups = new List<(int start, int end)>();
            int gs = -1;
            object[] key = null;
            for (int r = fixedRows; r < rows.Count; r++)
            {
                var rw = rows[r];
                if (rw.isNewRow) { if (gs >= 0) { groups.Add((gs, r - 1)); gs = -1; } continue; }
                if (rw.isNode)
                {
                    if (rw.level <= level && gs >= 0) { groups.Add((gs, r - 1)); gs = -1; }
                    continue;
                }
                object[] k = groupFrom < 0 ? new object[0] : Enumerable.Range(groupFrom, Math.Max(0, groupTo - groupFrom) + 1).Select(c => GetData(r, c)).ToArray();
                if (gs < 0) { gs = r; key = k; continue; }
                if (!k.SequenceEqual(key)) { groups.Add((gs, r - 1)); gs = r; key = k; }
            }
            if (gs >= 0) groups.Add((gs, LastGroupRow(gs, level)));
            if (groupFrom < 0 && groups.Count > 1) groups = new List<(int, int)> { (groups.First().start, groups.Last().end) };

            // work from the bottom so inserted rows do not move the groups still to do
            for (int g = groups.Count - 1; g >= 0; g--)
            {
                var (start, end) = groups[g];
                var values = new List<double>();
                int count = 0;
                for (int r = start; r <= end; r++)
                {
                    if (rows[r].isNode || rows[r].isNewRow) continue;
                    count++;
                    object v = totalOn >= 0 && totalOn < cols.Count ? GetData(r, totalOn) : null;
                    if (v == null || v is string || v is bool || v is DateTime) { if (v is string s && double.TryParse(s, NumberStyles.Any, CultureInfo.CurrentCulture, out double ds)) values.Add(ds); continue; }
                    try { values.Add(System.Convert.ToDouble(v, CultureInfo.InvariantCulture)); } catch (Exception) { }
                }
                object result = Aggregate(function, values, count);
                int at = below ? end + 1 : start;
                Row node;
                if (below && at < rows.Count && rows[at].isSubtotal && rows[at].level == level) node = rows[at];
                else if (!below && start - 1 >= fixedRows && rows[start - 1].isSubtotal && rows[start - 1].level == level) node = rows[start - 1];
                else
                {
                    node = new Row(this) { isNode = true, isSubtotal = true, level = level };
                    rows.InsertAt(at, node);
                    string groupText = groupFrom >= 0 ? GetDataDisplay(start, groupTo >= 0 ? groupTo : groupFrom) : "";
                    string text = caption == null ? "" : caption.Contains("{0}") ? caption.Replace("{0}", groupText) : caption;
                    if (labelCol >= 0 && labelCol < cols.Count) node.data[cols[labelCol]] = text;
                }
                if (totalOn >= 0 && totalOn < cols.Count)
                {
                    if (result == null) node.data.Remove(cols[totalOn]); else node.data[cols[totalOn]] = result;
                }
            }
            RowsChanged();
        }

        private int LastGroupRow(int start, int level)
        {
            int end = start;
            for (int r = start; r < rows.Count; r++)
            {
                if (rows[r].isNewRow || (rows[r].isNode && rows[r].level <= level)) break;
                end = r;
            }
            return end;
        }

        private static object Aggregate(AggregateEnum f, List<double> v, int count)
        {
            switch (f)
            {
                case AggregateEnum.Count: return (double)count;
                case AggregateEnum.Average: return v.Count == 0 ? (object)null : v.Average();
                case AggregateEnum.Max: return v.Count == 0 ? (object)null : v.Max();
                case AggregateEnum.Min: return v.Count == 0 ? (object)null : v.Min();
                case AggregateEnum.Std:
                case AggregateEnum.StdPop:
                case AggregateEnum.Var:
                case AggregateEnum.VarPop:
                    {
                        if (v.Count < 2) return 0d;
                        double m = v.Average(), ss = v.Sum(x => (x - m) * (x - m));
                        double var = ss / (f == AggregateEnum.Std || f == AggregateEnum.Var ? v.Count - 1 : v.Count);
                        return f == AggregateEnum.Var || f == AggregateEnum.VarPop ? var : Math.Sqrt(var);
                    }
                default: return v.Sum();
            }
        }
        #endregion

        #region sorting
        public void Sort(SortFlags order, int col) { Sort(order, col, col); }

        public void Sort(SortFlags order, int col1, int col2)
        {
            if (boundList != null) { SortBound(order, col1, col2); return; }
            Sort(order, GetCellRange(rows.Fixed, col1, rows.Count - 1, col2));
        }

        /// <summary>Sorts the rows of the range on its columns, left to right; equal rows keep their order.</summary>
        public void Sort(SortFlags order, CellRange range)
        {
            range.Normalize();
            if (boundList != null) { SortBound(order, range.LeftCol, range.RightCol); return; }
            int top = Math.Max(range.TopRow, rows.Fixed), bottom = Math.Min(range.BottomRow, rows.Count - 1);
            if (bottom >= 0 && rows[bottom].isNewRow) bottom--;
            if (bottom <= top) return;
            bool desc = (order & SortFlags.Descending) != 0;
            bool ignoreCase = (order & SortFlags.IgnoreCase) != 0;
            var colsToSort = Enumerable.Range(range.LeftCol, range.RightCol - range.LeftCol + 1).Select(c => cols[c]).ToList();
            // node rows (totals, outline) stay in place: the rows between them are sorted
            int segStart = top;
            for (int r = top; r <= bottom + 1; r++)
            {
                if (r <= bottom && !rows[r].isNode) continue;
                SortSegment(segStart, r - 1, colsToSort, order, desc, ignoreCase);
                segStart = r + 1;
            }
            sortCol = range.LeftCol; sortOrder = desc ? SortFlags.Descending : SortFlags.Ascending;
            RowsChanged();
        }

        private void SortSegment(int top, int bottom, List<Column> colsToSort, SortFlags order, bool desc, bool ignoreCase)
        {
            if (bottom <= top) return;
            bool displayed = (order & SortFlags.AsDisplayed) != 0;
            var keyed = rows.list.GetRange(top, bottom - top + 1)
                .Select((r, i) => (r, i, keys: colsToSort.Select(c => displayed ? (object)GetDataDisplay(top + i, cols.IndexOf(c)) : (r.data.TryGetValue(c, out var v) ? v : null)).ToArray()))
                .ToList();
            keyed.Sort((a, b) =>
            {
                for (int k = 0; k < colsToSort.Count; k++)
                {
                    int cmp = CompareValues(a.keys[k], b.keys[k], ignoreCase);
                    if (cmp != 0) return desc ? -cmp : cmp;
                }
                return a.i.CompareTo(b.i);
            });
            for (int i = 0; i < keyed.Count; i++) rows.list[top + i] = keyed[i].r;
        }

        private void SortBound(SortFlags order, int c1, int c2)
        {
            bool desc = (order & SortFlags.Descending) != 0;
            var names = Enumerable.Range(Math.Min(c1, c2), Math.Abs(c2 - c1) + 1).Where(c => cols[c].boundProp != null)
                                  .Select(c => "[" + cols[c].boundProp.Name + "]" + (desc ? " DESC" : " ASC")).ToList();
            if (names.Count == 0) return;
            if (boundList is DataView dv) dv.Sort = string.Join(", ", names);
            else if (boundList is IBindingList bl && bl.SupportsSorting)
                bl.ApplySort(cols[c1].boundProp, desc ? ListSortDirection.Descending : ListSortDirection.Ascending);
            sortCol = c1; sortOrder = desc ? SortFlags.Descending : SortFlags.Ascending;
            Bind(false);
        }

        internal static int CompareValues(object a, object b, bool ignoreCase)
        {
            if (a == null || a == DBNull.Value) return b == null || b == DBNull.Value ? 0 : -1;
            if (b == null || b == DBNull.Value) return 1;
            if (IsNumber(a) && IsNumber(b)) return System.Convert.ToDecimal(a).CompareTo(System.Convert.ToDecimal(b));
            if (a is string sa && b is string sb) return string.Compare(sa, sb, ignoreCase, CultureInfo.CurrentCulture);
            if (a.GetType() == b.GetType() && a is IComparable ca) return ca.CompareTo(b);
            return string.Compare(System.Convert.ToString(a, CultureInfo.CurrentCulture), System.Convert.ToString(b, CultureInfo.CurrentCulture), ignoreCase, CultureInfo.CurrentCulture);
        }

        private static bool IsNumber(object o) => o is int || o is long || o is short || o is byte || o is double || o is float || o is decimal || o is uint || o is ulong || o is ushort || o is sbyte;

        private void UserSort(int c)
        {
            SortFlags order = sortCol == c && sortOrder == SortFlags.Ascending ? SortFlags.Descending : SortFlags.Ascending;
            var e = new SortColEventArgs(c, order);
            BeforeSort?.Invoke(this, e);
            if (e.Cancel) return;
            if (!e.Handled) Sort(e.Order, c);
            sortCol = c; sortOrder = e.Order;
            AfterSort?.Invoke(this, new SortColEventArgs(c, e.Order));
            Changed();
        }
        #endregion

        #region sizing
        public void AutoSizeCols() { AutoSizeCols(0, 0, rows.Count - 1, cols.Count - 1, 0, AutoSizeFlags.None); }
        /// <summary>Removes the row at this index (the classic grid's RemoveItem).</summary>
        public void RemoveItem(int index) { rows.Remove(index); }

        /// <summary>Widens or narrows the columns to the text of their cells in the given rows.</summary>
        public void AutoSizeCols(int row1, int col1, int row2, int col2, int extraSpace, AutoSizeFlags flags)
        {
            if (cols.Count == 0) return;
            row1 = Math.Max(0, row1); row2 = Math.Min(rows.Count - 1, row2);
            col1 = Math.Max(0, col1); col2 = Math.Min(cols.Count - 1, col2);
            using (var g = CreateMeasureGraphics())
            {
                for (int c = col1; c <= col2; c++)
                {
                    if (!cols[c].Visible && (flags & AutoSizeFlags.IgnoreHidden) != 0) continue;
                    int w = 0;
                    for (int r = row1; r <= row2; r++)
                    {
                        var rw = rows[r];
                        if ((flags & AutoSizeFlags.IgnoreHidden) != 0 && !rw.IsVisible) continue;
                        if (!GetMergedRange(r, c).IsSingleCell) continue;
                        w = Math.Max(w, CellContentWidth(g, r, c));
                    }
                    w += 6 + extraSpace;
                    if (cols.MinSize > 0) w = Math.Max(w, cols.MinSize);
                    cols[c].width = Math.Max(w, 8);
                }
            }
            Changed();
        }

        private int CellContentWidth(Graphics g, int r, int c)
        {
            var st = GetCellStyleDisplay(r, c);
            int w = 0;
            string text = GetDataDisplay(r, c);
            if (IsBoolCell(r, c) || GetCellCheck(r, c) != CheckEnum.None) { w += 16; if (IsBoolCell(r, c)) text = ""; }
            Image img = CellImage(r, c, out bool showText);
            if (img != null) { w += img.Width + 2; if (!showText) text = ""; }
            if (c == tree.Column && rows[r].isNode) w += (Math.Max(0, rows[r].level) + 1) * tree.Indent;
            else if (c == tree.Column && r >= rows.Fixed && tree.Style != TreeStyleFlags.None) w += (Math.Max(0, NodeLevelOf(r) + 1) + 1) * tree.Indent; // indented under its node, as DrawCell draws it
            if (r < rows.Fixed && c == sortCol && ShowSortPosition != ShowSortPositionEnum.None) w += 12;
            if (text.Length > 0)
                w += text.Split('\n').Max(line => (int)Math.Ceiling(g.MeasureString(line, st.Font).Width)); // DrawCell draws it with no padding
            return w;
        }

        public void AutoSizeRows() { AutoSizeRows(0, 0, rows.Count - 1, cols.Count - 1, 0, AutoSizeFlags.None); }

        /// <summary>Makes the rows as high as the lines of their cells.</summary>
        public void AutoSizeRows(int row1, int col1, int row2, int col2, int extraSpace, AutoSizeFlags flags)
        {
            using (var g = CreateMeasureGraphics())
            {
                for (int r = Math.Max(0, row1); r <= Math.Min(rows.Count - 1, row2); r++)
                {
                    int h = 0;
                    for (int c = Math.Max(0, col1); c <= Math.Min(cols.Count - 1, col2); c++)
                    {
                        if (!cols[c].Visible && (flags & AutoSizeFlags.IgnoreHidden) != 0) continue;
                        var st = GetCellStyleDisplay(r, c);
                        string text = GetDataDisplay(r, c);
                        int lines = Math.Max(1, text.Split('\n').Length);
                        int ch = (int)Math.Ceiling(st.Font.GetHeight(g) * lines);
                        if (st.WordWrap && text.Length > 0)
                            ch = (int)Math.Ceiling(g.MeasureString(text, st.Font, Math.Max(10, cols[c].WidthDisplay - 4)).Height);
                        var img = CellImage(r, c, out _);
                        if (img != null) ch = Math.Max(ch, img.Height);
                        h = Math.Max(h, ch);
                    }
                    rows[r].height = Math.Max(rows.DefaultSize, h + 4 + extraSpace);
                }
            }
            Changed();
        }

        private Graphics CreateMeasureGraphics()
        {
            if (IsHandleCreated && !InvokeRequired) return CreateGraphics();
            return Graphics.FromImage(new Bitmap(1, 1));
        }
        #endregion

        #region selection
        public void Select(int r, int c) { Select(r, c, r, c, true); }
        public void Select(int r1, int c1, int r2, int c2) { Select(r1, c1, r2, c2, true); }

        /// <summary>Moves the cursor and selection, raising the change events.</summary>
        public void Select(int r1, int c1, int r2, int c2, bool show)
        {
            r1 = Clamp(r1, -1, rows.Count - 1); r2 = Clamp(r2, -1, rows.Count - 1);
            c1 = Clamp(c1, -1, cols.Count - 1); c2 = Clamp(c2, -1, cols.Count - 1);
            if (r1 == row && c1 == col && r2 == rowSel && c2 == colSel) { if (show) ShowCell(r1, c1); return; }
            var oldRange = Selection;
            var newRange = new CellRange(this, r1, c1, r2, c2);
            bool cursorMoves = r1 != row || c1 != col;
            if (editor != null && !FinishEditing(false)) return;
            if (cursorMoves)
            {
                var e = new RangeEventArgs(oldRange, newRange);
                BeforeRowColChange?.Invoke(this, e);
                if (e.Cancel) return;
            }
            var se = new RangeEventArgs(oldRange, newRange);
            BeforeSelChange?.Invoke(this, se);
            if (se.Cancel) return;
            if (cursorMoves) LeaveCell?.Invoke(this, EventArgs.Empty);
            row = r1; col = c1; rowSel = r2; colSel = c2;
            if (cursorMoves)
            {
                RowColChange?.Invoke(this, EventArgs.Empty);
                EnterCell?.Invoke(this, EventArgs.Empty);
            }
            SelChange?.Invoke(this, EventArgs.Empty);
            AfterSelChange?.Invoke(this, new RangeEventArgs(oldRange, Selection));
            if (show) ShowCell(r1, c1);
            Changed();
        }

        /// <summary>Scrolls so that the cell is in view.</summary>
        private void ShowCell(int r, int c)
        {
            if (!IsHandleCreated || InvokeRequired) return;
            UpdateScrollBars();
            if (r >= rows.Fixed + rows.Frozen && vbar.Visible)
            {
                var sr = ScrollRows();
                int idx = sr.IndexOf(r);
                if (idx >= 0)
                {
                    if (idx < vbar.Value) vbar.Value = idx;
                    else
                    {
                        int avail = ContentRect.Height - FixedHeight(), y = 0, first = idx;
                        for (int k = idx; k >= 0; k--) { y += rows[sr[k]].HeightDisplay; if (y > avail) break; first = k; }
                        if (first > vbar.Value) vbar.Value = Math.Min(first, Math.Max(0, vbar.Maximum - vbar.LargeChange + 1));
                    }
                }
            }
            if (c >= cols.Fixed + cols.Frozen && c < cols.Count && hbar.Visible)
            {
                int x = 0;
                foreach (int k in ScrollCols()) { if (k == c) break; x += cols[k].WidthDisplay; }
                int avail = ContentRect.Width - FixedWidth(), w = cols[c].WidthDisplay;
                if (x < hbar.Value) hbar.Value = x;
                else if (x + w > hbar.Value + avail) hbar.Value = Math.Min(Math.Max(0, x + w - avail), Math.Max(0, hbar.Maximum - hbar.LargeChange + 1));
            }
            Invalidate();
        }

        private static int Clamp(int v, int lo, int hi) => v < lo ? lo : v > hi ? hi : v;
        #endregion

        #region layout
        private Rectangle ContentRect
        {
            get
            {
                var r = ClientRectangle;
                int b = borderStyle == BorderStyleEnum.None ? 0 : 1;
                r.Inflate(-b, -b);
                if (vbar.Visible) r.Width -= vbar.Width;
                if (hbar.Visible) r.Height -= hbar.Height;
                return r;
            }
        }

        private List<int> ScrollRows()
        {
            var l = new List<int>();
            for (int i = rows.Fixed + rows.Frozen; i < rows.Count; i++) if (rows[i].IsVisible) l.Add(i);
            return l;
        }

        private List<int> ScrollCols()
        {
            var l = new List<int>();
            for (int i = cols.Fixed + cols.Frozen; i < cols.Count; i++) if (cols[i].Visible) l.Add(i);
            return l;
        }

        private int FixedHeight()
        {
            int h = 0;
            for (int i = 0; i < Math.Min(rows.Count, rows.Fixed + rows.Frozen); i++) if (rows[i].IsVisible) h += rows[i].HeightDisplay;
            return h;
        }

        private int FixedWidth()
        {
            int w = 0;
            for (int i = 0; i < Math.Min(cols.Count, cols.Fixed + cols.Frozen); i++) if (cols[i].Visible) w += cols[i].WidthDisplay;
            return w;
        }

        private void UpdateScrollBars()
        {
            var cr = ClientRectangle;
            int b = borderStyle == BorderStyleEnum.None ? 0 : 1;
            int totalH = FixedHeight(), totalW = FixedWidth();
            var sr = ScrollRows();
            foreach (int r in sr) totalH += rows[r].HeightDisplay;
            foreach (int c in ScrollCols()) totalW += cols[c].WidthDisplay;
            bool allowV = (scrollBars & ScrollBars.Vertical) != 0, allowH = (scrollBars & ScrollBars.Horizontal) != 0;
            int availH = cr.Height - 2 * b, availW = cr.Width - 2 * b;
            bool needV = allowV && totalH > availH;
            bool needH = allowH && totalW > availW - (needV ? vbar.Width : 0);
            if (!needV && needH && allowV && totalH > availH - hbar.Height) needV = true;
            vbar.SetBounds(cr.Right - b - vbar.Width, cr.Top + b, vbar.Width, availH - (needH ? hbar.Height : 0));
            hbar.SetBounds(cr.Left + b, cr.Bottom - b - hbar.Height, availW - (needV ? vbar.Width : 0), hbar.Height);
            vbar.Visible = needV; hbar.Visible = needH;
            if (needV)
            {
                int avail = availH - (needH ? hbar.Height : 0) - FixedHeight();
                int fit = 0, y = 0;
                for (int k = sr.Count - 1; k >= 0; k--) { y += rows[sr[k]].HeightDisplay; if (y > avail) break; fit++; }
                vbar.Minimum = 0;
                vbar.LargeChange = Math.Max(1, fit);
                vbar.SmallChange = 1;
                vbar.Maximum = Math.Max(0, sr.Count - 1);
                scrollTop = Clamp(scrollTop, 0, Math.Max(0, sr.Count - fit));
                vbar.Value = scrollTop;
            }
            else if (allowV || totalH <= availH) scrollTop = 0;
            if (needH)
            {
                int avail = availW - (needV ? vbar.Width : 0);
                hbar.Minimum = 0;
                hbar.LargeChange = Math.Max(1, avail - FixedWidth());
                hbar.SmallChange = 20;
                hbar.Maximum = Math.Max(0, totalW - FixedWidth() - 1);
                scrollX = Clamp(scrollX, 0, Math.Max(0, hbar.Maximum - hbar.LargeChange + 1));
                hbar.Value = scrollX;
            }
            else if (allowH) scrollX = 0;
        }

        /// <summary>X of a column relative to the content area (scroll applied).</summary>
        private int ColX(int c)
        {
            int x = 0;
            int frozenEnd = cols.Fixed + cols.Frozen;
            for (int i = 0; i < c && i < cols.Count; i++) if (cols[i].Visible) x += cols[i].WidthDisplay;
            if (c >= frozenEnd) x -= scrollX;
            return x;
        }

        /// <summary>Rectangles of the visible rows (client coordinates).</summary>
        private List<(int r, int y, int h)> VisibleRows()
        {
            var cr = ContentRect;
            var list = new List<(int, int, int)>();
            int y = cr.Top;
            for (int i = 0; i < Math.Min(rows.Count, rows.Fixed + rows.Frozen); i++)
                if (rows[i].IsVisible) { list.Add((i, y, rows[i].HeightDisplay)); y += rows[i].HeightDisplay; }
            foreach (int i in ScrollRows().Skip(scrollTop))
            {
                if (y >= cr.Bottom) break;
                list.Add((i, y, rows[i].HeightDisplay));
                y += rows[i].HeightDisplay;
            }
            return list;
        }

        private List<(int c, int x, int w)> VisibleCols()
        {
            var cr = ContentRect;
            var list = new List<(int, int, int)>();
            int fw = FixedWidth();
            int lastVisible = -1;
            for (int i = cols.Count - 1; i >= 0; i--) if (cols[i].Visible) { lastVisible = i; break; }
            for (int i = 0; i < cols.Count; i++)
            {
                if (!cols[i].Visible) continue;
                int x = cr.Left + ColX(i), w = cols[i].WidthDisplay;
                bool scrolling = i >= cols.Fixed + cols.Frozen;
                if (i == lastVisible && ExtendLastCol && x + w < cr.Right) w = cr.Right - x;
                if (scrolling && x + w <= cr.Left + fw) continue;
                if (x >= cr.Right) break;
                list.Add((i, x, w));
            }
            return list;
        }

        public Rectangle GetCellRect(int r, int c, bool show)
        {
            if (show) ShowCell(r, c);
            var vr = VisibleRows().FirstOrDefault(v => v.r == r);
            var vc = VisibleCols().FirstOrDefault(v => v.c == c);
            if (vr.h == 0 || vc.w == 0)
            {
                var cr = ContentRect;
                return new Rectangle(cr.Left + ColX(c), cr.Top, c >= 0 && c < cols.Count ? cols[c].WidthDisplay : 0, r >= 0 && r < rows.Count ? rows[r].HeightDisplay : 0);
            }
            return new Rectangle(vc.x, vr.y, vc.w, vr.h);
        }

        private (int r, int c) HitTest(Point p)
        {
            int r = -1, c = -1;
            foreach (var v in VisibleRows()) if (p.Y >= v.y && p.Y < v.y + v.h) { r = v.r; break; }
            // fixed and frozen columns lie over the scrolled ones
            foreach (var v in VisibleCols().OrderBy(v => v.c >= cols.Fixed + cols.Frozen ? 1 : 0))
                if (p.X >= v.x && p.X < v.x + v.w) { c = v.c; break; }
            return (r, c);
        }
        #endregion

        #region painting
        protected override void OnPaint(PaintEventArgs e)
        {
            var g = e.Graphics;
            if (!redraw)
            {
                // BeginUpdate: rows may be changing on another thread; the grid is drawn again at EndUpdate
                using (var b = new SolidBrush(BackColor)) g.FillRectangle(b, ClientRectangle);
                return;
            }
            try
            {
                UpdateScrollBars();
                var cr = ContentRect;
                using (var b = new SolidBrush(styles.EmptyArea.BackColor)) g.FillRectangle(b, ClientRectangle);
                var vrows = VisibleRows();
                var vcols = VisibleCols();
                int fw = cr.Left + FixedWidth(), fh = cr.Top + FixedHeight();
                // scrolled cells first, then frozen/fixed ones over them
                foreach (int pass in new[] { 0, 1 })
                {
                    foreach (var (r, y, h) in vrows)
                    {
                        bool fixedRow = r < rows.Fixed + rows.Frozen;
                        foreach (var (c, x, w) in vcols)
                        {
                            bool fixedCol = c < cols.Fixed + cols.Frozen;
                            if ((pass == 1) != (fixedRow || fixedCol)) continue;
                            var rect = new Rectangle(x, y, w, h);
                            var clip = cr;
                            if (!fixedCol) { clip.X = Math.Max(clip.X, fw); clip.Width = cr.Right - clip.X; }
                            if (!fixedRow) { clip.Y = Math.Max(clip.Y, fh); clip.Height = cr.Bottom - clip.Y; }
                            var m = GetMergedRange(r, c);
                            if (!m.IsSingleCell)
                            {
                                // a merged block is drawn once, from its first cell in view
                                bool first = !vcols.Any(v => v.c >= m.LeftCol && v.c < c) && !vrows.Any(v => v.r >= m.TopRow && v.r < r);
                                if (!first) continue;
                                rect = MergedRect(m, r, c, x, y);
                            }
                            g.SetClip(clip);
                            DrawCell(g, r, c, rect);
                            if (r == row && c == col && FocusRect != FocusRectEnum.None && ContainsFocus && editor == null)
                            {
                                var fr = Rectangle.FromLTRB(rect.Left, rect.Top, rect.Right - 1, rect.Bottom - 1);
                                if (FocusRect == FocusRectEnum.Light) ControlPaint.DrawFocusRectangle(g, fr);
                                else using (var pen = new Pen(Color.Black, FocusRect == FocusRectEnum.Heavy ? 2 : 1)) g.DrawRectangle(pen, fr.X + 1, fr.Y + 1, fr.Width - 2, fr.Height - 2);
                            }
                            g.ResetClip();
                        }
                    }
                }
                // Every border style other than None is drawn here as one solid ControlDark line.
                // The ComponentOne grid gives Fixed3D and Light3D a sunken edge and XpThemes a
                // themed one.
                if (borderStyle != BorderStyleEnum.None)
                    ControlPaint.DrawBorder(g, ClientRectangle, SystemColors.ControlDark, ButtonBorderStyle.Solid);
            }
            catch (InvalidOperationException) { /* rows changed by another thread while painting */ }
            catch (ArgumentOutOfRangeException) { }
            base.OnPaint(e);
        }

        private Rectangle MergedRect(CellRange m, int r, int c, int x, int y)
        {
            for (int k = m.LeftCol; k < c; k++) if (cols[k].Visible) x -= cols[k].WidthDisplay;
            for (int k = m.TopRow; k < r; k++) if (rows[k].IsVisible) y -= rows[k].HeightDisplay;
            int w = 0, h = 0;
            for (int k = m.LeftCol; k <= m.RightCol; k++) if (cols[k].Visible) w += cols[k].WidthDisplay;
            for (int k = m.TopRow; k <= m.BottomRow; k++) if (rows[k].IsVisible) h += rows[k].HeightDisplay;
            return new Rectangle(x, y, w, h);
        }

        /// <summary>
        /// The block a cell is drawn in: a range of MergedRanges, or, with AllowMerging set on the grid and on the
        /// row (column), the neighbours in that row (column) showing the same text; FixedOnly merges fixed cells only.
        /// </summary>
        private CellRange GetMergedRange(int r, int c)
        {
            var single = GetCellRange(r, c);
            if (AllowMerging == AllowMergingEnum.None) return single;
            if (merged.Find(r, c) is CellRange m) return m;
            if (AllowMerging == AllowMergingEnum.Custom) return single;
            string text = GetDataDisplay(r, c);
            if (text.Length == 0) return single;
            bool fixedOnly = AllowMerging == AllowMergingEnum.FixedOnly;
            if (rows[r].allowMerging == true && (!fixedOnly || r < rows.Fixed))
            {
                int l = c, rt = c;
                while (l - 1 >= 0 && GetDataDisplay(r, l - 1) == text) l--;
                while (rt + 1 < cols.Count && GetDataDisplay(r, rt + 1) == text) rt++;
                if (l != rt) return GetCellRange(r, l, r, rt);
            }
            if (cols[c].allowMerging == true && (!fixedOnly || c < cols.Fixed || r < rows.Fixed))
            {
                int t = r, b = r;
                bool fixedRow = r < rows.Fixed;
                while (t - 1 >= 0 && (t - 1 < rows.Fixed) == fixedRow && GetDataDisplay(t - 1, c) == text) t--;
                while (b + 1 < rows.Count && (b + 1 < rows.Fixed) == fixedRow && GetDataDisplay(b + 1, c) == text) b++;
                if (t != b) return GetCellRange(t, c, b, c);
            }
            return single;
        }

        private bool IsSelected(int r, int c)
        {
            if (r < rows.Fixed || c < cols.Fixed || row < 0) return false;
            if (HighLight == HighLightEnum.Never || (HighLight == HighLightEnum.WithFocus && !ContainsFocus)) return false;
            int top = Math.Min(row, rowSel), bottom = Math.Max(row, rowSel);
            switch (SelectionMode)
            {
                case SelectionModeEnum.Row:
                case SelectionModeEnum.RowRange:
                // In this stub, ListBox selects one block of rows, from Row to RowSel, just as
                // RowRange does. The ComponentOne grid lets Ctrl+click add or remove single rows
                // in ListBox mode, so that rows which are not adjacent can be selected together.
                case SelectionModeEnum.ListBox:
                    return r >= top && r <= bottom;
                case SelectionModeEnum.Column:
                case SelectionModeEnum.ColumnRange:
                    return c >= Math.Min(col, colSel) && c <= Math.Max(col, colSel);
                case SelectionModeEnum.Cell:
                    return r == row && c == col;
                default:
                    return r >= top && r <= bottom && c >= Math.Min(col, colSel) && c <= Math.Max(col, colSel);
            }
        }

        private Image CellImage(int r, int c, out bool showText)
        {
            showText = true;
            var img = GetCellImage(r, c);
            if (img != null) return img;
            var map = cols[c].ImageMap;
            if (map != null && r >= rows.Fixed)
            {
                object v = GetData(r, c);
                if (v != null && map.Contains(v)) { showText = cols[c].ImageAndText; return map[v] as Image; }
            }
            return null;
        }

        private void DrawCell(Graphics g, int r, int c, Rectangle rect)
        {
            var st = GetCellStyleDisplay(r, c);
            Color back = st.BackColor, fore = st.ForeColor;
            bool isCursor = r == row && c == col && ContainsFocus;
            if (IsSelected(r, c))
            {
                var hs = isCursor && SelectionMode != SelectionModeEnum.Row && SelectionMode != SelectionModeEnum.ListBox ? styles.Focus : styles.Highlight;
                back = hs.BackColor; fore = hs.ForeColor;
            }
            using (var b = new SolidBrush(back)) g.FillRectangle(b, rect);
            using (var p = new Pen(r < rows.Fixed || c < cols.Fixed ? SystemColors.ControlDark : SystemColors.ControlLight))
            {
                g.DrawLine(p, rect.Right - 1, rect.Top, rect.Right - 1, rect.Bottom - 1);
                g.DrawLine(p, rect.Left, rect.Bottom - 1, rect.Right - 1, rect.Bottom - 1);
            }
            var inner = Rectangle.FromLTRB(rect.Left + 2, rect.Top + 1, rect.Right - 3, rect.Bottom - 1);

            // outline
            if (c == tree.Column && r >= rows.Fixed && tree.Style != TreeStyleFlags.None)
            {
                var rw = rows[r];
                int indent = (Math.Max(0, rw.isNode ? rw.level : NodeLevelOf(r) + 1)) * tree.Indent;
                if (rw.isNode && (tree.Style & TreeStyleFlags.Symbols) != 0)
                {
                    var box = new Rectangle(inner.Left + indent, inner.Top + (inner.Height - 9) / 2, 9, 9);
                    Image sym = rw.collapsed ? tree.NodeImageCollapsed : tree.NodeImageExpanded;
                    if (sym != null) g.DrawImage(sym, box.Left, inner.Top + (inner.Height - sym.Height) / 2);
                    else
                    {
                        g.FillRectangle(Brushes.White, box);
                        g.DrawRectangle(Pens.Gray, box);
                        g.DrawLine(Pens.Black, box.Left + 2, box.Top + 4, box.Right - 2, box.Top + 4);
                        if (rw.collapsed) g.DrawLine(Pens.Black, box.Left + 4, box.Top + 2, box.Left + 4, box.Bottom - 2);
                    }
                }
                inner.X += indent + ((tree.Style & TreeStyleFlags.Symbols) != 0 ? 12 : 0);
                inner.Width -= indent + 12;
            }

            // check box
            CheckEnum check = GetCellCheck(r, c);
            bool boolCell = IsBoolCell(r, c);
            if (check != CheckEnum.None || boolCell)
            {
                var box = new Rectangle(boolCell ? inner.Left + (inner.Width - 13) / 2 : inner.Left, inner.Top + (inner.Height - 13) / 2, 13, 13);
                ButtonState bs = check == CheckEnum.Checked || check == CheckEnum.TSChecked ? ButtonState.Checked : check == CheckEnum.TSGrayed ? ButtonState.Inactive : ButtonState.Normal;
                ControlPaint.DrawCheckBox(g, box, bs | ButtonState.Flat);
                if (boolCell) return;
                inner.X += 16; inner.Width -= 16;
            }

            // image
            Image img = CellImage(r, c, out bool showText);
            if (img != null)
            {
                var ia = st.ImageAlign;
                int ix = ia == ImageAlignEnum.CenterCenter || ia == ImageAlignEnum.CenterTop || ia == ImageAlignEnum.CenterBottom || !showText ? inner.Left + (inner.Width - img.Width) / 2
                       : ia == ImageAlignEnum.RightCenter || ia == ImageAlignEnum.RightTop || ia == ImageAlignEnum.RightBottom ? inner.Right - img.Width : inner.Left;
                if (ia == ImageAlignEnum.Stretch || ia == ImageAlignEnum.Scale) g.DrawImage(img, inner);
                else if (ia != ImageAlignEnum.Hide) g.DrawImage(img, ix, inner.Top + (inner.Height - img.Height) / 2, img.Width, img.Height);
                if (!showText) return;
                if (ix == inner.Left) { inner.X += img.Width + 2; inner.Width -= img.Width + 2; }
            }

            string text = GetDataDisplay(r, c);
            if (text.Length == 0) return;
            var align = r < rows.Fixed ? (st.TextAlign == TextAlignEnum.GeneralCenter && cols[c].TextAlignFixed != TextAlignEnum.LeftCenter ? cols[c].TextAlignFixed : st.TextAlign) : st.TextAlign;
            var flags = TextFormatFlags.NoPrefix | TextFormatFlags.NoPadding | TextFormatFlags.EndEllipsis | (st.WordWrap ? TextFormatFlags.WordBreak : TextFormatFlags.SingleLine);
            flags |= HorizontalFlags(align, r >= rows.Fixed ? GetData(r, c) : null) | VerticalFlags(align);
            if (r < rows.Fixed && c == sortCol && ShowSortPosition != ShowSortPositionEnum.None && r == rows.Fixed - 1)
            {
                var tri = new Rectangle(inner.Right - 9, inner.Top + inner.Height / 2 - 3, 7, 6);
                Point[] pts = sortOrder == SortFlags.Descending
                    ? new[] { new Point(tri.Left, tri.Top), new Point(tri.Right, tri.Top), new Point(tri.Left + 3, tri.Bottom) }
                    : new[] { new Point(tri.Left, tri.Bottom), new Point(tri.Right, tri.Bottom), new Point(tri.Left + 3, tri.Top) };
                g.FillPolygon(Brushes.DimGray, pts);
                inner.Width -= 11;
            }
            TextRenderer.DrawText(g, text, st.Font, inner, fore, flags);
        }

        private int NodeLevelOf(int r)
        {
            for (int k = r - 1; k >= rows.Fixed; k--) if (rows[k].isNode && !rows[k].isSubtotal) return rows[k].level;
            return -1;
        }

        private static TextFormatFlags HorizontalFlags(TextAlignEnum a, object value)
        {
            switch (a)
            {
                case TextAlignEnum.CenterTop: case TextAlignEnum.CenterCenter: case TextAlignEnum.CenterBottom: return TextFormatFlags.HorizontalCenter;
                case TextAlignEnum.RightTop: case TextAlignEnum.RightCenter: case TextAlignEnum.RightBottom: return TextFormatFlags.Right;
                case TextAlignEnum.LeftTop: case TextAlignEnum.LeftCenter: case TextAlignEnum.LeftBottom: return TextFormatFlags.Left;
                default: return IsNumber(value) || value is DateTime ? TextFormatFlags.Right : TextFormatFlags.Left;
            }
        }

        private static TextFormatFlags VerticalFlags(TextAlignEnum a)
        {
            switch (a)
            {
                case TextAlignEnum.LeftTop: case TextAlignEnum.CenterTop: case TextAlignEnum.RightTop: case TextAlignEnum.GeneralTop: return TextFormatFlags.Top;
                case TextAlignEnum.LeftBottom: case TextAlignEnum.CenterBottom: case TextAlignEnum.RightBottom: case TextAlignEnum.GeneralBottom: return TextFormatFlags.Bottom;
                default: return TextFormatFlags.VerticalCenter;
            }
        }

        protected override void OnResize(EventArgs e) { base.OnResize(e); if (redraw) { UpdateScrollBars(); Invalidate(); } }
        protected override void OnHandleCreated(EventArgs e) { base.OnHandleCreated(e); UpdateScrollBars(); }
        protected override void OnGotFocus(EventArgs e) { base.OnGotFocus(e); Invalidate(); }
        protected override void OnLostFocus(EventArgs e) { base.OnLostFocus(e); Invalidate(); }
        #endregion

        #region editing
        private bool CanEdit(int r, int c)
        {
            if (r < rows.Fixed || c < cols.Fixed || r >= rows.Count || c >= cols.Count) return false;
            if (!AllowEditing || !cols[c].AllowEditing || !rows[r].AllowEditing) return false;
            if (rows[r].dataItem != null && boundList is IBindingList bl && !bl.AllowEdit) return false;
            return true;
        }

        /// <summary>Opens the editor on a cell (a check box cell is toggled instead); false when refused.</summary>
        public bool StartEditing(int r, int c) => StartEditing(r, c, '\0');

        private bool StartEditing(int r, int c, char first)
        {
            if (editor != null) FinishEditing(false);
            if (!CanEdit(r, c)) return false;
            if (r != row || c != col) Select(r, c);
            if (r != row || c != col) return false;
            if (IsBoolCell(r, c) || GetCellCheck(r, c) != CheckEnum.None) { ToggleCheck(r, c); return true; }
            var se = new RowColEventArgs(r, c);
            StartEdit?.Invoke(this, se);
            if (se.Cancel) return false;
            ShowCell(r, c);
            var rect = GetCellRect(r, c, false);
            var st = GetCellStyleDisplay(r, c);
            object v = GetData(r, c);
            // In this stub, every cell is edited in a plain TextBox whatever the column's type or
            // settings. The ComponentOne grid opens a drop-down list for columns with a ComboList
            // or DataMap and a date picker for DateTime columns.
            editor = new TextBox
            {
                BorderStyle = System.Windows.Forms.BorderStyle.None, Font = st.Font, BackColor = st.BackColor, ForeColor = st.ForeColor,
                Text = first != '\0' ? first.ToString() : v is IFormattable && !(v is DateTime) ? System.Convert.ToString(v, CultureInfo.CurrentCulture) : GetDataDisplay(r, c)
            };
            editRow = r; editCol = c;
            editStartText = first != '\0' ? null : editor.Text;
            editor.Bounds = Rectangle.FromLTRB(rect.Left + 1, rect.Top + 1, rect.Right - 1, rect.Bottom - 1);
            editor.KeyDown += Editor_KeyDown;
            editor.KeyPress += Editor_KeyPress;
            editor.Leave += (s, e) => { if (editor == s) FinishEditing(false); };
            Controls.Add(editor);
            editor.Focus();
            if (editor is TextBox t) { if (first != '\0') t.SelectionStart = t.Text.Length; else t.SelectAll(); }
            return true;
        }

        private void Editor_KeyPress(object sender, KeyPressEventArgs e)
        {
            var ke = new KeyPressEditEventArgs(editRow, editCol, e.KeyChar);
            KeyPressEdit?.Invoke(this, ke);
            if (ke.Handled) e.Handled = true;
            else if (e.KeyChar == '\r' || e.KeyChar == '\x1b') e.Handled = true;
        }

        private void Editor_KeyDown(object sender, KeyEventArgs e)
        {
            switch (e.KeyCode)
            {
                case Keys.Escape: FinishEditing(true); Focus(); e.Handled = true; break;
                case Keys.Enter:
                    if (FinishEditing(false)) { Focus(); MoveAfterEnter(); }
                    e.Handled = true; e.SuppressKeyPress = true; break;
                case Keys.Tab:
                    if (FinishEditing(false)) { Focus(); if (KeyActionTab != KeyActionEnum.None) MoveAcross(e.Shift ? -1 : 1); }
                    e.Handled = true; break;
                case Keys.Up:
                case Keys.Down:
                    if (FinishEditing(false)) { Focus(); MoveRow(e.KeyCode == Keys.Up ? -1 : 1); }
                    e.Handled = true; break;
            }
        }

        /// <summary>Closes the editor; unless cancel, the text is validated and stored. False when validation refuses it.</summary>
        public bool FinishEditing(bool cancel)
        {
            if (editor == null) return true;
            Control ed = editor;
            int r = editRow, c = editCol;
            if (!cancel)
            {
                var ve = new ValidateEditEventArgs(r, c, CheckEnum.None);
                ValidateEdit?.Invoke(this, ve);
                if (ve.Cancel) { ed.Focus(); return false; }
                string text = ed.Text;
                if (r < rows.Count && rows[r].isNewRow)
                {
                    if (text.Length == 0) { cancel = true; goto close; }
                    rows[r].isNewRow = false;
                    templateRow = null;
                    RowsChanged();
                    RaiseAfterAddRow(r);
                }
                if (text == editStartText && !(r < rows.Count && rows[r].isNewRow)) { }   // unchanged: the value keeps its type
                else if (!SetData(r, c, text.Length == 0 ? null : text, true) && r < rows.Count)
                {
                    System.Media.SystemSounds.Beep.Play();
                    ed.Focus();
                    return false;
                }
            }
            close:
            editor = null;
            editRow = editCol = -1;
            Controls.Remove(ed);
            ed.Dispose();
            if (!cancel) AfterEdit?.Invoke(this, new RowColEventArgs(r, c));
            LeaveEdit?.Invoke(this, new RowColEventArgs(r, c));
            Invalidate();
            return true;
        }

        public void FinishEditing() { FinishEditing(false); }

        private void ToggleCheck(int r, int c)
        {
            CheckEnum cur = GetCellCheck(r, c);
            CheckEnum next = cur == CheckEnum.Checked ? CheckEnum.Unchecked : cur == CheckEnum.TSChecked ? CheckEnum.TSUnchecked
                           : cur == CheckEnum.TSUnchecked || cur == CheckEnum.TSGrayed ? CheckEnum.TSChecked : CheckEnum.Checked;
            var se = new RowColEventArgs(r, c);
            StartEdit?.Invoke(this, se);
            if (se.Cancel) return;
            var ve = new ValidateEditEventArgs(r, c, next);
            ValidateEdit?.Invoke(this, ve);
            if (ve.Cancel) return;
            SetCellCheck(r, c, next);
            AfterEdit?.Invoke(this, new RowColEventArgs(r, c));
        }
        #endregion

        #region keyboard and mouse
        protected override bool IsInputKey(Keys keyData)
        {
            switch (keyData & Keys.KeyCode)
            {
                case Keys.Up: case Keys.Down: case Keys.Left: case Keys.Right:
                case Keys.PageUp: case Keys.PageDown: case Keys.Home: case Keys.End:
                    return true;
                case Keys.Enter: return true;   // the program handles Enter in KeyDown even with KeyActionEnter None
                case Keys.Tab: return KeyActionTab != KeyActionEnum.None;
            }
            return base.IsInputKey(keyData);
        }

        private int NextVisibleRow(int from, int step)
        {
            for (int r = from + step; r >= rows.Fixed && r < rows.Count; r += step) if (rows[r].IsVisible) return r;
            return from;
        }

        private int NextVisibleCol(int from, int step)
        {
            for (int c = from + step; c >= cols.Fixed && c < cols.Count; c += step) if (cols[c].Visible) return c;
            return from;
        }

        private void MoveRow(int step)
        {
            if (rows.Count <= rows.Fixed) return;
            int r = row < rows.Fixed ? NextVisibleRow(rows.Fixed - 1, 1) : NextVisibleRow(row, step);
            int c = col < cols.Fixed ? NextVisibleCol(cols.Fixed - 1, 1) : col;
            Select(r, c);
        }

        private void MoveAcross(int step)
        {
            int c = NextVisibleCol(col, step);
            if (c == col)
            {
                int r = NextVisibleRow(row, step);
                if (r != row) { c = step > 0 ? NextVisibleCol(cols.Fixed - 1, 1) : NextVisibleCol(cols.Count, -1); Select(r, c); }
                return;
            }
            Select(row, c);
        }

        private void MoveAfterEnter()
        {
            switch (KeyActionEnter)
            {
                // MoveDownOut is handled here exactly like MoveDown, and MoveAcrossOut exactly
                // like MoveAcross. At the last row or cell, NextVisibleRow and NextVisibleCol
                // return their start, so the cursor simply stays put. With the Out settings, the
                // ComponentOne grid instead moves focus on to the next control at that point.
                case KeyActionEnum.MoveDown: case KeyActionEnum.MoveDownOut: MoveRow(1); break;
                case KeyActionEnum.MoveAcross: case KeyActionEnum.MoveAcrossOut: MoveAcross(1); break;
            }
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            if (e.Handled) return;
            bool extend = e.Shift && (SelectionMode == SelectionModeEnum.ListBox || SelectionMode == SelectionModeEnum.RowRange || SelectionMode == SelectionModeEnum.CellRange || SelectionMode == SelectionModeEnum.Default);
            switch (e.KeyCode)
            {
                case Keys.Up: case Keys.Down:
                    {
                        int step = e.KeyCode == Keys.Up ? -1 : 1;
                        if (extend) Select(row, col, NextVisibleRow(rowSel, step), colSel, true);
                        else MoveRow(step);
                        e.Handled = true; break;
                    }
                case Keys.Left: Select(row, NextVisibleCol(col, -1)); e.Handled = true; break;
                case Keys.Right: Select(row, NextVisibleCol(col, 1)); e.Handled = true; break;
                case Keys.PageDown: case Keys.PageUp:
                    {
                        int n = Math.Max(1, vbar.LargeChange), r = row;
                        for (int k = 0; k < n; k++) r = NextVisibleRow(r, e.KeyCode == Keys.PageUp ? -1 : 1);
                        Select(r, col); e.Handled = true; break;
                    }
                case Keys.Home: if (e.Control) Select(NextVisibleRow(rows.Fixed - 1, 1), col); else Select(row, NextVisibleCol(cols.Fixed - 1, 1)); e.Handled = true; break;
                case Keys.End: if (e.Control) Select(NextVisibleRow(rows.Count, -1), col); else Select(row, NextVisibleCol(cols.Count, -1)); e.Handled = true; break;
                case Keys.Enter: MoveAfterEnter(); e.Handled = true; break;
                case Keys.Tab: if (KeyActionTab != KeyActionEnum.None) { MoveAcross(e.Shift ? -1 : 1); e.Handled = true; } break;
                case Keys.F2: StartEditing(row, col); e.Handled = true; break;
                case Keys.Delete:
                    if (AllowDelete && boundList is IBindingList bl && bl.AllowRemove && row >= rows.Fixed)
                    {
                        int top = Math.Min(row, rowSel), bottom = Math.Max(row, rowSel);
                        var items = Enumerable.Range(top, bottom - top + 1).Select(r => rows[r].dataItem).Where(i => i != null).ToList();
                        foreach (var item in items)
                        {
                            if (item is DataRowView drv) drv.Delete(); else bl.Remove(item);
                        }
                        e.Handled = true;
                    }
                    else if (AllowDelete && boundList == null && row >= rows.Fixed)
                    {
                        int top = Math.Min(row, rowSel), bottom = Math.Max(row, rowSel);
                        for (int r = bottom; r >= top; r--)
                            if (r < rows.Count && !rows[r].isNewRow) rows.Remove(r);
                        row = rowSel = Math.Min(top, rows.Count - 1);
                        Changed();
                        e.Handled = true;
                    }
                    break;
                case Keys.Space: if (row >= 0 && col >= 0 && (IsBoolCell(row, col) || GetCellCheck(row, col) != CheckEnum.None)) { StartEditing(row, col); e.Handled = true; } break;
                case Keys.C: case Keys.Insert:
                    if (e.Control && AutoClipboard) { CopySelection(); e.Handled = true; }
                    break;
            }
        }

        protected override void OnKeyPress(KeyPressEventArgs e)
        {
            base.OnKeyPress(e);
            if (e.Handled || editor != null || char.IsControl(e.KeyChar) || e.KeyChar == ' ') return;
            if (row >= 0 && col >= 0 && CanEdit(row, col) && !IsBoolCell(row, col))
            {
                var ke = new KeyPressEditEventArgs(row, col, e.KeyChar);
                KeyPressEdit?.Invoke(this, ke);
                if (ke.Handled) { e.Handled = true; return; }
                StartEditing(row, col, e.KeyChar);
                e.Handled = true;
            }
        }

        private void CopySelection()
        {
            var s = Selection;
            s.Normalize();
            var sb = new StringBuilder();
            for (int r = s.TopRow; r <= s.BottomRow; r++)
            {
                if (r < 0 || !rows[r].IsVisible) continue;
                var cells = new List<string>();
                for (int c = s.LeftCol; c <= s.RightCol; c++) if (c >= 0 && cols[c].Visible) cells.Add(GetDataDisplay(r, c));
                sb.Append(string.Join("\t", cells)).Append("\r\n");
            }
            try { Clipboard.SetText(sb.ToString()); } catch (Exception) { }
        }

        private int ColBorderAt(Point p)
        {
            if (AllowResizing == AllowResizingEnum.None || AllowResizing == AllowResizingEnum.Rows || AllowResizing == AllowResizingEnum.RowsUniform) return -1;
            var (r, _) = HitTest(p);
            if (r < 0 || r >= rows.Fixed) return -1;
            foreach (var (c, x, w) in VisibleCols()) if (Math.Abs(p.X - (x + w)) <= 3 && cols[c].AllowResizing) return c;
            return -1;
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            if (!Focused && editor == null) Focus();
            if (e.Button != MouseButtons.Left) return;
            int border = ColBorderAt(e.Location);
            if (border >= 0) { resizeCol = border; resizeStartX = e.X; resizeStartW = cols[border].WidthDisplay; Capture = true; return; }
            var (r, c) = HitTest(e.Location);
            if (r < 0 || c < 0) return;
            if (editor != null && !FinishEditing(false)) return;
            if (r < rows.Fixed)
            {
                if (c >= cols.Fixed && AllowSorting != AllowSortingEnum.None && cols[c].AllowSorting && r == rows.Fixed - 1) UserSort(c);
                return;
            }
            if (c == tree.Column && rows[r].isNode && (tree.Style & TreeStyleFlags.Symbols) != 0)
            {
                var rect = GetCellRect(r, c, false);
                int indent = Math.Max(0, rows[r].level) * tree.Indent + 2;
                if (e.X >= rect.Left + indent - 2 && e.X <= rect.Left + indent + 12) { rows[r].Node.Collapsed = !rows[r].collapsed; return; }
            }
            if (c < cols.Fixed) c = col >= cols.Fixed ? col : NextVisibleCol(cols.Fixed - 1, 1);
            bool extend = (ModifierKeys & Keys.Shift) != 0 && SelectionMode != SelectionModeEnum.Cell && SelectionMode != SelectionModeEnum.Row;
            if (extend) Select(row, col, r, c, false); else Select(r, c, r, c, false);
            if (row == r && col == c && (IsBoolCell(r, c) || GetCellCheck(r, c) != CheckEnum.None) && CanEdit(r, c))
            {
                var rect = GetCellRect(r, c, false);
                bool onBox = IsBoolCell(r, c) || e.X < rect.Left + 20;
                if (onBox) StartEditing(r, c);
            }
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            if (resizeCol >= 0)
            {
                cols[resizeCol].Width = Math.Max(4, resizeStartW + e.X - resizeStartX);
                return;
            }
            Cursor = ColBorderAt(e.Location) >= 0 ? Cursors.VSplit : Cursors.Default;
            // Moving the mouse with the left button held only tracks the cell under the pointer in
            // this stub and never changes the selection. The selection is extended only by a
            // Shift-click in OnMouseDown. The ComponentOne grid extends the selection as the user
            // drags across cells.
            var (r, c) = HitTest(e.Location);
            if (r != mouseRow || c != mouseCol)
            {
                if (mouseRow >= 0 && mouseCol >= 0) MouseLeaveCell?.Invoke(this, new RowColEventArgs(mouseRow, mouseCol));
                mouseRow = r; mouseCol = c;
                if (r >= 0 && c >= 0) MouseEnterCell?.Invoke(this, new RowColEventArgs(r, c));
            }
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            if (resizeCol >= 0) { resizeCol = -1; Capture = false; }
        }

        protected override void OnMouseLeave(EventArgs e)
        {
            base.OnMouseLeave(e);
            if (mouseRow >= 0 && mouseCol >= 0) MouseLeaveCell?.Invoke(this, new RowColEventArgs(mouseRow, mouseCol));
            mouseRow = mouseCol = -1;
        }

        protected override void OnMouseWheel(MouseEventArgs e)
        {
            base.OnMouseWheel(e);
            if (!vbar.Visible) return;
            int v = vbar.Value - Math.Sign(e.Delta) * 3;
            vbar.Value = Clamp(v, 0, Math.Max(0, vbar.Maximum - vbar.LargeChange + 1));
        }

        protected override void OnDoubleClick(EventArgs e)
        {
            var p = PointToClient(MousePosition);
            var (r, c) = HitTest(p);
            mouseRow = r; mouseCol = c;
            base.OnDoubleClick(e);
            if (ColBorderAt(p) is int b && b >= 0 && r < rows.Fixed) { AutoSizeCols(0, b, rows.Count - 1, b, 0, AutoSizeFlags.None); return; }
            if (editor == null && r >= rows.Fixed && c >= cols.Fixed && r == row && c == col && !IsBoolCell(r, c) && GetCellCheck(r, c) == CheckEnum.None && CanEdit(r, c))
                StartEditing(r, c);
        }
        #endregion
    }
}
