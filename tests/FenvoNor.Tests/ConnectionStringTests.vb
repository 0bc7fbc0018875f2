Imports FenvoNor
Imports System.Diagnostics
Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' Tests connection-string conversion between the ".net" and "ado" styles, and runs
''' frmConnectionStringBuilder against a server process started under mono on a free loopback port.
''' </summary>
Public Class ConnectionStringTests

    <Fact>
    Public Sub NetStringConvertsToAdoAndBack()
        Dim net As String = "Data Source=srv;Initial Catalog=db;User Id=u;Password=a=b;Connect Timeout=5"
        Dim ado As String = frmConnectionStringBuilder.ConvertConStr(net, ".net", "ado")
        ' Data Source, Initial Catalog, User Id and Password map to Server, Database, UID and PWD,
        ' and an unknown key such as Connect Timeout is carried over unchanged.
        Assert.Equal("driver={SQL Server};Server=srv;Database=db;UID=u;PWD=a=b;Connect Timeout=5", ado)
        ' Converting to the same style leaves the string unchanged.
        Assert.Equal(ado, frmConnectionStringBuilder.ConvertConStr(ado, "ado", "ado"))
        Assert.Equal(net, frmConnectionStringBuilder.ConvertConStr(ado, "ado", ".net"))

        ' NT login: the ODBC driver of the ado style is asked for it by its own keyword.
        Dim netNT As String = "Data Source=srv;Initial Catalog=db;Integrated Security=SSPI"
        Dim adoNT As String = frmConnectionStringBuilder.ConvertConStr(netNT, ".net", "ado")
        ' Integrated Security=SSPI becomes Trusted_Connection=Yes, and the reverse conversion
        ' restores it.
        Assert.Equal("driver={SQL Server};Server=srv;Database=db;Trusted_Connection=Yes", adoNT)
        Assert.Equal(netNT, frmConnectionStringBuilder.ConvertConStr(adoNT, "ado", ".net"))
    End Sub

    <Fact>
    Public Sub BuilderListsServerAndDatabasesAndTestsConnection()
        ' Port 0 lets the OS choose a free port; the listener is stopped so the server process can
        ' bind it.
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim port As Integer = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Dim data As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(data)
        File.WriteAllText(Path.Combine(data, "users.txt"), "sa=heslo" & vbLf)
        Dim exe As String = Path.Combine(Path.GetDirectoryName(New Uri(GetType(ConnectionStringTests).Assembly.CodeBase).LocalPath), "SqlServerStandIn.exe")
        Dim psi As New ProcessStartInfo("mono", String.Format("""{0}"" {1} ""{2}"" Athena Skenovna", exe, port, data))
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        Dim p As Process = Process.Start(psi)
        Try
            ' Blocks until the process writes its first output line, and only then does the test
            ' go on to use it.
            p.StandardOutput.ReadLine()
            ' SQLDMO.Application.PortVariable names the environment variable that is given the
            ' port for the form's server and database lists.
            Environment.SetEnvironmentVariable(SQLDMO.Application.PortVariable, port.ToString())

            Dim f As New frmConnectionStringBuilder()
            Dim servers, dbs As New List(Of String)
            AddHandler f.Shown, Sub()
                                    ' OnDropDown is protected, so reflection raises the drop-down
                                    ' as a user click would, and the lists are read from the boxes
                                    ' afterwards.
                                    Dim dropDown As Reflection.MethodInfo = GetType(ComboBox).GetMethod("OnDropDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                                    dropDown.Invoke(f.boxServer, New Object() {EventArgs.Empty})
                                    servers.AddRange(f.boxServer.Items.Cast(Of String)())
                                    f.boxServer.Text = servers(0)
                                    dropDown.Invoke(f.boxDB, New Object() {EventArgs.Empty})
                                    dbs.AddRange(f.boxDB.Items.Cast(Of String)())
                                    f.boxDB.Text = "Athena"
                                    f.chkVerifyMasterOnly.Checked = False
                                    f.btnOK.PerformClick()
                                End Sub
            ' The login passed in ends up in the result, after the chosen Data Source and Initial
            ' Catalog.
            Dim result As String = f.Execute("inst", Nothing, "User Id=sa;Password=heslo", ".net")

            ' The server is listed as "address,port", the form Data Source also takes.
            Assert.Equal(New String() {"127.0.0.1," & port}, servers.ToArray())
            Assert.Equal(New String() {"master", "Athena", "Skenovna"}, dbs.ToArray())
            Assert.Equal("Data Source=127.0.0.1," & port & ";Initial Catalog=Athena;User Id=sa;Password=heslo", result)
        Finally
            ' Kill comes before WaitForExit, so the data folder is no longer in use when it is
            ' deleted.
            p.Kill()
            p.WaitForExit()
            Directory.Delete(data, True)
        End Try
    End Sub
End Class
