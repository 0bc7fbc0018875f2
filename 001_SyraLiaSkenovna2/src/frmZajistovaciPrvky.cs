/*
 * Shows a borderless dialog where the user picks AA_DokumentVerzeOchrannyPrvek_New_Input items for
 * a TDocument. On load, the document's current items are mirrored into the ctlOchrannePrvky
 * control. OK rebuilds the list from the checked boxes in its "gc_OchrannePrvky" container, writes
 * it back to the document and closes. Storno closes without changes, and errors are only logged.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace SyraLia.Skenovna2
{
    public class frmZajistovaciPrvky : Form
    {
        private const string _cMyClass = "frmZajistovaciPrvky.";

        private SOAP.AthenaConnector fAthenaConnector;
        private TDocument fDokument;
        private List<SOAP.AA_DokumentVerzeOchrannyPrvek_New_Input> fZajistovaciPrvkyList;
        private Point fWindowsPosition;

        private System.ComponentModel.IContainer components = null;
        private ctlOchrannePrvky ucOchrannePrvky;
        private Button btn_OK;
        private Button btn_Cancel;
        private DevExpress.XtraEditors.PanelControl panelControl1;

        public List<SOAP.AA_DokumentVerzeOchrannyPrvek_New_Input> ZajistovaciPrvkyList
        {
            get { return fZajistovaciPrvkyList; }
            set { fZajistovaciPrvkyList = value; }
        }

        public Point WindowsPosition
        {
            get { return fWindowsPosition; }
            set { fWindowsPosition = value; }
        }

        public frmZajistovaciPrvky(ConfigManager XmlConfig, TDocument Dokument)
        {
            InitializeComponent();
            fAthenaConnector = CtlSkenovna2.AthenaConnector;
            fDokument = Dokument;
            // The control gets the connector here, before Load runs, because the Load handler
            // looks up its child controls by name.
            ucOchrannePrvky.InitializeOchrannePrvky(fAthenaConnector);
        }

        private void frmZajistovaciPrvky_Load(object sender, EventArgs e)
        {
            try
            {
                // Makes room for the buttons under the control; with the designer height of 55 the
                // form becomes 90 high.
                this.Height = ucOchrannePrvky.Height + 35;
                if ((fDokument.ZajistovaciPrvky != null) && (fDokument.ZajistovaciPrvky.Length > 0))
                {
                    // Each type ID is the name of its checkbox and, with "txt_" in front, of its
                    // text box. An unknown ID gives a null control, and the throw skips the
                    // remaining items and the Location assignment.
                    foreach (SOAP.AA_DokumentVerzeOchrannyPrvek_New_Input prvek in fDokument.ZajistovaciPrvky)
                    {
                        ((CheckBox)ucOchrannePrvky.Controls["gc_OchrannePrvky"].Controls[prvek.ID_DokumentVerzeOchrannyPrvekTyp]).Checked = true;
                        if (prvek.Popis != null)
                            ((TextBox)ucOchrannePrvky.Controls["gc_OchrannePrvky"].Controls["txt_" + prvek.ID_DokumentVerzeOchrannyPrvekTyp]).Text = prvek.Popis;
                    }
                }

                // Callers set WindowsPosition before showing the form; left unset it is (0,0).
                Location = fWindowsPosition;
            }
            catch (Exception exc)
            {
                Utils.LogWrite(exc.Message, _cMyClass + "frmZajistovaciPrvky_Load");
            }
        }

        private void btn_OK_Click(object sender, EventArgs e)
        {
            try
            {
                // A fresh list each time, so the previous selection is replaced, not merged.
                fZajistovaciPrvkyList = new List<SOAP.AA_DokumentVerzeOchrannyPrvek_New_Input>();

                Control.ControlCollection controlCollection = ucOchrannePrvky.Controls["gc_OchrannePrvky"].Controls;

                foreach (Control _control in controlCollection)
                {
                    // This is an exact type match, so text boxes and other controls are passed
                    // over.
                    if (_control.GetType() == typeof(CheckBox) && ((CheckBox)_control).Checked)
                    {
                        SOAP.AA_DokumentVerzeOchrannyPrvekTyp_All_Output_Item prvek = (SOAP.AA_DokumentVerzeOchrannyPrvekTyp_All_Output_Item)((CheckBox)_control).Tag;

                        SOAP.AA_DokumentVerzeOchrannyPrvek_New_Input data = new SOAP.AA_DokumentVerzeOchrannyPrvek_New_Input();

                        data.ID_DokumentVerzeOchrannyPrvekTyp = prvek.ID;

                        // Popis is read only when the type allows a description; otherwise it
                        // stays unset.
                        if (prvek.JePopis)
                        {
                            TextBox popis = (TextBox)controlCollection["txt_" + prvek.ID];
                            data.Popis = popis.Text;
                        }

                        fZajistovaciPrvkyList.Add(data);
                    }
                }

                // The document changes only after the whole loop succeeds; on an exception the
                // form stays open and the old array is kept.
                fDokument.ZajistovaciPrvky = fZajistovaciPrvkyList.ToArray();

                Close();
            }
            catch (Exception exc)
            {
                Utils.LogWrite(exc.Message, _cMyClass + "btn_OK_Click");
            }
        }

        /// <summary>
        /// Also the form's CancelButton, so Escape leaves the document untouched too.
        /// </summary>
        private void btn_Cancel_Click(object sender, EventArgs e)
        {
            Close();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// The form has no border or title bar, so WindowsPosition alone decides where it appears.
        /// </summary>
        private void InitializeComponent()
        {
            this.ucOchrannePrvky = new ctlOchrannePrvky();
            this.btn_OK = new Button();
            this.btn_Cancel = new Button();
            this.panelControl1 = new DevExpress.XtraEditors.PanelControl();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).BeginInit();
            this.panelControl1.SuspendLayout();
            this.SuspendLayout();
            // 
            // ucOchrannePrvky
            // 
            this.ucOchrannePrvky.Dock = DockStyle.Top;
            this.ucOchrannePrvky.Location = new Point(2, 2);
            this.ucOchrannePrvky.Name = "ucOchrannePrvky";
            this.ucOchrannePrvky.Size = new Size(253, 55);
            this.ucOchrannePrvky.TabIndex = 0;
            // 
            // btn_OK
            // 
            this.btn_OK.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.btn_OK.Location = new Point(100, 61);
            this.btn_OK.Name = "btn_OK";
            this.btn_OK.Size = new Size(75, 23);
            this.btn_OK.TabIndex = 1;
            this.btn_OK.Text = "OK";
            this.btn_OK.UseVisualStyleBackColor = true;
            this.btn_OK.Click += new EventHandler(this.btn_OK_Click);
            // 
            // btn_Cancel
            // 
            this.btn_Cancel.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.btn_Cancel.Location = new Point(177, 61);
            this.btn_Cancel.Name = "btn_Cancel";
            this.btn_Cancel.Size = new Size(75, 23);
            this.btn_Cancel.TabIndex = 2;
            this.btn_Cancel.Text = "Storno";
            this.btn_Cancel.UseVisualStyleBackColor = true;
            this.btn_Cancel.Click += new EventHandler(this.btn_Cancel_Click);
            // 
            // panelControl1
            // 
            this.panelControl1.Controls.Add(this.btn_OK);
            this.panelControl1.Controls.Add(this.ucOchrannePrvky);
            this.panelControl1.Controls.Add(this.btn_Cancel);
            this.panelControl1.Dock = DockStyle.Fill;
            this.panelControl1.Location = new Point(0, 0);
            this.panelControl1.Name = "panelControl1";
            this.panelControl1.Size = new Size(257, 89);
            this.panelControl1.TabIndex = 3;
            // 
            // frmZajistovaciPrvky
            // 
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.CancelButton = this.btn_Cancel;
            this.ClientSize = new Size(257, 89);
            this.Controls.Add(this.panelControl1);
            this.FormBorderStyle = FormBorderStyle.None;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmZajistovaciPrvky";
            this.Text = "Nastavit zajišťovací prvky";
            this.Load += new EventHandler(this.frmZajistovaciPrvky_Load);
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).EndInit();
            this.panelControl1.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }
}
