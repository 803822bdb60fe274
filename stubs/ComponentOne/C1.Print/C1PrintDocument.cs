// Stand-in for the ComponentOne print document (C1.C1Preview.C1PrintDocument), written from the program's calls:
// a body of render objects laid out into pages (Layout.cs), printed through System.Drawing.Printing, drawn
// for the preview and exported to PDF (iTextSharp.LGPLv2.Core) or to page images.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Imaging;
using System.Drawing.Printing;
using System.IO;

namespace C1.C1Preview
{
    public class DocumentInfo
    {
        public string Title { get; set; }
        public string Author { get; set; }
        public string Subject { get; set; }
        public string Creator { get; set; }
    }

    /// <summary>Paper size, orientation and margins of a page layout.</summary>
    public class C1PageSettings
    {
        public C1PageSettings() { }

        public C1PageSettings(bool landscape, Unit width, Unit height, Unit leftMargin, Unit topMargin, Unit rightMargin, Unit bottomMargin,
            PaperSourceKind paperSource, int paperSourceRawKind, string paperSourceName, PrinterResolutionKind resolution, int resolutionX, int resolutionY)
        {
            Landscape = landscape; Width = width; Height = height;
            LeftMargin = leftMargin; TopMargin = topMargin; RightMargin = rightMargin; BottomMargin = bottomMargin;
        }

        public bool Landscape { get; set; }
        public PaperKind PaperKind { get; set; } = PaperKind.A4;
        public Unit Width { get; set; }
        public Unit Height { get; set; }
        public Unit LeftMargin { get; set; } = "10mm";
        public Unit TopMargin { get; set; } = "10mm";
        public Unit RightMargin { get; set; } = "10mm";
        public Unit BottomMargin { get; set; } = "10mm";

        /// <summary>Takes paper, orientation and margins from a printer's page settings.</summary>
        public void AssignFrom(PageSettings ps)
        {
            if (ps == null) return;
            try
            {
                Landscape = ps.Landscape;
                PaperKind = ps.PaperSize.Kind;
                Width = new Unit(ps.PaperSize.Width, UnitTypeEnum.InHs);
                Height = new Unit(ps.PaperSize.Height, UnitTypeEnum.InHs);
                LeftMargin = new Unit(ps.Margins.Left, UnitTypeEnum.InHs);
                RightMargin = new Unit(ps.Margins.Right, UnitTypeEnum.InHs);
                TopMargin = new Unit(ps.Margins.Top, UnitTypeEnum.InHs);
                BottomMargin = new Unit(ps.Margins.Bottom, UnitTypeEnum.InHs);
            }
            catch (InvalidPrinterException) { }
        }

        internal C1PageSettings Copy() => (C1PageSettings)MemberwiseClone();

        /// <summary>Paper size in points, turned for landscape.</summary>
        internal SizeF PaperSizePoints(UnitTypeEnum def)
        {
            double w, h;
            if (!Width.IsEmpty && !Height.IsEmpty) { w = Width.ToPoints(def, 0, 0); h = Height.ToPoints(def, 0, 0); }
            else
            {
                switch (PaperKind)
                {
                    case PaperKind.Letter: w = 612; h = 792; break;
                    case PaperKind.Legal: w = 612; h = 1008; break;
                    case PaperKind.A3: w = 841.89; h = 1190.55; break;
                    case PaperKind.A5: w = 419.53; h = 595.28; break;
                    default: w = 595.28; h = 841.89; break;
                }
            }
            if (Landscape != (w > h)) { var t = w; w = h; h = t; }
            return new SizeF((float)w, (float)h);
        }
    }

    public class PageLayout
    {
        public C1PageSettings PageSettings { get; set; }
        public RenderObject PageHeader { get; set; }
        public RenderObject PageFooter { get; set; }
    }

    public class PageLayouts
    {
        internal PageLayouts() { Default = new PageLayout { PageSettings = new C1PageSettings() }; }
        public PageLayout Default { get; set; }
        public PageLayout FirstPage { get; set; }
        public PageLayout LastPage { get; set; }
    }

    public class PageEventArgs : EventArgs
    {
        public PageEventArgs(int pageIndex) { PageIndex = pageIndex; }
        public int PageIndex { get; }
    }

    public delegate void PageEventHandler(C1PrintDocument sender, PageEventArgs e);

    public class C1PrintDocument : Component
    {
        private List<Layout.Page> _pages;

        public C1PrintDocument()
        {
            Style = new Style { Font = new Font("Arial", 10f) };
            Body = new RenderArea(this);
            PageLayouts = new PageLayouts();
            DocumentInfo = new DocumentInfo();
        }

        public Style Style { get; }
        public RenderArea Body { get; }
        public PageLayouts PageLayouts { get; }
        public PageLayout PageLayout => PageLayouts.Default;
        public DocumentInfo DocumentInfo { get; }
        public UnitTypeEnum DefaultUnit { get; set; } = UnitTypeEnum.Inch;
        public bool DisableUserReflow { get; set; }

        /// <summary>Raised each time the layout starts a new page.</summary>
        public event PageEventHandler PageChanged;

        internal void OnPageChanged(int index) => PageChanged?.Invoke(this, new PageEventArgs(index));

        /// <summary>Lays the body out into pages.</summary>
        public void Generate() => _pages = new Layout(this).Paginate();

        public bool IsGenerated => _pages != null;

        public int PageCount
        {
            get { if (_pages == null) Generate(); return _pages.Count; }
        }

        /// <summary>Removes all content; page settings stay.</summary>
        public void Clear()
        {
            Body.Children.Clear();
            _pages = null;
        }

        internal List<Layout.Page> Pages { get { if (_pages == null) Generate(); return _pages; } }

        internal SizeF PageSize(int index) => Pages[index].Size;

        /// <summary>Draws page index (0-based) on a graphics whose origin is the paper's top left corner.</summary>
        public void DrawPage(Graphics g, int index)
        {
            // drawn in points: pixels scaled by dpi/72 (libgdiplus places text wrongly with PageUnit Point)
            var state = g.Save();
            g.PageUnit = GraphicsUnit.Pixel;
            g.ScaleTransform(g.DpiX / 72f, g.DpiY / 72f);
            Pages[index].Draw(new GdiCanvas(g), index, Pages.Count);
            g.Restore(state);
        }

        /// <summary>One page as a bitmap at the given resolution.</summary>
        public Bitmap RenderPageImage(int index, float dpi)
        {
            var size = Pages[index].Size;
            var bmp = new Bitmap(Math.Max(1, (int)(size.Width / 72f * dpi)), Math.Max(1, (int)(size.Height / 72f * dpi)));
            bmp.SetResolution(dpi, dpi);
            using (var g = Graphics.FromImage(bmp))
            {
                g.Clear(Color.White);
                g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias;
                g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias;
                DrawPage(g, index);
            }
            return bmp;
        }

        /// <summary>A PrintDocument that prints the pages of this document.</summary>
        public PrintDocument CreatePrintDocument()
        {
            var pd = new PrintDocument { DocumentName = DocumentInfo.Title ?? "" };
            int next = 0;
            pd.BeginPrint += (s, e) =>
            {
                Generate();
                next = 0;
                if (pd.PrinterSettings.PrintRange == PrintRange.SomePages) next = Math.Max(0, pd.PrinterSettings.FromPage - 1);
            };
            pd.QueryPageSettings += (s, e) =>
            {
                if (next < Pages.Count) e.PageSettings.Landscape = Pages[next].Size.Width > Pages[next].Size.Height;
            };
            pd.PrintPage += (s, e) =>
            {
                // The printer's graphics starts at its hard margin; the page is drawn from the paper's corner.
                var g = e.Graphics;
                g.PageUnit = GraphicsUnit.Pixel;
                if (!pd.OriginAtMargins && !(pd.PrintController is PreviewPrintController))
                    g.TranslateTransform(-e.PageSettings.HardMarginX * g.DpiX / 100f, -e.PageSettings.HardMarginY * g.DpiY / 100f);
                DrawPage(g, next);
                next++;
                int last = pd.PrinterSettings.PrintRange == PrintRange.SomePages ? Math.Min(Pages.Count, pd.PrinterSettings.ToPage) : Pages.Count;
                e.HasMorePages = next < last;
            };
            return pd;
        }

        public void Print() => Print(new PrinterSettings());

        /// <summary>Prints every page on the printer of the settings (copies and page range included).</summary>
        public void Print(PrinterSettings printerSettings)
        {
            using (var pd = CreatePrintDocument())
            {
                if (printerSettings != null) pd.PrinterSettings = printerSettings;
                pd.PrintController = new StandardPrintController();
                pd.Print();
            }
        }

        /// <summary>Writes the document to a file whose extension gives the format: .pdf, or one image per page
        /// (.png, .jpg, .bmp, .gif, .tif; pages after the first get "_2", "_3"... before the extension).</summary>
        public void Export(string fileName)
        {
            string ext = Path.GetExtension(fileName).ToLowerInvariant();
            if (ext == ".pdf" || ext == "") { PdfCanvas.Write(this, fileName); return; }
            ImageFormat fmt;
            switch (ext)
            {
                case ".png": fmt = ImageFormat.Png; break;
                case ".jpg": case ".jpeg": fmt = ImageFormat.Jpeg; break;
                case ".bmp": fmt = ImageFormat.Bmp; break;
                case ".gif": fmt = ImageFormat.Gif; break;
                case ".tif": case ".tiff": fmt = ImageFormat.Tiff; break;
                default: throw new NotSupportedException("Format d'export non pris en charge : " + ext);
            }
            for (int i = 0; i < PageCount; i++)
            {
                string name = i == 0 ? fileName : Path.Combine(Path.GetDirectoryName(fileName) ?? "", Path.GetFileNameWithoutExtension(fileName) + "_" + (i + 1) + ext);
                using (var bmp = RenderPageImage(i, 150)) bmp.Save(name, fmt);
            }
        }

        public void Export(string fileName, bool showOptions) => Export(fileName);
    }
}
