/*
 * Runs a modal dialog that creates a new scan profile or edits the active one: its name, key,
 * local folder, shortcut, and the scanner, separator and release it uses. The constructor hands
 * the ConfigManager to the scanner, separator, release and administration user controls, then
 * InitProfile fills the fields from either a fresh ProfileConfig or the active profile and binds
 * the four combo boxes. The left-hand radio buttons choose which user control covers the first
 * tab, and they add or remove the image and hot-key tab pages. Combo and radio handlers act only
 * when their control has focus, so changes made by code during binding are ignored. OK validates
 * the input, copies the fields into Profile, writes profile, releases, separator, scanner, hot
 * keys and administration settings through Settings, and then sets DialogResult.
 */
namespace SyraLia.Skenovna2
{
  using SyraLia.Skenovna2.Objects;
  using SyraLia.Skenovna2.Settings;

  using DevExpress.XtraEditors;

  using System;
  using System.Collections.Generic;
  using System.ComponentModel;
  using System.Drawing;
  using System.Reflection;
  using System.Windows.Forms;

  public class frmSettings : Form
  {
    /// <summary>
    /// Prefix for log sources. Each catch block appends the current method name from reflection,
    /// which gives a source such as "frmSettings.InitProfile".
    /// </summary>
    private const string _cMyClass = "frmSettings.";

    /// <summary>
    /// Every read and save in the form goes through this manager. ProfileSettings returns the same
    /// object to the caller.
    /// </summary>
    private ConfigManager Settings;
    public ProfileConfig LastProfile;
    /// <summary>
    /// InitProfile sets this to a new object for New. For Edit it is the active profile object
    /// itself, so btnOK writes straight into that instance before EditProfileInConfig.
    /// </summary>
    public ProfileConfig Profile;
    /// <summary>
    /// The mode given to the constructor. It decides how InitProfile fills the fields, which
    /// shortcuts the combo offers, and whether btnOK checks key uniqueness and adds or edits the
    /// profile.
    /// </summary>
    private CtlSkenovna2.ProfileAkce Akce;
    /// <summary>
    /// Holds the last page that tbcSettingsView_Selecting let through. TabControls_TabPageAction
    /// disables every page except this one.
    /// </summary>
    private TabPage SelectedTabPage = null;
    /// <summary>
    /// Set when the user chose to restart on closing; the caller restarts once ShowDialog has returned.
    /// </summary>
    public bool fRestartAfterClose;

    private IContainer components;
    private Panel panSeznam;
    private Panel panNastaveni;
    private RadioButton rb1_Profile;
    private RadioButton rb4_Release;
    private RadioButton rb2_Scanner;
    private TabControl tbcSettingsView;
    private TabPage tabSettingsPage;
    private Button btnOK;
    private Button btnCancel;
    private LabelControl lblProfileName;
    private LabelControl lblRelease;
    private TextEdit txtProfileName;
    private LabelControl lblSeparator;
    private LabelControl lblProfileKey;
    private LabelControl lblScanner;
    private TextEdit txtProfileKey;
    private TextEdit txtLocalPath;
    private LabelControl lblLocalPath;
    private ComboBox cmbRelease;
    private ComboBox cmbSeparator;
    private scComboBox cmbScanner;
    private PanelControl panComboScanners;
    private PanelControl panComboRelease;
    private PanelControl panComboSeparators;
    /// <summary>
    /// Scanner.Scanner, Separator.Separator and Release.LastRelease hold the current selections.
    /// InitProfile shows them in the combos and btnOK saves them.
    /// </summary>
    private ucScanner Scanner;
    private ucReleaseKey Release;
    private SimpleButton btnSetLocalStorage;
    private TabPage tabSettingsImagePage;
    private ucImage ucImage;
    private RadioButton rb5_Administration;
    private ucSeparator Separator;
    private ucAdministration Administration;
    private CheckBox chb_SaveDocumentWithReport;
    private CheckBox chb_SetPisemnostEC;
    private PanelControl panProfileShortCut;
    private scComboBox cmbProfileShortCut;
    private Label lblProfileShortCut;
    private RadioButton rb3_Separator;
    private PanelControl panelControl1;
    private TabPage tabHotKeysPage;
    private ucHotKeys ucHotKeys;
    private CheckBox chb_SetBatchSave;
    private CheckBox chb_PuvodOriginal;

    #region Get methods
    /// <summary>
    /// Returns the manager passed to the constructor, so after the dialog closes the caller sees
    /// the changes btnOK saved.
    /// </summary>
    public ConfigManager ProfileSettings
    {
      get { return Settings; }
    }
    #endregion Get methods
    #region .ctor
    /// <summary>
    /// InitializeComponent must run first because every later step uses the controls it creates.
    /// The user controls get Settings before InitProfile because InitProfile reads their current
    /// selections.
    /// </summary>
    public frmSettings(ConfigManager xmlConfig, CtlSkenovna2.ProfileAkce ProfileAkce)
    {
      InitializeComponent();
      Settings = xmlConfig;
      Akce = ProfileAkce;

      // Taken before any page is hidden, so it holds the profile page.
      SelectedTabPage = tbcSettingsView.TabPages[0];

      // Removal only detaches the pages from the tab control. ShowTabPage later adds new pages
      // under the same names and moves ucImage or ucHotKeys into them.
      this.HideTabPage(this.TabPageImageSetting());   //Skrytí nastavení obrazu
      this.HideTabPage(this.TabPageHotKeysSetting());   //Skrytí nastavení zkratek

      Scanner.InitControl(Settings);                 //Init UserControl resp. Scanneru
      Separator.InitControl(Settings);
      Release.InitControl(Settings);
      Administration.InitControl(Settings);

      InitProfile();
    }
    #endregion .ctor
    #region Events
    #region Form events
    /// <summary>
    /// Resets the first tab's title and hides all four user controls so the profile fields are
    /// visible. For a new profile, focus goes to the name box.
    /// </summary>
    private void frmSettings_Load(object sender, EventArgs e)
    {
      this.tabSettingsPage.Text = "Nastavení profilu";
      // The designer text is replaced at load by the result of Utils.Lokalizace followed by a
      // fixed suffix.
      this.chb_SetBatchSave.Text = string.Format("{0}y ukládat dávkově", Utils.Lokalizace("Dokument", "Dokument"));

      SetActiveUserControl(null);
      //Focus
      if (Akce == CtlSkenovna2.ProfileAkce.New)
        txtProfileName.Focus();
    }
    /// <summary>
    /// Runs on every close, including OK and Cancel. If either control asked for a restart and the
    /// user answers Yes, both flags are cleared and fRestartAfterClose is set. Answering No leaves
    /// the flags as they are. The close itself is never cancelled here.
    /// </summary>
    private void frmSettings_FormClosing(object sender, FormClosingEventArgs e)
    {
      try
      {
        if (Administration.fChangeExpressionAfterRestart || ucHotKeys.fChangeExpressionAfterRestart)
        {
          if (MessageBox.Show("Provedená změna se projeví až po restartu aplikace,"+
            Environment.NewLine + "chcete restartovat nyní?", "Informace",
                MessageBoxButtons.YesNo, MessageBoxIcon.Question) == System.Windows.Forms.DialogResult.Yes)
          {
            Administration.fChangeExpressionAfterRestart = false;
            ucHotKeys.fChangeExpressionAfterRestart = false;
            fRestartAfterClose = true;
          }
        }
      }
      catch (Exception ex)
      {
        Utils.LogWrite(ex.Message, _cMyClass + MethodBase.GetCurrentMethod().Name);
      }
    }
    #endregion Form events
    #region Method Init & Fill controls
    /// <summary>
    /// In New all three text boxes start empty and editable. In Edit they show the active profile,
    /// and the key box is read-only; btnOK checks uniqueness only for New. An Akce value that
    /// matches no case leaves Profile as it was.
    /// </summary>
    private void InitProfile()
    {
      try
      {
        switch (Akce)
        {
          case CtlSkenovna2.ProfileAkce.New:
            Profile = new ProfileConfig();
            txtProfileName.Text = String.Empty;
            txtProfileName.Properties.ReadOnly = false;
            txtProfileKey.Text = String.Empty;
            txtProfileKey.Properties.ReadOnly = false;
            txtLocalPath.Text = String.Empty;
            txtLocalPath.Properties.ReadOnly = false;
            break;
          case CtlSkenovna2.ProfileAkce.Edit:
            Profile = Settings.Profiles.ActiveProfile;
            txtProfileName.Text = Profile.Name;
            txtProfileName.Properties.ReadOnly = false;
            txtProfileKey.Text = Profile.Key;
            txtProfileKey.Properties.ReadOnly = true;
            txtLocalPath.Text = Profile.TempDir;
            txtLocalPath.Properties.ReadOnly = false;
            break;
        }

        // The combos need their data sources before the SelectedValue assignments below can match
        // anything.
        InitCombos();

        // A null or empty ShortKey selects index 0, "Není". Any other value is selected by the
        // string it holds.
        if (Profile.ShortKey == null || Profile.ShortKey.Equals(""))
          cmbProfileShortCut.SelectedIndex = 0;
        else
          cmbProfileShortCut.SelectedValue = Profile.ShortKey;

        // Each combo is set to the object its user control currently holds. A match works only if
        // that object is among the combo's bound items.
        cmbScanner.SelectedValue = Scanner.Scanner;
        cmbSeparator.SelectedValue = Separator.Separator;
        cmbRelease.SelectedValue = Release.LastRelease;

        // The four output options exist only for the SOAP release type and are stored as "0"/"1"
        // strings (empty, counted as unchecked, for an output made by Nový); other release types
        // hide and clear them.
        if (cmbRelease.SelectedValue is TReleaseInteractiveApplicationSOAP)
        {
          this.chb_SetBatchSave.Visible = true;
          // Trace: "1" gives Convert.ToInt32 1, and Convert.ToBoolean makes that true. "0" gives
          // false. Any other nonzero number, such as "2", is also true. A non-numeric string
          // throws, and the outer catch logs it, skipping the rest of this block.
          chb_SetBatchSave.Checked = !((IRelease)cmbRelease.SelectedValue).SetBatchSave.Equals("") ? Convert.ToBoolean(Convert.ToInt32(((IRelease)cmbRelease.SelectedValue).SetBatchSave)) : false;
          this.chb_SetPisemnostEC.Visible = true;
          chb_SetPisemnostEC.Checked = !((IRelease)cmbRelease.SelectedValue).SetPisemnostEC.Equals("") ? Convert.ToBoolean(Convert.ToInt32(((IRelease)cmbRelease.SelectedValue).SetPisemnostEC)) : false;
          this.chb_SaveDocumentWithReport.Visible = true;
          chb_SaveDocumentWithReport.Checked = !((IRelease)cmbRelease.SelectedValue).DocumentSaveWithReport.Equals("") ? Convert.ToBoolean(Convert.ToInt32(((IRelease)cmbRelease.SelectedValue).DocumentSaveWithReport)) : false;
          this.chb_PuvodOriginal.Visible = true;
          chb_PuvodOriginal.Checked = !((IRelease)cmbRelease.SelectedValue).SetDokumentOriginal.Equals("") ? Convert.ToBoolean(Convert.ToInt32(((IRelease)cmbRelease.SelectedValue).SetDokumentOriginal)) : false;
        }
        else
        {
          this.chb_SetBatchSave.Checked = false;
          this.chb_SetBatchSave.Visible = false;
          this.chb_SetPisemnostEC.Checked = false;
          this.chb_SetPisemnostEC.Visible = false;
          this.chb_SaveDocumentWithReport.Checked = false;
          this.chb_SaveDocumentWithReport.Visible = false;
          this.chb_PuvodOriginal.Checked = false;
          this.chb_PuvodOriginal.Visible = false;
        }
      }
      catch (Exception ex)
      {
        Utils.LogWrite(ex.Message, _cMyClass + MethodBase.GetCurrentMethod().Name);
      }
    }
    /// <summary>
    /// Each combo is bound to a list of items that expose Value and DisplayName. The members are
    /// named before DataSource is set so the binding uses them. Rebinding can raise
    /// SelectedIndexChanged, which the handlers ignore while the combo is unfocused.
    /// </summary>
    private void InitCombos()
    {
      try
      {
        //Scanner
        cmbScanner.ValueMember = "Value";
        cmbScanner.DisplayMember = "DisplayName";
        cmbScanner.DataSource = Scanner.CreateScanersDataSource(Settings);

        //Separátor
        cmbSeparator.ValueMember = "Value";
        cmbSeparator.DisplayMember = "DisplayName";
        cmbSeparator.DataSource = Separator.CreateSeparatesDataSource(Settings);

        //Release
        cmbRelease.ValueMember = "Value";
        cmbRelease.DisplayMember = "DisplayName";
        cmbRelease.DataSource = Release.CreateReleasesDataSource(Settings);

        //Zkratka profilu
        cmbProfileShortCut.ValueMember = "Value";
        cmbProfileShortCut.DisplayMember = "DisplayName";
        cmbProfileShortCut.DataSource = CreateProfileShortCutDataSource(Settings);
      }
      catch (Exception ex)
      {
        Utils.LogWrite(ex.Message, _cMyClass + MethodBase.GetCurrentMethod().Name);
      }
    }
    /// <summary>
    /// Builds the shortcut list: "Není" (value 0), F8 to F12, a divider (value 0), Ctrl + A to Z, a
    /// divider, Ctrl + 1 to 9, then Ctrl + 0. It then drops every shortcut already used by a
    /// profile in Settings. For New, all used ones go. For Edit, a used one stays only if the
    /// active profile's ShortKey contains its text. Example: the active profile has "F9" and
    /// another has "Ctrl + B"; in Edit, F9 stays and Ctrl + B is removed.
    /// </summary>
    public List<DictionaryComboItem> CreateProfileShortCutDataSource(ConfigManager Settings)
    {
      List<string> ShortCutsInConfig = new List<string>();
      // Each entry is cast to ProfileConfig. A different type throws here, and the caller's catch
      // logs it.
      foreach (KeyValuePair<string, ConfigBase> TmpProfile in Settings.Profiles)
      {
        ShortCutsInConfig.Add(((ProfileConfig)TmpProfile.Value).ShortKey);
      }

      List<DictionaryComboItem> MyList = new List<DictionaryComboItem>();
      string shortcutText = string.Empty;

      MyList.Add(new DictionaryComboItem("Není", 0));
      MyList.Add(new DictionaryComboItem("F8", "F8"));
      MyList.Add(new DictionaryComboItem("F9", "F9"));
      MyList.Add(new DictionaryComboItem("F10", "F10"));
      MyList.Add(new DictionaryComboItem("F11", "F11"));
      MyList.Add(new DictionaryComboItem("F12", "F12"));
      MyList.Add(new DictionaryComboItem("--------------", 0));

      // Codes 65 to 90 are the characters 'A' to 'Z'. The item's value is the same text as its
      // label, for example "Ctrl + A".
      for (int i = 65; i <= 90; i++)
      {
        shortcutText = string.Format("Ctrl + {0}", Convert.ToString((char)i));
        MyList.Add(new DictionaryComboItem(shortcutText, shortcutText));
      }
      MyList.Add(new DictionaryComboItem("--------------", 0));
      // Codes 49 to 57 are '1' to '9'. '0' is appended on its own afterwards, so it comes last.
      for (int i = 49; i <= 57; i++)
      {
        shortcutText = string.Format("Ctrl + {0}", Convert.ToString((char)i));
        MyList.Add(new DictionaryComboItem(shortcutText, shortcutText));
      }

      MyList.Add(new DictionaryComboItem("Ctrl + 0", "Ctrl + 0"));

      // Removal works on a copy of the list, because removing from MyList while enumerating it
      // would throw.
      List<DictionaryComboItem> TmpList = new List<DictionaryComboItem>();
      foreach (DictionaryComboItem Item in MyList)
      {
        TmpList.Add(Item);
      }

      foreach (DictionaryComboItem item in TmpList)
      {
        if (ShortCutsInConfig.Contains(item.DisplayName))
        {
          if (Akce == CtlSkenovna2.ProfileAkce.New)
          {
            MyList.Remove(item);
            continue;
          }

          // A null ShortKey on the active profile removes every used shortcut, the same as in New
          // mode.
          if (Settings.Profiles.ActiveProfile.ShortKey == null || !Settings.Profiles.ActiveProfile.ShortKey.Contains(item.DisplayName))
          {
            MyList.Remove(item);
          }
        }
      }

      return MyList;
    }

    #endregion Method Init & Fill controls
    #region Method ComboBoxes events
    private void cmbScanner_SelectedIndexChanged(object sender, EventArgs e)
    {
      //Aby se neprováděla událost u procedury InitCombos
      if(((ComboBox)sender).Focused)
        this.Scanner.cmbScanner_SelectedIndexChanged((IScan) this.cmbScanner.SelectedValue);
    }
    private void cmbSeparator_SelectedIndexChanged(object sender, EventArgs e)
    {
      //Aby se neprováděla událost u procedury InitCombos
      if (((ComboBox)sender).Focused)
        this.Separator.cmbSeparator_SelectedIndexChanged((ISeparate) this.cmbSeparator.SelectedValue);
    }
    /// <summary>
    /// For a release picked by the user, this repeats InitProfile's check-box logic and reads that
    /// release's stored "0"/"1" values into the four boxes.
    /// </summary>
    private void cmbRelease_SelectedIndexChanged(object sender, EventArgs e)
    {
      if (((ComboBox)sender).Focused)
      {
        this.Release.cmbRelease_SelectedIndexChanged((IRelease) this.cmbRelease.SelectedValue);
        if (cmbRelease.SelectedValue is TReleaseInteractiveApplicationSOAP)
        {
          this.chb_SetBatchSave.Visible = true;
          chb_SetBatchSave.Checked = !((IRelease)cmbRelease.SelectedValue).SetBatchSave.Equals("") ? Convert.ToBoolean(Convert.ToInt32(((IRelease)cmbRelease.SelectedValue).SetBatchSave)) : false;

          this.chb_SetPisemnostEC.Visible = true;
          chb_SetPisemnostEC.Checked = !((IRelease)cmbRelease.SelectedValue).SetPisemnostEC.Equals("") ? Convert.ToBoolean(Convert.ToInt32(((IRelease)cmbRelease.SelectedValue).SetPisemnostEC)) : false;

          this.chb_SaveDocumentWithReport.Visible = true;
          chb_SaveDocumentWithReport.Checked = !((IRelease)cmbRelease.SelectedValue).DocumentSaveWithReport.Equals("") ? Convert.ToBoolean(Convert.ToInt32(((IRelease)cmbRelease.SelectedValue).DocumentSaveWithReport)) : false;
          
          this.chb_PuvodOriginal.Visible = true;
          chb_PuvodOriginal.Checked = !((IRelease)cmbRelease.SelectedValue).SetDokumentOriginal.Equals("") ? Convert.ToBoolean(Convert.ToInt32(((IRelease)cmbRelease.SelectedValue).SetDokumentOriginal)) : false;
        }
        else
        {
          this.chb_SetBatchSave.Checked = false;
          this.chb_SetBatchSave.Visible = false;
          this.chb_SetPisemnostEC.Checked = false;
          this.chb_SetPisemnostEC.Visible = false;
          this.chb_SaveDocumentWithReport.Checked = false;
          this.chb_SaveDocumentWithReport.Visible = false;
          this.chb_PuvodOriginal.Checked = false;
          this.chb_PuvodOriginal.Visible = false;
        }
      }
    }
    /// <summary>
    /// Picking "Není" or a separator line (int value 0) snaps back to index 0, so a separator never
    /// stays selected.
    /// </summary>
    private void cmbProfileShortCut_SelectedIndexChanged(object sender, EventArgs e)
    {
      //Aby se neprováděla událost u procedury InitCombos
      if (((ComboBox)sender).Focused)
        if (cmbProfileShortCut.SelectedValue is int && ((int)cmbProfileShortCut.SelectedValue) == 0)
          cmbProfileShortCut.SelectedIndex = 0;
    }
    #endregion Method ComboBoxes events
    #region UserControl vizualize
    /// <summary>
    /// Finds the page by name, ignoring case, and returns null once HideTabPage has removed it.
    /// HideTabPage and ShowTabPage rely on that null.
    /// </summary>
    private TabPage TabPageImageSetting()
    {
      for (int i = 0; i <= this.tbcSettingsView.TabPages.Count - 1; i++)
      {
        if (tbcSettingsView.TabPages[i].Name.ToLower() == "tabsettingsimagepage")
        {
          return tbcSettingsView.TabPages[i];
        }
      }

      return null;
    }
    private TabPage TabPageHotKeysSetting()
    {
      for (int i = 0; i <= this.tbcSettingsView.TabPages.Count - 1; i++)
      {
        if (tbcSettingsView.TabPages[i].Name.ToLower() == "tabhotkeyspage")
        {
          return tbcSettingsView.TabPages[i];
        }
      }

      return null;
    }
    /// <summary>
    /// CheckedChanged also fires on the button that loses its check. Only the focused one, the
    /// button that was clicked, passes the test below.
    /// </summary>
    private void rb1_Profile_CheckedChanged(object sender, EventArgs e)
    {
      try
      {
        if (((RadioButton)sender).Focused)
        {
          this.tabSettingsPage.Text = "Nastavení profilu";
          this.HideTabPage(this.TabPageImageSetting());
          this.HideTabPage(this.TabPageHotKeysSetting());
          this.SetActiveUserControl(null);

          // Taken before InitCombos, because rebinding replaces the combo's items and selection.
          object shortCut = cmbProfileShortCut.SelectedValue;
          this.InitCombos();
          // The combos were just rebound, so the selection is restored by looking up each current
          // key in Settings; the shortcut by the value it had.
          cmbProfileShortCut.SelectedValue = shortCut;
          cmbScanner.SelectedValue = this.Settings.Scaners.GetScanByKey(this.Scanner.Scanner.Key);
          cmbSeparator.SelectedValue = this.Settings.Separates.GetSeparateByKey(this.Separator.Separator.Key);
          cmbRelease.SelectedValue = this.Settings.Releases.GetReleaseByKey(this.Release.LastRelease.Key);

          // In the SOAP branch the boxes are only made visible again. Their checked states are
          // kept, not re-read from the release.
          if (cmbRelease.SelectedValue is TReleaseInteractiveApplicationSOAP)
          {
            this.chb_SetBatchSave.Visible = true;
            this.chb_SetPisemnostEC.Visible = true;
            this.chb_SaveDocumentWithReport.Visible = true;
            this.chb_PuvodOriginal.Visible = true;
          }
          else
          {
            this.chb_SetBatchSave.Visible = false;
            this.chb_SetPisemnostEC.Checked = false;
            this.chb_SaveDocumentWithReport.Checked = false;
            this.chb_PuvodOriginal.Checked = false;
          }
        }
      }
      catch (Exception ex)
      {
        Utils.LogWrite(ex.Message, _cMyClass + MethodBase.GetCurrentMethod().Name);
      }
    }
    private void rb2_Scanner_CheckedChanged(object sender, EventArgs e)
    {
      try
      {
        if (((RadioButton)sender).Focused)
        {
          this.tabSettingsPage.Text = "Nastavení scanneru";
          this.HideTabPage(this.TabPageHotKeysSetting());
          // Shows the image page. ShowTabPage does nothing if that page is already present.
          this.ShowTabPage("Nastavení obrazu", "tabSettingsImagePage");
          Scanner.Dock = System.Windows.Forms.DockStyle.Fill;
          SetActiveUserControl(Scanner);

          this.chb_SetBatchSave.Visible = false;
          this.chb_SetPisemnostEC.Visible = false;
          this.chb_SaveDocumentWithReport.Visible = false;
          this.chb_PuvodOriginal.Visible = false;
        }
      }
      catch (Exception ex)
      {
        Utils.LogWrite(ex.Message, _cMyClass + MethodBase.GetCurrentMethod().Name);
      }
    }
    private void rb3_Separator_CheckedChanged(object sender, EventArgs e)
    {
      try
      {
        if (((RadioButton)sender).Focused)
        {
          this.tabSettingsPage.Text = "Nastavení oddělovače";
          this.HideTabPage(this.TabPageImageSetting());
          this.HideTabPage(this.TabPageHotKeysSetting());
          Separator.Dock = System.Windows.Forms.DockStyle.Fill;
          SetActiveUserControl(Separator);

          this.chb_SetBatchSave.Visible = false;
          this.chb_SetPisemnostEC.Visible = false;
          this.chb_SaveDocumentWithReport.Visible = false;
          this.chb_PuvodOriginal.Visible = false;
        }
      }
      catch (Exception ex)
      {
        Utils.LogWrite(ex.Message, _cMyClass + MethodBase.GetCurrentMethod().Name);
      }

    }
    private void rb4_Release_CheckedChanged(object sender, EventArgs e)
    {
      try
      {
        if (((RadioButton)sender).Focused)
        {
          this.tabSettingsPage.Text = "Nastavení výstupu";
          this.HideTabPage(this.TabPageImageSetting());
          this.HideTabPage(this.TabPageHotKeysSetting());
          Release.Dock = System.Windows.Forms.DockStyle.Fill;
          SetActiveUserControl(Release);

          this.chb_SetBatchSave.Visible = false;
          this.chb_SetPisemnostEC.Visible = false;
          this.chb_SaveDocumentWithReport.Visible = false;
          this.chb_PuvodOriginal.Visible = false;
        }
      }
      catch (Exception ex)
      {
        Utils.LogWrite(ex.Message, _cMyClass + MethodBase.GetCurrentMethod().Name);
      }

    }
    private void rb5_Administration_CheckedChanged(object sender, EventArgs e)
    {
      try
      {
        if (((RadioButton)sender).Focused)
        {
          this.tabSettingsPage.Text = "Administrace";
          // Hiding the image page first matters: ShowTabPage returns at once while that page is
          // present, whatever page it is asked for.
          this.HideTabPage(this.TabPageImageSetting());
          this.HideTabPage(this.TabPageHotKeysSetting());

          this.ShowTabPage("Klávesové zkratky", "tabHotKeysPage");
          Administration.Dock = System.Windows.Forms.DockStyle.Fill;
          SetActiveUserControl(Administration);

          this.chb_SetBatchSave.Visible = false;
          this.chb_SetPisemnostEC.Visible = false;
          this.chb_SaveDocumentWithReport.Visible = false;
          this.chb_PuvodOriginal.Visible = false;
        }
      }
      catch (Exception ex)
      {
        Utils.LogWrite(ex.Message, _cMyClass + MethodBase.GetCurrentMethod().Name);
      }
    }
    /// <summary>
    /// Does nothing for null or for a page already detached, so it can be called repeatedly.
    /// </summary>
    private void HideTabPage(TabPage tp)
    {
      try
      {
        if (tp != null && tbcSettingsView.TabPages.Contains(tp))
          tbcSettingsView.TabPages.Remove(tp);
      }
      catch (Exception ex)
      {
        Utils.LogWrite(ex.Message, _cMyClass + MethodBase.GetCurrentMethod().Name);
      }
    }
    /// <summary>
    /// Nazev is the tab text and pageName the name used for lookup. The early return checks only
    /// for the image page.
    /// </summary>
    private void ShowTabPage(string Nazev, string pageName)
    {
      try
      {
        if(TabPageImageSetting() != null && tbcSettingsView.TabPages.Contains(TabPageImageSetting()))
          return;
        
        // TabPages.Add(key, text) creates a new TabPage whose Name is the key, so the name lookups
        // below find it.
        tbcSettingsView.TabPages.Add(pageName, Nazev);
        switch (pageName.ToLower())
        {
          case "tabsettingsimagepage":
            TabPage imagePage = this.TabPageImageSetting();
            ucImage.Dock = DockStyle.Fill;
            // Adding ucImage to the new page removes it from its former parent, since a control
            // has only one parent.
            imagePage.Controls.Add(ucImage);
            break;
          case "tabhotkeyspage":
            TabPage tpHotkeysSetting = this.TabPageHotKeysSetting();
            ucHotKeys.Dock = DockStyle.Fill;
            tpHotkeysSetting.Controls.Add(this.ucHotKeys);
            break;
        }

        tbcSettingsView.Refresh();
      }
      catch (Exception ex)
      {
        Utils.LogWrite(ex.Message, _cMyClass + MethodBase.GetCurrentMethod().Name);
      }
    }

    /// <summary>
    /// Forwards to ucImage. The form itself never calls this or InitHotKeysSetupControl.
    /// </summary>
    public void InitImageSetupControl(IScan ScanImageSetup)
    {
      ucImage.InitControl(ScanImageSetup);
    }
    public void InitHotKeysSetupControl(ConfigManager Settings)
    {
      this.ucHotKeys.InitControl(Settings);
    }
    /// <summary>
    /// Disables every page except SelectedTabPage. tbcSettingsView_Selecting then cancels any
    /// switch to a disabled page until TabControls_TabPageAction_True enables all pages again.
    /// </summary>
    public void TabControls_TabPageAction()
    {
      foreach (TabPage tp in this.tbcSettingsView.TabPages)
        if (tp != SelectedTabPage)
          tp.Enabled = false;
    }
    public void TabControls_TabPageAction_True()
    {
      foreach (TabPage tp in this.tbcSettingsView.TabPages)
        tp.Enabled = true;
    }
    private void tbcSettingsView_Selecting(object sender, TabControlCancelEventArgs e)
    {
      if (!e.TabPage.Enabled) 
      {
        e.Cancel = true; 
        return; 
      }

      SelectedTabPage = e.TabPage;
    }
    #endregion UserControl vizualize
    #region UserControl Activ
    /// <summary>
    /// Toggles only direct children of the first tab that are UserControl; the other controls on
    /// the page keep their visibility. Null hides all of them. A control passed in that is not on
    /// the page leaves every one hidden.
    /// </summary>
    private void SetActiveUserControl(UserControl activeUserControl)
    {
      foreach (Control c in this.tabSettingsPage.Controls)
      {
        if (c is UserControl)
        {
          if (activeUserControl == null)
            c.Visible = false;
          else
          {
            if (c == activeUserControl)
              c.Visible = true;
            else
              c.Visible = false;
          }
        }
      }
    }
    #endregion UserControl Activ
    #region ...
    /// <summary>
    /// New disables every radio button plus OK and Cancel. Edit enables them. The text-box handlers
    /// in this class change only the radio buttons, never OK or Cancel.
    /// </summary>
    public void SettingsFormAction(CtlSkenovna2.ProfileAkce Akce)
    {
      switch (Akce)
      {
        case CtlSkenovna2.ProfileAkce.New:
          this.rb1_Profile.Enabled = false;
          this.rb2_Scanner.Enabled = false;
          this.rb3_Separator.Enabled = false;
          this.rb4_Release.Enabled = false;
          this.rb5_Administration.Enabled = false;
          this.btnCancel.Enabled = false;
          this.btnOK.Enabled = false;
          break;
        case CtlSkenovna2.ProfileAkce.Edit:
          this.rb1_Profile.Enabled = true;
          this.rb2_Scanner.Enabled = true;
          this.rb3_Separator.Enabled = true;
          this.rb4_Release.Enabled = true;
          this.rb5_Administration.Enabled = true;
          this.btnCancel.Enabled = true;
          this.btnOK.Enabled = true;
          break;
      }
    }
    /// <summary>
    /// Whitespace-only text counts as empty. The method stops at the first empty field, shows a
    /// message and focuses that field.
    /// </summary>
    private bool CorrectField()
    {
      if (txtProfileName.Text.Trim() == "")
      {
        MessageBox.Show("Zadejte prosím název profilu!", "Informace", MessageBoxButtons.OK, MessageBoxIcon.Information);
        txtProfileName.Focus();
        return false;
      }

      if (txtProfileKey.Text.Trim() == "")
      {
        MessageBox.Show("Zadejte prosím klíč profilu!", "Informace", MessageBoxButtons.OK, MessageBoxIcon.Information);
        txtProfileKey.Focus();
        return false;
      }
      return true;
    }
    /// <summary>
    /// Compares the key exactly, case-sensitive and untrimmed, with each profile in Settings. If
    /// the loop throws, the exception is logged and the key is treated as unique.
    /// </summary>
    private bool UniqueProfilKey(string key)
    {
      try
      {
        foreach (ProfileConfig TmpProfile in Settings.Profiles.Values)
        {
          if (TmpProfile.Key == key)
          {
            MessageBox.Show("Profil s klíčem '" + TmpProfile.Key + "' již existuje! Zadejte prosím jiný klíč!", "Informace", MessageBoxButtons.OK, MessageBoxIcon.Information);
            txtProfileKey.Focus();
            return false;
          }
        }
      }
      catch (Exception ex)
      {
        Utils.LogWrite(ex.Message, _cMyClass + MethodBase.GetCurrentMethod().Name);
      }
      return true;
    }
    /// <summary>
    /// An empty path skips the check. A missing directory only shows a message, and nothing is
    /// returned that could stop a save.
    /// </summary>
    private void CorrectLocalDirectory(string Directory)
    {
      try
      {
        if (Directory.Trim() != "" && !System.IO.Directory.Exists(Directory))
        {
          MessageBox.Show("Lokální uložíte neexistuje!", "Informace", MessageBoxButtons.OK, MessageBoxIcon.Information);
        }
      }
      catch (Exception ex)
      {
        Utils.LogWrite(ex.Message, _cMyClass + MethodBase.GetCurrentMethod().Name);
      }
    }
    #endregion
    #region TextEdit events
    /// <summary>
    /// Both text handlers test both boxes, so editing either one re-evaluates the pair. Example:
    /// name "A" and key "  " leave all five radio buttons disabled.
    /// </summary>
    private void txtProfileName_EditValueChanged(object sender, EventArgs e)
    {
      if (txtProfileName.Text.Trim() == "" || txtProfileKey.Text.Trim() == "")
      {
        this.rb1_Profile.Enabled = false;
        this.rb2_Scanner.Enabled = false;
        this.rb3_Separator.Enabled = false;
        this.rb4_Release.Enabled = false;
        this.rb5_Administration.Enabled = false;
      }
      else
      {
        this.rb1_Profile.Enabled = true;
        this.rb2_Scanner.Enabled = true;
        this.rb3_Separator.Enabled = true;
        this.rb4_Release.Enabled = true;
        this.rb5_Administration.Enabled = true;
      }
    }
    
    private void txtProfileKey_EditValueChanged(object sender, EventArgs e)
    {
      if (txtProfileKey.Text.Trim() == "" || txtProfileName.Text.Trim() == "")
      {
        this.rb1_Profile.Enabled = false;
        this.rb2_Scanner.Enabled = false;
        this.rb3_Separator.Enabled = false;
        this.rb4_Release.Enabled = false;
        this.rb5_Administration.Enabled = false;
      }
      else
      {
        this.rb1_Profile.Enabled = true;
        this.rb2_Scanner.Enabled = true;
        this.rb3_Separator.Enabled = true;
        this.rb4_Release.Enabled = true;
        this.rb5_Administration.Enabled = true;
      }
    }
    #endregion
    #region Button click
    /// <summary>
    /// Order: validate the fields, check key uniqueness (New only), copy the fields into Profile,
    /// and add or edit it in Settings. Then store the SOAP flags and save the releases, separator,
    /// scanner, hot keys and administration settings. Any failure returns early or is caught, and
    /// DialogResult stays unset.
    /// </summary>
    private void btnOK_Click(object sender, EventArgs e)
    {
      try
      {
        if (!CorrectField())
          return;

        if (Akce == CtlSkenovna2.ProfileAkce.New && !UniqueProfilKey(txtProfileKey.Text))
          return;

        Profile.Name = txtProfileName.Text;
        Profile.Key = txtProfileKey.Text;
        Profile.TempDir = txtLocalPath.Text;
        Profile.ScanerKey = Scanner.Scanner.Key;
        Profile.SeparateKey = Separator.Separator.Key;
        Profile.ReleaseKey = Release.LastRelease.Key;
        // A string value is a real shortcut. The int 0 of "Není" or a divider becomes null, which
        // InitProfile later reads as "Není".
        Profile.ShortKey = cmbProfileShortCut.SelectedValue is string ? (string)cmbProfileShortCut.SelectedValue : null;
        if (Akce == CtlSkenovna2.ProfileAkce.Edit)
          Settings.EditProfileInConfig(Profile);
        else if (Akce == CtlSkenovna2.ProfileAkce.New)
          Settings.AddProfileToConfig(Profile);

        // The flags are written onto LastRelease before it is saved below, as "1" for checked and
        // "0" for unchecked.
        if (Release.LastRelease is TReleaseInteractiveApplicationSOAP)
        {
          Release.LastRelease.SetBatchSave = Convert.ToString(Convert.ToInt32(chb_SetBatchSave.Checked));
          Release.LastRelease.SetPisemnostEC = Convert.ToString(Convert.ToInt32(chb_SetPisemnostEC.Checked));
          Release.LastRelease.DocumentSaveWithReport = Convert.ToString(Convert.ToInt32(chb_SaveDocumentWithReport.Checked));
          Release.LastRelease.SetDokumentOriginal = Convert.ToString(Convert.ToInt32(chb_PuvodOriginal.Checked));
        }
        // Set for every release type, not only SOAP, on the active profile's output the
        // administration page loaded it from.
        IRelease shownRelease = Settings.Releases.GetReleaseByKey(Settings.Profiles.ActiveProfile.ReleaseKey);
        shownRelease.ShowSentToAthena = Administration.sentToAthenaValue;
        Settings.EditReleaseInConfig(shownRelease);
        // Saved after shownRelease, so if both are the same release this write comes last.
        Settings.EditReleaseInConfig(Release.LastRelease);

        Settings.EditSeparateInConfig(Separator.Separator);
        Settings.EditScanerInConfig(Scanner.Scanner);
        
        // Saved on every OK, whether or not the hot-key or administration page was opened.
        this.ucHotKeys.SaveHotKeys();
        this.Administration.SaveAdministratorSettings();

        // An exact type test, so subclasses of TScanImageControls skip SetScanner. If SetScanner
        // returns false, the dialog stays open, although everything above has already been saved.
        if(Scanner.Scanner.GetType() == typeof(TScanImageControls))
          if (!frmComponents.SetScanner(Scanner.Scanner))
            return;

        Utils.LogWrite("Změny v profilu úspěšně uloženy", _cMyClass + MethodBase.GetCurrentMethod().Name, Logging.LogSeverity.Info);

        // On a modal form this closes the dialog, which then runs frmSettings_FormClosing.
        DialogResult = DialogResult.OK;
      }
      catch (Exception ex)
      {
        Utils.LogWrite(ex.Message, _cMyClass + MethodBase.GetCurrentMethod().Name);
      }
    }
    /// <summary>
    /// Nothing is written to Settings here, so Profile, including the active profile in Edit mode,
    /// keeps its old values. The button's DialogResult of Cancel is returned to the caller.
    /// </summary>
    private void btnCancel_Click(object sender, EventArgs e)
    {
      try
      {
        Utils.StartWork();
        Utils.LogWrite("Změny v profilu byly stornovány", _cMyClass + MethodBase.GetCurrentMethod().Name, Logging.LogSeverity.Info);
        Utils.EndWork();
        Close();
      }
      catch (Exception ex)
      {
        Utils.LogWrite(ex.Message, _cMyClass + MethodBase.GetCurrentMethod().Name);
      }
    }
    /// <summary>
    /// If the dialog is cancelled, the path box keeps its text.
    /// </summary>
    private void btnSetLocalStorage_Click(object sender, EventArgs e)
    {
      try
      {
        FolderBrowserDialog fd = new FolderBrowserDialog();
        if (fd.ShowDialog(this) == System.Windows.Forms.DialogResult.OK)
        {
          txtLocalPath.Text = fd.SelectedPath;
        }

      }
      catch (Exception ex)
      {
        Utils.LogWrite(ex.Message, _cMyClass + MethodBase.GetCurrentMethod().Name);
      }
    }
    #endregion
    #endregion Events

    #region Windows Form Designer generated code
    /// <summary>
    /// Disposes the designer's component container, then the form itself.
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
    /// rb1_Profile starts checked. The four user controls sit small on the first tab, and the radio
    /// handlers dock the chosen one to Fill.
    /// </summary>
    private void InitializeComponent()
    {
      this.components = new Container();
      this.panSeznam = new Panel();
      this.rb3_Separator = new RadioButton();
      this.rb5_Administration = new RadioButton();
      this.rb4_Release = new RadioButton();
      this.rb2_Scanner = new RadioButton();
      this.rb1_Profile = new RadioButton();
      this.panNastaveni = new Panel();
      this.tbcSettingsView = new TabControl();
      this.tabSettingsPage = new TabPage();
      this.chb_SetPisemnostEC = new CheckBox();
      this.chb_SaveDocumentWithReport = new CheckBox();
      this.Administration = new ucAdministration();
      this.Release = new ucReleaseKey();
      this.Separator = new ucSeparator();
      this.Scanner = new ucScanner();
      this.panComboRelease = new PanelControl();
      this.cmbRelease = new ComboBox();
      this.panComboSeparators = new PanelControl();
      this.cmbSeparator = new ComboBox();
      this.panComboScanners = new PanelControl();
      this.cmbScanner = new scComboBox(this.components);
      this.lblProfileName = new LabelControl();
      this.lblRelease = new LabelControl();
      this.txtProfileName = new TextEdit();
      this.lblSeparator = new LabelControl();
      this.lblProfileKey = new LabelControl();
      this.lblScanner = new LabelControl();
      this.txtProfileKey = new TextEdit();
      this.txtLocalPath = new TextEdit();
      this.lblLocalPath = new LabelControl();
      this.btnSetLocalStorage = new SimpleButton();
      this.panProfileShortCut = new PanelControl();
      this.cmbProfileShortCut = new scComboBox(this.components);
      this.lblProfileShortCut = new Label();
      this.panelControl1 = new PanelControl();
      this.chb_SetBatchSave = new CheckBox();
      this.tabSettingsImagePage = new TabPage();
      this.ucImage = new ucImage();
      this.tabHotKeysPage = new TabPage();
      this.ucHotKeys = new ucHotKeys();
      this.btnOK = new Button();
      this.btnCancel = new Button();
      this.chb_PuvodOriginal = new CheckBox();
      this.panSeznam.SuspendLayout();
      this.panNastaveni.SuspendLayout();
      this.tbcSettingsView.SuspendLayout();
      this.tabSettingsPage.SuspendLayout();
      ((ISupportInitialize)(this.panComboRelease)).BeginInit();
      this.panComboRelease.SuspendLayout();
      ((ISupportInitialize)(this.panComboSeparators)).BeginInit();
      this.panComboSeparators.SuspendLayout();
      ((ISupportInitialize)(this.panComboScanners)).BeginInit();
      this.panComboScanners.SuspendLayout();
      ((ISupportInitialize)(this.txtProfileName.Properties)).BeginInit();
      ((ISupportInitialize)(this.txtProfileKey.Properties)).BeginInit();
      ((ISupportInitialize)(this.txtLocalPath.Properties)).BeginInit();
      ((ISupportInitialize)(this.panProfileShortCut)).BeginInit();
      this.panProfileShortCut.SuspendLayout();
      ((ISupportInitialize)(this.panelControl1)).BeginInit();
      this.panelControl1.SuspendLayout();
      this.tabSettingsImagePage.SuspendLayout();
      this.tabHotKeysPage.SuspendLayout();
      this.SuspendLayout();
      // 
      // panSeznam
      // 
      this.panSeznam.BorderStyle = BorderStyle.FixedSingle;
      this.panSeznam.Controls.Add(this.rb3_Separator);
      this.panSeznam.Controls.Add(this.rb5_Administration);
      this.panSeznam.Controls.Add(this.rb4_Release);
      this.panSeznam.Controls.Add(this.rb2_Scanner);
      this.panSeznam.Controls.Add(this.rb1_Profile);
      this.panSeznam.Location = new Point(3, 3);
      this.panSeznam.Name = "panSeznam";
      this.panSeznam.Size = new Size(123, 338);
      this.panSeznam.TabIndex = 0;
      // 
      // rb3_Separator
      // 
      this.rb3_Separator.Appearance = Appearance.Button;
      this.rb3_Separator.BackColor = Color.White;
      this.rb3_Separator.Cursor = Cursors.Hand;
      this.rb3_Separator.FlatAppearance.BorderColor = Color.LightGray;
      this.rb3_Separator.FlatAppearance.CheckedBackColor = Color.FromArgb(205, 225, 255);
      this.rb3_Separator.FlatAppearance.MouseDownBackColor = Color.FromArgb(200, 220, 250);
      this.rb3_Separator.FlatAppearance.MouseOverBackColor = Color.FromArgb(245, 250, 255);
      this.rb3_Separator.FlatStyle = FlatStyle.Flat;
      this.rb3_Separator.Location = new Point(3, 77);
      this.rb3_Separator.Name = "rb3_Separator";
      this.rb3_Separator.Size = new Size(114, 35);
      this.rb3_Separator.TabIndex = 4;
      this.rb3_Separator.Text = "Oddělovač";
      this.rb3_Separator.TextAlign = ContentAlignment.MiddleCenter;
      this.rb3_Separator.UseVisualStyleBackColor = false;
      this.rb3_Separator.CheckedChanged += new EventHandler(this.rb3_Separator_CheckedChanged);
      // 
      // rb5_Administration
      // 
      this.rb5_Administration.Appearance = Appearance.Button;
      this.rb5_Administration.BackColor = Color.White;
      this.rb5_Administration.Cursor = Cursors.Hand;
      this.rb5_Administration.FlatAppearance.BorderColor = Color.LightGray;
      this.rb5_Administration.FlatAppearance.CheckedBackColor = Color.FromArgb(205, 225, 255);
      this.rb5_Administration.FlatAppearance.MouseDownBackColor = Color.FromArgb(200, 220, 250);
      this.rb5_Administration.FlatAppearance.MouseOverBackColor = Color.FromArgb(245, 250, 255);
      this.rb5_Administration.FlatStyle = FlatStyle.Flat;
      this.rb5_Administration.Location = new Point(3, 151);
      this.rb5_Administration.Name = "rb5_Administration";
      this.rb5_Administration.Size = new Size(114, 35);
      this.rb5_Administration.TabIndex = 3;
      this.rb5_Administration.Text = "Administrace";
      this.rb5_Administration.TextAlign = ContentAlignment.MiddleCenter;
      this.rb5_Administration.UseVisualStyleBackColor = false;
      this.rb5_Administration.CheckedChanged += new EventHandler(this.rb5_Administration_CheckedChanged);
      // 
      // rb4_Release
      // 
      this.rb4_Release.Appearance = Appearance.Button;
      this.rb4_Release.BackColor = Color.White;
      this.rb4_Release.Cursor = Cursors.Hand;
      this.rb4_Release.FlatAppearance.BorderColor = Color.LightGray;
      this.rb4_Release.FlatAppearance.CheckedBackColor = Color.FromArgb(205, 225, 255);
      this.rb4_Release.FlatAppearance.MouseDownBackColor = Color.FromArgb(200, 220, 250);
      this.rb4_Release.FlatAppearance.MouseOverBackColor = Color.FromArgb(245, 250, 255);
      this.rb4_Release.FlatStyle = FlatStyle.Flat;
      this.rb4_Release.Location = new Point(4, 114);
      this.rb4_Release.Name = "rb4_Release";
      this.rb4_Release.Size = new Size(114, 35);
      this.rb4_Release.TabIndex = 2;
      this.rb4_Release.Text = "Výstup";
      this.rb4_Release.TextAlign = ContentAlignment.MiddleCenter;
      this.rb4_Release.UseVisualStyleBackColor = false;
      this.rb4_Release.CheckedChanged += new EventHandler(this.rb4_Release_CheckedChanged);
      // 
      // rb2_Scanner
      // 
      this.rb2_Scanner.Appearance = Appearance.Button;
      this.rb2_Scanner.BackColor = Color.White;
      this.rb2_Scanner.Cursor = Cursors.Hand;
      this.rb2_Scanner.FlatAppearance.BorderColor = Color.LightGray;
      this.rb2_Scanner.FlatAppearance.CheckedBackColor = Color.FromArgb(205, 225, 255);
      this.rb2_Scanner.FlatAppearance.MouseDownBackColor = Color.FromArgb(200, 220, 250);
      this.rb2_Scanner.FlatAppearance.MouseOverBackColor = Color.FromArgb(245, 250, 255);
      this.rb2_Scanner.FlatStyle = FlatStyle.Flat;
      this.rb2_Scanner.Location = new Point(3, 40);
      this.rb2_Scanner.Name = "rb2_Scanner";
      this.rb2_Scanner.Size = new Size(114, 35);
      this.rb2_Scanner.TabIndex = 1;
      this.rb2_Scanner.Text = "Scanner | Obraz";
      this.rb2_Scanner.TextAlign = ContentAlignment.MiddleCenter;
      this.rb2_Scanner.UseVisualStyleBackColor = false;
      this.rb2_Scanner.CheckedChanged += new EventHandler(this.rb2_Scanner_CheckedChanged);
      // 
      // rb1_Profile
      // 
      this.rb1_Profile.Appearance = Appearance.Button;
      this.rb1_Profile.BackColor = Color.White;
      this.rb1_Profile.Checked = true;
      this.rb1_Profile.Cursor = Cursors.Hand;
      this.rb1_Profile.FlatAppearance.BorderColor = Color.LightGray;
      this.rb1_Profile.FlatAppearance.CheckedBackColor = Color.FromArgb(205, 225, 255);
      this.rb1_Profile.FlatAppearance.MouseDownBackColor = Color.FromArgb(200, 220, 250);
      this.rb1_Profile.FlatAppearance.MouseOverBackColor = Color.FromArgb(245, 250, 255);
      this.rb1_Profile.FlatStyle = FlatStyle.Flat;
      this.rb1_Profile.Location = new Point(3, 3);
      this.rb1_Profile.Name = "rb1_Profile";
      this.rb1_Profile.Size = new Size(114, 35);
      this.rb1_Profile.TabIndex = 0;
      this.rb1_Profile.TabStop = true;
      this.rb1_Profile.Text = "Profil";
      this.rb1_Profile.TextAlign = ContentAlignment.MiddleCenter;
      this.rb1_Profile.UseVisualStyleBackColor = false;
      this.rb1_Profile.CheckedChanged += new EventHandler(this.rb1_Profile_CheckedChanged);
      // 
      // panNastaveni
      // 
      this.panNastaveni.BorderStyle = BorderStyle.FixedSingle;
      this.panNastaveni.Controls.Add(this.tbcSettingsView);
      this.panNastaveni.Location = new Point(132, 3);
      this.panNastaveni.Name = "panNastaveni";
      this.panNastaveni.Size = new Size(377, 338);
      this.panNastaveni.TabIndex = 1;
      // 
      // tbcSettingsView
      // 
      this.tbcSettingsView.Controls.Add(this.tabSettingsPage);
      this.tbcSettingsView.Controls.Add(this.tabSettingsImagePage);
      this.tbcSettingsView.Controls.Add(this.tabHotKeysPage);
      this.tbcSettingsView.Location = new Point(4, 3);
      this.tbcSettingsView.Name = "tbcSettingsView";
      this.tbcSettingsView.SelectedIndex = 0;
      this.tbcSettingsView.Size = new Size(368, 330);
      this.tbcSettingsView.TabIndex = 0;
      this.tbcSettingsView.Selecting += new TabControlCancelEventHandler(this.tbcSettingsView_Selecting);
      // 
      // tabSettingsPage
      // 
      this.tabSettingsPage.BackColor = Color.Snow;
      this.tabSettingsPage.Controls.Add(this.chb_SetPisemnostEC);
      this.tabSettingsPage.Controls.Add(this.chb_SaveDocumentWithReport);
      this.tabSettingsPage.Controls.Add(this.Administration);
      this.tabSettingsPage.Controls.Add(this.Release);
      this.tabSettingsPage.Controls.Add(this.Separator);
      this.tabSettingsPage.Controls.Add(this.Scanner);
      this.tabSettingsPage.Controls.Add(this.panComboRelease);
      this.tabSettingsPage.Controls.Add(this.panComboSeparators);
      this.tabSettingsPage.Controls.Add(this.panComboScanners);
      this.tabSettingsPage.Controls.Add(this.lblProfileName);
      this.tabSettingsPage.Controls.Add(this.lblRelease);
      this.tabSettingsPage.Controls.Add(this.txtProfileName);
      this.tabSettingsPage.Controls.Add(this.lblSeparator);
      this.tabSettingsPage.Controls.Add(this.lblProfileKey);
      this.tabSettingsPage.Controls.Add(this.lblScanner);
      this.tabSettingsPage.Controls.Add(this.txtProfileKey);
      this.tabSettingsPage.Controls.Add(this.txtLocalPath);
      this.tabSettingsPage.Controls.Add(this.lblLocalPath);
      this.tabSettingsPage.Controls.Add(this.btnSetLocalStorage);
      this.tabSettingsPage.Controls.Add(this.panProfileShortCut);
      this.tabSettingsPage.Controls.Add(this.lblProfileShortCut);
      this.tabSettingsPage.Controls.Add(this.panelControl1);
      this.tabSettingsPage.Location = new Point(4, 22);
      this.tabSettingsPage.Name = "tabSettingsPage";
      this.tabSettingsPage.Padding = new Padding(3);
      this.tabSettingsPage.Size = new Size(360, 304);
      this.tabSettingsPage.TabIndex = 0;
      this.tabSettingsPage.Text = "Nastavení profilu";
      this.tabSettingsPage.UseVisualStyleBackColor = true;
      // 
      // chb_SetPisemnostEC
      // 
      this.chb_SetPisemnostEC.AutoSize = true;
      this.chb_SetPisemnostEC.Location = new Point(109, 243);
      this.chb_SetPisemnostEC.Name = "chb_SetPisemnostEC";
      this.chb_SetPisemnostEC.Size = new Size(131, 17);
      this.chb_SetPisemnostEC.TabIndex = 15;
      this.chb_SetPisemnostEC.Text = "Zadat evidenční číslo";
      this.chb_SetPisemnostEC.UseVisualStyleBackColor = true;
      // 
      // chb_SaveDocumentWithReport
      // 
      this.chb_SaveDocumentWithReport.AutoSize = true;
      this.chb_SaveDocumentWithReport.Location = new Point(109, 261);
      this.chb_SaveDocumentWithReport.Name = "chb_SaveDocumentWithReport";
      this.chb_SaveDocumentWithReport.Size = new Size(167, 17);
      this.chb_SaveDocumentWithReport.TabIndex = 16;
      this.chb_SaveDocumentWithReport.Text = "Uložit s protokolem o převodu";
      this.chb_SaveDocumentWithReport.UseVisualStyleBackColor = true;
      // 
      // Administration
      // 
      this.Administration.Location = new Point(19, 225);
      this.Administration.Name = "Administration";
      this.Administration.Size = new Size(84, 38);
      this.Administration.TabIndex = 20;
      // 
      // Release
      // 
      this.Release.Location = new Point(131, 287);
      this.Release.Name = "Release";
      this.Release.Size = new Size(105, 38);
      this.Release.TabIndex = 18;
      // 
      // Separator
      // 
      this.Separator.Location = new Point(243, 289);
      this.Separator.Name = "Separator";
      this.Separator.Size = new Size(111, 38);
      this.Separator.TabIndex = 19;
      this.Separator.Visible = false;
      // 
      // Scanner
      // 
      this.Scanner.Location = new Point(3, 288);
      this.Scanner.Name = "Scanner";
      this.Scanner.Size = new Size(122, 38);
      this.Scanner.TabIndex = 17;
      // 
      // panComboRelease
      // 
      this.panComboRelease.Controls.Add(this.cmbRelease);
      this.panComboRelease.Location = new Point(108, 198);
      this.panComboRelease.LookAndFeel.SkinName = "Black";
      this.panComboRelease.Name = "panComboRelease";
      this.panComboRelease.Size = new Size(234, 23);
      this.panComboRelease.TabIndex = 14;
      // 
      // cmbRelease
      // 
      this.cmbRelease.FlatStyle = FlatStyle.Flat;
      this.cmbRelease.FormattingEnabled = true;
      this.cmbRelease.Location = new Point(1, 1);
      this.cmbRelease.Name = "cmbRelease";
      this.cmbRelease.Size = new Size(232, 21);
      this.cmbRelease.TabIndex = 0;
      this.cmbRelease.SelectedIndexChanged += new EventHandler(this.cmbRelease_SelectedIndexChanged);
      // 
      // panComboSeparators
      // 
      this.panComboSeparators.Controls.Add(this.cmbSeparator);
      this.panComboSeparators.Location = new Point(108, 167);
      this.panComboSeparators.LookAndFeel.SkinName = "Black";
      this.panComboSeparators.Name = "panComboSeparators";
      this.panComboSeparators.Size = new Size(234, 23);
      this.panComboSeparators.TabIndex = 12;
      // 
      // cmbSeparator
      // 
      this.cmbSeparator.DropDownStyle = ComboBoxStyle.DropDownList;
      this.cmbSeparator.FlatStyle = FlatStyle.Flat;
      this.cmbSeparator.FormattingEnabled = true;
      this.cmbSeparator.Location = new Point(1, 1);
      this.cmbSeparator.Name = "cmbSeparator";
      this.cmbSeparator.Size = new Size(232, 21);
      this.cmbSeparator.TabIndex = 0;
      this.cmbSeparator.SelectedIndexChanged += new EventHandler(this.cmbSeparator_SelectedIndexChanged);
      // 
      // panComboScanners
      // 
      this.panComboScanners.Controls.Add(this.cmbScanner);
      this.panComboScanners.Location = new Point(108, 137);
      this.panComboScanners.LookAndFeel.SkinName = "Black";
      this.panComboScanners.Name = "panComboScanners";
      this.panComboScanners.Size = new Size(234, 23);
      this.panComboScanners.TabIndex = 10;
      // 
      // cmbScanner
      // 
      this.cmbScanner.DropDownStyle = ComboBoxStyle.DropDownList;
      this.cmbScanner.FlatStyle = FlatStyle.Flat;
      this.cmbScanner.Font = new Font("Microsoft Sans Serif", 8.25F);
      this.cmbScanner.FormattingEnabled = true;
      this.cmbScanner.Location = new Point(1, 1);
      this.cmbScanner.Name = "cmbScanner";
      this.cmbScanner.Size = new Size(232, 21);
      this.cmbScanner.Style = scComboBox.eStyle.Border;
      this.cmbScanner.TabIndex = 0;
      this.cmbScanner.SelectedIndexChanged += new EventHandler(this.cmbScanner_SelectedIndexChanged);
      // 
      // lblProfileName
      // 
      this.lblProfileName.Location = new Point(18, 25);
      this.lblProfileName.Name = "lblProfileName";
      this.lblProfileName.Size = new Size(67, 13);
      this.lblProfileName.TabIndex = 0;
      this.lblProfileName.Text = "Název profilu:";
      // 
      // lblRelease
      // 
      this.lblRelease.Location = new Point(18, 202);
      this.lblRelease.Name = "lblRelease";
      this.lblRelease.Size = new Size(37, 13);
      this.lblRelease.TabIndex = 13;
      this.lblRelease.Text = "Výstup:";
      // 
      // txtProfileName
      // 
      this.txtProfileName.Location = new Point(108, 22);
      this.txtProfileName.Name = "txtProfileName";
      this.txtProfileName.Size = new Size(234, 20);
      this.txtProfileName.TabIndex = 1;
      this.txtProfileName.EditValueChanged += new EventHandler(this.txtProfileName_EditValueChanged);
      // 
      // lblSeparator
      // 
      this.lblSeparator.Location = new Point(18, 171);
      this.lblSeparator.Name = "lblSeparator";
      this.lblSeparator.Size = new Size(55, 13);
      this.lblSeparator.TabIndex = 11;
      this.lblSeparator.Text = "Oddělovač:";
      // 
      // lblProfileKey
      // 
      this.lblProfileKey.Location = new Point(18, 53);
      this.lblProfileKey.Name = "lblProfileKey";
      this.lblProfileKey.Size = new Size(52, 13);
      this.lblProfileKey.TabIndex = 2;
      this.lblProfileKey.Text = "Klíč profilu:";
      // 
      // lblScanner
      // 
      this.lblScanner.Location = new Point(18, 141);
      this.lblScanner.Name = "lblScanner";
      this.lblScanner.Size = new Size(43, 13);
      this.lblScanner.TabIndex = 9;
      this.lblScanner.Text = "Scanner:";
      // 
      // txtProfileKey
      // 
      this.txtProfileKey.Location = new Point(108, 50);
      this.txtProfileKey.Name = "txtProfileKey";
      this.txtProfileKey.Size = new Size(234, 20);
      this.txtProfileKey.TabIndex = 3;
      this.txtProfileKey.EditValueChanged += new EventHandler(this.txtProfileKey_EditValueChanged);
      // 
      // txtLocalPath
      // 
      this.txtLocalPath.Location = new Point(108, 109);
      this.txtLocalPath.Name = "txtLocalPath";
      this.txtLocalPath.Size = new Size(210, 20);
      this.txtLocalPath.TabIndex = 7;
      // 
      // lblLocalPath
      // 
      this.lblLocalPath.Location = new Point(18, 112);
      this.lblLocalPath.Name = "lblLocalPath";
      this.lblLocalPath.Size = new Size(75, 13);
      this.lblLocalPath.TabIndex = 6;
      this.lblLocalPath.Text = "Lokální úložiště:";
      // 
      // btnSetLocalStorage
      // 
      this.btnSetLocalStorage.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.Flat;
      this.btnSetLocalStorage.Location = new Point(320, 108);
      this.btnSetLocalStorage.Name = "btnSetLocalStorage";
      this.btnSetLocalStorage.Size = new Size(22, 22);
      this.btnSetLocalStorage.TabIndex = 8;
      this.btnSetLocalStorage.Text = "...";
      this.btnSetLocalStorage.Click += new EventHandler(this.btnSetLocalStorage_Click);
      // 
      // panProfileShortCut
      // 
      this.panProfileShortCut.Controls.Add(this.cmbProfileShortCut);
      this.panProfileShortCut.Location = new Point(108, 78);
      this.panProfileShortCut.LookAndFeel.SkinName = "Black";
      this.panProfileShortCut.Name = "panProfileShortCut";
      this.panProfileShortCut.Size = new Size(234, 23);
      this.panProfileShortCut.TabIndex = 5;
      // 
      // cmbProfileShortCut
      // 
      this.cmbProfileShortCut.DropDownHeight = 120;
      this.cmbProfileShortCut.DropDownStyle = ComboBoxStyle.DropDownList;
      this.cmbProfileShortCut.FlatStyle = FlatStyle.Flat;
      this.cmbProfileShortCut.Font = new Font("Microsoft Sans Serif", 8.25F);
      this.cmbProfileShortCut.FormattingEnabled = true;
      this.cmbProfileShortCut.IntegralHeight = false;
      this.cmbProfileShortCut.Location = new Point(1, 1);
      this.cmbProfileShortCut.Name = "cmbProfileShortCut";
      this.cmbProfileShortCut.Size = new Size(231, 21);
      this.cmbProfileShortCut.Style = scComboBox.eStyle.Border;
      this.cmbProfileShortCut.TabIndex = 0;
      this.cmbProfileShortCut.SelectedIndexChanged += new EventHandler(this.cmbProfileShortCut_SelectedIndexChanged);
      // 
      // lblProfileShortCut
      // 
      this.lblProfileShortCut.AutoSize = true;
      this.lblProfileShortCut.Location = new Point(15, 81);
      this.lblProfileShortCut.Name = "lblProfileShortCut";
      this.lblProfileShortCut.Size = new Size(78, 13);
      this.lblProfileShortCut.TabIndex = 4;
      this.lblProfileShortCut.Text = "Zkratka profilu:";
      // 
      // panelControl1
      // 
      this.panelControl1.Controls.Add(this.chb_PuvodOriginal);
      this.panelControl1.Controls.Add(this.chb_SetBatchSave);
      this.panelControl1.Dock = DockStyle.Fill;
      this.panelControl1.Location = new Point(3, 3);
      this.panelControl1.Name = "panelControl1";
      this.panelControl1.Size = new Size(354, 298);
      this.panelControl1.TabIndex = 21;
      // 
      // chb_SetBatchSave
      // 
      this.chb_SetBatchSave.AutoSize = true;
      this.chb_SetBatchSave.Location = new Point(106, 222);
      this.chb_SetBatchSave.Name = "chb_SetBatchSave";
      this.chb_SetBatchSave.Size = new Size(163, 17);
      this.chb_SetBatchSave.TabIndex = 0;
      this.chb_SetBatchSave.Text = "Dokumenty ukládat dávkově";
      this.chb_SetBatchSave.UseVisualStyleBackColor = true;
      // 
      // tabSettingsImagePage
      // 
      this.tabSettingsImagePage.BackColor = Color.Snow;
      this.tabSettingsImagePage.Controls.Add(this.ucImage);
      this.tabSettingsImagePage.Location = new Point(4, 22);
      this.tabSettingsImagePage.Name = "tabSettingsImagePage";
      this.tabSettingsImagePage.Size = new Size(360, 304);
      this.tabSettingsImagePage.TabIndex = 1;
      this.tabSettingsImagePage.Text = "Nastavení obrazu";
      this.tabSettingsImagePage.UseVisualStyleBackColor = true;
      // 
      // ucImage
      // 
      this.ucImage.Location = new Point(0, 15);
      this.ucImage.Name = "ucImage";
      this.ucImage.Size = new Size(343, 289);
      this.ucImage.TabIndex = 0;
      // 
      // tabHotKeysPage
      // 
      this.tabHotKeysPage.Controls.Add(this.ucHotKeys);
      this.tabHotKeysPage.Location = new Point(4, 22);
      this.tabHotKeysPage.Name = "tabHotKeysPage";
      this.tabHotKeysPage.Padding = new Padding(3);
      this.tabHotKeysPage.Size = new Size(360, 304);
      this.tabHotKeysPage.TabIndex = 2;
      this.tabHotKeysPage.Text = "Klávesové zkratky";
      this.tabHotKeysPage.UseVisualStyleBackColor = true;
      // 
      // ucHotKeys
      // 
      this.ucHotKeys.Location = new Point(6, 6);
      this.ucHotKeys.Name = "ucHotKeys";
      this.ucHotKeys.Size = new Size(348, 292);
      this.ucHotKeys.TabIndex = 0;
      // 
      // btnOK
      // 
      this.btnOK.Location = new Point(342, 350);
      this.btnOK.Name = "btnOK";
      this.btnOK.Size = new Size(75, 25);
      this.btnOK.TabIndex = 1;
      this.btnOK.Text = "OK";
      this.btnOK.UseVisualStyleBackColor = true;
      this.btnOK.Click += new EventHandler(this.btnOK_Click);
      // 
      // btnCancel
      // 
      this.btnCancel.DialogResult = DialogResult.Cancel;
      this.btnCancel.Location = new Point(423, 350);
      this.btnCancel.Name = "btnCancel";
      this.btnCancel.Size = new Size(75, 25);
      this.btnCancel.TabIndex = 2;
      this.btnCancel.Text = "Storno";
      this.btnCancel.UseVisualStyleBackColor = true;
      this.btnCancel.Click += new EventHandler(this.btnCancel_Click);
      // 
      // chb_PuvodOriginal
      // 
      this.chb_PuvodOriginal.AutoSize = true;
      this.chb_PuvodOriginal.Location = new Point(106, 278);
      this.chb_PuvodOriginal.Name = "chb_PuvodOriginal";
      this.chb_PuvodOriginal.Size = new Size(116, 17);
      this.chb_PuvodOriginal.TabIndex = 22;
      this.chb_PuvodOriginal.Text = "Původ jako originál";
      this.chb_PuvodOriginal.UseVisualStyleBackColor = true;
      // 
      // frmSettings
      // 
      this.AutoScaleDimensions = new SizeF(6F, 13F);
      this.AutoScaleMode = AutoScaleMode.Font;
      this.CancelButton = this.btnCancel;
      this.ClientSize = new Size(513, 385);
      this.Controls.Add(this.btnCancel);
      this.Controls.Add(this.btnOK);
      this.Controls.Add(this.panNastaveni);
      this.Controls.Add(this.panSeznam);
      this.FormBorderStyle = FormBorderStyle.FixedDialog;
      this.MaximizeBox = false;
      this.MinimizeBox = false;
      this.Name = "frmSettings";
      this.ShowIcon = false;
      this.ShowInTaskbar = false;
      this.StartPosition = FormStartPosition.CenterScreen;
      this.Text = "Nastavení";
      this.FormClosing += new FormClosingEventHandler(this.frmSettings_FormClosing);
      this.Load += new EventHandler(this.frmSettings_Load);
      this.panSeznam.ResumeLayout(false);
      this.panNastaveni.ResumeLayout(false);
      this.tbcSettingsView.ResumeLayout(false);
      this.tabSettingsPage.ResumeLayout(false);
      this.tabSettingsPage.PerformLayout();
      ((ISupportInitialize)(this.panComboRelease)).EndInit();
      this.panComboRelease.ResumeLayout(false);
      ((ISupportInitialize)(this.panComboSeparators)).EndInit();
      this.panComboSeparators.ResumeLayout(false);
      ((ISupportInitialize)(this.panComboScanners)).EndInit();
      this.panComboScanners.ResumeLayout(false);
      ((ISupportInitialize)(this.txtProfileName.Properties)).EndInit();
      ((ISupportInitialize)(this.txtProfileKey.Properties)).EndInit();
      ((ISupportInitialize)(this.txtLocalPath.Properties)).EndInit();
      ((ISupportInitialize)(this.panProfileShortCut)).EndInit();
      this.panProfileShortCut.ResumeLayout(false);
      ((ISupportInitialize)(this.panelControl1)).EndInit();
      this.panelControl1.ResumeLayout(false);
      this.panelControl1.PerformLayout();
      this.tabSettingsImagePage.ResumeLayout(false);
      this.tabHotKeysPage.ResumeLayout(false);
      this.ResumeLayout(false);
    }
    #endregion Windows Form Designer generated code
  }
}
