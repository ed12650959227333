' Requests sign-exception data for a user over HTTP and reports it through the recFiveData event.
' GetSignedFailedFiveData chooses one of three endpoints, passes it through
' ClassZenriRenWebApiAddress.FiveDataUrl and begins an asynchronous GET. It packs the request, oa
' and isInterval into an Object array as the async state. GetSignedFailedFiveDataAsync completes
' the response, deserializes the JSON and raises the event. The overload that takes recStr parses
' text the caller already holds, in the same way and synchronously. Each caught failure after the
' request starts raises the event with a new result whose success is False and with empty text.
Imports Newtonsoft.Json
Imports System.Net
Imports System.IO
Imports System.Web

Namespace ZenriRen
Public Class ClassSignedFailedFiveDataInterface

    Public Sub New()
    End Sub

    Public Event recFiveData As recFiveDataEventHandler
    Dim dataBaseStr As String = ""


    Public Sub GetSignedFailedFiveData(ByVal oa As String, ByVal isInterval As Boolean, ByVal dbStr As String, ByVal isTest As String)
        Try
            dataBaseStr = dbStr
            ' The default endpoint is replaced when isInterval is set, and replaced again when
            ' isTest is set, so isTest wins when both flags are set.
            Dim hwrt As HttpWebRequest = WebRequest.Create(ClassZenriRenWebApiAddress.FiveDataUrl(String.Format("http://203.0.113.10:8082/satellite/sign_exception/?SIGNIN_USER_NAME={0}", oa)))
            If (isInterval = True) Then
                hwrt = WebRequest.Create(ClassZenriRenWebApiAddress.FiveDataUrl(String.Format("http://10.1.248.89:8082/satellite/sign_exception/?SIGNIN_USER_NAME={0}", oa)))
            End If
            ' The managers pass a Boolean, which arrives here as the text True or False and is
            ' converted back by the If.
            If (isTest) Then
                hwrt = WebRequest.Create(ClassZenriRenWebApiAddress.FiveDataUrl(String.Format("http://203.0.113.20:8082/satellite/sign_exception/?SIGNIN_USER_NAME={0}", oa)))
            End If
            With hwrt
                ' Returns at once; the callback runs when the response completes.
                .BeginGetResponse(New AsyncCallback(AddressOf GetSignedFailedFiveDataAsync), New Object() {hwrt, oa, isInterval})
            End With
        Catch ex As Exception
            ' Errors before the request begins only reach this log; no event is raised, so a
            ' waiting manager runs to its timeout.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetSignedFailedFiveData")
        End Try
    End Sub
    Public Delegate Sub recFiveDataEventHandler(ByVal o As Object, ByVal fdf As ClassFiveDataAldaNexSignedFailedResult, ByVal recStr As String)

    Private Sub GetSignedFailedFiveDataAsync(ir As System.IAsyncResult)
        Dim FiveDataWebRequest As HttpWebRequest
        Dim isInterval As Boolean
        Dim oa As String
        Try
            ' Indexes 0 to 2 must match the order of the state array built in
            ' GetSignedFailedFiveData.
            FiveDataWebRequest = CType(ir.AsyncState(0), HttpWebRequest)
            oa = CType(ir.AsyncState(1), String)
            isInterval = CType(ir.AsyncState(2), Boolean)
            With (FiveDataWebRequest)
                ' EndGetResponse throws WebException when the request fails, which sends control
                ' to the first catch.
                Using resStream = New StreamReader(.EndGetResponse(ir).GetResponseStream)
                    Dim jsonSetting As New JsonSerializerSettings
                    ' Null values in the JSON are skipped, so the fields keep their defaults
                    ' instead of being set to null.
                    jsonSetting.NullValueHandling = NullValueHandling.Ignore
                    Dim recStr As String = resStream.ReadToEnd()
                    ' For a body of null, DeserializeObject returns Nothing, and the event is then
                    ' raised with Nothing.
                    Dim fdf As ClassFiveDataAldaNexSignedFailedResult = JsonConvert.DeserializeObject(Of ClassFiveDataAldaNexSignedFailedResult)(recStr, jsonSetting)
                    If (Not fdf Is Nothing) Then
                        ' Any parsed object counts as success, whatever its content.
                        fdf.success = True
                    End If
                    ' The sender is the IAsyncResult rather than this instance. Handlers run
                    ' before the entry below is logged.
                    RaiseEvent recFiveData(ir, fdf, recStr)
                    My.Application.Log.WriteEntry("GetSignedFailedFiveDataAsync:" + recStr)
                End Using
            End With
        Catch ex1 As WebException
            Dim fdf As New ClassFiveDataAldaNexSignedFailedResult
            fdf.success = False
            RaiseEvent recFiveData(ir, fdf, "")
        Catch ex2 As JsonSerializationException
            Dim fdf As New ClassFiveDataAldaNexSignedFailedResult
            fdf.success = False
            RaiseEvent recFiveData(ir, fdf, "")
        Catch ex As Exception
            Dim fdf As New ClassFiveDataAldaNexSignedFailedResult
            fdf.success = False
            RaiseEvent recFiveData(ir, fdf, "")
            ' Only this branch logs the exception; the two specific branches above just report
            ' failure.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetSignedFailedFiveDataAsync1")
        End Try
    End Sub

    ''' <summary>
    ''' Same parsing and event as the async callback, but run on the caller's thread with Me as the
    ''' sender.
    ''' </summary>
    Public Sub GetSignedFailedFiveData(recStr As String)
        Try
            Dim fdf As ClassFiveDataAldaNexSignedFailedResult
            Dim jsonSetting As New JsonSerializerSettings
            jsonSetting.NullValueHandling = NullValueHandling.Ignore
            fdf = JsonConvert.DeserializeObject(Of ClassFiveDataAldaNexSignedFailedResult)(recStr, jsonSetting)
            If (Not fdf Is Nothing) Then
                fdf.success = True
            End If
            RaiseEvent recFiveData(Me, fdf, recStr)
            My.Application.Log.WriteEntry("GetSignedFailedFiveDataAsync2:" + recStr)
        Catch ex1 As WebException
            Dim fdf As New ClassFiveDataAldaNexSignedFailedResult
            fdf.success = False
            RaiseEvent recFiveData(Me, fdf, "")
        Catch ex2 As JsonSerializationException
            Dim fdf As New ClassFiveDataAldaNexSignedFailedResult
            fdf.success = False
            RaiseEvent recFiveData(Me, fdf, "")
        Catch ex As Exception
            Dim fdf As New ClassFiveDataAldaNexSignedFailedResult
            fdf.success = False
            RaiseEvent recFiveData(Me, fdf, "")
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetSignedFailedFiveDataAsync12")
        End Try
    End Sub

End Class
End Namespace
