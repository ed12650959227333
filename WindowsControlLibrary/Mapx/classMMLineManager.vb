Imports System.Data.SqlClient


Namespace Mapx
''' <summary>
''' Reads and writes the SQL Server tables behind user-drawn points, roads and zones, their
''' per-vehicle alert settings, and the generic infoPoints table. Most operations come in pairs. The
''' overload that takes a connection string opens its own SqlConnection inside Using and hands it to
''' the overload that takes an open connection. That second overload builds the SQL text and runs
''' it. On failure these methods log at Critical level and return -1 for writes or Nothing for
''' reads, so callers must check return values rather than catch exceptions.
''' </summary>
Public Class ClassMMLineManager
    '匹配mapList中点sn="ptsn"的点
    Public Function IsMaplistContainsPtsn(ByVal mapList As List(Of ClassZoneAlertSet), ptsn As Integer) As Integer
        ' For Each gives no index, so i counts positions by hand and the first matching entry's
        ' zero-based position is returned. For example, entries with PtSn 5, 9 and 12 searched for
        ' 9 return 1. If two entries share a PtSn, the later one is never reached. mapList must
        ' not be Nothing, or the For Each throws.
        Dim i As Integer = 0
        For Each m As ClassZoneAlertSet In mapList
            If m.PtSn = ptsn Then
                Return i
            End If
            i += 1
        Next
        ' -1 is the not-found marker. It is returned both for an empty list and for a list with no
        ' matching PtSn, so callers test for a negative value before indexing with the result.
        Return -1
    End Function
    ''' <summary>
    ''' 删除所有在pointsAlertSetTmp中的记录
    ''' </summary>
    ''' <param name="dbStr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DeletePointAlertSetTmp(dbStr As String) As Integer
        ' This connection-string overload opens a fresh connection and delegates; the Using block
        ' disposes the connection as the Return leaves it. If Open fails, the error is logged
        ' under this method's name and -1 is returned, the same value the inner overload gives for
        ' its own failure, so callers cannot tell which step failed.
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return DeletePointAlertSetTmp(conn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeletePointAlertSetTmp")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Expects a connection the caller has already opened and still owns: the method neither opens
    ''' nor closes it, so several statements can share one connection. TRUNCATE TABLE takes no WHERE
    ''' clause, so every row of pointsAlertSetTmp is removed, including any not yet read by
    ''' CmdGetPointAlertSetTmpOld.
    ''' </summary>
    Public Function DeletePointAlertSetTmp(sqlConn As SqlConnection) As Integer
        Try
            Dim sql As String = "truncate table pointsAlertSetTmp"
            Return SqlExecuteNonQuery(sqlConn, sql)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeletePointAlertSetTmp")
        End Try
        Return -1
    End Function


    '删除所有line报警设置
    ''' <summary>
    ''' 删除所有在roadAlertSetTmp中的记录
    ''' </summary>
    ''' <param name="dbStr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DeleteRoadAlertSetTmp(dbStr As String) As Integer
        ' Same open-delegate-dispose pattern as the point version. Any exception from Open or from
        ' the inner call lands in this catch, is logged as DeleteRoadAlertSetTmp, and becomes -1.
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return DeleteRoadAlertSetTmp(conn)
            End Using

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteRoadAlertSetTmp")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' 删除所有在roadAlertSetTmp中的记录
    ''' </summary>
    ''' <param name="sqlConn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DeleteRoadAlertSetTmp(sqlConn As SqlConnection) As Integer
        ' Empties roadAlertSetTmp completely. GetRoadAlertSetTmpListOld reads this same table, so
        ' truncating before reading leaves that reader with an empty list rather than an error.
        Try
            Dim sql As String = "truncate table roadAlertSetTmp"
            Return SqlExecuteNonQuery(sqlConn, sql)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteRoadAlertSetTmp")
        End Try
        Return -1
    End Function

    '删除所有zone报警设置
    ''' <summary>
    ''' 删除所有在zoneAlertSetTmp中的记录
    ''' </summary>
    ''' <param name="dbStr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DeleteZoneAlertSetTmp(dbStr As String) As Integer
        ' Connection-string wrapper for the zone staging table, following the same pattern and -1
        ' failure value as the point and road wrappers above.
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return DeleteZoneAlertSetTmp(conn)
            End Using

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteZoneAlertSetTmp")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' 删除所有在zoneAlertSetTmp中的记录
    ''' </summary>
    ''' <param name="sqlConn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DeleteZoneAlertSetTmp(sqlConn As SqlConnection) As Integer
        ' Empties zoneAlertSetTmp completely. It is the table read by GetZoneAlertSetListTmpOld,
        ' which is the only zone alert reader that also fills OprState.
        Try
            Dim sql As String = "truncate table zoneAlertSetTmp"
            Return SqlExecuteNonQuery(sqlConn, sql)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteZoneAlertSetTmp")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Wrapper that opens a connection for the vsn-and-ptsn point delete. The Integer parameters
    ''' need no quoting, so they pass straight through.
    ''' </summary>
    Public Function DeletePointAlertSetOldByVsnPtsn(dbStr As String, vsn As Integer, ptsn As Integer) As Integer
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return DeletePointAlertSetOldByVsnPtsn(conn, vsn, ptsn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeletePointAlertSetOldByVsnPtsn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Removes from the live pointsAlertSet table the settings that tie one vehicle to one point.
    ''' Both integers are concatenated into the WHERE text: vsn 12 and ptsn 40 give "delete FROM
    ''' pointsAlertSet WHERE vsn = 12 AND ptsn = 40". When nothing matches, the DELETE removes no
    ''' rows and raises no error.
    ''' </summary>
    Public Function DeletePointAlertSetOldByVsnPtsn(myconn As SqlConnection, vsn As Integer, ptsn As Integer) As Integer
        Try
            Dim sql As String = " delete  FROM  pointsAlertSet WHERE  vsn = " & vsn & " AND ptsn = " & ptsn
            Return SqlExecuteNonQuery(myconn, sql)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeletePointAlertSetOldByVsnPtsn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Wrapper for deleting all point settings of one vehicle; it opens and disposes its own
    ''' connection.
    ''' </summary>
    Public Function DeletePointAlertSetOldByVsn(dbStr As String, vsn As Integer) As Integer
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return DeletePointAlertSetOldByVsn(conn, vsn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeletePointAlertSetOldByVsn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Only vsn appears in the WHERE clause, so this removes the vehicle's settings for every
    ''' point, whichever center the points belong to.
    ''' </summary>
    Public Function DeletePointAlertSetOldByVsn(myconn As SqlConnection, vsn As Integer) As Integer
        Try
            Dim sql As String = " delete  FROM  pointsAlertSet WHERE  vsn = " & vsn
            Return SqlExecuteNonQuery(myconn, sql)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeletePointAlertSetOldByVsn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Wrapper for the road delete by vehicle and road; ptsn is passed through unchanged and used
    ''' as the road serial number.
    ''' </summary>
    Public Function DeleteRoadAlertSetOldByVsnPtsn(dbStr As String, vsn As Integer, ptsn As Integer) As Integer
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return DeleteRoadAlertSetOldByVsnPtsn(conn, vsn, ptsn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteRoadAlertSetOldByVsnPtsn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' The ptsn parameter is compared with roadAlertSet.roadsn. Because ClassZoneAlertSet keeps the
    ''' road's serial number in PtSn, a caller can pass m.PtSn here directly.
    ''' </summary>
    Public Function DeleteRoadAlertSetOldByVsnPtsn(myconn As SqlConnection, vsn As Integer, ptsn As Integer) As Integer
        Try
            Dim sql As String = "delete FROM  roadAlertSet WHERE  vsn = " & vsn & " AND roadsn = " & ptsn
            Return SqlExecuteNonQuery(myconn, sql)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteRoadAlertSetOldByVsnPtsn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Wrapper for deleting every road alert setting of one vehicle.
    ''' </summary>
    Public Function DeleteRoadAlertSetOldByVsn(dbStr As String, vsn As Integer) As Integer
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return DeleteRoadAlertSetOldByVsn(conn, vsn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteRoadAlertSetOldByVsn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Removes all of the vehicle's road settings, for every road and every center.
    ''' </summary>
    Public Function DeleteRoadAlertSetOldByVsn(myconn As SqlConnection, vsn As Integer) As Integer
        Try
            Dim sql As String = "delete FROM  roadAlertSet WHERE  vsn = " & vsn
            Return SqlExecuteNonQuery(myconn, sql)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteRoadAlertSetOldByVsn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Wrapper for the zone delete by vehicle and zone.
    ''' </summary>
    Public Function DeleteZoneAlertSetOldByVsnPtsn(dbStr As String, vsn As Integer, ptsn As Integer) As Integer
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return DeleteZoneAlertSetOldByVsnPtsn(conn, vsn, ptsn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteZoneAlertSetOldByVsnPtsn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Here ptsn is compared with zoneAlertSet.zonesn, matching where InsertZoneAlertSetOld stores
    ''' m.PtSn.
    ''' </summary>
    Public Function DeleteZoneAlertSetOldByVsnPtsn(myconn As SqlConnection, vsn As Integer, ptsn As Integer) As Integer
        Try
            Dim sql As String = "delete FROM  zoneAlertSet WHERE  vsn = " & vsn & " AND zonesn = " & ptsn
            Return SqlExecuteNonQuery(myconn, sql)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteZoneAlertSetOldByVsnPtsn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Wrapper for deleting every zone alert setting of one vehicle.
    ''' </summary>
    Public Function DeleteZoneAlertSetOldByVsn(dbStr As String, vsn As Integer) As Integer
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return DeleteZoneAlertSetOldByVsn(conn, vsn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteZoneAlertSetOldByVsn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Removes all zone settings for the vehicle, with no zone or center filter.
    ''' </summary>
    Public Function DeleteZoneAlertSetOldByVsn(myconn As SqlConnection, vsn As Integer) As Integer
        Try
            Dim sql As String = "delete FROM  zoneAlertSet WHERE  vsn = " & vsn
            Return SqlExecuteNonQuery(myconn, sql)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteZoneAlertSetOldByVsn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Wrapper for inserting one zone alert setting on a connection it opens itself.
    ''' </summary>
    Public Function InsertZoneAlertSetOld(dbStr As String, m As ClassZoneAlertSet) As Integer
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return InsertZoneAlertSetOld(conn, m)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertZoneAlertSetOld")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Writes a new row to the live zoneAlertSet table. Column names and VALUES must stay aligned
    ''' term by term: PtSn fills zonesn, ZoneTimeOutAlert fills zonetimeoutalert and ZoneStayTime
    ''' fills staytime. Only the two free-text fields, AlertTimeStr and AlertToPhone, go through
    ''' SqlStr. Numbers are concatenated bare and the flag fields are placed inside quotes. alertSn
    ''' is not supplied here, so UpdateZoneAlertSetOld can only target the row after a list reader
    ''' has brought AlertSN back.
    ''' </summary>
    Public Function InsertZoneAlertSetOld(sqlConn As SqlConnection, m As ClassZoneAlertSet) As Integer
        Try

            Dim sql As String = "INSERT INTO zoneAlertSet " & _
            " (alertTime, zonesn, vsn , overspeed,zonein,zoneout,zonetimeoutalert,zonesort,shiguqu,staytime,isBusStation,alertToPhone) " & _
            "VALUES " & _
            " ('" & SqlStr(m.AlertTimeStr) & "'," & m.PtSn & "," & m.Vsn & "," & m.OverSpeed & ",'" & m.ZoneIn & "','" & m.ZoneOut & "'," & m.ZoneTimeOutAlert & ",'" & m.IsZoneSort & "','" & m.IsShiGUQU & "'," & m.ZoneStayTime & ",'" & m.IsBusStation & "','" & SqlStr(m.AlertToPhone) & "')"
            Return SqlExecuteNonQuery(sqlConn, sql)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertZoneAlertSetOld")
        End Try
        Return -1
    End Function
    Public Function UpdateZoneAlertSetOld(dbStr As String, m As ClassZoneAlertSet) As Integer
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return UpdateZoneAlertSetOld(conn, m)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateZoneAlertSetOld")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Matches on both alertSn and vsn, so an AlertSN paired with a different vehicle updates
    ''' nothing. zonesn is absent from the SET list, so an update cannot move a setting to another
    ''' zone. Moving one means deleting it with DeleteZoneAlertSetOldByVsnPtsn and inserting it
    ''' again.
    ''' </summary>
    Public Function UpdateZoneAlertSetOld(sqlConn As SqlConnection, m As ClassZoneAlertSet) As Integer
        Try

            Dim sql As String = "UPDATE zoneAlertSet" & _
        " SET  alertTime = '" & SqlStr(m.AlertTimeStr) & "', overspeed=" & m.OverSpeed & ",zonein='" & m.ZoneIn & "',zoneout='" & m.ZoneOut & "',zonetimeoutalert=" & m.ZoneTimeOutAlert & _
                                ", zonesort='" & m.IsZoneSort & "' ,shiguqu='" & m.IsShiGUQU & "',staytime=" & _
                m.ZoneStayTime & ",isBusStation='" & m.IsBusStation & "',alertToPhone='" & SqlStr(m.AlertToPhone) & "'" & _
        " WHERE alertSn = " & m.AlertSN & " and vsn=" & m.Vsn
            Return SqlExecuteNonQuery(sqlConn, sql)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateZoneAlertSetOld")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' 从SqlDataReader取ClassZoneAlertSet。
    ''' </summary>
    ''' <param name="r"></param>
    ''' <returns></returns>
    Public Function GetZoneMoveAlertPropertyFromReaderOld(r As System.Data.SqlClient.SqlDataReader) As ClassZoneAlertSet
        ' Maps one row of a ZoneAlertSet-and-Zone join onto ClassZoneAlertSet with Type set to
        ' Region, and stores the zone serial number in PtSn. zoneName comes from Zone, which is
        ' why the zone alert queries join it. A missing column or a DBNull in a directly converted
        ' field throws. The catch then logs and returns Nothing, and the list builders skip that
        ' row, so one bad row drops out without ending the read.
        Try

            Dim m As New ClassZoneAlertSet
            With m
                .Vsn = r("Vsn")
                .Type = EnumMapxObjectType.Region
                .Name = Trim(r("zoneName"))
                .AlertTimeStr = Trim(r("alertTime"))
                .OverSpeed = r("overSpeed")
                .ZoneIn = r("zonein")
                .ZoneOut = r("zoneout")
                .ZoneTimeOutAlert = r("zonetimeoutalert")
                ' staytime and IsBusStation go through the isIntDbNull and isBooleanDbNull
                ' helpers, while the other fields are converted directly from the reader value.
                .ZoneStayTime = isIntDbNull(r, "staytime")
                .IsZoneSort = r("zonesort")
                .IsShiGUQU = r("shiguqu")
                .IsBusStation = isBooleanDbNull(r, "IsBusStation")
                .AlertToPhone = r("alertToPhone")
                .PtSn = r("ZoneSn")
                .AlertSN = r("alertSn")


            End With
            Return m
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetZoneMoveAlertPropertyFromReaderOld")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Wrapper that opens a connection for the per-center zone alert list. It returns Nothing on
    ''' failure, never an empty list, so callers must handle Nothing.
    ''' </summary>
    Public Function GetZoneAlertSetListByCentersnOld(dbStr As String, csn As Integer) As List(Of ClassZoneAlertSet)
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return GetZoneAlertSetListByCentersnOld(conn, csn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetZoneAlertSetListByCentersnOld")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns the zone alert settings of every vehicle on zones owned by center csn. Unlike
    ''' GetZoneAlertSetListByCentersnVsnOld, it does not add zones marked isshowall=1 from other
    ''' centers.
    ''' </summary>
    Public Function GetZoneAlertSetListByCentersnOld(myConn As SqlConnection, csn As Integer) As List(Of ClassZoneAlertSet)
        Try
            Dim cmdTxt As String = "SELECT ZoneAlertSet.*, Zone.ZoneName, Zone.csn, Zone.ZoneSN " & _
            " FROM  Zone INNER JOIN  " & _
            " ZoneAlertSet ON Zone.ZoneSN = ZoneAlertSet.ZoneSn" & _
            " WHERE  Zone.csn =" & csn
            Return GetZoneAlertSetListBasic(myConn, cmdTxt, False)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetZoneAlertSetListByCentersnOld")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Wrapper for the per-vehicle zone alert list.
    ''' </summary>
    Public Function GetZoneAlertSetListByVsnOld(dbStr As String, vsn As Integer) As List(Of ClassZoneAlertSet)
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return GetZoneAlertSetListByVsnOld(conn, vsn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetZoneAlertSetListByVsnOld")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns all of one vehicle's zone alert settings, whichever center owns the zone. The INNER
    ''' JOIN drops any setting whose zone row no longer exists.
    ''' </summary>
    Public Function GetZoneAlertSetListByVsnOld(myConn As SqlConnection, vsn As Integer) As List(Of ClassZoneAlertSet)
        Try
            Dim cmdTxt As String = "SELECT ZoneAlertSet.*, Zone.ZoneName, Zone.csn, Zone.ZoneSN " & _
             " FROM  Zone INNER JOIN  " & _
             " ZoneAlertSet ON Zone.ZoneSN = ZoneAlertSet.ZoneSn" & _
             " WHERE   ZoneAlertSet.vsn=" & vsn
            Return GetZoneAlertSetListBasic(myConn, cmdTxt, False)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetZoneAlertSetListByVsnOld")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Wrapper for the center-and-vehicle zone alert list.
    ''' </summary>
    Public Function GetZoneAlertSetListByCentersnVsnOld(dbStr As String, csn As Integer, vsn As Integer) As List(Of ClassZoneAlertSet)
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return GetZoneAlertSetListByCentersnVsnOld(conn, csn, vsn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetZoneAlertSetListByCentersnVsnOld")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' The parentheses keep the OR inside the center test. Without them, "csn = 3 or isshowall=1
    ''' and vsn=7" binds as csn 3 OR (shared AND vehicle 7), and would return center 3's settings
    ''' for every vehicle. With them, shared zones of any center are added, but only vehicle 7's
    ''' settings.
    ''' </summary>
    Public Function GetZoneAlertSetListByCentersnVsnOld(myConn As SqlConnection, csn As Integer, vsn As Integer) As List(Of ClassZoneAlertSet)
        Try
            Dim cmdTxt As String = "SELECT ZoneAlertSet.*, Zone.ZoneName, Zone.csn, Zone.ZoneSN " & _
            " FROM  Zone INNER JOIN  " & _
            " ZoneAlertSet ON Zone.ZoneSN = ZoneAlertSet.ZoneSn" & _
            " WHERE  (Zone.csn =" & csn & " or zone.isshowall=1) and ZoneAlertSet.vsn=" & vsn
            Return GetZoneAlertSetListBasic(myConn, cmdTxt, False)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetZoneAlertSetListByCentersnVsnOld")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Wrapper for fetching a single setting by zone and vehicle. Despite the List in its name it
    ''' returns one ClassZoneAlertSet or Nothing.
    ''' </summary>
    Public Function GetZoneAlertSetListByZoneSnVsnOld(dbStr As String, zoneSn As Integer, vsn As Integer) As ClassZoneAlertSet
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return GetZoneAlertSetListByZoneSnVsnOld(conn, zoneSn, vsn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetZoneAlertSetListByCentersnVsnOld")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Filters on Zone.ZoneSN and vsn, then keeps only the first row.
    ''' </summary>
    Public Function GetZoneAlertSetListByZoneSnVsnOld(myConn As SqlConnection, zoneSn As Integer, vsn As Integer) As ClassZoneAlertSet
        Try
            Dim cmdTxt As String = "SELECT ZoneAlertSet.*, Zone.ZoneName, Zone.csn, Zone.ZoneSN " & _
            " FROM  Zone INNER JOIN  " & _
            " ZoneAlertSet ON Zone.ZoneSN = ZoneAlertSet.ZoneSn" & _
            " WHERE  Zone.ZoneSN =" & zoneSn & " and ZoneAlertSet.vsn=" & vsn
            Dim r As List(Of ClassZoneAlertSet) = GetZoneAlertSetListBasic(myConn, cmdTxt, False)
            ' A Nothing list (reader failure) and an empty list (no setting) both fall through to
            ' Nothing. If the join yields several settings for the same zone and vehicle, all but
            ' the first are ignored.
            If r IsNot Nothing AndAlso r.Count > 0 Then
                Return r(0)
            End If

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetZoneAlertSetListByZoneSnVsnOld")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Shared read loop behind the zone alert list queries. cmdTxt must select the ZoneAlertSet or
    ''' ZoneAlertSetTmp columns plus Zone.ZoneName, because the mapper reads them by name.
    ''' isContainsOprState is True only in the Tmp query. Passing True for a query without an
    ''' oprState column makes r("oprState") throw, which discards the whole list and returns
    ''' Nothing.
    ''' </summary>
    Public Function GetZoneAlertSetListBasic(myConn As SqlConnection, cmdTxt As String, isContainsOprState As Boolean) As List(Of ClassZoneAlertSet)
        Try
            Using r As SqlDataReader = SqlGetReader(myConn, cmdTxt, "GetZoneAlertSetListBasic")
                ' No reader means no list: Nothing is returned from inside the Using, and the
                ' caller treats it like any other read failure.
                If r Is Nothing Then Return Nothing
                Dim m As ClassZoneAlertSet
                Dim returnList As New List(Of ClassZoneAlertSet)
                While r.Read
                    m = GetZoneMoveAlertPropertyFromReaderOld(r)
                    If m IsNot Nothing Then
                        ' OprState is copied after mapping because the mapper itself never reads
                        ' oprState. Unlike a mapping error, a failure here is not caught per row
                        ' and ends the whole read.
                        If isContainsOprState Then
                            m.OprState = r("oprState")
                        End If
                        returnList.Add(m)
                    End If

                End While
                Return returnList
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetZoneAlertSetListBasic")
        End Try
        Return Nothing
    End Function
    '获取zoneAlertSetTmp中的记录
    Public Function GetZoneAlertSetListTmpOld(dbStr As String) As List(Of ClassZoneAlertSet)
        ' Wrapper for reading the staged zone alert rows. It takes no filter argument because the
        ' inner query reads the whole staging table.
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()

                Return GetZoneAlertSetListTmpOld(conn)

            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetZoneAlertSetListTmpOld")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Reads every row of ZoneAlertSetTmp, joining Zone only to get the name, so a staged row whose
    ''' zone is gone is dropped by the INNER JOIN. Passing True makes each returned item carry its
    ''' oprState.
    ''' </summary>
    Public Function GetZoneAlertSetListTmpOld(myConn As SqlConnection) As List(Of ClassZoneAlertSet)
        Try
            Dim cmdTxt As String = "SELECT ZoneAlertSetTmp.*, Zone.ZoneName, Zone.csn, Zone.ZoneSN " & _
            " FROM  Zone INNER JOIN  " & _
            " ZoneAlertSetTmp ON Zone.ZoneSN = ZoneAlertSetTmp.ZoneSn "
            Return GetZoneAlertSetListBasic(myConn, cmdTxt, True)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetZoneAlertSetListTmpOld")
        End Try
        Return Nothing
    End Function
    ''由服务器获取zone到point的报警设置
    Public Function CmdGetZoneAlertSetByVsnPtSnOld(dbStr As String, vsn As Integer, ptSn As Integer) As List(Of ClassZoneAlertSet)
        ' Wrapper for the vehicle-and-zone lookup that returns a list rather than a single item.
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return CmdGetZoneAlertSetByVsnPtSnOld(conn, vsn, ptSn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetZoneAlertSetByVsnPtSnOld")
        End Try
        Return Nothing
    End Function

    ''由服务器获取zone到point的报警设置
    Public Function CmdGetZoneAlertSetByVsnPtSnOld(sqlConn As SqlConnection, vsn As Integer, ptSn As Integer) As List(Of ClassZoneAlertSet)
        ' This overload has no Try block of its own. Failures while reading are caught inside
        ' GetZoneAlertSetListBasic, and ptSn is matched against ZoneAlertSet.zonesn. The query
        ' selects Zone.ZoneName but not Zone.csn, which the mapper does not need.
        Dim sql As String = "SELECT ZoneAlertSet.*, Zone.ZoneName " & _
               " FROM  Zone INNER JOIN ZoneAlertSet ON Zone.ZoneSN = ZoneAlertSet.ZoneSn" & _
               " WHERE  ZoneAlertSet.vsn = " & vsn & " AND ZoneAlertSet.zonesn = " & ptSn
        Return GetZoneAlertSetListBasic(sqlConn, sql, False)
    End Function
    ''' <summary>
    ''' Wrapper for inserting one road alert setting.
    ''' </summary>
    Public Function InsertRoadAlertSetOld(dbStr As String, m As ClassZoneAlertSet) As Integer
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return InsertRoadAlertSetOld(conn, m)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertRoadAlertSetOld")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Writes a road alert: PtSn goes into roadsn and ZoneTimeOutAlert into TimeOutAlert. The
    ''' zone-only flags (ZoneIn, ZoneOut, IsZoneSort, IsShiGUQU, IsBusStation) are not stored for
    ''' roads.
    ''' </summary>
    Public Function InsertRoadAlertSetOld(sqlConn As SqlConnection, m As ClassZoneAlertSet) As Integer
        Try

            ' Distance is formatted with InvariantCulture so the decimal separator is a period.
            ' For example, 12.5 under a comma-decimal culture would otherwise render as 12,5, and
            ' that comma would split it into two VALUES items.
            Dim sql As String = "INSERT INTO roadAlertSet " & _
            " (alertTime, alertDistance, roadsn, vsn , overspeed, TimeOutAlert ,staytime,alertToPhone) " & _
            "VALUES " & _
            " ('" & SqlStr(m.AlertTimeStr) & "'," & m.Distance.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & m.PtSn & "," & m.Vsn & "," & m.OverSpeed & "," & m.ZoneTimeOutAlert & "," & m.ZoneStayTime & ",'" & SqlStr(m.AlertToPhone) & "')"
            Return SqlExecuteNonQuery(sqlConn, sql)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertRoadAlertSetOld")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Wrapper for updating a road alert setting.
    ''' </summary>
    Public Function UpdateRoadAlertSetOld(dbStr As String, m As ClassZoneAlertSet) As Integer
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return UpdateRoadAlertSetOld(conn, m)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateRoadAlertSetOld")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Like the zone update, this matches on alertSn and vsn and leaves roadsn unchanged.
    ''' alertDistance is rewritten in invariant form so the numeric literal parses the same on any
    ''' client culture.
    ''' </summary>
    Public Function UpdateRoadAlertSetOld(sqlConn As SqlConnection, m As ClassZoneAlertSet) As Integer
        Try

            Dim sql As String = "UPDATE roadAlertSet" & _
       " SET alertDistance = " & m.Distance.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", alertTime = '" & SqlStr(m.AlertTimeStr) & _
       "', overspeed=" & m.OverSpeed & ",TimeOutAlert=" & m.ZoneTimeOutAlert & ",staytime=" & m.ZoneStayTime & ",alertToPhone='" & SqlStr(m.AlertToPhone) & "'" & _
       " WHERE alertSn = " & m.AlertSN & " and vsn= " & m.Vsn
            Return SqlExecuteNonQuery(sqlConn, sql)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateRoadAlertSetOld")
        End Try
        Return -1
    End Function

    ''插入历史点报警记录
    Public Function InsertPointAlertSetOld(dbStr As String, m As ClassZoneAlertSet) As Integer
        ' Wrapper for inserting one point alert setting.
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return InsertPointAlertSetOld(conn, m)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertPointAlertSetOld")

        End Try
        Return -1
    End Function
    ''插入历史点报警记录
    Public Function InsertPointAlertSetOld(sqlConn As SqlConnection, m As ClassZoneAlertSet) As Integer
        ' Point alert rows carry the union of the road fields (distance, timeout, stay time) and
        ' the zone flags (in, out, sort, ShiGuQu, bus station), so both sets are written.
        Try

            ' Thirteen column names pair with thirteen values in order, with PtSn in ptsn. Adding
            ' a column means adding the value at the same position.
            Dim sql As String = "INSERT INTO pointsAlertSet " & _
            " (alertTime, alertDistance, ptsn, vsn , overspeed , TimeOutAlert ,  staytime, alertToPhone ,zoneIn , zoneOut ,ZoneSort ,ShiGuQu ,isBusStation) " & _
            "VALUES " & _
            " ('" & SqlStr(m.AlertTimeStr) & "'," & m.Distance.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & m.PtSn & "," & m.Vsn & "," & m.OverSpeed & "," & m.ZoneTimeOutAlert & "," & m.ZoneStayTime & "," & "'" & SqlStr(m.AlertToPhone) & _
            "' , '" & m.ZoneIn & "','" & m.ZoneOut & "','" & m.IsZoneSort & "','" & m.IsShiGUQU & "','" & m.IsBusStation & "')"
            Return SqlExecuteNonQuery(sqlConn, sql)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertPointAlertSetOld")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Wrapper for updating a point alert setting.
    ''' </summary>
    Public Function UpdatePointAlertSetOld(dbStr As String, m As ClassZoneAlertSet) As Integer
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return UpdatePointAlertSetOld(conn, m)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdatePointAlertSetOld")
        End Try
        Return -1
    End Function
    ''更新历史点报警记录
    Public Function UpdatePointAlertSetOld(sqlConn As SqlConnection, m As ClassZoneAlertSet) As Integer
        ' Rewrites every editable point field, both road-style and zone-style, for the row
        ' matching alertSn and vsn. The ptsn it belongs to is kept.
        Try

            Dim sql As String = "UPDATE pointsAlertSet" & _
       " SET alertDistance = " & m.Distance.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", alertTime = '" & SqlStr(m.AlertTimeStr) & "', " & _
       "overspeed =" & m.OverSpeed & ",TimeOutAlert=" & m.ZoneTimeOutAlert & ",staytime=" & m.ZoneStayTime & ",alertToPhone='" & SqlStr(m.AlertToPhone) & "'" & _
       " ,zoneIn='" & m.ZoneIn & "' ,zoneOut='" & m.ZoneOut & "', ZoneSort='" & m.IsZoneSort & "' ,ShiGuQu='" & m.IsShiGUQU & "' ,isBusStation='" & m.IsBusStation & "'" & _
       " WHERE alertSn = " & m.AlertSN & " and vsn=" & m.Vsn
            Return SqlExecuteNonQuery(sqlConn, sql)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdatePointAlertSetOld")
        End Try
        Return -1
    End Function
    Public Function GetRoadMoveAlertPropertyFromReaderOld(r As System.Data.SqlClient.SqlDataReader) As ClassZoneAlertSet
        ' Maps a RoadAlertSet-and-ROAD join row onto ClassZoneAlertSet with Type set to Line.
        ' RoadSn goes into PtSn and alertDistance into Distance. Zone-only fields keep their
        ' defaults. timeoutalert and staytime go through isIntDbNull; the rest are converted
        ' directly, and a failure yields Nothing so the row is skipped.
        Try

            Dim m As New ClassZoneAlertSet
            With m
                .Vsn = r("Vsn")
                .Type = EnumMapxObjectType.Line
                .Name = Trim(r("RoadName"))
                .Distance = r("alertDistance")
                .AlertTimeStr = Trim(r("alertTime"))
                .OverSpeed = r("overSpeed")
                .ZoneTimeOutAlert = isIntDbNull(r, "timeoutalert")
                .ZoneStayTime = isIntDbNull(r, "staytime")
                .AlertToPhone = r("alertToPhone")
                .PtSn = r("RoadSn")
                .AlertSN = r("alertSn")


            End With
            Return m
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetRoadMoveAlertPropertyFromReaderOld")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Same loop as GetZoneAlertSetListBasic, but built on the road mapper. cmdTxt must supply
    ''' RoadAlertSet (or RoadAlertSetTmp) columns and ROAD.RoadName. isContainsOprState is True only
    ''' for the Tmp read.
    ''' </summary>
    Public Function GetRoadAlertSetListBasic(myConn As SqlConnection, cmdTxt As String, isContainsOprState As Boolean) As List(Of ClassZoneAlertSet)
        Try
            Using r As SqlDataReader = SqlGetReader(myConn, cmdTxt, "GetRoadAlertSetListBasic")
                If r Is Nothing Then Return Nothing
                Dim m As ClassZoneAlertSet
                Dim returnList As New List(Of ClassZoneAlertSet)
                While r.Read
                    m = GetRoadMoveAlertPropertyFromReaderOld(r)
                    If m IsNot Nothing Then
                        If isContainsOprState Then
                            m.OprState = r("oprState")
                        End If
                        returnList.Add(m)
                    End If

                End While
                Return returnList
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetRoadAlertSetListBasic")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Wrapper for the center-and-vehicle road alert list.
    ''' </summary>
    Public Function GetRoadAlertSetListByCentersnVsnOld(dbStr As String, csn As Integer, vsn As Integer) As List(Of ClassZoneAlertSet)
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return GetRoadAlertSetListByCentersnVsnOld(conn, csn, vsn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetRoadAlertSetListByCentersnVsnOld")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Filters on ROAD.CSN and vsn only. Unlike the zone version, shared roads from other centers
    ''' are not added.
    ''' </summary>
    Public Function GetRoadAlertSetListByCentersnVsnOld(myConn As SqlConnection, csn As Integer, vsn As Integer) As List(Of ClassZoneAlertSet)
        Try
            Dim cmdTxt As String = "SELECT RoadAlertSet.* , ROAD.RoadName " & _
        " FROM ROAD INNER JOIN RoadAlertSet ON ROAD.RoadSn = RoadAlertSet.RoadSn" & _
        " WHERE   ROAD.CSN = " & csn & " and RoadAlertSet.vsn=" & vsn
            Return GetRoadAlertSetListBasic(myConn, cmdTxt, False)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetRoadAlertSetListByCentersnVsnOld")
        End Try
        Return Nothing
    End Function
    ''由服务器获取自定义线到Ｃar的报警设置
    Public Function GetRoadAlertSetListByCentersnOld(dbStr As String, csn As Integer) As List(Of ClassZoneAlertSet)
        ' Wrapper for the per-center road alert list.
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return GetRoadAlertSetListByCentersnOld(conn, csn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetRoadAlertSetListByCentersnOld")
        End Try
        Return Nothing
    End Function
    ''由服务器获取自定义线到Ｃar的报警设置
    Public Function GetRoadAlertSetListByCentersnOld(myConn As SqlConnection, csn As Integer) As List(Of ClassZoneAlertSet)
        ' Returns the settings of all vehicles on roads owned by center csn.
        Try
            Dim cmdTxt As String = "SELECT RoadAlertSet.* , ROAD.RoadName " & _
         " FROM ROAD INNER JOIN RoadAlertSet ON ROAD.RoadSn = RoadAlertSet.RoadSn" & _
         " WHERE   ROAD.CSN = " & csn
            Return GetRoadAlertSetListBasic(myConn, cmdTxt, False)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetRoadAlertSetListByCentersnOld")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Wrapper for reading the staged road alert rows.
    ''' </summary>
    Public Function GetRoadAlertSetTmpListOld(dbStr As String) As List(Of ClassZoneAlertSet)
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return GetRoadAlertSetTmpListOld(conn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetRoadAlertSetTmpListOld")
        End Try
        Return Nothing
    End Function
    ''由服务器获取Ｔmp自定义线到Ｃar的报警设置
    Public Function GetRoadAlertSetTmpListOld(myConn As SqlConnection) As List(Of ClassZoneAlertSet)
        ' Reads every RoadAlertSetTmp row whose road still exists in ROAD, with OprState filled in
        ' because True is passed.
        Try
            Dim cmdTxt As String = "SELECT RoadAlertSetTmp.* , ROAD.RoadName " & _
         " FROM ROAD INNER JOIN RoadAlertSetTmp ON ROAD.RoadSn = RoadAlertSetTmp.RoadSn"
            Return GetRoadAlertSetListBasic(myConn, cmdTxt, True)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetRoadAlertSetTmpListOld")
        End Try
        Return Nothing
    End Function

    ''由服务器获取自定义线到Ｃar的报警设置
    Public Function CmdGetRoadAlertSetByVsnOld(dbStr As String, vsn As Integer) As List(Of ClassZoneAlertSet)
        ' Wrapper for the per-vehicle road alert list.
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return CmdGetRoadAlertSetByVsnOld(conn, vsn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetRoadAlertSetByVsnOld")
        End Try
        Return Nothing
    End Function

    ''由服务器获取自定义线到Ｃar的报警设置
    Public Function CmdGetRoadAlertSetByVsnOld(sqlConn As SqlConnection, vsn As Integer) As List(Of ClassZoneAlertSet)
        ' Has no Try of its own and relies on the handler in GetRoadAlertSetListBasic. It returns
        ' all of the vehicle's road settings regardless of center.
        Dim sql As String = "Select  RoadAlertSet.* , ROAD.RoadName " & _
       " FROM   ROAD INNER JOIN RoadAlertSet ON ROAD.RoadSn = RoadAlertSet.RoadSn " & _
       " WHERE  RoadAlertSet.vsn = " & vsn
        Return GetRoadAlertSetListBasic(sqlConn, sql, False)
    End Function

    ''' <summary>
    ''' Wrapper for the vehicle-and-road lookup.
    ''' </summary>
    Public Function CmdGetRoadAlertSetByVsnPtSnOld(dbStr As String, vsn As Integer, ptSn As Integer) As List(Of ClassZoneAlertSet)
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return CmdGetRoadAlertSetByVsnPtSnOld(conn, vsn, ptSn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetRoadAlertSetByVsnPtSnOld")
        End Try
        Return Nothing
    End Function

    Public Function CmdGetRoadAlertSetByVsnPtSnOld(sqlConn As SqlConnection, vsn As Integer, ptSn As Integer) As List(Of ClassZoneAlertSet)
        ' ptSn is compared with RoadAlertSet.roadsn. Several rows can come back if the table holds
        ' duplicate pairs, and all of them are returned.
        Dim sql As String = "SELECT RoadAlertSet.* , ROAD.RoadName " & _
        " FROM ROAD INNER JOIN RoadAlertSet ON ROAD.RoadSn = RoadAlertSet.RoadSn" & _
        " WHERE  RoadAlertSet.vsn = " & vsn & " AND RoadAlertSet.roadsn = " & ptSn
        Return GetRoadAlertSetListBasic(sqlConn, sql, False)
    End Function
    Public Function GetPointMoveAlertPropertyFromReaderOld(r As System.Data.SqlClient.SqlDataReader) As ClassZoneAlertSet
        ' Maps a pointsAlertSet-and-points join row with Type set to Point. It reads both the
        ' road-style fields (alertDistance, timeoutalert, staytime) and the zone-style flags, so
        ' the query must select pointsAlertSet.* plus points.ptName.
        Try
            Dim m As New ClassZoneAlertSet
            With m
                .Vsn = r("vsn")
                .Type = EnumMapxObjectType.Point
                .Name = Trim(r("ptName"))
                .Distance = r("alertDistance")
                .AlertTimeStr = Trim(r("alertTime"))
                .OverSpeed = r("overSpeed")
                .ZoneTimeOutAlert = isIntDbNull(r, "timeoutalert")
                .ZoneStayTime = isIntDbNull(r, "staytime")
                .AlertToPhone = r("alertToPhone")
                .ZoneIn = r("zonein")
                .ZoneOut = r("zoneout")
                .IsZoneSort = r("zonesort")
                .IsShiGUQU = r("shiguqu")
                .IsBusStation = isBooleanDbNull(r, "IsBusStation")
                .PtSn = r("ptsn")
                .AlertSN = r("alertSn")


            End With
            Return m
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetPointMoveAlertPropertyFromReaderOld")

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Wrapper for the center-and-vehicle point alert list.
    ''' </summary>
    Public Function GetPointAlertSetListByCentersnVsnOld(dbStr As String, csn As Integer, vsn As Integer) As List(Of ClassZoneAlertSet)
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return GetPointAlertSetListByCentersnVsnOld(conn, csn, vsn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetPointAlertSetListByCentersnVsnOld")
        End Try
        Return Nothing
    End Function

    Public Function GetPointAlertSetListByCentersnVsnOld(myConn As SqlConnection, csn As Integer, vsn As Integer) As List(Of ClassZoneAlertSet)
        ' Restricts to points owned by csn and to one vehicle. Shared points of other centers are
        ' not included.
        Try
            Dim cmdTxt As String = "SELECT pointsAlertSet.*, points.ptName " & _
            " FROM  pointsAlertSet INNER JOIN  points ON pointsAlertSet.ptsn = points.ptsn" & _
              " WHERE     points.csn = " & csn & " and pointsAlertSet.vsn=" & vsn
            Return GetPointAlertSetListBasic(myConn, cmdTxt, False)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetPointAlertSetListByCentersnVsnOld")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Wrapper for the per-center point alert list.
    ''' </summary>
    Public Function GetPointAlertSetListByCentersnOld(dbStr As String, csn As Integer) As List(Of ClassZoneAlertSet)
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return GetPointAlertSetListByCentersnOld(conn, csn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetPointAlertSetListByCentersnOld")
        End Try
        Return Nothing
    End Function

    Public Function GetPointAlertSetListByCentersnOld(myConn As SqlConnection, csn As Integer) As List(Of ClassZoneAlertSet)
        ' Returns the settings of every vehicle on points owned by csn.
        Try
            Dim cmdTxt As String = "SELECT pointsAlertSet.*, points.ptName " & _
            " FROM  pointsAlertSet INNER JOIN  points ON pointsAlertSet.ptsn = points.ptsn" & _
              " WHERE     points.csn = " & csn
            Return GetPointAlertSetListBasic(myConn, cmdTxt, False)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetPointAlertSetListByCentersnOld")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Point counterpart of the shared list loop. It relies on
    ''' GetPointMoveAlertPropertyFromReaderOld for mapping and reads oprState only when
    ''' isContainsOprState is True.
    ''' </summary>
    Public Function GetPointAlertSetListBasic(myConn As SqlConnection, cmdTxt As String, isContainsOprState As Boolean) As List(Of ClassZoneAlertSet)
        Try
            Using r As SqlDataReader = SqlGetReader(myConn, cmdTxt, "GetPointAlertSetListBasic")
                If r Is Nothing Then Return Nothing
                Dim m As ClassZoneAlertSet
                Dim returnList As New List(Of ClassZoneAlertSet)
                While r.Read
                    m = GetPointMoveAlertPropertyFromReaderOld(r)
                    If m IsNot Nothing Then
                        If isContainsOprState Then
                            m.OprState = r("oprState")
                        End If
                        returnList.Add(m)
                    End If

                End While
                Return returnList
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetPointAlertSetListBasic")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Wrapper for the vehicle-and-point lookup.
    ''' </summary>
    Public Function CmdGetPointAlertSetByVsnPtSnOld(dbStr As String, vsn As Integer, ptSn As Integer) As List(Of ClassZoneAlertSet)
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return CmdGetPointAlertSetByVsnPtSnOld(conn, vsn, ptSn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetPointAlertSetByVsnPtSnOld")
        End Try
        Return Nothing
    End Function

    Public Function CmdGetPointAlertSetByVsnPtSnOld(sqlConn As SqlConnection, vsn As Integer, ptSn As Integer) As List(Of ClassZoneAlertSet)
        ' Has no Try of its own, and matches pointsAlertSet.ptsn directly against ptSn.
        Dim sql As String = "SELECT pointsAlertSet.*, points.ptName " & _
               " FROM  pointsAlertSet INNER JOIN  points ON pointsAlertSet.ptsn = points.ptsn" & _
               " WHERE  pointsAlertSet.vsn = " & vsn & " AND pointsAlertSet.ptsn = " & ptSn
        Return GetPointAlertSetListBasic(sqlConn, sql, False)
    End Function
    ''' <summary>
    ''' Wrapper for reading the staged point alert rows.
    ''' </summary>
    Public Function CmdGetPointAlertSetTmpOld(dbStr As String) As List(Of ClassZoneAlertSet)
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return CmdGetPointAlertSetTmpOld(conn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetPointAlertSetTmpOld")
        End Try
        Return Nothing
    End Function
    Public Function CmdGetPointAlertSetTmpOld(sqlConn As SqlConnection) As List(Of ClassZoneAlertSet)
        ' Reads all of pointsAlertSetTmp, joined to points for the name, with OprState filled in.
        Dim sql As String = "SELECT pointsAlertSetTmp.*, points.ptName " & _
         " FROM  pointsAlertSetTmp INNER JOIN  points ON pointsAlertSetTmp.ptsn = points.ptsn"
        Return GetPointAlertSetListBasic(sqlConn, sql, True)
    End Function

    ''' <summary>
    ''' Wrapper that opens a connection for the point delete by name. Note the csn-first parameter
    ''' order, unlike most methods above.
    ''' </summary>
    Public Function CmdDeletePointByPointNameOld(csn As Integer, dbStr As String, ptName As String) As Integer
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return CmdDeletePointByPointNameOld(csn, conn, ptName)
            End Using

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdDeletePointByPointNameOld")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Deletes a named point of one center together with its alert settings, as two statements run
    ''' one after the other.
    ''' </summary>
    Public Function CmdDeletePointByPointNameOld(csn As Integer, myconn As SqlConnection, ptName As String) As Integer
        Try
            Dim r As String = String.Empty
            ' The alert rows go first because this DELETE finds them through a join on points by
            ' name and csn. If the points row were removed first, the join would match nothing and
            ' the settings would remain. In T-SQL, DELETE pointsAlertSet FROM pointsAlertSet INNER
            ' JOIN points removes rows only from pointsAlertSet.
            r = "DELETE FROM pointsAlertSet FROM pointsAlertSet " & _
            "  INNER JOIN  points ON points.ptsn = pointsAlertSet.ptsn" & _
             " WHERE points.ptName = '" & SqlStr(ptName) & "' and points.csn = " & csn

            ' The result of the settings delete is discarded, and only the points delete's result
            ' is returned. The two statements run without a transaction here, so if the second
            ' throws, the first has already taken effect.
            SqlExecuteNonQuery(myconn, r)
            r = "delete FROM points  WHERE (ptName = '" & SqlStr(ptName) & "') AND (csn = " & csn & ")"
            Return SqlExecuteNonQuery(myconn, r)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdDeletePointByPointNameOld")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Wrapper for deleting a named road of one center.
    ''' </summary>
    Public Function CmdDeleteLineByLineNameOld(csn As Integer, dbStr As String, roadName As String) As Integer
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return CmdDeleteLineByLineNameOld(csn, conn, roadName)
            End Using

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdDeleteLineByLineNameOld")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Same two-step order as the point delete: RoadAlertSet rows are removed through the join on
    ''' road name and csn while the ROAD row still exists, then the ROAD row itself.
    ''' </summary>
    Public Function CmdDeleteLineByLineNameOld(csn As Integer, myconn As SqlConnection, roadName As String) As Integer
        Try
            Dim r As String = String.Empty
            r = "DELETE FROM RoadAlertSet FROM RoadAlertSet " & _
             "INNER JOIN  road ON ROAD.RoadSn = RoadAlertSet.RoadSn" & _
             " WHERE     ROAD.RoadName =  '" & SqlStr(roadName) & "' and road.csn=" & csn

            ' This result is not kept; the method returns the result of the ROAD delete.
            SqlExecuteNonQuery(myconn, r)

            r = "delete FROM road  WHERE (roadname = '" & SqlStr(roadName) & "') AND (csn = " & _
            csn & ")"
            Return SqlExecuteNonQuery(myconn, r)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdLnDel")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Returns the first zone alert setting for any zone with this name, with no center or vehicle
    ''' filter. With same-named zones in several centers, whichever row the server returns first
    ''' wins. Rows the mapper cannot convert are passed over and the loop keeps reading.
    ''' </summary>
    Public Function CmdGetZoneAlertSetByZoneName(myConn As SqlConnection, zoneName As String) As ClassZoneAlertSet
        Try
            Dim cmdTxt As String = "select * from zoneAlertSet " & _
            " INNER JOIN  zone ON zone.zoneSn = zoneAlertSet.zoneSn" & _
            " WHERE     zone.zoneName =  '" & SqlStr(zoneName) & "'"

            Using r As SqlDataReader = SqlGetReader(myConn, cmdTxt, "")
                While r.Read
                    Dim m As ClassZoneAlertSet = GetZoneMoveAlertPropertyFromReaderOld(r)
                    If Not m Is Nothing Then
                        Return m
                    End If

                End While
            End Using

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetZoneAlertSetByZoneName")

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the first zone alert setting for the zone serial number, across all vehicles. Its
    ''' callers use it only to test whether any setting exists.
    ''' </summary>
    Public Function CmdGetZoneAlertSetByZoneSn(myConn As SqlConnection, zoneSn As Integer) As ClassZoneAlertSet
        Try
            Dim cmdTxt As String = "select * from zoneAlertSet " & _
                       " INNER JOIN  zone ON zone.zoneSn = zoneAlertSet.zoneSn" & _
                       " WHERE    zoneAlertSet.zoneSn =  " & zoneSn

            Using r As SqlDataReader = SqlGetReader(myConn, cmdTxt, "")
                While r.Read
                    Dim m As ClassZoneAlertSet = GetZoneMoveAlertPropertyFromReaderOld(r)
                    If Not m Is Nothing Then
                        Return m
                    End If

                End While
            End Using

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetZoneAlertSetByZoneSn")

        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Wrapper for the zone delete by name and center.
    ''' </summary>
    Public Function CmdDeleteZoneByZoneNameCsnOld(csn As Integer, dbStr As String, zoneName As String) As Integer
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return CmdDeleteZoneByZoneNameCsnOld(csn, conn, zoneName)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdDeleteZoneByZoneNameCsnOld")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Deletes a zone of one center by name after clearing its alert settings.
    ''' </summary>
    Public Function CmdDeleteZoneByZoneNameCsnOld(csn As Integer, myconn As SqlConnection, zoneName As String) As Integer
        Try
            Dim r As String = String.Empty
            ' Used only as an existence check. The lookup ignores csn, but the DELETE below is
            ' still limited to this csn.
            Dim zone As ClassZoneAlertSet = CmdGetZoneAlertSetByZoneName(myconn, zoneName)
            If Not zone Is Nothing Then
                r = "DELETE FROM ZoneAlertSet" & _
           " FROM ZoneAlertSet INNER JOIN  Zone ON ZoneAlertSet.ZoneSn = Zone.ZoneSN" & _
            " WHERE     zone.zoneName =  '" & SqlStr(zoneName) & "' and zone.csn=" & csn


                SqlExecuteNonQuery(myconn, r)
            End If

            ' Confirms this center owns a zone of that name before deleting it. When none exists
            ' the method falls through to -1, the same value it returns on error.
            Dim zoneList As List(Of MMLine) = CmdGetZoneListOld(csn, myconn, zoneName)
            If zoneList.Count > 0 Then

                r = "delete FROM zone  WHERE (zonename = '" & SqlStr(zoneName) & "') AND (csn = " & _
        csn & ")"
                Return SqlExecuteNonQuery(myconn, r)

            End If


        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdDeleteZoneByZoneNameCsnOld")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Wrapper for the zone delete by serial number within one center.
    ''' </summary>
    Public Function CmdDeleteZoneBySnOld(csn As Integer, dbStr As String, zoneSn As Integer) As Integer
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return CmdDeleteZoneBySnOld(csn, conn, zoneSn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdDeleteZoneBySnOld")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Deletes a zone and its alert settings by serial number. It reports the larger of the two
    ''' delete results.
    ''' </summary>
    Public Function CmdDeleteZoneBySnOld(csn As Integer, myconn As SqlConnection, zoneSn As Integer) As Integer
        Try
            Dim r As String = String.Empty
            Dim zone As ClassZoneAlertSet = CmdGetZoneAlertSetByZoneSn(myconn, zoneSn)

            Dim i As Integer = 0
            If Not zone Is Nothing Then
                ' Settings are deleted by zoneSn alone; csn restricts only the Zone row delete
                ' below.
                r = "DELETE FROM zoneAlertSet  WHERE    zoneSn =  " & zoneSn

                i = SqlExecuteNonQuery(myconn, r)
            End If

            ' With a zoneSn other than -1 and no isAllZones, this call selects the zone only if it
            ' belongs to csn. An empty list skips the Zone delete and leaves j at 0.
            Dim zoneList As List(Of MMLine) = CmdGetZoneListOldByZoneSn(csn, myconn, zoneSn)
            Dim j As Integer = 0
            If zoneList.Count > 0 Then

                r = "delete FROM zone  WHERE (zonesn = " & zoneSn & ") AND (csn = " & csn & ")"
                j = SqlExecuteNonQuery(myconn, r)

            End If

            ' Returns the larger result: if the settings delete yields 4 and the zone delete 1,
            ' the method returns 4. If neither step ran, it returns 0.
            Return IIf(i > j, i, j)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdDeleteZoneBySnOld")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Wrapper for the zone delete by serial number with no center restriction.
    ''' </summary>
    Public Function CmdDeleteZoneBySnOld(dbStr As String, zoneSn As Integer) As Integer
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return CmdDeleteZoneBySnOld(conn, zoneSn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdDeleteZoneBySnOld")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Deletes the settings if any exist, then deletes the Zone row by serial number alone,
    ''' whatever center owns it. The Zone delete runs even when there were no settings, and its
    ''' result is what is returned.
    ''' </summary>
    Public Function CmdDeleteZoneBySnOld(myconn As SqlConnection, zoneSn As Integer) As Integer
        Try
            Dim r As String = String.Empty
            Dim zone As ClassZoneAlertSet = CmdGetZoneAlertSetByZoneSn(myconn, zoneSn)
            If Not zone Is Nothing Then
                r = "DELETE FROM zoneAlertSet FROM zoneAlertSet" & _
           " INNER JOIN  zone ON zone.zoneSn = zoneAlertSet.zoneSn" & _
            " WHERE     zoneAlertSet.zoneSn =  " & zoneSn


                SqlExecuteNonQuery(myconn, r)
            End If

            r = "delete FROM zone  WHERE (zonesn = " & zoneSn & ") "
            Return SqlExecuteNonQuery(myconn, r)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdDeleteZoneBySnOld")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Wrapper for moving a zone's center point.
    ''' </summary>
    Public Function CmdUpdateZoneOld(dbStr As String, centerX As Decimal, centerY As Decimal, sn As Integer) As Integer
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return CmdUpdateZoneOld(conn, centerX, centerY, sn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdUpdateZoneOld")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Rewrites only centerX and centerY for the zone with this serial number, in any center.
    ''' InvariantCulture keeps a decimal such as 116.25 from being written as 116,25.
    ''' </summary>
    Public Function CmdUpdateZoneOld(myconn As SqlConnection, centerX As Decimal, centerY As Decimal, sn As Integer) As Integer
        Try
            Dim cmdTxt As String = "update Zone set centerX=" & centerX.ToString(System.Globalization.CultureInfo.InvariantCulture) & " , centerY=" & centerY.ToString(System.Globalization.CultureInfo.InvariantCulture) & " WHERE (ZoneSN = " & sn & ") "
            Return SqlExecuteNonQuery(myconn, cmdTxt)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdUpdateZoneOld")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Wrapper for updating a zone's drawing and display fields.
    ''' </summary>
    Public Function CmdUpdateZoneOld(csn As Integer, dbStr As String, mml As MMLine) As Integer
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return CmdUpdateZoneOld(csn, conn, mml)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdUpdateZoneOld")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Updates a zone owned by csn. Returns -2 when the scalar lookup for ZoneSN plus csn yields
    ''' Nothing, and -1 on error.
    ''' </summary>
    Public Function CmdUpdateZoneOld(csn As Integer, myconn As SqlConnection, mml As MMLine) As Integer
        Try
            Dim r As String = String.Empty
            r = "SELECT ZoneName FROM Zone  WHERE (ZoneSN = " & mml.sn & ") AND (csn = " & csn & ")"
            Dim result As String = SqlGetExecuteScalar(myconn, r)
            If Not result Is Nothing Then
                ' Rewrites geometry, name, style, sharing and center in one statement. Color is
                ' written through LineColorInt, and the center values in invariant form.
                r = "update Zone set zonePts='" & SqlStr(mml.points) & "' ,  ZoneName='" & SqlStr(mml.infoName) & "' , isVisible='" & mml.isVisible & "' ,lineColor=" & mml.LineColorInt & _
                " ,lineType=" & mml.lineType & " ,lineWidth=" & mml.lineWidth & " , isShowAll='" & mml.IsShowAll & "' , displayContent='" & SqlStr(mml.DisplayContent) & "', centerx=" & mml.centerX.ToString(System.Globalization.CultureInfo.InvariantCulture) & ",centery=" & mml.centerY.ToString(System.Globalization.CultureInfo.InvariantCulture) & " WHERE (ZoneSN = " & mml.sn & ") AND (csn = " & csn & ")"
                Return SqlExecuteNonQuery(myconn, r)
            Else
                Return -2
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdUpdateZoneOld")

        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Wrapper for inserting a new zone.
    ''' </summary>
    Public Function CmdSaveZoneOld(csn As Integer, dbStr As String, mml As MMLine) As Integer
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return CmdSaveZoneOld(csn, conn, mml)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdSaveZoneOld")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Inserts a zone for csn. Returns -2 when the name is blank after trimming, for example "  ",
    ''' or when the center already has a zone with that name.
    ''' </summary>
    Public Function CmdSaveZoneOld(csn As Integer, myconn As SqlConnection, mml As MMLine) As Integer
        Try
            Dim r As String = String.Empty
            If Trim(mml.infoName).Length = 0 Then
                Return -2
            End If
            r = "SELECT ZoneName FROM Zone  WHERE (ZoneName = '" & SqlStr(mml.infoName) & "') AND (csn = " & csn & ")"
            Dim result As String = SqlGetExecuteScalar(myconn, r)
            If Not result Is Nothing Then
                Return -2
            End If

            ' String.Format placeholders {0} to {10} follow the column list in order. csn, color,
            ' type and width are unquoted numbers, while text and flags sit inside quotes.
            ' lineColor.ToArgb stores the signed ARGB value that GetZoneFromReader turns back into
            ' a Color.
            r = "INSERT INTO Zone ( zonePts ,  ZoneName , csn ,isVisible ,lineColor ,lineType ,lineWidth ,isShowAll ,displayContent , centerx, centery)   " & _
                "VALUES  " & _
                String.Format("('{0}','{1}',{2},'{3}',{4},{5},{6},'{7}','{8}','{9}','{10}')", _
                               SqlStr(mml.points), SqlStr(mml.infoName), csn, mml.isVisible, mml.lineColor.ToArgb, _
                               mml.lineType, mml.lineWidth, mml.IsShowAll, SqlStr(mml.DisplayContent), mml.centerX.ToString(System.Globalization.CultureInfo.InvariantCulture), mml.centerY.ToString(System.Globalization.CultureInfo.InvariantCulture))
            Return SqlExecuteNonQuery(myconn, r)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdSaveZoneOld")
        End Try
        Return -1
    End Function
    '更新车的自定义线。
    Public Function CmdUpdateLineOld(csn As Integer, mline As MMLine, dbStr As String) As Integer
        ' Wrapper for updating a road's drawing and display fields.
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return CmdUpdateLineOld(csn, mline, conn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdUpdateLineOld")
        End Try
        Return -1
    End Function
    '更新车的自定义线。
    Public Function CmdUpdateLineOld(csn As Integer, mline As MMLine, sqlCon As SqlConnection) As Integer
        ' Updates a road owned by csn. It first loads the current row so that an empty points
        ' string can keep the stored geometry.
        Try
            Dim r As String = String.Empty
            Dim result As Integer = 0
            r = "SELECT * FROM ROAD  WHERE (roadSn = '" & mline.sn & "') AND (csn = " & csn & ")"

            Dim tm As MMLine = Nothing
            ' If several rows match, tm ends as the last one read; if none match, it stays
            ' Nothing.
            Using sqlReader As SqlDataReader = SqlGetReader(sqlCon, r, "")
                While sqlReader.Read
                    tm = GetRoadFromReader(sqlReader)
                End While

            End Using
            If Not tm Is Nothing Then
                ' An empty points value means "keep the stored geometry". For example, renaming a
                ' road with points "" writes back the RoadPoints already in the table.
                If mline.points.Length = 0 Then
                    mline.points = tm.points
                End If
                r = "update ROAD set RoadPoints='" & SqlStr(mline.points) & "' , RoadName='" & SqlStr(mline.infoName) & "' ,  isVisible='" & mline.isVisible & "', lineColor=" & mline.LineColorInt & ", lineType=" & mline.lineType & ", lineWidth=" & mline.lineWidth & " , isShowAll='" & mline.IsShowAll & "' , displayContent='" & SqlStr(mline.DisplayContent) & "' WHERE (roadSn = '" & mline.sn & "') AND (csn = " & csn & ")"
                Return SqlExecuteNonQuery(sqlCon, r)
            Else
                ' -2 signals that no road with this serial number belongs to csn.
                Return -2
            End If

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdUpdateLineOld")
        End Try
        Return -1
    End Function


    ''' <summary>
    ''' Wrapper for inserting a new road.
    ''' </summary>
    Public Function CmdSaveLineOld(csn As Integer, mline As MMLine, dbStr As String) As Integer
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return CmdSaveLineOld(csn, mline, conn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdSaveLineOld")
        End Try
        Return -1
    End Function
    ''保存车的自定义线。
    Public Function CmdSaveLineOld(csn As Integer, mline As MMLine, sqlCon As SqlConnection) As Integer
        ' Inserts a road for csn and returns -2 for a blank or duplicate name.
        Try
            Dim r As String = String.Empty
            Dim result As Integer = 0
            If Trim(mline.infoName).Length = 0 Then
                Return -2
            End If
            r = "SELECT RoadName FROM ROAD  WHERE (RoadName = '" & SqlStr(mline.infoName) & "') AND (csn = " & _
                          csn & ")"
            Dim l As String = SqlGetExecuteScalar(sqlCon, r)
            If Not l Is Nothing Then
                Return -2
            End If
            ' Placeholders {0} to {8} match the nine columns. The color is stored as the signed
            ' ARGB integer from ToArgb.
            r = "INSERT INTO ROAD ( RoadPoints ,  RoadName , csn , isVisible, lineColor, lineType, lineWidth , isShowAll , displayContent)   " & _
                "VALUES  ( " & _
                String.Format("'{0}','{1}',{2},'{3}',{4},{5},{6},'{7}','{8}')", SqlStr(mline.points), _
                              SqlStr(mline.infoName), csn, mline.isVisible, mline.lineColor.ToArgb, mline.lineType, mline.lineWidth, mline.IsShowAll, SqlStr(mline.DisplayContent))

            result = SqlExecuteNonQuery(sqlCon, r)

            ' A zero or negative result is turned into -1, so callers see the same value as for an
            ' exception.
            If result > 0 Then
                Return result
            Else
                Return -1

            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdSaveLineOld")
        End Try

        Return -1

    End Function

    ''' <summary>
    ''' Converts the MMLine to an MMapPoint through FromMML after the connection is open, then uses
    ''' the MMapPoint update.
    ''' </summary>
    Public Function CmdUpdatePtOld(csn As Integer, mml As MMLine, dbStr As String) As Integer
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Dim tmpPt As New MMapPoint
                tmpPt.FromMML(mml)
                Return CmdUpdatePtOld(csn, tmpPt, conn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdUpdatePtOld")
        End Try
        Return -1
    End Function

    ''更新车的自定义点。
    Public Function CmdUpdatePtOld(csn As Integer, pt As MMapPoint, dbStr As String) As Integer
        ' Wrapper for updating a point from an MMapPoint.
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return CmdUpdatePtOld(csn, pt, conn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdUpdatePtOld")
        End Try
        Return -1
    End Function
    ''更新车的自定义点。
    Public Function CmdUpdatePtOld(csn As Integer, pt As MMapPoint, myconn As SqlConnection) As Integer
        ' Updates a point owned by csn, located by pt.LineSn.
        Try
            Dim r As String = String.Empty
            ' A blank name returns -1 here, not the -2 used by the zone and road save methods.
            If Trim(pt.PtName).Length = 0 Then
                Return -1
            End If
            Dim result As Integer = 0

            ' Existence is checked by ptsn and csn, so renaming is allowed; -2 means the point was
            ' not found for this center.
            r = "SELECT ptName FROM points  WHERE (ptsn = " & pt.LineSn & ") AND (csn = " & _
                          csn & ")"
            Dim l As String = SqlGetExecuteScalar(myconn, r)
            If Not l Is Nothing Then

                ' PointType goes into the lineType column, matching GetMMapPointFromReader, which
                ' reads lineType back into PointType. X and Y are written in invariant form to lng
                ' and lat.
                r = "update points set lng=" & pt.X.ToString(System.Globalization.CultureInfo.InvariantCulture) & " , lat=" & pt.Y.ToString(System.Globalization.CultureInfo.InvariantCulture) & " , ptName='" & _
                SqlStr(pt.PtName) & "' , isVisible='" & pt.IsVisible & "' ,lineWidth=" & pt.LineWidth & " ,lineColor=" & pt.LineColorInt & " ,lineType=" & pt.PointType & " ,isShowAll='" & pt.IsShowAll & "' , displayContent='" & SqlStr(pt.DisplayContent) & "'where (ptsn = " & pt.LineSn & ") AND (csn = " & csn & ")"
                result = SqlExecuteNonQuery(myconn, r)
                Return result
            Else
                Return -2
            End If


        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdUpdatePtOld")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Wrapper for inserting a new point.
    ''' </summary>
    Public Function CmdSavePtOld(csn As Integer, pt As MMapPoint, dbStr As String) As Integer
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return CmdSavePtOld(csn, pt, conn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdSavePtOld")
        End Try
        Return -1
    End Function
    ''保存车的自定义点。
    Public Function CmdSavePtOld(csn As Integer, pt As MMapPoint, myconn As SqlConnection) As Integer
        ' Inserts a point for csn. Returns -1 for a blank name and -2 when the center already has
        ' a point with that name.
        Try
            Dim r As String = String.Empty
            If Trim(pt.PtName).Length = 0 Then
                Return -1
            End If
            Dim result As Integer = 0
            r = "SELECT ptName FROM points  WHERE (ptName = '" & SqlStr(pt.PtName) & "') AND (csn = " & _
                          csn & ")"
            Dim l As String = SqlGetExecuteScalar(myconn, r)
            If Not l Is Nothing Then
                Return -2
            End If

            ' Ten columns pair with ten values in order; lng and lat use invariant formatting, and
            ' the color uses ToArgb.
            r = "INSERT INTO points ( lng , lat , ptName , csn ,isVisible ,lineWidth ,lineColor ,lineType , isShowAll ,displayContent )   " & _
                        "VALUES  ( " & _
                pt.X.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & pt.Y.ToString(System.Globalization.CultureInfo.InvariantCulture) & ",'" & SqlStr(pt.PtName) & "'," & csn & ",'" & pt.IsVisible & "'," & pt.LineWidth & "," & _
                pt.LineColor.ToArgb & "," & pt.PointType & ",'" & pt.IsShowAll & "','" & SqlStr(pt.DisplayContent) & "' )"

            result = SqlExecuteNonQuery(myconn, r)

            Return result


        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdSavePtOld")

        End Try

        Return -1

    End Function
    ''' <summary>
    ''' Wrapper for emptying the pointsTmp staging table.
    ''' </summary>
    Public Function CmdDeletePtListOldFromPointTmp(dbStr As String) As Integer
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return CmdDeletePtListOldFromPointTmp(conn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdDeletePtListOldFromPointTmp")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' TRUNCATE removes every staged point row, including any not yet read by
    ''' CmdGetPtListOldFromPointTmp.
    ''' </summary>
    Public Function CmdDeletePtListOldFromPointTmp(myconn As SqlConnection) As Integer
        Try
            Dim r As String = "truncate table pointsTmp"

            Return SqlExecuteNonQuery(myconn, r)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdDeletePtListOldFromPointTmp")

        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Wrapper for reading the staged points.
    ''' </summary>
    Public Function CmdGetPtListOldFromPointTmp(dbStr As String) As List(Of MMLine)
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return CmdGetPtListOldFromPointTmp(conn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetPtListOldFromPointTmp")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Reads all of pointsTmp as MMLine items and copies oprState into DbOprState.
    ''' </summary>
    Public Function CmdGetPtListOldFromPointTmp(myconn As SqlConnection) As List(Of MMLine)
        Try
            Dim cmdTxt As String = "select * FROM pointsTmp"
            Using sqlReader As SqlDataReader = SqlGetReader(myconn, cmdTxt, "CmdGetPtListOldFromPointTmp")
                If sqlReader Is Nothing Then Return Nothing
                Dim l As MMLine
                Dim listPt As New List(Of MMLine)
                While sqlReader.Read
                    l = GetMMapPointFromReaderAsMMLine(sqlReader, "CmdGetPtListOldFromPointTmp")
                    If Not l Is Nothing Then
                        ' oprState is read after mapping. A failure here is caught by the outer
                        ' handler, and the whole list is lost.
                        l.DbOprState = sqlReader("oprState")
                        listPt.Add(l)
                    End If
                End While

                Return listPt
            End Using
        Catch ex As Exception

            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetPtListOldFromPointTmp")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Wrapper for the point list returned as MMLine items; an omitted ptName stays Nothing.
    ''' </summary>
    Public Function CmdGetPtListOldAsMMLine(csn As Integer, dbStr As String, Optional ptName As String = Nothing) As List(Of MMLine)
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return CmdGetPtListOldAsMMLine(csn, conn, ptName)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetPtListOldAsMMLine")
        End Try
        Return Nothing
    End Function
    Public Function CmdGetPtListOldAsMMLine(csn As Integer, myconn As SqlConnection, Optional ptName As String = Nothing) As List(Of MMLine)
        Try
            Dim cmdTxt As String = ""
            ' Without a name, this returns the center's points plus every shared point
            ' (isshowall=1), with no opt-in flag. With a name, it returns only the center's own
            ' point of that name, with no shared ones. CmdGetPtListOld, by contrast, includes
            ' shared points only when isShowAll is True.
            If ptName Is Nothing Then
                cmdTxt = "select * FROM points  WHERE  (csn = " & csn & " or isshowall=1)"
            Else
                cmdTxt = "select * FROM points  WHERE  (csn = " & csn & ") and ptName='" & SqlStr(ptName) & "'"
            End If
            Using sqlReader As SqlDataReader = SqlGetReader(myconn, cmdTxt, "CmdGetPtListOldAsMMLine")
                If sqlReader Is Nothing Then Return Nothing
                Dim m As MMLine
                Dim listPt As New List(Of MMLine)
                While sqlReader.Read
                    m = GetMMapPointFromReaderAsMMLine(sqlReader, "CmdGetPtListOldAsMMLine")
                    If Not m Is Nothing Then
                        listPt.Add(m)
                    End If
                End While

                Return listPt
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetPtListOldAsMMLine")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Wrapper for reading one point by serial number from any center.
    ''' </summary>
    Public Function CmdGetPtOldAsMMLine(dbStr As String, ptSn As Integer) As MMLine
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return CmdGetPtOldAsMMLine(conn, ptSn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetPtOldAsMMLine")
        End Try
        Return Nothing
    End Function
    Public Function CmdGetPtOldAsMMLine(myconn As SqlConnection, ptSn As Integer) As MMLine
        Try
            Dim cmdTxt As String = "select * FROM points  WHERE   ptSn=" & ptSn
            Using sqlReader As SqlDataReader = SqlGetReader(myconn, cmdTxt, "CmdGetPtOldAsMMLine")
                If sqlReader Is Nothing Then Return Nothing

                ' Returns from inside the loop, so only the first row is mapped. If nothing
                ' matches, the code after the loop returns Nothing.
                While sqlReader.Read
                    Return GetMMapPointFromReaderAsMMLine(sqlReader, "CmdGetPtOldAsMMLine")
                End While

                Return Nothing
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetPtOldAsMMLine")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Wrapper for reading one point by serial number within one center.
    ''' </summary>
    Public Function CmdGetPtOldAsMMLine(csn As Integer, dbStr As String, ptSn As Integer) As MMLine
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return CmdGetPtOldAsMMLine(csn, conn, ptSn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetPtOldAsMMLine")
        End Try
        Return Nothing
    End Function
    Public Function CmdGetPtOldAsMMLine(csn As Integer, myconn As SqlConnection, ptSn As Integer) As MMLine
        Try
            ' Adds the csn condition, so a point of another center comes back as Nothing even when
            ' the serial number exists.
            Dim cmdTxt As String = "select * FROM points  WHERE  (csn = " & csn & ") and ptSn=" & ptSn
            Using sqlReader As SqlDataReader = SqlGetReader(myconn, cmdTxt, "CmdGetPtOldAsMMLine")
                If sqlReader Is Nothing Then Return Nothing
                While sqlReader.Read
                    Return GetMMapPointFromReaderAsMMLine(sqlReader, "CmdGetPtOldAsMMLine")

                End While
                Return Nothing
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetPtOldAsMMLine")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Wrapper for the point list as MMapPoint items.
    ''' </summary>
    Public Function CmdGetPtListOld(csn As Integer, dbStr As String, Optional ptName As String = Nothing, Optional isShowAll As Boolean = False) As List(Of MMapPoint)
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return CmdGetPtListOld(csn, conn, ptName, isShowAll)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetPtListOld")
        End Try
        Return Nothing
    End Function

    Public Function CmdGetPtListOld(csn As Integer, myconn As SqlConnection, Optional ptName As String = Nothing, Optional isShowAll As Boolean = False) As List(Of MMapPoint)
        Try
            Dim cmdTxt As String = ""
            ' isShowAll matters only when ptName is Nothing. For example, csn 3 with isShowAll
            ' True queries "(csn = 3) or isShowAll='true'", which adds shared points from all
            ' centers.
            If ptName Is Nothing Then
                cmdTxt = "select * FROM points  WHERE  (csn = " & csn & ")"
                If isShowAll Then
                    cmdTxt = "select * FROM points  WHERE  (csn = " & csn & ") or isShowAll='true'"
                End If
            Else
                cmdTxt = "select * FROM points  WHERE  (csn = " & csn & ") and ptName='" & SqlStr(ptName) & "'"
            End If
            Using sqlReader As SqlDataReader = SqlGetReader(myconn, cmdTxt, "CmdGetPtListOld")
                If sqlReader Is Nothing Then Return Nothing
                Dim m As MMapPoint
                Dim listPt As New List(Of MMapPoint)
                While sqlReader.Read
                    m = GetMMapPointFromReader(sqlReader, "CmdGetPtListOld")
                    If Not m Is Nothing Then

                        listPt.Add(m)
                    End If
                End While

                Return listPt
            End Using
        Catch ex As Exception

            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdPtSqlOld")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Puts a points row into the generic MMLine shape with infoType set to Point. ptsn becomes sn,
    ''' and lng and lat are joined into one points string, so lng 116.4 and lat 39.9 give
    ''' "116.4//39.9". src names the calling method in the log text. Any failure yields Nothing, and
    ''' the callers skip it.
    ''' </summary>
    Public Function GetMMapPointFromReaderAsMMLine(r As System.Data.SqlClient.SqlDataReader, src As String) As MMLine
        Try
            Dim l As New MMLine
            With l

                .csn = r("csn")
                .isVisible = isBooleanDbNull(r, "isVisible")
                ' lineColor is stored as a signed ARGB integer: FromArgb(-65536), for example,
                ' gives opaque red.
                .lineColor = Drawing.Color.FromArgb(isIntDbNull(r, "lineColor"))
                .sn = r("ptsn")
                .lineWidth = isIntDbNull(r, "lineWidth")
                .lineType = isIntDbNull(r, "lineType")
                .infoName = Trim(r("ptName"))
                .points = r("lng") & "//" & r("lat")
                .infoType = EnumMapxObjectType.Point

                .DisplayContent = r("DisplayContent")
                .IsShowAll = r("IsShowAll")

            End With
            Return l
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetMMapPointFromReaderAsMMLine,src:" & src)

        End Try
        Return Nothing

    End Function
    ''' <summary>
    ''' Same points columns as the MMLine version, but kept as separate fields: ptsn goes into
    ''' LineSn, lineType into PointType, and lng and lat into X and Y.
    ''' </summary>
    Public Function GetMMapPointFromReader(r As System.Data.SqlClient.SqlDataReader, src As String) As MMapPoint
        Try
            Dim l As New MMapPoint
            With l
                .csn = r("csn")
                .IsVisible = isBooleanDbNull(r, "isVisible")
                .LineColor = Drawing.Color.FromArgb(isIntDbNull(r, "lineColor"))
                .LineSn = r("ptsn")
                .LineWidth = isIntDbNull(r, "lineWidth")
                .PointType = isIntDbNull(r, "lineType")
                .PtName = Trim(r("ptName"))
                .X = r("lng")
                .Y = r("lat")
                .IsShowAll = r("IsShowAll")
                .DisplayContent = r("DisplayContent")

            End With
            Return l
        Catch ex As Exception

            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetMMapPointFromReader,src:" & src)
        End Try
        Return Nothing

    End Function
    ''删除：自定义线表(RoadTmp)中的所有行。
    Public Function CmdDeleteLnListOldFromRoadTmp(dbstr As String) As Integer
        ' Wrapper for emptying the roadTmp staging table.
        Try
            Using conn As New SqlConnection(dbstr)
                conn.Open()
                Return CmdDeleteLnListOldFromRoadTmp(conn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdDeleteLnListOldFromRoadTmp")
        End Try
        Return -1
    End Function
    ''删除：自定义线表(RoadTmp)中的所有行。
    Public Function CmdDeleteLnListOldFromRoadTmp(sqlConn As SqlConnection) As Integer
        ' TRUNCATE clears every staged road at once, including any not yet read by
        ' CmdGetLnListOldFromRoadTmp.
        Try
            Dim md As String = String.Empty
            md = "truncate table roadTmp"

            Return SqlExecuteNonQuery(sqlConn, md)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdDeleteLnListOldFromRoadTmp")

        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Wrapper for reading the staged roads.
    ''' </summary>
    Public Function CmdGetLnListOldFromRoadTmp(dbstr As String) As List(Of MMLine)
        Try
            Using conn As New SqlConnection(dbstr)
                conn.Open()
                Return CmdGetLnListOldFromRoadTmp(conn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetLnListOldFromRoadTmp")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Reads all of roadTmp through GetRoadFromReader and attaches each row's oprState.
    ''' </summary>
    Public Function CmdGetLnListOldFromRoadTmp(sqlConn As SqlConnection) As List(Of MMLine)
        Try
            Dim md As String = String.Empty
            md = "select * FROM roadTmp"
            Using sqlReader As SqlDataReader = SqlGetReader(sqlConn, md, "CmdGetLnListOldFromRoadTmp")
                If sqlReader Is Nothing Then Return Nothing
                Dim l As MMLine
                Dim listMline As New List(Of MMLine)
                While sqlReader.Read
                    l = GetRoadFromReader(sqlReader)
                    If Not l Is Nothing Then
                        ' This read is outside the mapper's own Try, so a missing oprState column
                        ' discards the whole list.
                        l.DbOprState = sqlReader("oprState")
                        listMline.Add(l)
                    End If
                End While

                Return listMline
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetLnListOldFromRoadTmp")

        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Wrapper for reading one road of one center.
    ''' </summary>
    Public Function CmdGetLnOld(csn As Integer, dbstr As String, lineSn As Integer) As MMLine
        Try
            Using conn As New SqlConnection(dbstr)
                conn.Open()
                Return CmdGetLnOld(csn, conn, lineSn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetLnOld")
        End Try
        Return Nothing
    End Function
    Public Function CmdGetLnOld(csn As Integer, myconn As SqlConnection, lineSn As Integer) As MMLine
        Try
            ' Restricts to csn and returns only the first matching row, or Nothing when there is
            ' none.
            Dim cmdTxt As String = "select * FROM road  WHERE  (csn = " & csn & ") and roadsn=" & lineSn
            Using sqlReader As SqlDataReader = SqlGetReader(myconn, cmdTxt, "CmdGetLnOld")
                If sqlReader Is Nothing Then Return Nothing
                While sqlReader.Read
                    Return GetRoadFromReader(sqlReader)

                End While
                Return Nothing
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetLnOld")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Wrapper for reading one road by serial number alone.
    ''' </summary>
    Public Function CmdGetLnOld(dbstr As String, lineSn As Integer) As MMLine
        Try
            Using conn As New SqlConnection(dbstr)
                conn.Open()
                Return CmdGetLnOld(conn, lineSn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetLnOld")
        End Try
        Return Nothing
    End Function
    Public Function CmdGetLnOld(myconn As SqlConnection, lineSn As Integer) As MMLine
        Try
            ' Has no center filter, so any center's road with this serial number is returned.
            Dim cmdTxt As String = "select * FROM road  WHERE  roadsn=" & lineSn
            Using sqlReader As SqlDataReader = SqlGetReader(myconn, cmdTxt, "CmdGetLnOld")
                If sqlReader Is Nothing Then Return Nothing
                While sqlReader.Read
                    Return GetRoadFromReader(sqlReader)

                End While
                Return Nothing
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetLnOld")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Wrapper for the road list; it passes the optional name and sharing flag through.
    ''' </summary>
    Public Function CmdGetLnListOld(csn As Integer, dbstr As String, Optional roadName As String = Nothing, Optional isShowAll As Boolean = False) As List(Of MMLine)
        Try
            Using conn As New SqlConnection(dbstr)
                conn.Open()
                Return CmdGetLnListOld(csn, conn, roadName, isShowAll)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetLnListOld")
        End Try
        Return Nothing
    End Function
    Public Function CmdGetLnListOld(csn As Integer, myconn As SqlConnection, Optional roadName As String = Nothing, Optional isShowAll As Boolean = False) As List(Of MMLine)
        Try
            Dim cmdTxt As String = String.Empty
            ' A road name takes precedence: with it, isShowAll is ignored and only the center's
            ' own road of that name is returned. Without it, isShowAll True adds shared roads from
            ' other centers.
            If roadName Is Nothing Then
                cmdTxt = "select * FROM road  WHERE  (csn = " & csn & ")"
                If isShowAll Then
                    cmdTxt = "select * FROM road  WHERE  (csn = " & csn & ") or isShowAll='true'"
                End If
            Else
                cmdTxt = "select * FROM road  WHERE  (csn = " & csn & ") and roadname='" & SqlStr(roadName) & "'"
            End If
            Using sqlReader As SqlDataReader = SqlGetReader(myconn, cmdTxt, "CmdGetLnListOld")
                If sqlReader Is Nothing Then Return Nothing
                Dim l As MMLine
                Dim listMline As New List(Of MMLine)
                While sqlReader.Read
                    l = GetRoadFromReader(sqlReader)
                    If Not l Is Nothing Then

                        listMline.Add(l)
                    End If
                End While

                Return listMline
            End Using
        Catch ex As Exception

            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdLnSqlOld")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Wrapper for emptying the ZoneTmp staging table.
    ''' </summary>
    Public Function CmdDeleteZoneListOldFromZoneTmp(dbStr As String) As Integer
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return CmdDeleteZoneListOldFromZoneTmp(conn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdDeleteZoneListOldFromZoneTmp")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' TRUNCATE removes every staged zone row.
    ''' </summary>
    Public Function CmdDeleteZoneListOldFromZoneTmp(myconn As SqlConnection) As Integer
        Try
            Dim r As String = "truncate table ZoneTmp"

            Return SqlExecuteNonQuery(myconn, r)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdDeleteZoneListOldFromZoneTmp")

        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Wrapper for reading the staged zones.
    ''' </summary>
    Public Function CmdGetZoneListOldFromZoneTmp(dbStr As String) As List(Of MMLine)
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return CmdGetZoneListOldFromZoneTmp(conn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetZoneListOldFromZoneTmp")
        End Try
        Return Nothing
    End Function
    Public Function CmdGetZoneListOldFromZoneTmp(myconn As SqlConnection) As List(Of MMLine)
        Try
            Dim cmdTxt As String = "select * FROM ZoneTmp"
            Using sqlReader As SqlDataReader = SqlGetReader(myconn, cmdTxt, "CmdGetZoneListOldFromZoneTmp")
                If sqlReader Is Nothing Then Return Nothing
                Dim l As MMLine
                Dim listMline As New List(Of MMLine)
                While sqlReader.Read
                    ' Passing False skips createDate, centerX and centerY, so those three fields
                    ' keep their default values for staged zones.
                    l = GetZoneFromReader(sqlReader, False)
                    If Not l Is Nothing Then
                        l.DbOprState = sqlReader("oprState")
                        listMline.Add(l)
                    End If
                End While

                Return listMline
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetZoneListOldFromZoneTmp")

        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Wrapper for the zone search by partial name.
    ''' </summary>
    Public Function CmdGetZoneListOldByZoneNameLike(dbStr As String, zoneName As String) As List(Of MMLine)
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return CmdGetZoneListOldByZoneNameLike(conn, zoneName)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetZoneListOldByZoneNameLike")
        End Try
        Return Nothing
    End Function
    Public Function CmdGetZoneListOldByZoneNameLike(myconn As SqlConnection, zoneName As String) As List(Of MMLine)
        Try
            Dim r As String = String.Empty
            ' The trimmed name is wrapped in % on both sides, and no center filter applies. SqlStr
            ' escapes only quotes, so % and _ typed by the user still act as LIKE wildcards: "a_b"
            ' also matches "axb".
            r = "select * from Zone  WHERE ZoneName like '%" & SqlStr(Trim(zoneName)) & "%'"

            Using sqlReader As SqlDataReader = SqlGetReader(myconn, r, "CmdGetZoneListOldByZoneNameLike")
                If sqlReader Is Nothing Then Return Nothing
                Dim l As MMLine
                Dim listMline As New List(Of MMLine)
                While sqlReader.Read
                    l = GetZoneFromReader(sqlReader, True)
                    If Not l Is Nothing Then
                        listMline.Add(l)
                    End If
                End While

                Return listMline
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetZoneListOldByZoneNameLike")

        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Wrapper for the exact-name zone search.
    ''' </summary>
    Public Function CmdGetZoneListOldByZoneName(dbStr As String, zoneName As String) As List(Of MMLine)
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return CmdGetZoneListOldByZoneName(conn, zoneName)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetZoneListOldByZoneName")
        End Try
        Return Nothing
    End Function
    Public Function CmdGetZoneListOldByZoneName(myconn As SqlConnection, zoneName As String) As List(Of MMLine)
        Try
            Dim r As String = String.Empty
            ' Matches the exact name in all centers, so the list can hold one zone per center that
            ' uses the name.
            r = "select * from Zone  WHERE ZoneName='" & SqlStr(zoneName) & "'"

            Using sqlReader As SqlDataReader = SqlGetReader(myconn, r, "CmdGetZoneListOldByZoneName")
                If sqlReader Is Nothing Then Return Nothing
                Dim l As MMLine
                Dim listMline As New List(Of MMLine)
                While sqlReader.Read
                    l = GetZoneFromReader(sqlReader, True)
                    If Not l Is Nothing Then
                        listMline.Add(l)
                    End If
                End While

                Return listMline
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetZoneListOldByZoneName")

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Wrapper for reading one zone of one center.
    ''' </summary>
    Public Function CmdGetZoneOld(csn As Integer, dbStr As String, zoneSn As Integer) As MMLine
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return CmdGetZoneOld(csn, conn, zoneSn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetZoneOld")
        End Try
        Return Nothing
    End Function
    Public Function CmdGetZoneOld(csn As Integer, myconn As SqlConnection, zoneSn As Integer) As MMLine
        Try
            ' Limits the read to csn and returns the first row, including its center and creation
            ' date.
            Dim cmdTxt As String = "select * FROM Zone  WHERE  (csn = " & csn & ") and zoneSn=" & zoneSn
            Using sqlReader As SqlDataReader = SqlGetReader(myconn, cmdTxt, "CmdGetZoneOld")
                If sqlReader Is Nothing Then Return Nothing
                While sqlReader.Read
                    Return GetZoneFromReader(sqlReader, True)

                End While
                Return Nothing
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetZoneOld")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Wrapper for reading one zone by serial number alone.
    ''' </summary>
    Public Function CmdGetZoneOld(dbStr As String, zoneSn As Integer) As MMLine
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return CmdGetZoneOld(conn, zoneSn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetZoneOld")
        End Try
        Return Nothing
    End Function
    Public Function CmdGetZoneOld(myconn As SqlConnection, zoneSn As Integer) As MMLine
        Try
            ' Has no center filter, and returns the first zone with this serial number.
            Dim cmdTxt As String = "select * FROM Zone  WHERE  zoneSn=" & zoneSn
            Using sqlReader As SqlDataReader = SqlGetReader(myconn, cmdTxt, "CmdGetZoneOld")
                If sqlReader Is Nothing Then Return Nothing
                While sqlReader.Read
                    Return GetZoneFromReader(sqlReader, True)

                End While
                Return Nothing
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetZoneOld")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Wrapper that passes isShare as isShowAll. isAllZones is left False, so this path cannot list
    ''' every zone.
    ''' </summary>
    Public Function CmdGetZoneListOldByZoneSn(csn As Integer, dbStr As String, Optional zoneSn As Integer = -1, Optional isShare As Boolean = False) As List(Of MMLine)
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return CmdGetZoneListOldByZoneSn(csn, conn, zoneSn, isShare)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetZoneListOldByZoneSn")
        End Try
        Return Nothing
    End Function

    Public Function CmdGetZoneListOldByZoneSn(csn As Integer, myconn As SqlConnection, Optional zoneSn As Integer = -1, Optional isShowAll As Boolean = False, Optional isAllZones As Boolean = False) As List(Of MMLine)

        Try
            Dim cmdTxt As String = String.Empty
            ' Branch order matters: isAllZones overrides everything and reads every Zone row.
            ' Next, zoneSn -1 (the default) lists the center's zones, plus shared ones when
            ' isShowAll is True. Any other zoneSn selects that zone only if it belongs to csn.
            If isAllZones Then
                cmdTxt = "select * FROM Zone  "

            Else
                If zoneSn = -1 Then
                    cmdTxt = "select * FROM Zone  WHERE  (csn = " & csn & ")"
                    If isShowAll Then
                        cmdTxt = "select * FROM Zone  WHERE  csn = " & csn & "  or isShowAll='true'"
                    End If
                Else
                    cmdTxt = "select * FROM Zone  WHERE  (csn = " & csn & ") and Zonesn=" & zoneSn
                End If
            End If
            Using sqlReader As SqlDataReader = SqlGetReader(myconn, cmdTxt, "CmdGetZoneListOld")
                If sqlReader Is Nothing Then Return Nothing
                Dim l As MMLine
                Dim listMline As New List(Of MMLine)
                While sqlReader.Read
                    l = GetZoneFromReader(sqlReader, True)
                    If Not l Is Nothing Then

                        listMline.Add(l)
                    End If
                End While

                Return listMline
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetZoneListOld")

        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Wrapper for the zone lookup by serial number without a center.
    ''' </summary>
    Public Function CmdGetZoneListOldByZoneSn(dbStr As String, zonesn As Integer) As List(Of MMLine)
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return CmdGetZoneListOldByZoneSn(conn, zonesn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetZoneListOldByZoneSn")

        End Try
        Return Nothing
    End Function

    Public Function CmdGetZoneListOldByZoneSn(myconn As SqlConnection, zonesn As Integer) As List(Of MMLine)

        Try
            Dim cmdTxt As String = String.Empty
            ' Returns a list that holds the matching zone of any center, or is empty when there is
            ' none. CmdDeleteZoneBySnOld uses the csn overload instead.
            cmdTxt = "select * FROM Zone  WHERE   Zonesn=" & zonesn
            Using sqlReader As SqlDataReader = SqlGetReader(myconn, cmdTxt, "CmdGetZoneListOld")
                If sqlReader Is Nothing Then Return Nothing
                Dim l As MMLine
                Dim listMline As New List(Of MMLine)
                While sqlReader.Read
                    l = GetZoneFromReader(sqlReader, True)
                    If Not l Is Nothing Then
                        listMline.Add(l)
                    End If
                End While
                Return listMline
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetZoneListOld")

        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Wrapper for listing zones by company identifier.
    ''' </summary>
    Public Function CmdGetZoneListOldByCompanyid(dbStr As String, companyID As String) As List(Of MMLine)
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return CmdGetZoneListOldByCompanyid(conn, companyID)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetZoneListOldByCompanyid")
        End Try
        Return Nothing
    End Function

    '获取指定公司的所有自定义区域
    Public Function CmdGetZoneListOldByCompanyid(myconn As SqlConnection, companyId As String) As List(Of MMLine)
        Try
            ' Zones are linked to the company through UserInfo.Centersn, matched on ContactUser. A
            ' zone appears once for each UserInfo row that matches, so two matching users on the
            ' same center return that center's zones twice.
            Dim cmdTxt As String = "SELECT     Zone.* " & _
          " FROM       Zone INNER JOIN  UserInfo ON Zone.csn = UserInfo.Centersn " & _
           " WHERE     (UserInfo.ContactUser = '" & SqlStr(companyId) & "')"

            Using sqlReader As SqlDataReader = SqlGetReader(myconn, cmdTxt, "CmdGetZoneListOldByCompanyid")
                If sqlReader Is Nothing Then Return Nothing
                Dim l As MMLine
                Dim listMline As New List(Of MMLine)
                While sqlReader.Read
                    l = GetZoneFromReader(sqlReader, True)
                    If Not l Is Nothing Then

                        listMline.Add(l)
                    End If
                End While
                Return listMline
            End Using
        Catch ex As Exception

            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetZoneListOldByCompanyid" & ex.StackTrace)

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Wrapper that passes isShare as isShowAll and never sets isAllZones.
    ''' </summary>
    Public Function CmdGetZoneListOld(csn As Integer, dbStr As String, Optional zoneName As String = Nothing, Optional isShare As Boolean = False) As List(Of MMLine)
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return CmdGetZoneListOld(csn, conn, zoneName, isShare)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetZoneListOld")
        End Try
        Return Nothing
    End Function
    Public Function CmdGetZoneListOld(csn As Integer, myconn As SqlConnection, Optional zoneName As String = Nothing, Optional isShowAll As Boolean = False, Optional isAllZones As Boolean = False) As List(Of MMLine)

        Try
            Dim cmdTxt As String = String.Empty
            ' Same precedence as the serial-number variant, with the name in place of zoneSn:
            ' isAllZones first, then the absent name (with optional shared zones), then the exact
            ' name within csn.
            If isAllZones Then
                cmdTxt = "select * FROM Zone  "

            Else
                If zoneName Is Nothing Then
                    cmdTxt = "select * FROM Zone  WHERE  (csn = " & csn & ")"
                    If isShowAll Then
                        cmdTxt = "select * FROM Zone  WHERE  csn = " & csn & "  or isShowAll='true'"
                    End If
                Else
                    cmdTxt = "select * FROM Zone  WHERE  (csn = " & csn & ") and ZoneName='" & SqlStr(zoneName) & "'"
                End If
            End If
            Using sqlReader As SqlDataReader = SqlGetReader(myconn, cmdTxt, "CmdGetZoneListOld")
                If sqlReader Is Nothing Then Return Nothing
                Dim l As MMLine
                Dim listMline As New List(Of MMLine)
                While sqlReader.Read
                    l = GetZoneFromReader(sqlReader, True)
                    If Not l Is Nothing Then

                        listMline.Add(l)
                    End If
                End While

                Return listMline
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetZoneListOld")

        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Maps a Zone or ZoneTmp row onto MMLine with infoType set to Region, using the zonePts text
    ''' as the points string. Mapping failures are logged with the stack trace and produce Nothing,
    ''' which the list readers skip.
    ''' </summary>
    Public Function GetZoneFromReader(r As System.Data.SqlClient.SqlDataReader, Optional isContainsCenter As Boolean = True) As MMLine
        Try
            Dim l As New MMLine
            With l

                .csn = r("CSN")
                .isVisible = isBooleanDbNull(r, "isVisible")
                .lineColor = Drawing.Color.FromArgb(isIntDbNull(r, "lineColor"))
                .infoName = Trim(r("ZoneName"))
                .sn = r("ZoneSN")
                .lineType = isIntDbNull(r, "lineType")
                .lineWidth = isIntDbNull(r, "lineWidth")
                .points = Trim(r("zonePts"))
                .infoType = EnumMapxObjectType.Region
                .IsShowAll = r("IsShowAll")
                .DisplayContent = r("DisplayContent")
                ' Callers pass False for rows read from ZoneTmp, and True for Zone reads, where
                ' createDate, centerX and centerY are filled.
                If isContainsCenter Then
                    .createDate = r("createDate")
                    .centerX = r("centerX")
                    .centerY = r("centerY")
                End If

            End With
            Return l
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetZoneFromReader" & ex.StackTrace)
        End Try
        Return Nothing

    End Function
    ''' <summary>
    ''' Maps a road or roadTmp row onto MMLine with infoType set to Line. RoadPoints is trimmed into
    ''' points, and the color comes back from the stored ARGB integer. It has no center-point or
    ''' date branch.
    ''' </summary>
    Public Function GetRoadFromReader(r As System.Data.SqlClient.SqlDataReader) As MMLine
        Try
            Dim l As New MMLine
            With l

                .csn = r("CSN")
                .isVisible = isBooleanDbNull(r, "isVisible")
                .lineColor = Drawing.Color.FromArgb(isIntDbNull(r, "lineColor"))
                .infoName = Trim(r("RoadName"))
                .sn = r("RoadSn")
                .lineType = isIntDbNull(r, "lineType")
                .lineWidth = isIntDbNull(r, "lineWidth")
                .points = Trim(r("RoadPoints"))
                .infoType = EnumMapxObjectType.Line

                .IsShowAll = r("IsShowAll")
                .DisplayContent = r("DisplayContent")
            End With
            Return l
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetRoadFromReader")
        End Try
        Return Nothing

    End Function

    ''' <summary>
    ''' Wrapper for deleting an infoPoints row.
    ''' </summary>
    Public Function DeleteMMLineBySn(csn As Integer, dbStr As String, mml As MMLine) As Integer
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return DeleteMMLineBySn(csn, conn, mml)
            End Using

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteMMLineBySn")
        End Try
        Return -1
    End Function
    Public Function DeleteMMLineBySn(csn As Integer, sqlConn As SqlConnection, mml As MMLine) As Integer
        Try
            ' Deletes the infoPoints row whose sn equals mml.sn; no other field of mml takes part
            ' in the condition.
            Dim sql As String = "DELETE FROM infoPoints WHERE sn = " & mml.sn
            Return SqlExecuteNonQuery(sqlConn, sql)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteMMLineBySn")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Wrapper for updating an infoPoints row.
    ''' </summary>
    Public Function UpdateMMLineBySn(csn As Integer, dbStr As String, mml As MMLine) As Integer
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return UpdateMMLineBySn(csn, conn, mml)
            End Using

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateMMLineBySn")
        End Try
        Return -1
    End Function

    Public Function UpdateMMLineBySn(csn As Integer, sqlConn As SqlConnection, mml As MMLine) As Integer
        Try
            With mml
                ' ty holds infoType as an Integer, the form stored in the infoType column and cast
                ' back by GetMMLineFromReader. The row's csn is rewritten from mml.csn, and the
                ' row is located by sn alone.
                Dim ty As Integer = .infoType
                Dim sql As String = "UPDATE infoPoints SET infoName ='" & SqlStr(.infoName) & _
                                  "', points ='" & SqlStr(.points) & "', csn =" & .csn & _
                                  ", isVisible ='" & .isVisible & "', lineColor =" & .LineColorInt & _
                                  ", lineType =" & .lineType & ", lineWidth =" & .lineWidth & ", infoType =" & _
                                  ty & " , isShowAll='" & .IsShowAll & "' , displayContent='" & SqlStr(.DisplayContent) & "'where sn=" & .sn


                Return SqlExecuteNonQuery(sqlConn, sql)
            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateMMLineBySn")
        End Try
        Return -1
    End Function


    ''' <summary>
    ''' Wrapper for inserting an infoPoints row.
    ''' </summary>
    Public Function InsertMMLine(csn As Integer, dbStr As String, mml As MMLine) As Integer
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return InsertMMLine(csn, conn, mml)
            End Using

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertMMLine")
        End Try
        Return -1
    End Function

    Public Function InsertMMLine(csn As Integer, sqlConn As SqlConnection, mml As MMLine) As Integer
        Try
            With mml
                Dim ty As Integer = .infoType
                ' Ten columns pair with ten values. csn comes from mml.csn, and the color comes
                ' from LineColorInt rather than ToArgb.
                Dim sql As String = "INSERT INTO infoPoints (infoName, points, csn, isVisible, lineColor, lineType, lineWidth, infoType , isShowAll ,displayContent) " & _
                    "VALUES ('" & SqlStr(.infoName) & "','" & SqlStr(.points) & "'," & .csn & ",'" & _
                        .isVisible & "'," & .LineColorInt & "," & .lineType & "," & .lineWidth & "," & ty & ",'" & .IsShowAll & "','" & SqlStr(.DisplayContent) & "' )"
                Return SqlExecuteNonQuery(sqlConn, sql)

            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertMMLine")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Wrapper for listing infoPoints rows of one center.
    ''' </summary>
    Public Function GetMMLinesByCentersn(csn As Integer, infoType As EnumMapxObjectType, dbStr As String) As List(Of MMLine)
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return GetMMLinesByCentersn(csn, infoType, conn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetMMLinesByCentersn")
        End Try
        Return Nothing
    End Function
    Public Function GetMMLinesByCentersn(csn As Integer, infoType As EnumMapxObjectType, sqlConn As SqlConnection) As List(Of MMLine)
        Try
            Dim ty As Integer = infoType
            ' EnumMapxObjectType.all clears the type filter. Any other value adds " and infoType="
            ' plus its integer value, so csn 7 with all becomes "select * from infoPoints where
            ' csn=7".
            Dim tys As String = " and infoType=" & ty
            If infoType = EnumMapxObjectType.all Then
                tys = ""
            End If
            Dim sql As String = "select * from infoPoints where csn=" & csn & tys
            Using r As SqlDataReader = SqlGetReader(sqlConn, sql, "GetMMLinesByCentersn")
                Dim l As MMLine
                Dim listMML As New List(Of MMLine)
                While r.Read
                    l = GetMMLineFromReader(r)
                    If Not l Is Nothing Then
                        listMML.Add(l)
                    End If
                End While

                Return listMML
            End Using

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetMMLinesByCentersn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads an infoPoints row back into MMLine. infoType and the color integer are assigned
    ''' directly from the stored values, and createDate goes through isDateDbNull. Any other
    ''' conversion failure yields Nothing.
    ''' </summary>
    Public Function GetMMLineFromReader(r As System.Data.SqlClient.SqlDataReader) As MMLine
        Try
            Dim l As New MMLine

            With l
                .createDate = isDateDbNull(r, "createDate")
                .csn = r("csn")
                .infoName = r("infoName")
                .infoType = r("infoType")
                .isVisible = r("isVisible")
                .LineColorInt = r("lineColor")
                .lineType = r("lineType")
                .lineWidth = r("lineWidth")
                .points = r("points")
                .sn = r("sn")
                .IsShowAll = r("IsShowAll")
                .DisplayContent = r("DisplayContent")
            End With
            Return l
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetMMLineFromReader")
        End Try
        Return Nothing

    End Function

    '单引号转义后放入SQL字符串
    Private Shared Function SqlStr(value As String) As String
        ' Doubles every single quote so the value stays inside the quoted SQL literal it is
        ' concatenated into: it's becomes it''s, which the server reads back as it's. Nothing is
        ' returned unchanged, and VB's & turns it into an empty string, giving ''.
        If value Is Nothing Then Return value
        Return value.Replace("'", "''")
    End Function
End Class
End Namespace
