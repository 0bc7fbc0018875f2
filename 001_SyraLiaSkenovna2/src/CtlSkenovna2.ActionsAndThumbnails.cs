using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using System.Xml.Serialization;
using DevExpress.XtraBars.Docking;
using HiComponents.IEvolution;
using KScanLib;
using KimgpLib;

namespace SyraLia.Skenovna2
{
    public partial class CtlSkenovna2 : UserControl
    {
        /// <summary>
        /// Přidá čarový kód do stránky.
        /// Existuje-li již dokument se zvoleným čarovým kódem, přesune se aktuální stránka na konec tohoto dokumentu.
        /// Jinak se založí nový dokument a přesune se do něj aktuální stránka i všechny stránky za ní.
        /// </summary>
        private void akce_AddBarCodeToItem_Click(object sender, EventArgs e)
        {
            try
            {
                frmAddBarCode frmAddBarCode = new frmAddBarCode(this.Batch);
                frmAddBarCode.ShowDialog();
                string selectedBarCode = frmAddBarCode.BarCode;

                if (frmAddBarCode.existuje == true)
                {
                    #region Stavajici cislo

                    if (!selectedBarCode.Equals(""))
                    {
                        TDocument barCodeInTree = null;

                        TPage actualPage = this.Page();
                        TDocument actualDokument = this.Document();

                        //nalezeni dokumentu, do ktereho se ma vkladat
                        foreach (TreeNode node in this.treeViewLayout.Nodes[0].Nodes)
                        {
                            // dokud se nenajde v rootNode dokument, do ktereho se neco zvlada,
                            if (node.Text == selectedBarCode)
                            {
                                // When several documents share the barcode, the last match wins
                                // because the loop does not stop.
                                barCodeInTree = (TDocument)((ScanTreeNode)node).ScanItem;
                            }
                        }

                        foreach (TPage page in actualDokument.Children)
                        {
                            if (page == actualPage)
                            {
                                DirectoryInfo directory = new DirectoryInfo(Path.Combine(this.strTempImageFolder, selectedBarCode));
                                if (!directory.Exists)
                                {
                                    directory.Create();
                                }

                                //je vytvořen objekt pro aktualni stránku - tu by bylo dobré měnit za pomocí oprátoru foreach, 
                                // jenže když je vytvořena instanc a je editována, změní se i zděděný objekt
                                int indexOfPage = page.ID - 1;

                                // The page is taken by position from its ID, so this relies on IDs
                                // being 1-based and matching the order in Children.
                                TPage pageInside = (TPage)actualDokument.Children[indexOfPage];

                                //smazání stránky v dokumentu, ze kterého chci přesunout
                                actualDokument.Children.Remove(pageInside);
                                actualDokument.Thumbnails.Images.RemoveByKey(pageInside.FileName);
                                //následuje zápis

                                //jméno dokumetu a cesta pro miniaturu
                                //musí se zjistit jestli nestoji v cilovem dokumentu jiny soubor s kterym se stejnym jmenem
                                string filePathTemp = this.checkForExistingFile(barCodeInTree.Directory, pageInside.FileExt, String.Format("{0:000}", barCodeInTree.Children.Count + 1));
                                TPage pageIns = new TPage(filePathTemp, barCodeInTree.Children.Count + 1);
                                //Generuji se nazvy miniatur + images
                                Utils.LogWrite("Je založena stránka: " + filePathTemp, "CtlSkenovna2.akce_AddBarCodeToItem_Click", Logging.LogSeverity.Info);
                                //přesun souboru z jednoho dokumnetu do druheho
                                this.MoveFile(pageInside.FilePath, pageIns.FilePath, true);

                                // a nasleduje vlozeni souboru do noveho dokumentu - do kolekce prvku daneho dokumentu
                                barCodeInTree.Children.Add(pageIns);

                                if (File.Exists(Path.Combine(barCodeInTree.Directory, pageIns.FileName)))
                                {
                                    if (!barCodeInTree.Thumbnails.Images.ContainsKey(pageIns.FileName))
                                    {
                                        IEImage imgLoadUniv = new IEImage();
                                        imgLoadUniv.LoadImage(Path.Combine(barCodeInTree.Directory, pageIns.FileName));
                                        // A 320 by 320 thumbnail gets a black frame drawn just
                                        // inside its edges, so thumbnails stand apart in the list.
                                        MiniImage = imgLoadUniv.CreateBitmap().GetThumbnailImage(320, 320, null, IntPtr.Zero);
                                        using (Graphics gr = Graphics.FromImage(MiniImage))
                                        {
                                            gr.DrawRectangle(Pens.Black, 0, 0, MiniImage.Width - 2, MiniImage.Height - 2);
                                        }
                                        pageIns.Thumbnail = MiniImage;
                                        barCodeInTree.Thumbnails.Images.Add(pageIns.FileName, MiniImage);
                                        imgLoadUniv.Clear();
                                        imgLoadUniv.Dispose();
                                    }
                                }

                                // The source document is emptied and then rebuilt from the tree
                                // nodes, which still hold the moved page; the rebuild skips that
                                // page and renumbers the rest from 1.
                                actualDokument.Children.Clear();
                                actualDokument.Thumbnails.Images.Clear();

                                // prepocitani poctu stranek v ControlskeSkenovna
                                int newIndex = 1;
                                foreach (TreeNode node in this.treeViewLayout.Nodes[0].Nodes[actualDokument.Name].Nodes)
                                {
                                    // The moved page is still present in the old tree at this
                                    // point, so it is recognised by reference and left out of the
                                    // rebuilt source document.
                                    if ((TPage)((ScanTreeNode)node).ScanItem != page)
                                    {
                                        node.Name = String.Format("Stránka {0}", newIndex);
                                        node.Text = node.Name;

                                        TPage p = (TPage)((ScanTreeNode)node).ScanItem;
                                        string filePath = Path.Combine(actualDokument.Directory, p.FileName);
                                        // The target name is the page's new position with three
                                        // digits, for example position 4 with ".tif" gives
                                        // "004.tif"; if the file already has that name, no rename
                                        // is needed.
                                        string fileName = Path.Combine(actualDokument.Directory, String.Format("{0:000}{1}", newIndex, p.FileExt));
                                        if (fileName != filePath)
                                        {
                                            // When the name must change, checkForExistingFile is
                                            // asked for a free name so that the rename does not
                                            // collide with a page that has not been renumbered
                                            // yet.
                                            fileName = this.checkForExistingFile(actualDokument.Directory, p.FileExt, String.Format("{0:000}", newIndex));
                                        }
                                        //provedu premenovani souboru do noveho nazvu podle soucasneho poctu
                                        this.RenameFile(filePath, fileName);

                                        p.ID = newIndex;
                                        p.Name = node.Name;
                                        p.FilePath = fileName;
                                        p.FileName = Path.GetFileName(fileName);
                                        actualDokument.Children.Add(p);
                                        actualDokument.Thumbnails.Images.Add(p.FileName, p.Thumbnail);

                                        newIndex++;
                                    }
                                }

                                Batch.SetActiveDocument(barCodeInTree);
                                // The loop leaves as soon as the page has been moved, because the
                                // collection being enumerated has just been changed and the next
                                // step of foreach would fail.
                                break;
                            }
                        }

                        // The whole tree is rebuilt from the batch, because nodes, names and IDs
                        // changed in both documents.
                        this.treeViewLayout.Nodes.Clear();
                        this.SetDocumentProperties(barCodeInTree);
                        this.LoadTreeView(this.Batch);
                        // The first page of the target document is selected; this assumes its ID
                        // matches its index among the root's child nodes.
                        treeViewLayout.SelectedNode = treeViewLayout.Nodes[0].Nodes[barCodeInTree.ID].Nodes[0];
                    }

                    #endregion
                }
                else
                {
                    #region Nove cislo

                    if (!selectedBarCode.Equals(""))
                    {
                        TPage actualPage = this.Page();
                        TDocument actualDokument = this.Document();
                        TDocument barCodeInTree = null;

                        // The count is captured before pages are moved out, because the loop below
                        // removes from this same collection and a live Count would stop it
                        // halfway.
                        int actualDocumentCountChildren = actualDokument.Children.Count;

                        //hledam v kolekci stranek dokumentu aktualni stranku
                        foreach (TScanItem scanItem in actualDokument.Children)
                        {
                            if (scanItem == actualPage)
                            {
                                //index, na kterem je stranka
                                int indexOfPage = actualPage.ID - 1;

                                //vytvoreni adresare
                                DirectoryInfo directoryBarPage = new DirectoryInfo(Path.Combine(this.strTempImageFolder, selectedBarCode));
                                if (!directoryBarPage.Exists)
                                {
                                    directoryBarPage.Create();
                                }
                                //nove zalozeni dokumentu
                                barCodeInTree = new TDocument(directoryBarPage.Name, Batch.Children.Count);
                                //Uz je zalozen dokument, se kterym se pracuje - v podstate adept na to, aby se vyclenil do noveho dokumentu

                                for (int i = indexOfPage; i < actualDocumentCountChildren; i++)
                                {
                                    // The index stays fixed because each removal shifts the next
                                    // page down into the same slot; the loop count was taken
                                    // before removal, so it moves every page from the current one
                                    // to the end.
                                    TPage pageInside = (TPage)actualDokument.Children[indexOfPage];
                                    //smazání stránky v dokumentu, ze kterého chci presunout
                                    actualDokument.Children.Remove(pageInside);
                                    actualDokument.Thumbnails.Images.RemoveByKey(pageInside.FileName);
                                    //následuje zápis

                                    //jméno dokumetu a cesta pro miniaturu
                                    string filePathTemp = Path.Combine(barCodeInTree.Directory, String.Format("{0:000}", barCodeInTree.Children.Count + 1) + pageInside.FileExt);
                                    TPage pageIns = new TPage(filePathTemp, barCodeInTree.Children.Count + 1);
                                    //Generuji se nazvy miniatur + images
                                    Utils.LogWrite("Je založena stránka: " + filePathTemp, "CtlSkenovna2.akce_AddBarCodeToItem_Click", Logging.LogSeverity.Info);
                                    //přesun souboru z jednoho dokumnetu do druheho
                                    this.MoveFile(pageInside.FilePath, pageIns.FilePath, true);

                                    // a nasleduje vlozeni souboru do noveho dokumentu - do kolekce prvku daneho dokumentu
                                    barCodeInTree.Children.Add(pageIns);
                                    if (File.Exists(Path.Combine(barCodeInTree.Directory, pageIns.FileName)))
                                    {
                                        if (!barCodeInTree.Thumbnails.Images.ContainsKey(pageIns.FileName))
                                        {
                                            IEImage pageImage = new IEImage();
                                            pageImage.LoadImage(Path.Combine(barCodeInTree.Directory, pageIns.FileName));
                                            MiniImage = pageImage.CreateBitmap().GetThumbnailImage(320, 320, null, IntPtr.Zero);
                                            using (Graphics gr = Graphics.FromImage(MiniImage))
                                            {
                                                gr.DrawRectangle(Pens.Black, 0, 0, MiniImage.Width - 2, MiniImage.Height - 2);
                                            }
                                            pageIns.Thumbnail = MiniImage;
                                            barCodeInTree.Thumbnails.Images.Add(pageIns.FileName, MiniImage);
                                            pageImage.Clear();
                                            pageImage.Dispose();
                                        }
                                    }
                                }

                                // The document is added to the batch only after all pages have
                                // moved, so the tree never shows it half filled.
                                Batch.Children.Add(barCodeInTree);
                                Batch.SetActiveDocument(barCodeInTree);
                                // The loop must end here because Children was changed while it was
                                // being enumerated.
                                break;
                            }
                        }

                        this.treeViewLayout.Nodes.Clear();
                        this.SetDocumentProperties(barCodeInTree);
                        this.LoadTreeView(this.Batch);
                        treeViewLayout.SelectedNode = treeViewLayout.Nodes[0].Nodes[barCodeInTree.ID].Nodes[0];
                    }
                    #endregion
                }
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.akce_AddBarCodeToItem_Click");
            }
        }

        /// <summary>
        /// V Batchi je volán "IndexingDocumnet()", který projde všechny dokumenty/stránky a založí příhodný název a informace požadované
        /// pro import
        /// V tomto metodě se pouze tvoří nové sady souborů do dávky
        /// </summary>
        private void akce_RemoveBarCode_Click(object sender, EventArgs e)
        {
            try
            {
                frmRemoveBarCode frmRemoveBarCode = new frmRemoveBarCode(this.Batch, this.Document());
                if (frmRemoveBarCode.ShowDialog(this) == DialogResult.OK)
                {
                    //var pridani stranky do noveho dokumentu
                    TDocument ToDocument = frmRemoveBarCode.ToDocument;
                    // Nothing has been changed yet, so leaving here leaves the document as it was.
                    if (ToDocument == null)
                    {
                        return;
                    }
                    Utils.LogWrite("Je zrušen čárový kód (je odstraněn dokument): " + this.CurrentDocument.Name, "CtlSkenovna2.akce_RemoveBarCode_Click", Logging.LogSeverity.Info);


                    //pokud je aktivni dokument pro ktery je volano toto menu, je aktivni do noveho dokumentu prirazen
                    if (this.CurrentDocument.IsActive)
                    {
                        Batch.SetActiveDocument(ToDocument);
                    }

                    //for cyklus pro sebrani stranek z jednoho dokumentu
                    foreach (TPage page in this.CurrentDocument.Children)
                    {

                        // Pages are appended after the target's last page, numbered from its
                        // current count: with 3 pages there, the first moved page becomes "004".
                        int numId = (ToDocument.Children.Count + 1);
                        string filePathTemp = Path.Combine(ToDocument.Directory, string.Format("{0:000}{1}", numId, page.FileExt));
                        TPage pageIns = new TPage(filePathTemp, numId);
                        ToDocument.Children.Add(pageIns);
                        this.MoveFile(page.FilePath, pageIns.FilePath, true);
                        if (File.Exists(pageIns.FilePath))
                        {
                            IEImage pageImage = new IEImage();
                            pageImage.LoadImage(pageIns.FilePath);
                            MiniImage = pageImage.CreateBitmap().GetThumbnailImage(320, 320, null, IntPtr.Zero);
                            using (Graphics gr = Graphics.FromImage(MiniImage))
                            {
                                gr.DrawRectangle(Pens.Black, 0, 0, MiniImage.Width - 2, MiniImage.Height - 2);
                            }
                            pageIns.Thumbnail = MiniImage;
                            ToDocument.Thumbnails.Images.Add(pageIns.FileName, MiniImage);
                            pageImage.Clear();
                            pageImage.Dispose();
                            pageImage = null;
                        }
                        Utils.LogWrite("Stránka: " + filePathTemp + " vložená do dokumentu " + ToDocument.Name, "CtlSkenovna2.akce_RemoveBarCode_Click", Logging.LogSeverity.Info);
                    }

                    //nasleduje odstraneni cele struktury jeho uzlu a samotneho adresare
                    Directory.Delete(this.CurrentDocument.Directory);
                    this.CurrentDocument.Children.Clear();
                    Batch.Children.Remove(this.CurrentDocument);
                    treeViewLayout.Nodes[0].Nodes[this.CurrentDocument.ID].Remove();
                    // Indexing runs after the removal so document IDs close the gap before the
                    // tree is rebuilt and a node is looked up by ID.
                    Batch.IndexingDocumnet();
                    LoadTreeView(Batch);
                    LoadImageToThumbnailList(ToDocument);
                    TreeViewLayoutRefresh(this.Batch);
                    // The last page of the target, which is the last page moved in, is selected.
                    treeViewLayout.SelectedNode = treeViewLayout.Nodes[0].Nodes[ToDocument.ID].LastNode;
                }
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.akce_RemoveBarCode_Click");
            }
        }

        /// <summary>
        /// odstranění stránky(ek) v seznamu miniatur v kontextovém menu
        /// </summary>
        private void akce_ListViewDeleteItem_Click(object sender, EventArgs e)
        {
            try
            {
                // Multi-page selections get a prompt that shows the count; both paths delete
                // through ListViewDeleteItem.
                if (lsvThumbs.SelectedIndices.Count > 1)
                {
                    if (MessageBox.Show("Opravdu chcete tyto stránky (" + lsvThumbs.SelectedIndices.Count + ") odstranit?", "Informace", MessageBoxButtons.YesNo, MessageBoxIcon.Question) != DialogResult.Yes)
                    {
                        return;
                    }
                    ListViewDeleteItem();
                    return;
                }

                if (MessageBox.Show("Opravdu chcete tuto stránku odstranit?", "Informace", MessageBoxButtons.YesNo, MessageBoxIcon.Question) != DialogResult.Yes)
                {
                    return;
                }
                ListViewDeleteItem();
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.akce_ListViewDeleteItem_Click");
            }
        }

        /// <summary>
        /// Odstranění v menu - kontexnové menu a nasleduje odstrnění. Je zde i provedena aktualizace miniaturku a preveden refresh
        /// </summary>
        private void akce_DeleteItem_Click(object sender, EventArgs e)
        {
            try
            {
                TPage page = this.Page();
                CurrentDocument = this.Document();

                if (this.ScanTreeNode().ScanItem is TDocument)
                {
                    if (MessageBox.Show("Opravdu chcete tento dokument odstranit?", "Informace", MessageBoxButtons.YesNo, MessageBoxIcon.Question) != DialogResult.Yes)
                    {
                        return;
                    }

                    // The count is taken first and each step removes index 0, so every page is
                    // handled while the collection shrinks.
                    int childrenCount = CurrentDocument.Children.Count;
                    ClearThumbnails();

                    //odstranění všech objektů a souborů v dokumentu
                    for (int i = 0; i < childrenCount; i++)
                    {
                        page = (TPage)CurrentDocument.Children[0];
                        CurrentDocument.Children.Remove(page);

                        if (File.Exists(Path.Combine(CurrentDocument.Directory, page.FileName)))
                        {
                            // If the delete fails, it waits on the file and collects garbage so
                            // that image handles holding the file are released, then tries once more.
                            if (this.Delete(Path.Combine(CurrentDocument.Directory, page.FileName)) == false)
                            {
                                Utils.LogWrite("Je voláno mazání " + page.FilePath, "CtlSkenovna2.deleteItem_Click", Logging.LogSeverity.Info);
                                this.WaitForFile(page.FilePath);
                                this.Collect();
                                this.Delete(Path.Combine(CurrentDocument.Directory, page.FileName));
                            }
                        }
                    }

                    //odstraneni uzlu ze seznamu -0, protože se odstraní stromová struktura a je potřeba aktualizovat hodnotu Count
                    while (this.ScanTreeNode().Nodes.Count > 0)
                    {
                        foreach (TreeNode item in this.ScanTreeNode().Nodes)
                        {
                            item.Remove();
                        }
                    }

                    //odstranění adresáře dokumnetu
                    if (Directory.Exists(CurrentDocument.Directory))
                    {
                        // A recursive delete removes whatever is left in the directory after the
                        // page files.
                        Directory.Delete(CurrentDocument.Directory, true);
                    }

                    //odstranění objektu (v listu) a kolekci dokumnetu
                    this.Batch.Children.Remove(this.CurrentDocument);
                    this.ScanTreeNode().Remove();
                    Utils.LogWrite("Je odstraněn dokument: " + this.CurrentDocument.Directory, "CtlSkenovna2.akce_DeleteItem_Click", Logging.LogSeverity.Info);

                    //aktualizace informace o dokumentu
                    Batch.IndexingDocumnet();

                    //tímto se ošetřuje, aby náhodou nedošlo k vynulování obsahu v ControlSkenovna
                    if (this.Batch.Children.Count == 0)
                    {
                        //byla přidána tato metoda "ClearAll()". Je zde duležitá dříve byl problém
                        //když po vymazání dokumentu, abych už žádný neměl došlo
                        //k vymazání jiného documentu v TreeList
                        ClearAll();

                    }
                    else
                    {
                        // If the deleted document was the active one, the last document in the
                        // batch becomes active.
                        if (Batch.ActiveDocument() == null)
                        {
                            SetActiveDocument((TDocument)Batch.Children[Batch.Children.Count - 1]);
                        }

                        ActiveDocument = Batch.ActiveDocument();

                        treeViewLayout.SelectedNode = treeViewLayout.Nodes[0].Nodes[ActiveDocument.ID].LastNode;

                        //nastaveni vypisu miniatur
                        dockThumbnails.Text = ActiveDocument != null ? string.Format("Miniatury [ {0} ]", ActiveDocument.Name) : "Miniatury";
                    }
                }
                else if (this.ScanTreeNode().ScanItem is TPage)
                {
                    if (MessageBox.Show("Opravdu chcete tuto stránku odstranit?", "Informace", MessageBoxButtons.YesNo, MessageBoxIcon.Question) != DialogResult.Yes)
                    {
                        return;
                    }
                    else
                    {
                        CurrentDocument.Status = TDocument.DocumentStatus.Corrected;
                        // The preview image is cleared first so that the viewer no longer holds
                        // the page file that is about to be deleted.
                        ieViewer1.Image.Clear();
                        page = (TPage)this.ScanTreeNode().ScanItem;
                        this.CurrentDocument.Children.RemoveItem(page);

                        this.CurrentDocument.Thumbnails.Images.RemoveByKey(page.FileName);
                        lsvThumbs.Items.Remove(lsvThumbs.Items[page.FileName]);

                        // Pending messages are processed so the list view lets go of the removed
                        // item before the file is deleted.
                        System.Windows.Forms.Application.DoEvents();

                        // If the delete fails, Image is released and the delete is tried once more.
                        if (Delete(Path.Combine(this.CurrentDocument.Directory, page.FileName)) == false)
                        {
                            if (Image != null)
                            {
                                Image.Dispose();
                                Image = null;
                            }          
                            Delete(Path.Combine(this.CurrentDocument.Directory, page.FileName));
                        }
                    }
                    // Remaining pages are renumbered before the tree and thumbnails are rebuilt
                    // from them.
                    IndexingPage(CurrentDocument);
                    LoadTreeView(Batch);
                    LoadImageToThumbnailList(CurrentDocument);

                    ShowScanItemProperties(this.CurrentDocument);
                }

                //objekt ve vybrané kategorii
                TreeViewLayoutRefresh(this.Batch);
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.akce_DeleteItem_Click");
            }
        }

        /// <summary>
        /// Uložení dokumentu
        /// </summary>
        private void akce_SaveDocumentItem_Click(object sender, EventArgs e)
        {
            try
            {
                // When a connector is present, the document goes out by URL and the status change
                // and tree refresh below are skipped.
                if (fThemisConnector != null)
                {
                    this.saveToUrl(this.Document());
                }
                else
                {
                    // The SOAP release needs the user signed in to a position before anything is
                    // sent.
                    if (release.GetType() == typeof(TReleaseInteractiveApplicationSOAP)) PrihlaseniUzivateleNaPozice(); // před posláním do ISS přihásit na pozici
                    this.CurrentDocument = this.Document();
                    if (this.CurrentDocument != null)
                    {
                        //nasleduje nastevni naopak statusu dokumentu z NoProcessing na Corrected
                        //A poté je volána metoda SaveDocument(), jež dokument "Corrected" posílá dál.
                        CurrentDocument.Status = TDocument.DocumentStatus.Corrected;
                        this.SaveDocument(this.CurrentDocument);

                        this.TreeViewLayoutRefresh(this.Batch);
                    }
                }

            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.akce_SaveDocumentItem_Click");
            }
        }

        /// <summary>
        /// Uložení dokumentu a vygenerování XML reportu
        /// </summary>
        private void akce_SaveDocumentWithReportItem_Click(object sender, EventArgs e)
        {
            try
            {
                if (fThemisConnector != null)
                {
                    this.saveToUrl(this.Document());
                }
                else
                {
                    if (release.GetType() == typeof(TReleaseInteractiveApplicationSOAP)) PrihlaseniUzivateleNaPozice(); // před posláním do ISS přihásit na pozici
                    CurrentDocument = this.Document();
                    if (CurrentDocument != null)
                    {
                        //nasleduje nastevni naopak statusu dokumentu z NoProcessing na Corrected
                        //A poté je volána metoda SaveDocumentWithReport(), jež dokument "Corrected" posílá dál.
                        CurrentDocument.Status = TDocument.DocumentStatus.Corrected;
                        this.SaveDocumentWithReport(CurrentDocument);

                        this.TreeViewLayoutRefresh(this.Batch);
                    }
                }

            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.akce_SaveDocumentWithReportItem_Click");
            }
        }

        /// <summary>
        /// aktualizace miniatur v ControlSkenovna2  - nactení miniaturek
        /// metoda je volána i externě
        /// </summary>
        private void LoadImageToThumbnailList(TDocument document)
        {
            try
            {
                Utils.StartWork();

                //stav aplikace
                xmlConfig.GetAdminSettings();
                StavApplikace = "Aktualizace kolekce miniatur...";
                Utils.LogWrite(StavApplikace, "CtlSkenovna2.LoadImageToThumbnailList", Logging.LogSeverity.Info);

                //aktualizace miniatur v ControlSkenovna2
                lsvThumbs.BeginUpdate();
                // Items are rebuilt from the thumbnail keys, so list order follows the order in
                // the image list, and an item's Name is its file name, which delete uses to find
                // it.
                lsvThumbs.Items.Clear();
                CurrentDocument = document;
                this.lsvThumbs.LargeImageList = document.Thumbnails;
                this.lsvThumbs.SmallImageList = document.Thumbnails;

                foreach (String text in document.Thumbnails.Images.Keys)
                {
                    ListViewItem lsv = new ListViewItem("", text);
                    lsv.Name = text;
                    lsvThumbs.Items.Add(lsv);
                }

                Utils.LogWrite("Aktualizace kolekce miniatur proběhla úspěšně", "CtlSkenovna2.LoadImageToThumbnailList", Logging.LogSeverity.Info);

                //stavová informace pro ISS Studio
                StavApplikace = "Připraveno";
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.LoadImageToThumbnailList");
            }
            finally
            {
                // EndUpdate sits in finally so the list is never left frozen when loading fails.
                lsvThumbs.EndUpdate();
                lsvThumbs.Refresh();
                Utils.EndWork();
            }
        }

        /// <summary>
        /// vyčištění v klientské části
        /// </summary>
        private void ClearThumbnails()
        {
            try
            {
                if (Image != null)
                {
                    this.Image.Dispose();
                    Image = null;
                }
                if (MiniImage != null)
                {
                    // MiniImage is still the last page's Thumbnail: only the reference is dropped.
                    MiniImage = null;
                }

                lsvThumbs.Clear();
                lsvThumbs.Items.Clear();
                // Image is disposed before the lists are cleared and memory is collected, so no
                // file stays locked by a bitmap.
                ImageFiles = null;
                imglstThumbs.Images.Clear();
                ieViewer1.Image.Clear();
                GC.Collect();
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.ClearThumbnails");
            }
        }

        /// <summary>
        /// Nastaví klientský náhled na novy aktualnězvolený obrádek v panelu s miniaturama (listview)
        /// Také je v metode zavolána metoda ShowScanItemProperties(), která uchovává informace v kolekci PropertyItem
        /// </summary>
        private void lsvThumbs_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                //načtum-li aktivní dokument, ale provedl jsem refres ControlSkenovna
                //není bohužel načteno nastevení - dalo by se to zjistit dle Listview.selectedIndex != null
                //jinak to pak dojde k chybě
                if (lsvThumbs.SelectedIndices.Count > 0)
                {
                    // After a refresh CurrentDocument may be unset, so the batch's active document
                    // is used.
                    if (CurrentDocument == null)
                    {
                        CurrentDocument = Batch.ActiveDocument();
                    }

                    // The selected item's index is used directly as the page index, so it only
                    // holds while the list order matches Children.
                    CurrentPage = (TPage)CurrentDocument.Children[lsvThumbs.SelectedItems[0].Index];

                    string file = Path.Combine(CurrentDocument.Directory, CurrentPage.FileName);

                    if (File.Exists(file))
                    {
                        if (this.ieViewer1 == null)
                        {
                            this.ieViewer1 = new IEViewer();
                        }

                        this.ieViewer1.Image.LoadImage(file);
                        this.ieViewer1.Refresh();
                        ShowScanItemProperties(CurrentPage);
                    }
                }
            }
            catch (Exception ex)
            {
                SyraLia.Skenovna2.Utils.LogWrite(ex.Message, "CtlSkenovna2.lsvThumbs_SelectedIndexChanged");
            }
        }

        /// <summary>
        /// Nastavení kontextového menu po kliknutí pravým tlačítkem
        /// </summary>
        private void lsvThumbs_MouseUp(object sender, MouseEventArgs e)
        {
            try
            {
                if (lsvThumbs.SelectedItems.Count > 0)
                {
                    lsvThumbs.ContextMenu = listviewContext;
                    // Calling the selection handler loads the clicked page before the context menu
                    // opens.
                    lsvThumbs_SelectedIndexChanged(null, null);
                }
                else
                {
                    lsvThumbs.ContextMenu = null;
                }
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.lsvThumbs_MouseUp");
            }
        }

        /// <summary>
        /// Nastvaven ontextové menu a bylo-li stistko menu, meněni událostmi -> je volán
        /// obsloužen v "lsvThumbs_SelectedIndexChanged"
        /// </summary>
        private void lsvThumbs_KeyUp(object sender, KeyEventArgs e)
        {
            try
            {
                if (e.KeyCode == Keys.Apps)
                {
                    // The Apps key clears the context menu here; it is set again on the next mouse
                    // click that has a selection.
                    lsvThumbs.ContextMenu = null;
                }

                if (e.KeyCode == Keys.Delete && lsvThumbs.SelectedIndices.Count > 0)
                {
                    // One confirmation is shown for one page and another with the count for
                    // several; declining either stops the delete.
                    if (lsvThumbs.SelectedIndices.Count == 1 && MessageBox.Show("Opravdu chcete tuto stránku odstranit?", "Informace", MessageBoxButtons.YesNo, MessageBoxIcon.Question) != DialogResult.Yes)
                    {
                        return;
                    }

                    if (lsvThumbs.SelectedIndices.Count > 1 && MessageBox.Show("Opravdu chcete tyto stránky (" + lsvThumbs.SelectedIndices.Count + ") odstranit?", "Informace", MessageBoxButtons.YesNo, MessageBoxIcon.Question) != DialogResult.Yes)
                    {
                        return;
                    }
                    ListViewDeleteItem();
                }
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.lsvThumbs_KeyUp");
            }
        }

        /// <summary>
        /// sbalení stromu
        /// </summary>
        private void btn_CloseDocumentTree_Click(object sender, EventArgs e)
        {
            if (MessageBox.Show("Opravdu chcete skrýt strukturu dokumentu?", "Struktura", MessageBoxButtons.YesNo, MessageBoxIcon.Question) != DialogResult.Yes) return;
            IAdminSettings settings = CtlSkenovna2.xmlConfig.GetAdminSettings();
            // When thumbnails are shown, the tree sits in splitContainer2, so that splitter is
            // collapsed; otherwise the outer splitter is collapsed and fixed.
            if (settings.Thumbnails.Equals("1"))
            {
                splitContainer2.Panel1MinSize = 0;
                splitContainer2.SplitterDistance = 0;
            }
            else
            {
                splitContainer1.IsSplitterFixed = true;
                splitContainer1.Panel1MinSize = 0;
                splitContainer1.SplitterDistance = 0;
            }
            // The hidden state is saved so the panel stays hidden next time.
            settings.DocumentTree = "0";
            CtlSkenovna2.xmlConfig.EditAdminSettingsInConfig(settings);
            System.Windows.Forms.Application.DoEvents();
        }

        /// <summary>
        /// sbalení miniatur
        /// </summary>
        private void btn_CloseThumbnails_Click(object sender, EventArgs e)
        {
            if (MessageBox.Show("Opravdu chcete skrýt miniatury?", "Miniatury", MessageBoxButtons.YesNo, MessageBoxIcon.Question) != DialogResult.Yes) return;
            IAdminSettings settings = CtlSkenovna2.xmlConfig.GetAdminSettings();
            
            splitContainer2.Panel2MinSize = 0;
            // Moving the splitter to the full height collapses the thumbnail panel, and the min
            // size of 0 allows that.
            splitContainer2.SplitterDistance = splitContainer2.Size.Height;
           
            settings.Thumbnails = "0";
            CtlSkenovna2.xmlConfig.EditAdminSettingsInConfig(settings);
            System.Windows.Forms.Application.DoEvents();
        }

        /// <summary>
        /// Uvolněte všechny používané prostředky.
        /// </summary>
        /// <param name="disposing">hodnota true, když by se měl spravovaný prostředek odstranit; jinak false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && ( components != null ))
            {
                components.Dispose();
                // The end of the application is logged only when managed components are disposed.
                Utils.LogWrite("========= Konec aplikace =========", "CtlSkenovna2.Close", Logging.LogSeverity.Info);
            }
            base.Dispose(disposing);
        }

    }
}
