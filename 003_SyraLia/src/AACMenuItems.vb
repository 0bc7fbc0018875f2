''' <summary>
''' Sub-menu: a button that opens a popup with its items.
''' </summary>
Public Class AACMenuSubGroup
    Inherits AACMenuItemGroup

    Public Sub New(ByVal DisplayName As String, ByVal ItemList As List(Of AACMenuItem))
        MyBase.New(DisplayName, ItemList)
    End Sub

    Public Sub New(ByVal DisplayName As String, ByVal ItemsArray As AACMenuItem())
        MyBase.New(DisplayName, ItemsArray)
    End Sub

    Public Sub New(ByVal DisplayName As String)
        MyBase.New(DisplayName, New List(Of AACMenuItem))
    End Sub

End Class

''' <summary>
''' Buttons shown together as one group on a ribbon page group.
''' </summary>
Public Class AACMenuButtonGroup
    Inherits AACMenuItemGroup

    Public Sub New(ByVal DisplayName As String, ByVal ItemList As List(Of AACMenuItem))
        MyBase.New(DisplayName, ItemList)
    End Sub

    Public Sub New(ByVal DisplayName As String, ByVal ItemsArray As AACMenuItem())
        MyBase.New(DisplayName, ItemsArray)
    End Sub

    Public Sub New(ByVal DisplayName As String)
        MyBase.New(DisplayName, New List(Of AACMenuItem))
    End Sub

End Class

''' <summary>
''' Text only item.
''' </summary>
Public Class AACMenuItemLabel
    Inherits AACMenuItem

    Public Sub New(ByVal DisplayName As String)
        MyBase.New(DisplayName)
    End Sub

End Class

''' <summary>
''' Check item; items with the same RadioGroupIndex (other than 0) form a radio group.
''' </summary>
Public Class AACMenuItemCheckBox
    Inherits AACMenuItem

    Private fIsChecked As Boolean = False
    Private fRadioGroupIndex As Integer = 0

    Public Sub New(ByVal DisplayName As String)
        MyBase.New(DisplayName)
    End Sub

    Public Property IsChecked() As Boolean
        Get
            Return fIsChecked
        End Get
        Set(ByVal value As Boolean)
            fIsChecked = value
        End Set
    End Property

    Public Property RadioGroupIndex() As Integer
        Get
            Return fRadioGroupIndex
        End Get
        Set(ByVal value As Integer)
            fRadioGroupIndex = value
        End Set
    End Property

    Public Delegate Sub MenuItemCheckEventHandler(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' Raised when the user changes the check state.
    ''' </summary>
    Public Event MenuItemCheck As MenuItemCheckEventHandler

    Public Sub RaiseMenuItemCheck(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent MenuItemCheck(sender, e)
    End Sub

End Class

''' <summary>
''' Combo box; its items are menu items, shown by DisplayName and identified by ID.
''' </summary>
Public Class AACMenuItemComboBox
    Inherits AACMenuItem

    Private fItems As List(Of AACMenuItem)
    Private fSort As Boolean = False
    Private fWidth As Integer = 0
    Private fText As String = String.Empty
    Private fIsReadOnly As Boolean = False
    Private fIsEditable As Boolean = False
    Private fSelectedItem As AACMenuItem

    Public Event AACItemsChanged(ByVal menuItem As AACMenuItemComboBox)
    Public Event AACReadOnlyChanged(ByVal menuItem As AACMenuItemComboBox)
    Public Event AACEditableChanged(ByVal menuItem As AACMenuItemComboBox)
    Public Event AACTextChanged(ByVal menuItem As AACMenuItemComboBox)
    Public Event AACWidthChanged(ByVal menuItem As AACMenuItemComboBox)
    Public Event AACSelectedItemChanged(ByVal menuItem As AACMenuItemComboBox)

    Public Delegate Sub SelectedValueChangedEventHandler(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' Raised when the user picks an item; sender is the picked AACComboItem.
    ''' </summary>
    Public Event SelectedValueChanged As SelectedValueChangedEventHandler

    Public Sub New(ByVal DisplayName As String, ByVal Items As List(Of AACMenuItem))
        MyBase.New(DisplayName)
        fItems = If(Items, New List(Of AACMenuItem))
    End Sub

    Public Property Items() As List(Of AACMenuItem)
        Get
            Return fItems
        End Get
        Set(ByVal value As List(Of AACMenuItem))
            fItems = value
            RaiseEvent AACItemsChanged(Me)
        End Set
    End Property

    Public Property Sort() As Boolean
        Get
            Return fSort
        End Get
        Set(ByVal value As Boolean)
            fSort = value
        End Set
    End Property

    Public Property Width() As Integer
        Get
            Return fWidth
        End Get
        Set(ByVal value As Integer)
            fWidth = value
            RaiseEvent AACWidthChanged(Me)
        End Set
    End Property

    Public Property Text() As String
        Get
            Return fText
        End Get
        Set(ByVal value As String)
            fText = value
            RaiseEvent AACTextChanged(Me)
        End Set
    End Property

    Public Property IsReadOnly() As Boolean
        Get
            Return fIsReadOnly
        End Get
        Set(ByVal value As Boolean)
            fIsReadOnly = value
            RaiseEvent AACReadOnlyChanged(Me)
        End Set
    End Property

    Public Property IsEditable() As Boolean
        Get
            Return fIsEditable
        End Get
        Set(ByVal value As Boolean)
            fIsEditable = value
            RaiseEvent AACEditableChanged(Me)
        End Set
    End Property

    Public Property SelectedItem() As AACMenuItem
        Get
            Return fSelectedItem
        End Get
        Set(ByVal value As AACMenuItem)
            fSelectedItem = value
            RaiseEvent AACSelectedItemChanged(Me)
        End Set
    End Property

    ''' <summary>
    ''' Called by the host when the user picks an item: the matching menu item becomes SelectedItem
    ''' and SelectedValueChanged is raised with the picked item as sender.
    ''' </summary>
    Public Sub SetSelectedValueFormMenu(ByVal item As AACComboItem, ByVal e As EventArgs)
        If item Is Nothing Then Return
        For Each mi As AACMenuItem In fItems
            If mi.ID = item.ID Then
                fSelectedItem = mi
                Exit For
            End If
        Next
        RaiseEvent SelectedValueChanged(item, e)
    End Sub

End Class

''' <summary>
''' Drop-down button; its items are shown in a popup. The chosen item's Value becomes SelectedValue.
''' </summary>
Public Class AACMenuItemDropDownButton
    Inherits AACMenuItem

    Private fItems As New List(Of AACMenuItem)
    Private fWidth As Integer = 0
    Private fColumnCount As Integer = 1
    Private fRowCount As Integer = 0
    Private fItemsTitle As String = String.Empty
    Private fSelectedValue As Object

    Public Delegate Sub SelectedValueChangedFromMenuEventHandler(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' Raised when the user chooses an item; sender is the chosen item.
    ''' </summary>
    Public Event SelectedValueChangedFromMenu As SelectedValueChangedFromMenuEventHandler
    Public Event SelectedValueChangedFromApplication(ByVal menuItem As AACMenuItemDropDownButton)
    Public Event ItemsChanged(ByVal menuItem As AACMenuItemDropDownButton)

    Public Sub New(ByVal DisplayName As String)
        MyBase.New(DisplayName)
    End Sub

    Public Property Items() As List(Of AACMenuItem)
        Get
            Return fItems
        End Get
        Set(ByVal value As List(Of AACMenuItem))
            fItems = value
        End Set
    End Property

    Public Property Width() As Integer
        Get
            Return fWidth
        End Get
        Set(ByVal value As Integer)
            fWidth = value
        End Set
    End Property

    Public Property ColumnCount() As Integer
        Get
            Return fColumnCount
        End Get
        Set(ByVal value As Integer)
            fColumnCount = value
        End Set
    End Property

    Public Property RowCount() As Integer
        Get
            Return fRowCount
        End Get
        Set(ByVal value As Integer)
            fRowCount = value
        End Set
    End Property

    Public Property ItemsTitle() As String
        Get
            Return fItemsTitle
        End Get
        Set(ByVal value As String)
            fItemsTitle = value
        End Set
    End Property

    Public ReadOnly Property SelectedValue() As Object
        Get
            Return fSelectedValue
        End Get
    End Property

    ''' <summary>
    ''' The display name of the item whose Value is SelectedValue, or the button's own name while
    ''' nothing is selected.
    ''' </summary>
    Public ReadOnly Property SelectedDisplayName() As String
        Get
            If fSelectedValue IsNot Nothing Then
                For Each mi As AACMenuItem In fItems
                    If fSelectedValue.Equals(mi.Value) Then
                        Return mi.DisplayName
                    End If
                Next
            End If
            Return DisplayName
        End Get
    End Property

    ''' <summary>
    ''' Called by the host when the user chooses an item (an AACMenuItem).
    ''' </summary>
    Public Sub ChangeSelectedItemFromMenu(ByVal item As Object, ByVal e As EventArgs)
        Dim mi As AACMenuItem = TryCast(item, AACMenuItem)
        If mi IsNot Nothing AndAlso mi.Value IsNot Nothing Then
            fSelectedValue = mi.Value
        End If
        RaiseEvent SelectedValueChangedFromMenu(item, e)
    End Sub

    ''' <summary>
    ''' Selects the item with this Value from code; the host refreshes the caption.
    ''' </summary>
    Public Sub ChangeSelectedValueFromApplication(ByVal value As Object)
        fSelectedValue = value
        RaiseEvent SelectedValueChangedFromApplication(Me)
    End Sub

    ''' <summary>
    ''' Called after Items were changed: selects value and lets the host rebuild its popup.
    ''' </summary>
    Public Sub ChangeItems(ByVal value As Object)
        fSelectedValue = value
        RaiseEvent ItemsChanged(Me)
    End Sub

End Class
