Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Store of Athena settings in the registry (HKLM Software\FenvoNor\Athena\AthenaSettings).
''' Settings\&lt;instance&gt; holds the values of an instance; a setting name may hold "\" and then
''' names a subkey of the instance key (e.g. "Skenovna\PouzivatLogovani").
''' Callers holds one value per caller: its name, and the instance it is mapped to.
''' Encrypted values are stored as base64 of ProtectedData (machine scope).
''' </summary>
Public Class AthenaSettings
    Public Const RootKey As String = "Software\FenvoNor\Athena\AthenaSettings"
    Private Const SettingsKey As String = RootKey & "\Settings"
    Private Const CallersKey As String = RootKey & "\Callers"

    Public Sub New()
    End Sub

    Public Function ListInstances() As String()
        Dim k As RegistryKey = Registry.LocalMachine.OpenSubKey(SettingsKey)
        If k Is Nothing Then Return New String() {}
        Try
            Dim names() As String = k.GetSubKeyNames()
            Array.Sort(names)
            Return names
        Finally
            k.Close()
        End Try
    End Function

    Public Function ListCallers() As String()
        Dim k As RegistryKey = Registry.LocalMachine.OpenSubKey(CallersKey)
        If k Is Nothing Then Return New String() {}
        Try
            Dim names() As String = k.GetValueNames()
            Array.Sort(names)
            Return names
        Finally
            k.Close()
        End Try
    End Function

    ''' <summary>The instance the caller is mapped to, Nothing for an unknown caller.</summary>
    Public Function FindInstance(ByVal caller As String) As String
        Dim k As RegistryKey = Registry.LocalMachine.OpenSubKey(CallersKey)
        If k Is Nothing Then Return Nothing
        Try
            Return CType(k.GetValue(caller), String)
        Finally
            k.Close()
        End Try
    End Function

    Public Sub RegisterInstance(ByVal instance As String)
        Registry.LocalMachine.CreateSubKey(SettingsKey & "\" & instance).Close()
    End Sub

    Public Sub DeleteInstance(ByVal instance As String)
        Registry.LocalMachine.DeleteSubKeyTree(SettingsKey & "\" & instance)
    End Sub

    ''' <summary>Adds the caller or maps an existing one to another instance.</summary>
    Public Sub RegisterCaller(ByVal caller As String, ByVal instance As String)
        Dim k As RegistryKey = Registry.LocalMachine.CreateSubKey(CallersKey)
        Try
            k.SetValue(caller, instance)
        Finally
            k.Close()
        End Try
    End Sub

    Public Sub DeleteCaller(ByVal caller As String)
        Dim k As RegistryKey = Registry.LocalMachine.OpenSubKey(CallersKey, True)
        If k Is Nothing Then Return
        Try
            k.DeleteValue(caller, False)
        Finally
            k.Close()
        End Try
    End Sub

    ''' <summary>The value in clear, Nothing when the setting is not stored.</summary>
    Public Function ReadSetting(ByVal instance As String, ByVal setting As String, ByVal encrypted As Boolean) As String
        Dim valueName As String = Nothing
        Dim k As RegistryKey = Registry.LocalMachine.OpenSubKey(SettingKeyPath(instance, setting, valueName))
        If k Is Nothing Then Return Nothing
        Dim v As Object
        Try
            v = k.GetValue(valueName)
        Finally
            k.Close()
        End Try
        If v Is Nothing Then Return Nothing
        If Not encrypted Then Return CStr(v)
        Dim clear() As Byte = ProtectedData.Unprotect(Convert.FromBase64String(CStr(v)), Nothing, DataProtectionScope.LocalMachine)
        Return Encoding.UTF8.GetString(clear)
    End Function

    Public Sub WriteSetting(ByVal instance As String, ByVal setting As String, ByVal value As String, ByVal encrypted As Boolean)
        Dim valueName As String = Nothing
        Dim k As RegistryKey = Registry.LocalMachine.CreateSubKey(SettingKeyPath(instance, setting, valueName))
        Try
            If encrypted Then
                Dim secret() As Byte = ProtectedData.Protect(Encoding.UTF8.GetBytes(value), Nothing, DataProtectionScope.LocalMachine)
                k.SetValue(valueName, Convert.ToBase64String(secret))
            Else
                k.SetValue(valueName, value)
            End If
        Finally
            k.Close()
        End Try
    End Sub

    ''' <summary>
    ''' The setting of the instance the caller is mapped to; throws for an unknown caller or a
    ''' setting that is not stored.
    ''' </summary>
    Public Function GetSetting(ByVal caller As String, ByVal setting As String, ByVal encrypted As Boolean) As String
        Dim instance As String = FindInstance(caller)
        If instance Is Nothing Then Throw New ArgumentException("Neznámé volání: " & caller)
        Dim v As String = ReadSetting(instance, setting, encrypted)
        If v Is Nothing Then Throw New ArgumentException(String.Format("Nastavení {0} instance {1} není uloženo", setting, instance))
        Return v
    End Function

    Private Function SettingKeyPath(ByVal instance As String, ByVal setting As String, ByRef valueName As String) As String
        Dim i As Integer = setting.LastIndexOf("\"c)
        valueName = setting.Substring(i + 1)
        If i < 0 Then Return SettingsKey & "\" & instance
        Return SettingsKey & "\" & instance & "\" & setting.Substring(0, i)
    End Function
End Class
