<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlTextDate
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
        Me.txDate = New System.Windows.Forms.TextBox
        Me.btDate = New System.Windows.Forms.Button
        Me.components = New System.ComponentModel.Container
        Me.toolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'txDate
        '
        Me.txDate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
        Or System.Windows.Forms.AnchorStyles.Left) _
        Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txDate.Location = New System.Drawing.Point(0, 0)
        Me.txDate.Name = "txDate"
        Me.txDate.Size = New System.Drawing.Size(208, 20)
        Me.txDate.TabIndex = 0
        Me.toolTip.SetToolTip(Me.txDate, "Zadej den/měsíc/rok nebo den.měsíc.rok .")
        '
        'btDate
        '
        Me.btDate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btDate.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btDate.FlatAppearance.BorderColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.btDate.FlatAppearance.BorderSize = 0
        Me.btDate.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.btDate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btDate.Image = My.Resources.Resources.Date16
        Me.btDate.Location = New System.Drawing.Point(209, 1)
        Me.btDate.Name = "btDate"
        Me.btDate.Size = New System.Drawing.Size(20, 18)
        Me.btDate.TabIndex = 1
        Me.toolTip.SetToolTip(Me.btDate, "Výběr datumu")
        Me.btDate.UseVisualStyleBackColor = True
        '
        'toolTip
        '
        Me.toolTip.Tag = ""
        '
        'ctlTextDate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btDate)
        Me.Controls.Add(Me.txDate)
        Me.Name = "ctlTextDate"
        Me.Size = New System.Drawing.Size(230, 21)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txDate As System.Windows.Forms.TextBox
    Friend WithEvents btDate As System.Windows.Forms.Button
    Friend WithEvents toolTip As System.Windows.Forms.ToolTip

End Class
