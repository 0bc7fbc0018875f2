Imports SyraLia
Imports SyraLia.BaseUtils

''' <summary>
''' 003's own jobs that need no host: ctlTextDate's date rules, ccTextBoxAutoComplete's history
''' file and Utils.FillListItem.
''' </summary>
Public Class FrameworkControlsTests

    Private Shared Function Today() As String
        Return Date.Today.ToString("d.M.yyyy")
    End Function

    <Fact>
    Public Sub TextDate_RulesForPastFutureTodayAndEmpty()
        Dim ctl As New ctlTextDate()
        Dim msg As String = Nothing

        ctl.DateText = ""
        Assert.True(ctl.CheckAndBuildDate(msg))
        Assert.Equal(New DateTime(1900, 1, 1), ctl.MyDate)
        ctl.EnableEmpty = False
        Assert.False(ctl.CheckAndBuildDate(msg))

        ctl.DateText = "31.2.2024"
        Assert.False(ctl.CheckAndBuildDate(msg))
        Assert.Equal("Datum nemá správný formát.", msg)

        ctl.DateText = Date.Today.AddDays(-3).ToString("d.M.yyyy")
        Assert.True(ctl.CheckAndBuildDate(msg))
        ctl.EnableDownToday = False
        Assert.False(ctl.CheckAndBuildDate(msg))

        ctl.DateText = Date.Today.AddDays(3).ToString("d.M.yyyy")
        Assert.True(ctl.CheckAndBuildDate(msg))
        ctl.EnableUpToday = False
        Assert.False(ctl.CheckAndBuildDate(msg))

        ' Today passes while EnableToDay is set and is refused, with its message, once it is not.
        ctl.DateText = Today()
        msg = Nothing
        Assert.True(ctl.CheckAndBuildDate(msg))
        Assert.Null(msg)
        ctl.EnableToDay = False
        Assert.False(ctl.CheckAndBuildDate(msg))
        Assert.Equal("Není povoleno zadat dnešní datum.", msg)
    End Sub

    <Fact>
    Public Sub TextDate_EmptyMarkerLeavesTheText()
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("cs-CZ")
        Dim ctl As New ctlTextDate()
        ctl.MyDate = New DateTime(2024, 3, 5)
        Assert.Equal("05.03.2024", ctl.DateText)
        ctl.MyDate = New DateTime(1900, 1, 1)
        Assert.Equal("05.03.2024", ctl.DateText)
        Assert.Equal(New DateTime(1900, 1, 1), ctl.MyDate)
    End Sub

    <Fact>
    Public Sub TextBoxAutoComplete_HistoryFileCountsAndDeletes()
        Dim dir As String = Path.Combine(Path.GetTempPath(), "ac" & Guid.NewGuid().ToString("N"))
        Dim tb As New ccTextBoxAutoComplete()
        tb.AutoCompleteFileDirectory = dir
        tb.TextBoxName = "Spis"
        tb.LoadTextBoxAutoCompleteItems()
        tb.Text = "alfa"
        tb.AddTextBoxAutoCompleteItems()
        tb.AddTextBoxAutoCompleteItems()
        tb.Text = "beta"
        tb.AddTextBoxAutoCompleteItems()

        Dim file As String = Path.Combine(dir, "SyraLiaTextBoxAutoComplete.xml")
        Dim doc As New Xml.XmlDocument()
        doc.Load(file)
        Dim box As Xml.XmlNode = doc.SelectSingleNode("TextBoxes/TextBox[@key='Spis']")
        Assert.Equal("1", box.SelectSingleNode("Item[@value='alfa']").Attributes("count").Value)
        Assert.Equal("0", box.SelectSingleNode("Item[@value='beta']").Attributes("count").Value)

        tb.DeleteTextBoxAutoCompleteItem("alfa")
        doc.Load(file)
        Assert.Null(doc.SelectSingleNode("TextBoxes/TextBox[@key='Spis']/Item[@value='alfa']"))
        Directory.Delete(dir, True)
    End Sub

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
        lst.Columns.Add(New ColumnHeader() With {.Tag = "Number"})
        lst.Columns.Add(New ColumnHeader() With {.Tag = "{0:yyyy-MM-dd}Customer.Created"})
        lst.Columns.Add(New ColumnHeader() With {.Tag = "Customer.Name"})
        Dim o As New Order() With {.Number = 7, .Customer = New Customer() With {.Name = "Novák" & vbLf & "Jan", .Created = New DateTime(2020, 1, 2)}}
        Dim item As New ListViewItem()
        BaseUtils.Utils.FillListItem(lst, item, o)
        Assert.Same(o, item.Tag)
        Assert.Equal("7", item.Text)
        Assert.Equal("2020-01-02", item.SubItems(1).Text)
        Assert.Equal("Novák Jan", item.SubItems(2).Text)
    End Sub

End Class
