' Shows a message in a text box form with an OK button, plus a Cancel button on request, and
' reports whether OK was confirmed. aaDlgShow1 styles the text, sizes the form and centres it over
' its owner, then shows it. The button handlers set mRET and close the form. A modeless showing
' returns at once, so its result is always False.
Imports System.Runtime.InteropServices

Public Class 四frmDlgMsgBoxTextOKCAN
    'モーダレス
    '出力
    'この関数の戻り値 MsgBox 結果

    Private mRET As Boolean = False
    Private mOK_0_OKCAN_1 As Int32 = 0

    Friend Function aaDlgShow1(rShow0_False_Show1_True As Boolean, rOK_0_OKCAN_1 As Int32, ByVal rOwner As Form, ByVal rMsgBoxWndText As String, ByVal rMsgStr As String,
        Optional ByVal rBackColor As Int32 = -1, Optional ByRef rForeColor As Int32 = -1, Optional ByVal rFontSize As Single = 11, Optional フォント名 As String = "") As Boolean
        Try
            'テキストボックスBackColor

            If rBackColor <> -1 Then Me.txt.BackColor = ⅩColor_from_INT(rBackColor)

            If rForeColor <> -1 Then Me.txt.ForeColor = ⅩColor_from_INT(rForeColor)

            'テキストボックスFontSize
            Dim rFontSize2 = txt.Font.Size
            ' A nonzero size is clamped to 9–20: 25 becomes 20 and 7 becomes 9; zero keeps the
            ' current size.
            If rFontSize <> 0 Then rFontSize2 = Math.Max(9, Math.Min(20, rFontSize))
            If フォント名 <> "" Then
                gggbol = Ⅹコントロールフォント変更(txt, フォント名, rFontSize2)
            Else
                If txt.Font.Size <> rFontSize2 Then gggsng = ⅩFontSizeChange(txt, rFontSize2, 9, 20)
            End If

            '表示
            txt.Text = "" : txt.Refresh()
            ' The leading line break leaves a blank line above the message.
            txt.Text = vbCrLf & rMsgStr

            'フォーム
            gggbol = ⅩTextBox_の文サイズに合わせて_Form_のサイズを設定する(Me, txt, 100, 180)
            Me.Text = rMsgBoxWndText : Me.Icon = rOwner.Icon : Me.Refresh() : 四frmDlgMsgBoxTextOKCAN_ResizeEnd(Nothing, Nothing)
            '
            mOK_0_OKCAN_1 = rOK_0_OKCAN_1 : Me.btnCANSEL.Visible = (mOK_0_OKCAN_1 = 1)
            mRET = False
            'フォームの移動
            Me.Left = rOwner.Left + (rOwner.Width - Me.Width) \ 2
            Me.Top = rOwner.Top + (rOwner.Height - Me.Height) \ 2
            gggint = CInt(ⅩFormMove(1210, Me, False, 0, 0, 0, 0, 0, False, Nothing))

            ' OK/Cancel mode forces a modal showing so the caller can read the choice.
            If rShow0_False_Show1_True Or (mOK_0_OKCAN_1 = 1) Then Me.ShowDialog(rOwner) Else Me.Show(rOwner)

            Return mRET

        Catch ex As Exception

            Return False

        End Try
    End Function

    Private Sub 四frmDlgMsgBoxTextOKCAN_ResizeEnd(sender As Object, e As EventArgs) Handles Me.ResizeEnd
        Try
            ' The left margin is reused as the right and bottom margins when the text box fills
            ' the client area.
            Dim ipY = Me.txt.Left
            Me.txt.SetBounds(ipY, Me.txt.Top, Me.ClientRectangle.Width - ipY - ipY, Me.ClientRectangle.Height - Me.txt.Top - ipY, BoundsSpecified.All)
        Catch ex As Exception

        End Try
    End Sub
    Private Sub btnCANSEL_Click(sender As Object, e As EventArgs) Handles btnCANSEL.Click
        mRET = False : Me.Close()
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' In OK-only mode OK still returns False, so True means OK on an OK/Cancel dialog.
        If mOK_0_OKCAN_1 = 1 Then
            mRET = True
        Else
            mRET = False
        End If
        Me.Close()
    End Sub

End Class
