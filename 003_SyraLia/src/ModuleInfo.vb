' Describes one module offered by a plugin: key, display name, optional icon, owning plugin,
' optional parent module and the type used to create it. The module object is built only on the
' first read of Module and is cached after that.
Imports System.Drawing
Imports System.Reflection
Imports System.Windows.Forms

Public Class ModuleInfo

  Private fKey As String
  Private fDisplayName As String
  Private fIcon16 As Icon
  Private fParent As ModuleInfo
  Private fPlugin As IPlugin
  Private fModuleType As Type

  Public Sub New(ByVal Plugin As IPlugin, ByVal Key As String, ByVal DisplayName As String, ByVal ModuleType As Type, Optional ByVal Icon16 As Icon = Nothing, Optional ByVal Parent As ModuleInfo = Nothing)

    fKey = Key
    fPlugin = Plugin
    fDisplayName = DisplayName
    fIcon16 = Icon16
    fParent = Parent
    fModuleType = ModuleType

  End Sub

  Public ReadOnly Property DisplayName() As String
    Get
      Return fDisplayName
    End Get
  End Property

  Public ReadOnly Property Icon16() As Icon
    Get
      Return fIcon16
    End Get
  End Property

  Public ReadOnly Property Plugin() As IPlugin
    Get
      Return fPlugin
    End Get
  End Property

  Public ReadOnly Property Parent() As ModuleInfo
    Get
      Return fParent
    End Get
  End Property

  Private fModule As IModule
  Public ReadOnly Property [Module]() As IModule
    Get
      If fModule Is Nothing Then
        ' The stored type needs a public parameterless constructor and must implement IModule.
        ' Otherwise Info is Nothing or the cast fails, and reading Module throws.
        Dim Info As ConstructorInfo = fModuleType.GetConstructor(New Type() {})
        fModule = CType(Info.Invoke(New Object() {}), IModule)
      End If

      Return fModule
    End Get
  End Property

End Class
