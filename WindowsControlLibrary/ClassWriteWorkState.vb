' Collects every work-state record handed to it and bulk-copies the collected set into SQL Server
' on each timer tick. Add stores records in mainCache under a running sequence number held in sn,
' so no records are merged. BatchDailyReportStore swaps the table out under cacheLock, resets sn,
' and passes the drained set to BeginWrite. BeginWrite fills a DataTable shaped by GetInitTable
' through SetValue and sends it with SqlBulkCopy in one batch.
Imports System.Collections
Imports System.Data.SqlClient
Imports System.Timers
Public Class ClassWriteWorkState
    Private mainCache As Hashtable
    Private WithEvents checkTimer As System.Timers.Timer
    Private databaseConStr As String
    ''' <summary>
    ''' Next key for mainCache. It only grows between flushes and returns to 0 when the table is
    ''' swapped, both under cacheLock, so keys never repeat within one table and Hashtable.Add never
    ''' meets a duplicate.
    ''' </summary>
    Private sn As Integer = 0
    Private ReadOnly cacheLock As New Object
    ''' <summary>
    ''' interval is in milliseconds, and the timer fires repeatedly from construction on; dbStr is
    ''' the connection string handed to SqlBulkCopy.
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
    Public Sub Add(ByVal dr As ClassWorkState)
        Try
            ' Null records are ignored; several records for the same terminal in one interval are
            ' all kept, each under its own sequence number.
            If dr Is Nothing = False Then
                SyncLock cacheLock
                    mainCache.Add(sn, dr)
                    sn = sn + 1
                End SyncLock
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "AddClassWorkState")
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
            If mainCache.Count = 0 Then
                Exit Sub
            End If
            Dim writeCacheTmp As Hashtable
            writeCacheTmp = Hashtable.Synchronized(New Hashtable)
            ' sn is reset inside the same lock as the swap, so the fresh table restarts at key 0;
            ' Add also holds cacheLock while it reads and bumps sn, so no key from the old table
            ' leaks into the new one.
            SyncLock cacheLock
                writeCacheTmp = mainCache
                sn = 0    '序号从0开始
                mainCache = Hashtable.Synchronized(New Hashtable)
            End SyncLock
            ' Hashtable enumeration order does not follow the integer keys, so rows reach the
            ' DataTable in no set order.
            ie = writeCacheTmp.GetEnumerator
            ' GetInitTable returns Nothing only after logging its own exception, and the drained
            ' records are then discarded. The result of BeginWrite below is not checked and
            ' nothing is split or retried, so after a failed copy, which BeginWrite logs, the
            ' drained set is dropped.
            dt = GetInitTable()    '获取datatable
            If dt Is Nothing Then
                writeCacheTmp = Nothing
                My.Application.Log.WriteEntry("datatable出错，退出")
                Exit Sub
            End If
            '开始写数据库
            BeginWrite(ie, dt, SqlBulkCopyOptions.Default)
            writeCacheTmp = Nothing
            dt = Nothing
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "checkTimer_ElapsedWorkState")
        End Try
    End Sub
    ''' <summary>
    ''' Returns True when the copy succeeds or there are no rows. An exception outside the bulk copy
    ''' is logged in the outer Catch and yields False, the Boolean default.
    ''' </summary>
    Public Function BeginWrite(ByVal ie As IEnumerator, ByVal dt As DataTable, ByVal copyMode As SqlBulkCopyOptions) As Boolean
        ' The enumerator is consumed here, so it must start fresh; a record that SetValue rejects
        ' is logged there, and the remaining records are still copied.
        Try
            While (ie.MoveNext())
                Dim de As DictionaryEntry = ie.Current
                Dim sm As ClassWorkState = de.Value
                SetValue(sm, dt)
            End While
            If dt.Rows.Count > 0 Then
                Try
                    Using sqlCopy As New SqlBulkCopy(databaseConStr, copyMode)
                        ' GetTableName is given the current time rather than any record's own
                        ' date.
                        sqlCopy.DestinationTableName = GetTableName(Now, EnumTableName.workState)
                        sqlCopy.BatchSize = dt.Rows.Count
                        '数据库对应datatable
                        sqlCopy.ColumnMappings.Add("tid", "tid")
                        sqlCopy.ColumnMappings.Add("beginDate", "beginDate")
                        sqlCopy.ColumnMappings.Add("endDate", "endDate")
                        sqlCopy.ColumnMappings.Add("currentWorkState", "currentWorkState")
                        sqlCopy.ColumnMappings.Add("speed", "speed")
                        sqlCopy.ColumnMappings.Add("IsPowerOn", "IsPowerOn")
                        sqlCopy.ColumnMappings.Add("BeginLng", "BeginLng")
                        sqlCopy.ColumnMappings.Add("BeginLat", "BeginLat")
                        sqlCopy.ColumnMappings.Add("EndLng", "EndLng")
                        sqlCopy.ColumnMappings.Add("EndLat", "EndLat")
                        sqlCopy.ColumnMappings.Add("BeginDistance", "BeginDistance")
                        sqlCopy.ColumnMappings.Add("EndDistance", "EndDistance")
                        sqlCopy.ColumnMappings.Add("BeginOil", "BeginOil")
                        sqlCopy.ColumnMappings.Add("EndOil", "EndOil")
                        sqlCopy.ColumnMappings.Add("createDate", "createDate")
                        sqlCopy.WriteToServer(dt)
                    End Using
                Catch ex As Exception
                    My.Application.Log.WriteException(ex, TraceEventType.Critical, "BeginWriteWorkState")
                    Return False
                End Try
            End If
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BeginWriteWorkState")
        End Try
    End Function
    ''' <summary>
    ''' 把sm中的内容放到datatable中
    ''' </summary>
    ''' <param name="sm"></param>
    ''' <param name="dt"></param>
    ''' <remarks></remarks>
    Public Sub SetValue(ByVal sm As ClassWorkState, ByVal dt As DataTable)
        ' Values are set by position, so indexes 0 to 14 must keep the column order of
        ' GetInitTable; a failed assignment, such as a value that cannot convert to its column
        ' type, is logged, and the row is not added.
        Try
            Dim dr As DataRow
            dr = dt.NewRow()
            dr(0) = sm.Tid
            dr(1) = sm.BeginDate
            dr(2) = sm.EndDate
            dr(3) = sm.CurrentWorkState
            dr(4) = sm.speed
            dr(5) = sm.IsPowerOn
            dr(6) = sm.BeginLng
            dr(7) = sm.BeginLat
            dr(8) = sm.EndLng
            dr(9) = sm.EndLat
            dr(10) = sm.BeginDistance
            dr(11) = sm.EndDistance
            dr(12) = sm.BeginOil
            dr(13) = sm.EndOil
            dr(14) = sm.createDate
            dt.Rows.Add(dr)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SetValueWorkState")
        End Try
    End Sub
    ''' <summary>
    ''' 获取datatable结构
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetInitTable() As DataTable
        ' Names must match the ColumnMappings in BeginWrite, and order must match the indexes in
        ' SetValue; IsPowerOn is held as a Byte. After an exception is logged, Nothing is
        ' returned, and BatchDailyReportStore then drops that flush.
        Try
            Dim dt As DataTable = New DataTable()
            Dim dc1 As DataColumn = New DataColumn("tid", GetType(String))
            Dim dc2 As DataColumn = New DataColumn("beginDate", GetType(DateTime))
            Dim dc3 As DataColumn = New DataColumn("endDate", GetType(DateTime))
            Dim dc4 As DataColumn = New DataColumn("currentWorkState", GetType(Integer))
            Dim dc5 As DataColumn = New DataColumn("speed", GetType(Integer))
            Dim dc6 As DataColumn = New DataColumn("IsPowerOn", GetType(Byte))
            Dim dc7 As DataColumn = New DataColumn("BeginLng", GetType(Double))
            Dim dc8 As DataColumn = New DataColumn("BeginLat", GetType(Double))
            Dim dc9 As DataColumn = New DataColumn("EndLng", GetType(Double))
            Dim dc10 As DataColumn = New DataColumn("EndLat", GetType(Double))
            Dim dc11 As DataColumn = New DataColumn("BeginDistance", GetType(Double))
            Dim dc12 As DataColumn = New DataColumn("EndDistance", GetType(Double))
            Dim dc13 As DataColumn = New DataColumn("BeginOil", GetType(Double))
            Dim dc14 As DataColumn = New DataColumn("EndOil", GetType(Double))
            Dim dc15 As DataColumn = New DataColumn("createDate", GetType(DateTime))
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
            dt.Columns.Add(dc15)
            Return dt
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetInitTableWorkState")
        End Try
        Return Nothing
    End Function
End Class
