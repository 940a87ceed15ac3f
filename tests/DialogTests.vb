''' <summary>
''' Drives the program's dialogs end to end. Each test first calls OnDialog, whose timer waits until
''' the modal dialog of the given type is visible, runs the given actions on it and closes it. The
''' test then invokes the private handler that opens that dialog. Because the dialog is modal, that
''' invoke returns only after the timer has closed it, so the assertions that follow see what the
''' dialog applied. StartMain deletes the settings file first, so every test begins from the
''' first-start defaults.
''' </summary>
Public Class DialogTests
    <Fact>
    Public Sub FontColorDialogReadsAndSetsAKeyGroupThroughItsMenu()
        Using f As frmMelbemex = StartMain()
            Dim k As 五clsMelbemex = KBOX(f)
            Dim kbod As 五clsButtons = Field(k, "KBOD")
            ' Menu item 3 picks the key group and item 8 applies it; what is asserted below is
            ' what the dialog passed on through its menu.
            OnDialog(Of 四frmDlgBtnsFontColor)(Sub(d)
                                                    d.mnu.Items(3).PerformClick()
                                                    d.cmbFontSize.SelectedIndex = 4
                                                    d.lblSmpUP.BackColor = Color.Red
                                                    d.mnu.Items(8).PerformClick()
                                                End Sub)
            k.FontColorSetDlgShow(-1, -1)
            Dim n As String = "", idx As Integer, b As Boolean, ub, uf, db, df As Integer
            kbod.ooDlgColorFont_フォント名とサイズと色のデーターをください(n, idx, b, ub, uf, db, df)
            ' The red chosen for lblSmpUP comes back as &HFF, because a COLORREF is &H00BBGGRR.
            ' The same value must appear both in the group's own data and in the main object's
            ' KBODcurUB.
            Assert.Equal({4, &HFF, &HA00040, &HFF}, {idx, ub, uf, Field(k, "KBODcurUB")})
            Assert.Equal("あ", k.MelbemexMode)
        End Using
    End Sub

    <Fact>
    Public Sub UserKeyDialogChangesTheKeysOfItsTable()
        Using f As frmMelbemex = StartMain()
            Dim k As 五clsMelbemex = KBOX(f)
            ' Rows(1).Cells(0) ends up as the caption of key 11, and the ~ it contains becomes a
            ' line break once that key is typed.
            OnDialog(Of frmMelbemexEdit)(Sub(d)
                                              d.dgv.Rows(1).Cells(0).Value = "Hi~there"
                                              d.dgv.Rows(1).Cells(1).Value = ""
                                          End Sub)
            Invoke(k, "U1キー文字の設定_Click", Nothing, EventArgs.Empty)
            Dim kbod As 五clsButtons = Field(k, "KBOD")
            Assert.Equal({"U1", "Hi~there", "ー"}, {k.MelbemexMode, kbod.CellButtonText(11), kbod.CellButtonText(12)})
            ClickKey(k, 11)
            ' Typing key 11 turns Hi~there into Hi, CRLF, there.
            Assert.Equal("Hi" & vbCrLf & "there", CType(Field(k, "TBOX"), TextBox).Text)
        End Using
    End Sub

    <Fact>
    Public Sub ListFontDialogSetsTheDictionaryFontAndItIsKept()
        Using f As frmMelbemex = StartMain()
            OnDialog(Of frmDlgListFont)(Sub(d)
                                             d.nudFontSize.Value = 20
                                             d.chkBold.Checked = True
                                             d.btn設定.PerformClick()
                                         End Sub)
            Invoke(KBOX(f), "辞書のフォントの設定_Click", Nothing, EventArgs.Empty)
            ' The form is closed inside the Using so that it writes its settings before ShowMain
            ' reads them. Unlike StartMain, ShowMain keeps the settings file.
            f.Close()
        End Using
        Using f As frmMelbemex = ShowMain()
            Dim lst As ListBox = CType(Field(KBOX(f), "JISHO"), 五clsJisho).辞書ListBox
            ' Font.Size is a Single, so it is rounded to an integer before the comparison.
            Assert.Equal(20, CInt(lst.Font.Size))
            Assert.True(lst.Font.Bold)
        End Using
    End Sub

    <Fact>
    Public Sub AboutBoxShowsTheProgramsAttributes()
        Using f As frmMelbemex = StartMain()
            Dim shown As String = ""
            OnDialog(Of 四frmDlgAbout)(Sub(d)
                                            ' The three labels are read while the dialog is still
                                            ' open, because they are gone once OK closes it.
                                            shown = d.lblTitle.Text & "|" & d.lblVersion.Text & "|" & d.lblCopyright.Text
                                            d.btnOK.PerformClick()
                                        End Sub)
            Invoke(KBOX(f), "このアプリについて_DlgShow_Click", Nothing, EventArgs.Empty)
            Assert.Equal("Melbemex|バージョン 1.0.0.0|Copyright © Melbemex", shown)
        End Using
    End Sub

    <Fact>
    Public Sub WindowColourDialogGivesTheWindowThePickedColour()
        Using f As frmMelbemex = StartMain()
            Dim picked, sample As Color
            OnDialog(Of frmDlgBtnsFontColorEX)(Sub(d)
                                                    ' Part 0 is the grid. ClickPicker returns the pixel
                                                    ' the picker showed at the click, so the test does
                                                    ' not depend on how the picker computes the colour.
                                                    picked = ClickPicker(d, 0)
                                                    sample = d.lblSmpUP.BackColor
                                                    d.btnUpDNに設定.PerformClick()
                                                End Sub)
            Invoke(KBOX(f), "ウインドウの色の設定_Click", Nothing, EventArgs.Empty)
            ' The colours are compared as ARGB values, because Color equality also compares names
            ' and a named colour would not equal the same value read from a pixel.
            Assert.Equal({picked.ToArgb, picked.ToArgb}, {sample.ToArgb, f.BackColor.ToArgb})
        End Using
    End Sub

    <Fact>
    Public Sub RightClickOnAnEditKeyColoursThatKeyAloneUntilItGoesBack()
        Using f As frmMelbemex = StartMain()
            Dim kedt As 五clsButtons = Field(KBOX(f), "KEDT")
            ' Reads the UB colour of edit key i in row 0. A key without a colour of its own gives
            ' -1 here.
            Dim colours As Func(Of Integer, Integer) = Function(i)
                                                           Dim ub, uf, db, df As Integer
                                                           kedt.CellColorExGetSet(0, i, ub, uf, db, df, False)
                                                           Return ub
                                                       End Function
            Dim title As String = "", picked As Color, setTo() As Integer = {}
            OnDialog(Of frmDlgBtnsFontColorEX)(Sub(d)
                                                    title = d.Text
                                                    picked = ClickPicker(d, 2)
                                                    d.btnUpDNに設定.PerformClick()
                                                    ' Captured between the two buttons: setting gives
                                                    ' key 2 the picked colour, while key 3, which was
                                                    ' not clicked, stays at -1.
                                                    setTo = {colours(2), colours(3)}
                                                    d.btn標準に戻す.PerformClick()
                                                End Sub)
            ' A right-button mouse-up 2 px inside the top-left corner of key 2 opens the per-key
            ' colour dialog for that key alone.
            Invoke(kedt.ControlBase, "OnMouseUp", New MouseEventArgs(MouseButtons.Right, 1, kedt.CellLeftByIndex(2) + 2, kedt.CellTopByIndex(2) + 2, 0))
            Assert.Equal("セルボタンの色を個別に設定", title)
            ' ToOle turns the picked colour into the same BGR integer that the key stores.
            Assert.Equal({ColorTranslator.ToOle(picked), -1}, setTo)
            Assert.Equal(-1, colours(2))
        End Using
    End Sub
End Class
