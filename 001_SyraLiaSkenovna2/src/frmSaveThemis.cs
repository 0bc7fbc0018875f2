/*
 * Builds a dialog at load time in which the user narrows a list of contracts returned by a Themis
 * service and picks one, exposing its ID_SlozkaNad to the caller. generateControls defines four
 * rows, Load turns each into a labelled TextBox or ComboBox placed by AddControl, and each control
 * and its themisControl point at each other through Tag and tag, so handlers can find controls by
 * name. The scan-mode combo is filled before the contract combo, because the first contract query
 * reads its selection. Later edits to either filter, or a change of scan mode, rerun the query
 * through filterChanged. OK closes only when ID_slozkaNad is not 0.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Web.Services.Protocols;
using DevExpress.XtraEditors;
using SyraLia.Skenovna2.SkenovnaCon;

namespace SyraLia.Skenovna2
{
    public class frmSaveThemis : System.Windows.Forms.Form
    {
        /// <summary>
        /// Bottom edge of the last row placed; each AddControl call overwrites it, so the last row
        /// sets the form height.
        /// </summary>
        private int fPanelMainHeight;
        /// <summary>
        /// Row definitions in display order; the index in this list is the row index used for
        /// layout.
        /// </summary>
        private List<themisControl> controlsList;
        /// <summary>
        /// Contracts in the same order as the contract combo entries after the "&lt;vyberte&gt;"
        /// placeholder, so combo entry i+1 maps to listOfView[i].
        /// </summary>
        private List<TH_ThemisSmlouvaSkenovani_View> listOfView;
        /// <summary>
        /// Scan modes in the same order as the scan-mode combo items, so a SelectedIndex maps
        /// directly into this list.
        /// </summary>
        private List<TH_ThemisZpusobSkenovani_View> listOfZpusob;
        private ThemisConnector themisCon;
        private AppInfo_Output fThemisAppInfo;

        /// <summary>
        /// Result read by the caller; 0 means that no contract is chosen.
        /// </summary>
        public int ID_slozkaNad;

        /// <summary>
        /// Layout constants in pixels, used by AddControl to place labels and controls in rows.
        /// </summary>
        private int fPaddingTop = 20;
        private int fPaddingBottom = 20;
        private int fPaddingRight = 20;
        private int fPaddingLeft = 20;
        private int fControlSpacing = 5;
        private int fTitleWidth = 100;

        private void AddControl(int index, themisControl tControl, Control control)
        {
            System.Windows.Forms.Label label = new System.Windows.Forms.Label();
            label.Text = tControl.title + ":";
            label.AutoSize = false;
            label.Size = new System.Drawing.Size(fTitleWidth, 20);
            label.MinimumSize = new System.Drawing.Size(fTitleWidth, 20);
            // Each row is 25 px tall (20 px label plus 5 px spacing); for example, index 2 gives y
            // = 20 + 2 * 25 = 70.
            label.Location = new System.Drawing.Point(fPaddingLeft, fPaddingTop + (index * (fControlSpacing + label.Size.Height)));
            label.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            label.UseCompatibleTextRendering = false;
            panelMain.Controls.Add(label);

            // The two-way link lets getControlByName(...).tag reach the real control from the row
            // definition.
            control.Tag = tControl;
            tControl.tag = control;
            // The control starts 8 px after the label, at x = 20 + 100 + 8 = 128.
            control.Location = new System.Drawing.Point(label.Location.X + label.Width + 8, label.Location.Y);            
            control.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;            
            // The width fills the panel minus the right padding; the right anchor then keeps it
            // stretching when the form is resized.
            control.Size = new Size(panelMain.Width - control.Location.X - fPaddingRight, 20);
            control.MinimumSize = new System.Drawing.Size(30, 20);
            panelMain.Controls.Add(control);

            // For index 2 the bottom is 70 + 20 = 90, so the form height becomes 20 + 90 + 20 +
            // Panel2.Height.
            fPanelMainHeight = control.Height + control.Location.Y;
            Height = fPaddingTop + fPanelMainHeight + fPaddingBottom + Panel2.Height;
        }

        private void frmSaveThemis_Load(object sender, EventArgs e)
        {
            // The rows must exist before the loop, and their order matters, because the "Smlouva"
            // branch reads the "skenovano" combo added in an earlier pass.
            generateControls();

            int i = 0;
            foreach (themisControl tControl in this.controlsList)
            {
                // Rows are matched by type and then by title text, so changing a title in
                // generateControls changes which branch fills that combo.
                if (tControl.controlType.Equals("filter"))
                {
                    System.Windows.Forms.TextBox textBox = new System.Windows.Forms.TextBox();
                    AddControl(i, tControl, textBox);
                    i++;

                    // TextChanged fires only on user edits here, because the box starts empty and
                    // nothing sets its text during load.
                    textBox.TextChanged += new EventHandler(filterChanged);
                }

                else if (tControl.controlType.Equals("select"))
                {
                    System.Windows.Forms.ComboBox comboBox = new System.Windows.Forms.ComboBox();
                    comboBox.DropDownStyle = ComboBoxStyle.DropDownList;

                    if (tControl.title.Equals("Smlouva"))
                    {
                        TH_ThemisSmlouva_FilterSkenovani_Input input = new TH_ThemisSmlouva_FilterSkenovani_Input();
                        input.ID_PoziceThemis = fThemisAppInfo.ID_Pozice;
                        // The scan-mode combo was tagged by AddControl in its own earlier pass, so
                        // its default selection drives the first contract query.
                        input.ID_ThemisZpusobSkenovani = listOfZpusob[((ComboBox)getControlByName("skenovano").tag).SelectedIndex].ID;

                        TH_ThemisSmlouva_FilterSkenovani_Output output = themisCon.TH_ThemisSmlouva_FilterSkenovani(input);

                        getFilterList(comboBox, output);
                        comboBox.SelectedIndexChanged += new EventHandler(smlouvaChanged);
                    }

                    else if (tControl.title.Equals("Již skenováno"))
                    {
                        listOfZpusob = new List<TH_ThemisZpusobSkenovani_View>();

                        TH_ThemisZpusobSkenovani_All_Input input = new TH_ThemisZpusobSkenovani_All_Input();

                        foreach (TH_ThemisZpusobSkenovani_View zpusobSkenovani in themisCon.TH_ThemisZpusobSkenovani_All(input).ThemisZpusobSkenovani_Col)
                        {
                            comboBox.Items.Add(zpusobSkenovani.DisplayName);

                            listOfZpusob.Add(zpusobSkenovani);

                            // The first entry is selected until the default one comes. If several
                            // are flagged, the last one wins.
                            if (zpusobSkenovani.JeVychozi || comboBox.SelectedIndex < 0)
                                comboBox.SelectedIndex = comboBox.Items.Count - 1;
                        }

                        // The handler is attached only after filling, so setting the default
                        // selection does not query before the contract combo exists.
                        comboBox.SelectedIndexChanged += new EventHandler(filterChanged);
                    }

                    AddControl(i, tControl, comboBox);
                    i++;
                }
            }
        }


        private void smlouvaChanged(object sender, EventArgs e)
        {
            ComboBox selectedComboBox = (ComboBox)sender;

            // Index 0 is the "<vyberte>" placeholder and -1 means nothing is selected; both clear
            // the result so OK stays blocked.
            if (selectedComboBox.SelectedIndex <= 0)
            {
                ID_slozkaNad = 0;
                return;
            }
            
            // The offset skips the placeholder; for example, SelectedIndex 3 reads listOfView[2].
            ID_slozkaNad = Convert.ToInt32(this.listOfView[(selectedComboBox.SelectedIndex - 1)].ID_SlozkaNad);
        }


        private void filterChanged(object sender, EventArgs e)
        {
            TH_ThemisSmlouva_FilterSkenovani_Input input = new TH_ThemisSmlouva_FilterSkenovani_Input();
            input.ID_PoziceThemis = fThemisAppInfo.ID_Pozice;
            input.DisplayName_ThemisKlient = ((TextBox)getControlByName("filtrClientName").tag).Text;
            input.ICO_ThemisKlient = ((TextBox)getControlByName("filtrClientIco").tag).Text;
            // The same scan-mode index maps into listOfZpusob because both were filled in the same
            // loop.
            input.ID_ThemisZpusobSkenovani = listOfZpusob[((ComboBox)getControlByName("skenovano").tag).SelectedIndex].ID;

            TH_ThemisSmlouva_FilterSkenovani_Output output = this.themisCon.TH_ThemisSmlouva_FilterSkenovani(input);

            // Refilling resets the contract combo to the placeholder, so any earlier choice must
            // be picked again.
            getFilterList((ComboBox)getControlByName("smlouva").tag, output);
        }

        private themisControl getControlByName(string controlName)
        {
            foreach (themisControl tControl in this.controlsList)
            {
                if (tControl.name.Equals(controlName))
                    return tControl;
            }

            // Callers dereference .tag directly, so every name passed in must match an entry
            // created in generateControls.
            return null;
        }


        private void btn_OK_Click(object sender, EventArgs e)
        {
            // Keeps the dialog open until smlouvaChanged has stored a contract.
            if (ID_slozkaNad == 0)
            {
                MessageBox.Show("Prosím vyberte smlouvu pro uložení.");
                return;
            }

            DialogResult = System.Windows.Forms.DialogResult.OK;
        }

        private void getFilterList(ComboBox comboBox, TH_ThemisSmlouva_FilterSkenovani_Output output)
        {
            // The list is rebuilt from scratch on every query, with the placeholder at index 0
            // selected and listOfView replaced to stay aligned with the items.
            comboBox.Items.Clear();
            comboBox.Items.Add("<vyberte>");
            comboBox.SelectedItem = comboBox.Items[0];
            listOfView = new List<TH_ThemisSmlouvaSkenovani_View>();

            foreach (TH_ThemisSmlouvaSkenovani_View tSmlouva in output.ThemisSmlouvaSkenovani_Col)
            {
                listOfView.Add(tSmlouva);
                // The entry text joins the client, the ICO, and the document and amendment fields
                // with spaces; only the position, not this text, is used to look up the contract.
                comboBox.Items.Add(tSmlouva.DisplayNameKlient + " " + tSmlouva.ICOKlient + " " + tSmlouva.CisloDokumentu + " " + tSmlouva.CisloDodatku + " " + tSmlouva.CisloDodatkuDatumSeznamu + " " + tSmlouva.DisplayNameDokument);
            }
        }

        private void generateControls()
        {
            controlsList = new List<themisControl>();

            controlsList.Add(new themisControl("filtrClientName", "filter", "Filtr - Jméno klienta"));
            controlsList.Add(new themisControl("filtrClientIco", "filter", "Filtr - IČ klienta"));

            controlsList.Add(new themisControl("skenovano", "select", "Již skenováno"));
            controlsList.Add(new themisControl("smlouva", "select", "Smlouva"));
        }

        /// <summary>
        /// Only the connector and app info are stored here; no service call happens until the Load
        /// event builds the rows.
        /// </summary>
        public frmSaveThemis(ThemisConnector themisCon, AppInfo_Output fThemisAppInfo)
        {
            this.themisCon = themisCon;
            this.fThemisAppInfo = fThemisAppInfo;

            InitializeComponent();


        }
       

        #region Windows Form Designer generated code

        //Form overrides dispose to clean up the component list.
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        //Required by the Windows Form Designer
        private System.ComponentModel.IContainer components;
        internal System.Windows.Forms.Button btnOK;
        internal System.Windows.Forms.Button btnCancel;
        internal System.Windows.Forms.Panel panelMain;
        internal System.Windows.Forms.Panel Panel2;
        internal System.Windows.Forms.ToolTip ToolTip1;

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.btnOK = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.panelMain = new System.Windows.Forms.Panel();
            this.Panel2 = new System.Windows.Forms.Panel();
            this.ToolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.Panel2.SuspendLayout();
            this.SuspendLayout();
            // 
            // btnOK
            // 
            this.btnOK.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnOK.Location = new System.Drawing.Point(526, 10);
            this.btnOK.Click += new System.EventHandler(this.btn_OK_Click);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(75, 23);
            this.btnOK.TabIndex = 0;
            this.btnOK.Text = "Ok";
            this.btnOK.UseVisualStyleBackColor = true;
            // 
            // btnCancel
            // 
            this.btnCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(606, 10);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 1;
            this.btnCancel.Text = "Storno";
            this.btnCancel.UseVisualStyleBackColor = true;
            // 
            // panelMain
            // 
            this.panelMain.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelMain.Location = new System.Drawing.Point(0, 30);
            this.panelMain.Margin = new System.Windows.Forms.Padding(0);
            this.panelMain.Name = "panelMain";
            this.panelMain.Size = new System.Drawing.Size(689, 77);
            this.panelMain.TabIndex = 2;
            // 
            // Panel2
            // 
            this.Panel2.Controls.Add(this.btnOK);
            this.Panel2.Controls.Add(this.btnCancel);
            this.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.Panel2.Location = new System.Drawing.Point(0, 107);
            this.Panel2.Margin = new System.Windows.Forms.Padding(0);
            this.Panel2.Name = "Panel2";
            this.Panel2.Size = new System.Drawing.Size(689, 43);
            this.Panel2.TabIndex = 3;
            // 
            // frmSaveThemis
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(689, 150);
            this.Controls.Add(this.panelMain);
            this.Controls.Add(this.Panel2);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmSaveThemis";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Skenování dokumentu / smlouvy";
            this.Load += new System.EventHandler(this.frmSaveThemis_Load);
            this.Panel2.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion
    }
}
