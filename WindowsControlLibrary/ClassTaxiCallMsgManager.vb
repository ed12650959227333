' Reads and writes taxi call records in the taxiCallMsg table, and in the staging table
' taxiCallMsgTmp, as ClassTaxiCallMsg objects. Most operations come in pairs. The
' connection-string form opens and disposes its own SqlConnection and hands it to the
' open-connection form. That form builds the SQL text, runs it through SqlGetReader or
' SqlExecuteNonQuery, and turns each row into an object with GetClassFromReader or
' GetClassFromReaderTmp. Both levels catch exceptions and log them as Critical, then return
' Nothing for queries or -1 for commands. The private InterfaceSqlCommon members map the
' interface's Flag-named overloads onto the callID, callType and callPhone queries.
Imports System.Data.SqlClient
Imports System.Globalization
Imports WindowsControlLibrary.Voice

Public Class ClassTaxiCallMsgManager
    Implements InterfaceSqlCommon(Of ClassTaxiCallMsg)

    ''' <summary>
    ''' Doubles every apostrophe so that a value can sit inside a quoted T-SQL string literal. For
    ''' example, Li's becomes Li''s. Every text value spliced into SQL in this class goes through
    ''' here.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As String) As String
        Return Replace(value, "'", "''")
    End Function

    '得到最新的一条
    Public Function GetLastCallByPhone(ByVal dbStr As String, ByVal callPhone As String) As ClassTaxiCallMsg
        ' This connection-string overload owns the connection: it opens it, and the Using block
        ' disposes it once the inner overload returns. Its Catch mostly sees failures from the
        ' constructor or from Open, because the inner overload catches and logs its own errors.
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                ' A Return inside the Using still disposes the connection before the value reaches
                ' the caller.
                Return GetLastCallByPhone(sqlConn, callPhone)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ GetLastCallByPhone")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' The caller owns sqlConn and must pass it already open; this method never closes it. The
    ''' phone number is used exactly as given, with no Trim, so it has to match the stored text,
    ''' padding included. TOP 1 with ORDER BY callDate DESC picks the newest call. If several rows
    ''' share the newest callDate, the server decides which one is returned.
    ''' </summary>
    Public Function GetLastCallByPhone(ByVal sqlConn As SqlConnection, ByVal callPhone As String) As ClassTaxiCallMsg
        Try
            Dim sqlStr As String = "SELECT top 1 * FROM  taxiCallMsg where callPhone ='" & SqlText(callPhone) & "' order by callDate desc"
            Using rd As SqlDataReader = SqlGetReader(sqlConn, sqlStr, "GetLastCallByPhone")
                ' The While loop works as an If: the first row read is returned at once. If there
                ' is no row, the loop is skipped and Nothing is returned, the same value a failure
                ' gives.
                While rd.Read
                    Return GetClassFromReader(rd)
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ GetLastCallByPhone")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns Nothing when the connection cannot be opened. An empty list from the inner overload
    ''' means the phone has no acknowledged calls.
    ''' </summary>
    Public Function GetCallListByPhone(ByVal dbStr As String, ByVal callPhone As String) As List(Of ClassTaxiCallMsg)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetCallListByPhone(sqlConn, callPhone)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ GetCallListByPhone")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 查询用户的派单结果列表
    ''' </summary>
    ''' <param name="sqlConn"></param>
    ''' <param name="callPhone">用户的电话号码</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetCallListByPhone(ByVal sqlConn As SqlConnection, ByVal callPhone As String) As List(Of ClassTaxiCallMsg)
        Try
            ' The inner join keeps only calls that have a TaxiCallAckSms row with the same callID
            ' and phone. DATEDIFF(MINUTE) counts minute boundaries crossed, not elapsed time. A
            ' call at 10:00:59 with an ack at 10:03:00 gives 3 and is dropped, although only about
            ' two minutes passed. An ack dated before the call gives a negative number and is
            ' kept. A call with two qualifying acks produces two rows.
            Dim sqlStr1 As String = "SELECT     taxiCallMsg.*, TaxiCallAckSms.ackVno " & _
                                    " FROM         taxiCallMsg INNER JOIN " & _
                                    " TaxiCallAckSms ON taxiCallMsg.callID = TaxiCallAckSms.callId" & _
                                    " AND taxiCallMsg.callPhone = TaxiCallAckSms.callPhone " & _
                                    " WHERE     (taxiCallMsg.callPhone = '" & SqlText(Trim(callPhone)) & "') " & _
                                    " AND (DATEDIFF(MINUTE, taxiCallMsg.createDate, TaxiCallAckSms.createDate) < 3) order by TaxiCallAckSms.createDate desc "
            Using rd As SqlDataReader = SqlGetReader(sqlConn, sqlStr1, "GetCallListByPhone")
                Dim x As New List(Of ClassTaxiCallMsg)
                Dim msg As ClassTaxiCallMsg
                While rd.Read
                    msg = GetClassFromReader(rd)
                    If (msg IsNot Nothing) Then
                        ' GetClassFromReader does not read ackVno, so the vehicle value from the
                        ' joined ack row is copied onto the object here. Rows the mapper rejected
                        ' (Nothing) are skipped before this line, so the list holds only fully
                        ' mapped calls.
                        msg.ackVno = rd("ackVno")
                        x.Add(msg)
                    End If

                End While
                ' Re-sorts in memory by the call's callDate, newest first, which replaces the SQL
                ' order by ack time. The comparer passes c2 before c1 to reverse the order.
                ' List.Sort is not stable, so entries with equal callDate may swap places.
                x.Sort(Function(c1 As ClassTaxiCallMsg, c2 As ClassTaxiCallMsg) Date.Compare(c2.callDate, c1.callDate))
                Return x
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ GetCallListByPhone")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection-string form of the staging-table read. It returns Nothing when the connection
    ''' cannot be opened.
    ''' </summary>
    Public Function GetListFromTmp(ByVal dbStr As String) As List(Of ClassTaxiCallMsg)
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return GetListFromTmp(sqlconn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ GetListFromTmp")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 从耽误时间的数据库临时插入数据库中查询数据
    ''' </summary>
    ''' <param name="sqlConn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetListFromTmp(ByVal sqlConn As SqlConnection) As List(Of ClassTaxiCallMsg)
        Try
            ' No WHERE clause: every row currently in taxiCallMsgTmp is returned. Running
            ' TruncateTmpTable before this call leaves nothing to read.
            Dim sqlSelect As String = "select * from taxiCallMsgTmp"
            Using rd As SqlDataReader = SqlGetReader(sqlConn, sqlSelect, "ClassTaxiCallMsgManager_ GetListFromTmp")
                Dim x As New List(Of ClassTaxiCallMsg)
                Dim t As ClassTaxiCallMsg
                While rd.Read
                    t = GetClassFromReaderTmp(rd)
                    If (t IsNot Nothing) Then
                        ' GetClassFromReaderTmp has already read oprState from this same column.
                        ' The value is read again here from the current row.
                        t.oprState = rd("oprState")
                        x.Add(t)
                    End If
                End While
                ' An empty staging table gives an empty list, not Nothing. Nothing only signals an
                ' exception.
                Return x
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ GetListFromTmp")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns -1 when the connection cannot be opened or the inner call fails.
    ''' </summary>
    Public Function TruncateTmpTable(ByVal dbStr As String) As Integer
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return TruncateTmpTable(sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ TruncateTmpTable")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' 清空临时表
    ''' </summary>
    ''' <param name="sqlConn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function TruncateTmpTable(ByVal sqlConn As SqlConnection) As Integer
        Try
            ' TRUNCATE TABLE removes every staging row at once, so any row that was not read first
            ' with GetListFromTmp is lost.
            Dim sqlCmd As String = "truncate table taxiCallMsgTmp"
            Return SqlExecuteNonQuery(sqlConn, sqlCmd)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ TruncateTmpTable")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Connection-string form of Delete. It returns -1 on any failure.
    ''' </summary>
    Public Function Delete(ByVal dbStr As String, ByVal t As ClassTaxiCallMsg) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallMsg).Delete
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return Delete(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ Delete")
        End Try
        Return -1
    End Function
    Public Function Delete(ByVal sqlConn As SqlConnection, ByVal t As ClassTaxiCallMsg) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallMsg).Delete
        Try
            ' Deletes the rows whose sn equals t.sn. If t is Nothing, reading t.sn throws, and the
            ' Catch logs it and returns -1.
            Dim sqlStr As String = "delete from taxiCallMsg where sn=" & t.sn
            Return SqlExecuteNonQuery(sqlConn, sqlStr)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' The interface's DeleteByFlag is served by deleting on callID. The log tag names
    ''' DeleteByCallID so that log entries match the inner method.
    ''' </summary>
    Public Function DeleteByFlag(ByVal dbStr As String, ByVal callID As Integer) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallMsg).DeleteByFlag
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return DeleteByCallID(sqlConn, callID)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ DeleteByCallID")
        End Try
        Return -1
    End Function
    Function DeleteByCallID(ByVal sqlConn As SqlConnection, ByVal callID As Integer) As Integer
        Try
            ' Removes every row with this callID, whatever its phone or sn. Delete, by contrast,
            ' targets rows by sn.
            Dim sqlStr As String = "delete from taxiCallMsg where callID=" & callID
            Return SqlExecuteNonQuery(sqlConn, sqlStr)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ DeleteByCallID")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' The open-connection DeleteByFlag required by the interface. It adds no Try of its own and
    ''' relies on DeleteByCallID to catch and log.
    ''' </summary>
    Private Function InterfaceSqlCommon_DeleteByFlag(ByVal sqlConn As SqlConnection, ByVal callID As Integer) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallMsg).DeleteByFlag
        Return DeleteByCallID(sqlConn, callID)
    End Function

    ''' <summary>
    ''' The interface's integer GetClassByFlag is a lookup by callID.
    ''' </summary>
    Public Function GetClassByFlag(ByVal dbStr As String, ByVal callID As Integer) As ClassTaxiCallMsg Implements InterfaceSqlCommon(Of ClassTaxiCallMsg).GetClassByFlag
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetClassByCallIDNotUse(sqlConn, callID)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ GetClassByCallIDNotUse")
        End Try
        Return Nothing
    End Function
    Function GetClassByCallIDNotUse(ByVal sqlConn As SqlConnection, ByVal callID As Integer) As ClassTaxiCallMsg
        Try
            ' There is no ORDER BY, so when several rows share the callID the server decides which
            ' one is read first and returned.
            Dim sqlCmd As String = "select * from taxiCallMsg where callID=" & callID
            Using rd As SqlDataReader = SqlGetReader(sqlConn, sqlCmd, "GetClassByCallID")
                While rd.Read
                    Return GetClassFromReader(rd)
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ GetClassByCallIDNotUse")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' The open-connection integer GetClassByFlag required by the interface; it forwards to the
    ''' callID lookup.
    ''' </summary>
    Private Function InterfaceSqlCommon_GetClassByFlag(ByVal sqlConn As SqlConnection, ByVal callID As Integer) As ClassTaxiCallMsg Implements InterfaceSqlCommon(Of ClassTaxiCallMsg).GetClassByFlag
        Return GetClassByCallIDNotUse(sqlConn, callID)
    End Function


    ''' <summary>
    ''' Connection-string form of the lookup by callID and phone.
    ''' </summary>
    Public Function GetClassByCallIDCallPhone(ByVal dbStr As String, ByVal callID As Integer, ByVal callPhone As String) As ClassTaxiCallMsg
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetClassByCallIDCallPhone(sqlConn, callID, callPhone)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ GetClassByCallIDCallPhone")
        End Try
        Return Nothing
    End Function
    Function GetClassByCallIDCallPhone(ByVal sqlConn As SqlConnection, ByVal callID As Integer, ByVal callPhone As String) As ClassTaxiCallMsg
        Try
            ' Matches on both callID and the trimmed phone. The lookup therefore narrows to one
            ' caller's record for that callID, unlike GetClassByCallIDNotUse.
            Dim sqlStr As String = "select * from taxiCallMsg where callID=" & callID & " and callPhone='" & SqlText(Trim(callPhone)) & "'"
            Using rd As SqlDataReader = SqlGetReader(sqlConn, sqlStr, "GetClassByCallID")
                While rd.Read
                    Return GetClassFromReader(rd)
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ GetClassByCallIDCallPhone")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection-string form of the lookup by sn.
    ''' </summary>
    Public Function GetClassBySn(ByVal dbStr As String, ByVal sn As Integer) As ClassTaxiCallMsg
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetClassBySn(sqlConn, sn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function
    Public Function GetClassBySn(ByVal sqlConn As SqlConnection, ByVal sn As Integer) As ClassTaxiCallMsg
        Try
            ' sn is an Integer, so it is concatenated directly without quoting.
            Dim sqlStr As String = "select * from taxiCallMsg where sn=" & sn
            Using rd As SqlDataReader = SqlGetReader(sqlConn, sqlStr, "GetClassByCallID")
                While rd.Read
                    Return GetClassFromReader(rd)
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' sqlStr is an out value. It receives the exact SQL text the inner overload builds. If the
    ''' connection fails to open, the inner method never runs and sqlStr keeps whatever the caller
    ''' passed in.
    ''' </summary>
    Public Function GetClassBySnCallPhone(ByVal dbStr As String, ByVal sn As Integer, ByVal callPhone As String, ByRef sqlStr As String) As ClassTaxiCallMsg
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetClassBySnCallPhone(sqlConn, sn, callPhone, sqlStr)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ GetClassBySnCallPhone")
        End Try
        Return Nothing
    End Function
    Public Function GetClassBySnCallPhone(ByVal sqlConn As SqlConnection, ByVal sn As Integer, ByVal callPhone As String, ByRef sqlStr As String) As ClassTaxiCallMsg
        Try
            Dim sqlStr0 As String = "select * from taxiCallMsg where sn=" & sn & " and callPhone='" & SqlText(Trim(callPhone)) & "'"
            ' The text is handed back before the query runs, so the caller still has it when the
            ' read throws and Nothing is returned.
            sqlStr = sqlStr0
            Using rd As SqlDataReader = SqlGetReader(sqlConn, sqlStr0, "GetClassBySnCallPhone")
                While rd.Read
                    Return GetClassFromReader(rd)
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ GetClassBySnCallPhone")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection-string form of the staging-table lookup by sn.
    ''' </summary>
    Public Function GetClassBySnFromTmp(ByVal dbStr As String, ByVal sn As Integer) As ClassTaxiCallMsg
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetClassBySnFromTmp(sqlConn, sn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ GetClassBySnFromTmp")
        End Try
        Return Nothing
    End Function
    Public Function GetClassBySnFromTmp(ByVal sqlConn As SqlConnection, ByVal sn As Integer) As ClassTaxiCallMsg
        Try
            ' Reads from the staging table. That is why the Tmp mapper is used below: it reads
            ' oprState and does not read isAcked, ackDate or companyID.
            Dim sqlStr As String = "select * from taxiCallMsgTmp where sn=" & sn
            Using rd As SqlDataReader = SqlGetReader(sqlConn, sqlStr, "GetClassBySnFromTmp")
                While rd.Read
                    Return GetClassFromReaderTmp(rd)
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ GetClassBySnFromTmp")
        End Try
        Return Nothing
    End Function

    Public Function GetClassByFlagNotUse(ByVal dbStr As String, ByVal flag As String) As ClassTaxiCallMsg
        Try

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ GetClassByFlagNotUse")
        End Try
        Return Nothing
    End Function
    Private Function InterfaceSqlCommon_GetClassByFlag(ByVal dbStr As String, ByVal flag As String) As ClassTaxiCallMsg Implements InterfaceSqlCommon(Of ClassTaxiCallMsg).GetClassByFlag
        Return GetClassByFlagNotUse(dbStr, flag)
    End Function
    Public Function GetClassByFlagNotUse(ByVal sqlConn As SqlConnection, ByVal flag As String) As ClassTaxiCallMsg

        Try

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ GetClassByFlagNotUse")
        End Try
        Return Nothing
    End Function
    Private Function InterfaceSqlCommon_GetClassByFlag1(ByVal sqlConn As SqlConnection, ByVal flag As String) As ClassTaxiCallMsg Implements InterfaceSqlCommon(Of ClassTaxiCallMsg).GetClassByFlag
        Return GetClassByFlagNotUse(sqlConn, flag)
    End Function

    ''' <summary>
    ''' Maps one row by column name. Every listed column must exist in the result set. Any value
    ''' that cannot convert, such as a DBNull in callDate or in a trimmed text column, throws. The
    ''' whole object is then logged and dropped as Nothing, and the list methods silently skip that
    ''' row.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As SqlDataReader) As ClassTaxiCallMsg Implements InterfaceSqlCommon(Of ClassTaxiCallMsg).GetClassFromReader
        Try
            Dim t As ClassTaxiCallMsg
            t = New ClassTaxiCallMsg
            With t
                ' Text columns are trimmed on the way in. The lookups also trim the phone they
                ' search for, so padded stored values still compare as expected in memory.
                .callContent = Trim(r("callContent"))
                .callDate = r("callDate")
                .callID = r("callID")
                .callLat = r("callLat")
                .callLng = r("callLng")
                .callPhone = Trim(r("callPhone"))
                .callSrc = r("callSrc")
                .callType = r("callType")
                .createDate = r("createDate")
                .depAddr = Trim(r("depAddr"))
                .depLat = r("depLat")
                .depLng = r("depLng")
                .destAddr = Trim(r("destAddr"))
                .sn = r("sn")
                .xiaoFei = r("xiaoFei")

                .destLat = r("destLat")
                .destLng = r("destLng")

                ' The acknowledgement fields are read only from taxiCallMsg. GetClassFromReaderTmp
                ' leaves them at their defaults.
                .isAcked = r("isAcked")
                .ackDate = r("ackDate")
                .companyID = r("companyID")
            End With
            Return t
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Same mapping as GetClassFromReader, but for staging rows. It reads oprState and skips
    ''' isAcked, ackDate and companyID, so it does not fail on rows that lack those columns.
    ''' </summary>
    Public Function GetClassFromReaderTmp(ByVal r As SqlDataReader) As ClassTaxiCallMsg
        Try
            Dim t As ClassTaxiCallMsg
            t = New ClassTaxiCallMsg
            With t
                .callContent = Trim(r("callContent"))
                .callDate = r("callDate")
                .callID = r("callID")
                .callLat = r("callLat")
                .callLng = r("callLng")
                .callPhone = Trim(r("callPhone"))
                .callSrc = r("callSrc")
                .callType = r("callType")
                .createDate = r("createDate")
                .depAddr = Trim(r("depAddr"))
                .depLat = r("depLat")
                .depLng = r("depLng")
                .destAddr = Trim(r("destAddr"))
                .sn = r("sn")
                .xiaoFei = r("xiaoFei")

                .destLat = r("destLat")
                .destLng = r("destLng")
                .oprState = r("oprState")
            End With
            Return t
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ GetClassFromReaderTmp")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The interface's integer GetListByFlag is a filter on callType.
    ''' </summary>
    Public Function GetListByFlag(ByVal dbStr As String, ByVal callType As Integer) As List(Of ClassTaxiCallMsg) Implements InterfaceSqlCommon(Of ClassTaxiCallMsg).GetListByFlag
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return GetListByCallType(sqlconn, callType)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ GetListByCallType")
        End Try
        Return Nothing
    End Function
    Public Function GetListByCallType(ByVal sqlConn As SqlConnection, ByVal callType As Integer) As List(Of ClassTaxiCallMsg)
        Try
            ' Returns every row of this callType, with no date limit and no ORDER BY, so the list
            ' order is whatever the server yields.
            Dim sqlstr1 As String = "select * from taxiCallMsg where callType=" & callType
            Dim x As List(Of ClassTaxiCallMsg) = New List(Of ClassTaxiCallMsg)
            Using sqlRead As SqlDataReader = SqlGetReader(sqlConn, sqlstr1, "GetListByCallType")
                Dim t As ClassTaxiCallMsg
                While sqlRead.Read
                    t = GetClassFromReader(sqlRead)
                    If t IsNot Nothing Then
                        x.Add(t)
                    End If
                End While
            End Using
            ' The list is returned after the reader is disposed. No match gives an empty list;
            ' only an exception gives Nothing.
            Return x
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ GetListByCallType")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' The open-connection integer GetListByFlag required by the interface; it forwards to the
    ''' callType filter.
    ''' </summary>
    Private Function InterfaceSqlCommon_GetListByFlag(ByVal sqlConn As SqlConnection, ByVal callType As Integer) As List(Of ClassTaxiCallMsg) Implements InterfaceSqlCommon(Of ClassTaxiCallMsg).GetListByFlag
        Return GetListByCallType(sqlConn, callType)
    End Function
    ''' <summary>
    ''' Connection-string form of the time-bounded callType query.
    ''' </summary>
    Public Function GetListByCallType(ByVal dbStr As String, ByVal callType As Integer, ByVal startTime As Date, ByVal endTime As Date) As List(Of ClassTaxiCallMsg)
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return GetListByCallType(sqlconn, callType, startTime, endTime)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ GetListByCallType")
        End Try
        Return Nothing
    End Function
    Public Function GetListByCallType(ByVal sqlConn As SqlConnection, ByVal callType As Integer, ByVal startTime As Date, ByVal endTime As Date) As List(Of ClassTaxiCallMsg)
        Try
            ' Both bounds are inclusive (>= and <=). With startTime 08:00 and endTime 09:00, a
            ' call created at exactly 09:00 is included. The dates are formatted by ToSqlDateText.
            Dim sqlstr1 As String = "select * from taxiCallMsg where callType=" & callType & " and createDate>='" & ToSqlDateText(startTime) & "' and createDate<='" & ToSqlDateText(endTime) & "'"
            Dim x As List(Of ClassTaxiCallMsg) = New List(Of ClassTaxiCallMsg)
            Using sqlRead As SqlDataReader = SqlGetReader(sqlConn, sqlstr1, "GetListByCallType")
                Dim t As ClassTaxiCallMsg
                While sqlRead.Read
                    t = GetClassFromReader(sqlRead)
                    If t IsNot Nothing Then
                        x.Add(t)
                    End If
                End While
            End Using
            Return x
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ GetListByCallType")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection-string form of the query by source, time range and company.
    ''' </summary>
    Public Function GetListByCallSrc(ByVal dbStr As String, ByVal callSrc As EnumAccessDeviceType, ByVal startTime As Date, ByVal endTime As Date, ByVal companyID As String) As List(Of ClassTaxiCallMsg)
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return GetListByCallSrc(sqlconn, callSrc, startTime, endTime, companyID)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ GetListByCallSrc")
        End Try
        Return Nothing
    End Function
    Public Function GetListByCallSrc(ByVal sqlConn As SqlConnection, ByVal callSrc As EnumAccessDeviceType, ByVal startTime As Date, ByVal endTime As Date, ByVal companyID As String) As List(Of ClassTaxiCallMsg)
        Try
            ' The base filter is the inclusive createDate range plus an exact companyID match.
            ' companyID is not trimmed here.
            Dim sqlstr1 As String = "select * from taxiCallMsg where createDate>='" & ToSqlDateText(startTime) & "' and createDate<='" & ToSqlDateText(endTime) & "' and companyID='" & SqlText(companyID) & "'"
            ' EnumAccessDeviceType.所有 leaves the source unfiltered. Any other member appends
            ' callsrc = its numeric value. CByte throws OverflowException for a value outside 0 to
            ' 255; that is caught and returns Nothing.
            Select Case callSrc
                Case EnumAccessDeviceType.所有
                    Exit Select
                Case Else
                    sqlstr1 = sqlstr1 & " and callsrc=" & CByte(callSrc)
            End Select
            Dim x As List(Of ClassTaxiCallMsg) = New List(Of ClassTaxiCallMsg)
            Using sqlRead As SqlDataReader = SqlGetReader(sqlConn, sqlstr1, "GetListByCallSrc")
                Dim t As ClassTaxiCallMsg
                While sqlRead.Read
                    t = GetClassFromReader(sqlRead)
                    If t IsNot Nothing Then
                        x.Add(t)
                    End If
                End While
            End Using
            Return x
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ GetListByCallSrc")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection-string form of the query by phone.
    ''' </summary>
    Public Function GetListByCallPhone(ByVal dbStr As String, ByVal callPhone As String) As List(Of ClassTaxiCallMsg)
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return GetListByCallPhone(sqlconn, callPhone)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ GetListByCallPhone")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' The interface's string GetListByFlag is routed to the phone query.
    ''' </summary>
    Private Function InterfaceSqlCommon_GetListByFlag1(ByVal dbStr As String, ByVal callPhone As String) As List(Of ClassTaxiCallMsg) Implements InterfaceSqlCommon(Of ClassTaxiCallMsg).GetListByFlag
        Return GetListByCallPhone(dbStr, callPhone)
    End Function
    Public Function GetListByCallPhone(ByVal sqlConn As SqlConnection, ByVal callPhone As String) As List(Of ClassTaxiCallMsg)
        Try
            ' Matches the trimmed phone over all time, with no ORDER BY.
            Dim sqlstr1 As String = "select * from taxiCallMsg where callPhone='" & SqlText(Trim(callPhone)) & "'"
            Dim x As List(Of ClassTaxiCallMsg) = New List(Of ClassTaxiCallMsg)
            Using sqlRead As SqlDataReader = SqlGetReader(sqlConn, sqlstr1, "GetListByCallPhone")
                Dim t As ClassTaxiCallMsg
                While sqlRead.Read
                    t = GetClassFromReader(sqlRead)
                    If t IsNot Nothing Then
                        x.Add(t)
                    End If
                End While
            End Using
            Return x
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ GetListByCallPhone")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' The open-connection string GetListByFlag required by the interface; it forwards to the phone
    ''' query.
    ''' </summary>
    Private Function InterfaceSqlCommon_GetListByFlag2(ByVal sqlConn As SqlConnection, ByVal callPhone As String) As List(Of ClassTaxiCallMsg) Implements InterfaceSqlCommon(Of ClassTaxiCallMsg).GetListByFlag
        Return GetListByCallPhone(sqlConn, callPhone)
    End Function
    ''' <summary>
    ''' Connection-string form of the phone query limited to a time range.
    ''' </summary>
    Public Function GetListByCallPhone(ByVal dbStr As String, ByVal callPhone As String, ByVal startTime As Date, ByVal endTime As Date) As List(Of ClassTaxiCallMsg)
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return GetListByCallPhone(sqlconn, callPhone, startTime, endTime)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ GetListByCallPhone")
        End Try
        Return Nothing
    End Function
    Public Function GetListByCallPhone(ByVal sqlconn As SqlConnection, ByVal callPhone As String, ByVal startTime As Date, ByVal endTime As Date) As List(Of ClassTaxiCallMsg)
        Try
            ' Unlike the untimed overload, the phone is not trimmed here, and rows come back
            ' newest createDate first. Both date bounds are inclusive.
            Dim sqlstr1 As String = "select * from taxiCallMsg where callPhone='" & SqlText(callPhone) & "' and createDate>='" & ToSqlDateText(startTime) & "' and createDate<='" & ToSqlDateText(endTime) & "' order by createDate desc"
            Dim x As List(Of ClassTaxiCallMsg) = New List(Of ClassTaxiCallMsg)
            Using sqlRead As SqlDataReader = SqlGetReader(sqlconn, sqlstr1, "GetListByCallPhone")
                Dim t As ClassTaxiCallMsg
                While sqlRead.Read
                    t = GetClassFromReader(sqlRead)
                    If t IsNot Nothing Then
                        x.Add(t)
                    End If
                End While
            End Using
            Return x
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ GetListByCallPhone")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Connection-string form of Insert. It returns -1 when the connection cannot be opened.
    ''' </summary>
    Public Function Insert(ByVal dbStr As String, ByVal t As ClassTaxiCallMsg) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallMsg).Insert
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return Insert(sqlconn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ Insert")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Inserts through the stored procedure taxiCallMsgInsert rather than inline SQL. sn, isAcked,
    ''' ackDate, companyID and oprState are not passed, so their values are left to the procedure or
    ''' the table. If t is Nothing, the first parameter line throws, and the method logs and returns
    ''' -1.
    ''' </summary>
    Public Function Insert(ByVal sqlConn As SqlConnection, ByVal t As ClassTaxiCallMsg) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallMsg).Insert
        Try
            With t
                Using sqlCmd As New SqlCommand
                    With sqlCmd
                        .CommandText = "taxiCallMsgInsert"
                        .Connection = sqlConn
                        .CommandType = CommandType.StoredProcedure
                        ' AddWithValue infers each parameter's SQL type from the .NET type of the
                        ' property value.
                        .Parameters.AddWithValue("@depAddr", Trim(t.depAddr))
                        .Parameters.AddWithValue("@depLng", t.depLng)
                        .Parameters.AddWithValue("@depLat", t.depLat)
                        .Parameters.AddWithValue("@destAddr", Trim(t.destAddr))
                        .Parameters.AddWithValue("@callPhone", Trim(t.callPhone))
                        .Parameters.AddWithValue("@callContent", Trim(t.callContent))
                        .Parameters.AddWithValue("@callType", t.callType)
                        .Parameters.AddWithValue("@callDate", t.callDate)
                        .Parameters.AddWithValue("@createDate", t.createDate)
                        .Parameters.AddWithValue("@callSrc", t.callSrc)
                        .Parameters.AddWithValue("@callLng", t.callLng)
                        .Parameters.AddWithValue("@callLat", t.callLat)
                        .Parameters.AddWithValue("@xiaoFei", t.xiaoFei)
                        .Parameters.AddWithValue("@callID", t.callID)
                        .Parameters.AddWithValue("@destLat", t.destLat)
                        .Parameters.AddWithValue("@destLng", t.destLng)
                        ' The ReturnValue direction makes @output receive the procedure's RETURN
                        ' status. A procedure without an explicit RETURN yields 0.
                        .Parameters.Add("@output", SqlDbType.Int)
                        .Parameters("@output").Direction = ParameterDirection.ReturnValue
                        .ExecuteNonQuery()
                        ' The return value is read only after ExecuteNonQuery has completed.
                        ' Whatever integer the procedure returns is passed to the caller, which
                        ' must tell it apart from the -1 this method uses for failure.
                        Return .Parameters("@output").Value
                    End With
                End Using
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Connection-string form of the full-row Update.
    ''' </summary>
    Public Function Update(ByVal dbStr As String, ByVal t As ClassTaxiCallMsg) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallMsg).Update
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return Update(sqlconn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ Update")
        End Try
        Return -1
    End Function
    Public Function Update(ByVal sqlConn As SqlConnection, ByVal t As ClassTaxiCallMsg) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallMsg).Update
        Try
            With t
                ' Rewrites every editable column of the rows whose sn equals t.sn. callID and the
                ' acknowledgement fields are left untouched. Numbers are formatted with
                ' InvariantCulture so the decimal separator is always a point. Under a locale that
                ' writes 116.4 as 116,4, the comma would otherwise split the SET list.
                Dim sqlCmd As String = "UPDATE    taxiCallMsg " & _
                    " SET depAddr ='" & SqlText(Trim(.depAddr)) & "', " & _
                    "depLng =" & Convert.ToString(.depLng, CultureInfo.InvariantCulture) & ", " & _
                     "depLat =" & Convert.ToString(.depLat, CultureInfo.InvariantCulture) & ", " & _
                     "destAddr ='" & SqlText(Trim(.destAddr)) & "', " & _
                     "callPhone ='" & SqlText(Trim(.callPhone)) & "', " & _
                     "callContent ='" & SqlText(Trim(.callContent)) & "', " & _
                     "callType =" & .callType & ", " & _
                     "callDate ='" & ToSqlDateText(.callDate) & "', " & _
                     "createDate ='" & ToSqlDateText(.createDate) & "', " & _
                     "callSrc =" & .callSrc & ", " & _
                     "callLng =" & Convert.ToString(.callLng, CultureInfo.InvariantCulture) & ", " & _
                     "callLat =" & Convert.ToString(.callLat, CultureInfo.InvariantCulture) & ", " & _
                     "xiaoFei =" & Convert.ToString(.xiaoFei, CultureInfo.InvariantCulture) & _
                     ", destLat=" & Convert.ToString(.destLat, CultureInfo.InvariantCulture) & _
                     ", destLng=" & Convert.ToString(.destLng, CultureInfo.InvariantCulture) & _
                     " where  sn=" & t.sn
                ' Returns whatever SqlExecuteNonQuery returns. The -1 from the Catch is separate
                ' from that result.
                Return SqlExecuteNonQuery(sqlConn, sqlCmd)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' 更新上车地址，和出车时间
    ''' </summary>
    ''' <param name="dbStr"></param>
    ''' <param name="depAddr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Update(ByVal dbStr As String, ByVal callID As Integer, ByVal sn As Integer, ByVal depAddr As String) As Integer
        ' Opens its own connection for the callID, departure address and time update.
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return Update(sqlconn, callID, sn, depAddr)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ Update")
        End Try
        Return -1
    End Function
    Public Function Update(ByVal sqlConn As SqlConnection, ByVal callID As Integer, ByVal sn As Integer, ByVal depAddr As String) As Integer
        Try
            ' Overwrites callID and depAddr and stamps createDate with the local clock (Now).
            ' Moving createDate shifts the row into or out of the date windows used by
            ' GetListByCallType and GetListByCallSrc. It also changes the three-minute ack window
            ' in GetCallListByPhone.
            Dim sqlCmd As String = "UPDATE    taxiCallMsg " & _
                            " SET callID=" & callID & "," & _
                            "depAddr='" & SqlText(Trim(depAddr)) & "'," & _
                            "createDate='" & ToSqlDateText(Now) & "'" & _
                            " where  sn=" & sn
            Return SqlExecuteNonQuery(sqlConn, sqlCmd)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' 更新招呼的结果
    ''' </summary>
    ''' <param name="dbStr"></param>
    ''' <param name="callID"></param>
    ''' <param name="callPhone"></param>
    ''' <param name="isAcked"></param>
    ''' <param name="ackDate"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Update(ByVal dbStr As String, ByVal callID As Integer, ByVal callPhone As String, ByVal isAcked As EnumTaxiCallAckResult, ByVal ackDate As Date, ByVal companyId As String) As Integer
        ' Opens its own connection for the acknowledgement update by callID and phone.
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return Update(sqlconn, callID, callPhone, isAcked, ackDate, companyId)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ Update")
        End Try
        Return -1
    End Function
    Public Function Update(ByVal sqlConn As SqlConnection, ByVal callID As Integer, ByVal callPhone As String, ByVal isAcked As EnumTaxiCallAckResult, ByVal ackDate As Date, ByVal companyId As String) As Integer
        Try
            ' String concatenation writes the enum isAcked as its numeric value. Every row
            ' matching both callID and the untrimmed phone gets the same result, ack time and
            ' companyId.
            Dim sqlCmd As String = "UPDATE    taxiCallMsg " & _
                           " SET  isAcked=" & isAcked & "," & _
                           "ackDate='" & ToSqlDateText(ackDate) & "'," & _
                           "companyId='" & SqlText(companyId) & "'" & _
                           " where  callID=" & callID & " and callPhone='" & SqlText(callPhone) & "'"
            Return SqlExecuteNonQuery(sqlConn, sqlCmd)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Connection-string form of the acknowledgement update addressed by sn.
    ''' </summary>
    Public Function Update(ByVal dbStr As String, ByVal isAcked As EnumTaxiCallAckResult, ByVal ackDate As Date, ByVal sn As Integer) As Integer
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return Update(sqlconn, isAcked, ackDate, sn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ Update")
        End Try
        Return -1
    End Function
    Public Function Update(ByVal sqlConn As SqlConnection, ByVal isAcked As EnumTaxiCallAckResult, ByVal ackDate As Date, ByVal sn As Integer) As Integer
        Try
            ' Sets only isAcked and ackDate on the rows with this sn. Unlike the callID-and-phone
            ' overload, companyId is left unchanged.
            Dim sqlCmd As String = "UPDATE    taxiCallMsg " & _
                           " SET  isAcked=" & isAcked & "," & _
                           "ackDate='" & ToSqlDateText(ackDate) & "'" & _
                           " where  sn=" & sn
            Return SqlExecuteNonQuery(sqlConn, sqlCmd)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgManager_ Update")
        End Try
        Return -1
    End Function

End Class
