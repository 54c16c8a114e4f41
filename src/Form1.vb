''' <summary>
''' Opens Form2 modally in one of two modes, set by which button was clicked. OpenForm2 stores that
''' mode in the public button_num, next to TempPath, for Form2 to use.
''' </summary>
Public Class Form1

    'Form2に引き継ぐグローバル変数
    Public TempPath As String = My.Application.Info.DirectoryPath & "/temp" '開いた画像の一時的な置き場
    Public button_num As Integer '1:ファイルを開く 2:フォルダを開く

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        OpenForm2(1)
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        OpenForm2(2)
    End Sub

    Sub OpenForm2(ByVal num As Integer) 'ボタンの番号を渡してForm2を開く
        button_num = num
        Label2.Visible = True
        ' Repaints now so Label2 appears before ShowDialog blocks this method.
        Me.Refresh()
        'Form2を閉じるとForm1に戻る
        Using f As New Form2
            f.ShowDialog(Me)
        End Using
    End Sub

End Class
