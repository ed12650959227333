' Looks up street addresses for longitude/latitude pairs through the Tencent map reverse-geocoding
' web service and reports them through the recQQAddr event. GetQQAddr only queues a coordinate
' pair. A one-second timer then dequeues one pair per tick, converts it and starts an asynchronous
' HTTP request. The callback deserializes the JSON into the qqAddrResult class tree and builds a
' one-line description. The queue is shared between callers and the timer thread and is guarded by
' SyncLock; the timer switches itself off when the queue drains, and GetQQAddr switches it back
' on.
Imports System.Net
Imports Newtonsoft.Json
Imports WindowsControlLibrary.Mapx
Imports WindowsControlLibrary.QQApi

Namespace QQApi
''' <summary>
''' Root of the deserialized JSON response; the callback treats only status 0 as success.
''' </summary>
Public Class qqAddrResult
    Public Property result As New result
    Public Property message As String
    Public Property status As Integer
End Class
Public Class result
    Public Property location As New location
    Public Property address As String
    Public Property formatted_addresses As New formatted_addresses
    Public Property address_component As New QQApi.address_component
    Public Property ad_info As New QQApi.ad_info

    Public Property address_reference As New address_reference
    Public Property pois As QQApi.Poi()
End Class
''' <summary>
''' Nearby point of interest; the first entry in result.pois is appended to the description.
''' </summary>
Public Class Poi
    Public Property id As String
    Public Property title As String
    Public Property address As String
    Public Property category As String
    Public Property location As location
    ''' <summary>
    ''' 距离，单位是米
    ''' </summary>
    Public Property _distance As Double
End Class
Public Class formatted_addresses
    Public Property rough As String
    Public Property recommend As String
End Class
''' <summary>
''' Shares district, city, province and nation with ad_info through basicAddr.
''' </summary>
Public Class address_component
    Inherits basicAddr
    Public Property street_number As String
    Public Property street As String
End Class
Public Class ad_info
    Inherits basicAddr
    Public Property location As New location
    Public Property name As String
    Public Property adcode As String
End Class
Public Class basicAddr
    Public Property district As String
    Public Property city As String
    Public Property province As String
    Public Property nation As String
End Class
Public Class address_reference
    Public Property town As New townVill
    Public Property village As New townVill
End Class
Public Class townVill
    ''' <summary>
    ''' Returns an empty string for a blank or missing title, because VB Trim treats Nothing as
    ''' empty. Otherwise it returns title, direction and distance in kilometres to two decimals, for
    ''' example 1234 m gives "1.23".
    ''' </summary>
    Public Overrides Function ToString() As String
        If Trim(title).Length = 0 Then Return ""
        Return _
            String.Format("{0} {1} {2}千米", title, _dir_desc, (_distance / 1000.0).ToString("f2"))
    End Function
    ''' <summary>
    ''' The leading underscores match the JSON key names, since Json.NET binds by property name.
    ''' </summary>
    Public Property _dir_desc As String
    ''' <summary>
    ''' 距离，单位是米
    ''' </summary>
    Public Property _distance As Double
    Public Property location As New location
    Public Property title As String
End Class
Public Class location
    Public Property lng As Double
    Public Property lat As Double
End Class

Public Class ClassQQApi
    ''' <summary>
    ''' 接口的地址，可改到别的服务（例如本机的替身）
    ''' </summary>
    Public Shared Property BaseUrl As String = "http://apis.map.qq.com"

    ''' <summary>
    ''' Map service key that is added to every request URL.
    ''' </summary>
    Private qqKey As String = ""
    Private WithEvents checkTimer As New Timers.Timer
    ''' <summary>
    ''' Pending (lng, lat) pairs, filled by GetQQAddr and drained by checkTimer_Elapsed under
    ''' SyncLock on the queue itself.
    ''' </summary>
    Private requestCache As New Queue(Of KeyValuePair(Of Double, Double))
    Public Sub New(key As String)
        qqKey = key
        requestCache.Clear()
        ' With the default AutoReset, the timer fires every second while enabled, so at most one
        ' request starts per tick.
        checkTimer.Interval = 1000
    End Sub
    Public Sub GetQQAddr(lng As Double, lat As Double)
        Try
            ' Zero or negative coordinates are ignored, which also drops positions in the western
            ' and southern hemispheres.
            If lng <= 0 Or lat <= 0 Then Return

            SyncLock requestCache
                requestCache.Enqueue(New KeyValuePair(Of Double, Double)(lng, lat))
                ' Enabling the timer inside the lock pairs with the timer disabling itself inside
                ' the same lock, so a queued pair is not left behind with the timer off.
                If checkTimer.Enabled = False Then
                    checkTimer.Enabled = True
                End If
            End SyncLock
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetQQAddr")
        End Try
    End Sub
    ''' <summary>
    ''' Issues one request for a dequeued pair.
    ''' </summary>
    Private Sub BatchGetQQAddr(lng As Double, lat As Double)
        Try
            ' The unconverted coordinates are kept so the event reports the values the caller
            ' queued.
            Dim dlng = lng
            Dim dlat = lat
            '逆转换为火星坐标，否则腾讯返回的地址会偏北2~4个路
            DeCorrectLngLat(EnumIsGoogleMap.notGoogleSate, lng, lat)
            ' The service expects latitude first, then longitude.
            Dim req As HttpWebRequest = WebRequest.Create(String.Format(BaseUrl & "/ws/geocoder/v1/?location={0},{1}&key={2}&get_poi=1", lat, lng, qqKey))
            With req
                ' The state array carries the request and the original coordinates to the
                ' callback, which reads back items 0, 1 and 2.
                .BeginGetResponse(AddressOf GetQQAddr, New Object() {req, dlng, dlat})
            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetQQAddr")
        End Try
    End Sub
    ''' <summary>
    ''' Runs on a thread-pool thread when the response arrives, so recQQAddr handlers run off the
    ''' caller's thread.
    ''' </summary>
    Private Sub GetQQAddr(ir As IAsyncResult)
        Try


            Dim req As HttpWebRequest = ir.AsyncState(0)
            Dim dlng As Double = ir.AsyncState(1)
            Dim dlat As Double = ir.AsyncState(2)
            Using reader = New System.IO.StreamReader(req.EndGetResponse(ir).GetResponseStream())
                Dim respText = reader.ReadToEnd()
                Dim re = JsonConvert.DeserializeObject(Of qqAddrResult)(respText)
                Dim recommandStr As String = ""
                ' On a nonzero status the event still fires, with recommandStr empty.
                If re.status = 0 Then
                    With re
                        recommandStr = .result.address + " " + .result.address_reference.town.ToString + " " + .result.address_reference.village.ToString
                        ' A response without a pois array makes Length throw; the exception is
                        ' logged and no event is raised.
                        If .result.pois.Length > 0 Then
                            Dim pi = .result.pois(0)
                            recommandStr += String.Format(" 离{0}{1}千米", pi.title, (pi._distance / 1000.0).ToString("f2"))
                        End If
                    End With
                End If
                ' The IAsyncResult is passed as the sender argument.
                RaiseEvent recQQAddr(ir, re, dlng, dlat, recommandStr)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetQQAddr")
        End Try
    End Sub

    Public Event recQQAddr(ByVal o As Object, ByVal qqAddrResult As QQApi.qqAddrResult, ByVal lng As Double, ByVal lat As Double, ByVal recommandStr As String)

    Private Sub checkTimer_Elapsed(sender As Object, e As System.Timers.ElapsedEventArgs) Handles checkTimer.Elapsed
        Try
            Dim qq As KeyValuePair(Of Double, Double)
            Dim hasReq As Boolean = False
            SyncLock requestCache
                ' An empty queue turns the timer off, and the next GetQQAddr call turns it back
                ' on.
                If requestCache.Count > 0 Then
                    qq = requestCache.Dequeue
                    hasReq = True
                Else
                    checkTimer.Enabled = False
                End If
            End SyncLock
            ' The request is started after the lock is released, so queueing callers are not
            ' blocked by it.
            If hasReq Then BatchGetQQAddr(qq.Key, qq.Value)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "checkTimer_Elapsed")
        End Try

    End Sub
End Class
End Namespace
