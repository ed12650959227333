' Fetches one document's five-sheet record from an HTTP service without blocking and reports it
' through the recFiveData event. GetFiveData picks the endpoint and starts the request.
' GetFiveDataAsync runs when the response arrives, deserializes the JSON and hands the object to
' BatchFiveData, which merges fields and looks up the carrier name in SQL Server. The connection
' string passed to GetFiveData is kept in databaseStr for that later lookup, so a second call made
' before the first reply arrives replaces it.
Imports Newtonsoft.Json


Namespace ZenriRen
Public Class ClassFiveDataInterface

    ''' <summary>
    ''' Raised once per request, on the thread that completes the response, with the IAsyncResult as
    ''' sender; failures arrive as a new object whose success is False and an empty string.
    ''' </summary>
    Public Event recFiveData(ByVal o As Object, ByVal fdf As ClassFiveDataAldaNex, ByVal recStr As String)

    Private databaseStr As String = ""

    Public Sub GetFiveData(ByVal DocNum As String, ByVal isInterval As Boolean, ByVal dbStr As String, ByVal isTest As Boolean)
        Try
            databaseStr = dbStr
            ' The default URL is replaced when isInterval is set, and isTest is checked last, so
            ' with both flags True the test endpoint wins.
            Dim httpReq As Net.HttpWebRequest = Net.WebRequest.Create(ClassZenriRenWebApiAddress.FiveDataUrl(String.Format("http://203.0.113.10:8082/satellite/five_sheet/{0}", DocNum)))
            If isInterval = True Then
                httpReq = Net.WebRequest.Create(ClassZenriRenWebApiAddress.FiveDataUrl(String.Format("http://10.1.248.89:8082/satellite/five_sheet/{0}", DocNum)))
            End If
            If isTest = True Then
                httpReq = Net.WebRequest.Create(ClassZenriRenWebApiAddress.FiveDataUrl(String.Format("http://203.0.113.20:8082/satellite/five_sheet/{0}", DocNum)))
            End If
            With httpReq
                ' The state array carries the request back to the callback, which unpacks it by
                ' position, so its order must match GetFiveDataAsync.
                .BeginGetResponse(AddressOf GetFiveDataAsync, New Object() {httpReq, DocNum, isInterval})
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveData")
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
                    ' Null JSON values are skipped, so they leave property defaults in place.
                    setting.NullValueHandling = NullValueHandling.Ignore
                    Dim recStr As String = reader.ReadToEnd()
                    Dim fdf As ClassFiveDataAldaNex = JsonConvert.DeserializeObject(Of ClassFiveDataAldaNex)(recStr, setting)
                    ' A body of JSON null deserializes to Nothing; post-processing is skipped and
                    ' the event carries Nothing with the raw text.
                    If fdf IsNot Nothing Then
                        fdf.success = True
                        fdf = BatchFiveData(fdf)
                    End If
                    RaiseEvent recFiveData(ir, fdf, recStr)
                    My.Application.Log.WriteEntry("GetFiveDataAsync:" & recStr)
                End Using
            End With
        Catch ex As Net.WebException
            Dim fdf As New ClassFiveDataAldaNex
            fdf.success = False
            RaiseEvent recFiveData(ir, fdf, "")
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDataAsync2" & httpReq.RequestUri.OriginalString)
        Catch ex As JsonSerializationException
            Dim fdf As New ClassFiveDataAldaNex
            fdf.success = False
            RaiseEvent recFiveData(ir, fdf, "")
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDataAsync1")
        Catch ex As Exception
            Dim fdf As New ClassFiveDataAldaNex
            fdf.success = False
            RaiseEvent recFiveData(ir, fdf, "")
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDataAsync")
        End Try
    End Sub

    Private Function BatchFiveData(ByVal fdf As ClassFiveDataAldaNex) As ClassFiveDataAldaNex
        Try
            If fdf IsNot Nothing AndAlso fdf.success = True Then
                ' Sender and site names are packed into one field with a pipe, e.g. A and B become
                ' A|B.
                fdf.five_sheet.Send_Name = fdf.five_sheet.Send_Name & "|" & fdf.five_sheet.Send_Site_Name
                Using sqlCon As New SqlClient.SqlConnection(databaseStr)
                    sqlCon.Open()
                    Dim cm As New ClassZenriRenCarrierManager
                    fdf.five_sheet.memo = fdf.five_sheet.Header_Remark
                    ' The lookup runs only for a non-empty number; if no carrier is found,
                    ' Carrier_Name keeps whatever the JSON supplied.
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
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchFiveData")
        End Try
        ' Reached only after an exception, so the event then carries Nothing instead of the parsed
        ' object.
        Return Nothing
    End Function

End Class
End Namespace
