' Shared UI and connection helpers. InitConnector points a SOAP client at a URL read through the
' SupportPlugins singleton. FillListView and FillListItem fill a ListView by reading, through
' reflection, the property path stored in each column header's Tag. In virtual mode, the rows are
' kept in an ArrayList in the ListView's Tag, and a RetrieveVirtualItem handler fills each row on
' demand. The combo key handlers allow typing only at the end of the text, and only while the
' result is a prefix of one of the given strings.
Imports System
Imports System.Net
Imports System.Windows.Forms
Imports System.IO
Imports System.Reflection

Imports System.Web.Services.Protocols
Imports Logging

Namespace BaseUtils

Public Class Utils

    ''' <summary>
    ''' Inicializace connectoru
    ''' </summary>
    ''' <param name="connector"></param>
    ''' <param name="caller"></param>
    Public Shared Function InitConnector(ByVal connector As SoapHttpClientProtocol, ByVal caller As Object, ByVal setting As String) As Boolean
        Dim url As String
        ' With no settings reader registered, the method returns False without logging anything.
        If SupportPlugins.Instance.SettingsReaderPlugin IsNot Nothing Then
            Try
                ' A failed read is logged at Warning level as the message, then the stack trace,
                ' then a note tagged with caller.ToString, so caller must not be Nothing.
                url = SupportPlugins.Instance.ReadSetting(setting)
            Catch e As Exception
                SupportPlugins.Instance.Log(e.Message, LogSeverity.Warning)
                SupportPlugins.Instance.Log(e.StackTrace, LogSeverity.Warning)
                SupportPlugins.Instance.Log("Nezdařilo se načíst SOAPUrl, není možné inicializovat connector.", caller.ToString, LogSeverity.Warning)
                Return False
            End Try
            If String.IsNullOrEmpty(url) Then
                SupportPlugins.Instance.Log("SOAPUrl je prázdný, není možné inicializovat connector.", caller.ToString, LogSeverity.Warning)
                Return False
            End If
            connector.Url = url
            ' Uses the current user's default credentials, and gives the connector a new cookie
            ' container so cookies are kept across its calls.
            connector.Credentials = CredentialCache.DefaultCredentials
            connector.CookieContainer = New System.Net.CookieContainer
            Return True
        End If
        Return False

    End Function


    ''' <summary>
    ''' Doplní data z objektu obj do polozky listview item dle parametru Tag u headerů v listview.
    ''' </summary>
    ''' <param name="lst">list view</param>
    ''' <param name="item">list view item</param>
    ''' <param name="obj">objekt</param>
    ''' <remarks></remarks>
    Public Shared Sub FillListItem(ByVal lst As ListView, ByVal item As ListViewItem, ByVal obj As Object)
        ' Tag keeps the source object, so the row's object can be recovered from the item later.
        item.Tag = obj
        For Each ch As ColumnHeader In lst.Columns
            Dim tobj As Object = obj
            ' The Tag holds a property path with an optional format prefix: "{0:d}Order.Date"
            ' gives format "{0:d}" (IndexOf("}") is 4, so 5 chars) and path "Order.Date"; an empty
            ' or Nothing Tag makes Chars(0) throw.
            Dim path As String = CType(ch.Tag, String)
            Dim format As String = "{0}"
            If path.Chars(0) = "{"c Then
                format = path.Substring(0, path.IndexOf("}") + 1)
                path = path.Substring(format.Length)
            End If

            ' Each dotted segment is read with reflection; an unknown property name or a Nothing
            ' value partway along the path throws.
            For Each prpName As String In path.Split("."c)
                tobj = tobj.GetType.GetProperty(prpName).GetValue(tobj, Nothing)
            Next

            ' Line feeds become spaces so that multi-line values stay on one row.
            Dim str As String = String.Format(format, tobj).Replace(vbLf, " ")
            ' Column 0 sets the item text and every other column appends a subitem in column
            ' order, so the item must start with no subitems.
            If ch.Index = 0 Then
                item.Text = str
            Else
                item.SubItems.Add(str)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Called for each row the list needs; the row's object is read by index from the ArrayList
    ''' that FillListView stored in Tag.
    ''' </summary>
    Private Shared Sub ListView_RetrieveVirtualItem(ByVal sender As Object, ByVal e As System.Windows.Forms.RetrieveVirtualItemEventArgs)
        If e.Item Is Nothing Then e.Item = New ListViewItem
        Dim lst As ListView = DirectCast(sender, ListView)
        Dim ca As ArrayList = DirectCast(lst.Tag, ArrayList)
        FillListItem(lst, e.Item, ca(e.ItemIndex))
    End Sub

    ''' <summary>
    ''' Vyplni list view daty z kolekce col podle nastavení sloupců v listview.
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub FillListView(ByVal lst As ListView, ByVal col As System.Collections.ICollection)
        ' Removed first so repeated calls never attach the handler twice; removing a handler that
        ' is not attached does nothing.
        RemoveHandler lst.RetrieveVirtualItem, AddressOf ListView_RetrieveVirtualItem
        If lst.VirtualMode = False Then
            ' BeginUpdate and EndUpdate stop repainting while the items are cleared and rebuilt.
            lst.BeginUpdate()
            lst.Items.Clear()
            For Each obj As Object In col
                Dim item As New ListViewItem
                lst.Items.Add(item)
                FillListItem(lst, item, obj)
            Next
            lst.EndUpdate()
        Else
            ' Only taken when the caller has already switched the list to virtual mode; the
            ' collection is copied, so 3 objects give VirtualListSize 3, and rows 0 to 2 are
            ' filled only when shown.
            Dim al As New ArrayList(col)
            lst.Tag = al
            lst.VirtualMode = True
            lst.VirtualListSize = al.Count()
            AddHandler lst.RetrieveVirtualItem, AddressOf ListView_RetrieveVirtualItem
        End If
    End Sub

    Public Shared Function CreateAutoCompleteCustomSource(ByVal list As List(Of String)) As AutoCompleteStringCollection
        Dim cols As New AutoCompleteStringCollection
        cols.AddRange(list.ToArray)
        Return cols
    End Function

    ''' <summary>
    ''' Only keys that keep the edit at the end of the text pass. Text "abc" with the caret at 1 and
    ''' key X gives 1 &lt;&gt; 3, so it is suppressed. With the caret at 3, Delete is suppressed
    ''' because the start is not 0.
    ''' </summary>
    Public Shared Sub Cmb_KeyDown(ByRef e As System.Windows.Forms.KeyEventArgs, ByVal cmb As ComboBox)
        If (cmb.SelectionStart + cmb.SelectionLength) <> cmb.Text.Length And Not IsNavigator(e.KeyCode) Then
            e.SuppressKeyPress = True
        ElseIf cmb.SelectionStart <> 0 And e.KeyCode = Keys.Delete Then
            e.SuppressKeyPress = True
        End If
    End Sub

    ''' <summary>
    ''' Same rule as the ComboBox overload, applied to the ctlComboButton control.
    ''' </summary>
    Public Shared Sub Cmb_KeyDown(ByRef e As System.Windows.Forms.KeyEventArgs, ByVal cmbb As ctlComboButton)
        If (cmbb.SelectionStart + cmbb.SelectionLength) <> cmbb.Text.Length And Not IsNavigator(e.KeyCode) Then
            e.SuppressKeyPress = True
        ElseIf cmbb.SelectionStart <> 0 And e.KeyCode = Keys.Delete Then
            e.SuppressKeyPress = True
        End If
    End Sub

    Public Shared Sub Cmb_KeyPressed(ByVal e As System.Windows.Forms.KeyPressEventArgs, ByVal cmb As ComboBox, ByVal items As List(Of String))
        Dim text As String = ""
        ' The candidate text is the text without its selected tail plus the typed char: with
        ' "apple" held and "ple" selected, typing p gives "app".
        text = cmb.Text.Substring(0, cmb.Text.Length - cmb.SelectionLength) + e.KeyChar
        For Each str As String In items
            ' The prefix match ignores case; a single matching entry accepts the key.
            If str.ToLower.StartsWith(text.ToLower) Then Exit Sub
        Next
        ' Control characters such as Backspace are never blocked, even when nothing matches.
        If Not Char.IsControl(e.KeyChar) Then e.Handled = True
    End Sub

    Public Shared Sub Cmb_KeyPressed(ByVal e As System.Windows.Forms.KeyPressEventArgs, ByVal cmbb As ctlComboButton, ByVal items As List(Of String))
        Dim text As String = ""
        ' Same prefix rule as the ComboBox overload.
        text = cmbb.Text.Substring(0, cmbb.Text.Length - cmbb.SelectionLength) + e.KeyChar
        For Each str As String In items
            If str.ToLower.StartsWith(text.ToLower) Then Exit Sub
        Next
        If Not Char.IsControl(e.KeyChar) Then e.Handled = True
    End Sub

    Private Shared Function IsNavigator(ByVal key As Keys) As Boolean
        ' Only Home, End, Left and Right count as navigation; Or on Booleans gives the same result
        ' as OrElse here.
        Return (key = Keys.Home Or key = Keys.End Or key = Keys.Left Or key = Keys.Right)
    End Function

#Region " File Utils "

    Public Shared Function GetAsmDirectory() As String
        ' Returns the folder of the file this assembly was loaded from.
        Return Path.GetDirectoryName(Assembly.GetExecutingAssembly.Location)
    End Function

#End Region

End Class
End Namespace
