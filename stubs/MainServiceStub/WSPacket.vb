''' <summary>
''' 返回包，与 VoiceRecordPlay 的 WSPacket 同形：回复是它的 JSON 数组(DataContractJsonSerializer)。
''' ErrorCode 取 VoiceRecordPlay.EnumWsResult 的值：0 成功，1 失败；WsHead 为 0 (普通)。
''' 成功时 GResult 是 ClassJSONHelper 压缩后的 JSON，失败时是错误说明。
''' </summary>
Public Class WSPacket
    Public Const 成功 As Integer = 0
    Public Const 失败 As Integer = 1
    Public Property WsHead As Integer
    Public Property ErrorCode As Integer
    Public Property GResult As Object
    Public Property tag As Object
End Class
