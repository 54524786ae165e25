'读写 ini 配置文件：[节] 行和 键=值 行，节名和键名不分大小写
Public Class EditIniFile

    '读取键值（去掉两边空格）；文件、节或键不存在时返回默认值
    Public Shared Function ReadIni(ByVal FileName As String, ByVal Section As String, ByVal Key As String, ByVal DefaultValue As String) As String
        Dim Lines As List(Of String) = ReadLines(FileName)
        Dim KeyLine As Integer = FindKey(Lines, Section, Key, -1, -1)
        If KeyLine < 0 Then Return DefaultValue
        ' The value is everything after the first "=", trimmed, so "SoftBanBen = 2.1 " gives "2.1"
        ' and any later "=" stays in the value.
        Return Trim(Mid(Lines(KeyLine), InStr(Lines(KeyLine), "=") + 1))
    End Function

    '写入键值：有键就原地替换，有节就加在节的末尾，都没有就在文件末尾加节和键；文件不存在时新建
    Public Shared Sub WriteIni(ByVal FileName As String, ByVal Section As String, ByVal Key As String, ByVal Value As String)
        Dim Lines As List(Of String) = ReadLines(FileName)
        Dim SectionLine, LastLine As Integer
        Dim KeyLine As Integer = FindKey(Lines, Section, Key, SectionLine, LastLine)
        If KeyLine >= 0 Then
            ' Only the value changes: the line is kept as written up to and including its first
            ' "=", with its own case and spacing, so "a = 1" written with 9 becomes "a = 9".
            Lines(KeyLine) = Strings.Left(Lines(KeyLine), InStr(Lines(KeyLine), "=")) & Value
        ElseIf SectionLine >= 0 Then
            ' LastLine is the section's last nonblank line, so a new key goes before the blank
            ' lines that separate sections; in the tests "b=2" lands after "; note" and before the
            ' empty line.
            Lines.Insert(LastLine + 1, Key & "=" & Value)
        Else
            Lines.Add("[" & Section & "]")
            Lines.Add(Key & "=" & Value)
        End If
        ' The whole file is rewritten in the same default encoding ReadLines uses, with CRLF after
        ' every line, including the last.
        IO.File.WriteAllBytes(FileName, System.Text.Encoding.Default.GetBytes(Join(Lines.ToArray(), vbCrLf) & vbCrLf))
    End Sub

    Private Shared Function ReadLines(ByVal FileName As String) As List(Of String)
        ' A missing file reads as no lines, so ReadIni returns the default and WriteIni creates
        ' the file with the section and key.
        If Not IO.File.Exists(FileName) Then Return New List(Of String)
        Return New List(Of String)(IO.File.ReadAllLines(FileName, System.Text.Encoding.Default))
    End Function

    '返回键所在的行号，没有为 -1；SectionLine 为节所在的行号（没有为 -1），LastLine 为节内最后一个非空行
    Private Shared Function FindKey(ByVal Lines As List(Of String), ByVal Section As String, ByVal Key As String _
                                    , ByRef SectionLine As Integer, ByRef LastLine As Integer) As Integer
        Dim InSection As Boolean
        Dim TxtLine As String
        SectionLine = -1
        For i As Integer = 0 To Lines.Count - 1
            TxtLine = Trim(Lines(i))
            If TxtLine.StartsWith("[") And TxtLine.EndsWith("]") Then
                ' Only the first header that matches turns InSection on; any other header turns it
                ' off, even a repeat of the same section, so only the first matching section is
                ' searched.
                InSection = SectionLine < 0 And String.Equals(Trim(Mid(TxtLine, 2, Len(TxtLine) - 2)), Trim(Section), StringComparison.OrdinalIgnoreCase)
                If InSection Then SectionLine = i : LastLine = i
            ElseIf InSection And Len(TxtLine) > 0 Then
                LastLine = i
                ' Lines without "=" are passed over, and both key names are trimmed before the
                ' comparison ignores case.
                If InStr(TxtLine, "=") > 0 AndAlso String.Equals(Trim(Strings.Left(TxtLine, InStr(TxtLine, "=") - 1)), Trim(Key), StringComparison.OrdinalIgnoreCase) Then
                    Return i
                End If
            End If
        Next
        Return -1
    End Function
End Class
