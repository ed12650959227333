''' <summary>
''' 命令
''' </summary>
''' <remarks></remarks>
Public Enum EnumCmd As Byte
    下行播放请求 = &H0
    下行播放数据 = &H1
    下行播放数据结束 = &H2
    下行播放取消 = &H3
    上行播放应答 = &H80
    上行播放下一包请求 = &H81
    上行播放结束 = &H82
    上行播放取消 = &H83
    ''' <summary>
    ''' 以下为设备上行命令减去 &amp;H80 后的值，供 MainWindow 按 sp.cmd - &amp;H80 分支
    ''' </summary>
    下行数据回应 = 上行播放应答 - &H80
    上行播放请求 = 上行播放下一包请求 - &H80
    上行播放数据包 = &H4
End Enum
