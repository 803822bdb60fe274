// Stand-in for the ComponentOne sizer (C1.Win.C1Sizer), written from the program's calls.
// A Panel with a grid of rows and columns (GridDefinition: "size:fixed:visible;..." for the rows, a tab,
// then the columns, sizes in percent of the panel). Each child is bound to the grid lines nearest to its
// edges at the end of each set-up (EndInit, at the size the form gives it: an inherited form's set-up
// places the children anew), when the grid is turned on, or else when the layout is first made, and
// again when the program moves it; on resize the bands that are not fixed grow in proportion and the
// children follow their lines.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;

namespace C1.Win.C1Sizer
{
    public enum AutoSizeEnum { None, Grid, Height,
        // Other names the forms use: the grid layout, or none.
        InnerAreaOnly = Grid, CurrentAlways = Grid, False = None,
        B1FormBehaviour = Grid, B2MinSizeUpdateSize = Grid, NoAutoSize = None, Off = None, VerticalOnly = Height }

    /// <summary>A row or column of the grid.</summary>
    public class Band
    {
        internal C1Sizer Owner;
        internal double Percent;
        int _size;
        public bool IsFixed { get; set; }
        public bool IsVisible { get; set; } = true;
        /// <summary>Size in pixels; setting it fixes the band at that size.</summary>
        public int Size
        {
            get => _size;
            set { _size = value; IsFixed = true; Owner?.LayoutGrid(); }
        }
        internal void SetSize(int s) => _size = s;
    }

    public class BandCollection : Collection<Band> { }

    public class Grid
    {
        public BandCollection Rows { get; } = new BandCollection();
        public BandCollection Columns { get; } = new BandCollection();
    }

    public class C1Sizer : Panel, ISupportInitialize
    {
        string _definition;
        AutoSizeEnum _autoSize = AutoSizeEnum.Grid;
        bool _bound, _inLayout, _initializing;
        readonly Dictionary<Control, int[]> _anchors = new Dictionary<Control, int[]>();

        public C1Sizer() { BorderStyle = BorderStyle.None; }

        public Grid Grid { get; } = new Grid();
        public int SplitterWidth { get; set; } = 4;

        public new AutoSizeEnum AutoSizeMode
        {
            get => _autoSize;
            set
            {
                // Children placed while the grid was off are bound where they stand.
                if (value == AutoSizeEnum.Grid && _autoSize != AutoSizeEnum.Grid) _bound = false;
                _autoSize = value;
                LayoutGrid();
            }
        }

        public string GridDefinition
        {
            get => _definition;
            set
            {
                _definition = value;
                Grid.Rows.Clear();
                Grid.Columns.Clear();
                _anchors.Clear();
                _bound = false;
                if (string.IsNullOrEmpty(value)) return;
                var parts = value.Split('\t');
                Parse(parts[0], Grid.Rows);
                if (parts.Length > 1) Parse(parts[1], Grid.Columns);
            }
        }

        void Parse(string text, BandCollection bands)
        {
            foreach (var s in text.Split(new[] { ';' }, StringSplitOptions.RemoveEmptyEntries))
            {
                var f = s.Split(':');
                double.TryParse(f[0], NumberStyles.Float, CultureInfo.InvariantCulture, out double pct);
                var b = new Band { Owner = this, Percent = pct };
                if (f.Length > 1 && bool.TryParse(f[1], out bool fx)) b.IsFixed = fx;
                if (f.Length > 2 && bool.TryParse(f[2], out bool vis)) b.IsVisible = vis;
                bands.Add(b);
            }
        }

        /// <summary>Grid lines (band edges) for a length, fixed bands keeping their size.</summary>
        int[] Lines(BandCollection bands, int length, bool fromPercent)
        {
            var lines = new int[bands.Count + 1];
            if (bands.Count == 0) return lines;
            int gaps = SplitterWidth * (bands.Count - 1);
            int avail = Math.Max(0, length - gaps);
            if (fromPercent)
            {
                double total = 0;
                foreach (var b in bands) total += b.Percent;
                if (total <= 0) total = 1;
                foreach (var b in bands) b.SetSize((int)Math.Round(avail * b.Percent / total));
            }
            else
            {
                int fixedSum = 0, flexSum = 0;
                foreach (var b in bands) if (b.IsFixed) fixedSum += b.Size; else flexSum += b.Size;
                int flexAvail = Math.Max(0, avail - fixedSum);
                foreach (var b in bands)
                    if (!b.IsFixed) b.SetSize(flexSum > 0 ? (int)Math.Round((double)b.Size * flexAvail / flexSum) : flexAvail / Math.Max(1, bands.Count));
            }
            int pos = 0;
            for (int i = 0; i < bands.Count; i++)
            {
                lines[i] = pos;
                pos += bands[i].Size + (i < bands.Count - 1 ? SplitterWidth : 0);
            }
            lines[bands.Count] = pos;
            return lines;
        }

        static int Nearest(int[] lines, int v)
        {
            int best = 0;
            for (int i = 1; i < lines.Length; i++) if (Math.Abs(lines[i] - v) < Math.Abs(lines[best] - v)) best = i;
            return best;
        }

        /// <summary>Binds a child's edges to the nearest grid lines, keeping its offsets from them.</summary>
        void Bind(Control c, int[] rows, int[] cols)
        {
            var r = c.Bounds;
            int l = Nearest(cols, r.Left), t = Nearest(rows, r.Top), rt = Nearest(cols, r.Right), b = Nearest(rows, r.Bottom);
            _anchors[c] = new[] { l, r.Left - cols[l], t, r.Top - rows[t], rt, r.Right - cols[rt], b, r.Bottom - rows[b] };
        }

        int[] _rows, _cols;

        internal void LayoutGrid()
        {
            if (_inLayout || _initializing || _autoSize != AutoSizeEnum.Grid || Grid.Rows.Count == 0 || Grid.Columns.Count == 0) return;
            var area = DisplayRectangle;
            if (area.Width <= 0 || area.Height <= 0) return;
            _inLayout = true;
            try
            {
                if (!_bound)
                {
                    _rows = Lines(Grid.Rows, area.Height, true);
                    _cols = Lines(Grid.Columns, area.Width, true);
                    foreach (Control c in Controls) Bind(c, _rows, _cols);
                    _bound = true;
                    return;
                }
                _rows = Lines(Grid.Rows, area.Height, false);
                _cols = Lines(Grid.Columns, area.Width, false);
                foreach (Control c in Controls)
                {
                    if (!_anchors.TryGetValue(c, out var a)) { Bind(c, _rows, _cols); continue; }
                    int left = _cols[a[0]] + a[1], top = _rows[a[2]] + a[3];
                    int right = _cols[a[4]] + a[5], bottom = _rows[a[6]] + a[7];
                    c.SetBounds(left, top, Math.Max(0, right - left), Math.Max(0, bottom - top));
                }
            }
            finally { _inLayout = false; }
        }

        protected override void OnControlRemoved(ControlEventArgs e)
        {
            _anchors.Remove(e.Control);
            base.OnControlRemoved(e);
        }

        protected override void OnLayout(LayoutEventArgs levent)
        {
            base.OnLayout(levent);
            // A child the program has moved keeps its new place.
            if (_bound && !_inLayout && levent.AffectedControl is Control c && c.Parent == this && levent.AffectedProperty == "Bounds")
                Bind(c, _rows, _cols);
            LayoutGrid();
        }

        public void BeginInit() { _initializing = true; _bound = false; }
        public void EndInit() { _initializing = false; LayoutGrid(); }
    }
}
