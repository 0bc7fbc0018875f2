namespace SyraLia.Skenovna2.Settings
{
    partial class ucReleaseKey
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

        private void InitializeComponent()
        {
            this.lblReleaseName = new DevExpress.XtraEditors.LabelControl();
            this.lblReleaseKey = new DevExpress.XtraEditors.LabelControl();
            this.lblReleaseClass = new DevExpress.XtraEditors.LabelControl();
            this.lblDocumentType = new DevExpress.XtraEditors.LabelControl();
            this.txtReleaseName = new DevExpress.XtraEditors.TextEdit();
            this.txtReleaseKey = new DevExpress.XtraEditors.TextEdit();
            this.txtReleaseClass = new DevExpress.XtraEditors.TextEdit();
            this.panComboReleaseClass = new DevExpress.XtraEditors.PanelControl();
            this.cmbReleaseClass = new System.Windows.Forms.ComboBox();
            this.panComboDocumentType = new DevExpress.XtraEditors.PanelControl();
            this.cmbDocumentType = new System.Windows.Forms.ComboBox();
            this.btnCancel = new DevExpress.XtraEditors.SimpleButton();
            this.btnOK = new DevExpress.XtraEditors.SimpleButton();
            this.btnDelete = new DevExpress.XtraEditors.SimpleButton();
            this.btnNew = new DevExpress.XtraEditors.SimpleButton();
            this.lblKomprese = new DevExpress.XtraEditors.LabelControl();
            this.panKomprese = new DevExpress.XtraEditors.PanelControl();
            this.cmbKomprese = new System.Windows.Forms.ComboBox();
            this.chb_DeleteAfterSave = new System.Windows.Forms.CheckBox();
            this.AthenaSetup = new ucReleaseAthenaSetup();
            this.panelControl1 = new DevExpress.XtraEditors.PanelControl();
            ((System.ComponentModel.ISupportInitialize)(this.txtReleaseName.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtReleaseKey.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtReleaseClass.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.panComboReleaseClass)).BeginInit();
            this.panComboReleaseClass.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.panComboDocumentType)).BeginInit();
            this.panComboDocumentType.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.panKomprese)).BeginInit();
            this.panKomprese.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).BeginInit();
            this.panelControl1.SuspendLayout();
            this.SuspendLayout();
            // 
            // lblReleaseName
            // 
            this.lblReleaseName.Location = new System.Drawing.Point(16, 22);
            this.lblReleaseName.Name = "lblReleaseName";
            this.lblReleaseName.Size = new System.Drawing.Size(76, 13);
            this.lblReleaseName.TabIndex = 0;
            this.lblReleaseName.Text = "Název výstupu:";
            // 
            // lblReleaseKey
            // 
            this.lblReleaseKey.Location = new System.Drawing.Point(16, 50);
            this.lblReleaseKey.Name = "lblReleaseKey";
            this.lblReleaseKey.Size = new System.Drawing.Size(55, 13);
            this.lblReleaseKey.TabIndex = 2;
            this.lblReleaseKey.Text = "Klíč výstup:";
            // 
            // lblReleaseClass
            // 
            this.lblReleaseClass.Location = new System.Drawing.Point(16, 79);
            this.lblReleaseClass.Name = "lblReleaseClass";
            this.lblReleaseClass.Size = new System.Drawing.Size(64, 13);
            this.lblReleaseClass.TabIndex = 4;
            this.lblReleaseClass.Text = "Použitá třída:";
            // 
            // lblDocumentType
            // 
            this.lblDocumentType.Location = new System.Drawing.Point(16, 110);
            this.lblDocumentType.Name = "lblDocumentType";
            this.lblDocumentType.Size = new System.Drawing.Size(80, 13);
            this.lblDocumentType.TabIndex = 6;
            this.lblDocumentType.Text = "Výstupní formát:";
            // 
            // txtReleaseName
            // 
            this.txtReleaseName.Location = new System.Drawing.Point(106, 19);
            this.txtReleaseName.Name = "txtReleaseName";
            this.txtReleaseName.Size = new System.Drawing.Size(235, 20);
            this.txtReleaseName.TabIndex = 1;
            // 
            // txtReleaseKey
            // 
            this.txtReleaseKey.Location = new System.Drawing.Point(106, 47);
            this.txtReleaseKey.Name = "txtReleaseKey";
            this.txtReleaseKey.Size = new System.Drawing.Size(234, 20);
            this.txtReleaseKey.TabIndex = 3;
            // 
            // txtReleaseClass
            // 
            this.txtReleaseClass.Location = new System.Drawing.Point(106, 75);
            this.txtReleaseClass.Name = "txtReleaseClass";
            this.txtReleaseClass.Size = new System.Drawing.Size(235, 20);
            this.txtReleaseClass.TabIndex = 2;
            // 
            // panComboReleaseClass
            // 
            this.panComboReleaseClass.Controls.Add(this.cmbReleaseClass);
            this.panComboReleaseClass.Location = new System.Drawing.Point(105, 75);
            this.panComboReleaseClass.Name = "panComboReleaseClass";
            this.panComboReleaseClass.Size = new System.Drawing.Size(236, 23);
            this.panComboReleaseClass.TabIndex = 5;
            // 
            // cmbReleaseClass
            // 
            this.cmbReleaseClass.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbReleaseClass.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.cmbReleaseClass.FormattingEnabled = true;
            this.cmbReleaseClass.Location = new System.Drawing.Point(1, 1);
            this.cmbReleaseClass.Name = "cmbReleaseClass";
            this.cmbReleaseClass.Size = new System.Drawing.Size(234, 21);
            this.cmbReleaseClass.TabIndex = 0;
            this.cmbReleaseClass.SelectedIndexChanged += new System.EventHandler(this.cmbReleaseClass_SelectedIndexChanged);
            // 
            // panComboDocumentType
            // 
            this.panComboDocumentType.Controls.Add(this.cmbDocumentType);
            this.panComboDocumentType.Location = new System.Drawing.Point(105, 106);
            this.panComboDocumentType.Name = "panComboDocumentType";
            this.panComboDocumentType.Size = new System.Drawing.Size(236, 23);
            this.panComboDocumentType.TabIndex = 7;
            // 
            // cmbDocumentType
            // 
            this.cmbDocumentType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbDocumentType.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.cmbDocumentType.FormattingEnabled = true;
            this.cmbDocumentType.Items.AddRange(new object[] {
            "PDF (Portable Document Format)",
            "TIFF (Tagged Image File Format)"});
            this.cmbDocumentType.Location = new System.Drawing.Point(1, 1);
            this.cmbDocumentType.Name = "cmbDocumentType";
            this.cmbDocumentType.Size = new System.Drawing.Size(234, 21);
            this.cmbDocumentType.TabIndex = 0;
            this.cmbDocumentType.SelectedIndexChanged += new System.EventHandler(this.cmbDocumentType_SelectedIndexChanged);
            // 
            // btnCancel
            // 
            this.btnCancel.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat;
            this.btnCancel.Enabled = false;
            this.btnCancel.Image = global::SyraLia.Skenovna2.Properties.Resources.img_deleteItem;
            this.btnCancel.Location = new System.Drawing.Point(279, 270);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(63, 23);
            this.btnCancel.TabIndex = 13;
            this.btnCancel.Text = "Storno";
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // btnOK
            // 
            this.btnOK.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat;
            this.btnOK.Enabled = false;
            this.btnOK.Image = global::SyraLia.Skenovna2.Properties.Resources.img_rescanDocument;
            this.btnOK.Location = new System.Drawing.Point(213, 270);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(63, 23);
            this.btnOK.TabIndex = 12;
            this.btnOK.Text = "Použít";
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // btnDelete
            // 
            this.btnDelete.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat;
            this.btnDelete.Location = new System.Drawing.Point(78, 270);
            this.btnDelete.Name = "btnDelete";
            this.btnDelete.Size = new System.Drawing.Size(75, 23);
            this.btnDelete.TabIndex = 15;
            this.btnDelete.Text = "Odstranit";
            this.btnDelete.Click += new System.EventHandler(this.btnDelete_Click);
            // 
            // btnNew
            // 
            this.btnNew.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat;
            this.btnNew.Location = new System.Drawing.Point(9, 270);
            this.btnNew.Name = "btnNew";
            this.btnNew.Size = new System.Drawing.Size(65, 23);
            this.btnNew.TabIndex = 14;
            this.btnNew.Text = "Nový";
            this.btnNew.Click += new System.EventHandler(this.btnNew_Click);
            // 
            // lblKomprese
            // 
            this.lblKomprese.Location = new System.Drawing.Point(16, 141);
            this.lblKomprese.Name = "lblKomprese";
            this.lblKomprese.Size = new System.Drawing.Size(51, 13);
            this.lblKomprese.TabIndex = 8;
            this.lblKomprese.Text = "Komprese:";
            // 
            // panKomprese
            // 
            this.panKomprese.Controls.Add(this.cmbKomprese);
            this.panKomprese.Location = new System.Drawing.Point(105, 137);
            this.panKomprese.Name = "panKomprese";
            this.panKomprese.Size = new System.Drawing.Size(236, 23);
            this.panKomprese.TabIndex = 9;
            // 
            // cmbKomprese
            // 
            this.cmbKomprese.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbKomprese.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.cmbKomprese.FormattingEnabled = true;
            this.cmbKomprese.Items.AddRange(new object[] {
            "PDF (Portable Document Format)",
            "TIFF (Tagged Image File Format)"});
            this.cmbKomprese.Location = new System.Drawing.Point(1, 1);
            this.cmbKomprese.Name = "cmbKomprese";
            this.cmbKomprese.Size = new System.Drawing.Size(234, 21);
            this.cmbKomprese.TabIndex = 0;
            this.cmbKomprese.SelectedIndexChanged += new System.EventHandler(this.cmbKompresse_SelectedIndexChanged);
            // 
            // chb_DeleteAfterSave
            // 
            this.chb_DeleteAfterSave.AutoSize = true;
            this.chb_DeleteAfterSave.Location = new System.Drawing.Point(16, 165);
            this.chb_DeleteAfterSave.Name = "chb_DeleteAfterSave";
            this.chb_DeleteAfterSave.Size = new System.Drawing.Size(206, 17);
            this.chb_DeleteAfterSave.TabIndex = 10;
            this.chb_DeleteAfterSave.Text = "Automaticky odstranit sken po uložení";
            this.chb_DeleteAfterSave.UseVisualStyleBackColor = true;
            this.chb_DeleteAfterSave.CheckedChanged += new System.EventHandler(this.chb_DeleteAfterSave_CheckedChanged);
            // 
            // AthenaSetup
            // 
            this.AthenaSetup.Aplikace = "";
            this.AthenaSetup.Location = new System.Drawing.Point(3, 188);
            this.AthenaSetup.Name = "AthenaSetup";
            this.AthenaSetup.Rozcestnik = "";
            this.AthenaSetup.Size = new System.Drawing.Size(348, 74);
            this.AthenaSetup.TabIndex = 11;
            this.AthenaSetup.Velikost = "";
            // 
            // panelControl1
            // 
            this.panelControl1.Controls.Add(this.AthenaSetup);
            this.panelControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelControl1.Location = new System.Drawing.Point(0, 0);
            this.panelControl1.Name = "panelControl1";
            this.panelControl1.Size = new System.Drawing.Size(354, 298);
            this.panelControl1.TabIndex = 16;
            // 
            // ucReleaseKey
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.chb_DeleteAfterSave);
            this.Controls.Add(this.panKomprese);
            this.Controls.Add(this.lblKomprese);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.btnDelete);
            this.Controls.Add(this.btnNew);
            this.Controls.Add(this.panComboDocumentType);
            this.Controls.Add(this.panComboReleaseClass);
            this.Controls.Add(this.txtReleaseClass);
            this.Controls.Add(this.txtReleaseKey);
            this.Controls.Add(this.txtReleaseName);
            this.Controls.Add(this.lblDocumentType);
            this.Controls.Add(this.lblReleaseClass);
            this.Controls.Add(this.lblReleaseKey);
            this.Controls.Add(this.lblReleaseName);
            this.Controls.Add(this.panelControl1);
            this.Name = "ucReleaseKey";
            this.Size = new System.Drawing.Size(354, 298);
            ((System.ComponentModel.ISupportInitialize)(this.txtReleaseName.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtReleaseKey.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtReleaseClass.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.panComboReleaseClass)).EndInit();
            this.panComboReleaseClass.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.panComboDocumentType)).EndInit();
            this.panComboDocumentType.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.panKomprese)).EndInit();
            this.panKomprese.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).EndInit();
            this.panelControl1.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private DevExpress.XtraEditors.LabelControl lblReleaseName;
        private DevExpress.XtraEditors.LabelControl lblReleaseKey;
        private DevExpress.XtraEditors.LabelControl lblReleaseClass;
        private DevExpress.XtraEditors.LabelControl lblDocumentType;
        private DevExpress.XtraEditors.TextEdit txtReleaseName;
        private DevExpress.XtraEditors.TextEdit txtReleaseKey;
        private DevExpress.XtraEditors.TextEdit txtReleaseClass;
        private DevExpress.XtraEditors.PanelControl panComboReleaseClass;
        private DevExpress.XtraEditors.PanelControl panComboDocumentType;
        private System.Windows.Forms.ComboBox cmbReleaseClass;
        private System.Windows.Forms.ComboBox cmbDocumentType;
        private ucReleaseAthenaSetup AthenaSetup;
        private DevExpress.XtraEditors.SimpleButton btnCancel;
        private DevExpress.XtraEditors.SimpleButton btnOK;
        private DevExpress.XtraEditors.SimpleButton btnDelete;
        private DevExpress.XtraEditors.SimpleButton btnNew;
        private DevExpress.XtraEditors.LabelControl lblKomprese;
        private DevExpress.XtraEditors.PanelControl panKomprese;
        private System.Windows.Forms.ComboBox cmbKomprese;
        private System.Windows.Forms.CheckBox chb_DeleteAfterSave;
        private DevExpress.XtraEditors.PanelControl panelControl1;
    }
}
