<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmViewLog
  Inherits System.Windows.Forms.Form

  'Form overrides dispose to clean up the component list.
  <System.Diagnostics.DebuggerNonUserCode()> _
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    Try
      If disposing AndAlso components IsNot Nothing Then
        components.Dispose()
      End If
    Finally
      MyBase.Dispose(disposing)
    End Try
  End Sub

  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
    Me.SouborToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.OtevřítToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.OtevřítAktuálníToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.UložitJakoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ZavřítToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.rtbFile = New System.Windows.Forms.RichTextBox()
    Me.OpenFileDialogLog = New System.Windows.Forms.OpenFileDialog()
    Me.SaveFileDialogLog = New System.Windows.Forms.SaveFileDialog()
    Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
    Me.ToolStripStatusLabelFile = New System.Windows.Forms.ToolStripStatusLabel()
    Me.MenuStrip1.SuspendLayout()
    Me.StatusStrip1.SuspendLayout()
    Me.SuspendLayout()
    '
    'MenuStrip1
    '
    Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SouborToolStripMenuItem})
    Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
    Me.MenuStrip1.Name = "MenuStrip1"
    Me.MenuStrip1.Size = New System.Drawing.Size(671, 24)
    Me.MenuStrip1.TabIndex = 0
    Me.MenuStrip1.Text = "MenuStrip1"
    '
    'SouborToolStripMenuItem
    '
    Me.SouborToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OtevřítToolStripMenuItem, Me.OtevřítAktuálníToolStripMenuItem, Me.UložitJakoToolStripMenuItem, Me.ZavřítToolStripMenuItem})
    Me.SouborToolStripMenuItem.Name = "SouborToolStripMenuItem"
    Me.SouborToolStripMenuItem.Size = New System.Drawing.Size(53, 20)
    Me.SouborToolStripMenuItem.Text = "Soubor"
    '
    'OtevřítToolStripMenuItem
    '
    Me.OtevřítToolStripMenuItem.Name = "OtevřítToolStripMenuItem"
    Me.OtevřítToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
    Me.OtevřítToolStripMenuItem.Text = "Otevřít"
    '
    'OtevřítAktuálníToolStripMenuItem
    '
    Me.OtevřítAktuálníToolStripMenuItem.Name = "OtevřítAktuálníToolStripMenuItem"
    Me.OtevřítAktuálníToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
    Me.OtevřítAktuálníToolStripMenuItem.Text = "Otevřít aktuální"
    '
    'UložitJakoToolStripMenuItem
    '
    Me.UložitJakoToolStripMenuItem.Name = "UložitJakoToolStripMenuItem"
    Me.UložitJakoToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
    Me.UložitJakoToolStripMenuItem.Text = "Uložit jako ..."
    '
    'ZavřítToolStripMenuItem
    '
    Me.ZavřítToolStripMenuItem.Name = "ZavřítToolStripMenuItem"
    Me.ZavřítToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
    Me.ZavřítToolStripMenuItem.Text = "Zavřít"
    '
    'rtbFile
    '
    Me.rtbFile.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.rtbFile.Location = New System.Drawing.Point(0, 24)
    Me.rtbFile.Name = "rtbFile"
    Me.rtbFile.Size = New System.Drawing.Size(671, 521)
    Me.rtbFile.TabIndex = 1
    Me.rtbFile.Text = ""
    '
    'OpenFileDialogLog
    '
    Me.OpenFileDialogLog.Filter = "Log file(*.log)|*.log"
    '
    'SaveFileDialogLog
    '
    Me.SaveFileDialogLog.DefaultExt = "log"
    Me.SaveFileDialogLog.Filter = "Log file(*.log)|*.log"
    Me.SaveFileDialogLog.OverwritePrompt = False
    '
    'StatusStrip1
    '
    Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabelFile})
    Me.StatusStrip1.Location = New System.Drawing.Point(0, 545)
    Me.StatusStrip1.Name = "StatusStrip1"
    Me.StatusStrip1.Size = New System.Drawing.Size(671, 22)
    Me.StatusStrip1.TabIndex = 2
    Me.StatusStrip1.Text = "StatusStrip1"
    '
    'ToolStripStatusLabelFile
    '
    Me.ToolStripStatusLabelFile.Name = "ToolStripStatusLabelFile"
    Me.ToolStripStatusLabelFile.Size = New System.Drawing.Size(121, 17)
    Me.ToolStripStatusLabelFile.Text = "ToolStripStatusLabelFile"
    '
    'frmViewLog
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(671, 567)
    Me.Controls.Add(Me.StatusStrip1)
    Me.Controls.Add(Me.rtbFile)
    Me.Controls.Add(Me.MenuStrip1)
    Me.MainMenuStrip = Me.MenuStrip1
    Me.MinimizeBox = False
    Me.Name = "frmViewLog"
    Me.ShowIcon = False
    Me.Text = "Zobrazení logu"
    Me.MenuStrip1.ResumeLayout(False)
    Me.MenuStrip1.PerformLayout()
    Me.StatusStrip1.ResumeLayout(False)
    Me.StatusStrip1.PerformLayout()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
  Friend WithEvents SouborToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents UložitJakoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents rtbFile As System.Windows.Forms.RichTextBox
  Friend WithEvents OpenFileDialogLog As System.Windows.Forms.OpenFileDialog
  Friend WithEvents SaveFileDialogLog As System.Windows.Forms.SaveFileDialog
  Friend WithEvents OtevřítToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents ZavřítToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
  Friend WithEvents ToolStripStatusLabelFile As System.Windows.Forms.ToolStripStatusLabel
  Friend WithEvents OtevřítAktuálníToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
