''' <summary>
''' Empty form that TestModule.CreateForm returns as the test module's dialog.
''' </summary>
Public Class frmPluginTest

End Class
