/*
 * A WinForms user control that edits the path, application name and maximum file size (in bytes)
 * of a TReleaseInteractiveAthenaReleaseSetup. It has two ways to load: InitControlSOAP takes the
 * path from the admin settings and locks every field, while InitControlUpload loads the values
 * from the setup and unlocks them only for Windows administrators. TestConnection fills in
 * defaults and writes them back to the setup, and SetDataToReleaseSetup copies the raw field text
 * into the setup. When the user edits a field, the change is reported to the enclosing
 * ucReleaseKey so it can mark the settings as changed.
 */
using System;
using static SyraLia.Skenovna2.CtlSkenovna2;

using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Web.Services.Protocols;
using System.Security.Principal;
using DevExpress.XtraEditors;

namespace SyraLia.Skenovna2.Settings
{
    /// <summary>
    /// Nastavení odeslání do aplikace Athena
    /// </summary>
    public class ucReleaseAthenaSetup : System.Windows.Forms.UserControl
    {
        /// <summary>Jednoznačné označení kodu v rámci projektu</summary>
        const string _cMyClass = "ucReleaseAthenaSetup.";

        /// <summary>Akce s tímto uživatelem</summary>
        private ProfileAkce Akce = ProfileAkce.Edit;
        /// <summary>Nastavení</summary>
        private ConfigManager Settings;
        /// <summary>Komunikace s aplikacemi</summary>
        private SyraLia.Skenovna2.SOAP.AthenaConnector SOAP;

        private System.ComponentModel.IContainer components;

        /// <summary>Popisek k zadání cesty na rozcestník</summary>
        private DevExpress.XtraEditors.LabelControl lblPathToApplication;
        /// <summary>Popisek k zadání názvu aplikace</summary>
        private DevExpress.XtraEditors.LabelControl lblApplication;
        /// <summary>Popisek maximální velikosti souboru</summary>
        private DevExpress.XtraEditors.LabelControl lblMaxSize;
        /// <summary>Textové pole pro nastavení cesty na rozcestník</summary>
        private DevExpress.XtraEditors.TextEdit txtPathToApplication;
        /// <summary>Textové pole pro nastavení názvu aplikace</summary>
        private DevExpress.XtraEditors.TextEdit txtApplication;
        /// <summary>Textové pole pro zadání maximální velikosti souboru</summary>
        private DevExpress.XtraEditors.TextEdit txtMaxSize;

        /// <summary>Obsah příznaku v textovém poli Napojení na aplikace</summary>
        public string Rozcestnik
        {
            // Setting this property changes the editor text and raises EditValueChanged, but the
            // handler ignores it because the editor is not active, so a value set from code does
            // not count as a user change.
            get { return this.txtPathToApplication.Text; }
            set { this.txtPathToApplication.Text = value; }
        }
        /// <summary>Obsah příznaku v textovém poli Aplikace</summary>
        public string Aplikace
        {
            get { return this.txtApplication.Text; }
            set { this.txtApplication.Text = value; }
        }
        /// <summary>Obsah příznaku v textovém poli Max. velikosti souboru</summary>
        public string Velikost
        {
            get { return this.txtMaxSize.Text; }
            set { this.txtMaxSize.Text = value; }
        }

        #region private

        /// <summary>
        /// Vrací formulář, kde je user control používaný
        /// </summary>
        /// <returns></returns>
        private ucReleaseKey ReleaseForm()
        {
            // Checks the parent and then the grandparent, so the control can sit directly in
            // ucReleaseKey or inside one container within it. If neither matches, it returns null,
            // and the handlers below then fail on the call and log the exception. If Parent itself
            // is null, the grandparent check throws.
            if (this.Parent is ucReleaseKey)
                return (ucReleaseKey)this.Parent;
            else if (this.Parent.Parent is ucReleaseKey)
                return (ucReleaseKey)this.Parent.Parent;
            else
                return null;
        }
        #endregion

        #region public

        /// <summary>
        /// default konstruktor
        /// </summary>
        public ucReleaseAthenaSetup()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Inicializace controlu podle dodaného setup SOAP
        /// </summary>
        /// <param name="setup">Nastavení</param>
        public void InitControlSOAP(IStageSetup setup, ConfigManager xmlConfig)
        {
            try
            {
                // StartWork is paired with the EndWork call after the catch block, so EndWork also
                // runs when the try block throws and the exception is logged.
                Utils.StartWork();
                this.Settings = xmlConfig;

                // If setup is some other stage type, this cast throws; the exception is only
                // logged, and the fields keep whatever text they had before.
                TReleaseInteractiveAthenaReleaseSetup releaseSetup = (TReleaseInteractiveAthenaReleaseSetup)setup;

                IAdminSettings settings = this.Settings.GetAdminSettings();
                // In SOAP mode the address comes from the admin settings, not from
                // releaseSetup.Rozcestnik.
                this.txtPathToApplication.Text = settings.SoapUrl;
                // Application name and size come from the setup unchanged; null values simply
                // leave the editors empty here, with no defaults as in InitControlUpload.
                this.txtApplication.Text = releaseSetup.Aplikace;
                this.txtMaxSize.Text = releaseSetup.Velikost;

                // In SOAP mode every field is locked, and the tooltips tell the user why the
                // values cannot be typed in.
                this.txtPathToApplication.Properties.ReadOnly = true;
                this.txtPathToApplication.ToolTip = "Cesta napojení na aplikace pro odeslání se nastavuje automatický." +
                    Environment.NewLine + "Je stejná jako cesta pro přihlášení a ověřování v Administrace.";

                this.txtApplication.Properties.ReadOnly = true;
                this.txtApplication.ToolTip = "Název aplikace se nastavuje automatický";

                this.txtMaxSize.Properties.ReadOnly = true;
                this.txtMaxSize.ToolTip = "Maximální velikost souboru se nastavuje automatický po napojení na aplikace";
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, _cMyClass + "InitControlSOAP");
            }
            Utils.EndWork();
        }
        /// <summary>
        /// Doplní výchozí hodnoty napojení na aplikace do nastavení klíče
        /// </summary>
        /// <param name="setup">Nastavení klíče</param>
        /// <returns>Stav napojení na aplikace</returns>
        public bool TestConnection(IStageSetup setup)
        {
            try
            {
                Utils.StartWork();
                // Unlike InitControlSOAP, a wrong setup type here reaches the catch block, so the
                // user sees an error box and the method returns false.
                TReleaseInteractiveAthenaReleaseSetup releaseSetup = (TReleaseInteractiveAthenaReleaseSetup)setup;
                releaseSetup.Rozcestnik = this.txtPathToApplication.Text;
                // Treats both null and "" as missing. For example, Aplikace "" becomes "Athena",
                // while "X" stays "X"; the result is written back to the setup on the next line.
                this.txtApplication.Text = (releaseSetup.Aplikace == null || releaseSetup.Aplikace == "" ? "Athena" : releaseSetup.Aplikace);
                releaseSetup.Aplikace = this.txtApplication.Text;
                
                // The size always comes from the application info, replacing any value the setup
                // or the user had, and is then stored in the setup through the text box.
                this.Velikost = CtlSkenovna2.AppInfo.ULO_MaxVelikostSouboru;
                this.txtMaxSize.Text = this.Velikost;
                releaseSetup.Velikost = this.txtMaxSize.Text;
                return true;
            }
            catch (Exception ex)
            {
                // On any failure, the error is logged and also shown to the user, and false tells
                // the caller the connection data was not filled in. EndWork still runs in the
                // finally block.
                Utils.LogWrite(ex.Message, _cMyClass + "TestConnection");
                MessageBox.Show(Utils.ReturnErrorMessage(ex.Message, null), "Chyba napojení na aplikace", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return false;
            }
            finally
            {
                Utils.EndWork();
            }
        }

        /// <summary>
        /// Inicializace controlu podle dodaného setup SOAP
        /// </summary>
        /// <param name="setup">Nastavení</param>
        public void InitControlUpload(IStageSetup setup)
        {
            try
            {
                Utils.StartWork();
                TReleaseInteractiveAthenaReleaseSetup releaseSetup = (TReleaseInteractiveAthenaReleaseSetup)setup;
                // The ?? defaults apply only to null; an empty string stays empty. The size
                // default, 10485760, is 10 × 1024 × 1024 bytes, matching the "(v bytech)" label.
                this.txtPathToApplication.Text = releaseSetup.Rozcestnik ?? "http://";
                this.txtApplication.Text = releaseSetup.Aplikace ?? "Athena";
                this.txtMaxSize.Text = releaseSetup.Velikost ?? "10485760";

                // Only members of the built-in Windows Administrators role may edit the values in
                // upload mode. Everyone else sees them read-only.
                if (IsUserAdministrator())
                {
                    this.txtPathToApplication.Properties.ReadOnly = false;
                    this.txtApplication.Properties.ReadOnly = false;
                    this.txtMaxSize.Properties.ReadOnly = false;
                }
                else
                {
                    this.txtPathToApplication.Properties.ReadOnly = true;
                    this.txtApplication.Properties.ReadOnly = true;
                    this.txtMaxSize.Properties.ReadOnly = true;
                }

                // Clears tooltips that a previous InitControlSOAP call may have set on the same
                // control instance.
                this.txtPathToApplication.ToolTip = string.Empty;
                this.txtApplication.ToolTip = string.Empty;
                this.txtMaxSize.ToolTip = string.Empty;

            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, _cMyClass + "InitControlUpload");
            }
            Utils.EndWork();
        }
        
        /// <summary>
        /// Nastavení dat ze setup do vybraného controlu
        /// </summary>
        /// <param name="setup">Nastavení klíče</param>
        public void SetDataToReleaseSetup(IStageSetup setup)
        {
            try
            {
                // Copies the text exactly as shown, with no defaults and no StartWork/EndWork. A
                // cast failure is only logged, so the caller gets no sign that nothing was saved.
                TReleaseInteractiveAthenaReleaseSetup releaseSetup = (TReleaseInteractiveAthenaReleaseSetup)setup;
                releaseSetup.Rozcestnik = this.txtPathToApplication.Text;
                releaseSetup.Aplikace = this.txtApplication.Text;
                releaseSetup.Velikost = this.txtMaxSize.Text;
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, _cMyClass + "SetDataToReleaseSetup");
            }
        }
        /// <summary>
        /// Returns true only when the current process identity is in the Administrator role. Any
        /// exception while asking Windows counts as not being an administrator.
        /// </summary>
        private bool IsUserAdministrator()
        {
            //bool value to hold our return value
            bool isAdmin;
            try
            {
                //get the currently logged in user
                WindowsIdentity user = WindowsIdentity.GetCurrent();
                WindowsPrincipal principal = new WindowsPrincipal(user);
                isAdmin = principal.IsInRole(WindowsBuiltInRole.Administrator);
            }
            catch (UnauthorizedAccessException)
            {
                isAdmin = false;
            }
            catch (Exception)
            {
                isAdmin = false;
            }
            return isAdmin;
        }
        #endregion

        private void txtPathToApplication_EditValueChanged(object sender, EventArgs e)
        {
            try
            {
                // IsEditorActive is true only while the user is editing this field, so text
                // assigned by the Init methods or TestConnection does not mark the settings as
                // changed.
                if (((TextEdit)sender).IsEditorActive == true)
                {
                    ReleaseForm().CheckOfSettingsChanges(true);
                }
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, _cMyClass + "txtPathToApplication_EditValueChanged");
            }
        }

        private void txtApplication_EditValueChanged(object sender, EventArgs e)
        {
            try
            {
                if (((TextEdit)sender).IsEditorActive == true)
                {
                    // Same rule as the path field: only edits typed by the user report a change to
                    // the enclosing ucReleaseKey.
                    ReleaseForm().CheckOfSettingsChanges(true);
                }
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, _cMyClass + "txtApplication_EditValueChanged");
            }
        }

        private void txtMaxSize_EditValueChanged(object sender, EventArgs e)
        {
            try
            {
                if (((TextEdit)sender).IsEditorActive == true)
                {
                    // The designer makes this field read-only by default, so this usually fires
                    // only after InitControlUpload unlocks it for an administrator.
                    ReleaseForm().CheckOfSettingsChanges(true);
                }
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, _cMyClass + "txtMaxSize_EditValueChanged");
            }
        }

        #region Component Designer generated code
        /// <summary>
        /// Uvolnění použitých zdrojů.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Disposes designer components only on an explicit Dispose call, not during
            // finalization; the base class then releases the child controls.
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Vyžadovaná metoda pro podporu Designeru - nemodifikujte
        /// obsah této metody v editoru kódu.
        /// </summary>
        private void InitializeComponent()
        {
            this.lblPathToApplication = new DevExpress.XtraEditors.LabelControl();
            this.lblApplication = new DevExpress.XtraEditors.LabelControl();
            this.lblMaxSize = new DevExpress.XtraEditors.LabelControl();
            this.txtPathToApplication = new DevExpress.XtraEditors.TextEdit();
            this.txtApplication = new DevExpress.XtraEditors.TextEdit();
            this.txtMaxSize = new DevExpress.XtraEditors.TextEdit();
            ((System.ComponentModel.ISupportInitialize)(this.txtPathToApplication.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtApplication.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtMaxSize.Properties)).BeginInit();
            this.SuspendLayout();
            // 
            // lblPathToApplication
            // 
            this.lblPathToApplication.Location = new System.Drawing.Point(16, 4);
            this.lblPathToApplication.Name = "lblPathToApplication";
            this.lblPathToApplication.Size = new System.Drawing.Size(102, 13);
            this.lblPathToApplication.TabIndex = 0;
            this.lblPathToApplication.Text = "Napojení na aplikace:";
            // 
            // lblApplication
            // 
            this.lblApplication.Location = new System.Drawing.Point(16, 29);
            this.lblApplication.Name = "lblApplication";
            this.lblApplication.Size = new System.Drawing.Size(43, 13);
            this.lblApplication.TabIndex = 1;
            this.lblApplication.Text = "Aplikace:";
            // 
            // lblMaxSize
            // 
            this.lblMaxSize.Location = new System.Drawing.Point(16, 54);
            this.lblMaxSize.Name = "lblMaxSize";
            this.lblMaxSize.Size = new System.Drawing.Size(162, 13);
            this.lblMaxSize.TabIndex = 2;
            this.lblMaxSize.Text = "Max. velikost souboru (v bytech):";
            // 
            // txtPathToApplication
            // 
            this.txtPathToApplication.Location = new System.Drawing.Point(124, 1);
            this.txtPathToApplication.Name = "txtPathToApplication";
            this.txtPathToApplication.Size = new System.Drawing.Size(216, 20);
            this.txtPathToApplication.TabIndex = 3;
            this.txtPathToApplication.EditValueChanged += new System.EventHandler(this.txtPathToApplication_EditValueChanged);
            // 
            // txtApplication
            // 
            this.txtApplication.Location = new System.Drawing.Point(124, 26);
            this.txtApplication.Name = "txtApplication";
            this.txtApplication.Size = new System.Drawing.Size(216, 20);
            this.txtApplication.TabIndex = 4;
            this.txtApplication.EditValueChanged += new System.EventHandler(this.txtApplication_EditValueChanged);
            // 
            // txtMaxSize
            // 
            this.txtMaxSize.Location = new System.Drawing.Point(184, 51);
            this.txtMaxSize.Name = "txtMaxSize";
            this.txtMaxSize.Properties.ReadOnly = true;
            this.txtMaxSize.Size = new System.Drawing.Size(156, 20);
            this.txtMaxSize.TabIndex = 5;
            this.txtMaxSize.EditValueChanged += new System.EventHandler(this.txtMaxSize_EditValueChanged);
            // 
            // ucReleaseAthenaSetup
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.txtMaxSize);
            this.Controls.Add(this.txtApplication);
            this.Controls.Add(this.txtPathToApplication);
            this.Controls.Add(this.lblMaxSize);
            this.Controls.Add(this.lblApplication);
            this.Controls.Add(this.lblPathToApplication);
            this.Name = "ucReleaseAthenaSetup";
            this.Size = new System.Drawing.Size(354, 75);
            ((System.ComponentModel.ISupportInitialize)(this.txtPathToApplication.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtApplication.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtMaxSize.Properties)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion

    }
}
