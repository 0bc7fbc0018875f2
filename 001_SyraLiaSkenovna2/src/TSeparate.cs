/*
 * Separator stages that decide where a new document begins in the scanned stream. TSeparateBase
 * holds the configured key, display name and search options, and raises OnDocumentAdd through
 * documentDone. It gives every Separate overload a default of false, meaning no new document. The
 * two barcode separators override the bitmap, file and barcode-list overloads. A recognized or
 * accepted barcode becomes a new TDocument with ID 0 and its own temp folder, which is reported
 * through the event, and the call returns true.
 */
using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using Microsoft.Win32;

namespace SyraLia.Skenovna2
{
    //===============================================================================================
    // Typ  : TSeparateBase : IStage
    // Stav : Pouzitelny
    // Info : *
    //===============================================================================================
    public abstract class TSeparateBase : ISeparate, IStage
    {
        private const string _cMyClass = "Separate.TSeparateBase.";
        private string key;
        private string displayName;
        /// <summary>
        /// The search options are stored as raw strings without parsing or validation.
        /// </summary>
        private string area;
        private string orientation;
        private string searchMirroded;
        private string searchNegative;
        /// <summary>
        /// Same temp root as the import stage and the TDocument folders, and read-only here.
        /// </summary>
        private string tempImageFolder = string.Concat(Path.GetTempPath(), "Skenovna2\\Images\\");

        //Vlastnosti--------------------------------
        public string Key
        {
            get
            {
                return key;
            }
            set
            {
                key = value;
            }
        }
        public string DisplayName
        {
            get
            {
                return displayName;
            }
            set
            {
                displayName = value;
            }
        }
        public string Area
        {
            get
            {
                return area;
            }
            set
            {
                area = value;
            }
        }
        public string Orientation
        {
            get
            {
                return orientation;
            }
            set
            {
                orientation = value;
            }
        }
        public string SearchMirroded
        {
            get
            {
                return searchMirroded;
            }
            set
            {
                searchMirroded = value;
            }
        }
        public string SearchNegative
        {
            get
            {
                return searchNegative;
            }
            set
            {
                searchNegative = value;
            }
        }
        public string TempImageFolder
        {
            get
            {
                return tempImageFolder;
            }
        }

        //UDALOSTI----------------------------------
        public event DocumentAddEventHandler OnDocumentAdd;
        /// <summary>
        /// Raises OnDocumentAdd synchronously. An exception from a handler, or from raising the
        /// event with no handler attached, is logged at Info level instead of reaching the
        /// separator, which then still returns true.
        /// </summary>
        protected void documentDone(TDocument Dokument)
        {
            try
            {
                OnDocumentAdd(Dokument);
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "Scaning.TScanBase.pageDone", Logging.LogSeverity.Info);
            }
        }

        //Metody------------------------------------
        public virtual bool Separate(TPage Page, TBatch Batch, ConfigManager XmlConfig)
        {
            // The default for every overload is false, meaning no new document was started;
            // subclasses override only the inputs they handle.
            return false;
        }

        public virtual bool Separate(Bitmap BMP)
        {
            return false;
        }

        public virtual bool Separate(string FileName)
        {
            return false;
        }

        public virtual bool Separate(string[] BarCodes)
        {
            return false;
        }

    }

    //===============================================================================================
    // Typ  : TSeparateBarcodeSeparator
    // Stav : PUvodni
    // Info : *
    //===============================================================================================
    [ClassInfo("Oddělovat čárový kód")]
    public class TSeparateBarcodeSeparator : TSeparateBase
    {
        private const string _cMyClass = "Separate.TSeparateBarcodeSeparator.";
        /// <summary>
        /// Created on first use and then reused for every later call on this separator. It receives
        /// the separator itself.
        /// </summary>
        BarcodeReader BarCodeReader;

        //Konstruktory------------------------------
        //Vlastnosti--------------------------------
        //Metody------------------------------------
        public override bool Separate(Bitmap BMP)
        {
            Utils.LogWrite("Start", _cMyClass + "Separate(Bitmap)", Logging.LogSeverity.Info);

            try
            {
                CtlSkenovna2.StavApplikace = "Rozpoznání čárového kódu...";

                if (BarCodeReader == null)
                {
                    BarCodeReader = new BarcodeReader(this);
                }

                Utils.LogWrite("Before ReadBarCode", _cMyClass + "Separate(Bitmap)", Logging.LogSeverity.Info);

                // An empty result means no barcode. A non-empty one starts a new document with ID
                // 0, whose constructor also creates its temp folder, before true is returned.
                string BarCode = BarCodeReader.ReadBarCode(BMP);
                if (BarCode != "")
                {
                    this.documentDone(new TDocument(BarCode, 0));
                    return true;
                }
            }
            catch (Exception ex)
            {
                // Errors from the reader or from creating the document are logged and turn into
                // false, which the caller sees as no new document.
                Utils.LogWrite(ex.Message, _cMyClass + "Separate(Bitmap)");
            }
            
            return false;
        }

        /// <summary>
        /// File variant of the bitmap overload: the reader gets the path instead of a decoded
        /// image, and the same empty-string rule decides the result.
        /// </summary>
        public override bool Separate(string FileName)
        {
            try
            {
                CtlSkenovna2.StavApplikace = "Rozpoznání čárového kódu...";

                if (BarCodeReader == null)
                {
                    BarCodeReader = new BarcodeReader(this);
                }
                string BarCode = BarCodeReader.ReadBarCode(FileName);
                if (BarCode != "")
                {
                    this.documentDone(new TDocument(BarCode, 0));
                    return true;
                }
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, _cMyClass + "Separate(Bitmap)");
            }
            return false;
        }

        /// <summary>
        /// Returns true at the first entry that Utils.ControlBarCode turns into a non-empty string,
        /// and later entries are ignored. An empty array gives false, and a null one throws inside
        /// the try and also gives false.
        /// </summary>
        public override bool Separate(string[] BarCodes)
        {
            try
            {
                foreach (string item in BarCodes)
                {
                    // The string ControlBarCode returns, not the raw entry, becomes the document's
                    // barcode.
                    string strBarCode = SyraLia.Skenovna2.Utils.ControlBarCode(item);
                    if (strBarCode != string.Empty)
                    {
                        this.documentDone(new TDocument(strBarCode, 0));
                        return true;
                    }
                }
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, _cMyClass + "Separate(BarCodes[])");
            }
            return false;
        }
    }

    //===============================================================================================
    // Typ  : TSeparateBarcodeRecognize
    // Stav : Pouzite
    // Info : *
    //===============================================================================================
    [ClassInfo("Rozpoznávat čárový kód")]
    public class TSeparateBarcodeRecognize : TSeparateBase
    {
        private const string _cMyClass = "Separate.TSeparateBarcodeRecognize.";
        /// <summary>
        /// This class keeps its own reader instance, created lazily in the same way as in the
        /// separator class.
        /// </summary>
        BarcodeReader BarCodeReader;

        //Konstruktory------------------------------
        //Vlastnosti--------------------------------
        //Metody------------------------------------
        public override bool Separate(Bitmap BMP)
        {
            // Same steps as TSeparateBarcodeSeparator.Separate(Bitmap), without its trace log
            // entries.
            try
            {
                CtlSkenovna2.StavApplikace = "Rozpoznání čárového kódu...";

                if (BarCodeReader == null)
                {
                    BarCodeReader = new BarcodeReader(this);
                }
                string BarCode = BarCodeReader.ReadBarCode(BMP);
                if (BarCode != "")
                {
                    this.documentDone(new TDocument(BarCode, 0));
                    return true;
                }
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, _cMyClass + "Separate");
            }
            return false;
        }

        /// <summary>
        /// Same file-based read as in the separator class, with the reader taking the path
        /// directly.
        /// </summary>
        public override bool Separate(string FileName)
        {
            try
            {
                CtlSkenovna2.StavApplikace = "Rozpoznání čárového kódu...";

                if (BarCodeReader == null)
                {
                    BarCodeReader = new BarcodeReader(this);
                }
                string BarCode = BarCodeReader.ReadBarCode(FileName);
                if (BarCode != "")
                {
                    this.documentDone(new TDocument(BarCode, 0));
                    return true;
                }
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, _cMyClass + "Separate(Bitmap)");
            }
            return false;
        }

        /// <summary>
        /// Accepts only the first valid barcode, as in TSeparateBarcodeSeparator.
        /// </summary>
        public override bool Separate(string[] BarCodes)
        {
            try
            {
                foreach (string item in BarCodes)
                {
                    string strBarCode = SyraLia.Skenovna2.Utils.ControlBarCode(item);
                    if (strBarCode != string.Empty)
                    {
                        this.documentDone(new TDocument(strBarCode, 0));
                        return true;
                    }
                }
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, _cMyClass + "Separate(BarCodes[])");
            }
            return false;
        }
    }

    //===============================================================================================
    // Typ  : TSeparatePerPage
    // Stav : Pouzitelny
    // Info : *
    //===============================================================================================
    [ClassInfo("Samostatný stránky")]
    public class TSeparatePerPage : TSeparateBase
    {
        /// <summary>
        /// With no overrides, every Separate call inherits the base result false and never raises
        /// OnDocumentAdd.
        /// </summary>
        private const string _cMyClass = "Separate.TSeparatePerPage.";

        //Konstruktory------------------------------
        //Vlastnosti--------------------------------
        //Metody------------------------------------
    }
}
