// Stand-in for the ComponentOne ribbon (C1.Win.C1Ribbon), written from the program's calls.
// Built on Windows Forms: the ribbon is a header strip (application menu, quick access toolbar,
// one button per tab, configuration toolbar) over one row of captioned groups per tab, each a ToolStrip
// whose buttons raise the items' Click and show their Text, images, Visible and Enabled.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace C1.Win.C1Ribbon
{
    /// <summary>
    /// Imitates a ribbon, a status bar and a ribbon form with Windows Forms strips. Every element
    /// keeps the ToolStripItems made for it as its views, and its property setters copy its state
    /// into them; when called from another thread, the copy is deferred to the strips' thread
    /// through BeginInvoke. A change to an item collection, or to an element's Visible, walks the
    /// Parent chain (at most 20 steps) up to the C1Ribbon or C1StatusBar. That host's ItemsChanged
    /// queues one Rebuild while its handle exists and rebuilds at once before then, but does
    /// nothing between BeginInit and EndInit. Rebuild disposes the old views and asks the elements
    /// for new ones. C1RibbonForm passes its VisualStyle to the ribbons and status bars among its
    /// direct child controls, including ones added later.
    /// </summary>
    public enum VisualStyle { Custom, System, Classic, Office2003, Office2003Blue, Office2003Olive, Office2003Silver, Office2007Blue, Office2007Black, Office2007Silver, Office2010Blue, Office2010Black, Office2010Silver, Office2013, OfficeXP, Windows7 }
    public enum SupportedGroupSizing { LargeImageOnly, MediumMinimum, SmallMinimum, TextAlwaysVisible, Any }
    public enum TextImageRelation { ImageBeforeText, ImageAboveText, TextBeforeImage }

    internal static class RibbonColors
    {
        internal static Color Back(VisualStyle s)
        {
            switch (s)
            {
                case VisualStyle.Office2007Black: case VisualStyle.Office2010Black: return Color.FromArgb(83, 83, 83);
                case VisualStyle.Office2007Silver: case VisualStyle.Office2010Silver: case VisualStyle.Office2003Silver: return Color.FromArgb(221, 224, 227);
                case VisualStyle.System: case VisualStyle.Classic: case VisualStyle.Custom: return SystemColors.Control;
                default: return Color.FromArgb(191, 219, 255);
            }
        }
        internal static Color Fore(VisualStyle s) =>
            s == VisualStyle.Office2007Black || s == VisualStyle.Office2010Black ? Color.White : Color.Black;
    }

    /// <summary>Something that shows ribbon items and rebuilds its strips when they change.</summary>
    internal interface IRibbonHost { void ItemsChanged(); }

    /// <summary>Base of every ribbon element: a component with a name, text, images, state and views.</summary>
    [DesignTimeVisible(false), ToolboxItem(false)]
    public class RibbonItem : Component
    {
        string _text = "", _toolTip;
        Image _small, _large;
        bool _enabled = true, _visible = true;
        internal object Parent;
        internal readonly List<ToolStripItem> Views = new List<ToolStripItem>();

        public string Name { get; set; }
        /// <summary>The item's ID is its name.</summary>
        public string ID { get => Name; set => Name = value; }
        public object Tag { get; set; }
        public SupportedGroupSizing SupportedGroupSizing { get; set; }
        public TextImageRelation TextImageRelation { get; set; }
        public string Text { get => _text; set { _text = value ?? ""; Refresh(); } }
        public string ToolTip { get => _toolTip; set { _toolTip = value; Refresh(); } }
        public Image SmallImage { get => _small; set { _small = value; Refresh(); } }
        public Image LargeImage { get => _large; set { _large = value; Refresh(); } }
        public virtual bool Enabled { get => _enabled; set { _enabled = value; Refresh(); } }
        public virtual bool Visible { get => _visible; set { if (_visible == value) return; _visible = value; Refresh(); StructureChanged(); } }

        internal IRibbonHost Host
        {
            get
            {
                object p = Parent;
                for (int i = 0; p != null && i < 20; i++)
                {
                    if (p is IRibbonHost h) return h;
                    p = (p as RibbonItem)?.Parent;
                }
                return null;
            }
        }

        internal void StructureChanged() => Host?.ItemsChanged();

        /// <summary>Makes the strip items that show this element; inMenu when they go in a drop-down.</summary>
        internal virtual IEnumerable<ToolStripItem> CreateViews(bool inMenu, bool large)
        {
            var v = inMenu ? new ToolStripMenuItem() : (ToolStripItem)new ToolStripButton();
            Attach(v, large);
            yield return v;
        }

        internal void Attach(ToolStripItem v, bool large)
        {
            v.Tag = large;
            lock (Views) Views.Add(v);
            v.Disposed += (s, e) => { lock (Views) Views.Remove((ToolStripItem)s); };
            SyncView(v);
        }

        internal virtual void SyncView(ToolStripItem v)
        {
            bool large = v.Tag is bool b && b;
            v.Text = _text;
            v.ToolTipText = string.IsNullOrEmpty(_toolTip) ? null : _toolTip;
            v.Image = large && _large != null ? _large : (_small ?? (v is ToolStripMenuItem ? null : _large));
            v.ImageScaling = large ? ToolStripItemImageScaling.None : ToolStripItemImageScaling.SizeToFit;
            if (large && _large != null)
            {
                v.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText;
                v.DisplayStyle = string.IsNullOrEmpty(_text) ? ToolStripItemDisplayStyle.Image : ToolStripItemDisplayStyle.ImageAndText;
            }
            v.Enabled = _enabled;
            v.Visible = _visible;
        }

        /// <summary>Shows the element's state in its views, on the thread of their strips, as Windows Forms
        /// wants (a search sets its status text from the thread that fills its grid): from another thread
        /// the views are refreshed later on that one, so the caller never waits for it.</summary>
        protected void Refresh()
        {
            ToolStripItem[] views;
            lock (Views) views = Views.ToArray();
            foreach (var v in views)
            {
                var strip = v.Owner;
                if (strip != null && strip.IsHandleCreated && strip.InvokeRequired)
                {
                    strip.BeginInvoke((Action)Refresh);
                    return;
                }
            }
            foreach (var v in views) if (!v.IsDisposed) SyncView(v);
        }
    }

    /// <summary>A list of ribbon elements; a change makes the host rebuild.</summary>
    public class RibbonItemCollection<T> : Collection<T> where T : RibbonItem
    {
        readonly object _owner;
        internal RibbonItemCollection(object owner) { _owner = owner; }

        void Changed()
        {
            if (_owner is IRibbonHost h) h.ItemsChanged();
            else (_owner as RibbonItem)?.StructureChanged();
        }
        protected override void InsertItem(int index, T item)
        {
            if (item == null) return;
            if (item.Parent == null || !(_owner is RibbonQat)) item.Parent = _owner;
            base.InsertItem(index, item);
            Changed();
        }
        protected override void SetItem(int index, T item) { item.Parent = _owner; base.SetItem(index, item); Changed(); }
        protected override void RemoveItem(int index) { base.RemoveItem(index); Changed(); }
        protected override void ClearItems() { base.ClearItems(); Changed(); }

        public void AddRange(T[] items) { foreach (var i in items) Add(i); }

        public bool Contains(string id) => IndexOf(id) >= 0;

        public int IndexOf(string id)
        {
            for (int i = 0; i < Count; i++)
                if (this[i].ID == id) return i;
            return -1;
        }

        public T this[string id] { get { int i = IndexOf(id); return i < 0 ? null : this[i]; } }


        public void ClearAndDisposeItems()
        {
            var items = new List<T>(this);
            Clear();
            foreach (var i in items) if (i.Parent == _owner) i.Dispose();
        }
    }

    public class RibbonItemCollection : RibbonItemCollection<RibbonItem>
    {
        internal RibbonItemCollection(object owner) : base(owner) { }
    }

    public class RibbonGroupCollection : RibbonItemCollection<RibbonGroup>
    {
        internal RibbonGroupCollection(object owner) : base(owner) { }
        public RibbonGroup Add(string text) { var g = new RibbonGroup { Text = text }; Add(g); return g; }
    }

    public class RibbonTabCollection : RibbonItemCollection<RibbonTab>
    {
        internal RibbonTabCollection(object owner) : base(owner) { }
        public RibbonTab Add(string text) { var t = new RibbonTab { Text = text }; Add(t); return t; }
    }

    public class RibbonButton : RibbonItem
    {
        public RibbonButton() { }
        public RibbonButton(string text, Image smallImage, Image largeImage) { Text = text; SmallImage = smallImage; LargeImage = largeImage; }

        public event EventHandler Click;
        public void PerformClick() => OnClick(EventArgs.Empty);
        protected virtual void OnClick(EventArgs e) { if (Enabled) Click?.Invoke(this, e); }

        internal override IEnumerable<ToolStripItem> CreateViews(bool inMenu, bool large)
        {
            foreach (var v in base.CreateViews(inMenu, large))
            {
                v.Click += (s, e) => OnClick(e);
                yield return v;
            }
        }
    }

    public class RibbonToggleButton : RibbonButton
    {
        bool _pressed;
        public event EventHandler PressedChanged;

        public bool Pressed
        {
            get => _pressed;
            set
            {
                if (_pressed == value) return;
                _pressed = value;
                if (value && Parent is RibbonToggleGroup g)
                    foreach (var o in g.Items)
                        if (o != this && o is RibbonToggleButton t) t.Pressed = false;
                Refresh();
                PressedChanged?.Invoke(this, EventArgs.Empty);
            }
        }

        protected override void OnClick(EventArgs e)
        {
            if (!Enabled) return;
            Pressed = Parent is RibbonToggleGroup ? true : !_pressed;
            base.OnClick(e);
        }

        internal override void SyncView(ToolStripItem v)
        {
            base.SyncView(v);
            if (v is ToolStripButton b) b.Checked = _pressed;
            else if (v is ToolStripMenuItem m) m.Checked = _pressed;
        }
    }

    /// <summary>Buttons of which one at a time is pressed.</summary>
    public class RibbonToggleGroup : RibbonItem
    {
        public RibbonToggleGroup() { Items = new RibbonItemCollection(this); }
        public RibbonItemCollection Items { get; }

        internal override IEnumerable<ToolStripItem> CreateViews(bool inMenu, bool large)
        {
            foreach (var i in Items)
                foreach (var v in i.CreateViews(inMenu, false)) yield return v;
        }
    }

    /// <summary>A small toolbar inside a group: its items are shown in line.</summary>
    public class RibbonToolBar : RibbonToggleGroup { }

    public class RibbonMenu : RibbonItem
    {
        public RibbonMenu() { Items = new RibbonItemCollection(this); }
        public RibbonItemCollection Items { get; }
        public bool DroppedDown
        {
            get { foreach (var v in Views) if (v is ToolStripDropDownItem d && d.DropDown.Visible) return true; return false; }
            set
            {
                foreach (var v in Views)
                    if (v is ToolStripDropDownItem d && v.Owner != null && v.Owner.Visible)
                    { if (value) d.ShowDropDown(); else d.HideDropDown(); return; }
            }
        }

        internal virtual ToolStripDropDownItem NewView(bool inMenu) =>
            inMenu ? new ToolStripMenuItem() : (ToolStripDropDownItem)new ToolStripDropDownButton();

        internal override IEnumerable<ToolStripItem> CreateViews(bool inMenu, bool large)
        {
            var v = NewView(inMenu);
            foreach (var i in Items)
                foreach (var sub in i.CreateViews(true, false)) v.DropDownItems.Add(sub);
            Attach(v, large);
            yield return v;
        }
    }

    public class RibbonSplitButton : RibbonMenu
    {
        public event EventHandler Click;
        internal override ToolStripDropDownItem NewView(bool inMenu)
        {
            ToolStripDropDownItem v = inMenu ? new ToolStripMenuItem() : (ToolStripDropDownItem)new ToolStripSplitButton();
            if (v is ToolStripSplitButton sb) sb.ButtonClick += (s, e) => { if (Enabled) Click?.Invoke(this, e); };
            else v.Click += (s, e) => { if (Enabled) Click?.Invoke(this, e); };
            return v;
        }
    }

    public class RibbonSeparator : RibbonItem
    {
        internal override IEnumerable<ToolStripItem> CreateViews(bool inMenu, bool large)
        {
            var v = new ToolStripSeparator();
            Attach(v, false);
            yield return v;
        }
        internal override void SyncView(ToolStripItem v) { v.Visible = Visible; }
    }

    public class RibbonLabel : RibbonItem
    {
        internal override IEnumerable<ToolStripItem> CreateViews(bool inMenu, bool large)
        {
            var v = new ToolStripLabel();
            Attach(v, false);
            yield return v;
        }
    }

    public class RibbonProgressBar : RibbonItem
    {
        int _max = 100, _value;
        public int Maximum { get => _max; set { _max = value; Refresh(); } }
        public int Value { get => _value; set { _value = value; Refresh(); } }

        internal override IEnumerable<ToolStripItem> CreateViews(bool inMenu, bool large)
        {
            var v = new ToolStripProgressBar();
            Attach(v, false);
            yield return v;
        }
        internal override void SyncView(ToolStripItem v)
        {
            var p = (ToolStripProgressBar)v;
            p.Maximum = Math.Max(_max, 0);
            p.Value = Math.Max(0, Math.Min(_value, p.Maximum));
            p.Visible = Visible;
            p.Enabled = Enabled;
        }
    }

    public class RibbonGroup : RibbonItem
    {
        public RibbonGroup() { Items = new RibbonItemCollection(this); }
        public RibbonItemCollection Items { get; }
        public Image Image { get => SmallImage; set => SmallImage = value; }
        internal GroupBox Box;

        public override bool Enabled { get => base.Enabled; set { base.Enabled = value; if (Box != null) Box.Enabled = value; } }
        public override bool Visible { get => base.Visible; set { base.Visible = value; if (Box != null) Box.Visible = value; } }
    }

    public class RibbonTab : RibbonItem
    {
        public RibbonTab() { Groups = new RibbonGroupCollection(this); }
        public RibbonGroupCollection Groups { get; }
        public Image Image { get => LargeImage; set => LargeImage = value; }
        internal FlowLayoutPanel Body;

        public bool Selected
        {
            get => Host is C1Ribbon r && r.SelectedTab == this;
            set { if (value && Host is C1Ribbon r) r.SelectedTab = this; }
        }

        public override bool Enabled { get => base.Enabled; set { base.Enabled = value; if (Body != null) Body.Enabled = value; } }
        public override bool Visible { get => base.Visible; set { base.Visible = value; StructureChanged(); } }

        internal override IEnumerable<ToolStripItem> CreateViews(bool inMenu, bool large)
        {
            var v = new ToolStripButton { CheckOnClick = false };
            v.Click += (s, e) => { if (Host is C1Ribbon r) r.SelectedTab = this; };
            Attach(v, false);
            yield return v;
        }
        internal override void SyncView(ToolStripItem v)
        {
            base.SyncView(v);
            // A tab caption on two lines ("Fiches" + CRLF + "(F2)") is shown on one: the tab strip is one line high.
            v.Text = (Text ?? "").Replace("\r\n", " ").Replace("\n", " ");
            v.Image = null;
            v.Enabled = true;
            if (v is ToolStripButton b) b.Checked = Selected;
        }
        internal void RefreshViews() => Refresh();
    }

    /// <summary>The application button at the left of the header.</summary>
    public class RibbonApplicationMenu : RibbonItem
    {
        public int DropDownWidth { get; set; }
        internal override IEnumerable<ToolStripItem> CreateViews(bool inMenu, bool large)
        {
            var v = new ToolStripLabel();
            Attach(v, false);
            yield return v;
        }
    }

    /// <summary>Quick access toolbar: the items the user keeps at hand, in the header.</summary>
    public class RibbonQat : RibbonItem
    {
        public RibbonQat() { Items = new RibbonItemCollection(this); HotItemLinks = new RibbonItemCollection(this); }
        public RibbonItemCollection Items { get; }
        /// <summary>Items offered for the toolbar.</summary>
        public RibbonItemCollection HotItemLinks { get; }
        public override bool Visible { get => base.Visible; set { base.Visible = value; StructureChanged(); } }
        public override bool Enabled { get => base.Enabled; set { base.Enabled = value; StructureChanged(); } }
    }

    /// <summary>Toolbar at the right of the header.</summary>
    public class RibbonConfigToolBar : RibbonQat { }

    /// <summary>The ribbon control, docked at the top of its form.</summary>
    public class C1Ribbon : Control, ISupportInitialize, IRibbonHost
    {
        readonly ToolStrip _header;
        readonly Panel _bodyHost;
        RibbonTab _selected;
        bool _initializing, _rebuildPending;
        VisualStyle _style = VisualStyle.Office2007Blue;
        RibbonApplicationMenu _appMenu;
        RibbonQat _qat;
        RibbonConfigToolBar _config;

        public event EventHandler VisualStyleChanged;

        public C1Ribbon()
        {
            Tabs = new RibbonTabCollection(this);
            _header = new ToolStrip { Dock = DockStyle.Top, GripStyle = ToolStripGripStyle.Hidden, RenderMode = ToolStripRenderMode.System, CanOverflow = true };
            _bodyHost = new Panel { Dock = DockStyle.Fill };
            Controls.Add(_bodyHost);
            Controls.Add(_header);
            Dock = DockStyle.Top;
            Height = 130;
            ApplyStyle();
        }

        public RibbonTabCollection Tabs { get; }
        public bool AllowMinimize { get; set; } = true;
        public RibbonApplicationMenu ApplicationMenuHolder { get => _appMenu; set { _appMenu = value; if (value != null) value.Parent = this; ItemsChanged(); } }
        public RibbonQat QatHolder { get => _qat; set { _qat = value; if (value != null) value.Parent = this; ItemsChanged(); } }
        public RibbonConfigToolBar ConfigToolBarHolder { get => _config; set { _config = value; if (value != null) value.Parent = this; ItemsChanged(); } }
        public RibbonApplicationMenu ApplicationMenu => _appMenu ?? (ApplicationMenuHolder = new RibbonApplicationMenu());
        public RibbonQat Qat => _qat ?? (QatHolder = new RibbonQat());
        public RibbonConfigToolBar ConfigToolBar => _config ?? (ConfigToolBarHolder = new RibbonConfigToolBar());

        public VisualStyle VisualStyle
        {
            get => _style;
            set { if (_style == value) return; _style = value; ApplyStyle(); ItemsChanged(); VisualStyleChanged?.Invoke(this, EventArgs.Empty); }
        }

        void ApplyStyle()
        {
            BackColor = RibbonColors.Back(_style);
            _header.BackColor = BackColor;
            _header.ForeColor = RibbonColors.Fore(_style);
        }

        public RibbonTab SelectedTab
        {
            get => _selected;
            set
            {
                if (value == null || !Tabs.Contains(value)) return;
                _selected = value;
                ShowSelected();
            }
        }

        public void BeginInit() { _initializing = true; }
        public void EndInit() { _initializing = false; Rebuild(); }

        public void ItemsChanged()
        {
            if (_initializing || _rebuildPending) return;
            if (IsHandleCreated) { _rebuildPending = true; BeginInvoke((Action)Rebuild); }
            else Rebuild();
        }

        protected override void OnHandleCreated(EventArgs e) { base.OnHandleCreated(e); Rebuild(); }

        static void DisposeItems(ToolStripItemCollection items)
        {
            var list = new List<ToolStripItem>();
            foreach (ToolStripItem i in items) list.Add(i);
            items.Clear();
            foreach (var i in list)
            {
                if (i is ToolStripDropDownItem d) DisposeItems(d.DropDownItems);
                i.Dispose();
            }
        }

        void Rebuild()
        {
            _rebuildPending = false;
            if (IsDisposed) return;
            SuspendLayout();
            DisposeItems(_header.Items);
            foreach (Control c in _bodyHost.Controls.Cast())
            {
                if (c is FlowLayoutPanel f)
                    foreach (Control g in f.Controls)
                        foreach (Control ts in g.Controls) if (ts is ToolStrip t) DisposeItems(t.Items);
                c.Dispose();
            }
            _bodyHost.Controls.Clear();

            if (_appMenu != null)
                foreach (var v in _appMenu.CreateViews(false, false)) _header.Items.Add(v);
            if (_qat != null && _qat.Visible)
            {
                foreach (var i in _qat.Items)
                    foreach (var v in i.CreateViews(false, false)) { v.DisplayStyle = ToolStripItemDisplayStyle.Image; v.Enabled &= _qat.Enabled; _header.Items.Add(v); }
                _header.Items.Add(new ToolStripSeparator());
            }
            foreach (var tab in Tabs)
            {
                if (!tab.Visible) continue;
                foreach (var v in tab.CreateViews(false, false)) _header.Items.Add(v);
                tab.Body = BuildBody(tab);
                _bodyHost.Controls.Add(tab.Body);
            }
            if (_config != null && _config.Visible)
                foreach (var i in _config.Items)
                    foreach (var v in i.CreateViews(false, false)) { v.Alignment = ToolStripItemAlignment.Right; v.Enabled &= _config.Enabled; _header.Items.Add(v); }

            if (_selected == null || !Tabs.Contains(_selected) || !_selected.Visible)
            {
                _selected = null;
                foreach (var t in Tabs) if (t.Visible) { _selected = t; break; }
            }
            ShowSelected();
            ResumeLayout(true);
        }

        FlowLayoutPanel BuildBody(RibbonTab tab)
        {
            var body = new FlowLayoutPanel { Dock = DockStyle.Fill, WrapContents = false, AutoScroll = true, Visible = false, Enabled = tab.Enabled, Padding = new Padding(2), BackColor = BackColor };
            foreach (var g in tab.Groups)
            {
                var strip = new ToolStrip { GripStyle = ToolStripGripStyle.Hidden, Dock = DockStyle.None, AutoSize = false, RenderMode = ToolStripRenderMode.System, BackColor = BackColor, ForeColor = RibbonColors.Fore(_style), CanOverflow = false, Location = new Point(3, 16), ImageScalingSize = new Size(32, 32) };
                int w = 0, h = 0;
                foreach (var i in g.Items)
                    foreach (var v in i.CreateViews(false, true))
                    {
                        strip.Items.Add(v);
                        if (!i.Visible) continue;
                        var ps = v.GetPreferredSize(Size.Empty);
                        w += ps.Width + v.Margin.Horizontal;
                        h = Math.Max(h, ps.Height + v.Margin.Vertical);
                    }
                strip.Size = new Size(w + 6, Math.Max(h, 24) + 4);
                var box = new GroupBox { Text = g.Text, Enabled = g.Enabled, Visible = g.Visible, Margin = new Padding(1, 0, 1, 0), ForeColor = RibbonColors.Fore(_style) };
                box.Controls.Add(strip);
                box.Size = new Size(Math.Max(strip.Width + 6, TextRenderer.MeasureText(g.Text ?? "", box.Font).Width + 16), strip.Height + 22);
                g.Box = box;
                body.Controls.Add(box);
            }
            return body;
        }

        void ShowSelected()
        {
            foreach (var t in Tabs)
            {
                if (t.Body != null) t.Body.Visible = t == _selected;
                t.RefreshViews();
            }
            // One height for every tab, with room for the scroll bar that a narrow window shows.
            int bodyHeight = 0;
            foreach (var t in Tabs)
                if (t.Body != null)
                    foreach (Control c in t.Body.Controls) bodyHeight = Math.Max(bodyHeight, c.Height + 6);
            Height = _header.PreferredSize.Height + Math.Max(bodyHeight, 60) + SystemInformation.HorizontalScrollBarHeight;
        }
    }

    internal static class ControlCollectionExt
    {
        internal static List<Control> Cast(this Control.ControlCollection c)
        {
            var l = new List<Control>();
            foreach (Control x in c) l.Add(x);
            return l;
        }
    }

    /// <summary>A status bar with items at the left and at the right, docked at the bottom.</summary>
    public class C1StatusBar : Control, ISupportInitialize, IRibbonHost
    {
        readonly StatusStrip _strip;
        bool _initializing, _rebuildPending;
        VisualStyle _style = VisualStyle.Office2007Blue;

        public C1StatusBar()
        {
            LeftPaneItems = new RibbonItemCollection(this);
            RightPaneItems = new RibbonItemCollection(this);
            _strip = new StatusStrip { Dock = DockStyle.Fill, SizingGrip = false, RenderMode = ToolStripRenderMode.System };
            Controls.Add(_strip);
            Dock = DockStyle.Bottom;
            Height = 23;
            VisualStyle = _style;
        }

        public RibbonItemCollection LeftPaneItems { get; }
        public RibbonItemCollection RightPaneItems { get; }
        public VisualStyle VisualStyle
        {
            get => _style;
            // Mono's strip does not repaint when its colours change: the new look shows at once only when invalidated.
            set { _style = value; _strip.BackColor = RibbonColors.Back(value); _strip.ForeColor = RibbonColors.Fore(value); _strip.Invalidate(); }
        }

        public void BeginInit() { _initializing = true; }
        public void EndInit() { _initializing = false; Rebuild(); }

        public void ItemsChanged()
        {
            if (_initializing || _rebuildPending) return;
            if (IsHandleCreated) { _rebuildPending = true; BeginInvoke((Action)Rebuild); }
            else Rebuild();
        }

        void Rebuild()
        {
            _rebuildPending = false;
            if (IsDisposed) return;
            var old = new List<ToolStripItem>();
            foreach (ToolStripItem i in _strip.Items) old.Add(i);
            _strip.Items.Clear();
            foreach (var i in old) i.Dispose();
            foreach (var i in LeftPaneItems)
                foreach (var v in i.CreateViews(false, false)) _strip.Items.Add(v);
            foreach (var i in RightPaneItems)
                foreach (var v in i.CreateViews(false, false)) { v.Alignment = ToolStripItemAlignment.Right; _strip.Items.Add(v); }
        }
    }

    /// <summary>A form that carries a ribbon; its visual style is handed to the ribbon and status bars on it.</summary>
    public class C1RibbonForm : Form
    {
        VisualStyle _style = VisualStyle.Office2007Blue;

        public VisualStyle VisualStyleHolder { get; set; } = VisualStyle.Office2007Blue;

        /// <summary>Colour of the form's client area.</summary>
        public Color BackgroundColor { get => BackColor; set => BackColor = value; }

        /// <summary>Mono sizes a bordered form without control box as captionless, then gives it a
        /// caption: its client area loses the caption's height. Once the handle exists the size holds.</summary>
        protected override void OnLoad(EventArgs e)
        {
            if (!ControlBox && FormBorderStyle != FormBorderStyle.None && Type.GetType("Mono.Runtime") != null)
                ClientSize = new Size(ClientSize.Width, ClientSize.Height + SystemInformation.CaptionHeight);
            base.OnLoad(e);
        }

        public VisualStyle VisualStyle
        {
            get => _style;
            set
            {
                _style = value;
                foreach (Control c in Controls) ApplyStyle(c);
            }
        }

        void ApplyStyle(Control c)
        {
            if (c is C1Ribbon r) r.VisualStyle = _style;
            else if (c is C1StatusBar s) s.VisualStyle = _style;
        }

        protected override void OnControlAdded(ControlEventArgs e)
        {
            base.OnControlAdded(e);
            ApplyStyle(e.Control);
        }
    }
}

namespace C1.Win.C1Ribbon.Events
{
    /// <summary>Namespace imported by the till screen; it holds nothing the program calls.</summary>
    internal static class EventsNamespace { }
}
