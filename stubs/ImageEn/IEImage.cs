// Stand-in for ImageEn .NET's IEImage (HiComponents.IEvolution): an image over System.Drawing.Bitmap that
// really loads, saves (TIFF incl. multi-page, JPEG, PNG, BMP, GIF), flips, rotates, turns black-and-white
// or grey, and acquires pages one by one from the TWAIN stand-in device (TWainParams: a folder of image files).
// Only the members SyraLia's scanning module calls.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.IO;
using System.Windows.Forms;
using StandIn.Imaging;

namespace HiComponents.IEvolution
{
    /// <summary>Input/output parameters of the image: the file it was last loaded from or saved to.</summary>
    public class IOParams
    {
        public string FileName { get; set; }
        /// <summary>Number of pages in the file last loaded (multi-page TIFF).</summary>
        public int ImageCount { get; internal set; }
        /// <summary>Index of the page last loaded.</summary>
        public int ImageIndex { get; internal set; }
        /// <summary>TIFF compression for SaveImage; null = CCITT4 for black-and-white, LZW otherwise.</summary>
        public IETiffCompression? TIFF_Compression { get; set; }
    }

    public enum IETiffCompression { None, LZW, CCITT4, Deflate, JPEG }

    public class IEImage : IDisposable
    {
        public enum FlipDir { IE_FLIP_HORIZONTAL, IE_FLIP_VERTICAL }
        public enum DitherType { IE_DITHER_ORDERED }

        Raster raster;
        readonly IOParams ioParams = new IOParams();
        TWainParams twainParams;

        /// <summary>Raised after every change of the pixels (the viewer repaints).</summary>
        public event EventHandler Changed;

        public IOParams IOParams { get { return ioParams; } }

        public TWainParams TWainParams { get { return twainParams ?? (twainParams = new TWainParams()); } }

        public bool IsEmpty { get { return raster == null; } }
        public int Width { get { return raster == null ? 0 : raster.Bitmap.Width; } }
        public int Height { get { return raster == null ? 0 : raster.Bitmap.Height; } }
        public int DpiX { get { return raster == null ? 0 : (int)Math.Round(raster.DpiX); } }
        public int DpiY { get { return raster == null ? 0 : (int)Math.Round(raster.DpiY); } }

        internal Bitmap Bitmap { get { return raster == null ? null : raster.Bitmap; } }

        void OnChanged()
        {
            var h = Changed;
            if (h != null) h(this, EventArgs.Empty);
        }

        void Replace(Raster r)
        {
            if (raster != null) raster.Dispose();
            raster = r;
            OnChanged();
        }

        Raster Current
        {
            get
            {
                if (raster == null) throw new InvalidOperationException("The image is empty.");
                return raster;
            }
        }

        public void LoadImage(string fileName)
        {
            LoadImage(fileName, 0);
        }

        /// <summary>Loads page <paramref name="index"/> (0-based) of a (multi-page) file.</summary>
        public void LoadImage(string fileName, int index)
        {
            Raster r = ImageCodec.Load(fileName, index);
            ioParams.ImageCount = ImageCodec.PageCount(fileName);
            ioParams.ImageIndex = index;
            ioParams.FileName = fileName;
            Replace(r);
        }

        /// <summary>Takes a copy of the bitmap (at its own resolution).</summary>
        public void CreateFromBitmap(Bitmap bitmap)
        {
            PixelKind kind = bitmap.PixelFormat == PixelFormat.Format1bppIndexed ? PixelKind.BlackWhite : PixelKind.Color;
            Replace(new Raster(ImageCodec.Copy(bitmap), bitmap.HorizontalResolution, bitmap.VerticalResolution, kind));
        }

        /// <summary>Saves to the file; the format follows the extension. The file becomes IOParams.FileName.</summary>
        public void SaveImage(string fileName)
        {
            TiffCompression? c = null;
            if (ioParams.TIFF_Compression.HasValue) c = (TiffCompression)(int)ioParams.TIFF_Compression.Value;
            ImageCodec.Save(fileName, Current, c);
            ioParams.FileName = fileName;
        }

        /// <summary>
        /// Writes the image files as the pages of one multi-page TIFF, in the order given; every page of a
        /// multi-page source is taken. compress: CCITT4 for black-and-white pages and LZW for the others,
        /// else uncompressed.
        /// </summary>
        public static void SaveMultiPageTIFF(string fileName, IEnumerable<string> imageFiles, bool compress)
        {
            SaveMultiPageTIFF(fileName, imageFiles, compress ? IETiffCompression.CCITT4 : IETiffCompression.None);
        }

        /// <summary>
        /// As above with a chosen compression (CCITT4 applies to black-and-white pages, the others get LZW;
        /// JPEG applies to colour and grey pages, black-and-white ones get CCITT4).
        /// </summary>
        public static void SaveMultiPageTIFF(string fileName, IEnumerable<string> imageFiles, IETiffCompression compression)
        {
            var pages = new List<Raster>();
            try
            {
                foreach (string f in imageFiles) pages.AddRange(ImageCodec.LoadAll(f));
                if (pages.Count == 0) throw new ArgumentException("No pages to save.", "imageFiles");
                using (var fs = new FileStream(fileName, FileMode.Create, FileAccess.ReadWrite))
                    ImageCodec.SaveTiff(fs, pages, (TiffCompression)(int)compression);
            }
            finally
            {
                foreach (Raster r in pages) r.Dispose();
            }
        }

        /// <summary>Number of pages (frames) in an image file.</summary>
        public static int GetImageCount(string fileName)
        {
            return ImageCodec.PageCount(fileName);
        }

        /// <summary>A new bitmap (copy) of the image; the caller owns it.</summary>
        public Bitmap CreateBitmap()
        {
            Raster r = Current;
            Bitmap b = ImageCodec.Copy(r.Bitmap);
            b.SetResolution(r.DpiX, r.DpiY);
            return b;
        }

        public void Clear()
        {
            Replace(null);
            ioParams.FileName = null;
            ioParams.ImageCount = 0;
            ioParams.ImageIndex = 0;
        }

        public void Flip(FlipDir dir)
        {
            Raster r = Current;
            Bitmap old = r.Bitmap;
            r.Bitmap = ImageCodec.Turned(old, 0, dir == FlipDir.IE_FLIP_HORIZONTAL, dir == FlipDir.IE_FLIP_VERTICAL);
            old.Dispose();
            OnChanged();
        }

        /// <summary>Rotates counter-clockwise by angle degrees (90 turns left, 270 turns right).</summary>
        public void Rotate(double angle, bool antialias)
        {
            Raster r = Current;
            double a = ((angle % 360) + 360) % 360;
            if (a == 0) return;
            if (a == 90 || a == 180 || a == 270)
            {
                // Counter-clockwise a degrees = (360 - a) / 90 clockwise quarter turns.
                Bitmap old = r.Bitmap;
                r.Bitmap = ImageCodec.Turned(old, (int)((360 - a) / 90));
                old.Dispose();
                if (a != 180) { float d = r.DpiX; r.DpiX = r.DpiY; r.DpiY = d; }
                OnChanged();
                return;
            }
            Bitmap src = r.Bitmap;
            double rad = a * Math.PI / 180;
            double cos = Math.Abs(Math.Cos(rad)), sin = Math.Abs(Math.Sin(rad));
            int w = (int)Math.Ceiling(src.Width * cos + src.Height * sin);
            int h = (int)Math.Ceiling(src.Width * sin + src.Height * cos);
            var dst = new Bitmap(w, h, PixelFormat.Format32bppArgb);
            using (var g = Graphics.FromImage(dst))
            {
                g.Clear(Color.White);
                g.InterpolationMode = antialias ? InterpolationMode.HighQualityBicubic : InterpolationMode.NearestNeighbor;
                g.SmoothingMode = antialias ? SmoothingMode.AntiAlias : SmoothingMode.None;
                g.TranslateTransform(w / 2f, h / 2f);
                g.RotateTransform((float)-a);
                g.DrawImage(src, -src.Width / 2f, -src.Height / 2f, src.Width, src.Height);
            }
            src.Dispose();
            r.Bitmap = dst;
            if (r.Kind == PixelKind.BlackWhite) ImageCodec.ToBlackWhiteThreshold(dst, 128);
            OnChanged();
        }

        /// <summary>Black and white by ordered dither; level: brightness from which a pixel is always white (0-255).</summary>
        public void ConvertToBlackWhite(DitherType dither, int level)
        {
            Raster r = Current;
            ImageCodec.ToBlackWhiteOrdered(r.Bitmap, level);
            r.Kind = PixelKind.BlackWhite;
            OnChanged();
        }

        public void ConvertToGray()
        {
            Raster r = Current;
            if (r.Kind != PixelKind.BlackWhite)
            {
                ImageCodec.ToGray(r.Bitmap);
                r.Kind = PixelKind.Gray;
            }
            OnChanged();
        }

        /// <summary>Opens the source selection; with a single source it is chosen without a dialog.</summary>
        public bool SelectTWainSource()
        {
            TWainParams p = TWainParams;
            if (p.Sources.Count == 0) return false;
            if (p.Sources.Count == 1) { p.ActiveSource = 0; return true; }
            using (var dlg = new Form())
            using (var list = new ListBox())
            using (var ok = new Button())
            using (var cancel = new Button())
            {
                dlg.Text = "Select source";
                dlg.FormBorderStyle = FormBorderStyle.FixedDialog;
                dlg.StartPosition = FormStartPosition.CenterScreen;
                dlg.ClientSize = new Size(320, 200);
                list.SetBounds(8, 8, 304, 150);
                foreach (string s in p.Sources) list.Items.Add(s);
                list.SelectedIndex = Math.Max(0, Math.Min(p.ActiveSource, p.Sources.Count - 1));
                ok.Text = "OK"; ok.DialogResult = DialogResult.OK; ok.SetBounds(156, 166, 75, 26);
                cancel.Text = "Cancel"; cancel.DialogResult = DialogResult.Cancel; cancel.SetBounds(237, 166, 75, 26);
                dlg.Controls.AddRange(new Control[] { list, ok, cancel });
                dlg.AcceptButton = ok; dlg.CancelButton = cancel;
                if (dlg.ShowDialog() != DialogResult.OK || list.SelectedIndex < 0) return false;
                p.ActiveSource = list.SelectedIndex;
                return true;
            }
        }

        /// <summary>
        /// Scans one sheet with the active TWAIN source: the next sheet of its folder (image files in name
        /// order, each page of a multi-page TIFF a sheet), at the set pixel type and resolution, becomes this
        /// image. Returns false when no sheet is left (the feeder is then ready for the next batch) or no
        /// source can be opened (no folder set, or the folder does not exist).
        /// </summary>
        public bool Acquire()
        {
            Raster sheet = TWainParams.NextSheet();
            if (sheet == null) return false;
            ioParams.FileName = null;
            ioParams.ImageCount = 1;
            ioParams.ImageIndex = 0;
            Replace(sheet);
            return true;
        }

        public void Dispose()
        {
            if (raster != null) raster.Dispose();
            raster = null;
        }
    }
}
