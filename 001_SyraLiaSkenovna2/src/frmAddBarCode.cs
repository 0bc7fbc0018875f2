/*
 * Dialog that asks for the barcode of a new document in the given batch. NewBarCode runs from OK
 * or Enter and normalises the text through Utils.ControlBarCode, treating an empty result as a bad
 * format. On success it stores the code in BarCode and closes. Storno and Escape close with
 * BarCode empty. After the form closes, the caller reads BarCode and existuje.
 */
using System;
using System.Windows.Forms;

namespace SyraLia.Skenovna2
{
    /// <summary>
    ///     Formulář pro zadání čárového kódu
    /// </summary>
    public partial class frmAddBarCode : Form
    {
        //systémové proměnné
        private const string _cMyClass = "frmAddBarCode."; // konstanta pro identifikaci třídy v chybové hlášce 
        /// <summary>
        /// Set to true when a document in the batch already has the normalised barcode as its name;
        /// nothing here sets it back to false.
        /// </summary>
        public bool existuje;
        private TBatch fBatch;

        /// <summary>
        ///     Navrácený čárový kód
        /// </summary>
        public string BarCode = "";

        /// <summary>
        ///     Konstruktor
        /// </summary>
        /// <param name="Batch">Dávka, ve které bude vytvořen dokument</param>
        public frmAddBarCode(TBatch Batch)
        {
            InitializeComponent();
            fBatch = Batch;
            Text = string.Format("Nový {0}", Utils.Lokalizace("Dokument", "Dokument").ToLower());
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            NewBarCode();
        }

        /// <summary>
        ///     Vytvoření nového dokumentu
        /// </summary>
        private void NewBarCode()
        {
            try
            {
                if (tbBarCode.Text.Trim() == "")
                {
                    MessageBox.Show("Zadejte prosím čárový kód!", "Informace", MessageBoxButtons.OK,
                                    MessageBoxIcon.Information);
                }
                else
                {
                    string _sBarCode = Utils.ControlBarCode(tbBarCode.Text);
                    // Batch documents are compared by Name, and this check runs before the format
                    // check.
                    foreach (TDocument document in fBatch.Children)
                        if (document.Name == _sBarCode)
                            existuje = true;
                    // An empty string from ControlBarCode means the input was rejected.
                    if (_sBarCode != string.Empty)
                    {
                        BarCode = _sBarCode;
                        Close();
                    }
                    else
                    {
                        MessageBox.Show("Čárový kód je ve špatném formátu!", "Varování", MessageBoxButtons.OK,
                                        MessageBoxIcon.Warning);
                        tbBarCode.Focus();
                    }
                }
            }
            catch (Exception _e)
            {
                // The error is logged with the class prefix and the dialog stays open.
                Utils.LogWrite(_e.Message, _cMyClass + "NewBarCode");
            }
        }

        private void tbBarCode_KeyPress(object sender, KeyPressEventArgs e)
        {
            if (e.KeyChar == '\r') NewBarCode();
            if (e.KeyChar == (char)Keys.Escape)
            {
                // Cancelling leaves BarCode empty, the same value it holds before any code is
                // accepted.
                BarCode = "";
                Close();
            }
        }

        private void btnStorno_Click(object sender, EventArgs e)
        {
            BarCode = "";
            Close();
        }
    }
}
