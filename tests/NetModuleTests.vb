''' <summary>
''' Checks IsUrlOK against a local http.server on a temporary folder. It must be true for a file
''' that exists, false for a missing file's error status, and false for a port with nothing
''' listening. GetWwwName must keep the host with its port and drop the scheme and path.
''' </summary>
Public Class NetModuleTests
    <Fact>
    Public Sub IsUrlOKIsTrueOnlyWhenTheLinkAnswersWithSuccess()
        Dim Folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))).FullName
        File.WriteAllText(Path.Combine(Folder, "UpdataFile.dat"), "[main]")
        Dim Port As Integer
        Using Server = AppRun.StartServer(Folder, Port)
            Assert.True(IsUrlOK("http://127.0.0.1:" & Port & "/UpdataFile.dat", 12000))
            Assert.False(IsUrlOK("http://127.0.0.1:" & Port & "/Missing.dat", 12000))
            Server.Kill()
        End Using
        Assert.False(IsUrlOK("http://127.0.0.1:" & AppRun.FreePort() & "/UpdataFile.dat", 12000))
        Directory.Delete(Folder, True)
    End Sub

    <Fact>
    Public Sub GetWwwNameGivesTheHostWithItsPort()
        Assert.Equal("www.update-server.example", GetWwwName("http://www.update-server.example/soft_js/UPSoftSe.dat"))
        Assert.Equal("127.0.0.1:18080", GetWwwName("http://127.0.0.1:18080/UpdataFile.dat"))
    End Sub
End Class
