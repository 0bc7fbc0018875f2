/*
 * Scans from a TWAIN source through frmImageManager, whose page events are forwarded to this
 * object's events. Scan sets up the image manager between Utils.StartWork and Utils.EndWork, then
 * runs StartScanTWAIN and disposes the manager on every path.
 */
using System;

namespace SyraLia.Skenovna2
{
    [ClassInfo("Twain skener")]
    public class TScanTwain : TScanBase
    {
        private const string _cMyClass = "Scaning.TScanTwain.";

        private frmImageManager ImageManager;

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

        /// <summary>
        /// Copies no settings and ignores its argument.
        /// </summary>
        public TScanTwain(IScanSetup scanerSetup)
        {
        }

        /// <summary>
        /// Set only in Scan, from CtlSkenovna2.Scanner. The constructor's parameter of the same
        /// name hides it, so the constructor never writes to this field.
        /// </summary>
        private IScan Scanner;

        /// <summary>
        /// Copies the device, page, import and image settings from the profile. The
        /// image-processing flags are not copied.
        /// </summary>
        public TScanTwain(IScan Scanner)
        {
            this.device = Scanner.Device;
            this.source = Scanner.Source;
            this.paperSize = Scanner.PaperSize;
            this.resolution = Scanner.Resolution;
            this.color = Scanner.Color;
            this.process = Scanner.Process;
            this.side = Scanner.Side;
            this.scanPropertyShow = Scanner.ScanPropertyShow;
            this.import = Scanner.Import;
            this.importQuality = Scanner.ImportQuality;
            this.importWatchFolder = Scanner.ImportWatchFolder;
            this.importDeleteFile = Scanner.ImportDeleteFile;
            this.imageFileType = Scanner.ImageFileType;
            this.compression = Scanner.Compression;
            this.detectBlankPage = Scanner.DetectBlankPage;
            this.sensitive = Scanner.Sensitive;
            this.rotate = Scanner.Rotate;
        }

        public override void StopScan()
        {
        }

        /// <summary>
        /// Returns the result of StartScanTWAIN, or false when anything throws. The elapsed time is
        /// logged only for a true result.
        /// </summary>
        public override bool Scan(ConfigManager AddInfo)
        {
            try
            {
                Utils.StartWork();
                this.Scanner = CtlSkenovna2.Scanner;

                // Page events are wired before the scan starts, so the add and done events of
                // every page reach this object's events.
                ImageManager = new frmImageManager();
                ImageManager.OnPageAdd += new PageAddEventHandler(pageAdd);
                ImageManager.OnPageDone += new PageDoneEventHandler(pageDone);
                DateTime dtStart = DateTime.Now;

                CtlSkenovna2.StavApplikace = "Start skenování...";
                Utils.LogWrite("--> Start skenování...", _cMyClass + "Scan", Logging.LogSeverity.Info);
                Utils.EndWork();
                //Začátek skenování
                if (ImageManager.StartScanTWAIN() == true)
                {
                    //Konec skenování
                    Utils.LogWrite("--> Skenování úspěšně dokončeno! Celkový čas: [" + Convert.ToString(Convert.ToInt32(DateTime.Now.Subtract(dtStart).TotalMilliseconds)) + " ms]", _cMyClass + "Scan", Logging.LogSeverity.Info);
                    return true;
                }
                return false;
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, _cMyClass + "Scan");
                return false;
            }
            finally
            {
                // The manager is disposed after either result and after an exception, so each call
                // starts with a new one.
                if (ImageManager != null)
                {
                    ImageManager.Dispose();
                    ImageManager = null;
                }
            }
        }
    }
}
