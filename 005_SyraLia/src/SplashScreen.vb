Imports System.Reflection

Partial Public NotInheritable Class SplashScreen

    Public Property Status() As String
        Get
            Return Me.lblStatus.Text
        End Get
        Set(ByVal value As String)
            Me.lblStatus.Text = value
            ' Refresh repaints the label at once, so the new text shows even while the UI thread
            ' is busy loading.
            Me.lblStatus.Refresh()
        End Set
    End Property

    Private Sub SplashScreen_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        'Set up the dialog text at runtime according to the application's assembly information.  

        If My.Application.Info.Title <> "" Then
            ApplicationTitle.Text = My.Application.Info.Title
        Else
            ApplicationTitle.Text = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If

        Version.Text = System.String.Format("Version {0}", My.Application.Info.Version.ToString)

        Copyright.Text = My.Application.Info.Copyright
    End Sub
End Class
