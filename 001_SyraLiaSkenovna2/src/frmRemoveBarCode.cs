using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using DevExpress.XtraEditors;
using Bytescout.BarCodeReader;
using Aspose.BarCode;


namespace SyraLia.Skenovna2
{
    public class frmRemoveBarCode : System.Windows.Forms.Form
    {
        private const string _cMyClass = "frmRemoveBarCode.";
        /// <summary>
        /// The chosen target, read by the caller once the dialog closes; null after Storno,
        /// otherwise the last row that was resolved.
        /// </summary>
        public TDocument ToDocument;
        private TBatch fBatch;
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.ListBox listSeznamDokumentu;
        private System.Windows.Forms.Button btnPresunout;
        private System.Windows.Forms.Button btnStorno;
        private GroupControl gc_Dokumenty;

        public frmRemoveBarCode(TBatch batch, TDocument tDocument)
        {
            InitializeComponent();

            fBatch = batch;
            // The source document is left out so pages cannot be moved onto it. TDocument has no
            // equality operator, so this compares references.
            foreach (TDocument item in fBatch.Children)
                if (item != tDocument)
                    listSeznamDokumentu.Items.Add(item.Name);
            
        }

        private void btnPresunout_Click(System.Object sender, System.EventArgs e)
        {
            // Without a resolved row the button does nothing and the dialog stays open.
            if (ToDocument != null)
                DialogResult = System.Windows.Forms.DialogResult.OK;
        }

        private void btnStorno_Click(System.Object sender, System.EventArgs e)
        {
            // Clearing the target here means a cancelled dialog reports no document even if a row
            // was selected before.
            ToDocument = null;
            DialogResult = System.Windows.Forms.DialogResult.No;
        }

        private void listSeznamDokumentu_MouseDoubleClick(System.Object sender, MouseEventArgs e)
        {
            try
            {
                if (listSeznamDokumentu != null && listSeznamDokumentu.SelectedItem != null)
                {
                    // The list holds plain names, so the document is resolved again from the batch
                    // by that name string.
                    ToDocument = fBatch.GetDocumentByKey((string)listSeznamDokumentu.SelectedItem);
                    DialogResult = System.Windows.Forms.DialogResult.OK;
                }
            }
            catch (System.Exception ex)
            {
                Utils.LogWrite(ex.Message, "frmRemoveBarCode.listSeznamDokumentu_SelectedValueChanged");
            }

        }

        private void listSeznamDokumentu_SelectedValueChanged(System.Object sender, System.EventArgs e)
        {
            try
            {
                ToDocument = fBatch.GetDocumentByKey((string)listSeznamDokumentu.SelectedItem);
            }
            catch (System.Exception ex)
            {
                Utils.LogWrite(ex.Message, "frmRemoveBarCode.listSeznamDokumentu_SelectedValueChanged");
            }

        }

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

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmRemoveBarCode));
            this.listSeznamDokumentu = new System.Windows.Forms.ListBox();
            this.btnPresunout = new System.Windows.Forms.Button();
            this.btnStorno = new System.Windows.Forms.Button();
            this.gc_Dokumenty = new DevExpress.XtraEditors.GroupControl();
            ((System.ComponentModel.ISupportInitialize)(this.gc_Dokumenty)).BeginInit();
            this.gc_Dokumenty.SuspendLayout();
            this.SuspendLayout();
            // 
            // listSeznamDokumentu
            // 
            this.listSeznamDokumentu.FormattingEnabled = true;
            this.listSeznamDokumentu.Location = new System.Drawing.Point(2, 22);
            this.listSeznamDokumentu.Name = "listSeznamDokumentu";
            this.listSeznamDokumentu.Size = new System.Drawing.Size(156, 95);
            this.listSeznamDokumentu.TabIndex = 0;
            this.listSeznamDokumentu.SelectedValueChanged += new System.EventHandler(this.listSeznamDokumentu_SelectedValueChanged);
            this.listSeznamDokumentu.MouseDoubleClick += new System.Windows.Forms.MouseEventHandler(this.listSeznamDokumentu_MouseDoubleClick);
            // 
            // btnPresunout
            // 
            this.btnPresunout.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnPresunout.Location = new System.Drawing.Point(163, 26);
            this.btnPresunout.Name = "btnPresunout";
            this.btnPresunout.Size = new System.Drawing.Size(75, 36);
            this.btnPresunout.TabIndex = 1;
            this.btnPresunout.Text = "Přesunout\r\nstránky";
            this.btnPresunout.UseVisualStyleBackColor = true;
            this.btnPresunout.Click += new System.EventHandler(this.btnPresunout_Click);
            // 
            // btnStorno
            // 
            this.btnStorno.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnStorno.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnStorno.Location = new System.Drawing.Point(163, 65);
            this.btnStorno.Name = "btnStorno";
            this.btnStorno.Size = new System.Drawing.Size(75, 23);
            this.btnStorno.TabIndex = 2;
            this.btnStorno.Text = "Storno";
            this.btnStorno.UseVisualStyleBackColor = true;
            this.btnStorno.Click += new System.EventHandler(this.btnStorno_Click);
            // 
            // gc_Dokumenty
            // 
            this.gc_Dokumenty.Controls.Add(this.listSeznamDokumentu);
            this.gc_Dokumenty.Controls.Add(this.btnPresunout);
            this.gc_Dokumenty.Controls.Add(this.btnStorno);
            this.gc_Dokumenty.Location = new System.Drawing.Point(2, 2);
            this.gc_Dokumenty.Name = "gc_Dokumenty";
            this.gc_Dokumenty.Size = new System.Drawing.Size(242, 119);
            this.gc_Dokumenty.TabIndex = 5;
            this.gc_Dokumenty.Text = "Dokumenty";
            // 
            // frmRemoveBarCode
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnStorno;
            this.ClientSize = new System.Drawing.Size(247, 123);
            this.Controls.Add(this.gc_Dokumenty);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmRemoveBarCode";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Zrušit čárový kód";
            ((System.ComponentModel.ISupportInitialize)(this.gc_Dokumenty)).EndInit();
            this.gc_Dokumenty.ResumeLayout(false);
            this.ResumeLayout(false);

        }

    }
}
