/*
 * Runs the control's scan-and-save workflow. A toolbar click picks a scanner implementation from
 * the active profile's scanner key, wires its page events and the separator's document event to
 * handlers in this partial class, runs the scan or toggles a folder watcher, and unwires the
 * handlers afterwards. Each page passes through ScanPageAdd, which numbers it and adds a tree
 * node, and then ScanPageDone, which builds its thumbnail; ScanDocumentAdd starts a new document
 * in the batch or reopens one with the same barcode. Saving walks the batch and sends each
 * document through a Themis connector, an interactive SOAP release with its dialogs, or a PDF/TIFF
 * export release, and can delete the saved pages afterwards. The handlers share Batch,
 * ActiveDocument, CurrentPage, the scanner field and the Processing flag, so a page's ScanPageAdd
 * must run before its ScanPageDone.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using System.Diagnostics;
using System.IO;

using HiComponents.IEvolution;
using Bytescout.BarCodeReader;
using Aspose.BarCode.BarCodeRecognition;

using SyraLia.Skenovna2.SkenovnaCon;
using SyraLia.Skenovna2.SOAP;
using DevExpress.XtraBars;
using DevExpress.XtraBars.Ribbon;

namespace SyraLia.Skenovna2
{
    public partial class CtlSkenovna2 : UserControl
    {
        #region Metody

        /// <summary>
        /// Returns at once while Processing is set, so a click during a save starts no scan. The
        /// branch is chosen by the runtime class name of the configured scanner object, so the case
        /// strings must match those class names exactly; a type with no case skips straight to the
        /// finally block.
        /// </summary>
        private void buttonScan_Click(object sender, EventArgs e)
        {

            if (Processing)
            {
                return;
            }

            try
            {
                Utils.StartWork();

                // A configured TScanTwain instance, for example, yields "TScanTwain" here. The
                // same lookup by ScanerKey is repeated in each branch to build the scanner.
                string zpusobSkenovani = xmlConfig.Scaners.GetScanByKey(xmlConfig.Profiles.ActiveProfile.ScanerKey).GetType().Name;
                switch (zpusobSkenovani)
                {
                    case "TScanImageControls":
                        scanner = new TScanImageControls(xmlConfig.Scaners.GetScanByKey(xmlConfig.Profiles.ActiveProfile.ScanerKey));
                        // Handlers are attached on every click and removed in the finally block,
                        // so each event has one subscription per click. The separator's
                        // OnDocumentAdd is wired the same way so that document breaks found during
                        // this scan reach ScanDocumentAdd.
                        scanner.OnStartScan += new StartScanEventHandler(StartScan_Click);
                        scanner.OnStopScan += new StopScanEventHandler(StopScan_Click);
                        scanner.OnPageAdd += new PageAddEventHandler(ScanPageAdd);
                        scanner.OnPageDone += new PageDoneEventHandler(ScanPageDone);
                        separator.OnDocumentAdd += new DocumentAddEventHandler(ScanDocumentAdd);
                        // isScaning is a static flag set by StartScan_Click and cleared by
                        // StopScan_Click. Here it makes the same button either start an
                        // image-control scan or stop one.
                        if (!isScaning)
                        {
                            StartScan();
                        }
                        else
                        {
                            scanner.StopScan();
                        }
                        break;
                    case "TScanTwain":
                        scanner = new TScanTwain(xmlConfig.Scaners.GetScanByKey(xmlConfig.Profiles.ActiveProfile.ScanerKey));
                        scanner.OnStartScan += new StartScanEventHandler(StartScan_Click);
                        scanner.OnStopScan += new StopScanEventHandler(StopScan_Click);
                        scanner.OnPageAdd += new PageAddEventHandler(ScanPageAdd);
                        scanner.OnPageDone += new PageDoneEventHandler(ScanPageDone);
                        separator.OnDocumentAdd += new DocumentAddEventHandler(ScanDocumentAdd);
                        // The TWAIN branch always starts a scan and does not consult isScaning.
                        StartScan();
                        break;
                    case "TScanImageWatchFolder":
                        // The watch-folder branch is a toggle. The first click creates a
                        // FileSystemWatcher, but only when the configured folder exists. The next
                        // click disables and disposes that watcher.
                        if (!IsWatching)
                        {
                            scanner = new TScanImageWatchFolder(xmlConfig.Scaners.GetScanByKey(xmlConfig.Profiles.ActiveProfile.ScanerKey));
                            string editImportFolder = scanner.ImportWatchFolder;
                            if (editImportFolder != null && System.IO.Directory.Exists(editImportFolder))
                            {
                                IsWatching = true;
                                this.ImportWatchFolder = new System.IO.FileSystemWatcher();
                                // With the control as SynchronizingObject, Created events are
                                // marshalled onto the UI thread. OnCreatedFileInFolder needs this
                                // because it updates the tree view, list view and image viewer.
                                this.ImportWatchFolder.SynchronizingObject = this;
                                Utils.LogWrite("--> Start importu z adresáře...", "CtlSkenovna2.buttonScan_Click", Logging.LogSeverity.Info);
                                this.ImportWatchFolder.Filter = "*.*";
                                this.ImportWatchFolder.Path = editImportFolder;
                                this.ImportWatchFolder.NotifyFilter = System.IO.NotifyFilters.FileName | System.IO.NotifyFilters.DirectoryName | System.IO.NotifyFilters.LastWrite | System.IO.NotifyFilters.LastAccess;
                            // Every new file in the folder goes to OnCreatedFileInFolder, which
                            // builds its own scanner for that one path.
                            this.ImportWatchFolder.Created += new System.IO.FileSystemEventHandler(OnCreatedFileInFolder);
                                this.ImportWatchFolder.EnableRaisingEvents = true;
                                // These subscriptions serve only the initial StartScan below. The
                                // finally block removes them, and later files are wired separately
                                // in OnCreatedFileInFolder.
                                scanner.OnPageAdd += new PageAddEventHandler(ScanPageAdd);
                                scanner.OnPageDone += new PageDoneEventHandler(ScanPageDone);
                                separator.OnDocumentAdd += new DocumentAddEventHandler(ScanDocumentAdd);
                                StartScan();
                            }
                            else
                            {
                                // A null or missing folder only shows a warning. IsWatching stays
                                // false, so the next click tries again.
                                MessageBox.Show("Složka neuvedena nebo neexistuje!", "Varování", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                            }
                        }
                        else
                        {
                            this.IsWatching = false;
                            this.ImportWatchFolder.EnableRaisingEvents = false;
                            this.ImportWatchFolder.Dispose();
                            Utils.LogWrite("--> Import z adresáře ukončen!", "CtlSkenovna2.buttonScan_Click", Logging.LogSeverity.Info);
                        }
                        // In both directions of the toggle the selection mode is refreshed by
                        // setting isButtonSelected and calling buttonSelectChange_Click directly.
                        isButtonSelected = true;
                        buttonSelectChange_Click(this, new EventArgs());
                        break;
                    // The import branch attaches no start or stop handlers, so the Scan and Stop
                    // buttons are not switched for it.
                    case "TScanImageImport":
                        scanner = new TScanImageImport(xmlConfig.Scaners.GetScanByKey(xmlConfig.Profiles.ActiveProfile.ScanerKey));
                        scanner.OnPageAdd += new PageAddEventHandler(ScanPageAdd);
                        scanner.OnPageDone += new PageDoneEventHandler(ScanPageDone);
                        separator.OnDocumentAdd += new DocumentAddEventHandler(ScanDocumentAdd);
                        this.StartScan();
                        break;
                }
            }
            catch (Exception ex)
            {
                // Errors from building or running the scanner are logged and shown; the finally
                // block still runs afterwards.
                Utils.LogWrite(ex.Message, "CtlSkenovna2.buttonScan_Click");
                MessageBox.Show(ex.Message, "Scanning Failed");
            }
            finally
            {
                // Each removal uses a new delegate instance. C# delegate removal matches by target
                // and method, so these lines detach the handlers attached above.
                scanner.OnStartScan -= new StartScanEventHandler(StartScan_Click);
                scanner.OnStopScan -= new StopScanEventHandler(StopScan_Click);
                scanner.OnPageAdd -= new PageAddEventHandler(ScanPageAdd);
                scanner.OnPageDone -= new PageDoneEventHandler(ScanPageDone);
                separator.OnDocumentAdd -= new DocumentAddEventHandler(ScanDocumentAdd);

                // StartScan also calls EndWork in its own finally block, so a click that scans
                // reaches EndWork twice.
                Utils.EndWork();

                // Brings the parent form back to the front once the scan's dialogs or driver
                // windows have closed.
                FindForm().Activate();
            }
        }

        /// <summary>
        /// Runs the current scanner with the whole configuration. Page and document events fire
        /// during Scan and fill Batch, so by the time Scan returns, the last page of the active
        /// document can be selected and displayed.
        /// </summary>
        private void StartScan()
        {
            try
            {
                scanner.Scan(xmlConfig);
                if (Batch != null)
                {
                    if (Batch.Children.Count > 0)
                    {
                        // In the tree, node 0 is the batch and its children are indexed by
                        // document ID, with LastNode being the most recently added page. This step
                        // relies on ActiveDocument.ID matching the node's position.
                        treeViewLayout.SelectedNode = treeViewLayout.Nodes[0].Nodes[ActiveDocument.ID].LastNode;
                        if (treeViewLayout.SelectedNode != null)
                        {
                            TPage tPage = (TPage)((ScanTreeNode)treeViewLayout.SelectedNode).ScanItem;
                            // The page file is found under the active document's directory by the
                            // FileName that ScanPageAdd assigned, for example "003" plus the
                            // page's extension.
                            ieViewer1.Image.LoadImage(Path.Combine(ActiveDocument.Directory, tPage.FileName));
                            // Reassigns the current zoom so that it is applied to the newly loaded
                            // image before the refresh.
                            ieViewer1.Zoom = ieViewer1.Zoom;
                            ieViewer1.Refresh();
                            ShowScanItemProperties(tPage);
                        }
                    }
                }
                // The status text tells whether a folder watcher is waiting for files or the
                // control is idle.
                if (IsWatching)
                {
                    StavApplikace = " Čekání na objevení obrazů...";
                }
                else
                {
                    StavApplikace = "Připraveno";
                }
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.StartScan");
                MessageBox.Show(ex.Message, "Scanning Failed");
            }
            finally
            {
                Utils.EndWork();
            }
        }

        /// <summary>
        /// Raised by the scanner when a scan starts. Only when the scanner's Process is "Batch"
        /// does it set the static scanning flag and swap the Scan button for a Stop button labelled
        /// with its F3 hint. Other process modes leave the buttons as they are.
        /// </summary>
        private void StartScan_Click()
        {
            if (scanner.Process.Equals("Batch"))
            {
                CtlSkenovna2.isScaning = true;

                btn_Scan.Visibility = AACMenuItemVisibility.Never;
                btn_Scan.RaiseStateChanged();

                btn_StopImport.Visibility = AACMenuItemVisibility.Always;
                btn_StopImport.DisplayName = "Zastavit";
                btn_StopImport.SuperTip = new AACMenuSuperTip("Zastavit skenování (F3)");
                btn_StopImport.RaiseStateChanged();
            }
        }

        /// <summary>
        /// Undoes StartScan_Click without checking the process mode: it clears the flag, shows the
        /// stopping status, and restores the Scan button while hiding Stop.
        /// </summary>
        private void StopScan_Click()
        {
            CtlSkenovna2.isScaning = false;
            StavApplikace = "Zastavení skenování...";

            btn_Scan.Visibility = AACMenuItemVisibility.Always;
            btn_Scan.RaiseStateChanged();

            btn_StopImport.Visibility = AACMenuItemVisibility.Never;
            btn_StopImport.RaiseStateChanged();
        }

        /// <summary>
        /// Each created file gets a fresh TScanImageWatchFolder built from the file's full path. It
        /// is wired and scanned like a click and then unwired, and each time it replaces the
        /// control's scanner field.
        /// </summary>
        private void OnCreatedFileInFolder(object sender, System.IO.FileSystemEventArgs e)
        {
            try
            {
                scanner = new TScanImageWatchFolder(xmlConfig.Scaners.GetScanByKey(xmlConfig.Profiles.ActiveProfile.ScanerKey), e.FullPath);
                scanner.OnPageAdd += new PageAddEventHandler(ScanPageAdd);
                scanner.OnPageDone += new PageDoneEventHandler(ScanPageDone);
                separator.OnDocumentAdd += new DocumentAddEventHandler(ScanDocumentAdd);
                this.StartScan();
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.OnCreatedFileInFolder");
                MessageBox.Show(ex.Message, "Chyba pří importu adresáře", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            finally
            {
                scanner.OnPageAdd -= new PageAddEventHandler(ScanPageAdd);
                scanner.OnPageDone -= new PageDoneEventHandler(ScanPageDone);
                separator.OnDocumentAdd -= new DocumentAddEventHandler(ScanDocumentAdd);
                Utils.EndWork();
            }
        }

        /// <summary>
        /// A barcode already present in the batch reactivates that document, so further pages are
        /// appended to it. Otherwise the incoming document is added with an ID equal to the current
        /// count; the third document, for example, gets ID 2, which matches its tree-node index.
        /// </summary>
        public void ScanDocumentAdd(TDocument Dokument)
        {
            try
            {
                // The batch is created lazily here and in ScanPageAdd, whichever event arrives
                // first.
                if (Batch == null)
                {
                    Batch = new TBatch("Dávka",0);
                    AddBatchToTreeView();
                }

                // Barcodes are compared with string equality, and the first match wins. A reopened
                // document keeps its earlier properties and tree node.
                foreach (TDocument dok in Batch.Children)
                {
                    if (dok.BarCode == Dokument.BarCode)
                    {
                        ActiveDocument = dok;

                        Batch.SetActiveDocument(ActiveDocument);
                        Utils.LogWrite(String.Format("Dokument s čárovým kódem '{0}' byl vyzvednout z kolekce dokumentů", Dokument.BarCode), "CtlSkenovna2.ScanDocumentAdd", Logging.LogSeverity.Info);
                        return;
                    }
                }

                ActiveDocument = Dokument;
                ActiveDocument.ID = Batch.Children.Count;

                //Pokuď je vše ok Dokument je uložen do hlavní batch/ 
                Batch.Children.Add(ActiveDocument);
                Batch.SetActiveDocument(ActiveDocument);
                CurrentDocument = ActiveDocument;

                // SetDocumentProperties catches its own errors, so a failed barcode lookup still
                // lets the document be added below.
                SetDocumentProperties(ActiveDocument);

                AddDocumentToTreeView(ActiveDocument);
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.ScanDocumentAdd");
            }
            finally
            {
                // Runs after the early return too, so the thumbnail view is emptied whenever a
                // document is started or reopened.
                TreeViewLayoutRefresh(Batch);
                lsvThumbs.Clear();
                lsvThumbs.Items.Clear();
            }
        }

        /// <summary>
        /// Fields are reset to a plain Document with empty text first, so when the user is not
        /// logged in or the lookup fails, those defaults remain. A "Pisemnost" barcode stores the
        /// display name as EvidencniCislo. A "Priloha" barcode triggers a second lookup and marks
        /// the document an attachment unless that attachment's state is "Smazana".
        /// </summary>
        private void SetDocumentProperties(TDocument Dokument)
        {
            try
            {
                Dokument.Type = TDocument.DocumentType.Document;
                Dokument.AttachmentType = string.Empty;
                Dokument.AttachmentJednotkaType = string.Empty;
                Dokument.EvidencniCislo = string.Empty;
                Dokument.ToolTip = string.Empty;
                if (!CtlSkenovna2.fIsLogIn)
                {
                    return;
                }
                AA_BarCode_All_Key_Input inBarCode = new AA_BarCode_All_Key_Input();
                inBarCode.Key = Dokument.BarCode;
                AA_BarCode_All_Key_Output outBarCode = fAthenaConnector.AA_BarCode_All_Key(inBarCode);
                // A null lookup result leaves the defaults set above.
                if (outBarCode != null)
                {
                    if (outBarCode.ID_BarCodeTyp == "Pisemnost")
                    {
                        Dokument.EvidencniCislo = outBarCode.DisplayName;
                        Dokument.ToolTip = string.Format("Ev.č.: {0}", outBarCode.DisplayName);
                    }
                    else
                    {
                        if (outBarCode.ID_BarCodeTyp == "Priloha")
                        {
                            AA_Priloha_All_BarCode_Input inAttachment = new AA_Priloha_All_BarCode_Input();
                            inAttachment.ID_BarCode = outBarCode.ID;
                            AA_Priloha_All_BarCode_Output outAttachment = AthenaConnector.AA_Priloha_All_BarCode(inAttachment);
                            if (outAttachment.ID_PrilohaStav != "Smazana")
                            {
                                Dokument.Type = TDocument.DocumentType.Attachment;
                                Dokument.AttachmentType = outAttachment.PrilohaTyp_DisplayName;
                                Dokument.AttachmentJednotkaType = outAttachment.ID_PrilohaTypJednotka_PrilohaTyp;
                                Dokument.EvidencniCislo = outAttachment.EC_Pisemnost;
                                // Builds a three-line tooltip joined with Environment.NewLine: the
                                // localized attachment label, the registry number, and the
                                // parent's barcode.
                                Dokument.ToolTip = 
                                    string.Format("Příloha {1}{0}Ev.č.: {2}{0}Čárový kód: {3}", Environment.NewLine, Utils.Lokalizace("Pisemnost_2pad").ToLower(), outAttachment.EC_Pisemnost, outAttachment.Key_Barcode_Pisemnost);
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message,"CtlSkenovna2.SetDocumentProperties");
            }
        }

        //Metoda se vola pri naskenovani jedne strany
        public void ScanPageDone(String FilePath)
        {
            try
            {
                // A path that does not exist is ignored silently, with no thumbnail and no list
                // item.
                if (System.IO.File.Exists(FilePath))
                {
                    String FileName = System.IO.Path.GetFileName(FilePath);
                    IEImage imgThumbnail = new IEImage();
                    imgThumbnail.LoadImage(FilePath);
                    // GetThumbnailImage scales the page to exactly 320 by 320 pixels whatever its
                    // aspect ratio. The border drawn below then spans 0 to 318 on both axes, so it
                    // stays inside the bitmap.
                    MiniImage = imgThumbnail.CreateBitmap().GetThumbnailImage(320, 320, null, IntPtr.Zero);

                    using (System.Drawing.Graphics g = System.Drawing.Graphics.FromImage(MiniImage))
                    {
                        g.DrawRectangle(System.Drawing.Pens.Black, 0, 0, MiniImage.Width - 2, MiniImage.Height - 2);
                    }
                    // The thumbnail is keyed by file name. The ListViewItem below names that key
                    // as its image key, so the two must match.
                    ActiveDocument.Thumbnails.Images.Add(FileName, MiniImage);
                    // CurrentPage was set by ScanPageAdd for this same page, so that event must
                    // come first.
                    CurrentPage.Thumbnail = MiniImage;

                    // The IEImage is only needed to produce the bitmap and is released once the
                    // thumbnail exists.
                    imgThumbnail.Clear();
                    imgThumbnail.Dispose();

                    lsvThumbs.BeginUpdate();
                    // Points the list view at the active document's image list so that the item's
                    // image key resolves.
                    lsvThumbs.LargeImageList = ActiveDocument.Thumbnails;
                    ListViewItem newItem = new ListViewItem("", FileName);
                    newItem.Name = System.IO.Path.GetFileName(FileName);//WORKAROUND: Pri updatu se v ListView vytvorily duplikty, ktere mela listitem naklonovane, takze chyba nebyla pokazde. Ted mají vše unikátní název.
                    lsvThumbs.Items.Add(newItem);
                    lsvThumbs.EndUpdate();
                    lsvThumbs.Refresh();

                    // Scrolls to the newest item, at index Count - 1.
                    lsvThumbs.EnsureVisible(lsvThumbs.Items.Count - 1);

                    ShowScanItemProperties(CurrentPage);
                }
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message,"CtlSkenovna2.ScanPageDone");
            }
        }

        /// <summary>
        /// Ensures a batch and an active document exist, then numbers the page from the document's
        /// current page count. With two pages already present, the name is "003", the ID is 3, the
        /// FileName is "003" plus FileExt, and the FilePath lies in the document directory.
        /// </summary>
        public void ScanPageAdd(TPage Page)
        {
            try
            {
                if (Batch == null)
                {
                    Batch = new TBatch("Dávka", 0);
                    AddBatchToTreeView();
                }
                ActiveDocument = Batch.ActiveDocument();

                if (ActiveDocument == null)
                {
                    // The first default document is named "D000000001" and gets ID 0, because the
                    // count is 0 at that point.
                    ActiveDocument = new TDocument(string.Format("D{0:000000000}", Batch.Children.Count + 1), Batch.Children.Count);
                    Batch.Children.Add(ActiveDocument);
                    Batch.SetActiveDocument(ActiveDocument);
                    AddDocumentToTreeView(ActiveDocument);
                }
                String PageName = string.Format("{0:000}", ActiveDocument.Children.Count + 1);
                // Converting the padded text back gives the plain number, so "003" becomes 3.
                Page.ID = Convert.ToInt32(PageName);
                Page.Name = NameCreator.TPage_CreateName(Convert.ToInt32(PageName));
                Page.FileName = PageName + Page.FileExt;
                Page.FilePath = System.IO.Path.Combine(ActiveDocument.Directory, PageName + Page.FileExt);
                CurrentPage = Page;
                ActiveDocument.Children.Add(Page);
                //Zde se v TreeView uklada dokument s jedne straje do stromu
                AddPageToTreeView(ActiveDocument, Page);

                // Selects the page node just added, using the same ID-to-index rule as StartScan.
                treeViewLayout.SelectedNode = treeViewLayout.Nodes[0].Nodes[ActiveDocument.ID].LastNode;

                dockThumbnails.Text = (ActiveDocument != null ? string.Format("Miniatury [ {0} ]", ActiveDocument.Name) : "Miniatury");
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.ScanPageAdd");
            }
        }

        /// <summary>
        /// A Themis connector takes priority and saves only the document returned by Document().
        /// Next, a SOAP release requires a logged-in, non-anonymous user. If batch saving is on and
        /// there is more than one document, a batch dialog sends them all. Otherwise SaveDocument
        /// runs per document and stops at the first null or known error text.
        /// </summary>
        private void buttonSaveItem_Click(object sender, EventArgs e)
        {
            try
            {
                UpdateProfileCombo();
                if (Batch != null && Batch.Children.Count > 0)
                {
                    if (CtlSkenovna2.fThemisConnector != null)
                    {
                        this.saveToUrl(Document());
                        return;
                    }

                    if (release.GetType() == typeof(TReleaseInteractiveApplicationSOAP))
                    {
                        #region Pokud byla odchyceno přístup redirectem, je třeba se co nejdříve přihlasit

                        // Login is attempted first, so AppInfo reflects the result of that attempt
                        // when it is checked below.
                        PrihlaseniUzivateleNaPozice();

                        if (AppInfo == null || AppInfo.DisplayName_User.Equals("Anonym"))
                        {
                            MessageBox.Show(string.Format("Nemate právo ukládat {0}y do aplikace. Přihlašte se prosím!", Utils.Lokalizace("Dokument", "Dokument").ToLower()),
                                "Chyba při ukládání", MessageBoxButtons.OK, MessageBoxIcon.Error);
                            return;
                        }

                        #endregion

                        #region Režim odesílání do aplikace "hromadné" - z rolovacího okna se dávek

                        // With a single document, this falls through to the one-by-one loop even
                        // when batch saving is enabled.
                        if (release.SetBatchSave == "1" && Batch.Children.Count > 1)
                        {
                            List<TDocument> ListDocument = new List<TDocument>();
                            foreach (TDocument doc in Batch.Children)
                            {
                                ListDocument.Add(doc);
                            }
                            frmSendToAthenaBatch frmBatch = new frmSendToAthenaBatch(xmlConfig, ListDocument, frmSendToAthenaBatch.SaveType.SaveToAthena);
                            if (frmBatch.ShowDialog(this) == DialogResult.OK)
                            {
                                if (release.ShowSentToAthena == "1")
                                {
                                    frmConfirmSentToAthena frmConfirm = new frmConfirmSentToAthena(string.Format("{0}y byly úspěšně vygenerovány a odeslány do aplikace", Utils.Lokalizace("Dokument")));
                                    // Ticking the ignore box writes ShowSentToAthena "0" into the
                                    // configuration, so the confirmation is not shown again.
                                    if (frmConfirm.ShowDialog() == DialogResult.OK && frmConfirm.checkedIgnore == true)
                                    {
                                        release.ShowSentToAthena = "0";
                                        xmlConfig.EditReleaseInConfig(release);
                                    }
                                }
                            }

                            TreeViewLayoutRefresh(Batch);

                            return;
                        }
                        #endregion
                    }

                    #region Režim odesílání do aplikace "jednotlivý"
                    // Iterates over an array snapshot because SaveDocument can remove documents
                    // from Batch.Children when deleting after a save.
                    foreach (TDocument Dokument in Batch.Children.ToArray())
                    {                    
                        string saveResult = SaveDocument(Dokument);
                        // Null means SaveDocument was busy or failed with an exception; the
                        // remaining documents are left unsaved.
                        if (saveResult == null) return;
                        //Ošetreni chybovych hlaseni
                        if (saveResult == "Nemate právo odesílání do aplikace. Přihlašte se prosím!") return;
                        // Only these exact texts stop the loop. Any other non-empty result, such
                        // as a message from a cancelled dialog, lets the loop continue with the
                        // next document.
                        if (saveResult == "Ke vzdálenému serveru se nelze připojit.") return;
                        if (saveResult == "Špatná cesta SOAP rozhraní! Prosím, kontaktujte administrátora!") return;
                        if (saveResult == "Při vytváření dokumentu XML došlo k chybě") return;
                        if (saveResult == "Cesta napojení na aplikace nemůže být prázdná!") return;
                        if (saveResult == "Nazev aplikace nemůže být prázdný!") return;

                        TreeViewLayoutRefresh(Batch);
                    }
                    #endregion
                }
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.buttonSaveItem_Click");
            }
        }

        /// <summary>
        /// Returns null when busy or on an exception. It returns an empty string for the Themis
        /// path, an already-saved document or one without pages; a message when the user is not
        /// logged in; and otherwise the dialog's or release's result.
        /// </summary>
        private string SaveDocument(TDocument Dokument)
        {
            if (Processing)
            {
                return null;
            }

            string saveResult;

            try
            {
                #region Pokud byla odchyceno přístup redirectem, je třeba se co nejdříve přihlasit
                // With a Themis connector, saving is delegated to saveToUrl and reported as
                // success with an empty result.
                if (fThemisConnector != null)
                {
                    this.saveToUrl(Dokument);
                    saveResult = string.Empty;
                    return saveResult;
                }
                if (release.GetType() == typeof(TReleaseInteractiveApplicationSOAP))
                {
                    if (AppInfo == null || AppInfo.DisplayName_User.Equals("Anonym"))
                    {
                        MessageBox.Show(string.Format("Nemate právo ukložit {0} do aplikace. Přihlašte se prosím!", Utils.Lokalizace("Dokument", "Dokument").ToLower()),
                            "Chyba při ukládání", MessageBoxButtons.OK, MessageBoxIcon.Error);

                        saveResult = string.Format("Nemate právo uložit {0} do aplikace. Přihlašte se prosím!", Utils.Lokalizace("Dokument", "Dokument").ToLower());
                        return saveResult;
                    }
                }
                #endregion

                saveResult = string.Empty;
                // The finally block resets Processing for every exit from the try, including the
                // early returns above.
                Processing = true;
                if (Dokument.Status == TDocument.DocumentStatus.Saved)
                {
                    saveResult = string.Empty;
                    return saveResult;
                }
                else
                {
                    if (Dokument.Children.Count == 0) 
                    {
                        saveResult = string.Empty;
                        return saveResult;
                    }
                    if (release.GetType().Equals(typeof(TReleaseInteractiveApplicationSOAP))) //Interaktivni aplikace
                    {
                        // The dialog can report a setup error through Result before it is shown.
                        // Any non-empty Result is thrown, and the catch turns it into a null
                        // return.
                        frmSendToAthena frmSendBarcode = new frmSendToAthena(xmlConfig, Dokument);
                        if (!frmSendBarcode.Result.Equals(string.Empty))
                        {
                            throw new Exception(frmSendBarcode.Result);
                        }

                        frmSendBarcode.ZpusobSkenovaniStav = AktualniZpusobSkenovani;
                        // SetPisemnostEC "1" selects EvCislo and any other value selects BarCode.
                        frmSendBarcode.SendToAthenaMode(release.SetPisemnostEC == "1" ? SendToAthena.EvCislo : SendToAthena.BarCode);

                        if (frmSendBarcode.ShowDialog() == DialogResult.OK)
                        {
                            if (!frmSendBarcode.Result.Equals(string.Empty))
                            {
                                throw new Exception(frmSendBarcode.Result);
                            }
                        }
                        else return frmSendBarcode.Result;
                    }
                    else //Export do adresare
                    {
                        this.ImageManager = new frmImageManager();
                        // Only the first word of DocumentType picks the format, so "PDF something"
                        // selects PDF. Any other first word leaves saveResult empty and never
                        // calls Release.
                        switch (release.DocumentType.Split(' ')[0])
                        {
                            case "PDF":
                                if (Dokument.Children.Count > 0)
                                {
                                    Utils.LogWrite(string.Format("Generování PDF {0}...", Utils.Lokalizace("Dokument_2pad").ToLower()), "CtlSkenovna2.SaveDocument", Logging.LogSeverity.Info);
                                    // The output file lands in the temp folder under the
                                    // document's name, for example "D000000001.pdf".
                                    string pdfPath = System.IO.Path.Combine(strTempFolder, Dokument.Name + ".pdf");
                                    StavApplikace = string.Format("Generování PDF {0}...", Utils.Lokalizace("Dokument_2pad").ToLower());
                                    // If creation fails, FileName stays unchanged but Release is
                                    // still called.
                                    if (ImageManager.CreatePDF(Dokument.Children, pdfPath, release.Compresse))
                                    {
                                        Dokument.FileName = pdfPath;
                                        Dokument.ConvertToPDFA();
                                    }
                                }
                                saveResult = release.Release(xmlConfig, Dokument);
                                break;
                            case "TIFF":
                                if (Dokument.Children.Count > 0)
                                {
                                    Utils.LogWrite(string.Format("Generování TIFF {0}...", Utils.Lokalizace("Dokument_2pad").ToLower()), "CtlSkenovna2.SaveDocument", Logging.LogSeverity.Info);
                                    StavApplikace = string.Format("Generování TIFF {0}...", Utils.Lokalizace("Dokument_2pad").ToLower());
                                    String tiffPath = System.IO.Path.Combine(strTempFolder, Dokument.Name + ".tif");
                                    if (ImageManager.CreateMultiTIFF(Dokument.Children, tiffPath, release.Compresse))
                                    {
                                        Dokument.FileName = tiffPath;
                                    }
                                }
                                saveResult = release.Release(xmlConfig, Dokument);
                                break;
                        }
                    }
                    //Automaticke smazani skenu z disku a aplikace po vyexportovani do adresare
                    #region Automaticke odstraneni
                    if (ImageManager != null)
                    {
                        // ImageManager is disposed here and again in the finally block; the null
                        // assignment keeps the second disposal from running twice.
                        ImageManager.Dispose();
                        ImageManager = null;
                    }

                    // Deletion after a successful save removes the page files, the document folder,
                    // the tree node and the batch entry, then chooses a new active document.
                    if (release.DeleteAfterSave == "1" && Dokument.Status == TDocument.DocumentStatus.Saved)
                    {
                        Utils.LogWrite("Automatické smazání skenu po uložení...", "CtlSkenovna2.SaveDocument", Logging.LogSeverity.Info);
                        ClearThumbnails();
                        ieViewer1.Image.Clear();
                        // Pages are copied into a separate list first, because removing them from
                        // Dokument.Children while enumerating it would break the enumeration.
                        List<TPage> ListPage = new List<TPage>();
                        foreach (TPage soubor in Dokument.Children)
                        {
                            ListPage.Add(soubor);
                        }
                        foreach (TPage soubor in ListPage)
                        {
                            Dokument.Children.Remove(soubor);
                            if (File.Exists(soubor.FilePath))
                            {
                                // Delete is retried up to three times, calling WaitForFile and
                                // Collect between tries, because a file just loaded for display or
                                // export may still be held open.
                                for (int c = 0; !Delete(soubor.FilePath) && c < 3; c++)
                                {
                                    WaitForFile(soubor.FilePath);
                                    Collect();
                                }
                            }
                        }
                        Batch.Children.Remove(Dokument);
                        // Directory.Delete without the recursive flag throws if anything remains
                        // in the folder. That exception reaches the catch, which makes the result
                        // null.
                        if (Directory.Exists(Dokument.Directory))
                        {
                            Directory.Delete(Dokument.Directory);
                        }
                        Utils.LogWrite("Je odstraněn dokument: " + Dokument.Directory, "CtlSkenovna2.SaveDocument", Logging.LogSeverity.Info);
                        Batch.IndexingDocumnet();
                        Utils.LogWrite("Indexování dokumentu v dávce", "CtlSkenovna2.SaveDocument", Logging.LogSeverity.Info);
                        // Removes the tree node at the deleted document's index.
                        treeViewLayout.Nodes[0].Nodes[Dokument.ID].Remove();
                        if (Batch.Children.Count == 0)
                        {
                            // Removing the last document clears the whole control. Otherwise, if
                            // the deleted document was active, the last remaining document becomes
                            // active.
                            ClearAll();
                        }
                        else
                        {
                            if (Dokument.IsActive)
                            {
                                SetActiveDocument((TDocument)Batch.Children[Batch.Children.Count - 1]);
                            }
                        }
                    }
                    #endregion
                    return saveResult;
                }
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.SaveDocument");
                return null;
            }
            finally
            {
                // Cleanup runs on every path: the image manager is released, the busy flag is
                // cleared, and the status returns to ready.
                if (ImageManager != null)
                {
                    ImageManager.Dispose();
                    ImageManager = null;
                }
                Processing = false;
                StavApplikace = "Připraveno";
                Utils.EndWork();
            }
        }

        /// <summary>
        /// Creates the shared Themis connector from the release's Rozcestnik URL, using the Windows
        /// credentials and a fresh cookie container, then reads the app info. The cast requires
        /// release.Setup to be a TReleaseInteractiveAthenaReleaseSetup; an error is logged and leaves
        /// no connector.
        /// </summary>
        private void themisUpload()
        {
            try
            {
                TReleaseInteractiveAthenaReleaseSetup releaseSetup = (TReleaseInteractiveAthenaReleaseSetup)release.Setup;
                CtlSkenovna2.themisConnector = new ThemisConnector();
                CtlSkenovna2.themisConnector.Url = releaseSetup.Rozcestnik;
                CtlSkenovna2.themisConnector.Credentials = System.Net.CredentialCache.DefaultCredentials;
                CtlSkenovna2.themisConnector.CookieContainer = new System.Net.CookieContainer();
                CtlSkenovna2.fThemisAppInfo = CtlSkenovna2.themisConnector.AppInfo(new SkenovnaCon.AppInfo_Input());
            }
            catch (Exception ex)
            {
                CtlSkenovna2.themisConnector = null;
                Utils.LogWrite(ex.Message, "CtlSkenovna2.themisUpload");                
            }
        }

        /// <summary>
        /// Shows the target folder dialog first. A folder ID of 0 is treated as failure: a message
        /// is shown and an exception is thrown. Otherwise the upload dialog runs, followed by the
        /// same delete-after-save sequence as SaveDocument. Errors are logged and rethrown, so
        /// SaveDocument turns them into null and the button handlers log them.
        /// </summary>
        private void saveToUrl(TDocument dokument)
        {
            try
            {
                frmSaveThemis saveToThemisForm = new frmSaveThemis(themisConnector, fThemisAppInfo);
                if (saveToThemisForm.ShowDialog(this) == DialogResult.OK)
                {
                    int IdSlozkaNad;
                    IdSlozkaNad = saveToThemisForm.ID_slozkaNad;
                    if(IdSlozkaNad == 0)
                    {
                        MessageBox.Show("Nepodařilo se uložit soubory.");
                        throw (new Exception("Nepodařilo se načíst ID_SlozkaNad"));
                    }
                    // The upload dialog receives the document, the chosen folder ID, the release,
                    // the connector, the app info and Scanner.
                    frmThemisUpload uploadForm = new frmThemisUpload(dokument, IdSlozkaNad, release, themisConnector, fThemisAppInfo, Scanner);                       

                    if(uploadForm.ShowDialog(this) == DialogResult.OK)
                    {
                        MessageBox.Show("Uložení PDF proběhlo v pořádku.");
                    }

                    //Automaticke smazani skenu z disku a aplikace po vyexportovani do adresare
                    
                    if (release.DeleteAfterSave == "1" && dokument.Status == TDocument.DocumentStatus.Saved)
                    {
                        // Deletion depends on the upload having set the document's Status to Saved
                        // and on the release's DeleteAfterSave being "1".
                        Utils.LogWrite("Automatické smazání skenu po uložení...", "CtlSkenovna2.SaveToUrl", Logging.LogSeverity.Info);
                        ClearThumbnails();
                        ieViewer1.Image.Clear();
                        List<TPage> ListPage = new List<TPage>();
                        foreach (TPage soubor in dokument.Children)
                        {
                            ListPage.Add(soubor);
                        }
                        foreach (TPage soubor in ListPage)
                        {
                            dokument.Children.Remove(soubor);
                            if (File.Exists(soubor.FilePath))
                            {
                                // Each delete is retried up to three times, with WaitForFile and
                                // Collect called between tries.
                                for (int c = 0; !Delete(soubor.FilePath) && c < 3; c++)
                                {
                                    WaitForFile(soubor.FilePath);
                                    Collect();
                                }
                            }
                        }
                        Batch.Children.Remove(dokument);
                        if (Directory.Exists(dokument.Directory))
                        {
                            Directory.Delete(dokument.Directory);
                        }
                        Utils.LogWrite("Je odstraněn dokument: " + dokument.Directory, "CtlSkenovna2.SaveToUrl", Logging.LogSeverity.Info);
                        Batch.IndexingDocumnet();
                        Utils.LogWrite("Indexování dokumentu v dávce", "CtlSkenovna2.SaveToUrl", Logging.LogSeverity.Info);
                        treeViewLayout.Nodes[0].Nodes[dokument.ID].Remove();
                        if (Batch.Children.Count == 0)
                        {
                            ClearAll();
                        }
                        else
                        {
                            if (dokument.IsActive)
                            {
                                SetActiveDocument((TDocument)Batch.Children[Batch.Children.Count - 1]);
                            }
                        }
                    }
                }                           
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "ctlSkenovna2.SaveToUrl");
                throw (ex);
            }
        }
        #endregion

        /// <summary>
        /// Follows buttonSaveItem_Click, but the batch dialog runs in ConvertTodigitalForm mode and
        /// the per-document loop calls SaveDocumentWithReport. The login and anonymous-user checks
        /// and batch mode apply only when no Themis connector exists after
        /// PrihlaseniUzivateleNaPozice has run.
        /// </summary>
        private void buttonSaveWithReportItem_Click(object sender, EventArgs e)
        {
            try
            {
                UpdateProfileCombo();
                if (Batch != null && Batch.Children.Count > 0)
                {
                    if (CtlSkenovna2.fThemisConnector != null)
                    {
                        this.saveToUrl(Document());
                        return;
                    }

                    #region Pokud byla odchyceno přístup redirectem, je třeba se co nejdříve přihlasit
                    PrihlaseniUzivateleNaPozice();
                    // If fThemisConnector is set after login, the SOAP checks and batch mode are
                    // skipped and the per-document loop below runs directly.
                    if (CtlSkenovna2.fThemisConnector == null)
                    {
                        if (release.GetType() == typeof(TReleaseInteractiveApplicationSOAP))
                        {
                            if (AppInfo == null || AppInfo.DisplayName_User.Equals("Anonym"))
                            {
                                MessageBox.Show(string.Format("Nemate právo převést {0}y z analogové do elektronické formy. Přihlašte se prosím!", Utils.Lokalizace("Dokument", "Dokument").ToLower()),
                                    "Chyba při převodu z analogové do elektronické formy", MessageBoxButtons.OK, MessageBoxIcon.Error);
                                return;
                            }
                            #endregion

                            #region Režim odesílání do aplikace "hromadné" - z rolovacího okna se dávek

                            if (release.SetBatchSave == "1" && Batch.Children.Count > 1)
                            {
                                List<TDocument> ListDocument = new List<TDocument>();
                                foreach (TDocument doc in Batch.Children)
                                {
                                    ListDocument.Add(doc);
                                }
                                frmSendToAthenaBatch frmBatch = new frmSendToAthenaBatch(xmlConfig, ListDocument, frmSendToAthenaBatch.SaveType.ConvertTodigitalForm);
                                if (frmBatch.ShowDialog(this) == DialogResult.OK)
                                {
                                    if (release.ShowSentToAthena == "1")
                                    {
                                        frmConfirmSentToAthena frmConfirm = new frmConfirmSentToAthena(string.Format("{0}y byly úspěšně vygenerovány a odeslány do aplikace", Utils.Lokalizace("Dokument")));
                                        if (frmConfirm.ShowDialog() == DialogResult.OK && frmConfirm.checkedIgnore == true)
                                        {
                                            release.ShowSentToAthena = "0";
                                            xmlConfig.EditReleaseInConfig(release);
                                        }
                                    }
                                }

                                TreeViewLayoutRefresh(Batch);

                                return;
                            }
                            #endregion
                        }
                    }

                    #region Režim odesílání do aplikace "jednotlivý"
                    // Uses an array snapshot and the same stop rules as the plain save: a null
                    // result or one of the listed texts ends the loop.
                    foreach (TDocument dokument in Batch.Children.ToArray())
                    {
                        string saveResult = SaveDocumentWithReport(dokument);
                        if (saveResult == null) return;
                        //Ošetreni chybovych hlaseni
                        if (saveResult == "Nemate právo odesílání do aplikace. Přihlašte se prosím!") return;
                        if (saveResult == "Ke vzdálenému serveru se nelze připojit.") return;
                        if (saveResult == "Špatná cesta SOAP rozhraní! Prosím, kontaktujte administrátora!") return;
                        if (saveResult == "Při vytváření dokumentu XML došlo k chybě") return;
                        if (saveResult == "Cesta napojení na aplikace nemůže být prázdná!") return;
                        if (saveResult == "Nazev aplikace nemůže být prázdný!") return;

                        TreeViewLayoutRefresh(Batch);
                    }
                    #endregion
                }
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.buttonSaveWithReportItem_Click");
            }
        }
    }
}
