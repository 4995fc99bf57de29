''' <summary>
''' The installer's jobs, run as Program.Main joins them: setup.lst beside the program, loaded by
''' LoadSetupInfo, then the setup screen answered by its own buttons, on temporary folders.
''' </summary>
Public Class SetupTests
    Implements IDisposable

    ''' <summary>
    ''' Random ids, names and folders keep each test apart from other runs and from real registry
    ''' entries, so that Dispose removes only what the test made.
    ''' </summary>
    Private ReadOnly qId As String = "tst." & Guid.NewGuid().ToString("N")
    Private ReadOnly qApp As String = "Tst" & Guid.NewGuid().ToString("N").Substring(0, 8)
    Private ReadOnly qSrc As String = "src" & Guid.NewGuid().ToString("N")
    Private ReadOnly qTmp As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N"))
    Private ReadOnly qLst As String = FileHelper.q_AppPth(True) & Program.SetupListFile
    Private ReadOnly qSrcPth As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, qSrc)

    Public Sub New()
        ' The source folder beside the program: a file, a listed sub-folder and an unlisted one.
        IO.Directory.CreateDirectory(IO.Path.Combine(qSrcPth, "data"))
        ' docs is the sub-folder that setup.lst does not list, so an install must leave it out.
        IO.Directory.CreateDirectory(IO.Path.Combine(qSrcPth, "docs"))
        IO.File.WriteAllText(IO.Path.Combine(qSrcPth, "App.exe"), "new")
        IO.File.WriteAllText(IO.Path.Combine(qSrcPth, "data", "d.txt"), "d")
        IO.File.WriteAllText(IO.Path.Combine(qSrcPth, "docs", "x.txt"), "x")
        ' Pointing XDG_DESKTOP_DIR into the temporary folder makes the desktop shortcut land where
        ' the install test can read it and where Dispose removes it.
        IO.Directory.CreateDirectory(Folder("desktop"))
        Environment.SetEnvironmentVariable("XDG_DESKTOP_DIR", Folder("desktop"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        IO.Directory.Delete(qSrcPth, True)
        IO.Directory.Delete(qTmp, True)
        IO.File.Delete(qLst)
        For Each q As String In {qApp, qApp & "アンインストール"}
            IO.File.Delete(Environment.GetFolderPath(Environment.SpecialFolder.StartMenu) & "\" & q & ".lnk")
        Next
        ' DeleteSetting throws when there is nothing to delete, so it runs only when a value was
        ' stored. GetSetting gives "" when the value is missing.
        If GetSetting(qId, "zzz", "app") <> "" Then DeleteSetting(qId)
    End Sub

    Private Function Folder(q As String) As String
        Return IO.Path.Combine(qTmp, q)
    End Function

    ' Writes setup.lst in Shift_JIS, each value as "# value #".
    Private Sub WriteLst(q() As String)
        IO.File.WriteAllLines(qLst, q.Select(Function(x) "# " & x & " #"), Text.Encoding.GetEncoding("shift_jis"))
    End Sub

    ' Writes setup.lst with "data" as the first sub-folder, and loads it.
    Private Sub Load(qKnd As String, qFol As String)
        ' The fifteen values are the kind, id, name, source folder, target folder and exe, then
        ' nine sub-folders: "data" first and "-" in the other eight.
        WriteLst({qKnd, qId, qApp, qSrc, qFol, "App.exe", "data", "-", "-", "-", "-", "-", "-", "-", "-"})
        Assert.True(SetupFileStore.LoadSetupInfo(0, ""))
    End Sub

    ' Shows the setup screen as Program.Main does, while the driver answers it.
    Private Shared Sub Show(drv As DialogDriver)
        ' WaitCursor makes the driver hold back until the form's Shown handler sets the cursor
        ' back. Left 0 at the end shows that every queued answer was used.
        Using drv
            Using frm As New SetupForm
                frm.Cursor = Cursors.WaitCursor
                frm.ShowDialog()
            End Using
            Assert.Equal(0, drv.Left)
        End Using
    End Sub

    ' Presses the decide button and OK on the dialog that ends the job; returns that dialog's title.
    Private Shared Function Decide() As String
        ' The decide click opens its dialogs modally inside the SetupForm step. The driver can
        ' still answer them, because it posts each step instead of running it in its own handler.
        Dim qTtl As String = ""
        Show(New DialogDriver().On(Of SetupForm)(Sub(f) f.BtnEnt1.PerformClick()) _
            .On(Of MessageForm)(Sub(m)
                                    qTtl = m.Text
                                    m.OkButton.PerformClick()
                                End Sub))
        Return qTtl
    End Function

    <Fact>
    Public Sub StartReadsTheFifteenValuesOfSetupLst()
        Dim q() As String = {"i", "app.id", "アプリ名", "src", "C:\アプリ", "App.exe", "s1", "s2", "s3", "s4", "s5", "s6", "s7", "s8", "-"}
        WriteLst(q)
        Assert.True(SetupFileStore.LoadSetupInfo(0, ""))
        With SetupFileStore.CurrentSetup
            ' The fifteen lines come back in file order, in these fields.
            Assert.Equal(q, { .Kind, .qAppId, .qAppNme, .qFolOrg, .CopyFolder, .ExeFile, .qFolSub1, .qFolSub2,
                          .qFolSub3, .qFolSub4, .qFolSub5, .qFolSub6, .qFolSub7, .qFolSub8, .qFolSub9})
        End With
        ' Without setup.lst, loading fails.
        IO.File.Delete(qLst)
        Assert.False(SetupFileStore.LoadSetupInfo(0, ""))
    End Sub

    <Fact>
    Public Sub StartFailsWithTheErrorOnAShortSetupLst()
        Dim nErr As Integer
        Dim qErr As String = ""
        ' Three values instead of fifteen: loading is expected to fail and to fill both the error
        ' number and its text.
        WriteLst({"i", "id", "name"})
        Assert.False(SetupFileStore.LoadSetupInfo(nErr, qErr))
        Assert.NotEqual(0, nErr)
        Assert.NotEqual("", qErr)
    End Sub

    <Fact>
    Public Sub InstallCopiesTheFilesAndWritesTheLinksListAndRegistry()
        Dim qFol As String = Folder("inst")
        Load("i", qFol)
        Assert.Equal("■ インストール成功 ■", Decide())
        ' A successful install is expected to copy the exe and the listed "data" folder but not
        ' "docs". It writes the list file in the target folder with "-", id, name and folder,
        ' stores the folder under section "zzz", and writes a desktop shortcut whose TargetPath is
        ' the exe.
        Assert.Equal("new", IO.File.ReadAllText(IO.Path.Combine(qFol, "App.exe")))
        Assert.True(IO.File.Exists(IO.Path.Combine(qFol, "data", "d.txt")))
        Assert.False(IO.Directory.Exists(IO.Path.Combine(qFol, "docs")))
        Assert.Equal({"-", qId, qApp, qFol},
                     IO.File.ReadAllLines(IO.Path.Combine(qFol, Program.SetuuListFile), Text.Encoding.GetEncoding("shift_jis")))
        Assert.Equal(qFol, GetSetting(qId, "zzz", "app"))
        Assert.Contains("TargetPath=" & qFol & "\App.exe", IO.File.ReadAllLines(Folder("desktop/" & qApp & ".lnk")))
    End Sub

    <Fact>
    Public Sub UpdateCopiesOnlyIntoAFolderThatHoldsTheExe()
        Dim qFol As String = Folder("upd")
        IO.Directory.CreateDirectory(qFol)
        Load("u", qFol)
        ' The folder exists but holds no App.exe, so the update is expected to fail with error -1
        ' and copy nothing.
        Assert.Equal("■ 更新エラー ■", Decide())
        ' o0MsbT keeps the last dialog's settings after the dialog closes, so its message can
        ' still be checked.
        Assert.Contains("（-1）", o0MsbT.qMsg)
        Assert.False(IO.File.Exists(IO.Path.Combine(qFol, "App.exe")))

        ' Once an old App.exe is there, the same update succeeds and overwrites it with the new
        ' one.
        IO.File.WriteAllText(IO.Path.Combine(qFol, "App.exe"), "old")
        Assert.Equal("■ 更新成功 ■", Decide())
        Assert.Equal("new", IO.File.ReadAllText(IO.Path.Combine(qFol, "App.exe")))
        Assert.True(IO.File.Exists(IO.Path.Combine(qFol, "data", "d.txt")))
    End Sub

    <Fact>
    Public Sub InstallIntoAFolderThatCannotBeMadeAsksToRetryThenFails()
        Dim qFol As String = Folder("blocked")
        ' A file in the folder's place makes creating the folder fail. No declines the retry, so
        ' the job ends in the install error dialog, with no list file and no registry value.
        IO.File.WriteAllText(qFol, "a file in the folder's place")
        Load("i", qFol)
        Dim qAsk As String = ""
        Dim qTtl As String = ""
        Show(New DialogDriver().On(Of SetupForm)(Sub(f) f.BtnEnt1.PerformClick()) _
            .On(Of MessageForm)(Sub(m)
                                    qAsk = m.Text
                                    m.BtnNon1.PerformClick()
                                End Sub) _
            .On(Of MessageForm)(Sub(m)
                                    qTtl = m.Text
                                    m.OkButton.PerformClick()
                                End Sub))
        Assert.Equal("■ ファイルエラー ■", qAsk)
        Assert.Equal("■ インストールエラー ■", qTtl)
        Assert.False(IO.File.Exists(IO.Path.Combine(qFol, Program.SetuuListFile)))
        Assert.Equal("", GetSetting(qId, "zzz", "app"))
    End Sub

    <Fact>
    Public Sub FolderCheckShowsTheKeptFolderAndYesPutsSetupLstsBack()
        Dim qFol As String = Folder("inst")
        ' A folder already kept in the registry is expected to be shown on opening, along with a
        ' question. Yes then puts setup.lst's folder back. The step reads the setup form from
        ' inside the dialog step because the dialog is modal over that form.
        SaveSetting(qId, "zzz", "app", Folder("kept"))
        Load("i", qFol)
        Dim qShown As String = ""
        Dim qAfter As String = ""
        Show(New DialogDriver().On(Of MessageForm)(Sub(m)
                                                       qShown = Application.OpenForms.OfType(Of SetupForm)().Single().TxtFol1.Text
                                                       m.BtnYes1.PerformClick()
                                                   End Sub) _
            .On(Of SetupForm)(Sub(f)
                                  qAfter = f.TxtFol1.Text
                                  f.BtnEsc1.PerformClick()
                              End Sub))
        Assert.Equal(Folder("kept"), qShown)
        Assert.Equal(qFol, qAfter)
    End Sub

    <Fact>
    Public Sub ChangeFolderUnlocksTheFolderOnlyAfterThreeYes()
        Load("i", Folder("inst"))
        Dim bRo As Boolean
        ' The questions run modally inside the click, so ReadOnly is read only after they are all
        ' answered.
        Dim chg As Action(Of SetupForm) = Sub(f)
                                              f.BtnChg1.PerformClick()
                                              bRo = f.TxtFol1.ReadOnly
                                              f.BtnEsc1.PerformClick()
                                          End Sub
        Dim yes As Action(Of MessageForm) = Sub(m) m.BtnYes1.PerformClick()
        ' Three Yes answers and then OK unlock the folder box. A No at the first question leaves
        ' it read-only.
        Show(New DialogDriver().On(chg).On(yes).On(yes).On(yes).On(Of MessageForm)(Sub(m) m.OkButton.PerformClick()))
        Assert.False(bRo)
        Show(New DialogDriver().On(chg).On(Of MessageForm)(Sub(m) m.BtnNon1.PerformClick()))
        Assert.True(bRo)
    End Sub

End Class
