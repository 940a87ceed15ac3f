Module 四frmDlgMsgBoxTextOKCANBas
    '必要なbas CC共通bas

    'モードレスコンソール
    Public Function ⅩMsgBox四frmDlgMsgBoxTextOKCANshow(rShow0_False_Show1_True As Boolean, rOK_0_OKCAN_1 As Int32, ByVal rOwner As Form,
            ByVal rMsgBoxWndText As String, ByVal MsgStr As String,
        Optional ByVal rBackColor As Int32 = -1, Optional ByRef rForeColor As Int32 = -1, Optional ByVal rFontSize As Single = 11, Optional フォント名 As String = "") As Boolean
        Try
            Dim frm As New 四frmDlgMsgBoxTextOKCAN
            Dim RET = frm.aaDlgShow1(rShow0_False_Show1_True, rOK_0_OKCAN_1, rOwner, rMsgBoxWndText, MsgStr, rBackColor, rForeColor, rFontSize, フォント名)
            ' Disposed when it was shown modal, as the flag or OK/Cancel asks; a modeless form is
            ' still open when aaDlgShow1 returns.
            If rShow0_False_Show1_True Or rOK_0_OKCAN_1 = 1 Then frm.Dispose()
            Return RET
        Catch ex As Exception
            ' Failure reports False, the same as Cancel.
            Return False
        End Try
    End Function

    End Module
