''' <summary>
''' Plugin that offers a user interface (modules) to the host.
''' </summary>
Public Interface IGUIPlugin
    Inherits IPlugin
End Interface

''' <summary>
''' Source of named settings such as connector URLs.
''' </summary>
Public Interface ISettingsReaderPlugin
    Inherits ISupportPlugin

    Function GetSetting(ByVal Setting As String) As String

End Interface


Public Interface IModulesPlugin
    Inherits IGUIPlugin

    Function GetModuleInfos() As ModuleInfo()
    Property IsAllowed() As Boolean

End Interface
