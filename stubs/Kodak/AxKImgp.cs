// Stand-in for the Kodak image-processing ActiveX control KImgp (AxKimgpLib.AxKImgp) and the page view KView
// (AxKViewLib.AxKView). KImgp is the scanner's form-processing control: for each scanned page, when Barcode
// is on, it reads the page's real barcodes through ZXing.Net (types from BarType, directions from
// BarOrientation) and offers them as PEBarCodeCount / get_PEBarCodeString(1..n). KView shows the scanned page.
// Only the members SyraLia's scanning module calls.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using StandIn.Barcodes;
using ZXing;

namespace AxKimgpLib
{
    public class AxKImgp : Control, ISupportInitialize
    {
        readonly List<string> pageCodes = new List<string>();

        public AxHost.State OcxState { get; set; }

        /// <summary>The control's automation object, handed to AxKScan.FormProcCtl.</summary>
        public object Dispatch { get { return this; } }

        /// <summary>The stand-in reads barcodes.</summary>
        public bool BarcodeCap { get { return true; } }

        /// <summary>Read barcodes on the pages the scanner passes (switched on page by page).</summary>
        public bool Barcode { get; set; }

        /// <summary>Barcode types, flags: 1 Code 3 of 9, 2 Interleaved 2 of 5, 4 Code 128, 8 EAN/UPC, 0x40 Codabar, 0x80 Code 93, 0x400 Aztec, 0x1000 DataMatrix.</summary>
        public int BarType { get; set; }

        /// <summary>Reading directions, flags: 1 = 0°, 2 = 90°, 4 = 180°, 8 = 270° (clockwise from left to right).</summary>
        public int BarOrientation { get; set; }

        public KimgpLib.enumBarQuality BarQuality { get; set; }

        /// <summary>Number of barcodes found on the current page.</summary>
        public short PEBarCodeCount { get { return (short)pageCodes.Count; } }

        /// <summary>Barcode text number index (from 1) of the current page.</summary>
        public string get_PEBarCodeString(short index)
        {
            if (index < 1 || index > pageCodes.Count) throw new ArgumentOutOfRangeException("index");
            return pageCodes[index - 1];
        }

        /// <summary>Called by the scanner for each page (before its PageEnd event).</summary>
        internal void ProcessPage(Bitmap page)
        {
            pageCodes.Clear();
            if (!Barcode) return;
            var formats = new List<BarcodeFormat>();
            if ((BarType & 1) != 0) formats.Add(BarcodeFormat.CODE_39);
            if ((BarType & 2) != 0) formats.Add(BarcodeFormat.ITF);
            if ((BarType & 4) != 0) formats.Add(BarcodeFormat.CODE_128);
            if ((BarType & 8) != 0) formats.AddRange(new[] { BarcodeFormat.EAN_13, BarcodeFormat.EAN_8, BarcodeFormat.UPC_A, BarcodeFormat.UPC_E });
            if ((BarType & 0x40) != 0) formats.Add(BarcodeFormat.CODABAR);
            if ((BarType & 0x80) != 0) formats.Add(BarcodeFormat.CODE_93);
            if ((BarType & 0x400) != 0) formats.Add(BarcodeFormat.AZTEC);
            if ((BarType & 0x1000) != 0) formats.Add(BarcodeFormat.DATA_MATRIX);
            var angles = new List<int>();
            if ((BarOrientation & 1) != 0) angles.Add(0);
            if ((BarOrientation & 2) != 0) angles.Add(90);
            if ((BarOrientation & 4) != 0) angles.Add(180);
            if ((BarOrientation & 8) != 0) angles.Add(270);
            foreach (FoundCode c in BarcodeScan.Read(page, formats, angles, false, BarQuality == KimgpLib.enumBarQuality.bqSlow))
                pageCodes.Add(c.Text);
        }

        public void BeginInit() { }
        public void EndInit() { }
    }
}

namespace AxKViewLib
{
    /// <summary>Shows the page the scanner last displayed, fitted to the control.</summary>
    public class AxKView : Control, ISupportInitialize
    {
        Bitmap page;

        public AxKView()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.UserPaint | ControlStyles.ResizeRedraw, true);
        }

        public AxHost.State OcxState { get; set; }

        /// <summary>The control's automation object, handed to AxKScan.DisplayCtl1.</summary>
        public object Dispatch { get { return this; } }

        internal void ShowPage(Bitmap bitmap)
        {
            if (page != null) page.Dispose();
            page = (Bitmap)bitmap.Clone();
            Invalidate();
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            e.Graphics.Clear(BackColor);
            if (page == null) return;
            float scale = Math.Min((float)ClientSize.Width / page.Width, (float)ClientSize.Height / page.Height);
            int w = (int)(page.Width * scale), h = (int)(page.Height * scale);
            e.Graphics.DrawImage(page, (ClientSize.Width - w) / 2, (ClientSize.Height - h) / 2, w, h);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && page != null) { page.Dispose(); page = null; }
            base.Dispose(disposing);
        }

        public void BeginInit() { }
        public void EndInit() { }
    }
}
