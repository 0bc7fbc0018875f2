' Provides a date entry control made of a text box for a day.month.year date and a button that
' opens frmDate as a calendar popup. BuildDate parses the typed text into fDate.
' CheckAndBuildDate, which returns a message, and the Leave handler, which shows a message box,
' then test fDate against today under the EnableToDay, EnableUpToday and EnableDownToday flags.
' When empty is allowed, empty text or the word "není" stands for 1 Jan 1900. The popup limits its
' calendar by the same flags, and on a pick it fills fDate and the text and raises
' evGetNextUsrCtl.
Imports System.Windows.Forms
Imports System.ComponentModel
Public Class ctlTextDate

    Private fDate As DateTime = New DateTime
    ''' <summary>
    ''' A date written d.M.yyyy as either string counts as empty, so MyDate leaves the
    ''' text box alone for default DateTime and 1 Jan 1900.
    ''' </summary>
    Private fNullValue() As String = New String() {"1.1.1900", "1.1.0001"}

    Private fEnableEmpty As Boolean = True
    Private fEnableUpToDay As Boolean = True
    Private fEnableDownToDay As Boolean = True
    Private fEnableToDay As Boolean = True


    ''' <summary>
    ''' When True, leaving the control runs the message-box validation and sends focus back to the
    ''' text box if the validation fails.
    ''' </summary>
    Private fCheckAndDateBuild_Leave As Boolean = True

    ''' <summary>
    ''' Raised after a date is picked in the calendar popup, with this control as the argument.
    ''' </summary>
    Public Event evGetNextUsrCtl(ByVal usrCtl As UserControl)

    <Browsable(True), Category("Appearance")> _
    Public Property CheckAndDateBuild_Leave() As Boolean
        Get
            Return fCheckAndDateBuild_Leave
        End Get
        Set(ByVal value As Boolean)
            fCheckAndDateBuild_Leave = value
        End Set
    End Property

    <Browsable(True), Category("Appearance")> _
    Public Property CalendarTabStop() As Boolean
        Get
            Return btDate.TabStop
        End Get
        Set(ByVal value As Boolean)
            btDate.TabStop = value
        End Set
    End Property

    <Browsable(True), Category("Appearance")> _
    Public Property EnableToDay() As Boolean
        Get
            Return fEnableToDay
        End Get
        Set(ByVal value As Boolean)
            fEnableToDay = value
        End Set
    End Property

    <Browsable(True), Category("Appearance")> _
    Public Property EnableUpToday() As Boolean
        Get
            Return fEnableUpToDay
        End Get
        Set(ByVal value As Boolean)
            fEnableUpToDay = value
        End Set
    End Property

    <Browsable(True), Category("Appearance")> _
    Public Property EnableDownToday() As Boolean
        Get
            Return fEnableDownToDay
        End Get
        Set(ByVal value As Boolean)
            fEnableDownToDay = value
        End Set
    End Property

    <Browsable(True), Category("Appearance")> _
    Public Property EnableEmpty() As Boolean
        Get
            Return fEnableEmpty
        End Get
        Set(ByVal value As Boolean)
            fEnableEmpty = value
        End Set
    End Property

    Public Property MyDate() As DateTime
        Get
            Return fDate
        End Get
        Set(ByVal value As DateTime)
            ' The stored date is always replaced, and only the text is kept as it was for the
            ' empty values. For example, New DateTime formats invariantly as 1.1.0001, which
            ' matches the list, so txDate keeps its previous text.
            fDate = value
            Dim isNull As Boolean = False
            For i As Integer = 0 To fNullValue.Length - 1
                Dim fDates() As String = {value.ToString("d.M.yyyy", Globalization.CultureInfo.InvariantCulture)}
                For j As Integer = 0 To fDates.Length - 1
                    If fDates(j) = fNullValue(i) Then
                        isNull = True
                    End If
                Next
            Next
            If Not isNull Then
                ' Uses the current culture's short date form, so the text can differ from the
                ' d.M.yyyy form used for the empty check.
                txDate.Text = value.ToShortDateString
            End If
        End Set
    End Property

    Public Property DateText() As String
        Get
            Return txDate.Text.Replace("/", ".")
        End Get
        Set(ByVal value As String)
            txDate.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Validates the typed text and sets fDate, returning False with Message filled on the first
    ''' rule that fails; Message is left untouched on success. The order is the empty check, the
    ''' parse, then three comparisons against today's midnight. With EnableDownToday False,
    ''' yesterday's date fails with the "older than today" text.
    ''' </summary>
    Public Function CheckAndBuildDate(ByRef Message As String) As Boolean
        ' Empty text is accepted only with EnableEmpty; otherwise it falls through to the "not
        ' entered" message in the Else branch.
        If fEnableEmpty And String.IsNullOrEmpty(txDate.Text) Then
            fDate = New DateTime(1900, 1, 1)
            Return True
        End If
        If Not String.IsNullOrEmpty(txDate.Text) Then

            Try
                BuildDate(txDate.Text)
            Catch ex As Exception
                Message = "Datum nemá správný formát."
                Return False
            End Try

            ' Built from year, month and day so the time of day is dropped, which lets the
            ' equal-to-today check match a parsed date, since that also has midnight time.
            Dim todayDate As New DateTime(Date.Now.Year, Date.Now.Month, Date.Now.Day)
            If Not fEnableDownToDay And fDate < todayDate Then
                Message = "Není povoleno zadat datum starší dnešního dne."
                Return False
            End If
            If Not fEnableUpToDay And fDate > todayDate Then
                Message = "Není povoleno zadat datum novější dnešního dne."
                Return False
            End If
            If Not fEnableToDay And fDate = todayDate Then
                Message = "Není povoleno zadat dnešní datum."
                Return False
            End If
            Return True
        Else
            Message = "Datum není zadán."
            Return False
        End If
    End Function

    Public Sub SelectAll()
        txDate.SelectAll()
    End Sub

    Private Sub btDate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btDate.Click
        Dim frm As New frmDate
        frm.StartPosition = FormStartPosition.Manual

        ' Places the popup just below the control, a few pixels right of the text box.
        Dim Point As Point = txDate.PointToScreen(txDate.Location)
        Point.Y += Me.Height + 7
        Point.X += 4
        If Not String.IsNullOrEmpty(txDate.Text) Then
            Try
                ' Text that can't be parsed is ignored, and the calendar opens at its own default
                ' date.
                frm.Calendar.SetDate(GetDate(txDate.Text))
            Catch ex As Exception

            End Try
        End If

        frm.Location = Point


        ' The upper bound is today when today is allowed, otherwise yesterday; when later dates
        ' are allowed, no maximum is set here.
        If Not EnableUpToday Then
            If EnableToDay Then
                frm.Calendar.MaxDate = Date.Now
            Else
                frm.Calendar.MaxDate = Date.Now.AddDays(-1)
            End If
        End If

        ' Reset to 1 Jan 1900 each time, then raised to today or tomorrow when earlier dates are
        ' forbidden.
        frm.Calendar.MinDate = New Date(1900, 1, 1)

        If Not EnableDownToday Then
            If EnableToDay Then
                frm.Calendar.MinDate = Date.Now
            Else
                frm.Calendar.MinDate = Date.Now.AddDays(1)
            End If
        End If

        frm.ShowDialog(Me)

        If frm.DialogResult = Windows.Forms.DialogResult.OK Then
            ' Only an OK result, which frmDate sets when a date is chosen, copies the date back;
            ' Cancel leaves fDate and the text as they were.
            fDate = frm.MyDate
            txDate.Text = fDate.ToShortDateString
            RaiseEvent evGetNextUsrCtl(Me)
        End If
        frm.Dispose()
    End Sub

    Private Sub ctlTextDate_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
        If fCheckAndDateBuild_Leave Then
            If Not CheckAndBuildDateWithMsg(txDate.Text) Then
                txDate.Focus()
                txDate.SelectAll()
            End If
        End If
    End Sub


    ''' <summary>
    ''' Applies the same rules in the same order as CheckAndBuildDate, but reports each failure in a
    ''' message box instead of through a ByRef string.
    ''' </summary>
    Private Function CheckAndBuildDateWithMsg(ByVal Text As String) As Boolean
        If fEnableEmpty And String.IsNullOrEmpty(Text) Then
            fDate = New DateTime(1900, 1, 1)
            Return True
        End If
        If Not String.IsNullOrEmpty(Text) Then

            Try
                BuildDate(Text)
            Catch ex As Exception
                MsgBox("Datum nemá správný formát.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Upozornění")
                Return False
            End Try

            Dim todayDate As New DateTime(Date.Now.Year, Date.Now.Month, Date.Now.Day)
            If Not fEnableDownToDay And fDate < todayDate Then
                MsgBox("Není povoleno zadat datum starší dnešního dne.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Upozornění")
                Return False
            End If
            If Not fEnableUpToDay And fDate > todayDate Then
                MsgBox("Není povoleno zadat datum novější dnešního dne.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Upozornění")
                Return False
            End If
            If Not fEnableToDay And fDate = todayDate Then
                MsgBox("Není povoleno zadat dnešní datum.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Upozornění")
                Return False
            End If

            Return True
        Else
            MsgBox("Datum není zadán.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Upozornění")
            Return False
        End If
    End Function


    ''' <summary>
    ''' Accepts day.month.year or day/month/year. For example, 5.3.2024 becomes 5/3/2024, splits
    ''' into 5, 3 and 2024, and yields 5 March 2024. Fewer than three parts, non-numbers or an
    ''' impossible day throw an exception, which the callers report as a format error.
    ''' </summary>
    Private Sub BuildDate(ByVal Text As String)
        If Text.ToLower.Trim.Equals("není") Then
            fDate = New DateTime(1900, 1, 1)
            Exit Sub
        End If

        Text = Text.Replace(".", "/")
        Dim rg As New System.Text.RegularExpressions.Regex("/")


        Dim s() As String = rg.Split(Text)

        fDate = New DateTime(Integer.Parse(s(2)), Integer.Parse(s(1)), Integer.Parse(s(0)))
    End Sub

    ''' <summary>
    ''' Parses the same way as BuildDate but without the "není" case, and returns the date instead
    ''' of storing it; used to preset the popup calendar.
    ''' </summary>
    Private Function GetDate(ByVal Text As String) As DateTime
        Text = Text.Replace(".", "/")

        Dim rg As New System.Text.RegularExpressions.Regex("/")

        Dim s() As String = rg.Split(Text)

        Return New DateTime(Integer.Parse(s(2)), Integer.Parse(s(1)), Integer.Parse(s(0)))
    End Function

    'key events

    <Browsable(True), Category("Key")> _
    Public Event KeyDown_TextBox(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)


    ''' <summary>
    ''' Passes the text box's key presses on to the host, with the text box as sender.
    ''' </summary>
    Private Sub txDate_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txDate.KeyDown
        RaiseEvent KeyDown_TextBox(sender, e)
    End Sub


End Class
