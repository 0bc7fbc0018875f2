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
