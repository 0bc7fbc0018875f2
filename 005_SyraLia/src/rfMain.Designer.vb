<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class rfMain
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm

    'Form overrides dispose to clean up the component list.
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        Try
            SupportPlugins.Instance.Log(MyBase.ToString)
            MyBase.Dispose(disposing)
        Catch ex As AccessViolationException
            SupportPlugins.Instance.LogError(ex, Me.ToString)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(rfMain))
        Me.rcMain = New DevExpress.XtraBars.Ribbon.RibbonControl()
        Me.bdcMain = New DevExpress.XtraBars.BarAndDockingController(Me.components)
        Me.rpModuly = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.rpgPluginy = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.rsbMain = New DevExpress.XtraBars.Ribbon.RibbonStatusBar()
        Me.BarSubItemModuly = New DevExpress.XtraBars.BarSubItem()
        Me.bbiPosition = New DevExpress.XtraBars.BarButtonItem()
        Me.pcClientPanel = New System.Windows.Forms.Panel()
        Me.Bar3 = New DevExpress.XtraBars.Bar()
        Me.Bar2 = New DevExpress.XtraBars.Bar()
        Me.Bar1 = New DevExpress.XtraBars.Bar()
        CType(Me.rcMain, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bdcMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'rcMain
        '
        Me.rcMain.ApplicationIcon = My.Resources.favicon32
        Me.rcMain.Controller = Me.bdcMain
        Me.rcMain.ItemAnimationLength = 0
        Me.rcMain.Location = New System.Drawing.Point(0, 0)
        Me.rcMain.MaxItemId = 79
        Me.rcMain.Name = "rcMain"
        Me.rcMain.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.rpModuly})
        Me.rcMain.SelectedPage = Me.rpModuly
        Me.rcMain.Size = New System.Drawing.Size(792, 148)
        Me.rcMain.StatusBar = Me.rsbMain
        Me.rcMain.ToolbarLocation = DevExpress.XtraBars.Ribbon.RibbonQuickAccessToolbarLocation.Hidden
        '
        'bdcMain
        '
        Me.bdcMain.LookAndFeel.SkinName = "Blue"
        Me.bdcMain.LookAndFeel.UseDefaultLookAndFeel = False
        Me.bdcMain.PropertiesBar.AllowLinkLighting = False
        '
        'rpModuly
        '
        Me.rpModuly.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.rpgPluginy})
        Me.rpModuly.Name = "rpModuly"
        Me.rpModuly.Text = "Moduly"
        '
        'rpgPluginy
        '
        Me.rpgPluginy.Name = "rpgPluginy"
        Me.rpgPluginy.ShowCaptionButton = False
        Me.rpgPluginy.Text = "Pluginy"
        '
        'rsbMain
        '
        Me.rsbMain.Location = New System.Drawing.Point(0, 576)
        Me.rsbMain.Name = "rsbMain"
        Me.rsbMain.Ribbon = Me.rcMain
        Me.rsbMain.Size = New System.Drawing.Size(792, 23)
        '
        'BarSubItemModuly
        '
        Me.BarSubItemModuly.Caption = "Moduly"
        Me.BarSubItemModuly.Id = 68
        Me.BarSubItemModuly.Name = "BarSubItemModuly"
        '
        'bbiPosition
        '
        Me.bbiPosition.Caption = "Pozice"
        Me.bbiPosition.Id = 55
        Me.bbiPosition.Name = "bbiPosition"
        '
        'pcClientPanel
        '
        Me.pcClientPanel.AutoScroll = True
        Me.pcClientPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.pcClientPanel.BackColor = System.Drawing.Color.Transparent
        Me.pcClientPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pcClientPanel.Location = New System.Drawing.Point(0, 148)
        Me.pcClientPanel.Name = "pcClientPanel"
        Me.pcClientPanel.Size = New System.Drawing.Size(792, 428)
        Me.pcClientPanel.TabIndex = 2
        '
        'Bar3
        '
        Me.Bar3.BarName = "Status bar"
        Me.Bar3.DockCol = 0
        Me.Bar3.DockStyle = DevExpress.XtraBars.BarDockStyle.Bottom
        Me.Bar3.Text = "Status bar"
        '
        'Bar2
        '
        Me.Bar2.BarName = "Main menu"
        Me.Bar2.DockCol = 0
        Me.Bar2.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.Bar2.Text = "Main menu"
        '
        'Bar1
        '
        Me.Bar1.BarName = "Tools"
        Me.Bar1.DockCol = 0
        Me.Bar1.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.Bar1.Text = "Tools"
        '
        'rfMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(792, 599)
        Me.Controls.Add(Me.pcClientPanel)
        Me.Controls.Add(Me.rsbMain)
        Me.Controls.Add(Me.rcMain)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(500, 450)
        Me.Name = "rfMain"
        Me.Ribbon = Me.rcMain
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.StatusBar = Me.rsbMain
        Me.Text = "SyraLia"
        CType(Me.rcMain, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bdcMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pcClientPanel As System.Windows.Forms.Panel
    Private WithEvents rcMain As DevExpress.XtraBars.Ribbon.RibbonControl
    Private WithEvents rsbMain As DevExpress.XtraBars.Ribbon.RibbonStatusBar
    Private WithEvents bdcMain As DevExpress.XtraBars.BarAndDockingController
    Private WithEvents bbiPosition As DevExpress.XtraBars.BarButtonItem
    Private WithEvents rpModuly As DevExpress.XtraBars.Ribbon.RibbonPage
    Private WithEvents rpgPluginy As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents BarSubItemModuly As DevExpress.XtraBars.BarSubItem
    Friend WithEvents BarButtonItemClose As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Bar3 As DevExpress.XtraBars.Bar
    Friend WithEvents Bar2 As DevExpress.XtraBars.Bar
    Friend WithEvents Bar1 As DevExpress.XtraBars.Bar
End Class
