''' <summary>
''' Single menu model created lazily by Instance. MenuPages exposes its live page list, and Dispose
''' clears the shared instance so the next Instance access builds an empty one.
''' </summary>
Public Class AACMenu

  Private Shared fAACMenu As AACMenu

  Public Shared ReadOnly Property Instance() As AACMenu
    Get
      If (fAACMenu Is Nothing) Then
        fAACMenu = New AACMenu
      End If
      Return fAACMenu
    End Get
  End Property

  Private fMenuPages As List(Of AACMenuPage)
  Public ReadOnly Property MenuPages() As List(Of AACMenuPage)
    Get
      Return fMenuPages
    End Get
  End Property


  Private Sub New()

    fMenuPages = New List(Of AACMenuPage)

  End Sub

  Public Sub Dispose()
    fAACMenu = Nothing
  End Sub

End Class
