' Reads and writes rows of the tempGrouping table as ClassGrouping objects, and also lists the
' Vehicle rows that belong to a temp group. Almost every operation is a pair: an overload taking a
' connection string opens its own connection, forwards to the overload taking an open
' SqlConnection, and disposes the connection when that call returns. The connection overload
' builds the SQL and runs it, either directly or through ModuleSql. Every failure is logged with
' My.Application.Log and turned into a sentinel, -1 for writes and Nothing for reads, so callers
' must check the result rather than catch exceptions.
Imports System.Data.SqlClient
Public Class ClassTempGroupingManager
    Implements InterfaceSqlCommon(Of ClassGrouping)
    ''' <summary>
    ''' The connection is opened here and closed by the Using block even though Return leaves from
    ''' inside it. The inner overload catches its own errors, so this Catch mainly handles a bad
    ''' connection string or a failed Open. Both cases end in -1.
    ''' </summary>
    Public Function Delete(ByVal dbStr As String, ByVal t As ClassGrouping) As Integer Implements InterfaceSqlCommon(Of ClassGrouping).Delete
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return Delete(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTempGroupingManager_ Delete")
        End Try
        Return -1
    End Function
    Public Function Delete(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal t As ClassGrouping) As Integer Implements InterfaceSqlCommon(Of ClassGrouping).Delete
        Try
            ' The key is concatenated straight into the statement. If t is Nothing, reading t.sn
            ' throws, and the Catch below returns -1. The result is whatever
            ' ModuleSql.SqlExecuteNonQuery reports.
            Dim strSql As String = "delete from tempGrouping where sn=" & t.sn
            Return ModuleSql.SqlExecuteNonQuery(sqlConn, strSql)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTempGroupingManager_ Delete")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Implements the interface's DeleteByFlag by treating the argument as the sn key and
    ''' forwarding to DeleteBySn. Its log entries therefore carry the DeleteBySn label.
    ''' </summary>
    Public Function DeleteByFlag(ByVal dbStr As String, ByVal sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassGrouping).DeleteByFlag
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return DeleteBySn(sqlConn, sn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTempGroupingManager_ DeleteBySn")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Runs the same statement as Delete(sqlConn, t), but takes the key directly instead of reading
    ''' it from a ClassGrouping.
    ''' </summary>
    Public Function DeleteBySn(ByVal sqlConn As SqlClient.SqlConnection, ByVal sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassGrouping).DeleteByFlag
        Try
            Dim strSql As String = "delete from tempGrouping where sn=" & sn
            Return ModuleSql.SqlExecuteNonQuery(sqlConn, strSql)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTempGroupingManager_ DeleteBySn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Opens a connection just for this lookup. It returns Nothing both when no row matches and
    ''' when opening or querying fails, so the two cases cannot be told apart.
    ''' </summary>
    Public Function GetClassByGroupIDVehiclesn(ByVal dbStr As String, ByVal groupid As Integer, ByVal vehiclesn As Integer) As ClassGrouping
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetClassByGroupIDVehiclesn(sqlConn, groupid, vehiclesn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTempGroupingManager_ GetClassByGroupIDVehiclesn")
        End Try
        Return Nothing
    End Function
    Public Function GetClassByGroupIDVehiclesn(ByVal sqlConn As SqlClient.SqlConnection, ByVal groupid As Integer, ByVal vehiclesn As Integer) As ClassGrouping
        Try
            ' Both numbers are written into the text as integers, so only the single
            ' GroupID/VehicleSN pair is matched.
            Dim strSql As String = "SELECT * FROM tempGrouping where GroupID=" & groupid & " and VehicleSN=" & vehiclesn
            Using r As SqlDataReader = ModuleSql.SqlGetReader(sqlConn, strSql, "GetClassByGroupIDVehiclesn")
                ' Return inside the loop means at most one row is converted: the first one the
                ' reader yields. With no ORDER BY, which row comes first among several matches is
                ' up to the database. If no row matches, the loop body never runs and Nothing is
                ' returned below.
                Do While r.Read()
                    Return GetClassFromReader(r)
                Loop
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTempGroupingManager_ GetClassByGroupIDVehiclesn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Same connection handling as the other string overloads, with Nothing as the failure result.
    ''' </summary>
    Public Function GetClassByGroupIDTerminalID(ByVal dbStr As String, ByVal groupid As Integer, ByVal tid As String) As ClassGrouping

        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetClassByGroupIDTerminalID(sqlConn, groupid, tid)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTempGroupingManager_ GetClassByGroupIDTerminalID")
        End Try
        Return Nothing
    End Function

    Public Function GetClassByGroupIDTerminalID(ByVal sqlConn As SqlClient.SqlConnection, ByVal groupid As Integer, ByVal tid As String) As ClassGrouping
        Try
            ' The terminal ID lives in the Vehicle table, so tempGrouping is joined to Vehicle on
            ' VehicleSN to filter by it. Only tempGrouping columns are selected, which is what
            ' GetClassFromReader expects. The group ID is inlined as an integer, while the
            ' terminal ID goes in as a parameter.
            Dim strsql As String = "SELECT     tempGrouping.*  FROM         tempGrouping INNER JOIN  " & _
                  "Vehicle ON tempGrouping.VehicleSN = Vehicle.VehicleSN  where Vehicle.TerminalID=@tid and tempGrouping.groupid=" & groupid
            Using cmd As New SqlCommand(strsql, sqlConn)
                ' Trim removes surrounding spaces before comparing, so an input of " T01 " is
                ' matched as "T01".
                cmd.Parameters.AddWithValue("@tid", Trim(tid))
                Using r As SqlDataReader = cmd.ExecuteReader()
                    Do While r.Read()
                        ' Only the first joined row is turned into a ClassGrouping. Any further
                        ' matches are ignored.
                        Return GetClassFromReader(r)
                    Loop
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTempGroupingManager_ GetClassByGroupIDTerminalID")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Implements the string overload of the interface's GetClassByFlag by looking the row up on
    ''' its integer sn key.
    ''' </summary>
    Public Function GetClassBySn(ByVal dbStr As String, ByVal sn As Integer) As ClassGrouping Implements InterfaceSqlCommon(Of ClassGrouping).GetClassByFlag
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetClassBySn(sqlConn, sn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTempGroupingManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function


    Public Function GetClassBySn(ByVal sqlConn As SqlClient.SqlConnection, ByVal sn As Integer) As ClassGrouping Implements InterfaceSqlCommon(Of ClassGrouping).GetClassByFlag
        Try
            ' sn is the key used by Delete, DeleteBySn and Update. This lookup reads one row back
            ' by that same key.
            Dim strsql As String = "SELECT * FROM tempGrouping where sn=" & sn
            Using r As SqlDataReader = ModuleSql.SqlGetReader(sqlConn, strsql, "GetClassBySn")
                Do While r.Read()
                    Return GetClassFromReader(r)
                Loop
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTempGroupingManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns Nothing for every flag without touching the database. The sn-based overloads above
    ''' are the ones that actually query.
    ''' </summary>
    Public Function GetClassByFlag(ByVal dbStr As String, ByVal flag As String) As ClassGrouping Implements InterfaceSqlCommon(Of ClassGrouping).GetClassByFlag
        Return Nothing
    End Function
    ''' <summary>
    ''' Like the overload above, returns Nothing without running a query.
    ''' </summary>
    Public Function GetClassByFlag(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal flag As String) As ClassGrouping Implements WindowsControlLibrary.InterfaceSqlCommon(Of WindowsControlLibrary.ClassGrouping).GetClassByFlag
        Return Nothing
    End Function
    ''' <summary>
    ''' Used by every ClassGrouping query in this class, so each query must return columns named
    ''' AutoReceive, CenterSN, GroupID, sn and VehicleSN. createDate is not read. Values are
    ''' assigned through implicit conversion. A missing column or a value that cannot convert
    ''' throws, is logged, and yields Nothing, which the list methods then skip.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As SqlDataReader) As ClassGrouping Implements InterfaceSqlCommon(Of ClassGrouping).GetClassFromReader
        Try
            Dim t As New ClassGrouping
            With t
                .AutoReceive = r("AutoReceive")
                .CenterSN = r("CenterSN")
                .GroupID = r("GroupID")
                .sn = r("sn")
                .VehicleSN = r("VehicleSN")
            End With
            Return t
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTempGroupingManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Implements the interface's list lookup by treating the argument as a user name and
    ''' forwarding to GetListByUserName.
    ''' </summary>
    Public Function GetListByFlag(ByVal dbStr As String, ByVal userName As String) As System.Collections.Generic.List(Of ClassGrouping) Implements WindowsControlLibrary.InterfaceSqlCommon(Of WindowsControlLibrary.ClassGrouping).GetListByFlag
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetListByUserName(sqlConn, userName)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTempGroupingManager_ GetListByUserName")
        End Try
        Return Nothing
    End Function

    Public Function GetListByUserName(ByVal sqlConn As SqlClient.SqlConnection, ByVal userName As String) As System.Collections.Generic.List(Of ClassGrouping) Implements InterfaceSqlCommon(Of ClassGrouping).GetListByFlag
        Try
            ' Users are linked to groupings only through the CenterSN they share. The join
            ' therefore returns every tempGrouping row of the user's center, not rows tied to the
            ' user alone.
            Dim strsql As String = "SELECT     tempGrouping.*  FROM         tempGrouping INNER JOIN  " & _
                  "UserInfo ON tempGrouping.Centersn = UserInfo.Centersn  where UserInfo.UserName=@userName"
            Using cmd As New SqlCommand(strsql, sqlConn)
                ' The user name is trimmed and passed as a parameter rather than concatenated.
                cmd.Parameters.AddWithValue("@userName", Trim(userName))
                Using r As SqlDataReader = cmd.ExecuteReader()
                    ' The list is created before reading, so a user with no matching rows gets an
                    ' empty list. Nothing is returned only after an exception.
                    Dim lst As New System.Collections.Generic.List(Of ClassGrouping)
                    Do While r.Read()
                        Dim item As ClassGrouping = GetClassFromReader(r)
                        ' Rows that GetClassFromReader could not convert come back as Nothing and
                        ' are skipped. The list can therefore be shorter than the number of rows
                        ' read.
                        If item IsNot Nothing Then lst.Add(item)
                    Loop
                    Return lst
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTempGroupingManager_ GetListByUserName")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens its own connection and returns Nothing when opening or querying fails.
    ''' </summary>
    Public Function GetListByCentersn(ByVal dbStr As String, ByVal Centersn As Integer) As System.Collections.Generic.List(Of ClassGrouping) Implements WindowsControlLibrary.InterfaceSqlCommon(Of WindowsControlLibrary.ClassGrouping).GetListByFlag
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetListByCentersn(sqlConn, Centersn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTempGroupingManager_ GetListByCentersn")
        End Try
        Return Nothing
    End Function

    Public Function GetListByCentersn(ByVal sqlConn As SqlClient.SqlConnection, ByVal Centersn As Integer) As System.Collections.Generic.List(Of ClassGrouping) Implements InterfaceSqlCommon(Of ClassGrouping).GetListByFlag
        Try
            ' Filters on CenterSN directly, without the UserInfo join used by GetListByUserName.
            Dim strSql As String = "SELECT * FROM tempGrouping where Centersn=" & Centersn
            Using r As SqlDataReader = ModuleSql.SqlGetReader(sqlConn, strSql, "ClassTempGroupingManager_ GetListByCentersn")
                Dim lst As New System.Collections.Generic.List(Of ClassGrouping)
                Do While r.Read()
                    Dim item As ClassGrouping = GetClassFromReader(r)
                    If item IsNot Nothing Then lst.Add(item)
                Loop
                ' An empty list means no rows matched. Nothing, returned from the Catch, means the
                ' query failed.
                Return lst
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTempGroupingManager_ GetListByCentersn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Same open-and-forward pattern. Nothing signals failure, while an empty list signals no rows.
    ''' </summary>
    Public Function GetListByGroupID(ByVal dbStr As String, ByVal groupID As Integer) As System.Collections.Generic.List(Of ClassGrouping)
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetListByGroupID(sqlConn, groupID)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTempGroupingManager_ GetListByGroupID")
        End Try
        Return Nothing
    End Function


    Public Function GetListByGroupID(ByVal sqlConn As SqlClient.SqlConnection, ByVal groupID As Integer) As System.Collections.Generic.List(Of ClassGrouping)
        Try
            ' Unlike GetClassByGroupIDVehiclesn, this returns every row of the group, one per
            ' vehicle row stored for it.
            Dim strSql As String = "SELECT * FROM tempGrouping where groupID=" & groupID
            Using r As SqlDataReader = ModuleSql.SqlGetReader(sqlConn, strSql, "ClassTempGroupingManager_ GetListByGroupID")
                Dim lst As New System.Collections.Generic.List(Of ClassGrouping)
                Do While r.Read()
                    Dim item As ClassGrouping = GetClassFromReader(r)
                    If item IsNot Nothing Then lst.Add(item)
                Loop
                Return lst
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTempGroupingManager_ GetListByGroupID")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Opens a connection for the vehicle query below and returns Nothing if that fails.
    ''' </summary>
    Public Function GetVehicleListByGroupID(ByVal dbStr As String, ByVal groupID As Integer) As System.Collections.Generic.List(Of ClassVehicleInfo)
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetVehicleListByGroupID(sqlConn, groupID)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTempGroupingManager_ GetVehicleListByGroupID")
        End Try
        Return Nothing
    End Function


    Public Function GetVehicleListByGroupID(ByVal sqlConn As SqlClient.SqlConnection, ByVal groupID As Integer) As System.Collections.Generic.List(Of ClassVehicleInfo)
        Try
            ' Two inner joins run from Vehicle through tempGrouping to tempGroupinfo. A vehicle
            ' appears only if its grouping row's GroupID also has a tempGroupinfo row. Both
            ' Vehicle.* and tempGroupinfo.* are selected, so each result row carries the vehicle
            ' columns plus the group's info columns.
            Dim strsql As String = "SELECT     Vehicle.* ,tempGroupinfo.*  FROM         Vehicle INNER JOIN  " & _
                  "tempGrouping ON Vehicle.VehicleSN = tempGrouping.VehicleSN INNER JOIN  " & _
                  "tempGroupinfo ON tempGrouping.GroupID = tempGroupinfo.GroupID  where tempGrouping.GroupID = " & groupID
            Using r As SqlDataReader = ModuleSql.SqlGetReader(sqlConn, strsql, "ClassTempGroupingManager_ GetVehicleListByGroupID")
                Dim lst As New System.Collections.Generic.List(Of ClassVehicleInfo)
                Do While r.Read()
                    ' Conversion is handed to ClassVehicleInfoManager rather than
                    ' GetClassFromReader, because these rows describe vehicles, not groupings.
                    ' Items that come back as Nothing are left out.
                    Dim item As ClassVehicleInfo = ClassVehicleInfoManager.GetVehicleInfoFromReader(r, True)
                    If item IsNot Nothing Then lst.Add(item)
                Loop
                Return lst
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTempGroupingManager_ GetVehicleListByGroupID")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens a connection and forwards to the insert below, returning -1 if opening fails.
    ''' </summary>
    Public Function Insert(ByVal dbStr As String, ByVal t As ClassGrouping) As Integer Implements InterfaceSqlCommon(Of ClassGrouping).Insert
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return Insert(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTempGroupingManager_ Insert")
        End Try
        Return -1
    End Function
    Public Function Insert(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal t As ClassGrouping) As Integer Implements InterfaceSqlCommon(Of ClassGrouping).Insert
        Try
            With t
                ' sn is not written, so t.sn plays no part in an insert. AutoReceive is always
                ' stored as 1 whatever t.AutoReceive holds. createDate is the local time formatted
                ' with the invariant culture, so the text does not depend on the machine's
                ' regional settings. For example, 3:05:09 PM is written as 15:05:09 after the T.
                Dim strSql As String = "INSERT INTO tempGrouping    (GroupID, VehicleSN, CenterSN, AutoReceive, createDate)  VALUES     (" & _
                    .GroupID & "," & .VehicleSN & "," & .CenterSN & ",1,'" & Now.ToString("yyyy-MM-dd'T'HH:mm:ss", Globalization.CultureInfo.InvariantCulture) & "')"
                Return ModuleSql.SqlExecuteNonQuery(sqlConn, strSql)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTempGroupingManager_ Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Opens a connection and forwards to the update below, returning -1 if opening fails.
    ''' </summary>
    Public Function Update(ByVal dbStr As String, ByVal t As ClassGrouping) As Integer Implements InterfaceSqlCommon(Of ClassGrouping).Update
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return Update(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTempGroupingManager_ Update")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' The row is chosen by t.sn, and GroupID, VehicleSN and CenterSN are all overwritten from t.
    ''' As with Insert, AutoReceive is forced to 1. createDate is reset to the current time on every
    ''' update, so it records the last write rather than the creation time.
    ''' </summary>
    Public Function Update(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal t As ClassGrouping) As Integer Implements InterfaceSqlCommon(Of ClassGrouping).Update
        Try
            With t
                ' Now is written as text in the ISO 8601 date format, the same as in
                ' Insert.
                Dim strSql As String = "UPDATE    tempGrouping  SET  GroupID =" & .GroupID & ", VehicleSN =" & .VehicleSN & "" & _
                        ", CenterSN =" & .CenterSN & ", AutoReceive =1, createDate ='" & Now.ToString("yyyy-MM-dd'T'HH:mm:ss", Globalization.CultureInfo.InvariantCulture) & "' where sn=" & t.sn
                Return ModuleSql.SqlExecuteNonQuery(sqlConn, strSql)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTempGroupingManager_ Update")
        End Try
        Return -1
    End Function

End Class
