/*
 * Imports image or PDF files into the scanning flow, either from a watch folder or as one given
 * file. Scan builds the file list from the profile's import type and hands it to a frmImageManager
 * dialog, whose page events are re-raised through the base class. After a confirmed dialog, it may
 * delete the imported files. Before each retried deletion it disposes the dialog, checks for a
 * permission error, waits until the file opens and forces garbage collection on a helper thread.
 * The dialog is disposed on every path before Scan returns.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using System.Threading;

namespace SyraLia.Skenovna2
{
    [ClassInfo("Skenování import adresáře")]
    public class TScanImageWatchFolder : TScanBase
    {
        /// <summary>
        /// Profile read from CtlSkenovna2 on each Scan call. Scan takes the import type, folder and
        /// delete flag from here, not from the fields the constructors copied.
        /// </summary>
        private IScan scImportDir;
        private frmImageManager ImageManager;
        /// <summary>
        /// Files to import. It is not assigned when the single file's extension does not suit the
        /// import type or the folder is missing.
        /// </summary>
        private string[] FilesInDirectory;
        private const string _cMyClass = "Scaning.TScanImageWatchFolder.";

        public override IScanSetup Setup
        {
            get
            {
                return null;
            }
            set { }
        }
        /// <summary>
        /// Scan creates this folder if it is missing. Nothing else in this class uses it.
        /// </summary>
        private string strTempImageFolder = Path.GetTempPath() + "Skenovna2\\Images\\";
        /// <summary>
        /// Non-empty only through the constructor that takes a file name. In that case this one
        /// file replaces the folder listing.
        /// </summary>
        private string CurrentFile = string.Empty;

        public TScanImageWatchFolder()
        {
        }

        /// <summary>
        /// Like the parameterless constructor, this leaves all settings unset and ignores its
        /// argument.
        /// </summary>
        public TScanImageWatchFolder(IScanSetup scanerSetup)
        {
        }

        /// <summary>
        /// Copies the device, page, import and image settings from the profile. The
        /// image-processing flags are not copied.
        /// </summary>
        public TScanImageWatchFolder(IScan Scanner)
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

        /// <summary>
        /// Same copying as the profile constructor, and it also records the single file that Scan
        /// will import instead of the folder.
        /// </summary>
        public TScanImageWatchFolder(IScan Scanner, string CreatedFileName)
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
            this.CurrentFile = CreatedFileName;
        }

        /// <summary>
        /// Does nothing, because the import runs entirely inside the modal dialog.
        /// </summary>
        public override void StopScan()
        {
        }

        /// <summary>
        /// Returns true whenever a file list was found, whether the dialog was confirmed or
        /// cancelled. It returns false for an empty list or on an exception, for example when
        /// Import is not a KeyImportType name and Enum.Parse throws.
        /// </summary>
        public override bool Scan(ConfigManager AddInfo)
        {
            try
            {

                CtlSkenovna2.StavApplikace = "Start importu adresáře...";
                DateTime dtStart = DateTime.Now;
                scImportDir = CtlSkenovna2.Scanner;

                if (!Directory.Exists(this.strTempImageFolder))
                {
                    Directory.CreateDirectory(this.strTempImageFolder);
                }

                Utils.LogWrite("--> Start importu adresáře...", _cMyClass + "Scan", Logging.LogSeverity.Info);

                #region ZískaniSeznamuSouborů
                // ------------------------
                // Získání seznamu souborů
                // ------------------------
                if (CurrentFile != string.Empty)
                {
                    // The single file is taken only if its upper-case extension suits the import
                    // type. IMG takes JPG, TIF, TIFF, BMP and GIF, PDF takes only PDF, and ALL
                    // takes both groups. For example, "scan.Pdf" under IMG is skipped.
                    switch (((CtlSkenovna2.KeyImportType)Enum.Parse(typeof(CtlSkenovna2.KeyImportType), scImportDir.Import)))
                    {
                        case CtlSkenovna2.KeyImportType.IMG:
                            if (Path.GetExtension(CurrentFile).ToUpper() == ".JPG" || Path.GetExtension(CurrentFile).ToUpper() == ".TIF" || Path.GetExtension(CurrentFile).ToUpper() == ".TIFF" || Path.GetExtension(CurrentFile).ToUpper() == ".BMP" || Path.GetExtension(CurrentFile).ToUpper() == ".GIF")
                            {
                                this.FilesInDirectory = new string[1];
                                this.FilesInDirectory[0] = CurrentFile;
                            }
                            break;
                        case CtlSkenovna2.KeyImportType.PDF:
                            if (Path.GetExtension(CurrentFile).ToUpper() == ".PDF")
                            {
                                this.FilesInDirectory = new string[1];
                                this.FilesInDirectory[0] = CurrentFile;
                            }
                            break;
                        case CtlSkenovna2.KeyImportType.ALL:
                            if (Path.GetExtension(CurrentFile).ToUpper() == ".JPG" ||
                                Path.GetExtension(CurrentFile).ToUpper() == ".TIF" ||
                                Path.GetExtension(CurrentFile).ToUpper() == ".TIFF" ||
                                Path.GetExtension(CurrentFile).ToUpper() == ".BMP" ||
                                Path.GetExtension(CurrentFile).ToUpper() == ".GIF" ||
                                Path.GetExtension(CurrentFile).ToUpper() == ".PDF")
                            {
                                this.FilesInDirectory = new string[1];
                                this.FilesInDirectory[0] = CurrentFile;
                            }
                            break;
                    }
                }
                else if (Directory.Exists(scImportDir.ImportWatchFolder))
                {
                    // Folder mode lists only the top level of ImportWatchFolder, using the same
                    // groups of extensions as the single-file switch.
                    switch (((CtlSkenovna2.KeyImportType)Enum.Parse(typeof(CtlSkenovna2.KeyImportType), scImportDir.Import)))
                    {
                        case CtlSkenovna2.KeyImportType.IMG:
                            // Files ending in ".tiff" are covered by "*.tif" through the prefix
                            // match in GetWatchFolderFiles.
                            this.FilesInDirectory = GetWatchFolderFiles(scImportDir.ImportWatchFolder, "*.jpg|*.tif|*.bmp|*.gif");
                            break;
                        case CtlSkenovna2.KeyImportType.PDF:
                            this.FilesInDirectory = GetWatchFolderFiles(scImportDir.ImportWatchFolder, "*.pdf");
                            break;
                        case CtlSkenovna2.KeyImportType.ALL:
                            this.FilesInDirectory = GetWatchFolderFiles(scImportDir.ImportWatchFolder, "*.pdf|*.jpg|*.tif|*.bmp|*.gif");
                            break;
                    }
                }
                #endregion

                // Files are deleted only after the dialog closes and only when it was confirmed.
                if (FilesInDirectory != null && FilesInDirectory.Length > 0)
                {
                    // The dialog receives the whole list. Its page events go to the base class's
                    // pageAdd and pageDone, which raise this object's events.
                    this.ImageManager = new frmImageManager(FilesInDirectory);
                    ImageManager.OnPageAdd += new PageAddEventHandler(pageAdd);
                    ImageManager.OnPageDone += new PageDoneEventHandler(pageDone);

                    // Only OK counts as confirmed. Any other dialog result is logged as cancelled
                    // and leaves the files in place.
                    bool imported = ImageManager.ShowDialog() == DialogResult.OK;
                    if (imported)
                    {
                        Utils.LogWrite("--> Import adresáře úspěšně dokončen! Celkový čas: [" + Convert.ToString(Convert.ToInt32(DateTime.Now.Subtract(dtStart).TotalMilliseconds)) + " ms]", _cMyClass + "Scan", Logging.LogSeverity.Info);
                    }
                    else
                    {
                        Utils.LogWrite("--> Import adresáře stornovan! Celkový čas: [" + Convert.ToString(Convert.ToInt32(DateTime.Now.Subtract(dtStart).TotalMilliseconds)) + " ms]", _cMyClass + "Scan", Logging.LogSeverity.Info);
                    }

                    // Smazat soubor?
                    if (imported && scImportDir.ImportDeleteFile == "1")
                    {
                        // Deletion runs only when the profile's ImportDeleteFile is exactly "1".
                        foreach (string file in FilesInDirectory)
                        {
                            // The delete is retried up to three times. A file that stays locked
                            // is left in the folder, and the log says so below.
                            for (int c = 0; DeleteFileAfterImport(file) == false && c < 3; c++)
                            {
                                // The dialog may still hold files open, so it is disposed before
                                // the first wait. Later passes find it already null.
                                if (ImageManager != null)
                                {
                                    ImageManager.Dispose();
                                    ImageManager = null;
                                }
                                // Waiting will not clear a permission error, so the retries stop.
                                // A sharing lock or any other failure keeps the retries going.
                                if (FileAccessDenied(file))
                                    break;
                                // Between attempts the file is polled until it opens, and
                                // collections run on a helper thread and then here. This lets
                                // finalizers of dropped streams release their file handles.
                                WaitForFile(file);
                                Collect();
                                GC.Collect();
                            }
                            // Success is judged by the file being gone, not by the result of the
                            // last delete attempt.
                            if (!File.Exists(file))
                                Utils.LogWrite(string.Format("Soubor: {0} byl úspěšně smazán", file), _cMyClass + "Scan", Logging.LogSeverity.Info);
                            else
                                Utils.LogWrite(string.Format("Soubor: {0} nelze smazat", file), _cMyClass + "Scan");
                        }
                    }
                    return true;
                }
                else
                {
                    return false;
                }
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, _cMyClass + "Scan");
                return false;
            }
            finally
            {
                // The deletion loop may already have set the dialog to null, so it is checked
                // before disposing, including after an exception.
                if (ImageManager != null)
                {
                    ImageManager.Dispose();
                    ImageManager = null;
                }
            }
        }

        /// <summary>
        /// Splits "*.jpg|*.tif" into separate patterns, each matched against the folder's files.
        /// The results are concatenated in pattern order.
        /// </summary>
        private string[] GetWatchFolderFiles(string path, string searchPattern)
        {
            // For example, "*.pdf|*.jpg" becomes "*.pdf" and "*.jpg". Each pattern drops its
            // leading "*" and becomes an upper-case extension prefix such as ".PDF", so "x.jpgx"
            // also matches "*.jpg".
            string[] patterns = searchPattern.Split(new char[] { '|' });
            List<string> files = new List<string>();

            foreach (string pattern in patterns)
            {
                // As on Windows, "*.tif" takes ".TIF" and ".tiff" too (Mono's GetFiles matches the
                // pattern case-sensitively and exactly).
                files.AddRange(Array.FindAll(Directory.GetFiles(path), f => Path.GetExtension(f).ToUpper().StartsWith(pattern.Substring(1).ToUpper())));
            }
            return files.ToArray();
        }

        /// <summary>
        /// Returns true only for UnauthorizedAccessException, such as a read-only file opened for
        /// writing. A sharing violation, a missing file or any other error gives false, so the
        /// caller keeps retrying.
        /// </summary>
        private bool FileAccessDenied(string fileName)
        {
            try
            {
                using (FileStream fs = new FileStream(fileName, FileMode.Open, FileAccess.ReadWrite)) { }
                return false;
            }
            catch (UnauthorizedAccessException)
            {
                return true;
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// Returns true also when the file no longer exists, and false for any exception from the
        /// delete.
        /// </summary>
        private bool DeleteFileAfterImport(string deletefile)
        {
            try
            {
                if (File.Exists(deletefile))
                    File.Delete(deletefile);
                return true;
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// Polls every 500 ms until the file opens for read and write, at most 10 times; a missing
        /// file also fails to open.
        /// </summary>
        private void WaitForFile(string fileName)
        {
            bool fileReady = false;
            // The 500 ms sleep follows every try, even a successful one. Each try first runs
            // Collect, which can wait up to another 500 ms, so ten failed tries take roughly ten
            // seconds.
            for (int tries = 0; fileReady == false && tries < 10; tries++)
            {
                try
                {
                    Utils.LogWrite("Očekávání uvolňování souboru...", _cMyClass + "WaitForFile", Logging.LogSeverity.Info);
                    Collect();
                    FileStream fs = new FileStream(fileName, FileMode.Open, FileAccess.ReadWrite);
                    fs.Close();
                    fs.Dispose();
                    fileReady = true;
                }
                catch (Exception ex)
                {
                    Utils.LogWrite(ex.Message, _cMyClass + "WaitForFile");
                }

                Thread.Sleep(500);
            }
        }

        /// <summary>
        /// Runs on the helper thread that Collect starts. Waiting for pending finalizers lets
        /// objects that own file handles close them.
        /// </summary>
        private void ThreadCollector()
        {
            GC.Collect();
            GC.WaitForPendingFinalizers();
        }

        /// <summary>
        /// Runs the collection on a separate thread and waits for it at most 500 ms. A thread still
        /// running after that is aborted, so the caller is held for no longer than that.
        /// </summary>
        private void Collect()
        {
            Thread ThreadCollect = new Thread(new ThreadStart(ThreadCollector));

            Utils.LogWrite("Očekávání ukončení procesu...", _cMyClass + "Collect", Logging.LogSeverity.Info);

            ThreadCollect.Start();

            if (!ThreadCollect.Join(500))
                ThreadCollect.Abort();
        }
    }
}
