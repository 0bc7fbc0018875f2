/*
 * A modal login dialog that checks a user name and password against the SOAP server named in the
 * admin settings. It does this by building a connector and calling AppInfo. On success it keeps
 * the connector and the returned user info for the caller, and it stores the remember flag with
 * the name and password in the config. On failure it disposes the connector, logs and shows the
 * error, and leaves the dialog open for another try. Callers should read AthenaConnector, AppInfo
 * and Uzivatel only after ShowDialog returns OK.
 */
using System;
using System.Windows.Forms;

using SyraLia.Skenovna2.SOAP;

namespace SyraLia.Skenovna2
{
    /// <summary>
    /// Přihlášení uživatele jménem a heslem k serveru (SOAP adresa z nastavení administrátora).
    /// Po úspěšném AppInfo předá připojení, údaje o uživateli a při "Zapamatovat" uloží jméno a heslo.
    /// </summary>
    public class frmAuthentication : System.Windows.Forms.Form
    {
        private const string _cMyClass = "frmAuthentication.";
        private ConfigManager XmlConfig;
        private AthenaConnector fAthenaConnector;
        private AppInfo_Output fAppInfo;
        private CtlSkenovna2.UserAuthentication fPrihlaseni;

        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.Label lblUserName;
        private System.Windows.Forms.Label lblPassword;
        private System.Windows.Forms.TextBox txtUserName;
        private System.Windows.Forms.TextBox txtPassword;
        private System.Windows.Forms.CheckBox chkRemember;
        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.Button btnStorno;

        public frmAuthentication(ConfigManager xmlConfig)
        {
            InitializeComponent();
            XmlConfig = xmlConfig;
            IAdminSettings settings = XmlConfig.GetAdminSettings();
            // The stored flag counts only as the exact string "1". Any other value leaves the box
            // unchecked and both fields empty.
            chkRemember.Checked = settings.UserRemember == "1";
            if (chkRemember.Checked)
            {
                txtUserName.Text = settings.UserName;
                txtPassword.Text = settings.UserPassword;
            }
        }

        public string NazevFormulare
        {
            get { return this.Text; }
            set { this.Text = value; }
        }

        public CtlSkenovna2.UserAuthentication Prihlaseni
        {
            get { return fPrihlaseni; }
            set { fPrihlaseni = value; }
        }

        public AthenaConnector AthenaConnector
        {
            get { return fAthenaConnector; }
        }

        public AppInfo_Output AppInfo
        {
            get { return fAppInfo; }
        }

        public string UserName
        {
            get { return txtUserName.Text; }
        }

        public string UserPassword
        {
            get { return txtPassword.Text; }
        }

        /// <summary>
        /// Zobrazované jméno přihlášeného uživatele
        /// </summary>
        public string Uzivatel
        {
            // Stays null until an AppInfo call has succeeded. Callers can test it for null to tell
            // whether a login happened.
            get { return fAppInfo == null ? null : fAppInfo.DisplayName_User; }
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            // Declared outside the try so the catch can dispose a connector that was created
            // before the failure.
            AthenaConnector connector = null;
            try
            {
                Utils.StartWork();
                IAdminSettings settings = XmlConfig.GetAdminSettings();
                connector = new AthenaConnector();
                connector.Url = settings.SoapUrl;
                connector.SimpleSoapHeaderValue = new SimpleSoapHeader();
                connector.SimpleSoapHeaderValue.UserName = txtUserName.Text;
                connector.SimpleSoapHeaderValue.Password = txtPassword.Text;
                int idPozice;
                // A missing or non-numeric position ID does not stop the login. It just leaves
                // ID_Pozice unset in the header.
                if (int.TryParse(settings.UserPoziceID, out idPozice))
                    connector.SimpleSoapHeaderValue.ID_Pozice = idPozice;
                connector.Credentials = System.Net.CredentialCache.DefaultCredentials;
                // Each attempt gets a fresh cookie container, so cookies returned with AppInfo can
                // be sent on later calls made through this same connector.
                connector.CookieContainer = new System.Net.CookieContainer();

                // An exception from AppInfo jumps straight to the catch. In that case the
                // connector is not kept, the settings are not saved and the dialog does not close.
                fAppInfo = connector.AppInfo(new AppInfo_Input());
                fAthenaConnector = connector;
                Utils.LogWrite(string.Format("Přihlášený uživatel: {0} [{1}]", fAppInfo.ID_User, fAppInfo.DisplayName_User), _cMyClass + "btnOK_Click", Logging.LogSeverity.Info);

                // Settings are written only after a successful login. Unchecking the box clears
                // the stored name and password to empty strings instead of keeping old ones.
                settings.UserRemember = chkRemember.Checked ? "1" : "0";
                settings.UserName = chkRemember.Checked ? txtUserName.Text : "";
                settings.UserPassword = chkRemember.Checked ? txtPassword.Text : "";
                XmlConfig.EditAdminSettingsInConfig(settings);

                // Setting DialogResult closes the modal dialog with OK. The catch leaves it unset,
                // so the user can retry.
                this.DialogResult = DialogResult.OK;
            }
            catch (Exception ex)
            {
                if (connector != null)
                    connector.Dispose();
                Utils.LogWrite(ex.Message, _cMyClass + "btnOK_Click");
                MessageBox.Show(Utils.ReturnErrorMessage(ex.Message, null), "Chyba přihlášení", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            finally
            {
                // EndWork is in finally so it pairs with StartWork on every path, including a
                // failed login.
                Utils.EndWork();
            }
        }

        private void btnStorno_Click(object sender, EventArgs e)
        {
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
            this.lblUserName = new System.Windows.Forms.Label();
            this.lblPassword = new System.Windows.Forms.Label();
            this.txtUserName = new System.Windows.Forms.TextBox();
            this.txtPassword = new System.Windows.Forms.TextBox();
            this.chkRemember = new System.Windows.Forms.CheckBox();
            this.btnOK = new System.Windows.Forms.Button();
            this.btnStorno = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // lblUserName
            // 
            this.lblUserName.Location = new System.Drawing.Point(12, 15);
            this.lblUserName.Name = "lblUserName";
            this.lblUserName.Size = new System.Drawing.Size(90, 20);
            this.lblUserName.Text = "Uživatel:";
            // 
            // lblPassword
            // 
            this.lblPassword.Location = new System.Drawing.Point(12, 43);
            this.lblPassword.Name = "lblPassword";
            this.lblPassword.Size = new System.Drawing.Size(90, 20);
            this.lblPassword.Text = "Heslo:";
            // 
            // txtUserName
            // 
            this.txtUserName.Location = new System.Drawing.Point(105, 12);
            this.txtUserName.Name = "txtUserName";
            this.txtUserName.Size = new System.Drawing.Size(170, 20);
            this.txtUserName.TabIndex = 0;
            // 
            // txtPassword
            // 
            this.txtPassword.Location = new System.Drawing.Point(105, 40);
            this.txtPassword.Name = "txtPassword";
            this.txtPassword.Size = new System.Drawing.Size(170, 20);
            this.txtPassword.TabIndex = 1;
            this.txtPassword.UseSystemPasswordChar = true;
            // 
            // chkRemember
            // 
            this.chkRemember.Location = new System.Drawing.Point(105, 66);
            this.chkRemember.Name = "chkRemember";
            this.chkRemember.Size = new System.Drawing.Size(170, 20);
            this.chkRemember.TabIndex = 2;
            this.chkRemember.Text = "Zapamatovat";
            // 
            // btnOK
            // 
            this.btnOK.Location = new System.Drawing.Point(119, 94);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(75, 23);
            this.btnOK.TabIndex = 3;
            this.btnOK.Text = "OK";
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // btnStorno
            // 
            this.btnStorno.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnStorno.Location = new System.Drawing.Point(200, 94);
            this.btnStorno.Name = "btnStorno";
            this.btnStorno.Size = new System.Drawing.Size(75, 23);
            this.btnStorno.TabIndex = 4;
            this.btnStorno.Text = "Storno";
            this.btnStorno.Click += new System.EventHandler(this.btnStorno_Click);
            // 
            // frmAuthentication
            // 
            this.AcceptButton = this.btnOK;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnStorno;
            this.ClientSize = new System.Drawing.Size(287, 129);
            this.Controls.Add(this.lblUserName);
            this.Controls.Add(this.lblPassword);
            this.Controls.Add(this.txtUserName);
            this.Controls.Add(this.txtPassword);
            this.Controls.Add(this.chkRemember);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.btnStorno);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmAuthentication";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Přihlášení";
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
