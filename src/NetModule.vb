'升级窗体共用的开关和网址函数
Module NetModule
    Public IsRelease As Boolean '不在开发目录 PathOK 运行时为 True：出错继续运行（On Error Resume Next）

    '网址在 TimeOut 毫秒内能成功打开返回 True；出错状态、连不上、主机不存在或超时返回 False
    Public Function IsUrlOK(ByVal Url As String, ByVal TimeOut As Integer) As Boolean
        Try
            Dim rq As System.Net.HttpWebRequest = System.Net.WebRequest.Create(Url)
            ' HEAD asks only for the headers, so the check does not download the file.
            rq.Method = "HEAD"
            rq.Timeout = TimeOut
            Using rp As System.Net.HttpWebResponse = rq.GetResponse()
                ' Any 2xx counts, for example 200 \ 100 = 2; HttpWebRequest throws on error
                ' statuses, which the Catch turns into False.
                Return CInt(rp.StatusCode) \ 100 = 2
            End Using
        Catch ex As Exception
            Return False
        End Try
    End Function

    '取网址的主机名，有端口时连端口，如 http://www.a.com:8080/x.dat 得到 www.a.com:8080
    Public Function GetWwwName(ByVal Url As String) As String
        ' Without "://" the text is taken as starting at the host, and without "/" the rest is
        ' returned whole.
        If InStr(Url, "://") > 0 Then Url = Mid(Url, InStr(Url, "://") + 3)
        If InStr(Url, "/") > 0 Then Url = Strings.Left(Url, InStr(Url, "/") - 1)
        Return Url
    End Function
End Module
