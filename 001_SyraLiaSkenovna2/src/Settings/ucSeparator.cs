/*
 * Provides a settings panel that shows, creates and deletes the barcode separators stored in a
 * ConfigManager, and edits their search options. InitControl must run first: it stores the
 * configuration, fills the class combo and shows the separator referenced by the active profile.
 * The Akce field selects Edit or New mode, and ControlsForEditOrNewSeparator arranges the fields
 * and buttons to match it. Check box handlers set isSettingsChanged through
 * CheckOfSettingsChanges, which turns the OK and Cancel buttons on or off and reports the state to
 * the hosting frmSettings. btnOK_Click writes the check box states back into the separator as
 * pipe-separated strings, and btnCancel_Click reloads the active profile's separator.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using static SyraLia.Skenovna2.CtlSkenovna2;

namespace SyraLia.Skenovna2.Settings
{
    /// <summary>
    /// User control hosted on frmSettings; CheckOfSettingsChanges calls a method on the parent
    /// form, so the control needs to sit inside that form before any change is flagged.
    /// </summary>
    public class ucSeparator : System.Windows.Forms.UserControl
    {
        /// <summary>
        /// Prefix for the log source; each catch block appends the method name, giving
        /// "ucSeparator." plus that name.
        /// </summary>
        const string _cMyClass = "ucSeparator.";

        /// <summary>
        /// Separator currently shown in the fields. In New mode it is a freshly constructed
        /// instance that is not yet in Settings.Separates until OK adds it.
        /// </summary>
        public ISeparate Separator;

        /// <summary>
        /// Configuration set by InitControl; every later method reads separators and profiles
        /// through it, so it must be set before any handler runs.
        /// </summary>
        ConfigManager Settings;

        /// <summary>
        /// True once the user has made an unsaved change; the check box handlers test it so only
        /// the first change calls CheckOfSettingsChanges(true).
        /// </summary>
        public bool isSettingsChanged;

        private System.ComponentModel.IContainer components;
        private DevExpress.XtraEditors.LabelControl lblSeparatorName;
        private DevExpress.XtraEditors.LabelControl lblSeparatorKey;
        private DevExpress.XtraEditors.LabelControl lblSeparatorClass;
        private DevExpress.XtraEditors.TextEdit txtSeparatorName;
        private DevExpress.XtraEditors.TextEdit txtSeparatorKey;
        private DevExpress.XtraEditors.TextEdit txtSeparatorClass;
        private System.Windows.Forms.ComboBox cmbSeparatorClass;
        private DevExpress.XtraEditors.SimpleButton btnCancel;
        private DevExpress.XtraEditors.SimpleButton btnOK;
        private DevExpress.XtraEditors.SimpleButton btnDelete;
        private DevExpress.XtraEditors.SimpleButton btnNew;
        private DevExpress.XtraEditors.GroupControl gc_BarCode;
        private DevExpress.XtraEditors.PanelControl panelControl1;
        private System.Windows.Forms.GroupBox gb_Orientation;
        private System.Windows.Forms.CheckBox chb_OrientLeftBottomToTop;
        private System.Windows.Forms.CheckBox chb_OrientLeftTopToBottom;
        private System.Windows.Forms.CheckBox chb_OrientVertical;
        private System.Windows.Forms.CheckBox chb_OrientHorizontal;
        private System.Windows.Forms.GroupBox gb_Area;
        private System.Windows.Forms.CheckBox chb_AreaRightBottom;
        private System.Windows.Forms.CheckBox chb_AreaRightTop;
        private System.Windows.Forms.CheckBox chb_AreaLeftBottom;
        private System.Windows.Forms.CheckBox chb_AreaLeftTop;
        private System.Windows.Forms.CheckBox chb_SearchMirroded;
        private System.Windows.Forms.CheckBox chb_SearchNegative;

        /// <summary>
        /// Edit or New mode; it starts in Edit, and btnOK_Click, btnCancel_Click and
        /// btnDelete_Click all return it to Edit.
        /// </summary>
        ProfileAkce Akce = ProfileAkce.Edit;

        public ucSeparator()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Returns the parent form cast to frmSettings, or null when the control is hosted
        /// elsewhere.
        /// </summary>
        frmSettings Profil()
        {
            if (this.ParentForm is frmSettings)
                return (frmSettings)this.ParentForm;

            return null;
        }
        /// <summary>
        /// Inicializace ovládacího prvku
        /// </summary>
        /// <param name="xmlConfig">nastavení</param>
        public void InitControl(ConfigManager xmlConfig)
        {
            // Any exception is logged and swallowed, so a failure leaves the panel partly filled
            // rather than stopping the settings form.
            try
            {
                // Settings must be stored before LoadSeparatorCombos, because building the class
                // list calls Settings.ConstructSeparate.
                this.Settings = xmlConfig;

                // ze zadaného profilu ponechám pouze oddělovač a přiřadím do nastavení
                Separator = this.Settings.Separates.GetSeparateByKey(this.Settings.Profiles.ActiveProfile.SeparateKey);
                //vytvořím datasource pro combo s oddělovači

                LoadSeparatorCombos();
                //připravení ovládacích prvků pro možné akce
                ControlsForEditOrNewSeparator();
                //nastavení parametrů
                SetSeparatorSetings(Separator);
            }
            catch (Exception ex)
            {
                // Only the message and the method name are logged; the stack trace is not kept.
                Utils.LogWrite(ex.Message, _cMyClass + System.Reflection.MethodInfo.GetCurrentMethod().Name);
            }
        }
        /// <summary>
        /// Metoda naplní comba s oddělovači
        /// </summary>
        private void LoadSeparatorCombos()
        {
            try
            {
                // Value and DisplayName are the member names of DictionaryComboItem; they are set
                // before DataSource so the bound list uses them from the start.
                cmbSeparatorClass.ValueMember = "Value";
                cmbSeparatorClass.DisplayMember = "DisplayName";

                // Assigning the data source raises SelectedIndexChanged;
                // cmbSeparatorClass_SelectedIndexChanged ignores it because the combo is not
                // focused during loading.
                cmbSeparatorClass.DataSource = CreateSeparateClassesDataSource();
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, _cMyClass + System.Reflection.MethodInfo.GetCurrentMethod().Name);
            }
        }
        /// <summary>
        /// Metoda nastaví parametry oddělovače
        /// </summary>
        /// <param name="Separator"></param>
        public void SetSeparatorSetings(ISeparate Separator)
        {
            // An exception at any step, for example a null Separator or a non-numeric flag, is
            // logged and leaves the controls after that step showing their earlier values.
            try
            {
                txtSeparatorName.Text = Separator.DisplayName;
                txtSeparatorKey.Text = Separator.Key;

                // The combo values are the names from SeparateUtils.ReadSeparates, so the
                // separator's short type name selects an entry only when it matches one of those
                // names exactly.
                cmbSeparatorClass.SelectedValue = Separator.GetType().Name;

                // The read-only text box copies the combo's display text, which is the
                // ClassInfoAttribute name rather than the type name.
                txtSeparatorClass.Text = cmbSeparatorClass.Text;

                // For TSeparatePerPage the barcode group is disabled and its check boxes are left
                // as they were; every other type gets them refilled below.
                if (Separator.GetType().Equals(typeof(TSeparatePerPage)))
                {
                    gc_BarCode.Enabled = false;
                }
                else
                {
                    gc_BarCode.Enabled = true;

                    // Area is stored as names joined by "|" with a trailing separator. For
                    // example, "TopLeftQuarter|BottomRightQuarter|" splits into three pieces; the
                    // empty last piece matches no case and is ignored.
                    string[] searchAreaList = Separator.Area.Split('|');

                    chb_AreaLeftTop.Checked = false;
                    chb_AreaRightTop.Checked = false;
                    chb_AreaLeftBottom.Checked = false;
                    chb_AreaRightBottom.Checked = false;

                    // All four boxes are cleared first, so a name absent from the string leaves
                    // its box unchecked. Unknown or misspelled names are skipped silently.
                    foreach (string searchArea in searchAreaList)
                    {
                        switch (searchArea.Trim())
                        {
                            case "TopLeftQuarter":
                                chb_AreaLeftTop.Checked = true;
                                break;
                            case "TopRightQuarter":
                                chb_AreaRightTop.Checked = true;
                                break;
                            case "BottomLeftQuarter":
                                chb_AreaLeftBottom.Checked = true;
                                break;
                            case "BottomRightQuarter":
                                chb_AreaRightBottom.Checked = true;
                                break;
                        }
                    }
                    // Orientation uses the same "|" format as Area, with the four search direction
                    // names mapped to the four orientation boxes.
                    string[] searchOrientationList = Separator.Orientation.Split('|');

                    chb_OrientHorizontal.Checked = false;
                    chb_OrientVertical.Checked = false;
                    chb_OrientLeftTopToBottom.Checked = false;
                    chb_OrientLeftBottomToTop.Checked = false;

                    foreach (string searchOrientation in searchOrientationList)
                    {
                        switch (searchOrientation.Trim())
                        {
                            case "SearchHorizontal":
                                chb_OrientHorizontal.Checked = true;
                                break;
                            case "SearchVertical":
                                chb_OrientVertical.Checked = true;
                                break;
                            case "SearchLeftTopToBottomDiagonal":
                                chb_OrientLeftTopToBottom.Checked = true;
                                break;
                            case "SearchLeftBottomToTopDiagonal":
                                chb_OrientLeftBottomToTop.Checked = true;
                                break;
                        }
                    }

                    // The flags are stored as numeric strings: "1" gives true, "0" gives false,
                    // and any non-zero number gives true. A non-numeric value throws, and the
                    // catch below logs it.
                    chb_SearchMirroded.Checked = Convert.ToBoolean(Convert.ToInt32(Separator.SearchMirroded));
                    chb_SearchNegative.Checked = Convert.ToBoolean(Convert.ToInt32(Separator.SearchNegative));
                }
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, _cMyClass + System.Reflection.MethodInfo.GetCurrentMethod().Name);
            }
        }
        /// <summary>
        /// Metoda vytvoří datasource z hodnotami uloženými ve struktuře {datasource, obsah](Separator/typ)
        /// </summary>
        /// <returns></returns>
        public List<DictionaryComboItem> CreateSeparatesDataSource(ConfigManager xmlManager)
        {
            // One item per configured separator, with its display name as the text and the
            // ISeparate object itself as the value, in the enumeration order of
            // Settings.Separates.
            List<DictionaryComboItem> items = new List<DictionaryComboItem>();
            foreach (KeyValuePair<string, ISeparate> separate in xmlManager.Separates)
            {
                items.Add(new DictionaryComboItem(separate.Value.DisplayName, separate.Value));
            }
            return items;
        }

        /// <summary>
        /// Metoda vytvoří datasource z hodnotami uloženými ve struktuře {jménotřídy, typoddělovače}
        /// </summary>
        /// <returns></returns>
        public List<DictionaryComboItem> CreateSeparateClassesDataSource()
        {
            // Builds the class combo list. Each name from ReadSeparates is turned into an instance
            // so its type can be inspected, and only types carrying a ClassInfoAttribute are
            // listed.
            List<DictionaryComboItem> items = new List<DictionaryComboItem>();
            SeparateUtils separateUtils = new SeparateUtils();
            // Settings must already be assigned, because each name goes through
            // Settings.ConstructSeparate.
            foreach (string separateType in separateUtils.ReadSeparates())
            {
                ISeparate sep = Settings.ConstructSeparate(separateType);
                // The type is looked up in ISeparate's assembly under "SyraLia.Skenovna2." plus
                // its short name. If it is not found there, GetType returns null, the next call
                // throws, and LoadSeparatorCombos logs it.
                object[] attrList = typeof(ISeparate).Assembly.GetType("SyraLia.Skenovna2." + sep.GetType().Name).GetCustomAttributes(true);
                for (int i = 0; i < attrList.Length; i++)
                {
                    // The attribute is matched by its type name and then cast to the global
                    // ClassInfoAttribute. A type without that attribute adds no item, so the combo
                    // can have fewer entries than ReadSeparates returned.
                    if (attrList[i].GetType().Name.Equals("ClassInfoAttribute"))
                    {
                        string _separateName = ((global::ClassInfoAttribute)attrList[i]).IClassName;
                        items.Add(new DictionaryComboItem(_separateName, separateType));
                    }
                }
            }

            return items;
        }
        /// <summary>
        /// Událost nastane po výběru nového oddělovače.
        /// </summary>
        /// <param name="ProfileSeparator"></param>
        public void cmbSeparator_SelectedIndexChanged(ISeparate ProfileSeparator)
        {
            try
            {
                // Replaces the edited separator with the one passed in and refreshes every field
                // from it, without changing Akce or the changed flag.
                Separator = ProfileSeparator;

                Utils.LogWrite("Vybran typ oddělovače: " + ProfileSeparator.DisplayName, _cMyClass + System.Reflection.MethodInfo.GetCurrentMethod().Name, Logging.LogSeverity.Info);

                //upravim vlastnosti dle vybraneho separatoru
                SetSeparatorSetings(ProfileSeparator);
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, _cMyClass + System.Reflection.MethodInfo.GetCurrentMethod().Name);
            }
        }
        /// <summary>
        /// Událost nastane po výběru nového separátoru.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void cmbSeparatorName_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                ComboBox cmbSeparatorName = (ComboBox)sender;
                if (cmbSeparatorName.Focused)
                {

                }
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, _cMyClass + System.Reflection.MethodInfo.GetCurrentMethod().Name);
            }
        }
        /// <summary>
        /// Událost nastane po výběru nového oddělovače.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void cmbSeparatorClass_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                ComboBox cmbSeparatorClass = (ComboBox)sender;
                // Reacts only while the combo has focus, so changes made from code, such as
                // assigning the data source or setting SelectedValue, do not replace Separator.
                if (cmbSeparatorClass.Focused)
                {
                    // Builds a new empty instance of the chosen class; values already entered stay
                    // only in the controls until OK copies them across.
                    Separator = Settings.ConstructSeparate((string)this.cmbSeparatorClass.SelectedValue);

                    // Same rule as in SetSeparatorSetings: the barcode group is disabled for
                    // TSeparatePerPage.
                    gc_BarCode.Enabled = Separator.GetType().Equals(typeof(TSeparatePerPage)) ? false : true;
                }
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, _cMyClass + System.Reflection.MethodInfo.GetCurrentMethod().Name);
            }
        }
        /// <summary>
        /// Událost nastane po stisku tlačítka Nový
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        public void btnNew_Click(object sender, EventArgs e)
        {
            try
            {
                // Akce must be New before ControlsForEditOrNewSeparator, which then clears the
                // name and key and shows the class combo in place of the read-only class text.
                Akce = CtlSkenovna2.ProfileAkce.New;
                ControlsForEditOrNewSeparator();
                // Marks the panel as changed, which enables OK and Cancel and tells the settings
                // form a new item is pending.
                CheckOfSettingsChanges(true);

                // The new separator takes the class currently selected in the combo. The check
                // boxes are not reset, so they keep the values of the separator shown before and
                // OK saves those unless the user changes them.
                Separator = Settings.ConstructSeparate((string)this.cmbSeparatorClass.SelectedValue);

                txtSeparatorName.Focus();
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, _cMyClass + System.Reflection.MethodInfo.GetCurrentMethod().Name);
            }
        }
        /// <summary>
        /// Událost nastane po stisku tlačítka Odstranit
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnDelete_Click(object sender, EventArgs e)
        {
            // StartWork and EndWork bracket the whole handler; the finally block runs even on the
            // early return when the user answers No.
            Utils.StartWork();
            try
            {
                // musí zůstat alespoň jeden funkční oddělovač
                if (this.Settings.Separates.Count > 1)
                {
                    // Deletion is confirmed with Yes/No; No returns without changing anything.
                    if (MessageBox.Show("Opravdu si přejete odstranit '" + Separator.DisplayName + "' ?", "Informace", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk) == DialogResult.No)
                        return;

                    Akce = CtlSkenovna2.ProfileAkce.Edit;

                    // The key is kept before deletion because it is needed afterwards to find the
                    // profiles that pointed to the removed separator.
                    string oldKey = Separator.Key;

                    //smazu oddělovač
                    this.Settings.DeleteSeparatorFromConfig(Separator);
                    //naplním datasource comba combo oddělovačů
                    LoadSeparatorCombos();

                    // Takes the first separator the Values enumeration yields as the replacement;
                    // the Count > 1 check above ensures at least one remains.
                    foreach (ISeparate separate in this.Settings.Separates.Values)
                    {
                        Separator = separate;
                        break;
                    }

                    // změním vazbu k oddělovači u profilů
                    ChangeSeparateKeyInProfileAfterRemoveSeparator(oldKey, Separator.Key);

                    // Shows the replacement separator, then switches to Edit layout and clears the
                    // changed flag, so the panel ends in a plain viewing state.
                    SetSeparatorSetings(Separator);

                    //povolím editaci, zakážu mazání
                    ControlsForEditOrNewSeparator();
                    CheckOfSettingsChanges(false);
                }
                else
                {
                    MessageBox.Show("Aplikace musí mít alespoň jeden oddělovač!", "Informace", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, _cMyClass + System.Reflection.MethodInfo.GetCurrentMethod().Name);
            }
            finally
            {
                Utils.EndWork();
            }
        }
        /// <summary>
        /// Dojde ke změně klíče separátoru v profilech
        /// </summary>
        private void ChangeSeparateKeyInProfileAfterRemoveSeparator(string oldKey, string newKey)
        {
            try
            {
                // Every profile whose SeparateKey equals the removed key is moved to the new key
                // and written back with EditProfileInConfig. The comparison is exact and
                // case-sensitive.
                foreach (ProfileConfig profil in this.Settings.Profiles.Values)
                {
                    if (profil.SeparateKey == oldKey)
                    {
                        profil.SeparateKey = newKey;
                        // Saved per profile, so a failure part way leaves earlier profiles updated
                        // and later ones still holding the old key.
                        this.Settings.EditProfileInConfig(profil);
                    }
                }
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, _cMyClass + "ChangeSeparatorKeyInProfileAfterRemoveScanner");
            }
        }
        /// <summary>
        /// Událost nastane po stisku tlačítka OK - provede se uložení oddělovače.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnOK_Click(object sender, EventArgs e)
        {
            Utils.StartWork();
            try
            {
                // New adds a separator to the configuration; Edit only rewrites the search options
                // of the current Separator object, since name and key are read-only in that mode.
                switch (Akce)
                {
                    case CtlSkenovna2.ProfileAkce.New:
                        // Validation failures return before any property is changed; the finally
                        // block still calls EndWork, and the panel stays in New mode with OK
                        // enabled.
                        if (!CorrectField())
                            return;

                        // The key is checked as typed, without trimming, while CorrectField trims
                        // only to test for emptiness. For example, " A" and "A" count as different
                        // keys.
                        if (!UniqueSeparatorKey(txtSeparatorKey.Text))
                            return;

                        Separator.DisplayName = txtSeparatorName.Text;
                        string newKey = txtSeparatorKey.Text;
                        Separator.Key = newKey;

                        // Rebuilt from scratch in fixed order, each checked name followed by "|".
                        // With only the left-top and right-bottom boxes checked the result is
                        // "TopLeftQuarter|BottomRightQuarter|"; with none checked it is an empty
                        // string.
                        Separator.Area = string.Empty;
                        if (chb_AreaLeftTop.Checked)
                        {
                            Separator.Area += "TopLeftQuarter" + "|";
                        }
                        if (chb_AreaRightTop.Checked)
                        {
                            Separator.Area += "TopRightQuarter" + "|";
                        }
                        if (chb_AreaLeftBottom.Checked)
                        {
                            Separator.Area += "BottomLeftQuarter" + "|";
                        }
                        if (chb_AreaRightBottom.Checked)
                        {
                            Separator.Area += "BottomRightQuarter" + "|";
                        }

                        Separator.Orientation = string.Empty;
                        if (chb_OrientHorizontal.Checked)
                        {
                            Separator.Orientation += "SearchHorizontal" + "|";
                        }
                        if (chb_OrientVertical.Checked)
                        {
                            Separator.Orientation += "SearchVertical" + "|";
                        }
                        if (chb_OrientLeftTopToBottom.Checked)
                        {
                            Separator.Orientation += "SearchLeftTopToBottomDiagonal" + "|";
                        }
                        if (chb_OrientLeftBottomToTop.Checked)
                        {
                            Separator.Orientation += "SearchLeftBottomToTopDiagonal" + "|";
                        }

                        // Convert.ToInt32 on a bool gives 1 or 0, so the stored flag is "1" or
                        // "0", the format SetSeparatorSetings reads back.
                        Separator.SearchMirroded = Convert.ToString(Convert.ToInt32(chb_SearchMirroded.Checked));
                        Separator.SearchNegative = Convert.ToString(Convert.ToInt32(chb_SearchNegative.Checked));

                        // ANO JEN PŘI NOVÉM
                        this.Settings.AddSeparateToConfig(Separator);
                        // ANO JEN PŘI NOVÉM
                        Akce = CtlSkenovna2.ProfileAkce.Edit;

                        // After adding, Separator is read back from the collection by the new key,
                        // so later edits work on the entry held by Settings.Separates.
                        Separator = this.Settings.Separates.GetSeparateByKey(newKey);

                        LoadSeparatorCombos();
                        break;
                    case CtlSkenovna2.ProfileAkce.Edit:

                        // Same encoding as in the New branch. Name, key and class are left as they
                        // are here.
                        Separator.Area = string.Empty;
                        if (chb_AreaLeftTop.Checked)
                        {
                            Separator.Area += "TopLeftQuarter" + "|";
                        }
                        if (chb_AreaRightTop.Checked)
                        {
                            Separator.Area += "TopRightQuarter" + "|";
                        }
                        if (chb_AreaLeftBottom.Checked)
                        {
                            Separator.Area += "BottomLeftQuarter" + "|";
                        }
                        if (chb_AreaRightBottom.Checked)
                        {
                            Separator.Area += "BottomRightQuarter" + "|";
                        }

                        Separator.Orientation = string.Empty;
                        if (chb_OrientHorizontal.Checked)
                        {
                            Separator.Orientation += "SearchHorizontal" + "|";
                        }
                        if (chb_OrientVertical.Checked)
                        {
                            Separator.Orientation += "SearchVertical" + "|";
                        }
                        if (chb_OrientLeftTopToBottom.Checked)
                        {
                            Separator.Orientation += "SearchLeftTopToBottomDiagonal" + "|";
                        }
                        if (chb_OrientLeftBottomToTop.Checked)
                        {
                            Separator.Orientation += "SearchLeftBottomToTopDiagonal" + "|";
                        }

                        Separator.SearchMirroded = Convert.ToString(Convert.ToInt32(chb_SearchMirroded.Checked));
                        Separator.SearchNegative = Convert.ToString(Convert.ToInt32(chb_SearchNegative.Checked));
                        break;
                }

                // Reset directly as well as through CheckOfSettingsChanges(false) below, so the
                // flag is false even if that call fails.
                isSettingsChanged = false;

                ControlsForEditOrNewSeparator();
                CheckOfSettingsChanges(false);

                btnNew.Focus();
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, _cMyClass + System.Reflection.MethodInfo.GetCurrentMethod().Name);
            }
            finally
            {
                Utils.EndWork();
            }
        }

        /// <summary>
        /// Událost nastane po stisku tlačítka Storno - neprovede se požadovaná akce a naopak se vrací do počátečního stavu
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnCancel_Click(object sender, EventArgs e)
        {
            try
            {
                Akce = CtlSkenovna2.ProfileAkce.Edit;

                // Cancel returns to the active profile's separator, not to the separator that was
                // shown before New or before the edit began.
                Separator = this.Settings.Separates.GetSeparateByKey(this.Settings.Profiles.ActiveProfile.SeparateKey);

                SetSeparatorSetings(Separator);

                ControlsForEditOrNewSeparator();
                CheckOfSettingsChanges(false);

                btnNew.Focus();
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, _cMyClass + System.Reflection.MethodInfo.GetCurrentMethod().Name);
            }
        }
        /// <summary>
        /// Obsluha události změna textu masky = parametry halvičky se změnily
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void txtMask_TextChanged(object sender, EventArgs e)
        {
            // Casts the sender to TextBox; like the check box handlers, it flags a change only
            // when the user edits a focused field and nothing is flagged yet.
            TextBox txt = (TextBox)sender;
            if (txt.Focused && !isSettingsChanged)
            {
                CheckOfSettingsChanges(true);
            }
        }
        /// <summary>
        /// The eight area and orientation handlers share one rule: a change counts only when the
        /// box has focus, which excludes values set from code, and only the first one calls
        /// CheckOfSettingsChanges(true).
        /// </summary>
        private void chb_AreaLeftTop_CheckedChanged(object sender, EventArgs e)
        {
            CheckBox chb = (CheckBox)sender;
            if (chb.Focused && !isSettingsChanged)
            {
                CheckOfSettingsChanges(true);
            }
        }
        private void chb_AreaLeftBottom_CheckedChanged(object sender, EventArgs e)
        {
            CheckBox chb = (CheckBox)sender;
            if (chb.Focused && !isSettingsChanged)
            {
                CheckOfSettingsChanges(true);
            }
        }
        private void chb_AreaRightTop_CheckedChanged(object sender, EventArgs e)
        {
            CheckBox chb = (CheckBox)sender;
            if (chb.Focused && !isSettingsChanged)
            {
                CheckOfSettingsChanges(true);
            }
        }
        private void chb_AreaRightBottom_CheckedChanged(object sender, EventArgs e)
        {
            CheckBox chb = (CheckBox)sender;
            if (chb.Focused && !isSettingsChanged)
            {
                CheckOfSettingsChanges(true);
            }
        }
        private void chb_OrientHorizontal_CheckedChanged(object sender, EventArgs e)
        {
            CheckBox chb = (CheckBox)sender;
            if (chb.Focused && !isSettingsChanged)
            {
                CheckOfSettingsChanges(true);
            }
        }
        private void chb_OrientVertical_CheckedChanged(object sender, EventArgs e)
        {
            CheckBox chb = (CheckBox)sender;
            if (chb.Focused && !isSettingsChanged)
            {
                CheckOfSettingsChanges(true);
            }
        }
        private void chb_OrientLeftTopToBottom_CheckedChanged(object sender, EventArgs e)
        {
            CheckBox chb = (CheckBox)sender;
            if (chb.Focused && !isSettingsChanged)
            {
                CheckOfSettingsChanges(true);
            }
        }
        private void chb_OrientLeftBottomToTop_CheckedChanged(object sender, EventArgs e)
        {
            CheckBox chb = (CheckBox)sender;
            if (chb.Focused && !isSettingsChanged)
            {
                CheckOfSettingsChanges(true);
            }
        }

        /// <summary>
        /// The mirror and negative handlers also compare with the stored flag and mark a change
        /// only when they differ.
        /// </summary>
        private void chb_SearchMirroded_CheckedChanged(object sender, EventArgs e)
        {
            CheckBox chb = (CheckBox)sender;
            if (chb.Focused && !isSettingsChanged)
            {
                // Convert.ToUInt32 on a bool gives 1 or 0, matching the "1"/"0" format. For
                // example, with a stored "1", unchecking gives "0" and flags a change; checking it
                // again does not clear the flag.
                if (Separator.SearchMirroded != Convert.ToString(Convert.ToUInt32(chb_SearchMirroded.Checked)))
                {
                    CheckOfSettingsChanges(true);
                }
            }
        }

        private void chb_SearchNegative_CheckedChanged(object sender, EventArgs e)
        {
            CheckBox chb = (CheckBox)sender;
            if (chb.Focused && !isSettingsChanged)
            {
                if (Separator.SearchNegative != Convert.ToString(Convert.ToUInt32(chb_SearchNegative.Checked)))
                {
                    CheckOfSettingsChanges(true);
                }
            }
        }

        /// <summary> 
        /// Metoda řídí editaci
        /// </summary>
        private void ControlsForEditOrNewSeparator()
        {
            try
            {
                // Any other Akce value matches no case and leaves the controls untouched.
                switch (Akce)
                {
                    case CtlSkenovna2.ProfileAkce.New:
                        txtSeparatorName.Properties.ReadOnly = false;
                        txtSeparatorName.Text = "";
                        txtSeparatorKey.Properties.ReadOnly = false;
                        txtSeparatorKey.Text = "";

                        // The class combo and the class text box occupy the same position, so this
                        // switch decides which one is visible: the combo for choosing a class in
                        // New mode, the read-only text in Edit mode.
                        cmbSeparatorClass.Visible = true;
                        txtSeparatorClass.Visible = false;

                        btnNew.Enabled = false;
                        btnDelete.Enabled = false;
                        btnOK.Enabled = true;
                        btnCancel.Enabled = true;
                        break;
                    case CtlSkenovna2.ProfileAkce.Edit:
                        txtSeparatorName.Properties.ReadOnly = true;
                        txtSeparatorKey.Properties.ReadOnly = true;

                        // In Edit mode the name, key and class are read-only; only the barcode
                        // options can be changed, and OK stays disabled until a check box handler
                        // flags a change.
                        cmbSeparatorClass.Visible = false;
                        txtSeparatorClass.Visible = true;
                        txtSeparatorClass.Properties.ReadOnly = true;

                        btnNew.Enabled = true;
                        btnDelete.Enabled = true;

                        btnOK.Enabled = false;
                        btnCancel.Enabled = false;
                        break;
                }
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, _cMyClass + System.Reflection.MethodInfo.GetCurrentMethod().Name);
            }
        }
        /// <summary>
        /// Metoda která řídí akce jako: změna editace, nový, smazat
        /// </summary>
        /// <param name="isChanged">true = plus, false = minus</param>
        private void CheckOfSettingsChanges(bool isChanged)
        {
            // Stores the flag and sets OK and Cancel to match it, then reports New or Edit to the
            // settings form as a changed or unchanged signal rather than as a real mode.
            isSettingsChanged = isChanged;

            if (isSettingsChanged)
            {
                //povolit aplikovat a storno
                btnOK.Enabled = true;
                btnCancel.Enabled = true;
                // Profil() returns null when the parent form is not frmSettings, so this call
                // would then throw; the control is therefore expected to be hosted on that form.
                Profil().SettingsFormAction(CtlSkenovna2.ProfileAkce.New);
            }
            else
            {
                //zakázat aplikovat a storno
                btnOK.Enabled = false;
                btnCancel.Enabled = false;
                Profil().SettingsFormAction(CtlSkenovna2.ProfileAkce.Edit);
            }
        }

        /// <summary>
        /// Kontrola - vyplněny povinné položky
        /// </summary>
        /// <returns>true = správně vyplněno</returns>
        private bool CorrectField()
        {
            // Checks the name first and then the key, showing one message at a time and moving
            // focus to the first empty field. A value made only of spaces counts as empty.
            if (txtSeparatorName.Text.Trim() == "")
            {
                MessageBox.Show("Zadejte prosím název oddělovače!", "Informace", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                txtSeparatorName.Focus();
                return false;
            }

            if (txtSeparatorKey.Text.Trim() == "")
            {
                MessageBox.Show("Zadejte prosím klíč oddělovače!", "Informace", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                txtSeparatorKey.Focus();
                return false;
            }

            return true;
        }
        /// <summary>
        /// Zjistím se klíči oddělovače neexistuje
        /// </summary>
        /// <param name="key">klíč separátoru</param>
        /// <returns>true = klíč je unikátní</returns>
        private bool UniqueSeparatorKey(string key)
        {
            try
            {
                // Compares the typed key with the key of every configured separator; the first
                // match shows a message, focuses the key field and rejects the key.
                foreach (ISeparate separator in this.Settings.Separates.Values)
                {
                    // String equality here is ordinal and case-sensitive, so "Key" and "key" both
                    // pass as unique.
                    if (separator.Key == key)
                    {
                        MessageBox.Show("Oddělovač s klíčem '" + separator.Key + "' již existuje! Zadejte prosím jiný klíč!", "Informace", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        txtSeparatorKey.Focus();
                        return false;
                    }
                }
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, _cMyClass + System.Reflection.MethodInfo.GetCurrentMethod().Name);
            }

            // Reached when no key matched, and also when the loop threw and the exception was
            // logged, so an error lets the key through.
            return true;
        }
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Releases the designer component container before the base class disposes the
            // controls themselves.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.lblSeparatorName = new DevExpress.XtraEditors.LabelControl();
            this.lblSeparatorKey = new DevExpress.XtraEditors.LabelControl();
            this.lblSeparatorClass = new DevExpress.XtraEditors.LabelControl();
            this.txtSeparatorName = new DevExpress.XtraEditors.TextEdit();
            this.txtSeparatorKey = new DevExpress.XtraEditors.TextEdit();
            this.txtSeparatorClass = new DevExpress.XtraEditors.TextEdit();
            this.cmbSeparatorClass = new System.Windows.Forms.ComboBox();
            this.btnDelete = new DevExpress.XtraEditors.SimpleButton();
            this.btnNew = new DevExpress.XtraEditors.SimpleButton();
            this.btnCancel = new DevExpress.XtraEditors.SimpleButton();
            this.btnOK = new DevExpress.XtraEditors.SimpleButton();
            this.gc_BarCode = new DevExpress.XtraEditors.GroupControl();
            this.gb_Orientation = new System.Windows.Forms.GroupBox();
            this.chb_SearchNegative = new System.Windows.Forms.CheckBox();
            this.chb_SearchMirroded = new System.Windows.Forms.CheckBox();
            this.chb_OrientLeftBottomToTop = new System.Windows.Forms.CheckBox();
            this.chb_OrientLeftTopToBottom = new System.Windows.Forms.CheckBox();
            this.chb_OrientVertical = new System.Windows.Forms.CheckBox();
            this.chb_OrientHorizontal = new System.Windows.Forms.CheckBox();
            this.gb_Area = new System.Windows.Forms.GroupBox();
            this.chb_AreaRightBottom = new System.Windows.Forms.CheckBox();
            this.chb_AreaRightTop = new System.Windows.Forms.CheckBox();
            this.chb_AreaLeftBottom = new System.Windows.Forms.CheckBox();
            this.chb_AreaLeftTop = new System.Windows.Forms.CheckBox();
            this.panelControl1 = new DevExpress.XtraEditors.PanelControl();
            ((System.ComponentModel.ISupportInitialize)(this.txtSeparatorName.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtSeparatorKey.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtSeparatorClass.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gc_BarCode)).BeginInit();
            this.gc_BarCode.SuspendLayout();
            this.gb_Orientation.SuspendLayout();
            this.gb_Area.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).BeginInit();
            this.panelControl1.SuspendLayout();
            this.SuspendLayout();
            // 
            // lblSeparatorName
            // 
            this.lblSeparatorName.Location = new System.Drawing.Point(16, 13);
            this.lblSeparatorName.Name = "lblSeparatorName";
            this.lblSeparatorName.Size = new System.Drawing.Size(92, 13);
            this.lblSeparatorName.TabIndex = 0;
            this.lblSeparatorName.Text = "Název oddělovače:";
            // 
            // lblSeparatorKey
            // 
            this.lblSeparatorKey.Location = new System.Drawing.Point(16, 36);
            this.lblSeparatorKey.Name = "lblSeparatorKey";
            this.lblSeparatorKey.Size = new System.Drawing.Size(77, 13);
            this.lblSeparatorKey.TabIndex = 2;
            this.lblSeparatorKey.Text = "Klíč oddělovače:";
            // 
            // lblSeparatorClass
            // 
            this.lblSeparatorClass.Location = new System.Drawing.Point(16, 59);
            this.lblSeparatorClass.Name = "lblSeparatorClass";
            this.lblSeparatorClass.Size = new System.Drawing.Size(64, 13);
            this.lblSeparatorClass.TabIndex = 4;
            this.lblSeparatorClass.Text = "Použitá třída:";
            // 
            // txtSeparatorName
            // 
            this.txtSeparatorName.Location = new System.Drawing.Point(111, 10);
            this.txtSeparatorName.Name = "txtSeparatorName";
            this.txtSeparatorName.Size = new System.Drawing.Size(232, 20);
            this.txtSeparatorName.TabIndex = 1;
            // 
            // txtSeparatorKey
            // 
            this.txtSeparatorKey.Location = new System.Drawing.Point(111, 33);
            this.txtSeparatorKey.Name = "txtSeparatorKey";
            this.txtSeparatorKey.Size = new System.Drawing.Size(232, 20);
            this.txtSeparatorKey.TabIndex = 3;
            // 
            // txtSeparatorClass
            // 
            this.txtSeparatorClass.Location = new System.Drawing.Point(111, 56);
            this.txtSeparatorClass.Name = "txtSeparatorClass";
            this.txtSeparatorClass.Size = new System.Drawing.Size(232, 20);
            this.txtSeparatorClass.TabIndex = 3;
            // 
            // cmbSeparatorClass
            // 
            this.cmbSeparatorClass.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbSeparatorClass.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.cmbSeparatorClass.FormattingEnabled = true;
            this.cmbSeparatorClass.Location = new System.Drawing.Point(111, 56);
            this.cmbSeparatorClass.Name = "cmbSeparatorClass";
            this.cmbSeparatorClass.Size = new System.Drawing.Size(232, 21);
            this.cmbSeparatorClass.TabIndex = 0;
            this.cmbSeparatorClass.SelectedIndexChanged += new System.EventHandler(this.cmbSeparatorClass_SelectedIndexChanged);
            // 
            // btnDelete
            // 
            this.btnDelete.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat;
            this.btnDelete.Location = new System.Drawing.Point(81, 270);
            this.btnDelete.Name = "btnDelete";
            this.btnDelete.Size = new System.Drawing.Size(75, 23);
            this.btnDelete.TabIndex = 8;
            this.btnDelete.Text = "Odstranit";
            this.btnDelete.Click += new System.EventHandler(this.btnDelete_Click);
            // 
            // btnNew
            // 
            this.btnNew.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat;
            this.btnNew.Location = new System.Drawing.Point(12, 270);
            this.btnNew.Name = "btnNew";
            this.btnNew.Size = new System.Drawing.Size(65, 23);
            this.btnNew.TabIndex = 7;
            this.btnNew.Text = "Nový";
            this.btnNew.Click += new System.EventHandler(this.btnNew_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat;
            this.btnCancel.Enabled = false;
            this.btnCancel.Image = global::SyraLia.Skenovna2.Properties.Resources.img_deleteItem;
            this.btnCancel.Location = new System.Drawing.Point(282, 270);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(63, 23);
            this.btnCancel.TabIndex = 10;
            this.btnCancel.Text = "Storno";
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // btnOK
            // 
            this.btnOK.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat;
            this.btnOK.Enabled = false;
            this.btnOK.Image = global::SyraLia.Skenovna2.Properties.Resources.img_rescanDocument;
            this.btnOK.Location = new System.Drawing.Point(216, 270);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(63, 23);
            this.btnOK.TabIndex = 9;
            this.btnOK.Text = "Použít";
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // gc_BarCode
            // 
            this.gc_BarCode.Controls.Add(this.gb_Orientation);
            this.gc_BarCode.Controls.Add(this.gb_Area);
            this.gc_BarCode.Location = new System.Drawing.Point(4, 83);
            this.gc_BarCode.Name = "gc_BarCode";
            this.gc_BarCode.Size = new System.Drawing.Size(345, 177);
            this.gc_BarCode.TabIndex = 6;
            this.gc_BarCode.Text = "Čárový kód";
            // 
            // gb_Orientation
            // 
            this.gb_Orientation.Controls.Add(this.chb_SearchNegative);
            this.gb_Orientation.Controls.Add(this.chb_SearchMirroded);
            this.gb_Orientation.Controls.Add(this.chb_OrientLeftBottomToTop);
            this.gb_Orientation.Controls.Add(this.chb_OrientLeftTopToBottom);
            this.gb_Orientation.Controls.Add(this.chb_OrientVertical);
            this.gb_Orientation.Controls.Add(this.chb_OrientHorizontal);
            this.gb_Orientation.Location = new System.Drawing.Point(9, 87);
            this.gb_Orientation.Name = "gb_Orientation";
            this.gb_Orientation.Size = new System.Drawing.Size(330, 78);
            this.gb_Orientation.TabIndex = 2;
            this.gb_Orientation.TabStop = false;
            this.gb_Orientation.Text = "Orientace hledání";
            // 
            // chb_SearchNegative
            // 
            this.chb_SearchNegative.AutoSize = true;
            this.chb_SearchNegative.Location = new System.Drawing.Point(115, 54);
            this.chb_SearchNegative.Name = "chb_SearchNegative";
            this.chb_SearchNegative.Size = new System.Drawing.Size(135, 17);
            this.chb_SearchNegative.TabIndex = 5;
            this.chb_SearchNegative.Text = "Negativní čárové kódy";
            this.chb_SearchNegative.UseVisualStyleBackColor = true;
            this.chb_SearchNegative.CheckedChanged += new System.EventHandler(this.chb_SearchNegative_CheckedChanged);
            // 
            // chb_SearchMirroded
            // 
            this.chb_SearchMirroded.AutoSize = true;
            this.chb_SearchMirroded.Location = new System.Drawing.Point(9, 54);
            this.chb_SearchMirroded.Name = "chb_SearchMirroded";
            this.chb_SearchMirroded.Size = new System.Drawing.Size(106, 17);
            this.chb_SearchMirroded.TabIndex = 4;
            this.chb_SearchMirroded.Text = "Hledat zrcadlově";
            this.chb_SearchMirroded.UseVisualStyleBackColor = true;
            this.chb_SearchMirroded.CheckedChanged += new System.EventHandler(this.chb_SearchMirroded_CheckedChanged);
            // 
            // chb_OrientLeftBottomToTop
            // 
            this.chb_OrientLeftBottomToTop.AutoSize = true;
            this.chb_OrientLeftBottomToTop.Location = new System.Drawing.Point(115, 35);
            this.chb_OrientLeftBottomToTop.Name = "chb_OrientLeftBottomToTop";
            this.chb_OrientLeftBottomToTop.Size = new System.Drawing.Size(144, 17);
            this.chb_OrientLeftBottomToTop.TabIndex = 3;
            this.chb_OrientLeftBottomToTop.Text = "Diagonálně zdola nahoru";
            this.chb_OrientLeftBottomToTop.UseVisualStyleBackColor = true;
            this.chb_OrientLeftBottomToTop.CheckedChanged += new System.EventHandler(this.chb_OrientLeftBottomToTop_CheckedChanged);
            // 
            // chb_OrientLeftTopToBottom
            // 
            this.chb_OrientLeftTopToBottom.AutoSize = true;
            this.chb_OrientLeftTopToBottom.Location = new System.Drawing.Point(115, 17);
            this.chb_OrientLeftTopToBottom.Name = "chb_OrientLeftTopToBottom";
            this.chb_OrientLeftTopToBottom.Size = new System.Drawing.Size(132, 17);
            this.chb_OrientLeftTopToBottom.TabIndex = 2;
            this.chb_OrientLeftTopToBottom.Text = "Diagonálně shora dolů";
            this.chb_OrientLeftTopToBottom.UseVisualStyleBackColor = true;
            this.chb_OrientLeftTopToBottom.CheckedChanged += new System.EventHandler(this.chb_OrientLeftTopToBottom_CheckedChanged);
            // 
            // chb_OrientVertical
            // 
            this.chb_OrientVertical.AutoSize = true;
            this.chb_OrientVertical.Location = new System.Drawing.Point(9, 35);
            this.chb_OrientVertical.Name = "chb_OrientVertical";
            this.chb_OrientVertical.Size = new System.Drawing.Size(73, 17);
            this.chb_OrientVertical.TabIndex = 1;
            this.chb_OrientVertical.Text = "Vertikálně";
            this.chb_OrientVertical.UseVisualStyleBackColor = true;
            this.chb_OrientVertical.CheckedChanged += new System.EventHandler(this.chb_OrientVertical_CheckedChanged);
            // 
            // chb_OrientHorizontal
            // 
            this.chb_OrientHorizontal.AutoSize = true;
            this.chb_OrientHorizontal.Location = new System.Drawing.Point(9, 17);
            this.chb_OrientHorizontal.Name = "chb_OrientHorizontal";
            this.chb_OrientHorizontal.Size = new System.Drawing.Size(85, 17);
            this.chb_OrientHorizontal.TabIndex = 0;
            this.chb_OrientHorizontal.Text = "Horizontálně";
            this.chb_OrientHorizontal.UseVisualStyleBackColor = true;
            this.chb_OrientHorizontal.CheckedChanged += new System.EventHandler(this.chb_OrientHorizontal_CheckedChanged);
            // 
            // gb_Area
            // 
            this.gb_Area.Controls.Add(this.chb_AreaRightBottom);
            this.gb_Area.Controls.Add(this.chb_AreaRightTop);
            this.gb_Area.Controls.Add(this.chb_AreaLeftBottom);
            this.gb_Area.Controls.Add(this.chb_AreaLeftTop);
            this.gb_Area.Location = new System.Drawing.Point(9, 26);
            this.gb_Area.Name = "gb_Area";
            this.gb_Area.Size = new System.Drawing.Size(330, 58);
            this.gb_Area.TabIndex = 1;
            this.gb_Area.TabStop = false;
            this.gb_Area.Text = "Oblast hledání";
            // 
            // chb_AreaRightBottom
            // 
            this.chb_AreaRightBottom.AutoSize = true;
            this.chb_AreaRightBottom.Location = new System.Drawing.Point(115, 35);
            this.chb_AreaRightBottom.Name = "chb_AreaRightBottom";
            this.chb_AreaRightBottom.Size = new System.Drawing.Size(83, 17);
            this.chb_AreaRightBottom.TabIndex = 3;
            this.chb_AreaRightBottom.Text = "Vpravo dole";
            this.chb_AreaRightBottom.UseVisualStyleBackColor = true;
            this.chb_AreaRightBottom.CheckedChanged += new System.EventHandler(this.chb_AreaRightBottom_CheckedChanged);
            // 
            // chb_AreaRightTop
            // 
            this.chb_AreaRightTop.AutoSize = true;
            this.chb_AreaRightTop.Location = new System.Drawing.Point(115, 17);
            this.chb_AreaRightTop.Name = "chb_AreaRightTop";
            this.chb_AreaRightTop.Size = new System.Drawing.Size(97, 17);
            this.chb_AreaRightTop.TabIndex = 2;
            this.chb_AreaRightTop.Text = "Vpravo nahoře";
            this.chb_AreaRightTop.UseVisualStyleBackColor = true;
            this.chb_AreaRightTop.CheckedChanged += new System.EventHandler(this.chb_AreaRightTop_CheckedChanged);
            // 
            // chb_AreaLeftBottom
            // 
            this.chb_AreaLeftBottom.AutoSize = true;
            this.chb_AreaLeftBottom.Location = new System.Drawing.Point(9, 35);
            this.chb_AreaLeftBottom.Name = "chb_AreaLeftBottom";
            this.chb_AreaLeftBottom.Size = new System.Drawing.Size(76, 17);
            this.chb_AreaLeftBottom.TabIndex = 1;
            this.chb_AreaLeftBottom.Text = "Vlevo dole";
            this.chb_AreaLeftBottom.UseVisualStyleBackColor = true;
            this.chb_AreaLeftBottom.CheckedChanged += new System.EventHandler(this.chb_AreaLeftBottom_CheckedChanged);
            // 
            // chb_AreaLeftTop
            // 
            this.chb_AreaLeftTop.AutoSize = true;
            this.chb_AreaLeftTop.Location = new System.Drawing.Point(9, 17);
            this.chb_AreaLeftTop.Name = "chb_AreaLeftTop";
            this.chb_AreaLeftTop.Size = new System.Drawing.Size(90, 17);
            this.chb_AreaLeftTop.TabIndex = 0;
            this.chb_AreaLeftTop.Text = "Vlevo nahoře";
            this.chb_AreaLeftTop.UseVisualStyleBackColor = true;
            this.chb_AreaLeftTop.CheckedChanged += new System.EventHandler(this.chb_AreaLeftTop_CheckedChanged);
            // 
            // panelControl1
            // 
            this.panelControl1.Controls.Add(this.cmbSeparatorClass);
            this.panelControl1.Controls.Add(this.gc_BarCode);
            this.panelControl1.Controls.Add(this.btnCancel);
            this.panelControl1.Controls.Add(this.lblSeparatorName);
            this.panelControl1.Controls.Add(this.btnOK);
            this.panelControl1.Controls.Add(this.btnDelete);
            this.panelControl1.Controls.Add(this.txtSeparatorName);
            this.panelControl1.Controls.Add(this.btnNew);
            this.panelControl1.Controls.Add(this.lblSeparatorKey);
            this.panelControl1.Controls.Add(this.lblSeparatorClass);
            this.panelControl1.Controls.Add(this.txtSeparatorClass);
            this.panelControl1.Controls.Add(this.txtSeparatorKey);
            this.panelControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelControl1.Location = new System.Drawing.Point(0, 0);
            this.panelControl1.Name = "panelControl1";
            this.panelControl1.Size = new System.Drawing.Size(354, 298);
            this.panelControl1.TabIndex = 0;
            // 
            // ucSeparator
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.panelControl1);
            this.Name = "ucSeparator";
            this.Size = new System.Drawing.Size(354, 298);
            ((System.ComponentModel.ISupportInitialize)(this.txtSeparatorName.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtSeparatorKey.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtSeparatorClass.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gc_BarCode)).EndInit();
            this.gc_BarCode.ResumeLayout(false);
            this.gb_Orientation.ResumeLayout(false);
            this.gb_Orientation.PerformLayout();
            this.gb_Area.ResumeLayout(false);
            this.gb_Area.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).EndInit();
            this.panelControl1.ResumeLayout(false);
            this.panelControl1.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion
    }
}
