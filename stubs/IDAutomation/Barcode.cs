// Stand-in for the IDAutomation linear barcode Windows Forms control, which is not served by any
// package registry. Only the members the program calls are here; the code is drawn by ZXing.Net.
using System;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using ZXing;
using ZXing.Common;

namespace IDAutomation.Windows.Forms.LinearBarCode
{
    /// <summary>A control that shows DataToEncode as a linear barcode (EAN-13 or Interleaved 2 of 5).</summary>
    public class Barcode : Control
    {
        /// <summary>The symbologies the program uses, with the numbers it stores.</summary>
        public enum Symbologies
        {
            EAN13 = 7,
            Interleaved2of5 = 10,
        }

        /// <summary>Rotation in quarter turns.</summary>
        public enum RotationAngles
        {
            Zero_Degrees = 0,
            Ninety_Degrees = 1,
            One_Hundred_Eighty_Degrees = 2,
            Two_Hundred_Seventy_Degrees = 3,
        }

        private string dataToEncode = "0";
        private Symbologies symbology = Symbologies.Interleaved2of5;
        private RotationAngles rotation = RotationAngles.Zero_Degrees;
        private string barHeightCM = "1.0";
        private string xDimensionCM = "0.03";
        private bool showText = true;
        private bool checkCharacter;

        public Barcode()
        {
            BackColor = Color.White;
            ForeColor = Color.Black;
            Size = new Size(150, 60);
            SetStyle(ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw, true);
        }

        public string DataToEncode { get => dataToEncode; set { dataToEncode = value ?? ""; Invalidate(); } }
        public Symbologies SymbologyID { get => symbology; set { symbology = value; Invalidate(); } }
        public RotationAngles RotationAngle { get => rotation; set { rotation = value; Invalidate(); } }
        /// <summary>Height of the bars in centimetres, invariant decimal point ("1.0").</summary>
        public string BarHeightCM { get => barHeightCM; set { barHeightCM = value; Invalidate(); } }
        /// <summary>Width of the narrowest bar in centimetres ("0.03").</summary>
        public string XDimensionCM { get => xDimensionCM; set { xDimensionCM = value; Invalidate(); } }
        public string TopMarginCM { get; set; } = "0";
        public string LeftMarginCM { get; set; } = "0";
        public string TextMarginCM { get; set; } = "0";
        /// <summary>Shows the human-readable code under the bars.</summary>
        public bool ShowText { get => showText; set { showText = value; Invalidate(); } }
        /// <summary>The check digit is computed and added to the data (EAN-13: 12 digits given).</summary>
        public bool CheckCharacter { get => checkCharacter; set { checkCharacter = value; Invalidate(); } }
        public bool CheckCharacterInText { get; set; } = true;

        public string symbologyNamefromID(Symbologies id)
        {
            switch (id)
            {
                case Symbologies.EAN13: return "EAN 13";
                case Symbologies.Interleaved2of5: return "Interleaved 2 of 5";
                default: return id.ToString();
            }
        }

        private static int CmToPixels(string cm, double fallback)
        {
            double v;
            if (!double.TryParse((cm ?? "").Replace(',', '.'), NumberStyles.Float, CultureInfo.InvariantCulture, out v) || v <= 0)
                v = fallback;
            return Math.Max(1, (int)Math.Round(v / 2.54 * 96));
        }

        private string EncodedData(out BarcodeFormat format)
        {
            string digits = dataToEncode.Trim();
            if (symbology == Symbologies.EAN13)
            {
                format = BarcodeFormat.EAN_13;
                // With CheckCharacter the 12 data digits get their check digit; 13 digits are taken as they are.
                if (checkCharacter && digits.Length == 13) digits = digits.Substring(0, 12);
                return digits;
            }
            format = BarcodeFormat.ITF;
            if (digits.Length % 2 == 1) digits = "0" + digits;
            return digits;
        }

        /// <summary>The barcode as drawn on the control, rotated, at the control's size.</summary>
        public Image BMPPicture
        {
            get
            {
                var bmp = new Bitmap(Math.Max(1, Width), Math.Max(1, Height));
                using (var g = Graphics.FromImage(bmp)) DrawBarcode(g, new Rectangle(0, 0, bmp.Width, bmp.Height));
                return bmp;
            }
        }

        private Bitmap RenderCode()
        {
            BarcodeFormat format;
            string data = EncodedData(out format);
            var writer = new BarcodeWriter
            {
                Format = format,
                Options = new EncodingOptions { Height = CmToPixels(barHeightCM, 1.0), Width = 1, Margin = 0, PureBarcode = !showText },
            };
            writer.Renderer = new ZXing.Rendering.BitmapRenderer { Foreground = ForeColor, Background = BackColor, TextFont = Font };
            // The minimal width gives the number of modules; each module is XDimension wide.
            BitMatrix m = writer.Encode(data);
            writer.Options.Width = m.Width * CmToPixels(xDimensionCM, 0.03);
            if (showText) writer.Options.Height += Font.Height;
            Bitmap code = writer.Write(data);
            switch (rotation)
            {
                case RotationAngles.Ninety_Degrees: code.RotateFlip(RotateFlipType.Rotate90FlipNone); break;
                case RotationAngles.One_Hundred_Eighty_Degrees: code.RotateFlip(RotateFlipType.Rotate180FlipNone); break;
                case RotationAngles.Two_Hundred_Seventy_Degrees: code.RotateFlip(RotateFlipType.Rotate270FlipNone); break;
            }
            return code;
        }

        private void DrawBarcode(Graphics g, Rectangle area)
        {
            g.Clear(BackColor);
            try
            {
                using (Bitmap code = RenderCode())
                    g.DrawImage(code, area.X, area.Y, code.Width, code.Height);
            }
            catch (Exception ex) when (ex is ArgumentException || ex is System.FormatException || ex is WriterException)
            {
                // Data the symbology can't encode: the text is shown instead of bars.
                using (var b = new SolidBrush(ForeColor)) g.DrawString(dataToEncode, Font, b, area.Location);
            }
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            DrawBarcode(e.Graphics, ClientRectangle);
        }
    }
}
