Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' These tests drive Form1 through its named controls and answer its modal windows with timers. The
''' assembly attribute turns off parallel runs because every test reads the shared
''' Application.OpenForms, so parallel tests could answer each other's windows.
''' </summary>
Public Class FormTests

    <Fact>
    Public Sub StartOpensTheMainWindow()
        Dim main As Form = Nothing, title As String = Nothing
        ' The Windows Forms timer ticks only while a message loop runs. The handler waits until a
        ' form is open, records it and its title, and then closes it so that the entry point's
        ' call can return.
        Using timer As New Timer With {.Interval = 100, .Enabled = True}
            AddHandler timer.Tick, Sub()
                                       If Application.OpenForms.Count = 0 Then Return
                                       main = Application.OpenForms(0)
                                       title = main.Text
                                       main.Close()
                                   End Sub
            ' The entry point is called with an empty argument array, as a launch without
            ' arguments would pass.
            GetType(SignerVB.Form1).Assembly.EntryPoint.Invoke(Nothing, New Object() {New String() {}})
        End Using
        Assert.IsType(Of SignerVB.Form1)(main)
        Assert.Equal("VB Test Signer", title)
    End Sub

    <Fact>
    Public Sub TypingTheOriginalPathSetsTheSignedPath()
        Using form As New SignerVB.Form1()
            ' Setting Text fires the form's change handling at once, so "/tmp/a.txt" already shows
            ' as "/tmp/a.txt.p7b" in the next line.
            form.Controls("OriginalFileEdit").Text = "/tmp/a.txt"
            Assert.Equal("/tmp/a.txt.p7b", form.Controls("SignedFileEdit").Text)
        End Using
    End Sub

    <Fact>
    Public Sub BrowseOriginalOpensOnTheTypedPathAndTakesTheChosenFile()
        Dim folder As String = NewFolder()
        IO.File.WriteAllText(IO.Path.Combine(folder, "a.txt"), "a")
        IO.File.WriteAllText(IO.Path.Combine(folder, "b.txt"), "b")
        ' Choose accepts the dialog only when its file-name box reads "a.txt", which means the
        ' dialog opened on the typed path. In that case it picks "b.txt"; in any other case it
        ' cancels and the asserts fail.
        Using form As New SignerVB.Form1(), timer = Answer(Sub(dialog) Choose(dialog, "a.txt", "b.txt"))
            form.Show()
            form.Controls("OriginalFileEdit").Text = IO.Path.Combine(folder, "a.txt")
            ' PerformClick stays in the dialog's modal loop until the timer answers the dialog.
            CType(form.Controls("OriginalFileBrowse"), Button).PerformClick()
            Assert.Equal(IO.Path.Combine(folder, "b.txt"), form.Controls("OriginalFileEdit").Text)
            Assert.Equal(IO.Path.Combine(folder, "b.txt.p7b"), form.Controls("SignedFileEdit").Text)
        End Using
    End Sub

    <Fact>
    Public Sub BrowseSignedOpensOnThePathThereAndTakesTheChosenFile()
        Dim folder As String = NewFolder()
        ' No file exists in this folder. The expected "c.p7b" shows that the bare name "c" picked
        ' in the dialog gets the .p7b extension.
        Using form As New SignerVB.Form1(), timer = Answer(Sub(dialog) Choose(dialog, "a.p7b", "c"))
            form.Show()
            form.Controls("SignedFileEdit").Text = IO.Path.Combine(folder, "a.p7b")
            CType(form.Controls("SignedFileBrowse"), Button).PerformClick()
            Assert.Equal(IO.Path.Combine(folder, "c.p7b"), form.Controls("SignedFileEdit").Text)
        End Using
    End Sub
End Class
