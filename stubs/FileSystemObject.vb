'替身（stand-in）：Windows 的脚本对象 Scripting.FileSystemObject 在这台机器上没有（没有 COM）。
'CreateObject("Scripting.FileSystemObject") 凭 ProgId 找到本类；只有程序调用的成员，做真实的文件操作。
<System.Runtime.InteropServices.ProgId("Scripting.FileSystemObject")>
Public Class FileSystemObject

    Public Function FileExists(ByVal FileSpec As String) As Boolean
        Return IO.File.Exists(FileSpec)
    End Function

    '复制文件；目标文件夹不存在时出错（不新建文件夹），OverWriteFiles 为 False 而目标已存在时出错
    Public Sub CopyFile(ByVal Source As String, ByVal Destination As String, Optional ByVal OverWriteFiles As Boolean = True)
        IO.File.Copy(Source, Destination, OverWriteFiles)
    End Sub
End Class
