namespace SyraLia.Skenovna2
{
    partial class frmConfirmSentToAthena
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
            this.btnOK = new System.Windows.Forms.Button();
            this.chkOption = new System.Windows.Forms.CheckBox();
            this.textLabel = new System.Windows.Forms.Label();
            this.informationIcon = new System.Windows.Forms.PictureBox();
            this.SuspendLayout();
            // 
            // btnOK
            // 
            this.btnOK.Location = new System.Drawing.Point(360, 67);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(80, 23);
            this.btnOK.TabIndex = 1;
            this.btnOK.Text = "OK";
            this.btnOK.UseVisualStyleBackColor = true;
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // chkOption
            // 
            this.chkOption.AutoSize = true;
            this.chkOption.Location = new System.Drawing.Point(20, 73);
            this.chkOption.Name = "chkOption";
            this.chkOption.Size = new System.Drawing.Size(122, 17);
            this.chkOption.TabIndex = 0;
            this.chkOption.Text = "Příště nezobrazovat";
            this.chkOption.UseVisualStyleBackColor = true;
            // 
            // textLabel
            // 
            this.textLabel.AutoSize = true;
            this.textLabel.Location = new System.Drawing.Point(60, 30);
            this.textLabel.Name = "textLabel";
            this.textLabel.Size = new System.Drawing.Size(50, 13);
            this.textLabel.TabIndex = 0;
            this.textLabel.Text = "";
            // 
            // informationIcon
            // 
            this.informationIcon.Location = new System.Drawing.Point(20, 20);
            this.informationIcon.Name = "informationIcon";
            this.informationIcon.Size = new System.Drawing.Size(32, 32);
            this.informationIcon.Image = System.Drawing.SystemIcons.Information.ToBitmap();
            this.informationIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize;
            this.informationIcon.TabIndex = 6;
            this.informationIcon.TabStop = false;
            this.informationIcon.Visible = true;
            // 
            // frmConfirmSentToAthena
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.ClientSize = new System.Drawing.Size(450, 100);
            this.Controls.Add(this.chkOption);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.textLabel);
            this.Controls.Add(this.informationIcon);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmConfirmSentToAthena";
            this.ShowIcon = false;
            this.Text = "Uložit do aplikace";
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.CheckBox chkOption;
        private System.Windows.Forms.Label textLabel;
        private System.Windows.Forms.PictureBox informationIcon;
    }
}
