using System;

namespace SyraLia.Skenovna2
{
    /// <summary>
    /// Abstract base for every capture source. It holds the profile settings as plain strings and
    /// raises the page, document and scan-state events that the host subscribes to.
    /// </summary>
    [ClassInfo("Base")]
    public abstract class TScanBase : IScan, IStage
    {
        /// <summary>
        /// Running page counter that derived classes use to number temp files. It is never reset
        /// here, so numbering carries on across Scan calls on the same instance.
        /// </summary>
        protected int PageCount = 0;

        /// <summary>
        /// Path of the current page file. The parameterless pageAdd parses its file name as the
        /// page number, so it must be purely numeric, for example "007.tif".
        /// </summary>
        protected string iFileName;

        public abstract bool Scan(ConfigManager AddInfo);

        public abstract void StopScan();

        protected string key;

        /// <summary>
        /// Derived classes override this and return null too; assigning a value has no effect.
        /// </summary>
        public virtual IScanSetup Setup
        {
            get
            {
                return null;
            }
            set { }
        }

        /// <summary>
        /// Klíč profilu skenování
        /// </summary>
        public string Key
        {
            get { return key; }
            set { key = value; }
        }

        protected string displayName;
        /// <summary>
        /// Zobrazovaný název profilu skenování
        /// </summary>
        public string DisplayName
        {
            get { return displayName; }
            set { displayName = value; }
        }


        protected string device;
        /// <summary>
        /// Do ktorého zariadenia (scanera) je skenovať
        /// </summary>
        public string Device
        {
            get { return device; }
            set { device = value; }
        }


        protected string source;
        /// <summary>
        /// Zdrojová pozicia na zariadení (predná strana, zadná strana, atď.)
        /// </summary>
        public string Source
        {
            get { return source; }
            set { source = value; }
        }


        protected string paperSize;
        /// <summary>
        /// Veľkosť papiera v formáte WxH
        /// </summary>
        public string PaperSize
        {
            get { return paperSize; }
            set { paperSize = value; }
        }


        protected string resolution;
        /// <summary>
        /// Rozlíšenie snímania v bodoch na inch (DPI).
        /// </summary>
        public string Resolution
        {
            get { return resolution; }
            set { resolution = value; }
        }


        protected string color;
        /// <summary>
        /// Farba snímania skenovaného dokumentu (bitonal, plnofarebne, grayscale)
        /// </summary>
        public string Color
        {
            get { return color; }
            set { color = value; }
        }


        protected string process;
        /// <summary>
        /// Skenovací proces (UI, Automaticky, Preskoč out.)
        /// </summary>
        public string Process
        {
            get { return process; }
            set { process = value; }
        }


        protected string side;
        /// <summary>
        /// Strana skenovania dokumentu (jednostranne, obojstranne)
        /// </summary>
        public string Side
        {
            get { return side; }
            set { side = value; }
        }


        protected string scanPropertyShow;
        /// <summary>
        /// Zobrazit rozšířené parametry skenování (Vzhled - True/False)
        /// </summary>
        public string ScanPropertyShow
        {
            get { return scanPropertyShow; }
            set { scanPropertyShow = value; }
        }


        protected string import;
        /// <summary>
        /// Cílový formát importu
        /// </summary>
        public string Import
        {
            get { return import; }
            set { import = value; }
        }


        protected string importQuality;
        /// <summary>
        /// Kvalita importu  (True/False)
        /// </summary>
        public string ImportQuality
        {
            get { return importQuality; }
            set { importQuality = value; }
        }


        protected string importWatchFolder;
        /// <summary>
        /// Umístění pro import souborů
        /// </summary>
        public string ImportWatchFolder
        {
            get { return importWatchFolder; }
            set { importWatchFolder = value; }
        }


        protected string importDeleteFile;
        /// <summary>
        /// Může se smazat soubor po importu (True/False)
        /// </summary>
        public string ImportDeleteFile
        {
            get { return importDeleteFile; }
            set { importDeleteFile = value; }
        }


        protected string imageFileType;
        /// <summary>
        /// Cílový typ grafického formátu (TIF/PNG/JPG/....)
        /// </summary>
        public string ImageFileType
        {
            get { return imageFileType; }
            set { imageFileType = value; }
        }


        protected string compression;
        /// <summary>
        /// Komprese skenovaného dokumentu (JPeg 40%, 60%, 80%, Žádná, LZW, stejná jako výstup)
        /// </summary>
        public string Compression
        {
            get { return compression; }
            set { compression = value; }
        }


        protected string detectBlankPage;
        /// <summary>
        /// Detekování nepopsaných stránek (True/False)
        /// </summary>
        public string DetectBlankPage
        {
            get { return detectBlankPage; }
            set { detectBlankPage = value; }
        }


        protected string sensitive;
        /// <summary>
        /// Citlivost algoritmu detekce nepopsaných stránek (0, 5, 10 ... 95, 100)
        /// </summary>
        public string Sensitive
        {
            get { return sensitive; }
            set { sensitive = value; }
        }


        protected string rotate;
        /// <summary>
        /// Otáčení skenovaného dokumentu (bez otáčení, 180, 90, 270)
        /// </summary>
        public string Rotate
        {
            get { return rotate; }
            set { rotate = value; }
        }


        protected string autoBrightnessEnable;
        /// <summary>
        /// Úprava jasu skenovaného dokumentu
        /// </summary>
        public string AutoBrightnessEnable
        {
            get { return autoBrightnessEnable; }
            set { autoBrightnessEnable = value; }
        }


        protected string autoContrastEnable;
        /// <summary>
        /// Automatické stíny běžné pro barevné a šedé obrazy, posílení vzorku pro bitmapy, běžné pro OCR
        /// </summary>
        public string AutoContrastEnable
        {
            get { return autoContrastEnable; }
            set { autoContrastEnable = value; }
        }


        protected string autoOrientationEnable;
        /// <summary>
        /// Zapnout automatickou orientaci.
        /// </summary>
        public string AutoOrientationEnable
        {
            get { return autoOrientationEnable; }
            set { autoOrientationEnable = value; }
        }


        protected string grayscaleDeskew;
        /// <summary>
        /// Nastaví, použití šedotónového preprocesu na dokumentu při hledání nastavení pro narovnání stránky (Auto Deskew).
        /// </summary>
        public string GrayscaleDeskew
        {
            get { return grayscaleDeskew; }
            set { grayscaleDeskew = value; }
        }


        protected string fillHolesEnable;
        /// <summary>
        /// Nastaví, která strana je zaplněná při použití funkce Zaplnit díry.
        /// </summary>
        public string FillHolesEnable
        {
            get { return fillHolesEnable; }
            set { fillHolesEnable = value; }
        }


        protected string ignoreHolesEnable;
        /// <summary>
        /// Informuje, zda se čtou s funkcí srážení děr.
        /// </summary>
        public string IgnoreHolesEnable
        {
            get { return ignoreHolesEnable; }
            set { ignoreHolesEnable = value; }
        }


        protected string deskewEdgesEnable;
        /// <summary>
        /// Rozhodneme, zdali má funkce Sklon použít k narovnání okraje obrazu jako jeden z kritérií, podle kterých určí, zda je obraz nakloněný a jak by měl být narovnán. 
        /// </summary>
        public string DeskewEdgesEnable
        {
            get { return deskewEdgesEnable; }
            set { deskewEdgesEnable = value; }
        }


        protected string deskewContentEnable;
        /// <summary>
        ///  Rozhodneme, zda má funkce Sklon použít obsah obrázku do narovnání jako jeden z kritérií, podle kterých určí, zda je obraz nakloněný a jak by měl být narovnán.
        /// </summary>
        public string DeskewContentEnable
        {
            get { return deskewContentEnable; }
            set { deskewContentEnable = value; }
        }


        protected string edgeFillEnable;
        /// <summary>
        /// Zapnout funkci Vyplnit okraje
        /// </summary>
        public string EdgeFillEnable
        {
            get { return edgeFillEnable; }
            set { edgeFillEnable = value; }
        }


        protected string cropEnable;
        /// <summary>
        /// Zapnout funkci Ořez obrázku.
        /// </summary>
        public string CropEnable
        {
            get { return cropEnable; }
            set { cropEnable = value; }
        }


        protected string blackBorder;
        /// <summary>
        /// Zapnout funkci černé hranice
        /// </summary>
        public string BlackBorder
        {
            get { return blackBorder; }
            set { blackBorder = value; }
        }


        /// <summary>
        /// Událost, která je vyvolána po zmenšení/importu dokumentu
        /// </summary>
        public event DocumentAddEventHandler OnDocumentAdd;

        /// <summary>
        /// Událost, která je vyvolána po načtení stránky
        /// </summary>
        public event PageAddEventHandler OnPageAdd;

        /// <summary>
        /// Událost, která je vyvolána po zpracování a uložení stránky
        /// </summary>
        public event PageDoneEventHandler OnPageDone;

        /// <summary>
        /// Událost, která je vyvolána po sputění skenování
        /// </summary>
        public event StartScanEventHandler OnStartScan;

        /// <summary>
        /// Událost, která je vyvolána po ukončení skenování
        /// </summary>
        public event StopScanEventHandler OnStopScan;

        /// <summary>
        /// Forwards a finished document to the host. A missing subscriber or any exception from the
        /// handler is only logged at Info level and never reaches the caller.
        /// </summary>
        protected void documentDone(TDocument Dokument)
        {
            try
            {
                this.OnDocumentAdd(Dokument);
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "Scaning.TScanBase.pageDone", Logging.LogSeverity.Info);
            }
        }

        protected void pageAdd()
        {
            try
            {
                // The page number comes from the file name. For "C:\tmp\012.tif" that is 12. A
                // non-numeric name throws inside the try and the page is dropped after the
                // exception is logged.
                this.OnPageAdd(new TPage(iFileName, Convert.ToInt32(System.IO.Path.GetFileNameWithoutExtension(iFileName))));
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "Scaning.TScanBase.pageDone", Logging.LogSeverity.Info);
            }
        }

        /// <summary>
        /// Same guard as the parameterless overload, but the caller supplies the page object.
        /// </summary>
        protected void pageAdd(TPage page)
        {
            try
            {
                this.OnPageAdd(page);
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "Scaning.TScanBase.pageDone", Logging.LogSeverity.Info);
            }
        }

        /// <summary>
        /// Unlike pageAdd there is no try here. With no subscriber, or with a throwing one, the
        /// exception propagates to the caller.
        /// </summary>
        protected void pageDone(string FilePath)
        {
            this.OnPageDone(FilePath);
        }

        /// <summary>
        /// Not guarded: raising this with no OnStartScan subscriber throws.
        /// </summary>
        protected void StartScanEvent()
        {
            this.OnStartScan();
        }

        /// <summary>
        /// Not guarded: with no subscriber this throws, and in StopScan that happens before the
        /// device stop action is sent.
        /// </summary>
        protected void StopScanEvent()
        {
            this.OnStopScan();
        }
    }
}
