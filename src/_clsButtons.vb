' Draws a grid of push buttons onto the bitmap of one PictureBox and turns mouse, drag-and-drop
' and in-place editing on it into events for the host. Make fixes the grid size and allocates the
' cell array mDT. PostSizeChange computes every cell rectangle, recreates the image and rescales
' the font. Draw paints one cell or all of them from mDT and the shared colors. Cells either
' spring back after a click, raising BtnClick on release, or stay down in static mode, optionally
' one at a time. PropartysRW saves the font, shared colors and per-cell colors to a
' colon-separated string and reads them back.
Imports System.Math

Public Class 五clsButtons
    ''' <summary>
    ''' Index arguments are 1-based cell numbers; mPct_MouseUp also raises BtnClick with Index 0 and
    ''' vbCrLf as text for a plain right click, a value no cell produces.
    ''' </summary>
    Public Event BtnClick(ByVal Index As Int32, ByVal BtnText As String)
    Public Event StaticStateChanged(ByVal Index As Int32, ByVal BtnText As String, ByVal UpFalse_DownTrue As Boolean, ByVal OnColorChgFromDlg As Boolean)
    Public Event StaticBtnClickInDownState(ByVal Index As Int32, ByVal BtnText As String)
    Public Event ReSizeEnd(ByVal Left As Int32, ByVal Top As Int32, ByVal Width As Int32, ByVal Height As Int32)
    Public Event VibleChanged(ByVal NewVisible As Boolean)
    Public Event EnabledChanged(ByVal NewEnabled As Boolean)
    Public Event CellVisibleChanged(ByVal VisiblesStr As String)
    Public Event CellVisibleByIndexChanged(ByVal Index As Int32, ByVal NewVisible As Boolean)
    Public Event CellEnabledChanged(ByVal EnabledsStr As String)
    Public Event CellEnabledByIndexChanged(ByVal Index As Int32, ByVal NewEnabled As Boolean)
    Public Event CellTextByIndexChanged(ByVal Index As Int32, ByVal NewText As String)
    ''' <summary>
    ''' Raised ByRef with the in-place TextBox each time it opens and each time its IME mode
    ''' changes.
    ''' </summary>
    Public Event IMEmodeColorを設定してください(ByRef wTextBox As TextBox)
    Public Event セルカスタムカラーを設定してください(ByVal Index As Int32)
    Public Event ユーザー定義ボタンの選択がマウス異動で変更されました(ByVal rUserCont As Control, ByVal rText As String)
    ''' <summary>
    ''' The host must set the ByRef flag to True before a right click may open the in-place editor;
    ''' if it stays False the editor is hidden and the click ends.
    ''' </summary>
    Public Event ユーザー定義ボタンの設定mTipTextを表示してよろしいですか(ByRef wVisibleOK As Boolean)
    Private WithEvents mPct As System.Windows.Forms.PictureBox = Nothing

    ''' <summary>
    ''' Number of cells, columns times rows; valid cell indices run from 1 to mDTmax throughout the
    ''' class.
    ''' </summary>
    Private mDTmax As Int32 = 0
    ''' <summary>
    ''' One cell: text, rectangle in picture-box pixels, pressed flag and four custom colors as OLE
    ''' integers (UB up back, UF up fore, DB down back, DF down fore); UB = -1 means the cell is
    ''' drawn with the shared colors mUP背, mUP字, mDN背 and mDN字.
    ''' </summary>
    Private Structure btndt
        Public text As String   '//ボタン内テキスト
        Public rcag As Rectangle  'ボタン外形位置とサイズ
        Public updn As Boolean 'ボタンアップ状態trueはダウン状態
        Public CellEnabled As Boolean
        Public CellVisible As Boolean
        Public UB As Int32
        Public UF As Int32
        Public DB As Int32
        Public DF As Int32
    End Structure '//シェイプ構造体
    ''' <summary>
    ''' Make redimensions this array to 0..mDTmax; element 0 is never used as a cell.
    ''' </summary>
    Private mDT(mDTmax) As btndt
    ''' <summary>
    ''' Painted size of the whole grid, which leaves out the gap after the last column and the last
    ''' row.
    ''' </summary>
    Private mAllWD As Int32, mAllHT As Int32
    ''' <summary>
    ''' Column count and row count, set by Make through Ⅹ数値範囲Int with bounds 1 and 50.
    ''' </summary>
    Private mKOX As Int32, mKOY As Int32


    ''' <summary>
    ''' AllButtonText writes this separator in front of every cell text, and its setter needs at
    ''' least one of them.
    ''' </summary>
    Public Const CutStr = "|,.|"
    ''' <summary>
    ''' Upper limit for text typed, dropped or assigned through CellButtonText, and MaxLength of the
    ''' in-place editor.
    ''' </summary>
    Public Const cボタンテキストMax = 260

    Private WithEvents mTipText As System.Windows.Forms.TextBox = Nothing
    Private WithEvents mbtnOK As System.Windows.Forms.Button = Nothing
    Private mTipStr As String = ""
    ''' <summary>
    ''' mTipIndex is the cell the in-place editor is changing, 0 when none; mTipStr holds the edited
    ''' text with CRLF replaced by "~".
    ''' </summary>
    Private mTipIndex As Int32 = 0
    Private mLblCurText As System.Windows.Forms.Label

    ''' <summary>
    ''' Text last shown in the hover label, compared in mPct_MouseMove so the label and its event
    ''' change only when the hovered text differs.
    ''' </summary>
    Private mLblCurTextStr As String = ""

    Private mUpdn0_Stac1 As Int32 = 0 '0は通常ボタン、1はスタティック型
    Private mDrawEnable As Boolean = True
    Private mBtnTipTextUse As Boolean = False
    ''' <summary>
    ''' mSpaSize is the gap as a fraction of the smaller cell side; mSpaSizeCurXY is the gap in
    ''' pixels from the last layout, added back whenever the current size is requested again.
    ''' </summary>
    Private mSpaSize As Single = 0.1
    Private mSpaSizeCurXY As Int32 = 10
    Private mDoTrimText As Boolean = False
    Private mButtonPushOnlyOneSelect As Boolean = True
    ''' <summary>
    ''' Shared colors, stored as OLE integers as produced by ColorTranslator.ToOle.
    ''' </summary>
    Private mUP背 As Int32 = &HC0C0C0
    Private mUP字 As Int32 = 0
    Private mDN背 As Int32 = &HC0C0C0
    Private mDN字 As Int32 = 0
    Private mFrameColor As Int32 = 0
    Private mCellColorSetEnabled As Boolean = False
    Private mEnabled As Boolean = True


    Private mFontSizePercent As Int32 = 80     '//フォントサイズ倍率
    Private mTextVposOffSetPercent As Int32 = 8  '//テキスト描画位置オフセット パ－セント　短かめ枠の場合
    ''' <summary>
    ''' Cell pressed by the current left button, 0 when none; in static mode it also marks the cell
    ''' last turned on.
    ''' </summary>
    Private mCurBtn As Int32 = 0
    ''' <summary>
    ''' True only while the mouse handlers write ButtonPushUpDown, so the setter still redraws and
    ''' raises StaticStateChanged although updn was already changed.
    ''' </summary>
    Private mIsMoseEvent As Boolean = False
    Private WithEvents ooDlgFontColor As 四frmDlgBtnsFontColor

    ''' <summary>
    ''' Open0_Save1 = 0 loads settings from dstr and returns ""; any other value ignores dstr and
    ''' returns the saved string; an exception shows a message box and returns "".
    ''' </summary>
    Friend Function PropartysRW(ByVal Open0_Save1 As Int32, ByVal dstr As String) As String
        Try
            Dim rtnStr As String = ""
            Dim wstr As String
            If Open0_Save1 = 0 Then

                Dim wCell As Int32, wPartCount As Int32
                Dim wvalues() As String = {""}
                ' Load format: "name:sizeIndex:bold:UB:UF:DB:DF:" followed by one
                ' "cell*UB*UF*DB*DF*" or "cell*◇*" record per colon field; a count below 7 returns
                ' "" before anything changes.
                Dim wCount As Int32 : wCount = Ⅹ文をカットして配列にする(dstr, ":", wvalues, False)
                If wCount < 7 Then
                    Return rtnStr
                End If
                ' Fields 1 to 7 go through the same handler the color dialog raises, which sets
                ' the shared colors, the font and redraws.
                ooDlgColorFont_フォント名とサイズと色を設定してください(wvalues(1), Val(wvalues(2)), CBool(wvalues(3)), Val(wvalues(4)), Val(wvalues(5)), Val(wvalues(6)), Val(wvalues(7)))
                ' Every cell is reset to the shared colors first; CellColorExGetSet ignores the
                ' call while mCellColorSetEnabled is False, so this reset acts only when per-cell
                ' colors are already on.
                For sIndex = 1 To mDTmax
                    gggint = CellColorExGetSet(1, sIndex, -1, -1, -1, -1, False)
                Next
                Dim wParts() As String = {""}
                For sIndex = 8 To wCount
                    wPartCount = Ⅹ文をカットして配列にする(wvalues(sIndex), "*", wParts, False)
                    ' A five-part record gives explicit colors for one cell and turns per-cell
                    ' colors on, so the CellColorExGetSet gate passes for it and for later
                    ' records.
                    If wPartCount = 5 Then
                        wCell = Val(wParts(1))
                        If wCell > 0 And wCell <= mDTmax Then
                            mCellColorSetEnabled = True
                            gggint = CellColorExGetSet(1, wCell, Val(wParts(2)), Val(wParts(3)), Val(wParts(4)), Val(wParts(5)), False)
                        End If
                    ElseIf sIndex > 8 And wPartCount = 2 Then
                        wCell = Val(wParts(1))
                        If wCell > 1 And wCell <= mDTmax Then
                            gggint = CellColorExGetSet(1, wCell, mDT(1).UB, mDT(1).UF, mDT(1).DB, mDT(1).DF, False)
                        End If
                    End If
                Next
            Else
                Dim sFontName As String = "", sFontSizeIdx_0_4 As Int32, sFontBold As Boolean, sBackColorUP As Int32, sForeColorUP As Int32, sBackColorDN As Int32, sForeColorDN As Int32
                ooDlgColorFont_フォント名とサイズと色のデーターをください(sFontName, sFontSizeIdx_0_4, sFontBold, sBackColorUP, sForeColorUP, sBackColorDN, sForeColorDN)
                ' The seven header fields are written in the same order the load path reads them.
                rtnStr = sFontName & ":" & sFontSizeIdx_0_4 & ":" & sFontBold & ":" & sBackColorUP & ":" & sForeColorUP & ":" & sBackColorDN & ":" & sForeColorDN & ":"
                For cIdx = 1 To mDTmax
                    With mDT(cIdx)
                        ' Only cells with custom colors are written; cells on the shared colors
                        ' produce no record.
                        If .UB <> -1 Then
                            If cIdx = 1 Then
                                wstr = cIdx & "*" & .UB & "*" & .UF & "*" & .DB & "*" & .DF & "*"
                            ElseIf mDT(1).UB = mDT(cIdx).UB And mDT(1).UF = mDT(cIdx).UF And mDT(1).DB = mDT(cIdx).DB And mDT(1).DF = mDT(cIdx).DF Then
                                wstr = cIdx & "*◇*"
                            Else
                                wstr = cIdx & "*" & .UB & "*" & .UF & "*" & .DB & "*" & .DF & "*"
                            End If
                            rtnStr = rtnStr & wstr & ":"
                        End If
                    End With
                Next
            End If
            Return rtnStr
        Catch ex As Exception
            MsgBox("ERROR in PropartysRW()" & vbCrLf & ex.ToString)
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Builds a grid of rXko columns by rYko rows inside rParentCont, with every cell enabled,
    ''' visible, up and on the shared colors. rUpdn0_Stac1 = 0 gives spring-back buttons and any
    ''' other value static ones. Returns False when there is no picture box or parent, otherwise the
    ''' result of PostSizeChange.
    ''' </summary>
    Friend Function Make(ByVal rParentCont As Control, ByVal rUseTipText As Boolean, ByVal rUpdn0_Stac1 As Int32, ByVal rLeft As Int32, ByVal rTop As Int32, ByVal rAllWD As Int32, ByVal rAllHT As Int32, ByVal rXko As Int32, ByVal rYko As Int32, ByVal rSpaSize As Single, Optional ByVal rTexts As String = "", Optional ByVal rFontSizePercent As Int32 = 50) As Boolean
        If mPct Is Nothing Then Return False
        If rParentCont Is Nothing Then Return False
        ' mDrawEnable stays False after Make, so neither the SpaceHilitu assignment nor the resize
        ' at the end paints; painting starts once the host sets DrawEnable to True and a Draw
        ' follows.
        mDrawEnable = False
        mPct.Parent = rParentCont
        mUpdn0_Stac1 = IIf(rUpdn0_Stac1 = 0, 0, 1)
        mKOX = Ⅹ数値範囲Int(1, 50, rXko)
        mKOY = Ⅹ数値範囲Int(1, 50, rYko)
        ' With drawing off, the SpaceHilitu setter only stores the gap fraction; the layout that
        ' uses it comes from PostSizeChange at the end.
        SpaceHilitu = rSpaSize
        mDTmax = mKOX * mKOY
        ReDim mDT(mDTmax)
        For cIdx = 1 To mDTmax
            With mDT(cIdx)
                .CellEnabled = True
                .CellVisible = True
                .updn = False
                .UB = -1
                .UF = -1
                .DB = -1
                .DF = -1
            End With
        Next
        ' With the default "" no separator is found, so all cell texts stay empty.
        AllButtonText = rTexts
        Enabled = True
        Visible = True
        ' Overrides the default of 80 through Ⅹ数値範囲Int with bounds 30 and 70.
        mFontSizePercent = Ⅹ数値範囲Int(30, 70, rFontSizePercent)
        With mLblCurText
            .AutoSize = False
            .BorderStyle = BorderStyle.Fixed3D
            .BackColor = Color.MidnightBlue
            .ForeColor = Color.White
            .Visible = False
            .TextAlign = ContentAlignment.MiddleLeft
            .AutoEllipsis = True
        End With
        ' The editor and its OK button exist only when rUseTipText is True, so every later use
        ' checks mTipText for Nothing; the button is placed on the parent control and can
        ' therefore sit outside the grid.
        If rUseTipText Then
            mTipText = New System.Windows.Forms.TextBox
            With mTipText
                .Parent = mPct
                .Visible = False
                .MaxLength = cボタンテキストMax
                .ImeMode = Windows.Forms.ImeMode.Off
                .WordWrap = False
                .HideSelection = False
                .Multiline = True
            End With
            mbtnOK = New System.Windows.Forms.Button
            With mbtnOK
                .Text = "OK"
                .Parent = mPct.Parent
                .Visible = False
                .AutoEllipsis = True
            End With
        End If
        Return PostSizeChange(rLeft, rTop, rAllWD, rAllHT)
    End Function
    ''' <summary>
    ''' Moves the grid and keeps its size: adding mSpaSizeCurXY back undoes the gap subtraction in
    ''' PostSizeChange, so the same cell sizes come out.
    ''' </summary>
    Friend Function PostChange(ByVal rLeft As Int32, ByVal rTop As Int32) As Boolean
        Return PostSizeChange(rLeft, rTop, mAllWD + mSpaSizeCurXY, mAllHT + mSpaSizeCurXY)
    End Function
    Friend Function SizeChange(ByVal rWidth As Int32, ByVal rHeight As Int32) As Boolean
        Return PostSizeChange(mPct.Left, mPct.Top, rWidth, rHeight)
    End Function
    ''' <summary>
    ''' Lays the cells out row by row and recreates the image. For example, a 400 by 100 request on
    ''' 4 columns and 2 rows with SpaceHilitu 0.1 gives cells spaced 100 by 50 and a 5-pixel gap, so
    ''' each cell is 95 by 45 and the grid is 395 by 95. Returns False if the image cannot be
    ''' created.
    ''' </summary>
    Friend Function PostSizeChange(ByVal rLeft As Int32, ByVal rTop As Int32, ByVal rAllWD As Int32, ByVal rAllHT As Int32) As Boolean
        Dim wWidth As Int32 = Ⅹ数値範囲Int(10, 4000, rAllWD)
        Dim w1W As Int32 = Ⅹ数値範囲Int(10, 1000, wWidth \ mKOX)
        Dim wHeight As Int32 = Ⅹ数値範囲Int(10, 2000, rAllHT)
        Dim w1H As Int32 = Ⅹ数値範囲Int(10, 500, wHeight \ mKOY)
        ' The gap comes from the smaller cell side so that it is the same in both directions.
        Dim wSpa As Int32 = min(w1W, w1H) * mSpaSize
        For cIdx = 1 To mDTmax
            Dim bIdx As Int32 = cIdx - 1
            ' Row-major numbering: cell 6 on 4 columns has bIdx 5, row 5 \ 4 = 1 and column 5 - 4
            ' = 1, giving X 100 and Y 50 in the example above.
            Dim iBV As Int32 = bIdx \ mKOX, iBH As Int32 = bIdx - (iBV * mKOX)
            With mDT(cIdx).rcag
                .X = iBH * w1W
                .Y = iBV * w1H
                .Width = w1W - wSpa
                .Height = w1H - wSpa
            End With
        Next
        ' Each cell keeps its gap on the right and bottom; the overall size drops the last one.
        mAllWD = mKOX * w1W - wSpa
        mAllHT = mKOY * w1H - wSpa
        mSpaSizeCurXY = wSpa
        If ⅩImage_新規作成_再作成(mPct.Image, mAllWD, mAllHT) = False Then Return False
        mPct.SetBounds(Ⅹ数値範囲Int(0, 3900, rLeft), Ⅹ数値範囲Int(0, 1900, rTop), mAllWD, mAllHT, BoundsSpecified.All)
        ' Re-assigning FontSizePercent recomputes the font from the new cell size through
        ' FontGetSet, which also ends in Draw(0).
        FontSizePercent = FontSizePercent
        RaiseEvent ReSizeEnd(mPct.Left, mPct.Top, mAllWD, mAllHT)
        Return True
    End Function
    ''' <summary>
    ''' Scales position and full size, gaps included, then lays out again through PostSizeChange.
    ''' </summary>
    Friend Function SizeZoom(ByVal rLeftZoom As Single, ByVal rTopZoom As Single, ByVal rAllWDZoom As Single, ByVal rAllHTZoom As Single) As Boolean
        Dim wLeft As Int32 = Ⅹ数値範囲Int(0, 3900, mPct.Left * rLeftZoom)
        Dim wTop As Int32 = Ⅹ数値範囲Int(0, 1900, mPct.Top * rTopZoom)
        Dim wWidth As Int32 = Ⅹ数値範囲Int(10, 4000, (mAllWD + mSpaSizeCurXY) * rAllWDZoom)
        Dim wHeight As Int32 = Ⅹ数値範囲Int(10, 2000, (mAllHT + mSpaSizeCurXY) * rAllHTZoom)
        Return PostSizeChange(wLeft, wTop, wWidth, wHeight)
    End Function
    ''' <summary>
    ''' Cuts AllText into pieces of CellTextLen characters, one per cell from cell 1; for example
    ''' "AAABBBCC" with length 3 gives "AAA", "BBB" and "CC". Stops after mDTmax cells, leaves later
    ''' cells as they were and returns the number of cells written, or 0 for empty text or a length
    ''' below 1.
    ''' </summary>
    Friend Function BtnsTextAllSet(ByVal AllText As String, ByVal CellTextLen As Int32) As Int32
        Dim iRtn As Int32 = 0
        If AllText = "" Or CellTextLen < 1 Then Return 0
        Dim work As String
        Dim wLen As Int32 : wLen = Len(AllText)
        For ix = 1 To wLen Step CellTextLen
            iRtn = iRtn + 1
            work = Mid(AllText, ix, CellTextLen)
            If mDoTrimText = True Then
                work = Trim(work)
            End If
            With mDT(iRtn)
                .text = work
            End With
            If iRtn = mDTmax Then Exit For
        Next
        gggbol = Draw(0)
        Return iRtn
    End Function
    ''' <summary>
    ''' With AddPctPostXY True the edges are returned in the parent's coordinates, otherwise
    ''' relative to the picture box; an out-of-range Index returns False and leaves the ByRef values
    ''' untouched.
    ''' </summary>
    Friend Function SizeGet_Cell(ByVal AddPctPostXY As Boolean, ByVal Index As Int32, Optional ByRef wLeft As Int32 = Nothing, Optional ByRef wTop As Int32 = Nothing, Optional ByRef wRight As Int32 = Nothing, Optional ByRef wBottom As Int32 = Nothing) As Boolean
        If Index < 1 Or Index > mDTmax Then Return False
        Dim wLf As Int32 = IIf(AddPctPostXY = True, mPct.Left, 0)
        Dim wTp As Int32 = IIf(AddPctPostXY = True, mPct.Top, 0)
        With mDT(Index).rcag
            wLeft = wLf + .Left
            wTop = wTp + .Top
            wRight = wLf + .Right
            wBottom = wTp + .Bottom
        End With
        Return True
    End Function
    ''' <summary>
    ''' rIndex 0 repaints the whole grid, 1..mDTmax repaints one cell; returns False without
    ''' painting when drawing is off, the image or picture box is missing, the index is out of
    ''' range, the picture box is hidden or an exception occurs.
    ''' </summary>
    Friend Function Draw(ByVal rIndex As Int32) As Boolean
        Dim wFont As System.Drawing.Font, wmax As Int32, wBold As Boolean
        If mDrawEnable = False Then Return False
        If mPct Is Nothing Then Return False
        If mPct.Image Is Nothing Then Return False
        If rIndex < 0 Or rIndex > mDTmax Then Return False
        If mPct.Visible = False Then Return False
        Dim imin As Int32 = IIf(rIndex = 0, 1, rIndex)
        Dim imax As Int32 = IIf(rIndex = 0, mDTmax, rIndex)
        Dim gDraw As Graphics = Graphics.FromImage(mPct.Image)
        If gDraw Is Nothing Then Return False
        Try
            Dim sf As New StringFormat()
            sf.Alignment = StringAlignment.Center
            sf.LineAlignment = StringAlignment.Center
            sf.FormatFlags = StringFormatFlags.NoWrap

            ' A full redraw first calls ⅩPictureBox_Cls on the picture box; a single-cell draw
            ' paints over that cell only.
            If rIndex = 0 Then
                gggbol = ⅩPictureBox_Cls(mPct)
            End If
            Dim rc As Rectangle
            ' Text is moved down by a share of the cell height, taken from cell 1 since all cells
            ' have one size; a 45-pixel cell at 8 percent gives 3.6, stored as 4.
            Dim postY As Int32 = mDT(1).rcag.Height * mTextVposOffSetPercent / 100

            Dim brsFILL As New SolidBrush(Color.Black)
            Dim brsText As New SolidBrush(Color.Black)
            For ix = imin To imax
                With mDT(ix)
                    ' A hidden cell is skipped; it is filled with the picture box's back color
                    ' only when it is drawn alone, so hiding one cell erases its old image.
                    If .CellVisible = False Then
                        If imin = imax Then
                            'segnoInfがピクチャーのBGと同じ色で塗る
                            brsFILL.Color = mPct.BackColor
                            If brsFILL IsNot Nothing Then
                                With .rcag
                                    gDraw.FillRectangle(brsFILL, .Left, .Top, .Width, .Height)
                                End With
                            End If
                        End If
                        Continue For
                    End If

                    Dim UPback, UPfore, DNback, DNfore As Color

                    ' Cells without custom colors use the shared ones; each color goes through
                    ' Ⅹ色をぼかすOnEnabledOff with the control-wide and the cell's enabled flags
                    ' combined.
                    If .UB = -1 Then        '//通常
                        UPback = ⅩColor_from_INT(Ⅹ色をぼかすOnEnabledOff(mEnabled And .CellEnabled, mUP背))
                        UPfore = ⅩColor_from_INT(Ⅹ色をぼかすOnEnabledOff(mEnabled And .CellEnabled, mUP字))
                        DNback = ⅩColor_from_INT(Ⅹ色をぼかすOnEnabledOff(mEnabled And .CellEnabled, mDN背))
                        DNfore = ⅩColor_from_INT(Ⅹ色をぼかすOnEnabledOff(mEnabled And .CellEnabled, mDN字))
                    Else
                        UPback = ⅩColor_from_INT(Ⅹ色をぼかすOnEnabledOff(mEnabled And .CellEnabled, .UB))
                        UPfore = ⅩColor_from_INT(Ⅹ色をぼかすOnEnabledOff(mEnabled And .CellEnabled, .UF))
                        DNback = ⅩColor_from_INT(Ⅹ色をぼかすOnEnabledOff(mEnabled And .CellEnabled, .DB))
                        DNfore = ⅩColor_from_INT(Ⅹ色をぼかすOnEnabledOff(mEnabled And .CellEnabled, .DF))
                    End If

                    brsFILL.Color = IIf(.updn, DNback, UPback)
                    If brsFILL IsNot Nothing Then
                        With .rcag
                            gDraw.FillRectangle(brsFILL, .Left, .Top, .Width, .Height)
                        End With
                    End If

                    If .text <> "" Then
                        brsText.Color = IIf(.updn, DNfore, UPfore)
                        rc = .rcag
                        rc.Offset(0, postY)
                        ' A pressed cell's text shifts one more pixel right and down on top of the
                        ' vertical offset.
                        If .updn = True Then rc.Offset(1, 1)
                        gDraw.DrawString(.text, mPct.Font, brsText, rc, sf)
                    End If


                    ' The frame is drawn last, over the fill and the text.
                    gggbol = zzDrawFrame(gDraw, .rcag, .updn, UPback, DNback)
                End With
            Next
            If brsFILL IsNot Nothing Then brsFILL.Dispose()
            If brsText IsNot Nothing Then brsText.Dispose()
            sf.Dispose()
            gDraw.Dispose()
            ' Refresh shows the changed bitmap, and the in-place editor is realigned in case the
            ' cell rectangles moved.
            mPct.Refresh()
            gggbol = zzTipTextPostSizeSet()
            Return True
        Catch ex As Exception
            If gDraw IsNot Nothing Then gDraw.Dispose()
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Draws a one-pixel outer frame in FrameColor, then a one-pixel inner edge whose two pens come
    ''' from the cell's back color; up and down states swap which pen takes the top-left edges and
    ''' which the bottom-right ones.
    ''' </summary>
    Private Function zzDrawFrame(ByVal g As Graphics, ByVal rcg As Rectangle, ByVal updn As Boolean, ByVal UP背 As Color, ByVal DN背 As Color) As Boolean
        Dim rc1 As Rectangle
        Dim pen1 As Pen
        If g Is Nothing Then Return False
        pen1 = New Pen(Ⅹ色HalfColor(FrameColor, mEnabled = False), 1)
        '枠
        g.DrawRectangle(pen1, rcg.Left, rcg.Top, rcg.Width - 1, rcg.Height - 1)
        pen1.Dispose()

        rc1 = rcg
        rc1.Inflate(-1, -1)
        If updn = False Then
            Dim pen3 As New Pen(Ⅹ色HalfColor(UP背, True))
            Dim pen4 As New Pen(Ⅹ色HalfColor(UP背, False))

            g.DrawLine(pen3, rc1.Left, rc1.Top, rc1.Right - 1, rc1.Top)
            g.DrawLine(pen3, rc1.Left, rc1.Top, rc1.Left, rc1.Bottom - 1)
            g.DrawLine(pen4, rc1.Right - 1, rc1.Top + 1, rc1.Right - 1, rc1.Bottom - 1)
            g.DrawLine(pen4, rc1.Left + 1, rc1.Bottom - 1, rc1.Right - 1, rc1.Bottom - 1)
            pen3.Dispose() : pen4.Dispose()
        Else
            Dim pen3 As New Pen(Ⅹ色HalfColor(DN背, True))
            Dim pen4 As New Pen(Ⅹ色HalfColor(DN背, False))
            g.DrawLine(pen4, rc1.Left, rc1.Top, rc1.Right - 1, rc1.Top)
            g.DrawLine(pen4, rc1.Left, rc1.Top, rc1.Left, rc1.Bottom - 1)
            g.DrawLine(pen3, rc1.Right - 1, rc1.Top + 1, rc1.Right - 1, rc1.Bottom - 1)
            g.DrawLine(pen3, rc1.Left + 1, rc1.Bottom - 1, rc1.Right - 1, rc1.Bottom - 1)
            pen3.Dispose() : pen4.Dispose()
        End If
        Return True
    End Function

    ''' <summary>
    ''' The guard compares the raw value, so setting 2 while in static mode passes it, stays 1 and
    ''' only redraws; switching to 0 releases every cell, because no cell index equals 0.
    ''' </summary>
    Public Property Updn0_Stac1() As Int32
        Get
            Return mUpdn0_Stac1
        End Get
        Set(ByVal Value As Int32)
            If mUpdn0_Stac1 = Value Then Return
            mUpdn0_Stac1 = IIf(Value = 0, 0, 1)
            If mUpdn0_Stac1 = 0 Then
                gggbol = zzPushOneDownOthersUp(0)
            End If
            gggbol = Draw(0)
        End Set
    End Property

    ''' <summary>
    ''' Only gates Draw; setting it to True does not paint by itself.
    ''' </summary>
    Public Property DrawEnable() As Boolean
        Get
            Return mDrawEnable
        End Get
        Set(ByVal Value As Boolean)
            mDrawEnable = Value
        End Set
    End Property

    ''' <summary>
    ''' The picture box takes the parent's back color, which also becomes the color used to erase
    ''' hidden cells.
    ''' </summary>
    Friend Function ParentBackColorChanged(ByVal ParentCont As Control) As Boolean
        mPct.BackColor = ParentCont.BackColor
        Return Draw(0)
    End Function

    ''' <summary>
    ''' Only the chosen font name and bold flag are used; the size is passed as 0, so FontGetSet
    ''' derives it from the cell size and FontSizePercent instead of the dialog's size.
    ''' </summary>
    Friend Function FontNewSet_Use_SysDlg() As Boolean
        Dim rtn As Boolean = False
        Dim ooFontDia As New FontDialog
        Dim r As DialogResult = ooFontDia.ShowDialog

        If r = DialogResult.OK Then
            With ooFontDia.Font()
                gggbol = FontGetSet(1, .Name, 0, .Bold)
            End With
            rtn = True
        End If
        ooFontDia.Dispose()
        Return rtn
    End Function
    ''' <summary>
    ''' A new dialog is made for each call; because ooDlgFontColor is declared WithEvents, its
    ''' requests are answered by the two ooDlgColorFont_ subs at the end of this class.
    ''' </summary>
    Friend Function FontColorSetDlgShow(ByVal rOwner As Form, Optional ByVal rDlgText As String = "", Optional ByVal rShowPosX As Int32 = 0, Optional ByVal rShowPosY As Int32 = 0) As Boolean
        Dim rtn As Boolean = False
        ooDlgFontColor = New 四frmDlgBtnsFontColor
        gggbol = ooDlgFontColor.aaダイアログ_色とフォント設定_Show1(rOwner, rDlgText, rShowPosX, rShowPosY, False)
        ooDlgFontColor.Dispose()
        Return rtn
    End Function

    ''' <summary>
    ''' Places the hover label on the picture box's parent with the grid's font and empty text;
    ''' mPct_MouseMove fills it while it is visible.
    ''' </summary>
    Friend Function LblCurTextShowHide(ByVal ShowHide As Boolean, ByVal Left As Int32, ByVal Top As Int32, ByVal Width As Int32, ByVal Height As Int32) As Boolean
        With mLblCurText
            .Parent = mPct.Parent
            .Visible = ShowHide
            If ShowHide Then
                .SetBounds(Left, Top, Width, Height, BoundsSpecified.All)
                .Font = mPct.Font
                .Text = ""
                .BringToFront()
            End If
        End With
    End Function

    Public Property BtnTipTextUse() As Boolean
        Get
            Return mBtnTipTextUse
        End Get
        Set(ByVal Value As Boolean)
            If mBtnTipTextUse = Value Then Return
            mBtnTipTextUse = Value
        End Set
    End Property
    ''' <summary>
    ''' Maps straight to AllowDrop on the picture box; the drag handlers below only see events while
    ''' it is True.
    ''' </summary>
    Public Property DropTextEnabled() As Boolean
        Get
            Return mPct.AllowDrop
        End Get
        Set(ByVal Value As Boolean)
            If mPct.AllowDrop = Value Then Return
            mPct.AllowDrop = Value
        End Set
    End Property

    Public ReadOnly Property CellCount() As Int32
        Get
            Return mDTmax
        End Get
    End Property
    ''' <summary>
    ''' Default property, so the object indexed directly with a cell number returns that cell's left
    ''' edge; out-of-range indices give 0, as in the three properties after it.
    ''' </summary>
    Default Public ReadOnly Property CellLeftByIndex(ByVal Index As Int32) As Int32
        Get
            If Index > 0 And Index <= mDTmax Then Return mDT(Index).rcag.Left
            Return 0
        End Get
    End Property
    Public ReadOnly Property CellTopByIndex(ByVal Index As Int32) As Int32
        Get
            If Index > 0 And Index <= mDTmax Then Return mDT(Index).rcag.Top
            Return 0
        End Get
    End Property
    Public ReadOnly Property CellRightByIndex(ByVal Index As Int32) As Int32
        Get
            If Index > 0 And Index <= mDTmax Then Return mDT(Index).rcag.Right
            Return 0
        End Get
    End Property
    Public ReadOnly Property CellBottomByIndex(ByVal Index As Int32) As Int32
        Get
            If Index > 0 And Index <= mDTmax Then Return mDT(Index).rcag.Bottom
            Return 0
        End Get
    End Property
    ''' <summary>
    ''' All cells share one size, so cell 1 stands for every cell here and in CellHeight.
    ''' </summary>
    Public ReadOnly Property CellWidth() As Int32
        Get
            Return mDT(1).rcag.Width
        End Get
    End Property
    Public ReadOnly Property CellHeight() As Int32
        Get
            Return mDT(1).rcag.Height
        End Get
    End Property
    ''' <summary>
    ''' The requested width is the visible width, so the current gap is added back before
    ''' PostSizeChange; setting Width to 395 in the earlier example passes 400 and reproduces the
    ''' same layout.
    ''' </summary>
    Public Property Width() As Int32
        Get
            Return mAllWD
        End Get
        Set(ByVal Value As Int32)
            If mAllWD = Value Then Return
            gggbol = PostSizeChange(mPct.Left, mPct.Top, Value + mSpaSizeCurXY, mAllHT + mSpaSizeCurXY)
        End Set
    End Property
    Public Property Height() As Int32
        Get
            Return mAllHT
        End Get
        Set(ByVal Value As Int32)
            If mAllHT = Value Then Return
            gggbol = PostSizeChange(mPct.Left, mPct.Top, mAllWD + mSpaSizeCurXY, Value + mSpaSizeCurXY)
        End Set
    End Property
    Public Property Left() As Int32
        Get
            Return mPct.Left
        End Get
        Set(ByVal Value As Int32)
            If mPct.Left = Value Then Return
            mPct.Left = Value
        End Set
    End Property
    Public Property Top() As Int32
        Get
            Return mPct.Top
        End Get
        Set(ByVal Value As Int32)
            If mPct.Top = Value Then Return
            mPct.Top = Value
        End Set
    End Property
    ''' <summary>
    ''' The setter stores the value through Ⅹ数値範囲Sng with bounds 0 and 0.5 and lays out again only
    ''' when drawing is on.
    ''' </summary>
    Public Property SpaceHilitu() As Single
        Get
            Return mSpaSize
        End Get
        Set(ByVal Value As Single)
            If mSpaSize = Value Then Return
            mSpaSize = Ⅹ数値範囲Sng(0, 0.5, Value)
            If mDrawEnable Then gggbol = PostSizeChange(mPct.Left, mPct.Top, mAllWD + mSpaSizeCurXY, mAllHT + mSpaSizeCurXY)
        End Set
    End Property
    Public Property DoTrimText() As Boolean
        Get
            Return mDoTrimText
        End Get
        Set(ByVal Value As Boolean)
            If mDoTrimText = Value Then Return
            mDoTrimText = Value
        End Set
    End Property
    ''' <summary>
    ''' Turning the rule on keeps the lowest-numbered pressed cell down, releases all others and
    ''' redraws the grid.
    ''' </summary>
    Public Property ButtonPushOnlyOneSelect() As Boolean
        Get
            Return mButtonPushOnlyOneSelect
        End Get
        Set(ByVal Value As Boolean)
            If mButtonPushOnlyOneSelect = Value Then Return
            mButtonPushOnlyOneSelect = Value
            If mButtonPushOnlyOneSelect Then
                For cIndex = 1 To mDTmax
                    If mDT(cIndex).updn Then
                        gggbol = zzPushOneDownOthersUp(cIndex)
                        Exit For
                    End If
                Next
            End If
            gggbol = Draw(0)
        End Set
    End Property
    ''' <summary>
    ''' Sets updn True only for OneDown (0 releases all), redraws only cells that were down before
    ''' the call, and makes OneDown the current cell; callers draw the newly pressed cell
    ''' themselves.
    ''' </summary>
    Private Function zzPushOneDownOthersUp(ByVal OneDown As Int32) As Boolean
        Dim wkpb As Boolean
        For cIndex = 1 To mDTmax
            wkpb = mDT(cIndex).updn
            mDT(cIndex).updn = (cIndex = OneDown)
            If wkpb Then gggbol = Draw(cIndex)
        Next
        mCurBtn = OneDown
    End Function
    ''' <summary>
    ''' The getter puts CutStr before every cell text, so 2 cells "A" and "B" give "|,.|A|,.|B". The
    ''' setter first empties every text; a value without CutStr leaves them empty, otherwise pieces
    ''' from index 1 fill cells in order and extra pieces are dropped.
    ''' </summary>
    Public Property AllButtonText() As String
        Get
            Dim rtn As String = ""
            Dim wCut As String = CutStr
            For cIndex = 1 To mDTmax
                rtn = rtn & wCut & mDT(cIndex).text
            Next
            Return rtn
        End Get
        Set(ByVal Value As String)
            If mDTmax = 0 Then Return
            For cIndex = 1 To mDTmax
                mDT(cIndex).text = ""
            Next
            If InStr(Value, CutStr) = 0 Then Return
            Dim wvalues() As String = {""}
            Dim imax = Ⅹ文をカットして配列にする(Value, CutStr, wvalues, False)
            For cIndex = 1 To mDTmax
                If cIndex > imax Then Exit For
                mDT(cIndex).text = IIf(mDoTrimText = True, Trim(wvalues(cIndex)), wvalues(cIndex))
            Next
            If imax > 0 Then gggbol = Draw(0)
        End Set
    End Property
    ''' <summary>
    ''' The setter limits text to cボタンテキストMax characters, trims it when DoTrimText is on, and
    ''' redraws only that cell when the stored text actually changes.
    ''' </summary>
    Public Property CellButtonText(ByVal index As Int32) As String
        Get
            If mDTmax = 0 Or index < 1 Or index > mDTmax Then Return ""
            Return mDT(index).text
        End Get
        Set(ByVal Value As String)
            If mDTmax = 0 Or index < 1 Or index > mDTmax Then Return
            Dim str As String = ""
            str = ⅩVBStrLeft(Value, cボタンテキストMax)
            If mDoTrimText = True Then str = Trim(str)
            If mDT(index).text = str Then Return
            mDT(index).text = str
            gggbol = Draw(index)
        End Set
    End Property

    ''' <summary>
    ''' Setting True with ButtonPushOnlyOneSelect on releases every other cell; every accepted
    ''' change redraws the cell and raises StaticStateChanged with False as the dialog flag,
    ''' whatever the button mode.
    ''' </summary>
    Public Property ButtonPushUpDown(ByVal index As Int32) As Boolean
        Get
            If mDTmax = 0 Or index < 1 Or index > mDTmax Then Return False
            Return mDT(index).updn
        End Get
        Set(ByVal Value As Boolean)
            If mDTmax = 0 Or index < 1 Or index > mDTmax Then Return
            If mIsMoseEvent = False Then
                If mDT(index).updn = Value Then Return
            End If
            mDT(index).updn = Value
            If Value = True Then
                If Me.ButtonPushOnlyOneSelect = True Then
                    '一つしかダウン状態にならない仕様時
                    gggbol = zzPushOneDownOthersUp(index)
                End If
            End If
            gggbol = Draw(index)
            RaiseEvent StaticStateChanged(index, mDT(index).text, Value, False)
        End Set
    End Property

    ''' <summary>
    ''' Stores the shared colors without redrawing; the caller decides when to paint.
    ''' </summary>
    Friend Function ColorsAllSetByInteger(ByVal UP背 As Int32, ByVal UP字 As Int32, ByVal DN背 As Int32, ByVal DN字 As Int32) As Boolean
        mUP背 = UP背
        mUP字 = UP字
        mDN背 = DN背
        mDN字 = DN字
        Return True
    End Function

    ''' <summary>
    ''' Each color property converts between Color and the stored OLE integer, returns when the
    ''' value is unchanged and otherwise repaints the whole grid.
    ''' </summary>
    Public Property BackColorUP() As Color
        Get
            Return ColorTranslator.FromOle(mUP背)
        End Get
        Set(ByVal Value As Color)
            Dim SetColorInt32 As Int32 = ColorTranslator.ToOle(Value)
            If mUP背 = SetColorInt32 Then Return
            mUP背 = SetColorInt32
            gggbol = Draw(0)
        End Set
    End Property
    Public Property ForeColorUP() As Color
        Get
            Return ColorTranslator.FromOle(mUP字)
        End Get
        Set(ByVal Value As Color)
            Dim SetColorInt32 As Int32 = ColorTranslator.ToOle(Value)
            If mUP字 = SetColorInt32 Then Return
            mUP字 = SetColorInt32
            gggbol = Draw(0)
        End Set
    End Property
    Public Property BackColorDN() As Color
        Get
            Return ColorTranslator.FromOle(mDN背)
        End Get
        Set(ByVal Value As Color)
            Dim SetColorInt32 As Int32 = ColorTranslator.ToOle(Value)
            If mDN背 = SetColorInt32 Then Return
            mDN背 = SetColorInt32
            gggbol = Draw(0)
        End Set
    End Property
    Public Property ForeColorDN() As Color
        Get
            Return ColorTranslator.FromOle(mDN字)
        End Get
        Set(ByVal Value As Color)
            Dim SetColorInt32 As Int32 = ColorTranslator.ToOle(Value)
            If mDN字 = SetColorInt32 Then Return
            mDN字 = SetColorInt32
            gggbol = Draw(0)
        End Set
    End Property
    Public Property FrameColor() As Color
        Get
            Return ColorTranslator.FromOle(mFrameColor)
        End Get
        Set(ByVal Value As Color)
            Dim SetColorInt32 As Int32 = ColorTranslator.ToOle(Value)
            If mFrameColor = SetColorInt32 Then Return
            mFrameColor = SetColorInt32
            gggbol = Draw(0)
        End Set
    End Property

    ''' <summary>
    ''' Gates both CellColorExGetSet and the right-click request for a cell color in mPct_MouseUp.
    ''' </summary>
    Public Property CellColorSetEnabled() As Boolean
        Get
            Return mCellColorSetEnabled
        End Get
        Set(ByVal Value As Boolean)
            If mCellColorSetEnabled = Value Then Return
            mCellColorSetEnabled = Value
        End Set
    End Property
    Friend Function ColorsAllGet(ByRef UB As Int32, ByRef UF As Int32, ByRef DB As Int32, ByRef DF As Int32) As Boolean
        UB = mUP背
        UF = mUP字
        DB = mDN背
        DF = mDN字
    End Function
    ''' <summary>
    ''' Same as ColorsAllSetByInteger, but repaints when DoDraw is True.
    ''' </summary>
    Friend Function ColorsAllSet(ByRef UB As Int32, ByRef UF As Int32, ByRef DB As Int32, ByRef DF As Int32, ByVal DoDraw As Boolean) As Boolean
        mUP背 = UB
        mUP字 = UF
        mDN背 = DB
        mDN字 = DF
        If DoDraw = True Then gggbol = Draw(0)
    End Function
    ''' <summary>
    ''' Get0_Set1 = 1 writes the four colors of one cell through Ⅹ数値範囲Int with bounds 0 and
    ''' &amp;HFFFFFF, any other value copies them into the ByRef arguments. UB = -1 returns the cell
    ''' to the shared colors in both modes, and nothing happens while the index is invalid or
    ''' mCellColorSetEnabled is False.
    ''' </summary>
    Friend Function CellColorExGetSet(ByVal Get0_Set1 As Int32, ByVal index As Int32, ByRef UB As Int32, ByRef UF As Int32, ByRef DB As Int32, ByRef DF As Int32, ByVal DoDraw As Boolean) As Boolean
        If mDTmax = 0 Then Return False
        If index < 1 Or index > mDTmax Then Return False
        If mCellColorSetEnabled = False Then Return False
        If UB = -1 Then
            '標準カラーとする off
            With mDT(index)
                .UB = -1
                .UF = -1
                .DB = -1
                .DF = -1
            End With
        Else
            With mDT(index)
                If Get0_Set1 = 1 Then
                    .UB = Ⅹ数値範囲Int(0, &HFFFFFF, UB)
                Else
                    UB = .UB
                End If
                If Get0_Set1 = 1 Then
                    .UF = Ⅹ数値範囲Int(0, &HFFFFFF, UF)
                Else
                    UF = .UF
                End If
                If Get0_Set1 = 1 Then
                    .DB = Ⅹ数値範囲Int(0, &HFFFFFF, DB)
                Else
                    DB = .DB
                End If
                If Get0_Set1 = 1 Then
                    .DF = Ⅹ数値範囲Int(0, &HFFFFFF, DF)
                Else
                    DF = .DF
                End If
            End With
        End If
        If Get0_Set1 = 1 Then
            If DoDraw = True Then gggbol = Draw(index)
        End If
    End Function

    ''' <summary>
    ''' Disabling repaints every cell, since the control-wide flag enters each color in Draw, and
    ''' mouse handlers ignore clicks while it is False.
    ''' </summary>
    Public Property Enabled() As Boolean
        Get
            Return mEnabled
        End Get
        Set(ByVal Value As Boolean)
            If mEnabled = Value Then Return
            mEnabled = Value
            gggbol = Draw(0)
            RaiseEvent EnabledChanged(Value)
        End Set
    End Property

    ''' <summary>
    ''' One character per cell, "0" for disabled and any other character for enabled. A shorter
    ''' string changes only the leading cells: with 4 enabled cells, "10" disables cell 2 and the
    ''' getter then returns "1011". The whole grid is repainted and the event raised only if some
    ''' cell changed.
    ''' </summary>
    Public Property CellEnabled() As String
        Get
            Dim wstr As String = "" : wstr = New String("1", mDTmax)
            For cIndex = 1 To mDTmax
                If mDT(cIndex).CellEnabled = False Then Mid(wstr, cIndex, 1) = "0"
            Next cIndex
            Return wstr
        End Get
        Set(ByVal Value As String)
            Dim bol As Boolean = False
            Dim wbo As Boolean
            For cIndex = 1 To min(mDTmax, Len(Value))
                With mDT(cIndex)
                    wbo = .CellEnabled
                    .CellEnabled = IIf(Mid(Value, cIndex, 1) = "0", False, True)
                    If wbo <> .CellEnabled Then
                        bol = True
                    End If
                End With
            Next cIndex
            If bol = True Then
                gggbol = Draw(0)
                Dim wstr As String = CellEnabled
                RaiseEvent CellEnabledChanged(wstr)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Out-of-range indices read as False and are ignored when written.
    ''' </summary>
    Public Property CellEnabledByIndex(ByVal Index As Int32) As Boolean
        Get
            If Index > 0 And Index <= mDTmax Then Return mDT(Index).CellEnabled
            Return False
        End Get
        Set(ByVal Value As Boolean)
            If Index > 0 And Index <= mDTmax Then
                If mDT(Index).CellEnabled = Value Then Return
                mDT(Index).CellEnabled = Value
                gggbol = Draw(Index)
                RaiseEvent CellEnabledByIndexChanged(Index, Value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' The repaint comes after the picture box is shown, since Draw does nothing while it is
    ''' hidden.
    ''' </summary>
    Public Property Visible() As Boolean
        Get
            Return mPct.Visible
        End Get
        Set(ByVal Value As Boolean)
            If mPct.Visible = Value Then Return
            mPct.Visible = Value
            gggbol = Draw(0)
            RaiseEvent VibleChanged(Value)
        End Set
    End Property
    ''' <summary>
    ''' Same string format and partial-update rule as CellEnabled, applied to visibility.
    ''' </summary>
    Public Property CellVisible() As String
        Get
            Dim wstr As String = "" : wstr = New String("1", mDTmax)
            For cIndex = 1 To mDTmax
                If mDT(cIndex).CellVisible = False Then Mid(wstr, cIndex, 1) = "0"
            Next cIndex
            Return wstr
        End Get
        Set(ByVal Value As String)
            Dim bol As Boolean = False
            Dim wbo As Boolean
            For cIndex = 1 To min(mDTmax, Len(Value))
                With mDT(cIndex)
                    wbo = .CellVisible
                    .CellVisible = IIf(Mid(Value, cIndex, 1) = "0", False, True)
                    If wbo <> .CellVisible Then
                        bol = True
                    End If
                End With
            Next cIndex
            If bol = True Then
                gggbol = Draw(0)
                Dim wstr As String = CellVisible
                RaiseEvent CellVisibleChanged(wstr)
            End If
        End Set
    End Property
    Public Property CellVisibleByIndex(ByVal Index As Int32) As Boolean
        Get
            If Index > 0 And Index <= mDTmax Then Return mDT(Index).CellVisible
            Return False
        End Get
        Set(ByVal Value As Boolean)
            If Index > 0 And Index <= mDTmax Then
                If mDT(Index).CellVisible = Value Then Return
                mDT(Index).CellVisible = Value
                gggbol = Draw(Index)
                RaiseEvent CellVisibleByIndexChanged(Index, Value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' The setter stores the value within 30 to 70 and rebuilds the font at the new percentage from
    ''' the current cell size, keeping the bold flag.
    ''' </summary>
    Public Property FontSizePercent() As Int32
        Get
            Return mFontSizePercent
        End Get
        Set(ByVal Value As Int32)
            mFontSizePercent = max(30, min(70, Value))
            gggbol = FontGetSet(1, "", 0, mPct.Font.Bold)
        End Set
    End Property

    ''' <summary>
    ''' Mode 0 maps a size percent to an index 0 to 4 and any other mode maps an index back to a
    ''' percent, using 35 times powers of 1.15, which round to 40, 46, 53, 61 and 70. Percent 50
    ''' gives index 2, which maps back to 53, so a round trip can change the percent.
    ''' </summary>
    Private Function zzFontSizePercent_to_0_4(ByVal SizeToIndex_0_IndexToSize_1 As Int32, ByVal SizeOrIndex As Int32) As Int32
        Dim rV As Single = 1.15 '^計算
        Dim rBase As Single = 35
        Dim i1 As Int32 = rBase * (rV ^ 1)
        Dim i2 As Int32 = rBase * (rV ^ 2)
        Dim i3 As Int32 = rBase * (rV ^ 3)
        Dim i4 As Int32 = rBase * (rV ^ 4)
        Dim i5 As Int32 = rBase * (rV ^ 5)
        Select Case SizeToIndex_0_IndexToSize_1
            Case 0
                If SizeOrIndex > i4 Then Return 4
                If SizeOrIndex > i3 Then Return 3
                If SizeOrIndex > i2 Then Return 2
                If SizeOrIndex > i1 Then Return 1
                Return 0
            Case Else
                Select Case SizeOrIndex
                    Case 4
                        Return i5
                    Case 3
                        Return i4
                    Case 2
                        Return i3
                    Case 1
                        Return i2
                    Case Else
                        Return i1
                End Select
        End Select
    End Function

    ''' <summary>
    ''' The setter stores the value within 0 to 20 and repaints the whole grid.
    ''' </summary>
    Public Property TextVposOffSetPercent() As Int32
        Get
            Return mTextVposOffSetPercent
        End Get
        Set(ByVal Value As Int32)
            If mTextVposOffSetPercent = Value Then Return
            mTextVposOffSetPercent = max(0, min(20, Value))
            gggbol = Draw(0)
        End Set
    End Property

    ''' <summary>
    ''' Get0_Set1 = 0 copies the picture box's font name, size and bold flag into the ByRef
    ''' arguments; any other value builds a new font and repaints the grid. Exceptions show a
    ''' message box and return False.
    ''' </summary>
    Friend Function FontGetSet(ByVal Get0_Set1 As Int32, ByRef rwFontName As String, ByRef rwFontSize As Single, ByRef rwBold As Boolean) As Boolean
        Try
            Dim wFont As System.Drawing.Font = mPct.Font
            Select Case Get0_Set1
                Case 0
                    rwFontName = wFont.Name
                    rwFontSize = wFont.Size
                    rwBold = wFont.Bold
                Case Else
                    ' An empty name keeps the current font name.
                    If rwFontName = "" Then rwFontName = mPct.Font.Name
                    Dim Sty As FontStyle
                    ' Bold comes from the argument, while italic and underline are carried over
                    ' from the current font.
                    Sty = IIf(rwBold = True, FontStyle.Bold, FontStyle.Regular) Or (wFont.Style And (FontStyle.Italic Or FontStyle.Underline))
                    Dim minV As Int32
                    minV = min(mDT(1).rcag.Width, mDT(1).rcag.Height)
                    ' Size 0 derives the size from the smaller cell side: a 95 by 45 cell at 50
                    ' percent gives 22.5, which lies inside the 8 to 64 limits applied next.
                    Dim wFcSize As Single = IIf(rwFontSize = 0, minV * mFontSizePercent / 100, rwFontSize)
                    gggbol = Ⅹコントロールフォント変更(mPct, rwFontName, max(8, min(64, wFcSize)), Sty)
                    gggbol = Draw(0)
            End Select
            wFont = Nothing
            Return True
        Catch ex As Exception
            MsgBox(ex.ToString)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' In static mode only, turns one cell on; with ButtonPushOnlyOneSelect it turns others off
    ''' and, when DoDraw is True, redraws only the changed cells. Unlike ButtonPushUpDown it raises
    ''' no event. Returns 0 when hidden, not static or out of range, and returns OnIndex at once if
    ''' that cell is already down.
    ''' </summary>
    Friend Function CellStateSetON_OnlyStaticType(ByVal OnIndex As Int32, ByVal DoDraw As Boolean) As Int32
        If mPct.Visible = False Then Return 0
        If Updn0_Stac1 <> 1 Then Return 0
        If OnIndex < 1 Or OnIndex > mDTmax Then Return 0
        If mDT(OnIndex).updn = True Then Return OnIndex
        ' bdrew records which cells changed state so that only they are repainted.
        Dim bdrew(mDTmax) As Boolean
        For sx = 0 To mDTmax : bdrew(sx) = False : Next
        mDT(OnIndex).updn = True : bdrew(OnIndex) = True
        If mButtonPushOnlyOneSelect = True Then
            For sx = 1 To mDTmax
                If sx <> OnIndex And mDT(sx).updn = True Then
                    mDT(sx).updn = False : bdrew(sx) = True
                End If
            Next
        End If
        If DoDraw = True Then
            For sx = 1 To mDTmax
                If bdrew(sx) = True Then gggbol = Draw(sx)
            Next
        End If
        mCurBtn = OnIndex
        Return OnIndex
    End Function

    ''' <summary>
    ''' Passes drag-over handling to ⅩOLEDragDropテキストイベントANSI in its mode 2.
    ''' </summary>
    Private Sub mPct_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles mPct.DragOver
        gggbol = ⅩOLEDragDropテキストイベントANSI(2, mPct, e, "", 0, 0)
    End Sub
    Private Sub mPct_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles mPct.DragDrop
        Dim sStr As String = "", wRowe As Int32, wCol As Int32
        ' In mode 3 the helper returns the dropped text and a point; the text is cut to
        ' cボタンテキストMax and CRLF becomes "~", matching what the in-place editor stores.
        If ⅩOLEDragDropテキストイベントANSI(3, mPct, e, sStr, wRowe, wCol) = True Then
            Dim wstr As String = ⅩVBStrLeft(sStr, cボタンテキストMax)
            Dim wstr2 As String = ⅩStrChgOldStrNewStr(wstr, vbCrLf, "~")
            ' wRowe and wCol go to zzGetIndex as x and y, so a drop on a gap or outside every cell
            ' is ignored.
            Dim wIndex As Int32 = zzGetIndex(wRowe, wCol)
            If wIndex = 0 Then Return
            ' The event is raised before the text is stored, and the store is skipped when the
            ' text is unchanged.
            RaiseEvent CellTextByIndexChanged(wIndex, wstr2)
            If Me.CellButtonText(wIndex) <> wstr2 Then Me.CellButtonText(wIndex) = wstr2
        End If
    End Sub

    ''' <summary>
    ''' Right clicks either open the in-place editor or are left to mPct_MouseUp; left clicks press
    ''' a cell. Hidden or disabled grids ignore the mouse.
    ''' </summary>
    Private Sub mPct_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles mPct.MouseDown
        If Me.mPct.Visible = False Then Exit Sub
        If Me.mEnabled = False Then Exit Sub
        ' With neither per-cell colors nor the editor in use, a right press only goes to
        ' Ⅹマウスイベント検査2023 with 1300; the matching release in mPct_MouseUp uses 1320.
        If mCellColorSetEnabled = False And mBtnTipTextUse = False And e.Button = Windows.Forms.MouseButtons.Right Then
            gggbol = Ⅹマウスイベント検査2023(1300, e)
            Exit Sub
        End If
        Dim worX As Int32 = e.X, worY As Int32 = e.Y
        ' While the editor is open, any click commits it through the LostFocus handler and does
        ' nothing else.
        If mTipText IsNot Nothing Then
            If mTipText.Visible = True Then
                mTipText_LostFocus(Nothing, Nothing)
                Exit Sub
            End If
            If mBtnTipTextUse = True And e.Button = Windows.Forms.MouseButtons.Right Then

                Dim wVisibleOK As Boolean = False
                RaiseEvent ユーザー定義ボタンの設定mTipTextを表示してよろしいですか(wVisibleOK)
                If wVisibleOK = False Then
                    mTipText.Visible = False
                    Exit Sub
                End If
            End If
        End If
        ' Resetting the edit state before the branch means an aborted right click leaves no stale
        ' index for the commit check.
        mTipIndex = 0 : mTipStr = ""
        If mBtnTipTextUse = True And mTipText IsNot Nothing And e.Button = Windows.Forms.MouseButtons.Right Then
            Dim wIndex As Int32 = zzGetIndex(worX, worY)
            If wIndex = 0 Then Exit Sub
            With mDT(wIndex)
                If .CellVisible = False Then Exit Sub
                Dim wrcg As Rectangle = .rcag
                ' The editor opens over the clicked cell with the whole text selected, is sized by
                ' zzTipTextPostSizeSet, gets focus and is handed to the host.
                With mTipText
                    .Font = mPct.Font
                    mTipIndex = wIndex : mTipStr = mDT(wIndex).text
                    .Text = mTipStr : .SelectionStart = 0 : .SelectionLength = Len(.Text)
                    .Visible = True : gggbol = zzTipTextPostSizeSet()
                    .Focus()
                    RaiseEvent IMEmodeColorを設定してください(mTipText)
                End With
            End With
            Exit Sub
        Else
            If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
            ' In spring-back mode a fresh press always starts with no current cell, so a release
            ' on a missed press does nothing.
            If Me.mUpdn0_Stac1 = 0 Then Me.mCurBtn = 0
            Dim wIndex As Int32 = zzGetIndex(worX, worY)
            If wIndex = 0 Then Exit Sub
            With mDT(wIndex)
                If .CellEnabled = True And .CellVisible = True Then
                    ' In static mode a click on a down cell either reports a repeat click on the
                    ' current single selection or turns the cell off through ButtonPushUpDown,
                    ' which raises StaticStateChanged with False.
                    If Me.mUpdn0_Stac1 = 1 Then
                        If .updn = True Then
                            If wIndex = Me.mCurBtn And Me.mButtonPushOnlyOneSelect = True Then
                                Dim wstr As String = .text
                                RaiseEvent StaticBtnClickInDownState(wIndex, wstr)
                                Exit Sub
                            End If
                            Me.mCurBtn = 0
                            .updn = False
                            gggbol = Draw(wIndex)
                            mIsMoseEvent = True
                            Me.ButtonPushUpDown(wIndex) = False
                            mIsMoseEvent = False
                            Exit Sub
                        End If
                    End If
                    ' A press only marks the cell down and current; the click event or static
                    ' change is raised on release in mPct_MouseUp.
                    .updn = True
                    Me.mCurBtn = wIndex : gggbol = Draw(mCurBtn)
                End If
            End With
        End If
    End Sub
    ''' <summary>
    ''' Completes the press started in mPct_MouseDown: spring-back cells pop up and raise BtnClick,
    ''' static cells stay down and raise StaticStateChanged. Releases on a different cell still act
    ''' on mCurBtn.
    ''' </summary>
    Private Sub mPct_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles mPct.MouseUp
        If Me.mPct.Visible = False Then Exit Sub
        If Me.mEnabled = False Then Exit Sub

        ' Raises BtnClick with index 0 only when Ⅹマウスイベント検査2023 with 1320 returns True for this
        ' right release.
        If Me.mCellColorSetEnabled = False And mBtnTipTextUse = False And e.Button = Windows.Forms.MouseButtons.Right Then
            If Ⅹマウスイベント検査2023(1320, e) Then
                If e.Button = Windows.Forms.MouseButtons.Right Then
                    RaiseEvent BtnClick(0, vbCrLf)
                End If
            End If
            Exit Sub
        End If

        ' With per-cell colors on, a right release over a cell asks the host for that cell's
        ' colors; with the editor in use, the right press has already been handled.
        If e.Button = Windows.Forms.MouseButtons.Right Then

            If mBtnTipTextUse = True Then Exit Sub
            If mCellColorSetEnabled = True Then
                Dim wBtn1 As Int32 : wBtn1 = zzGetIndex(e.X, e.Y)
                If wBtn1 > 0 Then
                    RaiseEvent セルカスタムカラーを設定してください(wBtn1)
                End If
            End If
            Exit Sub
        End If

        If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
        If mCurBtn = 0 Then Exit Sub
        ' In static mode the cell was marked down on press; here the others are released and
        ' ButtonPushUpDown runs with mIsMoseEvent set so its equal-value guard does not stop the
        ' redraw and event.
        If mUpdn0_Stac1 = 1 Then '//マウスUPでスタティック指定の場合
            If Me.mButtonPushOnlyOneSelect = True Then
                gggbol = zzPushOneDownOthersUp(mCurBtn)
            End If
            If mDT(mCurBtn).updn = True Then
                mIsMoseEvent = True
                ButtonPushUpDown(mCurBtn) = True
                mIsMoseEvent = False
            End If
        Else
            ' mCurBtn is cleared before BtnClick is raised, so a handler sees no pending press.
            mDT(mCurBtn).updn = False
            gggbol = Draw(mCurBtn)
            Dim ix As Int32 : ix = mCurBtn : mCurBtn = 0
            RaiseEvent BtnClick(ix, mDT(ix).text)
        End If

    End Sub
    ''' <summary>
    ''' Places the open editor over its cell, stretched from the cell's left edge to the right edge
    ''' of the last cell, and the OK button one cell width to its left in parent coordinates; for a
    ''' cell at X 100, width 95 and gap 5, the button's left is the picture box's left + 1.
    ''' </summary>
    Private Function zzTipTextPostSizeSet() As Boolean
        If mTipText Is Nothing Then Return False
        If mTipText.Visible = False Then Return False
        If mTipIndex > 0 Then
            With mDT(mTipIndex).rcag
                mTipText.Font = mPct.Font


                Dim wWidth2 As Int32 = mDT(mDTmax).rcag.Right - .Left

                mTipText.SetBounds(.Left, .Top, wWidth2, .Height, BoundsSpecified.All)


                mbtnOK.Parent = mPct.Parent : mbtnOK.Font = mPct.Font
                mbtnOK.SetBounds(mPct.Left + .Left - .Width - mSpaSizeCurXY + 1, mPct.Top + .Top + 1, .Width - 1, .Height - 1, BoundsSpecified.All)
                mbtnOK.Visible = True : mbtnOK.BringToFront()
            End With
        End If
        Return True
    End Function
    Private Sub mTipText_ImeModeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mTipText.ImeModeChanged
        RaiseEvent IMEmodeColorを設定してください(mTipText)
    End Sub
    Private Sub mTipText_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mTipText.TextChanged
        ' Multiline lets Enter insert CRLF, which is stored as "~" so the cell text stays on one
        ' line; the hover label, when shown, mirrors the edit.
        Dim wstr As String = ⅩVBStrLeft(mTipText.Text, cボタンテキストMax)
        mTipStr = ⅩStrChgOldStrNewStr(wstr, vbCrLf, "~")
        If mLblCurText.Visible Then mLblCurText.Text = mTipStr
        qqqqq(mTipStr)
    End Sub
    ''' <summary>
    ''' Clearing mTipIndex first makes the LostFocus handler hide the editor without storing its
    ''' text.
    ''' </summary>
    Friend Function Do_TipText_Hide_IF() As Boolean
        If mTipText Is Nothing Then Return False
        If mTipText.Visible = True Then
            mTipIndex = 0 : mTipText_LostFocus(Nothing, Nothing)
        End If
    End Function
    ''' <summary>
    ''' Hides the editor and commits its text to the cell; an emptied editor leaves the cell text
    ''' unchanged, and the edit state is always cleared afterwards.
    ''' </summary>
    Private Sub mTipText_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles mTipText.LostFocus
        mbtnOK.Visible = False
        mTipText.Visible = False
        If mTipIndex > 0 And mTipStr <> "" Then
            RaiseEvent CellTextByIndexChanged(mTipIndex, mTipStr)

            If Me.CellButtonText(mTipIndex) <> mTipStr Then Me.CellButtonText(mTipIndex) = mTipStr
        End If
        mTipIndex = 0 : mTipStr = ""
    End Sub
    Private Sub mbtnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mbtnOK.Click
        mTipText_LostFocus(Nothing, Nothing)
    End Sub


    ''' <summary>
    ''' Focus returning to the grid hides the editor if it is still shown.
    ''' </summary>
    Private Sub mPct_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles mPct.GotFocus
        If mTipText Is Nothing Then Exit Sub
        If mTipText.Visible = True Then
            mTipText.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' While the hover label is shown and the editor is closed, shows the text of the cell under
    ''' the pointer; the comparison is by text, so moving between two cells with the same text
    ''' raises no event.
    ''' </summary>
    Private Sub mPct_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles mPct.MouseMove
        If mLblCurText.Visible = False Then Exit Sub
        If mTipText IsNot Nothing Then
            If mTipText.Visible = True Then Exit Sub
        End If
        Dim wx As Int32 = e.X, wy As Int32 = e.Y
        Dim wIndex As Int32 = zzGetIndex(wx, wy)
        If wIndex = 0 Then Exit Sub
        If mLblCurTextStr = mDT(wIndex).text Then Exit Sub
        mLblCurTextStr = mDT(wIndex).text
        With mLblCurText
            If .Visible = True Then
                .Text = mLblCurTextStr
                .Refresh()
                RaiseEvent ユーザー定義ボタンの選択がマウス異動で変更されました(mPct, mLblCurTextStr)
            End If
        End With
    End Sub
    ''' <summary>
    ''' Clearing the remembered text makes re-entering the same cell update the label again.
    ''' </summary>
    Private Sub mPct_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles mPct.MouseLeave
        With mLblCurText
            If .Visible = True Then
                mLblCurTextStr = ""
                .Text = mLblCurTextStr
                .Refresh()
            End If
        End With

    End Sub
    ''' <summary>
    ''' Returns the first cell whose rectangle holds the point, or 0 for gaps and points outside the
    ''' grid.
    ''' </summary>
    Private Function zzGetIndex(ByVal x As Int32, ByVal y As Int32) As Int32
        For cIdx = 1 To mDTmax
            If mDT(cIdx).rcag.Contains(x, y) Then Return cIdx
        Next
        Return 0
    End Function
    Friend ReadOnly Property ControlBase() As Control
        Get
            Return mPct
        End Get
    End Property
    Public Property Parent() As Control
        Get
            Return mPct.Parent
        End Get
        Set(ByVal value As Control)
            mPct.Parent = value
        End Set
    End Property
    ''' <summary>
    ''' Only the picture box and hover label are created here; the grid itself needs Make.
    ''' </summary>
    Public Sub New()
        mPct = New System.Windows.Forms.PictureBox
        mLblCurText = New System.Windows.Forms.Label

    End Sub
    ''' <summary>
    ''' Answers the dialog's request with the current font, the size percent turned into a 0 to 4
    ''' index, and the shared colors.
    ''' </summary>
    Friend Sub ooDlgColorFont_フォント名とサイズと色のデーターをください(ByRef wFontName As String, ByRef wFontSizeIdx_0_4 As Int32, ByRef wFontBold As Boolean, ByRef wBackColorUP As Int32, ByRef wForeColorUP As Int32, ByRef wBackColorDN As Int32, ByRef wForeColorDN As Int32) Handles ooDlgFontColor.フォント名とサイズと色のデーターをください
        wFontName = mPct.Font.Name
        wFontSizeIdx_0_4 = zzFontSizePercent_to_0_4(0, mFontSizePercent)
        wFontBold = mPct.Font.Bold
        wBackColorUP = mUP背
        wForeColorUP = mUP字
        wBackColorDN = mDN背
        wForeColorDN = mDN字
    End Sub
    ''' <summary>
    ''' Also called by PropartysRW when loading. Colors are stored without a redraw of their own;
    ''' the repaint comes from FontGetSet, which rebuilds the font from the size index table with
    ''' size 0 so it follows the cell size.
    ''' </summary>
    Friend Sub ooDlgColorFont_フォント名とサイズと色を設定してください(ByVal rFontName As String, ByVal rFontSizeIdx_0_4 As Int32, ByRef rFontBold As Boolean, ByVal rBackColorUP As Int32, ByVal rForeColorUP As Int32, ByVal rBackColorDN As Int32, ByVal rForeColorDN As Int32) Handles ooDlgFontColor.フォント名とサイズと色を設定してください
        mUP背 = rBackColorUP
        mUP字 = rForeColorUP
        mDN背 = rBackColorDN
        mDN字 = rForeColorDN
        mFontSizePercent = zzFontSizePercent_to_0_4(1, rFontSizeIdx_0_4)
        gggbol = FontGetSet(1, rFontName, 0, rFontBold)
    End Sub
End Class
