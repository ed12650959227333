''' <summary>
''' Turns an asynchronous HTTP image download into a blocking call. GetTips clears the result flag
''' and the wait handle, asks ClassGetHttpImageBasic to start the request, then blocks for up to ten
''' seconds. The basic class's callback decodes the response into an Image and raises recGaoDeTips,
''' whose handler here stores the image and signals the handle. A failed request is only logged
''' inside the callback, so the wait times out and Nothing is returned. The flag, image and handle
''' are instance fields, so each instance serves one request at a time.
''' </summary>
<Serializable()> Public Class ClassGetHttpImageSync '输入httpreqstr，得到GaoDeTips图片
    Private hasRecResult As Boolean = False
    <NonSerialized()> Private sp As New Threading.AutoResetEvent(False)
    Private WithEvents imgReq As New ClassGetHttpImageBasic
    Private img As Image
    Public Function GetTips(ByVal httpReqStr As String) As Image
        Try
            hasRecResult = False
            sp.Reset()
            imgReq.GetHttpImage(httpReqStr)
            ' The timeout is 10000 ms. If recGaoDeTips has not arrived by then, hasRecResult stays
            ' False and the method falls through to Return Nothing.
            sp.WaitOne(10000)
            If hasRecResult Then
                Return img
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassGetHttpImageSync_GetTips")
            Return Nothing
        End Try
        Return Nothing
    End Function
    Private Sub gaoDeApi_recGaoDeAddr(ByVal o As Object, ByVal img As Image) Handles imgReq.recGaoDeTips
        hasRecResult = True
        Me.img = img
        sp.Set()
    End Sub
End Class
<Serializable()> Public Class ClassGetHttpImageBasic
    Public Event recGaoDeTips(ByVal o As Object, ByVal img As Image)
    Public Sub GetHttpImage(ByVal requestUrl As String)
        Try
            Dim hr As Net.HttpWebRequest = Net.WebRequest.Create(requestUrl)
            With hr
                ' The request and URL go into AsyncState as an object array, and the callback
                ' reads them back by index 0 and 1.
                .BeginGetResponse(AddressOf GetHttpImage, New Object() {hr, requestUrl})
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetHttpImage")
        End Try
    End Sub
    Private Sub GetHttpImage(ByVal ir As IAsyncResult)
        Try
            Dim gaoDeReqWeb As Net.HttpWebRequest = ir.AsyncState(0)
            Dim str As String = ir.AsyncState(1)
            With gaoDeReqWeb
                Using resp As Net.WebResponse = .EndGetResponse(ir)
                    Dim img As Image = Image.FromStream(resp.GetResponseStream)
                    RaiseEvent recGaoDeTips(ir, img)
                End Using
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetHttpImage1")
        End Try
    End Sub
End Class
