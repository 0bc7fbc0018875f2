/*
 * Declares the contracts of a scan pipeline: sources that produce pages and documents, separators
 * that split pages into documents, release targets that store documents, and admin settings.
 * Progress travels through the delegates declared first: a source exposes five events and a
 * separator one, both using DocumentAddEventHandler for new documents, so one handler can serve
 * either. Each stage's setup is read from and written back to XML nodes through IStageSetup.
 * Nearly all settings are strings, flags and numbers included, so nothing at this level parses
 * them or checks ranges.
 */
using System.Collections.Generic;
using System.Drawing;
using System.Xml;

namespace SyraLia.Skenovna2
{
    /// <summary>
    /// Událost po vytvoření (oddělení) nového dokumentu
    /// </summary>
    public delegate void DocumentAddEventHandler(TDocument Dokument);

    /// <summary>
    /// Událost po načtení stránky
    /// </summary>
    public delegate void PageAddEventHandler(TPage Page);

    /// <summary>
    /// Událost po zpracování a uložení stránky, předává cestu k souboru stránky
    /// </summary>
    public delegate void PageDoneEventHandler(string FilePath);

    /// <summary>
    /// Takes no arguments, as does StopScanEventHandler, so handlers get the signal alone.
    /// </summary>
    public delegate void StartScanEventHandler();

    public delegate void StopScanEventHandler();

    /// <summary>
    /// Společný předek fází zpracování (skenování, oddělování, uložení)
    /// </summary>
    public interface IStage
    {
    }

    /// <summary>
    /// Nastavení fáze, které se čte z konfiguračního souboru a do něj ukládá
    /// </summary>
    public interface IStageSetup
    {
        void InitSetup(XmlNode node);
        /// <summary>
        /// Gets the XmlDocument besides the node because in System.Xml new elements and attributes
        /// are made by the document that will own them.
        /// </summary>
        void SaveSetup(XmlDocument xDoc, XmlNode node);
    }

    /// <summary>
    /// Adds no members; it exists so IScan.Setup and IRelease.Setup can each require a setup of
    /// their own kind, not just any IStageSetup.
    /// </summary>
    public interface IScanSetup : IStageSetup
    {
    }

    public interface IReleaseSetup : IStageSetup
    {
    }

    /// <summary>
    /// Zdroj skenování (skener, import souborů, sledovaná složka)
    /// </summary>
    public interface IScan
    {
        string Key { get; set; }
        string DisplayName { get; set; }
        string Device { get; set; }
        string Source { get; set; }
        string PaperSize { get; set; }
        string Resolution { get; set; }
        string Color { get; set; }
        string Process { get; set; }
        string Side { get; set; }
        string ScanPropertyShow { get; set; }
        string Import { get; set; }
        string ImportQuality { get; set; }
        string ImportWatchFolder { get; set; }
        string ImportDeleteFile { get; set; }
        string ImageFileType { get; set; }
        string Compression { get; set; }
        string DetectBlankPage { get; set; }
        string Sensitive { get; set; }
        string Rotate { get; set; }
        string AutoBrightnessEnable { get; set; }
        string AutoContrastEnable { get; set; }
        string AutoOrientationEnable { get; set; }
        string GrayscaleDeskew { get; set; }
        string FillHolesEnable { get; set; }
        string IgnoreHolesEnable { get; set; }
        string DeskewEdgesEnable { get; set; }
        string DeskewContentEnable { get; set; }
        string EdgeFillEnable { get; set; }
        string CropEnable { get; set; }
        string BlackBorder { get; set; }
        IScanSetup Setup { get; set; }

        /// <summary>
        /// Returns only a bool, so pages, documents and saved file paths reach subscribers through
        /// the events below.
        /// </summary>
        bool Scan(ConfigManager AddInfo);
        void StopScan();

        event DocumentAddEventHandler OnDocumentAdd;
        event PageAddEventHandler OnPageAdd;
        event PageDoneEventHandler OnPageDone;
        event StartScanEventHandler OnStartScan;
        event StopScanEventHandler OnStopScan;
    }

    /// <summary>
    /// Oddělovač dokumentů (čárové kódy, po stránkách)
    /// </summary>
    public interface ISeparate
    {
        string Key { get; set; }
        string DisplayName { get; set; }
        string Area { get; set; }
        string Orientation { get; set; }
        string SearchMirroded { get; set; }
        string SearchNegative { get; set; }

        event DocumentAddEventHandler OnDocumentAdd;

        /// <summary>
        /// Four overloads accept a page within a batch plus configuration, a bitmap, a file path,
        /// or barcode strings; every one answers with a bool.
        /// </summary>
        bool Separate(TPage Page, TBatch Batch, ConfigManager XmlConfig);
        bool Separate(Bitmap BMP);
        bool Separate(string FileName);
        bool Separate(string[] BarCodes);
    }

    /// <summary>
    /// Výstup (uložení dokumentu); Release vrací prázdný řetězec při úspěchu, jinak text chyby
    /// </summary>
    public interface IRelease
    {
        string Release(ConfigManager xmlConfig, TDocument Dokument);
        string SetBatchSave { get; set; }
        string SetPisemnostEC { get; set; }
        string DocumentSaveWithReport { get; set; }
        string SetDokumentOriginal { get; set; }
        string DocumentType { get; set; }
        string Compresse { get; set; }
        string DeleteAfterSave { get; set; }
        string ShowSentToAthena { get; set; }
        IReleaseSetup Setup { get; set; }
        string Key { get; set; }
        string DisplayName { get; set; }
    }

    /// <summary>
    /// Neither this nor IReleaseNonInteractive adds members, so the two differ only by type and can
    /// be told apart only with a type test.
    /// </summary>
    public interface IReleaseInteractive : IRelease
    {
    }

    public interface IReleaseNonInteractive : IRelease
    {
    }

    /// <summary>
    /// Nastavení administrátora (sekce settings konfiguračního souboru)
    /// </summary>
    public interface IAdminSettings
    {
        string SoapUrl { get; set; }
        string BarCodeMask { get; set; }
        string Authentication { get; set; }
        string AuthenticationNT { get; set; }
        string UserName { get; set; }
        string UserPassword { get; set; }
        string UserRemember { get; set; }
        string UserPoziceID { get; set; }
        string DocumentTree { get; set; }
        string Thumbnails { get; set; }
        /// <summary>
        /// Maps a string key to each button's settings; a Dictionary holds one value per key, so a
        /// repeated key replaces or rejects the entry depending on how it is added.
        /// </summary>
        Dictionary<string, TButtonSettings> Buttons { get; set; }
        string HotKeyInButtonName { get; set; }
        string HotKeyInButtonTitle { get; set; }
    }
}
