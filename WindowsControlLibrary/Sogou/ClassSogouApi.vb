' Turns longitude and latitude pairs into address text through a web reverse-geocoding API,
' starting at most one request per second. GetSogouAddr(lng, lat) queues each pair and starts a
' one-second timer. Each tick dequeues one pair and starts an asynchronous HTTP request. The
' callback decodes the GBK JSON reply into SogouAddrResult and builds an address string. It passes
' the caller's coordinates back through the recSogouAddr event. The timer turns itself off on the
' first tick that finds the queue empty.
Imports Newtonsoft.Json
Imports WindowsControlLibrary.Mapx


Namespace Sogou

    Public Class SogouAddrResult
        Public Property status() As String
        Public Property response() As Data
    End Class


    ''' <summary>
    ''' Data is a structure, so response is never Nothing; if the reply has no response, data stays
    ''' Nothing, and the status check tests for that.
    ''' </summary>
    Public Structure Data
        Public Property data() As SogouStru()
    End Structure

    Public Class SogouStru
        Public Property city() As String
        Public Property district() As String
        Public Property pois() As Object
        Public Property province() As String
        Public Property address() As String
    End Class

    Public Class ClassSogouApi
        ''' <summary>
        ''' 接口的地址，可改到别的服务（例如本机的替身）
        ''' </summary>
        Public Shared Property BaseUrl As String = "http://api.go2map.com"

        Private SogouKey As String = ""

        ''' <summary>
        ''' The timer is created disabled, so nothing runs until the first pair is queued.
        ''' </summary>
        Sub New(ByVal key As String)
            SogouKey = key
            requestCache.Clear()
            With checkTimer
                .Interval = 1000
            End With
        End Sub


        ''' <summary>
        ''' System.Timers.Timer raises Elapsed on pool threads, so the enqueue and the dequeue both
        ''' lock requestCache.
        ''' </summary>
        Private WithEvents checkTimer As New System.Timers.Timer

        Private requestCache As New Queue(Of KeyValuePair(Of Double, Double))


        Public Sub GetSogouAddr(ByVal lng As Double, ByVal lat As Double)
            Try
                ' A pair is dropped without notice when either value is zero or negative.
                If lng <= 0 Or lat <= 0 Then Exit Sub
                SyncLock requestCache
                    requestCache.Enqueue(New KeyValuePair(Of Double, Double)(lng, lat))
                    ' A timer that is already running keeps its schedule, so the new pair waits
                    ' its turn in the queue.
                    If checkTimer.Enabled = False Then checkTimer.Enabled = True
                End SyncLock
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetSogouAddr")
            End Try
        End Sub

        Private Sub BatchGetSogouAddr(ByVal lng As Double, ByVal lat As Double)
            Dim lng0 As Double, lat0 As Double


            Try
                ' The copies go into the callback state and the values after DeCorrectLngLat go
                ' into the URL, so the event reports the caller's coordinates.
                lng0 = lng
                lat0 = lat
                DeCorrectLngLat(Mapx.EnumIsGoogleMap.notGoogleSate, lng, lat)

                Dim request As System.Net.HttpWebRequest
                ' The query lists longitude first: lat 39.9 and lng 116.3 give points=116.3,39.9.
                request = System.Net.WebRequest.Create(String.Format(BaseUrl & "/engine/api/regeocoder/json?points={1},{0}&type=1", lat, lng, SogouKey))

                With request
                    ' The state array order of request, lng0 and lat0 must match the indexes that
                    ' the callback reads.
                    .BeginGetResponse(New AsyncCallback(AddressOf GetSogouAddr), New Object() {request, lng0, lat0})
                End With

            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetSogouAddr")
            End Try

        End Sub


        Private Sub GetSogouAddr(ByVal ir As IAsyncResult)
            Try
                Dim request As System.Net.HttpWebRequest
                Dim lng, lat As Double
                request = CType(ir.AsyncState(0), System.Net.HttpWebRequest)
                lng = CType(ir.AsyncState(1), Double)
                lat = CType(ir.AsyncState(2), Double)

                With request
                    Using sr As New System.IO.StreamReader(.EndGetResponse(ir).GetResponseStream(), System.Text.Encoding.GetEncoding("GBK"))
                        Dim SogouResult As SogouAddrResult
                        ' If the request fails or the reply does not deserialize, the Catch logs
                        ' the error and no event is raised for that pair.
                        SogouResult = JsonConvert.DeserializeObject(Of SogouAddrResult)(sr.ReadToEnd())

                        Dim addr As String = ""

                        ' Only the first data entry is used. On any other status, or with no data,
                        ' addr stays empty, but the event still fires.
                        If SogouResult.status = "ok" AndAlso SogouResult.response.data IsNot Nothing AndAlso SogouResult.response.data.Length > 0 Then
                            With SogouResult.response
                                ' The four parts are joined with spaces, for example "A B C D"; an
                                ' empty part leaves two spaces next to each other.
                                addr = .data(0).province & " " & .data(0).city & " " & .data(0).district & " " & .data(0).address
                            End With

                        End If

                        RaiseEvent recSogouAddr(ir, SogouResult, lng, lat, addr)
                    End Using
                End With


            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetSogouAddr")
            End Try
        End Sub


        Public Event recSogouAddr(ByVal o As Object, ByVal SogouAddrResult As SogouAddrResult, ByVal lng As Double, ByVal lat As Double, ByVal recommandStr As String)

        Private Sub checkTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles checkTimer.Elapsed
            Try
                SyncLock requestCache
                    If requestCache.Count > 0 Then
                        With requestCache.Dequeue
                            BatchGetSogouAddr(.Key, .Value)
                        End With
                    Else
                        ' The timer stops one tick after the last pair is taken, and the next
                        ' GetSogouAddr call starts it again.
                        checkTimer.Enabled = False
                    End If
                End SyncLock
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "checkTimer_Elapsed")
            End Try
        End Sub

    End Class
End Namespace
