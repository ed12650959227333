Imports System.Threading
Imports System.Net
Imports System.IO
Imports System.Web

Namespace ObsetSms
''' <summary>
''' Turns an asynchronous HTTP GET to an SMS gateway into a blocking call. SendSms calls
''' ClassObsetSmsAsync.Send, which builds the gateway URL and starts BeginGetResponse. BatchGetSms
''' reads the response body on the callback thread and raises sendOver. The manager's handler stores
''' that text in result and sets sp. SendSms waits on sp for up to 180 seconds and returns result,
''' or Nothing on timeout.
''' </summary>
<Serializable()> _
Public Class ClassObsetSmsManager
    Private WithEvents smsAsync As New ClassObsetSmsAsync
    Dim sp As New AutoResetEvent(False)
    Dim result As String = ""
    ''' <summary>
    ''' Returns the gateway's response text, or Nothing if the request failed or no reply came
    ''' within 1000 * 180 ms (180 s).
    ''' </summary>
    Public Function SendSms(ByVal userID As String, ByVal account As String, ByVal password As String, ByVal mobileList As String, ByVal content As String, ByVal o As Object) As String
        ' An AutoResetEvent stays set if nothing was waiting, so the reset stops a leftover signal
        ' from releasing this wait early.
        sp.Reset()
        result = Nothing
        smsAsync.Send(userID, account, password, mobileList, content, o)
        If Not sp.WaitOne(1000 * 180) Then Return Nothing
        Return result
    End Function

    ''' <summary>
    ''' Runs on the callback thread, and result is written before Set so the released waiter reads
    ''' the new value.
    ''' </summary>
    Private Sub smsAsync_sendOver(ByVal sender As Object, ByVal sendResult As String, ByVal sendObj As Object) Handles smsAsync.sendOver
        result = sendResult
        sp.Set()
    End Sub
End Class
<Serializable()> _
Public Class ClassObsetSmsAsync
    ''' <summary>
    ''' 短信接口的地址，可改到别的服务（例如本机的替身）
    ''' </summary>
    Public Shared Property BaseUrl As String = "http://sms3.mobset.com"
    ''' <summary>
    ''' 发送完毕事件 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="sendResult">发送结果</param>
    ''' <param name="sendObj">object类型，异步发送时，会传入异步调用时的对象</param>
    ''' <remarks></remarks>
    Public Event sendOver(ByVal sender As Object, ByVal sendResult As String, ByVal sendObj As Object)

    Public Function Send(ByVal userID As String, ByVal account As String, ByVal password As String, ByVal mobileList As String, ByVal content As String, ByVal o As Object) As String
        Try
            ' Only content is URL-encoded, as GBK; the other values go into the query unencoded.
            Dim uriString As String = String.Format(BaseUrl & "/SDK/Sms_Send.asp?CorpID={0}&LoginName={1}&Passwd={2}&send_no={3}&msg={4}&LongSms=1", userID, account, password, mobileList, HttpUtility.UrlEncode(content, System.Text.Encoding.GetEncoding("gbk")))
            Try
                Dim hwr As HttpWebRequest = WebRequest.Create(uriString)
                With hwr
                    Dim param(1) As Object
                    param(0) = hwr
                    param(1) = o
                    ' The array carries the request at index 0 and the caller's object at index 1,
                    ' which BatchGetSms unpacks by those indexes.
                    .BeginGetResponse(AddressOf BatchGetSms, param)
                End With
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassObsetSmsAsync_send")
            End Try
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassObsetSmsAsync_Send1")
        End Try
        ' The result arrives only through sendOver, never as a return value.
        Return Nothing
    End Function
    Private Sub BatchGetSms(ByVal ir As IAsyncResult)
        Try
            Dim hwr As HttpWebRequest = CType(ir.AsyncState(0), HttpWebRequest)
            Dim o As Object = ir.AsyncState(1)
            Using hws As New StreamReader(hwr.EndGetResponse(ir).GetResponseStream)
                RaiseEvent sendOver(Me, hws.ReadToEnd(), o)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchGetSms")
            ' Raising the event with Nothing releases a waiting SendSms without the full timeout.
            RaiseEvent sendOver(Me, Nothing, ir.AsyncState(1))
        End Try
    End Sub
End Class
End Namespace
