<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlSidebar = New System.Windows.Forms.Panel
        Me.splitSidebar = New System.Windows.Forms.SplitContainer
        Me.trvModules = New System.Windows.Forms.TreeView
        Me.pnlPluginList = New System.Windows.Forms.Panel
        Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.lblSelectedPlugin = New System.Windows.Forms.Label
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.ToolStrip = New System.Windows.Forms.ToolStrip
        Me.BottomToolStripPanel = New System.Windows.Forms.ToolStripPanel
        Me.TopToolStripPanel = New System.Windows.Forms.ToolStripPanel
        Me.MenuStrip = New System.Windows.Forms.MenuStrip
        Me.RightToolStripPanel = New System.Windows.Forms.ToolStripPanel
        Me.LeftToolStripPanel = New System.Windows.Forms.ToolStripPanel
        Me.ContentPanel = New System.Windows.Forms.ToolStripContentPanel
        Me.pnlModule = New System.Windows.Forms.Panel
        Me.pnlSidebar.SuspendLayout()
        Me.splitSidebar.Panel1.SuspendLayout()
        Me.splitSidebar.Panel2.SuspendLayout()
        Me.splitSidebar.SuspendLayout()
        Me.pnlPluginList.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlSidebar
        '
        Me.pnlSidebar.Controls.Add(Me.splitSidebar)
        Me.pnlSidebar.Controls.Add(Me.Panel2)
        Me.pnlSidebar.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlSidebar.Location = New System.Drawing.Point(0, 49)
        Me.pnlSidebar.Name = "pnlSidebar"
        Me.pnlSidebar.Size = New System.Drawing.Size(128, 627)
        Me.pnlSidebar.TabIndex = 9
        '
        'splitSidebar
        '
        Me.splitSidebar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitSidebar.IsSplitterFixed = True
        Me.splitSidebar.Location = New System.Drawing.Point(0, 32)
        Me.splitSidebar.Name = "splitSidebar"
        Me.splitSidebar.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splitSidebar.Panel1
        '
        Me.splitSidebar.Panel1.Controls.Add(Me.trvModules)
        '
        'splitSidebar.Panel2
        '
        Me.splitSidebar.Panel2.Controls.Add(Me.pnlPluginList)
        Me.splitSidebar.Size = New System.Drawing.Size(128, 595)
        Me.splitSidebar.SplitterDistance = 556
        Me.splitSidebar.TabIndex = 5
        '
        'trvModules
        '
        Me.trvModules.Dock = System.Windows.Forms.DockStyle.Fill
        Me.trvModules.FullRowSelect = True
        Me.trvModules.HideSelection = False
        Me.trvModules.ItemHeight = 32
        Me.trvModules.Location = New System.Drawing.Point(0, 0)
        Me.trvModules.Name = "trvModules"
        Me.trvModules.Scrollable = False
        Me.trvModules.ShowRootLines = False
        Me.trvModules.Size = New System.Drawing.Size(128, 556)
        Me.trvModules.TabIndex = 2
        '
        'pnlPluginList
        '
        Me.pnlPluginList.Controls.Add(Me.RadioButton2)
        Me.pnlPluginList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlPluginList.Location = New System.Drawing.Point(0, 0)
        Me.pnlPluginList.Name = "pnlPluginList"
        Me.pnlPluginList.Size = New System.Drawing.Size(128, 35)
        Me.pnlPluginList.TabIndex = 0
        '
        'RadioButton2
        '
        Me.RadioButton2.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.RadioButton2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.RadioButton2.Location = New System.Drawing.Point(0, -1)
        Me.RadioButton2.Margin = New System.Windows.Forms.Padding(0)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(128, 36)
        Me.RadioButton2.TabIndex = 14
        Me.RadioButton2.Text = "Výpravna"
        Me.RadioButton2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton2.UseVisualStyleBackColor = True
        Me.RadioButton2.Visible = False
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel2.Controls.Add(Me.lblSelectedPlugin)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(128, 32)
        Me.Panel2.TabIndex = 0
        '
        'lblSelectedPlugin
        '
        Me.lblSelectedPlugin.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblSelectedPlugin.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblSelectedPlugin.Location = New System.Drawing.Point(0, 0)
        Me.lblSelectedPlugin.Name = "lblSelectedPlugin"
        Me.lblSelectedPlugin.Size = New System.Drawing.Size(124, 28)
        Me.lblSelectedPlugin.TabIndex = 0
        Me.lblSelectedPlugin.Text = "SyraLia"
        Me.lblSelectedPlugin.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(128, 49)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(4, 627)
        Me.Splitter1.TabIndex = 10
        Me.Splitter1.TabStop = False
        '
        'ToolStrip
        '
        Me.ToolStrip.AutoSize = False
        Me.ToolStrip.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.ToolStrip.Location = New System.Drawing.Point(0, 24)
        Me.ToolStrip.Name = "ToolStrip"
        Me.ToolStrip.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStrip.Size = New System.Drawing.Size(910, 25)
        Me.ToolStrip.TabIndex = 6
        Me.ToolStrip.Text = "ToolStrip"
        '
        'BottomToolStripPanel
        '
        Me.BottomToolStripPanel.Location = New System.Drawing.Point(0, 0)
        Me.BottomToolStripPanel.Name = "BottomToolStripPanel"
        Me.BottomToolStripPanel.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.BottomToolStripPanel.RowMargin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.BottomToolStripPanel.Size = New System.Drawing.Size(0, 0)
        '
        'TopToolStripPanel
        '
        Me.TopToolStripPanel.Location = New System.Drawing.Point(0, 0)
        Me.TopToolStripPanel.Name = "TopToolStripPanel"
        Me.TopToolStripPanel.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.TopToolStripPanel.RowMargin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.TopToolStripPanel.Size = New System.Drawing.Size(0, 0)
        '
        'MenuStrip
        '
        Me.MenuStrip.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip.Name = "MenuStrip"
        Me.MenuStrip.Size = New System.Drawing.Size(910, 24)
        Me.MenuStrip.TabIndex = 5
        Me.MenuStrip.Text = "MenuStrip"
        '
        'RightToolStripPanel
        '
        Me.RightToolStripPanel.Location = New System.Drawing.Point(0, 0)
        Me.RightToolStripPanel.Name = "RightToolStripPanel"
        Me.RightToolStripPanel.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.RightToolStripPanel.RowMargin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.RightToolStripPanel.Size = New System.Drawing.Size(0, 0)
        '
        'LeftToolStripPanel
        '
        Me.LeftToolStripPanel.Location = New System.Drawing.Point(0, 0)
        Me.LeftToolStripPanel.Name = "LeftToolStripPanel"
        Me.LeftToolStripPanel.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.LeftToolStripPanel.RowMargin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.LeftToolStripPanel.Size = New System.Drawing.Size(0, 0)
        '
        'ContentPanel
        '
        Me.ContentPanel.Size = New System.Drawing.Size(872, 151)
        '
        'pnlModule
        '
        Me.pnlModule.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlModule.Location = New System.Drawing.Point(135, 51)
        Me.pnlModule.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlModule.Name = "pnlModule"
        Me.pnlModule.Size = New System.Drawing.Size(775, 625)
        Me.pnlModule.TabIndex = 11
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(910, 676)
        Me.Controls.Add(Me.pnlModule)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.pnlSidebar)
        Me.Controls.Add(Me.ToolStrip)
        Me.Controls.Add(Me.MenuStrip)
        Me.DoubleBuffered = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MenuStrip
        Me.MinimumSize = New System.Drawing.Size(796, 580)
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultBounds
        Me.Text = "SyraLia"
        Me.pnlSidebar.ResumeLayout(False)
        Me.splitSidebar.Panel1.ResumeLayout(False)
        Me.splitSidebar.Panel2.ResumeLayout(False)
        Me.splitSidebar.ResumeLayout(False)
        Me.pnlPluginList.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents pnlSidebar As System.Windows.Forms.Panel
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents lblSelectedPlugin As System.Windows.Forms.Label
    Friend WithEvents splitSidebar As System.Windows.Forms.SplitContainer
    Friend WithEvents trvModules As System.Windows.Forms.TreeView
    Friend WithEvents pnlPluginList As System.Windows.Forms.Panel
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents ToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents BottomToolStripPanel As System.Windows.Forms.ToolStripPanel
    Friend WithEvents TopToolStripPanel As System.Windows.Forms.ToolStripPanel
    Friend WithEvents MenuStrip As System.Windows.Forms.MenuStrip
    Friend WithEvents RightToolStripPanel As System.Windows.Forms.ToolStripPanel
    Friend WithEvents LeftToolStripPanel As System.Windows.Forms.ToolStripPanel
    Friend WithEvents ContentPanel As System.Windows.Forms.ToolStripContentPanel
    Friend WithEvents pnlModule As System.Windows.Forms.Panel

End Class
