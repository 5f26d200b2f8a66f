<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmErr
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.xlblMessage = New System.Windows.Forms.Label()
        Me.xbtnOK = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'xlblMessage
        '
        Me.xlblMessage.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.xlblMessage.Location = New System.Drawing.Point(12, 24)
        Me.xlblMessage.Name = "xlblMessage"
        Me.xlblMessage.Size = New System.Drawing.Size(360, 120)
        Me.xlblMessage.TabIndex = 0
        Me.xlblMessage.Text = "検証に失敗しました。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "この端末からはWeb認証を行うことができません。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "次のアドレスへ接続できるか確認してください。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "{0}"
        Me.xlblMessage.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'xbtnOK
        '
        Me.xbtnOK.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.xbtnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.xbtnOK.Location = New System.Drawing.Point(149, 173)
        Me.xbtnOK.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.xbtnOK.Name = "xbtnOK"
        Me.xbtnOK.Size = New System.Drawing.Size(86, 42)
        Me.xbtnOK.TabIndex = 1
        Me.xbtnOK.Text = "OK"
        Me.xbtnOK.UseVisualStyleBackColor = True
        '
        'FrmErr
        '
        Me.AcceptButton = Me.xbtnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 18.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(384, 238)
        Me.Controls.Add(Me.xbtnOK)
        Me.Controls.Add(Me.xlblMessage)
        Me.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmErr"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Web認証検証ツール"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents xlblMessage As Label
    Friend WithEvents xbtnOK As Button
End Class
