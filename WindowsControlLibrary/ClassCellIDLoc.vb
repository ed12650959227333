' Looks up a location for a (lac, cell) pair over HTTP and reports each outcome through the
' RecLacCell event, with ClassCellIDLocJson as the reply's shape. GetLoc starts an asynchronous
' request unless the pair is already in a per-instance no-result list. GetLocAsync then runs on a
' callback thread: it parses the reply, records the pair when the service or the transport gives
' no result, and raises the event. The calling thread and callback threads share that list, so
' each access to it is wrapped in SyncLock.
Imports System.IO
Imports System.Net
Public Class ClassCellIDLoc
    ''' <summary>
    ''' 接口的地址，可改到别的服务（例如本机的替身）
    ''' </summary>
    Public Shared Property BaseUrl As String = "http://api.cellid.cn"

    ''' <summary>
    ''' Pairs already known to have no result. KeyValuePair is a structure compared field by field,
    ''' so Contains matches equal lac and cell strings by scanning the whole list.
    ''' </summary>
    Private notFoundList As List(Of KeyValuePair(Of String, String)) = New List(Of KeyValuePair(Of String, String))()
    Public Sub GetLoc(lac As String, cell As String, token As String)
        Try
            Dim lacCell As KeyValuePair(Of String, String) = New KeyValuePair(Of String, String)(lac, cell)

            Dim alreadyMissed As Boolean
            SyncLock notFoundList
                alreadyMissed = notFoundList.Contains(lacCell)
            End SyncLock
            If Not alreadyMissed Then
                ' Values go in exactly as given. For example, lac "4113", cell "12345" and token
                ' "t" give BaseUrl & "/cellid.php?lac=4113&cell_id=12345&token=t".
                Dim url As String = String.Format(BaseUrl & "/cellid.php?lac={0}&cell_id={1}&token={2}", lac, cell, token)
                Dim request As HttpWebRequest = DirectCast(WebRequest.Create(url), HttpWebRequest)
                With request
                    ' GetLocAsync reads the state array back in this order: request, lac, cell.
                    ' GetLoc returns at once.
                    .BeginGetResponse(New AsyncCallback(AddressOf GetLocAsync), New Object() {request, lac, cell})
                End With
            Else
                My.Application.Log.WriteEntry(String.Format("原来查找过，没有,lac:{0},cell:{1}", lac, cell))
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLoc")
        End Try
    End Sub

    Private Sub GetLocAsync(ir As IAsyncResult)
        Dim request As HttpWebRequest = DirectCast(ir.AsyncState(0), HttpWebRequest)
        Dim lac As String = CStr(ir.AsyncState(1))
        Dim cell As String = CStr(ir.AsyncState(2))
        Try
            With request
                Using reader As StreamReader = New StreamReader(.EndGetResponse(ir).GetResponseStream())
                    Dim setting As Newtonsoft.Json.JsonSerializerSettings = New Newtonsoft.Json.JsonSerializerSettings
                    setting.NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore
                    Dim recStr As String = reader.ReadToEnd()
                    ' Renames the "Error" key so it binds to SrvError. The test ignores case, but
                    ' Replace only matches the exact spelling "Error".
                    If recStr.ToLower.Contains("error") Then
                        recStr = recStr.Replace("Error", "SrvError")
                    End If
                    Try
                        Dim lacCellJson As ClassCellIDLocJson = Newtonsoft.Json.JsonConvert.DeserializeObject(Of ClassCellIDLocJson)(recStr, setting)
                        If lacCellJson IsNot Nothing Then
                            ' Only this code puts the pair on the list. Other codes still raise
                            ' the event, and the pair can be queried again.
                            If lacCellJson.SrvError = EnumClassCellIdLoc.未查询到结果 Then
                                Dim lacCell As KeyValuePair(Of String, String) = New KeyValuePair(Of String, String)(lac, cell)
                                SyncLock notFoundList
                                    notFoundList.Add(lacCell)
                                End SyncLock
                            End If

                            RaiseEvent RecLacCell(recStr, lacCellJson)
                        End If
                    Catch ex As Exception
                        My.Application.Log.WriteException(ex, TraceEventType.Critical, String.Format("GetLocAsync,recStr:{0}, lac:{1}, cell:{2}", recStr, lac, cell))
                    End Try
                End Using
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, String.Format("GetLocAsync,recStr:{0}, lac:{1}, cell:{2},exMsg:{3},stack:{4}", "", lac, cell, ex.Message, ex.StackTrace))
            Dim json As New ClassCellIDLocJson()
            json.SrvError = EnumClassCellIdLoc.未查询到结果
            Dim lacCell As KeyValuePair(Of String, String) = New KeyValuePair(Of String, String)(lac, cell)
            SyncLock notFoundList
                notFoundList.Add(lacCell)
            End SyncLock
            RaiseEvent RecLacCell("", json)
        End Try
    End Sub

    Public Event RecLacCell(sender As Object, lacCellJson As ClassCellIDLocJson)
End Class

''' <summary>
''' Mirrors the JSON reply, and Json.NET fills each property from the key of the same name. A value
''' that doesn't fit its type makes deserialization throw, such as a negative lac or a balance above
''' 65535.
''' </summary>
Public Class ClassCellIDLocJson
    Private lacValue As UInteger
    Public Property lac() As UInteger
        Get
            Return Me.lacValue
        End Get
        Set(ByVal value As UInteger)
            Me.lacValue = value
        End Set
    End Property

    Private cell_idValue As UInteger
    Public Property cell_id() As UInteger
        Get
            Return Me.cell_idValue
        End Get
        Set(ByVal value As UInteger)
            Me.cell_idValue = value
        End Set
    End Property

    Private latValue As Double
    Public Property lat() As Double
        Get
            Return Me.latValue
        End Get
        Set(ByVal value As Double)
            Me.latValue = value
        End Set
    End Property

    Private lonValue As Double
    Public Property lon() As Double
        Get
            Return Me.lonValue
        End Get
        Set(ByVal value As Double)
            Me.lonValue = value
        End Set
    End Property

    Private balanceValue As UShort
    Public Property balance() As UShort
        Get
            Return Me.balanceValue
        End Get
        Set(ByVal value As UShort)
            Me.balanceValue = value
        End Set
    End Property
    Private ErrorValue As EnumClassCellIdLoc
    Public Property SrvError() As EnumClassCellIdLoc
        Get
            Return Me.ErrorValue
        End Get
        Set(ByVal value As EnumClassCellIdLoc)
            Me.ErrorValue = value
        End Set
    End Property
End Class
