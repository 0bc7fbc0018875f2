Imports System.IO
Imports System.Reflection
Imports System.Xml

Namespace Global.SyraLiaBootPluginLoader

    ''' <summary>
    ''' Plug-in loader for both stages. It reads PluginSources.xml:
    ''' &lt;PluginSources&gt;&lt;Plugin assembly="file.dll" class="Namespace.Class" boot="true"/&gt;...&lt;/PluginSources&gt;
    ''' The assembly file is relative to the folder of PluginSources.xml. An empty pluginKey (the boot
    ''' stage) takes the entries with boot="true"; any other key (the second stage, Main.PluginKey)
    ''' takes the others. AllowedPlugins, when set, keeps only second-stage plug-ins whose PluginInfo.Key
    ''' it lists; boot plug-ins are the host's own services and are always loaded. An entry that cannot
    ''' be loaded is logged and skipped.
    ''' </summary>
    Public Class BootPluginLoaderPlugin
        Implements IPluginLoaderPlugin

        Public Function GetPluginInfo() As PluginInfo Implements IPlugin.GetPluginInfo
            Return New PluginInfo("PluginLoader", "Načítání pluginů")
        End Function

        Public Function ScanPlugins(ByVal AllowedPlugins() As String, ByVal SourceFileName As String, Optional ByVal pluginKey As String = "") As IPlugin() Implements IPluginLoaderPlugin.ScanPlugins
            Dim bootStage As Boolean = String.IsNullOrEmpty(pluginKey)
            Dim doc As New XmlDocument
            doc.Load(SourceFileName)
            Dim dir As String = Path.GetDirectoryName(Path.GetFullPath(SourceFileName))
            Dim plugins As New List(Of IPlugin)
            For Each entry As XmlElement In doc.SelectNodes("/PluginSources/Plugin")
                If String.Equals(entry.GetAttribute("boot"), "true", StringComparison.OrdinalIgnoreCase) <> bootStage Then
                    Continue For
                End If
                Try
                    Dim asm As Assembly = Assembly.LoadFrom(Path.Combine(dir, entry.GetAttribute("assembly")))
                    Dim plug As IPlugin = CType(Activator.CreateInstance(asm.GetType(entry.GetAttribute("class"), True)), IPlugin)
                    If bootStage OrElse AllowedPlugins Is Nothing OrElse Array.IndexOf(AllowedPlugins, plug.GetPluginInfo.Key) >= 0 Then
                        plugins.Add(plug)
                    End If
                Catch ex As Exception
                    SupportPlugins.Instance.Log(String.Format("Plugin {0} ({1}) se nepodařilo načíst: {2}", entry.GetAttribute("class"), entry.GetAttribute("assembly"), ex.Message), Logging.LogSeverity.Error)
                End Try
            Next
            Return plugins.ToArray
        End Function

    End Class

    ''' <summary>
    ''' Settings of SyraLia from the store that FenvoNor edits (the caller "SyraLia").
    ''' </summary>
    Public Class SettingsReaderPlugin
        Implements ISettingsReaderPlugin

        Public Const Caller As String = "SyraLia"

        Public Function GetPluginInfo() As PluginInfo Implements IPlugin.GetPluginInfo
            Return New PluginInfo("SettingsReader", "Načítání nastavení")
        End Function

        ''' <summary>Throws when the caller or the setting is not stored.</summary>
        Public Function GetSetting(ByVal Setting As String) As String Implements ISettingsReaderPlugin.GetSetting
            Return New Global.FenvoNor.AthenaSettings().GetSetting(Caller, Setting, False)
        End Function

    End Class

    ''' <summary>
    ''' Writes log files under the settings of the log administration (HKLM SetupRegKey):
    ''' PouzivatLogovani switches logging on, PouzivatLogovaniSoap the SOAP entries, LogSeverity is the
    ''' lowest severity written (Warning when not set), LogMaximalSize (kB) starts a new file when the
    ''' current one reaches it, PocetLogSouboru is the number of files kept in a folder.
    ''' Files are in LogRoot, or in the folder a caller names (a name without a root is a subfolder of
    ''' LogRoot); the file and folder actually used are handed back through the ByRef arguments.
    ''' </summary>
    Public Class LogPlugin
        Implements ILogPlugin

        Public Const SetupRegKey As String = "Software\FenvoNor\Athena\AthenaSettings\Settings\SyraLia\Skenovna"

        Public Shared ReadOnly LogRoot As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "FenvoNor_s.r.o", "SyraLia", "Log")

        ''' <summary>The file of the host's own entries (the overload without a file name).</summary>
        Private fFileName As String = ""

        Public Function GetPluginInfo() As PluginInfo Implements IPlugin.GetPluginInfo
            Return New PluginInfo("Log", "Logování")
        End Function

        Public Sub Log(ByVal Message As String, ByVal Level As LogSeverity) Implements ILogPlugin.Log
            Write(Message, Level, fFileName, "")
        End Sub

        Public Sub Log(ByVal Message As String, ByVal Level As LogSeverity, ByRef FileName As String) Implements ILogPlugin.Log
            Write(Message, Level, FileName, "")
        End Sub

        Public Sub Log(ByVal Message As String, ByVal Level As LogSeverity, ByRef FileName As String, ByRef Directory As String) Implements ILogPlugin.Log
            Write(Message, Level, FileName, Directory)
        End Sub

        Public Sub Log(ByVal Message As String, ByVal Level As LogSeverity, ByVal SoapConnectorSettings As AthnenaSoapConnectorSettings, ByRef FileName As String, ByRef Directory As String) Implements ILogPlugin.Log
            If SoapConnectorSettings IsNot Nothing Then
                Message = String.Format("{0} ({1}): {2}", SoapConnectorSettings.SoapUrl, SoapConnectorSettings.UserName, Message)
            End If
            Write(Message, Level, FileName, Directory)
        End Sub

        ''' <summary>A value of SetupRegKey, read through the settings store (instance SyraLia, group Skenovna).</summary>
        Private Shared Function ReadValue(ByVal name As String) As String
            Return If(New Global.FenvoNor.AthenaSettings().ReadSetting("SyraLia", "Skenovna\" & name, False), "")
        End Function

        ''' <summary>Whether an entry of this severity is written under the current settings.</summary>
        Public Shared Function IsLogged(ByVal Level As LogSeverity) As Boolean
            If Not String.Equals(ReadValue("PouzivatLogovani"), "True", StringComparison.OrdinalIgnoreCase) Then Return False
            If Level = LogSeverity.SOAP Then Return String.Equals(ReadValue("PouzivatLogovaniSoap"), "True", StringComparison.OrdinalIgnoreCase)
            Dim lowest As LogSeverity = LogSeverity.Warning
            Dim stored As String = ReadValue("LogSeverity")
            For Each sev As LogSeverity In [Enum].GetValues(GetType(LogSeverity))
                If sev.ToString = stored Then lowest = sev
            Next
            Return Level >= lowest
        End Function

        Private Sub Write(ByVal Message As String, ByVal Level As LogSeverity, ByRef FileName As String, ByRef Directory As String)
            ' The folder is handed back even when nothing is written: callers list it for old files.
            If String.IsNullOrEmpty(Directory) Then
                Directory = LogRoot
            ElseIf Not Path.IsPathRooted(Directory) Then
                Directory = Path.Combine(LogRoot, Directory)
            End If
            IO.Directory.CreateDirectory(Directory)
            If Not IsLogged(Level) Then Return

            Dim maxSize As Long = CLng(Val(ReadValue("LogMaximalSize"))) * 1024
            Dim full As String = If(String.IsNullOrEmpty(FileName), "", Path.Combine(Directory, Path.GetFileName(FileName)))
            If full = "" OrElse (maxSize > 0 AndAlso File.Exists(full) AndAlso New FileInfo(full).Length >= maxSize) Then
                full = Path.Combine(Directory, String.Format("SyraLia_{0}.log", DateTime.Now.ToString("yyyyMMdd-HHmmss-fff")))
                DeleteOldFiles(Directory, CInt(Val(ReadValue("PocetLogSouboru"))) - 1)
            End If
            File.AppendAllText(full, String.Format("{0:yyyy-MM-dd HH:mm:ss} {1} {2}{3}", DateTime.Now, Log_severity_ToString(Level), Message, Environment.NewLine))
            FileName = Path.GetFileName(full)
        End Sub

        ''' <summary>Keeps the newest files (by last write) of the folder, the given number of them.</summary>
        Private Shared Sub DeleteOldFiles(ByVal dir As String, ByVal keep As Integer)
            If keep < 0 Then Return
            Dim files As List(Of FileInfo) = New DirectoryInfo(dir).GetFiles("*.log").OrderByDescending(Function(f) f.LastWriteTime).ToList
            For i As Integer = keep To files.Count - 1
                files(i).Delete()
            Next
        End Sub

    End Class

End Namespace
