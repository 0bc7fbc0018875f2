<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlLogAdminView
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.chb_LogFrankovaciStroj = New System.Windows.Forms.CheckBox()
        Me.btn_OpenLogDirectory = New System.Windows.Forms.Button()
        Me.ntb_PocetLogSouboru = New System.Windows.Forms.NumericUpDown()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.chb_LogSOAP = New System.Windows.Forms.CheckBox()
        Me.cmb_LogSeverity = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ntb_MaximumLog = New System.Windows.Forms.NumericUpDown()
        Me.btn_ZobrazitLog = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.chb_PouzivatLogovani = New System.Windows.Forms.CheckBox()
        CType(Me.ntb_PocetLogSouboru, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ntb_MaximumLog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'chb_LogFrankovaciStroj
        '
        Me.chb_LogFrankovaciStroj.AutoSize = True
        Me.chb_LogFrankovaciStroj.Location = New System.Drawing.Point(11, 47)
        Me.chb_LogFrankovaciStroj.Name = "chb_LogFrankovaciStroj"
        Me.chb_LogFrankovaciStroj.Size = New System.Drawing.Size(196, 17)
        Me.chb_LogFrankovaciStroj.TabIndex = 2
        Me.chb_LogFrankovaciStroj.Text = "Logovat komunikaci s frank. strojem"
        Me.chb_LogFrankovaciStroj.UseVisualStyleBackColor = True
        '
        'btn_OpenLogDirectory
        '
        Me.btn_OpenLogDirectory.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_OpenLogDirectory.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_OpenLogDirectory.Image = My.Resources.Resources.OpenDirectory16
        Me.btn_OpenLogDirectory.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_OpenLogDirectory.Location = New System.Drawing.Point(218, 33)
        Me.btn_OpenLogDirectory.Name = "btn_OpenLogDirectory"
        Me.btn_OpenLogDirectory.Size = New System.Drawing.Size(130, 25)
        Me.btn_OpenLogDirectory.TabIndex = 11
        Me.btn_OpenLogDirectory.Text = "Otevřít adresář logů"
        Me.btn_OpenLogDirectory.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_OpenLogDirectory.UseVisualStyleBackColor = True
        '
        'ntb_PocetLogSouboru
        '
        Me.ntb_PocetLogSouboru.Location = New System.Drawing.Point(182, 116)
        Me.ntb_PocetLogSouboru.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.ntb_PocetLogSouboru.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.ntb_PocetLogSouboru.Name = "ntb_PocetLogSouboru"
        Me.ntb_PocetLogSouboru.Size = New System.Drawing.Size(87, 20)
        Me.ntb_PocetLogSouboru.TabIndex = 9
        Me.ntb_PocetLogSouboru.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ntb_PocetLogSouboru.ThousandsSeparator = True
        Me.ntb_PocetLogSouboru.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(13, 118)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(163, 13)
        Me.Label11.TabIndex = 8
        Me.Label11.Text = "Počet log souborů pro uchování:"
        '
        'chb_LogSOAP
        '
        Me.chb_LogSOAP.AutoSize = True
        Me.chb_LogSOAP.Location = New System.Drawing.Point(11, 27)
        Me.chb_LogSOAP.Name = "chb_LogSOAP"
        Me.chb_LogSOAP.Size = New System.Drawing.Size(154, 17)
        Me.chb_LogSOAP.TabIndex = 1
        Me.chb_LogSOAP.Text = "Logovat SOAP komunikaci"
        Me.chb_LogSOAP.UseVisualStyleBackColor = True
        '
        'cmb_LogSeverity
        '
        Me.cmb_LogSeverity.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_LogSeverity.FormattingEnabled = True
        Me.cmb_LogSeverity.Location = New System.Drawing.Point(182, 67)
        Me.cmb_LogSeverity.Name = "cmb_LogSeverity"
        Me.cmb_LogSeverity.Size = New System.Drawing.Size(87, 21)
        Me.cmb_LogSeverity.TabIndex = 4
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(86, 70)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(90, 13)
        Me.Label10.TabIndex = 3
        Me.Label10.Text = "Úroveň logování:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(275, 94)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(20, 13)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "kB"
        '
        'ntb_MaximumLog
        '
        Me.ntb_MaximumLog.Location = New System.Drawing.Point(182, 92)
        Me.ntb_MaximumLog.Maximum = New Decimal(New Integer() {999999, 0, 0, 0})
        Me.ntb_MaximumLog.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.ntb_MaximumLog.Name = "ntb_MaximumLog"
        Me.ntb_MaximumLog.Size = New System.Drawing.Size(87, 20)
        Me.ntb_MaximumLog.TabIndex = 6
        Me.ntb_MaximumLog.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ntb_MaximumLog.ThousandsSeparator = True
        Me.ntb_MaximumLog.Value = New Decimal(New Integer() {1024, 0, 0, 0})
        '
        'btn_ZobrazitLog
        '
        Me.btn_ZobrazitLog.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_ZobrazitLog.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_ZobrazitLog.Image = My.Resources.Resources.OpenFile16
        Me.btn_ZobrazitLog.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_ZobrazitLog.Location = New System.Drawing.Point(218, 4)
        Me.btn_ZobrazitLog.Name = "btn_ZobrazitLog"
        Me.btn_ZobrazitLog.Size = New System.Drawing.Size(130, 25)
        Me.btn_ZobrazitLog.TabIndex = 10
        Me.btn_ZobrazitLog.Text = "Zobrazit aktuální log"
        Me.btn_ZobrazitLog.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_ZobrazitLog.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(21, 94)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(155, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Maximální velikost log souboru:"
        '
        'chb_PouzivatLogovani
        '
        Me.chb_PouzivatLogovani.AutoSize = True
        Me.chb_PouzivatLogovani.Location = New System.Drawing.Point(11, 7)
        Me.chb_PouzivatLogovani.Name = "chb_PouzivatLogovani"
        Me.chb_PouzivatLogovani.Size = New System.Drawing.Size(114, 17)
        Me.chb_PouzivatLogovani.TabIndex = 0
        Me.chb_PouzivatLogovani.Text = "Používat logování"
        Me.chb_PouzivatLogovani.UseVisualStyleBackColor = True
        '
        'ctlLogAdminView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btn_OpenLogDirectory)
        Me.Controls.Add(Me.btn_ZobrazitLog)
        Me.Controls.Add(Me.chb_LogFrankovaciStroj)
        Me.Controls.Add(Me.chb_PouzivatLogovani)
        Me.Controls.Add(Me.ntb_PocetLogSouboru)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.chb_LogSOAP)
        Me.Controls.Add(Me.ntb_MaximumLog)
        Me.Controls.Add(Me.cmb_LogSeverity)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label10)
        Me.Name = "ctlLogAdminView"
        Me.Size = New System.Drawing.Size(359, 141)
        CType(Me.ntb_PocetLogSouboru, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ntb_MaximumLog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btn_OpenLogDirectory As System.Windows.Forms.Button
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btn_ZobrazitLog As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ntb_PocetLogSouboru As System.Windows.Forms.NumericUpDown
    Friend WithEvents chb_LogSOAP As System.Windows.Forms.CheckBox
    Friend WithEvents cmb_LogSeverity As System.Windows.Forms.ComboBox
    Friend WithEvents ntb_MaximumLog As System.Windows.Forms.NumericUpDown
    Friend WithEvents chb_PouzivatLogovani As System.Windows.Forms.CheckBox
    Friend WithEvents chb_LogFrankovaciStroj As System.Windows.Forms.CheckBox

End Class
