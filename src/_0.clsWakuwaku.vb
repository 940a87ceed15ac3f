' Draws a rectangular frame on a parent control by using four borderless, text-free Labels as its
' top, right, bottom and left bars (mBar indices 0 to 3). aa_Make, or the three-argument
' constructor, must create the bars before anything else is called. Until then, the positioning,
' visibility, front-ordering and parent-setting members return False or do nothing. Left, Top,
' Width, Height and the Parent getter read the bars directly, so they also need the bars to exist.
' aa_Delete disposes the bars, and aa_Make can then build them again.
Option Explicit On
Imports VB = Microsoft.VisualBasic

Public Class 五clsWakuwaku
    Private Const cOutSizeMin As Integer = 10
    Private Const cOutSizeMax As Integer = 4000
    Private Const cLineSizeMin As Integer = 2
    Private Const cLineSizeMax As Integer = 1000
    '
    Private mBar(3) As Label
    '
    Private mColor As Color = Color.Blue
    Private mLineWD As Integer = 3
    Private mWidth As Integer = 100
    Private mHeight As Integer = 100
    Private mLeft As Integer = 100
    Private mTop As Integer = 100
    '
    Sub New()
    End Sub
    Sub New(ByVal rParent As Control, ByVal rLineWD As Integer, ByVal rLineColor As Color)
        Dim wDummy As Boolean
        ' A second call to aa_Make returns False while the bars exist, so calling it after this
        ' constructor changes nothing.
        wDummy = aa_Make(rParent, rLineWD, rLineColor)
    End Sub
    Friend Function aa_Make(ByVal rParent As Control,
                            ByVal rLineWD As Integer, ByVal rLineColor As Color) As Boolean
        '(説明)枠線を表示するために必要なコントロールを生成し準備する.すでに用意されている場合は無効
        If Not mBar(0) Is Nothing Then Return False
        '
        gggbol = zzNewLabelMake(rParent, mBar(0), rLineColor)
        gggbol = zzNewLabelMake(rParent, mBar(1), rLineColor)
        gggbol = zzNewLabelMake(rParent, mBar(2), rLineColor)
        gggbol = zzNewLabelMake(rParent, mBar(3), rLineColor)
        '
        LineWidth = rLineWD
        CurColor = rLineColor
        For wi As Integer = 0 To 3
            mBar(wi).Enabled = False
        Next
        Return True
    End Function
    Friend Function aa_Delete() As Boolean
        '仮想ファームが生成したメモリーを破棄する.
        If mBar(0) Is Nothing Then Return False
        ' Each slot is set to Nothing, so the Nothing checks in the other members fail from here
        ' on and aa_Make is allowed to rebuild.
        mBar(0).Dispose() : mBar(0) = Nothing
        mBar(1).Dispose() : mBar(1) = Nothing
        mBar(2).Dispose() : mBar(2) = Nothing
        mBar(3).Dispose() : mBar(3) = Nothing
        Return True
    End Function
    Private Function zzNewLabelMake(ByVal rParent As Control, _
                                    ByRef lbl As Label, ByVal rLineColor As Color) As Boolean
        lbl = New Label
        With lbl
            .BorderStyle = BorderStyle.None
            ' The 30x30 bounds are only a placeholder until one of the aa_位置サイズ_Set methods places
            ' the bar.
            .SetBounds(0, 0, 30, 30)
            .Text = ""
            .BackColor = rLineColor
            .AutoSize = False
            ' Setting Parent adds the label to the parent's Controls, so the bar appears on that
            ' control.
            .Parent = rParent
        End With
        Return True
    End Function
    Friend Function aa_BringToFront() As Boolean
        If mBar(3) Is Nothing Then Return False
        For wi As Integer = 0 To 3
            ' The bars are raised in index order, so bar 3 (the left bar) ends up on top where the
            ' bars overlap at the corners.
            mBar(wi).BringToFront()
        Next
        Return True
    End Function

    Friend Function aa_位置サイズ_Set_左上右下(
                                            ByVal 左 As Integer, ByVal 上 As Integer,
                                            ByVal 右 As Integer, ByVal 下 As Integer,
                                            Optional ByVal r特別なライン幅 As Integer = 0) As Boolean
        '左上の座標(x1,y1)と右下の座標(x2,y2)にもとづいて表示する
        If mBar(3) Is Nothing Then Return False
        Dim w2WD As Integer = mLineWD
        If r特別なライン幅 > 0 Then
            w2WD = r特別なライン幅
        End If
        ' The frame's inside must be at least 1 pixel across in each direction. For example, with
        ' 左=10 and a width of 3, 右 must be 17 or more; 右=16 gives 16-10-6=0 and returns False
        ' without moving any bar.
        If (右 - 左 - w2WD - w2WD) < 1 Then Return False
        If (下 - 上 - w2WD - w2WD) < 1 Then Return False
        '
        Try
            mBar(0).SetBounds(左, 上, 右 - 左, w2WD)                ' 上の線
            ' The arguments are outer edges. With 左=10, 右=20 and a width of 3, the right bar
            ' starts at x=17 and covers x=17..19, while the top bar covers x=10..19.
            mBar(1).SetBounds(右 - w2WD, 上, w2WD, 下 - 上)         '右の線
            mBar(2).SetBounds(左, 下 - w2WD, 右 - 左, w2WD)         '下の線
            mBar(3).SetBounds(左, 上, w2WD, 下 - 上)                  '左の線
        Catch ex As Exception
        End Try
        Return True
    End Function
    Friend Function aa_位置サイズ_Set(
                            ByVal 左 As Integer, ByVal 上 As Integer,
                            ByVal 幅 As Integer, ByVal 高 As Integer,
                            Optional ByVal r特別なライン幅 As Integer = 0) As Boolean
        '左上の座標(x1,y1)から下記のフレームを表示する
        '                  幅は水平線の長さ           (20,20,100,100)
        '                  高は垂直線の長さ           (20,20,500,50)
        If mBar(3) Is Nothing Then Return False
        '
        Dim w2WD As Integer = r特別なライン幅
        ' A special width below 1 or above half of either size falls back to mLineWD. For example,
        ' 幅=10 with a special width of 6 uses mLineWD because 6 is more than 5.
        If w2WD < 1 Or w2WD > (幅 \ 2) Or w2WD > (高 \ 2) Then w2WD = mLineWD
        Dim w2D As Integer = w2WD * 2
        Dim w2Yoko, w2Tate As Integer
        ' Each size is raised to at least two line widths so the opposite bars never overlap past
        ' each other. With a width of 3, 幅=4 becomes 6.
        w2Yoko = IIf(幅 < w2D, w2D, 幅)
        w2Tate = IIf(高 < w2D, w2D, 高)
        Dim wX0, wY0 As Integer
        wX0 = 左
        wY0 = 上
        '
        Dim wX1, wY1, wX2, wY2 As Integer
        wX1 = wX0 + w2WD
        ' With 左=20, 幅=100 and a width of 3, wX2=117, so the right bar covers x=117..119 and the
        ' frame spans 100 pixels.
        wX2 = wX0 + w2Yoko - w2WD
        wY1 = wY0 + w2WD
        wY2 = wY0 + w2Tate - w2WD
        Try
            mBar(0).SetBounds(wX0, wY0, w2Yoko, w2WD)           ' 上の線　(幅は w2Yoko ：上位置はwY0)
            mBar(1).SetBounds(wX2, wY0, w2WD, w2Tate)           '右の線　(幅は w2WD　: 上位置はwY0 : 高はw2Tate)
            mBar(2).SetBounds(wX0, wY2, w2Yoko, w2WD)           '下の線　(幅は w2Yoko ：上位置はwY2)
            mBar(3).SetBounds(wX0, wY0, w2WD, w2Tate)           '左の線　(幅は w2WD　: 上位置はwY0 : 高はw2Tate)
        Catch ex As Exception
        End Try
        Return True
    End Function
    Friend Function aa_位置サイズ_Get(ByRef 左 As Integer, ByRef 上 As Integer,
                                      ByRef 幅 As Integer, ByRef 高 As Integer) As Boolean
        If mBar(3) Is Nothing Then Return False
        左 = mBar(0).Left
        上 = mBar(0).Top
        幅 = mBar(0).Width
        高 = mBar(1).Height
        Return True
    End Function
    Friend ReadOnly Property Left() As Integer
        Get
            Return mBar(0).Left
        End Get
    End Property
    Friend ReadOnly Property Top() As Integer
        Get
            Return mBar(0).Top
        End Get
    End Property
    Friend ReadOnly Property Width() As Integer
        Get
            Return mBar(0).Width
        End Get
    End Property
    Friend ReadOnly Property Height() As Integer
        Get
            Return mBar(1).Height
        End Get
    End Property

    Friend Property Visible() As Boolean
        Get
            If mBar(3) Is Nothing Then Return False
            ' Only bar 3 is checked, because the setter below always changes all four bars
            ' together.
            Return mBar(3).Visible
        End Get
        Set(ByVal value As Boolean)
            If mBar(3) Is Nothing Then Exit Property
            For wi As Integer = 0 To 3
                mBar(wi).Visible = value
            Next
        End Set
    End Property
    Friend Property LineWidth() As Integer
        Get
            Return mLineWD
        End Get
        Set(ByVal value As Integer)
            mLineWD = Math.Max(cLineSizeMin, Math.Min(cLineSizeMax, value))
        End Set
    End Property
    Friend Property CurColor() As Color
        Get
            Return mColor
        End Get
        Set(ByVal value As Color)
            ' Color.Empty is ignored. Any other colour is stored even when no bars exist yet, and
            ' aa_Make applies it when it creates them.
            If value = Color.Empty Then Exit Property
            mColor = value
            If mBar(3) Is Nothing Then Exit Property
            For wi As Integer = 0 To 3
                mBar(wi).BackColor = mColor
            Next
            For wi As Integer = 0 To 3
                mBar(wi).Refresh()
            Next
        End Set
    End Property
    Friend Property Parent() As Control
        Get
            Return mBar(0).Parent()
        End Get
        Set(ByVal value As Control)
            If mBar(3) Is Nothing Then Exit Property
            For wi As Integer = 0 To 3
                mBar(wi).Parent = value
            Next
        End Set
    End Property
End Class
