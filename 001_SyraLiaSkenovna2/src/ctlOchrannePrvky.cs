/*
 * Builds a column of checkboxes inside the group box, one for each protective element type
 * returned by the Athena connector. InitializeOchrannePrvky must be called after the constructor
 * to create them. Types flagged JePopis also get a disabled textbox beside their checkbox, and
 * CheckBox_CheckedChanged turns that textbox on and off by matching names.
 */
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.DXErrorProvider;
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using SyraLia.Skenovna2.SOAP;
using DevExpress.XtraEditors.Controls;

namespace SyraLia.Skenovna2
{
    public partial class ctlOchrannePrvky : UserControl
    {
        AthenaConnector fAthena;

        public ctlOchrannePrvky()
        {
            InitializeComponent();
        }

        public void InitializeOchrannePrvky(AthenaConnector AhtenaConnector)
        {
            try
            {
                this.fAthena = AhtenaConnector;

                // Rows start 25 px down, below the group caption, and move 21 px per type. For
                // example, three types sit at 25, 46 and 67, which leaves y at 88 and sets the
                // control height to 91.
                int y = 25;
                foreach (AA_DokumentVerzeOchrannyPrvekTyp_All_Output_Item typOchranyPrvky in this.fAthena.AA_DokumentVerzeOchrannyPrvekTyp_All(new AA_DokumentVerzeOchrannyPrvekTyp_All_Input()).DokumentVerzeOchrannyPrvekTyp_Col)
                {
                    CheckBox checkbox = new CheckBox();
                    checkbox.Location = new System.Drawing.Point(10, y);
                    // The checkbox name is the type ID, and the handler builds the textbox name
                    // "txt_" + ID from it.
                    checkbox.Name = typOchranyPrvky.ID;
                    checkbox.Text = typOchranyPrvky.DisplayName;
                    checkbox.TextAlign = ContentAlignment.MiddleLeft;
                    checkbox.AutoSize = true;
                    checkbox.Tag = typOchranyPrvky;
                    gc_OchrannePrvky.Controls.Add(checkbox);
                    if (typOchranyPrvky.JePopis)
                    {
                        Application.DoEvents();
                        checkbox.CheckedChanged += new EventHandler(CheckBox_CheckedChanged);
                        TextBox textbox = new TextBox();
                        textbox.Name = "txt_" + typOchranyPrvky.ID;
                        // The textbox starts at the auto-sized checkbox width plus 10 px and spans
                        // the group width minus that width and 20 px.
                        textbox.Location = new Point(checkbox.Width + 10, y - 2);
                        textbox.Size = new Size(gc_OchrannePrvky.Width - checkbox.Width - 20, 20);
                        textbox.Enabled = false;
                        checkbox.Tag = typOchranyPrvky;
                        textbox.BringToFront();
                        gc_OchrannePrvky.Controls.Add(textbox);
                    }
                    y = y + 21;
                }
                this.Height = y + 3;
            }
            catch (Exception e)
            {
                // The error is only logged, so rows added before the exception stay and the height
                // is left unchanged.
                Utils.LogWrite(e.Message, "InitializeOchrannePrvky");
            }
        }

        private void CheckBox_CheckedChanged(object sender, EventArgs e)
        {
            // The textbox is found by scanning every control in the group for the matching name,
            // since no reference to it is stored.
            foreach (Control f in gc_OchrannePrvky.Controls)
            {
                if (f.Name.Equals("txt_" + ((CheckBox)sender).Name))
                {
                    ((TextBox)f).Enabled = ((CheckBox)sender).Checked;
                }
            }
        }

    }
}
