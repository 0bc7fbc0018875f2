/*
 * Edits the image settings of a scan profile held in an IScan object. InitControl copies its
 * string fields into combo boxes, radio buttons, check boxes and a linked trackbar and number box,
 * and btn_OK_Click writes them back as strings. Each change handler counts an edit only when its
 * control has focus, so values set in code during InitControl are not treated as user edits. The
 * first user edit enables Apply and Cancel and reports to the parent frmSettings form through
 * CheckOfSettingsChanges. Cancel reloads the controls from the same IScan object. The extra
 * scanner options are read and written only when that object's runtime type is exactly
 * TScanImageControls.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

using SyraLia.Skenovna2.Properties;

namespace SyraLia.Skenovna2.Settings
{
    public partial class ucImage : UserControl
    {
        /// <summary>
        /// Prefix for the source name passed to Utils.LogWrite, so log entries read
        /// "ucImage.&lt;method&gt;".
        /// </summary>
        private const string _cMyClass = "ucImage.";
        /// <summary>
        /// Starts as Edit; btn_Cancel_Click sets it back to Edit.
        /// </summary>
        private CtlSkenovna2.ProfileAkce Akce = CtlSkenovna2.ProfileAkce.Edit;

        /// <summary>
        /// The settings object being edited: InitControl reads from it, btn_OK_Click writes to it,
        /// and btn_Cancel_Click reloads the controls from it.
        /// </summary>
        public IScan ImageSetup;


        public ucImage()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Visual Profil
        /// </summary>
        /// <returns></returns>
        private frmSettings Profil()
        {
            // Returns null when the control is not hosted on an frmSettings form;
            // CheckOfSettingsChanges calls members on the result without a check, so this control
            // must be placed on frmSettings.
            if (ParentForm is frmSettings) return (frmSettings)ParentForm;
            return null;
        }

        /// <summary>
        /// Init Control values 
        /// </summary>
        /// <param name="ScannerImageSetup"></param>
        public void InitControl(IScan ScannerImageSetup)
        {
            // Any exception is logged, and the remaining steps are skipped, so a bad stored value
            // leaves later controls unchanged. For example, a non-numeric Sensitive or an unknown
            // PaperSize name throws here.
            try
            {
                ImageSetup = ScannerImageSetup;

                cmb_FileType.ValueMember = "Value";
                cmb_FileType.DisplayMember = "DisplayName";
                // Binding the data source can raise SelectedIndexChanged, which rebuilds the
                // compression list from the new file type. File type must therefore be set before
                // compression.
                cmb_FileType.DataSource = CreateFileTypeDataSource();
                
                // Stored file type is an enum name such as "TIFF"; Enum.Parse throws on any other
                // name. A null or blank value falls back to the first entry, JPEG.
                if (ScannerImageSetup.ImageFileType != null && ScannerImageSetup.ImageFileType.Trim() != "")
                    cmb_FileType.SelectedValue = Enum.Parse(typeof(CtlSkenovna2.FileType), ImageSetup.ImageFileType);
                else cmb_FileType.SelectedIndex = 0;
                
                cmb_Compression.ValueMember = "Value";
                cmb_Compression.DisplayMember = "DisplayName";
                // Built from the file type selected just above: TIFF offers five codecs and JPEG
                // offers only JPEG.
                cmb_Compression.DataSource = CreateCompressionDataSource();
                // btn_OK_Click saves the compression as the enum name, and each display name
                // equals its enum name, so matching on DisplayName finds the saved codec. If
                // nothing matches, the selection stays where binding left it.
                if (ScannerImageSetup.ImageFileType != null && ScannerImageSetup.ImageFileType.Trim() != "")
                {
                    foreach (DictionaryComboItem item in cmb_Compression.Items)
                        if (item.DisplayName == ScannerImageSetup.Compression)
                        {
                            cmb_Compression.SelectedValue = item.Value;
                            break;
                        }
                }
                else cmb_Compression.SelectedIndex = 0;

                // When Rotate is null the radio buttons keep their current state; any value other
                // than "0", "90", "180" or "270" selects 0.
                if (ScannerImageSetup.Rotate != null)
                    switch (ImageSetup.Rotate)
                    {
                        case "0" :
                            rb_Rotate0.Checked = true;
                            rb_Rotate180.Checked = false;
                            rb_Rotate90.Checked = false;
                            rb_Rotate270.Checked = false;
                            break;
                        case "90" :
                            rb_Rotate0.Checked = false;
                            rb_Rotate180.Checked = false;
                            rb_Rotate90.Checked = true;
                            rb_Rotate270.Checked = false;
                            break;
                        case "180":
                            rb_Rotate0.Checked = false;
                            rb_Rotate180.Checked = true;
                            rb_Rotate90.Checked = false;
                            rb_Rotate270.Checked = false;
                            break;
                        case "270":
                            rb_Rotate0.Checked = false;
                            rb_Rotate180.Checked = false;
                            rb_Rotate90.Checked = false;
                            rb_Rotate270.Checked = true;
                            break;
                        default:
                            rb_Rotate0.Checked = true;
                            rb_Rotate180.Checked = false;
                            rb_Rotate90.Checked = false;
                            rb_Rotate270.Checked = false;
                            break;
                    }
                
                // Only the exact string "1" means enabled, so null, "0" or "true" all leave blank
                // page detection off and the sensitivity controls disabled.
                bool check = (ImageSetup.DetectBlankPage != null && ImageSetup.DetectBlankPage == "1");
                cb_DetectBlankPage.Checked = check;
                trb_Sensitivity.Enabled = check;
                num_Sensitivity.Enabled = check;
                // The stored value is used only if it lies within the number box's range, which by
                // default is 0 to 100. For example, "120" and an empty value both fall back to 50.
                if (ImageSetup.Sensitive != null && ImageSetup.Sensitive.Trim() != "")
                    if (num_Sensitivity.Minimum <= Convert.ToInt32(ImageSetup.Sensitive) && num_Sensitivity.Maximum >= Convert.ToInt32(ImageSetup.Sensitive))
                    {
                        trb_Sensitivity.Value = Convert.ToInt32(ImageSetup.Sensitive);
                        // Setting the number box also raises num_Sensitivity_ValueChanged, which
                        // copies the value to the trackbar; no edit is counted because focus is
                        // elsewhere.
                        num_Sensitivity.Value = Convert.ToInt32(ImageSetup.Sensitive);
                    }
                    else
                    {
                        trb_Sensitivity.Value = 50;
                        num_Sensitivity.Value = 50;
                    }
                else
                {
                    trb_Sensitivity.Value = 50;
                    num_Sensitivity.Value = 50;
                }

                // Profil scaneru
                if (ScannerImageSetup.GetType() == typeof(TScanImageControls))
                {
              
                    // The scanner options panel is shown only when frmComponents.VersionVRS is
                    // "5"; its values are still loaded either way.
                    pan_ScanSetup.Visible = frmComponents.VersionVRS == "5" ? true : false;

                   
                    cmb_PaperSize.ValueMember = "Value";
                    cmb_PaperSize.DisplayMember = "DisplayName";
                    cmb_PaperSize.DataSource = frmComponents.CreatePaperSizeDataSource();
                    if (ScannerImageSetup.PaperSize != null && ScannerImageSetup.PaperSize.Trim() != "")
                    {
                        // Enum.Parse throws if the stored name is not a PaperSize member. A name
                        // that parses but is not offered in the list selects the first entry.
                        if (((List<DictionaryComboItem>)cmb_PaperSize.DataSource).Exists(i => i.Value.Equals(Enum.Parse(typeof(frmComponents.PaperSize), ImageSetup.PaperSize))))
                            cmb_PaperSize.SelectedValue = (frmComponents.PaperSize)Enum.Parse(typeof(frmComponents.PaperSize), ImageSetup.PaperSize);
                        else
                            cmb_PaperSize.SelectedIndex = 0;
                    }
                    else cmb_PaperSize.SelectedIndex = 0;

                    // Each flag is true only for the exact string "1"; null or any other text
                    // gives false.
                    chb_DeskewEdgesEnable.Checked = Convert.ToBoolean(Convert.ToInt32(ImageSetup.DeskewEdgesEnable == "1" ? "1" : "0"));
                    chb_DeskewContentEnable.Checked = Convert.ToBoolean(Convert.ToInt32(ImageSetup.DeskewContentEnable == "1" ? "1" : "0"));
                    chb_CropEnable.Checked = Convert.ToBoolean(Convert.ToInt32(ImageSetup.CropEnable == "1" ? "1" : "0"));
                    chb_AutoOrientationEnable.Checked = Convert.ToBoolean(Convert.ToInt32(ImageSetup.AutoOrientationEnable == "1" ? "1" : "0"));
                    chb_FillHolesEnable.Checked = Convert.ToBoolean(Convert.ToInt32(ImageSetup.FillHolesEnable == "1" ? "1" : "0"));
                    chb_EdgeFillEnable.Checked = Convert.ToBoolean(Convert.ToInt32(ImageSetup.EdgeFillEnable == "1" ? "1" : "0"));
                    chb_BlackBorder.Checked = Convert.ToBoolean(Convert.ToInt32(ImageSetup.BlackBorder == "1" ? "1" : "0"));
                    chb_AutoBrightnessEnable.Checked = Convert.ToBoolean(Convert.ToInt32(ImageSetup.AutoBrightnessEnable == "1" ? "1" : "0"));
                    chb_AutoContrastEnable.Checked = Convert.ToBoolean(Convert.ToInt32(ImageSetup.AutoContrastEnable == "1" ? "1" : "0"));

                }
                else pan_ScanSetup.Visible = false;
              
                
            }
            catch (Exception e) { Utils.LogWrite(e.Message, _cMyClass + "InitControl"); }
        }

        /// <summary>
        /// Parse Name compressor for Display or for compression Name
        /// </summary>
        /// <param name="CompressorName"></param>
        /// <param name="Value"> If parse for for compression Name value is true </param>
        /// <returns></returns>
        private string ParseCompressor(string CompressorName, bool Value)
        {
            // Splits on spaces and returns the second word when Value is true and there are at
            // least two words, otherwise the first. For example, "A B" gives "B" with Value true
            // and "A" with Value false, and "A" gives "A" either way.
            string[] parseStr = CompressorName.Split(' ');
            if (Value && parseStr.Length > 1) return parseStr[1];
            return parseStr[0];
        }

        private List<DictionaryComboItem> CreateFileTypeDataSource()
        {
          
            return new List<DictionaryComboItem>()
			{
				new DictionaryComboItem("JPEG", CtlSkenovna2.FileType.JPEG),
                new DictionaryComboItem("TIFF", CtlSkenovna2.FileType.TIFF),
			};
        }

        private List<DictionaryComboItem> CreateCompressionDataSource()
        {
            List<DictionaryComboItem> tCompression = new List<DictionaryComboItem>();
            // Reads the current file type selection, so cmb_FileType must already be bound with a
            // selected value. JPEG is always added last, making it the only choice for JPEG files.
            if ((CtlSkenovna2.FileType) cmb_FileType.SelectedValue == CtlSkenovna2.FileType.TIFF)
            {
                tCompression.Add(new DictionaryComboItem("CCITT4", CtlSkenovna2.Compresse.CCITT4));
                tCompression.Add(new DictionaryComboItem("None", CtlSkenovna2.Compresse.None));
                tCompression.Add(new DictionaryComboItem("ZIP", CtlSkenovna2.Compresse.ZIP));
                tCompression.Add(new DictionaryComboItem("LZW", CtlSkenovna2.Compresse.LZW));
            }
            tCompression.Add(new DictionaryComboItem("JPEG", CtlSkenovna2.Compresse.JPEG));
            return tCompression;
        }

        /// <summary>
        /// True after the first user edit until Apply or Cancel; it stops every later edit from
        /// repeating the form notifications.
        /// </summary>
        public bool isSettingsChanged;
        public void CheckOfSettingsChanges(bool isChanged)
        {
            isSettingsChanged = isChanged;
            // On an edit, enables Apply and Cancel and switches the parent form into New mode.
            // When cleared, it disables them and returns the form to Edit mode.
            if (isSettingsChanged)
            {
                btn_OK.Enabled = true;
                btn_Cancel.Enabled = true;

                Profil().TabControls_TabPageAction();
                Profil().SettingsFormAction(CtlSkenovna2.ProfileAkce.New);
            }
            else
            {
                btn_OK.Enabled = false;
                btn_Cancel.Enabled = false;
                Profil().TabControls_TabPageAction_True();
                Profil().SettingsFormAction(CtlSkenovna2.ProfileAkce.Edit);
            }
        }

        private void num_Quality_ValueChanged(object sender, EventArgs e)
        {
            if (((NumericUpDown)sender).Focused && !isSettingsChanged)
                CheckOfSettingsChanges(true);
        }

        private void cb_DetectBlankPage_CheckedChanged(object sender, EventArgs e)
        {
            if (((CheckBox)sender).Focused && !isSettingsChanged) CheckOfSettingsChanges(true);

            // The label is enabled together with the trackbar and number box, so all three follow
            // the check box.
            trb_Sensitivity.Enabled = ((CheckBox)sender).Checked;
            num_Sensitivity.Enabled = ((CheckBox)sender).Checked;
            lbl_Sensitivity.Enabled = ((CheckBox)sender).Checked;
        }

        private void CheckBox_CheckedChanged(object sender, EventArgs e)
        {
            if (((CheckBox)sender).Focused && !isSettingsChanged) CheckOfSettingsChanges(true);
        }

        private void trb_Sensitivity_Scroll(object sender, EventArgs e)
        {
            // Scroll fires for user movement but not when Value is set in code, so this sync and
            // num_Sensitivity_ValueChanged do not call each other endlessly.
            num_Sensitivity.Value = trb_Sensitivity.Value;
            if (((TrackBar)sender).Focused && !isSettingsChanged)
                CheckOfSettingsChanges(true);
        }

        private void rb_Rotate0_CheckedChanged(object sender, EventArgs e)
        {
           if (((RadioButton)sender).Focused && !isSettingsChanged) CheckOfSettingsChanges(true);
        }

        private void rb_Rotate180_CheckedChanged(object sender, EventArgs e)
        {
            if (((RadioButton)sender).Focused && !isSettingsChanged) CheckOfSettingsChanges(true);
        }

        private void rb_Rotate90_CheckedChanged(object sender, EventArgs e)
        {
            if (((RadioButton)sender).Focused && !isSettingsChanged) CheckOfSettingsChanges(true);
        }

        private void rb_Rotate270_CheckedChanged(object sender, EventArgs e)
        {
            if (((RadioButton)sender).Focused && !isSettingsChanged) CheckOfSettingsChanges(true);
        }

        private void btn_OK_Click(object sender, EventArgs e)
        {
            // Values are saved as strings: enums by name, check boxes as "1" or "0", and
            // sensitivity as the number box value.
            ImageSetup.ImageFileType = cmb_FileType.SelectedValue.ToString();
            ImageSetup.Compression = cmb_Compression.SelectedValue.ToString();
            ImageSetup.DetectBlankPage = Convert.ToString(Convert.ToInt32(cb_DetectBlankPage.Checked));
            ImageSetup.Sensitive = Convert.ToString(num_Sensitivity.Value);
            // The radio buttons share one group box, so at most one is checked; if none is, Rotate
            // keeps its previous value.
            if (rb_Rotate0.Checked) ImageSetup.Rotate = "0";
            if (rb_Rotate90.Checked) ImageSetup.Rotate = "90";
            if (rb_Rotate180.Checked) ImageSetup.Rotate = "180";
            if (rb_Rotate270.Checked) ImageSetup.Rotate = "270";
            if (ImageSetup.GetType() == typeof(TScanImageControls))
            {
                ImageSetup.PaperSize = Enum.GetName(typeof(frmComponents.PaperSize), cmb_PaperSize.SelectedValue);
                // "1" when either deskew box is checked. For example, edges checked and content
                // unchecked gives "1", and both unchecked gives "0".
                ImageSetup.GrayscaleDeskew = chb_DeskewEdgesEnable.Checked || chb_DeskewContentEnable.Checked ? "1" : "0";
                ImageSetup.DeskewEdgesEnable = Convert.ToString(Convert.ToInt32(chb_DeskewEdgesEnable.Checked));
                ImageSetup.DeskewContentEnable = Convert.ToString(Convert.ToInt32(chb_DeskewContentEnable.Checked));
                ImageSetup.CropEnable = Convert.ToString(Convert.ToInt32(chb_CropEnable.Checked));
                ImageSetup.AutoOrientationEnable = Convert.ToString(Convert.ToInt32(chb_AutoOrientationEnable.Checked));
                ImageSetup.FillHolesEnable = Convert.ToString(Convert.ToInt32(chb_FillHolesEnable.Checked));
                ImageSetup.EdgeFillEnable = Convert.ToString(Convert.ToInt32(chb_EdgeFillEnable.Checked));
                ImageSetup.BlackBorder = Convert.ToString(Convert.ToInt32(chb_BlackBorder.Checked));
                ImageSetup.AutoBrightnessEnable = Convert.ToString(Convert.ToInt32(chb_AutoBrightnessEnable.Checked));
                ImageSetup.AutoContrastEnable = Convert.ToString(Convert.ToInt32(chb_AutoContrastEnable.Checked));
            }
            // Clears the change flag, so the next user edit enables the buttons again.
            CheckOfSettingsChanges(false);
        }

        private void btn_Cancel_Click(object sender, EventArgs e)
        {
            try
            {
                Utils.LogWrite("Stornuji změny nastavení obrazu", _cMyClass + "btn_Cancel_Click", Logging.LogSeverity.Debug);
                // Clears the flag before reloading, so the controls and the parent form both end
                // up in the unchanged state.
                this.isSettingsChanged = false;
                Akce = CtlSkenovna2.ProfileAkce.Edit;
                // ImageSetup still holds the last applied values, because only btn_OK_Click writes
                // to it, so reloading discards the pending edits.
                InitControl(ImageSetup);
                CheckOfSettingsChanges(false);
            }
            catch (Exception ex) { Utils.LogWrite(ex.Message, _cMyClass + "btn_Cancel_Click"); }
        }

        private void cmb_FileType_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                // Changing the file type replaces the compression list, so the earlier codec
                // choice is lost. With only JPEG left, the combo is disabled.
                cmb_Compression.DataSource = CreateCompressionDataSource();
                cmb_Compression.Enabled = cmb_Compression.Items.Count > 1;
                if (((ComboBox)sender).Focused && !isSettingsChanged) CheckOfSettingsChanges(true);
            }
            catch (Exception ex) { Utils.LogWrite(ex.Message, _cMyClass + "cmb_FileType_SelectedIndexChanged"); }
        }

         private void cmb_Compression_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                if (((ComboBox)sender).Focused && !isSettingsChanged) CheckOfSettingsChanges(true);
            }
            catch (Exception ex) { Utils.LogWrite(ex.Message, _cMyClass + "cmb_Compression_SelectedIndexChanged"); }
        }
 
        private void num_Sensitivity_ValueChanged(object sender, EventArgs e)
        {
            // Keeps the trackbar in step with typed or spun values; both controls share the 0 to
            // 100 range, so the cast value always fits.
            trb_Sensitivity.Value = (int)num_Sensitivity.Value;
            if (((NumericUpDown)sender).Focused && !isSettingsChanged) CheckOfSettingsChanges(true);
        }

        private void cmb_PaperSize_SelectedIndexChanged(object sender, EventArgs e)
         {
             if (((ComboBox)sender).Focused && !isSettingsChanged) CheckOfSettingsChanges(true);
         }
 
     }
}
