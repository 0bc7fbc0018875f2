' Describes one named group on a menu page: its item list, an optional tooltip, and at most one of
' a sub-menu or a user control attached to its caption. Each of these two setters refuses a value
' while the other is set, and IsShowCaptionButton reports whether either one is present.
Imports System.Windows.Forms

Public Class AACMenuPageGroup
  Inherits AACMenuItemBase


  Private fMenuItems As List(Of AACMenuItem)
  Public ReadOnly Property MenuItems() As List(Of AACMenuItem)
    Get
      Return fMenuItems
    End Get
  End Property

  Private fSubMenu As AACMenuSubGroup
  Public Property SubMenu() As AACMenuSubGroup
    Get
      Return fSubMenu
    End Get
    Set(ByVal Value As AACMenuSubGroup)

      ' Throws only when a non-null sub-menu meets an already set control. Assigning Nothing
      ' always succeeds, so clearing one side first lets the other be set.
      If fMDialogControl IsNot Nothing AndAlso Value IsNot Nothing Then
        Throw New Exception("Snaha o nastavení submenu, pokud už je nastavena usercontrola.")
      End If

      fSubMenu = Value
    End Set
  End Property

  Private fMDialogControl As UserControl
  Public Property MDialogControl() As UserControl
    Get
      Return fMDialogControl
    End Get
    Set(ByVal Value As UserControl)

      If fSubMenu IsNot Nothing AndAlso Value IsNot Nothing Then
        Throw New Exception("Snaha o nastavení usercontroly, pokud už je nastaveno menu.")
      End If

      fMDialogControl = Value
    End Set
  End Property

  ''' <summary>
  ''' Vrací true, pokud mám zobrazovat caption button
  ''' </summary>
  ''' <remarks>
  ''' To platí pokud je nastaveno submenu nebo MDialogControl
  ''' </remarks>
  Public ReadOnly Property IsShowCaptionButton() As Boolean
    Get
      Return (fSubMenu IsNot Nothing OrElse fMdialogControl IsNot Nothing)
    End Get
  End Property

  Private fSuperTip As AACMenuSuperTip
  Public Property SuperTip() As AACMenuSuperTip
    Get
      Return fSuperTip
    End Get
    Set(ByVal Value As AACMenuSuperTip)
      fSuperTip = Value
    End Set
  End Property

  Public Sub New(ByVal DisplayName As String)
    MyBase.New(DisplayName)

    fMenuItems = New List(Of AACMenuItem)

  End Sub

End Class
