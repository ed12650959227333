' Looks up addresses for longitude/latitude pairs over HTTP and reports each answer through
' events. GetMapAbcAddr(lng, lat, rowindex) only queues the pair. A one-second timer takes one
' pair per tick and hands it to BatchGetMapAbcAddr, which starts the request. The IAsyncResult
' overload of GetMapAbcAddr then reads the reply, parses it into MapAbcAddrResult and raises
' recMapAbcAddr. The queue is shared between callers and the timer thread, so every access goes
' through requestCacheLock. BatchGetMapAbcAddrRow and GetMapAbcAddrRow follow the same shape
' against the AMap v3 endpoint and raise recMapAbcAddrRow.
Imports Newtonsoft.Json
Imports System.IO

Namespace Mapabc
Public Class ClassMapAbcApi
    ''' <summary>
    ''' Mapabc 逆地理编码接口的地址，可改到别的服务（例如本机的替身）
    ''' </summary>
    Public Shared Property MapAbcBaseUrl As String = "http://apis.mapabc.com"
    ''' <summary>
    ''' 高德逆地理编码接口的地址
    ''' </summary>
    Public Shared Property AmapBaseUrl As String = "http://restapi.amap.com"

    ''' <summary>
    ''' Sent as the key parameter of every request; only the constructor sets it.
    ''' </summary>
    Private MapAbcKey As String = ""
    ''' <summary>
    ''' WithEvents lets checkTimer_Elapsed handle Elapsed; the timer is the only consumer of
    ''' requestCache.
    ''' </summary>
    Private WithEvents checkTimer As New Timers.Timer
    ''' <summary>
    ''' Pending coordinates in arrival order, with longitude as Key and latitude as Value.
    ''' </summary>
    Private requestCache As New Queue(Of KeyValuePair(Of Double, Double))
    Private ReadOnly requestCacheLock As New Object
    ''' <summary>
    ''' The timer gets its interval here but stays off; the first call to GetMapAbcAddr starts it.
    ''' </summary>
    Public Sub New(key As String)
        MapAbcKey = key
        requestCache.Clear()
        With checkTimer
            .Interval = 1000
        End With
    End Sub
    ''' <summary>
    ''' Returns at once without a network call; the lookup happens on a later timer tick and its
    ''' result arrives only through recMapAbcAddr. A pair with a zero or negative coordinate, e.g.
    ''' (0, 30.5), is dropped with no event.
    ''' </summary>
    Public Sub GetMapAbcAddr(lng As Double, lat As Double, rowindex As Integer)
        Try
            If (lng <= 0 Or lat <= 0) Then
                Exit Sub
            End If
            SyncLock requestCacheLock
                requestCache.Enqueue(New KeyValuePair(Of Double, Double)(lng, lat))
                ' Enabling inside the lock means a tick that finds the queue empty and stops the
                ' timer cannot interleave with this enqueue, so a queued pair is not left behind a
                ' stopped timer.
                If checkTimer.Enabled = False Then
                    checkTimer.Enabled = True
                End If
            End SyncLock
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetMapAbcAddr")
        End Try
    End Sub
    Private Sub BatchGetMapAbcAddr(lng As Double, lat As Double)
        Try
            ' {0} and {1} fill region as longitude then latitude, and {2} carries the key; the
            ' host is read from MapAbcBaseUrl on each call, so changing it redirects later
            ' requests.
            Dim req As System.Net.HttpWebRequest = System.Net.HttpWebRequest.Create(String.Format(MapAbcBaseUrl & "/rgeocode/simple?resType=json&encode=utf-8&range=2000&roadnum=3&crossnum=2&poinum=2&retvalue=0&key={2}&sid=7001&region={0},{1}&rid=76182", lng, lat, MapAbcKey))
            ' The callback reads the state array back by index, so the order req, lng, lat is a
            ' contract; AddressOf binds to the IAsyncResult overload, the one matching
            ' AsyncCallback.
            req.BeginGetResponse(AddressOf GetMapAbcAddr, New Object() {req, lng, lat})
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetMapAbcAddr")
        End Try
    End Sub
    ''' <summary>
    ''' Runs on a thread-pool thread when the response is ready, so recMapAbcAddr handlers run there
    ''' too. Any failure, including an HTTP error thrown by EndGetResponse or unparsable JSON, is
    ''' logged and no event is raised.
    ''' </summary>
    Private Sub GetMapAbcAddr(ByVal ir As IAsyncResult)
        Try
            Dim req As System.Net.HttpWebRequest = CType(ir.AsyncState(0), System.Net.HttpWebRequest)
            ' AsyncState is indexed through late binding, relying on the array built in
            ' BatchGetMapAbcAddr.
            Dim dlng As Double = ir.AsyncState(1)
            Dim dlat As Double = ir.AsyncState(2)
            Using resp As New IO.StreamReader(req.EndGetResponse(ir).GetResponseStream, True)
                Dim text As String = resp.ReadToEnd()
                ' Mid is 1-based, so indexBegin points at the first "{" itself. The length passed
                ' spans from the first "{" to the last "}". For example, "({a})" gives start 2 and
                ' length 3, which yields "{a}".
                Dim indexBegin As Integer = text.IndexOf("{") + 1
                Dim indexEnd As Integer = text.LastIndexOf("}")
                text = Mid(text, indexBegin, indexEnd - indexBegin + 2)
                Dim MapAbcAddrResult As MapAbcAddrResult = Newtonsoft.Json.JsonConvert.DeserializeObject(Of MapAbcAddrResult)(text)
                Dim recommandStr As String = ""
                ' With count 0 the suggestion stays empty; otherwise it is the text of the first
                ' list entry.
                If MapAbcAddrResult.count > 0 Then
                    recommandStr = MapAbcAddrResult.list(0).ToString
                End If
                RaiseEvent recMapAbcAddr(ir, MapAbcAddrResult, dlng, dlat, recommandStr)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetMapAbcAddr")
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as BatchGetMapAbcAddr against the AMap v3 regeo endpoint, with rowIndex carried
    ''' in the state array so the handler can tie the result to the caller's row.
    ''' </summary>
    Private Sub BatchGetMapAbcAddrRow(lng As Double, lat As Double, rowIndex As Integer)
        Try
            Dim req As System.Net.HttpWebRequest = System.Net.HttpWebRequest.Create(String.Format(AmapBaseUrl & "/v3/geocode/regeo?location={0},{1}&key={2}&s=rsv3&radius=1000&extensions=all", lng, lat, MapAbcKey))
            req.BeginGetResponse(AddressOf GetMapAbcAddrRow, New Object() {req, lng, lat, rowIndex})
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetMapAbcAddr")
        End Try
    End Sub
    Private Sub GetMapAbcAddrRow(ByVal ir As IAsyncResult)
        Try
            Dim req As System.Net.HttpWebRequest = CType(ir.AsyncState(0), System.Net.HttpWebRequest)
            Dim dlng As Double = ir.AsyncState(1)
            Dim dlat As Double = ir.AsyncState(2)
            Dim rowIndex As Integer = ir.AsyncState(3)
            Using resp As New IO.StreamReader(req.EndGetResponse(ir).GetResponseStream, True)
                Dim text As String = resp.ReadToEnd()
                ' Every empty array becomes an empty single-quoted string, which Json.NET reads as
                ' a string. The next three lines turn pois, roads and roadinters back into empty
                ' arrays. For example, "x":[] ends as "x":'' while "pois":[] is restored.
                text = text.Replace("[]", "''")
                text = text.Replace("pois"":''", "pois"":[]")
                text = text.Replace("roads"":''", "roads"":[]")
                text = text.Replace("roadinters"":''", "roadinters"":[]")

                Dim MapAbcAddrResult As MapAbcAddrResult = Newtonsoft.Json.JsonConvert.DeserializeObject(Of MapAbcAddrResult)(text)
                Dim recommandStr As String = ""
                ' recommandStr is always empty here; rowIndex is the value given to
                ' BatchGetMapAbcAddrRow.
                RaiseEvent recMapAbcAddrRow(ir, MapAbcAddrResult, dlng, dlat, recommandStr, rowIndex)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetMapAbcAddr")
        End Try
    End Sub

    Public Event recMapAbcAddr(o As Object, MapAbcAddrResult As MapAbcAddrResult, lng As Double, lat As Double, recommandStr As String)
    Public Event recMapAbcAddrRow(o As Object, MapAbcAddrResult As MapAbcAddrResult, lng As Double, lat As Double, recommandStr As String, rowIndex As Integer)
    ''' <summary>
    ''' Takes one queued pair per tick, so with the one-second interval requests leave about once a
    ''' second however fast callers enqueue; once the queue drains the timer stops itself until the
    ''' next enqueue.
    ''' </summary>
    Private Sub checkTimer_Elapsed(sender As Object, e As System.Timers.ElapsedEventArgs) Handles checkTimer.Elapsed
        Try
            SyncLock requestCacheLock
                If requestCache.Count > 0 Then
                    Dim kvp As KeyValuePair(Of Double, Double) = requestCache.Dequeue
                    BatchGetMapAbcAddr(kvp.Key, kvp.Value)
                Else
                    checkTimer.Enabled = False
                End If
            End SyncLock
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "checkTimer_Elapsed")
        End Try
    End Sub
End Class
End Namespace
