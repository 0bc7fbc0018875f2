// Stand-in for Aspose.Pdf's rendering devices (namespace Aspose.Pdf.Devices): TiffDevice and JpegDevice turn
// PDF pages into images at a resolution. The pages are rebuilt from the images embedded in them, read with
// PdfPig 0.1.16 and drawn at their place on a white page (the case of scanned documents); text and vector
// drawing are not rendered by this stand-in. Only the members SyraLia's scanning module calls.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using StandIn.Imaging;
using UglyToad.PdfPig;
using UglyToad.PdfPig.Content;
using UglyToad.PdfPig.Tokens;

namespace Aspose.Pdf.Devices
{
    public class Resolution
    {
        public Resolution(int value) { X = value; Y = value; }
        public int X { get; private set; }
        public int Y { get; private set; }
    }

    /// <summary>
    /// Aspose.Pdf's CompressionType also has CCITT3 and RLE; this stub offers only None, LZW and
    /// CCITT4.
    /// </summary>
    public enum CompressionType { None, LZW, CCITT4 }

    /// <summary>
    /// Aspose.Pdf's ColorDepth also has Format8bpp, Format4bpp and Format1bpp; this stub has only
    /// Default.
    /// </summary>
    public enum ColorDepth { Default }

    /// <summary>Landscape: a portrait page is turned a quarter (counter-clockwise) to lie landscape.</summary>
    public enum ShapeType { None, Landscape }

    public class TiffSettings
    {
        public CompressionType Compression { get; set; } = CompressionType.LZW;
        /// <summary>Threshold for black and white (CCITT4), 0..1 of full brightness.</summary>
        public float Brightness { get; set; } = 0.5f;
        /// <summary>
        /// TiffDevice.Process never reads Depth, so the setting has no effect in this stub, unlike
        /// Aspose.Pdf, where a depth such as Format1bpp changes the written image.
        /// </summary>
        public ColorDepth Depth { get; set; }
        public ShapeType Shape { get; set; }
        /// <summary>Pages without content (less than 0.1 % dark pixels) are left out.</summary>
        public bool SkipBlankPages { get; set; }
    }

    public class TiffDevice
    {
        readonly Resolution resolution;
        readonly TiffSettings settings;

        public TiffDevice(Resolution resolution, TiffSettings settings)
        {
            this.resolution = resolution;
            this.settings = settings ?? new TiffSettings();
        }

        /// <summary>Writes pages fromPage..toPage (from 1) as one TIFF to the stream.</summary>
        public void Process(Document document, int fromPage, int toPage, Stream output)
        {
            if (fromPage < 1 || toPage > document.Pages.Count || fromPage > toPage)
                throw new ArgumentOutOfRangeException("fromPage", "Pages " + fromPage + ".." + toPage + " are not in 1.." + document.Pages.Count + ".");
            var rasters = new List<Raster>();
            try
            {
                using (PdfDocument pig = PdfDocument.Open(document.ToBytes()))
                {
                    for (int n = fromPage; n <= toPage; n++)
                    {
                        Raster r = PageRenderer.Render(pig.GetPage(n), resolution);
                        if (settings.Shape == ShapeType.Landscape && r.Bitmap.Height > r.Bitmap.Width)
                        {
                            Bitmap portrait = r.Bitmap;
                            r.Bitmap = ImageCodec.Turned(portrait, 3);
                            portrait.Dispose();
                            float d = r.DpiX; r.DpiX = r.DpiY; r.DpiY = d;
                        }
                        if (settings.SkipBlankPages && PageRenderer.IsBlank(r.Bitmap)) { r.Dispose(); continue; }
                        if (settings.Compression == CompressionType.CCITT4)
                        {
                            ImageCodec.ToBlackWhiteThreshold(r.Bitmap, (int)Math.Round(Math.Max(0, Math.Min(1, settings.Brightness)) * 255));
                            r.Kind = PixelKind.BlackWhite;
                        }
                        rasters.Add(r);
                    }
                }
                if (rasters.Count == 0) return;
                TiffCompression c = settings.Compression == CompressionType.CCITT4 ? TiffCompression.CCITT4
                    : settings.Compression == CompressionType.LZW ? TiffCompression.LZW : TiffCompression.None;
                var buffer = new MemoryStream();
                ImageCodec.SaveTiff(buffer, rasters, c);
                buffer.WriteTo(output);
            }
            finally
            {
                foreach (Raster r in rasters) r.Dispose();
            }
        }
    }

    public class JpegDevice
    {
        readonly Resolution resolution;
        readonly int quality;

        public JpegDevice(Resolution resolution, int quality)
        {
            this.resolution = resolution;
            this.quality = quality;
        }

        /// <summary>Writes the page as a JPEG image to the stream.</summary>
        public void Process(Page page, Stream output)
        {
            using (PdfDocument pig = PdfDocument.Open(page.Owner.ToBytes()))
            using (Raster r = PageRenderer.Render(pig.GetPage(page.Number), resolution))
            {
                ImageCodecInfo jpeg = ImageCodecInfo.GetImageEncoders().First(e => e.FormatID == ImageFormat.Jpeg.Guid);
                var ps = new EncoderParameters(1);
                ps.Param[0] = new EncoderParameter(System.Drawing.Imaging.Encoder.Quality, (long)Math.Max(0, Math.Min(100, quality)));
                var buffer = new MemoryStream();
                r.Bitmap.Save(buffer, jpeg, ps);
                buffer.WriteTo(output);
            }
        }
    }

    static class PageRenderer
    {
        public static Raster Render(UglyToad.PdfPig.Content.Page page, Resolution res)
        {
            int w = Math.Max(1, (int)Math.Round(page.Width * res.X / 72.0));
            int h = Math.Max(1, (int)Math.Round(page.Height * res.Y / 72.0));
            var bmp = new Bitmap(w, h, PixelFormat.Format32bppArgb);
            bool allBlackWhite = true, anyImage = false;
            using (var g = Graphics.FromImage(bmp))
            {
                g.Clear(Color.White);
                g.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic;
                foreach (IPdfImage image in page.GetImages())
                {
                    using (Image decoded = Decode(image))
                    {
                        if (decoded == null) continue;
                        anyImage = true;
                        if (image.BitsPerComponent != 1) allBlackWhite = false;
                        var b = image.Bounds;
                        float x = (float)(b.Left * res.X / 72.0), y = (float)((page.Height - b.Top) * res.Y / 72.0);
                        float bw = (float)(b.Width * res.X / 72.0), bh = (float)(b.Height * res.Y / 72.0);
                        g.DrawImage(decoded, x, y, bw, bh);
                    }
                }
            }
            return new Raster(bmp, res.X, res.Y, anyImage && allBlackWhite ? PixelKind.BlackWhite : PixelKind.Color);
        }

        static Image Decode(IPdfImage image)
        {
            try
            {
                byte[] png;
                if (image.TryGetPng(out png)) return LoadCopy(png);
                // JPEG data (DCTDecode) is a complete JPEG file as stored.
                if (HasFilter(image, "DCTDecode")) return LoadCopy(image.RawBytes.ToArray());
            }
            catch (Exception) { }
            return null;
        }

        static bool HasFilter(IPdfImage image, string name)
        {
            IToken f;
            if (!image.ImageDictionary.TryGet(NameToken.Filter, out f)) return false;
            if (f is NameToken) return ((NameToken)f).Data == name;
            if (f is ArrayToken) return ((ArrayToken)f).Data.OfType<NameToken>().Any(n => n.Data == name);
            return false;
        }

        static Image LoadCopy(byte[] bytes)
        {
            using (var ms = new MemoryStream(bytes))
            using (var img = Image.FromStream(ms))
                return ImageCodec.Copy(img);
        }

        public static bool IsBlank(Bitmap bmp)
        {
            int w = bmp.Width, h = bmp.Height;
            BitmapData data = bmp.LockBits(new Rectangle(0, 0, w, h), ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb);
            int[] row = new int[w];
            long dark = 0;
            for (int y = 0; y < h; y++)
            {
                System.Runtime.InteropServices.Marshal.Copy(data.Scan0 + y * data.Stride, row, 0, w);
                for (int x = 0; x < w; x++) if (ImageCodec.Luminance(row[x]) < 128) dark++;
            }
            bmp.UnlockBits(data);
            return dark * 1000 < (long)w * h;
        }
    }
}
