''' <summary>
''' Dialog for editing a SQL Server connection string in either the '.net' or the 'ado' style.
''' Execute loads the incoming string into the form's controls with FillData, shows the dialog
''' modally and, on OK, rebuilds the string in the style named by builderparam. The controls are the
''' only state shared between parsing and building, so FillData must run before
''' BuildConnectionString. ConvertConStr runs that same pair on a hidden form to translate between
''' styles. The server and database drop-downs fill themselves when opened, and OK tests the
''' connection before closing.
''' </summary>
Public Class frmConnectionStringBuilder
    Implements ISettingBuilder

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Splits on ';' and then only on the first '=', so a value that contains '=' stays whole. Keys
    ''' match in any case, and the aliases of both styles share one slot, so a later duplicate
    ''' overwrites an earlier one. Unrecognised pairs are kept verbatim in txtAddParam so they
    ''' survive the round trip. For example, 'Server=a;UID=u;App=x' gives server a, user u and extra
    ''' text 'App=x'.
    ''' </summary>
    Private Sub FillData(ByVal value As String, ByVal builderparam As String)
        Dim ht As New Hashtable
        For Each strPart As String In value.Split(";"c)
            Dim parts() As String
            parts = strPart.Split(New Char() {"="c}, 2)
            Select Case parts(0).ToLower
                Case "data source", "server"
                    ht("Server") = parts(1)
                Case "database", "initial catalog"
                    ht("DB") = parts(1)
                Case "user id", "uid"
                    ht("User") = parts(1)
                Case "password", "pwd"
                    ht("Pass") = parts(1)
                Case "integrated security", "trusted_connection"
                    ' Only sspi, true or yes, in any case, turn Windows authentication on.
                    If parts(1).ToLower = "sspi" OrElse parts(1).ToLower = "true" OrElse parts(1).ToLower = "yes" Then ht("NT") = True
                Case "driver"
                    ' The ado style writes its driver itself.
                Case Else
                    If txtAddParam.Text <> "" Then txtAddParam.Text &= ";"
                    txtAddParam.Text &= strPart
            End Select
        Next

        boxServer.Text = CStr(ht("Server"))
        boxDB.Text = CStr(ht("DB"))

        ' The user/password panel is enabled only when Windows authentication is off.
        If ht("NT") = Nothing OrElse Not ht("NT") Then
            chkNT.Checked = False
            pnlUserPass.Enabled = True
        Else
            chkNT.Checked = True
            pnlUserPass.Enabled = False
        End If
        txtUser.Text = CStr(ht("User"))
        txtPass.Text = CStr(ht("Pass"))

    End Sub

    Public Function Execute(ByVal Instance As String, ByVal setting As System.Xml.XmlElement, ByVal value As String, ByVal builderparam As String) As String Implements ISettingBuilder.Execute
        FillData(value, builderparam)
        ' Any result other than OK, such as cancelling or closing the dialog, returns Nothing.
        If Me.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Return BuildConnectionString(builderparam)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Appends the parts in a fixed order: driver (ado only), server, database, authentication,
    ''' then the extra parameters. For example, style 'ado' with server S, database D and Windows
    ''' authentication gives 'driver={SQL Server};Server=S;Database=D;Trusted_Connection=Yes'.
    ''' </summary>
    Private Function BuildConnectionString(ByVal style As String, Optional ByVal UseMasterDB As Boolean = False) As String
        Dim strConn As String
        Dim strDB As String

        strConn = ""
        If style.ToLower = "ado" Then
            strConn &= "driver={SQL Server};"
        End If
        Select Case style.ToLower
            Case ".net"
                strConn &= "Data Source=" & boxServer.Text & ";"
            Case "ado"
                strConn &= "Server=" & boxServer.Text & ";"
        End Select
        strDB = "master"
        ' UseMasterDB replaces the chosen database with master, so the server can be reached
        ' before a database has been picked.
        If Not UseMasterDB Then strDB = boxDB.Text
        Select Case style.ToLower
            Case ".net"
                strConn &= "Initial Catalog=" & strDB & ";"
            Case "ado"
                strConn &= "Database=" & strDB & ";"
        End Select
        If chkNT.Checked Then
            Select Case style.ToLower
                Case ".net"
                    strConn &= "Integrated Security=SSPI"
                Case "ado"
                    strConn &= "Trusted_Connection=Yes"
            End Select
        Else
            Select Case style.ToLower
                Case ".net"
                    strConn &= "User Id=" & txtUser.Text & ";Password=" & txtPass.Text
                Case "ado"
                    strConn &= "UID=" & txtUser.Text & ";PWD=" & txtPass.Text
            End Select
        End If

        ' The authentication part has no trailing ';', so the separator is added here only when
        ' extra parameters follow.
        If txtAddParam.Text <> "" Then
            strConn &= ";" & txtAddParam.Text
        End If
        Return strConn
    End Function

    Private Sub chkNT_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkNT.CheckedChanged
        pnlUserPass.Enabled = Not chkNT.Checked
    End Sub

    Private Sub ListSqlServers(ByVal box As ComboBox)
        box.Items.Clear()

        Try
            Me.Cursor = Cursors.WaitCursor
            Dim oApp As New SQLDMO.Application
            Dim servers As SQLDMO.NameList

            ' Servers are discovered through the SQL-DMO COM library. Any exception is swallowed,
            ' and the list keeps whatever was added before it.
            servers = oApp.ListAvailableSQLServers
            For Each server As String In servers
                box.Items.Add(server)
            Next
        Catch ex As Exception
        End Try
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub ListDatabases(ByVal box As ComboBox)
        Dim rs As IDataReader = Nothing
        Dim cn As IDbConnection
        Dim cm As IDbCommand

        box.Items.Clear()
        Try
            Me.Cursor = Cursors.WaitCursor
            ' Connects to master with the current server and credentials, so databases can be
            ' listed before one is chosen.
            cn = New System.Data.SqlClient.SqlConnection(BuildConnectionString(".net", True))
            cn.Open()

            cm = cn.CreateCommand()
            cm.CommandText = "select * from sysdatabases"
            Try
                rs = cm.ExecuteReader
                Do While rs.Read
                    box.Items.Add(rs("name"))
                Loop
            Finally
                If Not rs Is Nothing Then rs.Close()
                cn.Close()
            End Try
        Catch ex As Exception
        End Try
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub boxServer_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles boxServer.DropDown
        ListSqlServers(boxServer)
    End Sub

    Private Sub boxDB_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles boxDB.DropDown
        ListDatabases(boxDB)
    End Sub

    ''' <summary>
    ''' OK closes the dialog on success; on failure, answering No sets None to keep it open. btnOK
    ''' carries no DialogResult: Mono closes a modal form as soon as it is set, before this check.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            Dim cn As IDbConnection

            ' Opens and closes a test connection. With chkVerifyMasterOnly checked, only the
            ' server and credentials are tested, against master.
            cn = New System.Data.SqlClient.SqlConnection(BuildConnectionString(".net", chkVerifyMasterOnly.Checked))
            cn.Open()
            cn.Close()
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Catch ex As Exception
            If MsgBox(String.Format("Chyba připojení k databázi. Přejete si pokračovat?" & vbCrLf & vbCrLf & "Detail chyby:" & vbCrLf & "{0}", ex.Message), MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.Yes Then
                Me.DialogResult = Windows.Forms.DialogResult.OK
            Else
                Me.DialogResult = Windows.Forms.DialogResult.None
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The form is never shown here. Parsing accepts the keys of both styles, and the output is
    ''' rebuilt in style_to.
    ''' </summary>
    Public Shared Function ConvertConStr(ByVal strCon As String, ByVal style_from As String, ByVal style_to As String) As String
        Dim frm As New frmConnectionStringBuilder

        frm.FillData(strCon, style_from)
        Return frm.BuildConnectionString(style_to)
    End Function
End Class
