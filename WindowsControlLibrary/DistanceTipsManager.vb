''' <summary>
''' Keeps an in-memory cache of distance-tip records keyed by terminal ID, and reads and writes
''' those records, their logs and two staging tables in the database. Init fills the cache,
''' UpdateByTid replaces entries only for terminal IDs already loaded, and GetDtFromDtListByTid
''' serves lookups; no database write here touches the cache. Most operations come in pairs: the
''' overload taking a connection string opens a connection, calls the overload taking an open
''' SqlConnection, and disposes the connection when it returns. Errors are logged as critical and
''' turned into a sentinel result: -1, 0, Nothing, or the Function's default value when execution
''' falls out of the catch block. Rows are mapped by GetDistanceTipsFromReader and
''' GetDistanceTipsLogFromReader, and a Nothing from either makes the list readers skip that row.
''' </summary>
Public Class DistanceTipsManager
    ''' <summary>
    ''' Terminal ID to DistanceTips. It holds at most one entry per terminal ID, the first one Init
    ''' reads, and holds references, so a caller changing a returned object changes the cached entry
    ''' too.
    ''' </summary>
    Private dtList As Hashtable
    Sub New()
        ' The Synchronized wrapper locks each single call. UpdateByTid takes its SyncRoot around
        ' the check and the replace.
        dtList = Hashtable.Synchronized(New Hashtable)
    End Sub
    ''' <summary>
    ''' 初始化里程提示信息
    ''' </summary>
    Public Sub Init(ByVal myConn As SqlClient.SqlConnection)
        Try
            ' With csn -1, GetDistanceTipsListByCsn leaves out the center filter, so every
            ' DistanceTips row that joins to a Vehicle and a _Grouping row is loaded.
            Dim dts As List(Of DistanceTips) = GetDistanceTipsListByCsn(myConn, -1)
            ' The cache is emptied only after a successful load. If loading fails, it keeps its
            ' entries.
            If Not dts Is Nothing Then
                dtList.Clear()
                Dim dt As DistanceTips
                For Each dt In dts
                    ' The join through _Grouping can return the same terminal once per grouping
                    ' row, so the first row wins; calling Add on an existing key would throw and
                    ' end the loop with the cache only partly filled.
                    If Not dtList.ContainsKey(dt.terminalID) Then
                        dtList.Add(dt.terminalID, dt)
                    End If
                Next
            End If
        Catch ex As Exception
            ' An exception raised after the Clear leaves the cache holding only the rows added
            ' before it.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DistanceTipsManager_init")
        End Try

    End Sub
    '''<summary>
    ''' 通过tID更新距离提示
    ''' </summary>
    Public Sub UpdateByTid(ByVal dt As DistanceTips)
        Try
            SyncLock dtList.SyncRoot
                ' Terminal IDs that Init did not load are ignored, so this never adds an entry. A
                ' Nothing dt throws on dt.terminalID, and that exception is caught and logged
                ' below.
                If dtList.ContainsKey(dt.terminalID) Then
                    dtList(dt.terminalID) = dt
                End If
            End SyncLock
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateByTid")
        End Try
    End Sub
    ''' <summary>
    ''' 通过tid得到DistanceTips
    ''' </summary>
    Public Function GetDtFromDtListByTid(ByVal tid As String) As DistanceTips
        Try
            ' A Nothing tid makes ContainsKey throw ArgumentNullException; the catch turns that
            ' into a Nothing result, the same as an unknown ID.
            If dtList.ContainsKey(tid) Then
                Return dtList(tid)
            Else
                Return Nothing
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDtFromDtListByTid")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' 删除距离提示临时表
    ''' </summary>
    Public Function DeleteDistanceTipsLogTmp(ByVal dbStr As String) As Integer
        ' On any failure this overload returns the Integer default 0, while the connection
        ' overload returns -1.
        Try
            Using myConn As New SqlClient.SqlConnection(dbStr)
                myConn.Open()
                Return DeleteDistanceTipsLogTmp(myConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteDistanceTipsLogTmp")
        End Try

    End Function

    ''' <summary>
    ''' 删除距离提示临时表
    ''' </summary>
    Public Function DeleteDistanceTipsLogTmp(ByVal sqlConn As SqlClient.SqlConnection) As Integer
        Try
            ' TRUNCATE empties the whole staging table; no rows are chosen.
            Dim sql As String = "truncate table distanceTipsLogTmp"
            Return ModuleSql.SqlExecuteNonQuery(sqlConn, sql)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteDistanceTipsLogTmp")
        End Try
        ' This line is reached only after an exception; success returns from inside the Try.
        Return -1
    End Function
    ''' <summary>
    ''' 删除距离提示临时表
    ''' </summary>
    Public Function DeleteDistanceTipsTmp(ByVal dbStr As String) As Integer
        ' As with DeleteDistanceTipsLogTmp, a failure to open gives 0 here and -1 from the
        ' connection overload.
        Try
            Using myConn As New SqlClient.SqlConnection(dbStr)
                myConn.Open()
                Return DeleteDistanceTipsTmp(myConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteDistanceTipsTmp")
        End Try
    End Function
    ''' <summary>
    ''' 删除距离提示临时表
    ''' </summary>
    Public Function DeleteDistanceTipsTmp(ByVal sqlConn As SqlClient.SqlConnection) As Integer

        Try
            ' Empties the whole distanceTipsTmp staging table.
            Dim sql As String = "truncate table distanceTipsTmp"
            Return ModuleSql.SqlExecuteNonQuery(sqlConn, sql)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteDistanceTipsTmp")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' 得到里程提示的日志
    ''' </summary>
    Public Function GetDistanceTipsLogFromTmp(ByVal dbStr As String) As List(Of ClassDistanceTipsLog)
        ' Returns Nothing when opening the connection or reading fails.
        Try
            Using myConn As New SqlClient.SqlConnection(dbStr)
                myConn.Open()
                Return GetDistanceTipsLogFromTmp(myConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDistanceTipsLogFromTmp")
        End Try
    End Function

    ''' <summary>
    ''' 得到里程提示的日志
    ''' </summary>
    Public Function GetDistanceTipsLogFromTmp(ByVal sqlConn As SqlClient.SqlConnection) As List(Of ClassDistanceTipsLog)
        Try
            Dim sql As String = "SELECT * from distanceTipsLogTmp"
            Dim dtls As New List(Of ClassDistanceTipsLog)
            ' If SqlGetReader returns Nothing, r.Read throws, and the method returns Nothing
            ' through the catch.
            Using r As SqlClient.SqlDataReader = ModuleSql.SqlGetReader(sqlConn, sql, "GetDistanceTipsLogFromTmp")
                Dim log As ClassDistanceTipsLog
                While r.Read()
                    ' A row the mapper cannot read, such as one missing a column it reads or
                    ' holding DBNull in one, comes back as Nothing and is skipped, so the loop
                    ' goes on.
                    log = GetDistanceTipsLogFromReader(r)
                    If Not log Is Nothing Then
                        ' The shared mapper does not read oprState, so it is set here for the
                        ' staging rows.
                        log.oprState = r.Item("oprState")
                        dtls.Add(log)
                    End If
                End While
            End Using
            ' An empty table gives an empty list; Nothing means the query itself failed.
            Return dtls
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDistanceTipsLogFromTmp")
        End Try
        Return Nothing
    End Function
    Public Function GetDistanceTipsFromTmp(ByVal dbStr As String) As List(Of DistanceTips)
        Try
            Using myConn As New SqlClient.SqlConnection(dbStr)
                myConn.Open()
                Return GetDistanceTipsFromTmp(myConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDistanceTipsFromTmp")
        End Try
    End Function

    Public Function GetDistanceTipsFromTmp(ByVal sqlConn As SqlClient.SqlConnection) As List(Of DistanceTips)
        Try
            ' The inner join drops staging rows whose terminal has no Vehicle row. It also
            ' supplies the VehicleNo column that GetDistanceTipsFromReader needs, so without it
            ' every row would map to Nothing.
            Dim sql As String = "SELECT DistanceTipsTmp.*, Vehicle.VehicleNO FROM  DistanceTipsTmp INNER JOIN  Vehicle ON DistanceTipsTmp.terminalID = Vehicle.TerminalID"
            Dim dts As New List(Of DistanceTips)
            Using r As SqlClient.SqlDataReader = ModuleSql.SqlGetReader(sqlConn, sql, "GetDistanceTipsFromTmp")
                Dim dt As DistanceTips
                While r.Read()
                    dt = GetDistanceTipsFromReader(r)
                    If Not dt Is Nothing Then
                        ' oprState is not set by GetDistanceTipsFromReader, so it is copied from
                        ' the staging row here.
                        dt.oprState = r.Item("oprState")
                        dts.Add(dt)
                    End If
                End While
            End Using
            Return dts
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDistanceTipsFromTmp")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 通过csn得到需要上传的行驶里程日志
    ''' </summary>
    Public Function GetDistanceTipsLogNoBatchByCsn(ByVal dbStr As String, ByVal csn As Integer) As List(Of ClassDistanceTipsLog)
        ' On failure this returns Nothing, as the function's default.
        Try
            Using myConn As New SqlClient.SqlConnection(dbStr)
                myConn.Open()
                Return GetDistanceTipsLogNoBatchByCsn(myConn, csn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDistanceTipsLogNoBatchByCsn")
        End Try
    End Function

    ''' <summary>
    ''' 通过csn得到需要上传的行驶里程日志
    ''' </summary>
    Public Function GetDistanceTipsLogNoBatchByCsn(ByVal sqlConn As SqlClient.SqlConnection, ByVal csn As Integer) As List(Of ClassDistanceTipsLog)
        Try
            ' Selects the logs of terminals whose DistanceTips row has batched = 'false' and whose
            ' vehicle is grouped under center csn. The nested join pairs each log with its
            ' DistanceTips row, then with Vehicle on terminal ID. csn is an Integer, so only its
            ' digits go into the text.
            Dim sql As String = _
                "SELECT distanceTipsLog.terminalID, distanceTipsLog.batchTime, distanceTipsLog.displayInfo, " _
                    & "distanceTipsLog.basicDistance, Vehicle.vehicleNo " _
                & " FROM  _Grouping INNER JOIN  Vehicle ON _Grouping.VehicleSN = Vehicle.VehicleSN INNER JOIN  " _
                    & "distanceTipsLog INNER JOIN  DistanceTips ON distanceTipsLog.terminalID = DistanceTips.terminalID " _
                & "ON Vehicle.TerminalID = DistanceTips.terminalID " _
                & " WHERE (DistanceTips.batched = 'false') AND (_Grouping.CenterSN =" & csn & ") "

            ' These rows carry no oprState, and the mapper leaves it unset.
            Dim logs As New List(Of ClassDistanceTipsLog)
            Using r As SqlClient.SqlDataReader = ModuleSql.SqlGetReader(sqlConn, sql, "GetDistanceTipsLogNoBatchByCsn")
                Dim log As ClassDistanceTipsLog
                While r.Read()
                    log = GetDistanceTipsLogFromReader(r)
                    If Not log Is Nothing Then
                        logs.Add(log)
                    End If
                End While
            End Using
            Return logs
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDistanceTipsLogNoBatchByCsn")
        End Try
    End Function
    ''' <summary>
    ''' 通过csn和时间得到行驶里程日志的集合
    ''' </summary>
    ''' <param name="csn"></param>
    ''' <param name="st"></param>
    ''' <param name="et"></param>
    Public Function GetDistanceTipsLogByCsn(ByVal dbStr As String, ByVal csn As Integer, ByVal st As Date, ByVal et As Date, ByVal tidList As String) As List(Of ClassDistanceTipsLog)
        ' Returns Nothing if the connection cannot be opened or the query fails.
        Try
            Using myConn As New SqlClient.SqlConnection(dbStr)
                myConn.Open()
                Return GetDistanceTipsLogByCsn(myConn, csn, st, et, tidList)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDistanceTipsLogByCsn")
        End Try

    End Function

    Public Function GetDistanceTipsLogByCsn(ByVal myConn As SqlClient.SqlConnection, ByVal csn As Integer, ByVal st As Date, ByVal et As Date, ByVal tidList As String) As List(Of ClassDistanceTipsLog)
        Try
            ' Both time bounds are exclusive. With st at 08:00 and et at 09:00, a log stamped
            ' exactly 08:00 or 09:00 is left out. The dates are written as ISO 8601 text.
            Dim sql As String = "SELECT distanceTipsLog.*, Vehicle.VehicleNO " _
                & " FROM  distanceTipsLog INNER JOIN  Vehicle ON distanceTipsLog.terminalID = Vehicle.TerminalID " _
                    & "INNER JOIN  _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN" _
                & " WHERE (_Grouping.CenterSN = " & csn & ") AND (distanceTipsLog.batchTime > '" & ToSqlDateText(st) & "') " _
                    & "AND (distanceTipsLog.batchTime < '" & ToSqlDateText(et) & "')"
            ' tidList must not be Nothing, since .Length would throw and the method would return
            ' Nothing; an empty string skips the terminal filter.
            If tidList.Length > 0 Then
                Dim tids() As String = tidList.Split(",")
                If tids.Length > 0 Then
                    sql += " and ("
                End If
                Dim tid As String
                Dim tidStr As String = ""
                For Each tid In tids
                    If tid.Length > 0 Then
                        ' Quotes in each ID are doubled so they stay inside the SQL literal, and
                        ' empty pieces such as the one after a trailing comma are skipped.
                        tidStr += " or distanceTipsLog.terminalID='" & Replace(tid, "'", "''") & "' "
                    End If
                Next
                If tidStr.Length > 0 Then
                    ' This drops the leading " or". For "A,B", tidStr is " or ...terminalID='A'
                    ' or ...terminalID='B' ", and taking all but its first three characters leaves
                    ' " ...terminalID='A'  or ...terminalID='B' ", which is then closed with ")".
                    tidStr = Microsoft.VisualBasic.Right(tidStr, tidStr.Length - 3)
                End If
                If tids.Length > 0 Then
                    sql += tidStr + ")"
                End If
            End If

            Using r As SqlClient.SqlDataReader = ModuleSql.SqlGetReader(myConn, sql, "GetDistanceTipsLogByCsn")
                Dim logs As New List(Of ClassDistanceTipsLog)
                Dim log As ClassDistanceTipsLog
                While r.Read()
                    log = GetDistanceTipsLogFromReader(r)
                    If Not log Is Nothing Then
                        logs.Add(log)
                    End If
                End While
                ' Returning inside Using still disposes the reader.
                Return logs
            End Using

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDistanceTipsLogByCsn")
        End Try

    End Function

    ''' <summary>
    ''' 插入日志
    ''' </summary>
    Public Function InsertDistanceTipsLog(ByVal myConn As SqlClient.SqlConnection, ByVal tid As String, ByVal displayInfo As String, ByVal distance As Double) As Integer
        ' batchTime is the local time of the insert, from Now, not a value the caller passes.
        ' distance is formatted with the invariant culture, so 12.5 is always written as 12.5,
        ' never 12,5, whatever the machine's locale.
        Try
            Dim newStr As String = "INSERT INTO distanceTipsLog " _
                                & " (terminalID, batchTime, displayInfo, basicDistance) " _
                                & "  VALUES ( '" & Replace(tid, "'", "''") & "','" & ToSqlDateText(Now) & "' ,'" & Replace(displayInfo, "'", "''") & "' ," & distance.ToString(System.Globalization.CultureInfo.InvariantCulture) & ")"
            Return ModuleSql.SqlExecuteNonQuery(myConn, newStr)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertDistanceTipsLog")
        End Try

        ' Failure gives 0 here, not the -1 the other writers use, and 0 from the string overload
        ' too.
        Return 0
    End Function

    ''' <summary>
    ''' 插入日志
    ''' </summary>
    Public Function InsertDistanceTipsLog(ByVal dbStr As String, ByVal tid As String, ByVal displayInfo As String, ByVal distance As Double) As Integer
        ' Opens its own connection for a single insert and closes it on return.
        Try
            Using myConn As New SqlClient.SqlConnection(dbStr)
                myConn.Open()

                Return InsertDistanceTipsLog(myConn, tid, displayInfo, distance)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertDistanceTipsLog")
        End Try


    End Function
    ''' <summary>
    ''' 插入新的里程提示
    ''' </summary>
    ''' <param name="myConn"></param>
    ''' <param name="dt"></param>
    Public Function InsertDistanceTips(ByVal myConn As SqlClient.SqlConnection, ByVal dt As DistanceTips) As Integer
        Try
            With dt
                ' sn is not in the column list, so dt.sn is never written, and batchTime takes Now
                ' instead of dt.batchTime. Boolean fields such as batched and isPhoneTips go in as
                ' the text True or False, which is the text form the batched = 'false' filter
                ' compares against.
                Dim newStr As String = "INSERT INTO DistanceTips " _
                                         & "(terminalID, basicDistance, intervalDistance, batched, " _
                                         & "displayInfo, batchTime, isPhoneTips, basicDate, " _
                                         & "intervalTime, batchType, basicTerminalDistance, distanceCorrect) " _
                                        & " VALUES('" _
                                             & Replace(.terminalID, "'", "''") _
                                             & "', " & .basicDistance.ToString(System.Globalization.CultureInfo.InvariantCulture) _
                                             & ", " & .intervalDistance.ToString(System.Globalization.CultureInfo.InvariantCulture) _
                                             & ",'" & .batched _
                                             & "' ,'" & Replace(.displayInfo, "'", "''") _
                                             & "' ,'" & ToSqlDateText(Now) _
                                             & "' ,'" & .isPhoneTips _
                                             & "' ,'" & .basicDate _
                                             & "' ," & .intervalTime.ToString(System.Globalization.CultureInfo.InvariantCulture) _
                                             & " ," & .batchType _
                                             & " ," & .basicTerminalDistance.ToString(System.Globalization.CultureInfo.InvariantCulture) _
                                             & ", " & .distanceCorrect.ToString(System.Globalization.CultureInfo.InvariantCulture) _
                                             & ") "

                Return ModuleSql.SqlExecuteNonQuery(myConn, newStr)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertDistanceTips")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' 插入新的里程提示
    ''' </summary>
    ''' <param name="dt"></param>
    Public Function InsertDistanceTips(ByVal dbStr As String, ByVal dt As DistanceTips) As Integer
        ' Failure to open the connection gives -1 here, the same as the connection overload.
        Try
            Using myConn As New SqlClient.SqlConnection(dbStr)
                myConn.Open()
                Return InsertDistanceTips(myConn, dt)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertDistanceTips")
        End Try
        Return -1
    End Function
    Public Function DeleteDistanceTips(ByVal myConn As SqlClient.SqlConnection, ByVal dt As DistanceTips) As Integer
        Try
            ' Deletes by sn alone, whatever terminalID dt holds; a cached entry for that terminal
            ' stays in dtList.
            Dim delStr As String = "DELETE FROM DistanceTips WHERE sn = " & dt.sn
            Return ModuleSql.SqlExecuteNonQuery(myConn, delStr)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteDistanceTips")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Same -1 sentinel as the connection overload.
    ''' </summary>
    Public Function DeleteDistanceTips(ByVal dbStr As String, ByVal dt As DistanceTips) As Integer
        Try
            Using myConn As New SqlClient.SqlConnection(dbStr)
                myConn.Open()
                Return DeleteDistanceTips(myConn, dt)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteDistanceTips")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' 更新里程提示
    ''' </summary>
    ''' <param name="myConn"></param>
    ''' <param name="dt"></param>
    Public Function UpdateDistanceTips(ByVal myConn As SqlClient.SqlConnection, ByVal dt As DistanceTips) As Integer
        Try
            With dt
                ' The row must match both terminalID and sn, so a dt whose sn belongs to another
                ' terminal changes nothing. Unlike the insert, batchTime is written from
                ' dt.batchTime, not from Now.
                Dim newStr As String = "UPDATE DistanceTips " _
                                            & " SET " _
                                            & " basicDistance =" & .basicDistance.ToString(System.Globalization.CultureInfo.InvariantCulture) _
                                            & ", intervalDistance =" & .intervalDistance.ToString(System.Globalization.CultureInfo.InvariantCulture) _
                                            & ", batched ='" & .batched _
                                            & "', displayInfo ='" & Replace(.displayInfo, "'", "''") _
                                            & "', batchTime ='" & .batchTime _
                                            & "', isPhoneTips ='" & .isPhoneTips _
                                            & "', basicDate ='" & .basicDate _
                                            & "', intervalTime =" & .intervalTime.ToString(System.Globalization.CultureInfo.InvariantCulture) _
                                            & ", batchType =" & .batchType _
                                            & ", distanceCorrect= " & .distanceCorrect.ToString(System.Globalization.CultureInfo.InvariantCulture) _
                                            & " ,basicTerminalDistance= " & .basicTerminalDistance.ToString(System.Globalization.CultureInfo.InvariantCulture) _
                                        & " where terminalID='" & Replace(dt.terminalID, "'", "''") & "' and  sn=" & dt.sn

                Return ModuleSql.SqlExecuteNonQuery(myConn, newStr)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateDistanceTips")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' 更新里程提示
    ''' </summary>
    ''' <param name="dt"></param>
    Public Function UpdateDistanceTips(ByVal dbStr As String, ByVal dt As DistanceTips) As Integer
        ' Opens its own connection and returns the count or -1 from the connection overload.
        Try
            Using myConn As New SqlClient.SqlConnection(dbStr)
                myConn.Open()

                Return UpdateDistanceTips(myConn, dt)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateDistanceTips")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' 更新batch状态
    ''' </summary>
    ''' <param name="myConn"></param>
    ''' <param name="terminalID"></param>
    ''' <param name="distance"></param>
    Public Function UpdateDistanceTips(ByVal myConn As SqlClient.SqlConnection, ByVal terminalID As String, ByVal distance As Double, ByVal batched As Boolean) As Integer
        Try
            ' Sets batchTime to Now and batched on every DistanceTips row for the terminal, with
            ' no sn filter.
            Dim newStr As String = "Update DistanceTips " _
                                        & " SET  " _
                                                & " batchTime ='" & ToSqlDateText(Now) _
                                                & "', batched ='" & batched _
                                        & "' WHERE     (terminalID = '" & Replace(terminalID, "'", "''") & "') "
            Return ModuleSql.SqlExecuteNonQuery(myConn, newStr)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateDistanceTips")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' 更新batch状态
    ''' </summary>
    ''' <param name="distance"></param>
    Public Function UpdateDistanceTips(ByVal dbStr As String, ByVal terminalId As String, ByVal distance As Double, ByVal batched As Boolean) As Integer
        ' Opens a connection and forwards all four arguments to the connection overload.
        Try
            Using myConn As New SqlClient.SqlConnection(dbStr)
                myConn.Open()

                Return UpdateDistanceTips(myConn, terminalId, distance, batched)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateDistanceTips")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' 从单行读取器中得到日志
    ''' </summary>
    ''' <param name="r"></param>
    Public Function GetDistanceTipsLogFromReader(ByVal r As SqlClient.SqlDataReader) As ClassDistanceTipsLog
        ' Reads five columns straight from r.Item; a missing column or a DBNull in any of them
        ' throws, and the row maps to Nothing. The lookup by "vehicleNo" also finds "VehicleNO"
        ' from the queries, because SqlDataReader falls back to a case-insensitive name match.
        Try
            Dim value As New ClassDistanceTipsLog
            With value
                .basicDistance = r.Item("basicDistance")
                .batchTime = r.Item("batchTime")
                .displayInfo = r.Item("displayInfo")
                .terminalID = r.Item("terminalID")
                .vehicleNo = r.Item("vehicleNo")
            End With
            Return value
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDistanceTipsLogFromReader")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Maps one DistanceTips row and returns Nothing if any read fails. distanceCorrect is not
    ''' read, so objects built here keep the type's default for it, and UpdateDistanceTips writes
    ''' that value back.
    ''' </summary>
    Public Function GetDistanceTipsFromReader(ByVal r As SqlClient.SqlDataReader) As DistanceTips
        Try
            Dim value As New DistanceTips
            With value
                .basicDate = r.Item("basicDate")
                .basicDistance = r.Item("basicDistance")
                .batched = r.Item("batched")
                ' batchTime alone goes through isDateDbNull; every other column is assigned
                ' straight from r.Item, so a DBNull in any of them makes the whole row map to
                ' Nothing.
                .batchTime = isDateDbNull(r, "batchTime")
                .batchType = r.Item("batchType")
                .displayInfo = r.Item("displayInfo")
                .intervalDistance = r.Item("intervalDistance")
                .intervalTime = r.Item("intervalTime")
                .isPhoneTips = r.Item("isPhoneTips")
                .sn = r.Item("sn")
                .terminalID = r.Item("terminalID")
                .VehicleNo = r.Item("VehicleNo")
                .basicTerminalDistance = r.Item("basicTerminalDistance")
            End With
            Return value
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDistanceTipsFromReader")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 通过csn得到与Tid匹配的dt
    ''' </summary>
    Public Function GetDistanceTipsListByCsn(ByVal dbStr As String, ByVal csn As Integer) As List(Of DistanceTips)
        ' Returns Nothing on failure, which Init treats as a failed load.
        Try
            Using myConn As New SqlClient.SqlConnection(dbStr)
                myConn.Open()
                Return GetDistanceTipsListByCsn(myConn, csn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDistanceTipsListByCsn")
        End Try

    End Function

    ''' <summary>
    ''' 通过csn得到与Tid匹配的dt
    ''' </summary>
    Public Function GetDistanceTipsListByCsn(ByVal myconn As SqlClient.SqlConnection, ByVal csn As Integer) As List(Of DistanceTips)
        Try
            Dim str As String = "SELECT DistanceTips.*, Vehicle.VehicleNO, _Grouping.CenterSN " _
                & " FROM  DistanceTips INNER JOIN  Vehicle ON DistanceTips.terminalID = Vehicle.TerminalID INNER JOIN  _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN "
            ' -1 means all centers. For csn = 3 the text ends with " WHERE (_Grouping.CenterSN =
            ' 3) ".
            If Not csn = -1 Then
                str += " WHERE (_Grouping.CenterSN = " & csn & ") "
            End If
            Using r As SqlClient.SqlDataReader = ModuleSql.SqlGetReader(myconn, str, "GetDistanceTipsListByCsn")
                ' A Nothing reader gives Nothing, which makes Init keep its current cache rather
                ' than clearing it.
                If r Is Nothing Then
                    Return Nothing
                End If
                Dim dts As New List(Of DistanceTips)
                Dim dt As DistanceTips
                While r.Read()
                    dt = GetDistanceTipsFromReader(r)
                    If Not dt Is Nothing Then
                        dts.Add(dt)
                    End If
                End While
                ' A center with no matching rows gives an empty list, and Init would then empty
                ' the cache.
                Return dts

            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDistanceTipsListByCsn")
        End Try

    End Function

    ''' <param name="tid"></param>
    Public Function GetDistanceTipsByTid(ByVal dbStr As String, ByVal tid As String) As DistanceTips
        ' Returns Nothing when the terminal is not found or the connection fails.
        Try
            Using myConn As New SqlClient.SqlConnection(dbStr)
                myConn.Open()
                Return GetDistanceTipsByTid(myConn, tid)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDistanceTipsByTid")
        End Try

    End Function

    ''' <param name="tid"></param>
    Public Function GetDistanceTipsByTid(ByVal myconn As SqlClient.SqlConnection, ByVal tid As String) As DistanceTips
        Try
            ' Only a terminal that has a Vehicle row is found, because of the inner join.
            Dim str As String = "SELECT DistanceTips.*, Vehicle.VehicleNO " _
                & " FROM  DistanceTips INNER JOIN  Vehicle ON DistanceTips.terminalID = Vehicle.TerminalID  " _
                & " WHERE (DistanceTips.terminalID = '" & Replace(tid, "'", "''") & "')"
            Using r As SqlClient.SqlDataReader = ModuleSql.SqlGetReader(myconn, str, "GetDistanceTipsByTid")
                If r Is Nothing Then
                    Return Nothing
                End If
                ' Only the first row is read. When there is no row, the loop body never runs and
                ' execution reaches the Return Nothing below.
                While r.Read()
                    Return GetDistanceTipsFromReader(r)
                End While

            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDistanceTipsByTid")
        End Try
        Return Nothing

    End Function
End Class
