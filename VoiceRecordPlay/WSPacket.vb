''' <summary>
''' Service reply object; GetWSPacket returns the first one from a JSON array.
''' </summary>
Public Class WSPacket
    Public Property WsHead As EnumWsPacketType
    Public Property ErrorCode As EnumWsResult
    Public Property GResult As Object
    Public Property tag As Object
End Class
