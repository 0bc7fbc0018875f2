/*
 * Handles the image viewer toolbar, the profile buttons, the dock panel layout and the tree of
 * batch, documents and pages for the CtlSkenovna2 control, including sending a document for
 * conversion and optionally deleting its local scan. The viewer handlers change the image in
 * ieViewer1 in memory and keep the scale combo in step through SetScaleCombo.
 * buttonSaveImageChanges_Click writes edits back to the page file and sets the document to
 * Corrected, the only status for which SaveDocumentWithReport opens the conversion dialog. The
 * batch node is added to the tree only when the tree is empty and is then addressed as Nodes[0],
 * with document nodes under it and page nodes under each document. Selecting or expanding a node
 * switches CurrentDocument, its thumbnails and the viewer image. Most handlers catch exceptions
 * and log them with Utils.LogWrite, and longer operations are bracketed by Utils.StartWork and
 * Utils.EndWork.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Windows.Forms;
using System.Drawing;
using System.IO;
using Bytescout.BarCodeReader;
using HiComponents.IEvolution;
using System.Reflection;
using SyraLia.Skenovna2.SOAP;
using DevExpress.XtraBars.Docking;
using System.Drawing.Imaging;

namespace SyraLia.Skenovna2
{
    #region UserControl
    public partial class CtlSkenovna2 : System.Windows.Forms.UserControl
    {
        #region EventHandlering
        /// <summary>
        /// Sends one document for conversion to electronic form and, if the release says so,
        /// deletes its local scan afterwards. Returns null when already busy or on any exception, a
        /// refusal message for an anonymous user on the interactive SOAP release, the dialog's
        /// Result when it was not confirmed, and an empty string otherwise, including for a
        /// document with no pages.
        /// </summary>
        private string SaveDocumentWithReport(TDocument Dokument)
        {
            // This early return happens before the try block, so the finally below does not run:
            // Processing stays true, and neither the status text nor Utils.EndWork is touched by
            // the call that was turned away.
            if (Processing)                                                             //ukončení funkce pokud je aplikace ve fázi spracovávání
                return null;

            try
            {
                // The type test uses the release held before this call; the release is only
                // reloaded from the active profile further down, so a profile switch takes effect
                // for this check on the next call.
                if (release.GetType() == typeof(TReleaseInteractiveApplicationSOAP))
                {
                    // A missing AppInfo counts the same as a user whose display name is "Anonym".
                    // The same message is shown in a box and returned to the caller, and because
                    // the return is inside the try, the finally still runs.
                    if (AppInfo == null || AppInfo.DisplayName_User.Equals("Anonym"))
                    {
                        MessageBox.Show(String.Format("Nemate právo převést {0} z analogové do elektronické formy. Přihlašte se prosím!", Utils.Lokalizace("Dokument", "Dokument").ToLower()), "Chyba při převodu z analogové do elektronické formy", MessageBoxButtons.OK, MessageBoxIcon.Error);
                        return String.Format("Nemate právo převést {0} z analogové do elektronické formy. Přihlašte se prosím!", Utils.Lokalizace("Dokument", "Dokument").ToLower());
                    }
                }

                // Processing is set before any later return, so the finally that resets it covers
                // every path from here on, including the empty document below.
                Processing = true;

                // A document with no pages is neither converted nor deleted; the caller gets an
                // empty string, the same value as a successful run.
                if (Dokument.Children.Count == 0)                                       //Ošetření ukládání dokumentu s nulovým počtem obrázků
                    return String.Empty;

                release = xmlConfig.Releases.GetReleaseByKey(xmlConfig.Profiles.ActiveProfile.ReleaseKey);  //načtení a urční releasu, o kterou se jedná
                // Only documents not yet saved (state Corrected) are offered for conversion; any other
                // status skips both the dialog and the deletion and returns an empty string.
                if (Dokument.Status == TDocument.DocumentStatus.Corrected)                //Ukládat se může pouze nově vytvořený dokument, kterému nebyl nastaven stav "Ulozit"
                {
                    // The form's Result is checked straight after construction: a non-empty Result
                    // means the form could not be prepared, and the thrown exception goes to the
                    // catch, which logs it and makes the method return null.
                    frmConvertToDigitalForm frm = new frmConvertToDigitalForm(xmlConfig, Dokument);           //Vytvoření formuláře - s frm se též předá config soubor....
                    if (!frm.Result.Equals(String.Empty))
                        throw new Exception(frm.Result);

                    // The release setting SetPisemnostEC equal to "1" selects the EvCislo (evidence number)
                    // sending mode; any other value selects BarCode.
                    frm.SendConvertToDigitalFormMode((release.SetPisemnostEC == "1") ? SendToAthena.EvCislo : SendToAthena.BarCode);

                    // After OK, a non-empty Result is again turned into an exception and ends in
                    // null. Any other dialog result returns Result as it stands, so the deletion
                    // below runs only after OK with an empty Result.
                    if (frm.ShowDialog() == DialogResult.OK)
                    {
                        if (!frm.Result.Equals(String.Empty))
                            throw new Exception(frm.Result);
                    }
                    else return frm.Result;

                    // Local deletion runs when the release has DeleteAfterSave set to "1" and the
                    // document was saved.
                    if (release.DeleteAfterSave == "1" && Dokument.Status == TDocument.DocumentStatus.Saved)
                    {
                        // From here the local copy is removed in this order: thumbnails and viewer
                        // image, page files, the document in the batch, its folder, then its tree
                        // node. The viewer is cleared before the files are deleted, so the image
                        // shown is no longer the one loaded from them.
                        Utils.LogWrite("Automatické smazání skenu po uložení...", "CtlSkenovna2.SaveDocumentWithReport", Logging.LogSeverity.Info);

                        ClearThumbnails();

                        ieViewer1.Image.Clear();

                        // The pages are copied into a separate list first because
                        // Dokument.Children is changed inside the loop, and changing a collection
                        // while a foreach walks it ends that loop with an exception.
                        List<TPage> ListToRemove = new List<TPage>();

                        foreach (TPage item in Dokument.Children)
                            ListToRemove.Add(item);

                        foreach (TPage item in ListToRemove)
                        {
                            Dokument.Children.Remove(item);

                            if (File.Exists(item.FilePath))
                            {
                                // Delete is retried up to three times, waiting on the file and
                                // collecting between attempts; a file that stays locked is left,
                                // and the folder delete below then fails.
                                for (int c = 0; !Delete(item.FilePath) && c < 3; c++)
                                {
                                    WaitForFile(item.FilePath);
                                    Collect();
                                }
                            }
                        }

                        // The document leaves the batch before IndexingDocumnet runs, so the
                        // indexing covers only the documents that remain.
                        Batch.Children.Remove(Dokument);

                        // Directory.Delete without the recursive flag throws when the folder still
                        // holds files. Such an exception goes to the catch, so the method returns
                        // null although the document has already been taken out of the batch.
                        if (Directory.Exists(Dokument.Directory))
                            Directory.Delete(Dokument.Directory);

                        Utils.LogWrite("Je odstraněn dokument: " + Dokument.Directory, "CtlSkenovna2.SaveDocumentWithReport", Logging.LogSeverity.Info);
                        Batch.IndexingDocumnet();
                        Utils.LogWrite("Indexování dokumentu v dávce", "CtlSkenovna2.SaveDocumentWithReport", Logging.LogSeverity.Info);

                        // The document's node is looked up by Dokument.ID among the children of
                        // the batch root and removed, so the tree matches the batch again.
                        treeViewLayout.Nodes[0].Nodes[Dokument.ID].Remove();

                        // An empty batch resets the whole control. Otherwise, only if the removed
                        // document was the active one does the last document left in the batch
                        // become active, e.g. with three documents left, the one at index 2.
                        if (Batch.Children.Count == 0)
                            ClearAll();

                        else if (Dokument.IsActive)
                            SetActiveDocument((TDocument)Batch.Children[Batch.Children.Count - 1]);
                    }
                }

                return String.Empty;
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.SaveDocumentWithReport");
            }
            finally
            {
                // Runs on every path after the guard at the top, including the early returns
                // inside the try, so the control always goes back to the ready state with
                // Processing cleared.
                StavApplikace = "Připraveno";
                Processing = false;
                Utils.EndWork();
            }

            return null;
        }

        private void buttonAddProfile_Click(object sender, EventArgs e)
        {
            try
            {
                // StartWork and the status text mark the control as busy while the settings form
                // is built.
                Utils.StartWork();
                StavApplikace = "Založení nového profilu...";

                Utils.LogWrite("Nový profil", "CtlSkenovna2.buttonAddProfile_Click", Logging.LogSeverity.Info);
                if (xmlConfig == null)
                {
                    xmlConfig.ReloadConfig();
                }
                // The form is opened in New mode with the current configuration. Changes are read
                // back only when the dialog ends with OK.
                frmSettings frm = new frmSettings(xmlConfig, ProfileAkce.New);

                frm.Text = "Nový profil";
                // The busy state ends before the modal dialog opens, so it is not shown while the
                // user works in the form. The finally calls EndWork once more.
                Utils.EndWork();
                if (frm.ShowDialog(this) == DialogResult.OK)
                {
                    // After OK the configuration is read again from its source, and the profile
                    // combo is rebuilt, so it lists the new profile.
                    xmlConfig.ReloadConfig();
                    UpdateProfileCombo();
                }
                // Restarted here, once the dialog's own loop has ended: under Mono, a restart from
                // inside that loop leaves the program's main loop running.
                if (frm.fRestartAfterClose)
                    Application.Restart();
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.buttonAddProfile_Click");
            }
            finally
            {
                Utils.EndWork();
                StavApplikace = "Připraveno";
            }
        }

        private void buttonEditProfile_Click(object sender, EventArgs e)
        {
            try
            {
                // Same flow as adding a profile, but the form opens in Edit mode. Profile
                // selection is left to the form and the reload that follows.
                Utils.StartWork();
                StavApplikace = "Úprava profilu...";

                Utils.LogWrite("Upravit profil", "CtlSkenovna2.buttonEditProfile_Click", Logging.LogSeverity.Info);
                frmSettings frm = new frmSettings(xmlConfig, ProfileAkce.Edit);

                frm.Text = "Upravit profil";
                // The busy state ends before the modal dialog, as in buttonAddProfile_Click; the
                // finally ends it again.
                Utils.EndWork();
                if (frm.ShowDialog(this) == DialogResult.OK)
                {
                    // After OK the configuration is reloaded and the combo rebuilt, so edited
                    // names and settings appear.
                    xmlConfig.ReloadConfig();
                    UpdateProfileCombo();
                }
                // Restarted here, once the dialog's own loop has ended: under Mono, a restart from
                // inside that loop leaves the program's main loop running.
                if (frm.fRestartAfterClose)
                    Application.Restart();
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.buttonEditProfile_Click");
            }
            finally
            {
                Utils.EndWork();
                StavApplikace = "Připraveno";
            }
        }

        private void buttonRemoveProfile_Click(object sender, EventArgs e)
        {
            // Delegates to RemoveProfile, which does its own checks and error handling.
            RemoveProfile();
        }

        private void RemoveProfile()
        {
            try
            {
                // The last profile is never removed: with one profile the user only sees an
                // information box.
                if (xmlConfig.Profiles.Count > 1)
                {
                    // Answering No returns before StartWork, so no EndWork is needed on that path.
                    if (MessageBox.Show("Opravdu si přejete smazat profil?", "Informace", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.No)
                        return;

                    Utils.StartWork();
                    Utils.LogWrite("Odstranit profil", "CtlSkenovna2.RemoveProfil", Logging.LogSeverity.Info);
                    if (xmlConfig == null)
                    {
                        xmlConfig.ReloadConfig();
                    }
                    // The active profile is deleted, the configuration is reloaded, and then
                    // ProfilesDictionary.activeProfile is applied and the combo rebuilt, in that
                    // order, so the combo shows the profile chosen after the reload.
                    xmlConfig.DeleteProfileFromConfig(xmlConfig.Profiles.ActiveProfile);
                    xmlConfig.ReloadConfig();
                    setActiveProfile(ProfilesDictionary.activeProfile);
                    UpdateProfileCombo();
                    Utils.EndWork();
                }
                else
                {
                    MessageBox.Show("Aplikace musí mít alespoň jeden profil!", "Informace", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.RemoveProfil");
            }
        }

        private void buttonTranspose_Click(object sender, EventArgs e)
        {
            try
            {
                // Flips the image in the viewer in place. Nothing is written to disk until
                // buttonSaveImageChanges_Click saves it.
                ieViewer1.Image.Flip(IEImage.FlipDir.IE_FLIP_VERTICAL);
                Utils.LogWrite("Zrcadlit obraz svisle", "CtlSkenovna2.buttonTranspose_Click", Logging.LogSeverity.Info);
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.buttonTranspose_Click");
            }
        }

        private void buttonTurn_Click(object sender, EventArgs e)
        {
            try
            {
                // The horizontal counterpart of buttonTranspose_Click; also only changes the image
                // in memory.
                ieViewer1.Image.Flip(IEImage.FlipDir.IE_FLIP_HORIZONTAL);
                Utils.LogWrite("Zrcadlit obraz vodorovně", "CtlSkenovna2.buttonTurn_Click", Logging.LogSeverity.Info);
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.buttonTurn_Click");
            }
        }

        private void buttonRotateLeft_Click(object sender, EventArgs e)
        {
            try
            {
                // Rotates the viewer image by 90 with the second argument false, in memory only.
                ieViewer1.Image.Rotate(90, false);
                Utils.LogWrite("Otočit obraz doleva", "CtlSkenovna2.buttonRotateLeft_Click", Logging.LogSeverity.Info);
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.buttonRotateLeft_Click");
            }
        }

        private void buttonRotateRight_Click(object sender, EventArgs e)
        {
            try
            {
                // 270 is the turn opposite to the 90 used by buttonRotateLeft_Click, so one left
                // and one right rotation bring the image back to where it started.
                ieViewer1.Image.Rotate(270, false);
                Utils.LogWrite("Otočit obraz doprava", "CtlSkenovna2.buttonRotateRight_Click", Logging.LogSeverity.Info);
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.buttonRotateRight_Click");
            }
        }

        private void buttonConvertBW_Click(object sender, EventArgs e)
        {
            try
            {
                // Converts the viewer image to two colours with ordered dithering and the value
                // 250 as given; like the other edits it changes only the image in memory.
                ieViewer1.Image.ConvertToBlackWhite(IEImage.DitherType.IE_DITHER_ORDERED, 250);
                Utils.LogWrite("Převod obrazu na černobílý", "CtlSkenovna2.buttonConvertBW_Click", Logging.LogSeverity.Info);
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.buttonConvertBW_Click");
            }
        }

        private void buttonConvertGrey_Click(object sender, EventArgs e)
        {
            try
            {
                // Replaces the viewer image with a grey version in memory; saving is a separate
                // step.
                ieViewer1.Image.ConvertToGray();
                Utils.LogWrite("Převod obrazu na šedé barvy", "CtlSkenovna2.buttonConvertGrey_Click", Logging.LogSeverity.Info);
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.buttonConvertGrey_Click");
            }
        }

        private void buttonSaveImageChanges_Click(object sender, EventArgs e)
        {
            try
            {
                Utils.StartWork();
                // The file the viewer image was loaded from is also where the edits are written.
                // If that file does not exist, nothing is saved, the thumbnail is not touched, and
                // only EndWork runs.
                String path = ieViewer1.Image.IOParams.FileName;

                if (File.Exists(path))
                {
                    Utils.LogWrite("Ukládání změn obrazu...", "CtlSkenovna2.buttonSaveImageChanges_Click", Logging.LogSeverity.Info);
                    //Uložení změn
                    CurrentDocument.Status = TDocument.DocumentStatus.Corrected;

                    //Uložení miniatury po změnách
                    MiniImage = ieViewer1.Image.CreateBitmap().GetThumbnailImage(125, 125, null, IntPtr.Zero);
                    // A thin black frame is drawn on the 125 by 125 thumbnail. Width - 2 and
                    // Height - 2 keep the one-pixel pen inside the bitmap, e.g. 0..123 on a
                    // 125-pixel side.
                    using (Graphics g = Graphics.FromImage(MiniImage))
                    {
                        g.DrawRectangle(Pens.Black, 0, 0, MiniImage.Width - 2, MiniImage.Height - 2);
                    }
                    // The edited image overwrites the page file, and the thumbnail entry is then
                    // found by the file name without its folder, the key used in the document's
                    // image list.
                    ieViewer1.Image.SaveImage(path);
                    // If no thumbnail has that key, IndexOfKey gives -1 and the assignment below
                    // throws, which the catch logs. The page file has already been saved at that
                    // point.
                    int index = CurrentDocument.Thumbnails.Images.IndexOfKey(Path.GetFileName(path));
                    CurrentDocument.Thumbnails.Images[index] = MiniImage;

                    // Refreshing the list view repaints it with the new thumbnail, and the
                    // properties panel is updated for the current page.
                    lsvThumbs.Refresh();
                    ShowScanItemProperties(CurrentPage);

                    Utils.LogWrite("Změny obrazu úspěšné uloženy!", "CtlSkenovna2.buttonSaveImageChanges_Click", Logging.LogSeverity.Info);
                }
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.buttonSaveImageChanges_Click");
            }
            // EndWork comes after the try/catch rather than in a finally; it runs after both
            // success and a logged exception.
            Utils.EndWork();
        }

        /// <summary>
        /// Builds the zoom percentages for the scale combo: 10, 25, 50 and 75, then 100 to 500 in
        /// steps of 25, which gives 17 values, 21 items in all.
        /// </summary>
        private List<String> ScaleItems()
        {
            List<String> items = new List<string>();
            // The four smaller values carry a leading space. ScaleComboBox_SelectedValueChanged
            // trims it before parsing, so " 10" becomes a zoom of 10.
            items.Add(" 10");
            items.Add(" 25");
            items.Add(" 50");
            items.Add(" 75");
            for (int i = 100; i <= 500; i += 25)
            {
                items.Add(Convert.ToString(i));
            }
            return items;
        }

        private void ScaleComboBox_SelectedValueChanged(object sender, EventArgs e)
        {
            try
            {
                // The sender is the selected combo item; its DisplayName is trimmed and parsed as
                // the new zoom. Text that does not parse as a number throws and is only logged,
                // and the zoom stays as it was.
                ieViewer1.Zoom = Convert.ToDouble(((AACComboItem)sender).DisplayName.Trim());
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.ScaleComboBox_SelectedValueChanged");
            }
        }

        private void buttonZoomIn_Click(object sender, EventArgs e)
        {
            try
            {
                // Steps the zoom up by 1. The combo is then set to the zoom converted to an
                // integer, and Convert.ToInt32 rounds to the nearest whole number, e.g. 150.6
                // shows as 151.
                ieViewer1.Zoom = ieViewer1.Zoom + 1;
                SetScaleCombo(Convert.ToString(Convert.ToInt32(ieViewer1.Zoom)));
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.buttonZoomIn_Click");
            }
        }

        private void buttonZoomOut_Click(object sender, EventArgs e)
        {
            try
            {
                // Steps the zoom down by 1 and syncs the combo the same way as buttonZoomIn_Click.
                ieViewer1.Zoom = ieViewer1.Zoom - 1;
                SetScaleCombo(Convert.ToString(Convert.ToInt32(ieViewer1.Zoom)));
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.buttonZoomOut_Click");
            }
        }

        private void buttonFitHeight_Click(object sender, EventArgs e)
        {
            try
            {
                // The viewer computes the zoom that fits the image height. Reading Zoom afterwards
                // gives that value, which is rounded and shown in the combo.
                ieViewer1.FitToHeight();
                SetScaleCombo(Convert.ToString(Convert.ToInt32(ieViewer1.Zoom)));
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.buttonFitHeigth_Click");
            }
        }

        private void buttonFitWidth_Click(object sender, EventArgs e)
        {
            try
            {
                // Fits the width and then syncs the combo in the same way as
                // buttonFitHeight_Click.
                ieViewer1.FitToWidth();
                SetScaleCombo(Convert.ToString(Convert.ToInt32(ieViewer1.Zoom)));
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.buttonFitHeigth_Click");
            }
        }

        private void CtlSkenovna2_Paint(object sender, PaintEventArgs e)
        {
            try
            {
                //nastavení defaultní velikosti zoomu
                if (ieViewer1 != null)
                {
                    // This runs on every paint of the control, so the combo is reset to the
                    // viewer's current zoom each time. 100 is used only when no viewer exists.
                    SetScaleCombo(Convert.ToString(Convert.ToInt32(ieViewer1.Zoom)));
                }
                else
                {
                    SetScaleCombo("100");
                }

                // The position combo is re-selected from the admin settings on each paint.
                SelectRibbonComboItem(cmb_Pozice, adminsettings.UserPoziceID);

                if (!isButtonSelected)
                {
                    // While isButtonSelected is false, every paint calls buttonSelectChange_Click
                    // with this control as sender.
                    buttonSelectChange_Click(this, new EventArgs());
                }

            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.CtlSkenovna2_Paint");
            }
        }

        private void ieViewer1_MouseWheel(object sender, MouseEventArgs e)
        {
            // A zoom above 1000 is capped at 1000, e.g. 1200 becomes 1000. After that the combo
            // shows the rounded zoom the wheel left behind.
            if ((int)ieViewer1.Zoom > 1000)
            {
                ieViewer1.Zoom = 1000;
            }
            SetScaleCombo(Convert.ToString(Convert.ToInt32(ieViewer1.Zoom)));
        }

        private void buttonHelp_Click(object sender, EventArgs e)
        {
            try
            {
                // The help file is expected next to the running assembly and is opened through the
                // system's file association. A missing file or missing viewer is logged and also
                // shown to the user.
                ProcessStartInfo helpStartInfo = new ProcessStartInfo(Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), "SyraLiaSkenovna.chm"));
                Process helpProcess = new Process();
                helpProcess.StartInfo = helpStartInfo;
                helpProcess.Start();
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.buttonHelp_Click");
                MessageBox.Show(ex.Message, "Chyba", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private void SetDockingDefaultStyle()
        {
            try
            {
                // The saved default layout is loaded from FormDefaultStyle.xml next to the
                // assembly, between BeginUpdate and EndUpdate, so the panels are arranged as one
                // change.
                dockPanelManager.BeginUpdate();
                dockPanelManager.RestoreLayoutFromXml(Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), "FormDefaultStyle.xml"));
                dockPanelManager.EndUpdate();

                // After the layout is restored, the properties panel is sized to a third of the
                // control's height and the preview panel to its full height. The widths are kept.
                dockProperties.ClientSize = new Size(dockProperties.Width, this.Height / 3);
                dockPreview.ClientSize = new Size(dockPreview.Width, this.Height);

                // The thumbnails panel caption shows the current document's name in brackets, or
                // the plain caption when no document is current.
                dockThumbnails.Text = CurrentDocument != null ? string.Format("Miniatury [ {0} ]", CurrentDocument.Name) : "Miniatury";
            }
            catch (Exception e)
            {
                Utils.LogWrite(e.Message, "CtlSkenovna2.SetDockingDefaultStyle");
            }
        }

        private void SetDockingStyle(DevExpress.XtraBars.Docking.DockingStyle DockingStyle)
        {
            try
            {
                // Each panel is first set to floating and Application.DoEvents lets that take
                // effect before the next one. The loop also counts the visible panels, which gives
                // the share each docked panel gets below.
                dockPanelManager.BeginUpdate();
                int VisiblePanelsCount = 0;
                for (int i = 0; i < dockPanelManager.Panels.Count; i++)
                {
                    DevExpress.XtraBars.Docking.DockPanel panel = dockPanelManager.Panels[i];
                    panel.Dock = DevExpress.XtraBars.Docking.DockingStyle.Float;
                    Application.DoEvents();

                    if (panel.Visibility == DevExpress.XtraBars.Docking.DockVisibility.Visible)
                        ++VisiblePanelsCount;
                }

                // Each of the four named panels is handled only when visible. With Left, each gets
                // Width / count, e.g. 1200 / 4 = 300 pixels wide. With Top, each gets Height /
                // count. Other styles keep the size. When no panel is visible none of these blocks
                // runs, so the count is never zero where it divides.
                if (dockPanelManager.Panels["dockStructure"].Visibility == DevExpress.XtraBars.Docking.DockVisibility.Visible)
                {
                    if (DockingStyle == DevExpress.XtraBars.Docking.DockingStyle.Left)
                        dockPanelManager.Panels["dockStructure"].ClientSize = new Size(this.Width / VisiblePanelsCount, this.Height);
                    else if (DockingStyle == DevExpress.XtraBars.Docking.DockingStyle.Top)
                        dockPanelManager.Panels["dockStructure"].ClientSize = new Size(this.Width, this.Height / VisiblePanelsCount);

                    // The indexes give the docking order structure, properties, preview,
                    // thumbnails, lowered when fewer panels are visible. For example, with three
                    // visible panels the preview gets index 2.
                    dockPanelManager.Panels["dockStructure"].Index = 0;
                    dockPanelManager.Panels["dockStructure"].Dock = DockingStyle;
                }

                if (dockPanelManager.Panels["dockProperties"].Visibility == DevExpress.XtraBars.Docking.DockVisibility.Visible)
                {
                    if (DockingStyle == DevExpress.XtraBars.Docking.DockingStyle.Left)
                        dockPanelManager.Panels["dockProperties"].ClientSize = new Size(this.Width / VisiblePanelsCount, this.Height);
                    else if (DockingStyle == DevExpress.XtraBars.Docking.DockingStyle.Top)
                        dockPanelManager.Panels["dockProperties"].ClientSize = new Size(this.Width, this.Height / VisiblePanelsCount);

                    dockPanelManager.Panels["dockProperties"].Index = VisiblePanelsCount > 1 ? 1 : 0;
                    dockPanelManager.Panels["dockProperties"].Dock = DockingStyle;
                }

                if (dockPanelManager.Panels["dockPreview"].Visibility == DevExpress.XtraBars.Docking.DockVisibility.Visible)
                {
                    if (DockingStyle == DevExpress.XtraBars.Docking.DockingStyle.Left)
                        dockPanelManager.Panels["dockPreview"].ClientSize = new Size(this.Width / VisiblePanelsCount, this.Height);
                    else if (DockingStyle == DevExpress.XtraBars.Docking.DockingStyle.Top)
                        dockPanelManager.Panels["dockPreview"].ClientSize = new Size(this.Width, this.Height / VisiblePanelsCount);

                    dockPanelManager.Panels["dockPreview"].Index = VisiblePanelsCount > 2 ? 2 : VisiblePanelsCount > 1 ? 1 : 0;
                    dockPanelManager.Panels["dockPreview"].Dock = DockingStyle;
                }

                if (dockPanelManager.Panels["dockThumbnails"].Visibility == DevExpress.XtraBars.Docking.DockVisibility.Visible)
                {
                    if (DockingStyle == DevExpress.XtraBars.Docking.DockingStyle.Left)
                        dockPanelManager.Panels["dockThumbnails"].ClientSize = new Size(this.Width / VisiblePanelsCount, this.Height);
                    else if (DockingStyle == DevExpress.XtraBars.Docking.DockingStyle.Top)
                        dockPanelManager.Panels["dockThumbnails"].ClientSize = new Size(this.Width, this.Height / VisiblePanelsCount);

                    // For thumbnails the lowest index chosen is 1, not 0, when at most two panels
                    // are visible.
                    dockPanelManager.Panels["dockThumbnails"].Index = VisiblePanelsCount > 3 ? 3 : VisiblePanelsCount > 2 ? 2 : 1;
                    dockPanelManager.Panels["dockThumbnails"].Dock = DockingStyle;
                }
            }
            finally
            {
                // The finally makes sure EndUpdate pairs with BeginUpdate even when a step above
                // throws; that exception then goes to the caller, because this method has no
                // catch.
                dockPanelManager.EndUpdate();
            }
        }

        private void ieViewer1_Click(object sender, EventArgs e)
        {
            // A click on the image makes the preview panel the active dock panel.
            dockPanelManager.ActivePanel = dockPreview;
        }

        private void dockPanel_ClosedPanel(object sender, DevExpress.XtraBars.Docking.DockPanelEventArgs e)
        {
            try
            {
                // The Windows menu holds one checkbox item per panel, found by matching the item
                // ID with the panel name. Clearing the check and raising StateChanged keeps the
                // menu in step with a panel the user closed. Any exception is ignored.
                foreach (AACMenuItem item in ddb_Windows.Items)
                {
                    if (item.GetType() == typeof(AACMenuItemCheckBox) && item.ID == e.Panel.Name)
                    {
                        ((AACMenuItemCheckBox)item).IsChecked = false;
                        item.RaiseStateChanged();
                    }
                }
            }
            catch
            {
            }
        }
        #endregion

        private void AddBatchToTreeView()
        {
            try
            {
                // The batch root is created only when the tree is empty. Later code relies on it
                // being Nodes[0].
                if (treeViewLayout.Nodes.Count == 0)
                {
                    treeViewLayout.BeginUpdate();
                    ScanTreeNode node = new ScanTreeNode(Batch, Batch.Name);
                    node.ImageIndex = (int)ScanItemsImageIndex.iBatch;
                    node.SelectedImageIndex = (int)ScanItemsImageIndex.iBatch;
                    // Batch and page nodes keep their item's runtime type in Tag, while document
                    // nodes keep their tooltip there.
                    node.Tag = node.ScanItem.GetType();

                    treeViewLayout.Nodes.Add(node);
                    treeViewLayout.EndUpdate();
                }
            }
            catch (Exception e)
            {
                Utils.LogWrite(e.Message, "CtlSkenovna2.AddBatchToTreeView");
            }
        }

        private void AddDocumentToTreeView(TDocument Document)
        {
            try
            {
                treeViewLayout.BeginUpdate();
                ScanTreeNode node = new ScanTreeNode(Document, Document.Name);
                // The node is named after the document, the key LoadTreeView checks with
                // ContainsKey. A new document always starts with the working-document icon until
                // SetTreeViewNodeIcon changes it.
                node.Name = Document.Name;
                node.Tag = Document.ToolTip;

                node.ImageIndex = (int)ScanItemsImageIndex.iDocumentWorking;
                node.SelectedImageIndex = (int)ScanItemsImageIndex.iDocumentWorking;

                // The document is placed under the batch root, so AddBatchToTreeView must have run
                // first, otherwise Nodes[0] throws and the error is only logged.
                treeViewLayout.Nodes[0].Nodes.Add(node);
                treeViewLayout.EndUpdate();
            }
            catch (Exception e)
            {
                Utils.LogWrite(e.Message, "CtlSkenovna2.AddDocumentToTreeView");
                Utils.LogWrite(e.StackTrace, "CtlSkenovna2.AddDocumentToTreeView");
            }
        }

        private void AddPageToTreeView(TDocument Document, TPage Page)
        {
            try
            {
                treeViewLayout.BeginUpdate();
                ScanTreeNode node = new ScanTreeNode(Page, Page.Name);
                node.Name = Page.Name;
                node.ImageIndex = (int)ScanItemsImageIndex.iPage;
                node.SelectedImageIndex = (int)ScanItemsImageIndex.iPage;
                node.Tag = node.ScanItem.GetType();

                // The page node goes under the document node found by Document.ID among the root's
                // children. EndUpdate is in the finally, so it runs even when that lookup fails.
                treeViewLayout.Nodes[0].Nodes[Document.ID].Nodes.Add(node);
            }
            catch (Exception e)
            {
                Utils.LogWrite(e.Message, "CtlSkenovna2.AddPageToTreeView");
            }
            finally
            {
                treeViewLayout.EndUpdate();
            }
        }

        private void LoadTreeView(TBatch Batch)
        {
            try
            {
                // The Batch parameter, not the control's Batch member, is what gets loaded here. A
                // null batch only sets the status text.
                StavApplikace = "Stavění konstrukce obrazů...";

                if (Batch != null)
                {
                    treeViewLayout.BeginUpdate();
                    ScanTreeNode childNodeBatch;

                    if (treeViewLayout.Nodes.Count == 0)
                    {
                        childNodeBatch = new ScanTreeNode(Batch, Batch.Name);
                        childNodeBatch.ImageIndex = (int)ScanItemsImageIndex.iBatch;
                        childNodeBatch.SelectedImageIndex = (int)ScanItemsImageIndex.iBatch;
                        childNodeBatch.Tag = childNodeBatch.ScanItem.GetType();

                        treeViewLayout.Nodes.Add(childNodeBatch);
                    }

                    if (Batch.Children.Count > 0)
                    {
                        for (int i = 0; i < Batch.Children.Count; i++)
                        {
                            TDocument Document = (TDocument)Batch.Children[i];
                            childNodeBatch = new ScanTreeNode(Document, Document.Name);
                            childNodeBatch.Name = Document.Name;

                            if (Document.ToolTip != null)
                            {
                                childNodeBatch.Tag = Document.ToolTip;
                            }

                            // The icon is set on the new node. If a node with this name already
                            // exists, the new node is dropped and the existing node keeps its
                            // icon; TreeViewLayoutRefresh updates icons on existing nodes.
                            SetTreeViewNodeIcon(childNodeBatch, Document);

                            if (!treeViewLayout.Nodes[0].Nodes.ContainsKey(childNodeBatch.Name))
                            {
                                treeViewLayout.Nodes[0].Nodes.Add(childNodeBatch);
                            }

                            // The page nodes are rebuilt under the document node at position i, so
                            // the document nodes must stay in the same order as Batch.Children.
                            // Clearing first means the pages always match the document's current
                            // list.
                            treeViewLayout.Nodes[0].Nodes[i].Nodes.Clear();

                            for (int j = 0; j < Document.Children.Count; j++)
                            {
                                childNodeBatch = new ScanTreeNode(Document.Children[j], Document.Children[j].Name);
                                childNodeBatch.Name = Document.Children[j].Name;
                                childNodeBatch.ImageIndex = (int)ScanItemsImageIndex.iPage;
                                childNodeBatch.SelectedImageIndex = (int)ScanItemsImageIndex.iPage;
                                childNodeBatch.Tag = childNodeBatch.ScanItem.GetType();

                                // Because the list was just cleared, this check only drops pages
                                // whose names repeat inside the same document, e.g. a second page
                                // with the same name is skipped.
                                if (!treeViewLayout.Nodes[0].Nodes[i].Nodes.ContainsKey(childNodeBatch.Name))
                                {
                                    treeViewLayout.Nodes[0].Nodes[i].Nodes.Add(childNodeBatch);
                                }
                            }
                        }
                    }

                    treeViewLayout.EndUpdate();
                }
            }
            catch (Exception e)
            {
                Utils.LogWrite(e.Message, "CtlSkenovna2.LoadTreeView");
            }
        }

        /// <summary>
        /// Picks the icon from the document type, whether it is active and whether it is still
        /// saved (Corrected). Types other than Document and Attachment keep their current icon.
        /// </summary>
        private void SetTreeViewNodeIcon(ScanTreeNode TreeNoode, TDocument Document)
        {
            // Example: an inactive attachment whose status is not Corrected gets
            // iPostCardNotWorkingSave, and an active document still Corrected gets
            // iDocumentWorking.
            if (Document.Type == TDocument.DocumentType.Document)
            {
                if (Document.IsActive)
                {
                    if (Document.Status == TDocument.DocumentStatus.Corrected)
                    {
                        TreeNoode.ImageIndex = (int)ScanItemsImageIndex.iDocumentWorking;
                        TreeNoode.SelectedImageIndex = (int)ScanItemsImageIndex.iDocumentWorking;
                    }
                    else
                    {
                        TreeNoode.ImageIndex = (int)ScanItemsImageIndex.iDocumentWorkingSave;
                        TreeNoode.SelectedImageIndex = (int)ScanItemsImageIndex.iDocumentWorkingSave;
                    }
                }
                else
                {
                    if (Document.Status == TDocument.DocumentStatus.Corrected)
                    {
                        TreeNoode.ImageIndex = (int)ScanItemsImageIndex.iNoWorkingDocumentNotSave;
                        TreeNoode.SelectedImageIndex = (int)ScanItemsImageIndex.iNoWorkingDocumentNotSave;
                    }
                    else
                    {
                        TreeNoode.ImageIndex = (int)ScanItemsImageIndex.iNoWorkingDocumentSave;
                        TreeNoode.SelectedImageIndex = (int)ScanItemsImageIndex.iNoWorkingDocumentSave;
                    }
                }
            }
            else if (Document.Type == TDocument.DocumentType.Attachment)
            {
                if (Document.IsActive)
                {
                    if (Document.Status == TDocument.DocumentStatus.Corrected)
                    {
                        TreeNoode.ImageIndex = (int)ScanItemsImageIndex.iPostCard;
                        TreeNoode.SelectedImageIndex = (int)ScanItemsImageIndex.iPostCard;
                    }
                    else
                    {
                        TreeNoode.ImageIndex = (int)ScanItemsImageIndex.iPostCardSave;
                        TreeNoode.SelectedImageIndex = (int)ScanItemsImageIndex.iPostCardSave;
                    }
                }
                else
                {
                    if (Document.Status == TDocument.DocumentStatus.Corrected)
                    {
                        TreeNoode.ImageIndex = (int)ScanItemsImageIndex.iPostCardNotWorking;
                        TreeNoode.SelectedImageIndex = (int)ScanItemsImageIndex.iPostCardNotWorking;
                    }
                    else
                    {
                        TreeNoode.ImageIndex = (int)ScanItemsImageIndex.iPostCardNotWorkingSave;
                        TreeNoode.SelectedImageIndex = (int)ScanItemsImageIndex.iPostCardNotWorkingSave;
                    }
                }
            }
        }

        private void AddToTreeView(TBatch Batch)
        {
            try
            {
                // Rebuilds only the page nodes of the batch's active document. The other
                // documents' nodes are left as they are.
                StavApplikace = "Stavění konstrukce obrazů...";

                treeViewLayout.BeginUpdate();
                if (Batch.Children.Count > 0)
                {
                    ScanTreeNode dokNode;
                    TDocument dok = Batch.ActiveDocument();
                    // The active document's node is looked up by its ID under the root, its pages
                    // are cleared and then added again in the document's order. Unlike
                    // LoadTreeView, these page nodes are given no Name.
                    treeViewLayout.Nodes[0].Nodes[dok.ID].Nodes.Clear();
                    for (int i = 0; i < dok.Children.Count; i++)
                    {
                        dokNode = new ScanTreeNode(dok.Children[i], dok.Children[i].Name);
                        dokNode.ImageIndex = (int)ScanItemsImageIndex.iPage;
                        dokNode.SelectedImageIndex = (int)ScanItemsImageIndex.iPage;
                        dokNode.Tag = dokNode.ScanItem.GetType();

                        treeViewLayout.Nodes[0].Nodes[dok.ID].Nodes.Add(dokNode);
                    }
                }
            }
            catch (Exception e)
            {
                Utils.LogWrite(e.Message, "CtlSkenovna2.AddToTreeView");
                // Unlike most handlers here, a failure is also shown to the user in a message box.
                MessageBox.Show(e.Message);
            }
            finally
            {
                // Also with an empty batch or after an exception, BeginUpdate gets its EndUpdate.
                treeViewLayout.EndUpdate();
            }
        }

        private void TreeViewLayoutRefresh(TBatch Batch)
        {
            try
            {
                // Only the icons of existing document nodes are updated. No node is added or
                // removed, and with an empty or null batch nothing is touched.
                if (Batch != null)
                {
                    if (Batch.Children.Count > 0)
                    {
                        foreach (ScanTreeNode documentNode in treeViewLayout.Nodes[0].Nodes)
                        {
                            // Nodes under the root whose item is not a TDocument are skipped.
                            if (documentNode.ScanItem is TDocument)
                            {
                                SetTreeViewNodeIcon(documentNode, (TDocument)documentNode.ScanItem);
                            }
                        }
                    }
                }
            }
            catch (Exception e)
            {
                Utils.LogWrite(e.Message, "CtlSkenovna2.RefreshTreeView");
            }
        }

        private void treeViewLayout_AfterSelect(object sender, TreeViewEventArgs e)
        {
            try
            {
                if (!((TreeView)sender).Focused) //Required for scan automatics
                    return;

                // When cancelAfter is set, the user's new selection is replaced by the last node
                // in selectedNodesList and the flag is cleared. With an empty list the selection
                // is removed and the method returns without loading anything.
                if (cancelAfter)
                {
                    if (selectedNodesList.Count > 0)
                    {
                        treeViewLayout.SelectedNode = selectedNodesList[selectedNodesList.Count - 1];
                        selectNode = selectedNodesList[selectedNodesList.Count - 1];
                        cancelAfter = false;
                    }
                    else
                    {
                        treeViewLayout.SelectedNode = null;
                        selectNode = null;
                        cancelAfter = false;
                        return;
                    }
                }
                else
                {
                    // Normally the node that raised the event becomes the selected node handled
                    // below.
                    selectNode = e.Node;
                }

                // Only ScanTreeNode nodes with an item are handled. A plain TreeNode or one
                // without an item only updates the thumbnails caption at the end.
                ScanTreeNode node = selectNode is ScanTreeNode ? (ScanTreeNode)selectNode : null;
                if (node != null && node.ScanItem != null)
                {
                    //Pokud byla zvolena dávka
                    if (node.ScanItem is TBatch)
                    {
                        // Choosing the batch leaves no current document and clears both the viewer
                        // and the thumbnail list.
                        CurrentDocument = null;
                        ieViewer1.Image.Clear();
                        lsvThumbs.Items.Clear();
                    }

                    //Pokud byl zvolen dokument
                    if (node.ScanItem is TDocument)
                    {
                        // Thumbnails are reloaded only when Document() differs from the current
                        // document, so selecting the same document again keeps the list and only
                        // refreshes its context menu.
                        if (Document() != CurrentDocument)
                        {
                            CurrentDocument = Document();
                            ieViewer1.Image.Clear();
                            LoadImageToThumbnailList(CurrentDocument);
                        }

                        SetDocumentContextMenu();
                        selectNode.ContextMenu = documentContext;
                    }

                    //Pokud byl zvolen obrázek
                    if (node.ScanItem is TPage)
                    {
                        // Page nodes get the page context menu, and the thumbnails switch to the
                        // page's document only if Document() differs from the current one.
                        SetPageContextMenu();
                        selectNode.ContextMenu = pageContext;

                        if (CurrentDocument != Document())
                        {
                            CurrentDocument = Document();
                            LoadImageToThumbnailList(CurrentDocument);
                        }

                        TPage page = (TPage)node.ScanItem;
                        // The page's file is loaded into the viewer. Setting Zoom to its own value
                        // applies the current zoom to the new image before it is redrawn.
                        ieViewer1.Image.LoadImage(page.FilePath);

                        //aktualizuj zoom
                        ieViewer1.Zoom = ieViewer1.Zoom;
                        ieViewer1.Refresh();
                    }

                    // The properties panel is filled for whichever batch, document or page was
                    // chosen.
                    ShowScanItemProperties(node.ScanItem);
                }

                // Runs on every handled selection, so the thumbnails caption always names the
                // current document, or shows the plain caption after the batch was chosen.
                dockThumbnails.Text = CurrentDocument != null ? string.Format("Miniatury [ {0} ]", CurrentDocument.Name) : "Miniatury";
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.treeViewLayout_AfterSelect");
            }
        }

        private void treeViewLayout_BeforeExpand(object sender, TreeViewCancelEventArgs e)
        {
            try
            {
                // StartWork marks the busy state while a document folder expands. EndWork sits
                // after the try/catch, so it runs after both success and a logged exception.
                Utils.StartWork();
                TreeNode node = e.Node;
                if (node is ScanTreeNode)
                {
                    ScanTreeNode tvScanItem = (ScanTreeNode)node;
                    if (tvScanItem.ScanItem is TDocument)
                    {
                        Utils.LogWrite(String.Format("Rozbalování složky {0}", e.Node.Text), "CtlSkenovna2.treeViewLayout_BeforeExpand", Logging.LogSeverity.Info);
                        TDocument dok = (TDocument)tvScanItem.ScanItem;
                        // The icon is refreshed from the document's type, active flag and status
                        // each time its node expands. Expanding is never cancelled here.
                        SetTreeViewNodeIcon(tvScanItem, dok);

                        // Expanding a document other than the current one loads its thumbnails and
                        // makes it the current document.
                        if (CurrentDocument != dok)
                        {
                            LoadImageToThumbnailList(dok);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                Utils.LogWrite(ex.Message, "CtlSkenovna2.treeViewLayout_BeforeExpand");
            }
            Utils.EndWork();
        }
    }
    #endregion UserControl
}
