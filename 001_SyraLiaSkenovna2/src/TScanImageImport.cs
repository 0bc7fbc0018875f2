/*
 * Imports existing image or PDF files in place of scanning. Scan takes the import settings from
 * the application's current scanner and lets the user pick files filtered by that scanner's import
 * type. It then hands the files to an image manager dialog whose page events go to the pageAdd and
 * pageDone handlers. The result is true only when both the file dialog and the image manager end
 * with OK. Cancel and any exception give false, and the dialog is disposed on every path.
 */
using System;
using System.IO;
using System.Windows.Forms;

namespace SyraLia.Skenovna2
{
    //===============================================================================================
    // Typ  : TScanImageImport
    // Stav : Pouzitelny
    // Info : *
    //===============================================================================================
    [ClassInfo("Import")]
    public class TScanImageImport : TScanBase
    {
        private IScan scImport;
        private frmImageManager ImageManager;

        /// <summary>
        /// Same temp root that TDocument and TSeparateBase use for document folders; Scan creates
        /// it when missing.
        /// </summary>
        private string strTempImageFolder = string.Concat(Path.GetTempPath(), "Skenovna2\\Images\\");
        private const string _cMyClass = "Scaning.TScanImageImport.";

        //Vlastnosti--------------------------------
        public override IScanSetup Setup
        {
            // Import has no setup object: the getter gives null and the setter ignores its value.
            get
            {
                return null;
            }
            set
            {
                
            }
        }

        //Konstruktory-----------------------------
        public TScanImageImport(IScanSetup scanerSetup)
        {
            
        }

        /// <summary>
        /// Copies the capture, import and post-processing settings of another scanner into this
        /// instance's inherited fields.
        /// </summary>
        public TScanImageImport(IScan Scanner)
        {
            device = Scanner.Device;
            source = Scanner.Source;
            paperSize = Scanner.PaperSize;
            resolution = Scanner.Resolution;
            color = Scanner.Color;
            process = Scanner.Process;
            side = Scanner.Side;
            scanPropertyShow = Scanner.ScanPropertyShow;

            // Import
            import = Scanner.Import;
            importQuality = Scanner.ImportQuality;
            importWatchFolder = Scanner.ImportWatchFolder;
            importDeleteFile = Scanner.ImportDeleteFile;
            imageFileType = Scanner.ImageFileType;
            compression = Scanner.Compression;
            
            detectBlankPage = Scanner.DetectBlankPage;

            sensitive = Scanner.Sensitive;
            rotate = Scanner.Rotate;
        }

        public TScanImageImport()
        {
        }

        //Metody-----------------------------------
        public override void StopScan()
        {
            // Nothing to stop here, because the import runs inside modal dialogs.
            return;
        }

        // Hlavni metoda (spust'o scanovani dokumentu)
        public override bool Scan(ConfigManager AddInfo)
        {
            try
            {

                CtlSkenovna2.StavApplikace = "Start importu...";

                DateTime startTime = System.DateTime.Now;

                // The application's configured scanner, not this instance, decides the import type
                // read below.
                scImport = CtlSkenovna2.Scanner;

                if (!Directory.Exists(strTempImageFolder))
                {
                    Directory.CreateDirectory(strTempImageFolder);
                }

                OpenFileDialog openFile = new OpenFileDialog();
                openFile.Multiselect = true;
                // Enum.Parse needs Import to match a KeyImportType name exactly (case-sensitive).
                // Any other text throws, and the catch turns that into false. A parsed value
                // outside the three cases leaves the filter unset.
                switch ((CtlSkenovna2.KeyImportType)Enum.Parse(typeof(CtlSkenovna2.KeyImportType), scImport.Import))
                {
                    case CtlSkenovna2.KeyImportType.IMG: openFile.Filter = "Vše podporované soubory|*.tif;*.tiff;*.jpg|TIFF (*.tif, *.tiff)|*.tif;*.tiff|Grafické soubory (*.jpg, *.bmp, *.gif)|*.jpg; *.bmp;*.gif"; break;
                    case CtlSkenovna2.KeyImportType.PDF: openFile.Filter = "PDF (*.pdf)|*.pdf"; break;
                    case CtlSkenovna2.KeyImportType.ALL: openFile.Filter = "Vše podporované soubory|*.pdf;*.tif;*.tiff;*.jpg|PDF (*.pdf)|*.pdf|TIFF (*.tif, *.tiff)|*.tif;*.tiff|Grafické soubory (*.jpg, *.bmp, *.gif)|*.jpg; *.bmp;*.gif"; break;
                }
                // FilterIndex is one-based, so the first entry of the chosen filter string is
                // preselected.
                openFile.FilterIndex = 1;
                openFile.RestoreDirectory = true;

                if (openFile.ShowDialog() == DialogResult.OK)
                {
                    // Restarting the clock here keeps the time spent in the file dialog out of the
                    // logged duration. The cancel branch below still measures from the start of
                    // Scan.
                    startTime = System.DateTime.Now;

                    Utils.LogWrite("--> Start importu...", _cMyClass + "Scan", Logging.LogSeverity.Info);

                    String[] files = openFile.FileNames;

                    // Handlers are attached before the modal ShowDialog call, which blocks until
                    // the image manager closes.
                    ImageManager = new frmImageManager(files);
                    ImageManager.OnPageAdd +=new PageAddEventHandler(pageAdd);
                    ImageManager.OnPageDone += new PageDoneEventHandler(pageDone);
                    if (ImageManager.ShowDialog() == DialogResult.OK)
                    {
                        // The duration is logged in whole milliseconds: Convert.ToInt32 rounds, so
                        // 1234.7 ms is logged as 1235.
                        Utils.LogWrite(string.Format("--> Import úspěšně dokončen! Celkový čas: [{0} ms]", Convert.ToString(Convert.ToInt32(System.DateTime.Now.Subtract(startTime).TotalMilliseconds))), _cMyClass + "Scan", Logging.LogSeverity.Info);
                        return true;
                    }
                    else
                    {
                        Utils.LogWrite(string.Format("--> Import stornovan! Celkový čas: [{0} ms]", Convert.ToString(Convert.ToInt32(System.DateTime.Now.Subtract(startTime).TotalMilliseconds))), _cMyClass + "Scan", Logging.LogSeverity.Info);
                        return false;
                    }
                }
                else
                {
                    Utils.LogWrite(string.Format("--> Import stornovan! Celkový čas: [{0} ms]", Convert.ToString(Convert.ToInt32(System.DateTime.Now.Subtract(startTime).TotalMilliseconds))), _cMyClass + "Scan", Logging.LogSeverity.Info);
                    return false;
                }
            }
            catch(Exception ex)
            {
                Utils.LogWrite(ex.Message, _cMyClass + "Scan");
                return false;
            }
            finally
            {
                // Runs on success, cancel and exception alike, so the image manager never outlives
                // one Scan call.
                if (ImageManager != null)
                {
                    ImageManager.Dispose();
                    ImageManager = null;
                }
            }
        }
    }
}
