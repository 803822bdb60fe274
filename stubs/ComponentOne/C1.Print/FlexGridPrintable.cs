// Stand-in for the ComponentOne grid print adapter (C1.Win.C1FlexGrid.C1FlexGridPrintable), written from the
// program's calls (019 CGridPrinter, frmGraph): it turns the visible rows and columns of a C1FlexGrid into a
// C1.C1Preview.RenderTable with the grid's texts, fonts, colours and alignment, fixed rows repeated on each page.
using System;
using System.Drawing;
using System.Linq;
using System.Reflection;
using C1.C1Preview;

namespace C1.Win.C1FlexGrid
{
    public enum WrapTextEnum { NoWrap, Wrap }
    public enum FillEmptyEnum { None, Fill }

    [Flags]
    public enum PageBreaksEnum { None = 0, Horizontal = 1, Vertical = 2 }

    [Flags]
    public enum PrintGridFlags { None = 0, FitToPageWidth = 1, FitToPage = 2, ShowPageSetupDialog = 4, ShowPreviewDialog = 8 }

    public class GridPageSettings
    {
        /// <summary>Margins in hundredths of an inch.</summary>
        public System.Drawing.Printing.Margins Margins { get; set; } = new System.Drawing.Printing.Margins(40, 40, 40, 40);
    }

    public class GridPrintInfo
    {
        public WrapTextEnum WrapText { get; set; } = WrapTextEnum.NoWrap;
        public FillEmptyEnum FillAreaWidth { get; set; } = FillEmptyEnum.None;
        public bool ShowProgressForm { get; set; }
        public bool RepeatFixedRows { get; set; } = true;
        public PageBreaksEnum PageBreak { get; set; } = PageBreaksEnum.Horizontal | PageBreaksEnum.Vertical;
        public GridPageSettings PageSettings { get; set; } = new GridPageSettings();
    }

    public class GridPrintParameters
    {
        public PrintGridFlags PrintGridFlags { get; set; }
    }

    /// <summary>A grid printed as a render table; it shows the data of the grid it was made from.</summary>
    public class C1FlexGridPrintable : C1FlexGrid
    {
        private static readonly MethodInfo StyleDisplay = typeof(C1FlexGrid).GetMethod("GetCellStyleDisplay", BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public);

        public C1FlexGridPrintable(C1FlexGrid grid)
        {
            Source = grid is C1FlexGridPrintable p ? p.Source : grid;
        }

        internal C1FlexGrid Source { get; }
        public GridPrintInfo PrintInfo { get; } = new GridPrintInfo();
        public GridPrintParameters PrintParameters { get; } = new GridPrintParameters();
        public bool HideZeroOnPrint { get; set; }

        private static CellStyle DisplayStyle(C1FlexGrid g, int r, int c)
        {
            try { if (StyleDisplay != null) return (CellStyle)StyleDisplay.Invoke(g, new object[] { r, c }); }
            catch (TargetInvocationException) { }
            return g.GetCellStyle(r, c) ?? g.Rows[r].Style ?? g.Cols[c].Style ?? (r < g.Rows.Fixed ? g.Styles.Fixed : g.Styles.Normal);
        }

        /// <summary>The table of the grid for the document; Nothing when the grid is wider than the page and may be
        /// broken across pages (the caller then turns the page and asks again without page breaks).</summary>
        public RenderTable PrepareTable(C1PrintDocument doc)
        {
            var g = Source;
            var ps = doc.PageLayout.PageSettings;
            var paper = ps.PaperSizePoints(doc.DefaultUnit);
            double pageW = paper.Width - ps.LeftMargin.ToPoints(doc.DefaultUnit, paper.Width, paper.Width) - ps.RightMargin.ToPoints(doc.DefaultUnit, paper.Width, paper.Width);

            var cols = Enumerable.Range(0, g.Cols.Count).Where(c => g.Cols[c].Visible && g.Cols[c].WidthDisplay > 0).ToList();
            var rows = Enumerable.Range(0, g.Rows.Count).Where(r => g.Rows[r].IsVisible).ToList();
            // a fixed column left empty (row selector) is not printed
            cols = cols.Where(c => c >= g.Cols.Fixed || rows.Any(r => g.GetDataDisplay(r, c).Length > 0)).ToList();

            var widths = cols.Select(c => g.Cols[c].WidthDisplay * 0.75).ToList();
            double total = widths.Sum();
            double scale = 1;
            if (total > 0)
            {
                if (PrintInfo.FillAreaWidth == FillEmptyEnum.Fill) scale = pageW / total;
                else if (total > pageW)
                {
                    if ((PrintInfo.PageBreak & PageBreaksEnum.Horizontal) != 0 && !ps.Landscape && (PrintParameters.PrintGridFlags & PrintGridFlags.FitToPageWidth) == 0)
                        return null;
                    scale = pageW / total;
                }
            }
            double fontScale = Math.Min(1, scale);

            var t = new RenderTable(doc);
            t.Width = new Unit(total * scale, UnitTypeEnum.Point);
            t.Style.GridLines.All = new LineDef(new Unit(0.5, UnitTypeEnum.Point), Color.DarkGray);
            t.CellStyle.Padding.Left = new Unit(2, UnitTypeEnum.Point);
            t.CellStyle.Padding.Right = new Unit(2, UnitTypeEnum.Point);
            t.CellStyle.Padding.Top = new Unit(1, UnitTypeEnum.Point);
            t.CellStyle.Padding.Bottom = new Unit(1, UnitTypeEnum.Point);
            t.CellStyle.WordWrap = PrintInfo.WrapText == WrapTextEnum.Wrap;
            t.Cols.Count = cols.Count;
            for (int i = 0; i < cols.Count; i++) t.Cols[i].Width = new Unit(widths[i] * scale, UnitTypeEnum.Point);
            if (PrintInfo.RepeatFixedRows) t.HeaderRows = rows.Count(r => r < g.Rows.Fixed);

            for (int i = 0; i < rows.Count; i++)
            {
                int r = rows[i];
                bool isFixed = r < g.Rows.Fixed;
                for (int j = 0; j < cols.Count; j++)
                {
                    int c = cols[j];
                    var cell = t.Cells[i, j];
                    cell.Text = CellText(g, r, c, isFixed);
                    var st = DisplayStyle(g, r, c);
                    if (st == null) continue;
                    var f = st.Font;
                    cell.Style.Font = fontScale < 1 ? new Font(f.FontFamily, Math.Max(5f, (float)(f.SizeInPoints * fontScale)), f.Style, GraphicsUnit.Point) : f;
                    cell.Style.TextColor = st.ForeColor;
                    var back = st.BackColor;
                    if (isFixed) cell.Style.BackColor = Color.Gainsboro;
                    else if (back.A > 0 && back.ToArgb() != Color.White.ToArgb() && back.ToArgb() != SystemColors.Window.ToArgb()) cell.Style.BackColor = back;
                    cell.Style.TextAlignHorz = Horz(st.TextAlign, g.GetData(r, c));
                    var img = g.GetCellImage(r, c);
                    if (img != null)
                    {
                        cell.Style.BackgroundImage = img;
                        cell.Style.BackgroundImageAlign.AlignHorz = ImageAlignHorzEnum.Left;
                    }
                }
            }
            return t;
        }

        private string CellText(C1FlexGrid g, int r, int c, bool isFixed)
        {
            if (!isFixed)
            {
                var check = g.GetCellCheck(r, c);
                if (check == CheckEnum.Checked || check == CheckEnum.TSChecked) return "X";
                if (check != CheckEnum.None) return "";
                var v = g.GetData(r, c);
                if (v is bool b) return b ? "X" : "";
                if (HideZeroOnPrint && v != null && !(v is string) && v is IConvertible conv)
                {
                    try { if (conv.ToDouble(System.Globalization.CultureInfo.InvariantCulture) == 0) return ""; }
                    catch (Exception) { }
                }
            }
            return g.GetDataDisplay(r, c);
        }

        private static AlignHorzEnum Horz(TextAlignEnum a, object value)
        {
            switch (a)
            {
                case TextAlignEnum.LeftTop: case TextAlignEnum.LeftCenter: case TextAlignEnum.LeftBottom: return AlignHorzEnum.Left;
                case TextAlignEnum.CenterTop: case TextAlignEnum.CenterCenter: case TextAlignEnum.CenterBottom: return AlignHorzEnum.Center;
                case TextAlignEnum.RightTop: case TextAlignEnum.RightCenter: case TextAlignEnum.RightBottom: return AlignHorzEnum.Right;
                default:
                    return value is IConvertible && !(value is string) && !(value is bool) && !(value is DateTime) ? AlignHorzEnum.Right : AlignHorzEnum.Left;
            }
        }
    }
}
