Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.IO

''' <summary>
''' The shared globals and Ⅹ helpers that every class of the program calls. 五clsColorSet2311 keeps
''' private copies of some of them, and these behave the same way.
''' </summary>
Module XBas
    Public gggbol As Boolean
    Public gggint As Integer
    Public gggstr As String
    Public gggsng As Single
    Public Const gggCR1 As String = vbCrLf
    Public Const gggCR2 As String = vbCrLf & vbCrLf

    ''' <summary>
    ''' SDIV4 separates the fields of 五clsMelbemex.PropartysRW and SDIV3 the values inside a field.
    ''' Neither may occur in what they separate (":", "*", ChrW(24), "~", and Chr(7) of 五clsAppINI).
    ''' </summary>
    Public Const SDIV3 As String = ChrW(3)
    Public Const SDIV4 As String = ChrW(4)
    ''' <summary>
    ''' The caption of the dictionary's read/edit mode button, as the help texts name it.
    ''' </summary>
    Public Const cCapUPDNUP As String = "*"

    Public Function qqqqq(ByVal s As String) As Boolean
        Return True
    End Function

#Region "アプリ"
    Private ReadOnly mAppInfo As New ApplicationServices.AssemblyInfo(GetType(XBas).Assembly)

    Public Function ⅩAppタイトル名() As String
        Return mAppInfo.Title
    End Function
    Public Function ⅩAppフォルダ名() As String
        Return mAppInfo.DirectoryPath
    End Function
#End Region

#Region "数値"
    Public Function Ⅹ数値範囲Int(ByVal dmin As Integer, ByVal dmax As Integer, ByVal dcheck As Integer) As Integer
        Return Math.Max(Math.Min(dmin, dmax), Math.Min(Math.Max(dmin, dmax), dcheck))
    End Function
    Public Function Ⅹ数値範囲Sng(ByVal dmin As Single, ByVal dmax As Single, ByVal dcheck As Single) As Single
        Return Math.Max(Math.Min(dmin, dmax), Math.Min(Math.Max(dmin, dmax), dcheck))
    End Function
    Public Function ⅩBitsAnd(ByVal rValue As Integer, ByVal rBits As Integer) As Boolean
        Return (rValue And rBits) <> 0
    End Function
#End Region

#Region "文字列"
    Public Function ⅩVBStrLeft(ByVal s As String, ByVal rLen As Integer) As String
        Return VB.Left(s, Math.Max(0, rLen))
    End Function
    Public Function ⅩVBStrRight(ByVal s As String, ByVal rLen As Integer) As String
        Return VB.Right(s, Math.Max(0, rLen))
    End Function
    Public Function ⅩStrChgOldStrNewStr(ByVal s As String, ByVal rOld As String, ByVal rNew As String) As String
        If s = "" Or rOld = "" Then Return s
        Return s.Replace(rOld, rNew)
    End Function
    ''' <summary>
    ''' Removes every leading rHed from s and returns how many were removed.
    ''' </summary>
    Public Function ⅩStrHedCharDel(ByRef s As String, ByVal rHed As String) As Integer
        Dim rCount As Integer = 0
        If rHed = "" Then Return 0
        Do While s <> "" AndAlso s.StartsWith(rHed, StringComparison.Ordinal)
            s = Mid(s, Len(rHed) + 1)
            rCount += 1
        Loop
        Return rCount
    End Function
    ''' <summary>
    ''' Cuts s at every rCut into wAry(1..count), wAry(0) unused, and returns the count. A closing
    ''' rCut adds no empty element, so "a:b:" and "a:b" both give 2; "" gives 0.
    ''' </summary>
    Public Function Ⅹ文をカットして配列にする(ByVal s As String, ByVal rCut As String, ByRef wAry() As String, ByVal rTrim As Boolean) As Integer
        ReDim wAry(0)
        wAry(0) = ""
        If s = "" Then Return 0
        Dim rParts() As String = If(rCut = "", New String() {s}, s.Split(New String() {rCut}, StringSplitOptions.None))
        Dim rCount As Integer = rParts.Length
        If rCount > 1 And rParts(rCount - 1) = "" Then rCount -= 1
        ReDim Preserve wAry(rCount)
        For i As Integer = 1 To rCount
            wAry(i) = If(rTrim, Trim(rParts(i - 1)), rParts(i - 1))
        Next
        Return rCount
    End Function
    ''' <summary>
    ''' Joins rAry(rStart..rEnd), at most rMax elements, each followed by rCut, so that
    ''' Ⅹ文をカットして配列にする gives them back. rEnd -1 means the last element; an empty rCut
    ''' puts each element on a line of its own.
    ''' </summary>
    Public Function Ⅹ文を配列から作成(ByVal rAry() As String, ByVal rCut As String, ByVal rStart As Integer, ByVal rEnd As Integer, ByVal rMax As Integer) As String
        If rAry Is Nothing Then Return ""
        If rCut = "" Then rCut = vbCrLf
        If rEnd < 0 Or rEnd > UBound(rAry) Then rEnd = UBound(rAry)
        rEnd = Math.Min(rEnd, rStart + rMax - 1)
        Dim sb As New System.Text.StringBuilder
        For i As Integer = Math.Max(0, rStart) To rEnd
            sb.Append(rAry(i)).Append(rCut)
        Next
        Return sb.ToString
    End Function
    ''' <summary>
    ''' Returns the first index from 1 (or from rStart when larger) whose element equals s, or 0.
    ''' rBinary compares case-sensitively.
    ''' </summary>
    Public Function Ⅹ文を配列から探す(ByVal rAry() As String, ByVal s As String, ByVal rBinary As Boolean, ByVal rStart As Integer) As Integer
        If rAry Is Nothing Then Return 0
        For i As Integer = Math.Max(1, rStart) To UBound(rAry)
            If String.Compare(rAry(i), s, Not rBinary) = 0 Then Return i
        Next
        Return 0
    End Function
    ''' <summary>
    ''' Returns the first index from 1 whose element starts with s, or 0.
    ''' </summary>
    Public Function Ⅹ文を先頭に持つ文を配列から探す(ByVal rAry() As String, ByVal s As String, ByVal rBinary As Boolean) As Integer
        If rAry Is Nothing Or s = "" Then Return 0
        For i As Integer = 1 To UBound(rAry)
            If rAry(i) IsNot Nothing AndAlso rAry(i).StartsWith(s, If(rBinary, StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase)) Then Return i
        Next
        Return 0
    End Function
    ''' <summary>
    ''' Puts s at index rPos (0 appends) and drops the oldest elements past rMax. Returns the count.
    ''' </summary>
    Public Function Ⅹ文配列に一つの文要素を追加(ByRef wAry() As String, ByVal rPos As Integer, ByVal s As String, ByVal rMax As Integer) As Integer
        Dim rList As New List(Of String)
        If wAry IsNot Nothing AndAlso UBound(wAry) > 0 Then rList.AddRange(wAry.Skip(1))
        If rPos < 1 Or rPos > rList.Count Then rList.Add(s) Else rList.Insert(rPos - 1, s)
        If rMax > 0 And rList.Count > rMax Then rList.RemoveRange(0, rList.Count - rMax)
        rList.Insert(0, "")
        wAry = rList.ToArray
        Return rList.Count - 1
    End Function
#End Region

#Region "色"
    Public Function ⅩColor_from_INT(ByVal 色 As Integer) As System.Drawing.Color
        Return ColorTranslator.FromOle(色)
    End Function
    Public Function ⅩColor構造体_to_色値(ByVal Color構造体 As System.Drawing.Color) As Integer
        Return ColorTranslator.ToOle(Color構造体)
    End Function
    Public Function ⅩColor構造体_from_色値(ByVal 色 As Integer) As System.Drawing.Color
        Return ColorTranslator.FromOle(色)
    End Function
    ''' <summary>
    ''' Negative values stand for system colors, and anything between -2147483624 and -1 is pulled
    ''' down to -2147483624. Positive values above 24 bits become &amp;HFFFFFF.
    ''' </summary>
    Public Function Ⅹ色の値の検査修正値(ByVal ColorValOrIndex As Integer) As Integer
        If ColorValOrIndex < 0 Then Return Math.Min(-2147483624, ColorValOrIndex)
        Return Math.Min(&HFFFFFF, ColorValOrIndex)
    End Function
    ''' <summary>
    ''' The 24-bit value, system colors resolved. Disabled look: each channel moves halfway to 255,
    ''' e.g. 0 → 127 and 200 → 227.
    ''' </summary>
    Public Function Ⅹ色をぼかすOnEnabledOff(ByVal rEnabled As Boolean, ByVal ColorValOrIndex As Integer) As Integer
        Dim c As Color = ColorTranslator.FromOle(Ⅹ色の値の検査修正値(ColorValOrIndex))
        If rEnabled Then Return ColorTranslator.ToWin32(c)
        Return RGB(c.R + (255 - c.R) \ 2, c.G + (255 - c.G) \ 2, c.B + (255 - c.B) \ 2)
    End Function
    ''' <summary>
    ''' Half way to white (rLighter) or to black, for the bevel and frame lines of the keys.
    ''' </summary>
    Public Function Ⅹ色HalfColor(ByVal rColor As Color, ByVal rLighter As Boolean) As Color
        If rLighter Then Return Color.FromArgb(rColor.R + (255 - rColor.R) \ 2, rColor.G + (255 - rColor.G) \ 2, rColor.B + (255 - rColor.B) \ 2)
        Return Color.FromArgb(rColor.R \ 2, rColor.G \ 2, rColor.B \ 2)
    End Function
    Public Function ⅩObjColorFontCopy(ByVal rFrom As Control, ByVal rTo As Control) As Boolean
        rTo.BackColor = rFrom.BackColor
        rTo.ForeColor = rFrom.ForeColor
        rTo.Font = rFrom.Font
        Return True
    End Function
#End Region

#Region "フォント"
    ''' <summary>
    ''' An empty name keeps the control's font name. Returns False when the font cannot be made.
    ''' </summary>
    Public Function Ⅹコントロールフォント変更(ByVal rCont As Control, ByVal rFontName As String, ByVal rFontSize As Single, Optional ByVal rStyle As FontStyle = FontStyle.Regular) As Boolean
        Try
            rCont.Font = New Font(If(rFontName = "", rCont.Font.Name, rFontName), rFontSize, rStyle)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Sets the size, kept within rMin..rMax, and returns it.
    ''' </summary>
    Public Function ⅩFontSizeChange(ByVal rCont As Control, ByVal rSize As Single, ByVal rMin As Single, ByVal rMax As Single) As Single
        Dim wSize As Single = Ⅹ数値範囲Sng(rMin, rMax, rSize)
        rCont.Font = New Font(rCont.Font.FontFamily, wSize, rCont.Font.Style)
        Return wSize
    End Function
    ''' <summary>
    ''' Get1: the control's font as "name,size,style" in wStr. Set0: the font from wStr, its size
    ''' kept within rMin..rMax.
    ''' </summary>
    Public Function aaggFontStrChange(ByVal Set0_Get1 As Integer, ByVal rCont As Control, ByRef wStr As String, ByVal rMin As Single, ByVal rMax As Single) As Boolean
        If Set0_Get1 = 1 Then
            With rCont.Font
                wStr = .Name & "," & .Size & "," & CInt(.Style)
            End With
            Return True
        End If
        Dim rAry() As String = {""}
        If Ⅹ文をカットして配列にする(wStr, ",", rAry, False) <> 3 Then Return False
        Return Ⅹコントロールフォント変更(rCont, rAry(1), Ⅹ数値範囲Sng(rMin, rMax, Val(rAry(2))), CType(Val(rAry(3)), FontStyle))
    End Function
#End Region

#Region "コントロール"
    Public Function ⅩControlNameStr(ByVal rCont As Control) As String
        Return rCont.Name
    End Function
    ''' <summary>
    ''' Inserts s at the caret and leaves the caret after it, even when a handler of TextChanged
    ''' moved the selection.
    ''' </summary>
    Public Function aaggTextBoxAddStr(ByVal rTextBox As TextBox, ByVal s As String, ByVal rFocus As Boolean) As Boolean
        Dim wPos As Integer = rTextBox.SelectionStart + Len(s)
        rTextBox.SelectedText = s
        rTextBox.Select(Math.Min(wPos, rTextBox.TextLength), 0)
        If rFocus Then rTextBox.Focus()
        Return True
    End Function
    Public Function aaggリストボックスのテキスト(ByVal rList As ListBox, ByVal rIndex As Integer) As String
        If rIndex < 0 Or rIndex >= rList.Items.Count Then Return ""
        Return rList.GetItemText(rList.Items(rIndex))
    End Function
    ''' <summary>
    ''' The offset of rSub's client area in rMain's client coordinates.
    ''' </summary>
    Public Function ⅩMainControl_SubControl_Shift_XY(ByVal rMain As Control, ByVal rSub As Control, ByRef wX As Integer, ByRef wY As Integer) As Boolean
        If rMain Is Nothing Or rSub Is Nothing Then Return False
        Dim p As Point = rMain.PointToClient(rSub.PointToScreen(Point.Empty))
        wX = p.X : wY = p.Y
        Return True
    End Function
    ''' <summary>
    ''' Replaces wImage with a new blank bitmap of the given size.
    ''' </summary>
    Public Function ⅩImage_新規作成_再作成(ByRef wImage As Image, ByVal rWidth As Integer, ByVal rHeight As Integer) As Boolean
        If rWidth < 1 Or rHeight < 1 Then Return False
        If wImage IsNot Nothing Then wImage.Dispose()
        wImage = New Bitmap(rWidth, rHeight)
        Return True
    End Function
    Public Function ⅩPictureBox_Cls(ByVal rPct As PictureBox) As Boolean
        If rPct.Image Is Nothing Then Return False
        Using g As Graphics = Graphics.FromImage(rPct.Image)
            g.Clear(rPct.BackColor)
        End Using
        Return True
    End Function
    ''' <summary>
    ''' The down codes (1300 = &amp;H514) remember the button; an up code is True only for the button
    ''' that was pressed, so a press that started elsewhere is not a click.
    ''' </summary>
    Public Function Ⅹマウスイベント検査2023(ByVal rCode As Integer, ByVal e As MouseEventArgs) As Boolean
        Static sDownButton As MouseButtons = MouseButtons.None
        If rCode = &H514 Then
            sDownButton = e.Button
            Return True
        End If
        Dim rOK As Boolean = (sDownButton = e.Button And e.Button <> MouseButtons.None)
        sDownButton = MouseButtons.None
        Return rOK
    End Function
    ''' <summary>
    ''' 2 (DragOver) allows a copy when text is dragged. 3 (DragDrop) gives the text and the drop
    ''' point in rCont's client coordinates, and is True when there was text.
    ''' </summary>
    Public Function ⅩOLEDragDropテキストイベントANSI(ByVal Over2_Drop3 As Integer, ByVal rCont As Control, ByVal e As DragEventArgs, ByRef wText As String, ByRef wX As Integer, ByRef wY As Integer) As Boolean
        Dim rHasText As Boolean = e.Data.GetDataPresent(DataFormats.UnicodeText) Or e.Data.GetDataPresent(DataFormats.Text)
        If Over2_Drop3 = 2 Then
            e.Effect = If(rHasText, DragDropEffects.Copy, DragDropEffects.None)
            Return rHasText
        End If
        If Not rHasText Then Return False
        wText = CStr(If(e.Data.GetData(DataFormats.UnicodeText), e.Data.GetData(DataFormats.Text)))
        Dim p As Point = rCont.PointToClient(New Point(e.X, e.Y))
        wX = p.X : wY = p.Y
        Return wText <> ""
    End Function
#End Region

#Region "フォーム"
    Public Function ⅩMsgBox_OK_情報(ByVal rMsg As String) As MsgBoxResult
        Return MsgBox(rMsg, MsgBoxStyle.OkOnly Or MsgBoxStyle.Information)
    End Function
    ''' <summary>
    ''' 1200 restores the state and bounds that 五clsAppINI saved, 1210 keeps a form just placed on
    ''' the screen, and 1220 gives a form with nothing restored its default place, centred on the
    ''' screen. With r画面内 the restored bounds are kept on the screen too.
    ''' </summary>
    Public Function ⅩFormMove(ByVal rMode As Integer, ByVal rForm As Form, Optional ByVal r背景色設定 As Boolean = False,
                              Optional ByVal rWindowState As Integer = 0, Optional ByVal rLeft As Integer = 0, Optional ByVal rTop As Integer = 0,
                              Optional ByVal rWidth As Integer = 0, Optional ByVal rHeight As Integer = 0,
                              Optional ByVal r画面内 As Boolean = False, Optional ByVal r背景色 As Object = Nothing) As Boolean
        If rForm Is Nothing Then Return False
        If r背景色設定 Then rForm.BackColor = CType(r背景色, Color)
        Dim wa As Rectangle = Screen.FromRectangle(rForm.Bounds).WorkingArea
        Select Case rMode
            Case 1200
                If rWidth > 0 And rHeight > 0 Then rForm.SetBounds(rLeft, rTop, rWidth, rHeight)
                If r画面内 Then ⅩFormMove(1210, rForm)
                rForm.WindowState = If(rWindowState = FormWindowState.Maximized, FormWindowState.Maximized, FormWindowState.Normal)
            Case 1210
                rForm.SetBounds(Math.Max(wa.Left, Math.Min(rForm.Left, wa.Right - rForm.Width)),
                                Math.Max(wa.Top, Math.Min(rForm.Top, wa.Bottom - rForm.Height)), 0, 0, BoundsSpecified.Location)
            Case 1220
                rForm.SetBounds(wa.Left + Math.Max(0, (wa.Width - rForm.Width) \ 2),
                                wa.Top + Math.Max(0, (wa.Height - rForm.Height) \ 2), 0, 0, BoundsSpecified.Location)
            Case Else
                Return False
        End Select
        Return True
    End Function
    ''' <summary>
    ''' Places a dialog as frmDlgBtnsFontColorEX does: (0,0) at the cursor, (-1,-1) centred on its
    ''' owner, any other pair at that screen position, and keeps it on the screen.
    ''' </summary>
    Public Function ⅩDlgPosSet(ByVal rDlg As Form, ByVal rShowPosX As Integer, ByVal rShowPosY As Integer) As Boolean
        If rShowPosX = -1 And rShowPosY = -1 Then
            rDlg.StartPosition = FormStartPosition.CenterParent
            Return True
        End If
        rDlg.StartPosition = FormStartPosition.Manual
        rDlg.Location = If(rShowPosX = 0 And rShowPosY = 0, Cursor.Position, New Point(rShowPosX, rShowPosY))
        Return ⅩFormMove(1210, rDlg)
    End Function
    ''' <summary>
    ''' Fits the form to the text box's lines, at least rMinWidth by rMinHeight and at most the
    ''' screen's working area.
    ''' </summary>
    Public Function ⅩTextBox_の文サイズに合わせて_Form_のサイズを設定する(ByVal rForm As Form, ByVal rTextBox As TextBox, ByVal rMinWidth As Integer, ByVal rMinHeight As Integer) As Boolean
        Dim sz As Size = TextRenderer.MeasureText(rTextBox.Text & vbCrLf & " ", rTextBox.Font)
        Dim wa As Rectangle = Screen.FromControl(rForm).WorkingArea
        Dim wWidth As Integer = rTextBox.Left * 2 + sz.Width + SystemInformation.VerticalScrollBarWidth + 8
        Dim wHeight As Integer = rTextBox.Top + rTextBox.Left + sz.Height + SystemInformation.HorizontalScrollBarHeight + 8
        rForm.ClientSize = New Size(Ⅹ数値範囲Int(rMinWidth, wa.Width * 9 \ 10, wWidth), Ⅹ数値範囲Int(rMinHeight, wa.Height * 9 \ 10, wHeight))
        Return True
    End Function
#End Region

#Region "ファイル"
    Public Function Ⅹパスセパレータ付加(ByVal rPath As String, ByVal rSep As String) As String
        If rPath.EndsWith("\") Or rPath.EndsWith("/") Then Return rPath
        Return rPath & rSep
    End Function
    ''' <summary>
    ''' The full path in the system's own form, so that it can be handed to other programs.
    ''' </summary>
    Public Function Ⅹファイルの絶対パス(ByVal rPath As String) As String
        Return Path.GetFullPath(rPath.Replace("\"c, Path.DirectorySeparatorChar))
    End Function
    Public Function Ⅹファイルは存在(ByVal rPath As String) As Boolean
        Return File.Exists(rPath)
    End Function
    Public Function Ⅹフォルダは存在(ByVal rPath As String) As Boolean
        Return Directory.Exists(rPath)
    End Function
    Public Function ⅩFileNameCheck(ByVal rName As String, ByVal r禁止文字 As String) As Boolean
        If Trim(rName) = "" Then Return False
        Return rName.IndexOfAny(Path.GetInvalidFileNameChars.Concat("\/:*?""<>|" & r禁止文字).ToArray) < 0
    End Function
    ''' <summary>
    ''' The last part of a path written with "\" or "/"; rNoExt drops the extension of a file name.
    ''' </summary>
    Public Function Ⅹフルパス名からファイル名あるいは最後のフォルダ名を得る(ByVal rPath As String, ByVal rNoExt As Boolean) As String
        Dim wName As String = Mid(rPath, Math.Max(InStrRev(rPath, "\"), InStrRev(rPath, "/")) + 1)
        If rNoExt And InStrRev(wName, ".") > 1 Then wName = VB.Left(wName, InStrRev(wName, ".") - 1)
        Return wName
    End Function
    ''' <summary>
    ''' The extension of the path's file name, with its dot when rWithDot, or "".
    ''' </summary>
    Public Function Ⅹファイル拡張子(ByVal rPath As String, ByVal rWithDot As Boolean) As String
        Dim wName As String = Ⅹフルパス名からファイル名あるいは最後のフォルダ名を得る(rPath, False)
        If InStrRev(wName, ".") < 2 Then Return ""
        Return Mid(wName, InStrRev(wName, ".") + If(rWithDot, 0, 1))
    End Function
    Public Function ⅩFileTextOpen(ByVal rPath As String) As String
        If Not File.Exists(rPath) Then Return ""
        Return File.ReadAllText(rPath, System.Text.Encoding.UTF8)
    End Function
    Public Function ⅩFileTextSave(ByVal rPath As String, ByVal rText As String) As Boolean
        Try
            File.WriteAllText(rPath, rText, System.Text.Encoding.UTF8)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Open1 reads the file: Lines1 into wLines(1..count) and returns the count, Text2 into wText and
    ''' returns its length. Save2 writes wText and returns 1. Any failure returns 0.
    ''' </summary>
    Public Function ⅩFileTextOpenSave(ByVal Open1_Save2 As Integer, ByVal Lines1_Text2 As Integer, ByVal rPath As String,
                                      ByRef wLines() As String, ByRef wText As String) As Integer
        Try
            If Open1_Save2 = 1 Then
                wText = ⅩFileTextOpen(rPath)
                If Lines1_Text2 = 2 Then Return Len(wText)
                Return Ⅹ文をカットして配列にする(wText.Replace(vbCrLf, vbLf), vbLf, wLines, False)
            End If
            Return If(ⅩFileTextSave(rPath, wText), 1, 0)
        Catch ex As Exception
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Hands a file to the system's handler for its type, or shows a folder: the desktop's opener
    ''' (xdg-open) on Unix, the shell elsewhere. Returns True when the handler was started.
    ''' </summary>
    Public Function ⅩFileRunOrFolderShow(ByVal rOwnerHandle As IntPtr, ByVal rMode As Integer, ByVal rPath As String,
                                        ByVal rArgs As String, ByVal rWorkFolder As String, ByVal rVerb As String) As Boolean
        If Environment.OSVersion.Platform = PlatformID.Unix Then Return Process.Start("xdg-open", """" & rPath & """") IsNot Nothing
        Dim psi As New ProcessStartInfo(rPath, rArgs) With {.UseShellExecute = True, .WorkingDirectory = rWorkFolder, .Verb = rVerb}
        Return Process.Start(psi) IsNot Nothing
    End Function
#End Region
End Module
