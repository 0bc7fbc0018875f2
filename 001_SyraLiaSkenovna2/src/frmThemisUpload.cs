/*
 * Saves a scanned document into a chosen Themis folder while showing a small progress window. When
 * the window is shown, the image manager is created on the window's thread and a background thread
 * runs Upload. Upload has CreateParts turn each page into a one-page PDF and merge the pages into
 * parts capped by the release's size setting, then sends each part with SendPart. At the end it
 * sets the document's Status and hands control back to the window thread, which disposes the image
 * manager, reports any error and sets DialogResult to close the form.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Threading;
using System.Windows.Forms;

using SyraLia.Skenovna2.SkenovnaCon;

namespace SyraLia.Skenovna2
{
    /// <summary>
    /// Uložení dokumentu do Themis do zvolené složky (ID_SlozkaNad): každá stránka se převede na
    /// jednostránkové PDF, PDF se sloučí do částí omezených maximální velikostí výstupu
    /// (AsposePDF.getMaxSizedFilesThemis) a části se odešlou operací TH_Dokument_New.
    /// </summary>
    public class frmThemisUpload : System.Windows.Forms.Form
    {
        private const string _cMyClass = "frmThemisUpload.";

        private TDocument fDokument;
        private int fIdSlozkaNad;
        private IRelease fRelease;
        private ThemisConnector fThemisConnector;
        private AppInfo_Output fThemisAppInfo;
        private IScan fScanner;
        private string strTempFolder = Path.GetTempPath() + "Skenovna2\\Themis\\";
        private frmImageManager ImageManager;
        private string fResult = string.Empty;

        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.ProgressBar pb_Status;
        private System.Windows.Forms.Label lbl_detailedInfo;

        public frmThemisUpload(TDocument Dokument, int IdSlozkaNad, IRelease Release, ThemisConnector ThemisConnector, AppInfo_Output ThemisAppInfo, IScan Scanner)
        {
            InitializeComponent();
            fDokument = Dokument;
            fIdSlozkaNad = IdSlozkaNad;
            fRelease = Release;
            fThemisConnector = ThemisConnector;
            fThemisAppInfo = ThemisAppInfo;
            fScanner = Scanner;
            this.Shown += new EventHandler(frmThemisUpload_Shown);
        }

        private void frmThemisUpload_Shown(object sender, EventArgs e)
        {
            // The form that builds the PDFs is made here, in the window's thread; the worker only calls it.
            ImageManager = new frmImageManager();
            // The upload runs off the window thread; it reaches the controls only through
            // labelThread, progressBarThread and the final BeginInvoke.
            Thread bgTask = new Thread(Upload);
            bgTask.Name = "ThemisUpload";
            bgTask.Start();
        }

        private void Upload()
        {
            // Stays Cancel unless every part was sent, so any exception closes the form with
            // Cancel.
            DialogResult result = DialogResult.Cancel;
            try
            {
                foreach (string part in CreateParts())
                {
                    new labelThread(lbl_detailedInfo).setText("Odesílání " + Path.GetFileName(part));
                    SendPart(part);
                }
                // Reached only after every part was sent; if a later part fails, the earlier parts
                // are already stored in Themis and the status becomes Corrected.
                fDokument.Status = TDocument.DocumentStatus.Saved;
                result = DialogResult.OK;
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, _cMyClass + "Upload");
                fResult = ex.Message;
                fDokument.Status = TDocument.DocumentStatus.Corrected;
            }
            // Runs on the window thread because the image manager, the message box and
            // DialogResult belong to it; setting DialogResult closes the form.
            this.BeginInvoke((MethodInvoker)delegate
            {
                ImageManager.Dispose();
                if (result != DialogResult.OK)
                    MessageBox.Show(this, fResult, "Chyba při ukládání do Themis", MessageBoxButtons.OK, MessageBoxIcon.Error);
                this.DialogResult = result;
            });
        }

        /// <summary>
        /// Jednostránková PDF ze stránek dokumentu, sloučená do částí do maximální velikosti výstupu
        /// </summary>
        private List<string> CreateParts()
        {
            string folder = Path.Combine(strTempFolder, fDokument.Name);
            Directory.CreateDirectory(folder);
            List<string> pagePdfs = new List<string>();
            foreach (TPage page in fDokument.Children)
            {
                ScanItemCollection onePage = new ScanItemCollection();
                onePage.AddItem(page);
                // Each page PDF is named after the page image, so a page file scan1.tif gives
                // scan1.pdf in the document's folder.
                string pdf = Path.Combine(folder, Path.GetFileNameWithoutExtension(page.FilePath) + ".pdf");
                if (!ImageManager.CreatePDF(onePage, pdf, fRelease.Compresse))
                    throw new Exception(string.Format("Nepodařilo se vytvořit PDF stránky {0}", page.Name));
                pagePdfs.Add(pdf);
            }
            // The release setup must be the interactive Athena setup type; any other type throws
            // here, and Upload reports the error.
            int maxVelikost = Convert.ToInt32(((TReleaseInteractiveAthenaReleaseSetup)fRelease.Setup).Velikost);
            return new AsposePDF().getMaxSizedFilesThemis(pagePdfs, fDokument.Name, maxVelikost, new progressBarThread(pb_Status), new labelThread(lbl_detailedInfo));
        }

        /// <summary>
        /// Odeslání jedné části do zvolené složky (ID_SlozkaNad) službou Themis
        /// </summary>
        private void SendPart(string part)
        {
            TH_Dokument_New_Input input = new TH_Dokument_New_Input();
            input.ID_SlozkaNad = fIdSlozkaNad;
            input.FileName = Path.GetFileName(part);
            input.Data = File.ReadAllBytes(part);
            fThemisConnector.TH_Dokument_New(input);
            // The part is deleted only after TH_Dokument_New returns; if the call throws, the file
            // stays in the temp folder.
            File.Delete(part);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.pb_Status = new System.Windows.Forms.ProgressBar();
            this.lbl_detailedInfo = new System.Windows.Forms.Label();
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
            // lbl_detailedInfo
            // 
            this.lbl_detailedInfo.Location = new System.Drawing.Point(12, 9);
            this.lbl_detailedInfo.Name = "lbl_detailedInfo";
            this.lbl_detailedInfo.Size = new System.Drawing.Size(300, 20);
            this.lbl_detailedInfo.TabIndex = 1;
            // 
            // frmThemisUpload
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(324, 64);
            this.Controls.Add(this.lbl_detailedInfo);
            this.Controls.Add(this.pb_Status);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmThemisUpload";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Uložení do Themis";
            this.ResumeLayout(false);
        }
    }
}
