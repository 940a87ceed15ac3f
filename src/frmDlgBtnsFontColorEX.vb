''' <summary>
''' A modal dialog that edits four colours, the back and fore colours of an up sample and a down
''' sample, for a target named by a string and an index. It reaches its owner only through three
''' events: one pulls the current colours through ByRef parameters, one pushes the edited colours,
''' and one asks for a reset to standard. A colour-picker object is built over a placeholder label
''' when the dialog is shown. Choosing a sample and a fore or back target loads that colour into the
''' picker, and picker changes are written back into the chosen sample. aaダイアログ_色を設定_Show1 must be
''' the entry point, because it clears the flag that otherwise blocks syncing; the picker is
''' destroyed when the form closes.
''' </summary>
Public Class frmDlgBtnsFontColorEX
    ''' <summary>
    ''' Handlers must fill the ByRef outputs; any a handler leaves unset stay 0. A True group flag
    ''' disables the reset button.
    ''' </summary>
    Public Event 色のデーターをください(ByRef wIsグループカラー As Boolean, rContName As String, rIndex As Integer, ByRef wBackColorUP As Integer, ByRef wForeColorUP As Integer, ByRef wBackColorDN As Integer, ByRef wForeColorDN As Integer)
    Public Event 色を設定してください(rContName As String, rIndex As Integer, rBackColorUP As Integer, rForeColorUP As Integer, rBackColorDN As Integer, rForeColorDN As Integer)
    Public Event 色を標準に戻してください(rContName As String, rIndex As Integer)

    ''' <summary>
    ''' Stays True from construction until Show1 runs, so radio events raised before that never
    ''' touch the picker, which does not exist yet.
    ''' </summary>
    Dim mNew実行中 As Boolean = True
    Dim mLoading As Boolean
    Dim mContName As String = ""
    Dim mIndex As Integer = 0

    ''' <summary>
    ''' Always returns True, even after an exception, because the catch only shows a message. The
    ''' call blocks until the dialog closes.
    ''' </summary>
    Friend Function aaダイアログ_色を設定_Show1(rEnabled標準に戻す As Boolean, rContName As String, rIndex As Integer, rOwner As System.Windows.Forms.Form, Optional rDlgText As String = "", Optional rShowPosX As Integer = 0, Optional rShowPosY As Integer = 0) As Boolean
        Dim mMouseX As Integer
        Dim mMouseY As Integer

        mNew実行中 = False

        ' mLoading stays True while the picker is built, so OnColorChanged ignores the picker's
        ' start-up events. The name and index are stored before the read because
        ' zzReadInCurContColor sends them to the owner.
        mLoading = True
        Try
            Call o色見本Make(False)
            mContName = rContName
            mIndex = rIndex
            mLoading = False

            Call zzReadInCurContColor()
            radUP.Checked = True
            rbt背景の色.Checked = True

            ' An empty name means only the up sample is used. Its back colour, just read from the
            ' owner, is replaced with the owner form's background, and the down controls are
            ' hidden.
            If rContName = "" Then
                lblSmpUP.BackColor = rOwner.BackColor
                radUP.Checked = True
                radUP.Visible = False
                radDN.Visible = False
                btn下へコピー.Visible = False
                btn標準に戻す.Visible = False
                lblSmpDN.Visible = False
            End If
            ' Checking a radio that is already checked raises nothing, and the up sample may have
            ' just changed, so the picker loads the selected sample's colour here.
            Call radDN_radUP_rbt文字の色_rbt背景の色_CheckedChanged_COM()
            ' Runs after the empty-name branch, so the argument alone decides whether the reset
            ' button is visible; whether it is enabled still comes from the group flag.
            btn標準に戻す.Visible = rEnabled標準に戻す

            ' (0,0) places the dialog at the cursor, (-1,-1) asks for centring on the owner, and
            ' any other pair is used as given, e.g. (200,150) puts the top-left corner there.
            If rShowPosX = 0 And rShowPosY = 0 Then
                With System.Windows.Forms.Cursor.Position
                    mMouseX = .X
                    mMouseY = .Y
                End With
            ElseIf rShowPosX = -1 And rShowPosY = -1 Then
                Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            Else
                mMouseX = rShowPosX
                mMouseY = rShowPosY
            End If
            Me.SetBounds(mMouseX, mMouseY, 0, 0, BoundsSpecified.Location)

            Me.Text = IIf(rDlgText <> "", rDlgText, "フォントと色の設定")
            Me.Icon = rOwner.Icon
            gggint = ⅩFormMove(1210, Me)
            Me.ShowDialog(rOwner)
        Catch ex As Exception
            Call ⅩMsgBox_OK_情報("aaダイアログ_色とフォント設定_Show1()" & gggCR2 & ex.ToString)
        End Try

        mLoading = False
        Return True
    End Function

    Private Sub frmDlgColorFontSet_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Call o色見本Del()
    End Sub
    Private Sub frmDlgColorFontSet_Disposed(sender As Object, e As System.EventArgs) Handles Me.Disposed
    End Sub
    ''' <summary>
    ''' Repaints both samples from the owner's values but leaves the picker alone, so callers that
    ''' need the picker in step run the common selection handler afterwards.
    ''' </summary>
    Private Sub zzReadInCurContColor()
        Dim wIsグループカラー As Boolean
        Dim wBackColorUP As Integer
        Dim wForeColorUP As Integer
        Dim wBackColorDN As Integer
        Dim wForeColorDN As Integer

        RaiseEvent 色のデーターをください(wIsグループカラー, mContName, mIndex, wBackColorUP, wForeColorUP, wBackColorDN, wForeColorDN)

        lblSmpUP.BackColor = ⅩColor構造体_from_色値(wBackColorUP)
        lblSmpUP.ForeColor = ⅩColor構造体_from_色値(wForeColorUP)

        lblSmpDN.BackColor = ⅩColor構造体_from_色値(wBackColorDN)
        lblSmpDN.ForeColor = ⅩColor構造体_from_色値(wForeColorDN)

        btn標準に戻す.Enabled = Not wIsグループカラー
    End Sub
    Private Sub btn閉じる_Click(sender As Object, e As EventArgs) Handles btn閉じる.Click
        Me.Close()
    End Sub
    Private Sub lblSmpUP_Click(sender As Object, e As EventArgs) Handles lblSmpUP.Click
        radUP.Checked = True
    End Sub
    Private Sub lblSmpDN_Click(sender As Object, e As EventArgs) Handles lblSmpDN.Click
        radDN.Checked = True
    End Sub
    Private Sub radDN_CheckedChanged(sender As Object, e As EventArgs) Handles radDN.CheckedChanged
        Call radDN_radUP_rbt文字の色_rbt背景の色_CheckedChanged_COM()
    End Sub
    Private Sub radUP_CheckedChanged(sender As Object, e As EventArgs) Handles radUP.CheckedChanged
        Call radDN_radUP_rbt文字の色_rbt背景の色_CheckedChanged_COM()
    End Sub
    Private Sub rbt背景の色_CheckedChanged(sender As Object, e As EventArgs) Handles rbt背景の色.CheckedChanged
        Call radDN_radUP_rbt文字の色_rbt背景の色_CheckedChanged_COM()
    End Sub
    Private Sub rbt文字の色_CheckedChanged(sender As Object, e As EventArgs) Handles rbt文字の色.CheckedChanged
        Call radDN_radUP_rbt文字の色_rbt背景の色_CheckedChanged_COM()
    End Sub
    Private Sub radDN_radUP_rbt文字の色_rbt背景の色_CheckedChanged_COM()
        Dim wTarget_lbl As Label

        ' Plain Or, so both flags are always evaluated; either one suppresses syncing.
        If mLoading Or mNew実行中 Then
            Exit Sub
        End If

        ' With radDN and rbt文字の色 checked, the picker receives lblSmpDN.ForeColor; with radUP and
        ' rbt背景の色 checked, it receives lblSmpUP.BackColor.
        wTarget_lbl = IIf(radDN.Checked = True, lblSmpDN, lblSmpUP)
        If rbt文字の色.Checked = True Then
            o色見本.CurMainColor() = ⅩColor構造体_to_色値(wTarget_lbl.ForeColor)
        Else
            o色見本.CurMainColor() = ⅩColor構造体_to_色値(wTarget_lbl.BackColor)
        End If
    End Sub
    Private Sub btn下へコピー_Click(sender As Object, e As EventArgs) Handles btn下へコピー.Click
        gggbol = ⅩObjColorFontCopy(lblSmpUP, lblSmpDN)
    End Sub
    ''' <summary>
    ''' After the owner resets, the samples are re-read and the picker is reloaded so it shows the
    ''' restored colour.
    ''' </summary>
    Private Sub btn標準に戻す_Click(sender As Object, e As EventArgs) Handles btn標準に戻す.Click

        RaiseEvent 色を標準に戻してください(mContName, mIndex)

        Call zzReadInCurContColor()
        Call radDN_radUP_rbt文字の色_rbt背景の色_CheckedChanged_COM()
    End Sub
    ''' <summary>
    ''' Only this button sends edits to the owner; picker changes alone touch just the labels. The
    ''' re-read afterwards makes the samples show what the owner actually stored.
    ''' </summary>
    Private Sub btnUpDNに設定_Click(sender As Object, e As EventArgs) Handles btnUpDNに設定.Click
        Dim wBackColorUP As Integer
        Dim wForeColorUP As Integer

        Dim wBackColorDN As Integer
        Dim wForeColorDN As Integer

        wBackColorUP = ⅩColor構造体_to_色値(lblSmpUP.BackColor)
        wForeColorUP = ⅩColor構造体_to_色値(lblSmpUP.ForeColor)

        wBackColorDN = ⅩColor構造体_to_色値(lblSmpDN.BackColor)
        wForeColorDN = ⅩColor構造体_to_色値(lblSmpDN.ForeColor)

        RaiseEvent 色を設定してください(mContName, mIndex, wBackColorUP, wForeColorUP, wBackColorDN, wForeColorDN)

        Call zzReadInCurContColor()
    End Sub
#Region "ObjectColor"
    Private WithEvents o色見本 As 五clsColorSet2311
    Private m色見本Parent As System.Windows.Forms.Control
    Private m色見本left As Integer
    Private m色見本top As Integer
    Private m色見本Width As Integer
    Private m色見本Height As Integer
    Private m色見本縁幅 As Integer
    Private m色Enabled As Boolean = True
    ''' <summary>
    ''' Layout and appearance settings passed unchanged to the picker's Make_1_Del_2; m色CurMainColor
    ''' is only its starting colour until the first selection sync.
    ''' </summary>
    Private m色MainPich234 As Integer = 3
    Private m色GradationBoxSize As Integer = 12
    Private m色GradationPich As Integer = 2
    Private m色FocusBoxLineColorGot As Integer = &HFF0000
    Private m色FocusBoxLineColorLost As Integer = &HFF0000
    Private m色FocusBoxLineWidth As Integer = 15
    Private m色FrameWidth As Integer = 15
    Private m色CurMainColor As Integer = &HC0C0C0
    Private m色見本Loading As Boolean = False

    ''' <summary>
    ''' The picker takes the position and size of lblColorBoxTMP, so moving that label in the
    ''' designer moves the picker. On failure the reference is set to Nothing and False is returned.
    ''' </summary>
    Private Function o色見本Make(UseColorIO__True_or_False As Boolean) As Boolean

        m色見本Parent = Me

        With Me.lblColorBoxTMP
            m色見本left = .Left
            m色見本top = .Top
            m色見本Width = .Width
            m色見本Height = .Height
        End With
        m色見本縁幅 = 0

        o色見本 = New 五clsColorSet2311
        o色見本.UseColorIO = UseColorIO__True_or_False
        ' Held True only around construction, so OnColorChanged drops any event the picker raises
        ' while it is being built.
        o色見本IsLoading = True

        If o色見本.Make_1_Del_2(1, m色見本Loading, m色見本Parent, m色見本left, m色見本top, m色見本Width, m色見本Height, m色Enabled, m色MainPich234, m色GradationBoxSize, m色GradationPich,
                                   m色FocusBoxLineColorGot, m色FocusBoxLineColorLost, m色FocusBoxLineWidth, m色FrameWidth, m色CurMainColor) = True Then
            o色見本IsLoading = False
            Return True
        Else
            o色見本 = Nothing
            o色見本IsLoading = False
            Return False
        End If

    End Function

    ''' <summary>
    ''' Asks the picker to tear itself down before the reference is released; nothing happens if
    ''' creation failed.
    ''' </summary>
    Private Sub o色見本Del()
        If o色見本 IsNot Nothing Then
            Call o色見本.Make_Del(2, Nothing, 0, 0, 0, 0)
        End If
        If o色見本 IsNot Nothing Then
            o色見本 = Nothing
        End If
    End Sub

    Private Property o色見本IsLoading As Boolean
        Get
            Return m色見本Loading
        End Get
        Set(value As Boolean)
            m色見本Loading = value
        End Set
    End Property

    ''' <summary>
    ''' Negative colour values are ignored. Otherwise the two radio groups pick one of four label
    ''' properties, e.g. rbt背景の色 with radDN writes lblSmpDN.BackColor.
    ''' </summary>
    Private Sub o色見本_OnColorChanged(rCurMainColor As Integer, rCurColor As Integer, rChangeMode As 五clsColorSet2311.ColorChangeMode, rEventMouseUp As Boolean) Handles o色見本.OnColorChanged
        If mLoading Then
            Exit Sub
        ElseIf o色見本IsLoading = True Then
            Exit Sub
        End If

        If rCurColor >= 0 Then
            Dim wColor As System.Drawing.Color
            wColor = ⅩColor構造体_from_色値(rCurColor)
            If rbt文字の色.Checked = True Then
                If radUP.Checked = True Then
                    lblSmpUP.ForeColor = wColor
                Else
                    lblSmpDN.ForeColor = wColor
                End If
            Else
                If radUP.Checked = True Then
                    lblSmpUP.BackColor = wColor
                Else
                    lblSmpDN.BackColor = wColor
                End If
            End If
        End If
    End Sub
#End Region
End Class
