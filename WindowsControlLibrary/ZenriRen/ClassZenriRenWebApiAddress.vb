Namespace ZenriRen
''' <summary>
''' 五联单接口(satellite)和天气接口的地址设置, 可改到别的服务(例如本机的替身 http://127.0.0.1:端口)。
''' 默认值就是代码里写的地址。
''' </summary>
Public Class ClassZenriRenWebApiAddress
    ''' <summary>
    ''' 五联单接口的地址。为空(默认)时用各接口代码里写的外网/内网/测试地址; 设置后所有五联单请求
    ''' 都发往这个地址, 路径和参数不变。
    ''' </summary>
    Public Shared Property FiveDataBaseUrl As String = ""
    ''' <summary>
    ''' 天气预报和 token 接口的地址
    ''' </summary>
    Public Shared Property WeatherBaseUrl As String = "http://203.0.113.10:64300"
    ''' <summary>
    ''' 天气预警接口的地址
    ''' </summary>
    Public Shared Property WeatherWarningBaseUrl As String = "http://warnings.example:8787"

    ''' <summary>
    ''' 设置了 FiveDataBaseUrl 时, 把 url 的 "http://主机:端口" 换成 FiveDataBaseUrl, 否则原样返回。
    ''' </summary>
    Public Shared Function FiveDataUrl(ByVal url As String) As String
        If String.IsNullOrEmpty(FiveDataBaseUrl) Then Return url
        Dim hostEnd As Integer = url.IndexOf("/"c, url.IndexOf("//") + 2)
        Return FiveDataBaseUrl.TrimEnd("/"c) & url.Substring(hostEnd)
    End Function
End Class
End Namespace
