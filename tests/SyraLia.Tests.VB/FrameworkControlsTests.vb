Imports SyraLia
Imports SyraLia.BaseUtils

''' <summary>
''' 003's own jobs that need no host: ctlTextDate's date rules, ccTextBoxAutoComplete's history
''' file, Utils.FillListItem, and the log admin view with its log viewer.
''' </summary>
Public Class FrameworkControlsTests

    ''' <summary>
    ''' Writes today's date in the same day.month.year pattern, without leading zeros, that the
    ''' other dates in the rules test use, so the control always parses one format.
    ''' </summary>
    Private Shared Function Today() As String
        Return Date.Today.ToString("d.M.yyyy")
    End Function

    <Fact>
    Public Sub TextDate_RulesForPastFutureTodayAndEmpty()
        ' Each rule is switched off in turn on this one control and never switched back on, so
        ' later checks run with the earlier restrictions still in force; the future date, for
        ' example, is checked with EnableEmpty and EnableDownToday already False, which does not
        ' matter because it is neither empty nor past.
        Dim ctl As New ctlTextDate()
        Dim msg As String = Nothing

        ' While empty input is allowed, an empty text passes and MyDate becomes 1.1.1900, the
        ' value these tests treat as the empty marker.
        ctl.DateText = ""
        Assert.True(ctl.CheckAndBuildDate(msg))
        Assert.Equal(New DateTime(1900, 1, 1), ctl.MyDate)
        ctl.EnableEmpty = False
        Assert.False(ctl.CheckAndBuildDate(msg))

        ' 31 February exists in no year, so the text is refused with the format message rather
        ' than by one of the date rules.
        ctl.DateText = "31.2.2024"
        Assert.False(ctl.CheckAndBuildDate(msg))
        Assert.Equal("Datum nemá správný formát.", msg)

        ' Three days back passes until EnableDownToday is cleared, and then the same text fails.
        ctl.DateText = Date.Today.AddDays(-3).ToString("d.M.yyyy")
        Assert.True(ctl.CheckAndBuildDate(msg))
        ctl.EnableDownToday = False
        Assert.False(ctl.CheckAndBuildDate(msg))

        ' Three days ahead passes until EnableUpToday is cleared, and then the same text fails.
        ctl.DateText = Date.Today.AddDays(3).ToString("d.M.yyyy")
        Assert.True(ctl.CheckAndBuildDate(msg))
        ctl.EnableUpToday = False
        Assert.False(ctl.CheckAndBuildDate(msg))

        ' Today passes while EnableToDay is set and is refused, with its message, once it is not.
        ctl.DateText = Today()
        ' The earlier failed checks left text in msg, so it is cleared here; the Null assertion
        ' then holds only if a passing check writes no message.
        msg = Nothing
        Assert.True(ctl.CheckAndBuildDate(msg))
        Assert.Null(msg)
        ctl.EnableToDay = False
        Assert.False(ctl.CheckAndBuildDate(msg))
        Assert.Equal("Není povoleno zadat dnešní datum.", msg)
    End Sub

    <Fact>
    Public Sub TextDate_EmptyMarkerLeavesTheText()
        ' Under the cs-CZ culture MyDate is written back as dd.MM.yyyy with leading zeros, as the
        ' next assertion expects.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("cs-CZ")
        Dim ctl As New ctlTextDate()
        ctl.MyDate = New DateTime(2024, 3, 5)
        Assert.Equal("05.03.2024", ctl.DateText)
        ' Assigning the empty marker keeps the text of the previous date while MyDate reads back
        ' the marker itself.
        ctl.MyDate = New DateTime(1900, 1, 1)
        Assert.Equal("05.03.2024", ctl.DateText)
        Assert.Equal(New DateTime(1900, 1, 1), ctl.MyDate)
    End Sub

    <Fact>
    Public Sub TextBoxAutoComplete_HistoryFileCountsAndDeletes()
        ' A fresh directory for each run keeps history from other runs out of the counts, and it
        ' is deleted at the end.
        Dim dir As String = Path.Combine(Path.GetTempPath(), "ac" & Guid.NewGuid().ToString("N"))
        Dim tb As New ccTextBoxAutoComplete()
        tb.AutoCompleteFileDirectory = dir
        tb.TextBoxName = "Spis"
        ' The history is loaded before anything is added, and the adds below are stored under the
        ' key given by TextBoxName.
        tb.LoadTextBoxAutoCompleteItems()
        tb.Text = "alfa"
        ' "alfa" is added twice and "beta" once, and the file then holds count 1 and count 0, so a
        ' repeat add raises the count by one starting from zero.
        tb.AddTextBoxAutoCompleteItems()
        tb.AddTextBoxAutoCompleteItems()
        tb.Text = "beta"
        tb.AddTextBoxAutoCompleteItems()

        ' The file name is fixed inside the chosen directory, and each TextBoxName becomes the key
        ' attribute of a TextBox element.
        Dim file As String = Path.Combine(dir, "SyraLiaTextBoxAutoComplete.xml")
        Dim doc As New Xml.XmlDocument()
        doc.Load(file)
        Dim box As Xml.XmlNode = doc.SelectSingleNode("TextBoxes/TextBox[@key='Spis']")
        Assert.Equal("1", box.SelectSingleNode("Item[@value='alfa']").Attributes("count").Value)
        Assert.Equal("0", box.SelectSingleNode("Item[@value='beta']").Attributes("count").Value)

        ' The delete is checked by reloading the document from disk, so it must write the file and
        ' not just change memory.
        tb.DeleteTextBoxAutoCompleteItem("alfa")
        doc.Load(file)
        Assert.Null(doc.SelectSingleNode("TextBoxes/TextBox[@key='Spis']/Item[@value='alfa']"))
        Directory.Delete(dir, True)
    End Sub

    <Fact>
    Public Sub LogAdminView_OptionsStayDisabledWhileLoggingIsOff()
        ' A new view has logging off; options the host allows wait for logging to be switched on.
        Dim view As New ctlLogAdminView()
        ' Both setters run while logging is off, and their values are still kept, since turning
        ' logging on at 95 makes both read True without setting them again.
        view.JeActivniLogovaniSoap = True
        view.JeAktivniLogSeverity = True
        Assert.False(view.JeActivniLogovaniSoap)
        Assert.False(view.JeAktivniLogSeverity)
        view.PouzitLogovani = True
        Assert.True(view.JeActivniLogovaniSoap)
        Assert.True(view.JeAktivniLogSeverity)
    End Sub

    <Fact>
    Public Sub LogView_SaveAsNeverOverwritesTheCurrentLog()
        ' The user saves a copy of the shown log, the log grows, then "Uložit jako" picks the log
        ' itself: a warning comes up and the log keeps its new entry.
        Dim dir As String = Path.Combine(Path.GetTempPath(), "log" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Dim log As String = Path.Combine(dir, "SyraLia.log"), copy As String = Path.Combine(dir, "kopie.log")
        File.WriteAllText(log, "první záznam")
        Dim viewer As New frmViewLog(log)
        ' The menu item is read by reflection as a non-public instance property, so the name must
        ' match exactly, diacritics included.
        Dim saveAs = DirectCast(GetType(frmViewLog).GetProperty("UložitJakoToolStripMenuItem", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(viewer), ToolStripMenuItem)
        ' stage drives the script: 0 opens "Uložit jako", 1 saves to the copy, 2 appends to the
        ' log and opens it again, 3 picks the log itself, 4 answers the warning, and after that
        ' the viewer is closed.
        Dim stage As Integer = 0, warning As String = Nothing
        ' After 60 seconds any modal form is cancelled, so a dialog that never matches cannot hang
        ' the run.
        Dim clock As Diagnostics.Stopwatch = Diagnostics.Stopwatch.StartNew()
        ' A Windows Forms timer ticks on the UI thread, so it keeps firing while ShowDialog and
        ' the nested dialogs pump messages.
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick,
            Sub()
                ' The last visible modal form in OpenForms is treated as the one on top.
                Dim top As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Visible AndAlso f.Modal)
                If top Is Nothing Then Return
                If clock.Elapsed.TotalSeconds > 60 Then top.DialogResult = DialogResult.Cancel : Return
                If top Is viewer AndAlso (stage = 0 OrElse stage = 2) Then
                    If stage = 2 Then File.AppendAllText(log, " druhý záznam")
                    stage += 1
                    ' BeginInvoke queues the click, so the save dialog opens after this tick
                    ' handler has returned, not inside it.
                    viewer.BeginInvoke(New Action(AddressOf saveAs.PerformClick))
                ElseIf top IsNot viewer AndAlso (stage = 1 OrElse stage = 3) Then
                    ' The save dialog: its file name box holds the shown file's name.
                    Dim name As Control = FindComboBox(top, Path.GetFileName(If(stage = 1, log, copy)))
                    ' The dialog may not have filled in its controls yet, and a later tick tries
                    ' again.
                    If name Is Nothing Then Return
                    name.Text = If(stage = 1, copy, log)
                    stage += 1
                    top.AcceptButton.PerformClick()
                ElseIf stage = 4 Then
                    ' The first form that comes up after the second save is taken to be the
                    ' warning, and its caption is kept. stage advances anyway, so if no warning
                    ' appears, warning stays Nothing and the assertion fails.
                    If top IsNot viewer Then warning = top.Text : top.DialogResult = DialogResult.OK
                    stage += 1
                ElseIf top Is viewer Then
                    ' From stage 5 on, closing the viewer ends ShowDialog and lets the assertions
                    ' run.
                    viewer.Close()
                End If
            End Sub
        timer.Start()
        Try
            viewer.ShowDialog()
        Finally
            timer.Dispose()
        End Try
        Assert.Equal("první záznam", File.ReadAllText(copy))
        Assert.Equal("Upozornění", warning)
        Assert.Equal("první záznam druhý záznam", File.ReadAllText(log))
        Directory.Delete(dir, True)
    End Sub

    ''' <summary>
    ''' Depth-first search through the child controls; it returns the first ComboBox whose text
    ''' equals the given one, or Nothing when none matches.
    ''' </summary>
    Private Shared Function FindComboBox(parent As Control, text As String) As Control
        For Each child As Control In parent.Controls
            If TypeOf child Is ComboBox AndAlso child.Text = text Then Return child
            Dim found As Control = FindComboBox(child, text)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Plain classes for the property paths that FillListItem reads.
    ''' </summary>
    Public Class Customer
        Public Property Name As String
        Public Property Created As DateTime
    End Class

    Public Class Order
        Public Property Number As Integer
        Public Property Customer As Customer
    End Class

    <Fact>
    Public Sub FillListItem_ReadsFormattedPropertyPaths()
        Dim lst As New ListView()
        ' The Tags show three column forms: a property name, a dotted path through a nested
        ' object, and a path with a leading {0:…} format that is applied to the value.
        lst.Columns.Add(New ColumnHeader() With {.Tag = "Number"})
        lst.Columns.Add(New ColumnHeader() With {.Tag = "{0:yyyy-MM-dd}Customer.Created"})
        lst.Columns.Add(New ColumnHeader() With {.Tag = "Customer.Name"})
        ' The name holds a line feed, and the assertion expects it to appear as a space in the
        ' sub-item.
        Dim o As New Order() With {.Number = 7, .Customer = New Customer() With {.Name = "Novák" & vbLf & "Jan", .Created = New DateTime(2020, 1, 2)}}
        Dim item As New ListViewItem()
        BaseUtils.Utils.FillListItem(lst, item, o)
        ' The object goes into Tag, the first column fills item.Text, and the later columns fill
        ' SubItems in column order.
        Assert.Same(o, item.Tag)
        Assert.Equal("7", item.Text)
        Assert.Equal("2020-01-02", item.SubItems(1).Text)
        Assert.Equal("Novák Jan", item.SubItems(2).Text)
    End Sub

End Class
