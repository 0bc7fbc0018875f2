/*
 * Lets the user view, create, edit and delete output ("release") definitions stored in a
 * ConfigManager. InitControl must run first: it stores the configuration, loads the three combo
 * boxes and shows the active profile's release. The fields Akce (New or Edit mode), Release (the
 * release on screen) and LastRelease (the last loaded or committed one) are shared by every
 * handler. Each button handler sets Akce, then calls ControlsForEditOrNewRelease to switch which
 * controls are editable and SetReleaseSetings to push Release into the controls and the
 * AthenaSetup sub-control. btnOK copies the controls back into Release and writes it to the
 * configuration. CheckOfSettingsChanges turns the OK and Cancel buttons on or off and tells the
 * host frmSettings which state applies.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.XtraEditors;

using System.Collections.Generic;

namespace SyraLia.Skenovna2.Settings
{
    public partial class ucReleaseKey : UserControl
    {
        private const string _cMyClass = "ucRelease.";

        /// <summary>
        /// The release last loaded or committed. Cancel restores it, and the change handlers
        /// compare the combo values against it.
        /// </summary>
        public IRelease LastRelease;
        /// <summary>
        /// The release shown in the controls. In New mode it is a freshly built instance that is
        /// not yet in the configuration.
        /// </summary>
        public IRelease Release;
        private ConfigManager Settings;
        /// <summary>
        /// Set to true after a user edit that differs from LastRelease. While it is true the change
        /// handlers skip their comparison, so it goes back to false only through
        /// CheckOfSettingsChanges(false) or btnOK.
        /// </summary>
        public bool isSettingsChanged = false;
        
        /// <summary>
        /// Starts in Edit. btnNew switches it to New; OK, Cancel and Delete switch it back to Edit.
        /// </summary>
        private CtlSkenovna2.ProfileAkce Akce = CtlSkenovna2.ProfileAkce.Edit;

        public ucReleaseKey()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Returns the host form when it is a frmSettings, otherwise null.
        /// </summary>
        private frmSettings Profil()
        {
            if (this.ParentForm is frmSettings)
                return this.ParentForm as frmSettings;
            else
                return null;
        }

        /// <summary>
        /// Must be called before any other member that reads Settings, including
        /// CreateReleaseClassesDataSource. Exceptions are only logged, so a failure part way
        /// through leaves the control partly filled.
        /// </summary>
        public void InitControl(ConfigManager xmlConfig)
        {
            try
            {
                this.Settings = xmlConfig;
                // Looks up the release whose key is stored in the active profile. Both fields then
                // point to the same instance, so edits made in Edit mode change the object that
                // LastRelease refers to.
                LastRelease = this.Settings.Releases.GetReleaseByKey(this.Settings.Profiles.ActiveProfile.ReleaseKey);
                Release = LastRelease;

                // The combos must be filled before SetReleaseSetings, because it selects values
                // inside them.
                LoadReleaseCombos();
                ControlsForEditOrNewRelease();
                SetReleaseSetings(Release);

            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "ucRelease.InitControl");
            }
        }

        /// <summary>
        /// Naplní použité combobox
        /// </summary>
        private void LoadReleaseCombos()
        {
            try
            {
                //--- nastaveni comboboxu pro tridu release-----------------------
                cmbReleaseClass.ValueMember = "Value";
                // The members are set before DataSource, so each item shows its DisplayName, and
                // SelectedValue returns the class-name string that CreateReleaseFromClass passes
                // to the configuration.
                cmbReleaseClass.DisplayMember = "DisplayName";
                // Building this list constructs one release instance per discovered class. It runs
                // again after every delete and after every OK in New mode.
                cmbReleaseClass.DataSource = CreateReleaseClassesDataSource();

                //--- nastaveni comboboxu pro vstupní formát---------------------
                cmbDocumentType.Items.Clear();
                // The stored DocumentType is one of these exact strings. SetReleaseSetings selects
                // by equality with it, and btnOK saves the selected string back.
                cmbDocumentType.Items.Add("PDF (Portable Document Format)");
                cmbDocumentType.Items.Add("TIFF (Tagged Image File Format)");

                //--- nastaveni comboboxu pro kompresi---------------------------
                cmbKomprese.Items.Clear();
                // These five strings replace the placeholder items set in the designer. Index 1
                // ("JPEG") is the default that btnNew picks.
                cmbKomprese.Items.Add("Bez komprese");
                cmbKomprese.Items.Add("JPEG");
                cmbKomprese.Items.Add("LZW");
                cmbKomprese.Items.Add("ZIP / RLE");
                cmbKomprese.Items.Add("CCITT G4 / G4 FAX");
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "ucRelease.LoadReleaseCombos");
            }
        }

        /// <summary>
        /// Nastavi hodnoty ovladacich prvku podle Release
        /// </summary>
        /// <param name="Release"></param>
        private void SetReleaseSetings(IRelease Release)
        {
            try
            {
                // The Release parameter hides the field of the same name. In New mode only the
                // type-specific setup is configured, because btnNew clears the text fields itself
                // afterwards.
                switch (Akce)
                {
                    //----vytvoření nového výstupu---------------------------------------------
                    case CtlSkenovna2.ProfileAkce.New:
                        {
                            //--- setup pro ruzna release-----------------------------
                            switch (Release.GetType().Name)
                            {
                                // The case is chosen by the runtime type name. A type not listed
                                // here leaves AthenaSetup visible or hidden as it was before.
                                case "TReleaseInteractiveSaveToDisk":
                                    AthenaSetup.Visible = false;
                                    break;
                                case "TReleaseInteractiveApplicationSOAP":
                                    // The SOAP variant also receives the configuration, while the
                                    // Upload variant below receives only its setup object.
                                    AthenaSetup.InitControlSOAP(Release.Setup, this.Settings);
                                    AthenaSetup.Visible = true;
                                    break;
                                case "TReleaseInteractiveApplicationUpload":
                                    AthenaSetup.InitControlUpload(Release.Setup);
                                    AthenaSetup.Visible = true;
                                    break;
                            }
                        } break;
                    //----editace vyběru a oddělovače--------------------------------------------
                    case CtlSkenovna2.ProfileAkce.Edit:
                        {
                            //--- zakladni nastaveni releae -------------------------
                            txtReleaseName.Text = Release.DisplayName;
                            txtReleaseKey.Text = Release.Key;
                            // Selects the class by type name, then copies the combo's display text
                            // into the text box. In Edit mode the combo's panel is hidden and the
                            // text box is shown in its place.
                            cmbReleaseClass.SelectedValue = Release.GetType().Name;
                            txtReleaseClass.Text = cmbReleaseClass.Text;
                            cmbDocumentType.SelectedItem = Release.DocumentType;
                            cmbKomprese.SelectedItem = Release.Compresse;
                            // The flag is stored as a numeric string: "1" becomes 1 and then true.
                            // A non-numeric value throws, and the catch logs it, so the
                            // AthenaSetup step below is skipped.
                            chb_DeleteAfterSave.Checked = Convert.ToBoolean(Convert.ToInt32(Release.DeleteAfterSave));

                            //--- setup pro ruzna release-----------------------------
                            switch (Release.GetType().Name)
                            {
                                case "TReleaseInteractiveSaveToDisk":
                                    AthenaSetup.Visible = false;
                                    break;
                                case "TReleaseInteractiveApplicationSOAP":
                                    AthenaSetup.InitControlSOAP(Release.Setup, this.Settings);
                                    AthenaSetup.Visible = true;
                                    break;
                                case "TReleaseInteractiveApplicationUpload":
                                    AthenaSetup.InitControlUpload(Release.Setup);
                                    AthenaSetup.Visible = true;
                                    break;
                            }
                        } break;
                }//akce
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "ucRelease.SetReleaseSetings");
            }
        }

        /// <summary>
        /// ve dvou krocích najdeme ve složce DLL soubory, které mají ve své metadatě v NET atribut ClassInfoAttribute
        /// </summary>
        public List<DictionaryComboItem> CreateReleaseClassesDataSource()
        {
            // For each class name returned by ReadReleases, builds a setup and a release through
            // Settings, so Settings must already be assigned. It then looks the type up as
            // "SyraLia.Skenovna2." plus the type name in the assembly that defines IRelease.
            List<DictionaryComboItem> ReleaseClasses = new List<DictionaryComboItem>();

            //---vytvoří se seznam vsech Réleases, které jsou ve složce---------------
            ReleaseUtils releaseUtils = new ReleaseUtils();
            IList<string> classes = releaseUtils.ReadReleases();

            //---projdu každý jednotlivý Release---------------------------------------
            foreach (string classesName in classes)
            {
                //---vytorim instanci a sestavim setup-------------------------------
                IReleaseSetup setup = Settings.ConstructReleaseSetup(classesName);
                IRelease tmpRelease = Settings.ConstructRelease(classesName, setup);

                //--- nacist veskere metadata v .NET tride 
                //    vyberu znackovnaci tridu ve jmenem prostoru kod (typeof(IRelease).Assembly)
                Type tmp_typeClass = typeof(IRelease).Assembly.GetType("SyraLia.Skenovna2." + tmpRelease.GetType().Name);
                // If the type is not found there, tmp_typeClass is null and this call throws.
                // Nothing here catches it, so the exception reaches LoadReleaseCombos, which logs
                // it and skips filling the remaining combos.
                object[] attributes = tmp_typeClass.GetCustomAttributes(true);

                //---projdi vsechna metadata-------------------------------------------
                for (int i = 0; i < attributes.Length; i++)
                {
                    //---shodi pokud je metadato odpovidajici nazvu tridy pro znackovani oddelovace
                    if (attributes[i].GetType().Name.Equals("ClassInfoAttribute"))
                    {
                        // The combo shows the attribute's IClassName, while the value kept for the
                        // item is the class name from ReadReleases.
                        string releaseClassName = ((ClassInfoAttribute)attributes[i]).IClassName;
                        ReleaseClasses.Add(new DictionaryComboItem(releaseClassName, classesName));
                    }
                }
            }

            return ReleaseClasses;
        }

        /// <summary>
        /// Naplní hodnotama combobox výstupu z by lodpovídajícíh dat
        /// </summary>
        /// <param name="Settings"></param>
        public List<DictionaryComboItem> CreateReleasesDataSource(ConfigManager Settings)
        {
            // Builds one item per configured release, pairing its display name with the release
            // object itself. The parameter hides the Settings field.
            List<DictionaryComboItem> DCI = new List<DictionaryComboItem>();

            foreach (KeyValuePair<string, IRelease> pair in Settings.Releases)
            {
                DCI.Add(new DictionaryComboItem(pair.Value.DisplayName, pair.Value));
            }

            return DCI;
        }

        /// <summary>
        /// Called directly with a release object rather than wired as an event. It makes that
        /// release both the current and the last-committed one, then refreshes the controls in the
        /// current Akce mode.
        /// </summary>
        public void cmbRelease_SelectedIndexChanged(IRelease ProfileRelease)
        {
            try
            {
                LastRelease = ProfileRelease;
                Release = ProfileRelease;

                Utils.LogWrite("Vybran typ výstupu: " + ProfileRelease.DisplayName, "ucRelease.cmbRelease_SelectedIndexChanged", Logging.LogSeverity.Debug);

                SetReleaseSetings(Release);
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "ucRelease.cmbRelease_SelectedIndexChanged");
            }
        }

        /// <summary>
        /// Změna ze třídu vstupního výstupu.
        /// Dle vybrané třídy je vytvořen nový Release a jeho setup
        /// </summary>
        private void cmbReleaseClass_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                // Reacts only while the user has the combo focused. Programmatic changes, such as
                // rebinding DataSource or setting SelectedValue in SetReleaseSetings, would
                // otherwise replace Release.
                if (((ComboBox)sender).Focused)
                {
                    // Release is replaced by a new instance, so any unsaved values on the previous
                    // one are dropped.
                    CreateReleaseFromClass((string)cmbReleaseClass.SelectedValue);
                    SetReleaseSetings(Release);
                }
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "ucRelease.cmbReleaseClass_SelectedIndexChanged");
            }
        }

        /// <summary>
        /// Vytvoření nového výstupuu dle objektu Release a Setup
        /// </summary>
        /// <param name="className"></param>
        private void CreateReleaseFromClass(string className)
        {
            // If construction throws, the exception is logged and Release keeps its previous
            // instance.
            try
            {
                IReleaseSetup setup = Settings.ConstructReleaseSetup(className);
                Release = Settings.ConstructRelease(className, setup);
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "ucRelease.CreateReleaseFromScannerClass");
            }
        }

        /// <summary>
        /// Prechod na nový výstup.
        /// </summary>
        private void btnNew_Click(object sender, EventArgs e)
        {
            try
            {
                // Akce is set first, because both ControlsForEditOrNewRelease and
                // SetReleaseSetings branch on it. The new release is built from whichever class is
                // currently selected in the combo.
                Akce = CtlSkenovna2.ProfileAkce.New;

                CreateReleaseFromClass((string)cmbReleaseClass.SelectedValue);
                ControlsForEditOrNewRelease();
                SetReleaseSetings(Release);

                //textová pole předvyplněním prázdnou hodnotou
                txtReleaseName.Text = "";
                txtReleaseKey.Text = "";

                //combo box pro komrpresi a formát předvyplněna na default
                cmbDocumentType.SelectedItem = cmbDocumentType.Items[0];
                // The defaults are the first format (PDF) and the second compression (JPEG), and
                // the delete-after-save box is cleared. OK and Cancel are already enabled by
                // ControlsForEditOrNewRelease in New mode.
                cmbKomprese.SelectedItem = cmbKomprese.Items[1];

                //Vymazat sken po uložení
                chb_DeleteAfterSave.Checked = Convert.ToBoolean(0);

                //kurzor do textového pole, kam se zadává nová hodnota
                txtReleaseName.Focus();
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "ucRelease.btnNew_Click");
            }
        }

        /// <summary>
        /// Odstranění vybraného výstupu - kontrola jestli není vybrán jediný výstup.
        /// Musí tam být alespoň jeden
        /// </summary>
        private void btnDelete_Click(object sender, EventArgs e)
        {
            // EndWork runs in the finally block, so it also runs after the early return when the
            // user answers No.
            Utils.StartWork();
            try
            {
                // Deletion is allowed only while more than one release exists, so at least one
                // always remains.
                if (Settings.Releases.Count > 1)
                {
                    if (MessageBox.Show("Opravdu si přejete odstranit '" + Release.DisplayName + "' ?", "Informace", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.No)
                        return;

                    Akce = CtlSkenovna2.ProfileAkce.Edit;

                    // The key is captured before deleting, because Release is reassigned below and
                    // the profiles must be repointed from this old key.
                    string oldKey = Release.Key;
                    Settings.DeleteReleaseFromConfig(Release);
                    LoadReleaseCombos();

                    // The first release in the dictionary's enumeration order becomes both current
                    // and last-committed.
                    foreach (IRelease r in Settings.Releases.Values)
                    {
                        Release = r;
                        break;
                    }
                    LastRelease = Release;

                    ChangeReleaseKeyInProfileAfterRemoveRelease(oldKey, Release.Key);

                    SetReleaseSetings(Release);
                    
                    // Clears any pending-change state, and the mode is forced back to Edit because
                    // a delete during New mode abandons the new release.
                    CheckOfSettingsChanges(false);
                    ControlsForEditOrNewRelease();
                }
                else
                {
                    MessageBox.Show("Aplikace musí mít alespoň jeden oddělovač!", "Informace", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "ucRelease.btnDelete_Click");
            }
            finally
            {
                Utils.EndWork();
            }
        }

        //--- pokud se smaze release, je treba do profilu nastavit take novy release
        private void ChangeReleaseKeyInProfileAfterRemoveRelease(string oldKey, string newKey)
        {
            // Every profile that used the deleted key gets the new key and is written back through
            // EditProfileInConfig. An exception stops the loop, so later profiles keep the old
            // key.
            try
            {
                foreach (ProfileConfig p in Settings.Profiles.Values)
                {
                    if (p.ReleaseKey == oldKey)
                    {
                        p.ReleaseKey = newKey;
                        Settings.EditProfileInConfig(p);
                    }
                }
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "ucRelease.ChangeReleaseKeyInProfileAfterRemoveRelease");
            }
        }

        /// <summary>
        /// Přidání a editace vstupního výstupu v závislosti na akci - Editace, nebo Nový
        /// </summary>
        private void btnOK_Click(object sender, EventArgs e)
        {
            // In New mode the checks must pass: a non-empty name and key from CorrectField, and
            // then a unique key. Otherwise the method returns, stays in New mode, and the finally
            // block still calls EndWork.
            Utils.StartWork();
            try
            {
                switch (Akce)
                {
                    //-------- Nový výstup ---------------------------
                    case CtlSkenovna2.ProfileAkce.New:
                        {
                            if (CorrectField())
                            {
                                //---zkontroluj zda zadáný oddělovač existuje---------------
								if (!UniqueReleaseKey(txtReleaseKey.Text))
                                    return;

                                //---vytvoř stringy z textových polí--
                                string releaseKey = txtReleaseKey.Text;

                                // Name and key are written only for a new release. In Edit mode
                                // their text boxes are read-only and the values stay unchanged.
                                Release.DisplayName = txtReleaseName.Text;
                                Release.Key = releaseKey;
                                Release.DocumentType = (String)cmbDocumentType.SelectedItem;
                                Release.Compresse = (String)cmbKomprese.SelectedItem;
                                Release.DeleteAfterSave = Convert.ToString(Convert.ToInt32(chb_DeleteAfterSave.Checked)); 

                                // The comparison is by exact runtime type, so a subclass of these
                                // types matches none of the branches. A save-to-disk release keeps
                                // no setup object.
                                if (Release.GetType().Equals(typeof(TReleaseInteractiveSaveToDisk)))
                                    Release.Setup = null;
                                if (Release.GetType().Equals(typeof(TReleaseInteractiveApplicationUpload)))
                                    AthenaSetup.SetDataToReleaseSetup(Release.Setup);
                                if (Release.GetType().Equals(typeof(TReleaseInteractiveApplicationSOAP)))
                                {
                                    AthenaSetup.SetDataToReleaseSetup(Release.Setup);
                                    AthenaSetup.TestConnection(Release.Setup);
                                }

                                //---zapiš do konfigurace-------------------------------------
                                Settings.AddReleaseToConfig(Release);

                                // After the add, the mode returns to Edit and the combos are
                                // rebuilt. The release is then re-read by key so the control works
                                // with the instance held in the configuration.
                                Akce = CtlSkenovna2.ProfileAkce.Edit;
                                LoadReleaseCombos();

                                //---načti Release v configu-------------------------------------
                                this.Release = this.Settings.Releases.GetReleaseByKey(releaseKey);
                                SetReleaseSetings(Release);
                            }
                            else
                                return; //--- nejsou spravne vyplněny atributy
                        }
                        break;

                    //-------- Editace výstupu ---------------------------
                    case CtlSkenovna2.ProfileAkce.Edit:
                        {
                            // Only the format, compression, delete flag and setup are updated, and
                            // they are written onto the release object the control already holds.
                            this.Release.DocumentType = (String)cmbDocumentType.SelectedItem;
                            this.Release.Compresse = (String)cmbKomprese.SelectedItem;
                            this.Release.DeleteAfterSave = Convert.ToString(Convert.ToInt32(chb_DeleteAfterSave.Checked));
                            
                            //--- set settings 
                            if (Release.GetType().Equals(typeof(TReleaseInteractiveSaveToDisk)))
                                Release.Setup = null;
                            if (Release.GetType().Equals(typeof(TReleaseInteractiveApplicationUpload)))
                                AthenaSetup.SetDataToReleaseSetup(Release.Setup);
                            if (Release.GetType().Equals(typeof(TReleaseInteractiveApplicationSOAP)))
                            {
                                AthenaSetup.SetDataToReleaseSetup(Release.Setup);
                                AthenaSetup.TestConnection(Release.Setup);
                            }
                        }
                        break;
                }//akce

                // Updating LastRelease makes later Cancel and change checks use the values just
                // committed.
                LastRelease = Release;
                isSettingsChanged = false;

                // Re-applies Edit mode to the controls, then disables OK and Cancel and notifies
                // the host form.
                ControlsForEditOrNewRelease();
                CheckOfSettingsChanges(false);
                btnNew.Focus();
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "ucRelease.btnNew_Click");
            }
            finally
            {
                Utils.EndWork();
            }
        }

        /// <summary>
        /// Zrusi zadání nového výstupu a nastaví editaci v nastaveni zobrazového výstupu.
        /// </summary>
        private void btnCancel_Click(object sender, EventArgs e)
        {
            try
            {
                // Drops a new release that was not yet saved, or any unsaved combo edits, by
                // reloading LastRelease into the controls.
                Akce = CtlSkenovna2.ProfileAkce.Edit;

                Release = LastRelease;
                SetReleaseSetings(Release);
                ControlsForEditOrNewRelease();
                CheckOfSettingsChanges(false);
                btnNew.Focus();
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "ucRelease.btnCancel_Click");
            }
        }

        private void cmbDocumentType_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Reacts only to user changes and only when no change is already pending. Once
            // flagged, picking the original value again does not clear the flag, so OK and Cancel
            // stay enabled.
            if (((ComboBox)sender).Focused)
            {
                if (!isSettingsChanged)
                {
                    if (LastRelease.DocumentType != (String)cmbDocumentType.SelectedItem)
                    {
                        CheckOfSettingsChanges(true);
                    }
                }
            }
        }

        private void cmbKompresse_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (((ComboBox)sender).Focused)
            {
                if (!isSettingsChanged)
                {
                    // Same rule as the format handler, comparing the selected compression string
                    // with LastRelease.
                    if (LastRelease.Compresse != (String)cmbKomprese.SelectedItem)
                    {
                        CheckOfSettingsChanges(true);
                    }
                }
            }
        }

        private void chb_DeleteAfterSave_CheckedChanged(object sender, EventArgs e)
        {
            if (((CheckBox)sender).Focused)
            {
                if (!isSettingsChanged)
                {
                    // Compares the stored string with "0" or "1" built from the checkbox, for
                    // example checked gives "1".
                    if (LastRelease.DeleteAfterSave != Convert.ToString(Convert.ToInt32(chb_DeleteAfterSave.Checked)))
                    {
                        CheckOfSettingsChanges(true);
                    }
                }
            }
        }

        /// <summary>
        /// Povolí nebo zakáže ovládací prvky v závislosti zda se bude editovat výstup, nebo se bude zadávat nový výstup
        /// </summary>
        private void ControlsForEditOrNewRelease()
        {
            try
            {
                // The Edit branch does not touch OK and Cancel; those follow
                // CheckOfSettingsChanges. The New branch enables them directly.
                switch (Akce)
                {
                    case CtlSkenovna2.ProfileAkce.Edit:
                        {
                            //---Vypne editaci jména výstupu---
                            txtReleaseName.Properties.ReadOnly = true;
                            
                            //---Vypne editaci třídy výstupu---
                            txtReleaseClass.Properties.ReadOnly = true;
                            
                            
                            //---Vypne editaci klíče výstupu---
                            txtReleaseKey.Properties.ReadOnly = true;
                            
                            //---Vypne comboboxu pro zadání nového výstupu a zobrazí textbox pro vypsání vybraného výstupu---
                            panComboReleaseClass.Visible = false;
                            // The text box and the combo panel sit at almost the same place, so
                            // exactly one of them is shown: the text box in Edit mode, the combo
                            // in New mode.
                            txtReleaseClass.Visible = true;
                            //---Vypne editaci textboxu---
                            txtReleaseClass.Properties.ReadOnly = true;

                            //--- povoli talčítka Odstranit a Nový---
                            btnDelete.Enabled = true;
                            btnNew.Enabled = true;
                        } break;
                    case CtlSkenovna2.ProfileAkce.New:
                        {
                            //---Povoli editaci jména výstupu---
                            txtReleaseName.Properties.ReadOnly = false;
                            
                            //---Povoli editaci třídy výstupu---
                            txtReleaseClass.Properties.ReadOnly = false;
                            //---Povoli editaci klíče výstupu---
                            txtReleaseKey.Properties.ReadOnly = false;

                            //---Povoli comboboxu pro zadání nového výstupu a zakáže textbox pro vypsání vybraného výstupu---
                            panComboReleaseClass.Visible = true;
                            // In New mode the class is chosen from the combo, so the read-only
                            // text box is hidden.
                            txtReleaseClass.Visible = false;
                            //---Vypne editaci textboxu---
                            txtReleaseClass.Properties.ReadOnly = true;

                            //---Povoli tlačítka Použít a Storno---
                            btnOK.Enabled = true;
                            btnCancel.Enabled = true;

                            //--- vypne talčítka Odstranit a Nový---
                            btnDelete.Enabled = false;
                            btnNew.Enabled = false;
                        } break;
                }//akce
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "ucRelease.ControlsForEditOrNewRelease");
            }
        }

        /// <summary>
        /// Pokud došlo ke změni nastavení povol uložení a stornování
        /// </summary>
        /// <param name="isChanged"></param>
        public void CheckOfSettingsChanges(bool isChanged)
        {
            // Expects the control to be hosted on a frmSettings, which Profil() returns. True
            // enables OK and Cancel and reports New to the form; false disables them and reports
            // Edit.
            isSettingsChanged = isChanged;

            if (isSettingsChanged)
            {
                btnOK.Enabled = true;
                btnCancel.Enabled = true;
                Profil().SettingsFormAction(CtlSkenovna2.ProfileAkce.New);
            }
            else
            {
                btnOK.Enabled = false;
                btnCancel.Enabled = false;
                Profil().SettingsFormAction(CtlSkenovna2.ProfileAkce.Edit);
            }
        }

        /// <summary>
        /// Zkontroluje vyplnění všech důležitných vstupních textových polí
        /// </summary>
        private bool CorrectField()
        {
            // Whitespace-only counts as empty. The name is checked before the key, and the first
            // failing field gets the focus.
            if (txtReleaseName.Text.Trim() == "")
            {
                MessageBox.Show("Zadejte prosím název výstupu!", "Informace", MessageBoxButtons.OK, MessageBoxIcon.Information);
                txtReleaseName.Focus();
                return false;
            }
            if (txtReleaseKey.Text.Trim() == "")
            {
                MessageBox.Show("Zadejte prosím klíč výstupu!", "Informace", MessageBoxButtons.OK, MessageBoxIcon.Information);
                txtReleaseKey.Focus();
                return false;
            }
            return true;
        }

        /// <summary>
        /// Uses an exact, case-sensitive comparison against every configured key. If enumeration
        /// throws, the error is logged and the key is treated as unique.
        /// </summary>
        private bool UniqueReleaseKey(string key)
        {
            try
            {
                foreach (IRelease r in Settings.Releases.Values)
                {
                    if (r.Key == key)
                    {
                        MessageBox.Show("Výstup s klíčem '" + r.Key + "' již existuje! Zadejte prosím jiný klíč!", "Informace", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        txtReleaseKey.Focus();
                        return false;
                    }
                }
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "ucRelease.UniqueSeparatorKey");
            }
            return true;
        }
    }
}
