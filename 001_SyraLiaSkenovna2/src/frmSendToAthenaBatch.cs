/*
 * A modal batch dialog that lists TDocument items in a grid and lets the user edit their row
 * fields. On OK it walks the checked rows in order, building each document into a temporary PDF or
 * multi-page TIFF. It then uploads that file through the SOAP connector, either as a scanned
 * document (SaveType.SaveToAthena) or as a conversion to electronic form
 * (SaveType.ConvertTodigitalForm). Each row's ColumnID cell carries its TDocument in Tag, so grid
 * edits are copied onto that object before sending and its Status is set afterwards. The
 * per-document senders return an empty string for success, "ERROR" to abort the batch, or any
 * other text as a row warning. The loop pumps messages with Application.DoEvents so that the
 * Zastavit button can set IsStopSave between rows.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using SyraLia.Skenovna2.SOAP;

namespace SyraLia.Skenovna2
{
    public class frmSendToAthenaBatch : Form
    {
        #region Konstanty
        /// <summary>
        /// Prefix for the log source argument; the method name is appended to it, e.g.
        /// "frmSendToAthenaBatch.GenerateDocument".
        /// </summary>
        private const string _cMyClass = "frmSendToAthenaBatch.";
        #endregion

        #region Privatni promenne

        /// <summary>
        /// Taken from CtlSkenovna2 in the constructor; every SOAP upload in the batch goes through
        /// this one instance.
        /// </summary>
        private AthenaConnector fAthenaConnector;

        /// <summary>
        /// Path.GetTempPath() already ends with a directory separator, so plain concatenation
        /// yields a Skenovna2 subfolder. GenerateDocument writes each PDF or TIFF here, and the
        /// senders delete it after the upload.
        /// </summary>
        private readonly string strTempFolder = Path.GetTempPath() + @"Skenovna2\";
        private ConfigManager XmlConfig;
        private IRelease Release;
        private IScan Scanner;
        private IAdminSettings AdminSettings;
        private SaveType fSaveToApplicationType;
        /// <summary>
        /// The list passed in by the caller; Load builds the grid rows from it in list order.
        /// </summary>
        private List<TDocument> fDokumentList;
        /// <summary>
        /// Created once and shared as the DataSource of every ColumnZpusob cell, so its Value
        /// strings are the values those cells can hold. btn_OK_Click also searches it to map a cell
        /// value back to its Value.
        /// </summary>
        private List<DictionaryComboItem> fZpusobDataSource;
        /// <summary>
        /// Created afresh for each GenerateDocument call and disposed and nulled in that method's
        /// finally block, so it is null between documents.
        /// </summary>
        private frmImageManager ImageManager;
        /// <summary>
        /// Size limit in bytes for a generated file. The senders upload only when the file is
        /// strictly smaller, so a file exactly at the limit is rejected.
        /// </summary>
        private int MaxVelikostSouboru; // Velikost sobuboru v bajtech
        /// <summary>
        /// Set by the stop and cancel buttons and read at the start of each row in btn_OK_Click;
        /// cleared when a new batch starts.
        /// </summary>
        private bool IsStopSave = false;
        #endregion

        #region Design
        /// <summary>
        /// Designer container, disposed in Dispose.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        private DevExpress.XtraEditors.GroupControl gb_SeznamDokumentu;
        private DataGridView dgvSeznamDokumentu;
        private Button btn_OK;
        private Button btn_Cancel;
        private Label lbl_StavOdeslani;
        private Button btn_StopSave;
        private DataGridViewCheckBoxColumn ColumnID;
        private DataGridViewTextBoxColumn ColumnBarCode;
        private DataGridViewTextBoxColumn ColumnPisemnostEC;
        private DataGridViewComboBoxColumn ColumnZpusob;
        private DataGridViewTextBoxColumn ColumnObsah;
        private DataGridViewTextBoxColumn ColumnPocetListu;
        private DataGridViewCheckBoxColumn ColumnZajistovaciPrvky;
        private DataGridViewImageColumn ColumnStatus;

        /// <summary>
        /// Disposes the designer components only when called with disposing true, then disposes the
        /// base form.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer layout. btn_StopSave sits almost on top of btn_OK, and the code toggles their
        /// visibility so only one shows at a time. btn_Cancel is the form's CancelButton and has
        /// DialogResult.Cancel. The grid's CellClick, CellContentClick, EditingControlShowing and
        /// KeyDown handlers drive the editing behaviour below.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmSendToAthenaBatch));
            this.gb_SeznamDokumentu = new DevExpress.XtraEditors.GroupControl();
            this.dgvSeznamDokumentu = new DataGridView();
            this.ColumnID = new DataGridViewCheckBoxColumn();
            this.ColumnBarCode = new DataGridViewTextBoxColumn();
            this.ColumnPisemnostEC = new DataGridViewTextBoxColumn();
            this.ColumnZpusob = new DataGridViewComboBoxColumn();
            this.ColumnObsah = new DataGridViewTextBoxColumn();
            this.ColumnPocetListu = new DataGridViewTextBoxColumn();
            this.ColumnZajistovaciPrvky = new DataGridViewCheckBoxColumn();
            this.ColumnStatus = new DataGridViewImageColumn();
            this.btn_OK = new Button();
            this.btn_Cancel = new Button();
            this.lbl_StavOdeslani = new Label();
            this.btn_StopSave = new Button();
            ((System.ComponentModel.ISupportInitialize)(this.gb_SeznamDokumentu)).BeginInit();
            this.gb_SeznamDokumentu.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvSeznamDokumentu)).BeginInit();
            this.SuspendLayout();
            // 
            // gb_SeznamDokumentu
            // 
            this.gb_SeznamDokumentu.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.gb_SeznamDokumentu.AppearanceCaption.Font = new Font("Tahoma", 8.25F, FontStyle.Bold);
            this.gb_SeznamDokumentu.AppearanceCaption.Options.UseFont = true;
            this.gb_SeznamDokumentu.Controls.Add(this.dgvSeznamDokumentu);
            this.gb_SeznamDokumentu.Location = new Point(3, 3);
            this.gb_SeznamDokumentu.Name = "gb_SeznamDokumentu";
            this.gb_SeznamDokumentu.Size = new Size(665, 195);
            this.gb_SeznamDokumentu.TabIndex = 0;
            this.gb_SeznamDokumentu.Text = "Seznam dokumentů";
            // 
            // dgvSeznamDokumentu
            // 
            this.dgvSeznamDokumentu.AllowUserToAddRows = false;
            this.dgvSeznamDokumentu.AllowUserToDeleteRows = false;
            this.dgvSeznamDokumentu.ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single;
            this.dgvSeznamDokumentu.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvSeznamDokumentu.Columns.AddRange(new DataGridViewColumn[] {
                this.ColumnID,
                this.ColumnBarCode,
                this.ColumnPisemnostEC,
                this.ColumnZpusob,
                this.ColumnObsah,
                this.ColumnPocetListu,
                this.ColumnZajistovaciPrvky,
                this.ColumnStatus});
            this.dgvSeznamDokumentu.Dock = DockStyle.Fill;
            this.dgvSeznamDokumentu.Location = new Point(2, 22);
            this.dgvSeznamDokumentu.Name = "dgvSeznamDokumentu";
            this.dgvSeznamDokumentu.RowHeadersVisible = false;
            this.dgvSeznamDokumentu.Size = new Size(661, 171);
            this.dgvSeznamDokumentu.TabIndex = 0;
            this.dgvSeznamDokumentu.CellClick += new DataGridViewCellEventHandler(this.dgvSeznamDokumentu_CellClick);
            this.dgvSeznamDokumentu.CellContentClick += new DataGridViewCellEventHandler(this.dgvSeznamDokumentu_CellContentClick);
            this.dgvSeznamDokumentu.EditingControlShowing += new DataGridViewEditingControlShowingEventHandler(this.dgvSeznamDokumentu_EditingControlShowing);
            this.dgvSeznamDokumentu.KeyDown += new KeyEventHandler(this.dgvSeznamDokumentu_KeyDown);
            // 
            // ColumnID
            // 
            this.ColumnID.FillWeight = 20F;
            this.ColumnID.HeaderText = "";
            this.ColumnID.Name = "ColumnID";
            this.ColumnID.Width = 20;
            // 
            // ColumnBarCode
            // 
            this.ColumnBarCode.FillWeight = 90F;
            this.ColumnBarCode.HeaderText = "Čárový kód";
            this.ColumnBarCode.MaxInputLength = 255;
            this.ColumnBarCode.MinimumWidth = 10;
            this.ColumnBarCode.Name = "ColumnBarCode";
            this.ColumnBarCode.ReadOnly = true;
            this.ColumnBarCode.ToolTipText = "Čárový kód";
            this.ColumnBarCode.Width = 90;
            // 
            // ColumnPisemnostEC
            // 
            this.ColumnPisemnostEC.FillWeight = 80F;
            this.ColumnPisemnostEC.HeaderText = "Ev. číslo";
            this.ColumnPisemnostEC.MaxInputLength = 50;
            this.ColumnPisemnostEC.MinimumWidth = 20;
            this.ColumnPisemnostEC.Name = "ColumnPisemnostEC";
            this.ColumnPisemnostEC.ReadOnly = true;
            this.ColumnPisemnostEC.ToolTipText = "Evidenční číslo";
            this.ColumnPisemnostEC.Width = 80;
            // 
            // ColumnZpusob
            // 
            this.ColumnZpusob.HeaderText = "Způsob odeslání ";
            this.ColumnZpusob.Name = "ColumnZpusob";
            // 
            // ColumnObsah
            // 
            this.ColumnObsah.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            this.ColumnObsah.FillWeight = 150F;
            this.ColumnObsah.HeaderText = "Obsah";
            this.ColumnObsah.MaxInputLength = 225;
            this.ColumnObsah.MinimumWidth = 20;
            this.ColumnObsah.Name = "ColumnObsah";
            this.ColumnObsah.ToolTipText = "Obsah";
            // 
            // ColumnPocetListu
            // 
            this.ColumnPocetListu.FillWeight = 80F;
            this.ColumnPocetListu.HeaderText = "Počet listů";
            this.ColumnPocetListu.MaxInputLength = 7;
            this.ColumnPocetListu.Name = "ColumnPocetListu";
            this.ColumnPocetListu.ToolTipText = "Počet listů";
            this.ColumnPocetListu.Width = 80;
            // 
            // ColumnZajistovaciPrvky
            // 
            this.ColumnZajistovaciPrvky.FillWeight = 40F;
            this.ColumnZajistovaciPrvky.HeaderText = "Prvky";
            this.ColumnZajistovaciPrvky.Name = "ColumnZajistovaciPrvky";
            this.ColumnZajistovaciPrvky.Resizable = DataGridViewTriState.True;
            this.ColumnZajistovaciPrvky.SortMode = DataGridViewColumnSortMode.Automatic;
            this.ColumnZajistovaciPrvky.ToolTipText = "Zajišťovací prvky";
            this.ColumnZajistovaciPrvky.Width = 40;
            // 
            // ColumnStatus
            // 
            this.ColumnStatus.FillWeight = 40F;
            this.ColumnStatus.HeaderText = "Stav";
            this.ColumnStatus.Image = Properties.Resources.emptyIcon;
            this.ColumnStatus.Name = "ColumnStatus";
            this.ColumnStatus.ReadOnly = true;
            this.ColumnStatus.ToolTipText = "Stav odeslání";
            this.ColumnStatus.Width = 40;
            // 
            // btn_OK
            // 
            this.btn_OK.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.btn_OK.Location = new Point(511, 203);
            this.btn_OK.Name = "btn_OK";
            this.btn_OK.Size = new Size(75, 23);
            this.btn_OK.TabIndex = 1;
            this.btn_OK.Text = "OK";
            this.btn_OK.UseVisualStyleBackColor = true;
            this.btn_OK.Click += new EventHandler(this.btn_OK_Click);
            // 
            // btn_Cancel
            // 
            this.btn_Cancel.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.btn_Cancel.DialogResult = DialogResult.Cancel;
            this.btn_Cancel.Location = new Point(589, 203);
            this.btn_Cancel.Name = "btn_Cancel";
            this.btn_Cancel.Size = new Size(75, 23);
            this.btn_Cancel.TabIndex = 2;
            this.btn_Cancel.Text = "Storno";
            this.btn_Cancel.UseVisualStyleBackColor = true;
            this.btn_Cancel.Click += new EventHandler(this.btn_Cancel_Click);
            // 
            // lbl_StavOdeslani
            // 
            this.lbl_StavOdeslani.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.lbl_StavOdeslani.AutoSize = true;
            this.lbl_StavOdeslani.Location = new Point(8, 209);
            this.lbl_StavOdeslani.Name = "lbl_StavOdeslani";
            this.lbl_StavOdeslani.Size = new Size(99, 13);
            this.lbl_StavOdeslani.TabIndex = 3;
            this.lbl_StavOdeslani.Text = "Uloženo: 100 z 100";
            this.lbl_StavOdeslani.Visible = false;
            // 
            // btn_StopSave
            // 
            this.btn_StopSave.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.btn_StopSave.Location = new Point(510, 203);
            this.btn_StopSave.Name = "btn_StopSave";
            this.btn_StopSave.Size = new Size(75, 23);
            this.btn_StopSave.TabIndex = 4;
            this.btn_StopSave.Text = "Zastavit";
            this.btn_StopSave.UseVisualStyleBackColor = true;
            this.btn_StopSave.Click += new EventHandler(this.btn_StopSave_Click);
            // 
            // frmSendToAthenaBatch
            // 
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.CancelButton = this.btn_Cancel;
            this.ClientSize = new Size(670, 235);
            this.Controls.Add(this.btn_StopSave);
            this.Controls.Add(this.lbl_StavOdeslani);
            this.Controls.Add(this.btn_Cancel);
            this.Controls.Add(this.btn_OK);
            this.Controls.Add(this.gb_SeznamDokumentu);
            this.Icon = ((Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.MinimumSize = new Size(370, 160);
            this.Name = "frmSendToAthenaBatch";
            this.ShowInTaskbar = false;
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "Uložit do aplikace";
            this.Load += new EventHandler(this.frmSendToAthenaBatch_Load);
            ((System.ComponentModel.ISupportInitialize)(this.gb_SeznamDokumentu)).EndInit();
            this.gb_SeznamDokumentu.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dgvSeznamDokumentu)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
        #endregion

        #region Konstruktor
        /// <summary>
        /// InitializeComponent must run before any control is touched. Scanner and release settings
        /// are resolved from the active profile's keys, so the Release used throughout
        /// (SetPisemnostEC, SetDokumentOriginal, DocumentType, Compresse) stays fixed for the
        /// dialog's lifetime.
        /// </summary>
        public frmSendToAthenaBatch(ConfigManager XmlConfig, List<TDocument> DokumentList, SaveType SaveToApplicationType)
        {
            InitializeComponent();
            // Before sending starts only OK is shown.
            btn_OK.Visible = true;
            btn_StopSave.Visible = false;

            fSaveToApplicationType = SaveToApplicationType;
            this.XmlConfig = XmlConfig;
            this.fDokumentList = DokumentList;
            // Must be built before Load runs, because Load gives every combo cell this list as its
            // data source.
            this.fZpusobDataSource = CreateZpusobDataSource();
            this.Scanner = XmlConfig.Scaners.GetScanByKey(XmlConfig.Profiles.ActiveProfile.ScanerKey);
            this.Release = XmlConfig.Releases.GetReleaseByKey(XmlConfig.Profiles.ActiveProfile.ReleaseKey);
            this.AdminSettings = XmlConfig.GetAdminSettings();
            this.fAthenaConnector = CtlSkenovna2.AthenaConnector;
            this.MaxVelikostSouboru = Convert.ToInt32(CtlSkenovna2.AppInfo.ULO_MaxVelikostSouboru);
        }
        #endregion

        #region Udalosti formu
        /// <summary>
        /// Sets the title and icon by mode, then adds one grid row per document in list order. Any
        /// exception is only logged, which can leave the grid partly filled.
        /// </summary>
        private void frmSendToAthenaBatch_Load(object sender, EventArgs e)
        {
            try
            {
                // Titulek formu
                if (fSaveToApplicationType == SaveType.SaveToAthena)
                {
                    Text = "Uložit do aplikace";
                    Icon = Properties.Resources.ico_SendToApplication;
                }
                else if (fSaveToApplicationType == SaveType.ConvertTodigitalForm)
                {
                    Text = "Převod z analogové do elektronické formy";
                    Icon = Properties.Resources.ico_ConvertToDigitalForm;
                }
                gb_SeznamDokumentu.Text = string.Format("Seznam {0}", Utils.Lokalizace("Dokument_mncislo2pad", "Dokumentů").ToLower());

                foreach (var dokument in fDokumentList)
                {
                    // Rows start checked unless the document is already Saved, so a new dialog
                    // over the same list skips documents that were uploaded earlier. Tag keeps the
                    // TDocument so that btn_OK_Click can update it.
                    DataGridViewCheckBoxCell chcb_ID = new DataGridViewCheckBoxCell() { Value = dokument.Status == TDocument.DocumentStatus.Saved ? false : true, Tag = dokument };
                    DataGridViewTextBoxCell tb_Barcode = new DataGridViewTextBoxCell() { Value = dokument.BarCode };
                    DataGridViewTextBoxCell tb_PisemnostEC = new DataGridViewTextBoxCell() { Value = dokument.EvidencniCislo };
                    DataGridViewComboBoxCell cb_Zpusob = new DataGridViewComboBoxCell()
                    {
                        ValueMember = "Value",
                        DisplayMember = "DisplayName",
                        DataSource = fZpusobDataSource,
                        Value = dokument.ZpusobSkenovani != "" ? dokument.ZpusobSkenovani : fZpusobDataSource[0].Value
                    };
                    DataGridViewTextBoxCell tb_Obsah = new DataGridViewTextBoxCell() { Value = dokument.Obsah };
                    // A null PocetListu defaults to the number of child pages; for example, 3
                    // child pages show "3".
                    DataGridViewTextBoxCell tb_PocetListu = new DataGridViewTextBoxCell() { Value = dokument.PocetListu != null ? dokument.PocetListu : Convert.ToString(dokument.Children.Count) };
                    // Checked whenever ZajistovaciPrvky is non-null, even if it is empty.
                    DataGridViewCheckBoxCell chcb_ZajistovaciPrvky = new DataGridViewCheckBoxCell() { Value = dokument.ZajistovaciPrvky == null ? false : true };
                    DataGridViewImageCell iOdesilani = new DataGridViewImageCell() { Value = Properties.Resources.emptyIcon };

                    DataGridViewRow row = new DataGridViewRow();
                    row.Cells.AddRange(new DataGridViewCell[] { chcb_ID, tb_Barcode, tb_PisemnostEC, cb_Zpusob, tb_Obsah, tb_PocetListu, chcb_ZajistovaciPrvky, iOdesilani });

                    dgvSeznamDokumentu.Rows.Add(row);
                }
                // The Zpusob choice is sent only by the EC-based scanned-document upload, so the
                // column is shown only in save mode with SetPisemnostEC "1".
                dgvSeznamDokumentu.Columns["ColumnZpusob"].Visible = fSaveToApplicationType == SaveType.SaveToAthena && Release.SetPisemnostEC == "1";

                // The EC column can be edited only when documents are addressed by EC rather than
                // by barcode.
                dgvSeznamDokumentu.Columns["ColumnPisemnostEC"].ReadOnly = (Release.SetPisemnostEC == "1") ? false : true;
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, _cMyClass + System.Reflection.MethodBase.GetCurrentMethod().Name);
            }
        }

        #endregion

        #region Metody
        /// <summary>
        /// Order matters: Load uses the first item's Value as the default for documents with an
        /// empty ZpusobSkenovani.
        /// </summary>
        List<DictionaryComboItem> CreateZpusobDataSource()
        {
            return new List<DictionaryComboItem>() 
            {
                new DictionaryComboItem("Doskenování","KDoskenovani"),
                new DictionaryComboItem("Přeskenování","KPreskenovani"),
                new DictionaryComboItem("Přiskenování","Skenovana")
            };
        }

        /// <summary>
        /// Builds one file from the document's child pages in the format named by
        /// Release.DocumentType. Returns true only when the image manager reports success. No
        /// pages, an unsupported format, a failed creation and an exception all return false, which
        /// makes btn_OK_Click stop the batch.
        /// </summary>
        bool GenerateDocument(TDocument Dokument)
        {
            try
            {
                // An empty document is rejected before any image manager or file is created.
                if (Dokument.Children.Count == 0)
                {
                    Utils.LogWrite(string.Format("Dokument {0} neobsahuje žádnou stránku.", Path.GetFileName(Dokument.FileName)), _cMyClass + System.Reflection.MethodBase.GetCurrentMethod().Name, Logging.LogSeverity.Warning);
                    return false;
                }
                ImageManager = new frmImageManager();
                string strCreatedFileName = string.Empty;

                // Only the first space-separated token of DocumentType selects the format, so
                // "TIFF G4" selects the TIFF branch. The match is case-sensitive.
                switch (Release.DocumentType.Split(new char[] { ' ' })[0])
                {
                    case "PDF":
                        Utils.LogWrite(string.Format("Generování dokumentu {0}...", Path.GetFileName(Dokument.FileName)), _cMyClass + System.Reflection.MethodBase.GetCurrentMethod().Name, Logging.LogSeverity.Debug);
                        strCreatedFileName = Path.Combine(strTempFolder, Dokument.Name + ".pdf");
                        // From here on Dokument.FileName points at the temporary file, which is
                        // the path the senders read, upload and then delete.
                        Dokument.FileName = strCreatedFileName;
                        if (ImageManager.CreatePDF(Dokument.Children, strCreatedFileName, Release.Compresse))
                        {
                            Utils.LogWrite(string.Format("Dokument {0} byl úspěšně vygenerován", Path.GetFileName(Dokument.FileName)), _cMyClass + System.Reflection.MethodBase.GetCurrentMethod().Name, Logging.LogSeverity.Debug);
                            return true;
                        }
                        break;
                    case "TIF":
                    // TIF and TIFF share one branch and both produce a .tif file.
                    case "TIFF":
                        Utils.LogWrite(string.Format("Generování dokumentu {0}...", Path.GetFileName(Dokument.FileName)), _cMyClass + System.Reflection.MethodBase.GetCurrentMethod().Name, Logging.LogSeverity.Debug);
                        strCreatedFileName = Path.Combine(strTempFolder, Dokument.Name + ".tif");
                        Dokument.FileName = strCreatedFileName;
                        if (ImageManager.CreateMultiTIFF(Dokument.Children, strCreatedFileName, Release.Compresse))
                        {
                            Utils.LogWrite(string.Format("Dokument {0} byl úspěšně vygenerován", Path.GetFileName(Dokument.FileName)), _cMyClass + System.Reflection.MethodBase.GetCurrentMethod().Name, Logging.LogSeverity.Debug);
                            return true;
                        }
                        break;
                    default:
                        // Formats other than PDF and TIF/TIFF are logged at Debug level and fail
                        // without a message box.
                        Utils.LogWrite(string.Format("Formát {0} není podporován pro převod z analogové do elektronické formy", Utils.Lokalizace("Dokument_2pad").ToLower()), _cMyClass + System.Reflection.MethodBase.GetCurrentMethod().Name, Logging.LogSeverity.Debug);
                        return false;
                }
                // Reached when CreatePDF or CreateMultiTIFF returns false.
                return false;
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, _cMyClass + System.Reflection.MethodBase.GetCurrentMethod().Name);
                return false;
            }
            finally
            {
                // Runs on every exit, including the early returns, so each call releases its own
                // image manager.
                if (ImageManager != null) ImageManager.Dispose(); ImageManager = null;
            }
        }

        /// <summary>
        /// Uploads a generated file as a scanned document or attachment. It returns an empty string
        /// on success and a user-facing message when the file is too large or the service call
        /// fails. It returns "ERROR" after showing a message box when the user is not logged in or
        /// the outer block throws. The finally block always ends the work state and deletes the
        /// temporary file, so a retry has to generate the file again.
        /// </summary>
        string SendDokumentToApplicationWithSOAP(TDocument Dokument)
        {
            try
            {
                // Paired with Utils.EndWork in finally, which runs on every path.
                Utils.StartWork();
                SOAP.AppInfo_Output AppInfo = CtlSkenovna2.AppInfo;
                // A missing AppInfo or the "Anonym" user throws into the outer catch, so the
                // caller receives "ERROR" and stops the batch.
                if (AppInfo == null || AppInfo.DisplayName_User.Equals("Anonym"))
                    throw new Exception("Nemate právo odesílání do aplikace. Přihlašte se prosím!");

                try
                {
                    FileInfo fi = new FileInfo(Dokument.FileName);
                    // With a limit of 1000 bytes, a 999-byte file is sent, while a 1000-byte file
                    // gets the size message instead.
                    if (MaxVelikostSouboru > Convert.ToInt32(fi.Length))
                    {
                        CtlSkenovna2.StavApplikace = string.Format("Odesílání --> {0}", Path.GetFileName(Dokument.FileName));
                        byte[] byteTemp = File.ReadAllBytes(Dokument.FileName);
                        // The whole file is read into memory and sent inline as Base64, which
                        // makes it about a third larger.
                        string outputBase64 = Convert.ToBase64String(byteTemp);

                        string originalFlag = "";
                        // SetDokumentOriginal is parsed as an integer, so "0" gives
                        // "Digitalizovany" and any other number gives "Original". Non-numeric text
                        // throws into the inner catch.
                        if (Convert.ToBoolean(Convert.ToInt32(Release.SetDokumentOriginal)))
                        {
                            originalFlag = "Original";
                        }
                        else
                        {
                            originalFlag = "Digitalizovany";
                        }

                        AA_Dokument_New_Pisemnost_Input newDokumentInput = new AA_Dokument_New_Pisemnost_Input();
                        newDokumentInput.DisplayName = Path.GetFileName(Dokument.FileName);
                        newDokumentInput.PathFileName = Dokument.FileName;
                        newDokumentInput.ID_DokumentPuvod = originalFlag;
                        newDokumentInput.Obsah = Dokument.Obsah != null ? Dokument.Obsah : "";
                        newDokumentInput.ObsahBase64 = outputBase64;
                        // PocetListu comes from the grid in btn_OK_Click; text that is not a
                        // number throws into the inner catch.
                        newDokumentInput.PocetListu_DokumentVerze = Convert.ToInt32(Dokument.PocetListu);
                        // An empty ZajistovaciPrvky is sent as null, the same as none at all.
                        newDokumentInput.OchrannePrvky_DokumentVerze = Dokument.ZajistovaciPrvky != null && Dokument.ZajistovaciPrvky.Length > 0 ? Dokument.ZajistovaciPrvky : null;

                        if (Dokument.Type == TDocument.DocumentType.Document)
                        {
                            // When SetPisemnostEC is not "1", the target is identified by barcode.
                            // Otherwise it is identified by EvidencniCislo, together with the
                            // ZpusobSkenovani value taken from the grid.
                            if (Release.SetPisemnostEC != "1")
                            {
                                fAthenaConnector.Dokument_New_PisemnostSkenovana_BarCode(Dokument.BarCode, newDokumentInput);
                            }
                            else
                            {
                                fAthenaConnector.Dokument_New_PisemnostSkenovana(Dokument.ZpusobSkenovani, Dokument.EvidencniCislo, newDokumentInput);
                            }
                        }
                        else if (Dokument.Type == TDocument.DocumentType.Attachment)
                        {
                            // Attachments follow the same switch; the EC variant passes the
                            // barcode as well.
                            if (Release.SetPisemnostEC != "1")
                            {
                                fAthenaConnector.Dokument_New_PrilohaSkenovana_BarCode(Dokument.BarCode, newDokumentInput);
                            }
                            else
                            {
                                fAthenaConnector.Dokument_New_PrilohaSkenovana(Dokument.EvidencniCislo, Dokument.BarCode, newDokumentInput);
                            }
                        }
                    }
                    else
                    {
                        // An oversized file becomes a row warning rather than "ERROR", so the
                        // batch goes on.
                        Utils.LogWrite(string.Format("Překročení maximální velikosti dokumentu '{0}'", Path.GetFileName(Dokument.FileName)), _cMyClass + "SendDocumentToApplicationWithSOAP");
                        return string.Format("Překročení maximální velikosti {0} \"{1}\"! {2}Prosím, informujte administrátora aplikace!", Utils.Lokalizace("Dokument_2pad", "Dokumentu").ToLower(), Path.GetFileName(Dokument.FileName), Environment.NewLine);
                    }


                }
                catch (Exception FileExc)
                {
                    // File and service errors become a row warning built by
                    // Utils.ReturnErrorMessage. It names the barcode or the EC, depending on how
                    // the document is addressed, and the batch continues.
                    Utils.LogWrite(string.Format("Chyba při odesílání dokumentu '{0}': {1}", Path.GetFileName(Dokument.FileName), FileExc.Message), _cMyClass + "SendDocumentToApplicationWithSOAP");
                    if (Release.SetPisemnostEC != "1")
                    {
                        return Utils.ReturnErrorMessage(FileExc.Message, string.Format("se zadaným čárovým kódem \"{0}\"", Dokument.BarCode));
                    }
                    else
                    {
                        return Utils.ReturnErrorMessage(FileExc.Message, string.Format("se zadaným evidenčním číslem \"{0}\"", Dokument.EvidencniCislo));
                    }

                }
                return string.Empty; // Vracim prazdny retezec, ktery da najevo, ze vse probehlo v poradku
            }
            catch (Exception Exc)
            {
                Utils.LogWrite(Exc.Message, _cMyClass + "SendDocumentToApplicationWithSOAP");
                // The message box is shown here, so the caller aborts without showing another one.
                MessageBox.Show(Exc.Message, "Chyba při ukládání do aplikace", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return "ERROR";
            }
            finally
            {
                //V každém případě se ukončí práce.
                Utils.EndWork();
                // The temporary file is deleted on success and on failure alike.
                if (File.Exists(Dokument.FileName)) File.Delete(Dokument.FileName);
            }
        }

        /// <summary>
        /// Same flow and return contract as SendDokumentToApplicationWithSOAP, but it calls the
        /// connector's conversion methods. It is used when the dialog runs in ConvertTodigitalForm
        /// mode.
        /// </summary>
        string ConvertToDigitalForm(TDocument Dokument)
        {
            try
            {
                Utils.StartWork();
                SOAP.AppInfo_Output AppInfo = CtlSkenovna2.AppInfo;
                // Same login check as the save path; a failure here becomes "ERROR".
                if (AppInfo == null || AppInfo.DisplayName_User.Equals("Anonym"))
                    throw new Exception("Nemate právo na převod z analogové do elektronické formy. Přihlašte se prosím!");

                try
                {
                    FileInfo fi = new FileInfo(Dokument.FileName);
                    // Same strict size limit as the save path.
                    if (MaxVelikostSouboru > Convert.ToInt32(fi.Length))
                    {
                        CtlSkenovna2.StavApplikace = string.Format("Převod z analogové do elektronické formy --> {0}", Path.GetFileName(Dokument.FileName));
                        byte[] byteTemp = File.ReadAllBytes(Dokument.FileName);
                        string outputBase64 = Convert.ToBase64String(byteTemp);

                        string originalFlag = "";
                        if (Convert.ToBoolean(Convert.ToInt32(Release.SetDokumentOriginal)))
                        {
                            originalFlag = "Original";
                        }
                        else
                        {
                            originalFlag = "Digitalizovany";
                        }

                        AA_Dokument_New_Pisemnost_Input newDokumentInput = new AA_Dokument_New_Pisemnost_Input();
                        newDokumentInput.DisplayName = Path.GetFileName(Dokument.FileName);
                        newDokumentInput.PathFileName = Dokument.FileName;
                        newDokumentInput.ID_DokumentPuvod = originalFlag;
                        newDokumentInput.Obsah = Dokument.Obsah != null ? Dokument.Obsah : "";
                        newDokumentInput.ObsahBase64 = outputBase64;
                        newDokumentInput.PocetListu_DokumentVerze = Convert.ToInt32(Dokument.PocetListu);
                        newDokumentInput.OchrannePrvky_DokumentVerze = Dokument.ZajistovaciPrvky != null && Dokument.ZajistovaciPrvky.Length > 0 ? Dokument.ZajistovaciPrvky : null;

                        // Unlike the save path, the EC variant for documents passes no
                        // ZpusobSkenovani.
                        if (Dokument.Type == TDocument.DocumentType.Document)
                        {
                            if (Release.SetPisemnostEC != "1")
                            {
                                fAthenaConnector.Dokument_New_PrevodDoElektronickeFormy_Pisemnost_BarCode(Dokument.BarCode, newDokumentInput);
                            }
                            else
                            {
                                fAthenaConnector.Dokument_New_PrevodDoElektronickeFormy_Pisemnost(Dokument.EvidencniCislo, newDokumentInput);
                            }
                        }
                        else if (Dokument.Type == TDocument.DocumentType.Attachment)
                        {
                            if (Release.SetPisemnostEC != "1")
                            {
                                fAthenaConnector.Dokument_New_PrevodDoElektronickeFormy_Priloha_BarCode(Dokument.BarCode, newDokumentInput);
                            }
                            else
                            {
                                fAthenaConnector.Dokument_New_PrevodDoElektronickeFormy_Priloha(Dokument.EvidencniCislo, Dokument.BarCode, newDokumentInput);
                            }
                        }
                    }
                    else
                    {
                        // An oversized file becomes a row warning rather than "ERROR", so the
                        // batch goes on.
                        Utils.LogWrite(string.Format("Překročení maximální velikosti dokumentu '{0}'", Path.GetFileName(Dokument.FileName)), _cMyClass + System.Reflection.MethodBase.GetCurrentMethod().Name);
                        return string.Format("Překročení maximální velikosti {0} \"{1}\"! {2}Prosím, informujte administrátora aplikace!", Utils.Lokalizace("Dokument_2pad", "Dokumentu").ToLower(), Path.GetFileName(Dokument.FileName), Environment.NewLine);
                    }
                }
                catch (Exception FileExc)
                {
                    // Conversion errors are returned as a row warning, keyed by barcode or EC in
                    // the same way as on the save path.
                    Utils.LogWrite(string.Format("Chyba při převodu dokumentu z analogové do elektronické formy '{0}': {1}", Path.GetFileName(Dokument.FileName), FileExc.Message), _cMyClass + System.Reflection.MethodBase.GetCurrentMethod().Name);
                    if (Release.SetPisemnostEC != "1")
                    {
                        return Utils.ReturnErrorMessage(FileExc.Message, string.Format("se zadaným čárovým kódem \"{0}\"", Dokument.BarCode));
                    }
                    else
                    {
                        return Utils.ReturnErrorMessage(FileExc.Message, string.Format("se zadaným evidenčním číslem \"{0}\"", Dokument.EvidencniCislo));
                    }

                }
                return string.Empty; // Vracim prazdny retezec, ktery da najevo, ze vse probehlo v poradku
            }
            catch (Exception Exc)
            {
                Utils.LogWrite(Exc.Message, _cMyClass + System.Reflection.MethodBase.GetCurrentMethod().Name);
                // Shown here, so the caller only aborts.
                MessageBox.Show(Exc.Message, string.Format("Chyba při převodu {0} z analogové do elektronické formy", Utils.Lokalizace("Dokument_2pad").ToLower()), MessageBoxButtons.OK, MessageBoxIcon.Error);
                return "ERROR";
            }
            finally
            {
                //V každém případě se ukončí práce.
                Utils.EndWork();
                // Deleted in every case, as on the save path.
                if (File.Exists(Dokument.FileName)) File.Delete(Dokument.FileName);
            }
        }

        #endregion

        #region Udalosti
        /// <summary>
        /// Processes checked rows from top to bottom. A missing EC or page count, a failed
        /// generation, a stop request or an "ERROR" result returns early. Rows before that point
        /// stay processed and rows after it are left untouched. The finally block restores the
        /// buttons on every path. The dialog closes with OK only when at least one row was checked
        /// and no row produced a warning.
        /// </summary>
        private void btn_OK_Click(object sender, EventArgs e)
        {
            try
            {
                // Counts unchecked rows; it reaches Rows.Count only when no row was checked.
                int pocetZakrtnuti = 0;
                // Collects the row warning texts; only its count is used, to choose between the
                // error summary and closing with OK.
                List<string> pocetChyb = new List<string>();

                // Cleared so that a stop from an earlier run does not end this run at once.
                IsStopSave = false;

                btn_OK.Visible = false;
                btn_StopSave.Visible = true;
                btn_StopSave.Focus();
                // Pumps pending messages so the button swap is painted before the long loop
                // starts.
                Application.DoEvents();

                for (int i = 0; i <= dgvSeznamDokumentu.Rows.Count - 1; i++)
                {
                    // Checked once per row, so a stop request takes effect only after the current
                    // row's upload has finished.
                    if (IsStopSave) return;

                    if ((bool)dgvSeznamDokumentu.Rows[i].Cells["ColumnID"].Value == true)
                    {
                        // Beru referenci na TDocument, abych mohl aktualizovat statuty
                        TDocument currentDocument = (TDocument)dgvSeznamDokumentu.Rows[i].Cells["ColumnID"].Tag;
                        // A default written first; it is replaced below only when SetPisemnostEC
                        // is "1" and an EC is present.
                        currentDocument.ZpusobSkenovani = "KDoskenovani";
                        // The status icon and tooltip are cleared, so a row that showed a warning
                        // last time starts fresh.
                        dgvSeznamDokumentu.Rows[i].Cells["ColumnStatus"].Value = Properties.Resources.emptyIcon;
                        dgvSeznamDokumentu.Rows[i].Cells["ColumnStatus"].ToolTipText = "";
                        Application.DoEvents();

                        // Zjistuji, zda se pracuje s písemnostmi EC
                        if (Release.SetPisemnostEC == "1")
                        {
                            // Uložím hodnotu evidenčního čísla pokud je nějaké zadáno.
                            // Jinak oznámím, že není zadáno a v tomto případě ukládání
                            // stopnu.
                            if (dgvSeznamDokumentu.Rows[i].Cells["ColumnPisemnostEC"].Value != null && ((string)dgvSeznamDokumentu.Rows[i].Cells["ColumnPisemnostEC"].Value).Trim() != "")
                            {
                                // The EC is copied only when it is not blank; text made only of
                                // whitespace counts as missing.
                                currentDocument.EvidencniCislo = ((string)dgvSeznamDokumentu.Rows[i].Cells["ColumnPisemnostEC"].Value);
                                // Mono's combo cell keeps the shown text of a changed row where Windows keeps
                                // the ValueMember, so the value is looked up in the data source.
                                object zpusob = dgvSeznamDokumentu.Rows[i].Cells["ColumnZpusob"].Value;
                                currentDocument.ZpusobSkenovani = (string)fZpusobDataSource.Find(z => z.Value.Equals(zpusob) || z.DisplayName.Equals(zpusob)).Value;
                            }
                            else
                            {
                                // A missing EC stops the whole batch and puts that cell into edit
                                // mode so the user can type it.
                                MessageBox.Show("Není zadáno evidenční číslo", "Informace", MessageBoxButtons.OK, MessageBoxIcon.Information);
                                dgvSeznamDokumentu.CurrentCell = dgvSeznamDokumentu.Rows[i].Cells["ColumnPisemnostEC"];
                                dgvSeznamDokumentu.BeginEdit(true);
                                return;
                            }
                        }

                        // A null Obsah cell leaves the document's existing Obsah unchanged.
                        if (dgvSeznamDokumentu.Rows[i].Cells["ColumnObsah"].Value != null)
                            currentDocument.Obsah = Convert.ToString(dgvSeznamDokumentu.Rows[i].Cells["ColumnObsah"].Value);

                        // DBNull is treated like null. Either one stops the batch with the cell in
                        // edit mode, because the upload needs a page count.
                        if (dgvSeznamDokumentu.Rows[i].Cells["ColumnPocetListu"].Value != null && !(dgvSeznamDokumentu.Rows[i].Cells["ColumnPocetListu"].Value is DBNull))
                        {
                            currentDocument.PocetListu = (string)dgvSeznamDokumentu.Rows[i].Cells["ColumnPocetListu"].Value;
                        }
                        else
                        {
                            MessageBox.Show("Není zadán počet listů", "Informace", MessageBoxButtons.OK, MessageBoxIcon.Information);
                            dgvSeznamDokumentu.CurrentCell = dgvSeznamDokumentu.Rows[i].Cells["ColumnPocetListu"];
                            dgvSeznamDokumentu.BeginEdit(true);
                            return;
                        }

                        //Zajišťovací prvky
                        if ((bool)dgvSeznamDokumentu.Rows[i].Cells["ColumnZajistovaciPrvky"].Value == true)
                        {
                            if (dgvSeznamDokumentu.Rows[i].Cells["ColumnID"].Tag != null)
                                currentDocument.ZajistovaciPrvky = ((TDocument)dgvSeznamDokumentu.Rows[i].Cells["ColumnID"].Tag).ZajistovaciPrvky;
                        }
                        else
                        {
                            // Unticking the column drops any prvky chosen earlier, so the upload
                            // sends none.
                            currentDocument.ZajistovaciPrvky = null;
                        }

                        // A failed generation ends the batch without a message box; the reason
                        // appears only in the log.
                        if (!GenerateDocument(currentDocument)) return;

                        string lastError = string.Empty;
                        // The mode picks the sender, and both senders share the same return
                        // contract.
                        if (fSaveToApplicationType == SaveType.SaveToAthena)
                        {
                            lastError = SendDokumentToApplicationWithSOAP(currentDocument);
                        }
                        else if (fSaveToApplicationType == SaveType.ConvertTodigitalForm)
                        {
                            lastError = ConvertToDigitalForm(currentDocument);
                        }

                        if (lastError == string.Empty)
                        {
                            // Unticking a saved row means a second press of OK skips it.
                            dgvSeznamDokumentu.Rows[i].Cells["ColumnID"].Value = false;
                            dgvSeznamDokumentu.Rows[i].Cells["ColumnStatus"].Value = Properties.Resources.img_rescanDocument;

                            if (fSaveToApplicationType == SaveType.SaveToAthena)
                            {
                                dgvSeznamDokumentu.Rows[i].Cells["ColumnStatus"].ToolTipText = "Úspěšně vygenerováno a odesláno do aplikace";
                            }
                            else if (fSaveToApplicationType == SaveType.ConvertTodigitalForm)
                            {
                                dgvSeznamDokumentu.Rows[i].Cells["ColumnStatus"].ToolTipText = "Úspěšně převedeno z analogové do elektronické formy";
                            }


                            currentDocument.Status = TDocument.DocumentStatus.Saved;
                        }
                        else
                        {
                            // The sender has already shown a message box, so the rest of the batch
                            // is abandoned and this row is not updated.
                            if (lastError == "ERROR") return;  //Nastala nejaka exception pri ukladani do aplikace

                            dgvSeznamDokumentu.Rows[i].Cells["ColumnStatus"].Value = Properties.Resources.warningIcon;
                            // When a save fails with a message containing "doskenovat", advice to
                            // save rescans one by one is appended. The two texts differ only in
                            // their grammatical ending, which depends on whether the lowercased
                            // message contains "písemnost".
                            if (fSaveToApplicationType == SaveType.SaveToAthena && lastError.Contains("doskenovat"))
                            {
                                if (lastError.ToLower().Contains("písemnost"))
                                {
                                    lastError += string.Format(",{0}nemáte právo nebo {1} již je doskenována.{0}Pro přeskenování nebo přiskenování nepoužívejte dávkové ukládání,{0}uložte jednotlivě.", Environment.NewLine, Utils.Lokalizace("Pisemnost", "Písemnost").ToLower());
                                }
                                else
                                {
                                    lastError += string.Format(",{0}nemáte právo nebo {1} již je doskenován.{0}Pro přeskenování nebo přiskenování nepoužívejte dávkové ukládání,{0}uložte jednotlivě.", Environment.NewLine, Utils.Lokalizace("Pisemnost", "Písemnost").ToLower());
                                }
                            }

                            // The full message is kept in the tooltip, where the user can read it
                            // by hovering over the warning icon.
                            dgvSeznamDokumentu.Rows[i].Cells["ColumnStatus"].ToolTipText = lastError;
                            pocetChyb.Add(lastError);
                            // The row stays ticked, so pressing OK again retries it.
                            currentDocument.Status = TDocument.DocumentStatus.Corrected;
                        }

                        // A short pause and message pump let the updated row repaint and let a
                        // Zastavit click be handled before the next row.
                        System.Threading.Thread.Sleep(10);
                        Application.DoEvents();
                    }
                    else
                    {
                        pocetZakrtnuti = pocetZakrtnuti + 1;
                    }
                }

                // Pokud se nic nezakrtne
                if (pocetZakrtnuti >= dgvSeznamDokumentu.Rows.Count)
                {
                    if (fSaveToApplicationType == SaveType.SaveToAthena)
                    {
                        MessageBox.Show(string.Format("Označte prosím {0}(y), který(é) si přejete uložit do aplikace", Utils.Lokalizace("Dokument", "Dokument").ToLower()), "Informace", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }
                    else if (fSaveToApplicationType == SaveType.ConvertTodigitalForm)
                    {
                        MessageBox.Show(string.Format("Označte prosím {0}(y), který(é) si přejete převést z analogové do elektronické formy", Utils.Lokalizace("Dokument", "Dokument").ToLower()), "Informace", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }

                }
                else
                {
                    // After any warning the dialog stays open, so the user can inspect the
                    // tooltips and retry.
                    if (pocetChyb.Count > 0)
                    {
                        if (fSaveToApplicationType == SaveType.SaveToAthena)
                        {
                            MessageBox.Show("Při ukládání se objevily chyby. Po najetí myší na ikonku \"vykřičník\" ve sloupci \"Stav\" si lze prohlédnout chybovou hlášku!", "Chyba při ukládání do aplikace", MessageBoxButtons.OK, MessageBoxIcon.Error);
                        }
                        else if (fSaveToApplicationType == SaveType.ConvertTodigitalForm)
                        {
                            MessageBox.Show("Při převodu z analogové do elektronické formy se objevily chyby. Po najetí myší na ikonku \"vykřičník\" ve sloupci \"Stav\" si lze prohlédnout chybovou hlášku!", "Chyba při převodu z analogové do elektronické formy", MessageBoxButtons.OK, MessageBoxIcon.Error);
                        }

                    }
                    else
                    {
                        // Setting DialogResult on a modal form closes it with OK.
                        this.DialogResult = DialogResult.OK;
                    }
                }
            }
            catch (Exception Exc)
            {
                Utils.LogWrite(Exc.Message, _cMyClass + System.Reflection.MethodBase.GetCurrentMethod().Name);
            }
            finally
            {
                // Runs on every exit, including the early returns and the stop check.
                CtlSkenovna2.StavApplikace = "Připraveno";
                btn_OK.Visible = true;
                btn_StopSave.Visible = false;
            }


        }

        /// <summary>
        /// Only sets the flag and swaps the buttons. The running loop sees the flag at its next
        /// row, after it has pumped messages.
        /// </summary>
        private void btn_StopSave_Click(object sender, EventArgs e)
        {
            IsStopSave = true;
            btn_OK.Visible = true;
            btn_StopSave.Visible = false;
        }

        /// <summary>
        /// The flag is set first so that a running loop stops at its next row check once the form
        /// closes.
        /// </summary>
        private void btn_Cancel_Click(object sender, EventArgs e)
        {
            IsStopSave = true;
            this.Close();
        }


        /// <summary>
        /// Makes a single click enter edit mode. EditMode is switched to programmatic and editing
        /// begins on the current cell at once, with its text selected.
        /// </summary>
        private void dgvSeznamDokumentu_CellClick(object sender, DataGridViewCellEventArgs e)
        {
            dgvSeznamDokumentu.EditMode = DataGridViewEditMode.EditProgrammatically;
            dgvSeznamDokumentu.CurrentCell = dgvSeznamDokumentu.CurrentCell;
            dgvSeznamDokumentu.BeginEdit(true);
        }

        /// <summary>
        /// Any key pressed in the grid starts editing the current cell.
        /// </summary>
        private void dgvSeznamDokumentu_KeyDown(object sender, KeyEventArgs e)
        {
            dgvSeznamDokumentu.BeginEdit(true);
        }

        /// <summary>
        /// Hooks the key filter onto the text box that the grid shows for editing.
        /// </summary>
        private void dgvSeznamDokumentu_EditingControlShowing(object sender, DataGridViewEditingControlShowingEventArgs e)
        {
            const string cMetoda = "dgvSeznamDokumentu_EditingControlShowing";
            try
            {
                // The grid reuses its editing TextBox across cells, so removing the handler before
                // adding it keeps exactly one subscription.
                if (e.Control is TextBox)
                {
                    ((TextBox)(e.Control)).KeyPress -= TextBox_KeyPress;
                    ((TextBox)(e.Control)).KeyPress += TextBox_KeyPress;
                }
            }
            catch (Exception Exc)
            {
                Utils.LogWrite(Exc.Message, cMetoda);
            }
        }

        /// <summary>
        /// Filters keystrokes according to the column being edited; other columns are not filtered.
        /// </summary>
        private void TextBox_KeyPress(object sender, KeyPressEventArgs e)
        {
            if (dgvSeznamDokumentu.CurrentCell.ColumnIndex == dgvSeznamDokumentu.Columns["ColumnObsah"].Index)
            {
                // Zajistí, abych se vešel do povolené délky pro sloupec v databázi
                if (((string)dgvSeznamDokumentu.CurrentCell.EditedFormattedValue).Length > 224)
                {
                    // EditedFormattedValue holds the text before this key is applied, so once it
                    // passes 224 characters any further key is swallowed.
                    e.Handled = true;
                }
                return;
            }

            if (dgvSeznamDokumentu.CurrentCell.ColumnIndex == dgvSeznamDokumentu.Columns["ColumnPocetListu"].Index)
            {
                // Zajistí, abych se vešel do povolené délky pro sloupec v databázi
                if (((string)dgvSeznamDokumentu.CurrentCell.EditedFormattedValue).Length > 7)
                {
                    // Once the text is longer than 7 characters, further keys are blocked.
                    e.Handled = true;
                }

                //  Tato podmínka pouze povolí zadat číslo nebo Backspace (smazat znak v buňce)
                //      Jiné znaky nechá stisknout, ale tím, že nastavý Handled na True v dalších podmínkách, 
                //      se nezobrazí v buňce
                if (!Char.IsDigit(e.KeyChar) && e.KeyChar != (char)Keys.Back)
                {
                    // Handled is set and never cleared again, so each rule can only block a key
                    // and never allow it back.
                    e.Handled = true;
                }

                //  Tato podmínka pouze nepovolí napsat jako první znak počtu listů znak 0
                if (e.KeyChar == Convert.ToChar("0") && ((TextBox)(dgvSeznamDokumentu.EditingControl)).SelectionStart < 1)
                {
                    // A zero typed with the caret at position 0 is blocked. So "10" can be entered
                    // but "05" cannot, and a zero typed after a digit is allowed.
                    e.Handled = true;
                }
            }
        }

        /// <summary>
        /// Opens the prvky dialog when the ZajistovaciPrvky box is ticked. EditedFormattedValue
        /// holds the state after the click, so unticking opens nothing.
        /// </summary>
        private void dgvSeznamDokumentu_CellContentClick(object sender, DataGridViewCellEventArgs e)
        {
            if (dgvSeznamDokumentu.Columns[e.ColumnIndex].Name == "ColumnZajistovaciPrvky" && dgvSeznamDokumentu.CurrentCell is DataGridViewCheckBoxCell)
            {
                if ((bool)dgvSeznamDokumentu[e.ColumnIndex, e.RowIndex].EditedFormattedValue) //zkontroluje zda se zaskrtlo
                {
                    Rectangle rect = new Rectangle();
                    rect = dgvSeznamDokumentu.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, true);

                    // The dialog gets the current row's TDocument from the ColumnID Tag.
                    var zajistovaciPrvky = new frmZajistovaciPrvky(this.XmlConfig, (TDocument)dgvSeznamDokumentu.CurrentRow.Cells["ColumnID"].Tag);
                    // Placed relative to the form and to the clicked cell's rectangle, offset by
                    // 30 and 65 pixels.
                    zajistovaciPrvky.WindowsPosition = new Point(Location.X + rect.X + 30, Location.Y + rect.Y + 65);
                    zajistovaciPrvky.ShowDialog(this);
                }

                //nastaveni focusu do jina pro updatnuti seznamu(aby se mohl znovu klikat)

                dgvSeznamDokumentu.EndEdit();
            }
        }
        #endregion

        #region Enum
        /// <summary>
        /// Selects the title, icon, sender method and messages used throughout the dialog.
        /// </summary>
        public enum SaveType { SaveToAthena, ConvertTodigitalForm };
        #endregion
    }
}
