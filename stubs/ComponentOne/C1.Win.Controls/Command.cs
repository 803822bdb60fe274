// Stand-in for the ComponentOne command controls (C1.Win.C1Command), written from the program's calls.
// Built on Windows Forms: commands held by a C1CommandHolder are shown through C1CommandLinks on a
// C1ToolBar (a ToolStrip) or in a C1CommandMenu's drop-down; docking tabs are a TabControl.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace C1.Win.C1Command
{
    public enum VisualStyle { Custom, System, Office2007Blue, Office2007Black, Office2007Silver, Office2010Blue, Office2010Black, Office2010Silver, Classic, Office2003, Office2003Blue, Office2003Olive, Office2003Silver, Office2013, OfficeXP, Windows7 }
    public enum TabStyleEnum { Default, Rounded, Sloping, WindowsXP, Office2003, Office2007, Office2010, VisualStudio }
    [Flags] public enum ButtonLookFlags { Default = 0, Text = 1, Image = 2, TextAndImage = 3 }

    public class ClickEventArgs : EventArgs
    {
        public ClickEventArgs(C1Command command, C1CommandLink callerLink) { Command = command; CallerLink = callerLink; }
        public C1Command Command { get; }
        public C1CommandLink CallerLink { get; }
    }
    public delegate void ClickEventHandler(object sender, ClickEventArgs e);

    /// <summary>An action with its text, image and checked state, shown by links.</summary>
    [DesignTimeVisible(false), ToolboxItem(false)]
    public class C1Command : Component
    {
        string _text = "";
        bool _checked, _enabled = true, _visible = true;
        int _imageIndex = -1;
        Image _image;
        internal C1CommandHolder Holder;
        internal readonly List<ToolStripItem> Views = new List<ToolStripItem>();

        public event ClickEventHandler Click;

        public string Name { get; set; }
        public object UserData { get; set; }
        public bool CheckAutoToggle { get; set; }
        public string ToolTipText { get; set; }
        public string Text { get => _text; set { _text = value ?? ""; Refresh(); } }
        public bool Checked { get => _checked; set { _checked = value; Refresh(); } }
        public bool Enabled { get => _enabled; set { _enabled = value; Refresh(); } }
        public bool Visible { get => _visible; set { _visible = value; Refresh(); } }
        public int ImageIndex { get => _imageIndex; set { _imageIndex = value; Refresh(); } }
        public Image Image { get => _image; set { _image = value; Refresh(); } }

        internal Image ShownImage
        {
            get
            {
                if (_image != null) return _image;
                var list = Holder?.ImageList;
                return list != null && _imageIndex >= 0 && _imageIndex < list.Images.Count ? list.Images[_imageIndex] : null;
            }
        }

        public void PerformClick() => Invoke(null);

        internal void Invoke(C1CommandLink link)
        {
            if (!_enabled) return;
            if (CheckAutoToggle) Checked = !_checked;
            OnClick(new ClickEventArgs(this, link));
        }

        protected virtual void OnClick(ClickEventArgs e) => Click?.Invoke(this, e);

        internal virtual ToolStripItem CreateView(C1CommandLink link, bool inMenu)
        {
            ToolStripItem v = inMenu ? new ToolStripMenuItem() : (ToolStripItem)new ToolStripButton();
            v.Click += (s, e) => Invoke(link);
            return v;
        }

        internal void Refresh()
        {
            foreach (var v in Views.ToArray()) Sync(v);
        }

        internal void Sync(ToolStripItem v)
        {
            var link = v.Tag as C1CommandLink;
            v.Text = string.IsNullOrEmpty(link?.Text) ? _text : link.Text;
            v.Image = ShownImage;
            v.Enabled = _enabled;
            v.Visible = _visible;
            v.ToolTipText = ToolTipText;
            if (link != null && link.DefaultItem) v.Font = new Font(v.Font, FontStyle.Bold);
            if (v is ToolStripButton b) b.Checked = _checked;
            else if (v is ToolStripMenuItem m && !(this is C1CommandMenu)) m.Checked = _checked;
        }
    }

    /// <summary>A command that opens a menu of links.</summary>
    public class C1CommandMenu : C1Command
    {
        public C1CommandMenu() { CommandLinks = new C1CommandLinks(this); }
        public C1CommandLinks CommandLinks { get; }
        public event EventHandler Popup;
        public bool DropDown { get; set; }
        public bool HideNonRecentLinks { get; set; }
        public bool ShowShortcut { get; set; } = true;
        public bool ShowTextAsToolTip { get; set; }
        public bool ShowToolTips { get; set; }
        public VisualStyle VisualStyle { get; set; }
        public VisualStyle VisualStyleBase { get; set; }

        internal override ToolStripItem CreateView(C1CommandLink link, bool inMenu)
        {
            ToolStripDropDownItem v = inMenu ? new ToolStripMenuItem() : (ToolStripDropDownItem)new ToolStripDropDownButton();
            v.DropDownItems.Add(new ToolStripSeparator());
            v.DropDownOpening += (s, e) =>
            {
                OnPopup(EventArgs.Empty);
                var items = new List<ToolStripItem>();
                foreach (ToolStripItem i in v.DropDownItems) items.Add(i);
                v.DropDownItems.Clear();
                foreach (var i in items) i.Dispose();
                foreach (var l in CommandLinks.Sorted())
                {
                    if (l.Command == null) continue;
                    if (l.Delimiter && v.DropDownItems.Count > 0) v.DropDownItems.Add(new ToolStripSeparator());
                    v.DropDownItems.Add(l.CreateView(true));
                }
            };
            return v;
        }

        protected virtual void OnPopup(EventArgs e) => Popup?.Invoke(this, e);
    }

    /// <summary>Places a command on a toolbar or menu, with its own text, order and separator.</summary>
    [DesignTimeVisible(false), ToolboxItem(false)]
    public class C1CommandLink : Component
    {
        C1Command _command;
        internal ToolStripItem View;
        internal object Owner;

        public C1CommandLink() { }
        public C1CommandLink(C1Command command) { Command = command; }

        public C1Command Command { get => _command; set { _command = value; Changed(); } }
        string _text, _toolTip;
        bool _delimiter, _default;
        int _sortOrder;
        public string Text { get => _text; set { _text = value; Changed(); } }
        public string ToolTipText { get => _toolTip; set { _toolTip = value; Changed(); } }
        public bool Delimiter { get => _delimiter; set { _delimiter = value; Changed(); } }
        public bool DefaultItem { get => _default; set { _default = value; Changed(); } }
        public int SortOrder { get => _sortOrder; set { _sortOrder = value; Changed(); } }
        /// <summary>
        /// Ignored in this stub: a link's view shows the command's text and image as they are. In
        /// the library, ButtonLook chooses text, image or both for that one link.
        /// </summary>
        public ButtonLookFlags ButtonLook { get; set; }
        public bool NewColumn { get; set; }

        /// <summary>Where the link stands on its toolbar.</summary>
        public Rectangle Bounds => View?.Bounds ?? Rectangle.Empty;

        void Changed() { if (Owner is C1ToolBar tb) tb.Rebuild(); }

        internal ToolStripItem CreateView(bool inMenu)
        {
            var v = _command.CreateView(this, inMenu);
            v.Tag = this;
            _command.Views.Add(v);
            v.Disposed += (s, e) => _command?.Views.Remove((ToolStripItem)s);
            _command.Sync(v);
            if (!string.IsNullOrEmpty(ToolTipText)) v.ToolTipText = ToolTipText;
            View = v;
            return v;
        }
    }

    public class C1CommandLinks : Collection<C1CommandLink>
    {
        readonly object _owner;
        internal C1CommandLinks(object owner) { _owner = owner; }
        public void AddRange(C1CommandLink[] links) { foreach (var l in links) Add(l); }
        protected override void InsertItem(int index, C1CommandLink item) { item.Owner = _owner; base.InsertItem(index, item); Changed(); }
        protected override void RemoveItem(int index) { base.RemoveItem(index); Changed(); }
        protected override void ClearItems() { base.ClearItems(); Changed(); }
        void Changed() { if (_owner is C1ToolBar tb) tb.Rebuild(); }

        internal List<C1CommandLink> Sorted()
        {
            var l = new List<C1CommandLink>(this);
            var pos = new Dictionary<C1CommandLink, int>();
            for (int i = 0; i < l.Count; i++) pos[l[i]] = i;
            l.Sort((a, b) => a.SortOrder != b.SortOrder ? a.SortOrder.CompareTo(b.SortOrder) : pos[a].CompareTo(pos[b]));
            return l;
        }
    }

    public class C1Commands : Collection<C1Command>
    {
        readonly C1CommandHolder _holder;
        internal C1Commands(C1CommandHolder holder) { _holder = holder; }
        protected override void InsertItem(int index, C1Command item) { item.Holder = _holder; base.InsertItem(index, item); }
    }

    /// <summary>Holds a form's commands and the image list they take their images from.</summary>
    public class C1CommandHolder : Component, ISupportInitialize
    {
        ImageList _images;
        public C1CommandHolder() { Commands = new C1Commands(this); }
        public C1CommandHolder(IContainer container) : this() { container?.Add(this); }

        public C1Commands Commands { get; }
        public ImageList ImageList { get => _images; set { _images = value; foreach (var c in Commands) c.Refresh(); } }
        public Color ImageTransparentColor { get; set; }
        public Control Owner { get; set; }
        public bool SmoothImages { get; set; }
        public VisualStyle VisualStyle { get; set; }

        public void BeginInit() { }
        public void EndInit() { foreach (var c in Commands) c.Refresh(); }
    }

    /// <summary>A toolbar showing the links to commands.</summary>
    public class C1ToolBar : ToolStrip
    {
        bool _horizontal = true;
        int _minButtonSize;

        public C1ToolBar()
        {
            CommandLinks = new C1CommandLinks(this);
            GripStyle = ToolStripGripStyle.Hidden;
            RenderMode = ToolStripRenderMode.System;
        }

        public C1CommandLinks CommandLinks { get; }
        public C1CommandHolder CommandHolder { get; set; }

        /// <summary>A transparent toolbar takes its parent's colour (Mono's ToolStrip paints a transparent back colour black).</summary>
        public new Color BackColor
        {
            get => base.BackColor;
            set { _transparent = value.A < 255; base.BackColor = _transparent ? (Parent?.BackColor ?? SystemColors.Control) : value; }
        }
        bool _transparent;
        protected override void OnParentChanged(EventArgs e) { base.OnParentChanged(e); if (_transparent && Parent != null) base.BackColor = Parent.BackColor; }
        protected override void OnParentBackColorChanged(EventArgs e) { base.OnParentBackColorChanged(e); if (_transparent && Parent != null) base.BackColor = Parent.BackColor; }
        public bool Movable { get; set; }
        public bool WrapText { get; set; }
        public bool ButtonLookEnforceHorz { get; set; }
        public bool ButtonLookEnforceVert { get; set; }
        public ButtonLookFlags ButtonLookHorz { get; set; }
        public ButtonLookFlags ButtonLookVert { get; set; }
        /// <summary>
        /// Only stored in this stub, as VisualStyleBase and the commands' and menus' styles are.
        /// The library's C1ToolBar paints itself in the chosen style, while here the ToolStrip
        /// keeps the system renderer set in the constructor.
        /// </summary>
        public VisualStyle VisualStyle { get; set; }
        public VisualStyle VisualStyleBase { get; set; }

        public bool Horizontal
        {
            get => _horizontal;
            set { _horizontal = value; LayoutStyle = value ? ToolStripLayoutStyle.HorizontalStackWithOverflow : ToolStripLayoutStyle.VerticalStackWithOverflow; }
        }

        public int MinButtonSize
        {
            get => _minButtonSize;
            set { _minButtonSize = value; Rebuild(); }
        }

        internal void Rebuild()
        {
            var old = new List<ToolStripItem>();
            foreach (ToolStripItem i in Items) old.Add(i);
            Items.Clear();
            foreach (var i in old) i.Dispose();
            foreach (var l in CommandLinks.Sorted())
            {
                if (l.Command == null) continue;
                if (l.Delimiter && Items.Count > 0) Items.Add(new ToolStripSeparator());
                var v = l.CreateView(false);
                // Of the toolbar's looks, only ButtonLookHorz set to Text changes anything here.
                // ButtonLookVert and an Image-only look, which the library applies, leave the
                // item's default display style.
                if (ButtonLookHorz == ButtonLookFlags.Text) v.DisplayStyle = ToolStripItemDisplayStyle.Text;
                if (_minButtonSize > 0)
                {
                    v.AutoSize = false;
                    v.Size = _horizontal ? new Size(Math.Max(_minButtonSize, v.GetPreferredSize(Size.Empty).Width), _minButtonSize) : new Size(Math.Max(Width - 4, _minButtonSize), _minButtonSize);
                }
                Items.Add(v);
            }
        }

        /// <summary>A press on a menu's link opens that menu.</summary>
        protected override void OnMouseDown(MouseEventArgs mea)
        {
            base.OnMouseDown(mea);
            var item = GetItemAt(mea.Location);
            if (item is ToolStripDropDownItem d && !d.DropDown.Visible) d.ShowDropDown();
        }
    }

    /// <summary>A tab control whose pages are C1DockingTabPages.</summary>
    public class C1DockingTab : TabControl, ISupportInitialize
    {
        public bool SelectedTabBold { get; set; }
        public int TabsSpacing { get; set; }
        /// <summary>
        /// TabStyle, TabsSpacing, SelectedTabBold and the visual styles are only stored in this
        /// stub. The tabs are drawn as a plain TabControl draws them, unlike the library's control,
        /// which draws them in the chosen style.
        /// </summary>
        public TabStyleEnum TabStyle { get; set; }
        public VisualStyle VisualStyle { get; set; }
        public VisualStyle VisualStyleBase { get; set; }

        protected override void OnControlAdded(ControlEventArgs e)
        {
            base.OnControlAdded(e);
            if (e.Control is C1DockingTabPage p && !p.TabVisible) BeginInvokeOrNow(() => p.Hide(this));
        }

        void BeginInvokeOrNow(Action a) { if (IsHandleCreated) BeginInvoke(a); else a(); }

        public void BeginInit() { }
        public void EndInit() { }
    }

    /// <summary>A page of a C1DockingTab; TabVisible takes the page out of the tabs and puts it back in place.</summary>
    public class C1DockingTabPage : TabPage
    {
        bool _tabVisible = true;
        C1DockingTab _owner;
        int _index;

        public bool TabVisible
        {
            get => _tabVisible;
            set
            {
                if (_tabVisible == value) return;
                _tabVisible = value;
                if (!value) { if (Parent is C1DockingTab t) Hide(t); }
                else if (_owner != null && !_owner.TabPages.Contains(this))
                    _owner.TabPages.Insert(Math.Min(_index, _owner.TabPages.Count), this);
            }
        }

        internal void Hide(C1DockingTab tab)
        {
            if (!tab.TabPages.Contains(this)) return;
            _owner = tab;
            _index = tab.TabPages.IndexOf(this);
            tab.TabPages.Remove(this);
        }
    }
}
