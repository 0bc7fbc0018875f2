''' <summary>
''' Read-only description of a plugin: key, display name and two optional icons, all set once by the
''' constructor. SettingsReader is a separate shared field. It belongs to no instance, so all
''' instances see the same value, and any code can assign it.
''' </summary>
Public Class PluginInfo

  Public Shared SettingsReader As ISettingsReaderPlugin

  Private fDisplayName As String
  Public ReadOnly Property DisplayName() As String
    Get
      Return fDisplayName
    End Get
  End Property

  Private fIcon16 As System.Drawing.Icon
  Public ReadOnly Property Icon16() As System.Drawing.Icon
    Get
      Return fIcon16
    End Get
  End Property

  Private fIcon32 As System.Drawing.Icon
  Public ReadOnly Property Icon32() As System.Drawing.Icon
    Get
      Return fIcon32
    End Get
  End Property

  Private fKey As String
  Public ReadOnly Property Key() As String
    Get
      Return fKey
    End Get
  End Property

  Public Sub New(ByVal Key As String, ByVal DisplayName As String, Optional ByVal Icon16 As System.Drawing.Icon = Nothing, Optional ByVal Icon32 As System.Drawing.Icon = Nothing)

    fKey = Key
    fDisplayName = DisplayName
    fIcon16 = Icon16
    fIcon32 = Icon32

  End Sub

End Class
