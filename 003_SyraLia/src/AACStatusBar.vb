''' <summary>
''' Single status-bar model created lazily by Instance, holding a list of menu items and a flag for
''' showing a position button. Dispose clears the shared instance, so the next Instance access
''' builds a new one with an empty list and the flag False.
''' </summary>
Public Class AACStatusBar

  Private Shared fAACStatusBar As AACStatusBar

  Public Shared ReadOnly Property Instance() As AACStatusBar
    Get
      If fAACStatusBar Is Nothing Then
        fAACStatusBar = New AACStatusBar
      End If
      Return fAACStatusBar
    End Get
  End Property

  Private fStatusBarItems As List(Of AACMenuItem)
  Public ReadOnly Property StatusBarItems() As List(Of AACMenuItem)
    Get
      Return fStatusBarItems
    End Get
  End Property

  Private fIsDisplayPositionButton As Boolean
  Public Property IsDisplayPositionButton() As Boolean
    Get
      Return fIsDisplayPositionButton
    End Get
    Set(ByVal NewState As Boolean)
      fIsDisplayPositionButton = NewState
    End Set
  End Property

  Private Sub New()

    fStatusBarItems = New List(Of AACMenuItem)

  End Sub

  Public Sub Dispose()
    fAACStatusBar = Nothing
  End Sub

End Class
