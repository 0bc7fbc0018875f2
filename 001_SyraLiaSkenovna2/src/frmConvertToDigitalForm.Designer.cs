namespace SyraLia.Skenovna2
{
	partial class frmConvertToDigitalForm
	{
		private System.ComponentModel.IContainer components = null;

		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		#region Windows Form Designer generated code

		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmConvertToDigitalForm));
			this.pan_Vlastnosti = new DevExpress.XtraEditors.PanelControl();
			this.pan_PoceListu = new System.Windows.Forms.Panel();
			this.txt_PocetListu = new System.Windows.Forms.TextBox();
			this.lbl_PocetListu = new System.Windows.Forms.Label();
			this.pan_Obsah = new System.Windows.Forms.Panel();
			this.txt_Obsah = new System.Windows.Forms.TextBox();
			this.lbl_Obsah = new System.Windows.Forms.Label();
			this.pan_Dokument = new System.Windows.Forms.Panel();
			this.txt_Dokument = new System.Windows.Forms.TextBox();
			this.lbl_Dokument = new System.Windows.Forms.Label();
			this.pan_Zpusob = new System.Windows.Forms.Panel();
			this.cmb_Zpusob = new System.Windows.Forms.ComboBox();
			this.lbl_Zpusob = new System.Windows.Forms.Label();
			this.pan_BarCode = new System.Windows.Forms.Panel();
			this.txt_BarCode = new System.Windows.Forms.TextBox();
			this.lbl_BarCode = new System.Windows.Forms.Label();
			this.pan_PisemnostEC = new System.Windows.Forms.Panel();
			this.txt_PisemnostEC = new System.Windows.Forms.TextBox();
			this.lbl_PisemnostEC = new System.Windows.Forms.Label();
			this.btn_OK = new System.Windows.Forms.Button();
			this.btn_Cancel = new System.Windows.Forms.Button();
			this.ucOchrannePrvky = new ctlOchrannePrvky();
			this.toolTipCToDF = new System.Windows.Forms.ToolTip(this.components);
			((System.ComponentModel.ISupportInitialize)(this.pan_Vlastnosti)).BeginInit();
			this.pan_Vlastnosti.SuspendLayout();
			this.pan_PoceListu.SuspendLayout();
			this.pan_Obsah.SuspendLayout();
			this.pan_Dokument.SuspendLayout();
			this.pan_Zpusob.SuspendLayout();
			this.pan_BarCode.SuspendLayout();
			this.pan_PisemnostEC.SuspendLayout();
			this.SuspendLayout();
			// 
			// pan_Vlastnosti
			// 
			this.pan_Vlastnosti.Controls.Add(this.pan_PoceListu);
			this.pan_Vlastnosti.Controls.Add(this.pan_Obsah);
			this.pan_Vlastnosti.Controls.Add(this.pan_Dokument);
			this.pan_Vlastnosti.Controls.Add(this.pan_Zpusob);
			this.pan_Vlastnosti.Controls.Add(this.pan_BarCode);
			this.pan_Vlastnosti.Controls.Add(this.pan_PisemnostEC);
			this.pan_Vlastnosti.Location = new System.Drawing.Point(2, 2);
			this.pan_Vlastnosti.Name = "pan_Vlastnosti";
			this.pan_Vlastnosti.Size = new System.Drawing.Size(353, 144);
			this.pan_Vlastnosti.TabIndex = 0;
			// 
			// pan_PoceListu
			// 
			this.pan_PoceListu.Controls.Add(this.txt_PocetListu);
			this.pan_PoceListu.Controls.Add(this.lbl_PocetListu);
			this.pan_PoceListu.Dock = System.Windows.Forms.DockStyle.Top;
			this.pan_PoceListu.Location = new System.Drawing.Point(2, 119);
			this.pan_PoceListu.Name = "pan_PoceListu";
			this.pan_PoceListu.Size = new System.Drawing.Size(349, 23);
			this.pan_PoceListu.TabIndex = 5;
			// 
			// txt_PocetListu
			// 
			this.txt_PocetListu.Location = new System.Drawing.Point(89, 2);
			this.txt_PocetListu.MaxLength = 8;
			this.txt_PocetListu.Name = "txt_PocetListu";
			this.txt_PocetListu.Size = new System.Drawing.Size(254, 20);
			this.txt_PocetListu.TabIndex = 1;
			this.txt_PocetListu.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txt_PocetListu_KeyPress);
			// 
			// lbl_PocetListu
			// 
			this.lbl_PocetListu.AutoSize = true;
			this.lbl_PocetListu.Location = new System.Drawing.Point(3, 5);
			this.lbl_PocetListu.Name = "lbl_PocetListu";
			this.lbl_PocetListu.Size = new System.Drawing.Size(59, 13);
			this.lbl_PocetListu.TabIndex = 0;
			this.lbl_PocetListu.Text = "Počet listů:";
			// 
			// pan_Obsah
			// 
			this.pan_Obsah.Controls.Add(this.txt_Obsah);
			this.pan_Obsah.Controls.Add(this.lbl_Obsah);
			this.pan_Obsah.Dock = System.Windows.Forms.DockStyle.Top;
			this.pan_Obsah.Location = new System.Drawing.Point(2, 96);
			this.pan_Obsah.Name = "pan_Obsah";
			this.pan_Obsah.Size = new System.Drawing.Size(349, 23);
			this.pan_Obsah.TabIndex = 4;
			// 
			// txt_Obsah
			// 
			this.txt_Obsah.Location = new System.Drawing.Point(89, 2);
			this.txt_Obsah.Name = "txt_Obsah";
			this.txt_Obsah.Size = new System.Drawing.Size(254, 20);
			this.txt_Obsah.TabIndex = 1;
			// 
			// lbl_Obsah
			// 
			this.lbl_Obsah.AutoSize = true;
			this.lbl_Obsah.Location = new System.Drawing.Point(3, 5);
			this.lbl_Obsah.Name = "lbl_Obsah";
			this.lbl_Obsah.Size = new System.Drawing.Size(41, 13);
			this.lbl_Obsah.TabIndex = 0;
			this.lbl_Obsah.Text = "Obsah:";
			// 
			// pan_Dokument
			// 
			this.pan_Dokument.Controls.Add(this.txt_Dokument);
			this.pan_Dokument.Controls.Add(this.lbl_Dokument);
			this.pan_Dokument.Dock = System.Windows.Forms.DockStyle.Top;
			this.pan_Dokument.Location = new System.Drawing.Point(2, 73);
			this.pan_Dokument.Name = "pan_Dokument";
			this.pan_Dokument.Size = new System.Drawing.Size(349, 23);
			this.pan_Dokument.TabIndex = 3;
			// 
			// txt_Dokument
			// 
			this.txt_Dokument.Location = new System.Drawing.Point(89, 2);
			this.txt_Dokument.Name = "txt_Dokument";
			this.txt_Dokument.ReadOnly = true;
			this.txt_Dokument.Size = new System.Drawing.Size(254, 20);
			this.txt_Dokument.TabIndex = 1;
			// 
			// lbl_Dokument
			// 
			this.lbl_Dokument.AutoSize = true;
			this.lbl_Dokument.Location = new System.Drawing.Point(3, 5);
			this.lbl_Dokument.Name = "lbl_Dokument";
			this.lbl_Dokument.Size = new System.Drawing.Size(59, 13);
			this.lbl_Dokument.TabIndex = 0;
			this.lbl_Dokument.Text = "Dokument:";
			// 
			// pan_Zpusob
			// 
			this.pan_Zpusob.Controls.Add(this.cmb_Zpusob);
			this.pan_Zpusob.Controls.Add(this.lbl_Zpusob);
			this.pan_Zpusob.Dock = System.Windows.Forms.DockStyle.Top;
			this.pan_Zpusob.Location = new System.Drawing.Point(2, 50);
			this.pan_Zpusob.Name = "pan_Zpusob";
			this.pan_Zpusob.Size = new System.Drawing.Size(349, 23);
			this.pan_Zpusob.TabIndex = 2;
			// 
			// cmb_Zpusob
			// 
			this.cmb_Zpusob.DisplayMember = "DisplayName";
			this.cmb_Zpusob.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmb_Zpusob.FormattingEnabled = true;
			this.cmb_Zpusob.Location = new System.Drawing.Point(89, 2);
			this.cmb_Zpusob.Name = "cmb_Zpusob";
			this.cmb_Zpusob.Size = new System.Drawing.Size(254, 21);
			this.cmb_Zpusob.TabIndex = 1;
			this.cmb_Zpusob.ValueMember = "DisplayName";
			// 
			// lbl_Zpusob
			// 
			this.lbl_Zpusob.AutoSize = true;
			this.lbl_Zpusob.Location = new System.Drawing.Point(3, 5);
			this.lbl_Zpusob.Name = "lbl_Zpusob";
			this.lbl_Zpusob.Size = new System.Drawing.Size(46, 13);
			this.lbl_Zpusob.TabIndex = 0;
			this.lbl_Zpusob.Text = "Způsob:";
			// 
			// pan_BarCode
			// 
			this.pan_BarCode.Controls.Add(this.txt_BarCode);
			this.pan_BarCode.Controls.Add(this.lbl_BarCode);
			this.pan_BarCode.Dock = System.Windows.Forms.DockStyle.Top;
			this.pan_BarCode.Location = new System.Drawing.Point(2, 27);
			this.pan_BarCode.Name = "pan_BarCode";
			this.pan_BarCode.Size = new System.Drawing.Size(349, 23);
			this.pan_BarCode.TabIndex = 1;
			// 
			// txt_BarCode
			// 
			this.txt_BarCode.Location = new System.Drawing.Point(89, 2);
			this.txt_BarCode.Name = "txt_BarCode";
			this.txt_BarCode.ReadOnly = true;
			this.txt_BarCode.Size = new System.Drawing.Size(254, 20);
			this.txt_BarCode.TabIndex = 1;
			// 
			// lbl_BarCode
			// 
			this.lbl_BarCode.AutoSize = true;
			this.lbl_BarCode.Location = new System.Drawing.Point(3, 5);
			this.lbl_BarCode.Name = "lbl_BarCode";
			this.lbl_BarCode.Size = new System.Drawing.Size(64, 13);
			this.lbl_BarCode.TabIndex = 0;
			this.lbl_BarCode.Text = "Čárový kód:";
			// 
			// pan_PisemnostEC
			// 
			this.pan_PisemnostEC.Controls.Add(this.txt_PisemnostEC);
			this.pan_PisemnostEC.Controls.Add(this.lbl_PisemnostEC);
			this.pan_PisemnostEC.Dock = System.Windows.Forms.DockStyle.Top;
			this.pan_PisemnostEC.Location = new System.Drawing.Point(2, 2);
			this.pan_PisemnostEC.Name = "pan_PisemnostEC";
			this.pan_PisemnostEC.Size = new System.Drawing.Size(349, 25);
			this.pan_PisemnostEC.TabIndex = 0;
			// 
			// txt_PisemnostEC
			// 
			this.txt_PisemnostEC.Location = new System.Drawing.Point(89, 4);
			this.txt_PisemnostEC.Name = "txt_PisemnostEC";
			this.txt_PisemnostEC.ReadOnly = true;
			this.txt_PisemnostEC.Size = new System.Drawing.Size(254, 20);
			this.txt_PisemnostEC.TabIndex = 1;
			// 
			// lbl_PisemnostEC
			// 
			this.lbl_PisemnostEC.AutoSize = true;
			this.lbl_PisemnostEC.Location = new System.Drawing.Point(3, 7);
			this.lbl_PisemnostEC.Name = "lbl_PisemnostEC";
			this.lbl_PisemnostEC.Size = new System.Drawing.Size(85, 13);
			this.lbl_PisemnostEC.TabIndex = 0;
			this.lbl_PisemnostEC.Text = "Evidenční číslo:";
			// 
			// btn_OK
			// 
			this.btn_OK.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.btn_OK.Location = new System.Drawing.Point(198, 196);
			this.btn_OK.Name = "btn_OK";
			this.btn_OK.Size = new System.Drawing.Size(75, 23);
			this.btn_OK.TabIndex = 8;
			this.btn_OK.Text = "OK";
			this.btn_OK.UseVisualStyleBackColor = true;
			this.btn_OK.Click += new System.EventHandler(this.btn_OK_Click);
			// 
			// btn_Cancel
			// 
			this.btn_Cancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.btn_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.btn_Cancel.Location = new System.Drawing.Point(274, 196);
			this.btn_Cancel.Name = "btn_Cancel";
			this.btn_Cancel.Size = new System.Drawing.Size(75, 23);
			this.btn_Cancel.TabIndex = 9;
			this.btn_Cancel.Text = "Storno";
			this.btn_Cancel.UseVisualStyleBackColor = true;
			this.btn_Cancel.Click += new System.EventHandler(this.btn_Cancel_Click);
			// 
			// ucOchrannePrvky
			// 
			this.ucOchrannePrvky.Location = new System.Drawing.Point(2, 149);
			this.ucOchrannePrvky.Name = "ucOchrannePrvky";
			this.ucOchrannePrvky.Size = new System.Drawing.Size(353, 43);
			this.ucOchrannePrvky.TabIndex = 7;
			// 
			// frmConvertToDigitalForm
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.CancelButton = this.btn_Cancel;
			this.ClientSize = new System.Drawing.Size(357, 224);
			this.Controls.Add(this.btn_Cancel);
			this.Controls.Add(this.btn_OK);
			this.Controls.Add(this.ucOchrannePrvky);
			this.Controls.Add(this.pan_Vlastnosti);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "frmConvertToDigitalForm";
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "Převod z analogové do elektronické formy";
			this.Load += new System.EventHandler(this.frmConvertToDigitalForm_Load);
			((System.ComponentModel.ISupportInitialize)(this.pan_Vlastnosti)).EndInit();
			this.pan_Vlastnosti.ResumeLayout(false);
			this.pan_PoceListu.ResumeLayout(false);
			this.pan_PoceListu.PerformLayout();
			this.pan_Obsah.ResumeLayout(false);
			this.pan_Obsah.PerformLayout();
			this.pan_Dokument.ResumeLayout(false);
			this.pan_Dokument.PerformLayout();
			this.pan_Zpusob.ResumeLayout(false);
			this.pan_Zpusob.PerformLayout();
			this.pan_BarCode.ResumeLayout(false);
			this.pan_BarCode.PerformLayout();
			this.pan_PisemnostEC.ResumeLayout(false);
			this.pan_PisemnostEC.PerformLayout();
			this.ResumeLayout(false);
		}

		#endregion

		private System.Windows.Forms.Timer timer1;
		private DevExpress.XtraEditors.PanelControl pan_Vlastnosti;
		private System.Windows.Forms.Label lbl_Dokument;
		private ctlOchrannePrvky ucOchrannePrvky;
		private System.Windows.Forms.Button btn_OK;
		private System.Windows.Forms.Button btn_Cancel;
		private System.Windows.Forms.Label lbl_Obsah;
		private System.Windows.Forms.TextBox txt_Dokument;
		private System.Windows.Forms.TextBox txt_PocetListu;
		private System.Windows.Forms.Label lbl_PocetListu;
		private System.Windows.Forms.TextBox txt_Obsah;
		private System.Windows.Forms.TextBox txt_BarCode;
		private System.Windows.Forms.Label lbl_BarCode;
		private System.Windows.Forms.TextBox txt_PisemnostEC;
		private System.Windows.Forms.Label lbl_PisemnostEC;
		private System.Windows.Forms.Panel pan_Zpusob;
		private System.Windows.Forms.Panel pan_BarCode;
		private System.Windows.Forms.Panel pan_PisemnostEC;
		private System.Windows.Forms.Label lbl_Zpusob;
		private System.Windows.Forms.ComboBox cmb_Zpusob;
		private System.Windows.Forms.Panel pan_PoceListu;
		private System.Windows.Forms.Panel pan_Obsah;
		private System.Windows.Forms.Panel pan_Dokument;
		private System.Windows.Forms.ToolTip toolTipCToDF;
	}
}
