' The main window loads the allowed plugins at startup and builds a sidebar with one toggle-style
' button for each allowed modules plugin. Checking a button fills the tree with that plugin's
' modules and selects the first node. Selecting a node closes the MDI children and then either
' shows a dialog module modally or embeds a user control from an embed module into pnlModule. On
' closing, the embedded module can cancel shutdown, and a second FormClosing handler logs the
' exit.
Imports System.Drawing
Imports SyraLiaBase


Public Class frmMain


    ''' <summary>
    ''' Set once in frmMain_Load; CreateMenu reads both ModulesPlugins and Plugins from it, so it
    ''' must be filled before the menu is built.
    ''' </summary>
    Private plugins As TPlugins

    Private isConnected As Boolean = False

    ' Pomocná metoda která vytvoří  menu (ribbon) z pluginů
    Private Sub CreateMenu()
        ' Ends up holding the last button created, and stays Nothing when no plugin is allowed, in
        ' which case the sizing and initial selection below are skipped.
        Dim radioButtonInSidebar As RadioButton = Nothing

        For Each plugin In plugins.ModulesPlugins

            ' modul neni povolen
            If Not plugin.IsAllowed Then
                SupportPlugins.Instance.Log(String.Format("Přeskočeno načítání pluginu {0}", plugin.GetPluginInfo.Key), Logging.LogSeverity.Debug)
                Continue For
            End If

            Dim info As PluginInfo = plugin.GetPluginInfo

            Dim newPluginButton As New RadioButton()
            newPluginButton.Parent = pnlPluginList
            newPluginButton.Visible = True
            newPluginButton.Text = info.DisplayName
            newPluginButton.Appearance = Windows.Forms.Appearance.Button
            ' Bottom docking stacks the buttons upward from the lower edge of pnlPluginList.
            newPluginButton.Dock = DockStyle.Bottom
            newPluginButton.Height = 32
            ' The Tag carries the plugin so PluginRadiobutton_CheckedChanged can recover it from
            ' the sender.
            newPluginButton.Tag = plugin
            newPluginButton.ImageAlign = ContentAlignment.MiddleLeft
            newPluginButton.TextAlign = ContentAlignment.MiddleLeft
            newPluginButton.TextImageRelation = TextImageRelation.ImageBeforeText
            newPluginButton.Font = New Font(newPluginButton.Font, FontStyle.Bold)

            If info.Icon16 IsNot Nothing Then
                newPluginButton.Image = info.Icon16.ToBitmap()
            Else
                ' A blank transparent bitmap keeps an image area in front of the text when the
                ' plugin has no icon.
                newPluginButton.Image = New Bitmap(24, 24, Imaging.PixelFormat.Format32bppArgb)
            End If

            radioButtonInSidebar = newPluginButton
            ' Radio buttons sharing pnlPluginList as parent are mutually exclusive, so a change of
            ' selection raises CheckedChanged for both the old and the new button.
            AddHandler newPluginButton.CheckedChanged, AddressOf PluginRadiobutton_CheckedChanged

        Next plugin

        If radioButtonInSidebar IsNot Nothing Then
            ' The minimum counts every entry in plugins.Plugins, not only the buttons created,
            ' e.g. five plugins at height 32 give 160 pixels.
            Me.splitSidebar.Panel2MinSize = radioButtonInSidebar.Height * plugins.Plugins.Length
            ' Places the splitter so the button panel sits exactly at its minimum size.
            Me.splitSidebar.SplitterDistance = Me.splitSidebar.Height - Me.splitSidebar.Panel2MinSize
            ' Checking the last button raises CheckedChanged, which fills the module tree on
            ' startup.
            radioButtonInSidebar.Checked = True
        End If
    End Sub

    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' A failure while loading is logged and shown, and the window opens with whatever menu was
        ' built.
        Try
            Me.Text = "SyraLia " & Application.ProductVersion

            ' The same list of allowed names is passed to both initialisation steps.
            Dim plugins_names() As String = Utils.ReadAllowedPlugins()


            'Load plugins for load modules
            plugins = New TPlugins
            ' Boot plugins are initialised before the remaining plugins, and the menu is built
            ' only after both steps and the update have run.
            Utils.InitBootPlugins(plugins, plugins_names)


            Utils.InitPlugins(plugins, plugins_names)
            Utils.UpdatePlugins(plugins)

            CreateMenu()
        Catch ex As Exception
            SupportPlugins.Instance.LogError(ex, Me.Name)
            MsgBox("Pluginy se nepodařilo načíst: " & ex.Message, MsgBoxStyle.Critical, "SyraLia")
        End Try
    End Sub

    Private Sub frmMain_Closing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' pokud je neco spušteno, zeptat se, zda je mozno ukoncit
        If ActiveModuleInfo IsNot Nothing Then
            ' Only an embed module is asked whether closing is allowed, using the control embedded
            ' at pnlModule.Controls(0).
            If TypeOf ActiveModuleInfo.Module Is IEmbedModule Then
                If Me.pnlModule.Controls.Count > 0 Then
                    If Not DirectCast(ActiveModuleInfo.Module, IEmbedModule).DisposeUserControl(Me.pnlModule.Controls(0)) Then
                        ' pokud uživatel nechce, zrušit ukončení aplikace
                        e.Cancel = True
                    End If
                End If
            End If
        End If

    End Sub

    Private Sub PluginRadiobutton_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)

        Dim pluginRadioButton As RadioButton = DirectCast(sender, RadioButton)
        Dim plugin As IModulesPlugin = DirectCast(pluginRadioButton.Tag, IModulesPlugin)

        If pluginRadioButton.Checked Then
            ' The previous cursor is saved so that Finally restores it even when a plugin throws.
            Dim oCurrent As Cursor = Me.Cursor

            Me.Cursor = Cursors.WaitCursor

            Try
                ' vse provest
                Me.lblSelectedPlugin.Text = plugin.GetPluginInfo.DisplayName

                ' assign module info to treeview
                Me.trvModules.Nodes.Clear()
                ' A fresh ImageList for each plugin restarts image indexes at zero, so Count - 1
                ' is the icon just added, e.g. the third icon gets index 2.
                Me.trvModules.ImageList = New ImageList()

                For Each moduleInfo In plugin.GetModuleInfos()

                    Dim node As TreeNode = Me.trvModules.Nodes.Add(moduleInfo.DisplayName)

                    node.Tag = moduleInfo

                    If moduleInfo.Icon16 IsNot Nothing Then
                        Me.trvModules.ImageList.Images.Add(moduleInfo.Icon16)
                        node.ImageIndex = Me.trvModules.ImageList.Images.Count - 1
                    End If


                Next

            Finally
                Me.Cursor = oCurrent
            End Try
        End If
        ' Selecting the first node raises AfterSelect, so the first function of the chosen
        ' add-on opens right away; the button losing its check leaves the tree alone.
        If pluginRadioButton.Checked AndAlso Me.trvModules.Nodes.Count > 0 Then
            Me.trvModules.SelectedNode = Me.trvModules.Nodes(0)
        End If
    End Sub

    ''' <summary>
    ''' Yields the ModuleInfo of the selected tree node, or Nothing when no node is selected.
    ''' </summary>
    Private ReadOnly Property ActiveModuleInfo() As ModuleInfo
        Get
            If trvModules.SelectedNode IsNot Nothing Then
                Return DirectCast(trvModules.SelectedNode.Tag, ModuleInfo)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Private Sub trvModules_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trvModules.AfterSelect

        Dim oCurrent As Cursor = Me.Cursor

        Me.Cursor = Cursors.WaitCursor


        Try

            ' Close all forms
            For Each childForm In Me.MdiChildren
                childForm.Close()
            Next

            ' get selected module

            If Not e.Node.IsSelected Then
                Exit Sub
            End If

            Dim moduleInfo As ModuleInfo = DirectCast(e.Node.Tag, ModuleInfo)
            Dim controlModule As IModule = moduleInfo.Module

            ' if it is dialog module
            If GetType(IDialogModule).IsInstanceOfType(controlModule) Then
                ' show dialog
                ' get dialog
                Dim dialogModule As IDialogModule = DirectCast(controlModule, IDialogModule)
                ' ShowDialog blocks until the dialog form is closed.
                dialogModule.CreateForm.ShowDialog()

            ElseIf GetType(IEmbedModule).IsInstanceOfType(controlModule) Then
                Dim embedModule As IEmbedModule = DirectCast(controlModule, IEmbedModule)
                Dim ctlModule As UserControl

                ctlModule = embedModule.CreateUserControl(Nothing)

                ' Clearing first keeps pnlModule holding at most one control, which is what
                ' frmMain_Closing expects at index 0.
                Me.pnlModule.Controls.Clear()

                Me.pnlModule.Controls.Add(ctlModule)
                ctlModule.Location = New Point(0, 0)
                ctlModule.Width = pnlModule.Width
                ctlModule.Height = pnlModule.Height
                ' The control is sized to the panel first, and anchoring all four sides then makes
                ' it follow later panel resizes.
                ctlModule.Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top Or AnchorStyles.Bottom
                ctlModule.Visible = True


            End If

        Finally
            Me.Cursor = oCurrent
        End Try


    End Sub


    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' This handler does not check e.Cancel, so these lines are logged even when
        ' frmMain_Closing cancels the shutdown.
        SupportPlugins.Instance.Log("Konec aplikace")
        SupportPlugins.Instance.Log("=================================================")
    End Sub

    Private Class PluginButton
        Inherits Control

        Public Sub New()

        End Sub

    End Class

End Class
