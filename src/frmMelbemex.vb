''' <summary>
''' Hosts a drawing object (ooKBOX) on the panel pnlBOX and keeps the window's position, size and
''' that object's properties in an INI file through the shared helper gggAppIniFile. Load builds the
''' object with drawing off, names the INI file and restores the saved state through
''' zzAppIniFileOp(0). It then turns drawing on, lays out the panel and calls firstShow. Resize,
''' ResizeEnd and Move record the window geometry through mode 2, and FormClosing writes everything
''' back through mode 1 before saving the file. Events raised by the object open the about dialog or
''' close the form.
''' </summary>
Public Class frmMelbemex
    ''' <summary>
    ''' Created in Load and released in FormClosed; WithEvents lets the handlers at the end of the
    ''' class react to its menu events.
    ''' </summary>
    Dim WithEvents ooKBOX As 五clsMelbemex '本体

    ''' <summary>
    ''' Last window state seen by Resize, other than Minimized; comparing against it limits relayout
    ''' from Resize to state changes.
    ''' </summary>
    Private mOldWndState As FormWindowState = FormWindowState.Normal      '前開いていた時の画面状態

    '******************************************************************************
    '******************************************************************************

    '======================================================
    '======================================================
    '機能：概要エリア
    'ggg概要ini取得関数
    '引数：Load_0_QueryUnload_1_Resize_2_DoIniSave_3
    '戻値：成功True
    '気付：エラー時はabort停止、配置はform.loadに限る
    '======================================================
    '======================================================
    Private Function zzAppIniFileOp(Load_0_QueryUnload_1_Resize_2_DoIniSave_3 As Long,
                                    ByVal rwIniDataStr As String) As Boolean    '
        ' Returns False while gggAppIniFile is unassigned, that is, before Load creates it.
        If gggAppIniFile Is Nothing Then Return False                           'ガード
        Try
            Dim boFlg As Boolean = False
            ' Mode 2 only records geometry and returns at once; 0 (load) and 1 (closing) fall
            ' through to the full processing; any other value, such as 3, returns False and does
            ' nothing.
            Select Case Load_0_QueryUnload_1_Resize_2_DoIniSave_3
                Case 2
                    Return gggAppIniFile.FormSizeDataSetOnReSize(Me)            'Form位置大きさ等のセット(Resize時用)
                Case 0, 1
                Case Else
                    Return boFlg
            End Select
            '非表示系
            boFlg = gggAppIniFile.OpenSaveMain(Load_0_QueryUnload_1_Resize_2_DoIniSave_3,
                                               Me.Name & "@@@", Me, 32,
                                               Nothing, 0, Nothing, 0, Nothing, 0, Nothing, 0, Nothing, 0,
                                               Nothing, 0, Nothing, 0, Nothing, 0, Nothing, 0, Nothing, 0)                  'メイン(標準)処理
            Dim strProp As String = ""
            '表示系
            Select Case Load_0_QueryUnload_1_Resize_2_DoIniSave_3 '先にプロパティー読出
                ' On load the saved string is read from the INI into strProp first and then handed
                ' to PropartysRW to apply.
                Case 0
                    gggint = CInt(gggAppIniFile.OpenSaveString(Load_0_QueryUnload_1_Resize_2_DoIniSave_3, Me.Name & "KEYFontColor", Me, strProp,
                                                               "", "", "", "", "", "", "", "", ""))                                    '
                    gggstr = ooKBOX.PropartysRW(Load_0_QueryUnload_1_Resize_2_DoIniSave_3, strProp)
                ' On closing the order is reversed: the object's current properties are read into
                ' strProp first, then written under the KEYFontColor key.
                Case Else
                    strProp = ooKBOX.PropartysRW(Load_0_QueryUnload_1_Resize_2_DoIniSave_3, "")
                    gggint = CInt(gggAppIniFile.OpenSaveString(Load_0_QueryUnload_1_Resize_2_DoIniSave_3, Me.Name & "KEYFontColor", Me, strProp,
                                                               "", "", "", "", "", "", "", "", ""))                                    '
            End Select
            ' Only the result of OpenSaveMain decides the return value; the property string step's
            ' result just goes into gggint.
            Return boFlg
        Catch
            ' Any exception shows its message and then falls through to Return False.
            MsgBox(ErrorToString())
        End Try
        Return False
    End Function

    '======================================================
    '======================================================
    '機能：一般
    '引数：
    '戻値：
    '気付：一般　描画前
    '======================================================
    '======================================================
    Private Sub frmMelbemex_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Drawing stays disabled through Make and the INI restore, and is enabled only once they
        ' are done.
        ooKBOX = New 五clsMelbemex                      '本体
        ooKBOX.DrawEnabled = False
        gggbol = ooKBOX.Make(pnlBOX, 1 / 2)             '全体カスタマイズ

        gggAppIniFile = New 五clsAppINI
        ' The file name must be set before zzAppIniFileOp(0) reads from it.
        gggint = CInt(gggAppIniFile.SetIniFileName(ⅩAppフォルダ名(), ⅩAppタイトル名(), "", ""))        '
        Dim AnswerKey As String = ""
        ' If restoring fails (no helper, an exception, or OpenSaveMain returning False), ⅩFormMove
        ' is called with fixed arguments instead.
        If Not zzAppIniFileOp(0, AnswerKey) Then                '起動形式(初期位置等)
            gggint = CInt(ⅩFormMove(1220, Me, False, 0, 0, 0, 0, 0, False, Nothing))           'FALSE背景色設定
        End If
        ooKBOX.DrawEnabled = True
        Me.Text = My.Application.Info.Title & "          ( .NET Framework  VB )"        'タイトル取得
        ' ResizeEnd is not raised at startup, so it is called directly to size pnlBOX for the
        ' restored window and to record that geometry.
        frmMelbemex_ResizeEnd(Nothing, Nothing)         'フォームサイズ確定
        gggbol = ooKBOX.firstShow()
    End Sub

    '******************************************************************************
    '******************************************************************************

    '======================================================
    '======================================================
    '機能：終了
    '引数：
    '戻値：
    '気付：条件見てクローズ＝false
    '======================================================
    '======================================================
    Private Sub frmMelbemex_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        Dim AnswerKey As String = ""
        ' Mode 1 puts the current state into the helper, and IniFileSaveDo then writes it out, so
        ' the order matters; e.Cancel is never set, so closing always proceeds.
        gggint = CInt(zzAppIniFileOp(1, AnswerKey))             '終了(非表示の俺ウィンドウ等の操作が入ればココに入る)
        gggint = CInt(gggAppIniFile.IniFileSaveDo()) '
    End Sub

    '======================================================
    '======================================================
    '機能：解放
    '引数：
    '戻値：
    '気付：一般
    '======================================================
    '======================================================
    Private Sub frmMelbemex_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        ooKBOX = Nothing
    End Sub

    '******************************************************************************
    '******************************************************************************

    '======================================================
    '======================================================
    '機能：Resize
    '前開いていた時の画面状態
    '======================================================
    '======================================================
    Private Sub frmMelbemex_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Minimizing leaves mOldWndState as it was. So Normal, then Minimized, then Normal again
        ' triggers no relayout, because the state matches the stored Normal.
        If Me.WindowState = FormWindowState.Minimized Then Return           '一番最初に開く時に最小化されてる場合無視
        ' Maximizing or restoring raises no ResizeEnd, so a state change forces the layout here
        ' instead.
        If Me.WindowState <> mOldWndState Then                              '最大化にしないとあんまり嬉しくない
            mOldWndState = Me.WindowState
            frmMelbemex_ResizeEnd(Nothing, Nothing)                         'フォームサイズ確定
        End If
    End Sub

    '======================================================
    '======================================================
    '機能：ResizeED
    '引数：
    '戻値：
    '気付：一般
    '======================================================
    '======================================================
    Private Sub frmMelbemex_ResizeEnd(sender As Object, e As EventArgs) Handles Me.ResizeEnd
        ' The panel is inset by BORDER on every side. For example, an 800 x 600 client area gives
        ' a panel at (15, 15) sized 770 x 570.
        Dim BORDER As Integer = 15
        pnlBOX.SetBounds(BORDER, BORDER, ClientRectangle.Width - BORDER - BORDER, ClientRectangle.Height - BORDER - BORDER, BoundsSpecified.All)
        ' The object resizes to the panel only after its bounds are set.
        gggbol = ooKBOX.SizeChange(pnlBOX)
        gggint = CInt(zzAppIniFileOp(2, ""))         'サイズ
    End Sub

    '======================================================
    '======================================================
    '機能：画面移動ED
    '引数：
    '戻値：
    '気付：一般
    '======================================================
    '======================================================
    Private Sub frmMelbemex_Move(sender As Object, e As EventArgs) Handles Me.Move
        ' A move only records the new position; the layout stays unchanged.
        gggint = CInt(zzAppIniFileOp(2, ""))         'サイズ
    End Sub

    '******************************************************************************
    '******************************************************************************

    '======================================================
    '======================================================
    '機能：このアプリについて
    '引数：
    '戻値：
    '気付：一般
    '======================================================
    '======================================================
    Private Sub ooKBOX_イベント_このアプリについて_DlgShow_Click() Handles ooKBOX.イベント_このアプリについて_DlgShow_Click
        ' The dialog is disposed as soon as AboutBoxShow returns.
        Dim frm As New 四frmDlgAbout
        frm.AboutBoxShow(Me)
        frm.Dispose()
    End Sub

    '======================================================
    '======================================================
    '機能：このアプリを終了
    '引数：
    '戻値：
    '気付：一般
    '======================================================
    '======================================================
    Private Sub ooKBOX_イベント_このアプリを終了_Click() Handles ooKBOX.イベント_このアプリを終了_Click
        ' Close raises FormClosing, so exiting from the menu saves the INI just as closing the
        ' window does.
        Me.Close()
    End Sub
End Class
