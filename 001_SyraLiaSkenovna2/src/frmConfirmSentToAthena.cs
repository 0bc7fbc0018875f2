using System;
using System.Windows.Forms;

namespace SyraLia.Skenovna2
{
    public partial class frmConfirmSentToAthena : Form
    {
        public bool checkedIgnore;

        public frmConfirmSentToAthena(string message)
        {
            InitializeComponent();
            textLabel.Text = message;
        }

        /// <summary>
        /// Handles the Click event of the btnOK control.
        /// </summary>
        /// <param name="sender">Source of the event.</param>
        /// <param name="e">Object that contains the event data.</param>
        private void btnOK_Click(object sender, EventArgs e)
        {
            // Only the OK button records the choice. Closing the window any other way leaves
            // checkedIgnore false.
            checkedIgnore = chkOption.Checked;
            // Setting DialogResult closes the modal dialog.
            this.DialogResult = System.Windows.Forms.DialogResult.OK;
        }
    }
}
