''' <summary>
''' Drives Form1 through its open-file button and checks the count label and the file list it fills.
''' Each test shows a fresh form, writes text to a temporary file with TextFile and passes that path
''' to Open, which answers the dialog from a timer. Assertions read Label1 and ListBox1, then
''' reselect earlier items to check each file's count returns.
''' </summary>
Public Class Form1Tests

    ' Clicks ファイルを開く; while the dialog is up, a timer types path into it and clicks Open,
    ' or clicks Cancel when path is Nothing.
    Private Shared Sub Open(form As Form1, path As String)
        ' Tick runs inside the message loop the dialog pumps, so it can act while the PerformClick
        ' below has not returned.
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               ' The newest open form is taken as the dialog; while it is still
                               ' the test form, the tick returns and retries 100 ms later.
                               Dim dlg = Application.OpenForms(Application.OpenForms.Count - 1)
                               If dlg Is form Then Return
                               ' Stopped first so no later tick acts on the form after the dialog
                               ' closes.
                               t.Stop()
                               If path Is Nothing Then
                                   CType(dlg.CancelButton, Button).PerformClick()
                               Else
                                   dlg.ActiveControl.Text = path
                                   CType(dlg.AcceptButton, Button).PerformClick()
                               End If
                           End Sub
        t.Start()
        form.Button1.PerformClick()
        t.Dispose()
    End Sub

    Private Shared Function TextFile(text As String) As String
        ' GetTempFileName creates a uniquely named empty file, so each opened path is distinct.
        Dim path = IO.Path.GetTempFileName()
        IO.File.WriteAllText(path, text)
        Return path
    End Function

    <Fact>
    Public Sub OpenShowsCountWithoutLineBreaksAndListsFile()
        Using form As New Form1()
            form.Show()
            ' Expected count: "abc", "あいう" and "xy" give 3+3+2 = 8, with CRLF and the bare LF both
            ' excluded.
            Dim path = TextFile("abc" & vbCrLf & "あいう" & vbLf & "xy" & vbCrLf)
            Open(form, path)
            Assert.Equal("文字数：8", form.Label1.Text)
            Assert.Equal(path, form.ListBox1.SelectedItem)
        End Using
    End Sub

    <Fact>
    Public Sub SelectingEarlierFileShowsItsCountAgain()
        Using form As New Form1()
            form.Show()
            Open(form, TextFile("12345"))
            Open(form, TextFile("12"))
            Assert.Equal("文字数：2", form.Label1.Text)
            form.ListBox1.SelectedIndex = 0
            Assert.Equal("文字数：5", form.Label1.Text)
        End Using
    End Sub

    ' A cancel between two opens must leave each list item with its own count.
    <Fact>
    Public Sub CancelChangesNothingAndNextOpenStillWorks()
        Using form As New Form1()
            form.Show()
            Open(form, TextFile("1234"))
            Open(form, Nothing)
            Assert.Equal(1, form.ListBox1.Items.Count)
            Assert.Equal("文字数：4", form.Label1.Text)
            Open(form, TextFile("123"))
            ' The cancelled open added no item, so this file lands at index 1.
            Assert.Equal(1, form.ListBox1.SelectedIndex)
            Assert.Equal("文字数：3", form.Label1.Text)
            form.ListBox1.SelectedIndex = 0
            Assert.Equal("文字数：4", form.Label1.Text)
        End Using
    End Sub

End Class
