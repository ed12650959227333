' Reads, inserts, updates and deletes rows of the _grouping table, and turns each row read into a
' ClassGrouping through GetGroupingFromReader. Most operations come as a pair of overloads. The
' one taking a connection string opens and disposes its own SqlConnection and delegates to the one
' taking an open connection. That one builds the SQL from integer arguments and runs it through
' ModuleSql. Each database method catches and logs its own exceptions, so failures come back as
' Nothing from reads and -1 from writes rather than as exceptions.
Imports System.Data.SqlClient
Public Class ClassGroupingManager
    ''' <summary>
    ''' Matches on GroupID and VehicleSN only, so an entry with the same pair under another center
    ''' or auto-receive value still counts as contained. A Nothing list is not checked and throws;
    ''' And evaluates both comparisons every time.
    ''' </summary>
    Function IsGroupingListContainsGing(ByVal gList As List(Of ClassGrouping), ByVal g As ClassGrouping) As Boolean
        For Each t As ClassGrouping In gList
            If t.GroupID = g.GroupID And t.VehicleSN = g.VehicleSN Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Reads every grouping row of one center over a connection the caller has already opened; this
    ''' query has no connection-string overload.
    ''' </summary>
    Function GetGroupingListByCsn(ByVal centersn As Integer, ByVal sqlConn As SqlClient.SqlConnection) As List(Of WindowsControlLibrary.ClassGrouping)
        Try
            Dim str As String = "select * from _grouping where centersn=" & centersn
            Dim list As New List(Of ClassGrouping)
            ' The reader is disposed when the Using block ends, and the list built inside it
            ' remains usable afterwards.
            Using readert = ModuleSql.SqlGetReader(sqlConn, str, "GetGroupingListByCsn")
                Dim grouping As ClassGrouping = Nothing
                Do While readert.Read
                    ' A row that GetGroupingFromReader cannot convert comes back as Nothing and is
                    ' skipped, and the remaining rows are still read.
                    grouping = GetGroupingFromReader(readert)
                    If grouping IsNot Nothing Then list.Add(grouping)
                Loop
            End Using
            ' Unlike the other list readers, which return an empty list when nothing matches, this
            ' one returns Nothing for zero rows. Here Nothing therefore means either no rows or a
            ' logged failure.
            If list.Count > 0 Then Return list Else Return Nothing
        Catch ex As System.Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetGroupingListByCsn")
        End Try
        Return Nothing
    End Function
    Public Function InsertGrouping(ByVal vsn As Integer, ByVal centerSn As Integer, ByVal groupid As Integer, ByVal sqlConn As SqlClient.SqlConnection) As Integer
        Try
            ' A negative group id skips the insert and returns -1 without touching the database;
            ' zero is accepted.
            If groupid >= 0 Then
                ' AutoReceive is always inserted as 'true', because neither overload takes a value
                ' for it.
                Dim SqlStr As String = ("INSERT INTO _Grouping" &
                                        "   (GroupID, VehicleSN, AutoReceive, CenterSN)" &
                                        " VALUES (" & groupid & "," & vsn & ",'true', " & centerSn & ")")

                ' The result of ModuleSql.SqlExecuteNonQuery is passed through unchanged.
                Return (ModuleSql.SqlExecuteNonQuery(sqlConn, SqlStr))
            End If
        Catch ex As System.Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertGrouping")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Opens its own connection and disposes of it on return. If opening throws, the exception is
    ''' logged and -1 is returned, as in the other overload.
    ''' </summary>
    Public Function InsertGrouping(ByVal vsn As Integer, ByVal centerSn As Integer, ByVal groupid As Integer, ByVal dbStr As String) As Integer
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return InsertGrouping(vsn, centerSn, groupid, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertGrouping")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Moves one vehicle from group oGid to group nGid within one center. Because the WHERE clause
    ''' includes the old group id, the vehicle's rows in other groups are left alone.
    ''' </summary>
    Public Function UpdateGrouping(ByVal vsn As Integer, ByVal centerSn As Integer, ByVal oGid As Integer, ByVal nGid As Integer, ByVal sqlConn As SqlClient.SqlConnection) As Integer
        Try
            ' Only the new id is range-checked: a negative nGid returns -1 with no query, while
            ' any oGid is accepted and may simply match no row.
            If nGid >= 0 Then
                Dim SqlStr As String = "UPDATE  _Grouping SET  GroupID = " & nGid & " WHERE VehicleSN = " & vsn & " AND CenterSN = " & centerSn & " and groupid=" & oGid
                Return ModuleSql.SqlExecuteNonQuery(sqlConn, SqlStr)
            End If
        Catch ex As System.Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateGrouping")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Opens and disposes its own connection. The inner overload catches its own errors, so this
    ''' Catch mostly sees failures while creating or opening the connection.
    ''' </summary>
    Public Function UpdateGrouping(ByVal vsn As Integer, ByVal centerSn As Integer, ByVal oGid As Integer, ByVal nGid As Integer, ByVal dbStr As String) As Integer
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return UpdateGrouping(vsn, centerSn, oGid, nGid, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateGrouping")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' The connection stays open until the inner overload has finished reading every row, and is
    ''' disposed as the Return leaves the Using block.
    ''' </summary>
    Function GetGroupingListByVehicleSN(ByVal vehiclesn As Integer, ByVal dbStr As String) As List(Of WindowsControlLibrary.ClassGrouping)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetGroupingListByVehicleSN(vehiclesn, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetGroupingListByVehicleSN")
        End Try
        Return Nothing
    End Function

    Function GetGroupingListByVehicleSN(ByVal vehiclesn As Integer, ByVal sqlConn As SqlClient.SqlConnection) As List(Of WindowsControlLibrary.ClassGrouping)
        Try
            ' Returns rows from every center. When no row matches, the result is an empty list,
            ' not Nothing.
            Dim str As String = "select  * from _grouping WHERE VehicleSN = " & vehiclesn
            Using readert = ModuleSql.SqlGetReader(sqlConn, str, "GetGroupingListByVehicleSN")
                Dim list As New List(Of ClassGrouping)
                Dim grouping As ClassGrouping = Nothing
                Do While readert.Read
                    grouping = GetGroupingFromReader(readert)
                    If grouping IsNot Nothing Then list.Add(grouping)
                Loop
                ' Returning inside the Using still disposes the reader first. The ClassGrouping
                ' objects already hold their own copies of the column values.
                Return list
            End Using
        Catch ex As System.Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetGroupingListByVehicleSN")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' The connection is disposed once the inner overload returns its single result.
    ''' </summary>
    Function GetGroupingByVehicleSNGroupid(ByVal vehiclesn As Integer, ByVal groupid As Integer, ByVal dbStr As String) As ClassGrouping
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetGroupingByVehicleSNGroupid(vehiclesn, groupid, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetGroupingByVehicleSNGroupid")
        End Try
        Return Nothing
    End Function
    Function GetGroupingByVehicleSNGroupid(ByVal vehiclesn As Integer, ByVal groupid As Integer, ByVal sqlConn As SqlClient.SqlConnection) As ClassGrouping
        Try
            ' Filters on vehicle and group but not on center, so matching rows from several
            ' centers are possible.
            Dim str As String = "select  * from _grouping WHERE VehicleSN = " & vehiclesn & " AND groupid = " & groupid
            Using readert = ModuleSql.SqlGetReader(sqlConn, str, "GetGroupingByVehicleSNGroupid")
                ' The loop body returns on the first row, so it works like an If. With several
                ' matching rows, which one comes back depends on the unordered query. If that row
                ' fails conversion, Nothing is returned and the next row is not tried.
                Do While readert.Read
                    Return GetGroupingFromReader(readert)
                Loop
            End Using
        Catch ex As System.Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetGroupingByVehicleSNGroupid")
        End Try
        ' Reached when no row matches or when an error has been logged.
        Return Nothing
    End Function
    Function GetGroupingByVehicleSNCenterSN(ByVal vehiclesn As Integer, ByVal centerSn As Integer, ByVal dbStr As String) As ClassGrouping
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetGroupingByVehicleSNCenterSN(vehiclesn, centerSn, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetGroupingByVehicleSNCenterSN")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Same first-row-only pattern as GetGroupingByVehicleSNGroupid, but filtered on center instead
    ''' of group.
    ''' </summary>
    Function GetGroupingByVehicleSNCenterSN(ByVal vehiclesn As Integer, ByVal centerSn As Integer, ByVal sqlConn As SqlClient.SqlConnection) As ClassGrouping
        Try
            Dim str As String = "select  * from _grouping WHERE VehicleSN = " & vehiclesn & " AND CenterSN = " & centerSn
            Using readert = ModuleSql.SqlGetReader(sqlConn, str, "GetGroupingByVehicleSNCenterSN")
                Do While readert.Read
                    Return GetGroupingFromReader(readert)
                Loop
            End Using
        Catch ex As System.Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetGroupingByVehicleSNCenterSN")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Opens its own connection and passes the arguments in the same order to the connection
    ''' overload.
    ''' </summary>
    Function DeleteGroupingByVsnGid(ByVal vsn As Integer, ByVal gid As Integer, ByVal dbstr As String) As Integer
        Try
            Using sqlConn As New SqlConnection(dbstr)
                sqlConn.Open()
                Return DeleteGroupingByVsnGid(vsn, gid, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteGroupingByVsnGid")
        End Try
        Return -1
    End Function

    Function DeleteGroupingByVsnGid(ByVal vsn As Integer, ByVal gid As Integer, ByVal sqlConn As SqlClient.SqlConnection) As Integer
        Try
            ' Deletes the vehicle's rows in this group across every center.
            Dim str As String = "DELETE FROM _Grouping WHERE (GroupID = " & gid & ") AND (VehicleSN = " & vsn & ") "
            Return ModuleSql.SqlExecuteNonQuery(sqlConn, str)
        Catch ex As System.Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteGroupingByVsnGid")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Arguments come center serial first and group id second, the opposite of the order in the
    ''' method name. Swapping them deletes the rows whose GroupID and CenterSN equal the swapped
    ''' values.
    ''' </summary>
    Function DeleteGroupingByGidCsn(ByVal csn As Integer, ByVal gid As Integer, ByVal dbstr As String) As Integer
        Try
            Using sqlConn As New SqlConnection(dbstr)
                sqlConn.Open()
                Return DeleteGroupingByGidCsn(csn, gid, sqlConn)
            End Using
        Catch ex As System.Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteGroupingByGidCsn")
        End Try
        Return -1
    End Function

    Function DeleteGroupingByGidCsn(ByVal csn As Integer, ByVal gid As Integer, ByVal sqlConn As SqlClient.SqlConnection) As Integer
        Try
            ' Removes the whole group from one center, for every vehicle in it.
            Dim str As String = "DELETE FROM _Grouping WHERE (GroupID = " & gid & ") AND (CenterSN = " & csn & ")"
            Return ModuleSql.SqlExecuteNonQuery(sqlConn, str)
        Catch ex As System.Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteGroupingByGidCsn")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Opens its own connection and delegates to the connection overload.
    ''' </summary>
    Function DeleteGroupingByCsn(ByVal csn As Integer, ByVal dbstr As String) As Integer
        Try
            Using sqlConn As New SqlConnection(dbstr)
                sqlConn.Open()
                Return DeleteGroupingByCsn(csn, sqlConn)
            End Using
        Catch ex As System.Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteGroupingByCsn")
        End Try
        Return -1
    End Function

    Function DeleteGroupingByCsn(ByVal csn As Integer, ByVal sqlConn As SqlClient.SqlConnection) As Integer
        Try
            ' Deletes every grouping row of the center, whatever its vehicle or group.
            Dim str As String = "DELETE FROM _Grouping WHERE (CenterSN = " & csn & ")"
            Return ModuleSql.SqlExecuteNonQuery(sqlConn, str)
        Catch ex As System.Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteGroupingByCsn")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Arguments come vehicle, center, group, while the method name lists the group before the
    ''' center.
    ''' </summary>
    Function DeleteGroupingByVsnGidCsn(ByVal vsn As Integer, ByVal csn As Integer, ByVal gid As Integer, ByVal dbstr As String) As Integer
        Try
            Using sqlConn As New SqlConnection(dbstr)
                sqlConn.Open()
                Return DeleteGroupingByVsnGidCsn(vsn, csn, gid, sqlConn)
            End Using
        Catch ex As System.Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteGroupingByVsnGidCsn")
        End Try
        Return -1
    End Function

    Function DeleteGroupingByVsnGidCsn(ByVal vsn As Integer, ByVal csn As Integer, ByVal gid As Integer, ByVal sqlConn As SqlClient.SqlConnection) As Integer
        Try
            ' All three keys must match, so at most the rows for this exact vehicle, group and
            ' center are removed.
            Dim str As String = "DELETE FROM _Grouping WHERE (GroupID = " & gid & ") AND (VehicleSN = " & vsn & ") AND (CenterSN = " & csn & ")"
            Return ModuleSql.SqlExecuteNonQuery(sqlConn, str)
        Catch ex As System.Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteGroupingByVsnGidCsn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Opens its own connection and returns the inner overload's list, or Nothing if opening fails.
    ''' </summary>
    Function GetGroupingByGroupID(ByVal groupID As Integer, ByVal dbStr As String) As List(Of ClassGrouping)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetGroupingByGroupID(groupID, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetGroupingByGroupID")
        End Try
        Return Nothing
    End Function
    Function GetGroupingByGroupID(ByVal groupID As Integer, ByVal sqlConn As SqlClient.SqlConnection) As List(Of ClassGrouping)
        Try
            ' Searches every center. When no row matches, the result is an empty list, not
            ' Nothing.
            Dim str As String = "select  * from _grouping WHERE groupID = " & groupID
            Using readert = ModuleSql.SqlGetReader(sqlConn, str, "GetGroupingByGroupID")
                Dim list As New List(Of ClassGrouping)
                Dim grouping As ClassGrouping = Nothing
                Do While readert.Read
                    grouping = GetGroupingFromReader(readert)
                    If grouping IsNot Nothing Then list.Add(grouping)
                Loop
                Return list
            End Using
        Catch ex As System.Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetGroupingByGroupID")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Opens its own connection and returns the inner overload's list, or Nothing if opening fails.
    ''' </summary>
    Function GetGroupingByGroupIDCenterSN(ByVal groupID As Integer, ByVal centerSn As Integer, ByVal dbStr As String) As List(Of ClassGrouping)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetGroupingByGroupIDCenterSN(groupID, centerSn, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetGroupingByGroupIDCenterSN")
        End Try
        Return Nothing
    End Function
    Function GetGroupingByGroupIDCenterSN(ByVal groupID As Integer, ByVal centerSn As Integer, ByVal sqlConn As SqlClient.SqlConnection) As List(Of ClassGrouping)
        Try
            Dim str As String = "select  * from _grouping WHERE groupID = " & groupID & " AND CenterSN = " & centerSn
            ' The list is created outside the reader block and returned from inside it. Zero rows
            ' give an empty list, while Nothing means an error was logged.
            Dim list As New List(Of ClassGrouping)
            Using readert = ModuleSql.SqlGetReader(sqlConn, str, "GetGroupingByGroupidCenterSN")
                Dim grouping As ClassGrouping = Nothing
                Do While readert.Read
                    grouping = GetGroupingFromReader(readert)
                    If grouping IsNot Nothing Then list.Add(grouping)
                Loop
                Return list
            End Using
        Catch ex As System.Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetGroupingByGroupIDCenterSN")
        End Try
        Return Nothing
    End Function
    Function GetGroupingFromReader(ByVal r As SqlDataReader) As ClassGrouping
        Try
            Dim vRt As New ClassGrouping
            With vRt
                ' Columns are read by name and converted implicitly to the property types. A
                ' missing column or a DBNull value throws, is logged, and makes this return
                ' Nothing; the list readers skip such rows and the single-row readers return that
                ' Nothing.
                .AutoReceive = r.Item("AutoReceive")
                .CenterSN = r.Item("CenterSN")
                .GroupID = r.Item("GroupID")
                .VehicleSN = r.Item("VehicleSN")
            End With
            Return vRt
        Catch ex As System.Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetGroupingFromReader")
        End Try
        Return Nothing
    End Function
End Class
