/*
 * Lets the user confirm the details of one scanned document and save it to the application over
 * SOAP. The constructor checks for a logged-in user and a connector, then fills the fields from
 * the document. SendToAthenaMode must then be called to choose between entering an evidence number
 * and using the barcode. On OK the fields are copied back into the document, and GenerateDocument
 * writes a PDF or TIFF to the temp folder and stores its path in the document. SendDokument then
 * uploads that file and deletes it; Result stays empty after a successful save, and the document's
 * Status records Saved or Corrected.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;

using SyraLia.Skenovna2.SOAP;

namespace SyraLia.Skenovna2
{
    /// <summary>
    /// Uložení jednoho naskenovaného dokumentu do aplikace přes SOAP: vygeneruje PDF/TIFF podle
    /// výstupu a odešle ho jako písemnost nebo přílohu (čárovým kódem nebo evidenčním číslem).
    /// Result je prázdný, když je vše v pořádku; jinak nese důvod (chyba přípravy, storno).
    /// </summary>
    public class frmSendToAthena : System.Windows.Forms.Form
    {
        private const string _cMyClass = "frmSendToAthena.";

        /// <summary>
        /// Taken from CtlSkenovna2 when the form is built; if it is null, the constructor records
        /// an error in Result.
        /// </summary>
        private AthenaConnector fAthenaConnector;
        /// <summary>
        /// Set by SendToAthenaMode; decides which fields OK requires and which of the four upload
        /// calls SendDokument makes.
        /// </summary>
        private CtlSkenovna2.SendToAthena fMode;
        private TDocument fDokument;
        private ConfigManager XmlConfig;
        private IRelease Release;
        /// <summary>
        /// Compared directly with the generated file's length in bytes; see SendDokument.
        /// </summary>
        private int MaxVelikostSouboru;
        /// <summary>
        /// Generated files are written here and removed again in SendDokument's finally block.
        /// </summary>
        private string strTempFolder = Path.GetTempPath() + "Skenovna2\\";
        /// <summary>
        /// Empty means nothing has failed; the constructor sets it to an error message and Storno
        /// sets it to the cancel text.
        /// </summary>
        private string fResult = string.Empty;
        /// <summary>
        /// Last chosen scanning method, readable by the caller through ZpusobSkenovaniStav after
        /// OK.
        /// </summary>
        private string fZpusobSkenovaniStav;

        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.Label lbl_PisemnostEC;
        private System.Windows.Forms.TextBox txt_PisemnostEC;
        private System.Windows.Forms.Label lbl_BarCode;
        private System.Windows.Forms.TextBox txt_BarCode;
        private System.Windows.Forms.Label lbl_Zpusob;
        private System.Windows.Forms.ComboBox cmb_Zpusob;
        private System.Windows.Forms.Label lbl_Obsah;
        private System.Windows.Forms.TextBox txt_Obsah;
        private System.Windows.Forms.Label lbl_PocetListu;
        private System.Windows.Forms.TextBox txt_PocetListu;
        private System.Windows.Forms.Button btn_OK;
        private System.Windows.Forms.Button btn_Cancel;

        public frmSendToAthena(ConfigManager XmlConfig, TDocument Dokument)
        {
            InitializeComponent();
            try
            {
                this.XmlConfig = XmlConfig;
                this.fDokument = Dokument;
                // The active profile's release supplies the output format, the compression and the
                // original flag used later.
                this.Release = XmlConfig.Releases.GetReleaseByKey(XmlConfig.Profiles.ActiveProfile.ReleaseKey);
                this.fAthenaConnector = CtlSkenovna2.AthenaConnector;
                AppInfo_Output AppInfo = CtlSkenovna2.AppInfo;
                // Refuses users whose display name is "Anonym"; the exception is caught below, so
                // construction completes and Result carries the message for the caller to check.
                if (fAthenaConnector == null || AppInfo == null || AppInfo.DisplayName_User.Equals("Anonym"))
                    throw new Exception("Nemate právo odesílání do aplikace. Přihlašte se prosím!");
                this.MaxVelikostSouboru = Convert.ToInt32(AppInfo.ULO_MaxVelikostSouboru);

                // Value and display members are set before DataSource so the list binds with them
                // from the start.
                this.cmb_Zpusob.ValueMember = "Value";
                this.cmb_Zpusob.DisplayMember = "DisplayName";
                this.cmb_Zpusob.DataSource = CreateZpusobDataSource();
                this.txt_PisemnostEC.Text = fDokument.EvidencniCislo;
                this.txt_BarCode.Text = fDokument.BarCode;
                this.txt_Obsah.Text = fDokument.Obsah;
                // With no stored page count, the number of child pages is proposed, e.g. three
                // pages give "3".
                this.txt_PocetListu.Text = fDokument.PocetListu == null ? Convert.ToString(fDokument.Children.Count) : fDokument.PocetListu;
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, _cMyClass + "frmSendToAthena");
                fResult = ex.Message;
            }
        }

        public string Result
        {
            get { return fResult; }
        }

        public string ZpusobSkenovaniStav
        {
            get { return fZpusobSkenovaniStav; }
            set
            {
                // The value is stored even when null, but the combo selection only changes for a
                // non-null value.
                fZpusobSkenovaniStav = value;
                if (value != null)
                    cmb_Zpusob.SelectedValue = value;
            }
        }

        /// <summary>
        /// EvCislo: zadává se evidenční číslo a způsob skenování; BarCode: dokument se určí čárovým kódem
        /// </summary>
        public void SendToAthenaMode(CtlSkenovna2.SendToAthena Mode)
        {
            fMode = Mode;
            bool ec = Mode == CtlSkenovna2.SendToAthena.EvCislo;
            txt_PisemnostEC.ReadOnly = !ec;
            // The scanning-method choice appears only in evidence-number mode, and only for a main
            // document, not for an attachment.
            lbl_Zpusob.Visible = ec && fDokument.Type == TDocument.DocumentType.Document;
            cmb_Zpusob.Visible = lbl_Zpusob.Visible;
            this.ActiveControl = ec ? txt_PisemnostEC : txt_Obsah;
        }

        private List<DictionaryComboItem> CreateZpusobDataSource()
        {
            List<DictionaryComboItem> items = new List<DictionaryComboItem>();
            // The display text is shown to the user; the second value is what ends up in
            // ZpusobSkenovani and is sent to the service.
            items.Add(new DictionaryComboItem("Doskenování", "KDoskenovani"));
            items.Add(new DictionaryComboItem("Přeskenování", "KPreskenovani"));
            items.Add(new DictionaryComboItem("Přiskenování", "Skenovana"));
            return items;
        }

        /// <summary>
        /// Vygeneruje soubor dokumentu do dočasné složky; false, když formát není podporován nebo se nepodařil
        /// </summary>
        private bool GenerateDocument()
        {
            frmImageManager ImageManager = new frmImageManager();
            try
            {
                Directory.CreateDirectory(strTempFolder);
                // Only the first word of the release's document type is matched, so "TIF x" takes
                // the TIFF case and an unknown word returns false.
                switch (Release.DocumentType.Split(' ')[0])
                {
                    case "PDF":
                        // The path is kept in the document because SendDokument reads it from
                        // there.
                        fDokument.FileName = Path.Combine(strTempFolder, fDokument.Name + ".pdf");
                        return ImageManager.CreatePDF(fDokument.Children, fDokument.FileName, Release.Compresse);
                    case "TIF":
                    case "TIFF":
                        fDokument.FileName = Path.Combine(strTempFolder, fDokument.Name + ".tif");
                        return ImageManager.CreateMultiTIFF(fDokument.Children, fDokument.FileName, Release.Compresse);
                    default:
                        return false;
                }
            }
            finally
            {
                // The image manager is disposed whether generation succeeds, fails or throws.
                ImageManager.Dispose();
            }
        }

        /// <summary>
        /// Odešle vygenerovaný soubor; vrací prázdný řetězec nebo text chyby
        /// </summary>
        private string SendDokument()
        {
            try
            {
                FileInfo fi = new FileInfo(fDokument.FileName);
                // A file exactly as large as the limit is already rejected: with a limit of 1000,
                // a 1000-byte file returns this message, and the finally block still deletes it.
                if (MaxVelikostSouboru <= Convert.ToInt32(fi.Length))
                {
                    return string.Format("Překročení maximální velikosti {0} \"{1}\"! {2}Prosím, informujte administrátora aplikace!", Utils.Lokalizace("Dokument_2pad", "Dokumentu").ToLower(), Path.GetFileName(fDokument.FileName), Environment.NewLine);
                }
                CtlSkenovna2.StavApplikace = string.Format("Odesílání --> {0}", Path.GetFileName(fDokument.FileName));

                AA_Dokument_New_Pisemnost_Input input = new AA_Dokument_New_Pisemnost_Input();
                input.DisplayName = Path.GetFileName(fDokument.FileName);
                input.PathFileName = fDokument.FileName;
                // SetDokumentOriginal is parsed as a number, so 0 gives "Digitalizovany" and any
                // other integer gives "Original"; non-numeric text throws and becomes the returned
                // error.
                input.ID_DokumentPuvod = Convert.ToBoolean(Convert.ToInt32(Release.SetDokumentOriginal)) ? "Original" : "Digitalizovany";
                input.Obsah = fDokument.Obsah != null ? fDokument.Obsah : "";
                input.ObsahBase64 = Convert.ToBase64String(File.ReadAllBytes(fDokument.FileName));
                // The page-count text from the dialog is converted here, so non-numeric input
                // fails in this method and is reported as an error text.
                input.PocetListu_DokumentVerze = Convert.ToInt32(fDokument.PocetListu);
                // An empty security-features value is sent as null, not as an empty string.
                input.OchrannePrvky_DokumentVerze = fDokument.ZajistovaciPrvky != null && fDokument.ZajistovaciPrvky.Length > 0 ? fDokument.ZajistovaciPrvky : null;

                // The call depends on whether this is a main document or an attachment, and on
                // barcode or evidence-number mode; attachments sent by evidence number also pass
                // the barcode.
                if (fDokument.Type == TDocument.DocumentType.Document)
                {
                    if (fMode == CtlSkenovna2.SendToAthena.BarCode)
                        fAthenaConnector.Dokument_New_PisemnostSkenovana_BarCode(fDokument.BarCode, input);
                    else
                        fAthenaConnector.Dokument_New_PisemnostSkenovana(fDokument.ZpusobSkenovani, fDokument.EvidencniCislo, input);
                }
                else
                {
                    if (fMode == CtlSkenovna2.SendToAthena.BarCode)
                        fAthenaConnector.Dokument_New_PrilohaSkenovana_BarCode(fDokument.BarCode, input);
                    else
                        fAthenaConnector.Dokument_New_PrilohaSkenovana(fDokument.EvidencniCislo, fDokument.BarCode, input);
                }
                // The empty string is the success signal that btn_OK_Click checks.
                return string.Empty;
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, _cMyClass + "SendDokument");
                // The error text names the key the user relied on, barcode or evidence number,
                // according to the mode.
                if (fMode == CtlSkenovna2.SendToAthena.BarCode)
                    return Utils.ReturnErrorMessage(ex.Message, string.Format("se zadaným čárovým kódem \"{0}\"", fDokument.BarCode));
                return Utils.ReturnErrorMessage(ex.Message, string.Format("se zadaným evidenčním číslem \"{0}\"", fDokument.EvidencniCislo));
            }
            finally
            {
                // The temporary file is removed after success and after failure alike, so a retry
                // regenerates it.
                if (File.Exists(fDokument.FileName))
                    File.Delete(fDokument.FileName);
            }
        }

        private void btn_OK_Click(object sender, EventArgs e)
        {
            try
            {
                // The evidence number is required only in evidence-number mode; in barcode mode
                // the read-only barcode identifies the document.
                if (fMode == CtlSkenovna2.SendToAthena.EvCislo && txt_PisemnostEC.Text.Equals(string.Empty))
                {
                    MessageBox.Show("Není zadáno evidenční číslo", "Informace", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    txt_PisemnostEC.Focus();
                    return;
                }
                if (txt_PocetListu.Text.Equals(string.Empty))
                {
                    MessageBox.Show("Není zadán počet listů", "Informace", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    txt_PocetListu.Focus();
                    return;
                }

                Utils.StartWork();
                // The fields are copied into the document first because GenerateDocument and
                // SendDokument read them from there.
                fDokument.EvidencniCislo = txt_PisemnostEC.Text;
                fDokument.ZpusobSkenovani = (string)cmb_Zpusob.SelectedValue;
                fDokument.Obsah = txt_Obsah.Text;
                fDokument.PocetListu = txt_PocetListu.Text;
                fZpusobSkenovaniStav = fDokument.ZpusobSkenovani;

                if (!GenerateDocument())
                {
                    MessageBox.Show(string.Format("Formát {0} se nepodařilo vygenerovat", Release.DocumentType), "Informace", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return;
                }

                string error = SendDokument();
                if (error.Equals(string.Empty))
                {
                    fDokument.Status = TDocument.DocumentStatus.Saved;
                    fResult = string.Empty;
                    // Setting DialogResult closes the modal dialog; after a failure the dialog
                    // stays open with the status Corrected, so the user can try again.
                    this.DialogResult = DialogResult.OK;
                }
                else
                {
                    fDokument.Status = TDocument.DocumentStatus.Corrected;
                    MessageBox.Show(error, "Chyba při ukládání do aplikace", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
            catch (Exception ex)
            {
                // Unexpected exceptions are only logged; the dialog stays open and Result is
                // unchanged.
                Utils.LogWrite(ex.Message, _cMyClass + "btn_OK_Click");
            }
            finally
            {
                Utils.EndWork();
            }
        }

        private void btn_Cancel_Click(object sender, EventArgs e)
        {
            // The button is also the form's CancelButton and has DialogResult Cancel in the
            // designer, so pressing Escape also leads here.
            fResult = "Ukládání do aplikace bylo stornováno";
            this.DialogResult = DialogResult.Cancel;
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
            this.lbl_PisemnostEC = new System.Windows.Forms.Label();
            this.txt_PisemnostEC = new System.Windows.Forms.TextBox();
            this.lbl_BarCode = new System.Windows.Forms.Label();
            this.txt_BarCode = new System.Windows.Forms.TextBox();
            this.lbl_Zpusob = new System.Windows.Forms.Label();
            this.cmb_Zpusob = new System.Windows.Forms.ComboBox();
            this.lbl_Obsah = new System.Windows.Forms.Label();
            this.txt_Obsah = new System.Windows.Forms.TextBox();
            this.lbl_PocetListu = new System.Windows.Forms.Label();
            this.txt_PocetListu = new System.Windows.Forms.TextBox();
            this.btn_OK = new System.Windows.Forms.Button();
            this.btn_Cancel = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // lbl_PisemnostEC
            // 
            this.lbl_PisemnostEC.Location = new System.Drawing.Point(12, 15);
            this.lbl_PisemnostEC.Name = "lbl_PisemnostEC";
            this.lbl_PisemnostEC.Size = new System.Drawing.Size(100, 20);
            this.lbl_PisemnostEC.Text = "Evidenční číslo:";
            // 
            // txt_PisemnostEC
            // 
            this.txt_PisemnostEC.Location = new System.Drawing.Point(115, 12);
            this.txt_PisemnostEC.Name = "txt_PisemnostEC";
            this.txt_PisemnostEC.Size = new System.Drawing.Size(200, 20);
            this.txt_PisemnostEC.TabIndex = 0;
            // 
            // lbl_BarCode
            // 
            this.lbl_BarCode.Location = new System.Drawing.Point(12, 41);
            this.lbl_BarCode.Name = "lbl_BarCode";
            this.lbl_BarCode.Size = new System.Drawing.Size(100, 20);
            this.lbl_BarCode.Text = "Čárový kód:";
            // 
            // txt_BarCode
            // 
            this.txt_BarCode.Location = new System.Drawing.Point(115, 38);
            this.txt_BarCode.Name = "txt_BarCode";
            this.txt_BarCode.ReadOnly = true;
            this.txt_BarCode.Size = new System.Drawing.Size(200, 20);
            this.txt_BarCode.TabIndex = 1;
            // 
            // lbl_Zpusob
            // 
            this.lbl_Zpusob.Location = new System.Drawing.Point(12, 67);
            this.lbl_Zpusob.Name = "lbl_Zpusob";
            this.lbl_Zpusob.Size = new System.Drawing.Size(100, 20);
            this.lbl_Zpusob.Text = "Způsob:";
            // 
            // cmb_Zpusob
            // 
            this.cmb_Zpusob.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmb_Zpusob.Location = new System.Drawing.Point(115, 64);
            this.cmb_Zpusob.Name = "cmb_Zpusob";
            this.cmb_Zpusob.Size = new System.Drawing.Size(200, 21);
            this.cmb_Zpusob.TabIndex = 2;
            // 
            // lbl_Obsah
            // 
            this.lbl_Obsah.Location = new System.Drawing.Point(12, 94);
            this.lbl_Obsah.Name = "lbl_Obsah";
            this.lbl_Obsah.Size = new System.Drawing.Size(100, 20);
            this.lbl_Obsah.Text = "Obsah:";
            // 
            // txt_Obsah
            // 
            this.txt_Obsah.Location = new System.Drawing.Point(115, 91);
            this.txt_Obsah.MaxLength = 225;
            this.txt_Obsah.Name = "txt_Obsah";
            this.txt_Obsah.Size = new System.Drawing.Size(200, 20);
            this.txt_Obsah.TabIndex = 3;
            // 
            // lbl_PocetListu
            // 
            this.lbl_PocetListu.Location = new System.Drawing.Point(12, 120);
            this.lbl_PocetListu.Name = "lbl_PocetListu";
            this.lbl_PocetListu.Size = new System.Drawing.Size(100, 20);
            this.lbl_PocetListu.Text = "Počet listů:";
            // 
            // txt_PocetListu
            // 
            this.txt_PocetListu.Location = new System.Drawing.Point(115, 117);
            this.txt_PocetListu.Name = "txt_PocetListu";
            this.txt_PocetListu.Size = new System.Drawing.Size(60, 20);
            this.txt_PocetListu.TabIndex = 4;
            // 
            // btn_OK
            // 
            this.btn_OK.Location = new System.Drawing.Point(159, 150);
            this.btn_OK.Name = "btn_OK";
            this.btn_OK.Size = new System.Drawing.Size(75, 23);
            this.btn_OK.TabIndex = 5;
            this.btn_OK.Text = "OK";
            this.btn_OK.Click += new System.EventHandler(this.btn_OK_Click);
            // 
            // btn_Cancel
            // 
            this.btn_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btn_Cancel.Location = new System.Drawing.Point(240, 150);
            this.btn_Cancel.Name = "btn_Cancel";
            this.btn_Cancel.Size = new System.Drawing.Size(75, 23);
            this.btn_Cancel.TabIndex = 6;
            this.btn_Cancel.Text = "Storno";
            this.btn_Cancel.Click += new System.EventHandler(this.btn_Cancel_Click);
            // 
            // frmSendToAthena
            // 
            this.AcceptButton = this.btn_OK;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btn_Cancel;
            this.ClientSize = new System.Drawing.Size(327, 185);
            this.Controls.Add(this.lbl_PisemnostEC);
            this.Controls.Add(this.txt_PisemnostEC);
            this.Controls.Add(this.lbl_BarCode);
            this.Controls.Add(this.txt_BarCode);
            this.Controls.Add(this.lbl_Zpusob);
            this.Controls.Add(this.cmb_Zpusob);
            this.Controls.Add(this.lbl_Obsah);
            this.Controls.Add(this.txt_Obsah);
            this.Controls.Add(this.lbl_PocetListu);
            this.Controls.Add(this.txt_PocetListu);
            this.Controls.Add(this.btn_OK);
            this.Controls.Add(this.btn_Cancel);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmSendToAthena";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Uložit do aplikace";
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
