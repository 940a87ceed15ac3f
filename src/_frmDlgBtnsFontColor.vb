''' <summary>
''' Edits one font name, a size index from 0 to 4, a bold flag and two colour pairs, UP and DN, each
''' pair shown on its own sample label. The values come in only through the owner's handler of the
''' first event, which fills the ByRef arguments. zzShow copies them onto the controls, and from
''' then on the controls hold the state. Values go out through the 設定 event or the menu event, both
''' turning the label colours back into OLE colour integers. The owner must attach its handlers
''' before showing the dialog, because a RaiseEvent with no handler leaves the defaults of "", 0 and
''' False.
''' </summary>
Public Class 四frmDlgBtnsFontColor
    ''' <summary>
    ''' The owner's handler writes into the ByRef arguments. Colours are OLE colour integers, which
    ''' zzShow reads back with ColorTranslator.FromOle.
    ''' </summary>
    Public Event フォント名とサイズと色のデーターをください(ByRef wFontName As String, ByRef wFontSizeIdx_0_4 As Integer, ByRef wFontBold As Boolean, ByRef wBackColorUP As Integer, ByRef wForeColorUP As Integer, ByRef wBackColorDN As Integer, ByRef wForeColorDN As Integer)
    Public Event フォント名とサイズと色を設定してください(ByVal rFontName As String, ByVal rFontSizeIdx_0_4 As Integer, ByRef rFontBold As Boolean, ByVal rBackColorUP As Integer, ByVal rForeColorUP As Integer, ByVal rBackColorDN As Integer, ByVal rForeColorDN As Integer)
    ''' <summary>
    ''' Nine menu texts. A text starting with "-" becomes a separator instead of an item.
    ''' </summary>
    Public Event 設定メニューのテキストをください(ByRef wmnu00 As String, ByRef wmnu01 As String, ByRef wmnu02 As String, ByRef wmnu03 As String, ByRef wmnu04 As String, ByRef wmnu05 As String, ByRef wmnu06 As String, ByRef wmnu07 As String, ByRef wmnu08 As String)
    ''' <summary>
    ''' w呼び出し元に設定する arrives False. The handler sets it True, after changing the rw values, to have
    ''' those values loaded into the dialog.
    ''' </summary>
    Public Event 設定メニューがクリックされました(ByRef w呼び出し元に設定する As Boolean, ByRef wmnu00_08 As String, ByRef rwFontName As String, ByRef rwFontSizeIdx_0_4 As Integer, ByRef rwFontBold As Boolean, ByRef rwBackColorUP As Integer, ByRef rwForeColorUP As Integer, ByRef rwBackColorDN As Integer, ByRef rwForeColorDN As Integer)

    ''' <summary>
    ''' Shows the owner's font and colours, modal, placed as frmDlgBtnsFontColorEX places itself.
    ''' Without the menu, 設定 hands the dialog's values to the owner; with it, each menu item does,
    ''' and the items that answer w呼び出し元に設定する = True load the values that come back.
    ''' </summary>
    Friend Function aaダイアログ_色とフォント設定_Show1(rOwner As Form, rDlgText As String, rShowPosX As Integer, rShowPosY As Integer, rUseMenu As Boolean) As Boolean
        Dim wFontName As String = "", wFontSizeIdx_0_4 As Integer, wFontBold As Boolean
        Dim wBackColorUP, wForeColorUP, wBackColorDN, wForeColorDN As Integer

        cmbFontName.Items.AddRange(FontFamily.Families.Select(Function(f) f.Name).ToArray)
        RaiseEvent フォント名とサイズと色のデーターをください(wFontName, wFontSizeIdx_0_4, wFontBold, wBackColorUP, wForeColorUP, wBackColorDN, wForeColorDN)
        ' Setting cmbFontName.Text here raises TextChanged when the text changes, so zzSmpFont
        ' gives the sample labels the owner's font straight away.
        Call zzShow(wFontName, wFontSizeIdx_0_4, wFontBold, wBackColorUP, wForeColorUP, wBackColorDN, wForeColorDN)

        ' Exactly one of the two buttons is visible, so values leave either through 設定 or through
        ' the menu, never both.
        btnMenu.Visible = rUseMenu
        btn設定.Visible = Not rUseMenu
        If rUseMenu Then
            Dim wmnu(8) As String
            ' The array elements start as Nothing, and the handler supplies each text.
            RaiseEvent 設定メニューのテキストをください(wmnu(0), wmnu(1), wmnu(2), wmnu(3), wmnu(4), wmnu(5), wmnu(6), wmnu(7), wmnu(8))
            For Each wText As String In wmnu
                If wText.StartsWith("-") Then
                    mnu.Items.Add(New ToolStripSeparator)
                Else
                    ' mnu_Click passes only the item's Text to the owner, so this text is all the
                    ' owner has to tell the items apart.
                    mnu.Items.Add(wText, Nothing, AddressOf mnu_Click)
                End If
            Next
        End If

        ' The position is set before ShowDialog because StartPosition only takes effect when the
        ' form is shown. The result goes to the shared scratch global and is not read here.
        gggbol = ⅩDlgPosSet(Me, rShowPosX, rShowPosY)
        If rDlgText <> "" Then Me.Text = rDlgText
        Me.Icon = rOwner.Icon
        ' Blocks until the dialog closes. All the events below are raised while it is open.
        Me.ShowDialog(rOwner)
        Return True
    End Function

    Private Sub zzShow(rFontName As String, rFontSizeIdx_0_4 As Integer, rFontBold As Boolean, rBackColorUP As Integer, rForeColorUP As Integer, rBackColorDN As Integer, rForeColorDN As Integer)
        cmbFontName.Text = rFontName
        ' An out-of-range index is clamped rather than rejected: 7 gives 4, and -1 gives 0.
        cmbFontSize.SelectedIndex = Ⅹ数値範囲Int(0, 4, rFontSizeIdx_0_4)
        chkBold.Checked = rFontBold
        lblSmpUP.BackColor = ⅩColor構造体_from_色値(rBackColorUP)
        lblSmpUP.ForeColor = ⅩColor構造体_from_色値(rForeColorUP)
        lblSmpDN.BackColor = ⅩColor構造体_from_色値(rBackColorDN)
        lblSmpDN.ForeColor = ⅩColor構造体_from_色値(rForeColorDN)
    End Sub

    Private Sub zzSmpFont(sender As Object, e As EventArgs) Handles cmbFontName.TextChanged, chkBold.CheckedChanged
        ' The samples always use size 12, so only the name and boldness are previewed, not the
        ' size index.
        Dim rStyle As FontStyle = IIf(chkBold.Checked, FontStyle.Bold, FontStyle.Regular)
        ' If the font cannot be made, the label keeps its previous font.
        gggbol = Ⅹコントロールフォント変更(lblSmpUP, cmbFontName.Text, 12, rStyle)
        gggbol = Ⅹコントロールフォント変更(lblSmpDN, cmbFontName.Text, 12, rStyle)
    End Sub

    Private Sub btn色_Click(sender As Object, e As EventArgs) Handles btnUP背景の色.Click, btnUP文字の色.Click, btnDN背景の色.Click, btnDN文字の色.Click
        ' The button that was clicked picks the sample label, UP or DN, and whether its back or
        ' fore colour is edited.
        Dim wSmp As Label = IIf(sender Is btnUP背景の色 Or sender Is btnUP文字の色, lblSmpUP, lblSmpDN)
        Dim wIs背景 As Boolean = (sender Is btnUP背景の色 Or sender Is btnDN背景の色)
        dlgColor.Color = IIf(wIs背景, wSmp.BackColor, wSmp.ForeColor)
        ' Cancelling the colour dialog leaves the sample unchanged.
        If dlgColor.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
        If wIs背景 Then wSmp.BackColor = dlgColor.Color Else wSmp.ForeColor = dlgColor.Color
    End Sub

    Private Sub btn設定_Click(sender As Object, e As EventArgs) Handles btn設定.Click
        ' Sends the values held by the controls, converted with ToOle into the same integer form
        ' that the first event supplied.
        RaiseEvent フォント名とサイズと色を設定してください(cmbFontName.Text, cmbFontSize.SelectedIndex, chkBold.Checked,
                   ⅩColor構造体_to_色値(lblSmpUP.BackColor), ⅩColor構造体_to_色値(lblSmpUP.ForeColor),
                   ⅩColor構造体_to_色値(lblSmpDN.BackColor), ⅩColor構造体_to_色値(lblSmpDN.ForeColor))
    End Sub

    Private Sub mnu_Click(sender As Object, e As EventArgs)
        Dim w呼び出し元に設定する As Boolean = False
        ' The ByRef arguments are seeded with the current values, so a handler that changes
        ' nothing hands them back unchanged.
        Dim wFontName As String = cmbFontName.Text, wFontSizeIdx_0_4 As Integer = cmbFontSize.SelectedIndex, wFontBold As Boolean = chkBold.Checked
        Dim wBackColorUP As Integer = ⅩColor構造体_to_色値(lblSmpUP.BackColor), wForeColorUP As Integer = ⅩColor構造体_to_色値(lblSmpUP.ForeColor)
        Dim wBackColorDN As Integer = ⅩColor構造体_to_色値(lblSmpDN.BackColor), wForeColorDN As Integer = ⅩColor構造体_to_色値(lblSmpDN.ForeColor)

        RaiseEvent 設定メニューがクリックされました(w呼び出し元に設定する, CType(sender, ToolStripItem).Text, wFontName, wFontSizeIdx_0_4, wFontBold, wBackColorUP, wForeColorUP, wBackColorDN, wForeColorDN)
        If w呼び出し元に設定する Then Call zzShow(wFontName, wFontSizeIdx_0_4, wFontBold, wBackColorUP, wForeColorUP, wBackColorDN, wForeColorDN)
    End Sub

    Private Sub btnMenu_Click(sender As Object, e As EventArgs) Handles btnMenu.Click
        ' Opens the menu just below the button.
        mnu.Show(btnMenu, 0, btnMenu.Height)
    End Sub

    Private Sub btn閉じる_Click(sender As Object, e As EventArgs) Handles btn閉じる.Click
        Me.Close()
    End Sub
End Class
