/*
 * Lets the user copy the document file to a chosen location through a save dialog, then deletes
 * the temporary file whether the user saved or cancelled. It takes no setup: the constructor
 * ignores its argument and Setup always returns null. Release returns an empty string on success,
 * a cancel message, or the exception text; SetDocumentStatus updates documents in a batch by
 * matching file names.
 */
using System;
using System.Windows.Forms;
using System.IO;
using static SyraLia.Logging;

namespace SyraLia.Skenovna2
{
    [ClassInfo("Uložit na disk")]
    public class TReleaseInteractiveSaveToDisk : TReleaseInteractiveBase
    {

        #region Properties

        public override IReleaseSetup Setup
        {
            get
            {
                return null;
            }
            set
            {

            }
        }

        #endregion
        
        public TReleaseInteractiveSaveToDisk(IReleaseSetup releaseSetup)
        {

        }

        public override string Release(ConfigManager xmlConfig, TDocument Dokument)
        {
            string ret = "";
            try
            {

                CtlSkenovna2.StavApplikace = "Ukládání na disk...";
                Utils.LogWrite("Ukládání na disk...", "TReleaseInteractiveSaveToDisk.Release", LogSeverity.Info);
                SaveFileDialog saveFileDiaog = new SaveFileDialog();

                // diky za kazdaho profilu zvlast a adresare pro natukani souboru pro kazdeho.
                String tempDir = xmlConfig.Profiles.ActiveProfile.TempDir;
                // An empty or missing TempDir leaves the dialog at its default starting folder.
                if (tempDir != null && tempDir != "")
                {
                    saveFileDiaog.InitialDirectory = tempDir;
                }

                // Only PDF and TIFF files get a suggested name and a filter; other extensions open
                // the dialog with neither set.
                if (Path.GetExtension(Dokument.FileName).ToUpper() == ".PDF")
                {
                    saveFileDiaog.FileName = Path.GetFileNameWithoutExtension(Dokument.FileName);
                    saveFileDiaog.Filter = "pdf (*.pdf)|*.pdf";
                }
                if (Path.GetExtension(Dokument.FileName).ToUpper() == ".TIF" || Path.GetExtension(Dokument.FileName).ToUpper() == ".TIFF")
                {
                    saveFileDiaog.FileName = Path.GetFileNameWithoutExtension(Dokument.FileName);
                    saveFileDiaog.Filter = "tiff (*.tif)|*.tif";
                }
                if (saveFileDiaog.ShowDialog() == DialogResult.OK)
                {

                    // The overwrite flag lets the copy replace an existing file at the chosen
                    // path.
                    File.Copy(Dokument.FileName, saveFileDiaog.FileName, true);
                    Dokument.Status = TDocument.DocumentStatus.Saved;
                    Utils.LogWrite("Dokument [" + Dokument.FileName + "] úspěšně uložen na disk!", "TReleaseInteractiveSaveToDisk.Release", LogSeverity.Info);
                }
                else
                {
                    ret = string.Format("--> Ukládání {0} je stornováno!", Utils.Lokalizace("Dokument_2pad").ToLower());
                }

                // Runs after both save and cancel; if anything above throws, the catch skips this
                // step and the temporary file remains.
                if (File.Exists(Dokument.FileName))
                {
                    File.Delete(Dokument.FileName);
                    Dokument.FileName = null;
                }
            }
            catch (System.Exception ex)
            {
                Utils.LogWrite(ex.Message, this.ToString());
                ret = ex.Message;
            }
            return ret;
        }

        /// <summary>
        /// Nastavuje status dokumentu v dávce podle názvu souboru.
        /// </summary>
        private void SetDocumentStatus(TBatch tBatch, string doc, TDocument.DocumentStatus status)
        {
            try
            {
                foreach (TDocument release_dokument in tBatch.Children)
                {
                    // Matches on the name without extension, so "Scan 1.pdf" updates the document
                    // named "Scan 1"; every matching child is updated, and errors are only logged.
                    if (release_dokument.Name == System.IO.Path.GetFileNameWithoutExtension(doc))
                    {
                        release_dokument.Status = status;
                    }
                }
            }
            catch (System.Exception ex)
            {
                Utils.LogWrite(ex.Message, this.ToString());
            }
        }
    }
}
