' Gets an access token from the weather web API and uses it to fetch weather data for a longitude
' and latitude. The manager turns the asynchronous token request into a blocking call: GetToken
' resets an AutoResetEvent, starts the request and waits while the request's callback raises
' GetToken, whose handler stores the result and signals the event. InitConnect must run first so
' tokenResult holds a successful token; until then GetWeather returns an empty result. After a
' success, a timer calls InitConnect again to renew the token, and GetYujing does not use the
' token.
Imports Newtonsoft.Json

Namespace ZenriRen
Public Class ClassZenrirenWeatherManager
    ''' <summary>
    ''' System.Timers.Timer raises Elapsed on a thread-pool thread and repeats by default, so each
    ''' renewal runs off the caller's thread.
    ''' </summary>
    Private WithEvents reGenerateTokeyTimer As New System.Timers.Timer
    Private WithEvents tokenInterface As New ClassZenriRenWeatherGetTokenAsync()

    ''' <summary>
    ''' The event, flag and result below are shared between the thread waiting in GetToken and the
    ''' thread running the web callback.
    ''' </summary>
    Private tokenSp As New Threading.AutoResetEvent(False)
    Private hasRecTokenResult As Boolean
    Private tokenResult As New ClassZenriRenWeatherTokenResult

    Public Sub New()

    End Sub

    ''' <summary>
    ''' 初始化 获取token定时器
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub InitConnect()
        Dim r = GetToken()
        If r Is Nothing Then Exit Sub
        ' Only a successful token sets the interval and starts the timer; the interval is in
        ' milliseconds, so a duration of "7200000" renews after two hours.
        If r.success Then
            With reGenerateTokeyTimer
                .Interval = CDbl(r.duration)
                .Start()
            End With
        End If
    End Sub

    ''' <summary>
    ''' 定时器，定时请求获取token
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub reGenerateTokeyTimer_Elapsed(sender As Object, e As System.Timers.ElapsedEventArgs) Handles reGenerateTokeyTimer.Elapsed
        InitConnect()
    End Sub

    ''' <summary>
    ''' 获取天气
    ''' </summary>
    ''' <param name="lng"></param>
    ''' <param name="lat"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetWeather(ByVal lng As Decimal, ByVal lat As Decimal) As ClassZenrirenWeatherResult
        Try
            ' success is False before the first token arrives and after a failed or timed-out
            ' fetch, so the result is a new object whose success is False.
            If tokenResult.success Then
                Dim wtdata = New ClassZenriRenWeatherGetInterface()
                Return wtdata.GetWeather(lng, lat, tokenResult.token)
            Else
                Return New ClassZenrirenWeatherResult
            End If

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenWeatherManager _GetToken")
            tokenSp.Set()

        End Try
        Return Nothing
    End Function

    Public Function GetYujing(ByVal lng As Decimal, ByVal lat As Decimal) As ClassZenrirenWeatherYuJingWeek
        Try
            Dim wtdata = New ClassZenriRenWeatherGetYuJingInterface()
            Return wtdata.GetWeather(lng, lat)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenWeatherManager GetYujing")
            tokenSp.Set()

        End Try
        Return Nothing
    End Function


    Private Function GetToken() As ClassZenriRenWeatherTokenResult
        Try
            ' The flag and the event are cleared before the request starts, so an earlier Set
            ' cannot end this wait at once.
            hasRecTokenResult = False
            tokenSp.Reset()
            tokenInterface.GetAccessToken()
            ' Waits at most 180,000 ms (three minutes); on a timeout the flag stays False.
            tokenSp.WaitOne(3 * 60000)
            If hasRecTokenResult Then
                Return tokenResult
            Else
                ' On a timeout this marks the shared tokenResult as failed, so GetWeather stops
                ' using the older token too.
                tokenResult.success = False
                Return tokenResult
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenWeatherManager _GetToken")
            tokenSp.Set()

        End Try
        Return Nothing
    End Function

    Private Sub tokenInterface_GetToken(ByVal o As Object, ByVal result As ClassZenriRenWeatherTokenResult) Handles tokenInterface.GetToken
        ' The flag is set before the event is signalled, so the waiting thread sees True once
        ' WaitOne returns.
        hasRecTokenResult = True
        tokenResult = result
        tokenSp.Set()
    End Sub
End Class

Public Class ClassZenrirenWeatherResult

    Public Property success As Boolean
    Public Property wspd_gread_min As Decimal()
    Public Property wspd_gread_max As Decimal()
    Public Property RH2m_min As Decimal()
    Public Property RH2m_max As Decimal()
    Public Property wspd_min As Decimal()
    Public Property wspd_max As Decimal()
    Public Property Td2m_min As Decimal()
    Public Property Td2m_max As Decimal()
    Public Property times_start As ULong()
    Public Property WeatherCode_stat As Decimal()
    Public Property wdir_cn_stat As String()
    Public Property wea_types_stat As String()

End Class

''' <summary>
'''   异步获取token
''' </summary>
''' <remarks></remarks>
Public Class ClassZenriRenWeatherGetTokenAsync
    Public Event GetToken(ByVal o As Object, ByVal tokenResult As ClassZenriRenWeatherTokenResult)
    Public Sub GetAccessToken()
        Dim urlStr As String = String.Format(ClassZenriRenWebApiAddress.WeatherBaseUrl & "/token/api/createToken")

        Dim req As Net.HttpWebRequest = Net.HttpWebRequest.Create(urlStr)
        With req
            .Credentials = New Net.NetworkCredential(My.Settings.appWeatherUser, My.Settings.appWeatherPass)
            ' The request and the URL go in an object array as AsyncState, so the callback can
            ' finish the request and log the URL.
            .BeginGetResponse(AddressOf GetTokenResultAsync, New Object() {req, urlStr})
        End With

    End Sub

    Private Sub GetTokenResultAsync(ir As IAsyncResult)
        Try
            Dim req As Net.HttpWebRequest = ir.AsyncState(0)
            Dim urlStr As String = ir.AsyncState(1)

            ''获取网络信息
            With req
                ' EndGetResponse throws WebException for network errors and error status codes,
                ' and the first Catch handles those.
                Using sr As New IO.StreamReader(.EndGetResponse(ir).GetResponseStream)
                    Dim setting = New JsonSerializerSettings() With {.NullValueHandling = NullValueHandling.Ignore}
                    Dim recStr = sr.ReadToEnd
                    ' With NullValueHandling.Ignore, JSON nulls leave properties at their
                    ' defaults; any non-null result is marked successful, but a literal null body
                    ' raises no event, so GetToken waits until its timeout.
                    Dim r = JsonConvert.DeserializeObject(Of ClassZenriRenWeatherTokenResult)(recStr, setting)
                    If r IsNot Nothing Then
                        r.success = True
                        RaiseEvent GetToken(Me, r)
                    End If
                    My.Application.Log.WriteEntry(String.Format("http post:{0},recLength:{1}", urlStr, recStr.Length))
                End Using
            End With

        Catch ex As Net.WebException

            ' Web failures are not logged but still raise a failed result, so the waiting caller
            ' returns early and does not sit out the full wait.
            Dim r = New ClassZenriRenWeatherTokenResult
            r.success = False
            RaiseEvent GetToken(Me, r)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenWeatherGetTokenAsync")
            Dim r = New ClassZenriRenWeatherTokenResult
            r.success = False
            RaiseEvent GetToken(Me, r)
        End Try
    End Sub
End Class


Public Class ClassZenriRenWeatherTokenResult
    Public Property success As Boolean
    ''' <summary>
    ''' duration is kept as text and converted with CDbl when InitConnect sets the timer interval.
    ''' </summary>
    Public Property duration As String
    Public Property token As String
End Class
End Namespace
