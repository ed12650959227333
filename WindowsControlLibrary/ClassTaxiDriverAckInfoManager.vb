' Reads and writes taxi-driver acknowledgement records in SQL Server, in the TaxiDriverAckInfo
' table and its TaxiDriverAckInfoTmp companion, and builds per-period call-count reports from
' them. Almost every public method comes in a pair: an overload taking a connection string opens
' its own connection and calls the overload taking an open SqlConnection, which does the real
' work. That lets a caller holding one open connection run several calls on it without
' reconnecting. Every row read, by any query, is turned into an object by GetFromReader. Errors
' never propagate: each method logs the exception and returns Nothing or -1.
Imports System.Data.SqlClient
Imports WindowsControlLibrary.Voice


''' <summary>
''' Holds no state of its own, so one instance can be shared, or a new one made per call. Each
''' method depends only on its arguments and the database.
''' </summary>
Public Class ClassTaxiDriverAckInfoManager

    '根据DB,call phone取得最近的一条的确认数据信息
    Public Function GetAckInfoLastestByCallPhone(ByVal dbStr As String, ByVal callPhone As String) As ClassTaxiDriverAckInfo
        Try
            ' The Using block closes the connection even though the Return inside it leaves early.
            ' The inner overload therefore always runs on a freshly opened connection that nobody
            ' else holds.
            Using sqlconn As New SqlClient.SqlConnection(dbStr)
                sqlconn.Open()
                Return GetAckInfoLastestByCallPhone(sqlconn, callPhone)
            End Using
        Catch ex As Exception
            ' Failures such as a bad connection string or an unreachable server land here. The
            ' caller sees Nothing, the same value it gets when no matching row exists, so the two
            ' cases cannot be told apart from the result.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAckInfoLastestByCallPhone")
        End Try
        Return Nothing
    End Function

    '根据sqlconn, callphone取得最近的一条数据信息
    Public Function GetAckInfoLastestByCallPhone(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal callPhone As String) As ClassTaxiDriverAckInfo
        Try
            ' The TOP 1 combined with ORDER BY createDate DESC picks the newest acknowledgement
            ' for the phone number. When several rows share the same newest createDate, which of
            ' them comes back is not fixed by the query.
            Dim sqlstr As String = "SELECT     top 1 * FROM         TaxiDriverAckInfo where callPhoneNum=@callPhone order by createDate desc"

            Using cmd As New SqlCommand(sqlstr, sqlConn)
                ' A Nothing phone is replaced by "", so the parameter always carries a value and
                ' the query looks for rows whose callPhoneNum is empty rather than failing.
                cmd.Parameters.AddWithValue("@callPhone", If(callPhone, ""))
                Using r As SqlDataReader = cmd.ExecuteReader()
                    ' The loop body returns on the first row, so it runs at most once. With no
                    ' rows the reader is closed and the method falls through to Return Nothing.
                    While r.Read
                        Return GetFromReader(r, False)
                    End While

                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAckInfoLastestByCallPhone")
        End Try
        Return Nothing

    End Function

    ''' <summary>
    ''' Returns every acknowledgement that matches both the call ID and the caller phone. It gives
    ''' back Nothing on any failure, including failure to open the connection.
    ''' </summary>
    Public Function GetAckInfoByCallIDCallPhone(ByVal dbStr As String, ByVal callID As Integer, ByVal callPhone As String) As List(Of ClassTaxiDriverAckInfo)
        Try
            Using sqlconn As New SqlClient.SqlConnection(dbStr)
                sqlconn.Open()
                Return GetAckInfoByCallIDCallPhone(sqlconn, callID, callPhone)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAckInfoByCallIDCallPhone")
        End Try
        Return Nothing
    End Function

    Public Function GetAckInfoByCallIDCallPhone(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal callID As Integer, ByVal callPhone As String) As List(Of ClassTaxiDriverAckInfo)
        Try
            ' The integer callID is concatenated as digits, while the phone goes through a
            ' parameter. For example, callID 1024 produces "callID=1024 and
            ' callPhoneNum=@callPhone".
            Dim sqlstr As String = "SELECT *  FROM TaxiDriverAckInfo where callID=" & callID & " and callPhoneNum=@callPhone"

            Using cmd As New SqlCommand(sqlstr, sqlConn)
                cmd.Parameters.AddWithValue("@callPhone", If(callPhone, ""))
                Using r As SqlDataReader = cmd.ExecuteReader()
                    Dim l As New List(Of ClassTaxiDriverAckInfo)
                    While r.Read
                        Dim o As ClassTaxiDriverAckInfo = GetFromReader(r, False)
                        ' GetFromReader returns Nothing for a row it could not map, such as one
                        ' with a NULL column. Those rows are dropped silently, so the list can
                        ' hold fewer items than the table has matching rows.
                        If Not o Is Nothing Then

                            l.Add(o)
                        End If
                    End While
                    ' An empty list means the query ran and nothing matched. Nothing means an
                    ' exception was logged.
                    Return l
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAckInfoByCallIDCallPhone")
        End Try
        Return Nothing
    End Function

    Public Function GetAckInfoByCsnDateCallType(ByVal dbStr As String, ByVal startTime As Date, ByVal endTime As Date, ByVal csn As Integer, callSrc As EnumAccessDeviceType) As List(Of ClassTaxiDriverAckInfo)
        Try
            Using sqlconn As New SqlClient.SqlConnection(dbStr)
                sqlconn.Open()
                Return GetAckInfoByCsnDateCallType(sqlconn, startTime, endTime, csn, callSrc)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAckInfoByCsnDateCallType")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Lists acknowledgements for vehicles grouped under center csn, created within [startTime,
    ''' endTime] inclusive, optionally limited to one call source. Rows are ordered by ackVno and
    ''' then createDate, so each vehicle's records come back together in time order.
    ''' </summary>
    Public Function GetAckInfoByCsnDateCallType(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal startTime As Date, ByVal endTime As Date, ByVal csn As Integer, callSrc As EnumAccessDeviceType) As List(Of ClassTaxiDriverAckInfo)
        Try
            ' Converting the enum to Byte puts its numeric value into the SQL text. For example,
            ' an enum value of 2 produces "callsrc=2".
            Dim cs As Byte = callSrc
            ' The join matches Vehicle.TerminalID against the last 12 characters of ackTid.
            ' LEN(ackTid)-11 is the start position of those characters. For a 15-character ackTid
            ' it is 4, and SUBSTRING takes characters 4 through 15. A 12-character ackTid starts
            ' at 1 and is compared whole.
            Dim sqlstr As String = "SELECT     TaxiDriverAckInfo.*  FROM         _Grouping INNER JOIN " & _
                                   " Vehicle ON _Grouping.VehicleSN = Vehicle.VehicleSN INNER JOIN " & _
                                   " TaxiDriverAckInfo ON Vehicle.TerminalID = SUBSTRING( TaxiDriverAckInfo.ackTid,LEN(TaxiDriverAckInfo.ackTid)-11,12)  where _Grouping.CenterSN=" & csn & " and createDate>='" & ToSqlDateText(startTime) & "' and createDate<='" & ToSqlDateText(endTime) & "' and callsrc=" & cs & " order by ackVno,createDate "
            ' The 所有 value replaces the query with one identical except that it has no callsrc
            ' condition, so rows from every source are returned.
            If callSrc = EnumAccessDeviceType.所有 Then
                sqlstr = "SELECT     TaxiDriverAckInfo.*  FROM         _Grouping INNER JOIN " & _
                         " Vehicle ON _Grouping.VehicleSN = Vehicle.VehicleSN INNER JOIN " & _
                         " TaxiDriverAckInfo ON Vehicle.TerminalID = SUBSTRING( TaxiDriverAckInfo.ackTid,LEN(TaxiDriverAckInfo.ackTid)-11,12)  where _Grouping.CenterSN=" & csn & " and createDate>='" & ToSqlDateText(startTime) & "' and createDate<='" & ToSqlDateText(endTime) & "'  order by ackVno,createDate "
            End If

            ' Unlike the phone-based queries, this one has no parameters, so it goes through the
            ' SqlGetReader helper on the open connection instead of building a SqlCommand here.
            ' The Using block closes the reader it returns.
            Using r As SqlDataReader = SqlGetReader(sqlConn, sqlstr, "GetAckInfoByCsnDateCallType")
                Dim l As New List(Of ClassTaxiDriverAckInfo)
                While r.Read
                    Dim o As ClassTaxiDriverAckInfo = GetFromReader(r, False)
                    If Not o Is Nothing Then

                        l.Add(o)
                    End If
                End While
                Return l
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAckInfoByCsnDateCallType")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' The tag is not interpreted here. It is copied unchanged onto each report row so the caller
    ''' can tell which request the rows belong to.
    ''' </summary>
    Public Function GetAckInfoCountByCsnDateCallTypeHour(ByVal dbStr As String, ByVal startTime As Date, ByVal endTime As Date, ByVal csn As Integer, tag As Object) As List(Of ClassTaxiCallCountReportTotal)
        Try
            Using sqlconn As New SqlClient.SqlConnection(dbStr)
                sqlconn.Open()
                Return GetAckInfoCountByCsnDateCallTypeHour(sqlconn, startTime, endTime, csn, tag)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAckInfoCountByCsnDateCallTypeHour")
        End Try
        Return Nothing
    End Function
    Public Function GetAckInfoCountByCsnDateCallTypeHour(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal startTime As Date, ByVal endTime As Date, ByVal csn As Integer, tag As Object) As List(Of ClassTaxiCallCountReportTotal)
        Try
            ' The WHERE clause ends with "CenterSN in " on purpose. The parenthesised list of
            ' centers is appended a few lines below.
            Dim sqlstr As String = "SELECT     TaxiDriverAckInfo.*  FROM         _Grouping INNER JOIN " & _
                                    " Vehicle ON _Grouping.VehicleSN = Vehicle.VehicleSN INNER JOIN " & _
                                    " TaxiDriverAckInfo ON Vehicle.TerminalID = SUBSTRING( TaxiDriverAckInfo.ackTid,LEN(TaxiDriverAckInfo.ackTid)-11,12)  where  createDate>='" & ToSqlDateText(startTime) & "' and createDate<='" & ToSqlDateText(endTime) & "'  and _Grouping.CenterSN in "
            Dim ufmanager As New ClassUserInfoManager
            ' The center list comes from the users visible under csn, and each user's CenterSN is
            ' added. Repeated CenterSN values only repeat inside the IN list, which does not
            ' change which rows match.
            Dim ul As List(Of ClassUserInfo) = ufmanager.GetAllUserinfoListInCentersn(sqlConn, csn, False)
            Dim str As String = ""
            For Each u As ClassUserInfo In ul
                str &= u.CenterSN & ","
            Next
            ' This strips the trailing comma. For example, users with centers 3, 5 and 5 build
            ' "3,5,5," and end up as "3,5,5". If no users come back, str stays "" and the SQL ends
            ' in "in ()". SQL Server rejects that, so the method logs and returns Nothing.
            If str.Length > 0 Then
                str = Left(str, str.Length - 1)
            End If
            sqlstr &= "(" & str & ")"
            Dim cs As New List(Of DateInMonth)
            ' Each entry in cs becomes exactly one report row, in the order the list is filled. A
            ' period with no calls still produces a row of zero counts.
            SplitDateByHour(startTime, endTime, cs)

            Using r As SqlDataReader = SqlGetReader(sqlConn, sqlstr, "GetAckInfoCountByCsnDateCallTypeHour")
                ' All matching rows for the whole range are loaded into memory once. They are then
                ' bucketed per period with LINQ instead of being counted with a separate query for
                ' each period.
                Dim l As New List(Of ClassTaxiDriverAckInfo)
                While r.Read
                    Dim o As ClassTaxiDriverAckInfo = GetFromReader(r, False)
                    If Not o Is Nothing Then
                        l.Add(o)
                    End If
                End While
                Dim cl As New List(Of ClassTaxiCallCountReportTotal)
                ' Enum.GetValues is assigned to a Byte array, which relies on the enum's values
                ' being stored as bytes. The array drives one detail entry for each enum member,
                ' 所有 included.
                Dim cts As Byte() = System.Enum.GetValues(GetType(EnumAccessDeviceType))
                For Each c As DateInMonth In cs
                    Dim report As New ClassTaxiCallCountReportTotal
                    ' With no rows at all, the branch below still builds a row for every period,
                    ' with zero in every count.
                    If l.Count > 0 Then
                        ' Both ends of the period are inclusive. A call stamped exactly at
                        ' c.EndDate counts toward this period, and it counts again in the next
                        ' period if that period starts at the same instant.
                        Dim l1 = (From tai In l Where tai.createDate >= c.StartDate And tai.createDate <= c.EndDate Select tai).ToList
                        If Not l1 Is Nothing Then
                            Dim l2 As New List(Of ClassTaxiCallCountReport)
                            For Each ct As EnumAccessDeviceType In cts
                                ' For example, if a period holds 7 calls, of which 4 have source A
                                ' and 3 have source B, the details show A=4, B=3 and 0 for every
                                ' other member. The 所有 member gets only the rows literally stored
                                ' with that value.
                                Dim l3 = (From tai In l1 Where tai.callSrc = ct Select tai).ToList
                                Dim r3 As New ClassTaxiCallCountReport
                                With r3
                                    .callCount = l3.Count
                                    .callSrc = ct
                                End With
                                l2.Add(r3)
                            Next
                            With report
                                .callDate = c.StartDate
                                .details = l2
                                Dim r1 As New ClassTaxiCallCountReport
                                With r1
                                    ' The total is the count of all calls in the period regardless
                                    ' of source. It therefore equals the sum of the detail counts
                                    ' only when every callSrc value in the data is a member of the
                                    ' enum.
                                    .callCount = l1.Count
                                    .callSrc = EnumAccessDeviceType.所有
                                End With
                                .totalReport = r1
                                .tag = tag
                            End With
                            cl.Add(report)
                        Else
                            With report
                                .callDate = c.StartDate
                                Dim l2 As New List(Of ClassTaxiCallCountReport)
                                For Each ct As EnumAccessDeviceType In cts
                                    Dim r3 As New ClassTaxiCallCountReport
                                    With r3
                                        .callCount = 0
                                        .callSrc = ct
                                    End With
                                    l2.Add(r3)
                                Next
                                .details = l2
                                Dim r1 As New ClassTaxiCallCountReport
                                With r1
                                    .callCount = 0
                                    .callSrc = EnumAccessDeviceType.所有
                                End With
                                .totalReport = r1
                                .tag = tag
                            End With
                            cl.Add(report)
                        End If
                    Else
                        ' The row shape is the same as in the filled case: one zeroed detail per
                        ' enum member plus a zeroed 所有 total. Consumers can rely on every row
                        ' having the same set of details.
                        With report
                            .callDate = c.StartDate
                            Dim l2 As New List(Of ClassTaxiCallCountReport)
                            For Each ct As EnumAccessDeviceType In cts
                                Dim r3 As New ClassTaxiCallCountReport
                                With r3
                                    .callCount = 0
                                    .callSrc = ct
                                End With
                                l2.Add(r3)
                            Next
                            .details = l2
                            Dim r1 As New ClassTaxiCallCountReport
                            With r1
                                .callCount = 0
                                .callSrc = EnumAccessDeviceType.所有
                            End With
                            .tag = tag
                            .totalReport = r1
                        End With
                        cl.Add(report)
                    End If
                Next
                Return cl
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAckInfoCountByCsnDateCallTypeHour")
        End Try
        Return Nothing
    End Function
    Public Function GetAckInfoCountByCsnDateCallType(ByVal dbStr As String, ByVal startTime As Date, ByVal endTime As Date, ByVal csn As Integer, tag As Object) As List(Of ClassTaxiCallCountReportTotal)
        Try
            Using sqlconn As New SqlClient.SqlConnection(dbStr)
                sqlconn.Open()
                Return GetAckInfoCountByCsnDateCallType(sqlconn, startTime, endTime, csn, tag)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAckInfoCountByCsnDateCallType")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' This does the same work as the hourly report above, except that SplitDateByDay cuts the
    ''' range into periods. Each resulting row therefore covers one day rather than one hour.
    ''' </summary>
    Public Function GetAckInfoCountByCsnDateCallType(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal startTime As Date, ByVal endTime As Date, ByVal csn As Integer, tag As Object) As List(Of ClassTaxiCallCountReportTotal)
        Try
            Dim sqlstr As String = "SELECT     TaxiDriverAckInfo.*  FROM         _Grouping INNER JOIN " & _
                                   " Vehicle ON _Grouping.VehicleSN = Vehicle.VehicleSN INNER JOIN " & _
                                   " TaxiDriverAckInfo ON Vehicle.TerminalID = SUBSTRING( TaxiDriverAckInfo.ackTid,LEN(TaxiDriverAckInfo.ackTid)-11,12)  where  createDate>='" & ToSqlDateText(startTime) & "' and createDate<='" & ToSqlDateText(endTime) & "'  and _Grouping.CenterSN in "
            Dim ufmanager As New ClassUserInfoManager
            Dim ul As List(Of ClassUserInfo) = ufmanager.GetAllUserinfoListInCentersn(sqlConn, csn, False)
            Dim str As String = ""
            For Each u As ClassUserInfo In ul
                str &= u.CenterSN & ","
            Next
            If str.Length > 0 Then
                str = Left(str, str.Length - 1)
            End If
            sqlstr &= "(" & str & ")"
            Dim cs As New List(Of DateInMonth)
            ' Changing the splitter is the only thing that separates this method from the hourly
            ' one. Any change to the counting logic below must be made in both methods to keep the
            ' two reports consistent.
            SplitDateByDay(startTime, endTime, cs)

            Using r As SqlDataReader = SqlGetReader(sqlConn, sqlstr, "GetAckInfoCountByCsnDateCallType")
                Dim l As New List(Of ClassTaxiDriverAckInfo)
                While r.Read
                    Dim o As ClassTaxiDriverAckInfo = GetFromReader(r, False)
                    If Not o Is Nothing Then

                        l.Add(o)
                    End If
                End While
                Dim cl As New List(Of ClassTaxiCallCountReportTotal)
                Dim cts As Byte() = System.Enum.GetValues(GetType(EnumAccessDeviceType))
                For Each c As DateInMonth In cs
                    Dim report As New ClassTaxiCallCountReportTotal
                    If l.Count > 0 Then
                        ' Days use the same inclusive bounds as hours. A row created exactly on a
                        ' shared boundary shows up in both adjacent days.
                        Dim l1 = (From tai In l Where tai.createDate >= c.StartDate And tai.createDate <= c.EndDate Select tai).ToList
                        If Not l1 Is Nothing Then
                            Dim l2 As New List(Of ClassTaxiCallCountReport)
                            For Each ct As EnumAccessDeviceType In cts
                                Dim l3 = (From tai In l1 Where tai.callSrc = ct Select tai).ToList
                                Dim r3 As New ClassTaxiCallCountReport
                                With r3
                                    .callCount = l3.Count
                                    .callSrc = ct
                                End With
                                l2.Add(r3)
                            Next
                            With report
                                .callDate = c.StartDate
                                .details = l2
                                Dim r1 As New ClassTaxiCallCountReport
                                With r1
                                    ' The day's total counts every row whose createDate falls in
                                    ' the day, whatever its callSrc. It is stored as a report
                                    ' whose source is 所有.
                                    .callCount = l1.Count
                                    .callSrc = EnumAccessDeviceType.所有
                                End With
                                .totalReport = r1
                                .tag = tag
                            End With
                            cl.Add(report)
                        Else
                            With report
                                .callDate = c.StartDate
                                Dim l2 As New List(Of ClassTaxiCallCountReport)
                                For Each ct As EnumAccessDeviceType In cts
                                    Dim r3 As New ClassTaxiCallCountReport
                                    With r3
                                        .callCount = 0
                                        .callSrc = ct
                                    End With
                                    l2.Add(r3)
                                Next
                                .details = l2
                                Dim r1 As New ClassTaxiCallCountReport
                                With r1
                                    .callCount = 0
                                    .callSrc = EnumAccessDeviceType.所有
                                End With
                                .totalReport = r1
                                .tag = tag
                            End With
                            cl.Add(report)
                        End If
                    Else
                        With report
                            .callDate = c.StartDate
                            Dim l2 As New List(Of ClassTaxiCallCountReport)
                            For Each ct As EnumAccessDeviceType In cts
                                Dim r3 As New ClassTaxiCallCountReport
                                With r3
                                    .callCount = 0
                                    .callSrc = ct
                                End With
                                l2.Add(r3)
                            Next
                            .details = l2
                            Dim r1 As New ClassTaxiCallCountReport
                            With r1
                                .callCount = 0
                                .callSrc = EnumAccessDeviceType.所有
                            End With
                            .tag = tag
                            .totalReport = r1
                        End With
                        cl.Add(report)
                    End If
                Next
                Return cl
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAckInfoCountByCsnDateCallType")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the number of rows removed from the temporary table, or -1 if the connection could
    ''' not be opened or the delete failed.
    ''' </summary>
    Public Function DeleteFromTableTmpByCallID(ByVal dbStr As String, ByVal callID As Integer, ByVal _callPhone As String) As Integer
        Try
            Using sqlconn As New SqlClient.SqlConnection(dbStr)
                sqlconn.Open()
                Return DeleteFromTableTmpByCallID(sqlconn, callID, _callPhone)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiDriverAckInfoManager_DeleteFromTableTmpByCallID")
        End Try
        Return -1
    End Function
    Public Function DeleteFromTableTmpByCallID(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal callID As Integer, ByVal _callPhone As String) As Integer
        Try
            ' Only rows matching both the call ID and the phone are deleted. callID goes into the
            ' SQL text as digits.
            Dim sqlstr As String = "delete from TaxiDriverAckInfoTmp where callid=" & callID & " and callPhoneNum=@callPhone"

            Using cmd As New SqlCommand(sqlstr, sqlConn)
                ' VB's Trim turns Nothing into "" and also strips spaces, so " 5551234 " matches a
                ' stored "5551234". A stored value that has surrounding spaces is never matched.
                cmd.Parameters.AddWithValue("@callPhone", Trim(_callPhone))
                ' ExecuteNonQuery reports how many rows were deleted. Zero means nothing matched,
                ' which is distinct from the -1 that signals an error.
                Return cmd.ExecuteNonQuery()
            End Using

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiDriverAckInfoManager_DeleteFromTableTmpByCallID")
        End Try
        Return -1
    End Function

    Public Function GetListFromTmp(ByVal dbStr As String) As List(Of ClassTaxiDriverAckInfo)
        Try
            Using sqlconn As New SqlClient.SqlConnection(dbStr)
                sqlconn.Open()
                Return GetListFromTmp(sqlconn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiDriverAckInfoManager_GetListFromTmp")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Reads the whole temporary table with no filter or ordering. The returned list therefore
    ''' grows with the table, and row order is whatever the server returns.
    ''' </summary>
    Public Function GetListFromTmp(ByVal sqlConn As System.Data.SqlClient.SqlConnection) As List(Of ClassTaxiDriverAckInfo)
        Try
            Dim sqlstr As String = "select * from TaxiDriverAckInfoTmp"

            Using r As SqlDataReader = SqlGetReader(sqlConn, sqlstr, "ClassTaxiDriverAckInfoManager_GetListFromTmp")
                Dim l As New List(Of ClassTaxiDriverAckInfo)
                While r.Read
                    ' Passing True makes GetFromReader also read oprState, which the main
                    ' TaxiDriverAckInfo queries never request.
                    Dim o As ClassTaxiDriverAckInfo = GetFromReader(r, True)
                    If Not o Is Nothing Then

                        l.Add(o)
                    End If
                End While
                Return l
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiDriverAckInfoManager_GetListFromTmp")
        End Try
        Return Nothing
    End Function

    Public Function GetListByAckVno(ByVal dbStr As String, ByVal ackVno As String) As List(Of ClassTaxiDriverAckInfo)
        Try
            Using sqlconn As New SqlClient.SqlConnection(dbStr)
                sqlconn.Open()
                Return GetListByAckVno(sqlconn, ackVno)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiDriverAckInfoManager_GetListByAckVno")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Finds every acknowledgement for one vehicle number. A Nothing ackVno is sent as "", so it
    ''' matches rows with an empty ackVno.
    ''' </summary>
    Public Function GetListByAckVno(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal ackVno As String) As List(Of ClassTaxiDriverAckInfo)
        Try
            Dim sqlstr As String = "select * from TaxiDriverAckInfo where ackVno=@ackVno"

            Using cmd As New SqlCommand(sqlstr, sqlConn)
                cmd.Parameters.AddWithValue("@ackVno", If(ackVno, ""))
                Using r As SqlDataReader = cmd.ExecuteReader()
                    Dim l As New List(Of ClassTaxiDriverAckInfo)
                    While r.Read
                        Dim o As ClassTaxiDriverAckInfo = GetFromReader(r, False)
                        If Not o Is Nothing Then

                            l.Add(o)
                        End If
                    End While
                    Return l
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiDriverAckInfoManager_GetListByAckVno")
        End Try
        Return Nothing
    End Function

    Public Function GetListByTidDate(ByVal dbStr As String, ByVal tid As String, ByVal startTime As Date, ByVal endTime As Date) As List(Of ClassTaxiDriverAckInfo)
        Try
            Using sqlconn As New SqlClient.SqlConnection(dbStr)
                sqlconn.Open()
                Return GetListByTidDate(sqlconn, tid, startTime, endTime)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiDriverAckInfoManager_GetListByTidDate")
        End Try
        Return Nothing
    End Function

    Public Function GetListByTidDate(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal tid As String, ByVal startTime As Date, ByVal endTime As Date) As List(Of ClassTaxiDriverAckInfo)
        Try
            ' Both time bounds are strict here, so rows stamped exactly at startTime or endTime
            ' are left out. The center-based queries keep them, because they use >= and <=.
            Dim sqlstr As String = "select * from TaxiDriverAckInfo where ackTid=@tid and createDate>'" & ToSqlDateText(startTime) & "' and createDate<'" & ToSqlDateText(endTime) & "'"

            Using cmd As New SqlCommand(sqlstr, sqlConn)
                ' ackTid must equal tid exactly here. The center queries, by contrast, compare
                ' only the last 12 characters of ackTid.
                cmd.Parameters.AddWithValue("@tid", If(tid, ""))
                Using r As SqlDataReader = cmd.ExecuteReader()
                    Dim l As New List(Of ClassTaxiDriverAckInfo)
                    While r.Read
                        Dim o As ClassTaxiDriverAckInfo = GetFromReader(r, False)
                        If Not o Is Nothing Then

                            l.Add(o)
                        End If
                    End While
                    Return l
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiDriverAckInfoManager_GetListByTidDate")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Every query in the class funnels each row through this method. The columns it reads, and
    ''' oprState when isTmp is True, must exist in the result set, or the lookup throws and the row
    ''' is dropped.
    ''' </summary>
    Public Function GetFromReader(ByVal r As SqlDataReader, ByVal isTmp As Boolean) As ClassTaxiDriverAckInfo
        Try
            Dim o As New ClassTaxiDriverAckInfo
            With o
                ' Each column is assigned straight from the reader. A NULL column arrives as
                ' DBNull, which cannot be converted to these fields; the resulting exception is
                ' logged and Nothing is returned, which the callers skip.
                .ackDriverPhone = r.Item("ackDriverPhone")
                .ackTid = r.Item("ackTid")
                .ackVno = r.Item("ackVno")
                .callId = r.Item("callId")
                .companyID = r.Item("companyID")
                .createDate = r.Item("createDate")
                .sn = r.Item("sn")
                .callPhoneNum = r.Item("callPhoneNum")
                .callSrc = r.Item("callSrc")

                .ackLng = r.Item("ackLng")
                .ackLat = r.Item("ackLat")
                ' Only the temporary table is read with isTmp set to True. Passing True on a
                ' TaxiDriverAckInfo reader would fail the oprState lookup and drop every row.
                If isTmp Then
                    .oprState = r.Item("oprState")
                End If
            End With
            Return o
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiDriverAckInfoManager_GetFromReader")
        End Try
        Return Nothing

    End Function

    ''' <summary>
    ''' Returns the number of rows inserted, normally 1, or -1 when the connection or the insert
    ''' fails.
    ''' </summary>
    Public Function Insert(ByVal dbStr As String, ByVal t As ClassTaxiDriverAckInfo) As Integer
        Try
            Using sqlconn As New SqlClient.SqlConnection(dbStr)
                sqlconn.Open()
                Return Insert(sqlconn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiDriverAckInfoManager_Insert")
        End Try
        Return -1
    End Function

    Public Function Insert(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal t As ClassTaxiDriverAckInfo) As Integer
        Try

            With t
                ' createDate is set from this machine's clock at insert time, so any createDate
                ' already on t is ignored, and sn and oprState are not written. The coordinates
                ' are formatted with InvariantCulture, so 113.25 is written as "113.25" rather
                ' than "113,25". The comma form would split one value into two items in the VALUES
                ' list.
                Dim sqlstr As String = "INSERT INTO TaxiDriverAckInfo (ackTid, ackVno, ackDriverPhone, callId, companyID, " & _
                      "createDate, callPhoneNum, callSrc, ackLng, ackLat)" & _
                      "VALUES (@ackTid,@ackVno,@ackDriverPhone," & _
                      .callId & ",@companyID,'" & ToSqlDateText(Now) & "', @callPhoneNum," & _
                      .callSrc & "," & .ackLng.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & .ackLat.ToString(System.Globalization.CultureInfo.InvariantCulture) & ")"
                Using cmd As New SqlCommand(sqlstr, sqlConn)
                    ' Each text field that is Nothing is sent as "", so the insert stores empty
                    ' strings rather than failing on a missing parameter value.
                    cmd.Parameters.AddWithValue("@ackTid", If(.ackTid, ""))
                    cmd.Parameters.AddWithValue("@ackVno", If(.ackVno, ""))
                    cmd.Parameters.AddWithValue("@ackDriverPhone", If(.ackDriverPhone, ""))
                    cmd.Parameters.AddWithValue("@companyID", If(.companyID, ""))
                    cmd.Parameters.AddWithValue("@callPhoneNum", If(.callPhoneNum, ""))
                    ' The connection overload returns this count directly to the caller. It does
                    ' not re-read the new row, so the sn the database assigns to it is not known
                    ' here.
                    Return cmd.ExecuteNonQuery()
                End Using
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiDriverAckInfoManager_Insert")
        End Try
        Return -1
    End Function

End Class
