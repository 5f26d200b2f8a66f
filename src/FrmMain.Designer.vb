<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmMain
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmMain))
        Me.Label3 = New System.Windows.Forms.Label()
        Me.xbtnEnter = New System.Windows.Forms.Button()
        Me.xlblCaption = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label3
        '
        Me.Label3.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.Location = New System.Drawing.Point(58, 94)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(297, 46)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Web認証が可能な端末か検証を行います。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "実行ボタンを押してください。"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'xbtnEnter
        '
        Me.xbtnEnter.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.xbtnEnter.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.xbtnEnter.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.xbtnEnter.Location = New System.Drawing.Point(149, 173)
        Me.xbtnEnter.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.xbtnEnter.Name = "xbtnEnter"
        Me.xbtnEnter.Size = New System.Drawing.Size(86, 42)
        Me.xbtnEnter.TabIndex = 4
        Me.xbtnEnter.Text = "実行"
        Me.xbtnEnter.UseVisualStyleBackColor = True
        '
        'xlblCaption
        '
        Me.xlblCaption.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.xlblCaption.AutoSize = True
        Me.xlblCaption.Font = New System.Drawing.Font("メイリオ", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.xlblCaption.Location = New System.Drawing.Point(115, 35)
        Me.xlblCaption.Name = "xlblCaption"
        Me.xlblCaption.Size = New System.Drawing.Size(189, 28)
        Me.xlblCaption.TabIndex = 0
        Me.xlblCaption.Text = "Web認証検証ツール"
        Me.xlblCaption.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'PictureBox1
        '
        Me.PictureBox1.BackgroundImage = My.Resources.Resources.クラウド
        Me.PictureBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PictureBox1.Location = New System.Drawing.Point(44, 12)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(65, 65)
        Me.PictureBox1.TabIndex = 5
        Me.PictureBox1.TabStop = False
        '
        'FrmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 18.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(384, 238)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.xbtnEnter)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.xlblCaption)
        Me.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Web認証検証ツール"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label3 As Label
    Friend WithEvents xbtnEnter As Button
    Friend WithEvents xlblCaption As Label
    Friend WithEvents PictureBox1 As PictureBox
End Class
