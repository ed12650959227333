' Reads and writes rows of the CAR_BUSINESS_INFO table and maps each row to a
' ClassCAR_BUSINESS_INFO object. Most operations come in pairs. The overload taking a connection
' string opens its own connection, passes it to the overload taking an open SqlConnection, and
' closes it on the way out, so callers that already hold a connection can call the second form
' directly. Values go into the SQL as parameters, and text is trimmed on the way in and out.
' Failures are logged as critical and returned as -1 for commands or Nothing for reads, so callers
' must test for those values because no exception reaches them.
Imports System.Data.SqlClient
Public Class ClassCAR_BUSINESS_INFOManager
    Implements InterfaceSqlCommon(Of ClassCAR_BUSINESS_INFO)
    ''' <summary>
    ''' Opens a fresh connection for a single delete. The Using block closes the connection even
    ''' though the result is returned from inside it.
    ''' </summary>
    Public Function Delete(ByVal dbStr As String, ByVal t As ClassCAR_BUSINESS_INFO) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BUSINESS_INFO).Delete
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return Delete(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BUSINESS_INFOManager_ Delete")
        End Try
        ' Reached only after an exception, because every successful path returns inside the Using
        ' block. A result of -1 therefore means failure, while 0 means no row matched.
        Return -1
    End Function
    ''' <summary>
    ''' The caller must pass a connection that is already open. The method deletes every row whose
    ''' BIZ_ID equals the trimmed key and returns the affected row count. A Nothing key trims to an
    ''' empty string, so only rows with an empty BIZ_ID would match.
    ''' </summary>
    Public Function Delete(ByVal sqlConn As SqlConnection, ByVal t As ClassCAR_BUSINESS_INFO) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BUSINESS_INFO).Delete
        Try
            Dim sqlstr As String = "delete from CAR_BUSINESS_INFO where BIZ_ID=@BIZ_ID"
            Using cmd As New SqlCommand(sqlstr, sqlConn)
                cmd.Parameters.AddWithValue("@BIZ_ID", Trim(t.BIZ_ID))
                Return cmd.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BUSINESS_INFOManager_ Delete")
        End Try
        Return -1
    End Function
    Public Function DeleteByFlag(ByVal dbStr As String, ByVal flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BUSINESS_INFO).DeleteByFlag
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BUSINESS_INFOManager_ Delete")
        End Try
        Return -1
    End Function
    Public Function DeleteByFlag(ByVal sqlConn As SqlConnection, ByVal flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BUSINESS_INFO).DeleteByFlag
        Try
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BUSINESS_INFOManager_ Delete")
        End Try
        Return -1
    End Function
    Public Function GetClassByFlag(ByVal dbStr As String, ByVal flag As Integer) As ClassCAR_BUSINESS_INFO Implements InterfaceSqlCommon(Of ClassCAR_BUSINESS_INFO).GetClassByFlag
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BUSINESS_INFOManager_ Delete")
        End Try
        Return Nothing
    End Function
    Public Function GetClassByFlag(ByVal sqlConn As SqlConnection, ByVal flag As Integer) As ClassCAR_BUSINESS_INFO Implements InterfaceSqlCommon(Of ClassCAR_BUSINESS_INFO).GetClassByFlag
        Try
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BUSINESS_INFOManager_ Delete")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns Nothing both when the connection cannot be opened and when no row matches, so
    ''' callers cannot tell those two cases apart from the result.
    ''' </summary>
    Public Function GetClassByBIZ_ID(ByVal dbStr As String, ByVal BIZ_ID As String) As ClassCAR_BUSINESS_INFO Implements InterfaceSqlCommon(Of ClassCAR_BUSINESS_INFO).GetClassByFlag
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetClassByBIZ_ID(sqlConn, BIZ_ID)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BUSINESS_INFOManager_ GetClassByBIZ_ID")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' The Return inside the read loop ends the method at the first row. If several rows share a
    ''' BIZ_ID, only the first one the server sends is mapped. No matching row, or a row that fails
    ''' to map, gives Nothing.
    ''' </summary>
    Public Function GetClassByBIZ_ID(ByVal sqlConn As SqlConnection, ByVal BIZ_ID As String) As ClassCAR_BUSINESS_INFO Implements InterfaceSqlCommon(Of ClassCAR_BUSINESS_INFO).GetClassByFlag
        Try
            Dim sqlstr As String = "select * from  CAR_BUSINESS_INFO where BIZ_ID=@BIZ_ID"
            Using cmd As New SqlCommand(sqlstr, sqlConn)
                cmd.Parameters.AddWithValue("@BIZ_ID", Trim(BIZ_ID))
                Using r As SqlDataReader = cmd.ExecuteReader()
                    Do While r.Read()
                        Return GetClassFromReader(r)
                    Loop
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BUSINESS_INFOManager_ GetClassByBIZ_ID")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Unlike the single-row readers, this one separates the cases: Nothing means an error, and an
    ''' empty list means nothing matched.
    ''' </summary>
    Public Function GetListByOrgCodeApplySubject(ByVal dbStr As String, ByVal orgCode As String, ByVal APPLY_SUBJECT As String) As List(Of ClassCAR_BUSINESS_INFO)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetListByOrgCodeApplySubject(sqlConn, orgCode, APPLY_SUBJECT)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BUSINESS_INFOManager_ GetListByOrgCodeApplySubject")
        End Try
        Return Nothing
    End Function
    Public Function GetListByOrgCodeApplySubject(ByVal sqlConn As SqlConnection, ByVal orgCode As String, ByVal apply_SubJect As String) As List(Of ClassCAR_BUSINESS_INFO)
        Try
            ' The join keeps business rows that have a flow row with the same FLOW_ID. Both
            ' filters are substring matches, because the value is wrapped in % on each side. For
            ' example, org code "01" matches LEADER_ORG_CODE "0102" and "3015". A % or _ inside a
            ' value acts as a wildcard. Rows whose LEADER_ORG_CODE or APPLY_SUBJECT is NULL never
            ' match. A business row joined to several matching flow rows appears once for each of
            ' them.
            Dim sqlstr As String = "SELECT CAR_BUSINESS_INFO.* FROM CAR_BUSINESS_INFO INNER JOIN  CAR_APPLY_FLOW ON CAR_BUSINESS_INFO.FLOW_ID = CAR_APPLY_FLOW.FLOW_ID where CAR_BUSINESS_INFO.APPLY_SUBJECT like '%' + @APPLY_SUBJECT + '%' and CAR_APPLY_FLOW.LEADER_ORG_CODE like '%' + @ORG_CODE + '%'"
            Using cmd As New SqlCommand(sqlstr, sqlConn)
                cmd.Parameters.AddWithValue("@APPLY_SUBJECT", Trim(apply_SubJect))
                ' A Nothing org code becomes an empty string, giving the pattern '%%', which
                ' matches every non-NULL org code. The subject gets the same result through Trim,
                ' which turns Nothing into an empty string.
                cmd.Parameters.AddWithValue("@ORG_CODE", If(orgCode, ""))
                Using r As SqlDataReader = cmd.ExecuteReader()
                    Dim result As New List(Of ClassCAR_BUSINESS_INFO)
                    Do While r.Read()
                        Dim info As ClassCAR_BUSINESS_INFO = GetClassFromReader(r)
                        ' A row that fails to map is logged inside GetClassFromReader and left out
                        ' here. The list can therefore be shorter than the number of rows read,
                        ' and the call still succeeds.
                        If info IsNot Nothing Then result.Add(info)
                    Loop
                    Return result
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BUSINESS_INFOManager_ GetListByOrgCodeApplySubject")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Maps the reader's current row, so it must be called after a Read that returned True. Text
    ''' columns are trimmed. Any failed conversion, such as a column missing from the select list or
    ''' a value that does not fit its property, is caught and logged, and the whole row becomes
    ''' Nothing rather than a partly filled object.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As SqlDataReader) As ClassCAR_BUSINESS_INFO Implements InterfaceSqlCommon(Of ClassCAR_BUSINESS_INFO).GetClassFromReader
        Try
            Dim info As New ClassCAR_BUSINESS_INFO
            With info
                .APPLY_CONTACTS = Trim(r.Item("APPLY_CONTACTS"))
                .APPLY_NAME = Trim(r.Item("APPLY_NAME"))
                .APPLY_SUBJECT = Trim(r.Item("APPLY_SUBJECT"))
                ' The time columns, STATE and TXRS are assigned as read, without trimming, and
                ' rely on implicit conversion to their property types.
                .APPLY_TIME = r.Item("APPLY_TIME")
                .BIZ_ID = Trim(r.Item("BIZ_ID"))
                .CCFW = Trim(r.Item("CCFW"))
                .CCSJ = r.Item("CCSJ")
                .CLLX = Trim(r.Item("CLLX"))
                .ENTERPRISES_NAME = Trim(r.Item("ENTERPRISES_NAME"))
                .FLOW_ID = Trim(r.Item("FLOW_ID"))
                .FLOW_NAME = Trim(r.Item("FLOW_NAME"))
                .STATE = r.Item("STATE")
                .TXRS = r.Item("TXRS")
                .USE_CONTACTS = Trim(r.Item("USE_CONTACTS"))
                .USE_NAME = Trim(r.Item("USE_NAME"))
                .WFDD = Trim(r.Item("WFDD"))
                .YCSY = Trim(r.Item("YCSY"))
                .YJFHSJ = r.Item("YJFHSJ")
            End With
            Return info
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BUSINESS_INFOManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function
    Public Function GetListByFlag(ByVal dbStr As String, ByVal flag As Integer) As List(Of ClassCAR_BUSINESS_INFO) Implements InterfaceSqlCommon(Of ClassCAR_BUSINESS_INFO).GetListByFlag
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BUSINESS_INFOManager_ Delete")
        End Try
        Return Nothing
    End Function
    Public Function GetListByFlag(ByVal dbStr As String, ByVal flag As String) As List(Of ClassCAR_BUSINESS_INFO) Implements InterfaceSqlCommon(Of ClassCAR_BUSINESS_INFO).GetListByFlag
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()

            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BUSINESS_INFOManager_ Delete")
        End Try
        Return Nothing
    End Function
    Public Function GetListByFlag(ByVal sqlConn As SqlConnection, ByVal flag As Integer) As List(Of ClassCAR_BUSINESS_INFO) Implements InterfaceSqlCommon(Of ClassCAR_BUSINESS_INFO).GetListByFlag
        Try
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BUSINESS_INFOManager_ Delete")
        End Try
        Return Nothing
    End Function
    Public Function GetListByFlag(ByVal sqlConn As SqlConnection, ByVal flag As String) As List(Of ClassCAR_BUSINESS_INFO) Implements InterfaceSqlCommon(Of ClassCAR_BUSINESS_INFO).GetListByFlag
        Try

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BUSINESS_INFOManager_ Delete")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Opens its own connection for one insert and returns the inserted row count, which is 1 on
    ''' success. It returns -1 if opening the connection or the insert fails.
    ''' </summary>
    Public Function Insert(ByVal dbStr As String, ByVal t As ClassCAR_BUSINESS_INFO) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BUSINESS_INFO).Insert
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return Insert(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BUSINESS_INFOManager_ Insert")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Writes all 18 columns, with BIZ_ID supplied by the caller rather than generated. Text fields
    ''' are trimmed. APPLY_TIME, CCSJ and YJFHSJ are sent as given, with Nothing replaced by an
    ''' empty string. A duplicate key or any other server error is logged and returns -1.
    ''' </summary>
    Public Function Insert(ByVal sqlConn As SqlConnection, ByVal t As ClassCAR_BUSINESS_INFO) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BUSINESS_INFO).Insert
        Try
            With t

                Dim sqlStr As String = "INSERT INTO CAR_BUSINESS_INFO (BIZ_ID, APPLY_SUBJECT, ENTERPRISES_NAME, APPLY_TIME, FLOW_ID, FLOW_NAME, APPLY_NAME, APPLY_CONTACTS, USE_NAME, USE_CONTACTS, TXRS, CLLX, CCSJ, YJFHSJ, CCFW, WFDD, YCSY, STATE) " & _
                    "VALUES (@BIZ_ID, @APPLY_SUBJECT, @ENTERPRISES_NAME, @APPLY_TIME, @FLOW_ID, @FLOW_NAME, @APPLY_NAME, @APPLY_CONTACTS, @USE_NAME, @USE_CONTACTS, @TXRS, @CLLX, @CCSJ, @YJFHSJ, @CCFW, @WFDD, @YCSY, @STATE)"
                Using cmd As New SqlCommand(sqlStr, sqlConn)
                    cmd.Parameters.AddWithValue("@BIZ_ID", Trim(.BIZ_ID))
                    cmd.Parameters.AddWithValue("@APPLY_SUBJECT", Trim(.APPLY_SUBJECT))
                    cmd.Parameters.AddWithValue("@ENTERPRISES_NAME", Trim(.ENTERPRISES_NAME))
                    cmd.Parameters.AddWithValue("@APPLY_TIME", If(.APPLY_TIME, ""))
                    cmd.Parameters.AddWithValue("@FLOW_ID", Trim(.FLOW_ID))
                    cmd.Parameters.AddWithValue("@FLOW_NAME", Trim(.FLOW_NAME))
                    cmd.Parameters.AddWithValue("@APPLY_NAME", Trim(.APPLY_NAME))
                    cmd.Parameters.AddWithValue("@APPLY_CONTACTS", Trim(.APPLY_CONTACTS))
                    cmd.Parameters.AddWithValue("@USE_NAME", Trim(.USE_NAME))
                    cmd.Parameters.AddWithValue("@USE_CONTACTS", Trim(.USE_CONTACTS))
                    ' TXRS is sent untrimmed, and its parameter type is inferred from the
                    ' property's runtime value.
                    cmd.Parameters.AddWithValue("@TXRS", .TXRS)
                    cmd.Parameters.AddWithValue("@CLLX", Trim(.CLLX))
                    cmd.Parameters.AddWithValue("@CCSJ", If(.CCSJ, ""))
                    cmd.Parameters.AddWithValue("@YJFHSJ", If(.YJFHSJ, ""))
                    cmd.Parameters.AddWithValue("@CCFW", Trim(.CCFW))
                    cmd.Parameters.AddWithValue("@WFDD", Trim(.WFDD))
                    cmd.Parameters.AddWithValue("@YCSY", Trim(.YCSY))
                    ' CByte requires STATE to fall between 0 and 255. A state of 2 is sent as byte
                    ' 2. A value of 256 throws an OverflowException, which the Catch turns into -1
                    ' before anything is written.
                    cmd.Parameters.AddWithValue("@STATE", CByte(.STATE))
                    Return cmd.ExecuteNonQuery()
                End Using
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BUSINESS_INFOManager_ Insert")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Same pattern as Insert. The connection exists only for this one update.
    ''' </summary>
    Public Function Update(ByVal dbStr As String, ByVal t As ClassCAR_BUSINESS_INFO) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BUSINESS_INFO).Update
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return Update(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BUSINESS_INFOManager_ Update")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Rewrites every column except BIZ_ID for the row whose biz_id equals the trimmed key, so the
    ''' key itself cannot be changed through this method. It returns 0 when no row has that key,
    ''' which lets callers tell a missing row from an error (-1). Text and STATE follow the same
    ''' trimming and byte-range rules as Insert.
    ''' </summary>
    Public Function Update(ByVal sqlConn As SqlConnection, ByVal t As ClassCAR_BUSINESS_INFO) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BUSINESS_INFO).Update
        Try
            With t
                Dim sqlStr As String = "UPDATE    CAR_BUSINESS_INFO  SET APPLY_SUBJECT =@APPLY_SUBJECT, ENTERPRISES_NAME =@ENTERPRISES_NAME, APPLY_TIME =@APPLY_TIME, FLOW_ID =@FLOW_ID, FLOW_NAME =@FLOW_NAME, APPLY_NAME =@APPLY_NAME, APPLY_CONTACTS =@APPLY_CONTACTS, USE_NAME =@USE_NAME, " & _
                    "  USE_CONTACTS =@USE_CONTACTS, TXRS =@TXRS, CLLX =@CLLX, CCSJ =@CCSJ, YJFHSJ =@YJFHSJ, CCFW =@CCFW, WFDD =@WFDD, YCSY =@YCSY, STATE = @STATE where biz_id=@BIZ_ID"
                Using cmd As New SqlCommand(sqlStr, sqlConn)
                    cmd.Parameters.AddWithValue("@APPLY_SUBJECT", Trim(.APPLY_SUBJECT))
                    cmd.Parameters.AddWithValue("@ENTERPRISES_NAME", Trim(.ENTERPRISES_NAME))
                    cmd.Parameters.AddWithValue("@APPLY_TIME", If(.APPLY_TIME, ""))
                    cmd.Parameters.AddWithValue("@FLOW_ID", Trim(.FLOW_ID))
                    cmd.Parameters.AddWithValue("@FLOW_NAME", Trim(.FLOW_NAME))
                    cmd.Parameters.AddWithValue("@APPLY_NAME", Trim(.APPLY_NAME))
                    cmd.Parameters.AddWithValue("@APPLY_CONTACTS", Trim(.APPLY_CONTACTS))
                    cmd.Parameters.AddWithValue("@USE_NAME", Trim(.USE_NAME))
                    cmd.Parameters.AddWithValue("@USE_CONTACTS", Trim(.USE_CONTACTS))
                    cmd.Parameters.AddWithValue("@TXRS", .TXRS)
                    cmd.Parameters.AddWithValue("@CLLX", Trim(.CLLX))
                    cmd.Parameters.AddWithValue("@CCSJ", If(.CCSJ, ""))
                    cmd.Parameters.AddWithValue("@YJFHSJ", If(.YJFHSJ, ""))
                    cmd.Parameters.AddWithValue("@CCFW", Trim(.CCFW))
                    cmd.Parameters.AddWithValue("@WFDD", Trim(.WFDD))
                    cmd.Parameters.AddWithValue("@YCSY", Trim(.YCSY))
                    cmd.Parameters.AddWithValue("@STATE", CByte(.STATE))
                    ' The key parameter is added last, after the SET values. SqlClient binds
                    ' parameters by name, so the order in which they are added does not need to
                    ' match their order in the SQL.
                    cmd.Parameters.AddWithValue("@BIZ_ID", Trim(t.BIZ_ID))
                    Return cmd.ExecuteNonQuery()
                End Using
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BUSINESS_INFOManager_ Update")
        End Try
        Return -1
    End Function
   
End Class
