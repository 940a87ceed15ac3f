' Builds an on-screen keyboard inside a host Panel. A SplitContainer puts the output TextBox on
' top. Below it sit a row of edit keys (KEDT), a column of mode keys (KCHG), a 10 by 10 character
' grid (KBOD) and the 五clsJisho dictionary list. A KCHG press, or an index key in the kanji grids,
' finds a caption set in sws by tag and copies its captions into KBOD; a KBOD click inserts its
' caption into the TextBox. Expected order: New, Make, then DrawEnabled = True and SizeChange,
' then firstShow. PropartysRW saves and restores the settings as one delimited string.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms.Form
Imports System.Drawing.Drawing2D

Public Class 五clsMelbemex


    ''' <summary>
    ''' Dialog for editing the U1 and U2 caption tables. Its ボタンTextChanged event turns a 0-based
    ''' row and column into a KBOD key index and goes through KBOD_TextChg.
    ''' </summary>
    Private WithEvents DlgKeyEdit As frmMelbemexEdit

    ''' <summary>
    ''' These two menu items only relay to the host through events; the class itself neither shows
    ''' an about box nor closes anything.
    ''' </summary>
    Public Event イベント_このアプリについて_DlgShow_Click()
    Public Event イベント_このアプリを終了_Click()

    ''' <summary>
    ''' Raised after the IME key toggles TBOX between Hiragana and Off, carrying the mode just set.
    ''' </summary>
    Public Event IMEChangedByBtnClick(ByVal rNewImeMode As ImeMode)


    ''' <summary>
    ''' Raised for each KBOD click that produces text outside 辞書 mode and is not taken by JISHO; the
    ''' text already has every "~" turned into vbCrLf.
    ''' </summary>
    Public Event BtnCharClick(ByVal rIndex As Integer, ByVal rChar As String)
    ''' <summary>
    ''' Raised with the KEDT caption for every edit key except IME; for ● it is raised before the
    ''' menu opens.
    ''' </summary>
    Public Event BtnEditClick(ByVal rCellCaption As String)
    ''' <summary>
    ''' Raised on every KCHG static state change, both press and release, with that key's caption
    ''' rather than the resulting mode tag.
    ''' </summary>
    Public Event MelbemexModeChange(ByVal rNewMode As String)

    ''' <summary>
    ''' Raised from SizeChange after the three grids are laid out, with the SplitContainer's new
    ''' size.
    ''' </summary>
    Public Event Resize(ByVal rNewWidth As Integer, ByVal rNewHeight As Integer)


    ''' <summary>
    ''' KEDT is the 13-key edit row, KCHG the 10-key mode column and KBOD the 10 by 10 character
    ''' grid. Make fixes their cell counts and SizeChange their bounds; handlers address cells by
    ''' 1-based index.
    ''' </summary>
    Private WithEvents KEDT As 五clsButtons
    Private WithEvents KCHG As 五clsButtons
    Private WithEvents KBOD As 五clsButtons
    ''' <summary>
    ''' Output text box in SPRT.Panel1; hidden while the dictionary is in edit mode.
    ''' </summary>
    Private WithEvents TBOX As TextBox
    Private WithEvents SPRT As SplitContainer

    ''' <summary>
    ''' Set at the end of Make. The menu, dialog and color handlers dereference it, so they need
    ''' Make to have run first.
    ''' </summary>
    Private mParent As Panel = Nothing
    ''' <summary>
    ''' SPRT.Panel2, used to turn KEDT cell coordinates into a menu position.
    ''' </summary>
    Private mParentMelbemex As Panel = Nothing
    ''' <summary>
    ''' Label on the top-level form that JISHO_JishoModeChange shows only in dictionary edit mode.
    ''' </summary>
    Private m辞書編集モードラベル As Label = Nothing

    Private WithEvents ooDlgFontColor As 四frmDlgBtnsFontColor
    ''' <summary>
    ''' Integer color values for TBOX. The STD pair applies while ImeMode is Off or Alpha, the IME
    ''' pair for any other mode (see TextBoxImeModeChanged). PropartysRW saves and loads all four.
    ''' </summary>
    Private mTBOXSTDc背 As Integer = &HFFFFFF
    Private mTBOXSTDc字 As Integer = &H0
    Private mTBOXIMEc背 As Integer = &HFFFF40
    Private mTBOXIMEc字 As Integer = &H0

    Private WithEvents ooDlgCellColor As frmDlgBtnsFontColorEX
    ''' <summary>
    ''' Frame drawn around the KEDT or KCHG cell whose custom color dialog is open; hidden again
    ''' when the dialog returns.
    ''' </summary>
    Private mCellBtnWakuBox As 五clsWakuwaku

    Private WithEvents mMenu As Windows.Forms.ContextMenuStrip
    Private WithEvents ooDlgListFont As frmDlgListFont

    ''' <summary>
    ''' Caption sets, 1-based, with element 0 unused; swx is the last filled index. zInitializeOp's
    ''' order makes entries 1 to 10 line up with KCHG keys 1 to 10, with 9 and 10 being U1 and U2.
    ''' The kanji lists follow from 11.
    ''' </summary>
    Private sws() As keys
    Private swx As Integer
    ''' <summary>
    ''' Separator between captions in the U1 and U2 sets. A set with a non-empty separator holds
    ''' variable-length captions instead of fixed-width slots.
    ''' </summary>
    Private Const cUserKeyCapCut As String = ChrW(24)
    ''' <summary>
    ''' Set True in zInpSwChange when a kanji index key leads to a kanji list, and cleared at the
    ''' start of each call.
    ''' </summary>
    Private flgKanShowDoing As Boolean
    ''' <summary>
    ''' True while the 漢 mode key is down. KBOD_BtnClick then outputs text only from a shown kanji
    ''' list.
    ''' </summary>
    Private m漢字モード As Boolean = False

    Private Const c32 As String = " "
    ''' <summary>
    ''' Captions matched in KEDT_BtnClick. They are also the texts given to KEDT in Make, so both
    ''' places must change together.
    ''' </summary>
    Private Const EDIME As String = "IME"
    Private Const EDRET As String = "改行"
    Private Const EDBS As String = "BS"
    Private Const EDDEL As String = "DEL"
    Private Const EDコピー As String = "Copy"
    Private Const EDクリア As String = "Clear"
    Private Const ED設定 As String = "●"

    ''' <summary>
    ''' Mode tags double as KCHG captions and as sws KeyTag values, which is how a KCHG press finds
    ''' its caption set.
    ''' </summary>
    Private Const tag辞書 As String = "辞書"
    Private Const tagあ As String = "あ"
    Private Const tagア As String = "ア"
    Private Const tagｱｧ As String = "ｱｧ"
    Private Const tagＡ As String = "Ａ"
    Private Const tagAa As String = "Aa"
    Private Const tag漢 As String = "漢"
    Private Const tag記号 As String = "※"
    Private Const tagUser1 As String = "U1"
    Private Const tagUser2 As String = "U2"
    ''' <summary>
    ''' Caption of KBOD key 100 in the 漢 index grid. zInpSwChange tests key 100 against it, or
    ''' against "+", to tell the index grid from a kanji list.
    ''' </summary>
    Private Const BtnCapRetあ As String = "あ"

    ''' <summary>
    ''' Menu texts for the font and color dialog: 0 to 3 read settings from a part, 4 is a
    ''' separator, and 5 to 8 write to a part. The click handler selects by these exact strings.
    ''' </summary>
    Private Const FCmnuText0 As String = "テキストボックスから読込"
    Private Const FCmnuText1 As String = "編集ボタンから読込"
    Private Const FCmnuText2 As String = "モード切替ボタンから読込"
    Private Const FCmnuText3 As String = "メインボタンから読込"
    Private Const FCmnuText4 As String = "-------------------------------"
    Private Const FCmnuText5 As String = "●テキストボックスに設定"
    Private Const FCmnuText6 As String = "●編集ボタンに設定"
    Private Const FCmnuText7 As String = "●モード切替ボタンに設定"
    Private Const FCmnuText8 As String = "●メインボタンに設定"

    Private WithEvents JISHO As 五clsJisho
    ''' <summary>
    ''' The dictionary list takes a quarter of Panel2's width, held between 80 and 300 pixels, with
    ''' a 5-pixel gap before KCHG.
    ''' </summary>
    Private Const cJishoWIdthHi As Single = 0.25F
    Private Const cJishoWIdthMin As Integer = 80
    Private Const cJishoWIdthMax As Integer = 300
    Private Const cJisho_Keys_SepWD As Integer = 5

    ''' <summary>
    ''' Presses KCHG key 1 and runs TBOX_TextChanged once, so BS, DEL, Copy and Clear start in the
    ''' state matching the text box. There is no Return, so the function yields False.
    ''' </summary>
    Friend Function firstShow() As Boolean

        KCHG.ButtonPushUpDown(1) = True
        TBOX_TextChanged(Nothing, Nothing)

    End Function


    Private mDrawEnabled As Boolean = False
    ''' <summary>
    ''' Forwards to all three button grids; SizeChange does nothing while this is False.
    ''' </summary>
    Public Property DrawEnabled() As Boolean
        Get
            Return mDrawEnabled
        End Get
        Set(ByVal Value As Boolean)
            If mDrawEnabled = Value Then Exit Property
            mDrawEnabled = Value

            KEDT.DrawEnable = Value

            KCHG.DrawEnable = Value
            KBOD.DrawEnable = Value
        End Set
    End Property


    Private mCurrentTag As String
    ''' <summary>
    ''' Current caption-set tag: a KCHG caption or a kanji list tag such as カ1. KBOD_TextChg,
    ''' KBOD_BtnClick and the color code branch on it.
    ''' </summary>
    Public Property MelbemexMode() As String
        Get
            Return mCurrentTag
        End Get
        Set(value As String)
            If mCurrentTag = value Then Exit Property
            mCurrentTag = value
        End Set
    End Property


    ''' <summary>
    ''' Set while SizeChange moves the splitter itself, so SPRT_SplitterMoved does not re-enter
    ''' SizeChange.
    ''' </summary>
    Private mEvent_SPRT_SplitterMoved_ByReSize As Boolean = False
    ''' <summary>
    ''' Starts True so splitter events raised while Make configures SPRT and TBOX are ignored.
    ''' </summary>
    Private mMake_ing As Boolean = True
    ''' <summary>
    ''' Splitter position read by PropartysRW. The next SizeChange applies it once and resets it to
    ''' 0.
    ''' </summary>
    Private mSplitterDistance As Integer = 0
    ''' <summary>
    ''' The number 260 in full-width digits, used in help texts; it matches the 260-character cut in
    ''' KBOD_TextChg.
    ''' </summary>
    Private mStrボタンテキストMaxLen As String = StrConv(CStr(260), VbStrConv.Wide)

    '親とサイズセットする時に コルコルがらみ
    Friend Function Make(ByVal rParentCont As Panel, ByVal rTextBoxHight比率 As Single) As Boolean

        rParentCont.BackColor = rParentCont.TopLevelControl.BackColor
        ' Drawing stays off for the whole build. As a result, the SizeChange call near the end
        ' returns early, and the grids get their real bounds only when the host enables drawing.
        DrawEnabled = False

        Try

            mMake_ing = True

            With SPRT
                Dim mSprtHight As Integer = rParentCont.Height
                .Parent = rParentCont
                .SplitterWidth = 15
                .Orientation = Orientation.Horizontal
                ' Temporary square bounds; SizeChange later fits SPRT to the parent's client area.
                .SetBounds(0, 0, mSprtHight, mSprtHight, BoundsSpecified.All)
                .Panel1MinSize = cJishoWIdthMin
                .Panel2MinSize = 240
                ' The text area gets height times the ratio, bounded by Panel1MinSize and half the
                ' height. Height 600 with ratio 0.3 gives 180; ratio 0.1 gives 60, which is raised
                ' to 80.
                .SplitterDistance = Ⅹ数値範囲Int(.Panel1MinSize, CInt(mSprtHight * 0.5), CInt(mSprtHight * rTextBoxHight比率))

                .BackColor = rParentCont.BackColor
            End With


            With TBOX
                .Parent = SPRT.Panel1
                .MaxLength = 5000
                .Multiline = True
                .ScrollBars = ScrollBars.Both
                .BorderStyle = BorderStyle.Fixed3D


                .WordWrap = False
                ' Starts with IME off so TextBoxImeModeChanged picks the STD colors; the IME key
                ' toggles it.
                .ImeMode = ImeMode.Off
                ' Needed for TBOX_DragOver and TBOX_DragDrop to receive drops.
                .AllowDrop = True
                .Font = .Parent.Font
                .SetBounds(0, 0, SPRT.ClientRectangle.Width, SPRT.ClientRectangle.Height - 1, BoundsSpecified.All)
                ' Keeps the selection shown while focus is on the keys, since key output replaces
                ' SelectedText.
                .HideSelection = False


            End With

            With m辞書編集モードラベル
                ' Parented to the form rather than to SPRT so it can sit above the key grids.
                .Parent = rParentCont.TopLevelControl
                .Visible = False
                .SetBounds(30, 30, cJishoWIdthMax, 40, BoundsSpecified.All)
                gggbol = Ⅹコントロールフォント変更(m辞書編集モードラベル, "メイリオ", 18)
                .Text = "辞書編集モード実行中"

            End With


            ' From here on, a splitter move by the user reaches SizeChange.
            mMake_ing = False

            Dim rW As Integer = SPRT.Panel2.ClientRectangle.Width
            Dim rH As Integer = SPRT.Panel2.ClientRectangle.Height

            ' Placed between captions in each AllButtonText string below.
            Dim mStringキー以外 As String = "|,.|"
            With KEDT
                .Parent = SPRT.Panel2
                ' One row of 13 cells. Their 1-based order fixes the indices used elsewhere: 1
                ' IME, 8 改行, 9 BS, 10 DEL, 11 Copy, 12 Clear, 13 ●.
                .Make(SPRT.Panel2, False, 0, 0, 0, rW, 30, 13, 1, 0.05, "", 40)
                .TextVposOffSetPercent = 4

                .AllButtonText = EDIME & mStringキー以外 &
                                 "半角" & mStringキー以外 &
                                 "全角" & mStringキー以外 &
                                 "'" & mStringキー以外 &
                                 """" & mStringキー以外 &
                                 "&" & mStringキー以外 &
                                 "*" & mStringキー以外 &
                                 EDRET & mStringキー以外 &
                                 EDBS & mStringキー以外 &
                                 EDDEL & mStringキー以外 &
                                 EDコピー & mStringキー以外 &
                                 EDクリア & mStringキー以外 &
                                 ED設定 & mStringキー以外

                gggbol = .ColorsAllSetByInteger(&HE0BD, &HA00000, &HE0BD, &HA00000)

                .CellColorSetEnabled = True
                ' Per-cell colors for IME (1), 改行 (8), Clear (12) and ● (13); all other cells use
                ' the group colors.
                .CellColorExGetSet(1, 1, &H800080, &HFFFFFF, &H800080, &HFFFFFF, False)
                .CellColorExGetSet(1, 8, &H60E040, &H800000, &H60E040, &H800000, False)
                .CellColorExGetSet(1, 12, &HE0E040, &H0, &HE0E040, &H0, False)
                .CellColorExGetSet(1, 13, &H800000, &HFFFFFF, &H800000, &HFFFFFF, False)


            End With


            With KCHG
                .DoTrimText = True
                .Parent = SPRT.Panel2

                ' One column of 10 cells whose captions, in order, match sws entries 1 to 10.
                .Make(SPRT.Panel2, False, 1, 0, 30, 50, rH - 30, 1, 10, 0.05, "", 40)
                .TextVposOffSetPercent = 4

                .AllButtonText = tag辞書 & mStringキー以外 &
                                 "あ" & mStringキー以外 &
                                 "ア" & mStringキー以外 &
                                 tagｱｧ & mStringキー以外 &
                                 "Ａ" & mStringキー以外 &
                                 tagAa & mStringキー以外 &
                                 "漢" & mStringキー以外 &
                                 "※" & mStringキー以外 &
                                 tagUser1 & mStringキー以外 &
                                 tagUser2 & mStringキー以外

                gggbol = .ColorsAllSetByInteger(&HC01960, &HFFFFFF, &HFFA1DA, &H0)

                .CellColorSetEnabled = True
                ' Custom colors on the 辞書 key also drive the KBOD and JISHO colors in 辞書 mode,
                ' through KBOD_tag辞書_OnOff_ColorSet.
                .CellColorExGetSet(1, 1, &H5500, &HFFFFFF, &H95FFA7, &HA00040, False) '辞書ボタン

                .CellColorExGetSet(1, 9, &HFF0000, &HFFFFFF, &HFFFF00, &H0, False) 'User1ボタン
                .CellColorExGetSet(1, 10, &HFF0000, &HFFFFFF, &HFFFF00, &H0, False) 'User2ボタン

            End With

            With KBOD
                .DoTrimText = False

                .Parent = SPRT.Panel2

                ' Ten by ten main grid; its captions come from zInpSwChange, not from a caption
                ' string here.
                .Make(SPRT.Panel2, True, 0, 50, 30, rW - 50, rH - 30, 10, 10, 0.05, "", 45)

                .TextVposOffSetPercent = 4
                ' Remembered as the KBOD colors for modes other than 辞書, so
                ' KBOD_tag辞書_OnOff_ColorSet can restore them after 辞書 mode recolors the grid.
                KBODcurUB = &HC0FFFF : KBODcurUF = &HA00040 : KBODcurDB = &HC0FFFF : KBODcurDF = &HA00040
                gggbol = .ColorsAllSetByInteger(&HC0FFFF, &HA00040, &HC0FFFF, &HA00040)
                .CellColorSetEnabled = False
            End With

            With mCellBtnWakuBox
                ' Placed on the form so the frame can surround cells of either grid.
                .aa_Make(rParentCont.TopLevelControl, 4, Color.Red)
                .Visible = False
            End With


            ' Fills sws. It must run before any KCHG press, since zInpSwChange looks captions up
            ' there.
            Call zInitializeOp()


            mParent = rParentCont
            mParentMelbemex = SPRT.Panel2

            ' Returns at once here because DrawEnabled is False.
            gggbol = SizeChange(rParentCont)

            ' JISHO is placed inside Panel2 after the grids exist; SizeChange then sizes it next
            ' to KCHG.
            gggbol = JISHO.Make(SPRT.Panel2)

            Return True

        Catch ex As Exception
            ' Any failure is reported in a message box and Make returns False.
            MsgBox("ERROR in 五clsMelbemex.Make()" & vbCrLf & ex.ToString)
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Opens the font and color dialog, owned by the parent's form; its events are served by the
    ''' ooDlgFontColor handlers. The result is always False.
    ''' </summary>
    Friend Function FontColorSetDlgShow(Optional rShowPosX As Integer = 0, Optional rShowPosY As Integer = 0) As Boolean


        FontColorSetDlgShow = False

        ooDlgFontColor = New 四frmDlgBtnsFontColor

        gggbol = ooDlgFontColor.aaダイアログ_色とフォント設定_Show1(mParent.TopLevelControl, "キーボックスのフォントと色を設定", rShowPosX, rShowPosY, True)

        If ooDlgFontColor IsNot Nothing Then ooDlgFontColor.Dispose()

    End Function

    ''' <summary>
    ''' KBOD group colors (Up back, Up fore, Down back, Down fore) kept for modes other than 辞書,
    ''' which borrows the 辞書 key's colors instead.
    ''' </summary>
    Private KBODcurUB As Integer
    Private KBODcurUF As Integer
    Private KBODcurDB As Integer
    Private KBODcurDF As Integer

    ''' <summary>
    ''' Open0_Save1 = 0 parses dstr, applies it and returns an empty string. Any other value returns
    ''' ten fields joined by SDIV4, with items inside a field joined by SDIV3. The fields are:
    ''' window colors, splitter position, TBOX font and colors, KEDT, KCHG, KBOD, KBOD colors, U1
    ''' captions, U2 captions, dictionary font. The item counts checked on load follow what save
    ''' writes, so both sides must change together.
    ''' </summary>
    Friend Function PropartysRW(ByVal Open0_Save1 As Integer, ByVal dstr As String) As String

        Try

            Dim wResult As String = ""
            If Open0_Save1 = 0 Then
                '+++++読み込み+++++
                Dim rCapStr() As String = {""}
                ' Anything other than exactly ten fields is ignored, leaving the current settings
                ' untouched.
                If Ⅹ文をカットして配列にする(dstr, SDIV4, rCapStr, False) = 10 Then
                    Dim wValues() As String = {""}
                    Dim rCount As Integer = Ⅹ文をカットして配列にする(rCapStr(1), SDIV3, wValues, False)
                    Try
                        ' The window colors go through the cell color handler with an empty part
                        ' name, which recolors the form, the parent and SPRT.
                        If rCount = 2 Then
                            '色
                            Call ooDlgCellColor_色を設定してください("", 0, CInt(Val(wValues(1))), CInt(Val(wValues(2))), 0, 0)
                        End If

                        ' Only stored here; applied by the next SizeChange once drawing is
                        ' enabled.
                        mSplitterDistance = CInt(Val(rCapStr(2)))

                    Catch ex As Exception
                    End Try

                    If Ⅹ文をカットして配列にする(rCapStr(3), SDIV3, wValues, False) >= 5 Then
                        'TBOX のフォント
                        Dim rFontName As String = wValues(1)
                        ' Size is kept between 10 and 22. The bold item is the saved True or False
                        ' text; italic and underline come from the current font.
                        Dim rFontSize As Single = Math.Max(10, Math.Min(22, Val(wValues(2))))
                        Dim rStyle As FontStyle = IIf(wValues(3), FontStyle.Bold, FontStyle.Regular) Or (TBOX.Font.Style And (FontStyle.Italic Or FontStyle.Underline))
                        gggbol = Ⅹコントロールフォント変更(TBOX, rFontName, rFontSize, rStyle)
                        mTBOXSTDc背 = Val(wValues(4)) : mTBOXSTDc字 = Val(wValues(5)) : mTBOXIMEc背 = Val(wValues(6)) : mTBOXIMEc字 = Val(wValues(7))
                        ' Reapplies the STD or IME colors for the current ImeMode.
                        TBOX_ImeModeChanged(Nothing, Nothing)
                    End If

                    '部品
                    gggstr = KEDT.PropartysRW(Open0_Save1, rCapStr(4))
                    gggstr = KCHG.PropartysRW(Open0_Save1, rCapStr(5))
                    gggstr = KBOD.PropartysRW(Open0_Save1, rCapStr(6))

                    If Ⅹ文をカットして配列にする(rCapStr(7), SDIV3, wValues, False) = 4 Then
                        KBODcurUB = Val(wValues(1))
                        KBODcurUF = Val(wValues(2))
                        KBODcurDB = Val(wValues(3))
                        KBODcurDF = Val(wValues(4))
                    End If

                    ' Whole caption strings, separators included, restored into the U1 and U2 sets
                    ' (sws 9 and 10).
                    sws(9).CapsStr = rCapStr(8)

                    sws(10).CapsStr = rCapStr(9)


                    If Ⅹ文をカットして配列にする(rCapStr(10), SDIV3, wValues, False) = 3 Then
                        Dim rFontName As String = wValues(1)
                        ' Dictionary font size is held between 8 and 30.
                        Dim rFontSize As Integer = Math.Max(8, Math.Min(30, Val(wValues(2))))
                        Dim rFontBold As Boolean = CBool(wValues(3))

                        gggbol = JISHO.フォントを設定してください(rFontName, rFontSize, rFontBold, False)
                    End If

                    Call JISHO.JishoModeCange(JISHO.ReadMode, True, Nothing)

                End If
            Else

                '色
                wResult = wResult & ⅩColor構造体_to_色値(mParent.BackColor) & SDIV3 & ⅩColor構造体_to_色値(mParent.ForeColor) & SDIV4

                '分割位置
                wResult = wResult & SPRT.SplitterDistance & SDIV4

                'フォント

                With TBOX.Font
                    ' Seven items: name, size, bold, then STD back, STD fore, IME back, IME fore.
                    wResult = wResult & .Name & SDIV3 & .Size & SDIV3 & .Bold & SDIV3 & mTBOXSTDc背 & SDIV3 & mTBOXSTDc字 & SDIV3 & mTBOXIMEc背 & SDIV3 & mTBOXIMEc字 & SDIV3 & SDIV4
                End With

                '部品
                wResult = wResult & KEDT.PropartysRW(Open0_Save1, "") & SDIV4
                wResult = wResult & KCHG.PropartysRW(Open0_Save1, "") & SDIV4
                wResult = wResult & KBOD.PropartysRW(Open0_Save1, "") & SDIV4

                ' The stored KBOD group colors, not the 辞書-mode colors KBOD may be showing.
                wResult = wResult & KBODcurUB & SDIV3 & KBODcurUF & SDIV3 & KBODcurDB & SDIV3 & KBODcurDF & SDIV3 & SDIV4


                wResult = wResult & sws(9).CapsStr & SDIV4

                wResult = wResult & sws(10).CapsStr & SDIV4

                'フォント
                Dim rFontName As String = ""
                Dim rFontSize As Integer
                Dim rFontBold As Boolean

                gggbol = JISHO.フォントデーターをください(rFontName, rFontSize, rFontBold)

                wResult = wResult & rFontName & SDIV3 & rFontSize & SDIV3 & rFontBold & SDIV3 & SDIV4

                ' Saving the settings also writes any changed dictionary files.
                JISHO.SaveAllChangedFile()


            End If



            Return wResult

        Catch ex As Exception
            ' On error the caller gets an empty string, the same result as a successful load.
            MsgBox("ERROR in PropartysRW()" & vbCrLf & ex.ToString)
            Return ""
        End Try

    End Function


    Private mJishoAutoSave As Boolean

    Public Property JishoAutoSave() As Boolean
        Get
            Return mJishoAutoSave
        End Get
        Set(value As Boolean)
            If mJishoAutoSave = value Then Exit Property

            mJishoAutoSave = value
        End Set
    End Property


    Public ReadOnly Property JishoFolderCurrent() As String
        Get
            Return JISHO.JishoFileFolder
        End Get
    End Property


    ''' <summary>
    ''' Parent width (av), parent height (aw) and splitter distance (ax) at the last completed
    ''' layout.
    ''' </summary>
    Private ax, aw, av As Integer
    ''' <summary>
    ''' Fits SPRT to its parent, then divides Panel2: KEDT across the top, with the dictionary list,
    ''' KCHG and KBOD below. It returns early, yielding False, when drawing is disabled or when the
    ''' size and splitter match the last layout. The cache is written only after a full layout, so
    ''' calls skipped while drawing was off do not block the next one.
    ''' </summary>
    Friend Function SizeChange(ByVal rParentCont As Panel) As Boolean
        If av = rParentCont.Width And aw = rParentCont.Height And ax = SPRT.SplitterDistance Then Exit Function

        If Not mDrawEnabled Then Exit Function

        Me.mEvent_SPRT_SplitterMoved_ByReSize = True

        With SPRT
            .SetBounds(0, 0, .Parent.ClientRectangle.Width, .Parent.ClientRectangle.Height, BoundsSpecified.All)
            ' A nonzero saved distance counts as True under Option Strict Off; it is applied once
            ' and then cleared.
            If mSplitterDistance Then
                .SplitterDistance = mSplitterDistance
                mSplitterDistance = Nothing
            End If

        End With
        TBOX.SetBounds(0, 0, SPRT.Panel1.ClientRectangle.Width, SPRT.Panel1.ClientRectangle.Height, BoundsSpecified.All)
        mEvent_SPRT_SplitterMoved_ByReSize = False

        Dim rW As Integer = SPRT.Panel2.ClientRectangle.Width
        Dim rH As Integer = SPRT.Panel2.ClientRectangle.Height

        Dim rJISHOListWidth_Hi As Integer
        ' Example: Panel2 800 wide and 440 high gives a list width of 200 (a quarter of 800,
        ' within 80 to 300), KCHG starting at 205, and 595 pixels left for KCHG and KBOD.
        rJISHOListWidth_Hi = Ⅹ数値範囲Int(cJishoWIdthMin, cJishoWIdthMax, CInt(rW * cJishoWIdthHi))

        Dim rCapChgPadSize As Integer = rJISHOListWidth_Hi + cJisho_Keys_SepWD
        Dim rRestWidth As Integer = rW - rCapChgPadSize

        ' mKCHGTop is used as KCHG's width: 15 percent of the rest, kept within 20 to 400. With
        ' 595 left it is 89.
        Dim mKCHGTop As Integer = Ⅹ数値範囲Int(20, 400, CInt(rRestWidth * 0.15))

        ' mKBODTop is KEDT's height and the top of KCHG and KBOD: an eleventh of the height, kept
        ' within 20 to 150. A height of 440 gives 40.
        Dim mKBODTop As Integer = Ⅹ数値範囲Int(20, 150, CInt(rH / 11))

        gggbol = KEDT.PostSizeChange(0, 0, rW, mKBODTop)
        gggbol = KCHG.PostSizeChange(rCapChgPadSize, mKBODTop, mKCHGTop, rH - mKBODTop)
        ' KBOD takes what remains: with the numbers above it starts at x 294 and is 506 by 400.
        gggbol = KBOD.PostSizeChange(rCapChgPadSize + mKCHGTop, mKBODTop, rRestWidth - mKCHGTop, rH - mKBODTop)

        Me.mEvent_SPRT_SplitterMoved_ByReSize = False
        RaiseEvent Resize(SPRT.Width, SPRT.Height)

        ' Repositions the label over KBOD's first row now that KBOD has moved.
        gggbol = zKBOD_LblCurTextShowHide()

        av = rParentCont.Width
        aw = rParentCont.Height
        ' Recorded after the layout, so the check at the top compares against what was actually
        ' laid out.
        ax = SPRT.SplitterDistance


        ' The dictionary list shares KCHG's top and height and fills the width reserved to its
        ' left.
        gggbol = JISHO.SizeChange(False, 0, Me.KCHG.Top, rJISHOListWidth_Hi, Me.KCHG.Height)

        '最終のドラスティックの位置サイズが確定しないので、否定的なメッセージだけ処理するメソッドにする。
        gggbol = KBOD.Do_TipText_Hide_IF()

        Return True
    End Function


    ''' <summary>
    ''' Relays user splitter drags to SizeChange. It is ignored during Make and while SizeChange
    ''' moves the splitter itself.
    ''' </summary>
    Private Sub SPRT_SplitterMoved(sender As Object, e As SplitterEventArgs) Handles SPRT.SplitterMoved
        If mMake_ing Then Exit Sub
        If mEvent_SPRT_SplitterMoved_ByReSize Then Exit Sub
        gggbol = SizeChange(mParent)

    End Sub


    ''' <summary>
    ''' Stores a new caption for one KBOD key in the active user set and shows it. It acts only in
    ''' U1 or U2 mode and only for keys 1 to 100. An empty caption is ignored, so this path cannot
    ''' clear a key. Every path returns 0.
    ''' </summary>
    Private Function KBOD_TextChg(ByVal rKeyIndex As Integer, ByVal rNewCap As String) As Integer


        If rNewCap = "" Then Return Nothing

        '更新するキーインデックス
        If rKeyIndex < 1 Or rKeyIndex > 100 Then Return Nothing

        '更新するスワップインデックス
        Dim rswsIdx As Integer

        If MelbemexMode = tagUser1 Then
            rswsIdx = 9
        ElseIf MelbemexMode = tagUser2 Then
            rswsIdx = 10
        Else
            Return Nothing
        End If

        '元のデーターに変更を加える
        With Me.sws(rswsIdx)

            '古い文字列を配列に
            Dim mSTR配列() As String = {""}

            '現在の文字列を配列に
            Dim rCount As Integer
            ' Splits the set with its separator. Shorter lists are padded to 100 empty entries so
            ' any key index can be written.
            rCount = Ⅹ文をカットして配列にする(.CapsStr, .CapsStrCut, mSTR配列, False)

            If rCount < 100 Then

                ReDim Preserve mSTR配列(100)

                For ZZZ As Integer = rCount + 1 To 100

                    mSTR配列(ZZZ) = ""
                Next

            End If

            ' Captions longer than 260 characters are cut, and the set is rebuilt with the same
            ' separator.
            mSTR配列(rKeyIndex) = ⅩVBStrLeft(rNewCap, 260)
            .CapsStr = Ⅹ文を配列から作成(mSTR配列, .CapsStrCut, 1, -1, 2000)

            Me.KBOD.CellButtonText(rKeyIndex) = rNewCap
        End With

    End Function

    ''' <summary>
    ''' Moves the frame around cell Index of cont. The cell rectangle, taken relative to Panel2, is
    ''' shifted to form coordinates and widened by the line width on every side. Example: cell
    ''' (10,20)-(60,50), Panel2 offset (5,100) and line width 4 give a frame at (11,116) sized 58 by
    ''' 38.
    ''' </summary>
    Private Function zzCellBtnWakuBox_PosSet(ByVal cont As 五clsButtons, ByVal Index As Integer) As Boolean

        With mCellBtnWakuBox

            If cont Is Nothing Then Return False

            Dim mDestRCX1 As Integer
            Dim mDestRCY1 As Integer
            Dim mDestRCX2 As Integer
            Dim mDestRCY2 As Integer
            If Not cont.SizeGet_Cell(True, Index, mDestRCX1, mDestRCY1, mDestRCX2, mDestRCY2) Then Return False

            Dim rSX As Integer
            Dim rSY As Integer
            If Not ⅩMainControl_SubControl_Shift_XY(mParent.TopLevelControl, Me.SPRT.Panel2, rSX, rSY) Then Return False

            Dim mLW As Integer = .LineWidth
            .aa_位置サイズ_Set(rSX + mDestRCX1 - mLW, rSY + mDestRCY1 - mLW, mDestRCX2 - mDestRCX1 + mLW + mLW, mDestRCY2 - mDestRCY1 + mLW + mLW, mLW)

            .Visible = True
            .aa_BringToFront()

        End With

        Return True

    End Function


    ''' <summary>
    ''' Builds sws in a fixed order so entries 1 to 10 match KCHG keys 1 to 10, then appends one
    ''' kanji list per index key. Each fixed-width set is ten 10-key rows. An error ends the build
    ''' with a message box.
    ''' </summary>
    Private Function zInitializeOp() As Boolean
        On Error GoTo JJJEXIT
        swx = 0
        ' Element 0 stays empty; zDataIn grows the array by one per set.
        ReDim sws(swx)


        Dim rCap2Byte As String

        '単漢字

        rCap2Byte = ""
        ' With one-character keys, each character fills one key, row by row; full-width spaces are
        ' blank keys.
        rCap2Byte &= "あいうえおぁぃぅぇぉ"
        rCap2Byte &= "かきくけこがぎぐげご"
        rCap2Byte &= "さしすせそざじずぜぞ"
        rCap2Byte &= "たちつてとだぢづでど"
        rCap2Byte &= "なにぬねのばびぶべぼ"
        rCap2Byte &= "はひふへほぱぴぷぺぽ"
        rCap2Byte &= "まみむめも　　　　　"
        rCap2Byte &= "らりるれろ　　　　　"
        rCap2Byte &= "やゆよゃゅょ　　　　"
        rCap2Byte &= "わをんっゎー　　　　"
        gggbol = zDataIn(tag辞書, rCap2Byte, 1, "", "")

        rCap2Byte = ""
        rCap2Byte &= "あいうえおぁぃぅぇぉ"
        rCap2Byte &= "かきくけこがぎぐげご"
        rCap2Byte &= "さしすせそざじずぜぞ"
        rCap2Byte &= "たちつてとだぢづでど"
        rCap2Byte &= "なにぬねのばびぶべぼ"
        rCap2Byte &= "はひふへほぱぴぷぺぽ"
        rCap2Byte &= "まみむめも「」（）※"
        rCap2Byte &= "らりるれろ［］『』％"
        rCap2Byte &= "やゆよゃゅょ←→！？"
        rCap2Byte &= "わをんっゎー～、。／"
        gggbol = zDataIn(tagあ, rCap2Byte, 1, "", "") 'ひらがな

        rCap2Byte = ""
        rCap2Byte &= "アイウエオァィゥェォ"
        rCap2Byte &= "カキクケコガギグゲゴ"
        rCap2Byte &= "サシスセソザジズゼゾ"
        rCap2Byte &= "タチツテトダヂヅデド"
        rCap2Byte &= "ナニヌネノバビブベボ"
        rCap2Byte &= "ハヒフヘホパピプペポ"
        rCap2Byte &= "マミムメモ「」（）※"
        rCap2Byte &= "ラリルレロ［］『』％"
        rCap2Byte &= "ヤユヨャュョヵヶ！？"
        rCap2Byte &= "ワヲンッヮー～、。／"

        gggbol = zDataIn(tagア, rCap2Byte, 1, "", "")

        rCap2Byte = ""


        ' Half-width kana use two characters per key so voiced forms like ｶﾞ fit. Single letters
        ' are padded with a space, which zInpSwChange trims.
        rCap2Byte &= "ｱ ｲ ｳ ｴ ｵ ｧ ｨ ｩ ｪ ｫ "
        rCap2Byte &= "ｶ ｷ ｸ ｹ ｺ ｶﾞｷﾞｸﾞｹﾞｺﾞ"
        rCap2Byte &= "ｻ ｼ ｽ ｾ ｿ ｻﾞｼﾞｽﾞｾﾞｿﾞ"
        rCap2Byte &= "ﾀ ﾁ ﾂ ﾃ ﾄ ﾀﾞﾁﾞﾂﾞﾃﾞﾄﾞ"
        rCap2Byte &= "ﾅ ﾆ ﾇ ﾈ ﾉ ﾊﾞﾋﾞﾌﾞﾍﾞﾎﾞ"
        rCap2Byte &= "ﾊ ﾋ ﾌ ﾍ ﾎ ﾊﾟﾋﾟﾌﾟﾍﾟﾎﾟ"
        rCap2Byte &= "ﾏ ﾐ ﾑ ﾒ ﾓ ｢ ｣ ( ) # "
        rCap2Byte &= "ﾗ ﾘ ﾙ ﾚ ﾛ [ ] $ % & "
        rCap2Byte &= "ﾔ ﾕ ﾖ ｬ ｭ ｮ ' " & Chr(34) & " ! ? "
        rCap2Byte &= "ﾜ ｦ ﾝ ｯ ｰ , . ; : / "

        ' Key width 2 makes this a 200-character slot string.
        gggbol = zDataIn(tagｱｧ, rCap2Byte, 2, "", "")

        '全角英数
        rCap2Byte = ""
        rCap2Byte &= "ＡＢＣＤＥＦＧ（）Ⅰ"
        rCap2Byte &= "ａｂｃｄｅｆｇ＋－Ⅱ"
        rCap2Byte &= "ＨＩＪＫＬＭＮ×÷Ⅲ"
        rCap2Byte &= "ｈｉｊｋｌｍｎ±％Ⅳ"
        rCap2Byte &= "ＯＰＱＲＳＴＵ＝‰Ⅴ"
        rCap2Byte &= "ｏｐｑｒｓｔｕ≠＃Ⅵ"
        rCap2Byte &= "ＶＷＸＹＺ＿？！＄Ⅶ"
        rCap2Byte &= "ｖｗｘｙｚ＠∞￥＆Ⅷ"
        rCap2Byte &= "＜＞≦≧／＼§♪ⅨⅩ"
        rCap2Byte &= "０１２３４５６７８９"
        gggbol = zDataIn(tagＡ, rCap2Byte, 1, "", "")

        rCap2Byte = ""
        rCap2Byte &= "ABCDEFG()@"
        rCap2Byte &= "abcdefg{}+"
        rCap2Byte &= "HIJKLMN[]-"
        rCap2Byte &= "hijklmn*/="
        rCap2Byte &= "OPQRSTU<>^"
        rCap2Byte &= "opqrstu,.\"
        rCap2Byte &= "VWXYZ_;:*|"
        rCap2Byte &= "vwxyz_'" & Chr(34) & "?!"
        rCap2Byte &= "?!#$%&\|  "
        rCap2Byte &= "0123456789"
        gggbol = zDataIn(tagAa, rCap2Byte, 1, "", "")

        rCap2Byte = ""
        ' Index grid for the kanji lists. A letter repeated n times in a row opens n lists, chosen
        ' by position in zInpSwChange; key 100 holds the あ return key and spaces are blank keys.
        rCap2Byte &= "アイウエオ     "
        rCap2Byte &= "カカカキキクケケココ"
        rCap2Byte &= "ササ   シシシシシ"
        rCap2Byte &= "スセセソ      "
        rCap2Byte &= "タタチツテトト   "
        rCap2Byte &= "ナニヌネノ     "
        rCap2Byte &= "ハハヒフヘホ    "
        rCap2Byte &= "マミムメモ     "
        rCap2Byte &= "ラリルレロ     "
        rCap2Byte &= "ヤユヨ ワ    あ"

        gggbol = zDataIn(tag漢, rCap2Byte, 1, "", "") '漢字


        rCap2Byte = ""
        rCap2Byte &= "○◇□△▽●◆■▲▼"
        rCap2Byte &= "☆◎＠＃§★※＊＆〒"
        rCap2Byte &= "（）〔〕［］｛｝〈〉"
        rCap2Byte &= "《》「」『』【】㈱㈹"
        rCap2Byte &= "＋－±×÷＝≠＜＞≦"

        rCap2Byte &= "≧％／＼～…∞∴♂♀"
        rCap2Byte &= "①②③④⑤⑥⑦⑧⑨⑩"
        rCap2Byte &= "㎜㎝㎞㎎㎏㏄㎡℃￥＄"
        rCap2Byte &= "→←↑↓㊤㊥㊦㊧㊨ "
        rCap2Byte &= ".:,;㍾㍽㍼㍻㋿ "

        gggbol = zDataIn(tag記号, rCap2Byte, 1, "", "")

        ' User sets keep a whole phrase per key, separated by this character instead of fixed
        ' slots.
        Dim cキー以外のスペース As String = cUserKeyCapCut

        rCap2Byte = ""

        ' In these sets "~" stands for a line break; KBOD_BtnClick turns it into vbCrLf before
        ' inserting.
        rCap2Byte &= "U" & cキー以外のスペース & "s" & cキー以外のスペース & "e" & cキー以外のスペース & "r" & cキー以外のスペース & "1" & cキー以外のスペース &
                     "U" & cキー以外のスペース & "s" & cキー以外のスペース & "e" & cキー以外のスペース & "r" & cキー以外のスペース & "1" & cキー以外のスペース
        rCap2Byte &= "ユ" & cキー以外のスペース & "ー" & cキー以外のスペース & "ザ" & cキー以外のスペース & "ー" & cキー以外のスペース & "が" & cキー以外のスペース & "設" & cキー以外のスペース & "定" & cキー以外のスペース & "可" & cキー以外のスペース & "能" & cキー以外のスペース & "~" & cキー以外のスペース
        rCap2Byte &= "#Region " & Chr(34) & "xxxxxxx" & Chr(34) & "~#End Region~" & cキー以外のスペース &
                     "#If DEBUG Then~#Else~#End If~" & cキー以外のスペース &
                     "Option Strict Off~Option Explicit On~" & cキー以外のスペース &
                     "Imports VB = Microsoft.VisualBasic~" & cキー以外のスペース &
                     "Imports System.Windows.Forms.Form~" & cキー以外のスペース &
                     "Imports System.Drawing.Drawing2D~" & cキー以外のスペース &
                     "Imports System.IO~" & cキー以外のスペース & "~" & cキー以外のスペース & "~" & cキー以外のスペース & "~" & cキー以外のスペース
        rCap2Byte &= "For @ = @ To @~    If @ Then Exit For~Next~" & cキー以外のスペース &
                     "Do While @~    If @ Then Exit Do~Loop~" & cキー以外のスペース &
                     "If @ Then~ElseIf @ Then~Else~End If~" & cキー以外のスペース &
                     "Select Case @~Case @~Case @~End Select~" & cキー以外のスペース &
                     "Function @() As Boolean~    ~End Function~" & cキー以外のスペース &
                     "Sub @()~    ~End Sub~" & cキー以外のスペース &
                     "With @~    ~End With~" & cキー以外のスペース & "~" & cキー以外のスペース & "~" & cキー以外のスペース & "~" & cキー以外のスペース
        rCap2Byte &= "Dim @ As Integer : " & cキー以外のスペース & "Dim @ As String : " & cキー以外のスペース & "Dim @ As Boolean : " & cキー以外のスペース & "Dim @ As Single : " & cキー以外のスペース & "Dim @ As Double : " & cキー以外のスペース & "Dim @ As Byte : " & cキー以外のスペース & " = " & cキー以外のスペース & ", " & cキー以外のスペース & " : " & cキー以外のスペース & "~" & cキー以外のスペース
        rCap2Byte &= "Dim @() As Integer : " & cキー以外のスペース & "Dim @() As String = {" & Chr(34) & Chr(34) & "} : " & cキー以外のスペース & "Dim @() As Boolean : " & cキー以外のスペース & "Dim @() As Single : " & cキー以外のスペース & "Dim @() As Double : " & cキー以外のスペース & "Dim @() As Byte : " & cキー以外のスペース & ", " & cキー以外のスペース & " : " & cキー以外のスペース & "~" & cキー以外のスペース & "~" & cキー以外のスペース
        rCap2Byte &= "Return True" & cキー以外のスペース & "Return False" & cキー以外のスペース &
                     "If @ Is Nothing Then    ~End If~" & cキー以外のスペース &
                     "If @ IsNot Nothing Then    ~End If~" & cキー以外のスペース &
                     "If TypeOf @ Is @ Then~    ~End If~" & cキー以外のスペース &
                     "ByVal " & cキー以外のスペース & "ByRef " & cキー以外のスペース &
                     "Dim @ As @ = New @(  )~" & cキー以外のスペース & "~" & cキー以外のスペース & "~" & cキー以外のスペース
        rCap2Byte &= "Public WithEvents @ As @~" & cキー以外のスペース & "Public Const @ As " & cキー以外のスペース & "Public @ As " & cキー以外のスペース & "Private @ As " & cキー以外のスペース & "Dim @ As " & cキー以外のスペース &
                     "Integer : " & cキー以外のスペース & "String : " & cキー以外のスペース & "Boolean : " & cキー以外のスペース & "Single : " & cキー以外のスペース & "Double : " & cキー以外のスペース
        rCap2Byte &= "MsgBox(" & Chr(34) & "ERROR in ＦｕｎｃｔｉｏｎＮａｍｅ()" & Chr(34) & " & vbCrLf & ex.ToString)~" & cキー以外のスペース &
                     "②" & cキー以外のスペース & "③" & cキー以外のスペース & "④" & cキー以外のスペース & "⑤" & cキー以外のスペース & "⑥" & cキー以外のスペース & "⑦" & cキー以外のスペース & "⑧" & cキー以外のスペース & "⑨" & cキー以外のスペース & "⑩" & cキー以外のスペース
        rCap2Byte &= "qqqqq(" & Chr(34) & "    " & Chr(34) & ")" & cキー以外のスペース &
                     "◆" & cキー以外のスペース & "■" & cキー以外のスペース & "▲" & cキー以外のスペース & "▼" & cキー以外のスペース &
                     "○" & cキー以外のスペース & "◇" & cキー以外のスペース & "□" & cキー以外のスペース & "△" & cキー以外のスペース & "▽" & cキー以外のスペース
        ' A separator is given, so zDataIn stores the string as it is.
        gggbol = zDataIn(tagUser1, rCap2Byte, 1, "", cキー以外のスペース)

        rCap2Byte = ""
        rCap2Byte &= "U" & cキー以外のスペース & "s" & cキー以外のスペース & "e" & cキー以外のスペース & "r" & cキー以外のスペース & "2" & cキー以外のスペース &
                     "U" & cキー以外のスペース & "s" & cキー以外のスペース & "e" & cキー以外のスペース & "r" & cキー以外のスペース & "2" & cキー以外のスペース
        rCap2Byte &= "ユ" & cキー以外のスペース & "ー" & cキー以外のスペース & "ザ" & cキー以外のスペース & "ー" & cキー以外のスペース & "が" & cキー以外のスペース & "設" & cキー以外のスペース & "定" & cキー以外のスペース & "可" & cキー以外のスペース & "能" & cキー以外のスペース & "~" & cキー以外のスペース
        rCap2Byte &= "if ( @ )  {  @@@ ;  }~" & cキー以外のスペース &
                     "if ( @ ) return;~" & cキー以外のスペース &
                     "if ( @ == @ )~{~    @@@ ;~}~else if ( @ == @ )~{~    @@@ ;~}~else ~{~    @@@ ;~}~" & cキー以外のスペース &
                     "#include " & Chr(34) & " @@@ " & Chr(34) & "~" & cキー以外のスペース &
                     "for (@ = 0; @ < @; @++)~{~    if ( @ ) { @@@; break; }~}~" & cキー以外のスペース &
                     "switch ( @ )~{~case @ : @@@ ;  break;~case @ : @@@ ;  break;~default: @@@ ;  break;~}~" & cキー以外のスペース &
                     "if ( @ && @ )~{~    @@@ ;~}~" & cキー以外のスペース &
                     "if ( @ || @ )~{~    @@@ ;~}~" & cキー以外のスペース &
                     "if ( ! @ )~{~    @@@ ;~}~" & cキー以外のスペース &
                     "if ( @ != @ )~{~    @@@ ;~}~" & cキー以外のスペース
        rCap2Byte &= "while( @ )~{~ @@@ ;~}~" & cキー以外のスペース &
                     "②" & cキー以外のスペース & "③" & cキー以外のスペース & "④" & cキー以外のスペース & "⑤" & cキー以外のスペース & "⑥" & cキー以外のスペース & "⑦" & cキー以外のスペース & "⑧" & cキー以外のスペース & "⑨" & cキー以外のスペース & "⑩" & cキー以外のスペース
        rCap2Byte &= "/* @@@ */~" & cキー以外のスペース & "// @@@~" & cキー以外のスペース & "static " & cキー以外のスペース & "unsigned " & cキー以外のスペース &
                     "char @ ;" & cキー以外のスペース & "short @ ;" & cキー以外のスペース & "int @ ;" & cキー以外のスペース & "long @ ;" & cキー以外のスペース & "float @ ;" & cキー以外のスペース & "double @ ;" & cキー以外のスペース
        rCap2Byte &= "＋" & cキー以外のスペース & "－" & cキー以外のスペース & "±" & cキー以外のスペース & "×" & cキー以外のスペース & "÷" & cキー以外のスペース & "＝" & cキー以外のスペース &
                     "≠" & cキー以外のスペース & "＜" & cキー以外のスペース & "＞" & cキー以外のスペース & "≧" & cキー以外のスペース
        rCap2Byte &= "∈" & cキー以外のスペース & "∋" & cキー以外のスペース & "∽" & cキー以外のスペース & "≠" & cキー以外のスペース & "≒" & cキー以外のスペース &
                     "∑" & cキー以外のスペース & "√" & cキー以外のスペース & "∫" & cキー以外のスペース & "∂" & cキー以外のスペース & "≦" & cキー以外のスペース
        rCap2Byte &= "⊂" & cキー以外のスペース & "⊃" & cキー以外のスペース & "⊆" & cキー以外のスペース & "⊇" & cキー以外のスペース & "∪" & cキー以外のスペース &
                     "∩" & cキー以外のスペース & "￡" & cキー以外のスペース & "＄" & cキー以外のスペース & "￥" & cキー以外のスペース & "℃" & cキー以外のスペース

        rCap2Byte &= "左側に縦に並んだボタンの、[ 辞書 ] ボタンで、辞書モードが開始します。~"
        rCap2Byte &= "辞書モードで、メインボタンをクリックすると、辞書索引テキストにボタンのテキストが入力されます。~"
        rCap2Byte &= "辞書索引テキストの文字列の変化に対応して、和文リストが、ボタンの左のリストに表示されます。~"
        rCap2Byte &= "これらリストをクリックすると、出力モードでは、メインテキストボックスへ、文字列が出力されます。~~" & cキー以外のスペース

        rCap2Byte &= "辞書索引テキスト端の [ * ] ボタンで、辞書モードの、出力モード／編集モードを、切り替えます。~"
        rCap2Byte &= "出力モード／編集モードの交代により、リスト／テキストの色が変化します。~~" & cキー以外のスペース

        rCap2Byte &= "編集モードの場合は、リストをクリックすると、編集用テキストボックスが、表示されます。~"
        rCap2Byte &= "編集用テキストボックスには、別モードでのメインボタンクリックで、文字列を入力できます。~"
        rCap2Byte &= "編集用テキストボックスに、任意の文字列を設定して、[ 追加 ] ボタンで、辞書に新しい文字列を登録できます。~"
        rCap2Byte &= "あるいは、[ 削除 ] ボタンで、編集用テキストボックスの文字列を、辞書から削除できます。~~" & cキー以外のスペース

        rCap2Byte &= "フォントと色の設定については、、、~"
        rCap2Byte &= "辞書索引テキスト、編集用テキスト、リスト、各ボタン、は、[ 辞書 ] ボタンの色を継承します。~"
        rCap2Byte &= "[ 辞書 ] ボタンの、Up 状態の色が、編集モードの色になり、Down 状態の色が、出力モードの色になります。~~" & cキー以外のスペース

        rCap2Byte &= "編集用テキストボックスに、IME モードを設定して、文字列を入力できます。~"
        rCap2Byte &= "この場合、パソコンのキーボードからの入力に限り、IME モードが有効に機能します。~~" & cキー以外のスペース

        rCap2Byte &= "辞書リスト／拡大辞書リストで、マウス右クリックをすれば、テキストボックスを改行します。~~" & cキー以外のスペース
        rCap2Byte &= "◆" & cキー以外のスペース & "■" & cキー以外のスペース & "▲" & cキー以外のスペース & "▼" & cキー以外のスペース

        rCap2Byte &= "上部の横に並んだボタンは、IME切替、特殊文字、編集コード、メニュー表示、のボタンです。~左側に縦に並んだボタンは、メインボタンの切替ボタンです。~これらのボタンで、中心部の ( 10 * 10 ) メインボタンの文字列を切り替えます。~~" & cキー以外のスペース &
                     "中心部の ( 10 * 10 ) のメインボタンが、テキストボックスへの入力ボタンです。~このボタンクのリックで、ボタンの表示文字を、テキストボックスに入力します。~あるいは、編集操作のコード入力を実行します。~~" & cキー以外のスペース &
                     "漢字モードの場合は、索引ボタンをクリックして、漢字リストを表示します。~漢字リストの表示状態で、空白のボタンをクリックすれば、索引ボタン表示に戻ります。~~" & cキー以外のスペース &
                     "U1　U2　モードのボタンには、ユーザーが任意の文字列を、設定できます。~ひとつのボタンに、" & mStrボタンテキストMaxLen & "文字までの長い文字列を、設定できます。~文字列の中の、改行コードは、半角の　" & Chr(34) & "~" & Chr(34) & "　で置き換えます。~~" & cキー以外のスペース &
                     "U1　U2　モードの文字列設定は、、、~ボタンをマウス右クリックして、テキストボックスを表示し、出力文字列を設定します。~あるいは、専用のダイアログを表示して、データー表の各セルに、出力文字列を設定します。~~" & cキー以外のスペース &
                     "フォントと色の設定については、、、~編集ボタン、切替ボタン、メインボタン、は各グループの基本的な、フォントと色を設定できます。~編集ボタン、切替ボタン、のグループでは、個別のボタンごとに、特別な色を設定できます。~~" & cキー以外のスペース &
                     "IME モードが設定されても、このアプリのボタン入力は、変更されません。~パソコンのキーボードからの入力に限り、IME モードが有効に機能します。~~" & cキー以外のスペース &
                     "メインボタンでマウス右クリックをすれば、( U1 U2 モード以外では )、テキストボックスを改行します。~~" & cキー以外のスペース &
                     "▲" & cキー以外のスペース & "▼" & cキー以外のスペース
        gggbol = zDataIn(tagUser2, rCap2Byte, 1, "", cキー以外のスペース)


        '漢字リスト
        rCap2Byte = "ア0"
        ' Each list tag is the index letter plus its position digit. cp100 "+" puts a + in key
        ' 100, which marks a kanji list for zInpSwChange and KBOD_BtnClick. The digits per letter
        ' must match how often that letter repeats in the 漢 index grid: for example three カ keys
        ' and カ0 to カ2.
        gggbol = zDataIn(rCap2Byte, TextKanji2Byte(rCap2Byte), 1, "+", "")
        rCap2Byte = "イ0"
        gggbol = zDataIn(rCap2Byte, TextKanji2Byte(rCap2Byte), 1, "+", "")
        rCap2Byte = "ウ0"
        gggbol = zDataIn(rCap2Byte, TextKanji2Byte(rCap2Byte), 1, "+", "")
        rCap2Byte = "エ0"
        gggbol = zDataIn(rCap2Byte, TextKanji2Byte(rCap2Byte), 1, "+", "")
        rCap2Byte = "オ0"
        gggbol = zDataIn(rCap2Byte, TextKanji2Byte(rCap2Byte), 1, "+", "")
        rCap2Byte = "カ0"
        gggbol = zDataIn(rCap2Byte, TextKanji2Byte(rCap2Byte), 1, "+", "")
        rCap2Byte = "カ1"
        gggbol = zDataIn(rCap2Byte, TextKanji2Byte(rCap2Byte), 1, "+", "")
        rCap2Byte = "カ2"
        gggbol = zDataIn(rCap2Byte, TextKanji2Byte(rCap2Byte), 1, "+", "")
        rCap2Byte = "キ0"
        gggbol = zDataIn(rCap2Byte, TextKanji2Byte(rCap2Byte), 1, "+", "")
        rCap2Byte = "キ1"
        gggbol = zDataIn(rCap2Byte, TextKanji2Byte(rCap2Byte), 1, "+", "")
        rCap2Byte = "ク0"
        gggbol = zDataIn(rCap2Byte, TextKanji2Byte(rCap2Byte), 1, "+", "")
        rCap2Byte = "ケ0"
        gggbol = zDataIn(rCap2Byte, TextKanji2Byte(rCap2Byte), 1, "+", "")
        rCap2Byte = "ケ1"
        gggbol = zDataIn(rCap2Byte, TextKanji2Byte(rCap2Byte), 1, "+", "")
        rCap2Byte = "コ0"
        gggbol = zDataIn(rCap2Byte, TextKanji2Byte(rCap2Byte), 1, "+", "")
        rCap2Byte = "コ1"
        gggbol = zDataIn(rCap2Byte, TextKanji2Byte(rCap2Byte), 1, "+", "")
        rCap2Byte = "サ0"
        gggbol = zDataIn(rCap2Byte, TextKanji2Byte(rCap2Byte), 1, "+", "")
        rCap2Byte = "サ1"
        gggbol = zDataIn(rCap2Byte, TextKanji2Byte(rCap2Byte), 1, "+", "")
        rCap2Byte = "シ0"
        gggbol = zDataIn(rCap2Byte, TextKanji2Byte(rCap2Byte), 1, "+", "")
        rCap2Byte = "シ1"
        gggbol = zDataIn(rCap2Byte, TextKanji2Byte(rCap2Byte), 1, "+", "")
        rCap2Byte = "シ2"
        gggbol = zDataIn(rCap2Byte, TextKanji2Byte(rCap2Byte), 1, "+", "")
        rCap2Byte = "シ3"
        gggbol = zDataIn(rCap2Byte, TextKanji2Byte(rCap2Byte), 1, "+", "")
        rCap2Byte = "シ4"
        gggbol = zDataIn(rCap2Byte, TextKanji2Byte(rCap2Byte), 1, "+", "")
        rCap2Byte = "ス0"
        gggbol = zDataIn(rCap2Byte, TextKanji2Byte(rCap2Byte), 1, "+", "")
        rCap2Byte = "セ0"
        gggbol = zDataIn(rCap2Byte, TextKanji2Byte(rCap2Byte), 1, "+", "")
        rCap2Byte = "セ1"
        gggbol = zDataIn(rCap2Byte, TextKanji2Byte(rCap2Byte), 1, "+", "")
        rCap2Byte = "ソ0"
        gggbol = zDataIn(rCap2Byte, TextKanji2Byte(rCap2Byte), 1, "+", "")
        rCap2Byte = "タ0"
        gggbol = zDataIn(rCap2Byte, TextKanji2Byte(rCap2Byte), 1, "+", "")
        rCap2Byte = "タ1"
        gggbol = zDataIn(rCap2Byte, TextKanji2Byte(rCap2Byte), 1, "+", "")
        rCap2Byte = "チ0"
        gggbol = zDataIn(rCap2Byte, TextKanji2Byte(rCap2Byte), 1, "+", "")
        rCap2Byte = "ツ0"
        gggbol = zDataIn(rCap2Byte, TextKanji2Byte(rCap2Byte), 1, "+", "")
        rCap2Byte = "テ0"
        gggbol = zDataIn(rCap2Byte, TextKanji2Byte(rCap2Byte), 1, "+", "")
        rCap2Byte = "ト0"
        gggbol = zDataIn(rCap2Byte, TextKanji2Byte(rCap2Byte), 1, "+", "")
        rCap2Byte = "ト1"
        gggbol = zDataIn(rCap2Byte, TextKanji2Byte(rCap2Byte), 1, "+", "")
        rCap2Byte = "ナ0"
        gggbol = zDataIn(rCap2Byte, TextKanji2Byte(rCap2Byte), 1, "+", "")
        rCap2Byte = "ニ0"
        gggbol = zDataIn(rCap2Byte, TextKanji2Byte(rCap2Byte), 1, "+", "")
        rCap2Byte = "ヌ0"
        gggbol = zDataIn(rCap2Byte, TextKanji2Byte(rCap2Byte), 1, "+", "")
        rCap2Byte = "ネ0"
        gggbol = zDataIn(rCap2Byte, TextKanji2Byte(rCap2Byte), 1, "+", "")
        rCap2Byte = "ノ0"
        gggbol = zDataIn(rCap2Byte, TextKanji2Byte(rCap2Byte), 1, "+", "")
        rCap2Byte = "ハ0"
        gggbol = zDataIn(rCap2Byte, TextKanji2Byte(rCap2Byte), 1, "+", "")
        rCap2Byte = "ハ1"
        gggbol = zDataIn(rCap2Byte, TextKanji2Byte(rCap2Byte), 1, "+", "")
        rCap2Byte = "ヒ0"
        gggbol = zDataIn(rCap2Byte, TextKanji2Byte(rCap2Byte), 1, "+", "")
        rCap2Byte = "フ0"
        gggbol = zDataIn(rCap2Byte, TextKanji2Byte(rCap2Byte), 1, "+", "")
        rCap2Byte = "ヘ0"
        gggbol = zDataIn(rCap2Byte, TextKanji2Byte(rCap2Byte), 1, "+", "")
        rCap2Byte = "ホ0"
        gggbol = zDataIn(rCap2Byte, TextKanji2Byte(rCap2Byte), 1, "+", "")
        rCap2Byte = "マ0"
        gggbol = zDataIn(rCap2Byte, TextKanji2Byte(rCap2Byte), 1, "+", "")
        rCap2Byte = "ミ0"
        gggbol = zDataIn(rCap2Byte, TextKanji2Byte(rCap2Byte), 1, "+", "")
        rCap2Byte = "ム0"
        gggbol = zDataIn(rCap2Byte, TextKanji2Byte(rCap2Byte), 1, "+", "")
        rCap2Byte = "メ0"
        gggbol = zDataIn(rCap2Byte, TextKanji2Byte(rCap2Byte), 1, "+", "")
        rCap2Byte = "モ0"
        gggbol = zDataIn(rCap2Byte, TextKanji2Byte(rCap2Byte), 1, "+", "")
        rCap2Byte = "ヤ0"
        gggbol = zDataIn(rCap2Byte, TextKanji2Byte(rCap2Byte), 1, "+", "")
        rCap2Byte = "ユ0"
        gggbol = zDataIn(rCap2Byte, TextKanji2Byte(rCap2Byte), 1, "+", "")
        rCap2Byte = "ヨ0"
        gggbol = zDataIn(rCap2Byte, TextKanji2Byte(rCap2Byte), 1, "+", "")
        rCap2Byte = "ラ0"
        gggbol = zDataIn(rCap2Byte, TextKanji2Byte(rCap2Byte), 1, "+", "")
        rCap2Byte = "リ0"
        gggbol = zDataIn(rCap2Byte, TextKanji2Byte(rCap2Byte), 1, "+", "")
        rCap2Byte = "ル0"
        gggbol = zDataIn(rCap2Byte, TextKanji2Byte(rCap2Byte), 1, "+", "")
        rCap2Byte = "レ0"
        gggbol = zDataIn(rCap2Byte, TextKanji2Byte(rCap2Byte), 1, "+", "")
        rCap2Byte = "ロ0"
        gggbol = zDataIn(rCap2Byte, TextKanji2Byte(rCap2Byte), 1, "+", "")
        rCap2Byte = "ワ0"
        gggbol = zDataIn(rCap2Byte, TextKanji2Byte(rCap2Byte), 1, "+", "")

        ' The dictionary starts in read mode.
        JISHO.ReadMode = True
        Exit Function
JJJEXIT:

        MsgBox(ErrorToString())
    End Function

    ''' <summary>
    ''' Appends one caption set. Without a separator, captions go into 100 * l slots: the string
    ''' starts as that many spaces and the Mid statement overwrites from the front, so a short cap
    ''' leaves blank keys and a long one is cut. With cp100, its first character goes into the last
    ''' position, which for l = 1 is key 100. cap is ByRef, so the caller's variable is truncated
    ''' too.
    ''' </summary>
    Private Function zDataIn(ByRef Tag As String, ByRef cap As String, ByRef l As Integer, ByRef cp100 As String, ByRef rCapStrCut As String) As Boolean
        swx = swx + 1
        ReDim Preserve sws(swx)

        sws(swx).KeyTag = Tag

        ' Key width is held to 0 to 2. zInpSwChange reads one character per key for 1, and
        ' KeyCapLen characters otherwise.
        sws(swx).KeyCapLen = Ⅹ数値範囲Int(0, 2, l)

        sws(swx).CapsStrCut = rCapStrCut

        If rCapStrCut = "" Then
            Dim UnitPitch As Integer = 100 * l
            sws(swx).CapsStr = New String(" "c, UnitPitch)
            cap = ⅩVBStrLeft(cap, UnitPitch)
            '文字列をセットして
            Mid$(sws(swx).CapsStr, 1, UnitPitch) = cap
            If cp100 <> "" Then Mid$(sws(swx).CapsStr, UnitPitch, 1) = ⅩVBStrLeft(cp100, 1)
        Else
            sws(swx).CapsStr = cap
        End If

        Return True
    End Function

    ''' <summary>
    ''' Decides whether a click loads a new caption set into KBOD, and does so. KCHG clicks use the
    ''' clicked caption as the tag. KBOD clicks count only outside 辞書 mode and only when key 100
    ''' shows あ (the 漢 index) or + (a kanji list). A tag not found in sws loads nothing. Returns
    ''' True after a swap, False otherwise.
    ''' </summary>
    Private Function zInpSwChange(ByRef rUnit As 五clsButtons, ByRef rCellIndex As Integer, ByRef rCellCaption As String) As Boolean

        Dim rSubOK As Boolean = False

        flgKanShowDoing = False

        Dim mNewTag As String = rCellCaption
        Dim mCapChgstr2 As String = rCellCaption


        If rUnit Is KCHG Then


            TBOX.Focus()

            rSubOK = True


        ElseIf rUnit Is KBOD Then

            '辞書モードの場合

            If MelbemexMode = tag辞書 Then
                Return False
            End If


            mCapChgstr2 = rCellCaption

            Dim rCapChgStr3, caps As String
            caps = KBOD.CellButtonText(100)

            If caps = BtnCapRetあ Or caps = "+" Then
                If caps = BtnCapRetあ Then


                    ' In the index grid, あ goes to hiragana, a blank reloads the index, and a
                    ' letter becomes a list tag.
                    Select Case mCapChgstr2
                        Case caps
                            mCapChgstr2 = tagあ
                            mNewTag = mCapChgstr2
                        Case " "
                            mCapChgstr2 = tag漢
                            mNewTag = mCapChgstr2
                        Case Else

                            Dim Cap0PMM1 As String = KBOD.CellButtonText(rCellIndex - 1)
                            Dim Cap0PMM2 As String = KBOD.CellButtonText(rCellIndex - 2)
                            Dim Cap0PMP1 As String = KBOD.CellButtonText(rCellIndex + 1)
                            Dim Cap0PMP2 As String = KBOD.CellButtonText(rCellIndex + 2)

                            ' Letters with a single list get 0.
                            Select Case mCapChgstr2
                                Case "ア", "イ", "ウ", "エ", "オ", "ク", "ス", "ソ", "チ", "ツ", "テ", "ナ", "ニ", "ヌ", "ネ", "ノ", "ヒ", "フ", "ヘ", "ホ",
                                     "マ", "ミ", "ム", "メ", "モ", "ラ", "リ", "ル", "レ", "ロ", "ヤ", "ユ", "ヨ", "ワ"
                                    rCapChgStr3 = "0"

                                ' Two-list letters get 0 when the left neighbour differs, else 1.
                                ' With サ at keys 21 and 22, key 22 gives サ1.
                                Case "キ", "ケ", "コ", "サ", "セ", "タ", "ト", "ハ"
                                    If Cap0PMM1 <> mCapChgstr2 Then
                                        rCapChgStr3 = "0"
                                    Else
                                        rCapChgStr3 = "1"
                                    End If

                                ' Three カ keys at 11 to 13 give カ0, カ1 and カ2 from their left and
                                ' right neighbours.
                                Case "カ"
                                    rCapChgStr3 = "1"
                                    If Cap0PMM1 <> mCapChgstr2 Then
                                        rCapChgStr3 = "0"
                                    ElseIf Cap0PMP1 <> mCapChgstr2 Then
                                        rCapChgStr3 = "2"
                                    End If

                                ' Five シ keys at 26 to 30 give シ0 to シ4. Key 26 has a blank to its
                                ' left and 27 has a シ then a blank. Keys 29 and 30 are told apart
                                ' by the ス at 31, and 28 keeps the default 2. Neighbours are taken
                                ' by linear index, across row ends.
                                Case "シ"
                                    rCapChgStr3 = "2"
                                    If Cap0PMM1 <> mCapChgstr2 Then
                                        rCapChgStr3 = "0"
                                    ElseIf Cap0PMM1 = mCapChgstr2 And Cap0PMM2 <> mCapChgstr2 Then
                                        rCapChgStr3 = "1"
                                    ElseIf Cap0PMP1 = mCapChgstr2 And Cap0PMP2 <> mCapChgstr2 Then
                                        rCapChgStr3 = "3"
                                    ElseIf Cap0PMP1 <> mCapChgstr2 Then
                                        rCapChgStr3 = "4"
                                    End If

                                Case Else

                                    ' A letter without lists loads nothing.
                                    Return False
                            End Select
                            mCapChgstr2 &= rCapChgStr3
                            mNewTag = mCapChgstr2
                            flgKanShowDoing = True

                    End Select


                ElseIf caps = "+" And (mCapChgstr2 = " " Or mCapChgstr2 = caps) Then
                    ' In a kanji list, + or a blank returns to the index; other keys only type and
                    ' load nothing.
                    mCapChgstr2 = tag漢
                    mNewTag = mCapChgstr2

                End If

                ' A kanji character is not a tag, so zSwsIndex yields 0 and no swap happens.
                If zSwsIndex(mCapChgstr2) > 0 Then rSubOK = True

            End If

        End If


        If rSubOK Then
            Dim rswsIndex As Integer = zSwsIndex(mCapChgstr2)
            If rswsIndex < 1 Then Return False

            ' Drawing is held off while up to 100 captions change, then switched back on.
            KBOD.DrawEnable = False

            With Me.sws(rswsIndex)

                Dim rSTR As String

                If .CapsStrCut = "" Then


                    ' 200 spaces of padding keep Mid$ within the string for every slot.
                    rSTR = .CapsStr & New String(" "c, 200)

                    Dim rIndex As Integer
                    Dim RCAPTION As String
                    For rIndex = 1 To 100

                        If .KeyCapLen = 1 Then
                            RCAPTION = Mid$(rSTR, rIndex, 1)

                        Else
                            ' The slot for key rIndex starts at 1 + (rIndex - 1) * width. Key 6 of
                            ' ｱｧ reads positions 11 and 12, which are ｧ plus a space, and the
                            ' space is dropped.
                            RCAPTION = Mid$(rSTR, 1 + (rIndex - 1) * .KeyCapLen, .KeyCapLen)
                            If ⅩVBStrRight(RCAPTION, 1) = " " Then RCAPTION = ⅩVBStrLeft(RCAPTION, 1)


                        End If

                        KBOD.CellButtonText(rIndex) = RCAPTION

                    Next

                Else
                    '新しい分割

                    Dim rCo As Integer
                    Dim rCapStr() As String = {""}
                    rCo = Ⅹ文をカットして配列にする(.CapsStr, .CapsStrCut, rCapStr, False)

                    ' Only as many keys as the set has items are rewritten; the rest keep their
                    ' previous text.
                    For ZZ As Integer = 1 To 100
                        If ZZ > rCo Then Exit For
                        KBOD.CellButtonText(ZZ) = rCapStr(ZZ)
                    Next


                End If
            End With

            KBOD.DrawEnable = True
            Dim rOldMode As String = MelbemexMode
            ' When called from KCHG_StaticStateChanged, the mode was already set there. rOldMode
            ' then equals the new tag, and the redraw is left to that handler.
            MelbemexMode = mNewTag
            ' Text drag-drop and key tip texts are active only in the user sets.
            KBOD.DropTextEnabled = (MelbemexMode = tagUser1 Or MelbemexMode = tagUser2)
            KBOD.BtnTipTextUse = KBOD.DropTextEnabled

            gggbol = zKBOD_LblCurTextShowHide()

            If MelbemexMode <> rOldMode Then
                ' Leaving a kanji grid through あ also presses KCHG key 2 so the mode column
                ' matches.
                If MelbemexMode = tagあ Then
                    KCHG.ButtonPushUpDown(2) = True
                    KBOD.Draw(0)
                Else
                    KBOD.Draw(0)
                End If
            End If

            TBOX.Focus()

            Return True

        End If
        Exit Function


    End Function


    ''' <summary>
    ''' Linear search from index 1. Returns the first set whose KeyTag equals Tag, or 0 for no match
    ''' or an empty tag.
    ''' </summary>
    Private Function zSwsIndex(ByRef Tag As String) As Integer

        Dim i As Integer

        zSwsIndex = 0

        If Tag = "" Then Exit Function

        For i = 1 To swx
            If sws(i).KeyTag = Tag Then
                zSwsIndex = i
                Exit For
            End If

        Next

    End Function


    ''' <summary>
    ''' Shows the label across KBOD's first row, one cell high, only when key tip texts are in use,
    ''' which zInpSwChange allows in U1 and U2 modes.
    ''' </summary>
    Private Function zKBOD_LblCurTextShowHide() As Boolean
        Dim mVisibleOK As Boolean = KBOD.BtnTipTextUse
        Return KBOD.LblCurTextShowHide(mVisibleOK, Me.KBOD.Left, Me.KBOD.Top, KBOD.Width, KBOD.CellHeight)

    End Function

    ''' <summary>
    ''' Creates the parts and the settings menu; nothing is placed on screen until Make.
    ''' </summary>
    Public Sub New()

        mCellBtnWakuBox = New 五clsWakuwaku

        KEDT = New 五clsButtons
        KCHG = New 五clsButtons
        KBOD = New 五clsButtons
        TBOX = New TextBox
        SPRT = New SplitContainer
        m辞書編集モードラベル = New Label
        mMenu = New Windows.Forms.ContextMenuStrip
        mMenu.Items.Add("ウインドウの色の設定 ...", Nothing, AddressOf ウインドウの色の設定_Click)
        mMenu.Items.Add("フォントと色の設定 ...", Nothing, AddressOf フォントと色の設定_Click)
        mMenu.Items.Add("辞書のフォントの設定 ...", Nothing, AddressOf 辞書のフォントの設定_Click)

        mMenu.Items.Add(New Windows.Forms.ToolStripSeparator)
        mMenu.Items.Add("U1 キー文字の設定 ...", Nothing, AddressOf U1キー文字の設定_Click)
        mMenu.Items.Add("U2 キー文字の設定 ...", Nothing, AddressOf U2キー文字の設定_Click)
        mMenu.Items.Add(New Windows.Forms.ToolStripSeparator)

        mMenu.Items.Add("メインヘルプ　HTML ...", Nothing, AddressOf メインヘルプHTML_Click)
        mMenu.Items.Add("ヘルプ ...", Nothing, AddressOf ヘルプ_Click)
        mMenu.Items.Add("辞書モードのヘルプ ...", Nothing, AddressOf 辞書モードのヘルプ_Click)
        mMenu.Items.Add("このアプリについて ...", Nothing, AddressOf このアプリについて_DlgShow_Click)
        mMenu.Items.Add(New Windows.Forms.ToolStripSeparator)
        mMenu.Items.Add("このアプリを終了", Nothing, AddressOf このアプリを終了_Click)

        JISHO = New 五clsJisho


    End Sub

    ''' <summary>
    ''' Does nothing when JISHO has no list box. The chosen font reaches JISHO through
    ''' ooDlgListFont_フォントを設定してください.
    ''' </summary>
    Private Sub 辞書のフォントの設定_Click(sender As Object, e As EventArgs)

        Dim rListBox As ListBox = JISHO.辞書ListBox


        If rListBox Is Nothing Then Exit Sub


        ooDlgListFont = New frmDlgListFont
        ooDlgListFont.aaダイアログ_フォント設定_Show1(mParent.TopLevelControl, rListBox, "辞書のフォントの設定", -1, -1)

        If ooDlgListFont IsNot Nothing Then ooDlgListFont.Dispose()
    End Sub


    ''' <summary>
    ''' An empty part name and index 0 mark this as the window color dialog; the color handlers
    ''' below branch on the empty name.
    ''' </summary>
    Private Sub ウインドウの色の設定_Click(sender As Object, e As EventArgs)

        ooDlgCellColor = New frmDlgBtnsFontColorEX
        ooDlgCellColor.aaダイアログ_色を設定_Show1(True, "", 0, mParent.TopLevelControl, "ウインドウの色の設定", -1, -1)

        If ooDlgCellColor IsNot Nothing Then ooDlgCellColor.Dispose()

    End Sub


    ''' <summary>
    ''' Opens MelbemexHelp.html from the help subfolder. A missing file gets a message, and a
    ''' failure to open it is ignored.
    ''' </summary>
    Private Sub メインヘルプHTML_Click(sender As Object, e As EventArgs)
        Dim mRunFilePath As String = AppBas.絶対パス_AppPathCurSubFolder("ヘルプファイル") & "\MelbemexHelp.html"
        mRunFilePath = Ⅹファイルの絶対パス(mRunFilePath)

        If Ⅹファイルは存在(mRunFilePath) Then
            Try
                gggbol = ⅩFileRunOrFolderShow(mParent.TopLevelControl.Handle, 0, mRunFilePath, "", "", "")
            Catch ex As Exception
            End Try
        Else
            MsgBox(mRunFilePath & vbCrLf & vbCrLf & "ヘルプファイルが存在しません")
        End If
    End Sub

    ''' <summary>
    ''' Builds the help text with gggCR1 line breaks and shows it in the app's message dialog. The
    ''' same wording appears as captions in the U2 set, so edits belong in both places.
    ''' </summary>
    Private Sub ヘルプ_Click(sender As Object, e As EventArgs)

        Dim rTitle As String = ⅩAppタイトル名() & "　のヘルプ"
        Dim rCap2Byte As String = ""
        Dim CR1 As String = gggCR1

        rCap2Byte = rCap2Byte & "■　上部の横に並んだボタンは、IME切替、特殊文字、編集コード、メニュー表示、のボタンです。" & CR1 & CR1
        rCap2Byte = rCap2Byte & "■　左側に縦に並んだボタンは、メインボタンの切替ボタンです。" & CR1
        rCap2Byte = rCap2Byte & "　　これらのボタンで、中心部の ( 10 * 10 ) メインボタンの文字列を切り替えます。" & CR1 & CR1

        rCap2Byte = rCap2Byte & "■　中心部の ( 10 * 10 ) のメインボタンが、テキストボックスへの入力ボタンです。" & CR1
        rCap2Byte = rCap2Byte & "　　このボタンクのリックで、ボタンの表示文字を、テキストボックスに入力します。" & CR1
        rCap2Byte = rCap2Byte & "　　あるいは、編集操作のコード入力を実行します。" & CR1 & CR1

        rCap2Byte = rCap2Byte & "■　漢字モードの場合は、索引ボタンをクリックして、漢字リストを表示します。" & CR1
        rCap2Byte = rCap2Byte & "　　漢字リストの表示状態で、空白のボタンをクリックすれば、索引ボタン表示に戻ります。" & CR1 & CR1

        rCap2Byte = rCap2Byte & "■　U1　U2　モードのボタンには、ユーザーが任意の文字列を、設定できます。" & CR1
        rCap2Byte = rCap2Byte & "　　ひとつのボタンに、" & mStrボタンテキストMaxLen & "文字までの長い文字列を、設定できます。" & CR1
        rCap2Byte = rCap2Byte & "　　文字列の中の、改行コードは、半角の　" & Chr(34) & "~" & Chr(34) & "　で置き換えます。" & CR1 & CR1

        rCap2Byte = rCap2Byte & "■　U1　U2　モードの文字列設定は、、、" & CR1
        rCap2Byte = rCap2Byte & "　　ボタンをマウス右クリックして、テキストボックスを表示し、出力文字列を設定します。" & CR1
        rCap2Byte = rCap2Byte & "　　あるいは、専用のダイアログを表示して、データー表の各セルに、出力文字列を設定します。" &
                                CR1 & CR1

        rCap2Byte = rCap2Byte & "■　フォントと色の設定については、、、" & CR1
        rCap2Byte = rCap2Byte & "　　編集ボタン、切替ボタン、メインボタン、は各グループの基本的な、フォントと色を設定できます。" & CR1
        rCap2Byte = rCap2Byte & "　　編集ボタン、切替ボタン、のグループでは、個別のボタンごとに、特別な色を設定できます。" & CR1 &
                                CR1

        rCap2Byte = rCap2Byte & "■　IME モードが設定されても、このアプリのボタン入力は、変更されません。" & CR1
        rCap2Byte = rCap2Byte & "　　パソコンのキーボードからの入力に限り、IME モードが有効に機能します。" & CR1 & CR1

        rCap2Byte = rCap2Byte & "■　メインボタンで、マウス右クリックをすれば、" & "U1 U2 モード以外では" & "、テキストボックスを改行します。" & CR1

        gggbol = ⅩMsgBox四frmDlgMsgBoxTextOKCANshow(False, MsgBoxStyle.OkOnly, mParent.TopLevelControl, rTitle, rCap2Byte, -1, -1, 11, "")

    End Sub


    ''' <summary>
    ''' Dictionary help. cCapUPDNUP names the mode-switch key, where the matching U2 captions write
    ''' * instead.
    ''' </summary>
    Private Sub 辞書モードのヘルプ_Click(sender As Object, e As EventArgs)

        Dim rTitle As String = ⅩAppタイトル名() & "　の辞書モードのヘルプ"
        Dim rCap2Byte As String = ""
        Dim CR1 As String = gggCR1

        rCap2Byte = rCap2Byte & "■　左側に縦に並んだボタンの、[ 辞書 ] ボタンで、辞書モードが開始します。" & CR1
        rCap2Byte = rCap2Byte & "■　辞書モードで、メインボタンをクリックすると、辞書索引テキストにボタンのテキストが入力されます。" & CR1
        rCap2Byte = rCap2Byte & "■　辞書索引テキストの文字列の変化に対応して、和文リストが、ボタンの左のリストに表示されます。" & CR1
        rCap2Byte = rCap2Byte & "　　これらリストをクリックすると、出力モードでは、メインテキストボックスへ、文字列が出力されます。" & CR1 &
                                CR1

        rCap2Byte = rCap2Byte & "■　辞書索引テキスト端の [ " & cCapUPDNUP & " ] ボタンで、辞書モードの、出力モード／編集モードを、切り替えます。" & CR1
        rCap2Byte = rCap2Byte & "　　出力モード／編集モードの交代により、リスト／テキストの色が変化します。" & CR1 & CR1

        rCap2Byte = rCap2Byte & "■　編集モードの場合は、リストをクリックすると、編集用テキストボックスが、表示されます。" & CR1
        rCap2Byte = rCap2Byte & "　　編集用テキストボックスには、別モードでのメインボタンクリックで、文字列を入力できます。" & CR1
        rCap2Byte = rCap2Byte & "　　編集用テキストボックスに、任意の文字列を設定して、[ 追加 ] ボタンで、辞書に新しい文字列を登録できます。" & CR1
        rCap2Byte = rCap2Byte & "　　あるいは、[ 削除 ] ボタンで、編集用テキストボックスの文字列を、辞書から削除できます。" & CR1 & CR1

        rCap2Byte = rCap2Byte & "■　フォントと色の設定については、、、" & CR1
        rCap2Byte = rCap2Byte & "　　辞書索引テキスト、編集用テキスト、リスト、各ボタン、は、[ 辞書 ] ボタンの色を継承します。" & CR1
        rCap2Byte = rCap2Byte & "　　[ 辞書 ] ボタンの、Up 状態の色が、編集モードの色になり、Down 状態の色が、出力モードの色になります。" & CR1 & CR1

        rCap2Byte = rCap2Byte & "■　編集用テキストボックスに、IME モードを設定して、文字列を入力できます。" & CR1
        rCap2Byte = rCap2Byte & "　　この場合、パソコンのキーボードからの入力に限り、IME モードが有効に機能します。" & CR1 & CR1

        rCap2Byte = rCap2Byte & "■　辞書リスト／拡大辞書リストで、マウス右クリックをすれば、テキストボックスを改行します。" & CR1

        gggbol = ⅩMsgBox四frmDlgMsgBoxTextOKCANshow(False, MsgBoxStyle.OkOnly, mParent.TopLevelControl, rTitle, rCap2Byte, -1, -1, 11, "")

    End Sub


    Private Sub このアプリについて_DlgShow_Click(sender As Object, e As EventArgs)
        RaiseEvent イベント_このアプリについて_DlgShow_Click()
    End Sub

    Private Sub このアプリを終了_Click(sender As Object, e As EventArgs)
        RaiseEvent イベント_このアプリを終了_Click()
    End Sub

    Private Sub フォントと色の設定_Click(sender As Object, e As EventArgs)
        gggbol = FontColorSetDlgShow(-1, -1)
    End Sub

    ''' <summary>
    ''' Presses KCHG key 9 (U1) before opening the editor. KBOD_TextChg, which applies the edits,
    ''' picks the set from MelbemexMode.
    ''' </summary>
    Private Sub U1キー文字の設定_Click(sender As Object, e As EventArgs)
        KCHG.ButtonPushUpDown(9) = True
        DlgKeyEdit = New frmMelbemexEdit
        With sws(9)
            DlgKeyEdit.frmMelbemexEdit_LoadShow1(mParent.TopLevelControl, .KeyTag, .CapsStr, .CapsStrCut)
        End With
        DlgKeyEdit.Dispose()
    End Sub

    ''' <summary>
    ''' Same as the U1 item, with KCHG key 10 and set 10.
    ''' </summary>
    Private Sub U2キー文字の設定_Click(sender As Object, e As EventArgs)
        KCHG.ButtonPushUpDown(10) = True
        DlgKeyEdit = New frmMelbemexEdit
        With sws(10)
            DlgKeyEdit.frmMelbemexEdit_LoadShow1(mParent.TopLevelControl, .KeyTag, .CapsStr, .CapsStrCut)
        End With
        DlgKeyEdit.Dispose()
    End Sub

    ''' <summary>
    ''' Handles KCHG key presses and releases. On press, the key's caption becomes the mode, the
    ''' kanji flag follows, and zInpSwChange loads the matching captions; the 辞書 key also switches
    ''' JISHO. KBOD is recolored when the mode changed or a color dialog triggered the call, and the
    ''' 辞書 key is held down while that mode is active.
    ''' </summary>
    Private Sub KCHG_StaticStateChanged(ByVal Index As Integer, ByVal BtnText As String, ByVal UpFalse_DownTrue As Boolean, ByVal OnColorChgFromDlg As Boolean) Handles KCHG.StaticStateChanged
        Dim rOldMode As String = MelbemexMode
        If UpFalse_DownTrue Then MelbemexMode = BtnText
        If UpFalse_DownTrue Then m漢字モード = (BtnText = tag漢)

        If UpFalse_DownTrue Then zInpSwChange(KCHG, Index, BtnText)

        If UpFalse_DownTrue Then
            If MelbemexMode = tag辞書 Then
                JISHO.JishoModeCange(Index = 1, False, Nothing)
            End If
        End If

        ' zzooDlgCellColor_色の処理 calls this with OnColorChgFromDlg True, so new 辞書 key colors reach
        ' KBOD and JISHO without a mode change.
        If rOldMode <> MelbemexMode Or OnColorChgFromDlg Then
            KBOD_tag辞書_OnOff_ColorSet(True)
            gggbol = KBOD.Draw(0)
        End If

        If MelbemexMode = tag辞書 Then
            If Index = 1 Then
                gggint = KCHG.CellStateSetON_OnlyStaticType(1, True)
                gggbol = JISHO.aaKCHG_Click_After()
            End If
        End If

        gggbol = KBOD.Do_TipText_Hide_IF()

        RaiseEvent MelbemexModeChange(BtnText)
    End Sub

    ''' <summary>
    ''' In 辞書 mode all four KBOD colours take the Down colours of the 辞書 button; in other modes
    ''' they take the stored KBOD colours. The 辞書 button's own colours are then read back into the
    ''' same variables for the dictionary, which shows Down in read mode and Up in edit mode.
    ''' </summary>
    Private Sub KBOD_tag辞書_OnOff_ColorSet(ByVal rReadTrue_EditFalse As Boolean)
        Dim rBackColorUP, rForeColorUP, rBackColorDN, rForeColorDN As Integer
        gggbol = KCHG.CellColorExGetSet(0, 1, rBackColorUP, rForeColorUP, rBackColorDN, rForeColorDN, False)

        Dim rIs辞書 As Boolean = (MelbemexMode = tag辞書)
        Dim rUB As Integer = IIf(rIs辞書, rBackColorDN, KBODcurUB)
        Dim rUF As Integer = IIf(rIs辞書, rForeColorDN, KBODcurUF)
        Dim rDB As Integer = IIf(rIs辞書, rBackColorDN, KBODcurDB)
        Dim rDF As Integer = IIf(rIs辞書, rForeColorDN, KBODcurDF)

        gggbol = KBOD.ColorsAllSet(rUB, rUF, rDB, rDF, False)
        gggbol = KCHG.CellColorExGetSet(0, 1, rUB, rUF, rDB, rDF, False)
        JISHO.ColorChangeFromOutSide(rUB, rUF, rDB, rDF)
    End Sub

    ''' <summary>
    ''' Routes a KBOD click. While TBOX is shown, a vbCrLf text inserts a line break outside U1 and
    ''' U2 and goes no further. Otherwise the output character is worked out and zInpSwChange may
    ''' load a new grid. The character then goes to JISHO in 辞書 mode, or else into TBOX with "~"
    ''' turned into line breaks unless JISHO takes it.
    ''' </summary>
    Private Sub KBOD_BtnClick(ByVal Index As Integer, ByVal BtnText As String) Handles KBOD.BtnClick
        If TBOX.Visible Then
            If BtnText = vbCrLf Then
                If MelbemexMode <> tagUser1 And MelbemexMode <> tagUser2 Then
                    TBOX.SelectedText = vbCrLf
                    TBOX.Focus()
                End If
                Exit Sub
            End If
        End If

        Dim rChar As String = ""
        ' In kanji mode, only a non-blank key of a shown kanji list (key 100 is +), other than key
        ' 100, types; index keys only navigate.
        If m漢字モード Then
            If KBOD.CellButtonText(100) = "+" Then
                If Index <> 100 Then
                    If Trim(BtnText) <> "" Then rChar = BtnText
                End If
            End If
        Else
            rChar = BtnText
        End If

        ' rChar was taken from the clicked caption before this call may replace the grid.
        zInpSwChange(KBOD, Index, BtnText)

        If MelbemexMode = tag辞書 Then
            gggbol = JISHO.aaKBOD_Click_After(rChar)
        Else
            ' When JISHO returns True, the character is neither inserted nor raised.
            If JISHO.aaKBOD_Click_After_NOT_MelbemexMode_tag辞書(rChar) Then Exit Sub

            If rChar <> "" Then
                Dim rText As String = zzStrChgToVbCrLf(rChar, False)
                If TBOX.Visible Then TBOX.SelectedText = rText
                RaiseEvent BtnCharClick(Index, rText)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Replaces each "~" with vbCrLf and, if asked, strips trailing line breaks. With stripping on,
    ''' "a~b~~" becomes "a", CRLF, "b".
    ''' </summary>
    Private Function zzStrChgToVbCrLf(ByVal sss As String, ByVal 文末の改行を削除 As Boolean) As String
        Dim rStr As String
        rStr = ⅩStrChgOldStrNewStr(sss, "~", vbCrLf)
        If 文末の改行を削除 Then
            Do While VB.Right(rStr, 2) = vbCrLf
                rStr = ⅩVBStrLeft(rStr, Len(rStr) - 2)
            Loop
        End If
        Return rStr
    End Function

    ''' <summary>
    ''' In-place key edits go to KBOD_TextChg, which ignores them outside U1 and U2.
    ''' </summary>
    Private Sub KBOD_CellTextByIndexChanged(ByVal Index As Integer, ByVal NewText As String) Handles KBOD.CellTextByIndexChanged
        gggint = KBOD_TextChg(Index, NewText)
    End Sub

    Private Sub KBOD_ユーザー定義ボタンの選択がマウス異動で変更されました(ByVal rUserCont As Control, ByVal rText As String) Handles KBOD.ユーザー定義ボタンの選択がマウス異動で変更されました
    End Sub

    ''' <summary>
    ''' Runs the edit keys against TBOX after focusing it; any exception is shown in a message box.
    ''' </summary>
    Private Sub KEDT_BtnClick(ByVal Index As Integer, ByVal BtnText As String) Handles KEDT.BtnClick
        Dim rX1, rY1, rX2, rY2 As Integer
        Dim rPos As Point
        Try
            TBOX.Focus()
            Select Case BtnText
                Case "半角", "全角", "'", """", "&", "*"
                    Dim rStr As String = BtnText
                    ' 半角 types an ASCII space and 全角 an ideographic space; the other captions type
                    ' themselves.
                    If rStr = "半角" Then rStr = " "
                    If rStr = "全角" Then rStr = "　"
                    TBOX.SelectedText = rStr
                    RaiseEvent BtnEditClick(BtnText)

                Case EDRET
                    TBOX.SelectedText = vbCrLf
                    RaiseEvent BtnEditClick(BtnText)

                Case EDIME
                    ' Toggles between Hiragana and Off; the ImeModeChanged handler then swaps the
                    ' text box colors.
                    If TBOX.ImeMode <> ImeMode.Hiragana Then
                        TBOX.ImeMode = ImeMode.Hiragana
                    Else
                        TBOX.ImeMode = ImeMode.Off
                    End If
                    RaiseEvent IMEChangedByBtnClick(TBOX.ImeMode)

                Case EDBS
                    TBOX.Focus()
                    ' SendKeys acts on the focused control, hence the focus call just before. True
                    ' makes it wait for the key to be processed.
                    My.Computer.Keyboard.SendKeys("{BS}", True)
                    RaiseEvent BtnEditClick(BtnText)

                Case EDDEL
                    TBOX.Focus()
                    My.Computer.Keyboard.SendKeys("{DEL}", True)
                    RaiseEvent BtnEditClick(BtnText)

                Case EDコピー
                    My.Computer.Clipboard.Clear()
                    ' Clipboard.SetText throws on an empty string. This key is disabled by
                    ' TBOX_TextChanged while the box is empty, and the Catch covers the rest.
                    My.Computer.Clipboard.SetText(TBOX.Text)
                    RaiseEvent BtnEditClick(BtnText)

                Case EDクリア
                    TBOX.Text = ""
                    RaiseEvent BtnEditClick(BtnText)

                Case ED設定
                    RaiseEvent BtnEditClick(BtnText)
                    If mParent Is Nothing Then Exit Sub

                    ' The menu is attached to the parent only around the Show call. It opens at
                    ' the top-left of the last KEDT cell, offset by the parent's and Panel2's
                    ' positions into coordinates of the parent's container.
                    TBOX.ImeMode = ImeMode.Off
                    mParent.ContextMenuStrip = mMenu
                    If KEDT.SizeGet_Cell(True, KEDT.CellCount, rX1, rY1, rX2, rY2) Then
                        rPos.X = mParent.Left + mParentMelbemex.Left + rX1
                        rPos.Y = mParent.Top + mParentMelbemex.Top + rY1
                        mMenu.Show(mParent.Parent, rPos)
                    End If
                    mParent.ContextMenuStrip = Nothing
            End Select
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub TBOX_DragOver(sender As Object, e As DragEventArgs) Handles TBOX.DragOver
        gggbol = ⅩOLEDragDropテキストイベントANSI(2, TBOX, e, "", 0, 0)
    End Sub

    Private Sub TBOX_DragDrop(sender As Object, e As DragEventArgs) Handles TBOX.DragDrop
        Dim rText As String = ""
        Dim rX, rY As Integer
        ' Dropped text is cut to 1000 characters and replaces the selection.
        If ⅩOLEDragDropテキストイベントANSI(3, TBOX, e, rText, rX, rY) Then TBOX.SelectedText = ⅩVBStrLeft(rText, 1000)
    End Sub

    ''' <summary>
    ''' BS, DEL, Copy and Clear (KEDT 9 to 12) are enabled only while the box has text.
    ''' </summary>
    Private Sub TBOX_TextChanged(sender As Object, e As EventArgs) Handles TBOX.TextChanged
        Dim rHasText As Boolean = (TBOX.Text <> "")
        KEDT.CellEnabledByIndex(9) = rHasText
        KEDT.CellEnabledByIndex(10) = rHasText
        KEDT.CellEnabledByIndex(11) = rHasText
        KEDT.CellEnabledByIndex(12) = rHasText
    End Sub

    Private Sub TBOX_ImeModeChanged(sender As Object, e As EventArgs) Handles TBOX.ImeModeChanged
        TextBoxImeModeChanged(TBOX)
    End Sub

    ''' <summary>
    ''' KBOD's own edit text box gets the same IME coloring.
    ''' </summary>
    Private Sub KBOD_IMEmodeColorを設定してください(ByRef wTextBox As TextBox) Handles KBOD.IMEmodeColorを設定してください
        TextBoxImeModeChanged(wTextBox)
    End Sub

    ''' <summary>
    ''' Key tip texts are allowed only while JISHO is in read mode.
    ''' </summary>
    Private Sub KBOD_ユーザー定義ボタンの設定mTipTextを表示してよろしいですか(ByRef wVisibleOK As Boolean) Handles KBOD.ユーザー定義ボタンの設定mTipTextを表示してよろしいですか
        wVisibleOK = JISHO.ReadMode
    End Sub

    ''' <summary>
    ''' Off and Alpha count as non-IME and get the STD pair; every other ImeMode gets the IME pair.
    ''' </summary>
    Private Sub TextBoxImeModeChanged(ByRef wTextBox As TextBox)
        Dim rBackColor, rForeColor As Color
        If wTextBox.ImeMode = ImeMode.Off Or wTextBox.ImeMode = ImeMode.Alpha Then
            rBackColor = ⅩColor_from_INT(mTBOXSTDc背)
            rForeColor = ⅩColor_from_INT(mTBOXSTDc字)
        Else
            rBackColor = ⅩColor_from_INT(mTBOXIMEc背)
            rForeColor = ⅩColor_from_INT(mTBOXIMEc字)
        End If
        wTextBox.BackColor = rBackColor
        wTextBox.ForeColor = rForeColor
    End Sub

    ''' <summary>
    ''' The dialog opens with KEDT's font and colors as its initial values.
    ''' </summary>
    Private Sub ooDlgFontColor_フォント名とサイズと色のデーターをください(ByRef wFontName As String, ByRef wFontSizeIdx_0_4 As Integer, ByRef wFontBold As Boolean, ByRef wBackColorUP As Integer, ByRef wForeColorUP As Integer, ByRef wBackColorDN As Integer, ByRef wForeColorDN As Integer) Handles ooDlgFontColor.フォント名とサイズと色のデーターをください
        KEDT.ooDlgColorFont_フォント名とサイズと色のデーターをください(wFontName, wFontSizeIdx_0_4, wFontBold, wBackColorUP, wForeColorUP, wBackColorDN, wForeColorDN)
    End Sub

    Private Sub ooDlgFontColor_設定メニューのテキストをください1(ByRef wmnu00 As String, ByRef wmnu01 As String, ByRef wmnu02 As String, ByRef wmnu03 As String, ByRef wmnu04 As String, ByRef wmnu05 As String, ByRef wmnu06 As String, ByRef wmnu07 As String, ByRef wmnu08 As String) Handles ooDlgFontColor.設定メニューのテキストをください
        wmnu00 = FCmnuText0
        wmnu01 = FCmnuText1
        wmnu02 = FCmnuText2
        wmnu03 = FCmnuText3
        wmnu04 = FCmnuText4
        wmnu05 = FCmnuText5
        wmnu06 = FCmnuText6
        wmnu07 = FCmnuText7
        wmnu08 = FCmnuText8
    End Sub

    ''' <summary>
    ''' Items 0 to 3 fill the ByRef values from a part and are the only ones that set w呼び出し元に設定する
    ''' True; items 5 to 8 apply the values to a part. Font sizes travel as an index: 0 for up to 10
    ''' pt, 1 up to 12, 2 up to 15, 3 up to 18, 4 above. They come back as 10, 12, 15, 18 or 22, so
    ''' 14 pt returns as 15.
    ''' </summary>
    Private Sub ooDlgFontColor_設定メニューがクリックされました(ByRef w呼び出し元に設定する As Boolean, ByRef wmnu00_08 As String, ByRef rwFontName As String, ByRef rwFontSizeIdx_0_4 As Integer, ByRef rwFontBold As Boolean, ByRef rwBackColorUP As Integer, ByRef rwForeColorUP As Integer, ByRef rwBackColorDN As Integer, ByRef rwForeColorDN As Integer) Handles ooDlgFontColor.設定メニューがクリックされました

        Select Case wmnu00_08
            Case FCmnuText0, FCmnuText1, FCmnuText2, FCmnuText3
                w呼び出し元に設定する = True
            Case Else
                w呼び出し元に設定する = False
        End Select

        Select Case wmnu00_08
            Case FCmnuText0
                With TBOX.Font
                    rwFontName = .Name
                    rwFontBold = .Bold
                    Select Case .Size
                        Case Is <= 10
                            rwFontSizeIdx_0_4 = 0
                        Case Is <= 12
                            rwFontSizeIdx_0_4 = 1
                        Case Is <= 15
                            rwFontSizeIdx_0_4 = 2
                        Case Is <= 18
                            rwFontSizeIdx_0_4 = 3
                        Case Else
                            rwFontSizeIdx_0_4 = 4
                    End Select
                End With
                rwBackColorUP = mTBOXSTDc背
                rwForeColorUP = mTBOXSTDc字
                rwBackColorDN = mTBOXIMEc背
                rwForeColorDN = mTBOXIMEc字

            Case FCmnuText1
                KEDT.ooDlgColorFont_フォント名とサイズと色のデーターをください(rwFontName, rwFontSizeIdx_0_4, rwFontBold, rwBackColorUP, rwForeColorUP, rwBackColorDN, rwForeColorDN)

            Case FCmnuText2
                KCHG.ooDlgColorFont_フォント名とサイズと色のデーターをください(rwFontName, rwFontSizeIdx_0_4, rwFontBold, rwBackColorUP, rwForeColorUP, rwBackColorDN, rwForeColorDN)

            Case FCmnuText3
                ' In 辞書 mode KBOD carries the 辞書 key's colors, so KCHG key 2 is pressed first.
                If MelbemexMode = tag辞書 Then KCHG.ButtonPushUpDown(2) = True
                KBOD.ooDlgColorFont_フォント名とサイズと色のデーターをください(rwFontName, rwFontSizeIdx_0_4, rwFontBold, rwBackColorUP, rwForeColorUP, rwBackColorDN, rwForeColorDN)

            Case FCmnuText4
                Exit Sub

            Case FCmnuText5
                With TBOX.Font
                    ' Bold comes from the dialog; italic and underline are kept from the current
                    ' font.
                    Dim rStyle As FontStyle = IIf(rwFontBold, FontStyle.Bold, FontStyle.Regular) Or (.Style And (FontStyle.Italic Or FontStyle.Underline))
                    Dim rFontSize As Single = 10
                    Select Case rwFontSizeIdx_0_4
                        Case 0
                            rFontSize = 10
                        Case 1
                            rFontSize = 12
                        Case 2
                            rFontSize = 15
                        Case 3
                            rFontSize = 18
                        Case 4
                            rFontSize = 22
                    End Select
                    gggbol = Ⅹコントロールフォント変更(TBOX, rwFontName, rFontSize, rStyle)
                End With
                mTBOXSTDc背 = rwBackColorUP
                mTBOXSTDc字 = rwForeColorUP
                mTBOXIMEc背 = rwBackColorDN
                mTBOXIMEc字 = rwForeColorDN
                ' Reapplies the colors for the current ImeMode.
                TBOX_ImeModeChanged(Nothing, Nothing)

            Case FCmnuText6
                KEDT.ooDlgColorFont_フォント名とサイズと色を設定してください(rwFontName, rwFontSizeIdx_0_4, rwFontBold, rwBackColorUP, rwForeColorUP, rwBackColorDN, rwForeColorDN)

            Case FCmnuText7
                KCHG.ooDlgColorFont_フォント名とサイズと色を設定してください(rwFontName, rwFontSizeIdx_0_4, rwFontBold, rwBackColorUP, rwForeColorUP, rwBackColorDN, rwForeColorDN)

            Case FCmnuText8
                If MelbemexMode = tag辞書 Then KCHG.ButtonPushUpDown(2) = True
                KBOD.ooDlgColorFont_フォント名とサイズと色を設定してください(rwFontName, rwFontSizeIdx_0_4, rwFontBold, rwBackColorUP, rwForeColorUP, rwBackColorDN, rwForeColorDN)
                ' Records the new KBOD colors as the ones restored after 辞書 mode.
                gggbol = KBOD.ColorsAllGet(KBODcurUB, KBODcurUF, KBODcurDB, KBODcurDF)
        End Select
    End Sub

    Private Sub DlgKeyEdit_ボタンTextChanged(ByVal rUser As String, ByVal rColumnIndex_0Base As Integer, ByVal rRowIndex_0Base As Integer, ByVal rNewCap As String) Handles DlgKeyEdit.ボタンTextChanged
        ' Row and column are 0-based: row 2, column 3 gives key 24.
        Dim rKeyIndex As Integer = rRowIndex_0Base * 10 + rColumnIndex_0Base + 1
        gggint = KBOD_TextChg(rKeyIndex, rNewCap)
    End Sub

    Private Sub KEDT_セルカスタムカラーを設定してください(ByVal Index As Integer) Handles KEDT.セルカスタムカラーを設定してください
        zzKEDT_KCHG_セルカスタムカラーを設定してください("KEDT", Index)
    End Sub

    Private Sub KCHG_セルカスタムカラーを設定してください(ByVal Index As Integer) Handles KCHG.セルカスタムカラーを設定してください
        zzKEDT_KCHG_セルカスタムカラーを設定してください("KCHG", Index)
    End Sub

    ''' <summary>
    ''' Frames the cell, opens the per-cell color dialog and hides the frame afterwards. Nothing
    ''' opens if the cell's position cannot be found. The first dialog argument is False only for
    ''' KCHG key 1, the 辞書 key.
    ''' </summary>
    Private Sub zzKEDT_KCHG_セルカスタムカラーを設定してください(ByVal rContName As String, ByVal Index As Integer)
        If Not zzCellBtnWakuBox_PosSet(zz五clsButtonsFromName(rContName), Index) Then Exit Sub

        ooDlgCellColor = New frmDlgBtnsFontColorEX
        ooDlgCellColor.aaダイアログ_色を設定_Show1(Not (rContName = "KCHG" And Index = 1), rContName, Index, mParent.TopLevelControl, "セルボタンの色を個別に設定", 0, 0)
        If ooDlgCellColor IsNot Nothing Then ooDlgCellColor.Dispose()

        mCellBtnWakuBox.Visible = False
    End Sub

    ''' <summary>
    ''' An empty part name asks for the window's colors; otherwise the cell's own colors, or the
    ''' group colors when it has none.
    ''' </summary>
    Private Sub ooDlgCellColor_色のデーターをください(ByRef wIsグループカラー As Boolean, ByVal rContName As String, ByVal rIndex As Integer, ByRef wBackColorUP As Integer, ByRef wForeColorUP As Integer, ByRef wBackColorDN As Integer, ByRef wForeColorDN As Integer) Handles ooDlgCellColor.色のデーターをください
        If rContName = "" Then
            wBackColorUP = ⅩColor構造体_to_色値(mParent.TopLevelControl.BackColor)
            wForeColorUP = ⅩColor構造体_to_色値(mParent.TopLevelControl.ForeColor)
            wIsグループカラー = False
        Else
            zzooDlgCellColor_色の処理(0, wIsグループカラー, rContName, rIndex, wBackColorUP, wForeColorUP, wBackColorDN, wForeColorDN)
        End If
    End Sub

    ''' <summary>
    ''' An empty part name applies the colors to the form, the parent and SPRT, and lets the grids
    ''' and JISHO follow. PropartysRW also calls this on load.
    ''' </summary>
    Private Sub ooDlgCellColor_色を設定してください(ByVal rContName As String, ByVal rIndex As Integer, ByVal rBackColorUP As Integer, ByVal rForeColorUP As Integer, ByVal rBackColorDN As Integer, ByVal rForeColorDN As Integer) Handles ooDlgCellColor.色を設定してください
        Dim rColor As Color
        Dim rIsグループカラー As Boolean
        If rContName = "" Then
            rColor = ⅩColor構造体_from_色値(rBackColorUP)
            mParent.TopLevelControl.BackColor = rColor
            mParent.BackColor = rColor
            SPRT.BackColor = rColor

            rColor = ⅩColor構造体_from_色値(rForeColorUP)
            mParent.TopLevelControl.ForeColor = rColor
            mParent.ForeColor = rColor
            SPRT.ForeColor = rColor

            gggbol = KEDT.ParentBackColorChanged(mParent)
            gggbol = KCHG.ParentBackColorChanged(mParent)
            gggbol = KBOD.ParentBackColorChanged(mParent)
            gggbol = JISHO.ColorChangeFromOutSide_Buttons(rBackColorUP, rForeColorUP)
        Else
            zzooDlgCellColor_色の処理(1, rIsグループカラー, rContName, rIndex, rBackColorUP, rForeColorUP, rBackColorDN, rForeColorDN)
        End If
    End Sub

    ''' <summary>
    ''' Get0_Set1 0 reads the cell's custom colors into the ByRef values; 1 writes them. A back
    ''' color of -1, the value 色を標準に戻してください writes, makes the read fall back to the group colors and
    ''' sets wIsグループカラー True. Writing KCHG key 1 reruns KCHG_StaticStateChanged so KBOD and JISHO
    ''' take the new 辞書 colors.
    ''' </summary>
    Private Sub zzooDlgCellColor_色の処理(ByVal Get0_Set1 As Integer, ByRef wIsグループカラー As Boolean, ByVal rContName As String, ByVal rIndex As Integer, ByRef rwBackColorUP As Integer, ByRef rwForeColorUP As Integer, ByRef rwBackColorDN As Integer, ByRef rwForeColorDN As Integer)
        Dim rCont As 五clsButtons = zz五clsButtonsFromName(rContName)
        If rCont Is Nothing Then Exit Sub

        gggbol = rCont.CellColorExGetSet(Get0_Set1, rIndex, rwBackColorUP, rwForeColorUP, rwBackColorDN, rwForeColorDN, True)

        If Get0_Set1 = 0 And rContName <> "" Then
            If rwBackColorUP = -1 Then
                rCont.ooDlgColorFont_フォント名とサイズと色のデーターをください("", 9, False, rwBackColorUP, rwForeColorUP, rwBackColorDN, rwForeColorDN)
                wIsグループカラー = True
            Else
                wIsグループカラー = False
            End If
        End If

        If Get0_Set1 = 1 Then
            If rContName = "KCHG" And rIndex = 1 Then KCHG_StaticStateChanged(1, KCHG.CellButtonText(1), MelbemexMode = tag辞書, True)
        End If
    End Sub

    ''' <summary>
    ''' Maps the part names used by the color dialogs to grids. Only KCHG and KEDT are mapped;
    ''' anything else gives Nothing.
    ''' </summary>
    Private Function zz五clsButtonsFromName(ByVal rContName As String) As 五clsButtons
        If rContName = "KCHG" Then
            Return KCHG
        ElseIf rContName = "KEDT" Then
            Return KEDT
        Else
            Return Nothing
        End If
    End Function

    Private Sub ooDlgCellColor_色を標準に戻してください(ByVal rContName As String, ByVal rIndex As Integer) Handles ooDlgCellColor.色を標準に戻してください
        Dim rCont As 五clsButtons = zz五clsButtonsFromName(rContName)
        If rCont Is Nothing Then Exit Sub

        ' Writing -1 to all four clears the cell's own colors, so later reads fall back to the
        ' group colors.
        gggbol = rCont.CellColorExGetSet(1, rIndex, -1, -1, -1, -1, True)
    End Sub

    Private Sub JISHO_JishoListBIG_ShowHide(ByVal ShowTrue_HideFalse As Boolean) Handles JISHO.JishoListBIG_ShowHide
        ' The ● key is disabled while the enlarged dictionary list is shown.
        KEDT.CellEnabledByIndex(13) = Not ShowTrue_HideFalse
    End Sub

    ''' <summary>
    ''' A clicked dictionary entry replaces the selection in TBOX; empty entries are ignored.
    ''' </summary>
    Private Sub JISHO_JishoListClick(ByVal ListItemText As String, ByVal ListItemIndex As Integer) Handles JISHO.JishoListClick
        If ListItemText <> "" Then
            TBOX.SelectedText = ListItemText
            TBOX.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Read mode shows TBOX and enables the edit keys. Edit mode hides TBOX, disables the edit keys
    ''' and brings the label to the front of the form.
    ''' </summary>
    Private Sub JISHO_JishoModeChange(ByVal rReadTrue_EditFalse As Boolean, ByRef wTextBox As TextBox, ByRef wListBox As ListBox) Handles JISHO.JishoModeChange
        KBOD_tag辞書_OnOff_ColorSet(rReadTrue_EditFalse)
        TBOX.Visible = rReadTrue_EditFalse
        KEDT.Enabled = rReadTrue_EditFalse

        With m辞書編集モードラベル
            .Visible = Not rReadTrue_EditFalse
            If .Visible Then .BringToFront()
        End With
    End Sub

    Private Sub ooDlgListFont_フォントを設定してください(ByVal rFontName As String, ByVal rFontSize As Integer, ByVal rFontBold As Boolean) Handles ooDlgListFont.フォントを設定してください
        gggbol = JISHO.フォントを設定してください(rFontName, rFontSize, rFontBold, True)
    End Sub

    ''' <summary>
    ''' One caption set. KeyTag is the mode or list tag; KeyCapLen is the characters per key for
    ''' fixed-width sets; CapsStr holds the captions; CapsStrCut is the separator, empty for
    ''' fixed-width sets.
    ''' </summary>
    Private Structure keys
        Public KeyTag As String
        Public KeyCapLen As Integer
        Public CapsStr As String
        Public CapsStrCut As String
    End Structure

End Class
