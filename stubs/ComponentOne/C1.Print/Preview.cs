// Stand-in for the ComponentOne print preview (C1.Win.C1Preview), written from the program's calls (019 frmPrev):
// a preview control with a tool bar (print, save as PDF, page setup, navigation, zoom) over a pane that shows
// the pages of a C1PrintDocument drawn with System.Drawing.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Printing;
using System.Windows.Forms;
using C1.C1Preview;

namespace C1.Win.C1Preview
{
    /// <summary>
    /// Only three flags exist here, and AvailablePreviewActions reads only the Print and PageSetup
    /// bits; the real enum has many more flags for the other tool bar actions.
    /// </summary>
    [Flags]
    public enum C1PreviewActionFlags
    {
        None = 0,
        PageSetup = 0x2,
        Print = 0x8,
    }

    public enum ImageSetEnum { Classic, Standard, Office, Large, Flat }

    [Flags]
    public enum HideMarginsFlags { None = 0, Horz = 1, Vert = 2, All = 3 }

    [Flags]
    public enum ShowRulersFlags { None = 0, Horz = 1, Vert = 2, All = 3 }

    /// <summary>An export format offered by the preview, named by its provider and options form.</summary>
    public class ExporterOptions
    {
        public ExporterOptions(string exportProviderName, string formatOptionsFormTypeName, bool showOptions, bool showOptionsOnExport, bool openDocument)
        {
            ExportProviderName = exportProviderName;
            FormatOptionsFormTypeName = formatOptionsFormTypeName;
            ShowOptions = showOptions;
            ShowOptionsOnExport = showOptionsOnExport;
            OpenDocument = openDocument;
        }

        public string ExportProviderName { get; }
        public string FormatOptionsFormTypeName { get; }
        public bool ShowOptions { get; set; }
        public bool ShowOptionsOnExport { get; set; }
        public bool OpenDocument { get; set; }
    }

    public class ExportOptionsCollection
    {
        public ExporterOptions[] Content { get; set; } = new ExporterOptions[0];
    }

    public class PreviewPrintOptions
    {
        public bool AutoPaperSource { get; set; } = true;
        public bool CenterPage { get; set; }
        public PageScalingEnum PageScaling { get; set; }
    }

    /// <summary>The pane that shows the pages, one under the other.</summary>
    public class C1PreviewPane : ScrollableControl
    {
        private C1PrintDocument _doc;
        private readonly Dictionary<int, Bitmap> _cache = new Dictionary<int, Bitmap>();
        private float _zoom = 1f;
        private const int Gap = 12;

        public C1PreviewPane()
        {
            AutoScroll = true;
            DoubleBuffered = true;
            BackColor = Color.DarkGray;
            PrinterSettings = new PrinterSettings();
        }

        /// <summary>
        /// ExportOptions, PrintOptions, HideMargins, ShowRulers, IntegrateExternalTools and
        /// PrintingLayout are only stored in this stub and nothing here reads them, whereas the
        /// real pane draws rulers and hides page margins according to ShowRulers and HideMargins.
        /// </summary>
        public ExportOptionsCollection ExportOptions { get; } = new ExportOptionsCollection();
        public PreviewPrintOptions PrintOptions { get; } = new PreviewPrintOptions();
        public HideMarginsFlags HideMargins { get; set; }
        public ShowRulersFlags ShowRulers { get; set; }
        public bool IntegrateExternalTools { get; set; }
        public bool PrintingLayout { get; set; }
        public PrinterSettings PrinterSettings { get; set; }
        public bool SinglePage { get; set; }
        public int StartPageIndex { get; private set; }

        public event EventHandler PagesChanged;

        public C1PrintDocument Document
        {
            get => _doc;
            set { _doc = value; StartPageIndex = 0; Reflow(); }
        }

        public int PageCount => _doc == null ? 0 : _doc.PageCount;

        public float ZoomFactor
        {
            get => _zoom;
            set { _zoom = Math.Max(0.1f, Math.Min(8f, value)); ClearCache(); UpdateExtent(); Invalidate(); }
        }

        /// <summary>Lays the document out again (after a page setup change).</summary>
        public void Reflow()
        {
            ClearCache();
            _doc?.Generate();
            UpdateExtent();
            Invalidate();
            PagesChanged?.Invoke(this, EventArgs.Empty);
        }

        /// <summary>Prints the document on the printer of PrinterSettings.</summary>
        public void Print()
        {
            if (_doc != null) _doc.Print(PrinterSettings);
        }

        public void GoToPage(int index)
        {
            if (PageCount == 0) return;
            StartPageIndex = Math.Max(0, Math.Min(PageCount - 1, index));
            if (SinglePage) { UpdateExtent(); Invalidate(); }
            else AutoScrollPosition = new Point(0, PageTop(StartPageIndex));
            PagesChanged?.Invoke(this, EventArgs.Empty);
        }

        private Size PageSizePx(int i)
        {
            var s = _doc.PageSize(i);
            return new Size((int)(s.Width / 72f * 96f * _zoom), (int)(s.Height / 72f * 96f * _zoom));
        }

        private int PageTop(int index)
        {
            int y = Gap;
            for (int i = 0; i < index; i++) y += PageSizePx(i).Height + Gap;
            return y;
        }

        private void UpdateExtent()
        {
            if (_doc == null || PageCount == 0) { AutoScrollMinSize = Size.Empty; return; }
            int w = 0, h = Gap;
            int first = SinglePage ? StartPageIndex : 0, last = SinglePage ? StartPageIndex : PageCount - 1;
            for (int i = first; i <= last; i++) { var s = PageSizePx(i); w = Math.Max(w, s.Width); h += s.Height + Gap; }
            AutoScrollMinSize = new Size(w + 2 * Gap, h);
        }

        private void ClearCache()
        {
            foreach (var b in _cache.Values) b.Dispose();
            _cache.Clear();
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            if (_doc == null) return;
            int first = SinglePage ? StartPageIndex : 0, last = SinglePage ? StartPageIndex : PageCount - 1;
            int y = Gap + AutoScrollPosition.Y;
            for (int i = first; i <= last; i++)
            {
                var s = PageSizePx(i);
                int x = Math.Max(Gap, (ClientSize.Width - s.Width) / 2) + AutoScrollPosition.X;
                var r = new Rectangle(x, y, s.Width, s.Height);
                if (r.IntersectsWith(e.ClipRectangle))
                {
                    if (!_cache.TryGetValue(i, out var bmp)) _cache[i] = bmp = _doc.RenderPageImage(i, 96f * _zoom);
                    e.Graphics.DrawImage(bmp, r);
                    e.Graphics.DrawRectangle(Pens.Black, r);
                }
                y += s.Height + Gap;
            }
        }

        protected override void OnResize(EventArgs e) { base.OnResize(e); Invalidate(); }

        protected override void Dispose(bool disposing) { if (disposing) ClearCache(); base.Dispose(disposing); }
    }

    /// <summary>
    /// An empty control: nothing fills it and the preview control never adds it to its Controls,
    /// while the real outline view lists the document's outline entries.
    /// </summary>
    public class C1PreviewOutlineView : Control { }

    /// <summary>
    /// Like the outline view, this is never added to the form and shows no thumbnails, unlike the
    /// real thumbnail view.
    /// </summary>
    public class C1PreviewThumbnailView : Control
    {
        public bool UseImageAsThumbnail { get; set; }
    }

    /// <summary>
    /// Only the caption strings are stored; the panel is never shown and searches nothing, unlike
    /// the real text search panel.
    /// </summary>
    public class C1PreviewTextSearchPanel : Control
    {
        public string FindWhatText { get; set; }
        public FlatStyle FlatStyle { get; set; }
        public string HideButtonText { get; set; }
        public string MatchCaseText { get; set; }
        public string MatchWordText { get; set; }
        public string SearchButtonText { get; set; }
        public string SearchUpText { get; set; }
        public string TextCaptionText { get; set; }
    }

    public class FileToolBar
    {
        public ToolStripButton Open { get; } = new ToolStripButton("Ouvrir");
        public ToolStripButton Save { get; } = new ToolStripButton("Enregistrer");
        public ToolStripButton Print { get; } = new ToolStripButton("Imprimer");
        public ToolStripButton PageSetup { get; } = new ToolStripButton("Mise en page");
        public ToolStripButton Reflow { get; } = new ToolStripButton("Actualiser");
    }

    public class NavigationToolBar
    {
        public ToolStripButton GoFirst { get; } = new ToolStripButton("|<");
        public ToolStripButton GoPrev { get; } = new ToolStripButton("<");
        public ToolStripButton GoNext { get; } = new ToolStripButton(">");
        public ToolStripButton GoLast { get; } = new ToolStripButton(">|");
        public ToolStripButton HistoryPrev { get; } = new ToolStripButton("Précédent");
        public ToolStripButton HistoryNext { get; } = new ToolStripButton("Suivant");
        public ToolStripLabel LblPage { get; } = new ToolStripLabel("Page");
        public ToolStripLabel LblOfPages { get; } = new ToolStripLabel("");
        public string ToolTipPageNo { get; set; }
    }

    public class PageToolBar
    {
        public ToolStripButton Single { get; } = new ToolStripButton("Une page");
        public ToolStripButton Continuous { get; } = new ToolStripButton("Continu");
        public ToolStripButton Facing { get; } = new ToolStripButton("Vis-à-vis");
        public ToolStripButton FacingContinuous { get; } = new ToolStripButton("Vis-à-vis continu");
    }

    public class TextToolBar
    {
        public ToolStripButton Hand { get; } = new ToolStripButton("Main");
        public ToolStripButton SelectText { get; } = new ToolStripButton("Sélection");
        public ToolStripButton Find { get; } = new ToolStripButton("Rechercher");
    }

    public class ZoomToolBar
    {
        public ToolStripButton ZoomIn { get; } = new ToolStripButton("+");
        public ToolStripButton ZoomOut { get; } = new ToolStripButton("-");
        public ToolStripSplitButton ZoomTool { get; } = new ToolStripSplitButton("Zoom");
        public ToolStripMenuItem ZoomInTool { get; } = new ToolStripMenuItem("Agrandir");
        public ToolStripMenuItem ZoomOutTool { get; } = new ToolStripMenuItem("Réduire");
        public ToolStripComboBox DropZoomFactor { get; } = new ToolStripComboBox();
        public string ToolTipZoomFactor { get; set; }
    }

    public class PreviewToolBars
    {
        public FileToolBar File { get; } = new FileToolBar();
        public NavigationToolBar Navigation { get; } = new NavigationToolBar();
        public PageToolBar Page { get; } = new PageToolBar();
        public TextToolBar Text { get; } = new TextToolBar();
        public ZoomToolBar Zoom { get; } = new ZoomToolBar();
    }

    /// <summary>Preview of a C1PrintDocument with its tool bar.</summary>
    public class C1PrintPreviewControl : UserControl, ISupportInitialize
    {
        private readonly ToolStrip _strip = new ToolStrip { GripStyle = ToolStripGripStyle.Hidden, LayoutStyle = ToolStripLayoutStyle.Flow };
        private C1PreviewActionFlags _actions = (C1PreviewActionFlags)(-1);
        private object _document;

        public C1PrintPreviewControl()
        {
            PreviewPane = new C1PreviewPane { Dock = DockStyle.Fill };
            ToolBars = new PreviewToolBars();
            var t = ToolBars;
            var z = t.Zoom.DropZoomFactor;
            z.Items.AddRange(new object[] { "50%", "75%", "100%", "125%", "150%", "200%" });
            z.DropDownStyle = ComboBoxStyle.DropDownList;
            z.SelectedIndex = 2;
            _strip.Items.AddRange(new ToolStripItem[] {
                t.File.Open, t.File.Save, t.File.Print, t.File.PageSetup, t.File.Reflow, new ToolStripSeparator(),
                t.Navigation.GoFirst, t.Navigation.GoPrev, t.Navigation.LblPage, t.Navigation.LblOfPages, t.Navigation.GoNext, t.Navigation.GoLast,
                t.Navigation.HistoryPrev, t.Navigation.HistoryNext, new ToolStripSeparator(),
                t.Page.Single, t.Page.Continuous, t.Page.Facing, t.Page.FacingContinuous, new ToolStripSeparator(),
                t.Text.Hand, t.Text.SelectText, t.Text.Find, new ToolStripSeparator(),
                t.Zoom.ZoomOut, z, t.Zoom.ZoomIn, t.Zoom.ZoomTool });
            // The real tool bar shows icons from the chosen ImageSet; this stub has no images, so
            // each button shows its French caption and ImageSet is only stored.
            foreach (ToolStripItem item in _strip.Items)
                if (item is ToolStripButton || item is ToolStripSplitButton) item.DisplayStyle = ToolStripItemDisplayStyle.Text;
            // In the real control, opening a file, history navigation, the facing page views, the
            // hand and text selection tools and text search all work; here these buttons are
            // hidden and none of them has a Click handler.
            foreach (var hidden in new ToolStripItem[] { t.File.Open, t.Navigation.HistoryPrev, t.Navigation.HistoryNext, t.Page.Facing, t.Page.FacingContinuous, t.Text.Hand, t.Text.SelectText, t.Text.Find, t.Zoom.ZoomTool })
                hidden.Visible = false;

            t.File.Print.Click += (s, e) => PrintWithDialog();
            t.File.Save.Click += (s, e) => SaveAs();
            t.File.PageSetup.Click += (s, e) => PageSetup();
            t.File.Reflow.Click += (s, e) => PreviewPane.Reflow();
            t.Navigation.GoFirst.Click += (s, e) => PreviewPane.GoToPage(0);
            t.Navigation.GoPrev.Click += (s, e) => PreviewPane.GoToPage(PreviewPane.StartPageIndex - 1);
            t.Navigation.GoNext.Click += (s, e) => PreviewPane.GoToPage(PreviewPane.StartPageIndex + 1);
            t.Navigation.GoLast.Click += (s, e) => PreviewPane.GoToPage(PreviewPane.PageCount - 1);
            t.Page.Single.Click += (s, e) => { PreviewPane.SinglePage = true; PreviewPane.GoToPage(PreviewPane.StartPageIndex); PreviewPane.Invalidate(); };
            t.Page.Continuous.Click += (s, e) => { PreviewPane.SinglePage = false; PreviewPane.ZoomFactor = PreviewPane.ZoomFactor; };
            t.Zoom.ZoomIn.Click += (s, e) => SetZoom(PreviewPane.ZoomFactor * 1.25f);
            t.Zoom.ZoomOut.Click += (s, e) => SetZoom(PreviewPane.ZoomFactor / 1.25f);
            t.Zoom.ZoomInTool.Click += (s, e) => SetZoom(PreviewPane.ZoomFactor * 1.25f);
            t.Zoom.ZoomOutTool.Click += (s, e) => SetZoom(PreviewPane.ZoomFactor / 1.25f);
            z.SelectedIndexChanged += (s, e) =>
            {
                if (float.TryParse(((string)z.SelectedItem ?? "100").TrimEnd('%'), out var pct)) PreviewPane.ZoomFactor = pct / 100f;
            };
            PreviewPane.PagesChanged += (s, e) =>
                t.Navigation.LblOfPages.Text = PreviewPane.PageCount == 0 ? "" : (PreviewPane.StartPageIndex + 1) + " / " + PreviewPane.PageCount;

            Controls.Add(PreviewPane);
            Controls.Add(_strip);
        }

        public C1PreviewPane PreviewPane { get; }
        public PreviewToolBars ToolBars { get; }
        public C1PreviewOutlineView PreviewOutlineView { get; } = new C1PreviewOutlineView();
        public C1PreviewThumbnailView PreviewThumbnailView { get; } = new C1PreviewThumbnailView();
        public C1PreviewTextSearchPanel PreviewTextSearchPanel { get; } = new C1PreviewTextSearchPanel();
        public string OutlineViewCaption { get; set; }
        public ImageSetEnum ImageSet { get; set; }

        /// <summary>Which tool bar actions are offered; Print and PageSetup follow their flags.</summary>
        public C1PreviewActionFlags AvailablePreviewActions
        {
            get => _actions;
            set
            {
                _actions = value;
                ToolBars.File.Print.Enabled = (value & C1PreviewActionFlags.Print) != 0;
                ToolBars.File.PageSetup.Enabled = (value & C1PreviewActionFlags.PageSetup) != 0;
            }
        }

        /// <summary>The document shown: a C1PrintDocument.</summary>
        public object Document
        {
            get => _document;
            set { _document = value; PreviewPane.Document = value as C1PrintDocument; }
        }

        /// <summary>
        /// Does nothing here; only EndInit acts.
        /// </summary>
        public void BeginInit() { }

        /// <summary>The buttons show their text: sizes given for icon buttons are dropped.</summary>
        public void EndInit()
        {
            foreach (ToolStripItem item in _strip.Items) item.AutoSize = true;
            ToolBars.Zoom.DropZoomFactor.Size = new Size(70, 22);
            _strip.PerformLayout();
        }

        private void SetZoom(float zoom)
        {
            PreviewPane.ZoomFactor = zoom;
            ToolBars.Zoom.DropZoomFactor.Text = Math.Round(zoom * 100) + "%";
        }

        private void PrintWithDialog()
        {
            if (PreviewPane.Document == null) return;
            try
            {
                using (var dlg = new PrintDialog { PrinterSettings = PreviewPane.PrinterSettings, AllowSomePages = true, UseEXDialog = true })
                {
                    dlg.PrinterSettings.MinimumPage = 1;
                    dlg.PrinterSettings.MaximumPage = PreviewPane.PageCount;
                    if (dlg.ShowDialog(this) == DialogResult.OK) PreviewPane.Print();
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(this, ex.Message, "Impression", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private void SaveAs()
        {
            if (PreviewPane.Document == null) return;
            // The formats come from this fixed filter, not from PreviewPane.ExportOptions, which
            // the real control uses to list its export formats.
            using (var dlg = new SaveFileDialog { Filter = "Fichier PDF (*.pdf)|*.pdf|Image PNG (*.png)|*.png", DefaultExt = "pdf" })
            {
                if (dlg.ShowDialog(this) != DialogResult.OK) return;
                try { PreviewPane.Document.Export(dlg.FileName); }
                catch (Exception ex) { MessageBox.Show(this, ex.Message, "Export", MessageBoxButtons.OK, MessageBoxIcon.Error); }
            }
        }

        private void PageSetup()
        {
            var doc = PreviewPane.Document;
            if (doc == null) return;
            try
            {
                var ps = new PageSettings(PreviewPane.PrinterSettings) { Landscape = doc.PageLayout.PageSettings.Landscape };
                using (var dlg = new PageSetupDialog { PageSettings = ps, EnableMetric = true })
                {
                    if (dlg.ShowDialog(this) != DialogResult.OK) return;
                    doc.PageLayout.PageSettings.AssignFrom(dlg.PageSettings);
                    PreviewPane.Reflow();
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(this, ex.Message, "Mise en page", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }
    }
}
