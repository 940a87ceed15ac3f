<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDlgListFont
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
        Me.lblFontName = New System.Windows.Forms.Label()
        Me.cmbFontName = New System.Windows.Forms.ComboBox()
        Me.lblFontSize = New System.Windows.Forms.Label()
        Me.nudFontSize = New System.Windows.Forms.NumericUpDown()
        Me.chkBold = New System.Windows.Forms.CheckBox()
        Me.lblSmp = New System.Windows.Forms.Label()
        Me.btn設定 = New System.Windows.Forms.Button()
        Me.btn閉じる = New System.Windows.Forms.Button()
        CType(Me.nudFontSize, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.cmbFontName.Size = New System.Drawing.Size(260, 26)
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
        'nudFontSize
        '
        Me.nudFontSize.Location = New System.Drawing.Point(100, 52)
        Me.nudFontSize.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.nudFontSize.Minimum = New Decimal(New Integer() {8, 0, 0, 0})
        Me.nudFontSize.Name = "nudFontSize"
        Me.nudFontSize.Size = New System.Drawing.Size(70, 25)
        Me.nudFontSize.TabIndex = 3
        Me.nudFontSize.Value = New Decimal(New Integer() {11, 0, 0, 0})
        '
        'chkBold
        '
        Me.chkBold.Location = New System.Drawing.Point(200, 52)
        Me.chkBold.Name = "chkBold"
        Me.chkBold.Size = New System.Drawing.Size(100, 25)
        Me.chkBold.TabIndex = 4
        Me.chkBold.Text = "太字"
        Me.chkBold.UseVisualStyleBackColor = True
        '
        'lblSmp
        '
        Me.lblSmp.BackColor = System.Drawing.Color.White
        Me.lblSmp.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSmp.Location = New System.Drawing.Point(15, 90)
        Me.lblSmp.Name = "lblSmp"
        Me.lblSmp.Size = New System.Drawing.Size(345, 50)
        Me.lblSmp.TabIndex = 5
        Me.lblSmp.Text = "ABC あいう 漢字"
        Me.lblSmp.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btn設定
        '
        Me.btn設定.Location = New System.Drawing.Point(180, 155)
        Me.btn設定.Name = "btn設定"
        Me.btn設定.Size = New System.Drawing.Size(86, 34)
        Me.btn設定.TabIndex = 6
        Me.btn設定.Text = "設定"
        Me.btn設定.UseVisualStyleBackColor = True
        '
        'btn閉じる
        '
        Me.btn閉じる.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn閉じる.Location = New System.Drawing.Point(274, 155)
        Me.btn閉じる.Name = "btn閉じる"
        Me.btn閉じる.Size = New System.Drawing.Size(86, 34)
        Me.btn閉じる.TabIndex = 7
        Me.btn閉じる.Text = "閉じる"
        Me.btn閉じる.UseVisualStyleBackColor = True
        '
        'frmDlgListFont
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 18.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btn閉じる
        Me.ClientSize = New System.Drawing.Size(375, 205)
        Me.Controls.Add(Me.btn閉じる)
        Me.Controls.Add(Me.btn設定)
        Me.Controls.Add(Me.lblSmp)
        Me.Controls.Add(Me.chkBold)
        Me.Controls.Add(Me.nudFontSize)
        Me.Controls.Add(Me.lblFontSize)
        Me.Controls.Add(Me.cmbFontName)
        Me.Controls.Add(Me.lblFontName)
        Me.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDlgListFont"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "辞書のフォントの設定"
        CType(Me.nudFontSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblFontName As Label
    Friend WithEvents cmbFontName As ComboBox
    Friend WithEvents lblFontSize As Label
    Friend WithEvents nudFontSize As NumericUpDown
    Friend WithEvents chkBold As CheckBox
    Friend WithEvents lblSmp As Label
    Friend WithEvents btn設定 As Button
    Friend WithEvents btn閉じる As Button
End Class
