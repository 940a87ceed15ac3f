' Keeps a settings file in memory as an array of text lines, one line per entry, and moves values
' between those lines and Windows Forms forms and controls. SetIniFileName loads the file once,
' undoing the user string replacements and the application-folder placeholder, and keeps only the
' header when the first line differs from it. OpenSaveMain, OpenSaveString and OpenSaveStrAry each
' build a key from the form name and a key string. They then either read the matching line back
' into properties or rebuild the line from them and store it. IniFileSaveDo reapplies the
' placeholders and writes the file, but only when data was stored after the last successful write.
' Every property value is tagged "<hex bit>" and nested inside separators Chr(5), Chr(6) and ":" &
' Chr(7).
Option Explicit On
Imports VB = Microsoft.VisualBasic

''' <summary>
''' Each instance serves one file: the path, folder, replacement pairs, entry lines and dirty flag
''' below are instance state shared by all methods, so one form's entries and another's live in the
''' same mIniData array and are told apart only by their keys.
''' </summary>
Public Class 五clsAppINI
    '-------------------------------------------------
    '   1次元文字列配列に収容された Windows&Form App の
    '   環境設定データをけん引して、必要なパラメータの
    '   設定と読込みが可能になる。
    '-------------------------------------------------
    Public Const cAppIniCaption As Integer = 1
    ''' <summary>
    ''' These values are single bits that callers combine with Or into op codes, tested with
    ''' ⅩBitsAnd. zzData also uses each bit as a tag: Hex(4096) gives "&lt;1000&gt;". cAppIniSize
    ''' and cAppIniFormPostSize share the value 32, so one bit asks for form bounds on a form and
    ''' control bounds on a control.
    ''' </summary>
    Public Const cAppIniVisible As Integer = 2
    Public Const cAppIniEnabled As Integer = 4
    Public Const cAppIniBackColor As Integer = 8
    Public Const cAppIniForeColor As Integer = 16
    Public Const cAppIniSize As Integer = 32
    Public Const cAppIniFormPostSize As Integer = 32
    Public Const cAppIniText As Integer = 4096
    Public Const cAppIniTextSelSttLen As Integer = 8192
    Public Const cAppIniList As Integer = 16384
    Public Const cAppIniListIndex As Integer = 32768
    Public Const cAppIniListMultiSel As Integer = 65536
    Public Const cAppIniValue As Integer = 262144
    Public Const cAppIniFontSize As Integer = 524288
    Public Const cAppIniFontDataAll As Integer = 1048576

    ''' <summary>
    ''' Appended after a dot to the file title in SetIniFileName, so title "cfg" becomes a file
    ''' "cfg.AppIni".
    ''' </summary>
    Private Const cIniFileExt = "AppIni"
    ''' <summary>
    ''' Default header placed in element 1 of mIniData; a loaded file whose first line differs from
    ''' the current header is discarded.
    ''' </summary>
    Private Const cIniFileHedStrDEF = "五clsAppINI が作成したアプリケーション INI ファイル Ver-2022-05"

    ''' <summary>
    ''' Limited to 250 characters and to a single line by the IniFileHedStr setter.
    ''' </summary>
    Private mIniFileHedStr As String = ""
    ''' <summary>
    ''' Empty means no usable file was set; zzIniFileSave then returns False without writing.
    ''' </summary>
    Private mIniFileFullPath As String = ""
    ''' <summary>
    ''' The folder text that zzアプリパス文字列を_置換 turns into the placeholder on save and restores on load.
    ''' </summary>
    Private mAppFolderPath As String = ""
    Private Const cChr7 As String = Chr(7)
    ''' <summary>
    ''' Separates the values inside one property, for example left, top, width and height. zzData
    ''' also returns this exact string to mean "tag not found", which is why callers compare results
    ''' against it before applying them.
    ''' </summary>
    Private Const cCutChar1 As String = ":" & cChr7
    Private Const cCutChar2 As String = ":" & cChr7 & cChr7
    ' Each level has its own separator, so that one level's split leaves the next intact: an entry
    ' a line, its fields cut by Chr(5), a sub-entry's items by Chr(6), and values by ":" & Chr(7).
    Private Const cCutChar3 As String = Chr(6)
    ''' <summary>
    ''' Ends every field of an entry line, including the last one written by OpenSaveString and
    ''' zzDataOpenSaveForm.
    ''' </summary>
    Private Const cCutChar4 As String = Chr(5)
    ''' <summary>
    ''' Same text as cCutChar1; OpenSaveStrAry uses it both between the key and the items and
    ''' between the items.
    ''' </summary>
    Private Const cCutChar1310 As String = ":" & cChr7
    ''' <summary>
    ''' The whole file is split on CrLf when loaded, so no stored value may contain a line break.
    ''' </summary>
    Private Const cCutEnd As String = vbCrLf
    '----------------------------------------------------
    '   ［注意］"\||"で始まれば古いバージョンのフォーマット
    '       したがって文字位置サーチの意味に気をつける
    '   古いカバージョンのファイルにある文字列
    Private Const cAppPath置換文字列oldver As String = "\||" & cChr7 & "\|AppPath置換文字列|\" & cChr7 & "||\"
    ''' <summary>
    ''' The only placeholder written on save; the older form above is still recognised on load, so
    ''' old files are converted the next time they are saved.
    ''' </summary>
    Public Const cAppPath置換文字列2022 As String = "■:AppPath:■"
    '----------------------------------------------------
    Private m置換文字列() As String = {""}
    ''' <summary>
    ''' Element 1 is always the header and entries start at element 2; zzGetAryIndex returns 0 for a
    ''' missing key, so readers then parse element 0 and usually fail their count checks.
    ''' </summary>
    Private mIniData() As String = {""}
    ''' <summary>
    ''' Once True, SetIniFileName returns True at once and never reloads, even for a different
    ''' folder or title.
    ''' </summary>
    Private mDataOpenDone As Boolean = False
    ''' <summary>
    ''' False until a write succeeds, and set back to False by zzDataSaveIn_mIniDataAry whenever an
    ''' entry changes.
    ''' </summary>
    Private mファイル保存済み As Boolean = False

    'フォームオブジェクトのサイズと位置
    Private mWndOldSizeStr As String = ""

    '============================================
    Sub New()
        ' Goes through the property so the default header passes the same checks, then the reset
        ' puts it into element 1.
        IniFileHedStr = cIniFileHedStrDEF
        gggint = CInt(zzIniDataReset)
        mDataOpenDone = False
        mファイル保存済み = False
    End Sub

    ''' <summary>
    ''' Splits the pair list with cut into m置換文字列 and requires an even count. An empty list or
    ''' separator leaves the array at one element, so aa置換文字を実行 then loops 1 To -1 and does nothing.
    ''' On an odd count the split pieces stay in place after the message box.
    ''' </summary>
    Public Function aa置換文字列群の初期設定(ByVal 置換文字列群 As String, ByVal cut As String) As Boolean
        'aa置換文字を実行()　　参照      
        ReDim m置換文字列(0)
        Dim cou As Integer
        If 置換文字列群 = "" Or cut = "" Then
            aa置換文字列群の初期設定 = False
            Exit Function
        Else
            ' The loops that use the result read from index 1, pairing element 1 with 2, element 3
            ' with 4, and so on.
            cou = Ⅹ文をカットして配列にする(置換文字列群, cut, m置換文字列, False)
        End If
        If cou Mod 2 = 0 Then
            aa置換文字列群の初期設定 = True
            Exit Function
        Else
            MsgBox("aa置換文字列群の初期設定() でエラーが発生しました。")
            aa置換文字列群の初期設定 = False
            Exit Function
        End If
    End Function

    ''' <summary>
    ''' Direction 2 (save) replaces every odd element with the following even one; direction 1
    ''' (open) does the reverse, so a load undoes a save. After each match the search resumes past
    ''' the inserted text. Example: find "ab", new "xaby", text "abab": the match at 1 gives
    ''' "xabyab" and i becomes 5; the match at 5 gives "xabyxaby" and i becomes 9, which ends the
    ''' loop.
    ''' </summary>
    Public Function aa置換文字を実行(ByVal ファイルopen1_ファイルsave2 As Integer, ByRef rText As String) As Boolean
        Dim str1 As String
        Dim str2 As String
        Dim i As Integer
        Dim wFindLen As Integer
        Dim wNewLen As Integer
        Dim wIndex As Integer
        ' Steps by two so that each pass handles one find/replace pair.
        For wIndex = 1 To UBound(m置換文字列) - 1 Step 2
            If ファイルopen1_ファイルsave2 = 1 Then
                str1 = m置換文字列(wIndex + 1)
                str2 = m置換文字列(wIndex)
            Else
                str1 = m置換文字列(wIndex)
                str2 = m置換文字列(wIndex + 1)
            End If
            wFindLen = Len(str1)
            wNewLen = Len(str2)
            i = 1
            Do While i < Len(rText)
                ' Binary compare, so the match is case-sensitive.
                i = InStr(i, rText, str1, vbBinaryCompare)
                If i > 0 Then
                    rText = Left(rText, i - 1) & str2 & Mid(rText, i + wFindLen)
                    ' Skipping the inserted length keeps a replacement that contains its own find
                    ' text from being matched again.
                    i = i + wNewLen
                Else
                    Exit Do
                End If
            Loop
        Next wIndex
        Return True
    End Function

    ''' <summary>
    ''' Modes 0 and 1 go to OpenSaveMain with op code cAppIniFormPostSize and the key rForm.Name
    ''' &amp; rKeStr. For form "F1" with rKeStr "A" the entry key becomes "■■■F1-F1A■■■". Mode 1
    ''' only updates memory; the file is written by IniFileSaveDo. Mode 2 records the current
    ''' normal-state bounds. Mode 3 and any other value do nothing and return False.
    ''' </summary>
    Public Function aaAppIniFileOp_フォームサイズと位置だけ_共通処理(ByVal Load_0_QueryUnload_1_Resize_2_DoIniSave_3 As Integer, _
                            ByVal rForm As System.Windows.Forms.Form, ByVal rKeStr As String) As Boolean
        Try
            aaAppIniFileOp_フォームサイズと位置だけ_共通処理 = False
            If rForm Is Nothing Then
                Exit Function
            Else
                Select Case Load_0_QueryUnload_1_Resize_2_DoIniSave_3
                Case 0, 1   'Load　XOr　QueryUnload　　
                    aaAppIniFileOp_フォームサイズと位置だけ_共通処理 = OpenSaveMain(Load_0_QueryUnload_1_Resize_2_DoIniSave_3, _
                                                    rForm.Name & rKeStr, rForm, cAppIniFormPostSize)
                Case 2      'Resize
                    aaAppIniFileOp_フォームサイズと位置だけ_共通処理 = FormSizeDataSetOnReSize(rForm)
                Case 3      'IniSaveDo
                Case Else
                End Select

            End If
        Catch
            ' ErrorToString without an argument gives the message of the last runtime error.
            MsgBox(ErrorToString)
            aaAppIniFileOp_フォームサイズと位置だけ_共通処理 = False
            Exit Function
        End Try
    End Function

    '============================================================================
    Public ReadOnly Property IniFileExt() As String
        Get
            IniFileExt = cIniFileExt
        End Get
    End Property

    ''' <summary>
    ''' The setter below rejects this two-character marker, ":" &amp; Chr(7), rather than a lone
    ''' Chr(7).
    ''' </summary>
    Public ReadOnly Property ErrorChar() As String
        Get
            ErrorChar = cCutChar1
        End Get
    End Property

    Public Property IniFileHedStr() As String
        Get
            IniFileHedStr = mIniFileHedStr
        End Get
        Set(ByVal Value As String)
            ' A line break in the header would split it into two lines on the next load, and the
            ' first line would then never equal the header.
            If InStr(Value, vbLf) > 0 Or InStr(Value, vbCr) > 0 Or _
               InStr(Value, ErrorChar) > 0 Then
                MsgBox("IniFileHedStr　プロパティに、 Chr$(7), Chr$(10), Chr$(13)　は使用できません。")
                Exit Property
            End If
            ' An invalid value leaves the previous header unchanged after the message box.
            mIniFileHedStr = Left(Value, 250)
        End Set
    End Property

    '====================================================
    Public Function SetIniFileName(ByRef rFolderPath As String, ByRef rFileTitle As String, Optional ByVal 置換文字列群 As String = "", _
                                    Optional ByVal cut As String = "") As Boolean
        ' Load order: apply the replacement pairs, check the folder and title, and build folder,
        ' separator, title, "." and extension into the path. Then read the text, undo the user
        ' pairs, then undo the path placeholder. This is the mirror of zzIniFileSave, which
        ' applies the path first and the pairs second. If the read fails, the path stays set and
        ' mIniData stays header-only, so a later save creates the file.
        Dim str As String = ""
        Dim ary() As String = {""}
        Dim i As Integer
        If mDataOpenDone Then
            SetIniFileName = True
            Exit Function
        End If

        Try
            gggbol = aa置換文字列群の初期設定(置換文字列群, cut)
            ' Both checks must pass; otherwise the path is cleared and saves are refused.
            If Ⅹフォルダは存在(rFolderPath) And ⅩFileNameCheck(rFileTitle, "") Then
                mAppFolderPath = rFolderPath
                mIniFileFullPath = Ⅹパスセパレータ付加(rFolderPath, "\") & rFileTitle & "." & IniFileExt
                If ⅩFileTextOpenSave(1, 2, mIniFileFullPath, ary, str) > 0 Then
                    gggbol = aa置換文字を実行(1, str)
                    gggbol = zzアプリパス文字列を_置換(1, str)
                    ' A split count of 0 leaves mIniData as it was and the method returns False
                    ' with mDataOpenDone still False, so the load can be tried again.
                    If Ⅹ文をカットして配列にする(str, cCutEnd, mIniData, False) > 0 Then
                        For i = 1 To UBound(mIniData)
                            gggint = CInt(ⅩStrHedCharDel(mIniData(i), vbCrLf))
                        Next
                        ' A foreign or outdated header drops all loaded entries, yet the load
                        ' still counts as done and returns True, so the next save overwrites that
                        ' file.
                        If mIniData(1) <> IniFileHedStr Then gggint = CInt(zzIniDataReset)
                        mDataOpenDone = True
                        SetIniFileName = True
                        Exit Function
                    End If
                End If
            Else
                mIniFileFullPath = ""
            End If
            SetIniFileName = False
        Catch Ex As Exception
            ' After an exception only the header remains and mDataOpenDone stays False.
            gggint = CInt(zzIniDataReset)
            SetIniFileName = False
            Exit Function
        End Try
    End Function

    Public Function IniFileSaveDo() As Boolean
        IniFileSaveDo = zzIniFileSave()
    End Function

    '====================================================
    Private Function zzIniDataReset() As Boolean
        ' Shrinks the array to the unused element 0 plus the header, dropping every entry.
        ReDim mIniData(1)
        mIniData(1) = IniFileHedStr
        zzIniDataReset = True
    End Function

    ''' <summary>
    ''' On open both placeholder forms become mAppFolderPath. On save the exact folder text and then
    ''' its upper-case form become the new placeholder. Example: folder "C:\App" and text
    ''' "C:\App\a;C:\APP\b" save as "■:AppPath:■\a;■:AppPath:■\b". A mixed-case spelling such as
    ''' "c:\app" stays literal.
    ''' </summary>
    Private Function zzアプリパス文字列を_置換(ByVal open1_save2 As Integer, ByRef rText As String) As Boolean
        Dim wAppPath As String = mAppFolderPath          'アプリケーションパス
        Dim wAppPathUC As String = UCase(wAppPath)       'アプリケーションパス 大文字
        Dim lng As Integer = Len(wAppPath)               '対象パス長
        Dim lng2 As Integer = Len(cAppPath置換文字列oldver)    '置換目標古い文字列長　cAppPath置換文字列oldver
        Dim lng3 As Integer = Len(cAppPath置換文字列2022)    '置換目標最新文字列長
        Dim i As Integer
        Try
            Select Case open1_save2
                Case 1  'File Open
                    i = 1
                    ' Each pass restarts the search just past the inserted folder text, so the
                    ' folder is never scanned again.
                    Do While i < Len(rText)
                        i = InStr(i, rText, cAppPath置換文字列2022, vbBinaryCompare)
                        If i > 0 Then
                            rText = Left(rText, i - 1) & wAppPath & Mid(rText, i + lng3)
                            i = i + lng
                        Else
                            Exit Do
                        End If
                    Loop
                    ' Runs after the new placeholder, so text from files that still use the older
                    ' form is converted too.
                    i = 1
                    Do While i < Len(rText)
                        i = InStr(i, rText, cAppPath置換文字列oldver, vbBinaryCompare)
                        If i > 0 Then
                            rText = Left(rText, i - 1) & wAppPath & Mid(rText, i + lng2)
                            i = i + lng
                        Else
                            Exit Do
                        End If
                    Loop
                Case Else  'File Save
                    i = 1
                    Do While i < Len(rText)
                        i = InStr(i, rText, wAppPath, vbBinaryCompare)
                        If i > 0 Then
                            rText = Left(rText, i - 1) & cAppPath置換文字列2022 & Mid(rText, i + lng)
                            i = i + lng3
                        Else
                            Exit Do
                        End If
                    Loop
                    ' When the folder is already all upper case, the first pass has replaced
                    ' everything and this pass finds nothing.
                    i = 1
                    Do While i < Len(rText)
                        i = InStr(i, rText, wAppPathUC, vbBinaryCompare)
                        If i > 0 Then
                            rText = Left(rText, i - 1) & cAppPath置換文字列2022 & Mid(rText, i + lng)
                            i = i + lng3
                        Else
                            Exit Do
                        End If
                    Loop

            End Select
            zzアプリパス文字列を_置換 = True
        Catch ex As Exception
            MsgBox(ex.ToString)
            zzアプリパス文字列を_置換 = False
        End Try
    End Function

    Private Function zzIniFileSave() As Boolean
        If mIniFileFullPath = "" Then
            zzIniFileSave = False
            Exit Function
        Else
            ' Nothing changed since the last successful write, so the file is left alone and True
            ' is returned.
            If mファイル保存済み Then
                zzIniFileSave = True
                Exit Function
            End If
            Try
                Dim str As String
                Dim ary() As String = {""}
                ' Joins the entries from element 1, so the header is written first.
                str = Ⅹ文を配列から作成(mIniData, "", 1, -1, 10000)
                gggbol = zzアプリパス文字列を_置換(2, str)
                gggbol = aa置換文字を実行(2, str)
                ' A failed write keeps the flag False, so the next call tries again.
                mファイル保存済み = ⅩFileTextOpenSave(2, 2, mIniFileFullPath, ary, str) <> 0
                zzIniFileSave = mファイル保存済み
            Catch ex As Exception
                MsgBox(ex.ToString)
                zzIniFileSave = False
                Exit Function
            End Try
        End If
    End Function

    ''' <summary>
    ''' Records bounds only in the normal window state (FormWindowState.Normal is 0). When the form
    ''' is minimized or maximized it returns False and keeps the last normal bounds, which
    ''' zzDataOpenSaveForm saves in place of the current ones. Example: Left 100, Top 50, Width 800
    ''' and Height 600 give "100", "50", "800" and "600", each followed by cCutChar1.
    ''' </summary>
    Public Function FormSizeDataSetOnReSize(ByRef rForm As System.Windows.Forms.Form) As Boolean
        Try
            Dim wForm As Windows.Forms.Form
            If TypeOf rForm Is System.Windows.Forms.Form Then
                wForm = rForm
            Else
                Return False
            End If
            If wForm.WindowState <> 0 Then '通常以外
                FormSizeDataSetOnReSize = False
                Exit Function
            Else
                mWndOldSizeStr = CStr(wForm.Left) & cCutChar1 & CStr(wForm.Top) & cCutChar1 & _
                                CStr(wForm.Width) & cCutChar1 & CStr(wForm.Height) & cCutChar1
                FormSizeDataSetOnReSize = True
            End If
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Scans from element 2, skipping the header, and returns the first line that begins with Key,
    ''' or 0. The keys built by zzChkFormObj_MakeHedKeyStr end in "■■■", so "■■■F-A■■■" is not a
    ''' prefix of "■■■F-AB■■■".
    ''' </summary>
    Private Function zzGetAryIndex(ByRef Key As String) As Integer
        Dim i As Integer
        If Key <> "" Then
            For i = 2 To UBound(mIniData)
                If InStr(mIniData(i), Key) = 1 Then
                    zzGetAryIndex = i
                    Exit Function
                End If
            Next
        End If
        zzGetAryIndex = 0
    End Function

    ''' <summary>
    ''' An existing line for the key is overwritten in place; a new key is appended at the end.
    ''' </summary>
    Private Function zzDataSaveIn_mIniDataAry(ByRef rEntry As String, ByRef rData As String) As Boolean
        Dim lll As Integer = zzGetAryIndex(rEntry)

        If lll = 0 Then
            lll = UBound(mIniData) + 1
            ReDim Preserve mIniData(lll)
        End If

        mIniData(lll) = rData
        ' The data differs from the file now, so the next save writes it.
        mファイル保存済み = False
        zzDataSaveIn_mIniDataAry = True
    End Function

    'パラメータセットアップの注意：rKeyStrは枝キーをつけない
    'rForm と rKeyStr を応致チェックをパスした場合に戻り値としてrFormをセットして戻す。   
    '応致チェックをパスしない場合は Nothing　を戻す。
    Private Function zzChkFormObj_MakeHedKeyStr(ByRef rKeyStr As String, ByRef rForm As System.Windows.Forms.Form, _
                                        ByRef rAddExStr As String, ByRef wHedentry As String) As System.Windows.Forms.Form
        ' The key is made from the form name, an optional "*" extra part and the key string, all
        ' wrapped in "■■■". Form "Main" with key "List" gives "■■■Main-List■■■". An empty key or a
        ' missing form returns Nothing and aborts the caller.
        If rKeyStr = "" Then Return Nothing
        If rForm Is Nothing Then Return Nothing
        wHedentry = "■■■" & rForm.Name & IIf(rAddExStr <> "", "*" & rAddExStr, "") & "-" & rKeyStr & "■■■"
        Return rForm
    End Function

    ''' <summary>
    ''' The line is the key, the separator, then the items joined by the same separator. Any runtime
    ''' error jumps to L0 and returns False.
    ''' </summary>
    Public Function OpenSaveStrAry(ByRef Open0_Save1 As Integer, ByRef rKeyStr As String, ByRef rForm As System.Windows.Forms.Form, _
                                    ByRef StrAry() As String) As Boolean
        '■動作中・・・20090227
        On Error GoTo L0
        Dim rff As System.Windows.Forms.Form
        Dim Hedentry As String = ""
        Dim str As String
        Dim lll As Integer

        rff = zzChkFormObj_MakeHedKeyStr(rKeyStr, rForm, "", Hedentry)
        If rff Is Nothing Then
            Return False
        End If

        If Open0_Save1 = 0 Then         'File Open
            ' The caller's array is cleared before parsing, so a failed read leaves it with one
            ' empty slot rather than stale items.
            ReDim StrAry(0)
            str = mIniData(zzGetAryIndex(Hedentry))
            ' The first separator marks the end of the key; a line without one, for example a
            ' missing key, returns False.
            lll = InStr(str, cCutChar1310)
            If lll = 0 Then Return False
            str = Mid(str, lll + Len(cCutChar1310))
            Return Ⅹ文をカットして配列にする(str, cCutChar1310, StrAry, False) <> 0
        Else                            'File Save
            ' Joins from index 1, so element 0 of StrAry is never stored and callers must fill
            ' from 1.
            str = Hedentry & cCutChar1310 & Ⅹ文を配列から作成(StrAry, cCutChar1310, 1, -1, 10000) 'CutChar1310=":" & cChr7
            Return zzDataSaveIn_mIniDataAry(Hedentry, str)
        End If
L0:
        Return False
    End Function

    ''' <summary>
    ''' Stores up to ten strings in one line: the key, then each value, every one followed by
    ''' Chr(5). On open the split must give exactly 11 pieces, key plus ten values, otherwise False
    ''' is returned and the ByRef strings are left untouched. No value may contain Chr(5).
    ''' </summary>
    Public Function OpenSaveString(ByRef Open0_Save1 As Integer, ByRef rKeyStr As String, ByRef rForm As System.Windows.Forms.Form,
                                   Optional ByRef Str1 As String = "", Optional ByRef Str2 As String = "",
                                   Optional ByRef str3 As String = "", Optional ByRef str4 As String = "",
                                   Optional ByRef str5 As String = "", Optional ByRef str6 As String = "",
                                   Optional ByRef str7 As String = "", Optional ByRef str8 As String = "",
                                   Optional ByRef str9 As String = "", Optional ByRef str10 As String = "") As Boolean
        '■動作中・・・
        On Error GoTo L0
        Dim rff As System.Windows.Forms.Form
        Dim Hedentry As String = ""
        Dim str As String
        Dim ary() As String = {""}
        Dim cou As Integer

        rff = zzChkFormObj_MakeHedKeyStr(rKeyStr, rForm, "", Hedentry)
        If rff Is Nothing Then
            Return False
        End If

        If Open0_Save1 = 0 Then 'File Open
            If Ⅹ文をカットして配列にする(mIniData(zzGetAryIndex(Hedentry)), cCutChar4, ary, False) <> 11 Then
                Return False
            Else
                ' ary(1) holds the key, so the values are taken from ary(2) through ary(11).
                cou = 1
                cou = cou + 1
                Str1 = ary(cou)
                cou = cou + 1
                Str2 = ary(cou)
                cou = cou + 1
                str3 = ary(cou)
                cou = cou + 1
                str4 = ary(cou)
                cou = cou + 1
                str5 = ary(cou)
                cou = cou + 1
                str6 = ary(cou)
                cou = cou + 1
                str7 = ary(cou)
                cou = cou + 1
                str8 = ary(cou)
                cou = cou + 1
                str9 = ary(cou)
                cou = cou + 1
                str10 = ary(cou)
            End If
        Else                    'File Save
            str = Hedentry & cCutChar4 & Str1 & cCutChar4 & Str2 & cCutChar4 & str3 & cCutChar4 & str4 & cCutChar4 & _
                  str5 & cCutChar4 & str6 & cCutChar4 & str7 & cCutChar4 & str8 & cCutChar4 & str9 & cCutChar4 & str10 & cCutChar4
            ' The store result is discarded; the method reports True once the line is built.
            gggint = CInt(zzDataSaveIn_mIniDataAry(Hedentry, str))
        End If
        ' Returning here keeps the normal path from falling into L0, which is reached only by an
        ' error.
        Return True
L0:
        Return False
    End Function

    '「rOpCodeForm」は .Name 定数「Typed」の以下の定数から指定
    '  「cAppIniCaption」、「cAppIniVisible」、「cAppIniEnabled」、「cAppIniBackColor」
    '  「cAppIniForeColor」、「cAppIniSize」     などの組み合わせで指定
    Public Function OpenSaveMain(ByRef Open0_Save1 As Integer, ByRef rKeyStr As String, ByRef rwForm As System.Windows.Forms.Form, ByRef rOpCodeForm As Integer, _
                            Optional ByRef rwCont1 As Object = Nothing, Optional ByRef rOpCode1 As Integer = Nothing, _
                            Optional ByRef rwCont2 As Object = Nothing, Optional ByRef rOpCode2 As Integer = Nothing, _
                            Optional ByRef rwCont3 As Object = Nothing, Optional ByRef rOpCode3 As Integer = Nothing, _
                            Optional ByRef rwCont4 As Object = Nothing, Optional ByRef rOpCode4 As Integer = Nothing, _
                            Optional ByRef rwCont5 As Object = Nothing, Optional ByRef rOpCode5 As Integer = Nothing, _
                            Optional ByRef rwCont6 As Object = Nothing, Optional ByRef rOpCode6 As Integer = Nothing, _
                            Optional ByRef rwCont7 As Object = Nothing, Optional ByRef rOpCode7 As Integer = Nothing, _
                            Optional ByRef rwCont8 As Object = Nothing, Optional ByRef rOpCode8 As Integer = Nothing, _
                            Optional ByRef rwCont9 As Object = Nothing, Optional ByRef rOpCode9 As Integer = Nothing, _
                            Optional ByRef rwCont10 As Object = Nothing, Optional ByRef rOpCode10 As Integer = Nothing) As Boolean
        '■動作中・・・20090227
        On Error GoTo L0
        ' The form part comes first. On open it returns "OK" and leaves the split line in ary; on
        ' save it returns the start of the new line. Then each control pair is handled by zzStdRW,
        ' which on open looks up its own "■name■" field in ary and on save appends one to str.
        ' Unset rOpCode arguments default to 0, so that control gets no properties.
        Dim rff As System.Windows.Forms.Form
        Dim ary() As String = {""}
        Dim aryCONT() As String = {""}
        Dim Hedentry As String = ""
        Dim str As String = ""

        rff = zzChkFormObj_MakeHedKeyStr(rKeyStr, rwForm, "", Hedentry)
        If rff Is Nothing Then
            Return False
        End If

        str = zzDataOpenSaveForm(Open0_Save1, Hedentry, rff, rOpCodeForm, ary)
        ' An empty result means a missing or unreadable entry on open, or an error, and no control
        ' is processed.
        If str = "" Then Return False

        '================
        '以下、それぞれのコントロール別にコードを作成。
        On Error Resume Next
        ' A result of 2 (no control, an object that is not a Control, or an error) stops the
        ' chain, so controls must be passed in consecutive pairs with no gaps.
        If zzStdRW(Open0_Save1, rff, rwCont1, rOpCode1, ary, str) <> 2 Then
            If zzStdRW(Open0_Save1, rff, rwCont2, rOpCode2, ary, str) <> 2 Then
                If zzStdRW(Open0_Save1, rff, rwCont3, rOpCode3, ary, str) <> 2 Then
                    If zzStdRW(Open0_Save1, rff, rwCont4, rOpCode4, ary, str) <> 2 Then
                        If zzStdRW(Open0_Save1, rff, rwCont5, rOpCode5, ary, str) <> 2 Then
                            If zzStdRW(Open0_Save1, rff, rwCont6, rOpCode6, ary, str) <> 2 Then
                                If zzStdRW(Open0_Save1, rff, rwCont7, rOpCode7, ary, str) <> 2 Then
                                    If zzStdRW(Open0_Save1, rff, rwCont8, rOpCode8, ary, str) <> 2 Then
                                        If zzStdRW(Open0_Save1, rff, rwCont9, rOpCode9, ary, str) <> 2 Then
                                            If zzStdRW(Open0_Save1, rff, rwCont10, rOpCode10, ary, str) <> 2 Then
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
        ' Only a save writes the rebuilt line back; on open str is just the "OK" marker.
        If Open0_Save1 = 1 Then         'File Save
            gggint = CInt(zzDataSaveIn_mIniDataAry(Hedentry, str))
        End If

        Return True
L0:
        Return False
    End Function

    '戻り値 = 作成済みの全データ文字列（862 のenty を先頭にセパレータで結合したもの）
    Private Function zzDataOpenSaveForm(ByRef Open0_Save1 As Integer, ByRef Hedentry As String, ByRef rwForm As System.Windows.Forms.Form, _
                                         ByRef rOpCodeForm As Integer, ByRef ary() As String) As String
        '■動作中・・・20090110
        'ary //   ByRef で初回に呼ばれた時、Open0_Save1 と　rOpCodeForm.AppIniFormPostSize から必要なコードを作成する 
        On Error GoTo L0
        ' The line layout is: key, window state, bounds, the form field "■name■" with its tagged
        ' values, then one field per control, each followed by Chr(5). On open the form is moved
        ' from fields 2 and 3 when the FormPostSize bit is set. On save the current state and
        ' bounds are written.
        Dim max As Integer
        Dim curstr As String = ""
        Dim targentry As String
        Dim windowstate As String
        Dim oldpossize As String
        Dim wSubStr As String
        Dim aryCont() As String = {""}

        If rwForm Is Nothing Then Return ""
        ' Refreshes mWndOldSizeStr first, so a form in the normal state saves its current bounds.
        gggint = CInt(FormSizeDataSetOnReSize(rwForm))
        If Open0_Save1 = 0 Then 'File Open
            'ary //   ByRef で初回に呼ばれた時、Open0_Save1 と　rOpCodeForm.AppIniFormPostSize から必要なコードを作成する 
            If Ⅹ文をカットして配列にする(mIniData(zzGetAryIndex(Hedentry)), cCutChar4, ary, False) = 0 Then Return ""
            ' Without this bit the stored bounds are ignored, but caption and colors are still
            ' restored below.
            If ⅩBitsAnd(rOpCodeForm, cAppIniFormPostSize) Then
                ' The bounds are applied only when ary(3) holds exactly four values; they go to
                ' ⅩFormMove together with the stored window state from ary(2).
                If 4 = Ⅹ文をカットして配列にする(ary(3), cCutChar1, aryCont, False) Then
                    gggint = CInt(ⅩFormMove(1200, rwForm, False, CInt(Val(ary(2))), CInt(Val(aryCont(1))), CInt(Val(aryCont(2))), _
                                            CInt(Val(aryCont(3))), CInt(Val(aryCont(4))), True, Nothing))
                End If
                ' Records the bounds the form has now, so a save straight after a load writes them
                ' back.
                gggint = CInt(FormSizeDataSetOnReSize(rwForm))
            End If
        Else            'File Save
            ' Stored as the number of the FormWindowState value: 0 normal, 1 minimized, 2
            ' maximized.
            windowstate = CStr(CInt(rwForm.WindowState))
            oldpossize = CStr(IIf(rwForm.WindowState = 0, _
                            CStr(rwForm.Left) & cCutChar1 & _
                            CStr(rwForm.Top) & cCutChar1 & _
                            CStr(rwForm.Width) & cCutChar1 & _
                            CStr(rwForm.Height) & cCutChar1, _
                            mWndOldSizeStr))
            ' On save ary is not read; zzSubAryRW uses it only when opening.
            ReDim ary(20)
            curstr = Hedentry & cCutChar4 & windowstate & cCutChar4 & oldpossize & cCutChar4
        End If
        ' The form's own field uses single "■" marks, so it cannot be mistaken for the "■■■" entry
        ' key.
        targentry = "■" & rwForm.Name & "■"
        If Open0_Save1 = 0 Then 'File Open
            ' On open max becomes the number of tagged values found for the form, or 0 when the
            ' field is missing.
            max = CInt(Val(zzSubAryRW(Open0_Save1, ary, targentry, cCutChar3, aryCont)))
        Else
            ' On save there are up to 1000 slots, filled from index 1 as each property increments
            ' max.
            ReDim aryCont(1000)
            max = 0
        End If
        ' A property that fails to read or apply is skipped instead of aborting the form.
        On Error Resume Next
        ' Only caption, back color and fore color are handled for the form itself; Visible and
        ' Enabled are not passed here.
        gggint = CInt(zzStdPropRW(Open0_Save1, rOpCodeForm, cAppIniCaption, rwForm, Nothing, aryCont, max))
        gggint = CInt(zzStdPropRW(Open0_Save1, rOpCodeForm, cAppIniBackColor, rwForm, Nothing, aryCont, max))


        gggint = CInt(zzStdPropRW(Open0_Save1, rOpCodeForm, cAppIniForeColor, rwForm, Nothing, aryCont, max))

        On Error GoTo L0

        If Open0_Save1 = 1 Then     'File Save
            ' Trims the unused slots; with no property bit set max stays 0, zzSubAryRW returns ""
            ' and no form field is written.
            ReDim Preserve aryCont(max)
            wSubStr = zzSubAryRW(Open0_Save1, ary, targentry, cCutChar3, aryCont)
            If wSubStr <> "" Then curstr = curstr & wSubStr & cCutChar4
        Else
            ' Any non-empty value tells OpenSaveMain that the open succeeded.
            curstr = "OK"
        End If

        Return curstr
L0:
        Return ""
    End Function


    '================================================
    Private Function zzStdRW(ByRef Open0_Save1 As Integer, ByRef rForm As System.Windows.Forms.Form, _
                                ByRef rwCont As Object, ByRef rOpCode As Integer, _
                                ByRef ary() As String, ByRef NewDataStr As String) As Integer
        Dim contt As Object
        Dim HedEntry As String
        Dim str As String
        Dim cur As String = ""
        Dim ii As Integer
        Dim max As Integer
        Dim aryTMP() As String = {""}
        Dim ary2() As String = {""}
        Dim wNotMenuItem As Boolean

        ' 2 means "stop the chain" to OpenSaveMain; only a full run reaches 1.
        zzStdRW = 2
        If rForm Is Nothing Then
            zzStdRW = 2
            Exit Function
        End If
        If rwCont Is Nothing Then
            zzStdRW = 2
            Exit Function
        ElseIf TypeOf rwCont Is System.Windows.Forms.Control Then
            contt = rwCont
        Else
            zzStdRW = 2
            Exit Function
        End If
        If TypeOf contt Is System.Windows.Forms.ToolStripMenuItem Then
            wNotMenuItem = False
        Else
            wNotMenuItem = True
        End If
        ' Each control's field is keyed by "■" plus the name from ⅩControlNameStr plus "■" inside
        ' the entry line.
        HedEntry = "■" & ⅩControlNameStr(contt) & "■"
        If Open0_Save1 = 0 Then 'File Open
            ' On open the control's field is split into aryTMP and max is its item count.
            max = CInt(Val(zzSubAryRW(Open0_Save1, ary, HedEntry, cCutChar3, aryTMP)))
        Else
            ReDim aryTMP(1000)
            max = 0
        End If
        ' Common properties are tried one by one, so one failing property does not stop the rest.
        On Error Resume Next
        gggint = CInt(zzStdPropRW(Open0_Save1, rOpCode, cAppIniCaption, Nothing, contt, aryTMP, max))
        gggint = CInt(zzStdPropRW(Open0_Save1, rOpCode, cAppIniVisible, Nothing, contt, aryTMP, max))
        gggint = CInt(zzStdPropRW(Open0_Save1, rOpCode, cAppIniEnabled, Nothing, contt, aryTMP, max))
        If wNotMenuItem Then
            gggint = CInt(zzStdPropRW(Open0_Save1, rOpCode, cAppIniBackColor, Nothing, contt, aryTMP, max))
            gggint = CInt(zzStdPropRW(Open0_Save1, rOpCode, cAppIniForeColor, Nothing, contt, aryTMP, max))
            gggint = CInt(zzSizePropRW(Open0_Save1, rOpCode, contt, aryTMP, max))
            If ⅩBitsAnd(rOpCode, cAppIniFontDataAll) Then
                gggbol = zzStdFontDataAllOp(Open0_Save1, rOpCode, contt, aryTMP, max)
            End If
        End If      'System.Windows.Forms.ToolStripMenuItem Then

        ' From here a runtime error shows a message and returns 2, which ends OpenSaveMain's
        ' chain.
        On Error GoTo L0
        With contt
            If TypeOf contt Is System.Windows.Forms.ToolStripMenuItem Then
            ElseIf TypeOf contt Is System.Windows.Forms.Label Then
                If ⅩBitsAnd(rOpCode, cAppIniFontSize) Then
                    gggbol = zzStdFontSizeSet(Open0_Save1, rOpCode, contt, aryTMP, max)
                End If
                If ⅩBitsAnd(rOpCode, cAppIniText) Then
                    zzStdTextSet(Open0_Save1, rOpCode, contt, aryTMP, max)
                End If
            ElseIf TypeOf contt Is System.Windows.Forms.CheckBox Then
                Dim ckk As System.Windows.Forms.CheckBox
                ckk = DirectCast(contt, System.Windows.Forms.CheckBox)
                With ckk
                    If ⅩBitsAnd(rOpCode, cAppIniValue) Then

                        ' Saved as "1" or "0". On open any stored value other than "1" unchecks
                        ' the box; a missing tag leaves it as it is.
                        cur = CStr(IIf(Open0_Save1 = 1, IIf(.Checked, "1", "0"), ""))
                        str = zzData(Open0_Save1, cAppIniValue, aryTMP, cur)
                        If Open0_Save1 = 0 Then
                            If str <> cCutChar1 Then .Checked = (str = "1")
                        Else
                            max = max + 1
                            ' Caps the stored text at 30000 characters.
                            aryTMP(max) = Left(str, 30000)
                        End If
                    End If
                End With
            ElseIf TypeOf contt Is System.Windows.Forms.RadioButton Then
                Dim rdd As System.Windows.Forms.RadioButton
                rdd = DirectCast(contt, System.Windows.Forms.RadioButton)
                With rdd
                    If ⅩBitsAnd(rOpCode, cAppIniValue) Then
                        cur = CStr(IIf(Open0_Save1 = 1, IIf(.Checked, "1", "0"), ""))
                        str = zzData(Open0_Save1, cAppIniValue, aryTMP, cur)
                        If Open0_Save1 = 0 Then
                            If str <> cCutChar1 Then .Checked = (str = "1")
                        Else
                            max = max + 1
                            aryTMP(max) = Left(str, 30000)
                        End If
                    End If
                End With
            ElseIf TypeOf contt Is System.Windows.Forms.TextBox Then
                Dim cktmp As System.Windows.Forms.TextBox
                cktmp = DirectCast(contt, System.Windows.Forms.TextBox)
                With cktmp
                    If ⅩBitsAnd(rOpCode, cAppIniFontSize) Then
                        gggbol = zzStdFontSizeSet(Open0_Save1, rOpCode, cktmp, aryTMP, max)
                    End If
                    If ⅩBitsAnd(rOpCode, cAppIniText) Then
                        zzStdTextSet(Open0_Save1, rOpCode, cktmp, aryTMP, max)
                    End If
                    If ⅩBitsAnd(rOpCode, cAppIniTextSelSttLen) Then
                        ' Stored as start and length, each followed by cCutChar1.
                        cur = CStr(IIf(Open0_Save1 = 1, CStr(.SelectionStart & cCutChar1 & .SelectionLength & cCutChar1), ""))
                        str = zzData(Open0_Save1, cAppIniTextSelSttLen, aryTMP, cur)
                        If Open0_Save1 = 0 Then
                            If str <> cCutChar1 Then
                                ' Exactly two pieces are required; negative values are raised to 0
                                ' before being applied.
                                If Ⅹ文をカットして配列にする(str, cCutChar1, ary2, False) = 2 Then
                                    .SelectionStart = CInt(Math.Max(0, Val(ary2(1))))
                                    .SelectionLength = CInt(Math.Max(0, Val(ary2(2))))
                                End If
                            End If
                        Else
                            max = max + 1
                            aryTMP(max) = str
                        End If
                    End If
                End With
            ElseIf TypeOf contt Is System.Windows.Forms.ListBox Then
                Dim clst As System.Windows.Forms.ListBox
                clst = DirectCast(contt, System.Windows.Forms.ListBox)
                With clst
                    If ⅩBitsAnd(rOpCode, cAppIniFontSize) Then
                        gggbol = zzStdFontSizeSet(Open0_Save1, rOpCode, clst, aryTMP, max)
                    End If
                    If ⅩBitsAnd(rOpCode, cAppIniList) Then
                        If Open0_Save1 = 1 Then
                            ' Items are placed from index 1 and saved as text through CStr, so
                            ' they come back as strings.
                            ReDim ary2(.Items.Count)
                            For ii = 0 To .Items.Count - 1
                                ary2(ii + 1) = CStr(.Items.Item(ii))
                            Next
                            cur = Ⅹ文を配列から作成(ary2, cCutChar1, 1, -1, 10000)
                        Else
                            cur = ""
                        End If
                        str = zzData(Open0_Save1, cAppIniList, aryTMP, cur)
                        If Open0_Save1 = 0 Then
                            If str <> cCutChar1 Then
                                ' The count is used as a Boolean, so any non-zero count replaces
                                ' the list.
                                If Ⅹ文をカットして配列にする(str, cCutChar1, ary2, False) Then
                                    ' Clears first, so the stored items replace the list rather
                                    ' than being added to it.
                                    .Items.Clear()
                                    For ii = 1 To UBound(ary2)
                                        .Items.Add(ary2(ii))
                                    Next
                                End If
                            End If
                        Else
                            max = max + 1
                            aryTMP(max) = str
                        End If
                    End If
                    If ⅩBitsAnd(rOpCode, cAppIniListIndex) Then
                        If Open0_Save1 = 1 Then
                            cur = CStr(.SelectedIndex)
                        Else
                            cur = ""
                        End If
                        str = zzData(Open0_Save1, cAppIniListIndex, aryTMP, cur)
                        If Open0_Save1 = 0 Then
                            If str <> cCutChar1 Then
                                ' An empty list gets -1. Otherwise the stored index is limited by
                                ' Ⅹ数値範囲Int to -1 through count-1; for example, 7 with three items
                                ' is limited to the range -1..2.
                                .SelectedIndex = CInt(IIf(.Items.Count = 0, -1, _
                                                    Ⅹ数値範囲Int(-1, .Items.Count - 1, CInt(Val(str)))))
                            End If
                        Else
                            max = max + 1
                            aryTMP(max) = str
                        End If
                    End If
                    ' Multi-selection is saved and restored only for MultiSimple or MultiExtended
                    ' lists whose op code also has the bit.
                    If (.SelectionMode = SelectionMode.MultiExtended Or .SelectionMode = SelectionMode.MultiSimple) And _
                        ⅩBitsAnd(rOpCode, cAppIniListMultiSel) Then
                        If Open0_Save1 = 1 Then
                            With .SelectedIndices
                                ReDim ary2(.Count)
                                For ii = 1 To .Count
                                    ary2(ii) = CStr(.Item(ii - 1))
                                Next
                                cur = Ⅹ文を配列から作成(ary2, cCutChar1, 1, -1, 10000)
                            End With
                        Else
                            cur = ""
                        End If
                        str = zzData(Open0_Save1, cAppIniListMultiSel, aryTMP, cur)
                        If Open0_Save1 = 0 Then
                            If str <> cCutChar1 Then
                                If Ⅹ文をカットして配列にする(str, cCutChar1, ary2, False) Then
                                    For ii = 1 To UBound(ary2)
                                        ' Adds to any existing selection. An index beyond the list
                                        ' raises an error, which jumps to L0 and stops the chain.
                                        .SetSelected(CInt(Val(ary2(ii))), True)
                                    Next
                                End If
                            End If
                        Else
                            max = max + 1
                            aryTMP(max) = str
                        End If
                    End If
                End With
            ElseIf TypeOf contt Is System.Windows.Forms.HScrollBar Or TypeOf contt Is System.Windows.Forms.VScrollBar Then
                ' contt is declared as Object, so Value, Minimum and Maximum are resolved late. On
                ' open the value is limited to Minimum..Maximum.
                If ⅩBitsAnd(rOpCode, cAppIniValue) Then
                    cur = CStr(IIf(Open0_Save1 = 1, CStr(contt.Value), ""))
                    str = zzData(Open0_Save1, cAppIniValue, aryTMP, cur)
                    If Open0_Save1 = 0 Then
                        If str <> cCutChar1 Then .Value = Ⅹ数値範囲Int(.Minimum, .Maximum, CInt(Val(str)))
                    Else
                        max = max + 1
                        aryTMP(max) = str
                    End If
                End If
            End If
        End With

        ' The field is joined with Chr(6) and appended to the line only when at least one property
        ' was stored.
        If Open0_Save1 = 1 Then     'File Save
            ReDim Preserve aryTMP(max)
            str = zzSubAryRW(Open0_Save1, ary, HedEntry, cCutChar3, aryTMP)
            If str <> "" Then NewDataStr = NewDataStr & str & cCutChar4
        End If

        ' 1 lets OpenSaveMain go on to the next control.
        zzStdRW = 1
        Exit Function
L0:
        MsgBox(ErrorToString)
        zzStdRW = 2
        Exit Function
    End Function

    Private Function zzStdFontDataAllOp(ByVal Open0_Save1 As Integer, ByVal rOpCode As Integer, _
                            ByVal cont As System.Windows.Forms.Control, _
                            ByRef sss() As String, ByRef max As Integer) As Boolean
        Try
            ' Probes Font.Size; a control whose font cannot be read returns False and nothing is
            ' stored.
            Dim wFontSize As Integer = CInt(cont.Font.Size)
        Catch
            Return False
        End Try

        Try
            Dim cur As String = ""
            Dim str As String
            Dim tmp As String = "*"

            If Open0_Save1 = 1 Then             'SaveTo
                Dim wFontStr As String = ""
                ' If the conversion fails, cur stays empty and an empty tagged value is still
                ' saved.
                If aaggFontStrChange(1, cont, wFontStr, 8, 256) Then cur = wFontStr
            Else    'OpenFrom or Modify no Operation
                cur = ""
            End If

            ' On open cur is ignored; zzData only searches the stored values for the tag.
            str = zzData(Open0_Save1, cAppIniFontDataAll, sss, cur)
            If Open0_Save1 = 0 Then             'OpenFrom

                If str <> cCutChar1 Then gggbol = aaggFontStrChange(0, cont, str, 8, 256)
            Else    'SaveTo or ModifyOp
                max = max + 1
                sss(max) = str
            End If
        Catch ex As Exception
            qqqqq("ERROR in 五clsAppINI.zzStdFontDataAllOp()")
        End Try

        Return True
    End Function

    '   Fonstr　の内容から Font サイズを取り出す。
    Private Function zzStdFontSizeSet(ByVal Open0_Save1 As Integer, ByVal rOpCode As Integer, _
                            ByVal cont As System.Windows.Forms.Control, _
                            ByRef sss() As String, ByRef max As Integer) As Boolean
        Try
            With cont
                Dim cur As String
                Dim str As String

                If Open0_Save1 = 1 Then         'SaveTo
                    ' On open nothing is read from the control; only a save takes the current
                    ' size.
                    cur = CStr(cont.Font.Size)
                Else    'OpenFrom or Modify no Operation
                    cur = ""
                End If
                str = zzData(Open0_Save1, cAppIniFontSize, sss, cur)
                If Open0_Save1 = 0 Then         'OpenFrom
                    ' The stored size goes to ⅩFontSizeChange with the bounds 8 and 72.
                    If str <> cCutChar1 Then ⅩFontSizeChange(cont, CSng(Val(str)), 8, 72)
                Else    'SaveTo or ModifyOp
                    max = max + 1
                    sss(max) = str
                End If
            End With
        Catch ex As Exception

        End Try

        Return True
    End Function

    Private Function zzStdTextSet(ByVal Open0_Save1 As Integer, ByVal rOpCode As Integer, _
                            ByVal cont As System.Windows.Forms.Control, _
                            ByRef sss() As String, ByRef max As Integer) As Boolean
        Try
            With cont
                Dim str As String

                ' On save the current text is stored; on open any stored text, even an empty one,
                ' replaces the control's text.
                str = zzData(Open0_Save1, cAppIniText, sss, _
                                CStr(IIf(Open0_Save1 = 1, .Text, "")))
                If Open0_Save1 = 0 Then
                    If str <> cCutChar1 Then .Text = str
                Else
                    max = max + 1
                    ' Caps the stored text at 30000 characters. Errors are swallowed and True is
                    ' returned either way.
                    sss(max) = Left(str, 30000)
                End If
            End With
        Catch ex As Exception

        End Try

        Return True
    End Function

    ''' <summary>
    ''' Handles one property bit for either a form or a control; a non-Nothing fom takes precedence.
    ''' It returns False when both are Nothing, when the bit is not in the op code, for any other
    ''' bit, or on an error. The current value is read even on open, where zzData ignores it.
    ''' </summary>
    Private Function zzStdPropRW(ByRef Open0_Save1 As Integer, ByRef rOpCode As Integer, ByRef rOpCodeCur As Integer, _
                                   ByRef fom As System.Windows.Forms.Form, ByRef cnt As System.Windows.Forms.Control, _
                                   ByRef sss() As String, ByRef max As Integer) As Boolean

        '■動作中・・・2008●●●●=
        On Error GoTo L0

        Dim str As String
        Dim DDD2Str As String = ""

        zzStdPropRW = False
        If fom Is Nothing And cnt Is Nothing Then Exit Function
        If Not ⅩBitsAnd(rOpCode, rOpCodeCur) Then Exit Function

        '以下、  Form  Cont  Common Property に対する処理
        Select Case rOpCodeCur
            Case cAppIniCaption
                ' The If operator evaluates only the chosen branch, so cnt is not touched when a
                ' form is given.
                DDD2Str = If(fom IsNot Nothing, fom.Text, cnt.Text)
            Case cAppIniVisible
                DDD2Str = CStr(If(fom IsNot Nothing, fom.Visible, cnt.Visible))
            Case cAppIniEnabled
                DDD2Str = CStr(If(fom IsNot Nothing, fom.Enabled, cnt.Enabled))
            Case cAppIniBackColor
                DDD2Str = CStr(If(fom IsNot Nothing, _
                            ⅩColor構造体_to_色値(fom.BackColor), _
                            ⅩColor構造体_to_色値(cnt.BackColor)))
            Case cAppIniForeColor
                DDD2Str = CStr(If(fom IsNot Nothing, _
                            ⅩColor構造体_to_色値(fom.ForeColor), _
                            ⅩColor構造体_to_色値(cnt.ForeColor)))
            Case Else
                Exit Function
        End Select

        ' On save this is the tag plus the current value; on open it is the stored value or the
        ' not-found marker.
        str = zzData(Open0_Save1, rOpCodeCur, sss, DDD2Str)

        If Open0_Save1 = 0 Then  'File Open
            If str <> cCutChar1 Then
                Select Case rOpCodeCur
                    Case cAppIniCaption
                        If fom Is Nothing Then
                            cnt.Text = str
                        Else
                            fom.Text = str
                        End If
                    Case cAppIniVisible
                        If fom Is Nothing Then
                            ' Visible and Enabled are saved through CStr as "True" or "False",
                            ' which CBool reads back; other text raises an error and returns
                            ' False.
                            cnt.Visible = CBool(str)
                        Else
                            fom.Visible = CBool(str)
                        End If
                    Case cAppIniEnabled
                        If fom Is Nothing Then
                            cnt.Enabled = CBool(str)
                        Else
                            fom.Enabled = CBool(str)
                        End If
                    Case cAppIniBackColor
                        If fom Is Nothing Then
                            ' Stored colors are numbers from ⅩColor構造体_to_色値 and pass through
                            ' Ⅹ色の値の検査修正値 before being turned back into a Color.
                            cnt.BackColor = ⅩColor構造体_from_色値(Ⅹ色の値の検査修正値(CInt(Val(str))))
                        Else
                            fom.BackColor = ⅩColor構造体_from_色値(Ⅹ色の値の検査修正値(CInt(Val(str))))
                        End If
                    Case cAppIniForeColor
                        If fom Is Nothing Then
                            cnt.ForeColor = ⅩColor構造体_from_色値(Ⅹ色の値の検査修正値(CInt(Val(str))))
                        Else
                            fom.ForeColor = ⅩColor構造体_from_色値(Ⅹ色の値の検査修正値(CInt(Val(str))))
                        End If
                End Select
            End If
        Else    'SaveTo or ModifyOp
            ' Appends at the next slot; the caller sized the array at 1000 slots.
            max = max + 1
            sss(max) = str
        End If

        zzStdPropRW = True
        Exit Function
' An error here returns False while the caller goes on.
L0:
        Exit Function
    End Function

    Private Function zzSizePropRW(ByRef Open0_Save1 As Integer, ByRef rOpCode As Integer, _
                        ByRef cnt As System.Windows.Forms.Control, _
                        ByRef sss() As String, ByRef max As Integer) As Boolean
        'rOpCode にフォームorコントロールサイズコードが含まれているか検査し、含まれていれば
        'Open として 配列 sss() 中から cnt のサイズを指定して戻し、 Save なら sss() にサイズを追加する。
        '含まれていない場合は False を戻す。
        Dim cur As String
        Dim str As String
        Dim tmp As Integer
        Dim ary() As String = {""}
        '以下、  Form  Cont  Common Property に対する処理
        If Not ⅩBitsAnd(rOpCode, cAppIniSize) Then Return False

        With cnt
            Try
                ' Reading all four bounds first lets a control without them return False before
                ' anything is stored.
                tmp = .Left
                tmp = .Top
                tmp = .Width
                tmp = .Height
            Catch
                Return False
            End Try


            ' On save the bounds are joined with cCutChar1, the same layout as the form's bounds.
            cur = CStr(IIf(Open0_Save1 = 1, CStr(.Left) & cCutChar1 & CStr(.Top) & cCutChar1 & CStr(.Width) & cCutChar1 & CStr(.Height) & cCutChar1, ""))
            str = zzData(Open0_Save1, cAppIniSize, sss, cur)
            If Open0_Save1 = 0 Then
                If str <> cCutChar1 Then
                    ' Exactly four values are required; otherwise the control keeps its bounds.
                    If Ⅹ文をカットして配列にする(str, cCutChar1, ary, False) = 4 Then
                        ' Position is limited to 0 through the primary screen's size, whatever the
                        ' control's parent; for example, -50 becomes 0.
                        .Left = Ⅹ数値範囲Int(0, System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width, CInt(Val(ary(1))))
                        .Top = Ⅹ数値範囲Int(0, System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height, CInt(Val(ary(2))))
                        ' Size is limited to at least 30; a stored width of 5000 on a
                        ' 1920-pixel-wide screen becomes 1920.
                        .Width = Ⅹ数値範囲Int(30, System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width, CInt(Val(ary(3))))
                        .Height = Ⅹ数値範囲Int(30, System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height, CInt(Val(ary(4))))
                    End If
                End If
            Else    'SaveTo or ModifyOp
                max = max + 1
                sss(max) = str
            End If
        End With
        Return True
    End Function

    '<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<
    Private Function zzSubAryRW(ByRef Open0_Save1 As Integer, _
                                ByRef ary() As String, ByRef Subentry As String, _
                                ByRef scut As String, ByRef sss() As String) As String

        'Subentry (=枝 entry) で始まる ary() の要素から Subentry 以降の文字列を取り出し、
        'scut で切り分けて sss() に格納し、その個数を文字列として返す。

        If Open0_Save1 = 0 Then 'Open
            ' On open the field whose text begins with Subentry is found in ary, and the rest of
            ' it is split with scut into sss; the item count is returned as text. A missing field
            ' returns "", which Val turns into a count of 0. On save Subentry is joined with the
            ' items from index 1.
            ReDim sss(0)
            Dim wIndex As Integer = Ⅹ文を先頭に持つ文を配列から探す(ary, Subentry, True)
            If wIndex > 0 Then
                ' Drops the "■name■" prefix so only the tagged values are split.
                Dim wRest As String = Mid(ary(wIndex), Len(Subentry) + 1)
                Dim wCount As Integer = Ⅹ文をカットして配列にする(wRest, scut, sss, False)
                Return CStr(wCount)
            End If
        Else                    'Save
            ' An array trimmed to element 0 means nothing was stored, and no field is produced.
            If UBound(sss) < 1 Then Return ""
            Return Subentry & Ⅹ文を配列から作成(sss, scut, 1, -1, 10000)
        End If
        Return ""
    End Function

    Private Function zzData(ByRef Open0_Save1 As Integer, ByRef rOpEnumConst As Integer, _
                            ByRef sss() As String, ByRef rCurData As String) As String

        ' The tag is the bit in hex between angle brackets, so cAppIniCaption gives "<1>" and
        ' cAppIniText gives "<1000>". The closing ">" keeps "<1>" from matching "<10>".
        Dim str As String = "<" & Hex(rOpEnumConst) & ">"
        Dim wIndex As Integer
        If Open0_Save1 = 0 Then     'Open
            ' Returns the first stored item that begins with the tag.
            wIndex = Ⅹ文を先頭に持つ文を配列から探す(sss, str, True)
            If wIndex > 0 Then
                Return Mid(sss(wIndex), Len(str) + 1)
            Else
                ' The not-found marker; callers compare against it and leave the property
                ' unchanged.
                Return cCutChar1
            End If
        Else
            ' On save the value is just appended to the tag, so it must not contain the separators
            ' of the levels above.
            Return str & rCurData
        End If

    End Function

End Class
