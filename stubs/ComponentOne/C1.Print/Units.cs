// Stand-in for the ComponentOne print document model (C1.C1Preview): units, line definitions and the
// enums the program uses. Written from the program's calls; everything is measured in points internally.
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Globalization;
using System.Text.RegularExpressions;

namespace C1.C1Preview
{
    public enum UnitTypeEnum { Document, Point, Pixel, Mm, Cm, Inch, InHs, Twips }
    public enum AlignHorzEnum { Left, Center, Right, Justify }
    public enum AlignVertEnum { Top, Center, Bottom }
    public enum FlowAlignEnum { Near, Center, Far }
    public enum ImageAlignHorzEnum { Left, Center, Right }
    public enum ImageAlignVertEnum { Top, Center, Bottom }
    public enum SplitBehaviorEnum { Auto, Never, SplitIfNeeded, SplitNewPage }
    public enum BreakEnum { None, Line, Column, Page }
    public enum PageBreakBehaviorEnum { Default, None, Before, After, NoBreakBeforeAfter }
    public enum TableSizingModeEnum { Default, Fixed, Squished }
    public enum PageScalingEnum { ShrinkToFit, None, FitToPage }

    /// <summary>A length: absolute ("10mm", 12.5 in the document's default unit), a share of the parent or
    /// page width ("15%parent", "98%page"), or "auto".</summary>
    public struct Unit
    {
        internal enum Kinds { Empty, Absolute, ParentPercent, PagePercent, Auto }
        internal readonly Kinds Kind;
        private readonly double _value;
        private readonly UnitTypeEnum _units;

        public static readonly Unit Auto = new Unit(Kinds.Auto, 0, UnitTypeEnum.Point);
        public static readonly Unit Empty = default(Unit);

        private Unit(Kinds kind, double value, UnitTypeEnum units) { Kind = kind; _value = value; _units = units; }
        public Unit(double value) : this(Kinds.Absolute, value, UnitTypeEnum.Document) { }
        public Unit(double value, UnitTypeEnum units) : this(Kinds.Absolute, value, units) { }

        public Unit(string text)
        {
            this = Parse(text);
        }

        public double Value => _value;
        public UnitTypeEnum Units => _units;
        public bool IsAuto => Kind == Kinds.Auto;
        internal bool IsEmpty => Kind == Kinds.Empty;

        private static readonly Regex UnitRx = new Regex(@"^\s*([-+]?(?:\d+\.?\d*|\.\d+)(?:[eE][-+]?\d+)?)\s*([a-z%]*)\s*$", RegexOptions.IgnoreCase);

        public static Unit Parse(string text)
        {
            if (text == null) return Empty;
            if (text.Trim().Equals("auto", StringComparison.OrdinalIgnoreCase)) return Auto;
            var m = UnitRx.Match(text);
            if (!m.Success) throw new FormatException("Unité invalide : " + text);
            double v = double.Parse(m.Groups[1].Value, CultureInfo.InvariantCulture);
            switch (m.Groups[2].Value.ToLowerInvariant())
            {
                case "": return new Unit(v, UnitTypeEnum.Document);
                case "mm": return new Unit(v, UnitTypeEnum.Mm);
                case "cm": return new Unit(v, UnitTypeEnum.Cm);
                case "in": case "inch": return new Unit(v, UnitTypeEnum.Inch);
                case "pt": return new Unit(v, UnitTypeEnum.Point);
                case "px": case "pix": return new Unit(v, UnitTypeEnum.Pixel);
                case "inhs": return new Unit(v, UnitTypeEnum.InHs);
                case "twips": return new Unit(v, UnitTypeEnum.Twips);
                case "%": case "%parent": return new Unit(Kinds.ParentPercent, v, UnitTypeEnum.Document);
                case "%page": return new Unit(Kinds.PagePercent, v, UnitTypeEnum.Document);
                default: throw new FormatException("Unité invalide : " + text);
            }
        }

        public static implicit operator Unit(string text) => Parse(text);
        public static implicit operator Unit(double value) => new Unit(value);
        public static implicit operator Unit(int value) => new Unit(value);

        /// <summary>Length in points; percentages take the given parent or page width.</summary>
        internal double ToPoints(UnitTypeEnum defaultUnit, double parent, double page)
        {
            switch (Kind)
            {
                case Kinds.Absolute:
                    return Utils.ConvertUnits(_value, _units == UnitTypeEnum.Document ? defaultUnit : _units, UnitTypeEnum.Point, 96, 96);
                case Kinds.ParentPercent: return parent * _value / 100.0;
                case Kinds.PagePercent: return page * _value / 100.0;
                default: return 0;
            }
        }

        public override string ToString()
        {
            switch (Kind)
            {
                case Kinds.Auto: return "auto";
                case Kinds.Empty: return "";
                case Kinds.ParentPercent: return _value.ToString(CultureInfo.InvariantCulture) + "%parent";
                case Kinds.PagePercent: return _value.ToString(CultureInfo.InvariantCulture) + "%page";
            }
            string suffix = _units == UnitTypeEnum.Document ? "" : _units == UnitTypeEnum.Point ? "pt" : _units == UnitTypeEnum.Pixel ? "px" : _units.ToString().ToLowerInvariant();
            return _value.ToString(CultureInfo.InvariantCulture) + suffix;
        }
    }

    public static class Utils
    {
        private static double PerInch(UnitTypeEnum u, double dpi)
        {
            switch (u)
            {
                case UnitTypeEnum.Point: return 72;
                case UnitTypeEnum.Pixel: return dpi > 0 ? dpi : 96;
                case UnitTypeEnum.Mm: return 25.4;
                case UnitTypeEnum.Cm: return 2.54;
                case UnitTypeEnum.Inch: return 1;
                case UnitTypeEnum.InHs: return 100;
                case UnitTypeEnum.Twips: return 1440;
                default: return 72;
            }
        }

        /// <summary>Converts a length between units; the dpi values are used for pixels (0 means 96).</summary>
        public static double ConvertUnits(double value, UnitTypeEnum fromUnits, UnitTypeEnum toUnits, double fromDpi, double toDpi)
        {
            return value / PerInch(fromUnits, fromDpi) * PerInch(toUnits, toDpi);
        }
    }

    /// <summary>A line: width, colour and dash style.</summary>
    public class LineDef
    {
        public LineDef() : this(new Unit(0.5, UnitTypeEnum.Point), Color.Black) { }
        public LineDef(Color color) : this(new Unit(0.5, UnitTypeEnum.Point), color) { }
        public LineDef(Unit width, Color color) : this(width, color, DashStyle.Solid) { }
        public LineDef(Unit width, Color color, DashStyle dashStyle)
        {
            Width = width; Color = color; DashStyle = dashStyle;
        }

        public Unit Width { get; }
        public Color Color { get; }
        public DashStyle DashStyle { get; }

        public static LineDef Default => new LineDef();
        public static LineDef Empty => new LineDef(new Unit(0, UnitTypeEnum.Point), Color.Transparent);

        internal double WidthPoints(UnitTypeEnum def) => Width.IsEmpty || Width.IsAuto ? 0 : Width.ToPoints(def, 0, 0);
        internal bool Visible(UnitTypeEnum def) => WidthPoints(def) > 0 && Color.A > 0;
    }
}
