/*
 * A small progress dialog that turns incoming images into page files for the application. It works
 * in one of three modes: wrapping one existing file in an IEImage, importing image and PDF files
 * once the form is shown, or acquiring pages from a TWAIN scanner. Import and scanning both send
 * every page through AddPage. AddPage saves the page to a temp folder and lets the current
 * separator discard barcode separator sheets. It then raises OnPageAdd so a handler can choose the
 * page's destination path, moves the file there and reports the final path through OnPageDone.
 * CreatePDF and CreateMultiTIFF go the other way: they assemble a document's page files into one
 * output file, and they log and return false on any error.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Windows.Forms;

using HiComponents.IEvolution;
using PdfSharp.Drawing;
using PdfSharp.Pdf;

namespace SyraLia.Skenovna2
{
    /// <summary>
    /// Zpracování obrázků: import souborů (obrázky, PDF) a skenování přes TWAIN po stránkách,
    /// oddělování dokumentů, přesun stránek a tvorba PDF / vícestránkového TIFF z dokumentu.
    /// </summary>
    public class frmImageManager : System.Windows.Forms.Form
    {
        private const string _cMyClass = "frmImageManager.";
        /// <summary>
        /// Created on demand by AddPage. Each page gets a GUID file name, so pages from different
        /// imports or scans do not overwrite each other here.
        /// </summary>
        private string strTempImageFolder = string.Concat(Path.GetTempPath(), "Skenovna2\\Images\\");
        /// <summary>
        /// Set only by the file-list constructor and consumed once by the Shown handler.
        /// </summary>
        private string[] fFiles;
        /// <summary>
        /// Set only by the single-file constructor, together with fIEImage. MoveImageFile needs
        /// that constructor, and with the others the IEImage property returns null.
        /// </summary>
        private string fFileName;
        private IEImage fIEImage;

        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.ProgressBar pb_Status;
        private System.Windows.Forms.Label lbl_Info;

        /// <summary>
        /// OnPageAdd fires while the page still sits in the temp folder, and a handler may change
        /// TPage.FilePath to pick its destination. OnPageDone then receives the path where the file
        /// ended up.
        /// </summary>
        public event PageAddEventHandler OnPageAdd;
        public event PageDoneEventHandler OnPageDone;

        public frmImageManager()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Jeden naskenovaný soubor, načtený do IEImage (např. stránka z VRS)
        /// </summary>
        public frmImageManager(string FileName)
            : this()
        {
            fFileName = FileName;
            fIEImage = new IEImage();
            fIEImage.LoadImage(FileName);
        }

        /// <summary>
        /// Import souborů; zpracují se po zobrazení formuláře (ShowDialog)
        /// </summary>
        public frmImageManager(string[] Files)
            : this()
        {
            fFiles = Files;
            this.Shown += new EventHandler(frmImageManager_Shown);
        }

        public IEImage IEImage
        {
            get { return fIEImage; }
        }

        /// <summary>
        /// Přesune načtený soubor na cestu, kterou určila aplikace (složka dokumentu)
        /// </summary>
        public void MoveImageFile(string NewFilePath)
        {
            // The loaded image is cleared before the file it came from is moved.
            fIEImage.Clear();
            Directory.CreateDirectory(Path.GetDirectoryName(NewFilePath));
            // An existing file at the destination is deleted first so the move replaces it.
            // fFileName then follows the file, so a second move starts from the new location.
            if (File.Exists(NewFilePath))
                File.Delete(NewFilePath);
            File.Move(fFileName, NewFilePath);
            fFileName = NewFilePath;
        }

        /// <summary>
        /// Skenování ze zdroje TWAIN aktivního skeneru (zařízení, rozlišení, barva z profilu);
        /// každá stránka jde přes AddPage
        /// </summary>
        public bool StartScanTWAIN()
        {
            IScan Scanner = CtlSkenovna2.Scanner;
            using (IEViewer viewer = new IEViewer())
            {
                TWainParams twain = viewer.Image.TWainParams;
                // An empty device name leaves the TWAIN source that the library selects by
                // default.
                if (!string.IsNullOrEmpty(Scanner.Device))
                    twain.SelectSourceByName(Scanner.Device);
                int dpi;
                // A non-numeric resolution leaves XResolution as it was. Only the horizontal
                // resolution is set here.
                if (int.TryParse(Scanner.Resolution, out dpi))
                    twain.XResolution.CurrentValue = dpi;
                // Colour modes are matched on their exact display strings. Any other text leaves
                // the source's pixel type unchanged.
                if (Scanner.Color == "Černobílé")
                    twain.PixelType.CurrentValue = TWainParams.TW_BlackWhite;
                else if (Scanner.Color == "Stupně šedi (256)")
                    twain.PixelType.CurrentValue = TWainParams.TW_GrayScale;
                else if (Scanner.Color == "Barevně")
                    twain.PixelType.CurrentValue = TWainParams.TW_RGB;
                int pages = 0;
                // Each true result from Acquire is one page, and the first false ends the loop.
                // The method therefore returns false when no page was acquired at all.
                while (viewer.Image.Acquire())
                {
                    using (Bitmap bmp = viewer.Image.CreateBitmap())
                    {
                        AddPage(bmp, Scanner);
                    }
                    pages++;
                }
                return pages > 0;
            }
        }

        /// <summary>
        /// Import runs from Shown so the form is already visible while it works. The DialogResult
        /// closes the dialog with OK, or with Cancel after logging an exception. Pages added before
        /// the failure stay where AddPage put them.
        /// </summary>
        private void frmImageManager_Shown(object sender, EventArgs e)
        {
            try
            {
                ImportFiles(fFiles);
                this.DialogResult = DialogResult.OK;
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, _cMyClass + "ImportFiles");
                this.DialogResult = DialogResult.Cancel;
            }
        }

        /// <summary>
        /// Obrázky (i vícestránkové TIFF) a PDF (přes AsposePDF, kvalita podle nastavení importu)
        /// </summary>
        private void ImportFiles(string[] Files)
        {
            IScan Scanner = CtlSkenovna2.Scanner;
            // Progress counts files, not pages. With three files, one of them a ten-page PDF,
            // Maximum is 3 and the bar steps three times.
            pb_Status.Maximum = Files.Length;
            pb_Status.Value = 0;
            foreach (string file in Files)
            {
                lbl_Info.Text = Path.GetFileName(file);
                // Import runs on the UI thread, so DoEvents is what lets the label and bar repaint
                // between files.
                Application.DoEvents();
                if (Path.GetExtension(file).ToLower() == ".pdf")
                {
                    AsposePDF pdf = new AsposePDF(file);
                    int count = pdf.GetPDFPagesCount();
                    // PDF pages are numbered from 1 to count. A page whose bitmap comes back null
                    // is skipped.
                    for (int i = 1; i <= count; i++)
                    {
                        using (Bitmap bmp = pdf.GetPDFImage(i, Scanner))
                        {
                            if (bmp != null)
                                AddPage(bmp, Scanner);
                        }
                    }
                }
                else
                {
                    using (Bitmap img = LoadBitmap(file))
                    {
                        // A multi-page TIFF gives one AddPage call per frame.
                        int frames = img.GetFrameCount(FrameDimension.Page);
                        for (int i = 0; i < frames; i++)
                        {
                            img.SelectActiveFrame(FrameDimension.Page, i);
                            // The active frame is copied because img is switched to the next frame
                            // on the following pass.
                            using (Bitmap bmp = new Bitmap(img))
                            {
                                AddPage(bmp, Scanner);
                            }
                        }
                    }
                }
                pb_Status.PerformStep();
            }
        }

        /// <summary>
        /// Uloží stránku do dočasné složky, nechá ji oddělovačem zkontrolovat (čárový kód založí
        /// nový dokument, oddělovací list se zahodí), ohlásí ji aplikaci a přesune ji do složky
        /// dokumentu.
        /// </summary>
        private void AddPage(Bitmap bmp, IScan Scanner)
        {
            // A null Scanner, or any file type other than exactly "JPEG", saves the page as TIFF.
            bool tiff = Scanner == null || Scanner.ImageFileType != "JPEG";
            Directory.CreateDirectory(strTempImageFolder);
            string file = Path.Combine(strTempImageFolder, Guid.NewGuid().ToString("N") + (tiff ? ".tif" : ".jpg"));
            using (FileStream fs = File.Create(file))
            {
                bmp.Save(fs, tiff ? ImageFormat.Tiff : ImageFormat.Jpeg);
            }

            ISeparate separator = CtlSkenovna2.Separator;
            // Separate runs for every page, but a page is discarded only when the separator is
            // exactly TSeparateBarcodeSeparator. With other separator types the page is kept even
            // when Separate returns true.
            if (separator != null && separator.Separate(bmp) && separator.GetType() == typeof(TSeparateBarcodeSeparator))
            {
                File.Delete(file);
                return;
            }

            TPage page = new TPage(file, 0);
            if (OnPageAdd != null)
                OnPageAdd(page);
            // If no handler changed FilePath, the file stays in the temp folder and OnPageDone
            // receives the temp path.
            if (page.FilePath != file)
            {
                Directory.CreateDirectory(Path.GetDirectoryName(page.FilePath));
                if (File.Exists(page.FilePath))
                    File.Delete(page.FilePath);
                File.Move(file, page.FilePath);
            }
            if (OnPageDone != null)
                OnPageDone(page.FilePath);
        }

        /// <summary>
        /// PDF ze stránek dokumentu, jedna stránka PDF na obrázek; komprese "JPEG" vloží obrázky
        /// jako JPEG, jinak bezeztrátově.
        /// </summary>
        public bool CreatePDF(ScanItemCollection Pages, string FileName, string Compresse)
        {
            try
            {
                // This is a prefix test, so any name starting with "JPEG" embeds JPEG. A null or
                // any other value embeds PNG, which is lossless.
                bool jpeg = Compresse != null && Compresse.StartsWith("JPEG");
                using (PdfDocument document = new PdfDocument())
                {
                    foreach (TPage page in Pages)
                    {
                        // LoadBitmap reads the whole file into memory first, so page files are not
                        // kept open while the PDF is built.
                        using (Bitmap bmp = LoadBitmap(page.FilePath))
                        using (MemoryStream ms = new MemoryStream())
                        {
                            bmp.Save(ms, jpeg ? ImageFormat.Jpeg : ImageFormat.Png);
                            ms.Position = 0;
                            using (XImage image = XImage.FromStream(ms))
                            {
                                PdfPage pdfPage = document.AddPage();
                                // Each page takes its image's size in points, with no margin or
                                // scaling. For example, 2480 pixels at 300 dpi give 2480 / 300 ×
                                // 72 ≈ 595 points.
                                pdfPage.Width = XUnit.FromPoint(image.PointWidth);
                                pdfPage.Height = XUnit.FromPoint(image.PointHeight);
                                using (XGraphics gfx = XGraphics.FromPdfPage(pdfPage))
                                {
                                    gfx.DrawImage(image, 0, 0, image.PointWidth, image.PointHeight);
                                }
                            }
                        }
                    }
                    // The output file is created only after every page has been added. An error
                    // while loading a page therefore leaves an existing file at FileName
                    // untouched.
                    using (FileStream fs = File.Create(FileName))
                    {
                        document.Save(fs);
                    }
                }
                return true;
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, _cMyClass + "CreatePDF");
                return false;
            }
        }

        /// <summary>
        /// Vícestránkový TIFF ze stránek dokumentu; komprese podle názvu ("LZW", "ZIP / RLE",
        /// "CCITT G4 ...", "JPEG"), jinak bez komprese.
        /// </summary>
        public bool CreateMultiTIFF(ScanItemCollection Pages, string FileName, string Compresse)
        {
            try
            {
                List<string> files = new List<string>();
                foreach (TPage page in Pages)
                    files.Add(page.FilePath);
                // An empty collection returns false without creating any file.
                if (files.Count == 0)
                    return false;

                // The prefixes are tested in order, so "CCITT G4 ..." selects CCITT4. A null or
                // unrecognised name writes the TIFF uncompressed.
                IETiffCompression compression = IETiffCompression.None;
                if (Compresse != null)
                {
                    if (Compresse.StartsWith("LZW")) compression = IETiffCompression.LZW;
                    else if (Compresse.StartsWith("ZIP")) compression = IETiffCompression.Deflate;
                    else if (Compresse.StartsWith("CCITT")) compression = IETiffCompression.CCITT4;
                    else if (Compresse.StartsWith("JPEG")) compression = IETiffCompression.JPEG;
                }
                IEImage.SaveMultiPageTIFF(FileName, files, compression);
                return true;
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, _cMyClass + "CreateMultiTIFF");
                return false;
            }
        }

        /// <summary>
        /// Obrázek načtený přes souborový proud (cesty se zpětnými lomítky), soubor zůstane volný
        /// </summary>
        private static Bitmap LoadBitmap(string FileName)
        {
            // The bitmap is built over an in-memory copy of the bytes, so the file is not locked
            // and can be moved or deleted right after loading. The MemoryStream is not disposed
            // here because GDI+ needs the stream for as long as the bitmap lives.
            return new Bitmap(new MemoryStream(File.ReadAllBytes(FileName)));
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                // fIEImage exists only when the single-file constructor was used.
                if (fIEImage != null)
                {
                    fIEImage.Dispose();
                    fIEImage = null;
                }
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.pb_Status = new System.Windows.Forms.ProgressBar();
            this.lbl_Info = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // pb_Status
            // 
            this.pb_Status.Location = new System.Drawing.Point(12, 32);
            this.pb_Status.Name = "pb_Status";
            this.pb_Status.Size = new System.Drawing.Size(300, 20);
            this.pb_Status.Step = 1;
            this.pb_Status.TabIndex = 0;
            // 
            // lbl_Info
            // 
            this.lbl_Info.Location = new System.Drawing.Point(12, 9);
            this.lbl_Info.Name = "lbl_Info";
            this.lbl_Info.Size = new System.Drawing.Size(300, 20);
            this.lbl_Info.TabIndex = 1;
            // 
            // frmImageManager
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(324, 64);
            this.Controls.Add(this.lbl_Info);
            this.Controls.Add(this.pb_Status);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmImageManager";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Zpracování obrázků";
            this.ResumeLayout(false);
        }
    }
}
