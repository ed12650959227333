' Fetches unsigned header and detail records for a document number and user over HTTP, adds data
' from a SQL Server database, and reports the result through the recFiveData event.
' GetUnsignedFiveData stores the connection string, chooses one of three base URLs and starts an
' asynchronous GET. GetUnsignedFiveDataAsync deserializes the reply and passes it through
' BatchUnsignedFiveData, which fills in carrier names and groups details under headers before the
' event is raised. dataBaseStr is shared instance state, so overlapping calls on one instance use
' whichever connection string was set last.
Imports System.IO
Imports System.Net
Imports WindowsControlLibrary.ZenriRen
Imports System.Web
Imports Newtonsoft.Json
Namespace ZenriRen
Public Class ClassUnsignedFiveDataInterface
    ''' <summary>
    ''' recStr carries the raw reply on success but the exception message on failure.
    ''' </summary>
    Public Event recFiveData(ByVal o As Object, ByVal fdf As ClassFiveDataAldaNexUnsigned, ByVal recStr As String)

    Dim dataBaseStr As String = ""
    Public Sub New()

    End Sub
    '获取未提交的五大表信息
    Public Sub GetUnsignedFiveData(ByVal oa As String, ByVal isInterval As Boolean, ByVal dbStr As String, ByVal docNumber As String, ByVal isTest As Boolean)
        Try
            ' Kept for the callback, which opens its database connection with it after the reply
            ' arrives.
            Me.dataBaseStr = dbStr
            Dim hwrq As HttpWebRequest = CType(HttpWebRequest.Create(ClassZenriRenWebApiAddress.FiveDataUrl(String.Format("http://203.0.113.10:8082/satellite/no_sign/?DOC_NUMBER={0}&SIGNIN_USER_NAME={1}", docNumber, oa))), HttpWebRequest)
            ' isTest overrides isInterval because it is checked last.
            If isInterval Then
                hwrq = CType(HttpWebRequest.Create(ClassZenriRenWebApiAddress.FiveDataUrl(String.Format("http://203.0.113.20:8082/satellite/no_sign/?DOC_NUMBER={0}&SIGNIN_USER_NAME={1}", docNumber, oa))), HttpWebRequest)
            End If
            If isTest Then
                hwrq = CType(HttpWebRequest.Create(ClassZenriRenWebApiAddress.FiveDataUrl(String.Format("http://203.0.113.30:8082/satellite/no_sign/?DOC_NUMBER={0}&SIGNIN_USER_NAME={1}", docNumber, oa))), HttpWebRequest)
            End If
            With hwrq
                ' The callback reads this array by index: the request at 0, oa at 1 and isInterval
                ' at 2.
                .BeginGetResponse(New AsyncCallback(AddressOf GetUnsignedFiveDataAsync), New Object() {hwrq, oa, isInterval})
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetUnsignedFiveData")
        End Try
    End Sub

    Private Sub GetUnsignedFiveDataAsync(ByVal ir As IAsyncResult)
        Dim hwrq As HttpWebRequest
        Dim oa As String
        Dim isInterval As Boolean

        Try
            hwrq = ir.AsyncState(0)
            oa = ir.AsyncState(1)
            isInterval = ir.AsyncState(2)
            With hwrq
                Using sr As New StreamReader(.EndGetResponse(ir).GetResponseStream)
                    Dim jss As New JsonSerializerSettings
                    jss.NullValueHandling = NullValueHandling.Ignore
                    Dim recStr As String = sr.ReadToEnd()
                    Dim fdf As ClassFiveDataAldaNexUnsigned = JsonConvert.DeserializeObject(Of ClassFiveDataAldaNexUnsigned)(recStr, jss)
                    ' success must be set before BatchUnsignedFiveData, which skips all of its
                    ' work when success is False.
                    If Not fdf Is Nothing Then
                        fdf.success = True
                        fdf = BatchUnsignedFiveData(fdf)
                    End If

                    ' Raised even when fdf is Nothing, for an empty body or a failed batch step,
                    ' so listeners must check for Nothing before reading success.
                    RaiseEvent recFiveData(ir, fdf, recStr)
                    My.Application.Log.WriteEntry("GetUnsignedFiveDataAsync:" + recStr)
                End Using
            End With
        Catch ex As WebException
            ' Each failure raises the event with an empty, unsuccessful result; only the general
            ' case is also logged.
            Dim fdf As New ClassFiveDataAldaNexUnsigned
            fdf.success = False
            RaiseEvent recFiveData(ir, fdf, ex.Message)
        Catch ex As JsonSerializationException
            Dim fdf As New ClassFiveDataAldaNexUnsigned
            fdf.success = False
            RaiseEvent recFiveData(ir, fdf, ex.Message)
        Catch ex As Exception
            Dim fdf As New ClassFiveDataAldaNexUnsigned
            fdf.success = False
            RaiseEvent recFiveData(ir, fdf, ex.Message)
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetUnsignedFiveDataAsync")
        End Try

    End Sub
    '补充承运商名称，并将明细数据整理到单头中
    Private Function BatchUnsignedFiveData(ByVal fdf As ClassFiveDataAldaNexUnsigned) As ClassFiveDataAldaNexUnsigned
        Try
            If Not fdf Is Nothing Then
                If fdf.success Then
                    ' One connection serves every carrier lookup in the loop and is closed by
                    ' Using afterwards.
                    Using con As New SqlClient.SqlConnection(dataBaseStr)
                        con.Open()
                        Dim ccm As New ClassZenriRenCarrierManager
                        For Each fd As ClassFiveData In fdf.no_sign_header
                            ' Example: Send_Name "A" with Send_Site_Name "B" becomes "A|B";
                            ' processing the same record again would append another "|B".
                            fd.Send_Name = fd.Send_Name & "|" & fd.Send_Site_Name
                            fd.memo = fd.Header_Remark
                            ' An empty carrier number skips the lookup, and an unmatched id leaves
                            ' Carrier_Name as it was.
                            If fd.Carrier_Number.Length > 0 Then
                                Dim cr As ClassZenriRenCarrier = ccm.GetByCarrier_id(con, fd.Carrier_Number)
                                If Not cr Is Nothing Then

                                    fd.Carrier_Name = cr.carrier_name
                                End If
                            End If
                        Next
                        ' Details are attached only after every header has been filled in, and
                        ' this call also sorts the headers by Doc_Number, descending.
                        fdf.ConvertDetailToFiveData()
                    End Using
                End If
            End If
            ' Returns the same object it was given, untouched when success is False.
            Return fdf
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchUnsignedFiveData")
        End Try
        ' Reached only after an exception, so a database or lookup failure discards the whole
        ' response.
        Return Nothing
    End Function
End Class
End Namespace
