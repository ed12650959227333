' Reads and writes group records in the tempGroupinfo table and, through the tempGrouping link
' table, lists groups for a center and vehicles for a group. Each operation comes as a pair: the
' overload taking a connection string opens and disposes its own connection, then calls the
' overload taking an open SqlConnection, which does the actual SQL work. Rows are turned into
' ClassGroup objects by GetClassFromReader, which every group query uses. Errors are logged and
' never thrown: write methods return -1, and read methods return Nothing.
Imports System.Data.SqlClient

Public Class ClassTempGroupManager
    Implements InterfaceSqlCommon(Of ClassGroup)

#Region "----------1,根本的增删改查 按流水号------"
    ''' <summary>
    ''' The inner overload catches its own errors, so this outer catch mostly sees failures to
    ''' create or open the connection. Both paths report a failure as -1.
    ''' </summary>
    Public Function Delete(ByVal dbStr As String, ByVal t As ClassGroup) As Integer Implements InterfaceSqlCommon(Of ClassGroup).Delete
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return Me.Delete(sqlConn, t) '调用下面的同名单元
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTempGroupManager_ Delete")
        End Try
        Return -1
    End Function

    '删除分组 此处是根据流水号删除 考虑一个组下有车辆的情况 这里只删除组
    Public Function Delete(ByVal sqlConn As SqlConnection, ByVal t As ClassGroup) As Integer Implements InterfaceSqlCommon(Of ClassGroup).Delete
        ' The groupID is joined straight into the SQL text as a number. The result is the affected
        ' row count from SqlExecuteNonQuery, so an unknown groupID gives 0 rather than -1.
        Try
            Dim sql As String = "delete from tempGroupinfo where groupID=" & t.groupID
            Return SqlExecuteNonQuery(sqlConn, sql)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTempGroupManager_ Delete")
        End Try
        Return -1
    End Function
#End Region

#Region "----------1-2.增删改查 按组编号------"
    ''' <summary>
    ''' This implements DeleteByFlag but passes an integer group ID to DeleteByGroupID. That runs
    ''' the same delete as Delete(sqlConn, t), just without needing a ClassGroup object.
    ''' </summary>
    Public Function DeleteByFlag(ByVal dbStr As String, ByVal GroupID As Integer) As Integer Implements InterfaceSqlCommon(Of ClassGroup).DeleteByFlag
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return Me.DeleteByGroupID(sqlConn, GroupID)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTempGroupManager_ DeleteByGroupID")
        End Try
        Return -1
    End Function

    Public Function DeleteByGroupID(ByVal sqlConn As SqlConnection, ByVal GroupID As Integer) As Integer Implements InterfaceSqlCommon(Of ClassGroup).DeleteByFlag

        Try
            ' This deletes only from tempGroupinfo. Any rows in tempGrouping that point at this
            ' groupID are left as they are.
            Dim sql As String = "delete from tempGroupinfo where groupID=" & GroupID
            Return SqlExecuteNonQuery(sqlConn, sql)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTempGroupManager_ DeleteByGroupID")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Returns Nothing both when the connection fails and when no row matches, so the caller cannot
    ''' tell these two cases apart.
    ''' </summary>
    Public Function GetClassByGroupId(ByVal dbStr As String, ByVal groupID As Integer) As ClassGroup Implements InterfaceSqlCommon(Of ClassGroup).GetClassByFlag
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return Me.GetClassByGroupId(sqlConn, groupID)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTempGroupManager_ GetClassByGroupId")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns Nothing for any input. Lookups by key are done through GetClassByGroupId instead.
    ''' </summary>
    Public Function GetClassByFlag(ByVal dbStr As String, ByVal flag As String) As ClassGroup Implements InterfaceSqlCommon(Of ClassGroup).GetClassByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' Gives back at most one group. If the query returns rows, the first one is mapped and
    ''' returned at once.
    ''' </summary>
    Public Function GetClassByGroupId(ByVal sqlConn As SqlConnection, ByVal groupID As Integer) As ClassGroup Implements InterfaceSqlCommon(Of ClassGroup).GetClassByFlag
        Try
            Dim sql As String = "select * from tempGroupinfo where groupID=" & groupID
            Using r As SqlDataReader = SqlGetReader(sqlConn, sql, "ClassTempGroupManager_ GetClassByGroupId")
                ' The Return inside the loop leaves on the first row; the Using block still
                ' disposes the reader. With no rows, the loop body never runs and the method falls
                ' through to Return Nothing.
                While r.Read
                    Return GetClassFromReader(r) '调用下面的同名单元
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTempGroupManager_ GetClassByGroupId")
        End Try
        Return Nothing
    End Function

    Public Function GetClassByFlag(ByVal sqlConn As SqlConnection, ByVal flag As String) As ClassGroup Implements InterfaceSqlCommon(Of ClassGroup).GetClassByFlag
        Return Nothing
    End Function

#End Region


#Region "----------2,根本的抽取数据，来自 Datareader------"
    ''' <summary>
    ''' Maps the current reader row by column name, so it works for any query whose result includes
    ''' these nine tempGroupinfo columns. That includes the join in GetListByCentersn, which selects
    ''' tempGroupinfo.*.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As SqlDataReader) As ClassGroup Implements InterfaceSqlCommon(Of ClassGroup).GetClassFromReader
        ' Any failure while reading or assigning a column is logged and turns the row into
        ' Nothing. List callers check for Nothing and skip that row instead of stopping.
        Try
            Dim tt As New ClassGroup
            With tt
                .belongto = r("belongto")
                .Centersn = r("Centersn")
                .CreateDate = r("CreateDate")
                .GroupAddress = r("GroupAddress")
                .groupID = r("groupID")
                .GroupManager = r("GroupManager")
                .GroupName = r("GroupName")
                .GroupPhone = r("GroupPhone")
                .IsShare = r("IsShare")

            End With
            Return tt
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTempGroupManager_ GetClassFromReader")
            Return Nothing
        End Try
    End Function
#End Region

#Region "----------3,get List------"

    Public Function GetListByCentersn(ByVal dbStr As String, ByVal Centersn As Integer) As List(Of ClassGroup) Implements InterfaceSqlCommon(Of ClassGroup).GetListByFlag
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return Me.GetListByCentersn(sqlConn, Centersn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTempGroupManager_ GetListByCentersn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Selects groups through tempGrouping, filtered on the center serial stored in the link rows,
    ''' not on tempGroupinfo.Centersn.
    ''' </summary>
    Public Function GetListByCentersn(ByVal sqlConn As SqlConnection, ByVal Centersn As Integer) As List(Of ClassGroup) Implements InterfaceSqlCommon(Of ClassGroup).GetListByFlag

        Try
            Dim sql As String
            ' DISTINCT folds the many link rows a group can have into one. For example, a group
            ' linked to three vehicles of center 5 appears once, not three times.
            sql = "SELECT distinct    tempGroupinfo.*  FROM tempGroupinfo INNER JOIN  tempGrouping ON tempGroupinfo.groupID = tempGrouping.groupID  where tempGrouping.Centersn = " & Centersn
            Dim t As New List(Of ClassGroup)
            Dim tt As ClassGroup

            ' The reader is read to the end before the connection closes. So the returned list is
            ' still usable after the outer overload disposes its connection.
            Using r As SqlDataReader = SqlGetReader(sqlConn, sql, "ClassTempGroupManager_ GetListByCentersn")
                While r.Read
                    tt = GetClassFromReader(r) '调用上面的同名单元
                    If tt IsNot Nothing Then
                        t.Add(tt)
                    End If
                End While
            End Using
            ' When no group matches, the result is an empty list; Nothing is returned only after
            ' an exception.
            Return t
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTempGroupManager_ GetListByCentersn")
        End Try

        Return Nothing
    End Function


    'modified
    Public Function GetVehicleListByGroupID(ByVal dbStr As String, ByVal groupID As Integer) As List(Of ClassVehicleInfo)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return Me.GetVehicleListByGroupID(sqlConn, groupID)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTempGroupManager_ GetVehicleListByGroupID")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Lists the vehicles linked to one group. It is not part of the interface, so it is reached
    ''' only by direct calls.
    ''' </summary>
    Public Function GetVehicleListByGroupID(ByVal sqlConn As SqlConnection, ByVal groupID As Integer) As List(Of ClassVehicleInfo) 'modified

        Try
            Dim sql As String
            ' Each row joins one tempGrouping link to its Vehicle row and its tempGroupinfo row.
            ' The result has one row per linked vehicle, with the group's columns repeated on
            ' each.
            sql = "SELECT     Vehicle.*,tempGroupinfo.*  FROM         tempGrouping INNER JOIN  Vehicle ON tempGrouping.VehicleSN = Vehicle.VehicleSN INNER JOIN  tempGroupinfo ON tempGrouping.GroupID = tempGroupinfo.GroupID  WHERE tempGrouping.GroupID = " & groupID

            Dim t As New List(Of ClassVehicleInfo)
            Dim tt As ClassVehicleInfo

            Using r As SqlDataReader = SqlGetReader(sqlConn, sql, "ClassTempGroupManager_ GetVehicleListByGroupID")
                While r.Read
                    ' Mapping is handed to ClassVehicleInfoManager, passing True. Rows it returns
                    ' as Nothing are left out of the list.
                    tt = ClassVehicleInfoManager.GetVehicleInfoFromReader(r, True)
                    If tt IsNot Nothing Then
                        t.Add(tt)
                    End If
                End While
            End Using

            ' A group with no linked vehicles gives an empty list rather than Nothing.
            Return t
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTempGroupManager_ GetVehicleListByGroupID")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Both GetListByFlag overloads return Nothing whatever flag is passed.
    ''' </summary>
    Public Function GetListByFlag(ByVal dbStr As String, ByVal flag As String) As List(Of ClassGroup) Implements InterfaceSqlCommon(Of ClassGroup).GetListByFlag
        Return Nothing
    End Function

    Public Function GetListByFlag(ByVal sqlConn As SqlConnection, ByVal flag As String) As List(Of ClassGroup) Implements InterfaceSqlCommon(Of ClassGroup).GetListByFlag
        Return Nothing
    End Function

#End Region

#Region "-----8,根据GroupName 获取List--不用------"
    '根据groupName  取得属于一个中心下所有的分组记录  IsShare无用
    Public Function GetListByCentersnGroupName(ByVal dbStr As String, ByVal groupName As String, ByVal centersn As Integer) As List(Of ClassGroup)
        ' The Try block is empty, so this overload always returns Nothing and never reads
        ' groupName or centersn.
        Try
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetListByCentersnGroupName")
        End Try
        Return Nothing
    End Function

    Public Function GetListByCentersnGroupName(ByVal sqlConn As SqlConnection, ByVal flag As String) As List(Of ClassGroup)
        Return Nothing
    End Function

#End Region

#Region "----------4,增删改查 根本------"
    Public Function Insert(ByVal dbStr As String, ByVal t As ClassGroup) As Integer Implements InterfaceSqlCommon(Of ClassGroup).Insert
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return Me.Insert(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTempGroupManager_ Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Insert goes through the tempGroupinfoInsert stored procedure, while Update builds its SQL
    ''' text here. Unlike Update, the caller's CreateDate and untrimmed text values are sent as
    ''' given.
    ''' </summary>
    Public Function Insert(ByVal sqlConn As SqlConnection, ByVal t As ClassGroup) As Integer Implements InterfaceSqlCommon(Of ClassGroup).Insert

        Try
            With t
                Using sqlCmd As New SqlCommand("tempGroupinfoInsert", sqlConn)
                    With sqlCmd
                        .CommandType = CommandType.StoredProcedure
                        .Parameters.AddWithValue("@CenterSN", t.Centersn)
                        .Parameters.AddWithValue("@GroupName", t.GroupName)
                        .Parameters.AddWithValue("@GroupManager", t.GroupManager)
                        .Parameters.AddWithValue("@GroupAddress", t.GroupAddress)
                        .Parameters.AddWithValue("@GroupPhone", t.GroupPhone)
                        .Parameters.AddWithValue("@belongto", t.belongto)
                        .Parameters.AddWithValue("@isShare", t.IsShare)
                        .Parameters.AddWithValue("@createDate", t.CreateDate)
                        ' This parameter is marked ReturnValue, so after execution it holds the
                        ' value from the procedure's RETURN statement, not a row count from
                        ' ExecuteNonQuery.
                        .Parameters.Add("@rowCOunt", SqlDbType.Int)
                        .Parameters("@rowCOunt").Direction = ParameterDirection.ReturnValue
                        .ExecuteNonQuery()
                        ' The procedure's return value is handed back as the method result,
                        ' converted to Integer. What it means is set by the procedure.
                        Return .Parameters("@rowCOunt").Value
                    End With
                End Using
            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTempGroupManager_ Insert")
        End Try

        ' Reached only after an exception, so -1 marks a failed insert.
        Return -1
    End Function


    Public Function Update(ByVal dbStr As String, ByVal t As ClassGroup) As Integer Implements InterfaceSqlCommon(Of ClassGroup).Update
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return Me.Update(sqlConn, t) '调用下面的同名单元
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTempGroupManager_ Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' The row is chosen by t.groupID. The result is the ExecuteNonQuery row count: 1 for an
    ''' existing group, 0 when the groupID is not in the table.
    ''' </summary>
    Public Function Update(ByVal sqlConn As SqlConnection, ByVal t As ClassGroup) As Integer Implements InterfaceSqlCommon(Of ClassGroup).Update
        Try
            With t
                ' Only the four text columns go in as parameters, trimmed first; Insert sends them
                ' untrimmed. createDate is always set to Now, passed as a parameter, so
                ' t.CreateDate is never written here.
                Dim sql As String = "UPDATE    tempGroupinfo  SET CenterSN =" & .Centersn & ", GroupName =@GroupName, GroupManager =@GroupManager, GroupAddress =@GroupAddress, GroupPhone =@GroupPhone, belongto =" & .belongto & ", isShare ='" & .IsShare & "', createDate =@createDate where groupID=" & .groupID '注意顺序
                Using sqlCmd As New SqlCommand(sql, sqlConn)
                    sqlCmd.Parameters.AddWithValue("@GroupName", Trim(.GroupName))
                    sqlCmd.Parameters.AddWithValue("@GroupManager", Trim(.GroupManager))
                    sqlCmd.Parameters.AddWithValue("@GroupAddress", Trim(.GroupAddress))
                    sqlCmd.Parameters.AddWithValue("@GroupPhone", Trim(.GroupPhone))
                    sqlCmd.Parameters.AddWithValue("@createDate", Now)
                    ' The parameter names added here must match the @ placeholders written in the
                    ' SQL text above.
                    Return sqlCmd.ExecuteNonQuery()
                End Using
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTempGroupManager_ Update")
        End Try
        Return -1
    End Function

#End Region


End Class
