' Fetches two kinds of weather data over HTTP for a longitude/latitude pair and hands the results
' to callers either through events or through blocking calls. The two async classes build a
' request URL, start it with BeginGetResponse, and in the callback deserialize the JSON body and
' raise RcvWeather with a result whose success flag reports the outcome. The two interface classes
' wrap them: GetWeather clears shared fields and resets an AutoResetEvent, starts the request, and
' then waits up to three minutes for the event handler to store the result and signal. Failure
' paths in the callbacks also raise the event, with success False, so a waiting caller does not
' have to sit out the full timeout.
Imports System.Net
Imports System.IO
Imports Newtonsoft.Json

Namespace ZenriRen
Public Class ClassZenriRenWeatherGetYuJingAsync
    
    Public Event RcvWeather(ByVal o As Object, ByVal tokenResult As ClassZenrirenWeatherYuJingWeek)
    Public Sub GetWeather(lng As Decimal, lat As Decimal)
        ' The placeholders are swapped relative to the arguments, so lat comes first in the path:
        ' lng 120.5 and lat 30.2 give ".../records/lat=30.2&lon=120.5/".
        Dim url As String = String.Format(ClassZenriRenWebApiAddress.WeatherWarningBaseUrl & "/warning/v0/general/records/lat={1}&lon={0}/", lng, lat)
        Dim request As HttpWebRequest = WebRequest.Create(url)
        With request
            ' The request and URL are packed into an object array as the async state, and the
            ' callback reads them back by index 0 and 1, so this order must match.
            .BeginGetResponse(AddressOf GetWeatherAsync, New Object() {request, url})
        End With
    End Sub
    ''' <summary>
    ''' Runs as the BeginGetResponse callback, so RcvWeather handlers run on that thread, not on the
    ''' thread that called GetWeather.
    ''' </summary>
    Private Sub GetWeatherAsync(ByVal ir As IAsyncResult)
        Dim req As HttpWebRequest, url As String
        Try
            req = ir.AsyncState(0)
            url = ir.AsyncState(1)
            With req
                ' EndGetResponse throws WebException for network failures and non-success HTTP
                ' status codes, which sends control to the first Catch.
                Using sr As New StreamReader(.EndGetResponse(ir).GetResponseStream())
                    Dim JsonSetting As JsonSerializerSettings = New JsonSerializerSettings
                    JsonSetting.NullValueHandling = NullValueHandling.Ignore

                    Dim rec As String = sr.ReadToEnd
                    ' The body is expected to be a JSON array of day records. A body of "null" or
                    ' an empty body deserializes to Nothing and takes the failure branch.
                    Dim rep As List(Of ClassZenrirenWeatherYuJingDay) = JsonConvert.DeserializeObject(Of List(Of ClassZenrirenWeatherYuJingDay))(rec, JsonSetting)
                    If rep IsNot Nothing Then
                        Dim dailyweatheritem As ClassZenrirenWeatherYuJingWeek = New ClassZenrirenWeatherYuJingWeek()
                        dailyweatheritem.success = True
                        ' The raw JSON text is kept in weather alongside the parsed list.
                        dailyweatheritem.weather = rec
                        dailyweatheritem.dailyWeather = rep
                        RaiseEvent RcvWeather(Me, dailyweatheritem)
                    Else
                        Dim weatherempty As New ClassZenrirenWeatherYuJingWeek()
                        weatherempty.weather = ""
                        weatherempty.success = False
                        RaiseEvent RcvWeather(Me, weatherempty)
                    End If
                End Using
            End With
        Catch webex As WebException

            Dim weatherfail As New ClassZenrirenWeatherYuJingWeek()
            weatherfail.weather = ""
            weatherfail.success = False
            RaiseEvent RcvWeather(Me, weatherfail)
           
        Catch ex As Exception
            ' Any other error, such as malformed JSON, is logged at Critical level before failure
            ' is reported.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenWeatherGetYuJingAsync")
            Dim weatherfailex As New ClassZenrirenWeatherYuJingWeek()
            weatherfailex.weather = ""
            weatherfailex.success = False
            RaiseEvent RcvWeather(Me, weatherfailex)
        End Try
       

    End Sub
End Class
Public Class ClassZenriRenWeatherGetAsync
    Public Event RcvWeather(ByVal o As Object, ByVal tokenResult As ClassZenrirenWeatherResult)
    Public Sub GetWeather(lng As Decimal, lat As Decimal, token As String)
        ' The token goes last in the query string, which the log trimming in the callback relies
        ' on.
        Dim url As String = String.Format(ClassZenriRenWebApiAddress.WeatherBaseUrl & "/wf_week?isutc=0&lon={0}&lat={1}&token={2}", lng, lat, token)
        Dim request As HttpWebRequest = WebRequest.Create(url)
        With request
            .BeginGetResponse(AddressOf GetWeatherAsync, New Object() {request, url})
        End With
    End Sub
    Private Sub GetWeatherAsync(ByVal ir As IAsyncResult)
        Dim req As HttpWebRequest, url As String
        Try
            req = ir.AsyncState(0)
            url = ir.AsyncState(1)
            With req
                Using sr As New StreamReader(.EndGetResponse(ir).GetResponseStream())
                    Dim JsonSetting As JsonSerializerSettings = New JsonSerializerSettings
                    JsonSetting.NullValueHandling = NullValueHandling.Ignore

                    Dim rec As String = sr.ReadToEnd
                    Dim rep As ClassZenrirenWeatherResult = JsonConvert.DeserializeObject(Of ClassZenrirenWeatherResult)(rec, JsonSetting)
                    If rep IsNot Nothing Then
                        rep.success = True
                        RaiseEvent RcvWeather(Me, rep)
                    Else
                        Dim weatherempty As New ClassZenrirenWeatherResult()
                        weatherempty.success = False
                        RaiseEvent RcvWeather(Me, weatherempty)
                    End If
                    ' The log entry is written only after RaiseEvent, so handlers see the result
                    ' first. Everything from "&token=" onward is cut off, and since the token is
                    ' the last parameter, only the token is lost.
                    Dim tokenPos As Integer = url.IndexOf("&token=")
                    My.Application.Log.WriteEntry(String.Format("http post:{0},recStr:{1}", If(tokenPos >= 0, url.Substring(0, tokenPos), url), rec))
                End Using
            End With
        Catch webex As WebException

            Dim weatherfail As New ClassZenrirenWeatherResult()
            weatherfail.success = False
            RaiseEvent RcvWeather(Me, weatherfail)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenWeatherGetAsync")
            Dim weatherfailex As New ClassZenrirenWeatherResult()
            weatherfailex.success = False
            RaiseEvent RcvWeather(Me, weatherfailex)
        End Try


    End Sub
End Class
Public Class ClassZenriRenWeatherGetInterface
    ''' <summary>
    ''' WithEvents lets the Handles clause below bind getWeatherInterface_RcvWeather to this
    ''' instance's event.
    ''' </summary>
    Private WithEvents getWeatherInterface As New ClassZenriRenWeatherGetAsync
    Private weatherSp As New Threading.AutoResetEvent(False)
    Private hasRecWeatherResult As Boolean
    Private wr As New ClassZenrirenWeatherResult
    Public Function GetWeather(lng As Decimal, lat As Decimal, token As String) As ClassZenrirenWeatherResult
        Try

            ' hasRecWeatherResult tells a result delivered by the handler apart from a timeout, so
            ' it must be cleared before the request starts.
            hasRecWeatherResult = False
            wr = New ClassZenrirenWeatherResult
            weatherSp.Reset()
            getWeatherInterface.GetWeather(lng, lat, token)
            ' Waits 3 * 60 * 1000 = 180000 ms. The return value of WaitOne is ignored, and the
            ' outcome is read from the flag instead.
            weatherSp.WaitOne(3 * 60 * 1000)
            If hasRecWeatherResult Then
                Return wr
            Else
                ' On timeout, the fresh result created above is returned with success False.
                wr.success = False
                Return wr
            End If

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenWeatherGetInterface _GetToken")
            weatherSp.Set()
        End Try
        ' Nothing is reached only when the Try block throws.
        Return Nothing
    End Function
    ''' <summary>
    ''' Stores the result before calling Set, so GetWeather reads the new value once it wakes.
    ''' </summary>
    Private Sub getWeatherInterface_RcvWeather(ByVal o As Object, ByVal weatherResult As ClassZenrirenWeatherResult) Handles getWeatherInterface.RcvWeather
        hasRecWeatherResult = True
        wr = weatherResult
        weatherSp.Set()

    End Sub
End Class
Public Class ClassZenriRenWeatherGetYuJingInterface
    Private WithEvents getWeatherInterface As New ClassZenriRenWeatherGetYuJingAsync
    Private weatherSp As New Threading.AutoResetEvent(False)
    Private hasRecWeatherResult As Boolean
    Private wr As New ClassZenrirenWeatherYuJingWeek
    ''' <summary>
    ''' Same wait-for-event pattern as ClassZenriRenWeatherGetInterface, but for warning records,
    ''' and no token is needed.
    ''' </summary>
    Public Function GetWeather(lng As Decimal, lat As Decimal) As ClassZenrirenWeatherYuJingWeek
        Try

            hasRecWeatherResult = False
            wr = New ClassZenrirenWeatherYuJingWeek
            weatherSp.Reset()
            getWeatherInterface.GetWeather(lng, lat)
            weatherSp.WaitOne(3 * 60 * 1000)
            If hasRecWeatherResult Then
                Return wr
            Else
                wr.success = False
                Return wr
            End If

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenWeatherGetYuJingInterface GetWeather")
            weatherSp.Set()
        End Try
        Return Nothing
    End Function
    Private Sub getWeatherInterface_RcvWeather(ByVal o As Object, ByVal weatherResult As ClassZenrirenWeatherYuJingWeek) Handles getWeatherInterface.RcvWeather
        hasRecWeatherResult = True
        wr = weatherResult
        weatherSp.Set()

    End Sub

End Class
End Namespace
