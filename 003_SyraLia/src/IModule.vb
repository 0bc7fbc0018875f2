Imports System.Windows.Forms

''' <summary>
''' Module of a plugin, created through ModuleInfo.Module.
''' </summary>
Public Interface IModule
End Interface

''' <summary>
''' Module shown as a UserControl. The module both creates and disposes it.
''' </summary>
Public Interface IEmbedModule
    Inherits IModule
    Function CreateUserControl(ByVal parameter As Object) As UserControl
    Function DisposeUserControl(ByVal ctl As UserControl) As Boolean
End Interface

Public Interface IDialogModule
    Inherits IModule
    Function CreateForm() As Form
End Interface
