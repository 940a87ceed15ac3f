<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Cutting a text at SDIV4 and joining the pieces again must give back the same text.
''' </summary>
Public Class HelperTests
    <Fact>
    Public Sub CutAndJoinRoundTrip()
        Dim ary() As String = {""}
        Assert.Equal(3, Ⅹ文をカットして配列にする("a" & SDIV4 & "" & SDIV4 & "c" & SDIV4, SDIV4, ary, False))
        ' Index 0 stays empty. Pieces start at 1, and an empty piece between separators is kept.
        Assert.Equal({"", "a", "", "c"}, ary)
        Assert.Equal("a" & SDIV4 & "" & SDIV4 & "c" & SDIV4, Ⅹ文を配列から作成(ary, SDIV4, 1, -1, 100))
        Assert.Equal(0, Ⅹ文をカットして配列にする("", SDIV4, ary, False))
    End Sub
End Class
