' Keeps an in-memory cache of ClassInfoPoint records, keyed by trimmed TerminalID and ignoring
' letter case, and maps rows of the infopoint table to and from that type. SelectAll fills the
' cache in bulk and SelectInfoPointByTid fills it one record at a time, both through
' GetInfoPointFromReader. The Get..., Delete..., UpDate... and WriteToDB methods work on the
' database directly and leave the cache alone. GetGuanWangRoadListFromMemory reads the cache, or
' an array the caller supplies, and orders each guanWangNo group along the links in nextJings.
' Overloads that take dbStr open a short-lived connection when they need the database and delegate
' to the SqlConnection overload. Public methods log exceptions and return Nothing, False or -1
' instead of throwing, except UpdateInfoPoint and GetInfoPointIndexByJingBianHao.
Imports System.Data.SqlClient
Imports WindowsControlLibrary.ModuleSql
''' <summary>
''' The infoPointList field is a synchronized Hashtable with an OrdinalIgnoreCase comparer. Single
''' reads and writes are serialized, and keys that differ only in letter case collide. Enumerating
''' it needs SyncRoot held, which is why the copy in GetGuanWangRoadListFromMemory takes the lock.
''' </summary>
Public Class ClassInfoPointManager
    ''' <summary>
    ''' key=tid
    ''' </summary>
    Private infoPointList As Hashtable = Hashtable.Synchronized(New Hashtable(StringComparer.OrdinalIgnoreCase))

    ''' <summary>
    ''' Groups points by guanWangNo and orders each group so that a point comes before the points
    ''' its nextJings names. Take A.nextJings="B", B.nextJings="C", with gw in the order C, B, A. C
    ''' has no links and is skipped. B places itself, then C after it, giving [B, C]. B's upstream
    ''' point A then goes before B, giving [A, B, C]. A point only enters a list through such a
    ''' link, so an unlinked point is left out, and a group with no links gives an empty list.
    ''' Returns Nothing after logging if anything throws.
    ''' </summary>
    Public Function GetGuanWangRoadListFromMemory(_ipList As ClassInfoPoint()) As SortedDictionary(Of String, List(Of ClassInfoPoint))
        Try
            ' Sized to the cache count, and resized under the cache lock so CopyTo can fill it;
            ' when _ipList is given, this array is discarded.
            Dim ipList(infoPointList.Count - 1) As ClassInfoPoint

            ' A caller-supplied array is used as is, and the cache is neither read nor locked.
            If _ipList IsNot Nothing Then
                ipList = _ipList
            Else
                SyncLock infoPointList.SyncRoot
                    ReDim ipList(infoPointList.Count - 1)
                    infoPointList.Values.CopyTo(ipList, 0)
                End SyncLock
            End If

            ' Each distinct guanWangNo becomes one key. An empty one is skipped below, so its
            ' points appear in no group.
            Dim allGuanWangNoArr As List(Of String) = (From ip In ipList Select ip.guanWangNo).Distinct.ToList

            Dim theGuanWangList As New SortedDictionary(Of String, List(Of ClassInfoPoint))

            For Each strGuanWangNo As String In allGuanWangNoArr
                If strGuanWangNo.Length > 0 Then
                    ' gw keeps this group's points in input order. Links are resolved only inside
                    ' the group, so a nextJings entry that names a point with another guanWangNo
                    ' is ignored.
                    Dim gw As List(Of ClassInfoPoint) = (From ip In ipList Select ip Where ip.guanWangNo = strGuanWangNo).ToList
                    Dim sortedGw As New List(Of ClassInfoPoint)
                    For Each ip In gw
                        ' Entries are comma separated and trimmed. Empty entries, such as those
                        ' from an empty string or a trailing comma, are skipped.
                        Dim strNextJingsArr() As String = ip.nextJings.Split(CChar(","))

                        For Each str As String In strNextJingsArr
                            str = Trim(str)
                            If str.Length > 0 Then
                                ' Several points may share a jingBianHao, so each downstream match
                                ' is handled in turn.
                                Dim nextInfoPoints As List(Of ClassInfoPoint) = GetNextInfoPoint(str, gw)
                                If nextInfoPoints IsNot Nothing Then
                                    For Each ipNext As ClassInfoPoint In nextInfoPoints
                                        ' Seeds the list with the first point that has a
                                        ' resolvable link, so later placements have an anchor to
                                        ' measure from.
                                        If sortedGw.Count = 0 Then sortedGw.Add(ip)
                                        ' Placement rule: a point goes right before its downstream
                                        ' neighbour and right after its upstream one. If neither
                                        ' point of a pair is placed yet, the upstream one is
                                        ' appended here and the downstream one goes right after
                                        ' it.
                                        Dim index As Integer = Me.GetInfoPointIndexByJingBianHao(ip.jingBianHao, sortedGw)
                                        ' Every insertion happens only after an index lookup
                                        ' returns -1 for that point. So each jingBianHao appears
                                        ' at most once in sortedGw, and a later point with a
                                        ' duplicate jingBianHao is never added.
                                        If index = -1 Then
                                            'not exist,insert to sortedgw
                                            index = Me.GetInfoPointIndexByJingBianHao(ipNext.jingBianHao, sortedGw)

                                            If index <> -1 Then
                                                sortedGw.Insert(index, ip)
                                            Else

                                                sortedGw.Add(ip)
                                            End If

                                        End If

                                        index = Me.GetInfoPointIndexByJingBianHao(ipNext.jingBianHao, sortedGw)
                                        If index = -1 Then
                                            index = Me.GetInfoPointIndexByJingBianHao(ip.jingBianHao, sortedGw)
                                            If index <> -1 Then
                                                ' index + 1 puts the downstream point directly after
                                                ' ip and shifts whatever was there one place later.
                                                sortedGw.Insert(index + 1, ipNext)
                                            End If
                                        End If

                                    Next
                                End If
                                ' This block sits inside the loop over nextJings entries. It runs
                                ' once for each non-empty entry and never runs for a point whose
                                ' nextJings has none.
                                Dim upInfoPoints As List(Of ClassInfoPoint) = GetUpInfoPoint(ip.jingBianHao, gw)
                                If upInfoPoints IsNot Nothing Then
                                    For Each ipUp As ClassInfoPoint In upInfoPoints
                                        If sortedGw.Count = 0 Then sortedGw.Add(ip)
                                        Dim index As Integer = Me.GetInfoPointIndexByJingBianHao(ip.jingBianHao, sortedGw)
                                        ' Unlike the downstream case, ip is not appended when ipUp
                                        ' is also missing. Such a pair stays out until a later
                                        ' link places one of its two points.
                                        If index = -1 Then
                                            'not exist,insert to sortedgw
                                            index = Me.GetInfoPointIndexByJingBianHao(ipUp.jingBianHao, sortedGw)
                                            If index <> -1 Then
                                                ' index + 1 puts ip directly after its upstream
                                                ' point.
                                                sortedGw.Insert(index + 1, ip)
                                            End If

                                        End If

                                        index = Me.GetInfoPointIndexByJingBianHao(ipUp.jingBianHao, sortedGw)
                                        If index = -1 Then
                                            index = Me.GetInfoPointIndexByJingBianHao(ip.jingBianHao, sortedGw)
                                            If index <> -1 Then
                                                ' Inserting at ip's own index puts the upstream
                                                ' point directly before ip.
                                                sortedGw.Insert(index, ipUp)
                                            End If
                                        End If

                                    Next
                                End If
                            End If
                        Next
                    Next
                    ' Add would throw on a repeated key; that cannot happen here because
                    ' allGuanWangNoArr holds distinct values.
                    theGuanWangList.Add(strGuanWangNo, sortedGw)
                End If
            Next
            Return theGuanWangList
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetGuanWangRoadListFromMemory" & ex.StackTrace)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Linear scan that returns the position of the first point with the given jingBianHao. It
    ''' returns -1 when none matches or the list is empty. The placement steps treat -1 as meaning
    ''' not yet placed.
    ''' </summary>
    Public Function GetInfoPointIndexByJingBianHao(jingBianHao As String, sortedGw As List(Of ClassInfoPoint)) As Integer
        Dim index As Integer = 0
        While index < sortedGw.Count
            If sortedGw.Item(index).jingBianHao = jingBianHao Then
                Return index
            End If
            index += 1
        End While
        Return -1

    End Function


    ''' <summary>
    ''' Returns every point in ipList whose own jingBianHao equals the given nextJings entry. The
    ''' list is empty when none match.
    ''' </summary>
    Private Function GetNextInfoPoint(jingBianHao As String, ipList As List(Of ClassInfoPoint)) As List(Of ClassInfoPoint)
        Return (From ip In ipList Select ip Where ip.jingBianHao = jingBianHao).ToList
    End Function

    ''' <summary>
    ''' Returns the points whose nextJings entries, split on commas and trimmed, include
    ''' jingBianHao. These are the points that link to it.
    ''' </summary>
    Private Function GetUpInfoPoint(jingBianHao As String, ipList As List(Of ClassInfoPoint)) As List(Of ClassInfoPoint)
        Return (From ip In ipList Select ip Where ip.nextJings.Split(CChar(",")).Any(Function(s) Trim(s) = jingBianHao)).ToList

    End Function

    ''' <summary>
    ''' Cache-first lookup. It trims tid and returns the cached point if there is one. Otherwise it
    ''' loads the point through the Boolean overload and reads the cache again. That overload can
    ''' report success without finding a row; the Hashtable indexer then yields Nothing for the
    ''' missing key. So Nothing covers both not found and failed.
    ''' </summary>
    Public Function SelectInfoPointByTid(tid As String, dbStr As String, isForceDb As Boolean) As ClassInfoPoint
        Try
            tid = Trim(tid)
            If infoPointList.ContainsKey(tid) Then
                Return CType(infoPointList.Item(tid), ClassInfoPoint)
            Else
                Dim sucs As Boolean = SelectInfoPointByTid(tid, dbStr)
                If sucs Then
                    Return CType(infoPointList.Item(tid), ClassInfoPoint)
                Else
                    Return Nothing
                End If
            End If

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SelectInfoPointByTid")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Query single ClassInfoPoint
    ''' </summary>
    Public Function SelectInfoPointByTid(tid As String, sqlConn As SqlClient.SqlConnection, isForceDb As Boolean) As ClassInfoPoint
        ' Same cache-first lookup as the dbStr form, but it uses a connection the caller owns and
        ' has already opened.
        Try
            tid = Trim(tid)
            If infoPointList.ContainsKey(tid) Then
                Return CType(infoPointList.Item(tid), ClassInfoPoint)
            Else
                Dim sucs As Boolean = SelectInfoPointByTid(tid, sqlConn)
                If sucs Then
                    Return CType(infoPointList.Item(tid), ClassInfoPoint)
                Else
                    Return Nothing
                End If
            End If

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SelectInfoPointByTid")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The connection lives only for this load and is disposed on leaving the Using. If connecting
    ''' fails, the failure is logged and the function ends with no Return, which yields False, the
    ''' Boolean default.
    ''' </summary>
    Public Function SelectInfoPointByTid(tid As String, dbStr As String) As Boolean
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return SelectInfoPointByTid(tid, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SelectInfoPointByTid")
        End Try
    End Function

    ''' <summary>
    ''' Puts ip into the cache without touching the database. An existing entry is found by trimmed
    ''' tid and replaced. A new entry is keyed by ip.TerminalID instead, so later lookups by tid
    ''' find it only if ip.TerminalID equals the trimmed tid, ignoring case. If ip.TerminalID is
    ''' already a key while tid is not, Hashtable.Add throws. That exception reaches the caller,
    ''' since this method has no handler.
    ''' </summary>
    Public Sub UpdateInfoPoint(tid As String, ip As ClassInfoPoint)
        tid = Trim(tid)
        If infoPointList.ContainsKey(tid) Then
            infoPointList.Item(tid) = ip
        Else
            infoPointList.Add(ip.TerminalID, ip)
        End If
    End Sub
    ''' <summary>
    ''' 根据井编号查询
    ''' </summary>
    ''' <param name="bianHao">井编号</param>
    Public Function GetInfoPointByBianHao(bianHao As String, sqlConn As SqlClient.SqlConnection) As ClassInfoPoint
        ' Returns the first row with this exact jingBianHao that converts. Rows that
        ' GetInfoPointFromReader rejects are passed over, and Nothing covers both no match and an
        ' error.
        Try
            ' Single quotes are doubled so the value stays inside the SQL string literal.
            Dim sqlStr As String = "select * from infopoint where jingBianHao='" & Replace(Trim(bianHao), "'", "''") & "'"
            Using reader As SqlDataReader = ModuleSql.SqlGetReader(sqlConn, sqlStr, "GetInfoPointByBianHao")
                While reader.Read
                    Dim ipTmp As ClassInfoPoint = GetInfoPointFromReader(reader)
                    If ipTmp IsNot Nothing Then
                        Return ipTmp
                    End If
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetInfoPointByBianHao")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 根据井编号查询
    ''' </summary>
    ''' <param name="bianHao">井编号</param>
    Public Function GetInfoPointListByBianHao(bianHao As String, sqlConn As SqlClient.SqlConnection) As List(Of ClassInfoPoint)
        ' Substring match: the trimmed value is wrapped in % on both sides, and any % or _ inside
        ' it still acts as a LIKE wildcard. Returns an empty list when nothing matches, and
        ' Nothing only on an error.
        Try
            Dim sqlStr As String = "select * from infopoint where jingBianHao like '%" & Replace(Trim(bianHao), "'", "''") & "%'"
            Using reader As SqlDataReader = ModuleSql.SqlGetReader(sqlConn, sqlStr, "GetInfoPointByBianHao")

                Dim ipList As New List(Of ClassInfoPoint)
                While reader.Read
                    Dim ipTmp As ClassInfoPoint = GetInfoPointFromReader(reader)
                    If ipTmp IsNot Nothing Then
                        ipList.Add(ipTmp)
                    End If
                End While
                Return ipList
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetInfoPointListByBianHao")
        End Try
        Return Nothing
    End Function


    Public Function GetInfoPointBySn(sn As Integer, sqlConn As SqlClient.SqlConnection) As ClassInfoPoint
        Try
            ' sn is an Integer, so it is concatenated without quotes.
            Dim sqlStr As String = "select * from infopoint where sn=" & sn
            Using reader As SqlDataReader = ModuleSql.SqlGetReader(sqlConn, sqlStr, "GetInfoPointBySn")
                While reader.Read
                    Dim ipTmp As ClassInfoPoint = GetInfoPointFromReader(reader)
                    If ipTmp IsNot Nothing Then
                        Return ipTmp
                    End If
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetInfoPointBySn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The cache is not updated, so a deleted point stays in infoPointList until SelectAll clears
    ''' and reloads it.
    ''' </summary>
    Public Function DeleteInfoPointBySn(sn As Integer, sqlConn As SqlClient.SqlConnection) As Integer
        Try
            Dim sqlStr As String = "delete from infopoint where sn=" & sn

            Return ModuleSql.SqlExecuteNonQuery(sqlConn, sqlStr)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteInfoPointBySn")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Reads straight from the table, bypassing the cache, and returns the first row that converts.
    ''' </summary>
    Public Function GetInfoPointByTerminalID(terminalid As String, sqlConn As SqlClient.SqlConnection) As ClassInfoPoint
        Try
            Dim sqlStr As String = "select * from infopoint where terminalid='" & Replace(Trim(terminalid), "'", "''") & "'"
            Using reader As SqlDataReader = ModuleSql.SqlGetReader(sqlConn, sqlStr, "GetInfoPointByTerminalID")
                While reader.Read
                    Dim ipTmp As ClassInfoPoint = GetInfoPointFromReader(reader)
                    If ipTmp IsNot Nothing Then
                        Return ipTmp
                    End If
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetInfoPointByTerminalID")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Loads every row into a new list without filling infoPointList, unlike SelectAll. Rows that
    ''' fail conversion are dropped, and Nothing is returned only on an error.
    ''' </summary>
    Public Function GetInfoPointList(sqlConn As SqlClient.SqlConnection) As List(Of ClassInfoPoint)
        Try
            Dim sqlStr As String = "select * from infopoint"
            Using reader As SqlDataReader = ModuleSql.SqlGetReader(sqlConn, sqlStr, "GetInfoPointList")
                Dim ipList As New List(Of ClassInfoPoint)
                While reader.Read
                    Dim ipTmp As ClassInfoPoint = GetInfoPointFromReader(reader)
                    If ipTmp IsNot Nothing Then
                        ipList.Add(ipTmp)
                    End If
                End While
                Return ipList
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetInfoPointList")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 读取1个
    ''' </summary>
    Public Function SelectInfoPointByTid(tid As String, sqlConn As SqlConnection) As Boolean
        ' Loads the rows for tid through the infoPointSelectBytid procedure and adds or replaces
        ' each one in the cache under its trimmed TerminalID. True means the query ran, not that a
        ' row was found, which is why the cache-first callers read the cache again afterwards.
        Try
            Using sqlCmd As New SqlCommand
                With sqlCmd
                    .Connection = sqlConn
                    .CommandType = CommandType.StoredProcedure
                    .CommandText = "infoPointSelectBytid"
                    ' tid is passed as given; the cache-first callers trim it before calling.
                    .Parameters.AddWithValue("@TerminalID", tid)
                    Using reader As SqlDataReader = .ExecuteReader
                        While reader.Read

                            Dim ipTmp As ClassInfoPoint = GetInfoPointFromReader(reader)
                            If ipTmp IsNot Nothing Then
                                ' Replacing an existing key keeps a repeated load of the same tid
                                ' from making Add throw.
                                If infoPointList.ContainsKey(ipTmp.TerminalID) Then
                                    infoPointList.Item(ipTmp.TerminalID) = ipTmp
                                Else
                                    infoPointList.Add(ipTmp.TerminalID, ipTmp)
                                End If
                            End If
                        End While
                    End Using
                End With
            End Using
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SelectInfoPointByTid")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' 读取所有站点信息
    ''' </summary>
    Public Function SelectAll(dbStr As String) As Boolean
        ' Opens a connection only for the reload. If connecting fails, the failure is logged and
        ' the function falls through to the Boolean default, False.
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return SelectAll(sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SelectAll")
        End Try
    End Function

    ''' <summary>
    ''' Replaces the whole cache with the rows from the InfoPointSelectAll procedure. Because the
    ''' cache is cleared first, it holds only the rows read so far, both during the load and after a
    ''' failure. A second row with the same TerminalID (trimmed, compared ignoring case) makes
    ''' Hashtable.Add throw and ends the load with False.
    ''' </summary>
    Public Function SelectAll(sqlConn As SqlConnection) As Boolean
        Try
            infoPointList.Clear()
            Using sqlCmd As New SqlCommand
                With sqlCmd
                    .Connection = sqlConn
                    .CommandType = CommandType.StoredProcedure
                    .CommandText = "InfoPointSelectAll"
                    Using reader As SqlDataReader = .ExecuteReader
                        While reader.Read
                            Dim ipTmp As ClassInfoPoint = GetInfoPointFromReader(reader)
                            If ipTmp IsNot Nothing Then
                                infoPointList.Add(ipTmp.TerminalID, ipTmp)
                            End If
                        End While
                    End Using
                End With
            End Using
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SelectAll")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Maps one row to a new ClassInfoPoint by column name. A missing column throws, and so does a
    ''' DBNull converted with CType to String, Date, Double, Integer or Decimal. So a row with a
    ''' NULL in any of these columns yields Nothing after logging, and every caller in this class
    ''' drops it.
    ''' </summary>
    Public Function GetInfoPointFromReader(r As SqlDataReader) As ClassInfoPoint
        Try

            Dim ip As New ClassInfoPoint
            With ip
                .Lng = CType(r.Item("Lng"), Double)
                .Lat = CType(r.Item("Lat"), Double)
                .CreateDate = CType(r.Item("CreateDate"), Date)
                .Sn = CType(r.Item("Sn"), Integer)
                ' TerminalID is trimmed here, which makes it match the trimmed tid used as the
                ' cache key.
                .TerminalID = Trim(CType(r.Item("TerminalID"), String))
                .addr = CType(r.Item("addr"), String)
                .baoJingShen = CType(r.Item("baoJingShen"), Decimal)
                .chuanGanQiShen = CType(r.Item("chuanGanQiShen"), Decimal)
                .collectDate = CType(r.Item("collectDate"), Date)
                .collectMan = CType(r.Item("collectMan"), String)
                .contactCompany = CType(r.Item("contactCompany"), String)
                .contactMan = CType(r.Item("contactMan"), String)
                .guanWangNo = CType(r.Item("guanWangNo"), String)
                .jingBianHao = CType(r.Item("jingBianHao"), String)
                .jingGaiXingHao = CType(r.Item("jingGaiXingHao"), String)
                .jingKouDiMianGaoCheng = CType(r.Item("jingKouDiMianGaoCheng"), Decimal)
                .jingKouGuanDiGaoCheng = CType(r.Item("jingKouGuanDiGaoCheng"), Decimal)
                .jingLeiBie = CType(r.Item("jingLeiBie"), String)
                .jingShen = CType(r.Item("jingShen"), Decimal)
                .memoInfo = CType(r.Item("memoInfo"), String)
                .phone = CType(r.Item("phone"), String)
                .alertPhone = CType(r.Item("alertPhone"), String)
                .nextJings = CType(r.Item("nextJings"), String)
                .extInfo = CType(r.Item("extInfo"), String)
            End With
            Return ip
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetInfoPointFromReader")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Wraps the connection overload with a connection opened and disposed here. Returns False on
    ''' any failure, including a failure to connect.
    ''' </summary>
    Public Function UpDateDBBySn(ip As ClassInfoPoint, dbStr As String) As Boolean
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return UpDateDBBySn(ip, sqlConn)
            End Using

        Catch ex As Exception

            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpDateDBBySn")

        End Try
        Return False

    End Function

    ''' <summary>
    ''' Sends every field, including Sn, to infoPointUpdateBySn. The database row changes but
    ''' infoPointList does not, so UpdateInfoPoint is what keeps the cache in step. True means the
    ''' procedure ran without throwing, whatever number of rows it affected.
    ''' </summary>
    Public Function UpDateDBBySn(ip As ClassInfoPoint, sqlConn As SqlConnection) As Boolean
        Try
            Using sqlCmd As New SqlCommand
                With sqlCmd
                    .Connection = sqlConn
                    .CommandType = CommandType.StoredProcedure
                    .CommandText = "infoPointUpdateBySn"
                    .Parameters.AddWithValue("@Lng", ip.Lng)
                    .Parameters.AddWithValue("@Lat", ip.Lat)

                    .Parameters.AddWithValue("@TerminalID", ip.TerminalID)
                    .Parameters.AddWithValue("@CreateDate", ip.CreateDate)

                    .Parameters.AddWithValue("@addr", ip.addr)
                    .Parameters.AddWithValue("@baoJingShen", ip.baoJingShen)
                    .Parameters.AddWithValue("@chuanGanQiShen", ip.chuanGanQiShen)
                    .Parameters.AddWithValue("@collectDate", ip.collectDate)
                    .Parameters.AddWithValue("@collectMan", ip.collectMan)
                    .Parameters.AddWithValue("@contactCompany", ip.contactCompany)
                    .Parameters.AddWithValue("@contactMan", ip.contactMan)
                    .Parameters.AddWithValue("@guanWangNo", ip.guanWangNo)
                    .Parameters.AddWithValue("@jingBianHao", ip.jingBianHao)
                    .Parameters.AddWithValue("@jingGaiXingHao", ip.jingGaiXingHao)
                    .Parameters.AddWithValue("@jingKouDiMianGaoCheng", ip.jingKouDiMianGaoCheng)
                    .Parameters.AddWithValue("@jingKouGuanDiGaoCheng", ip.jingKouGuanDiGaoCheng)
                    .Parameters.AddWithValue("@jingLeiBie", ip.jingLeiBie)
                    .Parameters.AddWithValue("@jingShen", ip.jingShen)
                    .Parameters.AddWithValue("@memoInfo", ip.memoInfo)
                    .Parameters.AddWithValue("@phone", ip.phone)

                    .Parameters.AddWithValue("@sn", ip.Sn)
                    .Parameters.AddWithValue("@alertPhone", ip.alertPhone)
                    .Parameters.AddWithValue("@extInfo", ip.extInfo)
                    .Parameters.AddWithValue("@nextJings", ip.nextJings)
                    .ExecuteNonQuery()
                End With
            End Using
            Return True

        Catch ex As Exception

            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpDateDBBySn")

        End Try
        Return False

    End Function
    ''' <summary>
    ''' 只用于更新infopoint表
    ''' </summary>
    Public Function UpDateDB(ip As ClassInfoPoint, dbStr As String) As Boolean
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return UpDateDB(ip, sqlConn)
            End Using

        Catch ex As Exception

            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpDateDB")

        End Try
        Return False

    End Function


    ''' <summary>
    ''' 只用于更新infopoint表
    ''' </summary>
    Public Function UpDateDB(ip As ClassInfoPoint, sqlConn As SqlConnection) As Boolean
        ' Sends the same fields as UpDateDBBySn except Sn, to infoPointUpdateByTerminalid. The
        ' cache is likewise left unchanged, and True only means no exception was raised.
        Try
            Using sqlCmd As New SqlCommand
                With sqlCmd
                    .Connection = sqlConn
                    .CommandType = CommandType.StoredProcedure
                    .CommandText = "infoPointUpdateByTerminalid"
                    .Parameters.AddWithValue("@Lng", ip.Lng)
                    .Parameters.AddWithValue("@Lat", ip.Lat)

                    .Parameters.AddWithValue("@TerminalID", ip.TerminalID)
                    .Parameters.AddWithValue("@CreateDate", ip.CreateDate)

                    .Parameters.AddWithValue("@addr", ip.addr)
                    .Parameters.AddWithValue("@baoJingShen", ip.baoJingShen)
                    .Parameters.AddWithValue("@chuanGanQiShen", ip.chuanGanQiShen)
                    .Parameters.AddWithValue("@collectDate", ip.collectDate)
                    .Parameters.AddWithValue("@collectMan", ip.collectMan)
                    .Parameters.AddWithValue("@contactCompany", ip.contactCompany)
                    .Parameters.AddWithValue("@contactMan", ip.contactMan)
                    .Parameters.AddWithValue("@guanWangNo", ip.guanWangNo)
                    .Parameters.AddWithValue("@jingBianHao", ip.jingBianHao)
                    .Parameters.AddWithValue("@jingGaiXingHao", ip.jingGaiXingHao)
                    .Parameters.AddWithValue("@jingKouDiMianGaoCheng", ip.jingKouDiMianGaoCheng)
                    .Parameters.AddWithValue("@jingKouGuanDiGaoCheng", ip.jingKouGuanDiGaoCheng)
                    .Parameters.AddWithValue("@jingLeiBie", ip.jingLeiBie)
                    .Parameters.AddWithValue("@jingShen", ip.jingShen)
                    .Parameters.AddWithValue("@memoInfo", ip.memoInfo)
                    .Parameters.AddWithValue("@phone", ip.phone)
                    .Parameters.AddWithValue("@alertPhone", ip.alertPhone)
                    .Parameters.AddWithValue("@extInfo", ip.extInfo)
                    .Parameters.AddWithValue("@nextJings", ip.nextJings)
                    .ExecuteNonQuery()
                End With
            End Using
            Return True

        Catch ex As Exception

            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpDateDB")

        End Try
        Return False

    End Function

    ''' <summary>
    ''' Opens a connection for the insert. Returns the procedure's return value, or -1 if connecting
    ''' or inserting fails.
    ''' </summary>
    Public Function WriteToDB(ip As ClassInfoPoint, dbStr As String) As Integer
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return WriteToDB(ip, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "WriteToDB")
        End Try
        Return -1
    End Function

    Public Function WriteToDB(ip As ClassInfoPoint, sqlConn As SqlConnection) As Integer
        ' Inserts through infoPointInsert and reads the procedure's return value through @output,
        ' whose Direction is ReturnValue. The new point is not added to infoPointList;
        ' SelectInfoPointByTid or SelectAll picks it up later.
        Try
            Using sqlCmd As New SqlCommand
                With sqlCmd
                    .Connection = sqlConn
                    .CommandType = CommandType.StoredProcedure
                    .CommandText = "infoPointInsert"
                    .Parameters.AddWithValue("@Lng", ip.Lng)
                    .Parameters.AddWithValue("@Lat", ip.Lat)

                    .Parameters.AddWithValue("@TerminalID", ip.TerminalID)
                    .Parameters.AddWithValue("@createDate", ip.CreateDate)

                    .Parameters.AddWithValue("@addr", ip.addr)
                    .Parameters.AddWithValue("@baoJingShen", ip.baoJingShen)
                    .Parameters.AddWithValue("@chuanGanQiShen", ip.chuanGanQiShen)
                    .Parameters.AddWithValue("@collectDate", ip.collectDate)
                    .Parameters.AddWithValue("@collectMan", ip.collectMan)
                    .Parameters.AddWithValue("@contactCompany", ip.contactCompany)
                    .Parameters.AddWithValue("@contactMan", ip.contactMan)
                    .Parameters.AddWithValue("@guanWangNo", ip.guanWangNo)
                    .Parameters.AddWithValue("@jingBianHao", ip.jingBianHao)
                    .Parameters.AddWithValue("@jingGaiXingHao", ip.jingGaiXingHao)
                    .Parameters.AddWithValue("@jingKouDiMianGaoCheng", ip.jingKouDiMianGaoCheng)
                    .Parameters.AddWithValue("@jingKouGuanDiGaoCheng", ip.jingKouGuanDiGaoCheng)
                    .Parameters.AddWithValue("@jingLeiBie", ip.jingLeiBie)
                    .Parameters.AddWithValue("@jingShen", ip.jingShen)
                    .Parameters.AddWithValue("@memoInfo", ip.memoInfo)
                    .Parameters.AddWithValue("@phone", ip.phone)
                    .Parameters.AddWithValue("@alertPhone", ip.alertPhone)
                    .Parameters.AddWithValue("@extInfo", ip.extInfo)
                    .Parameters.AddWithValue("@nextJings", ip.nextJings)
                    .Parameters.Add("@output", SqlDbType.Int)
                    .Parameters.Item("@output").Direction = ParameterDirection.ReturnValue
                    .ExecuteNonQuery()
                    ' The return value is filled in only once the command has run, so it is read
                    ' after ExecuteNonQuery.
                    Return CInt(.Parameters("@output").Value)
                End With
            End Using

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "WriteToDB1")
        End Try
        Return -1
    End Function

End Class
