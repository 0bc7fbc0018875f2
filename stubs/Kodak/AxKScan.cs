// Stand-in for the Kodak scanning ActiveX control KScan (AxKScanLib.AxKScan) and its event types. There is
// no scanner here: the stand-in device is a sheet feeder whose sheets are the image files of a folder, in
// name order (each page of a multi-page TIFF is a sheet). The folder is named by the environment variable
// SYRALIA_SCAN_FOLDER, else by the appSettings key of the same name in the program's .config file. The device
// is called "SyraLia folder scanner"; the alias "(Default)" names it too.
// Action = asStart scans the batch and raises, as the control does: BatchStart, then for each sheet
// PageStart, PageEnd (PEDelete tells a blank page; the handler sets PEFileName), the page written to
// PEFileName in IOStgFlt/IOCompression, PageDone; then BatchEnd. asJustStop (e.g. from a Stop click during
// the batch; events are pumped between sheets) ends the batch after the current sheet. The page is brought
// to ScanDpi and ScanColorMode, read by the form-processing control (FormProcCtl: KImgp, barcodes) and shown
// in the display control (DisplayCtl1: KView) when Display is on. The glass (ScanSource 1) takes one sheet.
// Only the members SyraLia's scanning module calls.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Configuration;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using StandIn.Imaging;

namespace AxKScanLib
{
    public delegate void _DKScanEvents_PageDoneEventHandler(object sender, _DKScanEvents_PageDoneEvent e);

    public delegate void _DKScanEvents_ErrorEventHandler(object sender, _DKScanEvents_ErrorEvent e);

    public class _DKScanEvents_PageDoneEvent
    {
        public _DKScanEvents_PageDoneEvent() { }
    }

    public class _DKScanEvents_ErrorEvent
    {
        public string strError;

        public _DKScanEvents_ErrorEvent(string strError) { this.strError = strError; }
    }

    public class AxKScan : Control, ISupportInitialize
    {
        public const string ScanFolderVariable = "SYRALIA_SCAN_FOLDER";
        public const string DeviceName = "SyraLia folder scanner";
        const string DefaultAlias = "(Default)";

        // ScanDpi flags and their resolutions.
        static readonly Dictionary<int, int> DpiFlags = new Dictionary<int, int>
        {
            { 2, 100 }, { 4, 150 }, { 0x200, 180 }, { 8, 200 }, { 0x10, 240 }, { 0x20, 300 },
            { 0x400, 360 }, { 0x40, 400 }, { 0x80, 600 }, { 0x800, 720 },
        };
        // ScanSize flags the device takes: A4, A5, Letter, B5, B6, Legal, Maximum, Minimum.
        static readonly int[] SizeFlags = { 16, 32, 128, 8192, 16384, 32768, 4194304, 33554432 };

        bool reserved;
        bool stopRequested;
        bool scanning;
        int scanDpi;
        int scanSize = 16;
        int scanColorMode = 2;
        string ioStgFlt = "TIFF";

        public event EventHandler BatchStart;
        public event EventHandler PageStart;
        public event EventHandler PageEnd;
        public event _DKScanEvents_PageDoneEventHandler PageDone;
        public event EventHandler BatchEnd;
        public event _DKScanEvents_ErrorEventHandler ErrorEvent;

        public AxKScan()
        {
            DeviceAlias = "";
            ScanSource = 2;
            IOCompression = 0x10;
        }

        public AxHost.State OcxState { get; set; }

        /// <summary>The display control (KView) the pages are shown in.</summary>
        public object DisplayCtl1 { get; set; }
        /// <summary>The form-processing control (KImgp) that reads each page.</summary>
        public object FormProcCtl { get; set; }

        public string CtlProductVersion { get { return typeof(AxKScan).Assembly.GetName().Version.ToString(); } }

        /// <summary>Folder whose image files are the sheets (SYRALIA_SCAN_FOLDER, variable or appSettings).</summary>
        public static string ScanFolder
        {
            get
            {
                string v = Environment.GetEnvironmentVariable(ScanFolderVariable);
                if (string.IsNullOrEmpty(v))
                {
                    try { v = ConfigurationManager.AppSettings[ScanFolderVariable]; }
                    catch (ConfigurationErrorsException) { v = null; }
                }
                return v;
            }
        }

        public string DeviceAlias { get; set; }
        public bool DeviceReserved { get { return reserved; } }
        public KScanLib.enumActiveDevice ActiveDevice { get; set; }
        public KScanLib.enumActiveDialog ActiveDialog { get; set; }
        public KScanLib.enumDeviceMethod DeviceMethod { get; set; }
        public KScanLib.enumHImageFormat HImageFormat { get; set; }
        public KScanLib.enumScanSideMode ScanSideMode { get; set; }
        public string IniFileName { get; set; }
        public bool Display { get; set; }

        /// <summary>1 glass (one sheet), 2 feeder.</summary>
        public short ScanSource { get; set; }
        public bool ScanDuplex { get; set; }
        public bool ScanBack { get; set; }
        public bool ScanBackCap { get { return true; } }
        public bool ScanDuplexCap { get { return true; } }

        /// <summary>Resolutions the device offers, as ScanDpi flags (100 to 600 dpi).</summary>
        public int ScanDpiCap { get { return 2 | 4 | 8 | 0x10 | 0x20 | 0x40 | 0x80; } }

        /// <summary>Resolution flag (4 = 150, 8 = 200, 0x20 = 300 dpi ...); 0 keeps each sheet's own resolution.</summary>
        public int ScanDpi
        {
            get { return scanDpi; }
            set
            {
                if (value != 0 && !DpiFlags.ContainsKey(value)) throw new ArgumentException("Resolution not supported by the device.", "value");
                scanDpi = value;
            }
        }

        /// <summary>Colour modes the device offers, flags: 1 black-and-white, 2 colour, 4 256 colours, 8 grey 256, 16 grey 16.</summary>
        public int ScanColorModeCap { get { return 1 | 2 | 4 | 8 | 16; } }

        public int ScanColorMode
        {
            get { return scanColorMode; }
            set
            {
                if (value != 1 && value != 2 && value != 4 && value != 8 && value != 16) throw new ArgumentException("Colour mode not supported by the device.", "value");
                scanColorMode = value;
            }
        }

        /// <summary>Paper size flag; a size the device does not take throws.</summary>
        public int ScanSize
        {
            get { return scanSize; }
            set
            {
                if (Array.IndexOf(SizeFlags, value) < 0) throw new ArgumentException("Paper size not supported by the device.", "value");
                scanSize = value;
            }
        }

        public bool DeviceDeleteEnabled { get; set; }
        public bool DeviceDeleteChecked { get; set; }
        /// <summary>Blank-page threshold: a page with fewer dark pixels than DeviceDelete per million of its area is deleted.</summary>
        public int DeviceDelete { get; set; }

        /// <summary>Storage format: "TIFF" or "JPG".</summary>
        public string IOStgFlt
        {
            get { return ioStgFlt; }
            set
            {
                string v = (value ?? "").ToUpperInvariant();
                if (v != "TIFF" && v != "JPG") throw new ArgumentException("Storage format not supported: " + value, "value");
                ioStgFlt = v;
            }
        }

        /// <summary>File extension of the storage format.</summary>
        public string IOStgFltExt { get { return ioStgFlt == "JPG" ? "jpg" : "tif"; } }

        /// <summary>TIFF compression: 0x10 none, 0x80 LZW, 1 CCITT G3, 8 CCITT G4, 0x2000 JPEG.</summary>
        public int IOCompression { get; set; }

        /// <summary>The current page was found blank (deleted by the device).</summary>
        public bool PEDelete { get; private set; }

        /// <summary>File the current page is written to after PageEnd ("" = not written).</summary>
        public string PEFileName { get; set; }

        bool Available
        {
            get
            {
                string alias = DeviceAlias ?? "";
                bool named = alias == DefaultAlias || string.Equals(alias, DeviceName, StringComparison.OrdinalIgnoreCase);
                string folder = ScanFolder;
                return named && !string.IsNullOrEmpty(folder) && Directory.Exists(folder);
            }
        }

        string NotAvailableText
        {
            get
            {
                return string.Format("Device '{0}' is not available (the stand-in scanner '{1}' needs the folder named by {2}).",
                    DeviceAlias, DeviceName, ScanFolderVariable);
            }
        }

        public KScanLib.enumAction Action
        {
            set
            {
                switch (value)
                {
                    case KScanLib.enumAction.asStart:
                        if (!Available) throw new InvalidOperationException(NotAvailableText);
                        reserved = true;
                        RunBatch();
                        break;
                    case KScanLib.enumAction.asJustStop:
                        if (scanning) stopRequested = true;
                        break;
                    case KScanLib.enumAction.aIsDeviceAvailable:
                        if (!Available) throw new InvalidOperationException(NotAvailableText);
                        break;
                    case KScanLib.enumAction.aReserveDevice:
                        if (!Available) throw new InvalidOperationException(NotAvailableText);
                        reserved = true;
                        break;
                    case KScanLib.enumAction.aReleaseDevice:
                    case KScanLib.enumAction.aReset:
                        stopRequested = false;
                        reserved = false;
                        break;
                    case KScanLib.enumAction.aDialog:
                        ShowOptionsDialog();
                        break;
                    default:
                        throw new NotSupportedException("The stand-in scanner has no image clean-up (" + value + ").");
                }
            }
        }

        /// <summary>The scan options dialog: shows the device and its folder; OK selects the device.</summary>
        void ShowOptionsDialog()
        {
            using (var dlg = new Form())
            using (var text = new Label())
            using (var ok = new Button())
            using (var cancel = new Button())
            {
                dlg.Text = "Scan options";
                dlg.FormBorderStyle = FormBorderStyle.FixedDialog;
                dlg.StartPosition = FormStartPosition.CenterScreen;
                dlg.ClientSize = new Size(380, 120);
                text.SetBounds(10, 10, 360, 60);
                string folder = ScanFolder;
                text.Text = "Device: " + DeviceName + Environment.NewLine + "Folder: " +
                    (string.IsNullOrEmpty(folder) ? "(not set: " + ScanFolderVariable + ")" : folder);
                ok.Text = "OK"; ok.DialogResult = DialogResult.OK; ok.SetBounds(214, 84, 75, 26);
                cancel.Text = "Cancel"; cancel.DialogResult = DialogResult.Cancel; cancel.SetBounds(295, 84, 75, 26);
                ok.Enabled = !string.IsNullOrEmpty(folder) && Directory.Exists(folder);
                dlg.Controls.AddRange(new Control[] { text, ok, cancel });
                dlg.AcceptButton = ok; dlg.CancelButton = cancel;
                if (dlg.ShowDialog() == DialogResult.OK) DeviceAlias = DeviceName;
            }
        }

        void RunBatch()
        {
            scanning = true;
            stopRequested = false;
            try
            {
                Raise(BatchStart);
                List<string> files = ImageCodec.ImageFilesOf(ScanFolder);
                int sheets = 0;
                foreach (string file in files)
                {
                    List<Raster> pages;
                    try { pages = ImageCodec.LoadAll(file); }
                    catch (Exception ex) { RaiseError("Sheet " + Path.GetFileName(file) + " could not be read: " + ex.Message); continue; }
                    foreach (Raster page in pages)
                    {
                        using (page)
                        {
                            if (stopRequested || (ScanSource == 1 && sheets == 1)) break;
                            ScanPage(page);
                            sheets++;
                            // Lets a Stop click reach the control between sheets.
                            Application.DoEvents();
                        }
                    }
                    if (stopRequested || (ScanSource == 1 && sheets == 1)) break;
                }
                Raise(BatchEnd);
            }
            finally
            {
                scanning = false;
                stopRequested = false;
            }
        }

        void ScanPage(Raster page)
        {
            PEDelete = false;
            PEFileName = "";
            Raise(PageStart);

            int dpi;
            if (scanDpi != 0 && DpiFlags.TryGetValue(scanDpi, out dpi)) ImageCodec.Resample(page, dpi, dpi);
            switch (scanColorMode)
            {
                case 1:
                    if (page.Kind != PixelKind.BlackWhite) ImageCodec.ToBlackWhiteThreshold(page.Bitmap, 128);
                    page.Kind = PixelKind.BlackWhite;
                    break;
                case 8:
                case 16:
                    if (page.Kind == PixelKind.Color) { ImageCodec.ToGray(page.Bitmap); page.Kind = PixelKind.Gray; }
                    break;
            }
            if (DeviceDeleteEnabled && DeviceDeleteChecked && DeviceDelete > 0)
                PEDelete = DarkPerMillion(page.Bitmap) < DeviceDelete;

            var imgp = FormProcCtl as AxKimgpLib.AxKImgp;
            if (imgp != null && !PEDelete) imgp.ProcessPage(page.Bitmap);

            Raise(PageEnd);

            if (!PEDelete && !string.IsNullOrEmpty(PEFileName))
            {
                try
                {
                    if (ioStgFlt == "JPG") ImageCodec.SaveJpeg(PEFileName, page);
                    else
                    {
                        using (var fs = new FileStream(PEFileName, FileMode.Create, FileAccess.ReadWrite))
                            ImageCodec.SaveTiff(fs, new[] { page }, TiffCompressionOf(IOCompression));
                    }
                }
                catch (Exception ex)
                {
                    RaiseError("Page could not be written to " + PEFileName + ": " + ex.Message);
                }
            }
            var view = DisplayCtl1 as AxKViewLib.AxKView;
            if (view != null && Display && !PEDelete) view.ShowPage(page.Bitmap);

            var done = PageDone;
            if (done != null) done(this, new _DKScanEvents_PageDoneEvent());
        }

        static TiffCompression TiffCompressionOf(int code)
        {
            switch (code)
            {
                case 0x80: return TiffCompression.LZW;
                case 1: return TiffCompression.CCITT3;
                case 8: return TiffCompression.CCITT4;
                case 0x2000: return TiffCompression.JPEG;
                default: return TiffCompression.None;
            }
        }

        static long DarkPerMillion(Bitmap bmp)
        {
            int w = bmp.Width, h = bmp.Height;
            var data = bmp.LockBits(new Rectangle(0, 0, w, h), System.Drawing.Imaging.ImageLockMode.ReadOnly, System.Drawing.Imaging.PixelFormat.Format32bppArgb);
            int[] row = new int[w];
            long dark = 0;
            for (int y = 0; y < h; y++)
            {
                System.Runtime.InteropServices.Marshal.Copy(data.Scan0 + y * data.Stride, row, 0, w);
                for (int x = 0; x < w; x++) if (ImageCodec.Luminance(row[x]) < 128) dark++;
            }
            bmp.UnlockBits(data);
            return dark * 1000000 / ((long)w * h);
        }

        void Raise(EventHandler handler)
        {
            if (handler != null) handler(this, EventArgs.Empty);
        }

        void RaiseError(string text)
        {
            var h = ErrorEvent;
            if (h != null) h(this, new _DKScanEvents_ErrorEvent(text));
        }

        public void BeginInit() { }
        public void EndInit() { }
    }
}
