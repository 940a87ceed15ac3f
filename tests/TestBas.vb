Imports System.Reflection

''' <summary>
''' Starts the main form as the program does and reaches the parts it joins.
''' </summary>
Friend Module TestBas
    Friend ReadOnly IniFile As String = IO.Path.Combine(ⅩAppフォルダ名(), ⅩAppタイトル名() & ".AppIni")

    ''' <summary>
    ''' Opens frmMelbemex with no saved settings, as a first start of the program does.
    ''' </summary>
    Friend Function StartMain() As frmMelbemex
        If IO.File.Exists(IniFile) Then IO.File.Delete(IniFile)
        Return ShowMain()
    End Function
    Friend Function ShowMain() As frmMelbemex
        Dim f As New frmMelbemex
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>
    ''' A private field; a WithEvents field is stored as "_" and its name.
    ''' </summary>
    Friend Function Field(ByVal o As Object, ByVal name As String) As Object
        Const bf As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
        Return If(o.GetType.GetField(name, bf), o.GetType.GetField("_" & name, bf)).GetValue(o)
    End Function
    Friend Function Invoke(ByVal o As Object, ByVal name As String, ParamArray args() As Object) As Object
        Return o.GetType.GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(o, args)
    End Function
    Friend Function KBOX(ByVal f As frmMelbemex) As 五clsMelbemex
        Return Field(f, "ooKBOX")
    End Function
    ''' <summary>
    ''' A click on main key n, as 五clsButtons reports it.
    ''' </summary>
    Friend Sub ClickKey(ByVal k As 五clsMelbemex, ByVal n As Integer)
        Dim kbod As 五clsButtons = Field(k, "KBOD")
        Invoke(k, "KBOD_BtnClick", n, kbod.CellButtonText(n))
    End Sub

    ''' <summary>
    ''' Runs act on the dialog of type T once it shows modal, then closes it.
    ''' </summary>
    Friend Sub OnDialog(Of T As Form)(ByVal act As Action(Of T))
        Dim tm As New Timer With {.Interval = 50}
        AddHandler tm.Tick, Sub()
                                Dim d As T = Application.OpenForms.OfType(Of T).FirstOrDefault
                                If d Is Nothing OrElse Not d.Visible Then Return
                                tm.Stop()
                                act(d)
                                If Not d.IsDisposed Then d.Close()
                            End Sub
        tm.Start()
    End Sub

    ''' <summary>
    ''' A click a quarter into part n of the dialog's colour picker (0 the grid, 1 to 4 the strips)
    ''' as its picture box reports it; answers the colour that the picker shows there.
    ''' </summary>
    Friend Function ClickPicker(ByVal d As frmDlgBtnsFontColorEX, ByVal n As Integer) As Color
        Dim pcb As PictureBox = d.Controls.OfType(Of PictureBox).First
        Dim r As 五clsColorSet2311.RECT = CType(Field(Field(d, "o色見本"), "mRects"), 五clsColorSet2311.RECT())(n)
        Dim p As New Point((3 * r.lll + r.rrr) \ 4, (3 * r.ttt + r.bbb) \ 4)
        d.Refresh()
        Dim shown As Color = CType(pcb.Image, Bitmap).GetPixel(p.X, p.Y)
        Invoke(pcb, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, p.X, p.Y, 0))
        Invoke(pcb, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, p.X, p.Y, 0))
        Return shown
    End Function
End Module
