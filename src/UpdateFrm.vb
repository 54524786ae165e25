Imports System.Net
Imports System.IO
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO
Imports System.Array
Imports System.Runtime.InteropServices
Imports System.Security.Principal
Imports System.Security
Imports Microsoft.Win32

''' <summary>
''' Works as an updater for up to three companion executables. On load it either restores backed-up
''' executables or downloads a remote configuration and compares its SoftBanBen against the local
''' OldUpdataFile.dat; when the remote version is newer, it downloads an installer, backs up and
''' kills the running programs, and launches the installer. DownFile is the shared download routine:
''' it returns percent complete, and callers treat 100 or more as success. Fields such as Exe1Path,
''' Exe1BckPath and OleExeBak are filled in Update_Load and reused by Timer2_Tick and the buttons,
''' while OkExit decides whether closing goes straight through or asks first.
''' </summary>
Public Class UpdateFrm
    ''' <summary>
    ''' Compared with Application.StartupPath in Update_Load: from this folder the form is shown,
    ''' and from any other folder it is hidden and IsRelease is set.
    ''' </summary>
    Public Const PathOK = "E:\VS\UpdateExe\UpdateExe\bin\Debug" '本文件自己的路径
    Dim AppPath As String '当前路径
    ''' <summary>
    ''' Appended directly to AppPath with no separator, so an empty value puts the backup copies and
    ''' UpDownFile.exe in the application folder itself.
    ''' </summary>
    Dim OleExeBak As String '生成的备份文件夹名称，空空表示没有创建过备份
    Dim oldUPPath, UpBanBen, SoftExeFileName, SoftExeFileName2, SoftExeFileName3, Exe1Path, Exe1BckPath, SoftTitle, SaveUPExeFPath As String
    ''' <summary>
    ''' When True, FormClosing lets the close proceed without asking; Timer1_Tick and the exit paths
    ''' set it before closing.
    ''' </summary>
    Dim OkExit As Boolean

    ''' <summary>
    ''' With start True the count must exceed 1, because the running process itself is included; for
    ''' example, two copies of this program give 2 &gt; 1, so True. A failed lookup counts as 0
    ''' processes.
    ''' </summary>
    Private Function PrevInstance(ByVal sProName As String, Optional ByVal start As Boolean = False) As Boolean
        Dim num As Integer
        Try
            num = Process.GetProcessesByName(sProName).Length
        Catch ex As Exception
            num = 0
        End Try
        If start Then
            PrevInstance = num > 1
        Else
            PrevInstance = num > 0
        End If
    End Function

    Private Sub Update_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim iniPath, upAutoUrl, NozhuUrl, DFName1, DFname2, DFname3, DFurl1, DFurl2, DFurl3 As String
        Dim DownFileSize, HuanYuan, noUpBanBen, NOupSoft, upAuto, oldBanBen As String

        ' A second instance of this updater quits immediately, with OkExit set so no confirmation
        ' box appears.
        If PrevInstance(System.IO.Path.GetFileNameWithoutExtension(Application.ExecutablePath), True) Then
            OkExit = True
            ExitSubYes()
            Exit Sub
        End If

        '【程序开始】

        If Application.StartupPath = PathOK Then
            Me.Visible = True
            Me.Opacity = 100

        Else
            IsRelease = True
            Me.WindowState = FormWindowState.Minimized
            Me.Opacity = 0
            Left = -1000

        End If

        ' Only in release mode are runtime errors ignored for the rest of this handler; in the
        ' shown-form case, exceptions still surface.
        If IsRelease Then
            On Error Resume Next
        End If

        AppPath = Application.StartupPath
        oldUPPath = AppPath & "\OldUpdataFile.dat"
        If IO.File.Exists(oldUPPath) = False Then
            Label1.Text = "老配置文件不存在"
        End If

        HuanYuan = EditIniFile.ReadIni(oldUPPath, "main", "HuanYuan", "")
        ' HuanYuan = "1" requests a restore instead of an update; the paths built here are the
        ' ones Timer2_Tick copies between.
        If HuanYuan = "1" Then
            OleExeBak = EditIniFile.ReadIni(oldUPPath, "main", "OleExeBak", "")
            SoftExeFileName = EditIniFile.ReadIni(oldUPPath, "main", "SoftExeFileName", "")
            SoftExeFileName2 = EditIniFile.ReadIni(oldUPPath, "main", "SoftExeFileName2", "")
            SoftExeFileName3 = EditIniFile.ReadIni(oldUPPath, "main", "SoftExeFileName3", "")
            Exe1Path = AppPath & "\" & SoftExeFileName
            Exe1BckPath = AppPath & OleExeBak & "\" & SoftExeFileName
            Timer2.Enabled = True
            Exit Sub
        End If



        ' With no network, the updater always leaves through Timer1, whatever the ping returns;
        ' the ping only changes the label.
        If My.Computer.Network.IsAvailable = False Then
            If My.Computer.Network.Ping("www.baidu.com", 8000) = False Then '尝试联网测试
                Label1.Text = "网络没有连接"

            End If
            Timer1.Enabled = True
            Exit Sub
        End If

        '============================================================================================================================
        '【分析配置文件，获取关键值】

        Dim DDay, iniPathLocal As String
        DDay = "5" '设置5天之内不允再提示更新

        iniPathLocal = AppPath & "\UpdataFile.dat"

        Dim NoDayOk As Boolean
        Dim IsUpAuto As Boolean
        Dim upSeFUrl2 As String
        Dim upNoDSe As String
        Dim SeIniPath As String
        Dim SpTxt As String = ""
        '=======================================================================================================================================
        If IO.File.Exists(iniPathLocal) Then
            SpTxt = EditIniFile.ReadIni(iniPathLocal, "main", "upSeFUrl", "")
        Else
            SpTxt = EditIniFile.ReadIni(oldUPPath, "main", "upSeFUrl", "")
        End If
        ' Fewer than 3 characters is treated as no address, and the program ends at once.
        If Len(SpTxt) < 3 Then
            Label1.Text = "配置地址错误"
            End
            Exit Sub
        End If

        Dim wwwName2 As String
        ' The fallback host is read from the previous local copy, before this run's download
        ' replaces that file.
        wwwName2 = EditIniFile.ReadIni(iniPathLocal, "main2", "wwwName2", "")

        '=======================================================================================================

        If DownFile(SpTxt, iniPathLocal, wwwName2) >= 100 Then  '第二步 下载查找软件的新版文件到本路径，并读取路径

            upSeFUrl2 = "http://www.update-server.example/soft_js/UPSoftSe.dat"
            SeIniPath = AppPath & "\UPSoftSe.dat"

            OleExeBak = EditIniFile.ReadIni(oldUPPath, "main", "OleExeBak", "") '生成的备份文件夹名称，空空表示没有创建过备份
            iniPath = iniPathLocal
            NOupSoft = EditIniFile.ReadIni(oldUPPath, "main", "NOupSoft", "") '禁止更新'该软件
            SoftExeFileName = EditIniFile.ReadIni(oldUPPath, "main", "SoftExeFileName", "")
            SoftExeFileName2 = EditIniFile.ReadIni(oldUPPath, "main", "SoftExeFileName2", "")
            SoftExeFileName3 = EditIniFile.ReadIni(oldUPPath, "main", "SoftExeFileName3", "")
            oldBanBen = EditIniFile.ReadIni(oldUPPath, "main", "SoftBanBen", "0")
            SoftTitle = EditIniFile.ReadIni(oldUPPath, "main", "SoftTitle", "")

            ' When upAuto is "1", the installer URL prefers main2/upAutoUrl, then main/upExeFUrl
            ' of the new file, and finally upExeFUrl of the old file; each step is taken when the
            ' value has fewer than 3 characters.
            upAuto = EditIniFile.ReadIni(iniPath, "main2", "upAuto", "")
            If upAuto = "1" Then
                IsUpAuto = True
                upAutoUrl = EditIniFile.ReadIni(iniPath, "main2", "upAutoUrl", "")
                If Len(upAutoUrl) < 3 Then
                    upAutoUrl = EditIniFile.ReadIni(iniPath, "main", "upExeFUrl", "")
                End If

            Else
                upAutoUrl = EditIniFile.ReadIni(iniPath, "main", "upExeFUrl", "")
            End If

            If Len(upAutoUrl) < 3 Then
                upAutoUrl = EditIniFile.ReadIni(oldUPPath, "main", "upExeFUrl", "")
            End If

            NozhuUrl = EditIniFile.ReadIni(iniPath, "main2", "NozhuUrl", "")
            If Len(NozhuUrl) > 0 Then
                DownFile(NozhuUrl, AppPath & "\Nozhuname.dat", wwwName2)
            End If

            DFName1 = EditIniFile.ReadIni(iniPath, "main2", "DFName1", "")
            DFurl1 = EditIniFile.ReadIni(iniPath, "main2", "DFurl1", "")
            ' Each extra file is fetched only when both its name and URL are longer than 2
            ' characters; the results of these downloads are not checked.
            If Len(DFName1) > 2 And Len(DFurl1) > 2 Then
                DownFile(DFurl1, AppPath & "\" & DFName1, wwwName2)
            End If

            DFname2 = EditIniFile.ReadIni(iniPath, "main2", "DFName2", "")
            DFurl2 = EditIniFile.ReadIni(iniPath, "main2", "DFurl2", "")
            If Len(DFname2) > 2 And Len(DFurl2) > 2 Then
                DownFile(DFurl2, AppPath & "\" & DFname2, wwwName2)
            End If

            DFname3 = EditIniFile.ReadIni(iniPath, "main2", "DFName3", "")
            DFurl3 = EditIniFile.ReadIni(iniPath, "main2", "DFurl3", "")
            If Len(DFname3) > 2 And Len(DFurl3) > 2 Then
                DownFile(DFurl3, AppPath & "\" & DFname3, wwwName2)
            End If
            If Len(SoftTitle) > 0 Then
                softLabel2.Text = "软件 " & Strings.Left(SoftTitle, 20) & "..."
            End If


            SaveUPExeFPath = AppPath & OleExeBak & "\UpDownFile.exe"
            If System.IO.File.Exists(SaveUPExeFPath) Then
                ' A zero-length installer left by an earlier attempt is removed so it is not
                ' mistaken for a finished download.
                If FileLen(SaveUPExeFPath) = 0 Then
                    IO.File.Delete(SaveUPExeFPath)
                End If
            End If

            BanBenV.Text = "本地版本号 " & oldBanBen
            UpDownFileV.Text = "下载地址 " & upAutoUrl
            savefile1.Text = "文件保存 " & SaveUPExeFPath

            Exe1Path = AppPath & "\" & SoftExeFileName
            Exe1BckPath = AppPath & OleExeBak & "\" & SoftExeFileName

            Dim assem As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly()
            Dim verSoftware As String

            verSoftware = FileVersionInfo.GetVersionInfo(assem.Location).FileVersion
            If Len(verSoftware) > 0 Then
                verSoftware = Replace(verSoftware, ".0.0", "")
            End If
            Label2.Text = Me.Text & " v" & verSoftware

            Dim upNoDaySu As String = AppPath & "\su.dat"
            Dim TmpObj As Object

            ' Two specific executable names keep their su.dat timestamp file in a different
            ' location.
            Select Case SoftExeFileName
                Case "货单打印.exe"
                    upNoDaySu = "D:\451货单打印\su.dat"
                Case "收据打印.exe"
                    upNoDaySu = AppPath & "\ysu.dat"
            End Select

            If DownFile(upSeFUrl2, SeIniPath, wwwName2) >= 100 Then  '下载查找软件的配置文件
                upNoDSe = EditIniFile.ReadIni(SeIniPath, "main", "upNoDSe", "") '查找软件禁止更新
                DDay = EditIniFile.ReadIni(SeIniPath, "main", "upDDay", "5") '设置n天之内不允再提示更新
                ' Updating stays allowed unless the upNoDSe list contains this executable name
                ' followed by "※"; for example, the list "a.exe※b.exe※" blocks a.exe only.
                If Len(upNoDSe) = 0 Then
                    NoDayOk = True
                ElseIf Len(upNoDSe) > 0 Then
                    If InStr(upNoDSe, SoftExeFileName & "※") > 0 Then
                        NoDayOk = False '符合禁止要求,小于n天不问了
                    Else
                        NoDayOk = True
                    End If

                End If

            End If

            ' If the search configuration file is not present after the download, updating is
            ' allowed again.
            If Len(Dir(SeIniPath)) = 0 Then  '没有下载上文件的话，不断尝试更新
                NoDayOk = True

            End If
            If Len(Dir(oldUPPath)) > 0 And NoDayOk Then  '有本地配置文件，并且没有禁止更新
                Dim Dda As Date
                ' The age in whole days of the su.dat file's creation time is compared against
                ' DDay; a file created 3 days ago with DDay "5" gives 3 <= 5.
                Dda = My.Computer.FileSystem.GetFileInfo(upNoDaySu).CreationTime  '读取点击时间
                Dim UpDay As System.TimeSpan
                UpDay = System.DateTime.Now - Dda
                If UpDay.Days <= CInt(DDay) Then '间隔时间内不再询问更新

                Else

                End If
            End If



            ' Records today's date in the old configuration as the time updates were last checked.
            EditIniFile.WriteIni(oldUPPath, "main2", "UpDate1", Now.ToString("yyyy-MM-dd")) '刚刚询问过更新,更新老的 oldupath
            UpBanBen = EditIniFile.ReadIni(iniPath, "main", "SoftBanBen", "0")
            DownFileSize = EditIniFile.ReadIni(iniPath, "main", "DownFileSize", "0")
            noUpBanBen = EditIniFile.ReadIni(oldUPPath, "main", "noUpBanBen", "") '禁止更新版本号

            UpBanBenV.Text = "最新版本号 " & UpBanBen
            DFileSizeV.Text = "文件大小 " & DownFileSize

            ' Versions are compared as numbers with CSng, so "1.5" beats "1.2". An auto update
            ' ignores the skipped-version and NOupSoft settings; otherwise, both must permit the
            ' update.
            If CSng(UpBanBen) > CSng(oldBanBen) And (IsUpAuto Or (UpBanBen <> noUpBanBen And Not NOupSoft = "1")) Then
                Me.Left = 500
                Me.Opacity = 100
                Me.Visible = True
                Me.Show()
                Me.WindowState = FormWindowState.Normal
                Me.BringToFront()

                ' The installer is launched before the old programs are backed up and killed; if
                ' the user cancels the box, Timer1 is not enabled here, so the form stays open.
                If DownFile(upAutoUrl, SaveUPExeFPath, wwwName2) >= 100 Then
                    Dim UpAns As MsgBoxResult
                    UpAns = MsgBox("请保存现有工作，然后【关闭】原来软件所有窗口，" _
                                    & vbCrLf & vbCrLf & "点击本页【确定】按钮开始进行更新，直到完成" _
                                    , MsgBoxStyle.Question, "升级 提示")
                    If UpAns = MsgBoxResult.Ok Then '先关闭本地的软件
                        Shell(SaveUPExeFPath, AppWinStyle.MinimizedFocus) '打开更新程序，完全新程序

                        TmpObj = CreateObject("Scripting.FileSystemObject")
                        If Len(SoftExeFileName) > 0 Then
                            ' A backup copy is made only when a backup folder name is configured,
                            ' and it overwrites any earlier backup.
                            If Len(OleExeBak) > 0 Then '备份原来的软件
                                If TmpObj.FileExists(Exe1Path) Then
                                    TmpObj.copyfile(Exe1Path, Exe1BckPath, True)
                                End If
                            End If
                            CloseExe(SoftExeFileName, SoftTitle)
                        End If
                        '==================================================
                        If Len(SoftExeFileName2) > 0 Then '处理第2软件
                            If Len(OleExeBak) > 0 Then
                                ' The shared Exe1Path and Exe1BckPath fields are overwritten here,
                                ' so after this block they point at the second or third program,
                                ' not the first.
                                Exe1Path = AppPath & "\" & SoftExeFileName2
                                Exe1BckPath = AppPath & OleExeBak & "\" & SoftExeFileName2
                                If TmpObj.FileExists(Exe1Path) Then
                                    TmpObj.copyfile(Exe1Path, Exe1BckPath, True)
                                End If
                            End If
                            CloseExe(SoftExeFileName2, SoftTitle)
                        End If
                        '==================================================
                        If Len(SoftExeFileName3) > 0 Then '处理第3软件
                            If Len(OleExeBak) > 0 Then
                                Exe1Path = AppPath & "\" & SoftExeFileName3
                                Exe1BckPath = AppPath & OleExeBak & "\" & SoftExeFileName3
                                If TmpObj.FileExists(Exe1Path) Then
                                    TmpObj.copyfile(Exe1Path, Exe1BckPath, True)
                                End If
                            End If
                            CloseExe(SoftExeFileName3, SoftTitle)
                        End If
                        TmpObj = Nothing
                        Timer1.Enabled = True
                    End If
                End If
            Else
                Timer1.Enabled = True
            End If
        Else
            Timer1.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Downloads DownURL to SaveFilePath, or to the URL's last path segment in the startup folder,
    ''' through a ".tmp" file. It returns the last computed percentage, and the temporary file is
    ''' renamed over the target only when that reaches 100.
    ''' </summary>
    Private Function DownFile(ByVal DownURL As String _
                            , Optional ByVal SaveFilePath As String = "" _
                            , Optional ByVal wwwName2 As String = "") As Integer

        If IsRelease Then
            On Error Resume Next
        End If

        Dim FMax, FOld, FCurr, TotalSize, i, iStart As Long
        Dim filename As String
        Dim SaveFile As String '存储文件路径

        ' Rejects anything shorter than 5 characters or lacking "tp", which both "http" and "ftp"
        ' contain.
        If Len(DownURL) < 5 Or InStr(LCase(DownURL), "tp") = 0 Then '应该用正则表达式来判断输入的内容是超链接
            Return 0
        End If

        ' When the URL fails within 12 seconds and a fallback host is given, only the host part
        ' found by GetWwwName is replaced with wwwName2; the result is then checked again below.
        If Len(wwwName2) > 0 And IsUrlOK(DownURL, 12000) = False Then '网址失效
            Dim wwwName1 As String
            wwwName1 = GetWwwName(DownURL)
            DownURL = Replace(DownURL, wwwName1, wwwName2)

        End If


        If Len(DownURL) < 3 Or IsUrlOK(DownURL, 12000) = False Then '网址失效
            Return 0
        End If

        ' Button1 reruns the installer and is shown again only after a download reaches 100
        ' percent.
        Button1.Visible = False

        Dim bArr() As Byte, readCount As Long
        Dim iTimeUsed, i1, i2 As Integer  '速度
        FMax = 2000000000 'UpDate_Limit_Size
        Dim ms As System.IO.Stream
        Dim fs As IO.FileStream

        Dim dTime As Date
        Dim rp As System.Net.HttpWebResponse
        Dim rq As System.Net.HttpWebRequest
        Dim dLoadSpeed As String

        UpDownFileV.Text = "下载地址  " & DownURL
        ReDim bArr(512) '分配内存空间

        If Len(SaveFilePath) = 0 Then
            i1 = Len(DownURL)
            i2 = InStrRev(DownURL, "/")
            filename = Mid(DownURL, i2 + 1, i1)
            SaveFile = Application.StartupPath & "\" & filename

        Else
            SaveFile = SaveFilePath
        End If

        If IO.File.Exists(SaveFile) Then FOld = My.Computer.FileSystem.GetFileInfo(SaveFile).Length
        ' An existing target larger than the 2,000,000,000-byte cap is deleted before downloading.
        If FOld > FMax Then
            IO.File.Delete(SaveFile)
        End If

        dTime = Now
        rq = System.Net.HttpWebRequest.Create(DownURL)
        rp = rq.GetResponse() '获取远程文件的大小
        TotalSize = rp.Headers.Get("Content-Length")
        ms = rp.GetResponseStream()
        ' FileMode.Create truncates any .tmp left by an earlier attempt, so downloads always
        ' restart from zero.
        fs = New System.IO.FileStream(SaveFile & ".tmp", System.IO.FileMode.Create)
        readCount = ms.Read(bArr, 0, bArr.Length)
        ' Reading stops at end of stream, once past Content-Length, or at the size cap.
        While readCount > 0 And FCurr <= TotalSize And FCurr < FMax
            fs.Write(bArr, 0, readCount)
            iTimeUsed = DateDiff(DateInterval.Second, dTime, Now)
            FCurr = FCurr + readCount
            ' Percent of Content-Length received; for example, 1,500,000 of 3,000,000 bytes gives
            ' 50, and with Panel1 400 wide the bar becomes 200.
            i = Int(FCurr / TotalSize * 100)

            Panel2.Width = Int((Panel1.Width * i) / 100)
            Label1.Text = i & " %"
            iStart = iStart + readCount

            ' Speed is measured over intervals of at least one second; for example, 204,800 bytes
            ' in 2 seconds shows 100 K/S, and then the interval counters reset.
            If iTimeUsed >= 1 Then
                dLoadSpeed = CInt(iStart / iTimeUsed / 1024) & " K/S"
                DSuDuV.Text = "下载速度 " & dLoadSpeed
                txtState.Text = "  文件大小 " & (TotalSize / 1000 / 1000).ToString("F2") & " M" _
                              & vbCrLf & "  已下载 " & (FCurr / 1000 / 1000).ToString("F2") & " M" _
                              & vbCrLf & "  下载速度 " & dLoadSpeed _
                              & vbCrLf & "  已下载 " & i & " %  还要 " & Int((TotalSize - FCurr) / iStart) & " S"
                dTime = Now
                iStart = 0
                DownFile = i

            End If
            Application.DoEvents()
            ' Reset first so that, if Read fails under Resume Next, the loop ends instead of
            ' reusing the old count.
            readCount = 0 '读取出错时为 0，结束循环
            readCount = ms.Read(bArr, 0, bArr.Length) '再次执行，循环读取
        End While

        txtState.Text = "下载完成！"
        fs.Close() '第一步，保存文件
        ms.Close()

        ' A partial download leaves only the .tmp file; the target is replaced only on completion.
        If i >= 100 Then
            Button1.Visible = True
            If IO.File.Exists(SaveFile) Then
                IO.File.Delete(SaveFile)
            End If
            IO.File.Move(SaveFile & ".tmp", SaveFile)
        End If
        Return i

    End Function

    ''' <summary>
    ''' Kills every process whose name equals the file name without ".exe", or whose main window
    ''' title contains ExeTitle. Empty criteria never match, and the function returns True if at
    ''' least one process was killed.
    ''' </summary>
    Public Function CloseExe(ByVal ExeFileName1 As String, ByVal ExeTitle As String) As Boolean
        If IsRelease Then
            On Error Resume Next
        End If

        CloseExe = False
        Dim TitleNowW, ProNamNow As String
        Dim AllProcess() As Process
        Dim TheProcess As Process

        AllProcess = Process.GetProcesses()   '显示所有进程
        ExeFileName1 = Trim(ExeFileName1)
        ExeTitle = Trim(ExeTitle)

        For Each TheProcess In AllProcess
            TitleNowW = Trim(TheProcess.MainWindowTitle)
            ProNamNow = Trim(TheProcess.ProcessName)
            If (Len(ExeFileName1) > 0 And Len(ProNamNow) > 0 And ProNamNow = Replace(ExeFileName1, ".exe", "")) _
                Or (Len(TitleNowW) > 0 And Len(ExeTitle) > 0 And InStr(TitleNowW, ExeTitle) > 0) Then '哪一个，有窗体
                TheProcess.Kill()
                CloseExe = True
            End If
        Next
    End Function
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If IsRelease Then
            On Error Resume Next
        End If

        ' OkExit is set before closing so FormClosing skips the confirmation and ends the process
        ' through ExitSubYes.
        Me.Visible = False
        OkExit = True
        Dispose()
        Close()
    End Sub
    ''' <summary>
    ''' Looks for ExeFileName under FolderName on drives D, E and F, in the app folder, and at the
    ''' path remembered in D:\DalnolinUP.ini. When none exists, it downloads DownOtSoftUrl as
    ''' Jing.exe into the backup folder and runs it, returning True.
    ''' </summary>
    Private Function CheckOtSoft(ByVal FolderName As String, ByVal ExeFileName As String, ByVal DownOtSoftUrl As String) As Boolean

        If IsRelease Then
            On Error Resume Next
        End If

        Dim NoExists, NoDirs As Boolean
        Dim TmpNESave, AppPath2, DirSoftPath1, DirSoftPath2, DirSoftPath3, OtSoftini, DirSoftPath As String
        TmpNESave = AppPath & OleExeBak & "\Jing.exe"
        DirSoftPath1 = "D:\" & FolderName & "\" & ExeFileName
        DirSoftPath2 = "E:\" & FolderName & "\" & ExeFileName
        DirSoftPath3 = "F:\" & FolderName & "\" & ExeFileName
        AppPath2 = AppPath & "\" & ExeFileName
        OtSoftini = "D:\DalnolinUP.ini"
        DirSoftPath = EditIniFile.ReadIni(OtSoftini, "main", FolderName, "")
        ' A missing entry is filled with the app-folder path, and an entry whose file has gone is
        ' cleared; otherwise, the stored path replaces AppPath2.
        If Len(DirSoftPath) = 0 Then  '路径
            DirSoftPath = AppPath2
            EditIniFile.WriteIni(OtSoftini, "main", FolderName, DirSoftPath)
        ElseIf Len(Dir(DirSoftPath)) = 0 Then
            DirSoftPath = ""
            EditIniFile.WriteIni(OtSoftini, "main", FolderName, DirSoftPath)
        Else
            AppPath2 = DirSoftPath
        End If

        ' In release mode, both candidate paths are forced to the D: drive location, which
        ' overrides the ini result.
        If IsRelease Then
            AppPath2 = DirSoftPath1
            DirSoftPath = DirSoftPath1
        End If

        Dim TmpObj As Object
        TmpObj = CreateObject("Scripting.FileSystemObject")
        NoExists = Not (TmpObj.FileExists(DirSoftPath1) Or TmpObj.FileExists(DirSoftPath2) _
            Or TmpObj.FileExists(DirSoftPath3) Or TmpObj.FileExists(AppPath2) Or TmpObj.FileExists(DirSoftPath))
        NoDirs = Len(Dir(DirSoftPath1)) = 0 And Len(Dir(DirSoftPath2)) = 0 And Len(Dir(DirSoftPath3)) = 0 _
            And Len(Dir(AppPath2)) = 0 And Len(Dir(DirSoftPath)) = 0
        TmpObj = Nothing
        If NoExists And NoDirs Then
            CheckOtSoft = True
            ' Timer1 is stopped so the form cannot close mid-download; it is restarted only after
            ' a complete download has been launched.
            Timer1.Enabled = False
            If DownFile(DownOtSoftUrl, TmpNESave, "") >= 100 Then
                Shell(TmpNESave, AppWinStyle.MinimizedFocus) '打开更新程序，完全新程序
                Timer1.Enabled = True
            End If
        Else
            CheckOtSoft = False
        End If

    End Function

    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        ' The restore flag is cleared first so the next start performs a normal update rather than
        ' another restore.
        EditIniFile.WriteIni(oldUPPath, "main", "HuanYuan", "")
        Timer2.Enabled = False

        Dim TmpObj As Object
        TmpObj = CreateObject("Scripting.FileSystemObject")
        ' A message is shown for each configured program, even when no backup file existed to
        ' copy.
        If Len(SoftExeFileName) > 0 Then
            If TmpObj.FileExists(Exe1BckPath) Then '还原备份
                TmpObj.copyfile(Exe1BckPath, Exe1Path, True)
            End If
            MsgBox("已经进行还原!" _
                          & vbCrLf & vbCrLf _
                          & "从 " & Exe1BckPath _
                          & vbCrLf & vbCrLf _
                          & "到 " & Exe1Path)
        End If
        '==================================================
        If Len(SoftExeFileName2) > 0 Then '处理第2软件的还原
            Exe1Path = AppPath & "\" & SoftExeFileName2
            Exe1BckPath = AppPath & OleExeBak & "\" & SoftExeFileName2

            If TmpObj.FileExists(Exe1BckPath) Then
                TmpObj.copyfile(Exe1BckPath, Exe1Path, True)
            End If
            MsgBox("已经进行还原!" _
                          & vbCrLf & vbCrLf _
                          & "从 " & Exe1BckPath _
                          & vbCrLf & vbCrLf _
                          & "到 " & Exe1Path)

        End If
        '==================================================
        If Len(SoftExeFileName3) > 0 Then '处理第3软件的还原
            Exe1Path = AppPath & "\" & SoftExeFileName3
            Exe1BckPath = AppPath & OleExeBak & "\" & SoftExeFileName3

            If TmpObj.FileExists(Exe1BckPath) Then
                TmpObj.copyfile(Exe1BckPath, Exe1Path, True)
            End If
            MsgBox("已经进行还原!" _
                          & vbCrLf & vbCrLf _
                          & "从 " & Exe1BckPath _
                          & vbCrLf & vbCrLf _
                          & "到 " & Exe1Path)

        End If
        TmpObj = Nothing

        '==================================================
        If Len(SoftExeFileName) > 0 Then '处理第1软件的打开运行
            ' Exe1Path is rebuilt because the blocks above may have left it pointing at the second
            ' or third program.
            Exe1Path = AppPath & "\" & SoftExeFileName
            Shell(Exe1Path, AppWinStyle.NormalFocus)
        End If
        Timer1.Enabled = True
    End Sub

    Private Sub UpdateFrm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If OkExit Then
            e.Cancel = False
            ExitSubYes()
            Exit Sub
        End If
        ' Without OkExit, the close is cancelled and the user is asked through ExitSub instead.
        e.Cancel = True
        Call ExitSub()
    End Sub

    Private Sub ExitB_Click(sender As System.Object, e As System.EventArgs) Handles ExitB.Click
        Call ExitSub()
    End Sub

    Private Sub ExitSub()
        If OkExit Then Exit Sub
        Dim ExitAns As MsgBoxResult
        ExitAns = MsgBox("确定要 关闭退出 升级更新 吗 ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "升级 提示")
        If ExitAns = MsgBoxResult.Yes Then
            OkExit = True
            ExitSubYes()
        Else
            OkExit = False
        End If
    End Sub
    ''' <summary>
    ''' Ends the whole process immediately with exit code 0, after disposing the form and exiting
    ''' the message loop.
    ''' </summary>
    Private Sub ExitSubYes()
        Me.Dispose()
        Application.Exit()
        Environment.Exit(0)
    End Sub
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        Shell(SaveUPExeFPath, AppWinStyle.MinimizedFocus)
    End Sub

    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        Dim OKAns As MsgBoxResult
        OKAns = MsgBox("确定要 退出 升级更新 并 跳过此版本号 的更新吗 ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "升级 提示")
        If OKAns = MsgBoxResult.Yes Then
            ' Storing this version as noUpBanBen makes the check in Update_Load skip it on later
            ' runs, unless the remote configuration forces upAuto.
            EditIniFile.WriteIni(oldUPPath, "main", "noUpBanBen", UpBanBen)
            OkExit = True
            ExitSubYes()

        Else
            OkExit = False
        End If
    End Sub

End Class
