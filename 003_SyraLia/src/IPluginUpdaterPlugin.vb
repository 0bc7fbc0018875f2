''' <summary>
''' Support plugin contract that receives plugins to update and reports success as a Boolean.
''' </summary>
Public Interface IPluginUpdaterPlugin
    Inherits ISupportPlugin


    Function UpdatePlugins(ByVal Plugins() As IPlugin) As Boolean

End Interface
