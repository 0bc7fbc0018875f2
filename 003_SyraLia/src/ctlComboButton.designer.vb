<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlComboButton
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
        Me.components = New System.ComponentModel.Container()
        Me.fButton = New System.Windows.Forms.Button()
        Me.toolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.fComboBox = New SyraLia.ComboBoxEx_AutoComplete_DropDownList()
        Me.SuspendLayout()
        '
        'fButton
        '
        Me.fButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fButton.FlatAppearance.BorderColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.fButton.FlatAppearance.BorderSize = 0
        Me.fButton.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.fButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.fButton.Location = New System.Drawing.Point(93, 0)
        Me.fButton.Margin = New System.Windows.Forms.Padding(0)
        Me.fButton.Name = "fButton"
        Me.fButton.Padding = New System.Windows.Forms.Padding(0, 0, 2, 2)
        Me.fButton.Size = New System.Drawing.Size(20, 20)
        Me.fButton.TabIndex = 1
        Me.fButton.UseVisualStyleBackColor = True
        '
        'toolTip
        '
        Me.toolTip.AutomaticDelay = 250
        Me.toolTip.AutoPopDelay = 5000
        Me.toolTip.InitialDelay = 250
        Me.toolTip.ReshowDelay = 50
        '
        'fComboBox
        '
        Me.fComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fComboBox.FormattingEnabled = True
        Me.fComboBox.Location = New System.Drawing.Point(0, 0)
        Me.fComboBox.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.fComboBox.Name = "fComboBox"
        Me.fComboBox.Size = New System.Drawing.Size(90, 21)
        Me.fComboBox.TabIndex = 0
        '
        'ctlComboButton
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.fButton)
        Me.Controls.Add(Me.fComboBox)
        Me.Name = "ctlComboButton"
        Me.Size = New System.Drawing.Size(113, 21)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents fComboBox As ComboBoxEx_AutoComplete_DropDownList
    Private WithEvents fButton As System.Windows.Forms.Button
    Friend WithEvents toolTip As System.Windows.Forms.ToolTip
End Class
