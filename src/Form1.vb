''' <summary>
''' Signs a user-chosen file with a certificate from the current user's personal store and writes
''' the result as a PKCS #7 message. The two browse handlers and the source box's text-change
''' handler fill the path boxes. The sign button passes both paths to sign. That method reads the
''' file, lets the user pick a certificate, signs the content with the file embedded, and writes the
''' decoded bytes.
''' </summary>
Public Class Form1

    Private Sub OriginalFileBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OriginalFileBrowse.Click
        If OriginalFileEdit.Text.Length > 0 Then
            ' The dialog opens on the current path.
            OpenFileDialog1.FileName = OriginalFileEdit.Text
        End If

        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            OriginalFileEdit.Text = OpenFileDialog1.FileName
        End If
    End Sub

    Private Sub SignedFileBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SignedFileBrowse.Click
        If SignedFileEdit.Text.Length > 0 Then
            SaveFileDialog1.FileName = SignedFileEdit.Text
        End If

        If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            SignedFileEdit.Text = SaveFileDialog1.FileName
        End If
    End Sub

    Private Sub OriginalFileEdit_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OriginalFileEdit.TextChanged
        ' Each edit of the source path overwrites the destination, so C:\a.txt gives C:\a.txt.p7b
        ' and replaces any destination chosen earlier.
        SignedFileEdit.Text = OriginalFileEdit.Text & ".p7b"
    End Sub

    Private Sub ButtonSign_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSign.Click
        sign(OriginalFileEdit.Text, SignedFileEdit.Text)
    End Sub

    Private Sub sign(ByVal SrcFile As String, ByVal DestFile As String)

        Dim RawBytes() As Byte
        Dim SignedMessage As Object
        Dim SignedBytes() As Byte
        Dim Certs As CAPICOM.Certificates
        Dim Certstmp As CAPICOM.Certificates
        Dim SignedData As CAPICOM.SignedData
        Dim Signer As CAPICOM.Signer
        Dim oStore As CAPICOM.Store
        Dim Utilities As CAPICOM.Utilities

        RawBytes = My.Computer.FileSystem.ReadAllBytes(SrcFile)

        ' An odd byte count gets one 0x20 byte appended before the binary-string conversion, so 5
        ' bytes become 6 and the signed content differs from the file.
        If RawBytes.Length Mod 2 = 1 Then
            Array.Resize(RawBytes, RawBytes.Length + 1)
            RawBytes(RawBytes.Length - 1) = &H20
        End If

        oStore = New CAPICOM.Store()


        oStore.Open(CAPICOM.CAPICOM_STORE_LOCATION.CAPICOM_CURRENT_USER_STORE, "My", CAPICOM.CAPICOM_STORE_OPEN_MODE.CAPICOM_STORE_OPEN_READ_ONLY)
        Certs = oStore.Certificates.Find(CAPICOM.CAPICOM_CERTIFICATE_FIND_TYPE.CAPICOM_CERTIFICATE_FIND_KEY_USAGE, CAPICOM.CAPICOM_KEY_USAGE.CAPICOM_DIGITAL_SIGNATURE_KEY_USAGE)

        ' With no signing certificates, the method stops before any dialog appears.
        If Certs.Count = 0 Then
            MessageBox.Show("Нет сертификатов для подписи")
            Exit Sub
        End If

        ' Any exception from the selection dialog ends the method with the same message.
        Try
            Certstmp = Certs.Select("Выбор сертификата", "Выберите сертификат для создания подписи")
        Catch
            MessageBox.Show("Нет сертификатов для подписи")
            Exit Sub
        End Try

        Signer = New CAPICOM.Signer
        ' CAPICOM collections start at 1, so this takes the first selected certificate.
        Signer.Certificate = Certstmp.Item(1)
        SignedData = New CAPICOM.SignedData
        Utilities = New CAPICOM.Utilities
        SignedData.Content = Utilities.ByteArrayToBinaryString(RawBytes)

        ' False embeds the content in the message, and the default encoding is base64, which is
        ' then decoded.
        SignedMessage = SignedData.Sign(Signer, False)

        SignedBytes = Convert.FromBase64String(SignedMessage)

        ' False overwrites any existing destination file.
        My.Computer.FileSystem.WriteAllBytes(DestFile, SignedBytes, False)

        MessageBox.Show("Message Signed")

    End Sub
End Class
