' Reads and writes organisation records in a SQL Server orgInfo table and maps each row to a
' ClassOrgInfo. Nearly every operation comes as a pair: the overload taking a connection string
' opens its own connection in a Using block and delegates to the overload taking a SqlConnection,
' which must already be open and can be shared by a caller running several steps. The
' SqlConnection overloads run inline SQL or a stored procedure, turn rows into objects through
' GetClassFromReader, and pass every list result through FilterOrgList. Failures are logged
' through My.Application.Log and reported as -1 for counts or Nothing for objects and lists.
Imports System.Data.SqlClient


Public Class ClassOrgInfoManager
    Implements InterfaceSqlCommon(Of ClassOrgInfo)


    ''' <summary>
    ''' Opens a connection from dbStr and returns the count from the SqlConnection overload; -1 here
    ''' means the connection could not be opened or the inner call threw.
    ''' </summary>
    Public Function Delete(ByVal dbStr As String, ByVal t As ClassOrgInfo) As Integer Implements InterfaceSqlCommon(Of ClassOrgInfo).Delete
        Try
            ' Returning from inside the Using block still disposes the connection, so nothing
            ' stays open after the call.
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return Delete(conn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassOrgInfoManager_Delete")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Builds the delete text by appending t.orgCode, e.g. orgCode 15 gives "delete from orginfo
    ''' where orgcode=15", and returns whatever SqlExecuteNonQuery reports for that statement.
    ''' </summary>
    Public Function Delete(ByVal sqlConn As SqlConnection, ByVal t As ClassOrgInfo) As Integer Implements InterfaceSqlCommon(Of ClassOrgInfo).Delete
        Try
            Dim sqlstr As String = "delete from orginfo where orgcode=" & t.orgCode
            Return SqlExecuteNonQuery(sqlConn, sqlstr)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassOrgInfoManager_Delete")
        End Try
        ' Reached only after an exception has been caught and logged, so -1 marks failure,
        ' distinct from 0 rows deleted.
        Return -1
    End Function

    ''' <summary>
    ''' Same as Delete but needs only the code, not a whole ClassOrgInfo object.
    ''' </summary>
    Public Function DeleteByFlag(ByVal dbStr As String, ByVal orgCode As Integer) As Integer Implements InterfaceSqlCommon(Of ClassOrgInfo).DeleteByFlag
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return DeleteByOrgCode(conn, orgCode)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassOrgInfoManager_DeleteByOrgCode")
        End Try
        Return -1
    End Function
    Public Function DeleteByOrgCode(ByVal sqlConn As SqlConnection, ByVal orgCode As Integer) As Integer Implements InterfaceSqlCommon(Of ClassOrgInfo).DeleteByFlag
        Try
            ' orgCode is an Integer, so the text always ends in a plain number, e.g. 42 gives
            ' "...where orgcode=42".
            Dim sqlstr As String = "delete from orginfo where orgcode=" & orgCode
            Return SqlExecuteNonQuery(sqlConn, sqlstr)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassOrgInfoManager_DeleteByOrgCode")
        End Try
        Return -1
    End Function


    ''' <summary>
    ''' Returns Nothing both when no row has this code and when an error was logged, so callers
    ''' cannot tell the two apart from the result.
    ''' </summary>
    Public Function GetClassByFlag(ByVal dbStr As String, ByVal orgCode As Integer) As ClassOrgInfo Implements InterfaceSqlCommon(Of ClassOrgInfo).GetClassByFlag
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return GetClassByOrgCode(conn, orgCode)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassOrgInfoManager_GetClassByOrgCode")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' The loop returns on the first row read; if the query yields no rows the loop body never runs
    ''' and the method falls through to Return Nothing.
    ''' </summary>
    Public Function GetClassByOrgCode(ByVal sqlConn As SqlConnection, ByVal orgCode As Integer) As ClassOrgInfo Implements InterfaceSqlCommon(Of ClassOrgInfo).GetClassByFlag
        Try
            Dim str As String = "select * from orgInfo where orgCode=" & orgCode
            ' The Using disposes the reader when the Return inside the loop leaves the block.
            Using reader As SqlDataReader = SqlGetReader(sqlConn, str, "ClassOrgInfoManager_GetClassByOrgCode")
                While reader.Read
                    Return Me.GetClassFromReader(reader)
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassOrgInfoManager_GetClassByOrgCode")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens its own connection and looks up one organisation by name through the SqlConnection
    ''' overload.
    ''' </summary>
    Public Function GetClassByOrgNameNotUse(ByVal dbStr As String, ByVal orgName As String) As ClassOrgInfo Implements InterfaceSqlCommon(Of ClassOrgInfo).GetClassByFlag
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return GetClassByOrgNameNotUse(conn, orgName)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassOrgInfoManager_GetClassByOrgName")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Matches on orgName through a parameter; when several rows share the name, only the first row
    ''' the server returns is mapped.
    ''' </summary>
    Public Function GetClassByOrgNameNotUse(ByVal sqlConn As SqlConnection, ByVal orgName As String) As ClassOrgInfo Implements InterfaceSqlCommon(Of ClassOrgInfo).GetClassByFlag
        Try
            Dim str As String = "select * from orgInfo where orgName=@orgName"
            Dim cmd As New SqlCommand(str, sqlConn)
            ' The name is trimmed, matching Insert and Update, which also trim orgName before
            ' storing it, so padded input still finds the stored value.
            cmd.Parameters.AddWithValue("@orgName", Trim(orgName))
            Using reader As SqlDataReader = cmd.ExecuteReader
                While reader.Read
                    Return Me.GetClassFromReader(reader)
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassOrgInfoManager_GetClassByOrgName")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Opens a connection and returns the filtered list of organisations the
    ''' getAllSubOrgInfoInCurrentUser procedure yields for centersn.
    ''' </summary>
    Public Function GetAllSubOrgInfoInCurrentUser(ByVal dbStr As String, ByVal centersn As Integer) As List(Of ClassOrgInfo)
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return GetAllSubOrgInfoInCurrentUser(conn, centersn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAllSubOrgInfoInCurrentUser")
        End Try
        Return Nothing
    End Function
    Public Function GetAllSubOrgInfoInCurrentUser(ByVal sqlConn As SqlConnection, ByVal centersn As Integer) As List(Of ClassOrgInfo)
        Try
            Dim cmd As New SqlCommand()
            With cmd
                .CommandText = "getAllSubOrgInfoInCurrentUser"
                .CommandType = CommandType.StoredProcedure
                .Connection = sqlConn
                .Parameters.AddWithValue("@centersn", centersn)
                Using r As SqlDataReader = .ExecuteReader
                    Dim list As New List(Of ClassOrgInfo)
                    While r.Read
                        Dim T As ClassOrgInfo = GetClassFromReader(r)
                        ' A row that fails to map comes back as Nothing (already logged by
                        ' GetClassFromReader) and is skipped, so one bad row does not lose the
                        ' rest of the list.
                        If T IsNot Nothing Then list.Add(T)
                    End While
                    ' FilterOrgList sorts by orgCode and keeps one entry per code, so the
                    ' procedure may return the same organisation more than once.
                    Return FilterOrgList(list)
                End Using
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAllSubOrgInfoInCurrentUser")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads the six columns by name from the reader's current row; a missing column or a value
    ''' that cannot be converted, such as a database null in a CInt or CStr column, is caught,
    ''' logged and turned into Nothing rather than thrown.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As SqlDataReader) As ClassOrgInfo Implements InterfaceSqlCommon(Of ClassOrgInfo).GetClassFromReader
        Dim t As ClassOrgInfo
        Try
            t = New ClassOrgInfo()
            With t
                ' contactMan is assigned without an explicit conversion, unlike the other fields,
                ' and relies on implicit conversion to the property's type.
                .contactMan = r.Item("contactMan")
                .orgCode = CInt(r.Item("orgCode"))
                .orgName = CStr(r.Item("orgName"))
                .phone = CStr(r.Item("phone"))
                .upOrgCode = CInt(r.Item("upOrgCode"))
                .centersn = CInt(r.Item("centersn"))
            End With
            Return t
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassOrgInfoManager_")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens a connection and returns the filtered result of the GetAllUpperOrg procedure for
    ''' upOrgCode.
    ''' </summary>
    Public Function GetAllUpperListByOrgCode(ByVal dbStr As String, ByVal upOrgCode As Integer) As List(Of ClassOrgInfo)
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return GetAllUpperListByOrgCode(conn, upOrgCode)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassOrgInfoManager_GetAllUpperListByOrgCode")
        End Try
        Return Nothing
    End Function
    Public Function GetAllUpperListByOrgCode(ByVal sqlConn As SqlConnection, ByVal upOrgCode As Integer) As List(Of ClassOrgInfo)
        Try
            Dim cmd As New SqlCommand
            With cmd
                .CommandText = "GetAllUpperOrg"
                .CommandType = CommandType.StoredProcedure
                .Connection = sqlConn
                .Parameters.AddWithValue("@orgCode", upOrgCode)
                Using r As SqlDataReader = .ExecuteReader
                    Dim list As New List(Of ClassOrgInfo)
                    While r.Read
                        Dim T As ClassOrgInfo = GetClassFromReader(r)
                        If T IsNot Nothing Then list.Add(T)
                    End While
                    Return FilterOrgList(list)
                End Using
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAllUpperListByOrgCode")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Opens a connection and returns the filtered result of GetAllUpperOrgByOrgName for the given
    ''' name.
    ''' </summary>
    Public Function GetAllUpperOrgListByOrgName(ByVal dbStr As String, ByVal orgName As String) As List(Of ClassOrgInfo)
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return GetAllUpperOrgListByOrgName(conn, orgName)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassOrgInfoManager_GetAllUpperOrgListByOrgName")
        End Try
        Return Nothing
    End Function
    Public Function GetAllUpperOrgListByOrgName(ByVal sqlConn As SqlConnection, ByVal orgName As String) As List(Of ClassOrgInfo)
        Try
            Dim cmd As New SqlCommand
            With cmd
                .CommandText = "GetAllUpperOrgByOrgName"
                .CommandType = CommandType.StoredProcedure
                .Connection = sqlConn
                .Parameters.AddWithValue("@orgName", orgName)
                Using r As SqlDataReader = .ExecuteReader
                    Dim list As New List(Of ClassOrgInfo)
                    While r.Read
                        Dim T As ClassOrgInfo = GetClassFromReader(r)
                        If T IsNot Nothing Then list.Add(T)
                    End While
                    Return FilterOrgList(list)
                End Using
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAllUpperOrgListByOrgName")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens a connection and returns the filtered result of the getAllOrgByOrgCode procedure.
    ''' </summary>
    Public Function GetAllSubListInOrgByOrgCode(ByVal dbStr As String, ByVal OrgCode As Integer) As List(Of ClassOrgInfo)
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return GetAllSubListInOrgByOrgCode(conn, OrgCode)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAllSubListInOrgByOrgCode")
        End Try
        Return Nothing
    End Function
    Public Function GetAllSubListInOrgByOrgCode(ByVal sqlConn As SqlConnection, ByVal OrgCode As Integer) As List(Of ClassOrgInfo)
        Try
            Dim cmd As New SqlCommand()
            With cmd
                .CommandText = "getAllOrgByOrgCode"
                .CommandType = CommandType.StoredProcedure
                .Connection = sqlConn
                .Parameters.AddWithValue("@orgCode", OrgCode)
                Using r As SqlDataReader = .ExecuteReader
                    Dim list As New List(Of ClassOrgInfo)
                    While r.Read
                        Dim T As ClassOrgInfo = GetClassFromReader(r)
                        If T IsNot Nothing Then list.Add(T)
                    End While
                    Return FilterOrgList(list)
                End Using
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAllSubListInOrgByOrgCode")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Implements the interface's GetListByFlag by opening a connection and delegating to
    ''' GetAllSubListByUpOrgCode.
    ''' </summary>
    Public Function GetListByFlag(ByVal dbStr As String, ByVal upOrgCode As Integer) As System.Collections.Generic.List(Of ClassOrgInfo) Implements InterfaceSqlCommon(Of ClassOrgInfo).GetListByFlag
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return GetAllSubListByUpOrgCode(conn, upOrgCode)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassOrgInfoManager_GetAllSubListByUpOrgCode")
        End Try
        Return Nothing
    End Function
    Public Function GetAllSubListByUpOrgCode(ByVal sqlConn As SqlConnection, ByVal upOrgCode As Integer) As System.Collections.Generic.List(Of ClassOrgInfo) Implements InterfaceSqlCommon(Of ClassOrgInfo).GetListByFlag
        Try
            Dim cmd As New SqlCommand()
            With cmd
                .CommandText = "GetAllSubOrg"
                .CommandType = CommandType.StoredProcedure
                .Connection = sqlConn
                .Parameters.AddWithValue("@orgCode", upOrgCode)
                Using r As SqlDataReader = .ExecuteReader
                    Dim list As New List(Of ClassOrgInfo)
                    While r.Read
                        Dim T As ClassOrgInfo = GetClassFromReader(r)
                        If T IsNot Nothing Then list.Add(T)
                    End While
                    Return FilterOrgList(list)
                End Using
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassOrgInfoManager_GetAllSubListByUpOrgCode")
        End Try
        Return Nothing

    End Function
    Public Function GetAllSubListByOrgNameNotUse(ByVal dbStr As String, ByVal orgName As String) As List(Of ClassOrgInfo) Implements InterfaceSqlCommon(Of ClassOrgInfo).GetListByFlag
        Return Nothing
    End Function
    Public Function GetAllSubListByOrgNameNotUse(ByVal sqlConn As SqlConnection, ByVal orgName As String) As List(Of ClassOrgInfo) Implements InterfaceSqlCommon(Of ClassOrgInfo).GetListByFlag
        Return Nothing
    End Function
    ''' <summary>
    ''' Opens a connection and returns the filtered result of GetAllSubOrgByOrgName for the name and
    ''' centersn.
    ''' </summary>
    Public Function GetAllSubListByOrgName(ByVal dbStr As String, ByVal orgName As String, ByVal centersn As Integer) As System.Collections.Generic.List(Of ClassOrgInfo)
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return GetAllSubListByOrgName(conn, orgName, centersn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassOrgInfoManager_GetAllSubListByOrgName")
        End Try
        Return Nothing
    End Function
    Public Function GetAllSubListByOrgName(ByVal sqlConn As SqlConnection, ByVal orgName As String, ByVal centersn As Integer) As System.Collections.Generic.List(Of ClassOrgInfo)
        Try
            Dim cmd As New SqlCommand()
            With cmd
                .CommandText = "GetAllSubOrgByOrgName"
                .CommandType = CommandType.StoredProcedure
                .Connection = sqlConn
                .Parameters.AddWithValue("@orgName", orgName)
                .Parameters.AddWithValue("@centersn", centersn)
                Using r As SqlDataReader = .ExecuteReader
                    Dim list As New List(Of ClassOrgInfo)
                    While r.Read
                        Dim T As ClassOrgInfo = GetClassFromReader(r)
                        If T IsNot Nothing Then list.Add(T)
                    End While
                    Return FilterOrgList(list)
                End Using
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassOrgInfoManager_GetAllSubListByOrgName")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Sorts orgList in place, so the caller's list is reordered, then returns a new list holding
    ''' one entry per orgCode; Nothing comes back as Nothing and an empty list comes back as the
    ''' same instance.
    ''' </summary>
    Public Function FilterOrgList(ByVal orgList As List(Of ClassOrgInfo)) As List(Of ClassOrgInfo)
        If orgList Is Nothing Then Return orgList
        ' Sorting puts equal codes next to each other, which the loop below relies on because it
        ' only compares each entry with the last kept code.
        orgList.Sort(Function(a, b) a.orgCode.CompareTo(b.orgCode))
        ' Starts at index 1 because element 0 is always kept before the loop runs.
        Dim i As Integer = 1
        If orgList.Count > 0 Then
            Dim newlist As List(Of ClassOrgInfo) = New List(Of ClassOrgInfo)
            ' code holds the last kept orgCode; e.g. codes [7,3,7,5] sort to [3,5,7,7] and the
            ' loop keeps 3, 5 and the first 7, giving [3,5,7].
            Dim code As Integer = orgList(0).orgCode
            newlist.Add(orgList(0))
            While i < orgList.Count
                ' List.Sort is not stable, so when two entries share a code, which one ends up
                ' first and survives is not determined by the input order.
                If code <> orgList(i).orgCode Then
                    newlist.Add(orgList(i))
                    code = orgList(i).orgCode
                End If
                i = i + 1
            End While
            Return newlist
        Else
            Return orgList
        End If
    End Function
    ''' <summary>
    ''' Opens a connection and returns the value the insertOrgInfo procedure reports, or -1 on
    ''' failure.
    ''' </summary>
    Public Function Insert(ByVal dbStr As String, ByVal t As ClassOrgInfo) As Integer Implements InterfaceSqlCommon(Of ClassOrgInfo).Insert
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return Insert(conn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassOrgInfoManager_")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Sends the trimmed text fields plus upOrgCode and centersn; t.orgCode is not sent to the
    ''' procedure.
    ''' </summary>
    Public Function Insert(ByVal sqlConn As SqlConnection, ByVal t As ClassOrgInfo) As Integer Implements InterfaceSqlCommon(Of ClassOrgInfo).Insert
        Try
            Dim cmd As New SqlCommand()
            With cmd
                .CommandText = "insertOrgInfo"
                .CommandType = CommandType.StoredProcedure
                .Connection = sqlConn
                ' VB's Trim returns an empty string for Nothing, so a missing text field goes to
                ' the procedure as "" rather than as a null.
                .Parameters.AddWithValue("@contactMan", Trim(t.contactMan))
                .Parameters.AddWithValue("@orgName", Trim(t.orgName))
                .Parameters.AddWithValue("@phone", Trim(t.phone))
                .Parameters.AddWithValue("@upOrgCode", t.upOrgCode)
                .Parameters.AddWithValue("@centersn", t.centersn)

                ' A ReturnValue parameter receives the procedure's RETURN status rather than any
                ' result set; its name does not have to match anything in the procedure.
                .Parameters.Add("@output", SqlDbType.Int)
                .Parameters("@output").Direction = ParameterDirection.ReturnValue
                .ExecuteNonQuery()
                ' The return value is only filled in after ExecuteNonQuery completes, and it is
                ' converted from Object to the Integer result here.
                Return .Parameters("@output").Value
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassOrgInfoManager_Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Opens a connection and returns the affected row count from the SqlConnection overload, or -1
    ''' on failure.
    ''' </summary>
    Public Function Update(ByVal dbStr As String, ByVal t As ClassOrgInfo) As Integer Implements InterfaceSqlCommon(Of ClassOrgInfo).Update
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return Update(conn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassOrgInfoManager_Update")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Overwrites every editable column of the row whose orgCode equals t.orgCode; the code itself
    ''' is used only in the WHERE clause, so it cannot be changed this way.
    ''' </summary>
    Public Function Update(ByVal sqlConn As SqlConnection, ByVal t As ClassOrgInfo) As Integer Implements InterfaceSqlCommon(Of ClassOrgInfo).Update
        Try
            With t
                Dim str As String = _
                    "UPDATE  orgInfo  SET " & _
                    "orgName =@orgName, " & _
                    "contactMan =@contactMan, " & _
                    "phone =@phone, " & _
                    "upOrgCode =@upOrgCode" & _
                    ",centersn=@centersn" & _
                    " where orgcode=@orgCode"
                ' All values are bound as parameters, with the text fields trimmed the same way
                ' Insert trims them.
                Dim cmd As New SqlCommand(str, sqlConn)
                cmd.Parameters.AddWithValue("@orgName", Trim(.orgName))
                cmd.Parameters.AddWithValue("@contactMan", Trim(.contactMan))
                cmd.Parameters.AddWithValue("@phone", Trim(.phone))
                cmd.Parameters.AddWithValue("@upOrgCode", .upOrgCode)
                cmd.Parameters.AddWithValue("@centersn", .centersn)
                cmd.Parameters.AddWithValue("@orgCode", .orgCode)
                ' Returns the rows affected: 0 when no row has this orgCode, so callers can detect
                ' a missing record separately from the -1 failure value.
                Return cmd.ExecuteNonQuery()
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassOrgInfoManager_Update")
        End Try
        Return -1
    End Function

End Class
