' Maps rows of the CAR_BIZ_COURSE table to and from ClassCAR_BIZ_COURSE objects, using SQL text
' built by string concatenation. Most operations come in pairs. An overload taking a connection
' string opens a SqlConnection in a Using block and forwards to the overload taking an open
' connection, which builds the statement and passes it to SqlExecuteNonQuery or SqlGetReader.
' Every read path turns rows into objects through GetClassFromReader, so a column change must be
' mirrored there and in Insert and Update. Errors are logged with My.Application.Log and turned
' into -1 for writes or Nothing for reads instead of being thrown, so callers must check for those
' values.
Imports System.Data.SqlClient

Public Class ClassCAR_BIZ_COURSEManager
    Implements InterfaceSqlCommon(Of ClassCAR_BIZ_COURSE)

    ''' <summary>
    ''' Doubles each single quote so the value stays one SQL string literal when placed between
    ''' quotes. Nothing becomes an empty string. For example, O'Neil becomes O''Neil. Every string
    ''' value in this class passes through here, while integers are concatenated directly.
    ''' </summary>
    Private Shared Function QuoteSqlText(ByVal value As String) As String
        Return If(value, "").Replace("'", "''")
    End Function

    ''' <summary>
    ''' Opens a connection just for this call, and Using closes it even though the inner Delete
    ''' returns from inside the block. The inner overload catches its own errors, so this Catch
    ''' mainly sees failures from opening the connection; either way the result is -1.
    ''' </summary>
    Public Function Delete(ByVal dbStr As String, ByVal t As ClassCAR_BIZ_COURSE) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BIZ_COURSE).Delete
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return Delete(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_COURSEManager_Delete")
        End Try
        ' Reached only after an exception has been logged, because a completed call returns from
        ' inside the Using.
        Return -1
    End Function


    Public Function Delete(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal t As ClassCAR_BIZ_COURSE) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BIZ_COURSE).Delete
        Dim sqlStatment As String
        Try
            ' Only t.ID selects the row, and the other fields of t are ignored. A Nothing t raises
            ' inside the Try and yields -1.
            sqlStatment = "delete from CAR_BIZ_COURSE where ID=" & t.ID
            ' Passes back whatever SqlExecuteNonQuery reports for the statement.
            Return SqlExecuteNonQuery(sqlConn, sqlStatment)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_COURSEManager_Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Forwards the id to DeleteByID on a fresh connection, so the row is removed by its ID column.
    ''' </summary>
    Public Function DeleteByFlag(ByVal dbStr As String, ByVal id As Integer) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BIZ_COURSE).DeleteByFlag
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return DeleteByID(sqlConn, id)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_COURSEManager_DeleteByID")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Runs the same statement as Delete but takes the key directly, so callers need no
    ''' ClassCAR_BIZ_COURSE instance.
    ''' </summary>
    Public Function DeleteByID(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal id As Integer) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BIZ_COURSE).DeleteByFlag
        Dim sqlStatment As String
        Try
            sqlStatment = "delete from CAR_BIZ_COURSE where ID=" & id
            Return SqlExecuteNonQuery(sqlConn, sqlStatment)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_COURSEManager_DeleteByID")
        End Try
        Return -1
    End Function


    ''' <summary>
    ''' The id is treated as the row's ID column, not as a BIZ_ID value, because it is forwarded to
    ''' GetClassById(SqlConnection, Integer).
    ''' </summary>
    Public Function GetClassBybizId(ByVal dbStr As String, ByVal id As Integer) As ClassCAR_BIZ_COURSE Implements InterfaceSqlCommon(Of ClassCAR_BIZ_COURSE).GetClassByFlag
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetClassById(sqlConn, id)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_COURSEManager_GetClassByID")
        End Try
        Return Nothing
    End Function

    Public Function GetClassById(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal id As Integer) As ClassCAR_BIZ_COURSE Implements InterfaceSqlCommon(Of ClassCAR_BIZ_COURSE).GetClassByFlag
        Dim sqlStatment As String
        Try
            sqlStatment = "select * from CAR_BIZ_COURSE where id=" & id
            Using reader As SqlDataReader = SqlGetReader(sqlConn, sqlStatment, "ClassCAR_BIZ_COURSEManager_GetClassByID")
                ' The loop returns on the first row read, so it acts as an If. At most one object
                ' comes back, and a missing row falls through to Nothing. Nothing is also returned
                ' when GetClassFromReader could not map the row.
                Do While reader.Read()
                    Return GetClassFromReader(reader)
                Loop
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_COURSEManager_GetClassByID")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Collects the rows of one BIZ_ID whose NODE_LEVEL is at or above nodeLevel and whose
    ''' FLOW_NODE_ID differs from flowNodeID. For example, nodeLevel 3 with flowNodeID N5 returns
    ''' levels 3, 4 and higher, except rows at node N5. The result is an empty list when nothing
    ''' matches and Nothing only after an error. There is no ORDER BY, so the row order is left to
    ''' the server.
    ''' </summary>
    Public Function GetDeadListByBizIDFlowNodeID(ByVal sqlConn As SqlConnection, ByVal bizId As String, ByVal flowNodeID As String, ByVal nodeLevel As Integer) As List(Of ClassCAR_BIZ_COURSE)
        Dim sqlStatment As String
        Try
            sqlStatment = "select * from CAR_BIZ_COURSE where node_level>=" & nodeLevel & " and FLOW_NODE_ID<>'" & QuoteSqlText(flowNodeID) & "' and BIZ_ID='" & QuoteSqlText(bizId) & "'"
            Using reader As SqlDataReader = SqlGetReader(sqlConn, sqlStatment, "GetClassByBizIDFlowNodeID")
                Dim result As New List(Of ClassCAR_BIZ_COURSE)
                Do While reader.Read()
                    Dim item As ClassCAR_BIZ_COURSE = GetClassFromReader(reader)
                    ' Rows that GetClassFromReader could not map (it logs and returns Nothing) are
                    ' skipped instead of failing the whole call. The list can therefore be shorter
                    ' than the number of matching rows.
                    If item IsNot Nothing Then
                        result.Add(item)
                    End If
                Loop
                ' Returning inside Using still disposes the reader before the caller receives the
                ' list.
                Return result
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDeadListByBizIDFlowNodeID")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' The connection is closed only after the list is fully built. The list holds finished
    ''' objects, not the reader, so it stays usable afterwards.
    ''' </summary>
    Public Function GetDeadListByBizIDFlowNodeID(ByVal dbStr As String, ByVal bizId As String, ByVal flowNodeID As String, ByVal nodeLevel As Integer) As List(Of ClassCAR_BIZ_COURSE)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetDeadListByBizIDFlowNodeID(sqlConn, bizId, flowNodeID, nodeLevel)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDeadListByBizIDFlowNodeID")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the first row matching both FLOW_NODE_ID and BIZ_ID. If several rows match, there is
    ''' no ORDER BY, so which one comes first is up to the server.
    ''' </summary>
    Public Function GetClassByBizIDFlowNodeID(ByVal sqlConn As SqlConnection, ByVal bizId As String, ByVal flowNodeID As String) As ClassCAR_BIZ_COURSE
        Dim sqlStatment As String
        Try
            sqlStatment = "select * from CAR_BIZ_COURSE where FLOW_NODE_ID='" & QuoteSqlText(flowNodeID) & "' and BIZ_ID='" & QuoteSqlText(bizId) & "'"
            Using reader As SqlDataReader = SqlGetReader(sqlConn, sqlStatment, "GetClassByBizIDFlowNodeID")
                Do While reader.Read()
                    Return GetClassFromReader(reader)
                Loop
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClassByBizIDFlowNodeID")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens its own connection for the lookup. Nothing means either that no row matched or that an
    ''' error was logged.
    ''' </summary>
    Public Function GetClassByBizIDFlowNodeID(ByVal dbStr As String, ByVal bizId As String, ByVal flowNodeID As String) As ClassCAR_BIZ_COURSE
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetClassByBizIDFlowNodeID(sqlConn, bizId, flowNodeID)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClassByBizIDFlowNodeID")
        End Try
        Return Nothing
    End Function

    Public Function GetClassByFlag(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal flag As String) As ClassCAR_BIZ_COURSE Implements InterfaceSqlCommon(Of ClassCAR_BIZ_COURSE).GetClassByFlag
        Return Nothing
    End Function

    Public Function GetClassById(ByVal dbStr As String, ByVal bizId As String) As ClassCAR_BIZ_COURSE Implements InterfaceSqlCommon(Of ClassCAR_BIZ_COURSE).GetClassByFlag
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()

            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_COURSEManager_GetClassByID")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Copies each named column of the current row into a new object. Column order in select * does
    ''' not matter, but every name read here must be present in the result set. Any failed read or
    ''' conversion, such as a missing column or a DBNull going into a property that cannot hold it,
    ''' is logged and turns into Nothing, which the list readers filter out. The reader must already
    ''' be positioned on a row by Read().
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As SqlDataReader) As ClassCAR_BIZ_COURSE Implements InterfaceSqlCommon(Of ClassCAR_BIZ_COURSE).GetClassFromReader
        Try
            Dim result As New ClassCAR_BIZ_COURSE
            With result
                .BIZ_ID = r("BIZ_ID")
                .FINISH_TIME = r("FINISH_TIME")
                .FLOW_ID = r("FLOW_ID")
                .FLOW_NODE_DESC = r("FLOW_NODE_DESC")
                .FLOW_NODE_ID = r("FLOW_NODE_ID")
                .FLOW_NODE_NAME = r("FLOW_NODE_NAME")
                ' ID is read here, but Insert never supplies it and Update uses it only in the
                ' WHERE clause, so this class never changes a row's ID.
                .ID = r("ID")
                .LIMIT_TIME = r("LIMIT_TIME")

                .ORG_CODE = r("ORG_CODE")
                .ORG_NAME = r("ORG_NAME")
                .RECEIVE_TIME = r("RECEIVE_TIME")
                .STATE = r("STATE")
                .NODE_LEVEL = r("NODE_LEVEL")
                .SURPLUS_DAYS = r("SURPLUS_DAYS")
                .USER_CODE = r("USER_CODE")
                .USER_NAME = r("USER_NAME")

            End With
            Return result
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_COURSEManager_GetClassFromReader")
        End Try
        Return Nothing
    End Function

    Public Function GetListByFlag(ByVal dbStr As String, ByVal flag As Integer) As List(Of ClassCAR_BIZ_COURSE) Implements InterfaceSqlCommon(Of ClassCAR_BIZ_COURSE).GetListByFlag
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()

            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_COURSEManager_")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens a connection and returns the ordered course rows for one BIZ_ID, or Nothing after a
    ''' logged error.
    ''' </summary>
    Public Function GetListByBizID(ByVal dbStr As String, ByVal BizID As String) As List(Of ClassCAR_BIZ_COURSE) Implements InterfaceSqlCommon(Of ClassCAR_BIZ_COURSE).GetListByFlag
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetListByBizID(sqlConn, BizID)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_COURSEManager_GetListByBizID")
        End Try
        Return Nothing
    End Function

    Public Function GetListByFlag(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal flag As Integer) As List(Of ClassCAR_BIZ_COURSE) Implements InterfaceSqlCommon(Of ClassCAR_BIZ_COURSE).GetListByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens a connection for the next-level lookup; the level offset is applied in the connection
    ''' overload.
    ''' </summary>
    Public Function GetListBybIZidNodeLevel(ByVal dbStr As String, ByVal BizID As String, ByVal nodeLevel As Integer) As List(Of ClassCAR_BIZ_COURSE)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetListBybIZidNodeLevel(sqlConn, BizID, nodeLevel)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetListBybIZidNodeLevel")
        End Try
        Return Nothing
    End Function

    Public Function GetListBybIZidNodeLevel(ByVal sqlconn As SqlConnection, ByVal BizID As String, ByVal nodeLevel As Integer) As List(Of ClassCAR_BIZ_COURSE)
        Dim sqlStatment As String
        Try
            ' In Visual Basic, + is evaluated before &, so the sum is appended, not the digits
            ' side by side. For example, nodeLevel 2 produces NODE_LEVEL=3, not 21. The query
            ' therefore returns the rows one level after the given one. BizID is not trimmed here.
            sqlStatment = "select * from car_biz_course where biz_ID='" & QuoteSqlText(BizID) & "' and NODE_LEVEL=" & nodeLevel + 1
            Using reader As SqlDataReader = SqlGetReader(sqlconn, sqlStatment, "GetListBybIZidNodeLevel")
                Dim result As New List(Of ClassCAR_BIZ_COURSE)
                Do While reader.Read()
                    Dim item As ClassCAR_BIZ_COURSE = GetClassFromReader(reader)
                    If item IsNot Nothing Then
                        result.Add(item)
                    End If
                Loop
                Return result
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetListBybIZidNodeLevel")
        End Try
        Return Nothing
    End Function

    Public Function GetListByBizID(ByVal sqlConn As SqlConnection, ByVal BizID As String) As List(Of ClassCAR_BIZ_COURSE) Implements InterfaceSqlCommon(Of ClassCAR_BIZ_COURSE).GetListByFlag
        ' BizID is trimmed, matching the trimmed value that Insert stores. Rows come back sorted
        ' by NODE_LEVEL ascending, so callers receive the course in level order.
        Dim sqlStatment As String = "select * from car_biz_course where biz_ID='" & QuoteSqlText(Trim(BizID)) & "' order by  NODE_LEVEL asc"
        Try
            ' The list is created outside the Using so it can be returned after the reader has
            ' been disposed. It is empty, not Nothing, when no row matches.
            Dim result As New List(Of ClassCAR_BIZ_COURSE)
            Using reader As SqlDataReader = SqlGetReader(sqlConn, sqlStatment, "GetListByBizID")
                Do While reader.Read()
                    Dim item As ClassCAR_BIZ_COURSE = GetClassFromReader(reader)
                    If item IsNot Nothing Then
                        result.Add(item)
                    End If
                Loop
            End Using
            Return result
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_COURSEManager_GetListByBizID")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Uses a short-lived connection for one insert. The result is -1 when the connection could not
    ''' be opened or the insert failed.
    ''' </summary>
    Public Function Insert(ByVal dbStr As String, ByVal t As ClassCAR_BIZ_COURSE) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BIZ_COURSE).Insert
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return Insert(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_COURSEManager_Insert")
        End Try
        Return -1
    End Function


    Public Function Insert(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal t As ClassCAR_BIZ_COURSE) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BIZ_COURSE).Insert
        Dim sqlStatment As String
        Try
            With t
                ' ID is left out of the column list. Every other value is trimmed and quoted as
                ' text, including the time, SURPLUS_DAYS, LIMIT_TIME and STATE values, which the
                ' server must convert to the column types. NODE_LEVEL is the only value sent
                ' unquoted, so it must format as a plain number.
                sqlStatment = "INSERT INTO CAR_BIZ_COURSE " & _
                             " (BIZ_ID, FLOW_ID, NODE_LEVEL,  FLOW_NODE_ID, FLOW_NODE_NAME, FLOW_NODE_DESC, USER_CODE, USER_NAME, ORG_CODE, ORG_NAME, " & _
                              " RECEIVE_TIME, FINISH_TIME, SURPLUS_DAYS, LIMIT_TIME, STATE) VALUES " & _
                              " ('" & QuoteSqlText(Trim(.BIZ_ID)) & "','" & QuoteSqlText(Trim(.FLOW_ID)) & "'," & .NODE_LEVEL & ",'" & QuoteSqlText(Trim(.FLOW_NODE_ID)) & "','" & QuoteSqlText(Trim(.FLOW_NODE_NAME)) & "','" & QuoteSqlText(Trim(.FLOW_NODE_DESC)) & "','" & _
                              QuoteSqlText(Trim(.USER_CODE)) & "','" & QuoteSqlText(Trim(.USER_NAME)) & "','" & QuoteSqlText(Trim(.ORG_CODE)) & "','" & QuoteSqlText(Trim(.ORG_NAME)) & "','" & QuoteSqlText(Trim(.RECEIVE_TIME)) & "','" & _
                              QuoteSqlText(Trim(.FINISH_TIME)) & "','" & QuoteSqlText(Trim(.SURPLUS_DAYS)) & "','" & QuoteSqlText(Trim(.LIMIT_TIME)) & "','" & QuoteSqlText(Trim(.STATE)) & "')"
            End With
            Return SqlExecuteNonQuery(sqlConn, sqlStatment)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_COURSEManager_Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Uses a short-lived connection for one update, returning -1 on any logged failure.
    ''' </summary>
    Public Function Update(ByVal dbStr As String, ByVal t As ClassCAR_BIZ_COURSE) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BIZ_COURSE).Update
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return Update(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_COURSEManager_Update")
        End Try
        Return -1
    End Function


    ''' <summary>
    ''' Overwrites every column except ID in the row whose ID equals t.ID. Text fields up to
    ''' ORG_NAME are trimmed as in Insert. RECEIVE_TIME, FINISH_TIME, SURPLUS_DAYS, LIMIT_TIME and
    ''' STATE are quoted but not trimmed, so surrounding spaces survive an update but not an insert.
    ''' </summary>
    Public Function Update(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal t As ClassCAR_BIZ_COURSE) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BIZ_COURSE).Update
        Dim sqlStatment As String
        Try
            With t
                sqlStatment = "UPDATE    CAR_BIZ_COURSE SET" & _
                              " BIZ_ID ='" & QuoteSqlText(Trim(.BIZ_ID)) & "'," & _
                              " FLOW_ID ='" & QuoteSqlText(Trim(.FLOW_ID)) & "'," & _
                              " NODE_LEVEL =" & .NODE_LEVEL & "," & _
                              "  FLOW_NODE_ID ='" & QuoteSqlText(Trim(.FLOW_NODE_ID)) & "'," & _
                              " FLOW_NODE_NAME ='" & QuoteSqlText(Trim(.FLOW_NODE_NAME)) & "'," & _
                              " FLOW_NODE_DESC ='" & QuoteSqlText(Trim(.FLOW_NODE_DESC)) & "'," & _
                              " USER_CODE ='" & QuoteSqlText(Trim(.USER_CODE)) & "'," & _
                              " USER_NAME ='" & QuoteSqlText(Trim(.USER_NAME)) & "'," & _
                              " ORG_CODE ='" & QuoteSqlText(Trim(.ORG_CODE)) & "'," & _
                              "  ORG_NAME ='" & QuoteSqlText(Trim(.ORG_NAME)) & "'," & _
                              " RECEIVE_TIME ='" & QuoteSqlText(.RECEIVE_TIME) & "'," & _
                              " FINISH_TIME ='" & QuoteSqlText(.FINISH_TIME) & "'," & _
                              " SURPLUS_DAYS ='" & QuoteSqlText(.SURPLUS_DAYS) & "'," & _
                              " LIMIT_TIME ='" & QuoteSqlText(.LIMIT_TIME) & "'," & _
                              " STATE ='" & QuoteSqlText(.STATE) & "' " & _
                              " where id=" & t.ID
            End With
            ' Passes back the SqlExecuteNonQuery result, or -1 after a logged exception.
            Return SqlExecuteNonQuery(sqlConn, sqlStatment)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_COURSEManager_Update")
        End Try
        Return -1
    End Function
End Class
