''' <summary>
''' Web 服务返回包(WSPacket)的 ErrorCode：成功时 GResult 为压缩后的数据，否则为错误说明
''' </summary>
''' <remarks></remarks>
Public Enum EnumWsResult As Integer
    成功 = 0
    失败 = 1
End Enum
