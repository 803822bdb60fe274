// Stand-in for the ComponentOne print document model (C1.C1Preview): render objects (text, image, area,
// table) as the program builds them. Written from the program's calls; laid out by Layout.cs.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace C1.C1Preview
{
    public class RenderObject : ICloneable
    {
        private C1PrintDocument _document;

        public RenderObject() : this(null) { }
        public RenderObject(C1PrintDocument document)
        {
            _document = document;
            Style = new Style { AmbientContext = ContainerStyles };
            Children = new RenderObjectCollection(this);
        }

        public Style Style { get; private set; }
        public RenderObjectCollection Children { get; private set; }
        public string Name { get; set; }
        public Unit X { get; set; }
        public Unit Y { get; set; }
        public Unit Width { get; set; }
        public Unit Height { get; set; }
        public SplitBehaviorEnum SplitHorzBehavior { get; set; }
        public SplitBehaviorEnum SplitVertBehavior { get; set; }
        public BreakEnum BreakBefore { get; set; }
        public BreakEnum BreakAfter { get; set; }
        public RenderObject Parent { get; internal set; }
        internal TableCell OwnerCell { get; set; }

        public C1PrintDocument Document
        {
            get => _document ?? Parent?.Document ?? OwnerCell?.Table?.Document;
            internal set => _document = value;
        }

        internal IEnumerable<Style> ContainerStyles()
        {
            if (OwnerCell != null) { yield return OwnerCell.Style; foreach (var s in OwnerCell.ContainerStyles()) yield return s; }
            else if (Parent != null) { yield return Parent.Style; foreach (var s in Parent.ContainerStyles()) yield return s; }
            else if (Document != null) yield return Document.Style;
        }

        /// <summary>A deep copy, not attached to any container.</summary>
        public virtual object Clone()
        {
            var c = (RenderObject)MemberwiseClone();
            c.Parent = null;
            c.OwnerCell = null;
            c.Style = CopyStyle(Style, c.ContainerStyles);
            c.Children = new RenderObjectCollection(c);
            foreach (var child in Children) c.Children.Add((RenderObject)child.Clone());
            return c;
        }

        internal static Style CopyStyle(Style s, Func<IEnumerable<Style>> context)
        {
            var copy = s.Copy();
            copy.AmbientContext = context;
            return copy;
        }
    }

    public class RenderObjectCollection : IEnumerable<RenderObject>
    {
        private readonly RenderObject _owner;
        private readonly List<RenderObject> _list = new List<RenderObject>();
        internal RenderObjectCollection(RenderObject owner) { _owner = owner; }

        public int Count => _list.Count;
        public RenderObject this[int index] => _list[index];

        public int Add(RenderObject ro) { Attach(ro); _list.Add(ro); return _list.Count - 1; }
        public void Insert(int index, RenderObject ro) { Attach(ro); _list.Insert(index, ro); }
        public void Remove(RenderObject ro) { _list.Remove(ro); }
        public void Clear() => _list.Clear();

        private void Attach(RenderObject ro)
        {
            if (ro == null) throw new ArgumentNullException(nameof(ro));
            ro.Parent = _owner;
            ro.OwnerCell = null;
        }

        public IEnumerator<RenderObject> GetEnumerator() => _list.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => _list.GetEnumerator();
    }

    public class RenderArea : RenderObject
    {
        public RenderArea() { }
        public RenderArea(C1PrintDocument document) : base(document) { }
    }

    public class RenderText : RenderObject
    {
        public RenderText() { }
        public RenderText(C1PrintDocument document) : base(document) { }
        public RenderText(string text) { Text = text; }
        public RenderText(string text, Font font, Color textColor, AlignHorzEnum textAlignHorz)
        {
            Text = text;
            Style.Font = font;
            Style.TextColor = textColor;
            Style.TextAlignHorz = textAlignHorz;
        }

        public string Text { get; set; }
    }

    /// <summary>Rich text, printed as its plain text.</summary>
    public class RenderRichText : RenderText
    {
        public RenderRichText() { }
        public RenderRichText(string rtf) { Rtf = rtf; }

        public string Rtf
        {
            get => _rtf;
            set
            {
                _rtf = value;
                if (value != null && value.TrimStart().StartsWith("{\\rtf", StringComparison.Ordinal))
                    using (var box = new RichTextBox()) { box.Rtf = value; Text = box.Text; }
                else
                    Text = value;
            }
        }
        private string _rtf;
    }

    public class RenderImage : RenderObject
    {
        public RenderImage() { }
        public RenderImage(C1PrintDocument document) : base(document) { }
        public RenderImage(Image image) { Image = image; }

        public Image Image { get; set; }
    }

    // ---- tables ----

    public class TableVector
    {
        internal TableVector(RenderTable table)
        {
            Table = table;
            Style = new Style { AmbientContext = TableStyles };
            CellStyle = new Style();
        }

        internal RenderTable Table { get; }
        public Style Style { get; }
        public Style CellStyle { get; }
        public PageBreakBehaviorEnum PageBreakBehavior { get; set; }
        public SplitBehaviorEnum SplitBehavior { get; set; }
        public bool Visible { get; set; } = true;

        private IEnumerable<Style> TableStyles()
        {
            yield return Table.Style;
            foreach (var s in Table.ContainerStyles()) yield return s;
        }

        internal bool BreakBeforeAllowed => PageBreakBehavior != PageBreakBehaviorEnum.After && PageBreakBehavior != PageBreakBehaviorEnum.NoBreakBeforeAfter;
        internal bool BreakAfterAllowed => PageBreakBehavior != PageBreakBehaviorEnum.Before && PageBreakBehavior != PageBreakBehaviorEnum.NoBreakBeforeAfter;
    }

    public class TableRow : TableVector
    {
        internal TableRow(RenderTable t) : base(t) { }
        public Unit Height { get; set; }
    }

    /// <summary>
    /// Unlike rows, columns have no Insert here, so cells can only be shifted down, never right.
    /// </summary>
    public class TableCol : TableVector
    {
        internal TableCol(RenderTable t) : base(t) { }
        public Unit Width { get; set; }
    }

    public abstract class TableVectorCollection<T> : IEnumerable<T> where T : TableVector
    {
        internal readonly List<T> List = new List<T>();
        internal readonly RenderTable Table;
        internal TableVectorCollection(RenderTable table) { Table = table; }
        internal abstract T Create();

        /// <summary>Setting Count adds or removes vectors at the end.</summary>
        public int Count
        {
            get => List.Count;
            set
            {
                while (List.Count < value) List.Add(Create());
                if (value < List.Count) Shrink(value);
            }
        }

        internal virtual void Shrink(int count) => List.RemoveRange(count, List.Count - count);

        /// <summary>The vector at index; the table grows to hold it.</summary>
        public T this[int index]
        {
            get
            {
                if (index < 0) throw new ArgumentOutOfRangeException(nameof(index));
                if (index >= List.Count) Count = index + 1;
                return List[index];
            }
        }

        public IEnumerator<T> GetEnumerator() => List.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => List.GetEnumerator();
    }

    public class TableRowCollection : TableVectorCollection<TableRow>
    {
        internal TableRowCollection(RenderTable t) : base(t) { }
        internal override TableRow Create() => new TableRow(Table);
        internal override void Shrink(int count) { base.Shrink(count); Table.Cells.DropRowsFrom(count); }

        public void Insert(int index) => Insert(index, 1);

        /// <summary>Inserts empty rows before index; the rows and cells below move down.</summary>
        public void Insert(int index, int count)
        {
            if (index > List.Count) Count = index;
            for (int i = 0; i < count; i++) List.Insert(index, Create());
            Table.Cells.ShiftRows(index, count);
        }
    }

    public class TableColCollection : TableVectorCollection<TableCol>
    {
        internal TableColCollection(RenderTable t) : base(t) { }
        internal override TableCol Create() => new TableCol(Table);
        internal override void Shrink(int count) { base.Shrink(count); Table.Cells.DropColsFrom(count); }
    }

    public class TableCell
    {
        private RenderObject _ro;
        internal TableCell(RenderTable table, int row, int col)
        {
            Table = table; Row = row; Col = col;
            Style = new Style { AmbientContext = ContainerStyles };
        }

        internal RenderTable Table { get; }
        public int Row { get; internal set; }
        public int Col { get; internal set; }
        public Style Style { get; }
        public int SpanCols { get; set; } = 1;
        public int SpanRows { get; set; } = 1;
        public string Text { get; set; }

        /// <summary>An object shown in the cell instead of text.</summary>
        public RenderObject RenderObject
        {
            get => _ro;
            set
            {
                _ro = value;
                if (value != null) { value.Parent = null; value.OwnerCell = this; }
            }
        }

        internal IEnumerable<Style> ContainerStyles()
        {
            // A cell before the first row or column (index -1) has no row or column style.
            if (Row >= 0 && Row < Table.Rows.Count) yield return Table.Rows.List[Row].Style;
            if (Col >= 0 && Col < Table.Cols.Count) yield return Table.Cols.List[Col].Style;
            yield return Table.Style;
            foreach (var s in Table.ContainerStyles()) yield return s;
        }

        internal bool IsEmpty => string.IsNullOrEmpty(Text) && _ro == null;
    }

    public class TableCellCollection
    {
        private readonly RenderTable _table;
        internal readonly Dictionary<long, TableCell> Map = new Dictionary<long, TableCell>();
        internal TableCellCollection(RenderTable table) { _table = table; }

        private static long Key(int r, int c) => ((long)r << 32) | (uint)c;

        /// <summary>The cell at row, col; the table grows to hold it.</summary>
        public TableCell this[int row, int col]
        {
            get
            {
                if (row >= _table.Rows.Count) _table.Rows.Count = row + 1;
                if (col >= _table.Cols.Count) _table.Cols.Count = col + 1;
                if (!Map.TryGetValue(Key(row, col), out var cell)) Map[Key(row, col)] = cell = new TableCell(_table, row, col);
                return cell;
            }
        }

        internal TableCell Find(int row, int col) => Map.TryGetValue(Key(row, col), out var c) ? c : null;

        internal void ShiftRows(int from, int count) => Rebuild(c => c.Row >= from, c => c.Row += count);
        internal void DropRowsFrom(int count) => Rebuild(c => c.Row >= count, null);
        internal void DropColsFrom(int count) => Rebuild(c => c.Col >= count, null);

        private void Rebuild(Func<TableCell, bool> match, Action<TableCell> move)
        {
            var cells = Map.Values.ToList();
            Map.Clear();
            foreach (var c in cells)
            {
                if (match(c)) { if (move == null) continue; move(c); }
                Map[Key(c.Row, c.Col)] = c;
            }
        }
    }

    /// <summary>A range of rows (or columns) sharing a style.</summary>
    public class TableVectorGroup
    {
        internal TableVectorGroup(int start, int count) { Start = start; Count = count; }
        public int Start { get; }
        public int Count { get; }
        public Style Style { get; } = new Style();
    }

    public class TableVectorGroupCollection
    {
        internal readonly List<TableVectorGroup> List = new List<TableVectorGroup>();
        internal TableVectorGroupCollection() { }

        public TableVectorGroup this[int start, int count]
        {
            get
            {
                var g = List.FirstOrDefault(x => x.Start == start && x.Count == count);
                if (g == null) List.Add(g = new TableVectorGroup(start, count));
                return g;
            }
        }
    }

    public class RenderTable : RenderObject
    {
        public RenderTable() : this(null) { }
        public RenderTable(C1PrintDocument document) : base(document)
        {
            Rows = new TableRowCollection(this);
            Cols = new TableColCollection(this);
            Cells = new TableCellCollection(this);
            CellStyle = new Style();
            RowGroups = new TableVectorGroupCollection();
        }

        public TableRowCollection Rows { get; private set; }
        public TableColCollection Cols { get; private set; }
        public TableCellCollection Cells { get; private set; }
        public Style CellStyle { get; private set; }
        public TableVectorGroupCollection RowGroups { get; private set; }
        public TableSizingModeEnum ColumnSizingMode { get; set; }

        /// <summary>Number of first rows repeated at the top of each page the table continues on.</summary>
        internal int HeaderRows { get; set; }

        public override object Clone()
        {
            var c = (RenderTable)base.Clone();
            c.Rows = new TableRowCollection(c);
            c.Cols = new TableColCollection(c);
            c.Cells = new TableCellCollection(c);
            c.CellStyle = CopyStyle(CellStyle, null);
            c.RowGroups = new TableVectorGroupCollection();
            c.ColumnSizingMode = ColumnSizingMode;
            c.HeaderRows = HeaderRows;
            c.Rows.Count = Rows.Count;
            c.Cols.Count = Cols.Count;
            for (int i = 0; i < Rows.Count; i++) CopyVector(Rows.List[i], c.Rows.List[i]);
            for (int i = 0; i < Cols.Count; i++) { CopyVector(Cols.List[i], c.Cols.List[i]); c.Cols.List[i].Width = Cols.List[i].Width; }
            for (int i = 0; i < Rows.Count; i++) c.Rows.List[i].Height = Rows.List[i].Height;
            foreach (var cell in Cells.Map.Values)
            {
                var n = c.Cells[cell.Row, cell.Col];
                n.Text = cell.Text; n.SpanCols = cell.SpanCols; n.SpanRows = cell.SpanRows;
                CopyStyleInto(cell.Style, n.Style);
                if (cell.RenderObject != null) n.RenderObject = (RenderObject)cell.RenderObject.Clone();
            }
            foreach (var g in RowGroups.List) CopyStyleInto(g.Style, c.RowGroups[g.Start, g.Count].Style);
            return c;
        }

        private static void CopyVector(TableVector from, TableVector to)
        {
            to.PageBreakBehavior = from.PageBreakBehavior; to.SplitBehavior = from.SplitBehavior; to.Visible = from.Visible;
            CopyStyleInto(from.Style, to.Style);
            CopyStyleInto(from.CellStyle, to.CellStyle);
        }

        private static void CopyStyleInto(Style from, Style to)
        {
            var ctx = to.AmbientContext;
            foreach (var f in typeof(Style).GetFields(System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance))
                f.SetValue(to, f.GetValue(from));
            to.AmbientContext = ctx;
        }
    }
}
