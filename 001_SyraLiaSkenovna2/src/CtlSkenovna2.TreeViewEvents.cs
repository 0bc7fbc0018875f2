/*
 * Drives the scan-layout tree, in which one batch node holds document nodes and each document node
 * holds page nodes, and keeps the properties grid, tooltip, thumbnail list and page files on disk
 * in step with it. Mouse down records the clicked node in selectNode and keeps a Ctrl-click set of
 * page nodes in selectedNodesList, showing them with highlight colours. Drag and drop moves those
 * nodes to another place and then renumbers the page files of the affected document folders to
 * match the new node order. Editing a document label checks the new barcode, rejects duplicates in
 * the batch and renames the document folder. Handlers share selectNode, treeViewDragNode and
 * selectedNodesList, so the values that mouse down and item drag leave there are what the later
 * drop, key and menu handlers work on.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using HiComponents.IEvolution;
using System.IO;
using System.Xml.Serialization;

using Aspose.Pdf;

using Bytescout.BarCodeReader;
using DevExpress.XtraBars;
using DevExpress.XtraEditors;
using System.Drawing.Imaging;

namespace SyraLia.Skenovna2
{
	public partial class CtlSkenovna2 : UserControl
	{
		/// <summary>
		/// Collapsing the batch node folds the whole tree and empties the thumbnail list and the
		/// viewer image. Collapsing a document node only updates that node's icon through
		/// SetTreeViewNodeIcon. Exceptions are logged and not rethrown.
		/// </summary>
		private void treeViewLayout_AfterCollapse(object sender, TreeViewEventArgs e)
		{
			try
			{
				TreeNode collapsedNode = e.Node;
				if (collapsedNode is ScanTreeNode)
				{
					ScanTreeNode scanTreeNode = (ScanTreeNode)collapsedNode;
                    if (scanTreeNode.ScanItem is TBatch)
					{
                        treeViewLayout.CollapseAll();
						lsvThumbs.Items.Clear();
						ieViewer1.Image.Clear();
					}
                    if (scanTreeNode.ScanItem is TDocument)
                    {
                        TDocument document = (TDocument)scanTreeNode.ScanItem;
                        SetTreeViewNodeIcon(scanTreeNode, document);
                    }
                }
            }
			catch (Exception exception)
			{
                Utils.LogWrite(exception.Message, "CtlSkenovna2.treeViewLayout_BeforeExpand");
			}
		}

        /// <summary>
        /// A null document skips the call to Batch.SetActiveDocument, but the tree is still rebuilt
        /// from Batch either way.
        /// </summary>
        private void SetActiveDocument(TDocument Document)
        {
            try
            {
                if (Document != null)
                {
                    Batch.SetActiveDocument(Document);
                }
                TreeViewLayoutRefresh(Batch);
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.SetActiveDocument");
            }
        }
		
        /// <summary>
        /// Proběhne po editaci názvu položky stromu.
        /// Provede se kontrola čárového kódu a jeho jedinečnosti v dávce.
        /// </summary>
		private void treeViewLayout_AfterLabelEdit(object sender, NodeLabelEditEventArgs e)
		{
			try
			{
                TreeNode tn = e.Node;
                if (tn is ScanTreeNode && ((ScanTreeNode)tn).ScanItem is TDocument)
                {
                    // WinForms passes a null Label when the user cancels the edit or leaves the
                    // text unchanged, so those cases fall through to the refresh with nothing
                    // renamed.
                    if (e.Label != null && e.Label.Trim() != "")
                    {
                        // Utils.ControlBarCode returns an empty string for input it rejects, and
                        // that empty result is what marks a bad format below.
                        string newBarCode = Utils.ControlBarCode(e.Label);

                        if (newBarCode == string.Empty)
                        {
                            e.CancelEdit = true;
                            MessageBox.Show("Čárový kód je ve špatném formátu!", "Varování", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                            return;
                        }

                        // A barcode equal to the current node text needs no rename, so the edit is
                        // cancelled and the label stays as it was.
                        if (newBarCode == e.Node.Text)
                        {
                            e.CancelEdit = true;
                            return;
                        }

                        // Each child of the batch is compared against the new barcode; any match
                        // cancels the edit before the document or its folder is changed.
                        foreach (TDocument doc in Batch.Children)
                        {
                            if (newBarCode == doc.BarCode)
                            {
                                MessageBox.Show(string.Format("{0} s čárovým kódem '{1}' již existuje!",
                                Utils.Lokalizace("Dokument", "Dokument"), newBarCode), "Varování", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                                e.CancelEdit = true;
                                return;
                            }
                        }

                        // RenameFolder gets the old name from tn.Text, which still holds the
                        // previous barcode because the new label is not applied until the handler
                        // returns.
                        TDocument tDoc = (TDocument)((ScanTreeNode)tn).ScanItem;
                        tDoc.BarCode = newBarCode;
                        SetDocumentProperties(tDoc);
                        // The folder rename is tried three times, calling Collect() between
                        // attempts. BarCode is already changed on the document before the folder is
                        // renamed, so a rename that still fails (a folder of the new name is there,
                        // or a file inside is held) gives the old barcode back and cancels the edit.
                        for (int c = 1; !RenameFolder(tDoc, tn.Text, newBarCode); c++)
                        {
                            // Traced: attempt 1 fails with c = 1 and Collect runs, attempt 2 fails
                            // with c = 2 and Collect runs, attempt 3 fails with c = 3 and the old
                            // barcode is restored, so there are at most three attempts and two
                            // Collect calls.
                            if (c == 3)
                            {
                                tDoc.BarCode = tn.Text;
                                SetDocumentProperties(tDoc);
                                e.CancelEdit = true;
                                break;
                            }
                            Collect();
                        }
                        // Runs after both a successful rename and a restore, so the grid,
                        // thumbnails and node name show whichever barcode the document ended up
                        // with.
                        ShowScanItemProperties(tDoc);
                        LoadImageToThumbnailList(tDoc);
                        tn.Name = tDoc.BarCode;
                        tn.Text = tDoc.BarCode;
                    }
                }
                else if (e.Label != null && e.Label.Trim() == "")
				{
					MessageBox.Show("Název dokumentu nesmí být pazdný!", "Varování", MessageBoxButtons.OK, MessageBoxIcon.Warning);
					e.CancelEdit = true;
					return;
                }
                // The tree is rebuilt from Batch after every edit that was not cancelled by an
                // early return.
                TreeViewLayoutRefresh(Batch);
			}
			catch (Exception exception)
			{
                Utils.LogWrite(exception.Message, "CtlSkenovna2.treeViewLayout_AfterLabelEdit");
			}
		}

		/// <summary>
		/// On a right click, the node that mouse down stored in selectNode becomes the tree
		/// selection if it holds a page or a document, and the previous selection is kept in
		/// oldSelectNode. Batch nodes and other buttons leave the selection as it is.
		/// </summary>
		private void treeViewLayout_MouseUp(object sender, MouseEventArgs e)
		{
			try
			{
				if ((e.Button == MouseButtons.Right) && (selectNode != null) && (selectNode is ScanTreeNode))
				{
					ScanTreeNode selectedScanNode = (ScanTreeNode)selectNode;

					if (selectedScanNode.ScanItem is TPage)
					{
						oldSelectNode = treeViewLayout.SelectedNode;
						treeViewLayout.SelectedNode = selectNode;
					}
					if (selectedScanNode.ScanItem is TDocument)
                    {
                        oldSelectNode = treeViewLayout.SelectedNode;
						treeViewLayout.SelectedNode = selectNode;
					}
				}
			}
			catch (Exception exception)
			{
				Utils.LogWrite(exception.Message, "CtlSkenovna2.treeViewLayout_MouseUp");
			}
		}

        /// <summary>
        /// The tooltip follows the node under the cursor: a document with a ToolTip shows that
        /// text, and every other node or empty space clears it. Each node is cast to ScanTreeNode,
        /// so the tree is expected to hold only such nodes.
        /// </summary>
        private void treeViewLayout_MouseMove(object sender, MouseEventArgs e)
        {
            TreeNode node = treeViewLayout.GetNodeAt(e.X, e.Y);
            if (node != null)
            {
                if (((ScanTreeNode)node).ScanItem is TDocument
                    && ((TDocument)((ScanTreeNode)node).ScanItem).ToolTip != null)
                {
                    // The tooltip text is stored in the node's Tag; the drag handlers read Tag
                    // through ToString() when they test for "batch", "document" or "page".
                    node.Tag = ((TDocument)((ScanTreeNode)node).ScanItem).ToolTip;

                    // The tooltip is reassigned only when its text differs, so moving within one
                    // node does not set the same text again on every mouse move.
                    if (node.Tag.ToString() != ToolTipTreeView.GetToolTip(treeViewLayout))
                    {
                        ToolTipTreeView.SetToolTip(treeViewLayout, node.Tag.ToString());
                    }
                }
                else
                {
                    ToolTipTreeView.SetToolTip(treeViewLayout, "");
                }
            }
            else
            {
                ToolTipTreeView.SetToolTip(treeViewLayout, "");
            }
        }

		/// <summary>
		/// Enter while a label is being edited commits it, since EndEdit(false) means the edit is
		/// not cancelled, and that raises AfterLabelEdit. The Apps (context menu) key attaches
		/// documentContext or pageContext to the selected node depending on the item it holds.
		/// </summary>
		private void treeViewLayout_KeyUp(object sender, KeyEventArgs e)
		{
			try
			{
				if (selectNode != null)
				{
					if (selectNode.IsEditing)
					{
						if (e.KeyCode == Keys.Enter && selectNode != null)
						{
							selectNode.EndEdit(false);
						}

					}
					else if (e.KeyCode == Keys.Apps)
					{
						if (((ScanTreeNode)selectNode).ScanItem is TDocument)
						{
							selectNode.ContextMenu = documentContext;
						}
						if (((ScanTreeNode)selectNode).ScanItem is TPage)
						{
                            selectNode.ContextMenu = pageContext;
						}
					}
				}
            }
			catch (Exception exception)
			{
                Utils.LogWrite(exception.Message, "CtlSkenovna2.treeViewLayout_KeyUp");
			}
		}

        /// <summary>
        /// Accepts a string of 10 or 11 characters whose first 10 start with "B" or "b" followed by
        /// text that long.TryParse accepts. Example: "B123456789" passes, "B1234567890" passes
        /// because only "B123456789" is tested, and "X123456789" or a 9-character string shows the
        /// warning and returns false.
        /// </summary>
        private bool CorrectBarCode(string barcode)
        {
            if (barcode.Length == 10 || barcode.Length == 11)
            {
                barcode = barcode.Substring(0, 10);
                if (barcode.StartsWith("B") || barcode.StartsWith("b"))
                {
                    long number = 0;
                    // long.TryParse with default settings also allows a leading sign and
                    // surrounding white space, so "B-12345678" is accepted as well.
                    if (long.TryParse(barcode.Substring(1), out number))
                    {
                        return true;

                    }
                }
            }
            MessageBox.Show("Nesprávný čárový kód!", "Varování", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            return false;
        }

        /// <summary>
        /// Collects name and value pairs for the given item into a dictionary and then writes one
        /// grid row per pair, with the name cell in bold. A null item leaves the grid unchanged,
        /// while any other item clears it first.
        /// </summary>
        private void ShowScanItemProperties(TScanItem ScanItem)
        {
            try
            {
                if (ScanItem == null)
                {
                    return;
                }

                dgvProperties.Rows.Clear();

                Dictionary<string, string> cells = new Dictionary<string, string>();

                // Batch values come from the Batch field, not from the ScanItem argument.
                if (ScanItem is TBatch)
                {
                    cells.Add("Datum vytvoření", Batch.DateCreated.ToString("dd.MM.yyyy HH:mm"));
                    cells.Add(string.Format("Počet {0}", Utils.Lokalizace("Dokument_mncislo2pad", "Dokumentů").ToLower()), Convert.ToString(Batch.Children.Count));
                }

                if (ScanItem is TDocument)
                {
                    TDocument doc = (TDocument)ScanItem;
                    cells.Add("Evidenční číslo", doc.EvidencniCislo);
                    cells.Add("Čarový kód", doc.BarCode);
                    // A document whose Type is neither Document nor Attachment gets no "Typ" row.
                    if (doc.Type == TDocument.DocumentType.Document)
                    {
                        cells.Add("Typ", Utils.Lokalizace("Dokument", "Dokument"));
                    }
                    else if (doc.Type == TDocument.DocumentType.Attachment)
                    {
                        cells.Add("Typ", "Příloha");
                    }
                    cells.Add("Počet stránek", Convert.ToString(doc.Children.Count));
                }

                if (ScanItem is TPage)
                {
                    TPage page = (TPage)ScanItem;
                    cells.Add("Název", page.FileName);
                    // Size and DPI are read from the image loaded in ieViewer1, so they describe
                    // the page only when it is the one currently shown in the viewer.
                    cells.Add("Šířška x Výška", String.Format("{0} x {1}", ieViewer1.Image.Width, ieViewer1.Image.Height));
                    cells.Add("Rozlišení [DPI]", Convert.ToString(ieViewer1.Image.DpiX));
                }

                // Dictionary keys must be unique; adding the same key twice would throw, and that
                // exception would be logged by the catch below.
                foreach (KeyValuePair<string, string> cell in cells)
                {
                    DataGridViewTextBoxCell nameCell = new DataGridViewTextBoxCell();
                    nameCell.Style.Font = new Font(dgvProperties.Font, FontStyle.Bold);
                    nameCell.Value = cell.Key;
                    DataGridViewTextBoxCell valueCell = new DataGridViewTextBoxCell();
                    valueCell.Value = cell.Value;

                    DataGridViewRow row = new DataGridViewRow();
                    row.Cells.AddRange(new DataGridViewCell[] { nameCell, valueCell });
                    dgvProperties.Rows.Add(row);
                }
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.ShowScanItemProperties");
            }
        }

        /// <summary>
        /// Creates an empty batch if there is none, then hands the page to the separator that the
        /// active profile's SeparateKey selects from xmlConfig.Separates. Utils.EndWork is outside
        /// the try, so it runs after both success and a logged exception, closing the
        /// Utils.StartWork call.
        /// </summary>
        private void SeparateBatch(TPage Page)
        {
            Utils.StartWork();

            try
            {
                if (Batch == null)
                {
                    Batch = new TBatch("Dávka", 0);
                }

                xmlConfig.Separates.GetSeparateByKey(xmlConfig.Profiles.ActiveProfile.SeparateKey).Separate(Page, Batch, xmlConfig);
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.SeparateBatch");
            }

            Utils.EndWork();
        }

		/// <summary>
		/// Starts a drag from the pressed node, and the allowed effect depends on its Tag text. For
		/// page nodes Tag holds the item's Type, so the lowercased type name containing "tpage"
		/// matches "page" and the drag allows Move; batch nodes get None, so they cannot be moved.
		/// </summary>
		private void treeViewLayout_ItemDrag(object sender, System.Windows.Forms.ItemDragEventArgs e)
		{
			try
			{
				treeViewDragNode = (TreeNode)e.Item;

				string itemData = e.Item.ToString();
                if (treeViewDragNode != null)
                {
                    if (treeViewDragNode.Tag.ToString().ToLower().Contains("batch"))
                    {
                        this.DoDragDrop(itemData, DragDropEffects.None);
                    }
                    if (treeViewDragNode.Tag.ToString().ToLower().Contains("document"))
                    {
                        this.DoDragDrop(itemData, DragDropEffects.Move);
                    }
                    if (treeViewDragNode.Tag.ToString().ToLower().Contains("page"))
                    {
                        this.DoDragDrop(itemData, DragDropEffects.Move);
                    }
                }
			}
			catch (Exception ex)
			{
				// Unlike the other handlers here, an error is shown to the user in a message box
				// rather than logged.
				MessageBox.Show(ex.Message);
			}
		}

        private void treeViewLayout_DragDrop(object sender, DragEventArgs e)
        {
            try
            {
                // DragEventArgs carries screen coordinates, so they are converted to tree-client
                // coordinates before hit testing.
                Point loc = this.treeViewLayout.PointToClient(new Point(e.X, e.Y));
                TreeNode dropNode = this.treeViewLayout.GetNodeAt(loc);

                // The list is walked from the end so that nodes inserted right after a page keep
                // their selection order. Example: list [A, B] dropped on page P of another
                // document inserts B at P's index + 1, then A at the same index, giving P, A, B.
                for (int i = selectedNodesList.Count - 1; i >= 0; i--)
                {
                    treeViewDragNode = selectedNodesList[i];
                    TreeNode dragNode = treeViewDragNode;

                    // A node is moved only if it is not the drop target, is not already a direct
                    // child of it, and the target is not inside the dragged node's own subtree.
                    // Dropping a page onto its own document node is therefore ignored.
                    if (dropNode != null && treeViewDragNode != dropNode
                            && treeViewDragNode.Parent != dropNode
                            && !this.isAncestor(treeViewDragNode, dropNode))
                    {
                        TDocument documentFrom;
                        TDocument documentTo;

                        // The source document is read before Remove, because the removed node no
                        // longer has a Parent.
                        documentFrom = (TDocument)((ScanTreeNode)dragNode.Parent).ScanItem;
                        dragNode.Parent.Nodes.Remove(treeViewDragNode);
                        // Dropping on a page inserts right after that page in its document;
                        // dropping on a document node appends at the end of its pages.
                        if (dropNode.Tag.ToString().ToLower().Contains("page"))
                        {
                            documentTo = (TDocument)((ScanTreeNode)dropNode.Parent).ScanItem;
                            dropNode.Parent.Nodes.Insert(dropNode.Index + 1, dragNode);
                        }
                        else
                        {
                            documentTo = (TDocument)((ScanTreeNode)dropNode).ScanItem;
                            dropNode.Nodes.Insert(dropNode.Nodes.Count, dragNode);
                        }

                        treeViewLayout_OrderNodes_AfterDragDrop(dragNode, documentFrom, dropNode, documentTo);

                        // Every moved node except list entry 0 loses its highlight; entry 0 is
                        // processed last, stays highlighted and ends up as the selected node.
                        if (i != 0)
                        {
                            dragNode.BackColor = this.treeViewLayout.BackColor;
                            dragNode.ForeColor = this.treeViewLayout.ForeColor;
                        }

                        this.treeViewLayout.SelectedNode = dragNode;
                    }
                    else
                    {
                        dragNode.BackColor = this.treeViewLayout.BackColor;
                        dragNode.ForeColor = this.treeViewLayout.ForeColor;
                    }
                }

                // The multi-selection is reset to just the selected node, so a following drag
                // starts from that one node.
                selectedNodesList.Clear();
                selectedNodesList.Add(this.treeViewLayout.SelectedNode);
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.treeViewLayout_DragDrop");
            }
        }

		/// <summary>
		/// Maintains selectedNodesList: Ctrl+click on a page toggles that page in or out of the
		/// set, a plain click on a page makes it the only member, and a click on any other node or
		/// on empty space clears the set. Highlight colours are set and cleared to match
		/// membership.
		/// </summary>
		private void treeViewLayout_MouseDown(object sender, MouseEventArgs e)
		{
			try
			{
                // Label editing is switched off on every press so a click cannot start a rename;
                // akce_RenameItem_Click switches it back on for a deliberate rename.
                treeViewLayout.LabelEdit = false;

                Point point = new Point(e.X, e.Y);
                TreeNode tn = treeViewLayout.GetNodeAt(point);
                if (tn != null)
                {
                    if (((ScanTreeNode)tn).ScanItem is TPage)
                    {
                        if (Control.ModifierKeys == Keys.Control)
                        {
                            if (!selectedNodesList.Contains(tn))
                            {
                                selectedNodesList.Add(tn);
                                tn.BackColor = SystemColors.Highlight;
                                tn.ForeColor = SystemColors.HighlightText;
                            }
                            else
                            {
                                // Ctrl+click on a page already in the set removes it, clears both
                                // selections, sets cancelAfter and returns before the selection
                                // code below runs.
                                selectedNodesList.Remove(tn);
                                tn.BackColor = treeViewLayout.BackColor;
                                tn.ForeColor = treeViewLayout.ForeColor;
                                treeViewLayout.SelectedNode = null;
                                selectNode = null;
                                treeViewLayout.Show();
                                cancelAfter = true;
                                return;
                            }
                        }
                        else
                        {

                            foreach (TreeNode node in selectedNodesList)
                            {
                                node.BackColor = treeViewLayout.BackColor;
                                node.ForeColor = treeViewLayout.ForeColor;
                            }
                            selectedNodesList.Clear();
                            selectedNodesList.Add(tn);

                            tn.BackColor = SystemColors.Highlight;
                            tn.ForeColor = SystemColors.HighlightText;
                        }
                    }
                    else
                    {
                        foreach (TreeNode node in selectedNodesList)
                        {
                            node.BackColor = treeViewLayout.BackColor;
                            node.ForeColor = treeViewLayout.ForeColor;
                        }
                        selectedNodesList.Clear();
                    }
                }
                else
                {
                    foreach (TreeNode node in selectedNodesList)
                    {
                        node.BackColor = treeViewLayout.BackColor;
                        node.ForeColor = treeViewLayout.ForeColor;
                    }
                    selectedNodesList.Clear();
                }

                // Clearing the selection first makes the assignment of tn count as a change even
                // when tn was already selected.
                treeViewLayout.SelectedNode = null;
                treeViewLayout.SelectedNode = tn;
                selectNode = tn;

                treeViewLayout.Show();
            }
			catch (Exception exception)
			{
				Utils.LogWrite(exception.Message, "CtlSkenovna2.treeViewLayout_MouseDown");
			}
		}

		/// <summary>
		/// Sets the drop effect while dragging over the tree: a batch being dragged always gets
		/// None, and otherwise a batch target gets None while a document or page target gets Move.
		/// With no node under the cursor, the effect is left untouched here.
		/// </summary>
		protected void treeViewLayout_DragOver(object sender, DragEventArgs e)
        {
			try
			{
                if (!treeViewDragNode.Tag.ToString().ToLower().Contains("batch"))
                {
					// The shared position field is reused for the screen-to-client conversion on
					// every move.
					position.X = e.X;
					position.Y = e.Y;
					position = treeViewLayout.PointToClient(position);
					TreeNode dropNode = treeViewLayout.GetNodeAt(position);

					if (dropNode != null)
					{
						if (dropNode.Tag.ToString().ToLower().Contains("batch"))
						{
							e.Effect = DragDropEffects.None;
						}
						if (((ScanTreeNode)dropNode).ScanItem is TDocument)
						{
							e.Effect = DragDropEffects.Move;
						}
						if (dropNode.Tag.ToString().ToLower().Contains("page"))
						{
							e.Effect = DragDropEffects.Move;
						}
					}
                }
				else
				{
					e.Effect = DragDropEffects.None;
				}

			}
			catch (Exception exception)
			{
				Utils.LogWrite(exception.Message, "CtlSkenovna2.treeViewLayout_DragOver");
			}
		}

        /// <summary>
        /// Puts page objects, thumbnails and file names back in line with the node order after a
        /// drop, and marks both documents Corrected. Returns true on success, or false after
        /// logging an exception.
        /// </summary>
        private bool treeViewLayout_OrderNodes_AfterDragDrop(TreeNode dragNode, TDocument dragNodeDocument, TreeNode dropNode, TDocument dropNodeDocument)
        {
            try
            {
                dragNodeDocument.Status = TDocument.DocumentStatus.Corrected;
                dropNodeDocument.Status = TDocument.DocumentStatus.Corrected;

                // Same document: every file is first renamed with a "tmp" prefix, so the following
                // NNN names cannot collide with files that have not yet been moved. Example: nodes
                // ordered 003, 001, 002 turn tmp003.jpg into 001.jpg, tmp001.jpg into 002.jpg and
                // tmp002.jpg into 003.jpg.
                if (dropNodeDocument == dragNodeDocument)
                {
                    string[] fileNames1 = Directory.GetFiles(dropNodeDocument.Directory);
                    foreach (string fileNameOld in fileNames1)
                    {
                        RenameFile(fileNameOld, Path.Combine(dropNodeDocument.Directory,
                            string.Format("tmp{0}", Path.GetFileName(fileNameOld))));
                    }

                    dropNodeDocument.Children.Clear();
                    dropNodeDocument.Thumbnails.Images.Clear();

                    // dropNode is a page here, because DragDrop rejects a drop onto the page's own
                    // document node, so its Parent is the document being renumbered.
                    foreach (TreeNode node in dropNode.Parent.Nodes)
                    {
                        int index = node.Index + 1;
                        node.Name = string.Format("Stránka {0}", index);
                        node.Text = node.Name;
                        TPage page = (TPage)((ScanTreeNode)node).ScanItem;
                        string tempName = Path.Combine(dropNodeDocument.Directory, string.Format("tmp{0}", page.FileName));

                        string newFileName = Path.Combine(dropNodeDocument.Directory,
                            string.Format("{0:000}{1}", index, page.FileExt));
                        RenameFile(tempName, newFileName);
                        page.ID = index;
                        page.Name = node.Name;
                        page.FilePath = newFileName;
                        page.FileName = Path.GetFileName(newFileName);
                        dropNodeDocument.Children.Add(page);
                        dropNodeDocument.Thumbnails.Images.Add(page.FileName, page.Thumbnail);
                    }
                }
                else
                {
                    // Different documents: the target folder's files are moved aside with a "tmp"
                    // prefix before the dragged page is brought in.
                    string[] fileNames1 = Directory.GetFiles(dropNodeDocument.Directory);
                    foreach (string fileNameOld in fileNames1)
                    {
                        RenameFile(fileNameOld, Path.Combine(dropNodeDocument.Directory,
                            string.Format("tmp{0}", Path.GetFileName(fileNameOld))));
                    }

                    TPage dragPage = (TPage)((ScanTreeNode)dragNode).ScanItem;
                    // The dragged page enters the target folder as tmp plus the next number.
                    // Example: a target with 2 pages gives tmp003 plus the extension, or tmp003_1
                    // if that name is already taken.
                    string newFileName = checkForExistingFile(dropNodeDocument.Directory, dragPage.FileExt,
                        string.Format("tmp{0:000}", (dropNodeDocument.Children.Count + 1)));

                    RenameFile(Path.Combine(dragNodeDocument.Directory, dragPage.FileName), newFileName);
                    dragPage.FilePath = newFileName;
                    dragPage.FileName = Path.GetFileName(newFileName);

                    dragNodeDocument.Children.Clear();
                    dragNodeDocument.Thumbnails.Images.Clear();

                    // The source document node is found under the first root node by the key
                    // dragNodeDocument.Name, and its remaining pages are renumbered in place.
                    foreach (TreeNode node in treeViewLayout.Nodes[0].Nodes[dragNodeDocument.Name].Nodes)
                    {
                        int index = node.Index + 1;
                        node.Name = string.Format("Stránka {0}", index);
                        node.Text = node.Name;
                        TPage page = (TPage)((ScanTreeNode)node).ScanItem;
                        string oldFileName = Path.Combine(dragNodeDocument.Directory, page.FileName);

                        string renumberedFileName = Path.Combine(dragNodeDocument.Directory,
                            string.Format("{0:000}{1}", index, page.FileExt));
                        // A page that already has its expected name is renamed to the same path;
                        // otherwise a free name is chosen. Example: with 001, 002 and 003 and 002
                        // dragged out, 003 becomes 002 because that name is now free.
                        if (renumberedFileName != oldFileName)
                        {
                            renumberedFileName = checkForExistingFile(dragNodeDocument.Directory, page.FileExt,
                                string.Format("{0:000}", index));
                        }

                        RenameFile(oldFileName, renumberedFileName);

                        page.ID = index;
                        page.Name = node.Name;
                        page.FilePath = renumberedFileName;
                        page.FileName = Path.GetFileName(renumberedFileName);
                        dragNodeDocument.Children.Add(page);
                        dragNodeDocument.Thumbnails.Images.Add(page.FileName, page.Thumbnail);
                    }

                    dropNodeDocument.Children.Clear();
                    dropNodeDocument.Thumbnails.Images.Clear();

                    TreeNode targetDocumentNode;
                    if (dropNode.Tag.ToString().ToLower().Contains("page"))
                    {
                        targetDocumentNode = dropNode.Parent;
                    }
                    else
                    {
                        targetDocumentNode = dropNode;
                    }

                    foreach (TreeNode node in targetDocumentNode.Nodes)
                    {
                        int index = node.Index + 1;
                        node.Name = string.Format("Stránka {0}", index);
                        node.Text = node.Name;
                        TPage page = (TPage)((ScanTreeNode)node).ScanItem;

                        // Removing "tmp" and adding it back gives the current file of each page:
                        // the dragged page named tmp003.jpg maps to tmp003.jpg, and an existing
                        // page named 001.jpg maps to tmp001.jpg, the name the earlier prefixing
                        // gave it.
                        string tempName = Path.Combine(dropNodeDocument.Directory, string.Format("tmp{0}", page.FileName.Replace("tmp", "")));

                        string renumberedFileName = checkForExistingFile(dropNodeDocument.Directory, page.FileExt,
                                string.Format("{0:000}", index));
                        RenameFile(tempName, renumberedFileName);
                        page.ID = index;
                        page.Name = node.Name;
                        page.FilePath = renumberedFileName;
                        page.FileName = Path.GetFileName(renumberedFileName);
                        dropNodeDocument.Children.Add(page);
                        dropNodeDocument.Thumbnails.Images.Add(page.FileName, page.Thumbnail);
                    }
                }

                LoadImageToThumbnailList(dropNodeDocument);
                TreeViewLayoutRefresh(Batch);
                return true;
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.treeViewLayout_OrderNodes_AfterDragDrop");
            }
            return false;
        }

        /// <summary>
        /// Returns the first path in the folder that does not exist yet, appending "_1" on each
        /// clash. Example: with "002" as the name, an existing 002.jpg leads to "002_1", and if
        /// that exists too, "002_1_1".
        /// </summary>
        private string checkForExistingFile(string filePath, string fileExt, string fileName)
        {
            string candidatePath = Path.Combine(filePath, string.Format("{0}{1}", fileName, fileExt));
            if (!File.Exists(candidatePath))
            {
                return candidatePath;
            }
            else
            {
                return checkForExistingFile(filePath, fileExt, fileName + "_1");
            }
        }

        /// <summary>
        /// Rebuilds the page nodes of the first document node under the root whose Text equals the
        /// document's Name, from document.Children in order, with page icons and the item Type in
        /// Tag. BeginUpdate and EndUpdate keep the tree from repainting while it is rebuilt, and
        /// errors are both logged and shown.
        /// </summary>
        private void ReloadTreeView_AfterDrapDrop(TDocument document)
        {
            try
            {
                if (Batch.Children.Count > 0)
                {
                    foreach (TreeNode nodeDoc in treeViewLayout.Nodes[0].Nodes)
                    {
                        if (nodeDoc.Text == document.Name)
                        {
                            treeViewLayout.BeginUpdate();
                            treeViewLayout.Nodes[0].Nodes[
                                nodeDoc.Index].Nodes.Clear();
                            for (int childIndex = 0; childIndex < document.Children.Count; childIndex++)
                            {
                                ScanTreeNode node = new ScanTreeNode(document.Children[childIndex], document.Children[childIndex].Name);
                                node.ImageIndex = (int)ScanItemsImageIndex.iPage;
                                node.SelectedImageIndex = (int)ScanItemsImageIndex.iPage;
                                node.Tag = node.ScanItem.GetType();
                                treeViewLayout.Nodes[0].Nodes[
                                    nodeDoc.Index].Nodes.Add(node);
                            }
                            treeViewLayout.EndUpdate();
                            break;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.ReloadTreeView_AfterDrapDrop");
                MessageBox.Show(ex.Message);
            }
        }

        /// <summary>
        /// Renames the folder's files to 001, 002 and so on following the order of
        /// Document.Children. Files are sorted ordinally and paired with pages by position, so the
        /// folder is expected to hold exactly the page files in page order; zero-padded names such
        /// as 009 and 010 sort the same ordinally as numerically.
        /// </summary>
        private void IndexingPage(TDocument Document)
        {
            try
            {
                string[] fileNames = Directory.GetFiles(Document.Directory);
                Array.Sort(fileNames, StringComparer.Ordinal);
                for (int i = 0; i < Document.Children.Count; i++)
                {
                    int index = i + 1;
                    TPage page = (TPage)Document.Children[i];
                    string newFileName = Path.Combine(Document.Directory, string.Format("{0:000}{1}", index, page.FileExt));

                    if (fileNames[i] != newFileName)
                    {
                        newFileName = checkForExistingFile(Document.Directory, page.FileExt, string.Format("{0:000}", index));
                        // RenameFile is called before the c < 3 test, so a file that stays locked
                        // gets four attempts, with WaitForFile and Collect run after each of the
                        // first three failures.
                        for (int c = 0; !RenameFile(fileNames[i], newFileName) && c < 3; c++)
                        {
                            WaitForFile(fileNames[i]);
                            Collect();
                        }

                        page.FilePath = newFileName;
                        page.FileName = Path.GetFileName(newFileName);
                        page.Name = string.Format("Stránka {0}", index);
                        page.ID = index;

                        // The thumbnail key at the same position is renamed so that it still
                        // matches the page's new FileName.
                        Document.Thumbnails.Images.SetKeyName(i, Path.GetFileName(newFileName));
                    }
                }

            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.IndexingPage");
            }
        }

        /// <summary>
        /// Walks up the parent chain of node2 and returns true if node1 appears on it. A root node2
        /// gives false, and a node is not counted as its own ancestor.
        /// </summary>
        private bool isAncestor(TreeNode node1, TreeNode node2)
        {
            if (node2.Parent == null)
            {
                return false;
            }
            return node1 == node2.Parent ? true : this.isAncestor(node1, node2.Parent);
        }

        /// <summary>
        /// Starts a label edit on the selected node, first re-enabling LabelEdit, which mouse down
        /// turns off. The context menu attached by the Apps key is removed, and the edit ends in
        /// AfterLabelEdit.
        /// </summary>
        private void akce_RenameItem_Click(object sender, EventArgs e)
        {
            try
            {
                selectNode = treeViewLayout.SelectedNode;
                treeViewLayout.LabelEdit = true;
                selectNode.BeginEdit();
                selectNode.ContextMenu = null;
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.akce_RenameItem_Click");
            }
        }

        /// <summary>
        /// Marks the selected document as active and Corrected and sets it as ActiveDocument, while
        /// every other document in the batch is marked inactive. The icons of all document nodes
        /// are then refreshed to show the new state.
        /// </summary>
        private void akce_RescanDocument_Click(object sender, EventArgs e)
        {
            try
            {
                ScanTreeNode selectedScanNode = selectNode is ScanTreeNode ? (ScanTreeNode)selectNode : null;
                if (selectedScanNode.ScanItem is TDocument)
                {
                        foreach (TDocument document in Batch.Children)
                        {
                            if (document == (TDocument)selectedScanNode.ScanItem)
                            {
                                document.IsActive = true;
                                document.Status = TDocument.DocumentStatus.Corrected;
                                Utils.LogWrite("Je nastavěn výchozí dokument: " + document.Name,
                                    "CtlSkenovna2.akce_RescanDocument_Click", Logging.LogSeverity.Info);
                                ActiveDocument = document;
                            }
                            else
                            {
                                document.IsActive = false;
                            }
                        }

                        // Every child of the first root node is treated as a ScanTreeNode holding
                        // a TDocument.
                        foreach (ScanTreeNode node in treeViewLayout.Nodes[0].Nodes)
                        {
                            SetTreeViewNodeIcon(node, (TDocument)node.ScanItem);
                        }
                }
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.akce_RescanDocument_Click");
            }
        }


    }
}
