' Stand-in for SelravioWebServer.CertificateCreator of the maker's library, which can't be had:
' makes the self-signed localhost certificate that frmMain asks for, with BouncyCastle, and keeps
' it with its private key as <thumbprint>.pfx under the user's application data (Mono's
' certificate store drops private keys), and in the current user's My store for the picker.
Public Class CertificateCreator

    Friend Shared ReadOnly Property Folder As String
        Get
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Selravio", "WebServer")
        End Get
    End Property

    ''' <summary>
    ''' Every caller asks for a new certificate (createNew True) in the current user's store
    ''' (machineStore False) that is kept (keep True): only that is written.
    ''' </summary>
    Public Shared Function Certificate_BySubject(createNew As Boolean, subject As String, machineStore As Boolean, keep As Boolean) As X509Certificate2
        Dim random As New Org.BouncyCastle.Security.SecureRandom()
        Dim keys As New Org.BouncyCastle.Crypto.Generators.RsaKeyPairGenerator()
        keys.Init(New Org.BouncyCastle.Crypto.KeyGenerationParameters(random, 2048))
        Dim pair = keys.GenerateKeyPair()

        Dim name As New Org.BouncyCastle.Asn1.X509.X509Name("CN=" & subject)
        Dim generator As New Org.BouncyCastle.X509.X509V3CertificateGenerator()
        generator.SetSerialNumber(New Org.BouncyCastle.Math.BigInteger(64, random).Add(Org.BouncyCastle.Math.BigInteger.One))
        generator.SetIssuerDN(name)
        generator.SetSubjectDN(name)
        generator.SetNotBefore(Date.UtcNow.AddDays(-1))
        generator.SetNotAfter(Date.UtcNow.AddYears(5))
        generator.SetPublicKey(pair.Public)
        Dim made = generator.Generate(New Org.BouncyCastle.Crypto.Operators.Asn1SignatureFactory("SHA256WITHRSA", pair.Private, random))

        Dim pkcs12 = New Org.BouncyCastle.Pkcs.Pkcs12StoreBuilder().Build()
        pkcs12.SetKeyEntry(subject, New Org.BouncyCastle.Pkcs.AsymmetricKeyEntry(pair.Private), {New Org.BouncyCastle.Pkcs.X509CertificateEntry(made)})
        Dim bytes As Byte()
        Using stream As New MemoryStream()
            pkcs12.Save(stream, "".ToCharArray(), random)
            bytes = stream.ToArray()
        End Using

        Dim certificate As New X509Certificate2(bytes, "", X509KeyStorageFlags.Exportable)
        Directory.CreateDirectory(Folder)
        File.WriteAllBytes(Path.Combine(Folder, certificate.Thumbprint & ".pfx"), bytes)
        Dim store As New X509Store(StoreName.My, StoreLocation.CurrentUser)
        store.Open(OpenFlags.ReadWrite)
        store.Add(certificate)
        store.Close()
        Return certificate
    End Function

    ''' <summary>
    ''' The certificate whose thumbprint or serial number is hashOrSerial: first one kept here, with
    ''' its private key, then from the current user's or the machine's My store; else Nothing.
    ''' </summary>
    Friend Shared Function Find(hashOrSerial As String) As X509Certificate2
        If Directory.Exists(Folder) Then
            For Each file In Directory.GetFiles(Folder, "*.pfx")
                Dim certificate As New X509Certificate2(file, "", X509KeyStorageFlags.Exportable)
                If Matches(certificate, hashOrSerial) Then Return certificate
            Next
        End If
        For Each location In {StoreLocation.CurrentUser, StoreLocation.LocalMachine}
            Using store As New X509Store(StoreName.My, location)
                store.Open(OpenFlags.ReadOnly)
                For Each certificate In store.Certificates
                    If Matches(certificate, hashOrSerial) Then Return certificate
                Next
            End Using
        Next
        Return Nothing
    End Function

    Private Shared Function Matches(certificate As X509Certificate2, hashOrSerial As String) As Boolean
        Return String.Equals(certificate.Thumbprint, hashOrSerial, StringComparison.OrdinalIgnoreCase) OrElse String.Equals(certificate.SerialNumber, hashOrSerial, StringComparison.OrdinalIgnoreCase)
    End Function

End Class
