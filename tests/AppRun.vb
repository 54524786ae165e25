Imports System.Text.RegularExpressions

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

'Runs the built UpdateExe.exe as its users do: a temporary copy of its output folder with the sample
'settings of stubs/, the update server stand-in (python3 http.server on a free port) serving a copy of
'stubs/server, mono started as a copy named UpdateExe with MONO_IOMAP=all, and clicks on its windows.
Public Class AppRun
    Implements IDisposable

    Public Shared ReadOnly Root As String = FindRoot()
    Public ReadOnly AppDir As String = Path.Combine(Path.GetTempPath(), "UpdateExeTest" & Guid.NewGuid().ToString("N"))
    Public ReadOnly ServerDir As String = AppDir & "_server"
    Public ReadOnly OldIni As String = Path.Combine(AppDir, "OldUpdataFile.dat")
    Public ReadOnly ServerIni As String = Path.Combine(ServerDir, "UpdataFile.dat")
    Public ReadOnly Port As Integer
    Public ReadOnly Started As New List(Of Process)

    Public Sub New()
        Directory.CreateDirectory(AppDir & "/bak")
        For Each f In Directory.GetFiles(Path.Combine(Root, "src/bin/Debug/net48"))
            If f.EndsWith(".dll") Or f.Contains("UpdateExe.exe") Then File.Copy(f, Path.Combine(AppDir, Path.GetFileName(f)))
        Next
        File.Copy("/usr/bin/mono-sgen", Path.Combine(AppDir, "UpdateExe"))
        FileIO.FileSystem.CopyDirectory(Path.Combine(Root, "stubs/server"), ServerDir)
        File.Copy(Path.Combine(Root, "stubs/OldUpdataFile.dat"), OldIni)
        Started.Add(StartServer(ServerDir, Port))
        For Each f In {OldIni, ServerIni}
            File.WriteAllText(f, File.ReadAllText(f).Replace("127.0.0.1:18080", "127.0.0.1:" & Port))
        Next
    End Sub

    Private Shared Function FindRoot() As String
        Dim d = Path.GetDirectoryName(New Uri(GetType(AppRun).Assembly.CodeBase).LocalPath)
        Do Until Directory.Exists(Path.Combine(d, "stubs"))
            d = Path.GetDirectoryName(d)
        Loop
        Return d
    End Function

    Public Shared Function FreePort() As Integer
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        FreePort = CType(l.LocalEndpoint, Net.IPEndPoint).Port
        l.Stop()
    End Function

    'python3's http.server (or the python Script) on 127.0.0.1 serving Folder; returns once it answers
    Public Shared Function StartServer(ByVal Folder As String, ByRef Port As Integer, Optional ByVal Script As String = "-m http.server") As Process
        Port = FreePort()
        StartServer = Process.Start(New ProcessStartInfo("python3", Script & " " & Port & " --bind 127.0.0.1 --directory " & Folder) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
        StartServer.BeginOutputReadLine()
        StartServer.BeginErrorReadLine()
        For i = 1 To 100
            Try
                Using c As New Net.Sockets.TcpClient("127.0.0.1", Port)
                    Exit For
                End Using
            Catch ex As Net.Sockets.SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
    End Function

    Public Function Start() As Process
        Dim si As New ProcessStartInfo(Path.Combine(AppDir, "UpdateExe"), "UpdateExe.exe") With {.UseShellExecute = False, .WorkingDirectory = AppDir}
        si.EnvironmentVariables("MONO_IOMAP") = "all"
        For i = 1 To 3 'under load, Mono's WinForms now and then fails to open the display and ends at once with 1
            Start = Process.Start(si)
            Started.Add(Start)
            If Not Start.WaitForExit(2000) OrElse Start.ExitCode <> 1 Then Exit For
        Next
    End Function

    'a native process with this name that runs until it is ended (a copy of sleep)
    Public Function StartNative(ByVal Name As String) As Process
        Dim exe = Path.Combine(AppDir, Name)
        File.Copy("/bin/sleep", exe)
        StartNative = Process.Start(New ProcessStartInfo(exe, "300") With {.UseShellExecute = False})
        Started.Add(StartNative)
    End Function

    Public Function Bytes(ByVal RelPath As String) As Byte()
        Return File.ReadAllBytes(Path.Combine(AppDir, RelPath))
    End Function

    Public Shared Function Run(ByVal Exe As String, ByVal Args As String) As String
        Using p = Process.Start(New ProcessStartInfo(Exe, Args) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Run = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
        End Using
    End Function

    'the shown X window named Name: its id and absolute position, waiting up to Seconds for it
    Public Shared Function FindWindow(ByVal Name As String, Optional ByVal Seconds As Integer = 30) As Match
        Dim re As New Regex("^\s*(0x[0-9a-f]+) """ & Regex.Escape(Name) & """:.*\+(-?\d+)\+(-?\d+)\s*$", RegexOptions.Multiline)
        For i = 1 To Seconds * 4
            Dim m = re.Match(Run("xwininfo", "-root -tree"))
            If m.Success AndAlso Run("xwininfo", "-id " & m.Groups(1).Value).Contains("IsViewable") Then Return m
            Threading.Thread.Sleep(250)
        Next
        Return Nothing
    End Function

    Public Shared Sub Click(ByVal Name As String)
        Assert.True(FindWindow(Name) IsNot Nothing, "no window " & Name)
        Threading.Thread.Sleep(500) 'where it stands once it is laid out
        Dim m = FindWindow(Name)
        Run("xdotool", String.Format("mousemove {0} {1} mousedown 1 mouseup 1", CInt(m.Groups(2).Value) + 5, CInt(m.Groups(3).Value) + 5))
        Threading.Thread.Sleep(1000)
    End Sub

    Private Declare Function XOpenDisplay Lib "libX11.so.6" (ByVal Name As IntPtr) As IntPtr
    Private Declare Function XInternAtom Lib "libX11.so.6" (ByVal Display As IntPtr, ByVal Name As String, ByVal OnlyIfExists As Boolean) As IntPtr
    Private Declare Function XSendEvent Lib "libX11.so.6" (ByVal Display As IntPtr, ByVal Window As IntPtr, ByVal Propagate As Boolean, ByVal Mask As IntPtr, ByVal XEvent As Long()) As Integer
    Private Declare Function XCloseDisplay Lib "libX11.so.6" (ByVal Display As IntPtr) As Integer

    'the window's close box: what a window manager sends, WM_DELETE_WINDOW in a WM_PROTOCOLS message
    Public Shared Sub CloseBox(ByVal Name As String)
        Dim d = XOpenDisplay(IntPtr.Zero)
        Dim ev(23) As Long
        ev(0) = 33 'ClientMessage
        ev(4) = Convert.ToInt64(FindWindow(Name).Groups(1).Value, 16)
        ev(5) = XInternAtom(d, "WM_PROTOCOLS", False).ToInt64()
        ev(6) = 32
        ev(7) = XInternAtom(d, "WM_DELETE_WINDOW", False).ToInt64()
        XSendEvent(d, New IntPtr(ev(4)), False, IntPtr.Zero, ev)
        XCloseDisplay(d)
        Threading.Thread.Sleep(1000)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each p In Started
            If Not p.HasExited Then p.Kill()
            p.WaitForExit()
        Next
        Directory.Delete(AppDir, True)
        Directory.Delete(ServerDir, True)
    End Sub
End Class
