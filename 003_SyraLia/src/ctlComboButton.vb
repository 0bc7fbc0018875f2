' Provides Windows Forms parts for a combo box paired with a button.
' ComboBoxEx_AutoComplete_DropDownList remembers the last chosen index. When its drop-down closes
' while it still has focus in DropDownList style, it puts that index back. ctlComboButton passes
' property reads and writes straight through to its inner combo box, button and tool tip, and
' re-raises their events as its own. A committed selection becomes SelectedIndexChanged, a button
' click becomes Button_Click, and key events are forwarded. TextBoxAutoCompleteItem is a plain
' holder for an entered value with its use count and last use time.
Option Strict On
Option Explicit On

Imports System.Windows.Forms

''' <summary>
''' Holds data only and has no behaviour of its own; the fields are public and are filled by whoever
''' creates the item.
''' </summary>
Public Class TextBoxAutoCompleteItem
    Public Value As String      ' value
    Public Count As Integer     ' number of times it was entered
    Public LastUseDate As Date  ' date-time of previous entry
End Class

''' <summary>
''' Combo Box with extra handling
''' Purpose is to fix little bug when combo box loses IsDropDown = True while losing focus
''' </summary>
''' <remarks></remarks>
Public Class ComboBoxEx_AutoComplete_DropDownList
    Inherits ComboBox

    ''' <summary>
    ''' Last index seen through a selection event; -1 means nothing is remembered, so a drop-down
    ''' close leaves the selection as it is.
    ''' </summary>
    Private fIndex As Integer = -1
    ''' <summary>
    ''' Restoring happens only in DropDownList style; in other styles fIndex is still tracked but
    ''' never applied.
    ''' </summary>
    Protected Overrides Sub OnDropDownClosed(ByVal e As System.EventArgs)
        If DropDownStyle = ComboBoxStyle.DropDownList Then
            ' Example: the user picks item 3, so fIndex becomes 3; if the list then closes while
            ' focused, SelectedIndex is forced back to 3. The assignment fires
            ' OnSelectedIndexChanged, which stores 3 again, so the memory stays consistent.
            If fIndex <> -1 And Focused = True Then
                SelectedIndex = fIndex ' make sure index preserved
            Else
                ' Losing focus clears the memory, so a later close cannot reapply an index chosen
                ' before focus left.
                fIndex = -1
            End If
        End If
        ' The base call comes after the restore, so DropDownClosed subscribers already see the
        ' reapplied index.
        MyBase.OnDropDownClosed(e)
    End Sub


    Protected Overrides Sub OnSelectionChangeCommitted(ByVal e As System.EventArgs)
        ' Both selection hooks record the index, so user commits and programmatic changes alike
        ' become the value restored on close.
        fIndex = SelectedIndex
        MyBase.OnSelectionChangeCommitted(e)
    End Sub
    Protected Overrides Sub OnSelectedIndexChanged(ByVal e As System.EventArgs)
        fIndex = SelectedIndex
        MyBase.OnSelectedIndexChanged(e)
    End Sub
    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        ' Enter forgets the remembered index, so a close right after Enter keeps what the combo
        ' now shows unless a new selection event stores another index.
        If e.KeyCode = Keys.Enter Then
            fIndex = -1
        End If
        MyBase.OnKeyDown(e)
    End Sub


End Class


''' <summary>
''' Control consisting of a ComboBox and a button next to it
''' </summary>
''' <remarks></remarks>
Public Class ctlComboButton

    ''' <summary>
    ''' Every property below dereferences fComboBox, fButton or toolTip, so they rely on this call
    ''' having run first.
    ''' </summary>
    Public Sub New()
        Me.InitializeComponent()
    End Sub

    ''' <summary>
    ''' Can be used to access Button in designer, since hidden by default
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False)> _
    Protected Property Button() As System.Windows.Forms.Button
        Get
            Return Me.fButton
        End Get
        Set(ByVal value As System.Windows.Forms.Button)
            ' Because Handles fButton.Click is bound through the field, assigning a new button
            ' here moves the Button_Click forwarding to that button.
            Me.fButton = value
        End Set
    End Property

    Public Property SelectedText() As String
        Get
            Return Me.fComboBox.SelectedText
        End Get
        Set(ByVal value As String)
            Me.fComboBox.SelectedText = value
        End Set
    End Property

    Public Property SelectedValue() As System.Object
        Get
            Return Me.fComboBox.SelectedValue
        End Get
        Set(ByVal value As System.Object)
            Me.fComboBox.SelectedValue = value
        End Set
    End Property

    Public Property ValueMember() As String
        Get
            Return Me.fComboBox.ValueMember
        End Get
        Set(ByVal value As String)
            Me.fComboBox.ValueMember = value
        End Set
    End Property

    Public Property Sorted() As Boolean
        Get
            Return Me.fComboBox.Sorted
        End Get
        Set(ByVal value As Boolean)
            Me.fComboBox.Sorted = value
        End Set
    End Property

    Public Property DisplayMember() As String
        Get
            Return Me.fComboBox.DisplayMember
        End Get
        Set(ByVal value As String)
            Me.fComboBox.DisplayMember = value
        End Set
    End Property

    Public Property DataSource() As System.Object
        Get
            Return Me.fComboBox.DataSource
        End Get
        Set(ByVal value As System.Object)
            Me.fComboBox.DataSource = value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes the inner combo's text, and is marked two-way bindable so a data binding on
    ''' this control tracks the combo's contents.
    ''' </summary>
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("Appearance")> _
    <System.ComponentModel.Bindable(True, System.ComponentModel.BindingDirection.TwoWay)> _
    Public Property Text() As String
        Get
            Return Me.fComboBox.Text()
        End Get
        Set(ByVal value As String)
            Me.fComboBox.Text = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("Appearance")> _
    <System.ComponentModel.Bindable(True, System.ComponentModel.BindingDirection.TwoWay)> _
    Public Property Image() As System.Drawing.Image
        Get
            Return Me.fButton.Image
        End Get
        Set(ByVal value As System.Drawing.Image)
            Me.fButton.Image() = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
       <System.ComponentModel.Category("Appearance")> _
       <System.ComponentModel.Bindable(True, System.ComponentModel.BindingDirection.TwoWay)> _
    Public Property DropDownStyle() As ComboBoxStyle
        Get
            Return Me.fComboBox.DropDownStyle
        End Get
        Set(ByVal value As ComboBoxStyle)
            Me.fComboBox.DropDownStyle = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
   <System.ComponentModel.Category("Appearance")> _
    Public Property ButtonToolTip() As String
        Get
            ' The tip text is kept by the tool tip component under the current fButton, so it
            ' follows that button instance.
            Return Me.toolTip.GetToolTip(fButton)
        End Get
        Set(ByVal value As String)
            Me.toolTip.SetToolTip(fButton, value)
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
   <System.ComponentModel.Category("Appearance")> _
  Public Property ButtonEnabled() As Boolean
        Get
            Return Me.fButton.Enabled
        End Get
        Set(ByVal value As Boolean)
            Me.fButton.Enabled = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the combo's live collection rather than a copy, so callers add and remove items
    ''' directly on the inner control.
    ''' </summary>
    Public ReadOnly Property Items() As System.Windows.Forms.ComboBox.ObjectCollection
        Get
            Return Me.fComboBox.Items
        End Get
    End Property

#Region " AutoComplete can be done on combo box "

    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("Misc")> _
    Public Property AutoCompleteCustomSource() As System.Windows.Forms.AutoCompleteStringCollection
        Get
            Return Me.fComboBox.AutoCompleteCustomSource
        End Get
        Set(ByVal value As System.Windows.Forms.AutoCompleteStringCollection)
            Me.fComboBox.AutoCompleteCustomSource = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("Misc")> _
    Public Property AutoCompleteMode() As System.Windows.Forms.AutoCompleteMode
        Get
            Return Me.fComboBox.AutoCompleteMode
        End Get
        Set(ByVal value As System.Windows.Forms.AutoCompleteMode)
            Me.fComboBox.AutoCompleteMode = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("Misc")> _
    Public Property AutoCompleteSource() As System.Windows.Forms.AutoCompleteSource
        Get
            Return Me.fComboBox.AutoCompleteSource
        End Get
        Set(ByVal value As System.Windows.Forms.AutoCompleteSource)
            Me.fComboBox.AutoCompleteSource = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' A DefaultValue of 0 means the designer does not write the property to code when it is 0;
    ''' Browsable(False) hides it from the property grid.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DefaultValue(GetType(System.Int32), "0")> _
    Public Property SelectionStart() As Integer
        Get
            Return Me.fComboBox.SelectionStart
        End Get
        Set(ByVal value As Integer)
            Me.fComboBox.SelectionStart = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DefaultValue(GetType(System.Int32), "0")> _
    Public Property SelectionLength() As Integer
        Get
            Return Me.fComboBox.SelectionLength
        End Get
        Set(ByVal value As Integer)
            Me.fComboBox.SelectionLength = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
  Public Property SelectedItem() As Object
        Get
            Return Me.fComboBox.SelectedItem
        End Get
        Set(ByVal value As Object)
            Me.fComboBox.SelectedItem = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
Public Property SelectedIndex() As Integer
        Get
            Return Me.fComboBox.SelectedIndex
        End Get
        Set(ByVal value As Integer)
            Me.fComboBox.SelectedIndex = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("Action")> _
    Public Event SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    Private Sub fComboBox_SelectedIndexChanged(ByVal sender As System.Object, _
                          ByVal e As System.EventArgs) _
      Handles fComboBox.SelectedIndexChanged

    End Sub
    ''' <summary>
    ''' Only SelectionChangeCommitted is forwarded, so SelectedIndexChanged on this control fires
    ''' for user choices in the list. Setting SelectedIndex or SelectedItem in code does not raise
    ''' it.
    ''' </summary>
    Private Sub fComboBox_SelectionChangeCommitted(ByVal sender As System.Object, _
                         ByVal e As System.EventArgs) _
     Handles fComboBox.SelectionChangeCommitted
        ' The sender passed on is the inner combo box, not this control.
        RaiseEvent SelectedIndexChanged(sender, e)
    End Sub

    <System.ComponentModel.Browsable(True)> _
   <System.ComponentModel.Category("Action")> _
    Public Event Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    Private Sub fButton_Click(ByVal sender As System.Object, _
                         ByVal e As System.EventArgs) _
    Handles fButton.Click
        ' Subscribers receive the inner button as sender.
        RaiseEvent Button_Click(sender, e)
    End Sub


    <System.ComponentModel.Browsable(True)> _
  <System.ComponentModel.Category("Key")> _
    Public Shadows Event KeyDown(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Private Sub fComboBox_KeyDown(ByVal sender As System.Object, _
                          ByVal e As System.EventArgs) _
      Handles fComboBox.KeyDown
        ' The event args arrive typed as EventArgs, so a handler must cast them to read the key or
        ' set Handled.
        RaiseEvent KeyDown(sender, e)
    End Sub

    <System.ComponentModel.Browsable(True)> _
 <System.ComponentModel.Category("Key")> _
    Public Shadows Event KeyPress(ByVal sender As System.Object, ByVal e As System.EventArgs)

    Private Sub fComboBox_KeyPress(ByVal sender As System.Object, _
                         ByVal e As System.EventArgs) _
     Handles fComboBox.KeyPress
        ' Same pass-through as KeyDown: the sender is the combo, and the key-press args are typed
        ' as EventArgs.
        RaiseEvent KeyPress(sender, e)
    End Sub


End Class
