''' <summary>
''' Exercises the main form through its private handlers: the startup layout, typing with the main
''' keys, the kanji index, DEL and BS, resizing, and drag-and-drop. It also checks settings that
''' survive a restart. The settings file is deleted by StartMain and kept by ShowMain, so a test
''' that closes one form and opens another sees what the first one saved. Handlers are called by
''' reflection with the arguments the button groups would report.
''' </summary>
Public Class MainTests
    <Fact>
    Public Sub StartsLaidOutInDictionaryMode()
        Using f As frmMelbemex = StartMain()
            Dim k As 五clsMelbemex = KBOX(f)
            Assert.Equal("辞書", k.MelbemexMode)
            Assert.True(CType(Field(k, "KCHG"), 五clsButtons).ButtonPushUpDown(1))
            Assert.EndsWith("( .NET Framework  VB )", f.Text)
            Assert.True(CType(Field(k, "KBOD"), 五clsButtons).Width > 300)
        End Using
    End Sub

    <Fact>
    Public Sub MainKeysTypeTheirCaptionAndRightClickBreaksTheLine()
        Using f As frmMelbemex = StartMain()
            Dim k As 五clsMelbemex = KBOX(f)
            Dim tbox As TextBox = Field(k, "TBOX")
            ' Pushes mode button 2 and raises a state change to ア. Key 12 then types き, the CRLF
            ' reported on key 0 breaks the line, and key 1 types あ.
            CType(Field(k, "KCHG"), 五clsButtons).ButtonPushUpDown(2) = True
            Invoke(k, "KCHG_StaticStateChanged", 3, "ア", False, False)
            ClickKey(k, 12)
            Invoke(k, "KBOD_BtnClick", 0, vbCrLf)
            ClickKey(k, 1)
            Assert.Equal("き" & vbCrLf & "あ", tbox.Text)
        End Using
    End Sub

    <Fact>
    Public Sub KanjiIndexOpensTheListOfEachReadingKey()
        Using f As frmMelbemex = StartMain()
            Dim k As 五clsMelbemex = KBOX(f)
            Dim kbod As 五clsButtons = Field(k, "KBOD")
            ' Button 7 enters the kanji index. Each reading key opens a list whose mode name is
            ' kana plus digit, for example key 13 opens カ2. Cell 1 shows the first character of
            ' that list, and key 99 goes back to 漢.
            CType(Field(k, "KCHG"), 五clsButtons).ButtonPushUpDown(7) = True
            For Each kv In {(11, "カ0"), (12, "カ1"), (13, "カ2"), (28, "シ2"), (30, "シ4")}
                ClickKey(k, kv.Item1)
                Assert.Equal(kv.Item2, k.MelbemexMode)
                Assert.Equal(Left(TextKanji2Byte(kv.Item2), 1), kbod.CellButtonText(1))
                Assert.Equal("+", kbod.CellButtonText(100))
                ClickKey(k, 99)
                Assert.Equal("漢", k.MelbemexMode)
            Next
            ClickKey(k, 13)
            ClickKey(k, 2)
            ' Key 2 inside list カ2 types the second character of TextKanji2Byte("カ2").
            Assert.Equal(Mid(TextKanji2Byte("カ2"), 2, 1), CType(Field(k, "TBOX"), TextBox).Text)
            ClickKey(k, 100)
            ' Two clicks on key 100, whose caption is +, leave the index, back to あ with mode
            ' button 2 pushed.
            ClickKey(k, 100)
            Assert.Equal("あ", k.MelbemexMode)
            Assert.True(CType(Field(k, "KCHG"), 五clsButtons).ButtonPushUpDown(2))
        End Using
    End Sub

    <Fact>
    Public Sub SettingsComeBackOnTheNextStart()
        Dim f As frmMelbemex = StartMain()
        Dim k As 五clsMelbemex = KBOX(f)
        f.SetBounds(40, 30, 700, 640)
        ' &HFF00 read as &H00BBGGRR is full green, which is why the text box reads back as
        ' Color.Lime after the restart.
        Invoke(k, "ooDlgFontColor_設定メニューがクリックされました", False, "●メインボタンに設定", "", 4, False, &HFF, 1, 2, 3)
        Invoke(k, "ooDlgFontColor_設定メニューがクリックされました", False, "●テキストボックスに設定", "", 2, False, &HFF00, 0, &HFFFF40, 0)
        ' The form is closed without a Using so that it saves its settings. ShowMain then starts
        ' from that file.
        f.Close()

        Using f2 As frmMelbemex = ShowMain()
            Dim k2 As 五clsMelbemex = KBOX(f2)
            Assert.Equal(New Rectangle(40, 30, 700, 640), f2.Bounds)
            Assert.Equal(&HFF00, Field(k2, "mTBOXSTDc背"))
            Assert.Equal(Color.Lime.ToArgb, CType(Field(k2, "TBOX"), TextBox).BackColor.ToArgb)
            Assert.Equal(&HFF, Field(k2, "KBODcurUB"))
        End Using
    End Sub

    <Fact>
    Public Sub SettingsFileIsWrittenAgainAfterAChangeAndLeavesABoxWithNoValue()
        Dim folder As String = IO.Path.GetTempPath
        Dim file As String = IO.Path.Combine(folder, "melbemex-ini.AppIni")
        If IO.File.Exists(file) Then IO.File.Delete(file)
        Dim fm As New Form With {.Name = "frmTest"}
        Dim saved As New CheckBox With {.Name = "chkSaved"}, unsaved As New CheckBox With {.Name = "chkUnsaved", .Checked = True}
        Dim ini As New 五clsAppINI
        ini.SetIniFileName(folder, "melbemex-ini")
        ' A first argument of 1 stores the value and 0 loads it back. The second save must rewrite
        ' the file even though it already exists.
        ini.OpenSaveString(1, "k", fm, "1")
        ini.IniFileSaveDo()
        ini.OpenSaveString(1, "k", fm, "2")
        ini.OpenSaveMain(1, "m", fm, 0, saved, 五clsAppINI.cAppIniValue)
        ini.IniFileSaveDo()

        Dim ini2 As New 五clsAppINI, s As String = ""
        ini2.SetIniFileName(folder, "melbemex-ini")
        ini2.OpenSaveString(0, "k", fm, s)
        ' Only chkSaved was stored, so loading into chkUnsaved finds no value for it and leaves
        ' Checked at True.
        ini2.OpenSaveMain(0, "m", fm, 0, unsaved, 五clsAppINI.cAppIniValue)
        Assert.Equal("2", s)
        Assert.True(unsaved.Checked)
        fm.Dispose()
    End Sub

    <Fact>
    Public Sub DelAndBsDeleteAroundTheCaretALineBreakAsOne()
        Using f As frmMelbemex = StartMain()
            Dim k As 五clsMelbemex = KBOX(f)
            Dim tbox As TextBox = Field(k, "TBOX")
            tbox.Text = "あいう" & vbCrLf & "か" & vbCrLf & "さ"
            ' Offset 3 is just before the first CRLF. DEL removes CR and LF together, giving あいうか
            ' CRLF さ.
            tbox.Select(3, 0)
            Invoke(k, "KEDT_BtnClick", 11, "DEL")
            Assert.Equal("あいうか" & vbCrLf & "さ", tbox.Text)
            ' Offset 6 is after the remaining CRLF (か at 3, CR at 4, LF at 5). The first BS
            ' removes the CRLF and the second removes か.
            tbox.Select(6, 0)
            Invoke(k, "KEDT_BtnClick", 10, "BS")
            Invoke(k, "KEDT_BtnClick", 10, "BS")
            Assert.Equal("あいうさ", tbox.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ResizingAndTheSplitterLayTheGroupsOutAgain()
        Using f As frmMelbemex = StartMain()
            Dim k As 五clsMelbemex = KBOX(f)
            Dim sprt As SplitContainer = Field(k, "SPRT")
            Dim kbod As 五clsButtons = Field(k, "KBOD")
            Dim fills As Action = Sub()
                                      ' The key group must reach to within 12 px of Panel2's right
                                      ' and bottom edges.
                                      Assert.InRange(sprt.Panel2.ClientSize.Width - (kbod.Left + kbod.Width), 0, 12)
                                      Assert.InRange(sprt.Panel2.ClientSize.Height - (kbod.Top + kbod.Height), 0, 12)
                                  End Sub
            f.Size = New Size(f.Width + 200, f.Height + 100)
            ' Setting Size in code does not raise ResizeEnd, so the handler is invoked directly.
            ' The splitter change below re-lays out without any extra call.
            Invoke(f, "OnResizeEnd", EventArgs.Empty)
            fills()
            sprt.SplitterDistance += 80
            fills()
            Assert.Equal(sprt.Panel1.ClientSize.Height, CType(Field(k, "TBOX"), TextBox).Height)
        End Using
    End Sub

    <Fact>
    Public Sub TextDroppedOnTheTextBoxGoesInAtTheCaretCutTo1000()
        Using f As frmMelbemex = StartMain()
            Dim tbox As TextBox = Field(KBOX(f), "TBOX")
            tbox.Text = "ab"
            tbox.Select(1, 0)
            Dim drop = Function(data As DataObject)
                           ' OnDragOver sets the effect, and OnDragDrop then receives the same
                           ' arguments. The lambda returns the effect that was decided.
                           Dim e As New DragEventArgs(data, 0, 0, 0, DragDropEffects.All, DragDropEffects.None)
                           Invoke(tbox, "OnDragOver", e)
                           Invoke(tbox, "OnDragDrop", e)
                           Return e.Effect
                       End Function
            ' A bitmap is refused: the effect stays None and the text is unchanged.
            Assert.Equal(DragDropEffects.None, drop(New DataObject(DataFormats.Bitmap, New Bitmap(1, 1))))
            Assert.Equal("ab", tbox.Text)
            Assert.Equal(DragDropEffects.Copy, drop(New DataObject(DataFormats.UnicodeText, New String("x"c, 1200))))
            ' The 1200 characters are cut to 1000 and inserted at the caret, between a and b.
            Assert.Equal("a" & New String("x"c, 1000) & "b", tbox.Text)
        End Using
    End Sub
End Class
