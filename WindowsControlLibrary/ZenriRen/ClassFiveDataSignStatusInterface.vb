' Queries a sign-status HTTP endpoint for one line, header and user, and reports the outcome
' through the recFiveData event rather than a return value. GetFiveDataSignStatus picks one of
' three base URLs, passes the URL through ClassZenriRenWebApiAddress.FiveDataUrl and starts an
' asynchronous GET. GetFiveDataSignStatusAsync runs when the response completes, deserializes the
' reply and raises the event. Listeners must subscribe before calling, and the event fires on the
' callback thread, not the caller's.
Imports System.IO
Imports System.Net
Imports Newtonsoft.Json

Namespace ZenriRen
Public Class ClassFiveDataSignStatusInterface
    ''' <summary>
    ''' o receives the IAsyncResult, fdf the status with success set, and recStr the raw reply text,
    ''' or an empty string on failure.
    ''' </summary>
    Public Event recFiveData(ByVal o As Object, ByVal fdf As ClassFiveDataSignStatus, ByVal recStr As String)
    Public Sub New()

    End Sub
    '获取五大表的状态信息
    Public Sub GetFiveDataSignStatus(ByVal lineID As String, ByVal headerID As String, ByVal signUserName As String, ByVal isInterval As Boolean, ByVal isTest As Boolean)
        Try
            Dim hwrq As HttpWebRequest = CType(HttpWebRequest.Create(ClassZenriRenWebApiAddress.FiveDataUrl(String.Format("http://203.0.113.10:8082/satellite/sign_status/?LINE_ID={0}&HEADER_ID={1}&SIGNIN_USER_NAME={2}", lineID, headerID, signUserName))), HttpWebRequest)
            ' With neither flag set the first URL is used; when both are True, isTest wins because
            ' its request is created last.
            If isInterval Then
                hwrq = CType(HttpWebRequest.Create(ClassZenriRenWebApiAddress.FiveDataUrl(String.Format("http://203.0.113.20:8082/satellite/sign_status/?LINE_ID={0}&HEADER_ID={1}&SIGNIN_USER_NAME={2}", lineID, headerID, signUserName))), HttpWebRequest)
            End If
            If isTest Then
                hwrq = CType(HttpWebRequest.Create(ClassZenriRenWebApiAddress.FiveDataUrl(String.Format("http://203.0.113.30:8082/satellite/sign_status/?LINE_ID={0}&HEADER_ID={1}&SIGNIN_USER_NAME={2}", lineID, headerID, signUserName))), HttpWebRequest)
            End If
            With hwrq
                ' The state array's order (request, line id, header id, user name, isInterval)
                ' must match the indexes the callback reads. Failures before the request starts
                ' are only logged, and no event is raised for them.
                .BeginGetResponse(New AsyncCallback(AddressOf GetFiveDataSignStatusAsync), New Object() {hwrq, lineID, headerID, signUserName, isInterval})
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDataSignStatus")
        End Try
    End Sub

    Private Sub GetFiveDataSignStatusAsync(ByVal ir As IAsyncResult)
        Dim hwrq As HttpWebRequest
        Dim lineID, headerID, signUserName As String
        Dim isInterval As Boolean

        Try
            ' AsyncState is an Object indexed late-bound, so these reads rely on Option Strict
            ' being off.
            hwrq = ir.AsyncState(0)
            lineID = ir.AsyncState(1)
            headerID = ir.AsyncState(2)
            signUserName = ir.AsyncState(3)
            isInterval = ir.AsyncState(4)
            With hwrq
                Using sr As New StreamReader(.EndGetResponse(ir).GetResponseStream)
                    Dim jss As New JsonSerializerSettings
                    ' Ignoring nulls leaves defaults, such as the pre-built sign_result, in place
                    ' when the JSON sends null.
                    jss.NullValueHandling = NullValueHandling.Ignore

                    Dim recStr As String = sr.ReadToEnd
                    Dim fdf As ClassRecFiveDataSignStatus = JsonConvert.DeserializeObject(Of ClassRecFiveDataSignStatus)(recStr, jss)
                    ' An empty body deserializes to Nothing, and then no event is raised, so a
                    ' waiting caller hears nothing back.
                    If Not fdf Is Nothing Then
                        Dim fd As ClassFiveDataSignStatus = fdf.sign_result
                        ' success is not read from the reply; it is set here to mark that parsing
                        ' produced an object.
                        fd.success = True

                        RaiseEvent recFiveData(ir, fd, recStr)
                        My.Application.Log.WriteEntry("GetFiveDataSignStatus:" + recStr)
                    End If
                    
                End Using
            End With
        Catch ex As WebException
            ' Network, HTTP-status and parse failures all raise the event with a fresh status
            ' whose success is False, so the listener still gets a reply; only the general case is
            ' also logged.
            Dim fdf As New ClassFiveDataSignStatus
            fdf.success = False
            RaiseEvent recFiveData(ir, fdf, "")
        Catch ex As JsonSerializationException
            Dim fdf As New ClassFiveDataSignStatus
            fdf.success = False
            RaiseEvent recFiveData(ir, fdf, "")
        Catch ex As Exception
            Dim fdf As New ClassFiveDataSignStatus
            fdf.success = False
            RaiseEvent recFiveData(ir, fdf, "")
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDataSignStatus")
        End Try

    End Sub
End Class
End Namespace
