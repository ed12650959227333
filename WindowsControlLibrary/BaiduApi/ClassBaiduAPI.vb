' Sends requests to the Baidu map web service and reports the answers through events. Reverse
' geocoding (coordinates to address) and place search only start an asynchronous BeginGetResponse.
' Each public starter packs the request and the caller's context into an object array, and a
' private callback unpacks that array by position, parses the reply and raises the matching event.
' IP location comes in a blocking form that returns the point and an asynchronous form that raises
' recBaiduIp2Addr. Every URL is built from the shared BaseUrl, and every exception is written to
' the application log instead of being thrown.
Imports System.Net
Imports System.Xml
Imports System.Windows.Forms
Imports System.Xml.Serialization
Imports WindowsControlLibrary.Mapx
Imports System.IO
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json

Namespace BaiduApi
''' <summary>
''' The only state is the shared BaseUrl and the event subscribers, so one instance can have several
''' requests in flight. Results arrive on the thread that completes the web request, so handlers
''' that touch controls such as a DataGridViewRow must marshal to the UI thread themselves.
''' </summary>
Public Class ClassBaiduAPI
    ''' <summary>
    ''' 百度地图接口的地址，可改到别的服务（例如本机的替身）
    ''' </summary>
    Public Shared Property BaseUrl As String = "http://api.map.baidu.com"

    ''' <summary>
    ''' Raised by the coordinate-only reverse lookup. o is the IAsyncResult of the finished request,
    ''' and lng and lat are the coordinates as the caller passed them.
    ''' </summary>
    Public Delegate Sub recBaiduAddrEventHandler(ByVal o As Object, ByVal addr As ClassBaiduGeocoderSearchResponse, ByVal lng As Double, ByVal lat As Double)
    Public Event recBaiduAddr As recBaiduAddrEventHandler

    ''' <summary>
    ''' The row is handed back untouched, so the handler knows which grid line the address belongs
    ''' to.
    ''' </summary>
    Public Delegate Sub recBaiduAddrRowEventHandler(ByVal o As Object, ByVal addr As ClassBaiduGeocoderSearchResponse, ByVal row As DataGridViewRow)
    Public Event recBaiduAddrRow As recBaiduAddrRowEventHandler

    ''' <summary>
    ''' Returns at once after starting the request; the address arrives later through
    ''' recBaiduAddrRow.
    ''' </summary>
    Public Sub GetBaiDuAddr(ByVal lng As Double, ByVal lat As Double, ByVal key As String, ByVal row As DataGridViewRow)
        Dim wr As HttpWebRequest
        Try
            CorrectLngLat(EnumIsGoogleMap.isBaiduSate, lng, lat)
            ' Latitude goes first in the location parameter, so lng 116.4 and lat 39.9 become
            ' location=39.9,116.4, using whatever values lng and lat hold after CorrectLngLat.
            wr = WebRequest.Create(String.Format(BaseUrl & "/geocoder?output=xml&location={0},{1}&key={2}", lat, lng, key))

            ' The order {request, row} must match the indexes 0 and 1 that GetBaiduAddrRow reads
            ' back.
            wr.BeginGetResponse(AddressOf GetBaiduAddrRow, New Object() {wr, row})
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetBaiDuAddr")
        End Try
    End Sub

    Private Sub GetBaiduAddrRow(ByVal ir As IAsyncResult)
        Dim wrq As HttpWebRequest
        Dim row As DataGridViewRow
        Try
            wrq = CType(ir.AsyncState(0), HttpWebRequest)
            row = CType(ir.AsyncState(1), DataGridViewRow)
            ' EndGetResponse throws for a failed request; the catch then logs it and no event is
            ' raised, so subscribers hear nothing about failures.
            Using sr As New StreamReader(wrq.EndGetResponse(ir).GetResponseStream)
                Dim xml As New XmlSerializer(GetType(ClassBaiduGeocoderSearchResponse))
                RaiseEvent recBaiduAddrRow(ir, CType(xml.Deserialize(sr), ClassBaiduGeocoderSearchResponse), row)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetBaiduAddrRow")
        End Try
    End Sub

    Public Sub GetBaiDuAddr(ByVal lng As Double, ByVal lat As Double, ByVal key As String)
        Dim wr As HttpWebRequest
        Dim dblBdLng As Double
        Dim dblBdLat As Double
        Try
            ' The copies are taken before CorrectLngLat, so the event reports the coordinates
            ' exactly as the caller gave them, even if that call changes lng and lat.
            dblBdLng = lng
            dblBdLat = lat
            CorrectLngLat(EnumIsGoogleMap.isBaiduSate, lng, lat)
            wr = WebRequest.Create(String.Format(BaseUrl & "/geocoder?output=xml&location={0},{1}&key={2}", lat, lng, key))

            ' AddressOf selects the private IAsyncResult overload because only that overload fits
            ' AsyncCallback; the order {request, lng, lat} matches the indexes it reads.
            wr.BeginGetResponse(AddressOf GetBaiDuAddr, New Object() {wr, dblBdLng, dblBdLat})
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetBaiDuAddr")
        End Try
    End Sub

    Private Sub GetBaiDuAddr(ByVal ir As IAsyncResult)
        Dim wrq As HttpWebRequest
        Dim lng As Double
        Dim lat As Double
        Try
            wrq = CType(ir.AsyncState(0), HttpWebRequest)
            lng = CType(ir.AsyncState(1), Double)
            lat = CType(ir.AsyncState(2), Double)
            Using sr As New StreamReader(wrq.EndGetResponse(ir).GetResponseStream)
                Dim xml As New XmlSerializer(GetType(ClassBaiduGeocoderSearchResponse))
                RaiseEvent recBaiduAddr(ir, CType(xml.Deserialize(sr), ClassBaiduGeocoderSearchResponse), lng, lat)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetBaiduAddr")
        End Try
    End Sub

    Public Event recBaiduJsonAddr As recBaiduJsonAddrEventHandler

    Public Delegate Sub recBaiduJsonAddrEventHandler(ByVal o As Object, ByVal addrRsp As ClassBaiduGeocoderJsonResponse, ByVal addr As String)

    ''' <summary>
    ''' Searches places for free-text addr and raises recBaiduJsonAddr with the parsed reply plus
    ''' the original text.
    ''' </summary>
    Public Sub GetBaiduCoord(ByVal addr As String, ByVal key As String)
        Dim wr As HttpWebRequest
        Try
            ' The format arguments are swapped in the URL: {1} is the key for ak and {0} is the
            ' query text.
            wr = WebRequest.Create(String.Format(BaseUrl & "/place/v2/search?ak={1}&output=json&query={0}&scope =1&region=全国", addr, key))
            wr.BeginGetResponse(AddressOf GetBaiduCoord, New Object() {wr, addr})
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetBaiDuAddr")
        End Try
    End Sub

    Private Sub GetBaiduCoord(ByVal ir As IAsyncResult)
        Dim addr As String
        Dim wrq As HttpWebRequest
        Dim JsonRspStr As String
        Try
            wrq = CType(ir.AsyncState(0), HttpWebRequest)
            addr = CType(ir.AsyncState(1), String)
            Using sr As New StreamReader(wrq.EndGetResponse(ir).GetResponseStream)
                JsonRspStr = sr.ReadToEnd()
                ' JSON fields map onto properties by name; a reply without results leaves the list
                ' created by the property initializer empty.
                Dim rsp As ClassBaiduGeocoderJsonResponse = JsonConvert.DeserializeObject(Of ClassBaiduGeocoderJsonResponse)(JsonRspStr)
                RaiseEvent recBaiduJsonAddr(ir, rsp, addr)

            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetBaiduAddr")
        End Try
    End Sub

    Public Event recBaiduIp2Addr As recBaiduIp2AddrEventHandler

    ''' <summary>
    ''' o is the parsed JObject of the reply, not an IAsyncResult as in the other events; tcp is
    ''' whatever was passed to ConvertIP2Addr.
    ''' </summary>
    Public Delegate Sub recBaiduIp2AddrEventHandler(ByVal o As Object, ByVal mp As MMapPoint, ByVal status As EnumACKResult, ByVal tcp As TITCP)

    ''' <summary>
    ''' Blocking IP lookup that returns Nothing when status is not 0 or when any step throws.
    ''' </summary>
    Public Function ConvertIp2AddrSyn(ByVal key As String, Optional ByVal ip As String = "") As MMapPoint
        Dim wr As HttpWebRequest
        Dim url As String
        Dim JsonRspStr As String
        Try
            url = String.Format(BaseUrl & "/location/ip?ak={0}&coor=bd09ll", key)
            ' When ip is empty, the ip parameter is left out of the query.
            If ip.Length > 0 Then
                url &= "&ip=" & ip
            End If
            wr = WebRequest.Create(url)
            With wr
                Using sr As New StreamReader(.GetResponse.GetResponseStream)
                    JsonRspStr = sr.ReadToEnd()
                    Dim rsp As JObject = JsonConvert.DeserializeObject(JsonRspStr)
                    Dim status As Integer = rsp("status")
                    ' Status 0 is the only success case. For example, a reply with content.point x
                    ' and y and content.address gives a point with X and Y from those values,
                    ' PtName from the address and Tag set to the requested ip, which is empty when
                    ' none was given.
                    If status = 0 Then
                        Dim content As JObject = rsp("content")
                        Dim point As JObject = content("point")
                        Dim mp As New MMapPoint
                        With mp
                            .X = point("x")
                            .Y = point("y")
                            .PtName = content("address")
                            .Tag = ip
                        End With
                        Return mp
                    Else
                        Return Nothing
                    End If
                End Using
            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ConvertIp2AddrSyn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The optional tcp rides through the request untouched and comes back in recBaiduIp2Addr, so
    ''' the caller can match each reply to where it came from.
    ''' </summary>
    Public Sub ConvertIP2Addr(ByVal key As String, Optional ByVal ip As String = "", Optional ByVal tcp As TITCP = Nothing)
        Dim wr As HttpWebRequest
        Dim url As String
        Try
            url = String.Format(BaseUrl & "/location/ip?ak={0}&coor=bd09ll", key)
            If ip.Length > 0 Then
                url &= "&ip=" & ip
            End If
            wr = WebRequest.Create(url)
            With wr
                .BeginGetResponse(AddressOf BatchGetBaiduIp2Addr, New Object() {wr, ip, tcp})
            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ConvertIP2Addr")
        End Try
    End Sub

    ''' <summary>
    ''' Parses the reply the same way as ConvertIp2AddrSyn, but reports the result as an event:
    ''' success carries the point, and any non-zero status carries Nothing with 失败.
    ''' </summary>
    Private Sub BatchGetBaiduIp2Addr(ByVal ir As IAsyncResult)
        Dim wrq As HttpWebRequest
        Dim ip As String
        Dim tcp As TITCP
        Dim JsonRspStr As String
        Try
            ' The state array is read late-bound in the order {request, ip, tcp} set by
            ' ConvertIP2Addr.
            wrq = ir.AsyncState(0)
            ip = ir.AsyncState(1)
            tcp = ir.AsyncState(2)
            With wrq
                Using sr As New StreamReader(.EndGetResponse(ir).GetResponseStream)
                    JsonRspStr = sr.ReadToEnd()
                    Dim rsp As JObject = JsonConvert.DeserializeObject(JsonRspStr)
                    Dim status As Integer = rsp("status")
                    If status = 0 Then
                        Dim content As JObject = rsp("content")
                        Dim point As JObject = content("point")
                        Dim mp As New MMapPoint
                        With mp
                            .X = point("x")
                            .Y = point("y")
                            .PtName = content("address")
                            .Tag = ip
                        End With
                        RaiseEvent recBaiduIp2Addr(rsp, mp, EnumACKResult.成功_确认, tcp)
                    Else
                        RaiseEvent recBaiduIp2Addr(rsp, Nothing, EnumACKResult.失败, tcp)
                    End If


                End Using
            End With

        Catch ex As Exception
            ' A network or parse failure raises no event, so a caller waiting on tcp gets no
            ' answer.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchGetBaiduIp2Addr")
        End Try
    End Sub

End Class
End Namespace
