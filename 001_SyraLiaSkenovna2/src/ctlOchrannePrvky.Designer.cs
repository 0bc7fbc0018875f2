namespace SyraLia.Skenovna2
{
    partial class ctlOchrannePrvky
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
            this.gc_OchrannePrvky = new DevExpress.XtraEditors.GroupControl();
            ((System.ComponentModel.ISupportInitialize)(this.gc_OchrannePrvky)).BeginInit();
            this.SuspendLayout();
            // 
            // gc_OchrannePrvky
            // 
            this.gc_OchrannePrvky.Dock = System.Windows.Forms.DockStyle.Fill;
            this.gc_OchrannePrvky.Location = new System.Drawing.Point(0, 0);
            this.gc_OchrannePrvky.Name = "gc_OchrannePrvky";
            this.gc_OchrannePrvky.Size = new System.Drawing.Size(255, 55);
            this.gc_OchrannePrvky.TabIndex = 6;
            this.gc_OchrannePrvky.Text = "Zajišťovací prvky";
            // 
            // ctlOchrannePrvky
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.gc_OchrannePrvky);
            this.Name = "ctlOchrannePrvky";
            this.Size = new System.Drawing.Size(255, 55);
            ((System.ComponentModel.ISupportInitialize)(this.gc_OchrannePrvky)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        private DevExpress.XtraEditors.GroupControl gc_OchrannePrvky;
    }
}
