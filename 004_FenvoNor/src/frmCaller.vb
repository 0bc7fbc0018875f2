Public Class frmCaller

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private settings As AthenaSettings

    ''' <summary>
    ''' An empty array adds a new caller, a one-element array edits that caller. Returns True when
    ''' the store was changed.
    ''' </summary>
    Public Function Execute(ByVal settings As AthenaSettings, ByVal callers() As String) As Boolean
        Me.settings = settings
        Dim old As String = Nothing
        If callers.Length = 1 Then
            old = callers(0)
            txtCaller.Text = old
            txtInstance.Text = settings.FindInstance(old)
        End If
        If Me.ShowDialog() <> DialogResult.OK Then Return False

        ' A renamed caller leaves its old name.
        If Not (old Is Nothing) AndAlso old <> txtCaller.Text Then settings.DeleteCaller(old)
        settings.RegisterCaller(txtCaller.Text, txtInstance.Text)
        Return True
    End Function

    Private Sub btnSelectInstance_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelectInstance.Click
        Dim f As New frmSelectInstanceFromList()
        Dim inst As String = f.Execute(settings.ListInstances())
        If Not (inst Is Nothing) Then txtInstance.Text = inst
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' A caller needs a name and an instance; otherwise the dialog stays open. btnOK carries no
        ' DialogResult: Mono closes a modal form as soon as it is set, before this check.
        If txtCaller.Text = "" OrElse txtInstance.Text = "" Then
            Me.DialogResult = DialogResult.None
        Else
            Me.DialogResult = DialogResult.OK
        End If
    End Sub
End Class
