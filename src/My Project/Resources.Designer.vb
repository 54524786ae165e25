Namespace My.Resources

    '强类型资源类，用于查找本地化的字符串等
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        '返回此类使用的缓存 ResourceManager 实例
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("UpdateExe.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property i173() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("i173"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
