<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMelbemex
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMelbemex))
        Me.pnlBOX = New System.Windows.Forms.Panel()
        Me.SuspendLayout()
        '
        'pnlBOX
        '
        Me.pnlBOX.Font = New System.Drawing.Font("BIZ UDゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.pnlBOX.Location = New System.Drawing.Point(12, 12)
        Me.pnlBOX.Name = "pnlBOX"
        Me.pnlBOX.Size = New System.Drawing.Size(800, 700)
        Me.pnlBOX.TabIndex = 0
        '
        'frmMelbemex
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(825, 723)
        Me.Controls.Add(Me.pnlBOX)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(4000, 2000)
        Me.MinimumSize = New System.Drawing.Size(500, 500)
        Me.Name = "frmMelbemex"
        Me.Text = "パコパコ"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlBOX As System.Windows.Forms.Panel
End Class
