' Buffers one daily-report object per terminal and bulk-copies the buffered set into SQL Server on
' each tick of a timer. Add puts reports into mainCache under cacheLock. The Elapsed handler calls
' BatchDailyReportStore, which swaps mainCache for an empty table under the same lock, resets the
' counters of reports not dated today, and passes the drained set to BatchWriteData.
' BatchWriteData calls BeginWrite, which fills a DataTable built by GetInitTable through SetValue
' and sends it with SqlBulkCopy. When a copy fails, BatchWriteData splits the set in two and
' retries each half, and it logs a failing set instead of writing it once the set holds fewer than
' five reports.
Imports System.Timers
Imports System.Collections
Imports System.Data.SqlClient

Public Class ClassWriteDailyReport
    ''' <summary>
    ''' Pending reports keyed by terminalid; Add and the swap in BatchDailyReportStore both reach it
    ''' under cacheLock, and the swap replaces it with a new table on every flush.
    ''' </summary>
    Private mainCache As Hashtable
    ''' <summary>
    ''' WithEvents lets the Handles clause on checkTimer_Elapsed bind to this timer;
    ''' System.Timers.Timer raises Elapsed on a thread-pool thread, so a flush can run at the same
    ''' time as Add calls.
    ''' </summary>
    Private WithEvents checkTimer As System.Timers.Timer
    Private databaseConStr As String
    ''' <summary>
    ''' Makes the ContainsKey check and the Add in Add one step together with the swap of mainCache;
    ''' the Synchronized wrapper alone locks each call separately, not the pair.
    ''' </summary>
    Private ReadOnly cacheLock As New Object
    ''' <summary>
    ''' interval is in milliseconds, as System.Timers.Timer uses, and the timer keeps firing every
    ''' interval from construction on because AutoReset stays at its default of True; dbStr is the
    ''' connection string handed to SqlBulkCopy.
    ''' </summary>
    Public Sub New(ByVal interval As Integer, ByVal dbStr As String)
        mainCache = Hashtable.Synchronized(New Hashtable)
        checkTimer = New System.Timers.Timer
        With checkTimer
            .Interval = interval
            .Start()
        End With
        databaseConStr = dbStr
    End Sub
    ''' <summary>
    ''' 添加新的dr到datatable中
    ''' </summary>
    ''' <param name="dr"></param>
    ''' <remarks></remarks>
    Public Sub Add(ByVal dr As ClassDailyReport)
        Try
            ' Null reports are ignored, and only the first report for a terminal within one flush
            ' interval is kept; later ones with the same terminalid are dropped until the next
            ' swap empties the cache.
            If dr Is Nothing = False Then
                SyncLock cacheLock
                    If mainCache.ContainsKey(dr.terminalid) = False Then
                        mainCache.Add(dr.terminalid, dr)
                    End If
                End SyncLock
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "AddDailyReport")
        End Try
    End Sub
    Private Sub checkTimer_Elapsed(sender As System.Object, e As System.Timers.ElapsedEventArgs) Handles checkTimer.Elapsed
        BatchDailyReportStore()    '将缓存中的数据存到数据库中
    End Sub
    '**********************************************************************
    '*功能描述：将一段时间内的数据存入数据库中
    '*时间：2015-08-03
    '*参数：无
    '*返回值：无
    '**********************************************************************
    Public Sub BatchDailyReportStore()
        Dim dt As DataTable    '保持数据的dt
        Dim ie As IEnumerator
        Try
            ' Quick exit read without the lock; a report added just after this check waits for the
            ' next tick.
            If mainCache.Count = 0 Then
                Exit Sub
            End If
            Dim writeCacheTmp As Hashtable
            writeCacheTmp = Hashtable.Synchronized(New Hashtable)
            ' The swap happens under cacheLock, which Add also takes, so Adds after this point go
            ' into the fresh table.
            ' The drained table is then never modified while it is being enumerated.
            SyncLock cacheLock
                writeCacheTmp = mainCache
                mainCache = Hashtable.Synchronized(New Hashtable)
            End SyncLock
            ie = writeCacheTmp.GetEnumerator
            '将数据转换为datatable
            '同一时间段内
            '先保存的为新的数据，必须改变类的属性数值
            Dim dailyReportDic As Hashtable = Hashtable.Synchronized(New Hashtable)
            While ie.MoveNext
                Dim de As DictionaryEntry = ie.Current
                Dim dailyReport As ClassDailyReport = de.Value
                If dailyReportDic.ContainsKey(dailyReport.terminalid) = False Then
                    ' The whole date is compared, so a report from any earlier day is reset.
                    If dailyReport.systemTime.Date <> Now.Date Then
                        My.Application.Log.WriteEntry($"{dailyReport.terminalid}时间{dailyReport.systemTime}不是现在时间，应该是以前的数据，")
                        '将统计数据清零
                        With dailyReport
                            .accCount = 0
                            .angle = 0
                            .currentTime = New DateTime(Now.Year, Now.Month, Now.Day, 0, 0, 1)
                            .dataUsage = 0
                            .dayDistance = 0
                            .systemTime = Now
                            .endDate = Now
                        End With
                    End If
                    dailyReportDic.Add(dailyReport.terminalid, dailyReport)
                End If
            End While
            ie = dailyReportDic.GetEnumerator
            dt = GetInitTable()    '获取datatable
            ' GetInitTable returns Nothing only after logging its own exception; the drained
            ' reports are then discarded rather than put back into mainCache.
            If dt Is Nothing Then
                writeCacheTmp = Nothing
                My.Application.Log.WriteEntry("datatable出错，退出")
                Exit Sub
            End If
            '开始写数据库
            BatchWriteData(ie, dt, dailyReportDic)
            writeCacheTmp = Nothing
            dt = Nothing
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "checkTimer_ElapsedDailyReport")
        End Try
    End Sub
    '**********************************************************************
    '*功能描述：批量分批次将临时hashtable里面的数据写入数据库中
    '*参数：datareader，datatable,临时hashtable
    '*返回值：无
    'UPDATE-------------不需要及时更新，隔天更新，所以就没有记录内容
    '**********************************************************************
    Public Sub BatchWriteData(ByVal ie As IEnumerator, ByVal dt As DataTable, ByVal writeCacheTmp As Hashtable)
        ' ie must enumerate writeCacheTmp from its start, because BeginWrite consumes it to fill
        ' dt and a failure then reads the same set again. dt must be a fresh table from
        ' GetInitTable, since every row already in it would be copied too.
        Try
            Dim oldCount As Integer
            If BeginWrite(ie, dt, SqlBulkCopyOptions.Default) = False Then    '写入数据库出错
                oldCount = writeCacheTmp.Count
                ' Sets of fewer than five reports are not split further; their ToString text is
                ' logged between two marker lines and the reports are dropped. This ends the
                ' recursion: 10 failing reports split into 5 and 5, each 5 splits into 3 and 2,
                ' and those sets are logged.
                If oldCount < 5 Then
                    ie = writeCacheTmp.GetEnumerator
                    My.Application.Log.WriteEntry("以下内容未写入------------------------------" + CStr(Now))
                    While ie.MoveNext
                        Dim de As DictionaryEntry = ie.Current
                        Dim sm As ClassDailyReport = de.Value
                        My.Application.Log.WriteEntry(sm.ToString)
                    End While
                    My.Application.Log.WriteEntry("以上内容未写入-------------------------------" + CStr(Now))
                    ie.Reset()
                    Exit Sub
                End If
                '将临时hashtable放到原来的hashtable中，等待下一轮写入数据库
                '或者将临时hashtable分开两个写入到数据库
                Dim writeCache01 As Hashtable = Hashtable.Synchronized(New Hashtable)
                Dim writeCache02 As Hashtable = Hashtable.Synchronized(New Hashtable)
                ' BeginWrite left this enumerator at its end, so Reset rewinds it and the split
                ' pass sees every entry of writeCacheTmp again.
                ie.Reset()
                Dim i As Integer = 0
                While ie.MoveNext
                    Dim de As DictionaryEntry = ie.Current
                    ' oldCount / 2 is floating division, so an odd count puts the extra entry in the
                    ' first half, e.g. 7 gives 4 and 3.
                    If i < oldCount / 2 Then
                        writeCache01.Add(de.Key, de.Value)
                    Else
                        writeCache02.Add(de.Key, de.Value)
                    End If
                    i = i + 1
                End While
                ' Each half gets its own enumerator and a new DataTable, because dt still holds
                ' the rows of the failed attempt; the halves are written one after the other, and
                ' each one that fails recurses on its own.
                ie = writeCache01.GetEnumerator
                dt = GetInitTable()
                BatchWriteData(ie, dt, writeCache01)
                ie = writeCache02.GetEnumerator
                dt = GetInitTable()
                BatchWriteData(ie, dt, writeCache02)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchWriteData")
        End Try
    End Sub
    '**********************************************************************
    '*功能描述：批量写入数据库，板卡参数，自动下传缓存
    '*时间：2015-06-18
    '*参数：datetable，copyMode
    '*返回值：true写入成功，false，写入失败
    '**********************************************************************
    Public Function BeginWrite(ByVal ie As IEnumerator, ByVal dt As DataTable, ByVal copyMode As SqlBulkCopyOptions) As Boolean
        ' Returns True when the copy succeeds or the enumerator yields no rows. Returns False when
        ' SqlBulkCopy throws, which is logged, or when the row-building loop throws, which is not
        ' logged. A report that SetValue cannot convert is logged there and left out, and the copy
        ' goes ahead with the other rows.
        Try
            '现将数据放到datatable中
            While (ie.MoveNext())
                Dim de As DictionaryEntry = ie.Current
                Dim sm As ClassDailyReport = de.Value
                SetValue(sm, dt)
            End While
            If dt.Rows.Count > 0 Then
                Try
                    ' With the connection-string constructor, SqlBulkCopy opens and closes its own
                    ' connection within this Using block.
                    Using sqlCopy As New SqlBulkCopy(databaseConStr, copyMode)
                        ' GetTableName is given the current time rather than any report's own
                        ' date.
                        sqlCopy.DestinationTableName = GetTableName(Now, EnumTableName.dailyReport)      '确定要上传的数据表
                        ' A BatchSize equal to the row count sends the whole table in one batch.
                        sqlCopy.BatchSize = dt.Rows.Count    '当时通过调整BATCHSIZE 终于达到至少10倍的提升速度
                        '数据库对应datatable
                        sqlCopy.ColumnMappings.Add("terminalid", "terminalid")
                        sqlCopy.ColumnMappings.Add("currentTime", "currentTime")
                        sqlCopy.ColumnMappings.Add("longititude", "longititude")
                        sqlCopy.ColumnMappings.Add("latitude", "latitude")
                        sqlCopy.ColumnMappings.Add("totalDistance", "totalDistance")
                        sqlCopy.ColumnMappings.Add("dayDistance", "dayDistance")
                        sqlCopy.ColumnMappings.Add("accCount", "accCount")
                        sqlCopy.ColumnMappings.Add("angle", "angle")
                        sqlCopy.ColumnMappings.Add("speed", "speed")
                        sqlCopy.ColumnMappings.Add("dataUsage", "dataUsage")
                        sqlCopy.ColumnMappings.Add("systemTime", "systemTime")
                        sqlCopy.ColumnMappings.Add("endLng", "endLng")
                        sqlCopy.ColumnMappings.Add("endLat", "endLat")
                        sqlCopy.ColumnMappings.Add("endDate", "endDate")
                        sqlCopy.WriteToServer(dt)
                    End Using
                Catch ex As Exception
                    My.Application.Log.WriteException(ex, TraceEventType.Critical, "BeginWriteDailyReport")
                    Return False
                End Try
            End If
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' 把sm中的内容放到datatable中
    ''' </summary>
    ''' <param name="sm"></param>
    ''' <param name="dt"></param>
    ''' <remarks></remarks>
    Public Sub SetValue(ByVal sm As ClassDailyReport, ByVal dt As DataTable)
        ' Values are set by position, so indexes 0 to 13 must follow the column order of
        ' GetInitTable, not the mapping order in BeginWrite; for example index 1 is totalDistance
        ' and index 4 is currentTime. A failed assignment is logged, and the row is never added.
        Try
            Dim dr As DataRow
            dr = dt.NewRow()
            dr(0) = sm.terminalid
            dr(1) = sm.totalDistance
            dr(2) = sm.dayDistance
            dr(3) = sm.accCount
            dr(4) = sm.currentTime
            dr(5) = sm.longititude
            dr(6) = sm.latitude
            dr(7) = sm.angle
            dr(8) = sm.speed
            dr(9) = sm.dataUsage
            dr(10) = sm.systemTime
            dr(11) = sm.endLng
            dr(12) = sm.endLat
            dr(13) = sm.endDate
            dt.Rows.Add(dr)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SetValueDailyReport")
        End Try
    End Sub
    ''' <summary>
    ''' 获取datatable结构
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetInitTable() As DataTable
        ' Column names must match the ColumnMappings in BeginWrite, and their order must match the
        ' indexes in SetValue; endLng and endLat are Decimal, while the other coordinates are
        ' Double. After an exception is logged, Nothing is returned, and BatchDailyReportStore
        ' then abandons the flush.
        Try
            Dim dt As DataTable = New DataTable()
            Dim dc1 As DataColumn = New DataColumn("terminalid", GetType(String))
            Dim dc2 As DataColumn = New DataColumn("totalDistance", GetType(Double))
            Dim dc3 As DataColumn = New DataColumn("dayDistance", GetType(Double))
            Dim dc4 As DataColumn = New DataColumn("accCount", GetType(Integer))
            Dim dc5 As DataColumn = New DataColumn("currentTime", GetType(DateTime))
            Dim dc6 As DataColumn = New DataColumn("longititude", GetType(Double))
            Dim dc7 As DataColumn = New DataColumn("latitude", GetType(Double))
            Dim dc8 As DataColumn = New DataColumn("angle", GetType(Integer))
            Dim dc9 As DataColumn = New DataColumn("speed", GetType(Integer))
            Dim dc10 As DataColumn = New DataColumn("dataUsage", GetType(Double))
            Dim dc11 As DataColumn = New DataColumn("systemTime", GetType(DateTime))
            Dim dc12 As DataColumn = New DataColumn("endLng", GetType(Decimal))
            Dim dc13 As DataColumn = New DataColumn("endLat", GetType(Decimal))
            Dim dc14 As DataColumn = New DataColumn("endDate", GetType(DateTime))
            dt.Columns.Add(dc1)
            dt.Columns.Add(dc2)
            dt.Columns.Add(dc3)
            dt.Columns.Add(dc4)
            dt.Columns.Add(dc5)
            dt.Columns.Add(dc6)
            dt.Columns.Add(dc7)
            dt.Columns.Add(dc8)
            dt.Columns.Add(dc9)
            dt.Columns.Add(dc10)
            dt.Columns.Add(dc11)
            dt.Columns.Add(dc12)
            dt.Columns.Add(dc13)
            dt.Columns.Add(dc14)
            Return dt
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetInitTableDailyReport")
        End Try
        Return Nothing
    End Function
End Class
