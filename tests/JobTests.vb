'One test per job of UpdateExe, run as its users run it (AppRun), read from what it leaves behind.
Public Class JobTests

    ''' <summary>
    ''' An exit counts only within Seconds and with code 0; Ends(App, 2) being False shows that the
    ''' window is still open.
    ''' </summary>
    Private Shared Function Ends(ByVal App As Process, Optional ByVal Seconds As Integer = 30) As Boolean
        Return App.WaitForExit(Seconds * 1000) AndAlso App.ExitCode = 0
    End Function

    <Fact>
    Public Sub UpdateFoundDownloadsAsksBacksUpClosesTheProgramAndEnds()
        Using r As New AppRun
            File.WriteAllText(Path.Combine(r.AppDir, "DemoSoft.exe"), "DemoSoft 2.0")
            Dim Demo = r.StartNative("DemoSoft")
            Dim App = r.Start()
            AppRun.Click("OK")
            Assert.True(Ends(App))
            Assert.Equal(File.ReadAllBytes(r.ServerIni), r.Bytes("UpdataFile.dat"))
            Assert.Equal(File.ReadAllBytes(r.ServerDir & "/soft/Nozhuname.dat"), r.Bytes("Nozhuname.dat"))
            Assert.Equal(File.ReadAllBytes(r.ServerDir & "/soft/DemoSoft.ini"), r.Bytes("DemoSoft.ini"))
            ' After a finished update, the old settings file carries today's date as UpDate1 in
            ' main2.
            Assert.Equal(Now.ToString("yyyy-MM-dd"), EditIniFile.ReadIni(r.OldIni, "main2", "UpDate1", ""))
            Assert.Equal(File.ReadAllBytes(r.ServerDir & "/soft/DemoSoft_Setup.exe"), r.Bytes("bak/UpDownFile.exe"))
            ' The backup holds the "DemoSoft 2.0" text written above, so it was copied before
            ' anything replaced it.
            Assert.Equal(r.Bytes("DemoSoft.exe"), r.Bytes("bak/DemoSoft.exe"))
            Assert.True(Demo.WaitForExit(5000))
        End Using
        Using r As New AppRun 'the connection breaks off mid-download: nothing is saved or offered
            Dim Port As Integer
            ' A second server runs the Python script on its own port, and the package link points
            ' there.
            r.Started.Add(AppRun.StartServer(r.ServerDir, Port, Path.Combine(AppRun.Root, "tests/ResetServer.py")))
            WindowStays(r, "http://127.0.0.1:" & Port & "/soft/DemoSoft_Setup.exe")
            Assert.False(File.Exists(Path.Combine(r.AppDir, "bak/UpDownFile.exe")))
        End Using
    End Sub

    <Fact>
    Public Sub NoUpdateWhenNotNewerSkippedOrForbiddenUnlessUpAuto()
        ' Each setting reads "file section key value", and s(0) picks the old or the server file;
        ' every case must end with code 0, having fetched UpdataFile.dat but no package.
        For Each Setting In {"server main SoftBanBen 2.0", "old main noUpBanBen 2.1", "old main NOupSoft 1"}
            Using r As New AppRun
                Dim s = Split(Setting)
                EditIniFile.WriteIni(If(s(0) = "old", r.OldIni, r.ServerIni), s(1), s(2), s(3))
                Assert.True(Ends(r.Start()), Setting)
                Assert.True(File.Exists(Path.Combine(r.AppDir, "UpdataFile.dat")), Setting)
                Assert.False(File.Exists(Path.Combine(r.AppDir, "bak/UpDownFile.exe")), Setting)
            End Using
        Next
        ' The same skipped version as above is still offered once upAuto=1 is in the server's
        ' main2: the OK window appears and the package is downloaded.
        Using r As New AppRun
            EditIniFile.WriteIni(r.OldIni, "main", "noUpBanBen", "2.1")
            EditIniFile.WriteIni(r.ServerIni, "main2", "upAuto", "1")
            r.Start()
            Assert.NotNull(AppRun.FindWindow("OK"))
            Assert.Equal(File.ReadAllBytes(r.ServerDir & "/soft/DemoSoft_Setup.exe"), r.Bytes("bak/UpDownFile.exe"))
        End Using
    End Sub

    <Fact>
    Public Sub SettingsErrorWithoutUpSeFUrlEndsAndDownloadsNothing()
        Using r As New AppRun
            ' With an empty upSeFUrl, the run ends cleanly before fetching UpdataFile.dat.
            EditIniFile.WriteIni(r.OldIni, "main", "upSeFUrl", "")
            Assert.True(Ends(r.Start()))
            Assert.False(File.Exists(Path.Combine(r.AppDir, "UpdataFile.dat")))
        End Using
    End Sub

    <Fact>
    Public Sub LinkWhoseHostDoesNotAnswerIsFetchedFromTheMirror()
        Using r As New AppRun
            ' Setting the server to the same version keeps any update from being offered, so the
            ' run ends without clicks.
            EditIniFile.WriteIni(r.ServerIni, "main", "SoftBanBen", "2.0")
            ' The local settings point upSeFUrl at a host that does not answer and name the test
            ' server as wwwName2; the test expects both files to come from that server.
            File.WriteAllText(Path.Combine(r.AppDir, "UpdataFile.dat"), "[main]" & vbCrLf & "upSeFUrl=http://www.update-server.example/UpdataFile.dat" _
                              & vbCrLf & "[main2]" & vbCrLf & "wwwName2=127.0.0.1:" & r.Port & vbCrLf)
            Assert.True(Ends(r.Start()))
            Assert.Equal(File.ReadAllBytes(r.ServerIni), r.Bytes("UpdataFile.dat"))
            Assert.Equal(File.ReadAllBytes(r.ServerDir & "/soft_js/UPSoftSe.dat"), r.Bytes("UPSoftSe.dat"))
        End Using
    End Sub

    <Fact>
    Public Sub RestoreCopiesTheBackupsBackClearsTheFlagAndStartsTheProgram()
        Using r As New AppRun
            EditIniFile.WriteIni(r.OldIni, "main", "HuanYuan", "1")
            EditIniFile.WriteIni(r.OldIni, "main", "SoftExeFileName2", "Second.exe")
            ' After restore this script becomes DemoSoft.exe in AppDir, so "started" appearing
            ' there shows the restored program was run.
            File.WriteAllText(Path.Combine(r.AppDir, "bak/DemoSoft.exe"), "#!/bin/sh" & vbLf & "touch ""$(dirname ""$0"")/started""" & vbLf)
            AppRun.Run("chmod", "+x " & Path.Combine(r.AppDir, "bak/DemoSoft.exe"))
            File.WriteAllText(Path.Combine(r.AppDir, "bak/Second.exe"), "Second 2.0")
            File.WriteAllText(Path.Combine(r.AppDir, "DemoSoft.exe"), "DemoSoft 2.1")
            File.WriteAllText(Path.Combine(r.AppDir, "Second.exe"), "Second 2.1")
            Dim App = r.Start()
            AppRun.Click("OK")
            ' Two OK message boxes must be clicked before the run ends.
            AppRun.Click("OK")
            Assert.True(Ends(App))
            Assert.Equal(r.Bytes("bak/DemoSoft.exe"), r.Bytes("DemoSoft.exe"))
            Assert.Equal(r.Bytes("bak/Second.exe"), r.Bytes("Second.exe"))
            ' HuanYuan is left empty rather than removed, since a missing key would give the
            ' default "x".
            Assert.Equal("", EditIniFile.ReadIni(r.OldIni, "main", "HuanYuan", "x"))
            ' The started program runs on its own after the updater ends, so the test waits for
            ' its file.
            Threading.Thread.Sleep(1000)
            Assert.True(File.Exists(Path.Combine(r.AppDir, "started")))
        End Using
    End Sub

    'the package can't be fetched (from Url, or a missing file): the update window stays
    Private Shared Function WindowStays(ByVal r As AppRun, Optional ByVal Url As String = Nothing) As Process
        ' If(Url, ...) falls back to Missing.exe, a file the server does not have.
        EditIniFile.WriteIni(r.ServerIni, "main", "upExeFUrl", If(Url, "http://127.0.0.1:" & r.Port & "/soft/Missing.exe"))
        WindowStays = r.Start()
        Assert.NotNull(AppRun.FindWindow("跳过此次更新"))
    End Function

    <Fact>
    Public Sub SkipThisVersionYesWritesNoUpBanBenAndEndsNoKeepsTheWindow()
        Using r As New AppRun
            Dim App = WindowStays(r)
            AppRun.Click("跳过此次更新")
            AppRun.Click("No")
            ' After No the run is still going two seconds later and noUpBanBen is not written.
            Assert.False(Ends(App, 2))
            Assert.Equal("", EditIniFile.ReadIni(r.OldIni, "main", "noUpBanBen", ""))
            AppRun.Click("跳过此次更新")
            AppRun.Click("Yes")
            Assert.True(Ends(App))
            Assert.Equal("2.1", EditIniFile.ReadIni(r.OldIni, "main", "noUpBanBen", ""))
        End Using
    End Sub

    <Fact>
    Public Sub CloseButtonAndCloseBoxAskYesEndsNoKeepsTheWindow()
        Using r As New AppRun
            Dim App = WindowStays(r)
            AppRun.Click("关  闭  更  新")
            AppRun.Click("No")
            Assert.False(Ends(App, 2))
            ' The close box sends WM_DELETE_WINDOW and gets the same Yes/No question as the close
            ' button.
            AppRun.CloseBox("升级更新")
            AppRun.Click("No")
            Assert.False(Ends(App, 2))
            AppRun.CloseBox("升级更新")
            AppRun.Click("Yes")
            Assert.True(Ends(App))
        End Using
    End Sub

    <Fact>
    Public Sub SecondInstanceEndsAtOnceAndFetchesNothing()
        ' Each AppRun has its own folder and server, yet the second run started while the first
        ' window is open ends within 10 seconds and fetches no settings.
        Using r As New AppRun, Second As New AppRun
            WindowStays(r)
            Assert.True(Ends(Second.Start(), 10))
            Assert.False(File.Exists(Path.Combine(Second.AppDir, "UpdataFile.dat")))
        End Using
    End Sub
End Class
