Imports System.Net
Imports System.Threading
Imports System.IO
Imports WindowsControlLibrary.Voice
Imports Newtonsoft.Json

Namespace ZJXL
    ''' <summary>
    ''' Makes an asynchronous HTTP request behave like a blocking call: GetResult starts the request
    ''' and waits on sp, and the callback stores the body in result and signals sp. current marks
    ''' the request whose reply is still wanted, so a callback that arrives after its caller stopped
    ''' waiting neither overwrites result nor signals sp.
    ''' </summary>
    Public Class ClassDataExchangeService
        ''建立连接超时
        Dim CONNECT_TIMEOUT As Integer = 120000
        ''读取数据超时
        Dim READ_TIMEOUT As Integer = 120000
        ''' <summary>
        ''' Created unsignalled; it also serves as the lock object for result and current.
        ''' </summary>
        Dim sp As New AutoResetEvent(False) '等待线程
        ''' <summary>
        ''' Arguments that are zero or negative keep the 120000 ms defaults, so New(5000, 0) gives a
        ''' 5 s connect timeout and keeps 120 s for reads.
        ''' </summary>
        Public Sub New(ByVal conenctTimeOut As Integer, ByVal readTimeOut As Integer)
            ''服务器连接超时以及读取超时
            If conenctTimeOut > 0 Then
                CONNECT_TIMEOUT = conenctTimeOut
            End If
            If readTimeOut > 0 Then
                READ_TIMEOUT = readTimeOut
            End If
        End Sub
        ''客户端请求的userAgent
        Private ReadOnly DefaultUserAgent As String = "Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.2; SV1; .NET CLR 1.1.4322; .NET CLR 2.0.50727)"
        ''' <summary>
        ''' 回调验证证书问题
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="certificate"></param>
        ''' <param name="chain"></param>
        ''' <param name="errors"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CheckValidationResult( _
            ByVal sender As Object, _
            ByVal certificate As System.Security.Cryptography.X509Certificates.X509Certificate, _
            ByVal chain As System.Security.Cryptography.X509Certificates.X509Chain, _
            ByVal errors As System.Net.Security.SslPolicyErrors) As Boolean
            ' Accepts the server certificate only when no SSL policy error was reported.
            Return errors = System.Net.Security.SslPolicyErrors.None
        End Function
        ''' <summary>
        ''' 处理Post请求
        ''' </summary>
        ''' <param name="basUrl">请求的路径</param>
        Public Function GetResult(ByVal basUrl As String) As String
            Dim request As HttpWebRequest = WebRequest.Create(basUrl)
            With request
                ' Sent as POST with content type TEXT/HTML; no request body is written, so every
                ' input travels in the URL.
                .Method = "post".ToUpper()
                .ContentType = "text/html".ToUpper()
                .KeepAlive = True
                .UserAgent = DefaultUserAgent
                .Accept = "*/*"
                .Timeout = CONNECT_TIMEOUT
                ' CONNECT_TIMEOUT is also used below as the longest wait for the callback.
                .ReadWriteTimeout = READ_TIMEOUT
            End With
            ' The previous result is cleared, sp is reset and this request is recorded under the
            ' lock, all before the request starts, so the callback cannot run first and find
            ' current unset.
            SyncLock sp
                result = ""
                sp.Reset()
                current = request
            End SyncLock
            request.BeginGetResponse(New AsyncCallback(AddressOf PostDataExchangeResultAsync), New Object() {request, basUrl})
            ' Blocks for at most CONNECT_TIMEOUT ms; if no signal comes, execution continues and
            ' returns whatever result holds, which is normally the empty string.
            sp.WaitOne(CONNECT_TIMEOUT)
            SyncLock sp
                ' Clearing current makes a late callback for this request discard its text.
                current = Nothing
                Return result
            End SyncLock
        End Function

        ''' <summary>
        ''' Shared between GetResult and the callback, and read or written only under SyncLock sp.
        ''' </summary>
        Dim result As String = ""
        Dim current As HttpWebRequest = Nothing

        ''' <summary>
        ''' Runs on a pool thread when the response is ready; AsyncState is the two-element array
        ''' passed to BeginGetResponse, with the request first.
        ''' </summary>
        Private Sub PostDataExchangeResultAsync(ByVal ir As IAsyncResult)
            Try
                Dim request As HttpWebRequest = ir.AsyncState(0)
                Dim basUrl As String = ir.AsyncState(1)
                With request
                    Using sw As New StreamReader(.EndGetResponse(ir).GetResponseStream())
                        Dim Settings As New JsonSerializerSettings
                        Settings.NullValueHandling = NullValueHandling.Ignore
                        Dim text As String = sw.ReadToEnd()
                        SyncLock sp
                            ' Only the reply that GetResult is still waiting for is stored; a
                            ' stale reply is read and then dropped.
                            If request Is current Then
                                result = text
                                sp.Set()
                            End If
                        End SyncLock
                    End Using
                End With

            Catch ex As Exception
                ' Failures are logged here, including HTTP error statuses, which EndGetResponse
                ' raises as WebException. The waiter is still woken if its request is current, so
                ' GetResult returns an empty result at once instead of sitting out the timeout.
                My.Application.Log.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "PostDataExchangeResultAsync")
                SyncLock sp
                    If ir.AsyncState(0) Is current Then
                        sp.Set()
                    End If
                End SyncLock
            End Try

        End Sub


    End Class
End Namespace
