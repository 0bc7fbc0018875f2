''' <summary>
''' Every plugin must describe itself through a PluginInfo.
''' </summary>
Public Interface IPlugin
    Function GetPluginInfo() As PluginInfo
End Interface

''' <summary>
''' Plugin that serves the host itself (log, settings, loading, updates).
''' </summary>
Public Interface ISupportPlugin
    Inherits IPlugin
End Interface
