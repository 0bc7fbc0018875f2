Imports FenvoNor
Imports Microsoft.Win32

''' <summary>
''' Exercises AthenaSettings against the real HKLM registry and drives frmCaller and frmMain the way
''' the FenvoNor program does. The tests that create entries give them GUID-suffixed names, so they
''' cannot clash with real instances or callers, and remove them again in Finally blocks.
''' </summary>
Public Class AthenaSettingsTests

    <Fact>
    Public Sub InstanceAndCallerAreCreatedMappedAndDeleted()
        Dim s As New AthenaSettings()
        ' Format "N" gives 32 hex digits without dashes, so each run gets a fresh registry key
        ' name.
        Dim inst As String = "testinst" & Guid.NewGuid().ToString("N")
        Dim caller As String = "testcaller" & Guid.NewGuid().ToString("N")
        s.RegisterInstance(inst)
        Try
            Assert.Contains(inst, s.ListInstances())

            ' the caller is added through frmCaller, as frmMain does
            Dim f As New frmCaller()
            ' Shown fires inside ShowDialog, so the fields are filled and OK is clicked while
            ' Execute is waiting for the dialog.
            AddHandler f.Shown, Sub()
                                    f.txtCaller.Text = caller
                                    f.txtInstance.Text = inst
                                    f.btnOK.PerformClick()
                                End Sub
            ' An empty array makes Execute add a new caller, and True means RegisterCaller was
            ' reached.
            Assert.True(f.Execute(s, New String() {}))
            Assert.Contains(caller, s.ListCallers())
            Assert.Equal(inst, s.FindInstance(caller))

            ' The backslash makes this value PouzivatLogovani in the Skenovna subkey of the
            ' instance key, and GetSetting reaches it through the caller's mapping.
            s.WriteSetting(inst, "Skenovna\PouzivatLogovani", "True", False)
            Assert.Equal("True", s.GetSetting(caller, "Skenovna\PouzivatLogovani", False))
            ' ReadSetting returns Nothing for the unstored name, and GetSetting turns that into
            ' ArgumentException.
            Assert.Throws(Of ArgumentException)(Function() s.GetSetting(caller, "Neni", False))

            s.DeleteCaller(caller)
            Assert.DoesNotContain(caller, s.ListCallers())
            ' FindInstance now returns Nothing, so the unknown-caller branch throws.
            Assert.Throws(Of ArgumentException)(Function() s.GetSetting(caller, "Skenovna\PouzivatLogovani", False))
        Finally
            ' Deleting the caller again is harmless because DeleteValue is called with
            ' throwOnMissingValue False.
            s.DeleteCaller(caller)
            s.DeleteInstance(inst)
        End Try
        Assert.DoesNotContain(inst, s.ListInstances())
    End Sub

    <Fact>
    Public Sub CallerWithoutNameKeepsTheDialogOpenAndStoresNothing()
        Dim s As New AthenaSettings()
        Dim before() As String = s.ListCallers()
        Dim f As New frmCaller()
        Dim stillOpen As Boolean = False
        AddHandler f.Shown, Sub()
                                f.txtInstance.Text = "inst"
                                ' With an empty caller name, OK sets DialogResult None, which
                                ' leaves the dialog open.
                                f.btnOK.PerformClick()
                                ' this runs only while the dialog's loop goes on
                                f.BeginInvoke(New MethodInvoker(Sub()
                                                                    stillOpen = f.Visible AndAlso f.txtInstance.Text = "inst"
                                                                    f.btnCancel.PerformClick()
                                                                End Sub))
                            End Sub
        Assert.False(f.Execute(s, New String() {}))
        Assert.True(stillOpen)
        Assert.Equal(before, s.ListCallers())
    End Sub

    <Fact>
    Public Sub EncryptedSettingIsStoredUnreadableAndDependentIsRebuilt()
        Dim s As New AthenaSettings()
        Dim inst As String = "testinst" & Guid.NewGuid().ToString("N")
        Dim net As String = "Data Source=srv;Initial Catalog=db;User Id=u;Password=a=b"
        s.RegisterInstance(inst)
        Try
            ' frmMain.KnownSettings is filled here as frmMain's constructor would fill it, before
            ' UpdateDependentSettings runs.
            LoadKnownSettings()
            s.WriteSetting(inst, "ConnectionString", net, True)
            ' The raw value is read past ReadSetting, so it is the base64 ProtectedData text, not
            ' the clear connection string.
            Dim raw As String = CStr(Registry.LocalMachine.OpenSubKey(AthenaSettings.RootKey & "\Settings\" & inst).GetValue("ConnectionString"))
            Assert.DoesNotContain("srv", raw)
            Assert.Equal(net, s.ReadSetting(inst, "ConnectionString", True))

            Assert.True(frmMain.UpdateDependentSettings("ConnectionString", inst))
            ' The dependent value is the "ado" form of net, rebuilt from the decrypted
            ' ConnectionString and stored encrypted again.
            Assert.Equal("driver={SQL Server};Server=srv;Database=db;UID=u;PWD=a=b", s.ReadSetting(inst, "ConnectionStringDelphi", True))
        Finally
            s.DeleteInstance(inst)
        End Try
    End Sub

    ''' <summary>frmMain's constructor fills KnownSettings from the KnownSettings.xml beside the program.</summary>
    Friend Shared Sub LoadKnownSettings()
        Dim doc As New Xml.XmlDocument()
        ' CodeBase is a URI; LocalPath turns it into a file path for the folder that holds
        ' KnownSettings.xml.
        doc.Load(Path.Combine(Path.GetDirectoryName(New Uri(GetType(frmMain).Assembly.CodeBase).LocalPath), "KnownSettings.xml"))
        frmMain.KnownSettings.Clear()
        For Each n As Xml.XmlNode In doc.SelectNodes("/KnownSettings/Setting")
            frmMain.KnownSettings.Add(n.Attributes("name").Value, n)
        Next
    End Sub
End Class
