''' <summary>
''' Edits a font name, a whole-number size and a bold flag, starting from a list box's font and
''' previewing each change on lblSmp. The dialog never changes the list box itself: on 設定 it raises
''' an event, and the owner's handler applies the values.
''' </summary>
Public Class frmDlgListFont
    Public Event フォントを設定してください(rFontName As String, rFontSize As Integer, rFontBold As Boolean)

    ''' <summary>
    ''' Starts from the list box's font. (0,0) opens at the cursor, (-1,-1) centres on the owner, and
    ''' any other pair is a screen position, as in frmDlgBtnsFontColorEX.
    ''' </summary>
    Friend Function aaダイアログ_フォント設定_Show1(rOwner As Form, rListBox As ListBox, Optional rDlgText As String = "", Optional rShowPosX As Integer = 0, Optional rShowPosY As Integer = 0) As Boolean
        cmbFontName.Items.AddRange(FontFamily.Families.Select(Function(f) f.Name).ToArray)
        With rListBox.Font
            cmbFontName.Text = .Name
            ' The size is rounded by CInt and then clamped to the spin box's range, so 9.75
            ' becomes 10.
            nudFontSize.Value = Ⅹ数値範囲Int(nudFontSize.Minimum, nudFontSize.Maximum, CInt(.Size))
            chkBold.Checked = .Bold
        End With
        ' Called directly because assigning a value a control already holds raises no change
        ' event, and the sample would otherwise keep its designer font.
        Call zzSmpShow(Nothing, Nothing)
        gggbol = ⅩDlgPosSet(Me, rShowPosX, rShowPosY)
        If rDlgText <> "" Then Me.Text = rDlgText
        Me.Icon = rOwner.Icon
        Me.ShowDialog(rOwner)
        Return True
    End Function

    Private Sub zzSmpShow(sender As Object, e As EventArgs) Handles cmbFontName.TextChanged, nudFontSize.ValueChanged, chkBold.CheckedChanged
        gggbol = Ⅹコントロールフォント変更(lblSmp, cmbFontName.Text, nudFontSize.Value, IIf(chkBold.Checked, FontStyle.Bold, FontStyle.Regular))
    End Sub

    Private Sub btn設定_Click(sender As Object, e As EventArgs) Handles btn設定.Click
        ' CInt rounds the spin box's Decimal value to a whole size.
        RaiseEvent フォントを設定してください(cmbFontName.Text, CInt(nudFontSize.Value), chkBold.Checked)
    End Sub

    Private Sub btn閉じる_Click(sender As Object, e As EventArgs) Handles btn閉じる.Click
        Me.Close()
    End Sub
End Class
