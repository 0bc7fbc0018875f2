/*
 * Drives an ActiveX scanner control through a batch and turns each captured page into the base
 * class's page events. Scan takes the shared controls from frmComponents, attaches the handlers in
 * this class, starts the batch by setting the control's Action and then detaches the handlers.
 * During the batch, PageStart sets up barcode reading. PageEnd decides whether a page is dropped
 * or gets a numbered file in the temporary folder, and PageDone runs separation and raises the
 * page events; BatchStart and BatchEnd map to the start and stop events. The handlers share state
 * only through IsBlankPage, IsBarCodeCap, AxKScanFileName and the inherited PageCount.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.IO;
using System.Threading;
using DevExpress.Utils;
using DevExpress.XtraEditors;
using DevExpress.XtraBars;

namespace SyraLia.Skenovna2
{
    [ClassInfo("VRS (Image Controls)")]
    public class TScanImageControls : TScanBase
    {
        /// <summary>
        /// Prefix for log source names. Each method appends its own name, which gives, for example,
        /// "Scaning.TScanImageControls.Scan".
        /// </summary>
        private const string _cMyClass = "Scaning.TScanImageControls.";

        public AxKScanLib.AxKScan axKScan;
        public AxKViewLib.AxKView axKScanView;
        public AxKimgpLib.AxKImgp axKImgp;
        private frmImageManager ImageManager;
        /// <summary>
        /// Path of the current page's image. PageEnd sets it and PageDone reads it, and it is an
        /// empty string for a dropped page.
        /// </summary>
        private string AxKScanFileName = string.Empty;
        private ISeparate separator;
        /// <summary>
        /// Folder under the system temp path where PageEnd names each kept page. This class does
        /// not create it.
        /// </summary>
        private string strTempImageFolder = Path.GetTempPath() + "Skenovna2\\Images\\";
        private IScan scanner;

        /// <summary>
        /// Set when the processing control has barcode capture on. It tells PageDone that PageEnd
        /// already added the page, so only the done event is left.
        /// </summary>
        private bool IsBarCodeCap;
        /// <summary>
        /// PageEnd sets this for a page that is dropped or taken as a barcode separator sheet, and
        /// PageDone sets it after a failure. While it is true, PageDone raises no page events.
        /// </summary>
        private bool IsBlankPage;

        /// <summary>
        /// Always null, and the setter ignores its value.
        /// </summary>
        public override IScanSetup Setup
        {
            get
            {
                return null;
            }
            set { }
        }

        public AxKScanLib.AxKScan AxKScan { get => axKScan; set => axKScan = value; }
        public AxKViewLib.AxKView AxKView { get => axKScanView; set => axKScanView = value; }
        public IScan Scanner { get => scanner; set => scanner = value; }

        /// <summary>
        /// Binds no controls and copies no settings. Scan later takes the controls from
        /// frmComponents itself.
        /// </summary>
        public TScanImageControls(IScanSetup scanerSetup)
        {
        }

        /// <summary>
        /// Binds the shared controls held by frmComponents and copies the profile's device, page
        /// and image-processing settings. The import settings and ScanPropertyShow are not copied.
        /// An exception is only logged, so the fields after the failing line keep their defaults.
        /// </summary>
        public TScanImageControls(IScan Scanner)
        {
            try
            {
                this.axKScan = frmComponents.AxKScan;
                this.axKScanView = frmComponents.AxKView;
                this.axKImgp = frmComponents.AxKImgp;

                this.axKScan.Name = "axKScan";
                this.axKScanView.Name = "axKScanView";
                this.axKImgp.Name = "axKImgp";

                this.axKScan.OcxState = null;
                this.axKScanView.OcxState = null;
                this.axKImgp.OcxState = null;

                this.device = Scanner.Device;
                this.source = Scanner.Source;
                this.paperSize = Scanner.PaperSize;
                this.resolution = Scanner.Resolution;
                this.color = Scanner.Color;
                this.process = Scanner.Process;
                this.side = Scanner.Side;
                this.imageFileType = Scanner.ImageFileType;
                this.compression = Scanner.Compression;
                this.detectBlankPage = Scanner.DetectBlankPage;
                this.sensitive = Scanner.Sensitive;
                this.rotate = Scanner.Rotate;
                this.autoBrightnessEnable = Scanner.AutoBrightnessEnable;
                this.autoContrastEnable = Scanner.AutoContrastEnable;
                this.autoOrientationEnable = Scanner.AutoOrientationEnable;
                this.grayscaleDeskew = Scanner.GrayscaleDeskew;
                this.fillHolesEnable = Scanner.FillHolesEnable;
                this.ignoreHolesEnable = Scanner.IgnoreHolesEnable;
                this.deskewEdgesEnable = Scanner.DeskewEdgesEnable;
                this.deskewContentEnable = Scanner.DeskewContentEnable;
                this.edgeFillEnable = Scanner.EdgeFillEnable;
                this.cropEnable = Scanner.CropEnable;
                this.blackBorder = Scanner.BlackBorder;
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "TScanImageControls");
            }
        }

        /// <summary>
        /// Binds the controls the same way as the profile constructor but copies no settings.
        /// </summary>
        public TScanImageControls()
        {
            try
            {
                this.axKScan = frmComponents.AxKScan;
                this.axKScanView = frmComponents.AxKView;
                this.axKImgp = frmComponents.AxKImgp;

                this.axKScan.Name = "axKScan";
                this.axKScanView.Name = "axKScanView";
                this.axKImgp.Name = "axKImgp";

                this.axKScan.OcxState = null;
                this.axKScanView.OcxState = null;
                this.axKImgp.OcxState = null;
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "TScanImageControls");
            }
        }

        /// <summary>
        /// Returns false when the control has no device alias or when an exception occurs.
        /// Otherwise it returns IsBlankPage as the last page's handlers left it. The profile and
        /// the separator are read from CtlSkenovna2 on each call, not from the fields the
        /// constructor filled.
        /// </summary>
        public override bool Scan(ConfigManager AddInfo)
        {
            try
            {
                IsBlankPage = false;
                scanner = CtlSkenovna2.Scanner; separator = CtlSkenovna2.Separator;
                axKScan = frmComponents.AxKScan;
                axKImgp = frmComponents.AxKImgp;
                if (axKScan.DeviceAlias == "" || axKScan.DeviceAlias == null)
                {
                    MessageBox.Show("Scanner není nastaven! Prosím, upravte nastavení profilu nebo kontaktujte administrátora!", "Chyba skenování", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    return false;
                }

                // A new frmComponents is built for the profile when the control points at a
                // different device than the profile names, or when its device is not reserved. For
                // example, alias "A" with profile device "B" triggers it. The new object is not
                // kept, and the controls are then read again from frmComponents.
                if (axKScan.DeviceAlias != scanner.Device || AxKScan.DeviceReserved == false)
                {
                    new frmComponents(scanner);
                    axKScan = frmComponents.AxKScan;
                    axKImgp = frmComponents.AxKImgp;
                    Utils.LogWrite("Skener [" + axKScan.DeviceAlias + "] připraven k skenováni!", _cMyClass + "Scan", Logging.LogSeverity.Info);
                }

                DateTime dtStart = DateTime.Now;


                CtlSkenovna2.StavApplikace = "Start skenování...";
                Utils.LogWrite("--> Start skenování...", _cMyClass + "Scan", Logging.LogSeverity.Info);
                // Začátek skenování
                AddScanEventHandler();
                // Setting asStart begins the batch. The handlers attached just before are removed
                // as soon as this assignment returns, so only events raised before that point
                // reach them.
                axKScan.Action = KScanLib.enumAction.asStart;
                // Konec skenování
                RemoveScanEventHandler();
                Utils.LogWrite("--> Skenování úspěšně dokončeno! Celkový čas: [" + Convert.ToString(Convert.ToInt32(DateTime.Now.Subtract(dtStart).TotalMilliseconds)) + " ms]", _cMyClass + "Scan", Logging.LogSeverity.Info);
                return IsBlankPage;
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, _cMyClass + "Scan");
                // Handlers are detached on failure too. Otherwise a later Scan would attach them a
                // second time and every event would be handled twice.
                RemoveScanEventHandler();
                return false;
            }
        }

        /// <summary>
        /// Raises the stop event first, then tells the control to stop with asJustStop. Any
        /// failure, such as having no bound control, is only logged.
        /// </summary>
        public override void StopScan()
        {
            try
            {
                StopScanEvent();
                axKScan.Action = KScanLib.enumAction.asJustStop;
                Utils.LogWrite("Skenování bylo zastaveno...", _cMyClass + "StopScan", Logging.LogSeverity.Info);
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, _cMyClass + "StopScan");
            }
        }

        /// <summary>
        /// Works on frmComponents.AxKScan, the same object AddScanEventHandler attaches to, so each
        /// removal matches an earlier attachment.
        /// </summary>
        private void RemoveScanEventHandler()
        {
            frmComponents.AxKScan.BatchStart -= new EventHandler(axKScan_BatchStart);
            frmComponents.AxKScan.PageStart -= new EventHandler(axKScan_PageStart);
            frmComponents.AxKScan.PageEnd -= new EventHandler(axKScan_PageEnd);
            frmComponents.AxKScan.PageDone -= new AxKScanLib._DKScanEvents_PageDoneEventHandler(axKScan_PageDone);
            frmComponents.AxKScan.BatchEnd -= new EventHandler(axKScan_BatchEnd);
            frmComponents.AxKScan.ErrorEvent -= new AxKScanLib._DKScanEvents_ErrorEventHandler(axKScan_Error);
        }

        /// <summary>
        /// Attaches the six control events. Each call adds another subscription, so every call must
        /// be paired with RemoveScanEventHandler.
        /// </summary>
        private void AddScanEventHandler()
        {
            frmComponents.AxKScan.BatchStart += new EventHandler(axKScan_BatchStart);
            frmComponents.AxKScan.PageStart += new EventHandler(axKScan_PageStart);
            frmComponents.AxKScan.PageEnd += new EventHandler(axKScan_PageEnd);
            frmComponents.AxKScan.PageDone += new AxKScanLib._DKScanEvents_PageDoneEventHandler(axKScan_PageDone);
            frmComponents.AxKScan.BatchEnd += new EventHandler(axKScan_BatchEnd);
            frmComponents.AxKScan.ErrorEvent += new AxKScanLib._DKScanEvents_ErrorEventHandler(axKScan_Error);
        }
        #region ActiveX
        #region Scan atributy
        /// <summary>
        /// The start of the control's batch is reported as the base class's start event.
        /// </summary>
        public void axKScan_BatchStart(object sender, EventArgs e)
        {
            StartScanEvent();
        }

        /// <summary>
        /// IsBarCodeCap is cleared for each page and set again only when barcode capture is on. In
        /// that case Code 3 of 9 at orientation 0 with slow quality is requested.
        /// </summary>
        public void axKScan_PageStart(object sender, EventArgs e)
        {
            IsBarCodeCap = false;
            if (axKImgp.BarcodeCap == true)
            {
                IsBarCodeCap = true;
                axKImgp.Barcode = true;
                axKImgp.BarType = (int)frmComponents.BarCodeType.CODE3OF9;
                axKImgp.BarOrientation = (int)frmComponents.BarOrientation.BARORIENTATION0;
                axKImgp.BarQuality = KimgpLib.enumBarQuality.bqSlow;
                Thread.Sleep(1);
            }
        }

        /// <summary>
        /// Runs after a page is captured and before PageDone. It decides the file name the control
        /// saves to and whether PageDone may use the page.
        /// </summary>
        public void axKScan_PageEnd(object sender, EventArgs e)
        {
            try
            {
                // A page the control flags with PEDelete gets an empty file name and does not
                // advance PageCount, and PageDone will skip it.
                if (axKScan.PEDelete == true)
                {
                    axKScan.PEFileName = "";
                    AxKScanFileName = "";
                    IsBlankPage = true;
                }
                else
                {
                    // PageCount is never reset in this class, so numbering continues across
                    // batches of the same object. For example, the seventh kept page with
                    // extension "TIF" becomes "007.tif", and from the thousandth page on, names
                    // have four digits.
                    this.PageCount += 1;
                    IsBlankPage = false;

                    AxKScanFileName = Path.Combine(this.strTempImageFolder,
                                     string.Format("{0:000}", this.PageCount) + "." + this.axKScan.IOStgFltExt.ToLower());
                    axKScan.PEFileName = AxKScanFileName;

                    List<string> barcodes = new List<string>();

                    // čárové kódy
                    if (this.axKImgp.BarcodeCap == true)
                    {
                        IsBarCodeCap = true;
                        if (axKImgp.PEBarCodeCount > 0)
                        {
                            // The control's barcode index starts at 1, so the loop runs from 1
                            // through PEBarCodeCount inclusive and passes each index as a short.
                            for (int i = 1; i <= axKImgp.PEBarCodeCount; i++)
                            {
                                barcodes.Add(axKImgp.get_PEBarCodeString(Convert.ToInt16(i)));
                            }

                            // The return value of Separate is not used here. Only the separator's
                            // runtime type decides what happens next.
                            separator.Separate(barcodes.ToArray());

                            // The type must be exactly TSeparateBarcodeSeparator, so a subclass
                            // does not match. With that separator, a page carrying barcodes is a
                            // separator sheet: it is marked blank and never added.
                            if (separator.GetType() == typeof(TSeparateBarcodeSeparator))
                            {
                                IsBlankPage = true;
                                return;
                            }
                        }

                        // A barcode-capture page that is not a separator is added here with page
                        // number 0. Whatever page.FilePath holds after the add event becomes the
                        // file the control saves to.
                        TPage page = new TPage(AxKScanFileName, 0);
                        base.pageAdd(page);
                        axKScan.PEFileName = page.FilePath;
                        AxKScanFileName = page.FilePath;

                        IsBlankPage = false;
                        Thread.Sleep(1);
                    }
                }
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, _cMyClass + "axKScan_PageEnd");
            }
        }

        /// <summary>
        /// Raises the page events for a page that PageEnd kept. With barcode capture, the page was
        /// already added in PageEnd, so only the done event with the control's file name remains.
        /// Otherwise the saved image is loaded into a frmImageManager and passed to the separator
        /// as a bitmap, then the page is added, moved to page.FilePath and reported done.
        /// </summary>
        public void axKScan_PageDone(object sender, AxKScanLib._DKScanEvents_PageDoneEvent e)
        {
            try
            {
                if (!IsBlankPage)
                {
                    if (IsBarCodeCap)
                    {
                        Utils.LogWrite("IsBarCodeCap", _cMyClass + "axKScan_PageDone", Logging.LogSeverity.Info);
                        base.pageDone(axKScan.PEFileName);
                    }
                    else
                    {
                        Utils.LogWrite("Before ImageManager", _cMyClass + "axKScan_PageDone", Logging.LogSeverity.Info);
                        ImageManager = new frmImageManager(AxKScanFileName);
                        Utils.LogWrite("Before Separate", _cMyClass + "axKScan_PageDone", Logging.LogSeverity.Info);
                        // A page counts as a separator sheet only when Separate returns true and
                        // the separator is exactly TSeparateBarcodeSeparator; such a page is
                        // neither added nor moved. With any other separator, the page is added
                        // even when Separate returns true.
                        if (separator.Separate(ImageManager.IEImage.CreateBitmap()))
                            if (separator.GetType() == typeof(TSeparateBarcodeSeparator))
                            {
                                Utils.LogWrite("Before IsSeparated && separator.GetType()", _cMyClass + "axKScan_PageDone", Logging.LogSeverity.Info);
                                return;
                            }

                        Utils.LogWrite("Before AddPage", _cMyClass + "axKScan_PageDone", Logging.LogSeverity.Info);

                        TPage page = new TPage(AxKScanFileName, 0);
                        base.pageAdd(page);
                        // The move follows the add event, so the file lands at the path
                        // page.FilePath holds after the handlers ran, and pageDone reports that
                        // same path.
                        ImageManager.MoveImageFile(page.FilePath);
                        base.pageDone(page.FilePath);
                        Utils.LogWrite("After AddPage", _cMyClass + "axKScan_PageDone", Logging.LogSeverity.Info);
                    }
                }
                else
                {
                    Utils.LogWrite("IsBlankPage", _cMyClass + "axKScan_PageDone", Logging.LogSeverity.Info);
                }

                return;
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, _cMyClass + "axKScan_PageDone");
                // After a failure the page is marked blank, which is also what Scan returns if
                // this was the last page.
                IsBlankPage = true;
            }
            finally
            {
                // The image manager is disposed on every path, including the separator return. A
                // full collection is then forced so its image is dropped before the next page.
                if (ImageManager != null)
                {
                    ImageManager.Dispose();
                    ImageManager = null;

                    GC.Collect();
                }
            }
        }

        /// <summary>
        /// The end of the control's batch is reported as the base class's stop event.
        /// </summary>
        public void axKScan_BatchEnd(object sender, EventArgs e)
        {
            StopScanEvent();
        }



        /// <summary>
        /// The control's error text is passed as LogWrite's second argument, where the other calls
        /// pass the source name.
        /// </summary>
        public void axKScan_Error(object sender,
          AxKScanLib._DKScanEvents_ErrorEvent e)
        {
            Utils.LogWrite("--> Error...", e.strError, Logging.LogSeverity.Error);
        }
        #endregion
        #endregion
    }
}
