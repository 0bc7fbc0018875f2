Partial Class frmCaller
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
    Friend WithEvents txtCaller As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtInstance As System.Windows.Forms.TextBox
    Friend WithEvents btnSelectInstance As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtCaller = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtInstance = New System.Windows.Forms.TextBox
        Me.btnSelectInstance = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 20)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Volání:"
        '
        'txtCaller
        '
        Me.txtCaller.Location = New System.Drawing.Point(80, 16)
        Me.txtCaller.Name = "txtCaller"
        Me.txtCaller.Size = New System.Drawing.Size(200, 20)
        Me.txtCaller.TabIndex = 1
        Me.txtCaller.Text = ""
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 20)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Instance:"
        '
        'txtInstance
        '
        Me.txtInstance.Location = New System.Drawing.Point(80, 48)
        Me.txtInstance.Name = "txtInstance"
        Me.txtInstance.ReadOnly = True
        Me.txtInstance.Size = New System.Drawing.Size(168, 20)
        Me.txtInstance.TabIndex = 3
        Me.txtInstance.Text = ""
        '
        'btnSelectInstance
        '
        Me.btnSelectInstance.Location = New System.Drawing.Point(256, 48)
        Me.btnSelectInstance.Name = "btnSelectInstance"
        Me.btnSelectInstance.Size = New System.Drawing.Size(24, 20)
        Me.btnSelectInstance.TabIndex = 4
        Me.btnSelectInstance.Text = "..."
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(120, 88)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.TabIndex = 5
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(205, 88)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "Storno"
        '
        'frmCaller
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(292, 124)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnSelectInstance)
        Me.Controls.Add(Me.txtInstance)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtCaller)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCaller"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Volání"
        Me.ResumeLayout(False)

    End Sub
End Class
