' Draws and runs a color picker inside a PictureBox, using GDI to paint into the box's bitmap. The
' picker has a central grid of quantized RGB cells, four gradation strips around it, two corner
' buttons and two corner swatches, plus four Labels that outline the selected cell. Make_1_Del_2
' or Make_Del builds the box and the outline; zzSetSizeDraw sizes the bitmap and calls zzDrawMain
' for a full paint, while zzグラデ領域描画すぐに repaints only the strips, buttons, swatches and outline
' after a color change. MouseEvent turns presses, drags and releases into a color, read from the
' screen pixel or computed from grid coordinates by zzColorValGetSetXY, and assigns it to
' CurMainColor or CurColor. Those setters snap and store the color, repaint, and raise either the
' Integer or the Color-typed events depending on UseColorIO; CurMainColor ends by assigning
' CurColor. Layout-changing property setters force a full paint, and m描画呼び出し原因 tells zzDrawMain
' which parts it may skip.
Option Explicit On
''' <summary>
''' Methods keep Static locals: the press state in MouseEvent, and the color cache and previous
''' panel values in zzDrawMain. In VB these belong to the instance, so separate pickers keep
''' separate copies.
''' </summary>
Friend Class 五clsColorSet2311

#Region "Windows DLL Functions & @Const @Type"
    ''' <summary>
    ''' Left, top, right, bottom, as in Windows' RECT. The stand-ins of the user32 and gdi32
    ''' functions that the class calls, in stubs/Win32Gdi.vb, read the fields by name.
    ''' </summary>
    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential)> _
    Public Structure RECT
        Dim lll As Integer      'left
        Dim ttt As Integer       'top
        ''' <summary>
        ''' Right edge, exclusive: FillRect leaves the column x = rrr unpainted, and ⅩRect内にXY座標がある
        ''' counts it as outside.
        ''' </summary>
        Dim rrr As Integer
        ''' <summary>
        ''' Bottom edge, exclusive in the same way as rrr.
        ''' </summary>
        Dim bbb As Integer
    End Structure

#End Region

    ''' <summary>
    ''' Reported with every color event through mChaneMode. マウス移動あるいはキー入力 is set only around the
    ''' setter calls in MouseEvent_SUB, グラデーションチェンジ only around the gradation-button change in
    ''' MouseEvent, and 外部からの設定 otherwise.
    ''' </summary>
    Public Enum ColorChangeMode
        外部からの設定 = 0
        マウス移動あるいはキー入力 = 1
        パネルモード234チェンジ = 2
        グラデーションチェンジ = 3
    End Enum

    ''' <summary>
    ''' Clamp range for each side of the picture box and its bitmap in zzSetSizeDraw; cサイズ最大 also
    ''' bounds CellPichX and CellPichY.
    ''' </summary>
    Private Const cサイズ最小 As Integer = 180
    Private Const cサイズ最大 As Integer = 4000

    Private WithEvents mPCB As PictureBox = Nothing
    ''' <summary>
    ''' Tells zzDrawMain what to skip. 0 draws everything, and c原因再計算と中心部の描画は不要 skips the layout and
    ''' grid. Values from m原因クリック_5_6_ボタン_DN up to below _UP jump straight to the end, while values
    ''' at or above _UP skip grid, strips and frame but still draw the buttons. zzDrawMain resets it
    ''' to 0 on its normal and exception exits.
    ''' </summary>
    Private m描画呼び出し原因 As Integer = 0
    Private Const c原因再計算と中心部の描画は不要 As Integer = 124
    Private m原因クリック_5_6_ボタン_DN As Integer = 1000
    Private m原因クリック_5_6_ボタン_UP As Integer = 2000

    '' 内部のみ利用
    Private m選択枠の設定原因 As Boolean = False
    ''' <summary>
    ''' Hit and paint areas rebuilt by each full layout in zzDrawMain. Index 0 is the color grid and
    ''' 1 to 4 the top, right, bottom and left strips. 5 and 6 are the top-left and top-right
    ''' buttons, and 7 and 8 the bottom-right and bottom-left swatches showing CurColor. All are
    ''' zero until the first full paint.
    ''' </summary>
    Private mRects(8) As RECT
    ''' <summary>
    ''' Slices of the four strips, one per gradation step, indexed 1 to MainPich234³; 4³ = 64 is the
    ''' largest count, so element 0 is never filled.
    ''' </summary>
    Private mRcGD上(64) As RECT
    Private mRcGD右(64) As RECT
    Private mRcGD下(64) As RECT
    Private mRcGD左(64) As RECT

    ''' <summary>
    ''' Background color filled over the whole bitmap before anything else. The color setters
    ''' replace it with white, so a pixel of this value read under the mouse always means
    ''' background, and MouseEvent ignores it.
    ''' </summary>
    Private Const cLineColor As Integer = &HFEFEFE

    ''' <summary>
    ''' Every place that sets another mode puts it back to 外部からの設定 right after the setter call it
    ''' wraps.
    ''' </summary>
    Private mChaneMode As Integer   ' mCurMainColor.set ,, ,, mCurColor.setで使う。
    ''' <summary>
    ''' True while a release is being applied, so CurMainColor and CurColor raise their events even
    ''' when the color did not change. MouseEvent clears it at its start and after the release
    ''' handling.
    ''' </summary>
    Private mEventMouseUp As Boolean

    ''' <summary>
    ''' Bitmap size at the last zzDrawMain, compared there to decide whether a skip cause in
    ''' m描画呼び出し原因 may stand.
    ''' </summary>
    Private mImgWD As Integer = 0
    Private mImgHT As Integer = 0
#Region "枠"
    ''' <summary>
    ''' Four-Label outline over the selected grid cell, placed by zz選択枠をセット; it is created and
    ''' destroyed together with mPCB in Make_Del.
    ''' </summary>
    Private m枠 As my五clsWakuwaku = Nothing
#End Region
#Region "クラスイベント"
    ''' <summary>
    ''' Raised instead of the Integer events when UseColorIO is True, with the same values turned
    ''' into Color by ColorTranslator.FromOle.
    ''' </summary>
    Public Event OnMainColorChangedColorIO(ByVal rCurMainColor As System.Drawing.Color, ByVal rCurColor As System.Drawing.Color, ByVal rChangeMode As ColorChangeMode, ByVal rEventMouseUp As Boolean)
    Public Event OnColorChangedColorIO(ByVal rCurMainColor As System.Drawing.Color, ByVal rCurColor As System.Drawing.Color, ByVal rChangeMode As ColorChangeMode, ByVal rEventMouseUp As Boolean)
    ''' <summary>
    ''' rPropertyNames lists the changed panel properties between colons, for example
    ''' ":MainPich234:CellPichX:CellPichY:", as built in zzDrawMain.
    ''' </summary>
    Public Event OnPanelChangedColorIO(ByVal rPropertyNames As String, ByVal rCurMainColor As System.Drawing.Color, ByVal rCurColor As System.Drawing.Color)

    ''' <summary>
    ''' Colors here are Integer values laid out as RGB() builds them, red in the low byte.
    ''' OnMainColorChanged passes the new main color in both color arguments, since CurColor is
    ''' assigned only after it is raised.
    ''' </summary>
    Public Event OnMainColorChanged(ByVal rCurMainColor As Integer, ByVal rCurColor As Integer, ByVal rChangeMode As ColorChangeMode, ByVal rEventMouseUp As Boolean)
    Public Event OnColorChanged(ByVal rCurMainColor As Integer, ByVal rCurColor As Integer, ByVal rChangeMode As ColorChangeMode, ByVal rEventMouseUp As Boolean)
    Public Event OnPanelChanged(ByVal rPropertyNames As String, ByVal rCurMainColor As Integer, ByVal rCurColor As Integer)

#End Region
#Region "GET-SET プロパティ CCCPPP Long変数"
    ''' <summary>
    ''' Selects which event family the setters and zzDrawMain raise; for any one change only one of
    ''' the two is raised.
    ''' </summary>
    Private mUseColorIO As Boolean = False

#End Region
#Region "GET-SET プロパティ "
    Private mFocusNow As Boolean = True
    Private mGradationBoxSize As Integer = 12
    Private mGradationPich As Integer = 2
    Private mEnabled As Boolean = True
    ''' <summary>
    ''' Levels per channel are MainPich234², so the grid holds MainPich234⁶ cells: 64, 729 or 4096.
    ''' </summary>
    Private mMainPich234 As Integer = 3
    Private mFocusBoxLineWidth As Integer = 15
    Private mFocusBoxLineColorGot As Integer = &HFF
    Private mFocusBoxLineColorLost As Integer = &HFF0000
    Private mFrameWidth As Integer = 15
    Private mCellPichX As Integer = 2
    Private mCellPichY As Integer = 2
    ''' <summary>
    ''' mCurMainColor is kept on the grid's levels by the snap in CurMainColor and in zz選択枠をセット.
    ''' mCurColor may be any color, such as one read from a strip, and it is what the buttons and
    ''' swatches show.
    ''' </summary>
    Private mCurMainColor As Integer = &HC0C0C0
    Private mCurColor As Integer = &HC0C0C0
#End Region

    Public Sub New()
    End Sub
    '' Make ＆　Del
    Private gggCR2 As String = vbCrLf & vbCrLf
    ''' <summary>
    ''' Scratch fields that receive return values the class does not inspect.
    ''' </summary>
    Private gggbol As Boolean
    Private gggint As Integer
    Private gggsng As Single

    ''' <summary>
    ''' Builds the picker when rMake1Del2 is 1 and removes it when it is 2; any other code does
    ''' nothing and returns False. Building when the box already exists, or removing when none
    ''' exists, returns True and changes nothing. Errors are shown in a message box and reported as
    ''' False.
    ''' </summary>
    Friend Function Make_1_Del_2(rMake1Del2 As Integer, ByRef w色見本mLoading As Boolean, ByVal rParent As Control, ByVal rLeft As Integer, ByVal rTop As Integer, ByVal rWidth As Integer, ByVal rHeight As Integer, _
          Optional ByVal rEnabled As Boolean = True, Optional ByVal rMainPich234 As Integer = 3, _
          Optional ByVal rGradationBoxSize As Integer = 12, Optional ByVal rGradationPich As Integer = 2, _
          Optional ByVal rFocusBoxLineColorGot As Integer = &HFF0000, Optional ByVal rFocusBoxLineColorLost As Integer = &HFF0000, _
          Optional ByVal rFocusBoxLineWidth As Integer = 15, Optional ByVal rFrameWidth As Integer = 15, Optional ByVal rCurMainColor As Integer = &HC0C0C0 _
          ) As Boolean
        Dim rr As Boolean = False
        ' The caller's loading flag stays True for the whole call and is cleared at the end even
        ' after an exception, because the Catch does not leave the method.
        w色見本mLoading = True
        Try
            Select Case rMake1Del2
                Case 1
                    If mPCB Is Nothing Then
                        ' Options are stored before the box exists, so each setter's redraw
                        ' returns False at once. MainPich234 goes before CurMainColor because that
                        ' setter snaps the color to the levels of the current MainPich234.
                        Me.Enabled = rEnabled
                        Me.MainPich234 = rMainPich234
                        Me.GradationBoxSize = rGradationBoxSize
                        Me.GradationPich = rGradationPich
                        Me.FocusBoxLineColorGot = rFocusBoxLineColorGot
                        Me.FocusBoxLineColorLost = rFocusBoxLineColorLost
                        Me.FocusBoxLineWidth = rFocusBoxLineWidth
                        Me.FrameWidth = rFrameWidth
                        Me.CurMainColor() = rCurMainColor

                        rr = Make_Del(1, rParent, rLeft, rTop, rWidth, rHeight)
                    Else
                        rr = True
                    End If
                Case 2
                    If mPCB IsNot Nothing Then
                        rr = Make_Del(2, Nothing, 0, 0, 0, 0)
                    Else
                        rr = True
                    End If
            End Select
        Catch ex As Exception
            MsgBox("ERROR in 五clsColorSet2311.Make_1_Del_2()" & gggCR2 & ex.ToString)
            rr = False
        End Try
        w色見本mLoading = False
        Make_1_Del_2 = rr
    End Function
    Friend Sub Refresh()
        If mPCB Is Nothing Then Exit Sub
        mPCB.Refresh()
    End Sub
    ''' <summary>
    ''' Creates the picture box with its outline and paints it when Make1_Del2 is 1; any other value
    ''' disposes the outline, the bitmap and the box. Returns False when rParent is Nothing or the
    ''' first paint fails.
    ''' </summary>
    Friend Function Make_Del(ByVal Make1_Del2 As Integer, ByVal rParent As Control, ByVal rLeft As Integer, ByVal rTop As Integer, ByVal rWidth As Integer, ByVal rHeight As Integer) As Boolean
        Try
            Select Case Make1_Del2
                Case 1
                    If rParent Is Nothing Then Return False
                    mPCB = New PictureBox
                    If mPCB Is Nothing Then Return False
                    ' The outline Labels are children of the picture box, so their positions are
                    ' client coordinates of the box. With no border and SizeMode Normal these
                    ' equal bitmap pixels, which zz選択枠をセット relies on.
                    m枠 = New my五clsWakuwaku
                    ' The requested line width of 1 is raised to 2 by the LineWidth clamp; the
                    ' color is replaced by zz選択枠をセット on each strip redraw.
                    gggbol = m枠.aa_Make(mPCB, 1, Color.Red)
                    gggbol = m枠.aa_BringToFront()
                    With mPCB
                        .Parent = rParent
                        .BorderStyle = System.Windows.Forms.BorderStyle.None
                        .SizeMode = PictureBoxSizeMode.Normal
                    End With

                    ' First layout and full paint. On failure everything built so far is torn
                    ' down, so mPCB is Nothing again and a later build starts clean.
                    If zzSetSizeDraw(1, rLeft, rTop, rWidth, rHeight) = False Then
                        gggbol = m枠.aa_Delete()
                        m枠 = Nothing
                        mPCB.Dispose()
                        mPCB = Nothing
                        Return False
                    End If
                    Return (mPCB IsNot Nothing)
                Case Else
                    If m枠 IsNot Nothing Then
                        gggbol = m枠.aa_Delete()
                        m枠 = Nothing
                    End If

                    If mPCB IsNot Nothing Then
                        ' The bitmap made in zzSetSizeDraw is disposed explicitly, before the box.
                        If mPCB.Image IsNot Nothing Then mPCB.Image.Dispose()
                        mPCB.Dispose()
                        mPCB = Nothing
                    End If
                    Return True
            End Select
        Catch ex As Exception
            MsgBox("ERROR in 五clsColorSet2311.Make_Del()")
            Return False
        End Try
    End Function

#Region "PCB Sizw & Refresh"

    ''' <summary>
    ''' Resizes and repaints. A new bitmap is made only when the clamped size differs from the
    ''' current bitmap.
    ''' </summary>
    Friend Function ReSizeDraw(ByVal rLeft As Integer, ByVal rTop As Integer, ByVal rWidth As Integer, ByVal rHeight As Integer) As Boolean
        Return zzSetSizeDraw(2, rLeft, rTop, rWidth, rHeight)
    End Function

    ''' <summary>
    ''' Modes 1 and 2 size the box and bitmap, and mode 3 only repaints. The bitmap is then painted
    ''' through a GDI device context by zzDrawMain, unless m選択枠の設定原因 is set; in that case the flag
    ''' is consumed and nothing is painted. Returns zzDrawMain's result, True when the flag was
    ''' consumed, and False without a box, a bitmap or an HDC.
    ''' </summary>
    Private Function zzSetSizeDraw(ByVal Make1_ReSize2_Draw3 As Integer, ByVal rLeft As Integer, ByVal rTop As Integer, ByVal rWidth As Integer, ByVal rHeight As Integer) As Boolean
        Static s画像作成回数 As Integer
        If mPCB Is Nothing Then Return False
        Dim wd As Integer
        Dim ht As Integer
        Select Case Make1_ReSize2_Draw3
            Case 1, 2
                ' Requested sizes are clamped before use: a width of 100 becomes 180, and 5000
                ' becomes 4000. Negative left or top values become 0.
                wd = Ⅹ数値範囲Int(cサイズ最小, cサイズ最大, rWidth)
                ht = Ⅹ数値範囲Int(cサイズ最小, cサイズ最大, rHeight)
                If (mPCB.Width <> wd) Or (mPCB.Height <> ht) Then
                    mPCB.SetBounds(Math.Max(0, rLeft), Math.Max(0, rTop), wd, ht)
                End If
                Dim dddd As Boolean = False
                ' A new bitmap is needed when none exists or its size differs from the clamped
                ' size; the old one is disposed first.
                If mPCB.Image Is Nothing Then
                    dddd = True
                Else
                    dddd = (mPCB.Image.Width <> wd) Or (mPCB.Image.Height <> ht)
                End If
                If dddd = True Then
                    If mPCB.Image IsNot Nothing Then
                        mPCB.Image.Dispose()
                        mPCB.Image = Nothing
                    End If
                    mPCB.Image = New Bitmap(wd, ht)
                    ' A new bitmap must get a full draw, so the skip flags are cleared.
                    m選択枠の設定原因 = False
                    m描画呼び出し原因 = 0
                    s画像作成回数 += 1
                End If
            Case 3
        End Select
        If mPCB.Image Is Nothing Then Return False
        Dim rr As Boolean = False
        ' GDI calls draw through the HDC from GetHdc. It is released before Refresh, so the bitmap
        ' holds the new pixels when the box repaints.
        Dim g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(mPCB.Image)
        If g Is Nothing = False Then
            Dim hDC As IntPtr = g.GetHdc
            If hDC <> IntPtr.Zero Then
                ' The flag is left True by zzグラデ領域描画すぐに, and one call here consumes it and skips
                ' the paint. zzmPCB_WndAllRefresh clears it before calling here, so property
                ' redraws do paint; the CurColor setter clears it too.
                If m選択枠の設定原因 = True Then
                    m選択枠の設定原因 = False
                    rr = True
                Else
                    rr = zzDrawMain(CLng(hDC))
                End If
                g.ReleaseHdc(hDC)
                mPCB.Refresh()
            End If
            g.Dispose()
        End If
        Return rr
    End Function

    ''' <summary>
    ''' Reports the bitmap size, which is the clamped size of the last build or resize. Returns
    ''' False before the first bitmap exists.
    ''' </summary>
    Friend Function GetSize(ByRef wWidth As Integer, ByRef wHeight As Integer) As Boolean
        If mPCB Is Nothing Then Return False
        With mPCB
            If .Image Is Nothing Then Return False
            With .Image
                wWidth = .Width
                wHeight = .Height
            End With
        End With
        Return True
    End Function

#End Region
    ''' <summary>
    ''' Converts both colors to OLE Integer values and compares them with the Integer overload.
    ''' </summary>
    Friend Function 色1色2は現在モードでの誤差範囲内で同じ(ByVal 色1 As Color, 色2 As Color) As Boolean
        Dim a As Integer = ColorTranslator.ToOle(色1)
        Dim b As Integer = ColorTranslator.ToOle(色2)
        Return 色1色2は現在モードでの誤差範囲内で同じ(a, b)
    End Function
    ''' <summary>
    ''' True when each channel of the two colors differs by no more than a tolerance tied to
    ''' MainPich234, so a color can be matched against the grid color nearest to it. Negative values
    ''' are resolved as system color codes through Ⅹ色LONG値.
    ''' </summary>
    Friend Function 色1色2は現在モードでの誤差範囲内で同じ(ByVal 色1 As Integer, 色2 As Integer) As Boolean
        Dim r1 As Integer, g1 As Integer, b1 As Integer
        Dim r2 As Integer, g2 As Integer, b2 As Integer
        Dim abs As Integer

        Dim rr As Boolean = False
        ' Integer division result is converted to Integer: tolerance is 32, 14 (from 14.2) and 8
        ' for MainPich234 values of 2, 3 and 4. At 3, red 128 matches red 140 but not red 143.
        abs = 256 / (MainPich234 * MainPich234) / 2
        gggint = CInt(Ⅹ色RGB値(色1, r1, g1, b1))
        gggint = CInt(Ⅹ色RGB値(色2, r2, g2, b2))

        rr = (Math.Abs(r1 - r2) <= abs) And (Math.Abs(g1 - g2) <= abs) And (Math.Abs(b1 - b2) <= abs)
        色1色2は現在モードでの誤差範囲内で同じ = rr
    End Function
#Region "Mouse ,キー"

    ''' <summary>
    ''' The three handlers pass the event to MouseEvent with 0 as the error result and discard the
    ''' returned color or button id. Move and up also refresh the box so that GDI changes to the
    ''' bitmap show.
    ''' </summary>
    Private Sub mPCB_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles mPCB.MouseDown
        Dim rr As Integer
        rr = MouseEvent(1, e.X, e.Y, 0)
    End Sub
    Private Sub mPCB_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles mPCB.MouseMove
        Dim rr As Integer
        rr = MouseEvent(2, e.X, e.Y, 0)
        mPCB.Refresh()
    End Sub
    Private Sub mPCB_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles mPCB.MouseUp
        Dim rr As Integer
        rr = MouseEvent(3, e.X, e.Y, 0)
        mPCB.Refresh()
    End Sub
    ''' <summary>
    ''' Handles down (1), move (2) and up (3) at client point X, Y. A press applies a color at once,
    ''' and moves keep applying it while pressed. The release applies it again with mEventMouseUp
    ''' set, so listeners get a final event even for an unchanged color. A short click on button 5
    ''' or 6 cycles MainPich234 or GradationPich. Returns the applied color, the button id on a
    ''' press over a button, ErrorRetColor when disabled or unbuilt, or 0 otherwise.
    ''' </summary>
    Private Function MouseEvent(ByVal rDown1_Move2_Up3 As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal ErrorRetColor As Integer) As Integer
        ' Press state kept between calls: whether a press is active, where it began, and which
        ' button, if any, it began on.
        Static sDown As Boolean
        Static sDownX As Integer
        Static sDownY As Integer
        Static sDownBtn As Integer
        Dim ccc As Integer
        Dim cccX As Integer
        Dim cccBGR As Integer
        Dim iii As Integer

        mEventMouseUp = False

        ' A query code that reports whether a press is in progress without changing the press
        ' state.
        If rDown1_Move2_Up3 = &HCB9 Then Return IIf(sDown, &HBA0, 0)

        ' When disabled, any press in progress is dropped.
        If Enabled = False Then
            sDown = False
            Return ErrorRetColor
        End If
        If mPCB Is Nothing Then Return ErrorRetColor

        If rDown1_Move2_Up3 = 1 Then
            sDown = True
            sDownX = X
            sDownY = Y

            sDownBtn = 0
            ' A press on button 5 or 6 draws that button pressed, in inverted colors, and ends
            ' here; the button's action waits for the release.
            For iii = 5 To 6
                If ⅩRect内にXY座標がある(X, Y, mRects(iii)) Then
                    sDownBtn = iii
                    gggbol = zzBtnDrawInImageすぐに(False, sDownBtn)
                    Return iii
                End If
            Next
        End If

        If sDown Then
            mEventMouseUp = False
            ' When the press began on a button, moves do nothing until the release.
            If sDownBtn > 0 Then
            Else
                ccc = -1
                ' The color under the pointer is read from the box's window DC, and the DC is
                ' released at once. The strips show computed gradients, so reading the pixel gives
                ' the color shown; for the grid, MouseEvent_SUB recomputes the color from the
                ' coordinates.
                Dim hDC As Integer = GetDC(mPCB.Handle)
                If hDC Then
                    ccc = GetPixel(hDC, X, Y)
                    gggint = ReleaseDC(mPCB.Handle, hDC)
                    hDC = 0
                End If
                ' Background pixels (cLineColor) and failed reads, which come back negative,
                ' select nothing.
                If (ccc = cLineColor) = False And ccc >= 0 Then
                    ' A release inside the grid is applied once, below, from the coordinates.
                    If rDown1_Move2_Up3 <> 3 Or Not ⅩRect内にXY座標がある(X, Y, mRects(0)) Then ccc = MouseEvent_SUB(rDown1_Move2_Up3, X, Y, ccc)
                    If rDown1_Move2_Up3 <> 3 Then Return ccc
                End If
            End If
        End If
        ' The click test, the button actions and the final grid pick run only while a press is
        ' active; the press state is cleared in any case.
        If rDown1_Move2_Up3 = 3 Then
            If sDown Then
                mEventMouseUp = True
                Dim is5_6_Up_Down As Boolean = False
                Dim is6_Plich_1_2_3 As Boolean = False
                ' A click is a release within 3 pixels of the press on both axes, and only a click
                ' triggers a button. The setters it calls repaint the buttons unpressed, so this
                ' path needs no extra button redraw.
                If (Math.Abs(sDownX - X) < 3) And (Math.Abs(sDownY - Y) < 3) Then
                    If ⅩRect内にXY座標がある(X, Y, mRects(5)) Then
                        ' MainPich234 cycles 2 → 3 → 4 → 2; its setter forces a full paint with a
                        ' new layout.
                        iii = MainPich234 + 1
                        If iii > 4 Then
                            MainPich234 = 2
                        Else
                            MainPich234 = iii
                        End If
                        is5_6_Up_Down = True
                    ElseIf ⅩRect内にXY座標がある(X, Y, mRects(6)) Then
                        iii = GradationPich + 1
                        is6_Plich_1_2_3 = True
                        ' mChaneMode is グラデーションチェンジ while GradationPich changes, so the events
                        ' raised by its CurMainColor reassignment report it. The step cycles 1 → 2 → 3 → 1.
                        Me.mChaneMode = ColorChangeMode.グラデーションチェンジ
                        If iii > 3 Then
                            GradationPich = 1
                        Else
                            GradationPich = iii
                        End If
                        Me.mChaneMode = ColorChangeMode.外部からの設定
                    End If
                Else
                    ' A drag that began on a button only restores the button's unpressed look.
                    If (sDownBtn = 5) Or (sDownBtn = 6) Then gggbol = zzBtnDrawInImageすぐに(True, sDownBtn)
                End If

                ' The grid color is computed from the release point rather than read from the
                ' screen, so it lands exactly on the cell's levels.
                If ⅩRect内にXY座標がある(X, Y, mRects(0)) Then
                    ccc = zzColorValGetSetXY(1, 0, X, Y, cccX, cccBGR)
                    If (ccc = cLineColor) = False And ccc >= 0 Then
                        gggint = MouseEvent_SUB(rDown1_Move2_Up3, X, Y, ccc)
                    End If
                End If
                mEventMouseUp = False
                mChaneMode = ColorChangeMode.外部からの設定
            End If
            ' Press state is reset even when no press was active.
            sDown = False
            sDownX = X
            sDownY = Y
            sDownBtn = 0
        End If
    End Function
    ''' <summary>
    ''' Applies a picked point. The grid sets the main color, and through it the current color; a
    ''' strip sets only the current color. mChaneMode is マウス移動あるいはキー入力 only during the setter
    ''' call, so the events report it.
    ''' </summary>
    Private Function MouseEvent_SUB(ByVal rDown1_Move2_Up3 As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal ccc As Integer) As Integer
        Dim r1 As Boolean
        Dim r2 As Boolean
        Dim iii As Integer
        Dim cccBGR As Integer
        Dim ccc2 As Integer

        If (ccc = cLineColor) = False And ccc >= 0 Then
            ccc2 = ccc
            ' r1 is the grid and r2 any of the four strips; points on buttons, swatches or
            ' background return the color without applying it.
            r1 = ⅩRect内にXY座標がある(X, Y, mRects(0))
            r2 = ⅩRect内にXY座標がある(X, Y, mRects(1)) Or ⅩRect内にXY座標がある(X, Y, mRects(2)) Or ⅩRect内にXY座標がある(X, Y, mRects(3)) Or ⅩRect内にXY座標がある(X, Y, mRects(4))
            If r1 Or r2 Then
                ' A release makes the setter raise its events even for an unchanged color.
                If rDown1_Move2_Up3 = 3 Then mEventMouseUp = True
                If r1 Then
                    ' Tells zzDrawMain that the layout and grid need no repaint; it is set back to
                    ' 0 once the setter returns.
                    m描画呼び出し原因 = c原因再計算と中心部の描画は不要
                    ' Recomputes the color from the point and gets the cell's top-left pixel.
                    ' Passing those as X and Y, both positive, keeps the setter from snapping
                    ' again, and CurMainColor then sets CurColor too.
                    ccc2 = zzColorValGetSetXY(1, ccc, X, Y, iii, cccBGR)
                    mChaneMode = ColorChangeMode.マウス移動あるいはキー入力
                    Me.CurMainColor(iii, cccBGR) = ccc2
                    mChaneMode = ColorChangeMode.外部からの設定
                ElseIf r2 Then
                    ccc2 = ccc
                    mChaneMode = ColorChangeMode.マウス移動あるいはキー入力
                    ' A strip sets only the current color; the main color, and with it the outline
                    ' position, stay unchanged.
                    Me.CurColor = ccc
                    mChaneMode = ColorChangeMode.外部からの設定
                End If
                m描画呼び出し原因 = 0
            End If
            Return ccc2
        Else
        End If

    End Function
#End Region
    Friend Property UseColorIO As Boolean
        Get
            Return (mUseColorIO)
        End Get
        Set(ByVal value As Boolean)
            If mUseColorIO = value Then Exit Property
            mUseColorIO = value
        End Set
    End Property
    ''' <summary>
    ''' Chooses between FocusBoxLineColorGot and FocusBoxLineColorLost for the outer frame; every
    ''' assignment forces a full paint, even of the same value.
    ''' </summary>
    Friend Property FocusNow As Boolean
        Get
            Return (mFocusNow)
        End Get
        Set(ByVal value As Boolean)
            mFocusNow = value
            gggbol = zzmPCB_WndAllRefresh()
        End Set
    End Property
    ''' <summary>
    ''' Strip depth as a percentage of the grid per side, clamped to 3 to 30. Each cell pitch is the
    ''' inner size divided by 1 + 2·size/100 and by MainPich234³. At 12, an inner width of 288 gives
    ''' 288 / 1.24 / 27 = 8.6, truncated to 8.
    ''' </summary>
    Friend Property GradationBoxSize As Integer
        Get
            Return (mGradationBoxSize)
        End Get
        Set(ByVal value As Integer)
            mGradationBoxSize = Ⅹ数値範囲Int(3, 30, value)
            gggbol = zzmPCB_WndAllRefresh()
        End Set
    End Property
    ''' <summary>
    ''' Gradation step, clamped to 1 to 3; higher values make the strips change faster around the
    ''' main color.
    ''' </summary>
    Friend Property GradationPich As Integer
        Get
            Return (mGradationPich)
        End Get
        Set(ByVal value As Integer)
            mGradationPich = Ⅹ数値範囲Int(1, 3, value)
            ' Reassigns the main color to repaint the strips with the new step; events follow that
            ' setter's change-or-release test.
            CurMainColor() = CurMainColor()
        End Set
    End Property
    ''' <summary>
    ''' When disabled, everything is drawn lightened, the outer frame takes a fixed color and the
    ''' outline is hidden. MouseEvent also ignores input, and the color cache uses a separate
    ''' section for this look.
    ''' </summary>
    Friend Property Enabled As Boolean
        Get
            Return (mEnabled)
        End Get
        Set(ByVal value As Boolean)
            mEnabled = value
            gggbol = zzmPCB_WndAllRefresh()
        End Set
    End Property

    ''' <summary>
    ''' Clamped to 2 to 4 and repainted in full, since the layout, grid, strip slices and CellPich
    ''' values all derive from it. During that paint zz選択枠をセット re-snaps the main color to the new
    ''' levels without raising an event.
    ''' </summary>
    Friend Property MainPich234 As Integer
        Get
            Return (mMainPich234)
        End Get
        Set(ByVal value As Integer)
            mMainPich234 = Ⅹ数値範囲Int(2, 4, value)
            gggbol = zzmPCB_WndAllRefresh()
        End Set
    End Property

    ''' <summary>
    ''' Outer frame thickness in thousandths of the smaller bitmap side, clamped to 5 to 100.
    ''' zzDrawMain uses at least 2 pixels, so 15 on a 300×200 bitmap gives 200 × 15 \ 1000 = 3.
    ''' </summary>
    Friend Property FocusBoxLineWidth As Integer
        Get
            Return (mFocusBoxLineWidth)
        End Get
        Set(ByVal value As Integer)
            mFocusBoxLineWidth = Ⅹ数値範囲Int(5, 100, value)
            gggbol = zzmPCB_WndAllRefresh()
        End Set
    End Property
    ''' <summary>
    ''' Color form of FocusBoxLineColorGot, converted through OLE color values; the Lost pair below
    ''' works the same way.
    ''' </summary>
    Friend Property FocusBoxLineColorGotColorIO As System.Drawing.Color
        Get
            Return System.Drawing.ColorTranslator.FromOle(mFocusBoxLineColorGot)
        End Get
        Set(ByVal value As System.Drawing.Color)
            FocusBoxLineColorGot = ColorTranslator.ToOle(value)
        End Set
    End Property

    Friend Property FocusBoxLineColorGot As Integer
        Get
            Return (mFocusBoxLineColorGot)
        End Get
        Set(ByVal value As Integer)
            ' Values above &HFFFFFF are capped, and negative values are clamped into the system
            ' color code range by Ⅹ色の値の検査修正値.
            mFocusBoxLineColorGot = Ⅹ色の値の検査修正値(value)
            gggbol = zzmPCB_WndAllRefresh()
        End Set
    End Property
    Friend Property FocusBoxLineColorLostColorIO As System.Drawing.Color
        Get
            Return System.Drawing.ColorTranslator.FromOle(mFocusBoxLineColorLost)
        End Get
        Set(ByVal value As System.Drawing.Color)
            FocusBoxLineColorLost = ColorTranslator.ToOle(value)
        End Set
    End Property
    Friend Property FocusBoxLineColorLost As Integer
        Get
            Return (mFocusBoxLineColorLost)
        End Get
        Set(ByVal value As Integer)
            mFocusBoxLineColorLost = Ⅹ色の値の検査修正値(value)
            gggbol = zzmPCB_WndAllRefresh()
        End Set
    End Property
    ''
    Friend Property FrameWidth As Integer
        Get
            Return (mFrameWidth)
        End Get
        Set(ByVal value As Integer)
            ' Width of the background band between the outer frame and the strips, measured like
            ' FocusBoxLineWidth.
            mFrameWidth = Ⅹ数値範囲Int(5, 100, value)
            gggbol = zzmPCB_WndAllRefresh()
        End Set
    End Property

    ''' <summary>
    ''' Pixel size of one grid cell. It is set by each full layout in zzDrawMain and read when
    ''' mapping points to colors and when placing the outline.
    ''' </summary>
    Private Property CellPichX As Integer
        Get
            Return (mCellPichX)
        End Get
        Set(ByVal value As Integer)
            ' The upper bound is cサイズ最大 / MainPich234³ converted to Integer: 500, 148 and 62 for
            ' 2, 3 and 4.
            mCellPichX = Ⅹ数値範囲Int(2, cサイズ最大 / (MainPich234 * MainPich234 * MainPich234), value)
        End Set
    End Property
    Private Property CellPichY As Integer
        Get
            Return (mCellPichY)
        End Get
        Set(ByVal value As Integer)
            mCellPichY = Ⅹ数値範囲Int(2, cサイズ最大 / (MainPich234 * MainPich234 * MainPich234), value)
        End Set
    End Property

    ''' <summary>
    ''' Color form of CurMainColor; X and Y are passed through unchanged.
    ''' </summary>
    Friend Property CurMainColorColorIO(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As System.Drawing.Color
        Get
            Return System.Drawing.ColorTranslator.FromOle(mCurMainColor)
        End Get
        Set(ByVal value As System.Drawing.Color)
            CurMainColor(X, Y) = ColorTranslator.ToOle(value)
        End Set
    End Property

    ''' <summary>
    ''' Sets the main color. When X and Y are both positive, the value is taken as already on the
    ''' grid's levels; otherwise it is snapped to them. The strips repaint at once, and
    ''' OnMainColorChanged or its Color form is raised when the value changed or a release is in
    ''' progress. CurColor is then set to the same value.
    ''' </summary>
    Friend Property CurMainColor(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Integer
        Get
            Return (mCurMainColor)
        End Get
        Set(ByVal Value As Integer)
            Dim ccc As Integer
            ' Negative values are read as system color codes and resolved to their RGB value;
            ' other values are capped at &HFFFFFF.
            If Value < 0 Then
                ccc = Ⅹ色LONG値(Value)
            Else
                ccc = Ⅹ色の値の検査修正値(Value)
            End If
            ' cLineColor is kept out of the selection, because picked pixels of that value count
            ' as background.
            If ccc = cLineColor Then ccc = &HFFFFFF
            If ccc < 0 Then Exit Property
            Dim ccc0 As Integer

            ccc0 = mCurMainColor
            mCurMainColor = ccc
            If (X > 0) And (Y > 0) Then
            Else
                ' Snaps each channel to its nearest level. With MainPich234 at 3, RGB(100, 200,
                ' 30) becomes RGB(96, 192, 32).
                mCurMainColor = zzColorValGetSetXY(2, mCurMainColor, 0, 0, X, Y)
            End If
            If mPCB IsNot Nothing Then
                ' m描画呼び出し原因 is left at this value here. zzDrawMain resets it to 0 whenever either
                ' bitmap dimension is unchanged from its last paint.
                m描画呼び出し原因 = c原因再計算と中心部の描画は不要
                gggbol = zzグラデ領域描画すぐに(0, True)
                If (ccc0 = mCurMainColor) = False Or (Me.mEventMouseUp) Then
                    If mUseColorIO Then
                        RaiseEvent OnMainColorChangedColorIO(System.Drawing.ColorTranslator.FromOle(mCurMainColor), System.Drawing.ColorTranslator.FromOle(mCurMainColor), mChaneMode, mEventMouseUp)
                    Else
                        RaiseEvent OnMainColorChanged(mCurMainColor, mCurMainColor, mChaneMode, mEventMouseUp)
                    End If
                End If
            End If
            ' Assigned even before the box exists, so the stored current color follows the main
            ' color; listeners get OnColorChanged after OnMainColorChanged.
            Me.CurColor = mCurMainColor
        End Set

    End Property
    Friend Property CurColorColorIO() As System.Drawing.Color
        Get
            Return (System.Drawing.ColorTranslator.FromOle(Me.mCurColor))
        End Get
        Set(ByVal value As System.Drawing.Color)
            CurColor = ColorTranslator.ToOle(value)
        End Set
    End Property

    ''' <summary>
    ''' Sets the current color without touching the main color. It uses the same decoding and
    ''' cLineColor-to-white swap as CurMainColor, and repaints the strips, buttons and swatches.
    ''' </summary>
    Friend Property CurColor() As Integer
        Get
            Return (mCurColor)
        End Get
        Set(ByVal Value As Integer)
            Dim cccX As Integer
            If Value < 0 Then
                cccX = Ⅹ色LONG値(Value)
            Else
                cccX = Ⅹ色の値の検査修正値(Value)
            End If
            If cccX = cLineColor Then cccX = &HFFFFFF
            If cccX < 0 Then Exit Property
            Dim cccXX As Integer
            cccXX = mCurColor
            mCurColor = cccX
            If mPCB IsNot Nothing Then
                m描画呼び出し原因 = c原因再計算と中心部の描画は不要
                gggbol = zzグラデ領域描画すぐに(0, True)
                ' Clears the skip flag that the strip redraw just set, so the next zzSetSizeDraw
                ' paints.
                m選択枠の設定原因 = False
                If (cccXX = mCurColor) = False Or (Me.mEventMouseUp) Then
                    If mUseColorIO Then
                        RaiseEvent OnColorChangedColorIO(System.Drawing.ColorTranslator.FromOle(Me.mCurMainColor), ColorTranslator.FromOle(mCurColor), mChaneMode, mEventMouseUp)
                    Else
                        RaiseEvent OnColorChanged(mCurMainColor, mCurColor, mChaneMode, mEventMouseUp)
                    End If
                End If
            End If
        End Set
    End Property
#Region "   PCB Refresh"
    ''' <summary>
    ''' Forces a full paint at the current size, clearing the skip flag first. It returns False
    ''' before the box and bitmap exist, which lets the setters run during setup.
    ''' </summary>
    Private Function zzmPCB_WndAllRefresh() As Boolean
        Try
            If mPCB Is Nothing Then Return False
            If mPCB.Image Is Nothing Then Return False
            m選択枠の設定原因 = False
            Return zzSetSizeDraw(3, 0, 0, 0, 0)
        Catch ex As Exception
            qqqqq("ERROR in zzmPCB_WndAllRefresh()")
            Return False
        End Try
    End Function
#End Region
    ''' <summary>
    ''' Paints the whole picker into the bitmap through hDC: background, grid, strips, buttons,
    ''' swatches and outer frame. It then raises OnPanelChanged if panel properties changed since
    ''' the last paint. The layout computed here fills mRects, the strip slices and CellPichX/Y,
    ''' which the mouse code and zzグラデ領域描画すぐに use afterwards.
    ''' </summary>
    Private Function zzDrawMain(ByVal hDC As Long) As Boolean
        ' Color cache kept per instance, with one section per MainPich234 and look. Offsets 0, 100
        ' and 900 hold 64, 729 and 4096 cells, and the disabled look adds 5000, so the highest
        ' index used is 9995.
        Static xA(10000) As Integer
        Dim r枠Rect As RECT
        Dim rrr As Integer
        Dim bll As Integer
        Dim gcc As Integer
        Dim rRiRect As RECT
        If mPCB Is Nothing Then Return False
        If hDC = 0 Then Return False
        ' A skip cause survives only when both bitmap dimensions differ from the last paint;
        ' otherwise it is reset to 0 and the full layout runs.
        If (mImgWD = mPCB.Image.Width) Or (mImgHT = mPCB.Image.Height) Then
            m描画呼び出し原因 = 0
        End If
        mImgWD = mPCB.Image.Width
        mImgHT = mPCB.Image.Height

        ' Widths of the outer frame and of the background band. On a 300×200 bitmap with both
        ' settings at 15, each is 200 × 15 \ 1000 = 3 pixels.
        Dim lineWD_Y1 As Integer = Math.Max(2, Math.Min(mImgWD, mImgHT) * FocusBoxLineWidth \ 1000)
        Dim lineWD_Y2 As Integer = Math.Max(2, Math.Min(mImgWD, mImgHT) * FrameWidth \ 1000)
        Dim debugMode As Boolean = Not Enabled
        Try
            Dim r内包rhombus As Integer

            '' 描画パターン判定
            If m描画呼び出し原因 < m原因クリック_5_6_ボタン_UP Then
                If m描画呼び出し原因 >= m原因クリック_5_6_ボタン_DN Then GoTo L0
                Select Case m描画呼び出し原因
                    Case c原因再計算と中心部の描画は不要       '' イベント　mCurMainColor_Set, mCurColor_Set 
                    Case 0                  '' 通常描画、枠描画は実行
                        ' Worked layout for a 300×200 bitmap with MainPich234 3 and
                        ' GradationBoxSize 12. The inner area is 288×188, the pitches are 8 and 5,
                        ' the grid is 216×135 and the margins are 36 and 26. That gives X1 6, X1A
                        ' 42, X2 258 and X25 294, and y1 6, y1A 32, y2 167 and y25 193.
                        Dim r全RGB枚数 As Integer = MainPich234 * MainPich234 * MainPich234
                        Dim r内枠wd As Integer = mImgWD - lineWD_Y1 - lineWD_Y1 - lineWD_Y2 - lineWD_Y2
                        Dim r内枠ht As Integer = mImgHT - lineWD_Y1 - lineWD_Y1 - lineWD_Y2 - lineWD_Y2
                        Dim rGDpichX As Integer = CInt(Int(r内枠wd / (1 + 2 * (GradationBoxSize / 100)) / r全RGB枚数))
                        Dim rGDpichY As Integer = CInt(Int(r内枠ht / (1 + 2 * (GradationBoxSize / 100)) / r全RGB枚数))

                        CellPichX = rGDpichX
                        CellPichY = rGDpichY

                        Dim rMri中心2 As Integer = r全RGB枚数 * rGDpichX
                        Dim rMri中心3 As Integer = r全RGB枚数 * rGDpichY

                        ' The margin holds the strips. It is clamped to 8 to 1000 pixels, and CInt
                        ' rounds half to even, so 26.5 becomes 26.
                        Dim r内包rhoマージンwd As Integer = Ⅹ数値範囲Int(8, 1000, CInt((r内枠wd - rMri中心2) / 2))
                        Dim r内包rhoマージンht As Integer = Ⅹ数値範囲Int(8, 1000, CInt((r内枠ht - rMri中心3) / 2))

                        Dim r拡張枠座標XOffset As Integer = 0
                        Dim X1 As Integer = lineWD_Y1 + lineWD_Y2
                        Dim X1A As Integer = X1 + r内包rhoマージンwd
                        Dim X2 As Integer = X1A + rMri中心2
                        Dim X25 As Integer = X2 + r内包rhoマージンwd
                        Dim X3 As Integer = X25 + lineWD_Y2 + lineWD_Y1

                        Dim r拡張枠座標YOffset As Integer = 0
                        Dim y1 As Integer = lineWD_Y1 + lineWD_Y2
                        Dim y1A As Integer = y1 + r内包rhoマージンht
                        Dim y2 As Integer = y1A + rMri中心3
                        Dim y25 As Integer = y2 + r内包rhoマージンht
                        Dim y3 As Integer = y25 + lineWD_Y2 + lineWD_Y1

                        ' Grid, corners and strips share edges: the corner rects end one pixel
                        ' before the grid, while the strip rects run up to it.
                        gggint = SetRect(mRects(0), X1A, y1A, X2, y2)           '' 中心型のビジュアル含む実際のRect

                        gggint = SetRect(mRects(5), X1, y1, X1A - 1, y1A - 1)   ' 左上　DownUp
                        gggint = SetRect(mRects(6), X2 + 1, y1, X25, y1A - 1)   ' 上右　Grad
                        gggint = SetRect(mRects(7), X2 + 1, y2 + 1, X25, y25)   ' 右下
                        gggint = SetRect(mRects(8), X1, y2 + 1, X1A - 1, y25)   ' 下左

                        gggint = SetRect(mRects(1), X1A, y1, X2, y1A)           ' 上辺
                        gggint = SetRect(mRects(2), X2, y1A, X25, y2)           ' 右辺
                        gggint = SetRect(mRects(3), X1A, y2, X2, y25)           ' 下辺
                        gggint = SetRect(mRects(4), X1, y1A, X1A, y2)           ' 左辺

                        Dim r端補正 As Integer
                        Dim bri横k汎用加算 As Integer
                        Dim bri横j横k As Short
                        Dim rGr0pich As Integer
                        Dim rGr1pich As Integer
                        Dim rGr2pich As Integer
                        Dim rGr3pich As Integer
                        Dim r最大段 As Integer
                        Dim rBrush123 As Integer
                        Dim hBrushPre As Integer
                        Dim rColor As Integer
                        Dim r回り色横j As Integer
                        Dim rX横j As Integer
                        Dim rY横j As Integer
                        Dim r加算X As Integer
                        Dim r加算Y As Integer
                        Dim rX As Integer
                        Dim rX2 As Integer
                        Dim rY As Integer
                        Dim rY2 As Integer
                        Dim r横kBRIは有効か As Boolean
                        Dim rArray位置 As Integer
                        Dim rArray基点 As Integer

                        ' Each strip is cut into MainPich234³ slices of one cell pitch, laid side
                        ' by side along the grid edge.
                        For iGD As Integer = 1 To r全RGB枚数
                            r端補正 = IIf(iGD = r全RGB枚数, 1, 0)
                            With mRcGD上(iGD)
                                .lll = X1A + (iGD - 1) * rGDpichX
                                .ttt = y1
                                .rrr = .lll + rGDpichX - r端補正
                                .bbb = y1A - 1
                            End With
                            With mRcGD右(iGD)
                                .lll = X2 + 1
                                .ttt = y1A + (iGD - 1) * rGDpichY
                                .rrr = X25
                                .bbb = .ttt + rGDpichY - r端補正
                            End With
                            With mRcGD下(iGD)
                                .lll = X1A + (iGD - 1) * rGDpichX
                                .ttt = y2 + 1
                                .rrr = .lll + rGDpichX - r端補正
                                .bbb = y25
                            End With
                            With mRcGD左(iGD)
                                .lll = X1
                                .ttt = y1A + (iGD - 1) * rGDpichY
                                .rrr = X1A - 1
                                .bbb = .ttt + rGDpichY - r端補正
                            End With
                        Next
                        ' The loop shortened the last slice by one pixel, and these lines give the
                        ' pixel back, so every slice spans its full pitch.
                        mRcGD上(r全RGB枚数).rrr += 1
                        mRcGD右(r全RGB枚数).bbb += 1
                        mRcGD下(r全RGB枚数).rrr += 1
                        mRcGD左(r全RGB枚数).bbb += 1

                        ' Level step per channel, 255 / (MainPich234² − 1) stored as Short: 85, 32
                        ' (from 31.875) and 17. With 32, the top level 8 × 32 = 256 is capped to
                        ' 255.
                        bri横k汎用加算 = (MainPich234 * MainPich234)
                        bri横j横k = 255 / (bri横k汎用加算 - 1)

                        ' A block is MainPich234² cells wide and high; rGr1pich and rGr3pich are
                        ' one cell.
                        rGr0pich = rGDpichX * bri横k汎用加算
                        rGr1pich = rGDpichX
                        rGr2pich = rGDpichY * bri横k汎用加算
                        rGr3pich = rGDpichY
                        r最大段 = bri横k汎用加算 - 1

                        ' Background fill of the whole bitmap. The band between the frame and the
                        ' strips, and any leftover area, keep this color, which clicks ignore.
                        gggbol = ⅩRectDraw(hDC, rRiRect, cLineColor, 0, 0, mImgWD, mImgHT, False)  '' 全画面

                        r横kBRIは有効か = False
                        rArray位置 = 0
                        '' 一度計算したままなら数値を使う
                        rArray基点 = IIf(debugMode, 5000, 0)

                        ' The enabled and disabled looks cache in separate sections, because the
                        ' disabled colors are lightened.
                        Select Case MainPich234
                            Case 2
                                rArray位置 = rArray基点 + 0
                            Case 3
                                rArray位置 = rArray基点 + 100
                            Case 4
                                rArray位置 = rArray基点 + 900
                        End Select

                        ' A section counts as filled when its second entry is nonzero. That cell
                        ' is RGB(0, 0, step), while the first cell, black, is 0 in the enabled
                        ' look. Otherwise the colors are computed and stored as they are painted.
                        If (MainPich234 = 2 And xA(rArray基点 + 0 + 1) > 0) _
                            Or (MainPich234 = 3 And xA(rArray基点 + 100 + 1) > 0) _
                            Or (MainPich234 = 4 And xA(rArray基点 + 900 + 1) > 0) Then
                            r横kBRIは有効か = False
                        Else
                            r横kBRIは有効か = True
                        End If

                        ' The red level picks the block, green the column inside it and blue the
                        ' row; each level runs from 0 to MainPich234² − 1.
                        For 横i As Integer = 0 To r最大段
                            If r横kBRIは有効か = True Then
                                rrr = 横i * bri横j横k
                                If rrr > 255 Then rrr = 255
                                If rrr < 0 Then rrr = 0
                                ' The disabled look moves each channel halfway to 255, so 96
                                ' becomes 175.
                                If debugMode = True Then
                                    rrr = rrr + (255 - rrr) \ 2
                                End If
                            End If

                            ' Blocks are laid out row by row, MainPich234 per row: with 3, red
                            ' level 4 falls in block column 1, row 1.
                            r回り色横j = 横i \ MainPich234
                            rX横j = rGr0pich * (横i - r回り色横j * MainPich234)
                            rY横j = rGr2pich * r回り色横j

                            For 横j As Integer = 0 To r最大段
                                If r横kBRIは有効か = True Then
                                    gcc = 横j * bri横j横k
                                    If gcc > 255 Then gcc = 255
                                    If gcc < 0 Then gcc = 0
                                    If debugMode = True Then
                                        gcc = gcc + (255 - gcc) \ 2
                                    End If
                                End If

                                rX = X1A + rX横j + 横j * rGDpichX
                                rX2 = rX + rGr1pich

                                ' Every cell except the last in a block row or column is filled
                                ' one pixel wider, because FillRect excludes the right and bottom
                                ' edges. The next cell, painted later, covers that pixel again.
                                If 横j <> r最大段 Then
                                    r加算X = 1
                                Else
                                    r加算X = 0
                                End If

                                For 横k As Integer = 0 To r最大段
                                    If r横kBRIは有効か = True Then
                                        bll = 横k * bri横j横k
                                        If bll > 255 Then bll = 255
                                        If bll < 0 Then bll = 0
                                        If debugMode = True Then
                                            bll = bll + (255 - bll) \ 2
                                        End If
                                    End If

                                    rY = y1A + 横k * rGDpichY + rY横j
                                    rY2 = rY + rGr3pich

                                    If 横k <> r最大段 Then
                                        r加算Y = 1
                                    Else
                                        r加算Y = 0
                                    End If

                                    '' 1色描画
                                    If r横kBRIは有効か = True Then
                                        rColor = RGB(rrr, gcc, bll)
                                        xA(rArray位置) = rColor
                                    Else
                                        rColor = xA(rArray位置)
                                    End If
                                    ' One brush per cell, deleted right after use; the previous
                                    ' brush is selected back before deletion.
                                    rBrush123 = CreateSolidBrush(rColor)             ' オブジェクト生成
                                    If rBrush123 Then
                                        hBrushPre = SelectObject(hDC, rBrush123)
                                        If hBrushPre Then
                                            gggint = SetRect(rRiRect, rX, rY, rX2 + r加算X, rY2 + r加算Y)
                                            gggint = FillRect(hDC, rRiRect, rBrush123)       ' ビット領域を現在のオブジェクトで描画
                                            gggint = SelectObject(hDC, hBrushPre)           ' もとに戻す
                                            hBrushPre = 0
                                        End If
                                        gggint = DeleteObject(rBrush123)            ' オブジェクト解放
                                        rBrush123 = 0
                                    End If
                                    ' The loops always visit cells in the same order, so each
                                    ' cache index maps to the same cell on every paint.
                                    rArray位置 += 1
                                Next
                            Next
                        Next
                End Select

                ' Strips, buttons, swatches and outline are painted on every path that reaches
                ' here, including the strip-only cause.
                gggbol = zzグラデ領域描画すぐに(hDC, True)

                If Me.Enabled Then
                    ' Outer frame color: the focused or unfocused color when enabled, and a fixed
                    ' value when disabled.
                    r内包rhombus = IIf(FocusNow, FocusBoxLineColorGot, FocusBoxLineColorLost)
                Else
                    r内包rhombus = 10526880
                End If

                ' Draws lineWD_Y1 nested one-pixel frames inward from the bitmap edge.
                gggbol = ⅩFrameDraw(hDC, r枠Rect, r内包rhombus, lineWD_Y1, 0, 0, mImgWD, mImgHT, debugMode)
            End If

            ' Buttons 5 and 6 are redrawn unpressed, also when a high cause skipped the frame
            ' part.
            Dim r As Integer = 5
            Do Until r > 6
                gggbol = zzBtnDraw(hDC, True, r, CurColor, debugMode)
                r += 1
            Loop

            ' Values seen at the last paint, kept per instance. On the first paint they are zero
            ' or False, so every property is listed except Enabled when it is False.
            Static sPrevEnabled As Boolean
            Static sPrevGradationBoxSize As Integer
            Static sPrevGradationPich As Integer
            Static sPrevMainPich234 As Integer
            Static sPrevFrameWidth As Integer
            Static sPrevCellPichX As Integer
            Static sPrevCellPichY As Integer

            Dim ss As String = ":"
            If sPrevEnabled <> Me.Enabled Then ss = ss & "Enabled:"
            If sPrevGradationBoxSize <> GradationBoxSize Then ss = ss & "GradationBoxSize:"
            If sPrevGradationPich <> GradationPich Then ss = ss & "GradationPich:"
            If sPrevMainPich234 <> MainPich234 Then ss = ss & "MainPich234:"
            If sPrevFrameWidth <> FrameWidth Then ss = ss & "FrameWidth:"
            If sPrevCellPichX <> CellPichX Then ss = ss & "CellPichX:"
            If sPrevCellPichY <> CellPichY Then ss = ss & "CellPichY:"

            sPrevEnabled = Me.Enabled
            sPrevGradationBoxSize = GradationBoxSize
            sPrevGradationPich = GradationPich
            sPrevMainPich234 = MainPich234
            sPrevFrameWidth = FrameWidth
            sPrevCellPichX = CellPichX
            sPrevCellPichY = CellPichY

            ' Raised only when at least one name was added.
            If ss <> ":" Then
                If mUseColorIO Then
                    RaiseEvent OnPanelChangedColorIO(ss, ColorTranslator.FromOle(Me.mCurMainColor), ColorTranslator.FromOle(Me.mCurColor))
                Else
                    RaiseEvent OnPanelChanged(ss, mCurMainColor, mCurColor)
                End If
            End If
' L0 is also the jump target for the click causes, which skip the panel check.
L0:
            m描画呼び出し原因 = 0
            Return True
        Catch etc As Exception
            MsgBox(etc.ToString)
            m描画呼び出し原因 = 0
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Snaps mCurMainColor to the grid without raising events, then colors and places the outline
    ''' around that color's cell. from_zzDrawMain is stored in m選択枠の設定原因, which lets the next
    ''' zzSetSizeDraw skip its paint.
    ''' </summary>
    Private Function zz選択枠をセット(ByRef from_zzDrawMain As Boolean) As Boolean
        Dim rCurColor As Integer
        rCurColor = CurMainColor()
        Dim rr As Integer
        Dim gg As Integer
        Dim bb As Integer
        gggbol = Ⅹ色RGB値(rCurColor, rr, gg, bb)
        Dim wakuC As System.Drawing.Color
        ' The outline color contrasts with the cell's green: yellow below 128, red from 128 up.
        If gg < 128 Then
            wakuC = Color.Yellow
        Else
            wakuC = Color.Red
        End If
        m枠.CurColor = wakuC
        m選択枠の設定原因 = from_zzDrawMain
        Dim iii As Integer
        Dim jjj As Integer
        Me.mCurMainColor = zzColorValGetSetXY(2, mCurMainColor, 0, 0, iii, jjj)
        Dim r特別なライン幅 As Integer
        ' Outline width is 1 when either cell side is under 7, else 2. With pitches 8 and 5 the
        ' outline is 10×7, starting one pixel up and left of the cell.
        r特別なライン幅 = IIf((Me.CellPichX < 7) Or (Me.CellPichY < 7), 1, 2)

        gggbol = m枠.aa_位置サイズ_Set(iii - 1, jjj - 1, CellPichX + 2, CellPichY + 2, r特別なライン幅)
        ' The outline is hidden while disabled.
        m枠.Visible = Me.Enabled
        Return True
    End Function

    ''' <summary>
    ''' Repaints the strips from the main color and the buttons and swatches from the current color,
    ''' moves the outline, and refreshes the box. With hdc 0 it opens and releases its own HDC on
    ''' the bitmap; zzDrawMain instead passes the HDC it already holds. Up状態 chooses between pressed
    ''' and unpressed buttons.
    ''' </summary>
    Private Function zzグラデ領域描画すぐに(ByRef hdc As Long, ByVal Up状態 As Boolean) As Boolean
        If mPCB Is Nothing Then Return False
        If mPCB.Image Is Nothing Then Return False
        Dim rr As Boolean = False
        Dim bbb As Boolean = False
        Dim g As System.Drawing.Graphics = Nothing
        Dim debugMode As Boolean = Not Me.Enabled
        Try
            ' hdc is ByRef and is set back to 0 after release, so the caller's variable does not
            ' keep a released handle.
            If hdc = 0 Then
                bbb = True
                g = System.Drawing.Graphics.FromImage(mPCB.Image)
                If g Is Nothing = False Then
                    hdc = CLng(g.GetHdc())
                End If
            End If
            If hdc Then

                Dim rBrushArray(0) As Integer
                Dim rCurRGB_MainColor As Integer
                Dim r全色枚数 As Integer
                Dim rグラデ色枚数 As Integer
                Dim iii As Integer

                rCurRGB_MainColor = CurMainColor()

                r全色枚数 = MainPich234 * MainPich234 * MainPich234
                ' Div for the gradation is 2 · MainPich234³ / GradationPich: 27 for MainPich234 3
                ' with step 2, and 54 or 18 for steps 1 and 3.
                rグラデ色枚数 = 2 * r全色枚数 / GradationPich
                ' The top strip varies all channels, the right one only red, the bottom one only
                ' green and the left one only blue.
                If ⅩColorGradationAryByColor("RGB", rCurRGB_MainColor, rグラデ色枚数, rBrushArray, r全色枚数) Then
                    For iii = 1 To r全色枚数
                        gggint = ⅩRectDraw(hdc, mRcGD上(iii), rBrushArray(iii), 0, 0, 0, 0, debugMode)
                    Next
                End If
                If ⅩColorGradationAryByColor("R", rCurRGB_MainColor, rグラデ色枚数, rBrushArray, r全色枚数) Then
                    For iii = 1 To r全色枚数
                        gggint = ⅩRectDraw(hdc, mRcGD右(iii), rBrushArray(iii), 0, 0, 0, 0, debugMode)
                    Next
                End If
                If ⅩColorGradationAryByColor("G", rCurRGB_MainColor, rグラデ色枚数, rBrushArray, r全色枚数) Then
                    For iii = 1 To r全色枚数
                        gggint = ⅩRectDraw(hdc, mRcGD下(iii), rBrushArray(iii), 0, 0, 0, 0, debugMode)
                    Next
                End If
                If ⅩColorGradationAryByColor("B", rCurRGB_MainColor, rグラデ色枚数, rBrushArray, r全色枚数) Then
                    For iii = 1 To r全色枚数
                        gggint = ⅩRectDraw(hdc, mRcGD左(iii), rBrushArray(iii), 0, 0, 0, 0, debugMode)
                    Next
                End If
                ' Buttons and swatches use the current color, so a strip pick changes them while
                ' the grid stays as it is.
                For 右下色 As Integer = 5 To 6
                    gggbol = zzBtnDraw(hdc, Up状態, 右下色, CurColor, debugMode)
                Next

                For 左上_4bou As Integer = 7 To 8
                    gggbol = ⅩRectDraw(hdc, mRects(左上_4bou), CurColor, 0, 0, 0, 0, debugMode)
                Next
                rr = True
            End If

            If bbb = True Then
                If g Is Nothing = False Then
                    If hdc Then
                        g.ReleaseHdc(CType(hdc, IntPtr))
                    End If
                    g.Flush()
                    g.Dispose()
                    hdc = 0
                End If
            End If

            ' Runs after the bitmap is released: it snaps the main color, moves the outline, and
            ' sets the skip flag for the next zzSetSizeDraw.
            gggbol = zz選択枠をセット(True)

            mPCB.Refresh()
            Return rr
        Catch ex As Exception
            If g Is Nothing = False Then
                If hdc Then
                    g.ReleaseHdc(CType(hdc, IntPtr))
                End If
                hdc = 0
            End If
            MsgBox(ex.Message)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Redraws one button in the bitmap right away and refreshes the box; used on press, before any
    ''' full paint.
    ''' </summary>
    Private Function zzBtnDrawInImageすぐに(ByVal Up状態 As Boolean, ByVal ボタンID As Integer) As Boolean
        If mPCB.Image Is Nothing Then Return False
        Dim bbb As Boolean = False
        Dim g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(mPCB.Image)
        If g Is Nothing = False Then
            Dim hdc As IntPtr = g.GetHdc()
            If hdc <> IntPtr.Zero Then
                bbb = zzBtnDraw(CLng(hdc), Up状態, ボタンID, CurColor, Not Me.Enabled)
                g.ReleaseHdc(hdc)
            End If
            g.Flush()
            g.Dispose()
        End If
        mPCB.Refresh()
        Return bbb
    End Function

    ''' <summary>
    ''' Fills button ボタンID with the color, or with its bitwise inverse when pressed, and frames it
    ''' in the inverse of that fill. The frame is left out in the lightened disabled look.
    ''' </summary>
    Private Function zzBtnDraw(ByVal hdc As Long, ByVal Up状態 As Boolean, ByVal ボタンID As Integer, ByVal MainColor As Integer, ByVal 色をぼかす As Boolean) As Boolean
        If hdc = 0 Then Return False
        ' Frame thickness is a twelfth of the shorter side, at least 1, so a 35×25 button gets 2.
        Dim kakudaiWD_Y As Integer = Math.Max(1, Math.Min(ⅩRect幅(mRects(ボタンID)), ⅩRect高(mRects(ボタンID))) \ 12)

        Dim thisColor As Integer = IIf(Up状態, MainColor, ⅩColorXOR(MainColor))
        Dim xor_thisColor As Integer = ⅩColorXOR(thisColor)

        gggbol = ⅩRectDraw(hdc, mRects(ボタンID), thisColor, 0, 0, 0, 0, 色をぼかす)
        If 色をぼかす = False Then
            gggbol = ⅩFrameDraw(hdc, mRects(ボタンID), xor_thisColor, kakudaiWD_Y, 0, 0, 0, 0, 色をぼかす)
        End If
        Return True
    End Function
    ''' <summary>
    ''' op 1 maps point RX, RY in the grid to its cell color, stores it in rwColor and returns it,
    ''' with the cell's top-left pixel in wdgX, wdgY. op 2 snaps rwColor to the nearest levels and
    ''' returns the result, with that cell's top-left pixel. Both depend on mRects(0) and
    ''' CellPichX/Y from the last full layout; any other op returns −1.
    ''' </summary>
    Private Function zzColorValGetSetXY(ByVal op As Integer, ByRef rwColor As Integer, ByVal RX As Integer, ByVal RY As Integer, ByRef wdgX As Integer, ByRef wdgY As Integer) As Integer
        Dim dddr As Integer
        Dim dddg As Integer
        Dim dddb As Integer
        Dim RR As Integer = RX - mRects(0).lll
        Dim GG As Integer = RY - mRects(0).ttt
        Dim PX As Integer = CellPichX
        Dim PY As Integer = CellPichY
        Dim MM As Integer
        Dim lev As Integer

        MM = MainPich234 * MainPich234
        ' Same level step as the grid paint in zzDrawMain, so both agree on the colors.
        Dim bri横k横j汎用加算 As Short = 255 / (MM - 1)
        Select Case op
            Case 1      '' 色値を生成、色値をもとに座標を取得
                ' Example with pitches 8 and 5, MainPich234 3 and grid origin (42, 32): point
                ' (142, 92) gives offsets 100 and 60. Green level is 100 mod 72 \ 8 = 3 and blue
                ' is 60 mod 45 \ 5 = 3, while the red block is 1 + 1 × 3 = 4. The result is
                ' RGB(128, 96, 96), with cell pixel (138, 92).
                lev = (RR Mod (MM * PX)) \ PX
                dddg = Ⅹ数値範囲Int(0, 255, lev * bri横k横j汎用加算)
                wdgX = mRects(0).lll + (RR \ PX) * PX
                wdgX = Ⅹ数値範囲Int(mRects(0).lll, mRects(0).rrr - PX, wdgX)
                lev = (GG Mod (MM * PY)) \ PY
                dddb = Ⅹ数値範囲Int(0, 255, lev * bri横k横j汎用加算)
                wdgY = mRects(0).ttt + (GG \ PY) * PY
                wdgY = Ⅹ数値範囲Int(mRects(0).ttt, mRects(0).bbb - PY, wdgY)
                lev = RR \ (MM * PX)
                Dim dddY As Integer
                dddY = GG \ (MM * PY)
                Dim d As Integer
                d = lev + dddY * MainPich234
                dddr = Ⅹ数値範囲Int(0, 255, d * bri横k横j汎用加算)
                rwColor = RGB(dddr, dddg, dddb)
                Return rwColor
            Case 2        '  色値を補正、座標を生成
                If Ⅹ色RGB値(rwColor, dddr, dddg, dddb) = False Then Return 0
                Dim p0 As Integer
                Dim cmp1 As Integer
                Dim cmp2 As Integer
                ' Levels are rounded to the nearest, half to even. 128 / 32 = 4 gives block column
                ' 1, row 1, and green and blue 96 / 32 = 3, so RGB(128, 96, 96) maps back to pixel
                ' (138, 92).
                p0 = dddr / (bri横k横j汎用加算)
                Dim pRow As Integer
                pRow = p0 \ MainPich234
                wdgX = MM * (p0 - pRow * MainPich234)
                wdgY = MM * pRow
                dddr = Ⅹ数値範囲Int(0, 255, bri横k横j汎用加算 * p0)
                cmp1 = dddg / bri横k横j汎用加算
                wdgX = wdgX + cmp1
                dddg = Ⅹ数値範囲Int(0, 255, bri横k横j汎用加算 * cmp1)
                cmp2 = dddb / bri横k横j汎用加算
                wdgY = wdgY + cmp2
                dddb = Ⅹ数値範囲Int(0, 255, bri横k横j汎用加算 * cmp2)
                wdgX = wdgX * PX
                wdgY = wdgY * PY
                ' Cell positions are kept inside the grid, so the outline stays on it.
                wdgX = Ⅹ数値範囲Int(mRects(0).lll, mRects(0).rrr - PX + 1, mRects(0).lll + wdgX)
                wdgY = Ⅹ数値範囲Int(mRects(0).ttt, mRects(0).bbb - PY + 1, mRects(0).ttt + wdgY)
                Return RGB(dddr, dddg, dddb)

        End Select
        Return -1
    End Function
    Private Function qqqqq(ByVal s As String) As Boolean
        Return True
    End Function
    ''' <summary>
    ''' Clamps dcheck into the range, accepting the bounds in either order: (2, 4, 7) gives 4, and
    ''' (10, 3, 0) gives 3.
    ''' </summary>
    Private Function Ⅹ数値範囲Int(ByVal dmin As Integer, ByVal dmax As Integer, ByVal dcheck As Integer) As Integer
        Dim rr As Integer
        Dim lmin As Integer
        Dim lmax As Integer
        If dmin < dmax Then
            lmin = dmin
            lmax = dmax
        Else
            lmin = dmax
            lmax = dmin
        End If

        rr = dcheck
        If rr > lmax Then rr = lmax
        If rr < lmin Then rr = lmin
        Return rr
    End Function
    ''' <summary>
    ''' Fills indices 1 to wグラデーション色配列IDX_1_to_max of a fresh array with a gradation through r中心色.
    ''' Entries before the middle darken, the middle entry is the center color, and later entries
    ''' brighten toward white. Only the channels named by letters in OpCodeRGB change, and each step
    ''' moves 1/Div of the way.
    ''' </summary>
    Private Function ⅩColorGradationAryByColor(ByVal OpCodeRGB As String, ByVal r中心色 As Integer, ByVal Div As Integer, ByRef wグラデーション色配列 As Integer(), ByVal wグラデーション色配列IDX_1_to_max As Integer) As Boolean
        ReDim wグラデーション色配列(wグラデーション色配列IDX_1_to_max)
        Dim r中心色R As Integer
        Dim r中心色G As Integer
        Dim r中心色B As Integer

        If Ⅹ色RGB値(r中心色, r中心色R, r中心色G, r中心色B) = False Then Return False

        ReDim wグラデーション色配列(wグラデーション色配列IDX_1_to_max)
        Dim vR As Integer
        Dim vG As Integer
        Dim vB As Integer
        Dim LevG As Integer
        Dim LevN As Integer
        Dim IsLevP As Boolean
        Dim LevGmp As Single
        Dim LevGmm As Single
        Dim bR As Boolean
        Dim bG As Boolean
        Dim bB As Boolean
        Dim bLoopLimit As Integer
        ' With 27 entries the center is entry 13; entries 1 to 12 darken and entries 14 to 27
        ' brighten.
        bLoopLimit = wグラデーション色配列IDX_1_to_max \ 2

        bR = (InStr(OpCodeRGB, "R") > 0)
        bG = (InStr(OpCodeRGB, "G") > 0)
        bB = (InStr(OpCodeRGB, "B") > 0)


        For LevG = 1 To wグラデーション色配列IDX_1_to_max
            IsLevP = LevG <= bLoopLimit
            LevN = IIf(IsLevP, bLoopLimit - LevG, LevG - bLoopLimit)

            LevGmp = LevN / Div
            LevGmm = 1 - LevGmp

            If bR = True Then
                ' For center red 128 and Div 27, entry 1 gives 128 × 15/27 ≈ 71, entry 14 gives
                ' 128 + 127/27 ≈ 133, and entry 27 gives 128 + 127 × 14/27 ≈ 194.
                vR = Ⅹ数値範囲Int(0, 255, IIf(IsLevP, r中心色R * LevGmm, r中心色R + ((255 - r中心色R) * LevGmp)))
            Else
                vR = r中心色R
            End If
            If bG = True Then
                vG = Ⅹ数値範囲Int(0, 255, IIf(IsLevP, r中心色G * LevGmm, r中心色G + ((255 - r中心色G) * LevGmp)))
            Else
                vG = r中心色G
            End If
            If bB = True Then
                vB = Ⅹ数値範囲Int(0, 255, IIf(IsLevP, r中心色B * LevGmm, r中心色B + ((255 - r中心色B) * LevGmp)))
            Else
                vB = r中心色B
            End If

            wグラデーション色配列(LevG) = RGB(vR, vG, vB)
        Next

        Return True
    End Function
    Private Function ⅩColor_to_INT(ByVal Color構造体 As System.Drawing.Color) As Integer
        Return (System.Drawing.ColorTranslator.ToOle(Color構造体))
    End Function
    Private Function ⅩColor_from_INT(ByVal 色 As Integer) As System.Drawing.Color
        Return (ColorTranslator.FromOle(色))
    End Function
    Private Function ⅩColor構造体_to_色値(ByVal Color構造体 As System.Drawing.Color) As Integer
        Return (ColorTranslator.ToOle(Color構造体))
    End Function
    Private Function ⅩColor構造体_from_色値(ByVal 色 As Integer) As System.Drawing.Color
        Return (ColorTranslator.FromOle(色))
    End Function
    ''' <summary>
    ''' Maps a code from Integer.MinValue to Integer.MinValue + 24 onto system color index 0 to 24
    ''' and asks GetSysColor for its value: −2147483624 gives index 24.
    ''' </summary>
    Private Function Ⅹ色システム色をLong値に変換(ByVal SysColorIndex As Integer) As Integer
        Return (GetSysColor(Ⅹ数値範囲Int(0, 24, Math.Abs(Integer.MinValue - SysColorIndex))))
    End Function
    ''' <summary>
    ''' Inverts all 24 color bits, so &amp;HC0C0C0 becomes &amp;H3F3F3F.
    ''' </summary>
    Private Function ⅩColorXOR(ByVal rColor As Integer) As Integer
        Dim ll As Integer
        ll = Ⅹ色LONG値(rColor)
        Return (Ⅹ数値範囲Int(0, 16777215, &HFFFFFF& Xor ll))
    End Function
    ''' <summary>
    ''' Plain colors pass through; negative codes are first clamped to the system color range and
    ''' then resolved.
    ''' </summary>
    Private Function Ⅹ色LONG値(ByVal ColorValOrIndex As Integer) As Integer
        Dim ll As Integer
        ll = Ⅹ色の値の検査修正値(ColorValOrIndex)
        If ll >= 0 And ll <= 16777215 Then Return (ll) Else Return (Ⅹ色システム色をLong値に変換(ll))
    End Function
    ''' <summary>
    ''' Splits a color into channels as RGB() packs them, red in the low byte; the result is always
    ''' True.
    ''' </summary>
    Private Function Ⅹ色RGB値(ByVal ColorValOrIndex As Integer, ByRef wRR As Integer, ByRef wGG As Integer, ByRef wBB As Integer) As Boolean
        Dim lColor As Integer = Ⅹ色LONG値(ColorValOrIndex)
        wBB = (lColor And &HFF0000) \ 65536
        wGG = (lColor And &HFF00) \ &H100
        wRR = lColor And &HFF

        Return (True)

    End Function
    ''' <summary>
    ''' Colors above &amp;HFFFFFF are capped. Negative values are clamped to Integer.MinValue + 24
    ''' or below, the codes that Ⅹ色システム色をLong値に変換 resolves, so −1 ends up as index 24.
    ''' </summary>
    Private Function Ⅹ色の値の検査修正値(ByVal ColorValOrIndex As Integer) As Integer
        If ColorValOrIndex < 0 Then
            If ColorValOrIndex > -2147483624 Then                    'Color Index  1
                Return (-2147483624)
            ElseIf ColorValOrIndex < Integer.MinValue Then
                Return (Integer.MinValue)
            Else
                Return ColorValOrIndex
            End If
        Else
            If ColorValOrIndex > &HFFFFFF Then                    'Win Color   &HFFFFFF
                Return (&HFFFFFF)
            Else
                Return ColorValOrIndex
            End If
        End If
    End Function
    ''' <summary>
    ''' Disabled look: each channel moves halfway to 255 with integer division, so 0 becomes 127 and
    ''' 100 becomes 177.
    ''' </summary>
    Private Function Ⅹ色をぼかすOnEnabledOff(ByVal rEnabled As Boolean, ByVal ColorValOrIndex As Integer) As Integer
        If rEnabled Then
            Return (Ⅹ色LONG値(ColorValOrIndex))
        End If
        Dim rr As Integer
        Dim gg As Integer
        Dim bb As Integer
        gggint = CInt(Ⅹ色RGB値(ColorValOrIndex, rr, gg, bb))
        Ⅹ色をぼかすOnEnabledOff = (RGB(rr + (255 - rr) \ 2, gg + (255 - gg) \ 2, bb + (255 - bb) \ 2))
    End Function
    ''' <summary>
    ''' Draws a frame LineWD pixels thick inward from rc, or from the explicit rectangle when all
    ''' four of its values are valid. The thickness is capped at half the shorter side, and the
    ''' result is that of the last FrameRect call.
    ''' </summary>
    Private Function ⅩFrameDraw(ByVal hdc As Long, ByRef rc As RECT, ByVal Color As Integer, ByVal LineWD As Integer, ByVal 枠の内包rect左 As Integer, ByVal 枠の内包rect上 As Integer, ByVal 枠の内包rect幅 As Integer, ByVal 枠の内包rect高 As Integer, ByVal 色をぼかす_Enabled_Off As Boolean) As Boolean
        If hdc = 0 Then Return False
        If LineWD < 1 Then Return False

        Dim rr As Boolean = False
        Dim hBrushPre As Integer = 0
        Dim rBrush123 As Integer = 0
        Dim color2 As Integer = 0
        Dim r転送Rect As RECT

        Try
            If ⅩRectCopyOrMake(r転送Rect, rc, 枠の内包rect左, 枠の内包rect上, 枠の内包rect幅, 枠の内包rect高) = False Then Return False
            If 色をぼかす_Enabled_Off Then
                color2 = Ⅹ色をぼかすOnEnabledOff(False, Color)           ' 色をぼかす
            Else
                color2 = Color
            End If

            rBrush123 = CreateSolidBrush(Ⅹ色LONG値(color2))

            If rBrush123 Then
                hBrushPre = SelectObject(hdc, rBrush123)
                If hBrushPre Then
                    ' 枠が大きい座標限界を超えた場合、超えた辺を描く
                    Dim ST_WDH As Integer
                    Dim ST_HTV As Integer
                    ST_WDH = ⅩRect幅(r転送Rect)
                    ST_HTV = ⅩRect高(r転送Rect)

                    Dim wL As Integer
                    wL = Math.Min(Math.Min(ST_WDH, ST_HTV) \ 2, LineWD)

                    ' Each pass draws a one-pixel frame and then shrinks the rectangle by one
                    ' pixel on every side.
                    For rrA As Integer = 0 To wL - 1
                        rr = (FrameRect(hdc, r転送Rect, rBrush123) <> 0)
                        gggint = InflateRect(r転送Rect, -1, -1)
                    Next


                    gggint = SelectObject(hdc, hBrushPre)           ' もとに戻す
                    hBrushPre = 0
                End If
                gggint = DeleteObject(rBrush123): rBrush123 = 0      ' 解放
            End If
        Catch ex As Exception
            If hBrushPre Then gggint = SelectObject(hdc, hBrushPre)           ' もとに戻す
            If rBrush123 Then gggint = DeleteObject(rBrush123)      ' 解放
        End Try
        Return (rr)
    End Function
    Private Function ⅩRect幅(ByRef rc As RECT) As Integer
        Return (rc.rrr - rc.lll)
    End Function
    Private Function ⅩRect高(ByRef rc As RECT) As Integer
        Return (rc.bbb - rc.ttt)
    End Function
    ''' <summary>
    ''' Half-open test: the left and top edges are inside, the right and bottom edges outside.
    ''' </summary>
    Private Function ⅩRect内にXY座標がある(ByVal X As Integer, ByVal Y As Integer, ByRef rc As RECT) As Boolean
        Return (X >= rc.lll And X < rc.rrr And Y >= rc.ttt And Y < rc.bbb)
    End Function


    ''' <summary>
    ''' Uses the explicit rectangle only when left and top are not negative and both sizes are
    ''' positive; otherwise it copies rc. Returns whether the result is non-empty, so drawing with a
    ''' zero rc fails.
    ''' </summary>
    Private Function ⅩRectCopyOrMake(ByRef wRect As RECT, ByRef rc As RECT, ByVal left As Integer, ByVal top As Integer, ByVal wd As Integer, ByVal ht As Integer) As Boolean
        gggint = SetRectEmpty(wRect)
        If left >= 0 And top >= 0 And wd > 0 And ht > 0 Then
            Dim Right As Integer
            Dim bottom As Integer
            Right = left + wd
            bottom = top + ht
            If Right > left And bottom > top Then
                gggint = SetRect(wRect, left, top, Right, bottom)
            End If
        Else
            gggint = CopyRect(wRect, rc)
        End If
        Return (IsRectEmpty(wRect) = 0)
    End Function
    ''' <summary>
    ''' Fills rc, or the explicit rectangle, with color, lightened when 色をぼかす_Enabled_Off is set;
    ''' returns whether FillRect succeeded.
    ''' </summary>
    Private Function ⅩRectDraw(ByVal hdc As Long, ByRef rc As RECT, ByVal color As Integer, ByVal left As Integer, ByVal top As Integer, ByVal wd As Integer, ByVal ht As Integer, ByVal 色をぼかす_Enabled_Off As Boolean) As Boolean
        If hdc = 0 Then Return False

        Dim rr As Boolean = False
        Dim rBrush123 As Integer = 0
        Dim color2 As Integer = 0
        Dim r回り枠外計算用rect As RECT


        Try
            If ⅩRectCopyOrMake(r回り枠外計算用rect, rc, left, top, wd, ht) = False Then Return False
            If 色をぼかす_Enabled_Off Then
                color2 = Ⅹ色をぼかすOnEnabledOff(False, color)
            Else
                color2 = color
            End If

            rBrush123 = CreateSolidBrush(Ⅹ色LONG値(color2))
            If rBrush123 Then
                rr = (FillRect(hdc, r回り枠外計算用rect, rBrush123) <> 0)
                gggint = DeleteObject(rBrush123)      ' 解放

            End If
            rBrush123 = Nothing
        Catch ex As Exception
            If rBrush123 Then gggint = DeleteObject(rBrush123)      ' 解放
            qqqqq("ERROR  in  ⅩRectDraw()")
        End Try
        Return rr
    End Function
    ''' <summary>
    ''' Outline made of four Labels laid over a parent control, one for each side. As separate child
    ''' controls, they can move over the picker's bitmap without the bitmap being repainted.
    ''' </summary>
    Private Class my五clsWakuwaku
        Private Const cOutSizeMin As Integer = 10
        Private Const cOutSizeMax As Integer = 4000
        Private Const cLineSizeMin As Integer = 2
        Private Const cLineSizeMax As Integer = 1000
        ''' <summary>
        ''' 0 is the top bar, 1 the right, 2 the bottom and 3 the left; either all four exist or
        ''' none does.
        ''' </summary>
        Private mBar(3) As Label
        Private mColor As Color = Color.Blue
        Private mLineWD As Integer = 3
        Private mWidth As Integer = 100
        Private mHeight As Integer = 100
        Private mLeft As Integer = 100
        Private mTop As Integer = 100
        ''' <summary>
        ''' Creates the four Labels once; a second call returns False and keeps the existing ones.
        ''' </summary>
        Friend Function aa_Make(ByVal rParent As Control, ByVal rLineWD As Integer, ByVal rLineColor As System.Drawing.Color) As Boolean
            If mBar(0) IsNot Nothing Then Return False

            Dim rtc As Boolean
            rtc = zzNewLabelMake(rParent, mBar(0), rLineColor)
            rtc = zzNewLabelMake(rParent, mBar(1), rLineColor)
            rtc = zzNewLabelMake(rParent, mBar(2), rLineColor)
            rtc = zzNewLabelMake(rParent, mBar(3), rLineColor)
            LineWidth = rLineWD
            CurColor = rLineColor

            Return True
        End Function
        Friend Function aa_Delete() As Boolean
            If mBar(0) Is Nothing Then Return False

            mBar(0).Dispose()
            mBar(0) = Nothing
            mBar(1).Dispose()
            mBar(1) = Nothing
            mBar(2).Dispose()
            mBar(2) = Nothing
            mBar(3).Dispose()
            mBar(3) = Nothing

            Return True
        End Function
        Private Function zzNewLabelMake(ByVal rParent As Control, ByRef lbl As Label, ByVal rLineColor As Color) As Boolean
            lbl = New Label
            With lbl
                .BorderStyle = System.Windows.Forms.BorderStyle.None
                .SetBounds(0, 0, 30, 30)
                .Text = ""
                .BackColor = rLineColor
                .AutoSize = False
                .Parent = rParent
            End With
            Return True
        End Function
        Friend Function aa_BringToFront() As Boolean
            If mBar(3) Is Nothing Then Return False
            For iii As Integer = 0 To 3
                mBar(iii).BringToFront()
            Next
            Return True
        End Function
        ''' <summary>
        ''' Places the four bars around the rectangle 左, 上, 幅, 高, where a zero argument keeps the
        ''' current value read back from the bars. A line width under 1, or over half of either
        ''' side, falls back to LineWidth.
        ''' </summary>
        Friend Function aa_位置サイズ_Set(ByVal 左 As Integer, ByVal 上 As Integer, ByVal 幅 As Integer, ByVal 高 As Integer, ByVal r特別なライン幅 As Integer) As Boolean
            If mBar(3) Is Nothing Then Return False
            Dim L_0 As Integer
            Dim L_1 As Integer
            Dim L_2 As Integer
            Dim L_3 As Integer

            Dim T_0 As Integer
            Dim T_1 As Integer
            Dim T_2 As Integer
            Dim T_3 As Integer

            Dim lw As Integer
            lw = r特別なライン幅
            If r特別なライン幅 < 1 Or r特別なライン幅 > (幅 \ 2) Or r特別なライン幅 > (高 \ 2) Then lw = mLineWD

            Dim r新L As Integer = IIf(左 = 0, Me.Left, 左)
            Dim r新T As Integer = IIf(上 = 0, Me.Top, 上)
            Dim r新W As Integer = IIf(幅 = 0, Me.Width, 幅)
            Dim r新H As Integer = IIf(高 = 0, Me.Height, 高)
            L_0 = r新L
            L_3 = r新L + r新W
            L_1 = L_0 + lw
            L_2 = L_3 - lw

            T_0 = r新T
            T_3 = r新T + r新H
            T_1 = T_0 + lw
            T_2 = T_3 - lw

            ' The top and bottom bars span the full width and the left and right bars the full
            ' height, overlapping at the corners.
            mBar(0).SetBounds(L_0, T_0, r新W, lw)
            mBar(1).SetBounds(L_2, T_0, lw, r新H)
            mBar(2).SetBounds(L_0, T_2, r新W, lw)
            mBar(3).SetBounds(L_0, T_0, lw, r新H)

            Return True
        End Function
        Friend Function aa_位置サイズ_Get(ByRef 左 As Integer, ByRef 上 As Integer, ByRef 幅 As Integer, ByRef 高 As Integer) As Boolean
            If mBar(3) Is Nothing Then Return False

            左 = mBar(0).Left
            上 = mBar(0).Top
            幅 = mBar(0).Width
            高 = mBar(1).Height
            Return True
        End Function
        ''' <summary>
        ''' Position and size are read back from the bars: left, top and width from the top bar, and
        ''' height from the right bar.
        ''' </summary>
        Friend ReadOnly Property Left As Integer
            Get
                Return mBar(0).Left
            End Get
        End Property
        Friend ReadOnly Property Top As Integer
            Get
                Return mBar(0).Top
            End Get
        End Property
        Friend ReadOnly Property Width As Integer
            Get
                Return mBar(0).Width
            End Get
        End Property
        Friend ReadOnly Property Height As Integer
            Get
                Return mBar(1).Height
            End Get
        End Property
        Friend Property Visible As Boolean
            Get
                If mBar(3) IsNot Nothing Then
                    Return mBar(3).Visible
                Else
                    Return False
                End If

            End Get
            Set(value As Boolean)
                If mBar(3) IsNot Nothing Then
                    For iii As Integer = 0 To 3
                        mBar(iii).Visible = value
                    Next
                End If
            End Set
        End Property
        ''' <summary>
        ''' Clamped to 2 to 1000; used only as the fallback width in aa_位置サイズ_Set.
        ''' </summary>
        Friend Property LineWidth As Integer
            Get
                Return mLineWD
            End Get
            Set(ByVal value As Integer)
                mLineWD = Math.Max(cLineSizeMin, Math.Min(cLineSizeMax, value))
            End Set
        End Property
        ''' <summary>
        ''' Applied to all four bars when they exist; otherwise only stored.
        ''' </summary>
        Friend Property CurColor As Color
            Get
                Return mColor
            End Get
            Set(ByVal value As Color)
                mColor = value
                If mBar(3) IsNot Nothing Then
                    For iii As Integer = 0 To 3
                        mBar(iii).BackColor = mColor
                    Next
                End If
            End Set
        End Property
    End Class

End Class
