' Fetches a document's sign-time record asynchronously over HTTP and offers a blocking wrapper
' around that fetch. ClassFiveDataInterfaceWithSignStatus starts the request, deserializes the
' reply, attaches the detail list to the sheet, enriches it from SQL Server and raises
' recFiveData. ClassFiveDataInterfaceManagerWithSignStatus calls it and waits on an AutoResetEvent
' that its event handler sets, turning the callback into a return value with a three-minute limit.
' The manager's fields hold one request's state at a time, so each manager instance serves one
' call at a time.
Imports Newtonsoft.Json
Imports System.Data.SqlClient


Namespace ZenriRen
Public Class ClassFiveDataInterfaceWithSignStatus

    Public Event recFiveData(ByVal o As Object, ByVal fdf As ClassFiveDataAldaNex, ByVal recStr As String)

    Private databaseStr As String = ""

    Public Sub GetFiveData(ByVal DocNum As String, ByVal isInterval As Boolean, ByVal dbStr As String, ByVal isTest As Boolean)
        Try
            databaseStr = dbStr
            ' isTest is applied after isInterval, so it takes precedence when both are True.
            Dim httpReq As Net.HttpWebRequest = Net.WebRequest.Create(ClassZenriRenWebApiAddress.FiveDataUrl(String.Format("http://203.0.113.10:8082/satellite/sign_time/{0}", DocNum)))
            If isInterval = True Then
                httpReq = Net.WebRequest.Create(ClassZenriRenWebApiAddress.FiveDataUrl(String.Format("http://10.1.248.89:8082/satellite/sign_time/{0}", DocNum)))
            End If
            If isTest = True Then
                httpReq = Net.WebRequest.Create(ClassZenriRenWebApiAddress.FiveDataUrl(String.Format("http://203.0.113.20:8082/satellite/sign_time/{0}", DocNum)))
            End If
            With httpReq
                .BeginGetResponse(AddressOf GetFiveDataAsync, New Object() {httpReq, DocNum, isInterval})
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassFiveDataInterfaceWithSignStatus_GetFiveData")
        End Try
    End Sub

    Private Sub GetFiveDataAsync(ByVal ir As IAsyncResult)
        Dim s As Object = ir.AsyncState
        Dim httpReq As Net.HttpWebRequest = s(0)
        Dim DocNum As String = s(1)
        Dim isInterval As Boolean = s(2)
        Try
            With httpReq
                Using reader As IO.StreamReader = New IO.StreamReader(.EndGetResponse(ir).GetResponseStream())
                    Dim setting As JsonSerializerSettings = New JsonSerializerSettings()
                    setting.NullValueHandling = NullValueHandling.Ignore
                    Dim recStr As String = reader.ReadToEnd()
                    Dim fdf As ClassFiveDataAldaNex = JsonConvert.DeserializeObject(Of ClassFiveDataAldaNex)(recStr, setting)
                    If fdf IsNot Nothing Then
                        fdf.success = True
                        ' Detail rows arrive beside the sheet in the JSON and are attached to it
                        ' before BatchFiveData, so handlers find them on five_sheet.
                        fdf.five_sheet.FiveDetailDataList = fdf.five_sheets_details
                        fdf = BatchFiveData(fdf)
                    End If
                    ' If BatchFiveData threw, fdf is Nothing here while recStr still holds the raw
                    ' reply.
                    RaiseEvent recFiveData(ir, fdf, recStr)
                    My.Application.Log.WriteEntry("ClassFiveDataInterfaceWithSignStatus_GetFiveDataAsync:" & recStr)
                End Using
            End With
        Catch ex As Net.WebException
            Dim fdf As New ClassFiveDataAldaNex
            fdf.success = False
            RaiseEvent recFiveData(ir, fdf, "")
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassFiveDataInterfaceWithSignStatus_GetFiveDataAsync2" & httpReq.RequestUri.OriginalString)
        Catch ex As JsonSerializationException
            Dim fdf As New ClassFiveDataAldaNex
            fdf.success = False
            RaiseEvent recFiveData(ir, fdf, "")
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassFiveDataInterfaceWithSignStatus_GetFiveDataAsync1")
        Catch ex As Exception
            Dim fdf As New ClassFiveDataAldaNex
            fdf.success = False
            RaiseEvent recFiveData(ir, fdf, "")
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassFiveDataInterfaceWithSignStatus_GetFiveDataAsync")
        End Try
    End Sub

    Private Function BatchFiveData(ByVal fdf As ClassFiveDataAldaNex) As ClassFiveDataAldaNex
        Try
            If fdf IsNot Nothing AndAlso fdf.success = True Then
                ' Sender and site names are joined with a pipe, e.g. X and Y give X|Y; the
                ' database is opened only when success is True.
                fdf.five_sheet.Send_Name = fdf.five_sheet.Send_Name & "|" & fdf.five_sheet.Send_Site_Name
                Using sqlCon As New SqlConnection(databaseStr)
                    sqlCon.Open()
                    Dim cm As New ClassZenriRenCarrierManager
                    fdf.five_sheet.memo = fdf.five_sheet.Header_Remark
                    If fdf.five_sheet.Carrier_Number.Length > 0 Then
                        Dim carrier As ClassZenriRenCarrier = cm.GetByCarrier_id(sqlCon, fdf.five_sheet.Carrier_Number)
                        If carrier IsNot Nothing Then
                            fdf.five_sheet.Carrier_Name = carrier.carrier_name
                        End If
                    End If
                End Using
            End If
            Return fdf
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassFiveDataInterfaceWithSignStatus_BatchFiveData")
        End Try
        Return Nothing
    End Function

End Class

Public Class ClassFiveDataInterfaceManagerWithSignStatus
    ''' <summary>
    ''' WithEvents binds fdf_recFiveData to this field, so assigning a new instance in GetFiveData
    ''' moves the handler to it.
    ''' </summary>
    Private WithEvents fdfInterface As New ClassFiveDataInterfaceWithSignStatus
    Private hasRecFiveDataResult As Boolean = False
    Private fdf As New ClassFiveDataAldaNex
    ''' <summary>
    ''' Starts unsignaled; only the event handler sets it, waking the waiting GetFiveData.
    ''' </summary>
    Private sp As New Threading.AutoResetEvent(False)

    Public Function GetFiveData(ByVal DocNum As String, ByVal isInterval As Boolean, ByVal dbStr As String, ByVal isTest As Boolean) As ClassFiveDataAldaNex
        Try
            ' A fresh interface, result and flag per call, and Reset clears any signal left by an
            ' earlier reply, so a stale Set cannot end the next wait early.
            fdfInterface = New ClassFiveDataInterfaceWithSignStatus
            fdf = New ClassFiveDataAldaNex
            hasRecFiveDataResult = False
            sp.Reset()
            fdfInterface.GetFiveData(DocNum, isInterval, dbStr, isTest)
            ' Blocks the calling thread for up to 3 × 60 × 1000 = 180000 ms; if the request could
            ' not even be started, the interface only logs it, so this wait runs to the full
            ' limit.
            sp.WaitOne(3 * 60 * 1000)
            ' The flag, not WaitOne's return value, decides the outcome; the handler sets it
            ' before signaling.
            If hasRecFiveDataResult = True Then
                Return fdf
            Else
                ' On timeout the empty result made for this request is marked failed and returned.
                fdf.success = False
                Return fdf
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassFiveDataInterfaceManagerWithSignStatus_GetFiveData")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Runs on the response thread and stores the result before Set, so GetFiveData reads the
    ''' finished object once woken.
    ''' </summary>
    Private Sub fdf_recFiveData(ByVal o As Object, ByVal fdf As ClassFiveDataAldaNex, ByVal recStr As String) Handles fdfInterface.recFiveData
        hasRecFiveDataResult = True
        Me.fdf = fdf
        sp.Set()
    End Sub


End Class
End Namespace
