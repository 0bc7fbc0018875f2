Partial Class frmConnectionStringBuilder
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtUser As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtPass As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents chkNT As System.Windows.Forms.CheckBox
    Friend WithEvents pnlUserPass As System.Windows.Forms.Panel
    Friend WithEvents boxDB As System.Windows.Forms.ComboBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents boxServer As System.Windows.Forms.ComboBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtAddParam As System.Windows.Forms.TextBox
    Friend WithEvents chkVerifyMasterOnly As System.Windows.Forms.CheckBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtUser = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtPass = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.chkNT = New System.Windows.Forms.CheckBox
        Me.pnlUserPass = New System.Windows.Forms.Panel
        Me.boxDB = New System.Windows.Forms.ComboBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.boxServer = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtAddParam = New System.Windows.Forms.TextBox
        Me.chkVerifyMasterOnly = New System.Windows.Forms.CheckBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlUserPass.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 21)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Server:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtUser
        '
        Me.txtUser.Location = New System.Drawing.Point(112, 8)
        Me.txtUser.Name = "txtUser"
        Me.txtUser.Size = New System.Drawing.Size(168, 20)
        Me.txtUser.TabIndex = 1
        Me.txtUser.Text = ""
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 20)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Uživatel"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 152)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(100, 21)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Databáze"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtPass
        '
        Me.txtPass.Location = New System.Drawing.Point(112, 40)
        Me.txtPass.Name = "txtPass"
        Me.txtPass.PasswordChar = "*"c
        Me.txtPass.Size = New System.Drawing.Size(168, 20)
        Me.txtPass.TabIndex = 3
        Me.txtPass.Text = ""
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(8, 40)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(100, 20)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "Heslo"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkNT
        '
        Me.chkNT.Location = New System.Drawing.Point(112, 48)
        Me.chkNT.Name = "chkNT"
        Me.chkNT.Size = New System.Drawing.Size(168, 24)
        Me.chkNT.TabIndex = 2
        Me.chkNT.Text = "NT autentizace"
        '
        'pnlUserPass
        '
        Me.pnlUserPass.Controls.Add(Me.Label2)
        Me.pnlUserPass.Controls.Add(Me.txtPass)
        Me.pnlUserPass.Controls.Add(Me.Label5)
        Me.pnlUserPass.Controls.Add(Me.txtUser)
        Me.pnlUserPass.Location = New System.Drawing.Point(0, 72)
        Me.pnlUserPass.Name = "pnlUserPass"
        Me.pnlUserPass.Size = New System.Drawing.Size(280, 72)
        Me.pnlUserPass.TabIndex = 3
        '
        'boxDB
        '
        Me.boxDB.Location = New System.Drawing.Point(112, 152)
        Me.boxDB.Name = "boxDB"
        Me.boxDB.Size = New System.Drawing.Size(168, 21)
        Me.boxDB.TabIndex = 5
        '
        'Button1
        '
        Me.Button1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button1.Location = New System.Drawing.Point(208, 280)
        Me.Button1.Name = "Button1"
        Me.Button1.TabIndex = 9
        Me.Button1.Text = "Storno"
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(128, 280)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.TabIndex = 8
        Me.btnOK.Text = "OK"
        '
        'boxServer
        '
        Me.boxServer.Location = New System.Drawing.Point(112, 16)
        Me.boxServer.Name = "boxServer"
        Me.boxServer.Size = New System.Drawing.Size(168, 21)
        Me.boxServer.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 192)
        Me.Label3.Name = "Label3"
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Další parametry"
        '
        'txtAddParam
        '
        Me.txtAddParam.Location = New System.Drawing.Point(112, 192)
        Me.txtAddParam.Name = "txtAddParam"
        Me.txtAddParam.Size = New System.Drawing.Size(168, 20)
        Me.txtAddParam.TabIndex = 7
        Me.txtAddParam.Text = ""
        '
        'chkVerifyMasterOnly
        '
        Me.chkVerifyMasterOnly.Checked = True
        Me.chkVerifyMasterOnly.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkVerifyMasterOnly.Location = New System.Drawing.Point(16, 240)
        Me.chkVerifyMasterOnly.Name = "chkVerifyMasterOnly"
        Me.chkVerifyMasterOnly.Size = New System.Drawing.Size(264, 24)
        Me.chkVerifyMasterOnly.TabIndex = 10
        Me.chkVerifyMasterOnly.Text = "Neověřovat existenci databáze"
        Me.ToolTip1.SetToolTip(Me.chkVerifyMasterOnly, "Ověří možnost připojení pouze k master databázi, ne ke skutečně vybrané databázi")
        '
        'frmConnectionStringBuilder
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.Button1
        Me.ClientSize = New System.Drawing.Size(292, 312)
        Me.Controls.Add(Me.chkVerifyMasterOnly)
        Me.Controls.Add(Me.txtAddParam)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.boxServer)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.boxDB)
        Me.Controls.Add(Me.pnlUserPass)
        Me.Controls.Add(Me.chkNT)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConnectionStringBuilder"
        Me.ShowInTaskbar = False
        Me.Text = "Připojení k databázi"
        Me.pnlUserPass.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
