''' <summary>
''' Sends asynchronous HTTP geocoding requests, turning coordinates into a place name or a place
''' name into coordinates, and reports each match through the FindResult_Arrival event. Both GetAddr
''' overloads build a query URL from a shared base address. Each stores the original query and its
''' HttpWebRequest in a ClassAddrResult, then starts BeginGetResponse with that object as the async
''' state. GetResponse later recovers the state, parses the XML reply and raises one event per
''' result element, on whatever thread runs the callback. Failures in either stage are written to
''' the application log instead of being thrown.
''' </summary>
Public Class ClassGoogleAddrManager
    ''' <summary>
    ''' 按经纬度查地名的接口地址，可改到别的服务（例如本机的替身）
    ''' </summary>
    Public Shared Property GoogleApisBaseUrl As String = "http://maps.googleapis.com"
    ''' <summary>
    ''' 按地名查经纬度的接口地址
    ''' </summary>
    Public Shared Property GoogleMapsBaseUrl As String = "http://maps.google.com"

    ''' <summary>
    ''' Raised once per result element. The sender is the whole response XML text, not this manager.
    ''' Total and the 1-based Index let a handler tell when the last match has arrived.
    ''' </summary>
    Public Event FindResult_Arrival(sender As Object, result As ClassAddrResult)

    ''' <summary>
    ''' The URL puts lat before lng although the parameters are ordered lng, lat, so GetAddr(121.92,
    ''' 31.05) queries latlng=31.05,121.92.
    ''' </summary>
    Public Sub GetAddr(lng As Single, lat As Single) 'http://maps.google.com/maps/api/geocode/xml?latlng=31.05,121.92&sensor=true
        Try
            Dim urlStr As String = GoogleApisBaseUrl & "/maps/api/geocode/xml?latlng=" & _
    lat & "," & lng & "&sensor=true&language=zh-Hans"
            Dim hrq As System.Net.HttpWebRequest
            hrq = System.Net.HttpWebRequest.Create(urlStr)
            ' The original coordinates and the request reach GetResponse only through this state
            ' object; the result objects delivered by the event do not receive these original
            ' fields.
            Dim rstr As New ClassAddrResult
            With rstr
                .OriLat = lat
                .OriLng = lng
                .FindAddr = EnumFindAddr.根据经纬度查找地名
                .Hrq = hrq
            End With
            ' Returns at once. Network and HTTP failures surface later, from EndGetResponse in
            ' GetResponse.
            hrq.BeginGetResponse(AddressOf GetResponse, rstr)
        Catch ex As Exception
            ' Only failures while building or starting the request land here; the caller then gets
            ' neither an event nor an error.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAddr")
        End Try
    End Sub

    ''' <summary>
    ''' The place name is appended to the query string as given, and this overload uses
    ''' GoogleMapsBaseUrl instead of GoogleApisBaseUrl.
    ''' </summary>
    Public Sub GetAddr(addr As String) 'http://maps.google.com/maps/api/geocode/xml?address=上海&sensor=false
        Try
            Dim urlStr As String = GoogleMapsBaseUrl & "/maps/api/geocode/xml?address=" & _
    addr & "&sensor=false&language=zh-Hans"
            Dim hrq As System.Net.HttpWebRequest
            hrq = System.Net.HttpWebRequest.Create(urlStr)
            Dim rstr As New ClassAddrResult
            With rstr
                .OriAreaname = addr
                .FindAddr = EnumFindAddr.根据地名查找经纬度
                .Hrq = hrq
            End With
            ' Uses the same callback as the coordinate overload; GetResponse does not branch on
            ' FindAddr, so both kinds of reply are parsed identically.
            hrq.BeginGetResponse(AddressOf GetResponse, rstr)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAddr")
        End Try
    End Sub

    Private Sub GetResponse(ir As IAsyncResult)
        Try
            Dim iXML As New System.Xml.XmlDocument
            ' AsyncState is the ClassAddrResult built by GetAddr; its Hrq is the request whose
            ' EndGetResponse completes this operation.
            Dim rstr As ClassAddrResult = DirectCast(ir.AsyncState, ClassAddrResult)
            Dim ir1 As System.Net.HttpWebRequest = rstr.Hrq
            ' The response and its stream are disposed before any result is examined, because the
            ' whole body is loaded into iXML first.
            Using ihrp As System.Net.HttpWebResponse = ir1.EndGetResponse(ir)
                Using Istream As IO.Stream = ihrp.GetResponseStream
                    iXML.Load(Istream)
                End Using
            End Using
            If iXML.HasChildNodes Then
                Dim iRoot As System.Xml.XmlElement = iXML.DocumentElement
                Dim status As System.Xml.XmlNodeList = iRoot.GetElementsByTagName("status")
                Dim result As System.Xml.XmlNodeList = iRoot.GetElementsByTagName("result")
                Dim iplace As Integer = 1
                ' If there are no result elements, the loop never runs and no event is raised,
                ' even when status is not OK.
                Dim iTotal As Integer = result.Count
                For Each iNode As System.Xml.XmlNode In result
                    Dim place As System.Xml.XmlElement = iNode("formatted_address")
                    Dim geometry As System.Xml.XmlElement = iNode("geometry")
                    ' A result lacking geometry, location, lat or lng throws
                    ' NullReferenceException, which ends the loop and drops the remaining results.
                    Dim loc As System.Xml.XmlElement = geometry("location")
                    Dim lat As System.Xml.XmlElement = loc("lat")
                    Dim lng As System.Xml.XmlElement = loc("lng")

                    Dim iAddrResult As New ClassAddrResult
                    With iAddrResult
                        .Details = place.ChildNodes(0).Value
                        .Lng = lng.ChildNodes(0).Value
                        .Lat = lat.ChildNodes(0).Value
                        ' Status is read from the first status element for every result, so all
                        ' events from one response carry the same IsFind.
                        Dim stvalue As String = status.Item(0).ChildNodes(0).Value
                        If (stvalue = "OK") Then
                            .IsFind = True
                        Else
                            .IsFind = False
                        End If
                        .Total = iTotal
                        ' With three results, the events carry Index 1, 2 and 3, each with Total
                        ' 3.
                        .Index = iplace
                    End With
                    ' Handlers run synchronously inside the loop. An exception from a handler is
                    ' caught below and stops the later results.
                    RaiseEvent FindResult_Arrival(iXML.InnerXml, iAddrResult)
                    iplace += 1
                Next
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetResponse")
        End Try
    End Sub

    ''' <summary>
    ''' Walks the subtree depth-first and updates the ByRef outputs whenever a named element is met.
    ''' details keeps the longest formatted_address seen, while lat and lng keep the last value
    ''' visited.
    ''' </summary>
    Private Sub ListXmlNode(xn As System.Xml.XmlNode, ByRef status As Boolean,
                            ByRef lng As Single, ByRef lat As Single, ByRef details As String)
        Try
            For Each xa As System.Xml.XmlNode In xn.ChildNodes
                Select Case xa.NodeType
                    Case System.Xml.XmlNodeType.Element
                        Select Case xa.Name
                            Case "status"
                                ' ParentNode("status") returns the first sibling with that name,
                                ' which is xa itself only when xa is the first such sibling.
                                Dim se As System.Xml.XmlElement = xa.ParentNode("status")
                                If (se.HasChildNodes = True) Then
                                    If (se.ChildNodes(0).Value = "OK") Then
                                        status = True
                                    Else
                                        status = False
                                    End If
                                End If
                            Case "formatted_address"
                                Dim se As System.Xml.XmlElement = xa.ParentNode("formatted_address")
                                If (se.HasChildNodes = True) Then
                                    Dim tempvalue As String = se.ChildNodes(0).Value
                                    ' details must not be Nothing on entry. For example, after
                                    ' "Shanghai", a later "Shanghai, China" replaces it because it
                                    ' is longer.
                                    If (tempvalue.Length > details.Length) Then
                                        details = tempvalue
                                    End If
                                    My.Application.Log.WriteEntry(String.Format("formatted_address:value:{0},name:{1},pvalue:{2},pname:{3},iXML:{4}",
                                                                                se.ChildNodes(0).Value,
                                                                                se.ChildNodes(0).Name,
                                                                                se.ParentNode.Name,
                                                                                se.ParentNode.Value,
                                                                                se.ParentNode.InnerXml))
                                End If
                            Case "lat"
                                Dim se As System.Xml.XmlElement = xa.ParentNode("lat")
                                If (se.HasChildNodes = True) Then
                                    lat = se.ChildNodes(0).Value
                                End If
                            Case "lng"
                                Dim se As System.Xml.XmlElement = xa.ParentNode("lng")
                                If (se.HasChildNodes = True) Then
                                    lng = se.ChildNodes(0).Value
                                End If
                            Case "route"
                                Dim se As System.Xml.XmlElement = xa.ParentNode("route")
                                If (se.HasChildNodes = True) Then
                                    lng = se.ChildNodes(0).Value
                                End If
                            Case "lnglat"
                            Case "lngvalue"
                            Case Else
                        End Select
                    Case System.Xml.XmlNodeType.Text
                End Select
                ' Recursion also descends into the elements matched above, so nested elements with
                ' the same names are visited as well.
                If (xa.HasChildNodes) Then
                    ListXmlNode(xa, status, lng, lat, details)
                End If
            Next
        Catch ex As Exception
            ' An exception ends the loop at this level only; outputs already assigned keep their
            ' values.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ListXmlNode")
        End Try
    End Sub
End Class

''' <summary>
''' Serves two roles: request state (OriLat, OriLng, OriAreaname, FindAddr, Hrq) on the way out, and
''' per-match payload (Details, Lat, Lng, IsFind, Total, Index) in each event.
''' </summary>
Public Class ClassAddrResult
    Public Property Total As Integer
    Public Property Index As Integer
    Public Property Details As String
    Public Property IsFind As Boolean
    Public Property Lat As Single
    Public Property Lng As Single
    Public Property OriAreaname As String
    Public Property OriLat As Single
    Public Property OriLng As Single
    Public Property FindAddr As EnumFindAddr
    Public Property Hrq As System.Net.HttpWebRequest
End Class
