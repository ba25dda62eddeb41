Imports System.Security.Cryptography.Pkcs
Imports System.Security.Cryptography.X509Certificates
Imports Xunit

''' <summary>
''' Before each signing test, the certificate store is rebuilt with one new self-signed certificate.
''' The test then signs through Form1 and checks the message box text and the .p7b file.
''' </summary>
Public Class SignTests
    ' A store of the tests' own: Mono keeps the current user's store under $XDG_CONFIG_HOME/.mono.
    Private Shared ReadOnly config As String = NewFolder()

    ''' <summary>
    ''' The variable is set in the shared constructor, so it is in place before any test member
    ''' opens the store.
    ''' </summary>
    Shared Sub New()
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", config)
    End Sub

    ' Empties the store, then imports a new certificate with its private key, as the README tells a user.
    Private Shared Function UseStore(ByVal keyUsage As String) As X509Certificate2
        ' Deleting the whole folder removes certificates left by an earlier test.
        IO.Directory.Delete(config, True)
        Dim folder As String = NewFolder()
        ' The keyUsage extension decides whether Form1's search for digital-signature certificates
        ' finds this one. "digitalSignature" matches; "keyEncipherment" does not.
        Run("openssl", "req -x509 -newkey rsa:2048 -nodes -subj /CN=SignerVB-test -days 2 -addext keyUsage=" & keyUsage & " -keyout key.pem -out cert.pem", folder)
        ' The pfx holds the certificate and its key under the password "test". That same password
        ' is given to certmgr and to the X509Certificate2 returned below.
        Run("openssl", "pkcs12 -export -in cert.pem -inkey key.pem -out test.pfx -passout pass:test -certpbe PBE-SHA1-3DES -keypbe PBE-SHA1-3DES -macalg sha1", folder)
        Run("certmgr", "-add -c -p test My test.pfx", folder)
        Return New X509Certificate2(IO.Path.Combine(folder, "test.pfx"), "test")
    End Function

    Private Shared Sub Run(ByVal program As String, ByVal arguments As String, ByVal folder As String)
        ' Output is read to its end before WaitForExit, so a full output pipe cannot stall the
        ' child process. A nonzero exit code fails the test.
        Using started As Process = Process.Start(New ProcessStartInfo(program, arguments) With {.UseShellExecute = False, .WorkingDirectory = folder, .RedirectStandardOutput = True})
            started.StandardOutput.ReadToEnd()
            started.WaitForExit()
            Assert.Equal(0, started.ExitCode)
        End Using
    End Sub

    ' Writes an odd-length file holding 00 D8, signs it through the "Sign message" button; gives the message shown.
    Private Shared Function Sign(ByVal source As String, ByVal ParamArray answers() As Action(Of Form)) As String
        Dim shown As String = Nothing
        ' Three bytes give the file an odd length.
        IO.File.WriteAllBytes(source, New Byte() {0, &HD8, &H41})
        ' Windows get the given answers in the order they open. The message box comes last and is
        ' read after them.
        Using form As New SignerVB.Form1(), timer = Answer(answers.Concat({Sub(box) shown = Read(box)}).ToArray())
            form.Show()
            form.Controls("OriginalFileEdit").Text = source
            CType(form.Controls("ButtonSign"), Button).PerformClick()
        End Using
        Return shown
    End Function

    <Fact>
    Public Sub SignWritesAVerifiedMessageWithTheContentEmbedded()
        Dim certificate As X509Certificate2 = UseStore("digitalSignature")
        Dim source As String = IO.Path.Combine(NewFolder(), "odd.bin")
        ' In the stub's picker the accept button is OK, with the first certificate already
        ' selected; it is the only one in the store.
        Assert.Equal("Message Signed", Sign(source, Sub(picker) picker.AcceptButton.PerformClick()))
        Dim message As New SignedCms()
        message.Decode(IO.File.ReadAllBytes(source & ".p7b"))
        ' True checks only the signature and not the certificate chain, which a self-signed
        ' certificate would not pass.
        message.CheckSignature(True)
        Assert.Equal(certificate.Thumbprint, message.SignerInfos(0).Certificate.Thumbprint)
        ' The three written bytes come back with 0x20 appended, giving an even length. Packed two
        ' bytes per character, 00 D8 becomes the lone surrogate U+D800, and it must survive
        ' unchanged.
        Assert.Equal(New Byte() {0, &HD8, &H41, &H20}, message.ContentInfo.Content)
    End Sub

    <Fact>
    Public Sub NoCertificateForSigningWritesNothing()
        UseStore("keyEncipherment")
        Dim source As String = IO.Path.Combine(NewFolder(), "a.bin")
        ' No answers are given, because no picker should open when no certificate matches; the
        ' only window is the message box.
        Assert.Equal("Нет сертификатов для подписи", Sign(source))
        Assert.False(IO.File.Exists(source & ".p7b"))
    End Sub

    <Fact>
    Public Sub CancelledPickerWritesNothing()
        UseStore("digitalSignature")
        Dim source As String = IO.Path.Combine(NewFolder(), "a.bin")
        ' Closing the picker makes the stub's Select throw OperationCanceledException. Form1 then
        ' shows the same message as when no certificate matches.
        Assert.Equal("Нет сертификатов для подписи", Sign(source, Sub(picker) picker.Close()))
        Assert.False(IO.File.Exists(source & ".p7b"))
    End Sub
End Class
