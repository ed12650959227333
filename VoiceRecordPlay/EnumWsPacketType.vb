''' <summary>
''' Web 服务返回包(WSPacket)的包头类型
''' </summary>
''' <remarks></remarks>
Public Enum EnumWsPacketType As Integer
    普通 = 0
End Enum
