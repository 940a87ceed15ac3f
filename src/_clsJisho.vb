' Keeps a keyword dictionary split into one in-memory table per heading character, shows the
' entries for a typed keyword in a list, and lets the user edit them and save each table to its
' own text file. Text typed into mJiText is checked by KeyWordCheck, the table for its first
' character is read on first use by zJishoCheckAndLoad, and JishoWordAryGet fills mJiList. In edit
' mode a click on a list row puts mJiEditText over it with add, delete and cancel buttons;
' mJiEditbtns_Click rebuilds the comma-separated line and JishoKomokuChange writes it back into
' the ordered table. Tables marked as changed are written by AllSave through zJishoSave. Make must
' run first, because Jisho_Initialize, called at its end, builds the heading tables and separator
' strings that the lookups read.
Imports System.Runtime.InteropServices

Public Class 五clsJisho

    ' 分類項目(ヘディング一文字)ごとの辞書データー
    Private Structure wdstring
        <VBFixedString(1), MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Dim hed() As Char
        Dim wd() As String
        ''' <summary>
        ''' wDX is the count of used entries; wd(0) is never filled with an entry.
        ''' </summary>
        Dim wDX As Int32
        ''' <summary>
        ''' arymax is the upper bound wd was last ReDim'd to; it moves in steps of 50 through
        ''' zJishoKomokuAryAddDel.
        ''' </summary>
        Dim arymax As Int32
        ''' <summary>
        ''' loaded turns True only after the file has been read, so a missing file leaves the table
        ''' unloaded and zJishoCheckAndLoad tries again next time.
        ''' </summary>
        Dim loaded As Boolean
        ''' <summary>
        ''' change marks unsaved edits; zJishoSave clears it only after the file write succeeds.
        ''' </summary>
        Dim change As Boolean
        ''' <summary>
        ''' dosort is set when an entry is inserted and makes zJishoSave re-sort the entries before
        ''' writing.
        ''' </summary>
        Dim dosort As Boolean
        ''' <summary>
        ''' Key(n) is wDX+1 when no entry has the n-th heading character as its second character, so
        ''' a scan starting there finds nothing.
        ''' </summary>
        <VBFixedArray(99)> Dim Key() As Int32
        Dim keymax As Int32
        Public Sub Initialize()
            ReDim Key(99)
        End Sub
    End Structure
    ''' <summary>
    ''' Index 1..mJWDmax matches the character position in mHedKeyStr, because gcReset sets each hed
    ''' from Mid(mHedKeyStr, ID, 1).
    ''' </summary>
    Private mJWD() As wdstring
    Private mJWDmax As Int32
    ''' <summary>
    ''' True means read mode; the ReadMode property reads and writes this same field.
    ''' </summary>
    Private mJReadWriteMode As Boolean
    ''' <summary>
    ''' Filled by Jisho_Initialize: mHedKeyJpn holds 70 kana, mHedKeyEng 26 full-width letters, and
    ''' mHedKeyStr both joined (96 characters). mHedKeyJpnExt holds small kana and marks that are
    ''' allowed only after the first character.
    ''' </summary>
    Private mHedKeyStr, mHedKeyJpn, mHedKeyJpnExt, mHedKeyEng As String

    ''' <summary>
    ''' Only gcRep fills these; every call to zJishoKomokuAddRepDel clears them first.
    ''' </summary>
    Private mUnDoStr As String
    Private mUnDoCur As Int32
    Private mUnDoJWDIndex As Int32
    Private mUnDoTipIndex As Int32

    ''' <summary>
    ''' Keyword of an entry that has no items. JishoKomokuNullDel deletes that entry on the next
    ''' keyword change or save.
    ''' </summary>
    Private mOldNullHedStr As String

    Private mJishoFileFolder As String

    ''' <summary>
    ''' c13, c32 and c44 stay empty until Jisho_Initialize sets them to CrLf, space and comma.
    ''' </summary>
    Private c13 As String ' = vbCrLf
    Private c32, c44 As String
    ''' <summary>
    ''' Paths written by AllSave, each listed once; EntryFileStrs treats any file on this list as
    ''' changed.
    ''' </summary>
    Private mJishoChgFiles() As String

    ''' <summary>
    ''' Operation codes shared by zJishoKomokuAddRepDel and zJishoKomokuAryAddDel.
    ''' </summary>
    Const gcAdd As Short = 100 ' these used by zJisho...
    Const gcDel As Short = 101
    Const gcRep As Short = 102
    Const gcReset As Short = 110

    ''' <summary>
    ''' Backup name parts: a prefix and a time suffix that zJishoSave adds when it copies an
    ''' existing file.
    ''' </summary>
    Const cHedBackFile As String = "z-"
    Const cBackFileAddFormat As String = "-yyyyMMdd-HHmmss"
    ''' <summary>
    ''' Fixed-width layout for file times and OldOpenTime, so a binary string compare orders them in
    ''' time.
    ''' </summary>
    Const cEntryFileTimeFormat As String = "yyyyMMddHHmmss"
    Const cStdJishoName As String = "標準"

    ''' <summary>
    ''' Character limit for the text zJishoSave builds; past it the save is refused with a message.
    ''' </summary>
    Const cJishoFileMaxLen As Int32 = 500000
    Private Const c辞書フォルダ As String = "JishoTexts"

    Private Const Format最終更新 As String = "yyyy-MM-dd HH:mm:ss"

#Region "Event JishoModeChange"
    'rReadTrue_EditFalse, mJiTextをとおして以下にwTextBox,wListBoxを渡す
    Public Event JishoModeChange(rReadTrue_EditFalse As Boolean, ByRef wTextBox As TextBox, ByRef wListBox As ListBox)
    ''' <summary>
    ''' Raised with True when the multi-column list opens and with False when its close button hides
    ''' it.
    ''' </summary>
    Public Event JishoListBIG_ShowHide(ShowTrue_HideFalse As Boolean)
    ''' <summary>
    ''' Raised with the clicked item's text and index, or with vbCrLf and -1 on a right click in
    ''' read mode.
    ''' </summary>
    Public Event JishoListClick(ListItemText As String, ListItemIndex As Int32)
    ''' <summary>
    ''' Keyword box; each change of its text rebuilds mJiList.
    ''' </summary>
    Private WithEvents mJiText As TextBox
    Private WithEvents mJiModeChgBtn As Button
    Private WithEvents mJiList As ListBox
    Private WithEvents mJiEditText As TextBox
    Private WithEvents mJiEditBtnADD As Button
    Private WithEvents mJiEditBtnDEL As Button
    Private WithEvents mJiEditBtnCAN As Button
    Private WithEvents mJiListBig As ListBox
    Private WithEvents mJiListBigCloseBtn As Button
    Private WithEvents mJiListBigBtn As Button
    Private mMake_ing As Boolean
#End Region


#Region "Make,Size,Font"

    ''' <summary>
    ''' Only creates the controls and the 101-slot table array; nothing is parented, laid out or
    ''' initialised until Make runs.
    ''' </summary>
    Public Sub New()
        mMake_ing = True
        mJWD = New wdstring(100) {}
        mJiText = New TextBox
        mJiModeChgBtn = New Button
        mJiList = New ListBox
        mJiEditText = New TextBox
        mJiEditBtnADD = New Button
        mJiEditBtnDEL = New Button
        mJiEditBtnCAN = New Button
        mJiListBig = New ListBox
        mJiListBigCloseBtn = New Button
        mJiListBigBtn = New Button
    End Sub
    ''' <summary>
    ''' Parents every control and sets its look, then runs Jisho_Initialize. Returns False and shows
    ''' the exception text if any step throws.
    ''' </summary>
    Friend Function Make(rParentCont As Panel) As Boolean ' control is Form1.panelPACO

        Dim BackColor, ForeColor As Color
        BackColor = rParentCont.BackColor
        ForeColor = rParentCont.ForeColor

        Dim x As Boolean
        Try
            mMake_ing = True

            With mJiText
                .Parent = rParentCont
                .Font = .Parent.Font
                .MaxLength = 100
                .Multiline = False
                .WordWrap = False
                .ImeMode = ImeMode.NoControl
                .HideSelection = False
            End With
            mMake_ing = False
            With mJiModeChgBtn
                .Parent = rParentCont
                .Font = .Parent.Font
                .Text = " "
                .Visible = False
                .BackColor = BackColor
                .ForeColor = ForeColor
            End With
            With mJiList
                .Parent = rParentCont
                .Font = .Parent.Font
                .Sorted = False
                .IntegralHeight = False
                .ScrollAlwaysVisible = True
            End With

            With mJiEditText
                ' The edit box and its three buttons are children of mJiList, so their coordinates
                ' are list client coordinates and they can sit over a list row.
                .Parent = mJiList
                .Font = .Parent.Font
                .MaxLength = 100
                .Multiline = False
                .BorderStyle = BorderStyle.None
                .WordWrap = False
                .ImeMode = ImeMode.Off
                .HideSelection = False
                .Visible = False
            End With

            With mJiEditBtnADD
                .Parent = mJiList
                .Font = .Parent.Font
                .Text = "追加"
                .Visible = False
                .AutoEllipsis = True
                .BackColor = BackColor
                .ForeColor = ForeColor
            End With
            With mJiEditBtnDEL
                .Parent = mJiList
                .Font = .Parent.Font
                .Text = "削除"
                .Visible = False
                .AutoEllipsis = True
                .BackColor = BackColor
                .ForeColor = ForeColor
            End With
            With mJiEditBtnCAN
                .Parent = mJiList
                .Font = .Parent.Font
                .Text = "取消"
                .Visible = False
                .AutoEllipsis = True
                .BackColor = BackColor
                .ForeColor = ForeColor
            End With

            ' Multi-column view of the same items, hidden until the "+" button opens it.
            With mJiListBig
                .Parent = rParentCont
                .Font = .Parent.Font
                .Sorted = False
                .IntegralHeight = False
                .MultiColumn = True
                .HorizontalScrollbar = True
                .ColumnWidth = 100
                .Visible = False
            End With
            With mJiListBigCloseBtn
                .Parent = rParentCont
                .Font = .Parent.Font
                .Text = ChrW(&HD7)
                .Visible = False
                .BackColor = BackColor
                .ForeColor = ForeColor
            End With
            With mJiListBigBtn
                .Parent = rParentCont
                .Font = .Parent.Font
                .Text = "+"
                .Visible = False
                .AutoEllipsis = True
                .BackColor = BackColor
                .ForeColor = ForeColor
            End With

            ' Must come after the controls exist; it sets JishoFileFolder and the heading tables
            ' used by every lookup.
            Call Jisho_Initialize()

            x = True

        Catch Ex As Exception
            MsgBox("ERROR in 五clsMelbemex.Make()" & vbCrLf & Ex.ToString)
            x = False
        End Try

        Return x

    End Function
    ''' <summary>
    ''' Lays out all controls inside the given rectangle and keeps it in the Static variables. A
    ''' font change passes zeros and reuses the kept rectangle. Returns False without layout when
    ''' nothing changed and the big list is hidden.
    ''' </summary>
    Friend Function SizeChange(rFontChg As Boolean, rLeft As Int32, rTop As Int32, rWidth As Int32, rHeight As Int32) As Boolean
        Static mLeft, mTop, mWidth, mHeight As Int32
        Dim Non_editBox_Y As Int32, Non_editBox_H As Int32
        Dim wWidth, wHeight As Int32

        ' While the big list is showing, layout always runs with the given bounds, so the big list
        ' can follow its parent's size.
        If mJiListBig.Visible Then
        ElseIf rFontChg = True Then
            rLeft = mLeft : rTop = mTop : rWidth = mWidth : rHeight = mHeight
        Else
            If mLeft = rLeft And mTop = rTop And mWidth = rWidth And mHeight = rHeight Then Exit Function
        End If

        ' Width and height go through Ⅹ数値範囲Int with limits 50 to 400 and 100 to 2000; rLeft and
        ' rTop are used as given.
        wWidth = Ⅹ数値範囲Int(50, 400, rWidth)
        wHeight = Ⅹ数値範囲Int(100, 2000, rHeight)

        With mJiText
            .SetBounds(rLeft, rTop, wWidth, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)
            .Visible = True
        End With
        Non_editBox_H = mJiText.Height - 4
        With mJiModeChgBtn
            Dim wW As Int32
            ' The mode button asks for twice the inner text height as width, with 20 and one third
            ' of mJiText's client width as limits, and sits inside the right edge of mJiText.
            wW = Ⅹ数値範囲Int(20, mJiText.ClientRectangle.Width \ 3, Non_editBox_H * 2)
            .SetBounds(mJiText.Right - 2 - wW, rTop + 2, wW, Non_editBox_H, BoundsSpecified.All)
            .Visible = True
        End With

        Non_editBox_Y = mJiText.Bottom + 2
        With mJiList
            ' The list fills from just under mJiText down to rTop plus the limited height.
            .SetBounds(rLeft, Non_editBox_Y, wWidth, rTop + wHeight - Non_editBox_Y, BoundsSpecified.All)
            .Visible = True
        End With

        ' Non_editBox_Y and Non_editBox_H are reused here as width and height of the parent's
        ' client area.
        Non_editBox_Y = mJiListBig.Parent.ClientRectangle.Width
        Non_editBox_H = mJiListBig.Parent.ClientRectangle.Height
        With mJiListBig
            .SetBounds(0, 0, Non_editBox_Y, Non_editBox_H, BoundsSpecified.All)
        End With
        Non_editBox_Y = mJiModeChgBtn.Width
        ' The "+" button is as wide as the mode button and two list rows high; zzmJiListBigBtnSet
        ' decides whether it shows.
        Non_editBox_H = mJiList.ItemHeight * 2
        With mJiList
            mJiListBigBtn.SetBounds(.Left + .ClientRectangle.Width - Non_editBox_Y, .Top, Non_editBox_Y, Non_editBox_H, BoundsSpecified.All)
        End With
        Call zzmJiListBigBtnSet()
        If mJiListBig.Visible = True Then
            mJiListBig.BringToFront()
            mJiListBigCloseBtn.BringToFront()
        Else
            mJiModeChgBtn.BringToFront()
        End If
        mJiListBigCloseBtn.Visible = mJiListBig.Visible
        ' Keeps the caller's values, not the limited ones, so the next call with the same input is
        ' seen as unchanged.
        mLeft = rLeft : mTop = rTop
        mWidth = rWidth : mHeight = rHeight
        Return True
    End Function

    ''' <summary>
    ''' 分類項目ListBoxを 返す
    ''' </summary>
    ''' <returns></returns>
    Friend Function 辞書ListBox() As ListBox
        Return mJiList
    End Function
    Friend Function フォントデーターをください(ByRef wFontName As String, ByRef wFontSize As Int32, ByRef wFontBold As Boolean) As Boolean
        With mJiList.Font
            wFontName = .Name
            wFontSize = .Size
            wFontBold = .Bold
        End With
        Return True
    End Function
    ''' <summary>
    ''' Builds one Font from the arguments and shares it with the list, the keyword box, the mode
    ''' button and the edit controls. The two big-list controls keep their font until
    ''' mJiListBigBtn_Click copies it. Returns False when the font cannot be built.
    ''' </summary>
    Friend Function フォントを設定してください(rFontName As String, rFontSize As Int32, rFontBold As Boolean, DoReDraw As Boolean) As Boolean

        Dim wFS As FontStyle
        Try
            wFS = IIf(rFontBold, FontStyle.Bold, FontStyle.Regular)
            With mJiList
                .Font = New Font(rFontName, rFontSize, wFS)
                mJiText.Font = .Font
                mJiModeChgBtn.Font = .Font
                mJiList.Font = .Font
                mJiEditText.Font = .Font
                mJiEditBtnADD.Font = .Font
                mJiEditBtnDEL.Font = .Font
                mJiEditBtnCAN.Font = .Font
            End With
            ' Passing True with zeros makes SizeChange reuse the last rectangle, so the new font
            ' height reaches the layout.
            If DoReDraw Then gggbol = SizeChange(True, 0, 0, 0, 0)

            Return True
        Catch ex As Exception

        End Try

    End Function

#End Region '-------------------

#Region "color change from outside and button text change event"

    Friend Function ColorChangeFromOutSide_Buttons(辞書キーBK As Int32, 辞書キーFR As Int32) As Boolean
        Dim wColorB As Color, wColorF As Color
        wColorB = ⅩColor_from_INT(辞書キーBK) : wColorF = ⅩColor_from_INT(辞書キーFR)

        mJiModeChgBtn.BackColor = wColorB : mJiModeChgBtn.ForeColor = wColorF
        mJiListBigBtn.BackColor = wColorB : mJiListBigBtn.ForeColor = wColorF
        mJiListBigCloseBtn.BackColor = wColorB : mJiListBigCloseBtn.ForeColor = wColorF
        mJiEditBtnADD.BackColor = wColorB : mJiEditBtnADD.ForeColor = wColorF
        mJiEditBtnDEL.BackColor = wColorB : mJiEditBtnDEL.ForeColor = wColorF
        mJiEditBtnCAN.BackColor = wColorB : mJiEditBtnCAN.ForeColor = wColorF

        Return True
    End Function
    ''' <summary>
    ''' Read mode uses the D colours and edit mode the U colours for the keyword box and both lists.
    ''' Nothing in this class reapplies them when ReadMode changes.
    ''' </summary>
    Friend Function ColorChangeFromOutSide(辞書キーUB As Int32, 辞書キーUF As Int32, 辞書キーDB As Int32, 辞書キーDF As Int32) As Boolean

        Dim wColorB As Color, wColorF As Color

        wColorB = ⅩColor_from_INT(IIf(ReadMode, 辞書キーDB, 辞書キーUB))
        wColorF = ⅩColor_from_INT(IIf(ReadMode, 辞書キーDF, 辞書キーUF))
        mJiText.BackColor = wColorB : mJiText.ForeColor = wColorF

        mJiList.BackColor = wColorB : mJiList.ForeColor = wColorF
        mJiListBig.BackColor = wColorB : mJiListBig.ForeColor = wColorF

        Return True
    End Function
    ''' <summary>
    ''' Inserts the button text at the caret of the open edit box; returns False and does nothing
    ''' when the edit box is hidden.
    ''' </summary>
    Friend Function aaKBOD_Click_After_NOT_MelbemexMode_tag辞書(BtnText As String) As Boolean
        If mJiEditText.Visible = False Then Exit Function
        mJiEditText.SelectedText = BtnText
        Call qqqqq(mJiEditText.Text)
        Return True
    End Function
    Friend Function aaKBOD_Click_After(BtnText As String) As Boolean
        Return aaggTextBoxAddStr(mJiText, BtnText, False)
    End Function

    Friend Function aaKCHG_Click_After() As Boolean
        '-------------------------------------------
        '   ボタン処理  ：  ＣＨＧモード
        '-------------------------------------------
        mJiText.Text = ""

        Return True
    End Function

#End Region


    ''' <summary>
    ''' Rebuilds mJiList for the current keyword. It first drops a pending empty entry and closes
    ''' the editor, so no edit carries over to another keyword.
    ''' </summary>
    Private Sub mJiText_TextChanged(sender As Object, e As EventArgs) Handles mJiText.TextChanged
        On Error GoTo err_Renamed
        Dim wCount As Int32, h As String
        Dim hng() As String = {""}
        Call JishoKomokuNullDel()

        Call zmJiEditText_OnOff(False)
        mJiList.Items.Clear()
        h = mJiText.Text
        If h <> "" Then
            ' An invalid keyword empties the box, which raises this event again with empty text
            ' and leaves the list empty.
            If KeyWordCheck(h) = False Then
                mJiText.Text = ""
            Else
                If JishoWordAryGet(h, hng, wCount) Then
                    ' Index 1 of the split line is the keyword itself, so items start at 2.
                    For i32 As Int32 = 2 To wCount
                        mJiList.Items.Add(hng(i32))
                    Next i32
                End If
                ' In edit mode a trailing "*" row gives the user a place to click for a new item.
                ' If it is the only row, the keyword is remembered as an empty entry.
                If ReadMode = False Then
                    mJiList.Items.Add("*")
                    Call JishokomokuNullOldSet(h, mJiList)
                End If
            End If
        End If
        gggbol = zzmJiListBigBtnSet()
        Exit Sub
err_Renamed:
        If Err.Number <> 0 Then MsgBox(ErrorToString())
    End Sub
    ''' <summary>
    ''' Shows the "+" button at the top right of mJiList only in read mode, and only when the items
    ''' need more height than the list has.
    ''' </summary>
    Private Function zzmJiListBigBtnSet() As Boolean
        Dim wShow As Boolean = ReadMode And mJiList.ClientRectangle.Height < mJiList.PreferredHeight
        If wShow Then
            With mJiList
                mJiListBigBtn.SetBounds(2 + .Left + .ClientRectangle.Width - mJiListBigBtn.Width, 2 + .Top, 0, 0, BoundsSpecified.Location)
            End With
        End If
        mJiListBigBtn.Visible = wShow
        If wShow Then mJiListBigBtn.BringToFront()
        Return wShow
    End Function
    ''' <summary>
    ''' Sets ReadMode from mode unless OnStart is True, moves focus, rebuilds the list when the mode
    ''' actually changed and raises JishoModeChange.
    ''' </summary>
    Friend Function JishoModeCange(ByRef mode As Boolean, ByRef OnStart As Boolean, Optional ByRef rCurBox As TextBox = Nothing) As Boolean
        Dim NowMode As Int32
        Dim 表示の処理 As Boolean = True
        On Error GoTo err_Renamed

        If OnStart = False Then
            'INIT時のみフラグセットしない
            NowMode = CInt(ReadMode)
            ReadMode = mode
        End If
        Select Case ReadMode
            Case False
                mJiText.Focus()
            ' 表示の処理 is True, so this case is read mode. Focus goes to rCurBox unless it is one of
            ' this class's own text boxes.
            Case 表示の処理
                If rCurBox Is Nothing = False Then
                    Select Case True

                        Case rCurBox Is mJiText
                        Case rCurBox Is mJiEditText
                        Case Else
                            If rCurBox.Enabled Then rCurBox.Focus()
                    End Select
                End If
        End Select

        ' The list content differs between modes because edit mode adds the "*" row, so it is
        ' rebuilt through the text-changed handler.
        If (NowMode <> CInt(ReadMode)) Then mJiText_TextChanged(mJiText, New EventArgs())
        RaiseEvent JishoModeChange(mode, mJiText, mJiList)

        Exit Function
err_Renamed:
        If Err.Number <> 0 Then MsgBox(ErrorToString())
        Exit Function
    End Function

#Region "Sub ファイルの入出力"

    '-------------------------------
    Private Function EntryFileHedsByMainHed(ByRef hed As String, ByRef Key() As String) As Boolean

        Key(1) = hed : Key(2) = "" : Key(3) = ""
        Select Case hed
            Case "か" : Key(2) = "が"
            Case "き" : Key(2) = "ぎ"
            Case "く" : Key(2) = "ぐ"
            Case "け" : Key(2) = "げ"
            Case "こ" : Key(2) = "ご"
            Case "さ" : Key(2) = "ざ"
            Case "し" : Key(2) = "じ"
            Case "す" : Key(2) = "ず"
            Case "せ" : Key(2) = "ぜ"
            Case "そ" : Key(2) = "ぞ"
            Case "た" : Key(2) = "だ"
            Case "ち" : Key(2) = "ぢ"
            Case "つ" : Key(2) = "づ"
            Case "て" : Key(2) = "で"
            Case "と" : Key(2) = "ど"
            Case "は" : Key(2) = "ば" : Key(3) = "ぱ"
            Case "ひ" : Key(2) = "び" : Key(3) = "ぴ"
            Case "ふ" : Key(2) = "ぶ" : Key(3) = "ぷ"
            Case "へ" : Key(2) = "べ" : Key(3) = "ぺ"
            Case "ほ" : Key(2) = "ぼ" : Key(3) = "ぽ"
        End Select

    End Function
    ''' <summary>
    ''' Returns True with the joined file texts of hed and its voiced forms only when one of those
    ''' files is newer than OldOpenTime or was saved by AllSave; then OldOpenTime becomes now.
    ''' Otherwise wText is left unchanged.
    ''' </summary>
    Private Function EntryFileStrs(ByRef hed As String, ByRef wText As String, ByRef OldOpenTime As String) As Boolean
        Dim h, wFileName As String, JishoOpenKey(3) As String
        Dim k As Short, JishoIndex As Int32
        Dim ChgFileExist As Boolean = False

        EntryFileStrs = False
        Call EntryFileHedsByMainHed(hed, JishoOpenKey)

        For k = 1 To 3
            wFileName = JishoOpenKey(k)
            If wFileName = "" Then Continue For
            JishoIndex = zJishoIndex(wFileName)
            h = zJishoFileName(JishoIndex)
            If Ⅹファイルは存在(h) Then 'exist
                JishoOpenKey(k) = h
                ' wFileName is reused here for the file time in cEntryFileTimeFormat, so the
                ' compare with OldOpenTime is a plain binary string compare.
                wFileName = Format(FileDateTime(h), cEntryFileTimeFormat)
                If StrComp(wFileName, OldOpenTime, vbBinaryCompare) > 0 Then
                    ChgFileExist = True
                ElseIf Ⅹ文を配列から探す(mJishoChgFiles, h, True, 0) > 0 Then
                    ChgFileExist = True
                End If
            End If
        Next k
        If ChgFileExist = False Then
            Exit Function
        End If
        wFileName = ""
        For k = 1 To 3
            h = ⅩFileTextOpen(JishoOpenKey(k))
            If h <> "" Then wFileName = wFileName & h
        Next k
        ' If every file text was empty, returns False and OldOpenTime is not moved.
        If wFileName <> "" Then
            wText = wFileName
            OldOpenTime = Format(Now, cEntryFileTimeFormat)
            Return True
        End If
    End Function

    Private Function JishoFilesChangedClear() As Boolean
        ReDim mJishoChgFiles(0)
    End Function
    ''' <summary>
    ''' Deletes a pending empty entry first, so a keyword with no items is not written, then saves
    ''' every changed table.
    ''' </summary>
    Friend Function SaveAllChangedFile() As Boolean
        gggbol = JishoKomokuNullDel()
        Call AllSave()
    End Function

    Friend Property JishoFileFolder As String
        Set(value As String)
            ' An existing folder is kept; a missing one shows a message and leaves the folder
            ' empty.
            If Ⅹフォルダは存在(value) Then
                mJishoFileFolder = value
            Else
                MsgBox("辞書フォルダーが見つかりません。" & vbCrLf & vbCrLf & value)
                mJishoFileFolder = ""
            End If
        End Set
        Get
            Return mJishoFileFolder
        End Get
    End Property

    Friend Property ReadMode() As Boolean
        Set(value As Boolean)
            mJReadWriteMode = value
        End Set
        Get
            Return mJReadWriteMode
        End Get
    End Property

    ''' <summary>
    ''' True when any table has unsaved edits; otherwise the Get ends without a Return and yields
    ''' False.
    ''' </summary>
    Private ReadOnly Property Changed() As Boolean
        Get
            For i32 As Int32 = 1 To mJWDmax
                If mJWD(i32).change = True Then
                    Return True
                End If
            Next
        End Get
    End Property

    ''' <summary>
    ''' One sorted ListBox is lent to every zJishoSave call as its sorting buffer and disposed after
    ''' the loop.
    ''' </summary>
    Private Function AllSave() As Boolean
        Try
            Dim wI As Int32, p As String
            Dim lstx As New ListBox
            lstx.Sorted = True
            For wI = 1 To mJWDmax
                If mJWD(wI).change = True Then
                    p = zJishoSave(wI, lstx)
                    If p <> "" Then
                        ' Each saved path is added to mJishoChgFiles once.
                        If Ⅹ文を配列から探す(mJishoChgFiles, p, True, 0) = 0 Then
                            Call Ⅹ文配列に一つの文要素を追加(mJishoChgFiles, 0, p, 50)
                        End If
                    End If
                End If
            Next
            lstx.Dispose()
            Return True
        Catch ex As Exception
            MsgBox("ERROR in AllSave()" & vbCrLf & ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Fills ary with items for keyword hed and sets max to the highest filled index; ary(1) is the
    ''' keyword and items start at 2. Edit mode takes the one entry whose keyword equals hed. Read
    ''' mode gathers the items of every entry whose keyword starts with hed.
    ''' </summary>
    Private Function JishoWordAryGet(ByRef hed As String, ByRef ary() As String, ByRef max As Int32) As Boolean
        Dim wJWD, wCur As Int32
        Dim hen() As String = {""}
        Dim L, i32, IX32 As Int32, h, hNext As String
        JishoWordAryGet = False
        max = 0 : ReDim ary(max)
        h = hed
        wJWD = zJishoCheckAndLoad(Left(h, 1))
        If wJWD > 0 Then
            ' The comma makes the search key longer than two characters whenever hed has a second
            ' character, which lets zJishoKeyIndexGet jump to that character's block.
            wCur = zJishoKeyIndexGet("read", wJWD, h & c44)
            ' A start index past wDX means no entry has this second character, so nothing is
            ' found.
            If wCur <= mJWD(wJWD).wDX Then
                If mJReadWriteMode = False Then
                    ' Matching "keyword," rather than "keyword" keeps "あい" from matching "あいさつ".
                    h = h & c44
                    L = Len(h)
                    For i32 = wCur To mJWD(wJWD).wDX
                        If Left(mJWD(wJWD).wd(i32), L) = h Then
                            max = Ⅹ文をカットして配列にする(mJWD(wJWD).wd(i32), c44, ary, False)
                            If max > 0 Then JishoWordAryGet = True
                            Exit For
                        End If
                    Next i32
                Else ' find one and add next
                    hNext = zKyeWordNext(h)
                    max = 1
                    ReDim ary(max)
                    ary(max) = h
                    ' A one-character keyword matches only its own entry. Longer ones match every
                    ' entry that starts with them, so "あい" collects the items of both "あい," and
                    ' "あいさつ,".
                    If Len(h) = 1 Then h = h & c44
                    L = Len(h)
                    For i32 = wCur To mJWD(wJWD).wDX
                        If Len(mJWD(wJWD).wd(i32)) >= L Then

                            If Left(mJWD(wJWD).wd(i32), L) = h Then
                                IX32 = Ⅹ文をカットして配列にする(mJWD(wJWD).wd(i32), c44, hen, False)
                                If IX32 > 0 Then
                                    JishoWordAryGet = True
                                    For j32 As Int32 = 2 To IX32
                                        max = max + 1
                                        ReDim Preserve ary(max)
                                        ary(max) = hen(j32)
                                    Next j32
                                End If
                            ElseIf h > hNext Then
                                Exit For
                            End If
                        End If

                    Next i32
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Writes the full line w for keyword h. It replaces the existing entry, or inserts at the
    ''' position that keeps the table ordered. h is ByRef and comes back with a comma appended.
    ''' Returns True also when the inputs are skipped, and False only when the table write fails.
    ''' </summary>
    Private Function JishoKomokuChange(ByRef h As String, ByRef w As String) As Boolean
        Dim wJWD, wCur, wOP As Int32
        wJWD = zJishoIndex(h)
        If wJWD > 0 And h <> "" And w <> "" Then
            h = h & c44
            ' A positive result is the existing entry, a negative one the entry to insert before,
            ' and 0 means append after the last.
            wCur = zJishKomokuIndexforWrite(wJWD, h, Len(h))
            If wCur > 0 Then
                wOP = gcRep
            Else
                wOP = gcAdd
                If wCur = 0 Then
                    wCur = mJWD(wJWD).wDX + 1
                Else
                    wCur = Math.Abs(wCur)
                End If
            End If
            If zJishoKomokuAddRepDel(wOP, wJWD, wCur, w) = False Then Exit Function

        End If

        Return True

    End Function
    ''' <summary>
    ''' Remembers h as an empty entry when the list holds only the "*" row, that is, when the
    ''' keyword has no items.
    ''' </summary>
    Private Function JishokomokuNullOldSet(ByRef h As String, ByRef lt As ListBox) As Boolean
        mOldNullHedStr = ""
        If lt.Items.Count = 1 Then
            If Trim(lt.GetItemText(lt.Items(0)) = "*") Then mOldNullHedStr = Trim(h)
        End If
        Return True
    End Function
    ''' <summary>
    ''' Deletes the remembered empty entry if it exists in its table, then forgets it in every case.
    ''' </summary>
    Private Function JishoKomokuNullDel() As Boolean

        Dim wJWD, wCur As Int32
        If mOldNullHedStr <> "" Then
            wJWD = zJishoIndex(mOldNullHedStr)
            If wJWD > 0 Then
                If Right(mOldNullHedStr, 1) <> c44 Then mOldNullHedStr = mOldNullHedStr & c44
                wCur = zJishKomokuIndexforWrite(wJWD, mOldNullHedStr, Len(mOldNullHedStr))
                If wCur > 0 Then
                    JishoKomokuNullDel = zJishoKomokuAddRepDel(gcDel, wJWD, wCur, "")
                End If
            End If
        End If
        mOldNullHedStr = ""

    End Function

    ''' <summary>
    ''' Accepts a keyword of 1 to 20 characters in read mode, or 1 to 50 in edit mode. Its first
    ''' character must be a heading character, and each later character must be a heading or extra
    ''' character of the same script as the first. "あか" passes; "あＡ" fails.
    ''' </summary>
    Private Function KeyWordCheck(ByRef h As String) As Boolean
        Dim i32, L As Int32, c, HedJpEn, wAllow As String
        L = Len(h)
        If L = 0 Then Exit Function
        ' And binds tighter than Or, so each length limit is tied to its own mode.
        If mJReadWriteMode And L > 20 Or mJReadWriteMode = False And L > 50 Then Exit Function
        If InStr(1, mHedKeyStr, Left(h, 1), vbBinaryCompare) = 0 Then Exit Function
        wAllow = mHedKeyStr & mHedKeyJpnExt
        HedJpEn = JpnEngCheck(Left(h, 1))
        For i32 = 2 To L
            c = Mid(h, i32, 1)
            If InStr(1, wAllow, c, vbBinaryCompare) = 0 Then Exit Function
            If JpnEngCheck(c) <> HedJpEn Then Exit Function
        Next i32
        Return True
    End Function
    Private Function JpnEngCheck(ByRef h As String) As String
        ' 日本語の文字なら"J" なければ"E"を返す
        If InStr(1, mHedKeyJpn & mHedKeyJpnExt, h, vbBinaryCompare) > 0 Then Return "J"
        Return "E"
    End Function
    ''' <summary>
    ''' Returns the table index whose heading is the first character of hed, or 0 for empty text or
    ''' a character outside mHedKeyStr.
    ''' </summary>
    Private Function zJishoIndex(ByRef hed As String) As Int32
        Dim wCur, wjwd As Int32
        wjwd = 0
        If hed <> "" Then
            For wCur = 1 To mJWDmax
                If mJWD(wCur).hed = Left(hed, 1) Then
                    wjwd = wCur
                    Exit For
                End If
            Next
        End If
        Return wjwd
    End Function
    ''' <summary>
    ''' Rebuilds Key for one loaded table with a linear scan per heading character, about 96 scans
    ''' over wDX entries. Returns True if at least one block was found.
    ''' </summary>
    Private Function zJishokeyIndexSet(ByRef ID As Int32) As Boolean ' only use in zJidhoCheckandLoad sub
        Dim wX As Int32, wV32 As Int32, w As String
        Dim wFound As Boolean = False
        If ID <= 0 Then Return False
        If mJWD(ID).loaded = False Then Exit Function
        For wV32 = 1 To Len(mHedKeyStr)
            w = mJWD(ID).hed & Mid(mHedKeyStr, wV32, 1)
            mJWD(ID).Key(wV32) = mJWD(ID).wDX + 1
            For wX = 1 To mJWD(ID).wDX
                If Left(mJWD(ID).wd(wX), 2) = w Then
                    mJWD(ID).Key(wV32) = wX
                    wFound = True
                    Exit For
                End If
            Next
        Next
        Return wFound
    End Function
    ''' <summary>
    ''' Returns where to start scanning for keyword. That is 1 when keyword has at most two
    ''' characters or its second character is not a heading character, and otherwise the Key entry
    ''' for that character. In "write" mode a start past the end becomes 0.
    ''' </summary>
    Private Function zJishoKeyIndexGet(ByRef mode As String, ByRef ID As Int32, ByRef keyword As String) As Int32
        Dim lmHedkeyStr As String, lmKeyX As Int32
        zJishoKeyIndexGet = 1
        If Len(keyword) > 2 Then
            lmHedkeyStr = Mid(keyword, 2, 1)
            lmKeyX = InStr(1, mHedKeyStr, lmHedkeyStr, vbBinaryCompare)
            If lmKeyX > 0 Then zJishoKeyIndexGet = mJWD(ID).Key(lmKeyX)
            If zJishoKeyIndexGet > mJWD(ID).wDX Then If mode = "write" Then zJishoKeyIndexGet = 0
        End If
        Return zJishoKeyIndexGet
    End Function
    ''' <summary>
    ''' Scans from the start index for an entry beginning with keyword, then for the first entry
    ''' greater than it. With entries "あい," and "あお," and keyword "あう,", no "あう" block exists, so
    ''' the scan starts at 0 and returns -2; the new line goes before "あお,".
    ''' </summary>
    Private Function zJishKomokuIndexforWrite(ByRef ID As Int32, ByRef keyword As String, ByRef keylen As Int32) As Int32
        ' 返値が　あればその本体配列のX　なければ負の　そこに 入れるべき 本体配列X
        Dim wX As Int32
        zJishKomokuIndexforWrite = zJishoKeyIndexGet("write", ID, keyword)
        For wX = zJishKomokuIndexforWrite To mJWD(ID).wDX
            If Left(mJWD(ID).wd(wX), keylen) = keyword Then Return wX
        Next wX
        For wX = zJishKomokuIndexforWrite To mJWD(ID).wDX
            If Left(mJWD(ID).wd(wX), keylen) > keyword Then Return -wX
        Next
        Return 0

    End Function
    ''' <summary>
    ''' gcReset clears a table and sets its heading from its index. gcAdd grows wd by 50 when wDX
    ''' passes arymax: arymax 50 with wDX 51 gives wd(0..100). gcDel shrinks by 50 when wDX drops to
    ''' arymax-50 or less.
    ''' </summary>
    Private Function zJishoKomokuAryAddDel(ByRef op As Int32, ByRef ID As Int32) As Boolean
        ' MAXを超えたら50項目ずつ配列をDimし直す
        Select Case op
            Case gcReset
                With mJWD(ID)
                    .wDX = 0 : .arymax = 0
                    ReDim .wd(0)
                    .hed = Trim(Mid(mHedKeyStr, ID, 1))
                    .loaded = False : .change = False : .dosort = False
                    .keymax = 0
                    .Initialize()

                End With
            Case gcAdd
                If mJWD(ID).wDX > mJWD(ID).arymax Then
                    mJWD(ID).arymax = mJWD(ID).arymax + 50
                    ReDim Preserve mJWD(ID).wd(mJWD(ID).arymax)
                End If
            Case gcDel
                If mJWD(ID).wDX <= mJWD(ID).arymax - 50 Then
                    mJWD(ID).arymax = mJWD(ID).arymax - 50
                    ReDim Preserve mJWD(ID).wd(mJWD(ID).arymax)
                End If
        End Select
        Return True
    End Function
    ''' <summary>
    ''' gcAdd inserts w at ReDimX and shifts later entries up; gcRep replaces the entry there; gcDel
    ''' deletes it and shifts later entries down. ReDimX must be 1..wDX+1. Rebuilds Key after an add
    ''' or delete and marks the table changed. Returns False on a bad index or any error.
    ''' </summary>
    Private Function zJishoKomokuAddRepDel(ByRef op As Int32, ByRef ID As Int32, ByRef ReDimX As Int32, ByRef w As String) As Boolean
        ' gcAdd:ReDimXに追加 gcRep:ReDimXを置換 gcDel:ReDimXを削除
        Dim wI As Int32
        On Error GoTo err_Renamed
        If ReDimX < 1 Or ReDimX > mJWD(ID).wDX + 1 Then Exit Function
        mUnDoStr = "" : mUnDoCur = 0 : mUnDoJWDIndex = 0 : mUnDoTipIndex = 0


        Select Case op
            Case gcAdd
                ' wDX is raised before the capacity check so zJishoKomokuAryAddDel sees the new
                ' count.
                mJWD(ID).wDX = mJWD(ID).wDX + 1
                Call zJishoKomokuAryAddDel(gcAdd, ID)
                For wI = mJWD(ID).wDX - 1 To ReDimX Step -1
                    mJWD(ID).wd(wI + 1) = mJWD(ID).wd(wI)
                Next
                mJWD(ID).wd(ReDimX) = w
                ' The insert keeps position order, but the save still re-sorts because of dosort.
                mJWD(ID).dosort = True
            Case gcRep
                mUnDoStr = mJWD(ID).wd(ReDimX)
                mUnDoJWDIndex = ID : mUnDoTipIndex = ReDimX
                mJWD(ID).wd(ReDimX) = w
            Case gcDel
                For wI = ReDimX To mJWD(ID).wDX - 1
                    mJWD(ID).wd(wI) = mJWD(ID).wd(wI + 1)
                Next
                mJWD(ID).wDX = mJWD(ID).wDX - 1
                Call zJishoKomokuAryAddDel(gcDel, ID)

        End Select
        ' A replacement leaves every entry in its place, so only adds and deletes need the key
        ' index rebuilt.
        If op <> gcRep Then zJishokeyIndexSet(ID)
        mJWD(ID).change = True
        Return True
err_Renamed:
        Return False
    End Function
    ''' <summary>
    ''' The path is the dictionary folder plus "&lt;cStdJishoName&gt;-&lt;heading&gt;.txt".
    ''' </summary>
    Private Function zJishoFileName(ByRef ID As Int32) As String
        If ID > 0 Then
            Return Ⅹパスセパレータ付加(JishoFileFolder, "\") & cStdJishoName & "-" & mJWD(ID).hed & ".txt"
        End If
        Return ""
    End Function
    ''' <summary>
    ''' Returns the table index for the first character of hed and reads its file once. Returns 0
    ''' for a non-heading character or on a read error.
    ''' </summary>
    Private Function zJishoCheckAndLoad(ByRef hed As String) As Int32
        Dim lmID As Int32, wLoadLen As Int32, w As String
        On Error GoTo err_Renamed
        lmID = zJishoIndex(hed)
        If lmID = 0 Then Return 0
        If mJWD(lmID).loaded = False Then
            w = zJishoFileName(lmID)
            If w <> "" Then
                ' Dir returns the file name when the file exists, so a length above 2 serves as
                ' the existence check.
                If Len(Dir(w, FileAttribute.Normal)) > 2 Then
                    Cursor.Current = Cursors.WaitCursor
                    mJWD(lmID).wDX = 0 : ReDim mJWD(lmID).wd(0)
                    Dim lmText() As String = {""}
                    Dim lmw As String, lmx As Int32, lmWDX As Int32

                    lmx = ⅩFileTextOpenSave(1, 1, w, lmText, "")
                    For wLoadLen = 1 To lmx
                        lmw = lmText(wLoadLen)
                        ' Only lines starting with the heading character are kept, so the ■ header
                        ' lines that zJishoSave writes are skipped.
                        If Left(lmw, 1) = hed Then
                            mJWD(lmID).wDX += 1
                            If mJWD(lmID).wDX > mJWD(lmID).arymax Then
                                ' gcAdd grows wd in steps of 50.
                                lmWDX = gcAdd : Call zJishoKomokuAryAddDel(lmWDX, lmID)
                            End If
                            mJWD(lmID).wd(mJWD(lmID).wDX) = lmw
                        End If

                    Next
                    mJWD(lmID).loaded = True : Call zJishokeyIndexSet(lmID) : Cursor.Current = Cursors.Default
                End If
            End If
        End If
        Return lmID

err_Renamed:
        ' Reset closes files left open by the failed read.
        Reset()
        Cursor.Current = Cursors.Default
        MsgBox(ErrorToString()) : Return 0

    End Function
    ''' <summary>
    ''' Writes one changed table to its file and returns the path, or "" when nothing was written. A
    ''' table marked for sorting is re-sorted through lst first. An existing file is copied to a
    ''' backup, and change is cleared only after the write succeeds.
    ''' </summary>
    Private Function zJishoSave(ByRef ID As Int32, ByRef lst As ListBox) As String
        Dim wx, wcx, wi32 As Int32
        Dim wx32, ms As String, msg As String
        Dim wBackFile As String
        Dim wResult As String
        wResult = ""
        Dim lErr As String = ""
        On Error GoTo err_Renamed
        If ID < 1 Then Return ""
        If mJWD(ID).change = True Then
            If mJWD(ID).dosort = True Then
                If mJWD(ID).wDX > 0 Then
                    lst.Items.Clear()
                    For wx = 1 To mJWD(ID).wDX
                        lst.Items.Add(mJWD(ID).wd(wx))
                    Next
                    lst.Refresh()
                    ' Sorted order comes from the Sorted ListBox that AllSave passes in.
                    For wx = 0 To lst.Items.Count - 1
                        mJWD(ID).wd(wx + 1) = aaggリストボックスのテキスト(lst, wx)
                    Next
                    lst.Items.Clear()
                    ' The sort may move entries, so the key index is built again.
                    Call zJishokeyIndexSet(ID)
                End If
                mJWD(ID).dosort = False
            End If
            ' The text is built in place inside a space-filled buffer, and trailing spaces are
            ' trimmed later.
            wx32 = New String(CChar(c32), 502000)
            wx = 1 : msg = "■分類項目 ＝ " & mJWD(ID).hed & c13
            msg = msg & "■項目数 ＝ " & Format(mJWD(ID).wDX, "00000") & c13
            ' The byte count is a placeholder here; it is overwritten once the full text length is
            ' known.
            msg = msg & "■バイト数 ＝ " & Format(0, "00000") & c13
            msg = msg & "■最終更新 ＝ " & Format(Now, Format最終更新) & c13
            wcx = Len(msg)
            Mid(wx32, wx, wcx) = msg : wx = wx + wcx
            For wi32 = 1 To mJWD(ID).wDX
                ms = mJWD(ID).wd(wi32) & vbCrLf
                wcx = Len(ms)
                Mid(wx32, wx, wcx) = ms : wx = wx + wcx
                ' wx is the next write position, so the check fires once the text passes
                ' cJishoFileMaxLen characters.
                If wx > cJishoFileMaxLen Then
                    GoTo err_size
                End If
            Next
            wx32 = Trim(wx32)
            ms = Format(Len(wx32), "00000")
            ' The label is 8 characters long, so wx+8 is the first digit of the 00000 placeholder;
            ' the under-200 check keeps the match inside the header.
            wx = InStr(1, wx32, "■バイト数 ＝ ", vbBinaryCompare)
            If wx > 0 And wx < 200 Then
                Mid(wx32, wx + 8, 5) = ms
            End If
            'check and back-Up then
            lErr = zJishoFileName(ID)
            If lErr <> "" Then
                ' A backup is made only when the file already exists. Its name joins the "z-"
                ' prefix, the file name, a timestamp and the extension, in the same folder.
                If Len(Dir(lErr, FileAttribute.Normal)) > 3 Then
                    wBackFile = Ⅹパスセパレータ付加(JishoFileFolder, "\") & cHedBackFile & Ⅹフルパス名からファイル名あるいは最後のフォルダ名を得る(lErr, True)
                    wBackFile = wBackFile & Format(Now, cBackFileAddFormat) & Ⅹファイル拡張子(lErr, True)
                    FileCopy(lErr, wBackFile)
                End If
                If ⅩFileTextSave(lErr, wx32) Then
                    mJWD(ID).change = False
                    wResult = lErr
                End If
            End If
            wx32 = ""
        End If
        Return wResult
err_size:

        ms = "辞書ファイルのサイズが" & c13 & Format(500, "") & "Ｋ文字を超えています" & c13
        ms = ms & zJishoFileName(ID) & c13 & "は保存できません"
        wx = MsgBox(ms, MsgBoxStyle.Exclamation, "辞書ファイルサイズオーバー")
        Return ""
err_Renamed:

        Reset()
        MsgBox(ErrorToString())
        Return ""
    End Function
    ''' <summary>
    ''' Returns keyword with its last character moved on. For one character, "ぁ" or "Ａ" is appended,
    ''' so "あ" gives "あぁ". For longer keywords, the last kana is replaced by the one after it in the
    ''' table: "あか" gives "あき", and "あが" also gives "あき". Kana not in the tables give "ー", and
    ''' non-Japanese text gives "z".
    ''' </summary>
    Private Function zKyeWordNext(ByRef keyword As String) As String
        ' キーワードの最後の1文字を次の文字に置き換えて返す
        ' 1文字なら次の1文字を付けて返す

        Dim i01, w, w1, w2 As String, i32 As Int32
        w1 = Left(keyword, 1)
        w2 = JpnEngCheck(w1)
        If Len(keyword) < 2 Then
            If w2 = "J" Then
                w = ChrW(&H3041) ' "ぁ"
            Else
                w = ChrW(&HFF21) ' "Ａ"
            End If
            Return keyword & w
        End If
        w = Right(keyword, 1)
        If w2 = "J" Then
            w1 = "ー"
            ' The three lookup strings share positions with the result string below, with □
            ' filling unused places, so a voiced or small kana maps to the same successor as its
            ' plain form.
            i32 = InStr(1, "あいうえおかきくけこさしすせそたちつてとなにぬねのはひふへほまみむめもやゆよらりるれろわをん", w, vbBinaryCompare)
            If i32 = 0 Then
                i32 = InStr(1, "ぁぃぅぇぉがぎぐげござじずぜぞだぢづでど□□□□□ばびぶべぼ□□□□□ゃゅょ", w, vbBinaryCompare)
                If i32 = 0 Then i32 = InStr(1, "□□□□□□□□□□□□□□□□□っ□□□□□□□ぱぴぷぺぽ", w, vbBinaryCompare)
            End If
            If i32 > 0 Then w1 = Mid("ぃぅぇぉかきくけこさしすせそたちってとなにぬねのはひふへほまみむめもゃゅょらりるれろわをんん", i32, 1)
        Else
            w1 = "z"
        End If
        i01 = keyword
        Mid(i01, Len(i01), 1) = w1 : Return i01
    End Function

#End Region        '---------------------------------------------------------------------

#Region "Jisho_Initialize"

    ''' <summary>
    ''' Called from Make. Sets the folder, separators and heading strings, then resets all mJWDmax
    ''' tables.
    ''' </summary>
    Private Sub Jisho_Initialize()
        Dim wI32 As Int32

        JishoFileFolder = 絶対パス_AppPathCurSubFolder(c辞書フォルダ) '辞書のフォルダー
        Call JishoFilesChangedClear()
        c13 = vbCrLf : c32 = " " : c44 = ","

        Dim wKey As String = ""
        wKey = wKey & "あいうえおかきくけこ"
        wKey = wKey & "がぎぐげごさしすせそ"
        wKey = wKey & "ざじずぜぞたちつてと"
        wKey = wKey & "だぢづでどなにぬねの"
        wKey = wKey & "はひふへほばびぶべぼ"
        wKey = wKey & "ぱぴぷぺぽまみむめも"
        wKey = wKey & "やゆよらりるれろわん"
        mHedKeyJpn = wKey
        mHedKeyJpnExt = "ーをぁぃぅぇぉゃゅょっ"
        wKey = ""
        wKey = wKey & "ＡＢＣＤＥＦＧＨＩＪ"
        wKey = wKey & "ＫＬＭＮＯＰＱＲＳＴ"
        wKey = wKey & "ＵＶＷＸＹＺ"
        mHedKeyEng = wKey
        mHedKeyStr = mHedKeyJpn & mHedKeyEng
        ' 70 kana plus 26 letters gives 96 tables, which fit both the 101-slot mJWD and the
        ' 100-slot Key array.
        mJWDmax = Len(mHedKeyStr)
        For wI32 = 1 To mJWDmax
            Call zJishoKomokuAryAddDel(gcReset, wI32)
        Next
    End Sub

#End Region

#Region "End Of ListBox"

#Region "mJiList --- General Register"

    Private Sub mJiList_MouseDown(sender As Object, e As MouseEventArgs) Handles mJiList.MouseDown
        mJiList.Refresh()
        gggbol = Ⅹマウスイベント検査2023(&H514, e)
    End Sub
    Private Sub mJiList_MouseUp(sender As Object, e As MouseEventArgs) Handles mJiList.MouseUp
        ' The release is acted on only when Ⅹマウスイベント検査2023 accepts it.
        If Ⅹマウスイベント検査2023(&H518, e) = False Then Exit Sub
        zmJiList_MouseUp(e.Button)
    End Sub
    Private Sub mJiList_Resize(sender As Object, e As EventArgs) Handles mJiList.Resize

        ' Hides the editor, since its position was computed for the old list size.
        If mJiEditText.Visible Then Call zmJiEditText_OnOff(False)
    End Sub
    Private Sub mJiList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles mJiList.SelectedIndexChanged

        If mJiList.SelectedIndex >= 0 Then
            Call zmJiEditText_OnOff(False)
            ' Sets the flag that zmJiList_MouseUp needs, so a release that did not follow a
            ' selection change does nothing.
            mJiListKWD_Click = True
        End If
    End Sub
    ''' <summary>
    ''' Runs when the edit buttons move. Hides the editor when the selected row no longer lies where
    ''' the editor was placed, as after the list scrolls.
    ''' </summary>
    Private Sub mJiEditBtnADD_LocationChanged(sender As Object, e As EventArgs) Handles mJiEditBtnADD.LocationChanged
        Static mListBoxShowFirstLineIndex As Int32

        If mJiEditText.Visible = False Then Exit Sub
        With mJiList
            ' Row top in list client coordinates: ItemHeight 20, SelectedIndex 7 and TopIndex 5
            ' give 40.
            Dim wEditTop As Int32 = .ItemHeight * (.SelectedIndex - .TopIndex)
            If wEditTop <> mJiEditText.Top Then
                If mJiEditText.Visible = True Then
                    Call zmJiEditText_OnOff(False) : mJiList.Refresh()
                    If mListBoxShowFirstLineIndex <> .TopIndex Then mListBoxShowFirstLineIndex = .TopIndex : mJiList.Invalidate()
                End If
            End If

        End With

    End Sub

    ''' <summary>
    ''' Set by SelectedIndexChanged and cleared after each release that is not a right click.
    ''' </summary>
    Private mJiListKWD_Click As Boolean

    ''' <summary>
    ''' Right button: in read mode raises JishoListClick with vbCrLf and -1. Left button after a
    ''' selection: read mode raises the item text, and edit mode opens the editor over the row. The
    ''' value 100 comes from the mode button and toggles ReadMode when mJiText is enabled.
    ''' </summary>
    Private Sub zmJiList_MouseUp(ByRef Button As MouseButtons)

        Dim wIndex As Int32, w As String, wkr As Rectangle, flag As Boolean
        If Button = Windows.Forms.MouseButtons.Right Then
            '右クリック
            If ReadMode = True Then RaiseEvent JishoListClick(vbCrLf, -1)

        Else
            If mJiListKWD_Click = True And Button = Windows.Forms.MouseButtons.Left Then
                If ReadMode = True Then
                    wIndex = mJiList.SelectedIndex
                    w = aaggリストボックスのテキスト(mJiList, wIndex)

                    If w <> "" Then
                        RaiseEvent JishoListClick(w, wIndex)

                    End If
                Else

                    wIndex = mJiList.SelectedIndex
                    If wIndex >= 0 Then
                        Try
                            If Me.mJiEditText.Visible Then flag = False : Call zmJiEditText_OnOff(flag) : mJiList.Refresh()
                            wkr = mJiList.GetItemRectangle(wIndex)
                            With mJiEditText
                                .Text = c44
                                .SetBounds(wkr.Left, wkr.Top, wkr.Width, wkr.Height, BoundsSpecified.All)
                                .Visible = True
                                .BringToFront()
                                w = aaggリストボックスのテキスト(mJiList, mJiList.SelectedIndex)
                                w = Trim(w)
                                ' The "*" row opens an empty editor for a new item.
                                If w <> "*" Then .Text = w Else .Text = ""
                                mJiEditText.Focus()
                            End With
                            flag = True : Call zmJiEditText_OnOff(flag)
                        Catch ex As Exception
                        End Try
                    End If
                End If
            ElseIf Button = CType(100, MouseButtons) Then
                If mJiText.Enabled = True Then
                    flag = Not ReadMode : Call JishoModeCange(flag, False)
                End If
            End If
            mJiListKWD_Click = False
        End If
    End Sub

#End Region

#Region "mJiListClickで呼び出す　mJiEditbtn_Click で呼び出す"

    ''' <summary>
    ''' Shows or hides the editor and its three buttons. Visible buttons sit under the editor, each
    ''' a third of its width with the last taking the remainder (width 160 gives 53, 53, 54). They
    ''' move above the editor when they would pass the list bottom. Hiding parks them at -100 and
    ''' returns focus to mJiText.
    ''' </summary>
    Private Function zmJiEditText_OnOff(ByRef mJiEditTextVisible As Boolean) As Boolean

        ' Visible is set first, so the add button's LocationChanged handler, fired by the moves
        ' below, sees the new state.
        mJiEditText.Visible = mJiEditTextVisible
        If mJiEditTextVisible = True Then
            Dim wTop, wBtnWidth, wBtnHeight, wLastWidth As Int32
            With mJiEditText
                wTop = .Bottom
                wBtnWidth = .Width \ 3 ' 3分の1
                wBtnHeight = .Height + 12
                wLastWidth = .Width - wBtnWidth - wBtnWidth

                If wTop + wBtnHeight > mJiList.ClientRectangle.Height Then wTop = .Top - wBtnHeight
            End With

            mJiEditBtnADD.SetBounds(0, wTop, wBtnWidth, wBtnHeight, BoundsSpecified.All)
            mJiEditBtnDEL.SetBounds(wBtnWidth, wTop, wBtnWidth, wBtnHeight, BoundsSpecified.All)
            mJiEditBtnCAN.SetBounds(wBtnWidth + wBtnWidth, wTop, wLastWidth, wBtnHeight, BoundsSpecified.All)
        Else

            mJiEditText.Top = -100
            mJiEditBtnADD.Top = -100
            mJiEditBtnDEL.Top = -100
            mJiEditBtnCAN.Top = -100
        End If
        mJiEditBtnADD.Visible = mJiEditTextVisible
        mJiEditBtnDEL.Visible = mJiEditTextVisible
        mJiEditBtnCAN.Visible = mJiEditTextVisible
        If mJiEditTextVisible = False Then
            mJiText.Refresh()
            mJiText.Focus()
        End If
    End Function
    Private Sub mJiModeChgBtn_Click(sender As Object, e As EventArgs) Handles mJiModeChgBtn.Click

        ' Passes 100 as a button value so zmJiList_MouseUp toggles the mode.
        zmJiList_MouseUp(100)
    End Sub
    Private Sub mJiEditBtnADD_Click(sender As Object, e As EventArgs) Handles mJiEditBtnADD.Click
        Call mJiEditbtns_Click(0)
    End Sub
    Private Sub mJiEditBtnDEL_Click(sender As Object, e As EventArgs) Handles mJiEditBtnDEL.Click
        Call mJiEditbtns_Click(1)

    End Sub
    Private Sub mJiEditBtnCAN_Click(sender As Object, e As EventArgs) Handles mJiEditBtnCAN.Click
        Call mJiEditbtns_Click(2)

    End Sub
    ''' <summary>
    ''' Index 0 adds the edit text before the selected row, 1 deletes the selected row, and 2 or any
    ''' other value only closes the editor. An add or delete beeps and keeps the editor open when
    ''' zKbxTipTxtTextCheck disallows it. Otherwise the whole keyword line is rebuilt from the list
    ''' and written to the table.
    ''' </summary>
    Private Function mJiEditbtns_Click(Index As Int32) As Boolean

        Dim wi As Int32, weT, weD As Boolean
        Dim hs, h, hn As String
        On Error GoTo err_Renamed

        Select Case Index

            Case 0, 1
                Call zKbxTipTxtTextCheck(weT, weD)
            Case 2
                GoTo edit_end
            Case Else
                GoTo edit_end
        End Select

        If (Index = 0 And weT = False) Or (Index = 1 And weD = False) Then GoTo err_no_change
        Select Case Index
            Case 0
                hs = Left(mJiEditText.Text, 100)
                ' CrLf and comma are replaced because a comma separates items in a stored line and
                ' each entry must stay on one file line.
                hs = ⅩStrChgOldStrNewStr(hs, vbCrLf, "~")
                hs = ⅩStrChgOldStrNewStr(hs, c44, "、")

                mJiList.Items.Insert(mJiList.SelectedIndex, hs)
            Case 1
                mJiList.Items.RemoveAt(mJiList.SelectedIndex)
        End Select

        h = Trim(mJiText.Text)
        ' Example: keyword "あい" with rows "愛", "藍", "*" gives "あい,愛,藍,".
        hs = h & c44

        For wi = 0 To mJiList.Items.Count - 1
            hn = Trim(aaggリストボックスのテキスト(mJiList, wi))
            If hn <> "*" Then hs = hs & aaggリストボックスのテキスト(mJiList, wi) & c44
        Next
        ' h comes back from JishoKomokuChange with a comma appended, which is the form
        ' JishoKomokuNullDel expects.
        If JishoKomokuChange(h, hs) = False Then Exit Function
        Call JishokomokuNullOldSet(h, mJiList)
edit_end:
        Call zmJiEditText_OnOff(False)
        Return True

err_no_change:
        Beep() : Exit Function
err_Renamed:
        Cursor.Current = Cursors.Default
        If Err.Number <> 0 Then MsgBox("""mJiEditbtns_Click"" でエラー" & vbCrLf & Err.Description)
        Exit Function
    End Function
    ''' <summary>
    ''' Add is allowed when the trimmed text is not empty, holds no "*" or comma, and no row starts
    ''' with it; ListBox.FindString is a case-insensitive prefix match. Delete is allowed only when
    ''' the text equals the selected row.
    ''' </summary>
    Private Function zKbxTipTxtTextCheck(ByRef eAdd As Boolean, ByRef eDel As Boolean) As Boolean

        Dim hs As String = Trim(mJiEditText.Text)
        If hs = "" Or hs = "*" Or InStr(hs, "*") > 0 Or InStr(hs, c44) > 0 Then
            eAdd = False : eDel = False
        Else
            If mJiList.FindString(hs) = -1 Then eAdd = True Else eAdd = False
            If hs = aaggリストボックスのテキスト(mJiList, mJiList.SelectedIndex) Then eDel = True Else eDel = False
        End If
        Return True
    End Function

#End Region

#End Region

#Region "mJiListBig ::<< mJiList+BtnAndClose btn "

    Private Sub mJiListBig_MouseDown(sender As Object, e As MouseEventArgs) Handles mJiListBig.MouseDown
        gggbol = Ⅹマウスイベント検査2023(&H514, e)
    End Sub
    Private Sub mJiListBig_MouseUp(sender As Object, e As MouseEventArgs) Handles mJiListBig.MouseUp
        If Ⅹマウスイベント検査2023(&H518, e) = False Then Exit Sub
        If e.Button = MouseButtons.Right Then RaiseEvent JishoListClick(vbCrLf, -1)
    End Sub
    Private Sub mJiListBigBtn_Click(sender As Object, e As EventArgs) Handles mJiListBigBtn.Click

        With mJiListBig
            Dim wI As Int32

            .Font = mJiList.Font
            .Items.Clear()
            ' Three blank rows come first; the close button is placed over the top-left corner,
            ' two rows high.
            .Items.Add(" ") : .Items.Add(" ") : .Items.Add(" ")
            For wI = 0 To mJiList.Items.Count - 1
                .Items.Add(mJiList.Items.Item(wI))
            Next
            .Visible = True
            ' Calls the resize handler directly to size the list and place the close button.
            Call mJiListBig_Resize(Nothing, Nothing)
            RaiseEvent JishoListBIG_ShowHide(True)
        End With
    End Sub
    Private Sub mJiListBig_Resize(sender As Object, e As EventArgs) Handles mJiListBig.Resize

        With mJiListBig
            If .Visible = False Then Exit Sub
            Dim wTop, wWidth, wHeight, wColumns, wFontSize As Int32
            wTop = mJiText.Top
            wWidth = mJiListBig.Parent.ClientRectangle.Width
            wHeight = mJiListBig.Parent.ClientRectangle.Height - wTop
            mJiListBig.SetBounds(0, wTop, wWidth, wHeight, BoundsSpecified.All)
            ' Example: 40 items, client height 200 and item height 20 give 10 rows per column and
            ' 1 + 45 \ 10 = 5 columns. Width 500 then gives a column width of 100, within the
            ' limits of 6 to 20 times the font size.
            wColumns = 1 + (.Items.Count + 5) \ (.ClientRectangle.Height \ .ItemHeight) : wFontSize = .Font.Size
            .ColumnWidth = Ⅹ数値範囲Int(wFontSize * 6, wFontSize * 20, (.ClientRectangle.Width \ wColumns))
            mJiListBigCloseBtn.SetBounds(2, 2 + wTop, .ColumnWidth * 0.8, .ItemHeight * 2, BoundsSpecified.All)
            mJiListBig.Visible = True
            mJiListBigCloseBtn.Visible = True
            mJiListBig.BringToFront()
            mJiListBigCloseBtn.BringToFront()

        End With
    End Sub
    Private Sub mJiListBig_Click(sender As Object, e As EventArgs) Handles mJiListBig.Click

        Dim wI As Int32, w As String
        wI = mJiListBig.SelectedIndex
        w = aaggリストボックスのテキスト(mJiListBig, wI)
        If w <> "" Then
            RaiseEvent JishoListClick(w, wI)
        End If
    End Sub
    Private Sub mJiListBigCloseBtn_Click(sender As Object, e As EventArgs) Handles mJiListBigCloseBtn.Click

        mJiListBig.Visible = False : mJiListBigCloseBtn.Visible = False
        ' Hides both big-list controls and tells listeners the view is closed.
        RaiseEvent JishoListBIG_ShowHide(False)

    End Sub

#End Region

#Region "mJiEditText ::<< many regi..certion"

    Private Sub mJiEditText_ImeModeChanged(sender As Object, e As EventArgs) Handles mJiEditText.ImeModeChanged

    End Sub
    Private Sub mJiEditText_TextChanged(sender As Object, e As EventArgs) Handles mJiEditText.TextChanged

        ' After change take for display Add.del button's enable or disable
        Dim wAdd64, wDel64 As Boolean

        ' Keeps add and delete enabled only when zKbxTipTxtTextCheck allows them for the current
        ' text.
        If mJiEditText.Visible Then
            Call zKbxTipTxtTextCheck(wAdd64, wDel64)
            mJiEditBtnADD.Enabled = wAdd64 : mJiEditBtnDEL.Enabled = wDel64
        End If
    End Sub

#End Region

End Class
