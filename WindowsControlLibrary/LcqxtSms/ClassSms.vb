Imports System.Xml.Serialization
Imports System.IO
Imports System.Web
Imports System.Net
Namespace LcqxtSms
<Serializable()> _
Public Class ClassLcqxtSmsManager
    ''' <summary>
    ''' Its sendOver event is handled by smsAsync_sendOver, which is how SendSms learns that the
    ''' asynchronous request has ended.
    ''' </summary>
    WithEvents smsAsync As New ClassLcqxtSmsAsync
    ''' <summary>
    ''' 请求完成信号
    ''' </summary>
    ''' <remarks></remarks>
    Dim sp As New System.Threading.AutoResetEvent(False)
    ''' <summary>
    ''' Holds the result written by the event handler. It is shared with sp by every SendSms call on
    ''' this instance, so only one send can be in progress at a time per manager.
    ''' </summary>
    Dim lr As New ClassLcqxtReturnsms

    ''' <summary>
    ''' Turns the asynchronous send into a blocking call. It returns the parsed reply, or Nothing if
    ''' the request failed or no reply came within the wait.
    ''' </summary>
    Function SendSms(ByVal userID As String, ByVal account As String, ByVal password As String, ByVal mobileList As String, ByVal content As String, ByVal o As Object) As ClassLcqxtReturnsms
        ' Clears any signal left over from an earlier call, so the wait below cannot be released
        ' before this request ends.
        sp.Reset()
        ' Cleared first so a stale reply from a previous call is never returned.
        lr = Nothing
        smsAsync.Send(userID, account, password, mobileList, content, o)
        ' 180000 ms is three minutes. If Send fails before the request starts, no event is raised,
        ' so the caller waits this full time.
        If Not sp.WaitOne(180000) Then Return Nothing
        Return lr
    End Function
    ''' <summary>
    ''' Runs on the response callback's thread. lr is stored before Set so the released caller reads
    ''' this reply.
    ''' </summary>
    Private Sub smsAsync_sendOver(ByVal sender As Object, ByVal sendResult As ClassLcqxtReturnsms, ByVal sendObj As Object) Handles smsAsync.sendOver
        lr = sendResult
        sp.Set()
    End Sub
End Class
<Serializable()> _
Public Class ClassLcqxtSmsAsync
    ''' <summary>
    ''' 短信接口的地址，可改到别的服务（例如本机的替身）
    ''' </summary>
    Public Shared Property BaseUrl As String = "http://www.lcqxt.com"
    Public Event sendOver(ByVal sender As Object, ByVal sendResult As ClassLcqxtReturnsms, ByVal sendObj As Object)
    ''' <summary>
    ''' Builds a GET URL with each argument URL-encoded and starts the request without waiting. It
    ''' always returns Nothing; the outcome arrives only through sendOver.
    ''' </summary>
    Function Send(ByVal userID As String, ByVal account As String, ByVal password As String, ByVal mobileList As String, ByVal content As String, ByVal o As Object) As String
        Try
            Dim ur = String.Format(BaseUrl & "/sms.aspx?action=send&userid={0}&account={1}&password={2}&mobile={3}&content={4}", HttpUtility.UrlEncode(userID), HttpUtility.UrlEncode(account), HttpUtility.UrlEncode(password), HttpUtility.UrlEncode(mobileList), HttpUtility.UrlEncode(content))
            Try
                Dim req = DirectCast(WebRequest.Create(ur), HttpWebRequest)
                With req
                    ' The request and the caller's object travel as a two-item array, which
                    ' BatchGetSms reads back by index 0 and 1.
                    .BeginGetResponse(AddressOf BatchGetSms, New Object() {req, o})
                End With
            Catch ex As Exception
                ' Failures here are only logged and no sendOver is raised.
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassLcqxtSmsAsync_send")
            End Try
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassLcqxtSmsAsync_Send1")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Ends the request and deserializes the XML body into ClassLcqxtReturnsms, passing the
    ''' caller's object back unchanged.
    ''' </summary>
    Private Sub BatchGetSms(ByVal ir As IAsyncResult)
        Try
            Dim req = DirectCast(ir.AsyncState(0), HttpWebRequest)
            Dim obj = ir.AsyncState(1)
            With req
                Using reader As New StreamReader(.EndGetResponse(ir).GetResponseStream)
                    Dim xs As New XmlSerializer(GetType(ClassLcqxtReturnsms))
                    RaiseEvent sendOver(Me, DirectCast(xs.Deserialize(reader), ClassLcqxtReturnsms), obj)
                End Using
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchGetSms")
            ' A Nothing result is still raised so a waiting SendSms wakes at once instead of
            ' timing out.
            RaiseEvent sendOver(Me, Nothing, ir.AsyncState(1))
        End Try
    End Sub
End Class
''' <summary>
''' Binds the "returnsms" root element with no namespace. Child elements map to the public
''' properties by name.
''' </summary>
<XmlRoot(ElementName:="returnsms", Namespace:="", IsNullable:=True)> _
Public Class ClassLcqxtReturnsms
    Public Overrides Function ToString() As String
        Return String.Format("message:{0}, remainpoint:{1}, returnstatus:{2}, successCounts:{3}, taskID:{4}", Me.message, Me.remainpoint, Me.returnstatus, Me.successCounts, Me.taskID)
    End Function
    Private returnstatusValue As String

    Private messageValue As String

    Private remainpointValue As String

    Private taskIDValue As String

    Private successCountsValue As Integer

    Public Property returnstatus() As String
        Get
            Return Me.returnstatusValue
        End Get
        Set(ByVal value As String)
            Me.returnstatusValue = value
        End Set
    End Property
    Public Property message() As String
        Get
            Return Me.messageValue
        End Get
        Set(ByVal value As String)
            Me.messageValue = value
        End Set
    End Property
    Public Property remainpoint() As String
        Get
            Return Me.remainpointValue
        End Get
        Set(ByVal value As String)
            Me.remainpointValue = value
        End Set
    End Property
    Public Property taskID() As String
        Get
            Return Me.taskIDValue
        End Get
        Set(ByVal value As String)
            Me.taskIDValue = value
        End Set
    End Property
    ''' <summary>
    ''' Typed as Integer, so a non-numeric value in the reply makes deserialization throw, which
    ''' BatchGetSms reports as a Nothing result.
    ''' </summary>
    Public Property successCounts() As Integer
        Get
            Return Me.successCountsValue
        End Get
        Set(ByVal value As Integer)
            Me.successCountsValue = value
        End Set
    End Property
End Class
End Namespace
