// Stand-in for the ComponentOne print document model (C1.C1Preview): where pages are drawn. Text is measured
// and wrapped once with GDI+ (Text), then drawn on a System.Drawing Graphics (print, preview, images) or
// written to PDF with iTextSharp.LGPLv2.Core (standard Helvetica fonts, squeezed to the measured width).
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using Pdf = iTextSharp.text.pdf;
using PdfText = iTextSharp.text;

namespace C1.C1Preview
{
    internal abstract class Canvas
    {
        public abstract void FillRect(double x, double y, double w, double h, Color color);
        public abstract void Line(double x1, double y1, double x2, double y2, LineDef line);
        public abstract void Text(string s, Font font, Color color, double x, double top, double width);
        public abstract void Image(Image img, double x, double y, double w, double h);
        public abstract void PushClip(double x, double y, double w, double h);
        public abstract void PopClip();

        public void Box(double x, double y, double w, double h, LineDef l, LineDef t, LineDef r, LineDef b)
        {
            if (t != null) Line(x, y, x + w, y, t);
            if (b != null) Line(x, y + h, x + w, y + h, b);
            if (l != null) Line(x, y, x, y + h, l);
            if (r != null) Line(x + w, y, x + w, y + h, r);
        }
    }

    /// <summary>Text measuring and wrapping, in points.</summary>
    internal static class Text
    {
        private static readonly object Lock = new object();
        private static readonly Graphics Measure;
        internal static readonly StringFormat Format;

        static Text()
        {
            Measure = Graphics.FromImage(new Bitmap(1, 1));
            Measure.PageUnit = GraphicsUnit.Pixel;
            Format = (StringFormat)StringFormat.GenericTypographic.Clone();
            Format.FormatFlags |= StringFormatFlags.MeasureTrailingSpaces | StringFormatFlags.NoWrap;
        }

        public static double Width(string s, Font f)
        {
            if (string.IsNullOrEmpty(s)) return 0;
            s = s.Replace('\u0001', '9').Replace('\u0002', '9');
            lock (Lock)
            {
                var key = (f, s);
                if (Widths.TryGetValue(key, out var w)) return w;
                if (Widths.Count > 100000) Widths.Clear();
                return Widths[key] = Measure.MeasureString(s, Scaled(f), PointF.Empty, Format).Width;
            }
        }

        private static readonly Dictionary<(Font, string), double> Widths = new Dictionary<(Font, string), double>();

        private static readonly Dictionary<Font, Font> ScaledFonts = new Dictionary<Font, Font>();

        /// <summary>The font with its size in points given as pixels: drawn on a graphics scaled to points
        /// (Canvas pages are drawn with pixels scaled by dpi/72), it has its size in points.</summary>
        public static Font Scaled(Font f)
        {
            lock (ScaledFonts)
            {
                if (!ScaledFonts.TryGetValue(f, out var px)) ScaledFonts[f] = px = new Font(Family(f), f.SizeInPoints, f.Style, GraphicsUnit.Pixel);
                return px;
            }
        }

        private static FontFamily _helvetica;
        private static bool _helveticaLooked;

        // A font that is not installed (Tahoma, Arial...) is drawn with the Helvetica-metric font when there is one,
        // so that the pages look like the PDF, which uses Helvetica.
        private static FontFamily Family(Font f)
        {
            if (f.OriginalFontName == null || string.Equals(f.FontFamily.Name, f.OriginalFontName, StringComparison.OrdinalIgnoreCase)) return f.FontFamily;
            if (!_helveticaLooked)
            {
                _helveticaLooked = true;
                foreach (var name in new[] { "Liberation Sans", "Nimbus Sans", "Nimbus Sans L", "Arimo" })
                    if (new System.Drawing.Text.InstalledFontCollection().Families.Any(x => x.Name == name)) { _helvetica = new FontFamily(name); break; }
            }
            return _helvetica != null && _helvetica.IsStyleAvailable(f.Style) ? _helvetica : f.FontFamily;
        }

        public static double LineHeight(Font f) { var ff = Scaled(f).FontFamily; return f.SizeInPoints * ff.GetLineSpacing(f.Style) / (double)ff.GetEmHeight(f.Style); }
        public static double Ascent(Font f) { var ff = Scaled(f).FontFamily; return f.SizeInPoints * ff.GetCellAscent(f.Style) / (double)ff.GetEmHeight(f.Style); }

        /// <summary>Lines of the text: its own line breaks, then word wrapping to maxWidth (0: no wrapping).</summary>
        public static List<string> Wrap(string text, Font f, double maxWidth, bool wrap)
        {
            var lines = new List<string>();
            // page tags are measured as the numbers they become
            text = (text ?? "").Replace("[PageNo]", "\u0001").Replace("[PageCount]", "\u0002");
            foreach (var para in text.Replace("\r\n", "\n").Replace('\r', '\n').Split('\n'))
            {
                if (!wrap || maxWidth <= 0 || Width(para, f) <= maxWidth) { lines.Add(para); continue; }
                string cur = "";
                foreach (var word in para.Split(' '))
                {
                    string next = cur.Length == 0 ? word : cur + " " + word;
                    if (Width(next, f) <= maxWidth) { cur = next; continue; }
                    // a word wider than the line stays whole (the cell clips it)
                    if (cur.Length > 0) lines.Add(cur);
                    cur = word;
                }
                lines.Add(cur);
            }
            for (int i = 0; i < lines.Count; i++) lines[i] = lines[i].Replace("\u0001", "[PageNo]").Replace("\u0002", "[PageCount]");
            return lines;
        }

        public static void DrawLine(Canvas c, string s, Font f, Color color, AlignHorzEnum align, double x, double top, double width)
        {
            if (string.IsNullOrEmpty(s)) return;
            double w = Width(s, f);
            if (w <= width && align == AlignHorzEnum.Center) x += (width - w) / 2;
            else if (w <= width && align == AlignHorzEnum.Right) x += width - w;
            c.Text(s, f, color, x, top, w);
        }
    }

    internal class GdiCanvas : Canvas
    {
        private readonly Graphics _g;
        private readonly Stack<GraphicsState> _clips = new Stack<GraphicsState>();
        public GdiCanvas(Graphics g) { _g = g; }

        public override void FillRect(double x, double y, double w, double h, Color color)
        {
            using (var b = new SolidBrush(color)) _g.FillRectangle(b, (float)x, (float)y, (float)w, (float)h);
        }

        public override void Line(double x1, double y1, double x2, double y2, LineDef line)
        {
            double width = line.WidthPoints(UnitTypeEnum.Point);
            if (width <= 0 || line.Color.A == 0) return;
            using (var p = new Pen(line.Color, (float)width) { DashStyle = line.DashStyle })
                _g.DrawLine(p, (float)x1, (float)y1, (float)x2, (float)y2);
        }

        public override void Text(string s, Font font, Color color, double x, double top, double width)
        {
            using (var b = new SolidBrush(color)) _g.DrawString(s, C1.C1Preview.Text.Scaled(font), b, (float)x, (float)top, C1.C1Preview.Text.Format);
        }

        public override void Image(Image img, double x, double y, double w, double h)
        {
            if (w > 0 && h > 0) _g.DrawImage(img, (float)x, (float)y, (float)w, (float)h);
        }

        public override void PushClip(double x, double y, double w, double h)
        {
            _clips.Push(_g.Save());
            _g.IntersectClip(new RectangleF((float)x, (float)y, (float)w, (float)h));
        }

        public override void PopClip() => _g.Restore(_clips.Pop());
    }

    /// <summary>Writes the pages to a PDF file: text with the standard fonts, lines, fills and images.</summary>
    internal class PdfCanvas : Canvas
    {
        private readonly Pdf.PdfContentByte _cb;
        private readonly float _pageH;
        private static readonly Dictionary<string, Pdf.BaseFont> Fonts = new Dictionary<string, Pdf.BaseFont>();
        private readonly Dictionary<Image, PdfText.Image> _images;

        private PdfCanvas(Pdf.PdfContentByte cb, float pageH, Dictionary<Image, PdfText.Image> images) { _cb = cb; _pageH = pageH; _images = images; }

        public static void Write(C1PrintDocument doc, string fileName)
        {
            doc.Generate();
            var pages = doc.Pages;
            var images = new Dictionary<Image, PdfText.Image>();
            using (var fs = new FileStream(fileName, FileMode.Create, FileAccess.Write))
            {
                var first = pages[0].Size;
                var pdf = new PdfText.Document(new PdfText.Rectangle(first.Width, first.Height), 0, 0, 0, 0);
                var writer = Pdf.PdfWriter.GetInstance(pdf, fs);
                if (!string.IsNullOrEmpty(doc.DocumentInfo.Title)) pdf.AddTitle(doc.DocumentInfo.Title);
                if (!string.IsNullOrEmpty(doc.DocumentInfo.Author)) pdf.AddAuthor(doc.DocumentInfo.Author);
                pdf.Open();
                for (int i = 0; i < pages.Count; i++)
                {
                    if (i > 0)
                    {
                        pdf.SetPageSize(new PdfText.Rectangle(pages[i].Size.Width, pages[i].Size.Height));
                        pdf.NewPage();
                    }
                    writer.PageEmpty = false;
                    pages[i].Draw(new PdfCanvas(writer.DirectContent, pages[i].Size.Height, images), i, pages.Count);
                }
                pdf.Close();
            }
        }

        private static Pdf.BaseFont FontFor(Font f)
        {
            string name = f.Bold ? (f.Italic ? Pdf.BaseFont.HELVETICA_BOLDOBLIQUE : Pdf.BaseFont.HELVETICA_BOLD)
                                 : (f.Italic ? Pdf.BaseFont.HELVETICA_OBLIQUE : Pdf.BaseFont.HELVETICA);
            lock (Fonts)
            {
                if (!Fonts.TryGetValue(name, out var bf)) Fonts[name] = bf = Pdf.BaseFont.CreateFont(name, Pdf.BaseFont.CP1252, Pdf.BaseFont.NOT_EMBEDDED);
                return bf;
            }
        }

        private float Y(double y) => (float)(_pageH - y);

        public override void FillRect(double x, double y, double w, double h, Color color)
        {
            _cb.SaveState();
            _cb.SetRgbColorFill(color.R, color.G, color.B);
            _cb.Rectangle((float)x, Y(y + h), (float)w, (float)h);
            _cb.Fill();
            _cb.RestoreState();
        }

        public override void Line(double x1, double y1, double x2, double y2, LineDef line)
        {
            double width = line.WidthPoints(UnitTypeEnum.Point);
            if (width <= 0 || line.Color.A == 0) return;
            _cb.SaveState();
            _cb.SetRgbColorStroke(line.Color.R, line.Color.G, line.Color.B);
            _cb.SetLineWidth((float)width);
            if (line.DashStyle == DashStyle.Dash) _cb.SetLineDash((float)(3 * width), (float)(2 * width), 0);
            else if (line.DashStyle == DashStyle.Dot) _cb.SetLineDash((float)width, (float)width, 0);
            _cb.MoveTo((float)x1, Y(y1));
            _cb.LineTo((float)x2, Y(y2));
            _cb.Stroke();
            _cb.RestoreState();
        }

        public override void Text(string s, Font font, Color color, double x, double top, double width)
        {
            var bf = FontFor(font);
            float size = font.SizeInPoints;
            float natural = bf.GetWidthPoint(s, size);
            _cb.SaveState();
            _cb.BeginText();
            _cb.SetFontAndSize(bf, size);
            _cb.SetRgbColorFill(color.R, color.G, color.B);
            if (natural > width && natural > 0) _cb.SetHorizontalScaling((float)(100 * width / natural));
            _cb.SetTextMatrix((float)x, Y(top + C1.C1Preview.Text.Ascent(font)));
            _cb.ShowText(s);
            _cb.EndText();
            if ((font.Style & FontStyle.Underline) != 0)
            {
                _cb.SetRgbColorStroke(color.R, color.G, color.B);
                _cb.SetLineWidth(size / 15f);
                float uy = Y(top + C1.C1Preview.Text.Ascent(font) + size / 8f);
                _cb.MoveTo((float)x, uy);
                _cb.LineTo((float)(x + Math.Min(width, natural)), uy);
                _cb.Stroke();
            }
            _cb.RestoreState();
        }

        public override void Image(Image img, double x, double y, double w, double h)
        {
            if (w <= 0 || h <= 0) return;
            if (!_images.TryGetValue(img, out var pi))
            {
                using (var ms = new MemoryStream())
                {
                    using (var copy = new Bitmap(img)) copy.Save(ms, ImageFormat.Png);
                    pi = PdfText.Image.GetInstance(ms.ToArray());
                }
                _images[img] = pi;
            }
            _cb.AddImage(pi, (float)w, 0, 0, (float)h, (float)x, Y(y + h));
        }

        public override void PushClip(double x, double y, double w, double h)
        {
            _cb.SaveState();
            _cb.Rectangle((float)x, Y(y + h), (float)w, (float)h);
            _cb.Clip();
            _cb.NewPath();
        }

        public override void PopClip() => _cb.RestoreState();
    }
}
