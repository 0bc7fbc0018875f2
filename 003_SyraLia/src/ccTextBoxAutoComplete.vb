' Remembers the values entered in this TextBox and offers up to six of them as suggestions in a
' pop-up menu while the user types. The history lives in one XML file shared by every instance,
' with one TextBox element per key holding Item elements, each with a value, a use count and a
' last-use time. The key is TextBoxName, or the control Name when that is empty. Entering the box
' reloads and sorts that history, and each text change filters it against the caret's current
' line, then shows, refreshes or closes the menu. While the menu is open, its key handlers edit
' the box directly, Up and Down cycle suggestions into the current line, and the IsTextChange flag
' stops filtering when the code itself rewrites Text.
Imports System.IO
Imports System.Xml

Public Class ccTextBoxAutoComplete
    Inherits TextBox

#Region "Public Declarations, Events"

    ''' <summary>
    ''' Handled inside the class by AddTextBoxAutoCompleteItems, so raising it writes every
    ''' non-empty line of Text into the history file.
    ''' </summary>
    Public Event OnAddAutoCompleteItem()
    ''' <summary>
    ''' Folder holding the history file; when Nothing, GetSettingsFileName fills in a default under
    ''' the user's local application data folder and creates the folder if it does not exist.
    ''' </summary>
    Public AutoCompleteFileDirectory As String

#End Region

#Region "Get/Set Properties, Declarations"

    ''' <summary>
    ''' Key of this box's entry in the history file; when empty, the control's Name is used instead,
    ''' so boxes with the same Name share one history unless this is set.
    ''' </summary>
    Protected fTextBoxName As String = String.Empty               ' name of the TextBox
    ''' <summary>
    ''' When False, TextChanged returns at once and no suggestions are filtered or shown.
    ''' </summary>
    Protected fIsTextBoxAutoComplete As Boolean = True            ' Does autocompletion is active or not ?

    '******************************************************************************************* 
    ' Does autocompletion is active or not ?
    '******************************************************************************************* 
    Public Property IsTextBoxAutoComplete() As Boolean
        Get
            Return fIsTextBoxAutoComplete
        End Get
        Set(ByVal value As Boolean)
            fIsTextBoxAutoComplete = value
        End Set
    End Property

    Public Property TextBoxName() As String
        Get
            Return fTextBoxName
        End Get
        Set(ByVal value As String)
            fTextBoxName = value
        End Set
    End Property

#End Region

#Region "Class Declarations, Events"
    ''' <summary>
    ''' History for this box, rebuilt from the file on every load and then sorted by
    ''' CompleteItemsOrderBy; it stays Nothing until the first load, and until then TextChanged
    ''' skips filtering.
    ''' </summary>
    Private TextBoxCompleteItemsList As List(Of TextBoxAutoCompleteItem)

    ''' <summary>
    ''' Suggestions for the current line, at most six, kept in the sorted history order; rebuilt on
    ''' each filtered text change and used to fill the menu.
    ''' </summary>
    Private AutoCompleteItems As List(Of String)

    ''' <summary>
    ''' Declared WithEvents, so each time a new menu is assigned here the Handles clause of
    ''' AutoCompleteItemSelected moves to the new instance, while CompleteMenuBoxShow attaches the
    ''' other handlers with AddHandler.
    ''' </summary>
    Private WithEvents CompleteMenuBox As New ContextMenuStrip
    ''' <summary>
    ''' Set by the menu's Opened event and cleared by Closed; CompleteMenuBoxShow builds a new menu
    ''' when False and only refills the items of the open one when True.
    ''' </summary>
    Private IsCompleteMenuBoxShow As Boolean
    ''' <summary>
    ''' One-shot switch: when False, the next TextChanged sets it back to True and skips filtering,
    ''' so code that assigns Text several times must clear it before every assignment.
    ''' </summary>
    Public IsTextChange As Boolean
    Private IsTextChanged As Boolean
    ''' <summary>
    ''' The whole text as the user last had it, written back when suggestion cycling moves past
    ''' either end of the list and after a suggestion is deleted.
    ''' </summary>
    Private TypedText As String
    ''' <summary>
    ''' Caret index used to find the current line; TextChanged only updates it when the caret is
    ''' past position 0.
    ''' </summary>
    Private CursorsPosition As Integer
    Private CurrentLine As Integer
    Private CurrentText As String
    ''' <summary>
    ''' Text split on carriage returns only, so each line after the first keeps a leading line feed
    ''' that is stripped wherever a line is read; suggestion cycling overwrites the current line of
    ''' this array in place.
    ''' </summary>
    Private TextLines() As String

    ''' <summary>
    ''' Raised after a menu item is clicked, once the history has been reloaded.
    ''' </summary>
    Public Event autoCompleteSelected()

    ''' <summary>
    ''' Designer constructor: adding the control to the container lets the container dispose it
    ''' together with the form's other components.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        MyClass.New()
        If container IsNot Nothing Then
            container.Add(Me)
        End If
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Sub New()
        InitializeComponent()
    End Sub

    '******************************************************************************************* 
    ' textBox Event
    '******************************************************************************************* 
    Private Sub TextBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Enter
        ' Reloading on every Enter picks up entries saved by other instances that share the file,
        ' and the sort puts the most used, then most recent, values first so the six-item cutoff
        ' in TextChanged keeps those.
        Try

            Call LoadTextBoxAutoCompleteItems()
            TextBoxCompleteItemsList.Sort(AddressOf CompleteItemsOrderBy)
        Catch ex As Exception
            SupportPlugins.Instance.Log(ex.Message, Logging.LogSeverity.Error)
        End Try
    End Sub

    Private Sub TextBox_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles Me.PreviewKeyDown
        Try
            ' Back and Delete switch filtering back on, so deleting characters refreshes the
            ' suggestions even when an earlier programmatic change left the flag cleared.
            If e.KeyCode = Keys.Back Or e.KeyCode = Keys.Delete Then
                Me.IsTextChange = True
            End If

            ' Tab closes the menu before focus moves on to the next control.
            If e.KeyCode = Keys.Tab Then
                Call CompleteMenuBoxClose()
            End If
        Catch ex As Exception
            SupportPlugins.Instance.Log(ex.Message, Logging.LogSeverity.Error)
        End Try
    End Sub

    Private Sub TextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            If e.KeyCode = Keys.Escape Then
                Call CompleteMenuBoxClose()
            End If

            ' MultilineTextBox - left right arrows
            If Me.Multiline Then
                ' In a multiline box, a left or right arrow while the caret is on a line other
                ' than the stored one closes the menu and takes a new snapshot of caret, line,
                ' lines and typed text, so later choices replace the new line.
                If (e.KeyCode = Keys.Left Or e.KeyCode = Keys.Right) AndAlso Me.GetLineFromCharIndex(Me.SelectionStart) <> CurrentLine Then
                    Call CompleteMenuBoxClose()
                    Me.CursorsPosition = Me.SelectionStart
                    Me.CurrentLine = Me.GetLineFromCharIndex(CursorsPosition)
                    Me.TextLines = Me.Text.Split(vbCr)
                    Me.TypedText = Me.Text
                End If
            End If

        Catch ex As Exception
            SupportPlugins.Instance.Log(ex.Message, Logging.LogSeverity.Error)
        End Try
    End Sub

    Private Sub TextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.TextChanged
        Try

            If Not fIsTextBoxAutoComplete Then Return
            ' Skips exactly one change after code cleared the flag, and switches filtering back on
            ' for the change after it.
            If Not IsTextChange Then
                IsTextChange = True
                Return
            End If

            ' An emptied box has nothing to match, so the menu is closed.
            If Me.Text.Length = 0 Then
                Call CompleteMenuBoxClose()
                Return
            End If

            If TextBoxCompleteItemsList Is Nothing Then Return
            Me.TypedText = Me.Text
            Me.AutoCompleteItems = New List(Of String)()

            ' At position 0 the earlier caret index is kept, so the line used for matching is the
            ' one last edited.
            If Me.SelectionStart > 0 Then Me.CursorsPosition = Me.SelectionStart

            Me.CurrentLine = Me.GetLineFromCharIndex(CursorsPosition)
            Me.TextLines = Me.Text.Split(vbCr)

            ' Keeps the index inside the split array when the control reports a higher line number
            ' than the split produced.
            If CurrentLine > TextLines.Length - 1 Then CurrentLine = TextLines.Length - 1

            ' Strips CR and LF so the comparison uses only the visible characters of the line.
            CurrentText = TextLines(CurrentLine).Replace(vbCr, "").Replace(vbLf, "")

            If Not CurrentText.Equals("") Then
                For Each tbi As TextBoxAutoCompleteItem In TextBoxCompleteItemsList
                    If AutoCompleteItems.Count >= 6 Then Exit For
                    Dim compareLength As Integer
                    ' compareLength is the shorter of the two lengths, which turns the check below
                    ' into a case-insensitive prefix match: typing "ar" against "Archive" compares
                    ' "ar" with "ar" and matches, while against "A" it compares "a" with "ar" and
                    ' fails.
                    compareLength = IIf(CurrentText.Length < tbi.Value.Length, CurrentText.Length, tbi.Value.Length)

                    If tbi.Value.Substring(0, compareLength).ToLower.Contains(CurrentText.ToLower) Then AutoCompleteItems.Add(tbi.Value)
                Next
            End If

            If AutoCompleteItems.Count > 0 Then
                ' A single suggestion identical to the line (compared case-sensitively) offers
                ' nothing new, so the menu closes instead of showing it.
                If AutoCompleteItems.Count = 1 AndAlso AutoCompleteItems(0) = CurrentText Then
                    Call CompleteMenuBoxClose()
                Else
                    Call CompleteMenuBoxShow()
                End If
            Else
                Call CompleteMenuBoxClose()
            End If

        Catch ex As Exception
            SupportPlugins.Instance.Log(ex.Message, Logging.LogSeverity.Error)
        End Try
    End Sub

    Private Sub TextBox_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseClick

        Try
            ' Snapshot taken on click, so Up, Down and item clicks replace the line the user
            ' clicked into rather than the one last typed in.
            CursorsPosition = Me.SelectionStart
            Me.CurrentLine = Me.GetLineFromCharIndex(CursorsPosition)
            Me.TextLines = Me.Text.Split(vbCr)
            Me.TypedText = Me.Text
            Me.CurrentText = TextLines(CurrentLine).Replace(vbCr, "").Replace(vbLf, "")
        Catch ex As Exception
            SupportPlugins.Instance.Log(ex.Message, Logging.LogSeverity.Error)
        End Try
    End Sub

    Private Sub TextBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
    End Sub

    ''' <summary>
    ''' Runs for every menu instance through WithEvents, alongside CompleteMenuBox_ItemClicked; it
    ''' reloads and re-sorts the history as Enter does, then notifies listeners.
    ''' </summary>
    Private Sub AutoCompleteItemSelected(ByVal sender As Object, ByVal e As System.EventArgs) Handles CompleteMenuBox.ItemClicked
        TextBox_Enter(sender, e)
        RaiseEvent autoCompleteSelected()
    End Sub

#End Region

#Region "AutoComplete xml file"
    ' conteiner     <TextBoxes> ... </TextBoxes>
    ' single        <TextBox key="..."</TextBox>
    ' item          <Item value="site/archive" count="2" lastusedate="lastusedate"/>

    Dim xmlDoc As XmlDocument
    ''' <summary>
    ''' Together with xmlDoc above, set by each load and reused by the add and delete methods, which
    ''' therefore depend on a load having run first.
    ''' </summary>
    Dim xmlFilePath As String
    Const xmlTEXTBOXESNODE As String = "TextBoxes"
    Const xmlTEXTBOXNODE As String = "TextBox"
    Const xmlTEXTBOXITEMNODE As String = "Item"

    '******************************************************************************************* 
    ' AutoComplete: load textbox item
    '******************************************************************************************* 
    Public Sub LoadTextBoxAutoCompleteItems()

        Dim xmlItem As Xml.XmlElement

        Try
            ' A fresh document and path on each call, so the in-memory copy matches the file as
            ' last saved by any instance.
            xmlDoc = New XmlDocument
            xmlFilePath = Me.GetSettingsFileName
            xmlDoc.Load(xmlFilePath)

            TextBoxCompleteItemsList = New List(Of TextBoxAutoCompleteItem)

            Dim xmlTextBoxes As XmlElement = xmlDoc.SelectSingleNode(String.Format("{0}", xmlTEXTBOXESNODE))
            ' The TextBox entry under the root is chosen by its key attribute.
            Dim xmlTextBox As Xml.XmlElement = xmlTextBoxes.SelectSingleNode(String.Format("{0}[@{1}='{2}']", xmlTEXTBOXNODE, "key", IIf(Me.fTextBoxName.Equals(""), Me.Name, Me.fTextBoxName)))

            If xmlTextBox IsNot Nothing Then
                ' Each child element becomes one item; an absent or empty attribute leaves that
                ' field at the item's default.
                For Each xmlItem In xmlTextBox
                    Dim tbi As New TextBoxAutoCompleteItem

                    If Not xmlItem.GetAttribute("value") Is Nothing Then
                        If xmlItem.GetAttribute("value") <> "" Then
                            tbi.Value = xmlItem.GetAttribute("value")
                        End If
                    End If

                    If Not xmlItem.GetAttribute("count") Is Nothing Then
                        If xmlItem.GetAttribute("count") <> "" Then
                            tbi.Count = xmlItem.GetAttribute("count")
                        End If
                    End If

                    If Not xmlItem.GetAttribute("lastusedate") Is Nothing Then
                        If xmlItem.GetAttribute("lastusedate") <> "" Then
                            ' Times are read in the same "yyyyMMdd HH:mm:ss" layout that the add
                            ' method writes; a value that does not parse throws, and the catch
                            ' below ends the load with only the items read so far.
                            tbi.LastUseDate = Date.ParseExact(xmlItem.GetAttribute("lastusedate"), "yyyyMMdd HH:mm:ss", Nothing)
                        End If
                    End If
                    TextBoxCompleteItemsList.Add(tbi)
                Next
            Else
                ' First use of a key: an empty TextBox element is created and saved at once, so
                ' the add method later finds it.
                xmlTextBox = xmlDoc.CreateElement(xmlTEXTBOXNODE)
                xmlTextBox.SetAttribute("key", IIf(fTextBoxName.Equals(""), Me.Name, fTextBoxName))

                xmlTextBoxes.AppendChild(xmlTextBox)
                xmlDoc.Save(xmlFilePath)
            End If
        Catch ex As Exception
            SupportPlugins.Instance.Log(ex.Message, Logging.LogSeverity.Error)
        End Try
    End Sub

    Private Function CompleteItemsOrderBy(ByVal x As TextBoxAutoCompleteItem, ByVal y As TextBoxAutoCompleteItem) As Integer
        '! NOTES !
        ' sorting in reverse order (need to use y.FieldName = x.FieldName)

        Try
            ' Comparing y with x gives descending order: counts 5 and 2 put 5 first, and equal
            ' counts fall back to the last-use time, newest first.
            Dim ct As Integer = y.Count.CompareTo(x.Count)

            If ct = 0 Then
                ct = y.LastUseDate.CompareTo(x.LastUseDate)
            End If

            Return ct
        Catch ex As Exception
            ' After a logged exception the function ends without Return, so it yields 0 and the
            ' pair sorts as equal.
            SupportPlugins.Instance.Log(ex.Message, Logging.LogSeverity.Error)
        End Try
    End Function

    Private Function GetSettingsFileName() As String
        Try
            If AutoCompleteFileDirectory Is Nothing Then AutoCompleteFileDirectory = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "FenvoNor_s.r.o\SyraLia")
            Dim PathInfo = New DirectoryInfo(AutoCompleteFileDirectory)

            If Not PathInfo.Exists Then
                PathInfo.Create()
            End If

            ' Every instance using the same folder reads and writes this one file.
            Dim xmlFileInfo As New FileInfo(IO.Path.Combine(AutoCompleteFileDirectory, "SyraLiaTextBoxAutoComplete.xml"))

            ' A missing file is created with an XML declaration and an empty TextBoxes root, the
            ' layout the load expects.
            If Not xmlFileInfo.Exists Then
                Dim xmlDoc As New Xml.XmlDocument
                Dim xmlDeclaration As XmlNode = xmlDoc.CreateXmlDeclaration("1.0", "UTF-8", Nothing)
                xmlDoc.AppendChild(xmlDeclaration)

                Dim rootNode As XmlNode = xmlDoc.CreateElement(xmlTEXTBOXESNODE)
                xmlDoc.AppendChild(rootNode)

                xmlDoc.Save(xmlFileInfo.FullName)
            End If

            Return xmlFileInfo.FullName
        Catch ex As Exception
            SupportPlugins.Instance.Log(ex.Message, Logging.LogSeverity.Error)
        End Try
        ' Reached only after a logged error; the caller's Load then fails on the empty path and
        ' logs in turn.
        Return String.Empty
    End Function

    '******************************************************************************************* 
    ' AutoComplete: quote a value as an XPath string literal
    '******************************************************************************************* 
    Private Function XPathLiteral(ByVal value As String) As String
        ' Builds an XPath string literal for any value: one without apostrophes goes in single
        ' quotes, one without double quotes goes in double quotes, and otherwise it is joined with
        ' concat, e.g. it's "x" becomes concat('it',"'",'s "x"').
        If value Is Nothing Then value = ""
        If Not value.Contains("'") Then Return "'" & value & "'"
        If Not value.Contains("""") Then Return """" & value & """"
        Return "concat('" & value.Replace("'", "',""'"",'") & "')"
    End Function
#End Region

#Region "AutoComplete add/remove textbox items"

    '******************************************************************************************* 
    ' AutoComplete: add new item
    '******************************************************************************************* 
    Public Sub AddTextBoxAutoCompleteItems() Handles Me.OnAddAutoCompleteItem
        Try
            ' Needs a prior load for the document and path, and reloads the file first so counts
            ' saved by another instance are kept.
            If xmlDoc Is Nothing Then Exit Sub
            xmlDoc.Load(xmlFilePath)

            Dim xmlItem As Xml.XmlElement
            Dim xmlTextBox As Xml.XmlElement = xmlDoc.SelectSingleNode(String.Format("{0}/{1}[@{2}='{3}']", xmlTEXTBOXESNODE, xmlTEXTBOXNODE, "key", IIf(fTextBoxName.Equals(""), Me.Name, fTextBoxName)))

            If xmlTextBox IsNot Nothing Then
                ' Each line becomes its own history entry; splitting on CR leaves leading LFs,
                ' which the next line removes.
                Dim allTextBoxLines() As String = Me.Text.Split(vbCr.ToCharArray)

                For Each txtLine As String In allTextBoxLines
                    Dim acItemValue As String = txtLine.Replace(vbCr, "").Replace(vbLf, "")

                    If Not acItemValue.Equals("") Then
                        xmlItem = xmlTextBox.SelectSingleNode(String.Format("{0}[@{1}={2}]", xmlTEXTBOXITEMNODE, "value", XPathLiteral(acItemValue)))

                        If xmlItem IsNot Nothing Then
                            ' A known value has its count raised by one and its time refreshed,
                            ' and a new value starts at count 0, so a value entered twice ends
                            ' with count 1.
                            xmlItem.SetAttribute("count", CInt(xmlItem.GetAttribute("count")) + 1)
                            xmlItem.SetAttribute("lastusedate", Date.Now.ToString("yyyyMMdd HH:mm:ss"))
                        Else
                            xmlItem = xmlDoc.CreateElement(xmlTEXTBOXITEMNODE)

                            xmlItem.SetAttribute("value", acItemValue)
                            xmlItem.SetAttribute("count", "0")
                            xmlItem.SetAttribute("lastusedate", Date.Now.ToString("yyyyMMdd HH:mm:ss"))

                            xmlTextBox.AppendChild(xmlItem)
                        End If
                        ' The file is saved after each line, not once at the end.
                        xmlDoc.Save(xmlFilePath)
                    End If
                Next
                ' Reload and sort so the next filter sees the new counts and order.
                Me.LoadTextBoxAutoCompleteItems()
                TextBoxCompleteItemsList.Sort(AddressOf CompleteItemsOrderBy)
            End If
        Catch ex As Exception
            SupportPlugins.Instance.Log(ex.Message, Logging.LogSeverity.Error)
        End Try
    End Sub

    '******************************************************************************************* 
    ' AutoComplete: delete item
    '******************************************************************************************* 
    Public Sub DeleteTextBoxAutoCompleteItem(ByVal acItemValue As String)
        Try
            Dim xmlItem As Xml.XmlElement
            ' Works on the document kept from the last load and does not re-read the file; with no
            ' load yet, the call ends in the log.
            Dim xmlTextBox As Xml.XmlElement = xmlDoc.SelectSingleNode(String.Format("{0}/{1}[@{2}='{3}']", xmlTEXTBOXESNODE, xmlTEXTBOXNODE, "key", IIf(fTextBoxName.Equals(""), Me.Name, fTextBoxName)))

            If xmlTextBox IsNot Nothing Then
                ' XPathLiteral lets values that contain quotes be matched exactly.
                xmlItem = xmlTextBox.SelectSingleNode(String.Format("{0}[@{1}={2}]", xmlTEXTBOXITEMNODE, "value", XPathLiteral(acItemValue)))

                If xmlItem IsNot Nothing Then
                    xmlTextBox.RemoveChild(xmlItem)
                    xmlDoc.Save(xmlFilePath)

                    ' Reload and sort so the deleted value disappears from later suggestions.
                    LoadTextBoxAutoCompleteItems()
                    TextBoxCompleteItemsList.Sort(AddressOf CompleteItemsOrderBy)
                End If
            End If
        Catch ex As Exception
            SupportPlugins.Instance.Log(ex.Message, Logging.LogSeverity.Error)
        End Try

    End Sub

#End Region

#Region "AutoComplete declarations"

    ''' <summary>
    ''' -1 means the line shows the user's own typed text; 0 and above index the menu item currently
    ''' written into the current line.
    ''' </summary>
    Private selectedItemIndex As Integer = -1

#End Region

#Region "AutoComplete Methods"

    ''' <summary>
    ''' Keys go to the menu while it is open, so this moves editing to the text box: Back removes
    ''' the character before the caret, Delete the one after it unless an item is highlighted, and
    ''' Left, Right, Home and End move the caret.
    ''' </summary>
    Private Sub CompleteMenuBox_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs)
        Try
            If e.KeyCode = Keys.Escape Then
                Call CompleteMenuBoxClose()
            End If

            If e.KeyCode = Keys.Back AndAlso Me.SelectionStart > 0 Then
                CursorsPosition = Me.SelectionStart - 1
                ' Changing Text here raises TextChanged with filtering on, so suggestions are
                ' refiltered for the shorter text.
                Me.Text = Me.Text.Remove(CursorsPosition, 1)
                Me.SelectionStart = CursorsPosition
                e.IsInputKey = True
            End If

            If e.KeyCode = Keys.Delete Then
                Dim flgDelete As Boolean = False

                For Each mi As ToolStripMenuItem In CompleteMenuBox.Items
                    If mi.Selected Then
                        flgDelete = True
                    End If
                Next

                If Not flgDelete Then
                    Dim TextBoxCursor As Integer = Me.SelectionStart

                    If TextBoxCursor < Me.TextLength Then
                        Me.Text = Me.Text.Remove(TextBoxCursor, 1)
                        Me.SelectionStart = TextBoxCursor
                    End If
                End If
            End If

            If e.KeyCode = Keys.Left Then
                If Me.SelectionStart > 0 Then
                    Me.SelectionStart -= 1
                Else
                    Me.SelectionStart = 0
                End If
                e.IsInputKey = True
            End If

            If e.KeyCode = Keys.Right Then
                If Me.SelectionStart < Me.TextLength Then
                    Me.SelectionStart += 1
                Else
                    Me.SelectionStart = Me.TextLength
                End If
                e.IsInputKey = True
            End If

            If e.KeyCode = Keys.Home Then
                Me.SelectionStart = 0
                e.IsInputKey = True
            End If

            If e.KeyCode = Keys.End Then
                Me.SelectionStart = Me.Text.Length
                e.IsInputKey = True
            End If

            ' Down steps -1, 0, 1 up to the last item, then returns to the typed text at -1; each
            ' step writes the item into the current line and rebuilds Text with CRLF between
            ' lines.
            If e.KeyCode = Keys.Down Then
                IsTextChange = False

                If Me.selectedItemIndex < CompleteMenuBox.Items.Count - 1 Then
                    Me.selectedItemIndex += 1
                    TextLines(CurrentLine) = CompleteMenuBox.Items(selectedItemIndex).Text
                    Me.Text = TextLines(0).Replace(vbCr, "").Replace(vbLf, "")

                    For n As Integer = 1 To TextLines.Length - 1
                        ' Each assignment raises TextChanged, which switches filtering back on, so
                        ' the flag is cleared again before every one.
                        IsTextChange = False
                        Me.Text = Me.Text + vbCrLf + TextLines(n).Replace(vbCr, "").Replace(vbLf, "")
                    Next
                Else
                    Me.Text = TypedText
                    Me.selectedItemIndex = -1
                    e.IsInputKey = True
                End If
                Me.DeselectAll()
                Me.SelectionStart = Me.Text.Split(vbCr)(0).Length
                For m As Integer = 1 To CurrentLine
                    Me.SelectionStart += (vbCrLf.Length + Me.Text.Split(vbCr)(m).Replace(vbLf, "").Length)
                Next
            End If

            ' Up cycles the other way: -1 jumps to the last item, 0 returns to the typed text, and
            ' any higher index moves one item up.
            If e.KeyCode = Keys.Up Then
                IsTextChange = False

                If Me.selectedItemIndex = -1 Then
                    Me.selectedItemIndex = CompleteMenuBox.Items.Count - 1
                    TextLines(CurrentLine) = CompleteMenuBox.Items(selectedItemIndex).Text
                    Me.Text = TextLines(0).Replace(vbCr, "").Replace(vbLf, "")

                    For n As Integer = 1 To TextLines.Length - 1
                        IsTextChange = False
                        Me.Text = Me.Text + vbCrLf + TextLines(n).Replace(vbCr, "").Replace(vbLf, "")
                    Next
                ElseIf Me.selectedItemIndex = 0 Then
                    Me.selectedItemIndex = -1
                    Me.Text = TypedText
                    e.IsInputKey = True
                ElseIf Me.selectedItemIndex > 0 Then
                    Me.selectedItemIndex -= 1
                    TextLines(CurrentLine) = CompleteMenuBox.Items(selectedItemIndex).Text
                    Me.Text = TextLines(0).Replace(vbCr, "").Replace(vbLf, "")

                    For n As Integer = 1 To TextLines.Length - 1
                        IsTextChange = False
                        Me.Text = Me.Text + vbCrLf + TextLines(n).Replace(vbCr, "").Replace(vbLf, "")
                    Next
                End If
                Me.DeselectAll()
                Me.SelectionStart = Me.Text.Split(vbCr)(0).Length
                For m As Integer = 1 To CurrentLine
                    Me.SelectionStart += (vbCrLf.Length + Me.Text.Split(vbCr)(m).Replace(vbLf, "").Length)
                Next
            End If
        Catch ex As Exception
            SupportPlugins.Instance.Log(ex.Message, Logging.LogSeverity.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Characters typed while the menu is open are inserted at the caret, and the caret moves past
    ''' them; the insert raises TextChanged, so suggestions refilter as if the user typed in the
    ''' box. Backspace is skipped because PreviewKeyDown already removed a character.
    ''' </summary>
    Private Sub CompleteMenuBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Try
            If e.KeyChar = vbBack Then Exit Sub
            CursorsPosition = Me.SelectionStart + 1
            Me.Text = Me.Text.Insert(Me.SelectionStart, e.KeyChar)
            Me.SelectionStart = CursorsPosition
        Catch ex As Exception
            SupportPlugins.Instance.Log(ex.Message, Logging.LogSeverity.Error)
        End Try
    End Sub

    Private Sub CompleteMenuBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Try

            ' Enter keeps whatever suggestion is written in the line and closes the menu; the
            ' cleared flag makes the next text change skip filtering.
            If e.KeyCode = Keys.Enter Then
                IsTextChange = False
                CompleteMenuBoxClose()
                e.Handled = True
                Exit Sub
            End If

            ' These keys are only marked handled; any caret or text editing for them already took
            ' place in PreviewKeyDown.
            If e.KeyCode = Keys.ShiftKey Or e.KeyCode = Keys.Shift Or e.KeyCode = Keys.Back Or e.KeyCode = Keys.Control Or e.KeyCode = Keys.ControlKey Or e.KeyCode = Keys.LControlKey Or e.KeyCode = Keys.RControlKey Or e.KeyCode = Keys.Apps Or e.KeyCode = Keys.Next Or e.KeyCode = Keys.PageDown Or e.KeyCode = Keys.Prior Or e.KeyCode = Keys.Home Or e.KeyCode = Keys.End Then
                e.Handled = True
                Exit Sub
            End If

            ' Disables the last item for this key press only; KeyUp enables every item again.
            If e.KeyCode = Keys.Down Then
                CompleteMenuBox.Items(CompleteMenuBox.Items.Count - 1).Enabled = False
                e.Handled = True
                Exit Sub
            End If

            ' Disables the first item for this key press only; KeyUp enables it again.
            If e.KeyCode = Keys.Up Then
                CompleteMenuBox.Items(0).Enabled = False
                e.Handled = True
                Exit Sub
            End If

            ' Left or Right while an item is highlighted closes the menu; PreviewKeyDown has
            ' already moved the caret.
            If e.KeyCode = Keys.Left Or e.KeyCode = Keys.Right Then
                For Each tsi As ToolStripItem In CompleteMenuBox.Items
                    If CType(tsi, ToolStripMenuItem).Selected Then
                        CompleteMenuBoxClose()
                    End If
                Next
                e.Handled = True
                Exit Sub
            End If

            ' Delete on a highlighted item removes it from the menu, the history file and the
            ' suggestion list. It then puts back the typed text without refiltering, opens the
            ' menu again with the remaining items, and sets the caret to the end of the current
            ' line. The loop stops after one removal.
            If e.KeyCode = Keys.Delete Then
                For Each mi As ToolStripMenuItem In CompleteMenuBox.Items
                    If mi.Selected Then
                        CompleteMenuBox.Items.Remove(mi)
                        Call DeleteTextBoxAutoCompleteItem(mi.Text)
                        AutoCompleteItems.Remove(mi.Text)
                        Call CompleteMenuBoxClose()

                        IsTextChange = False
                        Me.Text = TypedText

                        Call CompleteMenuBoxShow()
                        Me.DeselectAll()
                        Me.SelectionStart = Me.Text.Split(vbCr)(0).Length

                        For m As Integer = 1 To CurrentLine
                            Me.SelectionStart += (vbCrLf.Length + Me.Text.Split(vbCr)(m).Replace(vbLf, "").Length)
                        Next
                        Exit For
                    End If
                Next
                e.Handled = True
                Exit Sub
            End If

            ' Any other key disables every item until KeyUp runs.
            For Each tsi As ToolStripMenuItem In CompleteMenuBox.Items
                tsi.Enabled = False
            Next
        Catch ex As Exception
            SupportPlugins.Instance.Log(ex.Message, Logging.LogSeverity.Error)
        End Try
    End Sub

    Private Sub CompleteMenuBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Try
            ' Enables all items again after a key press; errors here are ignored.
            For Each tsi As ToolStripMenuItem In CompleteMenuBox.Items
                tsi.Enabled = True
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Writes the chosen item into the current line, rebuilds all lines with CRLF, moves the caret
    ''' to the end of that line and closes the menu.
    ''' </summary>
    Private Sub CompleteMenuBox_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        Try
            IsTextChange = False
            TextLines(CurrentLine) = CType(e.ClickedItem, ToolStripMenuItem).Text
            Me.Text = TextLines(0).Replace(vbCr, "").Replace(vbLf, "")

            For n As Integer = 1 To TextLines.Length - 1
                IsTextChange = False
                Me.Text = Me.Text + vbCrLf + TextLines(n).Replace(vbCr, "").Replace(vbLf, "")
            Next
            Me.SelectionStart = Me.Text.Split(vbCr)(0).Length

            For m As Integer = 1 To CurrentLine
                Me.SelectionStart += (vbCrLf.Length + Me.Text.Split(vbCr)(m).Replace(vbLf, "").Length)
            Next

            CompleteMenuBoxClose()
        Catch ex As Exception
            SupportPlugins.Instance.Log(ex.Message, Logging.LogSeverity.Error)
        End Try
    End Sub


    Private Sub CompleteMenuBoxShow()
        Try
            ' A closed menu has been disposed, so a new one is built and its handlers attached; an
            ' open menu only has its items replaced.
            If Not IsCompleteMenuBoxShow Then
                CompleteMenuBox.Dispose()
                CompleteMenuBox = New ContextMenuStrip
                CompleteMenuBox.BackColor = Color.LemonChiffon
                CompleteMenuBox.ShowCheckMargin = False
                CompleteMenuBox.ShowImageMargin = False
                CompleteMenuBox.ShowItemToolTips = False

                AddHandler CompleteMenuBox.PreviewKeyDown, AddressOf CompleteMenuBox_PreviewKeyDown
                AddHandler CompleteMenuBox.KeyDown, AddressOf CompleteMenuBox_KeyDown
                AddHandler CompleteMenuBox.KeyUp, AddressOf CompleteMenuBox_KeyUp
                AddHandler CompleteMenuBox.KeyPress, AddressOf CompleteMenuBox_KeyPress
                AddHandler CompleteMenuBox.ItemClicked, AddressOf CompleteMenuBox_ItemClicked
                AddHandler CompleteMenuBox.Opened, AddressOf CompleteMenuBox_Opened
                AddHandler CompleteMenuBox.Closed, AddressOf CompleteMenuBox_Closed

                For Each s As String In AutoCompleteItems
                    Dim mi As New ToolStripMenuItem(s)
                    mi.AutoSize = False
                    mi.Width = Me.Width
                    CompleteMenuBox.Items.AddRange(New ToolStripItem() {mi})
                Next

                ' Screen position of the box's top-left corner, moved 2 pixels left and down to 2
                ' pixels above the box's bottom edge, so the menu opens just under the box.
                Dim p As Point = Me.PointToScreen(Point.Empty)
                p.X -= 2
                p.Y += (Me.Height - 2)
                Dim x As Integer = Me.Left
                Dim y As Integer = Me.Top
                Dim popHeight As Integer = 17
                ' Height is 17 plus 13 for each item after the first, capped at six items: 3 items
                ' give 17 + 26 = 43, and six or more give 82.
                If CompleteMenuBox.Items.Count > 6 Then
                    popHeight += (5 * 13)
                Else
                    popHeight += (CompleteMenuBox.Items.Count - 1) * 13
                End If

                CompleteMenuBox.SetBounds(x, y, Me.Width, popHeight)
                CompleteMenuBox.AutoSize = False
                CompleteMenuBox.Width = Me.Width
                ' A new menu starts with no suggestion chosen, so the next Down picks item 0 and
                ' the next Up picks the last item.
                selectedItemIndex = -1

                CompleteMenuBox.Show(p)
            Else
                CompleteMenuBox.Items.Clear()

                For Each s As String In AutoCompleteItems
                    Dim mi As New ToolStripMenuItem(s)
                    mi.AutoSize = False
                    mi.Width = Me.Width
                    CompleteMenuBox.Items.AddRange(New ToolStripItem() {mi})
                Next
                ' The refill case uses 24 plus 19 for each item after the first, e.g. 3 items give
                ' 62.
                Dim popHeight As Integer = 24 + ((CompleteMenuBox.Items.Count - 1) * 19)

                CompleteMenuBox.Size = New System.Drawing.Size(Me.Width, popHeight)
                CompleteMenuBox.AutoSize = False
                selectedItemIndex = -1
            End If

        Catch ex As Exception
            SupportPlugins.Instance.Log(ex.Message, Logging.LogSeverity.Error)
        End Try
    End Sub

    Private Sub CompleteMenuBox_Opened(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Marks the menu as open, then gives focus back to the text box once the menu is shown.
        IsCompleteMenuBoxShow = True
        Me.BringToFront()
        CompleteMenuBox.SendToBack()
        Me.Focus()
    End Sub

    Sub CompleteMenuBoxClose()
        Try
            ' The menu is closed and disposed, not hidden, so the next show takes the rebuild
            ' branch and builds a new instance.
            CompleteMenuBox.AutoClose = True
            CompleteMenuBox.Close()
            CompleteMenuBox.Dispose()
        Catch ex As Exception
            SupportPlugins.Instance.Log(ex.Message, Logging.LogSeverity.Error)
        End Try
    End Sub
    Private Sub CompleteMenuBox_Closed(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripDropDownClosedEventArgs)
        ' Clearing the flag sends the next CompleteMenuBoxShow down the rebuild branch.
        IsCompleteMenuBoxShow = False
    End Sub

#End Region

End Class
