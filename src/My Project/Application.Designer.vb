Namespace My
    ''' <summary>
    ''' The program's start (MyType WindowsForms): My.Application opens frmMelbemex and ends when it
    ''' closes.
    ''' </summary>
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Melbemex.frmMelbemex
        End Sub
    End Class
End Namespace
