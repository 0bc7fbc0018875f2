/*
 * Hosts a scanning workspace as a user control. The constructor loads the configuration, picks the
 * scanner, separator and release from the active profile, and logs the user in. It then builds the
 * owner-drawn context menus, tree icons, menu and status bar, and calls RecoverDokument.
 * Configuration, connectors, login data and the selected-node list live in static fields, so every
 * instance shares them. Document, Page and ScanTreeNode read the tree's selected node to find the
 * current page or document. Close decides whether the host may shut down, offering to save unsaved
 * documents through SaveDocument before clearing everything.
 */
namespace SyraLia.Skenovna2 {
    using System;
    using System.Collections.Generic;
    using System.Drawing;
    using System.Windows.Forms;
    using HiComponents.IEvolution;
    using static SyraLia.Logging;
    using System.IO;
    using System.Reflection;
    using DevExpress.XtraEditors;
    using SyraLia.Skenovna2.SkenovnaCon;

    public partial class CtlSkenovna2 : System.Windows.Forms.UserControl {

        #region Promenne a vlastnosti (static)

        /// <summary>
        /// Prefix for log source names, e.g. _cMyClass + "Close" gives "CtlSkenovna2.Close".
        /// </summary>
        private const string _cMyClass = "CtlSkenovna2.";
        /// <summary>
        /// Static and created in the constructor; Authentication and SetDocumentContextMenu read
        /// it, so it must exist before either runs.
        /// </summary>
        private static ConfigManager xmlConfig;
        /// <summary>
        /// SOAP connection to the server. Authentication disposes any previous instance before
        /// assigning a new one, so only one connector is held at a time.
        /// </summary>
        private static SOAP.AthenaConnector fAthenaConnector;
        /// <summary>
        /// The constructor looks up scanner, separator and release by the keys stored in the active
        /// profile.
        /// </summary>
        private static IScan scanner;
        private static ISeparate separator;
        /// <summary>
        /// Close looks this up again before saving, so the save uses whatever profile is active at
        /// that moment.
        /// </summary>
        private static IRelease release;
        /// <summary>
        /// Read once in the constructor; supplies the barcode mask and the position ID selected in
        /// cmb_Pozice.
        /// </summary>
        private static IAdminSettings adminsettings;

        private static SkenovnaCon.ThemisConnector fThemisConnector;
        private static SkenovnaCon.AppInfo_Output fThemisAppInfo;

        /// <summary>
        /// Filled either from the server's AppInfo call (NT login) or from the login dialog; its
        /// DisplayName_User becomes fUserNameLogIn.
        /// </summary>
        private static SOAP.AppInfo_Output fAppInfo;
        /// <summary>
        /// Positions holding the SKENOVNA right; if reloading fails, the previous value stays.
        /// </summary>
        private static SOAP.AA_Pozice_All_UserPrava_Output fPoziceList;

        /// <summary>
        /// Static, so all instances share one list; each constructor replaces it with a new empty
        /// list.
        /// </summary>
        private static List<TreeNode> fSelectedNodesList;

        public static ConfigManager XmlConfig { get { return xmlConfig; } set { xmlConfig = value; } }

        public static IScan Scanner { get { return scanner; } set { scanner = value; } }

        public static ISeparate Separator { get { return separator; } set { separator = value; } }

        public static IRelease Release { get { return release; } set { release = value; } }

        public static SOAP.AthenaConnector AthenaConnector { get { return fAthenaConnector; } set { fAthenaConnector = value; } }

        public static SkenovnaCon.ThemisConnector themisConnector { get { return fThemisConnector; } set { fThemisConnector = value; } }

        public static SOAP.AppInfo_Output AppInfo { get { return fAppInfo; } set { fAppInfo = value; } }

        public static bool IsLogIn { get { return fIsLogIn; } set { fIsLogIn = value; } }

        public static string UserName { get { return fUserName; } set { fUserName = value; } }

        public static string UserPassword { get { return fUserPassword; } set { fUserPassword = value; } }

        /// <summary>
        /// "Anonym" marks that no one is logged in. Authentication tries a login only while this
        /// still holds "Anonym", and sets the static login flag from it afterwards.
        /// </summary>
        string fUserNameLogIn = "Anonym";
        #endregion

        #region Promenne a vlastnosti (non-static)

        private string AktualniZpusobSkenovani = "KDoskenovani";
        /// <summary>
        /// Path.GetTempPath ends with a separator, so this becomes the user's temp folder plus
        /// "Skenovna2\"; the constructor creates it and the Images subfolder if absent.
        /// </summary>
        private string strTempFolder = Path.GetTempPath() + @"Skenovna2\";
        private string strTempImageFolder = Path.GetTempPath() + @"Skenovna2\Images\";

        /// <summary>
        /// "D" followed by 14 digits: year, month, day, 24-hour hour, minute, second. Two calls
        /// within the same second return the same name.
        /// </summary>
        public string NewDokumentName() {
            return "D" + (DateTime.Now.ToString("yyyyMMddHHmmss"));
        }

        /// <summary>
        /// A selected page yields its parent node's document, and a selected document yields
        /// itself. Any other selection, such as a batch node, falls through to CurrentDocument. So
        /// does a null selection (NullReferenceException) or a plain TreeNode
        /// (InvalidCastException), because the catch swallows both.
        /// </summary>
        public TDocument Document() {
            try {
                if (((ScanTreeNode)selectNode).ScanItem is TPage)
                    return (TDocument)((ScanTreeNode)selectNode.Parent).ScanItem;
                else if (((ScanTreeNode)selectNode).ScanItem is TDocument)
                    return (TDocument)((ScanTreeNode)selectNode).ScanItem;
            } catch (Exception) {
            }
            return CurrentDocument;
        }

        /// <summary>
        /// An instance property backed by the static field, so setting it through one instance
        /// changes it for all.
        /// </summary>
        public List<TreeNode> selectedNodesList { get { return fSelectedNodesList; } set { fSelectedNodesList = value; } }

        /// <summary>
        /// Returns the page only when the selected node holds a TPage, otherwise null. There is no
        /// catch here, so the selection must be a ScanTreeNode.
        /// </summary>
        public TPage Page() {
            if (((ScanTreeNode)selectNode).ScanItem is TPage)
                return (TPage)((ScanTreeNode)selectNode).ScanItem;
            else return null;
        }

        /// <summary>
        /// The is-test is false for null too, so an empty selection returns null without casting.
        /// </summary>
        public ScanTreeNode ScanTreeNode() {
            if (!(selectNode is ScanTreeNode))
                return null;
            else
                return (ScanTreeNode)selectNode;
        }
        #endregion           

        #region Vlastnosti formulare
        /// <summary>
        /// Root of the scanned documents. Null is treated as "nothing to save" by Close, and as
        /// "show the item" by SetDocumentContextMenu.
        /// </summary>
        TBatch Batch;

        TreeNode oldSelectNode;
        /// <summary>
        /// The node that Document, Page and ScanTreeNode inspect.
        /// </summary>
        TreeNode selectNode;
        
        /// <summary>
        /// Tree icons in the order the constructor adds them (0 batch through 10 file); nodes refer
        /// to them by index, so the order must not change.
        /// </summary>
        ImageList il;
        /// <summary>
        /// One icon per context-menu position 0 to 6; Context_DrawItem picks the icon by the item's
        /// Index.
        /// </summary>
        ImageList ContextImageList;

        Image Image;
        Image MiniImage;
        
        Point position;

        public static bool IsScaning { get { return isScaning; } set { isScaning = value; } }

        TreeNode treeViewDragNode;
        

        ContextMenu pageContext;
        ContextMenu documentContext;
        ContextMenu listviewContext;

        /// <summary>
        /// Each Set...ContextMenu method assigns a new item here. After the constructor it holds
        /// the one made by SetListVeiwContextMenu, the last called.
        /// </summary>
        MenuItem item_SaveDocumentWithReport;

        bool isButtonSelected;

        AACMenuItemButton btn_ClearAll;
        AACMenuItemButton btn_NewDocument;
        AACMenuItemButton btn_Scan;
        AACMenuItemButton btn_Import;
        AACMenuItemButton btn_StopImport;
        AACMenuItemButton btn_Save;
        AACMenuItemButton btn_SaveWithReport;
        AACMenuItemDropDownButton ddb_Profiles;
        AACMenuItemComboBox cmb_Scale;
        AACMenuItemDropDownButton ddb_Windows;
        AACMenuItemCheckBox chb_DockStructure;
        AACMenuItemButton btn_Help;
        AACMenuItemButton btn_ButtonSelectChange;
        AACMenuItemButton btn_Authentication;
        AACMenuItemLabel rblbl_Pozice;
        AACMenuItemComboBox cmb_Pozice;
        #endregion

        #region Ovladaci prvky

        private System.ComponentModel.IContainer components;
        private System.ComponentModel.ComponentResourceManager resources;
        private IScan scan;
        private System.Windows.Forms.TreeView treeViewLayout;
        private HiComponents.IEvolution.IEViewer ieViewer1;
        private HiComponents.IEvolution.IEMulti ieMulti1;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.SplitContainer splitContainer1;
        private System.Windows.Forms.SplitContainer splitContainer2;
        private System.Windows.Forms.ListView lsvThumbs;
        private System.Windows.Forms.ImageList imglstThumbs;
        private DevExpress.XtraEditors.GroupControl gc_Pohled;
        private DevExpress.XtraEditors.GroupControl gc_Miniatury;
        private DevExpress.XtraEditors.GroupControl gc_Struktura;
        private DevExpress.XtraEditors.SimpleButton btn_CloseThumbnails;
        private DevExpress.XtraEditors.SimpleButton btn_CloseDocumentTree;
        private System.Windows.Forms.ToolTip ToolTipTreeView;
        private DevExpress.XtraEditors.SplitContainerControl splitContainerControl1;
        private DevExpress.XtraEditors.SplitContainerControl splitContainerControl2;
        private DevExpress.XtraEditors.SplitContainerControl splitContainerControl3;
        private DevExpress.XtraEditors.GroupControl groupControl1;
        private DevExpress.XtraEditors.SimpleButton simpleButton1;
        private DevExpress.XtraBars.Docking.DockManager dockPanelManager;
        private DevExpress.XtraBars.Docking.DockPanel dockPreview;
        private DevExpress.XtraBars.Docking.ControlContainer dockPreview_Container;
        private DevExpress.XtraBars.Docking.DockPanel dpStrukturaVlastnostnosti;
        private DevExpress.XtraBars.Docking.DockPanel dockStructure;
        private DevExpress.XtraBars.Docking.ControlContainer dockStructure_Container;
        private DevExpress.XtraBars.Docking.DockPanel dockProperties;
        private DevExpress.XtraBars.Docking.ControlContainer dockProperties_Container;
        private DevExpress.XtraBars.Docking.DockPanel dockThumbnails;
        private DevExpress.XtraBars.Docking.ControlContainer dockThumbnails_Container;
        private DevExpress.XtraBars.BarAndDockingController dockingController;
        private DevExpress.XtraBars.PopupMenu menuWindows;
        private DevExpress.XtraBars.BarSubItem barSubItem1;
        private DevExpress.XtraBars.BarSubItem barSubItem2;
        private System.Windows.Forms.DataGridView dgvProperties;
        private System.Windows.Forms.DataGridViewTextBoxColumn PropertyNameColumn;
        private System.Windows.Forms.DataGridViewTextBoxColumn PropertyValueColumn;

        #endregion

        #region Promenne formulare

        /// <summary>
        /// Aktualni dokument
        /// </summary>
        private TDocument ActiveDocument;
        /// <summary>
        /// Vybraný dokument
        /// </summary>
        private TDocument CurrentDocument;
        /// <summary>
        /// Vybraná stránka
        /// </summary>
        private TPage CurrentPage;

        private frmImageManager ImageManager;

        /// <summary>
        /// Zpracování dokumentů
        /// </summary>
        private bool Processing = false;        

        #region promenne pro import

        /// <summary>
        /// WatchFolder pro aktualni rocnik
        /// </summary>
        private FileSystemWatcher ImportWatchFolder = null;

        private bool IsWatching = false;

        private bool cancelAfter = false;

        #endregion promenne pro import

        #region promenne obrazku

        private string[] folders;

        #endregion promenne obrazku

        #region Vlastnost pro Znovu přiskenování

        string[] ImageFiles;

        #endregion Vlastnost pro Znovu přiskenování

        /// <summary>
        /// Static so StavApplikace can be used without an instance; it must be assigned before
        /// first use, or StavApplikace throws NullReferenceException.
        /// </summary>
        static AACMenuItemLabel rblbl_Process;

        public static string StavApplikace { get { return rblbl_Process.DisplayName; }
            // The label text is set first so that RaiseStateChanged makes the display pick up the
            // new value.
            set { rblbl_Process.DisplayName = value; rblbl_Process.RaiseStateChanged(); }
        }
        #endregion

        #region metody

        /// <summary>
        /// Tvorba formulare
        /// </summary> 

        public CtlSkenovna2() {
            // Any exception during setup is logged under "CtlSkenovna2.Load" and swallowed, so the
            // control can end up only partly initialised.
            try {               
                InitializeComponent();

                Utils.LogWrite("========= Start aplikace SyraLia-Skenovna (version: " + System.Reflection.Assembly.GetExecutingAssembly().GetName().Version + ") =========",_cMyClass + "Load",LogSeverity.Info);

                // Runs before ConfigManager is constructed, so the manager reads the file after
                // this preparation.
                XmlConfigFile.PrepareToUpgradeConfigFile();
                xmlConfig = new ConfigManager();
                selectedNodesList = new List<TreeNode>();
                // All three lookups use keys from the same ActiveProfile, so scanner, separator
                // and release match one profile.
                scanner = xmlConfig.Scaners.GetScanByKey(xmlConfig.Profiles.ActiveProfile.ScanerKey);
                separator = xmlConfig.Separates.GetSeparateByKey(xmlConfig.Profiles.ActiveProfile.SeparateKey);
                release = xmlConfig.Releases.GetReleaseByKey(xmlConfig.Profiles.ActiveProfile.ReleaseKey);
                adminsettings = xmlConfig.GetAdminSettings();
                // Copies the barcode mask into the static Utils field used by barcode handling.
                Utils.barcodemask = adminsettings.BarCodeMask;
                // Both the PDF and the barcode libraries are licensed from the same license file,
                // before any use.
                new Aspose.Pdf.License().SetLicense("Aspose.Total.lic");
                new Aspose.BarCode.License().SetLicense("Aspose.Total.lic");

                // Login comes before localization because InitLocalization takes the connector,
                // and it is called only when the login flag ended up true.
                Authentication();
                if (fIsLogIn) {
                    Utils.InitLocalization(fAthenaConnector);
                }

                this.BackColor = System.Drawing.ColorTranslator.FromHtml("#E3EFFF");
                this.ForeColor = System.Drawing.ColorTranslator.FromHtml("#113773");

                resources = new System.ComponentModel.ComponentResourceManager(typeof(CtlSkenovna2));

                this.ieViewer1.MouseWheel += new MouseEventHandler(ieViewer1_MouseWheel);
                
                // The icon list must exist before any owner-drawn menu item is painted. Batch is
                // still null here, so the document menu's Rescan and RemoveBarCode items start
                // visible.
                SetContextMenuImageList();
                SetPageContextMenu();
                SetDocumentContextMenu();
                SetListVeiwContextMenu();

                // Indices 0 to 10 follow this add order; tree nodes select their icons by these
                // numbers.
                il = new ImageList();
                il.Images.Add(Skenovna2.Properties.Resources.batch);
                il.Images.Add(Skenovna2.Properties.Resources.closeFolder);
                il.Images.Add(Skenovna2.Properties.Resources.openFolder);
                il.Images.Add(Skenovna2.Properties.Resources.openSavedFolder);
                il.Images.Add(Skenovna2.Properties.Resources.activeFolder);
                il.Images.Add(Skenovna2.Properties.Resources.activeSavedFolder);
                il.Images.Add(Skenovna2.Properties.Resources.attachment);
                il.Images.Add(Skenovna2.Properties.Resources.activeAttachment);
                il.Images.Add(Skenovna2.Properties.Resources.savedAttachment);
                il.Images.Add(Skenovna2.Properties.Resources.activeSavedAttachment);
                il.Images.Add(Skenovna2.Properties.Resources.file);
                treeViewLayout.ImageList = il;

                // Builds the menu, including cmb_Pozice, which the later SelectRibbonComboItem
                // call fills in from admin settings.
                CreateMenu();
                CreateStatusBar();
                SetDockingDefaultStyle();

                // CreateDirectory is used only when the folder is missing, so existing temp
                // content stays.
                if (!Directory.Exists(strTempFolder))
                    System.IO.Directory.CreateDirectory(strTempFolder);
                if (!Directory.Exists(strTempImageFolder))
                {
                    Directory.CreateDirectory(strTempImageFolder);
                }

                SelectRibbonComboItem(cmb_Pozice, adminsettings.UserPoziceID);

                // Called after the temp folders exist.
                RecoverDokument();

                // GetType().Equals matches only the exact TScanImageControls type, not a subclass.
                // The frmComponents object is constructed with the scanner before
                // EditScanerInConfig writes the scanner back to the configuration.
                if (scanner.GetType().Equals(typeof(TScanImageControls))) {
                    frmComponents frmComponents = new frmComponents(scanner);
                    xmlConfig.EditScanerInConfig(scanner);

                }
            }
            catch (Exception e) {
                // Only the message is logged; the stack trace is dropped.
                Utils.LogWrite(e.Message, _cMyClass + "Load");
            }
        }

        private void CtlSkenovna2_Load(object sender, EventArgs e) {        
        }

        /// <summary>
        /// Signs the user in through Windows credentials or a login dialog, depending on admin
        /// settings, then sets the login flag and loads positions.
        /// </summary>
        private void Authentication() {
            try {
                // The setting is converted to an integer and then to bool, so "0" skips login and
                // any other number enables it. A non-numeric value throws FormatException, which
                // the outer catch reports and which leaves the user logged out.
                if (!Convert.ToBoolean(Convert.ToInt32(xmlConfig.GetAdminSettings().Authentication))) {
                    return;
                }

                Utils.LogWrite("Přihlášeni uživatele...", _cMyClass + "Authentication", LogSeverity.Info);
                // NT mode: the connector uses the process's default Windows credentials and a
                // fresh cookie container, and the AppInfo call confirms who is signed in.
                if (Convert.ToBoolean(Convert.ToInt32(xmlConfig.GetAdminSettings().AuthenticationNT))) {
                    // Only attempted while still anonymous, so a repeat call after a successful
                    // login skips the server and just re-evaluates the flag.
                    if (fUserNameLogIn.Equals("Anonym")) {
                        if (fAthenaConnector != null) {
                            fAthenaConnector.Dispose();
                            fAthenaConnector = null;
                        }
                        fAthenaConnector = new SOAP.AthenaConnector();
                        fAthenaConnector.Url = xmlConfig.GetAdminSettings().SoapUrl;
                        fAthenaConnector.Credentials = System.Net.CredentialCache.DefaultCredentials;
                        fAthenaConnector.CookieContainer = new System.Net.CookieContainer();
                        try {
                            // On success the stored name and password are cleared, because NT
                            // login uses neither. On failure the new connector stays assigned, but
                            // fUserNameLogIn remains "Anonym", so the flag becomes false.
                            fAppInfo = fAthenaConnector.AppInfo(new SOAP.AppInfo_Input());
                            Utils.LogWrite("Přihlášený uživatel: " + string.Format("{0} [{1}], Pozice: {2} [{3}]", fAppInfo.ID_User, fAppInfo.DisplayName_User, fAppInfo.ID_Pozice, fAppInfo.DisplayName_Pozice), _cMyClass + "Authentication", LogSeverity.Info);
                            fUserName = string.Empty;
                            fUserPassword = string.Empty;
                            fUserNameLogIn = fAppInfo.DisplayName_User;
                        } catch (Exception ex) {
                            Utils.LogWrite(ex.Message, _cMyClass + "Authentication");
                            MessageBox.Show(Utils.ReturnErrorMessage(ex.Message, null), "Chyba přihlášení", MessageBoxButtons.OK, MessageBoxIcon.Error);
                        }
                    }
                } else {
                    if (fUserNameLogIn.Equals("Anonym")) {
                        // Dialog mode: on OK the control takes over the dialog's connector, app
                        // info and credentials; any other result leaves the user anonymous and
                        // logs that.
                        frmAuthentication auth = new frmAuthentication(xmlConfig);
                        auth.NazevFormulare = "Přihlášení";
                        auth.Prihlaseni = UserAuthentication.NewUser;
                        if (auth.ShowDialog(this) == DialogResult.OK) {
                            if (fAthenaConnector != null) {
                                fAthenaConnector.Dispose();
                                fAthenaConnector = null;
                            }
                            fAthenaConnector = auth.AthenaConnector;
                            try {
                                fAppInfo = auth.AppInfo;
                                fUserNameLogIn = fAppInfo.DisplayName_User;
                                fUserName = auth.UserName;
                                fUserPassword = auth.UserPassword;
                            } catch (Exception ex) {
                                Utils.LogWrite(ex.Message, _cMyClass + "Authentication");
                                MessageBox.Show(Utils.ReturnErrorMessage(ex.Message, null), "Chyba přihlášení", MessageBoxButtons.OK, MessageBoxIcon.Error);
                            }
                        } else {
                            Utils.LogWrite("Přihlášený uživatel: " + "Anonym", _cMyClass + "Authentication", LogSeverity.Info);
                        }
                    }
                }

                // The flag follows fUserNameLogIn. Only a named user gets the position list loaded
                // and the position combo set from admin settings.
                if (fUserNameLogIn.Equals("Anonym")) {
                    fIsLogIn = false;
                } else {
                    fIsLogIn = true;
                    GetPozicePravoSkenovna();
                    SelectRibbonComboItem(cmb_Pozice, adminsettings.UserPoziceID);
                }
            } catch (Exception ex) {
                Utils.LogWrite("Chyba pří přihlášení uživatele: " + ex.Message, _cMyClass + "Authentication");
                MessageBox.Show(Utils.ReturnErrorMessage(ex.Message, null), "Chyba přihlášení", MessageBoxButtons.OK, MessageBoxIcon.Error);
                fIsLogIn = false;
            }
        }

        /// <summary>
        /// Asks the server for positions where the user holds the right key "SKENOVNA". With no
        /// connector it does nothing, and a failed call is only logged.
        /// </summary>
        private void GetPozicePravoSkenovna() {
            try {
                if (fAthenaConnector != null) {
                    Utils.LogWrite("Načíst seznam pozic s pravém SKENOVNA...", _cMyClass + "GetPozicePravoSkenovna", LogSeverity.Info);
                    SOAP.AA_Pozice_All_UserPrava_Input inp = new SOAP.AA_Pozice_All_UserPrava_Input();
                    // The right key sent to the server; the result is stored in fPoziceList.
                    inp.Key_Prava = "SKENOVNA";
                    fPoziceList = fAthenaConnector.AA_Pozice_All_UserPrava(inp);
                    Utils.LogWrite("Seznam pozic s pravém SKENOVNA byl úspěšně načten", _cMyClass + "GetPozicePravoSkenovna", LogSeverity.Info);
                }
            } catch (Exception ex) {
                Utils.LogWrite("Chyba pří načítání pozic s právem SKENOVNA: " + ex.Message, _cMyClass + "GetPozicePravoSkenovna");
            }
        }

        /// <summary>
        /// Returns true when the host may close, and false when the user picks Cancel or when Yes
        /// leaves a document unsaved. An exception is logged and still returns true.
        /// </summary>
        public bool Close() {
            try {
                // With no batch, or every document already saved, cleanup happens without asking.
                if (Batch == null || Batch.IsAllSaved()) {
                    ClearAll();
                    ieViewer1.Dispose();
                    frmComponents.ComponentsDispose();
                    Utils.LogWrite("========= Konec aplikace Skenovna (version: " + System.Reflection.Assembly.GetExecutingAssembly().GetName().Version + ") =========", _cMyClass + "Close", LogSeverity.Info);
                    return true;
                } else {
                    DialogResult result = MessageBox.Show("V aplikaci jsou neuložené soubory, které se po uzavření ztratí. Chcete uložit změny provedené v dokumentu?", "Informace", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question);
                    switch (result) {
                        case DialogResult.Yes:
                            // Re-reads the release from the active profile so saving uses the
                            // current profile's release.
                            release = xmlConfig.Releases.GetReleaseByKey(xmlConfig.Profiles.ActiveProfile.ReleaseKey);
                            // Iterates over a copy, so the loop is unaffected if saving changes
                            // Batch.Children.
                            foreach (TDocument doc in Batch.Children.ToArray()) {
                                SaveDocument(doc);
                            }
                            // A save that was cancelled or failed keeps the window open with the
                            // documents, as Cancel does.
                            if (Batch != null && !Batch.IsAllSaved())
                                return false;
                            // ClearAll runs before the viewer is disposed, and the shared
                            // frmComponents resources are released last.
                            ClearAll();
                            ieViewer1.Dispose();
                            frmComponents.ComponentsDispose();
                            Utils.LogWrite("========= Konec aplikace Skenovna (version: " + System.Reflection.Assembly.GetExecutingAssembly().GetName().Version + ") =========", _cMyClass + "Close", LogSeverity.Info);
                            return true;

                        case DialogResult.No:
                            ClearAll();
                            ieViewer1.Dispose();
                            frmComponents.ComponentsDispose();
                            Utils.LogWrite("========= Konec aplikace Skenovna (version: " + System.Reflection.Assembly.GetExecutingAssembly().GetName().Version + ") =========", _cMyClass + "Close", LogSeverity.Info);
                            return true;

                        case DialogResult.Cancel:
                            return false;

                    }
                }
            }
            catch (Exception ex) {
                Utils.LogWrite(ex.Message, _cMyClass + "Close");
            }
            // Reached after a logged exception, so an error during closing still lets the host
            // close.
            return true;
        }

        /// <summary>
        /// TIFF gives ".tif", JPEG gives ".jpg", and any other type falls back to ".tiff".
        /// </summary>
        public static string GetImageFormat(FileType FileType) {
            switch (FileType) {
                case FileType.TIFF:
                    return ".tif";
                case FileType.JPEG:
                    return ".jpg";
            }
            return ".tiff";
        }

        /// <summary>
        /// Builds the page menu with seven items in the same order as ContextImageList. Hidden
        /// items keep their positions so each visible item's Index still matches its icon. For a
        /// page, only the barcode and delete actions are shown.
        /// </summary>
        private void SetPageContextMenu() {
            pageContext = new ContextMenu();

            MenuItem Rename = new MenuItem("Přejmenovat");
            Rename.Index = 0;
            Rename.Visible = false;

            MenuItem Rescan = new MenuItem("Přiskenovat");
            Rescan.Index = 1;
            Rescan.Visible = false;

            MenuItem Save = new MenuItem("Uložit");
            Save.Index = 2;
            Save.Visible = false;

            item_SaveDocumentWithReport = new MenuItem("Uložit s protokolem");
            item_SaveDocumentWithReport.Index = 3;
            item_SaveDocumentWithReport.Visible = false;

            MenuItem BarCode = new MenuItem("Doplnit čárovým kódem");
            BarCode.Index = 4;
            // Owner drawing needs both MeasureItem for the size and DrawItem for painting, so
            // every visible item wires the two handlers.
            BarCode.OwnerDraw = true;//Custom draw
            BarCode.Click += new EventHandler(akce_AddBarCodeToItem_Click);
            BarCode.DrawItem += new DrawItemEventHandler(Context_DrawItem);
            BarCode.MeasureItem += new MeasureItemEventHandler(Context_MeasureItem);

            MenuItem RemoveBarCode = new MenuItem("Zrušit čárový kód");
            RemoveBarCode.Index = 5;
            RemoveBarCode.Visible = false;

            MenuItem Delete = new MenuItem("Odstranit");
            Delete.Index = 6;
            Delete.OwnerDraw = true;//Custom draw
            Delete.Click += new EventHandler(akce_DeleteItem_Click);
            Delete.DrawItem += new DrawItemEventHandler(Context_DrawItem);
            Delete.MeasureItem += new MeasureItemEventHandler(Context_MeasureItem);

            pageContext.MenuItems.AddRange(new MenuItem[] { Rename, Rescan, Save, item_SaveDocumentWithReport, BarCode, RemoveBarCode, Delete });
        }

        /// <summary>
        /// Visibility here is decided when the menu is built, not when it opens, from the Batch
        /// state and the active profile's release at that moment.
        /// </summary>
        private void SetDocumentContextMenu() {
            documentContext = new ContextMenu();

            MenuItem Rescan = new MenuItem("Přiskenovat");
            Rescan.Index = 0;
            Rescan.OwnerDraw = true;//Custom draw
            if (Batch == null)
                Rescan.Visible = true;
            else {
                // Rescan shows for a null batch or one with more than one document, e.g. 2
                // documents show it and 1 hides it.
                if (Batch.Children.Count > 1)
                    Rescan.Visible = true;
                else
                    Rescan.Visible = false;
            }
            Rescan.Click += new EventHandler(akce_RescanDocument_Click);
            Rescan.DrawItem += new DrawItemEventHandler(Context_DrawItem);
            Rescan.MeasureItem += new MeasureItemEventHandler(Context_MeasureItem);

            MenuItem Rename = new MenuItem("Přejmenovat");
            Rename.Index = 1;
            Rename.OwnerDraw = true;//Custom draw
            Rename.Click += new EventHandler(akce_RenameItem_Click);
            Rename.DrawItem += new DrawItemEventHandler(Context_DrawItem);
            Rename.MeasureItem += new MeasureItemEventHandler(Context_MeasureItem);

            MenuItem Save = new MenuItem("Uložit");
            Save.Index = 2;
            Save.OwnerDraw = true;//Custom draw
            Save.Click += new EventHandler(akce_SaveDocumentItem_Click);
            Save.DrawItem += new DrawItemEventHandler(Context_DrawItem);
            Save.MeasureItem += new MeasureItemEventHandler(Context_MeasureItem);

            item_SaveDocumentWithReport = new MenuItem("Uložit s protokolem");
            item_SaveDocumentWithReport.Index = 3;
            // A local lookup that shadows the static release field. Save-with-report appears only
            // for TReleaseInteractiveApplicationSOAP with DocumentSaveWithReport equal to "1".
            IRelease release = xmlConfig.Releases.GetReleaseByKey(xmlConfig.Profiles.ActiveProfile.ReleaseKey);
            if (release is TReleaseInteractiveApplicationSOAP && release.DocumentSaveWithReport == "1") {
                item_SaveDocumentWithReport.Visible = true;
                item_SaveDocumentWithReport.OwnerDraw = true;//Custom draw
                item_SaveDocumentWithReport.Click += new EventHandler(akce_SaveDocumentWithReportItem_Click);
                item_SaveDocumentWithReport.DrawItem += new DrawItemEventHandler(Context_DrawItem);
                item_SaveDocumentWithReport.MeasureItem += new MeasureItemEventHandler(Context_MeasureItem);
            } else
                item_SaveDocumentWithReport.Visible = false;

            MenuItem BarCode = new MenuItem("Doplnit čárovým kódem");
            BarCode.Index = 4;
            BarCode.Visible = false;

            MenuItem RemoveBarCode = new MenuItem("Zrušit čárový kód");
            RemoveBarCode.Index = 5;
            RemoveBarCode.OwnerDraw = true;//Custom draw
            if (Batch == null)
                RemoveBarCode.Visible = true;
            else {
                // RemoveBarCode shows only when the batch has more than one document and the
                // current document exists and has at least one child.
                if (Batch.Children.Count > 1 && Document() != null && Document().Children.Count > 0)
                    RemoveBarCode.Visible = true;
                else
                    RemoveBarCode.Visible = false;
            }
            RemoveBarCode.Click += new EventHandler(akce_RemoveBarCode_Click);
            RemoveBarCode.DrawItem += new DrawItemEventHandler(Context_DrawItem);
            RemoveBarCode.MeasureItem += new MeasureItemEventHandler(Context_MeasureItem);

            MenuItem Delete = new MenuItem("Odstranit");
            Delete.Index = 6;
            Delete.OwnerDraw = true;//Custom draw
            Delete.Click += new EventHandler(akce_DeleteItem_Click);
            Delete.DrawItem += new DrawItemEventHandler(Context_DrawItem);
            Delete.MeasureItem += new MeasureItemEventHandler(Context_MeasureItem);

            documentContext.MenuItems.AddRange(new MenuItem[] { Rescan, Rename, Save, item_SaveDocumentWithReport, BarCode, RemoveBarCode, Delete });
        }

        /// <summary>
        /// Same seven positions as the other menus, but only Delete is visible, and it goes to the
        /// list-view delete handler.
        /// </summary>
        private void SetListVeiwContextMenu() {
            listviewContext = new ContextMenu();

            MenuItem Rename = new MenuItem("Přejmenovat");
            Rename.Index = 0;
            Rename.Visible = false;

            MenuItem Rescan = new MenuItem("Přiskenovat");
            Rescan.Index = 1;
            Rescan.Visible = false;

            MenuItem Save = new MenuItem("Uložit");
            Save.Index = 2;
            Save.Visible = false;

            item_SaveDocumentWithReport = new MenuItem("Uložit s protokolem");
            item_SaveDocumentWithReport.Index = 3;
            item_SaveDocumentWithReport.Visible = false;

            MenuItem BarCode = new MenuItem("Doplnit čárovým kódem");
            BarCode.Index = 4;
            BarCode.Visible = false;

            MenuItem RemoveBarCode = new MenuItem("Zrušit čárový kód");
            RemoveBarCode.Index = 5;
            RemoveBarCode.Visible = false;

            MenuItem Delete = new MenuItem("Odstranit");
            Delete.Index = 6;
            Delete.OwnerDraw = true;//Custom draw
            Delete.Click += new EventHandler(akce_ListViewDeleteItem_Click);
            Delete.DrawItem += new DrawItemEventHandler(Context_DrawItem);
            Delete.MeasureItem += new MeasureItemEventHandler(Context_MeasureItem);

            listviewContext.MenuItems.AddRange(new MenuItem[] { Rename, Rescan, Save, item_SaveDocumentWithReport, BarCode, RemoveBarCode, Delete });
        }

        /// <summary>
        /// Seven 16x16, 8-bit icons in menu-position order 0 to 6 (rescan, rename, save, save with
        /// report, add barcode, remove barcode, delete).
        /// </summary>
        private void SetContextMenuImageList() {
            ContextImageList = new ImageList();
            ContextImageList.Images.Add(Skenovna2.Properties.Resources.img_rescanDocument);
            ContextImageList.Images.Add(Skenovna2.Properties.Resources.img_renameItem);
            ContextImageList.Images.Add(Skenovna2.Properties.Resources.img_savedocumentItem);
            ContextImageList.Images.Add(Skenovna2.Properties.Resources.img_savedocumentwithreportItem);
            ContextImageList.Images.Add(Skenovna2.Properties.Resources.img_addBarCodeToItem);
            ContextImageList.Images.Add(Skenovna2.Properties.Resources.img_removeBarCode);
            ContextImageList.Images.Add(Skenovna2.Properties.Resources.img_deleteItem);
            ContextImageList.ImageSize = new System.Drawing.Size(16, 16);
            ContextImageList.ColorDepth = ColorDepth.Depth8Bit;
        }

        /// <summary>
        /// Sizes an owner-drawn item from its text in Tahoma 8, adding 5 px of height and 30 px of
        /// width for the icon. The float sizes are truncated, e.g. 13.8 by 60.4 becomes 18 by 90.
        /// </summary>
        private void Context_MeasureItem(object sender, MeasureItemEventArgs e) {
            //Change item height according to itemText
            MenuItem item = (MenuItem)sender;
            Font fn = new Font("Tahoma", 8);

            e.ItemHeight = (int)e.Graphics.MeasureString(item.Text, fn).Height + 5;
            e.ItemWidth = (int)e.Graphics.MeasureString(item.Text, fn).Width + 30;
        }

        /// <summary>
        /// Paints the background, the icon chosen by the item's Index at 3 px left and 2 px down,
        /// and the text starting at 25 px, clear of the 16 px icon.
        /// </summary>
        private void Context_DrawItem(object sender, DrawItemEventArgs e) {
            MenuItem item = (MenuItem)sender;
            e.DrawBackground();
            Image image = ContextImageList.Images[item.Index];
            e.Graphics.DrawImage(image, e.Bounds.Left + 3, e.Bounds.Top + 2);
            e.Graphics.DrawString(item.Text, e.Font, new System.Drawing.SolidBrush(e.ForeColor), e.Bounds.Left + 25, e.Bounds.Top + 3);
        }

        #endregion
    }
}
