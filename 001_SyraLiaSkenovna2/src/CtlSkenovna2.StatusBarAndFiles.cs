/*
 * Builds the status bar's user, position and state sections, logs the user onto a chosen position
 * through a SOAP connector, and keeps the scan-control buttons in step with the active profile. It
 * also restores documents left as subfolders of strTempImageFolder into Batch, and renames, moves
 * and deletes the image files and folders behind documents and pages. Login state is shared
 * through fIsLogIn, fAppInfo and adminsettings, and the chosen position ID is written back to the
 * configuration so SelectRibbonComboItem can reselect it later. File operations that may meet a
 * still-open image retry after clearing thumbnails, forcing a garbage collection and polling with
 * WaitForFile. Most methods catch their own exceptions and only log them.
 */
namespace SyraLia.Skenovna2
{
    using System;
    using System.IO;
    using System.Drawing;
    using System.Threading;
    using DevExpress.XtraBars;
    using DevExpress.XtraBars.Docking;
    using System.Collections.Generic;
    using HiComponents.IEvolution;
    using SyraLia.Skenovna2.SOAP;

    using System.Windows.Forms;
    public partial class CtlSkenovna2 : UserControl
    {
        /// <summary>
        /// Status bar
        /// </summary>
        private void CreateStatusBar()
        {
            // Items are appended to the shared status bar in a fixed order: user label, user
            // button and user separator, then, when positions exist, position label, position
            // combo and position separator, then the state label and its text.
            // buttonAuthentication_Click later addresses item 5 by index, which in this order is
            // the position separator when the bar starts empty.
            try
            {
                Utils.LogWrite("Zakládání StatusBaru...", "CtlSkenovna2.CreateStatusBar", Logging.LogSeverity.Info);
                #region Lok bar - Uzivatel

                AACMenuItemLabel lblUsers = new AACMenuItemLabel("Uživatel:");
                lblUsers.IsStartNewGroup = false;
                lblUsers.Icon = Properties.Resources.ico_User;
                
                btn_Authentication = new AACMenuItemButton(fUserNameLogIn);

                // Switching users is offered only when authentication is configured as "1"; any
                // other value leaves the button disabled.
                if (xmlConfig.GetAdminSettings().Authentication == "1")
                {
                    // AuthenticationNT is parsed as an integer and then read as a boolean, so any
                    // nonzero number disables the button and "0" enables switching; a non-numeric
                    // value throws, and the catch below only logs it, so no status bar item is
                    // added at all.
                    if (Convert.ToBoolean(Convert.ToInt32(xmlConfig.GetAdminSettings().AuthenticationNT)))
                    {
                        btn_Authentication.IsEnabled = false;                        
                    }
                    else
                    {
                        // Only in this branch does the button get a tooltip and the click handler
                        // that opens the change-user dialog.
                        AACMenuSuperTip spTip = new AACMenuSuperTip("Změnit uživatele");
                        spTip.IsFooterSeparator = false;
                        btn_Authentication.IsEnabled = true;
                        btn_Authentication.SuperTip = spTip;
                        btn_Authentication.MenuItemClick += new AACMenuItemButton.MenuItemClickEventHandler(buttonAuthentication_Click);
                    }
                }
                else
                {
                    btn_Authentication.IsEnabled = false;
                }
                
                AACStatusBar.Instance.StatusBarItems.Add(lblUsers);
                AACStatusBar.Instance.StatusBarItems.Add(btn_Authentication);

                AACMenuItemLabel rblbl_UserSeparator = new AACMenuItemLabel("|");
                rblbl_UserSeparator.IsEnabled = false;

                AACStatusBar.Instance.StatusBarItems.Add(rblbl_UserSeparator);

                #endregion
                #region Lok bar - pozice

                // GetPoziceMenuItem returns a single "Není" placeholder with ID "0" when
                // fPoziceList is null, so this section is skipped only when the position
                // collection is empty or building the list failed and returned null.
                List<AACMenuItem> lstPozice = GetPoziceMenuItem();

                if ((lstPozice != null) && ((lstPozice.Count) > 0))
                {
                    rblbl_Pozice = new AACMenuItemLabel("Pozice:");
                    rblbl_Pozice.IsStartNewGroup = false;
                    rblbl_Pozice.Icon = Properties.Resources.ico_Pozice;
                    // The position label, combo and separator are shown only for a logged-in user
                    // with authentication "1"; otherwise they are still added but hidden, so
                    // buttonAuthentication_Click can reveal them later without adding them again.
                    rblbl_Pozice.Visibility = (fIsLogIn && (xmlConfig.GetAdminSettings().Authentication == "1")) ?
                        AACMenuItemVisibility.Always : AACMenuItemVisibility.Never;
                    
                    AACStatusBar.Instance.StatusBarItems.Add(rblbl_Pozice);

                    // Changing the combo's selection calls cmb_Pozice_SelectedValueChanged, which
                    // logs the user onto the newly chosen position.
                    cmb_Pozice = new AACMenuItemComboBox("", lstPozice);
                    cmb_Pozice.SelectedValueChanged += new AACMenuItemComboBox.SelectedValueChangedEventHandler(cmb_Pozice_SelectedValueChanged);
                    cmb_Pozice.Sort = true;
                    cmb_Pozice.Width = 150;
                    cmb_Pozice.Visibility = (fIsLogIn && (xmlConfig.GetAdminSettings().Authentication == "1")) ?
                        AACMenuItemVisibility.Always : AACMenuItemVisibility.Never;
                    
                    AACStatusBar.Instance.StatusBarItems.Add(cmb_Pozice);

                    AACMenuItemLabel rblbl_PoziceSeparator = new AACMenuItemLabel("|");
                    rblbl_PoziceSeparator.IsEnabled = false;
                    rblbl_PoziceSeparator.Visibility = (fIsLogIn && (xmlConfig.GetAdminSettings().Authentication == "1")) ?
                        AACMenuItemVisibility.Always : AACMenuItemVisibility.Never;

                    AACStatusBar.Instance.StatusBarItems.Add(rblbl_PoziceSeparator);
                }
                #endregion
                #region Lok bar - Stav
                // The state section is added whether or not positions exist, with "Připraveno" as
                // the initial text of rblbl_Process.
                AACMenuItemLabel lblProcess = new AACMenuItemLabel("Stav:");
                lblProcess.IsStartNewGroup = false;
                lblProcess.Icon = Properties.Resources.ico_Process;

                rblbl_Process = new AACMenuItemLabel("Připraveno");
                rblbl_Process.IsStartNewGroup = false;

                AACStatusBar.Instance.StatusBarItems.Add(lblProcess);
                AACStatusBar.Instance.StatusBarItems.Add(rblbl_Process);
                #endregion
                Utils.LogWrite("StatusBar úspěšně založen.", "CtlSkenovna2.CreateStatusBar", Logging.LogSeverity.Info);
            }
            catch (Exception ex)
            {
                // Failures are only logged; items added before the exception stay in the status
                // bar and the rest are missing.
                Utils.LogWrite(ex.Message, "CtlSkenovna2.CreateStatusBar");
            }
        }

        /// <summary>
        /// After a successful change-user dialog, replaces the SOAP connector and the stored user
        /// data with the dialog's, marks the user as logged in, rebuilds the position list and
        /// selects the position saved in adminsettings. Any exception, including one rethrown by
        /// SelectRibbonComboItem, resets fIsLogIn to false.
        /// </summary>
        private void buttonAuthentication_Click(object sender, EventArgs e)
        {
            try
            {
                Utils.LogWrite("Změna uživatele", "CtlSkenovna2.buttonAuthentication_Click", Logging.LogSeverity.Info);

                frmAuthentication form = new frmAuthentication(xmlConfig);
                form.NazevFormulare = "Změnit uživatele";
                form.Prihlaseni = UserAuthentication.EditUser;
                
                if (form.ShowDialog(this) == System.Windows.Forms.DialogResult.OK)
                {
                    // The previous connector is disposed before the dialog's one takes its place;
                    // cancelling the dialog leaves the current connector and user untouched.
                    if(AthenaConnector != null)
                    {
                        AthenaConnector.Dispose();
                        AthenaConnector = null;
                    }
                    AthenaConnector = form.AthenaConnector;
                    fAppInfo = form.AppInfo;
                    fUserNameLogIn = form.Uzivatel;
                    fUserName = form.UserName;
                    fUserPassword = form.UserPassword;
                    
                    btn_Authentication.DisplayName = form.Uzivatel;
                    btn_Authentication.RaiseStateChanged();

                    // fIsLogIn is set before the visibility expressions below are evaluated, so
                    // with authentication "1" the position items switch to Always.
                    fIsLogIn = true;
                    GetPozicePravoSkenovna();

                    List<AACMenuItem> lstPozice = GetPoziceMenuItem();
                    if ((lstPozice != null) && ((lstPozice.Count) > 0))
                    {
                        rblbl_Pozice.Visibility = (fIsLogIn && (xmlConfig.GetAdminSettings().Authentication == "1")) ?
                        AACMenuItemVisibility.Always : AACMenuItemVisibility.Never;
                        rblbl_Pozice.RaiseStateChanged();

                        // The combo's items are replaced with the freshly built list, so positions
                        // of the previous user do not remain selectable.
                        cmb_Pozice.Items.Clear();
                        cmb_Pozice.Items = lstPozice;
                        cmb_Pozice.Visibility = (fIsLogIn && (xmlConfig.GetAdminSettings().Authentication == "1")) ?
                        AACMenuItemVisibility.Always : AACMenuItemVisibility.Never;
                        cmb_Pozice.RaiseStateChanged();

                        // In the order CreateStatusBar adds items, index 5 is the position
                        // separator: user label 0, user button 1, user separator 2, position label
                        // 3, position combo 4, position separator 5.
                        AACStatusBar.Instance.StatusBarItems[5].Visibility = (fIsLogIn && (xmlConfig.GetAdminSettings().Authentication == "1")) ?
                        AACMenuItemVisibility.Always : AACMenuItemVisibility.Never;
                        AACStatusBar.Instance.StatusBarItems[5].RaiseStateChanged();

                        // Reselects the position remembered in adminsettings; if it is "0" or not
                        // in the new list, SelectRibbonComboItem picks the first entry and saves
                        // its ID.
                        SelectRibbonComboItem(cmb_Pozice, adminsettings.UserPoziceID);
                    }
                    else
                    {
                        // Reached when GetPoziceMenuItem returns null or an empty list; the user
                        // stays logged in, but the position items keep their earlier visibility
                        // and items.
                        MessageBox.Show("Nebyla nalezena pozice s právem skenovna", "Chyba při nastavení pozic", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    }
                }
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.buttonAuthentication_Click");
                fIsLogIn = false;
            }
        }

        /// <summary>
        /// Logs onto another position only when a position is already known in fAppInfo and the
        /// selected item's ID differs from it, so selecting the current position again causes no
        /// new login. A null selection or a non-numeric ID throws and is only logged.
        /// </summary>
        private void cmb_Pozice_SelectedValueChanged(object sender, EventArgs e)
        {
            try
            {
                if ((fAppInfo != null) && (fAppInfo.ID_Pozice != Convert.ToInt32(cmb_Pozice.SelectedItem.ID)))
                {
                    #region Init AthenaConnector
                    Utils.LogWrite("Změna pozice...", "CtlSkenovna2.rbCmbPozice_SelectedValueChanged", Logging.LogSeverity.Warning);
                    
                    PrihlaseniUzivateleNaPozice();
                    
                    // PrihlaseniUzivateleNaPozice swallows its own errors, so when that login
                    // fails fAppInfo still holds the previous position and that is what this
                    // message reports.
                    Utils.LogWrite(String.Format("Uživatel byl přepnout na pozici: {0} [{1}]", fAppInfo.ID_Pozice, fAppInfo.DisplayName_Pozice), "CtlSkenovna2.rbCmbPozice_SelectedValueChanged", Logging.LogSeverity.Warning);
                    #endregion
                }
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.rbCmbPozice_SelectedValueChanged");
            }
        }

        /// <summary>
        /// Přihlášení uživatele na požadovanou pozici
        /// </summary>
        private void PrihlaseniUzivateleNaPozice()
        {
            // Disposes the current connector, builds a new one for the configured SOAP URL with
            // the stored user name, password and the combo's selected position ID in its header,
            // asks the service for application info and stores the returned position ID in the
            // configuration. If the AppInfo call or anything before it fails, the error is logged
            // and fAppInfo and the saved position keep their old values.
            try
            {                
                Utils.LogWrite("Přihlášení uživatele na pozice...", "CtlSkenovna2.PrihlaseniUzivateleNaPozice", Logging.LogSeverity.Info);

                if (AthenaConnector != null)
                {
                    AthenaConnector.Dispose();
                    AthenaConnector = null;
                }
                
                fAthenaConnector = new AthenaConnector();
                fAthenaConnector.Url = xmlConfig.GetAdminSettings().SoapUrl;
                fAthenaConnector.SimpleSoapHeaderValue = new SimpleSoapHeader();
                // An empty user name or password is sent as null rather than as an empty string.
                fAthenaConnector.SimpleSoapHeaderValue.UserName = fUserName.Equals("") ? null : fUserName;
                fAthenaConnector.SimpleSoapHeaderValue.Password = fUserPassword.Equals("") ? null : fUserPassword;
                fAthenaConnector.SimpleSoapHeaderValue.ID_Pozice = Convert.ToInt32(cmb_Pozice.SelectedItem.ID);
                // The process's default credentials and a new cookie container are attached, so no
                // cookies carry over from the disposed connector.
                fAthenaConnector.Credentials = System.Net.CredentialCache.DefaultCredentials;
                fAthenaConnector.CookieContainer = new System.Net.CookieContainer();

                // AppInfo is the first request sent with the new header; its result replaces
                // fAppInfo, whose ID_Pozice the selection handler compares against.
                fAppInfo = fAthenaConnector.AppInfo(new AppInfo_Input());

                // Persisting the returned ID lets SelectRibbonComboItem restore this position
                // after the next user change.
                adminsettings.UserPoziceID = Convert.ToString(fAppInfo.ID_Pozice);
                xmlConfig.EditAdminSettingsInConfig(adminsettings);

                Utils.LogWrite(String.Format("Uživatel byl úspěšně přihlášen na pozice: {0} [{1}]", fAppInfo.ID_Pozice, fAppInfo.DisplayName_Pozice), "CtlSkenovna2.PrihlaseniUzivateleNaPozice", Logging.LogSeverity.Warning);
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.PrihlaseniUzivateleNaPozice");
            }
        }
        
        /// <summary>
        /// Nastavi polozku v combo boxu
        /// </summary>
        /// <param name="combo"></param>
        /// <param name="ID"></param>
        private void SelectRibbonComboItem(AACMenuItemComboBox combo, String ID)
        {
            // Clears the combo's selection, then selects the first item whose ID equals ID unless
            // ID is "0"; if nothing ends up selected, the first item is chosen and its ID saved as
            // the user's position. Example: items with IDs "3" and "7" and ID "9" end with "3"
            // selected and "3" written to the configuration. Any failure is rethrown wrapped in a
            // new exception.
            try
            {
                // A missing combo or item list leaves the selection unchanged and saves nothing.
                if (combo == null) return;
                if (combo.Items == null) return;

                // nuluju Položku
                try
                {
                    // An error while clearing the selection is ignored so that the search below
                    // still runs.
                    combo.SelectedItem = null;
                }
                catch
                {

                }

                // Hledání Položky a nastavení
                if (ID != "0")
                {
                    foreach (AACMenuItem cm in combo.Items)
                    {
                        if (cm.ID.Equals(ID))
                        {
                            try
                            {
                                // A failing assignment is ignored and the search goes on with the
                                // remaining items.
                                combo.SelectedItem = cm;
                                combo.RaiseStateChanged();
                                return;
                            }
                            catch
                            {

                            }
                        }
                    }
                }

                // Pokud nic nevyhovuje nastavím první a uložím
                if (combo.SelectedItem == null && combo.Items.Count > 0)
                {
                    // Reached for ID "0", for an ID not in the list, or when every matching
                    // assignment failed; an empty list leaves the combo without a selection.
                    combo.SelectedItem = combo.Items[0];
                    combo.RaiseStateChanged();
                    adminsettings.UserPoziceID = combo.Items[0].ID;
                    xmlConfig.EditAdminSettingsInConfig(adminsettings);
                }
            }
            catch (Exception ex)
            {
                // Callers receive the original error as the inner exception.
                throw new Exception("Nepodařilo se nastavit položku Comba v hlavním menu.", ex);
            }
        }

        /// <summary>
        /// Turns fPoziceList into one label per position, with the position's ID as text in ID and
        /// its display name in Value and DisplayName. Without a list it returns only the
        /// placeholder "Není" with ID "0", which SelectRibbonComboItem never matches by ID and
        /// picks only as the first item. Returns null when building fails, which callers treat like
        /// an empty list.
        /// </summary>
        private List<AACMenuItem> GetPoziceMenuItem()
        {
            try
            {
                List<AACMenuItem> items = new List<AACMenuItem>();

                if (fPoziceList == null)
                {
                        AACMenuItemLabel cmi = new AACMenuItemLabel("Není");
                        cmi.ID = "0";
                        cmi.Value = "Není";
                        cmi.DisplayName = "Není";
                        items.Add(cmi);
                }
                else
                {
                    // Entries keep the order of Pozice_Col; a null collection throws here, and the
                    // method returns null.
                    foreach (AA_Pozice_All_UserPrava_Item itm in fPoziceList.Pozice_Col)
                    {
                        AACMenuItemLabel cmi = new AACMenuItemLabel(itm.DisplayName);
                        cmi.ID = itm.ID.ToString();
                        cmi.Value = itm.DisplayName;
                        cmi.DisplayName = itm.DisplayName;
                        items.Add(cmi);
                    }
                }

                return items;
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.GetPozice");
                return null;
            }
        }

        /// <summary>
        /// Reloads the active profile's scanner, separator and release plus the admin settings into
        /// the shared fields, then shows the Scan, Import or Stop Import button according to the
        /// scanner's runtime type name, and shows Save With Report only for an interactive SOAP
        /// release whose DocumentSaveWithReport is "1".
        /// </summary>
        private void buttonSelectChange_Click(object sender, System.EventArgs e)
        {
            try
            {

                scanner = xmlConfig.Scaners.GetScanByKey(xmlConfig.Profiles.ActiveProfile.ScanerKey);
                separator = xmlConfig.Separates.GetSeparateByKey(xmlConfig.Profiles.ActiveProfile.SeparateKey);
                release = xmlConfig.Releases.GetReleaseByKey(xmlConfig.Profiles.ActiveProfile.ReleaseKey);
                adminsettings = xmlConfig.GetAdminSettings();

                // Matching is by exact class name, so a scanner of any other type, including a
                // subclass of these, falls to default and leaves the three buttons as they were; a
                // null scanner throws and is only logged.
                switch (scanner.GetType().Name)
                {
                    case "TScanImageControls":
                        // Ovládání skeneru přes ImageControls - Twain podpora
                        #region Set visible and enabled for scanning Control
                        btn_Scan.Visibility = AACMenuItemVisibility.Always; btn_Scan.RaiseStateChanged();
                        btn_Import.Visibility = AACMenuItemVisibility.Never; btn_Import.RaiseStateChanged(); 
                        btn_StopImport.Visibility = AACMenuItemVisibility.Never; btn_StopImport.RaiseStateChanged();
                        #endregion
                        break;

                    // Watch-folder and import scanners share this branch: while IsWatching is true
                    // only Stop Import shows and the state text reports waiting for images,
                    // otherwise only Import shows and the state returns to "Připraveno".
                    case "TScanImageWatchFolder":
                    case "TScanImageImport":
                        // Ovládání skeneru importem obrázků
                        btn_Scan.Visibility = AACMenuItemVisibility.Never; btn_Scan.RaiseStateChanged();
                        #region Set visible and enabled for scanning Control from file
                        if (IsWatching)
                        {
                            btn_Import.Visibility = AACMenuItemVisibility.Never; btn_Import.RaiseStateChanged();
                            btn_StopImport.Visibility = AACMenuItemVisibility.Always; btn_StopImport.RaiseStateChanged();
                            StavApplikace = " Čekání na objevení obrazů...";
                        }
                        else
                        {
                            btn_Import.Visibility = AACMenuItemVisibility.Always; btn_Import.RaiseStateChanged();
                            btn_StopImport.Visibility = AACMenuItemVisibility.Never; btn_StopImport.RaiseStateChanged();
                            StavApplikace = "Připraveno";
                        }
                        #endregion
                        break;

                    case "TScanTwain":  
                        // Ovládání skeneru Twain podpora
                        #region Set visible and enabled for Twain Scanning Control
                        btn_Scan.Visibility = AACMenuItemVisibility.Always; btn_Scan.RaiseStateChanged();
                        btn_Import.Visibility = AACMenuItemVisibility.Never; btn_Import.RaiseStateChanged();
                        btn_StopImport.Visibility = AACMenuItemVisibility.Never; btn_StopImport.RaiseStateChanged();
                        #endregion
                        break;

                    default:
                        break;
                }

                // Both conditions are required; any other release type, or the flag set to
                // anything but "1", hides the button.
                if ((release is TReleaseInteractiveApplicationSOAP) && (release.DocumentSaveWithReport == "1"))
                {
                    btn_SaveWithReport.Visibility = AACMenuItemVisibility.Always; btn_SaveWithReport.RaiseStateChanged();
                }
                else
                {
                    btn_SaveWithReport.Visibility = AACMenuItemVisibility.Never; btn_SaveWithReport.RaiseStateChanged();
                }
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.buttonSelectChange_Click");
            }
        }

        /// <summary>
        /// Funkce kontroluje zda-li v kontejneru nejsou nějaké dokumenty
        /// </summary>
        private void RecoverDokument()
        {
            // Offers to restore documents left as subfolders of strTempImageFolder. Declining
            // calls ClearAll, which deletes them; accepting turns each folder into a TDocument in
            // Batch and each file in the document's directory into a TPage with a 320×320
            // thumbnail, then loads the tree and opens the last page of the document made active
            // last. With no subfolders nothing happens.
            try
            {
                folders = Directory.GetDirectories(strTempImageFolder);
                // Ordinal sorting compares character codes, so folders named "1", "10" and "2" are
                // restored in that order, not numerically.
                Array.Sort(folders, StringComparer.Ordinal);
                if (folders.Length != 0)
                {
                    if (MessageBox.Show(String.Format("V aplikaci jsou neuložené {0}y, chcete obnovit?", Utils.Lokalizace("Dokument","Dokument").ToLower()), "Informace", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == System.Windows.Forms.DialogResult.No)
                    {
                        // Vyčistit kontejner
                        this.ClearAll();
                        return;
                    }

                    // An existing Batch is kept and restored documents are appended after its
                    // current children.
                    if (Batch == null)
                    {
                        Batch = new TBatch("Dávka", 0);
                    }

                    foreach (String folder in folders)
                    {
                        // The folder name becomes the document name and the batch's current child
                        // count is passed as the second argument, so with an empty Batch the
                        // folders receive 0, 1, 2 and so on in sort order.
                        TDocument doc = new TDocument(new DirectoryInfo(folder).Name, Batch.Children.Count);
                        SetDocumentProperties(doc);   // naplní properties dokumentu

                        ImageFiles = Directory.GetFiles(doc.Directory);
                        Array.Sort(ImageFiles, StringComparer.Ordinal);
                        foreach (String page in ImageFiles)
                        {
                            // Page numbers start at 1: the first file gets 1 because the document
                            // has no children yet, the second gets 2.
                            TPage scn = new TPage(page, doc.Children.Count + 1);
                            doc.Children.AddItem(scn);

                            IEImage img = new IEImage();

                            img.LoadImage(Path.Combine(doc.Directory, scn.FileName));
                            using (var fullBitmap = img.CreateBitmap())
                            {
                                // The full bitmap is disposed as soon as the 320×320 thumbnail is
                                // taken from it; the thumbnail is a separate image that the page
                                // and the document's image list keep.
                                MiniImage = fullBitmap.GetThumbnailImage(320, 320, null, System.IntPtr.Zero);
                            }

                            using (Graphics g = Graphics.FromImage(MiniImage))
                            {
                                // Width − 2 and Height − 2 keep the border's right and bottom
                                // edges inside the 320-pixel thumbnail.
                                g.DrawRectangle(Pens.Black, 0, 0, MiniImage.Width - 2, MiniImage.Height - 2);
                            }

                            scn.Thumbnail = MiniImage;
                            doc.Thumbnails.Images.Add(scn.FileName, MiniImage);

                            // The loaded image is cleared and disposed for each page, so it is not
                            // kept beyond building the thumbnail.
                            img.Clear();
                            img.Dispose();
                            Utils.LogWrite("Založena stránka: " + page, "CtlSkenovna2.RecoverDokument", Logging.LogSeverity.Info);
                        }

                        Batch.Children.AddItem(doc);
                        // Each restored document is made active in turn, so the last folder in
                        // sort order ends up active.
                        Batch.SetActiveDocument(doc);
                    }

                    if (Batch != null)
                    {
                        Utils.StartWork();

                        LoadTreeView(Batch);

                        Utils.EndWork();
                    }

                    // The active document becomes both CurrentDocument and ActiveDocument before
                    // its properties and thumbnails are shown.
                    TDocument newdoc = Batch.ActiveDocument();
                    CurrentDocument = newdoc;
                    ActiveDocument = newdoc;
                    ShowScanItemProperties(newdoc);
                    LoadImageToThumbnailList(newdoc);

                    // aktivovat aktivní Dokument
                    treeViewLayout.SelectedNode = treeViewLayout.Nodes[0].Nodes[newdoc.ID].LastNode; // vybrat naskenovaný soubor

                    // The selection is the last page node under the document's tree node; for a
                    // document without pages LastNode is null, so the viewer is left as it was.
                    if (treeViewLayout.SelectedNode != null)
                    {
                        // The selected node's page becomes CurrentPage and is loaded into the
                        // viewer.
                        TPage item = ((TPage)((ScanTreeNode)treeViewLayout.SelectedNode).ScanItem);
                        CurrentPage = item;
                        ieViewer1.Image.LoadImage(item.FilePath);
                        ieViewer1.Zoom = ieViewer1.Zoom;
                        ieViewer1.Refresh();
                        this.ShowScanItemProperties(item);
                    }
                }   // from if			
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.RecoverDokument");
            }
        }

        /// <summary>
        /// Změna indexů ve stromu
        /// </summary>
        /// <param name="Document"></param>
        private void IndexingTreeNodes(TDocument Document)
        {
            // Renumbers the page nodes under the first document node whose text equals the
            // document's name, naming them for 1, 2, 3 and so on through
            // NameCreator.TPage_CreateName; only the tree text changes, not pages or files. With
            // no matching node the tree stays as it is.
            try
            {
                foreach (TreeNode node in treeViewLayout.Nodes[0].Nodes)
                {
                    if (node.Text == Document.Name)
                    {
                        int pageNumber = 1;
                        foreach (TreeNode n in node.Nodes)
                        {
                            n.Text = NameCreator.TPage_CreateName(pageNumber);
                            pageNumber++;
                        }
                        break;
                    }
                }
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.IndexingTreeNodes");
            }
        }

        /// <summary>
        /// Přejmenuje soubor
        /// </summary>
        /// <param name="oldName"></param>
        /// <param name="newName"></param>
        /// <returns></returns>
        private bool RenameFile(string oldName, string newName)
        {
            // Returns true only when the names differ, the old file exists and File.Move succeeds;
            // the same name or a missing source give false silently, while an existing target or a
            // locked file throw inside File.Move and give false after logging.
            try
            {
                if (!newName.Equals(oldName) && File.Exists(oldName))
                {
                    File.Move(oldName, newName);
                    return true;
                }
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.RenameFile");
            }
            return false;
        }

        /// <summary>
        /// Moves a document's folder under strTempImageFolder from oldSelectNode to newSelectedNode
        /// and updates the document's status, name, bar code, directory and every page path to
        /// match. Returns true also when the old folder does not exist, leaving the document
        /// unchanged; false only when the move or an update throws, for example because the target
        /// folder already exists.
        /// </summary>
        private bool RenameFolder(TDocument document, string oldSelectNode, string newSelectedNode)
        {
            try
            {
                // vymaže náhledy a uvolní soubory (nekonečno while v deleteFolder)
                ClearThumbnails();
                // Thumbnails are cleared, the file list dropped and a collection forced before the
                // move, so image objects built from the folder's files can be released first.
                ImageFiles = null;
                GC.Collect();

                DirectoryInfo di = new DirectoryInfo(Path.Combine(strTempImageFolder, oldSelectNode));

                if (di.Exists)
                {
                    string newSelectedName = Path.Combine(strTempImageFolder, newSelectedNode);
                    Directory.Move(di.FullName, newSelectedName);

                    document.Status = TDocument.DocumentStatus.Corrected;
                    document.Name = newSelectedNode;     // prejmenuje
                    document.Directory = newSelectedName; // nastavi nový adresář
                    document.BarCode = newSelectedNode;

                    // pro kazdou stranku v dokumentu se nastavi nova cesta souboru
                    foreach (TPage p in document.Children)
                    {
                        // Only the folder part of each page path changes: a page stored as x in
                        // the old folder keeps the file name x under the new folder.
                        p.FilePath = Path.Combine(newSelectedName, Path.GetFileName(p.FilePath));
                    }
                }
                return true;
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.RenameFolder", Logging.LogSeverity.Warning);
            }
            return false;
        }

        /// <summary>
        /// Renames oldfile to newfile and returns the new path, or "" when the source is missing,
        /// the target already exists, a derived name cannot be parsed or the file stays locked
        /// through the retries. A null newfile is derived from the old file name, which must be an
        /// integer: with progress the number goes up by one, otherwise down by one.
        /// </summary>
        private string MoveFile(string oldfile, string newfile, bool progress)
        {
            try
            {
                if (File.Exists(oldfile))
                {
                    while (newfile == null)  // Nemělo by nikdy nastat, ale pro jistotu, pokud nemá zadanou cestu pak naformatuj
                    {
                        int index = 0;
                        string path = Path.GetDirectoryName(oldfile);
                        if (progress)
                        {
                            // Example: for an old file whose name without extension is "5",
                            // progress gives index 6 and otherwise 4; a non-numeric name throws
                            // FormatException, which is logged and returns "".
                            index = Convert.ToInt32(Path.GetFileNameWithoutExtension(oldfile)) + 1;
                        }
                        else
                        {
                            index = Convert.ToInt32(Path.GetFileNameWithoutExtension(oldfile)) - 1;
                        }

                        // The loop body runs once, because Path.Combine either returns a non-null
                        // path or throws.
                        newfile = Path.Combine(path, NameCreator.Image_CreateNewName(index, oldfile));
                    }

                    // Retries the rename up to three times, releasing thumbnails and waiting for the
                    // file between attempts. If the target already exists, or the file is still
                    // held, nothing is moved and "" is returned.
                    for (int c = 0; !RenameFile(oldfile, newfile); c++)
                    {
                        // Trace: failures at c = 0, 1 and 2 are each followed by a wait, and the
                        // fourth failure meets c == 3 and returns "", so the rename is tried at
                        // most four times; an existing target returns at once, since File.Move
                        // would keep failing on it.
                        if (File.Exists(newfile) || c == 3)
                        {
                            return "";
                        }
                        GC.Collect();
                        ClearThumbnails();
                        WaitForFile(oldfile);

                    }
                    return newfile; // vraci novou cestu v pripade ze se prejmenoval soubor
                }
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.MoveFile", Logging.LogSeverity.Warning);
            }
            return "";
        }

        /// <summary>
        /// Deletes one file and reports success; File.Delete does not fail for a missing file, so
        /// an already removed file counts as deleted, while a locked or protected file gives false
        /// after logging.
        /// </summary>
        private bool Delete(string fileName)
        {
            try
            {
                File.Delete(fileName);
                Utils.LogWrite("Soubor: " + fileName, "CtlSkenovna2.Delete", Logging.LogSeverity.Info);
                return true;
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.Delete", Logging.LogSeverity.Warning);
                return false;
            }
        }

        /// <summary>
        /// Deletes a folder with all its contents; any failure, including a file still in use, is
        /// logged and returns false so callers can retry.
        /// </summary>
        private bool DeleteFolder(string folderName)
        {
            try
            {
                Directory.Delete(folderName, true);
                Utils.LogWrite("Složka: " + folderName, "CtlSkenovna2.DeleteFolder", Logging.LogSeverity.Info);
                return true;
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.DeleteFolder", Logging.LogSeverity.Warning);
                return false;
            }
        }

        /// <summary>
        /// Removes every selected thumbnail: its page leaves the document's children, image list
        /// and list view, and then its file is deleted from the document's directory. The document
        /// is marked Corrected first, and after all removals the pages are renumbered and the tree,
        /// thumbnails and properties rebuilt once.
        /// </summary>
        private void ListViewDeleteItem()
        {
            try
            {
                if (lsvThumbs.SelectedItems.Count > 0)
                {
                    // Pages are looked up by list item index, so the list view's order has to
                    // match CurrentDocument.Children.
                    TDocument document = CurrentDocument;
                    document.Status = TDocument.DocumentStatus.Corrected;

                    foreach (ListViewItem itm in new ListView.SelectedListViewItemCollection(lsvThumbs))
                    {
                        ieViewer1.Image.Clear();

                        // The page is found by the item's index before either is removed; removing
                        // both shifts the remaining pages and items alike, so later indexes still
                        // line up.
                        TPage page = (TPage)document.Children[itm.Index];
                        document.Children.RemoveItem(page);
                        document.Thumbnails.Images.RemoveByKey(page.FileName);
                        lsvThumbs.Items.Remove(itm);
                        // Pending UI messages are processed so the list view shows the removal
                        // before the file is deleted.
                        Application.DoEvents();
                        // The file is deleted after the page is removed from the model and UI.
                        // Deletion is retried while there is a cached Image to release.
                        while (!Delete(Path.Combine(document.Directory, itm.Name)))
                        {
                            // A failed delete is retried only after disposing the cached Image;
                            // since Image is then null, there are at most two attempts, and a file
                            // still locked stays on disk while its page is already gone from the
                            // document.
                            if (Image != null)
                            {
                                Image.Dispose();
                                Image = null;
                            }
                            else
                            {
                                break;
                            }
                        }
                    }

                    IndexingPage(document);
                    LoadTreeView(Batch);
                    LoadImageToThumbnailList(document);
                    TreeViewLayoutRefresh(Batch);

                    ShowScanItemProperties(CurrentDocument);
                }
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.ListViewDeleteItem");
            }
        }

        private void ClearImageManager()
        {
            if (ImageManager != null)
            {
                ImageManager.Dispose();
                ImageManager = null;
            }
        }

        /// <summary>
        /// Discards the whole batch without saving: drops the batch, scan and document references,
        /// empties thumbnails, tree, viewer and property grid, then deletes every file in
        /// strTempImageFolder and every subfolder with its files. Files or folders still locked
        /// after the retries remain on disk, and errors are only logged.
        /// </summary>
        private void ClearAll()
        {
            try
            {
                Utils.LogWrite("--> Odstranění všech objektů (dokumenty, stránky)", "CtlSkenovna2.ClearAll", Logging.LogSeverity.Info);

                Batch = null;
                scan = null;
                ActiveDocument = null;
                CurrentDocument = null;

                dockThumbnails.Text = "Miniatury";
                ClearThumbnails();
                // Clearing between BeginUpdate and EndUpdate repaints the tree once instead of per
                // node.
                treeViewLayout.BeginUpdate();
                treeViewLayout.Nodes.Clear();
                treeViewLayout.EndUpdate();

                if (ieViewer1 != null)
                {
                    ieViewer1.Image.Clear();
                }

                dgvProperties.Rows.Clear();

                // Loose files in the temp folder's root are deleted first, then each subfolder's
                // files and the subfolder itself.
                ImageFiles = Directory.GetFiles(strTempImageFolder);
                // Each delete is retried up to three times, waiting for the lock and forcing
                // collection in between. A file that stays locked is left in the folder.
                foreach (string file in ImageFiles) { for (int c = 0; !Delete(file) && c < 3; c++) { WaitForFile(file); Collect(); } }

                folders = Directory.GetDirectories(strTempImageFolder);
                foreach (string folder in folders)
                {
                    ImageFiles = Directory.GetFiles(folder);
                    foreach (string file in ImageFiles) { for (int c = 0; !Delete(file) && c < 3; c++) { WaitForFile(file); Collect(); } }
                    // Directory.Delete can fail when a file reappears or is still held, so
                    // remaining files are deleted again before each of up to three retries.
                    for (int c = 0; !DeleteFolder(folder) && c < 3; c++)
                    {
                        ImageFiles = Directory.GetFiles(folder);
                        foreach (string file in ImageFiles) { for (int d = 0; !Delete(file) && d < 3; d++) { WaitForFile(file); Collect(); } }
                    }
                }

                Collect();
                GC.SuppressFinalize(this);
                GC.Collect();

                Utils.LogWrite("--> Odstranění objektů úspěšně dokončeno!", "CtlSkenovna2.ClearAll", Logging.LogSeverity.Info);
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.ClearAll");
            }
        }

        /// <summary>
        /// Timer čeká dokud nebude uvolněný soubor a následně jej uvolní
        /// </summary>
        /// <param name="fileName"></param>
        private void WaitForFile(String fileName)
        {
            // Polls until fileName can be opened for read and write. Each try runs a bounded
            // collection of up to 500 ms and then sleeps 100 ms, even after success, so 20 failed
            // tries can take about 12 seconds; a missing file also fails every try. Nothing is
            // returned, so callers attempt their own operation again afterwards.
            bool FileReady = false;
            // Polls every 100 ms until the file can be opened for read/write, at most 20 times, so
            // a file locked by another process leaves the caller's retry to give up on it.
            for (int tries = 0; !FileReady && tries < 20; tries++)
            {
                try
                {
                    Utils.LogWrite("Očekávání uvolňování souboru...", "CtlSkenovna2.WaitForFile", Logging.LogSeverity.Info);
                    this.Collect();
                    // The open fails while another handle blocks read/write access; the stream is
                    // only a probe and is closed again at once.
                    FileStream f = new FileStream(fileName, FileMode.Open, FileAccess.ReadWrite);
                    f.Close();
                    f.Dispose();
                    FileReady = true;
                }
                catch (Exception ex)
                {
                    Utils.LogWrite(ex.Message, "CtlSkenovna2.WaitForFile");
                    // On failure the viewer's image is cleared and pending UI messages are
                    // processed before the next try.
                    ieViewer1.Image.Clear();
                    Application.DoEvents();
                }
                Thread.Sleep(100);
            }
        }

        /// <summary>
        /// Runs a garbage collection and a wait for pending finalizers on a separate thread and
        /// waits at most 500 ms for it; a thread still running then is aborted, so the caller's
        /// wait is bounded by the join timeout.
        /// </summary>
        private void Collect()
        {
            Thread task = new Thread(new ThreadStart(ThreadCollector));
            Utils.LogWrite("Očekávání ukončení procesu...", "CtlSkenovna2.Collect", Logging.LogSeverity.Info);
            task.Start(); // vytvoří čekací thread
            if (!task.Join(500))
            {
                task.Abort();
            }
        }

        /// <summary>
        /// Body of the Collect thread: a full collection followed by a wait until the finalizers it
        /// queued have run.
        /// </summary>
        private void ThreadCollector()
        {
            GC.Collect();
            GC.WaitForPendingFinalizers();
        }

        /// <summary>
        /// Zlikviduje vše co je v kontejneru
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void buttonClearAll_Click(object sender, System.EventArgs e)
        {
            // Asks, for each document that has pages and is not Saved, whether to save it: Yes
            // saves, No marks it Saved, Cancel stops before anything is cleared. When every
            // question is answered, or there are no documents, ClearAll empties the batch and the
            // temp folder. Documents without pages are discarded without a question.
            try
            {
                if ((Batch != null) && (Batch.Children.Count > 0))
                {
                    // The loop walks an array taken from Batch.Children rather than the live
                    // collection.
                    foreach (TDocument d in Batch.Children.ToArray())
                    {
                        if ((d.Status != TDocument.DocumentStatus.Saved) && (d.Children.Count > 0))
                        {
                            switch (MessageBox.Show("V dokumentu " + d.Name + " jsou naskenované a neuložené soubory, které se po uzavření ztratí! Chcete uložit změny provedené v dokumentu?", "Informace", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question))
                            {
                                case DialogResult.Yes:
                                    this.SaveDocument(d);
                                    break;
                                case DialogResult.No:
                                    d.Status = TDocument.DocumentStatus.Saved;
                                    break;
                                // Cancel returns at once; documents already saved by earlier Yes
                                // answers stay saved and nothing is cleared.
                                case DialogResult.Cancel:
                                    return;
                            }
                        }
                    }
                }
                ClearAll();
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.buttonClearAll_Click");
            }
        }

        /// <summary>
        /// Nový(dávkový) dokument s barkódem nebo unikátním názvem
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void buttonNewDocument_Click(object sender, EventArgs e)
        {
            // Does nothing while Processing is set. Otherwise ensures a batch exists, asks for a
            // bar code and, for a non-empty code, adds a document of that name to the batch and
            // tree, makes it current and selects its node. Utils.EndWork runs in the finally block
            // whatever the outcome.
            if (Processing)
            {
                return;
            }

            try
            {
                if (Batch == null) // Pokud neexistuje, vytvoří kontejner
                {
                    Batch = new TBatch("Dávka", 0);
                }

                // dávkový systém
                frmAddBarCode f = new frmAddBarCode(Batch);
                f.ShowDialog();
                // The bar code is read whatever the dialog returned; an empty code adds nothing,
                // and a null one throws at the comparison and is only logged.
                String code = f.BarCode;
                Utils.StartWork();
                if (!code.Equals(""))
                {
                    AddBatchToTreeView();
                    // DirectoryInfo.Name returns only the final path part, so "12345" stays
                    // "12345" while "A\12345" becomes "12345"; the second argument is the batch's
                    // current child count, as in RecoverDokument.
                    TDocument doc = new TDocument(new DirectoryInfo(Path.Combine(strTempImageFolder, code)).Name, Batch.Children.Count);
                    ScanDocumentAdd(doc);

                    if ((Batch != null) && (Batch.Children.Count > 0))
                    {
                        // The batch's active document becomes CurrentDocument, and after the tree
                        // is refreshed its node is looked up under the batch root by
                        // CurrentDocument.ID and selected.
                        CurrentDocument = Batch.ActiveDocument();

                        TreeViewLayoutRefresh(Batch);

                        treeViewLayout.SelectedNode = treeViewLayout.Nodes[0].Nodes[CurrentDocument.ID];
                        ShowScanItemProperties(CurrentDocument);
                    }
                }
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.buttonNewDocument_Click");
            }
            finally
            {
                Utils.EndWork();
            }
        }
    }
}
