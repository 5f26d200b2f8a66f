''' <summary>
''' When the button is pressed, checks that the server domain answers and, only if it does, runs the
''' two-call authentication. It then either closes the form after a success message or opens FrmErr
''' modally over it. Pressing Escape also closes the form.
''' </summary>
Public Class FrmMain

    ''' <summary>実行ボタンイベント</summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub xbtnEnter_Click(sender As Object, e As EventArgs) Handles xbtnEnter.Click

        ' 処理中カーソルとする
        Cursor.Current = Cursors.WaitCursor

        ' インターネット接続確認処理をコールする
        Dim _Connect As Boolean = CheckNetConnect() AndAlso CheckCert()

        ' デフォルトカーソルに戻す
        Cursor.Current = Cursors.Default

        ' 認証に成功した場合
        If _Connect = True Then
            ' メッセージボックスを表示する
            MessageBox.Show("認証に成功しました。", "認証成功", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Me.Close()
            ' Leaving here keeps the error dialog from opening after a successful close.
            Exit Sub
        End If

        ' エラーフォーム
        FrmErr.ShowDialog(Me)

    End Sub

    ''' <summary>Escapeキー押下でフォームクロース</summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub FrmMain_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

End Class
