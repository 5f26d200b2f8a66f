''' <summary>
''' 実行ボタンでの検証に失敗した場合のエラーフォーム。OKボタンでメイン画面へ戻る。
''' </summary>
Public Class FrmErr

    ''' <summary>フォームロード時、接続先のアドレスをメッセージに埋め込む</summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub FrmErr_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        xlblMessage.Text = String.Format(xlblMessage.Text, URL_DOMAIN)
    End Sub

End Class
