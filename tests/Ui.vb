Imports System.Reflection

' Answers the modal windows (dialogs, message boxes) that the code under test opens over Form1.
Friend Module Ui
    ' Each window that opens gets the next answer in turn; any beyond them is closed.
    Public Function Answer(ByVal ParamArray answers() As Action(Of Form)) As Timer
        Dim answered As New List(Of Form)
        Dim timer As New Timer With {.Interval = 100, .Enabled = True}
        AddHandler timer.Tick, Sub()
                                   Dim top As Form = Application.OpenForms(Application.OpenForms.Count - 1)
                                   If TypeOf top Is SignerVB.Form1 OrElse answered.Contains(top) Then Return
                                   answered.Add(top)
                                   If answered.Count <= answers.Length Then answers(answered.Count - 1)(top) Else top.Close()
                               End Sub
        Return timer
    End Function

    ' Closes a message box and gives its text.
    Public Function Read(ByVal box As Form) As String
        box.Close()
        Return CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(box))
    End Function

    ' In a file dialog opened on folder/name, picks folder/other; cancels one opened elsewhere.
    Public Sub Choose(ByVal dialog As Form, ByVal name As String, ByVal other As String)
        Dim fileName As ComboBox = dialog.Controls.OfType(Of ComboBox)().FirstOrDefault(Function(box) box.Text = name)
        If fileName Is Nothing Then
            dialog.Close()
        Else
            fileName.Text = other
            dialog.AcceptButton.PerformClick()
        End If
    End Sub

    Public Function NewFolder() As String
        Return IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())).FullName
    End Function
End Module
