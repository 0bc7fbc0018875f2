namespace SyraLia.Skenovna2
{
    partial class frmAddBarCode
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmAddBarCode));
            this.btnOK = new System.Windows.Forms.Button();
            this.btnStorno = new System.Windows.Forms.Button();
            this.tbBarCode = new System.Windows.Forms.TextBox();
            this.gc_BarCode = new DevExpress.XtraEditors.GroupControl();
            ((System.ComponentModel.ISupportInitialize)(this.gc_BarCode)).BeginInit();
            this.gc_BarCode.SuspendLayout();
            this.SuspendLayout();
            // 
            // btnOK
            // 
            this.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnOK.Location = new System.Drawing.Point(115, 48);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(65, 23);
            this.btnOK.TabIndex = 1;
            this.btnOK.Text = "OK";
            this.btnOK.UseVisualStyleBackColor = true;
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // btnStorno
            // 
            this.btnStorno.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnStorno.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnStorno.Location = new System.Drawing.Point(185, 48);
            this.btnStorno.Name = "btnStorno";
            this.btnStorno.Size = new System.Drawing.Size(65, 23);
            this.btnStorno.TabIndex = 2;
            this.btnStorno.Text = "Storno";
            this.btnStorno.UseVisualStyleBackColor = true;
            this.btnStorno.Click += new System.EventHandler(this.btnStorno_Click);
            // 
            // tbBarCode
            // 
            this.tbBarCode.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.tbBarCode.Location = new System.Drawing.Point(5, 24);
            this.tbBarCode.MaxLength = 15;
            this.tbBarCode.Name = "tbBarCode";
            this.tbBarCode.Size = new System.Drawing.Size(245, 20);
            this.tbBarCode.TabIndex = 0;
            this.tbBarCode.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.tbBarCode_KeyPress);
            // 
            // gc_BarCode
            // 
            this.gc_BarCode.Controls.Add(this.tbBarCode);
            this.gc_BarCode.Controls.Add(this.btnOK);
            this.gc_BarCode.Controls.Add(this.btnStorno);
            this.gc_BarCode.Location = new System.Drawing.Point(2, 2);
            this.gc_BarCode.Name = "gc_BarCode";
            this.gc_BarCode.Size = new System.Drawing.Size(255, 75);
            this.gc_BarCode.TabIndex = 4;
            this.gc_BarCode.Text = "Čárový kód";
            // 
            // frmAddBarCode
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnStorno;
            this.ClientSize = new System.Drawing.Size(260, 80);
            this.Controls.Add(this.gc_BarCode);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmAddBarCode";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Nový dokument";
            ((System.ComponentModel.ISupportInitialize)(this.gc_BarCode)).EndInit();
            this.gc_BarCode.ResumeLayout(false);
            this.gc_BarCode.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.Button btnStorno;
        private System.Windows.Forms.TextBox tbBarCode;
        private DevExpress.XtraEditors.GroupControl gc_BarCode;
    }
}
