''' <summary>
''' 替身的数据：用户、分组、车辆、通话录音与讲话语音，由数据文件(JSON)读入。
''' 日期按本地钟面时间写(如 "2026-12-01T08:00:00")，与客户端 ConvertDateToUtcMs 的换算一致；
''' 字节数组(callData、Data)写成 Base64。
''' </summary>
Public Class StubData
    Public Property users As New List(Of ClassUserInfo)
    Public Property groups As New List(Of ClassGroup)
    Public Property vehicles As New List(Of ClassVehicleInfo)
    Public Property callRecords As New List(Of ClassTaxiVoiceCallRecord)
    Public Property voices As New List(Of Voice.ClassTaxiVoice)

    Public Shared Function Load(ByVal path As String) As StubData
        Dim settings As New Newtonsoft.Json.JsonSerializerSettings With {
            .ObjectCreationHandling = Newtonsoft.Json.ObjectCreationHandling.Replace,
            .DateTimeZoneHandling = Newtonsoft.Json.DateTimeZoneHandling.Unspecified}
        Return Newtonsoft.Json.JsonConvert.DeserializeObject(Of StubData)(IO.File.ReadAllText(path, Text.Encoding.UTF8), settings)
    End Function
End Class
