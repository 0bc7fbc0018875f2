namespace SyraLia.Skenovna2.Settings
{
    partial class ucImage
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

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.gb_Compresse = new System.Windows.Forms.GroupBox();
            this.cmb_Compression = new System.Windows.Forms.ComboBox();
            this.gb_FileType = new System.Windows.Forms.GroupBox();
            this.cmb_FileType = new System.Windows.Forms.ComboBox();
            this.cb_DetectBlankPage = new System.Windows.Forms.CheckBox();
            this.gb_Rotation = new System.Windows.Forms.GroupBox();
            this.rb_Rotate270 = new System.Windows.Forms.RadioButton();
            this.rb_Rotate180 = new System.Windows.Forms.RadioButton();
            this.rb_Rotate90 = new System.Windows.Forms.RadioButton();
            this.rb_Rotate0 = new System.Windows.Forms.RadioButton();
            this.trb_Sensitivity = new System.Windows.Forms.TrackBar();
            this.lbl_Sensitivity = new System.Windows.Forms.Label();
            this.btn_Cancel = new DevExpress.XtraEditors.SimpleButton();
            this.btn_OK = new DevExpress.XtraEditors.SimpleButton();
            this.pan_ImageSettings = new DevExpress.XtraEditors.PanelControl();
            this.pan_ScanSetup = new System.Windows.Forms.Panel();
            this.groupBox3 = new System.Windows.Forms.GroupBox();
            this.chb_EdgeFillEnable = new System.Windows.Forms.CheckBox();
            this.chb_FillHolesEnable = new System.Windows.Forms.CheckBox();
            this.chb_BlackBorder = new System.Windows.Forms.CheckBox();
            this.chb_AutoOrientationEnable = new System.Windows.Forms.CheckBox();
            this.chb_CropEnable = new System.Windows.Forms.CheckBox();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.chb_AutoBrightnessEnable = new System.Windows.Forms.CheckBox();
            this.chb_AutoContrastEnable = new System.Windows.Forms.CheckBox();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.chb_DeskewContentEnable = new System.Windows.Forms.CheckBox();
            this.chb_DeskewEdgesEnable = new System.Windows.Forms.CheckBox();
            this.gb_PaperSize = new System.Windows.Forms.GroupBox();
            this.cmb_PaperSize = new System.Windows.Forms.ComboBox();
            this.num_Sensitivity = new System.Windows.Forms.NumericUpDown();
            this.toolTipImage = new System.Windows.Forms.ToolTip(this.components);
            this.gb_Compresse.SuspendLayout();
            this.gb_FileType.SuspendLayout();
            this.gb_Rotation.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.trb_Sensitivity)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pan_ImageSettings)).BeginInit();
            this.pan_ImageSettings.SuspendLayout();
            this.pan_ScanSetup.SuspendLayout();
            this.groupBox3.SuspendLayout();
            this.groupBox2.SuspendLayout();
            this.groupBox1.SuspendLayout();
            this.gb_PaperSize.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.num_Sensitivity)).BeginInit();
            this.SuspendLayout();
            // 
            // gb_Compresse
            // 
            this.gb_Compresse.Controls.Add(this.cmb_Compression);
            this.gb_Compresse.Location = new System.Drawing.Point(151, 12);
            this.gb_Compresse.Name = "gb_Compresse";
            this.gb_Compresse.Size = new System.Drawing.Size(190, 44);
            this.gb_Compresse.TabIndex = 14;
            this.gb_Compresse.TabStop = false;
            this.gb_Compresse.Text = "Komprese ";
            // 
            // cmb_Compression
            // 
            this.cmb_Compression.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmb_Compression.FormattingEnabled = true;
            this.cmb_Compression.Location = new System.Drawing.Point(5, 16);
            this.cmb_Compression.Name = "cmb_Compression";
            this.cmb_Compression.Size = new System.Drawing.Size(179, 21);
            this.cmb_Compression.TabIndex = 3;
            this.cmb_Compression.SelectedIndexChanged += new System.EventHandler(this.cmb_Compression_SelectedIndexChanged);
            // 
            // gb_FileType
            // 
            this.gb_FileType.Controls.Add(this.cmb_FileType);
            this.gb_FileType.Location = new System.Drawing.Point(16, 12);
            this.gb_FileType.Name = "gb_FileType";
            this.gb_FileType.Size = new System.Drawing.Size(131, 44);
            this.gb_FileType.TabIndex = 13;
            this.gb_FileType.TabStop = false;
            this.gb_FileType.Text = "Typ souboru";
            // 
            // cmb_FileType
            // 
            this.cmb_FileType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmb_FileType.FormattingEnabled = true;
            this.cmb_FileType.Location = new System.Drawing.Point(6, 16);
            this.cmb_FileType.Name = "cmb_FileType";
            this.cmb_FileType.Size = new System.Drawing.Size(119, 21);
            this.cmb_FileType.TabIndex = 2;
            this.cmb_FileType.SelectedIndexChanged += new System.EventHandler(this.cmb_FileType_SelectedIndexChanged);
            // 
            // cb_DetectBlankPage
            // 
            this.cb_DetectBlankPage.AutoSize = true;
            this.cb_DetectBlankPage.Location = new System.Drawing.Point(16, 64);
            this.cb_DetectBlankPage.Name = "cb_DetectBlankPage";
            this.cb_DetectBlankPage.Size = new System.Drawing.Size(162, 17);
            this.cb_DetectBlankPage.TabIndex = 15;
            this.cb_DetectBlankPage.Text = "Rozpoznat prázdnou stránku";
            this.cb_DetectBlankPage.UseVisualStyleBackColor = true;
            this.cb_DetectBlankPage.CheckedChanged += new System.EventHandler(this.cb_DetectBlankPage_CheckedChanged);
            // 
            // gb_Rotation
            // 
            this.gb_Rotation.Controls.Add(this.rb_Rotate270);
            this.gb_Rotation.Controls.Add(this.rb_Rotate180);
            this.gb_Rotation.Controls.Add(this.rb_Rotate90);
            this.gb_Rotation.Controls.Add(this.rb_Rotate0);
            this.gb_Rotation.Location = new System.Drawing.Point(214, 64);
            this.gb_Rotation.Name = "gb_Rotation";
            this.gb_Rotation.Size = new System.Drawing.Size(127, 66);
            this.gb_Rotation.TabIndex = 16;
            this.gb_Rotation.TabStop = false;
            this.gb_Rotation.Text = "Otočení";
            // 
            // rb_Rotate270
            // 
            this.rb_Rotate270.AutoSize = true;
            this.rb_Rotate270.Location = new System.Drawing.Point(62, 37);
            this.rb_Rotate270.Name = "rb_Rotate270";
            this.rb_Rotate270.Size = new System.Drawing.Size(43, 17);
            this.rb_Rotate270.TabIndex = 3;
            this.rb_Rotate270.TabStop = true;
            this.rb_Rotate270.Text = "270";
            this.rb_Rotate270.UseVisualStyleBackColor = true;
            this.rb_Rotate270.CheckedChanged += new System.EventHandler(this.rb_Rotate270_CheckedChanged);
            // 
            // rb_Rotate180
            // 
            this.rb_Rotate180.AutoSize = true;
            this.rb_Rotate180.Location = new System.Drawing.Point(6, 37);
            this.rb_Rotate180.Name = "rb_Rotate180";
            this.rb_Rotate180.Size = new System.Drawing.Size(43, 17);
            this.rb_Rotate180.TabIndex = 2;
            this.rb_Rotate180.TabStop = true;
            this.rb_Rotate180.Text = "180";
            this.rb_Rotate180.UseVisualStyleBackColor = true;
            this.rb_Rotate180.CheckedChanged += new System.EventHandler(this.rb_Rotate180_CheckedChanged);
            // 
            // rb_Rotate90
            // 
            this.rb_Rotate90.AutoSize = true;
            this.rb_Rotate90.Location = new System.Drawing.Point(62, 14);
            this.rb_Rotate90.Name = "rb_Rotate90";
            this.rb_Rotate90.Size = new System.Drawing.Size(37, 17);
            this.rb_Rotate90.TabIndex = 1;
            this.rb_Rotate90.TabStop = true;
            this.rb_Rotate90.Text = "90";
            this.rb_Rotate90.UseVisualStyleBackColor = true;
            this.rb_Rotate90.CheckedChanged += new System.EventHandler(this.rb_Rotate90_CheckedChanged);
            // 
            // rb_Rotate0
            // 
            this.rb_Rotate0.AutoSize = true;
            this.rb_Rotate0.Location = new System.Drawing.Point(6, 14);
            this.rb_Rotate0.Name = "rb_Rotate0";
            this.rb_Rotate0.Size = new System.Drawing.Size(31, 17);
            this.rb_Rotate0.TabIndex = 0;
            this.rb_Rotate0.TabStop = true;
            this.rb_Rotate0.Text = "0";
            this.rb_Rotate0.UseVisualStyleBackColor = true;
            this.rb_Rotate0.CheckedChanged += new System.EventHandler(this.rb_Rotate0_CheckedChanged);
            // 
            // trb_Sensitivity
            // 
            this.trb_Sensitivity.LargeChange = 10;
            this.trb_Sensitivity.Location = new System.Drawing.Point(12, 78);
            this.trb_Sensitivity.Maximum = 100;
            this.trb_Sensitivity.Name = "trb_Sensitivity";
            this.trb_Sensitivity.Size = new System.Drawing.Size(189, 45);
            this.trb_Sensitivity.SmallChange = 10;
            this.trb_Sensitivity.TabIndex = 17;
            this.trb_Sensitivity.TickFrequency = 5;
            this.trb_Sensitivity.Value = 50;
            this.trb_Sensitivity.Scroll += new System.EventHandler(this.trb_Sensitivity_Scroll);
            // 
            // lbl_Sensitivity
            // 
            this.lbl_Sensitivity.AutoSize = true;
            this.lbl_Sensitivity.Location = new System.Drawing.Point(31, 113);
            this.lbl_Sensitivity.Name = "lbl_Sensitivity";
            this.lbl_Sensitivity.Size = new System.Drawing.Size(81, 13);
            this.lbl_Sensitivity.TabIndex = 18;
            this.lbl_Sensitivity.Text = "Citlivost obsahu";
            this.toolTipImage.SetToolTip(this.lbl_Sensitivity, "Čím nižší hodnota, tím menší objekty budou na stránce rozpoznány");
            // 
            // btn_Cancel
            // 
            this.btn_Cancel.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat;
            this.btn_Cancel.Enabled = false;
            this.btn_Cancel.Image = global::SyraLia.Skenovna2.Properties.Resources.img_deleteItem;
            this.btn_Cancel.Location = new System.Drawing.Point(282, 273);
            this.btn_Cancel.Name = "btn_Cancel";
            this.btn_Cancel.Size = new System.Drawing.Size(63, 23);
            this.btn_Cancel.TabIndex = 22;
            this.btn_Cancel.Text = "Storno";
            this.btn_Cancel.Click += new System.EventHandler(this.btn_Cancel_Click);
            // 
            // btn_OK
            // 
            this.btn_OK.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat;
            this.btn_OK.Enabled = false;
            this.btn_OK.Image = global::SyraLia.Skenovna2.Properties.Resources.img_rescanDocument;
            this.btn_OK.Location = new System.Drawing.Point(216, 273);
            this.btn_OK.Name = "btn_OK";
            this.btn_OK.Size = new System.Drawing.Size(63, 23);
            this.btn_OK.TabIndex = 21;
            this.btn_OK.Text = "Použít";
            this.btn_OK.Click += new System.EventHandler(this.btn_OK_Click);
            // 
            // pan_ImageSettings
            // 
            this.pan_ImageSettings.Controls.Add(this.pan_ScanSetup);
            this.pan_ImageSettings.Controls.Add(this.num_Sensitivity);
            this.pan_ImageSettings.Controls.Add(this.lbl_Sensitivity);
            this.pan_ImageSettings.Controls.Add(this.trb_Sensitivity);
            this.pan_ImageSettings.Controls.Add(this.gb_Rotation);
            this.pan_ImageSettings.Controls.Add(this.gb_FileType);
            this.pan_ImageSettings.Controls.Add(this.gb_Compresse);
            this.pan_ImageSettings.Controls.Add(this.cb_DetectBlankPage);
            this.pan_ImageSettings.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pan_ImageSettings.Location = new System.Drawing.Point(0, 0);
            this.pan_ImageSettings.Name = "pan_ImageSettings";
            this.pan_ImageSettings.Size = new System.Drawing.Size(354, 305);
            this.pan_ImageSettings.TabIndex = 23;
            // 
            // pan_ScanSetup
            // 
            this.pan_ScanSetup.Controls.Add(this.groupBox3);
            this.pan_ScanSetup.Controls.Add(this.groupBox2);
            this.pan_ScanSetup.Controls.Add(this.groupBox1);
            this.pan_ScanSetup.Controls.Add(this.gb_PaperSize);
            this.pan_ScanSetup.Location = new System.Drawing.Point(2, 136);
            this.pan_ScanSetup.Name = "pan_ScanSetup";
            this.pan_ScanSetup.Size = new System.Drawing.Size(352, 130);
            this.pan_ScanSetup.TabIndex = 22;
            // 
            // groupBox3
            // 
            this.groupBox3.Controls.Add(this.chb_EdgeFillEnable);
            this.groupBox3.Controls.Add(this.chb_FillHolesEnable);
            this.groupBox3.Controls.Add(this.chb_BlackBorder);
            this.groupBox3.Controls.Add(this.chb_AutoOrientationEnable);
            this.groupBox3.Controls.Add(this.chb_CropEnable);
            this.groupBox3.Location = new System.Drawing.Point(9, 50);
            this.groupBox3.Name = "groupBox3";
            this.groupBox3.Size = new System.Drawing.Size(212, 70);
            this.groupBox3.TabIndex = 9;
            this.groupBox3.TabStop = false;
            this.groupBox3.Text = "Úpravy stránky";
            // 
            // chb_EdgeFillEnable
            // 
            this.chb_EdgeFillEnable.AutoSize = true;
            this.chb_EdgeFillEnable.Location = new System.Drawing.Point(123, 33);
            this.chb_EdgeFillEnable.Name = "chb_EdgeFillEnable";
            this.chb_EdgeFillEnable.Size = new System.Drawing.Size(86, 17);
            this.chb_EdgeFillEnable.TabIndex = 4;
            this.chb_EdgeFillEnable.Text = "Vyplnit hrany";
            this.toolTipImage.SetToolTip(this.chb_EdgeFillEnable, "Použit pozadí k vyplnění chybějících hran nebo rohů");
            this.chb_EdgeFillEnable.UseVisualStyleBackColor = true;
            this.chb_EdgeFillEnable.CheckedChanged += new System.EventHandler(this.CheckBox_CheckedChanged);
            // 
            // chb_FillHolesEnable
            // 
            this.chb_FillHolesEnable.AutoSize = true;
            this.chb_FillHolesEnable.Location = new System.Drawing.Point(123, 17);
            this.chb_FillHolesEnable.Name = "chb_FillHolesEnable";
            this.chb_FillHolesEnable.Size = new System.Drawing.Size(78, 17);
            this.chb_FillHolesEnable.TabIndex = 5;
            this.chb_FillHolesEnable.Text = "Vyplnit díry";
            this.toolTipImage.SetToolTip(this.chb_FillHolesEnable, "Vyplnit díry pomocí pozadí");
            this.chb_FillHolesEnable.UseVisualStyleBackColor = true;
            this.chb_FillHolesEnable.CheckedChanged += new System.EventHandler(this.CheckBox_CheckedChanged);
            // 
            // chb_BlackBorder
            // 
            this.chb_BlackBorder.AutoSize = true;
            this.chb_BlackBorder.Location = new System.Drawing.Point(6, 49);
            this.chb_BlackBorder.Name = "chb_BlackBorder";
            this.chb_BlackBorder.Size = new System.Drawing.Size(97, 17);
            this.chb_BlackBorder.TabIndex = 8;
            this.chb_BlackBorder.Text = "Vyhlazení hran";
            this.toolTipImage.SetToolTip(this.chb_BlackBorder, "Vyčistit hrany");
            this.chb_BlackBorder.UseVisualStyleBackColor = true;
            this.chb_BlackBorder.CheckedChanged += new System.EventHandler(this.CheckBox_CheckedChanged);
            // 
            // chb_AutoOrientationEnable
            // 
            this.chb_AutoOrientationEnable.AutoSize = true;
            this.chb_AutoOrientationEnable.Location = new System.Drawing.Point(6, 33);
            this.chb_AutoOrientationEnable.Name = "chb_AutoOrientationEnable";
            this.chb_AutoOrientationEnable.Size = new System.Drawing.Size(118, 17);
            this.chb_AutoOrientationEnable.TabIndex = 7;
            this.chb_AutoOrientationEnable.Text = "Automatická rotace";
            this.toolTipImage.SetToolTip(this.chb_AutoOrientationEnable, "Otočí obraz tak, aby byl text svisle");
            this.chb_AutoOrientationEnable.UseVisualStyleBackColor = true;
            this.chb_AutoOrientationEnable.CheckedChanged += new System.EventHandler(this.CheckBox_CheckedChanged);
            // 
            // chb_CropEnable
            // 
            this.chb_CropEnable.AutoSize = true;
            this.chb_CropEnable.Location = new System.Drawing.Point(6, 17);
            this.chb_CropEnable.Name = "chb_CropEnable";
            this.chb_CropEnable.Size = new System.Drawing.Size(108, 17);
            this.chb_CropEnable.TabIndex = 6;
            this.chb_CropEnable.Text = "Automatický ořez";
            this.toolTipImage.SetToolTip(this.chb_CropEnable, "Ořez na okraj stránky");
            this.chb_CropEnable.UseVisualStyleBackColor = true;
            this.chb_CropEnable.CheckedChanged += new System.EventHandler(this.CheckBox_CheckedChanged);
            // 
            // groupBox2
            // 
            this.groupBox2.Controls.Add(this.chb_AutoBrightnessEnable);
            this.groupBox2.Controls.Add(this.chb_AutoContrastEnable);
            this.groupBox2.Location = new System.Drawing.Point(226, 50);
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.Size = new System.Drawing.Size(118, 70);
            this.groupBox2.TabIndex = 8;
            this.groupBox2.TabStop = false;
            this.groupBox2.Text = "Čistota";
            // 
            // chb_AutoBrightnessEnable
            // 
            this.chb_AutoBrightnessEnable.AutoSize = true;
            this.chb_AutoBrightnessEnable.Location = new System.Drawing.Point(6, 17);
            this.chb_AutoBrightnessEnable.Name = "chb_AutoBrightnessEnable";
            this.chb_AutoBrightnessEnable.Size = new System.Drawing.Size(100, 17);
            this.chb_AutoBrightnessEnable.TabIndex = 7;
            this.chb_AutoBrightnessEnable.Text = "Automatický jas";
            this.toolTipImage.SetToolTip(this.chb_AutoBrightnessEnable, "Optimalizuje jas pro ČB nebo stupně šedi");
            this.chb_AutoBrightnessEnable.UseVisualStyleBackColor = true;
            this.chb_AutoBrightnessEnable.CheckedChanged += new System.EventHandler(this.CheckBox_CheckedChanged);
            // 
            // chb_AutoContrastEnable
            // 
            this.chb_AutoContrastEnable.AutoSize = true;
            this.chb_AutoContrastEnable.Location = new System.Drawing.Point(6, 34);
            this.chb_AutoContrastEnable.Name = "chb_AutoContrastEnable";
            this.chb_AutoContrastEnable.Size = new System.Drawing.Size(84, 30);
            this.chb_AutoContrastEnable.TabIndex = 8;
            this.chb_AutoContrastEnable.Text = "Automatický\r\nkontrast";
            this.toolTipImage.SetToolTip(this.chb_AutoContrastEnable, "Optimalizovat kontrast na každé stránce");
            this.chb_AutoContrastEnable.UseVisualStyleBackColor = true;
            this.chb_AutoContrastEnable.CheckedChanged += new System.EventHandler(this.CheckBox_CheckedChanged);
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.chb_DeskewContentEnable);
            this.groupBox1.Controls.Add(this.chb_DeskewEdgesEnable);
            this.groupBox1.Location = new System.Drawing.Point(149, 3);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(190, 43);
            this.groupBox1.TabIndex = 1;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "Automatické narovnání";
            // 
            // chb_DeskewContentEnable
            // 
            this.chb_DeskewContentEnable.AutoSize = true;
            this.chb_DeskewContentEnable.Location = new System.Drawing.Point(65, 18);
            this.chb_DeskewContentEnable.Name = "chb_DeskewContentEnable";
            this.chb_DeskewContentEnable.Size = new System.Drawing.Size(57, 17);
            this.chb_DeskewContentEnable.TabIndex = 3;
            this.chb_DeskewContentEnable.Text = "Obsah";
            this.toolTipImage.SetToolTip(this.chb_DeskewContentEnable, "Narovnat, pokud je obsah skosený");
            this.chb_DeskewContentEnable.UseVisualStyleBackColor = true;
            this.chb_DeskewContentEnable.CheckedChanged += new System.EventHandler(this.CheckBox_CheckedChanged);
            // 
            // chb_DeskewEdgesEnable
            // 
            this.chb_DeskewEdgesEnable.AutoSize = true;
            this.chb_DeskewEdgesEnable.Location = new System.Drawing.Point(6, 18);
            this.chb_DeskewEdgesEnable.Name = "chb_DeskewEdgesEnable";
            this.chb_DeskewEdgesEnable.Size = new System.Drawing.Size(54, 17);
            this.chb_DeskewEdgesEnable.TabIndex = 2;
            this.chb_DeskewEdgesEnable.Text = "Hrany";
            this.toolTipImage.SetToolTip(this.chb_DeskewEdgesEnable, "Narovnat, jestliže jsou hrany skosené");
            this.chb_DeskewEdgesEnable.UseVisualStyleBackColor = true;
            this.chb_DeskewEdgesEnable.CheckedChanged += new System.EventHandler(this.CheckBox_CheckedChanged);
            // 
            // gb_PaperSize
            // 
            this.gb_PaperSize.Controls.Add(this.cmb_PaperSize);
            this.gb_PaperSize.Location = new System.Drawing.Point(14, 3);
            this.gb_PaperSize.Name = "gb_PaperSize";
            this.gb_PaperSize.Size = new System.Drawing.Size(131, 43);
            this.gb_PaperSize.TabIndex = 0;
            this.gb_PaperSize.TabStop = false;
            this.gb_PaperSize.Text = "Formát papíru";
            // 
            // cmb_PaperSize
            // 
            this.cmb_PaperSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmb_PaperSize.FormattingEnabled = true;
            this.cmb_PaperSize.Location = new System.Drawing.Point(6, 16);
            this.cmb_PaperSize.Name = "cmb_PaperSize";
            this.cmb_PaperSize.Size = new System.Drawing.Size(119, 21);
            this.cmb_PaperSize.TabIndex = 0;
            this.cmb_PaperSize.SelectedIndexChanged += new System.EventHandler(this.cmb_PaperSize_SelectedIndexChanged);
            // 
            // num_Sensitivity
            // 
            this.num_Sensitivity.Location = new System.Drawing.Point(115, 110);
            this.num_Sensitivity.Name = "num_Sensitivity";
            this.num_Sensitivity.Size = new System.Drawing.Size(68, 20);
            this.num_Sensitivity.TabIndex = 21;
            this.num_Sensitivity.ValueChanged += new System.EventHandler(this.num_Sensitivity_ValueChanged);
            // 
            // ucImage
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.btn_Cancel);
            this.Controls.Add(this.btn_OK);
            this.Controls.Add(this.pan_ImageSettings);
            this.Name = "ucImage";
            this.Size = new System.Drawing.Size(354, 305);
            this.gb_Compresse.ResumeLayout(false);
            this.gb_FileType.ResumeLayout(false);
            this.gb_Rotation.ResumeLayout(false);
            this.gb_Rotation.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.trb_Sensitivity)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pan_ImageSettings)).EndInit();
            this.pan_ImageSettings.ResumeLayout(false);
            this.pan_ImageSettings.PerformLayout();
            this.pan_ScanSetup.ResumeLayout(false);
            this.groupBox3.ResumeLayout(false);
            this.groupBox3.PerformLayout();
            this.groupBox2.ResumeLayout(false);
            this.groupBox2.PerformLayout();
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.gb_PaperSize.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.num_Sensitivity)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.GroupBox gb_Compresse;
        private System.Windows.Forms.GroupBox gb_FileType;
        private System.Windows.Forms.CheckBox cb_DetectBlankPage;
        private System.Windows.Forms.GroupBox gb_Rotation;
        private System.Windows.Forms.RadioButton rb_Rotate180;
        private System.Windows.Forms.RadioButton rb_Rotate90;
        private System.Windows.Forms.RadioButton rb_Rotate0;
        private System.Windows.Forms.RadioButton rb_Rotate270;
        private System.Windows.Forms.TrackBar trb_Sensitivity;
        private System.Windows.Forms.Label lbl_Sensitivity;
        private DevExpress.XtraEditors.SimpleButton btn_Cancel;
        private DevExpress.XtraEditors.SimpleButton btn_OK;
        private DevExpress.XtraEditors.PanelControl pan_ImageSettings;
        private System.Windows.Forms.ComboBox cmb_Compression;
        private System.Windows.Forms.ComboBox cmb_FileType;
        private System.Windows.Forms.NumericUpDown num_Sensitivity;
        private System.Windows.Forms.Panel pan_ScanSetup;
        private System.Windows.Forms.CheckBox chb_FillHolesEnable;
        private System.Windows.Forms.CheckBox chb_EdgeFillEnable;
        private System.Windows.Forms.CheckBox chb_DeskewContentEnable;
        private System.Windows.Forms.CheckBox chb_DeskewEdgesEnable;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.GroupBox gb_PaperSize;
        private System.Windows.Forms.ComboBox cmb_PaperSize;
        private System.Windows.Forms.GroupBox groupBox2;
        private System.Windows.Forms.CheckBox chb_AutoOrientationEnable;
        private System.Windows.Forms.CheckBox chb_CropEnable;
        private System.Windows.Forms.GroupBox groupBox3;
        private System.Windows.Forms.CheckBox chb_BlackBorder;
        private System.Windows.Forms.CheckBox chb_AutoContrastEnable;
        private System.Windows.Forms.CheckBox chb_AutoBrightnessEnable;
        private System.Windows.Forms.ToolTip toolTipImage;
    }
}
