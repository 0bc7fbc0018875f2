' A user control for editing logging settings, for viewing the log file in a modal dialog and for
' opening the log folder in Explorer. A master checkbox (chb_PouzivatLogovani) gates the other
' settings controls. Each JeAktivni…/JeActivni… setter stores its own flag and enables its control
' only while the master box is checked. NastavAktivituPouzivatLogovani reapplies those stored
' flags whenever the master box changes. Init sets every flag to True during construction.
Imports System.Windows.Forms
Imports SyraLia.SupportPlugins

Public Class ctlLogAdminView

    ''' <summary>
    ''' Builds the full path from the directory and file name only while JmenoSouboruCelaCesta is
    ''' empty. Once that path is set, later changes to AdresarCelaCesta or JmenoSouboru have no
    ''' effect here.
    ''' </summary>
    Private Sub btn_ZobrazitLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ZobrazitLog.Click
        Try
            If String.IsNullOrEmpty(JmenoSouboruCelaCesta) Then
                ' For example, "C:\Logs" with "app.log" gives "C:\Logs\app.log". Path.Combine
                ' throws on a null part, and that exception lands in the Catch below.
                JmenoSouboruCelaCesta = IO.Path.Combine(AdresarCelaCesta, JmenoSouboru)
            End If

            If System.IO.File.Exists(JmenoSouboruCelaCesta) Then
                Dim myform As New frmViewLog(JmenoSouboruCelaCesta)
                myform.ShowDialog()
            Else
                MessageBox.Show(String.Format("Soubor '{0}' nebyl nalezen!", JmenoSouboruCelaCesta), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Catch ex As Exception
            ' The user sees only a generic message, while the exception text and stack trace go to
            ' Instance.Log.
            MessageBox.Show(String.Format("Bohužel došlo k neočekávané výjimce"))

            Instance.Log(String.Format("Došlo k neočekávané chybě: {0} {1}", ex.Message, ex.StackTrace), Logging.LogSeverity.Error)
        End Try
    End Sub
    Private _AdresarCelaCesta As String
    Private _JmenoSouboru As String
    ''' <summary>
    ''' Caches the combined path after the first click on the view button.
    ''' </summary>
    Private _JmenoSouboruCelaCesta As String

    Property AdresarCelaCesta() As String
        Get
            Return _AdresarCelaCesta
        End Get

        Set(value As String)
            _AdresarCelaCesta = value
        End Set
    End Property

    Property JmenoSouboru() As String
        Get
            Return _JmenoSouboru
        End Get
        Set(value As String)
            _JmenoSouboru = value
        End Set
    End Property

    Property JmenoSouboruCelaCesta() As String
        Get
            Return _JmenoSouboruCelaCesta
        End Get
        Set(value As String)
            _JmenoSouboruCelaCesta = value
        End Set
    End Property

    Private Sub btn_OpenLogDirectory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OpenLogDirectory.Click
        Try
            ' With windir "C:\Windows" and AdresarCelaCesta "C:\Logs", this starts
            ' "C:\Windows\explorer.exe" with the arguments "/n,C:\Logs", which opens a new
            ' Explorer window at that folder.
            Dim StartPath As String = String.Format("{0}\explorer.exe", Environment.GetEnvironmentVariable("windir"))
            Dim info As New ProcessStartInfo(StartPath)
            info.Arguments = ("/n," + AdresarCelaCesta)
            Process.Start(info)
        Catch ex As Exception
            MessageBox.Show(String.Format("Bohužel došlo k neočekávané výjimce: {0} {1}", ex.Message, ex.StackTrace))

            Instance.Log(String.Format("Došlo k neočekávané chybě: {0} {1}", ex.Message, ex.StackTrace), Logging.LogSeverity.Error)
        End Try
    End Sub


    ''' <summary>
    ''' Each element must convert to Logging.LogSeverity, or the loop throws. Values of 0 or below
    ''' are skipped. The list is not cleared first, so each assignment appends to the existing
    ''' items.
    ''' </summary>
    WriteOnly Property LogSeverityArray() As Array
        Set(value As Array)
            For Each severity As Logging.LogSeverity In value
                If (severity > 0) Then
                    cmb_LogSeverity.Items.Add(severity)
                End If
            Next
        End Set
    End Property
    Property LogSeveritySelect() As Logging.LogSeverity
        Get
            ' When nothing is selected, SelectedItem is Nothing, and CType then yields the enum's
            ' zero value.
            Return CType(cmb_LogSeverity.SelectedItem, Logging.LogSeverity)
        End Get
        Set(value As Logging.LogSeverity)
            cmb_LogSeverity.SelectedItem = value
        End Set
    End Property

    Public Property PouzitLogovani() As Boolean
        Get
            Return chb_PouzivatLogovani.Checked
        End Get
        Set(value As Boolean)
            chb_PouzivatLogovani.Checked = value
            ' CheckedChanged fires only when the value actually changes, so the explicit call also
            ' refreshes child states when the same value is assigned again.
            NastavAktivituPouzivatLogovani(value)
        End Set
    End Property

    Public Property PouzitLogovaniSoapu() As Boolean
        Get
            Return chb_LogSOAP.Checked
        End Get
        Set(value As Boolean)
            chb_LogSOAP.Checked = value
        End Set
    End Property

    Public Property PouzitLogovaniFrankStroje() As Boolean
        Get
            Return chb_LogFrankovaciStroj.Checked
        End Get
        Set(value As Boolean)
            chb_LogFrankovaciStroj.Checked = value
        End Set
    End Property

    Public Property PocetLogSouboru() As Integer
        Get
            ' NumericUpDown.Value is Decimal, and Convert.ToInt32 rounds to the nearest even
            ' number, so 2.5 becomes 2.
            Return Convert.ToInt32(ntb_PocetLogSouboru.Value)
        End Get
        Set(value As Integer)
            ' A value outside the control's Minimum–Maximum range raises
            ' ArgumentOutOfRangeException.
            ntb_PocetLogSouboru.Value = value
        End Set
    End Property

    Public Property MaxVelikostSouboruLogu() As Integer
        Get
            Return Convert.ToInt32(ntb_MaximumLog.Value)
        End Get
        Set(value As Integer)
            ntb_MaximumLog.Value = value
        End Set
    End Property

    ''' <summary>
    ''' Only the master checkbox is touched here, with no stored flag, and the child controls are
    ''' not re-evaluated.
    ''' </summary>
    Public Property JeAktivniPouzitLogovani() As Boolean
        Get
            Return chb_PouzivatLogovani.Enabled
        End Get
        Set(value As Boolean)
            chb_PouzivatLogovani.Enabled = value
        End Set
    End Property

    Private fIsActiveLogovaniSoap As Boolean
    ''' <summary>
    ''' The getter reports the control's real state. For example, a setter value of True while the
    ''' master box is unchecked reads back as False, yet the stored flag restores it when logging is
    ''' switched on.
    ''' </summary>
    Public Property JeActivniLogovaniSoap() As Boolean
        Get
            Return chb_LogSOAP.Enabled
        End Get
        Set(value As Boolean)
            chb_LogSOAP.Enabled = value AndAlso chb_PouzivatLogovani.Checked
            fIsActiveLogovaniSoap = value
        End Set
    End Property

    Private fIsActiveLogovaniFrankStroje As Boolean
    Public Property JeActivniLogovaniFrankStroje() As Boolean
        Get
            Return chb_LogFrankovaciStroj.Enabled
        End Get
        Set(value As Boolean)
            ' Unlike the other settings, this checkbox is also hidden when its flag is False.
            chb_LogFrankovaciStroj.Visible = value
            chb_LogFrankovaciStroj.Enabled = value AndAlso chb_PouzivatLogovani.Checked
            fIsActiveLogovaniFrankStroje = value
        End Set
    End Property

    Private fIsActiveLogSeverity As Boolean
    Public Property JeAktivniLogSeverity() As Boolean
        Get
            Return cmb_LogSeverity.Enabled
        End Get
        Set(value As Boolean)
            cmb_LogSeverity.Enabled = value AndAlso chb_PouzivatLogovani.Checked
            fIsActiveLogSeverity = value
        End Set
    End Property

    Private fIsActiveCountFile As Boolean
    Public Property JeAktivniPocetSouboru() As Boolean
        Get
            Return ntb_PocetLogSouboru.Enabled
        End Get
        Set(value As Boolean)
            ntb_PocetLogSouboru.Enabled = value AndAlso chb_PouzivatLogovani.Checked
            fIsActiveCountFile = value
        End Set
    End Property
    Private fIsActiveMaxSize As Boolean
    Public Property JeAktivniMaximalniVelikost() As Boolean
        Get
            Return ntb_MaximumLog.Enabled
        End Get
        Set(value As Boolean)
            ntb_MaximumLog.Enabled = value AndAlso chb_PouzivatLogovani.Checked
            fIsActiveMaxSize = value
        End Set
    End Property

    Private Sub chb_PouzivatLogovani_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chb_PouzivatLogovani.CheckedChanged
        NastavAktivituPouzivatLogovani(chb_PouzivatLogovani.Checked)
    End Sub


    ''' <summary>
    ''' Init runs after InitializeComponent because it sets properties on designer-created controls.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Init()
    End Sub


    ''' <summary>
    ''' The master box is enabled first. Each child's Enabled then depends on the master's Checked
    ''' state at that moment, but its flag is stored regardless.
    ''' </summary>
    Private Sub Init()
        JeAktivniPouzitLogovani = True
        JeActivniLogovaniSoap = True
        JeActivniLogovaniFrankStroje = True
        JeAktivniLogSeverity = True
        JeAktivniPocetSouboru = True
        JeAktivniMaximalniVelikost = True
    End Sub
    ''' <summary>
    ''' When logging is on, each child control returns to its stored flag. When it is off, every
    ''' child is disabled, but the flags stay unchanged for the next time it is switched on.
    ''' </summary>
    Private Sub NastavAktivituPouzivatLogovani(ByVal PouzivatLogovani As Boolean)
        If PouzivatLogovani Then
            chb_LogSOAP.Enabled = fIsActiveLogovaniSoap
            chb_LogFrankovaciStroj.Enabled = fIsActiveLogovaniFrankStroje
            cmb_LogSeverity.Enabled = fIsActiveLogSeverity
            ntb_PocetLogSouboru.Enabled = fIsActiveCountFile
            ntb_MaximumLog.Enabled = fIsActiveMaxSize
            Return

        End If
        chb_LogSOAP.Enabled = False
        chb_LogFrankovaciStroj.Enabled = False
        cmb_LogSeverity.Enabled = False
        ntb_PocetLogSouboru.Enabled = False
        ntb_MaximumLog.Enabled = False
    End Sub
End Class
