/*
 * Lets an administrator view and edit the name, title and keyboard shortcut of each configured
 * button, plus two flags for showing the shortcut in the button name or title. InitControl must
 * run first: it stores the config and admin settings that the other methods read, and fills one
 * grid row per button. Each row gets its own shortcut list from CreateHotKeysDataSource, with
 * shortcuts taken elsewhere left out. SaveHotKeys writes edited rows and flags back into the admin
 * settings and raises fChangeExpressionAfterRestart when anything differs.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace SyraLia.Skenovna2.Settings
{
    public partial class ucHotKeys : UserControl
    {
        /// <summary>
        /// Prefix for the method name passed to Utils.LogWrite, so log entries read like
        /// "ucHotKeys.InitControl".
        /// </summary>
        private const string _cMyClass = "ucHotKeys.";

        private CtlSkenovna2.ProfileAkce Akce = CtlSkenovna2.ProfileAkce.Edit;
        private ConfigManager Settings;
        /// <summary>
        /// Filled by InitControl; CreateHotKeysDataSource and SaveHotKeys read it, so calling them
        /// earlier fails inside their catch blocks.
        /// </summary>
        private IAdminSettings AdminSettings = null;
        /// <summary>
        /// Set to true by SaveHotKeys on any change and never cleared here, so it reports whether
        /// any save since creation changed something.
        /// </summary>
        public bool fChangeExpressionAfterRestart = false;

        public ucHotKeys()
        {
            InitializeComponent();
        }

        private frmSettings Profil()
        {
            if (this.ParentForm is frmSettings)
                return (frmSettings)this.ParentForm;
            return null;
        }

        /// <summary>
        /// Cells are added in the designer's column order: hidden ID, name, title, shortcut combo.
        /// SaveHotKeys relies on the hidden ID to find the button again.
        /// </summary>
        public void InitControl(ConfigManager XmlConfig)
        {
            try
            {
                Settings = XmlConfig;
                AdminSettings = Settings.GetAdminSettings();
                foreach (KeyValuePair<string, TButtonSettings> item in AdminSettings.Buttons)
                {
                    DataGridViewTextBoxCell txtId = new DataGridViewTextBoxCell();
                    txtId.Value = item.Value.Name;

                    DataGridViewTextBoxCell txtTitle = new DataGridViewTextBoxCell();
                    txtTitle.Value = item.Value.DisplayName;

                    DataGridViewTextBoxCell txtToolTip = new DataGridViewTextBoxCell();
                    txtToolTip.Value = item.Value.Title;

                    // Converts the stored form to the combo's value form, e.g. "Ctrl + S" becomes
                    // "Ctrl+S", then "Ctrl,S", then "Control,S".
                    string currentHotKey = item.Value.HotKey.Replace(" ", "").Replace("+", ",").Replace("Ctrl", "Control");

                    List<DictionaryComboItem> ds = CreateHotKeysDataSource(Settings, currentHotKey);

                    DataGridViewComboBoxCell cbHotKeys = new DataGridViewComboBoxCell();
                    cbHotKeys.ValueMember = "Value";
                    cbHotKeys.DisplayMember = "DisplayName";
                    cbHotKeys.DataSource = ds;
                    // Defaults to the first entry, "Není" with value 0, and keeps it when the
                    // stored shortcut matches no remaining entry.
                    cbHotKeys.Value = ds[0].Value;

                    foreach (DictionaryComboItem di in ds)
                    {
                        if (currentHotKey == di.Value.ToString())
                        {
                            cbHotKeys.Value = di.Value;
                            break;
                        }
                    }

                    DataGridViewRow row = new DataGridViewRow();
                    row.Cells.AddRange(txtId, txtTitle, txtToolTip, cbHotKeys);
                    dgvHotKeys.Rows.Add(row);
                }

                dgvHotKeys.ClearSelection();
                // Only administrators can edit the grid and the two checkboxes; others see them
                // read-only.
                dgvHotKeys.Enabled = Utils.IsUserAdministrator();

                // The flags are stored as numeric strings, so "1" gives 1 and a checked box, and
                // "0" an unchecked one.
                chb_HotKeyInName.Checked = Convert.ToBoolean(Convert.ToInt32(AdminSettings.HotKeyInButtonName));
                chb_HotKeyInName.Enabled = Utils.IsUserAdministrator();
                chb_HotKeyInTitle.Checked = Convert.ToBoolean(Convert.ToInt32(AdminSettings.HotKeyInButtonTitle));
                chb_HotKeyInTitle.Enabled = Utils.IsUserAdministrator();
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, _cMyClass + "InitControl");
            }
        }

        /// <summary>
        /// Uses the passed config for profile shortcuts but reads buttons from the AdminSettings
        /// field. Returns null after logging if anything throws.
        /// </summary>
        public List<DictionaryComboItem> CreateHotKeysDataSource(ConfigManager Settings, string CurrentHotKey)
        {
            try
            {
                List<string> UsedHotKeys = new List<string>();
                // Profile ShortKey values are added without normalization, so they exclude an
                // entry only if they are already in the "Control,X" form.
                foreach (KeyValuePair<string, ConfigBase> itemProfile in Settings.Profiles)
                    UsedHotKeys.Add(((ProfileConfig)itemProfile.Value).ShortKey);

                // Includes every button, the current row's own one too. That is why the removal
                // below exempts CurrentHotKey.
                foreach (KeyValuePair<string, TButtonSettings> tbSettings in AdminSettings.Buttons)
                    UsedHotKeys.Add(tbSettings.Value.HotKey.Replace(" ", "").Replace("+", ",").Replace("Ctrl", "Control"));

                List<DictionaryComboItem> ds = new List<DictionaryComboItem>();
                string sValue = string.Empty;       
                // Entries with value 0 ("Není" and the separators) are never removed and never
                // count as used.
                ds.Add(new DictionaryComboItem("Není", 0));
                ds.Add(new DictionaryComboItem("F1", "F1"));
                ds.Add(new DictionaryComboItem("F2", "F2"));
                ds.Add(new DictionaryComboItem("F3", "F3"));
                ds.Add(new DictionaryComboItem("F4", "F4"));
                ds.Add(new DictionaryComboItem("F5", "F5"));
                ds.Add(new DictionaryComboItem("F6", "F6"));
                ds.Add(new DictionaryComboItem("F7", "F7"));
                ds.Add(new DictionaryComboItem("F8", "F8"));
                ds.Add(new DictionaryComboItem("F9", "F9"));
                ds.Add(new DictionaryComboItem("F10", "F10"));
                ds.Add(new DictionaryComboItem("F11", "F11"));
                ds.Add(new DictionaryComboItem("F12", "F12"));
                ds.Add(new DictionaryComboItem("--------------", 0));
                for (int i = 'A'; i <= 'Z'; i++)
                {
                    sValue = string.Format("Ctrl + {0}", Convert.ToString((char)i));
                    ds.Add(new DictionaryComboItem(sValue, sValue.Replace(" ", "").Replace("+", ",").Replace("Ctrl", "Control")));
                }
                ds.Add(new DictionaryComboItem("--------------", 0));
                // Character codes 49 to 57 are '1' to '9', giving "Ctrl + 1" to "Ctrl + 9"; "Ctrl
                // + 0" is appended after them.
                for (int i = 49; i <= 57; i++)
                {
                    sValue = string.Format("Ctrl + {0}", Convert.ToString((char)i));
                    ds.Add(new DictionaryComboItem(sValue, sValue.Replace(" ", "").Replace("+", ",").Replace("Ctrl", "Control")));
                }
                ds.Add(new DictionaryComboItem("Ctrl + 0", "Control,0"));

                // Iterates over this copy because removing from ds while enumerating ds would
                // throw.
                List<DictionaryComboItem> dsResult = new List<DictionaryComboItem>();
                foreach (DictionaryComboItem di in ds)
                    dsResult.Add(di);

                foreach (DictionaryComboItem di in dsResult)
                {
                    // If another button holds "Ctrl + S", then "Control,S" is in UsedHotKeys and
                    // is removed. The exception is when CurrentHotKey is "Control,S"; then the row
                    // keeps its own shortcut.
                    if (UsedHotKeys.Contains(di.Value.ToString()) && CurrentHotKey != di.Value.ToString() && di.Value.ToString() != "0")
                        ds.Remove(di);
                }
                return ds;
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, _cMyClass + "CreateHotKeysDataSource");
            }
            return null;
        }

        /// <summary>
        /// Does nothing for non-administrators. Each row's button is looked up by the hidden ID
        /// cell, and only values that differ are written.
        /// </summary>
        public void SaveHotKeys()
        {
            try
            {
                if (Utils.IsUserAdministrator())
                {
                    foreach (DataGridViewRow item in dgvHotKeys.Rows)
                    {
                        TButtonSettings tbSettings = AdminSettings.Buttons[item.Cells["ColumnName"].Value.ToString()];
                        if (tbSettings.DisplayName != item.Cells["ColumnDisplayName"].Value.ToString())
                        {
                            tbSettings.DisplayName = item.Cells["ColumnDisplayName"].Value.ToString();
                            fChangeExpressionAfterRestart = true;       
                        }

                        if (tbSettings.Title != item.Cells["ColumnTitle"].Value.ToString())
                        {
                            tbSettings.Title = item.Cells["ColumnTitle"].Value.ToString();
                            fChangeExpressionAfterRestart = true;                            
                        }

                        // Compares in normalized form so a stored "Ctrl + S" equals the cell's
                        // "Control,S" and is not treated as a change. A new value is stored back
                        // as e.g. "Ctrl+S"; choosing "Není" stores "0".
                        if(tbSettings.HotKey.Replace(" ", "").Replace("+", ",").Replace("Ctrl", "Control") != item.Cells["ColumnHotKey"].Value.ToString())
                        {
                            tbSettings.HotKey = item.Cells["ColumnHotKey"].Value.ToString().Replace(",", "+").Replace("Control", "Ctrl");
                            fChangeExpressionAfterRestart = true;
                        }
                    }

                    // Checked becomes "1" and unchecked "0", matching the string form read in
                    // InitControl.
                    if (AdminSettings.HotKeyInButtonName != Convert.ToString(Convert.ToInt32(chb_HotKeyInName.Checked)))
                    {
                        AdminSettings.HotKeyInButtonName = Convert.ToString(Convert.ToInt32(chb_HotKeyInName.Checked));
                        fChangeExpressionAfterRestart = true;
                    }

                    if (AdminSettings.HotKeyInButtonTitle != Convert.ToString(Convert.ToInt32(chb_HotKeyInTitle.Checked)))
                    {
                        AdminSettings.HotKeyInButtonTitle = Convert.ToString(Convert.ToInt32(chb_HotKeyInTitle.Checked));
                        fChangeExpressionAfterRestart = true;
                    }
                }
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, _cMyClass + "SaveHotKeys");
            }
        }

        /// <summary>
        /// Starts editing on the first click, so the text box or combo opens without a second click
        /// or keystroke.
        /// </summary>
        private void dgvHotKeys_CellClick(object sender, DataGridViewCellEventArgs e)
        {
            dgvHotKeys.EditMode = DataGridViewEditMode.EditProgrammatically;
            dgvHotKeys.CurrentCell = dgvHotKeys.CurrentCell;
            dgvHotKeys.BeginEdit(false);
        }
    } //public partial class ucHotKeys : UserControl
} //namespace SyraLia.Skenovna2.Settings
