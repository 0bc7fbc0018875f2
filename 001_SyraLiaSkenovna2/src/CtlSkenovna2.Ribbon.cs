/*
 * Builds the ribbon page for the scanning control and handles its profile, window-layout and
 * zoom-scale items. CreateMenu registers one page with five groups and wires each item to a click
 * handler. It keeps some items in fields (ddb_Profiles, cmb_Scale, ddb_Windows and the scanning
 * buttons) so other methods can update them later. Scanning-group captions, tooltip titles and
 * shortcuts start from built-in defaults, which GetButtonSettings can replace with admin settings.
 * Choosing a profile switches and reloads xmlConfig, re-reads the scanner and release, and calls
 * buttonSelectChange_Click to refresh state. Most methods catch exceptions and only log the
 * message, so a failure part-way leaves the work done so far in place.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;


using SyraLia.Skenovna2.Properties;
using SyraLia.Skenovna2.SkenovnaCon;
using SyraLia.Skenovna2;

using DevExpress.XtraBars.Docking;
using DevExpress.Utils;
using DevExpress.XtraEditors;
using Aspose.BarCode;


namespace SyraLia.Skenovna2
{
    public partial class CtlSkenovna2 : UserControl
    {
        #region EventHandlers

        #region AACMenu

        /// <summary>
        /// Builds the page, its groups and their items in one try block. The page is registered
        /// with AACMenu.Instance before any item exists, so an exception part-way leaves a
        /// registered page whose later groups are empty. Each scanning-group button passes its
        /// defaults through GetButtonSettings before the button is created, so admin overrides
        /// reach the caption, tooltip title and shortcut.
        /// </summary>
        public void CreateMenu()
        {
            try
            {
                Utils.LogWrite("Zakládání hlavního menu (Ribbon)...", "CtlSkenovna2.CreateMenu", Logging.LogSeverity.Debug);
                // The page is added to the shared menu instance straight away, and the groups are
                // filled afterwards through the references kept in the locals below.
                AACMenuPage MenuPage = new AACMenuPage("Skenovna");
                AACMenu.Instance.MenuPages.Add(MenuPage);

                AACMenuPageGroup ScanningGroup = new AACMenuPageGroup("Skenování");
                AACMenuPageGroup ProfilesGroup = new AACMenuPageGroup("Profily");
                AACMenuPageGroup EditingGroup = new AACMenuPageGroup("Editování");
                AACMenuPageGroup ZoomGroup = new AACMenuPageGroup("Lupa");
                AACMenuPageGroup HelpGroup = new AACMenuPageGroup("Nápověda");

                MenuPage.MenuPageGroups.AddRange(new AACMenuPageGroup[] { ScanningGroup, ProfilesGroup, EditingGroup, ZoomGroup, HelpGroup });

                // This button gets no caption and no group here; its only setup is the
                // buttonSelectChange_Click handler, which the profile handlers below also call
                // directly.
                btn_ButtonSelectChange = new AACMenuItemButton();
                btn_ButtonSelectChange.MenuItemClick += new AACMenuItemButton.MenuItemClickEventHandler(buttonSelectChange_Click);

                // These defaults hold the lookup name, caption, tooltip title and hotkey text;
                // GetButtonSettings replaces them when the admin settings contain an entry under
                // the same name.
                TButtonSettings DefaultButtonSettingsbtnClearAll = new TButtonSettings("btnClearAll", "Vyčistit", "Vyčistit obsah (F2)", "F2");
                DefaultButtonSettingsbtnClearAll = GetButtonSettings(DefaultButtonSettingsbtnClearAll);
                btn_ClearAll = new AACMenuItemButton(DefaultButtonSettingsbtnClearAll.DisplayName);
                AACMenuSuperTip SuperTipClearAll = new AACMenuSuperTip();
                SuperTipClearAll.IsFooterSeparator = false;
                SuperTipClearAll.Title = DefaultButtonSettingsbtnClearAll.Title;
                btn_ClearAll.Icon = Resources.ico_File;
                btn_ClearAll.SuperTip = SuperTipClearAll;
                btn_ClearAll.UseLargeImage = true;
                btn_ClearAll.IsStartNewGroup = true;
                // Converts the hotkey text into a Keys value: spaces are removed, '+' becomes ',',
                // and "Ctrl" becomes "Control", because Enum.Parse combines comma-separated names
                // of a flags enum. "F2" parses straight to Keys.F2. An unparsable string throws
                // and ends CreateMenu through the catch.
                btn_ClearAll.ItemShortcut = (System.Windows.Forms.Keys)Enum.Parse(typeof(System.Windows.Forms.Keys), DefaultButtonSettingsbtnClearAll.HotKey.Replace(" ", "").Replace("+", ",").Replace("Ctrl", "Control"));
                btn_ClearAll.MenuItemClick += new AACMenuItemButton.MenuItemClickEventHandler(buttonClearAll_Click);

                TButtonSettings DefaultButtonSettingsbtnNewDocument = new TButtonSettings("btnNewDocument", "Nový", "Nový (Ctrl+N)", "Ctrl+N");
                DefaultButtonSettingsbtnNewDocument = GetButtonSettings(DefaultButtonSettingsbtnNewDocument);
                btn_NewDocument = new AACMenuItemButton(DefaultButtonSettingsbtnNewDocument.DisplayName);
                AACMenuSuperTip SuperTipNewDocument = new AACMenuSuperTip();
                SuperTipNewDocument.IsFooterSeparator = false;
                SuperTipNewDocument.Title = DefaultButtonSettingsbtnNewDocument.Title;
                btn_NewDocument.Icon = Resources.ico_NewFolder;
                btn_NewDocument.SuperTip = SuperTipNewDocument;
                btn_NewDocument.UseLargeImage = true;
                // Worked example: "Ctrl+N" becomes "Ctrl,N", then "Control,N", which Enum.Parse
                // turns into Keys.Control | Keys.N.
                btn_NewDocument.ItemShortcut = (System.Windows.Forms.Keys)Enum.Parse(typeof(System.Windows.Forms.Keys), DefaultButtonSettingsbtnNewDocument.HotKey.Replace(" ", "").Replace("+", ",").Replace("Ctrl", "Control"));
                btn_NewDocument.MenuItemClick += new AACMenuItemButton.MenuItemClickEventHandler(buttonNewDocument_Click);

                TButtonSettings DefaultButtonSettingsbtnScan = new TButtonSettings("btnScan", "Skenovat", "Skenovat (F3)", "F3");
                DefaultButtonSettingsbtnScan = GetButtonSettings(DefaultButtonSettingsbtnScan);
                btn_Scan = new AACMenuItemButton(DefaultButtonSettingsbtnScan.DisplayName);
                AACMenuSuperTip SuperTipScan = new AACMenuSuperTip();
                SuperTipScan.IsFooterSeparator = false;
                SuperTipScan.Title = DefaultButtonSettingsbtnScan.Title;
                btn_Scan.Icon = Resources.ico_scan;
                btn_Scan.SuperTip = SuperTipScan;
                btn_Scan.UseLargeImage = true;
                btn_Scan.IsStartNewGroup = true;
                btn_Scan.ItemShortcut = (System.Windows.Forms.Keys)Enum.Parse(typeof(System.Windows.Forms.Keys), DefaultButtonSettingsbtnScan.HotKey.Replace(" ", "").Replace("+", ",").Replace("Ctrl", "Control"));
                btn_Scan.MenuItemClick += new AACMenuItemButton.MenuItemClickEventHandler(buttonScan_Click);
                // Scan, Import and Stop are all created with Visibility set to Never. All three
                // also default to the F3 hotkey.
                btn_Scan.Visibility = AACMenuItemVisibility.Never;

                TButtonSettings DefaultButtonSettingsbtnImport = new TButtonSettings("btnImport", "Importovat", "Import obrazů (F3)", "F3");
                DefaultButtonSettingsbtnImport = GetButtonSettings(DefaultButtonSettingsbtnImport);
                btn_Import = new AACMenuItemButton(DefaultButtonSettingsbtnImport.DisplayName);
                AACMenuSuperTip SuperTipImport = new AACMenuSuperTip();
                SuperTipImport.IsFooterSeparator = false;
                SuperTipImport.Title = DefaultButtonSettingsbtnImport.Title;
                btn_Import.Icon = Resources.ico_Import;
                btn_Import.SuperTip = SuperTipImport;
                btn_Import.UseLargeImage = true;
                btn_Import.IsStartNewGroup = true;
                btn_Import.ItemShortcut = (System.Windows.Forms.Keys)Enum.Parse(typeof(System.Windows.Forms.Keys), DefaultButtonSettingsbtnImport.HotKey.Replace(" ", "").Replace("+", ",").Replace("Ctrl", "Control"));
                // Import is wired to buttonScan_Click, the same handler as Scan.
                btn_Import.MenuItemClick += new AACMenuItemButton.MenuItemClickEventHandler(buttonScan_Click);
                btn_Import.Visibility = AACMenuItemVisibility.Never;                

                TButtonSettings DefaultButtonSettingsbtnStop = new TButtonSettings("btnStop", "Zastavit", "Zastavit (F3)", "F3");
                DefaultButtonSettingsbtnStop = GetButtonSettings(DefaultButtonSettingsbtnStop);
                btn_StopImport = new AACMenuItemButton(DefaultButtonSettingsbtnStop.DisplayName);
                AACMenuSuperTip SuperTipStopImport = new AACMenuSuperTip();
                SuperTipStopImport.IsFooterSeparator = false;
                SuperTipStopImport.Title = DefaultButtonSettingsbtnStop.Title;
                btn_StopImport.Icon = Resources.ico_StopImport;
                btn_StopImport.SuperTip = SuperTipStopImport;
                btn_StopImport.UseLargeImage = true;
                btn_StopImport.IsStartNewGroup = true;
                btn_StopImport.ItemShortcut = (System.Windows.Forms.Keys)Enum.Parse(typeof(System.Windows.Forms.Keys), DefaultButtonSettingsbtnStop.HotKey.Replace(" ", "").Replace("+", ",").Replace("Ctrl", "Control"));
                // Stop is also wired to buttonScan_Click, so the handler has to tell the three
                // buttons apart by sender or by state.
                btn_StopImport.MenuItemClick += new AACMenuItemButton.MenuItemClickEventHandler(buttonScan_Click);
                btn_StopImport.Visibility = AACMenuItemVisibility.Never;

                TButtonSettings DefaultButtonSettingsbtnSave = new TButtonSettings("btnSave", "Uložit", "Uložit (F4)", "F4");
                DefaultButtonSettingsbtnSave = GetButtonSettings(DefaultButtonSettingsbtnSave);
                btn_Save = new AACMenuItemButton(DefaultButtonSettingsbtnSave.DisplayName);
                AACMenuSuperTip SuperTipSave = new AACMenuSuperTip();
                SuperTipSave.IsFooterSeparator = false;
                SuperTipSave.Title = DefaultButtonSettingsbtnSave.Title;
                btn_Save.Icon = Resources.ico_saveDocument;
                btn_Save.SuperTip = SuperTipSave;
                btn_Save.UseLargeImage = true;
                btn_Save.ItemShortcut = (System.Windows.Forms.Keys)Enum.Parse(typeof(System.Windows.Forms.Keys), DefaultButtonSettingsbtnSave.HotKey.Replace(" ", "").Replace("+", ",").Replace("Ctrl", "Control"));
                btn_Save.MenuItemClick += new AACMenuItemButton.MenuItemClickEventHandler(buttonSaveItem_Click);

                TButtonSettings DefaultButtonSettingsbtnSaveWithReport = new TButtonSettings("btnSaveWithReport", "Uložit s protokolem", "Uložit s protokolem o převodu (F5)", "F5");
                DefaultButtonSettingsbtnSaveWithReport = GetButtonSettings(DefaultButtonSettingsbtnSaveWithReport);
                btn_SaveWithReport = new AACMenuItemButton(DefaultButtonSettingsbtnSaveWithReport.DisplayName);
                AACMenuSuperTip SuperTipSaveWithReport = new AACMenuSuperTip();
                SuperTipSaveWithReport.IsFooterSeparator = false;
                SuperTipSaveWithReport.Title = DefaultButtonSettingsbtnSaveWithReport.Title;
                btn_SaveWithReport.Icon = Resources.ico_saveDocumentWithReport;
                btn_SaveWithReport.SuperTip = SuperTipSaveWithReport;
                btn_SaveWithReport.UseLargeImage = true;
                btn_SaveWithReport.ItemShortcut = (System.Windows.Forms.Keys)Enum.Parse(typeof(System.Windows.Forms.Keys), DefaultButtonSettingsbtnSaveWithReport.HotKey.Replace(" ", "").Replace("+", ",").Replace("Ctrl", "Control"));
                btn_SaveWithReport.MenuItemClick += new AACMenuItemButton.MenuItemClickEventHandler(buttonSaveWithReportItem_Click);

                // Scanning-group items are added in this order: clear, new, scan, import, stop,
                // save, save with report.
                ScanningGroup.MenuItems.AddRange(new AACMenuItem[] { btn_ClearAll, btn_NewDocument, btn_Scan, btn_Import, btn_StopImport, btn_Save, btn_SaveWithReport });

                // The profile buttons have fixed captions and no shortcut, and they are not passed
                // through GetButtonSettings, so admin settings do not change them.
                AACMenuItemButton btn_AddProfile = new AACMenuItemButton("Nový profil");
                btn_AddProfile.MenuItemClick += new AACMenuItemButton.MenuItemClickEventHandler(buttonAddProfile_Click);
                btn_AddProfile.Image = Resources.ico_newProfile;
                AACMenuItemButton btn_EditProfile = new AACMenuItemButton("Upravit profil");
                btn_EditProfile.Image = Resources.ico_editProfile;
                btn_EditProfile.MenuItemClick += new AACMenuItemButton.MenuItemClickEventHandler(buttonEditProfile_Click);
                AACMenuItemButton btn_RemoveProfile = new AACMenuItemButton("Smazat profil");
                btn_RemoveProfile.Image = Resources.ico_removeProfile;
                btn_RemoveProfile.MenuItemClick += new AACMenuItemButton.MenuItemClickEventHandler(buttonRemoveProfile_Click);
                // The profile drop-down is filled from xmlConfig.Profiles and then given the
                // active profile, so it opens showing the current selection. Picking an item from
                // the menu raises profileComboBox_SelectedValueChanged.
                ddb_Profiles = new AACMenuItemDropDownButton("Profily");
                ddb_Profiles.Icon = Resources.ico_profiles;
                ddb_Profiles.SelectedValueChangedFromMenu += new AACMenuItemDropDownButton.SelectedValueChangedFromMenuEventHandler(profileComboBox_SelectedValueChanged);
                ddb_Profiles.Items.AddRange(GetProfileDropDownItems(xmlConfig.Profiles));
                ddb_Profiles.ChangeSelectedValueFromApplication(xmlConfig.Profiles.ActiveProfile);
                ddb_Profiles.IsStartNewGroup = true;
                ddb_Profiles.UseLargeImage = true;
                ddb_Profiles.Visibility = AACMenuItemVisibility.Always;
                ProfilesGroup.MenuItems.AddRange(new AACMenuItem[] { ddb_Profiles, btn_AddProfile, btn_EditProfile, btn_RemoveProfile });
                
                // The editing buttons use small images. IsStartNewGroup on the black-and-white
                // conversion button separates the colour conversions from the mirror and rotate
                // buttons. Only "Uložit změny" uses a large icon.
                AACMenuItemButton btn_Transponovat = new AACMenuItemButton("Zrcadlit svisle");
                btn_Transponovat.Image = Resources.ico_transponovat;
                btn_Transponovat.MenuItemClick += new AACMenuItemButton.MenuItemClickEventHandler(buttonTranspose_Click);
                AACMenuItemButton btn_Obratit = new AACMenuItemButton("Zrcadlit vodorovně");
                btn_Obratit.Image = Resources.ico_obratit;
                btn_Obratit.MenuItemClick += new AACMenuItemButton.MenuItemClickEventHandler(buttonTurn_Click);
                AACMenuItemButton btn_RotateLeft = new AACMenuItemButton("Otočit doleva");
                btn_RotateLeft.Image = Resources.ico_rotateLeft;
                btn_RotateLeft.MenuItemClick += new AACMenuItemButton.MenuItemClickEventHandler(buttonRotateLeft_Click);
                AACMenuItemButton btn_ConvertBW = new AACMenuItemButton("Konvertovat na čb obrázek");
                btn_ConvertBW.Image = Resources.ico_convertBW;
                btn_ConvertBW.IsStartNewGroup = true;
                btn_ConvertBW.MenuItemClick += new AACMenuItemButton.MenuItemClickEventHandler(buttonConvertBW_Click);
                AACMenuItemButton btn_ConvertGrey = new AACMenuItemButton("Konvertovat na šedé barvy");
                btn_ConvertGrey.Image =Resources.ico_convertGrey;
                btn_ConvertGrey.MenuItemClick += new AACMenuItemButton.MenuItemClickEventHandler(buttonConvertGrey_Click);
                AACMenuItemButton btn_RotateRight = new AACMenuItemButton("Otočit doprava");
                btn_RotateRight.Image = Resources.ico_rotateRight;
                btn_RotateRight.MenuItemClick += new AACMenuItemButton.MenuItemClickEventHandler(buttonRotateRight_Click);
                AACMenuItemButton btn_SaveImageChanges = new AACMenuItemButton("Uložit změny");
                btn_SaveImageChanges.Icon = Resources.ico_saveImageChanges;
                btn_SaveImageChanges.IsStartNewGroup = true;
                btn_SaveImageChanges.UseLargeImage = true;
                btn_SaveImageChanges.MenuItemClick += new AACMenuItemButton.MenuItemClickEventHandler(buttonSaveImageChanges_Click);
                EditingGroup.MenuItems.AddRange(new AACMenuItem[] { btn_Transponovat, btn_Obratit, btn_RotateLeft, btn_ConvertBW, btn_ConvertGrey, btn_RotateRight, btn_SaveImageChanges });

                // The zoom shortcuts are fixed to Keys.Add and Keys.Subtract, the numeric-keypad
                // plus and minus keys, and do not go through GetButtonSettings.
                AACMenuItemButton btn_ZoomIn = new AACMenuItemButton("Přiblížit");
                AACMenuSuperTip SuperTipZoomIn = new AACMenuSuperTip();
                SuperTipZoomIn.IsFooterSeparator = false;
                SuperTipZoomIn.Title = "Přiblížit (+)";
                btn_ZoomIn.Image = Resources.ico_zoomIn;
                btn_ZoomIn.ItemShortcut = Keys.Add;
                btn_ZoomIn.SuperTip = SuperTipZoomIn;
                btn_ZoomIn.MenuItemClick += new AACMenuItemButton.MenuItemClickEventHandler(buttonZoomIn_Click);
                AACMenuItemButton btn_ZoomOut = new AACMenuItemButton("Oddálit");
                AACMenuSuperTip SuperTipZoomOut = new AACMenuSuperTip();
                SuperTipZoomOut.IsFooterSeparator = false;
                SuperTipZoomOut.Title = "Oddálit (-)";
                btn_ZoomOut.Image = Resources.ico_zoomOut;
                btn_ZoomOut.SuperTip = SuperTipZoomOut;
                btn_ZoomOut.ItemShortcut = Keys.Subtract;
                btn_ZoomOut.MenuItemClick += new AACMenuItemButton.MenuItemClickEventHandler(buttonZoomOut_Click);
                // The scale combo lists the strings from ScaleItems() as label items. Sort is
                // false so the list keeps its original order, and SetScaleCombo later rewrites the
                // caption of its selected item.
                cmb_Scale = new AACMenuItemComboBox("", GetComboItems(ScaleItems()));
                cmb_Scale.Sort = false;
                cmb_Scale.Width = 60;
                cmb_Scale.SelectedValueChanged += new AACMenuItemComboBox.SelectedValueChangedEventHandler(ScaleComboBox_SelectedValueChanged);
                AACMenuItemButton btn_FitHeight = new AACMenuItemButton("Výška");
                AACMenuSuperTip SuperTipFitHeight = new AACMenuSuperTip();
                SuperTipFitHeight.IsFooterSeparator = false;
                SuperTipFitHeight.Title = "Přizpůsobit na výšku";
                btn_FitHeight.Image = Resources.ico_imageFitHeigth;
                btn_FitHeight.SuperTip = SuperTipFitHeight;
                btn_FitHeight.MenuItemClick += new AACMenuItemButton.MenuItemClickEventHandler(buttonFitHeight_Click);
                AACMenuItemButton btn_FitWidth = new AACMenuItemButton("Šířka");
                AACMenuSuperTip SuperTipFitWidth = new AACMenuSuperTip();
                SuperTipFitWidth.IsFooterSeparator = false;
                SuperTipFitWidth.Title = "Přizpůsobit na šířku";
                btn_FitWidth.Image = Resources.ico_imageFitWidth;
                btn_FitWidth.SuperTip = SuperTipFitWidth;
                btn_FitWidth.MenuItemClick += new AACMenuItemButton.MenuItemClickEventHandler(buttonFitWidth_Click);
                // A captionless, disabled button is added last in the zoom group.
                AACMenuItemButton btn_Prazdny = new AACMenuItemButton("");
                btn_Prazdny.IsEnabled = false;
                
                ZoomGroup.MenuItems.AddRange(new AACMenuItem[] { btn_ZoomIn, btn_ZoomOut, cmb_Scale, btn_FitHeight, btn_FitWidth, btn_Prazdny });

                // The window drop-down mixes layout buttons and panel checkboxes from
                // GetWindowsDropDownItems. Both kinds reach windowsComboBox_SelectedValueChanged
                // as the sender.
                ddb_Windows = new AACMenuItemDropDownButton("Okno");
                ddb_Windows.ID = "Okno";
                ddb_Windows.DisplayName = "Okno";
                ddb_Windows.Icon = Resources.ico_Windows;                
                ddb_Windows.Items.AddRange(GetWindowsDropDownItems());
                ddb_Windows.IsStartNewGroup = true;
                ddb_Windows.UseLargeImage = true;                
                ddb_Windows.IsAssociatedControls = false;                
                ddb_Windows.SelectedValueChangedFromMenu += new AACMenuItemDropDownButton.SelectedValueChangedFromMenuEventHandler(windowsComboBox_SelectedValueChanged);

                btn_Help = new AACMenuItemButton("Nápověda");
                AACMenuSuperTip SuperTipHelp = new AACMenuSuperTip();
                SuperTipHelp.IsFooterSeparator = false;
                SuperTipHelp.Title = "Nápověda (F1)";
                btn_Help.Icon = Resources.ico_help;
                btn_Help.SuperTip = SuperTipHelp;
                btn_Help.MenuItemClick += new AACMenuItemButton.MenuItemClickEventHandler(buttonHelp_Click);
                btn_Help.UseLargeImage = true;
                // Help uses a fixed F1 shortcut and caption and is not passed through
                // GetButtonSettings.
                btn_Help.ItemShortcut = Keys.F1;

                HelpGroup.MenuItems.AddRange(new AACMenuItem[] { ddb_Windows, btn_Help });

                Utils.LogWrite("Hlavní menu úspěšně založeno!", "CtlSkenovna2.CreateMenu", Logging.LogSeverity.Debug);
            }
            catch (Exception ex)
            {
                // Only the exception message is logged. The menu keeps the items added before the
                // failure, and the field references set so far stay assigned.
                Utils.LogWrite(ex.Message, "CtlSkenovna2.CreateMenu");
            }
        }

        /// <summary>
        /// Handles a profile picked from the menu. The sender's Value holds the ProfileConfig
        /// stored by GetProfileDropDownItems. The handler switches the active profile, re-reads the
        /// scanner, refreshes through buttonSelectChange_Click, and re-creates the Themis
        /// connection when the release needs it. Any exception, including a null release, is logged
        /// and swallowed.
        /// </summary>
        private void profileComboBox_SelectedValueChanged(object sender, EventArgs e)
        {
            try
            {
                setActiveProfile((ProfileConfig)((AACMenuItem)sender).Value);
                isButtonSelected = true;

                // The scanner is looked up after setActiveProfile, so the key comes from the
                // configuration reloaded for the new profile.
                scanner = xmlConfig.Scaners.GetScanByKey(xmlConfig.Profiles.ActiveProfile.ScanerKey);
                // GetType() equality matches only this exact type; a subclass of
                // TScanImageControls does not take this branch.
                if (scanner.GetType() == typeof(TScanImageControls))
                {
                    frmComponents fComponents = new frmComponents(scanner);
                }

                buttonSelectChange_Click(this, new EventArgs());

                // The Themis fields are cleared on every profile change. themisUpload runs only
                // when release is exactly TReleaseInteractiveApplicationUpload and its setup's
                // Aplikace equals "Themis". The && short-circuits, so the cast of Setup is
                // attempted only after the type check passes.
                fThemisConnector = null;
                fThemisAppInfo = null;
                if (release.GetType() == typeof(TReleaseInteractiveApplicationUpload) && ((TReleaseInteractiveAthenaReleaseSetup)(release.Setup)).Aplikace.Equals("Themis"))
                {
                    themisUpload();
                }
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "profileComboBox_SelectedValueChanged");
            }
        }

        /// <summary>
        /// Switches and reloads the configuration only when a profile is already active and differs
        /// from the requested one. When no profile is active yet, or the same profile is requested
        /// again, the call does nothing.
        /// </summary>
        private void setActiveProfile(ProfileConfig profile)
        {
            if (xmlConfig.Profiles.ActiveProfile != null && !xmlConfig.Profiles.ActiveProfile.Equals(profile))
            {
                Utils.LogWrite("Je nastaven profil: " + profile.Name, "CtlSkenovna2.setActiveProfile", Logging.LogSeverity.Debug);

                xmlConfig.SetActiveProfile(profile);
                // ReloadConfig runs after SetActiveProfile so the reloaded configuration belongs
                // to the newly selected profile.
                xmlConfig.ReloadConfig();
            }
        }

        /// <summary>
        /// Applies ProfilesDictionary.activeProfile without going through the menu: it sets that
        /// profile, rebuilds and reselects the drop-down, and stops folder watching. It then
        /// refreshes and re-creates the Themis connection in the same way as
        /// profileComboBox_SelectedValueChanged. It has no try block, so exceptions, including one
        /// from a null release, reach the caller.
        /// </summary>
        private void UpdateProfileCombo()
        {
            setActiveProfile(ProfilesDictionary.activeProfile);
            UpdateProfileCombo(ProfilesDictionary.activeProfile);
            isButtonSelected = true;
            
            // Watching stops before the refresh. The flag is cleared and raising events is turned
            // off before Dispose, so the old watcher raises no more events for the previous
            // profile.
            if (IsWatching)
            {
                IsWatching = false;
                ImportWatchFolder.EnableRaisingEvents = false;
                ImportWatchFolder.Dispose();
            }

            buttonSelectChange_Click(this, new EventArgs());

            fThemisConnector = null;
            fThemisAppInfo = null;
            if (release.GetType() == typeof(TReleaseInteractiveApplicationUpload) && ((TReleaseInteractiveAthenaReleaseSetup)(release.Setup)).Aplikace.Equals("Themis"))
            {
                themisUpload();
            }
        }

        /// <summary>
        /// Rebuilds the drop-down from the current xmlConfig.Profiles. The value is handed to
        /// ChangeItems only after the list is refreshed, so it is applied against the new items.
        /// </summary>
        private void UpdateProfileCombo(object value)
        {
            ddb_Profiles.Items.Clear();
            ddb_Profiles.Items.AddRange(GetProfileDropDownItems(xmlConfig.Profiles));

            ddb_Profiles.ChangeItems(value);
        }

        /// <summary>
        /// Creates one button per dictionary entry. The entry key goes to the constructor, the
        /// entry itself goes into Value (read back by profileComboBox_SelectedValueChanged), and
        /// the profile Name becomes the caption. Every entry is cast to ProfileConfig. A failing
        /// cast or key conversion is logged, and the method then returns null instead of a list.
        /// </summary>
        private List<AACMenuItem> GetProfileDropDownItems(ProfilesDictionary list)
        {
            try
            {
                List<AACMenuItem> returnList = new List<AACMenuItem>();
                                
                foreach (KeyValuePair<string, ConfigBase> entry in list)
	            {
                    AACMenuItem item = new AACMenuItemButton(entry.Key);
                    item.Value = entry.Value;
                    item.DisplayName = entry.Value.Name;                    
                    
                    // A null or empty ShortKey leaves the item without a shortcut.
                    string shortkey = ((ProfileConfig)entry.Value).ShortKey;
                        if (shortkey != null && shortkey.Trim() != "")
                        {
                            KeysConverter kc = new KeysConverter();

                            // Only the text after the first '+' is converted, and Control is
                            // always added. For example, "Ctrl+P" gives Keys.Control | Keys.P,
                            // "Alt+P" also gives Control | P, and parts after a second '+' are
                            // ignored. Text without '+' such as "F6" converts on its own to
                            // Keys.F6.
                            if (shortkey.Split(new char[] { '+' }).Length > 1)
                            {
                                item.ItemShortcut = System.Windows.Forms.Keys.Control | (System.Windows.Forms.Keys)kc.ConvertFromString(shortkey.Split(new char[] { '+' })[1]);
                            }
                            else
                            {
                                item.ItemShortcut = (System.Windows.Forms.Keys)kc.ConvertFromString(shortkey.Split(new char[] { '+' })[0]);
                            }
                        }
                    item.Icon = Resources.ico_profile;
                    returnList.Add(item);
                }

                return returnList;
            }
            catch (Exception ex)
            {
                // On failure the method falls through to return null.
                Utils.LogWrite(ex.Message, "GetDropDownItems");
            }

            return null;
        }

        /// <summary>
        /// Wraps each string in a label item, keeping the list order. An empty list gives an empty
        /// result.
        /// </summary>
        private List<AACMenuItem> GetComboItems(List<String> list)
        {
            List<AACMenuItem> returnList = new List<AACMenuItem>();

            foreach (string item in list)
            {
                returnList.Add(new AACMenuItemLabel(item));
            }

            return returnList;
        }

        /// <summary>
        /// Does not search for a matching entry. It renames the caption of the selected item, or of
        /// the first item when nothing is selected, to the given text. The renamed item stays in
        /// the list with the new caption. With no items, indexing the first entry throws, and the
        /// exception is logged.
        /// </summary>
        private void SetScaleCombo(string Scale)
        {
            try
            {
                if (cmb_Scale.SelectedItem == null)
                {
                    cmb_Scale.SelectedItem = cmb_Scale.Items[0];
                }
                
                AACMenuItem LblScaleItem = cmb_Scale.SelectedItem;
                LblScaleItem.DisplayName = Scale;
                cmb_Scale.SelectedItem = LblScaleItem;
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.SetScaleCombo");
            }
        
        }

        /// <summary>
        /// Handles both kinds of window-menu item, told apart by exact type. Layout buttons are
        /// dispatched by ID, and checkboxes show or hide the dock panel whose ID matches the
        /// checkbox ID.
        /// </summary>
        private void windowsComboBox_SelectedValueChanged(object sender, EventArgs e)
        {
            try
            {
                if (((AACMenuItem)sender).GetType() == typeof(AACMenuItemButton))
                {
                    switch (((AACMenuItemButton)sender).ID)
                    {
                        // "Horizontal" docks to the top and "Vertical" to the left. Both cases
                        // then focus the parent form.
                        case "Horizontal": SetDockingStyle(DockingStyle.Top); this.ParentForm.Focus(); break;
                        case "Vertical": SetDockingStyle(DockingStyle.Left); this.ParentForm.Focus(); break;
                        // Any other button ID, here "Default", restores the default docking. It
                        // then ticks every checkbox, because the default layout shows all panels.
                        default:
                            SetDockingDefaultStyle();
                            foreach (AACMenuItem item in ddb_Windows.Items)
                            {
                                if (item.GetType() == typeof(AACMenuItemCheckBox))
                                {
                                    ((AACMenuItemCheckBox)item).IsChecked = true;
                                    // IsChecked is set directly, so RaiseStateChanged is called to
                                    // let the menu show the new state.
                                    item.RaiseStateChanged();
                                }
                            }
                            break;
                    }
                }
                else if (((AACMenuItem)sender).GetType() == typeof(AACMenuItemCheckBox))
                {
                    AACMenuItemCheckBox item = (AACMenuItemCheckBox)sender;
                    // The checkbox ID is used as the panel key, so the IDs set in
                    // GetWindowsDropDownItems (dockStructure, dockProperties, dockPreview,
                    // dockThumbnails) must match the panel keys in dockPanelManager.
                    dockPanelManager.Panels[item.ID].Visibility = item.IsChecked ? DockVisibility.Visible : DockVisibility.Hidden;
                }
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "windowsComboBox_SelectedValueChanged");
            }
        }

        /// <summary>
        /// The button IDs built here ("Vertical", "Horizontal", "Default") are the cases that
        /// windowsComboBox_SelectedValueChanged switches on. All four panel checkboxes start
        /// ticked, matching panels that are initially visible.
        /// </summary>
        private List<AACMenuItem> GetWindowsDropDownItems()
        {
            try
            {
                List<AACMenuItem> returnList = new List<AACMenuItem>();

                AACMenuItem menu_vertical = new AACMenuItemButton("Vertikálně");
                menu_vertical.ID = "Vertical";
                menu_vertical.DisplayName = "Vertikálně";
                menu_vertical.Icon = Resources.ico_dockVertical;                
                returnList.Add(menu_vertical);

                AACMenuItem menu_horizontal = new AACMenuItemButton("Horizontálně");
                menu_horizontal.ID = "Horizontal";
                menu_horizontal.DisplayName = "Horizontálně";
                menu_horizontal.Icon = Resources.ico_dockHorizontal;
                returnList.Add(menu_horizontal);

                AACMenuItem menu_default = new AACMenuItemButton("Výchozí...");
                menu_default.ID = "Default";
                menu_default.DisplayName = "Výchozí...";
                menu_default.Icon = Resources.ico_dockDefault;
                returnList.Add(menu_default);

                // Of the checkboxes, only the structure checkbox is kept in a field.
                // IsStartNewGroup separates the checkboxes from the layout buttons.
                chb_DockStructure = new AACMenuItemCheckBox("Struktura");
                chb_DockStructure.ID = "dockStructure";
                chb_DockStructure.DisplayName = "Struktura";
                chb_DockStructure.IsChecked = true;
                chb_DockStructure.IsStartNewGroup = true;                
                returnList.Add(chb_DockStructure);

                AACMenuItemCheckBox chb_DockProperties = new AACMenuItemCheckBox("Vlastnosti");
                chb_DockProperties.ID = "dockProperties";
                chb_DockProperties.DisplayName = "Vlastnosti";
                chb_DockProperties.IsChecked = true;
                returnList.Add(chb_DockProperties);

                AACMenuItemCheckBox chb_DockPreview = new AACMenuItemCheckBox("Náhled");
                chb_DockPreview.ID = "dockPreview";
                chb_DockPreview.DisplayName = "Náhled";
                chb_DockPreview.IsChecked = true;
                returnList.Add(chb_DockPreview);

                AACMenuItemCheckBox chb_DockThumbnails = new AACMenuItemCheckBox("Miniatury");
                chb_DockThumbnails.ID = "dockThumbnails";
                chb_DockThumbnails.DisplayName = "Miniatury";
                chb_DockThumbnails.IsChecked = true;
                returnList.Add(chb_DockThumbnails);
                
                return returnList;
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "GetDropDownItems");
            }

            return null;
        }

        /// <summary>
        /// Returns the same object it receives, changed in place. Without an admin entry under
        /// DefaultButton.Name, the defaults come back unchanged. With an entry, the caption, hotkey
        /// and title come from the admin settings, and the hotkey is appended to the caption or
        /// title when the matching flag is "1".
        /// </summary>
        private TButtonSettings GetButtonSettings(TButtonSettings DefaultButton)
        {
            try
            {
                if (adminsettings.Buttons.ContainsKey(DefaultButton.Name))
                {
                    TButtonSettings ButtonSettings = adminsettings.Buttons[DefaultButton.Name];
                    DefaultButton.DisplayName = ButtonSettings.DisplayName;
                    // The parse result is discarded; the call only checks the admin hotkey. If it
                    // throws, the catch returns DefaultButton with the admin caption from the line
                    // above but the default HotKey and Title.
                    Enum.Parse(typeof(System.Windows.Forms.Keys), ButtonSettings.HotKey.Replace(" ", "").Replace("+", ",").Replace("Ctrl", "Control"));
                    DefaultButton.HotKey = ButtonSettings.HotKey;
                    // Only the exact string "1" enables this. For example, DisplayName "Uložit"
                    // with HotKey "F4" gives the caption "Uložit (F4)"; any other value gives
                    // "Uložit".
                    if (adminsettings.HotKeyInButtonName == "1")
                        DefaultButton.DisplayName = string.Format("{0} ({1})", ButtonSettings.DisplayName, ButtonSettings.HotKey);
                    else
                        DefaultButton.DisplayName = ButtonSettings.DisplayName;
                    // The title follows the same rule with its own flag, so the hotkey can appear
                    // in the tooltip, in the caption, in both or in neither.
                    if (adminsettings.HotKeyInButtonTitle == "1")
                        DefaultButton.Title = string.Format("{0} ({1})", ButtonSettings.Title, ButtonSettings.HotKey);
                    else
                        DefaultButton.Title = ButtonSettings.Title;
                }
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.GetButtonSettings");
            }

            return DefaultButton;
        }
        #endregion
        #endregion
    }
}
