// Stand-in for the ComponentOne print document model (C1.C1Preview): styles. Written from the program's calls.
// A style holds only what was set on it; a value not set comes from its Parent (all values), then its
// AmbientParent and the style of the object that contains it (font, colour, alignment, wrapping).
using System;
using System.Collections.Generic;
using System.Drawing;

namespace C1.C1Preview
{
    /// <summary>Four lengths (spacing or padding); an unset side is Unit.Empty.</summary>
    public class Offsets
    {
        public Unit Left { get; set; }
        public Unit Top { get; set; }
        public Unit Right { get; set; }
        public Unit Bottom { get; set; }
        public Unit All { get => Left; set { Left = value; Top = value; Right = value; Bottom = value; } }
    }

    /// <summary>Four borders; an unset side is Nothing.</summary>
    public class Borders
    {
        public LineDef Left { get; set; }
        public LineDef Top { get; set; }
        public LineDef Right { get; set; }
        public LineDef Bottom { get; set; }
        public LineDef All { get => Left; set { Left = value; Top = value; Right = value; Bottom = value; } }
    }

    /// <summary>Grid lines of a table: the outer sides and the lines between rows and columns.</summary>
    public class TableLines : Borders
    {
        public LineDef Horz { get; set; }
        public LineDef Vert { get; set; }
        public new LineDef All { get => Left; set { base.All = value; Horz = value; Vert = value; } }
    }

    public class ImageAlign
    {
        public ImageAlignHorzEnum AlignHorz { get; set; } = ImageAlignHorzEnum.Center;
        public ImageAlignVertEnum AlignVert { get; set; } = ImageAlignVertEnum.Center;
        public bool StretchHorz { get; set; }
        public bool StretchVert { get; set; }
        public bool KeepAspectRatio { get; set; } = true;
    }

    /// <summary>The style of a document, render object, table vector or cell.</summary>
    public class Style
    {
        internal Func<IEnumerable<Style>> AmbientContext;   // styles of the containers, nearest first
        private Font _font;
        private Color? _backColor, _textColor;
        private AlignHorzEnum? _alignHorz;
        private AlignVertEnum? _alignVert;
        private FlowAlignEnum? _flowAlign, _flowAlignChildren;
        private bool? _wordWrap;
        private ImageAlign _bgAlign;

        public Style() { Children = new StyleCollection(this); }

        public Style Parent { get; set; }
        public Style AmbientParent { get; set; }
        public StyleCollection Children { get; }

        public Font Font { get => Ambient(s => s._font) ?? DefaultFont; set => _font = value; }
        public Color BackColor { get => Local(s => s._backColor) ?? Color.Transparent; set => _backColor = value; }
        public Color TextColor { get => Ambient(s => s._textColor) ?? Color.Black; set => _textColor = value; }
        public AlignHorzEnum TextAlignHorz { get => Ambient(s => s._alignHorz) ?? AlignHorzEnum.Left; set => _alignHorz = value; }
        public AlignVertEnum TextAlignVert { get => Ambient(s => s._alignVert) ?? AlignVertEnum.Top; set => _alignVert = value; }
        public FlowAlignEnum FlowAlign { get => Local(s => s._flowAlign) ?? FlowAlignEnum.Near; set => _flowAlign = value; }
        public FlowAlignEnum FlowAlignChildren { get => Local(s => s._flowAlignChildren) ?? FlowAlignEnum.Near; set => _flowAlignChildren = value; }
        public bool WordWrap { get => Ambient(s => s._wordWrap) ?? true; set => _wordWrap = value; }
        public Image BackgroundImage { get; set; }
        public ImageAlign BackgroundImageAlign => _bgAlign ?? (_bgAlign = new ImageAlign());
        public Offsets Spacing { get; } = new Offsets();
        public Offsets Padding { get; } = new Offsets();
        public Borders Borders { get; } = new Borders();
        public TableLines GridLines { get; } = new TableLines();

        public bool FontBold
        {
            get => Font.Bold;
            set { var f = Font; _font = new Font(f.FontFamily, f.Size, value ? f.Style | FontStyle.Bold : f.Style & ~FontStyle.Bold, f.Unit); }
        }

        public float FontSize
        {
            get => Font.SizeInPoints;
            set { var f = Font; _font = new Font(f.FontFamily, value, f.Style, GraphicsUnit.Point); }
        }

        internal Style Copy() => (Style)MemberwiseClone();

        internal static readonly Font DefaultFont = new Font("Arial", 10f);
        internal Color? OwnBackColor => Local(s => s._backColor);
        internal FlowAlignEnum? OwnFlowAlign => Local(s => s._flowAlign);
        internal FlowAlignEnum? OwnFlowAlignChildren => Local(s => s._flowAlignChildren);
        internal Image BackImage => Walk(s => s.BackgroundImage);
        internal ImageAlign BackImageAlign => Walk(s => s._bgAlign) ?? new ImageAlign();

        // A value of this style or of its Parent chain.
        internal T? Local<T>(Func<Style, T?> get) where T : struct
        {
            for (Style s = this; s != null; s = s.Parent) { var v = get(s); if (v.HasValue) return v; }
            return null;
        }

        internal T Walk<T>(Func<Style, T> get) where T : class
        {
            for (Style s = this; s != null; s = s.Parent) { var v = get(s); if (v != null) return v; }
            return null;
        }

        // An inherited value: own, Parent chain, AmbientParent chain, then the containers' styles.
        internal T? Ambient<T>(Func<Style, T?> get) where T : struct
        {
            foreach (var s in AmbientChain()) { var v = get(s); if (v.HasValue) return v; }
            return null;
        }

        internal T Ambient<T>(Func<Style, T> get) where T : class
        {
            foreach (var s in AmbientChain()) { var v = get(s); if (v != null) return v; }
            return null;
        }

        private IEnumerable<Style> AmbientChain()
        {
            var seen = new HashSet<Style>();
            foreach (var s in Own(this, seen)) yield return s;
            if (AmbientContext != null)
                foreach (var c in AmbientContext())
                    if (c != null)
                        foreach (var s in Own(c, seen)) yield return s;
        }

        private static IEnumerable<Style> Own(Style start, HashSet<Style> seen)
        {
            var stack = new List<Style> { start };
            while (stack.Count > 0)
            {
                var s = stack[0];
                stack.RemoveAt(0);
                if (s == null || !seen.Add(s)) continue;
                yield return s;
                stack.Insert(0, s.AmbientParent);
                stack.Insert(0, s.Parent);
            }
        }

        // Side lookups used by the layout: first set value along this style's Parent chain.
        internal Unit Side(Func<Offsets, Unit> side, bool spacing)
        {
            for (Style s = this; s != null; s = s.Parent) { var u = side(spacing ? s.Spacing : s.Padding); if (!u.IsEmpty) return u; }
            return Unit.Empty;
        }

        internal LineDef Border(Func<Borders, LineDef> side)
        {
            for (Style s = this; s != null; s = s.Parent) { var l = side(s.Borders); if (l != null) return l; }
            return null;
        }

        internal LineDef Grid(Func<TableLines, LineDef> side)
        {
            for (Style s = this; s != null; s = s.Parent) { var l = side(s.GridLines); if (l != null) return l; }
            return null;
        }
    }

    public class StyleCollection
    {
        private readonly Style _owner;
        private readonly List<Style> _list = new List<Style>();
        internal StyleCollection(Style owner) { _owner = owner; }

        /// <summary>A new style whose Parent is the owner.</summary>
        public Style Add()
        {
            var s = new Style { Parent = _owner };
            _list.Add(s);
            return s;
        }

        public int Count => _list.Count;
        public Style this[int index] => _list[index];
    }
}
