' Reads and writes rows of the CAR_BIZ_TODO table for ClassCAR_BIZ_TODO objects by building SQL
' text and passing it to SqlExecuteNonQuery or SqlGetReader. Most operations come in pairs. One
' overload takes a connection string, opens its own SqlConnection in a Using block and hands it to
' the overload that takes a SqlConnection, which builds and runs the statement. Every row read
' goes through GetClassFromReader. Errors are written to My.Application.Log at Critical level and
' turned into -1 for writes or Nothing for reads, so callers must check for those values rather
' than catch exceptions. The private InterfaceSqlCommon_ members bind the interface's flag-based
' signatures to the ID and org-code methods.
Imports System.Data.SqlClient

Public Class ClassCAR_BIZ_TODOManager
    Implements InterfaceSqlCommon(Of ClassCAR_BIZ_TODO)

    Public Function Delete(ByVal dbStr As String, ByVal t As ClassCAR_BIZ_TODO) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BIZ_TODO).Delete
        Try
            Using conn As New SqlConnection(dbStr)
                ' The connection must be open before the delegate runs, because the SqlConnection
                ' overloads never open it themselves. The Using block disposes it after the return
                ' value has been computed.
                conn.Open()
                Return Delete(conn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_TODOManager_ Delete")
        End Try
        ' This is only reached when opening the connection or the delegate call throws. The
        ' delegate does its own catching, so in practice this path mostly covers a bad connection
        ' string or a server that cannot be reached.
        Return -1
    End Function

    Public Function Delete(ByVal sqlConn As SqlConnection, ByVal t As ClassCAR_BIZ_TODO) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BIZ_TODO).Delete
        Try
            With t
                ' Only t.ID is used. A Nothing t throws here and the method returns -1 rather than
                ' propagating the error.
                Dim strSql = "delete from CAR_BIZ_TODO where id=" & t.ID

                Return SqlExecuteNonQuery(sqlConn, strSql)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_TODOManager_ Delete")
        End Try

        Return -1
    End Function

    Public Function DeleteByFlag(ByVal dbStr As String, ByVal id As Integer) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BIZ_TODO).DeleteByFlag
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                ' The interface's DeleteByFlag treats the flag as the row ID, so this is the same
                ' delete as DeleteByID.
                Return DeleteByID(conn, id)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_TODOManager_ DeleteByID")
        End Try
        Return -1
    End Function

    Public Function DeleteByID(ByVal sqlConn As SqlConnection, ByVal id As Integer) As Integer
        Try
            ' The Integer is concatenated without quotes. An id of 12 gives "delete from
            ' CAR_BIZ_TODO where id=12".
            Dim strSql = "delete from CAR_BIZ_TODO where id=" & id

            Return SqlExecuteNonQuery(sqlConn, strSql)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_TODOManager_ DeleteByID")
        End Try

        Return -1
    End Function

    ''' <summary>
    ''' This shim exposes DeleteByID through the connection-based DeleteByFlag member of the
    ''' interface.
    ''' </summary>
    Private Function InterfaceSqlCommon_DeleteByFlag(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal id As Integer) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BIZ_TODO).DeleteByFlag
        Return DeleteByID(sqlConn, id)
    End Function

    Public Function DeleteBybizID(ByVal dbStr As String, ByVal bizID As String) As Integer
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return DeleteBybizID(conn, bizID)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_TODOManager_ DeleteBybizID")
        End Try
        Return -1
    End Function

    Public Function DeleteBybizID(ByVal sqlConn As SqlConnection, ByVal bizID As String) As Integer
        Try
            ' This removes every row with that biz_id, not just one. Unlike the select methods,
            ' bizID is not trimmed here, so leading spaces take part in the match. QuoteSql
            ' doubles apostrophes so that a value such as it's stays inside the string literal.
            Dim strSql = "delete from CAR_BIZ_TODO where biz_id='" & QuoteSql(bizID) & "'"

            Return SqlExecuteNonQuery(sqlConn, strSql)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_TODOManager_ DeleteBybizID")
        End Try

        Return -1
    End Function

    Public Function GetClassById(ByVal dbStr As String, ByVal id As Integer) As ClassCAR_BIZ_TODO
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return GetClassById(conn, id)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_TODOManager_ GetClassById")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' The interface's GetClassByFlag with an integer flag is answered by looking up the row ID.
    ''' </summary>
    Private Function InterfaceSqlCommon_GetClassByFlag(ByVal dbStr As String, ByVal id As Integer) As ClassCAR_BIZ_TODO Implements InterfaceSqlCommon(Of ClassCAR_BIZ_TODO).GetClassByFlag
        Return GetClassById(dbStr, id)
    End Function

    Public Function GetClassByFlag(ByVal dbStr As String, ByVal flag As String) As ClassCAR_BIZ_TODO Implements InterfaceSqlCommon(Of ClassCAR_BIZ_TODO).GetClassByFlag
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_TODOManager_ Delete")
        End Try

        Return Nothing
    End Function

    Public Function GetClassByIdAndBizIDNotEqualID(ByVal dbStr As String, ByVal id As Integer, ByVal bizID As String) As List(Of ClassCAR_BIZ_TODO)
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return GetClassByIdAndBizIDNotEqualID(conn, id, bizID)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClassByIdAndBizIDNotEqualID")
        End Try
        Return Nothing
    End Function

    Public Function GetClassByIdAndBizIDNotEqualID(ByVal sqlConn As SqlConnection, ByVal id As Integer, ByVal bizID As String) As List(Of ClassCAR_BIZ_TODO)
        Try
            ' This returns the other to-do rows of the same business item. With rows 5, 7 and 9
            ' sharing BIZ_ID 'B1' and id = 7, the list holds rows 5 and 9. The list is empty when
            ' no other row exists, and Nothing is returned only when an exception occurs.
            Dim strSql = "SELECT * FROM CAR_BIZ_TODO WHERE BIZ_ID='" & QuoteSql(Trim(bizID)) & "' AND ID<>" & id
            Dim result = New List(Of ClassCAR_BIZ_TODO)
            Using reader = SqlGetReader(sqlConn, strSql, "GetClassByIdAndBizIDNotEqualID")
                While reader.Read
                    Dim model = GetClassFromReader(reader)
                    ' GetClassFromReader returns Nothing for a row it cannot map, so such rows are
                    ' dropped. The list can therefore be shorter than the number of matching rows.
                    If model IsNot Nothing Then
                        result.Add(model)
                    End If
                End While
            End Using

            Return result
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClassByIdAndBizIDNotEqualID")
        End Try

        Return Nothing
    End Function

    Public Function GetClassByIdAndBizIDEqualID(ByVal dbStr As String, ByVal id As Integer, ByVal bizID As String) As List(Of ClassCAR_BIZ_TODO)
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return GetClassByIdAndBizIDEqualID(conn, id, bizID)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClassByIdAndBizIDEqualID")
        End Try
        Return Nothing
    End Function

    Public Function GetClassByIdAndBizIDEqualID(ByVal sqlConn As SqlConnection, ByVal id As Integer, ByVal bizID As String) As List(Of ClassCAR_BIZ_TODO)
        Try
            ' Both BIZ_ID and ID must match, so this yields an empty list when the row exists
            ' under a different BIZ_ID. It returns a list rather than a single object to mirror
            ' GetClassByIdAndBizIDNotEqualID.
            Dim strSql = "SELECT * FROM CAR_BIZ_TODO WHERE BIZ_ID='" & QuoteSql(Trim(bizID)) & "' AND ID=" & id
            Dim result = New List(Of ClassCAR_BIZ_TODO)
            Using reader = SqlGetReader(sqlConn, strSql, "GetClassByIdAndBizIDEqualID")
                While reader.Read
                    Dim model = GetClassFromReader(reader)
                    If model IsNot Nothing Then
                        result.Add(model)
                    End If
                End While
            End Using

            Return result
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClassByIdAndBizIDEqualID")
        End Try

        Return Nothing
    End Function

    Public Function GetClassById(ByVal sqlConn As SqlConnection, ByVal id As Integer) As ClassCAR_BIZ_TODO

        Try
            Dim strSql = "select * from  CAR_BIZ_TODO where id=" & id

            Using reader = SqlGetReader(sqlConn, strSql, "ClassCAR_BIZ_TODOManager_ GetClassById")
                ' The Return inside the loop means only the first row is mapped. When no row
                ' matches, the loop never runs and control falls through to Return Nothing.
                While reader.Read
                    Return GetClassFromReader(reader)
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_TODOManager_ GetClassById")
        End Try

        ' Nothing therefore covers three cases: no matching row, a row that failed to map, and a
        ' query error.
        Return Nothing
    End Function

    Private Function InterfaceSqlCommon_GetClassByFlag(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal id As Integer) As ClassCAR_BIZ_TODO Implements InterfaceSqlCommon(Of ClassCAR_BIZ_TODO).GetClassByFlag
        ' This shim is the connection-based counterpart of the GetClassByFlag mapping above and
        ' also treats the flag as the row ID.
        Return GetClassById(sqlConn, id)
    End Function

    Public Function GetClassByFlag(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal flag As String) As ClassCAR_BIZ_TODO Implements InterfaceSqlCommon(Of ClassCAR_BIZ_TODO).GetClassByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' Every read path in this class funnels through here, so a column added to the table is only
    ''' visible to callers once it is mapped below.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As SqlDataReader) As ClassCAR_BIZ_TODO Implements InterfaceSqlCommon(Of ClassCAR_BIZ_TODO).GetClassFromReader
        Try
            Dim model As New ClassCAR_BIZ_TODO
            With model
                ' The string columns pass through Trim, which takes a String. A database NULL in
                ' any of them cannot be converted, which throws, and the catch turns the whole row
                ' into Nothing instead of a partial object.
                .APPLY_SUBJECT = Trim(r("APPLY_SUBJECT"))
                .BIZ_ID = Trim(r("BIZ_ID"))
                ' DEADLINE, ID, RECEIVE_TIME, SURPLUS_DAYS, WORK_STATE, NODE_LEVEL and
                ' APPROVAL_OPINION are assigned straight from the reader without Trim. How they
                ' convert depends on the property types of ClassCAR_BIZ_TODO.
                .DEADLINE = r("DEADLINE")
                .FLOW_NODE_ID = Trim(r("FLOW_NODE_ID"))
                .FLOW_NODE_NAME = Trim(r("FLOW_NODE_NAME"))
                .ID = r("ID")
                .ORG_CODE = Trim(r("ORG_CODE"))
                .ORG_NAME = Trim(r("ORG_NAME"))
                .RECEIVE_TIME = r("RECEIVE_TIME")
                .SURPLUS_DAYS = r("SURPLUS_DAYS")
                .USER_CODE = Trim(r("USER_CODE"))
                .USER_NAME = Trim(r("USER_NAME"))
                .WORK_STATE = r("WORK_STATE")
                .NODE_LEVEL = r("NODE_LEVEL")
                .APPROVAL_OPINION = r("APPROVAL_OPINION")
            End With
            Return model
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_TODOManager_ GetClassFromReader")
        End Try

        Return Nothing
    End Function

    Public Function GetListByFlag(ByVal dbStr As String, ByVal flag As Integer) As System.Collections.Generic.List(Of ClassCAR_BIZ_TODO) Implements InterfaceSqlCommon(Of ClassCAR_BIZ_TODO).GetListByFlag
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_TODOManager_ Delete")
        End Try

        Return Nothing
    End Function

    Public Function GetListByOrgCode(ByVal dbStr As String, ByVal orgCode As String) As List(Of ClassCAR_BIZ_TODO)
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return GetListByOrgCode(conn, orgCode)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_TODOManager_ GetListByOrgCode")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' The interface's string-flag GetListByFlag is served by the org-code search, so the flag is
    ''' treated as an org code.
    ''' </summary>
    Private Function InterfaceSqlCommon_GetListByFlag(ByVal dbStr As String, ByVal orgCode As String) As List(Of ClassCAR_BIZ_TODO) Implements InterfaceSqlCommon(Of ClassCAR_BIZ_TODO).GetListByFlag
        Return GetListByOrgCode(dbStr, orgCode)
    End Function

    Public Function GetListByOrgCode(ByVal sqlConn As SqlConnection, ByVal orgCode As String) As List(Of ClassCAR_BIZ_TODO)
        Try
            ' LIKE '%…%' is a substring match. For example, " 01 " is trimmed to "01" and matches
            ' ORG_CODE values "0100" and "2010". An empty or blank orgCode becomes '%%' and
            ' matches every row with a non-NULL ORG_CODE. QuoteSql only doubles apostrophes, so %
            ' or _ in the input still act as LIKE wildcards. Results come newest RECEIVE_TIME
            ' first.
            Dim strSql = "select * from CAR_BIZ_TODO where ORG_CODE like '%" & QuoteSql(Trim(orgCode)) & "%' order by RECEIVE_TIME desc"

            Using reader = SqlGetReader(sqlConn, strSql, "GetListByOrgCode")
                Dim result = New List(Of ClassCAR_BIZ_TODO)
                While reader.Read

                    Dim model = GetClassFromReader(reader)
                    If model IsNot Nothing Then
                        result.Add(model)
                    End If
                End While
                ' Returning inside the Using disposes the reader after the list is complete. An
                ' empty list means no match, while Nothing means the query failed.
                Return result
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_TODOManager_ GetListByOrgCode")
        End Try

        Return Nothing
    End Function

    Private Function InterfaceSqlCommon_GetListByFlag(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal orgCode As String) As List(Of ClassCAR_BIZ_TODO) Implements InterfaceSqlCommon(Of ClassCAR_BIZ_TODO).GetListByFlag
        ' This is the connection-based counterpart of the org-code shim above.
        Return GetListByOrgCode(sqlConn, orgCode)
    End Function

    Public Function GetListByOrgCode(ByVal dbStr As String, ByVal orgCode As String, ByVal applySubject As String) As List(Of ClassCAR_BIZ_TODO)
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return GetListByOrgCode(conn, orgCode, applySubject)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_TODOManager_ GetListByOrgCode")
        End Try

        Return Nothing
    End Function

    Public Function GetListByOrgCode(ByVal sqlConn As SqlConnection, ByVal orgCode As String, ByVal applySubject As String) As List(Of ClassCAR_BIZ_TODO)
        Try
            ' Both filters must hold. A blank applySubject becomes '%%', which leaves only the
            ' org-code filter in effect, apart from rows whose APPLY_SUBJECT is NULL.
            Dim strSql = "select * from CAR_BIZ_TODO where ORG_CODE like '%" & QuoteSql(Trim(orgCode)) & "%' and APPLY_SUBJECT like '%" & QuoteSql(Trim(applySubject)) & "%' order by RECEIVE_TIME desc"

            Using reader = SqlGetReader(sqlConn, strSql, "GetListByOrgCode")
                Dim result = New List(Of ClassCAR_BIZ_TODO)
                While reader.Read

                    Dim model = GetClassFromReader(reader)
                    If model IsNot Nothing Then
                        result.Add(model)
                    End If
                End While
                Return result
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_TODOManager_ GetListByOrgCode")
        End Try

        Return Nothing
    End Function

    Public Function GetListByFlag(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal flag As Integer) As List(Of ClassCAR_BIZ_TODO) Implements InterfaceSqlCommon(Of ClassCAR_BIZ_TODO).GetListByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' 用户插入一条记录，成功返回记录数，否则返回-1
    ''' </summary>
    Public Function Insert(ByVal dbStr As String, ByVal t As ClassCAR_BIZ_TODO) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BIZ_TODO).Insert
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return Insert(conn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_TODOManager_ Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' 用户插入一条记录，成功返回记录数，否则返回-1
    ''' </summary>
    Public Function Insert(ByVal sqlConn As SqlConnection, ByVal t As ClassCAR_BIZ_TODO) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BIZ_TODO).Insert
        Try
            With t
                ' The column list and the VALUES list are matched by position. A column added,
                ' removed or reordered in one must change at the same position in the other. ID is
                ' not inserted, so its value comes from the table.
                Dim strSql = "INSERT INTO CAR_BIZ_TODO (BIZ_ID, APPLY_SUBJECT, FLOW_NODE_ID, FLOW_NODE_NAME, USER_CODE, " & _
                             "USER_NAME, ORG_CODE, ORG_NAME, RECEIVE_TIME, DEADLINE, " & _
                             " SURPLUS_DAYS, WORK_STATE, APPROVAL_OPINION, NODE_LEVEL) " & _
                             "VALUES ('" & QuoteSql(Trim(.BIZ_ID)) & "','" & _
               QuoteSql(Trim(.APPLY_SUBJECT)) & "','" & _
               QuoteSql(Trim(.FLOW_NODE_ID)) & "','" & _
               QuoteSql(Trim(.FLOW_NODE_NAME)) & "','" & _
               QuoteSql(Trim(.USER_CODE)) & "','" & _
               QuoteSql(Trim(.USER_NAME)) & "','" & _
               QuoteSql(Trim(.ORG_CODE)) & "','" & _
               QuoteSql(Trim(.ORG_NAME)) & "','" & _
               QuoteSql(.RECEIVE_TIME) & "','" & _
               QuoteSql(.DEADLINE) & "','" & _
               .SURPLUS_DAYS & "','" & _
               .WORK_STATE & "','" & _
               QuoteSql(Trim(.APPROVAL_OPINION)) & "'," & _
               .NODE_LEVEL & ")"

                ' The result is whatever SqlExecuteNonQuery returns. This method adds -1 only for
                ' exceptions raised while building or running the statement.
                Return SqlExecuteNonQuery(sqlConn, strSql)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_TODOManager_ Insert")
        End Try

        Return -1
    End Function

    ''' <summary>
    ''' 修改一条记录，成功返回记录数，否则返回-1
    ''' </summary>
    Public Function Update(ByVal dbStr As String, ByVal t As ClassCAR_BIZ_TODO) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BIZ_TODO).Update
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return Update(conn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_TODOManager_ Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' 修改一条记录，成功返回记录数，否则返回-1
    ''' </summary>
    Public Function Update(ByVal sqlConn As SqlConnection, ByVal t As ClassCAR_BIZ_TODO) As Integer Implements InterfaceSqlCommon(Of ClassCAR_BIZ_TODO).Update
        Try
            With t
                ' Every listed column is overwritten from t, so a caller changing one field must
                ' pass an object with all the other fields already loaded, for example from
                ' GetClassById. Otherwise those fields are replaced with blanks or defaults.
                Dim strSql = "UPDATE    CAR_BIZ_TODO SET BIZ_ID ='" & QuoteSql(Trim(.BIZ_ID)) & "', " & _
               "APPLY_SUBJECT ='" & QuoteSql(Trim(.APPLY_SUBJECT)) & "', " & _
               "FLOW_NODE_ID ='" & QuoteSql(Trim(.FLOW_NODE_ID)) & "', " & _
               "FLOW_NODE_NAME ='" & QuoteSql(Trim(.FLOW_NODE_NAME)) & "', " & _
               "USER_CODE ='" & QuoteSql(Trim(.USER_CODE)) & "', " & _
               "USER_NAME ='" & QuoteSql(Trim(.USER_NAME)) & "', " & _
               "ORG_CODE ='" & QuoteSql(Trim(.ORG_CODE)) & "', " & _
               "ORG_NAME ='" & QuoteSql(Trim(.ORG_NAME)) & "', " & _
               "RECEIVE_TIME ='" & QuoteSql(.RECEIVE_TIME) & "', " & _
               " DEADLINE ='" & QuoteSql(.DEADLINE) & "', " & _
               "SURPLUS_DAYS =" & .SURPLUS_DAYS & ", " & _
               "WORK_STATE =" & .WORK_STATE & "," & _
               "NODE_LEVEL=" & .NODE_LEVEL & " " & _
               ",APPROVAL_OPINION='" & QuoteSql(Trim(.APPROVAL_OPINION)) & "' " & _
               "where id= " & t.ID

                Return SqlExecuteNonQuery(sqlConn, strSql)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_BIZ_TODOManager_ Update")
        End Try

        Return -1
    End Function

    Private Shared Function QuoteSql(ByVal value As String) As String
        ' This doubles each apostrophe so that a value stays inside a single-quoted SQL literal.
        ' For example, it's becomes it''s, which the server reads back as it's.
        Return Replace(value, "'", "''")
    End Function

End Class
