<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class 四frmDlgMsgBoxTextOKCAN
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txt = New System.Windows.Forms.TextBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCANSEL = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'txt
        '
        Me.txt.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txt.Location = New System.Drawing.Point(12, 41)
        Me.txt.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txt.Multiline = True
        Me.txt.Name = "txt"
        Me.txt.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txt.Size = New System.Drawing.Size(543, 479)
        Me.txt.TabIndex = 2
        Me.txt.WordWrap = False
        '
        'btnOK
        '
        Me.btnOK.BackColor = System.Drawing.SystemColors.Control
        Me.btnOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnOK.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnOK.Location = New System.Drawing.Point(12, 5)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnOK.Size = New System.Drawing.Size(120, 30)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "O K "
        Me.btnOK.UseVisualStyleBackColor = False
        '
        'btnCANSEL
        '
        Me.btnCANSEL.BackColor = System.Drawing.SystemColors.Control
        Me.btnCANSEL.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnCANSEL.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnCANSEL.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnCANSEL.Location = New System.Drawing.Point(141, 5)
        Me.btnCANSEL.Name = "btnCANSEL"
        Me.btnCANSEL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnCANSEL.Size = New System.Drawing.Size(120, 30)
        Me.btnCANSEL.TabIndex = 1
        Me.btnCANSEL.Text = "取り消し"
        Me.btnCANSEL.UseVisualStyleBackColor = False
        '
        '四frmDlgMsgBoxTextOKCAN
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 18.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(569, 535)
        Me.Controls.Add(Me.btnCANSEL)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.txt)
        Me.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(2000, 1200)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(200, 200)
        Me.Name = "四frmDlgMsgBoxTextOKCAN"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "frmMsgBoxOK"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txt As System.Windows.Forms.TextBox
    Public WithEvents btnOK As System.Windows.Forms.Button
    Public WithEvents btnCANSEL As System.Windows.Forms.Button
End Class
