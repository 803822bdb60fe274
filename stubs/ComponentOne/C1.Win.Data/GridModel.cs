// Stand-in for the ComponentOne grid component C1.Win.C1FlexGrid (enums, event arguments, rows, columns,
// styles, ranges, tree nodes), written from the program's calls. The control itself is in C1FlexGrid.cs.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Text;

namespace C1.Win.C1FlexGrid
{
    #region enums
    public enum AllowSortingEnum { None, Free, SingleColumn, MultiColumn, IgnoreCase }
    public enum AllowDraggingEnum { None, Columns, Rows, Both }
    public enum AllowResizingEnum { None, Columns, Rows, Both, ColumnsUniform, RowsUniform, BothUniform }
    public enum AllowMergingEnum { None, Free, RestrictRows, RestrictCols, RestrictAll, FixedOnly, Spill, Nodes, Custom }
    public enum SelectionModeEnum { Default, Cell, CellRange, Row, RowRange, Column, ColumnRange, ListBox, MultiRange }
    public enum FocusRectEnum { None, Light, Heavy, Solid, Raised, Inset }
    public enum HighLightEnum { Never, Always, WithFocus }
    public enum ShowSortPositionEnum { None, Above, Below }
    public enum KeyActionEnum { None, MoveDown, MoveAcross, MoveAcrossOut, MoveDownOut }
    public enum SubtotalPositionEnum { AboveData, BelowData }
    public enum AggregateEnum { None, Clear, Sum, Percent, Count, Average, Max, Min, Std, Var, StdPop, VarPop }
    public enum CheckEnum { None, Checked, Unchecked, TSChecked, TSUnchecked, TSGrayed }
    public enum NodeTypeEnum { Root, Parent, FirstChild, LastChild, FirstSibling, LastSibling, NextSibling, PreviousSibling }
    public enum VisualStyle { Custom, System, Office2007Blue, Office2007Silver, Office2007Black, Office2010Blue, Office2010Silver, Office2010Black }
    public enum TextAlignEnum { LeftTop, LeftCenter, LeftBottom, CenterTop, CenterCenter, CenterBottom, RightTop, RightCenter, RightBottom, GeneralTop, GeneralCenter, GeneralBottom }
    public enum ImageAlignEnum { LeftTop, LeftCenter, LeftBottom, CenterTop, CenterCenter, CenterBottom, RightTop, RightCenter, RightBottom, Scale, Stretch, Tile, Hide, TileStretch }
    [Flags] public enum SortFlags { None = 0, Ascending = 1, Descending = 2, AsDisplayed = 4, IgnoreCase = 8, UseColSort = 16 }
    [Flags] public enum TreeStyleFlags { None = 0, Lines = 1, Symbols = 2, ButtonBar = 4, Leaf = 8, Simple = 3, Complete = 7, SimpleLeaf = 11, CompleteLeaf = 15 }
    [Flags] public enum AutoSizeFlags { None = 0, IgnoreHidden = 1, SameSize = 2 }
    [Flags] public enum ClearFlags { Content = 1, Style = 2, UserData = 4, All = 7 }
    #endregion

    #region event arguments
    public class RowColEventArgs : EventArgs
    {
        public RowColEventArgs(int row, int col) { Row = row; Col = col; }
        public int Row { get; }
        public int Col { get; }
        public bool Cancel { get; set; }
    }
    public delegate void RowColEventHandler(object sender, RowColEventArgs e);

    public class ValidateEditEventArgs : RowColEventArgs
    {
        public ValidateEditEventArgs(int row, int col, CheckEnum checkbox) : base(row, col) { Checkbox = checkbox; }
        public CheckEnum Checkbox { get; }
    }
    public delegate void ValidateEditEventHandler(object sender, ValidateEditEventArgs e);

    public class RangeEventArgs : EventArgs
    {
        public RangeEventArgs(CellRange oldRange, CellRange newRange) { OldRange = oldRange; NewRange = newRange; }
        public CellRange OldRange { get; }
        public CellRange NewRange { get; }
        public bool Cancel { get; set; }
    }
    public delegate void RangeEventHandler(object sender, RangeEventArgs e);

    public class SortColEventArgs : EventArgs
    {
        public SortColEventArgs(int col, SortFlags order) { Col = col; Order = order; }
        public int Col { get; }
        public SortFlags Order { get; set; }
        public bool Cancel { get; set; }
        public bool Handled { get; set; }
    }
    public delegate void SortColEventHandler(object sender, SortColEventArgs e);

    public class KeyPressEditEventArgs : System.Windows.Forms.KeyPressEventArgs
    {
        public KeyPressEditEventArgs(int row, int col, char keyChar) : base(keyChar) { Row = row; Col = col; }
        public int Row { get; }
        public int Col { get; }
    }
    public delegate void KeyPressEditEventHandler(object sender, KeyPressEditEventArgs e);
    #endregion

    #region styles
    /// <summary>A named set of display settings; unset settings come from the style it falls back on.</summary>
    public class CellStyle
    {
        internal readonly C1FlexGrid grid;
        internal CellStyle parent;
        private Color? backColor, foreColor;
        private Font font;
        private TextAlignEnum? textAlign;
        private ImageAlignEnum? imageAlign;
        private string format, editMask;
        private bool? wordWrap;
        private Type dataType;

        internal CellStyle(C1FlexGrid grid, string name, CellStyle parent) { this.grid = grid; Name = name; this.parent = parent; }

        public string Name { get; }
        public Color BackColor { get => backColor ?? parent?.BackColor ?? SystemColors.Window; set { backColor = value; grid?.Changed(); } }
        public Color ForeColor { get => foreColor ?? parent?.ForeColor ?? SystemColors.WindowText; set { foreColor = value; grid?.Changed(); } }
        public Font Font { get => font ?? parent?.Font ?? grid?.Font ?? SystemFonts.DefaultFont; set { font = value; grid?.Changed(); } }
        public TextAlignEnum TextAlign { get => textAlign ?? parent?.TextAlign ?? TextAlignEnum.GeneralCenter; set { textAlign = value; grid?.Changed(); } }
        public ImageAlignEnum ImageAlign { get => imageAlign ?? parent?.ImageAlign ?? ImageAlignEnum.LeftCenter; set { imageAlign = value; grid?.Changed(); } }
        public string Format { get => format ?? parent?.Format ?? ""; set { format = value; grid?.Changed(); } }
        public string EditMask { get => editMask ?? parent?.EditMask ?? ""; set => editMask = value; }
        public bool WordWrap { get => wordWrap ?? parent?.WordWrap ?? false; set { wordWrap = value; grid?.Changed(); } }
        public Type DataType { get => dataType ?? parent?.DataType; set => dataType = value; }

        /// <summary>This style laid over another: what is set here wins.</summary>
        internal CellStyle Over(CellStyle under)
        {
            var s = new CellStyle(grid, Name, under);
            s.backColor = backColor; s.foreColor = foreColor; s.font = font; s.textAlign = textAlign; s.imageAlign = imageAlign;
            s.format = format; s.editMask = editMask; s.wordWrap = wordWrap; s.dataType = dataType;
            return s;
        }

        internal bool IsEmpty => backColor == null && foreColor == null && font == null && textAlign == null && imageAlign == null && format == null && wordWrap == null && dataType == null && editMask == null;

        internal void Clear() { backColor = foreColor = null; font = null; textAlign = null; imageAlign = null; format = editMask = null; wordWrap = null; dataType = null; }

        /// <summary>"Key:Value;..." of the settings made on this style.</summary>
        public string BuildString()
        {
            var sb = new StringBuilder();
            if (backColor != null) sb.Append("BackColor:").Append(ColorText(backColor.Value)).Append(';');
            if (foreColor != null) sb.Append("ForeColor:").Append(ColorText(foreColor.Value)).Append(';');
            if (font != null) sb.Append("Font:").Append(new FontConverter().ConvertToInvariantString(font)).Append(';');
            if (textAlign != null) sb.Append("TextAlign:").Append(textAlign).Append(';');
            if (imageAlign != null) sb.Append("ImageAlign:").Append(imageAlign).Append(';');
            if (format != null) sb.Append("Format:\"").Append(format.Replace("\"", "\"\"")).Append("\";");
            if (wordWrap != null) sb.Append("WordWrap:").Append(wordWrap.Value ? "True" : "False").Append(';');
            if (dataType != null) sb.Append("DataType:").Append(dataType.FullName).Append(';');
            return sb.ToString();
        }

        private static string ColorText(Color c) => c.IsNamedColor ? c.Name : c.A == 255 ? $"{c.R}, {c.G}, {c.B}" : $"{c.A}, {c.R}, {c.G}, {c.B}";

        /// <summary>Applies "Key:Value;..." settings (BackColor, ForeColor, Font, TextAlign, ImageAlign, Format, WordWrap, DataType).</summary>
        public void ParseString(string text)
        {
            foreach (var kv in InfoParser.Pairs(text))
            {
                string v = kv.Value;
                try
                {
                    switch (kv.Key.ToLowerInvariant())
                    {
                        case "backcolor": backColor = (Color)new ColorConverter().ConvertFromInvariantString(v); break;
                        case "forecolor": foreColor = (Color)new ColorConverter().ConvertFromInvariantString(v); break;
                        case "font": font = (Font)new FontConverter().ConvertFromInvariantString(v); break;
                        case "textalign": textAlign = (TextAlignEnum)Enum.Parse(typeof(TextAlignEnum), v, true); break;
                        case "imagealign": imageAlign = (ImageAlignEnum)Enum.Parse(typeof(ImageAlignEnum), v, true); break;
                        case "format": format = v; break;
                        case "wordwrap": wordWrap = string.Equals(v, "true", StringComparison.OrdinalIgnoreCase); break;
                        case "datatype": dataType = Type.GetType(v, false, true); break;
                    }
                }
                catch (Exception) { /* a setting this stand-in cannot read is left unset */ }
            }
            grid?.Changed();
        }
    }

    public class CellStyleCollection : IEnumerable<CellStyle>
    {
        private readonly C1FlexGrid grid;
        private readonly List<CellStyle> list = new List<CellStyle>();

        internal CellStyleCollection(C1FlexGrid grid)
        {
            this.grid = grid;
            Reset();
        }

        internal void Reset()
        {
            list.Clear();
            var normal = new CellStyle(grid, "Normal", null);
            list.Add(normal);
            normal.TextAlign = TextAlignEnum.GeneralCenter;
            Add("Alternate", normal);
            Add("Fixed", normal).BackColor = SystemColors.Control;
            Styles("Fixed").TextAlign = TextAlignEnum.LeftCenter;
            var hl = Add("Highlight", normal); hl.BackColor = SystemColors.Highlight; hl.ForeColor = SystemColors.HighlightText;
            var fo = Add("Focus", normal); fo.BackColor = SystemColors.Highlight; fo.ForeColor = SystemColors.HighlightText;
            Add("Editor", normal); Add("Search", hl); Add("Frozen", normal); Add("NewRow", normal);
            Add("EmptyArea", normal).BackColor = SystemColors.AppWorkspace;
            Add("SelectedColumnHeader", Styles("Fixed")); Add("SelectedRowHeader", Styles("Fixed"));
            var gt = Add("GrandTotal", normal); gt.BackColor = Color.Black; gt.ForeColor = Color.White;
            Color[] sub = { Color.DarkGray, Color.Silver, Color.Gainsboro, Color.WhiteSmoke, Color.WhiteSmoke, Color.WhiteSmoke };
            for (int i = 0; i < 6; i++) Add("Subtotal" + i, normal).BackColor = sub[i];
        }

        private CellStyle Styles(string name) => this[name];

        private CellStyle Add(string name, CellStyle parent)
        {
            var s = new CellStyle(grid, name, parent);
            list.Add(s);
            return s;
        }

        public CellStyle Add(string name) => this[name] ?? Add(name, Normal);
        public CellStyle Add(string name, string basedOn) => this[name] ?? Add(name, this[basedOn] ?? Normal);

        public CellStyle this[string name] => list.FirstOrDefault(s => string.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase));
        public CellStyle this[int index] => list[index];
        public int Count => list.Count;

        /// <summary>Drops the styles the program added and resets the built-in ones.</summary>
        public void Clear() { Reset(); grid.Changed(); }

        public CellStyle Normal => this["Normal"];
        public CellStyle Fixed => this["Fixed"];
        public CellStyle Highlight => this["Highlight"];
        public CellStyle Focus => this["Focus"];
        public CellStyle EmptyArea => this["EmptyArea"];

        /// <summary>"Name{Key:Value;...}" entries, separated by tabs (or new lines when not compact).</summary>
        public string BuildString(bool includeEmpty)
        {
            var sb = new StringBuilder();
            foreach (var s in list)
            {
                string body = s.BuildString();
                if (body.Length == 0 && !includeEmpty) continue;
                sb.Append(s.Name).Append('{').Append(body).Append("}\t");
            }
            return sb.ToString();
        }

        public string BuildString() => BuildString(false);

        /// <summary>Reads entries written by BuildString (adding the styles it names).</summary>
        public void ParseString(string text)
        {
            if (string.IsNullOrEmpty(text)) return;
            foreach (var (name, body) in InfoParser.Entries(text))
                Add(name).ParseString(body);
            grid.Changed();
        }

        public IEnumerator<CellStyle> GetEnumerator() => list.ToList().GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    /// <summary>Reads the "Name{Key:Value;...}" text of StyleInfo/ColumnInfo.</summary>
    internal static class InfoParser
    {
        public static IEnumerable<(string name, string body)> Entries(string text)
        {
            int i = 0;
            while (i < text.Length)
            {
                int open = text.IndexOf('{', i);
                if (open < 0) yield break;
                string name = text.Substring(i, open - i).Trim(' ', '\t', '\r', '\n', ',');
                int depth = 0, j = open;
                bool quoted = false;
                for (; j < text.Length; j++)
                {
                    char ch = text[j];
                    if (ch == '"') quoted = !quoted;
                    else if (!quoted && ch == '{') depth++;
                    else if (!quoted && ch == '}' && --depth == 0) break;
                }
                yield return (name, text.Substring(open + 1, Math.Max(0, Math.Min(j, text.Length) - open - 1)));
                i = j + 1;
            }
        }

        public static IEnumerable<KeyValuePair<string, string>> Pairs(string body)
        {
            int i = 0;
            while (i < body.Length)
            {
                int colon = body.IndexOf(':', i);
                if (colon < 0) yield break;
                string key = body.Substring(i, colon - i).Trim();
                int j = colon + 1;
                string value;
                if (j < body.Length && body[j] == '"')
                {
                    var sb = new StringBuilder();
                    j++;
                    while (j < body.Length)
                    {
                        if (body[j] == '"') { if (j + 1 < body.Length && body[j + 1] == '"') { sb.Append('"'); j += 2; continue; } j++; break; }
                        sb.Append(body[j++]);
                    }
                    value = sb.ToString();
                    int semi = body.IndexOf(';', j);
                    j = semi < 0 ? body.Length : semi + 1;
                }
                else
                {
                    int semi = body.IndexOf(';', j);
                    value = (semi < 0 ? body.Substring(j) : body.Substring(j, semi - j)).Trim();
                    if (value.Length >= 2 && value[0] == '\'' && value[value.Length - 1] == '\'') value = value.Substring(1, value.Length - 2);
                    j = semi < 0 ? body.Length : semi + 1;
                }
                yield return new KeyValuePair<string, string>(key, value);
                i = j;
            }
        }
    }
    #endregion

    #region rows and columns
    /// <summary>What rows and columns share: style, visibility, editing, user data.</summary>
    public abstract class RowCol
    {
        internal C1FlexGrid grid;
        internal CellStyle style;
        internal bool visible = true;
        internal bool? allowEditing, allowMerging, allowDragging, allowResizing;

        public CellStyle Style { get => style; set { style = value; grid?.Changed(); } }
        public CellStyle StyleNew => style ?? (style = new CellStyle(grid, null, null));
        public object UserData { get; set; }
        public bool AllowEditing { get => allowEditing ?? true; set => allowEditing = value; }
        public bool AllowMerging { get => allowMerging ?? false; set { allowMerging = value; grid?.Changed(); } }
        public bool AllowDragging { get => allowDragging ?? true; set => allowDragging = value; }
        public bool AllowResizing { get => allowResizing ?? true; set => allowResizing = value; }
        public TextAlignEnum TextAlign { get => StyleNew.TextAlign; set => StyleNew.TextAlign = value; }
        public TextAlignEnum TextAlignFixed { get; set; } = TextAlignEnum.LeftCenter;
        public ImageAlignEnum ImageAlign { get => StyleNew.ImageAlign; set => StyleNew.ImageAlign = value; }
        public string Format { get => style?.Format ?? ""; set => StyleNew.Format = value; }
        public string EditMask { get => style?.EditMask ?? ""; set => StyleNew.EditMask = value; }
        public Type DataType { get => style?.DataType; set => StyleNew.DataType = value; }
        public abstract int Index { get; }
    }

    public class Row : RowCol
    {
        internal readonly Dictionary<Column, object> data = new Dictionary<Column, object>();
        internal Dictionary<Column, CellStyle> cellStyles;
        internal Dictionary<Column, Image> images;
        internal Dictionary<Column, CheckEnum> checks;
        internal object dataItem;
        internal bool isNode, isSubtotal, collapsedHidden, collapsed, isNewRow;
        internal int level;
        internal int height = -1;
        internal Node node;

        internal Row(C1FlexGrid grid) { this.grid = grid; }

        public override int Index => grid == null ? -1 : grid.Rows.IndexOf(this);
        public object this[int col] { get => grid.GetData(Index, col); set => grid.SetData(Index, col, value); }
        public object this[string col] { get => grid.GetData(Index, grid.Cols.IndexOf(col)); set => grid.SetData(Index, grid.Cols.IndexOf(col), value); }
        public bool Visible { get => visible; set { visible = value; grid?.Changed(); } }
        public bool IsVisible => visible && !collapsedHidden;
        public int Height { get => height; set { height = value; grid?.Changed(); } }
        public int HeightDisplay { get => height < 0 ? grid.Rows.DefaultSize : height; set => Height = value; }
        public object DataSource => dataItem;
        /// <summary>Position of the row from the top of the grid, scrolling aside.</summary>
        public int Top => grid.Rows.list.Take(Index).Where(r => r.IsVisible).Sum(r => r.HeightDisplay);
        public int Bottom => Top + (IsVisible ? HeightDisplay : 0);
        public CellStyle StyleDisplay => grid.GetCellStyleDisplay(Index, grid.Cols.Fixed < grid.Cols.Count ? grid.Cols.Fixed : 0);

        public bool IsNode
        {
            get => isNode;
            set { isNode = value; if (!value) node = null; grid?.Changed(); }
        }

        public Node Node => isNode ? (node ?? (node = new Node(this))) : null;
    }

    public class Column : RowCol
    {
        internal int width = -1;
        internal PropertyDescriptor boundProp;
        internal bool layout;   // named by the grid's ColumnInfo
        internal string name = "";
        internal object caption;
        internal bool sortAscending = true;

        internal Column(C1FlexGrid grid) { this.grid = grid; }

        public override int Index => grid == null ? -1 : grid.Cols.IndexOf(this);
        public string Name { get => name; set => name = value ?? ""; }
        public object this[int row] { get => grid.GetData(row, Index); set => grid.SetData(row, Index, value); }

        /// <summary>Text of the column in the first fixed row.</summary>
        public string Caption
        {
            get
            {
                if (grid.Rows.Count > 0 && grid.Rows.Fixed > 0) return grid.GetData(0, Index)?.ToString() ?? "";
                return caption?.ToString() ?? "";
            }
            set
            {
                caption = value;
                if (grid.Rows.Count > 0 && grid.Rows.Fixed > 0) grid.SetData(0, Index, value);
            }
        }

        public int Width { get => width; set { width = value; grid?.Changed(); } }
        public int WidthDisplay { get => width < 0 ? grid.Cols.DefaultSize : width; set => Width = value; }
        public bool Visible { get => visible; set { visible = value; grid?.Changed(); } }
        public bool IsVisible => visible;
        public bool AllowSorting { get; set; } = true;
        public bool ImageAndText { get; set; } = true;
        /// <summary>Values shown as images.</summary>
        public IDictionary ImageMap { get; set; }
        public CellStyle StyleDisplay => grid.GetCellStyleDisplay(grid.Rows.Fixed < grid.Rows.Count ? grid.Rows.Fixed : 0, Index);

        /// <summary>Moves the column to another position.</summary>
        public void Move(int newIndex) { grid.Cols.Move(Index, newIndex); }
    }

    public class RowCollection : IEnumerable<Row>
    {
        private readonly C1FlexGrid grid;
        internal readonly List<Row> list = new List<Row>();
        private int fixedCount = 1, frozen, defaultSize = 17;

        internal RowCollection(C1FlexGrid grid) { this.grid = grid; }

        public int Count
        {
            get => list.Count;
            set
            {
                if (value < 0) value = 0;
                bool wasEmpty = list.Count == 0;
                while (list.Count > value) list.RemoveAt(list.Count - 1);
                while (list.Count < value) list.Add(new Row(grid));
                if (fixedCount > value) fixedCount = value;
                // captions given while the grid had no row go to the first fixed row
                if (wasEmpty && list.Count > 0 && fixedCount > 0)
                    foreach (var c in grid.Cols.list) if (c.caption != null) list[0].data[c] = c.caption;
                grid.RowsChanged();
            }
        }

        public int Fixed { get => fixedCount; set { fixedCount = Math.Max(0, value); if (list.Count < fixedCount) Count = fixedCount; grid.RowsChanged(); } }
        public int Frozen { get => frozen; set { frozen = Math.Max(0, value); grid.Changed(); } }
        public int DefaultSize { get => defaultSize; set { defaultSize = value; grid.Changed(); } }
        public Row this[int index] => list[index];
        public int IndexOf(Row row) => list.IndexOf(row);

        /// <summary>Adds a row at the end (above the new-row template when there is one).</summary>
        public Row Add()
        {
            var r = new Row(grid);
            int at = list.Count > 0 && list[list.Count - 1].isNewRow ? list.Count - 1 : list.Count;
            list.Insert(at, r);
            grid.RowsChanged();
            grid.RaiseAfterAddRow(at);
            return r;
        }

        public Row Insert(int index)
        {
            var r = new Row(grid);
            list.Insert(index, r);
            if (index < fixedCount) fixedCount++;
            grid.RowsChanged();
            return r;
        }

        /// <summary>Inserts a node row of the given outline level.</summary>
        public Node InsertNode(int index, int level)
        {
            var r = Insert(index);
            r.isNode = true; r.level = level;
            return r.Node;
        }

        internal void InsertAt(int index, Row r) { list.Insert(index, r); }

        public void Remove(int index)
        {
            list.RemoveAt(index);
            if (index < fixedCount) fixedCount--;
            grid.RowsChanged();
        }

        public void Remove(Row row) { int i = list.IndexOf(row); if (i >= 0) Remove(i); }

        public void RemoveRange(int index, int count)
        {
            if (count <= 0) return;
            list.RemoveRange(index, Math.Min(count, list.Count - index));
            if (index < fixedCount) fixedCount = Math.Max(index, fixedCount - count);
            grid.RowsChanged();
        }


        public IEnumerator<Row> GetEnumerator() => list.ToList().GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public class ColumnCollection : IEnumerable<Column>
    {
        private readonly C1FlexGrid grid;
        internal readonly List<Column> list = new List<Column>();
        private int fixedCount = 1, frozen, defaultSize = 75;

        internal ColumnCollection(C1FlexGrid grid) { this.grid = grid; }

        public int Count
        {
            get => list.Count;
            set
            {
                if (value < 0) value = 0;
                while (list.Count > value) list.RemoveAt(list.Count - 1);
                while (list.Count < value) list.Add(new Column(grid));
                if (fixedCount > value) fixedCount = value;
                grid.ColsChanged();
            }
        }

        public int Fixed { get => fixedCount; set { fixedCount = Math.Max(0, value); if (list.Count < fixedCount) Count = fixedCount; grid.ColsChanged(); } }
        public int Frozen { get => frozen; set { frozen = Math.Max(0, value); grid.Changed(); } }
        public int DefaultSize { get => defaultSize; set { defaultSize = value; grid.Changed(); } }
        public int MinSize { get; set; }

        public Column this[int index] => list[index];
        public Column this[string name] => list.FirstOrDefault(c => string.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase))
                                            ?? throw new ArgumentException("Column not found: " + name);
        public int IndexOf(Column col) => list.IndexOf(col);
        public int IndexOf(string name) => list.FindIndex(c => string.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase));

        public Column Add()
        {
            var c = new Column(grid);
            list.Add(c);
            grid.ColsChanged();
            return c;
        }

        public Column Insert(int index)
        {
            var c = new Column(grid);
            list.Insert(index, c);
            if (index < fixedCount) fixedCount++;
            grid.ColsChanged();
            return c;
        }

        public void Remove(int index)
        {
            list.RemoveAt(index);
            if (index < fixedCount) fixedCount--;
            grid.ColsChanged();
        }

        public void Remove(Column col) { int i = list.IndexOf(col); if (i >= 0) Remove(i); }

        internal void Move(int from, int to)
        {
            var c = list[from]; list.RemoveAt(from); list.Insert(Math.Min(to, list.Count), c); grid.ColsChanged();
        }

        internal void SetList(List<Column> cols) { list.Clear(); list.AddRange(cols); }

        public IEnumerator<Column> GetEnumerator() => list.ToList().GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }
    #endregion

    #region ranges, nodes, tree
    /// <summary>A block of cells, from (r1, c1) to (r2, c2). A class, so that a range returned by
    /// GetCellRange can take Data/Style in a VB With block.</summary>
    public class CellRange
    {
        internal C1FlexGrid grid;
        /// <summary>
        /// Unlike C1FlexGrid, where CellRange is a struct, this stub makes it a class, so a stored
        /// or passed range is shared rather than copied. Normalize, CellRangeCollection.Add (which
        /// normalizes its argument) or a write to r1, c1, r2 or c2 through one reference is
        /// therefore seen by every holder of the same object.
        /// </summary>
        public int r1, c1, r2, c2;

        internal CellRange(C1FlexGrid grid, int r1, int c1, int r2, int c2) { this.grid = grid; this.r1 = r1; this.c1 = c1; this.r2 = r2; this.c2 = c2; }

        public int TopRow => Math.Min(r1, r2);
        public int BottomRow => Math.Max(r1, r2);
        public int LeftCol => Math.Min(c1, c2);
        public int RightCol => Math.Max(c1, c2);
        public bool IsSingleCell => r1 == r2 && c1 == c2;

        public void Normalize() { int t = TopRow, b = BottomRow, l = LeftCol, r = RightCol; r1 = t; r2 = b; c1 = l; c2 = r; }
        public bool Contains(int row, int col) => row >= TopRow && row <= BottomRow && col >= LeftCol && col <= RightCol;

        /// <summary>Value of the first cell; setting it sets every cell.</summary>
        public object Data
        {
            get => grid.GetData(TopRow, LeftCol);
            set { for (int r = TopRow; r <= BottomRow; r++) for (int c = LeftCol; c <= RightCol; c++) grid.SetData(r, c, value); }
        }

        /// <summary>
        /// The stub keeps range user data on the top row's UserData. All cells of that row share
        /// it, and setting it on a range of several rows changes only the top row. C1FlexGrid
        /// instead keeps user data per cell, as with SetUserData(row, col, data).
        /// </summary>
        public object UserData { get => grid.Rows[TopRow].UserData; set => grid.Rows[TopRow].UserData = value; }

        /// <summary>Style of the first cell; setting it sets every cell.</summary>
        public CellStyle Style
        {
            get => grid.GetCellStyle(TopRow, LeftCol);
            set { for (int r = TopRow; r <= BottomRow; r++) for (int c = LeftCol; c <= RightCol; c++) grid.SetCellStyle(r, c, value); }
        }

        /// <summary>A new style for the cells of the range (the one they share when they already have one).</summary>
        public CellStyle StyleNew
        {
            get
            {
                var s = grid.GetCellStyle(TopRow, LeftCol);
                if (s == null || s.Name != null) { s = new CellStyle(grid, null, null); Style = s; }
                return s;
            }
        }

        public CellStyle StyleDisplay => grid.GetCellStyleDisplay(TopRow, LeftCol);

        public void Clear(ClearFlags flags)
        {
            for (int r = TopRow; r <= BottomRow; r++)
                for (int c = LeftCol; c <= RightCol; c++)
                {
                    if ((flags & ClearFlags.Content) != 0) grid.SetData(r, c, null);
                    if ((flags & ClearFlags.Style) != 0) grid.SetCellStyle(r, c, (CellStyle)null);
                }
            if ((flags & ClearFlags.UserData) != 0) for (int r = TopRow; r <= BottomRow; r++) grid.Rows[r].UserData = null;
        }
    }

    public class CellRangeCollection : IEnumerable<CellRange>
    {
        private readonly C1FlexGrid grid;
        private readonly List<CellRange> list = new List<CellRange>();
        internal CellRangeCollection(C1FlexGrid grid) { this.grid = grid; }
        public int Count => list.Count;
        public CellRange this[int index] => list[index];
        public int Add(CellRange range) { range.Normalize(); list.Add(range); grid.Changed(); return list.Count - 1; }
        public void RemoveAt(int index) { list.RemoveAt(index); grid.Changed(); }
        internal CellRange Find(int r, int c) { foreach (var m in list) if (m.Contains(r, c)) return m; return null; }
        public IEnumerator<CellRange> GetEnumerator() => list.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    /// <summary>An outline node: a node row and the rows it groups.</summary>
    public class Node
    {
        internal Node(Row row) { Row = row; }
        public Row Row { get; }
        private C1FlexGrid Grid => Row.grid;
        public int Level { get => Row.level; set { Row.level = value; Grid.Changed(); } }
        public object Data { get => Grid.GetData(Row.Index, Math.Max(0, Grid.Tree.Column)); set => Grid.SetData(Row.Index, Math.Max(0, Grid.Tree.Column), value); }

        public bool Collapsed
        {
            get => Row.collapsed;
            set { Row.collapsed = value; Grid.UpdateTreeVisibility(); }
        }

        /// <summary>Rows from the node row to its last child.</summary>
        public CellRange GetCellRange()
        {
            var (first, last) = Grid.NodeSpan(Row.Index);
            return Grid.GetCellRange(Math.Min(first, Row.Index), 0, Math.Max(last, Row.Index), Math.Max(0, Grid.Cols.Count - 1));
        }

        /// <summary>The next node of the same level under the same parent (null when none).</summary>
        public Node GetNode(NodeTypeEnum type)
        {
            // This stub handles only NextSibling and throws NotSupportedException for every other
            // NodeTypeEnum value. C1FlexGrid's Node.GetNode returns the related node for each of
            // them, such as Parent, FirstChild or LastSibling.
            if (type != NodeTypeEnum.NextSibling) throw new NotSupportedException("GetNode(" + type + ")");
            var rows = Grid.Rows.list;
            for (int r = Row.Index + 1; r < rows.Count; r++)
            {
                if (!rows[r].isNode) continue;
                if (rows[r].level < Level) return null;
                if (rows[r].level == Level) return rows[r].Node;
            }
            return null;
        }
    }

    /// <summary>The outline: which column shows it and how.</summary>
    public class GridTree
    {
        private readonly C1FlexGrid grid;
        private int column = -1;
        private TreeStyleFlags style = TreeStyleFlags.Complete;
        internal GridTree(C1FlexGrid grid) { this.grid = grid; }
        public int Column { get => column; set { column = value; grid.Changed(); } }
        public TreeStyleFlags Style { get => style; set { style = value; grid.Changed(); } }
        /// <summary>
        /// The indent is fixed at 12 and cannot be set in this stub, whereas C1FlexGrid's
        /// Tree.Indent is a public property the program can change.
        /// </summary>
        internal int Indent => 12;
        public System.Drawing.Drawing2D.DashStyle LineStyle { get; set; } = System.Drawing.Drawing2D.DashStyle.Dot;
        public Color LineColor { get; set; } = Color.DarkGray;
        public Image NodeImageExpanded { get; set; }
        public Image NodeImageCollapsed { get; set; }

        /// <summary>Expands the nodes above the level and collapses those at it.</summary>
        public void Show(int level)
        {
            foreach (var r in grid.Rows.list) if (r.isNode) r.collapsed = r.level >= level;
            grid.UpdateTreeVisibility();
        }
    }
    #endregion
}
