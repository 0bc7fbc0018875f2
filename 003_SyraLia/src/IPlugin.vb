''' <summary>
''' Every plugin must describe itself through a PluginInfo.
''' </summary>
Public Interface IPlugin
    Function GetPluginInfo() As PluginInfo
End Interface
