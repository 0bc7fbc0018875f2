// Stand-in support code, shared by the stand-ins for ImageEn, the Kodak imaging controls and Aspose.Pdf
// (linked into each of them, internal to each): reads and writes raster images over System.Drawing, and
// TIFF (multi-page, CCITT4/LZW/Deflate) through LibTiff.NET, because libgdiplus on Mono writes neither
// multi-page nor compressed TIFF. Images are kept as 32bpp ARGB bitmaps with a pixel kind
// (colour, grey, black-and-white) that decides how they are stored.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using BitMiracle.LibTiff.Classic;

namespace StandIn.Imaging
{
    internal enum PixelKind { Color, Gray, BlackWhite }

    internal enum TiffCompression { None, LZW, CCITT4, Deflate, JPEG, CCITT3 }

    internal sealed class Raster : IDisposable
    {
        public Bitmap Bitmap;
        public float DpiX = 96, DpiY = 96;
        public PixelKind Kind = PixelKind.Color;

        public Raster(Bitmap bitmap, float dpiX, float dpiY, PixelKind kind)
        {
            Bitmap = bitmap; DpiX = dpiX > 0 ? dpiX : 96; DpiY = dpiY > 0 ? dpiY : DpiX; Kind = kind;
        }

        public Raster Clone()
        {
            return new Raster(ImageCodec.Copy(Bitmap), DpiX, DpiY, Kind);
        }

        public void Dispose()
        {
            if (Bitmap != null) Bitmap.Dispose();
            Bitmap = null;
        }
    }

    internal static class ImageCodec
    {
        public static readonly string[] ImageExtensions = { ".tif", ".tiff", ".jpg", ".jpeg", ".png", ".bmp", ".gif" };

        public static bool IsImageFile(string path)
        {
            return ImageExtensions.Contains(Path.GetExtension(path).ToLowerInvariant());
        }

        static bool IsTiff(string path)
        {
            string ext = Path.GetExtension(path).ToLowerInvariant();
            return ext == ".tif" || ext == ".tiff";
        }

        /// <summary>A 32bpp ARGB copy that holds no file or stream open.</summary>
        public static Bitmap Copy(Image source)
        {
            var copy = new Bitmap(source.Width, source.Height, PixelFormat.Format32bppArgb);
            using (var g = Graphics.FromImage(copy))
            {
                g.Clear(Color.White);
                g.DrawImage(source, new Rectangle(0, 0, source.Width, source.Height));
            }
            return copy;
        }

        public static int PageCount(string path)
        {
            if (!IsTiff(path)) return 1;
            using (Tiff tif = OpenTiff(path))
                return tif.NumberOfDirectories();
        }

        /// <summary>Every page of the file (all directories of a TIFF, else the one image).</summary>
        public static List<Raster> LoadAll(string path)
        {
            var pages = new List<Raster>();
            if (IsTiff(path))
            {
                using (Tiff tif = OpenTiff(path))
                {
                    short n = tif.NumberOfDirectories();
                    for (short i = 0; i < n; i++)
                    {
                        tif.SetDirectory(i);
                        pages.Add(ReadDirectory(tif));
                    }
                }
            }
            else pages.Add(LoadOther(path));
            return pages;
        }

        /// <summary>One page (0-based) of the file.</summary>
        public static Raster Load(string path, int index)
        {
            if (!IsTiff(path))
            {
                if (index != 0) throw new ArgumentOutOfRangeException("index");
                return LoadOther(path);
            }
            using (Tiff tif = OpenTiff(path))
            {
                if (index < 0 || index >= tif.NumberOfDirectories()) throw new ArgumentOutOfRangeException("index");
                tif.SetDirectory((short)index);
                return ReadDirectory(tif);
            }
        }

        public static Raster Load(Stream stream)
        {
            var bytes = new MemoryStream();
            stream.CopyTo(bytes);
            bytes.Position = 0;
            if (bytes.Length > 4)
            {
                byte[] head = bytes.ToArray();
                bool tiff = (head[0] == 'I' && head[1] == 'I') || (head[0] == 'M' && head[1] == 'M');
                if (tiff)
                {
                    using (Tiff tif = Tiff.ClientOpen("stream", "r", bytes, new TiffStream()))
                    {
                        if (tif == null) throw new InvalidDataException("Not a readable TIFF.");
                        return ReadDirectory(tif);
                    }
                }
            }
            using (var img = Image.FromStream(bytes))
                return FromImage(img);
        }

        static Tiff OpenTiff(string path)
        {
            if (!File.Exists(path)) throw new FileNotFoundException("File not found.", path);
            Tiff.SetErrorHandler(new QuietHandler());
            Tiff tif = Tiff.Open(path, "r");
            if (tif == null) throw new InvalidDataException("Not a readable TIFF: " + path);
            return tif;
        }

        sealed class QuietHandler : TiffErrorHandler
        {
            public override void WarningHandler(Tiff tif, string method, string format, params object[] args) { }
            public override void WarningHandlerExt(Tiff tif, object clientData, string method, string format, params object[] args) { }
        }

        static Raster ReadDirectory(Tiff tif)
        {
            int w = tif.GetField(TiffTag.IMAGEWIDTH)[0].ToInt();
            int h = tif.GetField(TiffTag.IMAGELENGTH)[0].ToInt();
            FieldValue[] v = tif.GetField(TiffTag.BITSPERSAMPLE);
            int bits = v == null ? 1 : v[0].ToInt();
            v = tif.GetField(TiffTag.SAMPLESPERPIXEL);
            int spp = v == null ? 1 : v[0].ToInt();
            float dx = 96, dy = 96;
            v = tif.GetField(TiffTag.XRESOLUTION); if (v != null) dx = v[0].ToFloat();
            v = tif.GetField(TiffTag.YRESOLUTION); if (v != null) dy = v[0].ToFloat();
            v = tif.GetField(TiffTag.RESOLUTIONUNIT);
            if (v != null && (ResUnit)v[0].ToInt() == ResUnit.CENTIMETER) { dx *= 2.54f; dy *= 2.54f; }
            v = tif.GetField(TiffTag.PHOTOMETRIC);
            Photometric photo = v == null ? Photometric.MINISWHITE : (Photometric)v[0].ToInt();

            int[] raster = new int[w * h];
            if (!tif.ReadRGBAImageOriented(w, h, raster, Orientation.TOPLEFT))
                throw new InvalidDataException("TIFF page could not be read.");
            var bmp = new Bitmap(w, h, PixelFormat.Format32bppArgb);
            BitmapData data = bmp.LockBits(new Rectangle(0, 0, w, h), ImageLockMode.WriteOnly, PixelFormat.Format32bppArgb);
            int[] row = new int[w];
            for (int y = 0; y < h; y++)
            {
                for (int x = 0; x < w; x++)
                {
                    int p = raster[y * w + x];
                    int r = Tiff.GetR(p), g = Tiff.GetG(p), b = Tiff.GetB(p);
                    row[x] = unchecked((int)0xFF000000) | (r << 16) | (g << 8) | b;
                }
                System.Runtime.InteropServices.Marshal.Copy(row, 0, data.Scan0 + y * data.Stride, w);
            }
            bmp.UnlockBits(data);
            PixelKind kind = bits == 1 && spp == 1 ? PixelKind.BlackWhite
                : (spp == 1 && photo != Photometric.PALETTE ? PixelKind.Gray : PixelKind.Color);
            return new Raster(bmp, dx, dy, kind);
        }

        static Raster LoadOther(string path)
        {
            using (var fs = File.OpenRead(path))
            using (var img = Image.FromStream(fs))
                return FromImage(img);
        }

        static Raster FromImage(Image img)
        {
            PixelKind kind = PixelKind.Color;
            if (img.PixelFormat == PixelFormat.Format1bppIndexed) kind = PixelKind.BlackWhite;
            else if (img.PixelFormat == PixelFormat.Format16bppGrayScale) kind = PixelKind.Gray;
            return new Raster(Copy(img), img.HorizontalResolution, img.VerticalResolution, kind);
        }

        /// <summary>Saves one page; the format follows the file extension (TIFF, JPEG, PNG, BMP, GIF).</summary>
        public static void Save(string path, Raster page, TiffCompression? tiffCompression = null)
        {
            string ext = Path.GetExtension(path).ToLowerInvariant();
            if (ext == ".tif" || ext == ".tiff")
            {
                using (var fs = new FileStream(path, FileMode.Create, FileAccess.ReadWrite))
                    SaveTiff(fs, new[] { page }, tiffCompression ?? DefaultCompression(page.Kind));
                return;
            }
            ImageFormat format;
            switch (ext)
            {
                case ".jpg": case ".jpeg": format = ImageFormat.Jpeg; break;
                case ".png": format = ImageFormat.Png; break;
                case ".bmp": format = ImageFormat.Bmp; break;
                case ".gif": format = ImageFormat.Gif; break;
                default: throw new NotSupportedException("Unknown image file type: " + ext);
            }
            page.Bitmap.SetResolution(page.DpiX, page.DpiY);
            using (var ms = new MemoryStream())
            {
                page.Bitmap.Save(ms, format);
                File.WriteAllBytes(path, ms.ToArray());
            }
        }

        /// <summary>Saves one page as JPEG, whatever the file's extension.</summary>
        public static void SaveJpeg(string path, Raster page)
        {
            page.Bitmap.SetResolution(page.DpiX, page.DpiY);
            using (var ms = new MemoryStream())
            {
                page.Bitmap.Save(ms, ImageFormat.Jpeg);
                File.WriteAllBytes(path, ms.ToArray());
            }
        }

        public static TiffCompression DefaultCompression(PixelKind kind)
        {
            return kind == PixelKind.BlackWhite ? TiffCompression.CCITT4 : TiffCompression.LZW;
        }

        /// <summary>Writes the pages as one (multi-page) TIFF to a seekable stream.</summary>
        public static void SaveTiff(Stream stream, IList<Raster> pages, TiffCompression compression)
        {
            Tiff.SetErrorHandler(new QuietHandler());
            using (Tiff tif = Tiff.ClientOpen("out.tif", "w", stream, new NonClosingTiffStream()))
            {
                if (tif == null) throw new IOException("TIFF could not be created.");
                for (int i = 0; i < pages.Count; i++)
                {
                    WritePage(tif, pages[i], compression, i, pages.Count);
                    tif.WriteDirectory();
                }
                tif.Flush();
            }
        }

        sealed class NonClosingTiffStream : TiffStream
        {
            public override void Close(object clientData) { }
        }

        static void WritePage(Tiff tif, Raster page, TiffCompression compression, int index, int count)
        {
            Bitmap bmp = page.Bitmap;
            int w = bmp.Width, h = bmp.Height;
            int[] px = new int[w * h];
            BitmapData data = bmp.LockBits(new Rectangle(0, 0, w, h), ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb);
            for (int y = 0; y < h; y++)
                System.Runtime.InteropServices.Marshal.Copy(data.Scan0 + y * data.Stride, px, y * w, w);
            bmp.UnlockBits(data);

            tif.SetField(TiffTag.IMAGEWIDTH, w);
            tif.SetField(TiffTag.IMAGELENGTH, h);
            tif.SetField(TiffTag.PLANARCONFIG, PlanarConfig.CONTIG);
            tif.SetField(TiffTag.ORIENTATION, Orientation.TOPLEFT);
            tif.SetField(TiffTag.XRESOLUTION, page.DpiX);
            tif.SetField(TiffTag.YRESOLUTION, page.DpiY);
            tif.SetField(TiffTag.RESOLUTIONUNIT, ResUnit.INCH);
            if (count > 1)
            {
                tif.SetField(TiffTag.SUBFILETYPE, FileType.PAGE);
                tif.SetField(TiffTag.PAGENUMBER, index, count);
            }

            Compression c;
            switch (compression)
            {
                case TiffCompression.CCITT4: c = page.Kind == PixelKind.BlackWhite ? Compression.CCITTFAX4 : Compression.LZW; break;
                case TiffCompression.CCITT3: c = page.Kind == PixelKind.BlackWhite ? Compression.CCITTFAX3 : Compression.LZW; break;
                case TiffCompression.LZW: c = Compression.LZW; break;
                case TiffCompression.Deflate: c = Compression.ADOBE_DEFLATE; break;
                case TiffCompression.JPEG: c = page.Kind == PixelKind.BlackWhite ? Compression.CCITTFAX4 : Compression.JPEG; break;
                default: c = Compression.NONE; break;
            }

            if (page.Kind == PixelKind.BlackWhite)
            {
                tif.SetField(TiffTag.BITSPERSAMPLE, 1);
                tif.SetField(TiffTag.SAMPLESPERPIXEL, 1);
                tif.SetField(TiffTag.PHOTOMETRIC, Photometric.MINISWHITE);
                tif.SetField(TiffTag.COMPRESSION, c);
                tif.SetField(TiffTag.ROWSPERSTRIP, h);
                int stride = (w + 7) / 8;
                byte[] buf = new byte[stride * h];
                for (int y = 0; y < h; y++)
                    for (int x = 0; x < w; x++)
                        if (Luminance(px[y * w + x]) < 128) buf[y * stride + (x >> 3)] |= (byte)(0x80 >> (x & 7));
                tif.WriteEncodedStrip(0, buf, buf.Length);
                return;
            }

            bool gray = page.Kind == PixelKind.Gray;
            int spp = gray ? 1 : 3;
            tif.SetField(TiffTag.BITSPERSAMPLE, 8);
            tif.SetField(TiffTag.SAMPLESPERPIXEL, spp);
            tif.SetField(TiffTag.PHOTOMETRIC, gray ? Photometric.MINISBLACK : Photometric.RGB);
            tif.SetField(TiffTag.COMPRESSION, c);
            if (c == Compression.JPEG) { tif.SetField(TiffTag.JPEGQUALITY, 85); tif.SetField(TiffTag.ROWSPERSTRIP, 16 * ((h + 15) / 16)); }
            else tif.SetField(TiffTag.ROWSPERSTRIP, h);
            byte[] line = new byte[w * spp];
            byte[] all = new byte[w * spp * h];
            for (int y = 0; y < h; y++)
            {
                for (int x = 0; x < w; x++)
                {
                    int p = px[y * w + x];
                    if (gray) line[x] = (byte)Luminance(p);
                    else { line[3 * x] = (byte)(p >> 16); line[3 * x + 1] = (byte)(p >> 8); line[3 * x + 2] = (byte)p; }
                }
                Buffer.BlockCopy(line, 0, all, y * line.Length, line.Length);
            }
            tif.WriteEncodedStrip(0, all, all.Length);
        }

        public static int Luminance(int argb)
        {
            int r = (argb >> 16) & 0xFF, g = (argb >> 8) & 0xFF, b = argb & 0xFF;
            return (r * 299 + g * 587 + b * 114) / 1000;
        }

        static void MapPixels(Bitmap bmp, Func<int, int, int, int> map)
        {
            int w = bmp.Width, h = bmp.Height;
            BitmapData data = bmp.LockBits(new Rectangle(0, 0, w, h), ImageLockMode.ReadWrite, PixelFormat.Format32bppArgb);
            int[] row = new int[w];
            for (int y = 0; y < h; y++)
            {
                IntPtr p = data.Scan0 + y * data.Stride;
                System.Runtime.InteropServices.Marshal.Copy(p, row, 0, w);
                for (int x = 0; x < w; x++) row[x] = map(row[x], x, y);
                System.Runtime.InteropServices.Marshal.Copy(row, 0, p, w);
            }
            bmp.UnlockBits(data);
        }

        /// <summary>Turns the bitmap grey in place (luminance 0.299 R + 0.587 G + 0.114 B).</summary>
        public static void ToGray(Bitmap bmp)
        {
            MapPixels(bmp, (p, x, y) => { int l = Luminance(p); return unchecked((int)0xFF000000) | (l << 16) | (l << 8) | l; });
        }

        static readonly int[] Bayer4 = { 0, 8, 2, 10, 12, 4, 14, 6, 3, 11, 1, 9, 15, 7, 13, 5 };

        /// <summary>
        /// Ordered (4x4 Bayer) dither to black and white in place: the thresholds are spread over
        /// 0..level, so a pixel at or above level is always white and black stays black.
        /// </summary>
        public static void ToBlackWhiteOrdered(Bitmap bmp, int level)
        {
            if (level < 1) level = 1;
            if (level > 255) level = 255;
            MapPixels(bmp, (p, x, y) =>
            {
                double t = (Bayer4[(y & 3) * 4 + (x & 3)] + 0.5) / 16.0 * level;
                return Luminance(p) >= t ? unchecked((int)0xFFFFFFFF) : unchecked((int)0xFF000000);
            });
        }

        /// <summary>Plain threshold to black and white in place.</summary>
        public static void ToBlackWhiteThreshold(Bitmap bmp, int threshold)
        {
            MapPixels(bmp, (p, x, y) => Luminance(p) >= threshold ? unchecked((int)0xFFFFFFFF) : unchecked((int)0xFF000000));
        }

        /// <summary>
        /// A turned or mirrored copy, made pixel by pixel (libgdiplus' RotateFlip can corrupt memory on Mono).
        /// quarterTurns: clockwise quarter turns (0..3); mirrorX/mirrorY: flip left-right / top-bottom first.
        /// </summary>
        public static Bitmap Turned(Bitmap src, int quarterTurns, bool mirrorX = false, bool mirrorY = false)
        {
            quarterTurns = ((quarterTurns % 4) + 4) % 4;
            int w = src.Width, h = src.Height;
            int[] a = new int[w * h];
            BitmapData sd = src.LockBits(new Rectangle(0, 0, w, h), ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb);
            for (int y = 0; y < h; y++) System.Runtime.InteropServices.Marshal.Copy(sd.Scan0 + y * sd.Stride, a, y * w, w);
            src.UnlockBits(sd);
            int nw = quarterTurns % 2 == 0 ? w : h, nh = quarterTurns % 2 == 0 ? h : w;
            int[] b = new int[nw * nh];
            for (int y = 0; y < h; y++)
                for (int x = 0; x < w; x++)
                {
                    int sx = mirrorX ? w - 1 - x : x, sy = mirrorY ? h - 1 - y : y;
                    int nx, ny;
                    switch (quarterTurns)
                    {
                        case 1: nx = h - 1 - y; ny = x; break;
                        case 2: nx = w - 1 - x; ny = h - 1 - y; break;
                        case 3: nx = y; ny = w - 1 - x; break;
                        default: nx = x; ny = y; break;
                    }
                    b[ny * nw + nx] = a[sy * w + sx];
                }
            var dst = new Bitmap(nw, nh, PixelFormat.Format32bppArgb);
            BitmapData dd = dst.LockBits(new Rectangle(0, 0, nw, nh), ImageLockMode.WriteOnly, PixelFormat.Format32bppArgb);
            for (int y = 0; y < nh; y++) System.Runtime.InteropServices.Marshal.Copy(b, y * nw, dd.Scan0 + y * dd.Stride, nw);
            dst.UnlockBits(dd);
            return dst;
        }

        /// <summary>Scales the page to another resolution (a scanner set to other dpi than the sheet's).</summary>
        public static void Resample(Raster page, float dpiX, float dpiY)
        {
            if (dpiX <= 0 || dpiY <= 0 || (Math.Abs(dpiX - page.DpiX) < 0.5 && Math.Abs(dpiY - page.DpiY) < 0.5)) return;
            int w = Math.Max(1, (int)Math.Round(page.Bitmap.Width * dpiX / page.DpiX));
            int h = Math.Max(1, (int)Math.Round(page.Bitmap.Height * dpiY / page.DpiY));
            var scaled = new Bitmap(w, h, PixelFormat.Format32bppArgb);
            using (var g = Graphics.FromImage(scaled))
            {
                g.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic;
                g.DrawImage(page.Bitmap, new Rectangle(0, 0, w, h));
            }
            page.Bitmap.Dispose();
            page.Bitmap = scaled;
            page.DpiX = dpiX; page.DpiY = dpiY;
            if (page.Kind == PixelKind.BlackWhite) ToBlackWhiteThreshold(scaled, 128);
        }

        /// <summary>Image files of a folder in name order (ordinal, so the order is the same on every system).</summary>
        public static List<string> ImageFilesOf(string folder)
        {
            var files = Directory.GetFiles(folder).Where(IsImageFile).ToList();
            files.Sort(StringComparer.Ordinal);
            return files;
        }
    }
}
