/*
 * A WinForms control that shows and edits administration settings: the authentication switches,
 * the SOAP URL, the barcode mask, the flag for showing send dialogs, and the logging options held
 * by the embedded ctlLogAdminView. InitControl must run first. It loads values from the
 * ConfigManager's admin settings, from the release of the active profile and from Utils. It sets
 * fInitialized only when every step succeeds. SaveAdministratorSettings copies control values back
 * only for an administrator after a successful init, raises a restart flag when a connection
 * setting changed, and then writes AdminSettings to the config.
 */
using System;
using System.Diagnostics;
using System.Windows.Forms;
using static SyraLia.Logging;

namespace SyraLia.Skenovna2.Settings
{
    public class ucAdministration : UserControl
    {
        public IAdminSettings AdminSettings;
        /// <summary>
        /// Set true by SaveAdministratorSettings when authentication, NT authentication, SOAP URL
        /// or barcode mask differ from the stored values. InitControl is the only place that resets
        /// it.
        /// </summary>
        public bool fChangeExpressionAfterRestart;
        private const string _cMyClass = "ucAdministration.";
        private ConfigManager Settings;
        private string LogDirectory;
        private IRelease release;
        public string sentToAthenaValue;
        /// <summary>
        /// Stays false if InitControl threw part way through, so the save does not copy designer
        /// defaults over real settings.
        /// </summary>
        private bool fInitialized;

        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.Label lbl_SoapURL;
        private System.Windows.Forms.CheckBox cb_NTAutentizace;
        private System.Windows.Forms.TextBox tb_SoapURL;
        private DevExpress.XtraEditors.GroupControl gc_Log;
        private System.Windows.Forms.CheckBox chb_Authentication;
        private System.Windows.Forms.CheckBox chb_ShowSentToAthena;
        private DevExpress.XtraEditors.PanelControl pan_Authentication;
        private DevExpress.XtraEditors.PanelControl panelControl1;
        private DevExpress.XtraEditors.GroupControl gc_Authentication;
        private ctlLogAdminView uc_LogAdmin;
        private DevExpress.XtraEditors.PanelControl panelControl2;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.TextBox txtBarCodeMask;

        /// <summary>
        /// Returns null when the host form is not a frmSettings. InitControl calls into the result
        /// directly, so any other host ends in its catch block with fInitialized left false.
        /// </summary>
        private frmSettings Profil()
        {
            if (ParentForm is frmSettings) return (frmSettings)ParentForm;
            return null;
        }
        public ucAdministration()
        {
            InitializeComponent();
        }

        public void InitControl(ConfigManager xmlConfig)
        {
            // Cleared before anything else, so an exception anywhere below leaves saving of
            // control values disabled.
            fInitialized = false;
            try
            {
                Settings = xmlConfig;
                fChangeExpressionAfterRestart = false;
                AdminSettings = Settings.GetAdminSettings();
                Profil().InitHotKeysSetupControl(Settings);
                release = Settings.Releases.GetReleaseByKey(Settings.Profiles.ActiveProfile.ReleaseKey);
                uc_LogAdmin.LogSeverityArray = Enum.GetValues(typeof(LogSeverity));
                uc_LogAdmin.LogSeveritySelect = Utils.GetLogSeverity();
                uc_LogAdmin.PouzitLogovani = Utils.GetPouzivatLogovani();
                uc_LogAdmin.PouzitLogovaniSoapu = Utils.GetPouzivatLogovaniSoap();
                // A stored count or size of 0 or below is shown as 1.
                uc_LogAdmin.PocetLogSouboru = Math.Max(1, Utils.GetPocetLogSouboru());
                uc_LogAdmin.MaxVelikostSouboruLogu = Math.Max(1, Utils.GetLogMaximalSize());
                uc_LogAdmin.AdresarCelaCesta = Utils.GetLogDirectory();
                uc_LogAdmin.JmenoSouboru = Utils.GetLogFileName();
                LogDirectory = Utils.GetLogDirectory();
                // An empty flag is defaulted to "0" on the release object itself, because
                // Convert.ToInt32 throws on an empty string. Any nonzero number, such as "2",
                // shows as checked.
                if (string.IsNullOrEmpty(release.ShowSentToAthena))
                {
                    release.ShowSentToAthena = "0";
                }
                //Zobrazovat dialogy o odeslání do aplikace
                this.chb_ShowSentToAthena.Checked = Convert.ToBoolean(Convert.ToInt32(release.ShowSentToAthena));
                sentToAthenaValue = release.ShowSentToAthena;

                if (string.IsNullOrEmpty(AdminSettings.Authentication))
                {
                    AdminSettings.Authentication = "0";
                }
                // Checked raises CheckedChanged only when the value actually changes, so the panel
                // state is set explicitly on the next line.
                this.chb_Authentication.Checked = Convert.ToBoolean(Convert.ToInt32(AdminSettings.Authentication));
                pan_Authentication.Enabled = this.chb_Authentication.Checked;
                this.tb_SoapURL.Text = AdminSettings.SoapUrl;
                this.txtBarCodeMask.Text = AdminSettings.BarCodeMask;
                if (string.IsNullOrEmpty(AdminSettings.AuthenticationNT))
                {
                    AdminSettings.AuthenticationNT = "0";
                }
                this.cb_NTAutentizace.Checked = Convert.ToBoolean(Convert.ToInt32(AdminSettings.AuthenticationNT));

                // Non-administrators see the logging options and the authentication group
                // disabled.
                uc_LogAdmin.JeAktivniPouzitLogovani = Utils.IsUserAdministrator();
                uc_LogAdmin.JeActivniLogovaniSoap = Utils.IsUserAdministrator();
                uc_LogAdmin.JeAktivniLogSeverity = Utils.IsUserAdministrator();
                uc_LogAdmin.JeAktivniPocetSouboru = Utils.IsUserAdministrator();
                uc_LogAdmin.JeAktivniMaximalniVelikost = Utils.IsUserAdministrator();
                gc_Authentication.Enabled = Utils.IsUserAdministrator();
                fInitialized = true;
            }
            catch (Exception exc)
            {
                Utils.LogWrite(exc.Message, _cMyClass + "InitControl");
            }
        }

        public void SaveAdministratorSettings()
        {
            try
            {
                // When this is false, no control values are copied, but AdminSettings is still
                // written below, including any "0" defaults applied by InitControl.
                if (Utils.IsUserAdministrator() && fInitialized)
                {

                    // Flags are compared in their stored "0"/"1" form. Example: stored "0" with
                    // the box checked gives "1", which differs and raises the restart flag.
                    if (AdminSettings.Authentication != Convert.ToString(Convert.ToInt32(this.chb_Authentication.Checked)))
                    {
                        fChangeExpressionAfterRestart = true;
                    }
                    if (AdminSettings.AuthenticationNT != Convert.ToString(Convert.ToInt32(this.cb_NTAutentizace.Checked)))
                    {
                        fChangeExpressionAfterRestart = true;
                    }
                    if (AdminSettings.SoapUrl != this.tb_SoapURL.Text)
                    {
                        fChangeExpressionAfterRestart = true;
                    }
                    if (AdminSettings.BarCodeMask != this.txtBarCodeMask.Text)
                    {
                        fChangeExpressionAfterRestart = true;
                    }

                    // These assignments must come after all the comparisons above, which need the
                    // old values.
                    AdminSettings.Authentication = Convert.ToString(Convert.ToInt32(this.chb_Authentication.Checked));
                    AdminSettings.SoapUrl = this.tb_SoapURL.Text;
                    AdminSettings.BarCodeMask = this.txtBarCodeMask.Text;
                    AdminSettings.AuthenticationNT = Convert.ToString(Convert.ToInt32(this.cb_NTAutentizace.Checked));
                    // Logging options are saved through Utils, separately from AdminSettings, and
                    // never raise the restart flag.
                    Utils.SetPouzivatLogovani(uc_LogAdmin.PouzitLogovani);
                    Utils.SetPouzivatLogovaniSoap(uc_LogAdmin.PouzitLogovaniSoapu);
                    Utils.SetLogSeverity(uc_LogAdmin.LogSeveritySelect);
                    Utils.SetPocetLogSouboru(uc_LogAdmin.PocetLogSouboru);
                    Utils.SetLogMaximalSize(uc_LogAdmin.MaxVelikostSouboruLogu);
                }
                // Exceptions here are only logged, not rethrown, so the caller gets no sign of
                // failure. The success message is written only if no exception occurred.
                Settings.EditAdminSettingsInConfig(AdminSettings);
                Utils.LogWrite("Nastavení administrace úspěšně uloženo", _cMyClass + "SaveAdministratorSettings", LogSeverity.Info);
            }
            catch (Exception exc)
            {
                Utils.LogWrite(exc.Message, _cMyClass + "SaveAdministratorSettings");
            }
        }

        /// <summary>
        /// The SOAP URL and NT authentication fields are editable only while authentication is on.
        /// </summary>
        private void chb_Authentication_CheckedChanged(object sender, EventArgs e)
        {
            this.pan_Authentication.Enabled = chb_Authentication.Checked;
        }

        /// <summary>
        /// InitControl sets the loaded value; this keeps it in step with the checkbox.
        /// </summary>
        private void chb_ShowSentToAthena_CheckedChanged(object sender, EventArgs e)
        {
            // Uses the same "0"/"1" string form as release.ShowSentToAthena. Nothing in this class
            // writes the value back to the release.
            if (chb_ShowSentToAthena.Checked == true)
            {
                sentToAthenaValue = "1";
            }
            else
            {
                sentToAthenaValue = "0";
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Docking follows the order in which controls are added. gc_Log, added last, takes the top
        /// at y 0, panelControl1 sits below it at 165, and gc_Authentication fills the rest from
        /// 191. The designer values set on uc_LogAdmin are overwritten by InitControl.
        /// </summary>
        private void InitializeComponent()
        {
            this.chb_ShowSentToAthena = new System.Windows.Forms.CheckBox();
            this.cb_NTAutentizace = new System.Windows.Forms.CheckBox();
            this.tb_SoapURL = new System.Windows.Forms.TextBox();
            this.lbl_SoapURL = new System.Windows.Forms.Label();
            this.pan_Authentication = new DevExpress.XtraEditors.PanelControl();
            this.chb_Authentication = new System.Windows.Forms.CheckBox();
            this.gc_Log = new DevExpress.XtraEditors.GroupControl();
            this.uc_LogAdmin = new ctlLogAdminView();
            this.gc_Authentication = new DevExpress.XtraEditors.GroupControl();
            this.panelControl2 = new DevExpress.XtraEditors.PanelControl();
            this.label1 = new System.Windows.Forms.Label();
            this.txtBarCodeMask = new System.Windows.Forms.TextBox();
            this.panelControl1 = new DevExpress.XtraEditors.PanelControl();
            ((System.ComponentModel.ISupportInitialize)(this.pan_Authentication)).BeginInit();
            this.pan_Authentication.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gc_Log)).BeginInit();
            this.gc_Log.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gc_Authentication)).BeginInit();
            this.gc_Authentication.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl2)).BeginInit();
            this.panelControl2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).BeginInit();
            this.panelControl1.SuspendLayout();
            this.SuspendLayout();
            // 
            // chb_ShowSentToAthena
            // 
            this.chb_ShowSentToAthena.AutoSize = true;
            this.chb_ShowSentToAthena.Location = new System.Drawing.Point(6, 5);
            this.chb_ShowSentToAthena.Name = "chb_ShowSentToAthena";
            this.chb_ShowSentToAthena.Size = new System.Drawing.Size(227, 17);
            this.chb_ShowSentToAthena.TabIndex = 0;
            this.chb_ShowSentToAthena.Text = "Zobrazovat dialogy o odeslání do aplikace";
            this.chb_ShowSentToAthena.UseVisualStyleBackColor = true;
            this.chb_ShowSentToAthena.CheckedChanged += new System.EventHandler(this.chb_ShowSentToAthena_CheckedChanged);
            // 
            // cb_NTAutentizace
            // 
            this.cb_NTAutentizace.AutoSize = true;
            this.cb_NTAutentizace.BackColor = System.Drawing.SystemColors.ButtonFace;
            this.cb_NTAutentizace.Location = new System.Drawing.Point(45, 26);
            this.cb_NTAutentizace.Name = "cb_NTAutentizace";
            this.cb_NTAutentizace.Size = new System.Drawing.Size(137, 17);
            this.cb_NTAutentizace.TabIndex = 2;
            this.cb_NTAutentizace.Text = "SOAP s NT autentizací";
            this.cb_NTAutentizace.UseVisualStyleBackColor = false;
            // 
            // tb_SoapURL
            // 
            this.tb_SoapURL.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.tb_SoapURL.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.tb_SoapURL.Location = new System.Drawing.Point(45, 4);
            this.tb_SoapURL.Name = "tb_SoapURL";
            this.tb_SoapURL.Size = new System.Drawing.Size(302, 20);
            this.tb_SoapURL.TabIndex = 1;
            // 
            // lbl_SoapURL
            // 
            this.lbl_SoapURL.AutoSize = true;
            this.lbl_SoapURL.Location = new System.Drawing.Point(3, 6);
            this.lbl_SoapURL.Name = "lbl_SoapURL";
            this.lbl_SoapURL.Size = new System.Drawing.Size(39, 13);
            this.lbl_SoapURL.TabIndex = 0;
            this.lbl_SoapURL.Text = "SOAP:";
            // 
            // pan_Authentication
            // 
            this.pan_Authentication.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.pan_Authentication.Controls.Add(this.lbl_SoapURL);
            this.pan_Authentication.Controls.Add(this.tb_SoapURL);
            this.pan_Authentication.Controls.Add(this.cb_NTAutentizace);
            this.pan_Authentication.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pan_Authentication.Location = new System.Drawing.Point(2, 22);
            this.pan_Authentication.Name = "pan_Authentication";
            this.pan_Authentication.Size = new System.Drawing.Size(353, 83);
            this.pan_Authentication.TabIndex = 5;
            // 
            // chb_Authentication
            // 
            this.chb_Authentication.AutoSize = true;
            this.chb_Authentication.Location = new System.Drawing.Point(6, 3);
            this.chb_Authentication.Name = "chb_Authentication";
            this.chb_Authentication.Size = new System.Drawing.Size(78, 17);
            this.chb_Authentication.TabIndex = 4;
            this.chb_Authentication.Text = "Ověřování";
            this.chb_Authentication.UseVisualStyleBackColor = true;
            this.chb_Authentication.CheckedChanged += new System.EventHandler(this.chb_Authentication_CheckedChanged);
            // 
            // gc_Log
            // 
            this.gc_Log.Controls.Add(this.uc_LogAdmin);
            this.gc_Log.Dock = System.Windows.Forms.DockStyle.Top;
            this.gc_Log.Location = new System.Drawing.Point(0, 0);
            this.gc_Log.Name = "gc_Log";
            this.gc_Log.Size = new System.Drawing.Size(357, 165);
            this.gc_Log.TabIndex = 6;
            this.gc_Log.Text = "Logování";
            // 
            // uc_LogAdmin
            // 
            this.uc_LogAdmin.AdresarCelaCesta = null;
            this.uc_LogAdmin.Dock = System.Windows.Forms.DockStyle.Fill;
            this.uc_LogAdmin.JeActivniLogovaniFrankStroje = false;
            this.uc_LogAdmin.JeActivniLogovaniSoap = true;
            this.uc_LogAdmin.JeAktivniLogSeverity = true;
            this.uc_LogAdmin.JeAktivniMaximalniVelikost = true;
            this.uc_LogAdmin.JeAktivniPocetSouboru = true;
            this.uc_LogAdmin.JeAktivniPouzitLogovani = true;
            this.uc_LogAdmin.JmenoSouboru = null;
            this.uc_LogAdmin.JmenoSouboruCelaCesta = null;
            this.uc_LogAdmin.Location = new System.Drawing.Point(2, 22);
            this.uc_LogAdmin.LogSeveritySelect = LogSeverity.Debug;
            this.uc_LogAdmin.MaxVelikostSouboruLogu = 1024;
            this.uc_LogAdmin.Name = "uc_LogAdmin";
            this.uc_LogAdmin.PocetLogSouboru = 3;
            this.uc_LogAdmin.PouzitLogovani = true;
            this.uc_LogAdmin.PouzitLogovaniFrankStroje = false;
            this.uc_LogAdmin.PouzitLogovaniSoapu = true;
            this.uc_LogAdmin.Size = new System.Drawing.Size(353, 141);
            this.uc_LogAdmin.TabIndex = 0;
            // 
            // gc_Authentication
            // 
            this.gc_Authentication.Controls.Add(this.panelControl2);
            this.gc_Authentication.Controls.Add(this.pan_Authentication);
            this.gc_Authentication.Controls.Add(this.chb_Authentication);
            this.gc_Authentication.Dock = System.Windows.Forms.DockStyle.Fill;
            this.gc_Authentication.Location = new System.Drawing.Point(0, 191);
            this.gc_Authentication.Name = "gc_Authentication";
            this.gc_Authentication.Size = new System.Drawing.Size(357, 107);
            this.gc_Authentication.TabIndex = 6;
            // 
            // panelControl2
            // 
            this.panelControl2.Controls.Add(this.label1);
            this.panelControl2.Controls.Add(this.txtBarCodeMask);
            this.panelControl2.Location = new System.Drawing.Point(0, 71);
            this.panelControl2.Name = "panelControl2";
            this.panelControl2.Size = new System.Drawing.Size(354, 36);
            this.panelControl2.TabIndex = 11;
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(5, 11);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(117, 13);
            this.label1.TabIndex = 3;
            this.label1.Text = "Maska čárového kódu:";
            // 
            // txtBarCodeMask
            // 
            this.txtBarCodeMask.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.txtBarCodeMask.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.txtBarCodeMask.Location = new System.Drawing.Point(128, 7);
            this.txtBarCodeMask.Name = "txtBarCodeMask";
            this.txtBarCodeMask.Size = new System.Drawing.Size(218, 20);
            this.txtBarCodeMask.TabIndex = 3;
            // 
            // panelControl1
            // 
            this.panelControl1.Controls.Add(this.chb_ShowSentToAthena);
            this.panelControl1.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelControl1.Location = new System.Drawing.Point(0, 165);
            this.panelControl1.Name = "panelControl1";
            this.panelControl1.Size = new System.Drawing.Size(357, 26);
            this.panelControl1.TabIndex = 10;
            // 
            // ucAdministration
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.gc_Authentication);
            this.Controls.Add(this.panelControl1);
            this.Controls.Add(this.gc_Log);
            this.Name = "ucAdministration";
            this.Size = new System.Drawing.Size(357, 298);
            ((System.ComponentModel.ISupportInitialize)(this.pan_Authentication)).EndInit();
            this.pan_Authentication.ResumeLayout(false);
            this.pan_Authentication.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gc_Log)).EndInit();
            this.gc_Log.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.gc_Authentication)).EndInit();
            this.gc_Authentication.ResumeLayout(false);
            this.gc_Authentication.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl2)).EndInit();
            this.panelControl2.ResumeLayout(false);
            this.panelControl2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).EndInit();
            this.panelControl1.ResumeLayout(false);
            this.panelControl1.PerformLayout();
            this.ResumeLayout(false);
        }

    }
}
