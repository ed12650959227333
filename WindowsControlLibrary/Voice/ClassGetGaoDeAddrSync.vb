Imports Newtonsoft.Json

Namespace GaoDe
''' <summary>
''' 高德逆地理编码（同步调用）：按经纬度查地址，抢单短信里用
''' </summary>
Public Class ClassGetGaoDeAddrSync
    ''' <summary>
    ''' 高德逆地理编码接口的地址，可改到别的服务（例如本机的替身）
    ''' </summary>
    Public Shared Property GaoDeBaseUrl As String = "http://restapi.amap.com"

    ''' <summary>
    ''' 查询地址；出错时返回的结果 info 为错误信息（不是 "OK"）
    ''' </summary>
    Public Function GetAddr(key As String, lng As Double, lat As Double, radius As Integer) As GaoDeAddrResult
        Try
            ' InvariantCulture keeps the decimal point, so 113.25 is written as "113.25" even
            ' under a comma-decimal culture; longitude goes before latitude in location.
            Dim url As String = String.Format(Globalization.CultureInfo.InvariantCulture, GaoDeBaseUrl & "/v3/geocode/regeo?location={0},{1}&key={2}&radius={3}&extensions=all", lng, lat, key, radius)
            Using wc As New System.Net.WebClient
                ' The response body is decoded as UTF-8 whatever the system default code page is.
                wc.Encoding = System.Text.Encoding.UTF8
                Dim text As String = wc.DownloadString(url)
                Dim result As GaoDeAddrResult = JsonConvert.DeserializeObject(Of GaoDeAddrResult)(text)
                ' If the JSON deserializes to Nothing, this line throws and the catch returns an
                ' error result instead.
                If result.regeocode Is Nothing Then result.regeocode = New regeocode
                Return result
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassGetGaoDeAddrSync_GetAddr")
            ' On any failure, info holds the exception message and regeocode is an empty instance,
            ' so callers can still read formatted_address and roads.
            Return New GaoDeAddrResult With {.info = ex.Message, .regeocode = New regeocode}
        End Try
    End Function
End Class

Public Class GaoDeAddrResult
    Property info As String
    Property regeocode As regeocode
End Class

Public Class regeocode
    Property formatted_address As String = ""
    Property roads As road() = New road() {}
End Class

Public Class road
    Property name As String
    Property direction As String
    Property distance As Double
    ''' <summary>
    ''' 路名、方向、距离连在一起，如 "长安街东120"
    ''' </summary>
    Public Overrides Function ToString() As String
        ' CStr formats distance with the current culture, so a fractional distance such as 12.5
        ' may be written with a comma.
        Return Me.name & Me.direction & CStr(Me.distance)
    End Function
End Class
End Namespace
