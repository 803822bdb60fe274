// Stand-in for the ComponentOne print document model (C1.C1Preview): the page layout engine.
// Each render object becomes a list of horizontal bands (a text line, a table row, an image...) with the
// frames (backgrounds, borders) around them; pages are filled band by band, breaking only where the rows'
// PageBreakBehavior and the objects' SplitVertBehavior allow it. Lengths are in points.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;

namespace C1.C1Preview
{
    internal class Layout
    {
        internal class Ctx { public int PageNo, PageCount; }

        internal class Frame
        {
            public double X, W;
            public Color Back = Color.Transparent;
            public LineDef Left, Top, Right, Bottom;
        }

        internal class Band
        {
            public double H;
            public bool Spacer, ForceBreak, BeforeOk = true, AfterOk = true;
            public List<Frame> Frames;
            public List<Band> Repeat;   // header rows drawn again when this band starts a page
            public Action<Canvas, double, double, Ctx> Draw;   // canvas, origin x, top y, page
        }

        internal class Page
        {
            public SizeF Size;
            public double Left, Top, Bottom;
            public List<Band> Header, Body, Footer, LastFooter;

            public void Draw(Canvas c, int index, int count)
            {
                var ctx = new Ctx { PageNo = index + 1, PageCount = count };
                double y = Top;
                DrawStack(c, Header, Left, y, ctx);
                DrawStack(c, Body, Left, y + Sum(Header), ctx);
                var footer = index == count - 1 && LastFooter != null ? LastFooter : Footer;
                DrawStack(c, footer, Left, Size.Height - Bottom - Sum(footer), ctx);
            }
        }

        private readonly C1PrintDocument _doc;
        private readonly UnitTypeEnum _du;
        private double _pageW;

        internal Layout(C1PrintDocument doc) { _doc = doc; _du = doc.DefaultUnit; }

        internal static double Sum(List<Band> bands) => bands == null ? 0 : bands.Sum(b => b.H);

        private double Pt(Unit u, double parent) => u.IsEmpty || u.IsAuto ? 0 : u.ToPoints(_du, parent, _pageW);

        // ---- pages ----

        internal List<Page> Paginate()
        {
            var ps = _doc.PageLayout.PageSettings ?? new C1PageSettings();
            var size = ps.PaperSizePoints(_du);
            double ml = Pt(ps.LeftMargin, size.Width), mr = Pt(ps.RightMargin, size.Width);
            double mt = Pt(ps.TopMargin, size.Height), mb = Pt(ps.BottomMargin, size.Height);
            double w = Math.Max(10, size.Width - ml - mr);
            _pageW = w;
            var header = Build(_doc.PageLayout.PageHeader, 0, w, null, null);
            var footer = Build(_doc.PageLayout.PageFooter, 0, w, null, null);
            var last = _doc.PageLayouts.LastPage?.PageFooter != null ? Build(_doc.PageLayouts.LastPage.PageFooter, 0, w, null, null) : null;
            double avail = Math.Max(20, size.Height - mt - mb - Sum(header) - Math.Max(Sum(footer), Sum(last)));
            var bands = Build(_doc.Body, 0, w, null, null);

            var pages = new List<Page>();
            Page NewPage(List<Band> body)
            {
                var p = new Page { Size = size, Left = ml, Top = mt, Bottom = mb, Header = header, Footer = footer, LastFooter = last, Body = body };
                pages.Add(p);
                _doc.OnPageChanged(pages.Count - 1);
                return p;
            }

            var cur = new List<Band>();
            double y = 0;
            bool continued = false;   // page started because the previous one was full: no leading spacing
            foreach (var b in bands)
            {
                bool overflow = y + b.H > avail && cur.Any(x => !x.Spacer);
                if ((b.ForceBreak && cur.Any(x => !x.Spacer)) || overflow)
                {
                    continued = !b.ForceBreak;
                    int k = cur.Count;
                    if (overflow && !b.ForceBreak && !(cur[cur.Count - 1].AfterOk && b.BeforeOk))
                    {
                        // move back to the last place where a break is allowed
                        for (int j = cur.Count - 1; j > 0; j--)
                            if (cur[j - 1].AfterOk && cur[j].BeforeOk && !cur[j].ForceBreak) { k = j; break; }
                    }
                    var moved = cur.Skip(k).SkipWhile(x => x.Spacer && continued).ToList();
                    NewPage(cur.Take(k).ToList());
                    cur = moved;
                    var head = (cur.FirstOrDefault() ?? b).Repeat;
                    if (head != null) cur.InsertRange(0, head);
                    // bands kept together that do not fit on a whole page are cut where the page is full
                    while (Sum(cur) > avail && cur.Count > 1)
                    {
                        double acc = 0;
                        int m = 0;
                        while (m < cur.Count && acc + cur[m].H <= avail) acc += cur[m++].H;
                        m = Math.Max(1, m);
                        var rest = cur.Skip(m).SkipWhile(x => x.Spacer).ToList();
                        NewPage(cur.Take(m).ToList());
                        if (rest.Count > 0 && rest[0].Repeat != null) rest.InsertRange(0, rest[0].Repeat);
                        cur = rest;
                    }
                    y = Sum(cur);
                }
                if (b.Spacer && continued && cur.Count == 0) continue;
                cur.Add(b);
                y += b.H;
            }
            NewPage(cur);
            return pages;
        }

        /// <summary>Draws bands one under the other, with the frames around them.</summary>
        internal static void DrawStack(Canvas c, List<Band> bands, double x0, double y0, Ctx ctx)
        {
            if (bands == null || bands.Count == 0) return;
            var tops = new double[bands.Count];
            double y = y0;
            for (int i = 0; i < bands.Count; i++) { tops[i] = y; y += bands[i].H; }
            var frames = new List<Frame>();
            var extent = new Dictionary<Frame, double[]>();
            for (int i = 0; i < bands.Count; i++)
                foreach (var f in bands[i].Frames ?? new List<Frame>())
                {
                    if (!extent.TryGetValue(f, out var e)) { extent[f] = e = new[] { tops[i], tops[i] }; frames.Add(f); }
                    e[1] = tops[i] + bands[i].H;
                }
            foreach (var f in frames)
                if (f.Back.A > 0) c.FillRect(x0 + f.X, extent[f][0], f.W, extent[f][1] - extent[f][0], f.Back);
            for (int i = 0; i < bands.Count; i++) bands[i].Draw?.Invoke(c, x0, tops[i], ctx);
            foreach (var f in frames)
                c.Box(x0 + f.X, extent[f][0], f.W, extent[f][1] - extent[f][0], f.Left, f.Top, f.Right, f.Bottom);
        }

        // ---- objects ----

        private static Band Spacer(double h, List<Frame> frames) => new Band { H = h, Spacer = true, Frames = frames };

        /// <summary>The bands of an object placed at x (from the content's left) in a space of width avail.</summary>
        internal List<Band> Build(RenderObject ro, double x, double avail, List<Frame> outer, FlowAlignEnum? parentFlow, double parentH = -1)
        {
            var result = new List<Band>();
            if (ro == null) return result;
            var st = ro.Style;
            double spL = Pt(st.Side(o => o.Left, true), avail), spR = Pt(st.Side(o => o.Right, true), avail);
            double spT = Pt(st.Side(o => o.Top, true), avail), spB = Pt(st.Side(o => o.Bottom, true), avail);
            double room = Math.Max(0, avail - spL - spR);
            double padL = Pt(st.Side(o => o.Left, false), room), padR = Pt(st.Side(o => o.Right, false), room);
            double padT = Pt(st.Side(o => o.Top, false), room), padB = Pt(st.Side(o => o.Bottom, false), room);

            double w = room;
            bool autoW = ro.Width.IsAuto || (ro.Width.IsEmpty && ro is RenderImage);
            if (!ro.Width.IsEmpty && !ro.Width.IsAuto) w = Pt(ro.Width, avail);
            double fixedH = ro.Height.IsEmpty || ro.Height.IsAuto ? -1 : Pt(ro.Height, parentH >= 0 ? parentH : avail);

            TableGeometry table = null;
            if (ro is RenderTable rt) { table = MeasureTable(rt, autoW ? (double?)null : w - padL - padR, room - padL - padR); if (autoW) w = table.Width + padL + padR; }
            else if (autoW && ro is RenderText tx) w = Math.Min(room, Text.Width(Tag(tx.Text, null), st.Font) + padL + padR + 1);
            else if (autoW && ro is RenderImage im && im.Image != null)
            {
                double iw = im.Image.Width * 72.0 / Math.Max(1, im.Image.HorizontalResolution), ih = im.Image.Height * 72.0 / Math.Max(1, im.Image.VerticalResolution);
                w = fixedH > 0 ? iw * fixedH / ih : Math.Min(room, iw);
                if (fixedH < 0) fixedH = ih * w / iw;
            }
            var flow = st.OwnFlowAlign ?? parentFlow ?? FlowAlignEnum.Near;
            double ox = x + spL + (flow == FlowAlignEnum.Center ? (room - w) / 2 : flow == FlowAlignEnum.Far ? room - w : 0);
            double inner = Math.Max(0, w - padL - padR);

            var frames = outer ?? new List<Frame>();
            var back = st.OwnBackColor;
            LineDef bl = st.Border(b => b.Left), bt = st.Border(b => b.Top), br = st.Border(b => b.Right), bb = st.Border(b => b.Bottom);
            if ((back.HasValue && back.Value.A > 0) || bl != null || bt != null || br != null || bb != null)
                frames = new List<Frame>(frames) { new Frame { X = ox, W = w, Back = back ?? Color.Transparent, Left = bl, Top = bt, Right = br, Bottom = bb } };

            var content = new List<Band>();
            if (table != null) content = TableBands((RenderTable)ro, table, ox + padL, frames);
            else if (ro is RenderText text)
            {
                var font = st.Font; var color = st.TextColor; var align = st.TextAlignHorz;
                var lines = Text.Wrap(text.Text ?? "", font, inner, st.WordWrap);
                double lh = Text.LineHeight(font);
                foreach (var line in lines)
                {
                    string l = line;
                    content.Add(new Band { H = lh, Frames = frames, Draw = (c, x0, y, ctx) => Text.DrawLine(c, Tag(l, ctx), font, color, align, x0 + ox + padL, y, inner) });
                }
            }
            else if (ro is RenderImage img)
            {
                double ih = fixedH >= 0 ? Math.Max(0, fixedH - padT - padB) : (img.Image == null ? 0 : inner * img.Image.Height / Math.Max(1.0, img.Image.Width));
                var image = img.Image;
                content.Add(new Band { H = ih, Frames = frames, Draw = (c, x0, y, ctx) => { if (image != null) c.Image(image, x0 + ox + padL, y, inner, ih); } });
            }
            else if (ro.Children.Count > 0 || ro is RenderArea)
            {
                bool absolute = fixedH >= 0 || ro.Children.Any(ch => !ch.X.IsEmpty || !ch.Y.IsEmpty);
                if (absolute)
                {
                    double innerH = fixedH >= 0 ? Math.Max(0, fixedH - padT - padB) : -1;
                    var placed = ro.Children.Select(ch => new { Y = Pt(ch.Y, inner), Bands = Build(ch, ox + padL + Pt(ch.X, inner), inner - Pt(ch.X, inner), null, st.OwnFlowAlignChildren, innerH) }).ToList();
                    double h = fixedH >= 0 ? Math.Max(0, fixedH - padT - padB) : placed.Select(p => p.Y + Sum(p.Bands)).DefaultIfEmpty(0).Max();
                    content.Add(new Band { H = h, Frames = frames, Draw = (c, x0, y, ctx) => { foreach (var p in placed) DrawStack(c, p.Bands, x0, y + p.Y, ctx); } });
                }
                else
                    foreach (var ch in ro.Children) content.AddRange(Build(ch, ox + padL, inner, frames, st.OwnFlowAlignChildren));
            }

            if (fixedH >= 0 && table == null && content.Count > 1)
            {
                // a fixed height keeps the object in one piece
                var parts = content;
                content = new List<Band> { new Band { H = Math.Max(0, fixedH - padT - padB), Frames = frames, Draw = (c, x0, y, ctx) => DrawStack(c, parts, x0, y, ctx) } };
            }
            if (padT > 0) content.Insert(0, new Band { H = padT, Frames = frames });
            if (padB > 0) content.Add(new Band { H = padB, Frames = frames, BeforeOk = false });
            if (content.Count == 0) content.Add(new Band { H = 0, Frames = frames });
            if (ro.SplitVertBehavior == SplitBehaviorEnum.Never || fixedH >= 0)
                for (int i = 1; i < content.Count; i++) content[i].BeforeOk = false;
            if (spT > 0) result.Add(Spacer(spT, outer));
            result.AddRange(content);
            if (spB > 0) result.Add(new Band { H = spB, Spacer = true, Frames = outer, BeforeOk = content.Last().AfterOk });
            if (ro.BreakBefore == BreakEnum.Page) result[0].ForceBreak = true;
            return result;
        }

        /// <summary>
        /// Only the [PageNo] and [PageCount] tags are replaced in this stub, and any other
        /// bracketed text is printed as it stands; C1PrintDocument also resolves the tags a
        /// document defines in its Tags collection.
        /// </summary>
        internal static string Tag(string s, Ctx ctx)
        {
            if (s == null || s.IndexOf('[') < 0 || ctx == null) return s;
            return s.Replace("[PageNo]", ctx.PageNo.ToString()).Replace("[PageCount]", ctx.PageCount.ToString());
        }

        // ---- tables ----

        internal class TableGeometry
        {
            public double Width;
            public double[] ColX, ColW, RowH;
        }

        private LineDef CellBorder(RenderTable t, TableCell cell, int r, int c, Func<Borders, LineDef> side)
            => cell?.Style.Border(side) ?? t.Rows.List[r].CellStyle.Border(side) ?? t.Cols.List[c].CellStyle.Border(side) ?? t.CellStyle.Border(side);

        private double CellSide(RenderTable t, TableCell cell, int r, int c, Func<Offsets, Unit> side, double parent)
        {
            double v = 0;
            foreach (bool spacing in new[] { false, true })
            {
                Unit u = cell?.Style.Side(side, spacing) ?? Unit.Empty;
                if (u.IsEmpty) u = t.Rows.List[r].CellStyle.Side(side, spacing);
                if (u.IsEmpty) u = t.Cols.List[c].CellStyle.Side(side, spacing);
                if (u.IsEmpty) u = t.CellStyle.Side(side, spacing);
                v += Pt(u, parent);
            }
            return v;
        }

        private double SpanWidth(TableGeometry g, int c, int span)
        {
            double w = 0;
            for (int i = c; i < Math.Min(g.ColW.Length, c + span); i++) w += g.ColW[i];
            return w;
        }

        // text may run into the right padding before it wraps
        private double CellContentHeight(RenderTable t, TableCell cell, double innerW, double padRight)
        {
            if (cell.RenderObject != null) return Sum(Build(cell.RenderObject, 0, innerW, null, null));
            if (string.IsNullOrEmpty(cell.Text)) return 0;
            var font = cell.Style.Font;
            return Text.Wrap(cell.Text, font, innerW + padRight, cell.Style.WordWrap).Count * Text.LineHeight(font);
        }

        private TableGeometry MeasureTable(RenderTable t, double? width, double avail)
        {
            int nc = t.Cols.Count, nr = t.Rows.Count;
            var g = new TableGeometry { ColW = new double[nc], ColX = new double[nc], RowH = new double[nr] };
            double basis = width ?? avail;
            var unset = new List<int>();
            for (int c = 0; c < nc; c++)
            {
                var cw = t.Cols.List[c].Width;
                if (!t.Cols.List[c].Visible) g.ColW[c] = 0;
                else if (cw.IsEmpty || cw.IsAuto) unset.Add(c);
                else g.ColW[c] = Pt(cw, basis);
            }
            if (width.HasValue)
            {
                double rest = width.Value - g.ColW.Sum();
                foreach (int c in unset) g.ColW[c] = Math.Max(0, rest / unset.Count);
                double total = g.ColW.Sum();
                if (total > width.Value + 0.5 && total > 0) for (int c = 0; c < nc; c++) g.ColW[c] *= width.Value / total;
            }
            else
            {
                foreach (int c in unset)
                {
                    double best = 0;
                    for (int r = 0; r < nr; r++)
                    {
                        var cell = t.Cells.Find(r, c);
                        if (cell == null || cell.SpanCols > 1) continue;
                        double pads = CellSide(t, cell, r, c, o => o.Left, 0) + CellSide(t, cell, r, c, o => o.Right, 0);
                        double cw = cell.RenderObject != null ? 72 : Text.Wrap(cell.Text ?? "", cell.Style.Font, 0, false).Select(l => Text.Width(l, cell.Style.Font)).DefaultIfEmpty(0).Max();
                        best = Math.Max(best, cw + pads + 1);
                    }
                    g.ColW[c] = best;
                }
                double total = g.ColW.Sum();
                if (total > avail && total > 0) for (int c = 0; c < nc; c++) g.ColW[c] *= avail / total;
            }
            for (int c = 1; c < nc; c++) g.ColX[c] = g.ColX[c - 1] + g.ColW[c - 1];
            g.Width = g.ColW.Sum();

            var spans = new List<TableCell>();
            for (int r = 0; r < nr; r++)
            {
                var row = t.Rows.List[r];
                if (!row.Visible) continue;
                double h = 0;
                for (int c = 0; c < nc; c++)
                {
                    var cell = t.Cells.Find(r, c);
                    if (cell == null) continue;
                    if (cell.SpanRows > 1) { spans.Add(cell); continue; }
                    h = Math.Max(h, CellHeight(t, g, cell));
                }
                if (nc > 0 && h == 0)
                    h = CellSide(t, null, r, 0, o => o.Top, g.Width) + CellSide(t, null, r, 0, o => o.Bottom, g.Width);
                g.RowH[r] = !row.Height.IsEmpty && !row.Height.IsAuto ? Pt(row.Height, g.Width) : h;
            }
            foreach (var cell in spans)
            {
                int last = Math.Min(nr, cell.Row + cell.SpanRows) - 1;
                double have = 0;
                for (int r = cell.Row; r <= last; r++) have += g.RowH[r];
                double need = CellHeight(t, g, cell);
                var lh = t.Rows.List[last].Height;
                if (need > have && (lh.IsEmpty || lh.IsAuto)) g.RowH[last] += need - have;
            }
            return g;
        }

        private double CellHeight(RenderTable t, TableGeometry g, TableCell cell)
        {
            int r = cell.Row, c = cell.Col;
            double sw = SpanWidth(g, c, cell.SpanCols);
            double pl = CellSide(t, cell, r, c, o => o.Left, sw), pr = CellSide(t, cell, r, c, o => o.Right, sw);
            double pt = CellSide(t, cell, r, c, o => o.Top, sw), pb = CellSide(t, cell, r, c, o => o.Bottom, sw);
            return CellContentHeight(t, cell, Math.Max(0, sw - pl - pr), pr) + pt + pb;
        }

        private List<Band> TableBands(RenderTable t, TableGeometry g, double tx, List<Frame> frames)
        {
            var bands = new List<Band>();
            int nr = t.Rows.Count, nc = t.Cols.Count;
            var grid = new { L = t.Style.Grid(x => x.Left), T = t.Style.Grid(x => x.Top), R = t.Style.Grid(x => x.Right), B = t.Style.Grid(x => x.Bottom), H = t.Style.Grid(x => x.Horz), V = t.Style.Grid(x => x.Vert) };
            int r0 = 0;
            while (r0 < nr)
            {
                int r1 = r0;
                for (int r = r0; r <= r1; r++)
                    for (int c = 0; c < nc; c++) { var cell = t.Cells.Find(r, c); if (cell != null && cell.SpanRows > 1) r1 = Math.Max(r1, Math.Min(nr - 1, r + cell.SpanRows - 1)); }
                int a = r0, b = r1;
                var rowA = t.Rows.List[a]; var rowB = t.Rows.List[b];

                var nested = Explodable(t, a, b);
                if (nested != null)
                {
                    // the row holds one splittable object: its bands are laid into the row, so the row can break
                    double sw = SpanWidth(g, nested.Col, nested.SpanCols);
                    double pl = CellSide(t, nested, a, nested.Col, o => o.Left, sw), pr = CellSide(t, nested, a, nested.Col, o => o.Right, sw);
                    double pt = CellSide(t, nested, a, nested.Col, o => o.Top, sw), pb = CellSide(t, nested, a, nested.Col, o => o.Bottom, sw);
                    var rowFrames = new List<Frame>(frames);
                    var rowBack = nested.Style.OwnBackColor ?? rowA.Style.OwnBackColor ?? GroupBack(t, a);
                    rowFrames.Add(new Frame { X = tx + g.ColX[nested.Col], W = sw, Back = rowBack ?? Color.Transparent, Left = CellBorder(t, nested, a, nested.Col, x => x.Left), Top = CellBorder(t, nested, a, nested.Col, x => x.Top), Right = CellBorder(t, nested, a, nested.Col, x => x.Right), Bottom = CellBorder(t, nested, a, nested.Col, x => x.Bottom) });
                    var inner = new List<Band>();
                    if (pt > 0) inner.Add(new Band { H = pt, Frames = rowFrames });
                    inner.AddRange(Build(nested.RenderObject, tx + g.ColX[nested.Col] + pl, Math.Max(0, sw - pl - pr), rowFrames, t.Style.OwnFlowAlignChildren));
                    if (pb > 0) inner.Add(new Band { H = pb, Frames = rowFrames, BeforeOk = false });
                    if (inner.Count == 0) inner.Add(new Band { H = 0, Frames = rowFrames });
                    inner[0].BeforeOk = rowA.BreakBeforeAllowed && (bands.Count == 0 || bands.Last().AfterOk);
                    inner[inner.Count - 1].AfterOk = rowB.BreakAfterAllowed;
                    if (rowA.SplitBehavior == SplitBehaviorEnum.Never) for (int i = 1; i < inner.Count; i++) inner[i].BeforeOk = false;
                    bands.AddRange(inner);
                }
                else
                {
                    double h = 0;
                    for (int r = a; r <= b; r++) h += g.RowH[r];
                    bands.Add(new Band
                    {
                        H = h, Frames = frames,
                        BeforeOk = rowA.BreakBeforeAllowed && (bands.Count == 0 || bands.Last().AfterOk),
                        AfterOk = rowB.BreakAfterAllowed,
                        Draw = (cv, x0, y, ctx) => DrawRows(cv, t, g, a, b, x0 + tx, y, ctx, grid.L, grid.T, grid.R, grid.B, grid.H, grid.V)
                    });
                }
                r0 = r1 + 1;
            }
            if (t.HeaderRows > 0)
            {
                // bands of the header rows (whole row groups only), repeated on the pages the table goes on
                var head = new List<Band>();
                double hh = 0;
                for (int r = 0; r < t.HeaderRows && r < nr; r++) hh += g.RowH[r];
                foreach (var b in bands) { if (Sum(head) >= hh - 0.01) break; head.Add(b); }
                foreach (var b in bands.Skip(head.Count)) b.Repeat = head;
            }
            return bands;
        }

        private Color? GroupBack(RenderTable t, int r)
            => t.RowGroups.List.Where(gr => r >= gr.Start && r < gr.Start + gr.Count).Select(gr => gr.Style.OwnBackColor).FirstOrDefault(c => c.HasValue);

        // A single row whose only content is an area or a table (a grid, a sub-table) spanning its cell.
        private TableCell Explodable(RenderTable t, int a, int b)
        {
            var h = t.Rows.List[a].Height;
            if (a != b || !(h.IsEmpty || h.IsAuto)) return null;
            TableCell found = null;
            for (int c = 0; c < t.Cols.Count; c++)
            {
                var cell = t.Cells.Find(a, c);
                if (cell == null || cell.IsEmpty) continue;
                if (found != null || cell.SpanRows > 1 || !(cell.RenderObject is RenderArea || cell.RenderObject is RenderTable)) return null;
                if (cell.RenderObject.SplitVertBehavior == SplitBehaviorEnum.Never || !(cell.RenderObject.Height.IsEmpty || cell.RenderObject.Height.IsAuto)) return null;
                found = cell;
            }
            return found;
        }

        private void DrawRows(Canvas cv, RenderTable t, TableGeometry g, int a, int b, double x, double y, Ctx ctx,
            LineDef gl, LineDef gt, LineDef gr, LineDef gb, LineDef gh, LineDef gv)
        {
            int nr = t.Rows.Count, nc = t.Cols.Count;
            var rowY = new double[b - a + 2];
            rowY[0] = y;
            for (int r = a; r <= b; r++) rowY[r - a + 1] = rowY[r - a] + g.RowH[r];
            double total = rowY[b - a + 1] - y;
            for (int c = 0; c < nc; c++)
            {
                var back = t.Cols.List[c].Style.OwnBackColor;
                if (back.HasValue && back.Value.A > 0) cv.FillRect(x + g.ColX[c], y, g.ColW[c], total, back.Value);
            }
            for (int r = a; r <= b; r++)
            {
                var back = t.Rows.List[r].Style.OwnBackColor ?? GroupBack(t, r);
                if (back.HasValue && back.Value.A > 0) cv.FillRect(x, rowY[r - a], g.Width, g.RowH[r], back.Value);
                var top = t.Rows.List[r].Style.Grid(l => l.Top);
                if (top != null) cv.Line(x, rowY[r - a], x + g.Width, rowY[r - a], top);
            }
            for (int r = a; r <= b; r++)
                for (int c = 0; c < nc; c++)
                {
                    var cell = t.Cells.Find(r, c);
                    if (cell == null) continue;
                    double cx = x + g.ColX[c], cw = SpanWidth(g, c, cell.SpanCols);
                    int last = Math.Min(b, r + cell.SpanRows - 1);
                    double cy = rowY[r - a], ch = rowY[last - a + 1] - cy;
                    var back = cell.Style.OwnBackColor;
                    if (back.HasValue && back.Value.A > 0) cv.FillRect(cx, cy, cw, ch, back.Value);
                    double pl = CellSide(t, cell, r, c, o => o.Left, cw), pr = CellSide(t, cell, r, c, o => o.Right, cw);
                    double pt = CellSide(t, cell, r, c, o => o.Top, cw), pb = CellSide(t, cell, r, c, o => o.Bottom, cw);
                    double iw = Math.Max(0, cw - pl - pr), ih = Math.Max(0, ch - pt - pb);
                    var img = cell.Style.BackImage;
                    if (img != null) DrawAligned(cv, img, cell.Style.BackImageAlign, cx + pl, cy + pt, iw, ih);
                    var valign = cell.Style.TextAlignVert;
                    if (cell.RenderObject != null)
                    {
                        // cx is already on the page: the object is built from the page's left edge
                        var bands = Build(cell.RenderObject, cx + pl, iw, null, t.Style.OwnFlowAlignChildren, ih);
                        DrawStack(cv, bands, 0, cy + pt + VOffset(valign, ih, Sum(bands)), ctx);
                    }
                    else if (!string.IsNullOrEmpty(cell.Text))
                    {
                        var font = cell.Style.Font;
                        var lines = Text.Wrap(cell.Text, font, iw + pr, cell.Style.WordWrap);
                        double lh = Text.LineHeight(font);
                        double ty = cy + pt + VOffset(valign, ih, lines.Count * lh);
                        cv.PushClip(cx, cy, cw, ch);
                        foreach (var line in lines) { Text.DrawLine(cv, Tag(line, ctx), font, cell.Style.TextColor, cell.Style.TextAlignHorz, cx + pl, ty, iw); ty += lh; }
                        cv.PopClip();
                    }
                    int lastCol = Math.Min(nc, c + cell.SpanCols) - 1;
                    cv.Box(cx, cy, cw, ch,
                        CellBorder(t, cell, r, c, l => l.Left) ?? (c == 0 ? gl : gv),
                        CellBorder(t, cell, r, c, l => l.Top) ?? (r == 0 ? gt : gh),
                        CellBorder(t, cell, r, c, l => l.Right) ?? (lastCol == nc - 1 ? gr : gv),
                        CellBorder(t, cell, r, c, l => l.Bottom) ?? (last == nr - 1 ? gb : gh));
                }
            // empty cells still show the table's grid lines
            if (gh != null || gv != null || gl != null || gr != null)
                for (int r = a; r <= b; r++)
                    for (int c = 0; c < nc; c++)
                        if (t.Cells.Find(r, c) == null && !Covered(t, r, c))
                            cv.Box(x + g.ColX[c], rowY[r - a], g.ColW[c], g.RowH[r], c == 0 ? gl : gv, r == 0 ? gt : gh, c == nc - 1 ? gr : gv, r == nr - 1 ? gb : gh);
        }

        private static bool Covered(RenderTable t, int r, int c)
        {
            foreach (var cell in t.Cells.Map.Values)
                if (cell.Row <= r && r < cell.Row + cell.SpanRows && cell.Col <= c && c < cell.Col + cell.SpanCols && !(cell.Row == r && cell.Col == c)) return true;
            return false;
        }

        private static double VOffset(AlignVertEnum a, double room, double used)
            => a == AlignVertEnum.Center ? Math.Max(0, (room - used) / 2) : a == AlignVertEnum.Bottom ? Math.Max(0, room - used) : 0;

        private static void DrawAligned(Canvas cv, Image img, ImageAlign al, double x, double y, double w, double h)
        {
            double iw = img.Width * 72.0 / Math.Max(1, img.HorizontalResolution), ih = img.Height * 72.0 / Math.Max(1, img.VerticalResolution);
            if (al.StretchHorz) iw = w;
            if (al.StretchVert) ih = h;
            if (al.KeepAspectRatio || !(al.StretchHorz && al.StretchVert))
            {
                double s = Math.Min(1e9, Math.Min(w / Math.Max(1e-6, img.Width), h / Math.Max(1e-6, img.Height)));
                double nw = img.Width * s, nh = img.Height * s;
                if (al.StretchHorz || al.StretchVert || iw > w || ih > h) { iw = nw; ih = nh; }
            }
            double ox = al.AlignHorz == ImageAlignHorzEnum.Center ? (w - iw) / 2 : al.AlignHorz == ImageAlignHorzEnum.Right ? w - iw : 0;
            double oy = al.AlignVert == ImageAlignVertEnum.Center ? (h - ih) / 2 : al.AlignVert == ImageAlignVertEnum.Bottom ? h - ih : 0;
            cv.Image(img, x + ox, y + oy, iw, ih);
        }
    }
}
