Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents lstInstances As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents lstSettings As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lstCallers As System.Windows.Forms.ListView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents boxCallerTest As System.Windows.Forms.ComboBox
    Friend WithEvents btnTest As System.Windows.Forms.Button
    Friend WithEvents boxSettingTest As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tcMain As System.Windows.Forms.TabControl
    Friend WithEvents tpInstance As System.Windows.Forms.TabPage
    Friend WithEvents mnuInstance As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuInstanceDel As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCaller As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuCallerDel As System.Windows.Forms.MenuItem
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMain))
        Me.tcMain = New System.Windows.Forms.TabControl
        Me.tpInstance = New System.Windows.Forms.TabPage
        Me.lstSettings = New System.Windows.Forms.ListView
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.lstInstances = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.mnuInstance = New System.Windows.Forms.ContextMenu
        Me.mnuInstanceDel = New System.Windows.Forms.MenuItem
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.lstCallers = New System.Windows.Forms.ListView
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.mnuCaller = New System.Windows.Forms.ContextMenu
        Me.mnuCallerDel = New System.Windows.Forms.MenuItem
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.boxSettingTest = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnTest = New System.Windows.Forms.Button
        Me.boxCallerTest = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.tcMain.SuspendLayout()
        Me.tpInstance.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.SuspendLayout()
        '
        'tcMain
        '
        Me.tcMain.Controls.Add(Me.tpInstance)
        Me.tcMain.Controls.Add(Me.TabPage3)
        Me.tcMain.Controls.Add(Me.TabPage2)
        Me.tcMain.Controls.Add(Me.TabPage1)
        Me.tcMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tcMain.Location = New System.Drawing.Point(0, 0)
        Me.tcMain.Name = "tcMain"
        Me.tcMain.SelectedIndex = 0
        Me.tcMain.Size = New System.Drawing.Size(448, 374)
        Me.tcMain.TabIndex = 0
        '
        'tpInstance
        '
        Me.tpInstance.Controls.Add(Me.lstSettings)
        Me.tpInstance.Controls.Add(Me.lstInstances)
        Me.tpInstance.Location = New System.Drawing.Point(4, 22)
        Me.tpInstance.Name = "tpInstance"
        Me.tpInstance.Size = New System.Drawing.Size(440, 348)
        Me.tpInstance.TabIndex = 0
        Me.tpInstance.Text = "Instance"
        '
        'lstSettings
        '
        Me.lstSettings.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstSettings.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader2, Me.ColumnHeader3})
        Me.lstSettings.Enabled = False
        Me.lstSettings.FullRowSelect = True
        Me.lstSettings.GridLines = True
        Me.lstSettings.Location = New System.Drawing.Point(0, 152)
        Me.lstSettings.Name = "lstSettings"
        Me.lstSettings.Size = New System.Drawing.Size(440, 200)
        Me.lstSettings.TabIndex = 1
        Me.lstSettings.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Nastavení"
        Me.ColumnHeader2.Width = 150
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Hodnota"
        Me.ColumnHeader3.Width = 150
        '
        'lstInstances
        '
        Me.lstInstances.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstInstances.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.lstInstances.ContextMenu = Me.mnuInstance
        Me.lstInstances.FullRowSelect = True
        Me.lstInstances.GridLines = True
        Me.lstInstances.Location = New System.Drawing.Point(0, 0)
        Me.lstInstances.Name = "lstInstances"
        Me.lstInstances.Size = New System.Drawing.Size(440, 168)
        Me.lstInstances.TabIndex = 0
        Me.lstInstances.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Instance"
        Me.ColumnHeader1.Width = 300
        '
        'mnuInstance
        '
        Me.mnuInstance.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuInstanceDel})
        '
        'mnuInstanceDel
        '
        Me.mnuInstanceDel.Index = 0
        Me.mnuInstanceDel.Text = "Smazat"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.lstCallers)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(440, 348)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Volání"
        '
        'lstCallers
        '
        Me.lstCallers.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstCallers.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader5, Me.ColumnHeader4})
        Me.lstCallers.ContextMenu = Me.mnuCaller
        Me.lstCallers.FullRowSelect = True
        Me.lstCallers.GridLines = True
        Me.lstCallers.Location = New System.Drawing.Point(0, 0)
        Me.lstCallers.Name = "lstCallers"
        Me.lstCallers.Size = New System.Drawing.Size(440, 352)
        Me.lstCallers.TabIndex = 1
        Me.lstCallers.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Volání"
        Me.ColumnHeader5.Width = 300
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Instance"
        Me.ColumnHeader4.Width = 130
        '
        'mnuCaller
        '
        Me.mnuCaller.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuCallerDel})
        '
        'mnuCallerDel
        '
        Me.mnuCallerDel.Index = 0
        Me.mnuCallerDel.Text = "Smazat"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.boxSettingTest)
        Me.TabPage2.Controls.Add(Me.Label2)
        Me.TabPage2.Controls.Add(Me.btnTest)
        Me.TabPage2.Controls.Add(Me.boxCallerTest)
        Me.TabPage2.Controls.Add(Me.Label1)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(440, 348)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Test"
        '
        'boxSettingTest
        '
        Me.boxSettingTest.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.boxSettingTest.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.boxSettingTest.Location = New System.Drawing.Point(104, 48)
        Me.boxSettingTest.Name = "boxSettingTest"
        Me.boxSettingTest.Size = New System.Drawing.Size(328, 20)
        Me.boxSettingTest.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 21)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Nastavení:"
        '
        'btnTest
        '
        Me.btnTest.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnTest.Location = New System.Drawing.Point(360, 88)
        Me.btnTest.Name = "btnTest"
        Me.btnTest.TabIndex = 4
        Me.btnTest.Text = "Test"
        '
        'boxCallerTest
        '
        Me.boxCallerTest.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.boxCallerTest.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.boxCallerTest.Location = New System.Drawing.Point(104, 16)
        Me.boxCallerTest.Name = "boxCallerTest"
        Me.boxCallerTest.Size = New System.Drawing.Size(328, 20)
        Me.boxCallerTest.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 21)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Volání:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.TextBox1)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(440, 348)
        Me.TabPage1.TabIndex = 3
        Me.TabPage1.Text = "O Aplikaci"
        '
        'TextBox1
        '
        Me.TextBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox1.Location = New System.Drawing.Point(8, 48)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.Size = New System.Drawing.Size(424, 296)
        Me.TextBox1.TabIndex = 2
        Me.TextBox1.Text = "1.0.1" & ChrW(13) & ChrW(10) & "- odvozená nastavení" & ChrW(13) & ChrW(10) & _
            "- podpora doplňujících parametrů ve wizardu pro Connection String" & ChrW(13) & ChrW(10) & _
            "- oprava zobrazení titulku aplikace při volání GUI přes knihovnu AthenaSettings" & ChrW(13) & ChrW(10) & _
            ChrW(13) & ChrW(10) & "1.0.0" & ChrW(13) & ChrW(10) & "- 1. verze"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 24)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(100, 16)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "Historie aplikace:"
        '
        'Label3
        '
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label3.Location = New System.Drawing.Point(0, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(440, 23)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Athena Setter"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmMain
        '
        Me.ClientSize = New System.Drawing.Size(448, 374)
        Me.Controls.Add(Me.tcMain)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(400, 400)
        Me.Name = "frmMain"
        Me.Text = "AthenA Settings"
        Me.tcMain.ResumeLayout(False)
        Me.tpInstance.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
