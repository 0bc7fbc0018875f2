' Holds the data model for menu entries: an abstract base with ID, display name and an untyped
' value, an abstract menu item that adds presentation state and a change event, an abstract group
' that carries child items, a tooltip object with title, content and footer parts, and a combo box
' entry built from a menu item. The combo entry copies ID and display name once when it is built,
' so later changes to the menu item do not reach it. Menu items and combo entries both sort by
' display name through String.Compare. IsStateChanged fires only from the IsEnabled and
' IsDisplayCaption setters and from RaiseStateChanged; other setters change state silently.
Imports System.ComponentModel

''' <summary>
''' Numbering starts at 1, so Left is 1 and Right is 2; a default-initialised field of this type
''' holds 0, which names neither member.
''' </summary>
Public Enum AACMenuItemAlignment
    Left = 1
    Right
End Enum

Public Class AACMenuSuperTip
    Private fTitle As String
    Private fContent As String
    Private fFooter As String
    Private fTitleImage As Image
    Private fContentImage As Image
    Private fFooterImage As Image

    Private fIsTitle As Boolean
    Private fIsContent As Boolean
    Private fIsFooter As Boolean
    ''' <summary>
    ''' A footer separator is on by default and HTML rendering is off until a caller sets it.
    ''' </summary>
    Private fIsFooterSeparator As Boolean = True
    Private fIsHTML As Boolean = False


    Public Property Title() As String
        Get
            Return Me.fTitle
        End Get
        Set(ByVal value As String)
            Me.fTitle = value
        End Set
    End Property

    Public Property Content() As String
        Get
            Return Me.fContent
        End Get
        Set(ByVal value As String)
            Me.fContent = value
        End Set
    End Property

    Public Property Footer() As String
        Get
            Return Me.fFooter
        End Get
        Set(ByVal value As String)
            Me.fFooter = value
        End Set
    End Property

    Public Property TitleImage() As Image
        Get
            Return Me.fTitleImage
        End Get
        Set(ByVal value As Image)
            Me.fTitleImage = value
        End Set
    End Property

    Public Property ContentImage() As Image
        Get
            Return Me.fContentImage
        End Get
        Set(ByVal value As Image)
            Me.fContentImage = value
        End Set
    End Property

    Public Property FooterImage() As Image
        Get
            Return Me.fFooterImage
        End Get
        Set(ByVal value As Image)
            Me.fFooterImage = value
        End Set
    End Property

    ''' <summary>
    ''' Derived and never stored: a part counts as present when its text is non-empty or its image
    ''' is set, so Title = "" with a TitleImage still gives True.
    ''' </summary>
    Public ReadOnly Property IsTitle() As Boolean
        Get
            Return Not String.IsNullOrEmpty(Me.fTitle) OrElse Me.fTitleImage IsNot Nothing
        End Get
    End Property

    Public ReadOnly Property IsContent() As Boolean
        Get
            Return Not String.IsNullOrEmpty(Me.fContent) OrElse Me.fContentImage IsNot Nothing
        End Get
    End Property

    Public ReadOnly Property IsFooter() As Boolean
        Get
            Return Not String.IsNullOrEmpty(Me.fFooter) OrElse Me.fFooterImage IsNot Nothing
        End Get
    End Property

    Public Property IsFooterSeparator() As Boolean
        Get
            Return Me.fIsFooterSeparator
        End Get
        Set(ByVal value As Boolean)
            Me.fIsFooterSeparator = value
        End Set
    End Property

    Public Property IsHtml() As Boolean
        Get
            Return Me.fIsHTML
        End Get
        Set(ByVal value As Boolean)
            Me.fIsHTML = value
        End Set
    End Property

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Sets only the content text, so IsContent is True for any non-empty argument while IsTitle
    ''' and IsFooter stay False.
    ''' </summary>
    Public Sub New(ByVal Content As String)
        Me.fContent = Content
    End Sub

End Class


Public Class AACComboItem
    Implements IComparable


    Private fID As String
    Private fDisplayName As String

    ''' <summary>
    ''' The argument must not be Nothing, since both fields are read from it straight away; the
    ''' strings are copied by reference, and a later reassignment on the menu item does not show
    ''' here.
    ''' </summary>
    Public Sub New(ByVal menuItem As AACMenuItem)
        fID = menuItem.ID
        fDisplayName = menuItem.DisplayName
    End Sub

    Public Property DisplayName() As String
        Get
            Return fDisplayName
        End Get
        Set(ByVal value As String)
            fDisplayName = value
        End Set
    End Property

    Public Property ID() As String
        Get
            Return fID
        End Get
        Set(ByVal value As String)
            fID = value
        End Set
    End Property

    ''' <summary>
    ''' Lets a ComboBox that holds these objects display the display name.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return fDisplayName
    End Function

    ''' <summary>
    ''' The argument is cast directly, so a non-AACComboItem throws InvalidCastException and Nothing
    ''' throws when its DisplayName is read; the comparison is culture-sensitive and a Nothing name
    ''' sorts before any text.
    ''' </summary>
    Public Function CompareTo(ByVal comboItem As Object) As Integer Implements IComparable.CompareTo
        Return String.Compare(DisplayName, CType(comboItem, AACComboItem).DisplayName)
    End Function
End Class


Public MustInherit Class AACMenuItemGroup
    Inherits AACMenuItem

    Private fItems As List(Of AACMenuItem)
    Public Property Items() As List(Of AACMenuItem)
        Get
            Return fItems
        End Get
        Set(ByVal value As List(Of AACMenuItem))
            fItems = value
        End Set
    End Property

    ''' <summary>
    ''' Keeps the caller's list object itself, so later changes the caller makes to that list show
    ''' up in Items.
    ''' </summary>
    Public Sub New(ByVal DisplayName As String, ByVal ItemList As List(Of AACMenuItem))
        MyBase.New(DisplayName)
        fItems = ItemList
    End Sub

    ''' <summary>
    ''' Copies the array into a new list, so later changes to the array do not affect Items; a
    ''' Nothing array makes AddRange throw.
    ''' </summary>
    Public Sub New(ByVal DisplayName As String, ByVal ItemsArray As AACMenuItem())
        MyBase.New(DisplayName)
        Dim list As New List(Of AACMenuItem)
        list.AddRange(ItemsArray)
        fItems = list
    End Sub

End Class

''' <summary>
''' Always is 0, so a new item is visible unless set otherwise; Never is 1, OnlyInCustomizing 2,
''' OnlyInRuntime 3.
''' </summary>
Public Enum AACMenuItemVisibility
    Always = 0
    Never
    OnlyInCustomizing
    OnlyInRuntime
End Enum

Public MustInherit Class AACMenuItem

    Inherits AACMenuItemBase
    Implements IComparable

    Private fIsStartNewGroup As Boolean = False
    ''' <summary>
    ''' Created once in the constructor and exposed through a read-only property, so callers add to
    ''' and remove from this same list rather than replacing it.
    ''' </summary>
    Private fAssociatedControls As List(Of Object)
    Private fIsAssociatedControls As Boolean = True
    Private fImage As Image
    Private fIcon As Icon
    Private fUseLargeImage As Boolean = False
    Private fIsEnabled As Boolean = True
    Private fIsDisplayCaption As Boolean = True
    Private fSuperTip As AACMenuSuperTip
    Private fTag As Object   'jakekoliv informace spojené s položkou 
    Private fItemShortcut As Keys = Keys.None
    Private fAlignment As AACMenuItemAlignment = AACMenuItemAlignment.Left
    Private fVisibility As AACMenuItemVisibility = AACMenuItemVisibility.Always

    ''' <summary>
    ''' Handlers receive the item itself, so one handler can serve many items.
    ''' </summary>
    Public Event IsStateChanged(ByVal item As AACMenuItem)

    Public Property IsStartNewGroup() As Boolean
        Get
            Return fIsStartNewGroup
        End Get
        Set(ByVal value As Boolean)
            fIsStartNewGroup = value
        End Set
    End Property

    Public ReadOnly Property AssociatedControls() As List(Of Object)
        Get
            Return fAssociatedControls
        End Get
    End Property

    Public Property IsAssociatedControls() As Boolean
        Get
            Return fIsAssociatedControls
        End Get
        Set(ByVal value As Boolean)
            fIsAssociatedControls = value
        End Set
    End Property

    Public Property Image() As Image
        Get
            Return fImage
        End Get
        Set(ByVal Value As Image)
            fImage = Value
        End Set
    End Property

    Public Property Icon() As Icon
        Get
            Return fIcon
        End Get
        Set(ByVal Value As Icon)
            fIcon = Value
        End Set
    End Property

    Public Property UseLargeImage() As Boolean
        Get
            Return fUseLargeImage
        End Get
        Set(ByVal Value As Boolean)
            fUseLargeImage = Value
        End Set
    End Property

    Public Property IsEnabled() As Boolean
        Get
            Return fIsEnabled
        End Get
        Set(ByVal value As Boolean)
            ' The event fires on every assignment, even when the value does not change.
            fIsEnabled = value
            RaiseEvent IsStateChanged(Me)
        End Set
    End Property

    Public Property IsDisplayCaption() As Boolean
        Get
            Return fIsDisplayCaption
        End Get
        Set(ByVal value As Boolean)
            fIsDisplayCaption = value
            RaiseEvent IsStateChanged(Me)
        End Set
    End Property

    'udaj libovolného datove typu
    Public Property Tag() As Object
        Get
            Return fTag
        End Get
        Set(ByVal value As Object)
            fTag = value
        End Set
    End Property

    Public Property SuperTip() As AACMenuSuperTip
        Get
            Return fSuperTip
        End Get
        Set(ByVal value As AACMenuSuperTip)
            fSuperTip = value
        End Set
    End Property

    Public Property ItemShortcut() As Keys
        Get
            Return fItemShortcut
        End Get
        Set(ByVal value As Keys)
            fItemShortcut = value
        End Set
    End Property

    Public Property Alignment() As AACMenuItemAlignment
        Get
            Return fAlignment
        End Get
        Set(ByVal value As AACMenuItemAlignment)
            fAlignment = value
        End Set
    End Property

    Public Property Visibility() As AACMenuItemVisibility
        Get
            Return fVisibility
        End Get
        Set(ByVal value As AACMenuItemVisibility)
            fVisibility = value
        End Set
    End Property

    ''' <summary>
    ''' Only the display name is set; ID stays Nothing until assigned, and the associated controls
    ''' list starts empty.
    ''' </summary>
    Protected Sub New(ByVal DisplayName As String)
        MyBase.New(DisplayName)
        fAssociatedControls = New List(Of Object)
    End Sub

    ''' <summary>
    ''' Gives callers a way to notify listeners after changing properties whose setters raise
    ''' nothing, such as Image or Visibility.
    ''' </summary>
    Public Sub RaiseStateChanged()
        RaiseEvent IsStateChanged(Me)
    End Sub


    Public Function CompareTo(ByVal menuItem2 As Object) As Integer Implements IComparable.CompareTo
        ' Same culture-sensitive ordering as AACComboItem, which keeps a sorted item list and its
        ' combo entries in the same order.
        Return String.Compare(DisplayName, CType(menuItem2, AACMenuItem).DisplayName)
    End Function

End Class

Public MustInherit Class AACMenuItemBase

    ''' <summary>
    ''' Protected so that subclasses can write the backing fields directly without going through the
    ''' properties.
    ''' </summary>
    Protected fID As String
    Protected fDisplayName As String
    Protected fValue As Object

    Public Property ID() As String
        Get
            Return fID
        End Get
        Set(ByVal value As String)
            fID = value
        End Set
    End Property

    Public Property DisplayName() As String
        Get
            Return fDisplayName
        End Get
        Set(ByVal value As String)
            fDisplayName = value
        End Set
    End Property

    Public Property Value() As Object
        Get
            Return fValue
        End Get
        Set(ByVal value As Object)
            fValue = value
        End Set
    End Property

    Protected Sub New(ByVal DisplayName As String)
        fDisplayName = DisplayName
    End Sub

End Class
