// Stand-in for the ComponentOne input controls (C1.Win.C1Input), written from the program's calls.
// Built on Windows Forms: C1TextBox/C1NumericEdit over TextBox (typed Value, display formats, input
// filtering, range checks on validation), C1DateEdit over DateTimePicker, C1Label over Label,
// C1SplitButton over Button with a drop-down menu.
using System;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;

namespace C1.Win.C1Input
{
    public enum VisualStyle { Custom, System, Office2007Blue, Office2007Black, Office2007Silver, Office2010Blue, Office2010Black, Office2010Silver, Classic, Office2003, Office2003Blue, Office2003Olive, Office2003Silver, Office2013, OfficeXP, Windows7 }

    public enum FormatTypeEnum { DefaultFormat, UseEvent, CustomFormat, GeneralNumber, Currency, FixedPoint, StandardNumber, Percent, Scientific, YesNo, TrueFalse, OnOff, Integer, Hexadecimal, GeneralDate, LongDate, MediumDate, ShortDate, LongTime, MediumTime, ShortTime, DateTime, Numeric }

    [Flags]
    public enum NumericInputKeyFlags { None = 0, F9 = 1, Minus = 2, Plus = 4, Decimal = 8, X = 16, Standard = F9 | Minus | Plus | Decimal, All = 0xFF }

    [Flags]
    public enum PostValidationInheritFlags { None = 0, CaseSensitive = 1, ErrorMessage = 2, Validation = 4, All = 7 }

    [Flags]
    public enum FormatInfoInheritFlags { None = 0, CustomFormat = 1, FormatType = 2, NullText = 4, EmptyAsNull = 8, TrimStart = 16, TrimEnd = 32, All = 63 }

    [Flags]
    public enum DropDownControlButtonFlags { None = 0, UpDown = 1, DropDown = 2, Modal = 4, Custom = 8, DropDownCalendar = DropDown, All = 15 }

    public enum ErrorActionEnum { None, ResetValue, RevertEditing, SetValueOnError, ThrowException }

    /// <summary>What happens when the text can't be taken as a value, and the message shown.</summary>
    public class ErrorInfo
    {
        public bool BeepOnError { get; set; }
        public string ErrorMessage { get; set; } = "";
        public string ErrorMessageCaption { get; set; } = "";
        public bool ShowErrorMessage { get; set; } = true;
        public object ValueOnError { get; set; }
        public ErrorActionEnum ErrorAction { get; set; } = ErrorActionEnum.None;
    }

    /// <summary>A range of accepted values; a null bound is open. From a string "min;max;includeMin;includeMax" in resources.</summary>
    [TypeConverter(typeof(ValueIntervalConverter))]
    [Serializable]
    public class ValueInterval
    {
        public ValueInterval() { }
        public ValueInterval(object minValue, object maxValue, bool includeMin, bool includeMax)
        { MinValue = minValue; MaxValue = maxValue; IncludeMin = includeMin; IncludeMax = includeMax; }

        public object MinValue { get; set; }
        public object MaxValue { get; set; }
        public bool IncludeMin { get; set; } = true;
        public bool IncludeMax { get; set; } = true;

        internal bool Contains(object value)
        {
            if (value == null || value is DBNull) return true;
            if (MinValue != null && !(MinValue is DBNull))
            {
                int c = Compare(value, MinValue);
                if (c < 0 || (c == 0 && !IncludeMin)) return false;
            }
            if (MaxValue != null && !(MaxValue is DBNull))
            {
                int c = Compare(value, MaxValue);
                if (c > 0 || (c == 0 && !IncludeMax)) return false;
            }
            return true;
        }

        static int Compare(object a, object b)
        {
            if (a is DateTime da) return da.CompareTo(Convert.ToDateTime(b));
            if (a is string sa) return string.Compare(sa, Convert.ToString(b), StringComparison.CurrentCulture);
            return Convert.ToDecimal(a).CompareTo(Convert.ToDecimal(b));
        }
    }

    public class ValueIntervalConverter : TypeConverter
    {
        public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType) => sourceType == typeof(string) || base.CanConvertFrom(context, sourceType);
        public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value)
        {
            if (!(value is string s)) return base.ConvertFrom(context, culture, value);
            var p = s.Split(';');
            object Bound(int i) => p.Length > i && p[i].Trim().Length > 0 ? (object)decimal.Parse(p[i], CultureInfo.InvariantCulture) : null;
            bool Flag(int i) => p.Length <= i || p[i].Trim().Length == 0 || bool.Parse(p[i]);
            return new ValueInterval(Bound(0), Bound(1), Flag(2), Flag(3));
        }
        public override bool CanConvertTo(ITypeDescriptorContext context, Type destinationType) => destinationType == typeof(string) || base.CanConvertTo(context, destinationType);
        public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
        {
            if (destinationType == typeof(string) && value is ValueInterval v)
                return string.Format(CultureInfo.InvariantCulture, "{0};{1};{2};{3}", v.MinValue, v.MaxValue, v.IncludeMin, v.IncludeMax);
            return base.ConvertTo(context, culture, value, destinationType);
        }
    }

    public class ValueIntervalCollection : Collection<ValueInterval>
    {
        public void AddRange(ValueInterval[] items) { foreach (var i in items) if (i != null) Add(i); }
    }

    /// <summary>Checks made on a value once it is entered.</summary>
    public class PostValidation
    {
        public ValueIntervalCollection Intervals { get; } = new ValueIntervalCollection();
        public string ErrorMessage { get; set; } = "";
        public PostValidationInheritFlags Inherit { get; set; } = PostValidationInheritFlags.All;

        internal bool Accepts(object value)
        {
            if (Intervals.Count == 0) return true;
            foreach (var i in Intervals) if (i.Contains(value)) return true;
            return false;
        }
    }

    /// <summary>How a value is shown: a format type or a custom .NET format string.</summary>
    public class FormatInfo
    {
        readonly Action _changed;
        FormatTypeEnum _type;
        string _custom = "";
        internal FormatInfo(Action changed) { _changed = changed; }
        public FormatInfoInheritFlags Inherit { get; set; } = FormatInfoInheritFlags.All;
        public FormatTypeEnum FormatType { get => _type; set { _type = value; Inherit &= ~FormatInfoInheritFlags.FormatType; _changed?.Invoke(); } }
        public string CustomFormat { get => _custom; set { _custom = value ?? ""; Inherit &= ~FormatInfoInheritFlags.CustomFormat; _changed?.Invoke(); } }
    }

    public class ValidationErrorEventArgs : EventArgs
    {
        public ValidationErrorEventArgs(ErrorInfo errorInfo) { ErrorInfo = errorInfo; }
        public ErrorInfo ErrorInfo { get; }
    }
    public delegate void ValidationErrorEventHandler(object sender, ValidationErrorEventArgs e);

    /// <summary>Look of the calculator and calendar drop-downs; kept for the callers.</summary>
    public class DropDownLook
    {
        public Color BackColor { get; set; }
        public VisualStyle VisualStyle { get; set; }
        public VisualStyle VisualStyleBaseStyle { get; set; }
        public Font Font { get; set; }
        public ImeMode ImeMode { get; set; }
        public bool ShowClearButton { get; set; } = true;
        public bool ShowToday { get; set; } = true;
    }

    internal static class ValueFormat
    {
        internal static string Format(object value, FormatTypeEnum type, string custom)
        {
            if (value == null || value is DBNull) return "";
            var f = value as IFormattable;
            switch (type)
            {
                case FormatTypeEnum.CustomFormat: return f != null && !string.IsNullOrEmpty(custom) ? f.ToString(custom, null) : value.ToString();
                case FormatTypeEnum.GeneralNumber: return f?.ToString("G", null) ?? value.ToString();
                case FormatTypeEnum.Currency: return f?.ToString("C", null) ?? value.ToString();
                case FormatTypeEnum.FixedPoint: return f?.ToString("F", null) ?? value.ToString();
                case FormatTypeEnum.StandardNumber: case FormatTypeEnum.Numeric: return f?.ToString("N", null) ?? value.ToString();
                // Mono's fr-FR percent sign is U+066A: shown as "%", as under .NET.
                case FormatTypeEnum.Percent: return f?.ToString("P", null).Replace(CultureInfo.CurrentCulture.NumberFormat.PercentSymbol, "%") ?? value.ToString();
                case FormatTypeEnum.Scientific: return f?.ToString("E", null) ?? value.ToString();
                case FormatTypeEnum.Integer: return f?.ToString("0", null) ?? value.ToString();
                case FormatTypeEnum.Hexadecimal: return f?.ToString("X", null) ?? value.ToString();
                case FormatTypeEnum.YesNo: return Convert.ToBoolean(value) ? "Oui" : "Non";
                case FormatTypeEnum.TrueFalse: return Convert.ToBoolean(value) ? "Vrai" : "Faux";
                case FormatTypeEnum.OnOff: return Convert.ToBoolean(value) ? "On" : "Off";
                case FormatTypeEnum.GeneralDate: return f?.ToString("G", null) ?? value.ToString();
                case FormatTypeEnum.LongDate: return f?.ToString("D", null) ?? value.ToString();
                case FormatTypeEnum.MediumDate: return f?.ToString("dd-MMM-yy", null) ?? value.ToString();
                case FormatTypeEnum.ShortDate: return f?.ToString("d", null) ?? value.ToString();
                case FormatTypeEnum.LongTime: return f?.ToString("T", null) ?? value.ToString();
                case FormatTypeEnum.MediumTime: return f?.ToString("hh:mm tt", null) ?? value.ToString();
                case FormatTypeEnum.ShortTime: return f?.ToString("t", null) ?? value.ToString();
                case FormatTypeEnum.DateTime: return f?.ToString("g", null) ?? value.ToString();
                default: return Convert.ToString(value, CultureInfo.CurrentCulture);
            }
        }

        /// <summary>Reads text as a value of the given type; false when it can't be read.</summary>
        internal static bool TryParse(string text, Type type, FormatTypeEnum format, out object value)
        {
            value = DBNull.Value;
            text = (text ?? "").Trim();
            if (type == null || type == typeof(string)) { value = text; return true; }
            if (text.Length == 0) return true;
            var culture = CultureInfo.CurrentCulture;
            try
            {
                if (type == typeof(DateTime)) { value = DateTime.Parse(text, culture); return true; }
                if (type == typeof(bool))
                {
                    string t = text.ToLowerInvariant();
                    value = t == "oui" || t == "vrai" || t == "on" || t == "true" || t == "1";
                    return true;
                }
                bool percent = text.Contains("%") || format == FormatTypeEnum.Percent;
                string numberText = text.Replace("%", "").Replace(culture.NumberFormat.PercentSymbol, "").Replace(culture.NumberFormat.CurrencySymbol, "").Replace("\u00a0", "").Replace("\u202f", "").Replace(" ", "").Trim();
                if (culture.NumberFormat.NumberDecimalSeparator == ",") numberText = numberText.Replace('.', ',');
                decimal d = decimal.Parse(numberText, NumberStyles.Any, culture);
                if (percent) d /= 100m;
                value = Convert.ChangeType(d, type, culture);
                return true;
            }
            catch (Exception) { return false; }
        }
    }

    /// <summary>A text box holding a typed Value (DataType), shown with FormatType/CustomFormat.</summary>
    public class C1TextBox : TextBox, ISupportInitialize
    {
        object _value = DBNull.Value;
        object _lastGood = DBNull.Value;
        Type _dataType = typeof(string);
        FormatTypeEnum _formatType;
        string _customFormat = "";
        bool _settingText;

        public event EventHandler ValueChanged;
        public event ValidationErrorEventHandler ValidationError;

        public C1TextBox()
        {
            DisplayFormat = new FormatInfo(ShowValue);
            EditFormat = new FormatInfo(null);
        }

        public ErrorInfo ErrorInfo { get; } = new ErrorInfo();
        public PostValidation PostValidation { get; } = new PostValidation();
        public FormatInfo DisplayFormat { get; }
        /// <summary>
        /// EditFormat is only stored in this stub, so the text keeps the display format while the
        /// box is being edited. The library's C1TextBox switches to the edit format while the
        /// control has focus.
        /// </summary>
        public FormatInfo EditFormat { get; }
        public DropDownLook Calculator { get; } = new DropDownLook();
        public NumericInputKeyFlags NumericInputKeys { get; set; } = NumericInputKeyFlags.Standard;
        /// <summary>
        /// Ignored in this stub: no up-down or drop-down buttons are drawn. The library's C1TextBox
        /// draws the buttons named by these flags, and Calculator then styles its drop-down.
        /// </summary>
        public DropDownControlButtonFlags VisibleButtons { get; set; }
        public VisualStyle VisualStyle { get; set; }
        public VisualStyle VisualStyleBaseStyle { get; set; }
        public Color BorderColor { get; set; }
        public Padding ImagePadding { get; set; }
        public bool AutoOpen { get; set; }
        public bool TextDetached { get; set; }
        public Control Label { get; set; }

        string _editMask = "";
        public string EditMask { get => _editMask; set { _editMask = value ?? ""; if (_editMask.Length > 0) MaxLength = _editMask.Length; } }

        public virtual Type DataType
        {
            get => _dataType;
            set { _dataType = value ?? typeof(string); if (!_settingText) ValueFromText(); }
        }

        public FormatTypeEnum FormatType { get => _formatType; set { _formatType = value; ShowValue(); } }
        public string CustomFormat { get => _customFormat; set { _customFormat = value ?? ""; ShowValue(); } }

        FormatTypeEnum EffectiveFormat =>
            (DisplayFormat.Inherit & FormatInfoInheritFlags.FormatType) == 0 ? DisplayFormat.FormatType
            : (DisplayFormat.Inherit & FormatInfoInheritFlags.CustomFormat) == 0 && DisplayFormat.CustomFormat.Length > 0 ? FormatTypeEnum.CustomFormat
            : _formatType;
        string EffectiveCustom => (DisplayFormat.Inherit & FormatInfoInheritFlags.CustomFormat) == 0 ? DisplayFormat.CustomFormat : _customFormat;

        [Bindable(true)]
        public object Value
        {
            get => _value;
            set
            {
                object v = value ?? DBNull.Value;
                if (!(v is DBNull) && _dataType != null && _dataType != typeof(object) && !_dataType.IsInstanceOfType(v))
                {
                    try { v = v is string s ? (ValueFormat.TryParse(s, _dataType, _formatType, out var p) ? p : DBNull.Value) : Convert.ChangeType(v, _dataType, CultureInfo.CurrentCulture); }
                    catch (Exception) { }
                }
                bool changed = !Equals(v, _value);
                _value = v;
                _lastGood = v;
                ShowValue();
                if (changed) OnValueChanged(EventArgs.Empty);
            }
        }

        protected virtual void OnValueChanged(EventArgs e) => ValueChanged?.Invoke(this, e);

        void ShowValue()
        {
            if (TextDetached) return;
            string t = ValueFormat.Format(_value, EffectiveFormat, EffectiveCustom);
            if (t == base.Text) return;
            _settingText = true;
            try { base.Text = t; } finally { _settingText = false; }
        }

        bool ValueFromText()
        {
            if (!ValueFormat.TryParse(base.Text, _dataType, EffectiveFormat, out var v)) return false;
            if (!Equals(v, _value)) { _value = v; OnValueChanged(EventArgs.Empty); }
            return true;
        }

        protected override void OnTextChanged(EventArgs e)
        {
            base.OnTextChanged(e);
            if (!_settingText) ValueFromText();
        }

        /// <summary>Takes the text typed so far as the Value; false when it does not parse.</summary>
        public bool UpdateValueWithCurrentText() => ValueFromText();

        /// <summary>Checks the text and the accepted ranges; on a fault applies ErrorInfo. True when the value is good.</summary>
        public bool ValidateText()
        {
            bool ok = ValueFromText() && PostValidation.Accepts(_value);
            if (ok) { _lastGood = _value; return true; }
            if (ErrorInfo.BeepOnError) System.Media.SystemSounds.Beep.Play();
            if (ValidationError != null) ValidationError(this, new ValidationErrorEventArgs(ErrorInfo));
            else if (ErrorInfo.ShowErrorMessage)
            {
                string msg = !string.IsNullOrEmpty(PostValidation.ErrorMessage) ? PostValidation.ErrorMessage : ErrorInfo.ErrorMessage;
                MessageBox.Show(this, string.IsNullOrEmpty(msg) ? "Valeur incorrecte" : msg, ErrorInfo.ErrorMessageCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
            switch (ErrorInfo.ErrorAction)
            {
                case ErrorActionEnum.RevertEditing: Value = _lastGood; return false;
                case ErrorActionEnum.ResetValue: case ErrorActionEnum.SetValueOnError: Value = ErrorInfo.ValueOnError; return false;
                case ErrorActionEnum.ThrowException: throw new FormatException(ErrorInfo.ErrorMessage);
                default: return false;
            }
        }

        protected override void OnValidating(CancelEventArgs e)
        {
            base.OnValidating(e);
            if (!e.Cancel && !ValidateText() && ErrorInfo.ErrorAction == ErrorActionEnum.None) e.Cancel = true;
        }

        protected override void OnValidated(EventArgs e)
        {
            ShowValue();
            base.OnValidated(e);
        }

        bool IsNumeric => _dataType != null && (_dataType == typeof(decimal) || _dataType == typeof(double) || _dataType == typeof(float)
            || _dataType == typeof(int) || _dataType == typeof(short) || _dataType == typeof(long) || _dataType == typeof(byte));

        protected override void OnKeyPress(KeyPressEventArgs e)
        {
            base.OnKeyPress(e);
            if (e.Handled || char.IsControl(e.KeyChar)) return;
            char c = e.KeyChar;
            // The mask here only decides whether a typed character must be a digit, and EditMask
            // sets MaxLength. No literal characters of the mask are put into the text, as the
            // library's masked input does, and a mask character other than #, 0 or 9 lets any
            // character through.
            if (_editMask.Length > 0)
            {
                int pos = SelectionStart;
                char m = pos < _editMask.Length ? _editMask[pos] : '#';
                if ((m == '#' || m == '0' || m == '9') && !char.IsDigit(c)) e.Handled = true;
                return;
            }
            if (!IsNumeric) return;
            bool integral = _dataType != typeof(decimal) && _dataType != typeof(double) && _dataType != typeof(float);
            if (char.IsDigit(c) || c == ' ' || c == '%') return;
            if ((c == ',' || c == '.') && !integral) return;
            if (c == '-' && (NumericInputKeys & NumericInputKeyFlags.Minus) != 0) return;
            if (c == '+' && (NumericInputKeys & NumericInputKeyFlags.Plus) != 0) return;
            if (FormatType == FormatTypeEnum.Currency && CultureInfo.CurrentCulture.NumberFormat.CurrencySymbol.IndexOf(c) >= 0) return;
            e.Handled = true;
        }

        public void BeginInit() { }
        public void EndInit() { ShowValue(); }
    }

    /// <summary>A numeric text box: a C1TextBox whose DataType is a number (Decimal unless told), 0 at first.</summary>
    public class C1NumericEdit : C1TextBox
    {
        public C1NumericEdit()
        {
            DataType = typeof(decimal);
            FormatType = FormatTypeEnum.DefaultFormat;
            TextAlign = HorizontalAlignment.Right;
            Value = 0m;
        }
    }

    /// <summary>A date picker whose Value is an Object, as the program reads it.</summary>
    public class C1DateEdit : DateTimePicker, ISupportInitialize
    {
        public C1DateEdit()
        {
            DisplayFormat = new FormatInfo(ApplyFormat);
            EditFormat = new FormatInfo(null);
            Format = DateTimePickerFormat.Short;
        }

        public FormatInfo DisplayFormat { get; }
        public FormatInfo EditFormat { get; }
        public DropDownLook Calendar { get; } = new DropDownLook();
        public VisualStyle VisualStyle { get; set; }
        public VisualStyle VisualStyleBaseStyle { get; set; }
        public Color BorderColor { get; set; }
        public Padding ImagePadding { get; set; }
        public bool AutoOpen { get; set; }
        public DropDownControlButtonFlags VisibleButtons { get; set; }
        public Type DataType { get; set; } = typeof(DateTime);

        FormatTypeEnum _formatType = FormatTypeEnum.ShortDate;
        public FormatTypeEnum FormatType { get => _formatType; set { _formatType = value; ApplyFormat(); } }

        void ApplyFormat()
        {
            string custom = DisplayFormat.CustomFormat;
            if (!string.IsNullOrEmpty(custom)) { Format = DateTimePickerFormat.Custom; CustomFormat = custom; return; }
            switch (_formatType)
            {
                case FormatTypeEnum.LongDate: Format = DateTimePickerFormat.Long; break;
                case FormatTypeEnum.LongTime: case FormatTypeEnum.ShortTime: case FormatTypeEnum.MediumTime: Format = DateTimePickerFormat.Time; break;
                case FormatTypeEnum.GeneralDate: case FormatTypeEnum.DateTime: Format = DateTimePickerFormat.Custom; CustomFormat = "g"; break;
                default: Format = DateTimePickerFormat.Short; break;
            }
        }

        [Bindable(true)]
        public new object Value
        {
            get => base.Value;
            set
            {
                // Null, DBNull and blank text are dropped here, and the picker keeps its old date,
                // whereas the library's C1DateEdit takes DBNull as an empty value. A date outside
                // MinDate..MaxDate is clamped, where DateTimePicker itself would throw
                // ArgumentOutOfRangeException.
                if (value == null || value is DBNull || (value is string s && s.Trim().Length == 0)) return;
                DateTime d = Convert.ToDateTime(value);
                if (d < MinDate) d = MinDate;
                if (d > MaxDate) d = MaxDate;
                base.Value = d;
            }
        }

        /// <summary>
        /// Always true in this stub. The library's ValidateText checks the entered text and can
        /// report a validation error.
        /// </summary>
        public bool ValidateText() => true;

        public void BeginInit() { }
        public void EndInit() { }
    }

    /// <summary>A label that shows its Value formatted as FormatType asks.</summary>
    public class C1Label : Label, ISupportInitialize
    {
        object _value = DBNull.Value;
        FormatTypeEnum _formatType;
        string _customFormat = "";

        public event EventHandler ValueChanged;

        public VisualStyle VisualStyle { get; set; }
        public VisualStyle VisualStyleBaseStyle { get; set; }
        public Type DataType { get; set; } = typeof(string);
        public FormatTypeEnum FormatType { get => _formatType; set { _formatType = value; Show(); } }
        public string CustomFormat { get => _customFormat; set { _customFormat = value ?? ""; Show(); } }

        [Bindable(true)]
        public object Value
        {
            get => _value;
            set
            {
                object v = value ?? DBNull.Value;
                if (!(v is DBNull) && DataType != null && DataType != typeof(object) && DataType != typeof(string) && !DataType.IsInstanceOfType(v))
                {
                    try { v = Convert.ChangeType(v, DataType, CultureInfo.CurrentCulture); } catch (Exception) { }
                }
                _value = v;
                Show();
                // Mono's EndCurrentEdit does not first take the bound controls' values into the row, as
                // .NET's does: a value the program gives goes to the bound field at once.
                foreach (Binding b in DataBindings)
                    if (b.IsBinding && b.PropertyName == nameof(Value) && b.BindingManagerBase.Count > 0 && !SameAsField(b, v)) b.WriteValue();
                // Raised for each value given, also an unchanged one: the program mirrors the label in
                // other controls from here, and the binding gives the row's value again when the form shows.
                ValueChanged?.Invoke(this, EventArgs.Empty);
            }
        }

        static bool SameAsField(Binding b, object v)
        {
            object row = b.BindingManagerBase.Current;
            object field = TypeDescriptor.GetProperties(row).Find(b.BindingMemberInfo.BindingField, true)?.GetValue(row);
            if (Equals(field, v) || field == null) return true;
            if (field is DBNull || v is DBNull) return false;
            try { return Equals(field, Convert.ChangeType(v, field.GetType(), CultureInfo.CurrentCulture)); } catch (Exception) { return false; }
        }

        void Show() => Text = ValueFormat.Format(_value, _customFormat.Length > 0 && _formatType == FormatTypeEnum.DefaultFormat ? FormatTypeEnum.CustomFormat : _formatType, _customFormat);

        public void BeginInit() { }
        public void EndInit() { }
    }

    /// <summary>An entry of a C1SplitButton's menu.</summary>
    [DesignTimeVisible(false), ToolboxItem(false)]
    public class DropDownItem : Component
    {
        public string Name { get; set; }
        public string Text { get; set; } = "";
        public Image Image { get; set; }
        public bool Enabled { get; set; } = true;
        public bool Visible { get; set; } = true;
        public object Tag { get; set; }
        public event EventHandler Click;
        internal void PerformClick() => Click?.Invoke(this, EventArgs.Empty);
    }

    /// <summary>A button that opens a menu of DropDownItems.</summary>
    public class C1SplitButton : Button
    {
        public Collection<DropDownItem> Items { get; } = new Collection<DropDownItem>();
        public VisualStyle VisualStyle { get; set; }

        /// <summary>
        /// Any click on the button, after the usual Click event, opens the menu just below it. The
        /// library's C1SplitButton keeps a separate drop-down arrow, so that clicking the main part
        /// only raises Click.
        /// </summary>
        protected override void OnClick(EventArgs e)
        {
            base.OnClick(e);
            if (Items.Count == 0) return;
            var menu = new ContextMenuStrip();
            foreach (var i in Items)
            {
                if (!i.Visible) continue;
                var item = i;
                var mi = new ToolStripMenuItem(i.Text, i.Image) { Enabled = i.Enabled };
                mi.Click += (s, a) => item.PerformClick();
                menu.Items.Add(mi);
            }
            menu.Closed += (s, a) => BeginInvoke((Action)menu.Dispose);
            menu.Show(this, new Point(0, Height));
        }
    }
}
