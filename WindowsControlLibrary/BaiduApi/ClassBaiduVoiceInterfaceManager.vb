Imports System.IO
Imports System.Net
Imports Newtonsoft.Json

Namespace BaiduApi
''' <summary>
''' 百度语音识别接口：先用 apiKey/secretKey 取 token（InitConnect），再把语音数据送去识别
''' （BatchVoiceConvert）。token 到期前由定时器重新获取。
''' </summary>
Public Class ClassBaiduVoiceInterfaceManager
    ''' <summary>
    ''' 取 token 的地址，可改到别的服务（例如本机的替身）
    ''' </summary>
    Public Shared Property TokenUrl As String = "https://openapi.baidu.com/oauth/2.0/token"
    ''' <summary>
    ''' 语音识别的地址
    ''' </summary>
    Public Shared Property VoiceUrl As String = "http://vop.baidu.com/server_api"

    ''' <summary>
    ''' apiKey and secretKey are only used to build the token request in GetToken. The constructor
    ''' makes no network call, so InitConnect must run before BatchVoiceConvert has a token to send.
    ''' </summary>
    Private apiKey As String = ""
    Private secretKey As String = ""
    ''' <summary>
    ''' Elapsed calls InitConnect, which fetches a new token and sets the next interval.
    ''' System.Timers.Timer raises Elapsed on a thread-pool thread, so tokenResult can be replaced
    ''' while a conversion is running.
    ''' </summary>
    Private WithEvents reGenerateTokeyTimer As New System.Timers.Timer
    ''' <summary>
    ''' Every GetToken call replaces this, whether it succeeded or not.
    ''' </summary>
    Private tokenResult As New ClassBaiduVoiceTokenResult

    Public Sub New(ByVal apiKey As String, ByVal secretKey As String)
        Me.apiKey = apiKey
        Me.secretKey = secretKey
    End Sub

    ''' <summary>
    ''' 获取token，成功后按 expires_in（秒）定时重新获取
    ''' </summary>
    Public Sub InitConnect()
        Dim r = GetToken()
        ' On failure the timer is left unchanged. After a first failed call it never starts, so
        ' nothing retries. When the timer triggered the call, it keeps its old interval and tries
        ' again after that period.
        If r.success Then
            ' For example, expires_in 2592000 seconds gives 2,592,000,000 ms, which is capped to
            ' 2,147,483,647 ms (about 24.8 days), so renewal comes before expiry.
            With reGenerateTokeyTimer
                ' Timer.Interval is in milliseconds and may not pass Int32.MaxValue (about 24 days).
                .Interval = Math.Min(CDbl(r.expires_in) * 1000, Integer.MaxValue)
                .Start()
            End With
        End If
    End Sub

    Private Sub reGenerateTokeyTimer_Elapsed(sender As Object, e As System.Timers.ElapsedEventArgs) Handles reGenerateTokeyTimer.Elapsed
        InitConnect()
    End Sub

    ''' <summary>
    ''' 同步获取token；失败时 success 为 False
    ''' </summary>
    Private Function GetToken() As ClassBaiduVoiceTokenResult
        Dim r As New ClassBaiduVoiceTokenResult
        Try
            ' UrlEncode keeps characters such as &, = or + in a key from breaking the query
            ' string.
            Dim url As String = String.Format("{0}?grant_type=client_credentials&client_id={1}&client_secret={2}", TokenUrl, System.Web.HttpUtility.UrlEncode(apiKey), System.Web.HttpUtility.UrlEncode(secretKey))
            Dim req As HttpWebRequest = WebRequest.Create(url)
            ' GetResponse throws WebException on a timeout or a non-success HTTP status, and the
            ' first Catch handles it.
            req.Timeout = 30000
            Using sr As New StreamReader(req.GetResponse.GetResponseStream)
                Dim setting = New JsonSerializerSettings() With {.NullValueHandling = NullValueHandling.Ignore}
                ' Ignoring nulls keeps the property defaults when the reply has null fields.
                r = JsonConvert.DeserializeObject(Of ClassBaiduVoiceTokenResult)(sr.ReadToEnd, setting)
                ' The reply has no success flag; a reply carrying a token counts as success.
                r.success = r.access_token.Length > 0
            End Using
        Catch ex As WebException
            ' A refused key (HTTP 401) or no answer: no token, success stays False.
            r = New ClassBaiduVoiceTokenResult
        Catch ex As Exception
            ' Other failures, such as unreadable JSON, are logged as Critical under this source
            ' name.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassBaiduVoiceInterfaceManager_GetToken")
            r = New ClassBaiduVoiceTokenResult
        End Try
        ' Storing a failed result too means BatchVoiceConvert then sends that result's token.
        tokenResult = r
        Return r
    End Function

    ''' <summary>
    ''' 语音识别，阻塞到服务回答。data 是整段语音；rate 为 8000 或 16000
    ''' </summary>
    Public Function BatchVoiceConvert(ByVal format As EnumBaiduVoiceFormat, ByVal rate As EnumBaiduVoiceSampleRate, ByVal data As Byte()) As ClassBaiduVoiceConvertResult
        Dim r As New ClassBaiduVoiceConvertResult
        Try
            ' x_flac is sent as x-flac.
            Dim body As String = JsonConvert.SerializeObject(New With {
                .format = format.ToString.Replace("_", "-"),
                .rate = CInt(rate),
                .channel = 1,
                .token = tokenResult.access_token,
                .cuid = Environment.MachineName,
                .len = data.Length,
                .speech = Convert.ToBase64String(data)})
            ' len is the raw byte count and speech is Base64, so 3200 bytes of audio give len 3200
            ' and a 4268-character speech field.
            Dim bytes() As Byte = System.Text.Encoding.UTF8.GetBytes(body)
            Dim req As HttpWebRequest = WebRequest.Create(VoiceUrl)
            With req
                .Method = "POST"
                .ContentType = "application/json; charset=utf-8"
                ' ContentLength must be set before GetRequestStream and must match the bytes
                ' written.
                .ContentLength = bytes.Length
                .Timeout = 60000
                ' Closing the request stream completes the body before GetResponse reads the
                ' reply.
                Using rs = .GetRequestStream
                    rs.Write(bytes, 0, bytes.Length)
                End Using
                Using sr As New StreamReader(.GetResponse.GetResponseStream)
                    Dim setting = New JsonSerializerSettings() With {.NullValueHandling = NullValueHandling.Ignore}
                    r = JsonConvert.DeserializeObject(Of ClassBaiduVoiceConvertResult)(sr.ReadToEnd, setting)
                    ' err_no is an Integer, so a reply that omits it keeps 0 and counts as
                    ' success.
                    r.success = (r.err_no = 0)
                End Using
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchVoiceConvert")
            ' err_no stays 0 here, so callers must check success rather than err_no. This path
            ' also catches HTTP errors and a null data argument.
            r = New ClassBaiduVoiceConvertResult
            r.success = False
            r.err_msg = ex.Message
        End Try
        Return r
    End Function
End Class
End Namespace
