' Fetches a line's sign result from an HTTP service and, separately, submits a sign request for a
' line, both through asynchronous HttpWebRequest callbacks that report by raising events. The
' manager turns the lookup into a blocking call: it starts the request on a new interface, waits
' on an AutoResetEvent for up to 180 seconds, and its event handler stores the reply and signals
' the wait. The reply JSON is read into a wrapper whose sign_result carries the fields. When the
' callback throws, an event still reports the failure, so the waiting caller is released before
' the timeout.
Imports System.IO
Imports System.Net
Imports Newtonsoft.Json

Namespace ZenriRen
Public Class ClassFiveDataSignResultInterfaceManager
    ''' <summary>
    ''' Because this field is WithEvents, assigning a new instance moves the Handles binding off the
    ''' old instance and onto the new one.
    ''' </summary>
    Private WithEvents fdfInterface As New ClassFiveDataSignResultInterface
    Dim hasRecFiveDataResult As Boolean = False
    Dim fdf As New ClassFiveDataSignResult
    ''' <summary>
    ''' Starts unsignalled; each Set releases one waiting call and then resets itself.
    ''' </summary>
    Dim sp As New System.Threading.AutoResetEvent(False)
    ''' <summary>
    ''' Blocks the calling thread. It returns the handler's object, or this call's empty result
    ''' after a timeout, or Nothing if an exception was logged. Every call replaces the shared
    ''' fields, so calls on one instance must not overlap.
    ''' </summary>
    Public Function GetFiveDataSignResult(ByVal lineID As String, ByVal isInterval As Boolean, ByVal isTest As Boolean) As ClassFiveDataSignResult
        Try
            ' A new interface for each request unhooks the previous one, so a late reply to an
            ' earlier request that timed out neither answers nor releases this one; a new fdf keeps
            ' a timeout from returning, or marking failed, the reply an earlier call handed out.
            fdfInterface = New ClassFiveDataSignResultInterface
            fdf = New ClassFiveDataSignResult
            hasRecFiveDataResult = False
            ' Clears a signal left by a reply that arrived after an earlier wait ended but before
            ' that call's interface was replaced.
            sp.Reset()
            fdfInterface.GetFiveDataSignResult(lineID, isInterval, isTest)

            ' 1000 * 180 = 180000 ms, which is three minutes. The return value of WaitOne is not
            ' used; the flag decides the outcome.
            sp.WaitOne(1000 * 180)
            If hasRecFiveDataResult Then
                Return fdf
            Else
                ' On timeout, the empty result made for this request is returned with success cleared.
                fdf.success = False
                Return fdf
            End If

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, NameOf(ClassFiveDataSignResultInterfaceManager) & "_" & NameOf(GetFiveDataSignResult))
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Runs on the thread that completes the web request. The parameter shadows the field, so
    ''' Me.fdf is needed. The flag is set before Set so that the released caller sees it.
    ''' </summary>
    Private Sub fdf_recFiveData(ByVal o As Object, ByVal fdf As ClassFiveDataSignResult, ByVal recStr As String) Handles fdfInterface.recFiveData
        hasRecFiveDataResult = True
        Me.fdf = fdf
        sp.Set()
    End Sub
End Class
Public Class ClassFiveDataSignResultInterface
    ''' <summary>
    ''' Returns as soon as the request has started; the answer arrives through recFiveData. The URL
    ''' is replaced by the isInterval address and then by the isTest address, so isTest wins when
    ''' both are True. If creating or starting the request throws, the exception is only logged and
    ''' no event is raised.
    ''' </summary>
    Public Sub GetFiveDataSignResult(ByVal lineID As String, ByVal isInterval As Boolean, ByVal isTest As Boolean)
        Try

            Dim hwrLMs As HttpWebRequest = WebRequest.Create(ClassZenriRenWebApiAddress.FiveDataUrl(String.Format("http://203.0.113.10:8082/satellite/sign_result/{0}", lineID)))
            If isInterval Then hwrLMs = WebRequest.Create(ClassZenriRenWebApiAddress.FiveDataUrl(String.Format("http://10.1.248.89:8082/satellite/sign_result/{0}", lineID)))
            If isTest Then hwrLMs = WebRequest.Create(ClassZenriRenWebApiAddress.FiveDataUrl(String.Format("http://203.0.113.20:8082/satellite/sign_result/{0}", lineID)))
            With hwrLMs
                ' The order of this state array is the index order that the callback reads back.
                .BeginGetResponse(New AsyncCallback(AddressOf GetFiveDataResulteAsync), New Object() {hwrLMs, lineID, isInterval})
            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, NameOf(GetFiveDataSignResult))
        End Try
    End Sub
    Private Sub GetFiveDataResulteAsync(ByVal ir As IAsyncResult)
        Try
            Dim hwr As HttpWebRequest = ir.AsyncState(0)
            Dim lineID As String = ir.AsyncState(1)
            Dim isInterval As Boolean = ir.AsyncState(2)

            Using sr As StreamReader = New StreamReader(hwr.EndGetResponse(ir).GetResponseStream)

                Dim fdfsetting As New Newtonsoft.Json.JsonSerializerSettings
                ' JSON nulls are skipped, so the constructor defaults stay in place.
                fdfsetting.NullValueHandling = NullValueHandling.Ignore

                Dim str As String = sr.ReadToEnd

                ' A body of "null" yields Nothing, and then no event is raised at all.
                Dim fdfClass As ClassRecFiveDataSignResult = JsonConvert.DeserializeObject(Of ClassRecFiveDataSignResult)(str, fdfsetting)
                If fdfClass IsNot Nothing Then
                    With fdfClass.sign_result
                        .success = True
                        ' The body must match this text exactly, with no extra whitespace. When it
                        ' does, the fields keep their defaults, so the requested id is filled in
                        ' and the status is set to "K".
                        If str = "{""sign_result"":{}}" Then
                            .Line_Id = lineID
                            .Process_Status = "K"
                        End If
                        .resultStr = str
                        RaiseEvent recFiveData(ir, fdfClass.sign_result, str)
                    End With
                    My.Application.Log.WriteEntry("GetFiveDataSignResult:" & str)
                End If
            End Using
        Catch ex2 As System.Net.WebException
            ' EndGetResponse throws a WebException on a connection failure or an HTTP error
            ' status. Every failure event carries a new result with success False, a marker in
            ' resultStr and an empty recStr.
            Dim fdf2 As New ClassFiveDataSignResult
            fdf2.success = False
            fdf2.resultStr = "LMs WebException"
            RaiseEvent recFiveData(ir, fdf2, "")
        Catch ex1 As Newtonsoft.Json.JsonSerializationException
            Dim fdf1 As New ClassFiveDataSignResult
            fdf1.success = False
            fdf1.resultStr = "LMs JsonSerializationException"
            RaiseEvent recFiveData(ir, fdf1, "")
        Catch ex As Exception
            Dim fdf As New ClassFiveDataSignResult
            fdf.success = False
            fdf.resultStr = "LMs Exception"
            RaiseEvent recFiveData(ir, fdf, "")
            ' Only this general case also writes the exception to the log.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, NameOf(GetFiveDataSignResult))
        End Try
    End Sub
    ''' <summary>
    ''' The sender is the IAsyncResult of the completed request.
    ''' </summary>
    Public Event recFiveData(ByVal o As Object, ByVal fdf As ClassFiveDataSignResult, ByVal recStr As String)
End Class
Public Class ClassFiveDataSignInterface
    ''' <summary>
    ''' Uses the same order of URL choice as the lookup. The reply is reported as raw text only, and
    ''' no event is raised if starting the request throws.
    ''' </summary>
    Public Sub BatchFiveDataSign(ByVal lineID As String, ByVal headerID As String, ByVal oa As String, ByVal lineMsg As String, ByVal isInterval As Boolean, ByVal isTest As Boolean)
        Try
            Dim hwrLMs As HttpWebRequest = WebRequest.Create(ClassZenriRenWebApiAddress.FiveDataUrl(String.Format("http://203.0.113.10:8082/satellite/sign/?LINE_ID={0}&HEADER_ID={1}&SIGNIN_USER_NAME={2}&LINE_REMARK={3}", lineID, headerID, oa, lineMsg)))
            If isInterval Then hwrLMs = WebRequest.Create(ClassZenriRenWebApiAddress.FiveDataUrl(String.Format("http://10.1.248.89:8082/satellite/sign/?LINE_ID={0}&HEADER_ID={1}&SIGNIN_USER_NAME={2}&LINE_REMARK={3}", lineID, headerID, oa, lineMsg)))
            If isTest Then hwrLMs = WebRequest.Create(ClassZenriRenWebApiAddress.FiveDataUrl(String.Format("http://203.0.113.20:8082/satellite/sign/?LINE_ID={0}&HEADER_ID={1}&SIGNIN_USER_NAME={2}&LINE_REMARK={3}", lineID, headerID, oa, lineMsg)))
            With hwrLMs
                .BeginGetResponse(New AsyncCallback(AddressOf GetFiveDataSignAsync), New Object() {hwrLMs, lineID, headerID, oa, lineMsg, isInterval})
            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDataSignResult2")
        End Try
    End Sub
    Private Sub GetFiveDataSignAsync(ByVal ir As IAsyncResult)
        ' This is read outside the Try so that every catch block can log the request URI.
        Dim hwr As HttpWebRequest = ir.AsyncState(0)
        Try
            Dim lineID As String = ir.AsyncState(1)
            Dim headerID As String = ir.AsyncState(2)
            Dim oa As String = ir.AsyncState(3)
            Dim lineMsg As String = ir.AsyncState(4)
            Dim isInterval As Boolean = ir.AsyncState(5)

            Using sr As StreamReader = New StreamReader(hwr.EndGetResponse(ir).GetResponseStream)

                Dim fdfsetting As New Newtonsoft.Json.JsonSerializerSettings
                fdfsetting.NullValueHandling = NullValueHandling.Ignore

                Dim str As String = sr.ReadToEnd
                RaiseEvent recFiveData(ir, str)
                My.Application.Log.WriteEntry(String.Format("GetFiveDataSignResult1:{0},oriStr:{1}", str, hwr.RequestUri.OriginalString))


            End Using
        Catch ex2 As System.Net.WebException
            ' An empty string is the only failure signal to handlers. The failure kinds differ
            ' only in the numeric suffix of the log text.
            RaiseEvent recFiveData(ir, "")
            My.Application.Log.WriteEntry(String.Format("GetFiveDataSignResult2:{0},oriStr:{1}", "", hwr.RequestUri.OriginalString))
        Catch ex1 As Newtonsoft.Json.JsonSerializationException
            RaiseEvent recFiveData(ir, "")
            My.Application.Log.WriteEntry(String.Format("GetFiveDataSignResult3:{0},oriStr:{1}", "", hwr.RequestUri.OriginalString))
        Catch ex As Exception
            RaiseEvent recFiveData(ir, "")
            My.Application.Log.WriteEntry(String.Format("GetFiveDataSignResult4:{0},oriStr:{1}", "", hwr.RequestUri.OriginalString))

        End Try
    End Sub
    Public Event recFiveData(ByVal o As Object, ByVal recStr As String)
End Class
Public Class ClassRecFiveDataSignResult
    ''' <summary>
    ''' A default instance keeps sign_result set when the JSON omits the key.
    ''' </summary>
    Public Property sign_result As ClassFiveDataSignResult = New ClassFiveDataSignResult
End Class
Public Class ClassFiveDataSignResult
    ''' <summary>
    ''' Gives a result with empty strings, status "K" and the current time; success stays False
    ''' until the callback sets it.
    ''' </summary>
    Public Sub New()
        With Me
            .Header_Id = ""
            .Line_Id = ""
            .Lms_Load_Trx_Id = ""
            .Process_Date = Now()
            .Process_Message = ""
            .Process_Status = "K"
        End With
    End Sub
    ''' <summary>
    ''' Holds either the raw response body or a failure marker text.
    ''' </summary>
    Public Property resultStr As String
    Public Property success As Boolean
    Public Property Lms_Load_Trx_Id As String
    Public Property Line_Id As String
    Public Property Header_Id As String
    Public Property Process_Status As String
    ''' <summary>
    ''' This initializer runs before the constructor body, which then overwrites the value with Now.
    ''' </summary>
    Public Property Process_Date As DateTime = New Date
    Public Property Process_Message As String
End Class
End Namespace
