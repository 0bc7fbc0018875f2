/*
 * A settings panel for importing scans. It edits four string values: the import type, the PDF
 * quality, the watch folder and a delete-after-processing flag. InitSetup must be called first. It
 * keeps the IScan object, fills both combos, and then loads either the stored values (Edit) or the
 * defaults (New). After that, the event handlers copy each control's state back into the string
 * fields and tell the enclosing ucScanner about changes the user made. ArrangeWatchFolderControls
 * shows, hides or moves the watch-folder controls based on the runtime class of the IScan object
 * and the selected import type.
 */
#region #Using

using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using DevExpress.Utils;
using DevExpress.XtraEditors;
using System.Collections.Generic;

#endregion

namespace SyraLia.Skenovna2.Settings
{
    public partial class ucScannerImport : UserControl
    {
        /// <summary>
        /// Prefix for the source name passed to Utils.LogWrite, so each log entry reads as class
        /// name plus method name.
        /// </summary>
        private const string _cMyClass = "ucScannerImport.";
        /// <summary>
        /// The settings object given to InitSetup. This control only reads its import properties
        /// and its runtime class name; it never writes to it.
        /// </summary>
        private IScan ImportSetup;
        /// <summary>
        /// The current values, held as strings. Import and quality hold enum member names, IMG
        /// stores an empty quality, and the delete flag holds "0" or "1".
        /// </summary>
        private string import;
        private string importQuality;
        private string importWatchFolder;
        private string importDeleteFile;

        #region public propoerty

        /// <summary>
        /// These read the same fields that the event handlers write, so a caller always gets the
        /// latest on-screen state rather than the values InitSetup loaded.
        /// </summary>
        public string Import { get { return import; } set { import = value; } }
        public string ImportQuality { get { return importQuality; } set { importQuality = value; } }
        public string ImportWatchFolder { get { return importWatchFolder; } set { importWatchFolder = value; } }
        public string ImportDeleteFile { get { return importDeleteFile; } set { importDeleteFile = value; } }

        #endregion

        /// <summary>
        /// Goes two parent levels up and returns the enclosing ucScanner, or null when the
        /// grandparent is some other control.
        /// </summary>
        private ucScanner ucScanner()
        {
            if (this.Parent.Parent is ucScanner)
            return (ucScanner)this.Parent.Parent;
            return null;
        }

        #region Constructor

        public ucScannerImport()
        {
            InitializeComponent();
        }

        #endregion

        /// <summary>
        /// ValueMember and DisplayMember are set before DataSource, so SelectedValue returns the
        /// enum value as soon as binding selects an item.
        /// </summary>
        private void LoadCombo() 
        {
            #region ImportQuality

            try
            {
                cmbImportQuality.ValueMember = "Value";
                cmbImportQuality.DisplayMember = "DisplayName";
                cmbImportQuality.DataSource = CreateImportQualityDataSource();

                cmbImportType.ValueMember = "Value";
                cmbImportType.DisplayMember = "DisplayName";
                cmbImportType.DataSource = CreateImportTypDataSource();
            }
            catch (Exception ex)
            { Utils.LogWrite(ex.Message, _cMyClass + "InitControl"); }

            #endregion
        }

        #region CreateImportTypDataSource

        public List<DictionaryComboItem> CreateImportTypDataSource()
        {
            // Item order matters: InitSetup and New both pick index 0, which is ALL, as the
            // default type.
            return new List<DictionaryComboItem>() { new DictionaryComboItem("Všechny podporované soubory", CtlSkenovna2.KeyImportType.ALL), new DictionaryComboItem("Obrázek (JPEG, BMP, GIF, TIFF/TIF)", CtlSkenovna2.KeyImportType.IMG), new DictionaryComboItem("PDF (Portable Document Format)", CtlSkenovna2.KeyImportType.PDF) };
        }

        #endregion

        #region CreateImportQualityDataSource

        public List<DictionaryComboItem> CreateImportQualityDataSource()
        {
            // Index 2 is VYS; every place that falls back to a default quality selects Items[2].
            return new List<DictionaryComboItem>() { new DictionaryComboItem("Obyčejná", CtlSkenovna2.KeyImportQuality.OBY), new DictionaryComboItem("Střední", CtlSkenovna2.KeyImportQuality.STR), new DictionaryComboItem("Vysoká", CtlSkenovna2.KeyImportQuality.VYS), new DictionaryComboItem("Maximální", CtlSkenovna2.KeyImportQuality.MAX) };
        }

        #endregion

        #region InitSetup

        /// <summary>
        /// Only Edit loads stored values, and only New resets to defaults. Any other Akce keeps
        /// whatever LoadCombo bound, but still rearranges the controls. ImportSetup is assigned
        /// before LoadCombo, so handlers raised while binding already see it.
        /// </summary>
        public void InitSetup(IScan ScannerImportSetup, CtlSkenovna2.ProfileAkce Akce)
        {
            try
            {
                ImportSetup = ScannerImportSetup;

                LoadCombo();

                if ((Akce != CtlSkenovna2.ProfileAkce.New))
                {
                    if (Akce == CtlSkenovna2.ProfileAkce.Edit)
                    {
                        // The stored values stand until a control changes them.
                        Import = ImportSetup.Import; ImportQuality = ImportSetup.ImportQuality; ImportWatchFolder = ImportSetup.ImportWatchFolder; ImportDeleteFile = ImportSetup.ImportDeleteFile;
                        //cboImportTyp
                        if (((ImportSetup.Import == null) || (ImportSetup.Import.Trim().Equals(""))) && (this.cmbImportType.Items.Count > 0))
                        {
                            // A null or blank stored type falls back to the first item, ALL.
                            this.cmbImportType.SelectedItem = this.cmbImportType.Items[0];
                        }
                        else
                        {
                            // An unknown name makes Enum.Parse throw. The catch below logs it, and
                            // the remaining fields and ArrangeWatchFolderControls are skipped.
                            this.cmbImportType.SelectedValue = (CtlSkenovna2.KeyImportType)Enum.Parse(typeof(CtlSkenovna2.KeyImportType), ImportSetup.Import);
                        }

                        //cboImportQuality
                        if ((ImportSetup.ImportQuality == null) || (ImportSetup.ImportQuality.Trim().Equals("")))
                        {
                            // A blank stored quality selects VYS. For example, an IMG profile
                            // saved with quality "" reopens showing VYS.
                            this.cmbImportQuality.SelectedItem = this.cmbImportQuality.Items[2];
                        }
                        else
                        {
                            // Enum.Parse is case-sensitive here, so the stored text must match a
                            // member name such as "VYS" exactly.
                            this.cmbImportQuality.SelectedValue = (CtlSkenovna2.KeyImportQuality)Enum.Parse(typeof(CtlSkenovna2.KeyImportQuality), ImportSetup.ImportQuality);
                        }

                        //txtImportWatchFolder.Text
                        this.txtLocalPath.Text = ImportSetup.ImportWatchFolder;

                        //DeleteFile
                        if (ImportSetup.ImportDeleteFile != null)
                        {
                            // The comparison is ordinal and case-sensitive, so only "1" or "True"
                            // checks the box; "true", "0" or anything else leaves it unchecked.
                            if ((ImportSetup.ImportDeleteFile.Equals("1")) || (ImportSetup.ImportDeleteFile.Equals("True")))
                                this.cbDeleteFile.Checked = true;
                            else
                                this.cbDeleteFile.Checked = false;
                        }
                        else
                            this.cbDeleteFile.Checked = false;
                    }
                }
                else
                {
                    // For a new profile: type ALL, no quality selected, an empty path and the box
                    // unchecked.
                    if (this.cmbImportType.Items.Count > 0)
                    {
                        this.cmbImportType.SelectedItem = this.cmbImportType.Items[0];
                    }

                    // With a null selection the quality handler does nothing, so importQuality
                    // keeps its previous value.
                    this.cmbImportQuality.SelectedItem = null;
                    this.txtLocalPath.Text = string.Empty;
                    this.cbDeleteFile.Checked = false;
                }

                // This runs last because the control positions depend on the type selected above.
                ArrangeWatchFolderControls();
            }
            catch (Exception ex)
            { Utils.LogWrite(ex.Message, _cMyClass + "InitSetup"); }
        }

        #endregion

        #region Events

        /// <summary>
        /// Only a focused combo, meaning a user action, raises the change notice. Selections set in
        /// code during InitSetup are copied into the fields without marking the settings as
        /// changed.
        /// </summary>
        private void cmbImportType_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                if (import != Enum.GetName(typeof(CtlSkenovna2.KeyImportType), this.cmbImportType.SelectedValue))
                    if (((ComboBox)sender).Focused)
                        ucScanner().CheckOfSettingsChanges(true);

                switch ((CtlSkenovna2.KeyImportType)this.cmbImportType.SelectedValue)
                {
                    case CtlSkenovna2.KeyImportType.ALL:
                    case CtlSkenovna2.KeyImportType.PDF:
                        this.lblImportQuality.Visible = true;
                        this.panComboImportQuality.Visible = true;

                        //cboImportQuality
                        if (((ImportSetup == null) || (ImportSetup.ImportQuality == null) || (ImportSetup.ImportQuality.Trim() == "")) && (this.cmbImportQuality.Items.Count > 0))
                        {
                            this.cmbImportQuality.SelectedItem = this.cmbImportQuality.Items[2];
                        }
                        else
                        {
                            this.cmbImportQuality.SelectedValue = (CtlSkenovna2.KeyImportQuality)Enum.Parse(typeof(CtlSkenovna2.KeyImportQuality), ImportSetup.ImportQuality);
                        }

                        import = Enum.GetName(typeof(CtlSkenovna2.KeyImportType), this.cmbImportType.SelectedValue);
                        // Read after the re-selection above, so importQuality matches what the
                        // combo now shows.
                        importQuality = Enum.GetName(typeof(CtlSkenovna2.KeyImportQuality), this.cmbImportQuality.SelectedValue);

                        break;
                    case CtlSkenovna2.KeyImportType.IMG:
                        this.lblImportQuality.Visible = false;
                        this.panComboImportQuality.Visible = false;

                        import = Enum.GetName(typeof(CtlSkenovna2.KeyImportType), this.cmbImportType.SelectedValue);
                        // IMG has no quality setting, so an empty string is stored. InitSetup
                        // later reads it back as the VYS default.
                        importQuality = "";

                        break;
                }

                ArrangeWatchFolderControls();
            }
            catch (Exception ex)
            { Utils.LogWrite(ex.Message, _cMyClass + "cmbImportType_SelectedIndexChanged"); }
        }

        /// <summary>
        /// Skips a null selection, such as the one New sets, and acts only when the enum name
        /// differs from the held value, so setting the same value again does nothing.
        /// </summary>
        private void cmbImportQuality_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                if (this.cmbImportQuality.SelectedValue != null)
                    if(importQuality != Enum.GetName(typeof(CtlSkenovna2.KeyImportQuality), this.cmbImportQuality.SelectedValue))
                    {
                        if (((ComboBox)sender).Focused)
                            ucScanner().CheckOfSettingsChanges(true);

                        importQuality = Enum.GetName(typeof(CtlSkenovna2.KeyImportQuality), this.cmbImportQuality.SelectedValue);
                    }
            }
            catch (Exception ex)
            { Utils.LogWrite(ex.Message, _cMyClass + "cmbImportQuality_SelectedIndexChanged"); }
        }

        /// <summary>
        /// Chooses the branch by exact class name. Any class other than the two named leaves
        /// visibility and positions as they are.
        /// </summary>
        private void ArrangeWatchFolderControls()
        {
            try
            {
                if (ImportSetup != null)
                    switch (ImportSetup.GetType().Name)
                    {
                        case "TScanImageWatchFolder":
                            this.lblLocalPath.Visible = true;
                            this.txtLocalPath.Visible = true;
                            this.btnSetLocalStorage.Visible = true;
                            this.cbDeleteFile.Visible = true;

                            // IMG hides the quality row at y=36, so the path row moves up from
                            // y=72 to y=38 and the checkbox from y=102 to y=68, closing the gap.
                            switch ((CtlSkenovna2.KeyImportType)this.cmbImportType.SelectedValue)
                            {
                                case CtlSkenovna2.KeyImportType.IMG:
                                    this.lblLocalPath.Location = new System.Drawing.Point(16, 41);
                                    this.txtLocalPath.Location = new System.Drawing.Point(106, 38);
                                    this.btnSetLocalStorage.Location = new System.Drawing.Point(320, 37);
                                    this.cbDeleteFile.Location = new System.Drawing.Point(107, 68);
                                    break;
                                case CtlSkenovna2.KeyImportType.ALL:
                                case CtlSkenovna2.KeyImportType.PDF:
                                    this.lblLocalPath.Location = new System.Drawing.Point(16, 74);
                                    this.txtLocalPath.Location = new System.Drawing.Point(106, 72);
                                    this.btnSetLocalStorage.Location = new System.Drawing.Point(320, 71);
                                    this.cbDeleteFile.Location = new System.Drawing.Point(107, 102);
                                    break;
                            }

                            break;
                        // Import without a watch folder: all four folder controls are hidden,
                        // though their values stay in the fields.
                        case "TScanImageImport":
                            this.lblLocalPath.Visible = false;
                            this.txtLocalPath.Visible = false;
                            this.btnSetLocalStorage.Visible = false;
                            this.cbDeleteFile.Visible = false;
                            break;
                        default:
                            break;
                    }
            }
            catch (Exception ex)
            { Utils.LogWrite(ex.Message, _cMyClass + "IsWatchFolderClass"); }
        }

        /// <summary>
        /// Cancel leaves the path untouched. On OK, setting Text raises
        /// txtLocalPath_EditValueChanged, which updates importWatchFolder. The change notice is
        /// sent here explicitly because that editor is not active at that point.
        /// </summary>
        private void btnSetLocalStorage_Click(object sender, EventArgs e)
        {
            try
            {
                // Show the FolderBrowserDialog.
                FolderBrowserDialog folderBrowserDialog = new FolderBrowserDialog();

                if (folderBrowserDialog.ShowDialog() == DialogResult.OK)
                {
                    this.txtLocalPath.Text = folderBrowserDialog.SelectedPath;
                    ucScanner().CheckOfSettingsChanges(true);
                } 
            }
            catch (Exception ex)
            { Utils.LogWrite(ex.Message, _cMyClass + "btnSetLocalStorage_Click"); }
        }

        /// <summary>
        /// IsEditorActive is true only while the user is typing in the box. Every change, including
        /// a path set in code, is still copied into importWatchFolder.
        /// </summary>
        private void txtLocalPath_EditValueChanged(object sender, EventArgs e)
        {
            if (((TextEdit)sender).IsEditorActive)
                ucScanner().CheckOfSettingsChanges(true);

            importWatchFolder = this.txtLocalPath.Text;
        }


        /// <summary>
        /// The designer attaches both CheckedChanged and CheckStateChanged to this handler, so a
        /// single click runs it twice. The stored value comes out the same both times.
        /// </summary>
        private void cbDeleteFile_CheckedChanged(object sender, EventArgs e)
        {
            if (((CheckBox)sender).Focused)
                ucScanner().CheckOfSettingsChanges(true);

            // Convert.ToInt32 turns true into 1 and false into 0, giving "1" or "0", which
            // InitSetup reads back correctly.
            importDeleteFile = Convert.ToString(Convert.ToInt32(cbDeleteFile.Checked));
        }
        #endregion
    }
}
