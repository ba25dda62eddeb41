' Stand-in for the certificate store part of Microsoft's CAPICOM COM library (Store, Certificates),
' handing the work on to the framework's X509Store; only the members that Form1 calls.

Public Enum CAPICOM_STORE_LOCATION
    CAPICOM_CURRENT_USER_STORE
End Enum

Public Enum CAPICOM_STORE_OPEN_MODE
    CAPICOM_STORE_OPEN_READ_ONLY
End Enum

Public Enum CAPICOM_CERTIFICATE_FIND_TYPE
    CAPICOM_CERTIFICATE_FIND_KEY_USAGE
End Enum

Public Enum CAPICOM_KEY_USAGE
    CAPICOM_DIGITAL_SIGNATURE_KEY_USAGE = X509KeyUsageFlags.DigitalSignature
End Enum

Public Class Store
    Private x509Store As X509Store

    ''' <summary>
    ''' Location and OpenMode are ignored here: the store is always the current user's and always
    ''' read-only, whereas CAPICOM's Open uses the location and mode it is given.
    ''' </summary>
    Public Sub Open(ByVal Location As CAPICOM_STORE_LOCATION, ByVal StoreName As String, ByVal OpenMode As CAPICOM_STORE_OPEN_MODE)
        x509Store = New X509Store(StoreName, StoreLocation.CurrentUser)
        x509Store.Open(OpenFlags.ReadOnly)
    End Sub

    Public ReadOnly Property Certificates() As Certificates
        Get
            Return New Certificates(x509Store.Certificates)
        End Get
    End Property
End Class

Public Class Certificates
    Private ReadOnly collection As X509Certificate2Collection

    Friend Sub New(ByVal collection As X509Certificate2Collection)
        Me.collection = collection
    End Sub

    ''' <summary>
    ''' FindType is ignored, so this always searches by key usage; CAPICOM chooses the search
    ''' criterion from FindType.
    ''' </summary>
    Public Function Find(ByVal FindType As CAPICOM_CERTIFICATE_FIND_TYPE, ByVal KeyUsage As CAPICOM_KEY_USAGE) As Certificates
        Return New Certificates(collection.Find(X509FindType.FindByKeyUsage, CType(KeyUsage, X509KeyUsageFlags), False))
    End Function

    Public ReadOnly Property Count() As Integer
        Get
            Return collection.Count
        End Get
    End Property

    ' 1-based, as in CAPICOM.
    Public ReadOnly Property Item(ByVal Index As Integer) As X509Certificate2
        Get
            Return collection(Index - 1)
        End Get
    End Property

    ' Shows a modal picker; OK gives the chosen certificate, Cancel or closing it throws.
    Public Function [Select](ByVal Title As String, ByVal DisplayString As String) As Certificates
        Using picker As New Form(), list As New ListBox(), ok As New Button(), cancel As New Button()
            picker.Text = Title
            picker.Controls.Add(New Label With {.Text = DisplayString, .AutoSize = True, .Location = New Drawing.Point(8, 8)})
            list.SetBounds(8, 32, 400, 120)
            For Each certificate As X509Certificate2 In collection
                list.Items.Add(certificate.Subject)
            Next
            list.SelectedIndex = 0
            ok.Text = "OK"
            ok.DialogResult = DialogResult.OK
            ok.Location = New Drawing.Point(252, 160)
            cancel.Text = "Cancel"
            cancel.DialogResult = DialogResult.Cancel
            cancel.Location = New Drawing.Point(333, 160)
            picker.Controls.AddRange(New Control() {list, ok, cancel})
            picker.AcceptButton = ok
            picker.CancelButton = cancel
            picker.ClientSize = New Drawing.Size(416, 192)
            If picker.ShowDialog() <> DialogResult.OK Then
                Throw New OperationCanceledException("The certificate picker was cancelled.")
            End If
            Return New Certificates(New X509Certificate2Collection(collection(list.SelectedIndex)))
        End Using
    End Function
End Class
