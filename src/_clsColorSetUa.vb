' Draws a color picker into the bitmap of a WinForms PictureBox and turns mouse actions on it into
' color-change events. The image holds a central grid of p×p planes (p = CboxMainPich234, 2 to 4):
' red picks the plane, green the cell column and blue the cell row. Four strips around the grid
' show gradations of the current main color, and the two top corners are buttons that cycle the
' pitch and the gradation type. A constructor or UaColorBox_PictureBox_New builds the PictureBox,
' bitmap and selection frame in zzBmpObjctsMake; zzMake then pushes every setting through the
' public properties, and zzSetSizeDraw sizes the bitmap, marks the box loaded and draws through
' zzCboxReDrawDo and zzDrawMain. Setters and mouse handlers share mChaneMode, mEventMouseUp and
' m描画呼び出し原因 to tell the drawing and event code why a change happened, and setting CboxCurMainColor
' cascades into CboxCurColor.
Option Explicit On
Imports System
Imports System.Drawing

''' <summary>
''' Each instance owns one PictureBox (mPCB) and one selection frame object (m枠); zzBmpObjctsMake
''' creates both and zzBmpObjctsDel releases both.
''' </summary>
Public Class 五clsColorSetUa
    ''' <summary>
    ''' WithEvents lets the Handles clauses below receive this PictureBox's mouse and Disposed
    ''' events; assigning another box moves those handlers to it.
    ''' </summary>
    Private WithEvents mPCB As PictureBox = Nothing
    ''' <summary>
    ''' Limits for requested width and height, used by zzSetSizeDraw and CboxNewLocationSizeSet
    ''' before the value is made even.
    ''' </summary>
    Private Const cサイズ最小 As Integer = 100
    Private Const cサイズ最大 As Integer = 4000
    ''' <summary>
    ''' Default bounds for the constructor that takes only the loading flag and the parent.
    ''' </summary>
    Private Const c既定Left As Integer = 20
    Private Const c既定Top As Integer = 20
    Private Const c既定Width As Integer = 260
    Private Const c既定Height As Integer = 260

    ''' <summary>
    ''' Reason code read by zzDrawMain: 0 draws everything, c原因再計算と中心部の描画は不要 skips the layout and
    ''' centre grid, values from m原因クリック_5_6_ボタン_DN up to below m原因クリック_5_6_ボタン_UP skip all drawing,
    ''' and values at or above _UP skip grid, strips and outer frame but still draw the two buttons.
    ''' zzDrawMain sets it back to 0 once its Try block has run.
    ''' </summary>
    Dim m描画呼び出し原因 As Integer = 0
    Const c原因再計算と中心部の描画は不要 As Integer = 124      ' 禁止してもよい描画(Integer型定数)
    Dim m原因クリック_5_6_ボタン_DN As Integer = 1000
    Dim m原因クリック_5_6_ボタン_UP As Integer = 2000
    ''' <summary>
    ''' Set True by zz選択枠をセット when zzグラデ領域描画すぐに has just repainted; the next zzCboxReDrawDo(False)
    ''' clears it and skips one full draw, while CboxReDraw ignores it.
    ''' </summary>
    Dim m選択枠の設定原因 As Boolean = False
    ''' <summary>
    ''' Layout filled by zzDrawMain: index 0 is the centre grid, 1 to 4 the top, right, bottom and
    ''' left strips, 5 to 8 the corners clockwise from top-left, with 5 and 6 acting as buttons. The
    ''' mRcGD arrays hold strip segments at indexes 1 to p×p×p, which is 64 at most for pitch 4.
    ''' </summary>
    Dim mRects(8), mRcGD上(64), mRcGD右(64), mRcGD下(64), mRcGD左(64) As RECT
    ''' <summary>
    ''' The whole bitmap is filled with this color before anything else is drawn; the mouse code
    ''' ignores pixels of this value, and the color setters turn it into white so a chosen color
    ''' never matches it.
    ''' </summary>
    Const cLineColor As Integer = &HFEFEFE
    ''' <summary>
    ''' Why the current change happens; it goes out with the color events and decides in
    ''' CboxCurColor whether the value is copied into the main color. Code that changes it sets it
    ''' back to 外部からの設定 afterwards.
    ''' </summary>
    Dim mChaneMode As EnmColorChangeMode
    ''' <summary>
    ''' True while a mouse release is being applied; the setters then raise their events even if the
    ''' color did not change, and pass the flag along.
    ''' </summary>
    Dim mEventMouseUp As Boolean
    ''' <summary>
    ''' Bitmap size seen by the last zzDrawMain.
    ''' </summary>
    Dim mImgWD As Integer = 0
    Dim mImgHT As Integer = 0
    '------------------------------------------------
    Dim m枠 As 五clsWakuwaku = Nothing
    Public Event OnCboxMainColorChanged _
                (ByVal rCurMainColor As Integer, ByVal rCurColor As Integer, ByVal rChangeMode As EnmColorChangeMode, ByVal rEventMouseUp As Boolean)
    Public Event OnCboxColorChanged _
                (ByVal rCurMainColor As Integer, ByVal rCurColor As Integer, ByVal rChangeMode As EnmColorChangeMode, ByVal rEventMouseUp As Boolean)
    Public Event OnCboxPanelMakeEnd_NextCall_ResizeEvent(ByVal rCurMainColor As Integer)
    Public Event OnCboxFirstShown(ByVal rCurMainColor As Integer)
    Public Event OnCboxEnabledChanged(ByVal CboxEnabled As Boolean)
    Public Event OnCboxGradationBoxSizeChanged(ByVal CboxGradationBoxSize As Integer)
    Public Event OnCboxGradationTypeChanged(ByVal CboxGradationType As EnmCboxGradationType)
    Public Event OnCboxMainPich234Changed(ByVal CboxMainPich234 As EnmCboxMainPich, ByVal rCurMainColor As Integer)
    Dim mFlg描画禁止 As Boolean = False
    '-------------------------------------------------
    Dim mDoneColorBoxLoad As Boolean = False    '  COM Load が終わって True
    Dim mDoneFirstShown As Boolean = False    '  二度目はなし
    '-------------------------------------------------
    Dim mOutSideLineColor As Integer = &HFF0000
    ''' <summary>
    ''' Kept as Integer; the properties convert to the enums and limit the values to 1..3 and 2..4.
    ''' </summary>
    Dim mGradationType As Integer = 2
    Dim mEnabled As Boolean = True
    Dim mMainPich234 As Integer = 3
    Dim mCurMainColor As Integer = &HC0C0C0
    Dim mCurColor As Integer = &HC0C0C0
    Dim mOutSideLineWidth As EnmOutSideLineWidth = EnmOutSideLineWidth.OSLW3
    Dim mFrameWidth As EnmFrameWidth = EnmFrameWidth.FRMW3
    Dim mGradationBoxSize As EnmGradationBoxSize = EnmGradationBoxSize.GBS3
    Dim mCellPichX As Integer = 2
    Dim mCellPichY As Integer = 2

    ''' <summary>
    ''' While True, zzDrawMain returns True at once without drawing anything.
    ''' </summary>
    Friend Property Flg描画禁止() As Boolean
        Get
            Return mFlg描画禁止
        End Get
        Set(ByVal Value As Boolean)
            mFlg描画禁止 = Value
        End Set
    End Property
    '-------------------------------------------------
    '新規生成方法１．PictureBox のインスタンスは親
    '                コントロールで生成済. 但し Image は
    '                セット済とは限らない.
    '                成功で True
    Friend Function UaColorBox_PictureBox_New(ByVal rPCB As PictureBox _
                        , ByVal rEnabled As Boolean _
                        , ByVal rMainPich234 As EnmCboxMainPich _
                        , ByVal rGradationBoxSize As EnmGradationBoxSize _
                        , ByVal rGradationType As EnmCboxGradationType _
                        , ByVal rFrameWidth As EnmFrameWidth _
                        , ByVal rOutSideLineWidth As EnmOutSideLineWidth _
                        , ByVal rOutSideLineColor As Integer _
                        , ByVal rCurMainColor As Integer) As Boolean
        If rPCB Is Nothing Then
            MsgBox("ERROR in " & Me.ToString & ".New()" & vbCrLf _
                & "MyBase コントロール ( PictureBox ) の指定が必要です。" _
                , MsgBoxStyle.OkOnly)
            Return False
        End If
        mDoneColorBoxLoad = False
        ' The supplied PictureBox becomes mPCB and gets a new bitmap of its client size; on
        ' failure zzBmpObjctsMake has already disposed it and mPCB is Nothing.
        With rPCB
            gggbol = zzBmpObjctsMake(.ClientRectangle.Width, .ClientRectangle.Height, rPCB)
        End With
        ' Only a box whose bitmap and frame were made goes on to zzMake, which applies all
        ' settings and sizes the box from its own current bounds.
        If Me.mPCB IsNot Nothing Then
            Dim Draw As Boolean = True
            Dim DoReSize As Boolean = True
            gggbol = _
                zzMake(DoReSize _
                        , Me.mPCB.Left, Me.mPCB.Top _
                        , Me.mPCB.ClientRectangle.Width, Me.mPCB.ClientRectangle.Height _
                        , rEnabled, rMainPich234 _
                        , rGradationBoxSize, rGradationType _
                        , rFrameWidth, rOutSideLineWidth, rOutSideLineColor _
                        , rCurMainColor)
            Draw = False
            ' Assigning the main color to itself after loading redraws strips and selection frame,
            ' and raises OnCboxMainColorChanged only if mEventMouseUp is set or the stored value
            ' differs.
            Me.CboxCurMainColor() = Me.CboxCurMainColor()
            ' zzMake disposes and clears the PictureBox when sizing fails.
            Return (Me.mPCB IsNot Nothing)
        Else
            Return False
        End If
    End Function
    '-------------------------------------------------
    Friend Sub UaColorBox_SizeChanged()
        ' Mode 2 of zzSetSizeDraw takes the box's present bounds, makes the size even and within
        ' limits, replaces the bitmap if its size no longer matches, and redraws.
        If Me.mPCB Is Nothing Then Exit Sub
        With Me.mPCB
            gggbol = zzSetSizeDraw(2, .Left, .Top, .ClientRectangle.Width, .ClientRectangle.Height)
        End With
        ' The first call after construction counts as the first showing: OnCboxFirstShown fires
        ' once per instance, and zzDrawMain raises its setting-changed events only after this flag
        ' is set.
        If Me.mDoneFirstShown = False Then
            Me.mDoneFirstShown = True
            RaiseEvent OnCboxFirstShown(Me.CboxCurMainColor)
        End If
    End Sub
    ''' <summary>
    ''' Leaves mPCB Nothing; nothing draws until a box is attached through
    ''' UaColorBox_PictureBox_New.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        mDoneColorBoxLoad = False
        mPCB = Nothing
    End Sub
    ''' <summary>
    ''' Uses the default bounds and the field defaults for every setting.
    ''' </summary>
    Public Sub New(ByRef wflg_o色見本Loading As Boolean, ByVal rParent As Control)
        MyBase.New()
        gggbol = New_COM(wflg_o色見本Loading, rParent _
            , c既定Left, c既定Top, c既定Width, c既定Height _
            , mEnabled, CType(mMainPich234, EnmCboxMainPich), mGradationBoxSize _
            , CType(mGradationType, EnmCboxGradationType), mFrameWidth _
            , mOutSideLineWidth, mOutSideLineColor, mCurMainColor)
    End Sub
    Public Sub New(ByRef wflg_o色見本Loading As Boolean, ByVal rParent As Control _
        , ByVal rサイズ設定用ラベル As Label _
        , Optional ByVal rEnabled As Boolean = True _
        , Optional ByVal rMainPich234 As EnmCboxMainPich = EnmCboxMainPich.Pich3 _
        , Optional ByVal rGradationBoxSize As EnmGradationBoxSize = EnmGradationBoxSize.GBS3 _
        , Optional ByVal rGradationType As EnmCboxGradationType = EnmCboxGradationType.g2 _
        , Optional ByVal rFrameWidth As EnmFrameWidth = EnmFrameWidth.FRMW3 _
        , Optional ByVal rOutSideLineWidth As EnmOutSideLineWidth = EnmOutSideLineWidth.OSLW3 _
        , Optional ByVal rOutSideLineColor As Integer = &HFF0000 _
        , Optional ByVal rCurMainColor As Integer = &HC0C0C0)
        MyBase.New()
        ' The label only marks where and how big the box should be; it is hidden and its bounds
        ' are passed on.
        If rサイズ設定用ラベル Is Nothing Then
            MsgBox("ERROR in " & Me.ToString & ".New()" & vbCrLf _
                & "サイズ設定用ラベル ( Label ) の指定が必要です。" _
                , MsgBoxStyle.OkOnly)
            Exit Sub
        End If
        With rサイズ設定用ラベル
            .Visible = False
            gggbol = New_COM(wflg_o色見本Loading, rParent _
                , .Left, .Top, .Width, .Height, rEnabled, rMainPich234 _
                , rGradationBoxSize, rGradationType, rFrameWidth _
                , rOutSideLineWidth, rOutSideLineColor, rCurMainColor)
        End With
    End Sub
    ''' <summary>
    ''' Same as the label overload, with explicit bounds.
    ''' </summary>
    Public Sub New(ByRef wflg_o色見本Loading As Boolean, ByVal rParent As Control _
        , ByVal rLeft As Integer, ByVal rTop As Integer _
        , ByVal rWidth As Integer, ByVal rHeight As Integer _
        , Optional ByVal rEnabled As Boolean = True _
        , Optional ByVal rMainPich234 As EnmCboxMainPich = EnmCboxMainPich.Pich3 _
        , Optional ByVal rGradationBoxSize As EnmGradationBoxSize = EnmGradationBoxSize.GBS3 _
        , Optional ByVal rGradationType As EnmCboxGradationType = EnmCboxGradationType.g2 _
        , Optional ByVal rFrameWidth As EnmFrameWidth = EnmFrameWidth.FRMW3 _
        , Optional ByVal rOutSideLineWidth As EnmOutSideLineWidth = EnmOutSideLineWidth.OSLW3 _
        , Optional ByVal rOutSideLineColor As Integer = &HFF0000 _
        , Optional ByVal rCurMainColor As Integer = &HC0C0C0)
        MyBase.New()
        gggbol = New_COM(wflg_o色見本Loading, rParent _
            , rLeft, rTop, rWidth, rHeight, rEnabled, rMainPich234 _
            , rGradationBoxSize, rGradationType, rFrameWidth _
            , rOutSideLineWidth, rOutSideLineColor _
            , rCurMainColor)
    End Sub
    Private Function New_COM(ByRef wflg_o色見本Loading As Boolean, ByVal rParent As Control, ByVal rLeft As Integer, ByVal rTop As Integer _
        , ByVal rWidth As Integer, ByVal rHeight As Integer, ByVal rEnabled As Boolean _
        , ByVal rMainPich234 As EnmCboxMainPich _
        , ByVal rGradationBoxSize As EnmGradationBoxSize _
        , ByVal rGradationType As EnmCboxGradationType _
        , ByVal rFrameWidth As EnmFrameWidth _
        , ByVal rOutSideLineWidth As EnmOutSideLineWidth _
        , ByVal rOutSideLineColor As Integer _
        , ByVal rCurMainColor As Integer) As Boolean
        '-------------------------------------------------
        mDoneColorBoxLoad = False
        ' Without a parent nothing is created and mPCB stays as it was.
        If rParent Is Nothing Then
            MsgBox("ERROR in " & Me.ToString & ".New" _
                & "(....)" & vbCrLf & "親コントロール ( rParent As Control ) の指定が必要です。" _
                , MsgBoxStyle.OkOnly)
            Return False
        End If
        ' A new PictureBox with bitmap and frame is made first; it must exist before it can be
        ' parented.
        gggbol = zzBmpObjctsMake(rWidth, rHeight)
        If mPCB IsNot Nothing Then
            mPCB.Parent = rParent
        Else
            Return False
        End If
        ' The ByRef flag lets the caller see that construction is in progress; it stays True until
        ' the main color has been applied below.
        wflg_o色見本Loading = True
        '-------------------------------------------------
        Dim DoReSize As Boolean = True
        gggbol = _
        zzMake(DoReSize _
               , rLeft, rTop, rWidth, rHeight _
               , rEnabled, rMainPich234 _
               , rGradationBoxSize, rGradationType _
               , rFrameWidth, rOutSideLineWidth, rOutSideLineColor _
               , rCurMainColor)
        ' Applied again because zzMake's own assignment ran before zzSetSizeDraw marked the box
        ' loaded and so only stored the value; this one redraws and can raise
        ' OnCboxMainColorChanged.
        Me.CboxCurMainColor() = rCurMainColor
        wflg_o色見本Loading = False
        '-------------------------------------------------
        Return True
    End Function
    ''' <summary>
    ''' Releases frame, bitmap and PictureBox and clears mPCB.
    ''' </summary>
    Public Overloads Sub Dispose()
        If mPCB IsNot Nothing Then Me.zzBmpObjctsDel()
        Me.mPCB = Nothing
    End Sub
    Private Sub mPCB_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles mPCB.Disposed

    End Sub
    '-------------------------------------------------------------------------------
    Private Function zzMake(ByRef wflg_o色見本Loading As Boolean, ByVal rLeft As Integer, ByVal rTop As Integer _
                 , ByVal rWidth As Integer, ByVal rHeight As Integer _
                 , Optional ByVal rEnabled As Boolean = True _
                 , Optional ByVal rMainPich234 As EnmCboxMainPich = EnmCboxMainPich.Pich3 _
                 , Optional ByVal rGradationBoxSize As EnmGradationBoxSize = EnmGradationBoxSize.GBS3 _
                 , Optional ByVal rGradationType As EnmCboxGradationType = EnmCboxGradationType.g2 _
                 , Optional ByVal rFrameWidth As EnmFrameWidth = EnmFrameWidth.FRMW3 _
                 , Optional ByVal rOutSideLineWidth As EnmOutSideLineWidth = EnmOutSideLineWidth.OSLW3 _
                 , Optional ByVal rOutSideLineColor As Integer = &HFF0000 _
                 , Optional ByVal rCurMainColor As Integer = &HC0C0C0 _
                 ) As Boolean
        Dim wRET As Boolean = False
        ' Settings go through the properties so each one is range-limited; before zzSetSizeDraw
        ' marks the box loaded, the setters' redraws do nothing and the color setters only store.
        wflg_o色見本Loading = True
        Try
            If mPCB Is Nothing Then Exit Function
            CboxEnabled = rEnabled
            CboxMainPich234 = rMainPich234
            CboxGradationBoxSize = rGradationBoxSize
            CboxGradationType = rGradationType
            CboxFrameWidth = rFrameWidth
            CboxOutSideLineWidth = rOutSideLineWidth
            CboxOutSideLineColor = rOutSideLineColor
            CboxCurMainColor = rCurMainColor

            ' Mode 1 makes the size even and within limits, sets bounds and bitmap, marks the box
            ' loaded and draws; on failure the frame and PictureBox are torn down so mPCB reads
            ' Nothing.
            If zzSetSizeDraw(1, rLeft, rTop, rWidth, rHeight) = False Then
                gggbol = m枠.aa_Delete()
                m枠 = Nothing
                mPCB.Dispose()
                mPCB = Nothing
                Return False
            End If
            wRET = (mPCB IsNot Nothing)
        Catch ee As Exception
            MsgBox("ERROR in Make_1_Del_2()" & gggCR2 & ee.ToString)
            wRET = False
        End Try
        wflg_o色見本Loading = False
        Return wRET
    End Function

    Private Function zzBmpObjctsMake(ByVal rWidth As Integer, ByVal rHeight As Integer _
                               , Optional ByVal PCB As PictureBox = Nothing) As Boolean
        '-------------------------------------------------
        Me.mPCB = PCB
        ' With no box supplied a new one is created; a supplied one is used as it is and replaces
        ' any previous mPCB reference.
        If mPCB Is Nothing Then mPCB = New PictureBox
        If mPCB IsNot Nothing Then
            With mPCB
                '-------------------------------------------------
                .BorderStyle = BorderStyle.None
                .SizeMode = PictureBoxSizeMode.Normal
                ' Bitmap sized as requested; zzSetSizeDraw later replaces it if the even, limited
                ' size differs.
                .Image = New Bitmap(rWidth, rHeight)
                If .Image IsNot Nothing Then
                    ' The frame is created on the box and brought to the front; success needs
                    ' every one of these steps.
                    m枠 = New 五clsWakuwaku
                    If m枠.aa_Make(Me.mPCB, 1, Color.Red) = True Then
                        If m枠.aa_BringToFront() = True Then Return True
                    End If
                End If
            End With
        End If
        ' Any failed step releases what was made so far, so a False result leaves mPCB Nothing.
        gggbol = zzBmpObjctsDel()
        Return False
    End Function
    Private Function zzBmpObjctsDel() As Boolean
        ' Frame first, then bitmap, then box; returns True even when there was nothing to release.
        If mPCB IsNot Nothing Then
            If m枠 IsNot Nothing Then
                gggbol = m枠.aa_Delete()
                m枠 = Nothing
            End If
            If mPCB IsNot Nothing Then
                If mPCB.Image IsNot Nothing Then mPCB.Image.Dispose()
                mPCB.Dispose()
                mPCB = Nothing
            End If
        End If
        Return True
    End Function
    Private Function zzSetSizeDraw(ByVal Make1_ReSize2_Draw3 As Integer _
              , ByVal rLeft As Integer, ByVal rTop As Integer _
              , ByVal rWidth As Integer, ByVal rHeight As Integer) As Boolean
        Static zz呼出回数 As Integer
        If Me.mPCB Is Nothing Then Return False
        ' Modes 1 and 2 both resize from the given bounds; any other value, such as the 3 used by
        ' zzmPCB_WndAllRefresh, only redraws at the present size.
        Select Case Make1_ReSize2_Draw3
            Case 1, 2   'rWidth,rHeightで
                ' Example: a requested width of 261 passed through Ⅹ数値範囲Int within the 100 and
                ' 4000 limits gives 261 \ 2 = 130, times 2 = 260, so the size is always even.
                Dim NewiWidth As Integer = 2 * (Ⅹ数値範囲Int(cサイズ最小, cサイズ最大, rWidth) \ 2)
                Dim NewiHeight As Integer = 2 * (Ⅹ数値範囲Int(cサイズ最小, cサイズ最大, rHeight) \ 2)
                With mPCB
                    ' Bounds are set only when the size changes; a negative left or top becomes 0.
                    If (.Width <> NewiWidth) Or (.Height <> NewiHeight) Then
                        .SetBounds(Math.Max(0, rLeft), Math.Max(0, rTop) _
                            , NewiWidth, NewiHeight, BoundsSpecified.All)
                    End If
                    ' A bitmap of another size is disposed and a new one of the new size is made.
                    If .Image Is Nothing Then
                    ElseIf (.Image.Width <> NewiWidth) Or (.Image.Height <> NewiHeight) Then
                        .Image.Dispose()
                        .Image = Nothing
                    End If
                    If .Image Is Nothing Then
                        .Image = New Bitmap(NewiWidth, NewiHeight)
                    End If
                    ' Clears the skip flag so the draw that follows is a full one.
                    m選択枠の設定原因 = False
                    zz呼出回数 = zz呼出回数 + 1
                End With
            Case Else
                Exit Select
        End Select
        '最後に
        If Me.mPCB.Image Is Nothing Then Return False
        ' Reaching here with a bitmap marks the box loaded, which enables the setters' redraws and
        ' events. The draw is unforced, but every path here has just cleared m選択枠の設定原因, so
        ' zzDrawMain runs.
        mDoneColorBoxLoad = True
        Return Me.zzCboxReDrawDo(False)
    End Function
    Private Function GetSize(ByRef wWidth As Integer, ByRef wHeight As Integer) As Boolean
        ' Reports the bitmap size rather than the control size; False when there is no box or
        ' bitmap.
        If Me.mPCB Is Nothing Then Return False
        With mPCB
            If .Image Is Nothing Then Return False
            With .Image
                wWidth = .Width
                wHeight = .Height
            End With
        End With
        Return True
    End Function
    '-------------------------------------------------------------------------------
    '   コントロール(PictureBox.Image)を.Refresh
    '-------------------------------------------------------------------------------
    Public Function CboxReDraw() As Boolean
        ' Forces a full draw even if m選択枠の設定原因 is set.
        Return Me.zzCboxReDrawDo(True)
    End Function
    Private Function zzCboxReDrawDo(ByVal DoDrawAllWays As Boolean) As Boolean
        Dim wRET As Boolean = False
        ' Drawing goes through a GDI device context on the bitmap; the HDC is released before the
        ' box is refreshed so the new bitmap content is shown.
        Dim gg As Graphics = Graphics.FromImage(mPCB.Image)
        If gg IsNot Nothing Then
            Dim hdc As IntPtr = gg.GetHdc
            If hdc <> IntPtr.Zero Then
                '-------------------------------------------------
                If DoDrawAllWays = False And m選択枠の設定原因 = True Then
                    m選択枠の設定原因 = False
                    wRET = True
                Else
                    wRET = zzDrawMain(CInt(hdc))
                End If
                gg.ReleaseHdc(hdc)
                Me.mPCB.Refresh()
            End If
            gg.Dispose()
            '-------------------------------------------------
        End If
        Return wRET
    End Function
    '-------------------------------------------------
    '   .Refresh
    Public Sub CboxRefresh()
        If Me.mPCB Is Nothing Then Exit Sub
        Me.mPCB.Refresh()
    End Sub

    Public Function Cbox色1色2は現在モードでの誤差範囲内で同じ(ByVal 色1 As Color, ByVal 色2 As Color) As Boolean
        ' Converts both colors to Win32 integer form (red in the low byte) and compares with the
        ' integer overload.
        Dim int色1 As Integer = ColorTranslator.ToWin32(色1)
        Dim int色2 As Integer = ColorTranslator.ToWin32(色2)
        Return Me.Cbox色1色2は現在モードでの誤差範囲内で同じ(int色1, int色2)
    End Function
    Public Function Cbox色1色2は現在モードでの誤差範囲内で同じ(ByVal 色1 As Integer, ByVal 色2 As Integer) As Boolean
        Dim rr1, gg1, bb1, gp1, rr2, gg2, bb2, gp2 As Integer
        Dim w許容誤差 As Integer, ret As Boolean = False
        ' Tolerance is half the step between grid levels, 256/(p×p)/2: 32 for pitch 2, CInt(14.22)
        ' = 14 for pitch 3 and 8 for pitch 4. Colors match when every channel differs by at most
        ' that much.
        w許容誤差 = CInt((256 / (Me.CboxMainPich234 * Me.CboxMainPich234)) / 2)
        gggint = Ⅹ色RGB値(色1, rr1, gg1, bb1)
        gggint = Ⅹ色RGB値(色2, rr2, gg2, bb2)
        ret = ((Math.Abs(rr1 - rr2) <= w許容誤差) And (Math.Abs(gg1 - gg2) <= w許容誤差) And (Math.Abs(bb1 - bb2) <= w許容誤差))
        Return ret
    End Function
    Public Function CboxColor_to_INT(ByVal Color構造体 As System.Drawing.Color) As Integer
        Return ColorTranslator.ToWin32(Color構造体)
    End Function

    Public Function CboxColor_from_INT(ByVal IntVal色 As Integer) As System.Drawing.Color
        Return ColorTranslator.FromWin32(IntVal色)
    End Function
    Public Function CboxColorIntValHexStr(ByVal ColorINT As Integer) As String
        ' Example: &HC0C0C0 gives Hex "C0C0C0", padded to "00C0C0C0" and returned as
        ' "&H00C0C0C0&"; a negative value yields its full eight hex digits.
        Return "&H" & Right("00000000" & Hex(ColorINT), 8) & "&"
    End Function
    '-------------------------------------------------------------------------------
    '   パネルの背景色と文字色（白黒反転色）をコントロールにセットする
    '   -------------------------------------------------------------------------------
    ' 背景色をコントロールにセット
    ' rDoControlRefresh 文字色をコントロールにセットし,当該コントロールを Refresh する
    Public Function CboxCurColorAndTextSetIntoControl(ByRef wCont As Control, ByVal rSetTextColorIntVal As Boolean, ByVal rDoControlRefresh As Boolean) As Boolean
        Try
            With wCont
                ' Back color is the current color; with rSetTextColorIntVal the text shows its hex
                ' form in the selection frame's present color (yellow or red, see zz選択枠をセット).
                Dim CurColor As Integer = Me.CboxCurColor
                .BackColor = CboxColor_from_INT(CurColor)
                If rSetTextColorIntVal = True Then
                    ' Without a frame object this line throws; the Catch shows the error and
                    ' returns False.
                    .ForeColor = Me.CboxHitBoxLineColorNow
                    .Text = CboxColorIntValHexStr(CurColor)
                End If
                If rDoControlRefresh = True Then
                    .Refresh()
                End If
            End With
            Return True
        Catch ee As Exception
            MsgBox("ERROR in UaColorBox.CurColorAndTextSetIntoControl() " & vbCrLf & vbCrLf & ee.ToString)
            Return False
        End Try
    End Function
    '-------------------------------------------------------------------------------
    '   コントロール背景色 = 現在の色
    '   -------------------------------------------------------------------------------
    Public Function CboxCurColorSetIntoControlBackOrFore(ByRef wCont As Control _
                        , ByVal rSet_BackTrue_ForeFalse As Boolean _
                        , ByVal rDoControlRefresh As Boolean) As Boolean
        Try
            With wCont
                ' One color goes to either BackColor or ForeColor, never both.
                Dim wBackColor As System.Drawing.Color = CboxColor_from_INT(Me.CboxCurColor)
                If rSet_BackTrue_ForeFalse = True Then
                    .BackColor = wBackColor
                Else
                    .ForeColor = wBackColor
                End If
                If rDoControlRefresh = True Then .Refresh()
            End With
            Return True
        Catch ee As Exception
            MsgBox("ERROR in UaColorBox.CurColorSetIntoControlBackOrFore() " & vbCrLf & vbCrLf & ee.ToString)
            Return False
        End Try
    End Function
    '-------------------------------------------------------------------------------
    '   パネル左上座標と幅,高さをセット
    '   -------------------------------------------------------------------------------
    Public Sub CboxNewLocationSizeSet(ByVal rLeft As Integer, ByVal rTop As Integer, ByVal rWidth As Integer, ByVal rHight As Integer)
        ' Uses the same even, limited size as zzSetSizeDraw but only moves and sizes the
        ' PictureBox; the bitmap keeps its old size until zzSetSizeDraw runs again, as through
        ' UaColorBox_SizeChanged. Negative left or top pass through unchanged here, and a box
        ' without a parent is left alone.
        If mPCB Is Nothing Then Exit Sub
        Dim wParent As Control = mPCB.Parent
        If wParent Is Nothing Then Exit Sub
        Dim NewiWidth As Integer = 2 * (Ⅹ数値範囲Int(cサイズ最小, cサイズ最大, rWidth) \ 2)
        Dim NewiHeight As Integer = 2 * (Ⅹ数値範囲Int(cサイズ最小, cサイズ最大, rHight) \ 2)
        Dim NewLeft As Integer = rLeft
        Dim NewTop As Integer = rTop
        Me.mPCB.SetBounds(NewLeft, NewTop, NewiWidth, NewiHeight, BoundsSpecified.All)
    End Sub
    '-------------------------------------------------------------------------------
    '   パネル上マウスイベント
    '   -------------------------------------------------------------------------------
    Private Sub mPCB_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles mPCB.MouseDown
        ' Modes passed to MouseEvent are 1 down, 2 move and 3 up; the returned color is not used
        ' by the handlers.
        Dim w背景色 As Integer = Me.MouseEvent(1, e.X, e.Y, 0)
    End Sub
    Private Sub mPCB_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles mPCB.MouseMove
        Dim w背景色 As Integer = Me.MouseEvent(2, e.X, e.Y, 0)
        ' Move and up refresh the box so button and frame changes show at once.
        Me.mPCB.Refresh()
    End Sub
    Private Sub mPCB_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles mPCB.MouseUp
        Dim w背景色 As Integer = Me.MouseEvent(3, e.X, e.Y, 0)
        Me.mPCB.Refresh()
    End Sub
    Private Function MouseEvent(ByVal rDown1_Move2_Up3 As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal ErrorRetColor As Integer) As Integer
        ' Static locals keep the drag state between calls: whether a button is held, where it went
        ' down, and which corner button (5 or 6, else 0) was pressed.
        Static m_down As Boolean
        Static m_lastx As Integer
        Static m_lasty As Integer
        Static m_block As Integer
        Dim i, ccc As Integer  'VB.6 互換
        Dim Xz, Yz As Integer
        mEventMouseUp = False
        If rDown1_Move2_Up3 = 3257 Then
            Return CInt(IIf(m_down, 2976, 0))
        ElseIf Me.CboxEnabled = False Then
            m_down = False
            Return ErrorRetColor
        ElseIf mPCB Is Nothing Then
            Return ErrorRetColor
        End If
        ' A press on a corner button draws it pressed, with inverted colors, and returns the
        ' button index without picking a color.
        If rDown1_Move2_Up3 = 1 Then
            m_down = True
            m_lastx = X
            m_lasty = Y
            m_block = 0   'VB互換
            For i = 5 To 6
                If ⅩRect内にXY座標がある(X, Y, mRects(i)) Then
                    m_block = i
                    gggbol = zzBtnDrawInImageすぐに(False, m_block)
                    Return i
                End If
            Next
        End If
        ' While held, presses and moves away from the buttons pick the pixel under the pointer;
        ' points outside the bitmap leave ccc at -1 and pick nothing.
        If m_down Then
            mEventMouseUp = False
            If m_block > 0 Then
            Else
                ccc = -1
                Dim bm As Bitmap
                bm = mPCB.Image
                If 0 > X Or 0 > Y Or bm.Width - 1 < X Or bm.Height - 1 < Y Then
                Else
                    Dim cp As Color = bm.GetPixel(X, Y)
                    ccc = Color_to_INT(cp)
                    ' Pixels of cLineColor are background, not a color choice, and are ignored.
                    If ccc <> cLineColor And ccc >= 0 Then
                        ' A release inside the grid is applied once, below, from the cell position.
                        If rDown1_Move2_Up3 <> 3 Or Not ⅩRect内にXY座標がある(X, Y, mRects(0)) Then ccc = MouseEvent_SUB(rDown1_Move2_Up3, X, Y, ccc)
                        ' Presses and moves end here; only a release goes on to the click handling
                        ' below.
                        If rDown1_Move2_Up3 <> 3 Then Return ccc
                    End If
                End If
            End If
        End If
        ' On release, a movement under 3 pixels in both axes counts as a click on a corner button.
        If rDown1_Move2_Up3 = 3 Then
            If m_down Then
                mEventMouseUp = True
                Dim iPichNew As Boolean = False, iGradientTypeNew As Boolean = False
                If Math.Abs(m_lastx - X) < 3 And Math.Abs(m_lasty - Y) < 3 Then
                    If ⅩRect内にXY座標がある(X, Y, mRects(5)) Then
                        ' Pitch cycles 2, 3, 4, then back to 2; the setter redraws the whole box
                        ' and resets the current color to the main color.
                        Dim iPich As Integer = CboxMainPich234 + 1
                        If iPich > 4 Then
                            Me.CboxMainPich234 = EnmCboxMainPich.Pich2
                        Else
                            Me.CboxMainPich234 = CType(iPich, EnmCboxMainPich)
                        End If
                        iPichNew = True
                    ElseIf ⅩRect内にXY座標がある(X, Y, mRects(6)) Then
                        ' Gradation type cycles 1, 2, 3, then back to 1. The mode makes the
                        ' setter's CboxCurColor assignment redraw the strips, report a gradation
                        ' change and leave the main color alone.
                        Dim iGradient As Integer = CboxGradationType + 1
                        iGradientTypeNew = True
                        Me.mChaneMode = EnmColorChangeMode.グラデーションチェンジ
                        If iGradient > 3 Then
                            Me.CboxGradationType = EnmCboxGradationType.g1
                        Else
                            Me.CboxGradationType = CType(iGradient, EnmCboxGradationType)
                        End If
                        Me.mChaneMode = EnmColorChangeMode.外部からの設定
                    End If
                Else
                    ' A drag that began on a button but moved away only restores its raised look.
                    If m_block = 5 Or m_block = 6 Then gggbol = zzBtnDrawInImageすぐに(True, m_block)
                End If
                ' A release inside the grid applies the cell under the pointer once, with
                ' mEventMouseUp set, taking the color from the position through zzColorValGetSetXY
                ' rather than from the pixel.
                If ⅩRect内にXY座標がある(X, Y, mRects(0)) Then
                    ccc = zzColorValGetSetXY(1, 0, X, Y, Xz, Yz)
                    If ccc <> cLineColor And ccc >= 0 Then
                        gggint = MouseEvent_SUB(rDown1_Move2_Up3, X, Y, ccc)
                    End If
                End If
                ' Flags are reset so later changes from outside report 外部からの設定 and no mouse-up.
                Me.mEventMouseUp = False
                Me.mChaneMode = EnmColorChangeMode.外部からの設定
            End If
            ' Every release ends the drag, whatever was hit.
            m_down = False
            m_lastx = X
            m_lasty = Y
            m_block = 0   'VB互換
        End If
    End Function

    Private Function MouseEvent_SUB(ByVal rDown1_Move2_Up3 As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal ccc As Integer) As Integer
        Dim IsInHitBox1, IsInBtn123 As Boolean
        Dim Xz, Yz As Integer
        If ccc <> cLineColor And ccc >= 0 Then
            Dim MouseEvent_SUB_ccc As Integer = ccc
            ' The area hit decides the effect: the grid sets the main color, the four strips set
            ' only the current color.
            IsInHitBox1 = ⅩRect内にXY座標がある(X, Y, mRects(0))
            IsInBtn123 = ⅩRect内にXY座標がある(X, Y, mRects(1)) _
                      Or ⅩRect内にXY座標がある(X, Y, mRects(2)) _
                      Or ⅩRect内にXY座標がある(X, Y, mRects(3)) _
                      Or ⅩRect内にXY座標がある(X, Y, mRects(4))
            If IsInHitBox1 Or IsInBtn123 Then
                If rDown1_Move2_Up3 = 3 Then mEventMouseUp = True
                If IsInHitBox1 Then
                    m描画呼び出し原因 = c原因再計算と中心部の描画は不要
                    ' The main color is the cell color snapped by op 2, so it sits exactly on a
                    ' grid level and the frame lands on that cell.
                    MouseEvent_SUB_ccc = zzColorValGetSetXY(1, ccc, X, Y, Xz, Yz)
                    ' Mouse mode goes out with the events and keeps CboxCurColor from copying its
                    ' value back into the main color.
                    mChaneMode = EnmColorChangeMode.マウス移動あるいはキー入力
                    Me.CboxCurMainColor() = zzColorValGetSetXY(2, MouseEvent_SUB_ccc, 0, 0, Xz, Yz)
                    mChaneMode = EnmColorChangeMode.外部からの設定
                ElseIf IsInBtn123 Then
                    MouseEvent_SUB_ccc = ccc
                    mChaneMode = EnmColorChangeMode.マウス移動あるいはキー入力
                    ' A strip pixel becomes only the current color; the main color and the frame
                    ' position stay.
                    Me.CboxCurColor() = ccc
                    mChaneMode = EnmColorChangeMode.外部からの設定
                End If
                m描画呼び出し原因 = 0   ' 再度の禁止指定なければ全描画
            End If
            ' Returns the chosen color, or the pixel color when no area was hit.
            Return MouseEvent_SUB_ccc
        End If
    End Function
    Private Function Color_to_INT(ByVal Color構造体 As System.Drawing.Color) As Integer
        Return ColorTranslator.ToWin32(Color構造体)
    End Function

    Public ReadOnly Property CboxDoneColorBoxLoad() As Boolean
        Get
            Return mDoneColorBoxLoad
        End Get
    End Property
    Public ReadOnly Property CboxDoneFirstShown() As Boolean
        Get
            Return mDoneFirstShown
        End Get
    End Property
    Public ReadOnly Property CboxHitBoxLineColorNow() As System.Drawing.Color
        Get
            ' Reads the frame object's color, which zz選択枠をセット sets from the main color.
            Return m枠.CurColor
        End Get
    End Property
    Public Property CboxOutSideLineColor() As Integer
        Get
            Return Me.mOutSideLineColor
        End Get
        Set(ByVal Value As Integer)
            ' Once loaded, the whole box is redrawn with the new outer line color.
            mOutSideLineColor = Ⅹ色の値の検査修正値(Value)
            gggbol = zzmPCB_WndAllRefresh()
        End Set
    End Property
    Public Enum EnmCboxGradationType As Integer
        g1 = 1
        g2 = 2
        g3 = 3
    End Enum
    Public Property CboxGradationType() As EnmCboxGradationType
        Get
            Return CType(mGradationType, EnmCboxGradationType)
        End Get
        Set(ByVal Value As EnmCboxGradationType)
            ' Resetting the current color to the main color also redraws the strips with the new
            ' gradation type.
            mGradationType = Ⅹ数値範囲Int(1, 3, Value)
            Me.CboxCurColor = Me.CboxCurMainColor
        End Set
    End Property
    Public Property CboxEnabled() As Boolean
        Get
            Return mEnabled
        End Get
        Set(ByVal Value As Boolean)
            mEnabled = Value
            ' The PictureBox itself is enabled or disabled too, so a disabled box gets no mouse
            ' events; the redraw lightens every color and hides the selection frame.
            If mPCB IsNot Nothing Then mPCB.Enabled = Value
            gggbol = zzmPCB_WndAllRefresh()
        End Set
    End Property
    '------------------------------------------------------
    Public Enum EnmCboxMainPich As Integer
        Pich2 = 2
        Pich3 = 3
        Pich4 = 4
    End Enum
    Public Enum EnmColorChangeMode As Integer
        外部からの設定 = 0
        マウス移動あるいはキー入力 = 1
        パネルモード234チェンジ = 2
        グラデーションチェンジ = 3
    End Enum
    Public Property CboxMainPich234() As EnmCboxMainPich
        Get
            Return CType(mMainPich234, EnmCboxMainPich)
        End Get
        Set(ByVal Value As EnmCboxMainPich)
            ' Redraws everything with the new grid, then resets the current color to the main
            ' color; when that assignment raises an event, it reports パネルモード234チェンジ.
            mMainPich234 = Ⅹ数値範囲Int(2, 4, Value)
            gggbol = zzmPCB_WndAllRefresh()
            Me.CboxCurColor = Me.CboxCurMainColor
        End Set
    End Property
    Public Property CboxCurMainColor() As Integer
        Get
            Return mCurMainColor
        End Get
        Set(ByVal Value As Integer)
            Static zz前回MainPich As EnmCboxMainPich
            Dim wColor As Integer
            ' Negative values go through Ⅹ色LONG値, others through Ⅹ色の値の検査修正値; a result still below
            ' 0 is rejected and the color stays unchanged.
            If Value < 0 Then
                wColor = Ⅹ色LONG値(Value)
            Else
                wColor = Ⅹ色の値の検査修正値(Value)
            End If
            ' Turning cLineColor into white keeps the stored color from ever matching the
            ' background the mouse code skips.
            If wColor = cLineColor Then wColor = &HFFFFFF
            If wColor >= 0 Then
                Dim wOldColor As Integer = mCurMainColor
                mCurMainColor = wColor
                ' Before loading, the value is only stored: no drawing, no event and no
                ' CboxCurColor update.
                If mDoneColorBoxLoad = False Then Exit Property
                If mPCB IsNot Nothing Then
                    m描画呼び出し原因 = c原因再計算と中心部の描画は不要
                    ' Passing 0 makes zzグラデ領域描画すぐに take and release its own device context; it
                    ' repaints strips, buttons and corners with the new color and moves the
                    ' selection frame.
                    gggbol = zzグラデ領域描画すぐに(0, True)
                    m描画呼び出し原因 = 0
                    ' The static holds the pitch seen at the previous change; a different pitch
                    ' marks this change as パネルモード234チェンジ for the event, after which the mode
                    ' returns to 外部からの設定.
                    If zz前回MainPich <> CboxMainPich234 Then
                        mChaneMode = EnmColorChangeMode.パネルモード234チェンジ
                        zz前回MainPich = CboxMainPich234
                    End If
                    ' The event fires on a real change or on any mouse release, so clicking the
                    ' already selected cell is still reported.
                    If wOldColor <> mCurMainColor Or mEventMouseUp Then
                        RaiseEvent OnCboxMainColorChanged(mCurMainColor, mCurMainColor, mChaneMode, mEventMouseUp)
                    End If
                    If mChaneMode = EnmColorChangeMode.パネルモード234チェンジ Then mChaneMode = EnmColorChangeMode.外部からの設定
                End If
                ' Every accepted main color after loading is passed on to the current color.
                Me.CboxCurColor = mCurMainColor
            End If
        End Set
    End Property
    Public Property CboxCurColor() As Integer
        Get
            Return mCurColor
        End Get
        Set(ByVal Value As Integer)
            Static zz設定中 As Boolean
            Static zz前回MainPich As EnmCboxMainPich
            ' The guard ends the recursion when this setter pushes its value into
            ' CboxCurMainColor, which in turn sets CboxCurColor again.
            If zz設定中 Then Exit Property
            Dim wColor As Integer
            If Value < 0 Then
                wColor = Ⅹ色LONG値(Value)
            Else
                wColor = Ⅹ色の値の検査修正値(Value)
            End If
            If wColor = cLineColor Then wColor = &HFFFFFF
            If wColor >= 0 Then
                Dim wOldColor As Integer = mCurColor
                mCurColor = wColor
                If mDoneColorBoxLoad = False Then Exit Property
                If mPCB IsNot Nothing Then
                    m描画呼び出し原因 = c原因再計算と中心部の描画は不要
                    gggbol = zzグラデ領域描画すぐに(0, True)
                    m描画呼び出し原因 = 0
                    ' Clears the skip flag that zz選択枠をセット has just set, so the next
                    ' zzCboxReDrawDo(False) draws in full.
                    m選択枠の設定原因 = False
                    If wOldColor <> mCurColor Or mEventMouseUp Then
                        ' Changes made neither by the mouse nor by a gradation change move the
                        ' main color as well; mCurColor then takes the main color, which the
                        ' redraw inside that setter has snapped to a grid level, so both end up
                        ' equal.
                        If mChaneMode <> EnmColorChangeMode.マウス移動あるいはキー入力 And mChaneMode <> EnmColorChangeMode.グラデーションチェンジ Then
                            zz設定中 = True
                            Me.CboxCurMainColor = mCurColor
                            mCurColor = mCurMainColor
                            zz設定中 = False
                        End If
                        ' Same pitch-change tracking as in CboxCurMainColor, with its own static.
                        If zz前回MainPich <> CboxMainPich234 Then
                            mChaneMode = EnmColorChangeMode.パネルモード234チェンジ
                            zz前回MainPich = CboxMainPich234
                        End If
                        RaiseEvent OnCboxColorChanged(mCurMainColor, mCurColor, mChaneMode, mEventMouseUp)
                        If mChaneMode = EnmColorChangeMode.パネルモード234チェンジ Then mChaneMode = EnmColorChangeMode.外部からの設定
                    End If
                End If
            End If
        End Set
    End Property
    Public Property CboxOutSideLineWidth() As EnmOutSideLineWidth
        Get
            Return mOutSideLineWidth
        End Get
        Set(ByVal Value As EnmOutSideLineWidth)
            If mPCB Is Nothing Then Exit Property
            Dim wOld As Integer = mOutSideLineWidth
            ' Limited to 5..38, so 40 gives 38 and 3 gives 5, even when the value is not a named
            ' member; only a real change redraws, and nothing happens while there is no
            ' PictureBox.
            mOutSideLineWidth = CType(Math.Min(38, Math.Max(5, CInt(Value))), EnmOutSideLineWidth)
            If wOld <> mOutSideLineWidth Then gggbol = zzmPCB_WndAllRefresh()
        End Set
    End Property
    Public Property CboxFrameWidth() As EnmFrameWidth
        Get
            Return mFrameWidth
        End Get
        Set(ByVal Value As EnmFrameWidth)
            If mPCB Is Nothing Then Exit Property
            Dim wOld As Integer = mFrameWidth
            ' Same limits and rules as the outer line width.
            mFrameWidth = CType(Math.Min(38, Math.Max(5, CInt(Value))), EnmFrameWidth)
            If wOld <> mFrameWidth Then gggbol = zzmPCB_WndAllRefresh()
        End Set
    End Property
    Public Property CboxGradationBoxSize() As EnmGradationBoxSize
        Get
            Return mGradationBoxSize
        End Get
        Set(ByVal Value As EnmGradationBoxSize)
            If mPCB Is Nothing Then Exit Property
            Dim wOld As Integer = mGradationBoxSize
            ' Limited to 6..30 (percent of the grid per strip side); only a real change redraws.
            mGradationBoxSize = CType(Math.Min(30, Math.Max(6, CInt(Value))), EnmGradationBoxSize)
            If wOld <> mGradationBoxSize Then gggbol = zzmPCB_WndAllRefresh()
        End Set
    End Property
    Private Property CellPichX() As Integer
        Get
            Return mCellPichX
        End Get
        Set(ByVal Value As Integer)
            ' Cell width in pixels set by zzDrawMain; the upper limit CInt(4000/p³) is 500 for
            ' pitch 2, 148 for pitch 3 and 62 for pitch 4.
            mCellPichX = Ⅹ数値範囲Int(1, CInt(4000 / (Me.CboxMainPich234 * Me.CboxMainPich234 * Me.CboxMainPich234)), Value)
        End Set
    End Property
    Private Property CellPichY() As Integer
        Get
            Return mCellPichY
        End Get
        Set(ByVal Value As Integer)
            ' Cell height, with the same limits as CellPichX.
            mCellPichY = Ⅹ数値範囲Int(1, CInt(4000 / (Me.CboxMainPich234 * Me.CboxMainPich234 * Me.CboxMainPich234)), Value)
        End Set
    End Property
    Public Enum EnmOutSideLineWidth As Integer      '外枠
        OSLW1 = 5
        OSLW2 = 8
        OSLW3 = 12
        OSLW4 = 17
        OSLW5 = 25
        OSLW6 = 38
    End Enum
    Public Enum EnmFrameWidth As Integer    ' 内側外枠
        FRMW1 = 5
        FRMW2 = 8
        FRMW3 = 12
        FRMW4 = 17
        FRMW5 = 25
        FRMW6 = 38
    End Enum
    Public Enum EnmGradationBoxSize As Integer
        GBS1 = 6
        GBS2 = 9
        GBS3 = 12
        GBS4 = 16
        GBS5 = 22
        GBS6 = 30
    End Enum

    Private Function zzmPCB_WndAllRefresh() As Boolean
        ' Full redraw at the present size; False before loading or without a bitmap.
        If mDoneColorBoxLoad = False Then Return False
        Try
            If mPCB Is Nothing Then Return False
            If mPCB.Image Is Nothing Then Return False
            m選択枠の設定原因 = False
            zzmPCB_WndAllRefresh = zzSetSizeDraw(3, 0, 0, 0, 0)
        Catch ee As Exception
            qqqqq("ERROR in zzmPCB_WndAllRefresh()")
            Return False
        End Try
    End Function

    Private Function zzDrawMain(ByVal hDC As Integer) As Boolean
        Dim zg0, zGrectCell As RECT
        Dim zR値, zB値, zG値 As Integer
        Dim i As Integer
        ' Static locals are kept per instance: zz描画中 blocks reentry, the zz前回 values remember the
        ' settings last reported by event, and zzzPic caches grid colors.
        Static zz描画中 As Boolean = False
        Static zz前回Enabled As Boolean
        Static zz前回GradationBoxSize, zz前回GradationType, zz前回MainPich234 As Integer
        ' Cache layout: entries start at 0, 100 and 900 for pitch 2, 3 and 4 and hold p⁶ colors
        ' (64, 729 and 4096); the disabled set starts 5000 higher, so the largest index used is
        ' 5000 + 900 + 4095 = 9995.
        Static zzzPic(10000) As Integer
        If zz描画中 = True Then Return True
        If Me.Flg描画禁止 = True Then Return True
        If Me.mDoneColorBoxLoad = False Then Return False
        If mPCB Is Nothing Then Return False
        If hDC = 0 Then Return False
        If mImgWD = mPCB.Image.Width Or mImgHT = mPCB.Image.Height Then
            m描画呼び出し原因 = 0
        End If
        mImgWD = mPCB.Image.Width
        mImgHT = mPCB.Image.Height
        Try
            Dim zz四隅の枠サイズ, zz濃淡枠サイズ As Integer, zz濃外枠サイズ As Integer
            ' Border thicknesses are per-mille of the smaller side, at least 2: for a 260 × 260
            ' image with width 12, 260 × 0.012 = 3.12 gives 3 each, so 6 pixels per side.
            Dim zzHalfImageSizeLeastOne As Integer = Math.Min(mImgWD, mImgHT)
            zz濃外枠サイズ = CInt(Math.Max(2, zzHalfImageSizeLeastOne * (CboxOutSideLineWidth / 1000)))
            zz濃淡枠サイズ = CInt(Math.Max(2, zzHalfImageSizeLeastOne * (CboxFrameWidth / 1000)))
            zz四隅の枠サイズ = zz濃外枠サイズ + zz濃淡枠サイズ
            Dim zzCboxEnabledNot As Boolean = Not (CboxEnabled)
            ' Reason-code dispatch as described at m描画呼び出し原因; an early Exit Try still draws the
            ' buttons below.
            If m描画呼び出し原因 < m原因クリック_5_6_ボタン_UP Then
                If m描画呼び出し原因 >= m原因クリック_5_6_ボタン_DN Then Exit Try
                If m描画呼び出し原因 = 0 Then
                    ' The grid is p³ cells wide and high: 27 for pitch 3.
                    Dim zz濃淡色数 As Integer = Me.CboxMainPich234 * Me.CboxMainPich234 * Me.CboxMainPich234
                    Dim zzrr As Integer = mImgWD - zz四隅の枠サイズ - zz四隅の枠サイズ
                    Dim zzgg As Integer = mImgHT - zz四隅の枠サイズ - zz四隅の枠サイズ
                    ' Cell size leaves room for the strips on both sides. At 260 px, pitch 3 and
                    ' box size 12: inner width 260 − 12 = 248, 248 / 1.24 / 27 = 7.4, so cells are
                    ' 7 px.
                    Dim z濃淡Column As Integer = CInt(Int(zzrr / (1 + (2 * (CboxGradationBoxSize / 100))) / zz濃淡色数))
                    Dim z濃淡Row As Integer = CInt(Int(zzgg / (1 + (2 * (CboxGradationBoxSize / 100))) / zz濃淡色数))
                    ' When cells would be under 1 px, borders and strips drop to their smallest
                    ' settings and the sizes are recomputed; zz描画中 makes the setters' nested
                    ' redraws return at once.
                    If z濃淡Column < 1 Or z濃淡Row < 1 Then
                        qqqqq(CStr(z濃淡Column))
                        zz描画中 = True
                        CboxOutSideLineWidth = EnmOutSideLineWidth.OSLW1
                        zz濃外枠サイズ = Math.Max(2, Math.Min(mImgWD, mImgHT) * CboxOutSideLineWidth \ 1000)
                        CboxFrameWidth = EnmFrameWidth.FRMW1
                        zz濃淡枠サイズ = Math.Max(2, Math.Min(mImgWD, mImgHT) * CboxFrameWidth \ 1000)
                        zz四隅の枠サイズ = zz濃外枠サイズ + zz濃淡枠サイズ
                        zzrr = mImgWD - zz四隅の枠サイズ - zz四隅の枠サイズ
                        zzgg = mImgHT - zz四隅の枠サイズ - zz四隅の枠サイズ
                        CboxGradationBoxSize = EnmGradationBoxSize.GBS1
                        z濃淡Column = CInt(Int(zzrr / (1 + (2 * (CboxGradationBoxSize / 100))) / zz濃淡色数))
                        z濃淡Row = CInt(Int(zzgg / (1 + (2 * (CboxGradationBoxSize / 100))) / zz濃淡色数))
                        zz描画中 = False
                        qqqqq(CStr(z濃淡Column))
                    End If
                    '-------------------------------------------------
                    Dim z濃淡幅 As Integer = zz濃淡色数 * z濃淡Column
                    Dim z濃淡高 As Integer = zz濃淡色数 * z濃淡Row
                    ' Gap between inner border and grid on each side: (248 − 189) / 2 = 29.5,
                    ' which CInt rounds to 30, passed through the 8 and 1000 limits.
                    Dim zGradation間隔X As Integer = Ⅹ数値範囲Int(8, 1000, CInt((zzrr - z濃淡幅) / 2))
                    Dim zGradation間隔Y As Integer = Ⅹ数値範囲Int(8, 1000, CInt((zzgg - z濃淡高) / 2))
                    zz四隅の枠サイズ = zz濃外枠サイズ + zz濃淡枠サイズ
                    Dim zGrect0_枠外l As Integer = 0
                    Dim zRect内側_l As Integer = zz四隅の枠サイズ
                    Dim zRectGradation_l As Integer = zRect内側_l + zGradation間隔X
                    Dim zRectGradation_r As Integer = zRectGradation_l + z濃淡幅
                    Dim zRect内側_r As Integer = mImgWD - zz四隅の枠サイズ
                    Dim zGrect0_枠外r As Integer = zRect内側_r + zz四隅の枠サイズ
                    Dim zGrect0_枠外t As Integer = 0
                    Dim zRect内側_t As Integer = zz四隅の枠サイズ
                    Dim zRectGradation_t As Integer = zRect内側_t + zGradation間隔Y
                    Dim zRectGradation_b As Integer = zRectGradation_t + z濃淡高
                    Dim zRect内側_b As Integer = mImgHT - zz四隅の枠サイズ
                    Dim zGrect0_枠外b As Integer = zRect内側_b + zz四隅の枠サイズ
                    ' If the right margin comes out more than a pixel narrower than the left gap,
                    ' cells shrink one pixel at a time until it fits or they reach 1 px; rows
                    ' follow the same rule. In the example 254 − 225 = 29 is not below 29, so
                    ' nothing shrinks.
                    If zRect内側_r - zRectGradation_r < zGradation間隔X - 1 Then
                        Do While z濃淡Column > 1
                            z濃淡Column = z濃淡Column - 1
                            z濃淡幅 = zz濃淡色数 * z濃淡Column
                            zGradation間隔X = Ⅹ数値範囲Int(8, 1000, CInt((zzrr - z濃淡幅) / 2))
                            zGrect0_枠外l = 0
                            zRect内側_l = zz四隅の枠サイズ
                            zRectGradation_l = zRect内側_l + zGradation間隔X
                            zRectGradation_r = zRectGradation_l + z濃淡幅
                            zRect内側_r = mImgWD - zz四隅の枠サイズ
                            zGrect0_枠外r = zRect内側_r + zz四隅の枠サイズ
                            If Not (zRect内側_r - zRectGradation_r < zGradation間隔X) Then Exit Do
                        Loop
                    End If
                    If zRect内側_b - zRectGradation_b < zGradation間隔Y - 1 Then
                        Do While z濃淡Row > 1
                            z濃淡Row = z濃淡Row - 1
                            z濃淡高 = zz濃淡色数 * z濃淡Row
                            zGradation間隔Y = Ⅹ数値範囲Int(8, 1000, CInt((zzgg - z濃淡高) / 2))
                            zGrect0_枠外t = 0
                            zRect内側_t = zz四隅の枠サイズ
                            zRectGradation_t = zRect内側_t + zGradation間隔Y
                            zRectGradation_b = zRectGradation_t + z濃淡高
                            zRect内側_b = mImgHT - zz四隅の枠サイズ
                            zGrect0_枠外b = zRect内側_b + zz四隅の枠サイズ
                            If Not (zRect内側_b - zRectGradation_b < zGradation間隔Y) Then Exit Do
                        Loop
                    End If
                    ' The stored cell sizes are what the mouse code and selection frame use to map
                    ' between pixels and colors.
                    CellPichX = z濃淡Column
                    CellPichY = z濃淡Row
                    ' Example result: the grid spans 36 to 225 on both axes, and the strips and
                    ' corners fill the ring between it and the inner border.
                    gggint = SetRect(mRects(0), zRectGradation_l, zRectGradation_t, zRectGradation_r, zRectGradation_b)
                    gggint = SetRect(mRects(5), zRect内側_l, zRect内側_t, zRectGradation_l - 1, zRectGradation_t - 1)
                    gggint = SetRect(mRects(6), zRectGradation_r + 1, zRect内側_t, zRect内側_r, zRectGradation_t - 1)
                    gggint = SetRect(mRects(7), zRectGradation_r + 1, zRectGradation_b + 1, zRect内側_r, zRect内側_b)
                    gggint = SetRect(mRects(8), zRect内側_l, zRectGradation_b + 1, zRectGradation_l - 1, zRect内側_b)
                    gggint = SetRect(mRects(1), zRectGradation_l, zRect内側_t, zRectGradation_r, zRectGradation_t)
                    gggint = SetRect(mRects(2), zRectGradation_r, zRectGradation_t, zRect内側_r, zRectGradation_b)
                    gggint = SetRect(mRects(3), zRectGradation_l, zRectGradation_b, zRectGradation_r, zRect内側_b)
                    gggint = SetRect(mRects(4), zRect内側_l, zRectGradation_t, zRectGradation_l, zRectGradation_b)
                    '  グラデーション帯の区画
                    Dim zIdx, z最後 As Integer
                    ' Each strip is split into p³ segments lined up with the grid's cell columns
                    ' or rows, so segment k sits beside cell k.
                    For zIdx = 1 To zz濃淡色数
                        z最後 = CInt(IIf(zIdx = zz濃淡色数, 1, 0))
                        With mRcGD上(zIdx)
                            .lll = zRectGradation_l + (zIdx - 1) * z濃淡Column
                            .ttt = zRect内側_t
                            .rrr = .lll + z濃淡Column - z最後
                            .bbb = zRectGradation_t - 1
                        End With
                        With mRcGD右(zIdx)
                            .lll = zRectGradation_r + 1
                            .ttt = zRectGradation_t + (zIdx - 1) * z濃淡Row
                            .rrr = zRect内側_r
                            .bbb = .ttt + z濃淡Row - z最後
                        End With
                        With mRcGD下(zIdx)
                            .lll = zRectGradation_l + (zIdx - 1) * z濃淡Column
                            .ttt = zRectGradation_b + 1
                            .rrr = .lll + z濃淡Column - z最後
                            .bbb = zRect内側_b
                        End With
                        With mRcGD左(zIdx)
                            .lll = zRect内側_l
                            .ttt = zRectGradation_t + (zIdx - 1) * z濃淡Row
                            .rrr = zRectGradation_l - 1
                            .bbb = .ttt + z濃淡Row - z最後
                        End With
                    Next zIdx
                    mRcGD上(zz濃淡色数).rrr = mRcGD上(zz濃淡色数).rrr + 1
                    mRcGD右(zz濃淡色数).bbb = mRcGD右(zz濃淡色数).bbb + 1
                    mRcGD下(zz濃淡色数).rrr = mRcGD下(zz濃淡色数).rrr + 1
                    mRcGD左(zz濃淡色数).bbb = mRcGD左(zz濃淡色数).bbb + 1
                    '  中心部の色見本
                    Dim z面数 As Integer = Me.CboxMainPich234 * Me.CboxMainPich234
                    ' Level step between grid values: CShort(255 / 8) = 32 for pitch 3, so
                    ' channels take 0, 32, …, 224, and 256 is capped to 255.
                    Dim z階調 As Short = CShort(255 / (z面数 - 1))
                    Dim z面幅X As Integer = z濃淡Column * z面数
                    Dim zセル幅 As Integer = z濃淡Column
                    Dim z面高Y As Integer = z濃淡Row * z面数
                    Dim zセル高 As Integer = z濃淡Row
                    Dim z最大 As Integer = z面数 - 1
                    ' The whole bitmap is first filled with cLineColor; it shows wherever nothing
                    ' else is drawn.
                    gggbol = ⅩRectDraw(hDC, zGrectCell, cLineColor, 0, 0, mImgWD, mImgHT, False)
                    Dim z色作成 As Boolean = False
                    Dim z記憶位置 As Integer = 0
                    ' The disabled set of lightened colors lives 5000 entries further on, so both
                    ' states stay cached.
                    Dim z記憶先頭 As Integer = CInt(IIf(zzCboxEnabledNot, 5000, 0))
                    Select Case CboxMainPich234
                        Case EnmCboxMainPich.Pich2
                            z記憶位置 = z記憶先頭 + 0
                        Case EnmCboxMainPich.Pich3
                            z記憶位置 = z記憶先頭 + 100
                        Case EnmCboxMainPich.Pich4
                            z記憶位置 = z記憶先頭 + 900
                    End Select
                    ' Colors are computed once per pitch and state; the test reads the second
                    ' entry because the first entry of the enabled set is black, which stores as
                    ' 0.
                    If CboxMainPich234 = EnmCboxMainPich.Pich2 And zzzPic(z記憶先頭 + 0 + 1) > 0 _
                        Or CboxMainPich234 = EnmCboxMainPich.Pich3 And zzzPic(z記憶先頭 + 100 + 1) > 0 _
                        Or CboxMainPich234 = EnmCboxMainPich.Pich4 And zzzPic(z記憶先頭 + 900 + 1) > 0 Then
                        z色作成 = False
                    Else
                        z色作成 = True
                    End If
                    Dim zPich As Integer = CInt(CboxMainPich234)
                    Dim zR, zG, zB As Integer
                    ' Red picks the plane (plane row zR \ p, plane column zR mod p), green the
                    ' cell column inside it and blue the cell row; for pitch 3 the 9 planes form a
                    ' 3 × 3 block.
                    For zR = 0 To z最大
                        If z色作成 Then
                            zR値 = zR * z階調
                            If zR値 > 255 Then zR値 = 255
                            If zR値 < 0 Then zR値 = 0
                            ' The disabled state moves each channel halfway toward 255, e.g. 0
                            ' becomes 127 and 128 becomes 191.
                            If zzCboxEnabledNot Then zR値 = zR値 + (255 - zR値) \ 2
                        End If
                        Dim z面行 As Integer = zR \ zPich
                        Dim z面X As Integer = z面幅X * (zR - z面行 * zPich)
                        Dim z面Y As Integer = z面高Y * z面行
                        For zG = 0 To z最大
                            If z色作成 Then
                                zG値 = zG * z階調
                                If zG値 > 255 Then zG値 = 255
                                If zG値 < 0 Then zG値 = 0
                                If zzCboxEnabledNot Then zG値 = zG値 + (255 - zG値) \ 2
                            End If
                            Dim zx1 As Integer = zRectGradation_l + z面X + zG * z濃淡Column
                            Dim zx2 As Integer = zx1 + zセル幅
                            Dim zx余白 As Integer
                            ' Every cell but the last in a column or row is filled one pixel
                            ' wider, so the next cell draws over that pixel and no gap is left;
                            ' the last one stops at the grid edge.
                            If zG <> z最大 Then
                                zx余白 = 1
                            Else
                                zx余白 = 0
                            End If
                            For zB = 0 To z最大
                                If z色作成 Then
                                    zB値 = zB * z階調
                                    If zB値 > 255 Then zB値 = 255
                                    If zB値 < 0 Then zB値 = 0
                                    If zzCboxEnabledNot Then zB値 = zB値 + (255 - zB値) \ 2
                                End If
                                Dim zy1 As Integer = zRectGradation_t + zB * z濃淡Row + z面Y
                                Dim zy2 As Integer = zy1 + zセル高
                                Dim zy余白 As Integer
                                If zB <> z最大 Then
                                    zy余白 = 1
                                Else
                                    zy余白 = 0
                                End If
                                Dim zColor As Integer
                                If z色作成 Then
                                    zColor = RGB(zR値, zG値, zB値)
                                    zzzPic(z記憶位置) = zColor
                                Else
                                    zColor = zzzPic(z記憶位置)
                                End If
                                ' Each cell is filled with its own GDI brush, which is selected
                                ' out and deleted right after use.
                                Dim zBrush As Integer = CreateSolidBrush(zColor)
                                If zBrush <> 0 Then
                                    Dim zOldBrush As Integer = SelectObject(hDC, zBrush)
                                    If zOldBrush <> 0 Then
                                        gggint = SetRect(zGrectCell, zx1, zy1, zx2 + zx余白, zy2 + zy余白)
                                        gggint = FillRect(hDC, zGrectCell, zBrush)
                                        gggint = SelectObject(hDC, zOldBrush)
                                        zOldBrush = 0
                                    End If
                                    gggint = DeleteObject(zBrush)
                                    zBrush = 0
                                End If
                                z記憶位置 = z記憶位置 + 1
                            Next zB
                        Next zG
                    Next zR
                End If

                ' Strips, buttons and corners are drawn on the same HDC, then the outer frame in
                ' the outside-line color, or grey when disabled.
                gggbol = zzグラデ領域描画すぐに(hDC, True)
                Dim zz濃外線色 As Integer
                If CboxEnabled Then
                    zz濃外線色 = CboxOutSideLineColor
                Else
                    zz濃外線色 = &HA0A0A0
                End If
                gggbol = ⅩFrameDraw(hDC, zg0, zz濃外線色, zz濃外枠サイズ, 0, 0, mImgWD, mImgHT, zzCboxEnabledNot)
            End If

            ' Buttons are drawn raised here, after the optional parts, on every run that gets this
            ' far.
            For i = 5 To 6
                gggbol = zzBtnDraw(hDC, True, i, Me.CboxCurColor(), zzCboxEnabledNot)
            Next i

            ' Setting-changed events start only after OnCboxFirstShown; each compares with the
            ' value at its last event, so the first draw after showing reports the present
            ' settings once, with Enabled reported only if True because its static starts False.
            If mDoneFirstShown Then
                '--------------------------------------------
                If Me.CboxEnabled <> zz前回Enabled Then
                    zz前回Enabled = CboxEnabled
                    RaiseEvent OnCboxEnabledChanged(CboxEnabled)
                End If

                If Me.CboxGradationBoxSize <> zz前回GradationBoxSize Then
                    zz前回GradationBoxSize = CInt(CboxGradationBoxSize)
                    RaiseEvent OnCboxGradationBoxSizeChanged(CboxGradationBoxSize)
                End If
                If Me.CboxGradationType <> zz前回GradationType Then
                    zz前回GradationType = CInt(CboxGradationType)
                    RaiseEvent OnCboxGradationTypeChanged(CboxGradationType)
                End If
                If Me.CboxMainPich234 <> zz前回MainPich234 Then
                    zz前回MainPich234 = CInt(CboxMainPich234)
                    RaiseEvent OnCboxMainPich234Changed(CboxMainPich234, CboxCurMainColor)
                End If
            End If

        Catch ee As Exception
            MsgBox(ee.ToString)
            ' An error still resets the reason code so the next draw is full.
            m描画呼び出し原因 = 0
            Return False
        End Try

        m描画呼び出し原因 = 0
        Return True
    End Function

    Private Function zz選択枠をセット(ByRef from_zzDrawMain As Boolean) As Boolean

        Dim cc, rr, gg, bb As Integer

        gggbol = Ⅹ色RGB値(CboxCurMainColor(), rr, gg, bb)
        Dim zzHitBoxLineColor As System.Drawing.Color
        ' The frame is yellow on colors whose green is below 165, and red otherwise.
        If gg < 165 Then
            zzHitBoxLineColor = Color.Yellow
        Else
            zzHitBoxLineColor = Color.Red
        End If
        m枠.CurColor() = zzHitBoxLineColor
        m選択枠の設定原因 = from_zzDrawMain

        Dim Xz, Yz As Integer
        ' Snaps the main color to a grid level and gets the pixel position of its cell; the value
        ' is stored directly, so no event is raised.
        mCurMainColor = zzColorValGetSetXY(2, mCurMainColor, 0, 0, Xz, Yz)
        ' Frame lines are 1 px for cells under 7 px, else 2; the frame reaches one pixel beyond
        ' the cell on each side.
        Dim ww As Integer = CInt(IIf((CellPichX < 7) Or (CellPichY < 7), 1, 2))
        gggbol = m枠.aa_位置サイズ_Set(Xz - 1, Yz - 1, CellPichX + 2, CellPichY + 2, ww)
        ' The frame is hidden while the box is disabled.
        m枠.Visible() = CboxEnabled
        Return True
    End Function
    '-------------------------------------------------------------------------------
    Private Function zzグラデ領域描画すぐに(ByRef hdc As Integer, ByVal Up状態 As Boolean) As Boolean
        If mPCB Is Nothing Then Return False
        If mPCB.Image Is Nothing Then Return False
        Dim wret As Boolean = False, hdc取得実行 As Boolean = False
        Dim gg As Graphics = Nothing
        Dim 無効表示On As Boolean = Not (CboxEnabled)
        Try
            '-------------------------------------------------
            If hdc = 0 Then
                hdc取得実行 = True
                gg = Graphics.FromImage(mPCB.Image)
                If gg IsNot Nothing Then
                    hdc = CInt(gg.GetHdc)
                End If
            End If
            If hdc <> 0 Then
                Dim ga(0) As Integer, ccc, gv, icount As Integer, gx As Integer
                ccc = CboxCurMainColor()
                icount = Me.CboxMainPich234 * Me.CboxMainPich234 * Me.CboxMainPich234
                ' Gradation length is 2 × p³ / type, e.g. 54, 27 or 18 for types 1 to 3 at pitch
                ' 3; the segment colors are read from ga(1) to ga(p³).
                gx = CInt(((2 * icount) / Me.CboxGradationType))

                '  カラー時生成の　RGB グラデーション
                If ⅩColorGradationAryByColor("RGB", ccc, gx, ga, icount) Then
                    For gv = 1 To icount
                        gggint = ⅩRectDraw(hdc, mRcGD上(gv), ga(gv), 0, 0, 0, 0, 無効表示On)
                    Next
                End If

                ' R方向のグラデーション
                If ⅩColorGradationAryByColor("R", ccc, gx, ga, icount) Then
                    For gv = 1 To icount
                        gggint = ⅩRectDraw(hdc, mRcGD右(gv), ga(gv), 0, 0, 0, 0, 無効表示On)
                    Next
                End If
                ' G方向のグラデーション
                If ⅩColorGradationAryByColor("G", ccc, gx, ga, icount) Then
                    For gv = 1 To icount
                        gggint = ⅩRectDraw(hdc, mRcGD下(gv), ga(gv), 0, 0, 0, 0, 無効表示On)
                    Next
                End If
                ' B方向のグラデーション
                If ⅩColorGradationAryByColor("B", ccc, gx, ga, icount) Then
                    For gv = 1 To icount
                        gggint = ⅩRectDraw(hdc, mRcGD左(gv), ga(gv), 0, 0, 0, 0, 無効表示On)
                    Next
                End If
                '-------------------------------------------------
                Dim gj As Integer
                For gj = 5 To 6
                    gggbol = zzBtnDraw(hdc, Up状態, gj, Me.CboxCurColor(), 無効表示On)
                Next gj
                ' Lower corners are plain swatches of the current color.
                For gj = 7 To 8
                    gggbol = ⅩRectDraw(hdc, mRects(gj), Me.CboxCurColor(), 0, 0, 0, 0, 無効表示On)
                Next gj
                wret = True
            End If
            '-------------------------------------------------
            If hdc取得実行 = True Then
                If gg IsNot Nothing Then
                    If hdc <> 0 Then
                        gg.ReleaseHdc(CType(hdc, IntPtr))
                    End If
                    gg.Flush()
                    gg.Dispose()
                    hdc = 0
                End If
            End If
            ' Marks the frame as set by a draw, so the next unforced zzCboxReDrawDo skips once
            ' unless a caller clears the flag, as CboxCurColor does.
            gggbol = zz選択枠をセット(True)
            Me.mPCB.Refresh()

            Return wret

        Catch ee As Exception
            If gg IsNot Nothing Then
                If hdc <> 0 Then
                    gg.ReleaseHdc(CType(hdc, IntPtr))
                End If
                hdc = 0
            End If
            MsgBox(ee.Message)
            Return False
        End Try
    End Function


    '-------------------------------------------------------------------------------
    '   一時的に更新するボタン描画
    '-------------------------------------------------------------------------------
    Private Function zzBtnDrawInImageすぐに(ByVal Up状態 As Boolean, ByVal ボタンID As Integer) As Boolean
        ' Redraws one corner button straight into the bitmap with its own HDC and refreshes the
        ' box; the mouse code uses it for press and release feedback.
        If mPCB.Image Is Nothing Then Return False
        Dim gg As Graphics, windc As IntPtr, wwb As Boolean = False
        Dim 無効表示On As Boolean = Not (CboxEnabled)
        gg = Graphics.FromImage(mPCB.Image)
        If gg IsNot Nothing Then
            windc = gg.GetHdc
            If windc <> IntPtr.Zero Then
                wwb = zzBtnDraw(CInt(windc), Up状態, ボタンID, Me.CboxCurColor(), 無効表示On)
                gg.ReleaseHdc(windc)
            End If
            gg.Flush()
            gg.Dispose()
        End If
        Me.mPCB.Refresh()
        Return wwb
    End Function

    '-------------------------------------------------------------------------------
    '    ボタン描画
    Private Function zzBtnDraw(ByVal hdc As Integer, ByVal Up状態 As Boolean, ByVal ボタンID As Integer _
                   , ByVal MainColor As Integer _
                   , ByVal 色をぼかす As Boolean) As Boolean
        Dim lineW As Integer
        '-------------------------------------------------
        If hdc = 0 Then Return False
        ' The frame line is a twelfth of the button's shorter side, at least 1: a 30 px button
        ' gives 2.
        lineW = Math.Max(1, Math.Min(ⅩRect幅(mRects(ボタンID)), ⅩRect高(mRects(ボタンID))) \ 12)
        ' The pressed state inverts the background through ⅩColorXOR; the frame uses the inverse
        ' of the background, and no frame is drawn when disabled.
        Dim BackColor As Integer = CInt(IIf(Up状態, MainColor, ⅩColorXOR(MainColor)))
        Dim FrameColor As Integer = ⅩColorXOR(BackColor)
        gggbol = ⅩRectDraw(hdc, mRects(ボタンID), BackColor, 0, 0, 0, 0, 色をぼかす)
        If 色をぼかす = False Then gggbol = ⅩFrameDraw(hdc, mRects(ボタンID), FrameColor, lineW, 0, 0, 0, 0, 色をぼかす)
        Return True
    End Function
    '-------------------------------------------------------------------------------
    '   op=1 : XY指定のカラー値を求める
    '   op=2 : カラー値を HitBox 上の X,Y に変換する
    Private Function zzColorValGetSetXY(ByVal op As Integer, ByRef rwColor As Integer, ByVal RX As Integer, ByVal RY As Integer _
                        , ByRef wdgX As Integer, ByRef wdgY As Integer) As Integer
        Dim iRed As Integer, iGrn As Integer, iBlu As Integer, iGp As Integer, iY軸 As Integer, iX軸 As Integer, nn As Integer
        Dim Xz As Integer = RX - mRects(0).lll
        Dim Yz As Integer = RY - mRects(0).ttt
        Dim iX As Integer = Me.CellPichX
        Dim iY As Integer = Me.CellPichY
        nn = CboxMainPich234 * CboxMainPich234
        ' Same level step as the grid: 32 for pitch 3.
        Dim gcolor As Integer = CShort(255 / (nn - 1))
        Select Case op
            Case 1  'RX, RY -> rwColor
                ' op 1 example, pitch 3, 7 px cells, grid left 36: X = 106 gives Xz = 70, green
                ' index (70 mod 63) \ 7 = 1 so green 32, and plane column 70 \ 63 = 1. With Yz = 0
                ' blue and plane row are 0, so red index 1 gives RGB(32, 32, 0), and wdgX snaps to
                ' 36 + 10 × 7 = 106.
                iY軸 = (Xz Mod (nn * iX)) \ iX
                iGrn = Ⅹ数値範囲Int(0, 255, iY軸 * gcolor)
                wdgX = mRects(0).lll + (Xz \ iX) * iX
                wdgX = Ⅹ数値範囲Int(mRects(0).lll, mRects(0).rrr - iX, wdgX)
                iY軸 = (Yz Mod (nn * iY)) \ iY
                iBlu = Ⅹ数値範囲Int(0, 255, iY軸 * gcolor)
                wdgY = mRects(0).ttt + (Yz \ iY) * iY
                wdgY = Ⅹ数値範囲Int(mRects(0).ttt, mRects(0).bbb - iY, wdgY)
                iY軸 = Xz \ (nn * iX)
                iX軸 = Yz \ (nn * iY)
                iGp = iY軸 + iX軸 * Me.CboxMainPich234
                iRed = Ⅹ数値範囲Int(0, 255, iGp * gcolor)
                rwColor = RGB(iRed, iGrn, iBlu)
                Return rwColor
            Case 2  '' rwColor -> wdgX, wdgY

                ' op 2 reverses it: red 32 / 32 = 1 gives plane column 1, row 0, i.e. 9 cells in;
                ' green adds 1, and 10 × 7 + 36 = 106. The returned color is rwColor rounded to
                ' grid levels; a failed split of the color returns 0.
                If Ⅹ色RGB値(rwColor, iRed, iGrn, iBlu) = False Then Exit Function
                iY軸 = CShort(iRed / gcolor)
                iX軸 = iY軸 \ Me.CboxMainPich234
                wdgX = nn * (iY軸 - (iX軸 * Me.CboxMainPich234))
                wdgY = nn * iX軸
                iRed = Ⅹ数値範囲Int(0, 255, gcolor * iY軸)
                iY軸 = CShort(iGrn / gcolor)
                wdgX = wdgX + iY軸
                iGrn = Ⅹ数値範囲Int(0, 255, gcolor * iY軸)
                iX軸 = CShort(iBlu / gcolor)
                wdgY = wdgY + iX軸
                iBlu = Ⅹ数値範囲Int(0, 255, gcolor * iX軸)
                wdgX = wdgX * iX
                wdgY = wdgY * iY
                wdgX = Ⅹ数値範囲Int(mRects(0).lll, mRects(0).rrr - iX + 1, mRects(0).lll + wdgX)
                wdgY = Ⅹ数値範囲Int(mRects(0).ttt, mRects(0).bbb - iY + 1, mRects(0).ttt + wdgY)
                Return RGB(iRed, iGrn, iBlu)
        End Select
        ' Any op other than 1 or 2 returns -1.
        Return -1
    End Function
End Class
