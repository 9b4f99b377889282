Public Class Form1

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    ''' <summary>
    ''' Character counts, one per ListBox1 entry at the same index; i is the next free slot.
    ''' </summary>
    Dim pos() As Integer
    Dim i As Integer = 0
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Grown before the dialog; on cancel i stays, so the next click reuses this slot.
        ReDim Preserve pos(i)
        If OpenFileDialog1.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            Dim fileName As String = OpenFileDialog1.FileName
            ' Set before selecting the item, because the SelectedIndexChanged handler reads pos at
            ' that index.
            pos(i) = run_count(fileName)
            Label1.Text = "文字数：" + pos(i).ToString
            ListBox1.Items.Add(fileName)
            ListBox1.SelectedIndex = i
            i += 1
        End If
    End Sub
    Function run_count(ByVal fname As String) As Integer
        Dim Temp As String = ""

        FileOpen(1, fname, OpenMode.Input, OpenAccess.Read)

        Do While Not EOF(1)
            ' LineInput drops line breaks, so lines "ab" and "c" count as 3.
            Temp = Temp + LineInput(1)
        Loop

        FileClose(1)
        run_count = Len(Temp)

    End Function

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        Label1.Text = "文字数：" + pos(ListBox1.SelectedIndex).ToString
    End Sub

End Class
