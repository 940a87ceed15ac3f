''' <summary>
''' Looks up dictionary words from the reading typed with the main keys, and edits entries in a
''' fresh copy of the か dictionary. The edits are saved with a backup, and a new dictionary object
''' then reads them back from the folder. A shell script placed first on PATH records which file the
''' help command asks the system to open.
''' </summary>
Public Class DictionaryTests
    Private Shared Function Words(ByVal lst As ListBox) As String()
        Return lst.Items.Cast(Of Object).Select(Function(o) CStr(o)).ToArray
    End Function

    <Fact>
    Public Sub MainKeysLookUpTheWordsOfTheReading()
        ' The reading grows key by key: key 11 lists four words, and key 2 then narrows the list
        ' to the five words shown.
        Using f As frmMelbemex = StartMain()
            Dim k As 五clsMelbemex = KBOX(f)
            Dim lst As ListBox = CType(Field(k, "JISHO"), 五clsJisho).辞書ListBox
            ClickKey(k, 11)
            Assert.Equal({"蚊", "課", "科", "可"}, Words(lst))
            ClickKey(k, 2)
            Assert.Equal({"会", "回", "貝", "階", "海"}, Words(lst))
            Invoke(Field(k, "JISHO"), "zmJiList_MouseUp", MouseButtons.Right)
            lst.SelectedIndex = 1
            ' With index 1 selected, the left mouse-up enters 回 into TBOX after a line break.
            Invoke(Field(k, "JISHO"), "zmJiList_MouseUp", MouseButtons.Left)
            Assert.Equal(vbCrLf & "回", CType(Field(k, "TBOX"), TextBox).Text)
            CType(Field(k, "JISHO"), 五clsJisho).aaKCHG_Click_After()
            ClickKey(k, 6)
            ' After aaKCHG_Click_After, key 6 no longer fills the reading box, which stays empty.
            Assert.Equal("", CType(Field(Field(k, "JISHO"), "mJiText"), TextBox).Text)
        End Using
    End Sub

    ''' <summary>
    ''' A new folder holding a copy of the か dictionary.
    ''' </summary>
    Private Shared Function JishoFolder() As String
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath, "melbemex-jisho")
        ' Deleting and recreating the folder clears backups left by earlier runs, so Assert.Single
        ' below counts only this run's backup.
        If IO.Directory.Exists(folder) Then IO.Directory.Delete(folder, True)
        IO.Directory.CreateDirectory(folder)
        IO.File.Copy(IO.Path.Combine(ⅩAppフォルダ名(), "JishoTexts", "標準-か.txt"), IO.Path.Combine(folder, "標準-か.txt"))
        Return folder
    End Function

    <Fact>
    Public Sub EditedEntryIsSavedWithABackupAndFoundAfterAReload()
        Dim folder As String = JishoFolder()

        Using f As frmMelbemex = StartMain()
            Dim jisho As 五clsJisho = Field(KBOX(f), "JISHO")
            jisho.JishoFileFolder = folder
            jisho.JishoModeCange(False, False)
            CType(Field(jisho, "mJiText"), TextBox).Text = "かい"
            Dim lst As ListBox = jisho.辞書ListBox
            Dim edit As TextBox = Field(jisho, "mJiEditText")
            ' Index 5 is the slot after the five words, and button 0 adds 下 there. Button 1 with
            ' index 1 and 回 takes 回 out. The saved line is therefore かい,会,貝,階,海,下,.
            lst.SelectedIndex = 5
            edit.Text = "下"
            Invoke(jisho, "mJiEditbtns_Click", 0)
            lst.SelectedIndex = 1
            edit.Text = "回"
            Invoke(jisho, "mJiEditbtns_Click", 1)
            jisho.SaveAllChangedFile()
        End Using

        Assert.Contains("かい,会,貝,階,海,下," & vbCrLf, IO.File.ReadAllText(IO.Path.Combine(folder, "標準-か.txt")))
        ' Saving also writes exactly one backup copy, whose name starts with z-標準-か-.
        Assert.Single(IO.Directory.GetFiles(folder, "z-標準-か-*.txt"))
        Using p As New Panel
            ' A new 五clsJisho placed on a bare Panel, with ReadMode set, has to find the edit in
            ' the file rather than in the first object's memory.
            Dim jisho As New 五clsJisho
            jisho.Make(p)
            jisho.JishoFileFolder = folder
            jisho.ReadMode = True
            CType(Field(jisho, "mJiText"), TextBox).Text = "かい"
            Assert.Equal({"会", "貝", "階", "海", "下"}, Words(jisho.辞書ListBox))
        End Using
    End Sub

    <Fact>
    Public Sub AnEntryMovedBySortingIsFoundByTheNextEdit()
        Dim folder As String = JishoFolder()
        Using f As frmMelbemex = StartMain()
            Dim jisho As 五clsJisho = Field(KBOX(f), "JISHO")
            jisho.JishoFileFolder = folder
            jisho.JishoModeCange(False, False)
            ' Each pair is added in the slot after the last word and saved at once. The two かがく
            ' entries must end up on one line, even after saving has moved that line.
            For Each kv In {("かかと", "踵"), ("かがく", "科学"), ("かがく", "化学")}
                CType(Field(jisho, "mJiText"), TextBox).Text = kv.Item1
                jisho.辞書ListBox.SelectedIndex = jisho.辞書ListBox.Items.Count - 1
                CType(Field(jisho, "mJiEditText"), TextBox).Text = kv.Item2
                Invoke(jisho, "mJiEditbtns_Click", 0)
                jisho.SaveAllChangedFile()
            Next
        End Using
        Dim lines() As String = IO.File.ReadAllLines(IO.Path.Combine(folder, "標準-か.txt"))
        Assert.Equal({"かがく,科学,化学,"}, lines.Where(Function(l) l.StartsWith("かがく,")))
    End Sub

    <Fact>
    Public Sub MainHelpGoesToTheSystemsHandler()
        Dim bin As String = IO.Path.Combine(IO.Path.GetTempPath, "melbemex-open")
        Dim opened As String = IO.Path.Combine(bin, "opened")
        IO.Directory.CreateDirectory(bin)
        If IO.File.Exists(opened) Then IO.File.Delete(opened)
        ' The script writes its first argument into the file opened, so the path handed to
        ' xdg-open can be checked.
        IO.File.WriteAllText(IO.Path.Combine(bin, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$1"" > '" & opened & "'" & vbLf)
        Process.Start("chmod", "+x " & IO.Path.Combine(bin, "xdg-open")).WaitForExit()
        Environment.SetEnvironmentVariable("PATH", bin & ":" & Environment.GetEnvironmentVariable("PATH"))

        Using f As frmMelbemex = StartMain()
            Invoke(KBOX(f), "メインヘルプHTML_Click", Nothing, EventArgs.Empty)
        End Using
        ' Opening runs in another process, so the test polls for up to 50 × 100 ms, that is 5 s.
        For i As Integer = 1 To 50
            If IO.File.Exists(opened) Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.Equal(IO.Path.Combine(ⅩAppフォルダ名(), "ヘルプファイル", "MelbemexHelp.html"), IO.File.ReadAllText(opened).Trim)
    End Sub
End Class
