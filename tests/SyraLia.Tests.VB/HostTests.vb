Imports SyraLia
Imports SyraLiaBootPluginLoader
Imports DevExpress.XtraBars

''' <summary>
''' The host (005): plug-in loading from PluginSources.xml, the boot stage's rules, and rfMain with a
''' modules plug-in (its AAC menu as ribbon items, closing and the saved position).
''' </summary>
Public Class HostTests

    ''' <summary>
    ''' The shipped plug-in list next to the assembly; WithSources overwrites this same file, and
    ''' tests that need other entries rely on it being restored.
    ''' </summary>
    Private Shared ReadOnly Sources As String = Path.Combine(BaseUtils.Utils.GetAsmDirectory, "PluginSources.xml")

    ''' <summary>Boot entries of the shipped file, then the given ones.</summary>
    Private Shared Function SourcesXml(ParamArray entries As String()) As String
        ' Every generated list starts with the LogPlugin boot entry, and tests add Reader and
        ' Loader as needed, so missing or duplicate boot plug-ins can be built.
        Return "<PluginSources>" &
            "<Plugin assembly='SyraLia.exe' class='SyraLiaBootPluginLoader.LogPlugin' boot='true'/>" &
            String.Join("", entries) & "</PluginSources>"
    End Function

    Private Const Reader As String = "<Plugin assembly='SyraLia.exe' class='SyraLiaBootPluginLoader.SettingsReaderPlugin' boot='true'/>"
    Private Const Loader As String = "<Plugin assembly='SyraLia.exe' class='SyraLiaBootPluginLoader.BootPluginLoaderPlugin' boot='true'/>"

    ''' <summary>Runs the action with PluginSources.xml replaced, then puts the shipped file back.</summary>
    Private Shared Sub WithSources(xml As String, action As Action)
        ' The shipped text is read before it is overwritten, so the Finally block can restore it
        ' even when the action throws.
        Dim shipped As String = File.ReadAllText(Sources)
        File.WriteAllText(Sources, xml)
        Try
            action()
        Finally
            File.WriteAllText(Sources, shipped)
        End Try
    End Sub

    <Fact>
    Public Sub Loader_ReadsShippedSourcesAndFiltersByAllowedPlugins()
        Dim loader As New BootPluginLoaderPlugin
        ' With an empty last argument the result is the three boot plug-ins in file order,
        ' although "PluginTest" is the only allowed name, so the allowed list does not remove them
        ' here.
        Dim boot As IPlugin() = loader.ScanPlugins({"PluginTest"}, Sources, "")
        Assert.Equal({GetType(LogPlugin), GetType(SettingsReaderPlugin), GetType(BootPluginLoaderPlugin)}, boot.Select(Function(p) p.GetType))

        ' Nothing as the allowed list applies no filter, and "SyraLia" yields the two plug-ins in
        ' file order.
        Assert.Equal({"PluginTest", "Skenovna2"}, loader.ScanPlugins(Nothing, Sources, "SyraLia").Select(Function(p) p.GetPluginInfo.Key))
        ' The allowed list is matched against each plug-in's key, and unknown names such as "Jiny"
        ' are ignored.
        Assert.Single(loader.ScanPlugins({"Jiny", "PluginTest"}, Sources, "SyraLia"))
        Assert.Empty(loader.ScanPlugins({"Jiny"}, Sources, "SyraLia"))
    End Sub

    <Fact>
    Public Sub BootStage_NeedsOneSettingsReaderAndOneLoader()
        ' Without a settings reader the boot stage throws, naming ISettingsReaderPlugin, and with
        ' two loaders it throws naming IPluginLoaderPlugin, so each of the two is needed exactly
        ' once.
        WithSources(SourcesXml(Loader), Sub()
                                            Dim ex = Assert.Throws(Of Exception)(Sub() Utils.InitBootPlugins(New TPlugins))
                                            Assert.Contains("ISettingsReaderPlugin", ex.Message)
                                        End Sub)
        WithSources(SourcesXml(Reader, Loader, Loader), Sub()
                                                            Dim ex = Assert.Throws(Of Exception)(Sub() Utils.InitBootPlugins(New TPlugins))
                                                            Assert.Contains("IPluginLoaderPlugin", ex.Message)
                                                        End Sub)
    End Sub

    <Fact>
    Public Sub RfMain_ModuleMenuBecomesRibbonItems_AndClosingSavesPosition()
        Dim xml As String = SourcesXml(Reader, Loader,
            "<Plugin assembly='SyraLiaBase.dll' class='SyraLia.TestPlugin'/>",
            "<Plugin assembly='SyraLia.Tests.VB.dll' class='SyraLia.Tests.HostTestPlugin'/>")
        WithSources(xml, Sub()
                             ' The form is created inside WithSources, so its start-up reads the
                             ' replaced list.
                             Dim form As New rfMain
                             form.Show()
                             ' Two modules plug-ins: page "Moduly" lists both, nothing is opened yet.
                             Dim pluginItems = form.Ribbon.Pages(0).Groups(0).ItemLinks.Select(Function(l) l.Item).ToList
                             Assert.Equal({"Testovací plugin", "Hostitelský test"}, pluginItems.Select(Function(i) i.Caption))

                             ' Opening the module runs HostTestControl's constructor, and its AAC
                             ' page shows up as ribbon page 1 with the group "Skupina".
                             pluginItems(1).PerformClick()
                             Dim group = form.Ribbon.Pages(1).Groups(0)
                             Assert.Equal("Skupina", group.Text)
                             ' Clicks is a shared field that is never reset, so the expected 1
                             ' assumes this is the first click in the test run.
                             group.ItemLinks(0).Item.PerformClick()
                             Assert.Equal(1, HostTestControl.Clicks)

                             ' The combo: a pick reaches the module; typed text selects nothing and does not throw.
                             Dim combo = DirectCast(group.ItemLinks(1).Item, BarEditItem)
                             Dim edit = DirectCast(combo.Edit, DevExpress.XtraEditors.Repository.RepositoryItemComboBox)
                             ' Item 1 is "B" because the combo was built from the list {a, b}, and
                             ' the pick must arrive as the module's SelectedItem.
                             combo.EditValue = edit.Items(1)
                             Assert.Equal("B", HostTestControl.Combo.SelectedItem.ID)
                             HostTestControl.Combo.Text = "psaný text"
                             Assert.Equal("psaný text", combo.EditValue)

                             ' A check box both in a drop-down and in the status bar: its state reaches the
                             ' status bar item, and its popup entry reaches the drop-down.
                             HostTestControl.Check.IsEnabled = False
                             Assert.False(form.StatusBar.ItemLinks(0).Item.Enabled)
                             ' The drop-down is the group's third link, and its popup holds Check;
                             ' clicking that entry raises SelectedValueChangedFromMenu with Check
                             ' as the sender.
                             Dim popup = DirectCast(DirectCast(group.ItemLinks(2).Item, BarButtonItem).DropDownControl, PopupMenu)
                             popup.ItemLinks(0).Item.PerformClick()
                             Assert.Same(HostTestControl.Check, HostTestControl.Picked)

                             ' The other add-on's dialog, then this module again: the first control goes
                             ' back to its module and is disposed.
                             Dim first As HostTestControl = HostTestControl.Last
                             ' PerformClick on the other plug-in blocks while its modal dialog is
                             ' open, so this timer cancels the dialog from inside that loop.
                             Dim closer As New Timer With {.Interval = 100}
                             AddHandler closer.Tick, Sub()
                                                         For Each dlg As Form In Application.OpenForms.OfType(Of frmPluginTest).Where(Function(f) f.Visible).ToList
                                                             dlg.DialogResult = DialogResult.Cancel
                                                         Next
                                                     End Sub
                             closer.Start()
                             pluginItems(0).PerformClick()
                             closer.Dispose()
                             ' Opening this module again must dispose the earlier control and
                             ' build a new one through CreateUserControl.
                             pluginItems(1).PerformClick()
                             Assert.True(first.IsDisposed)
                             Assert.NotSame(first, HostTestControl.Last)

                             ' The module refuses to close once; then the position is saved and restored.
                             HostTestControl.AllowClose = False
                             form.Close()
                             Assert.True(form.Visible)
                             HostTestControl.AllowClose = True
                             ' The location set just before the close that succeeds is what a new
                             ' rfMain must open at.
                             form.Location = New Point(123, 77)
                             form.Close()
                             Assert.True(form.IsDisposed)

                             Dim again As New rfMain
                             again.Show()
                             Assert.Equal(New Point(123, 77), again.Location)
                             again.Close()
                         End Sub)
    End Sub

    <Fact>
    Public Sub RfMain_DialogModuleOpensOnEachClick()
        ' Closes each test plug-in dialog that comes up, counting them; the answer is given on every
        ' tick, as the dialog may reset it while it is being shown.
        Dim opened As New HashSet(Of Form)
        Dim timer As New Timer With {.Interval = 100}
        ' The timer starts before the form is created, because Show already opens the dialog and
        ' blocks until it is closed.
        AddHandler timer.Tick, Sub()
                                   For Each dlg As Form In Application.OpenForms.OfType(Of frmPluginTest).Where(Function(f) f.Visible).ToList
                                       opened.Add(dlg)
                                       dlg.DialogResult = DialogResult.Cancel
                                   Next
                               End Sub
        timer.Start()
        WithSources(SourcesXml(Reader, Loader, "<Plugin assembly='SyraLiaBase.dll' class='SyraLia.TestPlugin'/>"),
                    Sub()
                        ' The only modules plug-in is a dialog: it opens at once, and page "Moduly" stays.
                        Dim form As New rfMain
                        form.Show()
                        ' One dialog comes up from Show and one from each click, each as a new
                        ' form, so the set holds three.
                        Assert.Equal(1, opened.Count)
                        Assert.True(form.Ribbon.Pages(0).Visible)
                        Dim item = form.Ribbon.Pages(0).Groups(0).ItemLinks(0).Item
                        item.PerformClick()
                        item.PerformClick()
                        Assert.Equal(3, opened.Count)
                        form.Close()
                    End Sub)
        timer.Dispose()
    End Sub

    <Fact>
    Public Sub LogPlugin_WritesUnderTheLogSettings()
        ' The settings live under LocalMachine, so the test needs rights to write there.
        Dim key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(LogPlugin.SetupRegKey)
        Dim names As String() = {"PouzivatLogovani", "LogSeverity", "LogMaximalSize", "PocetLogSouboru"}
        ' The earlier values are kept, with Nothing where a value was absent, so the Finally block
        ' can restore or delete each one.
        Dim saved As Object() = names.Select(Function(n) key.GetValue(n)).ToArray
        Dim dir As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString)
        Try
            key.SetValue("PouzivatLogovani", "True") : key.SetValue("LogSeverity", "Warning")
            key.SetValue("LogMaximalSize", "1") : key.SetValue("PocetLogSouboru", "2")
            ' file starts empty and the test later reads Path.Combine(dir, file), so Log must fill
            ' in the name of the file it wrote.
            Dim log As New LogPlugin, file As String = ""
            ' Debug is below the Warning threshold, so nothing is written; GetFiles needs the
            ' directory, so Log must create it even then.
            log.Log("ladění", LogSeverity.Debug, file, dir)
            Assert.Empty(Directory.GetFiles(dir))

            ' Each entry fills the 1 kB limit, so each starts a new file; two files are kept.
            For i As Integer = 1 To 3
                log.Log(New String("x"c, 1100), LogSeverity.Warning, file, dir)
                Threading.Thread.Sleep(20)
            Next
            ' Three files are started, and only two remain.
            Assert.Equal(2, Directory.GetFiles(dir).Length)
            ' The file named last holds a Warning entry with its severity tag.
            Assert.Contains(" [WARNING] xxx", IO.File.ReadAllText(Path.Combine(dir, file)))
        Finally
            If Directory.Exists(dir) Then Directory.Delete(dir, True)
            For i As Integer = 0 To names.Length - 1
                ' Values that were absent before are deleted, and the others are written back.
                If saved(i) Is Nothing Then key.DeleteValue(names(i), False) Else key.SetValue(names(i), saved(i))
            Next
        End Try
    End Sub

End Class

''' <summary>Modules plug-in of the tests: one embedded module whose control builds an AAC menu.</summary>
Public Class HostTestPlugin
    Implements IModulesPlugin

    Public Function GetPluginInfo() As PluginInfo Implements IPlugin.GetPluginInfo
        ' The caption becomes this plug-in's ribbon item on page "Moduly".
        Return New PluginInfo("HostTest", "Hostitelský test")
    End Function

    Public Function GetModuleInfos() As ModuleInfo() Implements IModulesPlugin.GetModuleInfos
        ' One embedded module whose type the host instantiates; its control comes from
        ' CreateUserControl.
        Return {New ModuleInfo(Me, "HostTestModule", "Hostitelský modul", GetType(HostTestModule))}
    End Function

    Public Property IsAllowed As Boolean = True Implements IModulesPlugin.IsAllowed
End Class

Public Class HostTestModule
    Implements IEmbedModule

    Public Function CreateUserControl(parameter As Object) As UserControl Implements IEmbedModule.CreateUserControl
        ' A new control on each call, which is why reopening the module yields a different
        ' HostTestControl.
        Return New HostTestControl
    End Function

    Public Function DisposeUserControl(ctl As UserControl) As Boolean Implements IEmbedModule.DisposeUserControl
        ' The result decides whether the host may close the module's control; the test sets
        ' AllowClose to False to refuse a close.
        Return HostTestControl.AllowClose
    End Function
End Class

''' <summary>Like a module's control, it fills AACMenu in its constructor.</summary>
Public Class HostTestControl
    Inherits UserControl

    ''' <summary>
    ''' Shared fields let the tests reach the latest control's menu items without holding the
    ''' control, and their values carry over between tests.
    ''' </summary>
    Public Shared Clicks As Integer
    Public Shared AllowClose As Boolean = True
    Public Shared Combo As AACMenuItemComboBox
    Public Shared Check As AACMenuItemCheckBox
    Public Shared Picked As Object
    Public Shared Last As HostTestControl

    ''' <summary>
    ''' Menu items are registered in the AACMenu and AACStatusBar instances, and the host turns
    ''' those into ribbon and status bar items.
    ''' </summary>
    Public Sub New()
        Dim page As New AACMenuPage("Stránka")
        Dim group As New AACMenuPageGroup("Skupina")
        Dim button As New AACMenuItemButton("Tlačítko")
        AddHandler button.MenuItemClick, Sub(s, e) Clicks += 1
        Dim a As New AACMenuItemLabel("A") With {.ID = "A"}
        Dim b As New AACMenuItemLabel("B") With {.ID = "B"}
        Combo = New AACMenuItemComboBox("Výběr", New List(Of AACMenuItem) From {a, b})
        group.MenuItems.Add(button)
        group.MenuItems.Add(Combo)
        Check = New AACMenuItemCheckBox("Volba")
        Dim dropDown As New AACMenuItemDropDownButton("Rozbalit")
        dropDown.Items.Add(Check)
        AddHandler dropDown.SelectedValueChangedFromMenu, Sub(s, e) Picked = s
        group.MenuItems.Add(dropDown)
        ' The same Check object sits in both the drop-down and the status bar, so one state change
        ' reaches both.
        AACStatusBar.Instance.StatusBarItems.Add(Check)
        page.MenuPageGroups.Add(group)
        AACMenu.Instance.MenuPages.Add(page)
        ' Last lets the tests tell a rebuilt control apart from the one shown before.
        Last = Me
    End Sub
End Class
