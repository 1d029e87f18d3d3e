<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives frmMain as the program does. The tests share the registry key and the ports, so they
''' run one at a time, each from a registry without the key.
''' </summary>
Public Class FormTests

    ''' <summary>
    ''' frmMain keeps its settings under this key; the constructor removes its parent tree so each
    ''' test starts with no stored settings.
    ''' </summary>
    Private Const KeyPath As String = "Software\Selravio\WebServer"

    Public Sub New()
        ' Passing False makes DeleteSubKeyTree do nothing when the key is absent. The machine hive
        ' is cleared only when elevated, because only then does RegistryValueHKLM_and_HKCU write
        ' there.
        Registry.CurrentUser.DeleteSubKeyTree("Software\Selravio", False)
        If PlainHelper.IsElevated Then Registry.LocalMachine.DeleteSubKeyTree("Software\Selravio", False)
        ' This accepts any server certificate for the whole process, so that Fetch can reach HTTPS
        ' roots served with the self-signed localhost certificate.
        ServicePointManager.ServerCertificateValidationCallback = Function() True
    End Sub

    Private Shared Function OpenForm() As frmMain
        Dim form As New frmMain()
        ' Show raises Load, and DoEvents runs the queued messages, so the defaults and the
        ' certificate are in place before a test reads them.
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    Private Shared Function Stored(name As String) As Object
        ' Only the current user's hive is read. If frmMain never created the key, OpenSubKey
        ' returns Nothing and this throws.
        Return Registry.CurrentUser.OpenSubKey(KeyPath).GetValue(name)
    End Function

    Private Shared Function FreePort() As Integer
        ' Port 0 lets the system pick a free port, and stopping the listener releases it for the
        ' server to take.
        Dim listener As New Sockets.TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        FreePort = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
    End Function

    ''' <summary>The status code and the body of a GET.</summary>
    Private Shared Function Fetch(url As String) As String
        Dim response As HttpWebResponse
        Try
            ' GetResponse throws a WebException for error statuses such as 404. The filter catches
            ' only those that carry a response, so a missing file still yields "404 404 Not
            ' Found", while failures without any response propagate.
            response = WebRequest.Create(url).GetResponse()
        Catch ex As WebException When ex.Response IsNot Nothing
            response = ex.Response
        End Try
        Using reader As New IO.StreamReader(response.GetResponseStream())
            Return CInt(response.StatusCode) & " " & reader.ReadToEnd()
        End Using
    End Function

    Private Shared Function ServedThumbprint(port As Integer) As String
        ' The validation callback accepts the self-signed certificate so the handshake completes,
        ' and its thumbprint can then be compared with the form's cert box.
        Using client As New Sockets.TcpClient("localhost", port), ssl As New Security.SslStream(client.GetStream(), False, Function() True)
            ssl.AuthenticateAsClient("localhost")
            Return New Security.Cryptography.X509Certificates.X509Certificate2(ssl.RemoteCertificate).Thumbprint
        End Using
    End Function

    <Fact>
    Public Sub FirstStartStoresTheDefaults()
        Using form = OpenForm()
            Assert.Equal({"8088", "443", "/"}, {form.tbxPort.Text, form.sslp.Text, form.tbxVirtPath.Text})
            ' Ports are expected back as Integers, because SetValue stores an Integer as a number,
            ' while the virtual path stays a string.
            Assert.Equal({8088, 443, "/"}, {Stored("Port"), Stored("SSLPort"), Stored("VirtualPath")})
        End Using
    End Sub

    <Fact>
    Public Sub LoadKeepsAFoundCertificateAndReplacesAMissingOne()
        Dim first As String
        Using form = OpenForm()
            first = form.cert.Text
            Assert.NotEqual("", first)
            Assert.Equal(first, Stored("SSLCertificate"))
            Assert.True(Server.CertificateExists(first))
        End Using
        Using form = OpenForm()
            Assert.Equal(first, form.cert.Text)
        End Using

        ' The stored thumbprint is overwritten in both hives with a value the test expects Load to
        ' find no certificate for, so Load must make and store a new one.
        Registry.CurrentUser.OpenSubKey(KeyPath, True).SetValue("SSLCertificate", "0123")
        If PlainHelper.IsElevated Then Registry.LocalMachine.OpenSubKey(KeyPath, True).SetValue("SSLCertificate", "0123")
        Using form = OpenForm()
            Assert.NotEqual("0123", form.cert.Text)
            Assert.NotEqual(first, form.cert.Text)
            Assert.Equal(form.cert.Text, Stored("SSLCertificate"))
            Assert.True(Server.CertificateExists(form.cert.Text))
        End Using
    End Sub

    <Fact>
    Public Sub TypedSettingsAreSavedAndShownAgain()
        Dim folder = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "wwwroot-settings")).FullName
        ' The root path is expected with backslashes wherever the form stores or shows it, so the
        ' temporary folder's slashes are turned into backslashes here.
        Dim backslashed = Replace(folder, "/", "\")
        Using form = OpenForm()
            form.tbxPort.Text = "18090"
            form.sslp.Text = "18453"
            form.tbxAppPath.Text = folder
            form.tbxVirtPath.Text = "\app"
            ' a port that is no number is left for Validating and not stored
            form.tbxPort.Text = "abc"
            Assert.Equal({"abc", 18090}, {form.tbxPort.Text, Stored("Port")})
            form.tbxPort.Text = "18090"
            ' leaving the boxes saves the SSL port, which has no TextChanged handler
            form.ValidateChildren()
        End Using
        Dim hives = {Registry.CurrentUser}
        If PlainHelper.IsElevated Then hives = {Registry.CurrentUser, Registry.LocalMachine}
        For Each hive In hives
            Dim key = hive.OpenSubKey(KeyPath)
            ' The virtual path was typed as "\app" and is expected back as "/app".
            Assert.Equal({18090, 18453, backslashed, "/app"}, {key.GetValue("Port"), key.GetValue("SSLPort"), key.GetValue("RootPath"), key.GetValue("VirtualPath")})
        Next
        Using form = OpenForm()
            Assert.Equal({"18090", "18453", backslashed, "/app"}, {form.tbxPort.Text, form.sslp.Text, form.tbxAppPath.Text, form.tbxVirtPath.Text})
        End Using
    End Sub

    <Fact>
    Public Sub StartServesTheRootFolderOverHttpAndHttpsAndStopEndsIt()
        Dim folder = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "wwwroot-serve")).FullName
        IO.File.WriteAllText(IO.Path.Combine(folder, "index.html"), "<p>index</p>")
        IO.File.WriteAllText(IO.Path.Combine(folder, "second.txt"), "second")
        Dim port = FreePort(), sslPort = FreePort()
        Using form = OpenForm()
            form.tbxAppPath.Text = folder
            form.tbxVirtPath.Text = "/site"
            ' Under Option Strict Off, the Integer port converts implicitly to the Text string.
            form.tbxPort.Text = port
            form.sslp.Text = sslPort
            form.ValidateChildren()
            form.BtnStart.PerformClick()

            Assert.Equal("http://localhost:" & port & "/site", form.LinkLabel1.Text)
            Assert.Equal("https://localhost:" & sslPort & "/site", form.LinkLabel2.Text)
            For Each root In {form.LinkLabel1.Text, form.LinkLabel2.Text}
                ' The virtual path "/site" has no trailing slash; MapPath maps "/site/" to the
                ' folder itself and then serves its index.html.
                Assert.Equal("200 <p>index</p>", Fetch(root & "/"))
                Assert.Equal("200 second", Fetch(root & "/second.txt"))
                Assert.StartsWith("404 ", Fetch(root & "/missing.txt"))
            Next
            ' A path outside the virtual path makes MapPath return Nothing, so the answer is 404
            ' even though the file exists.
            Assert.StartsWith("404 ", Fetch("http://localhost:" & port & "/second.txt"))

            form.btnStop.PerformClick()
            ' Once both listeners are stopped, connecting to the HTTP port is refused.
            Assert.Throws(Of Sockets.SocketException)(Sub() Call (New Sockets.TcpClient()).Connect("localhost", port))
        End Using
    End Sub

    <Fact>
    Public Sub ChooseMakesANewCertificateAndATypedOneIsServed()
        Dim sslPort = FreePort()
        Using form = OpenForm()
            Dim first = form.cert.Text
            form.tbxAppPath.Text = IO.Path.GetTempPath()
            form.tbxPort.Text = FreePort()
            form.sslp.Text = sslPort
            form.ValidateChildren()

            ' the picker is Windows' own and fails under Mono, so Choose makes a new certificate
            form.choose.PerformClick()
            Dim chosen = form.cert.Text
            Assert.NotEqual(first, chosen)
            Assert.Equal(chosen, Stored("SSLCertificate"))
            ' The test expects the SSL port to serve the new certificate right after Choose,
            ' without Start being clicked.
            Assert.Equal(chosen, ServedThumbprint(sslPort))

            form.cert.Text = first
            form.BtnStart.PerformClick()
            ' Start looks the typed thumbprint up through CertificateCreator.Find, which checks
            ' the kept .pfx files first, so the first certificate is served again, private key
            ' included.
            Assert.Equal(first, ServedThumbprint(sslPort))
            form.btnStop.PerformClick()
        End Using
    End Sub

End Class
