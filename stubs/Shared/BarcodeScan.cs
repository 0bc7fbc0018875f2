// Stand-in support code, shared by the barcode stand-ins (Kodak KImgp, Aspose.BarCode, Bytescout; linked
// into each, internal to each): reads real barcodes with ZXing.Net 0.16.11 within an area of the image and
// only at the reading directions asked for (degrees clockwise from left-to-right: 0, 45, ... 315),
// optionally also as negatives (light bars on dark ground).
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.Linq;
using ZXing;
using ZXing.Common;
using ZXing.Multi;

namespace StandIn.Barcodes
{
    internal sealed class FoundCode
    {
        public string Text;
        public BarcodeFormat Format;
        /// <summary>Reading direction in degrees clockwise (0 = left to right).</summary>
        public int Angle;
        /// <summary>Position in the coordinates of the whole image.</summary>
        public PointF Position;
    }

    internal static class BarcodeScan
    {
        public static readonly int[] AllAngles = { 0, 45, 90, 135, 180, 225, 270, 315 };

        /// <summary>
        /// Finds the barcodes of the given formats in each area (whole image when none is given) at the
        /// given reading directions; every code once (by format and text), ordered top to bottom.
        /// </summary>
        public static List<FoundCode> Read(Bitmap image, ICollection<BarcodeFormat> formats, ICollection<int> angles,
            bool alsoNegative, bool tryHarder, IList<Rectangle> areas = null)
        {
            var found = new List<FoundCode>();
            if (formats.Count == 0 || angles.Count == 0) return found;
            if (areas == null || areas.Count == 0) areas = new[] { new Rectangle(0, 0, image.Width, image.Height) };
            var hints = new Dictionary<DecodeHintType, object>
            {
                { DecodeHintType.POSSIBLE_FORMATS, formats.ToList() },
                // Code 39 codes such as B_000000001 carry '_' in full-ASCII form (%O).
                { DecodeHintType.USE_CODE_39_EXTENDED_MODE, true },
            };
            if (tryHarder) hints[DecodeHintType.TRY_HARDER] = true;

            var wanted = new HashSet<int>(angles.Select(a => ((a % 360) + 360) % 360));
            var bases = wanted.Select(a => a % 180).Distinct().OrderBy(a => a).ToList();
            foreach (Rectangle area in areas)
            {
                Rectangle r = Rectangle.Intersect(area, new Rectangle(0, 0, image.Width, image.Height));
                if (r.Width <= 0 || r.Height <= 0) continue;
                using (Bitmap part = image.Clone(r, PixelFormat.Format32bppArgb))
                {
                    foreach (int b in bases)
                    {
                        using (Bitmap turned = Turn(part, b))
                        {
                            var passes = new List<bool> { false };
                            if (alsoNegative) passes.Add(true);
                            foreach (bool negative in passes)
                            {
                                foreach (Result res in Decode(turned, hints, negative))
                                {
                                    int o = 0;
                                    if (res.ResultMetadata != null && res.ResultMetadata.ContainsKey(ResultMetadataType.ORIENTATION))
                                        o = Convert.ToInt32(res.ResultMetadata[ResultMetadataType.ORIENTATION]);
                                    int angle = (b + o) % 360;
                                    // 2-D codes read in any direction; 1-D ones only where asked.
                                    bool twoD = res.BarcodeFormat == BarcodeFormat.QR_CODE || res.BarcodeFormat == BarcodeFormat.DATA_MATRIX
                                        || res.BarcodeFormat == BarcodeFormat.AZTEC || res.BarcodeFormat == BarcodeFormat.PDF_417;
                                    if (!twoD && !wanted.Contains(angle)) continue;
                                    if (found.Any(f => f.Text == res.Text && f.Format == res.BarcodeFormat)) continue;
                                    found.Add(new FoundCode
                                    {
                                        Text = res.Text,
                                        Format = res.BarcodeFormat,
                                        Angle = angle,
                                        Position = Back(res.ResultPoints, turned.Size, part.Size, b, r.Location)
                                    });
                                }
                            }
                        }
                    }
                }
            }
            return found.OrderBy(f => f.Position.Y).ThenBy(f => f.Position.X).ToList();
        }

        static Result[] Decode(Bitmap bmp, IDictionary<DecodeHintType, object> hints, bool negative)
        {
            LuminanceSource source = new BitmapLuminanceSource(bmp);
            if (negative) source = source.invert();
            var bitmap = new BinaryBitmap(new HybridBinarizer(new FixedDirectionSource(source)));
            var reader = new GenericMultipleBarcodeReader(new MultiFormatReader());
            Result[] results = null;
            try { results = reader.decodeMultiple(bitmap, hints); }
            catch (ReaderException) { }
            if (results == null || results.Length == 0)
            {
                // A second pass with the global-histogram binariser helps on evenly lit scans.
                var again = new BinaryBitmap(new GlobalHistogramBinarizer(new FixedDirectionSource(source)));
                try { results = reader.decodeMultiple(again, hints); }
                catch (ReaderException) { }
            }
            return results ?? new Result[0];
        }

        /// <summary>Turns the image counter-clockwise by degrees, so that codes read at that angle run left to right.</summary>
        static Bitmap Turn(Bitmap src, int degrees)
        {
            double rad = degrees * Math.PI / 180;
            double cos = Math.Abs(Math.Cos(rad)), sin = Math.Abs(Math.Sin(rad));
            int w = (int)Math.Ceiling(src.Width * cos + src.Height * sin);
            int h = (int)Math.Ceiling(src.Width * sin + src.Height * cos);
            var dst = new Bitmap(w, h, PixelFormat.Format32bppArgb);
            using (var g = Graphics.FromImage(dst))
            {
                g.Clear(Color.White);
                g.InterpolationMode = degrees % 90 == 0 ? InterpolationMode.NearestNeighbor : InterpolationMode.HighQualityBilinear;
                g.TranslateTransform(w / 2f, h / 2f);
                g.RotateTransform(-degrees);
                g.DrawImage(src, -src.Width / 2f, -src.Height / 2f, src.Width, src.Height);
            }
            return dst;
        }

        static PointF Back(ResultPoint[] points, Size turned, Size part, int degrees, Point offset)
        {
            if (points == null || points.Length == 0) return offset;
            float x = points.Average(p => p.X) - turned.Width / 2f, y = points.Average(p => p.Y) - turned.Height / 2f;
            double rad = degrees * Math.PI / 180;
            float bx = (float)(x * Math.Cos(rad) - y * Math.Sin(rad)), by = (float)(x * Math.Sin(rad) + y * Math.Cos(rad));
            return new PointF(offset.X + part.Width / 2f + bx, offset.Y + part.Height / 2f + by);
        }

        /// <summary>A luminance source that ZXing may not turn on its own, so only the asked directions are read.</summary>
        sealed class FixedDirectionSource : LuminanceSource
        {
            readonly LuminanceSource inner;

            public FixedDirectionSource(LuminanceSource inner) : base(inner.Width, inner.Height) { this.inner = inner; }

            public override byte[] getRow(int y, byte[] row) { return inner.getRow(y, row); }
            public override byte[] Matrix { get { return inner.Matrix; } }
            public override bool CropSupported { get { return inner.CropSupported; } }
            public override LuminanceSource crop(int left, int top, int width, int height)
            {
                return new FixedDirectionSource(inner.crop(left, top, width, height));
            }
            public override bool RotateSupported { get { return false; } }
            public override bool InversionSupported { get { return false; } }
        }
    }
}
