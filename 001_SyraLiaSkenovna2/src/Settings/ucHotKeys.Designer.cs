namespace SyraLia.Skenovna2.Settings
{
    partial class ucHotKeys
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
            this.components = new System.ComponentModel.Container();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            this.pan_HotKeys = new DevExpress.XtraEditors.PanelControl();
            this.chb_HotKeyInTitle = new System.Windows.Forms.CheckBox();
            this.chb_HotKeyInName = new System.Windows.Forms.CheckBox();
            this.dgvHotKeys = new System.Windows.Forms.DataGridView();
            this.ColumnName = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ColumnDisplayName = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ColumnTitle = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ColumnHotKey = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.dockManager1 = new DevExpress.XtraBars.Docking.DockManager(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.pan_HotKeys)).BeginInit();
            this.pan_HotKeys.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvHotKeys)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dockManager1)).BeginInit();
            this.SuspendLayout();
            // 
            // pan_HotKeys
            // 
            this.pan_HotKeys.Controls.Add(this.chb_HotKeyInTitle);
            this.pan_HotKeys.Controls.Add(this.chb_HotKeyInName);
            this.pan_HotKeys.Controls.Add(this.dgvHotKeys);
            this.pan_HotKeys.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pan_HotKeys.Location = new System.Drawing.Point(0, 0);
            this.pan_HotKeys.Name = "pan_HotKeys";
            this.pan_HotKeys.Size = new System.Drawing.Size(354, 305);
            this.pan_HotKeys.TabIndex = 0;
            // 
            // chb_HotKeyInTitle
            // 
            this.chb_HotKeyInTitle.AutoSize = true;
            this.chb_HotKeyInTitle.Location = new System.Drawing.Point(5, 244);
            this.chb_HotKeyInTitle.Name = "chb_HotKeyInTitle";
            this.chb_HotKeyInTitle.Size = new System.Drawing.Size(193, 17);
            this.chb_HotKeyInTitle.TabIndex = 2;
            this.chb_HotKeyInTitle.Text = "Klávesová zkratka v titulku tlačítka";
            this.chb_HotKeyInTitle.UseVisualStyleBackColor = true;
            // 
            // chb_HotKeyInName
            // 
            this.chb_HotKeyInName.AutoSize = true;
            this.chb_HotKeyInName.Location = new System.Drawing.Point(5, 226);
            this.chb_HotKeyInName.Name = "chb_HotKeyInName";
            this.chb_HotKeyInName.Size = new System.Drawing.Size(194, 17);
            this.chb_HotKeyInName.TabIndex = 1;
            this.chb_HotKeyInName.Text = "Klávesová zkratka v názvu tlačítka";
            this.chb_HotKeyInName.UseVisualStyleBackColor = true;
            // 
            // dgvHotKeys
            // 
            this.dgvHotKeys.AllowUserToAddRows = false;
            this.dgvHotKeys.BackgroundColor = System.Drawing.SystemColors.ButtonFace;
            dataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control;
            dataGridViewCellStyle1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(238)));
            dataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText;
            dataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.dgvHotKeys.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle1;
            this.dgvHotKeys.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.ColumnName,
            this.ColumnDisplayName,
            this.ColumnTitle,
            this.ColumnHotKey});
            this.dgvHotKeys.Dock = System.Windows.Forms.DockStyle.Top;
            this.dgvHotKeys.EnableHeadersVisualStyles = false;
            this.dgvHotKeys.Location = new System.Drawing.Point(2, 2);
            this.dgvHotKeys.Name = "dgvHotKeys";
            this.dgvHotKeys.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.Single;
            this.dgvHotKeys.RowHeadersVisible = false;
            this.dgvHotKeys.Size = new System.Drawing.Size(350, 218);
            this.dgvHotKeys.TabIndex = 0;
            this.dgvHotKeys.CellClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvHotKeys_CellClick);
            // 
            // ColumnName
            // 
            this.ColumnName.FillWeight = 50F;
            this.ColumnName.HeaderText = "ID";
            this.ColumnName.Name = "ColumnName";
            this.ColumnName.ReadOnly = true;
            this.ColumnName.Visible = false;
            this.ColumnName.Width = 50;
            // 
            // ColumnDisplayName
            // 
            this.ColumnDisplayName.HeaderText = "Název";
            this.ColumnDisplayName.Name = "ColumnDisplayName";
            this.ColumnDisplayName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            this.ColumnDisplayName.ToolTipText = "Název tlačítka";
            // 
            // ColumnTitle
            // 
            this.ColumnTitle.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.ColumnTitle.HeaderText = "Titul";
            this.ColumnTitle.Name = "ColumnTitle";
            this.ColumnTitle.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            this.ColumnTitle.ToolTipText = "Titul tlačítka";
            // 
            // ColumnHotKey
            // 
            this.ColumnHotKey.FillWeight = 80F;
            this.ColumnHotKey.HeaderText = "Zkratka";
            this.ColumnHotKey.Name = "ColumnHotKey";
            this.ColumnHotKey.ToolTipText = "Klávesová zkratka tlačítka";
            this.ColumnHotKey.Width = 80;
            // 
            // dockManager1
            // 
            this.dockManager1.Form = this;
            this.dockManager1.TopZIndexControls.AddRange(new string[] {
            "DevExpress.XtraBars.BarDockControl",
            "DevExpress.XtraBars.StandaloneBarDockControl",
            "System.Windows.Forms.StatusBar",
            "DevExpress.XtraBars.Ribbon.RibbonStatusBar",
            "DevExpress.XtraBars.Ribbon.RibbonControl"});
            // 
            // ucHotKeys
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pan_HotKeys);
            this.Name = "ucHotKeys";
            this.Size = new System.Drawing.Size(354, 305);
            ((System.ComponentModel.ISupportInitialize)(this.pan_HotKeys)).EndInit();
            this.pan_HotKeys.ResumeLayout(false);
            this.pan_HotKeys.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvHotKeys)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dockManager1)).EndInit();
            this.ResumeLayout(false);
        }

        private DevExpress.XtraEditors.PanelControl pan_HotKeys;
        private DevExpress.XtraBars.Docking.DockManager dockManager1;
        private System.Windows.Forms.DataGridView dgvHotKeys;
        private System.Windows.Forms.CheckBox chb_HotKeyInTitle;
        private System.Windows.Forms.CheckBox chb_HotKeyInName;
        private System.Windows.Forms.DataGridViewTextBoxColumn ColumnName;
        private System.Windows.Forms.DataGridViewTextBoxColumn ColumnDisplayName;
        private System.Windows.Forms.DataGridViewTextBoxColumn ColumnTitle;
        private System.Windows.Forms.DataGridViewComboBoxColumn ColumnHotKey;
    }
}
