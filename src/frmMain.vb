' Keeps a web server's settings (HTTP port, SSL port, virtual path, root folder and certificate
' thumbprint) in the registry and starts or stops a Server built from them. Reads try HKCU first,
' then HKLM, then a built-in default, and writes go to both hives through
' PlainHelper.RegistryValueHKLM_and_HKCU. frmMain_Load creates the keys, fills the text boxes and
' finds or creates a certificate while StartingUP is True, so the TextChanged handlers do not
' write back during loading. After that, edits flow from TextChanged and Validating into the
' properties, which persist them, with ChangeLock stopping re-entry. BtnStart_Click builds a
' Server from the property getters, which re-read the registry.
Imports SelravioWebServer

Public Class frmMain

    ''' <summary>
    ''' The running server, or Nothing when stopped; StopServer is the only place it is reset.
    ''' </summary>
    Private httpServer As Server
    ''' <summary>
    ''' True while frmMain_Load fills the text boxes, so the TextChanged handlers skip persisting
    ''' the values being loaded.
    ''' </summary>
    Private StartingUP As Boolean = True
    ''' <summary>
    ''' Set to "true" while a TextChanged handler runs a property setter; the setter assigns the
    ''' same text box, which raises TextChanged again, and the nested call sees the lock and does
    ''' nothing.
    ''' </summary>
    Private ChangeLock As String = ""

    Private _Port As Integer = 8088
    Public Property Port As Integer
        Get
            On Error Resume Next
            ' Reset so an absent HKCU value reads as 0 and triggers the HKLM lookup instead of
            ' reusing the cached number.
            _Port = 0

            _Port = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Selravio\WebServer", False).GetValue("Port")
            If _Port < 1 Then _Port = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Selravio\WebServer", False).GetValue("Port")
            If Err.Number Then _Port = 8088

            ' Reading the property also rewrites the text box, which raises tbxPort_TextChanged.
            tbxPort.Text = _Port
            Return _Port
        End Get
        Set(value As Integer)
            On Error Resume Next
            ' Zero or negative input is stored as 8088, e.g. Port = 0 saves 8088.
            If value < 1 Then value = 8088

            PlainHelper.RegistryValueHKLM_and_HKCU("Software\Selravio\WebServer", "Port", False) = value
            tbxPort.Text = value
            _Port = value
        End Set
    End Property

    Private _SSLPort As Integer = 443
    ''' <summary>
    ''' Same HKCU-then-HKLM read and write-both pattern as Port, with 443 as the default.
    ''' </summary>
    Public Property SSLPort As Integer
        Get
            On Error Resume Next
            _SSLPort = 0

            _SSLPort = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Selravio\WebServer", False).GetValue("SSLPort")
            If _SSLPort < 1 Then _SSLPort = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Selravio\WebServer", False).GetValue("SSLPort")
            If Err.Number Then _SSLPort = 443

            sslp.Text = _SSLPort
            Return _SSLPort
        End Get
        Set(value As Integer)
            On Error Resume Next
            If value < 1 Then value = 443

            PlainHelper.RegistryValueHKLM_and_HKCU("Software\Selravio\WebServer", "SSLPort", False) = value
            sslp.Text = value
            _SSLPort = value
        End Set
    End Property

    Private _virtRoot As String = "/"
    Public Property VirtRoot As String
        Get
            On Error Resume Next
            ' Backslashes become slashes, e.g. a stored "\app" reads as "/app"; a blank HKCU value
            ' falls through to HKLM and then to "/".
            tbxVirtPath.Text = Replace(Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Selravio\WebServer", False).GetValue("VirtualPath"), "\", "/")
            If Trim(tbxVirtPath.Text) = "" Then tbxVirtPath.Text = Replace(Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Selravio\WebServer", False).GetValue("VirtualPath"), "\", "/")
            tbxVirtPath.Text = Replace(tbxVirtPath.Text, "\", "/")
            If tbxVirtPath.Text = "" Then tbxVirtPath.Text = "/"
            _virtRoot = tbxVirtPath.Text
            Return _virtRoot
        End Get
        Set(value As String)
            On Error Resume Next
            value = Replace(value, "\", "/") ' convert to http path
            ' Blank input is ignored, leaving the field, the box and the registry unchanged; the
            ' field keeps the untrimmed text while the registry gets the trimmed one.
            If Trim(value) = "" Then Exit Property
            _virtRoot = value
            tbxVirtPath.Text = value

            PlainHelper.RegistryValueHKLM_and_HKCU("Software\Selravio\WebServer", "VirtualPath", False) = Trim(value)
        End Set
    End Property

    Private _appPath As String = ""
    Public Property AppPath As String
        Get
            On Error Resume Next
            ' Slashes become backslashes for a file path; when both hives are blank the result is
            ' "c:\" but the text box is left empty.
            tbxAppPath.Text = Replace(Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Selravio\WebServer", False).GetValue("RootPath"), "/", "\")
            If Trim(tbxAppPath.Text) = "" Then tbxAppPath.Text = Replace(Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Selravio\WebServer", False).GetValue("RootPath"), "/", "\")
            If Trim(tbxAppPath.Text) <> "" Then _appPath = tbxAppPath.Text Else _appPath = "c:\"
            Return _appPath
        End Get
        Set(value As String)
            On Error Resume Next
            value = Replace(value, "/", "\") ' convert to file path
            ' Blank input is ignored, as in VirtRoot.
            If Trim(value) = "" Then Exit Property
            _appPath = value
            tbxAppPath.Text = value

            PlainHelper.RegistryValueHKLM_and_HKCU("Software\Selravio\WebServer", "RootPath", False) = Trim(value)
        End Set
    End Property

    ''' <summary>
    ''' Thumbprint handed to the Server constructor; set by frmMain_Load, choose_Click and
    ''' cert_TextChanged.
    ''' </summary>
    Private _certificate As String = ""

    Private Sub BtnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnStart.Click
        BtnStart.Enabled = False
        Try
            ' Any previous instance is stopped and dropped before a new one is built with the
            ' current settings.
            StopServer()
            ' Each getter re-reads the registry and rewrites its text box, so the server uses the
            ' saved values.
            httpServer = New Server(Port, VirtRoot, AppPath, SSLPort, _certificate)
            httpServer.Start()
            ' With no root URL the first link stays visible but empty and the SSL link is hidden.
            If Trim(httpServer.RootUrl) <> "" Then
                LinkLabel1.Text = httpServer.RootUrl
                LinkLabel1.Visible = True

                If Trim(httpServer.RootUrlSSL) <> "" Then
                    LinkLabel2.Text = httpServer.RootUrlSSL
                    LinkLabel2.Visible = True
                Else
                    LinkLabel2.Visible = False
                End If
            Else
                LinkLabel1.Text = ""
                LinkLabel1.Visible = True
                LinkLabel2.Visible = False
            End If
            ' HKCU is always written; HKLM only when elevated. A missing key throws here and ends
            ' in the message box.
            Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Selravio\WebServer", True).SetValue("RootUrl", Trim(LinkLabel1.Text))
            If PlainHelper.IsElevated Then Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Selravio\WebServer", True).SetValue("RootUrl", Trim(LinkLabel1.Text))
        Catch ex As Exception
            MessageBox.Show(ex.ToString, "~error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        BtnStart.Enabled = True
    End Sub

    ''' <summary>
    ''' Errors are suppressed; the links are hidden only when there was a server to stop.
    ''' </summary>
    Private Sub StopServer()
        On Error Resume Next
        If Not httpServer Is Nothing Then
            httpServer.Stop()
            httpServer = Nothing
            GC.Collect()
            LinkLabel1.Visible = False
            LinkLabel2.Visible = False
        End If
        Err.Clear()
    End Sub

    Private Sub btnStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStop.Click
        On Error Resume Next
        btnStop.Enabled = False
        StopServer()
        btnStop.Enabled = True
        Err.Clear()
    End Sub

    Private Sub tbxPort_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles tbxPort.Validating
        On Error Resume Next
        ' IsNumeric accepts "80.5", but Integer.TryParse then fails and sets i to 0, which the
        ' setter stores as 8088.
        If Not IsNumeric(tbxPort.Text) Then
            MessageBox.Show("Enter port number")
            e.Cancel = True
        Else : Dim s As String = tbxPort.Text, i As Integer = Port : Integer.TryParse(s, i) : Port = i
        End If
        Err.Clear()
    End Sub

    Private Sub sslp_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles sslp.Validating
        On Error Resume Next
        If Not IsNumeric(sslp.Text) Then
            MessageBox.Show("Enter sslport number")
            e.Cancel = True
        Else : Dim s As String = sslp.Text, i As Integer = SSLPort : Integer.TryParse(s, i) : SSLPort = i
        End If
        Err.Clear()
    End Sub

    Private Sub tbxAppPath_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles tbxAppPath.Validating
        On Error Resume Next
        ' Cancel only keeps focus in the box; AppPath is still assigned below whether or not the
        ' folder exists.
        If Not My.Computer.FileSystem.DirectoryExists(tbxAppPath.Text) Then
            MessageBox.Show("path not found")
            e.Cancel = True
        End If

        AppPath = tbxAppPath.Text
        Err.Clear()
    End Sub

    Private Sub tbxVirtPath_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles tbxVirtPath.Validating
        On Error Resume Next
        ' A blank path is ignored by the VirtRoot setter.
        VirtRoot = tbxVirtPath.Text
        Err.Clear()
    End Sub

    Private Sub LinkLabel1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LinkLabel1.MouseClick
        On Error Resume Next
        ' Opens the URL with the default handler; an empty link raises an error that is
        ' suppressed.
        Process.Start(LinkLabel1.Text)
        Err.Clear()
    End Sub

    Private Sub LinkLabel2_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LinkLabel2.MouseClick
        On Error Resume Next
        Process.Start(LinkLabel2.Text)
        Err.Clear()
    End Sub

    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next

        StartingUP = True
        LinkLabel1.Text = ""
        LinkLabel2.Text = ""
        LinkLabel1.Visible = False
        LinkLabel2.Visible = False
        ' Places c3 as far below c2 as c2 is below c1, e.g. tops 10 and 40 give 70.
        c3.Top = c2.Top + (c2.Top - c1.Top)

        ' HKLM keys are only created when elevated; the HKCU keys below are created in every case.
        If PlainHelper.IsElevated Then
            Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software", True).CreateSubKey("Selravio")
            Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Selravio", True).CreateSubKey("WebServer")
        End If

        Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software", True).CreateSubKey("Selravio")
        Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Selravio", True).CreateSubKey("WebServer")

        ' Trim turns a missing value (Nothing) into "", which the numeric checks further down
        ' clear again.
        tbxPort.Text = Trim(Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Selravio\WebServer", False).GetValue("Port"))
        sslp.Text = Trim(Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Selravio\WebServer", False).GetValue("SSLPort"))

        cert.Text = Trim(Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Selravio\WebServer", False).GetValue("SSLCertificate"))
        ' An HKCU thumbprint whose certificate Server cannot find is erased from HKCU and the box.
        If cert.Text <> "" Then
            If Not Server.CertificateExists(cert.Text) Then
                Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Selravio\WebServer", True).SetValue("SSLCertificate", "")
                cert.Text = ""
            End If
        End If

        ' if not set in hkcu check hklm
        If Trim(cert.Text) = "" Then cert.Text = Trim(Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Selravio\WebServer", False).GetValue("SSLCertificate"))
        ' The HKLM thumbprint gets the same check, but HKLM is only cleared when elevated;
        ' otherwise only the box is emptied.
        If cert.Text <> "" Then
            If Not Server.CertificateExists(cert.Text) Then
                ' remove non existing certificates if elevated
                If PlainHelper.IsElevated Then Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Selravio\WebServer", True).SetValue("SSLCertificate", "")
                cert.Text = ""
            End If
        End If

        If Trim(cert.Text) = "" Then
            ' Err is cleared so a failure in the creation call below can be told apart from
            ' earlier suppressed errors.
            Err.Clear()
            ' create new certificate
            cert.Text = CertificateCreator.Certificate_BySubject(True, "localhost", False, True).Thumbprint
            If Trim(cert.Text) = "" Or Err.Number <> 0 Then
                cert.Text = ""
            Else
                ' A new thumbprint is saved only when Server can find its certificate.
                If Not Server.CertificateExists(cert.Text) Then
                    cert.Text = ""
                Else
                    PlainHelper.RegistryValueHKLM_and_HKCU("Software\Selravio\WebServer", "SSLCertificate", False) = Trim(cert.Text)
                End If
            End If
        End If
        ' A blank result leaves _certificate as it was.
        If Trim(cert.Text) <> "" Then _certificate = cert.Text

        Err.Clear()
        ' If CInt fails inside the If condition, Resume Next continues into the Then branch, which
        ' is why Err.Number is tested there; "abc" is cleared by that test and "-5" by the Else.
        If CInt(tbxPort.Text) > 0 Then
            If Err.Number Then tbxPort.Text = ""
        Else
            tbxPort.Text = ""
        End If

        Err.Clear()
        If CInt(sslp.Text) > 0 Then
            If Err.Number Then sslp.Text = ""
        Else
            sslp.Text = ""
        End If

        ' Only a blank or invalid HKCU port falls back to HKLM, which is validated the same way.
        If Trim(tbxPort.Text) = "" Then tbxPort.Text = Trim(Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Selravio\WebServer", False).GetValue("Port"))

        Err.Clear()
        If CInt(tbxPort.Text) > 0 Then
            If Err.Number Then tbxPort.Text = ""
        Else
            tbxPort.Text = ""
        End If

        Err.Clear()
        ' With neither hive usable, 8088 is shown and written to both hives.
        If tbxPort.Text = "" Then
            tbxPort.Text = "8088"
            PlainHelper.RegistryValueHKLM_and_HKCU("Software\Selravio\WebServer", "Port", False) = CInt(tbxPort.Text)
        End If

        ' Same HKLM fallback and validation for the SSL port, defaulting to 443.
        If Trim(sslp.Text) = "" Then sslp.Text = Trim(Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Selravio\WebServer", False).GetValue("SSLPort"))

        Err.Clear()
        If CInt(sslp.Text) > 0 Then
            If Err.Number Then sslp.Text = ""
        Else
            sslp.Text = ""
        End If

        Err.Clear()
        If sslp.Text = "" Then
            sslp.Text = "443"
            PlainHelper.RegistryValueHKLM_and_HKCU("Software\Selravio\WebServer", "SSLPort", False) = CInt(sslp.Text)
        End If

        ' Root folder chain: HKCU RootPath, HKLM RootPath, then INSTALLDIR under WebServer, PDF
        ' and CSP in turn.
        tbxAppPath.Text = Trim(Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Selravio\WebServer", False).GetValue("RootPath"))
        If Trim(tbxAppPath.Text) = "" Then tbxAppPath.Text = Trim(Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Selravio\WebServer", False).GetValue("RootPath"))

        If Trim(tbxAppPath.Text) = "" Then tbxAppPath.Text = Trim(Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Selravio\WebServer", False).GetValue("INSTALLDIR"))
        If Trim(tbxAppPath.Text) = "" Then
            If Trim(tbxAppPath.Text) = "" Then tbxAppPath.Text = Trim(Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Selravio\PDF", False).GetValue("INSTALLDIR"))

            If Trim(tbxAppPath.Text) = "" Then
                ' For the PDF and CSP install folders "web" is appended and saved, e.g. "C:\Apps"
                ' becomes "C:\Apps\web".
                tbxAppPath.Text = Trim(Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Selravio\CSP", False).GetValue("INSTALLDIR"))
                If tbxAppPath.Text <> "" Then
                    If Strings.Right(tbxAppPath.Text, 1) <> "\" Then tbxAppPath.Text += "\"
                    tbxAppPath.Text += "web"

                    PlainHelper.RegistryValueHKLM_and_HKCU("Software\Selravio\WebServer", "RootPath", False) = Trim(tbxAppPath.Text)
                    ' CreateDirectory does nothing when the folder already exists.
                    IO.Directory.CreateDirectory(tbxAppPath.Text)
                End If
            Else
                If Strings.Right(tbxAppPath.Text, 1) <> "\" Then tbxAppPath.Text += "\"
                tbxAppPath.Text += "web"

                PlainHelper.RegistryValueHKLM_and_HKCU("Software\Selravio\WebServer", "RootPath", False) = Trim(tbxAppPath.Text)
                IO.Directory.CreateDirectory(tbxAppPath.Text)
            End If
        End If

        ' Virtual path from HKCU, then HKLM, with backslashes turned into slashes; "/" is saved
        ' when both are blank.
        tbxVirtPath.Text = Trim(Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Selravio\WebServer", False).GetValue("VirtualPath"))
        tbxVirtPath.Text = Trim(Replace(tbxVirtPath.Text, "\", "/"))
        If Trim(tbxVirtPath.Text) = "" Then tbxVirtPath.Text = Trim(Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Selravio\WebServer", False).GetValue("VirtualPath"))

        tbxVirtPath.Text = Trim(Replace(tbxVirtPath.Text, "\", "/"))
        If Trim(tbxVirtPath.Text) = "" Then
            tbxVirtPath.Text = "/"
            PlainHelper.RegistryValueHKLM_and_HKCU("Software\Selravio\WebServer", "VirtualPath", False) = Trim(tbxVirtPath.Text)
        End If

        ' From here on, text box edits are persisted by the TextChanged handlers.
        StartingUP = False
        Err.Clear()
    End Sub

    Private Sub tbxAppPath_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbxAppPath.TextChanged
        On Error Resume Next
        ' Text is assigned only when there is a slash to replace: assigning it re-raises this
        ' handler, under Mono even when the text stays the same.
        If InStr(tbxAppPath.Text, "/") Then tbxAppPath.Text = Replace(tbxAppPath.Text, "/", "\")
        ' Empty text is not saved, and ChangeLock blocks the call raised by the setter's own
        ' assignment to the box.
        If tbxAppPath.Text <> "" And Not StartingUP And ChangeLock <> "true" Then
            ChangeLock = "true"
            AppPath = tbxAppPath.Text
            ChangeLock = ""
        End If
        Err.Clear()
    End Sub

    Private Sub tbxPort_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbxPort.TextChanged
        On Error Resume Next
        Dim i As Integer = 0
        Err.Clear()
        If Trim(tbxPort.Text) <> "" And Not StartingUP And ChangeLock <> "true" Then
            ChangeLock = "true"

            i = CInt(tbxPort.Text)
            ' This runs on every keystroke, so typing 8088 writes 8, 80, 808 and 8088 in turn.
            ' Non-numeric text is left for tbxPort_Validating to reject, and the setter stores
            ' 8088 for values below 1.
            If Err.Number = 0 Then
                ' Writes the parsed number back, e.g. "0080" becomes "80"; the TextChanged this
                ' raises finds ChangeLock set and returns.
                tbxPort.Text = i
                Port = i
            End If

            ChangeLock = ""
        End If
        Err.Clear()
    End Sub

    Private Sub tbxVirtPath_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbxVirtPath.TextChanged
        On Error Resume Next
        If InStr(tbxVirtPath.Text, "\") Then tbxVirtPath.Text = Replace(tbxVirtPath.Text, "\", "/")
        ' Same guard as the other TextChanged handlers; empty text is not persisted.
        If tbxVirtPath.Text <> "" And Not StartingUP And ChangeLock <> "true" Then
            ChangeLock = "true"
            VirtRoot = tbxVirtPath.Text
            ChangeLock = ""
        End If
        Err.Clear()
    End Sub

    ''' <summary>
    ''' Opens the CurrentUser personal store and shows a single-select picker. Cancelling leaves an
    ''' empty collection, so (0) raises, the error is suppressed, the store is still closed, and
    ''' Nothing is returned.
    ''' </summary>
    Private ReadOnly Property GetCertificate_UI() As Security.Cryptography.X509Certificates.X509Certificate2
        Get
            ' Fehler unterdrücken
            On Error Resume Next

            ' unsere Variablen anlegen
            Dim store As New Security.Cryptography.X509Certificates.X509Store(Security.Cryptography.X509Certificates.StoreName.My, Security.Cryptography.X509Certificates.StoreLocation.CurrentUser)
            Dim cert As Security.Cryptography.X509Certificates.X509Certificate2 = Nothing

            ' Zertifikatspeicher öffnen und lediglich gültige, persönliche Zertifikate auflisten
            store.Open(Security.Cryptography.X509Certificates.OpenFlags.ReadOnly)
            cert = Security.Cryptography.X509Certificates.X509Certificate2UI.SelectFromCollection(store.Certificates, "Select SSL Certificate", "Select a certificate from the following list to be used as SSL certificate", Security.Cryptography.X509Certificates.X509SelectionFlag.SingleSelection)(0)

            store.Close()
            store = Nothing

            Return cert
        End Get
    End Property

    Private ReadOnly Property GetCertificateHash_UI() As String
        Get
            ' Fehler unterdrücken
            On Error Resume Next

            ' When no certificate was picked, .Thumbprint on Nothing raises and the Return is
            ' skipped, so the result is Nothing.
            Return GetCertificate_UI.Thumbprint
        End Get
    End Property

    Private ReadOnly Property GetCertificateSerial_UI() As String
        Get
            ' Fehler unterdrücken
            On Error Resume Next

            Return GetCertificate_UI.SerialNumber
        End Get
    End Property

    ''' <summary>
    ''' Stops the server, takes a picked or newly created certificate, saves it and restarts the
    ''' server.
    ''' </summary>
    Private Sub choose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles choose.Click
        On Error Resume Next

        Dim s As String = ""

        choose.Enabled = False
        btnStop.Enabled = False
        BtnStart.Enabled = False

        btnStop_Click(sender, e)

        ' btnStop_Click re-enables btnStop, so all three buttons are disabled again while the
        ' picker is open.
        choose.Enabled = False
        btnStop.Enabled = False
        BtnStart.Enabled = False

        s = GetCertificateHash_UI
        ' Nothing from a cancelled picker is normalised so the blank test below works.
        If s Is Nothing Then s = ""

        If s = "" Then
            Err.Clear()
            ' create new certificate
            s = CertificateCreator.Certificate_BySubject(True, "localhost", False, True).Thumbprint
            If Err.Number Then s = ""
        End If

        ' set cert in code
        _certificate = s

        ' show cert in gui
        cert.Text = s

        ' save cert to registry if selected
        If s <> "" Then PlainHelper.RegistryValueHKLM_and_HKCU("Software\Selravio\WebServer", "SSLCertificate", False) = s

        ' starting server
        BtnStart_Click(sender, e)

        ' BtnStart_Click re-enables only its own button, so all three are re-enabled here.
        choose.Enabled = True
        btnStop.Enabled = True
        BtnStart.Enabled = True
        Err.Clear()
    End Sub

    Private Sub cert_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cert.TextChanged
        On Error Resume Next
        ' Clearing the box does not clear _certificate; only non-blank text replaces it.
        If Trim(cert.Text) <> "" Then _certificate = Trim(cert.Text)
        Err.Clear()
    End Sub

End Class
