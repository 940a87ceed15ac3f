Option Explicit On
Namespace My
    ''' <summary>
    ''' Stand-in for My.Computer.Keyboard of Visual Basic's run-time library, whose SendKeys under
    ''' Mono types "." for {DEL} and reaches the text box only in a window that a window manager has
    ''' made active. It does what the two keys that the program sends do in a Windows text box.
    ''' </summary>
    Partial Friend Class MyComputer
        Friend Shadows ReadOnly Property Keyboard As New TextBoxKeyboard
    End Class

    Friend Class TextBoxKeyboard
        ''' <summary>
        ''' On the focused text box, {BS} deletes the selection or the character before the caret and
        ''' {DEL} the selection or the character after it, a vbCrLf pair counting as one character.
        ''' </summary>
        Friend Sub SendKeys(ByVal keys As String, ByVal wait As Boolean)
            Dim tb As TextBoxBase = Nothing
            For Each f As Form In Application.OpenForms
                If tb Is Nothing Then tb = TryCast(zzFocused(f), TextBoxBase)
            Next
            If tb Is Nothing Or (keys <> "{BS}" And keys <> "{DEL}") Then Exit Sub
            If tb.SelectionLength = 0 Then
                Dim s As Integer = tb.SelectionStart
                If keys = "{BS}" Then
                    Dim n As Integer = If(s >= 2 AndAlso tb.Text.Substring(s - 2, 2) = vbCrLf, 2, Math.Min(s, 1))
                    tb.Select(s - n, n)
                Else
                    tb.Select(s, If(tb.Text.Substring(s).StartsWith(vbCrLf), 2, Math.Min(tb.TextLength - s, 1)))
                End If
            End If
            tb.SelectedText = ""
        End Sub
        Private Function zzFocused(ByVal c As Control) As Control
            If c.Focused Then Return c
            For Each child As Control In c.Controls
                Dim f As Control = zzFocused(child)
                If f IsNot Nothing Then Return f
            Next
            Return Nothing
        End Function
    End Class
End Namespace
