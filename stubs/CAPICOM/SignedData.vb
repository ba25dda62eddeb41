' Stand-in for the signing part of Microsoft's CAPICOM COM library (Signer, SignedData, Utilities),
' handing the work on to the framework's SignedCms; only the members that Form1 calls.

Public Class Signer
    Public Property Certificate() As X509Certificate2
End Class

Public Class SignedData
    ' A binary string: two bytes in each character, low byte first.
    Public Property Content() As String

    ' Returns the encoded PKCS#7 message as Base64 text; Detached False embeds the content.
    Public Function Sign(ByVal Signer As Signer, ByVal Detached As Boolean) As String
        Dim bytes(Content.Length * 2 - 1) As Byte
        For i As Integer = 0 To Content.Length - 1
            Dim code As Integer = AscW(Content(i))
            bytes(2 * i) = CByte(code And &HFF)
            bytes(2 * i + 1) = CByte(code >> 8)
        Next
        Dim message As New SignedCms(New ContentInfo(bytes), Detached)
        message.ComputeSignature(New CmsSigner(Signer.Certificate))
        Return Convert.ToBase64String(message.Encode())
    End Function
End Class

Public Class Utilities
    Public Function ByteArrayToBinaryString(ByVal Bytes() As Byte) As String
        Dim chars(Bytes.Length \ 2 - 1) As Char
        For i As Integer = 0 To chars.Length - 1
            chars(i) = ChrW(Bytes(2 * i) Or CInt(Bytes(2 * i + 1)) << 8)
        Next
        Return New String(chars)
    End Function
End Class
