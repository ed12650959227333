' Reads and writes rows of the CAR_BIZ_DONE table, turning each row into a ClassCAR_BIZ_DONE
' object and back. Most operations come in pairs. The overload that takes a connection string
' opens its own connection and hands it to the overload that takes an open SqlConnection. That
' second overload builds and runs the SQL and never opens or closes the connection it is given, so
' the caller owns it. Every read path maps rows through GetClassFromReader. Each method catches
' its own exceptions, logs them as critical and returns -1 for counts or Nothing for objects and
' lists, so callers must test for those values rather than catch.
Imports System.Data.SqlClient

''' <summary>
''' Several interface members are bound through small private wrappers to the lookups by id and by
''' organisation name below, so code that holds only the interface reaches the same queries.
''' </summary>
Public Class ClassCAR_BIZ_DONEManager
    Implements InterfaceSqlCommon(Of ClassCAR_BIZ_DONE)

    ''' <summary>
    ''' The connection is opened for this call only, and Using closes it when the inner Return
    ''' leaves the block. An exception here can only come from creating or opening the connection,
    ''' because the inner overload catches its own failures and already returns -1.
    ''' </summary>
    Public Overloads Function Delete(dbStr As String, t As ClassCAR_BIZ_DONE) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BIZ_DONE).Delete
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return Delete(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_DONEManager_ Delete")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' The row is chosen by t.ID alone, and every other field of t is ignored. If t is Nothing,
    ''' reading t.ID throws, and the exception is logged and -1 is returned.
    ''' </summary>
    Public Overloads Function Delete(sqlConn As SqlConnection, t As ClassCAR_BIZ_DONE) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BIZ_DONE).Delete
        Try
            Dim sqlstr As String = "delete from CAR_BIZ_DONE where id=" & t.ID
            Return SqlExecuteNonQuery(sqlConn, sqlstr)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_DONEManager_ Delete")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' The interface's DeleteByFlag is mapped here to a plain delete by id through DeleteByID, with
    ''' a connection opened and closed around it.
    ''' </summary>
    Public Overloads Function DeleteByFlag(dbStr As String, id As Integer) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BIZ_DONE).DeleteByFlag
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return DeleteByID(sqlConn, id)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_DONEManager_ DeleteByID")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Works on the caller's open connection and leaves it open, so several steps can share one
    ''' connection. Any exception gives -1.
    ''' </summary>
    Public Overloads Function DeleteByID(sqlConn As SqlConnection, id As Integer) As Integer
        Try
            Dim sqlstr As String = "delete from CAR_BIZ_DONE where id=" & id
            Return SqlExecuteNonQuery(sqlConn, sqlstr)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_DONEManager_ DeleteByID")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Binds the connection-based signature of DeleteByFlag to the same delete by id.
    ''' </summary>
    Private Overloads Function DeleteByFlagSql(sqlConn As SqlConnection, id As Integer) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BIZ_DONE).DeleteByFlag
        Return DeleteByID(sqlConn, id)
    End Function

    ''' <summary>
    ''' Returns Nothing both when no row has this id and when opening or querying fails, so the
    ''' result alone cannot tell the two cases apart.
    ''' </summary>
    Public Overloads Function GetClassByID(dbStr As String, id As Integer) As ClassCAR_BIZ_DONE
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetClassByID(sqlConn, id)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_DONEManager_ Delete")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Binds this connection-string, integer-id signature of GetClassByFlag to GetClassByID.
    ''' </summary>
    Private Overloads Function GetClassByIDSql(dbStr As String, id As Integer) As ClassCAR_BIZ_DONE Implements InterfaceSqlCommon(Of ClassCAR_BIZ_DONE).GetClassByFlag
        Return GetClassByID(dbStr, id)
    End Function
    ''' <summary>
    ''' Maps only the first row for the id. When no row exists, the While body never runs, the
    ''' reader is disposed and Nothing is returned.
    ''' </summary>
    Public Overloads Function GetClassByID(sqlConn As SqlConnection, id As Integer) As ClassCAR_BIZ_DONE
        Try
            Dim sqlstr As String = "select * from CAR_BIZ_DONE where id=" & id
            Using dr As SqlDataReader = SqlGetReader(sqlConn, sqlstr, "ClassCAR_BIZ_DONEManager_ GetClassByID")
                While dr.Read   '只会读一次，代表只有一行，即id行，不会循环
                    Return GetClassFromReader(dr)
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_DONEManager_ GetClassByID")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Binds the connection-based signature of GetClassByFlag to the id lookup above.
    ''' </summary>
    Private Overloads Function GetClassByIDSql(sqlConn As SqlConnection, id As Integer) As ClassCAR_BIZ_DONE Implements InterfaceSqlCommon(Of ClassCAR_BIZ_DONE).GetClassByFlag
        Return GetClassByID(sqlConn, id)
    End Function
    ''' <summary>
    ''' Opens its own connection for a single lookup by business id and flow node. Failures in the
    ''' query are logged by the inner overload, which returns Nothing.
    ''' </summary>
    Public Overloads Function GetClassByBizIDFlowNodeID(dbStr As String, bizID As String, flowNodeId As String) As ClassCAR_BIZ_DONE
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetClassByBizIDFlowNodeID(sqlConn, bizID, flowNodeId)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_DONEManager_ GetClassByBizIDFlowNodeID")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' A row must match both FLOW_NODE_ID and BIZ_ID. Both values are trimmed first, so " 42 " and
    ''' "42" find the same row. The query has no ORDER BY, so if several rows share the pair,
    ''' whichever the server returns first is mapped.
    ''' </summary>
    Public Overloads Function GetClassByBizIDFlowNodeID(sqlConn As SqlConnection, bizID As String, flowNodeId As String) As ClassCAR_BIZ_DONE
        Try
            Dim sqlstr As String = "select * from CAR_BIZ_DONE where FLOW_NODE_ID=@FLOW_NODE_ID and BIZ_ID=@BIZ_ID"
            Using cmd As New SqlCommand(sqlstr, sqlConn)
                ' Trim turns Nothing into an empty string, so a Nothing argument searches for
                ' empty values instead of failing.
                cmd.Parameters.AddWithValue("@FLOW_NODE_ID", Trim(flowNodeId))
                cmd.Parameters.AddWithValue("@BIZ_ID", Trim(bizID))
                Using dr As SqlDataReader = cmd.ExecuteReader()
                    While dr.Read   '只会读一次，代表只有一行，即id行，不会循环
                        Return GetClassFromReader(dr)
                    End While
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_DONEManager_ GetClassByBizIDFlowNodeID")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Same open-delegate-close pattern as the other string overloads. Any failure inside the query
    ''' yields Nothing from the inner overload.
    ''' </summary>
    Public Overloads Function GetClassByFlag(dbStr As String, flag As String) As ClassCAR_BIZ_DONE Implements InterfaceSqlCommon(Of ClassCAR_BIZ_DONE).GetClassByFlag
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetClassByFlag(sqlConn, flag)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_DONEManager_ Delete")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Unlike GetClassByID, this takes the id as a string and sends it as a parameter without
    ''' trimming. The server converts it when it compares the value with the id column.
    ''' </summary>
    Public Overloads Function GetClassByFlag(sqlConn As SqlConnection, flag As String) As ClassCAR_BIZ_DONE Implements InterfaceSqlCommon(Of ClassCAR_BIZ_DONE).GetClassByFlag
        Try
            Dim sqlstr As String = "select * from CAR_BIZ_DONE where id=@ID"
            Using cmd As New SqlCommand(sqlstr, sqlConn)
                cmd.Parameters.AddWithValue("@ID", flag)
                Using dr As SqlDataReader = cmd.ExecuteReader()
                    While dr.Read   '只会读一次，代表只有一行，即id行，不会循环
                        Return GetClassFromReader(dr)
                    End While
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_DONEManager_ Delete")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The reader must already be on a row after a successful Read. The method copies the 14
    ''' columns onto a new object by column name. A missing column, or a value the matching property
    ''' cannot accept, throws. That exception is logged and the method returns Nothing rather than a
    ''' partly filled object.
    ''' </summary>
    Public Function GetClassFromReader(r As SqlDataReader) As ClassCAR_BIZ_DONE Implements InterfaceSqlCommon(Of ClassCAR_BIZ_DONE).GetClassFromReader
        Try
            Dim t As ClassCAR_BIZ_DONE = New ClassCAR_BIZ_DONE()
            With t
                .APPLY_SUBJECT = r.Item("APPLY_SUBJECT")
                .BIZ_ID = r.Item("BIZ_ID")
                .FINISH_TIME = r.Item("FINISH_TIME")
                .FLOW_NODE_ID = r.Item("FLOW_NODE_ID")
                .FLOW_NODE_NAME = r.Item("FLOW_NODE_NAME")
                .ID = r.Item("ID")
                .OPINION = r.Item("OPINION")
                .ORG_CODE = r.Item("ORG_CODE")
                .ORG_NAME = r.Item("ORG_NAME")
                .RECEIVE_TIME = r.Item("RECEIVE_TIME")
                .STATE = r.Item("STATE")
                .USER_CODE = r.Item("USER_CODE")
                .USER_NAME = r.Item("USER_NAME")
                .NODE_LEVEL = r.Item("NODE_LEVEL")
            End With
            Return t
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_DONEManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function

    Public Function GetListByFlag(dbStr As String, flag As Integer) As List(Of ClassCAR_BIZ_DONE) Implements InterfaceSqlCommon(Of ClassCAR_BIZ_DONE).GetListByFlag
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_DONEManager_ Delete")
        End Try
        Return Nothing
    End Function

    Public Function GetListByFlag(sqlConn As SqlConnection, flag As Integer) As List(Of ClassCAR_BIZ_DONE) Implements InterfaceSqlCommon(Of ClassCAR_BIZ_DONE).GetListByFlag
        Try
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_DONEManager_ Delete")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns Nothing only when opening or querying fails. A search that matches no rows gives an
    ''' empty list instead.
    ''' </summary>
    Public Overloads Function GetListByOrgName(dbStr As String, orgName As String) As List(Of ClassCAR_BIZ_DONE)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetListByOrgName(sqlConn, orgName)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_DONEManager_ GetListByOrgName")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Binds this connection-string signature of GetListByFlag to the organisation-name search.
    ''' </summary>
    Private Overloads Function GetListByOrgNameSql(dbStr As String, orgName As String) As List(Of ClassCAR_BIZ_DONE) Implements InterfaceSqlCommon(Of ClassCAR_BIZ_DONE).GetListByFlag
        Return GetListByOrgName(dbStr, orgName)
    End Function
    Public Overloads Function GetListByOrgName(sqlConn As SqlConnection, orgName As String) As List(Of ClassCAR_BIZ_DONE)
        Try
            ' Substring match: the trimmed name "  North " becomes "North", which matches both
            ' "North Branch" and "Far North". A blank name matches every row whose ORG_NAME is not
            ' NULL. Wildcard characters such as % or _ inside the value keep their LIKE meaning.
            ' Rows come back with the latest FINISH_TIME first.
            Dim sqlstr As String = "select * from car_biz_done where org_name like '%' + @ORG_NAME + '%'  order by FINISH_TIME desc"
            Using cmd As New SqlCommand(sqlstr, sqlConn)
                cmd.Parameters.AddWithValue("@ORG_NAME", Trim(orgName))
                Using rd As SqlDataReader = cmd.ExecuteReader()
                    Dim item As ClassCAR_BIZ_DONE
                    Dim list As List(Of ClassCAR_BIZ_DONE) = New List(Of ClassCAR_BIZ_DONE)
                    While rd.Read
                        item = GetClassFromReader(rd)
                        ' A row that GetClassFromReader cannot map is skipped instead of ending
                        ' the whole search, so the list can be shorter than the number of matching
                        ' rows.
                        If item IsNot Nothing Then list.Add(item)
                    End While
                    Return list
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_DONEManager_ GetListByOrgName")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Binds the connection-based signature of GetListByFlag to the organisation-name search.
    ''' </summary>
    Private Overloads Function GetListByOrgNameSql(ByVal sqlConn As SqlConnection, orgName As String) As List(Of ClassCAR_BIZ_DONE) Implements InterfaceSqlCommon(Of ClassCAR_BIZ_DONE).GetListByFlag
        Return GetListByOrgName(sqlConn, orgName)
    End Function

    ''' <summary>
    ''' Opens its own connection for the organisation-code search. It returns Nothing on failure and
    ''' an empty list when nothing matches.
    ''' </summary>
    Public Overloads Function GetListByOrgCode(dbStr As String, orgCode As String) As List(Of ClassCAR_BIZ_DONE)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetListByOrgCode(sqlConn, orgCode)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_DONEManager_ GetListByOrgCode")
        End Try
        Return Nothing
    End Function

    Public Overloads Function GetListByOrgCode(sqlConn As SqlConnection, orgCode As String) As List(Of ClassCAR_BIZ_DONE)
        Try
            ' ORG_CODE is matched as a substring too, so the code "01" also returns rows coded
            ' "0101" or "201". The newest FINISH_TIME comes first.
            Dim sqlstr As String = "select * from car_biz_done where ORG_CODE like '%' + @ORG_CODE + '%' order by FINISH_TIME desc"
            Using cmd As New SqlCommand(sqlstr, sqlConn)
                cmd.Parameters.AddWithValue("@ORG_CODE", Trim(orgCode))
                Using rd As SqlDataReader = cmd.ExecuteReader()
                    Dim item As ClassCAR_BIZ_DONE
                    Dim list As List(Of ClassCAR_BIZ_DONE) = New List(Of ClassCAR_BIZ_DONE)
                    While rd.Read
                        item = GetClassFromReader(rd)
                        If item IsNot Nothing Then list.Add(item)
                    End While
                    Return list
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_DONEManager_ GetListByOrgCode")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Adds a subject filter to the code search, using the same connection handling as the
    ''' two-argument overload.
    ''' </summary>
    Public Overloads Function GetListByOrgCode(dbStr As String, orgCode As String, ByVal APPLY_SUBJECT As String) As List(Of ClassCAR_BIZ_DONE)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetListByOrgCode(sqlConn, orgCode, APPLY_SUBJECT)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_DONEManager_ GetListByOrgCode")
        End Try
        Return Nothing
    End Function

    Public Overloads Function GetListByOrgCode(sqlConn As SqlConnection, orgCode As String, ByVal APPLY_SUBJECT As String) As List(Of ClassCAR_BIZ_DONE)
        Try
            ' Both conditions must hold. For example, orgCode "01" with subject "repair" keeps
            ' only rows whose code contains "01" and whose APPLY_SUBJECT contains "repair". A
            ' blank subject becomes '%%', which matches every subject that is not NULL, so the
            ' result is the same as the code-only search except for rows with a NULL subject.
            Dim sqlstr As String = "select * from car_biz_done where ORG_CODE like '%' + @ORG_CODE + '%' and APPLY_SUBJECT like '%' + @APPLY_SUBJECT + '%' order by FINISH_TIME desc"
            Using cmd As New SqlCommand(sqlstr, sqlConn)
                cmd.Parameters.AddWithValue("@ORG_CODE", Trim(orgCode))
                cmd.Parameters.AddWithValue("@APPLY_SUBJECT", Trim(APPLY_SUBJECT))
                Using rd As SqlDataReader = cmd.ExecuteReader()
                    Dim item As ClassCAR_BIZ_DONE
                    Dim list As List(Of ClassCAR_BIZ_DONE) = New List(Of ClassCAR_BIZ_DONE)
                    While rd.Read
                        item = GetClassFromReader(rd)
                        If item IsNot Nothing Then list.Add(item)
                    End While
                    Return list
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_DONEManager_ GetListByOrgCode")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens a connection for a single insert. The result is -1 if opening fails, otherwise
    ''' whatever the inner overload returns.
    ''' </summary>
    Public Overloads Function Insert(dbStr As String, t As ClassCAR_BIZ_DONE) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BIZ_DONE).Insert
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return Insert(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_DONEManager_ Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' ID is left out of both the column list and the parameters, so t.ID has no effect on the
    ''' stored row. The return value is the affected-row count from ExecuteNonQuery, or -1 after any
    ''' exception.
    ''' </summary>
    Public Overloads Function Insert(sqlConn As SqlConnection, t As ClassCAR_BIZ_DONE) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BIZ_DONE).Insert
        Try
            With t
                Dim sqlstr As String = "INSERT INTO CAR_BIZ_DONE (BIZ_ID, APPLY_SUBJECT, FLOW_NODE_ID, FLOW_NODE_NAME, USER_CODE, USER_NAME, ORG_CODE, ORG_NAME, RECEIVE_TIME, FINISH_TIME, STATE, OPINION, NODE_LEVEL) VALUES (@BIZ_ID,@APPLY_SUBJECT,@FLOW_NODE_ID,@FLOW_NODE_NAME,@USER_CODE,@USER_NAME,@ORG_CODE,@ORG_NAME,@RECEIVE_TIME,@FINISH_TIME,@STATE,@OPINION,@NODE_LEVEL)"
                Using cmd As New SqlCommand(sqlstr, sqlConn)
                    ' Trim removes surrounding spaces and turns Nothing into an empty string, so
                    ' the text properties never reach the database as NULL.
                    cmd.Parameters.AddWithValue("@BIZ_ID", Trim(.BIZ_ID))
                    cmd.Parameters.AddWithValue("@APPLY_SUBJECT", Trim(.APPLY_SUBJECT))
                    cmd.Parameters.AddWithValue("@FLOW_NODE_ID", Trim(.FLOW_NODE_ID))
                    cmd.Parameters.AddWithValue("@FLOW_NODE_NAME", Trim(.FLOW_NODE_NAME))
                    cmd.Parameters.AddWithValue("@USER_CODE", Trim(.USER_CODE))
                    cmd.Parameters.AddWithValue("@USER_NAME", Trim(.USER_NAME))
                    cmd.Parameters.AddWithValue("@ORG_CODE", Trim(.ORG_CODE))
                    cmd.Parameters.AddWithValue("@ORG_NAME", Trim(.ORG_NAME))
                    ' The two time values are not trimmed. A Nothing value is sent as an empty
                    ' string, and any other value is sent as it is.
                    cmd.Parameters.AddWithValue("@RECEIVE_TIME", If(.RECEIVE_TIME, String.Empty))
                    cmd.Parameters.AddWithValue("@FINISH_TIME", If(.FINISH_TIME, String.Empty))
                    ' CByte accepts only values that round into 0 to 255. A STATE of 300 throws an
                    ' OverflowException before anything is executed, so the insert returns -1 and
                    ' the table is unchanged.
                    cmd.Parameters.AddWithValue("@STATE", CByte(.STATE))
                    cmd.Parameters.AddWithValue("@OPINION", Trim(.OPINION))
                    ' AddWithValue infers the parameter type from the runtime value of NODE_LEVEL,
                    ' which is passed through unchanged.
                    cmd.Parameters.AddWithValue("@NODE_LEVEL", .NODE_LEVEL)
                    Return cmd.ExecuteNonQuery()
                End Using
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_DONEManager_ Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Opens a connection for a single update and returns -1 only if opening fails. Errors inside
    ''' the update are handled by the inner overload.
    ''' </summary>
    Public Overloads Function Update(dbStr As String, t As ClassCAR_BIZ_DONE) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BIZ_DONE).Update
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return Update(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_DONEManager_ Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Every column except ID is overwritten from t, so a partly filled object stores empty strings
    ''' for its missing text fields rather than keeping the old values. The result is the
    ''' affected-row count, which is 0 when no row has t.ID.
    ''' </summary>
    Public Overloads Function Update(sqlConn As SqlConnection, t As ClassCAR_BIZ_DONE) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BIZ_DONE).Update
        Try
            With t
                Dim sqlstr As String = "UPDATE CAR_BIZ_DONE SET BIZ_ID =@BIZ_ID, APPLY_SUBJECT =@APPLY_SUBJECT, FLOW_NODE_ID =@FLOW_NODE_ID, FLOW_NODE_NAME =@FLOW_NODE_NAME, USER_CODE =@USER_CODE, USER_NAME =@USER_NAME, ORG_CODE =@ORG_CODE, ORG_NAME =@ORG_NAME, RECEIVE_TIME =@RECEIVE_TIME,  FINISH_TIME =@FINISH_TIME, STATE =@STATE, OPINION = @OPINION, NODE_LEVEL=@NODE_LEVEL where id=@ID"
                Using cmd As New SqlCommand(sqlstr, sqlConn)
                    cmd.Parameters.AddWithValue("@BIZ_ID", Trim(.BIZ_ID))
                    cmd.Parameters.AddWithValue("@APPLY_SUBJECT", Trim(.APPLY_SUBJECT))
                    cmd.Parameters.AddWithValue("@FLOW_NODE_ID", Trim(.FLOW_NODE_ID))
                    cmd.Parameters.AddWithValue("@FLOW_NODE_NAME", Trim(.FLOW_NODE_NAME))
                    cmd.Parameters.AddWithValue("@USER_CODE", Trim(.USER_CODE))
                    cmd.Parameters.AddWithValue("@USER_NAME", Trim(.USER_NAME))
                    cmd.Parameters.AddWithValue("@ORG_CODE", Trim(.ORG_CODE))
                    cmd.Parameters.AddWithValue("@ORG_NAME", Trim(.ORG_NAME))
                    cmd.Parameters.AddWithValue("@RECEIVE_TIME", If(.RECEIVE_TIME, String.Empty))
                    cmd.Parameters.AddWithValue("@FINISH_TIME", If(.FINISH_TIME, String.Empty))
                    cmd.Parameters.AddWithValue("@STATE", CByte(.STATE))
                    cmd.Parameters.AddWithValue("@OPINION", Trim(.OPINION))
                    cmd.Parameters.AddWithValue("@NODE_LEVEL", .NODE_LEVEL)
                    ' @ID is the only key for the update. The Trim, empty-string and CByte rules
                    ' from Insert apply to the values set above.
                    cmd.Parameters.AddWithValue("@ID", .ID)
                    Return cmd.ExecuteNonQuery()
                End Using
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_DONEManager_ Update")
        End Try
        Return -1
    End Function
End Class
