' Hosts plug-in modules in a ribbon window. At load, the allowed plug-in names are read, the
' plug-ins are initialised through Utils, and each allowed module plug-in gets a check item in a
' ribbon group. Checking an item runs LoadModule, which either shows a dialog module modally or
' embeds an embedded module's user control in the client panel. It then rebuilds the ribbon pages
' and the status bar from the AACMenu and AACStatusBar singletons. Each DevExpress bar item keeps
' its AAC model in Tag, and models list their bar items in AssociatedControls, so model events
' update the UI and UI events update the model.
Imports System.ComponentModel
Imports DevExpress.Utils
Imports DevExpress.XtraBars
Imports DevExpress.XtraBars.Ribbon
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraBars.Ribbon.Gallery
Imports System.Windows.Forms

Public Class rfMain

#Region "Globals"

    ''' <summary>
    ''' Exists only during rfMain_Load; SetStatus and LoadPlugins write its Status, so they must run
    ''' while it is still open.
    ''' </summary>
    Private splash As SplashScreen

    ''' <summary>
    ''' Holds the user control most recently created by LoadModule; later code reaches the embedded
    ''' control through pcClientPanel.Controls(0) instead.
    ''' </summary>
    Private uctl As UserControl
    ''' <summary>
    ''' Created in rfMain_Load and read by LoadPlugins, so LoadPlugins must not run before the load
    ''' handler has set it.
    ''' </summary>
    Private plugins As TPlugins

#End Region

    Public Sub New()
        InitializeComponent()
        ' Load and the second closing handler are attached here by AddHandler, while
        ' rfMain_Closing is wired by its Handles clause; both closing handlers receive the same
        ' event arguments.
        AddHandler Me.Load, AddressOf rfMain_Load
        AddHandler Me.FormClosing, AddressOf rfMain_FormClosing
    End Sub

#Region "Form Events"

    ''' <summary>
    ''' Returns the panel's Tag only while the panel holds a control; after a failed load empties
    ''' the panel, it is Nothing even if Tag still holds an earlier ModuleInfo.
    ''' </summary>
    Private ReadOnly Property ActiveModuleInfo() As ModuleInfo
        Get
            If pcClientPanel.Controls.Count > 0 Then
                Return DirectCast(pcClientPanel.Tag, ModuleInfo)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Private Sub rfMain_Closing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Tag is set only in the embedded branch of LoadModule, so the cast to IEmbedModule
        ' matches what was stored; a False answer from the module sets Cancel and keeps the window
        ' open.
        If ActiveModuleInfo IsNot Nothing AndAlso Not DirectCast(ActiveModuleInfo.Module, IEmbedModule).DisposeUserControl(DirectCast(Me.pcClientPanel.Controls(0), UserControl)) Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Shows the splash while the plug-ins load in two stages (AllowedPlugins read as frmMain_Load
    ''' reads it), builds the plug-in items, and restores the window position and the ribbon state.
    ''' A loading failure is logged and shown, and the window opens with what was built.
    ''' </summary>
    Private Sub rfMain_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The splash is refreshed right after Show so it paints before the plug-in initialisation
        ' blocks the UI thread.
        splash = New SplashScreen
        splash.Show()
        splash.Refresh()
        ' While subscribed, each ModuleLoading event from Utils becomes a progress line on the
        ' splash through SetStatus.
        AddHandler Utils.ModuleLoading, AddressOf SetStatus
        Try
            ' Position and ribbon state are restored before the plug-ins load, so the window opens
            ' where it was left.
            Utils.SetFormPosition(Me, My.Settings.FormPosition)
            Me.Ribbon.Minimized = My.Settings.IsRibbonMinimized

            Dim plugins_names() As String = Utils.ReadAllowedPlugins()

            ' Boot plug-ins are initialised before the rest, and UpdatePlugins runs only after
            ' both steps, all on the same TPlugins instance and name list.
            plugins = New TPlugins
            Utils.InitBootPlugins(plugins, plugins_names)
            Utils.InitPlugins(plugins, plugins_names)
            Utils.UpdatePlugins(plugins)

            ' Must stay inside the Try, because it writes to the splash, which the Finally block
            ' closes.
            LoadPlugins()
        Catch ex As Exception
            SupportPlugins.Instance.LogError(ex, Me.Name)
            MsgBox("Pluginy se nepodařilo načíst: " & ex.Message, MsgBoxStyle.Critical, "SyraLia")
        Finally
            ' Removed in Finally so that no later ModuleLoading event writes to the closed splash,
            ' even after a failure.
            RemoveHandler Utils.ModuleLoading, AddressOf SetStatus
            splash.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Runs after rfMain_Closing: unless the module cancelled, the window position and the ribbon
    ''' state are saved.
    ''' </summary>
    Private Sub rfMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
        If e.Cancel Then Return
        ' The position is saved only for a close that no handler has cancelled.
        My.Settings.FormPosition = Utils.GetFormPosition(Me)
        My.Settings.IsRibbonMinimized = Me.Ribbon.Minimized
        My.Settings.Save()
        SupportPlugins.Instance.Log("Konec aplikace")
        SupportPlugins.Instance.Log("=================================================")
    End Sub

#End Region

#Region "Plugins"

    ''' <summary>
    ''' Loads modules and setup status bar.
    ''' </summary>
    Private Sub LoadPlugins()
        ' Counts only allowed plug-ins, so item Ids have no gaps: with A allowed, B not allowed
        ' and C allowed, A gets Id 0 and C gets Id 1.
        Dim ndx As Integer = 0
        For Each mp As IModulesPlugin In plugins.ModulesPlugins
            ' A disallowed plug-in is logged as a warning and gets no ribbon item, so it cannot be
            ' opened from the ribbon.
            If mp.IsAllowed = False Then
                SupportPlugins.Instance.Log(String.Format("Přeskočeno načítání pluginu {0}", mp.GetPluginInfo.Key), Logging.LogSeverity.Warning)
                Continue For
            End If
            Dim pi As PluginInfo = mp.GetPluginInfo

            Dim navItm As New BarCheckItem
            splash.Status = String.Format("Zavádí se modul '{0}' ...", pi.DisplayName)
            navItm.Caption = pi.DisplayName
            navItm.Id = ndx

            navItm.Name = "bbi_" & pi.DisplayName

            ' Every module item shares group index 1, so the items act as a radio group: checking
            ' one unchecks the one checked before.
            navItm.GroupIndex = 1

            ' The plug-in's 32-pixel icon is used when present; otherwise the NavBar resource is
            ' shown.
            If pi.Icon32 IsNot Nothing Then
                navItm.LargeGlyph = pi.Icon32.ToBitmap()
            Else
                navItm.LargeGlyph = My.Resources.NavBar
            End If
            navItm.Border = BorderStyles.Style3D

            ' PluginItem_CheckedChanged reads the plug-in back from Tag to load it.
            navItm.Tag = mp
            rpgPluginy.ItemLinks.Add(navItm)
            AddHandler navItm.CheckedChanged, AddressOf PluginItem_CheckedChanged

            ndx += 1
        Next

        ' Clears the last 'loading module' line before the splash closes.
        splash.Status = ""

        ' Length counts every plug-in, allowed or not. With exactly one, it is opened at once and
        ' an embedded module's pages replace the module page; after a dialog module the module page
        ' stays, so the dialog can be opened again. If it fails to load, the window closes.
        If plugins.ModulesPlugins.Length = 1 Then
            Try
                LoadModule(plugins.ModulesPlugins(0))
                rpModuly.Visible = ActiveModuleInfo Is Nothing
            Catch ex As Exception
                Me.Close()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Fires both on checking and on unchecking, which also happens when another item of group 1 is
    ''' checked; only checking loads a module.
    ''' </summary>
    Private Sub PluginItem_CheckedChanged(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        Dim bbi As BarCheckItem = DirectCast(sender, BarCheckItem)
        Dim mp As IModulesPlugin = DirectCast(bbi.Tag, IModulesPlugin)
        If bbi.Checked Then
            ' The cursor is restored after the Try, because the Catch swallows the error, so a
            ' failed load also ends the wait cursor.
            Dim oldCur As Cursor = Me.Cursor
            Me.Cursor = Cursors.WaitCursor
            Try
                LoadModule(mp)
                ' A dialog module's item is unchecked again once its dialog closes, so the next click
                ' opens the dialog again.
                If TypeOf mp.GetModuleInfos(0).Module Is IDialogModule Then
                    ' AllowAllUp lets the radio group end with no item checked; without it, the
                    ' item could not be unchecked here.
                    bbi.AllowAllUp = True
                    bbi.Checked = False
                End If
            Catch ex As Exception
                ' A failed module leaves its item unchecked and disabled, so it cannot be picked
                ' again in this session. The handler fires again for the uncheck, but with Checked
                ' False it does nothing.
                bbi.AllowAllUp = True
                bbi.Checked = False
                bbi.Enabled = False
            End Try
            Me.Cursor = oldCur
        End If
    End Sub

    ''' <summary>
    ''' Only the first ModuleInfo of the plug-in is used. Menu and status bar are cleared for both
    ''' kinds of module, dialog and embedded.
    ''' </summary>
    Private Sub LoadModule(ByVal mp As IModulesPlugin)
        ' Before another embedded module takes the panel, the current module gets its control back
        ' to release, and the control is disposed; if the module keeps it (the user cancels), the
        ' current module stays.
        If TypeOf mp.GetModuleInfos(0).Module Is IEmbedModule AndAlso ActiveModuleInfo IsNot Nothing Then
            If Not DirectCast(ActiveModuleInfo.Module, IEmbedModule).DisposeUserControl(DirectCast(pcClientPanel.Controls(0), UserControl)) Then Return
            ' Disposes the old control explicitly, because the Controls.Clear further down only
            ' removes controls from the panel.
            pcClientPanel.Controls(0).Dispose()
        End If
        ClearMenu()
        ClearStatusBar()

        Dim embMod As IModule = mp.GetModuleInfos(0).Module

        If TypeOf embMod Is IDialogModule Then
            Dim dlgMod As IDialogModule = DirectCast(embMod, IDialogModule)
            ' ShowDialog blocks until the dialog closes, so PluginItem_CheckedChanged unchecks the
            ' item only afterwards.
            dlgMod.CreateForm().ShowDialog()

        Else
            SupportPlugins.Instance.Log("Načítám modul " & mp.GetPluginInfo().DisplayName)

            Try
                Dim embedModule As IEmbedModule = DirectCast(embMod, IEmbedModule)
                ' The main form's skin name is passed in, so the new control can match bdcMain's
                ' look and feel.
                uctl = embedModule.CreateUserControl(bdcMain.LookAndFeel.SkinName)
                ' Removes whatever is still in the panel, for example the last control when no
                ' embedded module was active, so the new control becomes Controls(0).
                pcClientPanel.Controls.Clear()
                pcClientPanel.Controls.Add(uctl)

                ' Tag is set only after the control is in the panel, so ActiveModuleInfo returns
                ' it only together with a control.
                pcClientPanel.Tag = mp.GetModuleInfos(0)

                ' With a minimum size of 800 by 600 the panel scrolls below 800 by 600, and the
                ' form's minimum becomes 840 by 600. When the control reports an empty minimum,
                ' the form keeps its earlier MinimumSize.
                If Not uctl.MinimumSize.IsEmpty Then
                    pcClientPanel.AutoScroll = True
                    pcClientPanel.AutoScrollMinSize = uctl.MinimumSize
                    MinimumSize = New Size(uctl.MinimumSize.Width + 40, uctl.MinimumSize.Height)
                End If

                uctl.Location = New Point(0, 0)

                ' The control starts at the panel's full size and is anchored on all four sides,
                ' so it resizes with the panel.
                uctl.Width = pcClientPanel.Width
                uctl.Height = pcClientPanel.Height
                uctl.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right Or AnchorStyles.Bottom
                uctl.Visible = True

                SupportPlugins.Instance.Log("Modul " & mp.GetPluginInfo().DisplayName & " úspěšně načten")

                ' Menu and status bar are built after the control exists, from whatever AACMenu
                ' and AACStatusBar hold at that point.
                CreateMenu()
                SupportPlugins.Instance.Log("Menu vytvořeno")

                CreateStatusBar()
                SupportPlugins.Instance.Log("StatusBar vytvořen")

                'nastaveni zobrazeni ribbonu
                Me.Ribbon.Minimized = My.Settings.IsRibbonMinimized

            Catch ex As Exception
                ' Emptying the panel makes ActiveModuleInfo return Nothing. The rethrow reaches
                ' PluginItem_CheckedChanged, which disables the item, or LoadPlugins, which closes
                ' the window.
                pcClientPanel.Controls.Clear()
                SupportPlugins.Instance.Log(ex.Message, Logging.LogSeverity.Error)
                SupportPlugins.Instance.Log(ex.StackTrace, Logging.LogSeverity.Error)
                SupportPlugins.Instance.LogAndWarn("Modul " & mp.GetPluginInfo().DisplayName & " se nepodařilo načíst.", Logging.LogSeverity.Error)
                Throw ex

            End Try
        End If
    End Sub

#End Region

#Region "StatusBar"

    Private Sub ClearStatusBar()
        ' The status-bar links are removed, but the bar items stay registered in rcMain.Items.
        AACStatusBar.Instance.Dispose()

        rsbMain.ItemLinks.Clear()
    End Sub

    Private Sub CreateStatusBar()

        ' When IsDisplayPositionButton is True, only a message box is shown; the items are built
        ' either way.
        If AACStatusBar.Instance.IsDisplayPositionButton Then
            MsgBox("Přepínání pozic ve stavové liště nebylo povoleno.", MsgBoxStyle.Exclamation, "SyraLia")
        End If

        ' Uses the overload without a page group: each item is registered in rcMain.Items, and
        ' only its link goes to the status bar.
        For Each mi As AACMenuItem In AACStatusBar.Instance.StatusBarItems
            rsbMain.ItemLinks.Add(CreateMenuItem(mi))

        Next
    End Sub

    Public Sub StatusBarItemRemoveAt()
        ' Only refreshes the status bar; no link is removed here.
        StatusBar.Refresh()
    End Sub
#End Region

#Region "Menu"

    ''' <summary>
    ''' After every page is removed, rpModuly is added back first, so the modules page is always at
    ''' index 0.
    ''' </summary>
    Private Sub ClearMenu()
        AACMenu.Instance.Dispose()

        rcMain.Pages.Clear()
        rcMain.Pages.Add(rpModuly)

    End Sub

    Private Sub CreateMenu()

        For Each mp As AACMenuPage In AACMenu.Instance.MenuPages
            CreateMenuPage(mp)
        Next
        ' Selects index 1, the first page the module defined; with no module pages, the modules
        ' page stays selected.
        If (rcMain.Pages.Count > 1) Then
            rcMain.SelectedPage = rcMain.Pages(1)
        End If

    End Sub

    Private Sub CreateMenuPage(ByVal menuPage As AACMenuPage)
        ' The page is added to the ribbon before its groups are built, and groups are added in the
        ' order the model lists them.
        Dim rp As New DevExpress.XtraBars.Ribbon.RibbonPage
        rp.Text = menuPage.DisplayName
        rcMain.Pages.Add(rp)

        For Each menuPageGroup As AACMenuPageGroup In menuPage.MenuPageGroups
            CreateMenuPageGroup(rp, menuPageGroup)
        Next
    End Sub

    Private Sub CreateMenuPageGroup(ByVal rp As DevExpress.XtraBars.Ribbon.RibbonPage, ByVal menuPageGroup As AACMenuPageGroup)
        Dim rpg As New DevExpress.XtraBars.Ribbon.RibbonPageGroup
        rpg.Text = menuPageGroup.DisplayName
        CreateCaptionButton(rpg, menuPageGroup)
        rp.Groups.Add(rpg)

        For Each mi As AACMenuItem In menuPageGroup.MenuItems
            CreateMenuItem(rpg, mi)
        Next
    End Sub

    Private Sub CreateCaptionButton(ByVal rpg As DevExpress.XtraBars.Ribbon.RibbonPageGroup, ByVal menuPageGroup As AACMenuPageGroup)
        ' A caption button with no SubMenu gets no click handler, so clicking it does nothing.
        rpg.ShowCaptionButton = menuPageGroup.IsShowCaptionButton
        If Not menuPageGroup.SubMenu Is Nothing Then
            ' The popup is built once here and kept in the group's Tag, where ShowRPGPopup finds
            ' it.
            rpg.Tag = CreateSubMenu(menuPageGroup.SubMenu)
            AddHandler rpg.CaptionButtonClick, AddressOf ShowRPGPopup
        End If
        If Not menuPageGroup.SuperTip Is Nothing Then
            rpg.SuperTip = CreateSuperTip(menuPageGroup.SuperTip)
        End If
    End Sub

    Private Sub ShowRPGPopup(ByVal sender As Object, ByVal e As DevExpress.XtraBars.Ribbon.RibbonPageGroupEventArgs)
        ' MousePosition is in screen coordinates, so the popup opens at the cursor.
        DirectCast(e.PageGroup.Tag, DevExpress.XtraBars.PopupMenu).ShowPopup(MousePosition)
    End Sub

    Private Function CreateMenuItem(ByVal menuItem As AACMenuItem) As DevExpress.XtraBars.BarItem
        ' With no page group, SetCommonProperties registers the item in rcMain.Items but links it
        ' nowhere; the caller adds the link to the status bar, a submenu or a button group.
        Return CreateMenuItem(Nothing, menuItem)
    End Function

    Private Function CreateMenuItem(ByVal rpg As DevExpress.XtraBars.Ribbon.RibbonPageGroup, ByVal menuItem As AACMenuItem) As DevExpress.XtraBars.BarItem
        ' IsInstanceOfType also matches subclasses, and the branches are tried in this order, so a
        ' type that fits several branches takes the first. An unknown type is logged and returns
        ' Nothing.
        If GetType(AACMenuItemButton).IsInstanceOfType(menuItem) Then
            Return CreateButton(DirectCast(menuItem, AACMenuItemButton), rpg)
        ElseIf GetType(AACMenuItemComboBox).IsInstanceOfType(menuItem) Then
            Return CreateComboBoxEdit(DirectCast(menuItem, AACMenuItemComboBox), rpg)
        ElseIf GetType(AACMenuItemDropDownButton).IsInstanceOfType(menuItem) Then
            Return CreateDropDownButtonPopupMenu(DirectCast(menuItem, AACMenuItemDropDownButton), rpg)
        ElseIf GetType(AACMenuItemCheckBox).IsInstanceOfType(menuItem) Then
            Return CreateCheck(DirectCast(menuItem, AACMenuItemCheckBox), rpg)
        ElseIf GetType(AACMenuButtonGroup).IsInstanceOfType(menuItem) Then
            Return CreateButtonGroup(DirectCast(menuItem, AACMenuButtonGroup), rpg)
        ElseIf GetType(AACMenuSubGroup).IsInstanceOfType(menuItem) Then
            Return CreateSubButton(DirectCast(menuItem, AACMenuSubGroup), rpg)
        ElseIf GetType(AACMenuItemLabel).IsInstanceOfType(menuItem) Then
            Return CreateLabel(DirectCast(menuItem, AACMenuItemLabel), rpg)
        Else
            SupportPlugins.Instance.Log(menuItem.DisplayName & " se nepodařilo založit.")
            Return Nothing
        End If
    End Function

    Private Function CreateLabel(ByVal menuItemLabel As AACMenuItemLabel, ByVal rpg As DevExpress.XtraBars.Ribbon.RibbonPageGroup) As BarItem
        ' A static item shows text only and has no click handler.
        Dim bi As New BarStaticItem
        bi.Caption = menuItemLabel.DisplayName

        SetCommonProperties(menuItemLabel, bi, rpg)

        Return bi
    End Function

    Private Function CreateComboBoxEdit(ByVal menuItem As AACMenuItemComboBox, ByVal rpg As DevExpress.XtraBars.Ribbon.RibbonPageGroup) As DevExpress.XtraBars.BarEditItem
        Try
            Dim edit As New RepositoryItemComboBox
            edit.AutoHeight = False
            ' The editor keeps its list sorted on its own; when the model's Sort flag is set, the
            ' model's Items list is sorted in place too.
            edit.Sorted = True
            ' The user can only pick from the list until RaiseEditableChanged switches the style
            ' to Standard.
            edit.TextEditStyle = TextEditStyles.DisableTextEditor

            If menuItem.Sort Then
                menuItem.Items.Sort()
            End If

            For Each mi As AACMenuItem In menuItem.Items
                edit.Items.Add(New AACComboItem(mi))
            Next

            Dim bi As New BarEditItem
            bi.Caption = menuItem.DisplayName
            bi.Edit = edit
            bi.Alignment = BarItemLinkAlignment.Right
            If menuItem.Width > 0 Then
                bi.Width = menuItem.Width
            End If
            ' Tag lets RaiseEditValueChanged find the model from the bar item.
            bi.Tag = menuItem

            SetCommonProperties(menuItem, bi, rpg)

            ' The model events below read AssociatedControls(0), so they need IsAssociatedControls
            ' to be set, and this bar item to be the first one SetCommonProperties registered.
            AddHandler bi.EditValueChanged, AddressOf RaiseEditValueChanged
            AddHandler menuItem.AACItemsChanged, AddressOf RaiseItemsChanged
            AddHandler menuItem.AACReadOnlyChanged, AddressOf RaiseReadOnlyChanged
            AddHandler menuItem.AACEditableChanged, AddressOf RaiseEditableChanged
            AddHandler menuItem.AACTextChanged, AddressOf RaiseTextChanged
            AddHandler menuItem.AACWidthChanged, AddressOf RaiseWidthChanged
            AddHandler menuItem.AACSelectedItemChanged, AddressOf RaiseSelectedItemChanged

            Return bi
        Catch ex As Exception
            MsgBox("Nepodařilo se vytvořit ComboBox v hlavním menu: " & Environment.NewLine & ex.Message, MsgBoxStyle.Critical, Me.Text)
            ' The user is told first, then the error is rethrown to the menu building in
            ' LoadModule.
            Throw ex
        End Try
    End Function

    Private Sub RaiseEditValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim bei As BarEditItem = DirectCast(sender, BarEditItem)
        Dim menuItem As AACMenuItemComboBox = DirectCast(bei.Tag, AACMenuItemComboBox)
        ' The edit value is an AACComboItem when picked from the list; typed text (RaiseTextChanged) selects nothing.
        menuItem.SetSelectedValueFormMenu(TryCast(bei.EditValue, AACComboItem), e)

    End Sub

    Private Sub RaiseItemsChanged(ByVal menuItem As AACMenuItemComboBox)
        Dim bei As BarEditItem = DirectCast(menuItem.AssociatedControls(0), BarEditItem)
        Dim rcbox As RepositoryItemComboBox = DirectCast(bei.Edit, RepositoryItemComboBox)
        ' The list is rebuilt from the model's current Items, and the editor's sorting applies
        ' again.
        rcbox.Items.Clear()
        For Each mi As AACMenuItem In menuItem.Items
            rcbox.Items.Add(New AACComboItem(mi))
        Next
        bei.Refresh()
    End Sub

    Private Sub RaiseReadOnlyChanged(ByVal menuItem As AACMenuItemComboBox)
        Dim bei As BarEditItem = DirectCast(menuItem.AssociatedControls(0), BarEditItem)
        Dim rcbox As RepositoryItemComboBox = DirectCast(bei.Edit, RepositoryItemComboBox)
        rcbox.ReadOnly = menuItem.IsReadOnly
    End Sub

    Private Sub RaiseEditableChanged(ByVal menuItem As AACMenuItemComboBox)
        Dim bei As BarEditItem = DirectCast(menuItem.AssociatedControls(0), BarEditItem)
        Dim rcbox As RepositoryItemComboBox = DirectCast(bei.Edit, RepositoryItemComboBox)

        ' IsEditable True gives Standard, so typing is allowed; False gives DisableTextEditor, so
        ' the user can only pick from the list.
        rcbox.TextEditStyle = If(menuItem.IsEditable, TextEditStyles.Standard, TextEditStyles.DisableTextEditor)

    End Sub

    Private Sub RaiseTextChanged(ByVal menuItem As AACMenuItemComboBox)

        Dim bei As BarEditItem = DirectCast(menuItem.AssociatedControls(0), BarEditItem)
        Dim rcbox As RepositoryItemComboBox = DirectCast(bei.Edit, RepositoryItemComboBox)

        ' The text goes in as a plain string, not as an AACComboItem.
        bei.EditValue = menuItem.Text

    End Sub

    Private Sub RaiseWidthChanged(ByVal menuItem As AACMenuItemComboBox)
        Dim bei As BarEditItem = DirectCast(menuItem.AssociatedControls(0), BarEditItem)
        Dim rcbox As RepositoryItemComboBox = DirectCast(bei.Edit, RepositoryItemComboBox)

        bei.Width = menuItem.Width
    End Sub

    Private Sub RaiseSelectedItemChanged(ByVal menuItem As AACMenuItemComboBox)
        Dim bei As BarEditItem = DirectCast(menuItem.AssociatedControls(0), BarEditItem)
        Dim rcbox As RepositoryItemComboBox = DirectCast(bei.Edit, RepositoryItemComboBox)

        ' The selected model item is wrapped in a new AACComboItem, the same kind of value the
        ' list holds.
        bei.EditValue = New AACComboItem(menuItem.SelectedItem)

    End Sub

    ''' <summary>
    ''' Builds the same drop-down button as CreateDropDownButtonPopupMenu, but its drop-down is a
    ''' gallery, which ReloadDropDownButton rebuilds when the items change.
    ''' </summary>
    Private Function CreateDropDownButtonGallery(ByVal menuItem As AACMenuItemDropDownButton, ByVal rpg As DevExpress.XtraBars.Ribbon.RibbonPageGroup) As BarButtonItem
        Dim bbi As New BarButtonItem
        bbi.Width = menuItem.Width
        bbi.ActAsDropDown = True
        bbi.ButtonStyle = BarButtonStyle.DropDown
        bbi.Caption = menuItem.DisplayName
        ' Once a value is selected, the caption shows the selected item's name instead of
        ' DisplayName.
        If Not menuItem.SelectedValue Is Nothing Then
            bbi.Caption = menuItem.SelectedDisplayName
        End If
        bbi.DropDownControl = GetGalleryDropDown(menuItem)
        bbi.DropDownEnabled = True
        bbi.SmallWithTextWidth = menuItem.Width
        bbi.Tag = menuItem

        SetCommonProperties(menuItem, bbi, rpg)

        AddHandler menuItem.SelectedValueChangedFromApplication, AddressOf RefreshDropDownButton
        AddHandler menuItem.ItemsChanged, AddressOf ReloadDropDownButton

        Return bbi
    End Function

    Private Function GetGalleryDropDown(ByVal menuItem As AACMenuItemDropDownButton) As GalleryDropDown

        Dim galleryDropDown As New GalleryDropDown
        galleryDropDown.Gallery.DrawImageBackground = False
        galleryDropDown.Gallery.AllowHoverImages = True
        galleryDropDown.Gallery.ShowScrollBar = DevExpress.XtraBars.Ribbon.Gallery.ShowScrollBar.Auto
        galleryDropDown.Gallery.CheckDrawMode = CheckDrawMode.Default
        ' Column and row counts come from the model; the group caption is shown only when
        ' ItemsTitle is not empty.
        galleryDropDown.Gallery.ColumnCount = menuItem.ColumnCount
        galleryDropDown.Gallery.Groups.Add(GetGalleryItemGroup(menuItem))
        galleryDropDown.Gallery.RowCount = menuItem.RowCount
        galleryDropDown.Gallery.ShowItemText = True
        ' DropDownButtonSelectionChanged reads the model back from the gallery's Tag.
        galleryDropDown.Gallery.Tag = menuItem
        galleryDropDown.Gallery.ShowGroupCaption = Not String.IsNullOrEmpty(menuItem.ItemsTitle)
        galleryDropDown.Ribbon = rcMain
        AddHandler galleryDropDown.GalleryItemClick, AddressOf DropDownButtonSelectionChanged

        Return galleryDropDown
    End Function

    Private Function GetGalleryItemGroup(ByVal menuItem As AACMenuItemDropDownButton) As DevExpress.XtraBars.Ribbon.GalleryItemGroup
        Dim galleryItemGroup As DevExpress.XtraBars.Ribbon.GalleryItemGroup = New DevExpress.XtraBars.Ribbon.GalleryItemGroup()
        If Not String.IsNullOrEmpty(menuItem.ItemsTitle) Then
            galleryItemGroup.Caption = menuItem.ItemsTitle
        End If
        For Each mi As AACMenuItem In menuItem.Items
            Dim galleryItem As GalleryItem = New GalleryItem()
            galleryItem.Caption = mi.DisplayName
            ' The model item in Tag is what is passed on as the new selection when the item is
            ' clicked.
            galleryItem.Tag = mi
            galleryItemGroup.Items.Add(galleryItem)
        Next
        Return galleryItemGroup
    End Function

    'Textový rozbalovací výběr se zobrazuje jako tlačítko. 
    'Původní text tlačítka je nahrazen textem vybrané položky. Pokud je výběr zatím prázdný
    'je nastaven text tlačítka
    Private Function CreateDropDownButtonPopupMenu(ByVal menuItem As AACMenuItemDropDownButton, ByVal rpg As DevExpress.XtraBars.Ribbon.RibbonPageGroup) As BarButtonItem
        Dim bbi As New BarButtonItem
        bbi.Width = menuItem.Width

        bbi.ActAsDropDown = True
        bbi.ButtonStyle = BarButtonStyle.DropDown
        bbi.Caption = menuItem.DisplayName
        If Not menuItem.SelectedValue Is Nothing Then
            bbi.Caption = menuItem.SelectedDisplayName
        End If
        ' The popup is built once per button; OnReloadDropDownButton replaces it when the items
        ' change.
        bbi.DropDownControl = GetDropDownPopupMenu(menuItem)
        bbi.DropDownEnabled = True
        bbi.SmallWithTextWidth = menuItem.Width
        bbi.Tag = menuItem

        SetCommonProperties(menuItem, bbi, rpg)

        AddHandler menuItem.SelectedValueChangedFromApplication, AddressOf RefreshDropDownButton
        ' Popup buttons reload through OnReloadDropDownButton, which rebuilds a popup menu, not
        ' the gallery that ReloadDropDownButton builds.
        AddHandler menuItem.ItemsChanged, AddressOf OnReloadDropDownButton
        Return bbi
    End Function

    Private Function GetDropDownPopupMenu(ByVal menuItem As AACMenuItemDropDownButton) As DevExpress.XtraBars.PopupMenu
        Dim pm As New DevExpress.XtraBars.PopupMenu
        pm.Ribbon = rcMain

        ' The type test is exact, so subclasses of the button or check box, and every other item
        ' type, get no popup entry. Each child records the drop-down in AssociatedControls so a
        ' click can find its parent there. The child's Tag keeps its bar item for
        ' RefreshCheckBoxItem.
        For Each obj As Object In menuItem.Items
            ' The type test is exact, so a subclass of the button or the check box gets no popup
            ' entry.
            If obj.GetType Is GetType(AACMenuItemButton) Then
                Dim miBtn As AACMenuItemButton = DirectCast(obj, AACMenuItemButton)
                miBtn.AssociatedControls.Add(menuItem)
                Dim bi As New DevExpress.XtraBars.BarButtonItem
                bi.Caption = miBtn.DisplayName
                bi.Tag = miBtn
                SetImage(miBtn, bi)
                If Not miBtn.SuperTip Is Nothing Then
                    bi.SuperTip = CreateSuperTip(miBtn.SuperTip)
                End If
                ' Nothing for the Keys enum is zero, the same as Keys.None, so a shortcut is set
                ' only when one is defined.
                If miBtn.ItemShortcut <> Nothing Then
                    bi.ItemShortcut = New BarShortcut(miBtn.ItemShortcut)
                End If
                bi.Alignment = miBtn.Alignment
                miBtn.Tag = bi
                ' IsStartNewGroup begins a new group, so a separator is drawn before this link.
                pm.ItemLinks.Add(bi, miBtn.IsStartNewGroup)
                AddHandler bi.ItemClick, AddressOf OnPopupMenuItemClick

            ElseIf obj.GetType Is GetType(AACMenuItemCheckBox) Then
                Dim miCheck As AACMenuItemCheckBox = DirectCast(obj, AACMenuItemCheckBox)
                miCheck.AssociatedControls.Add(menuItem)
                Dim bi As New DevExpress.XtraBars.BarCheckItem
                bi.Caption = miCheck.DisplayName
                bi.Checked = miCheck.IsChecked
                bi.Tag = miCheck
                SetImage(miCheck, bi)
                If Not miCheck.SuperTip Is Nothing Then
                    bi.SuperTip = CreateSuperTip(miCheck.SuperTip)
                End If
                If miCheck.ItemShortcut <> Nothing Then
                    bi.ItemShortcut = New BarShortcut(miCheck.ItemShortcut)
                End If
                bi.Alignment = miCheck.Alignment
                miCheck.Tag = bi
                pm.ItemLinks.Add(bi, miCheck.IsStartNewGroup)
                AddHandler bi.ItemClick, AddressOf OnPopupMenuItemClick
                ' A change of the check model's state is mirrored into this popup entry through
                ' RefreshCheckBoxItem.
                AddHandler miCheck.IsStateChanged, AddressOf RefreshCheckBoxItem

            End If
        Next
        Return pm
    End Function

    Private Sub RefreshCheckBoxItem(ByVal menuItem As AACMenuItem)

        'pri zmene stavu checkbox tlacitka ve status baru je zmena zobrazena i v popup menu

        If menuItem.GetType Is GetType(AACMenuItemCheckBox) AndAlso Not menuItem.Tag Is Nothing AndAlso menuItem.Tag.GetType Is GetType(BarCheckItem) Then
            ' Acts only when Tag holds a BarCheckItem, which GetDropDownPopupMenu stores; any
            ' other check item is left to RefreshItem.
            DirectCast(menuItem.Tag, BarCheckItem).Checked = DirectCast(menuItem, AACMenuItemCheckBox).IsChecked
        End If

    End Sub

    Private Sub OnPopupMenuItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        Dim ddbtn As AACMenuItemDropDownButton = Nothing
        If e.Item.Tag.GetType Is GetType(AACMenuItemButton) Then
            Dim m As AACMenuItemButton = DirectCast(e.Item.Tag, AACMenuItemButton)
            ' The parent drop-down is the first AACMenuItemDropDownButton the child lists, as
            ' added in GetDropDownPopupMenu; each rebuild adds the same parent again, so First
            ' still finds it.
            ddbtn = m.AssociatedControls.OfType(Of AACMenuItemDropDownButton)().First()
        ElseIf e.Item.Tag.GetType Is GetType(AACMenuItemCheckBox) Then
            Dim m As AACMenuItemCheckBox = DirectCast(e.Item.Tag, AACMenuItemCheckBox)
            ' The check state is copied to the model before the selection change is reported, so
            ' handlers see the new state.
            m.IsChecked = DirectCast(e.Item, DevExpress.XtraBars.BarCheckItem).Checked
            ddbtn = m.AssociatedControls.OfType(Of AACMenuItemDropDownButton)().First()
        End If
        ddbtn.ChangeSelectedItemFromMenu(e.Item.Tag, e)
        ' Updates the caption on every bar item of the drop-down after the model has taken the new
        ' selection.
        RefreshDropDownButton(ddbtn)


    End Sub

    Private Sub DropDownButtonSelectionChanged(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.Ribbon.GalleryItemClickEventArgs)
        Dim menuItem As AACMenuItemDropDownButton = DirectCast(e.Gallery.Tag, AACMenuItemDropDownButton)

        ' The clicked gallery item's Tag, the model item, becomes the selection.
        menuItem.ChangeSelectedItemFromMenu(e.Item.Tag, e)
        RefreshDropDownButton(menuItem)

    End Sub

    Private Sub RefreshDropDownButton(ByVal menuItem As AACMenuItemDropDownButton)
        ' The loop casts each associated control to BarButtonItem, so the drop-down's
        ' AssociatedControls must hold only button items.
        For Each bbi As BarButtonItem In menuItem.AssociatedControls
            bbi.Caption = menuItem.SelectedDisplayName
            bbi.Refresh()

        Next

    End Sub

    ' Zpracování události volané z menuItem, kdy je třeba provést 
    ' aktualizaci funkčního vzhledu a činnosti prvku.
    Private Sub ReloadDropDownButton(ByVal menuItem As AACMenuItemDropDownButton)
        ' Vyrobí a naplní nový dropdown popupControl pro zadanou menuItem.
        Dim menuItemGallery As GalleryDropDown = GetGalleryDropDown(menuItem)

        'Zapojí ho ke všem přiřazeným ovladačům
        For Each bbi As BarButtonItem In menuItem.AssociatedControls
            bbi.DropDownControl = menuItemGallery
        Next

        ' Provede aktualizaci textu
        RefreshDropDownButton(menuItem)
    End Sub

    Private Sub OnReloadDropDownButton(ByVal menuItem As AACMenuItemDropDownButton)

        ' Only the first associated button's popup is read and replaced.
        Dim bbi As BarButtonItem = DirectCast(menuItem.AssociatedControls(0), BarButtonItem)
        Dim pm As PopupMenu = DirectCast(bbi.DropDownControl, PopupMenu)
        Dim barItems As New List(Of BarItem)
        ' The items are collected first, so removing them from rcMain does not change ItemLinks
        ' while it is being enumerated.
        For Each bl As BarItemLink In pm.ItemLinks
            barItems.Add(bl.Item)
        Next
        For Each bi As BarItem In barItems
            rcMain.Items.Remove(bi)
        Next

        ' Building the new popup adds the drop-down to each child's AssociatedControls again.
        bbi.DropDownControl = GetDropDownPopupMenu(menuItem)


        RefreshDropDownButton(menuItem)

    End Sub

    Private Function CreateButton(ByVal menuItemButton As AACMenuItemButton, ByVal rpg As DevExpress.XtraBars.Ribbon.RibbonPageGroup) As DevExpress.XtraBars.BarItem
        Dim bbi As New DevExpress.XtraBars.BarButtonItem
        bbi.Caption = menuItemButton.DisplayName
        ' MenuButton_ItemClick reads the model back from Tag.
        bbi.Tag = menuItemButton

        SetCommonProperties(menuItemButton, bbi, rpg)

        AddHandler bbi.ItemClick, AddressOf MenuButton_ItemClick

        Return bbi
    End Function

    Private Sub MenuButton_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        Dim mi As AACMenuItemButton = DirectCast(e.Item.Tag, AACMenuItemButton)
        ' The model is passed as its own sender, together with the ribbon's click arguments.
        mi.RaiseMenuItemClick(mi, e)
    End Sub

    Private Function CreateCheck(ByVal menuItemCheck As AACMenuItemCheckBox, ByVal rpg As DevExpress.XtraBars.Ribbon.RibbonPageGroup) As DevExpress.XtraBars.BarItem
        Dim bi As New DevExpress.XtraBars.BarCheckItem
        bi.Caption = menuItemCheck.DisplayName
        bi.Tag = menuItemCheck

        ' Check items that share a non-zero index act as a radio group.
        bi.GroupIndex = menuItemCheck.RadioGroupIndex

        SetCommonProperties(menuItemCheck, bi, rpg)

        AddHandler bi.CheckedChanged, AddressOf MenuCheck_CheckedChanged


        Return bi
    End Function

    Private Sub MenuCheck_CheckedChanged(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        Dim mi As AACMenuItemCheckBox = DirectCast(e.Item.Tag, AACMenuItemCheckBox)
        ' Runs on both checking and unchecking. The model's state is updated before the event is
        ' raised, so listeners read the new value.
        mi.IsChecked = DirectCast(e.Item, DevExpress.XtraBars.BarCheckItem).Checked

        mi.RaiseMenuItemCheck(mi, e)
    End Sub

    Private Function CreateButtonGroup(ByVal menuButtonGroup As AACMenuButtonGroup, ByVal rpg As DevExpress.XtraBars.Ribbon.RibbonPageGroup) As DevExpress.XtraBars.BarItem
        ' Only a page group can hold a button group; in a submenu or the status bar this throws.
        If rpg Is Nothing Then
            Throw New Exception("Pokus o zařazení skupiny tlačítek někam, kam nepatří. Skupina musí být přímo na RibbonPageGroup.")
        End If
        Dim bbg As New DevExpress.XtraBars.BarButtonGroup
        For Each mi As AACMenuItem In menuButtonGroup.Items
            ' The children are created without a group, so their links exist only inside the
            ' button group.
            bbg.ItemLinks.Add(CreateMenuItem(Nothing, mi))
        Next

        ' The group's link is added here directly, not through SetCommonProperties, so the group
        ' itself gets no image, state or shortcut handling.
        rpg.ItemLinks.Add(bbg)

        Return bbg
    End Function

    Private Function CreateSubButton(ByVal subMenu As AACMenuSubGroup, ByVal rpg As DevExpress.XtraBars.Ribbon.RibbonPageGroup) As DevExpress.XtraBars.BarItem
        Dim bbi As New BarButtonItem
        bbi.ActAsDropDown = True
        bbi.ButtonStyle = BarButtonStyle.DropDown
        bbi.Caption = subMenu.DisplayName
        ' The popup is built through CreateSubMenu, so nested sub-groups become nested drop-downs.
        bbi.DropDownControl = CreateSubMenu(subMenu)
        bbi.Tag = subMenu

        SetCommonProperties(subMenu, bbi, rpg)

        Return bbi
    End Function


    Private Function CreateSubMenu(ByVal menuSub As AACMenuSubGroup) As DevExpress.XtraBars.PopupMenu
        Dim pm As New DevExpress.XtraBars.PopupMenu

        For Each mi As AACMenuItem In menuSub.Items
            ' Uses the overload without a group, so each child is registered in rcMain but linked
            ' only in this popup; a button group among the children throws.
            pm.ItemLinks.Add(CreateMenuItem(mi), mi.IsStartNewGroup)
        Next

        pm.Ribbon = rcMain
        Return pm
    End Function

#End Region

#Region "Helper Functions"

    Private Sub SetStatus(ByVal statusText As String)
        ' Runs only while subscribed in rfMain_Load, that is, while the splash is open.
        splash.Status = String.Format("Inicializace modulu '{0}' ...", statusText)
    End Sub

    Private Sub SetCommonProperties(ByVal menuItem As AACMenuItem, ByVal bi As BarItem, ByVal rpg As DevExpress.XtraBars.Ribbon.RibbonPageGroup)

        If Not rpg Is Nothing Then
            ' With a group, the link is added first, with a separator when IsStartNewGroup is set;
            ' without one, the caller links the item.
            rpg.ItemLinks.Add(bi, menuItem.IsStartNewGroup)
        End If

        ' Only models with IsAssociatedControls record their bar items, and the combo and
        ' drop-down handlers rely on that list.
        If menuItem.IsAssociatedControls Then
            menuItem.AssociatedControls.Add(bi)
        End If

        bi.Enabled = menuItem.IsEnabled
        bi.Visibility = menuItem.Visibility
        ' With IsDisplayCaption False the caption is blanked; a later RefreshItem sets it back to
        ' DisplayName.
        bi.Caption = IIf(menuItem.IsDisplayCaption, bi.Caption, String.Empty).ToString

        ' Every model built here refreshes its bar items through RefreshItem when its state
        ' changes.
        AddHandler menuItem.IsStateChanged, AddressOf RefreshItem

        SetImage(menuItem, bi)

        ' Registering the item with the ribbon control's item collection lets its links be shown
        ' on pages, in popups and in the status bar.
        rcMain.Items.Add(bi)

        If Not menuItem.SuperTip Is Nothing Then
            bi.SuperTip = CreateSuperTip(menuItem.SuperTip)
        End If

        If menuItem.ItemShortcut <> Keys.None Then
            bi.ItemShortcut = New BarShortcut(menuItem.ItemShortcut)
        End If

        bi.Alignment = menuItem.Alignment
    End Sub

    Private Function CreateSuperTip(ByVal superTip As AACMenuSuperTip) As SuperToolTip
        Dim stt As New SuperToolTip
        ' Each part is added only when its flag is set, in this order: title, content, separator,
        ' footer; the separator does not depend on the footer.
        If superTip.IsTitle Then
            Dim ttt As New ToolTipTitleItem
            ttt.Text = superTip.Title
            ttt.Image = superTip.TitleImage
            stt.Items.Add(ttt)
        End If

        If superTip.IsContent Then
            Dim ti As New ToolTipItem
            ti.Text = superTip.Content
            ti.Image = superTip.ContentImage
            stt.Items.Add(ti)
        End If

        If superTip.IsFooterSeparator Then
            stt.Items.AddSeparator()
        End If

        If superTip.IsFooter Then
            Dim ti As New ToolTipItem
            ti.Text = superTip.Footer
            ti.Image = superTip.FooterImage
            stt.Items.Add(ti)
        End If

        ' The HTML flag is mapped to an explicit True or False, never left at Default.
        If superTip.IsHtml Then
            stt.AllowHtmlText = DevExpress.Utils.DefaultBoolean.True
        Else
            stt.AllowHtmlText = DevExpress.Utils.DefaultBoolean.False
        End If

        Return stt
    End Function

    Private Sub SetImage(ByVal menuItem As AACMenuItem, ByVal bi As BarItem)
        ' An icon takes precedence over Image. For example, an icon with UseLargeImage gives a
        ' large glyph from the icon's bitmap, while no icon and no large image gives Glyph set to
        ' Image, which may be Nothing.
        If Not menuItem.Icon Is Nothing Then
            If menuItem.UseLargeImage Then
                bi.LargeGlyph = menuItem.Icon.ToBitmap
            Else
                bi.Glyph = menuItem.Icon.ToBitmap
            End If
        Else
            If menuItem.UseLargeImage Then
                bi.LargeGlyph = menuItem.Image
            Else
                bi.Glyph = menuItem.Image
            End If
        End If

    End Sub

    Private Sub RefreshItem(ByVal menuItem As AACMenuItem)
        ' A drop-down's popup child also lists its drop-down there, which is no bar item.
        For Each bi As BarItem In menuItem.AssociatedControls.OfType(Of BarItem)()
            ' Copies enabled state, caption and visibility to each bar item; the caption is always
            ' DisplayName here, whatever IsDisplayCaption says.
            bi.Enabled = menuItem.IsEnabled
            bi.Caption = menuItem.DisplayName
            bi.Visibility = menuItem.Visibility
            bi.Refresh()

        Next
    End Sub

    Private Sub BarButtonItemClose_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItemClose.ItemClick
        ' Goes through both closing handlers, so an embedded module can still refuse and keep the
        ' window open.
        Me.Close()
    End Sub
#End Region

    Private Sub rfMain_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint

    End Sub
End Class
