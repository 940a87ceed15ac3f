<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class 四frmDlgBtnsFontColor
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
        Me.components = New System.ComponentModel.Container()
        Me.lblFontName = New System.Windows.Forms.Label()
        Me.cmbFontName = New System.Windows.Forms.ComboBox()
        Me.lblFontSize = New System.Windows.Forms.Label()
        Me.cmbFontSize = New System.Windows.Forms.ComboBox()
        Me.chkBold = New System.Windows.Forms.CheckBox()
        Me.lblSmpUP = New System.Windows.Forms.Label()
        Me.lblSmpDN = New System.Windows.Forms.Label()
        Me.btnUP背景の色 = New System.Windows.Forms.Button()
        Me.btnUP文字の色 = New System.Windows.Forms.Button()
        Me.btnDN背景の色 = New System.Windows.Forms.Button()
        Me.btnDN文字の色 = New System.Windows.Forms.Button()
        Me.btn設定 = New System.Windows.Forms.Button()
        Me.btnMenu = New System.Windows.Forms.Button()
        Me.btn閉じる = New System.Windows.Forms.Button()
        Me.mnu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.dlgColor = New System.Windows.Forms.ColorDialog()
        Me.SuspendLayout()
        '
        'lblFontName
        '
        Me.lblFontName.Location = New System.Drawing.Point(15, 18)
        Me.lblFontName.Name = "lblFontName"
        Me.lblFontName.Size = New System.Drawing.Size(80, 22)
        Me.lblFontName.TabIndex = 0
        Me.lblFontName.Text = "フォント名"
        '
        'cmbFontName
        '
        Me.cmbFontName.Location = New System.Drawing.Point(100, 15)
        Me.cmbFontName.Name = "cmbFontName"
        Me.cmbFontName.Size = New System.Drawing.Size(296, 26)
        Me.cmbFontName.TabIndex = 1
        '
        'lblFontSize
        '
        Me.lblFontSize.Location = New System.Drawing.Point(15, 55)
        Me.lblFontSize.Name = "lblFontSize"
        Me.lblFontSize.Size = New System.Drawing.Size(80, 22)
        Me.lblFontSize.TabIndex = 2
        Me.lblFontSize.Text = "サイズ"
        '
        'cmbFontSize
        '
        Me.cmbFontSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFontSize.Items.AddRange(New Object() {"1  極小", "2  小", "3  中", "4  大", "5  極大"})
        Me.cmbFontSize.Location = New System.Drawing.Point(100, 52)
        Me.cmbFontSize.Name = "cmbFontSize"
        Me.cmbFontSize.Size = New System.Drawing.Size(120, 26)
        Me.cmbFontSize.TabIndex = 3
        '
        'chkBold
        '
        Me.chkBold.Location = New System.Drawing.Point(240, 52)
        Me.chkBold.Name = "chkBold"
        Me.chkBold.Size = New System.Drawing.Size(100, 25)
        Me.chkBold.TabIndex = 4
        Me.chkBold.Text = "太字"
        Me.chkBold.UseVisualStyleBackColor = True
        '
        'lblSmpUP
        '
        Me.lblSmpUP.AutoEllipsis = True
        Me.lblSmpUP.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSmpUP.Location = New System.Drawing.Point(15, 92)
        Me.lblSmpUP.Name = "lblSmpUP"
        Me.lblSmpUP.Size = New System.Drawing.Size(166, 40)
        Me.lblSmpUP.TabIndex = 5
        Me.lblSmpUP.Text = "Up  ABC あいう 漢字"
        Me.lblSmpUP.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSmpDN
        '
        Me.lblSmpDN.AutoEllipsis = True
        Me.lblSmpDN.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSmpDN.Location = New System.Drawing.Point(15, 140)
        Me.lblSmpDN.Name = "lblSmpDN"
        Me.lblSmpDN.Size = New System.Drawing.Size(166, 40)
        Me.lblSmpDN.TabIndex = 8
        Me.lblSmpDN.Text = "Down  ABC あいう 漢字"
        Me.lblSmpDN.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnUP背景の色
        '
        Me.btnUP背景の色.Location = New System.Drawing.Point(190, 95)
        Me.btnUP背景の色.Name = "btnUP背景の色"
        Me.btnUP背景の色.Size = New System.Drawing.Size(100, 34)
        Me.btnUP背景の色.TabIndex = 6
        Me.btnUP背景の色.Text = "背景の色"
        Me.btnUP背景の色.UseVisualStyleBackColor = True
        '
        'btnUP文字の色
        '
        Me.btnUP文字の色.Location = New System.Drawing.Point(296, 95)
        Me.btnUP文字の色.Name = "btnUP文字の色"
        Me.btnUP文字の色.Size = New System.Drawing.Size(100, 34)
        Me.btnUP文字の色.TabIndex = 7
        Me.btnUP文字の色.Text = "文字の色"
        Me.btnUP文字の色.UseVisualStyleBackColor = True
        '
        'btnDN背景の色
        '
        Me.btnDN背景の色.Location = New System.Drawing.Point(190, 143)
        Me.btnDN背景の色.Name = "btnDN背景の色"
        Me.btnDN背景の色.Size = New System.Drawing.Size(100, 34)
        Me.btnDN背景の色.TabIndex = 9
        Me.btnDN背景の色.Text = "背景の色"
        Me.btnDN背景の色.UseVisualStyleBackColor = True
        '
        'btnDN文字の色
        '
        Me.btnDN文字の色.Location = New System.Drawing.Point(296, 143)
        Me.btnDN文字の色.Name = "btnDN文字の色"
        Me.btnDN文字の色.Size = New System.Drawing.Size(100, 34)
        Me.btnDN文字の色.TabIndex = 10
        Me.btnDN文字の色.Text = "文字の色"
        Me.btnDN文字の色.UseVisualStyleBackColor = True
        '
        'btn設定
        '
        Me.btn設定.Location = New System.Drawing.Point(190, 195)
        Me.btn設定.Name = "btn設定"
        Me.btn設定.Size = New System.Drawing.Size(100, 37)
        Me.btn設定.TabIndex = 11
        Me.btn設定.Text = "設定"
        Me.btn設定.UseVisualStyleBackColor = True
        '
        'btnMenu
        '
        Me.btnMenu.Location = New System.Drawing.Point(15, 195)
        Me.btnMenu.Name = "btnMenu"
        Me.btnMenu.Size = New System.Drawing.Size(166, 37)
        Me.btnMenu.TabIndex = 12
        Me.btnMenu.Text = "設定メニュー ▼"
        Me.btnMenu.UseVisualStyleBackColor = True
        '
        'btn閉じる
        '
        Me.btn閉じる.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn閉じる.Location = New System.Drawing.Point(296, 195)
        Me.btn閉じる.Name = "btn閉じる"
        Me.btn閉じる.Size = New System.Drawing.Size(100, 37)
        Me.btn閉じる.TabIndex = 13
        Me.btn閉じる.Text = "閉じる"
        Me.btn閉じる.UseVisualStyleBackColor = True
        '
        'mnu
        '
        Me.mnu.Name = "mnu"
        Me.mnu.Size = New System.Drawing.Size(61, 4)
        '
        '四frmDlgBtnsFontColor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 18.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btn閉じる
        Me.ClientSize = New System.Drawing.Size(411, 247)
        Me.Controls.Add(Me.btn閉じる)
        Me.Controls.Add(Me.btnMenu)
        Me.Controls.Add(Me.btn設定)
        Me.Controls.Add(Me.btnDN文字の色)
        Me.Controls.Add(Me.btnDN背景の色)
        Me.Controls.Add(Me.btnUP文字の色)
        Me.Controls.Add(Me.btnUP背景の色)
        Me.Controls.Add(Me.lblSmpDN)
        Me.Controls.Add(Me.lblSmpUP)
        Me.Controls.Add(Me.chkBold)
        Me.Controls.Add(Me.cmbFontSize)
        Me.Controls.Add(Me.lblFontSize)
        Me.Controls.Add(Me.cmbFontName)
        Me.Controls.Add(Me.lblFontName)
        Me.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "四frmDlgBtnsFontColor"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "フォントと色の設定"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblFontName As Label
    Friend WithEvents cmbFontName As ComboBox
    Friend WithEvents lblFontSize As Label
    Friend WithEvents cmbFontSize As ComboBox
    Friend WithEvents chkBold As CheckBox
    Friend WithEvents lblSmpUP As Label
    Friend WithEvents lblSmpDN As Label
    Friend WithEvents btnUP背景の色 As Button
    Friend WithEvents btnUP文字の色 As Button
    Friend WithEvents btnDN背景の色 As Button
    Friend WithEvents btnDN文字の色 As Button
    Friend WithEvents btn設定 As Button
    Friend WithEvents btnMenu As Button
    Friend WithEvents btn閉じる As Button
    Friend WithEvents mnu As ContextMenuStrip
    Friend WithEvents dlgColor As ColorDialog
End Class
