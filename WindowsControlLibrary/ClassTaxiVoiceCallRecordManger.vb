' Runs SQL Server queries that return voice call records joined to their acknowledgement rows and
' vehicles, always limited to a time window and a CenterSN. The optional extra filters are a
' comma-separated ackTid list, an ackVno fragment, a callPhone fragment or a single ackTid. Each
' query has two overloads. The one taking a connection string opens and disposes its own
' SqlConnection and hands the work to the one taking an open connection, which builds the SQL
' text, runs it through ModuleSql.SqlGetReader and maps each row with GetClassFromReader. The
' class holds no state between calls. Every method logs any exception through My.Application.Log
' and returns Nothing, so Nothing means failure and an empty list means no matching rows.
Imports System.Data.SqlClient

Public Class ClassTaxiVoiceCallRecordManger

    ''' <summary>
    ''' 获取一个日期段内 车台应答 的指令录音列表
    ''' </summary>
    ''' <param name="dbStr">数据库连接字符串</param>
    ''' <param name="st">开始时间</param>
    ''' <param name="et">结束时间</param>
    ''' <param name="tidList">TID列表字符串，用，分隔</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetRecordListByDateAckDriverTidList(ByVal dbStr As String, ByVal st As Date, ByVal et As Date, ByVal csn As Integer, ByVal tidList As String, ByRef sqlCmd As String, Optional ByVal hasVoiceData As Boolean = True) As List(Of ClassTaxiVoiceCallRecord)
        ' Using disposes the connection only after the inner overload has read every row into its
        ' list, so the returned records stay usable. The inner overload catches its own errors and
        ' returns Nothing, so in practice this Catch handles failures creating or opening the
        ' connection.
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return GetRecordListByDateAckDriverTidList(conn, st, et, csn, tidList, sqlCmd, hasVoiceData)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetRecordListByDateAckDriverTidList")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' 查询 一个时段内 车辆的录音列表
    ''' </summary>
    ''' <param name="sqlConn">数据库连接</param>
    ''' <param name="st">开始时间</param>
    ''' <param name="et">截止时间</param>
    ''' <param name="csn">用户CenterSN</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetRecordListByDateAckDriverTidList(ByVal sqlConn As SqlConnection, ByVal st As Date, ByVal et As Date, ByVal csn As Integer, ByVal tidListStr As String, ByRef sqlCmd As String, Optional ByVal hasVoiceData As Boolean = True) As List(Of ClassTaxiVoiceCallRecord)
        Try
            Dim sql As String

            Dim cpy As Voice.ClassTaxiCompanyInfoManager

            '获取公司信息
            cpy = New Voice.ClassTaxiCompanyInfoManager

            Dim c As Voice.ClassTaxiCompanyInfo
            ' The company is looked up by CenterSN on the same open connection. When one is found,
            ' its companyID narrows the query further; when it is Nothing, only the CenterSN
            ' limits the company.
            c = cpy.GetClassByCentersn(sqlConn, csn)


            ' Split always yields at least one element, so an empty tidListStr becomes one empty
            ' pattern, like '%%', which matches every non-null ackTid. A Nothing tidListStr throws
            ' here and the method returns Nothing. Items are not trimmed, so "A, B" searches for "
            ' B" with its leading space.
            Dim tidArray() As String = tidListStr.Split(",")
            Dim tsb As New System.Text.StringBuilder
            tsb.Append("(")
            For Each tid As String In tidArray
                ' Each ID becomes a substring LIKE test, with single quotes doubled so the value
                ' stays inside its literal, and the tests are joined by OR.
                tsb.Append(" TaxiCallAckSms.ackTid like'%" & Replace(tid, "'", "''") & "%' or ")
            Next


            ' Example: "A,B" gives "( ... like'%A%' or  ... like'%B%' or ". Removing the last
            ' three characters drops the trailing "or ", and ")" closes the group as "( ...
            ' like'%A%' or  ... like'%B%' )". Because "(" and at least one term are always
            ' appended, this branch always runs.
            If tsb.Length > 1 Then
                tsb.Remove(tsb.Length - 3, 3)
                tsb.Append(")")
            End If

            Dim t As String = tsb.ToString

            ' t is never empty at this point, so the OR group is always added to the WHERE clause
            ' with AND.
            If t.Length > 0 Then
                t = " and " & tsb.ToString
            End If



            ' Vehicle is tied to the acknowledgement when the last 12 characters of ackTid equal
            ' TerminalID, and _Grouping links that vehicle to a CenterSN. Because every join is
            ' INNER, a call with no matching acknowledgement or vehicle is left out, and a call
            ' with several acknowledgements yields one row per acknowledgement.
            ' TaxiCallAckSms.createDate is aliased ackDate so it does not clash with
            ' TaxiVoiceCallMsg.createDate.
            sql = "SELECT     TaxiVoiceCallMsg.sn, TaxiVoiceCallMsg.callPhone, TaxiVoiceCallMsg.callID, TaxiVoiceCallMsg.callDate, " & _
                  " TaxiVoiceCallMsg.callData, TaxiVoiceCallMsg.callResult, TaxiCallAckSms.ackVno, TaxiCallAckSms.ackDriverPhone, TaxiCallAckSms.sendSms,  " & _
                  " TaxiCallAckSms.ackTid, TaxiCallAckSms.companyName , TaxiCallAckSms.ackAddr, TaxiCallAckSms.createDate as ackDate, TaxiVoiceCallMsg.createDate, TaxiVoiceCallMsg.callSrc, TaxiVoiceCallMsg.callChannel, TaxiVoiceCallMsg.companyID, " & _
                  " TaxiCallAckSms.result  FROM   Vehicle INNER JOIN " & _
                  " _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN INNER JOIN " & _
                  " TaxiVoiceCallMsg INNER JOIN " & _
                  " TaxiCallAckSms ON TaxiVoiceCallMsg.callID = TaxiCallAckSms.callId AND TaxiVoiceCallMsg.callPhone = TaxiCallAckSms.callPhone ON  " & _
                  " Vehicle.TerminalID =right( TaxiCallAckSms.ackTid,12) "

            ' The dates become invariant ISO 8601 text. Both bounds are strict, so a
            ' call exactly at st or et is left out.
            sql += " where TaxiVoiceCallMsg.callDate>'" & ToSqlDateText(st) & "' and TaxiVoiceCallMsg.callDate<'" & ToSqlDateText(et) & "'  " & _
                   t & "  and (_Grouping.CenterSN = " & csn & ") "

            If Not c Is Nothing Then
                ' companyID is converted to text, quotes are doubled, and it is compared as a
                ' string literal.
                sql += " and TaxiVoiceCallMsg.companyID='" & Replace(CStr(c.companyID), "'", "''") & "'"
            End If
            ' Newest calls come first.
            sql += " order by TaxiVoiceCallMsg.callDate desc"
            Using r As SqlDataReader = ModuleSql.SqlGetReader(sqlConn, sql, "GetRecordListByDateAckDriverTidList")
                ' sqlCmd receives the final SQL only after the reader has opened. If SqlGetReader
                ' throws, the caller's variable keeps its previous value.
                sqlCmd = sql
                Dim ml As New List(Of ClassTaxiVoiceCallRecord)
                Dim m As ClassTaxiVoiceCallRecord
                Do While r.Read
                    ' hasVoiceData is passed on so callData can be skipped. Rows that
                    ' GetClassFromReader cannot map come back as Nothing and are dropped, so one
                    ' bad row does not end the whole query.
                    m = GetClassFromReader(r, hasVoiceData)
                    If Not m Is Nothing Then
                        ml.Add(m)
                    End If
                Loop
                Return ml
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetRecordListByDateAckDriverTidList")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    '''  获取一个日期段内 车台应答 的指令录音列表
    ''' </summary>
    ''' <param name="dbStr">数据库连接字符串</param>
    ''' <param name="st">开始时间</param>
    ''' <param name="et">结束时间</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetRecordListByDateAckDriverVno(ByVal dbStr As String, ByVal st As Date, ByVal et As Date, ByVal csn As Integer, ByVal vno As String) As List(Of ClassTaxiVoiceCallRecord)
        ' Same open, delegate and dispose pattern as the tid-list query, but without sqlCmd or
        ' hasVoiceData.
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return GetRecordListByDateAckDriverVno(conn, st, et, csn, vno)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetRecordListByDateAckDriverVno")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 查询 一个时段内 车辆的录音列表
    ''' </summary>
    ''' <param name="sqlConn">数据库连接</param>
    ''' <param name="st">开始时间</param>
    ''' <param name="et">截止时间</param>
    ''' <param name="csn">用户CenterSN</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetRecordListByDateAckDriverVno(ByVal sqlConn As SqlConnection, ByVal st As Date, ByVal et As Date, ByVal csn As Integer, ByVal vno As String) As List(Of ClassTaxiVoiceCallRecord)
        Try
            Dim sql As String

            ' Same join as the tid-list query, so calls without an acknowledgement are excluded
            ' and each acknowledgement gives its own row.
            sql = "    SELECT     TaxiVoiceCallMsg.sn, TaxiVoiceCallMsg.callPhone, TaxiVoiceCallMsg.callID, TaxiVoiceCallMsg.callDate, " & _
                  " TaxiVoiceCallMsg.callData, TaxiVoiceCallMsg.callResult, TaxiCallAckSms.ackVno, TaxiCallAckSms.ackDriverPhone, TaxiCallAckSms.sendSms,  " & _
                  " TaxiCallAckSms.ackTid, TaxiCallAckSms.companyName , TaxiCallAckSms.ackAddr, TaxiCallAckSms.createDate as ackDate, TaxiVoiceCallMsg.createDate, TaxiVoiceCallMsg.callSrc, TaxiVoiceCallMsg.callChannel, TaxiVoiceCallMsg.companyID, " & _
                  " TaxiCallAckSms.result  FROM   Vehicle INNER JOIN " & _
                  " _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN INNER JOIN " & _
                  " TaxiVoiceCallMsg INNER JOIN " & _
                  " TaxiCallAckSms ON TaxiVoiceCallMsg.callID = TaxiCallAckSms.callId AND TaxiVoiceCallMsg.callPhone = TaxiCallAckSms.callPhone ON  " & _
                  " Vehicle.TerminalID =right( TaxiCallAckSms.ackTid,12) "

            ' vno is trimmed and matched as a substring of ackVno. An empty or Nothing vno trims
            ' to an empty string and gives like '%%', which matches every non-null ackVno. Rows
            ' are grouped by ackVno ascending and, within each group, newest call first.
            sql += " where TaxiVoiceCallMsg.callDate>'" & ToSqlDateText(st) & "' and TaxiVoiceCallMsg.callDate<'" & ToSqlDateText(et) & "' and TaxiCallAckSms.ackVno like '%" & Replace(Trim(vno), "'", "''") & "%' " & _
                   " and (_Grouping.CenterSN = " & csn & ") order by TaxiCallAckSms.ackVno asc,TaxiVoiceCallMsg.callDate desc"

            Using r As SqlDataReader = ModuleSql.SqlGetReader(sqlConn, sql, "GetRecordListByDateAckDriverVno")

                Dim ml As New List(Of ClassTaxiVoiceCallRecord)
                Dim m As ClassTaxiVoiceCallRecord
                Do While r.Read
                    ' No hasVoiceData argument is given, so callData is always copied into the
                    ' records.
                    m = GetClassFromReader(r)
                    If Not m Is Nothing Then
                        ml.Add(m)
                    End If
                Loop
                Return ml
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetRecordListByDateAckDriverVno")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 获取一个日期段内 被检索DeviceId电话通话的指令录音列表
    ''' </summary>
    ''' <param name="dbStr">数据库连接字符串</param>
    ''' <param name="st">开始时间</param>
    ''' <param name="et">结束时间</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetRecordListByDateCallPhone(ByVal dbStr As String, ByVal st As Date, ByVal et As Date, ByVal csn As Integer, ByVal callPhone As String) As List(Of ClassTaxiVoiceCallRecord)
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return GetRecordListByDateCallPhone(conn, st, et, csn, callPhone)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetRecordListByDateCallPhone")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    '''  查询 一个时段内 被拨打电话的录音列表
    ''' </summary>
    ''' <param name="sqlConn"></param>
    ''' <param name="st">开始时间</param>
    ''' <param name="et">结束时间</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetRecordListByDateCallPhone(ByVal sqlConn As SqlConnection, ByVal st As Date, ByVal et As Date, ByVal csn As Integer, ByVal callPhone As String) As List(Of ClassTaxiVoiceCallRecord)
        Try
            Dim sql As String

            sql = "    SELECT     TaxiVoiceCallMsg.sn, TaxiVoiceCallMsg.callPhone, TaxiVoiceCallMsg.callID, TaxiVoiceCallMsg.callDate, " & _
                  " TaxiVoiceCallMsg.callData, TaxiVoiceCallMsg.callResult, TaxiCallAckSms.ackVno, TaxiCallAckSms.ackDriverPhone, TaxiCallAckSms.sendSms,  " & _
                  " TaxiCallAckSms.ackTid, TaxiCallAckSms.companyName, TaxiCallAckSms.ackAddr, TaxiCallAckSms.createDate as ackDate, TaxiVoiceCallMsg.createDate, TaxiVoiceCallMsg.callSrc, TaxiVoiceCallMsg.callChannel, TaxiVoiceCallMsg.companyID, " & _
                  " TaxiCallAckSms.result   FROM   Vehicle INNER JOIN " & _
                  " _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN INNER JOIN " & _
                  " TaxiVoiceCallMsg INNER JOIN " & _
                  " TaxiCallAckSms ON TaxiVoiceCallMsg.callID = TaxiCallAckSms.callId AND TaxiVoiceCallMsg.callPhone = TaxiCallAckSms.callPhone ON  " & _
                  " Vehicle.TerminalID =right( TaxiCallAckSms.ackTid,12) "
            ' callPhone is trimmed and matched as a substring, with quotes doubled. There is no
            ' ORDER BY, so row order is whatever SQL Server returns.
            sql += " where TaxiVoiceCallMsg.callDate>'" & ToSqlDateText(st) & "' and TaxiVoiceCallMsg.callDate<'" & ToSqlDateText(et) & "' and TaxiVoiceCallMsg.callPhone like '%" & Replace(Trim(callPhone), "'", "''") & "%' and (_Grouping.CenterSN = " & csn & ")"
            Using r As SqlDataReader = ModuleSql.SqlGetReader(sqlConn, sql, "GetRecordListByDateCallPhone")
                Dim ml As New List(Of ClassTaxiVoiceCallRecord)
                Dim m As ClassTaxiVoiceCallRecord
                Do While r.Read
                    m = GetClassFromReader(r)
                    If Not m Is Nothing Then
                        ml.Add(m)
                    End If
                Loop
                Return ml
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetRecordListByDateCallPhone")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    '''  获取一个日期段内 语音采集的指令录音列表
    ''' </summary>
    ''' <param name="dbStr">数据库连接字符串</param>
    ''' <param name="st">开始时间</param>
    ''' <param name="et">结束时间</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetRecordListByDate(ByVal dbStr As String, ByVal st As Date, ByVal et As Date, ByVal csn As Integer) As List(Of ClassTaxiVoiceCallRecord)
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return GetRecordListByDate(conn, st, et, csn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetRecordListByDate")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' 查询 一个时段内 语音采集的录音列表
    ''' </summary>
    ''' <param name="sqlConn">数据库连接</param>
    ''' <param name="st">开始时间</param>
    ''' <param name="et">截止时间</param>
    ''' <param name="csn">用户CenterSN</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetRecordListByDate(ByVal sqlConn As SqlConnection, ByVal st As Date, ByVal et As Date, ByVal csn As Integer) As List(Of ClassTaxiVoiceCallRecord)
        Try
            Dim sql As String

            sql = "    SELECT     TaxiVoiceCallMsg.sn, TaxiVoiceCallMsg.callPhone, TaxiVoiceCallMsg.callID, TaxiVoiceCallMsg.callDate, " & _
                " TaxiVoiceCallMsg.callData, TaxiVoiceCallMsg.callResult, TaxiCallAckSms.ackVno, TaxiCallAckSms.ackDriverPhone, TaxiCallAckSms.sendSms,  " & _
                " TaxiCallAckSms.ackTid, TaxiCallAckSms.companyName, TaxiCallAckSms.ackAddr , TaxiCallAckSms.createDate as ackDate, TaxiVoiceCallMsg.createDate, TaxiVoiceCallMsg.callSrc, TaxiVoiceCallMsg.callChannel, TaxiVoiceCallMsg.companyID, " & _
                " TaxiCallAckSms.result  FROM   Vehicle INNER JOIN " & _
                " _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN INNER JOIN " & _
                " TaxiVoiceCallMsg INNER JOIN " & _
                " TaxiCallAckSms ON TaxiVoiceCallMsg.callID = TaxiCallAckSms.callId AND TaxiVoiceCallMsg.callPhone = TaxiCallAckSms.callPhone ON  " & _
                " Vehicle.TerminalID =right( TaxiCallAckSms.ackTid,12) "

            ' Only the time window and CenterSN filter the rows here, and there is no ORDER BY.
            ' callDate is unqualified, which resolves only while just one joined table has a
            ' column of that name.
            sql += " where callDate>'" & ToSqlDateText(st) & "' and callDate<'" & ToSqlDateText(et) & "' and (_Grouping.CenterSN = " & csn & ")"
            Using r As SqlDataReader = ModuleSql.SqlGetReader(sqlConn, sql, "GetRecordListByDate")

                Dim ml As New List(Of ClassTaxiVoiceCallRecord)
                Dim m As ClassTaxiVoiceCallRecord
                Do While r.Read
                    m = GetClassFromReader(r)
                    If Not m Is Nothing Then
                        ml.Add(m)
                    End If
                Loop
                Return ml
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetRecordListByDate")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection-string overload of the single-terminal query. Like the tid-list form, it passes
    ''' sqlCmd through so the caller can see the SQL that was run.
    ''' </summary>
    Public Function GetRecordListByDateByTid(ByVal dbStr As String, ByVal st As Date, ByVal et As Date, ByVal csn As Integer, ByVal tid As String, ByRef sqlCmd As String) As List(Of ClassTaxiVoiceCallRecord)
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return GetRecordListByDateByTid(conn, st, et, csn, tid, sqlCmd)
            End Using
        Catch ex As Exception
            ' Failures are logged under the GetRecordListByDate label, the same one the date-only
            ' query uses.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetRecordListByDate")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' 查询 一个时段内 语音采集的录音列表
    ''' </summary>
    ''' <param name="sqlConn">数据库连接</param>
    ''' <param name="st">开始时间</param>
    ''' <param name="et">截止时间</param>
    ''' <param name="csn">用户CenterSN</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetRecordListByDateByTid(ByVal sqlConn As SqlConnection, ByVal st As Date, ByVal et As Date, ByVal csn As Integer, ByVal tid As String, ByRef sqlCmd As String) As List(Of ClassTaxiVoiceCallRecord)
        Try
            Dim sql As String

            sql = "    SELECT     TaxiVoiceCallMsg.sn, TaxiVoiceCallMsg.callPhone, TaxiVoiceCallMsg.callID, TaxiVoiceCallMsg.callDate, " & _
                " TaxiVoiceCallMsg.callData, TaxiVoiceCallMsg.callResult, TaxiCallAckSms.ackVno, TaxiCallAckSms.ackDriverPhone, TaxiCallAckSms.sendSms,  " & _
                " TaxiCallAckSms.ackTid, TaxiCallAckSms.companyName, TaxiCallAckSms.ackAddr , TaxiCallAckSms.createDate as ackDate, TaxiVoiceCallMsg.createDate, TaxiVoiceCallMsg.callSrc, TaxiVoiceCallMsg.callChannel, TaxiVoiceCallMsg.companyID, " & _
                " TaxiCallAckSms.result  FROM   Vehicle INNER JOIN " & _
                " _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN INNER JOIN " & _
                " TaxiVoiceCallMsg INNER JOIN " & _
                " TaxiCallAckSms ON TaxiVoiceCallMsg.callID = TaxiCallAckSms.callId AND TaxiVoiceCallMsg.callPhone = TaxiCallAckSms.callPhone ON  " & _
                " Vehicle.TerminalID =right( TaxiCallAckSms.ackTid,12) "

            ' tid is matched as a substring of ackTid with quotes doubled, but it is not trimmed.
            ' No ORDER BY is applied.
            sql += " where callDate>'" & ToSqlDateText(st) & "' and callDate<'" & ToSqlDateText(et) & "' and (_Grouping.CenterSN = " & csn & ") and TaxiCallAckSms.ackTid like '%" & Replace(tid, "'", "''") & "%'"
            Using r As SqlDataReader = ModuleSql.SqlGetReader(sqlConn, sql, "GetRecordListByDate")

                ' Set after the reader has opened, as in the tid-list query.
                sqlCmd = sql
                Dim ml As New List(Of ClassTaxiVoiceCallRecord)
                Dim m As ClassTaxiVoiceCallRecord
                Do While r.Read
                    m = GetClassFromReader(r)
                    If Not m Is Nothing Then
                        ml.Add(m)
                    End If
                Loop
                Return ml
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetRecordListByDate")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Maps the current row of r to a new record by column name, so Read must already have
    ''' positioned r on a row. Any exception is logged and yields Nothing, which every caller here
    ''' skips, so that row is dropped from the list. Examples are a missing column or a DBNull that
    ''' the target property's type cannot take.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As SqlDataReader, Optional ByVal hasVoiceData As Boolean = True) As ClassTaxiVoiceCallRecord
        Try
            Dim m As ClassTaxiVoiceCallRecord

            m = New ClassTaxiVoiceCallRecord
            With m
                ' SqlDataReader falls back to a case-insensitive name match, so "AckDate" finds
                ' the ackDate alias and "callId" finds the callID column.
                .AckDate = r("AckDate")
                .ackAddr = r("ackAddr")
                .ackDriverPhone = r("ackDriverPhone")
                .ackTid = r("ackTid")
                .ackVno = r("ackVno")
                .callChannel = r("callChannel")
                ' When hasVoiceData is False, callData keeps its default value. The column is
                ' still part of every row the query returns; only the copy into the record is
                ' skipped.
                If hasVoiceData Then
                    .callData = r("callData")
                End If
                .callDate = r("callDate")
                .callId = r("callId")
                .callPhone = r("callPhone")
                .callResult = r("callResult")
                .callSrc = r("callSrc")
                .companyID = r("companyID")
                .companyName = r("companyName")
                .createDate = r("createDate")
                .result = r("result")
                .sendSms = r("sendSms")
                .sn = r("sn")
                .callSrc = r("callSrc")
            End With

            Return m
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiVoiceCallRecordManger_GetClassFromReader")
        End Try
        Return Nothing
    End Function

End Class
