' Support plugin contract that returns the plugins found by a scan; pluginKey defaults to an empty
' string.
Imports SyraLia.BaseUtils

Public Interface IPluginLoaderPlugin
    Inherits ISupportPlugin

    Function ScanPlugins(ByVal AllowedPlugins() As String, ByVal SourceFileName As String, Optional ByVal pluginKey As String = "") As IPlugin()

End Interface
