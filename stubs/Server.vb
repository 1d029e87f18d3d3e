' Stand-in for SelravioWebServer.Server of the maker's library, which can't be had: a small
' file server that answers GET requests for the files under the physical path, over HTTP and,
' when the certificate is found, over HTTPS.
Public Class Server

    Private ReadOnly port As Integer
    Private ReadOnly virtualPath As String
    Private ReadOnly physicalPath As String
    Private ReadOnly sslPort As Integer
    Private ReadOnly certificateHashOrSerial As String
    Private certificate As X509Certificate2
    Private httpListener As TcpListener
    Private sslListener As TcpListener

    Public Sub New(port As Integer, virtualPath As String, physicalPath As String, sslPort As Integer, certificateHashOrSerial As String)
        Me.port = port
        Me.virtualPath = virtualPath
        Me.physicalPath = physicalPath
        Me.sslPort = sslPort
        Me.certificateHashOrSerial = certificateHashOrSerial
    End Sub

    Public Shared Function CertificateExists(hashOrSerial As String) As Boolean
        Return CertificateCreator.Find(hashOrSerial) IsNot Nothing
    End Function

    Public ReadOnly Property RootUrl As String
        Get
            Return "http://localhost:" & port & virtualPath
        End Get
    End Property

    Public ReadOnly Property RootUrlSSL As String
        Get
            If sslListener Is Nothing Then Return ""
            Return "https://localhost:" & sslPort & virtualPath
        End Get
    End Property

    ''' <summary>
    ''' Listens on the HTTP port, and on the SSL port when the certificate is found. A port that
    ''' can't be opened throws.
    ''' </summary>
    Public Sub Start()
        httpListener = Listen(port, False)
        If certificateHashOrSerial <> "" Then certificate = CertificateCreator.Find(certificateHashOrSerial)
        If certificate IsNot Nothing Then sslListener = Listen(sslPort, True)
    End Sub

    Public Sub [Stop]()
        If httpListener IsNot Nothing Then httpListener.Stop()
        If sslListener IsNot Nothing Then sslListener.Stop()
    End Sub

    Private Function Listen(onPort As Integer, secure As Boolean) As TcpListener
        Dim listener As New TcpListener(IPAddress.Any, onPort)
        listener.Start()
        Dim accepting As New Threading.Thread(Sub() Accept(listener, secure))
        accepting.IsBackground = True
        accepting.Start()
        Return listener
    End Function

    Private Sub Accept(listener As TcpListener, secure As Boolean)
        Try
            Do
                Dim client = listener.AcceptTcpClient()
                Threading.ThreadPool.QueueUserWorkItem(Sub() Answer(client, secure))
            Loop
        Catch ex As SocketException
            ' the listener was stopped
        Catch ex As ObjectDisposedException
        End Try
    End Sub

    Private Sub Answer(client As TcpClient, secure As Boolean)
        Try
            Using client
                Dim stream As Stream = client.GetStream()
                If secure Then
                    Dim ssl As New Security.SslStream(stream)
                    ssl.AuthenticateAsServer(certificate)
                    stream = ssl
                End If
                Dim reader As New StreamReader(stream)
                Dim request = Split(reader.ReadLine(), " ")
                Do While reader.ReadLine() <> ""
                Loop
                Dim file = MapPath(request(1))
                Dim head As String, body As Byte()
                If file Is Nothing Then
                    body = Text.Encoding.UTF8.GetBytes("404 Not Found")
                    head = "HTTP/1.1 404 Not Found" & vbCrLf & "Content-Type: text/plain" & vbCrLf
                Else
                    body = IO.File.ReadAllBytes(file)
                    head = "HTTP/1.1 200 OK" & vbCrLf & "Content-Type: " & Web.MimeMapping.GetMimeMapping(file) & vbCrLf
                End If
                head &= "Content-Length: " & body.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf
                Dim headBytes = Text.Encoding.ASCII.GetBytes(head)
                stream.Write(headBytes, 0, headBytes.Length)
                stream.Write(body, 0, body.Length)
                stream.Close()
            End Using
        Catch ex As Exception
            ' a client that hung up or failed the handshake gets no answer
        End Try
    End Sub

    ''' <summary>
    ''' The file that a URL under the virtual path names, a folder's index.html or default.htm;
    ''' Nothing when there is none.
    ''' </summary>
    Private Function MapPath(url As String) As String
        Dim urlPath = Uri.UnescapeDataString(Split(url, "?")(0))
        Dim root = virtualPath.TrimEnd("/"c)
        If Not (urlPath & "/").StartsWith(root & "/", StringComparison.OrdinalIgnoreCase) Then Return Nothing
        Dim local = Path.Combine(physicalPath, urlPath.Substring(root.Length).TrimStart("/"c))
        If IO.File.Exists(local) Then Return local
        For Each index In {"index.html", "default.htm"}
            If IO.File.Exists(Path.Combine(local, index)) Then Return Path.Combine(local, index)
        Next
        Return Nothing
    End Function

End Class
