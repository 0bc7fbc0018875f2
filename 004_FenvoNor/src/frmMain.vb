' Edits named settings for registered instances and maps callers to instances, all through the
' shared AthenaSettings object. The constructor loads the catalogue of known settings from
' KnownSettings.xml in the startup folder, and every list and helper here reads that catalogue
' afterwards. In the instance and caller lists, real entries carry Tag 1 and a trailing "new"
' placeholder carries Tag 0; the handlers use that tag to tell them apart. Editing a setting
' writes it back, then recomputes the settings that declare a dependson on it.
Imports System.Xml

Public Class frmMain
    ''' <summary>
    ''' Shared, so that the Shared helpers IsSettingEncrypted and UpdateDependentSettings can reach
    ''' the same store without a form instance.
    ''' </summary>
    Public Shared AthenaSettings As New FenvoNor.AthenaSettings()
    ''' <summary>
    ''' Maps each setting's name attribute to its catalogue XmlNode; Hashtable key order is
    ''' unspecified, so the settings lists do not follow the file order.
    ''' </summary>
    Public Shared KnownSettings As New Hashtable()


    Public Sub New()
        MyBase.New()

        InitializeComponent()

        ' Title is the product name, the product version, then the version of the assembly that
        ' defines the AthenaSettings type.
        Text = String.Format("{1} {0}: AthenaSettings {2} ", _
                Application.ProductVersion, _
                Application.ProductName, _
                AthenaSettings.GetType().Assembly.GetName().Version)

        ' spojeme si seznam nastaveni
        KnownSettings.Clear()
        ' The catalogue is Shared, so it is cleared first; otherwise a second form would re-add
        ' the same names and Add would throw.
        Dim doc As New XmlDocument()
        doc.Load(Application.StartupPath + "\KnownSettings.xml")

        Dim n As XmlNode
        For Each n In doc.DocumentElement.SelectNodes("/KnownSettings/Setting")
            ' Any Setting node without a name attribute, or two nodes with the same name, makes
            ' this throw and stops the form from being built.
            KnownSettings.Add(n.Attributes("name").Value, n)
        Next

    End Sub

    ''' <summary>
    ''' Rebuilds both lists and both test combo boxes from the store, appending a Tag 0 placeholder
    ''' after the real Tag 1 entries.
    ''' </summary>
    Private Sub ReloadData()
        Dim inst As String
        Dim itm As ListViewItem
        Dim caller As String
        Dim setting As String

        lstInstances.Items.Clear()
        For Each inst In AthenaSettings.ListInstances
            lstInstances.Items.Add(inst).Tag = 1
        Next
        lstInstances.Items.Add("Nová instance...").Tag = 0

        lstCallers.Items.Clear()
        boxCallerTest.Items.Clear()
        For Each caller In AthenaSettings.ListCallers
            itm = lstCallers.Items.Add(caller)
            itm.Tag = 1
            ' The second column shows the instance that FindInstance resolves for this caller.
            itm.SubItems.Add(AthenaSettings.FindInstance(caller))
            boxCallerTest.Items.Add(caller)
        Next
        lstCallers.Items.Add("Nové volání...").Tag = 0

        boxSettingTest.Items.Clear()
        For Each setting In KnownSettings.Keys
            boxSettingTest.Items.Add(setting)
        Next
        ' Preselects the first setting so the test button has a name to use; an empty catalogue
        ' leaves nothing selected.
        If boxSettingTest.Items.Count > 0 Then boxSettingTest.SelectedIndex = 0
    End Sub

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ReloadData()
    End Sub

    Private Sub lstInstances_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstInstances.DoubleClick
        If (lstInstances.SelectedItems.Count <> 1) Then Return

        ' Only the placeholder opens the prompt; double-clicking a real instance does nothing.
        If lstInstances.SelectedItems(0).Tag <> 0 Then Return

        ' zvolena "Nova instance"
        Dim inst As String

        inst = InputBox("Instance jméno", "Nová instance")
        ' InputBox returns an empty string on Cancel, so a cancelled or empty name registers
        ' nothing.
        If inst <> "" Then
            AthenaSettings.RegisterInstance(inst)
            ReloadData()
        End If
    End Sub

    ''' <summary>
    ''' Nothing unless exactly one real instance is selected; the placeholder never counts.
    ''' </summary>
    Private ReadOnly Property Instance() As String
        Get
            If lstInstances.SelectedItems.Count = 1 AndAlso lstInstances.SelectedItems(0).Tag = 1 Then
                Return lstInstances.SelectedItems(0).Text
            End If
            Return Nothing
        End Get
    End Property

    Private ReadOnly Property Setting() As String
        Get
            If lstSettings.SelectedItems.Count = 1 AndAlso lstSettings.SelectedItems(0).Tag = 1 Then
                Return lstSettings.SelectedItems(0).Text
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' A name missing from the catalogue, or an entry without an encrypt attribute, throws; the
    ''' value is lower-cased first, so "True" and "TRUE" both count as encrypted.
    ''' </summary>
    Public Shared Function IsSettingEncrypted(ByVal Setting As String) As Boolean
        Dim elm As XmlElement

        elm = CType(KnownSettings(Setting), XmlElement)
        Return (elm.Attributes("encrypt").Value.ToLower = "true")
    End Function

    Private Sub lstInstances_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstInstances.SelectedIndexChanged
        lstSettings.Items.Clear()

        ' With no single real instance selected, the settings list stays empty and disabled.
        If lstInstances.SelectedItems.Count <> 1 OrElse lstInstances.SelectedItems(0).Tag = 0 Then
            lstSettings.Enabled = False
            Return
        End If

        Dim i As ListViewItem
        Dim s As String

        For Each s In KnownSettings.Keys
            i = lstSettings.Items.Add(s)
            i.Tag = 1
            ' Reads every catalogue setting for the selected instance, decrypting those marked
            ' encrypt.
            i.SubItems.Add(AthenaSettings.ReadSetting(Instance, s, IsSettingEncrypted(s)))
        Next
        lstSettings.Enabled = True
    End Sub

    ''' <summary>
    ''' Scans the catalogue for entries whose dependson equals the changed setting, passes each
    ''' one's current value to frmSettingValue.BuildSetting, and writes back any non-Nothing result.
    ''' It returns True if anything was written. It does not recurse, so a setting that depends on
    ''' one of these dependents is not recomputed here.
    ''' </summary>
    Public Shared Function UpdateDependentSettings(ByVal setting As String, ByVal instance As String) As Boolean
        Dim ret As Boolean = False
        Dim kv As DictionaryEntry
        Dim settingNode As XmlElement
        Dim depName, buf As String

        For Each kv In KnownSettings
            settingNode = CType(kv.Value, XmlElement)
            If Not (settingNode.Attributes("dependson") Is Nothing) AndAlso settingNode.Attributes("dependson").Value = setting Then
                depName = settingNode.Attributes("name").Value
                buf = frmSettingValue.BuildSetting(instance, settingNode, AthenaSettings.ReadSetting(instance, depName, frmMain.IsSettingEncrypted(depName)))
                If Not (buf Is Nothing) Then
                    AthenaSettings.WriteSetting(instance, depName, buf, frmMain.IsSettingEncrypted(depName))
                    ret = True
                End If
            End If
        Next
        Return ret
    End Function


    Private Sub lstSettings_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSettings.DoubleClick
        ' Requires exactly one real settings row and a selected real instance before editing.
        If (Not (lstSettings.SelectedItems.Count = 1) OrElse lstSettings.SelectedItems(0).Tag = 0) Or Instance = Nothing Then Return

        ' A dependent setting is normally derived, so changing it directly needs explicit
        ' confirmation.
        If Not (CType(KnownSettings(Setting), XmlElement).Attributes("dependson") Is Nothing) Then
            If MsgBox(String.Format("Měněné nastavení je počítáno z nastavení {0}. Přejete si skutečně změnit hodnotu nastavení přímo?", CType(KnownSettings(Setting), XmlElement).Attributes("dependson").Value), MsgBoxStyle.Question Or MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Return
        End If

        Dim old_value As String
        Dim new_value As String
        old_value = AthenaSettings.ReadSetting(Instance, Setting, IsSettingEncrypted(Setting))

        Dim f As New frmSettingValue()

        ' A Nothing result leaves the stored value and the list untouched.
        new_value = f.Execute(Instance, old_value, CType(KnownSettings(Setting), XmlElement))
        If Not (new_value Is Nothing) Then
            AthenaSettings.WriteSetting(Instance, Setting, new_value, IsSettingEncrypted(Setting))
            ' Only this cell is updated in place, so the whole list does not need rereading.
            lstSettings.SelectedItems(0).SubItems(1).Text = new_value

            ' Dependents may have changed too, so the whole settings list is rebuilt to show their
            ' new values.
            If UpdateDependentSettings(Setting, Instance) Then lstInstances_SelectedIndexChanged(Nothing, Nothing)
        End If
    End Sub

    Private Sub lstCallers_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstCallers.DoubleClick
        If (lstCallers.SelectedItems.Count <> 1) Then Return

        ' A caller has to point at an instance, so editing is refused while none exist.
        If AthenaSettings.ListInstances().Length = 0 Then
            MsgBox("Není založena žádná instance", MsgBoxStyle.Critical)
            Return
        End If

        Dim callers() As String
        Dim c As frmCaller

        ' The placeholder passes an empty array for a new caller; a real row passes its own name.
        If lstCallers.SelectedItems(0).Tag = 0 Then
            ' zvoleno "Nove volani"
            callers = New String() {}
        Else
            callers = New String() {lstCallers.SelectedItems(0).Text}
        End If

        c = New frmCaller()

        ' Lists are reloaded only when the caller dialog reports True.
        If c.Execute(AthenaSettings, callers) Then ReloadData()
    End Sub

    Private Sub btnTest_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnTest.Click
        Try
            Dim v As String
            ' Uses the combo boxes' text, so a typed setting name outside the catalogue throws in
            ' IsSettingEncrypted; the Catch shows that as a message.
            v = AthenaSettings.GetSetting(boxCallerTest.Text, boxSettingTest.Text, IsSettingEncrypted(boxSettingTest.Text))
            MsgBox(v)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub lstSettings_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstSettings.SelectedIndexChanged

    End Sub

    Private Sub tcMain_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tcMain.SelectedIndexChanged
        ' Switching to the instance tab rereads values, picking up changes made elsewhere, such as
        ' through the caller dialog.
        If tcMain.SelectedTab Is tpInstance Then
            lstInstances_SelectedIndexChanged(Nothing, Nothing)
        End If
    End Sub

    Private Sub lstCallers_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstCallers.SelectedIndexChanged

    End Sub

    Private Sub mnuInstanceDel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuInstanceDel.Click
        ' Only a real instance is deleted, but the lists are reloaded in any case.
        If lstInstances.SelectedItems.Count = 1 AndAlso lstInstances.SelectedItems(0).Tag = 1 Then
            AthenaSettings.DeleteInstance(lstInstances.SelectedItems(0).Text)
        End If
        ReloadData()
    End Sub


    Private Sub mnuInstance_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuInstance.Popup
        ' Delete is offered only when exactly one real instance is selected.
        mnuInstanceDel.Enabled = Not (lstInstances.SelectedItems.Count <> 1 OrElse lstInstances.SelectedItems(0).Tag <> 1)
    End Sub

    Private Sub mnuCallerDel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCallerDel.Click
        If lstCallers.SelectedItems.Count = 1 AndAlso lstCallers.SelectedItems(0).Tag = 1 Then
            AthenaSettings.DeleteCaller(lstCallers.SelectedItems(0).Text)
        End If
        ReloadData()
    End Sub

    Private Sub mnuCaller_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCaller.Popup
        mnuCallerDel.Enabled = Not (lstCallers.SelectedItems.Count <> 1 OrElse lstCallers.SelectedItems(0).Tag <> 1)
    End Sub

    Private Sub lstInstances_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstInstances.KeyUp
        ' The Delete key reuses the menu handler, which does its own selection check.
        If e.KeyCode = Keys.Delete Then mnuInstanceDel_Click(Nothing, Nothing)
    End Sub

    Private Sub lstCallers_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstCallers.KeyUp
        If e.KeyCode = Keys.Delete Then mnuCallerDel_Click(Nothing, Nothing)
    End Sub
End Class
