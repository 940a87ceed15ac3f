Option Explicit On
''' <summary>
''' Stand-in for the Windows functions of user32 and gdi32 that 五clsColorSet2311 calls, which Mono
''' lacks: the same work done with System.Drawing. A brush is an id of a COLORREF (&amp;H00BBGGRR),
''' and a DC starts with the white stock brush, id 1, selected. FillRect and FrameRect draw on the
''' HDC that Graphics.GetHdc gave, right and bottom edges left out. GetDC gives a DC of a window, on
''' which GetPixel reads what the window shows on the screen.
''' </summary>
Friend Module Win32Gdi
    Private ReadOnly mBrushes As New Dictionary(Of Integer, Integer) From {{1, &HFFFFFF}}
    Private ReadOnly mSelected As New Dictionary(Of Long, Integer)
    Private ReadOnly mWindowDCs As New Dictionary(Of Integer, Control)
    Private mLastHandle As Integer = 1

    Friend Function GetDC(ByVal hwnd As IntPtr) As Integer
        Dim c As Control = Control.FromHandle(hwnd)
        If c Is Nothing Then Return 0
        mLastHandle += 1
        mWindowDCs(mLastHandle) = c
        Return mLastHandle
    End Function
    Friend Function ReleaseDC(ByVal hwnd As IntPtr, ByVal hDC As Integer) As Integer
        Return If(mWindowDCs.Remove(hDC), 1, 0)
    End Function
    ''' <summary>
    ''' The colour shown at a client point of the DC's window, or -1 (CLR_INVALID) outside it.
    ''' </summary>
    Friend Function GetPixel(ByVal hDC As Integer, ByVal X As Integer, ByVal Y As Integer) As Integer
        Dim c As Control = Nothing
        If Not mWindowDCs.TryGetValue(hDC, c) OrElse Not c.ClientRectangle.Contains(X, Y) Then Return -1
        Using bmp As New Bitmap(1, 1), g As Graphics = Graphics.FromImage(bmp)
            g.CopyFromScreen(c.PointToScreen(New Point(X, Y)), Point.Empty, New Size(1, 1))
            Return ColorTranslator.ToWin32(bmp.GetPixel(0, 0))
        End Using
    End Function

    Friend Function SetRect(ByRef lpRect As 五clsColorSet2311.RECT, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer) As Integer
        lpRect.lll = x1 : lpRect.ttt = y1 : lpRect.rrr = x2 : lpRect.bbb = y2
        Return 1
    End Function
    Friend Function CopyRect(ByRef lpDestRect As 五clsColorSet2311.RECT, ByRef lpSourceRect As 五clsColorSet2311.RECT) As Integer
        lpDestRect = lpSourceRect
        Return 1
    End Function
    Friend Function InflateRect(ByRef lpRect As 五clsColorSet2311.RECT, ByVal X As Integer, ByVal Y As Integer) As Integer
        Return SetRect(lpRect, lpRect.lll - X, lpRect.ttt - Y, lpRect.rrr + X, lpRect.bbb + Y)
    End Function
    Friend Function IsRectEmpty(ByRef lpRect As 五clsColorSet2311.RECT) As Integer
        Return If(lpRect.rrr <= lpRect.lll Or lpRect.bbb <= lpRect.ttt, 1, 0)
    End Function
    Friend Function SetRectEmpty(ByRef lpRect As 五clsColorSet2311.RECT) As Integer
        Return SetRect(lpRect, 0, 0, 0, 0)
    End Function

    Friend Function FillRect(ByVal hDC As Long, ByRef lpRect As 五clsColorSet2311.RECT, ByVal hBrush As Integer) As Integer
        With lpRect
            Return zzFill(hDC, hBrush, Rectangle.FromLTRB(.lll, .ttt, .rrr, .bbb))
        End With
    End Function
    ''' <summary>
    ''' A one-pixel frame: the first and last rows and columns inside the rectangle.
    ''' </summary>
    Friend Function FrameRect(ByVal hDC As Long, ByRef lpRect As 五clsColorSet2311.RECT, ByVal hBrush As Integer) As Integer
        With lpRect
            Return zzFill(hDC, hBrush, Rectangle.FromLTRB(.lll, .ttt, .rrr, .ttt + 1), Rectangle.FromLTRB(.lll, .bbb - 1, .rrr, .bbb),
                          Rectangle.FromLTRB(.lll, .ttt, .lll + 1, .bbb), Rectangle.FromLTRB(.rrr - 1, .ttt, .rrr, .bbb))
        End With
    End Function
    Private Function zzFill(ByVal hDC As Long, ByVal hBrush As Integer, ParamArray rects() As Rectangle) As Integer
        Dim color As Integer
        If hDC = 0 OrElse Not mBrushes.TryGetValue(hBrush, color) Then Return 0
        Using g As Graphics = Graphics.FromHdc(New IntPtr(hDC)), b As New SolidBrush(ColorTranslator.FromWin32(color))
            For Each r As Rectangle In rects
                If r.Width > 0 And r.Height > 0 Then g.FillRectangle(b, r)
            Next
        End Using
        Return 1
    End Function

    ''' <summary>
    ''' Answers the brush that the DC had selected before.
    ''' </summary>
    Friend Function SelectObject(ByVal hDC As Long, ByVal hObject As Integer) As Integer
        Dim pre As Integer
        If hDC = 0 Or Not mBrushes.ContainsKey(hObject) Then Return 0
        If Not mSelected.TryGetValue(hDC, pre) Then pre = 1
        mSelected(hDC) = hObject
        Return pre
    End Function
    Friend Function DeleteObject(ByVal hObject As Integer) As Integer
        Return If(mBrushes.Remove(hObject), 1, 0)
    End Function
    Friend Function CreateSolidBrush(ByVal crColor As Integer) As Integer
        mLastHandle += 1
        mBrushes(mLastHandle) = crColor
        Return mLastHandle
    End Function

    ''' <summary>
    ''' The system colours in the order of Windows' COLOR_ indexes 0 to 24.
    ''' </summary>
    Private ReadOnly mSysColors() As Color = {SystemColors.ScrollBar, SystemColors.Desktop, SystemColors.ActiveCaption,
        SystemColors.InactiveCaption, SystemColors.Menu, SystemColors.Window, SystemColors.WindowFrame, SystemColors.MenuText,
        SystemColors.WindowText, SystemColors.ActiveCaptionText, SystemColors.ActiveBorder, SystemColors.InactiveBorder,
        SystemColors.AppWorkspace, SystemColors.Highlight, SystemColors.HighlightText, SystemColors.Control,
        SystemColors.ControlDark, SystemColors.GrayText, SystemColors.ControlText, SystemColors.InactiveCaptionText,
        SystemColors.ControlLightLight, SystemColors.ControlDarkDark, SystemColors.ControlLight, SystemColors.InfoText,
        SystemColors.Info}
    Friend Function GetSysColor(ByVal nIndex As Integer) As Integer
        If nIndex < 0 Or nIndex > 24 Then Return 0
        Return ColorTranslator.ToWin32(mSysColors(nIndex))
    End Function
End Module
