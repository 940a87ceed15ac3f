<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDlgBtnsFontColorEX
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblColorBoxTMP = New System.Windows.Forms.Label()
        Me.btn閉じる = New System.Windows.Forms.Button()
        Me.lblSmpUP = New System.Windows.Forms.Label()
        Me.btnUpDNに設定 = New System.Windows.Forms.Button()
        Me.lblSmpDN = New System.Windows.Forms.Label()
        Me.btn下へコピー = New System.Windows.Forms.Button()
        Me.radUP = New System.Windows.Forms.RadioButton()
        Me.radDN = New System.Windows.Forms.RadioButton()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.rbt背景の色 = New System.Windows.Forms.RadioButton()
        Me.rbt文字の色 = New System.Windows.Forms.RadioButton()
        Me.btn標準に戻す = New System.Windows.Forms.Button()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblColorBoxTMP
        '
        Me.lblColorBoxTMP.BackColor = System.Drawing.Color.Lime
        Me.lblColorBoxTMP.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblColorBoxTMP.Location = New System.Drawing.Point(15, 15)
        Me.lblColorBoxTMP.Name = "lblColorBoxTMP"
        Me.lblColorBoxTMP.Size = New System.Drawing.Size(203, 203)
        Me.lblColorBoxTMP.TabIndex = 43
        Me.lblColorBoxTMP.Text = "lblColorBoxTMP"
        Me.lblColorBoxTMP.Visible = False
        '
        'btn閉じる
        '
        Me.btn閉じる.Location = New System.Drawing.Point(402, 172)
        Me.btn閉じる.Margin = New System.Windows.Forms.Padding(4, 6, 4, 6)
        Me.btn閉じる.Name = "btn閉じる"
        Me.btn閉じる.Size = New System.Drawing.Size(74, 37)
        Me.btn閉じる.TabIndex = 0
        Me.btn閉じる.Text = "閉じる"
        Me.btn閉じる.UseVisualStyleBackColor = True
        '
        'lblSmpUP
        '
        Me.lblSmpUP.AutoEllipsis = True
        Me.lblSmpUP.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblSmpUP.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSmpUP.Font = New System.Drawing.Font("メイリオ", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSmpUP.Location = New System.Drawing.Point(230, 58)
        Me.lblSmpUP.Name = "lblSmpUP"
        Me.lblSmpUP.Size = New System.Drawing.Size(166, 40)
        Me.lblSmpUP.TabIndex = 49
        Me.lblSmpUP.Text = "ABC あいう 漢字"
        Me.lblSmpUP.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnUpDNに設定
        '
        Me.btnUpDNに設定.Location = New System.Drawing.Point(230, 172)
        Me.btnUpDNに設定.Margin = New System.Windows.Forms.Padding(4, 6, 4, 6)
        Me.btnUpDNに設定.Name = "btnUpDNに設定"
        Me.btnUpDNに設定.Size = New System.Drawing.Size(76, 37)
        Me.btnUpDNに設定.TabIndex = 7
        Me.btnUpDNに設定.Text = "色を設定"
        Me.btnUpDNに設定.UseVisualStyleBackColor = True
        '
        'lblSmpDN
        '
        Me.lblSmpDN.AutoEllipsis = True
        Me.lblSmpDN.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblSmpDN.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSmpDN.Font = New System.Drawing.Font("メイリオ", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSmpDN.Location = New System.Drawing.Point(230, 108)
        Me.lblSmpDN.Name = "lblSmpDN"
        Me.lblSmpDN.Size = New System.Drawing.Size(166, 40)
        Me.lblSmpDN.TabIndex = 50
        Me.lblSmpDN.Text = "ABC あいう 漢字"
        Me.lblSmpDN.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btn下へコピー
        '
        Me.btn下へコピー.Location = New System.Drawing.Point(367, 61)
        Me.btn下へコピー.Margin = New System.Windows.Forms.Padding(4, 6, 4, 6)
        Me.btn下へコピー.Name = "btn下へコピー"
        Me.btn下へコピー.Size = New System.Drawing.Size(26, 34)
        Me.btn下へコピー.TabIndex = 6
        Me.btn下へコピー.Text = "▼"
        Me.btn下へコピー.UseVisualStyleBackColor = True
        '
        'radUP
        '
        Me.radUP.Appearance = System.Windows.Forms.Appearance.Button
        Me.radUP.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.radUP.Location = New System.Drawing.Point(402, 59)
        Me.radUP.Name = "radUP"
        Me.radUP.Size = New System.Drawing.Size(74, 40)
        Me.radUP.TabIndex = 4
        Me.radUP.TabStop = True
        Me.radUP.Text = "Up 色"
        Me.radUP.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.radUP.UseVisualStyleBackColor = True
        '
        'radDN
        '
        Me.radDN.Appearance = System.Windows.Forms.Appearance.Button
        Me.radDN.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.radDN.Location = New System.Drawing.Point(402, 109)
        Me.radDN.Name = "radDN"
        Me.radDN.Size = New System.Drawing.Size(74, 40)
        Me.radDN.TabIndex = 5
        Me.radDN.TabStop = True
        Me.radDN.Text = "Down 色"
        Me.radDN.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.radDN.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.rbt背景の色)
        Me.Panel1.Controls.Add(Me.rbt文字の色)
        Me.Panel1.Location = New System.Drawing.Point(230, 9)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(196, 40)
        Me.Panel1.TabIndex = 3
        '
        'rbt背景の色
        '
        Me.rbt背景の色.AutoSize = True
        Me.rbt背景の色.Location = New System.Drawing.Point(96, 12)
        Me.rbt背景の色.Name = "rbt背景の色"
        Me.rbt背景の色.Size = New System.Drawing.Size(74, 22)
        Me.rbt背景の色.TabIndex = 1
        Me.rbt背景の色.TabStop = True
        Me.rbt背景の色.Text = "背景の色"
        Me.rbt背景の色.UseVisualStyleBackColor = True
        '
        'rbt文字の色
        '
        Me.rbt文字の色.AutoSize = True
        Me.rbt文字の色.Location = New System.Drawing.Point(14, 12)
        Me.rbt文字の色.Name = "rbt文字の色"
        Me.rbt文字の色.Size = New System.Drawing.Size(74, 22)
        Me.rbt文字の色.TabIndex = 0
        Me.rbt文字の色.TabStop = True
        Me.rbt文字の色.Text = "文字の色"
        Me.rbt文字の色.UseVisualStyleBackColor = True
        '
        'btn標準に戻す
        '
        Me.btn標準に戻す.Location = New System.Drawing.Point(312, 172)
        Me.btn標準に戻す.Margin = New System.Windows.Forms.Padding(4, 6, 4, 6)
        Me.btn標準に戻す.Name = "btn標準に戻す"
        Me.btn標準に戻す.Size = New System.Drawing.Size(84, 37)
        Me.btn標準に戻す.TabIndex = 51
        Me.btn標準に戻す.Text = "標準に戻す"
        Me.btn標準に戻す.UseVisualStyleBackColor = True
        '
        'frmDlgBtnsFontColorEX
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 18.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(491, 236)
        Me.Controls.Add(Me.btn標準に戻す)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.radDN)
        Me.Controls.Add(Me.btnUpDNに設定)
        Me.Controls.Add(Me.radUP)
        Me.Controls.Add(Me.lblSmpDN)
        Me.Controls.Add(Me.btn下へコピー)
        Me.Controls.Add(Me.lblSmpUP)
        Me.Controls.Add(Me.lblColorBoxTMP)
        Me.Controls.Add(Me.btn閉じる)
        Me.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDlgBtnsFontColorEX"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "色とフォントの設定"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lblColorBoxTMP As Label
    Friend WithEvents btn閉じる As Button
    Friend WithEvents lblSmpUP As Label
    Friend WithEvents btnUpDNに設定 As System.Windows.Forms.Button
    Friend WithEvents lblSmpDN As Label
    Friend WithEvents btn下へコピー As Button
    Friend WithEvents radUP As RadioButton
    Friend WithEvents radDN As RadioButton
    Friend WithEvents Panel1 As Panel
    Friend WithEvents rbt背景の色 As RadioButton
    Friend WithEvents rbt文字の色 As RadioButton
    Friend WithEvents btn標準に戻す As Button
End Class
