' Registers a test plugin that exposes a single dialog module. GetModuleInfos describes
' TestModule, and TestModule's CreateForm returns a new frmPluginTest on each call. IsAllowed is a
' read-write flag kept in fIsAllowed, which starts as True.
Imports AACommonDefinition

Public Class TestPlugin
    Implements IModulesPlugin

    Dim fIsAllowed As Boolean = True

    Function GetPluginInfo() As PluginInfo Implements IModulesPlugin.GetPluginInfo
        Return New PluginInfo("PluginTest", "Testovací plugin", Nothing, Nothing)
    End Function

    Function GetModuleInfos() As ModuleInfo() Implements IModulesPlugin.GetModuleInfos
        ' Builds a new one-element array on each call, pairing this plugin with the TestModule
        ' type.
        Return New ModuleInfo() {New ModuleInfo(Me, "ModuleTest", "Testovací modul", GetType(TestModule), Nothing, Nothing)}

    End Function

    Property IsAllowed() As Boolean Implements IModulesPlugin.IsAllowed
        Get
            Return Me.fIsAllowed
        End Get
        Set(ByVal value As Boolean)
            Me.fIsAllowed = value
        End Set
    End Property

End Class


Public Class TestModule
    Implements IDialogModule

    Function CreateForm() As Form Implements IDialogModule.CreateForm
        Return New frmPluginTest
    End Function


End Class
