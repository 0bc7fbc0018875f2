' Runs a two-phase plugin startup and logs SOAP traffic. InitBootPlugins must run first: it scans
' the boot plugins, installs their log plugins and the settings reader on SupportPlugins.Instance,
' and stores the single plugin loader on a TPlugins. InitPlugins then uses that loader to scan the
' remaining plugins, appends their log plugins, and picks out the optional updater and the module
' plugins, after which UpdatePlugins may pass every plugin to the updater. Separately, the SOAP
' extension buffers each outgoing and incoming message in memory, logs it as UTF-8 text and relays
' it to the real stream.
Imports System.Reflection

''' <summary>
''' Placed on a web-service method, this attribute makes the SOAP framework attach SoapLogExtension
''' to that method's calls; Priority is only stored and returned to the framework.
''' </summary>
<System.AttributeUsage(System.AttributeTargets.Method)> _
Public Class SoapLogExtensionAttribute
    Inherits System.Web.Services.Protocols.SoapExtensionAttribute

    Private m_priority As Integer

    Public Overrides ReadOnly Property ExtensionType() As Type
        Get
            Return GetType(SoapLogExtension)
        End Get
    End Property

    Public Overrides Property Priority() As Integer
        Get
            Return m_priority
        End Get
        Set(ByVal value As Integer)
            m_priority = value
        End Set
    End Property
End Class

Public Class SoapLogExtension
    Inherits System.Web.Services.Protocols.SoapExtension


    ''' <summary>
    ''' OrigStream is the stream the framework passed to ChainStream; NewStream is the buffer
    ''' returned in its place, so every message byte passes through NewStream.
    ''' </summary>
    Private OrigStream As System.IO.Stream
    Private NewStream As System.IO.MemoryStream
    Private IsLog As Boolean

    ''' <summary>
    ''' Both initializer overloads return True, and the framework hands that value to Initialize, so
    ''' logging ends up switched on.
    ''' </summary>
    Public Overrides Function GetInitializer(ByVal serviceType As Type) As Object
        IsLog = True
        Return IsLog
    End Function

    Public Overrides Function GetInitializer(ByVal methodInfo As System.Web.Services.Protocols.LogicalMethodInfo, _
        ByVal attribute As System.Web.Services.Protocols.SoapExtensionAttribute) As Object
        IsLog = True
        Return IsLog
    End Function

    Public Overrides Sub Initialize(ByVal initializer As Object)
        IsLog = CBool(initializer)
    End Sub

    ''' <summary>
    ''' Copies the rest of fr into fw in 64 KB chunks, starting at fr's current position; for a
    ''' seekable source the position is put back afterwards, so the caller sees fr where it was
    ''' before the copy.
    ''' </summary>
    Public Shared Sub CopyStream(ByVal fr As System.IO.Stream, ByVal fw As System.IO.Stream)
        Dim pos As Long
        If fr.CanSeek Then   'netreba,otestuj len pre istotu
            pos = fr.Position
        End If
        Const bufSize As Integer = &H10000
        Dim buf(bufSize - 1) As Byte
        Dim len As Integer
        ' Read returns 0 only at end of stream, which ends the loop.
        Do
            len = fr.Read(buf, 0, buf.Length)
            fw.Write(buf, 0, len)
        Loop Until len = 0
        If fr.CanSeek Then  'netreba
            fr.Position = pos
        End If
    End Sub

    ''' <summary>
    ''' ToArray returns the whole buffer whatever Position is, so the logged text does not depend on
    ''' where the stream currently points.
    ''' </summary>
    Private Sub LogStream(ByVal ms As System.IO.MemoryStream)
        If Me.IsLog Then
            SupportPlugins.Instance.LogSoapRequestRespons(Text.Encoding.UTF8.GetString(ms.ToArray), Logging.LogSeverity.Info)
        End If
    End Sub

    Public Overrides Sub ProcessMessage(ByVal message As System.Web.Services.Protocols.SoapMessage)
        Select Case message.Stage
            ' Outgoing: the serializer has written into NewStream and left Position at its end, so
            ' it must be rewound to 0 first, or CopyStream would read nothing and an empty message
            ' would reach OrigStream.
            Case Web.Services.Protocols.SoapMessageStage.AfterSerialize
                Me.NewStream.Position = 0
                LogStream(Me.NewStream)
                CopyStream(Me.NewStream, Me.OrigStream)
            ' Incoming: the received bytes are pulled into NewStream and logged, then NewStream is
            ' rewound, because writing left it at the end and the deserializer would otherwise
            ' find nothing to read.
            Case Web.Services.Protocols.SoapMessageStage.BeforeDeserialize
                CopyStream(Me.OrigStream, Me.NewStream)
                LogStream(Me.NewStream)
                Me.NewStream.Position = 0
        End Select
    End Sub

    ''' <summary>
    ''' Called before each message is processed; it swaps the real stream for a fresh buffer, so
    ''' ProcessMessage can log the content and relay it.
    ''' </summary>
    Public Overrides Function ChainStream(ByVal stream As System.IO.Stream) As System.IO.Stream
        Me.OrigStream = stream
        Me.NewStream = New System.IO.MemoryStream
        Return Me.NewStream
    End Function

End Class

Public Class Utils
    Public Delegate Sub ModuleLoadingEventHandler(ByVal statusText As String)

    ''' <summary>
    ''' Size is applied only to resizable border styles with positive width and height; the location
    ''' is applied only when both Left and Top are above zero, otherwise the form is centred on its
    ''' parent. Example: (0, 50, 800, 600) on a sizable form gives it 800x600 but centres it,
    ''' because Left is 0.
    ''' </summary>
    Public Shared Sub SetFormPosition(ByVal frm As DevExpress.XtraBars.Ribbon.RibbonForm, ByVal rect As Rectangle)
        If (frm.FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable Or frm.FormBorderStyle = Windows.Forms.FormBorderStyle.SizableToolWindow) AndAlso (rect.Width > 0 And rect.Height > 0) Then
            frm.Size = New Size(rect.Width, rect.Height)
        End If
        If rect.Left > 0 And rect.Top > 0 Then
            frm.StartPosition = FormStartPosition.Manual
            frm.Location = New Point(rect.Left, rect.Top)
        Else
            frm.StartPosition = FormStartPosition.CenterParent
        End If
    End Sub

    ''' <summary>
    ''' Captures the current location and size in the rectangle shape that SetFormPosition reads
    ''' back.
    ''' </summary>
    Public Shared Function GetFormPosition(ByVal frm As DevExpress.XtraBars.Ribbon.RibbonForm) As Rectangle
        Return New Rectangle(frm.Location, frm.Size)
    End Function

    ''' <summary>
    ''' Raised with each plugin's display name while the plugins are scanned, so listeners can show
    ''' loading progress.
    ''' </summary>
    Public Shared Event ModuleLoading As ModuleLoadingEventHandler

    ''' <summary>
    ''' Returns the IModulesPlugin matches in input order; ModuleLoading fires once for every input
    ''' plugin during filtering and again for each match.
    ''' </summary>
    Public Shared Function GetModulesPlugins(ByVal inPlugins() As IPlugin) As IModulesPlugin()
        Dim outPlugins As New List(Of IPlugin)
        Dim modulesPlugins As New List(Of IModulesPlugin)
        outPlugins.AddRange(GetPluginsByType(inPlugins, GetType(IModulesPlugin)))
        For Each plug As IPlugin In outPlugins
            RaiseEvent ModuleLoading(plug.GetPluginInfo.DisplayName)
            modulesPlugins.Add(CType(plug, IModulesPlugin))
        Next
        Return modulesPlugins.ToArray
    End Function

    ''' <summary>
    ''' No match returns Nothing, one match returns that plugin, and more than one is logged and
    ''' then thrown.
    ''' </summary>
    Public Shared Function GetPluginUpdaterPlugin(ByVal inPlugins() As IPlugin) As IPluginUpdaterPlugin
        Dim outPlugins As New List(Of IPlugin)
        outPlugins.AddRange(GetPluginsByType(inPlugins, GetType(IPluginUpdaterPlugin)))
        If outPlugins.Count > 1 Then
            SupportPlugins.Instance.Log("Může být aktivní maximálně jeden plugin na updatování pluginů (IPluginLoaderPlugin)")
            Throw New Exception("Může být aktivní maximálně jeden plugin na updatování pluginů (IPluginLoaderPlugin)")
        ElseIf outPlugins.Count > 0 Then
            Return CType(outPlugins(0), IPluginUpdaterPlugin)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Exactly one loader is required: zero or several are logged and thrown, so outPlugins(0) is
    ''' read only when it exists.
    ''' </summary>
    Public Shared Function GetPluginLoaderPlugin(ByVal inPlugins() As IPlugin) As IPluginLoaderPlugin
        Dim outPlugins As New List(Of IPlugin)
        outPlugins.AddRange(GetPluginsByType(inPlugins, GetType(IPluginLoaderPlugin)))
        If outPlugins.Count <> 1 Then
            SupportPlugins.Instance.Log("Musí být aktivní právě jeden plugin na načítání pluginů (IPluginLoaderPlugin)")
            Throw New Exception("Musí být aktivní právě jeden plugin na načítání pluginů (IPluginLoaderPlugin)")
        Else
            Return CType(outPlugins(0), IPluginLoaderPlugin)
        End If
    End Function

    ''' <summary>
    ''' Same exactly-one rule as the plugin loader, applied to the settings reader.
    ''' </summary>
    Public Shared Function GetSettingsReaderPlugin(ByVal inPlugins() As IPlugin) As ISettingsReaderPlugin
        Dim outPlugins As New List(Of IPlugin)
        outPlugins.AddRange(GetPluginsByType(inPlugins, GetType(ISettingsReaderPlugin)))
        If outPlugins.Count <> 1 Then
            SupportPlugins.Instance.Log("Musí být aktivní právě jeden plugin na načítání nastavení (ISettingsReaderPlugin)")
            Throw New Exception("Musí být aktivní právě jeden plugin na načítání nastavení (ISettingsReaderPlugin)")
        Else
            Return CType(outPlugins(0), ISettingsReaderPlugin)
        End If
    End Function

    Public Shared Function GetLogPlugins(ByVal inPlugins() As IPlugin) As ILogPlugin()
        Dim outPlugins As New List(Of IPlugin)
        Dim logPlugins As New List(Of ILogPlugin)
        outPlugins.AddRange(GetPluginsByType(inPlugins, GetType(ILogPlugin)))
        For Each plug As IPlugin In outPlugins
            RaiseEvent ModuleLoading(plug.GetPluginInfo.DisplayName)
            logPlugins.Add(CType(plug, ILogPlugin))
        Next
        Return logPlugins.ToArray
    End Function

    ''' <summary>
    ''' IsAssignableFrom matches any plugin whose runtime type implements or derives from
    ''' pluginType, so one plugin can pass several of these filters; the input order is kept.
    ''' </summary>
    Public Shared Function GetPluginsByType(ByVal inPlugins() As IPlugin, ByVal pluginType As Type) As List(Of IPlugin)
        Dim outPlugins As New List(Of IPlugin)
        For Each plug As IPlugin In inPlugins
            RaiseEvent ModuleLoading(plug.GetPluginInfo.DisplayName)
            If pluginType.IsAssignableFrom(plug.GetType) Then
                outPlugins.Add(plug)
            End If
        Next
        Return outPlugins
    End Function

    ''' <summary>
    ''' Second phase: needs plugins.PluginLoaderPlugin already set by InitBootPlugins, and scans
    ''' with PluginSources.xml from the assembly directory and Main.PluginKey.
    ''' </summary>
    Public Shared Sub InitPlugins(ByVal plugins As TPlugins, Optional ByVal AllowedPlugins As String() = Nothing)
        plugins.Plugins = plugins.PluginLoaderPlugin.ScanPlugins( _
            AllowedPlugins, _
            IO.Path.Combine(BaseUtils.Utils.GetAsmDirectory, "PluginSources.xml"), _
            Main.PluginKey _
        )
        Dim logPlugs As New List(Of ILogPlugin)
        ' pi records how many log plugins came from the boot phase, so the count below includes
        ' only the newly added ones.
        Dim pi As Integer = SupportPlugins.Instance.LogPlugins.Length
        ' Boot loggers stay first and the new ones are appended after them; assigning only the new
        ' array would drop the boot loggers.
        logPlugs.AddRange(SupportPlugins.Instance.LogPlugins)
        logPlugs.AddRange(GetLogPlugins(plugins.Plugins))
        SupportPlugins.Instance.LogPlugins = logPlugs.ToArray
        SupportPlugins.Instance.Log("Donačteny logovací pluginy")
        plugins.PluginUpdaterPlugin = GetPluginUpdaterPlugin(plugins.Plugins)
        If Not plugins.PluginUpdaterPlugin Is Nothing Then
            SupportPlugins.Instance.Log("Donačten updatovací plugin")
        End If
        plugins.ModulesPlugins = GetModulesPlugins(plugins.Plugins)
        SupportPlugins.Instance.Log("Načteny pluginy modulů")
        ' Counts plugins not recognised as log, updater or module plugins. Example: 10 scanned, pi
        ' = 3 and 5 log plugins afterwards, 4 module plugins and an updater give 10 - (2 + 4 + 1)
        ' = 3 warned.
        Dim moreLeft As Integer = plugins.Plugins.Length - (SupportPlugins.Instance.LogPlugins.Length - pi + plugins.ModulesPlugins.Length + CInt(IIf(Not plugins.PluginUpdaterPlugin Is Nothing, 1, 0)))
        If moreLeft > 0 Then
            SupportPlugins.Instance.LogAndWarn("Při druhé fázi načítání pluginů bylo načteno " & moreLeft & " nerozpoznaných pluginů.", Logging.LogSeverity.Warning)
        End If
        SupportPlugins.Instance.Log("Konec načítání všech pluginů")
    End Sub

    ''' <summary>
    ''' HKLM Software\FenvoNor\Athena\SyraLia, value AllowedPlugins.
    ''' </summary>
    Public Shared Function ReadAllowedPlugins() As String()
        ' Returns Nothing when the key or the value is missing or empty, and that is passed on as
        ' AllowedPlugins; otherwise names are split on commas without trimming, so "A, B" gives
        ' "A" and " B".
        Dim plugins_names() As String = Nothing
        Dim sKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\FenvoNor\Athena\SyraLia")
        If Not sKey Is Nothing Then
            Dim plugins_list As String = sKey.GetValue("AllowedPlugins", "")
            If plugins_list <> "" Then
                plugins_names = plugins_list.Split(","c)
            End If
        End If
        Return plugins_names
    End Function

    Public Shared Sub InitBootPlugins(ByVal plugins As TPlugins, Optional ByVal AllowedPlugins As String() = Nothing)
        'zde se nacitaji boot pluginy, aby se mohl vytvorit log-plugin pro nasledovne volane pluginy

        Dim bplug As New SyraLiaBootPluginLoader.BootPluginLoaderPlugin
        plugins.BootPlugins = bplug.ScanPlugins(AllowedPlugins, IO.Path.Combine(BaseUtils.Utils.GetAsmDirectory, "PluginSources.xml"), "")
        ' Log plugins are installed before anything else, so the Log calls that follow already
        ' reach them; this replaces any earlier array.
        SupportPlugins.Instance.LogPlugins = GetLogPlugins(plugins.BootPlugins)

        SupportPlugins.Instance.Log("Načteny logovací pluginy")
        ' The settings reader and the loader must each be unique, or these calls throw and startup
        ' stops.
        SupportPlugins.Instance.SettingsReaderPlugin = GetSettingsReaderPlugin(plugins.BootPlugins)
        SupportPlugins.Instance.Log("Načten settings reader plugin")
        plugins.PluginLoaderPlugin = GetPluginLoaderPlugin(plugins.BootPlugins)
        SupportPlugins.Instance.Log("Načten plugin na načítání pluginů")
        ' The 2 stands for the settings reader and the loader. Example: 5 boot plugins with 2 log
        ' plugins give 5 - (2 + 2) = 1 unrecognised plugin.
        Dim moreLeft As Integer = plugins.BootPlugins.Length - (SupportPlugins.Instance.LogPlugins.Length + 2)
        If moreLeft > 0 Then
            SupportPlugins.Instance.LogAndWarn("Při první fázi načítání pluginů bylo načteno " & moreLeft & " nerozpoznaných pluginů.", Logging.LogSeverity.Warning)
        End If
        SupportPlugins.Instance.Log("Konec načítání boot pluginů")
    End Sub

    ''' <summary>
    ''' Does nothing unless InitPlugins found an updater; it passes the regular plugins, then the
    ''' boot plugins, and a True result restarts the application.
    ''' </summary>
    Public Shared Sub UpdatePlugins(ByVal plugins As TPlugins)
        If Not plugins.PluginUpdaterPlugin Is Nothing Then
            Dim updatePlugins As New List(Of IPlugin)
            updatePlugins.AddRange(plugins.Plugins)
            updatePlugins.AddRange(plugins.BootPlugins)
            If plugins.PluginUpdaterPlugin.UpdatePlugins(updatePlugins.ToArray) Then
                Windows.Forms.Application.Restart()
            End If
        End If
    End Sub

End Class

''' <summary>
''' Holder filled step by step by InitBootPlugins and InitPlugins and read by UpdatePlugins; its
''' properties store values without checks.
''' </summary>
Public Class TPlugins

    Private fPlugins As IPlugin()
    Private fBootPlugins As IPlugin()
    Private fPluginLoaderPlugin As IPluginLoaderPlugin
    Private fPluginUpdaterPlugin As IPluginUpdaterPlugin
    Private fModulesPlugins As IModulesPlugin()

    Public Property Plugins() As IPlugin()
        Get
            Return fPlugins
        End Get
        Set(ByVal value As IPlugin())
            fPlugins = value
        End Set
    End Property

    Public Property BootPlugins() As IPlugin()
        Get
            Return fBootPlugins
        End Get
        Set(ByVal value As IPlugin())
            fBootPlugins = value
        End Set
    End Property

    Public Property PluginLoaderPlugin() As IPluginLoaderPlugin
        Get
            Return fPluginLoaderPlugin
        End Get
        Set(ByVal value As IPluginLoaderPlugin)
            fPluginLoaderPlugin = value
        End Set
    End Property

    Public Property PluginUpdaterPlugin() As IPluginUpdaterPlugin
        Get
            Return fPluginUpdaterPlugin
        End Get
        Set(ByVal value As IPluginUpdaterPlugin)
            fPluginUpdaterPlugin = value
        End Set
    End Property

    Public Property ModulesPlugins() As IModulesPlugin()
        Get
            Return fModulesPlugins
        End Get
        Set(ByVal value As IModulesPlugin())
            fModulesPlugins = value
        End Set
    End Property
End Class
