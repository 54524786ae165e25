''' <summary>
''' Checks EditIniFile against a temporary file. ReadIni must match section and key in any case,
''' trim the value, and fall back to the default for a key in another section, a missing section or
''' a missing file. WriteIni must replace a value in place, add a new key after the section's last
''' nonblank line, append a new section at the end and recreate a deleted file.
''' </summary>
Public Class EditIniFileTests
    Private ReadOnly Ini As String = Path.GetTempFileName()

    <Fact>
    Public Sub ReadIniFindsSectionAndKeyAnyCaseTrimsAndFallsBackToTheDefault()
        File.WriteAllText(Ini, "[main]" & vbLf & "SoftBanBen = 2.1 " & vbLf & "[Main2]" & vbLf & "UpDate1=x" & vbLf)
        Assert.Equal("2.1", EditIniFile.ReadIni(Ini, "MAIN", "softbanben", "0"))
        Assert.Equal("x", EditIniFile.ReadIni(Ini, "main2", "update1", ""))
        Assert.Equal("0", EditIniFile.ReadIni(Ini, "main2", "SoftBanBen", "0"))
        Assert.Equal("d", EditIniFile.ReadIni(Ini, "main3", "UpDate1", "d"))
        Assert.Equal("d", EditIniFile.ReadIni(Ini & ".none", "main", "SoftBanBen", "d"))
    End Sub

    <Fact>
    Public Sub WriteIniReplacesInPlaceAddsKeyToItsSectionAddsSectionAndCreatesTheFile()
        File.WriteAllText(Ini, "[main]" & vbLf & "a=1" & vbLf & "; note" & vbLf & vbLf & "[main2]" & vbLf & "c=3" & vbLf)
        EditIniFile.WriteIni(Ini, "Main", "A", "9")
        EditIniFile.WriteIni(Ini, "main", "b", "2")
        EditIniFile.WriteIni(Ini, "main3", "d", "4")
        Assert.Equal({"[main]", "a=9", "; note", "b=2", "", "[main2]", "c=3", "[main3]", "d=4"}, File.ReadAllLines(Ini))
        File.Delete(Ini)
        EditIniFile.WriteIni(Ini, "main", "HuanYuan", "")
        Assert.Equal({"[main]", "HuanYuan="}, File.ReadAllLines(Ini))
    End Sub
End Class
