''' <summary>
''' A named menu page holding a list of groups. The constructor creates the list empty, and callers
''' fill it through MenuPageGroups.
''' </summary>
Public Class AACMenuPage
  Inherits AACMenuItemBase

  Private fMenuPageGroups As List(Of AACMenuPageGroup)
  Public ReadOnly Property MenuPageGroups() As List(Of AACMenuPageGroup)
    Get
      Return fMenuPageGroups
    End Get
  End Property

  Public Sub New(ByVal DisplayName As String)
    MyBase.New(DisplayName)

    fMenuPageGroups = New List(Of AACMenuPageGroup)

  End Sub

End Class
