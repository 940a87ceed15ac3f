''' <summary>
''' Splits one table's key texts at a separator and loads up to 100 of them into a 10 x 10 grid. Key
''' n sits at row (n-1)\10, column (n-1) Mod 10, so key 23 is at row 2, column 2. Each edit a user
''' makes is reported with the table's tag and the cell's 0-based column and row. The owner recovers
''' the key number as row*10 + column + 1.
''' </summary>
Public Class frmMelbemexEdit
    Public Event ボタンTextChanged(rUser As String, rColumnIndex_0Base As Integer, rRowIndex_0Base As Integer, rNewCap As String)

    Private mKeyTag As String = ""
    ''' <summary>
    ''' Starts True so that filling the grid raises no edit events. It is cleared only once loading
    ''' ends.
    ''' </summary>
    Private mLoading As Boolean = True

    ''' <summary>
    ''' Shows the 100 key texts of one table as a 10 x 10 grid, row-major from key 1, modal on the
    ''' owner. An edited cell comes back through ボタンTextChanged with the table's tag.
    ''' </summary>
    Friend Function frmMelbemexEdit_LoadShow1(rOwner As Form, rKeyTag As String, rCapsStr As String, rCapsStrCut As String) As Boolean
        Dim rCapStr() As String = {""}
        Dim rCo As Integer = Ⅹ文をカットして配列にする(rCapsStr, rCapsStrCut, rCapStr, False)

        mLoading = True
        mKeyTag = rKeyTag
        For ZZ As Integer = 1 To 10
            dgv.Columns.Add("C" & ZZ, CStr(ZZ))
        Next
        dgv.Rows.Add(10)
        ' Texts beyond the 100th are ignored, and when there are fewer texts the remaining cells
        ' stay empty.
        For ZZ As Integer = 1 To Math.Min(100, rCo)
            dgv.Rows((ZZ - 1) \ 10).Cells((ZZ - 1) Mod 10).Value = rCapStr(ZZ)
        Next
        For ZZ As Integer = 0 To 9
            ' Each row header shows the number of the first key in that row: 1, 11, up to 91.
            dgv.Rows(ZZ).HeaderCell.Value = CStr(ZZ * 10 + 1)
        Next
        mLoading = False

        Me.Text = rKeyTag & " キー文字の設定"
        Me.Icon = rOwner.Icon
        Me.ShowDialog(rOwner)
        Return True
    End Function

    Private Sub dgv_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgv.CellValueChanged
        ' Header cells report an index of -1 and are skipped.
        If mLoading Or e.RowIndex < 0 Or e.ColumnIndex < 0 Then Exit Sub
        RaiseEvent ボタンTextChanged(mKeyTag, e.ColumnIndex, e.RowIndex, CStr(dgv.Rows(e.RowIndex).Cells(e.ColumnIndex).Value))
    End Sub

    Private Sub btn閉じる_Click(sender As Object, e As EventArgs) Handles btn閉じる.Click
        Me.Close()
    End Sub
End Class
