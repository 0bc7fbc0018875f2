namespace SyraLia.Skenovna2.Settings
{
    partial class ucScannerImport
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

        #region Component Designer generated code

        private void InitializeComponent()
        {
            this.lblImportQuality = new DevExpress.XtraEditors.LabelControl();
            this.lblImportType = new DevExpress.XtraEditors.LabelControl();
            this.panComboImportTyp = new DevExpress.XtraEditors.PanelControl();
            this.cmbImportType = new System.Windows.Forms.ComboBox();
            this.panComboImportQuality = new DevExpress.XtraEditors.PanelControl();
            this.cmbImportQuality = new System.Windows.Forms.ComboBox();
            this.txtLocalPath = new DevExpress.XtraEditors.TextEdit();
            this.lblLocalPath = new DevExpress.XtraEditors.LabelControl();
            this.btnSetLocalStorage = new DevExpress.XtraEditors.SimpleButton();
            this.cbDeleteFile = new System.Windows.Forms.CheckBox();
            ((System.ComponentModel.ISupportInitialize)(this.panComboImportTyp)).BeginInit();
            this.panComboImportTyp.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.panComboImportQuality)).BeginInit();
            this.panComboImportQuality.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtLocalPath.Properties)).BeginInit();
            this.SuspendLayout();
            // 
            // lblImportQuality
            // 
            this.lblImportQuality.Location = new System.Drawing.Point(16, 41);
            this.lblImportQuality.Name = "lblImportQuality";
            this.lblImportQuality.Size = new System.Drawing.Size(58, 13);
            this.lblImportQuality.TabIndex = 8;
            this.lblImportQuality.Text = "Kvalita PDF:";
            // 
            // lblImportType
            // 
            this.lblImportType.Location = new System.Drawing.Point(16, 8);
            this.lblImportType.Name = "lblImportType";
            this.lblImportType.Size = new System.Drawing.Size(38, 13);
            this.lblImportType.TabIndex = 6;
            this.lblImportType.Text = "Soubor:";
            // 
            // panComboImportTyp
            // 
            this.panComboImportTyp.Controls.Add(this.cmbImportType);
            this.panComboImportTyp.Location = new System.Drawing.Point(106, 2);
            this.panComboImportTyp.Name = "panComboImportTyp";
            this.panComboImportTyp.Size = new System.Drawing.Size(236, 23);
            this.panComboImportTyp.TabIndex = 11;
            // 
            // cmbImportType
            // 
            this.cmbImportType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbImportType.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.cmbImportType.FormattingEnabled = true;
            this.cmbImportType.Location = new System.Drawing.Point(1, 1);
            this.cmbImportType.Name = "cmbImportType";
            this.cmbImportType.Size = new System.Drawing.Size(234, 21);
            this.cmbImportType.TabIndex = 6;
            this.cmbImportType.SelectedIndexChanged += new System.EventHandler(this.cmbImportType_SelectedIndexChanged);
            // 
            // panComboImportQuality
            // 
            this.panComboImportQuality.Controls.Add(this.cmbImportQuality);
            this.panComboImportQuality.Location = new System.Drawing.Point(106, 36);
            this.panComboImportQuality.Name = "panComboImportQuality";
            this.panComboImportQuality.Size = new System.Drawing.Size(236, 23);
            this.panComboImportQuality.TabIndex = 12;
            // 
            // cmbImportQuality
            // 
            this.cmbImportQuality.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbImportQuality.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.cmbImportQuality.FormattingEnabled = true;
            this.cmbImportQuality.Location = new System.Drawing.Point(1, 1);
            this.cmbImportQuality.Name = "cmbImportQuality";
            this.cmbImportQuality.Size = new System.Drawing.Size(234, 21);
            this.cmbImportQuality.TabIndex = 6;
            this.cmbImportQuality.SelectedIndexChanged += new System.EventHandler(this.cmbImportQuality_SelectedIndexChanged);
            // 
            // txtLocalPath
            // 
            this.txtLocalPath.Location = new System.Drawing.Point(106, 72);
            this.txtLocalPath.Name = "txtLocalPath";
            this.txtLocalPath.Size = new System.Drawing.Size(212, 20);
            this.txtLocalPath.TabIndex = 14;
            this.txtLocalPath.EditValueChanged += new System.EventHandler(this.txtLocalPath_EditValueChanged);
            // 
            // lblLocalPath
            // 
            this.lblLocalPath.Location = new System.Drawing.Point(16, 74);
            this.lblLocalPath.Name = "lblLocalPath";
            this.lblLocalPath.Size = new System.Drawing.Size(86, 13);
            this.lblLocalPath.TabIndex = 13;
            this.lblLocalPath.Text = "Sledované složky:";
            // 
            // btnSetLocalStorage
            // 
            this.btnSetLocalStorage.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat;
            this.btnSetLocalStorage.Location = new System.Drawing.Point(320, 71);
            this.btnSetLocalStorage.Name = "btnSetLocalStorage";
            this.btnSetLocalStorage.Size = new System.Drawing.Size(22, 22);
            this.btnSetLocalStorage.TabIndex = 15;
            this.btnSetLocalStorage.Text = "...";
            this.btnSetLocalStorage.Click += new System.EventHandler(this.btnSetLocalStorage_Click);
            // 
            // cbDeleteFile
            // 
            this.cbDeleteFile.AutoSize = true;
            this.cbDeleteFile.Location = new System.Drawing.Point(106, 98);
            this.cbDeleteFile.Name = "cbDeleteFile";
            this.cbDeleteFile.Size = new System.Drawing.Size(168, 17);
            this.cbDeleteFile.TabIndex = 17;
            this.cbDeleteFile.Text = "Smazat soubor po zpracování";
            this.cbDeleteFile.UseVisualStyleBackColor = true;
            this.cbDeleteFile.CheckedChanged += new System.EventHandler(this.cbDeleteFile_CheckedChanged);
            this.cbDeleteFile.CheckStateChanged += new System.EventHandler(this.cbDeleteFile_CheckedChanged);
            // 
            // ucScannerImport
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.cbDeleteFile);
            this.Controls.Add(this.txtLocalPath);
            this.Controls.Add(this.lblLocalPath);
            this.Controls.Add(this.btnSetLocalStorage);
            this.Controls.Add(this.panComboImportQuality);
            this.Controls.Add(this.panComboImportTyp);
            this.Controls.Add(this.lblImportQuality);
            this.Controls.Add(this.lblImportType);
            this.Name = "ucScannerImport";
            this.Size = new System.Drawing.Size(354, 126);
            ((System.ComponentModel.ISupportInitialize)(this.panComboImportTyp)).EndInit();
            this.panComboImportTyp.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.panComboImportQuality)).EndInit();
            this.panComboImportQuality.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.txtLocalPath.Properties)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion

        private DevExpress.XtraEditors.LabelControl lblImportQuality;
        private DevExpress.XtraEditors.LabelControl lblImportType;
        private DevExpress.XtraEditors.PanelControl panComboImportTyp;
        private System.Windows.Forms.ComboBox cmbImportType;
        private DevExpress.XtraEditors.PanelControl panComboImportQuality;
        private System.Windows.Forms.ComboBox cmbImportQuality;
        private DevExpress.XtraEditors.TextEdit txtLocalPath;
        private DevExpress.XtraEditors.LabelControl lblLocalPath;
        private DevExpress.XtraEditors.SimpleButton btnSetLocalStorage;
        private System.Windows.Forms.CheckBox cbDeleteFile;
    }
}
